Imports System.IO
Imports Financier

<Collection("Program")>
Public Class Diagnostic_tests
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        P = tProgram : P.Reset()
    End Sub

    ''' <summary>
    ''' Opens the Diagnostic tab through its preparation: Settings' Run Diagnostic button is hidden
    ''' for the rest of the session once an administrator login is refused (Window_tests).
    ''' </summary>
    Private Sub Diagnostic_tab_open()
        P.Run(Sub() P.Main.tabDiagnostic_preparation())
    End Sub

    <Fact>
    Public Sub Environment_dump_writes_this_machines_environment_and_screen_and_shows_it()
        Diagnostic_tab_open()
        P.Run(Sub()
                  ' An old date here lets the later assertion see that the dump moved it to today.
                  uApp.Environment_dump_completed_date = #1/1/1904#
                  P.Main.btnDiagnostic_environment_dump.PerformClick()
              End Sub)

        ' Read after Run returns, from the GalnoTor Systems folder under the test profile.
        Dim tDump As String = File.ReadAllText(Path.Combine(P.Profile, "GalnoTor Systems", "Environment dump.txt"))
        Dim tScreen As Drawing.Rectangle = Windows.Forms.Screen.PrimaryScreen.Bounds
        Assert.Contains("Screen resolution: " & tScreen.Width & " by " & tScreen.Height & ".", tDump)
        Assert.Contains("USERNAME=tester", tDump)
        Assert.Equal(Date.Today, uApp.Environment_dump_completed_date)
        Assert.Contains("End of report.", P.Read(Function() P.Main.txtDiagnostic_result.Text))
    End Sub

    <Fact>
    Public Sub Check_memory_structure_puts_back_a_dropped_column()
        ' The .mdb file holds SQLite data, as the OleDb stub opens Data Source as a SQLite file,
        ' so the test edits it with the sqlite3 tool behind the program's back.
        Dim tDb As String = Path.Combine(P.Profile, "GalnoTor Systems", "OBTELIO_memory.mdb")
        ' Each call runs a fresh query and returns sqlite3's raw text, one column name a line, so
        ' the checks below match substrings.
        Dim tColumns = Function() Sqlite(tDb, "SELECT name FROM pragma_table_info('Financier_Setaside')")
        Sqlite(tDb, "ALTER TABLE Financier_Setaside DROP COLUMN Note")
        Assert.DoesNotContain("Note", tColumns())
        ' A user's own set-aside named as the check's test row is not deleted with it.
        Sqlite(tDb, "INSERT INTO Financier_Setaside (Name, Amount, Bank_accountId) VALUES ('Test', 5, 99)")

        Diagnostic_tab_open()
        P.Run(Sub() P.Main.btnDiagnostic_check_memory_structure.PerformClick())

        Assert.Contains("Diagnostic check memory structure check completion.", P.Read(Function() P.Main.txtDiagnostic_result.Text))
        Assert.Contains("Note", tColumns())
        ' Trim drops the line end sqlite3 prints; a count of 1 shows the user's own Test row
        ' survived the check.
        Assert.Equal("1", Sqlite(tDb, "SELECT COUNT(*) FROM Financier_Setaside WHERE Name='Test'").Trim())
        Sqlite(tDb, "DELETE FROM Financier_Setaside WHERE Bank_accountId=99")
        Assert.Equal(Date.Today, uApp.Memory_check_completed_date)
    End Sub

    ''' <summary>
    ''' Passes the path and the statement each in double quotes, so the statement must contain none;
    ''' standard output is read to the end before WaitForExit so a full pipe cannot block the tool.
    ''' </summary>
    Private Shared Function Sqlite(tDb As String, tSql As String) As String
        Dim tInfo As New ProcessStartInfo("sqlite3", """" & tDb & """ """ & tSql & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using tProcess As Process = Process.Start(tInfo)
            Dim tOut As String = tProcess.StandardOutput.ReadToEnd()
            tProcess.WaitForExit()
            Return tOut
        End Using
    End Function
End Class
