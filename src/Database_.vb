''' <summary>
''' Sets up and seeds this app's own database content. It points gBas.Db, gFp.Db and gSas.Db at the
''' connection already held in uMemory, and it defines in-memory table layouts. It checks the tables
''' named in an upgrade request, inserts a sample bank account, plan with lines, and set-asides,
''' reads and writes three app-specific preferences, and applies renaming data fixes. Results travel
''' through the global uOp: a routine usually clears uOp.Success after reading a callee's result,
''' and at its end sets it True only when its local uLoc.Success is True_. Order matters: the sample
''' bank account must be found or created first, because the plan, its lines and the set-asides are
''' all keyed on gBas.Account_id. Plan lines also need gFp.Fp_id from Fp_id_get, and table layouts
''' are filled lazily when their Length is 0, using parallel arrays indexed from 1.
''' </summary>
Module Database_

    Public Const cDatabase_version As Date = #2/15/2022#

    ''' <summary>
    ''' Gives each of the three database records its own OleDbCommand and DataSet while sharing
    ''' uMemory's database location, connection string and connection object, so their command text
    ''' and filled tables stay separate but every statement reaches the same database. uMemory must
    ''' already be set up, since uMemory.Cmd.Connection is read for each record; if uMemory.Cmd is
    ''' Nothing the first such read throws a NullReferenceException.
    ''' </summary>
    Public Sub Database_instantiate_local()
        '--------------------------------------------------------------------------------------------------
        ' Main for instantiate local in Database_
        '--------------------------------------------------------------------------------------------------
        Dim uLoc As udtLocals

        ' Status is Initiation only for this first log entry and is switched to Null_ before the
        ' work begins.
        uLoc.Subr = "Database instantiate local"
        uLoc.Status = enumStatus.Initiation
        Log_write(uLoc, 0, False)

        uOp.Subr = uLoc.Subr
        ' uOp.Success starts False so a caller reading it early sees failure; uLoc.Success starts
        ' Null_, and since the final test accepts only True_, it must have become True_ by the end
        ' for the caller to see success.
        uOp.Success = False ' Assume failure
        uLoc.Success = enumBoolean_extended.Null_ ' Set temporary success

        ' Adds one step to the progress total, matched by the single
        ' ToolStripProgressBar1_set(True) call near the end of this routine.
        uApp.Progressbar_steps_total += 1

        uLoc.Status = enumStatus.Null_
        uLoc.Step_ = "Main start"

        uLoc.Step_ = "Instantiate uncommon database(s)"
        ' All three records use the same database file and connection string as uMemory, and each
        ' starts on its own default table name.
        gBas.Db.Database_loc = uMemory.Database_loc
        gBas.Db.Conn_str = uMemory.Conn_str
        gBas.Db.Table_name = gBas.Default_table_name
        ' A new command per record keeps each Cmd_str apart, but its Connection is taken from
        ' uMemory.Cmd, and OleDbConnection is a reference type, so opening or closing that
        ' connection affects every record at once.
        gBas.Db.Cmd = New OleDb.OleDbCommand
        gBas.Db.Cmd.Connection = uMemory.Cmd.Connection
        gBas.Db.Conn = uMemory.Conn
        ' A fresh DataSet per record means tables filled through one record are not visible
        ' through the others.
        gBas.Db.Dataset = New DataSet
        ' Rows_affected starts at 0, so a test of the count before any query sees no rows.
        gBas.Db.Rows_affected = 0
        gBas.Db.Indent = uMemory.Indent

        ' Same wiring for the record that the plan and plan-line sample code uses for every
        ' statement.
        gFp.Db.Database_loc = uMemory.Database_loc
        gFp.Db.Conn_str = uMemory.Conn_str
        gFp.Db.Table_name = gFp.Default_table_name
        gFp.Db.Cmd = New OleDb.OleDbCommand
        gFp.Db.Cmd.Connection = uMemory.Cmd.Connection
        gFp.Db.Conn = uMemory.Conn
        gFp.Db.Dataset = New DataSet
        gFp.Db.Rows_affected = 0
        gFp.Db.Indent = uMemory.Indent

        ' Same wiring for the record that the set-aside sample code uses.
        gSas.Db.Database_loc = uMemory.Database_loc
        gSas.Db.Conn_str = uMemory.Conn_str
        gSas.Db.Table_name = gSas.Default_table_name
        gSas.Db.Cmd = New OleDb.OleDbCommand
        gSas.Db.Cmd.Connection = uMemory.Cmd.Connection
        gSas.Db.Conn = uMemory.Conn
        gSas.Db.Dataset = New DataSet
        gSas.Db.Indent = uMemory.Indent

        uLoc.Step_ = "Check the connection of data sources"

        uLoc.Step_ = "Set database connection dependants"

        ' Closing sequence shared by most routines in this module: Error_process and Success_check
        ' receive the local uLoc, then Log_write records the outcome.
        Error_process(uLoc)
        Success_check(uLoc, True)

        Log_write(uLoc, 0, False)

        ' Set False before the progress update, then given its final value below from
        ' uLoc.Success.
        uOp.Success = False
        frmMain.ToolStripProgressBar1_set(True)

        ' Return values
        uOp.Subr = ""
        ' Only True_ counts as success; Null_ and False_ both leave uOp.Success False for the
        ' caller.
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Fills uDef_Preference with the Preference table's layout: five parallel arrays sized 0 to
    ''' Length, slot 0 unused and fields at 1 through 42. Length must equal the highest index
    ''' assigned, so adding a column means raising Length and adding a name and type pair at the new
    ''' index; a 43rd field needs Length = 43. Unlike the other Memory_define routines here, it
    ''' writes to uDef_Preference rather than a gDef_ record.
    ''' </summary>
    Public Sub Memory_define_Preference()
        '------------------------------------------------------------------------------------------------------------
        'Purpose:   Defines the preference table in memory
        '------------------------------------------------------------------------------------------------------------
        uDef_Preference.Table_name = "Preference"
        ' uOp.Subr names this routine while it runs and is cleared to an empty string at the end.
        uOp.Subr = "Memory define " & uDef_Preference.Table_name

        ' App_name, field 2, is the test field for this layout.
        uDef_Preference.Test_field = "App_name"
        uDef_Preference.Length = 42
        ' ReDim with 0 To Length gives Length + 1 elements, here 43, so the 1-based indices below
        ' fit and index 0 stays empty.
        ReDim uDef_Preference.Field_name(0 To uDef_Preference.Length)
        ReDim uDef_Preference.Field_type(0 To uDef_Preference.Length)
        ReDim uDef_Preference.Field_value(0 To uDef_Preference.Length)
        ReDim uDef_Preference.Condition_operator(0 To uDef_Preference.Length)
        ReDim uDef_Preference.Condition_value(0 To uDef_Preference.Length)

        ' Field_type holds type names as text; the layouts in this module use Autoincrement, Text,
        ' Single, Date, Bit, Short and Integer.
        uDef_Preference.Field_name(1) = "Id"
        uDef_Preference.Field_type(1) = "Autoincrement"
        uDef_Preference.Field_name(2) = "App_name"
        uDef_Preference.Field_type(2) = "Text"
        uDef_Preference.Field_name(3) = "App_build"
        uDef_Preference.Field_type(3) = "Single"
        uDef_Preference.Field_name(4) = "App_revision"
        uDef_Preference.Field_type(4) = "Date"
        uDef_Preference.Field_name(5) = "Branch"
        uDef_Preference.Field_type(5) = "Text"
        uDef_Preference.Field_name(6) = "Country"
        uDef_Preference.Field_type(6) = "Text"
        uDef_Preference.Field_name(7) = "Corporation"
        uDef_Preference.Field_type(7) = "Text"
        uDef_Preference.Field_name(8) = "Currency_"
        uDef_Preference.Field_type(8) = "Text"
        uDef_Preference.Field_name(9) = "Currency_format"
        uDef_Preference.Field_type(9) = "Text"
        uDef_Preference.Field_name(10) = "Currency_symbol"
        uDef_Preference.Field_type(10) = "Text"
        uDef_Preference.Field_name(11) = "Appdata_emailed"
        uDef_Preference.Field_type(11) = "Bit"
        uDef_Preference.Field_name(12) = "Environment_dump_completed_date"
        uDef_Preference.Field_type(12) = "Date"
        uDef_Preference.Field_name(13) = "First_run_completed_date"
        uDef_Preference.Field_type(13) = "Date"
        uDef_Preference.Field_name(14) = "First_run_wizard"
        uDef_Preference.Field_type(14) = "Bit"
        uDef_Preference.Field_name(15) = "First_run_wizard_step"
        uDef_Preference.Field_type(15) = "Single"
        uDef_Preference.Field_name(16) = "First_run_wizard_completed"
        uDef_Preference.Field_type(16) = "Bit"
        uDef_Preference.Field_name(17) = "Main_height"
        uDef_Preference.Field_type(17) = "Single"
        uDef_Preference.Field_name(18) = "Main_left"
        uDef_Preference.Field_type(18) = "Single"
        uDef_Preference.Field_name(19) = "Main_top"
        uDef_Preference.Field_type(19) = "Single"
        uDef_Preference.Field_name(20) = "Main_width"
        uDef_Preference.Field_type(20) = "Single"
        uDef_Preference.Field_name(21) = "Memory_check_completed_date"
        uDef_Preference.Field_type(21) = "Date"
        uDef_Preference.Field_name(22) = "Min_sys_tray"
        uDef_Preference.Field_type(22) = "Bit"
        uDef_Preference.Field_name(23) = "Reg_email"
        uDef_Preference.Field_type(23) = "Text"
        uDef_Preference.Field_name(24) = "Reg_30_day_trial"
        uDef_Preference.Field_type(24) = "Bit"
        uDef_Preference.Field_name(25) = "Reg_30_day_trial_from_date"
        uDef_Preference.Field_type(25) = "Date"
        uDef_Preference.Field_name(26) = "Reg_30_day_trial_20_days_notified"
        uDef_Preference.Field_type(26) = "Bit"
        uDef_Preference.Field_name(27) = "Reg_code"
        uDef_Preference.Field_type(27) = "Text"
        uDef_Preference.Field_name(28) = "Reg_code_sent"
        uDef_Preference.Field_type(28) = "Bit"
        uDef_Preference.Field_name(29) = "Registered"
        uDef_Preference.Field_type(29) = "Bit"
        uDef_Preference.Field_name(30) = "Speech"
        uDef_Preference.Field_type(30) = "Single"
        uDef_Preference.Field_name(31) = "Start_home_tab"
        uDef_Preference.Field_type(31) = "Single"
        uDef_Preference.Field_name(32) = "Start_maximised"
        uDef_Preference.Field_type(32) = "Bit"
        uDef_Preference.Field_name(33) = "Tab_last"
        uDef_Preference.Field_type(33) = "Text"
        uDef_Preference.Field_name(34) = "Theme"
        uDef_Preference.Field_type(34) = "Single"
        uDef_Preference.Field_name(35) = "User_first_name"
        uDef_Preference.Field_type(35) = "Text"
        uDef_Preference.Field_name(36) = "User_database_loc"
        uDef_Preference.Field_type(36) = "Text"
        uDef_Preference.Field_name(37) = "Updated"
        uDef_Preference.Field_type(37) = "Date"
        ' Fields 38, 41 and 42 carry the Financier_ prefix. The preference load and write routines
        ' below build their column names as uApp.Name_short plus the suffixes _bank_account_last,
        ' _New_fp_copy_from_previous and _Personal, so these entries correspond to them when
        ' Name_short is Financier. Field 40 has no counterpart in those routines.
        uDef_Preference.Field_name(38) = "Financier_Bank_account_last"
        uDef_Preference.Field_type(38) = "Text"
        uDef_Preference.Field_name(39) = "Financier_Import_path"
        uDef_Preference.Field_type(39) = "Text"
        uDef_Preference.Field_name(40) = "Financier_Last_period"
        uDef_Preference.Field_type(40) = "Text"
        uDef_Preference.Field_name(41) = "Financier_New_fp_copy_from_previous"
        uDef_Preference.Field_type(41) = "Single"
        uDef_Preference.Field_name(42) = "Financier_Personal"
        uDef_Preference.Field_type(42) = "Single"

        uOp.Subr = ""

    End Sub

    ''' <summary>
    ''' Runs only when tDb.Upgrade_table_name is non-empty. Each table whose name equals it, or
    ''' every table when it is "All", is checked against its in-memory layout through
    ''' Database_diagnostic_level_05_part_01. The sample inserts sit outside those table tests, so
    ''' they run on every non-empty call. For example, Upgrade_table_name = gTables.Setaside still
    ''' checks, and may insert, the sample bank account and plan. The bank account sample comes
    ''' first because the later samples read gBas.Account_id.
    ''' </summary>
    Public Sub Database_diagnostic_local(ByRef tDb As udtDatabase_oledb)
        '---------------------------------------------------------------------------------------------------
        ' Classifies and processes one-off diagnostics - bespoke to the app
        ' Note: THE DATABASE MUST BE REPAIRED BEFORE USING THIS FUNCTION FOR SYNTAX DETECTION
        '---------------------------------------------------------------------------------------------------
        Dim uLoc As udtLocals

        uLoc.Subr = "Database diagnostic local"
        uLoc.Status = enumStatus.Initiation

        ' Normal check(s)

        If tDb.Upgrade_table_name = "" Then
            ' Do nothing
        Else

            ' Continue_ is set to True_ here and nothing in this routine changes it. Each failure
            ' test below therefore counts the error and marks failure but never takes GoTo
            ' Exit_Sub, and the remaining tables and samples still run.
            uLoc.Continue_ = enumBoolean_extended.True_
            ' Steps_to_complete starts at 3 and gains 1 per selected table; Steps_completed rises
            ' after every table block and every sample call. With "All" the total is 3 + 4 = 7 and
            ' seven increments run, so the two counts agree.
            uLoc.Steps_to_complete = 3

            uLoc.Status = enumStatus.Null_

            uLoc.Step_ = "Main start"

            ' ====================================================================================================
            ' ===  TABLES  =======================================================================================
            ' ====================================================================================================

            uLoc.Step_ = "Test if actions needed"
            ' The condition is constant, so the block always runs; it encloses the whole sequence
            ' so that the Exit_Sub label at its end falls just before Error_process.
            If True Then

                ' -----------------------------------
                ' Table bank_account

                If tDb.Upgrade_table_name = gTables.Bank_account Or tDb.Upgrade_table_name = "All" Then
                    ' Selected only when Upgrade_table_name names this table or is "All";
                    ' tDb.Table_name is switched to it before the check.
                    uLoc.Steps_to_complete += 1
                    tDb.Table_name = gTables.Bank_account

                    uLoc.Step_ = "Checking table " & tDb.Table_name
                    ' The step text ends in "... " so the diagnostic box shows which table is
                    ' being checked before any result text follows.
                    frmMain.txtDiagnostic_result_append(uLoc.Step_ & "... ")

                    ' A Length of 0 is taken as not yet defined; Memory_define_Bank_account then
                    ' sizes and fills gDef_Bank_account, so later calls reuse it without
                    ' rebuilding.
                    If gDef_Bank_account.Length = 0 Then
                        Memory_define_Bank_account()
                    End If

                    uLoc.Step_ = "Call Database diagnostic level 05, part 01"
                    ' tDb is passed ByRef together with the layout; the outcome comes back through
                    ' uOp and uError rather than a return value.
                    Database_diagnostic_level_05_part_01(tDb, gDef_Bank_account)

                    uOp.Subr = uLoc.Subr
                    ' A call counts as failed when it left no uOp.Event_, reported Success False,
                    ' left a non-zero uError.Number, or the app has started terminating; any one
                    ' of the four is enough.
                    If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                        Debugger.Break()
                        uLoc.Error_count += 1
                        uLoc.Status = enumStatus.Failed
                        uLoc.Success = enumBoolean_extended.False_
                        If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                            GoTo Exit_Sub
                        End If
                    End If

                    ' Cleared after each test so the next call's result is read fresh and a True
                    ' left over from this call cannot pass the next check.
                    uOp.Success = False

                End If
                uLoc.Steps_completed += 1
                uLoc.Step_ = "Call Bank account insert sample"
                ' uLoc.Changed goes in ByRef and is set True by the sample routine when it inserts
                ' rows; nothing here sets it back to False.
                Insert_sample_bank_account(uLoc.Changed)

                uOp.Subr = uLoc.Subr
                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Debugger.Break()
                    uLoc.Error_count += 1
                    uLoc.Status = enumStatus.Failed
                    uLoc.Success = enumBoolean_extended.False_
                    If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                        GoTo Exit_Sub
                    End If
                End If

                uOp.Success = False
                uLoc.Steps_completed += 1

                ' -----------------------------------
                ' Table financial_plan

                If tDb.Upgrade_table_name = gTables.Financial_plan Or tDb.Upgrade_table_name = "All" Then
                    uLoc.Steps_to_complete += 1
                    tDb.Table_name = gTables.Financial_plan

                    uLoc.Step_ = "Checking table " & tDb.Table_name
                    frmMain.txtDiagnostic_result_append(uLoc.Step_ & "... ")

                    ' Lazy definition of the plan layout on first use, as for bank accounts.
                    If gDef_Financial_plan.Length = 0 Then
                        Memory_define_Financial_plan()
                    End If

                    uLoc.Step_ = "Call Database diagnostic level 05, part 01"
                    Database_diagnostic_level_05_part_01(tDb, gDef_Financial_plan)

                    If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                        Debugger.Break()
                        uLoc.Error_count += 1
                        uLoc.Status = enumStatus.Failed
                        uLoc.Success = enumBoolean_extended.False_
                        If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                            GoTo Exit_Sub
                        End If
                    End If

                    uOp.Success = False

                End If
                uLoc.Steps_completed += 1
                uLoc.Step_ = "Call Financial plan insert sample"
                ' Must follow the bank account sample: the plan is looked up and inserted under
                ' gBas.Account_id, which that routine sets.
                Insert_sample_financial_plan(uLoc.Changed)

                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Debugger.Break()
                    uLoc.Error_count += 1
                    uLoc.Status = enumStatus.Failed
                    uLoc.Success = enumBoolean_extended.False_
                    If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                        GoTo Exit_Sub
                    End If
                End If

                uOp.Success = False
                uLoc.Steps_completed += 1

                ' -----------------------------------
                ' Table financial_plan_line

                If tDb.Upgrade_table_name = gTables.Financial_plan_line Or tDb.Upgrade_table_name = "All" Then
                    uLoc.Steps_to_complete += 1
                    tDb.Table_name = gTables.Financial_plan_line

                    uLoc.Step_ = "Checking table " & tDb.Table_name
                    frmMain.txtDiagnostic_result_append(uLoc.Step_ & "... ")

                    If gDef_Financial_plan_line.Length = 0 Then
                        Memory_define_Financial_plan_line()
                    End If

                    uLoc.Step_ = "Call Database diagnostic level 05, part 01"
                    Database_diagnostic_level_05_part_01(tDb, gDef_Financial_plan_line)

                    If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                        Debugger.Break()
                        uLoc.Error_count += 1
                        uLoc.Status = enumStatus.Failed
                        uLoc.Success = enumBoolean_extended.False_
                        If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                            GoTo Exit_Sub
                        End If
                    End If

                    uOp.Success = False

                End If
                ' No sample call follows this table's check; plan lines are inserted inside the
                ' third step of Insert_sample_financial_plan.
                uLoc.Steps_completed += 1

                ' -----------------------------------
                ' Table setaside

                If tDb.Upgrade_table_name = gTables.Setaside Or tDb.Upgrade_table_name = "All" Then
                    uLoc.Steps_to_complete += 1
                    tDb.Table_name = gTables.Setaside

                    uLoc.Step_ = "Checking table " & tDb.Table_name
                    frmMain.txtDiagnostic_result_append(uLoc.Step_ & "... ")

                    If gDef_Setaside.Length = 0 Then
                        Memory_define_Setaside()
                    End If

                    uLoc.Step_ = "Call Database diagnostic level 05, part 01"
                    Database_diagnostic_level_05_part_01(tDb, gDef_Setaside)

                    If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                        Debugger.Break()
                        uLoc.Error_count += 1
                        uLoc.Status = enumStatus.Failed
                        uLoc.Success = enumBoolean_extended.False_
                        If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                            GoTo Exit_Sub
                        End If
                    End If

                    uOp.Success = False

                End If
                uLoc.Steps_completed += 1

                uLoc.Step_ = "Call Set aside insert sample"
                ' Set-asides are keyed on gBas.Account_id as well, so this call also relies on the
                ' bank account sample having run earlier in the sequence.
                Insert_sample_set_aside(uLoc.Changed)

                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Debugger.Break()
                    uLoc.Error_count += 1
                    uLoc.Status = enumStatus.Failed
                    uLoc.Success = enumBoolean_extended.False_
                    If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                        GoTo Exit_Sub
                    End If
                End If

                uOp.Success = False
                uLoc.Steps_completed += 1

' Reached by falling through after the last sample; the GoTo statements that target it are not
' taken while Continue_ is True_.
Exit_Sub:
            End If

            ' The summary calls run on every non-empty call, whether the checks passed or not.
            Error_process(uLoc)

            Success_check(uLoc, True)

            ' Return values
            uOp.Subr = ""
            ' A failed pass also calls Debugger.Break here, in addition to the breaks at each
            ' failing step.
            If uLoc.Success = enumBoolean_extended.True_ Then
                uOp.Success = True
            Else
                uOp.Success = False
                Debugger.Break()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies three app-specific preferences from the first row of
    ''' tDb.Dataset.Tables(tDb.Table_name) into gBas and gUser. The caller must have filled that
    ''' table with at least one row whose columns are named uApp.Name_short plus each suffix; an
    ''' empty table or a missing column raises an exception at the first read. Any null value flags
    ''' uUser.Preferences_changed, and for the two enumeration preferences the current gUser value
    ''' is kept.
    ''' </summary>
    Public Sub Preferences_load_local(ByRef tDb As udtDatabase_oledb)
        '---------------------------------------------------------------------------------------------------------------------------
        Dim uLoc As udtLocals
        Dim uSearch As udtSearch

        uLoc.Subr = "Preferences load local"

        ' Exceptions for development
        If uMachine.Development_machine Then
            ' On a development machine the app is treated as registered, whatever the stored
            ' preferences say.
            uReg.Registered = True
        End If

        uLoc.Step_ = "Main start"

        uLoc.Step_ = "Shared partial begin"

        uLoc.Step_ = "Shared partial end"

        ' -----------------------------
        ' First run wizard
        ' -----------------------------

        ' Bank_account_last
        uSearch.Keyword = uApp.Name_short & "_bank_account_last"
        ' The stored name is ignored while First_run_wizard_step is 7 or less. For example, step 5
        ' with "Savings" stored still gives "Sample bank account" and flags the preferences as
        ' changed. Or evaluates both sides, so the column is read even when the step test alone
        ' decides.
        If IsDBNull(tDb.Dataset.Tables(tDb.Table_name).Rows(0)(uSearch.Keyword)) = True _
                    Or uUser.First_run_wizard_step <= 7 Then
            gBas.Account_name = "Sample bank account"
            uUser.Preferences_changed = True
        Else
            ' With the step above 7 and a value stored, that value is used as text through
            ' ToString.
            gBas.Account_name = tDb.Dataset.Tables(tDb.Table_name).Rows(0)(uSearch.Keyword).ToString
        End If

        ' New_fp_copy_from_previous
        uSearch.Keyword = uApp.Name_short & "_New_fp_copy_from_previous"
        ' A null leaves gUser.New_fp_copy_from_previous as it was; only the changed flag is
        ' raised.
        If IsDBNull(tDb.Dataset.Tables(tDb.Table_name).Rows(0)(uSearch.Keyword)) Then
            uUser.Preferences_changed = True
        Else
            ' The stored number is converted with CType straight to enumBoolean_extended; there is
            ' no test that it matches a defined member.
            gUser.New_fp_copy_from_previous = CType((tDb.Dataset.Tables(tDb.Table_name).Rows(0)(uSearch.Keyword)), enumBoolean_extended)
        End If

        ' Personal
        uSearch.Keyword = uApp.Name_short & "_Personal"
        If IsDBNull(tDb.Dataset.Tables(tDb.Table_name).Rows(0)(uSearch.Keyword)) Then
            uUser.Preferences_changed = True
        Else
            ' Same conversion as above, for the Personal preference.
            gUser.Personal = CType((tDb.Dataset.Tables(tDb.Table_name).Rows(0)(uSearch.Keyword)), enumBoolean_extended)
        End If

        ' --------------------------------------------------------
        ' Conclusion
        Success_check(uLoc, True)

        ' --------------------------------------------------------
        ' Return values
        uOp.Subr = ""
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Debugger.Break()
        End If

    End Sub

    ''' <summary>
    ''' Appends three "column=value, " pieces for the app-specific preferences to a SET list the
    ''' caller is building in tCmd_str, passed ByRef. Each piece ends in a comma and vbCr, so the
    ''' caller must add at least one more assignment or the rest of the statement after these.
    ''' Column names are uApp.Name_short plus the same suffixes the load routine reads; the padding
    ''' spaces only align the text.
    ''' </summary>
    Public Sub Preferences_write_local(ByRef tCmd_str As String)
        '---------------------------------------------------------------------------------------------------------------------------
        Dim uLoc As udtLocals

        uLoc.Subr = "Preferences write local"

        ' Single quotes in the account name are doubled for SQL, so Kids' fund becomes 'Kids''
        ' fund'; without this a quote in the name would end the string literal early.
        tCmd_str &= uApp.Name_short & "_bank_account_last        ='" & Replace(gBas.Account_name, "'", "''") & "', " & vbCr
        ' The enumeration values are written unquoted, as their underlying numbers, which the load
        ' routine converts back with CType.
        tCmd_str &= uApp.Name_short & "_New_fp_copy_from_previous=" & gUser.New_fp_copy_from_previous & ", " & vbCr
        tCmd_str &= uApp.Name_short & "_Personal                 =" & gUser.Personal & ", " & vbCr

        uOp.Subr = ""

    End Sub

    ''' <summary>
    ''' Makes sure a bank account named Sample bank account exists and leaves its Id in
    ''' gBas.Account_id, which the plan and set-aside samples then use. Every statement runs through
    ''' gBas.Db and Database_general, and Rows_affected from the lookup decides whether to insert.
    ''' tChanged is set True only when the insert runs. A failure at any step jumps to Exit_Sub,
    ''' where the closing calls still run and the status label shows the failure.
    ''' </summary>
    Public Sub Insert_sample_bank_account(ByRef tChanged As Boolean)
        '---------------------------------------------------------------------------------------------------------------------------
        Dim uLoc As udtLocals

        uLoc.Subr = "Bank account insert sample"
        uLoc.Status = enumStatus.Initiation
        Log_write(uLoc, 0, False)

        ' uOp.Subr names this routine, and uOp.Success stays False until the closing test sets it.
        uOp.Subr = uLoc.Subr
        uOp.Success = False ' Assume failure

        ' One progress step is added, matched by the ToolStripProgressBar1_set call in the closing
        ' section.
        uApp.Progressbar_steps_total += 1

        uLoc.Status = enumStatus.Null_
        uLoc.Step_ = "Main start"

        uLoc.Step_ = "Checking sample bank account name"
        frmMain.txtDiagnostic_result_append(uLoc.Step_ & "... ")
        ' Table_name is set before Cmd_str because the statement text is built from it.
        gBas.Db.Table_name = gTables.Bank_account

        gBas.Db.Cmd_str = "SELECT [Name] FROM " & gBas.Db.Table_name & vbCrLf
        gBas.Db.Cmd_str &= "WHERE Name='Sample bank account'"

        uLoc.Step_ = "Call Database general"
        ' Database_general runs Cmd_str against gBas.Db; its Rows_affected is what the branch
        ' below reads as the number of matching rows.
        Database_general(gBas.Db)

        uOp.Subr = uLoc.Subr
        ' On failure the remaining steps are skipped, gBas.Account_id is left unchanged, and
        ' control goes straight to the closing section.
        If uOp.Success = False Then
            Debugger.Break()
            uLoc.Error_count += 1
            uLoc.Status = enumStatus.Failed
            uLoc.Success = enumBoolean_extended.False_
            GoTo Exit_Sub
        End If

        ' Cleared so the next database call must set it again before the next test can pass.
        uOp.Success = False

        ' The lookup above can have three outcomes. With no row, the sample is inserted and its
        ' new Id read back. With exactly one row, the Id is read by name. With two or more rows,
        ' for example when the sample name appears more than once, neither
        ' branch runs and gBas.Account_id keeps the value it had before this call.
        If gBas.Db.Rows_affected < 1 Then
            gBas.Db.Table_name = gTables.Bank_account

            ' Inserts the sample with a balance of 3000; the Updated date is written through
            ' Format with uApp.Sql_date_format_for_insert rather than in its default string form.
            gBas.Db.Cmd_str = "INSERT INTO " & gBas.Db.Table_name & " ([Name], Balance, Updated) VALUES ('"
            gBas.Db.Cmd_str &= "Sample bank account', 3000, '" & Format(udtgStandard_texts.Date_2000_first_Sunday, uApp.Sql_date_format_for_insert) & "')"

            uLoc.Step_ = "Call Database general"
            Database_general(gBas.Db)

            uOp.Subr = uLoc.Subr
            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            uOp.Success = False
            ' Changed is reported only after the insert succeeded.
            tChanged = True

            ' -----------------------------------------------------------
            ' Get account id
            ' -----------------------------------------------------------
            uLoc.Step_ = "Get bank account id"
            ' The new Id is read back by name with a second query rather than taken from the
            ' INSERT; the lookup above found no row, so after the insert exactly one row carries
            ' this name.
            gBas.Db.Cmd_str = "SELECT Id FROM " & gBas.Db.Table_name & " WHERE [Name]='Sample bank account'"
            ' CInt turns the returned value into the Integer Id that the later WHERE clauses
            ' concatenate.
            gBas.Account_id = CInt(Database_general_micro_execute(gBas.Db))

            ' Tests uOp.Success as left by Database_general_micro_execute.
            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If
            uOp.Success = False

        ElseIf gBas.Db.Rows_affected = 1 Then
            ' " Passed." ends the name-check line in the diagnostic box before the Id check writes
            ' a line of its own.
            frmMain.txtDiagnostic_result_append(" Passed." & vbCr & vbLf)

            uLoc.Step_ = "Checking sample bank account name record id"
            frmMain.txtDiagnostic_result_append(uLoc.Step_ & "... ")
            ' Same name lookup as in the insert branch, here for an account that already existed.
            gBas.Db.Cmd_str = "SELECT [Id] FROM " & gBas.Db.Table_name & " WHERE [Name]='Sample bank account'"
            ' CType to Int32 has the same effect as CInt in the other branch; both leave the Id in
            ' gBas.Account_id.
            gBas.Account_id = CType((Database_general_micro_execute(gBas.Db)), Int32)

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.txtDiagnostic_result_append("Passed." & vbCr & vbLf)
            uOp.Success = False

        End If

        ' The lookup's rows in gBas.Db are not the bank accounts list, so the list's next load
        ' queries afresh.
        gBas.Db.Rows_affected = 0
        uOp.Subr = uLoc.Subr

' Every path, successful or not, ends here, so Error_process, Success_check, logging and the
' progress update run exactly once.
Exit_Sub:
        ' --------------------------------------------------------
        ' Conclusion
        Error_process(uLoc)
        Success_check(uLoc, True)

        Log_write(uLoc, 0, False)
        frmMain.ToolStripProgressBar1_set(True)

        ' --------------------------------------------------------
        ' Return values
        uOp.Subr = ""
        ' Only True_ counts as success; otherwise the caller sees uOp.Success False and the status
        ' label names this routine.
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(uLoc.Subr)
        End If

    End Sub

    ''' <summary>
    ''' Makes sure the sample bank account has a plan and that the plan has lines, in three steps.
    ''' Step 1 finds or inserts a plan for gBas.Account_id; step 2 gets its Id through Fp_id_get
    ''' into gFp.Fp_id; step 3 inserts 13 lines if the plan has none. Every statement goes through
    ''' gFp.Db, switching Table_name between the plan and plan-line tables. gBas.Account_id must be
    ''' set first, and tChanged becomes True when a plan is inserted.
    ''' </summary>
    Public Sub Insert_sample_financial_plan(ByRef tChanged As Boolean)
        '---------------------------------------------------------------------------------------------------------------------------
        Dim lIndex As Int32 = Nothing
        Dim uLoc As udtLocals

        uLoc.Subr = "Financial plan insert sample"
        uLoc.Status = enumStatus.Initiation
        Log_write(uLoc, 0, False)

        ' Three steps; Steps_completed rises once in each, whichever branch is taken, giving 3 on
        ' a full run.
        uLoc.Steps_to_complete = 3

        uApp.Progressbar_steps_total += 1

        uLoc.Status = enumStatus.Null_
        uLoc.Step_ = "Main start"

        ' -----------------------------------------------------------
        uLoc.Step_ = "Step 1, check financial plan exists"
        frmMain.txtDiagnostic_result_append(uLoc.Step_ & "... ")
        gFp.Db.Table_name = gTables.Financial_plan

        ' Step 1 matches any plan belonging to the account, whatever its date.
        gFp.Db.Cmd_str = "SELECT [Id] FROM " & gFp.Db.Table_name & " WHERE Bank_accountId=" & gBas.Account_id
        Database_general(gFp.Db)

        If gFp.Db.Rows_affected < 1 Then
            gFp.Db.Table_name = gTables.Financial_plan
            gFp.Db.Table_name = gTables.Financial_plan
            ' The plan's Income and Total of 680 equal the sum of the 13 line amounts added in
            ' step 3: 0 + 250 + 42.10 + 35 + 70 + 50 + 50 + 7.70 + 19.20 + 20 + 34 + 34 + 68 =
            ' 680. Bank_balance 3000 matches the sample account's balance.
            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (Bank_accountId, Date_, Bank_balance, [Income], [AccRec], [AccPay], [Total], [Activated]) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gBas.Account_id & "," & vbCr
            ' The plan is dated Date_2000_second_Sunday, the same date step 2 passes to Fp_id_get;
            ' the two must stay equal for a newly inserted plan to be found.
            gFp.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "'," & vbCr
            gFp.Db.Cmd_str &= "3000," & vbCr
            gFp.Db.Cmd_str &= "680," & vbCr
            gFp.Db.Cmd_str &= "50," & vbCr
            gFp.Db.Cmd_str &= "400," & vbCr
            gFp.Db.Cmd_str &= "680," & vbCr
            gFp.Db.Cmd_str &= "True" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            ' uOp.Result is cleared after each insert.
            uOp.Result = ""

            ' tChanged is set only when the insert succeeded; a failure skips straight to Exit_Sub
            ' with no plan created.
            If uOp.Success = True Then

                tChanged = True

            Else
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
        End If

        ' Reached both when a plan already existed and after a successful insert, so step 1
        ' reports Passed in either case.
        uLoc.Steps_completed += 1
        uOp.Success = False
        frmMain.txtDiagnostic_result_append("Passed." & vbCr & vbLf)
        frmMain.ToolStripProgressBar1_set(True)

        ' -----------------------------------------------------------
        uLoc.Step_ = "Step 2, check financial plan id"
        frmMain.txtDiagnostic_result_append(uLoc.Step_ & "... ")
        ' -1 marks the row count as unknown while Fp_id_get runs, so step 1's count cannot be
        ' mistaken for a later result.
        gFp.Db.Rows_affected = -1

        ' Step 1 accepts a plan with any date, but this lookup also matches the date, so only a
        ' plan dated Date_2000_second_Sunday yields an Id. An existing plan under another date
        ' leaves gFp.Fp_id at 0, and this step fails.
        Fp_id_get(udtgStandard_texts.Date_2000_second_Sunday)

        ' For an Int32, comparing with Nothing tests for 0, so an Id of 0 fails the step just as a
        ' reported failure does.
        If uOp.Success = False Or gFp.Fp_id = Nothing Then
            Debugger.Break()
            uLoc.Error_count += 1
            uLoc.Status = enumStatus.Failed
            uLoc.Success = enumBoolean_extended.False_
            GoTo Exit_Sub
        End If

        uOp.Success = False
        ' uOp.Success was cleared on the line above, so the test in the Else branch always holds.
        ' Any positive plan id found for this account passes; otherwise the id is counted as a
        ' failure and, unless uLoc.Continue_ is True_, ends the routine. The only other way past
        ' is a machine name whose first 12 characters, the full length of "DEVPC-SAMPLE", match
        ' that prefix.
        If gFp.Fp_id > 0 Then
            uLoc.Step_ = "Step 2, financial plan id. correct, continue"
        ElseIf Left(uMachine.Name, 12) = "DEVPC-SAMPLE" Then
            uLoc.Step_ = "Step 2, financial plan id. correct, continue"
        Else
            If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo Exit_Sub
                End If
            End If

            uOp.Success = False
        End If

        uLoc.Steps_completed += 1
        uOp.Success = False
        frmMain.txtDiagnostic_result_append("Passed." & vbCr & vbLf)
        frmMain.ToolStripProgressBar1_set(True)

        ' -----------------------------------------------------------
        uLoc.Step_ = "Step 3, check financial plan lines exist"
        frmMain.txtDiagnostic_result_append(uLoc.Step_ & "... ")
        ' -1 again clears the earlier count before the plan-line query.
        gFp.Db.Rows_affected = -1
        gFp.Db.Table_name = gTables.Financial_plan_line

        ' Lines belong to a plan through FP_Id, so this looks only at lines of the plan found in
        ' step 2.
        gFp.Db.Cmd_str = "SELECT Id FROM " & gFp.Db.Table_name & " WHERE FP_Id=" & gFp.Fp_id
        Database_general(gFp.Db)

        ' Any line already present for this plan counts as done. Only a plan with no lines gets
        ' all 13 sample lines inserted.
        ' The figure 13 must match the number of INSERT blocks below and the progress steps added
        ' in the Else branch.
        If gFp.Db.Rows_affected > 0 Then
            uLoc.Step_ = "Step 3 correct, financial plan lines exist, continue"
            uLoc.Steps_completed += 1
            frmMain.txtDiagnostic_result_append("Passed." & vbCr & vbLf)

        Else
            uLoc.Step_ = "Insert f.p. lines"
            ' Thirteen steps are added for the thirteen inserts: a ToolStripProgressBar1_set call
            ' follows each of inserts 1 to 12, and one more follows the last insert after the
            ' Passed message.
            uApp.Progressbar_steps_total += 13

            lIndex = 1
            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "'Sample'," & vbCr
            gFp.Db.Cmd_str &= "'This is a sample financial plan.'," & vbCr
            gFp.Db.Cmd_str &= "'Cash'," & vbCr
            gFp.Db.Cmd_str &= "0," & vbCr
            gFp.Db.Cmd_str &= "0," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            ' A failed insert stops the sequence at once. Lines already inserted stay, and on a
            ' later run the existence test in this step sees them and inserts nothing.
            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            ' Creditor is Bank only on this line; Cash marks the Food and Vehicle fuel lines, and
            ' the remaining lines leave it empty.
            gFp.Db.Cmd_str &= "'Bank'," & vbCr
            gFp.Db.Cmd_str &= "'Mortgage'," & vbCr
            gFp.Db.Cmd_str &= "'Set-aside'," & vbCr
            gFp.Db.Cmd_str &= "250," & vbCr
            gFp.Db.Cmd_str &= "250," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "''," & vbCr
            gFp.Db.Cmd_str &= "'Utilities'," & vbCr
            gFp.Db.Cmd_str &= "'Set-aside'," & vbCr
            ' Decimal amounts are fixed text with a point, not numbers formatted at run time, so
            ' they do not depend on the current culture.
            gFp.Db.Cmd_str &= "42.10," & vbCr
            gFp.Db.Cmd_str &= "42.10," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "''," & vbCr
            gFp.Db.Cmd_str &= "'Communications'," & vbCr
            gFp.Db.Cmd_str &= "'Set-aside'," & vbCr
            gFp.Db.Cmd_str &= "35.00," & vbCr
            gFp.Db.Cmd_str &= "35.00," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "'Cash'," & vbCr
            gFp.Db.Cmd_str &= "'Food'," & vbCr
            gFp.Db.Cmd_str &= "'Cash'," & vbCr
            gFp.Db.Cmd_str &= "70.00," & vbCr
            gFp.Db.Cmd_str &= "70.00," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "'Cash'," & vbCr
            gFp.Db.Cmd_str &= "'Vehicle fuel'," & vbCr
            gFp.Db.Cmd_str &= "'Cash'," & vbCr
            gFp.Db.Cmd_str &= "50.00," & vbCr
            gFp.Db.Cmd_str &= "50.00," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "''," & vbCr
            gFp.Db.Cmd_str &= "'Vehicle maintenance'," & vbCr
            gFp.Db.Cmd_str &= "'Set-aside'," & vbCr
            gFp.Db.Cmd_str &= "50.00," & vbCr
            gFp.Db.Cmd_str &= "50.00," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "''," & vbCr
            gFp.Db.Cmd_str &= "'Vehicle registration'," & vbCr
            gFp.Db.Cmd_str &= "'Set-aside'," & vbCr
            gFp.Db.Cmd_str &= "7.70," & vbCr
            gFp.Db.Cmd_str &= "7.70," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "''," & vbCr
            gFp.Db.Cmd_str &= "'Vehicle insurance'," & vbCr
            gFp.Db.Cmd_str &= "'Set-aside'," & vbCr
            gFp.Db.Cmd_str &= "19.20," & vbCr
            gFp.Db.Cmd_str &= "19.20," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "''," & vbCr
            gFp.Db.Cmd_str &= "'Maintenance'," & vbCr
            gFp.Db.Cmd_str &= "'Set-aside'," & vbCr
            gFp.Db.Cmd_str &= "20.00," & vbCr
            gFp.Db.Cmd_str &= "20.00," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "''," & vbCr
            gFp.Db.Cmd_str &= "'Reserve'," & vbCr
            gFp.Db.Cmd_str &= "'Set-aside'," & vbCr
            gFp.Db.Cmd_str &= "34.00," & vbCr
            gFp.Db.Cmd_str &= "34.00," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "''," & vbCr
            gFp.Db.Cmd_str &= "'Building fund'," & vbCr
            gFp.Db.Cmd_str &= "'Set-aside'," & vbCr
            gFp.Db.Cmd_str &= "34.00," & vbCr
            gFp.Db.Cmd_str &= "34.00," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            frmMain.ToolStripProgressBar1_set(True)
            '-----------------------------------------------------------
            lIndex += 1

            gFp.Db.Table_name = gTables.Financial_plan_line

            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], Creditor, Description, Payment_type, Fp1_amount, Actual_amount, Note_) VALUES (" & vbCr
            gFp.Db.Cmd_str &= gFp.Fp_id & "," & vbCr
            gFp.Db.Cmd_str &= lIndex & "," & vbCr
            gFp.Db.Cmd_str &= "''," & vbCr
            gFp.Db.Cmd_str &= "'Backbills'," & vbCr
            gFp.Db.Cmd_str &= "'Set-aside'," & vbCr
            gFp.Db.Cmd_str &= "68.00," & vbCr
            gFp.Db.Cmd_str &= "68.00," & vbCr
            gFp.Db.Cmd_str &= "'Sample financial plan.'" & vbCr
            gFp.Db.Cmd_str &= ")"

            Database_general(gFp.Db)
            uOp.Result = ""

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            ' Step 3 counts as completed only after all 13 inserts have succeeded.
            uLoc.Steps_completed += 1

            frmMain.txtDiagnostic_result_append("Passed." & vbCr & vbLf)
            frmMain.ToolStripProgressBar1_set(True)
        End If
        ' Cleared before the closing section, which sets the final value from uLoc.Success.
        uOp.Success = False

        frmMain.ToolStripProgressBar1_set(True)

' All three steps and every failure path end here.
Exit_Sub:
        ' --------------------------------------------------------
        ' Conclusion
        Error_process(uLoc)
        Success_check(uLoc, True)
        Log_write(uLoc, 0, False)
        frmMain.ToolStripProgressBar1_set(True)

        ' --------------------------------------------------------
        ' Return values
        uOp.Subr = ""
        ' Only True_ gives uOp.Success True; otherwise the status label names this routine.
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(uLoc.Subr)
        End If

    End Sub

    ''' <summary>
    ''' Inserts ten sample set-asides for gBas.Account_id unless the account already has at least
    ''' one; the count comes from gSas.Db.Rows_affected after a lookup by account. gBas.Account_id
    ''' must already be set by the bank account sample. Each insert runs through Database_general,
    ''' and the first failure stops the rest and jumps to the closing section.
    ''' </summary>
    Public Sub Insert_sample_set_aside(ByRef tChanged As Boolean)
        '---------------------------------------------------------------------------------------------------------------------------
        Dim uLoc As udtLocals

        uLoc.Subr = "Set aside insert sample"
        uLoc.Status = enumStatus.Initiation
        Log_write(uLoc, 0, False)

        uApp.Progressbar_steps_total += 1
        ' Starts as Null_ so that only a True_ at the end gives the caller success.
        uLoc.Success = enumBoolean_extended.Null_ ' Set temporary success
        uLoc.Status = enumStatus.Null_
        uLoc.Step_ = "Main start"

        uLoc.Step_ = "Check set-asides exist"
        frmMain.txtDiagnostic_result_append(uLoc.Step_ & "... ")
        ' Table_name is set before the statement text is built from it.
        gSas.Db.Table_name = gTables.Setaside

        gSas.Db.Cmd_str = "SELECT [Name] FROM " & gSas.Db.Table_name & vbCrLf
        ' Any row for gBas.Account_id counts as done. Only an account with none gets the ten
        ' sample rows of the INSERT blocks below.
        gSas.Db.Cmd_str &= "WHERE Bank_accountid=" & gBas.Account_id & vbCrLf

        Database_general(gSas.Db)

        ' An existing set-aside counts as done; Rows_affected is then set to -1 so this lookup's
        ' count is not read as a later result.
        If gSas.Db.Rows_affected > 0 Then
            uLoc.Step_ = "Correct, continue"
            gSas.Db.Rows_affected = -1
            frmMain.txtDiagnostic_result_append("Passed." & vbCr & vbLf)
        Else
            uLoc.Step_ = "Insert sample set-asides"
            ' tChanged is set before any insert runs, so it reads True even if the first insert
            ' fails.
            tChanged = True
            uApp.Progressbar_steps_total += 12
            gSas.Db.Table_name = gSas.Db.Table_name

            ' Each row gets the account Id, a name, an amount, an empty note and the
            ' Date_2000_second_Sunday date, the same date the sample plan uses.
            gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, Name, Amount, [Note], Updated) VALUES (" & vbCr
            gSas.Db.Cmd_str &= gBas.Account_id & ", " & vbCr
            gSas.Db.Cmd_str &= "'Mortgage', " & vbCr
            ' The nine rows before Reserve total 3000, the sample account's balance: 1000 + 100 +
            ' 50 + 150 + 70 + 1150 + 150 + 50 + 280 = 3000. Reserve adds a further 500.
            gSas.Db.Cmd_str &= "1000, " & vbCr
            gSas.Db.Cmd_str &= "'', " & vbCr
            gSas.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "')"

            Database_general(gSas.Db)

            ' Only the first insert sets tChanged again on success; the later inserts only test
            ' for failure.
            If uOp.Success = True Then
                tChanged = True
            Else
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            ' uOp.Result is cleared after each successful insert.
            uOp.Result = ""
            frmMain.ToolStripProgressBar1_set(True)
            gSas.Db.Table_name = gSas.Db.Table_name

            gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, Name, Amount, [Note], Updated) VALUES (" & vbCr
            gSas.Db.Cmd_str &= gBas.Account_id & ", " & vbCr
            gSas.Db.Cmd_str &= "'Utilities', " & vbCr
            gSas.Db.Cmd_str &= "100, " & vbCr
            gSas.Db.Cmd_str &= "'', " & vbCr
            gSas.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "')"

            Database_general(gSas.Db)

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            uOp.Result = ""
            frmMain.ToolStripProgressBar1_set(True)
            gSas.Db.Table_name = gSas.Db.Table_name

            gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, Name, Amount, [Note], Updated) VALUES (" & vbCr
            gSas.Db.Cmd_str &= gBas.Account_id & ", " & vbCr
            gSas.Db.Cmd_str &= "'Communications', " & vbCr
            gSas.Db.Cmd_str &= "50, " & vbCr
            gSas.Db.Cmd_str &= "'', " & vbCr
            gSas.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "')"

            Database_general(gSas.Db)

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            uOp.Result = ""
            frmMain.ToolStripProgressBar1_set(True)
            gSas.Db.Table_name = gSas.Db.Table_name

            gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, Name, Amount, [Note], Updated) VALUES (" & vbCr
            gSas.Db.Cmd_str &= gBas.Account_id & ", " & vbCr
            gSas.Db.Cmd_str &= "'Food', " & vbCr
            gSas.Db.Cmd_str &= "150, " & vbCr
            gSas.Db.Cmd_str &= "'', " & vbCr
            gSas.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "')"

            Database_general(gSas.Db)

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            uOp.Result = ""
            frmMain.ToolStripProgressBar1_set(True)
            gSas.Db.Table_name = gSas.Db.Table_name

            gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, Name, Amount, [Note], Updated) VALUES (" & vbCr
            gSas.Db.Cmd_str &= gBas.Account_id & ", " & vbCr
            gSas.Db.Cmd_str &= "'Vehicle fuel', " & vbCr
            gSas.Db.Cmd_str &= "70, " & vbCr
            gSas.Db.Cmd_str &= "'', " & vbCr
            gSas.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "')"

            Database_general(gSas.Db)

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            uOp.Result = ""
            frmMain.ToolStripProgressBar1_set(True)
            gSas.Db.Table_name = gSas.Db.Table_name

            gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, Name, Amount, [Note], Updated) VALUES (" & vbCr
            gSas.Db.Cmd_str &= gBas.Account_id & ", " & vbCr
            gSas.Db.Cmd_str &= "'Vehicle maintenance', " & vbCr
            gSas.Db.Cmd_str &= "1150, " & vbCr
            gSas.Db.Cmd_str &= "'', " & vbCr
            gSas.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "')"

            Database_general(gSas.Db)

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            uOp.Result = ""
            frmMain.ToolStripProgressBar1_set(True)
            gSas.Db.Table_name = gSas.Db.Table_name

            gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, Name, Amount, [Note], Updated) VALUES (" & vbCr
            gSas.Db.Cmd_str &= gBas.Account_id & ", " & vbCr
            gSas.Db.Cmd_str &= "'Vehicle registration', " & vbCr
            gSas.Db.Cmd_str &= "150, " & vbCr
            gSas.Db.Cmd_str &= "'', " & vbCr
            gSas.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "')"

            Database_general(gSas.Db)

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            uOp.Result = ""
            frmMain.ToolStripProgressBar1_set(True)
            gSas.Db.Table_name = gSas.Db.Table_name

            gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, Name, Amount, [Note], Updated) VALUES (" & vbCr
            gSas.Db.Cmd_str &= gBas.Account_id & ", " & vbCr
            gSas.Db.Cmd_str &= "'Vehicle insurance', " & vbCr
            gSas.Db.Cmd_str &= "50, " & vbCr
            gSas.Db.Cmd_str &= "'', " & vbCr
            gSas.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "')"

            Database_general(gSas.Db)

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            uOp.Result = ""
            frmMain.ToolStripProgressBar1_set(True)
            gSas.Db.Table_name = gSas.Db.Table_name

            gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, Name, Amount, [Note], Updated) VALUES (" & vbCr
            gSas.Db.Cmd_str &= gBas.Account_id & ", " & vbCr
            gSas.Db.Cmd_str &= "'Maintenance', " & vbCr
            gSas.Db.Cmd_str &= "280, " & vbCr
            gSas.Db.Cmd_str &= "'', " & vbCr
            gSas.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "')"

            Database_general(gSas.Db)

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            uOp.Result = ""
            frmMain.ToolStripProgressBar1_set(True)
            gSas.Db.Table_name = gSas.Db.Table_name

            ' Only this last row lists the Reserve column and sets it true, and only it carries a
            ' note; the other rows omit Reserve, so they get the table's default for it.
            gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, Name, Amount, [Note], Updated, Reserve) VALUES (" & vbCr
            gSas.Db.Cmd_str &= gBas.Account_id & ", " & vbCr
            gSas.Db.Cmd_str &= "'Reserve', " & vbCr
            gSas.Db.Cmd_str &= "500, " & vbCr
            gSas.Db.Cmd_str &= "'This is the default set-aside.', " & vbCr
            gSas.Db.Cmd_str &= "'" & udtgStandard_texts.Date_2000_second_Sunday & "',"
            gSas.Db.Cmd_str &= "true)"

            Database_general(gSas.Db)

            If uOp.Success = False Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            End If

            uOp.Result = ""

            frmMain.ToolStripProgressBar1_set(True)
        End If

' The already-present branch, the insert branch and any failed insert all end here.
Exit_Sub:
        ' --------------------------------------------------------
        ' Conclusion
        Error_process(uLoc)
        Success_check(uLoc, True)
        Log_write(uLoc, 0, False)
        frmMain.ToolStripProgressBar1_set(True)

        ' --------------------------------------------------------
        ' Return values
        uOp.Subr = ""
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            ' Failure is also shown on the status label under this routine's name.
            frmMain.Statuslabel1_failed(uLoc.Subr)
        End If

    End Sub

    ''' <summary>
    ''' Fills gDef_Bank_account with four fields at indices 1 to 4, in arrays sized 0 to 4. Index 2
    ''' is Name, which Data_fix_my_bank_account_to_sample_bank_account writes through
    ''' Field_value(2), so reordering fields here also means changing that index.
    ''' </summary>
    Public Sub Memory_define_Bank_account()
        '----------------------------------------------------------------------------------------------------------------------------
        'Purpose:   Defines variables for the bank_account table
        '---------------------------------------------------------------------------------------------------------------------------
        gDef_Bank_account.Table_name = gTables.Bank_account
        uOp.Subr = "Memory define " & gDef_Bank_account.Table_name

        ' Name, field 2, is the test field.
        gDef_Bank_account.Test_field = "Name"
        gDef_Bank_account.Length = 4
        ReDim gDef_Bank_account.Field_name(0 To gDef_Bank_account.Length)
        ReDim gDef_Bank_account.Field_type(0 To gDef_Bank_account.Length)
        ReDim gDef_Bank_account.Field_value(0 To gDef_Bank_account.Length)
        ReDim gDef_Bank_account.Condition_operator(0 To gDef_Bank_account.Length)
        ReDim gDef_Bank_account.Condition_value(0 To gDef_Bank_account.Length)
        gDef_Bank_account.Field_name(1) = "Id"
        gDef_Bank_account.Field_type(1) = "Autoincrement"
        gDef_Bank_account.Field_name(2) = "Name"
        gDef_Bank_account.Field_type(2) = "Text"
        gDef_Bank_account.Field_name(3) = "Balance"
        gDef_Bank_account.Field_type(3) = "Single"
        gDef_Bank_account.Field_name(4) = "Updated"
        gDef_Bank_account.Field_type(4) = "Date"

        uOp.Subr = ""

    End Sub

    ''' <summary>
    ''' Ten fields at indices 1 to 10, in arrays sized 0 to 10. The INSERT in
    ''' Insert_sample_financial_plan lists fields 2 through 9 by these names and omits Id and
    ''' Test_field.
    ''' </summary>
    Public Sub Memory_define_Financial_plan()
        '----------------------------------------------------------------------------------------------------------------------------
        'Purpose:   Defines the financial plan table in memory
        '---------------------------------------------------------------------------------------------------------------------------
        gDef_Financial_plan.Table_name = gTables.Financial_plan
        uOp.Subr = "Memory define " & gDef_Financial_plan.Table_name

        gDef_Financial_plan.Test_field = "Test_field" ' Last added
        gDef_Financial_plan.Length = 10
        ReDim gDef_Financial_plan.Field_name(0 To gDef_Financial_plan.Length)
        ReDim gDef_Financial_plan.Field_type(0 To gDef_Financial_plan.Length)
        ReDim gDef_Financial_plan.Field_value(0 To gDef_Financial_plan.Length)
        ReDim gDef_Financial_plan.Condition_operator(0 To gDef_Financial_plan.Length)
        ReDim gDef_Financial_plan.Condition_value(0 To gDef_Financial_plan.Length)
        gDef_Financial_plan.Field_name(1) = "Id"
        gDef_Financial_plan.Field_type(1) = "Autoincrement"
        gDef_Financial_plan.Field_name(2) = "Bank_accountId"
        ' Bank_accountId is typed Short here, while the set-aside layout types its Bank_accountId
        ' as Integer.
        gDef_Financial_plan.Field_type(2) = "Short"
        gDef_Financial_plan.Field_name(3) = "Date_"
        gDef_Financial_plan.Field_type(3) = "Date"
        gDef_Financial_plan.Field_name(4) = "Bank_balance"
        gDef_Financial_plan.Field_type(4) = "Single"
        gDef_Financial_plan.Field_name(5) = "Income"
        gDef_Financial_plan.Field_type(5) = "Single"
        gDef_Financial_plan.Field_name(6) = "AccRec"
        gDef_Financial_plan.Field_type(6) = "Single"
        gDef_Financial_plan.Field_name(7) = "AccPay"
        gDef_Financial_plan.Field_type(7) = "Single"
        gDef_Financial_plan.Field_name(8) = "Total"
        gDef_Financial_plan.Field_type(8) = "Single"
        gDef_Financial_plan.Field_name(9) = "Activated"
        gDef_Financial_plan.Field_type(9) = "Bit"
        gDef_Financial_plan.Field_name(10) = "Test_field"
        gDef_Financial_plan.Field_type(10) = "Text"

        uOp.Subr = ""

    End Sub

    ''' <summary>
    ''' Nine fields at 1 to 9. Item_ at index 3 is the name Data_fix_Fp_line_Item_to_Fp_line_Item_
    ''' renames the column to, and the sample plan-line INSERT lists fields 2 to 9 by these names.
    ''' </summary>
    Public Sub Memory_define_Financial_plan_line()
        '----------------------------------------------------------------------------------------------------------------------------
        'Purpose:   Defines the financial plan line table in memory
        '---------------------------------------------------------------------------------------------------------------------------
        gDef_Financial_plan_line.Table_name = gTables.Financial_plan_line
        uOp.Subr = "Memory define " & gDef_Financial_plan_line.Table_name

        ' Creditor, field 4, is the test field.
        gDef_Financial_plan_line.Test_field = "Creditor"
        gDef_Financial_plan_line.Length = 9
        ReDim gDef_Financial_plan_line.Field_name(0 To gDef_Financial_plan_line.Length)
        ReDim gDef_Financial_plan_line.Field_type(0 To gDef_Financial_plan_line.Length)
        ReDim gDef_Financial_plan_line.Field_value(0 To gDef_Financial_plan_line.Length)
        ReDim gDef_Financial_plan_line.Condition_operator(0 To gDef_Financial_plan_line.Length)
        ReDim gDef_Financial_plan_line.Condition_value(0 To gDef_Financial_plan_line.Length)
        gDef_Financial_plan_line.Field_name(1) = "Id"
        gDef_Financial_plan_line.Field_type(1) = "Autoincrement"
        gDef_Financial_plan_line.Field_name(2) = "FP_Id"
        gDef_Financial_plan_line.Field_type(2) = "Short"
        gDef_Financial_plan_line.Field_name(3) = "Item_"
        gDef_Financial_plan_line.Field_type(3) = "Short"
        gDef_Financial_plan_line.Field_name(4) = "Creditor"
        gDef_Financial_plan_line.Field_type(4) = "Text"
        gDef_Financial_plan_line.Field_name(5) = "Description"
        gDef_Financial_plan_line.Field_type(5) = "Text"
        gDef_Financial_plan_line.Field_name(6) = "Payment_type"
        gDef_Financial_plan_line.Field_type(6) = "Text"
        gDef_Financial_plan_line.Field_name(7) = "Fp1_amount"
        gDef_Financial_plan_line.Field_type(7) = "Single"
        gDef_Financial_plan_line.Field_name(8) = "Actual_amount"
        gDef_Financial_plan_line.Field_type(8) = "Single"
        gDef_Financial_plan_line.Field_name(9) = "Note_"
        gDef_Financial_plan_line.Field_type(9) = "Text"

        uOp.Subr = ""

    End Sub

    ''' <summary>
    ''' Seven fields at 1 to 7; Reserve, a Bit at index 7, is given a value only by the last
    ''' set-aside sample row.
    ''' </summary>
    Public Sub Memory_define_Setaside()
        '----------------------------------------------------------------------------------------------------------------------------
        'Purpose:   Defines variables for the setaside table
        '---------------------------------------------------------------------------------------------------------------------------
        gDef_Setaside.Table_name = gTables.Setaside
        uOp.Subr = "Memory define " & gDef_Setaside.Table_name

        ' Name, field 3, is the test field.
        gDef_Setaside.Test_field = "Name"
        gDef_Setaside.Length = 7
        ReDim gDef_Setaside.Field_name(0 To gDef_Setaside.Length)
        ReDim gDef_Setaside.Field_type(0 To gDef_Setaside.Length)
        ReDim gDef_Setaside.Field_value(0 To gDef_Setaside.Length)
        ReDim gDef_Setaside.Condition_operator(0 To gDef_Setaside.Length)
        ReDim gDef_Setaside.Condition_value(0 To gDef_Setaside.Length)
        gDef_Setaside.Field_name(1) = "Id"
        gDef_Setaside.Field_type(1) = "Autoincrement"
        gDef_Setaside.Field_name(2) = "Bank_accountId"
        gDef_Setaside.Field_type(2) = "Integer"
        gDef_Setaside.Field_name(3) = "Name"
        gDef_Setaside.Field_type(3) = "Text"
        gDef_Setaside.Field_name(4) = "Amount"
        gDef_Setaside.Field_type(4) = "Single"
        gDef_Setaside.Field_name(5) = "Note"
        gDef_Setaside.Field_type(5) = "Text"
        gDef_Setaside.Field_name(6) = "Updated"
        gDef_Setaside.Field_type(6) = "Date"
        gDef_Setaside.Field_name(7) = "Reserve"
        gDef_Setaside.Field_type(7) = "Bit"

        uOp.Subr = ""

    End Sub

    ''' <summary>
    ''' Looks up the plan Id for tDate into gFp.Fp_id. It tries up to four queries in turn and stops
    ''' at the first one that returns a non-zero Id. All four attempts also match gBas.Account_id.
    ''' gFp.Db.Table_name and Cmd_str are overwritten. An Id
    ''' still 0 after the last attempt is counted as a failure, and uOp.Success ends False.
    ''' </summary>
    Public Sub Fp_id_get(ByVal tDate As Date)
        '----------------------------------------------------------------------------------------------------------------------------
        'Purpose:   To get the financial plan id
        '---------------------------------------------------------------------------------------------------------------------------
        Dim uLoc As udtLocals
        ' uDte2 is used only by attempt 3, to turn tDate into text.
        Dim uDte2 As New udtDate

        uLoc.Subr = "Fp_id_get"
        uLoc.Step_ = "Attempt 1"
        ' The plan table name is set once here and reused by all four attempts.
        gFp.Db.Table_name = gTables.Financial_plan

        gFp.Db.Cmd_str = "SELECT Id FROM " & gFp.Db.Table_name & " WHERE" & vbCr
        ' gBas.Account_id must already be set; every attempt filters on it.
        gFp.Db.Cmd_str &= "Date_          =" & Sql_builder_select_date_format_fn(tDate) & " AND" & vbCr
        gFp.Db.Cmd_str &= "Bank_accountId=" & gBas.Account_id

        ' The single value from Memory_query_one_fn is cast straight to Int32; the test below
        ' reads uOp for the query's outcome.
        gFp.Fp_id = CType((Memory_query_one_fn(gFp.Db.Cmd_str)), Int32)
        If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
            Debugger.Break()
            uLoc.Error_count += 1
            uLoc.Status = enumStatus.Failed
            uLoc.Success = enumBoolean_extended.False_
            If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                GoTo Exit_Sub
            End If
        End If

        uOp.Success = False
        ' For an Int32, Nothing means 0, so each later attempt runs only when the one before found
        ' no Id.
        If gFp.Fp_id = Nothing Then
            uLoc.Step_ = "Attempt 2"
            ' Attempt 2 differs from attempt 1 only in the spaces around the equals sign; the date
            ' formatting and account filter are the same.
            gFp.Db.Cmd_str = "SELECT Id FROM " & gFp.Db.Table_name & " WHERE" & vbCr
            ' This attempt also keeps the Bank_accountId condition, so only this account's plan
            ' for the date is returned.
            gFp.Db.Cmd_str &= "Date_ = " & Sql_builder_select_date_format_fn(tDate) & " AND" & vbCr
            gFp.Db.Cmd_str &= "Bank_accountId=" & gBas.Account_id
            gFp.Fp_id = CType((Memory_query_one_fn(gFp.Db.Cmd_str)), Int32)

            If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
                Debugger.Break()
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo Exit_Sub
                End If
            End If

            uOp.Success = False
            If gFp.Fp_id = Nothing Then
                uLoc.Step_ = "Attempt 3"
                ' uDte2.String_ is read right after this call, so Date_convert_date_to_string must
                ' fill it from the Date_ set here.
                uDte2.Date_ = tDate
                Date_convert_date_to_string(uDte2)
                gFp.Db.Cmd_str = "SELECT Id FROM " & gFp.Db.Table_name & " WHERE" & vbCr
                ' The date text goes inside # delimiters and through Format with the pattern
                ' yyyy.MM.dd; each doubled quote in the VB string becomes one quote in the SQL.
                gFp.Db.Cmd_str &= "Date_         =Format(#" & uDte2.String_ & "#, ""yyyy.MM.dd"") AND" & vbCr
                gFp.Db.Cmd_str &= "Bank_accountId=" & gBas.Account_id
                ' Val reads a leading number from the result's text and gives 0 when there is
                ' none, so a miss leaves Fp_id at 0 and moves on to attempt 4. This attempt has no
                ' uOp test of its own.
                gFp.Fp_id = CInt(Val(Memory_query_one_fn(gFp.Db.Cmd_str)))

                If gFp.Fp_id = Nothing Then
                    uLoc.Step_ = "Attempt 4"
                    gFp.Db.Cmd_str = "SELECT Id FROM " & gFp.Db.Table_name & " WHERE" & vbCr
                    ' tDate is embedded in its default string form and formatted with the current
                    ' UI culture's short date pattern, so the SQL text differs from machine to
                    ' machine; under en-US, for example, the pattern is M/d/yyyy.
                    gFp.Db.Cmd_str &= "Date_         =Format(#" & tDate & "#, """ & System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern & """) AND" & vbCr
                    gFp.Db.Cmd_str &= "Bank_accountId=" & gBas.Account_id
                    gFp.Fp_id = CType((Memory_query_one_fn(gFp.Db.Cmd_str)), Int32)
                    If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
                        Debugger.Break()
                        uLoc.Error_count += 1
                        uLoc.Status = enumStatus.Failed
                        uLoc.Success = enumBoolean_extended.False_
                        If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                            GoTo Exit_Sub
                        End If
                    End If

                    uOp.Success = False
                End If

                ' Runs after attempt 3 and, when needed, attempt 4; an Id still 0 here counts as
                ' this routine's failure.
                If gFp.Fp_id = Nothing Then
                    Debugger.Break()
                    uLoc.Error_count += 1
                    uLoc.Status = enumStatus.Failed
                    uLoc.Success = enumBoolean_extended.False_
                    If uLoc.Continue_ <> enumBoolean_extended.True_ Then
                        GoTo Exit_Sub
                    End If
                End If
            End If
        End If

Exit_Sub:
        Error_process(uLoc)
        Success_check(uLoc, True)
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Debugger.Break()
        End If

    End Sub

    ''' <summary>
    ''' Renames the Preference column Financier_tabDisb to Financier_tabExpenses as a Bit field
    ''' through Data_fix_field_rename, passing tUpgraded on. tUpgraded is set True whenever the
    ''' rename reports success, whatever value Data_fix_field_rename left in it.
    ''' </summary>
    Public Sub Data_fix_Financier_tabDisb_to_Financier_tabExpenses(ByRef tDb As udtDatabase_oledb, ByRef tUpgraded As Boolean)
        '-------------------------------------------------------------------------------------------------------
        ' Purpose:  Rename Financier_tabDisb to Financier_tabExpenses
        '-------------------------------------------------------------------------------------------------------
        Dim uLoc As udtLocals

        uLoc.Subr = "Data fix Financier_tabDisb to Financier_tabExpenses"
        uLoc.Status = enumStatus.Initiation
        Log_write(uLoc, 0, False)

        uLoc.Status = enumStatus.Null_
        uLoc.Step_ = "Main start"

        Data_fix_field_rename("Preference", "Financier_tabDisb", "Financier_tabExpenses", "Bit", tUpgraded)
        ' Failure means no Event_, Success False or a non-zero uError.Number; the terminating test
        ' used elsewhere is not part of it.
        If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Then
            Debugger.Break()
            uLoc.Error_count += 1
            uLoc.Status = enumStatus.Failed
            uLoc.Success = enumBoolean_extended.False_
        Else
            tUpgraded = True
        End If

        Success_check(uLoc, True)
        Log_write(uLoc, 0, False)

        ' Return values
        uOp.Subr = ""
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Renames the Item column of the financial plan line table to Item_ as a Short field, the name
    ''' the plan-line layout and the sample inserts use. tUpgraded is set True whenever the rename
    ''' reports success.
    ''' </summary>
    Public Sub Data_fix_Fp_line_Item_to_Fp_line_Item_(ByRef tDb As udtDatabase_oledb, ByRef tUpgraded As Boolean)
        '-------------------------------------------------------------------------------------------------------
        ' Purpose:  Rename [Fp_line] Item to Item_
        '-------------------------------------------------------------------------------------------------------
        Dim uLoc As udtLocals

        uLoc.Subr = "Data fix Fp_line_Item to Fp_line_Item_"
        uLoc.Status = enumStatus.Initiation
        Log_write(uLoc, 0, False)

        uLoc.Status = enumStatus.Null_
        uLoc.Step_ = "Main start"

        Data_fix_field_rename(gTables.Financial_plan_line, "Item", "Item_", "Short", tUpgraded)
        If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Then
            Debugger.Break()
            uLoc.Error_count += 1
            uLoc.Success = enumBoolean_extended.False_
        Else
            tUpgraded = True
        End If

        Success_check(uLoc, True)
        Log_write(uLoc, 0, False)

        ' Return values
        uOp.Subr = ""
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Asks Sql_builder_update to set Name to Sample bank account on rows whose Name is My bank
    ''' account, so those rows then match the lookup by name in Insert_sample_bank_account.
    ''' </summary>
    Public Sub Data_fix_my_bank_account_to_sample_bank_account(ByRef tDb As udtDatabase_oledb, ByRef tUpgraded As Boolean)
        '-------------------------------------------------------------------------------------------------------
        ' Purpose:  Rename "My bank account" to "Sample bank account"
        '-------------------------------------------------------------------------------------------------------
        Dim uLoc As udtLocals

        uLoc.Subr = "Data fix My bank account to Sample bank account"
        uLoc.Status = enumStatus.Initiation
        Log_write(uLoc, 0, False)

        uLoc.Status = enumStatus.Null_
        uLoc.Step_ = "Main start"

        ' The layout is defined first so that Field_value exists with an index 2 to write to.
        If Declarations.gDef_Bank_account.Length = 0 Then
            Memory_define_Bank_account()
        End If

        uOp.Success = False
        tDb.Table_name = gTables.Bank_account
        ' Field_value(2) is the Name slot of the bank account layout, and the only slot given a
        ' value before the update is built.
        Declarations.gDef_Bank_account.Field_value(2) = "Sample bank account"
        ' The last three arguments are the column, the operator and the value to match.
        Sql_builder_update(tDb, Declarations.gDef_Bank_account, "Name", "=", "My bank account")

        If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Then
            Debugger.Break()
            uLoc.Error_count += 1
            uLoc.Success = enumBoolean_extended.False_
        Else
            tUpgraded = True
            ' On success uOp.Success is cleared here and set again below from uLoc.Success.
            uOp.Success = False
        End If

        Error_process(uLoc)
        Success_check(uLoc, True)
        Log_write(uLoc, 0, False)

        ' Return values
        uOp.Subr = ""
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

End Module
