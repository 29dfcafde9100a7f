Imports Financier

Public Class Build_tests
    <Fact>
    Public Sub Main_window_builds_with_its_resources()
        Using f As New frmMain
            Assert.NotNull(f.Icon)
            Assert.NotNull(f.NewToolStripMenuItem.Image)
            Assert.True(f.tabControl_main.TabPages.Contains(f.tabHome))
        End Using
    End Sub
End Class
