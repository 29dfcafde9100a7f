' Runs the main form's first run wizard controls and shows or hides its tab pages. Hovering a
' covered control writes a hint into txtCon_help, and leaving it hands that text back to
' Context_sensitive_help_set. The Back, Next and Cancel clicks move either uUser's first run
' wizard step or gFp's plan wizard step, save preferences and redraw the wizard; finishing the
' wizard clears sample data and reveals the plan tabs. Routines share state through uOp: a caller
' names itself in uOp.Subr and uOp.Event_, a called routine reports through uOp.Success (as the
' two tab routines do), and the caller checks that flag with uError and uApp.Terminating before
' resetting it to False.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Form maintenance"


    ''' <summary>
    ''' The same group box carries both guides, so the hint follows uUser.First_run_wizard: the
    ''' first run guide while it is True, the financial plan guide otherwise.
    ''' </summary>
    Private Sub grpFRW_MouseHover(sender As Object, e As System.EventArgs) Handles grpFRW.MouseHover
        If uUser.First_run_wizard = True Then
            txtCon_help.Text = $"That group box shows the First Run Wizard guide. Stepping through the guide lets you learn how to use {uApp.App_name}."
        Else
            txtCon_help.Text = $"That group box shows the Financial Plan wizard guide. Stepping through the guide lets you learn how to create a financial plan."
        End If
    End Sub

    ''' <summary>
    ''' Leaving a control gives the help box back to Context_sensitive_help_set, so a hover hint
    ''' lasts only while the pointer is over the control.
    ''' </summary>
    Private Sub grpFRW_MouseLeave(sender As Object, e As System.EventArgs) Handles grpFRW.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub txtFRW_MouseHover(sender As Object, e As System.EventArgs) Handles txtFRW.MouseHover
        If uUser.First_run_wizard = True Then
            txtCon_help.Text = $"That text box shows the First Run Wizard guide. Stepping through the guide lets you learn how to use {uApp.App_name}."
        Else
            txtCon_help.Text = $"That group box shows the Financial Plan wizard guide. Stepping through the guide lets you learn how to create a financial plan."
        End If
    End Sub

    Private Sub txtFRW_MouseLeave(sender As Object, e As System.EventArgs) Handles txtFRW.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub txtFRW_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles txtFRW.MouseWheel
        ' The test is an exact match, so Control alone zooms; Ctrl+Shift or a plain wheel scrolls
        ' the text box instead.
        If Control.ModifierKeys = Keys.Control Then
            Try
                ' Each wheel notch moves the size by one point and Int truncates: a 9.75 point
                ' font becomes Int(10.75) = 10 on a forward notch and Int(8.75) = 8 on a back
                ' notch. Any exception, such as a size that drops to zero where Font refuses it,
                ' is swallowed and the font stays as it was.
                txtFRW.Font = New Font(txtFRW.Font.Name, Int(txtFRW.Font.Size + Math.Sign(e.Delta)))
            Catch ex As Exception
            End Try
        End If
    End Sub

#End Region
#Region "Button Click"
    Private Sub btnFirst_run_back_Click(sender As Object, e As System.EventArgs) Handles btnFirst_run_back.Click
        ' mLocals carries this call's routine name, step text, error count and status for
        ' Error_process and Log_write.
        Dim mLocals As New udtLocals

        ' uOp.Event_ must be set before anything is called: the guards below treat an empty Event_
        ' as a failure.
        uOp.Event_ = "btnFirst_run_back_Click"
        mLocals.Subr = uOp.Event_
        uOp.Subr = mLocals.Subr
        uOp.Called_from = mLocals.Subr

        If uUser.First_run_wizard Then
            ' The first run step is saved at once with Preferences_write_one, so a restart resumes
            ' at the step shown.
            uUser.First_run_wizard_step -= 1
            uUser.Preferences_changed = True
            Preferences_write_one("First_run_wizard_step", uUser.First_run_wizard_step)
            ' Preferences_write_one can leave uOp.Subr naming itself, so it is set back to this
            ' handler before the wizard is redrawn.
            uOp.Subr = mLocals.Subr
            First_run_wizard_set(True)
        Else
            ' The plan wizard step never drops below 1 here: step 3 becomes 2, while step 1 stays
            ' at 1 and the same page is redrawn.
            If gFp.Wizard_step > 1 Then gFp.Wizard_step -= 1
            Financial_plan_wizard_set(True)
            uOp.Subr = mLocals.Subr
        End If
        uOp.Subr = ""

        ' Once the click is done the status labels are cleared and Event_ is emptied, marking that
        ' no event is in progress.
        Statuslabel1_set("", False)
        Statuslabel2_set("", Nothing)
        uOp.Event_ = ""
    End Sub

    Private Sub btnFirst_run_back_MouseHover(sender As Object, e As System.EventArgs) Handles btnFirst_run_back.MouseHover
        txtCon_help.Text = "Move back to the previous step of the first run wizard."
    End Sub

    Private Sub btnFirst_run_back_MouseLeave(sender As Object, e As System.EventArgs) Handles btnFirst_run_back.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub btnFirst_run_next_Click(sender As Object, e As System.EventArgs) Handles btnFirst_run_next.Click
        Dim mLocals As New udtLocals

        uOp.Event_ = "btnFirst_run_next_Click"
        mLocals.Subr = uOp.Event_
        uOp.Subr = mLocals.Subr
        uOp.Called_from = mLocals.Subr

        mLocals.Step_ = "Main start"

        ' After the wizard has been completed once, a Shift or Control click relabels the button
        ' "&Start", so the Select below takes the Start branch and ends the wizard from any step.
        If (Control.ModifierKeys = Keys.Shift Or Control.ModifierKeys = Keys.Control) And
                uUser.First_run_wizard_completed Then
            btnFirst_run_next.Text = "&Start"
        End If

        ' The step advances only while the wizard is running or has never been completed; any
        ' other click lands on Stop with the call marked failed.
        If uUser.First_run_wizard Or Not uUser.First_run_wizard_completed Then
            uUser.First_run_wizard_step += 1
            uUser.Preferences_changed = True
            Preferences_write_one("First_run_wizard_step", uUser.First_run_wizard_step)
            uOp.Subr = mLocals.Subr
            ' The shared guard: the call failed if the event was lost, uOp.Success is still False,
            ' an error number is set or the application is terminating; otherwise Success is reset
            ' to False so the next called routine must set it again.
            If uOp.Event_ = "" Or
                            uOp.Success = False Or
                            (uError.Number <> 0) Or
                            uApp.Terminating > 0 Then
                Stop
                mLocals.Error_count += 1
                mLocals.Status = enumStatus.Failed
                mLocals.Success = enumBoolean_extended.False_
            Else
                uOp.Success = False

                ' The button caption picks the action: "&Show me" opens the plan tab, "&Start"
                ' leaves the wizard, and any other caption (normally "&Next") draws the next step.
                Select Case btnFirst_run_next.Text
                    Case "&Show me"
                        Form_minimum_size()
                        uOp.Subr = mLocals.Subr
                        ' The plan tab is appended only when missing, so repeated clicks never add
                        ' it twice.
                        If Not tabControl_main.TabPages.Contains(tabFinPlan) Then tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabFinPlan)
                        tabControl_main.SelectedTab = tabFinPlan
                        ' The caption changes to "&Start" so the following click ends the wizard.
                        btnFirst_run_next.Text = "&Start"

                    Case "&Start"
                        mLocals.Step_ = "Reset any variables from first run wizard mode to normal operation"
                        ' Collapsing the top panel hides the wizard area; the step jumps to
                        ' First_run_wizard_max and both wizard flags are saved together in one
                        ' Preferences_write.
                        top_split_container.Panel1Collapsed = True
                        uUser.First_run_wizard_step = uUser.First_run_wizard_max
                        uUser.First_run_wizard = False
                        uUser.First_run_wizard_completed = True
                        uUser.Preferences_changed = True
                        Preferences_write()
                        uOp.Subr = mLocals.Subr
                        If uOp.Event_ = "" Or
                                        uOp.Success = False Or
                                        (uError.Number <> 0) Or
                                        uApp.Terminating > 0 Then
                            Stop
                            mLocals.Error_count += 1
                            mLocals.Status = enumStatus.Failed
                            mLocals.Success = enumBoolean_extended.False_
                        Else
                            uOp.Success = False

                            mLocals.Step_ = "Hide sample data, and load real data"
                            ' A sample account loaded for the wizard is dropped: id, name and
                            ' balance are zeroed and gSas_redim(0, False) is called, so real data
                            ' loads in its place.
                            If gBas.Account_name = "Sample bank account" Then
                                gBas.Account_id = 0
                                gBas.Account_name = ""
                                gBas.Account_balance = 0
                                gBas.Db.Rows_affected = 0
                                gSas_redim(0, False)
                            End If
                            ' The combo boxes are also checked, because they can still show the
                            ' sample name after gBas was cleared above.
                            If gBas.Account_name = "Sample bank account" Or
                                            cboFP_bank_accounts.Text = "Sample bank account" Or
                                            cboSas_bank_accounts.Text = "Sample bank account" Then
                                gBas.Db.Rows_affected = 0
                                cboFP_bank_accounts.Text = ""
                                cboSas_bank_accounts.Text = ""
                            End If
                            Variable_update(True, False)
                            ' uOp.Success is reset after Variable_update without being tested, and
                            ' uOp.Subr is reclaimed for this handler.
                            uOp.Success = False
                            uOp.Subr = mLocals.Subr

                            ' The plan inputs are enabled for real data, and the Sas combo becomes
                            ' DropDownList so a bank account can only be chosen from its list, not
                            ' typed.
                            cboFP_bank_accounts.Items.Clear()
                            lblFp_bank_account_balance.Enabled = True
                            txtFp_bank_account_balance.Enabled = True
                            lblFp_income.Enabled = True
                            txtFp_income.Enabled = True
                            lblFp_accrec.Enabled = True
                            txtFp_accrec.Enabled = True
                            lblFp_accpay.Enabled = True
                            txtFp_accpay.Enabled = True

                            cboSas_bank_accounts.DropDownStyle = ComboBoxStyle.DropDownList
                            cboSas_bank_accounts.Items.Clear()
                            btnSas_edit_bank_account_name.Enabled = True

                            ' Both application tabs are appended if missing, placing them after
                            ' whatever tabs are already shown.
                            If Not tabControl_main.TabPages.Contains(tabFinPlan) Then tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabFinPlan)
                            If Not tabControl_main.TabPages.Contains(tabSas) Then tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabSas)

                            ' Tab_last is set to the plan tab so tabControl_main_tabs_show reopens
                            ' it on the next start, and the plan wizard restarts from S0_Zero.
                            uUser.Tab_last = tabFinPlan.Name
                            gFp.Wizard_step = enumFinancial_planning_wizard_steps.S0_Zero
                            tabControl_main.SelectedTab = tabFinPlan

                            ' The handler is called directly with Nothing for sender and e, so it
                            ' must cope without them; the call runs only while uOp.Subr still
                            ' names this routine after the tab was selected.
                            If uOp.Subr = mLocals.Subr Then
                                tabControl_main_SelectedIndexChanged(Nothing, Nothing)
                                uOp.Subr = mLocals.Subr
                                If uOp.Event_ = "" Or
                                                uOp.Success = False Or
                                                (uError.Number <> 0) Or
                                                uApp.Terminating > 0 Then
                                    Stop
                                    mLocals.Error_count += 1
                                    mLocals.Status = enumStatus.Failed
                                    mLocals.Success = enumBoolean_extended.False_
                                    ' A failed tab change jumps straight to Exit_Sub, skipping the
                                    ' plan wizard start below.
                                    GoTo Exit_Sub
                                Else
                                    uOp.Success = False
                                End If
                            End If

                            ' The plan wizard is drawn only when no financial plan has been
                            ' activated yet.
                            If Not gFp.Fp_activated Then Financial_plan_wizard_set(True)
                        End If

                    Case Else
                        mLocals.Step_ = "Button text is &Next as normal"
                        ' First_run_wizard_set redraws the wizard after the step was advanced and
                        ' saved above.
                        First_run_wizard_set(True)
                        uOp.Subr = mLocals.Subr
                        If uOp.Event_ = "" Or
                                        uOp.Success = False Or
                                        (uError.Number <> 0) Or
                                        uApp.Terminating > 0 Then
                            Stop
                            mLocals.Error_count += 1
                            mLocals.Status = enumStatus.Failed
                            mLocals.Success = enumBoolean_extended.False_
                        Else
                            uOp.Success = False
                        End If
                End Select
            End If
        Else
            Stop
            mLocals.Error_count += 1
            mLocals.Status = enumStatus.Failed
            mLocals.Success = enumBoolean_extended.False_
        End If

' Every path, failed or not, ends here so Error_process sees this call's error count and status.
Exit_Sub:
        Error_process(mLocals)

        uOp.Subr = ""

        Statuslabel1_set("", False)
        Statuslabel2_set("", Nothing)
        uOp.Event_ = ""
    End Sub

    Private Sub btnFirst_run_next_MouseHover(sender As Object, e As System.EventArgs) Handles btnFirst_run_next.MouseHover
        txtCon_help.Text = "Move to the next step of the first run wizard." & vbNewLine
        ' This shortcut hint is added only after completion, matching the Shift or Control
        ' condition in the Next click.
        If uUser.First_run_wizard_completed Then txtCon_help.Text &= "Since you have completed the First Run Wizard at least once, you may shift-click, or control-click the Next button, to complete the wizard and return to normal."
    End Sub

    Private Sub btnFirst_run_next_MouseLeave(sender As Object, e As System.EventArgs) Handles btnFirst_run_next.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub btnFirst_run_cancel_Click(sender As Object, e As System.EventArgs) Handles btnFirst_run_cancel.Click
        uOp.Event_ = "btnFirst_run_cancel_Click"

        ' Cancelling a wizard already completed once returns to normal use: the step jumps to the
        ' maximum, preferences are saved and First_run_wizard_set(False) closes the guide.
        If uUser.First_run_wizard_completed Then
            uUser.First_run_wizard = False
            uUser.First_run_wizard_step = uUser.First_run_wizard_max
            uUser.Preferences_changed = True
            Preferences_write()
            First_run_wizard_set(False)
        Else
            ' Before the first completion, Cancel closes the main form, which is why the hover
            ' hint says Quit.
            Close()
        End If
    End Sub

    Private Sub btnFirst_run_cancel_MouseHover(sender As Object, e As System.EventArgs) Handles btnFirst_run_cancel.MouseHover
        txtCon_help.Text = "Quit " & uApp.App_name & "."
    End Sub

    Private Sub btnFirst_run_cancel_MouseLeave(sender As Object, e As System.EventArgs) Handles btnFirst_run_cancel.MouseLeave
        Context_sensitive_help_set()
    End Sub

#End Region
#Region "Tab Control"
    Private Sub tabControl_main_tabs_hide()
        Dim mLocals As New udtLocals

        mLocals.Subr = "tabControl_main tabs hide"

        mLocals.Step_ = "Hide common tabs"

        ' Home, the page that stays, is selected first: Mono moves the focus off a removed page while its selected index still counts that page.
        tabControl_main.SelectedTab = tabHome
        ' Home is removed only while a dialogue is active; otherwise it stays as the one visible
        ' tab.
        If uDialogue.Active Then tabControl_main.TabPages.Remove(tabHome)
        tabControl_main.TabPages.Remove(tabAbout)
        tabControl_main.TabPages.Remove(tabDiagnostic)
        tabControl_main.TabPages.Remove(tabPassword)
        tabControl_main.TabPages.Remove(tabSettings)
        tabControl_main.TabPages.Remove(tabSystem_information)

        mLocals.Step_ = "Hide application specific tabs"

        tabControl_main.TabPages.Remove(tabFinPlan)

        tabControl_main.TabPages.Remove(tabSas)

        ' Success_check decides mLocals.Success, which is turned into uOp.Success at the end for
        ' the caller to check.
        Success_check(mLocals, True)

        ' No log entry is written while the form is still initialising.
        If Not uOp.Form_initialising Then Log_write(mLocals, 0, False)

        uOp.Subr = ""
        If mLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Stop
        End If
    End Sub
    Private Sub tabControl_main_tabs_show()
        Dim mLocals As New udtLocals
        Dim mAdminister As Boolean = False

        mLocals.Subr = "tabControl_main tabs show"
        ' From here any runtime error jumps to Err_, where the step text in mLocals.Step_ tells
        ' the handler what was being done.
        On Error GoTo Err_

        uOp.Subr = mLocals.Subr
        uOp.Called_from = mLocals.Subr

        mLocals.Step_ = "Main start"

        mLocals.Step_ = "Show " & tabHome.Name
        ' Home is the one tab that is always shown, appended at the end if missing.
        If Not tabControl_main.TabPages.Contains(tabHome) Then
            mLocals.Step_ = "Insert " & tabHome.Name
            tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabHome)
        End If

        ' Other tabs are added only when the wizard is off and has been completed once; otherwise
        ' the routine goes straight to Exit_Sub without selecting a tab.
        If (uUser.First_run_wizard = False) And (uUser.First_run_wizard_completed = True) Then

            mLocals.Step_ = "Show common tabs"

            ' The five common tabs need administer mode or a development machine.
            If uOp.Administer Or uMachine.Development_machine Then mAdminister = True

            If mAdminister And Not tabControl_main.TabPages.Contains(tabAbout) Then
                mLocals.Step_ = "Insert " & tabAbout.Name
                tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabAbout)
            End If

            If mAdminister And Not tabControl_main.TabPages.Contains(tabDiagnostic) Then
                mLocals.Step_ = "Insert " & tabDiagnostic.Name
                tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabDiagnostic)
                ' If any of the three completion dates still equals the fixed date literal tested
                ' here, the Diagnostic caption gains " *"; the EndsWith test stops repeated calls
                ' from adding it twice.
                If uApp.Environment_dump_completed_date = #1/1/1904# Or
                                uApp.First_run_completed_date = #1/1/1904# Or
                                uApp.Memory_check_completed_date = #1/1/1904# Then
                    If Not tabDiagnostic.Text.EndsWith(" *") Then tabDiagnostic.Text &= " *"
                End If
            End If

            If mAdminister And Not tabControl_main.TabPages.Contains(tabPassword) Then
                mLocals.Step_ = "Insert " & tabPassword.Name
                tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabPassword)
            End If

            If mAdminister And Not tabControl_main.TabPages.Contains(tabSettings) Then
                mLocals.Step_ = "Insert " & tabSettings.Name
                tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabSettings)
            End If

            If mAdminister And Not tabControl_main.TabPages.Contains(tabSystem_information) Then
                mLocals.Step_ = "Insert " & tabSystem_information.Name
                tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabSystem_information)
            End If

            mLocals.Step_ = "Show application specific tabs"

            If uMachine.Development_machine Or uMachine.Testing_machine Or uOp.Administer Then mAdminister = True

            ' The plan and Sas tabs are added for every user, so when all tabs were missing the
            ' order is Home, the five common tabs, then FinPlan and Sas.
            If Not tabControl_main.TabPages.Contains(tabFinPlan) Then
                mLocals.Step_ = "Insert " & tabFinPlan.Name
                tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabFinPlan)
            End If

            If Not tabControl_main.TabPages.Contains(tabSas) Then
                mLocals.Step_ = "Insert " & tabSas.Name
                tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabSas)
            End If

        Else
            GoTo Exit_Sub
        End If

' Activation restarts here after the error handler has reset Tab_last to Home.
TryAgain:
        mLocals.Step_ = "Activate tab"

        ' The first tab page is chosen when there is no remembered tab, the remembered tab is
        ' Home, or the user asked to always start on Home.
        If uUser.Tab_last = "" Or uUser.Tab_last = tabHome.Name Or uUser.Start_home_tab = enumStandard_off_on.On_ Then
            tabControl_main.SelectTab(tabControl_main.TabPages(0))
        Else
            ' Selecting by name fails when no shown page has that name, for example when its tab
            ' was not added for this user; Err_ handles that case.
            tabControl_main.SelectTab(uUser.Tab_last)
        End If

        ' If uOp.Subr no longer names this routine, selecting the tab ran other code, so its
        ' result is checked here before this routine takes the operation back.
        If uOp.Subr <> mLocals.Subr Then
            If uOp.Event_ = "" Or
                            (mLocals.Error_count > 0) Or
                            (uOp.Success = False) Or
                            (uError.Number <> 0) Or
                            (uApp.Terminating > 0) Then
                Stop
                mLocals.Error_count += 1
                mLocals.Status = enumStatus.Failed
                mLocals.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            Else
                uOp.Success = False
            End If
        End If
        uOp.Subr = mLocals.Subr

        ' The handler is called directly when the selected tab differs from the remembered one:
        ' with Start_home_tab on and Tab_last "tabSas", Home is selected and the handler runs for
        ' it.
        If uUser.Tab_last = "" Or
                        uUser.Tab_last = tabHome.Name Or
                        uUser.Tab_last <> tabControl_main.SelectedTab.Name Then
            ' From here mLocals.Subr and uOp.Subr carry the handler-call name, so logs and error
            ' reports show that step.
            mLocals.Subr = "Call tabControl_main_SelectedIndexChanged"

            tabControl_main_SelectedIndexChanged(Nothing, Nothing)

            uOp.Subr = mLocals.Subr
            ' While a dialogue is active the result check, error processing and logging are
            ' skipped and only the final success flag is set.
            If uDialogue.Active Then GoTo Exit_Dialogue
            If uOp.Event_ = "" Or
                            uOp.Success = False Or
                            (uError.Number <> 0) Or
                            uApp.Terminating > 0 Then
                Stop
                mLocals.Error_count += 1
                mLocals.Success = enumBoolean_extended.False_
                GoTo Exit_Sub
            Else
                uOp.Success = False
            End If
        End If

Exit_Sub:
        ' No Exit Sub follows, so the normal path falls into Err_, whose code runs only when
        ' Err.Number is not 0.
        Error_process(mLocals)

Err_:
        If Err.Number <> 0 Then
            ' The error is first recorded without finalising it, so the cases below can inspect
            ' mLocals.Error_number and uError.Description and recover.
            Error_captured(mLocals, False)

            If uApp.Terminating = 0 Then
                Select Case mLocals.Error_number
                    ' VB runtime error 5 (invalid procedure call or argument) is what an argument
                    ' exception from SelectTab arrives as.
                    Case 5
                        Select Case mLocals.Step_

                            Case "Activate tab"
                                ' Error returned by SelectTab: @tabPage
                                If uError.Description = "Value cannot be null." & Environment.NewLine & "Parameter name: tabPage" Then
                                    ' User's selected tab was removed
                                    ' As the tab which has been removed was the one recorded in the users options as the last used,
                                    ' set back to Home tab. This avoids repeated attempts on each startup of the software to
                                    ' open a tab that is no longer shown on start
                                    uUser.Tab_last = tabHome.Name
                                    ' The error is dealt with: it is cleared, this routine owns the
                                    ' operation again (the error report changed uOp.Subr), and
                                    ' activation runs again, now choosing the Home branch.
                                    Error_clear(mLocals) : uOp.Subr = mLocals.Subr
                                    Resume TryAgain
                                End If
                                ' Any other argument error at the activation step is recorded as
                                ' final and shown to the user.
                                Error_captured(mLocals, True)
                                Error_display(mLocals)

                            ' Error 5 at any other step resets the remembered tab to Home, and
                            ' Resume runs the failing statement again.
                            Case Else
                                ' Assume the last active tab was removed by a programming change instead,
                                ' so set the tab last active to home
                                uUser.Tab_last = tabHome.Name
                                Resume

                        End Select
                    Case Else
                        Error_captured(mLocals, True)
                        Error_display(mLocals)
                End Select
            End If
        End If

        ' Both normal and recovered paths end here, and unlike the hide routine this one logs even
        ' during form initialisation.
        Success_check(mLocals, True)

        Log_write(mLocals, 0, False)

        If uOp.Event_ = "" Or
                        (uOp.Success = False) Or
                        (uError.Number <> 0) Or
                        (uApp.Terminating > 0) Then
            Stop
            mLocals.Success = enumBoolean_extended.False_
        End If

        ' uOp.Success is reset and then set from mLocals.Success below, so the caller sees only
        ' this routine's final result.
        uOp.Success = False

' The dialogue path jumps here, past logging, but still frees uOp.Subr and reports success.
Exit_Dialogue:
        uOp.Subr = ""
        If mLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub
    Private Sub tabControl_main_MouseHover(sender As Object, e As System.EventArgs) Handles tabControl_main.MouseHover
        Dim mLocals As New udtLocals

        mLocals.Subr = "tabControl_main_MouseHover"

        txtCon_help.Text = $"Each tab shows you more detail for that item; and lets you use the main functions of {uApp.App_name}."

        ' A hover only changes the help text, so the operation names are cleared and no routine is
        ' left recorded as running.
        uOp.Called_from = ""
        uOp.Subr = ""
    End Sub

    Private Sub tabControl_main_MouseLeave(sender As Object, e As System.EventArgs) Handles tabControl_main.MouseLeave
        Context_sensitive_help_set()
    End Sub
#End Region
End Class
