' Disk copy (Tools > Disk Copy): a disk dragged onto each slot, Next, the copy with its result;
' Cancel stops a running copy; Next waits for two different disks and a system disk is never a
' target.
Public Class DiskCopyTests
    Implements IDisposable

    Public Sub New()
        TestApp.Start()
        ' After a copy the program restarts the target with devcon (stand-in in stubs/bin).
        HostPrograms.Use()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("DD4_COPY_SECONDS", Nothing)
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.OK
        TestApp.Main.LoadHomePanel()
    End Sub

    Private Shared Function SystemDisk() As Integer
        Return Array.FindIndex(mySysInfo.Devices, Function(d) d.SystemDisk = "YES")
    End Function

    ' A plain disk that is neither the system disk nor a DupliDisk unit.
    Private Shared Function OtherDisk() As Integer
        Return Array.FindIndex(mySysInfo.Devices, Function(d) Not String.IsNullOrEmpty(d.productid) AndAlso d.SystemDisk <> "YES" AndAlso d.DD4Device <> "YES")
    End Function

    Private Shared Function DiskButton(ByVal device As Integer) As Infragistics.Win.Misc.UltraButton
        Return TestApp.Main.pnlDiskDrives.Controls.OfType(Of Infragistics.Win.Misc.UltraButton).First(Function(b) CInt(b.Tag) = device)
    End Function

    ' What a drag of a disk onto a slot leaves: DragControl's copy of the button, centred under the
    ' cursor with the button in its Tag, and then the slot's MouseEnter as the drop lands on it.
    Private Shared Sub Drop(ByVal disk As Infragistics.Win.Misc.UltraButton, ByVal slot As Infragistics.Win.Misc.UltraButton)
        Dim copy As System.Windows.Forms.Control = CType(GetType(MainForm).GetProperty("_DragControlCopy", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(TestApp.Main), System.Windows.Forms.Control)
        Dim cursor As System.Drawing.Point = TestApp.Main.PointToClient(System.Windows.Forms.Cursor.Position)
        copy.Tag = disk
        copy.Location = New System.Drawing.Point(cursor.X - copy.Width \ 2, cursor.Y - copy.Height \ 2)
        TestApp.Main.DiskSlots_MouseEnter(slot, EventArgs.Empty)
    End Sub

    ' Next is usable when its picture lies over its grayed twin.
    Private Shared Function NextIsOn() As Boolean
        Return TestApp.Main.Controls.GetChildIndex(TestApp.Main.PicNext) < TestApp.Main.Controls.GetChildIndex(TestApp.Main.PicNextGrayed)
    End Function

    Private Shared Sub ChooseDisks(ByVal source As Integer, ByVal target As Integer)
        TestApp.Main.MnuDiskCopy.PerformClick()
        Drop(DiskButton(source), TestApp.Main.btnSourceDisk)
        Drop(DiskButton(target), TestApp.Main.btnDestinationDisk)
    End Sub

    <Fact>
    Public Sub DiskCopyLeavesTheTargetEqualToTheSource()
        Dim source As Integer = SystemDisk(), target As Integer = OtherDisk()
        TestApp.Blank(TestApp.DeviceFile(target, "disk.img"))
        Dim before As Integer = TestApp.Messages.Count
        Environment.SetEnvironmentVariable("DD4_COPY_SECONDS", "2")
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes

        ChooseDisks(source, target)
        Assert.True(NextIsOn())
        TestApp.Click(TestApp.Main.PicNext)

        Assert.Equal({"This function will erase all data on your traget drive" & vbCrLf & "Do you like to Continue?", "Disk Copy Completed Successful"}, TestApp.Messages.Skip(before))
        Assert.Equal(File.ReadAllBytes(TestApp.DeviceFile(source, "disk.img")), File.ReadAllBytes(TestApp.DeviceFile(target, "disk.img")))
    End Sub

    <Fact>
    Public Sub CancelStopsARunningDiskCopy()
        Dim source As Integer = SystemDisk(), target As Integer = OtherDisk()
        Dim size As Integer = CInt(New FileInfo(TestApp.DeviceFile(target, "disk.img")).Length)
        TestApp.Blank(TestApp.DeviceFile(target, "disk.img"))
        Dim before As Integer = TestApp.Messages.Count
        Environment.SetEnvironmentVariable("DD4_COPY_SECONDS", "30")
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes
        Dim cancel As New System.Windows.Forms.Timer With {.Interval = 2000}
        AddHandler cancel.Tick, Sub()
                                    cancel.Stop()
                                    TestApp.Click(TestApp.Main.PicCancel)
                                End Sub

        ChooseDisks(source, target)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        cancel.Start()
        TestApp.Click(TestApp.Main.PicNext)
        cancel.Dispose()

        Assert.True(watch.Elapsed.TotalSeconds < 15, "the copy ran on after Cancel")
        Assert.Equal({"Cancel Disk Copy?", "Backup aborted by user."}, TestApp.Messages.Skip(before + 1))
        Dim copied As Byte() = File.ReadAllBytes(TestApp.DeviceFile(target, "disk.img"))
        Assert.Equal(File.ReadAllBytes(TestApp.DeviceFile(source, "disk.img")).Take(4096), copied.Take(4096))
        Assert.True(copied.Skip(size - 4096).All(Function(b) b = 0), "the end of the target was written")
    End Sub

    <Fact>
    Public Sub NextWaitsForTwoDifferentDisksAndASystemDiskIsNeverTheTarget()
        TestApp.Main.MnuDiskCopy.PerformClick()
        Assert.False(NextIsOn())

        Drop(DiskButton(SystemDisk()), TestApp.Main.btnDestinationDisk)
        Assert.Equal("", TestApp.Main.btnDestinationDisk.Text)

        Drop(DiskButton(OtherDisk()), TestApp.Main.btnSourceDisk)
        Drop(DiskButton(OtherDisk()), TestApp.Main.btnDestinationDisk)
        Assert.False(NextIsOn())

        Drop(DiskButton(SystemDisk()), TestApp.Main.btnSourceDisk)
        Assert.True(NextIsOn())
    End Sub

End Class
