' Sets up the main form's Home, About, financial plan and set-aside tabs, and reloads the form's
' data on request. Form_fill sets each control's visibility, enabled state and text from the
' shared gFp, gSas, gBas and uUser state. Form_refresh saves or discards pending changes, calls
' Variable_update, and then runs the tab-change handler again. Each routine keeps its state in its
' own udtLocals record and puts its name in uOp.Subr, restoring the name after each nested call.
' It reads uOp.Success after a call and sets it back to False, then publishes its own result in
' uOp.Success when it ends. The hover handlers put text in the txtCon_help box, and
' Context_sensitive_help_set restores it when the mouse leaves.
Option Explicit On
Option Infer Off
Option Strict On

#Region "Imports"

Imports System.Diagnostics
Imports System.Math
#End Region 'Imports

Partial Public Class frmMain
    Inherits Form


#Region "Form"

    ''' <summary>
    ''' Sets the controls of whichever tab is selected; tClear blanks and disables the financial
    ''' plan fields instead of loading them. Every path reaches ExitHandler and then ErrorHandler,
    ''' so the cleanup block at the end always runs.
    ''' </summary>
    Private Sub Form_fill(tClear As Boolean) 'Main

        Dim tWeek_final As Date
        Dim mLocals As New udtLocals : With mLocals
            .Subr = "Form fill"
            uOp.Subr = .Subr
            ' Runtime errors jump to ErrorHandler. A normal exit also falls through to that label,
            ' where Err.Number is 0, so the error branch is skipped.
            On Error GoTo ErrorHandler

            ' Records this routine as the start of the call chain only if no caller has claimed it
            ' already. The end of the routine clears the claim only when it is still this
            ' routine's own.
            If uOp.Called_from = "" Then
                uOp.Called_from = .Subr
            End If

            .Step_ = "Main start"
            ' Other routines can read this flag while the controls are being set. It is reset on
            ' every path, including after a captured error.
            uOp.Form_updating = True

            ' The simpler tabs only report success here. Their controls are set up by their own
            ' preparation routines.
            Select Case tabControl_main.SelectedTab.Name
                Case tabHome.Name
                    uOp.Success = True
                Case tabAbout.Name
                    uOp.Success = True
                Case tabDiagnostic.Name
                    uOp.Success = True
                Case tabPassword.Name
                    uOp.Success = True
                Case tabSettings.Name
                    uOp.Success = True
                Case tabSystem_information.Name
                    uOp.Success = True
                Case tabFinPlan.Name
                    '-----------------------------------------------------------------------
                    .Step_ = "Set financial plan form elements"
                    '-----------------------------------------------------------------------

                    cboFp_week_ending.Visible = True

                    ' The button for a new plan is hidden both during the first-run wizard and
                    ' while a new plan is already being entered.
                    If uUser.First_run_wizard Or gFp.Fp_new_fp Then
                        btnFp_new_fp.Enabled = False
                        btnFp_new_fp.Visible = False
                    Else
                        btnFp_new_fp.Enabled = True
                        btnFp_new_fp.Visible = True
                    End If

                    lblFP_Choose_existing.Visible = True
                    ' The date picker and start button appear only while a new plan is being
                    ' entered. Otherwise the user picks an existing week from the combo box.
                    DateTimePicker_FP.Visible = False
                    If gFp.Fp_new_fp Then DateTimePicker_FP.Visible = True
                    btnFp_start.Visible = False
                    If gFp.Fp_new_fp Then btnFp_start.Visible = True

                    ' The fixed date literal and Nothing count as having no plan date, so they are
                    ' handled the same as tClear. The same three-way test gates each block below.
                    If tClear Or gFp.Fp_date = #1/1/1904# Or gFp.Fp_date = Nothing Then
                        grpFp.Text = "Financial plan, week ending"
                    Else
                        ' An empty combo text means there is no plan to show.
                        ' Variable_update(True) resets the variables, and if it fails the routine
                        ' exits.
                        If cboFp_week_ending.Text = "" Then
                            '-----------------------------------------------------------------------
                            .Step_ = "No financial plans for this bank account"
                            '-----------------------------------------------------------------------
                            Variable_update(True) 'Reset variables
                            If Not uOp.Success Then
                                Debugger.Break() : .Error_count += 1 : .Status = enumStatus.Failed : .Success = enumBoolean_extended.False_ : GoTo ExitHandler
                            End If
                        Else
                            ' The " (Activated)." suffix that marks an activated plan in the list
                            ' is removed first, so DateValue receives only the date text.
                            tWeek_final = DateValue(Replace(cboFp_week_ending.Text, " (Activated).", ""))
                            grpFp.Text = "Financial Plan, week ending " & Format(tWeek_final, "yyyy MMMM dd, dddd") & ":"
                        End If
                    End If

                    ' When the combo box's own selection handler started the call, its item list
                    ' is left alone, so the list is not cleared while a selection is being made.
                    If uOp.Called_from <> "cboFp_week_ending_SelectedIndexChanged" Then
                        If tClear Then
                            cboFp_week_ending.Items.Clear() : cboFp_week_ending.Text = "" : cboFp_week_ending.Enabled = False
                        Else
                            ' An empty list hides the combo box and its label, because there is
                            ' nothing to choose from.
                            If cboFp_week_ending.Items.Count = 0 Then
                                lblFP_Choose_existing.Visible = False
                                cboFp_week_ending.Visible = False
                            Else
                                cboFp_week_ending.Enabled = True
                            End If
                        End If
                    End If

                    ' This comes after the block above on purpose, so wizard mode and new-plan
                    ' mode always end with the combo box disabled.
                    If uUser.First_run_wizard Or gFp.Fp_new_fp Then
                        lblFP_Choose_existing.Visible = False
                        cboFp_week_ending.Enabled = False
                    End If

                    ' The four amount boxes all follow the same pattern: editable only while the
                    ' plan is not activated, then blanked and disabled for a clear or when there
                    ' is no plan date, and disabled during the wizard. Later lines override
                    ' earlier ones.
                    txtFp_bank_account_balance.BackColor = SystemColors.Window
                    txtFp_bank_account_balance.Enabled = Not gFp.Fp_activated
                    txtFp_bank_account_balance.ReadOnly = gFp.Fp_activated
                    If tClear Or gFp.Fp_date = #1/1/1904# Or gFp.Fp_date = Nothing Then
                        txtFp_bank_account_balance.Enabled = False : txtFp_bank_account_balance.Text = ""
                    Else
                        ' A stored value of -1 is skipped, so the box keeps whatever text it
                        ' already holds instead of showing -1 as currency.
                        If gFp.Fp_bank_balance <> -1 Then _
                txtFp_bank_account_balance.Text = Format(gFp.Fp_bank_balance, uActive.Currency_format)
                    End If
                    If uUser.First_run_wizard Then txtFp_bank_account_balance.Enabled = False

                    ' Income follows the same enable, blank and wizard rules as the bank balance
                    ' box above.
                    txtFp_income.BackColor = SystemColors.Window
                    txtFp_income.Enabled = Not gFp.Fp_activated
                    txtFp_income.ReadOnly = gFp.Fp_activated
                    If tClear Or gFp.Fp_date = #1/1/1904# Or gFp.Fp_date = Nothing Then
                        lblFp_income.Text = "Income, week ending"
                        txtFp_income.Enabled = False : txtFp_income.Text = ""
                    Else
                        ' The income label shows the date seven days before the plan's week
                        ' ending. For example, a plan whose week ends on a Sunday labels income
                        ' for the Sunday before it.
                        Dim tDate As Date = DateAdd(DateInterval.Day, -7, tWeek_final)
                        lblFp_income.Text = "Income, week ending " & Format(tDate, "yyyy.MM.dd, ddd") & ":"
                        If gFp.Fp_income <> -1 Then _
                txtFp_income.Text = Format(gFp.Fp_income, uActive.Currency_format)
                    End If
                    If uUser.First_run_wizard Then txtFp_income.Enabled = False

                    ' Accounts receivable uses the same enable, blank and wizard rules as the
                    ' other amount boxes.
                    txtFp_accrec.BackColor = SystemColors.Window
                    txtFp_accrec.Enabled = Not gFp.Fp_activated
                    txtFp_accrec.ReadOnly = gFp.Fp_activated
                    If tClear Or gFp.Fp_date = #1/1/1904# Or gFp.Fp_date = Nothing Then
                        txtFp_accrec.Enabled = False : txtFp_accrec.Text = ""
                    Else
                        If gFp.Fp_accrec <> -1 Then _
                txtFp_accrec.Text = Format(gFp.Fp_accrec, uActive.Currency_format)
                    End If
                    If uUser.First_run_wizard Then txtFp_accrec.Enabled = False

                    ' Accounts payable uses the same enable, blank and wizard rules as the other
                    ' amount boxes.
                    txtFp_accpay.BackColor = SystemColors.Window
                    txtFp_accpay.Enabled = Not gFp.Fp_activated
                    txtFp_accpay.ReadOnly = gFp.Fp_activated
                    If tClear Or gFp.Fp_date = #1/1/1904# Or gFp.Fp_date = Nothing Then
                        txtFp_accpay.Enabled = False : txtFp_accpay.Text = ""
                    Else
                        If gFp.Fp_accpay <> -1 Then _
                txtFp_accpay.Text = Format(gFp.Fp_accpay, uActive.Currency_format)
                    End If
                    If uUser.First_run_wizard Then txtFp_accpay.Enabled = False


                    ' The total is formatted from gFp.Fp_total. The remainder box is only blanked
                    ' in this routine.
                    If tClear Or gFp.Fp_date = #1/1/1904# Or gFp.Fp_date = Nothing Then
                        txtFp_total_value.Text = "" : txtFp_remainder_value.Text = ""
                    Else
                        txtFp_total_value.Text = Format(gFp.Fp_total, uActive.Currency_format)
                    End If

                    If tClear Or gFp.Fp_date = #1/1/1904# Or gFp.Fp_date = Nothing Then
                        ' With no plan, the grid and its navigator are disabled and the grid rows
                        ' are cleared. With a plan, the navigator is enabled, and the grid can be
                        ' edited only while the plan is not activated.
                        BindingNavigator_FP.Enabled = False
                        dgvFP.Enabled = False
                        dgvFp_clear()
                    Else
                        BindingNavigator_FP.Enabled = True
                        dgvFP.Enabled = Not gFp.Fp_activated
                    End If
                    ' The first-run wizard locks the grid and navigator whatever the plan's state.
                    If uUser.First_run_wizard Then
                        BindingNavigator_FP.Enabled = False
                        dgvFP.Enabled = False
                    End If

                    ' The save and activation labels go back to their default prompts only on an
                    ' explicit clear.
                    If tClear Then
                        lblFp_save_status.Text = "Financial plan save status."
                        lblFp_activation_status.Text = "Financial plan activation status."
                    End If

                    ' Financial_plan_wizard_set runs only when the form is not initialising, not
                    ' clearing, and the plan date is not the fixed literal. It passes along
                    ' whether a new plan is being entered.
                    If uOp.Form_initialising Or tClear Or gFp.Fp_date = #1/1/1904# Then
                    Else
                        Financial_plan_wizard_set(gFp.Fp_new_fp)
                        ' The wizard call counts as failed if there is no event name, it reports
                        ' failure, an error number is set, or the application is terminating.
                        If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 _
                    Or uApp.Terminating > 0 Then
                            Debugger.Break() : .Error_count += 1 : .Status = enumStatus.Failed : .Success = enumBoolean_extended.False_ : GoTo ExitHandler
                        Else
                            uOp.Success = False
                        End If
                    End If
                    ' Success for this tab is set again only when an event name exists and no
                    ' error or termination is pending. Otherwise uOp.Success keeps its current
                    ' value, which the check after the Select reads.
                    If uOp.Event_ <> "" And .Error_count = 0 And uError.Number = 0 And uApp.Terminating = 0 Then
                        uOp.Success = True
                    End If
                Case tabSas.Name
                    '-----------------------------------------------------------------------
                    .Step_ = "Set set-aside form elements"
                    '-----------------------------------------------------------------------
                    txtSas_bank_account_balance.Text = Format(gBas.Account_balance, uActive.Currency_format)

                    ' A Rows_affected count of 0 shows the loading placeholder and clears the
                    ' grid. Otherwise the last-updated label is set from the loaded data.
                    If gSas.Db.Rows_affected = 0 Then
                        lblSas_updated.Text = "Last updated: (loading)." : dgvSas_clear()
                    Else
                        lblSas_updated_set()
                    End If

                    ' During the first-run wizard, save and cancel are disabled. The navigator is
                    ' enabled only from wizard step 9 onward.
                    If (uUser.First_run_wizard) Then
                        If uUser.First_run_wizard_step >= 9 Then
                            BindingNavigator_Sas.Enabled = True
                        End If
                        btnSas_save.BackColor = Color.Transparent : btnSas_save.Enabled = False
                        btnSas_cancel.BackColor = Color.Transparent : btnSas_cancel.Enabled = False
                    End If

                    txtSas_bank_account_balance.Focus()
                    uOp.Success = True
                ' A tab name that no case matches is kept in .Msg and treated as a failure.
                Case Else
                    '-----------------------------------------------------------------------
                    .Msg = tabControl_main.SelectedTab.Name
                    '-----------------------------------------------------------------------
                    Debugger.Break() : .Error_count += 1 : .Status = enumStatus.Failed : .Success = enumBoolean_extended.False_ : GoTo ExitHandler
            End Select 'Current tab/form

            ' uOp.Subr is restored because nested calls overwrite it. A success result is then
            ' consumed by setting uOp.Success back to False, following the pattern used after each
            ' call.
            uOp.Subr = .Subr
            If Not uOp.Success Then
                Debugger.Break() : .Error_count += 1 : .Status = enumStatus.Failed : .Success = enumBoolean_extended.False_
            Else
                uOp.Success = False
            End If

ExitHandler:
            Error_process(mLocals)
ErrorHandler:
            If Err.Number <> 0 Then
                Error_captured(mLocals)
                If uApp.Terminating = 0 Then
                    ' Error number 5 resumes at the statement after the one that failed. Any other
                    ' captured error is recorded again and shown to the user.
                    Select Case .Error_number
                        Case 5
                            Debugger.Break()
                            Resume Next
                    End Select 'Error number
                    Error_captured(mLocals, True)
                    Error_display(mLocals)
                End If
            End If
            uOp.Form_updating = False
            Success_check(mLocals, True)
            Log_write(mLocals)
            uOp.Subr = .Subr
            ' The final check marks failure if no event name is set, a failure is pending, an
            ' error number remains, or the application is terminating.
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : .Success = enumBoolean_extended.False_
            End If
            uOp.Success = False
            Me.Refresh()
            ' Only the routine that claimed Called_from at the start releases it, so an outer
            ' caller's claim stays in place.
            If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""
            uOp.Subr = ""
            ' Publishes this routine's result to the caller through uOp.Success, since the line
            ' before cleared it.
            If .Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
        End With 'ME.Locals. .... :mLocals
    End Sub

    ''' <summary>
    ''' Reloads the form's data and redraws the current tab. When tAsk is False, pending changes are
    ''' neither saved nor asked about. Nothing runs while a dialogue is open.
    ''' </summary>
    Public Sub Form_refresh(Optional tAsk As Boolean = True)

        Dim mLocals As New udtLocals : With mLocals
            .Subr = "Form refresh"
            .Status = enumStatus.Initiation
            uOp.Subr = .Subr

            '-----------------------------------------------------------------------
            .Step_ = "Validity testing"
            '-----------------------------------------------------------------------
            If uDialogue.Active Then
                ' An open dialogue skips the whole refresh. Success_check still runs, and
                ' Form_refreshing is cleared anyway.
                Debugger.Break() : .Action = enumActions.Skip
            Else
                Statuslabel1_set("Refreshing data...")
                uOp.Called_from = .Subr
                ' This flag stays set until the end of the routine, on both the success and
                ' failure paths.
                uOp.Form_refreshing = True
                Me.Refresh()

                .Status = enumStatus.Null_

                '-----------------------------------------------------------------------
                .Step_ = "Main start"
                '-----------------------------------------------------------------------
                If tAsk And gFp.Fp_changed Then
                    '-----------------------------------------------------------------------
                    .Step_ = "Call Financial plan save"
                    '-----------------------------------------------------------------------
                    Financial_plan_save() : uOp.Subr = .Subr
                    ' If saving the financial plan fails, the routine jumps to ExitHandler. That
                    ' skips the set-aside prompt, the variable reload and the tab redraw.
                    If Not uOp.Success Then
                        Debugger.Break() : .Error_count += 1 : .Success = enumBoolean_extended.False_ : GoTo ExitHandler
                    End If
                    uOp.Success = False
                End If
                ' An unsaved row still being edited in the set-aside grid counts as a pending
                ' change, the same as the two changed flags.
                If tAsk And (gBas.Accounts_changed Or gSas.Sas_changed Or dgvSas.IsCurrentRowDirty) Then
                    .Msg = "Your bank accounts or set-asides have been changed " _
                    & "and not saved yet. Do you want to save them?"
                    uDialogue.Dialogue_result = Msgbox_OBTELIO(.Msg, enumAlert_types.Information, enumDialogue_types.Yes_no, tabSas, enumDialogue_position.Top_right)
                    ' Yes or OK saves the changes. No drops the changed flags so the prompt will
                    ' not come back. Any other result leaves the flags set without saving.
                    If uDialogue.Dialogue_result = DialogResult.OK Or uDialogue.Dialogue_result = DialogResult.Yes Then
                        '-----------------------------------------------------------------------
                        .Step_ = "Call Set asides save"
                        '-----------------------------------------------------------------------
                        Set_asides_save() : uOp.Subr = .Subr
                    ElseIf uDialogue.Dialogue_result = DialogResult.No Then
                        gBas.Accounts_changed = False : gSas.Sas_changed = False
                    End If
                End If
                '-----------------------------------------------------------------------
                .Step_ = "Call Variable update"
                '-----------------------------------------------------------------------
                Variable_update() : uOp.Subr = .Subr
                If Not uOp.Success Then
                    Debugger.Break() : .Error_count += 1 : .Success = enumBoolean_extended.False_
                Else
                    ' Called_from is cleared before the tab handler runs, so the routines it
                    ' calls, such as Form_fill, can claim the chain themselves.
                    uOp.Success = False

                    uOp.Called_from = ""
                    '-----------------------------------------------------------------------
                    .Step_ = "Call tabControl_main_SelectedIndexChanged"
                    '-----------------------------------------------------------------------
                    tabControl_main_SelectedIndexChanged(Nothing, Nothing) : uOp.Subr = .Subr
                    If Not uOp.Success Then
                        Debugger.Break() : .Error_count += 1 : .Success = enumBoolean_extended.False_
                    Else
                        uOp.Success = False
                        ' Either way, the status label text is cleared and the routine name is
                        ' dropped once the redraw succeeds.
                        If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""
                        If uOp.Called_from = "" Then
                            uOp.Subr = ""
                            Statuslabel1_set("")
                        Else
                            Statuslabel1_set("") : uOp.Subr = ""
                        End If
                    End If
                End If
' This label sits inside the Else block and is reached only from the failed plan save or by
' falling through.
ExitHandler:
                Error_process(mLocals)
            End If 'No dialogue active
            uOp.Form_refreshing = False
            Success_check(mLocals, True)
            uOp.Subr = ""
            If .Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
        End With 'ME.Locals. .... :mLocals
    End Sub

    ''' <summary>
    ''' Prepares the Home tab each time it is shown. Only the first call sets the initialised flag.
    ''' </summary>
    Private Sub tabHome_preparation() 'Form
        '-----------------------------------------------------------------------
        Dim mLocals As New udtLocals : With mLocals
            .Subr = "tabHome preparation"
            .Status = enumStatus.Initiation
            uOp.Subr = .Subr

            uApp.Progressbar_show = True
            ' Adds four steps to the progress bar total, which other code shares.
            uApp.Progressbar_steps_total += 4
            Statuslabel1_set("Loading...")

            Form_minimum_size()
            uOp.Subr = .Subr

            '-----------------------------------------------------------------------
            .Status = enumStatus.Null_
            '-----------------------------------------------------------------------

            '-----------------------------------------------------------------------
            .Step_ = "Main start"
            '-----------------------------------------------------------------------

            If Not uApp.tabHome_initialised Then
                .Step_ = "None needed for Template"
                uApp.tabHome_initialised = True
            End If

            '-----------------------------------------------------------------------
            .Step_ = "Set form elements"
            '-----------------------------------------------------------------------
            Me.AcceptButton = Nothing
            ' Clears the form's default buttons, so Enter and Escape do nothing on this tab. The
            ' About tab sets its own AcceptButton when prepared.
            Me.CancelButton = Nothing

            If Not IsNothing(Me.ActiveControl) Then
                ' The name of the control that had focus is kept in .Msg before the focus moves.
                .Msg = Me.ActiveControl.ToString
            End If

            tabHome.Focus()
            ' Starts the selection at the end of the description text, so none of it shows as
            ' highlighted when the tab opens.
            txtHome_description.Select(txtHome_description.Text.Length, _
        txtHome_description.Text.Length)


            Success_check(mLocals, True)
            uOp.Subr = ""
            If .Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
        End With 'ME.Locals. .... :mLocals
    End Sub

    ''' <summary>
    ''' Hovering over the Home tab or its controls shows a fixed help text. Leaving them lets
    ''' Context_sensitive_help_set restore the help box.
    ''' </summary>
    Private Sub tabHome_MouseHover(sender As Object, e As EventArgs) Handles tabHome.MouseHover
        txtCon_help.Text = uCon_help.Home_default
    End Sub

    Private Sub tabHome_MouseLeave(sender As Object, e As EventArgs) Handles tabHome.MouseLeave
        Context_sensitive_help_set()
    End Sub

#End Region 'Form


#Region "Controls"

    Private Sub txtHome_description_MouseHover(sender As Object, e As EventArgs) _
       Handles txtHome_description.MouseHover
        txtCon_help.Text = uCon_help.Home_default
    End Sub

    Private Sub txtHome_description_MouseLeave(sender As Object, e As EventArgs) _
        Handles txtHome_description.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub txtHome_description_MouseWheel(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles txtHome_description.MouseWheel
        ' Ctrl plus the mouse wheel changes the description font by one point per wheel event. Int
        ' truncates the result: a size of 9.75 goes up to 10, or down to 8.
        If Control.ModifierKeys = Keys.Control Then
            ' The Font constructor throws when the size would reach zero or below. The exception
            ' is swallowed, so the font simply stays as it was.
            Try
                txtHome_description.Font = New Font(txtHome_description.Font.Name, _
            Int(txtHome_description.Font.Size + Sign(e.Delta)))
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' The credit label, logo and name label all show the same help text on hover.
    ''' </summary>
    Private Sub lblHome_Brought_MouseHover(sender As Object, e As EventArgs) _
       Handles lblHome_Brought.MouseHover
        txtCon_help.Text = uCon_help.Brought
    End Sub

    Private Sub lblHome_Brought_MouseLeave(sender As Object, e As EventArgs) _
        Handles lblHome_Brought.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub picHome_OBTELIO_MouseHover(sender As Object, e As EventArgs) _
       Handles picHome_OBTELIO.MouseHover
        txtCon_help.Text = uCon_help.Brought
    End Sub

    Private Sub picHome_OBTELIO_MouseLeave(sender As Object, e As EventArgs) _
        Handles picHome_OBTELIO.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub lblHome_OBTELIO_MouseHover(sender As Object, e As EventArgs) _
       Handles lblHome_OBTELIO.MouseHover
        txtCon_help.Text = uCon_help.Brought
    End Sub

    Private Sub lblHome_OBTELIO_MouseLeave(sender As Object, e As EventArgs) _
        Handles lblHome_OBTELIO.MouseLeave
        Context_sensitive_help_set()
    End Sub

#End Region 'Controls


#Region "About"

    ''' <summary>
    ''' Builds the About tab's text and links only on its first preparation. Repeating it would
    ''' append the short name to the tab title again and add duplicate links.
    ''' </summary>
    Private Sub tabAbout_preparation() 'Form
        '-----------------------------------------------------------------------
        Dim upstring As String = ""
        Dim version_str As String = "" 'Temporary "String" variable.
        Dim mLocals As New udtLocals : With mLocals
            .Subr = "tabAbout preparation"
            .Status = enumStatus.Initiation
            uOp.Subr = .Subr

            Statuslabel1_set("Loading...")

            uOp.Subr = .Subr
            uUser.Cancel = False

            '-----------------------------------------------------------------------
            .Status = enumStatus.Null_
            '-----------------------------------------------------------------------

            '-----------------------------------------------------------------------
            .Step_ = "Main start"
            '-----------------------------------------------------------------------

            '-----------------------------------------------------------------------
            .Step_ = "Set form elements"
            '-----------------------------------------------------------------------
            If Not uApp.tabAbout_initialised Then
                tabAbout.Text = tabAbout.Text & " " & uApp.Name_short
                upstring = uApp.App_name
                ' A period is added only when the name does not already end with one.
                If Strings.Right(upstring, 1) <> "." Then upstring &= "."
                ToolStripStatusLabel1.Text = String.Format("About {0}", upstring)
                lblAbout_product_name.Text = "Application: " & uApp.App_name
                If Strings.Right(lblAbout_product_name.Text, 1) <> "." Then lblAbout_product_name.Text &= "."

                ' The version text is Major, then MajorRevision if nonzero, then Minor, then
                ' MinorRevision if nonzero. Version 2.3 with revision 5 gives "2.3.5", since
                ' MinorRevision holds the low 16 bits of Revision.
                version_str = CStr(My.Application.Info.Version.Major)

                If My.Application.Info.Version.MajorRevision <> 0 Then
                    version_str &= "." & CStr(My.Application.Info.Version.MajorRevision)
                End If

                version_str &= "." & CStr(My.Application.Info.Version.Minor)

                If My.Application.Info.Version.MinorRevision <> 0 Then
                    version_str &= "." & CStr(My.Application.Info.Version.MinorRevision)
                End If

                ' The build number comes from uApp.App_build_number, not from the assembly
                ' version's Build part.
                lblAbout_version.Text = "Application version: " & version_str _
            & ", build number " & CStr(uApp.App_build_number) & ", build date " _
            & Format(uApp.App_revision_date, "yyyy MMMM dd, dddd") & "."
                txtAbout_description.Text = "Description: " _
              & My.Application.Info.Description & vbCrLf
                txtAbout_description.Text &= uApp.App_name _
            & " is made in New Zealand by Brightfield Software Co." & vbCrLf
                ' When the program file path equals the profile path, the description adds a
                ' notice about installation and write access to Program Files.
                If uOBTELIO.Prog_file_path = uOBTELIO.Profile_path Then

                    txtAbout_description.Text &= vbCrLf
                    txtAbout_description.Text &= uApp.Name_short _
                & " is not properly installed, and does not have read-write access to " _
                & Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                    txtAbout_description.Text &= " to be able to fix it."
                End If
                txtAbout_copyright.Text = My.Application.Info.Copyright
                txtAbout_copyright.Text = uApp.Name_short & " is copyright © 2009 to " _
            & CStr(Year(Now)) & ", Brightfield Software Co. All rights reserved." & vbCrLf

                lblAbout_web_link.Text = "Web: " & uOBTELIO.LLC & "."
                ' The link starts at character 5, which skips the five characters of "Web: ".
                lblAbout_web_link.Links.Add(5, 100, "www.brightfield.example")

                lblAbout_email_support_link.Text = "Email support: " & uOBTELIO.Support_email & "."
                ' The link starts at character 15, which skips the fifteen characters of "Email
                ' support: ". The link data is a mailto address with a subject line.
                lblAbout_email_support_link.Links.Add(15, 100, "Mailto:" & uOBTELIO.Support_email _
            & "?subject=Support request.")

                lblAbout_support_web_page_link.Text = "Web-mail support."
                ' The link covers the label from its first character.
                lblAbout_support_web_page_link.Links.Add(0, 200, _
                                                 "https://forms.office.com/Pages/ResponsePage.aspx?id=FORM_ID_PLACEHOLDER")


                txtAbout_OBTELIO_description.Text = "Brightfield Software Co.:"
                txtAbout_OBTELIO_description.Text &= vbCrLf
                txtAbout_OBTELIO_description.Text &= "Software Development. Information Technology Solutions." & vbCrLf
                txtAbout_OBTELIO_description.Text &= "Because we understand that your information is growing with you." & vbCrLf
                txtAbout_OBTELIO_description.Text &= "Brightfield Software Co. is proudly 100% New Zealand owned and operated." & vbCrLf
                txtAbout_OBTELIO_description.Text &= "Brightfield Software is a registered trade mark ®, and copyright © owned by " _
            & "Jane Example."
                uApp.tabAbout_initialised = True
            End If 'tabAbout not yet initialised
            ' These two settings sit outside the one-time block because Home preparation clears
            ' AcceptButton each time. Enter on this tab presses the okay button.
            btnAbout_okay.BackColor = uApp.Colours.Okay
            AcceptButton = btnAbout_okay

            Success_check(mLocals, True)
            uOp.Subr = ""
            If .Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
        End With 'ME.Locals. .... :mLocals
    End Sub

    ''' <summary>
    ''' One handler serves all three About links. Each click passes the clicked link's LinkData to
    ''' Link_clicked and then marks that label as visited.
    ''' </summary>
    Private Sub lblAbout_link_LinkClicked(sender As Object, _
    e As LinkLabelLinkClickedEventArgs) _
    Handles lblAbout_support_web_page_link.LinkClicked, _
            lblAbout_email_support_link.LinkClicked, _
            lblAbout_web_link.LinkClicked


        Dim tLink As String = CStr(e.Link.LinkData)

        Link_clicked(tLink)

        DirectCast(sender, LinkLabel).LinkVisited = True

    End Sub

    Private Sub lblAbout_link_MouseHover(sender As Object, e As EventArgs) _
    Handles lblAbout_support_web_page_link.MouseHover, _
            lblAbout_email_support_link.MouseHover, _
            lblAbout_web_link.MouseHover

        ' The help text is built from the first link of the web link label, whichever of the three
        ' labels is hovered.
        Dim tLink As String = CStr(lblAbout_web_link.Links(0).LinkData)
        txtCon_help.Text = "Jump to the Brightfield Software Co. web site, " _
    & tLink & "."
    End Sub

    ''' <summary>
    ''' Leaving any of the three links restores the help box through Context_sensitive_help_set.
    ''' </summary>
    Private Sub lblAbout_link_MouseLeave(sender As Object, e As EventArgs) _
    Handles lblAbout_support_web_page_link.MouseLeave, _
            lblAbout_email_support_link.MouseLeave, _
            lblAbout_web_link.MouseLeave
        Context_sensitive_help_set()
    End Sub

#End Region 'About

End Class 'Main Form
