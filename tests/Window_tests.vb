Imports System.Windows.Forms
Imports Financier

<Collection("Program")>
Public Class Window_tests
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        P = tProgram : P.Reset()
    End Sub

    <Fact>
    Public Sub A_tab_change_runs_that_tabs_preparation()
        ' Choosing About from the menu selects its tab. That tab change is what fills the product
        ' label checked below.
        P.Run(Sub() P.Main.AboutToolStripMenuItem.PerformClick())
        Assert.Same(P.Read(Function() P.Main.tabAbout), P.Read(Function() P.Main.tabControl_main.SelectedTab))
        Assert.Equal("Application: Financier Personal Edition.", P.Read(Function() P.Main.lblAbout_product_name.Text))
        P.Run(Sub() P.Main.btnAbout_okay.PerformClick())
    End Sub

    <Fact>
    Public Sub A_made_up_administrator_login_is_refused_and_the_password_tab_hidden_the_plan_tabs_kept()
        ' Getting past the wizard first lets the test check that the failed login leaves the plan
        ' tabs in place.
        P.Past_the_wizard()
        P.Run(Sub()
                  P.Main.AdministratorLoginToolStripMenuItem.PerformClick()
                  ' Each box gets the focus before its text is set, as a user typing into it
                  ' would, so the boxes' focus handling runs in order.
                  P.Main.txtPw_username.Focus()
                  P.Main.txtPw_username.Text = "mallory"
                  P.Main.txtPw_password.Focus()
                  P.Main.txtPw_password.Text = "guess123"
                  ' Leaving the password box enables Okay and gives it the focus, as Tab does.
                  P.Main.btnPw_cancel.Focus()
                  P.Main.btnPw_okay.PerformClick()
              End Sub)

        ' A failed login leaves administration off, hides the password tab, reports the attempt in
        ' the status bar and clears the password box.
        Assert.False(uOp.Administer)
        Assert.False(P.Read(Function() P.Main.tabControl_main.TabPages.Contains(P.Main.tabPassword)))
        Assert.True(P.Read(Function() P.Main.tabControl_main.TabPages.Contains(P.Main.tabFinPlan) And P.Main.tabControl_main.TabPages.Contains(P.Main.tabSas)))
        Assert.Contains("Administration login attempt failed.", P.Read(Function() P.Main.ToolStripStatusLabel1.Text))
        Assert.Equal("", P.Read(Function() P.Main.txtPw_password.Text))
    End Sub

    ''' <summary>
    ''' The System Information tab, shown to an administrator: uOp.Administer is set here in place of
    ''' the login (the administrator's name and password stay hidden), then the tabs are shown as the
    ''' login's success shows them. Logged out again with ".".
    ''' </summary>
    <Fact>
    Public Sub The_system_information_tab_shows_the_environment_dump_and_each_system_property()
        P.Past_the_wizard()
        ' Finally logs out even when an assertion fails, so administration is not left on for
        ' later tests that use the same program.
        Try
            P.Run(Sub()
                      uOp.Administer = True
                      ' The tab-showing method is not public, so it is found by reflection and
                      ' invoked with no arguments.
                      GetType(frmMain).GetMethod("tabControl_main_tabs_show", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(P.Main, Nothing)
                      P.Main.tabControl_main.SelectedTab = P.Main.tabSystem_information
                  End Sub)
            Assert.Contains("Screen resolution", P.Read(Function() P.Main.txtSystem_information_environment_dump.Text))
            Dim tItems As ListViewItem() = P.Read(Function() P.Main.lstvSystem_information.Items.Cast(Of ListViewItem).ToArray())
            ' The list holds one row for each public property of SystemInformation.
            Assert.Equal(GetType(SystemInformation).GetProperties().Length, tItems.Length)
            ' SubItems counts the item itself, so a count of two means a name and one value per
            ' row.
            Assert.All(tItems, Sub(i) Assert.Equal(2, i.SubItems.Count))
        Finally
            P.Run(Sub()
                      P.Main.AdministratorLoginToolStripMenuItem.PerformClick()
                      P.Main.txtPw_username.Text = "."
                      P.Main.btnPw_okay.PerformClick()
                  End Sub)
        End Try
    End Sub
End Class
