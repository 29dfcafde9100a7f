' Runs the financial plan part of the main form: focus, lost-focus, hover and key events for the
' accounts receivable and payable boxes, the plan-line grid dgvFP and the save button. Focus
' handlers shade the control, move gFp.Wizard_step and call Financial_plan_wizard_set, while
' lost-focus handlers parse the typed amount into gFp, set gFp.Fp_changed and rewrite the box in
' currency format. The shared uOp fields Subr, Event_ and Called_from track which handler is
' running: a handler claims Event_ only when it is empty and clears it only if it still holds its
' own name, so nested events leave the outer owner in place. Grid handlers turn empty amount cells
' into zero, and dgvFP_load_refresh reloads the lines of the plan gFp.Fp_id from the database.
' Hover handlers write help into txtCon_help and leave handlers hand it back to
' Context_sensitive_help_set.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    Private Sub txtFp_accrec_GotFocus(sender As System.Object, e As System.EventArgs) Handles txtFp_accrec.GotFocus

        With uOp
            ' All work is skipped while btnFp_new_fp_Click is running or the form is updating, so
            ' focus moved by code does not shade the box or change the wizard step.
            If .Called_from = "btnFp_new_fp_Click" Or .Form_updating Then
            Else
                .Subr = "txt_FP_AccRec_GotFocus" 'Form shading & Highlight text required here

                ' Event_ is claimed only when no outer handler holds it; the check near the end
                ' clears it only if it still names this handler.
                If .Event_ = "" Then
                    .Event_ = .Subr
                End If

                txtFp_accrec.BackColor = uApp.Colours.Highlight

                ' The step is assigned outright, so focusing this box puts the wizard on step 4
                ' even from a later step; the payable box only ever moves the step forward.
                gFp.Wizard_step = enumFinancial_planning_wizard_steps.S4_Accounts_receivable
                ' While the form is initialising, the step is still recorded but the wizard is not
                ' refreshed.
                If Not .Form_initialising Then Financial_plan_wizard_set(True)

                ' Subr is set to this handler's name again before the ownership check below, which
                ' compares Event_ with it.
                .Subr = "txt_FP_AccRec_GotFocus"
                txtFp_accrec.SelectAll()
                If .Event_ = .Subr Then
                    .Event_ = ""
                End If
                .Subr = ""
            End If
        End With
    End Sub

    Private Sub txtFp_accrec_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtFp_accrec.LostFocus
        With uOp
            ' Nothing is parsed or reformatted during initialisation, during updates or while a
            ' new plan is being created.
            If .Form_initialising Or .Form_updating Then
            Else
                If .Called_from = "btnFp_new_fp_Click" Then Exit Sub

                .Subr = "txtFp_accrec_LostFocus"

                If .Event_ = "" Then .Event_ = .Subr

                ' Commas are stripped first because Val stops at the first character it cannot
                ' read: "1,250" would give 1, while "1250" gives 1250.
                txtFp_accrec.Text = Replace(txtFp_accrec.Text, ",", "")
                ' Only a real change marks the plan as changed and clears status label 2; tabbing
                ' through the box without editing leaves Fp_changed as it was.
                If Val(txtFp_accrec.Text) <> gFp.Fp_accrec Then
                    gFp.Fp_accrec = Val(txtFp_accrec.Text)
                    gFp.Fp_changed = True
                    Statuslabel2_set("", Nothing)
                End If

                ' The box is rewritten from the stored value, so text Val cannot read, such as
                ' "abc", is shown as zero in the active currency format.
                txtFp_accrec.Text = Format(gFp.Fp_accrec, uActive.Currency_format)

                txtFp_accrec.BackColor = SystemColors.Window

                If .Event_ = .Subr Then .Event_ = ""
                .Subr = ""

            End If
        End With
    End Sub

    Private Sub txtFp_accrec_MouseHover(sender As Object, e As System.EventArgs) Handles txtFp_accrec.MouseHover
        ' Tag keeps the help text that was showing before the hover replaced it.
        txtCon_help.Tag = txtCon_help.Text
        ' The wording depends on whether the plan is activated: an activated plan shows a past
        ' figure, an open one asks for input.
        If gFp.Fp_activated Then
            txtCon_help.Text = "This shows the total amount of money owed to you then."
        Else
            txtCon_help.Text = "Enter the total amount of money owed to you."
        End If
    End Sub
    Private Sub txtFp_accrec_MouseLeave(sender As Object, e As System.EventArgs) Handles txtFp_accrec.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub lblFp_accpay_MouseHover(sender As Object, e As System.EventArgs) Handles lblFp_accpay.MouseHover
        txtCon_help.Tag = txtCon_help.Text
        If gFp.Fp_activated Then
            txtCon_help.Text = "This shows the total amount of money that you owed that week."
        Else
            txtCon_help.Text = "Enter the total amount of money that you owe."
        End If
    End Sub
    Private Sub lblFp_accpay_MouseLeave(sender As Object, e As System.EventArgs) Handles lblFp_accpay.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub txtFp_accpay_GotFocus(sender As System.Object, e As System.EventArgs) Handles txtFp_accpay.GotFocus
        With uOp
            If .Called_from = "btnFp_new_fp_Click" Or .Form_updating Then
            Else
                .Subr = "txtFp_accpay_GotFocus" 'Form shading & Highlight text required here

                If .Event_ = "" Then
                    .Event_ = .Subr
                End If

                txtFp_accpay.BackColor = uApp.Colours.Highlight
                ' Unlike the receivable box, this only moves the wizard forward: from step 4 it
                ' goes to step 5, but a later step is kept.
                If gFp.Wizard_step < enumFinancial_planning_wizard_steps.S5_Accounts_payable Then gFp.Wizard_step = enumFinancial_planning_wizard_steps.S5_Accounts_payable
                If Not .Form_initialising Then Financial_plan_wizard_set(True)

                .Subr = "txtFp_accpay_GotFocus"
                txtFp_accpay.SelectAll()
                If .Event_ = .Subr Then
                    .Event_ = ""
                End If
                .Subr = ""
            End If
        End With
    End Sub

    Private Sub txtFp_accpay_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtFp_accpay.LostFocus
        With uOp
            If .Form_initialising Or .Form_updating Then
            Else
                If .Called_from = "btnFp_new_fp_Click" Then Exit Sub

                .Subr = "txt_Fp_accpay_LostFocus"

                If .Event_ = "" Then .Event_ = .Subr

                ' As for receivables, commas are removed so Val reads the full number before it is
                ' compared with gFp.Fp_accpay.
                txtFp_accpay.Text = Replace(txtFp_accpay.Text, ",", "")
                If Val(txtFp_accpay.Text) <> gFp.Fp_accpay Then
                    gFp.Fp_accpay = Val(txtFp_accpay.Text)
                    gFp.Fp_changed = True
                    Statuslabel2_set("", Nothing)
                End If
                ' After the update above, Val of the stripped text equals gFp.Fp_accpay, so the
                ' box shows the stored amount in currency format.
                txtFp_accpay.Text = Format(Val(txtFp_accpay.Text), uActive.Currency_format)

                txtFp_accpay.BackColor = SystemColors.Window

                If .Event_ = .Subr Then
                    .Event_ = ""
                End If
                .Subr = ""
            End If
        End With
    End Sub
    Private Sub txtFp_accpay_MouseHover(sender As Object, e As System.EventArgs) Handles txtFp_accpay.MouseHover
        txtCon_help.Tag = txtCon_help.Text
        If gFp.Fp_activated Then
            txtCon_help.Text = "This shows the total amount of money that you owed that week."
        Else
            txtCon_help.Text = "Enter the total amount of money that you owe."
        End If
    End Sub
    Private Sub txtFp_accpay_MouseLeave(sender As Object, e As System.EventArgs) Handles txtFp_accpay.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub BindingNavigator_FP_AddNewItem_Click() Handles BindingNavigator_FP_AddNewItem.Click
        ' Moving focus into the grid raises dgvFP_GotFocus, which advances the wizard to the
        ' planning-lines step.
        dgvFP.Focus()
    End Sub

    Private Sub BindingNavigator_FP_DeleteItem_Click() Handles BindingNavigator_FP_DeleteItem.Click
        ' A deleted line counts as a change only while the plan is not activated; the wizard is
        ' then refreshed with False rather than the True the focus handlers pass.
        If Not gFp.Fp_activated Then
            gFp.Fp_changed = True
            Financial_plan_wizard_set(False)
        End If
    End Sub


    Private Sub dgvFP_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFP.CellEndEdit
        ' Amount receives the current plan total, read from txtFp_total_value with commas stripped
        ' so Val reads it whole.
        Dim Lcl As udtLocals = Nothing, Amount As Double = 0

        Lcl.Subr = "dgvFP_CellEndEdit"

        If uOp.Event_ = "" Then uOp.Event_ = Lcl.Subr
        Amount = 0 'For use with the check of the maths

        With uOp
            .Subr = Lcl.Subr
            With gFp
                ' Any finished cell edit marks the plan as changed, whatever the column or whether
                ' the value differs.
                .Fp_changed = True
                Amount = Val(Replace(txtFp_total_value.Text, ",", ""))
            End With

            Lcl.Msg = dgvFP.Columns(dgvFP.CurrentCellAddress.X).Name
            Lcl.Msg = dgvFP.CurrentCellAddress.X
            Lcl.Msg = dgvFP.CurrentCellAddress.Y

            Select Case dgvFP.CurrentCellAddress.X
                Case FP_PaymentTypeDataGridViewTextBoxColumn.Index, FP_AmountDataGridViewTextBoxColumn.Index
                    .Subr = Lcl.Subr
                Case Else
            End Select

            With gFp
                .Fp_changed = True
            End With

            ' The wizard is refreshed after every cell edit, so its state follows the grid.
            Financial_plan_wizard_set(False)

            .Subr = "dgvFP_CellEndEdit"
            ' A DBNull value is not copied into Msg; only a non-null cell value is.
            If Not IsDBNull(dgvFP.CurrentCell.Value) Then Lcl.Msg = dgvFP.CurrentCell.Value

            If .Event_ = .Subr Then .Event_ = ""
            .Subr = ""
        End With

    End Sub

    Private Sub dgvFP_CellLeave(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFP.CellLeave

        'Using the TextBox1_Leave Handles TextBox1.Leave would prove better, but it did not work; therefore the CellLeave is used.
        With dgvFP

            ' Leaving an empty amount cell, whether DBNull or Nothing, stores 0 in it; other
            ' columns may stay empty.
            If IsDBNull(.CurrentCell.Value) Or .CurrentCell.Value Is Nothing Then 'Https://msdn.microsoft.com/en-us/library/ms379586(v=vs.80).aspx
                Select Case .CurrentCellAddress.X
                    Case FP_AmountDataGridViewTextBoxColumn.Index
                        dgvFP.CurrentCell.Value = 0
                    Case Else
                End Select
            End If

        End With
    End Sub
    Private Sub dgvFP_CellStateChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellStateChangedEventArgs) Handles dgvFP.CellStateChanged
        ' During initialisation cell state changes are ignored, so loading rows does not rewrite
        ' their values.
        If uOp.Form_initialising Then Exit Sub

        If Not IsNothing(dgvFP.CurrentCell) Then
            ' A DBNull amount becomes 0 here as well, so an amount cell that is merely selected or
            ' changes state is also filled.
            If IsDBNull(dgvFP.CurrentCell.Value) Then 'Https://msdn.microsoft.com/en-us/library/ms379586(v=vs.80).aspx
                Select Case dgvFP.CurrentCellAddress.X
                    Case FP_AmountDataGridViewTextBoxColumn.Index
                        dgvFP.CurrentCell.Value = 0
                    Case Else
                End Select
            End If
        End If
    End Sub

    Private Sub dgvFP_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvFP.CellValidating
        '--https://msdn.microsoft.com/en-us/library/system.windows.forms.datagridview.cellvalidating(v=vs.110).aspx
        '--https://msdn.microsoft.com/en-us/library/system.windows.forms.dataerror.aspx

        If Not IsNothing(dgvFP.CurrentCell) Then
            ' The stored value is checked first: a DBNull amount becomes 0 before the typed text
            ' is looked at.
            If IsDBNull(dgvFP.CurrentCell.Value) Then 'Https://msdn.microsoft.com/en-us/library/ms379586(v=vs.80).aspx
                Select Case dgvFP.CurrentCellAddress.X
                    Case FP_AmountDataGridViewTextBoxColumn.Index
                        dgvFP.CurrentCell.Value = 0
                    Case Else
                End Select
            End If
        End If

        ' FormattedValue is the text the user typed, which can be empty even when the stored value
        ' is not.
        If CStr(e.FormattedValue) = "" Then
            Select Case dgvFP.CurrentCellAddress.X
                Case FP_AmountDataGridViewTextBoxColumn.Index
                    dgvFP.CurrentCell.Value = 0
                    ' Cancel keeps focus in the amount cell and the row shows the error text, so
                    ' an amount cannot be left blank.
                    e.Cancel = True
                    dgvFP.Rows(e.RowIndex).ErrorText = "Error."
            End Select
        End If

    End Sub

    Private Sub dgvFP_GotFocus(sender As Object, e As System.EventArgs) Handles dgvFP.GotFocus
        ' A new plan being created or a form update skips this handler, as in the text box focus
        ' handlers.
        If uOp.Called_from = "btnFp_new_fp_Click" Or uOp.Form_updating Then
        Else
            ' From keeps the caller before Called_from is overwritten, so the wizard check further
            ' down still sees who moved focus here.
            Dim From As String = uOp.Called_from
            uOp.Subr = "dgvFP_GotFocus"
            If uOp.Event_ = "" Then uOp.Event_ = uOp.Subr

            ' Called_from already naming this handler means it is running already, so a nested
            ' focus event returns at once.
            If uOp.Called_from = uOp.Subr Then Exit Sub
            uOp.Called_from = uOp.Subr

            If Not IsNothing(dgvFP.CurrentCell) Then
                If IsDBNull(dgvFP.CurrentCell.Value) Or dgvFP.CurrentCell.Value Is Nothing Then 'Https://msdn.microsoft.com/en-us/library/ms379586(v=vs.80).aspx
                Else
                    ' uOp.Result takes the current cell's value only when the cell holds a value;
                    ' otherwise the previous Result stays.
                    uOp.Result = dgvFP.CurrentCell.Value
                End If
            End If

            ' The wizard only moves forward to the planning-lines step, never back.
            If gFp.Wizard_step < enumFinancial_planning_wizard_steps.S6_Financial_planning_lines Then gFp.Wizard_step = enumFinancial_planning_wizard_steps.S6_Financial_planning_lines

            ' When focus came from the wizard itself or from the plan state check, the wizard is
            ' not refreshed again.
            If From = "Financial plan wizard" Or From = "Financial plan state check" Then
            Else
                Financial_plan_wizard_set(False)
            End If

            uOp.Subr = "dgvFP_GotFocus"
            ' Called_from is cleared only if it still names this handler, leaving any other
            ' caller's marker in place.
            If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""
            If uOp.Event_ = uOp.Subr Then uOp.Event_ = ""
            uOp.Subr = ""
            Statuslabel1_set("", True)
        End If
    End Sub

    Private Sub dgvFP_KeyPress(sender As Object, kp As KeyPressEventArgs) Handles dgvFP.KeyPress
        ' With Control held, a key char matching Keys.D or Keys.Delete runs the delete-item
        ' handler and is marked handled so the grid ignores it.
        Select Case Control.ModifierKeys
            Case Keys.Control, Keys.ControlKey
                Select Case kp.KeyChar
                    Case Chr(Keys.D), Chr(Keys.Delete)
                        Stop
                        BindingNavigator_FP_DeleteItem_Click()
                        kp.Handled = True
                    Case Else
                End Select
            Case Else
        End Select
    End Sub

    Private Sub dgvFP_MouseHover(sender As Object, e As System.EventArgs) Handles dgvFP.MouseHover
        ' The help text is built line by line, each line ending with a new line.
        txtCon_help.Text = "In this grid you can edit the details of your financial plan." & vbNewLine
        txtCon_help.Text = txtCon_help.Text & "Enter a line for each item." & vbNewLine
        txtCon_help.Text = txtCon_help.Text & "Include items for each of your important expenses; and items that you're saving up for." & vbNewLine
        txtCon_help.Text = txtCon_help.Text & "The F2 key is a handy keyboard short-cut to edit a cell." & vbNewLine
    End Sub
    Private Sub dgvFP_MouseLeave(sender As Object, e As System.EventArgs) Handles dgvFP.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Public Sub dgvFP_load_refresh()
        ' Reloads the lines of the current plan: it builds the query, logs it through Sql_write,
        ' points the adapter's first command at it and fills the dataset table behind the grid.
        uOp.Subr = "dgvFP load refresh"

        With gFp.Db
            ' vbCr and vbCrLf separate the clauses, so the statement reads SELECT, then WHERE
            ' FP_Id equal to gFp.Fp_id, then ORDER BY Item_.
            .Cmd_str = "SELECT * FROM " & gTables.Financial_plan_line & vbCr 'Https://msdn.microsoft.com/en-us/library/ms131392.aspx
            .Cmd_str = .Cmd_str & "WHERE FP_Id=" & gFp.Fp_id & vbCrLf
            .Cmd_str = .Cmd_str & "ORDER BY Item_"

            Sql_write(.Cmd_str)

            ' The command collection is rebuilt and the connection set to uMemory.Conn before the
            ' first command's text is replaced, so Fill runs this query on that connection.
            Financier_Fp_lineTableAdapter.InitCommandCollection()
            Financier_Fp_lineTableAdapter.Connection = uMemory.Conn
            Financier_Fp_lineTableAdapter._commandCollection(0).CommandType = CommandType.Text

            Financier_Fp_lineTableAdapter._commandCollection(0).CommandText = .Cmd_str
            ' Fill returns the number of rows loaded. That count is kept in Rows_affected.
            ' Mono's grid breaks when rows come one by one into an empty bound list, so it is bound again after the fill.
            dgvFP.DataSource = Nothing
            .Rows_affected = Financier_Fp_lineTableAdapter.Fill(OBTELIO_memoryDataSet.Financier_Fp_line)
            dgvFP.DataSource = FinancierFplineBindingSource

            Try
                dgvFP.Refresh()
            Catch ex As Exception

                Stop
            End Try

        End With

        ' Success is set once the method gets this far; an exception from Refresh is caught above.
        uOp.Success = True

        uOp.Subr = ""
    End Sub
    Private Sub dgvFp_clear()
        ' Empties the plan lines in order: the binding source, then the dataset table, then any
        ' rows still in the grid; each step is wrapped so a failure records Error_description and
        ' the next step still runs.
        Dim Lcl As udtLocals = Nothing

        Lcl.Subr = "DataGridView_FP_Clear"

        Lcl.Step_ = "Clear FinancierFplineBindingSource"
        Try
            Lcl.Msg = dgvFP.RowCount
            FinancierFplineBindingSource.Clear()
            Lcl.Msg = dgvFP.RowCount
        Catch ex As Exception
            Lcl.Error_description = ex.Message
        End Try

        Lcl.Step_ = "Clear Financier_Fp_lineTableAdapter"
        Try
        Catch ex As Exception
            Lcl.Error_description = ex.Message
        End Try

        Lcl.Step_ = "Clear FinancierFplineBindingSource"
        Try
            FinancierFplineBindingSource.Clear()
        Catch ex As Exception
            Lcl.Error_description = ex.Message
        End Try

        Lcl.Step_ = "Clear OBTELIO_memoryDataSet.Financier_Fp_line"
        Try
            Lcl.Msg = OBTELIO_memoryDataSet.Financier_Fp_line.Rows.Count
            OBTELIO_memoryDataSet.Financier_Fp_line.Clear()
            Lcl.Msg = OBTELIO_memoryDataSet.Financier_Fp_line.Rows.Count
        Catch ex As Exception
            Lcl.Error_description = ex.Message
        End Try

        Lcl.Step_ = "Clear dgvFp"
        Lcl.Msg = dgvFP.RowCount
        ' Any edit in progress is cancelled and the selection cleared before rows are removed.
        dgvFP.CancelEdit()
        Lcl.Msg = dgvFP.RowCount
        dgvFP.ClearSelection()
        Lcl.Msg = dgvFP.RowCount
        ' Rows are removed from the top until the grid is empty or a removal fails; the failure
        ' sets Error_description, which ends the loop instead of retrying the same row.
        Do
            Try
                dgvFP.Rows.RemoveAt(0)
                Lcl.Msg = dgvFP.RowCount
            Catch ex As Exception
                Lcl.Error_description = ex.Message
            End Try
        Loop Until dgvFP.Rows.Count = 0 Or Lcl.Error_description <> ""

        Lcl.Msg = dgvFP.RowCount
        dgvFP.Refresh()

        uOp.Subr = ""
    End Sub

    Private Sub lblFp_total_MouseHover(sender As Object, e As System.EventArgs) Handles lblFp_total.MouseHover
        ' The total is explained as excluding amounts from set-asides.
        txtCon_help.Text = "The Financial Plan Total shows you the total of your financial plan for this week." & vbNewLine
        txtCon_help.Text = txtCon_help.Text & "Note that amounts from set-asides are not added into the total."
    End Sub
    Private Sub lblFp_total_MouseLeave(sender As Object, e As System.EventArgs) Handles lblFp_total.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub txtFp_total_value_MouseHover(sender As Object, e As System.EventArgs) Handles txtFp_total_value.MouseHover
        txtCon_help.Text = "The Financial Plan Total shows you the total of your financial plan for this week." & vbNewLine
        txtCon_help.Text = txtCon_help.Text & "Note that amounts from set-asides are not added into the total."
    End Sub
    Private Sub txtFp_total_value_MouseLeave(sender As Object, e As System.EventArgs) Handles txtFp_total_value.MouseLeave
        Context_sensitive_help_set()
    End Sub


    ''' <summary>
    ''' Unlike the other hover handlers here, this one and the three below carry no Handles clause;
    ''' it saves the current help text in Tag before replacing it.
    ''' </summary>
    Private Sub lblFp_diff_MouseHover(sender As Object, e As System.EventArgs)
        txtCon_help.Tag = txtCon_help.Text
        txtCon_help.Text = "If your income from last week doesn't equal your financial plan total, the difference is shown here. Add or modify lines in the grid until this figure is zero."
    End Sub
    Private Sub lblFp_diff_MouseLeave(sender As Object, e As System.EventArgs)
        Context_sensitive_help_set()
    End Sub

    Private Sub txtFp_diff_value_MouseHover(sender As Object, e As System.EventArgs)
        txtCon_help.Tag = txtCon_help.Text
        txtCon_help.Text = "If your income from last week doesn't equal your financial plan total, the difference is shown here. Add or modify lines in the grid until this figure is zero."
    End Sub
    Private Sub txtFp_diff_value_MouseLeave(sender As Object, e As System.EventArgs)
        Context_sensitive_help_set()
    End Sub

    Public Sub btnFp_save_Click(sender As System.Object, e As System.EventArgs) Handles btnFp_save.Click
        ' Save sets Event_ and Subr itself instead of claiming them only when empty, then clears
        ' both after Financial_plan_save returns.
        uOp.Event_ = "btnFp_save_Click"
        uOp.Subr = uOp.Event_

        Financial_plan_save(False)

        uOp.Subr = ""
        uOp.Event_ = ""
    End Sub

    Private Sub btnFp_save_MouseHover(sender As Object, e As System.EventArgs) Handles btnFp_save.MouseHover
        ' The hover text states that a plan can be changed after saving until it is activated,
        ' which finalises it.
        txtCon_help.Text = "You can save your changes to a financial plan at any time. You can change it later if you want to (until you activate it, then it is finalised)."
    End Sub
    Private Sub btnFp_save_MouseLeave(sender As Object, e As System.EventArgs) Handles btnFp_save.MouseLeave
        Context_sensitive_help_set()
    End Sub


    Private Sub lblFp_save_status_MouseHover(sender As Object, e As System.EventArgs) Handles lblFp_save_status.MouseHover
        txtCon_help.Text = "You can save a financial plan at any time. You can change it later if you want to (until you activate it, then it is finalised)."
    End Sub
    Private Sub lblFp_save_status_MouseLeave(sender As Object, e As System.EventArgs) Handles lblFp_save_status.MouseLeave
        Context_sensitive_help_set()
    End Sub

End Class
