' Saves a weekly financial plan and its lines, builds the plan's recommendation text, and prepares
' the set-asides tab and its hover help. The save works in stages. It looks for a header row for
' the current bank account by Id or date. With no match it inserts a header and then reads back
' its Id; with one match it updates that header. It then stamps that Id and a running item number
' onto each grid line and writes the lines through the table adapter. State is shared through the
' globals gFp, gBas, uMemory and uOp, and callers read the overall outcome from uOp.Success.
Imports System.Data.OleDb
Imports System.Windows.Forms.ProgressBar

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Inserts or updates the plan header, then saves the changed lines. uOp.Success is True
	''' afterwards only when uL.Success ends as True_. The duplicate-date case skips Error_process
	''' and the line save.
	''' </summary>
	Public Sub Financial_plan_save_upsert()
		Dim i As Integer
		Dim oRow As OBTELIO_memoryDataSet.Financier_Fp_lineRow
		Dim sActualColour As System.Drawing.Color
		Dim uFile As udtFile = Nothing
		Dim uL As New udtLocals

		' uL collects the routine name, current step and message that Error_process and Log_write
		' use at exit. Step_ is set before each stage so a logged failure shows where the save
		' stopped.
		uL.Subr = "Financial plan upsert"
		uL.Msg = cboFp_week_ending.Text
		uL.Step_ = "Main start"

		uL.Step_ = "Clear gFp.Db"
		Database_clear_partial(gFp.Db, True)
		uL.Step_ = "Check if financial plan exists"
		' The lookup is always limited to the current account. For example, Account_id 3 with
		' Fp_id 0 gives "SELECT * FROM <table> WHERE Bank_accountId=3 AND Date_=<formatted date>".
		gFp.Db.Table_name = gTables.Financial_plan
		gFp.Db.Cmd_str = "SELECT * FROM " & gFp.Db.Table_name & " WHERE" & vbCr
		gFp.Db.Cmd_str &= "Bank_accountId=" & CStr(gBas.Account_id) & " AND" & vbCr
		' A known Id takes precedence over the date. A date equal to #1/1/1904# is treated as no
		' date, so with neither an Id nor a date there is nothing to match and the save fails.
		If gFp.Fp_id <> 0 Then
			gFp.Db.Cmd_str &= "Id=" & CStr(gFp.Fp_id)
		ElseIf gFp.Fp_date <> #1/1/1904# Then
			gFp.Db.Cmd_str &= "Date_=" & Sql_builder_select_date_format_fn(gFp.Fp_date)
		Else
			Debugger.Break()

			uL.Error_count += 1
			uL.Status = enumStatus.Failed
			uL.Success = enumBoolean_extended.False_

			If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo Exit_sub
		End If
		Sql_write(gFp.Db.Cmd_str)

		gFp.Db.Data_adapter = New OleDbDataAdapter(gFp.Db.Cmd_str, gFp.Db.Conn)

		uL.Step_ = "Dataset fill"

		uFile.Open_file = gFp.Db.Table_name
		' Fill returns the number of rows loaded, and that count alone chooses between insert,
		' update and failure below.
		gFp.Db.Rows_affected = gFp.Db.Data_adapter.Fill(gFp.Db.Dataset, gFp.Db.Table_name)
		uFile.Open_file = ""
		Select Case gFp.Db.Rows_affected
			Case 0
				uL.Step_ = "Insert new financial plan"

				With uMemory
					.Table_name = gFp.Db.Table_name

					' The column list and the value lines must stay in the same order. Every value
					' is quoted except Activated, which is appended bare.
					.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (Date_, [Bank_accountId], [Bank_balance], [Income], [AccRec], [AccPay], [Total], [Activated]) VALUES (" & vbCr
					.Cmd_str &= "'" & Format$(gFp.Fp_date, uApp.Sql_date_format_for_insert) & "'," & vbCr
					.Cmd_str &= "'" & CStr(gBas.Account_id) & "'," & vbCr
					.Cmd_str &= "'" & CStr(gFp.Fp_bank_balance) & "'," & vbCr
					.Cmd_str &= "'" & CStr(gFp.Fp_income) & "'," & vbCr
					.Cmd_str &= "'" & CStr(gFp.Fp_accrec) & "'," & vbCr
					.Cmd_str &= "'" & CStr(gFp.Fp_accpay) & "'," & vbCr
					.Cmd_str &= "'" & CStr(gFp.Fp_total) & "'," & vbCr
					.Cmd_str &= CStr(gFp.Fp_activated) & vbCr
					.Cmd_str &= ")"
					Database_general(uMemory)
				End With

				' uOp.Success is cleared after a successful statement so that the next check reads
				' only the result of the call that follows.
				If Not uOp.Success Then
					Debugger.Break()

					uL.Error_count += 1
					uL.Success = enumBoolean_extended.False_

					GoTo Exit_sub
				Else
					uOp.Success = False
				End If

				uL.Step_ = "Get FP id"

				' The new header's Id is read back by date, because the line loop below writes
				' gFp.Fp_id onto every line. A result of 0 counts as a failure even if the lookup
				' reported success.
				Fp_id_get(gFp.Fp_date)
				If Not uOp.Success Or gFp.Fp_id = 0 Then
					Debugger.Break()

					uL.Error_count += 1
					uL.Status = enumStatus.Failed
					uL.Success = enumBoolean_extended.False_

					If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo Exit_sub
					uOp.Success = False
				End If

				gFp.Db.Cmd_str = ""
			Case 1
				' One row found while Fp_id is 0 means the match came by date, so a plan already
				' exists for that day. A user starting a new plan is told, the state switches to
				' that existing plan, and the code jumps to cleanup without saving lines. Any
				' other caller gets a failure.
				If gFp.Fp_id = 0 Then
					uL.Step_ = "New f.p., same date as an existing"

					If gFp.Fp_new_fp Then
						uL.Msg = "The date you chose for your new financial plan (" & Format$(gFp.Fp_date, "yyyy MMMM dd, dddd") & ") already has a financial plan. It will be shown to you next."

						Msgbox_OBTELIO(uL.Msg, enumAlert_types.Information, enumDialogue_types.Okay_only, tabControl_main, enumDialogue_position.Top_right)
						uOp.Success = False
						gFp.Fp_changed = False
						gFp.Fp_exists = True
						gFp.Fp_new_fp = False
						gFp.Fp_okay_to_activate = False
						gFp.Fp_saving_ip = False

						cboFp_week_ending.Text = Format(gFp.Fp_date, "yyyy.MM.dd")

						' The week list is refilled so the existing plan's week stays selected.
						Call cboFp_week_ending_fill(False)
					Else
						Debugger.Break()

						uL.Error_count += 1
						uL.Status = enumStatus.Failed
						uL.Success = enumBoolean_extended.False_

						GoTo Exit_sub
					End If

					GoTo Exit_sub_cleanup
				End If

				uL.Step_ = "Update financial plan"

				' The message turns the week text from yyyy.MM.dd form into yyyy-MM-dd form.
				uL.Msg = Replace(cboFp_week_ending.Text, ".", "-")

				With uMemory
					.Table_name = gFp.Db.Table_name

					.Cmd_str = "UPDATE " & gFp.Db.Table_name & " SET " & vbCr
					' Invariant formatting keeps a period as the decimal separator in the SQL
					' whatever the user's locale. For example, 1234.5 becomes "1234.5", not
					' "1234,5".
					.Cmd_str &= "Bank_balance=" & gFp.Fp_bank_balance.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & vbCr
					.Cmd_str &= "Income      =" & gFp.Fp_income.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & vbCr
					.Cmd_str &= "AccRec      =" & gFp.Fp_accrec.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & vbCr
					.Cmd_str &= "AccPay      =" & gFp.Fp_accpay.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & vbCr
					.Cmd_str &= "Total       =" & gFp.Fp_total.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & vbCr
					.Cmd_str &= "Activated   =" & CStr(gFp.Fp_activated) & " " & vbCr
					.Cmd_str &= "WHERE Id    =" & CStr(gFp.Fp_id)
					Database_general(uMemory)
				End With

				If Not uOp.Success Then
					Debugger.Break()

					uL.Error_count += 1
					uL.Status = enumStatus.Failed
					uL.Success = enumBoolean_extended.False_

					GoTo Exit_sub
				Else
					uOp.Success = False
				End If
			' More than one header for the same account and Id or date cannot be resolved into a
			' single update.
			Case Else ' Got too many!
				Debugger.Break()

				uL.Error_count += 1
				uL.Status = enumStatus.Failed
				uL.Success = enumBoolean_extended.False_

				GoTo Exit_sub
		End Select

		uL.Step_ = "End edit"

		' Ends the grid's pending edit so the current row's changes reach the dataset
		' before it is checked for changes.
		FinancierFplineBindingSource.EndEdit()

		uL.Step_ = "Check dataset"

		If uApp.Debug Then uL.Msg = CStr(OBTELIO_memoryDataSet.HasChanges)
		' When nothing in the dataset has changed, the line save is skipped and the header save
		' alone decides the outcome.
		If OBTELIO_memoryDataSet.HasChanges Then
			uL.Step_ = "Update dataset; set financial plan id. to each line"

			' i goes up for every row, deleted ones included, so numbers follow table order and
			' deletions leave gaps. For example, rows A, deleted B and C get Item_ 1 and 3.
			i = 1
			For Each oRow In OBTELIO_memoryDataSet.Financier_Fp_line
				uL.Msg = ""
				Try
					If uApp.Debug Then uL.Msg = CStr(oRow.RowState)

					' Deleted rows are skipped because a deleted DataRow's fields cannot be read
					' or written.
					If oRow.RowState <> DataRowState.Deleted Then oRow.FP_Id = gFp.Fp_id
				Catch ex As Exception
					uL.Error_description = ex.Message
					Debugger.Break()

					uL.Error_count += 1
					uL.Status = enumStatus.Failed
					uL.Success = enumBoolean_extended.False_

					GoTo Exit_sub
				End Try

				Try
					If oRow.RowState <> DataRowState.Deleted Then oRow.Item_ = i
				Catch ex As Exception
					uL.Error_description = ex.Message
					Debugger.Break()

					uL.Error_count += 1
					uL.Status = enumStatus.Failed
					uL.Success = enumBoolean_extended.False_

					GoTo Exit_sub
				End Try
				i += 1
			Next

			uL.Step_ = "Update dataset"

			Try
				uL.Msg = ""

				' The adapter is pointed at uMemory's connection string so the lines go to the
				' same database as the header written above.
				If Financier_Fp_lineTableAdapter.Connection.ConnectionString <> uMemory.Conn.ConnectionString Then

					uL.Step_ = "Set connection string"

					If uApp.Debug Then uL.Msg = Financier_Fp_lineTableAdapter.Connection.ConnectionString
					Financier_Fp_lineTableAdapter.Connection.ConnectionString = uMemory.Conn.ConnectionString
				End If

				uL.Step_ = "Update command"

				uL.Msg = Financier_Fp_lineTableAdapter.Adapter.UpdateCommand.CommandText
				uL.Step_ = "Accept changes during update"

				' With AcceptChangesDuringUpdate on, each written row returns to Unchanged, so a
				' later save does not send it again.
				Financier_Fp_lineTableAdapter.Adapter.AcceptChangesDuringUpdate = True

				uL.Step_ = "Table adapter update"

				' Update returns the number of rows it wrote, and that count is kept in the log
				' message.
				uL.Msg = CStr(Financier_Fp_lineTableAdapter.Update(OBTELIO_memoryDataSet))
			Catch ex As Exception
				uL.Error_description = ex.Message
				' This exact, case-sensitive message text is recorded as a failure and the save
				' carries on to the exit.
				If InStr(uL.Error_description, "Concurrency violation: the UpdateCommand affected", vbBinaryCompare) > 0 Then
					Debugger.Break()

					uL.Error_count += 1
					uL.Status = enumStatus.Failed
					uL.Success = enumBoolean_extended.False_
				Else
					Debugger.Break()

					uL.Error_count += 1
					uL.Status = enumStatus.Failed
					uL.Success = enumBoolean_extended.False_

					GoTo Exit_sub
				End If
			End Try
		End If

' Normal completion and every failure path except the duplicate-date branch pass through
' Error_process before cleanup.
Exit_sub:
		Error_process(uL)

Exit_sub_cleanup:
		gFp.Db.Cmd_str = ""
		Statuslabel2_set("", sActualColour)
		ToolStripStatusLabel2.Font = New Font(ToolStripStatusLabel2.Font, FontStyle.Regular)

		Success_check(uL, True)
		' Fp_changed is cleared only on success, so a failed save leaves the plan marked as
		' changed.
		If uL.Success = enumBoolean_extended.True_ Then gFp.Fp_changed = False

		Log_write(uL, 0, False)
		uOp.Subr = ""

		If uL.Success = enumBoolean_extended.True_ Then
			uOp.Success = True
		Else
			uOp.Success = False
			Statuslabel1_failed(uL.Subr)
		End If
	End Sub
	''' <summary>
	''' Builds the recommendations text from the plan state and from how many runs uApp.Run_count
	''' holds. Each run threshold is tested on its own, so the sections add up: a business user at 7
	''' runs sees them all. A personal user reaches the bills and reserve section at 3 runs and the
	''' review section at 5. With 3 runs, that user gets the first, second and bills/reserve
	''' sections, while a business user gets the first, second and staff-pay sections.
	''' </summary>
	Public Sub Financial_plan_recommendations_set()
		uOp.Subr = "Financial plan set recommendations"

		' Editing is allowed only for plans that are not activated. The no-data branch below then
		' forces it off anyway.
		txtFp_recommendations.Enabled = Not gFp.Fp_activated

		' A plan with no usable date (the 1904 marker or DateTime.MinValue) or a balance of -1
		' gets only the placeholder text.
		If gFp.Fp_date = #1/1/1904# Or gFp.Fp_date = System.DateTime.MinValue Or gFp.Fp_bank_balance = -1 Then
			txtFp_recommendations.Enabled = False
			txtFp_recommendations.Text = "Once you start entering financial plan lines into the grid, suggestions will show here."
		ElseIf uUser.First_run_wizard Then
			txtFp_recommendations.Text = "After the first run wizard has finished, and you start your own financial plans, this text field will show recommendations for financial planning."
		ElseIf gFp.Fp_activated Then
			txtFp_recommendations.Text = "This financial plan is activated, so cannot be changed."
		ElseIf gFp.Wizard_step < 6 Then
			txtFp_recommendations.Text = "Once you start entering financial plan lines into the grid, suggestions will show here."
		Else
			txtFp_recommendations.Text = uApp.Name_short & " has a lot of recommendations for how to make your financial plan effective. I will show only a few at first, then more over time." & vbCrLf
			txtFp_recommendations.Text &= "The full set may seem like a lot, so feel free to confront each point when you're ready." & vbCrLf & vbCrLf

			If uApp.Run_count.Count >= 1 Then
				' Personal Null_ gets the personal wording here. It matches neither the
				' business-only tips nor the personal early unlocks, which test for True_ and
				' False_.
				If gUser.Personal = enumBoolean_extended.Null_ Or gUser.Personal = enumBoolean_extended.True_ Then
					txtFp_recommendations.Text &= "Allocate money to pay all of your basic, regular, and irregular expenses, such as; mortgage or rent, food, transport, utilities, maintenance, insurance, fixed asset replacement." & vbCrLf
				Else
					txtFp_recommendations.Text &= "Allocate money to pay all of your basic, regular, and irregular expenses, such as; staff pay, promotion, communications, restock, mortgage or rent, utilities, insurance, accounting, and tax obligations." & vbCrLf
				End If

				txtFp_recommendations.Text &= vbCrLf
				txtFp_recommendations.Text &= "For those expenses that aren't weekly (say it's monthly), set aside money by entering the item into the financial plan grid as a payment type of 'Set-aside'." & vbCrLf
				txtFp_recommendations.Text &= vbCrLf
			End If

			If uApp.Run_count.Count >= 2 Then
				txtFp_recommendations.Text &= "If you sell stock, allocate a percentage of your sales to restock. Allow for stock price increases, and new stock." & vbCrLf
				txtFp_recommendations.Text &= vbCrLf
			End If

			If uApp.Run_count.Count >= 3 Then
				If gUser.Personal = enumBoolean_extended.False_ Then
					If gFp.Fp_staff_pay Then
						txtFp_recommendations.Text &= "Allocate to staff pay dependant items like payroll tax, compulsory (government enforced) accident insurance, superannuation. The requirements for these will depend on what country you are in." & vbCrLf
					Else
						txtFp_recommendations.Text &= uApp.Name_short & " recommends you pay your staff! I didn't detect an allocation to staff pay. I look for keywords of 'staff pay', 'payroll', 'wage', 'salary' or 'salaries'. Your staff are your most valuable asset, because they do the work for you!" & vbCrLf
					End If

					txtFp_recommendations.Text &= vbCrLf
				End If
			End If

			If uApp.Run_count.Count >= 4 Or (gUser.Personal = enumBoolean_extended.True_ And uApp.Run_count.Count >= 3) Then
				' Val reads the leading number of the text box and gives 0 for text that is not
				' numeric. For example, "12abc" gives 12, so the bills tip shows.
				If gFp.Fp_accpay > 0 Or (Val(txtFp_accpay.Text) > 0) Then
					txtFp_recommendations.Text &= "Allocate at least 10% to bills." & vbCrLf
				End If

				txtFp_recommendations.Text &= "Set-aside at least 5% to a reserve." & vbCrLf
				txtFp_recommendations.Text &= vbCrLf
			End If

			If uApp.Run_count.Count >= 5 Then
				If gUser.Personal = enumBoolean_extended.False_ Then
					txtFp_recommendations.Text &= "Allocate a percentage to promotion. How much? Guides vary wildly in their recommendations. "
					txtFp_recommendations.Text &= "If you have a high profile physical location, you may not need to spend as much. If your location is out of the way, you may need to spend more." & vbCrLf
					txtFp_recommendations.Text &= uApp.Name_short & " recommends that you start with at least 15%, and test if this generates a satisfactory number of new customers, or amount of gross income." & vbCrLf
					txtFp_recommendations.Text &= vbCrLf
				End If
			End If

			If uApp.Run_count.Count >= 6 Then
				If gUser.Personal = enumBoolean_extended.False_ Then
					txtFp_recommendations.Text &= "Allocate to periodic business expenses, especially value added taxes, goods and services taxes, or business income tax provision." & vbCrLf
					txtFp_recommendations.Text &= vbCrLf
				End If
			End If

			If uApp.Run_count.Count >= 7 Or (gUser.Personal = enumBoolean_extended.True_ And uApp.Run_count.Count >= 5) Then
				txtFp_recommendations.Text &= "Set-aside money for known up-coming expenses." & vbCrLf
				txtFp_recommendations.Text &= vbCrLf
				txtFp_recommendations.Text &= "Allocate to vitals before nice-to-haves." & vbCrLf
				txtFp_recommendations.Text &= vbCrLf
				txtFp_recommendations.Text &= "Compare your financial plan for last week, compared to what you actually spent. Did you spend more or less than your plan? While planning this week’s financing, do you need to:" & vbCrLf
				txtFp_recommendations.Text &= "- Add more allocation to an item?" & vbCrLf
				txtFp_recommendations.Text &= "- Add a new item?" & vbCrLf
				txtFp_recommendations.Text &= "- Reduce, or even remove an item?" & vbCrLf
				txtFp_recommendations.Text &= "And did last week's financial plan make more income? A well designed financial plan will actually generate more future income; and that's not just dependant on the amount of promotion." & vbCrLf
				txtFp_recommendations.Text &= "Review which items made more income, compared to those that didn't. Consider allocation more to those items that increased your income, and decreasing allocation to those things that didn't." & vbCrLf
				txtFp_recommendations.Text &= vbCrLf
			End If
		End If

		uOp.Subr = ""
	End Sub
	''' <summary>
	''' Sets which set-aside controls are usable. During the first-run wizard this depends on the
	''' wizard step; outside it, Enter and Esc map to save and cancel. The outcome goes to
	''' uOp.Success.
	''' </summary>
	Public Sub tabSas_preparation()
		Dim uL As New udtLocals
		Dim sActualColour As System.Drawing.Color

		uL.Subr = "tabSas preparation"
		uL.Status = enumStatus.Initiation

		uOp.Subr = uL.Subr
		Statuslabel1_set("Loading...", False)
		Form_minimum_size()
		' uOp.Subr is set again after the status and size calls, so that it names this method for
		' the rest of the run whatever those calls left in it.
		uOp.Subr = uL.Subr
		uL.Status = enumStatus.Null_

		uL.Step_ = "Main start"

		uL.Step_ = "Set form elements"

		' During the wizard, controls open up step by step. Step 6 disables everything, 7 opens
		' the account list, 8 the balance and 9 the navigator and the grid. Save and Cancel stay
		' disabled at every step.
		If uUser.First_run_wizard Then
			' Both controls are disabled before the step checks, so any step that does not turn
			' them back on leaves them off.
			cboSas_bank_accounts.Enabled = False
			txtSas_bank_account_balance.Enabled = False

			If uUser.First_run_wizard_step = 6 Then
				cboSas_bank_accounts.Enabled = False
				txtSas_bank_account_balance.Enabled = False
				btnSas_edit_bank_account_name.Enabled = False
				btnSas_edit_bank_account_name.BackColor = Color.Transparent
				BindingNavigator_Sas.Enabled = False

				dgvSas.Enabled = False

				btnSas_save.Enabled = False
				btnSas_save.BackColor = Color.Transparent

				btnSas_cancel.Enabled = False
				btnSas_cancel.BackColor = Color.Transparent
			ElseIf uUser.First_run_wizard_step = 7 Then
				cboSas_bank_accounts.Enabled = True
				txtSas_bank_account_balance.Enabled = False
				btnSas_edit_bank_account_name.Enabled = False
				btnSas_edit_bank_account_name.BackColor = Color.Transparent
				BindingNavigator_Sas.Enabled = False

				dgvSas.Enabled = False

				btnSas_save.Enabled = False
				btnSas_save.BackColor = Color.Transparent

				btnSas_cancel.Enabled = False
				btnSas_cancel.BackColor = Color.Transparent
			ElseIf uUser.First_run_wizard_step = 8 Then
				' Step 8 does not set dgvSas.Enabled, so the grid keeps whatever state it already
				' had.
				cboSas_bank_accounts.Enabled = True
				txtSas_bank_account_balance.Enabled = True
				txtSas_bank_account_balance.ForeColor = SystemColors.WindowText
				txtSas_bank_account_balance.BackColor = SystemColors.Window
				btnSas_edit_bank_account_name.Enabled = False
				btnSas_edit_bank_account_name.BackColor = Color.Transparent
				BindingNavigator_Sas.Enabled = False

				btnSas_save.Enabled = False
				btnSas_save.BackColor = Color.Transparent

				btnSas_cancel.Enabled = False
				btnSas_cancel.BackColor = Color.Transparent
			ElseIf uUser.First_run_wizard_step = 9 Then
				cboSas_bank_accounts.Enabled = True
				txtSas_bank_account_balance.Enabled = True
				txtSas_bank_account_balance.ForeColor = SystemColors.WindowText
				' At step 9 the balance box gets the highlight colour to draw the user to it. Step
				' 8 uses the normal window colours.
				txtSas_bank_account_balance.BackColor = uApp.Colours.Highlight
				btnSas_edit_bank_account_name.Enabled = False
				btnSas_edit_bank_account_name.BackColor = Color.Transparent
				BindingNavigator_Sas.Enabled = True

				dgvSas.Enabled = True

				btnSas_save.Enabled = False
				btnSas_save.BackColor = uApp.Colours.Okay

				btnSas_cancel.Enabled = False
				btnSas_cancel.BackColor = uApp.Colours.Cancel
			Else
				' A wizard step outside 6 to 9 breaks into the debugger, and only the three
				' buttons are disabled.
				Debugger.Break()
				btnSas_edit_bank_account_name.Enabled = False
				btnSas_edit_bank_account_name.BackColor = Color.Transparent

				btnSas_save.Enabled = False
				btnSas_save.BackColor = Color.Transparent

				btnSas_cancel.Enabled = False
				btnSas_cancel.BackColor = Color.Transparent
			End If
		Else
			' AcceptButton and CancelButton make Enter trigger save and Esc trigger cancel on the
			' form.
			Me.AcceptButton = btnSas_save
			Me.CancelButton = btnSas_cancel
			btnSas_save.BackColor = uApp.Colours.Okay
			btnSas_cancel.BackColor = uApp.Colours.Cancel
		End If

		' The amount column's header is aligned to the top right.
		dgvSas.Columns(Sas_AmountDataGridViewColumn.Name).HeaderCell.Style.Alignment = DataGridViewContentAlignment.TopRight

		' Success_check sets uL.Success, which decides uOp.Success; a failure also breaks into the
		' debugger.
		Success_check(uL, True)

		uOp.Subr = ""

		If uL.Success = enumBoolean_extended.True_ Then
			uOp.Success = True
		Else
			uOp.Success = False

			Debugger.Break()
		End If
	End Sub

	''' <summary>
	''' Each time the tab loses focus, the set-asides are saved through Set_asides_save(True), with
	''' uOp.Subr naming this handler during the call.
	''' </summary>
	Private Sub tabSas_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabSas.LostFocus
		Debugger.Break()

		uOp.Subr = "tabSas_LostFocus"

		Call Set_asides_save(True)

		uOp.Subr = ""
	End Sub

	''' <summary>
	''' Each MouseLeave handler restores the general help through Context_sensitive_help_set,
	''' undoing the specific text that the matching MouseHover handler put into txtCon_help.
	''' </summary>
	Private Sub tabSas_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabSas.MouseLeave
		Call Context_sensitive_help_set()
	End Sub

	Private Sub grpSas_bas_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpSas_bas.MouseHover
		txtCon_help.Text = "This section show bank account name(s), bank account balance, and when it was last updated."
	End Sub

	Private Sub grpSas_bas_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpSas_bas.MouseLeave
		Call Context_sensitive_help_set()
	End Sub

	Private Sub cboSas_bank_accounts_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSas_bank_accounts.GotFocus
		Dim sActualColour As System.Drawing.Color

		' Focus on the account list colours the bank-account group blue and sets the set-aside
		' group back to black, showing which section is active.
		grpSas_bas.ForeColor = Color.Blue
		grpSas.ForeColor = Color.Black
	End Sub

	Private Sub cboSas_bank_accounts_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSas_bank_accounts.MouseHover
		txtCon_help.Text = "This is your list of bank accounts."
		txtCon_help.Text &= vbCrLf & "Update these when needed by using 'Add bank account' option in the drop-down box, or the 'Edit account name' button."
	End Sub

	Private Sub cboSas_bank_accounts_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSas_bank_accounts.MouseLeave
		Call Context_sensitive_help_set()
	End Sub
End Class
