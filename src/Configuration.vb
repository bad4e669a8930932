' Runs the configuration screens. It shows the tabs that fit the active device's product type,
' fills the source and target drive pickers, and records the chosen drives in the product's HKLM
' registry key. It then checks the target volume and may format it with format.com before starting
' a quick backup. The module also reads and writes schedule values, a per-serial rebuild start
' time and the user preferences under the same key. DrivesSelection must fill the pickers before
' DriveConfigurationSetup reads their text, and RegisterDevice must store a drive's subkey values
' before GetDeviceRegistryValue and FormatTheTagetDrive read them back.
Imports System.IO
Imports Microsoft.Win32
Imports System.Threading
Imports DD4.EzImage
Imports System.Runtime.InteropServices
Imports DD4.Module2
Imports SwkClientServices

Module Configuration
    ''' <summary>
    ''' Resets the navigation bar to the Configuration group, sets which tabs show for the active
    ''' device and then displays the configuration panel. DriveConfigurationSetup returns to this
    ''' screen on each of its abort paths.
    ''' </summary>
    Sub LoadConfigurationPanl()
        Dim Device As Byte = ActiveDupliDisk

        SetArrows("False", "Fasle", "False", "")

        ' The main menu is enabled only when the active device is not rebuilding.
        EnableDisableMainMenu(Not mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress)


        MainForm.LabelConfigureDrives.Enabled = True
        MainForm.LabelModifyConfiguration.Enabled = False
        MainForm.uxplbarNavigationBar.SelectedGroup = MainForm.uxplbarNavigationBar.Groups("Configuration")
        MainForm.uxplbarNavigationBar.Groups("Configuration").Enabled = True
        MainForm.uxplbarNavigationBar.ActiveGroup = MainForm.uxplbarNavigationBar.Groups("Configuration")
        MainForm.uxplbarNavigationBar.Groups("Information").Enabled = False
        MainForm.uxplbarNavigationBar.Groups("Home").Enabled = True
        MainForm.uxplbarNavigationBar.Groups("Rebuild").Enabled = True
        MainForm.uxplbarNavigationBar.Groups("Information").Enabled = False


        ' Product type strings must match exactly. Any other value leaves each tab's visibility as
        ' it was. Only Raid-1 also picks a tab; for Duplicator and EzCopy the previously selected
        ' tab stays selected.
        Select Case mySysInfo.Devices(Device).DupliInfo.ProductType
            Case "Raid-1"
                MainForm.UltraTabControl.Tabs("Array").Visible = True
                MainForm.UltraTabControl.Tabs("General").Visible = True
                MainForm.UltraTabControl.Tabs("Startup").Visible = True
                MainForm.UltraTabControl.Tabs("Buzzer").Visible = True
                MainForm.UltraTabControl.Tabs("HostUnit").Visible = False
                MainForm.UltraTabControl.Tabs("RaidUnit").Visible = True
                MainForm.UltraTabControl.Tabs("Duplicator").Visible = False

                MainForm.UltraTabControl.SelectedTab = MainForm.UltraTabControl.Tabs("Array")
            Case "Duplicator"
                MainForm.UltraTabControl.Tabs("Array").Visible = False
                MainForm.UltraTabControl.Tabs("General").Visible = True
                MainForm.UltraTabControl.Tabs("Startup").Visible = False
                MainForm.UltraTabControl.Tabs("Buzzer").Visible = False
                MainForm.UltraTabControl.Tabs("HostUnit").Visible = False
                MainForm.UltraTabControl.Tabs("RaidUnit").Visible = False
                MainForm.UltraTabControl.Tabs("Duplicator").Visible = True
            Case "EzCopy"
                MainForm.UltraTabControl.Tabs("Array").Visible = False
                MainForm.UltraTabControl.Tabs("General").Visible = True
                MainForm.UltraTabControl.Tabs("Startup").Visible = False
                MainForm.UltraTabControl.Tabs("Buzzer").Visible = False
                MainForm.UltraTabControl.Tabs("HostUnit").Visible = False
                MainForm.UltraTabControl.Tabs("RaidUnit").Visible = False
                MainForm.UltraTabControl.Tabs("Duplicator").Visible = True
                ' EzCopy differs from Duplicator only here: the Rebuild group, enabled above, is
                ' turned off again.
                MainForm.uxplbarNavigationBar.Groups("Rebuild").Enabled = False
        End Select
        MainForm.ViewPanel(MainForm.PanelConfigurationTabControl)

    End Sub

    ''' <summary>
    ''' Fills the schedule labels from the registry using the "SnopShot" spelling that
    ''' GetFrequncyValue and GetNextRunValue match. When the product key is missing, the labels show
    ''' those methods' fallback text.
    ''' </summary>
    Sub PapulateFrequncyInfo()
        MainForm.LabelImageFrequncy.Text = GetFrequncyValue("Image")
        MainForm.LabelSnopShotFrequency.Text = GetFrequncyValue("SnopShot")
        MainForm.LabelNextImageRun.Text = GetNextRunValue("Image")
        MainForm.LabelNextSnapShotRun.Text = GetNextRunValue("SnopShot")

        MainForm.LabelModifyConfiguration.Enabled = True
        MainForm.GroupBoxFreguncy.Visible = True
    End Sub

    ''' <summary>
    ''' Fills both drive pickers. A label is DriveLatter &amp; "\" &amp; productid, or productid
    ''' alone when there is no letter. DriveConfigurationSetup rebuilds the same text to find the
    ''' device, so both places must change together.
    ''' </summary>
    Sub DrivesSelection()


        Dim I As Integer
        MainForm.cmbSourceDrive.Items.Clear()
        MainForm.cmbDestDrive.Items.Clear()
        MainForm.cmbSourceDrive.Enabled = True
        MainForm.cmbDestDrive.Enabled = True
        MainForm.chkReformatSwapBeforeImageBackup.Checked = False

        Call SetStorageDevicesStuctures()

        ' The loop is 1-based while devices are 0-based, so source combo index I - 1 equals the
        ' device index. If several devices are marked SystemDisk "YES", the last one stays
        ' selected; if none is, the source has no selection.
        For I = 1 To mySysInfo.TotalDevices
            If mySysInfo.Devices(I - 1).DriveLatter <> "" Then
                MainForm.cmbSourceDrive.Items.Add(mySysInfo.Devices(I - 1).DriveLatter & "\" & mySysInfo.Devices(I - 1).productid)
            Else
                MainForm.cmbSourceDrive.Items.Add(mySysInfo.Devices(I - 1).productid)
            End If
            If mySysInfo.Devices(I - 1).SystemDisk = "YES" Then
                MainForm.cmbSourceDrive.SelectedIndex = I - 1
            End If
        Next

        ' The destination lists every device except the selected source, so its indices are
        ' shifted. With three devices and device 1 as the system disk, it holds devices 0 and 2 at
        ' indices 0 and 1. A source index of -1 lets every device in.
        For I = 1 To mySysInfo.TotalDevices
            If MainForm.cmbSourceDrive.SelectedIndex <> I - 1 Then

                If mySysInfo.Devices(I - 1).DriveLatter <> "" Then
                    MainForm.cmbDestDrive.Items.Add(mySysInfo.Devices(I - 1).DriveLatter & "\" & mySysInfo.Devices(I - 1).productid)
                Else
                    MainForm.cmbDestDrive.Items.Add(mySysInfo.Devices(I - 1).productid)
                End If
                ' Reset to the first entry after each add, so the default is the first non-source
                ' device. With one device nothing is added and the index stays -1.
                MainForm.cmbDestDrive.SelectedIndex = 0
            End If
        Next
        MainForm.chkReformatSwapBeforeImageBackup.Visible = True

        ' The third SetArrows argument is "True" only when both pickers have a selection;
        ' otherwise the reformat check box is hidden.
        If MainForm.cmbDestDrive.SelectedIndex <> -1 And MainForm.cmbSourceDrive.SelectedIndex <> -1 Then

            SetArrows("True", "False", "True", "Drives Configuration")
            MainForm.chkReformatSwapBeforeImageBackup.Visible = True
        Else
            SetArrows("True", "False", "False", "Drives Configuration")
            MainForm.chkReformatSwapBeforeImageBackup.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Maps the picker choices back to device indices and stores them in the registry. It then
    ''' checks that the target has a usable volume, formats it if asked or needed, and starts the
    ''' quick backup. Each failure shows a message and returns to the configuration panel.
    ''' </summary>
    Sub DriveConfigurationSetup()
        Dim SourceDevice As Byte
        Dim DestDevice As Byte
        Dim I As Integer
        Dim result As DialogResult
        Dim FormatResult As Integer
        Dim DestDrive As String


        ' Compares the picker text with the label format DrivesSelection builds. If nothing
        ' matches, SourceDevice keeps its Byte default 0, so device 0 is registered.
        For I = 1 To mySysInfo.TotalDevices
            If mySysInfo.Devices(I - 1).DriveLatter <> "" Then
                If MainForm.cmbSourceDrive.Text = mySysInfo.Devices(I - 1).DriveLatter & "\" & mySysInfo.Devices(I - 1).productid Then
                    SourceDevice = I - 1
                    Exit For
                End If
            ElseIf MainForm.cmbSourceDrive.Text = mySysInfo.Devices(I - 1).productid Then
                SourceDevice = I - 1
                Exit For
            End If
        Next
        ' The target is matched by text, not SelectedIndex, because destination combo indices are
        ' shifted relative to device indices.
        For I = 1 To mySysInfo.TotalDevices
            If mySysInfo.Devices(I - 1).DriveLatter <> "" Then
                If MainForm.cmbDestDrive.Text = mySysInfo.Devices(I - 1).DriveLatter & "\" & mySysInfo.Devices(I - 1).productid Then
                    DestDevice = I - 1
                    Exit For
                End If
            Else
                If MainForm.cmbDestDrive.Text = mySysInfo.Devices(I - 1).productid Then
                    DestDevice = I - 1
                    Exit For
                End If
            End If
        Next


        ' Both drives must be stored before the status checks and GetDriveInfo below read them
        ' back. RegisterDevice writes Status "Valid" only when the product key exists.
        RegisterDevice("SourceDrive", SourceDevice)
        RegisterDevice("TargetDrive", DestDevice)

        SetCurrentImageStatus("Ideal")
        ' Initialization becomes "Valid" only when both drive subkeys carry Status "Valid".
        If GetDeviceRegistryValue("SourceDrive", "Status") = "Valid" And GetDeviceRegistryValue("TargetDrive", "Status") = "Valid" Then
            SetSwapInzializtionValue("Valid")
        Else
            SetSwapInzializtionValue("InValid")

        End If


        ' The letter comes back in the form RegisterDevice stored it, e.g. "E:\". A device without
        ' a letter stored "", which ends the setup here.
        DestDrive = App.GetDriveInfo("TargetDrive", "Drive Letter")
        If DestDrive = "" Then
            result = EzbMsgBox("No Volumes are avalible on target Drive  " & vbCrLf & "Please run Disk Manager to create a valid volume", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Preparing Disk Process")
            LoadConfigurationPanl()
            Exit Sub

        End If
        ' DriveFormat throws for a volume that is not ready or has no recognised file system. The
        ' catch leaves TargetFileFormat empty, so the check below reports it.
        Dim TargetDriveInfo As New System.IO.DriveInfo(DestDrive)
        Dim TargetFileFormat As String = ""
        Try
            TargetFileFormat = TargetDriveInfo.DriveFormat
        Catch ex As Exception

        End Try
        If TargetFileFormat = "" Then
            result = EzbMsgBox("No Volumes are avalible on target Drive  " & vbCrLf & "Please run Disk Manager to create a valid volume", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Preparing Disk Process")
            LoadConfigurationPanl()
            Exit Sub
        End If

        ' Formatting runs when the user asked for it or the volume is not ready. FormatResult stays 0
        ' when no format runs.
        If MainForm.chkReformatSwapBeforeImageBackup.Checked = True Or TargetDriveInfo.IsReady = False Then
            If DestDrive <> "" Then
                FormatResult = FormatTheTagetDrive(DestDrive)

            Else
                EzbMsgBox("Invalid Target drive. Please run Disk management to create a valid volume", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Preparing Disk Process")
                LoadConfigurationPanl()

                Exit Sub
            End If
        End If
        If TargetFileFormat = "" Then
            ' Substring(0, 2) shows only letter and colon, e.g. "E:" from "E:\".
            result = EzbMsgBox("Target Drive " & DestDrive.Substring(0, 2) & "must be formatted." & vbCrLf & "Do You like to continue ?", frmEzbMsgBox.EzbMsgBoxButtons.YesNo, "Preparing Disk Process")
            If result = Windows.Forms.DialogResult.No Then

                If DestDrive <> "" Then
                    FormatResult = FormatTheTagetDrive(DestDrive)
                Else
                    LoadConfigurationPanl()

                    Exit Sub
                End If
            End If
        End If

        ' 0 leads on to the backup. A declined format of a single-volume target in
        ' FormatTheTagetDrive also returns 0, so the backup still starts.
        If FormatResult = 0 Then
            StartQuickBackup("Configuration")
        Else
            ' Any nonzero code, including FAILURE from a declined multi-volume prompt, lands here
            ' and returns to the panel.
            EzbMsgBox("Formtting " & DestDrive & "completed with error.", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Preparing Disk Process")

            LoadConfigurationPanl()

        End If


    End Sub

    ''' <summary>
    ''' Copies the chosen device's identity into the "SourceDrive" or "TargetDrive" subkey and marks
    ''' it Valid. It does nothing when the product key is missing. The named subkey must already
    ''' exist, since it is opened, not created.
    ''' </summary>
    Sub RegisterDevice(ByVal Device As String, ByVal Drive As Byte)

        Dim MyKey As Microsoft.Win32.RegistryKey
        Dim MySearchKey As Microsoft.Win32.RegistryKey

        MySearchKey = Registry.LocalMachine
        MyKey = Registry.LocalMachine
        If MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\", False) Is Nothing Then
            Exit Sub

        End If

        MyKey = MyKey.OpenSubKey("Software\DPS\DupliDisk-4\" & Device, True)

        MyKey.SetValue("Device ID", mySysInfo.Devices(Drive).productid)
        MyKey.SetValue("Guid", mySysInfo.Devices(Drive).GUID)
        ' A trailing backslash is added, e.g. "E:" becomes "E:\", the form DriveInfo and
        ' FormatVolume later receive. A device without a letter stores "".
        If mySysInfo.Devices(Drive).DriveLatter <> "" Then
            MyKey.SetValue("Drive Letter", mySysInfo.Devices(Drive).DriveLatter & "\")
        Else
            MyKey.SetValue("Drive Letter", mySysInfo.Devices(Drive).DriveLatter)

        End If
        ' Capacity is stored as text with its unit, e.g. 500 becomes "500 GB".
        MyKey.SetValue("Capacity", mySysInfo.Devices(Drive).CapacityGB & " GB")
        MyKey.SetValue("Bus", mySysInfo.Devices(Drive).BusType)

        MyKey.SetValue("OsIndex", mySysInfo.Devices(Drive).OsIndex)

        ' The 0-based device index, which FormatTheTagetDrive reads back with CByte to look up the
        ' disk layout.
        MyKey.SetValue("Index", Drive)
        MyKey.SetValue("Status", "Valid")

        MyKey.Close()


    End Sub
    ''' <summary>
    ''' Reads one value from a drive subkey such as "TargetDrive". Returns "" when the product key
    ''' or that subkey is missing. A missing value name gives Nothing instead.
    ''' </summary>
    Public Function GetDeviceRegistryValue(ByVal Device As String, ByVal Name As String)
        Dim MyKey As Microsoft.Win32.RegistryKey
        Dim keyvalue As String = ""
        Dim MySearchKey As Microsoft.Win32.RegistryKey
        MySearchKey = Registry.LocalMachine
        MyKey = Registry.LocalMachine
        If MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\", False) Is Nothing Then
            Return ""
        End If


        MyKey = MyKey.OpenSubKey("Software\DPS\DupliDisk-4\" & Device, True)
        If MyKey Is Nothing Then Return ""
        keyvalue = MyKey.GetValue(Name)

        MyKey.Close()
        Return keyvalue
    End Function
    ''' <summary>
    ''' Writes one string value into a drive subkey. Returns "" when the product key or subkey is
    ''' missing, and the default Nothing after a write.
    ''' </summary>
    Public Function SetDeviceRegistryValue(ByVal Device As String, ByVal Name As String, ByVal value As String)
        Dim MyKey As Microsoft.Win32.RegistryKey
        Dim MySearchKey As Microsoft.Win32.RegistryKey
        MySearchKey = Registry.LocalMachine
        MyKey = Registry.LocalMachine
        If MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\", False) Is Nothing Then
            Return ""
        End If


        MyKey = MyKey.OpenSubKey("Software\DPS\DupliDisk-4\\" & Device, True)
        If MyKey Is Nothing Then Return ""
        MyKey.SetValue(Name, value)
        MyKey.Close()
    End Function

    ''' <summary>
    ''' Stores the rebuild start time as a 64-bit QWord under the Device key, in a subkey named by
    ''' the device's serial number, which is created on first use. Any exception ends the call with
    ''' nothing stored.
    ''' </summary>
    Sub RegisterRebuildStartTime(ByVal Device As Byte, ByVal StartTime As Long)
        Dim MyKey As Microsoft.Win32.RegistryKey
        Dim MySearchKey As Microsoft.Win32.RegistryKey
        MySearchKey = Registry.LocalMachine
        MyKey = Registry.LocalMachine

        Dim Id As String = mySysInfo.Devices(Device).DupliInfo.Serial_Number
        Try
            If MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\", True) Is Nothing Then
                Exit Sub
            End If
            MySearchKey = MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\\Device", True)

            ' Existence is checked from the root, but creation goes through the Device key handle,
            ' so Id is created relative to Device.
            If MyKey.OpenSubKey("Software\DPS\DupliDisk-4\\Device\" & Id, True) Is Nothing Then
                MySearchKey.CreateSubKey(Id)
            End If
            MyKey = MyKey.OpenSubKey("Software\DPS\DupliDisk-4\\Device\" & Id, True)

            MyKey.SetValue("Rebuild.Start.Time", StartTime, RegistryValueKind.QWord)
            MyKey.Close()
            MySearchKey.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the stored start time. A missing per-serial key returns Nothing, which is 0 for a
    ''' Long, and a missing value also gives 0 through CLng(Nothing).
    ''' </summary>
    Function GetRebuildStartTime(ByVal Device As Byte) As Long
        Dim MyKey As Microsoft.Win32.RegistryKey
        Dim MySearchKey As Microsoft.Win32.RegistryKey
        MySearchKey = Registry.LocalMachine
        MyKey = Registry.LocalMachine
        Dim Id As String = mySysInfo.Devices(Device).DupliInfo.Serial_Number
        If MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\\Device\" & Id, False) Is Nothing Then
            Return Nothing
        End If
        MyKey = MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\\Device\" & Id, False)
        GetRebuildStartTime = CLng(MyKey.GetValue("Rebuild.Start.Time"))

        MySearchKey.Close()
        MyKey.Close()
    End Function
    ''' <summary>
    ''' Reads a value stored directly on the product key rather than in a drive subkey, and returns
    ''' "" when the key is missing. SetSwapRegValue writes the same place and does nothing when the
    ''' key is missing.
    ''' </summary>
    Public Function GetSwapRegValue(ByVal Name As String)
        Dim MyKey As Microsoft.Win32.RegistryKey
        Dim keyvalue As String = ""
        Dim MySearchKey As Microsoft.Win32.RegistryKey
        MySearchKey = Registry.LocalMachine
        MyKey = Registry.LocalMachine
        If MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\", False) Is Nothing Then


        Else
            MyKey = MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\", False)
            keyvalue = MyKey.GetValue(Name)

            MyKey.Close()

        End If
        Return keyvalue

    End Function
    Public Function SetSwapRegValue(ByVal Name As String, ByVal value As String)
        Dim MyKey As Microsoft.Win32.RegistryKey
        Dim MySearchKey As Microsoft.Win32.RegistryKey
        MySearchKey = Registry.LocalMachine
        MyKey = Registry.LocalMachine
        If MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\", False) Is Nothing Then


        Else
            MyKey = MySearchKey.OpenSubKey("Software\DPS\DupliDisk-4\", True)
            MyKey.SetValue(Name, value)
            MyKey.Close()

        End If

    End Function
    ''' <summary>
    ''' Writes Initialization and mirrors it into ConfigurationState. When the product key is
    ''' missing neither is updated, so the global keeps its earlier value.
    ''' </summary>
    Public Sub SetSwapInzializtionValue(ByVal value As String)
        Dim MyKey As Microsoft.Win32.RegistryKey
        MyKey = Registry.LocalMachine
        MyKey = MyKey.OpenSubKey("Software\DPS\DupliDisk-4\", True)

        If Not MyKey Is Nothing Then


            MyKey.SetValue("Initialization", value)
            ConfigurationState = value
            MyKey.Close()

        End If
    End Sub

    ''' <summary>
    ''' Accepts "Image" or "SnopShot". Other types and a missing product key return "click on modify
    ''' to reconfigure". A missing value name returns Nothing.
    ''' </summary>
    Public Function GetFrequncyValue(ByVal Type As String) As String

        Dim MyKey As Microsoft.Win32.RegistryKey
        MyKey = Registry.LocalMachine
        MyKey = MyKey.OpenSubKey("Software\DPS\DupliDisk-4\", True)

        If Not MyKey Is Nothing Then
            Select Case Type
                Case "Image"
                    GetFrequncyValue = MyKey.GetValue("Schedule.Image")

                Case "SnopShot"
                    GetFrequncyValue = MyKey.GetValue("Schedule.Snapshot")
                Case Else
                    GetFrequncyValue = "click on modify to reconfigure"
            End Select
            MyKey.Close()


        Else
            GetFrequncyValue = "click on modify to reconfigure"
        End If

    End Function
    ''' <summary>
    ''' Same lookup pattern as GetFrequncyValue, with "not valid" as the fallback text.
    ''' </summary>
    Public Function GetNextRunValue(ByVal Type As String) As String

        Dim MyKey As Microsoft.Win32.RegistryKey
        MyKey = Registry.LocalMachine
        MyKey = MyKey.OpenSubKey("Software\DPS\DupliDisk-4\", True)

        If Not MyKey Is Nothing Then
            Select Case Type
                Case "Image"
                    GetNextRunValue = MyKey.GetValue("Next.Image.Run")

                Case "SnopShot"
                    GetNextRunValue = MyKey.GetValue("Next.Snapshot.Run")
                Case Else
                    GetNextRunValue = "not valid"
            End Select
            MyKey.Close()


        Else
            GetNextRunValue = "not valid"
        End If

    End Function

    ''' <summary>
    ''' Writes the schedule text for "Image" or "SnopShot". Any other type writes nothing.
    ''' </summary>
    Public Sub SetFrequncyValue(ByVal Type As String, ByVal Value As String)


        Dim MyKey As Microsoft.Win32.RegistryKey
        MyKey = Registry.LocalMachine
        MyKey = MyKey.OpenSubKey("Software\DPS\DupliDisk-4\", True)

        If Not MyKey Is Nothing Then

            Select Case Type
                Case "Image"
                    MyKey.SetValue("Schedule.Image", Value)

                Case "SnopShot"
                    MyKey.SetValue("Schedule.Snapshot", Value)
                Case Else

            End Select

        End If

    End Sub
    ''' <summary>
    ''' This method matches "Snapshot", while SetFrequncyValue and GetNextRunValue match "SnopShot".
    ''' Callers must pass the spelling each method compares against.
    ''' </summary>
    Public Sub SetNextScheduleTime(ByVal Type As String, ByVal Value As String)


        Dim MyKey As Microsoft.Win32.RegistryKey
        MyKey = Registry.LocalMachine
        MyKey = MyKey.OpenSubKey("Software\DPS\DupliDisk-4\", True)

        If Not MyKey Is Nothing Then

            Select Case Type
                Case "Image"
                    MyKey.SetValue("Next.Image.Run", Value)

                Case "Snapshot"
                    MyKey.SetValue("Next.Snapshot.Run", Value)
                Case Else

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Saves the preference controls as strings under the Prefernces subkey, creating the subkey on
    ''' first use.
    ''' </summary>
    Sub SetPreferences()

        Dim MyKey As Microsoft.Win32.RegistryKey
        Dim PrefKey As Microsoft.Win32.RegistryKey
        MyKey = Registry.LocalMachine
        PrefKey = Registry.LocalMachine

        If MyKey.OpenSubKey("Software\DPS\DupliDisk-4\Prefernces", False) Is Nothing Then
            MyKey = MyKey.OpenSubKey("Software\DPS\DupliDisk-4\", True)
            MyKey.CreateSubKey("Prefernces")

        End If
        PrefKey = PrefKey.OpenSubKey("Software\DPS\DupliDisk-4\Prefernces", True)

        If MainForm.CheckBoxLoadAtStartup.CheckState = CheckState.Checked Then

            PrefKey.SetValue("Load At Startup", "Yes")
            ' The startup choice is both stored and applied through SetUpLoadAppAtStartupPref.
            SetUpLoadAppAtStartupPref(True)
        Else
            PrefKey.SetValue("Load At Startup", "No")
            SetUpLoadAppAtStartupPref(False)
        End If


        If MainForm.CBSearchSerailPort.CheckState = CheckState.Checked Then
            PrefKey.SetValue("Serial Ports Search", "Yes")
        Else
            PrefKey.SetValue("Serial Ports Search", "No")
        End If

        ' Stores 9600 when RBBaudRate is checked, otherwise 38400.
        If MainForm.RBBaudRate.Checked = True Then
            PrefKey.SetValue("Serial Port Baud Rate", "9600")
        Else
            PrefKey.SetValue("Serial Port Baud Rate", "38400")
        End If

        If MainForm.ChBEnableApplicationLogs.CheckState = CheckState.Checked Then
            PrefKey.SetValue("Log Application Data", "Yes")
        Else

            PrefKey.SetValue("Log Application Data", "No")

        End If

        If MainForm.ChBEnableEzImageDllLogs.CheckState = CheckState.Checked Then
            PrefKey.SetValue("Log EzImage Dll Data", "Yes")
        Else
            PrefKey.SetValue("Log EzImage Dll Data", "No")

        End If


        MyKey.Close()
        PrefKey.Close()

        ' Called only after every value is written and both keys are closed.
        ProgramLoggingOptions()
        ReLoadLastSelectedBar()



    End Sub

    ''' <summary>
    ''' Asks before erasing the target volume. Returns the FormatVolume code when formatting runs,
    ''' FAILURE when a target with several volumes may not be formatted, otherwise the default 0.
    ''' vol needs at least two characters; "E:\" is shown as "E:".
    ''' </summary>
    Public Function FormatTheTagetDrive(ByVal vol As String) As Integer


        ' Index was written by RegisterDevice for TargetDrive; CByte matches the Byte device
        ' index.
        Dim DestDevice As Byte
        Dim result As DialogResult

        DestDevice = CByte(GetDriveInfo("TargetDrive", "Index"))

        result = EzbMsgBox("Formatting will erase all data on volme " & vol.Substring(0, 2) & vbCrLf & "Do You like to continue ?", frmEzbMsgBox.EzbMsgBoxButtons.YesNo, "Preparing Disk Process")
        If result = Windows.Forms.DialogResult.No Then
            ' A declined format is questioned again only when the target layout has more than one
            ' unit. A Yes on that second prompt replaces result, so formatting proceeds.
            If mySysInfo.Devices(DestDevice).DiskLayout.Units > 1 Then
                result = EzbMsgBox("The Target Drive has more then one volume. Drive must be formatted" & vbCrLf & "Do You like to continue ?", frmEzbMsgBox.EzbMsgBoxButtons.YesNo, "Preparing Disk Process")
                If result = Windows.Forms.DialogResult.No Then
                    Return Module1.ReturnCodes.FAILURE
                End If
            End If
        End If
        ' Reached with No only when a single-unit target was declined; the function then ends with
        ' its default 0.
        If result <> Windows.Forms.DialogResult.No Then
            MainForm.LabelProgressScreeenFooter.Text = "Formatting....."
            mySysInfo.ProgressBarInfo.Header = "Preparing Your Backup Drive"
            mySysInfo.ProgressBarInfo.User = "Volume Format"
            SetArrows("False", "Flase", "False", "")

            ' The progress screen is prepared first, so FormatVolume's callback and
            ' UltraProgressScreen updates appear on it.
            StartProgressBarScreen(0)

            Return FormatVolume(vol, AddressOf Restore.GetProgressDelegate)


        End If

    End Function


    ''' <summary>
    ''' Runs format.com as a hidden child process to quick-format vol as NTFS, drives the progress
    ''' screen while it runs, and judges success from its captured output. Example: vol "E:\" gives
    ''' arguments "E: /FS:NTFS /Q /Y" on any version other than 5.0.
    ''' </summary>
    Public Function FormatVolume(ByVal vol As String, ByVal progressCallback As EzImage.GetProgressDelegate) As Module1.ReturnCodes
        Dim myprocess As New System.Diagnostics.Process
        Dim formatType As String
        Dim is2kServer As Boolean = False
        Dim totalPercentage As Integer = 0
        Dim result As String = ""
        Dim tempLine As String = ""
        Dim strArr As String()

        formatType = "Quick"

        ' ToString(2) yields "major.minor", so only version 5.0 takes the stdin path.
        If Environment.OSVersion.Version.ToString(2).StartsWith("5.0") Then
            is2kServer = True
        End If

        ' TrimEnd drops the trailing backslash, so "E:\" becomes "E:".
        myprocess.StartInfo.Arguments = vol.TrimEnd("\"c) & " /FS:NTFS"

        If formatType = "Quick" Then
            myprocess.StartInfo.Arguments &= " /Q"
        End If

        ' UseShellExecute must be False for standard output and input redirection to work.
        myprocess.StartInfo.CreateNoWindow = True
        myprocess.StartInfo.FileName = "format.com"
        myprocess.StartInfo.RedirectStandardOutput = True
        myprocess.StartInfo.UseShellExecute = False
        myprocess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        Application.DoEvents()

        ' For some reason, the "y" to overwrite flag doesn't work on Windows 2000.  So have to
        ' send input to the process via the stdin writer.
        If is2kServer Then
            myprocess.StartInfo.RedirectStandardInput = True
        Else
            ' For all other OSes, add the " /Y" value to the StartInfo.Arguments property.
            myprocess.StartInfo.Arguments &= " /Y"
        End If

        myprocess.Start()

        If is2kServer Then
            myprocess.StandardInput.WriteLine("y")
            myprocess.StandardInput.Close()
        End If

        totalPercentage = 0
        ' Polls until format.com exits, with DoEvents keeping the form responsive inside this
        ' blocking loop.
        Do Until myprocess.HasExited

            ' Quick mode reads no real progress: the counter reports 0 to 100, then 1 to 100
            ' again, roughly ten seconds per cycle at the 100 ms sleep.
            If formatType = "Quick" Then
                progressCallback(10, CByte(totalPercentage), 0, 0, 0)
                MainForm.UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
                Application.DoEvents()
                If totalPercentage > 99 Then totalPercentage = 0

                totalPercentage += 1
            Else
                ' This branch parses lines such as "NN percent completed." and reports NN; reading
                ' stops at the first empty or missing line.
                tempLine = myprocess.StandardOutput.ReadLine

                If tempLine Is Nothing Or tempLine = "" Then Exit Do

                result &= tempLine
                strArr = tempLine.Split(" "c)
                If strArr.Length > 3 AndAlso (strArr(1) = "percent" And strArr(2) = "completed.") Then
                    progressCallback(10, CByte(strArr(0)), 0, 0, 0)
                    MainForm.UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
                    Application.DoEvents()
                End If
            End If

            ' Give a little time to other applications
            System.Threading.Thread.Sleep(100)
        Loop

        ' Set to 100 whether or not the format succeeded.
        MainForm.UltraProgressScreen.Value = 100
        Application.DoEvents()

        ' In quick mode nothing is read during the loop, so all output is collected here after
        ' exit.
        result &= myprocess.StandardOutput.ReadToEnd

        If m_TestDebug Then
            ' Written relative to the current working directory.
            System.IO.File.WriteAllText("FormatOutput.txt", result)
        End If

        ' Success is decided only by the exact text "Format complete." in the output, not by the
        ' exit code.
        If result.IndexOf("Format complete.") >= 0 Then
            Return ReturnCodes.SUCCESS
        Else
            Return ReturnCodes.FAILURE
        End If

    End Function

    ''' <summary>
    ''' Logs the percentage and sets FormatBarProgress to it; the value must lie within the bar's
    ''' range.
    ''' </summary>
    Private Sub UpdateFormatVolumeProgress(ByVal percentCompleted As Integer)
        Static total_processes_copied As Integer = 0

        Debug_WriteLine("--> FormatVolume() progress: " & CStr(percentCompleted) & "% done.")
        MainForm.FormatBarProgress.Value = percentCompleted
        Application.DoEvents()
    End Sub

End Module
