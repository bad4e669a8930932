' J1/J2: the start finds the simulated units and shows a panel for each on the home panel.
Public Class StartupTests

    <Fact>
    Public Sub StartShowsOnePanelPerUnitOnTheHomePanel()
        TestApp.Start()
        Assert.Equal(3, TestApp.Main.PanelDupliDisks.Controls.Count)
        Assert.Equal("Valid", mySysInfo.License)
    End Sub

    ' J21: File > Close and closing the window hide it; the tray's first item shows it again.
    <Fact>
    Public Sub CloseHidesTheWindowAndTheTrayShowsItAgain()
        TestApp.Start()
        TestApp.Main.mnuCloseApp.PerformClick()
        Assert.False(TestApp.Main.Visible)
        App.mNotify.ContextMenu.MenuItems(0).Text = "Show EzRaid Application"
        App.mNotify.ContextMenu.MenuItems(0).PerformClick()
        Assert.True(TestApp.Main.Visible)
        TestApp.Main.Close()
        Assert.False(TestApp.Main.IsDisposed)
        Assert.False(TestApp.Main.Visible)
        TestApp.Main.Show()
    End Sub

End Class
