' Runs a chain of database diagnostics that check whether tables and fields exist and, when a
' probe raises an OleDb error, upgrade or create them. Database_diagnostic_00 is the entry point:
' it logs the failed command, lets Database_diagnostic_level_05 check the Log and Preference
' tables (or all of them), then replays the saved command through Database_general. Each table
' check goes through part_01, which probes the table with part_02 and a test field with part_04,
' and relies on its On Error handler to turn a failed probe into an upgrade, create or password
' action. The routines share state through the ByRef tDb record and the global uOp flags, with
' uOp.Success reset to False after each call is checked and set from tLocal.Success on exit.
#Region "Imports"

Imports System.Data.OleDb

#End Region
Partial Module Database_common

#Region "Database upgrade"

    Sub Database_diagnostic_00(ByRef tDb As udtDatabase_oledb)

        ' Called_from is captured before Error_write_mega runs and written back straight after, so
        ' whatever that call leaves in uOp.Called_from is undone.
        Dim Called_from As String = uOp.Called_from
        Dim tLocal As udtLocals
        Dim Log_sav As String = ""
        Dim Cmd_str_sav As String = ""
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

        tLocal.Subr = "Database diagnostic 00"
        tLocal.Status = enumStatus.Initiation
        ' In_progress marks the diagnostic run; level_05 clears it on exit unless an all-tables
        ' pass is running.
        uOp.Diagnostics.In_progress = True
        tLocal.Msg = "Performing database level five diagnostic..."
        frmMain.Statuslabel1_set(tLocal.Msg, False)

        tLocal.Status = enumStatus.Null_

        ' Pauses only when a debugger is attached, so a developer can inspect the failing command
        ' before the diagnostic changes anything.
        If System.Diagnostics.Debugger.IsAttached Then
            System.Diagnostics.Debugger.Break()
        End If

        tLocal.Step_ = "Call Error write mega"

        ' The failed command text goes into the error record only when there is one; an empty
        ' Cmd_str records just the table name.
        If tDb.Cmd_str = "" Then
            Error_write_mega(tLocal, "", tDb.Table_name)
        Else
            Error_write_mega(tLocal, "Command string:" + vbCr + tDb.Cmd_str, tDb.Table_name)
        End If

        uOp.Called_from = Called_from

        'FROM: Database_common.Database_diagnostic_level_05()
        'The call sequence has ClearError in But this Is stacked With Error_process()
        Error_clear(tLocal, False)

        'Save some variables in case they've been set by a called subroutine...
        Log_sav = tDb.Table_name
        ' Saved because level_05 and its helpers reassign tDb.Table_name and part_02 sets
        ' tDb.Cmd_str to "" after its probe, so the original command would otherwise be lost.
        Cmd_str_sav = tDb.Cmd_str

        ' Level_05 does nothing when Upgrade_table_name is empty, so defaulting it to the current
        ' table makes the diagnostic check at least that table; a failure on Preference with no
        ' target checks Preference.
        If tDb.Upgrade_table_name = "" Then
            tDb.Upgrade_table_name = tDb.Table_name
        End If

        tLocal.Step_ = "Call Database diagnostic level 05"
        Database_diagnostic_level_05(tDb)

        ' Failure test used after every sub-call: no event name, a False uOp.Success, a pending
        ' error number or an application shutdown each count as failure. Or does not
        ' short-circuit, so all four terms are evaluated.
        If uOp.Event_ = "" Or
            Not uOp.Success Or
            uError.Number <> 0 Or
            uApp.Terminating > 0 Then

            System.Diagnostics.Debugger.Break()

            tLocal.Continue_ = enumBoolean_extended.False_
            tLocal.Error_count += 1
            tLocal.Status = enumStatus.Failed
            tLocal.Success = enumBoolean_extended.False_
            uOp.Success = False

        End If

        ' uOp.Success is forced back to False so the next call's result is not confused with this
        ' one's.
        uOp.Success = False

        'Restore the variables in case they've been changed by a called subroutine...
        If Log_sav <> "" And
            Cmd_str_sav <> "" Then
            ' The original command is replayed only when both a table name and a command were
            ' saved; with either empty, the retry and the clearing of Upgrade_table_name are
            ' skipped.
            tDb.Table_name = Log_sav
            tDb.Cmd_str = Cmd_str_sav
            tLocal.Step_ = "Call Database general"
            ' Re-runs the command that originally failed, now against the checked or upgraded
            ' table.
            Database_general(tDb)
            If uOp.Event_ = "" Or
                Not uOp.Success Or
                uError.Number <> 0 Or
                uApp.Terminating > 0 Then

                System.Diagnostics.Debugger.Break()

                tLocal.Continue_ = enumBoolean_extended.False_
                tLocal.Error_count += 1
                tLocal.Status = enumStatus.Failed
                tLocal.Success = enumBoolean_extended.False_

            End If

            uOp.Success = False

            ' Clearing the target after the retry means the next failure starts with no upgrade
            ' target and the defaulting step above picks its table again.
            tDb.Upgrade_table_name = ""
        End If

        ' Success_check settles tLocal.Success from the accumulated state; the outcome is appended
        ' to the diagnostic results and copied to uOp.Success.
        Success_check(tLocal, True)

        If tLocal.Success = enumBoolean_extended.True_ Then
            frmMain.txtDiagnostic_result_append(tLocal.Subr + " check completion." + vbCrLf)
        Else
            frmMain.txtDiagnostic_result_append(tLocal.Subr + ", step " + tLocal.Step_ + " check failed.")
        End If

        uOp.Subr = ""

        If tLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Checks the tables named by tDb.Upgrade_table_name (uTables.Log, "Preference" or "All"), then
    ''' runs the local database check and, for "All" on a development machine, the all-tables pass.
    ''' The normal exit and the On Error handler share the tail from Exit_Sub onward, with
    ''' Err.Number telling them apart.
    ''' </summary>
    Sub Database_diagnostic_level_05(ByRef tDb As udtDatabase_oledb)

        Dim tLocal As udtLocals
        Dim Cmd_str_sav As String = ""
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

        tLocal.Subr = "Database diagnostic level 05"
        tLocal.Status = enumStatus.Initiation

        On Error GoTo Error_

        ' An empty target means nothing to check; the jump still runs the completion tail.
        If tDb.Upgrade_table_name = "" Then
            GoTo Exit_Sub
        End If

        frmMain.Statuslabel1_set("Running system wide memory diagnostic tests.", uApp.Colours.Alert, FontStyle.Bold)
        uApp.Progressbar_step += 1
        uOp.Diagnostics.In_progress = True

        tLocal.Status = enumStatus.Null_

        tLocal.Step_ = "Main start"

        frmMain.tabDiagnostic_preparation()

        uOp.Success = False

        ' Select Case True with a single case acts as an If: a missing database file is rebuilt
        ' through Memory_create before any table is probed.
        Select Case True

            Case Not System.IO.File.Exists(tDb.Database_loc)
                tLocal.Step_ = "Call Memory create"
                Memory_create(False)
                uOp.Success = False

        End Select

        tLocal.Step_ = "Checking database " + tDb.Database_loc
        frmMain.txtDiagnostic_result_append(tLocal.Step_ + "." + vbCrLf)

        ' The database at uMemory_ProgFiles.Database_loc skips the Log and Preference blocks and
        ' goes straight to the local check with Upgrade_table_name unchanged.
        If tDb.Database_loc = uMemory_ProgFiles.Database_loc Then
            GoTo Check_databases
        End If

        'Diagnostic 01: Table exists and each item is present.

        tLocal.Continue_ = enumBoolean_extended.True_

        ' Each table block runs when the target names that table or is "All". Continue_ stays True
        ' through both blocks, since tLocal is not passed to the calls between, so a failed table
        ' is counted and the next check still runs.
        If tDb.Upgrade_table_name = uTables.Log Or
            tDb.Upgrade_table_name = "All" Then
            tDb.Table_name = uTables.Log
            tLocal.Step_ = "Checking table " + tDb.Table_name
            frmMain.txtDiagnostic_result_append(tLocal.Step_ + "... ")
            ' The definition is built on first use; an empty uDef_Log means Memory_define_Log has
            ' not run yet.
            If uDef_Log.Length = 0 Then
                Memory_define_Log()
            End If
            tLocal.Step_ = "Call Database diagnostic level 05, part 01"
            ' Part_01 resets tDb.Upgrade_table_name to "" on exit unless it is "All", so after a
            ' single-table check the later blocks see an empty target.
            Database_diagnostic_level_05_part_01(tDb, uDef_Log)
            If uOp.Event_ = "" Or
                Not uOp.Success Or
                uError.Number <> 0 Or
                uApp.Terminating > 0 Then

                System.Diagnostics.Debugger.Break()

                tLocal.Error_count = tLocal.Error_count + 1
                tLocal.Status = enumStatus.Failed
                tLocal.Success = enumBoolean_extended.False_

                If tLocal.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo Exit_Sub
                End If

            End If

            uOp.Success = False

        End If

        ' Preference is matched by its literal name here, in part_01 and in part_02, so renaming
        ' the table means changing each literal.
        If tDb.Upgrade_table_name = "Preference" Or
            tDb.Upgrade_table_name = "All" Then
            tDb.Table_name = "Preference"
            tLocal.Step_ = "Checking table " + tDb.Table_name
            frmMain.txtDiagnostic_result_append(tLocal.Step_ + "... ")
            If uDef_Preference.Length = 0 Then
                Memory_define_Preference()
            End If
            tLocal.Step_ = "Call Database diagnostic level 05, part 01"
            Database_diagnostic_level_05_part_01(tDb, uDef_Preference)
            If uOp.Event_ = "" Or
                Not uOp.Success Or
                uError.Number <> 0 Or
                uApp.Terminating > 0 Then

                System.Diagnostics.Debugger.Break()

                tLocal.Error_count = tLocal.Error_count + 1
                tLocal.Status = enumStatus.Failed
                tLocal.Success = enumBoolean_extended.False_

                If tLocal.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo Exit_Sub
                End If

            ElseIf _
                uOp.Success And
                uMachine.Development_machine And
                tDb.Database_loc <> uMemory.Database_loc Then

                'Release the current programs App_revision from the target database
                'to the one in the current database...
                tLocal.Step_ = "Update App_revision in target database"

                ' Runs only when the Preference check succeeded on a development machine and the
                ' checked database is not the one at uMemory.Database_loc; it stamps this build's
                ' App_revision_date, formatted for SQL, onto the row for Name_for_preferences.
                tDb.Table_name = uTables.Preference
                tDb.Cmd_str = "UPDATE " + tDb.Table_name + " SET" + vbCr
                tDb.Cmd_str += "App_revision  ='" + Format(uApp.App_revision_date, uApp.Sql_date_format_for_insert) + "'" + vbCr
                tDb.Cmd_str += "WHERE App_name='" + uApp.Name_for_preferences + "'"

                Database_general(tDb)
                uOp.Success = False

            End If

            'If all goes to plan then add preferences to the table... assuming
            'that they've previously downloaded...
            If uUser.Preferences_loaded Then
                ' Preferences already held in memory are written to the checked table by flagging
                ' them changed before Preferences_write; nothing is written when none were loaded.
                uOp.Success = False
                uUser.Preferences_changed = True
                Preferences_write()
                uOp.Success = False
            End If
            uOp.Success = False

        End If

Check_databases:

        ' After part_01 a single-table target has been cleared, so this local check runs for "All"
        ' or for the ProgFiles path that skipped the table blocks.
        If tDb.Upgrade_table_name <> "" Then
            tLocal.Step_ = "Call Database diagnostic local"
            Database_diagnostic_local(tDb)
            If uOp.Event_ = "" Or
                Not uOp.Success Or
                uError.Number <> 0 Or
                uApp.Terminating > 0 Then

                System.Diagnostics.Debugger.Break()

                tLocal.Error_count = tLocal.Error_count + 1
                tLocal.Status = enumStatus.Failed
                tLocal.Success = enumBoolean_extended.False_

                If tLocal.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo Exit_Sub
                End If

            End If
            uOp.Success = False

        End If

        ' Any target other than "" or "All" is unexpected here; it pauses in the debugger and is
        ' then counted as a failure below.
        If tDb.Upgrade_table_name <> "" And tDb.Upgrade_table_name <> "All" Then
            System.Diagnostics.Debugger.Break()
        End If

        'The upgrade is complete.
        If tDb.Upgrade_table_name = "" Then
            ' An empty target means each requested table was handled, so the upgrade flag set by
            ' part_01 is cleared.
            tDb.Upgrade_in_progress = False
            GoTo Exit_Sub
        ElseIf tDb.Upgrade_table_name = "All" Then
            GoTo Do_all_tables
        End If

        System.Diagnostics.Debugger.Break()

        tLocal.Error_count = tLocal.Error_count + 1
        tLocal.Status = enumStatus.Failed
        tLocal.Success = enumBoolean_extended.False_
        If tLocal.Continue_ <> enumBoolean_extended.True_ Then
            GoTo Exit_Sub
        End If

        '** Dev machine only.
Do_all_tables:

        ' Diagnostic_all_tables runs only on a development machine and not while
        ' All_tables_in_progress is set, so a check made from inside an all-tables pass does not
        ' start another.
        If uMachine.Development_machine Then
            If Not uOp.Diagnostics.All_tables_in_progress Then
                tLocal.Step_ = "Call Diagnostic all tables"
                Diagnostic_all_tables("")
                If uOp.Event_ = "" Or
                    Not uOp.Success Or
                    uError.Number <> 0 Or
                    uApp.Terminating > 0 Then

                    System.Diagnostics.Debugger.Break()

                    tLocal.Error_count = tLocal.Error_count + 1
                    tLocal.Status = enumStatus.Failed
                    tLocal.Success = enumBoolean_extended.False_

                    If tLocal.Continue_ <> enumBoolean_extended.True_ Then
                        GoTo Exit_Sub
                    End If

                End If
                uOp.Success = False
            End If

        End If

Exit_Sub:

        Error_process(tLocal)

Error_:

        If Err.Number <> 0 Then

            Error_captured(tLocal, False)

            If uApp.Terminating > 0 Then
                Exit Sub
            End If

            ' An error number of 0 after capture is treated as a spurious error from clearing;
            ' Resume retries the statement that raised it.
            Select Case tLocal.Error_number

                Case 0 'Sometimes calls to err.clear raise an error - ignore...
                    System.Diagnostics.Debugger.Break()
                    Error_clear(tLocal, False)
                    Resume

            End Select

            ' Any other error goes to Database_error_handler with the current tDb, then continues
            ' into the shared completion steps.
            Database_error_handler(tLocal, tDb)

        End If

        ' In_progress stays set during an all-tables pass so the flag spans the whole pass rather
        ' than each table.
        If Not uOp.Diagnostics.All_tables_in_progress Then
            uOp.Diagnostics.In_progress = False
        End If

        Success_check(tLocal, True)

        If tLocal.Success = enumBoolean_extended.True_ Then
            frmMain.txtDiagnostic_result_append(tLocal.Subr + " check completion." + vbCrLf)
        Else
            frmMain.txtDiagnostic_result_append(tLocal.Subr + ", step " + tLocal.Step_ + " check failed.")
        End If

        frmMain.txtDiagnostic_result_append(vbCrLf)

        'Log the event
        Log_write(tLocal, 0, False)

        uOp.Success = False

        ' The user's last tab is restored only once no diagnostic is in progress; during a pass
        ' the current tab stays shown.
        If Not uOp.Diagnostics.In_progress And
            uUser.Tab_last <> "" Then
            frmMain.tabControl_main.SelectTab(uUser.Tab_last)
        End If

        uOp.Subr = ""
        If tLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Checks one table against tTable_def: a successful probe ends the check, while an exception
    ''' from a probe lands in Error_, which resumes at Upgrade to add fields, create the table or
    ''' reopen with a password according to tLocal.Action.
    ''' </summary>
    Sub Database_diagnostic_level_05_part_01(ByRef tDb As udtDatabase_oledb, _
                                             ByRef tTable_def As udtMemory_fields)

        Dim tLocal As udtLocals
        Dim tSearch As udtSearch
        Dim Error_msg As String = ""
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

        tLocal.Subr = "Database diagnostic level 05, part 01"

        tLocal.Status = enumStatus.Initiation

        On Error GoTo Error_

        uOp.Subr = tLocal.Subr
        tLocal.Continue_ = enumBoolean_extended.True_

        tLocal.Status = enumStatus.Null_
        tLocal.Step_ = "Main start"

        ' Marks tDb as upgrading; level_05 clears the flag once its target is done.
        tDb.Upgrade_in_progress = True
        uApp.Progressbar_steps_total += 1

        ' The table name comes from the definition, replacing whatever the caller left in tDb.
        tDb.Table_name = tTable_def.Table_name

        tLocal.Step_ = "Check if the table exists"
        ' Part_02 has no handler, so a missing table raises here and control passes to Error_;
        ' uOp.Success is True only when the probe query ran.
        Database_diagnostic_level_05_part_02(tDb)

        If uOp.Success Then

            uOp.Success = False

            tLocal.Step_ = "If the table exists, check each field"

            'Check if a specific field is present.
            Database_diagnostic_level_05_part_04(tDb, tTable_def, tTable_def.Test_field)

            'Get the message back including the name of the field... if it's -1
            'update it and try again, if -2 then checks are complete...
            'If tDb.Upgrade_counter = 1 or the table isn't upgraded then function will
            'generate an error with details of the field. Error_msg is used to capture
            'this information and pass it to Database_upgrade...
            If tDb.Upgrade_counter < 2 And
                Error_msg <> "" And
                tDb.Upgrade_table_name <> "All" Then
                ' Removes the fixed text around the unknown-field message so only the field name
                ' remains, e.g. "...unknown field name: 'Notes'.  Make sure..." becomes Notes.
                Error_msg = Replace(Error_msg, "The INSERT INTO statement contains the following unknown field name: '", "")
                Error_msg = Replace(Error_msg, "'.  Make sure you have typed the name correctly, and try the operation again.", "")
            Else
                Error_msg = ""
            End If
        End If

        uOp.Success = False

' Reached by falling through after the probes or by Resume Upgrade from Error_; only the three
' action values below do any work.
Upgrade:

        If tLocal.Action = enumActions.Upgrade Then 'Upgrade.
            frmMain.txtDiagnostic_result_append("Adding fields to " + tDb.Table_name + "... ")
            ' A field name held in tDb.Error_ is used when Error_msg is empty, so the insert
            ' targets the reported field.
            If Error_msg = "" And tDb.Error_ <> "" Then
                Error_msg = tDb.Error_
            End If
            If Error_msg = "" Then
                tLocal.Step_ = "Call Database upgrade insert"
                ' With no field name Database_upgrade_insert is passed "", leaving it to work from
                ' tTable_def.
                Database_upgrade_insert(tDb, tTable_def, "")
                'Strip out the last two ", " from the string:
                tSearch.Keyword = Left(tSearch.Keyword, Math.Max(Len(tSearch.Keyword) - 2, 0))
                ' Math.Max keeps the length given to Left at zero or more, so a keyword shorter
                ' than two characters becomes "" instead of raising.
                tLocal.Step_ = "Fields added to " + tTable_def.Table_name + " table; " + Trim(tSearch.Keyword)
            Else
                Error_msg = Replace(Error_msg, "The INSERT INTO statement contains the following unknown field name: '", "")
                Error_msg = Replace(Error_msg, "'.  Make sure you have typed the name correctly, and try the operation again.", "")
                tLocal.Step_ = "Call Database upgrade insert"
                ' On success the field name goes into the step text; on failure the error is
                ' counted and the method leaves through Exit_Sub.
                Database_upgrade_insert(tDb, tTable_def, Error_msg)
                If uOp.Success Then
                    tLocal.Step_ = "Fields added to " + tTable_def.Table_name + " table; " + Error_msg
                    Error_msg = ""
                Else

                    System.Diagnostics.Debugger.Break()

                    tLocal.Error_count = tLocal.Error_count + 1
                    tLocal.Status = enumStatus.Failed
                    tLocal.Success = enumBoolean_extended.False_
                    GoTo Exit_Sub

                End If
            End If
            '***** RESTART!!!!!
            tLocal.Step_ = "Test it again"
            ' Table_name is reassigned so the retest probes tTable_def's table whatever the insert
            ' left there. Any error raised by the retest goes back to Error_, so the upgrade
            ' repeats while Database_error_handler keeps choosing an action.
            tDb.Table_name = tTable_def.Table_name
            Database_diagnostic_level_05_part_04(tDb, tTable_def, tTable_def.Test_field)
            frmMain.ToolStripProgressBar1_set(True)

        ElseIf tLocal.Action = enumActions.Create Then 'Create.
            tLocal.Step_ = "Call Database table create"

            Database_table_create(tDb, tTable_def)

            If uOp.Success Then
                ' A newly created Preference table receives its first record straight away; other
                ' tables are left empty.
                If tTable_def.Table_name = "Preference" Then
                    'Insert the first record only...
                    tLocal.Step_ = "Call Preferences insert first"
                    Preferences_insert_first()
                    uOp.Success = False
                End If
                ' Success is True only long enough for Log_write to record the creation, then
                ' returns to Null_ so Success_check at the end decides the result.
                tLocal.Success = enumBoolean_extended.True_
                tLocal.Step_ = "Table " + tTable_def.Table_name + " added to " + tDb.Database_loc
                Log_write(tLocal, 0, False)
                tLocal.Success = enumBoolean_extended.Null_
                uOp.Success = False
            Else

                System.Diagnostics.Debugger.Break()

                tLocal.Error_count = tLocal.Error_count + 1
                tLocal.Status = enumStatus.Failed
                tLocal.Success = enumBoolean_extended.False_
                GoTo Exit_Sub

            End If
            uOp.Success = False

        ElseIf tLocal.Action = enumActions.Add_password Then
            ' Turns the password on, reopens tDb with Database_instantiate and repeats the whole
            ' check recursively on the same definition.
            tDb.Use_password = enumBoolean_extended.True_
            Database_instantiate(tDb)
            Database_diagnostic_level_05_part_01(tDb, tTable_def)
            uOp.Success = False

        End If

Exit_Sub:

        Error_process(tLocal)

' Also reached by falling through from Exit_Sub; Err.Number separates the two paths.
Error_:

        If Err.Number <> 0 Then
            Error_captured(tLocal, False)
            ' During shutdown the error is only captured and the method goes straight to its
            ' completion steps.
            If uApp.Terminating = 0 Then
                uOp.Called_from = tLocal.Subr
                Database_error_handler(tLocal, tDb)
                Error_clear(tLocal, False)
                ' Resume clears the error, so Resume Error_ re-enters this block with Err.Number 0
                ' and goes on to completion; any other action resumes at Upgrade with Success
                ' reset to Null_.
                If tLocal.Action = enumActions.Null Then
                    Resume Error_
                End If
                tLocal.Success = enumBoolean_extended.Null_
                Resume Upgrade
            End If

        End If

        Success_check(tLocal, True)

        'Log the event
        Log_write(tLocal, 0, False)

        uOp.Success = False

        'Reset Upgrade_table_name to "" to mark this as complete...
        If tDb.Upgrade_table_name <> "All" Then
            ' Keeping "All" lets level_05 go on to its remaining tables and the all-tables pass;
            ' any other target is cleared, which level_05 reads as completion.
            tDb.Upgrade_table_name = ""
        End If

        frmMain.Statuslabel1_set("Running system wide memory diagnostic tests.", uApp.Colours.Alert, FontStyle.Bold)
        uOp.Subr = ""
        If tLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Probes a table with SELECT TOP 1, so a missing table makes Fill raise into the calling
    ''' method's handler; with no handler here, uOp.Success becomes True only when the query
    ''' succeeds.
    ''' </summary>
    Private Sub Database_diagnostic_level_05_part_02(ByRef tDb As udtDatabase_oledb)

        Dim tLocal As udtLocals
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

        tLocal.Subr = "Database diagnostic level 05, part 02"

        tLocal.Step_ = "Check if the table exists"
        tDb.Rows_affected = 0
        tLocal.Step_ = "Check table " + tDb.Table_name
        tDb.Cmd_str = "SELECT TOP 1 * FROM " + tDb.Table_name
        If tDb.Table_name = "Preference" Then
            ' For Preference the probe is narrowed to this application's row; OleDb binds the ?
            ' marker by position, so the parameter name "Test_field" is only a label.
            tDb.Cmd_str += " WHERE " + uDef_Preference.Test_field + "=?"
        End If
        tDb.Data_adapter = New Data.OleDb.OleDbDataAdapter(tDb.Cmd_str, tDb.Conn_str)
        If tDb.Table_name = "Preference" Then
            tDb.Data_adapter.SelectCommand.Parameters.AddWithValue("Test_field", uApp.Name_for_preferences)
        End If
        tDb.Dataset = New Data.DataSet

        tLocal.Step_ = "Dataset fill"
        tDb.Data_adapter.Fill(tDb.Dataset, tDb.Table_name)
        tLocal.Step_ = "Dataset read"
        ' Rows_affected ends as 0 or 1 because of TOP 1; an existing but empty table still counts
        ' as present.
        tDb.Rows_affected = tDb.Dataset.Tables(tDb.Table_name).Rows.Count
        ' Cmd_str is cleared here, which is why Database_diagnostic_00 keeps its own copy before
        ' the checks.
        tDb.Cmd_str = ""

        frmMain.txtDiagnostic_result_append("Table " + tDb.Table_name + " exists. ")

        tLocal.Step_ = "Dataset clear"
        tDb.Dataset.Clear()
        tDb.Dataset.Dispose()
        tDb.Dataset = Nothing
        tDb.Data_adapter.Dispose()
        tDb.Data_adapter = Nothing
        uOp.Success = True

    End Sub

    ''' <summary>
    ''' Probes whether tField exists in tDb's table by selecting it for the row whose App_name
    ''' equals uApp.Internal_name; an unknown field or table raises to the calling method, otherwise
    ''' Rows_affected is 0 or 1.
    ''' </summary>
    Private Sub Database_diagnostic_level_05_part_03(ByRef tDb As udtDatabase_oledb, _
                                                     ByVal tField As String)

        Dim tLocal As udtLocals
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

        tLocal.Subr = "Database diagnostic level 05, part 03"

        tLocal.Step_ = "Check if a record exists"
        tDb.Rows_affected = 0
        tLocal.Step_ = "Check " + tDb.Table_name
        tDb.Cmd_str = "SELECT TOP 1 " + tField + " FROM " + tDb.Table_name + " WHERE App_name=?"
        tDb.Data_adapter = New Data.OleDb.OleDbDataAdapter(tDb.Cmd_str, tDb.Conn_str)
        tDb.Data_adapter.SelectCommand.Parameters.AddWithValue("App_name", uApp.Internal_name)
        tDb.Dataset = New Data.DataSet

        tLocal.Step_ = "Dataset fill"
        tDb.Data_adapter.Fill(tDb.Dataset, tDb.Table_name)
        tLocal.Step_ = "Dataset read"
        tDb.Rows_affected = tDb.Dataset.Tables(tDb.Table_name).Rows.Count

        tLocal.Step_ = "Dataset clear"
        tDb.Dataset.Clear()
        tDb.Dataset.Dispose()
        tDb.Dataset = Nothing
        tDb.Data_adapter.Dispose()
        tDb.Data_adapter = Nothing
        tDb.Cmd_str = ""
        ' Unlike part_02 it leaves uOp.Success untouched and clears uOp.Subr instead.
        uOp.Subr = ""

    End Sub

#End Region

End Module
