Imports Financier.Declarations
Imports Financier.Declarations_common
Imports Financier.Constants
Imports Financier.Constants_sql
Imports Financier.Database_common
Imports Financier.Dates_common
Imports Financier.Diagnostic_common
Imports Financier.Files_common
Imports Financier.Files_ini
Imports Financier.Files_rtf
Imports Financier.Kernel
Imports Financier.Kernel_common
Imports Financier.Kernel_string
Imports Financier.Math_common
Imports Financier.Math_tvm
Imports Financier.Strings_common
Imports Financier.Validation

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub tabControl_main_SelectedIndexChanged(sender As System.Object, _
                                                    e As System.EventArgs) Handles tabControl_main.SelectedIndexChanged
        '--------------------------------------------------------------------
        ' When the user selects a tab set the global variable for the form
        '    then call the preparation subrutine
        ' 2010.05.09 added line to check parent tab exists before loading child tabs
        ' 2015.12.15 reinstated procedure after rollback
        '--------------------------------------------------------------------
        Dim mCaller As String
        Dim mLocals As udtLocals = Nothing
        mLocals.Subr = "tabControl_main_SelectedIndexChanged"
        Dim mLast_caller As String

        Dim mFont_style As FontStyle

        ' ignore these events completely when dialogues are open
        If uDialogue.Active Then
            Exit Sub
        End If

        ' The first handler in a chain of calls takes ownership of uOp.Event_ and uOp.Called_from.
        ' Nested calls keep the outer owner, and only the owner clears these fields in
        ' Exit_dialogue.
        If uOp.Event_ = "" Then uOp.Event_ = mLocals.Subr
        uOp.Subr = mLocals.Subr
        mLast_caller = uOp.Called_from
        If uOp.Called_from = "" Then uOp.Called_from = mLocals.Subr
        If uApp.Debug Then mLocals.Msg = tabControl_main.SelectedIndex

        Statuslabel1_set("", False)
        uApp.Progressbar_steps_total += 1

        '----------------------------------------------------------------process
        mLocals.Step_ = "Main start"
        ' This ensures a tab is selected before SelectedTab.Name is read below.
        If IsNothing(tabControl_main.SelectedTab) Then
            tabControl_main.SelectTab(tabHome)
        Else
            If uApp.Debug Then mLocals.Msg = tabControl_main.SelectedTab.Name
        End If

        If uUser.Tab_last = tabControl_main.SelectedTab.Name Then
            ' do nothing
        Else
            ' Utility tabs are never remembered as the last tab, so the program reopens on a
            ' working tab. Only a remembered change sets Preferences_changed, which triggers
            ' Preferences_write near the end of this handler.
            If tabControl_main.SelectedTab Is tabAbout Or _
                tabControl_main.SelectedTab Is tabDiagnostic Or _
                tabControl_main.SelectedTab Is tabPassword Or _
                tabControl_main.SelectedTab Is tabSettings Or _
                tabControl_main.SelectedTab Is tabSystem_information Then
                ' do not mark tab selected as default last tab
            Else
                uUser.Tab_last = tabControl_main.SelectedTab.Name
                uUser.Preferences_changed = True
            End If
            mLocals.Step_ = "Activate " & tabControl_main.SelectedTab.Name
            mLocals.Success = enumBoolean_extended.True_
            Log_write(mLocals, 0, False)

            uOp.Subr = mLocals.Subr
            ' Each callee sets uOp.Subr to its own name and reports through uOp.Success. After
            ' every call the caller restores Subr and clears Success, so a stale True cannot pass
            ' the next check.
            uOp.Success = False
            mLocals.Success = enumBoolean_extended.Null_
        End If

        uOp.Form_updating = True

        mLocals.Step_ = "Conditionally run First run wizard set"
        If uUser.First_run_wizard Or _
            Not uUser.First_run_wizard_completed _
            Then
            ' The wizard runs only for Home, FinPlan and Sas, and only while it is flagged or not
            ' completed. It is not started again when this tab change was triggered by
            ' First_run_wizard_set itself. Any other tab switches it off.
            If tabControl_main.SelectedTab Is tabHome Or _
                tabControl_main.SelectedTab Is tabFinPlan Or _
                tabControl_main.SelectedTab Is tabSas Then
                If Not uOp.Called_from = "First run wizard set" Then
                    First_run_wizard_set(True)
                End If
            Else
                First_run_wizard_set(False)
            End If
        Else
            First_run_wizard_set(False)
        End If

        If Not uOp.Subr = mLocals.Subr Then ' test for incorrect call
            If uOp.Event_ = "" Or _
                        Not uOp.Success = True Or _
                        Not uError.Number = 0 Or _
                        uApp.Terminating > 0 Then
                Stop
                mLocals.Error_count += 1
                mLocals.Status = enumStatus.Failed
                mLocals.Success = enumBoolean_extended.False_ ' there was clear failure - by definition this came from inside the routine
                GoTo Exit_here 'bail to return to the caller - program updating not possible
            End If
        End If

        ' ---------------------------------------------------------------process
        uOp.Subr = mLocals.Subr
        uOp.Success = False

        mLocals.Step_ = "Prepare tab"
        mCaller = tabControl_main.SelectedTab.Name
        ' Every tab must have a Case here and a matching branch in both parts of Variable_update.
        ' A tab without one falls into the failure branch.
        Select Case mCaller

            Case tabHome.Name
                ' 2015.10.09 not stopping here yet
                ' 2016.04.15 not stopping here - may not ever be used
                tabHome_preparation()

            Case tabAbout.Name
                tabAbout_preparation()

            Case tabDiagnostic.Name
                ' 2015.10.09 not stopping here
                tabDiagnostic_preparation()

            Case tabPassword.Name
                ' 3.13.21 this preparation may no longer be needed
                tabPassword_preparation()

            Case tabSettings.Name
                tabSettings_preparation()

            Case tabSystem_information.Name
                tabSystem_information_preparation()

            Case tabFinPlan.Name
                tabFinancial_plan_preparation()

            Case tabSas.Name
                tabSas_preparation()


            Case Else
                mLocals.Msg = tabControl_main.SelectedTab.Name
                Stop ' needs to be added to the select list
                mLocals.Error_count += 1
                mLocals.Status = enumStatus.Failed
                mLocals.Success = enumBoolean_extended.False_ ' there was clear failure - by definition this came from inside the routine
                GoTo Exit_here 'bail to return to the caller - program updating not possible
        End Select
        uOp.Subr = mLocals.Subr

        If uOp.Event_ = "" Or _
                    Not uOp.Success = True Or _
            Not uError.Number = 0 Or _
            uApp.Terminating > 0 Then
            Stop
            mLocals.Error_count += 1
            mLocals.Status = enumStatus.Failed
            mLocals.Success = enumBoolean_extended.False_ ' there was clear failure - by definition this came from inside the routine
        Else
            uOp.Success = False
            '================================================== upddate instance variables
            mLocals.Step_ = "Call Variable update"
            ' This is the load only call. Variable_update requires exactly one of its two flags to
            ' be True.
            Variable_update(False, True)

            uOp.Subr = mLocals.Subr
            ' Variable_update can open a dialogue. This jump skips Exit_here, so Error_process,
            ' Log_write, the progress bar reset and the status labels are not run, and
            ' uOp.Form_updating is left True.
            If uDialogue.Active Then
                GoTo Exit_dialogue
            End If

            If uOp.Event_ = "" Or _
                            Not uOp.Success = True Or _
                    Not uError.Number = 0 Or _
                    uApp.Terminating > 0 Then
                Stop
                mLocals.Error_count += 1
                mLocals.Status = enumStatus.Failed
                mLocals.Success = enumBoolean_extended.False_ ' there was clear failure - by definition this came from inside the routine
            Else
                uOp.Success = False

                '================================================== set context sensitive help
                'NOTE: do not call for every tab as the status messages
                '      will be lost to the lost focus sub
                mLocals.Step_ = "Call Context sensitive help set"
                Context_sensitive_help_set()

                uOp.Subr = mLocals.Subr
                uOp.Called_from = mLocals.Subr

                ' changing tabs now clears the reveiw tab
                ' if a transfer is ahead of go to message blank it out

                If Not tabControl_main.SelectedTab.Name = tabFinPlan.Name Then ' review tab has same message - don't blank it 
                    ' mFont_style is never assigned, so the label is redrawn with its current text
                    ' and colour in the default Regular style.
                    Statuslabel1_set(ToolStripStatusLabel1.Text, ToolStripStatusLabel1.ForeColor, mFont_style)
                End If


                '=================================================== save preferences
                mLocals.Step_ = "Check what has focus"
                mLocals.Msg = ActiveControl.Name
                ' Preferences are written only when something above, or a preparation routine,
                ' marked them changed.
                If uUser.Preferences_changed Then
                    mLocals.Step_ = "Call Preferences write"
                    Preferences_write()
                    uOp.Subr = mLocals.Subr
                    If uOp.Event_ = "" Or _
                            Not uOp.Success = True Or _
                            uApp.Terminating > 0 Then
                        Stop
                        mLocals.Error_count += 1
                        mLocals.Status = enumStatus.Failed
                        mLocals.Success = enumBoolean_extended.False_ ' there was clear failure - by definition this came from inside the routine
                    Else
                        uOp.Success = False
                    End If
                End If
            End If
        End If

Exit_here:
        Error_process(mLocals)
        Success_check(mLocals, True)
        Log_write(mLocals, 0, False)
        If uOp.Event_ = "" Or _
            Not uOp.Success = True Or _
            Not uError.Number = 0 Or _
            uApp.Terminating > 0 Then
            Stop
            mLocals.Success = enumBoolean_extended.False_ ' there was clear failure - by definition this came from inside the routine
        End If

        uOp.Success = False
        uOp.Form_updating = False
        If Not uOp.Form_initialising Then
            ' During form initialisation the progress bar stays visible for the remaining steps.
            uApp.Progressbar_show = False
        End If
        ToolStripProgressBar1_set(True)

        ' 3.20.2013 do not reset uOp.Event_ if directed to another procedure that is running the wizard
        If Not uUser.First_run_wizard_loading And uOp.Event_ = mLocals.Subr Then uOp.Subr = ""
        ' the tab focus can be lost when the form reactivates
        Statuslabel1_set("working...", uOp.Form_initialising Or uOp.Form_refreshing Or uOp.Form_updating)
        Statuslabel2_set("", Color.Black)

Exit_dialogue:
        If uOp.Called_from = mLocals.Subr Then uOp.Called_from = ""
        uOp.Subr = ""
        ' The owner of the event clears it and resets the status label. For a nested call, the
        ' result goes back to the outer caller through uOp.Success instead.
        If uOp.Event_ = mLocals.Subr Then
            uOp.Event_ = ""
            Statuslabel1_set("", uOp.Form_initialising Or uOp.Form_refreshing Or uOp.Form_updating)
        Else
            If mLocals.Success = enumBoolean_extended.True_ Then
                uOp.Success = True
            Else
                uOp.Success = False
            End If
        End If
    End Sub

    Public Sub Variable_update(Optional ByVal tClear As Boolean = True, _
                                Optional ByVal tLoad As Boolean = False)
        '-----------------------------------------------------------------------
        'Function: selectively clears vars based on name of the active tab
        '          when the tab is changed and updates them from variable names
        'Called: when the program initialises, when the calendar changes,
        '        when the user changes a tab
        '
        ' Note: also called when tab changes so it doesn't include the load 
        '       part. The use of "clear" is to support debugging. It can trap 
        '       where variables are not being cleared when they should be
        ' Note: lists are not automatically cleared - use repopulate which does a clear first
        ' Note: recent updates accessed after the user enters the password to allow a program fix 
        ' *** 2015.12.15 procedure reinstated after rollback ***
        '-----------------------------------------------------------------------
        Dim mTab As String
        Dim mLocals As udtLocals = Nothing
        mLocals.Subr = "Variable update"
        uOp.Subr = mLocals.Subr

        ' Exactly one of tClear and tLoad must be True. Passing both or neither fails without
        ' changing any variables.
        If tClear = tLoad Then
            Stop
            mLocals.Error_count += 1
            mLocals.Success = enumBoolean_extended.False_ ' there was clear failure - by definition this came from inside the routine
            GoTo Exit_here
        End If

        If tClear Then
            mLocals.Step_ = "Set variable elements = null"
            mTab = tabControl_main.SelectedTab.Name
            If mTab = tabHome.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabAbout.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabDiagnostic.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabPassword.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabSettings.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabSystem_information.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabFinPlan.Name Then
                ' The shared account is cleared only when this clear came from the account combo
                ' on this tab. In every other case (a week chosen, a new plan, a cancel) the account
                ' stays loaded: the plan is read and saved under its Id.
                If uOp.Called_from = "cboFp_bank_accounts_SelectedIndexChanged" Then
                    gBas.Account_balance = Nothing
                    gBas.Account_id = Nothing
                    gBas.Account_name = ""
                    gBas.Accounts_changed = False
                    gBas.Accounts_updated = Nothing
                End If

                ' The database state is partially cleared first, then gFp is repopulated.
                Database_clear_partial(gFp.Db, True)
                gFp_populate()
                uOp.Success = True


            ElseIf mTab = tabSas.Name Then
                gBas.Account_balance = Nothing
                gBas.Account_id = Nothing
                If uOp.Called_from = "cboSas_bank_accounts_SelectedIndexChanged" Then gBas.Account_name = ""
                gBas.Accounts_changed = False
                Database_clear_partial(gSas.Db, True)
                gSas.Sas_changed = False
                gSas.Sas_reserve_id = Nothing ' global that is set when the sas reserve is known
                ' The value is -1 rather than 0 because 0 is a valid row index.
                gSas.Row_being_deleted = -1
                ' ReDim x(0) leaves a one element array (index 0), not an empty one. Code that
                ' reads these arrays must allow for that single slot.
                ReDim gSas.Sas_balance(0)
                ReDim gSas.Sas_id(0)
                ReDim gSas.Sas_name(0)
                ReDim gSas.Sas_note(0)
                gSas.Sas_total = Nothing
                uOp.Success = True


            Else
                mLocals.Msg = tabControl_main.SelectedTab.Name
                Stop ' needs to be added to the select list
                mLocals.Error_count += 1
                mLocals.Success = enumBoolean_extended.False_ ' there was clear failure - by definition this came from inside the routine
                GoTo Exit_here 'bail to return to the caller - program updating not possible
            End If
        ElseIf tLoad Then
            'NOTE: called from Variable update
            'NOTE: when building functions load new variables needed before form fill
            mLocals.Step_ = "Load"
            mTab = tabControl_main.SelectedTab.Name
            If mTab = tabHome.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabAbout.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabDiagnostic.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabPassword.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabSettings.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabSystem_information.Name Then
                uOp.Success = True 'set true - nothing to update

            ElseIf mTab = tabFinPlan.Name Then
                If uApp.Debug Then mLocals.Msg = cboFP_bank_accounts.Text


                ' The account block is reloaded only when the combo is empty, differs from
                ' gBas.Account_name, or gFp.Fp_date holds either unset value: #1/1/1904#, or
                ' Nothing, which for a Date is #1/1/0001#. Otherwise the loaded data is kept and
                ' the step counts as a success.
                If cboFP_bank_accounts.Text = "" Or _
                    Not cboFP_bank_accounts.Text = gBas.Account_name Or _
                    gFp.Fp_date = #1/1/1904# Or _
                    gFp.Fp_date = Nothing Then
                    uOp.Called_from = mLocals.Subr

                    '============================================= load bank account block
                    ' Account block account ID contol contains the name of the tab or 
                    '  the last selected tab and the selected bank fin plan account
                    gFp.Db.Rows_affected = Nothing
                    ' The week ending list is cleared before the account list reloads, so weeks
                    ' from the previous account cannot remain.
                    cboFp_week_ending.Items.Clear()
                    ' The account to reselect is chosen in this order: the shared
                    ' gBas.Account_name, then the Sas tab's combo, then none. This keeps the same
                    ' account selected when moving between the two tabs.
                    If Not gBas.Account_name = "" Then
                        Bank_accounts_list_load(tabFinPlan.Name, gBas.Account_name)
                    ElseIf Not cboSas_bank_accounts.Text = "" Then
                        Bank_accounts_list_load(tabFinPlan.Name, cboSas_bank_accounts.Text)
                    Else
                        Bank_accounts_list_load(tabFinPlan.Name, "")
                    End If
                    uOp.Subr = mLocals.Subr
                    If Not uOp.Success Then
                        Stop
                        mLocals.Error_count += 1
                        mLocals.Status = enumStatus.Failed
                        mLocals.Success = enumBoolean_extended.False_
                        If Not mLocals.Continue_ = enumBoolean_extended.True_ Then GoTo Exit_here
                    End If
                Else
                    uOp.Success = True 'set true - nothing to update
                End If
                uOp.Subr = mLocals.Subr

            ElseIf mTab = tabSas.Name Then
                uOp.Called_from = mLocals.Subr
                mLocals.Msg = gBas.Account_name
                ' Unlike the financial plan branch, Sas always reloads its account list. It
                ' prefers gBas.Account_name, then the financial plan combo.
                If Not gBas.Account_name = "" Then
                    Bank_accounts_list_load(tabSas.Name, gBas.Account_name)
                ElseIf Not cboFP_bank_accounts.Text = "" Then
                    Bank_accounts_list_load(tabSas.Name, cboFP_bank_accounts.Text)
                Else
                    Stop
                    Bank_accounts_list_load(tabSas.Name, "")
                End If
                uOp.Subr = mLocals.Subr
                If Not uOp.Success Then
                    Stop
                    mLocals.Error_count += 1
                    mLocals.Success = enumBoolean_extended.False_
                    GoTo Exit_here
                End If

                ' This clears the caller mark set at the start of this branch once the list load
                ' has returned.
                If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""

            Else
                mLocals.Msg = tabControl_main.SelectedTab.Name
                Stop ' needs to be added to the select list
                mLocals.Error_count += 1
                mLocals.Success = enumBoolean_extended.False_ ' there was clear failure - by definition this came from inside the routine
                GoTo Exit_here 'bail to return to the caller - program updating not possible
            End If
        End If
        ' Every branch above must leave uOp.Success True. An unset result is treated as failure.
        If Not uOp.Success Then
            Stop
            mLocals.Error_count += 1
            mLocals.Success = enumBoolean_extended.False_
        Else
            uOp.Success = False

            ' only run this if called when the tab changes
            If tClear Or _
                tLoad Then
                mLocals.Step_ = "Call Form fill"
                Form_fill(tClear)
                uOp.Subr = mLocals.Subr


                If Not uOp.Success Then
                    Stop
                    mLocals.Error_count += 1
                    mLocals.Success = enumBoolean_extended.False_
                    GoTo Exit_here
                End If
            End If

            uOp.Success = False
        End If

Exit_here:
        Error_process(mLocals)
        If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""
        Success_check(mLocals, True)
        uOp.Subr = ""
        ' Only True_ counts as success. Null_ and False_ both report failure to the caller.
        If mLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub
End Class
