' Unit logs: Tools > DupliDisk (n) > Logs retrieves the unit's rebuild log into
' Reports\<serial>\Rebuild.log and opens it in NotePad, View opens it, Clear empties it; a channel's
' Logs > View and Clear (its button's menu) read and clear the unit's channel log, Scan scans the
' channel. The host program NotePad is the stand-in of stubs/bin (HostPrograms).
Public Class UnitLogTests
    Implements IDisposable

    Public Sub New()
        TestApp.Start()
        HostPrograms.Use()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestApp.Main.LoadHomePanel()
    End Sub

    ' The records in the unit's log of a channel ((4,7), channel in byte 0).
    Private Shared Function ChannelRecords(ByVal device As Integer, ByVal channel As Byte) As Integer
        Dim buffer(4096) As Byte
        buffer(0) = channel
        Assert.Equal(0, TestApp.Main.SendDD4Command(Chr(0), CByte(device), 4, 7, buffer(0)))
        Return buffer(2) + buffer(3) * 256
    End Function

    ' Waits (pumping) until NotePad has been asked that many times, since before, to open the file.
    Private Shared Function OpenedInNotePad(ByVal before As Integer, ByVal file As String, ByVal times As Integer) As Boolean
        Dim line As String = "NotePad " & HostPrograms.NativePath(file)
        Return TestApp.Pump(10, Function() HostPrograms.Opened.Skip(before).Count(Function(l) l = line) >= times)
    End Function

    ' A channel button's menu item, as PrimaryChanel_Openning / MirroredChanel_Openning make it.
    Private Shared Function Item(ByVal tag As String) As System.Windows.Forms.ToolStripMenuItem
        Return New System.Windows.Forms.ToolStripMenuItem() With {.Tag = tag}
    End Function

    ' Retrieve, view and clear the unit's log from the Tools menu.
    <Fact>
    Public Sub TheUnitLogIsRetrievedViewedAndClearedFromTheToolsMenu()
        Dim raid As Integer = Units.Of("Raid-1")
        Dim log As String = ModuleFuncs.RebuilLogsFile(CByte(raid))
        Dim before As Integer = HostPrograms.Opened.Count

        Units.ToolsItem(raid, "Retrive", "Logs").PerformClick()
        Dim retrieved As String = File.ReadAllText(log)
        Units.ToolsItem(raid, "View", "Logs").PerformClick()
        Dim opened As Boolean = OpenedInNotePad(before, log, 2)
        Dim asked As String = TestApp.AnswerMessageBox(System.Windows.Forms.DialogResult.OK, Sub() Units.ToolsItem(raid, "Clear", "Logs").PerformClick())

        Assert.Equal(HostPrograms.NativePath(Path.Combine(System.Windows.Forms.Application.StartupPath, "Reports", "0123456789ABCD01", "Rebuild.log")), HostPrograms.NativePath(log))
        Assert.Contains(vbTab & "Retriving logs from Device - " & raid & Environment.NewLine, retrieved)
        Assert.True(opened)
        Assert.Equal("Are you sure you want to clear the log file " & log & "?", asked)
        Assert.StartsWith("Log Cleared at ", File.ReadAllText(log))
        Assert.DoesNotContain("Retriving", File.ReadAllText(log))
    End Sub

    ' With no log the unit answers "log empty", and that is what the retrieved log says.
    <Fact>
    Public Sub RetrievingFromAUnitWithoutALogWritesTheUnitsAnswer()
        Dim ezcopy As Integer = Units.Of("EzCopy")
        Dim buffer(4096) As Byte
        Dim none As Boolean = TestApp.Main.SendDD4Command(Chr(0), CByte(ezcopy), 4, 4, buffer(0)) = UtilityCommandErrorCodes.ERR_UTIL_PLOG_EMPTY

        TestApp.Main.mnuRetriveDeviceLogs_Click(Item(CStr(ezcopy)), EventArgs.Empty)

        Dim lines As String() = File.ReadAllLines(ModuleFuncs.RebuilLogsFile(CByte(ezcopy)))
        Assert.True(none)
        Assert.Equal("Error - No logs to retrive(23)", lines.Last())
    End Sub

    ' View of a unit that has no log yet makes one that says so, and opens it.
    <Fact>
    Public Sub ViewingAMissingLogMakesAnEmptyOne()
        Dim duplicator As Integer = Units.Of("Duplicator")
        Dim log As String = ModuleFuncs.RebuilLogsFile(CByte(duplicator))
        If File.Exists(log) Then File.Delete(log)
        Dim before As Integer = HostPrograms.Opened.Count

        TestApp.Main.mnuViewDeviceLogs_Click(Item(CStr(duplicator)), EventArgs.Empty)

        Assert.EndsWith(" - Log is empty", File.ReadAllText(log).TrimEnd())
        Assert.True(OpenedInNotePad(before, log, 1))
    End Sub

    ' Scan sends (20, channel) to the unit and channel that its Tag names: the unit logs the drive
    ' it finds on that channel.
    <Fact>
    Public Sub ScanScansTheChannelOfItsItem()
        Dim raid As Integer = Units.Of("Raid-1")
        Dim primary As Integer = ChannelRecords(raid, 0), mirrored As Integer = ChannelRecords(raid, 1)

        TestApp.Main.mnuScanChannel_Click(Item(raid & " Mirrored"), EventArgs.Empty)

        Assert.Equal(primary, ChannelRecords(raid, 0))
        Assert.Equal(mirrored + 1, ChannelRecords(raid, 1))
    End Sub

    ' Clear sends CLEAR_LOGS for the unit and channel that its Tag ("<device> <channel>") names.
    <Fact>
    Public Sub ClearEmptiesTheLogOfTheChannelItsTagNames()
        Dim raid As Integer = Units.Of("Raid-1")
        TestApp.Main.mnuScanChannel_Click(Item(raid & " Primary"), EventArgs.Empty)
        TestApp.Main.mnuScanChannel_Click(Item(raid & " Mirrored"), EventArgs.Empty)

        TestApp.Main.mnuClearChannelLogs_Click(Item(raid & " Mirrored"), EventArgs.Empty)

        Assert.Equal(0, ChannelRecords(raid, 1))
        Assert.NotEqual(0, ChannelRecords(raid, 0))
    End Sub

    ' View reads the channel's log from the unit into Reports\<serial>\Channel-<n>.log (a header
    ' first, then one line per read) and opens that file.
    <Fact>
    Public Sub ViewingAChannelLogAppendsToItsFileAndOpensIt()
        Dim raid As Integer = Units.Of("Raid-1")
        Dim log As String = ModuleFuncs.ChannelLogsFile(CByte(raid), 0)
        If File.Exists(log) Then File.Delete(log)
        Dim before As Integer = HostPrograms.Opened.Count

        TestApp.Main.mnuViewChannelLogs_Click(Item(raid & " Primary"), EventArgs.Empty)
        TestApp.Main.mnuViewChannelLogs_Click(Item(raid & " Primary"), EventArgs.Empty)

        Dim lines As String() = File.ReadAllLines(log)
        Assert.Equal(3, lines.Length)
        Assert.StartsWith("Channel(0 Logs Cleared at ", lines(0))
        Assert.All(lines.Skip(1), Sub(l) Assert.StartsWith("Logging data at ", l))
        Assert.True(OpenedInNotePad(before, log, 2))
    End Sub

End Class
