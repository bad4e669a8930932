' Writes each channel's settings from the form into a device's configuration buffer, runs the
' mirror rebuild cycle and builds the right-click menus for a device and its two channels. Rebuild
' commands go out through SendDD4Command, whose reply fills RebuildBuffer.
' UpdateRebuildTaskPointers checks that buffer's eight-byte signature and copies status, percent
' and partition counters into Rebuild. GetTypeOfCopy and GetCurrentRebuildPartition then turn
' those values into the header and footer text of mySysInfo.ProgressBarInfo, which must be filled
' before StartProgressBarScreen is called. Channel menu items carry a "<device> <channel>" tag,
' which the click handlers split to pick the device and subcommand 0 or 1, and GetDD4ErrorType
' turns a nonzero command result into message text.
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Web
Imports AxSWKCLNTLib
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win
Imports System.ComponentModel

Imports System.IO.Ports
Imports System.IO
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the form's channel 0 and channel 1 controls into the device's ConfigurationBuffer,
    ''' using offsets from EzImage; it only edits the buffer and sends nothing to the device. For
    ''' each channel, one AutoScan byte sits at its offset, then three 16-bit values (timeout, soft
    ''' error threshold, response time threshold) at offset+2, +4 and +6, then an Interrupt byte at
    ''' its own offset.
    ''' </summary>
    Public Sub UpdateChannelsOption(ByVal Device As Byte)
        Dim ChannelOffset As Integer

        ChannelOffset = EzImage.GetChannelConfigurationMemberOffset(ChannelConfigurationMemberInfo._AutoScan, 0)
        ' The combo box position is written as the stored value, so the order of the combo's items
        ' decides what the buffer holds.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset) = Me.CBChannelAutoScan1.SelectedIndex

        ' Each 16-bit value is stored low byte first: 1000 gives 1000 Mod 256 = 232 and Int(1000 /
        ' 256) = 3, so the bytes are 232, 3. A value above 65535 makes the high byte exceed 255,
        ' and Convert.ToByte then throws an OverflowException.
        ChannelOffset = ChannelOffset + 2
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset) = Convert.ToByte(Int(Me.NumericChannelTimeOut1.Value Mod 256))
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset + 1) = Convert.ToByte(Int(Me.NumericChannelTimeOut1.Value / 256))

        ChannelOffset = ChannelOffset + 2
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset) = Convert.ToByte(Int(Me.NumericChannelSoftErrorThreshold1.Value Mod 256))
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset + 1) = Convert.ToByte(Int(Me.NumericChannelSoftErrorThreshold1.Value / 256))

        ChannelOffset = ChannelOffset + 2
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset) = Convert.ToByte(Int(Me.NumericChannelResponseTimeThreshold1.Value Mod 256))
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset + 1) = Convert.ToByte(Int(Me.NumericChannelResponseTimeThreshold1.Value / 256))

        ChannelOffset = EzImage.GetChannelConfigurationMemberOffset(ChannelConfigurationMemberInfo.Interrupt, 0)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset) = Me.CBChannelInterrupt1.SelectedIndex


        ' Channel 1 uses the same layout, found by passing index 1 to the offset lookup.
        ChannelOffset = EzImage.GetChannelConfigurationMemberOffset(ChannelConfigurationMemberInfo._AutoScan, 1)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset) = Me.CBChannelAutoScan2.SelectedIndex

        ChannelOffset = ChannelOffset + 2
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset) = Convert.ToByte(Int(Me.NumericChannelTimeOut2.Value Mod 256))
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset + 1) = Convert.ToByte(Int(Me.NumericChannelTimeOut2.Value / 256))

        ChannelOffset = ChannelOffset + 2
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset) = Convert.ToByte(Int(Me.NumericChannelSoftErrorThreshold2.Value Mod 256))
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset + 1) = Convert.ToByte(Int(Me.NumericChannelSoftErrorThreshold2.Value / 256))


        ChannelOffset = ChannelOffset + 2
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset) = Convert.ToByte(Int(Me.NumericChannelResponseTimeThreshold2.Value Mod 256))
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset + 1) = Convert.ToByte(Int(Me.NumericChannelResponseTimeThreshold2.Value / 256))

        ChannelOffset = EzImage.GetChannelConfigurationMemberOffset(ChannelConfigurationMemberInfo.Interrupt, 1)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ChannelOffset) = Me.CBChannelInterrupt2.SelectedIndex

    End Sub
    ''' <summary>
    ''' Asks the active device to confirm a rebuild, reparses the reply and picks a screen from the
    ''' rebuild status. A nonzero command result does nothing, and a reply with a bad signature
    ''' leaves Rebuild.Status at its earlier value, because the Boolean from
    ''' UpdateRebuildTaskPointers is not checked.
    ''' </summary>
    Public Sub RebuildMirrorDrive()
        Dim Device As Byte
        Dim Result As Integer
        Dim Volume As Char

        Volume = vbNullChar
        Device = ActiveDupliDisk
        ' The first element of RebuildBuffer is passed as the start of the buffer that
        ' UpdateRebuildTaskPointers parses next.
        Result = SendDD4Command(Volume, Device, DD4_Commands.DD4_RebuildChannel, RebuildSubCommand.REBUILD_CONFORMATON, mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(0))
        If (Result = 0) Then
            UpdateRebuildTaskPointers(Device)
            ' Status 0 and 4 both show the confirmation screen, 1 shows live progress, 7 is handed
            ' to RebuildisPennding, and any other value is shown raw in a message box.
            Select Case mySysInfo.Devices(Device).DupliInfo.Rebuild.Status
                Case 0
                    mySysInfo.ProgressBarInfo.User = "Rebuild Conformation"
                    StartProgressBarScreen(Device)
                Case 4
                    mySysInfo.ProgressBarInfo.User = "Rebuild Conformation"
                    StartProgressBarScreen(Device)
                Case 1
                    mySysInfo.ProgressBarInfo.User = "Rebuilding"
                    mySysInfo.ProgressBarInfo.Header = "Rebuilding Mirror drive progress...." & GetTypeOfCopy(Device)
                    If (GetTypeOfCopy(Device) = "(Full)") Then
                        mySysInfo.ProgressBarInfo.Footer = "Total Disk Capacity To Copy...." & mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalCapacity
                    Else
                        mySysInfo.ProgressBarInfo.Footer = GetCurrentRebuildPartition(Device)
                    End If
                    mySysInfo.ProgressBarInfo.Picture = PicBackupAnimation
                    mySysInfo.ProgressBarInfo.Percent = mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent
                    ' ActiveDupliDisk is the same device as Device here, because Device was read
                    ' from it at the start.
                    StartProgressBarScreen(ActiveDupliDisk)

                Case 7
                    RebuildisPennding(Device)
                Case Else
                    MsgBox("Rebuild Status -> " & mySysInfo.Devices(Device).DupliInfo.Rebuild.Status)
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Returns "(Full)" only when UsedBlockCopy is 0; any other value gives "(Block)". Callers
    ''' compare the result with "(Full)" to pick the footer, so changing this text means changing
    ''' those comparisons too.
    ''' </summary>
    Public Function GetTypeOfCopy(ByVal Device As Byte) As String
        If (mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.UsedBlockCopy = 0) Then
            Return "(Full)"
        Else
            Return "(Block)"
        End If

    End Function
    ''' <summary>
    ''' Parses the rebuild reply for a device (the parameter is untyped, so it arrives as Object).
    ''' It returns False and leaves Rebuild unchanged unless the first eight bytes spell the
    ''' expected signature. On a match it copies four one-byte fields at offsets from EzImage, so
    ''' percent and partition counts can only range from 0 to 255.
    ''' </summary>
    Public Function UpdateRebuildTaskPointers(ByVal Device) As Boolean
        Dim Index As Integer
        Dim RebuildSignature As String
        Dim subVersion(256) As Byte
        Dim FirstChar As Char
        Dim SecondChar As Char
        Dim ThirdChar As Char
        Dim FourtChar As Char
        Dim FifthChar As Char

        FirstChar = vbNullChar
        FirstChar = Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(0))
        ' Each byte becomes one character through Convert.ToChar, so byte 66 becomes "B", and all
        ' eight characters must match exactly, case included.
        RebuildSignature = Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(0)) & _
                       Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(1)) & _
                       Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(2)) & _
                       Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(3)) & _
                       Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(4)) & _
                       Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(5)) & _
                       Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(6)) & _
                       Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(7))

        If (RebuildSignature <> "BRIRELIA") Then

            Return False
        End If

        ' Status is read first because RebuildMirrorDrive branches on it straight after this call.
        Index = EzImage.GetUtiltyBufferMemberOffset(UtilityMemberInfo.Status)
        mySysInfo.Devices(Device).DupliInfo.Rebuild.Status = mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(Index)


        Index = EzImage.GetUtiltyBufferMemberOffset(UtilityMemberInfo.Precent)
        mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent = mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(Index)
        Index = EzImage.GetUtiltyBufferMemberOffset(UtilityMemberInfo.TotalPartition)
        mySysInfo.Devices(Device).DupliInfo.Rebuild.TotalPartitions = mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(Index)

        Index = EzImage.GetUtiltyBufferMemberOffset(UtilityMemberInfo.CurrentPartition)
        mySysInfo.Devices(Device).DupliInfo.Rebuild.CurrentPartition = mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(Index)

        Return True
    End Function
    ''' <summary>
    ''' Starts a rebuild. It first fills ProgressBarInfo with percent 0, disables the main menu and
    ''' shows the progress screen, then resets CancelRequest to "NO", logs, records the start time
    ''' and sends REBUILD_EXECUTION. If the command fails, the error text is shown and the home
    ''' panel is loaded. The sensitive configuration options are disabled whether or not the command
    ''' succeeded.
    ''' </summary>
    Public Sub StartRebuildRequest(ByVal Device As Byte)
        Dim Volume As Char
        Dim Result As Integer

        Volume = vbNullChar
        mySysInfo.ProgressBarInfo.User = "Rebuilding"
        mySysInfo.ProgressBarInfo.Header = "Rebuilding Mirror drive progress...." & GetTypeOfCopy(Device)
        If (GetTypeOfCopy(Device) = "(Full)") Then
            mySysInfo.ProgressBarInfo.Footer = "Total Disk Capacity To Copy...." & mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalCapacity
        Else
            mySysInfo.ProgressBarInfo.Footer = GetCurrentRebuildPartition(Device)
        End If

        mySysInfo.ProgressBarInfo.Percent = 0

        EnableDisableMainMenu(False)
        VhdFileFunction.StartProgressBarScreen(Device)

        mySysInfo.Devices(Device).DupliInfo.Rebuild.CancelRequest = "NO"
        LogDeviceLogs(Device, "Starting Rebuild", True)
        ' The start time is seconds since the start of the tick epoch, for example 25,000,000
        ' ticks / 10,000,000 = 2.5, before conversion to StartTime's type.
        ' RegisterRebuildStartTime is given that same stored value.
        mySysInfo.Devices(Device).DupliInfo.Rebuild.StartTime = Now.Ticks / TimeSpan.TicksPerSecond
        RegisterRebuildStartTime(Device, mySysInfo.Devices(Device).DupliInfo.Rebuild.StartTime)
        ' The time-left label is reset to "Calculating..." but stays hidden until something else
        ' shows it.
        Me.LabelTimeLeft.Text = "Calculating..."
        Me.LabelTimeLeft.Visible = False
        Result = SendDD4Command(Volume, Device, DD4_Commands.DD4_RebuildChannel, RebuildSubCommand.REBUILD_EXECUTION, mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(0))

        'Send a command to Dd4 to start the mirror drive
        If (Result <> 0) Then
            EzbMsgBox(GetDD4ErrorType(Result), frmEzbMsgBox.EzbMsgBoxButtons.OK, "Rebuilding Process")
            LoadHomePanel()
        End If
        ' Runs on both the success and failure paths, so a failed start also leaves these options
        ' disabled.
        Call EnableDisableSensetiveConfigurationOptions(Device, False)
    End Sub
    ''' <summary>
    ''' Fills the same progress fields as the running-rebuild case but sets no picture and does not
    ''' show the screen; the caller has to do that.
    ''' </summary>
    Public Sub ShowRebuildProgress(ByVal Device As Byte)
        mySysInfo.ProgressBarInfo.User = "Rebuilding"
        mySysInfo.ProgressBarInfo.Header = "Rebuilding Mirror drive progress...." & GetTypeOfCopy(Device)
        If (GetTypeOfCopy(Device) = "(Full)") Then
            mySysInfo.ProgressBarInfo.Footer = "Total Disk Capacity To Copy...." & mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalCapacity
        Else
            mySysInfo.ProgressBarInfo.Footer = GetCurrentRebuildPartition(Device)
        End If
        mySysInfo.ProgressBarInfo.Percent = mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent
    End Sub

    ''' <summary>
    ''' Fills the progress info for a pending rebuild, but shows the screen only when the navigation
    ''' bar's selected group key is "Rebuild", so on other panels only the stored info changes.
    ''' </summary>
    Public Sub RebuildisPennding(ByVal Device As Byte)

        mySysInfo.ProgressBarInfo.User = "Pennding Rebuild"
        mySysInfo.ProgressBarInfo.Header = "Rebuilding Mirror drive progress...." & GetTypeOfCopy(Device)
        If (GetTypeOfCopy(Device) = "(Full)") Then
            mySysInfo.ProgressBarInfo.Footer = "Total Disk Capacity To copy...." & mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalCapacity
        Else
            mySysInfo.ProgressBarInfo.Footer = GetCurrentRebuildPartition(Device)
        End If
        mySysInfo.ProgressBarInfo.Picture = PicBackupAnimation
        mySysInfo.ProgressBarInfo.Percent = mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent
        If (uxplbarNavigationBar.SelectedGroup.Key = "Rebuild") Then

            StartProgressBarScreen(ActiveDupliDisk)
        End If

    End Sub
    ''' <summary>
    ''' CurrentPartition is zero-based, so 1 is added for display: current 0 and total 3 give
    ''' "Processing Partition - 1 out of (3) Partitions". Byte plus an Integer literal gives an
    ''' Integer, so 255 shows as 256 without overflow.
    ''' </summary>
    Public Function GetCurrentRebuildPartition(ByVal Device As Byte) As String
        Dim CurrentPartition As Byte
        Dim TotalPartitions As Byte

        CurrentPartition = mySysInfo.Devices(Device).DupliInfo.Rebuild.CurrentPartition
        TotalPartitions = mySysInfo.Devices(Device).DupliInfo.Rebuild.TotalPartitions
        Return String.Format("Processing Partition - {0} out of ({1}) Partitions", (CurrentPartition + 1), TotalPartitions)

    End Function
    ''' <summary>
    ''' Enables or disables the host and copy options together. Device is used only to read the
    ''' selected configuration tab, and the restore-defaults button's visibility changes only when
    ''' that tab is neither "Array" nor "General".
    ''' </summary>
    Public Sub EnableDisableSensetiveConfigurationOptions(ByVal Device As Byte, ByVal state As Boolean)
        Me.CBHostSmartOperation.Enabled = state
        Me.CBHostSmartAttribute.Enabled = state
        Me.CBHostUdmaSupport.Enabled = state
        Me.NumericUpDownHostMaxRetry.Enabled = state
        Me.CBCopyTolerance.Enabled = state
        Me.NumericUpDownRejectCount.Enabled = state
        Me.NumericUpDownRebuildRealeaseTime.Enabled = state
        If (mySysInfo.Devices(Device).DupliInfo.Configuration.SelectedTab <> "Array") And _
            (mySysInfo.Devices(Device).DupliInfo.Configuration.SelectedTab <> "General") Then
            Me.RestoreFactoryDefault.Visible = state
        End If

        Me.CBImageTypeOptions.Enabled = state

    End Sub

    ''' <summary>
    ''' Cancels the active device's rebuild. DupliTimer is switched off while the cancel is sent and
    ''' the state refreshed, and it is switched back on along every path out. On success it logs,
    ''' clears RebuildIsInProgress and, only if the array buffer is valid, refreshes array, channel
    ''' and system data, hides the progress bar, sets CancelRequest to "YES" and loads the home
    ''' panel.
    ''' </summary>
    Public Function CancelRebuild() As Integer
        Dim Volume As Char
        Dim result As Integer
        Dim Device As Byte

        Volume = vbNullChar
        Device = ActiveDupliDisk
        mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = False
        result = SendDD4Command(Volume, Device, DD4_Commands.DD4_RebuildChannel, RebuildSubCommand.REBUILD_CANCEL, mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(0))
        If (result = 0) Then
            LogDeviceLogs(Device, "Rebuild canceled by user", True)
            mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = False
            If (IsArrayBufferValid(Device)) Then
                UpdateGeneralArrayData(Device)
                UpdateChannelInfos(Device)
                UpdateAnySystemChange(Device)
                mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBar.Visible = False
                mySysInfo.Devices(Device).DupliInfo.Rebuild.CancelRequest = "YES"
                LoadHomePanel()
            Else
                mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True
                Exit Function
            End If
        End If
        mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True
    End Function

    ''' <summary>
    ''' Maps an array status byte to text. Codes 1 to 4 have their own text, and any other value, 0
    ''' included, gives "Broken", the same text as 1.
    ''' </summary>
    Public Function GetDupliArrayStatus(ByVal Status As Byte) As String
        Select Case Status
            Case 1
                Return "Broken"
            Case 2
                Return "Mirrored, Data may not be Indentical"
            Case 3
                Return "Mirrored, Data Indentical"
            Case 4
                Return "Invalid Array"
            Case Else
                Return "Broken"

        End Select
    End Function
    ''' <summary>
    ''' Reads a named value from a subkey of a fixed key under HKEY_LOCAL_MACHINE, opened read-only.
    ''' A missing subkey returns an empty string, while a missing value name makes GetValue return
    ''' Nothing, so the result is Nothing rather than "".
    ''' </summary>
    Public Function GetDriveInfo(ByVal SubKey As String, ByVal Name As String) As String
        Dim EzBackupSwap As Microsoft.Win32.RegistryKey
        Dim Info As Microsoft.Win32.RegistryKey
        Dim KeyName As String

        EzBackupSwap = Microsoft.Win32.Registry.LocalMachine
        Info = Microsoft.Win32.Registry.LocalMachine
        KeyName = "Software\DPS\EzBackup\Swap"

        ' This first open only tests whether the subkey exists; the next line opens it again for
        ' reading.
        If EzBackupSwap.OpenSubKey((KeyName & "\" & SubKey), False) Is Nothing Then
            Return ""
        End If
        ' Open the EAI base to get the setting information
        EzBackupSwap = EzBackupSwap.OpenSubKey((KeyName & "\" & SubKey), False)
        If (EzBackupSwap Is Nothing) Then
            EzBackupSwap.Close()
            Return ""
        End If
        Dim res As String = EzBackupSwap.GetValue(Name)
        EzBackupSwap.Close()
        Return res

    End Function

    ''' <summary>
    ''' Rebuilds the device's context menu each time it opens, with the device number taken from the
    ''' sender's Tag. Items are added to the DuplicontextMenu held in mySysInfo for that device, and
    ''' every item's Tag is set to the device number for its click handler.
    ''' </summary>
    Private Sub DupliDiskContextMenu_Openning(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim contextmenu As System.Windows.Forms.ContextMenuStrip
        Dim Device As Byte
        Dim State As Boolean
        Dim name As String = sender.GetType().Name
        Dim TopMenu As ToolStripMenuItem


        contextmenu = CType(sender, System.Windows.Forms.ContextMenuStrip)
        Device = contextmenu.Tag
        With mySysInfo.Devices(Device).DupliInfo.DupliDisk.DuplicontextMenu

            ' Clearing first stops items from piling up across repeated openings.
            .Items.Clear()
            TopMenu = .Items.Add("Logs")
            TopMenu.DropDownItems.Add("View", Nothing, AddressOf mnuViewDeviceLogs_Click).Tag = Device
            TopMenu.DropDownItems.Add("-")
            TopMenu.DropDownItems.Add("Clear", Nothing, AddressOf mnuClearDeviceLogs_Click).Tag = Device
            TopMenu.DropDownItems.Add("-")
            TopMenu.DropDownItems.Add("Retrive", Nothing, AddressOf mnuRetriveDeviceLogs_Click).Tag = Device
            State = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
            ' The rebuild, firmware upgrade and factory-settings items are offered only while no
            ' rebuild is in progress; the Logs submenu is always present.
            If (State <> True) Then

                .Items.Add("-")
                .Items.Add("Rebuild Drive", Nothing, AddressOf mnuRebuild_Click).Tag = Device
                .Items.Add("-")
                .Items.Add("Upgrade Firmware", Nothing, AddressOf Me.mmuDupliFirmwareUpgrade_Click).Tag = Device
                .Items.Add("-")
                .Items.Add("Restore Factory Settings", Nothing, AddressOf mnuFactoryDefault_Click).Tag = Device
            End If

        End With


    End Sub

    ''' <summary>
    ''' Rebuilds channel 0's menu on each opening. Scan is offered only when channel 0 is not the
    ''' active channel and is not in service; Logs with View and Clear is always added.
    ''' </summary>
    Private Sub PrimaryChanel_Openning(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim contextmenu As System.Windows.Forms.ContextMenuStrip
        Dim Device As Byte
        Dim LogsOption As ToolStripMenuItem

        Dim name As String = sender.GetType().Name

        contextmenu = CType(sender, System.Windows.Forms.ContextMenuStrip)
        Device = contextmenu.Tag

        mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(0).ContextMenuStrip.Items.Clear()
        If ((mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel <> 0) AndAlso (mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(0).Service = False)) Then
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(0).ContextMenuStrip.Items.Add("Scan", Nothing, AddressOf Me.mnuScanChannel_Click).Tag = Device & " " & "Primary"
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(0).ContextMenuStrip.Items.Add("-")
        End If
        LogsOption = mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(0).ContextMenuStrip.Items.Add("Logs")
        ' The tags use the form "<device> <channel>", for example "0 Primary".
        ' mnuViewChannelLogs_Click splits this on the space.
        LogsOption.DropDownItems.Add("View", Nothing, AddressOf Me.mnuViewChannelLogs_Click).Tag = Device & " " & "Primary"
        LogsOption.DropDownItems.Add("-")
        LogsOption.DropDownItems.Add("Clear", Nothing, AddressOf Me.mnuClearChannelLogs_Click).Tag = Device & " " & "Primary"
    End Sub

    ''' <summary>
    ''' Rebuilds channel 1's menu like the primary one. Here Scan depends on the array's Mirror flag
    ''' rather than a per-channel service flag: it is offered only when channel 1 is not active and
    ''' Mirror is not True.
    ''' </summary>
    Private Sub MirroredChanel_Openning(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim contextmenu As System.Windows.Forms.ContextMenuStrip
        Dim Device As Byte
        Dim LogsOption As ToolStripMenuItem

        Dim name As String = sender.GetType().Name

        contextmenu = CType(sender, System.Windows.Forms.ContextMenuStrip)
        Device = contextmenu.Tag

        mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(1).ContextMenuStrip.Items.Clear()

        If ((mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel <> 1) AndAlso _
              (mySysInfo.Devices(Device).DupliInfo.RaidArray.Mirror <> True)) Then

            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(1).ContextMenuStrip.Items.Add("Scan", Nothing, AddressOf Me.mnuScanChannel_Click).Tag = Device & " " & "Mirrored"
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(1).ContextMenuStrip.Items.Add("-")

        End If
        LogsOption = mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(1).ContextMenuStrip.Items.Add("Logs")
        LogsOption.DropDownItems.Add("View", Nothing, AddressOf Me.mnuViewChannelLogs_Click).Tag = Device & " " & "Mirrored"
        LogsOption.DropDownItems.Add("-")
        LogsOption.DropDownItems.Add("Clear", Nothing, AddressOf Me.mnuClearChannelLogs_Click).Tag = Device & " " & "Mirrored"

    End Sub

    ''' <summary>
    ''' Works on the active device, not on a Tag. When UpgradeBiosRev is anything but "None", it
    ''' replaces the menu's items with a single downgrade entry naming the base firmware and FPGA
    ''' revisions; otherwise the existing items are left as they are.
    ''' </summary>
    Private Sub ContextMenuDowngradBios_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuDowngradBios.Opening
        Dim Device As Byte
        Device = ActiveDupliDisk

        If (mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev <> "None") Then

            ContextMenuDowngradBios.Items.Clear()
            ContextMenuDowngradBios.Items.Add("Downgrade Firmware to - " & mySysInfo.Devices(Device).DupliInfo.BaseBiosRev & " - " & mySysInfo.Devices(Device).DupliInfo.FPGACodeRev, Nothing, AddressOf Me.mnuFrimwareDowngrade_Click).Tag = Device

        End If
    End Sub

    ''' <summary>
    ''' Sends DD4_ScanChannel to the device in the Tag, with subcommand 0 for "Primary" and 1 for
    ''' "Mirrored". Any other channel name sends nothing. CByte requires the device part to be a
    ''' number from 0 to 255, and Buffer(512) declares 513 bytes, indexes 0 to 512.
    ''' </summary>
    Public Sub mnuScanChannel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As System.Windows.Forms.ToolStripMenuItem
        Dim Buffer(512) As Byte
        Dim Result As Integer
        Dim Volume As Char

        Volume = vbNullChar
        Dim name As String = sender.GetType().Name
        Item = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        ' "Primary" sends subcommand 0 and "Mirrored" sends subcommand 1 of DD4_ScanChannel to the
        ' device named in the Tag "<device> <channel>".
        Dim Splits() As String = Item.Tag.ToString().Split(" "c)
        Select Case Splits(1)
            Case "Primary"
                Result = SendDD4Command(Volume, CByte(Splits(0)), DD4_Commands.DD4_ScanChannel, 0, Buffer(0))
            Case "Mirrored"
                Result = SendDD4Command(Volume, CByte(Splits(0)), DD4_Commands.DD4_ScanChannel, 1, Buffer(0))
        End Select
        If (Result <> 0) Then
        End If
    End Sub

    ''' <summary>
    ''' Opens a channel's log listing in Notepad. The device part of the Tag is converted implicitly
    ''' to Byte. ChannelType starts at 0, so a channel name other than "Primary" or "Mirrored" shows
    ''' the primary channel's logs.
    ''' </summary>
    Public Sub mnuViewChannelLogs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As System.Windows.Forms.ToolStripMenuItem


        Dim Log(4096) As Byte
        Dim Index As Integer
        Dim Volume As Char
        Dim Device As Byte
        Dim ChannelType As Byte
        Dim Errorcode As Integer
        Dim Splits() As String

        Volume = vbNullChar
        Dim name As String = sender.GetType().Name
        Item = CType(sender, System.Windows.Forms.ToolStripMenuItem)

        Splits = Item.Tag.ToString().Split(New [Char]() {" "c})
        Device = Splits(0)
        Dim ChannelString As String = Splits(1)
        If (ChannelString = "Primary") Then
            ChannelType = 0
        ElseIf (ChannelString = "Mirrored") Then
            ChannelType = 1
        End If
        ' GetChannelLogsList supplies the file name, which is passed to Notepad as its argument
        ' through Process.Start.
        Dim file As String = GetChannelLogsList(Device, ChannelType)
        System.Diagnostics.Process.Start("NotePad", file)

    End Sub

    ''' <summary>
    ''' Clears a channel's logs on the device by sending CommandSet.CLEAR_LOGS, with the same
    ''' subcommand choice as the scan item: 0 for "Primary", 1 for "Mirrored", and no command for
    ''' any other name.
    ''' </summary>
    Public Sub mnuClearChannelLogs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As System.Windows.Forms.ToolStripMenuItem
        Dim Buffer(512) As Byte
        Dim Result As Integer
        Dim Volume As Char

        Volume = vbNullChar
        Dim name As String = sender.GetType().Name
        Item = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        ' The Tag reads "<device> <channel>", as for the view item.
        Dim Splits() As String = Item.Tag.ToString().Split(" "c)
        Select Case Splits(1)
            Case "Primary"
                Result = SendDD4Command(Volume, CByte(Splits(0)), CommandSet.CLEAR_LOGS, 0, Buffer(0))
            Case "Mirrored"
                Result = SendDD4Command(Volume, CByte(Splits(0)), CommandSet.CLEAR_LOGS, 1, Buffer(0))
        End Select
        If (Result <> 0) Then
        End If
    End Sub
    ''' <summary>
    ''' Only a mode of 0 reads "NO"; every other value reads "YES".
    ''' </summary>
    Public Function GetChannelServiceMode(ByVal Mode As Byte) As String
        If Mode = 0 Then
            Return "NO"
        Else
            Return "YES"
        End If
    End Function
    Public Sub mmuRebuildChannel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As System.Windows.Forms.ToolStripMenuItem

        Dim Volume As Char

        Volume = vbNullChar
        Dim name As String = sender.GetType().Name
        Item = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        Select Case Item.Tag
            Case "Primary"
            Case "Mirrored"

        End Select


    End Sub

    ''' <summary>
    ''' Turns a device error code into text. VB cases do not fall through, so a case with no
    ''' statements ends the Select with the default text: ERR_UTIL_DEFECT_LOG_INVALID gives "Error -
    ''' Undefine error code(n)", while ERR_UTIL_CMD_FAILED gives "Error - Utility command
    ''' failed(n)".
    ''' </summary>
    Public Function GetDD4ErrorType(ByVal errorcode As Integer) As String

        Dim errmsg As String

        errmsg = "Undefine error code"
        Select Case errorcode
            Case UtilityCommandErrorCodes.ERR_UTIL_DEFECT_LOG_INVALID
            Case UtilityCommandErrorCodes.ERR_UTIL_DEFECT_LOG_INVALID_TRACK
            Case UtilityCommandErrorCodes.ERR_UTIL_CMD_FAILED
                errmsg = "Utility command failed"
            Case UtilityCommandErrorCodes.ERR_UTIL_CMD_NOT_SUPPORTED
                errmsg = "Utility command is not supported"
            Case UtilityCommandErrorCodes.ERR_UTIL_SUBCMD_NOT_SUPPORTED
                errmsg = "Utility  subcommand is not supported"
            Case UtilityCommandErrorCodes.ERR_UTIL_SUBCMD_INVALID
            Case UtilityCommandErrorCodes.ERR_UTIL_HOST_NO_FW
            Case UtilityCommandErrorCodes.ERR_UTIL_INVALID_DRIVE_PATH
            Case UtilityCommandErrorCodes.ERR_UTIL_INVALID_FW_HEADER
            Case UtilityCommandErrorCodes.ERR_UTIL_INVALID_FW_REV
            Case UtilityCommandErrorCodes.ERR_UTIL_HOT_UPGRADE_FAILURE
                errmsg = "Flash upgrade failed"
            Case UtilityCommandErrorCodes.ERR_UTIL_MEMORY_UPGRADE_FAILURE
            Case UtilityCommandErrorCodes.ERR_UTIL_MEMORY_READ_FAILURE
            Case UtilityCommandErrorCodes.ERR_UTIL_COMM_FAILUE
            Case UtilityCommandErrorCodes.ERR_UTIL_NO_COVERSION_PATH_AVAL
            Case UtilityCommandErrorCodes.ERR_UTIL_CMD_ABORTED
            Case UtilityCommandErrorCodes.ERR_UTIL_INVALD_START_SECTOR
            Case UtilityCommandErrorCodes.ERR_UTIL_CHS_CONVERSION_FAILED
            Case UtilityCommandErrorCodes.ERR_UTIL_INVALID_OPCODE
            Case UtilityCommandErrorCodes.ERR_UTIL_INVALID_FEATURE
            Case UtilityCommandErrorCodes.ERR_UTIL_BAD_CHECKSUM
                errmsg = "Command block bad checksum"
            Case UtilityCommandErrorCodes.ERR_UTIL_INVALID_SIG_BYTES
                errmsg = "Command block missing constant"
            Case UtilityCommandErrorCodes.ERR_UTIL_PLOG_EMPTY
                errmsg = "No logs to retrive"
            Case UtilityCommandErrorCodes.ERR_UTIL_LOG_MISSING_SIG
                errmsg = "log buffer is invalid"
            Case UtilityCommandErrorCodes.ERR_UTIL_INVALED_PART_MANAGER_ENTRY
            Case UtilityCommandErrorCodes.ERR_UTIL_PART_MANAGER_INVAILD
            Case UtilityCommandErrorCodes.ERR_UTIL_PART_MANAGER_LOG_SIG_BAD
            Case UtilityCommandErrorCodes.ERR_UTIL_DUPLICATE_PART_DETECTED
            Case UtilityCommandErrorCodes.ERR_UTIL_CHS_CONVERSION_FAILED
            Case UtilityCommandErrorCodes.ERR_UTIL_DRIVE_NOT_NTFS_FAT
            Case UtilityCommandErrorCodes.ERR_UTIL_NO_ACTIVE_PARTITION
            Case UtilityCommandErrorCodes.ERR_UTIL_SOURCE_DEVICE_CAP_TOOBIG
            Case UtilityCommandErrorCodes.ERR_UTIL_TARGET_DEVICE_CAP_TOOSMALL
                errmsg = "The Target Drive must be equal or larger then The Source Drive"
            Case UtilityCommandErrorCodes.ERR_UTIL_MIRROR_HARDWARE_NOT_PRESENT
            Case UtilityCommandErrorCodes.ERR_UTIL_CANNOT_DETERMINED_SMART_THRES
            Case UtilityCommandErrorCodes.ERR_UTIL_PRIMARY_HDD_SMART_THRES_EXCEED
            Case UtilityCommandErrorCodes.ERR_UTIL_MIRROR_HDD_SMART_THRES_EXCEED
            Case UtilityCommandErrorCodes.ERR_UTIL_SMART_CANNOT_BE_DISABLE
            Case UtilityCommandErrorCodes.ERR_UTIL_SMART_CANNOT_BE_ENABLE
            Case UtilityCommandErrorCodes.ERR_UTIL_EZB_NO_ARRAY
            Case UtilityCommandErrorCodes.ERR_UTIL_EZB_ARRAY_ALREADY
            Case UtilityCommandErrorCodes.ERR_UTIL_UNKNOWN_SYSTEM_TYPE
            Case UtilityCommandErrorCodes.ERR_UTIL_UNKNOWN_SECTOR_SIZE
            Case UtilityCommandErrorCodes.ERR_UTIL_BAD_UPGRADE_IMAGE
            Case UtilityCommandErrorCodes.ERR_UTIL_INVALID_FW_IMAGE_SIZE
                errmsg = "Incorrect upgrade file"
            Case UtilityCommandErrorCodes.ERR_UTIL_SMART_THDS_SMALLER_THAN_FACTORY_V
            Case UtilityCommandErrorCodes.ERR_UTIL_REJECT_DELTA_MORE_THAN_10_RETRY
            Case UtilityCommandErrorCodes.ERR_UTIL_START_UP_MODE
                ' This is the only message returned as it is, without the "Error - " prefix or the
                ' code.
                errmsg = "The Computer must be shutdown and restarted to continue." & vbCrLf & "    Once restarted, rerun the firmware upgarde again."

                Return errmsg
            Case UtilityCommandErrorCodes.ERR_UTIL_MODE_NOT_SUPPORTED_WHEN_NOT_FP
            Case Else

        End Select
        ' Every other path, unknown codes included, is wrapped with the prefix and the numeric
        ' code in parentheses, with no space before "(".
        errmsg = "Error - " & errmsg & "(" & errorcode & ")"
        Return errmsg
    End Function
    ''' <summary>
    ''' Returns the enum member's name; a value with no named member comes back as its number
    ''' written as text.
    ''' </summary>
    Public Function GetHostConnection(ByVal Connection As HostConnection) As String

        Return Connection.ToString()

    End Function

End Class
