Imports System.Windows.Forms
Imports Financier

''' <summary>
''' The Financial Plan tab's jobs through the program's own buttons and boxes: a new plan, its
''' figures and lines, save, open, activate and cancel; each test on its own week of the user's
''' own bank account.
''' </summary>
<Collection("Program")>
Public Class Financial_plan_tests
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        P = tProgram : P.Reset()
        ' The first-run wizard pressed through to its Start; the plans are made on the account
        ' added there.
        P.Past_the_wizard()
        P.Run(Sub() P.Main.tabControl_main.SelectedTab = P.Main.tabFinPlan)
        If P.Read(Function() P.Main.cboFP_bank_accounts.Text <> "Everyday account") Then
            P.Run(Sub() P.Main.cboFP_bank_accounts.SelectedItem = "Everyday account")
        End If
    End Sub

    Private Function Scalar(tSql As String) As Object
        Return P.Read(Function()
                          uMemory.Cmd_str = tSql
                          Return Database_general_micro_execute(uMemory)
                      End Function)
    End Function

    Private Shared Function Week(tDate As Date) As String
        Return Format(tDate, "yyyy.MM.dd")
    End Function

    ''' <summary>Into a box as a user types: focus, text, leave.</summary>
    Private Shared Sub Type_box(tBox As TextBox, tText As String)
        For Each tEvent As String In {"OnGotFocus", "OnLostFocus"}
            GetType(Control).GetMethod(tEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tBox, {EventArgs.Empty})
            If tEvent = "OnGotFocus" Then tBox.Text = tText
        Next
    End Sub

    ''' <summary>New Financial Plan, the date, Start.</summary>
    Private Sub Start_plan(tDate As Date)
        If P.Read(Function() gFp.Fp_changed) Then
            P.Answer_dialogue(Sub() P.Main.btnFp_new_fp.PerformClick(), "Yes")
        Else
            P.Run(Sub() P.Main.btnFp_new_fp.PerformClick())
        End If
        P.Run(Sub()
                  P.Main.DateTimePicker_FP.Value = tDate
                  P.Main.btnFp_start.PerformClick()
              End Sub)
    End Sub

    ''' <summary>
    ''' A started plan (Start_plan) with the balance and income typed in and the lines
    ''' (description, payment type, amount) put into the grid's rows, as its cell edits do.
    ''' </summary>
    Private Sub New_plan(tDate As Date, tIncome As String, ParamArray tLines() As Object)
        Start_plan(tDate)
        P.Run(Sub()
                  Type_box(P.Main.txtFp_bank_account_balance, "1,000")
                  Type_box(P.Main.txtFp_income, tIncome)
                  For i As Integer = 0 To tLines.Length - 1 Step 3
                      ' Set-aside lines take no creditor, others one: the state check then leaves
                      ' the notes alone.
                      P.Main.OBTELIO_memoryDataSet.Financier_Fp_line.AddFinancier_Fp_lineRow(gFp.Fp_id, If(CStr(tLines(i + 1)).Contains("et-aside"), "", "Shop"), CStr(tLines(i)), CStr(tLines(i + 1)), 0, CDbl(tLines(i + 2)), "", 0)
                  Next
                  gFp.Fp_changed = True
                  P.Main.Financial_plan_wizard_set(False)
              End Sub)
    End Sub

    ''' <summary>
    ''' Into the grid's current cell as a user types, then Tab, which the grid takes as its dialog key
    ''' (it moves to the next cell, or past the last cell of a line to the next line).
    ''' </summary>
    Private Sub Type_cell_and_tab(tText As String)
        P.Main.dgvFP.BeginEdit(True)
        P.Main.dgvFP.EditingControl.Text = tText
        GetType(DataGridView).GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(P.Main.dgvFP, {Keys.Tab})
    End Sub

    Private Function Lines() As List(Of String)
        Return P.Read(Function() P.Main.dgvFP.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
                          Select(Function(r) $"{r.Cells(P.Main.FP_DescriptionDataGridViewTextBoxColumn.Index).Value} {r.Cells(P.Main.FP_AmountDataGridViewTextBoxColumn.Index).Value}").ToList())
    End Function

    <Fact>
    Public Sub Start_stores_the_plan_for_the_week_ending_on_the_next_Sunday_with_a_reserve_line()
        New_plan(#4/1/2026#, "0")
        Assert.Equal(#4/5/2026#, P.Read(Function() gFp.Fp_date))
        Assert.Equal(Week(#4/5/2026#), P.Read(Function() P.Main.cboFp_week_ending.Text))
        Dim tId As Integer = P.Read(Function() gFp.Fp_id)
        Assert.Equal(P.Read(Function() gBas.Account_id), CInt(Scalar("SELECT Bank_accountId FROM Financier_Fp WHERE Date_='" & Format(#4/5/2026#, "yyyy-MM-dd") & "'")))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Financier_Fp_line WHERE FP_Id=" & tId & " AND Description='Reserve' AND Payment_Type='Set-aside'")))
        ' The next new plan is offered the week after it.
        P.Answer_dialogue(Sub() P.Main.btnFp_new_fp.PerformClick(), "Yes")
        Assert.Equal(#4/12/2026#, P.Read(Function() P.Main.DateTimePicker_FP.Value.Date))
    End Sub

    <Fact>
    Public Sub Save_writes_the_figures_and_lines_and_the_total_leaves_card_lines_out()
        New_plan(#5/6/2026#, "500", "Rent", "Cheque", 300, "Holiday", "Set-aside", 100, "Shoes", "Visa", 40)
        Dim tSpoken As Func(Of Integer) = Function() IO.File.ReadAllLines(uApp.Log_loc).Count(Function(l) l.Contains("Extra: Financial Plan saved."))
        Dim tBefore As Integer = tSpoken()
        P.Run(Sub() P.Main.btnFp_save.PerformClick())
        Dim tId As Integer = P.Read(Function() gFp.Fp_id)
        Assert.Equal(tBefore + 1, tSpoken())
        Assert.Equal(500, CDbl(Scalar("SELECT Income FROM Financier_Fp WHERE Id=" & tId)))
        Assert.Equal(1000, CDbl(Scalar("SELECT Bank_balance FROM Financier_Fp WHERE Id=" & tId)))
        ' Rent and Holiday; the Visa line is paid by card, so it is not counted.
        Assert.Equal(400, CDbl(Scalar("SELECT Total FROM Financier_Fp WHERE Id=" & tId)))
        Assert.Equal(Format(100, uActive.Currency_format), P.Read(Function() P.Main.txtFp_remainder_value.Text))
        Assert.Equal(4, CInt(Scalar("SELECT COUNT(*) FROM Financier_Fp_line WHERE FP_Id=" & tId)))
        ' A line deleted with the navigator and saved is gone from the database.
        P.Run(Sub()
                  P.Main.FinancierFplineBindingSource.Position = P.Main.FinancierFplineBindingSource.Find("Description", "Holiday")
                  P.Main.BindingNavigator_FP_DeleteItem.PerformClick()
                  P.Main.btnFp_save.PerformClick()
              End Sub)
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Financier_Fp_line WHERE FP_Id=" & tId & " AND Description='Holiday'")))
        Assert.Equal(3, CInt(Scalar("SELECT COUNT(*) FROM Financier_Fp_line WHERE FP_Id=" & tId)))
    End Sub

    <Fact>
    Public Sub With_copy_from_previous_a_new_week_takes_the_newest_plans_figures_and_lines()
        New_plan(#9/2/2026#, "800", "Gym", "Cash", 25)
        P.Run(Sub() P.Main.btnFp_save.PerformClick())
        Dim tSetting As enumBoolean_extended = P.Read(Function() gUser.New_fp_copy_from_previous)
        Try
            P.Run(Sub() gUser.New_fp_copy_from_previous = enumBoolean_extended.True_)
            Start_plan(#9/9/2026#)
        Finally
            P.Run(Sub() gUser.New_fp_copy_from_previous = tSetting)
        End Try
        Assert.Equal(#9/13/2026#, P.Read(Function() gFp.Fp_date))
        Assert.Equal(800D, CDec(Scalar("SELECT Income FROM Financier_Fp WHERE Id=" & P.Read(Function() gFp.Fp_id))))
        Assert.Equal({"Gym 25", "Reserve 0"}, Lines().OrderBy(Function(l) l).ToArray())
    End Sub

    <Fact>
    Public Sub A_line_added_with_the_navigator_and_typed_with_Tab_out_of_its_last_cell_is_kept_and_saved()
        Start_plan(#10/7/2026#)
        P.Run(Sub()
                  With P.Main
                      .BindingNavigator_FP_AddNewItem.PerformClick()
                      .dgvFP.CurrentCell = .dgvFP.Item(.FP_CreditorDataGridViewTextBoxColumn.Index, .FinancierFplineBindingSource.Count - 1)
                      ' Creditor, description, payment type, amount and note; the last Tab leaves the line.
                      For Each tText As String In {"Cinema", "Tickets", "Cash", "30", "Friday film"}
                          Type_cell_and_tab(tText)
                      Next
                      .btnFp_save.Select() : .btnFp_save.PerformClick()
                  End With
              End Sub)
        Dim tId As Integer = P.Read(Function() gFp.Fp_id)
        Assert.Equal("Friday film", Scalar("SELECT Note_ FROM Financier_Fp_line WHERE FP_Id=" & tId & " AND Creditor='Cinema' AND Description='Tickets' AND Actual_amount=30"))
        Assert.Equal(30, CDbl(Scalar("SELECT Total FROM Financier_Fp WHERE Id=" & tId)))
    End Sub

    <Fact>
    Public Sub Choosing_a_week_loads_that_weeks_figures_and_lines()
        ' Saved by an English (UK) user, whose dates the program writes as text: the week list still
        ' comes in date order (the text of 12/14/2025 sorts after that of 01/18/2026).
        Dim tCulture As Globalization.CultureInfo = P.Read(Function() Globalization.CultureInfo.CurrentCulture)
        P.Run(Sub() Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB"))
        Try
            New_plan(#1/14/2026#, "700", "Rent", "Cheque", 300)
            P.Run(Sub() P.Main.btnFp_save.PerformClick())
            New_plan(#12/10/2025#, "900", "Food", "Cash", 60)
            P.Run(Sub() P.Main.btnFp_save.PerformClick())
            Dim tWeeks As List(Of String) = P.Read(Function() P.Main.cboFp_week_ending.Items.Cast(Of Object).Select(Function(o) Left(CStr(o), 10)).ToList())
            Assert.Equal(tWeeks.OrderBy(Function(w) w, StringComparer.Ordinal), tWeeks)
            Assert.Equal(1, tWeeks.IndexOf(Week(#1/18/2026#)) - tWeeks.IndexOf(Week(#12/14/2025#)))
            For Each tCase In {New With {.Week = #1/18/2026#, .Income = 700D, .Lines = {"Rent 300", "Reserve 0"}}, New With {.Week = #12/14/2025#, .Income = 900D, .Lines = {"Food 60", "Reserve 0"}}}
                P.Run(Sub() P.Main.cboFp_week_ending.SelectedItem = Week(tCase.Week))
                Assert.Equal(tCase.Week, P.Read(Function() gFp.Fp_date))
                Assert.Equal(tCase.Income, P.Read(Function() gFp.Fp_income))
                Assert.Equal(Format(tCase.Income, uActive.Currency_format), P.Read(Function() P.Main.txtFp_income.Text))
                Assert.Equal(tCase.Lines, Lines().OrderBy(Function(l) l).ToArray())
            Next
        Finally
            P.Run(Sub() Threading.Thread.CurrentThread.CurrentCulture = tCulture)
        End Try
    End Sub

    <Fact>
    Public Sub Activating_a_balanced_plan_adds_its_set_aside_line_to_the_set_aside()
        New_plan(#7/1/2026#, "400", "Rent", "Cheque", 300, "Bicycle", "Set-aside", 100)
        P.Run(Sub() P.Main.btnFp_save.PerformClick())
        Assert.True(P.Read(Function() P.Main.btnFp_activate.Enabled))
        Dim tAccount As Integer = P.Read(Function() gBas.Account_id)
        Dim tBefore As Double = CDbl(If(Scalar("SELECT Amount FROM Financier_Setaside WHERE Bank_accountId=" & tAccount & " AND [Name]='Bicycle'"), 0))
        P.Run(Sub() P.Main.btnFp_activate.PerformClick())
        Assert.Equal(tBefore + 100, CDbl(Scalar("SELECT Amount FROM Financier_Setaside WHERE Bank_accountId=" & tAccount & " AND [Name]='Bicycle'")))
        Assert.Equal(Week(#7/5/2026#) & " (Activated).", P.Read(Function() P.Main.cboFp_week_ending.Text))
        Assert.True(CBool(Scalar("SELECT Activated FROM Financier_Fp WHERE Id=" & P.Read(Function() gFp.Fp_id))))
        ' A set-aside whose name holds the word "insert" is added to as well.
        New_plan(#7/8/2026#, "60", "Shoe inserts", "Set-aside", 60)
        P.Run(Sub() P.Main.btnFp_save.PerformClick())
        P.Run(Sub() P.Main.btnFp_activate.PerformClick())
        New_plan(#7/15/2026#, "40", "Shoe inserts", "Set-aside", 40)
        P.Run(Sub() P.Main.btnFp_save.PerformClick())
        P.Run(Sub() P.Main.btnFp_activate.PerformClick())
        Assert.Equal(100, CDbl(Scalar("SELECT Amount FROM Financier_Setaside WHERE Bank_accountId=" & tAccount & " AND [Name]='Shoe inserts'")))
    End Sub

    <Fact>
    Public Sub Cancel_after_Yes_drops_the_edit_and_after_No_keeps_it()
        New_plan(#8/5/2026#, "600", "Rent", "Cheque", 300)
        P.Run(Sub() P.Main.btnFp_save.PerformClick())
        P.Run(Sub() Type_box(P.Main.txtFp_income, "650"))
        P.Answer_dialogue(Sub() P.Main.btnFp_cancel.PerformClick(), "No")
        Assert.Equal(650D, P.Read(Function() gFp.Fp_income))
        P.Answer_dialogue(Sub() P.Main.btnFp_cancel.PerformClick(), "Yes")
        Assert.Equal(600D, P.Read(Function() gFp.Fp_income))
        Assert.Equal(Format(600, uActive.Currency_format), P.Read(Function() P.Main.txtFp_income.Text))
        Assert.Equal({"Rent 300", "Reserve 0"}, Lines().OrderBy(Function(l) l).ToArray())
    End Sub
End Class
