Imports Financier

<Collection("Program")>
Public Class Window_tests
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        P = tProgram : P.Reset()
    End Sub

    <Fact>
    Public Sub A_tab_change_runs_that_tabs_preparation()
        P.Run(Sub() P.Main.AboutToolStripMenuItem.PerformClick())
        Assert.Same(P.Read(Function() P.Main.tabAbout), P.Read(Function() P.Main.tabControl_main.SelectedTab))
        Assert.Equal("Application: Financier Personal Edition.", P.Read(Function() P.Main.lblAbout_product_name.Text))
        P.Run(Sub() P.Main.btnAbout_okay.PerformClick())
    End Sub
End Class
