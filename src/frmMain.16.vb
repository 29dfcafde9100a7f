' Handles the financial plan tab's activation and cancel buttons, plus the hover help and font
' zoom for nearby controls. Activation reads the plan grid row by row. For each set-aside or
' from-set-aside line it finds the matching set-aside record for the current bank account, then
' either inserts it or adds the signed amount to its stored total. It then flags and saves the
' plan as activated, relabels the plan's entry in the week-ending list and moves the wizard on.
' State passes through shared globals (gFp, uOp, uMemory, uApp), and after each database or save
' call the code reads uOp.Success and uError before it goes on.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Management
Imports System.Media
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.VisualBasic.Devices
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Logging
Imports Financier.Declarations
Imports Financier.Declarations_common
Imports Financier.Kernel_common
Imports Financier.Database_common

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any failed lookup, insert or update jumps straight to Catch_exit, which skips setting the
    ''' activated flag and the final save. Set-aside rows already changed by earlier grid rows in
    ''' the same run keep their new amounts.
    ''' </summary>
    Private Sub btnFp_activate_Click(sender As System.Object, e As System.EventArgs) Handles btnFp_activate.Click
        'Activate the financial plan so it will be a historical record.

        Dim Locals As New udtLocals
        ' Becomes True after any successful set-aside insert or update, and at the end adds
        ' "Set-asides were updated." to the spoken and status messages.
        Dim Set_aside_change_made As Boolean = False
        Dim i As Integer = 0

        With Locals
            .Subr = "btnFp_activate_Click"
            uOp.Event_ = .Subr
            .Msg = ""
            uOp.Called_from = .Subr
            ' gFp.Fp_line is used as a holder for one grid row at a time, and its fields are
            ' filled below.
            gFp.Fp_line = Nothing

            .Step_ = "Main start"
            If Not gFp.Fp_okay_to_activate Then Stop

            If gFp.Fp_changed Then Financial_plan_save() 'save any last changes; do it here so that the data grid value changed event doesn't trigger before the financial plan updates are committed

            uOp.Called_from = .Subr
            ' An already activated plan counts as a failure and falls through to Catch_exit
            ' without touching set-asides or the save.
            If gFp.Fp_activated Then
                Stop
                .Error_count += 1
                .Status = enumStatus.Failed
                .Success = enumBoolean_extended.False_
            Else
                .Step_ = "Update set-asides with values to set-aside, and from set-asides"
                Statuslabel1_set("Activating Financial Plan...", True)
                Me.Refresh()

                If uApp.Debug Then
                    .Msg = "DataGridView_FP.Rows.Count: " & dgvFP.Rows.Count & "."
                End If
                ' An empty grid skips the set-aside pass but still activates and saves the plan
                ' below.
                If dgvFP.Rows.Count > 0 Then
                    For i = 0 To dgvFP.Rows.Count - 1
                        .Step_ = "Update set-asides loop"
                        .Msg = ""
                        ' Clears the holder for each row, so a column that is DBNull here leaves
                        ' its field empty or zero rather than keeping the previous row's value.
                        gFp.Fp_line = Nothing
                        Dim Setaside_amount As Double = 0

                        .Step_ = "Check that the f.p. line description and amount are valid"
                        'Catch errors caused by a blank last row
                        Try
                            If uApp.Debug Then .Msg = IsDBNull(dgvFP.Item(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value)
                        Catch ex As Exception
                            Exit For
                        End Try
                        ' An empty description ends the whole loop, not just this row, so no rows
                        ' after it are applied.
                        If IsDBNull(dgvFP.Item(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value) Then
                            Stop
                            Exit For
                        End If
                        If uApp.Debug Then .Msg = IsDBNull(dgvFP.Item(FP_AmountDataGridViewTextBoxColumn.Index, i).Value)

                        ' The description is already known to be non-null here, so this only skips
                        ' rows with an empty amount. For example, description "Car" with no amount
                        ' is passed over and the loop goes on to the next row.
                        If IsDBNull(dgvFP.Item(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value) Or _
                        IsDBNull(dgvFP.Item(FP_AmountDataGridViewTextBoxColumn.Index, i).Value) Then
                            'Don't process
                            'blank last row
                        Else
                            If uApp.Debug Then
                                Try
                                    If uApp.Debug Then
                                        .Msg = dgvFP.Item(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value.GetType.ToString
                                    End If
                                Catch ex As Exception
                                    .Error_description = ex.Message
                                End Try
                                Try
                                    If uApp.Debug Then
                                        .Msg = dgvFP.Item(FP_AmountDataGridViewTextBoxColumn.Index, i).Value.GetType.ToString
                                    End If
                                Catch ex As Exception
                                    .Error_description = ex.Message
                                End Try
                            End If

                            ' Id and Number are copied with no DBNull check, unlike the columns
                            ' below.
                            gFp.Fp_line.Id = dgvFP.Item(FP_IdDataGridViewTextBoxColumn.Index, i).Value
                            gFp.Fp_line.Number = dgvFP.Item(FP_Item_DataGridViewTextBoxColumn.Index, i).Value
                            If Not IsDBNull(dgvFP.Item(FP_CreditorDataGridViewTextBoxColumn.Index, i).Value) Then _
                             gFp.Fp_line.Creditor = dgvFP.Item(FP_CreditorDataGridViewTextBoxColumn.Index, i).Value
                            If Not IsDBNull(dgvFP.Item(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value) Then _
                             gFp.Fp_line.Description = dgvFP.Item(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value

                            If IsDBNull(dgvFP.Item(FP_PaymentTypeDataGridViewTextBoxColumn.Index, i).Value) Then
                                Stop
                            Else
                                gFp.Fp_line.Payment_type = dgvFP.Item(FP_PaymentTypeDataGridViewTextBoxColumn.Index, i).Value
                            End If

                            ' Math.Round uses banker's rounding to two places, so 7.125 becomes
                            ' 7.12 rather than 7.13.
                            If Not IsDBNull(dgvFP.Item(FP_AmountDataGridViewTextBoxColumn.Index, i).Value) Then _
                             gFp.Fp_line.Amount = Math.Round(CDbl(dgvFP.Item(FP_AmountDataGridViewTextBoxColumn.Index, i).Value), 2)

                            ' A line with no creditor, description, payment type or amount changes
                            ' nothing, whichever branch is taken.
                            If gFp.Fp_line.Creditor = "" And _
                             gFp.Fp_line.Description = "" And _
                             gFp.Fp_line.Payment_type = "" And _
                             gFp.Fp_line.Amount = 0 Then
                                If i = dgvFP.Rows.Count Then
                                    'last row: do nothing
                                Else
                                    'blank row
                                End If

                            ElseIf gFp.Fp_line.Payment_type = "Set-aside" Or _
                             gFp.Fp_line.Payment_type = "From set-aside" Then
                                ' The match is case-insensitive and anywhere in the text, so
                                ' "Emergency Reserve" becomes "Reserve". The lookup and update sit
                                ' in the Else branch, so a reserve line only has its description
                                ' renamed here and the set-aside table is left as it is.
                                If InStr(LCase(gFp.Fp_line.Description), "reserve") > 0 Then
                                    'Fix the description so its data retrieval will work
                                    gFp.Fp_line.Description = "Reserve"

                                Else
                                    ' Any of the three spellings, in any case, maps to one
                                    ' set-aside name; for example "Back-Bill March" becomes
                                    ' "Backbills".
                                    If InStr(LCase(gFp.Fp_line.Description), "backbill") > 0 Or _
                                     InStr(LCase(gFp.Fp_line.Description), "back-bill") > 0 Or _
                                     InStr(LCase(gFp.Fp_line.Description), "back bill") > 0 Then
                                        'Fix the description so its data retrieval will work
                                        gFp.Fp_line.Description = "Backbills"
                                    End If

                                    .Step_ = "Setaside: check if setaside '" & gFp.Fp_line.Description & "' exits"
                                    uMemory.Table_name = gTables.Setaside
                                    ' Single quotes in the name are doubled so the name stays one
                                    ' SQL string literal. The account id is joined in as a bare
                                    ' number.
                                    uMemory.Cmd_str = "SELECT [Name], [Amount] FROM " & uMemory.Table_name & " WHERE" & vbCr
                                    uMemory.Cmd_str &= " Bank_accountId=" & gBas.Account_id & " AND" & vbCr
                                    uMemory.Cmd_str &= "[Name]         ='" & Replace(gFp.Fp_line.Description, "'", "''") & "'"

                                    ' The number of matches comes back in uMemory.Rows_affected,
                                    ' and a single match is read from uMemory.Dataset under the
                                    ' set-aside table's name.
                                    Database_general(uMemory)

                                    uOp.Subr = .Subr
                                    ' uOp.Event_ was set to this handler's name at entry. An empty
                                    ' event, a failed call, a nonzero error number or a
                                    ' terminating application each count as failure.
                                    If uOp.Event_ = "" Or _
                                     Not uOp.Success Or _
                                     uError.Number <> 0 Or _
                                     uApp.Terminating > 0 Then
                                        Stop
                                        .Error_count += 1
                                        .Status = enumStatus.Failed
                                        uOp.Success = False
                                        GoTo Catch_exit 'Get out since there's been an error in the function call
                                    Else
                                        ' Success is reset after every passed check, so the next
                                        ' call's check sees only that call's result.
                                        uOp.Success = False
                                        .Msg = ""

                                        ' Zero matches creates the set-aside, one match adds to
                                        ' it, and more than one, meaning duplicate names on this
                                        ' account, is treated as an error.
                                        Select Case uMemory.Rows_affected
                                            Case 0:
                                                ' Spending from a set-aside is stored as a negative
                                                ' amount, so a 50.00 "From set-aside" line with no
                                                ' existing record inserts -50.
                                                If gFp.Fp_line.Payment_type = "From set-aside" Then
                                                    gFp.Fp_line.Amount = -gFp.Fp_line.Amount
                                                End If
                                                uMemory.Table_name = gTables.Setaside
                                                uMemory.Cmd_str = "INSERT INTO " & uMemory.Table_name & vbCr
                                                uMemory.Cmd_str &= "(Bank_accountId, Name, Amount, [Note], Updated) VALUES (" & vbCr
                                                uMemory.Cmd_str &= gBas.Account_id & "," & vbCr
                                                uMemory.Cmd_str &= "'" & Replace(gFp.Fp_line.Description, "'", "''") & "'," & vbCr
                                                ' The invariant culture keeps a "." decimal point in
                                                ' the SQL whatever the Windows locale, so 12.5 is
                                                ' written as 12.5 and not 12,5.
                                                uMemory.Cmd_str &= gFp.Fp_line.Amount.ToString(Globalization.CultureInfo.InvariantCulture) & "," & vbCr
                                                uMemory.Cmd_str &= "'Created by F.P. activation.'," & vbCr
                                                ' Updated is stamped with today's date in the
                                                ' application's SQL insert format.
                                                uMemory.Cmd_str &= "'" & Strings.Format(Date.Today, uApp.Sql_date_format_for_insert) & "'" & vbCr
                                                uMemory.Cmd_str &= ")"

                                                Database_general(uMemory)

                                                uOp.Subr = .Subr
                                                If Not uOp.Success Then
                                                    Stop
                                                    .Error_count += 1
                                                    .Status = enumStatus.Failed
                                                    uOp.Success = False
                                                    GoTo Catch_exit 'Get out since there's been an error in the function call
                                                Else
                                                    Set_aside_change_made = True
                                                    .Msg = ""
                                                    uOp.Success = False
                                                End If

                                            Case 1:
                                                .Step_ = "Update set-aside"
                                                If gFp.Fp_line.Payment_type = "From set-aside" Then
                                                    gFp.Fp_line.Amount = -gFp.Fp_line.Amount
                                                End If
                                                ' A DBNull stored amount counts as zero. Worked
                                                ' numbers: a stored 200 with a 50 set-aside line
                                                ' becomes 250, and a stored 200 with a 30
                                                ' from-set-aside line becomes 170.
                                                If Not IsDBNull(uMemory.Dataset.Tables(gTables.Setaside).Rows(0).Item("Amount")) Then _
                                                 Setaside_amount = Math.Round(CDbl(uMemory.Dataset.Tables(gTables.Setaside).Rows(0).Item("Amount")), 2)

                                                uMemory.Cmd_str = "UPDATE " & gTables.Setaside & " SET" & vbCr
                                                uMemory.Cmd_str &= "Amount =" & (Setaside_amount + gFp.Fp_line.Amount).ToString(Globalization.CultureInfo.InvariantCulture) & ", " & vbCr
                                                uMemory.Cmd_str &= "Updated='" & Strings.Format(Date.Today, uApp.Sql_date_format_for_insert) & "' " & vbCr
                                                uMemory.Cmd_str &= "WHERE" & vbCr
                                                uMemory.Cmd_str &= "Bank_accountId=" & gBas.Account_id & " AND" & vbCr
                                                uMemory.Cmd_str &= "Name          ='" & Replace(gFp.Fp_line.Description, "'", "''") & "'"

                                                Database_general(uMemory)

                                                uOp.Subr = .Subr
                                                If Not uOp.Success Then
                                                    Stop
                                                    .Error_count += 1
                                                    .Status = enumStatus.Failed
                                                    .Success = enumBoolean_extended.False_
                                                    GoTo Catch_exit 'Get out since there's been an error in the function call
                                                Else
                                                    Set_aside_change_made = True
                                                    uOp.Success = False
                                                End If

                                            ' The match count is kept in the message before the
                                            ' error exit.
                                            Case Else:
                                                .Msg = uMemory.Rows_affected
                                                Stop
                                                .Error_count += 1
                                                .Status = enumStatus.Failed
                                                .Success = enumBoolean_extended.False_

                                                GoTo Catch_exit 'Get out since there's been an error in the function call
                                        End Select
                                    End If
                                End If
                            End If
                        End If

                    Next i
' Reached when the loop runs to its end or leaves by Exit For, but not by the GoTo jumps, which go
' to Catch_exit.
Catch_Error:
                    Error_clear(Locals)
                End If

                ' The plan is flagged activated and changed before Financial_plan_save, so the
                ' save runs after all set-aside updates in this pass.
                gFp.Fp_activated = True
                gFp.Fp_changed = True

                Financial_plan_save()

                uOp.Subr = .Subr
                ' The same four-way failure check as the set-aside lookup, now applied to the
                ' save.
                If uOp.Event_ = "" Or _
                 Not uOp.Success Or _
                 uError.Number <> 0 Or _
                 uApp.Terminating > 0 Then
                    Stop
                    .Error_count += 1
                    .Status = enumStatus.Failed
                    .Success = enumBoolean_extended.False_
                Else
                    uOp.Success = False
                    uOp.Called_from = .Subr
                    ' The message briefly holds the current week-ending text while that entry is
                    ' removed and put back with an "(Activated)." suffix; for example "Week 12"
                    ' becomes "Week 12 (Activated).".
                    .Msg = cboFp_week_ending.Text
                    cboFp_week_ending.Items.Remove(cboFp_week_ending.Text)
                    ' Where the entry goes back after removal: with 5 items (4 after removal) and
                    ' Week_ending_last = 2, it is inserted at index 2. With Week_ending_last = 6,
                    ' 4 < 6 so it is appended at index 4. With -1 it is also appended.
                    If cboFp_week_ending.Items.Count < gFp.Week_ending_last Then
                        cboFp_week_ending.Items.Add(.Msg & " (Activated).")
                        cboFp_week_ending.SelectedIndex = cboFp_week_ending.Items.Count - 1
                    ElseIf gFp.Week_ending_last = -1 Then
                        cboFp_week_ending.Items.Add(.Msg & " (Activated).")
                        cboFp_week_ending.SelectedIndex = cboFp_week_ending.Items.Count - 1
                    Else
                        cboFp_week_ending.Items.Insert(gFp.Week_ending_last, .Msg & " (Activated).")
                        cboFp_week_ending.SelectedIndex = gFp.Week_ending_last
                    End If
                    ' The selection is then set again: Week_ending_last if it is a valid index,
                    ' otherwise the last item.
                    If gFp.Week_ending_last > -1 And gFp.Week_ending_last < cboFp_week_ending.Items.Count Then
                        cboFp_week_ending.SelectedIndex = gFp.Week_ending_last
                    Else
                        cboFp_week_ending.SelectedIndex = cboFp_week_ending.Items.Count - 1
                    End If

                    uOp.Subr = .Subr
                    ' Called_from is cleared only if this handler still owns it, and a value set
                    ' by another caller is left in place.
                    If uOp.Called_from = .Subr Then
                        uOp.Called_from = ""
                    End If

                    .Step_ = "Financial plan activated"
                    Success_check(Locals)
                    Log_write(Locals)
                    Speak_it(.Subr, "Financial plan saved and activated")
                    ' After the success is logged, the result is set to Null_ ahead of the final
                    ' Success_check at Catch_exit.
                    .Success = enumBoolean_extended.Null_

                    .Step_ = "Set financial plan wizard"
                    ' Moves the wizard to its activation step and flags the user's preferences as
                    ' changed before the wizard is redrawn.
                    gFp.Wizard_step = enumFinancial_planning_wizard_steps.S7_Activate

                    uUser.Preferences_changed = True
                    uOp.Called_from = uOp.Subr
                    Financial_plan_wizard_set()

                    If Set_aside_change_made Then
                        .Msg = "Set-asides were updated."
                        Speak_it(.Subr, .Msg, uUser.Speech)
                        uOp.Subr = .Subr
                    End If
                    .Msg = "Financial plan activated. " & .Msg
                    Statuslabel2_set(.Msg)
                    If gFp.Fp_activated Then
                        btnFp_new_fp.Focus()
                    Else
                        dgvFP.Focus()
                    End If
                End If
            End If

' Both the normal path and every GoTo end here, so the status label and the shared Subr and Event_
' values are always reset before the handler returns.
Catch_exit:
            Error_process(Locals)
            Success_check(Locals, True)

            uOp.Subr = ""
            Statuslabel1_set("", False)
            uOp.Event_ = ""
        End With
    End Sub

    ''' <summary>
    ''' The help text lists what activation means and warns that an activated plan can no longer be
    ''' changed; the leave handler restores the default help.
    ''' </summary>
    Private Sub btnFp_activate_MouseHover(sender As Object, e As EventArgs) Handles btnFp_activate.MouseHover
        'Show context-sensitive help
        txtCon_help.Text = "Once you are happy with your financial plan, activate it. This means: " & vbNewLine
        txtCon_help.Text &= "- Spending the money allocated for spending; " & vbNewLine
        txtCon_help.Text &= "- Setting aside the money towards the items that you're saving up for." & vbNewLine
        txtCon_help.Text &= "- Any spending from set-asides." & vbNewLine
        txtCon_help.Text &= "Make these changes in the physical universe and with your bank." & vbNewLine
        txtCon_help.Text &= "Once a financial plan is activated, it can't be changed; so that it remains a record of what occured in the physical universe."
    End Sub
    Private Sub btnFp_activate_MouseLeave(sender As Object, e As EventArgs) Handles btnFp_activate.MouseLeave
        'Show context-sensitive help
        Context_sensitive_help_set()
    End Sub
    ''' <summary>
    ''' Shows a shorter form of the activate button's help, without the warning.
    ''' </summary>
    Private Sub lblFp_activation_status_MouseHover(sender As Object, e As EventArgs) Handles lblFp_activation_status.MouseHover
        'Show context-sensitive help
        txtCon_help.Text = "Once you are happy with your financial plan, activate it. This means: " & vbNewLine
        txtCon_help.Text &= "- Spending the money allocated for spending; " & vbNewLine
        txtCon_help.Text &= "- Setting aside the money towards the items that you're saving up for." & vbNewLine
        txtCon_help.Text &= "- Any spending from set-asides."
    End Sub
    Private Sub lblFp_activation_status_MouseLeave(sender As Object, e As EventArgs) Handles lblFp_activation_status.MouseLeave
        'Show context-sensitive help
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Runs the cancel handler on the release of any key while the button has focus, and unlike the
    ''' click handler it does not set uOp.Event_.
    ''' </summary>
    Private Sub btnFp_cancel_KeyUp(sender As Object, e As KeyEventArgs) Handles btnFp_cancel.KeyUp
        'Cancel any changes to this financial plan and let the user load another financial plan to review
        btnFp_cancel_handler()
    End Sub
    Private Sub btnFp_cancel_Click(sender As Object, e As EventArgs) Handles btnFp_cancel.Click
        'Cancel any changes to this financial plan and let the user load another financial plan to review
        uOp.Event_ = "btnFp_cancel_Click"
        btnFp_cancel_handler()
        uOp.Event_ = ""
    End Sub
    Private Sub btnFp_cancel_MouseHover(sender As Object, e As EventArgs) Handles btnFp_cancel.MouseHover
        'Show context-sensitive help
        txtCon_help.Text = "Click me if you don't like this financial plan, and want to throw away any changes."
    End Sub
    Private Sub btnFp_cancel_MouseLeave(sender As Object, e As EventArgs) Handles btnFp_cancel.MouseLeave
        'Show context-sensitive help
        Context_sensitive_help_set()
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then clears the new-plan flag and reloads the week-ending list so
    ''' another plan can be picked.
    ''' </summary>
    Private Sub btnFp_cancel_handler()
        'Cancel any changes to this financial plan and let the user load another financial plan to review
        Dim Locals As New udtLocals

        With Locals
            .Subr = "btnFp_cancel handler"
            uOp.Subr = .Subr

            uDialogue.Dialogue_result = Msgbox_OBTELIO("You selected Cancel; do you want to cancel changes to this financial plan?", _
             enumAlert_types.Information, _
             enumDialogue_types.Yes_no, _
             tabControl_main, _
             enumDialogue_position.Top_right)
            ' Only an OK result from Msgbox_OBTELIO discards the changes; any other result leaves
            ' the plan and the list untouched.
            If uDialogue.Dialogue_result = Windows.Forms.DialogResult.OK Then
                gFp.Fp_new_fp = False
                Variable_update(True, False) 'Flag that we are loading a financial plan.
                uOp.Subr = .Subr
                ' The Subr is set again after each call, since the called routines can overwrite
                ' the shared uOp.Subr.
                cboFp_week_ending_fill(False)
                uOp.Subr = .Subr
                Statuslabel2_set("")
            End If
        End With


        ' Cleared whether or not the user confirmed.
        uOp.Subr = ""
    End Sub
    ''' <summary>
    ''' The help text includes the application's short name from uApp.
    ''' </summary>
    Private Sub txtFp_recommendations_MouseHover(sender As Object, e As EventArgs) Handles txtFp_recommendations.MouseHover
        'Show context-sensitive help
        txtCon_help.Text = "The Recommendations text box shows more detailed recommendations, based on your settings, such as if you selected to use " & _
        uApp.Name_short & " as for personal use, or for small business use; and customised to your current financial plan."

    End Sub
    Private Sub txtFp_recommendations_MouseLeave(sender As Object, e As EventArgs) Handles txtFp_recommendations.MouseLeave
        'Show context-sensitive help
        Context_sensitive_help_set()
    End Sub
    ''' <summary>
    ''' Each Ctrl+wheel notch moves the size by one point, using the sign of Delta, and Int
    ''' truncates the result. For example, 9.75 scrolled up gives 10.75, truncated to 10, and
    ''' scrolled down gives 8.75, truncated to 8. A size that reaches 0 makes the Font constructor
    ''' throw, and the empty Catch swallows that.
    ''' </summary>
    Private Sub txtFp_recommendations__MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles txtFp_recommendations.MouseWheel
        'Increase or decrease the font size
        If (System.Windows.Forms.Control.ModifierKeys = Windows.Forms.Keys.Control) Then
            Try
                'This works for windows, but not setting a global text box font in Me_shown
                txtFp_recommendations.Font = New Font(txtFp_recommendations.Font.Name, Int(txtFp_recommendations.Font.Size + Math.Sign(e.Delta)))

            Catch ex As Exception
                'errors when ctrl-wheel spun too fast; and then forever
            End Try
        End If
    End Sub

End Class
