' Quick image backup to the swap drive (Tools > Quick Backup): asked first, an image of the swap
' source written to the swap drive and the next run times of the schedule updated; No starts
' nothing; the times stay "None" until the swap drives are set up.
Public Class QuickBackupTests
    Implements IDisposable

    Private Const SWAP_KEY As String = "Software\DPS\EzBackup\Swap"
    Private Const PROGRAM_KEY As String = "Software\DPS\DupliDisk-4\"
    Private ReadOnly volume As String = Path.Combine(Path.GetTempPath(), "dd4-swap-" & Process.GetCurrentProcess.Id) & "/"
    Private ReadOnly seeded As New SeededRegistry

    Public Sub New()
        TestApp.Start()
        If Directory.Exists(volume) Then Directory.Delete(volume, True)
        Directory.CreateDirectory(volume)
    End Sub

    ' Puts back every registry value that the test set.
    Public Sub Dispose() Implements IDisposable.Dispose
        seeded.PutBack()
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.OK
        TestApp.Main.LoadHomePanel()
    End Sub

    Private Shared Function RegistryValue(ByVal keyName As String, ByVal name As String) As Object
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyName)
            Return If(key Is Nothing, Nothing, key.GetValue(name))
        End Using
    End Function

    ' What the product's installer leaves (stubs/install.sh on a run): the system disk as the swap
    ' source, a folder standing for the swap drive's volume as the target, the default schedule.
    Private Function Install() As Integer
        Dim source As Integer = Array.FindIndex(mySysInfo.Devices, Function(d) d.SystemDisk = "YES")
        seeded.Seed(SWAP_KEY & "\SourceDrive", "OsIndex", CStr(mySysInfo.Devices(source).OsIndex))
        seeded.Seed(SWAP_KEY & "\TargetDrive", "Drive Letter", volume)
        seeded.Seed(PROGRAM_KEY, "Initialization", "Valid")
        seeded.Seed(PROGRAM_KEY, "Schedule.Image", "Weekly Every Sunday at 5:00 PM")
        seeded.Seed(PROGRAM_KEY, "Schedule.Snapshot", "Every 1 Hour")
        seeded.Seed(PROGRAM_KEY, "Next.Image.Run", "")
        seeded.Seed(PROGRAM_KEY, "Next.Snapshot.Run", "")
        Return source
    End Function

    <Fact>
    Public Sub QuickBackupWritesAnImageOfTheSwapSourceAndTheNextRunTimes()
        Dim source As Integer = Install()
        Dim contents As Byte() = File.ReadAllBytes(TestApp.DeviceFile(source, "disk.img"))
        Dim before As Integer = TestApp.Messages.Count
        Dim started As Date = Now
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes

        TestApp.Main.MenuItemQuickBackup.PerformClick()

        Assert.Equal({"Do you like to start a new image backup?", "Image Backup Completed Succesfful"}, TestApp.Messages.Skip(before))
        Dim image As Byte() = File.ReadAllBytes(Directory.GetFiles(volume).Single())
        Assert.Equal(contents, image.Skip(image.Length - contents.Length))
        ' Weekly: a week from the hour the backup started; every 1 hour: an hour from its end.
        Dim hour As Date = started.AddMinutes(-started.Minute).AddSeconds(-started.Second)
        Assert.Equal(FormatDateTime(hour.AddDays(7)), Configuration.GetNextRunValue("Image"))
        Assert.InRange(CDate(Configuration.GetNextRunValue("SnopShot")), started.AddHours(1).AddSeconds(-1), Now.AddHours(1))
    End Sub

    ' The box that ends the backup counts down from 10 seconds; answered, it counts no further.
    <Fact>
    Public Sub TheAnsweredEndOfBackupBoxStopsCountingDown()
        Install()
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes
        Dim box As frmEzbMsgBox = Nothing
        Dim look As New System.Windows.Forms.Timer With {.Interval = 20}
        AddHandler look.Tick, Sub() box = If(System.Windows.Forms.Application.OpenForms.OfType(Of frmEzbMsgBox).FirstOrDefault(Function(b) b.lblCountdown.Visible), box)
        look.Start()
        TestApp.Main.MenuItemQuickBackup.PerformClick()
        look.Dispose()
        Dim shown As String = box.lblCountdown.Text

        TestApp.Pump(2.5)

        Assert.Equal(shown, box.lblCountdown.Text)
    End Sub

    <Fact>
    Public Sub AnsweringNoStartsNoBackup()
        Install()
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.No

        TestApp.Main.MenuItemQuickBackup.PerformClick()

        Assert.Empty(Directory.GetFiles(volume))
        Assert.Equal("", RegistryValue(PROGRAM_KEY, "Next.Image.Run"))
    End Sub

    <Fact>
    Public Sub ABackupThatCannotUseTheTargetDriveIsReported()
        Install()
        seeded.Seed(SWAP_KEY & "\TargetDrive", "Drive Letter", "Q:\")
        Dim before As Integer = TestApp.Messages.Count
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes

        TestApp.Main.MenuItemQuickBackup.PerformClick()

        Assert.Equal(2, TestApp.Messages.Count - before)
        Assert.StartsWith("Image Backup Failed", TestApp.Messages.Last())
    End Sub

    <Fact>
    Public Sub NextRunTimesAreNoneUntilTheSwapDrivesAreSetUp()
        Install()
        seeded.Seed(PROGRAM_KEY, "Initialization", "InValid")

        Backup.RegisterNextSnapShotTime()
        Backup.RegisterNextImageTime()

        Assert.Equal("None", Configuration.GetNextRunValue("Image"))
        Assert.Equal("None", Configuration.GetNextRunValue("SnopShot"))
    End Sub

End Class
