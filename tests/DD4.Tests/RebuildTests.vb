' J5, rebuilding a mirror drive (a click on the unit, then the Rebuild group; or Tools > DupliDisk (n)
' > Rebuild Drive): the confirmation, Next, progress from the unit's status, the end message with
' the error list in Rebuild.log; Cancel stops it. J6, duplicating on a Duplicator unit (the group
' reads "Duplicate" for it): Next sends (21,0), progress, the end; Cancel stops it. And the rules
' these rest on: the rebuild status block is decoded only under its signature.
Public Class RebuildTests
    Implements IDisposable

    Public Sub New()
        TestApp.Start()
        ' The tabs and the progress screen show help text read from BarMenuDD4.rtf beside the
        ' started exe: under the test runner that is the runner's folder, where there is none.
        For Each help As System.Windows.Forms.RichTextBox() In {ConfigurationTabs, RebuildHelp}
            For i As Integer = 0 To help.Length - 1
                If help(i) Is Nothing Then help(i) = New System.Windows.Forms.RichTextBox()
            Next
        Next
        ' The device stand-in runs each rebuild or duplication this long (units.txt says 20 s).
        Environment.SetEnvironmentVariable("DD4_REBUILD_SECONDS", "6")
        TestApp.Main.LoadHomePanel()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("DD4_REBUILD_SECONDS", Nothing)
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.OK
        For Each device As Integer In {Unit("Raid-1"), Unit("Duplicator")}
            If mySysInfo.Devices(device).DupliInfo.RebuildIsInProgress Then
                ActiveDupliDisk = device
                TestApp.Main.CancelRebuild()
            End If
        Next
        TestApp.Main.LoadHomePanel()
    End Sub

    Private Shared Function Unit(ByVal productType As String) As Integer
        Return Array.FindIndex(mySysInfo.Devices, Function(d) d.DupliInfo.ProductType = productType)
    End Function

    ' The file that holds a unit channel's disk (device stand-in: <data>/<index>-<name>/channelN.img).
    Private Shared Function ChannelFile(ByVal device As Integer, ByVal channel As Integer) As String
        Return Path.Combine(Directory.GetDirectories(Environment.GetEnvironmentVariable("DD4_DATA"), device & "-*").Single(), "channel" & channel & ".img")
    End Function

    Private Shared Sub Blank(ByVal file As String)
        IO.File.WriteAllBytes(file, New Byte(CInt(New FileInfo(file).Length) - 1) {})
    End Sub

    Private Shared Sub Click(ByVal control As System.Windows.Forms.Control)
        GetType(System.Windows.Forms.Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    ' A left click on the unit's picture on the home panel, then a click on the Rebuild group.
    Private Shared Sub OpenRebuildGroup(ByVal device As Integer)
        Dim picture As System.Windows.Forms.PictureBox = mySysInfo.Devices(device).DupliInfo.DupliDisk.Dupli
        GetType(System.Windows.Forms.Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(picture, New Object() {New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 10, 10, 0)})
        TestApp.Main.uxplbarNavigationBar.ActiveGroup = TestApp.Main.uxplbarNavigationBar.Groups("Rebuild")
    End Sub

    ' On its way to the duplication screen the program shows a plain MsgBox; this closes it.
    Private Shared Function CloseMsgBoxes() As System.Windows.Forms.Timer
        Dim closer As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each box As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.OfType(Of System.Windows.Forms.Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        Return closer
    End Function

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
        Dim raid As Integer = Unit("Raid-1")
        Blank(ChannelFile(raid, 1))
        Dim before As Integer = TestApp.Messages.Count
        Dim progress As Integer = 0

        OpenRebuildGroup(raid)
        Assert.Equal("Rebuild Conformation", RequestedFunction)
        Click(TestApp.Main.PicNext)
        Assert.True(TestApp.Pump(30, Function()
                                         progress = Math.Max(progress, TestApp.Main.UltraProgressBar1.Value)
                                         Return Shown(before, "Rebuild process completed succesfully.")
                                     End Function))

        Assert.InRange(progress, 1, 99)
        Assert.False(mySysInfo.Devices(raid).DupliInfo.RebuildIsInProgress)
        Assert.Equal(IO.File.ReadAllBytes(ChannelFile(raid, 0)), IO.File.ReadAllBytes(ChannelFile(raid, 1)))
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
        Dim raid As Integer = Unit("Raid-1")
        Environment.SetEnvironmentVariable("DD4_REBUILD_SECONDS", "60")
        Blank(ChannelFile(raid, 1))
        Dim before As Integer = TestApp.Messages.Count

        OpenRebuildGroup(raid)
        Click(TestApp.Main.PicNext)
        Assert.True(TestApp.Pump(10, Function() mySysInfo.Devices(raid).DupliInfo.RebuildIsInProgress))
        Assert.Equal("Rebuilding", RequestedFunction)
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes
        Click(TestApp.Main.PicCancel)

        Assert.True(Shown(before, "Cancel Rebuilding?"))
        Assert.False(mySysInfo.Devices(raid).DupliInfo.RebuildIsInProgress)
        Assert.False(mySysInfo.Devices(raid).DupliInfo.DupliDisk.ProgressBar.Visible)
        Assert.EndsWith("Rebuild canceled by user", LastRun(raid, "Starting Rebuild").TrimEnd())
        ' The unit stopped: standby, ended by abort, the end of the mirror never written.
        Assert.True(TestApp.Pump(10, Function() mySysInfo.Devices(raid).DupliInfo.RaidArray.RebuildUnitSubStatus = ReBuildSubStatus.Aborted))
        Assert.Equal(0, CInt(mySysInfo.Devices(raid).DupliInfo.RaidArray.RebuildUnitStatus))
        Dim mirror As Byte() = IO.File.ReadAllBytes(ChannelFile(raid, 1))
        Assert.True(mirror.Skip(mirror.Length - 4096).All(Function(b) b = 0))
        Assert.False(Shown(before, "Rebuild process completed succesfully."))
    End Sub

    <Fact>
    Public Sub DuplicateCopiesTheSourceOntoBothTargets()
        Dim dup As Integer = Unit("Duplicator")
        Dim style As Byte = mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType
        Blank(ChannelFile(dup, 1))
        Blank(ChannelFile(dup, 2))
        Dim before As Integer = TestApp.Messages.Count
        Dim progress As Integer = 0
        Dim closer As System.Windows.Forms.Timer = CloseMsgBoxes()
        Try
            ' The first duplicator style: one source onto the other two channels.
            mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType = 0
            OpenRebuildGroup(dup)
            Assert.Equal("Duplicate", TestApp.Main.uxplbarNavigationBar.Groups("Rebuild").Text)
            Assert.Equal("Duplicator_2", RequestedFunction)
            Click(TestApp.Main.PicNext)
            Assert.True(TestApp.Pump(30, Function()
                                             progress = Math.Max(progress, TestApp.Main.UltraProgressBar1.Value)
                                             Return Shown(before, "Rebuild process completed succesfully.")
                                         End Function))
        Finally
            closer.Dispose()
            mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType = style
        End Try

        Assert.InRange(progress, 1, 99)
        Dim source As Byte() = IO.File.ReadAllBytes(ChannelFile(dup, 0)).Take(4096).ToArray()
        Assert.Equal(source, IO.File.ReadAllBytes(ChannelFile(dup, 1)).Take(4096))
        Assert.Equal(source, IO.File.ReadAllBytes(ChannelFile(dup, 2)).Take(4096))
        Assert.Contains("Target Chanle(s) are - Channel - 2Channel - 3", LastRun(dup, "Starting Duplication"))
    End Sub

    <Fact>
    Public Sub CancelStopsARunningDuplication()
        Dim dup As Integer = Unit("Duplicator")
        Dim style As Byte = mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType
        Environment.SetEnvironmentVariable("DD4_REBUILD_SECONDS", "60")
        Blank(ChannelFile(dup, 2))
        Dim before As Integer = TestApp.Messages.Count
        Dim closer As System.Windows.Forms.Timer = CloseMsgBoxes()
        Try
            mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType = 0
            OpenRebuildGroup(dup)
        Finally
            closer.Dispose()
            mySysInfo.Devices(dup).DupliInfo.Configuration.Startup.DuplicatorType = style
        End Try
        Click(TestApp.Main.PicNext)
        Assert.True(TestApp.Pump(10, Function() mySysInfo.Devices(dup).DupliInfo.RebuildIsInProgress))
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes
        Click(TestApp.Main.PicCancel)

        Assert.True(Shown(before, "Cancel Duplicating?"))
        Assert.False(mySysInfo.Devices(dup).DupliInfo.RebuildIsInProgress)
        Assert.EndsWith("Rebuild canceled by user", LastRun(dup, "Starting Duplication").TrimEnd())
        Assert.True(TestApp.Pump(10, Function() mySysInfo.Devices(dup).DupliInfo.RaidArray.RebuildUnitSubStatus = ReBuildSubStatus.Aborted))
        Dim target As Byte() = IO.File.ReadAllBytes(ChannelFile(dup, 2))
        Assert.True(target.Skip(target.Length - 4096).All(Function(b) b = 0))
    End Sub

    ' The Rebuild group serves the unit that is selected: after the Duplicator was clicked (the
    ' group then reads "Duplicate"), Tools > DupliDisk (n) > Rebuild Drive still rebuilds the RAID-1
    ' unit.
    <Fact>
    Public Sub ToolsRebuildDriveAfterTheDuplicatorWasSelectedRebuildsTheRaidUnit()
        Dim raid As Integer = Unit("Raid-1"), dup As Integer = Unit("Duplicator")
        GetType(System.Windows.Forms.Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mySysInfo.Devices(dup).DupliInfo.DupliDisk.Dupli, New Object() {New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 10, 10, 0)})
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
        Dim raid As Integer = Unit("Raid-1")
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
