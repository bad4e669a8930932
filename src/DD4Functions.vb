''' <summary>
''' Upgrades DD4 device firmware and fills the hardware-property panel from the device's property
''' buffer. StartFirmwareUpgrade gets an upgrade file in one of two ways: the operator picks it in a
''' dialog, or the code fetches a version file and then the image from the FTP site. After the
''' operator confirms, it flashes the device either directly over the serial port or on a
''' BackgroundWorker. That worker's native progress callback writes into mySysInfo.ProgressBarInfo,
''' and the UI thread copies this shared state into controls inside DoEvents loops.
''' DD4LatestFirmwarePath is shared by the download worker, its completion handler and the loop that
''' watches the downloaded file grow.
''' </summary>
Module DD4Functions

#Region "Enumerations"
    ''' <summary>
    ''' PopulateSwapProperties passes these members to GetSwapDeviceMemberOffset to choose which
    ''' device property to fetch, so their order sets the numbers sent to the native call.
    ''' </summary>
    Public Enum SwapSepecific
        DeviiceType
        InterfaceType
        DriveCondition
        MountUnMount
        StartupWriteProtect
        WriteProtectStatus
        DipSwitchPosition
        KeyLockPosition
        BiosType
        LedPosition
        FPGARevistionLevel
        FrimwareRevision
        PowerCondition
        StartupMountUnMount
        ControllerSerialNumber
        OpertaionMode
        TransferMode
        DllVersion
        Channel
        MasterSlave
        AllowedFeatures
        SelectedLogicalUnit
        DiskModelNumber
        DiskSerialNumber
    End Enum


    ''' <summary>
    ''' Each command carries an explicit value, so reordering or inserting members does not change
    ''' the code a member stands for.
    ''' </summary>
    Public Enum DD4_Commands
        DD4_Initilization = 0
        DD4_SetPointers = 1
        DD4_ResetPointers = 2
        DD4_SelectChannel = 3
        DD4_ReadBuffers = 4
        DD4_WriteBuffers = 5
        DD4_ReadIDBuffer = 6
        DD4_ArrayControl = 7
        DD4_BuzzerControl = 8
        DD4_QualifyChannel = 9
        DD4_SetFactoryValues = 10
        DD4_RebuildChannel = 11
        DD4_FlashSupports = 12
        DD4_Reboot = 13
        DD4_AbortLastCommand = 14
        DD4_LibrarySupports = 15
        DD4_RealTimeClock = 16
        DD4_LcdControl = 17
        DD4_MountDisMount = 18
        DD4_Diagnostic = 19
        DD4_ScanChannel = 20
        DD4_Duplicate = 21
    End Enum

    ''' <summary>
    ''' Sub-codes with explicit values, numbered from zero like the other sub-command enums.
    ''' </summary>
    Public Enum DD4_SetFactoryValues_Sub
        Reserved = 0
        AllSetting = 1
        StartUpSeeting = 2
        BuzzerSetting = 3
        RaidUnitSetting = 4
        HostUnitSetting = 5
        ErrorLoggingSetting = 6
    End Enum


    Public Enum DD4_WriteBuffers_Sub
        Write_ConfigurationBuffer = 0
    End Enum


    ''' <summary>
    ''' Buffer selectors with explicit values from 0 to 10.
    ''' </summary>
    Public Enum DD4_ReadBuffers_Sub
        Configuration = 0
        FlashConfigurationData = 1
        ArrayBuffer = 2
        InformationLogBuffer = 3
        CopyCompareLogBuffer = 4
        WriteLogBuffer = 5
        MemoryBuffer = 6
        ChannelsErrorsLogBuffers = 7
        HostErrorsLogBuffers = 8
        LibraryBuffer = 9
        AtapiBuffer = 10
    End Enum

    Public Enum DD4_FlashSupports_Sub
        ReadMemoryBuffer = 0
        Reserved = 1
        Upgrade = 2
        Verify = 3
    End Enum
#End Region


    ''' <summary>
    ''' CheckForLatestFirmware fills this structure from the version file. It is a value type, so
    ''' boxing it into a worker's Argument hands the worker its own copy, and changes made there
    ''' never reach the caller.
    ''' </summary>
    Private Structure FirmwareVersionInfo
        Dim Version As String
        Dim FileName As String
        Dim Size As Long
        Dim LastModified As DateTime
        Dim DownLoadedFilePath As String
    End Structure

    ''' <summary>
    ''' Set True when a web download starts and cleared only by the End... async callbacks.
    ''' </summary>
    Private InProgress As Boolean = False
    ''' <summary>
    ''' The download worker sets this before the transfer so the UI loop can watch the file grow.
    ''' The completion handler then replaces it with the worker's result, or "" on error, and
    ''' DownLoadFileFromWebSite returns it.
    ''' </summary>
    Private DD4LatestFirmwarePath As String = ""
    ''' <summary>
    ''' Reset to 0 before each web download.
    ''' </summary>
    Public DD4FirmwareUpgradeProgress As Integer = 0
    Public DD4FirmwareUpgradeStatus As String = ""
    Private Delegate Function DownloadLatestFirmwareDlgt(ByVal fwInfo As FirmwareVersionInfo) As String
    Private Delegate Function GetLatestFirmwareDlgt() As String

    Private Const EzBackup_DD4 As String = "ZBackup"
    Private Const EzRaid As String = "EzRaid"
    ''' <summary>
    ''' Read once from application settings when the module is first used, so a changed setting
    ''' takes effect only on the next run.
    ''' </summary>
    Private ReadOnly FirmwareFtpSite As String = My.MySettings.Default.FirmwareFtpSite
    Private Const FtpUser As String = "YOUR_FTP_USER"
    Private Const FtpPassword As String = "YOUR_FTP_PASSWORD"
    ''' <summary>
    ''' The version file, the downloaded image and the FTP log all land in this folder, which is
    ''' created on demand.
    ''' </summary>
    Private ReadOnly LocalFirmwareDownloadPath As String = APPDATAPATH & "Firmware\"

    'Purpose    : THis function is the call back function into the DLL when flash upgrading 
    '             firmware on the product. This function lists the different             
    '             processing sets.
    '*************************************************    
    <System.Runtime.InteropServices.UnmanagedFunctionPointer(System.Runtime.InteropServices.CallingConvention.Cdecl)> _
    Public Delegate Sub DD4ProgressDelegate(ByVal progress As Integer, ByVal Phase As Byte)

    ''' <summary>
    ''' Control returns to the home panel without flashing on any of these: the dialog's "Cancel",
    ''' an empty file name, or a declined confirmation. The serial-port path flashes synchronously
    ''' and returns early. Otherwise the flash runs on upgradeFirmware, and this method stays in a
    ''' DoEvents loop until the worker is no longer busy.
    ''' </summary>
    Public Sub StartFirmwareUpgrade()
        Dim UpgradeFileName As String, ActiveDevice As Byte = ActiveDupliDisk
        Dim i As Integer, retValue As Integer

        SetArrows("False", "False", "False", "Firmware Download")
        EnableDisableMainMenu(False)
        MainForm.RTBoxInformation.Text = FirmwareUpgradeHelp(1).Text
        MainForm.RTBoxInformation.Rtf = FirmwareUpgradeHelp(1).Rtf
        mySysInfo.ProgressBarInfo.Percent = 0
        System.Windows.Forms.Application.DoEvents()

        ' GetFileFromLocalVolume returns "Cancel" when the dialog is cancelled, while
        ' DownLoadFileFromWebSite returns "" for every abort. That is why both values are checked.
        If MainForm.RbUpgradeFromLocalVolume.Checked = True Then
            UpgradeFileName = GetFileFromLocalVolume()
            If UpgradeFileName = "Cancel" Then 'The Operator choose not to download firmware
                MainForm.LoadHomePanel()
                Exit Sub
            End If
        Else
            UpgradeFileName = DownLoadFileFromWebSite() 'This also where the operator choose Cancel
        End If
        'Exit button choosen
        If UpgradeFileName = "" Then
            MainForm.LoadHomePanel()
            Exit Sub
        End If

        ' Prompt the user 
        If (EzbMsgBox("Are you sure you want to upgrade the firmware using '" & IO.Path.GetFileName(UpgradeFileName) & "'?", MessageBoxButtons.OKCancel, "Firmware Upgrade") = frmEzbMsgBox.EzbMsgBoxResult.Cancel) Then
            UpgradeFileName = ""
            MainForm.LoadHomePanel()
            Exit Sub
        End If

        System.Windows.Forms.Application.DoEvents()
        MainForm.UltraProgressScreen.Value = 0

        mySysInfo.ProgressBarInfo.Header = "Firmware Upgrade"
        mySysInfo.ProgressBarInfo.User = "Firmware Upgrade"
        VhdFileFunction.StartProgressBarScreen(ActiveDevice)
        ' Devices are 1-based in this loop but 0-based in the array. Turning every DD4 device's
        ' timer off stops those timers from running while the flash is in progress.
        For i = 1 To mySysInfo.TotalDevices
            If mySysInfo.Devices(i - 1).DD4Device = "YES" Then
                mySysInfo.Devices(i - 1).DupliInfo.DupliDisk.DupliTimer.Enabled = False
            End If
        Next

        ' The active device's timer is turned off even when that device is not marked as a DD4
        ' device.
        mySysInfo.Devices(ActiveDevice).DupliInfo.DupliDisk.DupliTimer.Enabled = False
        MainForm.uxplbarNavigationBar.Groups("Home").Enabled = False

        If (mySysInfo.Devices(ActiveDevice).DD4TransferProtocol = DD4ProtocolTransfer.Serial_Port) Then
            ' The return code from this synchronous flash goes straight to
            ' DisplayFinalUpgradeStatus, and the timers are re-enabled before the early exit.
            retValue = MainForm.ProcessFlashFileDD4(ActiveDevice, UpgradeFileName)
            MainForm.DisplayFinalUpgradeStatus(retValue)
            MainForm.LoadHomePanel()
            For i = 1 To mySysInfo.TotalDevices
                If mySysInfo.Devices(i - 1).DD4Device = "YES" Then
                    mySysInfo.Devices(i - 1).DupliInfo.DupliDisk.DupliTimer.Enabled = True
                End If
            Next
            Exit Sub
        End If

        ' The worker receives the file path as its Argument. The progress callback runs on the
        ' worker's side and only updates ProgressBarInfo. This loop copies Footer and Percent into
        ' the controls on the UI thread, and DoEvents keeps messages, including the completion
        ' event, moving.
        upgradeFirmware.RunWorkerAsync(UpgradeFileName)
        While upgradeFirmware.IsBusy
            MainForm.LabelProgressScreeenFooter.Text = mySysInfo.ProgressBarInfo.Footer
            MainForm.UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
            System.Windows.Forms.Application.DoEvents()
        End While
        ' After the worker finishes, timers are turned back on only for devices marked as DD4
        ' devices.
        For i = 1 To mySysInfo.TotalDevices
            If mySysInfo.Devices(i - 1).DD4Device = "YES" Then
                mySysInfo.Devices(i - 1).DupliInfo.DupliDisk.DupliTimer.Enabled = True
            End If
        Next

    End Sub

    Private WithEvents upgradeFirmware As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' The path characters are converted to single bytes with Asc. The buffer holds 1025 zeroed
    ''' bytes, so the bytes after the name are zeros. A path longer than the buffer throws an index
    ''' exception, which reaches upgradeFirmware_Completed as e.Error.
    ''' </summary>
    Private Sub upgradeFirmware_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles upgradeFirmware.DoWork
        Dim ActiveDevice As Byte = ActiveDupliDisk
        Dim FileNameBuffer(1024) As Byte
        Dim FileLength As Integer
        Dim NullChar As Char
        Dim FileName As String
        FileName = e.Argument
        For FileLength = 1 To FileName.Length
            FileNameBuffer(FileLength - 1) = Asc(FileName.Substring(FileLength - 1, 1))
        Next
        ' The native return code becomes e.Result, which upgradeFirmware_Completed compares with
        ' ReturnCodes.SUCCESS. NullChar is the default Char value, and
        ' UpdateFirmwareUpgradeProgress is handed to the native code as its progress callback.
        e.Result = EzImage.FirmWareUpgrade(NullChar, ActiveDevice, AddressOf UpdateFirmwareUpgradeProgress, FileNameBuffer(0))
    End Sub


    ''' <summary>
    ''' Called with a progress value and a phase byte, and only changes the shared ProgressBarInfo,
    ''' never a control. Phase values not listed leave the progress state as it was.
    ''' </summary>
    Public Sub UpdateFirmwareUpgradeProgress(ByVal progress As Integer, ByVal Phase As Byte)
        Select Case Phase
            Case FirmWareUpgradePhase.Erasing 'Erase Flash
                mySysInfo.ProgressBarInfo.Footer = "Erasing Flash Memory ......"
                mySysInfo.ProgressBarInfo.Percent = progress
            Case FirmWareUpgradePhase.CountingRecords 'Start time
                mySysInfo.ProgressBarInfo.Footer = "Total Records To Program ......" & progress
                ' The footer shows the raw record count, while the bar wraps it into 0–99. For
                ' example, a progress of 250 gives a footer ending in 250 and a bar at 50.
                mySysInfo.ProgressBarInfo.Percent = progress Mod 100
            Case FirmWareUpgradePhase.Programing
                mySysInfo.ProgressBarInfo.Footer = "Upgrading Firmware ......"
                mySysInfo.ProgressBarInfo.Percent = progress
            Case FirmWareUpgradePhase.CompletedSuccessfully
                mySysInfo.ProgressBarInfo.Percent = 100
        End Select
    End Sub

    ''' <summary>
    ''' Returns the local path of the downloaded image, or "" in each of these cases: no connection,
    ''' no version found, the operator declines, or the download fails. It checks the connection,
    ''' reads the version file, asks the operator, and then runs DownLoadWebLatestFirmWare while
    ''' showing progress by file size.
    ''' </summary>
    Private Function DownLoadFileFromWebSite() As String
        Dim LastestFirmWareFileName As String = "", ActiveDevice As Byte = ActiveDupliDisk

        Dim latestFirmware As FirmwareVersionInfo
        InProgress = True

        WriteToLog("Getting latest firmware at " & Now())
        MainForm.LabelProgressScreeenFooter.Text = "Connecting to the internet ..."
        mySysInfo.ProgressBarInfo.Header = "Firmware Upgrade"
        mySysInfo.ProgressBarInfo.User = "Internet Connection"
        VhdFileFunction.StartProgressBarScreen(0)
        System.Windows.Forms.Application.DoEvents()

        Dim retValue As System.Windows.Forms.DialogResult
        ' On failure this returns before the version check. InProgress was already set True above
        ' and is left that way.
        If IsInternetConnectionAvailable() = False Then
            retValue = EzbMsgBox("Unable to connect to internet.", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Firmware Upgrade")
            Return ""
        End If


        mySysInfo.ProgressBarInfo.User = "Firmware Download"
        VhdFileFunction.StartProgressBarScreen(0)
        System.Windows.Forms.Application.DoEvents()


        DD4FirmwareUpgradeProgress = 0
        DD4FirmwareUpgradeStatus = ""

        latestFirmware = CheckForLatestFirmware(mySysInfo.Devices(ActiveDevice).DupliInfo.DownLoadFile)

        ' In Visual Basic, a Nothing string compares equal to "". A version file that is missing
        ' or too short therefore also lands in this branch.
        If latestFirmware.Version = "" Then
            EzbMsgBox("There are no firmware upgrades available on the SOLROTIA website", MessageBoxButtons.OK, "Checking for Latest Firmware")
            Return ""
        End If

        DD4FirmwareUpgradeStatus = "Download latest firmware?"

        retValue = EzbMsgBox(latestFirmware.Version & " is the latest firmware version available for download from the SOLROTIA website. Would you like to get it?", MessageBoxButtons.YesNo, "Getting Latest Firmware")

        If retValue = Windows.Forms.DialogResult.Yes Then

            MainForm.LabelProgressScreeenFooter.Text = "Downloading lasted firmware of the web..."
            MainForm.LabelProgressBarHeader.Text = "Firmware Upgrade"

            MainForm.LabelProgressScreeenFooter.Text = "Downloading v. " & latestFirmware.Version & " from SOLROTIA website"

            mySysInfo.ProgressBarInfo.User = "Firmware Download"
            VhdFileFunction.StartProgressBarScreen(0)
            System.Windows.Forms.Application.DoEvents()

            ' The structure is boxed into Argument, so the worker receives its own copy of it.
            DownLoadWebLatestFirmWare.RunWorkerAsync(latestFirmware)

            Dim fi As System.IO.FileInfo
            Dim FileSize As Integer
            While DownLoadWebLatestFirmWare.IsBusy
                If System.IO.File.Exists(DD4LatestFirmwarePath) Then
                    fi = New System.IO.FileInfo(DD4LatestFirmwarePath)
                    FileSize = fi.Length
                    ' Progress is the local file size as a share of the size from the version
                    ' file. For example, 512000 bytes of 1024000 gives Int(50.0) = 50. The file
                    ' only becomes visible once the worker has set DD4LatestFirmwarePath and the
                    ' transfer has created it.
                    MainForm.UltraProgressScreen.Value = Int(FileSize * 100 / latestFirmware.Size)
                End If
                System.Windows.Forms.Application.DoEvents()
                ' The 50 ms sleep between polls keeps this loop from spinning continuously while
                ' it waits for the worker.
                System.Threading.Thread.Sleep(50)
            End While
        Else
            MainForm.LoadHomePanel()
            Return ""
        End If

        ' By this point the completion handler has replaced the path with the worker's result, so
        ' a failed transfer yields "".
        Return DD4LatestFirmwarePath

    End Function

    Private WithEvents DownLoadWebLatestFirmWare As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Performs the same steps as DownloadLatestFirmware, but on the worker thread, and hands its
    ''' result to the completion handler through e.Result. Any stale copy of the file is deleted
    ''' first, so the later existence check reflects only this transfer.
    ''' </summary>
    Sub DownLoadWebLatestFirmWare_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles DownLoadWebLatestFirmWare.DoWork

        Dim ftp As New FTPClient.FTPConnection

        Dim latestFirmware As FirmwareVersionInfo = e.Argument
        latestFirmware.DownLoadedFilePath = ""

        Dim localFileName As String = LocalFirmwareDownloadPath & latestFirmware.FileName
        WriteToLog("Downloading latest firmware v. " & latestFirmware.Version & " at " & Now())

        If Not IO.Directory.Exists(LocalFirmwareDownloadPath) Then
            IO.Directory.CreateDirectory(LocalFirmwareDownloadPath)
        Else
            If IO.File.Exists(localFileName) Then
                IO.File.Delete(localFileName)
            End If
        End If


        ' The path is published before the transfer starts, so the UI loop can read the growing
        ' file's size while GetFile runs.
        DD4LatestFirmwarePath = localFileName
        ftp.LogMessages = True
        ' An exception from Open or GetFile ends DoWork and shows up as e.Error in the completion
        ' handler.
        ftp.Open(FirmwareFtpSite, FtpUser, FtpPassword, FTPClient.FTPMode.Passive)


        ftp.GetFile(latestFirmware.FileName, localFileName, FTPClient.FTPFileTransferType.Binary)

        If (m_TestDebug) Then GenerateFTPLog(ftp.MessageList)

        ' An empty result tells the caller the transfer left no file behind.
        If Not IO.File.Exists(localFileName) Then
            localFileName = ""
        End If


        e.Result = localFileName

    End Sub

    Private Sub DownLoadWebLatestFirmWare_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DownLoadWebLatestFirmWare.RunWorkerCompleted
        ' A transfer that threw or left no file leaves no path to flash.
        If e.Error Is Nothing Then DD4LatestFirmwarePath = e.Result Else DD4LatestFirmwarePath = ""
    End Sub


    ''' <summary>
    ''' Returns the chosen path. It returns the literal "Cancel" when the dialog is cancelled, and
    ''' "" after an "InValid File" message when the name is empty.
    ''' </summary>
    Private Function GetFileFromLocalVolume() As String
        Dim UpgradeFileDialog = New OpenFileDialog, retValue As DialogResult
        Dim szOriginalName As String

        szOriginalName = mySysInfo.Devices(ActiveDupliDisk).DupliInfo.DownLoadFile

        UpgradeFileDialog.CheckFileExists = True
        UpgradeFileDialog.InitialDirectory = Application.StartupPath
        UpgradeFileDialog.RestoreDirectory = True
        UpgradeFileDialog.Title = "Select a flash upgrade file:"
        ' The first filter narrows the list to this device's upgrade images. For example, a
        ' DownLoadFile value of "ABC" gives the pattern "ABC*_U.hex". The second filter shows any
        ' .hex file.
        UpgradeFileDialog.Filter = "DD4 Upgrade Files (" & szOriginalName & "*_U.hex)|" & szOriginalName & "*_U.hex|All Upgrade Files (*.hex)|*.hex"

        If UpgradeFileDialog.ShowDialog() = DialogResult.Cancel Then
            ' Overwriting FileName with "Cancel" sends cancellation through the same return path,
            ' and StartFirmwareUpgrade checks for that literal.
            UpgradeFileDialog.FileName = "Cancel"
        End If

        If UpgradeFileDialog.FileName = "" Then
            retValue = EzbMsgBox("InValid File", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Firmware Upgrade")
            Return ""
        End If

        Return UpgradeFileDialog.FileName

    End Function

    ''' <summary>
    ''' This handler reports the outcome in one of three ways. If the worker threw, the exception
    ''' message is shown. If the native code returned something other than SUCCESS, that code is
    ''' mapped with GetDD4ErrorType. If it returned SUCCESS, the operator is offered a shutdown. In
    ''' every case the home panel is reloaded at the end.
    ''' </summary>
    Private Sub upgradeFirmware_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles upgradeFirmware.RunWorkerCompleted

        If e.Error Is Nothing Then
            If (e.Result = ReturnCodes.SUCCESS) Then
                WriteToLog("Successfully completed firmware upgrade at " & Now())
                If EzbMsgBox("Your system must be shut down completely" & vbCrLf _
                                & "in order for the firmware upgrade to take effect." & vbCrLf _
                                & "Shut down now?", MessageBoxButtons.YesNo, "Firmware Upgrade Completed Successfully") = frmEzbMsgBox.EzbMsgBoxResult.Yes Then
                    WriteToLog("Requested system shutdown after firmware upgrade at " & Now())
                    EzbMsgBox("Please close all open applications" & vbCrLf & _
                                "and click OK.", MessageBoxButtons.OK, "Firmware Upgrade")
                    ' A return value of 1 from ShutdownSystem is treated as failure, and the
                    ' operator is asked to shut down by hand.
                    If (EzImage.ShutdownSystem(0, False, False) = 1) Then
                        WriteToLog("System Shutdown failed at " & Now())
                        EzbMsgBox("Automatic shutdown failed. Please shut down your computer manually.", MessageBoxButtons.OK, "Firmware Upgrade")
                    End If
                End If
            Else
                WriteToLog("There was an error (" & e.Result & ") upgrading firmware at " & Now())
                EzbMsgBox(MainForm.GetDD4ErrorType(e.Result), MessageBoxButtons.OK, Nothing)
            End If
        Else
            WriteToLog("There was an error (" & e.Error.Message & ") upgrading firmware at " & Now())
            EzbMsgBox(e.Error.Message, MessageBoxButtons.OK, Nothing)
        End If

        MainForm.LoadHomePanel()

    End Sub

    ' Checks to see if an internet connection is available.
    Public Function IsInternetConnectionAvailable() As Boolean
        ' Connects to the probe page named in the settings to see if we get a response

        Dim TargetURI As New Uri(My.MySettings.Default.InternetProbeURL)
        ' The Uri is built before the Try, so a malformed probe URL in the settings throws out of
        ' this function instead of returning False.
        Dim webReq As System.Net.WebRequest = System.Net.WebRequest.Create(TargetURI)
        ' Waits at most 2000 ms. A timeout, like any other exception from GetResponse, produces
        ' False.
        webReq.Timeout = 2000

        Try
            Dim resp As System.Net.WebResponse = webReq.GetResponse
            resp.Close()
            webReq = Nothing
            Return True
        Catch ex As Exception
            webReq = Nothing
            Return False
        End Try

    End Function

#Region "Download Latest Firmware from FTP Site"

    ' Checks for the latest firmware version information on the FTP site.
    Private Function CheckForLatestFirmware(ByVal DD4Type As String) As FirmwareVersionInfo

        ' Downloads a version text file named after the device type and returns its fields. If the
        ' file is absent after the transfer, every field keeps its default.
        Dim ftp As New FTPClient.FTPConnection

        ' The device type plus a fixed suffix names the remote file. For example, "ABC" becomes
        ' "ABCTxt.txt".
        Dim versionInfoFileName As String = DD4Type & "Txt.txt"

        Dim localFileName As String = LocalFirmwareDownloadPath & versionInfoFileName
        Dim fwInfo As FirmwareVersionInfo
        Dim contentsArr(10) As String

        WriteToLog("Checking for latest firmware at " & Now())

        DD4FirmwareUpgradeStatus = "Checking for latest firmware..."

        'Checking to see if the directory exists or not.
        If Not IO.Directory.Exists(LocalFirmwareDownloadPath) Then
            IO.Directory.CreateDirectory(LocalFirmwareDownloadPath)
        End If

        ftp.LogMessages = True

        ftp.Open(FirmwareFtpSite, FtpUser, FtpPassword, FTPClient.FTPMode.Passive)


        ftp.GetFile(versionInfoFileName, localFileName, FTPClient.FTPFileTransferType.Binary)

        If (m_TestDebug) Then GenerateFTPLog(ftp.MessageList)

        If IO.File.Exists(localFileName) Then
            Dim i As Integer
            Dim SR As New System.IO.StreamReader(localFileName)
            ' Reads at most ten lines and stops early at end of file. Lines that are never read
            ' stay Nothing.
            For i = 0 To 9
                If SR.Peek = -1 Then
                    Exit For
                End If
                contentsArr(i) = SR.ReadLine() 'Will return Nothing if no data available
            Next
            ' The values sit on the second, fourth, sixth and eighth lines, at indexes 1, 3, 5 and
            ' 7. Size and LastModified are converted implicitly from text, so a non-numeric size
            ' or an unparsable date throws here.
            fwInfo.Version = contentsArr(1)
            fwInfo.FileName = contentsArr(3)
            fwInfo.Size = contentsArr(5)
            fwInfo.LastModified = contentsArr(7)
            SR.Close()
        End If

        Return fwInfo

    End Function

    ''' <summary>
    ''' An AsyncCallback for a BeginInvoke of GetLatestFirmwareDlgt, which expects the delegate
    ''' itself as AsyncState. EndInvoke rethrows any exception from the call, which is logged and
    ''' shown. InProgress is cleared whether the call succeeded or failed.
    ''' </summary>
    Private Sub EndGetLatestFirmware(ByVal ar As System.IAsyncResult)
        WriteToLog("Finished getting latest firmware at " & Now())
        Dim dlgt As GetLatestFirmwareDlgt, result As String

        Try
            dlgt = CType(ar.AsyncState, GetLatestFirmwareDlgt)
            result = dlgt.EndInvoke(ar)
        Catch ex As Exception
            WriteToLog("There was an error getting the latest firmware: " & ex.ToString)
            EzbMsgBox("Error getting latest firmware: " & ex.Message & vbCrLf & _
                "Please contact SOLROTIA for Technical Support.", MessageBoxButtons.OK, "Getting Latest Firmware")
            result = ""
        End Try

        InProgress = False

    End Sub

    ''' <summary>
    ''' Overwrites FTPLog.txt with one line per FTP message on each call. An IOException is
    ''' swallowed so that logging never stops the download path. The callers run this only when
    ''' m_TestDebug is set.
    ''' </summary>
    Private Sub GenerateFTPLog(ByVal logMessages As ArrayList)

        Dim ftpLogFile As String = LocalFirmwareDownloadPath & "FTPLog.txt"

        Try
            Dim sw As System.IO.StreamWriter = System.IO.File.CreateText(ftpLogFile)

            Dim message As String
            For Each message In logMessages
                sw.WriteLine(message)
            Next
            sw.Close()

        Catch IOEx As System.IO.IOException

        End Try

    End Sub
#End Region

#Region "Download Latest Firmware"


    ''' <summary>
    ''' Performs the same steps as DownLoadWebLatestFirmWare_DoWork, but synchronously and with a
    ''' return value. It also sets the status text and publishes DD4LatestFirmwarePath before the
    ''' transfer.
    ''' </summary>
    Private Function DownloadLatestFirmware(ByVal fwInfo As FirmwareVersionInfo) As String
        Dim ftp As New FTPClient.FTPConnection

        Dim localFileName As String = LocalFirmwareDownloadPath & fwInfo.FileName

        WriteToLog("Downloading latest firmware v. " & fwInfo.Version & " at " & Now())

        DD4FirmwareUpgradeStatus = "Downloading latest firmware..."

        If Not IO.Directory.Exists(LocalFirmwareDownloadPath) Then
            IO.Directory.CreateDirectory(LocalFirmwareDownloadPath)
        Else
            If IO.File.Exists(localFileName) Then
                IO.File.Delete(localFileName)
            End If
        End If

        DD4LatestFirmwarePath = localFileName

        ftp.LogMessages = True

        ftp.Open(FirmwareFtpSite, FtpUser, FtpPassword, FTPClient.FTPMode.Passive)


        ftp.GetFile(fwInfo.FileName, localFileName, FTPClient.FTPFileTransferType.Binary)

        If (m_TestDebug) Then GenerateFTPLog(ftp.MessageList)

        If Not IO.File.Exists(localFileName) Then
            localFileName = ""
        End If

        Return localFileName

    End Function

    ''' <summary>
    ''' An AsyncCallback for a BeginInvoke of DownloadLatestFirmwareDlgt, with the delegate passed
    ''' as AsyncState. It clears InProgress after EndInvoke, whether the call succeeded or threw.
    ''' </summary>
    Private Sub EndDownloadLatestFirmware(ByVal ar As System.IAsyncResult)
        WriteToLog("Finished downloading latest firmware at " & Now())

        Dim dlgt As DownloadLatestFirmwareDlgt, result As String

        Try
            dlgt = CType(ar.AsyncState, DownloadLatestFirmwareDlgt)
            result = dlgt.EndInvoke(ar)
        Catch ex As Exception
            WriteToLog("There was an error downloading the latest firmware: " & ex.ToString)
            EzbMsgBox("Error downloading latest firmware: " & ex.Message & vbCrLf & _
                "Please contact SOLROTIA for Technical Support.", MessageBoxButtons.OK, "Downloading Latest Firmware")
            result = ""
        End Try

        InProgress = False

    End Sub

#End Region

    ''' <summary>
    ''' The native call fills a 1025-byte property buffer for the drive named by the first character
    ''' of the TargetDrive setting. PopulateSwapProperties then decodes that buffer into device 0's
    ''' Properties, and the labels are filled from those Properties.
    ''' </summary>
    Public Sub LoadPanelHardwareInfo_DD4()

        Dim DeviceID As Byte, DriveLetterText As String
        Dim PropertyBuffer(1024) As Byte, DriveLetter As Char

        DeviceID = 0
        PropertyBuffer(0) = 0
        ' Substring(0, 1) throws if the drive-letter setting is empty.
        DriveLetterText = App.GetDriveInfo("TargetDrive", "Drive Letter").Substring(0, 1)
        DriveLetter = Convert.ToChar(DriveLetterText)

        ' Disable All Panels
        DisabllAllPanels()
        ' Labels are reset first so that values from an earlier device never remain. Write-protect
        ' and mount default to "No" unless the exact "Protected" or "Mounted" text comes back.
        MainForm.lblType_DD4.Text = ""
        MainForm.lblInterrface_DD4.Text = ""
        MainForm.lblFirmwareRevision_DD4.Text = ""
        MainForm.lblFPGARevision_DD4.Text = ""
        MainForm.lblIsWriteProtected_DD4.Text = "No"
        MainForm.lblIsMounted_DD4.Text = "No"
        MainForm.lblTransferMode_DD4.Text = ""


        EzImage.GetDD4PropertiesBuffer(PropertyBuffer(0), DriveLetter)
        PopulateSwapProperties(DeviceID, PropertyBuffer)

        MainForm.lblType_DD4.Text = mySysInfo.Devices(DeviceID).Properties.DD4Type
        MainForm.lblInterrface_DD4.Text = mySysInfo.Devices(DeviceID).Properties.InterfaceType
        MainForm.lblSerialNumber_DD4.Text = mySysInfo.Devices(DeviceID).Properties.ControllerSerialNumber
        MainForm.lblBackupDriveModel_DD4.Text = mySysInfo.Devices(DeviceID).Properties.DiskModelNumber
        MainForm.lblBackupDriveSerial_DD4.Text = mySysInfo.Devices(DeviceID).Properties.DiskSerialNumber
        MainForm.lblFirmwareRevision_DD4.Text = mySysInfo.Devices(DeviceID).Properties.FirmwareRevision
        MainForm.lblFPGARevision_DD4.Text = mySysInfo.Devices(DeviceID).Properties.FPGARevision

        If mySysInfo.Devices(DeviceID).Properties.IsDriveWriteProtected = "Protected" Then MainForm.lblIsWriteProtected_DD4.Text = "Yes"
        If mySysInfo.Devices(DeviceID).Properties.IsDriveMounted = "Mounted" Then MainForm.lblIsMounted_DD4.Text = "Yes"
        MainForm.lblTransferMode_DD4.Text = mySysInfo.Devices(DeviceID).Properties.TransferMode

        MainForm.ViewPanel(MainForm.PanelSwapHardwareProperty)
        SetArrows("True", "False", "False", "Display Swap Properties")
    End Sub

    ''' <summary>
    ''' A single StringBuilder is reused for every query. Text properties take the builder's
    ''' contents right after their own call. The two revision properties instead use the returned
    ''' offset to read four bytes from PropertyBuffer.
    ''' </summary>
    Public Sub PopulateSwapProperties(ByVal device As Byte, ByVal PropertyBuffer() As Byte)

        Dim DDString As String = "aaaaaa"
        Dim DriveFirmwareOffset As Integer
        Dim DriveFirmwareString As New System.Text.StringBuilder
        ' The capacity is reserved before the builder is handed to native code that fills it.
        DriveFirmwareString.Capacity = 260
        DriveFirmwareString.Append(DDString)

        ' Device Type
        DriveFirmwareOffset = EzImage.GetSwapDeviceMemberOffset(SwapSepecific.DeviiceType, DriveFirmwareString)
        mySysInfo.Devices(device).Properties.DD4Type = DriveFirmwareString.ToString

        ' Interface Type
        DriveFirmwareOffset = EzImage.GetSwapDeviceMemberOffset(SwapSepecific.InterfaceType, DriveFirmwareString)
        mySysInfo.Devices(device).Properties.InterfaceType = DriveFirmwareString.ToString

        EzImage.GetSwapDeviceMemberOffset(SwapSepecific.ControllerSerialNumber, DriveFirmwareString)
        mySysInfo.Devices(device).Properties.ControllerSerialNumber = DriveFirmwareString.ToString

        EzImage.GetSwapDeviceMemberOffset(SwapSepecific.DiskModelNumber, DriveFirmwareString)
        mySysInfo.Devices(device).Properties.DiskModelNumber = DriveFirmwareString.ToString

        EzImage.GetSwapDeviceMemberOffset(SwapSepecific.DiskSerialNumber, DriveFirmwareString)
        mySysInfo.Devices(device).Properties.DiskSerialNumber = DriveFirmwareString.ToString

        ' Drive Condition
        EzImage.GetSwapDeviceMemberOffset(SwapSepecific.MountUnMount, DriveFirmwareString)
        mySysInfo.Devices(device).Properties.IsDriveMounted = DriveFirmwareString.ToString

        ' Drive condition
        EzImage.GetSwapDeviceMemberOffset(SwapSepecific.WriteProtectStatus, DriveFirmwareString)
        mySysInfo.Devices(device).Properties.IsDriveWriteProtected = DriveFirmwareString.ToString

        ' Firmware Revision
        DriveFirmwareOffset = EzImage.GetSwapDeviceMemberOffset(SwapSepecific.FrimwareRevision, DriveFirmwareString)
        ' The four bytes at the offset are formatted as "a.b.cd". For example, bytes for '1', '2',
        ' '0', '3' give "1.2.03". An offset within three bytes of the buffer end throws an index
        ' exception.
        mySysInfo.Devices(device).Properties.FirmwareRevision = Chr(PropertyBuffer(DriveFirmwareOffset)) & "." & _
                                                        Chr(PropertyBuffer(DriveFirmwareOffset + 1)) & "." & _
                                                        Chr(PropertyBuffer(DriveFirmwareOffset + 2)) & _
                                                        Chr(PropertyBuffer(DriveFirmwareOffset + 3))

        ' FPGARevision
        DriveFirmwareOffset = EzImage.GetSwapDeviceMemberOffset(SwapSepecific.FPGARevistionLevel, DriveFirmwareString)
        mySysInfo.Devices(device).Properties.FPGARevision = Chr(PropertyBuffer(DriveFirmwareOffset)) & "." _
                                                            & Chr(PropertyBuffer(DriveFirmwareOffset + 1)) & "." _
                                                            & Chr(PropertyBuffer(DriveFirmwareOffset + 2)) _
                                                            & Chr(PropertyBuffer(DriveFirmwareOffset + 3))


        EzImage.GetSwapDeviceMemberOffset(SwapSepecific.TransferMode, DriveFirmwareString)
        mySysInfo.Devices(device).Properties.TransferMode = DriveFirmwareString.ToString


    End Sub

End Module
