Imports System.Math
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub Financial_plan_total_set()
        Dim Row_index_max As Integer
        Dim udtLocals As udtLocals = Nothing
        Dim value_total As Decimal = Nothing

        udtLocals.Subr = "Financial plan total set"

        ' While the total box still reads "Loading..." the grid is being filled, so the sum is
        ' skipped and only the caller bookkeeping at L1 runs.
        If txtFp_total_value.Text = "Loading..." Then GoTo L1

        On Error GoTo L0

        If (uApp.Debug) Then
            udtLocals.Msg = CStr(dgvFP.Rows.Count)
        End If

        '' Loop through the rows and identify non-reserve line and total for to 
        '' set the total form variable and the label
        For Row_index_max = 0 To dgvFP.Rows.Count - 1
            ' A row adds nothing unless both its amount and its payment type are filled in.
            If Not IsDBNull(dgvFP.Item(FP_AmountDataGridViewTextBoxColumn.Index, Row_index_max).Value) And Not IsDBNull(dgvFP.Item(FP_PaymentTypeDataGridViewTextBoxColumn.Index, Row_index_max).Value) Then
                ' These payment types leave the total unchanged, so set-aside lines and card
                ' payments never count against income.
                Select Case CStr(dgvFP.Item(FP_PaymentTypeDataGridViewTextBoxColumn.Index, Row_index_max).Value)
                    Case "From set-aside"

                    Case "AmEx"

                    Case "MasterCard"

                    Case "Visa"

                    ' Each amount is rounded to cents before adding, e.g. rows of Rent 500, Visa
                    ' 120 and Food 80.456 give a total of 580.46.
                    Case Else
                        ''  checked line is not a reserve or an early payment, add its amount to ''
                        value_total += Round(CDec(dgvFP.Item(FP_AmountDataGridViewTextBoxColumn.Index, Row_index_max).Value), 2)
                End Select
            End If
        Next
        '' = the sum of all of the non-reserve amounts in the file
        If (Not gFp.Fp_total = value_total) And Not gFp.Fp_activated Then
            ' An activated plan keeps its stored total and is never marked changed here.
            gFp.Fp_changed = True
            gFp.Fp_total = value_total
        End If
        udtLocals.Step_ = "Call Financial plan remainder set"
        ' The remainder is refreshed on every pass, even when the stored total was left alone.
        Call Financial_plan_remainder_set()

' Also reached on the normal path, where Err.Number is zero and nothing happens.
L0:
        '' Error trap
        If Err.Number Then
            Call Error_captured(udtLocals, False)
            ' The error is shown to the user only when the application is not already shutting
            ' down.
            If uApp.Terminating = enumTerminating.None_ Then
                Dim i As Decimal = udtLocals.Error_number
                Call Error_captured(udtLocals, True)
                Call Error_display(udtLocals)
            End If
        End If

L1:
        ' Called_from is cleared only when it names this routine, so an outer caller's name
        ' survives.
        If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""
        uOp.Subr = ""
    End Sub

    Private Sub Financial_plan_remainder_set()

        uOp.Subr = "Financial plan remainder set"

        '' Add to total and remainder fields
        txtFp_total_value.Text = Format(gFp.Fp_total, uActive.Currency_format)
        ' The remainder is income less total, e.g. 1000 - 580.46 shows 419.54.
        txtFp_remainder_value.Text = Format(gFp.Fp_income - gFp.Fp_total, uActive.Currency_format)

        ' Only an exact zero remainder shows in black; any other value, negative included, takes
        ' the alert colour.
        If gFp.Fp_income = gFp.Fp_total Then
            txtFp_remainder_value.ForeColor = Color.Black
            txtFp_remainder_value.Font = New Font(txtFp_remainder_value.Font, FontStyle.Regular)
        Else
            txtFp_remainder_value.ForeColor = uApp.Colours.Alert
        End If

        uOp.Subr = ""
    End Sub

    Private Sub Financial_plan_button_status_set()

        Dim udtLocals As udtLocals = Nothing

        udtLocals.Subr = "Financial plan button status set"
        udtLocals.Step_ = "Main start"

        ' During the first run wizard all four plan buttons stay disabled.
        If uUser.First_run_wizard Then
            btnFp_new_fp.Enabled = False
            btnFp_save.Enabled = False
            btnFp_activate.Enabled = False
            btnFp_cancel.Enabled = False
        Else
            ' The new plan button is not made visible again here; a completed save does that.
            If gBas.Account_name = "Sample bank account" Then btnFp_new_fp.Visible = False
            btnFp_cancel.Enabled = True
            ' A plan dated 1/1/1904 is treated as no plan, so it can be neither saved nor
            ' activated.
            If gFp.Fp_date = #1/1/1904# Then
                btnFp_save.Enabled = False
                btnFp_activate.Enabled = False
            Else
                ' Save is offered only for a changed plan that is not yet activated.
                If gFp.Fp_changed And Not gFp.Fp_activated Then
                    btnFp_save.Enabled = True
                    btnFp_save.BackColor = uApp.Colours.Okay
                Else
                    btnFp_save.Enabled = False
                    btnFp_save.BackColor = Color.Transparent
                End If
                ' Activation needs the income fully allocated, that is, a zero remainder.
                If Not gFp.Fp_activated And gFp.Fp_income = gFp.Fp_total Then
                    btnFp_activate.Enabled = True
                Else
                    btnFp_activate.Enabled = False
                End If
            End If
        End If

        uOp.Subr = ""
    End Sub

    ''' <summary>
    ''' With tAsk False the plan is saved without asking the user.
    ''' </summary>
    Sub Financial_plan_save(Optional ByVal tAsk As Boolean = False)
        ''used to save foncial plans
        ''the plan file is not read into memory, it is read if to the main form and then updated and saved from there
        Dim Called_from As String
        Dim udtLocals As udtLocals = Nothing

        ' The caller is kept before Called_from is overwritten below, so an activation call can
        ' still be recognised later.
        Called_from = uOp.Called_from

        udtLocals.Subr = "Financial plan save"
        udtLocals.Status = enumStatus.Initiation
        uOp.Called_from = udtLocals.Subr

        '' Error trap
        On Error GoTo L1

        uApp.Progressbar_steps_total += 1
        udtLocals.Status = enumStatus.Null_
        udtLocals.Step_ = "Main start"

        ' A plan with no date that is not new counts as a failure and clears the changed flag.
        If (gFp.Fp_date = Nothing Or gFp.Fp_date = #1/1/1904#) And Not gFp.Fp_new_fp Then
            Stop
            gFp.Fp_changed = False
            Debugger.Break()
            udtLocals.Error_count += 1
            udtLocals.Status = enumStatus.Failed
            udtLocals.Success = enumBoolean_extended.False_
            If Not udtLocals.Continue_ = enumBoolean_extended.True_ Then GoTo L0
        End If

        ' An unchanged plan is not saved, but the cleanup after L1 still runs.
        If gFp.Fp_changed Then

            ' This flag allows the spoken confirmation further down and is always cleared at the
            ' end.
            gFp.Fp_saving_ip = True

            '' Ask to save if not from First run
            If tAsk Then
                '' Reset the First run wizard buttons - - scenario here is that you edited a plan in the First run wizard
                '' and then returned to the main menu. These edits trigger these event procedures
                btnFirst_run_next.BackColor = Color.Transparent
                btnFirst_run_cancel.BackColor = Color.Transparent
                btnFp_save.BackColor = Color.Transparent
                btnFp_activate.BackColor = Color.Transparent
                btnFp_cancel.BackColor = Color.Transparent

                '' Ask to save first
                Beep()
                ' The answer is kept in uDialogue and tested in the save condition below.
                uDialogue.Dialogue_result = Msgbox_OBTELIO("You have made changes to this financial plan. Do you want to save it?", enumAlert_types.Information, enumDialogue_types.Yes_no, tabControl_main, enumDialogue_position.Top_right)
                udtLocals.Step_ = "Call Financial plan button status set"
                Call Financial_plan_button_status_set()
            End If

            '' This tests for all procedures from which this evet procedure is called, with the 
            '' exception of two which do not trigger on their own - 'btnFp_cancel_Click' and 'First_run_next' - and 
            '' select customer therefore deliberately do not test for these
            If (Not tAsk) Or uDialogue.Dialogue_result = Windows.Forms.DialogResult.OK Or uDialogue.Dialogue_result = Windows.Forms.DialogResult.Yes Then
                udtLocals.Step_ = "Save financial plan"
                Statuslabel1_set(uApp.Name_short & ": Saving financial plan...", Color.Blue)
                Me.ToolStripStatusLabel2.Text = ""
                ' Refresh added 30/08/2015
                Me.Refresh()

                DateTimePicker_FP.Visible = False

                '' The week ending index value is verifiad in THIS sub and, if it does not exist or is invalid [or is an error], set it to the 
                '' tail end of the list
                If gFp.Week_ending_last = Nothing Then gFp.Week_ending_last = cboFp_week_ending.Items.Count - 1

                udtLocals.Step_ = "Call Financial plan upsert"
                Call Financial_plan_save_upsert()

                '' Write to the file
                '' When new records are added, we need to check that they are not an edit too (which
                '' will throw an error as our records are read only).
                If uOp.Event_ = "" Or udtLocals.Error_count > 0 Or Not uOp.Success Or (Not uError.Number = 0) Or (uApp.Terminating > enumTerminating.None_) Then
                    ' An empty event, earlier errors, a failed upsert, a pending error number or a
                    ' shutdown all mark the save as failed.
                    Stop
                    udtLocals.Error_count += 1
                    udtLocals.Status = enumStatus.Failed
                    udtLocals.Success = enumBoolean_extended.False_
                Else
                    ' Success is reset before each later call so every check reads that call's own
                    ' result.
                    uOp.Success = False

                    '' Don't do reserve line check if this is a plan activation, as the BLR  serve line is not yet populated
                    '' or a brand new pan
                    If Not (Called_from = "btnFp_activate_Click") And Not gFp.Fp_exists Then
                        ' The reserve check runs only for a plan that did not exist before, and
                        ' never when called from activation.
                        udtLocals.Step_ = "Call Reserve check"
                        Call Financial_plan_line_reserve_check()
                        If Not uOp.Success Then
                            Stop
                            udtLocals.Error_count += 1
                            udtLocals.Status = enumStatus.Failed
                            udtLocals.Success = enumBoolean_extended.False_
                            If Not udtLocals.Continue_ = enumBoolean_extended.True_ Then GoTo L0
                        End If
                        uOp.Success = False
                    End If

                    '' Get out of First run wizard if on it
                    If uUser.First_run_wizard Then
                        ' Leaving the wizard moves it to its last step, drops it as the remembered
                        ' tab and writes preferences at once.
                        uUser.First_run_wizard = False
                        uUser.First_run_wizard_step = uUser.First_run_wizard_max
                        If uUser.Tab_last = tabFirst_run_wizard.Name Then uUser.Tab_last = ""
                        uUser.Preferences_changed = True
                        udtLocals.Step_ = "Call Preferences write"
                        Call Preferences_write()
                        If Not uOp.Success Then
                            Stop
                            udtLocals.Error_count += 1
                            udtLocals.Status = enumStatus.Failed
                            udtLocals.Success = enumBoolean_extended.False_
                            If Not udtLocals.Continue_ = enumBoolean_extended.True_ Then GoTo L0
                        End If
                        uOp.Success = False

                    End If

                    udtLocals.Step_ = "Set new button"
                    btnFp_new_fp.Enabled = True
                    btnFp_new_fp.Visible = True

                    ' A new plan only clears its flag, with no week-ending refresh and no saved
                    ' message.
                    If gFp.Fp_new_fp Then
                        gFp.Fp_new_fp = False
                    Else
                        udtLocals.Step_ = "Set cboFp_week_ending"
                        cboFp_week_ending.Visible = True
                        If cboFp_week_ending.Text = "" Then
                            ' An empty week-ending box is refilled starting from index 0.
                            gFp.Week_ending_last = 0
                            udtLocals.Step_ = "Call cboFP week ending fill"
                            uOp.Called_from = udtLocals.Subr
                            Call cboFp_week_ending_fill(False)
                            If Not uOp.Success Then
                                Stop
                                udtLocals.Error_count += 1
                                udtLocals.Status = enumStatus.Failed
                                udtLocals.Success = enumBoolean_extended.False_
                                If Not udtLocals.Continue_ = enumBoolean_extended.True_ Then GoTo L0
                            End If
                            uOp.Success = False
                        End If

                        udtLocals.Msg = "Financial Plan saved"
                        If gFp.Fp_activated Then udtLocals.Msg += " and activated"
                        udtLocals.Msg += "."
                        ' Nothing is spoken when the save comes from activation.
                        If Not (Called_from = "btnFp_activate_Click") And gFp.Fp_saving_ip Then Speak_it(udtLocals.Subr, udtLocals.Msg, 2)
                        Statuslabel1_set(udtLocals.Msg, False)
                    End If
                End If
            End If
        End If

L0:
        Error_process(udtLocals)

        ' A failed save warns the user that the application will shut down.
        If udtLocals.Success = enumBoolean_extended.False_ Then
            Stop
            uError.Message = "An unrecoverable error occurred in saving this financial plan." & vbCrLf
            uError.Message &= uApp.Name_short & " will now shut down. Some data may be lost."
            Msgbox_OBTELIO_top(uError.Message, enumAlert_types.Critical, enumDialogue_types.Okay_only, udtLocals.Subr)
        End If

L1:
        '' Error trap
        If Err.Number Then
            Call Error_captured(udtLocals, False)
            If uApp.Terminating = enumTerminating.None_ Then
                Dim i As Decimal = udtLocals.Error_number
                Call Error_captured(udtLocals, True)
                Call Error_display(udtLocals)
            End If
        End If

        '' Reset These failsafes defau;lt to inital
        gFp.Fp_new_fp = False
        ' Both flags are reset on every exit, including failures, because all error paths fall
        ' through to here.
        gFp.Fp_saving_ip = False

        Success_check(udtLocals, True)

        Log_write(udtLocals, 0, False)

        If uApp.Terminating = enumTerminating.None_ Then
            ' The wizard display is refreshed only while the application is not shutting down.
            Financial_plan_wizard_set(False)
        End If

        ' Success is cleared here and set again at the end from this routine's result, so callers
        ' read only this save's outcome.
        uOp.Success = Nothing
        If uOp.Called_from = udtLocals.Subr Then uOp.Called_from = ""
        If uOp.Called_from = "" Then uOp.Subr = ""

        If udtLocals.Error_count = 0 Then
            Statuslabel1_set("", True)
        Else
            Statuslabel1_set("", (uOp.Event_ = "btnFP_start_Click"))
        End If

        Statuslabel2_set("", Nothing)
        uOp.Subr = ""

        If udtLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Statuslabel1_failed(udtLocals.Subr)
        End If
    End Sub

End Class
