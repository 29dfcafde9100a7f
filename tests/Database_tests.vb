Imports System.Globalization
Imports System.Threading
Imports Financier

''' <summary>The memory database through the program's own routines, and the Jet rules they rest on.</summary>
<Collection("Program")>
Public Class Database_tests
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        P = tProgram : P.Reset()
    End Sub

    Private Function Scalar(tSql As String) As Object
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
                  Dim tLog_rows As Integer = CInt(Scalar("SELECT COUNT(*) FROM Financier_log"))
                  Dim tLocals As New udtLocals With {.Subr = "Database test", .Step_ = "Log a row"}
                  uOp.Event_ = "Database test"
                  Log_write(tLocals)
                  Assert.Equal(tLog_rows + 1, CInt(Scalar("SELECT COUNT(*) FROM Financier_log")))

                  Dim tName As String = uUser.First_name
                  uUser.Preferences_changed = True
                  Preferences_write_one("User_first_name", "Robin")
                  uUser.First_name = ""
                  Preferences_load(False)
                  Assert.Equal("Robin", uUser.First_name)
                  uUser.Preferences_changed = True
                  Preferences_write_one("User_first_name", tName)
                  uUser.First_name = tName

                  Dim tDs As New OBTELIO_memoryDataSet
                  Dim tAdapter As New OBTELIO_memoryDataSetTableAdapters.Financier_Fp_lineTableAdapter
                  tDs.Financier_Fp_line.AddFinancier_Fp_lineRow(999, "Grocer", "Food", "Cash", 10, 12.5, "", 1)
                  Assert.Equal(1, tAdapter.Update(tDs))
                  tAdapter.InitCommandCollection()
                  tAdapter._commandCollection(0).CommandText = "SELECT * FROM Financier_Fp_line WHERE FP_Id=999"
                  Assert.Equal(1, tAdapter.Fill(tDs.Financier_Fp_line))
                  Assert.Equal(12.5, tDs.Financier_Fp_line(0).Actual_Amount)
                  Scalar("DELETE FROM Financier_Fp_line WHERE FP_Id=999")
                  uOp.Event_ = ""
              End Sub)
    End Sub

    <Fact>
    Public Sub Jet_error_texts_the_error_handler_acts_on()
        Dim tMessages As New List(Of String)
        For Each tSql As String In {"SELECT * FROM No_such_table",
                                    "INSERT INTO Financier_Setaside (No_such_field) VALUES (1)",
                                    "SELECT No_such_field FROM Financier_Setaside",
                                    "ALTER TABLE Financier_Setaside ADD [Name] Text"}
            Try
                Scalar(tSql)
                tMessages.Add("")
            Catch ex As Exception
                tMessages.Add(ex.Message)
            End Try
        Next
        Assert.Contains("cannot find the input table or query 'No_such_table'", tMessages(0))
        Assert.Equal("The INSERT INTO statement contains the following unknown field name: 'No_such_field'.  Make sure you have typed the name correctly, and try the operation again.", tMessages(1))
        Assert.Equal("No value given for one or more required parameters.", tMessages(2))
        Assert.Contains("already exists", tMessages(3))
    End Sub

    <Fact>
    Public Sub Dates_sort_by_date_whatever_the_culture_and_yes_no_is_never_null()
        Dim tCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            ' The program writes dates with the current culture; an English (UK) user writes 02/03/2030 for 2 March.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB")
            For Each d As Date In {#3/2/2030#, #12/1/2029#, #2/20/2030#}
                Scalar("INSERT INTO Financier_Setaside (Bank_accountId, Name, Amount, Updated) VALUES (998, 'Dates', 1, '" & Format(d, "dd/MM/yyyy") & "')")
            Next
            Dim tDb As New udtDatabase_oledb
            P.Run(Sub()
                      uOp.Event_ = "Database test"
                      tDb_point_to_uMemory_fn(tDb)
                      tDb.Table_name = "Financier_Setaside"
                      tDb.Cmd_str = "SELECT Updated, Reserve FROM Financier_Setaside WHERE Bank_accountId=998 ORDER BY Updated"
                      Database_general(tDb)
                      uOp.Event_ = ""
                  End Sub)
            Dim tRows = tDb.Dataset.Tables("Financier_Setaside").Rows
            Assert.Equal({#12/1/2029#, #2/20/2030#, #3/2/2030#}, {CDate(tRows(0)(0)), CDate(tRows(1)(0)), CDate(tRows(2)(0))})
            Assert.False(CBool(tRows(0)("Reserve")))
        Finally
            Thread.CurrentThread.CurrentCulture = tCulture
            Scalar("DELETE FROM Financier_Setaside WHERE Bank_accountId=998")
        End Try
    End Sub
End Class
