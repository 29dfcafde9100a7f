' Runs the financial-plan tab: changing the bank account, starting a new plan, switching the form
' between new-plan and existing-plan modes, and filling the week-ending list from the database.
' Every routine follows one call protocol on uOp. It writes its own name to uOp.Subr and restores
' it after each callee, because callees overwrite it. After checking a callee it resets
' uOp.Success to False, so the next callee must set it again. gFp and gBas hold the plan and
' account state these routines share, and gFp.Db caches the loaded plan dates between calls.
Imports System.Data.OleDb
Imports Financier.Declarations
Imports Financier.Declarations_common
Imports Financier.Kernel_common
Imports Financier.Database_common

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub cboFp_bank_accounts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFP_bank_accounts.SelectedIndexChanged

        Dim calledFrom As String = uOp.Called_from

        Dim mudtLocals As New udtLocals                                                                 ' Local variables.
        mudtLocals.Subr = "cboFp_bank_accounts_SelectedIndexChanged"
        ' Only the outermost handler claims uOp.Event_; nested calls leave it alone, and the exit
        ' code clears it only when this routine was the one that set it.
        If uOp.Event_ = "" Then uOp.Event_ = mudtLocals.Subr
        uOp.Subr = mudtLocals.Subr

        mudtLocals.Step_ = "Main start"

        ' Once an account name has been recorded (only after a successful run of this handler),
        ' every later change clears the remembered week-ending position. The fill then selects by
        ' Fp_date or the latest date rather than a stale index.
        If gBas.Previous_name <> "" Then
            gFp.Week_ending_highest = Nothing
            gFp.Week_ending_last = 0
        End If
        If uApp.Debug Then mudtLocals.Msg = cboFP_bank_accounts.Text

        ' Text equal to the current account name means that account is already loaded, so only the
        ' week-ending list is refilled. Any other name first updates variables and then loads the
        ' chosen account.
        If cboFP_bank_accounts.Text = gBas.Account_name Then
            cboFp_week_ending_fill()
            If Not uOp.Success Then
                System.Diagnostics.Debugger.Break()
                mudtLocals.Error_count += 1
                mudtLocals.Status = enumStatus.Failed
                mudtLocals.Success = enumBoolean_extended.False_
                GoTo Error_handler_exit
            End If

        Else
            gFp.Week_ending_highest = Nothing
            gFp.Week_ending_last = 0

            ' Tells the callee who invoked it; the exit code clears Called_from only if it still
            ' holds this routine's name.
            uOp.Called_from = uOp.Subr
            Variable_update(True, False) : uOp.Subr = mudtLocals.Subr
            If Not uOp.Success Then
                System.Diagnostics.Debugger.Break()
                mudtLocals.Error_count += 1
                mudtLocals.Status = enumStatus.Failed
                mudtLocals.Success = enumBoolean_extended.False_
                GoTo Error_handler_exit
            End If
            ' Reset so that only a success set by the account load itself passes the next check.
            uOp.Success = False
            Bank_accounts_list_load(tabControl_main.SelectedTab.Name, cboFP_bank_accounts.Text)
            If Not uOp.Success Then
                System.Diagnostics.Debugger.Break()
                mudtLocals.Error_count += 1
                mudtLocals.Status = enumStatus.Failed
                mudtLocals.Success = enumBoolean_extended.False_
                GoTo Error_handler_exit
            End If

        End If
        uOp.Subr = mudtLocals.Subr

Error_handler_exit:
        ' Both the success path and every failure jump reach this processing.
        Error_process(mudtLocals)

        If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""
        ' Previous_name is updated only on success.
        Success_check(mudtLocals, True) : If mudtLocals.Success = enumBoolean_extended.True_ Then gBas.Previous_name = gBas.Account_name

        uOp.Subr = ""
        If mudtLocals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
        If uOp.Event_ = mudtLocals.Subr Then uOp.Event_ = ""

    End Sub
    Private Sub btnFp_new_fp_Click(sender As System.Object, e As System.EventArgs) Handles btnFp_new_fp.Click

        Dim mudtLocals As New udtLocals

        ' Unlike the combo handler, this sets Event_ unconditionally and clears it at the end.
        uOp.Event_ = "btnFp_new_fp_Click"
        mudtLocals.Subr = uOp.Event_ : uOp.Subr = mudtLocals.Subr

        mudtLocals.Step_ = "Main start"
        If gFp.Fp_changed Then
            mudtLocals.Step_ = "Call Financial plan save"
            Financial_plan_save(True) : uOp.Subr = mudtLocals.Subr
            ' A cleared Event_ or an application that is terminating counts as failure, as well as
            ' a failed save; the handler still continues when Continue_ is True.
            If Not uOp.Success _
            Or uOp.Event_ = "" _
            Or uApp.Terminating > enumTerminating.False_ Then
                System.Diagnostics.Debugger.Break()
                mudtLocals.Error_count += 1
                mudtLocals.Status = enumStatus.Failed
                mudtLocals.Success = enumBoolean_extended.False_
                If mudtLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Error_handler_exit
            End If
            uOp.Success = False
            ' If the save left a dialogue open, the handler skips straight to the closing steps,
            ' bypassing Error_process, without entering new-plan mode.
            If uDialogue.Active Then GoTo AllDone
        End If
        ' Set before Variable_update and again after it, so the flag is True when the form
        ' elements are set, whatever the update does.
        gFp.Fp_new_fp = True


        mudtLocals.Step_ = "Call Variable update"
        Variable_update(True, False) : uOp.Subr = mudtLocals.Subr
        If Not uOp.Success _
        Or uOp.Event_ = "" _
        Or uApp.Terminating > enumTerminating.False_ Then
            System.Diagnostics.Debugger.Break()
            mudtLocals.Error_count += 1
            mudtLocals.Status = enumStatus.Failed
            mudtLocals.Success = enumBoolean_extended.False_
            If mudtLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Error_handler_exit
        End If
        uOp.Success = False

        gFp.Fp_changed = False
        gFp.Fp_new_fp = True
        ' A new plan restarts the wizard at its date step.
        gFp.Wizard_step = Declarations.enumFinancial_planning_wizard_steps.S1_Date

        mudtLocals.Step_ = "Set form elements"
        uOp.Called_from = mudtLocals.Subr
        ' Passing this routine's name makes the callee take the picker date from the week after
        ' the highest week ending instead of from Fp_date.
        Financial_plan_new_fp_set_form_elements(mudtLocals.Subr) : uOp.Subr = mudtLocals.Subr
        If Not uOp.Success _
        Or uOp.Event_ = "" _
        Or uApp.Terminating > enumTerminating.False_ Then
            System.Diagnostics.Debugger.Break()
            mudtLocals.Error_count += 1
            mudtLocals.Status = enumStatus.Failed
            mudtLocals.Success = enumBoolean_extended.False_
            If mudtLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Error_handler_exit
        End If
        uOp.Success = False


Error_handler_exit:
        Error_process(mudtLocals)
' Reached directly when a dialogue is active after saving.
AllDone:
        Success_check(mudtLocals, True)
        Log_write(mudtLocals, 0, False)
        uOp.Subr = mudtLocals.Subr
        ' The date picker has just been made visible by the form-element routine, so focus goes
        ' there for the first wizard step.
        DateTimePicker_FP.Focus()
        uOp.Called_from = ""
        uOp.Subr = ""
        Statuslabel1_set("", False)
        uOp.Event_ = ""

    End Sub
    Private Sub btnFp_new_fp_MouseHover(sender As Object, e As System.EventArgs) Handles btnFp_new_fp.MouseHover
        txtCon_help.Text = "Click me to create a new financial plan."
    End Sub
    Private Sub btnFp_new_fp_MouseLeave(sender As Object, e As System.EventArgs) Handles btnFp_new_fp.MouseLeave
        Context_sensitive_help_set()                                                                    ' Reset the context sensitive help textbox.
    End Sub

    ''' <summary>
    ''' Switches the tab's controls by gFp.Fp_new_fp. In new-plan mode the date picker and start
    ''' button show, while the week-ending combo, balance fields, navigator and grid are disabled.
    ''' In existing-plan mode these are reversed.
    ''' </summary>
    Public Sub Financial_plan_new_fp_set_form_elements(tCalled_from As String)

        Dim mudtLocals As New udtLocals
        mudtLocals.Subr = "Fp new fp set form elements"
        uOp.Subr = mudtLocals.Subr

        mudtLocals.Step_ = "Call First run wizard set"
        First_run_wizard_set(True) : uOp.Subr = mudtLocals.Subr
        ' First_run_wizard_set's result is discarded here; this routine reports its own result at
        ' the end.
        uOp.Success = False

        mudtLocals.Step_ = "Set form elements"
        ' The new-plan button keeps its colour while there are unsaved changes.
        If Not gFp.Fp_changed Then btnFp_new_fp.BackColor = Color.Transparent
        btnFp_new_fp.Visible = Not gFp.Fp_new_fp
        lblFP_Choose_existing.Visible = Not gFp.Fp_new_fp

        DateTimePicker_FP.Visible = gFp.Fp_new_fp
        ' Only the new-plan button takes its date from Week_ending_highest, the week after it; every
        ' other caller shows Fp_date. With no plan loaded (no date after 1904) the picker is left as is.
        If tCalled_from = "btnFp_new_fp_Click" Then
            If gFp.Week_ending_highest > #1/1/1904# Then DateTimePicker_FP.Value = DateAdd(DateInterval.Day, 7#, gFp.Week_ending_highest)
        Else
            DateTimePicker_FP.Value = gFp.Fp_date
        End If

        cboFp_week_ending.Enabled = Not gFp.Fp_new_fp
        cboFp_week_ending.Visible = Not gFp.Fp_new_fp
        ' The combo text uses the same date format as its items, without the activated suffix, and
        ' is set even while the combo is hidden.
        cboFp_week_ending.Text = Format(gFp.Fp_date, "yyyy.MM.dd")

        btnFp_start.BackColor = uApp.Colours.Okay
        btnFp_start.Visible = gFp.Fp_new_fp

        grpFp.Enabled = True

        btnFp_start.Visible = gFp.Fp_new_fp

        lblFp_bank_account_balance.Enabled = Not gFp.Fp_new_fp
        txtFp_bank_account_balance.Enabled = Not gFp.Fp_new_fp

        lblFp_income.Enabled = Not gFp.Fp_new_fp
        txtFp_income.Enabled = Not gFp.Fp_new_fp

        lblFp_accrec.Enabled = Not gFp.Fp_new_fp
        txtFp_accrec.Enabled = Not gFp.Fp_new_fp

        lblFp_accpay.Enabled = Not gFp.Fp_new_fp
        txtFp_accpay.Enabled = Not gFp.Fp_new_fp

        mudtLocals.Step_ = "Set form elements"
        lblFP_lines.Enabled = Not gFp.Fp_new_fp
        BindingNavigator_FP.Enabled = Not gFp.Fp_new_fp
        BindingNavigator_FP_AddNewItem.Available = Not gFp.Fp_new_fp
        BindingNavigator_FP_DeleteItem.Available = Not gFp.Fp_new_fp

        mudtLocals.Step_ = "Set data grid 1"
        If gFp.Fp_new_fp Then
            dgvFP.BackgroundColor = SystemColors.AppWorkspace
            mudtLocals.Msg = dgvFP.Rows.Count
            ' Any pending cell edit is cancelled before rows are cleared, so it is not committed
            ' into rows about to go.
            dgvFP.CancelEdit()
            dgvFP.ClearSelection()
            ' A count of one is treated as nothing to clear; dgvFp_clear runs only when more than
            ' one row exists.
            If dgvFP.Rows.Count > 1 Then
                dgvFp_clear()
                uOp.Subr = mudtLocals.Subr

            End If
        End If

        dgvFP.ReadOnly = gFp.Fp_new_fp
        dgvFP.Enabled = Not gFp.Fp_new_fp
        dgvFP.AllowUserToDeleteRows = Not gFp.Fp_new_fp
        dgvFP.Cursor = Cursors.IBeam
        dgvFP.StandardTab = False
        dgvFP.TabStop = True

        btnFp_cancel.BackColor = uApp.Colours.Cancel
        btnFp_cancel.Enabled = True


        txtFp_recommendations.Text = "Once you start entering financial plan lines, recommendations will show here."

        mudtLocals.Step_ = "Set form elements 3"
        ' The wizard panel is updated; its result is not checked before the closing steps.
        Financial_plan_wizard_set(False)
        uOp.Subr = mudtLocals.Subr
Error_handler_exit:
        Error_process(mudtLocals)
        ' Repaints so the changed controls show before the result is reported.
        Me.Refresh()
        Success_check(mudtLocals, True)
        uOp.Subr = ""
        If mudtLocals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

    End Sub
    ''' <summary>
    ''' Fills the week-ending combo with one item per Financial_plan row of the current account, in
    ''' date order, and then selects an item. The database is queried only when tReload is set or no
    ''' rows are cached in gFp.Db. The list is rebuilt only when reloading or when it is empty.
    ''' </summary>
    Private Sub cboFp_week_ending_fill(Optional ByVal tReload As Boolean = False)

        Dim calledFrom As String = uOp.Called_from

        Dim Counter As Integer = 0
        Dim mudtDate As New udtDate

        Dim mudtLocals As New udtLocals                                                                 ' Local variables.
        mudtLocals.Subr = "cboFP week ending fill"
        mudtLocals.Status = enumStatus.Initiation : uOp.Subr = mudtLocals.Subr

        On Error GoTo Error_handler


        mudtLocals.Status = enumStatus.Null_
        mudtLocals.Step_ = "Main start"


        ' With no account id yet, it loads the bank account list instead and leaves without
        ' filling anything.
        If gBas.Account_id = 0 Then
            mudtLocals.Step_ = "Call Bank accounts list load"
            Bank_accounts_list_load(tabFinPlan.Name, gBas.Account_name)
            GoTo Error_handler_exit
        End If

        If tReload Or cboFp_week_ending.Items.Count = 0 Then
            cboFp_week_ending.Items.Clear()

            mudtLocals.Step_ = "Load all financial plan dates"

            ' Rows_affected of zero marks an empty cache; a reload first clears gFp.Db so the
            ' dates are read afresh.
            If gFp.Db.Rows_affected = 0 _
            Or tReload Then
                If tReload Then
                    mudtLocals.Step_ = "Call Database clear partial"
                    Database_clear_partial(gFp.Db, True) : uOp.Subr = mudtLocals.Subr
                End If

                mudtLocals.Step_ = "Sql build select"
                gFp.Db.Table_name = gTables.Financial_plan
                gFp.Db.Cmd_str = "SELECT Date_, Activated FROM " & gFp.Db.Table_name & vbCr
                gFp.Db.Cmd_str = gFp.Db.Cmd_str & "WHERE" & vbCr
                gFp.Db.Cmd_str = gFp.Db.Cmd_str & "Bank_accountId=" & gBas.Account_id & vbCrLf
                ' Ordering by date puts the latest plan last, which the selection below relies on
                ' when it picks the final item.
                gFp.Db.Cmd_str = gFp.Db.Cmd_str & "ORDER BY Date_"

                Sql_write(gFp.Db.Cmd_str)

                gFp.Db.Data_adapter = New OleDbDataAdapter(gFp.Db.Cmd_str, gFp.Db.Conn)

                mudtLocals.Step_ = "Dataset clear"
                gFp.Db.Dataset.Clear()

                mudtLocals.Step_ = "Dataset fill"

                ' Fill returns the number of rows added; that count is kept and later used as the
                ' loop bound.
                gFp.Db.Rows_affected = gFp.Db.Data_adapter.Fill(gFp.Db.Dataset, gFp.Db.Table_name)

            End If


            If gFp.Db.Rows_affected = 0 Then
                mudtLocals.Step_ = "No financial plans for this bank account"

                ' With no plans, variables are updated, unless Variable update is itself the
                ' caller. Called_from is then restored from the value captured on entry.
                If uOp.Called_from <> "Variable update" Then

                    uOp.Called_from = uOp.Subr
                    Variable_update(True, False)
                End If
                uOp.Subr = mudtLocals.Subr
                uOp.Success = False
                uOp.Called_from = calledFrom
                ' The wizard returns to its zero step, since there is no plan to show.
                gFp.Wizard_step = Declarations.enumFinancial_planning_wizard_steps.S0_Zero

                cboFp_week_ending.Enabled = False

                ' Grid rows are removed only once the form has finished initialising.
                If Not uOp.Form_initialising Then
                    mudtLocals.Step_ = "Get DataGridView_FP row count"
                    If uApp.Debug Then mudtLocals.Msg = dgvFP.Rows.Count


                    dgvFP.CancelEdit()
                    If dgvFP.Rows.Count > 1 Then

                        mudtLocals.Step_ = "Remove rows"
                        If uApp.Debug Then mudtLocals.Msg = dgvFP.RowCount
                        ' Remove associated grid rows.
                        Dim RemoveRow As DataGridViewRow
                        ' ToList takes a snapshot so that rows can be removed without changing the
                        ' collection being enumerated. The uncommitted new row is skipped because
                        ' the grid does not allow it to be removed.
                        For Each RemoveRow In dgvFP.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
                            dgvFP.Rows.Remove(RemoveRow)
                            If uApp.Debug Then mudtLocals.Msg = dgvFP.RowCount
                        Next RemoveRow
                        If uApp.Debug Then mudtLocals.Msg = dgvFP.Rows.Count

                        mudtLocals.Msg = dgvFP.Rows.GetFirstRow(DataGridViewElementStates.Visible)
                        mudtLocals.Msg = dgvFP.Rows.GetLastRow(DataGridViewElementStates.Visible)
                        mudtLocals.Msg = dgvFP.Rows.GetNextRow(1, DataGridViewElementStates.Visible)
                        ' Mono's grid has no current cell once its rows are gone (Windows' keeps the new row's).
                        If dgvFP.CurrentCell IsNot Nothing Then mudtLocals.Msg = dgvFP.Rows.GetRowState(dgvFP.CurrentCell.RowIndex)

                        ' A second pass removes any data rows still left after the first.
                        If dgvFP.Rows.Count > 1 Then
                            ' Remove associated grid rows.
                            For Each RemoveRow In dgvFP.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
                                dgvFP.Rows.Remove(RemoveRow)
                                If uApp.Debug Then mudtLocals.Msg = dgvFP.RowCount
                            Next RemoveRow
                        End If
                        If uApp.Debug Then mudtLocals.Msg = dgvFP.Rows.Count
                    End If

                    uOp.Subr = mudtLocals.Subr
                End If
            Else
                cboFp_week_ending.Enabled = True

                mudtLocals.Step_ = "Load week endings"
                ' Counter runs from 1, so rows are read at Counter-1. Three rows give items 0, 1
                ' and 2, oldest to newest. Each item is the date as yyyy.MM.dd, with "
                ' (Activated)." appended when Activated is true.
                For Counter = 1 To gFp.Db.Rows_affected
                    mudtDate = New udtDate
                    mudtDate.Date_ = gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(Counter - 1).Item("Date_")
                    Dim l_Date As String = mudtDate.Date_.ToString("yyyy.MM.dd")
                    If CBool(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(Counter - 1).Item("Activated")) Then
                        l_Date = l_Date & " (Activated)."
                    End If
                    cboFp_week_ending.Items.Add(l_Date)
                Next

            End If

        End If

        mudtLocals.Step_ = "Load financial plan"

        ' A Week_ending_last below 1 means no remembered index, so an index of 0 counts as none.
        ' Then an unset Fp_date (Nothing or the 1904 placeholder) selects the last, latest item. A
        ' set Fp_date is written as text in the item format, with the suffix when Fp_activated is
        ' set.
        If gFp.Week_ending_last < 1 Then
            If cboFp_week_ending.Items.Count > 0 Then
                If gFp.Fp_date = #1/1/1904# _
                Or gFp.Fp_date = Nothing Then
                    cboFp_week_ending.SelectedIndex = (cboFp_week_ending.Items.Count - 1)
                Else
                    cboFp_week_ending.Text = Format(gFp.Fp_date, "yyyy.MM.dd")
                    If gFp.Fp_activated Then
                        cboFp_week_ending.Text = Format(gFp.Fp_date, "yyyy.MM.dd") & " (Activated)."
                    End If
                End If
            Else
                Statuslabel2_set("", Nothing)
                cboFp_week_ending.Enabled = False
            End If
        Else
            cboFp_week_ending.SelectedIndex = gFp.Week_ending_last
        End If

        ' If rows were found but the text is still empty, the latest date is selected.
        If gFp.Db.Rows_affected <> 0 _
        And cboFp_week_ending.Text = "" Then
            cboFp_week_ending.SelectedIndex = cboFp_week_ending.Items.Count - 1
        End If

        uOp.Subr = mudtLocals.Subr

        ' Success is judged from the overall state as well as the local error count, so a cleared
        ' Event_, a pending error number or termination also fails this routine.
        If uOp.Event_ = "" _
        Or mudtLocals.Error_count > 0 _
        Or mudtLocals.Success = enumBoolean_extended.False_ _
        Or uError.Number <> 0 _
        Or uApp.Terminating > enumTerminating.False_ Then
            System.Diagnostics.Debugger.Break()
            mudtLocals.Error_count += 1
            mudtLocals.Status = enumStatus.Failed
            mudtLocals.Success = enumBoolean_extended.False_
        Else
            uOp.Success = False
        End If

        ' Processing falls through into the handler block, which acts only when an error number is
        ' set.
        Error_process(mudtLocals)
Error_handler:
        If Err.Number <> 0 Then
            ' The error is always captured once; when the application is not terminating it is
            ' captured again with True and displayed.
            Error_captured(mudtLocals, False)
            If uApp.Terminating = enumTerminating.False_ Then
                Error_captured(mudtLocals, True)
                Error_display(mudtLocals)
            End If
        End If

Error_handler_exit:
        ' Called_from is cleared only if it still names this routine, so a caller's own marker
        ' survives.
        If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""
        Success_check(mudtLocals, True)
        uOp.Subr = ""
        If mudtLocals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

    End Sub

    Private Sub cboFp_week_ending_MouseHover(sender As System.Object, e As System.EventArgs) Handles cboFp_week_ending.MouseHover
        txtCon_help.Text = "This shows the week ending of the financial plan." & vbCrLf
        txtCon_help.Text = txtCon_help.Text & "Click to choose another week ending; or click the 'New Financial Plan' button."
    End Sub
    Private Sub cboFp_week_ending_MouseLeave(sender As Object, e As System.EventArgs) Handles cboFp_week_ending.MouseLeave
        Context_sensitive_help_set()                                                                    ' Reset the context sensitive help textbox.
    End Sub

End Class
