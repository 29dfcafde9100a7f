' Starts a new weekly financial plan for the selected bank account and handles the focus, hover
' and leave events of the plan's entry fields. The start handler moves the chosen date forward to
' a Sunday and saves the plan through Financial_plan_save. If no plan existed and the user's
' preference asks for it, it copies the header totals and the lines of the most recent other plan.
' It then refills the week-ending combo and sets the wizard controls. The handlers coordinate
' through the shared uOp record: Subr, Event_, Called_from, Form_updating and Success tell a
' handler whether to act. Success is reset to False after each checked call, so each callee must
' set it True for the next check to pass.
Imports System.Data.OleDb
Imports Financier.Constants
Imports Financier.frmMain
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub btnFp_start_Click(sender As Object, e As EventArgs) Handles btnFp_start.Click

        ' u holds this handler's name, current step and error count. Every exit path passes it to
        ' ERROR_PROCESS and Success_check at the end.
        Dim u As New udtLocals With {.Subr = "btnFP_start_Click"}
        Dim Fp_copied As Boolean = False
        ' Claiming uOp.Event_ here matters later, because the copy branch stops if Event_ is empty
        ' after tDb_point_to_uMemory_fn.
        uOp.Event_ = u.Subr
        u.Error_count = 0
        uOp.Subr = u.Subr
        uOp.Called_from = u.Subr

        '                              sets variables
        '------------------------------------------------
        u.Step_ = "Main start"
        ' Fp_changed and Fp_new_fp are raised before the save, so Financial_plan_save works on
        ' this picked date as a new plan.
        With gFp
            .Fp_date = DateTimePicker_FP.Value.Date
            .Fp_changed = True
            .Fp_new_fp = True
        End With

        '19/11/2017
        While Weekday(gFp.Fp_date) <> vbSunday
            ' Weekday uses Sunday as day 1, so the loop advances one day at a time until it
            ' reaches Sunday. A Wednesday moves forward four days, and a date already on Sunday is
            ' left unchanged.
            gFp.Fp_date = DateAdd(DateInterval.Day, 1, gFp.Fp_date)
        End While

        '------------------------------------------------------------------------------
        '                             save the measly data from this form

        uOp.Called_from = u.Subr
        ' Form_updating stays True while the save and the form updates run. While it is True, the
        ' GotFocus and LostFocus handlers below do nothing, so moving focus cannot rewrite gFp
        ' mid-save.
        uOp.Form_updating = True
        u.Step_ = "Call Financial plan save"

        ' Financial_plan_save is called with False; uOp.Success afterwards decides whether any
        ' copy or form refresh happens. On failure only the error counters are set, and control
        ' falls to Error__.
        Financial_plan_save(False)

        uOp.Subr = u.Subr
        If Not uOp.Success Then
            Stop
            u.Error_count += 1
            u.Status = enumStatus.Failed
            u.Success = enumBoolean_extended.False_
        Else
            uOp.Success = False

            '------------------------------------------------------------------------------
            '                             if there are previous week entries, 
            '                             copy the basic details from the current financial plan
            '                             but not the transactions
            '                             variables

            gFp.Fp_new_fp = True
            ' Resetting the week-ending markers makes the combo refill below recompute them for
            ' the new plan.
            gFp.Week_ending_highest = Nothing
            gFp.Week_ending_last = 0

            ' A plan that already existed is kept as saved; nothing is copied into it.
            If gFp.Fp_exists Then
                '                 already an existing Fp, do nothing
            Else
                ' Copying runs only when the user's setting is exactly True_ of the extended
                ' boolean. Any other value skips straight to setting the combo text.
                If gUser.New_fp_copy_from_previous = enumBoolean_extended.True_ Then

                    '                   if there are previous week entries, copy the basic details from the last 
                    '                   financial plan, but not the transactions.

                    Dim db As New udtDatabase_oledb
                    Dim Reserve_present As Boolean = False

                    Dim Copied_from_fp As Integer = 0
                    Dim Copied_from_date_ As Date = Nothing

                    u.Step_ = "Copy previous financial plan"
                    uMemory.Table_name = gTables.Financial_plan
                    ' The query returns the latest plan for this bank account by Date_, excluding
                    ' the row with the current plan's Id, so the plan just saved is never its own
                    ' source.
                    uMemory.Cmd_str = "SELECT TOP 1 * FROM " & uMemory.Table_name & " WHERE" & vbNewLine
                    uMemory.Cmd_str &= "    Bank_accountId=" & gBas.Account_id & vbNewLine
                    uMemory.Cmd_str &= "AND Id<>" & gFp.Fp_id & vbNewLine
                    uMemory.Cmd_str &= "ORDER BY Date_ DESC"

                    Database_general(uMemory)
                    If Not uOp.Success Then
                        Stop
                        u.Error_count += 1
                        u.Status = enumStatus.Failed
                        u.Success = enumBoolean_extended.False_
                        GoTo Error__
                    Else
                        ' When the query returns no row, there is no earlier plan. Nothing is
                        ' copied, and control drops to the combo text assignment after the branch.
                        uOp.Success = False
                        '           get hold of the second most recent financial plan
                        '           ------------------------------------------------
                        If uMemory.Rows_affected = 0 Then
                        Else
                            '                 do an update- no insert necessary. Keep the same FP Id number.
                            uMemory.Table_name = gTables.Financial_plan
                            ' The source Id and date are kept: the Id selects the lines to copy,
                            ' and the date is written into the reserve line's note.
                            Copied_from_fp = uMemory.Dataset.Tables(uMemory.Table_name).Rows(0)("Id")
                            Copied_from_date_ = uMemory.Dataset.Tables(uMemory.Table_name).Rows(0)("Date_")

                            '                 status         0  fp rows
                            '                 bank account   N  fp rows
                            '                 balance        0  fp rows
                            '                 income         0  fp rows
                            '                 accrec         0  fp row only
                            '                 accpay         0  fp row only
                            '                 total          0  fp row only

                            uMemory.Cmd_str = "UPDATE " & uMemory.Table_name & " SET" & vbNewLine
                            ' The current plan row (WHERE Id = gFp.Fp_id) is updated, not
                            ' inserted. It gets the Sunday-adjusted date plus the source row's
                            ' account, balance, income, AccRec, AccPay and Total.
                            uMemory.Cmd_str &= "Date_         ='" & Format(gFp.Fp_date, uApp.Sql_date_format_for_insert) & "'," & vbCr
                            uMemory.Cmd_str &= "Bank_accountId=" & CStr(uMemory.Dataset.Tables(uMemory.Table_name).Rows(0).Item("Bank_accountId")) & "," & vbCr
                            ' InvariantCulture keeps a period as the decimal mark in the SQL text.
                            ' A balance of 1234.5 is written as 1234.5, not 1234,5, under a
                            ' comma-decimal locale.
                            uMemory.Cmd_str &= "Bank_balance  =" & Convert.ToString(uMemory.Dataset.Tables(uMemory.Table_name).Rows(0).Item("Bank_balance"), Globalization.CultureInfo.InvariantCulture) & "," & vbCr
                            uMemory.Cmd_str &= "Income        =" & Convert.ToString(uMemory.Dataset.Tables(uMemory.Table_name).Rows(0).Item("Income"), Globalization.CultureInfo.InvariantCulture) & "," & vbCr
                            uMemory.Cmd_str &= "AccRec        =" & Convert.ToString(uMemory.Dataset.Tables(uMemory.Table_name).Rows(0).Item("AccRec"), Globalization.CultureInfo.InvariantCulture) & "," & vbCr
                            uMemory.Cmd_str &= "AccPay        =" & Convert.ToString(uMemory.Dataset.Tables(uMemory.Table_name).Rows(0).Item("AccPay"), Globalization.CultureInfo.InvariantCulture) & "," & vbCr
                            uMemory.Cmd_str &= "Total         =" & Convert.ToString(uMemory.Dataset.Tables(uMemory.Table_name).Rows(0).Item("Total"), Globalization.CultureInfo.InvariantCulture) & vbCr
                            uMemory.Cmd_str &= "WHERE Id      =" & gFp.Fp_id

                            Database_general(uMemory)

                            uOp.Subr = u.Subr

                            If Not uOp.Success Then
                                Stop
                                u.Error_count += 1
                                u.Status = enumStatus.Failed
                                u.Success = enumBoolean_extended.False_
                                GoTo Error__
                            Else
                                uOp.Success = False

                                u.Step_ = "Copy previous financial plan lines"
                                ' Switching Table_name matters because the row lookups below index
                                ' Dataset.Tables by this name. After this select the same uMemory
                                ' holds the source plan's lines.
                                uMemory.Table_name = gTables.Financial_plan_line
                                uMemory.Cmd_str = "SELECT * FROM " & uMemory.Table_name & " WHERE FP_Id=" & Copied_from_fp

                                Database_general(uMemory)

                                uOp.Subr = u.Subr

                                If Not uOp.Success Then
                                    Stop
                                    u.Error_count += 1
                                    u.Status = enumStatus.Failed
                                    u.Success = enumBoolean_extended.False_
                                    GoTo Error__
                                Else
                                    uOp.Success = False

                                    ' db is the separate record used for the inserts, so uMemory's
                                    ' dataset of source lines stays readable inside the loop.
                                    tDb_point_to_uMemory_fn(db)

                                    ' Besides the usual success check, the loop is refused while
                                    ' the application is terminating or if Event_ has been
                                    ' cleared.
                                    If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                                        Stop
                                        u.Error_count += 1
                                        u.Status = enumStatus.Failed
                                        u.Success = enumBoolean_extended.False_
                                        GoTo Error__
                                    Else
                                        uOp.Success = False
                                        uOp.Subr = u.Subr

                                        ' Each source row is read by position up to Rows_affected.
                                        ' Item_ is written as i + 1, so skipped rows leave gaps.
                                        ' For example, with three rows where the middle one has no
                                        ' Actual_Amount, the new items are numbered 1 and 3.
                                        For i As Integer = 0 To (uMemory.Rows_affected - 1)

                                            ' Rows whose Actual_Amount is DBNull are not copied at
                                            ' all.
                                            If IsDBNull(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Actual_Amount")) Then
                                                '           cuts out empty Financial_plan_line lines. These may occur during interrupted financial plan sequences.
                                            Else
                                                uOp.Success = False
                                                If uApp.Debug Then u.Msg = uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Actual_Amount")

                                                ' db is reused for every row, so the command text is
                                                ' rebuilt from empty on each pass.
                                                db.Cmd_str = ""

                                                u.Step_ = "Sql build insert"
                                                db.Table_name = gTables.Financial_plan_line
                                                ' The VALUES list that follows must stay in this
                                                ' column order: plan Id, item number, creditor,
                                                ' description, payment type, amount, note.
                                                db.Cmd_str = "INSERT INTO " & db.Table_name & " (FP_Id, Item_, Creditor, Description, Payment_Type, Actual_Amount, Note_)" & vbNewLine
                                                db.Cmd_str &= "VALUES (" & vbCr
                                                ' New lines belong to the current plan's Id, not to
                                                ' Copied_from_fp.
                                                db.Cmd_str &= db.Indent & gFp.Fp_id & "," & vbCr
                                                db.Cmd_str &= db.Indent & i + 1 & "," & vbCr

                                                ' A null Creditor becomes an empty string literal;
                                                ' otherwise single quotes are doubled so the text
                                                ' stays one SQL string.
                                                If IsDBNull(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Creditor")) Then
                                                    db.Cmd_str &= db.Indent & "''," & vbCr
                                                Else
                                                    db.Cmd_str &= db.Indent & "'" & Replace(CStr(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Creditor")), "'", "''") & "'," & vbCr
                                                End If

                                                ' Unlike Creditor, Description and Payment_Type pass
                                                ' straight through CStr, so each copied row needs
                                                ' non-null values in both.
                                                db.Cmd_str &= db.Indent & "'" & Replace(CStr(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Description")), "'", "''") & "'," & vbCr
                                                db.Cmd_str &= db.Indent & "'" & Replace(CStr(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Payment_Type")), "'", "''") & "'," & vbCr


                                                If IsDBNull(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Actual_Amount")) Then
                                                    db.Cmd_str &= db.Indent & "0," & vbCr
                                                Else
                                                    ' The amount uses InvariantCulture for the same
                                                    ' decimal-mark reason as the header update.
                                                    db.Cmd_str &= db.Indent & Convert.ToString(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Actual_Amount"), Globalization.CultureInfo.InvariantCulture) & "," & vbCr
                                                End If

                                                ' A line described exactly "Reserve" marks the
                                                ' reserve as present, so no second reserve line is
                                                ' added after the loop. Its note gets special
                                                ' handling.
                                                If CStr(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Description")) = "Reserve" Then
                                                    '           just ignore the description if it is the reserve line 
                                                    '           (since the user could have changed it)
                                                    Reserve_present = True
                                                    If IsDBNull(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Note_")) Then
                                                        ' For the reserve line, a null note, an empty note,
                                                        ' the standard automatic text or an earlier "copied
                                                        ' from" note is replaced by a new note. That note
                                                        ' names the source plan's date in yyyy.MM.dd form.
                                                        ' Any other user note is kept, with quotes doubled.
                                                        db.Cmd_str &= db.Indent & "'Financial plan copied from f.p. " & Format(Copied_from_date_, "yyyy.MM.dd") & ".'" & vbCr
                                                    Else
                                                        If CStr(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Note_")) = "" Or
                                                                CStr(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Note_")) = gStandard_texts.Automatically_added Then
                                                            db.Cmd_str &= db.Indent & "'Financial plan copied from f.p. " & Format(Copied_from_date_, "yyyy.MM.dd") & ".'" & vbCr
                                                        Else
                                                            If InStr(CStr(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Note_")), "Financial plan copied from f.p.") > 0 Then
                                                                db.Cmd_str &= db.Indent & "'Financial plan copied from f.p. " & Format(Copied_from_date_, "yyyy.MM.dd") & ".'" & vbCr
                                                            Else
                                                                db.Cmd_str &= db.Indent & "'" & Replace(CStr(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Note_")), "'", "''") & "'" & vbCr
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    ' Notes on ordinary lines are copied as they are; a
                                                    ' null note becomes an empty string.
                                                    If IsDBNull(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Note_")) Then
                                                        db.Cmd_str &= db.Indent & "''" & vbCr
                                                    Else
                                                        db.Cmd_str &= db.Indent & "'" & Replace(CStr(uMemory.Dataset.Tables(uMemory.Table_name).Rows(i)("Note_")), "'", "''") & "'" & vbCr
                                                    End If
                                                End If

                                                db.Cmd_str &= ")"

                                                ' One INSERT runs per copied line, and the first
                                                ' failure jumps to Error__. Lines already inserted
                                                ' before that failure stay in the table.
                                                Database_general(db)

                                                uOp.Subr = u.Subr

                                                If Not uOp.Success Then
                                                    Stop
                                                    u.Error_count += 1
                                                    u.Status = enumStatus.Failed
                                                    u.Success = enumBoolean_extended.False_
                                                    GoTo Error__
                                                End If

                                            End If

                                        Next i
                                        uOp.Success = False
                                        '                   if there was no reserve line present, insert it here
                                        '                   ---------------------------------------------------------------
                                        If Not Reserve_present Then

                                            ' Financial_plan_line_reserve_check is called only
                                            ' when no copied line was the reserve.
                                            Financial_plan_line_reserve_check()

                                            uOp.Subr = u.Subr
                                            If Not uOp.Success Then
                                                Stop
                                                u.Error_count += 1
                                                u.Status = enumStatus.Failed
                                                u.Success = enumBoolean_extended.False_
                                                GoTo Error__
                                            Else
                                                uOp.Success = False
                                            End If

                                        End If

                                        ' Fp_copied later picks the blue status message. The jump
                                        ' to Finished skips the combo text assignment, which only
                                        ' the non-copy path performs.
                                        Fp_copied = True
                                        GoTo Finished

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            End If
            '                              ------------------------------------------------
            '                              end, copy previous financial plan, if required


            '------------------------------------------------------------------------------
            '                                 set form fields
            '------------------------------------------------------------------------------

            '                                 copy the previous week ending field into the available box
            '------------------------------------------------------------------------------

            cboFp_week_ending.Text = Format(gFp.Fp_date, "yyyy.MM.dd")

            ' The non-copy path reaches the combo refill by falling through.
            uOp.Subr = u.Subr

' Both paths meet here: the copy path by GoTo, the others by falling through. The combo is
' refilled whichever way the plan was set up.
Finished:
            '------------------------------------------------------------------------------
            '                                 fill combo box
            '-----------------------------------------------------------------------------

            u.Step_ = "Call cboFP week ending fill"

            cboFp_week_ending_fill(True)

            uOp.Subr = u.Subr
            If Not uOp.Success Then
                Stop
                u.Error_count += 1
                u.Status = enumStatus.Failed
                u.Success = enumBoolean_extended.False_
            Else
                uOp.Success = False
                '------------------------------------------------------------------------------
                '                                 set up form boolean variables
                '------------------------------------------------------------------------------

                gFp.Fp_new_fp = False

                u.Step_ = "Call Fp new fp set form elements"
                '------------------------------------------------------------------------------
                '                                 set the form elements and
                '------------------------------------------------------------------------------

                Financial_plan_new_fp_set_form_elements(u.Subr)

                uOp.Subr = u.Subr
                If Not uOp.Success Then
                    Stop
                    u.Error_count += 1
                    u.Status = enumStatus.Failed
                    u.Success = enumBoolean_extended.False_
                Else
                    uOp.Success = False
                    '------------------------------------------------------------------------------
                    '                                 set variables
                    '------------------------------------------------------------------------------

                    gFp.Fp_new_fp = True
                    ' The blue message appears only when lines were actually copied in this run.
                    If Fp_copied Then
                        Statuslabel2_set("This financial plan was copied from previous.", Color.Blue)
                    End If
                End If

            End If

        End If

' Error__ is reached by the failure jumps and also by normal fall-through, so the form reset below
' runs after every outcome.
Error__:
        ' ERROR_PROCESS receives u with whatever error count and status the earlier steps left in
        ' it.
        ERROR_PROCESS(u)

        '------------------------------------------------------------------------------
        '                               set form objects
        '------------------------------------------------------------------------------

        btnFp_new_fp.Enabled = True
        btnFp_new_fp.Visible = True
        lblFP_Choose_existing.Visible = True
        btnFp_start.Visible = False
        DateTimePicker_FP.Visible = False
        cboFp_week_ending.Visible = True

        ' Both plan flags end up False here, whatever the earlier steps set.
        gFp.Fp_exists = False
        gFp.Fp_new_fp = False
        '     format tab
        '    -------------------
        gFp.Wizard_step = enumFinancial_planning_wizard_steps.S2_Bank_account_balance
        Financial_plan_wizard_set(True)

        txtFp_bank_account_balance.Focus()

        Success_check(u, True)

        Statuslabel1_set("", False)

        ' Clearing Subr and Event_ releases ownership, so later handlers that test Event_ = "" can
        ' claim it.
        uOp.Subr = ""
        uOp.Event_ = ""

    End Sub

    Private Sub btnFP_start_MouseHover(sender As Object, e As EventArgs) Handles btnFp_start.MouseHover

        txtCon_help.Text = "Click the Start button when you're ready to start a financial btnFp_startis date."

    End Sub

    Private Sub btnFP_start_MouseLeave(sender As Object, e As EventArgs) Handles btnFp_start.MouseLeave

        Context_sensitive_help_set()

    End Sub

    Private Sub grpFP_MouseHover(sender As Object, e As EventArgs) Handles grpFp.MouseHover

        txtCon_help.Text = "This section shows the details of the current financial plan, for this bank account, for this week." & vbNewLine
        txtCon_help.Text &= "That means, where and how you will spend or save money earned last week." & vbNewLine

    End Sub

    Private Sub grpFP_MouseLeave(sender As Object, e As EventArgs) Handles grpFp.MouseLeave

        Context_sensitive_help_set()

    End Sub

    Private Sub lblFP_Bank_account_balance_MouseHover(sender As Object, e As EventArgs) Handles lblFp_bank_account_balance.MouseHover

        ' Tag keeps the help text that was showing before this hover replaced it.
        txtCon_help.Tag = txtCon_help.Text

        ' Fp_activated chooses between a read-only "this shows" wording and an "enter" wording.
        If gFp.Fp_activated Then
            txtCon_help.Text = "This shows the current bank account balance."
        Else
            txtCon_help.Text = "Select the bank account balance to enter the bank account balance."
        End If

    End Sub

    Private Sub lblFp_Bank_account_balance_MouseLeave(sender As Object, e As EventArgs) Handles lblFp_bank_account_balance.MouseLeave

        Context_sensitive_help_set()

    End Sub

    Private Sub txtFp_bank_account_balance_GotFocus(sender As Object, e As EventArgs) Handles txtFp_bank_account_balance.GotFocus

        Dim defaultColor As Color

        ' Nothing happens while a save is updating the form or the new-plan button is driving
        ' focus. A disabled box also returns early.
        If uOp.Called_from = "btnFp_new_fp_Click" Or uOp.Form_updating Then
        Else
            If Not txtFp_bank_account_balance.Enabled Then
                Exit Sub
            End If
            uOp.Subr = "txtFp_bank_account_balance_GotFocus"
            ' Event_ is taken only if no outer event owns it, and released only if it still holds
            ' this name, so an enclosing event keeps its claim.
            If uOp.Event_ = "" Then uOp.Event_ = "txtFp_bank_account_balance_GotFocus"

            txtFp_bank_account_balance.BackColor = uApp.Colours.Highlight

            gFp.Wizard_step = enumFinancial_planning_wizard_steps.S2_Bank_account_balance

            ' The wizard is refreshed unless the save routine or form initialisation caused the
            ' focus change.
            If uOp.Called_from <> "Financial plan save" And Not uOp.Form_initialising Then
                Financial_plan_wizard_set(True)
            End If

            uOp.Subr = "txtFp_bank_account_balance_GotFocus"

            txtFp_bank_account_balance.SelectAll()

            uOp.Success = False
            If uOp.Event_ = uOp.Subr Then uOp.Event_ = ""
            uOp.Subr = ""

        End If

    End Sub

    Private Sub txtFp_bank_account_balance_LostFocus(sender As Object, e As EventArgs) Handles txtFp_bank_account_balance.LostFocus

        Dim defaultColor As Color
        ' The text is processed only when the user has actually left the box, not during form
        ' initialisation or updates.
        If uOp.Form_initialising Or uOp.Form_updating Then
        Else
            If uOp.Called_from = "btnFp_new_fp_Click" Then
                Exit Sub
            End If

            uOp.Subr = "txt_FP_bank_account_balance_LostFocus"
            If uOp.Event_ = "" Then uOp.Event_ = uOp.Subr

            uOp.Result = txtFp_bank_account_balance.Text

            ' Commas are stripped before Val, because Val stops at the first character it cannot
            ' read as a number. "1,234.50" becomes "1234.50", which parses as 1234.5; without the
            ' strip it would read as 1.
            txtFp_bank_account_balance.Text = Replace(txtFp_bank_account_balance.Text, ",", "")

            '----------------------------------------------------------------------------------
            '        set global variables
            If Val(txtFp_bank_account_balance.Text) <> gFp.Fp_bank_balance Then
                gFp.Fp_bank_balance = Val(txtFp_bank_account_balance.Text)
                gFp.Fp_changed = True
                Statuslabel2_set("", defaultColor)
            End If

            ' The box is rewritten in the active currency format, so the next LostFocus strips the
            ' commas again before comparing.
            txtFp_bank_account_balance.Text = Format(Val(txtFp_bank_account_balance.Text), uActive.Currency_format)
            txtFp_bank_account_balance.BackColor = SystemColors.Window

            uOp.Result = ""

            If uOp.Event_ = uOp.Subr Then uOp.Event_ = ""
            uOp.Subr = ""

        End If

    End Sub

    Private Sub txtFp_bank_account_balance_MouseHover(sender As Object, e As EventArgs) Handles txtFp_bank_account_balance.MouseHover

        txtCon_help.Tag = txtCon_help.Text
        txtCon_help.Text = "Enter the current cash balance for this bank account."

    End Sub

    Private Sub txtFp_bank_account_balance_MouseLeave(sender As Object, e As EventArgs) Handles txtFp_bank_account_balance.MouseLeave

        Context_sensitive_help_set()

    End Sub

    Private Sub lblFp_income_MouseHover(sender As Object, e As EventArgs) Handles lblFp_income.MouseHover

        txtCon_help.Tag = txtCon_help.Text

        If gFp.Fp_activated Then
            txtCon_help.Text = "This shows the total income from the week before this f.p."
        Else
            txtCon_help.Text = "Enter the total income from the previous week."
        End If

    End Sub

    Private Sub lblFp_income_MouseLeave(sender As Object, e As EventArgs) Handles lblFp_income.MouseLeave

        Context_sensitive_help_set()

    End Sub

    Private Sub txtFp_income_GotFocus(sender As Object, e As EventArgs) Handles txtFp_income.GotFocus

        Dim defaultColor As Color

        ' Same guard as the balance box, except this handler has no Enabled check.
        If uOp.Called_from = "btnFp_new_fp_Click" Or uOp.Form_updating Then
        Else
            uOp.Subr = "txtFp_income_GotFocus"

            If uOp.Event_ = "" Then uOp.Event_ = uOp.Subr

            txtFp_income.BackColor = uApp.Colours.Highlight

            gFp.Wizard_step = enumFinancial_planning_wizard_steps.S3_Income

            ' The wizard moves to the income step unless the form is still initialising.
            If Not uOp.Form_initialising Then Financial_plan_wizard_set(True)

            uOp.Subr = "txtFp_income_GotFocus"
            txtFp_income.SelectAll()

            If uOp.Event_ = uOp.Subr Then uOp.Event_ = ""
            uOp.Subr = ""

        End If

    End Sub

    Private Sub txtFp_income_LostFocus(sender As Object, e As EventArgs) Handles txtFp_income.LostFocus

        Dim defaultColor As Color

        ' App-wide initialisation is also excluded here, in addition to the form-level flags.
        If uApp.Initialising Or uOp.Form_initialising Or uOp.Form_updating Then
        Else
            If uOp.Called_from = "btnFp_new_fp_Click" Then
                Exit Sub
            End If

            uOp.Subr = "txtFp_income_LostFocus"

            If uOp.Event_ = "" Then uOp.Event_ = uOp.Subr

            txtFp_income.Text = Replace(txtFp_income.Text, ",", "")   '        remove thousands separators

            ' The difference is rounded to 2 decimals before the comparison, so a change under
            ' half a cent is ignored. With 100.004 stored and "100" typed, the difference of 0.004
            ' rounds to 0 and gFp is left unchanged.
            If Math.Round((Val(txtFp_income.Text) - gFp.Fp_income), 2) <> 0 Then
                gFp.Fp_income = Val(txtFp_income.Text)
                gFp.Fp_changed = True
                Statuslabel2_set("", defaultColor)
            End If

            '        format
            txtFp_income.Text = Format(Val(txtFp_income.Text), uActive.Currency_format)
            txtFp_income.BackColor = SystemColors.Window
            If uOp.Event_ = uOp.Subr Then uOp.Event_ = ""
            uOp.Subr = ""

        End If

    End Sub

    Private Sub txtFp_income_MouseHover(sender As Object, e As EventArgs) Handles txtFp_income.MouseHover

        txtCon_help.Tag = txtCon_help.Text
        ' The same wording choice as the income label, driven by whether the plan is activated.
        If gFp.Fp_activated Then
            txtCon_help.Text = "This shows the total income from the week before this f.p."
        Else
            txtCon_help.Text = "Enter the total income from the previous week."
        End If

        txtCon_help.Tag = txtCon_help.Text

    End Sub

    Private Sub txtFp_income_MouseLeave(sender As Object, e As EventArgs) Handles txtFp_income.MouseLeave

        Context_sensitive_help_set()

    End Sub

    Private Sub lblFp_accrec_MouseHover(sender As Object, e As EventArgs) Handles lblFp_accrec.MouseHover

        txtCon_help.Tag = txtCon_help.Text

        ' Fp_activated switches between describing the stored receivables figure and asking for
        ' it.
        If gFp.Fp_activated Then
            txtCon_help.Text = "This shows the total amount of money owed to you then."
        Else
            txtCon_help.Text = "Enter the total amount of money owed to you."
        End If

    End Sub

    Private Sub lblFp_accrec_MouseLeave(sender As Object, e As EventArgs) Handles lblFp_accrec.MouseLeave

        Context_sensitive_help_set()

    End Sub

End Class
