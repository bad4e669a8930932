' Help > Check for Updates: the upgrade the update server offers opens the page that the
' EzUpgrade web service names, the offered update is listed and downloaded into the program's
' folder and recorded in the version file; with nothing newer the program says so; with the server
' down it reports that updates are unavailable. Tools > Create Recovery CD: the recovery disc
' image is downloaded into RecoveryCD and its version recorded.
Public Class UpdatesTests
    Implements IDisposable

    ' The product's version file as the installer leaves it (stubs/install.sh), in the application
    ' data folder; what was there before the test is put back afterwards.
    Private ReadOnly versionFile As String = HostPrograms.NativePath(APPDATAPATH & "CurrentVersionInformation.xml")
    Private ReadOnly installed As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "stubs", "CurrentVersionInformation.xml")
    Private ReadOnly before As String

    Public Sub New()
        TestApp.Start()
        HostPrograms.Use()
        Directory.CreateDirectory(Path.GetDirectoryName(versionFile))
        If File.Exists(versionFile) Then before = File.ReadAllText(versionFile)
        File.Copy(installed, versionFile, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If before IsNot Nothing Then File.WriteAllText(versionFile, before)
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.OK
    End Sub

    ' Tools > Create Recovery CD, with the messages cleared first. The download makes the program's
    ' folder the current one; the test's own is given back.
    Private Shared Sub CreateRecoveryCD()
        Dim current As String = Environment.CurrentDirectory
        TestApp.Messages.Clear()
        Try
            TestApp.Main.mnuCreateRecoveryCD.PerformClick()
        Finally
            Environment.CurrentDirectory = current
        End Try
    End Sub

    ' Runs the action and answers the upgrade dialog (UpgradeForm) that it shows.
    Private Shared Sub AnswerUpgrade(ByVal answer As System.Windows.Forms.DialogResult, ByVal action As Action)
        TestApp.AnswerDialogs(Function(f) TypeOf f Is UpgradeForm, answer, action)
    End Sub

    <Fact>
    Public Sub CheckForUpdatesOpensTheUpgradePageAndDownloadsTheOfferedUpdate()
        Dim downloaded As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ReleaseNotes.txt")
        Using servers As New ServiceStandIns()
            Dim opened As Integer = HostPrograms.Recorded().Count
            TestApp.Messages.Clear()
            TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Yes

            AnswerUpgrade(System.Windows.Forms.DialogResult.Yes, Sub() TestApp.Main.mnuCheckForUpdates.PerformClick())

            Assert.StartsWith("IExplore http://127.0.0.1:18080/Upgrade?product=", HostPrograms.Opened(opened + 1)(opened))
            Assert.True(TestApp.Messages.Count = 2, String.Join(" | ", TestApp.Messages))
            Assert.Contains("DupliDisk-4 Release Notes (4.1)", TestApp.Messages(0))
            Assert.Equal("Updates were downloaded and installed succesfully.", TestApp.Messages(1))
            Assert.Equal(File.ReadAllText(Path.Combine(servers.Folder, "updates", "ReleaseNotes-4.1.txt")), File.ReadAllText(downloaded))
            Assert.Contains("<Component Name=""DupliDisk-4 Release Notes"" Version=""4.1"" />", File.ReadAllText(versionFile))
        End Using
        File.Delete(downloaded)
    End Sub

    <Fact>
    Public Sub WithNothingNewerCheckForUpdatesSaysSo()
        File.WriteAllText(versionFile, File.ReadAllText(installed).Replace("Release Notes"" Version=""4.0""", "Release Notes"" Version=""4.1"""))
        Using servers As New ServiceStandIns()
            TestApp.Messages.Clear()

            AnswerUpgrade(System.Windows.Forms.DialogResult.No, Sub() TestApp.Main.mnuCheckForUpdates.PerformClick())

            Assert.Equal({"No updates available."}, TestApp.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub WithTheServerDownTheCheckReportsUpdatesUnavailable()
        TestApp.Messages.Clear()

        AnswerUpgrade(System.Windows.Forms.DialogResult.No, Sub() Updates.CheckForAppUpdates(True, True))

        Assert.Equal({"Updates are unavailable at this time. Please try again later."}, TestApp.Messages)
    End Sub

    <Fact>
    Public Sub CreateRecoveryCDDownloadsTheDiscImageAndRecordsItsVersion()
        Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RecoveryCD")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        SaveSettingFile("RecoveryCDVersion", "-1")
        Using servers As New ServiceStandIns()
            CreateRecoveryCD()

            Assert.Equal("EzRaid first needs to download the Recovery Disc data from the web. Get it now?", TestApp.Messages(0))
            Assert.StartsWith("Recovery Disc data was successfully downloaded.", TestApp.Messages(1))
            Assert.Equal(New FileInfo(Path.Combine(servers.Folder, "updates", "RecoveryCD", "EzBackupRecoveryCD.iso")).Length, New FileInfo(Path.Combine(folder, "EzBackupRecoveryCD.iso")).Length)
            Assert.Equal("1.0", File.ReadAllLines(Path.Combine(folder, "EzBackupRecoveryCDVersion.txt"))(0))
            Assert.Equal("0.0", GetSettingFile("RecoveryCDVersion", "-1"))
            Assert.Contains("<Component Name=""EzBackup Recovery Disc"" Version=""1.0"" />", File.ReadAllText(versionFile))
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub AFailedRecoveryCDDownloadClosesTheStatusWindowAndGivesTheMenusBack()
        ' The download cannot be written: a file stands where its folder goes.
        Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RecoveryCD")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        File.WriteAllText(folder, "")
        Using servers As New ServiceStandIns()
            Try
                CreateRecoveryCD()
            Finally
                File.Delete(folder)
            End Try

            Assert.StartsWith("Download failed", TestApp.Messages(1))
            Assert.Empty(System.Windows.Forms.Application.OpenForms.OfType(Of frmUpdateStatus)())
            Assert.True(TestApp.Main.MenuTools.Enabled)
        End Using
    End Sub

End Class

' The stand-in servers of the services jobs, as start.sh starts them on the ports the settings
' name: the web services and update server (stubs/server, built by build.sh) serving a fresh copy
' of stubs/server/data, and optionally the log-support FTP server (Debian's pyftpdlib).
Friend Class ServiceStandIns
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "dd4-services-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly servers As New List(Of Process)

    Public Sub New(Optional ByVal logSupportFtp As Boolean = False)
        Dim root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))
        Dim data As String = Path.Combine(root, "stubs", "server", "data")
        For Each source As String In Directory.GetFiles(data, "*", SearchOption.AllDirectories)
            Dim target As String = Path.Combine(Folder, source.Substring(data.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(source, target)
        Next
        ' The catalog names a recovery disc image that is not shipped.
        Using iso As FileStream = File.Create(Path.Combine(Folder, "updates", "RecoveryCD", "EzBackupRecoveryCD.iso"))
            iso.SetLength(8 * 1024 * 1024)
        End Using

        servers.Add(TestApp.StartServer("mono", """" & Path.Combine(root, "stubs", "server", "bin", "Debug", "net48", "StubServer.exe") & """ 18080 """ & Folder & """", "127.0.0.1", 18080, 10))
        If logSupportFtp Then
            servers.Add(TestApp.StartServer("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p 18022 -w -u webservices -P ""<FTP_PASSWORD>"" -d """ & Path.Combine(Folder, "logsupport") & """", "127.0.0.1", 18022, 10))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each server As Process In servers
            If Not server.HasExited Then server.Kill()
            server.WaitForExit()
        Next
        Directory.Delete(Folder, True)
    End Sub

End Class
