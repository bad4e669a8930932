' The home panel: each unit's panel holds its channel buttons, LEDs and tips, drawn by the loader
' of its kind, and the unit's timer keeps them current.
Public Class HomePanelTests

    Public Sub New()
        TestApp.Start()
    End Sub

    Private Shared Function Tip(ByVal control As System.Windows.Forms.Control) As String
        Return TestApp.Main.ToolTipManager.GetUltraToolTip(control).ToolTipText
    End Function

    <Fact>
    Public Sub EachUnitShowsItsChannelsAndItsTimerKeepsThemCurrent()
        Dim raid As Integer = Units.Of("Raid-1")
        With mySysInfo.Devices(raid).DupliInfo.DupliDisk
            Assert.Equal({"(R/W)", "(W/O)"}, { .Channels(0).Text, .Channels(1).Text})
            Assert.StartsWith("Channel - (1) (Primary) - Active for Read/Write" & vbCrLf & "WDC WD5000AAKS-00A7B0", Tip(.Channels(0)))
            Assert.Contains("Array Status" & vbTab & "- ", Tip(.Dupli))
            Assert.NotNull(.ChannelsLed(1).Image)
            Assert.NotNull(.StatusLed.Image)
        End With
        Assert.Equal(3, mySysInfo.Devices(Units.Of("Duplicator")).DupliInfo.DupliDisk.Channels.Count(Function(c) c IsNot Nothing))
        Assert.Equal(2, mySysInfo.Devices(Units.Of("EzCopy")).DupliInfo.DupliDisk.Channels.Count(Function(c) c IsNot Nothing))

        ' What the panel shows goes stale; the next tick of the unit's timer reads the unit again.
        mySysInfo.Devices(raid).DupliInfo.DupliDisk.Channels(1).Text = ""
        mySysInfo.Devices(raid).DupliInfo.DupliDisk.ChannelsLed(1).Image = Nothing
        TestApp.Main.SetToolTip(mySysInfo.Devices(raid).DupliInfo.DupliDisk.Dupli, "stale")
        Assert.True(TestApp.Pump(12, Function() mySysInfo.Devices(raid).DupliInfo.DupliDisk.Channels(1).Text = "(W/O)"))
        Assert.NotNull(mySysInfo.Devices(raid).DupliInfo.DupliDisk.ChannelsLed(1).Image)
        Assert.Contains("Identical Data", Tip(mySysInfo.Devices(raid).DupliInfo.DupliDisk.Dupli))
    End Sub

    <Fact>
    Public Sub EachChannelsDriveSerialNumberIsReadAsText()
        Assert.Equal("WD-WCASY7654321", mySysInfo.Devices(Units.Of("Raid-1")).DupliInfo.RaidArray.Channels(1).Serial_Number.TrimEnd())
    End Sub

End Class
