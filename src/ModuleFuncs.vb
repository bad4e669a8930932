' Shared helper routines for the app. They build the fixed paths of its log, settings and report
' files, append to a size-capped text log, and store settings as alternating name/value lines in a
' text file. They also cut per-panel help text out of an RTF document split on '<'. Other routines
' drive MainForm directly: arrow and menu enabling, the unmount menu built from the EzImage mount
' check, and turning error codes into message-box text. Several routines read shared state such as
' mySysInfo, mountedImages and MainForm, so that state must be set up before they run.
Imports System.IO
Imports System.Text
Module ModuleFuncs
    '#######################################xxxxxxx Functions xxxxxxxx#######################################################
    Public ReadOnly m_LogFile As String = AppLogFile
    ''' <summary>
    ''' Like m_LogFile, these path fields are computed once, when the module is initialized, from
    ''' the startup folder and FeatureSets.AppName at that moment; later changes to either are not
    ''' seen through these fields.
    ''' </summary>
    Public ReadOnly m_MonitorLog As String = MonitorLogFile
    Public ReadOnly m_EzImageDllLog As String = EzImageDllLogFile
    Public ReadOnly m_EzMountLog As String = EzMountLogFile
    ''' <summary>
    ''' Private, so the settings file is reached only through GetSettingFile and SaveSettingFile.
    ''' </summary>
    Private ReadOnly m_SettingsFile As String = AppSettingsFile

    'Apps's path

    Public ReadOnly Property APPDATAPATH() As String
        Get
            ' Ends with a backslash, so callers can append a file name directly; the folder itself
            ' is not created here.
            Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\DPS\" & FeatureSets.AppName & "\"
        End Get
    End Property

    Private ReadOnly Property AppLogFile() As String
        Get
            ' With an AppName of "X" this gives XLog.txt in the startup folder, the file that
            ' WriteToLog and ViewLog use through m_LogFile.
            Return System.Windows.Forms.Application.StartupPath() & "\" & FeatureSets.AppName & "Log.txt"
        End Get
    End Property
    Private ReadOnly Property MonitorLogFile() As String
        Get
            Return System.Windows.Forms.Application.StartupPath() & "\" & "MonitorProgram.log"
        End Get
    End Property
    Private ReadOnly Property EzMountLogFile() As String
        Get
            Return System.Windows.Forms.Application.StartupPath() & "\" & "EzMount.log"
        End Get
    End Property

    Private ReadOnly Property EzImageDllLogFile() As String
        Get
            ' Unlike the other logs, this one sits in an EzImage subfolder of the startup folder.
            Return System.Windows.Forms.Application.StartupPath() & "\EzImage\" & "EzImage.log"
        End Get
    End Property
    ReadOnly Property RebuilLogsFile(ByVal Device As Byte) As String
        Get
            ' Device indexes mySysInfo.Devices, so each device's serial number gets its own
            ' Reports subfolder; the folder is not created here.
            Return System.Windows.Forms.Application.StartupPath() & "\" & "Reports\" & mySysInfo.Devices(Device).DupliInfo.Serial_Number & "\Rebuild.log"
        End Get
    End Property
    ReadOnly Property ChannelLogsFile(ByVal Device As Byte, ByVal Channel As Byte) As String
        Get
            ' Channel is concatenated as a number, so serial S and channel 2 give
            ' Reports\S\Channel-2.log under the startup folder.
            Return System.Windows.Forms.Application.StartupPath() & "\" & "Reports\" & mySysInfo.Devices(Device).DupliInfo.Serial_Number & "\Channel-" & Channel & ".log"
        End Get
    End Property

    Public Sub LaunchURL(ByVal url As String) 'This is one way to launch a URL... by "impersonating" a web browser using the OS
        Dim Proc As Process
        ' Starts "IExplore" by name with the URL as its argument; unlike OpenURL there is no Try,
        ' so a failed start propagates to the caller.
        Proc = System.Diagnostics.Process.Start("IExplore", url)
        WinAPI.ActivateWindow(Proc.MainWindowHandle)
    End Sub

    Public Sub SetArrows(ByVal Back As String, ByVal Cancel As String, ByVal NextArrow As String, ByVal Sender As String)
        ' RequestedFunction is overwritten on every call, even with the empty Sender that
        ' ReLoadLastSelectedBar passes.
        RequestedFunction = Sender 'What want to do?
        ' All three grayed images go to the front first. Each active image is then raised over its
        ' grayed twin only when its argument is exactly "True"; any other string, such as "False",
        ' leaves that arrow grayed.
        MainForm.PicBackGrayed.BringToFront()
        MainForm.PicCancelGrayed.BringToFront()
        MainForm.PicNextGrayed.BringToFront()
        If Back = "True" Then MainForm.PicBack.BringToFront()
        If Cancel = "True" Then MainForm.PicCancel.BringToFront()
        If NextArrow = "True" Then MainForm.PicNext.BringToFront()
    End Sub

    Public Sub DisabllAllPanels()
    End Sub


    Public Sub BuildPanelDescriptionInfo_Table()
        Dim Path As String
        Dim HelpDocument As RichTextBox
        Dim Info As PanelInfo
        ' The help source is a single RTF file in the startup folder; if it is missing, nothing is
        ' added to PanelDescription.
        Path = System.Windows.Forms.Application.StartupPath() & "\BarMenuDD4.rtf"
        HelpDocument = New System.Windows.Forms.RichTextBox ' Help item
        Dim HelpPieces() As String

        Dim Help As RichTextBox = New System.Windows.Forms.RichTextBox
        ' ReDim gives upper bounds. ConfigurationTabs gets 7 slots (0 to 6), of which 0 to 5 are
        ' filled below; RebuildHelp gets 3 with 0 to 1 filled; FirmwareUpgradeHelp gets 4 with 0
        ' to 2 filled. This runs before the file check, so the arrays exist after any call.
        ReDim ConfigurationTabs(6)
        ReDim RebuildHelp(2)
        ReDim FirmwareUpgradeHelp(3)

        If System.IO.File.Exists(Path) Then
            ' Any exception while loading or during a lookup is swallowed by the empty Catch,
            ' which keeps entries already added and skips the rest.
            Try
                HelpDocument.LoadFile(Path)
                HelpDocument.SelectAll()
                ' The whole plain text is split on '<' to give the pieces SetHelpText searches;
                ' the same document is passed to every lookup because SetHelpText selects RTF from
                ' it by offsets into this text.
                HelpPieces = HelpDocument.SelectedText.Split("<"c)

                ' Info is reused for every entry: only the fields set before each SetHelpText call
                ' change, so lookups that set only Help keep the Panel and Name of the last panel
                ' assigned.
                Info.Panel = MainForm.PanelRaidDevices
                Info.Name = MainForm.PanelRaidDevices.Name
                Info.Help = "Home"
                Info.Text = SetHelpText(Info, HelpDocument, HelpPieces)
                PanelDescription.Add(Info)

                Info.Panel = MainForm.PanelConfiguration ' Configuration
                Info.Name = MainForm.PanelConfiguration.Name
                Info.Help = "Configuration"
                Info.Text = SetHelpText(Info, HelpDocument, HelpPieces)
                PanelDescription.Add(Info)

                Info.Panel = MainForm.PanelPreferaces ' Preferences
                Info.Name = MainForm.PanelPreferaces.Name
                Info.Help = "Preferences"
                Info.Text = SetHelpText(Info, HelpDocument, HelpPieces)
                PanelDescription.Add(Info)

                Info.Panel = MainForm.PanelAboutEzBackup ' About
                Info.Name = MainForm.PanelAboutEzBackup.Name
                Info.Help = "About EzRaid"
                Info.Text = SetHelpText(Info, HelpDocument, HelpPieces)
                PanelDescription.Add(Info)


                ' These two firmware lookups only fill FirmwareUpgradeHelp and are not added to
                ' PanelDescription; Info still holds the About panel here.
                Info.Help = "Firmware - Location Selector"
                FirmwareUpgradeHelp(0) = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Help = "Firmware Download"
                FirmwareUpgradeHelp(1) = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Panel = MainForm.PanelFrimWareUpgrade
                Info.Name = MainForm.PanelFrimWareUpgrade.Name
                Info.Help = "Firmware Upgrade"
                FirmwareUpgradeHelp(2) = SetHelpText(Info, HelpDocument, HelpPieces)

                ' Added once, after all three firmware texts are read, with the firmware panel and
                ' Help "Firmware Upgrade"; the texts themselves live in FirmwareUpgradeHelp.
                PanelDescription.Add(Info)

                ' From here on, each lookup fills a standalone help variable or array slot; only
                ' the Rebuilding entry at the end is added to PanelDescription.
                Info.Help = "Email Notification"
                EmailHelp = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Help = "No DupliDisks Found"
                NoDupliDisk = SetHelpText(Info, HelpDocument, HelpPieces)
                Info.Help = "Image Backup" : ImageBackupHelp = SetHelpText(Info, HelpDocument, HelpPieces)
                Info.Help = "Image Restore" : ImageRestoreHelp = SetHelpText(Info, HelpDocument, HelpPieces)
                Info.Help = "Creating Disk" : CreateDiskHelp = SetHelpText(Info, HelpDocument, HelpPieces)
                Info.Help = "Volume Format" : FormatingDriveHelp = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Help = "Array Tab"
                ConfigurationTabs(0) = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Help = "General Tab"
                ConfigurationTabs(1) = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Help = "StartUp Tab"
                ConfigurationTabs(2) = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Help = "Buzzer Tab"
                ConfigurationTabs(3) = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Help = "RaidUnit Tab"
                ConfigurationTabs(4) = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Help = "HostUnit Tab"
                ConfigurationTabs(5) = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Help = "Rebuild Conformation"
                RebuildHelp(0) = SetHelpText(Info, HelpDocument, HelpPieces)

                Info.Panel = MainForm.PanelProgressBar
                Info.Name = MainForm.PanelProgressBar.Name
                Info.Help = "Rebuilding"
                RebuildHelp(1) = SetHelpText(Info, HelpDocument, HelpPieces)

                PanelDescription.Add(Info)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub BuildPanelDescriptionInfoTable()
        Dim HelpMessage As Integer
        HelpMessage = 1

    End Sub

    ''' <summary>
    ''' Finds the first piece equal to Info.Help and returns a new RichTextBox holding the RTF of
    ''' the piece after it; with no match the returned box is empty. doc must be the document
    ''' HelpPieces was split from, since offsets into its text select from it.
    ''' </summary>
    Public Function SetHelpText(ByVal Info As PanelInfo, ByVal doc As RichTextBox, ByVal HelpPieces() As String) As RichTextBox
        Dim Length As Integer
        Dim BodyLength As Integer
        Length = 0
        BodyLength = 0
        Dim HelpText As New RichTextBox

        For I = 1 To HelpPieces.Length
            If HelpPieces(I - 1) = Info.Help Then
                For Z = 1 To I
                    Length = Length + HelpPieces(Z - 1).Length
                Next
                Length = Length + I
                For Z = 1 To I - 1
                    BodyLength = HelpPieces(I).Length
                Next
                ' The selection starts one character into the body piece and is one character
                ' shorter; with body "Body" from the example it starts at offset 8 for 3
                ' characters, giving "ody".
                doc.Select(Length + 1, BodyLength - 1)
                HelpText.Text = doc.SelectedText
                ' Text is set first and then replaced by the RTF of the same selection, so the
                ' returned box keeps the source formatting.
                HelpText.Rtf = doc.SelectedRtf
                Return HelpText
            End If
        Next
        Return HelpText

    End Function

    Public Function EzbMsgBox(ByVal Prompt As String, ByVal Buttons As frmEzbMsgBox.EzbMsgBoxButtons, ByVal Title As String) As frmEzbMsgBox.EzbMsgBoxResult
        Return frmEzbMsgBox.ShowEzbMsgBox(Prompt, Buttons, Title)
    End Function

    ''' <summary>
    ''' Lets callers pass the standard MessageBoxButtons; CType carries the member's numeric value
    ''' straight into EzbMsgBoxButtons. Defaults are OK and no title.
    ''' </summary>
    Public Function EzbMsgBox(ByVal Prompt As String, Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal Title As String = Nothing) As frmEzbMsgBox.EzbMsgBoxResult
        Return frmEzbMsgBox.ShowEzbMsgBox(Prompt, CType(Buttons, frmEzbMsgBox.EzbMsgBoxButtons), Title)
    End Function

    ''' <summary>
    ''' Its parameter list matches ShowEzbMsgBox_Countdown, so that method can be wrapped in this
    ''' delegate for Control.Invoke.
    ''' </summary>
    Private Delegate Function EzbMsgBoxDlgt(ByVal Prompt As String, ByVal Countdown_Prompt As String, ByVal Time_Till_Close As Integer, ByVal Default_Return_Value As frmEzbMsgBox.EzbMsgBoxResult, ByVal Buttons As frmEzbMsgBox.EzbMsgBoxButtons, ByVal Title As String) As frmEzbMsgBox.EzbMsgBoxResult
    Public Function EzbMsgBox(ByVal Prompt As String, ByVal Countdown_Prompt As String, ByVal Time_Till_Close As Integer, Optional ByVal Default_Return_Value As frmEzbMsgBox.EzbMsgBoxResult = frmEzbMsgBox.EzbMsgBoxResult.Cancel, Optional ByVal Buttons As frmEzbMsgBox.EzbMsgBoxButtons = frmEzbMsgBox.EzbMsgBoxButtons.OK, Optional ByVal Title As String = Nothing) As frmEzbMsgBox.EzbMsgBoxResult
        ' On a worker thread, the countdown box is shown through MainForm.Invoke so it runs on the
        ' UI thread; the caller blocks until it closes, and the Object result is cast back. On the
        ' UI thread it is called directly.
        If MainForm.InvokeRequired Then

            Return CType(MainForm.Invoke(New EzbMsgBoxDlgt(AddressOf frmEzbMsgBox.ShowEzbMsgBox_Countdown), New Object() {Prompt, Countdown_Prompt, Time_Till_Close, Default_Return_Value, Buttons, Title}), frmEzbMsgBox.EzbMsgBoxResult)

        Else

            Return frmEzbMsgBox.ShowEzbMsgBox_Countdown(Prompt, Countdown_Prompt, Time_Till_Close, Default_Return_Value, Buttons, Title)

        End If
    End Function

    Public Sub SelectPannel(ByVal Panel As Integer)

    End Sub


    Public Sub WriteToLog(ByVal sText As String)
        ' This flag also silences Debug_WriteLine and the error logging in the settings routines,
        ' since they all go through here.
        If m_DisableAllLogging = True Then
            Exit Sub
        End If
        Try
            Dim tStream As StreamWriter

            If System.IO.File.Exists(m_LogFile) = True Then
                Dim FI As FileInfo
                FI = New FileInfo(m_LogFile)
                ' Above 1024 * 256 = 262,144 bytes the log is truncated and restarted with a
                ' timestamp header, so a 300,000-byte log loses its contents before the new line
                ' is appended.
                If FI.Length > (1024 * 256) Then
                    'logfile exists, but it's too big, so start a new one
                    tStream = File.CreateText(m_LogFile)
                    tStream.WriteLine("Log Cleared at " & Now())
                    tStream.Close()
                End If
            Else
                ' no logfile exists, so start a new one
                tStream = File.CreateText(m_LogFile)
                tStream.WriteLine("Log Cleared at " & Now())
                tStream.Close()
            End If

            ' Each call opens the file for append and closes it again, so no handle stays open
            ' between calls; I/O errors end in the empty Catch.
            If System.IO.File.Exists(m_LogFile) Then
                tStream = File.AppendText(m_LogFile)
                tStream.WriteLine(sText)
                tStream.Close()
            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Settings are stored as pairs of lines, a name followed by its value. The whole file is
    ''' scanned, and the last pair whose name matches wins. A missing file, a missing name or a read
    ''' error all return DefaultVal; errors are also logged.
    ''' </summary>
    Public Function GetSettingFile(ByVal SettingName As String, ByVal DefaultVal As String) As String
        Try
            Dim bFound As Boolean
            Dim sText As String
            Dim sTitle As String
            Dim tStream As StreamReader
            bFound = False
            If System.IO.File.Exists(m_SettingsFile) = True Then
                tStream = File.OpenText(m_SettingsFile)
                ' Peek is checked only before the name line, so in a file with an odd line count
                ' the final name gets Nothing as its value.
                While tStream.Peek <> -1
                    sTitle = tStream.ReadLine
                    sText = tStream.ReadLine 'ReadLine's in VB.net only read 1 line each.
                    If sTitle = SettingName Then
                        GetSettingFile = sText
                        bFound = True
                    End If
                End While
                tStream.Close()
            End If
            If bFound = False Then
                ' No settings file exists OR the settings file doesn't have the requested setting.
                GetSettingFile = DefaultVal
            End If
        Catch ex As Exception
            WriteToLog("Error reading user setting '" & SettingName & "': " & ex.ToString)
            GetSettingFile = DefaultVal
        End Try
    End Function
    Private ReadOnly Property AppSettingsFile() As String

        Get
            ' Lives beside the executable and is named after FeatureSets.AppName; an AppName of
            ' "X" gives XSettings.txt.
            Return System.Windows.Forms.Application.StartupPath() & "\" & FeatureSets.AppName & "Settings.txt"
        End Get
    End Property


    ''' <summary>
    ''' Rewrites the whole file: every pair is copied to a temp file, with SettingVal replacing the
    ''' value of each pair whose name matches, and the pair is appended when no name matched. Errors
    ''' are logged and otherwise ignored.
    ''' </summary>
    Public Sub SaveSettingFile(ByVal SettingName As String, ByVal SettingVal As String)
        Try
            Dim sText As String
            Dim sTitle As String
            Dim tStream As StreamReader
            Dim tStream2 As StreamWriter
            Dim tFilePath As String
            Dim bSettingExists As Boolean
            ' The temp path is built from m_AppPath, while the settings file is built from the
            ' startup folder; any leftover temp file is deleted first so AppendText starts from an
            ' empty file.
            tFilePath = m_AppPath & "EzbSettingsTmp.txt"
            If System.IO.File.Exists(tFilePath) = True Then
                File.Delete(tFilePath)
            End If
            tStream2 = File.AppendText(tFilePath)

            If System.IO.File.Exists(m_SettingsFile) = True Then
                ' Open settings file
                tStream = File.OpenText(m_SettingsFile)
                bSettingExists = False
                ' Copy each setting to a new temp settings file.
                While tStream.Peek <> -1
                    sTitle = tStream.ReadLine
                    sText = tStream.ReadLine 'ReadLine's in VB.net only read 1 line each.
                    'Write setting to new file
                    tStream2.WriteLine(sTitle)
                    If sTitle = SettingName Then
                        'Replace the value with the one we need to save.
                        tStream2.WriteLine(SettingVal)
                        bSettingExists = True
                    Else
                        tStream2.WriteLine(sText)
                    End If
                End While
                If bSettingExists = False Then
                    ' Write the missing setting
                    tStream2.WriteLine(SettingName)
                    tStream2.WriteLine(SettingVal)
                End If
                tStream.Close()
                ' The original is removed before Rename, which does not overwrite an existing
                ' target file.
                File.Delete(m_SettingsFile)
            Else
                ' Need to create a new settings file entirely
                'Write setting to new file
                tStream2.WriteLine(SettingName)
                tStream2.WriteLine(SettingVal)
            End If
            tStream2.Close()
            ' Rename the temp file to be the new settings file.
            Rename(tFilePath, m_SettingsFile)
        Catch ex As Exception
            WriteToLog("Error saving user setting '" & SettingName & "': " & ex.ToString)
        End Try
    End Sub


    Public Sub Debug_WriteLine(ByVal msg As String)
        ' Writes only while m_TestDebug is set, and even then WriteToLog's own m_DisableAllLogging
        ' check still applies.
        If m_TestDebug = True Then WriteToLog(msg)
    End Sub

    ''' <summary>
    ''' Returns True for the first entry in mountedImages whose FullPath equals File by plain string
    ''' comparison.
    ''' </summary>
    Public Function IsCurentFileIsMounted(ByVal File As String) As Boolean

        For Each ImagFile As EzImage.ImageFile In mountedImages
            If Not ImagFile.FullPath = File Then Continue For
            Return True
        Next
        Return False
    End Function

    Public Function GetMountedPoint(ByVal File As String) As String

        For Each ImagFile As EzImage.ImageFile In mountedImages
            If Not ImagFile.FullPath = File Then Continue For
            ' Returns the first two characters of the matching mount point, such as "E:" from
            ' "E:\"; a file not found in mountedImages gives an empty string.
            Return ImagFile.MountPoint.Substring(0, 2)
        Next
        Return ""
    End Function


    Public Sub ReLoadLastSelectedBar()
        ' With the navigation bar disabled, all arrows are grayed and the RAID devices panel is
        ' shown instead of the last selection.
        If MainForm.uxplbarNavigationBar.Enabled = False Then
            SetArrows("False", "False", "False", "")
            MainForm.ViewPanel(MainForm.PanelRaidDevices)
            Return
        End If

        ' The key of the last explorer-bar selection picks what to reload; "Rebuild" and any
        ' unlisted key do nothing, and "Information" reloads the home panel just like "Home".
        Select Case mySysInfo.ExploerBar.Key
            Case "Rebuild"
            Case "Configuration"
                LoadConfigurationPanl()
                MainForm.ViewPanel(MainForm.PanelConfigurationTabControl)
            Case "Home"
                MainForm.LoadHomePanel()
            Case "Information"
                MainForm.LoadHomePanel()
        End Select
    End Sub


    Public Sub EnableDisableMainMenu(ByVal state As Boolean)
        MainForm.MenuEdit.Enabled = state
        MainForm.MenuFile.Enabled = state
        MainForm.MenuTools.Enabled = state
        ' Disabling always disables the unmount menu, but enabling turns it back on only when it
        ' has items, so an empty unmount menu stays disabled.
        If state = False Then MainForm.MenuUnMount.Enabled = state 'Cannot mount while working not even after Cancel
        If state = True Then
            If MainForm.MenuUnMount.MenuItems.Count > 0 Then
                MainForm.MenuUnMount.Enabled = True
            End If
        End If
        ' Every Help item except the one captioned exactly "&Help Topics" follows state, so help
        ' topics stay reachable while work is running.
        For I = 1 To MainForm.MenuHelp.MenuItems.Count
            If Not MainForm.MenuHelp.MenuItems(I - 1).Text = "&Help Topics" Then
                MainForm.MenuHelp.MenuItems(I - 1).Enabled = state
            End If
        Next

        ' Applied on every call whatever the state, so without a license string of exactly "Valid"
        ' the check-for-updates item stays disabled even after re-enabling.
        If Not mySysInfo.License = "Valid" Then
            MainForm.mnuCheckForUpdates.Enabled = False
        End If
        ' The snapshot menu items and labels are hidden on every call, whatever state is passed.
        MainForm.mnuConsolidateSnapshots.Visible = False
        MainForm.mnuApplySnapshots.Visible = False
        MainForm.MnuQuickSnapshot.Visible = False
        MainForm.LabelSnapShot.Visible = False
        MainForm.LabelSnopShotFrequency.Visible = False
        MainForm.LabelNextRunSnapShot.Visible = False
        MainForm.LabelNextSnapShotRun.Visible = False
    End Sub


    Public Sub GetListOfAllMountedVolumes()
        Dim ImageFile As New EzImage.ImageFile()
        Dim MountedFilePath As StringBuilder = New StringBuilder
        ' 260 is the Windows MAX_PATH length, the room the buffer has when passed to the native
        ' check.
        MountedFilePath.Capacity = 260
        MountedFilePath.Append("Z:")
        ' The unmount menu is rebuilt on each call, one item per drive that the check reports as
        ' mounted.
        MainForm.MenuUnMount.MenuItems.Clear()
        Dim DiskDrive As String
        ' GetLogicalDrives returns roots such as "E:\", and only the first character, the drive
        ' letter, is passed to the check.
        For Each DiskDrive In System.IO.Directory.GetLogicalDrives

            ' Drives for which this call returns 0 are skipped. MountedFilePath starts as "Z:"
            ' with room for 260 characters, and its contents after the call become the listed
            ' drive's FullPath.
            If EzImage.IsThatVolumeMountedByEzMount(Convert.ToChar(DiskDrive.Substring(0, 1)), MountedFilePath) = 0 Then Continue For
            ' MountPoint keeps the full root such as "E:\", which GetMountedPoint later trims to
            ' "E:".
            ImageFile.MountPoint = DiskDrive
            ImageFile.FullPath = Convert.ToString(MountedFilePath)
            mountedImages.Add(ImageFile)
            MainForm.MenuUnMount.Visible = True
            MainForm.MenuUnMount.MenuItems.Add(DiskDrive)
            ' The handler is attached to the item just added, at index Count - 1, so each drive
            ' item raises UnMountVolumes when clicked.
            AddHandler MainForm.MenuUnMount.MenuItems.Item(MainForm.MenuUnMount.MenuItems.Count - 1).Click, AddressOf UnMountVolumes
        Next

        ' An "All" item is appended only when at least two drives are listed.
        If MainForm.MenuUnMount.MenuItems.Count > 1 Then MainForm.MenuUnMount.MenuItems.Add("All")

    End Sub

    Public Sub NotefyUserWithTypeOfError(ByVal SourceOfError As String, ByVal ErrorCode As Integer)

        ' Sources other than these show no message.
        Select Case SourceOfError

            Case "Image Backup"
                EzbMsgBox(GetErrorMessage(ErrorCode))

            Case "Creating Disk"
                EzbMsgBox(GetErrorMessage(ErrorCode))


            Case "Disk Copy", "Snapshot Backup", "Consolidate Snap Files"
                EzbMsgBox(GetErrorMessage(ErrorCode))
        End Select
    End Sub

    ''' <summary>
    ''' Maps a result code to user text; codes 20 and 21, and any code below 0 or above 22, match no
    ''' Case and return an empty string.
    ''' </summary>
    Private Function GetErrorMessage(ByVal ErrorCode As Integer) As String
        Dim ErrorMessage As String = ""
        Select Case ErrorCode
            Case 0
                ErrorMessage = "Completed successfully." 'Constructor successfully opened dll. 
            Case 1
                ErrorMessage = "Invalid target device." 'Invalid device type is encountered.
            Case 2
                ErrorMessage = "Error opening file." 'Cannot open an image file.
            Case 3
                ErrorMessage = "Invalid file format." 'image file horrupted or format problem
            Case 4
                ErrorMessage = "There is not enough space on the backup drive." 'memory limit exceeded.
            Case 5
                ErrorMessage = "The boot record is invalid"
            Case 6
                ErrorMessage = "The image file is invalid"
            Case 7
                ErrorMessage = "Error creating file." 'Cannot create localized image.
            Case 8
                ErrorMessage = "Unidentified volume."
            Case 9
                ErrorMessage = "Creating catalog file."
            Case 10
                ErrorMessage = "Creating image backup path."
            Case 11
                ErrorMessage = "Unidentified target device."
            Case 12
                ErrorMessage = "Unidentified source device."
            Case 13
                ErrorMessage = "Opening catalog file."
            Case 14
                ErrorMessage = "Reading catalog file."
            Case 15
                ErrorMessage = "Catalog file is invalid."
            Case 16
                ErrorMessage = "Invalid request."
            Case 17
                ErrorMessage = "Getting volume mount point."
            Case 18
                ErrorMessage = "Backup aborted by user."
            Case 19
                ErrorMessage = "Restore aborted by user."

            Case 22
                ErrorMessage = "Creating Disk aborted by user."

        End Select
        Return ErrorMessage
    End Function
    ''' <summary>
    ''' A missing log is first created with a header line, so Notepad has a file to open.
    ''' </summary>
    Public Sub ViewLog()
        Dim t As StreamWriter

        If System.IO.File.Exists(m_LogFile) = False Then
            ' File does not exist.
            ' Create it with a header
            t = File.CreateText(m_LogFile)
            t.WriteLine("Log Cleared at " & Now())
            t.Close()
        End If

        Dim mProc As Process = System.Diagnostics.Process.Start("NotePad", m_LogFile)

    End Sub

    Public Sub ClearLogFile(ByVal Logs As String)
        Dim t As StreamWriter
        Dim Info As DialogResult

        ' Logs is a full path, shown in the confirmation; nothing changes unless the user picks
        ' OK.
        Info = MessageBox.Show("Are you sure you want to clear the log file " & Logs & "?", "Clear Log", MessageBoxButtons.OKCancel)
        If Info = DialogResult.OK Then
            Try
                ' The folder is created only when both the file and its folder are missing.
                ' CreateText then truncates an existing log or creates a new one, leaving only the
                ' header line.
                If System.IO.File.Exists(Logs) = False AndAlso System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(Logs)) = False Then
                    ' Something wrong with the logging system on this PC. Just ignore it:
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(Logs))
                End If
                ' Create it with a header
                t = File.CreateText(Logs)
                t.WriteLine("Log Cleared at " & Now())
                t.Close()
            Catch ex As Exception
                ' The message depends on whether the file exists after the failure: an existing
                ' file is reported as not clearable, a missing one as not found.
                If System.IO.File.Exists(Logs) = True Then
                    MessageBox.Show("Unable to clear - " & Logs)
                Else
                    MessageBox.Show("Log File " & Logs & " not found.")
                End If
            End Try
        End If
    End Sub

    Public Sub OpenURL(ByVal url As String)
        Try
            ' Starts the browser the same way as LaunchURL, but failures are logged with a
            ' timestamp and reported in a message box instead of propagating, and the window is
            ' not activated.
            Dim mProc As Process = System.Diagnostics.Process.Start("IExplore", url)
        Catch ex As Exception
            WriteToLog("Error opening URL " & url & ": " & ex.ToString & " at " & Now())
            EzbMsgBox("Error opening web page " & url & ": " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses decimal units (1000, not 1024) and three ranges. For example, 99,999 gives "99.999 KB",
    ''' 1,500,000 gives "1.5 MB" and 2,500,000,000 gives "2.5 GB"; negative sizes fall in the KB
    ''' branch.
    ''' </summary>
    Public Function AdjustSize(ByVal Size As Long) As String
        Dim dblMathSize As Double
        If Size < 100000 Then ' Kbytes (just display exact)
            dblMathSize = Size / 1000 ' Used for 1000 bytes per KB
            AdjustSize = Format(dblMathSize, "0.000") & " KB"
        ElseIf Size < 100000000 Then
            dblMathSize = Size / 1000000 ' Used for 1000 bytes per KB
            AdjustSize = Format(dblMathSize, "0.0") & " MB"
        Else
            dblMathSize = Size / 1000000000 ' Used for 1000 bytes per KB
            AdjustSize = Format(dblMathSize, "0.0") & " GB"
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the key under LocalMachine exists and its Email.Configuration value
    ''' equals "Valid"; a missing key or value returns False.
    ''' </summary>
    Public Function EmailConfigurationState() As Boolean
        ' Here we need to find out if the scripting tuns fien and sets the email configuration flag accordingly
        Dim DeviceRegistry As Microsoft.Win32.RegistryKey
        Dim BaseKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        DeviceRegistry = Microsoft.Win32.Registry.LocalMachine
        ' The key is first probed read-only, so a missing key returns False before the second open
        ' is reached.
        If BaseKey.OpenSubKey("Software\DPS\DupliDisk-4\Email.Notification", False) Is Nothing Then
            Return False
        End If

        DeviceRegistry = DeviceRegistry.OpenSubKey("Software\DPS\DupliDisk-4\Email.Notification", True)
        Dim TestKey As Object = DeviceRegistry.GetValue("Email.Configuration")
        ' TestKey is an Object, so this comparison is late-bound; a missing value comes back as
        ' Nothing and compares unequal to "Valid".
        If TestKey = "Valid" Then
            Return True
        End If
        Return False

    End Function
End Module
