' J1/J2: the start finds the simulated units and shows a panel for each on the home panel.
Public Class StartupTests

    <Fact>
    Public Sub StartShowsOnePanelPerUnitOnTheHomePanel()
        TestApp.Start()
        Assert.Equal(3, TestApp.Main.PanelDupliDisks.Controls.Count)
        Assert.Equal("Valid", mySysInfo.License)
    End Sub

End Class
