' Starts the Windows Forms application and holds module-wide helpers for it. Main installs global
' exception handlers, applies the saved logging preferences, stops if another instance is running,
' and shows a splash window while Initalize discovers disks and loads the main form. It then runs
' a message loop that no form owns. Disk discovery fills the shared mySysInfo.Devices table from
' the EzImage library through the shared Buffer array, one device at a time, and later startup
' steps and the hardware summary read that table. Most other functions read or write HKLM values
' under a settings key (Prefernces, SourceDrive, TargetDrive) and a backup key whose Swap subkey
' holds saved drive identities and dates.
Imports Microsoft.Win32

Module App

    Friend WithEvents EzBackupIcon As System.Windows.Forms.NotifyIcon
    ''' <summary>
    ''' Tray icon created with the module; InitializeSysTrayIcon sets its icon, text and menu, and
    ''' its first menu item's text doubles as the show/hide state read by ShowForm.
    ''' </summary>
    Friend WithEvents mNotify As New NotifyIcon

    ''' <summary>
    ''' Holds the splash window only between ShowStartingWnd and CloseStartingWnd; it is Nothing at
    ''' all other times.
    ''' </summary>
    Private startingWnd As frmSplashWindow = Nothing


#Region "Startup code"


    <STAThread()> _
    Sub Main()
        ' The handlers are installed before anything else runs, so this Catch only sees exceptions
        ' thrown synchronously during startup, and it sends them to the same report-and-exit path.
        Try
            ' set up unhandled exception handlers 
            SetupUnhandledExceptionHandlers()

            ' do the actual startup 
            SubMain()
        Catch ex As Exception
            UnhandledExceptionHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The order matters: the logging flags must be set before the first WriteToLog, the instance
    ''' check must end a second copy before any window appears, and the splash stays up for the
    ''' whole of the slow device discovery in Initalize.
    ''' </summary>
    Private Sub SubMain()
        ' The saved logging preferences hold from the first line that this start logs.
        ProgramLoggingOptions()
        ' if other instance is running, switch to it and exit 
        CheckForOtherInstance()

        ' Show startup window 
        ShowStartingWnd()

        ' Initialize the app, show main form 
        Initalize()
        ' Application.Run is called below without a form, so the loop keeps running when MainForm
        ' is hidden or closed and ends only through Application.Exit or End.
        MainForm.Show()

        ' Close startup window 
        CloseStartingWnd()

        ' Start main message loop 
        System.Windows.Forms.Application.Run()

    End Sub


    ' código a execer cada vez que se arranca la aplicación
    Public Sub Initalize()
        ' WriteToLog runs after ProgramLoggingOptions, so this banner line is written only when
        ' application logging was enabled in the preferences.
        WriteToLog("**************************Starting Application at ************************ - " & Now)

        SetArrows(False, False, False, "")
        ' The license starts as Invalid on every start and becomes Valid below only if at least
        ' one device panel was loaded.
        mySysInfo.License = "Invalid"
        MainForm.Timer1.Enabled = False


        BuildPanelDescriptionInfo_Table()
        ' m_AppPath always ends with a backslash, so callers such as SetUpLoadAppAtStartupPref
        ' append relative paths directly to it.
        m_AppPath = Application.StartupPath & "\"
        WriteToLog("Application Path -> " & m_AppPath)


        ' Fills mySysInfo.Devices; the device loading and property calls that follow read that
        ' table, so this step has to come first.
        SetStorageDevicesStuctures()
        MainForm.AnyDupliDiskConnectedToSerialPort()
        MainForm.LoadEzRaidDevices()

        MainForm.GetDeviceEmailProperties()

        ' An empty device panel means no supported device was found; the user sees the no-device
        ' message and the license below stays Invalid.
        If MainForm.PanelDupliDisks.Controls.Count = 0 Then
            MainForm.DisplayNoDupliDiskMessege()
        End If

        ' inicialización de un ícono que se quede oculto en un rincón "SysTray"
        InitializeSysTrayIcon()

        ' The loaded flag is set only after the tray icon exists, so code that checks it can rely
        ' on the icon being available.
        FormIsLoaded = "YES"
        If MainForm.PanelDupliDisks.Controls.Count <> 0 Then
            mySysInfo.License = "Valid"
        End If

        MainForm.LoadHomePanel()

    End Sub

    Private Sub ShowStartingWnd()
        ' The busy cursor and the DoEvents call let the splash window paint before the long
        ' synchronous initialization blocks the UI thread.
        Windows.Forms.Cursor.Current = Cursors.AppStarting
        startingWnd = New frmSplashWindow
        startingWnd.Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub CloseStartingWnd()
        ' CloseStartingWnd assumes ShowStartingWnd ran first, because startingWnd is Nothing at
        ' all other times.
        startingWnd.Close()
        startingWnd = Nothing
        System.Windows.Forms.Application.DoEvents()
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

#End Region



    ' test whether any products match those loaded previously
    Private Function ValidateDevices(ByVal Device As String) As Boolean
        ' DriveIndex is passed ByRef to DriveProperty, which replaces it with the matching table
        ' slot; the later GUID check overwrites the slot found by the Device ID check.
        Dim DriveIndex As Integer = 0
        Dim OsIndex As Integer
        Dim key1 As RegistryKey
        Dim key2 As RegistryKey

        Dim myProduct As String = "DPS-ZBackup"


        ' The stored Device ID must match a discovered product id. A TargetDrive with no match is
        ' still accepted when its stored ID begins with the product prefix in myProduct; any other
        ' mismatch fails.
        If Not DriveProperty(DriveIndex, "Device ID", GetDriveInfo(Device, "Device ID")) Then
            If Device = "TargetDrive" Then
                If Left(GetDriveInfo(Device, "Device ID"), myProduct.Length) <> myProduct Then
                    Return False
                End If
            Else
                Return False
            End If

        End If



        ' The stored GUID must also match a discovered device, so a drive with the right model
        ' name but a different GUID is rejected.
        If Not DriveProperty(DriveIndex, "Guid", GetDriveInfo(Device, "Guid")) Then
            Return False
        End If


        ' If the device's OS index and table slot both equal the saved values, nothing needs to be
        ' written. Otherwise the new values are saved below so the next start matches. Example: a
        ' disk that moved from OS index 2 to 3 still passes, and 3 is written back.
        OsIndex = GetDriveInfo(Device, "OsIndex")
        If (Globals.mySysInfo.Devices(DriveIndex).OsIndex = OsIndex) _
            And GetDriveInfo(Device, "Index") = DriveIndex Then
            Return True
        End If

        key1 = Registry.LocalMachine

        key2 = Registry.LocalMachine

        If (key1.OpenSubKey("Software\DPS\DupliDisk-4\", False) Is Nothing) Then
        Else

            ' The saved identity is read from the Swap key through GetDriveInfo, but the updated
            ' indexes are written to the Device subkey of the settings key, and only when that key
            ' exists.
            key2 = key2.OpenSubKey("Software\DPS\DupliDisk-4\" & Device, True)
            key2.SetValue("OsIndex", Globals.mySysInfo.Devices(DriveIndex).OsIndex)
            key2.SetValue("Index", DriveIndex)
            key2.Close()
        End If

        Return True
    End Function

    ' test whether a specific drive has a specific porperty matching globals
    Private Function DriveProperty(ByRef Index As Integer, ByVal PropertyType As String, ByVal PropertyValue As String) As Boolean
        ' Returns the first table entry whose field equals PropertyValue and sets Index to its
        ' zero-based slot. With no match, or with an unknown PropertyType, the function falls
        ' through to the default False and leaves Index unchanged.
        Dim i As Integer
        Dim j As Integer
        Select Case PropertyType
            Case "Device ID"

                For i = 1 To Globals.mySysInfo.TotalDevices
                    If Globals.mySysInfo.Devices(i - 1).productid = PropertyValue Then
                        Index = i - 1
                        Return True
                    End If
                Next


            Case "Guid"
                For j = 1 To Globals.mySysInfo.TotalDevices
                    If Globals.mySysInfo.Devices(j - 1).GUID = PropertyValue Then
                        Index = j - 1
                        Return True
                    End If
                Next


        End Select


    End Function

    ''' <summary>
    ''' Yes disables the History and Restore navigation groups and opens the configuration panel at
    ''' drive selection, returning True. No returns False, and any other result also falls through
    ''' to the default False.
    ''' </summary>
    Public Function DoYouLikeToreconfigure(ByVal Device As String) As Boolean
        Dim ret As DialogResult = EzbMsgBox("Unable to Indentify the " + Device + " & Drive. Do you like to reconfigure your system?", frmEzbMsgBox.EzbMsgBoxButtons.YesNo, "Configuration")

        If ret = DialogResult.Yes Then
            MainForm.uxplbarNavigationBar.Groups.Item("History").Enabled = False
            MainForm.uxplbarNavigationBar.Groups.Item("Restore").Enabled = False

            Configuration.LoadConfigurationPanl()
            Configuration.DrivesSelection()
            Return True


        ElseIf ret = DialogResult.No Then

            Return False

        End If

    End Function




    Private Sub IntializeHandlers()


    End Sub


  
    Private Function VerifyLicense()
        InitializeLicensing()
        Return "Valid"
    End Function

    ''' <summary>
    ''' If the settings key is missing, RegisteredSwap writes the first-run defaults. CreateSubKey
    ''' then opens or creates the key. True means its Initialization value is Valid; any other value
    ''' rewrites the schedule defaults and returns False.
    ''' </summary>
    Private Function IsIntialized() As Boolean
        Dim k As RegistryKey
        Dim k1 As RegistryKey = Registry.LocalMachine
        k = Registry.LocalMachine
        Dim subkeyName As String

        subkeyName = "Software\DPS\DupliDisk-4\"

        k1 = k1.OpenSubKey(subkeyName, True)
        If k1 Is Nothing Then
            RegisteredSwap()

        End If
        k = k.CreateSubKey(subkeyName)
        If k.GetValue("Initialization") = "Valid" Then
            k.Close()
            Return True
        Else
            SetImageAndSnopShotDefaultSetting(k)
            k.Close()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes the current in-memory license text, so the stored value reflects whatever Initalize
    ''' decided on this start.
    ''' </summary>
    Public Sub RegisterLicenseStatus()
        Dim root As RegistryKey = Registry.LocalMachine
        Dim key As RegistryKey = Registry.LocalMachine
        Dim subKey As String = "Software\DPS\DupliDisk-4\"

        key = key.OpenSubKey(subKey, True)
        key.SetValue("License", mySysInfo.License)

    End Sub


    ''' <summary>
    ''' Writes the default image and snapshot schedules as display strings;
    ''' GetIntervalsRegistryValue later maps snapshot strings like Every 1 Hour back to list
    ''' indexes.
    ''' </summary>
    Public Sub SetImageAndSnopShotDefaultSetting(ByVal key As Microsoft.Win32.RegistryKey)
        key.SetValue("Schedule.Image", "Weekly Every Sunday at 5:00 PM")
        key.SetValue("Schedule.Snapshot", "Every 1 Hour")

    End Sub


    ''' <summary>
    ''' The Swap subkey under EzBackup marks that the defaults were already written, so they are
    ''' created once only. OpenSubKey does not create keys, so Software\DPS\EzBackup must already
    ''' exist; Software\DPS\DupliDisk-4 is created when missing.
    ''' </summary>
    Private Function RegisteredSwap() As Boolean
        Dim key As RegistryKey = Registry.LocalMachine
        Dim subKey As String = "Software\DPS\EzBackup\"
        Dim key1 As RegistryKey = Registry.LocalMachine
        Dim key2 As RegistryKey
        Dim key3 As RegistryKey = Registry.LocalMachine
        Dim key4 As RegistryKey = Registry.LocalMachine
        Dim subkey1 As String = "EzRegistration"

        key = key.OpenSubKey(subKey, True)
        ' Every preference starts at No except Load At Startup. Both drive subkeys start with
        ' Status set to Not Valid, so LoadHardwareProperty reports N\A until a drive is
        ' configured.
        If key.OpenSubKey("Swap") Is Nothing Then
            key.CreateSubKey("Swap")
            key1 = key1.CreateSubKey("Software\DPS\DupliDisk-4\")

            key1.CreateSubKey("Prefernces")
            key2 = key3.OpenSubKey("Software\DPS\DupliDisk-4\\Prefernces", True)
            key2.SetValue("Load At Startup", "Yes")
            key2.SetValue("Log Application Data", "No")
            key2.SetValue("Log Monitor Data", "No")
            key2.SetValue("Log Snap Driver Data", "No")
            key2.SetValue("Log Mount Driver Data", "No")
            key2.SetValue("Log EzImage Dll Data", "No")


            key1.CreateSubKey("SourceDrive")
            key3 = key3.OpenSubKey("Software\DPS\DupliDisk-4\\SourceDrive", True)
            key3.SetValue("Status", "Not Valid")
            key3.SetValue("Vss Volumes", "None")
            key3.Close()
            key1.CreateSubKey("TargetDrive")
            key4 = key4.OpenSubKey("Software\DPS\DupliDisk-4\\TargetDrive", True)
            key4.SetValue("Status", "Not Valid")
            key4.Close()


        End If
        key.Close()
        key1.Close()

    End Function

    ''' <summary>
    ''' Reads one value from Swap\SubKey under the backup key. Returns "" when that subkey is
    ''' absent, and Nothing when the value is absent.
    ''' </summary>
    Public Function GetDriveInfo(ByVal SubKey As String, ByVal Name As String) As String
        Dim key As RegistryKey
        Dim subkeyName As String

        subkeyName = "Software\DPS\EzBackup\Swap"
        key = Registry.LocalMachine
        Dim registkey As RegistryKey
        registkey = Registry.LocalMachine
        ' Probing with a separate read-only open lets a missing subkey return "" before the real
        ' open below.
        If (registkey.OpenSubKey(subkeyName + "\" + SubKey, False)) Is Nothing Then
            Return ""


        End If
        key = key.OpenSubKey(subkeyName & "\" & SubKey, False)
        If key Is Nothing Then
            key.Close()
            Return ""
        Else
            Dim ret As String = key.GetValue(Name)
            key.Close()
            Return ret
        End If
    End Function

    ''' <summary>
    ''' Reads a value directly under the Swap key, not a device subkey. It returns "" when the key
    ''' is missing, and Nothing when the value is missing, which VB string comparison treats as
    ''' equal to "".
    ''' </summary>
    Public Function GetSwapRegistryInfo(ByVal Name As String) As String

        Dim subkeyName As String
        Dim registkey As RegistryKey
        registkey = Registry.LocalMachine
        subkeyName = "Software\DPS\EzBackup\Swap"

        registkey = registkey.OpenSubKey(subkeyName, False)
        If registkey Is Nothing Then
            Return ""
        Else
            Return registkey.GetValue(Name)
        End If

    End Function

    Public Sub SetStorageDevicesStuctures()
        Dim Index As Long
        Dim CurrentDevice As Byte
        Dim ObjectLength As Integer
        Dim i As Integer
        Dim j As Integer

        i = 0

        ' globals.TotalDevices is a count of  devices
        mySysInfo.TotalDevices = EzImage.SetStorageDevicesData() + 1
        ReDim mySysInfo.Devices(mySysInfo.TotalDevices)
        WriteToLog("Total Devices -> " & mySysInfo.TotalDevices)


        For Index = 1 To mySysInfo.TotalDevices - 1


            ' Each device record has its own length, so Buffer is resized before the library
            ' copies the record into it starting at element 0.
            ObjectLength = EzImage.GetStorageDevicesInfoLength(Index - 1)
            ReDim Buffer(ObjectLength)


            EzImage.GetDeviceInformation(Index - 1, Buffer(0))

            ' Byte 2 of the record is the device's OS index. It is stored here and passed to
            ' BulidDeviceInfoTable, which reads the rest of the record from the same Buffer.
            CurrentDevice = Buffer(2)

            mySysInfo.Devices(Index - 1).OsIndex = CurrentDevice

            ' This call must come before GetDeviceGuid, because that call overwrites Buffer and
            ' BulidDeviceInfoTable reads its fields from it.
            BulidDeviceInfoTable(CurrentDevice, Index - 1)


            ' build device Guid and stuff it into des device table
            EzImage.GetDeviceGuid(Index - 1, Buffer(0))
            ' The GUID comes back as a zero-terminated byte string and is appended one character
            ' at a time. This relies on the GUID field starting empty or Nothing for each slot.
            j = 0
            Do While Buffer(j) <> 0
                mySysInfo.Devices(Index - 1).GUID = mySysInfo.Devices(Index - 1).GUID & Convert.ToChar(Buffer(j))
                j += 1
            Loop

        Next Index
        ' Runs only after every slot is filled, because it reads serial numbers from slots 0 and
        ' 1.
        LoadHardwareProperty()

    End Sub



    ' this routine create the device data (initial discover

    Private Sub BulidDeviceInfoTable(ByVal Index As Integer, ByVal Device As Byte)
        ' Index is the OS device number used for library calls, and Device is the table slot being
        ' filled. All record fields come from the shared Buffer that the caller just loaded.
        Dim CurrentDevice As Byte
        Dim Volumes(32) As Byte
        Dim DriveInfo As IO.DriveInfo
        Dim i, j As Integer


        CurrentDevice = CByte(Index)

        mySysInfo.Devices(Device).productid = ""
        mySysInfo.Devices(Device).VendorId = ""
        mySysInfo.Devices(Device).SerialId = ""
        mySysInfo.Devices(Device).DriveLatter = ""
        mySysInfo.Devices(Device).BusType = ""
        mySysInfo.Devices(Device).Removable = "NO"
        mySysInfo.Devices(Device).ZBackup = "NO"

        ' Byte 3 of the record is the bus type code. Its text, with a leading space, is later
        ' appended to the product id.
        mySysInfo.Devices(Device).BusType = FillInMyBusType(Buffer(3))
        EzImage.GetDiskDriveLetters(CurrentDevice, Volumes(0))

        mySysInfo.Devices(Device).TotalVolumes = 0
        ' The volume buffer holds up to 33 drive-letter bytes. Non-zero entries are counted, then
        ' the first TotalVolumes entries are copied, so letters are expected to be packed at the
        ' start. Example: C, D, 0, … gives two volumes, C and D.
        For i = 1 To Volumes.Length
            If Volumes(i - 1) <> 0 Then
                mySysInfo.Devices(Device).TotalVolumes += 1

            End If
        Next

        ReDim mySysInfo.Devices(Device).Volume(mySysInfo.Devices(Device).TotalVolumes)
        For i = 1 To mySysInfo.Devices(Device).TotalVolumes
            If Volumes(i - 1) <> 0 Then
                mySysInfo.Devices(Device).Volume(i - 1).DriveLatter = Convert.ToChar(Volumes(i - 1))
            End If

        Next
        ' The device's drive letter and free space come from its first volume only. Free space is
        ' read only when the drive is ready, so a not-ready drive keeps its earlier value.
        If Volumes(0) <> 0 Then
            mySysInfo.Devices(Device).DriveLatter &= Convert.ToChar(Volumes(0)) & ":"
            DriveInfo = New IO.DriveInfo(mySysInfo.Devices(Device).DriveLatter & "\")
            If DriveInfo.IsReady Then
                mySysInfo.Devices(Device).TotalDiskFreeSpace = DriveInfo.TotalFreeSpace


            End If
        End If

        ' Each field is read at a library-reported member offset minus 4, which is how that offset
        ' lines up with Buffer in every read below.
        mySysInfo.Devices(Device).TotalPartition = Buffer(EzImage.GetDeviceMemberOffset(6) - 4)

        j = EzImage.GetDeviceMemberOffset(8) - 4
        ' The four bytes are written most significant first, without zero padding. Example: bytes
        ' 78, 56, 04, 12 (hex) give 1245678.
        mySysInfo.Devices(Device).PartitionID = Hex(Buffer(j + 3)) & Hex(Buffer(j + 2)) & Hex(Buffer(j + 1)) & Hex(Buffer(j))

        j = EzImage.GetDeviceMemberOffset(9) - 4
        ' Fixed-width text fields (40 bytes for product and vendor, 20 for serial) are copied with
        ' zero bytes skipped rather than treated as terminators.
        For i = 1 To 40

            If Buffer(j + i - 1) <> 0 Then
                mySysInfo.Devices(Device).productid += Convert.ToChar(Buffer(j + i - 1))

            End If

        Next
        mySysInfo.Devices(Device).productid += mySysInfo.Devices(Device).BusType

        j = EzImage.GetDeviceMemberOffset(10) - 4
        For i = 1 To 40

            If Buffer(j + i - 1) <> 0 Then
                mySysInfo.Devices(Device).VendorId += Convert.ToChar(Buffer(j + i - 1))

            End If

        Next

        j = EzImage.GetDeviceMemberOffset(11) - 4
        For i = 1 To 20

            If Buffer(j + i - 1) <> 0 Then
                mySysInfo.Devices(Device).SerialId += Convert.ToChar(Buffer(j + i - 1))

            End If

        Next

        If mySysInfo.Devices(Device).VendorId <> "" Then
            mySysInfo.Devices(Device).VendorId += " "
        End If

        mySysInfo.Devices(Device).MaxBlocksPerDisk = EzImage.Get_DeviceCapacity(Device)
        ' Capacity assumes 512-byte blocks and decimal units. Example: 1,953,525,168 blocks give
        ' 1,000,204,886,016 bytes, so CapacityGB is 1000 and the product id ends with (1000 GB).
        ' 1,000,000 blocks give 512,000,000 bytes, under 1 GB, so CapacityMB is 512.
        mySysInfo.Devices(Device).TotalBytesPerDisk = mySysInfo.Devices(Device).MaxBlocksPerDisk * 512

        If (mySysInfo.Devices(Device).TotalBytesPerDisk / 1000 / 1000 / 1000) < 1 Then
            mySysInfo.Devices(Device).CapacityGB = 0
            mySysInfo.Devices(Device).CapacityMB = CLng(mySysInfo.Devices(Device).TotalBytesPerDisk / 1000 / 1000)
        Else
            mySysInfo.Devices(Device).CapacityGB = CLng(mySysInfo.Devices(Device).TotalBytesPerDisk / 1000 / 1000 / 1000)
        End If


        If mySysInfo.Devices(Device).CapacityGB <> 0 Then

            mySysInfo.Devices(Device).productid += "  (" & mySysInfo.Devices(Device).CapacityGB & " GB)"
        Else
            mySysInfo.Devices(Device).productid += "  (" & mySysInfo.Devices(Device).CapacityMB & " MB)"
        End If


        j = EzImage.GetDeviceMemberOffset(3) - 4
        If (Buffer(j)) = 1 Then
            mySysInfo.Devices(Device).BootSector = "Valid"
        Else
            mySysInfo.Devices(Device).BootSector = "Not Valid"
        End If

        If Buffer(EzImage.GetDeviceMemberOffset(19) - 4) = 1 Then
            mySysInfo.Devices(Device).SystemDisk = "YES"
        Else
            mySysInfo.Devices(Device).SystemDisk = "NO"
        End If


        If (Buffer(EzImage.GetDeviceMemberOffset(4) - 4)) = 1 Then
            mySysInfo.Devices(Device).Removable = "YES"
        End If

        ' When any device carries this flag, the module-wide SwapDevice marker is set.
        ' LoadHardwareProperty then reports the swap activation status instead of the license
        ' type.
        If (Buffer(EzImage.GetDeviceMemberOffset(5) - 4)) = 1 Then
            mySysInfo.Devices(Device).ZBackup = "YES"
            mySysInfo.SwapDevice = "YES"


        End If

        j = EzImage.GetDeviceMemberOffset(20)

        ' The byte right after the flag holds the transfer protocol number, which is logged and
        ' then used by MainForm to load that device's properties.
        If (Buffer(EzImage.GetDeviceMemberOffset(20) - 4)) = 1 Then
            mySysInfo.Devices(Device).DD4Device = "YES"
            mySysInfo.Devices(Device).DD4TransferProtocol = Buffer(j - 4 + 1)
            WriteToLog($"DupliDisk Device - {Device} Transfer Protocol -> {MainForm.GetTransferProtocol(mySysInfo.Devices(Device).DD4TransferProtocol)}")
            MainForm.LoadDupliDiskProperties(Device)
        End If

    End Sub


    Public Sub LoadHardwareProperty()
        ' The source and target drives are read from the fixed table slots 0 and 1, not looked up
        ' by ID.
        Dim sourceDevice As Byte = 0
        Dim targetDevice As Byte = 1


        HardwareProperty.SerialNumber = ""
        HardwareProperty.BiosRev = "N\A"
        If GetDeviceRegistryValue("SourceDrive", "Status") = "Valid" Then
            HardwareProperty.SourceID = GetDeviceRegistryValue("SourceDrive", "Device ID")
            HardwareProperty.SourceDriveSerial = mySysInfo.Devices(sourceDevice).SerialId
            HardwareProperty.SourceDriveCapacity = GetDeviceRegistryValue("SourceDrive", "Capacity")

        Else
            HardwareProperty.SourceID = "N\A"
            HardwareProperty.SourceDriveSerial = "N\A"
            HardwareProperty.SourceDriveCapacity = "N\A"
        End If


        HardwareProperty.SourceDriveSerial = mySysInfo.Devices(sourceDevice).SerialId
        If GetDeviceRegistryValue("TargetDrive", "Status") = "Valid" Then
            HardwareProperty.DestDriveID = GetDeviceRegistryValue("TargetDrive", "Device ID")
            HardwareProperty.DestDriveSerial = mySysInfo.Devices(targetDevice).SerialId
            HardwareProperty.DestDriveCapacity = GetDeviceRegistryValue("TargetDrive", "Capacity")

        Else
            HardwareProperty.DestDriveID = "N\A"
            HardwareProperty.DestDriveSerial = "N\A"
            HardwareProperty.DestDriveCapacity = "N\A"

        End If

        HardwareProperty.LastImageBackup = GetLastImageDate("Last.Image.Backup.Time&Date")
        HardwareProperty.LastImageRestore = GetLastImageDate("Last.Image.Restore.Time&Date")
        HardwareProperty.BackupMode = "not defined yet"

        ' Found devices decide the activation text: if a flagged device was discovered, a fixed
        ' active string is shown, otherwise GetLicenseType's text is shown.
        If mySysInfo.SwapDevice = "YES" Then
            HardwareProperty.ActivationStatus = "EzBackup-Swap (Active)"
        Else
            HardwareProperty.ActivationStatus = GetLicenseType()
        End If
    End Sub

    Public Function GetLicenseType() As String
        Return "Temporery set for DEMO"


    End Function
    Public Function GetLastImageDate(Type As String)

        Dim RegistryDate As String = GetEzBackupRegistryValue("Swap", Type)

        ' None is the not-found sentinel from GetEzBackupRegistryValue and is passed through. Any
        ' other string is reformatted by HistoryGrid.GetDateString.
        If RegistryDate = "None" Then
            Return RegistryDate

        End If

        Return HistoryGrid.GetDateString(RegistryDate)

    End Function


    ''' <summary>
    ''' Returns None when the backup key, the subkey or the value is missing, so callers compare
    ''' against None instead of "".
    ''' </summary>
    Public Function GetEzBackupRegistryValue(ByVal SubKey As String, ByVal value As String) As String
        Dim key As Microsoft.Win32.RegistryKey
        Dim key1 As Microsoft.Win32.RegistryKey

        key1 = Registry.LocalMachine
        key = Registry.LocalMachine
        ' if subKey doesn't exist, we can't open subkey for writing        
        If (key1.OpenSubKey("Software\DPS\EzBackup\", False) Is Nothing) Then
            Return "None"


        End If


        key1 = key1.OpenSubKey("Software\DPS\EzBackup\", True)

        If key1.OpenSubKey(SubKey) Is Nothing Then
            key1.Close()
            Return "None"

        End If
        key = key1.OpenSubKey(SubKey)
        Dim rvalue As String = key.GetValue(value)

        If rvalue Is Nothing Then
            rvalue = "None"


        End If

        key.Close()
        key1.Close()


        Return rvalue

    End Function


    ''' <summary>
    ''' Despite its name, this reads from the settings key, not the Swap key. A missing key, subkey
    ''' or value, and any exception, all come back as "".
    ''' </summary>
    Public Function GetSwapRegistryValue(ByVal SubKey As String, ByVal value As String) As String
        Dim key As Microsoft.Win32.RegistryKey
        Dim key1 As Microsoft.Win32.RegistryKey
        key1 = Registry.LocalMachine
        key = Registry.LocalMachine
        ' if subKey doesn't exist, we can't open subkey for writing        
        If (key1.OpenSubKey("Software\DPS\DupliDisk-4\", True) Is Nothing) Then
            Return ""

        End If

        Try
            key1 = key1.OpenSubKey("Software\DPS\DupliDisk-4\", True)

            If key1.OpenSubKey(SubKey) Is Nothing Then
                key1.Close()
                Return ""

            End If
            key = key1.OpenSubKey(SubKey)
            Dim rvalue As String = key.GetValue(value)

            If rvalue Is Nothing Then
                rvalue = ""

            End If

            key.Close()
            key1.Close()

            Return rvalue
        Catch ex As Exception
            key.Close()
            key1.Close()
            Return ""
        End Try

    End Function


    ''' <summary>
    ''' Maps a stored interval string to a list index from 0 to 6. The text must match exactly, and
    ''' unrecognized text gives 0, while a missing key or subkey, or an exception, gives 1.
    ''' </summary>
    Public Function GetIntervalsRegistryValue(ByVal SubKey As String, ByVal value As String) As Integer
        Dim key As Microsoft.Win32.RegistryKey
        Dim key1 As Microsoft.Win32.RegistryKey
        key1 = Registry.LocalMachine
        key = Registry.LocalMachine
        Dim Index As Integer = 0
        ' if subKey doesn't exist, we can't open subkey for writing        
        If (key1.OpenSubKey("Software\DPS\DupliDisk-4\", True) Is Nothing) Then
            Return 1

        End If

        Try
            key1 = key1.OpenSubKey("Software\DPS\DupliDisk-4\", True)

            If key1.OpenSubKey(SubKey) Is Nothing Then
                key1.Close()
                Return 1

            End If

            key = key1.OpenSubKey(SubKey)

            Dim rvalue As String = key.GetValue(value)

            key.Close()
            key1.Close()

            Select Case rvalue
                Case "Every 1 Hour"
                    Index = 0
                Case "Every 2 Hours"
                    Index = 1
                Case "Every 4 Hours"
                    Index = 2
                Case "Every 6 Hour"
                    Index = 3
                Case "Every 12 Hours"
                    Index = 4
                Case "Daily"
                    Index = 5
                Case "Weekly"
                    Index = 6
            End Select

            Return Index
        Catch ex As Exception
            key.Close()
            key1.Close()
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' Checks for a subkey, not a value, under the settings key, so the argument names a subkey
    ''' such as SourceDrive.
    ''' </summary>
    Public Function IsSwapRegistryValueExist(ByVal value As String) As Boolean
        Dim key1 As Microsoft.Win32.RegistryKey
        Dim key As Microsoft.Win32.RegistryKey

        key1 = Registry.LocalMachine
        key = Registry.LocalMachine
        Dim Result As Boolean = True
        If (key.OpenSubKey("Software\DPS\DupliDisk-4\", False) Is Nothing) Then
            Return False

        End If

        key = key.OpenSubKey("Software\DPS\DupliDisk-4\", True)


        If (key.OpenSubKey(value) Is Nothing) Then
            Result = False

        End If
        key.Close()
        Return Result


    End Function

    ''' <summary>
    ''' Each name starts with a space so it can be appended directly to the product id. Code 0 and
    ''' any code above 8 give "".
    ''' </summary>
    Public Function FillInMyBusType(ByVal BusType As Byte) As String
        Dim Result As String = ""

        Select Case BusType
            Case 0
                Result = ""
            Case 1
                Result = " SCSI"
            Case 2
                Result = " ATAPI"
            Case 3
                Result = " ATA"
            Case 4
                Result = " IEEE 1394"
            Case 5
                Result = " SSA"
            Case 6
                Result = " FIBRE"
            Case 7
                Result = " USB"

            Case 8
                Result = " RAID"

        End Select


        Return Result

    End Function


    ' función que configura un ícono que se quede oculto en un rincón "SysTray"
    Private Sub InitializeSysTrayIcon()

        ' items(3) holds four entries: the show/hide toggle, a separator, About and Exit. Item 0
        ' is the default (bold) entry.
        Dim items(3) As MenuItem
        mNotify.Icon = MainForm.Icon
        mNotify.Text = "EzRaid"
        items(0) = New MenuItem("Hide EzRaid Application", AddressOf ShowForm)
        items(1) = New MenuItem("-")
        items(2) = New MenuItem("About EzRaid...", AddressOf AboutMonitor)
        items(3) = New MenuItem("Exit", AddressOf ExitMonitor)
        mNotify.ContextMenu = New ContextMenu(items)
        mNotify.ContextMenu.MenuItems(0).DefaultItem = True
        mNotify.Visible = True

        AddHandler mNotify.MouseDown, AddressOf mNotify_MouseDown

    End Sub

    ''' <summary>
    ''' The toggle text is refreshed on right-click, just before the context menu opens, so it
    ''' matches the form's current visibility.
    ''' </summary>
    Private Sub mNotify_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If MainForm.Visible Then
                mNotify.ContextMenu.MenuItems(0).Text = "Hide EzRaid Application"

            Else
                mNotify.ContextMenu.MenuItems(0).Text = "Show EzRaid Application"
            End If
        End If
    End Sub


    Private Sub ExitMonitor(ByVal sender As Object, ByVal e As EventArgs)

        MainForm.mnuExitApp_Click(sender, e)


    End Sub


    Private Sub ShowForm(ByVal sender As Object, ByVal e As EventArgs)

        ' The menu text set in mNotify_MouseDown is the only state used to decide between show and
        ' hide.
        If mNotify.ContextMenu.MenuItems(0).Text = "Show EzRaid Application" Then
            MainForm.Show()

        Else
            MainForm.Hide()
        End If

    End Sub


    Private Sub AboutMonitor(ByVal sender As Object, ByVal e As EventArgs)

        Dim version As String = "v. 1.03 / 3.02"

        version = "v." & VersionString()

        EzbMsgBox("EzRaid Application " & version & vbCrLf & vbCrLf & "Copyright (c) 2003-2010" & vbCrLf & _
              "          Contoso Ltd" & vbCrLf & vbCrLf & _
              "Phone: (555) 010-0100" & vbCrLf & _
              "E-mail: support@contoso.example" & vbCrLf & "Web: http://www.contoso.example", MessageBoxButtons.OK, Nothing)
    End Sub

    ' return the VersionString (with build mode)
    Public Function VersionString() As String
        Dim res As String = Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString


        If m_DemoMode = True Then
            res += " (Demo Mode)"
        End If
        If m_TestDebug = True Then
            res += " (Test Mode)"
        End If
        Return res


    End Function


    ''' <summary>
    ''' The backup key must already exist, because OpenSubKey does not create it. The registration
    ''' subkey records the current user, machine name and time.
    ''' </summary>
    Private Sub MarkAsRegistered()
        Dim key1 As Microsoft.Win32.RegistryKey
        Dim key2 As Microsoft.Win32.RegistryKey
        key1 = Microsoft.Win32.Registry.LocalMachine
        key2 = Microsoft.Win32.Registry.LocalMachine
        key1 = key1.OpenSubKey("Software\DPS\EzBackup\", True)
        key1.CreateSubKey("EzRegistration")

        key2 = key2.OpenSubKey("Software\DPS\EzBackup\EzRegistration", True)
        key2.SetValue("User", Environment.UserName)

        key2.SetValue("Machine Name", Environment.MachineName)
        key2.SetValue("Registraion Time", Now())
        key2.Close()
        key1.Close()

    End Sub


#Region "Global exception handling"

    ' set up global exception handlers
    Private Sub SetupUnhandledExceptionHandlers()
        ' handler for exceptions in threads behind forms, etc... (the "global handler")
        AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler

        ' handler for Application.Run
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf UnhandledGuiExceptionHandler

    End Sub

    ''' <summary>
    ''' Both event handlers unwrap their argument and call the common handler, so exceptions from
    ''' any thread and from the UI loop follow one path.
    ''' </summary>
    Private Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        UnhandledExceptionHandler(e.ExceptionObject)
    End Sub

    Private Sub UnhandledGuiExceptionHandler(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        UnhandledExceptionHandler(e.Exception)
    End Sub

    ' Common code to handle unhandled exceptions. Every exception goes through
    ' here unless other code intercepts them. That means most of the logic in here
    ' can be test/debugged in the immediate window.
    Private Sub UnhandledExceptionHandler(ByVal ex As Object)

        ' first check for arithmetic exceptions, which shut the application down
        CheckForFPCRException(ex)

        ' otherwise log and display the exception normally
        ReportUnhandledException(ex)

    End Sub

    ' An arithmetic exception ends the application at once.
    Private Sub CheckForFPCRException(ByVal ex As Object)

        ' Arithmetic exceptions end the process at once, with no log entry and no message box; End
        ' stops it even if Application.Exit returns.
        If TypeOf ex Is ArithmeticException Then
            Dim arithEx As ArithmeticException = CType(ex, ArithmeticException)
            If arithEx IsNot Nothing Then
                Application.Exit()
                End
            End If
        End If

    End Sub

    ' This code sends different exceptions to the proper reporting, logging code.
    Private Sub ReportUnhandledException(ByVal o As Object)

        ' The report is logged first and then shown to the user. After that the process always
        ' exits, so no unhandled exception lets the application continue.
        Dim exc As Exception = CType(o, Exception)

        Dim sw As New IO.StringWriter
        sw.WriteLine("An error has occurred. Please contact Contoso technical support with the following information:")

        If exc IsNot Nothing Then
            sw.WriteLine("Exception: " & exc.GetType.ToString)
            sw.WriteLine("Description: " & exc.Message.ToString)
            sw.WriteLine("")
            sw.WriteLine("Full Text: " & exc.ToString)
        Else
            sw.WriteLine("Exception: " & o.GetType.ToString)
            sw.WriteLine("")
            sw.WriteLine("Full Text: " & o.ToString)
        End If

        ' write to debug log file
        WriteToLog("--> Unhandled exception report at " & Now() & ":" & vbCrLf & sw.ToString)

        Dim msg As String
        If exc IsNot Nothing Then
            msg = "An unusual error has occurred: " & exc.Message.ToString & vbCrLf & "Please contact Contoso for technical support."
        Else
            msg = "An unusual error has occurred: " & "Unknown internal error (" & o.GetType.ToString & ")" & vbCrLf & "Please contact Contoso for technical support."
        End If


        MessageBox.Show(msg, FeatureSets.AppName & " - Application Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Application.Exit()
        End

    End Sub

#End Region


    Public Sub EnableDiableDD4SpecificMenuItems(ByVal State As Boolean)

        MainForm.MenuItemSwapSpecific.Visible = State
        MainForm.MenuItemQuickBackup.Visible = State

    End Sub


    ''' <summary>
    ''' Passes 2 and an EzMount.log path under the installed path to the library.
    ''' SetMountDriverLogService calls this right after passing 1.
    ''' </summary>
    Public Sub StartLogging()
        Call EzImage.MountDriverLogingSupport(2, Registrry.GetInstalledPath() + "EzMount.log")

    End Sub


    Public Sub ProgramLoggingOptions()
        Dim On_ As Byte = 1
        Dim Off_ As Byte = 0
        ' Every flag starts at No and both driver log services are switched off, so only the
        ' preferences found below turn logging back on.
        mySysInfo.Logging.Application = "No"

        mySysInfo.Logging.MonitorProgram = "No"
        mySysInfo.Logging.SnapDriver = "No"
        mySysInfo.Logging.MountDriver = "No"
        mySysInfo.Logging.EzImageDll = "No"


        SetSnapDriverLogService(False)
        SetMountDriverLogService(False)

        If GetSwapRegistryValue("Prefernces", "Log Application Data") = "Yes" Then
            mySysInfo.Logging.Application = "Yes"

        End If
        ' This flag gates WriteToLog, so application logging is off unless the preference is
        ' exactly Yes, including when the settings key is missing.
        m_DisableAllLogging = (mySysInfo.Logging.Application <> "Yes")
        If GetSwapRegistryValue("Prefernces", "Log Monitor Data") = "Yes" Then
            mySysInfo.Logging.MonitorProgram = "Yes"

        End If


        If GetSwapRegistryValue("Prefernces", "Log Snap Driver Data") = "Yes" Then
            SetSnapDriverLogService(True)
            mySysInfo.Logging.SnapDriver = "Yes"

        End If

        If GetSwapRegistryValue("Prefernces", "Log Mount Driver Data") = "Yes" Then
            SetMountDriverLogService(True)
            mySysInfo.Logging.MountDriver = "Yes"

        End If

        ' DLL logging is turned on only when an install directory is known, and the log path is
        ' set to it. If the preference is Yes but no path is found, the DLL's logging settings are
        ' left as they were.
        If GetSwapRegistryValue("Prefernces", "Log EzImage Dll Data") = "Yes" Then
            Dim installPath As String = ""
            installPath = GetInsatllPath()
            If installPath <> "" Then
                Call EzImage.SetLoggingOptions(On_, On_)
                Call EzImage.SetLogFilePath(GetInsatllPath)
                mySysInfo.Logging.EzImageDll = "Yes"
            End If

        Else
            Call EzImage.SetLoggingOptions(Off_, Off_)

        End If

    End Sub

    ''' <summary>
    ''' Reads InstallDir from the backup key. Returns "" when the key is missing, and Nothing when
    ''' the value is missing.
    ''' </summary>
    Private Function GetInsatllPath() As String
        Dim SubKey As String
        Dim key As Microsoft.Win32.RegistryKey
        Dim key1 As Microsoft.Win32.RegistryKey

        key1 = Registry.LocalMachine
        key = Registry.LocalMachine
        ' if subKey doesn't exist, we can't open subkey for writing        
        SubKey = "Software\\DPS\\EzBackup"
        If (key1.OpenSubKey(SubKey, False) Is Nothing) Then
            Return ""

        End If
        key = key1.OpenSubKey(SubKey, False)
        Dim install_dir As String = key.GetValue("InstallDir")

        key.Close()
        Return install_dir

    End Function

    Public Sub SetSnapDriverLogService(ByVal State As Boolean)


    End Sub

    Public Sub SetMountDriverLogService(ByVal State As Boolean)
        Dim Off_ As Byte = 0

        ' Enabling calls the library with 1 and then StartLogging, which calls it with 2 and the
        ' log path. Disabling calls it once with 0.
        If State = True Then
            Call EzImage.MountDriverLogingSupport(1, "")

            StartLogging()
            Return

        End If

        EzImage.MountDriverLogingSupport(0, "")


    End Sub

    ' set up or remove DupliDisk-4 Application.lnk shortcut from the Start Menu
    Public Sub SetUpLoadAppAtStartupPref(Optional enableStartup As Boolean = True)
        Try
            ' determine source location of .lnk file in the Links subfolder of Application path
            Dim startupCommon = System.Environment.GetFolderPath(Environment.SpecialFolder.Startup)
            ' The shortcut goes to the all-users Startup folder. The per-user Startup folder is
            ' used as the fallback on access errors, and both locations are cleared when
            ' disabling.
            Dim startupAllUsers = WinAPI.GetFolderPath(Environment.SpecialFolder.CommonStartup)    ' CSIDL_COMMON_STARTUP
            ' Without an all-users Startup path the preference is silently left unchanged.
            If startupAllUsers = "" Then Return    ' just return
            Dim linkSourcePath = m_AppPath & "Links\DupliDisk-4 Application.lnk"
            Dim linkDestPathCommon = System.IO.Path.Combine(startupCommon, "DupliDisk-4 Application.lnk")
            Dim linkDestPathAllUsers = System.IO.Path.Combine(startupAllUsers, "DupliDisk-4 Application.lnk")
            ' The source shortcut is looked for in the Links folder under the application path; if
            ' it is absent, the failure is only logged.
            If Not IO.File.Exists(linkSourcePath) Then
                WriteToLog("Error setting up Load App At Startup preference: shortcut file '" & linkSourcePath & "' does not exist")
                Return
            End If

            ' copy (or delete) files
            If enableStartup Then
                ' do copy
                If IO.File.Exists(linkDestPathAllUsers) Then Return    ' already exists
                If System.IO.File.Exists(startupCommon) Then Return   ' Windows bug means Startup folder does not exist and instead the file path for the shortcut itself has been created
                Try
                    System.IO.File.Copy(linkSourcePath, linkDestPathAllUsers)
                Catch ex As UnauthorizedAccessException
                    ' ?? on 32-bit Windows 7 (desktop) can copy or delete files at the Common location but it insists on needing permissions to remove the Shortcut subfolder. See bug 18174.
                    System.IO.File.Copy(linkSourcePath, linkDestPathCommon)
                End Try
            Else
                ' do delete
                Try
                    If IO.File.Exists(linkDestPathAllUsers) Then
                        IO.File.Delete(linkDestPathAllUsers)
                    End If
                Catch ex As UnauthorizedAccessException
                    ' ?? on 32-bit Windows 7 (desktop) can copy or delete files at the Common location but it insists on needing permissions to remove the Shortcut subfolder. See bug 18174.
                    WriteToLog("--> Error setting up Load App At Startup preference (Enable=" & enableStartup & "): " & ex.Message)
                End Try
                ' This deletes the per-user copy on every disable. File.Delete does not fail when
                ' the file is absent.
                IO.File.Delete(linkDestPathCommon)
            End If
        Catch ex As Exception
            ' Any other error is shown to the user and logged, and the preference is left as far
            ' as it got.
            EzbMsgBox("Error setting up Load App At Startup preference: " & ex.Message, MessageBoxButtons.OK, Nothing)
            WriteToLog("Error setting up Load App At Startup preference: " & ex.Message)
        End Try
    End Sub

    ' Look for an earlier instance already running. If found, activate the
    ' earlier instance and end this one.
    Private Sub CheckForOtherInstance()
        ' This runs before the splash window is created, so a second copy activates the first one
        ' and ends without showing any window.
        If WinAPI.AnotherInstanceIsRunning() Then
            WinAPI.ShowOtherInstance()
            WriteToLog("Another instance of " & FeatureSets.AppName & " is already running. Program Shut Down at " & Now)
            WriteToLog("------------------------------------------------------------------------")
            End

        End If
    End Sub


End Module
