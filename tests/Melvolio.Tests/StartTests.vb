''' <summary>The program starts through its own start and shows its main window and menus.</summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowStartsWithItsMenus()
        Ui.Start()
        Ui.Run(Sub()
                   Assert.True(Ui.Main.Visible)
                   Dim menus = Ui.Main.MS.Items.Cast(Of ToolStripItem)().Select(Function(m) m.Text.Replace("&", "")).ToList()
                   Assert.Equal({"File", "Create", "Edit", "View", "Translate", "Check", "Tools", "WebTools", "Help"}, menus)
                   Assert.True(Ui.Main.mnuFileOpenHgz.Enabled)
               End Sub)
    End Sub
End Class
