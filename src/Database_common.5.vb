' Loads and saves the application's own row of the Preference table, matched by App_name, to and
' from the shared uApp, uActive, uUser and uReg variables over OleDb. Preferences_load reads the
' row, inserts it when missing, deletes a duplicate, reads the environment dump date and starts
' the schema upgrade when the stored revision is older. Preferences_write builds one UPDATE from
' those variables, while Preferences_write_one updates a single column through uMemory, and
' Sql_builder_alter_one adds a column. All of them pass results back through the shared
' uOp.Success, uOp.Subr and uOp.Called_from, so callers restore or clear these after each call.
' Writes depend on uUser.Preferences_loaded and uUser.Preferences_changed, so Preferences_load
' must run before Preferences_write stores anything.
Partial Module Database_common

    ''' <summary>
    ''' Reads the latest non-null Environment_dump_completed_date from every row in Preference, with
    ''' no App_name filter, into uApp. When the column holds no date but memory holds a date other
    ''' than #1/1/1904#, it sets Preferences_changed so that the next write stores the date.
    ''' </summary>
    Public Sub Preferences_load_environment_dump_completed_date(ByRef tDb As udtDatabase_oledb)
        Dim uLoc As New udtLocals
        Dim uSrch As New udtSearch

        With uLoc
            .Subr = "Preferences load environment_dump completed date"

            ' Stays -1 if Fill never runs, and 0 means the query returned no row.
            tDb.Rows_affected = -1

            tDb.Table_name = "Preference"

            ' TOP 1 with a descending ORDER BY picks the latest date, so with two dated rows the
            ' later date is returned.
            tDb.Cmd_str = "SELECT TOP 1 Environment_dump_completed_date FROM " & tDb.Table_name & vbNewLine
            tDb.Cmd_str = tDb.Cmd_str & "WHERE Environment_dump_completed_date IS NOT NULL" & vbNewLine
            tDb.Cmd_str = tDb.Cmd_str & "ORDER BY Environment_dump_completed_date DESC" & vbNewLine

            .Step_ = "Call Sql write"
            Call Sql_write(tDb.Cmd_str)

            ' The adapter is built from a connection string, so Fill opens and closes its own
            ' connection. The sub has no On Error, so a raised error passes to the caller's active
            ' handler.
            tDb.Data_adapter = New OleDb.OleDbDataAdapter(tDb.Cmd_str, tDb.Conn_str)
            tDb.Dataset = New DataSet

            .Step_ = "Dataset fill"
            tDb.Data_adapter.Fill(tDb.Dataset, tDb.Table_name)

            .Step_ = "Dataset read"
            tDb.Rows_affected = tDb.Dataset.Tables(tDb.Table_name).Rows.Count

            If tDb.Rows_affected > 0 Then
                uSrch.Keyword = "Environment_dump_completed_date"
                If IsDBNull(tDb.Dataset.Tables(tDb.Table_name).Rows(0).Item(uSrch.Keyword)) Then
                    If uApp.Environment_dump_completed_date <> #1/1/1904# Then
                        uUser.Preferences_changed = True
                    End If
                Else
                    uApp.Environment_dump_completed_date = tDb.Dataset.Tables(tDb.Table_name).Rows(0).Item(uSrch.Keyword)
                End If
            Else
                ' No non-null stored date while memory holds a set date also marks preferences
                ' changed.
                If uApp.Environment_dump_completed_date <> #1/1/1904# Then
                    uUser.Preferences_changed = True
                End If
            End If

            Call Success_check(uLoc, True)

            ' The result of Success_check is handed to the caller through the shared uOp.Success.
            If .Success = enumBoolean_extended.True_ Then
                uOp.Success = True
            Else
                uOp.Success = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reads this application's Preference row into the variables Preferences_write writes them
    ''' from. A missing row is inserted first; duplicate rows are fixed. A stored App_revision older
    ''' than this build's runs the schema migrations. tX is not used.
    ''' </summary>
    Public Sub Preferences_load(ByVal tX As Boolean)
        Dim uDb As New udtDatabase_oledb
        Dim uLoc As New udtLocals
        Dim tRow As DataRow
        ' Holds the stored revision, which is compared with the build's revision once all reads
        ' are done.
        Dim tApp_revision As Date
        Dim tUpgraded As Boolean

        With uLoc
            .Subr = "Preferences load"
            .Status = enumStatus.Initiation
            ' Preferences_write_one keeps the changed flag while called from here.
            uOp.Subr = .Subr : uOp.Called_from = .Subr

            ' Errors from here on, including errors in callees that have no handler of their own,
            ' jump to Error_trap.
            On Error GoTo Error_trap
            .Step_ = "Call tDb point to uMemory"
            ' The helper reports through uOp.Success, which is reset at once so that its result
            ' cannot be taken for this sub's result.
            Call tDb_point_to_uMemory_fn(uDb)
            uOp.Success = False
            .Status = enumStatus.Null_

            .Step_ = "Dataset fill"
            uDb.Table_name = "Preference"
            ' ORDER BY Id puts the lowest Id first, and Rows(0) at the read below depends on that.
            uDb.Cmd_str = "SELECT * FROM " & uDb.Table_name & " WHERE App_name=? ORDER BY Id"
            Call Sql_write(uDb.Cmd_str)
            uDb.Data_adapter = New OleDb.OleDbDataAdapter(uDb.Cmd_str, uDb.Conn_str)
            ' OleDb placeholders are positional, so the parameter order matters and its name does
            ' not.
            uDb.Data_adapter.SelectCommand.Parameters.AddWithValue("App_name", uApp.Name_for_preferences)
            uDb.Dataset = New DataSet
            uDb.Rows_affected = uDb.Data_adapter.Fill(uDb.Dataset, uDb.Table_name)

            If uDb.Rows_affected = 0 Then
                .Step_ = "Call Preferences insert first"
                Call Preferences_insert_first()
                uOp.Subr = .Subr : uOp.Called_from = .Subr
                uDb.Dataset = New DataSet
                ' The refill reuses the same adapter and parameter, so it reads the new row. If
                ' there is still no row, Rows(0) raises and control goes to Error_trap.
                uDb.Rows_affected = uDb.Data_adapter.Fill(uDb.Dataset, uDb.Table_name)
            ElseIf uDb.Rows_affected > 1 Then
                ' The row with the highest Id is deleted; Rows(0) is the one kept.
                .Step_ = "Call Preferences duplicate fix"
                Call Preferences_duplicate_fix(uDb)
                uOp.Subr = .Subr : uOp.Called_from = .Subr
            End If

            .Step_ = "Dataset read"
            tRow = uDb.Dataset.Tables(uDb.Table_name).Rows(0)
            ' A Null App_revision falls back to the build's own revision, so it compares equal at
            ' the check below and no upgrade runs.
            tApp_revision = Preference_value_fn(tRow, "App_revision", uApp.App_revision_date)
            ' For every column, a Null keeps the value already in memory, so defaults set before
            ' loading survive. A column that does not exist raises and goes to Error_trap.
            uApp.Appdata_emailed = Preference_value_fn(tRow, "Appdata_emailed", uApp.Appdata_emailed)
            uApp.First_run_completed_date = Preference_value_fn(tRow, "First_run_completed_date", uApp.First_run_completed_date)
            uApp.Memory_check_completed_date = Preference_value_fn(tRow, "Memory_check_completed_date", uApp.Memory_check_completed_date)

            uActive.Country = Preference_value_fn(tRow, "Country", uActive.Country)
            ' Column names differ from variable names here (Currency_, Corporation, Branch). They
            ' match the names that Preferences_write uses.
            uActive.Currency_tla = Preference_value_fn(tRow, "Currency_", uActive.Currency_tla)
            uActive.Currency_format = Preference_value_fn(tRow, "Currency_format", uActive.Currency_format)
            uActive.Currency_symbol = Preference_value_fn(tRow, "Currency_symbol", uActive.Currency_symbol)
            uActive.Corporation_name = Preference_value_fn(tRow, "Corporation", uActive.Corporation_name)
            uActive.Branch_name = Preference_value_fn(tRow, "Branch", uActive.Branch_name)

            uUser.First_run_wizard = Preference_value_fn(tRow, "First_run_wizard", uUser.First_run_wizard)
            uUser.First_run_wizard_step = Preference_value_fn(tRow, "First_run_wizard_step", uUser.First_run_wizard_step)
            uUser.First_run_wizard_completed = Preference_value_fn(tRow, "First_run_wizard_completed", uUser.First_run_wizard_completed)
            uUser.Main_top = Preference_value_fn(tRow, "Main_top", uUser.Main_top)
            uUser.Main_left = Preference_value_fn(tRow, "Main_left", uUser.Main_left)
            uUser.Main_height = Preference_value_fn(tRow, "Main_height", uUser.Main_height)
            uUser.Main_width = Preference_value_fn(tRow, "Main_width", uUser.Main_width)
            uUser.Min_sys_tray = Preference_value_fn(tRow, "Min_sys_tray", uUser.Min_sys_tray)
            uUser.Speech = Preference_value_fn(tRow, "Speech", uUser.Speech)
            uUser.Start_home_tab = Preference_value_fn(tRow, "Start_home_tab", uUser.Start_home_tab)
            uUser.Start_maximised = Preference_value_fn(tRow, "Start_maximised", uUser.Start_maximised)
            uUser.Tab_last = Preference_value_fn(tRow, "Tab_last", uUser.Tab_last)
            uUser.Theme = Preference_value_fn(tRow, "Theme", uUser.Theme)
            uUser.Database_loc = Preference_value_fn(tRow, "User_database_loc", uUser.Database_loc)
            uUser.First_name = Preference_value_fn(tRow, "User_first_name", uUser.First_name)

            ' Preferences_write stores these trial and code columns only while not registered, so
            ' after registration these reads return the last stored values.
            uReg.Email_address = Preference_value_fn(tRow, "Reg_email", uReg.Email_address)
            uReg.Trial_30_day = Preference_value_fn(tRow, "Reg_30_day_trial", uReg.Trial_30_day)
            uReg.Trial_30_day_from_date = Preference_value_fn(tRow, "Reg_30_day_trial_from_date", uReg.Trial_30_day_from_date)
            uReg.Trial_30_day_20_days_notified = Preference_value_fn(tRow, "Reg_30_day_trial_20_days_notified", uReg.Trial_30_day_20_days_notified)
            uReg.Code = Preference_value_fn(tRow, "Reg_code", uReg.Code)
            uReg.Code_sent = Preference_value_fn(tRow, "Reg_code_sent", uReg.Code_sent)
            uReg.Registered = Preference_value_fn(tRow, "Registered", uReg.Registered)

            .Step_ = "Call Preferences load local"
            ' Both reads run after the main row and reuse uDb. The environment dump read may set
            ' Preferences_changed.
            Call Preferences_load_local(uDb)
            uOp.Subr = .Subr

            .Step_ = "Call Preferences load environment dump completed date"
            Call Preferences_load_environment_dump_completed_date(uDb)
            uOp.Subr = .Subr
            ' Set only after every read. Until then Preferences_write skips all writes.
            uUser.Preferences_loaded = True

            If tApp_revision < uApp.App_revision_date Then
                .Step_ = "Call App revision upgrade"
                Call App_revision_upgrade(tApp_revision, uDb, tUpgraded)
                uOp.Subr = .Subr
                ' The new revision is stored by the next Preferences_write.
                uUser.Preferences_changed = True
            End If
            ' Finish recomputes uOp.Success from .Success, so this reset only clears what the
            ' callees left behind.
            uOp.Success = False
            GoTo Finish

Error_trap:
            Call Error_captured(uLoc, False)
            .Step_ = "Call Database error handler"
            Call Database_error_handler(uLoc, uDb)
            Call Error_clear(uLoc, False)
            ' The handler repairs what it can (a missing table or column); the read is retried.
            .Error_count += 1
            ' A retry happens only if the handler reported success. For example, the first error
            ' makes Error_count 1 and is retried, the second makes it 2 and is retried, and the
            ' third makes it 3 and the status becomes Failed. Resume re-runs the statement that
            ' raised.
            If uOp.Success And .Error_count < 3 Then Resume
            .Status = enumStatus.Failed

Finish:
            Call Success_check(uLoc, True)
            Call Log_write(uLoc, 0, False)
            ' These are cleared so that later Preferences_write_one calls do not take Preferences
            ' load as their caller.
            uOp.Called_from = ""
            uOp.Subr = ""
            If .Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
        End With
    End Sub

    ''' <summary>A Null column leaves the variable at the value it already holds.</summary>
    Private Function Preference_value_fn(tRow As DataRow, tField As String, tCurrent As Object) As Object
        If IsDBNull(tRow(tField)) Then Return tCurrent
        Return tRow(tField)
    End Function

    ''' <summary>
    ''' Builds one UPDATE for this app's Preference row from the shared variables and runs it on
    ''' uDb. It calls itself again after inserting a missing row, after an upgrade diagnostic, or
    ''' after the error handler succeeds.
    ''' </summary>
    Public Sub Preferences_write()
        Dim uDb As New udtDatabase_oledb
        Dim uLoc As New udtLocals
        Dim tMaximised As Boolean
        Dim tCalled_from As String

        ' Read once at entry, so the caller at entry decides whether the Speech column is written.
        tCalled_from = uOp.Called_from

        With uLoc
            .Subr = "Preferences write"

            .Status = enumStatus.Initiation

            ' For speed reasons disable updates on preferences if they havent been changed
            .Step_ = "Validity testing"
            ' Nothing is written until preferences have been loaded and something has changed.
            ' Control then falls through to Finish.
            If uUser.Preferences_loaded = False Or uUser.Preferences_changed = False Then
                .Action = enumActions.Skip
            ElseIf uApp.Terminating >= 3 Then
            ElseIf uError.Last_error_sub = .Subr Then
                Stop
                .Error_count += 1
                .Status = enumStatus.Failed
                .Success = enumBoolean_extended.False_
            Else
                On Error GoTo Error_trap
                .Step_ = "Call tDb point to uMemory"
                Call tDb_point_to_uMemory_fn(uDb)
                ' The pointing helper reports through uOp.Success. On failure, control skips to
                ' Error_process and nothing is written.
                If uOp.Success Then
                Else
                    Stop
                    .Error_count += 1
                    .Status = enumStatus.Failed
                    .Success = enumBoolean_extended.False_
                    GoTo no_success_or_failure
                End If
                uOp.Success = False

                ' During form initialisation this adds one step to the progress bar total, and
                ' Finish updates the bar.
                If uOp.Form_initialising Then uApp.Progressbar_steps_total += 1

                .Status = enumStatus.Null_
                .Step_ = "Main start"

                '{ Data conditioning -----------------
                .Step_ = "Data conditioning"

                ' For example, with the wizard on, the step equal to the maximum and Tab_last set
                ' to tabFirst_run_wizard, the next start opens the Home tab.
                If (uUser.First_run_wizard = False Or uUser.First_run_wizard_step >= uUser.First_run_wizard_max) And uUser.Tab_last = "tabFirst_run_wizard" Then
                    uUser.Tab_last = frmMain.tabHome.Name
                End If

                ' uActive
                .Success = enumBoolean_extended.Null_
                ' Any empty currency field, or a Country that is empty or the text Null, sets
                ' False_ and triggers Country_detect.
                If uActive.Country = "" Or uActive.Country = "Null" Then .Success = enumBoolean_extended.False_
                If uActive.Currency_tla = "" Then .Success = enumBoolean_extended.False_
                If uActive.Currency_symbol = "" Then .Success = enumBoolean_extended.False_
                If uActive.Currency_format = "" Then .Success = enumBoolean_extended.False_
                If .Success = enumBoolean_extended.False_ Then
                    .Step_ = "Call Country detect"
                    If uActive.Country = "" Or uActive.Country = "Null" Then
                        ' When no country is stored, the operating system's current region name is
                        ' used.
                        Call Country_detect(System.Globalization.RegionInfo.CurrentRegion.DisplayName, True)
                    Else
                        Call Country_detect(uActive.Country, True)
                    End If
                    uOp.Success = False
                End If
                '}

                .Success = enumBoolean_extended.Null_

                '{ SQL construction ------------------
                .Step_ = "Sql build update"

                uDb.Table_name = "Preference"
                ' Every SET item ends with a comma, and Updated comes last without one, so the
                ' list stays valid whichever optional items are skipped. vbCr only separates
                ' lines.
                uDb.Cmd_str = "UPDATE " & uDb.Table_name & " SET" & vbCr

                ' App fields
                .Step_ = "uApp"

                ' Charfields
                uDb.Cmd_str += "App_revision                     ='" & Format(uApp.App_revision_date, uApp.Sql_date_format_for_insert) & "'," & vbCr

                ' Numeric fields
                uDb.Cmd_str += "App_build                        =" & uApp.App_build_number & "," & vbCr
                ' Written only when True, so this sub never sets a stored True back to False.
                If uApp.Appdata_emailed Then uDb.Cmd_str += "Appdata_emailed=" & uApp.Appdata_emailed & "," & vbCr

                ' Datefields
                uDb.Cmd_str += "Environment_dump_completed_date  ='" & Format(uApp.Environment_dump_completed_date, uApp.Sql_date_format_for_insert) & "'," & vbCr
                If uApp.First_run_completed_date <> #1/1/1904# Then uDb.Cmd_str += "First_run_completed_date         ='" & Format(uApp.First_run_completed_date, uApp.Sql_date_format_for_insert) & "'," & vbCr
                If uApp.Memory_check_completed_date <> #1/1/1904# Then uDb.Cmd_str += "Memory_check_completed_date      ='" & Format(uApp.Memory_check_completed_date, uApp.Sql_date_format_for_insert) & "'," & vbCr

                ' uActive
                .Step_ = "uActive"

                ' CharFields
                If uActive.Country <> "" Then uDb.Cmd_str += "Country                          ='" & Replace(uActive.Country, "'", "''") & "'," & vbCr
                If uActive.Currency_tla <> "" Then uDb.Cmd_str += "Currency_                        ='" & Replace(uActive.Currency_tla, "'", "''") & "'," & vbCr
                If uActive.Currency_format <> "" Then uDb.Cmd_str += "Currency_format                  ='" & Replace(uActive.Currency_format, "'", "''") & "'," & vbCr
                If uActive.Currency_symbol <> "" Then uDb.Cmd_str += "Currency_symbol                  ='" & Replace(uActive.Currency_symbol, "'", "''") & "'," & vbCr
                If uActive.Corporation_name <> "" Then uDb.Cmd_str += "Corporation                      ='" & Replace(uActive.Corporation_name, "'", "''") & "'," & vbCr
                If uActive.Branch_name <> "" Then uDb.Cmd_str += "Branch                           ='" & Replace(uActive.Branch_name, "'", "''") & "'," & vbCr

                ' uUser
                .Step_ = "uUser"

                ' Booleans
                uDb.Cmd_str += "First_run_wizard                 =" & uUser.First_run_wizard & "," & vbCr
                uDb.Cmd_str += "First_run_wizard_step            =" & uUser.First_run_wizard_step & "," & vbCr
                uDb.Cmd_str += "First_run_wizard_completed       =" & uUser.First_run_wizard_completed & "," & vbCr
                ' Window position and size are stored only once the form has loaded.
                If uOp.Form_loaded Then
                    uDb.Cmd_str += "Main_top                         =" & uUser.Main_top & "," & vbCr
                    uDb.Cmd_str += "Main_left                        =" & uUser.Main_left & "," & vbCr
                    uDb.Cmd_str += "Main_height                      =" & uUser.Main_height & "," & vbCr
                    uDb.Cmd_str += "Main_width                       =" & uUser.Main_width & "," & vbCr
                End If
                uDb.Cmd_str += "Min_sys_tray                     =" & uUser.Min_sys_tray & "," & vbCr
                ' Speech is written only when the write was started from the settings OK button.
                If tCalled_from = "btnSettings_okay_click" Then uDb.Cmd_str += "Speech                           =" & uUser.Speech & "," & vbCr
                ' Numerics
                If uOp.Form_loaded Then
                    ' The value comes from the live window state, not from uUser.Start_maximised.
                    ' It is False when the window is not maximised.
                    If frmMain.WindowState = FormWindowState.Maximized Then
                        tMaximised = True
                    End If
                    uDb.Cmd_str += "Start_maximised                  =" & tMaximised & "," & vbCr
                End If
                ' The enum is stored as its number.
                uDb.Cmd_str += "Start_home_tab                   =" & CInt(uUser.Start_home_tab) & "," & vbCr
                ' The About and Settings tabs are replaced by Home, in memory as well as in the
                ' row, so the next start opens Home.
                If uUser.Tab_last = frmMain.tabAbout.Name Or uUser.Tab_last = frmMain.tabSettings.Name Then uUser.Tab_last = frmMain.tabHome.Name
                uDb.Cmd_str += "Tab_last                         ='" & uUser.Tab_last & "'," & vbCr
                uDb.Cmd_str += "Theme                            =" & CInt(uUser.Theme) & "," & vbCr
                uDb.Cmd_str += "User_database_loc                ='" & Replace(uUser.Database_loc, "'", "''") & "'," & vbCr
                uDb.Cmd_str += "User_first_name                  ='" & Replace(uUser.First_name, "'", "''") & "'," & vbCr

                ' uReg
                .Step_ = "uReg"

                ' Once registered, the trial, code and email columns are left as stored.
                ' Registered itself is always written.
                If uReg.Registered Then
                Else
                    uDb.Cmd_str += "Reg_30_day_trial                 =" & uReg.Trial_30_day & "," & vbCr
                    ' Date.MinValue counts as no trial start, so the column is left untouched.
                    If uReg.Trial_30_day_from_date <> Date.MinValue Then uDb.Cmd_str += "Reg_30_day_trial_from_date       ='" & Format(uReg.Trial_30_day_from_date, uApp.Sql_date_format_for_insert) & "'," & vbCr
                    uDb.Cmd_str += "Reg_30_day_trial_20_days_notified=" & uReg.Trial_30_day_20_days_notified & "," & vbCr
                    uDb.Cmd_str += "Reg_code                         ='" & Replace(uReg.Code, "'", "''") & "'," & vbCr
                    uDb.Cmd_str += "Reg_code_sent                    =" & uReg.Code_sent & "," & vbCr
                    If uReg.Email_address <> "" Then uDb.Cmd_str += "Reg_email                        ='" & Replace(uReg.Email_address, "'", "''") & "'," & vbCr
                End If
                uDb.Cmd_str += "Registered                       =" & uReg.Registered & "," & vbCr

                .Step_ = "Call Preferences write local"
                ' Receives the SET list before Updated and the WHERE clause are added.
                Call Preferences_write_local(uDb.Cmd_str)

                uDb.Cmd_str += "Updated                          ='" & Format(Today, uApp.Sql_date_format_for_insert) & "'" & vbCr
                ' The WHERE clause limits the update to this app's row.
                uDb.Cmd_str += "WHERE App_name                   ='" & uApp.Name_for_preferences & "'"

                Call Sql_write(uDb.Cmd_str)
                '}

                '{ Sql write -------------------------
                If uDb.Conn.State <> ConnectionState.Open Then uDb.Conn.Open()

                uDb.Cmd.CommandText = uDb.Cmd_str

                .Step_ = "Sql write"

                uDb.Rows_affected = uDb.Cmd.ExecuteNonQuery

                uDb.Conn.Close()

                ' Zero rows means no row exists for App_name. After the insert, the recursive call
                ' writes everything again with fresh locals, and then this call continues.
                If uDb.Rows_affected = 0 Then
                    .Step_ = "Call Preferences insert first"
                    Call Preferences_insert_first()
                    .Step_ = "Call Preferences write"
                    Call Preferences_write()
                End If

                ' The change flag is cleared only when no upgrade table was recorded. Otherwise
                ' the diagnostic runs and the whole write is repeated.
                If uDb.Upgrade_table_name = "" Then
                    uUser.Preferences_changed = False
                Else
                    Stop
                    .Step_ = "Call Database diagnostic level 05"
                    Call Database_diagnostic_level_05(uDb)

                    .Step_ = "Call Preferences write"
                    Call Preferences_write()
                End If
                '}

no_success_or_failure:
                ' The normal path also reaches this point and passes Error_trap. With Err.Number
                ' 0, the error handling below is skipped.
                Call Error_process(uLoc)
Error_trap:
            End If

            If Err.Number Then
                Call Error_captured(uLoc, False)
                Stop
                If uApp.Terminating = 0 Then
                    Stop

                    .Step_ = "Call Database error handler"
                    ' When the handler reports success, the whole write is repeated. Otherwise
                    ' Resume Finish clears the error and jumps to the wrap-up.
                    Call Database_error_handler(uLoc, uDb)
                    Call Error_clear(uLoc, False)
                    If uOp.Success Then
                        .Step_ = "Call Preferences write"
                        Call Preferences_write()
                    Else
                        Resume Finish
                    End If
                End If
            End If

Finish:
            Call Success_check(uLoc, True)
            Call Log_write(uLoc, 0, False)
            ' An empty uOp.Event_, a failed uOp.Success, a recorded error number or Terminating
            ' above 1 each force a failed result.
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 1 Then
                Stop
                .Success = enumBoolean_extended.False_
            End If
            uOp.Success = False
            ' Called on every path, including the skip path.
            Call frmMain.ToolStripProgressBar1_set(True)

            uOp.Subr = ""

            If .Success = enumBoolean_extended.True_ Then
                uOp.Success = True
            Else
                uOp.Success = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Updates one column of this app's Preference row on uMemory. The SQL form is chosen from the
    ''' runtime type of tValue, and Updated is set to today.
    ''' </summary>
    Public Sub Preferences_write_one(ByVal tField As String, ByVal tValue As Object)
        Dim uLoc As New udtLocals
        Dim uFile As New udtFile

        With uLoc
            .Subr = "Preferences write one"

            ' Returns without writing when no change is pending.
            If uUser.Preferences_changed = False Then Exit Sub

            On Error GoTo Error_trap

            .Step_ = "Main start"

            .Step_ = "Sql build update"

            uMemory.Table_name = "Preference"
            uMemory.Cmd_str = "UPDATE " & uMemory.Table_name & " SET " & vbCr

            ' For example, True gives Speech=True, a Date gives a quoted formatted date, and the
            ' text "it's" gives 'it''s'. A Nothing value raises at GetType and goes to Error_trap.
            If tValue.GetType Is GetType(Boolean) Then
                uMemory.Cmd_str += tField & "=" & CBool(tValue) & ", " & vbCr
            ElseIf tValue.GetType = GetType(Date) Then
                uMemory.Cmd_str += tField & "='" & Format(tValue, uApp.Sql_date_format_for_insert) & "'," & vbCr
            ElseIf IsNumeric(tValue) Then
                uMemory.Cmd_str += tField & "=" & CDec(tValue) & "," & vbCr
            Else
                uMemory.Cmd_str += tField & "='" & Replace(tValue.ToString, "'", "''") & "'," & vbCr
            End If

            ' Updated is the last item and has no trailing comma, which keeps the SET list valid.
            uMemory.Cmd_str += "Updated='" & Format(Today, uApp.Sql_date_format_for_insert) & "'" & vbCr
            uMemory.Cmd_str += "WHERE App_name='" & uApp.Name_for_preferences & "'"

            Call Sql_write(uMemory.Cmd_str)

            uFile.Open_file = uMemory.Database_loc

            If uMemory.Conn.State <> ConnectionState.Open Then uMemory.Conn.Open()

            .Step_ = "Sql write"
            uMemory.Cmd.CommandText = uMemory.Cmd_str
            uMemory.Rows_affected = uMemory.Cmd.ExecuteNonQuery

            uMemory.Conn.Close()

            ' The write counts as a success only when exactly one row changed and no upgrade table
            ' was recorded.
            If uMemory.Upgrade_table_name = "" And uMemory.Rows_affected = 1 Then
                ' Okay
            Else
                Stop

                .Error_count += 1
                .Status = enumStatus.Failed
                .Success = enumBoolean_extended.False_
                GoTo no_success_or_failure
            End If

            uFile.Open_file = ""

            If uMemory.Upgrade_table_name = "" Then
                If uOp.Called_from = "Preferences load" Then
                Else
                    uUser.Preferences_changed = False
                End If
            Else
                Stop
                .Step_ = "Call Database diagnostic level 05"
                ' An upgrade table triggers the diagnostic, and then a full Preferences_write.
                Call Database_diagnostic_level_05(uMemory)
                .Step_ = "Call Preferences write"
                Call Preferences_write()
            End If

no_success_or_failure:
            Call Error_process(uLoc)
Error_trap:
            If Err.Number Then
                Call Error_captured(uLoc, False)
                If uApp.Terminating = 0 Then
                    Select Case .Error_number

                        ' At step Sql write, this error records the table for upgrade, and Resume
                        ' Next continues after ExecuteNonQuery. At any other step, the command
                        ' text is put into uError.Extra and the error is displayed.
                        Case -2147217904
                            Select Case .Step_
                                Case "Sql write"
                                    uMemory.Upgrade_table_name = uMemory.Table_name
                                    Resume Next
                            End Select
                            uError.Extra = uMemory.Cmd_str

                            Call Error_captured(uLoc, True)
                            Call Error_display(uLoc)

                        ' Error 3704 is passed over without display.
                        Case 3704
                        Case Else
                            .Step_ = "Call Database error handler"
                            Call Database_error_handler(uLoc, uMemory)

                            ' When the handler asks for a retry, Resume re-runs the statement that
                            ' raised.
                            If .Action = enumActions.Retry Then Resume

                            Call Error_captured(uLoc, True)
                            Call Error_display(uLoc)
                    End Select
                End If
            End If

            Call Success_check(uLoc, True)
            Call Log_write(uLoc, 0, False)

            ' The final uOp.Success comes only from .Success, which replaces anything callees left
            ' behind.
            uOp.Success = False
            uOp.Subr = ""

            If .Success = enumBoolean_extended.True_ Then
                uOp.Success = True
            Else
                uOp.Success = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Finds the highest non-null Id among the loaded rows and deletes that row for this app. For
    ''' example, with Ids 4 and 9 it deletes Id 9, and Rows(0) with Id 4 stays in the caller's
    ''' DataSet.
    ''' </summary>
    Private Sub Preferences_duplicate_fix(ByRef tDb As udtDatabase_oledb)
        Stop
        Dim i As Integer
        ' Starts at 0, so if every Id is Null the DELETE targets Id 0. CShort raises an overflow
        ' for an Id above 32767, and with no handler here the error goes to the caller's trap.
        Dim tId As Short
        Dim uLoc As New udtLocals
        Dim uSrch As New udtSearch

        With uLoc
            .Subr = "Preferences duplicate fix"
            uOp.Subr = .Subr

            .Status = enumStatus.Initiation

            Call Log_write(uLoc, 0, False)

            uOp.Subr = .Subr
            Call frmMain.Statuslabel1_set("", False)

            uOp.Subr = .Subr
            .Status = enumStatus.Null_
            .Step_ = "Main start"

            .Step_ = "Check id"
            For i = 0 To tDb.Rows_affected - 1
                .Step_ = "Dataset read"
                uSrch.Keyword = "Id"
                If IsDBNull(tDb.Dataset.Tables.Item(tDb.Table_name).Rows(i).Item(uSrch.Keyword)) Then
                Else
                    If CShort(tDb.Dataset.Tables.Item(tDb.Table_name).Rows(i).Item(uSrch.Keyword)) > tId Then tId = CShort(tDb.Dataset.Tables.Item(tDb.Table_name).Rows(i).Item(uSrch.Keyword))
                End If
            Next

            ' Only the highest Id is targeted, so three rows for the app leave two after one call.
            tDb.Cmd_str = "DELETE FROM " & tDb.Table_name & " WHERE" & vbCr
            tDb.Cmd_str += "App_name='" & uApp.Name_for_preferences & "' AND" & vbCrLf
            tDb.Cmd_str += "Id      =" & tId

            .Step_ = "Call Database general"
            ' Database_general runs the command, and its result is judged through uOp.Event_ and
            ' uOp.Success.
            Call Database_general(tDb)

            uOp.Subr = .Subr
            ' Any of these conditions, or Terminating above 0, marks the fix failed.
            If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
                Stop
                .Error_count += 1
                .Status = enumStatus.Failed
                .Success = enumBoolean_extended.False_
            End If
            uOp.Success = False

            Call Success_check(uLoc, True)
            Call Log_write(uLoc, 0, False)

            uOp.Subr = .Subr
            uOp.Subr = ""
            Call frmMain.Statuslabel1_set("", False)
        End With
    End Sub

    ''' <summary>
    ''' Adds one column to tDb.Table_name, creating the connection first when Conn_str is empty. For
    ''' example, table Preference, field Speech and type BIT give ALTER TABLE Preference followed by
    ''' ADD Speech BIT. The type text is added exactly as passed.
    ''' </summary>
    Public Sub Sql_builder_alter_one(ByRef tDb As udtDatabase_oledb, ByVal tField As String, ByRef tData_type As String)
        Dim uLoc As New udtLocals

        With uLoc
            .Subr = "Sql builder alter one"

            .Step_ = "Main start"

            If tDb.Conn_str = "" Then
                .Step_ = "Call Database instantiate"
                Call Database_instantiate(tDb)
            End If

            tDb.Cmd_str = "ALTER TABLE " & tDb.Table_name & vbCrLf
            tDb.Cmd_str += "ADD " & tField & " " & tData_type

            .Step_ = "Call Database general"
            Call Database_general(tDb)

            ' Failure is signalled by an empty event, a failed result, a recorded error number or
            ' any termination. Otherwise uOp.Success is only reset, and the final value comes from
            ' .Success.
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                .Success = enumBoolean_extended.False_
            Else
                uOp.Success = False
            End If

            Call Error_process(uLoc)

            Call Success_check(uLoc, True)

            uOp.Subr = ""

            If .Success = enumBoolean_extended.True_ Then
                uOp.Success = True
            Else
                uOp.Success = False
            End If
        End With
    End Sub

    Public Sub Sql_builder_alter_many(ByRef tDb As udtDatabase_oledb, ByVal tTable_definition As udtMemory_fields)
        Stop
    End Sub

End Module
