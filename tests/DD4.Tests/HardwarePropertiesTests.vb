' View > Hardware Properties: the source and target drives that the program registered (their
' status, ID and capacity in the registry) with the serial numbers of the discovered disks (devices
' 0 and 1: the default units list the system and backup disks first), "N\A" for a drive not
' registered, and the activation status. (Tools > Swap Drive > Properties is offered only with a
' swap device, which the default units leave out, as it would count as a licensed unit.)
Public Class HardwarePropertiesTests
    Implements IDisposable

    Private Const PROGRAM_KEY As String = "Software\DPS\DupliDisk-4\"
    Private ReadOnly seeded As New SeededRegistry

    Public Sub New()
        TestApp.Start()
    End Sub

    ' Puts back every registry value that the test set and the properties read from them.
    Public Sub Dispose() Implements IDisposable.Dispose
        seeded.PutBack()
        App.LoadHardwareProperty()
        TestApp.Main.LoadHomePanel()
    End Sub

    ' What the drive registration leaves for one drive.
    Private Sub Register(ByVal drive As String, ByVal status As String, ByVal id As String, ByVal capacity As String)
        seeded.Seed(PROGRAM_KEY & drive, "Status", status)
        seeded.Seed(PROGRAM_KEY & drive, "Device ID", id)
        seeded.Seed(PROGRAM_KEY & drive, "Capacity", capacity)
    End Sub

    Private Shared Function InFront(ByVal panel As System.Windows.Forms.Panel) As Boolean
        Return panel.Parent.Controls.GetChildIndex(panel) = 0
    End Function

    <Fact>
    Public Sub HardwarePropertiesShowTheRegisteredDrivesWithTheDiscoveredSerials()
        Register("SourceDrive", "Valid", "ST3160815AS ATA  (160 GB)", "160 GB")
        Register("TargetDrive", "Valid", "HDS721616PLA380 USB  (160 GB)", "160 GB")
        App.LoadHardwareProperty()
        Dim form As MainForm = TestApp.Main

        form.MenuHardwareProperties.PerformClick()

        Assert.True(InFront(form.PanelHardwareProperties))
        Assert.Equal({"ST3160815AS ATA  (160 GB)", "5RA1B2C3", "160 GB", "HDS721616PLA380 USB  (160 GB)", "PVF904Z2ABCD", "160 GB", "Temporery set for DEMO"},
                     {form.lblSourceID.Text, form.lblSourceDriveSerial.Text, form.lblSourceDriveCapacity.Text, form.lblDestDriveID.Text, form.lblDestDriveSerial.Text, form.lblDestDriveCapacity.Text, form.lblActivationStatus.Text})
    End Sub

    <Fact>
    Public Sub ADriveThatIsNotRegisteredShowsNotAvailable()
        Register("SourceDrive", "Not Valid", "ST3160815AS ATA  (160 GB)", "160 GB")
        Register("TargetDrive", "Not Valid", "HDS721616PLA380 USB  (160 GB)", "160 GB")
        App.LoadHardwareProperty()
        Dim form As MainForm = TestApp.Main

        form.MenuHardwareProperties.PerformClick()

        Assert.Equal({"N\A", "5RA1B2C3", "N\A", "N\A", "N\A", "N\A"},
                     {form.lblSourceID.Text, form.lblSourceDriveSerial.Text, form.lblSourceDriveCapacity.Text, form.lblDestDriveID.Text, form.lblDestDriveSerial.Text, form.lblDestDriveCapacity.Text})
    End Sub

End Class
