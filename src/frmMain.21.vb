' Manages the bank-account side of the set-asides tab: choosing, adding and renaming accounts,
' editing the balance, the last-updated label, and deleting or editing rows in the set-asides
' grid. These handlers coordinate through shared uOp fields. Each one claims uOp.Event_ when it is
' empty and releases it on exit. Uop.Called_from lets the account combo handler ignore changes
' that code makes. Unsaved work, flagged by gSas.Sas_changed or gBas.Accounts_changed, is saved
' through Set_asides_save before another account is loaded or the current one is renamed. After
' each called routine, uOp.Success, uOp.Event_ and uApp.Terminating are checked, and uOp.Success
' is reset to False before the next call.
Imports System.Speech.Synthesis
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.Win32
Imports System.DirectoryServices
Imports System.Management
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Code - Bank accounts"

    ''' <summary>
    ''' Runs when the account combo changes. Choosing the "Add bank account" entry prompts for a
    ''' name and inserts the account row. During wizard step 7 it also copies the sample set-asides,
    ''' then reloads the account list and set-asides. Choosing any other entry reloads the list only
    ''' if the name differs from gBas.Account_name, and always reloads the set-asides. The outcome
    ''' is published through uOp.Success at the end.
    ''' </summary>
    Private Sub cboSas_bank_accounts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSas_bank_accounts.SelectedIndexChanged
    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Dim Caller As String = uOp.Called_from
    Dim l As Integer
    Dim l_current As Integer
    Dim Name_bas_new As String
    Dim Locals As New udtLocals

        Locals.Subr = "cboSas_bank_accounts_SelectedIndexChanged"

        ' Changes made by code during a set-asides load, a rename, or this handler itself are
        ' ignored, so setting the combo text here does not re-enter.
        If uOp.Called_from = "Set asides load" Or uOp.Called_from = "btnSas_edit_bank_account_name_Click" Or uOp.Called_from = Locals.Subr Then Exit Sub

        ' Claims the event only if none is in progress; it is released at the end only when Caller
        ' was empty.
        If uOp.Event_ = "" Then uOp.Event_ = Locals.Subr

        ' Previous_name is set only after a successful switch, so a non-empty value means a later
        ' selection; the week-ending values are reset so they are worked out again for the new
        ' account.
        If Not gBas.Previous_name = "" Then
            '-- A bank account has been selected other than the initial one loaded at form-load.
            With gFp
                .Week_ending_highest = #12:00:00 AM#
                .Week_ending_last = 0
            End With
        End If

        ' Name_bas_new carries the target name through both branches and is written back into the
        ' combo at Initialisation.
        Name_bas_new = cboSas_bank_accounts.Text '-- For date validation.

        uOp.Subr = Locals.Subr
        Locals.Step_ = "Main start"

        ' Pending set-aside edits belong to the account still held in gBas, so they are saved
        ' before gBas is switched to another account.
        If gSas.Sas_changed Then
            '-- Base variables may have been changed, which if they have, need to be saved to file 'Preferences'.
            Locals.Step_ = "Call Set asides save"
            Set_asides_save(True)
            ' A call counts as failed when uOp.Success is False, the event has been cleared, or
            ' the app is terminating. The failure is recorded in Locals, and unless Continue_ is
            ' True the handler skips straight to error processing. The same pattern follows every
            ' call below.
            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Stop
                Locals.Error_count += 1
                Locals.Status = enumStatus.Failed
                Locals.Success = enumBoolean_extended.False_
                If Not Locals.Continue_ = enumBoolean_extended.True_ Then GoTo Finish_no_console_append
            End If
            ' Reset so the next call's result starts from False.
            uOp.Success = False
        End If

        uOp.Subr = Locals.Subr

        If cboSas_bank_accounts.Text = "Add bank account" Then

            txtSas_bank_account_balance.Text = ""
            lblSas_updated.Text = "Last updated: (loading)."
            ' The balance, label and grid are cleared before the prompt so nothing from the
            ' previous account shows while the new name is entered.
            dgvSas_clear()

            '-- Add a new bank account creating the table 'Bank_account' if necessary.
            uOp.Subr = Locals.Subr
            Locals.Step_ = "Add bank account"

            Locals.Response = Inputbox_OBTELIO("Please enter the name for the new bank account.", _
                                            gBas.Account_name, _
                                            Me.tabControl_main, _
                                            enumDialogue_position.Top_right)
            uOp.Subr = Locals.Subr

            ' An empty response means the dialogue was cancelled. The old name is restored and
            ' control jumps to Initialisation, skipping the insert and reloads.
            If Locals.Response = "" Then
                '-- Cancel button was pressed.
                If Debugger.IsAttached Then Stop
                Name_bas_new = gBas.Account_name '-- Restore the name so the date validation 'Restore_data_page_dates()' doesn't trigger.
                cboSas_bank_accounts.Text = gBas.Account_name
                uOp.Called_from = Locals.Subr
                GoTo Initialisation
            End If

            l_current = 0
            ' The id of the account loaded before the add is kept in l_current, because the list
            ' reload below replaces gBas.Account_id.
            l_current = gBas.Account_id '-- This is required for use in finding the record to copy. The call to 'Bank_accounts_list_load()' 
            '                           '   changes the global variable set if a new account in the table is used or created.

            gBas.Account_id = 0 '-- Trigger saving preferences.
            Name_bas_new = Locals.Response '.- New bank account name for date validation.
            gBas.Account_name = Locals.Response
            gBas.Accounts_changed = True '-- This ensures account details are saved. This should only happen if you use the box to enter a new name.
            gBas.Db.Rows_affected = 0

            Locals.Step_ = "Sql build insert"
            uMemory.Table_name = gTables.Bank_account
            ' The Bank_account field definition is built on first use only.
            If gDef_Bank_account.Length = 0 Then Memory_define_Bank_account()
            ' Field 2 takes the name, field 3 the balance and field 4 today's date. The balance
            ' stays 0 unless the wizard is at step 7, when the balance already entered is used.
            gDef_Bank_account.Field_value(2) = gBas.Account_name
            gDef_Bank_account.Field_value(3) = 0
            If uUser.First_run_wizard_step = 7 Then
                gDef_Bank_account.Field_value(3) = gBas.Account_balance
            End If
            gDef_Bank_account.Field_value(4) = Date.Today
            Sql_builder_insert(gBas.Db, gDef_Bank_account)

            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Stop
                Locals.Error_count += 1
                Locals.Status = enumStatus.Failed
                Locals.Success = enumBoolean_extended.False_
                If Not Locals.Continue_ = enumBoolean_extended.True_ Then GoTo Finish_no_console_append
            End If
            uOp.Success = False

            ' Sql_builder_insert reports "Updated" in uOp.Result when the name already exists, so
            ' the user is warned instead of getting a second account.
            If InStr(uOp.Result, "Updated") > 0 Then Statuslabel2_set("The bank account name supplied already exists.", uApp.Colours.Alert)

            Locals.Step_ = "Add bank account, '" & gBas.Account_name & "'"
            Success_check(Locals, False)
            Log_write(Locals, 0, False)
            uOp.Subr = Locals.Subr '-- Reset here 'Log_write()' changes it to 'Success_set()'.

            ' Resetting to Null_ keeps the insert's logged result from deciding the handler's
            ' final outcome.
            Locals.Success = enumBoolean_extended.Null_

            If uUser.First_run_wizard_step = 7 Then '-- Other tasks...
                '-- Set-aside tasks.

                Locals.Step_ = "Copy sample set-asides to new bank account"

                l = 0

                Locals.Step_ = "Check sample bank account id"
                ' With no account loaded before, the sample account's id is looked up by its fixed
                ' name.
                If l_current = 0 Then
                    '-- Wizard run before?
                    gBas.Db.Table_name = gBas.Default_table_name
                    gBas.Db.Rows_affected = -1
                    gBas.Db.Cmd_str = "SELECT Id FROM " & gBas.Db.Table_name & " WHERE [Name]='Sample bank account'"
                    l_current = Database_general_micro_execute(gBas.Db)
                End If

                ' Sample set-asides are only copied from the sample account, found by its fixed name;
                ' any other id is counted as a failure.
                gBas.Db.Table_name = gBas.Default_table_name
                gBas.Db.Cmd_str = "SELECT Id FROM " & gBas.Db.Table_name & " WHERE [Name]='Sample bank account'"
                If Not l_current = Database_general_micro_execute(gBas.Db) Then
                    Stop
                    Locals.Error_count += 1
                    Locals.Status = enumStatus.Failed
                    Locals.Success = enumBoolean_extended.False_
                    If Not Locals.Continue_ = enumBoolean_extended.True_ Then GoTo Finish_no_console_append
                End If

                Locals.Step_ = "Get new bank account id"

                gBas.Db.Rows_affected = -1
                gBas.Db.Table_name = gBas.Default_table_name
                ' The new account's id is looked up by name, with single quotes doubled for the
                ' SQL literal; for example, Joe's becomes 'Joe''s'.
                gBas.Db.Cmd_str = "SELECT Id FROM " & gBas.Db.Table_name & " WHERE [Name]='" & Replace(Name_bas_new, "'", "''") & "'"
                l = Database_general_micro_execute(gBas.Db)

                ' Row_being_deleted is set to -1 so no row counts as being deleted. Sas_total
                ' restarts at 0 so the loop can total the copied amounts.
                gSas.Row_being_deleted = -1
                gSas.Sas_total = 0

                ' The sample account's set-asides are loaded in Id order, and Rows_affected then
                ' holds the row count; with zero rows the copy loop does not run.
                gSas.Db.Cmd_str = "SELECT * FROM " & gSas.Db.Table_name & " WHERE Bank_accountId=" & l_current & " ORDER BY Id"
                Database_general_micro_fill(gSas.Db)

                ' Each sample row becomes an INSERT under the new id l, keeping its Name, Amount
                ' and Reserve, with a fixed note and today's date. For example, two rows of 100
                ' and 50 insert two rows and leave Sas_total at 150.
                For i As Integer = 0 To gSas.Db.Rows_affected - 1

                    gSas.Db.Cmd_str = "INSERT INTO " & gSas.Db.Table_name & " (Bank_accountId, [Name], Amount, [Note], Updated, Reserve)" & vbNewLine
                    gSas.Db.Cmd_str &= "VALUES (" & vbNewLine
                    gSas.Db.Cmd_str &= l & ", " & vbNewLine
                    gSas.Db.Cmd_str &= "'" & Replace(CStr(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Name")), "'", "''") & "'," & vbNewLine
                    gSas.Db.Cmd_str &= gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Amount") & "," & vbNewLine
                    gSas.Sas_total += gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Amount")
                    gSas.Db.Cmd_str &= "'Copied from sample set-aside.'," & vbNewLine
                    gSas.Db.Cmd_str &= "'" & Format(Date.Today, uApp.Sql_date_format_for_insert) & "'," & vbNewLine
                    ' Concatenating the Boolean puts its text form, True or False, into the
                    ' statement.
                    gSas.Db.Cmd_str &= CBool(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Reserve"))
                    gSas.Db.Cmd_str &= ")"

                    Sql_write(gSas.Db.Cmd_str)

                    gSas.Db.Cmd.CommandText = gSas.Db.Cmd_str
                    ' The connection is opened only when it is not already open, reused for every
                    ' row, and closed once after the loop.
                    If Not gSas.Db.Conn.State = ConnectionState.Open Then gSas.Db.Conn.Open()
                    gSas.Db.Cmd.ExecuteNonQuery()

                Next i

                gSas.Db.Conn.Close()
                ' The command text is cleared so a later execute cannot run the last INSERT again.
                gSas.Db.Cmd_str = Nothing
                gSas.Db.Cmd.CommandText = Nothing

                ' The wizard's Next button is enabled once the new account and its set-asides
                ' exist.
                btnFirst_run_next.BackColor = uApp.Colours.Okay
                btnFirst_run_next.Enabled = True

            End If

            Locals.Step_ = "Clear variables"
            Variable_update(True, False)

            uOp.Subr = Locals.Subr

            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Stop
                Locals.Error_count += 1
                Locals.Status = enumStatus.Failed
                Locals.Success = enumBoolean_extended.False_
                If Not Locals.Continue_ = enumBoolean_extended.True_ Then GoTo Finish_no_console_append
            End If
            uOp.Success = False

            Locals.Step_ = "Call Bank accounts list load"
            ' Loads the account list with Name_bas_new selected, which sets gBas to that account
            ' before the set-asides are loaded for it.
            Bank_accounts_list_load(tabSas.Name, Name_bas_new)

            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Stop
                Locals.Error_count += 1
                Locals.Status = enumStatus.Failed
                Locals.Success = enumBoolean_extended.False_
                If Not Locals.Continue_ = enumBoolean_extended.True_ Then GoTo Finish_no_console_append
            End If
            uOp.Success = False

            Locals.Step_ = "Call Set asides load"
            Set_asides_load()

            uOp.Subr = Locals.Subr

            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Stop
                Locals.Error_count += 1
                Locals.Status = enumStatus.Failed
                Locals.Success = enumBoolean_extended.False_
                If Not Locals.Continue_ = enumBoolean_extended.True_ Then GoTo Finish_no_console_append
            End If
            uOp.Success = False

        Else

            ' Only a different name needs the list reload; choosing the same account again reloads
            ' just its set-asides.
            If Not gBas.Account_name = Name_bas_new Then

                uOp.Subr = Locals.Subr
                ' Marking Called_from makes combo changes during the list load return at the guard
                ' instead of re-entering.
                uOp.Called_from = Locals.Subr

                Locals.Step_ = "Call Bank accounts list load"
                Bank_accounts_list_load(tabSas.Name, Name_bas_new)

                If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                    Stop
                    Locals.Error_count += 1
                    Locals.Status = enumStatus.Failed
                    Locals.Success = enumBoolean_extended.False_
                    If Not Locals.Continue_ = enumBoolean_extended.True_ Then GoTo Finish_no_console_append
                End If
                uOp.Success = False

            End If

            Locals.Step_ = "Call Set asides load"
            Set_asides_load()

            uOp.Subr = Locals.Subr

            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Stop
                Locals.Error_count += 1
                Locals.Status = enumStatus.Failed
                Locals.Success = enumBoolean_extended.False_
                If Not Locals.Continue_ = enumBoolean_extended.True_ Then GoTo Finish_no_console_append
            End If
            uOp.Success = False

        End If

' Reached after either branch and after a cancelled add; the display is refreshed from gBas.
Initialisation:

        uOp.Success = False

        ' Assigning the text with Called_from still set to this handler returns at the guard
        ' instead of re-entering.
        cboSas_bank_accounts.Text = Name_bas_new
        txtSas_bank_account_balance.Text = Format(gBas.Account_balance, uActive.Currency_format)
        lblSas_updated_set()
        ' Focusing the balance box also runs its GotFocus handler, which selects the text and,
        ' after the wizard, highlights the account group.
        txtSas_bank_account_balance.Focus()

        If uOp.Called_from = Locals.Subr Then uOp.Called_from = ""
        Locals.Msg = cboSas_bank_accounts.Items.Count
        Locals.Msg = cboSas_bank_accounts.Text

' Error jumps land here and skip the display refresh above.
Finish_no_console_append:

        Error_process(Locals)

        If uOp.Form_initialising Or uOp.Called_from = Locals.Subr Or uOp.Called_from = "Bank accounts list load" Then
            '-- Don't trample the status line if the form is loading. 'Bank_accounts_list_load()' displays a status line message as well.
        Else
            Statuslabel1_set("", False)
        End If
        Success_check(Locals, True)

        '-- Vital that this is set here, since it is not done later if a save iincludes changing just the set-asides.
        If Locals.Success = enumBoolean_extended.True_ Then gBas.Previous_name = gBas.Account_name

        ' uOp.Success mirrors the final local outcome so the code that called this handler can
        ' test it.
        If Locals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

        ' The event is released only if this handler claimed it and was not running under another
        ' caller.
        If uOp.Event_ = Locals.Subr And Caller = "" Then uOp.Event_ = ""

    End Sub

    ''' <summary>
    ''' Selecting all the text lets a typed value replace the old balance.
    ''' </summary>
    Private Sub txtSas_bank_account_balance_Click(sender As Object, e As EventArgs) Handles txtSas_bank_account_balance.Click
    '-------------------------------------------------------------------------------------------------------------------------
        txtSas_bank_account_balance.SelectAll()
    End Sub

    Private Sub txtSas_bank_account_balance_GotFocus(sender As Object, e As EventArgs) Handles txtSas_bank_account_balance.GotFocus
    '---------------------------------------------------------------------------------------------------------------------------
        txtSas_bank_account_balance.SelectAll()

        ' Before wizard step 8, the group highlight colours are left unchanged.
        If uUser.First_run_wizard_step < 8 Then Exit Sub

        grpSas_bas.ForeColor = Color.Blue
        grpSas.ForeColor = Color.Black
        lblSas_updated.ForeColor = Color.Black

    End Sub

    ''' <summary>
    ''' Enter commits the balance while focus stays in the box: the LostFocus handler is called
    ''' directly, then the text is selected again.
    ''' </summary>
    Private Sub txtSas_bank_account_balance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSas_bank_account_balance.KeyPress
    '-------------------------------------------------------------------------------------------------------------------------------------
    '-- Prevent the sound the ENTER key makes.
        If e.KeyChar = ChrW(Keys.Enter) Or _
           e.KeyChar = ChrW(Keys.Return) Then
            If Debugger.IsAttached Then Stop
            txtSas_bank_account_balance_LostFocus(Nothing, Nothing) '-- To process the new value.
            txtSas_bank_account_balance.SelectAll()
        End If

    End Sub

    ''' <summary>
    ''' Enter commits here as well. Because KeyPress may already have processed the value, the
    ''' second pass finds the balance unchanged and only reformats it. Down moves focus to the grid.
    ''' </summary>
    Private Sub txtSas_bank_account_balance_KeyUp(sender As Object, e As KeyEventArgs) Handles txtSas_bank_account_balance.KeyUp
    '-------------------------------------------------------------------------------------------------------------------------
    Dim Locals As New udtLocals
        Locals.Subr = "txtSas_bank_account_balance_KeyUp"

        uOp.Subr = Locals.Subr

        Select Case e.KeyCode
            Case Keys.Enter, Keys.Return
                txtSas_bank_account_balance_LostFocus(Nothing, Nothing) '-- To process the new value.
                txtSas_bank_account_balance.SelectAll()
            Case Keys.Down
                dgvSas.Focus()
        End Select

        uOp.Subr = Locals.Subr

        uOp.Subr = ""

    End Sub

    ''' <summary>
    ''' Parses the box with commas removed using Val, which reads leading numeric characters only;
    ''' for example, "1,234.50" gives 1234.5, "12abc" gives 12 and an empty box gives 0. A changed
    ''' value marks the account for saving and enables Save and Cancel.
    ''' </summary>
    Private Sub txtSas_bank_account_balance_LostFocus(sender As Object, e As EventArgs) Handles txtSas_bank_account_balance.LostFocus
    '--------------------------------------------------------------------------------------------------------------------------------
    Dim Locals As New udtLocals
    Dim Value As Decimal = 0
    Dim Color_ As Color

    Locals.Subr = "txtSas_bank_account_balance_LostFocus"
        If uOp.Event_ = "" Then uOp.Event_ = Locals.Subr
        If Not uUser.First_run_wizard Then grpSas_bas.ForeColor = Color.Black

        Value = Val(Replace(txtSas_bank_account_balance.Text, ",", ""))

        ' An unchanged balance leaves the flags alone; the text is still reformatted below.
        If Value = gBas.Account_balance Then
            '-- Balances are the same - no action required.
        Else

            gBas.Accounts_changed = True '-- Flag so Bank_accounts table is updated.
            gBas.Account_balance = Value '-- Flag so Preferences file is updated - needs to be done in all cases.

            Set_Sas_total_diff()

            btnSas_save.Enabled = True
            btnSas_cancel.Enabled = True

            ToolStripStatusLabel2.ForeColor = uApp.Colours.Alert

        End If

        uOp.Subr = Locals.Subr

        ' The box is always rewritten in the active currency format. If this changes the text,
        ' TextChanged fires again and enables Save and Cancel.
        txtSas_bank_account_balance.Text = Format(Val(Value), uActive.Currency_format)
        Statuslabel2_set("", Color_)
        If uOp.Event_ = Locals.Subr Then uOp.Event_ = ""

        uOp.Subr = ""

    End Sub

    ''' <summary>
    ''' The help text names the application through uApp.Name_short.
    ''' </summary>
    Private Sub txtSas_bank_account_balance_MouseHover(sender As Object, e As EventArgs) Handles txtSas_bank_account_balance.MouseHover
    '------------------------------------------------------------------------------------------------------------------------------------
        txtCon_help.Text = "This is your bank account balance. Update this figure when needed." & vbNewLine
        txtCon_help.Text &= uApp.Name_short & " can handle amounts up to 12 significant figures."

    End Sub

    Private Sub txtSas_bank_account_balance_MouseLeave(sender As Object, e As EventArgs) Handles txtSas_bank_account_balance.MouseLeave
    '-------------------------------------------------------------------------------------------------------------------------------
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Any edit made after the form has initialised, including the reformatting done in LostFocus,
    ''' enables Save and Cancel.
    ''' </summary>
    Private Sub txtSas_bank_account_balance_TextChanged(sender As Object, e As EventArgs) Handles txtSas_bank_account_balance.TextChanged
    '-------------------------------------------------------------------------------------------------------------------------------------
        If uOp.Form_initialising Then Exit Sub

        btnSas_save.Enabled = True
        btnSas_save.BackColor = uApp.Colours.Okay
        btnSas_cancel.Enabled = True
        btnSas_cancel.BackColor = uApp.Colours.Cancel

    End Sub

    ''' <summary>
    ''' Renames the current account. Pending edits are saved first, then the user is prompted with
    ''' the current name. A non-empty name that differs from the current one updates the row by id,
    ''' rewrites preferences and reloads the list with the new name selected. A cancelled or
    ''' unchanged name only returns focus to the balance.
    ''' </summary>
    Private Sub btnSas_edit_bank_account_name_Click(sender As Object, e As EventArgs) Handles btnSas_edit_bank_account_name.Click
    '------------------------------------------------------------------------------------------------------------------------------
    Dim Locals As New udtLocals
    Dim File_ As New udtFile
    Dim Name_bas As String

        Locals.Subr = "btnSas_edit_bank_account_name_Click"
        Locals.Status = enumStatus.Initiation

        ' This handler always takes the event and clears it on exit.
        uOp.Event_ = Locals.Subr

        Locals.Msg = ""

        If gSas.Sas_changed Or gBas.Accounts_changed Then
            Set_asides_save(True)
            uOp.Subr = Locals.Subr
        End If

        Locals.Status = enumStatus.Null_

        Locals.Step_ = "Main start"

        ' During the first-run wizard the prompt asks for the main account's name instead of a
        ' rename.
        If uUser.First_run_wizard Then
            Locals.Msg = "Please enter the name of your main bank account." & vbNewLine
            Locals.Msg &= "(We will set this up first. You can add more bank accounts after you complete the First Run Wizard.)"
        Else
            Locals.Msg = "Please enter the new name for this bank account."
        End If

        Locals.Response = Inputbox_OBTELIO(Locals.Msg, _
                                        cboSas_bank_accounts.Text, _
                                        Me.tabControl_main, _
                                        enumDialogue_position.Top_right)

        ' An empty response means cancel; an unchanged name needs no update.
        If Not Locals.Response = "" And Not Locals.Response = cboSas_bank_accounts.Text Then

            Name_bas = Locals.Response
            Locals.Step_ = "UPDATE"

            gBas.Db.Cmd_str = "UPDATE " & gBas.Db.Table_name & vbNewLine
            gBas.Db.Cmd_str &= "SET [Name]='" & Replace(Name_bas, "'", "''") & "', "
            gBas.Db.Cmd_str &= "Updated='" & Format(Date.Today, uApp.Sql_date_format_for_insert) & "'" & vbNewLine
            ' The row is chosen by Account_id, so the UPDATE must run before Account_id is reset
            ' below.
            gBas.Db.Cmd_str &= "WHERE Id=" & gBas.Account_id

            ' Response is reused to hold the execute result.
            Locals.Response = Database_general_micro_execute(gBas.Db)

            gBas.Account_name = Name_bas
            uUser.Preferences_changed = True
            ' Preferences are written after Account_name takes the new name.
            Preferences_write()

            uOp.Subr = Locals.Subr

            ' The combo is emptied so the list load rebuilds it from the table.
            cboSas_bank_accounts.Items.Clear() '-- Reset.

            gBas.Account_id = 0 '-- Initialise: this ensures the preferences will be saved with the new bank account name.
            gBas.Account_balance = Nothing '-- Initialise.
            gBas.Db.Rows_affected = 0

            gSas.Db.Rows_affected = 0 '-- Do this or it is out-of-sync with gBas.Db.Rows_affected if bank accounts are deleted.

            ' The list is reloaded with the new name selected, which sets gBas to that account
            ' again.
            Bank_accounts_list_load(tabSas.Name, Name_bas)
            uOp.Subr = Locals.Subr

        End If

        txtSas_bank_account_balance.Focus()

        Success_check(Locals, True)
        uOp.Subr = ""
        Statuslabel1_set("", False)
        uOp.Event_ = ""

    End Sub

    ''' <summary>
    ''' During wizard step 7 the highlight colours are left unchanged.
    ''' </summary>
    Private Sub btnSas_edit_bank_account_name_GotFocus(sender As Object, e As EventArgs) Handles btnSas_edit_bank_account_name.GotFocus
    '----------------------------------------------------------------------------------------------------------------------------------
        If uUser.First_run_wizard_step = 7 Then Exit Sub

        grpSas_bas.ForeColor = Color.Blue
        grpSas.ForeColor = Color.Black

    End Sub

    Private Sub btnSas_edit_bank_account_name_MouseHover(sender As Object, e As EventArgs) Handles btnSas_edit_bank_account_name.MouseHover
    '------------------------------------------------------------------------------------------------------------------------------------
        txtCon_help.Text = "Click this to edit the name of the bank account shown in the drop-down box."
    End Sub

    ''' <summary>
    ''' While a dialogue is open, leaving the button keeps the rename help shown instead of the
    ''' general context help.
    ''' </summary>
    Private Sub btnSas_edit_bank_account_name_MouseLeave(sender As Object, e As EventArgs) Handles btnSas_edit_bank_account_name.MouseLeave
    '-----------------------------------------------------------------------------------------------------------------------------------
        '-- Context sensitive help.

        If uDialogue.Active Then
            txtCon_help.Text = gCon_help.Sas_edit_account_name
        Else
            Context_sensitive_help_set()
        End If

    End Sub

#End Region

#Region "Code - label - lblSas_updated"

    Private Sub lblSas_updated_MouseHover(sender As Object, e As EventArgs) Handles lblSas_updated.MouseHover
    '--------------------------------------------------------------------------
        txtCon_help.Text = "This shows the date the last time a bank account balance was changed, or the set-asides in it were updated." & vbNewLine
    End Sub

    Private Sub lblSas_updated_MouseLeave(sender As Object, e As EventArgs) Handles lblSas_updated.MouseLeave
    '-----------------------------------------------------------------------------
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Shows gBas.Accounts_updated as the year, full month name, two-digit day and weekday name.
    ''' </summary>
    Public Sub lblSas_updated_set()
    '----------------------------
        lblSas_updated.Text = "Last updated: "
        lblSas_updated.Text &= Format(gBas.Accounts_updated, "yyyy MMMM dd, dddd") & "."
    End Sub

#End Region

#Region "Code - dgv - dgvSas"

    ''' <summary>
    ''' Focus on the navigator or grid moves the blue highlight from the account group to the
    ''' set-asides group.
    ''' </summary>
    Private Sub BindingNavigator_Sas_GotFocus(sender As Object, e As EventArgs) Handles BindingNavigator_Sas.GotFocus
    '----------------------------------------------------------------------------------------------------------------------------------
        grpSas_bas.ForeColor = Color.Black
        grpSas.ForeColor = Color.Blue
    End Sub

    Private Sub BindingNavigator_Sas_MouseHover(sender As Object, e As EventArgs) Handles BindingNavigator_Sas.MouseHover
    '--------------------------------------------------------------------------------------------------------------------------------------
    '-- Show help for 'Sas' BindingNavigator.

        txtCon_help.Text = "Click one of these buttons to select which set-aside you want to look at; add a new record; or delete one."
    End Sub

    Private Sub BindingNavigator_Sas_MouseLeave(sender As Object, e As EventArgs) Handles BindingNavigator_Sas.MouseLeave
    '-----------------------------------------------------------------------------------------------------------------------------------
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Records the current row in Row_being_deleted. If that row is the reserve row, pending edits
    ''' are saved and the grid edit is cancelled. Any other row just marks the set-asides as changed
    ''' so the deletion is saved later.
    ''' </summary>
    Private Sub BindingNavigator_Sas_DeleteItem_Click(sender As Object, e As EventArgs) Handles BindingNavigator_Sas_DeleteItem.Click
    '-----------------------------------------------------------------------------------------------------------------------------
    '-- Delete the current Sas data grid view record.
    Dim Color_ As Color

        '-- Call Set asides cell edit to handle essential audit actions first.

        uOp.Subr = "BindingNavigator_Sas_DeleteItem_Click"
        If uOp.Event_ = "" Then uOp.Event_ = uOp.Subr

        uOp.Called_from = uOp.Subr

        ' CurrentCellAddress.Y is the row index of the current cell, or -1 when there is none.
        gSas.Row_being_deleted = dgvSas.CurrentCellAddress.Y

        If gSas.Row_being_deleted = gSas.Sas_reserve_id Then '-- Reserve row is not being deleted. So reset the tag value to what it was.
            If gBas.Accounts_changed Or gSas.Sas_changed Then Set_asides_save(False)
            uOp.Subr = uOp.Event_
            '-- Now the deletion.
            dgvSas.CancelEdit()
        Else
            gSas.Sas_changed = True
            Statuslabel2_set("", Color_)
        End If

        If uOp.Event_ = uOp.Subr Then uOp.Event_ = ""
        uOp.Subr = ""

    End Sub

    ''' <summary>
    ''' Hands the edited cell to dgvSas_cell_edit. Subr is set again afterwards because that call
    ''' may change it, and the event check depends on it.
    ''' </summary>
    Private Sub dgvSas_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSas.CellEndEdit
    '-------------------------------------------------------------------------------------------------------
    '-- Edit the most recently edited cell.
    '-- Called from:     MAIN

        '-- Do not allow an empty cell which could be the case if 'column 0' for header and footer were in view or the horizontal scroll bar moved the column out of view.
        uOp.Subr = "dgvSas_CellEndEdit"
        If uOp.Event_ = "" Then uOp.Event_ = uOp.Subr

        dgvSas_cell_edit()

        uOp.Subr = "dgvSas_CellEndEdit"
        If uOp.Event_ = uOp.Subr Then uOp.Event_ = ""
        uOp.Subr = ""

    End Sub

    Private Sub dgvSas_GotFocus(sender As Object, e As EventArgs) Handles dgvSas.GotFocus
    '-----------------------------------------------------------------------------------------------------------------------------------

        grpSas_bas.ForeColor = Color.Black
        grpSas.ForeColor = Color.Blue

    End Sub

    ''' <summary>
    ''' Ctrl with D or Delete routes to the navigator's delete handler. Handled is set for every key
    ''' press, not only this combination.
    ''' </summary>
    Private Sub dgvSas_KeyPress(sender As Object, kp As KeyPressEventArgs) Handles dgvSas.KeyPress
    '---------------------------------------------------------------------------------------------
        Select Case Control.ModifierKeys
            Case Keys.ControlKey, Keys.Control
                Select Case kp.KeyChar
                    Case ChrW(Keys.D), ChrW(Keys.Delete)
                        '-- ctrl + D - deletes a row.
                        Stop
                        BindingNavigator_Sas_DeleteItem_Click(Nothing, Nothing)
                End Select
        End Select

        kp.Handled = True

    End Sub

    Private Sub dgvSas_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgvSas.KeyUp
    '---------------------------------------------------------------------------------------------------------
    '-- Move the focus back to the bank account balance text box if arrow up is pressed on the first row of the dataview grid.

        If dgvSas.CurrentCell.RowIndex = 0 And e.KeyCode = Keys.Up Then
            txtSas_bank_account_balance.Focus()
        End If

        ' Ctrl with D or Delete deletes the current row. The delete handler runs first so
        ' Row_being_deleted holds the row's index before the row is removed from the grid.
        If (e.Control Or e.Modifiers = Keys.Control Or e.Modifiers = Keys.ControlKey) And (e.KeyCode = Keys.D Or e.KeyCode = Keys.Delete) Then '-- delete record.
            Stop
            BindingNavigator_Sas_DeleteItem_Click(Nothing, Nothing)
            dgvSas.Rows.Remove(dgvSas.CurrentRow)
        End If

    End Sub

#End Region

End Class
