Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports System.IO.Path
Imports System.Reflection.Assembly
Imports System.Threading.Thread
Imports System.Math

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes the set-aside lines add up to the bank account balance, with the "Reserve" line
    ''' absorbing any difference. For example, with balances 100 and 50, the reserve at index 1 and
    ''' an account balance of 120, the total is 150 and the difference is 30, so the reserve becomes
    ''' 20. The recursive call then finds 120 = 120 and changes nothing more.
    ''' </summary>
    Private Sub Set_Sas_total_diff()

        Dim Local As udtLocals
        Local.Subr = "Set setasides total difference"
        Local.Step_ = "Main start"

        ' The total is rebuilt from scratch on every call, including the recursive one, so it
        ' always reflects the current array.
        gSas.Sas_total = 0

        If uApp.Debug Then Local.Msg = "Number of set-asides lines is: " & UBound(gSas.Sas_balance) + 1 & "."

        For Idx As Integer = 0 To UBound(gSas.Sas_balance)
            gSas.Sas_total = gSas.Sas_total + gSas.Sas_balance(Idx)
        Next

        ' No need to log balancing change to log as it will be done by the other module

        If uApp.Debug Then Local.Msg = "Change Reserve set-aside by " & Format(gSas.Sas_total - gBas.Account_balance, uActive.Currency_format)

        ' An empty difference needs no action, so Sas_changed is left untouched and nothing is
        ' marked for saving.
        If gSas.Sas_total <> gBas.Account_balance Then
            ' Subtracting (total − balance) from the reserve line shifts the whole surplus or
            ' shortfall onto it. A negative difference raises the reserve instead.
            gSas.Sas_balance(gSas.Sas_reserve_id) = gSas.Sas_balance(gSas.Sas_reserve_id) - (gSas.Sas_total - gBas.Account_balance)
            ' The grid cell is set directly so the displayed reserve matches the array. The row
            ' index is the reserve's position in gSas.Sas_balance.
            dgvSas.Item(Sas_AmountDataGridViewColumn.Index, gSas.Sas_reserve_id).Value = gSas.Sas_balance(gSas.Sas_reserve_id)

            ' This recomputes the total with the adjusted reserve. Because the reserve took the
            ' exact difference, the inner call should find the totals equal and return without
            ' recursing again.
            Set_Sas_total_diff()
            uOp.Success = False
            If uApp.Debug Then Local.Msg = Format(gSas.Sas_total - gBas.Account_balance, uActive.Currency_format)

            If gSas.Sas_total <> gBas.Account_balance Then
                Stop
            End If
            If CDec(dgvSas.Item(Sas_AmountDataGridViewColumn.Index, gSas.Sas_reserve_id).Value) <> gSas.Sas_balance(gSas.Sas_reserve_id) Then
                Local.Msg = CDec(dgvSas.Item(Sas_AmountDataGridViewColumn.Index, gSas.Sas_reserve_id).Value) - gSas.Sas_balance(gSas.Sas_reserve_id)
Stop
                Local.Msg = CDec(dgvSas.Item(Sas_AmountDataGridViewColumn.Index, gSas.Sas_reserve_id).Value)
            End If
            ' The updated label is refreshed, and Sas_changed is set so that Set_asides_save will
            ' write the new reserve amount.
            lblSas_updated_set()
            gSas.Sas_changed = True
        End If

        ' Success_check settles Local.Success, which is then copied to the shared uOp.Success for
        ' the caller to read.
        Success_check(Local, True)
        uOp.Subr = ""
        If Local.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
Stop
        End If

    End Sub

    ''' <summary>
    ''' Saves the bank account and its set-asides when gSas.Sas_changed is set, optionally asking
    ''' first. Afterwards it reloads the set-asides from the database so the form reflects what was
    ''' stored. Every callee reports through uOp.Success; each check is followed by resetting it to
    ''' False so a stale True cannot satisfy the next check.
    ''' </summary>
    Public Sub Set_asides_save(Optional tAsk As Boolean = False)

        Dim Local As udtLocals
        ' This flag chooses between two save paths: True saves through the table adapter, False
        ' builds one SQL statement per set-aside row. It is fixed to True here.
        Dim Temp_auto_save As Boolean = True
        Local.Subr = "Set asides save"
        ' Clears any result left by an earlier operation so callers do not read it as this save's
        ' result.
        uOp.Result = Nothing

        Local.Step_ = "Main start"

        If gSas.Sas_changed Then
            If tAsk Then
                Beep()
                uDialogue.Dialogue_result = Msgbox_OBTELIO("You have made changes to the bank account balance, and-or set-asides. Do you want to save them?",
                                                       enumAlert_types.Information, enumDialogue_types.Yes_no, tabControl_main, enumDialogue_position.Top_right)
            End If

            ' With tAsk False the save goes ahead without a prompt. Otherwise it runs only when
            ' the dialogue result is OK.
            If tAsk = False Or uDialogue.Dialogue_result = DialogResult.OK Then
                Statuslabel1_set(uApp.Name_short & ": Saving set-asides...", Color.Blue, FontStyle.Regular)
                ToolStripStatusLabel2.Text = ""


                ' Commas are stripped before Val, so "1,234.50" parses as 1234.5. Val stops at the
                ' first character it cannot read, so text with other separators parses only up to
                ' that point.
                If gBas.Account_balance <> Val(Replace(txtSas_bank_account_balance.Text, ",", "")) Then
                    gBas.Account_balance = Val(Replace(txtSas_bank_account_balance.Text, ",", ""))
                    ' Rebalancing happens before the account is marked changed, so the reserve
                    ' line is adjusted to the new balance before anything is written.
                    Set_Sas_total_diff()
                    gBas.Accounts_changed = True
                End If

                ' Runs the first time the save is invoked from the load routine. It reveals the
                ' balance and set-aside controls, finds the reserve line, and forces a set-aside
                ' save. Called_from is cleared so this block runs only once.
                If uOp.Called_from = "Set asides load" Then
                    grpSas_bas.Text = "Bank account balance:"
                    txtSas_bank_account_balance.Visible = True
                    btnSas_edit_bank_account_name.Visible = True
                    lblSas_updated.Visible = True
                    grpSas.Visible = True
                    btnSas_cancel.Visible = True

                    Local.Msg = cboSas_bank_accounts.Text
                    Local.Msg = cboSas_bank_accounts.SelectedIndex
                    ' Array.IndexOf returns -1 when no line is named exactly "Reserve". That value
                    ' then reaches Set_Sas_total_diff as an array index.
                    gSas.Sas_reserve_id = Array.IndexOf(gSas.Sas_name, "Reserve")
                    If Debugger.IsAttached Then Stop
                    uOp.Called_from = ""
                    gSas.Sas_changed = True
                End If

                ' Builds the account UPDATE by string concatenation. Single quotes in the name are
                ' doubled, so Joe's becomes 'Joe''s'. The balance uses InvariantCulture so the
                ' decimal separator is "." whatever the user's locale.
                If gBas.Accounts_changed Then
                    Local.Step_ = "Update bank account"

                    uMemory.Table_name = gTables.Bank_account
                    uMemory.Cmd_str = "UPDATE " & uMemory.Table_name & " SET " & vbCr
                    uMemory.Cmd_str = uMemory.Cmd_str & "[Name]   ='" & Replace(gBas.Account_name, "'", "''") & "', " & vbCr
                    uMemory.Cmd_str = uMemory.Cmd_str & "[Balance]=" & gBas.Account_balance.ToString(InvariantCulture) & ", " & vbCr
                    uMemory.Cmd_str = uMemory.Cmd_str & "Updated  ='" & Format(Today, uApp.Sql_date_format_for_insert) & "'" & vbCr
                    uMemory.Cmd_str = uMemory.Cmd_str & "WHERE Id =" & gBas.Account_id

                    ' Database_general reports through uOp.Success. On failure the save stops at
                    ' end_without_do and leaves gBas.Accounts_changed set.
                    Database_general(uMemory)
                    If uOp.Success = False Then
Stop
                        Local.Error_count = Local.Error_count + 1
                        Local.Status = enumStatus.Failed
                        Local.Success = enumBoolean_extended.False_
                        GoTo end_without_do
                    End If
                    gBas.Accounts_changed = False
                    uOp.Success = False
                    Local.Step_ = "BAS saved"
                    Success_check(Local, False)
                    Log_write(Local, 0, False)
                    uOp.Success = False
                    ' Local.Success is reset to Null_ after logging so the set-aside step starts
                    ' from a neutral state rather than inheriting this step's outcome.
                    Local.Success = enumBoolean_extended.Null_
                    gBas.Db.Rows_affected = 0
                End If

                If gSas.Sas_changed Then
                    Local.Step_ = "Update set-asides"
                    If Temp_auto_save Then

                        ' EndEdit commits any cell still being edited in the grid into the
                        ' dataset. Without it, the table adapter's Update would not send that row.
                        FinancierSetasideBindingSource.EndEdit()
                        Try
                            ' Update returns the number of rows written. Str turns it into text
                            ' with a leading space, and Val reads it back at the check below.
                            Local.Response = Str(Financier_SetasideTableAdapter.Update(OBTELIO_memoryDataSet))
                        Catch ex As Exception
                            Local.Error_description = ex.Message
Stop
                            Local.Error_count = Local.Error_count + 1
                            Local.Status = enumStatus.Failed
                            Local.Success = enumBoolean_extended.False_
                            GoTo end_without_do
                        End Try
                        If Val(Local.Response) = 0 Then
                            Local.Msg = OBTELIO_memoryDataSet.HasChanges()
Stop
                        End If

                        ' A second UPDATE stamps the Updated date on every set-aside of this bank
                        ' account, because the adapter update only writes the edited columns.
                        uMemory.Table_name = gSas.Db.Table_name
                        uMemory.Cmd_str = "UPDATE " & uMemory.Table_name & " SET " & vbCr
                        uMemory.Cmd_str = uMemory.Cmd_str & "Updated='" & Format(Today, uApp.Sql_date_format_for_insert) & "'" & vbCr
                        uMemory.Cmd_str = uMemory.Cmd_str & "WHERE " & vbCr
                        uMemory.Cmd_str = uMemory.Cmd_str & "Bank_accountId=" & gBas.Account_id

                        Database_general(uMemory)
                        If uOp.Success = False Then
Stop
                            Local.Error_count = Local.Error_count + 1
                            Local.Status = enumStatus.Failed
                            Local.Success = enumBoolean_extended.False_
                            GoTo end_without_do
                        End If
                        uOp.Success = False
                    Else
                        Local.Msg = UBound(gSas.Sas_id)
                        ' Each set-aside index gets its own statement. Local.Msg is emptied first
                        ' because an empty value later selects INSERT.
                        For Idx As Integer = 0 To UBound(gSas.Sas_id)
                            Local.Msg = ""
                            uMemory.Table_name = gSas.Db.Table_name

                            ' A row with no name, a zero amount and no note counts as blank. Only
                            ' a blank row that already has a database Id produces a DELETE.
                            If gSas.Sas_name(Idx) = "" And gSas.Sas_balance(Idx) = 0 And gSas.Sas_note(Idx) = "" Then
                                If gSas.Sas_id(Idx) <> 0 Then
Stop
                                    uMemory.Cmd_str = "DELETE FROM " & uMemory.Table_name & " WHERE Id=" & gSas.Sas_id(Idx) & " AND Bank_accountId=" & gBas.Account_id
                                End If
                            Else
                                ' An Id of 0 means the row was never stored, so no lookup is made
                                ' and the empty Local.Msg leads to an INSERT.
                                If gSas.Sas_id(Idx) = 0 Then
                                Else
                                    Local.Msg = "SELECT Id FROM " & gSas.Db.Table_name & " WHERE Id=" & gSas.Sas_id(Idx)
                                    Local.Msg = Memory_query_one_fn(Local.Msg)
                                End If
                                ' An empty result means no row with this Id exists, so a new row
                                ' is inserted. Otherwise the existing row is updated by Id and
                                ' bank account.
                                If Local.Msg = "" Then
                                    uMemory.Cmd_str = "INSERT INTO " & uMemory.Table_name & " (Name, Amount, [Note], Updated, Bank_accountId, Reserve) VALUES (" & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & "'" & Replace(gSas.Sas_name(Idx), "'", "''") & "'," & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & gSas.Sas_balance(Idx).ToString(InvariantCulture) & "," & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & "'" & Replace(gSas.Sas_note(Idx), "'", "''") & "'," & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & "'" & Format(Today, uApp.Sql_date_format_for_insert) & "'," & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & gBas.Account_id & "," & vbCrLf
                                    ' Only the row at Sas_reserve_id is stored with Reserve true.
                                    ' When that index is -1, no row is flagged.
                                    If Idx = gSas.Sas_reserve_id Then
                                        uMemory.Cmd_str = uMemory.Cmd_str & "true)"
                                    Else
                                        uMemory.Cmd_str = uMemory.Cmd_str & "false)"
                                    End If
                                Else
                                    uMemory.Cmd_str = "UPDATE " & uMemory.Table_name & " SET " & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & "Name   ='" & Replace(gSas.Sas_name(Idx), "'", "''") & "', " & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & "Amount =" & gSas.Sas_balance(Idx).ToString(InvariantCulture) & ", " & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & "[Note] ='" & Replace(gSas.Sas_note(Idx), "'", "''") & "', " & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & "Updated='" & Format(Today, uApp.Sql_date_format_for_insert) & "'," & vbCrLf
                                    If Idx = gSas.Sas_reserve_id Then
                                        uMemory.Cmd_str = uMemory.Cmd_str & "Reserve=true" & vbCr
                                    Else
                                        uMemory.Cmd_str = uMemory.Cmd_str & "Reserve=false" & vbCr
                                    End If
                                    uMemory.Cmd_str = uMemory.Cmd_str & "WHERE" & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & "Id            =" & gSas.Sas_id(Idx) & " AND " & vbCr
                                    uMemory.Cmd_str = uMemory.Cmd_str & "Bank_accountId=" & gBas.Account_id
                                End If
                            End If
                            ' An empty command is treated as a failed save and jumps to
                            ' end_without_do before anything more is sent.
                            If uMemory.Cmd_str = "" Then
Stop
                                Local.Error_count = Local.Error_count + 1
                                Local.Status = enumStatus.Failed
                                Local.Success = enumBoolean_extended.False_
                                GoTo end_without_do
                            End If

                            Database_general(uMemory)
                            If uOp.Success = False Then
Stop
                                Local.Error_count = Local.Error_count + 1
                                Local.Status = enumStatus.Failed
                                Local.Success = enumBoolean_extended.False_
                                GoTo end_without_do
                            End If
                            uOp.Success = False

                        Next
                    End If
                    Local.Step_ = "Setasides saved"
                    Success_check(Local, False)
                    ' Clearing the flag only after all writes succeed means a failed save keeps
                    ' the changes pending, so the next save tries again.
                    gSas.Sas_changed = False
                    Log_write(Local, 0, False)
                    uOp.Success = False
                    Local.Success = enumBoolean_extended.Null_
                    Local.Step_ = "Dataset clear"
                    ' The dataset is emptied here and repopulated by Set_asides_load near the end
                    ' of this routine.
                    gSas.Db.Dataset.Clear()
                End If

                ' Local.Success is still Null_ or True_ unless a step failed. Only then is the
                ' user told the save worked.
                If Local.Success <> enumBoolean_extended.False_ Then
                    lblSas_updated_set()
                    Local.Msg = "Bank accounts and set-asides saved."
                    Speak_it(Local.Subr, Local.Msg, enumAudit.Webspeak)
                    uOp.Success = False
                    Statusbar_set("", Color.Black, FontStyle.Regular, Local.Msg, Color.Black, FontStyle.Regular)
                    ' The check order matters: step 8 is advanced to 9 before the next check, so
                    ' the Next button turns Okay in the same pass. The earlier check covers a
                    ' wizard that was already at step 9.
                    If uUser.First_run_wizard Then
                        If uUser.First_run_wizard_step = 9 Then
                            btnFirst_run_next.BackColor = uApp.Colours.Okay
                        End If
                        If uUser.First_run_wizard_step = 8 Then
                            uUser.First_run_wizard_step = 9
                        End If
                        If uUser.First_run_wizard_step = 9 Then
                            btnFirst_run_next.BackColor = uApp.Colours.Okay
                        End If
                        ' Preferences are written so the advanced wizard step is kept.
                        ' First_run_wizard_set then refreshes the wizard display.
                        uUser.Preferences_changed = True
                        Preferences_write()
                        If uOp.Success = False Then
Stop
                            Local.Error_count = Local.Error_count + 1
                            Local.Status = enumStatus.Failed
                            Local.Success = enumBoolean_extended.False_
                            GoTo end_without_do
                        End If
                        uOp.Success = False

                        First_run_wizard_set(True)
                        If uOp.Success = False Then
Stop
                            Local.Error_count = Local.Error_count + 1
                            Local.Status = enumStatus.Failed
                            Local.Success = enumBoolean_extended.False_
                            GoTo end_without_do
                        End If
                        uOp.Success = False
                        If uUser.First_run_wizard_step = 9 Then
                            btnFirst_run_next.BackColor = uApp.Colours.Okay
                        End If
                    End If
                Else
                    Statuslabel1_set("", False)
                End If
            End If
        End If

        ' Called_from is cleared inside the save branch, so this reload runs only when that branch
        ' was skipped, for example when nothing had changed or the user declined.
        If uOp.Called_from = "Set asides load" Then
            If Debugger.IsAttached Then Stop
            Bank_accounts_list_load(tabSas.Name, cboSas_bank_accounts.Text)
            If uOp.Success = False Then
Stop
                Local.Error_count = Local.Error_count + 1
                Local.Status = enumStatus.Failed
                Local.Success = enumBoolean_extended.False_
                GoTo end_without_do
            End If
            uOp.Success = False
        End If

        uOp.Subr = Local.Subr
        Local.Step_ = "This refresh is needed to handle concurrency saving error"
        ' Reloads only after a save that did not fail and while the application is not
        ' terminating.
        If uApp.Terminating = False And Local.Success <> enumBoolean_extended.False_ Then
            ' For the account named "Sample bank account" the account list is reloaded as well,
            ' keeping the combo box in step with the saved data.
            If gBas.Account_name = "Sample bank account" Then
                Local.Step_ = "Call Bank accounts list load"
                Bank_accounts_list_load(tabSas.Name, cboSas_bank_accounts.Text)
                If uOp.Success = False Then
Stop
                    Local.Error_count = Local.Error_count + 1
                    Local.Status = enumStatus.Failed
                    Local.Success = enumBoolean_extended.False_
                    GoTo end_without_do
                End If
                uOp.Success = False
            End If
            ' Reloading the set-asides refills the dataset cleared above, and is skipped during
            ' shutdown.
            If uApp.Shutdown = False Then
                Local.Step_ = "Call Set asides load"
                Set_asides_load()
                If uOp.Success = False Then
Stop
                    Local.Error_count = Local.Error_count + 1
                    Local.Status = enumStatus.Failed
                    Local.Success = enumBoolean_extended.False_
                    GoTo end_without_do
                End If
                uOp.Success = False
            End If
        End If

' Every failure path jumps here. Errors are processed, focus returns to the grid, and the shared
' uOp.Success is set from Local.Success.
end_without_do:
        ' End of routine processing
        Error_process(Local)
        dgvSas.Focus()
        Success_check(Local, True)
        uOp.Subr = ""
        Statuslabel1_set("", False)
        ' A failed save leaves uOp.Success False and shows a failure status naming this routine.
        If Local.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Statuslabel1_failed(Local.Subr)
        End If

    End Sub

End Class
