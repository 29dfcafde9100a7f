' Responds to a new week-ending choice in the financial plan combo box. It saves any pending
' edits, reads the one financial plan row for that date and the current bank account into gFp, and
' refreshes the grid, form fields and wizard state. Helpers pass results through shared state in
' uOp: each callee is expected to set uOp.Success to True, which the caller tests and then resets
' to False. uOp.Subr and uOp.Called_from are set again after each call because callees overwrite
' them. uOp.Event_ records the outermost handler, so only that handler clears it at the end.
Imports System.Management
Imports Microsoft.VisualBasic.PowerPacks
Imports sf = SharedFunctions.SharedFunctions
Imports System.Net.Mail
Imports System.Management.Instrumentation
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub cboFp_week_ending_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFp_week_ending.SelectedIndexChanged

        Dim uLoc As New udtLocals
        Dim uD As New udtDate
        Dim uF As New udtFile

        uLoc.Subr = "cboFp_week_ending_SelectedIndexChanged"
        uLoc.Status = enumStatus.Initiation

        If cboFp_week_ending.Text = "" Then Exit Sub
        ' Changing the selection from the activate button raises this event again, and that call
        ' is ignored here.
        If uOp.Called_from = "btnFp_activate_Click" Then Exit Sub

        ' Claims the event only when no outer handler owns it, so the check at the end clears
        ' Event_ only for the handler that set it.
        If uOp.Event_ = "" Then uOp.Event_ = uLoc.Subr

        ' The error trap is armed only after the early exits, so those exits leave without running
        ' any of the exit labels.
        On Error GoTo ErrorHandler
        uOp.Subr = uLoc.Subr
        uLoc.Status = enumStatus.Null_

        'Save the financial plan (if necessary) for the week ending currently selected in the combo box cboFp_week_ending: 

        uLoc.Step_ = "Main start"
        If gFp.Fp_changed Then
            uLoc.Step_ = "Call Financial plan save"
            Financial_plan_save(True)
            ' If saving opened a dialogue, loading is skipped and control jumps to OptionExit,
            ' which also bypasses Error_process.
            If uDialogue.Active Then Stop : GoTo OptionExit
        End If

        'Isolate the selected week ending for the combo box cboFp_week_ending: 
        uD.String_ = Replace(cboFp_week_ending.Text, " (Activated).", "")
        ' Stripping the suffix lets an activated entry parse as a plain date.
        Date_convert_string_to_date(uD)

        'When called from Form fill, Variable update or the variable update in this subr, then refreshing the financial plan form is not required:
        If uOp.Called_from = "Form fill" Or uOp.Called_from = "Variable update" Or uOp.Called_from = "btnFP_start_Click" Or uOp.Called_from = "cboFp_week_ending_SelectedIndexChanged" Or uOp.Called_from = "Financial plan save" Then

        Else

            'Reset and clear the form:
            uLoc.Step_ = "Clear the form"
            uOp.Called_from = uLoc.Subr
            If Not uOp.Form_initialising And Not gFp.Fp_new_fp Then

                uOp.Called_from = uLoc.Subr
                Variable_update(True, False)

                uOp.Subr = uLoc.Subr
                ' The call counts as failed if this handler lost ownership of the event, earlier
                ' errors were counted, the callee did not report success, a global error is set or
                ' the application is terminating. Otherwise Success is reset so the next callee
                ' must set it again.
                If uOp.Event_ = "" Or uLoc.Error_count > 0 Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop
                    uLoc.Error_count += 1
                    uLoc.Success = enumBoolean_extended.False_
                    GoTo ErrorExit
                Else
                    uOp.Success = False
                End If
            End If

        End If

        ' A new plan outside the first-run wizard keeps the date picker's state. Any other case
        ' hides it.
        If gFp.Fp_new_fp And Not uUser.First_run_wizard Then
            If Not DateTimePicker_FP.Visible Then
                btnFp_new_fp.Visible = True 'Allow the add new FP button to be operational, only when the DTP is not visible.
            End If
        Else
            DateTimePicker_FP.Visible = False
        End If

        'Load the financial plan for the week ending:

        'Update main form text as appropriate:
        uLoc.Step_ = "Load the financial plan for the week ending"
        grpFp.Text = "Financial Plan, week ending " & uD.String_ & ":"

        ' Income is labelled with the week before the selected week ending: the date seven days
        ' earlier, formatted as yyyy.MM.dd.
        lblFp_income.Text = "Income, week ending " & Format(DateAdd(DateInterval.Day, -7, uD.Date_), "yyyy.MM.dd") & ":"


        'Read financial plan for the selected week (if available):

        uLoc.Step_ = "Clear gFp.Db"
        Database_clear_partial(gFp.Db, True)
        uOp.Subr = uLoc.Subr

        uLoc.Step_ = "Read financial plan"

        gFp.Db.Table_name = gTables.Financial_plan
        ' The query is built as text from the parsed date and the current account id. It is
        ' expected to match at most one plan per week and account.
        gFp.Db.Cmd_str = "SELECT * FROM " & gFp.Db.Table_name & vbNewLine
        gFp.Db.Cmd_str &= "WHERE" & vbNewLine
        gFp.Db.Cmd_str &= "Date_         =" & Sql_builder_select_date_format_fn(uD.Date_) & " AND" & vbNewLine
        gFp.Db.Cmd_str &= "Bank_accountId=" & gBas.Account_id & vbNewLine

        Sql_write(gFp.Db.Cmd_str)
        gFp.Db.Data_adapter = New OleDbDataAdapter(gFp.Db.Cmd_str, gFp.Db.Conn)

        uLoc.Step_ = "Dataset clear"
        gFp.Db.Dataset.Clear()
        uLoc.Step_ = "Dataset fill"
        ' While Fill runs, uF.Open_file names the table being read. It is cleared straight after
        ' Fill returns.
        uF.Open_file = gFp.Db.Table_name
        gFp.Db.Rows_affected = gFp.Db.Data_adapter.Fill(gFp.Db.Dataset, gFp.Db.Table_name)
        uF.Open_file = ""

        uLoc.Step_ = "Dataset read"
        ' Zero rows means no plan is saved for this week. One row loads that plan. More than one
        ' row is handled as an error.
        Select Case gFp.Db.Rows_affected
            Case 0
                ' Called_from briefly names this subroutine during the status bar call and is
                ' cleared afterwards.
                uOp.Called_from = uOp.Subr
                Statusbar_set("", Color.Black, FontStyle.Regular, "New Financial Plan.", Color.Black, FontStyle.Regular)
                uOp.Subr = uLoc.Subr
                uOp.Called_from = ""
                ' A new plan's lines are kept in the grid. Otherwise the line table is emptied so
                ' no lines from the previous week remain.
                If Not gFp.Fp_new_fp Then
                    Me.OBTELIO_memoryDataSet.Financier_Fp_line.Clear()
                End If

            Case 1
                If Not IsDBNull(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Id")) Then _
                        gFp.Fp_id = gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Id")

                If Not IsDBNull(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Date_")) Then _
                        gFp.Fp_date = gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Date_")

                ' Money fields are rounded to two places with the default banker's rounding, so a
                ' stored 12.345 becomes 12.34 and 12.355 becomes 12.36. Null columns leave the
                ' previous gFp values in place.
                If Not IsDBNull(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Bank_balance")) Then _
                    gFp.Fp_bank_balance = Math.Round(CDec(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Bank_balance")), 2)

                If Not IsDBNull(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Income")) Then _
                    gFp.Fp_income = Math.Round(CDec(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Income")), 2)

                If Not IsDBNull(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("AccRec")) Then _
                    gFp.Fp_accrec = Math.Round(CDec(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("AccRec")), 2)

                If Not IsDBNull(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("AccPay")) Then _
                    gFp.Fp_accpay = Math.Round(CDec(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("AccPay")), 2)

                If Not IsDBNull(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Total")) Then _
                    gFp.Fp_total = Math.Round(CDec(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Total")), 2)

                If Not IsDBNull(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Activated")) Then _
                        gFp.Fp_activated = gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Activated")

                ' Tracks the latest plan date loaded so far.
                If gFp.Week_ending_highest < gFp.Fp_date Then gFp.Week_ending_highest = gFp.Fp_date

                ' Stores the combo box index, not the date.
                gFp.Week_ending_last = cboFp_week_ending.SelectedIndex

                'Fill the DGV:

                uOp.Called_from = uOp.Subr
                uLoc.Step_ = "Call dgvFP load refresh"
                ' The grid is refreshed before Form_fill runs, and each call is checked with the
                ' same success test.
                dgvFP_load_refresh()
                uOp.Subr = uLoc.Subr
                If uOp.Event_ = "" Or uLoc.Error_count > 0 Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop
                    uLoc.Error_count += 1
                    uLoc.Status = enumStatus.Failed
                    uLoc.Success = enumBoolean_extended.False_
                    GoTo ErrorExit
                Else
                    uOp.Success = False
                End If

                uLoc.Step_ = "Call Form fill"
                Form_fill(False)

                uOp.Subr = uLoc.Subr
                If uOp.Event_ = "" Or uLoc.Error_count > 0 Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop
                    uLoc.Error_count += 1
                    uLoc.Status = enumStatus.Failed
                    uLoc.Success = enumBoolean_extended.False_
                    GoTo ErrorExit
                Else
                    uOp.Success = False
                End If

            Case Else
                ' The row count is kept in uLoc.Msg for error reporting.
                uLoc.Msg = gFp.Db.Rows_affected
                Stop
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                GoTo ErrorExit
        End Select

' Both the zero-row and one-row cases fall through to here and set the wizard state from the
' new-plan flag.
ProgramExit:


        uOp.Called_from = uLoc.Subr
        uLoc.Step_ = "Call Financial plan wizard"
        Financial_plan_wizard_set(gFp.Fp_new_fp)

        uOp.Subr = uLoc.Subr
        ' Unlike the earlier checks, this test ignores Error_count. The save button is disabled
        ' only on success, because the loaded plan has no unsaved edits.
        If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
            Stop
            uLoc.Error_count += 1
            uLoc.Status = enumStatus.Failed
            uLoc.Success = enumBoolean_extended.False_
        Else
            uOp.Success = False
            btnFp_save.Enabled = False
        End If

ErrorExit:
        ' The normal path also falls through to here, so Error_process runs on every path except
        ' the early exits and the dialogue exit.
        Error_process(uLoc)

ErrorHandler:
        If Err.Number <> 0 Then
            Error_captured(uLoc, False)
            If uApp.Terminating = 0 Then
                ' If the error number recorded in uLoc is 0, the error is cleared and execution
                ' resumes at the statement after the one that failed.
                Select Case uLoc.Error_number
                    Case 0
                        Error_clear(uLoc, False)
                        Resume Next
                End Select

                Error_captured(uLoc, True)
                Error_display(uLoc)
            End If
        End If

OptionExit:
        ' Releases Called_from only when it still names this subroutine.
        If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""
        Success_check(uLoc, True)

ExitSub:
        uOp.Subr = ""
        ' The local result is passed back through uOp.Success for whichever handler called this
        ' one.
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False : Stop
        End If
        If uOp.Event_ = uLoc.Subr Then uOp.Event_ = ""
    End Sub


End Class
