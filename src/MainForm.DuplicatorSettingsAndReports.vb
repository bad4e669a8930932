' Drives the disk duplicator screens of the main form by sending commands to the selected device
' and showing the replies. The form reads rebuild status, starts a duplication, and loads or saves
' duplicator and startup settings through combo boxes. It also turns the device's log buffers into
' readable text, and shows RAID-1 mirror state. Most members read the device picked by
' ActiveDupliDisk and share state through mySysInfo.Devices(Device).DupliInfo. The Valid and Save
' flags in its Configuration record decide when the settings controls are refilled and when the
' save button appears.
Imports System.IO
Imports System.Drawing
Imports SKCLNET
Imports VB = Microsoft.VisualBasic
Imports DD4.Configuration
Imports DD4.UploadModule
Imports DD4.EzImage
Imports Infragistics

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Duplicator Manager"
    ''' <summary>
    ''' Asks the device for its rebuild state with a DD4_RebuildChannel command and fills
    ''' RebuildBuffer. It then chooses a progress screen from Rebuild.Status: 0 is idle, 1 is
    ''' copying and 4 is the confirmation step. Any other status, or a nonzero reply from the
    ''' command, leaves the screen unchanged.
    ''' </summary>
    Public Sub DuplicatorManager()
        Dim Device As Byte
        Dim resp As Integer
        Device = ActiveDupliDisk
        resp = SendDD4Command(vbNullChar, Device, DD4_Commands.DD4_RebuildChannel, 15, mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(0))

        If resp = 0 Then

            ' The rebuild status and percent read below are only current after the reply buffer
            ' has been parsed.
            Call UpdateRebuildTaskPointers(Device)

            Select Case mySysInfo.Devices(Device).DupliInfo.Rebuild.Status
                Case 0
                    mySysInfo.ProgressBarInfo.User = "Duplicator"
                    StartProgressBarScreen(Device)

                ' Builds the same header and footer as StartDuplicationRequest, so reopening the
                ' manager during a copy shows the same screen.
                Case 1
                    mySysInfo.ProgressBarInfo.User = "Duplicating"
                    mySysInfo.ProgressBarInfo.Header = "Drive(s) duplication progress...." & GetTypeOfCopy(Device)
                    If GetTypeOfCopy(Device) = "(Full)" Then
                        mySysInfo.ProgressBarInfo.Footer = "Total Disk Capacity To Copy...." & mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalCapacity
                    Else
                        mySysInfo.ProgressBarInfo.Footer = GetCurrentRebuildPartition(Device)
                    End If
                    mySysInfo.ProgressBarInfo.Picture = PicBackupAnimation
                    mySysInfo.ProgressBarInfo.Percent = mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent

                    StartProgressBarScreen(ActiveDupliDisk)
                Case 4
                    mySysInfo.ProgressBarInfo.User = "Duplicting Conformation"
                    StartProgressBarScreen(Device)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sets up the progress panel's drive buttons: channel 0 is shown as the source, and channels 1
    ''' and 2 as the two targets, each with its model and capacity in a tooltip.
    ''' </summary>
    Sub SetProgressBarDuplicatorInformation(ByVal Device As Byte)

        mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction.Image = My.Resources.moving_arrow_right
        Source1_2.Appearance.Image = My.Resources.DiskDrive
        Source1_2.Text = mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(0).Model_Number


        Dim ToolTipStr As String

        Source1_2.UseOsThemes = Infragistics.Win.DefaultableBoolean.False
        Source1_2.ButtonStyle = CType(20, Infragistics.Win.UIElementButtonStyle)
        Source1_2.AcceptsFocus = False

        ToolTipStr = "Capacity - " & mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(0).CapacityGB

        SetToolTip(Source1_2, ToolTipStr)

        ToolTipStr = mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(1).Model_Number & vbCrLf & "Capacity - " & mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(1).CapacityGB

        SetToolTip(Duplicator1_2_TargetDrive1, ToolTipStr)

        ToolTipStr = mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(2).Model_Number & vbCrLf & "Capacity - " & mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(2).CapacityGB

        SetToolTip(Duplicator1_2_TargetDrive2, ToolTipStr)


    End Sub

    ''' <summary>
    ''' Starts a copy on the device. The progress screen, cancel flag, log entry and start time are
    ''' all prepared before the command is sent, so the screen is already showing when the device
    ''' begins.
    ''' </summary>
    Sub StartDuplicationRequest(ByVal Device As Byte)
        Dim resp As Integer

        mySysInfo.ProgressBarInfo.User = "Duplicating"
        mySysInfo.ProgressBarInfo.Header = "Drive(s) duplication progress...." & GetTypeOfCopy(Device)


        If GetTypeOfCopy(Device) = "(Full)" Then
            mySysInfo.ProgressBarInfo.Footer = "Total Disk Capacity To Copy...." & mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalCapacity
        Else
            mySysInfo.ProgressBarInfo.Footer = GetCurrentRebuildPartition(Device)
        End If

        mySysInfo.ProgressBarInfo.Percent = 0

        ' The main menu stays disabled until something else enables it; the failure path below
        ' leaves it disabled and only loads the home panel.
        EnableDisableMainMenu(False)

        StartProgressBarScreen(Device)

        mySysInfo.Devices(Device).DupliInfo.Rebuild.CancelRequest = "NO"

        LogDeviceLogs(Device, "Starting Duplication", True)

        ' Ticks divided by TicksPerSecond gives the seconds elapsed since DateTime.MinValue, so
        ' later time-left estimates can subtract two readings.
        mySysInfo.Devices(Device).DupliInfo.Rebuild.StartTime = Now.Ticks / TimeSpan.TicksPerSecond

        RegisterRebuildStartTime(Device, mySysInfo.Devices(Device).DupliInfo.Rebuild.StartTime)

        LabelTimeLeft.Text = "Calculating..."

        ' The time-left label stays hidden until the first progress update can work out an
        ' estimate.
        LabelTimeLeft.Visible = False

        resp = SendDD4Command(vbNullChar, Device, DD4_Commands.DD4_Duplicate, 0, mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(0))

        ' After the error message the home panel is shown and nothing below runs.
        If resp <> 0 Then

            EzbMsgBox(GetDD4ErrorType(resp), frmEzbMsgBox.EzbMsgBoxButtons.OK, "Duplication Process")

            LoadHomePanel()
            Exit Sub

        End If

        ' The polling timer starts only after the device has accepted the command, so a failed
        ' start is never polled.
        mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True

        EnableDisableSensetiveConfigurationOptions(Device, False)

    End Sub

    ''' <summary>
    ''' Fills the duplicator settings controls from the device's startup configuration, at most once
    ''' per device while Configuration.Duplicator.Valid is "YES". Valid is set only after every
    ''' SelectedIndex has been assigned. Until then, IsAnyraidDuplicatorValuesHasBeenChanged exits
    ''' early, so loading never marks the settings as changed.
    ''' </summary>
    Sub LoadDuplicatorSettingValues()
        Dim ActiveDevice As Byte = ActiveDupliDisk

        If mySysInfo.Devices(ActiveDevice).DD4Device <> "YES" Then Exit Sub

        ' The save button's visibility is restored before the early exit, so a pending unsaved
        ' change stays visible when the page is reopened.
        SaveConfigurationSetting.Visible = mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Duplicator.Save

        If mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Duplicator.Valid = "YES" Then Exit Sub

        CBDuplicationType.Items.Clear()

        CBDuplicationType.Items.Add("Full")
        CBDuplicationType.Items.Add("Block")

        ' UsedBlockCopy is used directly as an index: 0 selects Full and 1 selects Block.
        CBDuplicationType.SelectedIndex = mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.UsedBlockCopy

        CBDuplicatorStyle.Items.Clear()

        CBDuplicatorStyle.Items.Add("1 Disk Duplicator")

        ' Other product types get only the single-disk entry, so DuplicatorType must be 0 for them
        ' to fall within the list.
        If mySysInfo.Devices(ActiveDevice).DupliInfo.ProductType = "Duplicator" Then

            CBDuplicatorStyle.Items.Add("2 Disk Duplicator")
            CBDuplicatorStyle.Items.Add("3 Disk Duplicator")
            CBDuplicatorStyle.Items.Add("Image Disk Duplicator")
        End If

        CBDuplicatorStyle.SelectedIndex = mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.DuplicatorType


        CB2Percent.Items.Clear()
        CB2Percent.Items.Add("Disable")
        CB2Percent.Items.Add("Enable")

        ' Only 0 and 1 fit the two tolerance entries; any larger stored value is reset to 0 in the
        ' configuration itself, not just in the control.
        If mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.CopyTolerance > 1 Then mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.CopyTolerance = 0

        CB2Percent.SelectedIndex = mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.CopyTolerance

        NumericUpDownPercentToDuplicate.Value = CInt(mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.MaxDriveSizeToCopy)

        ' Capacity is a sector count. Any nonzero value passes this test, and zero shows "Invalid
        ' Source".
        If mySysInfo.Devices(ActiveDevice).DupliInfo.RaidArray.Channels(0).Capacity Then
            ' Sectors times 512 gives bytes, then decimal GB, scaled by the percent. For example,
            ' 1,953,525,168 sectors at 80% gives 1000.2048… times 0.8, shown as "800.16 GB"; the
            ' "####.##" format drops trailing zeros.
            TBDuplicationSize.Text = Format((mySysInfo.Devices(ActiveDevice).DupliInfo.RaidArray.Channels(0).Capacity * 512) / 1000 / 1000 / 1000 * Convert.ToDouble((NumericUpDownPercentToDuplicate.Value / 100)), "####.##").ToString + " GB"
        Else
            TBDuplicationSize.Text = "Invalid Source"
        End If

        mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Duplicator.Valid = "YES"

        ' The tolerance can't be changed while a rebuild is running.
        CB2Percent.Enabled = Not mySysInfo.Devices(ActiveDevice).DupliInfo.RebuildIsInProgress

    End Sub

    ''' <summary>
    ''' Recomputes the GB preview as the percent changes, using the same sector-to-GB formula as the
    ''' loader. The preview only updates once the form has finished loading.
    ''' </summary>
    Private Sub NumericUpDownPercentToDuplicate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownPercentToDuplicate.ValueChanged
        Dim ActiveDevice As Byte = ActiveDupliDisk
        If FormIsLoaded = "YES" Then
            If mySysInfo.Devices(ActiveDevice).DupliInfo.RaidArray.Channels(0).Capacity Then
                TBDuplicationSize.Text = Format((mySysInfo.Devices(ActiveDevice).DupliInfo.RaidArray.Channels(0).Capacity * 512) / 1000 / 1000 / 1000 * Convert.ToDouble((NumericUpDownPercentToDuplicate.Value / 100)), "####.##").ToString + " GB"
            Else
                TBDuplicationSize.Text = "Invalid Source"
            End If
        End If

        IsAnyraidDuplicatorValuesHasBeenChanged()

    End Sub


    Private Sub CBDuplicationType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBDuplicationType.SelectedIndexChanged
        IsAnyraidDuplicatorValuesHasBeenChanged()
    End Sub

    Private Sub CB2Percent_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB2Percent.SelectedIndexChanged
        IsAnyraidDuplicatorValuesHasBeenChanged()
    End Sub

    Private Sub CBDuplicatorStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBDuplicatorStyle.SelectedIndexChanged
        IsAnyraidDuplicatorValuesHasBeenChanged()
    End Sub

    ''' <summary>
    ''' Compares each control with the stored startup value. The save button appears if any one
    ''' differs and hides again when all four match, so undoing an edit hides it. The Save flag is
    ''' stored so that the loaders can restore the button later.
    ''' </summary>
    Private Sub IsAnyraidDuplicatorValuesHasBeenChanged()
        Dim ActiveDevice As Byte = ActiveDupliDisk

        If FormIsLoaded <> "YES" Then Exit Sub
        If mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Duplicator.Valid <> "YES" Then Exit Sub

        If CBDuplicationType.SelectedIndex <> mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.UsedBlockCopy _
        Or CBDuplicatorStyle.SelectedIndex <> mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.DuplicatorType _
        Or CB2Percent.SelectedIndex <> mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.CopyTolerance _
        Or NumericUpDownPercentToDuplicate.Value <> CInt(mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.MaxDriveSizeToCopy) Then

            mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Duplicator.Save = True
            SaveConfigurationSetting.Visible = True
        Else
            mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Duplicator.Save = False
            SaveConfigurationSetting.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Copies the four control values into the device's ConfigurationBuffer, each at the byte
    ''' offset looked up for its member. It only changes the in-memory buffer and sends nothing to
    ''' the device. CByte needs each value to be between 0 and 255; a combo with no selection (-1)
    ''' or a larger number would overflow.
    ''' </summary>
    Sub UpdateDuplicatorSettings(ByVal Device As Byte)
        Dim MemOffset As Integer

        MemOffset = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.ImageCopyType)
        MemOffset = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.ImageCopyType)

        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(MemOffset) = CByte(CBDuplicationType.SelectedIndex)

        MemOffset = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.CopyTolerance)

        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(MemOffset) = CByte(CB2Percent.SelectedIndex)

        MemOffset = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.DriveSizeToCopy)

        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(MemOffset) = CByte(NumericUpDownPercentToDuplicate.Value)

        MemOffset = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.DuplicatorType)

        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(MemOffset) = CByte(CBDuplicatorStyle.SelectedIndex)
    End Sub

#End Region

#Region "Duplicator"
    Private Sub HotTrackButtonControlBorder(ByRef button As infragistics.win.Misc.UltraButton)
        button.Appearance.BorderColor = AppResources.Colors.DarkGreen
        button.Appearance.BorderColor2 = AppResources.Colors.DarkGreen
    End Sub

    ''' <summary>
    ''' A Color variable that is never assigned holds Color.Empty, which clears the border colours
    ''' set by HotTrackButtonControlBorder.
    ''' </summary>
    Private Sub ResetButtonControlBorder(ByRef button As infragistics.win.Misc.UltraButton)
        Dim colors As Color
        button.Appearance.BorderColor = colors
        button.Appearance.BorderColor2 = colors
    End Sub

    ''' <summary>
    ''' Shows the progress panel in its "ready" state before a copy. The bar, footer and time-left
    ''' label are hidden, and the source button's image and text are copied onto the panel's source
    ''' button.
    ''' </summary>
    Sub PopulateDuplicator3Devices()
        Dim ActiveDevice As Byte = ActiveDupliDisk

        Call PicEzDuplicator.BringToFront()

        SetProgressBarDuplicatorInformation(ActiveDevice)

        LabelProgressBarHeader.Text = "Click Next To Start Duplication...."

        LabelProgressBarHeader.Visible = True

        LabelProgressBarHeader.BringToFront()

        UltraProgressScreen.Visible = False

        LabelProgressScreeenFooter.Visible = False
        LabelTimeLeft.Visible = False

        LabelProgressScreeenFooter.Text = "Click Next To Start Rebuilding...."

        SetArrows("True", "False", "True", "Duplicating")

        Duplicator_3_Source.Appearance.Image = btnSourceDisk.Appearance.Image
        Duplicator_3_Source.Text = btnSourceDisk.Text

        ViewPanel(PanelProgressBar)
    End Sub
#End Region

#Region "Duplicator Reports"
    ''' <summary>
    ''' Reads the device's copy/compare log buffer and writes a readable line pair for each logged
    ''' error through LogDeviceLogs. A failed command or a buffer whose valid byte is zero ends the
    ''' method after logging one line.
    ''' </summary>
    Public Sub GetRebuildErrorList(ByVal Device As Byte)
        Dim Buffer(4096) As Byte
        Dim Yr As Byte
        Dim Mo As Byte
        Dim Da As Byte
        Dim Result As Integer
        Dim Offset As Integer
        Dim Lba As Long
        Dim Blks As Short
        Dim RW() As String

        Dim rebuilderrorpath As String

        rebuilderrorpath = RebuilLogsFile(Device)

        ' RW has indices 0 to 2 and maps the channel byte of each entry to the operation shown;
        ' index 2 is never filled.
        ReDim RW(2)

        RW(0) = "Reading"
        RW(1) = "Writing"

        LogDeviceLogs(Device, "Retriving logs from Device - " & Device, True)

        Result = SendDD4Command(vbNullChar, Device, DD4_Commands.DD4_ReadBuffers, DD4_ReadBuffers_Sub.CopyCompareLogBuffer, Buffer(0))

        If Result <> 0 Then
            LogDeviceLogs(Device, GetDD4ErrorType(Result), False)
            Exit Sub
        End If

        mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Valid = Buffer(0)
        mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Request = Buffer(1)
        mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Source = Buffer(2)
        mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Targets = Buffer(3)

        ' The entry count is little-endian in bytes 5 and 6; for example, 3 and 0 give 3 entries.
        mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Index = (Buffer(6) * 256) + Buffer(5)

        If Not CBool(mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Valid) Then
            LogDeviceLogs(Device, "Invalid Log Buffer", False)

            Exit Sub
        End If

        LogDeviceLogs(Device, "Source Channel is Channel - " & " " & mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Source + 1, False)

        ' When channel 1 is the source, the roles swap: channel 1 entries are reads and channel 0
        ' entries are writes.
        If mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Source = 1 Then
            RW(0) = "Writing"
            RW(1) = "Reading"
        End If


        LogDeviceLogs(Device, "Target Chanle(s) are - " & GetTargetChannels(mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Targets), False)
        LogDeviceLogs(Device, "Total Logs - " & mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Index, False)
        LogDeviceLogs(Device, vbCrLf, False)

        ' ReDim with upper bound 3 gives four elements, so TimeStemp.Length adds 4 to each entry's
        ' offset below.
        ReDim mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Description.TimeStemp(3)

        For RebuildErrorItem As Integer = 1 To mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Index

            ' Each entry is 16 bytes. Entry 1 starts at 6 + 4 = 10: channel byte at 10, error code
            ' at 11, error register at 12, LBA in bytes 13 to 20, and block count in bytes 21 and
            ' 22. Entry 2 starts at 26.
            Offset = ((RebuildErrorItem - 1) * 16 + 6)
            Offset = Offset + mySysInfo.Devices(Device).DupliInfo.RebuildErrors.Description.TimeStemp.Length

            Yr = Buffer(Offset)
            Offset = Offset + 1

            Mo = Buffer(Offset)
            Offset = Offset + 1

            Da = Buffer(Offset)
            Offset = Offset + 1

            Lba = ConvertToLong(Buffer, Offset)

            Offset = Offset + 8

            ' The block count is little-endian: the low byte comes first, then the high byte times
            ' 256.
            Blks = (Buffer(Offset + 1) * 256) + Buffer(Offset)

            LogDeviceLogs(Device, String.Format("({3}) Error {0} Channel - {1} {2}", RW(Yr), Yr, vbCrLf, RebuildErrorItem), False)
            LogDeviceLogs(Device, String.Format("Error Type - {0} Error Register - {1} {4} at LBA({2}) Blocks({3})", GetRebuildErrorType(CType(Mo, DupliDiskErrors)), Da, Lba, Blks, vbTab), False)
        Next

    End Sub

    ''' <summary>
    ''' Turns an error code into its enum name with underscores replaced by spaces, followed by the
    ''' numeric value. For example, a member A_B with value 3 gives "A B(3)". A code with no named
    ''' member shows the number twice.
    ''' </summary>
    Function GetRebuildErrorType(ByVal ErrorCode As DupliDiskErrors) As String
        Return ErrorCode.ToString.Replace("_", " ") & "(" & ErrorCode & ")"
    End Function

    ''' <summary>
    ''' Prepares the channel log file for a channel and returns its path. It creates the folder and
    ''' the file if they are missing, otherwise it appends. It then adds a timestamp line, sends the
    ''' channel-errors read command, and records its error code on failure.
    ''' </summary>
    Function GetChannelLogsList(ByVal Device As Byte, ByVal Channel As Byte) As String
        Dim Buffer(4096) As Byte
        Dim LogSW As StreamWriter
        Dim LogFileName As String
        Dim Result As Integer

        LogFileName = ChannelLogsFile(Device, Channel)

        ' The channel number goes in the first byte of the buffer passed to the read command.
        Buffer(0) = Channel

        If Not Directory.Exists(Path.GetDirectoryName(LogFileName)) Then
            Directory.CreateDirectory(Path.GetDirectoryName(LogFileName))
        End If

        If Not File.Exists(LogFileName) Then

            LogSW = File.CreateText(LogFileName)
            LogSW.WriteLine(String.Format("Channel({0} Logs Cleared at " & Now, Channel))

        Else

            LogSW = File.AppendText(LogFileName)

        End If

        LogSW.WriteLine("Logging data at " & Now)

        Result = SendDD4Command(vbNullChar, Device, DD4_Commands.DD4_ReadBuffers, DD4_ReadBuffers_Sub.ChannelsErrorsLogBuffers, Buffer(0))

        If Result <> 0 Then
            LogSW.WriteLine("Error Reading log Buffer - " & Result)
        End If

        LogSW.Close()

        Return LogFileName

    End Function

    ''' <summary>
    ''' Turns a target bitmask into text: bit i-1 set adds "Channel - i", for bits 0 to 6. For
    ''' example, 6 (bits 1 and 2) gives "Channel - 2Channel - 3", with no separator. Bit 7 is never
    ''' tested, and J reaches 128 after the last pass, which still fits in a Byte.
    ''' </summary>
    Function GetTargetChannels(ByVal Targets As Byte) As String
        Dim Result As Byte
        Dim J As Byte

        J = 1

        Result = 0

        GetTargetChannels = ""

        For i As Integer = 1 To 7

            Result = Targets And J

            If Result Then GetTargetChannels = GetTargetChannels & "Channel - " & i

            J = J * 2

        Next


    End Function

#End Region

#Region "Raid Duplicator"
    ''' <summary>
    ''' Shows the RAID-1 status of the device: array status, the two channel models, which channel
    ''' is read/write, and mirror state. An exception is caught and ignored, which leaves any labels
    ''' already set in place.
    ''' </summary>
    Sub LoadArrayValues(ByVal Device As Byte)

        If mySysInfo.Devices(Device).DD4Device <> "YES" Then
            Exit Sub
        End If

        Try
            LabelArrayType.Text = "Raid-1"
            LabelArrayStatus.Text = GetDupliArrayStatus(mySysInfo.Devices(Device).DupliInfo.RaidArray.Status)

            LabelChannel1Info.Text = mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(0).Model_Number

            If mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(0).Model_Number = "" Then LabelChannel1Info.Text = "Not Installed"

            LabelChannel2Info.Text = mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(1).Model_Number

            If mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(1).Model_Number = "" Then LabelChannel2Info.Text = "Not Installed"

            ' Whichever channel is active gets "(R/W)"; the other is marked write-only.
            If mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel = 0 Then
                LabelReadWriteMode_1.Text = "(R/W):"
                LabelReadWriteMode_2.Text = "(W/O):"
            Else
                LabelReadWriteMode_2.Text = "(R/W):"
                LabelReadWriteMode_1.Text = "(W/O):"
            End If

            If mySysInfo.Devices(Device).DupliInfo.RaidArray.Mirror Then
                LabelMirrorStatus.Text = "Mirror Mode"
                LabelMirrorStatus.ForeColor = Color.Green

                ' Only the mirrored state calls SetNextEmailToAnyTime.
                SetNextEmailToAnyTime(Device)
            Else
                LabelMirrorStatus.Text = "Not In Mirror Mode"
                LabelMirrorStatus.ForeColor = Color.Red
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Fills the startup options with the same cache rule as LoadDuplicatorSettingValues, but uses
    ''' Configuration.Start's Valid and Save flags instead. Each stored value is used directly as a
    ''' list index, so it must stay within its list: baud index 0 to 2, delay 0 to 10 seconds, and
    ''' logging 0 or 1.
    ''' </summary>
    Sub LoadStartupValues()
        Dim ActiveDevice As Byte

        ActiveDevice = ActiveDupliDisk

        If mySysInfo.Devices(ActiveDevice).DD4Device <> "YES" Then Exit Sub

        SaveConfigurationSetting.Visible = mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Start.Save

        If mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Start.Valid = "YES" Then Exit Sub

        CBSerialPortOptions.Items.Clear()
        CBSerialPortOptions.Items.Add("9600")
        CBSerialPortOptions.Items.Add("19200")
        CBSerialPortOptions.Items.Add("38400")

        CBImageTypeOptions.Items.Clear()
        CBImageTypeOptions.Items.Add("Full")
        CBImageTypeOptions.Items.Add("Block")

        CBLazyDriveTypeOptions.Items.Clear()
        CBLazyDriveTypeOptions.Items.Add("No Delay")
        CBLazyDriveTypeOptions.Items.Add("1 Seconds")
        CBLazyDriveTypeOptions.Items.Add("2 Seconds")
        CBLazyDriveTypeOptions.Items.Add("3 Seconds")
        CBLazyDriveTypeOptions.Items.Add("4 Seconds")
        CBLazyDriveTypeOptions.Items.Add("5 Seconds")
        CBLazyDriveTypeOptions.Items.Add("6 Seconds")
        CBLazyDriveTypeOptions.Items.Add("7 Seconds")
        CBLazyDriveTypeOptions.Items.Add("8 Seconds")
        CBLazyDriveTypeOptions.Items.Add("9 Seconds")
        CBLazyDriveTypeOptions.Items.Add("10 Seconds")

        CBImageLoggingOptions.Items.Clear()
        CBImageLoggingOptions.Items.Add("Disabled")
        CBImageLoggingOptions.Items.Add("Enabled")

        CBSerialPortOptions.SelectedIndex = mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.SerialPortBaud(0)
        CBImageTypeOptions.SelectedIndex = mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.UsedBlockCopy
        CBLazyDriveTypeOptions.SelectedIndex = mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.LazyDriveDeleay
        CBImageLoggingOptions.SelectedIndex = mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Startup.InformationBufferLog

        mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Start.Valid = "YES"

        ' The image type and the factory-default reset are locked while a rebuild is running.
        CBImageTypeOptions.Enabled = Not mySysInfo.Devices(ActiveDevice).DupliInfo.RebuildIsInProgress

        RestoreFactoryDefault.Visible = Not mySysInfo.Devices(ActiveDevice).DupliInfo.RebuildIsInProgress

    End Sub

End Class
