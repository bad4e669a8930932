' Preferences (Edit > Preferences, then Next): the choices are written to the registry, shown
' again when the page is reopened, the program's shortcut is put in the all-users autostart folder
' or taken out, the application log is written or not, and the device library's logging is set
' from them (the device stand-in keeps what it was told in library-settings.txt in its data
' folder). The library log is switched off with the choice, and on only where the installer named
' a folder.
Public Class PreferencesTests
    Implements IDisposable

    Private Const PREFERENCES_KEY As String = "Software\DPS\DupliDisk-4\Prefernces"
    Private ReadOnly installFolder As String = Path.Combine(Path.GetTempPath(), "dd4-install-" & Process.GetCurrentProcess.Id)
    Private ReadOnly seeded As New SeededRegistry
    Private ReadOnly autostart As String = Path.Combine(Path.GetTempPath(), "dd4-xdg-" & Process.GetCurrentProcess.Id, "autostart")

    Public Sub New()
        TestApp.Start()
        ' The page's entry in the panel table comes from BarMenuDD4.rtf beside the started exe:
        ' under the test runner that is the runner's folder, where there is none.
        If Not PanelDescription.Any(Function(p) p.Name = TestApp.Main.PanelPreferaces.Name) Then
            PanelDescription.Add(New Globals.PanelInfo With {.Panel = TestApp.Main.PanelPreferaces, .Name = TestApp.Main.PanelPreferaces.Name, .Help = "Preferences", .Text = New System.Windows.Forms.RichTextBox()})
        End If
        ' What the product's installer leaves: the program's key and its install folder.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\DPS\DupliDisk-4").Close()
        seeded.Seed("Software\DPS\EzBackup", "InstallDir", installFolder & "\")
        Directory.CreateDirectory(Path.Combine(System.Windows.Forms.Application.StartupPath, "Links"))
        File.WriteAllText(Path.Combine(System.Windows.Forms.Application.StartupPath, "Links", "DupliDisk-4 Application.lnk"), "[Desktop Entry]")
        ' The desktop's all-users autostart folder.
        Directory.CreateDirectory(autostart)
        Environment.SetEnvironmentVariable("XDG_CONFIG_DIRS", Path.GetDirectoryName(autostart))
        For Each name As String In {"Load At Startup", "Log Application Data", "Log EzImage Dll Data", "Serial Ports Search", "Serial Port Baud Rate"}
            seeded.Seed(PREFERENCES_KEY, name, Nothing)
        Next
    End Sub

    ' Puts back every registry value that the test changed and applies the logging they say.
    Public Sub Dispose() Implements IDisposable.Dispose
        seeded.PutBack()
        App.ProgramLoggingOptions()
        TestApp.Main.LoadHomePanel()
    End Sub

    Private Shared Function Preference(ByVal name As String) As Object
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(PREFERENCES_KEY)
            Return key.GetValue(name)
        End Using
    End Function

    ' What the device library was last told (device stand-in: <data>/library-settings.txt).
    Private Shared Function LibrarySettings() As String()
        Return File.ReadAllLines(Path.Combine(Environment.GetEnvironmentVariable("DD4_DATA"), "library-settings.txt"))
    End Function

    ' Edit > Preferences, the choices made, then Next.
    Private Shared Sub SavePreferences(ByVal loadAtStartup As Boolean, ByVal applicationLogs As Boolean, ByVal libraryLogs As Boolean, ByVal searchSerialPorts As Boolean, ByVal baud9600 As Boolean)
        Dim form As MainForm = TestApp.Main
        form.mnuPreferences.PerformClick()
        form.CheckBoxLoadAtStartup.Checked = loadAtStartup
        form.ChBEnableApplicationLogs.Checked = applicationLogs
        form.ChBEnableEzImageDllLogs.Checked = libraryLogs
        form.CBSearchSerailPort.Checked = searchSerialPorts
        form.RBBaudRate.Checked = baud9600
        form.RadioButton4.Checked = Not baud9600
        TestApp.Click(form.PicNext)
    End Sub

    <Fact>
    Public Sub SavedPreferencesShowAgainAndSetTheShortcutAndTheLibraryLogging()
        Dim form As MainForm = TestApp.Main
        ' As the installer leaves it: no preferences saved yet.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(PREFERENCES_KEY, False)

        SavePreferences(True, True, True, True, True)

        Assert.Equal({"Yes", "Yes", "Yes", "Yes", "9600"}, {"Load At Startup", "Log Application Data", "Log EzImage Dll Data", "Serial Ports Search", "Serial Port Baud Rate"}.Select(AddressOf Preference))
        Assert.Equal({"LogData=1", "LogErrors=1", "LogFilePath=" & installFolder}, LibrarySettings().Take(3))
        Assert.True(File.Exists(Path.Combine(autostart, "DupliDisk-4 Application.lnk")))
        For Each box As System.Windows.Forms.CheckBox In {form.CheckBoxLoadAtStartup, form.ChBEnableApplicationLogs, form.ChBEnableEzImageDllLogs, form.CBSearchSerailPort}
            box.Checked = False
        Next
        form.RadioButton4.Checked = True
        form.mnuPreferences.PerformClick()
        Assert.True(form.CheckBoxLoadAtStartup.Checked AndAlso form.ChBEnableApplicationLogs.Checked AndAlso form.ChBEnableEzImageDllLogs.Checked AndAlso form.CBSearchSerailPort.Checked AndAlso form.RBBaudRate.Checked)
        Assert.Equal(0, form.PanelPreferaces.Parent.Controls.GetChildIndex(form.PanelPreferaces))
    End Sub

    <Fact>
    Public Sub TurningTheChoicesOffRemovesTheShortcutAndStopsTheLogs()
        SavePreferences(True, True, True, False, False)

        SavePreferences(False, False, False, False, False)
        WriteToLog("an entry with the application log off")

        Assert.Equal({"No", "38400"}, {"Log EzImage Dll Data", "Serial Port Baud Rate"}.Select(AddressOf Preference))
        Assert.Equal({"LogData=0", "LogErrors=0"}, LibrarySettings().Take(2))
        Assert.Equal("No", mySysInfo.Logging.EzImageDll)
        Assert.False(File.Exists(Path.Combine(autostart, "DupliDisk-4 Application.lnk")))
        Assert.DoesNotContain("an entry with the application log off", File.ReadAllText(m_LogFile))
    End Sub

    <Fact>
    Public Sub TheLibraryLogIsSwitchedOnOnlyWithAnInstallFolder()
        SavePreferences(False, False, False, False, False)
        seeded.Seed("Software\DPS\EzBackup", "InstallDir", "")

        SavePreferences(False, False, True, False, False)

        Assert.Equal("Yes", Preference("Log EzImage Dll Data"))
        Assert.Equal({"LogData=0", "LogErrors=0"}, LibrarySettings().Take(2))
        Assert.Equal("No", mySysInfo.Logging.EzImageDll)
    End Sub

End Class
