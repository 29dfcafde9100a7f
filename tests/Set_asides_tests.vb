Imports System.Windows.Forms
Imports Financier

''' <summary>
''' The Set-Asides tab: adding and renaming a bank account, entering its balance and set-asides,
''' saving them, and the Reserve set-aside taking up the rest of the balance.
''' </summary>
<Collection("Program")>
Public Class Set_asides_tests
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        P = tProgram
        ' The tab shows once the first-run wizard is completed: Next until Start, then Start.
        P.Run(Sub()
                  Dim n As Integer = 0
                  Do While Not P.Main.tabControl_main.TabPages.Contains(P.Main.tabSas) And n < 20
                      P.Main.btnFirst_run_next.PerformClick()
                      n += 1
                  Loop
                  P.Main.tabControl_main.SelectedTab = P.Main.tabSas
              End Sub)
    End Sub

    ' Chooses "Add bank account" and types the name into the prompt.
    Private Sub Add_account(tName As String)
        P.Answer_dialogue(Sub() P.Main.cboSas_bank_accounts.SelectedItem = "Add bank account", "Okay", tName)
    End Sub

    ' Types into a set-aside cell as a user does; ending the edit raises CellEndEdit.
    Private Sub Type_cell(tRow As Integer, tColumn As DataGridViewColumn, tText As String)
        With P.Main.dgvSas
            .CurrentCell = .Item(tColumn.Index, tRow)
            .BeginEdit(True)
            .EditingControl.Text = tText
            .EndEdit()
        End With
    End Sub

    ' Types a balance and leaves the box, as a user does.
    Private Sub Type_balance(tText As String)
        P.Main.txtSas_bank_account_balance.Text = tText
        GetType(Control).GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(P.Main.txtSas_bank_account_balance, {EventArgs.Empty})
    End Sub

    Private Function Db_one(tSql As String) As String
        Return P.Read(Function() Memory_query_one_fn(tSql))
    End Function

    <Fact(Skip:="In progress: the tab is not reached yet in the shared program (see report)")>
    Public Sub Add_bank_account_stores_it_with_a_reserve()
        Add_account("Cheque account")
        Assert.Equal("Cheque account", P.Read(Function() P.Main.cboSas_bank_accounts.Text))
        Dim tId As String = Db_one("SELECT Id FROM Financier_Bank_account WHERE [Name]='Cheque account'")
        Assert.NotEqual("", tId)
        Assert.Equal("Reserve", Db_one("SELECT [Name] FROM Financier_Setaside WHERE Reserve=true AND Bank_accountId=" & tId))
        Assert.Equal(1, P.Read(Function() P.Main.dgvSas.RowCount - 1))
    End Sub

    <Fact(Skip:="In progress: the tab is not reached yet in the shared program (see report)")>
    Public Sub Save_writes_balance_and_set_asides_and_reserve_takes_the_rest()
        Add_account("Savings account")
        P.Run(Sub()
                  Type_balance("1000")
                  With P.Main
                      Type_cell(.dgvSas.RowCount - 1, .Sas_NameDataGridViewTextBoxColumn, "Holiday")
                      Type_cell(.dgvSas.RowCount - 2, .Sas_AmountDataGridViewColumn, "300")
                      .btnSas_save.PerformClick()
                  End With
              End Sub)
        Dim tId As String = Db_one("SELECT Id FROM Financier_Bank_account WHERE [Name]='Savings account'")
        Assert.Equal(1000D, CDec(Db_one("SELECT Balance FROM Financier_Bank_account WHERE Id=" & tId)))
        Assert.Equal(300D, CDec(Db_one("SELECT Amount FROM Financier_Setaside WHERE [Name]='Holiday' AND Bank_accountId=" & tId)))
        Assert.Equal(700D, CDec(Db_one("SELECT Amount FROM Financier_Setaside WHERE Reserve=true AND Bank_accountId=" & tId)))
    End Sub

    <Fact(Skip:="In progress: the tab is not reached yet in the shared program (see report)")>
    Public Sub Rename_bank_account_shows_the_new_name_in_both_lists()
        Add_account("Old name")
        P.Answer_dialogue(Sub() P.Main.btnSas_edit_bank_account_name.PerformClick(), "Okay", "New name")
        Assert.Equal("", Db_one("SELECT Id FROM Financier_Bank_account WHERE [Name]='Old name'"))
        Assert.NotEqual("", Db_one("SELECT Id FROM Financier_Bank_account WHERE [Name]='New name'"))
        Assert.Equal("New name", P.Read(Function() P.Main.cboSas_bank_accounts.Text))
        P.Run(Sub() P.Main.tabControl_main.SelectedTab = P.Main.tabFinPlan)
        Assert.Contains("New name", P.Read(Function() P.Main.cboFP_bank_accounts.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToList()))
        P.Run(Sub() P.Main.tabControl_main.SelectedTab = P.Main.tabSas)
    End Sub
End Class
