Imports Financier

<Collection("Program")>
Public Class Start_tests
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        P = tProgram : P.Reset()
    End Sub

    <Fact>
    Public Sub Start_on_a_fresh_profile_reaches_its_last_stage()
        ' 33 when start-up resumed from the answered prompt, 37 when the Load itself went on after it.
        Assert.InRange(P.Start_sequence_reached, 33, 37)
        Assert.Equal(0, uApp.Terminating)
        Assert.Contains("ready", P.Start_status.ToLower)
        Assert.True(IO.File.Exists(IO.Path.Combine(P.Profile, "GalnoTor Systems", "OBTELIO_memory.mdb")))
        Assert.Contains("session begin", IO.File.ReadAllText(uApp.Log_loc))
    End Sub
End Class
