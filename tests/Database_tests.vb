Imports Financier

''' <summary>The memory database through the program's own routines.</summary>
<Collection("Program")>
Public Class Database_tests
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        ' xUnit builds a new instance for each test, so every test begins with the shared program
        ' put through Reset.
        P = tProgram : P.Reset()
    End Sub

    Private Function Scalar(tSql As String) As Object
        ' Runs on the program's own connection and command, so it replaces uMemory.Cmd's text, and
        ' it closes the connection afterwards even if it was already open on entry.
        If uMemory.Conn.State <> ConnectionState.Open Then uMemory.Conn.Open()
        Try
            uMemory.Cmd.CommandText = tSql
            Return uMemory.Cmd.ExecuteScalar()
        Finally
            uMemory.Conn.Close()
        End Try
    End Function

    <Fact>
    Public Sub Memory_logs_stores_preferences_and_fills_plan_lines()
        P.Run(Sub()
                  ' The count is taken first so the check holds whatever the log already contains:
                  ' one call to Log_write must add exactly one row.
                  Dim tLog_rows As Integer = CInt(Scalar("SELECT COUNT(*) FROM Financier_log"))
                  Dim tLocals As New udtLocals With {.Subr = "Database test", .Step_ = "Log a row"}
                  uOp.Event_ = "Database test"
                  Log_write(tLocals)
                  Assert.Equal(tLog_rows + 1, CInt(Scalar("SELECT COUNT(*) FROM Financier_log")))

                  Dim tName As String = uUser.First_name
                  uUser.Preferences_changed = True
                  Preferences_write_one("User_first_name", "Robin")
                  ' Blanked so that the assertion can pass only if Preferences_load reads Robin
                  ' back from the database.
                  uUser.First_name = ""
                  Preferences_load(False)
                  Assert.Equal("Robin", uUser.First_name)
                  ' The second write puts back the name saved at the start so later tests see the
                  ' user unchanged.
                  uUser.Preferences_changed = True
                  Preferences_write_one("User_first_name", tName)
                  uUser.First_name = tName

                  Dim tDs As New OBTELIO_memoryDataSet
                  Dim tAdapter As New OBTELIO_memoryDataSetTableAdapters.Financier_Fp_lineTableAdapter
                  tDs.Financier_Fp_line.AddFinancier_Fp_lineRow(999, "Grocer", "Food", "Cash", 10, 12.5, "", 1)
                  ' The new row is the only change in the data set, so Update inserts it and
                  ' returns 1.
                  Assert.Equal(1, tAdapter.Update(tDs))
                  tAdapter.InitCommandCollection()
                  ' Command 0 is rebuilt and narrowed to FP_Id 999, so Fill reads back only the
                  ' row just inserted.
                  tAdapter._commandCollection(0).CommandText = "SELECT * FROM Financier_Fp_line WHERE FP_Id=999"
                  Assert.Equal(1, tAdapter.Fill(tDs.Financier_Fp_line))
                  Assert.Equal(12.5, tDs.Financier_Fp_line(0).Actual_Amount)
                  Scalar("DELETE FROM Financier_Fp_line WHERE FP_Id=999")
                  uOp.Event_ = ""
              End Sub)
    End Sub

    <Fact>
    Public Sub The_sample_plan_check_adds_no_lines_to_a_sample_plan_that_has_lines()
        P.Run(Sub()
                  ' The saved ids are restored in Finally so other tests keep the program's
                  ' current account and plan.
                  Dim tAccount As Integer = gBas.Account_id
                  Dim tFp As Integer = gFp.Fp_id
                  Try
                      uOp.Event_ = "Database test"
                      gBas.Account_id = CInt(Scalar("SELECT Id FROM Financier_Bank_account WHERE Name='Sample bank account'"))
                      Dim tPlan As Integer = CInt(Scalar("SELECT Id FROM Financier_Fp WHERE Bank_accountId=" & gBas.Account_id))
                      ' A line of the user's own beside the sample's thirteen.
                      Scalar("INSERT INTO Financier_Fp_line (FP_Id, Item_, Description, Actual_Amount) VALUES (" & tPlan & ", 14, 'Own line', 1)")
                      Dim tCount As String = "SELECT COUNT(*) FROM Financier_Fp_line WHERE FP_Id=" & tPlan
                      Dim tLines As Integer = CInt(Scalar(tCount))
                      ' tLines already counts the own line, so an unchanged count shows the check
                      ' added none of the sample's lines.
                      Database_.Insert_sample_financial_plan(False)
                      Assert.Equal(tLines, CInt(Scalar(tCount)))
                  Finally
                      gBas.Account_id = tAccount : gFp.Fp_id = tFp : uOp.Event_ = ""
                      Scalar("DELETE FROM Financier_Fp_line WHERE Description='Own line'")
                  End Try
              End Sub)
    End Sub
End Class
