' Rebuilding a mirror drive (a click on the unit, then the Rebuild group; or Tools > DupliDisk (n)
' > Rebuild Drive): the confirmation, Next, progress from the unit's status, the end message with
' the error list in Rebuild.log; Cancel stops it. Duplicating on a Duplicator unit (the group
' reads "Duplicate" for it): Next sends (21,0), progress, the end; Cancel stops it. And the rules
' these rest on: the rebuild status block is decoded only under its signature.
Public Class RebuildTests
    Implements IDisposable

    Public Sub New()
        TestApp.Start()
        TestApp.NoHelpFile(ConfigurationTabs, RebuildHelp)
        ' The device stand-in runs each rebuild or duplication this long (units.txt says 20 s).
        Environment.SetEnvironmentVariable("DD4_REBUILD_SECONDS", "6")
        TestApp.Main.LoadHomePanel()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("DD4_REBUILD_SECONDS", Nothing)
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.OK
        For Each device As Integer In {Units.Of("Raid-1"), Units.Of("Duplicator")}
            If mySysInfo.Devices(device).DupliInfo.RebuildIsInProgress Then
                ActiveDupliDisk = device
                TestApp.Main.CancelRebuild()
            End If
        Next
        TestApp.Main.LoadHomePanel()
    End Sub

    ' A left click on the unit's picture on the home panel, then a click on the Rebuild group.
    Private Shared Sub OpenRebuildGroup(ByVal device As Integer)
        Units.ClickPicture(device)
        TestApp.Main.uxplbarNavigationBar.ActiveGroup = TestApp.Main.uxplbarNavigationBar.Groups("Rebuild")
    End Sub

    ' The Duplicator's Rebuild group in the first duplicator style, the unit's own style given back
    ' once the group is open.
    Private Shared Sub OpenDuplication(ByVal dup As Integer)
        Dim style As Byte = mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType
        Try
            TestApp.AnswerMessageBox(System.Windows.Forms.DialogResult.OK,
                                     Sub()
                                         mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType = 0
                                         OpenRebuildGroup(dup)
                                     End Sub)
        Finally
            mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType = style
        End Try
    End Sub

    Private Shared Function Shown(ByVal before As Integer, ByVal text As String) As Boolean
        SyncLock TestApp.Messages
            Return TestApp.Messages.Skip(before).Contains(text)
        End SyncLock
    End Function

    ' What this run added to the unit's Rebuild.log (from its last start line on).
    Private Shared Function LastRun(ByVal device As Integer, ByVal start As String) As String
        Dim log As String = IO.File.ReadAllText(ModuleFuncs.RebuilLogsFile(CByte(device)))
        Return log.Substring(log.LastIndexOf(start))
    End Function

    <Fact>
    Public Sub RebuildRunsWithProgressAndEndsWithItsMessageAndTheErrorList()
        Dim raid As Integer = Units.Of("Raid-1")
        TestApp.Blank(TestApp.DeviceFile(raid, "channel1.img"))
        Dim before As Integer = TestApp.Messages.Count
        Dim progress As Integer = 0

        OpenRebuildGroup(raid)
        Assert.Equal("Rebuild Conformation", RequestedFunction)
        TestApp.Click(TestApp.Main.PicNext)
        Assert.True(TestApp.Pump(30, Function()
                                         progress = Math.Max(progress, TestApp.Main.UltraProgressScreen.Value)
                                         Return Shown(before, "Rebuild process completed succesfully.")
                                     End Function))

        Assert.InRange(progress, 1, 99)
        Assert.False(mySysInfo.Devices(raid).DupliInfo.RebuildIsInProgress)
        Assert.Equal(IO.File.ReadAllBytes(TestApp.DeviceFile(raid, "channel0.img")), IO.File.ReadAllBytes(TestApp.DeviceFile(raid, "channel1.img")))
        ' The unit (units.txt: errors=2) reports a read error on the source and a write error on
        ' the mirror.
        Dim log As String = LastRun(raid, "Starting Rebuild")
        Assert.Contains("Total Logs - 2", log)
        Assert.Contains("(1) Error Reading Channel - 0", log)
        Assert.Contains("(2) Error Writing Channel - 1", log)
        Assert.Contains("Error Type - Bad Status(9)", log)
    End Sub

    <Fact>
    Public Sub CancelStopsARunningRebuild()
        Dim raid As Integer = Units.Of("Raid-1")
        Environment.SetEnvironmentVariable("DD4_REBUILD_SECONDS", "60")
        TestApp.Blank(TestApp.DeviceFile(raid, "channel1.img"))
        Dim before As Integer = TestApp.Messages.Count

        OpenRebuildGroup(raid)
        TestApp.Click(TestApp.Main.PicNext)
        Assert.True(TestApp.Pump(10, Function() mySysInfo.Devices(raid).DupliInfo.RebuildIsInProgress))
        Assert.Equal("Rebuilding", RequestedFunction)
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes
        TestApp.Click(TestApp.Main.PicCancel)

        Assert.True(Shown(before, "Cancel Rebuilding?"))
        Assert.False(mySysInfo.Devices(raid).DupliInfo.RebuildIsInProgress)
        Assert.False(mySysInfo.Devices(raid).DupliInfo.DupliDisk.ProgressBar.Visible)
        Assert.EndsWith("Rebuild canceled by user", LastRun(raid, "Starting Rebuild").TrimEnd())
        ' The unit stopped: standby, ended by abort, the end of the mirror never written.
        Assert.True(TestApp.Pump(10, Function() mySysInfo.Devices(raid).DupliInfo.RaidArray.RebuildUnitSubStatus = ReBuildSubStatus.Aborted))
        Assert.Equal(0, CInt(mySysInfo.Devices(raid).DupliInfo.RaidArray.RebuildUnitStatus))
        Dim mirror As Byte() = IO.File.ReadAllBytes(TestApp.DeviceFile(raid, "channel1.img"))
        Assert.True(mirror.Skip(mirror.Length - 4096).All(Function(b) b = 0))
        Assert.False(Shown(before, "Rebuild process completed succesfully."))
    End Sub

    <Fact>
    Public Sub DuplicateCopiesTheSourceOntoBothTargets()
        Dim dup As Integer = Units.Of("Duplicator")
        Dim style As Byte = mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType
        TestApp.Blank(TestApp.DeviceFile(dup, "channel1.img"))
        TestApp.Blank(TestApp.DeviceFile(dup, "channel2.img"))
        Dim before As Integer = TestApp.Messages.Count
        Dim progress As Integer = 0
        Try
            ' No plain message box shows on the way to the duplication screen.
            Assert.Null(TestApp.AnswerMessageBox(System.Windows.Forms.DialogResult.OK,
                                     Sub()
                                         ' The first duplicator style: one source onto the other two channels.
                                         mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType = 0
                                         OpenRebuildGroup(dup)
                                         Assert.Equal("Duplicate", TestApp.Main.uxplbarNavigationBar.Groups("Rebuild").Text)
                                         Assert.Equal("Duplicator_2", RequestedFunction)
                                         TestApp.Click(TestApp.Main.PicNext)
                                         Assert.True(TestApp.Pump(30, Function()
                                                                          progress = Math.Max(progress, TestApp.Main.UltraProgressScreen.Value)
                                                                          Return Shown(before, "Rebuild process completed succesfully.")
                                                                      End Function))
                                     End Sub))
        Finally
            mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType = style
        End Try

        Assert.InRange(progress, 1, 99)
        Dim source As Byte() = IO.File.ReadAllBytes(TestApp.DeviceFile(dup, "channel0.img")).Take(4096).ToArray()
        Assert.Equal(source, IO.File.ReadAllBytes(TestApp.DeviceFile(dup, "channel1.img")).Take(4096))
        Assert.Equal(source, IO.File.ReadAllBytes(TestApp.DeviceFile(dup, "channel2.img")).Take(4096))
        Assert.Contains("Target Chanle(s) are - Channel - 2Channel - 3", LastRun(dup, "Starting Duplication"))
    End Sub

    <Fact>
    Public Sub CancelStopsARunningDuplication()
        Dim dup As Integer = Units.Of("Duplicator")
        Environment.SetEnvironmentVariable("DD4_REBUILD_SECONDS", "60")
        TestApp.Blank(TestApp.DeviceFile(dup, "channel2.img"))
        Dim before As Integer = TestApp.Messages.Count
        OpenDuplication(dup)
        TestApp.Click(TestApp.Main.PicNext)
        Assert.True(TestApp.Pump(10, Function() mySysInfo.Devices(dup).DupliInfo.RebuildIsInProgress))
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes
        TestApp.Click(TestApp.Main.PicCancel)

        Assert.True(Shown(before, "Cancel Duplicating?"))
        Assert.False(mySysInfo.Devices(dup).DupliInfo.RebuildIsInProgress)
        Assert.EndsWith("Rebuild canceled by user", LastRun(dup, "Starting Duplication").TrimEnd())
        Assert.True(TestApp.Pump(10, Function() mySysInfo.Devices(dup).DupliInfo.RaidArray.RebuildUnitSubStatus = ReBuildSubStatus.Aborted))
        Dim target As Byte() = IO.File.ReadAllBytes(TestApp.DeviceFile(dup, "channel2.img"))
        Assert.True(target.Skip(target.Length - 4096).All(Function(b) b = 0))
    End Sub

    ' A unit that refuses the duplication: its error is shown and nothing of a run is started.
    <Fact>
    Public Sub ARefusedDuplicationShowsTheErrorAndStartsNothing()
        Dim dup As Integer = Units.Of("Duplicator")
        Dim before As Integer = TestApp.Messages.Count
        Environment.SetEnvironmentVariable("DD4_REFUSE", "21,0")
        Try
            OpenDuplication(dup)
            Assert.True(TestApp.Pump(10, Function() TestApp.Main.CBCopyTolerance.Enabled))
            TestApp.Click(TestApp.Main.PicNext)
        Finally
            Environment.SetEnvironmentVariable("DD4_REFUSE", Nothing)
        End Try

        Assert.True(Shown(before, TestApp.Main.GetDD4ErrorType(3)))
        Assert.True(TestApp.Main.CBCopyTolerance.Enabled)
    End Sub

    ' The Rebuild group serves the unit that is selected: after the Duplicator was clicked (the
    ' group then reads "Duplicate"), Tools > DupliDisk (n) > Rebuild Drive still rebuilds the RAID-1
    ' unit.
    <Fact>
    Public Sub ToolsRebuildDriveAfterTheDuplicatorWasSelectedRebuildsTheRaidUnit()
        Dim raid As Integer = Units.Of("Raid-1"), dup As Integer = Units.Of("Duplicator")
        Units.ClickPicture(dup)
        Assert.Equal("Duplicate", TestApp.Main.uxplbarNavigationBar.Groups("Rebuild").Text)
        TestApp.Main.LoadHomePanel()

        Dim rebuildDrive As System.Windows.Forms.MenuItem = TestApp.Main.MenuItemTools.MenuItems.Cast(Of System.Windows.Forms.MenuItem) _
            .SelectMany(Function(m) m.MenuItems.Cast(Of System.Windows.Forms.MenuItem)) _
            .Single(Function(m) m.Text = "Rebuild Drive" AndAlso CInt(m.Tag) = raid)
        rebuildDrive.PerformClick()

        Assert.Equal(raid, ActiveDupliDisk)
        Assert.Equal("Rebuild", TestApp.Main.uxplbarNavigationBar.Groups("Rebuild").Text)
        Assert.Equal("Rebuild Conformation", RequestedFunction)
    End Sub

    ' The status block is read only when it starts with the whole eight-character signature.
    <Fact>
    Public Sub OnlyAStatusBlockSignedBRIRELIAIsDecoded()
        Dim raid As Integer = Units.Of("Raid-1")
        Dim savedBuffer As Byte() = mySysInfo.Devices(raid).DupliInfo.RebuildBuffer
        Dim savedTask = mySysInfo.Devices(raid).DupliInfo.Rebuild
        Try
            Dim block(512) As Byte
            System.Text.Encoding.ASCII.GetBytes("BRIRELIA").CopyTo(block, 0)
            block(EzImage.GetUtiltyBufferMemberOffset(UtilityMemberInfo.Status)) = Rebuild.RebuildInProgress
            block(EzImage.GetUtiltyBufferMemberOffset(UtilityMemberInfo.Precent)) = 42
            block(EzImage.GetUtiltyBufferMemberOffset(UtilityMemberInfo.TotalPartition)) = 3
            block(EzImage.GetUtiltyBufferMemberOffset(UtilityMemberInfo.CurrentPartition)) = 1
            mySysInfo.Devices(raid).DupliInfo.RebuildBuffer = block

            Assert.True(TestApp.Main.UpdateRebuildTaskPointers(raid))
            Assert.Equal(Rebuild.RebuildInProgress, CType(mySysInfo.Devices(raid).DupliInfo.Rebuild.Status, Rebuild))
            Assert.Equal(42, CInt(mySysInfo.Devices(raid).DupliInfo.Rebuild.Pecent))
            Assert.Equal("Processing Partition - 2 out of (3) Partitions", TestApp.Main.GetCurrentRebuildPartition(CByte(raid)))

            block(7) = AscW("X"c)
            block(EzImage.GetUtiltyBufferMemberOffset(UtilityMemberInfo.Precent)) = 7
            Assert.False(TestApp.Main.UpdateRebuildTaskPointers(raid))
            Assert.Equal(42, CInt(mySysInfo.Devices(raid).DupliInfo.Rebuild.Pecent))
        Finally
            mySysInfo.Devices(raid).DupliInfo.RebuildBuffer = savedBuffer
            mySysInfo.Devices(raid).DupliInfo.Rebuild = savedTask
        End Try
    End Sub

End Class
