' The start finds the simulated units and shows a panel for each on the home panel.
Public Class StartupTests

    <Fact>
    Public Sub StartShowsOnePanelPerUnitOnTheHomePanel()
        TestApp.Start()
        Assert.Equal(3, TestApp.Main.PanelDupliDisks.Controls.Count)
        Assert.Equal("Valid", mySysInfo.License)
    End Sub

    ' File > Close and closing the window hide it; the tray's first item shows it again.
    <Fact>
    Public Sub CloseHidesTheWindowAndTheTrayShowsItAgain()
        TestApp.Start()
        TestApp.Main.mnuCloseApp.PerformClick()
        Assert.False(TestApp.Main.Visible)
        ' A right click on the tray icon names the first item after the window's state.
        GetType(App).GetMethod("mNotify_MouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {App.mNotify, New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Right, 1, 0, 0, 0)})
        Assert.Equal("Show EzRaid Application", App.mNotify.ContextMenu.MenuItems(0).Text)
        App.mNotify.ContextMenu.MenuItems(0).PerformClick()
        Assert.True(TestApp.Main.Visible)
        TestApp.Main.Close()
        Assert.False(TestApp.Main.IsDisposed)
        Assert.False(TestApp.Main.Visible)
        TestApp.Main.Show()
    End Sub

    ' Help > About lists the program and the device library's components with their
    ' versions; the tray's About shows the program's version.
    <Fact>
    Public Sub AboutListsTheComponentVersions()
        TestApp.Start()
        TestApp.Main.mnuAboutApp.PerformClick()
        Dim names As New List(Of String)
        For Each row As DataRowView In TestApp.Main.cmbModuleVersions.Items
            names.Add(row("Name") & " " & row("Version"))
        Next
        Assert.Equal("Application " & App.VersionString(), names(0))
        Assert.StartsWith("EzImage.dll ", names(1))
        TestApp.Messages.Clear()
        App.mNotify.ContextMenu.MenuItems(2).PerformClick()
        TestApp.Pump(5, Function() TestApp.Messages.Count > 0)
        Assert.StartsWith("EzRaid Application v." & App.VersionString(), TestApp.Messages(0))
        TestApp.Main.LoadHomePanel()
    End Sub

End Class
