' Handles keyboard shortcuts for the main tab control, and builds the dialogue panel in the top
' tab control. Key_handle looks at the modifier keys and then the key code, and acts according to
' which main tab is selected. Top_dialogue_preparation reads the settings a caller left in
' uDialogue, disables the main tabs and sizes the splitters. It then calls
' tabControl_top_tabs_show, which selects a page and so triggers
' tabControl_top_SelectedIndexChanged. These routines pass status through the shared uOp fields. A
' callee sets uOp.Success from its own result on the way out, and the caller checks it and then
' puts it back to False for the next call. The hover handlers write help text, and the leave
' handlers restore context help.
Imports System.Math

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the key arguments ByRef and marks them handled. A key that was already handled skips
    ''' straight to Exit_sub. Any other key ends marked handled, even when no branch matched it.
    ''' </summary>
    Private Sub Key_handle(ByRef k As KeyEventArgs)                        ' MODULE_NAME: frmMain                              ' Date written: 30 Aug 2011

        Dim Al As udtLocals

        Dim i As Integer = 0
        Dim j As Integer
        Dim s As String

        Al = New udtLocals
        ' Claims the event name only when no event is in progress. The matching test at Exit_sub
        ' clears it only if this routine set it, so a caller's event name survives.
        If uOp.Event_ = "" Then uOp.Event_ = "Key handle"
        Al.Subr = uOp.Event_
        If uApp.Debug Then
            Al.Msg = k.ToString
            Al.Msg = Chr(k.KeyCode)
            Al.Msg = (k.KeyCode)
            Al.Msg = (k.KeyData)
            Al.Msg = (k.KeyValue)
            Al.Msg = (k.Modifiers)
            Al.Msg = (k.Shift)
            Al.Msg = (k.Control)
            Al.Msg = (k.Alt)
        End If
        If k.Handled Then GoTo Exit_sub
        ' The Ctrl branch needs Control alone, with neither Shift nor Alt held.
        If k.Control And Not k.Shift And Not k.Alt Then                     ' CTRL-xyz
            Select Case k.KeyCode
                ' Keys.D1 to Keys.D9 are 49 to 57. For example, Ctrl+3 gives i = 3 and selects
                ' index 2 when there are at least three tabs. Ctrl+9, or any digit above TabCount,
                ' selects the last tab.
                Case 49 To 57                                               ' CTRL-[1-9]: 49=1: 57=9
                    i = k.KeyCode - 48                                      ' Calculate number pressed
                    If i <= 0 Then
                        tabControl_main.SelectTab(0)                        ' Select first tab
                    ElseIf i = 9 Then
                        tabControl_main.SelectTab(tabControl_main.TabCount - 1)  ' Select last tab
                    ElseIf i <= tabControl_main.TabCount Then
                        tabControl_main.SelectTab(i - 1)                    ' Select specific tab
                    Else
                        tabControl_main.SelectTab(tabControl_main.TabCount - 1) ' Select final tab
                    End If
                    k.Handled = True
                ' Keys.NumPad1 to Keys.NumPad9 are 97 to 105, and they map to tabs exactly as the
                ' top-row digits do.
                Case 97 To 105                                              ' CTRL-number pad [1-9]: 97=1: 105=9
                    i = k.KeyCode - 96                                      ' Calculate number pressed
                    If i <= 0 Then
                        tabControl_main.SelectTab(0)                        ' Select first tab
                    ElseIf i = 9 Then
                        tabControl_main.SelectTab(tabControl_main.TabCount - 1) ' Select last tab
                    ElseIf i <= tabControl_main.TabCount Then
                        tabControl_main.SelectTab(i - 1)                    ' Select specific tab
                    Else
                        tabControl_main.SelectTab(tabControl_main.TabCount - 1) ' Select final tab
                    End If
                    k.Handled = True
                ' Keys.Delete is 46 and Keys.D is 68. The current grid row is removed first and
                ' then the matching navigator delete handler runs. On other tabs the key is only
                ' marked handled.
                Case 46, 68                                                 ' CTRL-Delete, CTRL-D
                    s = tabControl_main.SelectedTab.Name
                    If s = tabFinPlan.Name Then
                        Al.Step_ = "Delete a data grid view row"
                        dgvFP.Rows.Remove(dgvFP.CurrentRow)
                        BindingNavigator_FP_DeleteItem_Click()
                    ElseIf s = tabSas.Name Then
                        Al.Step_ = "Delete a data grid view row"
                        dgvSas.Rows.Remove(dgvSas.CurrentRow)
                        BindingNavigator_Sas_DeleteItem_Click(Nothing, Nothing)
                    End If
                    k.Handled = True
                ' Keys.PageUp is 33. This moves one tab forward and wraps from the last tab to
                ' index 1, not 0, so the first tab is left out of the cycle. With 5 tabs, index 4
                ' goes to 1.
                Case 33                                                     ' CTRL-PAGE UP
                    If tabControl_main.SelectedIndex = tabControl_main.TabCount - 1 Then
                        tabControl_main.SelectedIndex = 1                   ' Incusion of 1 is deliberate
                    Else
                        tabControl_main.SelectedIndex += 1
                    End If
                    k.Handled = True
                ' Keys.PageDown is 34. From index 0 or 1 it wraps to the last tab. With 5 tabs,
                ' index 1 goes to 4, and index 3 goes to 2.
                Case 34                                                     ' CTRL-PAGE DOWN
                    If tabControl_main.SelectedIndex <= 1 Then              ' Incusion of 1 is deliberate
                        tabControl_main.SelectedIndex = tabControl_main.TabCount - 1
                    Else
                        tabControl_main.SelectedIndex -= 1
                    End If
                    k.Handled = True
            End Select
        ElseIf k.Alt And Not k.Shift And Not k.Control Then                 ' ALT-xyz
            ' Do nothing
        Else
            ' This branch gets every combination except Ctrl alone and Alt alone, so Shift and
            ' Ctrl+Shift keys are matched here by KeyValue too.
            Select Case k.KeyValue                                          ' Unmodified keyboard value
                ' Down arrow moves focus to the input for the current wizard step. Steps 0 and 1
                ' do nothing. A step outside 0 to 7 breaks into the debugger and records a failure
                ' in Al.
                Case 40      'DOWN
                    s = tabControl_main.SelectedTab.Name
                    If s = tabFinPlan.Name Then
                        Al.Msg = ActiveControl.Name
                        Select Case gFp.Wizard_step
                            Case 0
                            Case 1
                            Case 2
                                txtFp_bank_account_balance.Focus()
                            Case 3
                                txtFp_income.Focus()
                            Case 4
                                txtFp_accrec.Focus()
                            Case 5
                                txtFp_accpay.Focus()
                            Case 6
                                dgvFP.Focus()
                            Case 7
                                dgvFP.Focus()
                            Case Else
                                Stop
                                Al.Error_count += 1
                                Al.Status = enumStatus.Failed
                                Al.Success = enumBoolean_extended.False_
                        End Select
                    ElseIf s = tabSas.Name Then
                        dgvSas.Focus()
                    End If
                    k.Handled = True
                ' On the financial plan tab, Esc saves set-asides when accounts changed, adding
                ' one progress step for that save first. It cancels the plan when the plan is new
                ' or changed. On the set-asides tab it asks first, and reloads the form only if
                ' the result is DialogResult.OK.
                Case 27      'ESC
                    s = tabControl_main.SelectedTab.Name
                    If s = tabFinPlan.Name Then
                        If gBas.Accounts_changed Or gFp.Fp_new_fp Or gFp.Fp_changed Then
                            If gBas.Accounts_changed Then
                                uApp.Progressbar_steps_total += 1
                                Set_asides_save(True)
                            End If
                            If gFp.Fp_new_fp Or gFp.Fp_changed Then btnFp_cancel_handler()
                        End If
                    ElseIf s = tabSas.Name Then
                        If gSas.Sas_changed Then
                            Al.Msg = "You pressed ESCape. Did you want to cancel the changes to these set-asides?"
                            uDialogue.Dialogue_result = Msgbox_OBTELIO(Al.Msg, _
                                enumAlert_types.Information, _
                                enumDialogue_types.Yes_no, _
                                tabSas, _
                                enumDialogue_position.Top_right)
                            ' Reset set-asides if desired
                            If uDialogue.Dialogue_result = DialogResult.OK Then
                                Form_refresh()
                            End If
                        End If
                    End If
                    k.Handled = True
                Case 112     'F1
                    txtCon_help.Text = uCon_help.F1_default             ' Display the default help text
                    k.Handled = True
                ' After the refresh, uOp.Subr is set back to this routine's name so it still names
                ' Key_handle until Exit_sub clears it.
                Case 116     'F5
                    Call Form_refresh(True)
                    uOp.Subr = Al.Subr
                    k.Handled = True
                ' Up arrow moves focus back a step only while the plan is not activated. Steps 2
                ' and 3 both go to the bank balance box. On the set-asides tab, focus leaves the
                ' grid only from its first row.
                Case 38      'UP
                    s = tabControl_main.SelectedTab.Name
                    If s = tabFinPlan.Name Then
                        Al.Msg = ActiveControl.Name
                        If gFp.Fp_activated = False Then
                            Select Case gFp.Wizard_step
                                Case 0
                                Case 1
                                Case 2
                                    txtFp_bank_account_balance.Focus()
                                Case 3
                                    txtFp_bank_account_balance.Focus()
                                Case 4
                                    txtFp_income.Focus()
                                Case 5
                                    txtFp_accrec.Focus()
                                Case 6
                                    dgvFP.Focus()
                                Case 7
                                    dgvFP.Focus()
                                Case Else
                                    Stop
                                    Al.Error_count += 1
                                    Al.Status = enumStatus.Failed
                                    Al.Success = enumBoolean_extended.False_
                            End Select
                        End If
                    ElseIf s = tabSas.Name Then
                        If dgvSas.CurrentRow IsNot Nothing AndAlso dgvSas.CurrentRow.Index = 0 Then
                            txtSas_bank_account_balance.Focus()
                        End If
                    End If
                    k.Handled = True
            End Select
        End If
        k.Handled = True

' The early exit for already handled keys also lands here, so uOp.Subr is cleared on both paths.
Exit_sub:
        uOp.Subr = ""
        If uOp.Event_ = Al.Subr Then uOp.Event_ = ""
    End Sub

    ''' <summary>
    ''' Removes the wizard page from the top tab control. It reports success unconditionally so that
    ''' a caller's uOp.Success check passes.
    ''' </summary>
    Private Sub tabControl_top_tabs_hide()                                  ' MODULE_NAME: frmMain                              ' Date written: 07 Mar 2010

        Dim Al As udtLocals

        Al = New udtLocals
        Al.Subr = "TabControl_top tabs hide"


        tabControl_top.TabPages.Remove(tabFirst_run_wizard)                ' Hide wizard

        ' Exit
        uOp.Success = True
        uOp.Subr = ""
    End Sub

    ''' <summary>
    ''' Shows the wizard page when the wizard is flagged or not yet completed, unless
    ''' Top_dialogue_preparation started the chain. In that case the dialogue page is always shown.
    ''' The chosen page is appended if it is missing and then selected.
    ''' </summary>
    Private Sub tabControl_top_tabs_show()                                  ' MODULE_NAME: frmMain                              ' Date written: 07 Mar 2010

        Dim Al As udtLocals

        Al = New udtLocals
        Al.Subr = "TabControl_top tabs show"

        On Error GoTo Error_handler

        uOp.Subr = Al.Subr
        ' Records the originator only when none is set. tabControl_top_SelectedIndexChanged reads
        ' uOp.Called_from to decide whether to run wizard preparation.
        If uOp.Called_from = "" Then uOp.Called_from = Al.Subr

        Al.Step_ = "Main start"
        If (uUser.First_run_wizard Or Not uUser.First_run_wizard_completed) And
            Not uOp.Called_from = "Top dialogue preparation" Then
            Al.Step_ = "Show " & tabFirst_run_wizard.Name
            ' Widens the first panel to two thirds of the container, for example 600 for a width
            ' of 900.
            top_split_container.SplitterDistance = CInt(top_split_container.Width * 2 / 3)
            If Not tabControl_top.TabPages.Contains(tabFirst_run_wizard) Then
                Al.Step_ = "Insert " & tabFirst_run_wizard.Name
                tabControl_top.TabPages.Insert(tabControl_top.TabCount, tabFirst_run_wizard)
            End If
            Al.Step_ = "Select " & tabFirst_run_wizard.Name
            tabControl_top.SelectTab(tabFirst_run_wizard.Name)
            ' SelectTab raises SelectedIndexChanged, whose handler leaves its result in
            ' uOp.Success. That result is checked here and then reset.
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop : Al.Error_count += 1 : Al.Status = enumStatus.Failed : Al.Success = enumBoolean_extended.False_
                GoTo Exit_sub
            Else
                uOp.Success = False
            End If
        Else
            Al.Step_ = "Show " & tabDialogue.Name
            If Not tabControl_top.TabPages.Contains(tabDialogue) Then
                Al.Step_ = "Insert " & tabDialogue.Name
                tabControl_top.TabPages.Insert(tabControl_top.TabCount, tabDialogue)
            End If
            Al.Step_ = "Select " & tabDialogue.Name
            tabControl_top.SelectTab(tabDialogue.Name)
            ' uOp.Subr differs from this routine's name only if the selection handler actually ran
            ' and cleared it. When the dialogue page was already selected no event fires, and the
            ' check is skipped.
            If uOp.Subr <> Al.Subr Then
                If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop : Al.Error_count += 1 : Al.Status = enumStatus.Failed : Al.Success = enumBoolean_extended.False_
                    GoTo Exit_sub
                End If
            End If
        End If

        uOp.Subr = Al.Subr
        ' With a dialogue already active, the routine jumps to Exit_sub and skips logging.
        ' Otherwise it falls into Error_handler, which also serves the normal path.
        If uDialogue.Active Then
            Success_check(Al)
            GoTo Exit_sub
        End If

' Reached by normal fall-through as well. Error capture runs only when Err.Number is non-zero, but
' the success check and the log write always run.
Error_handler:
        If Err.Number <> 0 Then
            Error_captured(Al)
            If uApp.Terminating = 0 Then
                Error_captured(Al, True)
                Error_display(Al)
            End If
        End If
        Success_check(Al, True)
        Log_write(Al)

' Copies the local result into uOp.Success so the caller's check sees it.
Exit_sub:
        uOp.Subr = ""
        If Al.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Reacts to page changes in the top tab control. It runs wizard preparation when the wizard
    ''' page becomes selected, unless that preparation or the wizard set routine caused the change.
    ''' </summary>
    Private Sub tabControl_top_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabControl_top.SelectedIndexChanged

        Const ksubr = "TabControl_top_SelectedIndexChanged"

        Dim Al As udtLocals
        Dim called_from As String

        ' Captured before any nested call, because the nested routines can overwrite
        ' uOp.Called_from.
        called_from = uOp.Called_from
        Al = New udtLocals
        Al.Subr = ksubr

        If uOp.Event_ = "" Then uOp.Event_ = Al.Subr
        uOp.Subr = Al.Subr

        Al.Step_ = "Main start"
        ' If every page has been removed, the dialogue page is put back so that SelectedTab has a
        ' page to name below.
        If IsNothing(tabControl_top.SelectedTab) Then tabControl_top.TabPages.Insert(tabControl_top.TabCount, tabDialogue)

        Al.Step_ = "Activate " & tabControl_top.SelectedTab.Name
        Al.Success = enumBoolean_extended.True_
        Log_write(Al)

        uOp.Subr = Al.Subr
        ' Checks the shared flags left after Log_write before continuing, then resets uOp.Success
        ' for the next callee.
        If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
            Stop : Al.Error_count += 1 : Al.Status = enumStatus.Failed : Al.Success = enumBoolean_extended.False_
            GoTo Exit_sub
        Else
            uOp.Success = False
        End If

        ' Resets the result so that the True logged above does not become this routine's outcome.
        Al.Success = enumBoolean_extended.Null_
        Al.Msg = frmMain_splitcontainer.SplitterDistance

        Select Case tabControl_top.SelectedTab.Name
            Case tabDialogue.Name

            ' The dialogue page is removed while the wizard shows. The called_from test stops
            ' wizard preparation from running again when it, or the wizard set routine, caused
            ' this change.
            Case tabFirst_run_wizard.Name
                tabControl_top.TabPages.Remove(tabDialogue)
                If called_from <> "tabFirst_run_wizard preparation" _
                    And called_from <> "First run wizard set" Then
                    Al.Subr = "Call tabFirst_run_wizard preparation"
                    tabFirst_run_wizard_preparation()     ' Don't call tabFirst_run_wizard_set from here
                    uOp.Subr = Al.Subr
                    If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                        Stop : Al.Error_count += 1 : Al.Status = enumStatus.Failed : Al.Success = enumBoolean_extended.False_
                        GoTo Exit_sub
                    Else
                        uOp.Success = False
                    End If
                End If

            ' Only the dialogue and wizard pages are expected, so any other page breaks into the
            ' debugger and counts as a failure.
            Case Else
                Stop : Al.Error_count += 1 : Al.Status = enumStatus.Failed : Al.Success = enumBoolean_extended.False_

        End Select

Exit_sub:
        Error_process(Al)
        Success_check(Al, True)        ' Bejaysus this stuffs tricky. Note that as the uOp.Event_ is already set, it won't understand that its the same as the Al.Subr
        uOp.Subr = ""
        If Al.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
        If uOp.Event_ = Al.Subr Then uOp.Event_ = ""                        ' Note that without Call Success_check, the sub that called it wouldn't be reset to an null string, ready for subsequent use
        Exit Sub
    End Sub

    ''' <summary>
    ''' Callers must first set uDialogue.Prompt, Alert, Called_from and Dialogue_type, and
    ''' Response_str for type 5. It shows the dialogue page, lays out the controls for that type,
    ''' and sets uDialogue.Active.
    ''' </summary>
    Public Sub Top_dialogue_preparation()                                   ' MODULE_NAME: frmMain                              ' Date written: 07 Mar 2010

        Dim Al As udtLocals
        Dim i As Short

        Al = New udtLocals
        Al.Subr = "Top dialogue preparation"
        Al.Status = enumStatus.Initiation

        ' Exit if already called
        If uDialogue.Active Then
            Stop
            GoTo Exit_reset
        End If
        ' A re-entrant call made while this routine is still running goes only to refresh and the
        ' success check.
        If uOp.Called_from = Al.Subr Then GoTo Exit_refresh

        Al.Status = enumStatus.Null_
        i = 0
        uOp.Subr = Al.Subr
        ' Setting uOp.Called_from to this name makes tabControl_top_tabs_show pick the dialogue
        ' page rather than the wizard.
        uOp.Called_from = Al.Subr

        uApp.Progressbar_steps_total += 2

        Al.Step_ = "Check, set basics"
        Al.Response = Nothing
        ' Each missing setting replaces the prompt with an instruction and forces a critical,
        ' okay-only dialogue, so a misconfigured call still shows something. When several are
        ' missing, only the last message remains.
        If uDialogue.Alert = enumAlert_types.Null Then
            Stop
            uDialogue.Prompt = "Please ensure that uDialogue.Alert is set."
            uDialogue.Alert = enumAlert_types.Critical
            uDialogue.Dialogue_type = enumDialogue_types.Okay_only
        End If
        If uDialogue.Called_from = "" Then
            Stop
            uDialogue.Prompt = "Please ensure that uDialogue.Called_from is set."
            uDialogue.Alert = enumAlert_types.Critical
            uDialogue.Dialogue_type = enumDialogue_types.Okay_only
        End If
        If uDialogue.Dialogue_type = enumDialogue_types.Null Then
            Stop
            uDialogue.Prompt = "Please ensure that uDialogue.Dialogue_type is set."
            uDialogue.Alert = enumAlert_types.Critical
            uDialogue.Dialogue_type = enumDialogue_types.Okay_only
        End If
        ' Clears any earlier answer so callers read only the result of this dialogue.
        uDialogue.Dialogue_result = DialogResult.None

        Al.Step_ = "Set form items"
        tabControl_main.Enabled = False

        top_split_container.Panel1Collapsed = False
        ' The half width only selects the branch, so the result is always 160, 180 or 190. For
        ' example, a width of 300 gives 150, and a 100 character prompt then gets 160. A width of
        ' 1000 gives 500 and falls to 190.
        i = CInt(top_split_container.Width / 2)
        If Len(uDialogue.Prompt) <= 170 And i < 160 Then
            i = 160
        ElseIf Len(uDialogue.Prompt) <= 265 And i < 180 Then
            i = 180
        Else
            i = 190
        End If
        frmMain_splitcontainer.SplitterDistance = i

        ' Keeps the top panel at least 600 wide.
        If top_split_container.SplitterDistance < 600 Then top_split_container.SplitterDistance = 600

        Al.Step_ = "Call TabControl_top tabs show"
        tabControl_top_tabs_show()
        uOp.Subr = Al.Subr
        ' Same convention as elsewhere: check the callee's reported result, then reset uOp.Success
        ' to False.
        If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
            Stop : Al.Error_count += 1 : Al.Status = enumStatus.Failed : Al.Success = enumBoolean_extended.False_
            GoTo Exit_sub
        Else
            uOp.Success = False
        End If

        Top_dialogue_groupbox.Text = uApp.App_name & ": Dialogue:"

        Top_dialogue_txtPrompt.Text = uDialogue.Prompt
        Top_dialogue_txtResponse.Visible = False

        Top_dialogue_cboResponse.Visible = False
        Top_dialogue_cboResponse.SelectedIndex = -1
        Top_dialogue_cboResponse.Text = ""

        Top_dialogue_okay_button.Enabled = True
        Top_dialogue_cancel_button.Visible = True

        Al.Step_ = "Apply dialogue type logo"
        ' Alert 1 shows the critical image and sounds an alert, except when Error display raised
        ' the dialogue. Alert 2 shows the exclamation image. Any other value shows information.
        Select Case uDialogue.Alert
            Case 1
                Top_dialogue_PictureBox1.Image = My.Resources.Critical
                If Not uDialogue.Called_from = "Error display" Then Sound_alert(True)
            Case 2
                Top_dialogue_PictureBox1.Image = My.Resources.Exclamation
            Case Else
                Top_dialogue_PictureBox1.Image = My.Resources.Information
        End Select
        Top_dialogue_PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

        Top_dialogue_okay_button.Text = "&Okay"
        Top_dialogue_cancel_button.Text = "&Cancel"

        ' Type 1 shows the combo and keeps Okay disabled. Type 2 hides Cancel. Type 4 relabels the
        ' buttons Yes and No. Type 5 shows the text box, prefilled with Response_str. Any unknown
        ' type breaks into the debugger.
        Select Case uDialogue.Dialogue_type
            Case 1
                Top_dialogue_cboResponse.Left = 21
                Top_dialogue_cboResponse.Enabled = True
                Top_dialogue_cboResponse.Visible = True
                Top_dialogue_okay_button.Enabled = False
                Top_dialogue_cboResponse.Focus()
            Case 2
                Top_dialogue_txtResponse.Width = Top_dialogue_txtPrompt.Width
                Top_dialogue_cancel_button.Visible = False
                Top_dialogue_okay_button.Focus()
            Case 3
                Top_dialogue_txtResponse.Width = Top_dialogue_txtPrompt.Width
                Top_dialogue_okay_button.Focus()
            Case 4
                Top_dialogue_txtResponse.Visible = False
                Top_dialogue_okay_button.Text = "&Yes"
                Top_dialogue_cancel_button.Text = "&No"
            Case 5
                Top_dialogue_txtResponse.Width = Top_dialogue_txtPrompt.Width
                Top_dialogue_txtResponse.Enabled = True
                Top_dialogue_txtResponse.Visible = True
                Top_dialogue_txtResponse.Text = uDialogue.Response_str
                Top_dialogue_txtResponse.Focus()
            Case Else
                Al.Msg = uDialogue.Dialogue_type
                Stop
        End Select

        Top_dialogue_okay_button.BackColor = uApp.Colours.Okay
        Top_dialogue_cancel_button.BackColor = uApp.Colours.Cancel

        ' While the dialogue is shown, Enter and Esc act on its buttons.
        Me.AcceptButton = Top_dialogue_okay_button
        Me.CancelButton = Top_dialogue_cancel_button

        tabControl_main.Enabled = False

        ' Set last, so the guard at the top and the check in tabControl_top_tabs_show see the
        ' dialogue only once it is fully built.
        uDialogue.Active = True

' The normal path processes errors and then falls into Exit_refresh. The re-entry path joins at
' Exit_refresh and skips error processing.
Exit_sub:
        Error_process(Al)
Exit_refresh:
        Me.Refresh()
        Success_check(Al, True)
        ' A call missing Called_from still shows its dialogue, but is reported as a failure.
        If uDialogue.Prompt = "Please ensure that uDialogue.Called_from is set." Then Stop : Al.Success = enumBoolean_extended.False_

Exit_reset:
        uOp.Subr = ""
        If Al.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
        Exit Sub
    End Sub

    Private Sub Top_dialogue_PictureBox1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_PictureBox1.MouseHover

        ' Set the Tooltip help to the default, based upon the currently active form
        txtCon_help.Text = "This is the type of dialogue; it can be Critical, Exclamation, or Information."

    End Sub  'Top_dialogue_PictureBox1_MouseHover


    ''' <summary>
    ''' Leaving the image hands the help box back to the context-sensitive text.
    ''' </summary>
    Private Sub Top_dialogue_PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_PictureBox1.MouseLeave

        Context_sensitive_help_set()

    End Sub  'Top_dialogue_PictureBox1_MouseLeave

    Private Sub Top_dialogue_txtPrompt_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_txtPrompt.MouseHover

        ' Set the Tooltip help to the cycled value, based upon the currently active form
        txtCon_help.Text = "This is asking you a question."

    End Sub  'Top_dialogue_txtPrompt_MouseHover


    Private Sub Top_dialogue_txtPrompt_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_txtPrompt.MouseLeave

        Context_sensitive_help_set()

    End Sub  'Top_dialogue_txtPrompt_MouseLeave

    ''' <summary>
    ''' The hint depends on whether the caller supplied a suggested response in Response_str.
    ''' </summary>
    Private Sub Top_dialogue_txtResponse_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_txtResponse.MouseHover

        ' Set the Tooltip help to the cycled value, based upon the currently active form
        If uDialogue.Response_str = "" Then
            txtCon_help.Text = "Please enter a value or answer, and select Okay when you are ready."
        Else
            txtCon_help.Text = "This is a suggested response."
        End If

    End Sub  'Top_dialogue_txtResponse_MouseHover

    Private Sub Top_dialogue_txtResponse_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_txtResponse.MouseLeave

        Context_sensitive_help_set()

    End Sub  'Top_dialogue_txtResponse_MouseLeave

    Private Sub Top_dialogue_cboResponse_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_cboResponse.MouseHover

        ' Set the Tooltip help to the cycled value, based upon the currently active form
        txtCon_help.Text = "Select from one of the available options."

    End Sub  'Top_dialogue_cboResponse_MouseHover

    Private Sub Top_dialogue_cboResponse_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_cboResponse.MouseLeave

        Context_sensitive_help_set()

    End Sub  'Top_dialogue_cboResponse_MouseLeave

    Private Sub Top_dialogue_cboResponse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_cboResponse.SelectedIndexChanged

        Stop

    End Sub

    ''' <summary>
    ''' Marks an event in progress so the routines the handler calls see a non-empty uOp.Event_ and
    ''' do not claim it. It is cleared after the handler returns.
    ''' </summary>
    Private Sub Top_dialogue_okay_button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_okay_button.Click

        uOp.Event_ = "Top_dialogue_okay_button_Click"
        Top_dialogue_okay_button_Click_handler()
        uOp.Event_ = ""

    End Sub  'Top_dialogue_okay_button_Click

    Private Sub Top_dialogue_okay_button_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_okay_button.MouseHover

        ' Set the Tooltip help to the default, based upon the currently active form
        txtCon_help.Text = "Click the Okay button when you are happy with your response."

    End Sub  'Top_dialogue_okay_button_MouseHover

    Private Sub Top_dialogue_okay_button_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Top_dialogue_okay_button.MouseLeave

        Context_sensitive_help_set()

    End Sub  'Top_dialogue_okay_button_MouseLeave

End Class
