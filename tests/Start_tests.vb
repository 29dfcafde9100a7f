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

    <Fact>
    Public Sub After_a_start_that_ended_before_the_first_run_completed_the_wizards_Next_shows_the_sample_plan()
        ' Such a start (e.g. ended at a refused e-mail address) leaves the first run not completed,
        ' so the next start (start-up from the Load's part 2 on) runs it again over the sample
        ' account already stored.
        P.Run(Sub()
                  Preferences_write_one("First_run_completed_date", #1/1/1904#)
                  uApp.Initialising = True : uApp.Startup_sequence = 6
                  P.Main.frmMain_Load_part_02()
              End Sub)
        P.Run(Sub()
                  P.Main.FirstRunWizardToolStripMenuItem.PerformClick()
                  P.Main.btnFirst_run_next.PerformClick()
              End Sub)
        Assert.Equal(0, uError.Number)
        Assert.Equal(2, CInt(uUser.First_run_wizard_step))
        ' The sample account's plan, for the week ending 9 January 2000.
        Assert.Equal("Sample bank account", P.Read(Function() gBas.Account_name))
        Assert.Equal(#1/9/2000#, P.Read(Function() gFp.Fp_date))
    End Sub

    <Fact>
    Public Sub A_start_whose_last_tab_is_not_shown_opens_on_Home()
        P.Past_the_wizard()
        ' The Diagnostic tab was the last one used; a user who is not an administrator does not
        ' have it at the next start.
        P.Run(Sub()
                  P.Main.tabControl_main.SelectTab(P.Main.tabHome)
                  P.Main.tabControl_main.TabPages.Remove(P.Main.tabDiagnostic)
                  uUser.Tab_last = P.Main.tabDiagnostic.Name : uUser.Start_home_tab = enumStandard_off_on.Off
                  uApp.Initialising = True : uApp.Startup_sequence = 30
                  P.Main.frmMain_Load_part_02()
              End Sub)
        ' Start-up went on past the tabs (stage 31) with no error prompt.
        Assert.InRange(uApp.Startup_sequence, 31, 37)
        Assert.False(uDialogue.Active)
        Assert.Equal("tabHome", uUser.Tab_last)
        Assert.Same(P.Main.tabHome, P.Read(Function() P.Main.tabControl_main.SelectedTab))
    End Sub

    <Fact>
    Public Sub A_first_start_does_not_size_the_window_to_nothing_before_maximising_it()
        ' A first start has no window size stored yet (zero), and its window is not yet maximised.
        Dim tSmallest As Integer = Integer.MaxValue
        Dim tSized As EventHandler = Sub() tSmallest = Math.Min(tSmallest, Math.Min(P.Main.Width, P.Main.Height))
        P.Run(Sub()
                  P.Main.WindowState = Windows.Forms.FormWindowState.Normal
                  AddHandler P.Main.SizeChanged, tSized
                  uUser.Main_height = 0 : uUser.Main_width = 0 : uApp.First_run_in_progress = True
                  uApp.Initialising = True : uApp.Startup_sequence = 28
                  P.Main.frmMain_Load_part_02()
                  RemoveHandler P.Main.SizeChanged, tSized
                  uApp.First_run_in_progress = False
              End Sub)
        Assert.True(tSmallest > 100, "The window passed through " & tSmallest & " px.")
    End Sub
End Class
