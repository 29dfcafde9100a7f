Imports Financier

<Collection("Program")>
Public Class Settings_tests
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        ' xUnit builds a new instance of the class for each test, so Reset runs before every test
        ' here.
        P = tProgram : P.Reset()
    End Sub

    <Fact>
    Public Sub Settings_okay_writes_preferences_that_load_back()
        P.Run(Sub()
                  P.Main.SettingsToolStripMenuItem.PerformClick()
                  P.Main.txtSettings_first_name.Text = "Robin"
                  P.Main.scrolSettings_speech.Value = 1
                  P.Main.rdoSettings_start_last_tab.Checked = True
                  P.Main.btnSettings_okay.PerformClick()
              End Sub)
        ' Each value is changed to differ from what Okay saved, so the asserts pass only if
        ' Preferences_load reads the saved values back.
        P.Run(Sub()
                  uUser.First_name = "" : uUser.Speech = 2 : uUser.Start_home_tab = enumStandard_off_on.On_
                  Preferences_load(False)
              End Sub)
        Assert.Equal("Robin", uUser.First_name)
        Assert.Equal(1, CInt(uUser.Speech))
        ' Choosing to start on the last tab is stored as the home-tab start being Off.
        Assert.Equal(enumStandard_off_on.Off, uUser.Start_home_tab)
    End Sub

    <Fact>
    Public Sub First_run_wizard_step_survives_a_reload_of_preferences()
        P.Run(Sub()
                  P.Main.FirstRunWizardToolStripMenuItem.PerformClick()
                  ' One Next from the wizard's start moves it to step 2. Zeroing the step below
                  ' shows that the reload brings it back.
                  P.Main.btnFirst_run_next.PerformClick()
              End Sub)
        Assert.Equal(2, CInt(uUser.First_run_wizard_step))
        P.Run(Sub()
                  uUser.First_run_wizard_step = 0
                  Preferences_load(False)
              End Sub)
        Assert.Equal(2, CInt(uUser.First_run_wizard_step))
        Assert.True(uUser.First_run_wizard)
    End Sub

    <Fact>
    Public Sub Repeat_last_announcement_speaks_at_the_default_speech_level()
        ' The speech device writes what it says to standard output.
        Dim tSpoken As New IO.StringWriter, tOut As IO.TextWriter = Console.Out
        P.Run(Sub()
                  uUser.Speech = 2
                  P.Main.SettingsToolStripMenuItem.PerformClick()
                  ' Output is redirected only for the one click and is restored before Cancel.
                  Console.SetOut(tSpoken)
                  P.Main.btnSettings_repeat_last_announcement.PerformClick()
                  Console.SetOut(tOut)
                  P.Main.btnSettings_cancel.PerformClick()
              End Sub)
        Assert.NotEqual("", tSpoken.ToString())
    End Sub
End Class
