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

    <Fact>
    Public Sub A_made_up_administrator_login_is_refused_and_the_password_tab_hidden_the_plan_tabs_kept()
        P.Past_the_wizard()
        P.Run(Sub()
                  P.Main.AdministratorLoginToolStripMenuItem.PerformClick()
                  P.Main.txtPw_username.Focus()
                  P.Main.txtPw_username.Text = "mallory"
                  P.Main.txtPw_password.Focus()
                  P.Main.txtPw_password.Text = "guess123"
                  ' Leaving the password box enables Okay and gives it the focus, as Tab does.
                  P.Main.btnPw_cancel.Focus()
                  P.Main.btnPw_okay.PerformClick()
              End Sub)

        Assert.False(uOp.Administer)
        Assert.False(P.Read(Function() P.Main.tabControl_main.TabPages.Contains(P.Main.tabPassword)))
        Assert.True(P.Read(Function() P.Main.tabControl_main.TabPages.Contains(P.Main.tabFinPlan) And P.Main.tabControl_main.TabPages.Contains(P.Main.tabSas)))
        Assert.Contains("Administration login attempt failed.", P.Read(Function() P.Main.ToolStripStatusLabel1.Text))
        Assert.Equal("", P.Read(Function() P.Main.txtPw_password.Text))
    End Sub

End Class
