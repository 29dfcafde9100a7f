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
        P = tProgram : P.Reset()
        Past_the_wizard()
    End Sub

    ' The tab shows once the first-run wizard is completed. Cancel drops what an earlier test left
    ' unsaved, which choosing an account would ask about.
    Private Sub Past_the_wizard()
        P.Past_the_wizard()
        P.Run(Sub()
                  P.Main.tabControl_main.SelectedTab = P.Main.tabSas
                  P.Main.btnSas_cancel.PerformClick()
              End Sub)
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

    ' The navigator's + adds a row at the end of the list; the user types into it.
    Private Sub Add_set_aside(tName As String, tAmount As String)
        P.Run(Sub()
                  With P.Main
                      .BindingNavigator_Sas_AddNewItem.PerformClick()
                      Type_cell(.FinancierSetasideBindingSource.Count - 1, .Sas_NameDataGridViewTextBoxColumn, tName)
                      Type_cell(.FinancierSetasideBindingSource.Count - 1, .Sas_AmountDataGridViewColumn, tAmount)
                  End With
              End Sub)
    End Sub

    Private Sub Delete_set_aside(tName As String)
        P.Run(Sub()
                  With P.Main
                      .dgvSas.CurrentCell = .dgvSas.Item(.Sas_NameDataGridViewTextBoxColumn.Index, Row_of(tName))
                      .BindingNavigator_Sas_DeleteItem.PerformClick()
                  End With
              End Sub)
    End Sub

    ' Types a balance and leaves the box, as a user does.
    Private Sub Type_balance(tText As String)
        P.Run(Sub()
                  P.Main.txtSas_bank_account_balance.Text = tText
                  GetType(Control).GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                      Invoke(P.Main.txtSas_bank_account_balance, {EventArgs.Empty})
              End Sub)
    End Sub

    Private Function Row_of(tName As String) As Integer
        For i As Integer = 0 To P.Main.FinancierSetasideBindingSource.Count - 1
            If CStr(P.Main.dgvSas.Item(P.Main.Sas_NameDataGridViewTextBoxColumn.Index, i).Value) = tName Then Return i
        Next
        Return -1
    End Function

    ' The amount the grid shows for a set-aside; Nothing when the grid has no such row.
    Private Function Shown(tName As String) As Decimal?
        Return P.Read(Function()
                          Dim i As Integer = Row_of(tName)
                          Return If(i < 0, Nothing, CType(CDec(P.Main.dgvSas.Item(P.Main.Sas_AmountDataGridViewColumn.Index, i).Value), Decimal?))
                      End Function)
    End Function

    Private Function Db_one(tSql As String) As String
        Return P.Read(Function()
                          uOp.Event_ = "Set-asides test"
                          Dim tValue As String = Memory_query_one_fn(tSql)
                          uOp.Event_ = ""
                          Return tValue
                      End Function)
    End Function

    Private Function Account_id(tName As String) As String
        Return Db_one("SELECT Id FROM Financier_Bank_account WHERE [Name]='" & tName & "'")
    End Function

    ' The wizard locks the grid at its steps 6 and 7; step 9, where the user adds set-asides, opens it.
    <Fact>
    Public Sub After_the_wizards_start_the_set_aside_grid_is_enabled()
        Assert.True(P.Read(Function() P.Main.dgvSas.Enabled))
    End Sub

    <Fact>
    Public Sub Add_bank_account_stores_it_and_gives_it_a_reserve()
        P.Add_account("Cheque account")
        Assert.Equal("Cheque account", P.Read(Function() P.Main.cboSas_bank_accounts.Text))
        Dim tId As String = Account_id("Cheque account")
        Assert.False(String.IsNullOrEmpty(tId))
        Assert.Equal("Reserve", Db_one("SELECT [Name] FROM Financier_Setaside WHERE Reserve=true AND Bank_accountId=" & tId))
        Assert.Equal(1, P.Read(Function() P.Main.FinancierSetasideBindingSource.Count))
        ' With its set-asides gone (removed by the program open a second time), choosing the account
        ' gives it a Reserve of its balance again, also where a comma is the decimal separator.
        Type_balance("1234.56")
        P.Run(Sub() P.Main.btnSas_save.PerformClick())
        Db_one("DELETE FROM Financier_Setaside WHERE Bank_accountId=" & tId)
        ' The culture is set within the one call: a call to the program's thread does not keep it.
        P.Run(Sub()
                  Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                  P.Main.cboSas_bank_accounts.SelectedItem = "Everyday account"
                  P.Main.cboSas_bank_accounts.SelectedItem = "Cheque account"
              End Sub)
        Assert.Equal(1234.56, CDbl(Db_one("SELECT Amount FROM Financier_Setaside WHERE Reserve=true AND Bank_accountId=" & tId)), 2)
    End Sub

    <Fact>
    Public Sub Save_writes_the_balance_and_set_asides_and_the_reserve_takes_the_rest()
        P.Add_account("Savings account")
        Type_balance("1000")
        Add_set_aside("Holiday", "300")
        P.Run(Sub() P.Main.btnSas_save.PerformClick())
        Dim tId As String = Account_id("Savings account")
        Assert.Equal(1000D, CDec(Db_one("SELECT Balance FROM Financier_Bank_account WHERE Id=" & tId)))
        Assert.Equal(300D, CDec(Db_one("SELECT Amount FROM Financier_Setaside WHERE [Name]='Holiday' AND Bank_accountId=" & tId)))
        Assert.Equal(700D, CDec(Db_one("SELECT Amount FROM Financier_Setaside WHERE Reserve=true AND Bank_accountId=" & tId)))
        ' A save that the database refuses (the set-aside was removed by the program open a second
        ' time) fails and keeps the edit unsaved.
        P.Run(Sub() Type_cell(Row_of("Holiday"), P.Main.Sas_AmountDataGridViewColumn, "350"))
        Db_one("DELETE FROM Financier_Setaside WHERE [Name]='Holiday' AND Bank_accountId=" & tId)
        P.Run(Sub() P.Main.btnSas_save.PerformClick())
        Assert.True(P.Read(Function() gSas.Sas_changed))
    End Sub

    ' The Reserve absorbs each change, gets a deleted set-aside's amount back, and is not deleted.
    <Fact>
    Public Sub The_reserve_holds_the_balance_less_the_other_set_asides_and_cannot_be_deleted()
        P.Add_account("Reserve account")
        Type_balance("1000")
        Add_set_aside("Car", "250")
        Add_set_aside("Gifts", "100")
        Assert.Equal(650D, Shown("Reserve"))
        Delete_set_aside("Car")
        Assert.Null(Shown("Car"))
        Assert.Equal(900D, Shown("Reserve"))
        ' With unsaved changes the delete saves them first; then with none.
        Delete_set_aside("Reserve")
        Delete_set_aside("Reserve")
        Assert.Equal(900D, Shown("Reserve"))
        Assert.Equal(100D, Shown("Gifts"))
        Assert.Equal(2, P.Read(Function() P.Main.FinancierSetasideBindingSource.Count))
        Type_balance("1200")
        Assert.Equal(1100D, Shown("Reserve"))
    End Sub

    <Fact>
    Public Sub Rename_bank_account_shows_the_new_name_in_both_lists()
        P.Add_account("Old name")
        P.Answer_dialogue(Sub() P.Main.btnSas_edit_bank_account_name.PerformClick(), "Okay", "New name")
        Assert.True(String.IsNullOrEmpty(Account_id("Old name")))
        Assert.False(String.IsNullOrEmpty(Account_id("New name")))
        Assert.Equal("New name", P.Read(Function() P.Main.cboSas_bank_accounts.Text))
        P.Run(Sub() P.Main.tabControl_main.SelectedTab = P.Main.tabFinPlan)
        Assert.Contains("New name", P.Read(Function() P.Main.cboFP_bank_accounts.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToList()))
    End Sub
End Class
