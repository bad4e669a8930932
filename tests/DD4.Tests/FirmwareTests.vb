' Firmware upgrade of the RAID-1 unit (Tools > DupliDisk (n) > Upgrade Firmware, then Next on
' the location panel): from a hex file picked on this computer, and from the firmware FTP site (a
' Debian pyftpdlib server on the port of the FirmwareFtpSite setting); afterwards the unit reports
' the revision that the file carries.
Public Class FirmwareTests

    Public Sub New()
        TestApp.Start()
        TestApp.NoHelpFile(FirmwareUpgradeHelp)
    End Sub

    Private Shared ReadOnly Property Raid() As Integer
        Get
            Return Array.FindIndex(mySysInfo.Devices, Function(d) d.DupliInfo.ProductType = "Raid-1" AndAlso d.DD4TransferProtocol <> DD4ProtocolTransfer.Serial_Port)
        End Get
    End Property

    ' A small Intel HEX image: a segment record, two data records and the end record.
    Private Shared Sub WriteHexFile(ByVal path As String)
        File.WriteAllLines(path, {":020000040000FA", ":10000000457A52616964206669726D776172652014", ":10001000322E313020FFFFFFFFFFFFFFFFFFFFFF0A", ":00000001FF"})
    End Sub

    ' Runs the upgrade as Next on the location panel does, answering every box with Yes, until the
    ' final status has been shown and the home panel is back; then reads the unit again.
    Private Shared Sub RunUpgrade()
        Dim device As Integer = Raid
        ActiveDupliDisk = device
        TestApp.Messages.Clear()
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes
        Try
            DD4Functions.StartFirmwareUpgrade()
            Assert.True(TestApp.Pump(20, Function() TestApp.Messages.Exists(Function(m) m.Contains("Shut down now?"))), String.Join(" | ", TestApp.Messages))
            TestApp.Pump(1)
            ' Every unit polls again, not only the upgraded one.
            Assert.True(mySysInfo.Devices(Units.Of("Duplicator")).DupliInfo.DupliDisk.DupliTimer.Enabled)
        Finally
            TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.OK
            For Each unit As Device In mySysInfo.Devices
                If unit.DD4Device = "YES" AndAlso unit.DupliInfo.DupliDisk.DupliTimer IsNot Nothing Then unit.DupliInfo.DupliDisk.DupliTimer.Enabled = True
            Next
        End Try
        TestApp.Main.LoadDupliDiskProperties(CByte(device))
    End Sub

    <Fact>
    Public Sub UpgradeFromALocalHexFileGivesTheUnitItsRevision()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "dd4-firmware-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Dim hexFile As String = Path.Combine(folder, "HSwap_1234_U.hex")
        WriteHexFile(hexFile)
        ' The user picks the file in the open dialog: its name typed into the File name box, then Open.
        Dim pick As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler pick.Tick, Sub()
                                  For Each dlg As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().ToList()
                                      Dim controls = AllControls(dlg)
                                      Dim name = controls.OfType(Of System.Windows.Forms.ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown)
                                      Dim open = controls.OfType(Of System.Windows.Forms.Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open")
                                      If name Is Nothing OrElse open Is Nothing OrElse Not dlg.Visible Then Continue For
                                      pick.Stop()
                                      name.Text = hexFile
                                      open.PerformClick()
                                  Next
                              End Sub
        TestApp.Main.RbUpgradeFromLocalVolume.Checked = True
        pick.Start()
        Try
            RunUpgrade()
        Finally
            pick.Dispose()
            Directory.Delete(folder, True)
        End Try
        Assert.Contains(TestApp.Messages, Function(m) m.Contains("HSwap_1234_U.hex"))
        Assert.Equal("1.2.34", mySysInfo.Devices(Raid).DupliInfo.UpgradeBiosRev)
    End Sub

    <Fact>
    Public Sub UpgradeDownloadedFromTheFtpSiteGivesTheUnitItsRevision()
        Dim ftpPort As Integer = CInt(Global.DD4.My.MySettings.Default.FirmwareFtpSite.Split(":"c)(1))
        Assert.False(System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpListeners().Any(Function(l) l.Port = ftpPort), "another FTP server (start.sh?) holds port " & ftpPort)
        Dim site As String = Path.Combine(Path.GetTempPath(), "dd4-ftp-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(site)
        WriteHexFile(Path.Combine(site, "HSwap_1302_U.hex"))
        File.WriteAllLines(Path.Combine(site, "HSwapTxt.txt"), {"Version", "1.3.02", "File", "HSwap_1302_U.hex", "Size", CStr(New FileInfo(Path.Combine(site, "HSwap_1302_U.hex")).Length), "Date", "2024-01-15"})
        ' The program first asks the probe page whether it is online: a web server of this test's own.
        Dim free As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        free.Start()
        Dim webPort As Integer = CType(free.LocalEndpoint, System.Net.IPEndPoint).Port
        free.Stop()
        Dim probe As String = Global.DD4.My.MySettings.Default.InternetProbeURL
        Dim ftp As Process = TestApp.StartServer("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & ftpPort & " -d " & site & " -u YOUR_FTP_USER -P YOUR_FTP_PASSWORD", "127.0.0.1", ftpPort, 5)
        Dim web As Process = TestApp.StartServer("/usr/bin/python3", "-m http.server " & webPort & " --bind 127.0.0.1 --directory " & site, "127.0.0.1", webPort, 5)
        Global.DD4.My.MySettings.Default("InternetProbeURL") = "http://127.0.0.1:" & webPort & "/"
        TestApp.Main.RbUpgrateFromSolrotiaWebSite.Checked = True
        Try
            RunUpgrade()
            ' Declining the next download flashes nothing, not the file downloaded before.
            TestApp.Messages.Clear()
            TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.No
            DD4Functions.StartFirmwareUpgrade()
            Assert.DoesNotContain(TestApp.Messages, Function(m) m.StartsWith("Are you sure you want to upgrade"))
        Finally
            TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.OK
            Global.DD4.My.MySettings.Default("InternetProbeURL") = probe
            TestApp.Main.RbUpgradeFromLocalVolume.Checked = True
            If Not ftp.HasExited Then ftp.Kill()
            If Not web.HasExited Then web.Kill()
            Directory.Delete(site, True)
        End Try
        Assert.Contains(TestApp.Messages, Function(m) m.StartsWith("1.3.02 is the latest firmware version"))
        Assert.Equal("1.3.02", mySysInfo.Devices(Raid).DupliInfo.UpgradeBiosRev)
    End Sub

    Private Shared Function AllControls(ByVal parent As System.Windows.Forms.Control) As List(Of System.Windows.Forms.Control)
        Dim found As New List(Of System.Windows.Forms.Control)
        For Each child As System.Windows.Forms.Control In parent.Controls
            found.Add(child)
            found.AddRange(AllControls(child))
        Next
        Return found
    End Function

End Class
