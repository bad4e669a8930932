' Tracks unsaved edits to a duplicator device's RaidUnit, HostUnit and Channels settings, handles
' per-device menu commands for logs and factory reset, and sends DD4 commands to a device. Each
' control's change event calls a group check that compares the control with the configuration held
' in mySysInfo.Devices(ActiveDupliDisk), then sets that group's Save flag and the shared
' SaveConfigurationSetting button. Menu handlers read the device index from the item's Tag and
' then set ActiveDupliDisk, restore factory values, or open, clear or refresh the device log.
' SendDD4Command records each command in mySysInfo.Logging.LastCommand before dispatching it by
' transfer protocol, and LogLastCommand writes that record out on a nonzero status. A drag helper
' shows a half-transparent snapshot of a control that follows the cursor while it is dragged.
Imports System.Threading
Imports SwkClientServices2005.EzTransferServices
Imports System.Security
Imports System.Web
Imports System.Web.Mail
Imports EzBack
Imports System.IO
Imports System.Runtime.InteropServices
Imports Infragistics.Win.UltraWinEditors

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "RaidUnit Class"

    ''' <summary>
    ''' Compares the four RaidUnit controls with the stored Startup and GeneralInfo values and sets
    ''' RaidUnit.Save to match. It does nothing until the form has loaded and the RaidUnit section
    ''' is marked valid, so it cannot flag edits while the controls are still being filled. The
    ''' SaveConfigurationSetting button is shared with the HostUnit and Channels checks, so
    ''' whichever check ran last decides whether it shows.
    ''' </summary>
    Public Sub IsAnyraidUnitValesHasBeenChanged()
        Dim Device As Byte
        Device = ActiveDupliDisk
        If FormIsLoaded <> "YES" Then Return
        If mySysInfo.Devices(Device).DupliInfo.Configuration.RaidUnit.Valid <> "YES" Then Return
        ' Or evaluates all four comparisons; a single difference is enough to mark the group as
        ' changed, and setting every control back to its stored value clears the flag and hides
        ' the button.
        If (NumericUpDownPercentToCopy.Value <> mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.MaxDriveSizeToCopy) Or _
        (CBCopyTolerance.SelectedIndex <> mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.CopyTolerance) Or _
        (NumericUpDownRejectCount.Value <> mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.RejectLevel) Or _
        (NumericUpDownRebuildRealeaseTime.Value <> mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.RebuildReleaseTime) Then
            mySysInfo.Devices(Device).DupliInfo.Configuration.RaidUnit.Save = True
            SaveConfigurationSetting.Visible = True
        Else
            mySysInfo.Devices(Device).DupliInfo.Configuration.RaidUnit.Save = False
            SaveConfigurationSetting.Visible = False
        End If
    End Sub

#End Region

#Region "RaidUnit"

    Private Sub NumericUpDownPercentToCopy_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownPercentToCopy.ValueChanged
        Dim Device As Byte
        Device = ActiveDupliDisk
        If FormIsLoaded = "YES" Then
            ' Shows the copy size as a share of the array's logical capacity, for example 465.76
            ' GB at 50 percent gives 232.88 and the text "232.88 GB". This runs only once the form
            ' is loaded, while the change check below is called either way and applies its own
            ' guards.
            TBCopySize.Text = Format(mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalDiskCapacityInGB * (NumericUpDownPercentToCopy.Value / 100), "####.##").ToString & " GB"
        End If

        IsAnyraidUnitValesHasBeenChanged()
    End Sub

    Private Sub CBCopyTolerance_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBCopyTolerance.SelectedIndexChanged
        IsAnyraidUnitValesHasBeenChanged()
    End Sub

    Private Sub NumericUpDownRebuildRealeaseTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownRebuildRealeaseTime.ValueChanged
        IsAnyraidUnitValesHasBeenChanged()
    End Sub
    Private Sub NumericUpDownRejectCount_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownRejectCount.ValueChanged
        IsAnyraidUnitValesHasBeenChanged()
    End Sub

#End Region

#Region "HostUnit Class"

    ''' <summary>
    ''' Same pattern as the RaidUnit check, applied to the SMART operation, SMART attribute, UDMA
    ''' and maximum host retry controls; the combo boxes are compared by SelectedIndex, so their
    ''' item order must match the stored numeric codes.
    ''' </summary>
    Public Sub IsAnyHostUnitValesHasBeenChanged()
        Dim Device As Byte
        If FormIsLoaded <> "YES" Then Return
        Device = ActiveDupliDisk
        If mySysInfo.Devices(Device).DupliInfo.Configuration.HostUnit.Valid <> "YES" Then Return
        If (CBHostSmartOperation.SelectedIndex <> mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.SmartOperation) Or _
        (CBHostSmartAttribute.SelectedIndex <> mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.SmartAtribute) Or _
        (CBHostUdmaSupport.SelectedIndex <> mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.UdmaSetting) Or _
        (NumericUpDownHostMaxRetry.Value <> mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.MaxHostRetryCommand) Then
            mySysInfo.Devices(Device).DupliInfo.Configuration.HostUnit.Save = True
            SaveConfigurationSetting.Visible = True
        Else
            mySysInfo.Devices(Device).DupliInfo.Configuration.HostUnit.Save = False
            SaveConfigurationSetting.Visible = False
        End If
    End Sub

#End Region

#Region "HostUnit"

    Private Sub CBHostSmartAttribute_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBHostSmartAttribute.SelectedIndexChanged
        IsAnyHostUnitValesHasBeenChanged()
    End Sub
    Private Sub CBHostSmartOperation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBHostSmartOperation.SelectedIndexChanged
        IsAnyHostUnitValesHasBeenChanged()
    End Sub
    Private Sub CBHostUdmaSupport_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBHostUdmaSupport.SelectedIndexChanged
        IsAnyHostUnitValesHasBeenChanged()
    End Sub

#End Region

#Region "Channels"
    ''' <summary>
    ''' Checks both channels against ChanelsInfo(0) and ChanelsInfo(1). The button is hidden first
    ''' and shown again if either channel differs. Channels.Save is only ever set to True here, so a
    ''' flag raised by an earlier edit stays set even after the values are put back.
    ''' </summary>
    Public Sub IsAnyChannelsValesHasBeenChanged()
        Dim Device As Byte
        If FormIsLoaded <> "YES" Then Return
        Device = ActiveDupliDisk
        If mySysInfo.Devices(Device).DupliInfo.Configuration.Channels.Valid <> "YES" Then Return
        SaveConfigurationSetting.Visible = False
        If (CBChannelAutoScan1.SelectedIndex <> mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(0).AutoScan) Or _
        (CBChannelInterrupt1.SelectedIndex <> mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(0).Interrupt) Or _
        (NumericChannelTimeOut1.Value <> mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(0).ChannelTimeOut) Or _
        (NumericChannelSoftErrorThreshold1.Value <> mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(0).SoftErrorThreshold) Or _
       (NumericChannelResponseTimeThreshold1.Value <> mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(0).ResponseTimeThreshold) _
        Then
            mySysInfo.Devices(Device).DupliInfo.Configuration.Channels.Save = True
            SaveConfigurationSetting.Visible = True
        End If
        ' The second channel is compared against the stored values converted with ToString, and
        ' the response time threshold by the control's Text, so these comparisons depend on VB's
        ' implicit conversion between strings and numbers.
        If (CBChannelAutoScan2.SelectedIndex <> mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(1).AutoScan) Or _
        (CBChannelInterrupt2.SelectedIndex <> mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(1).Interrupt) Or _
        (NumericChannelTimeOut2.Value <> mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(1).ChannelTimeOut.ToString) Or _
        (NumericChannelSoftErrorThreshold2.Value <> mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(1).SoftErrorThreshold.ToString) Or _
        (NumericChannelResponseTimeThreshold2.Text <> mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(1).ResponseTimeThreshold.ToString) _
        Then
            mySysInfo.Devices(Device).DupliInfo.Configuration.Channels.Save = True
            SaveConfigurationSetting.Visible = True
        End If
    End Sub

#End Region

#Region "Menu Handlers"

    '' THere are two groups clicks handlers one is for tray icon sub menus,
    '' and the other group part of the menu bar on top of the main program 
    '' window, the Tray icon sub menus are grouped together by tag, wich
    '' represent the raidure unit index that will be handle by this
    '' specific sub menu piece

    Public Sub mnuDupliLogsMenager_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The tray menu handlers receive a ToolStripMenuItem, and the _Tools variants below
        ' receive a MenuItem; in both, the Tag holds the device index that the command applies to.
        Dim MySender As ToolStripMenuItem

        sender.GetType()
        MySender = CType(sender, ToolStripMenuItem)

        ' Only selects the device; later handlers and checks that read ActiveDupliDisk then act on
        ' this unit.
        ActiveDupliDisk = CType(MySender.Tag, Integer)
    End Sub
    Public Sub mnuFactoryDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MySender As ToolStripMenuItem
        sender.GetType()
        MySender = CType(sender, ToolStripMenuItem)

        ' The device is made active before the reset, and RestoreFactorySetting addresses its
        ' first command to ActiveDupliDisk, so the order of these two lines matters.
        ActiveDupliDisk = CType(MySender.Tag, Integer)
        RestoreFactorySetting(ActiveDupliDisk, DD4_SetFactoryValues_Sub.AllSetting)

    End Sub
    Public Sub mnuFactoryDefault_Click_Tools(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MySender As MenuItem
        sender.GetType()
        MySender = CType(sender, MenuItem)

        ActiveDupliDisk = CType(MySender.Tag, Integer)
        RestoreFactorySetting(ActiveDupliDisk, DD4_SetFactoryValues_Sub.AllSetting)

    End Sub
    Public Sub mnuViewDeviceLogs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MySender As ToolStripMenuItem
        Dim Device As Byte
        Dim LogFile As String
        Dim LogStream As StreamWriter
        sender.GetType()
        MySender = CType(sender, ToolStripMenuItem)
        Device = CType(MySender.Tag, Byte)

        ' When no log exists yet, its folder and a file holding one timestamped "Log is empty"
        ' line are created, so Notepad always opens an existing file.
        LogFile = RebuilLogsFile(Device)
        If File.Exists(LogFile) = False Then
            If Directory.Exists(Path.GetDirectoryName(LogFile)) = False Then
                Directory.CreateDirectory(Path.GetDirectoryName(LogFile))
            End If
            LogStream = File.CreateText(LogFile)
            LogStream.WriteLine(Now & " - Log is empty")
            LogStream.Close()
        End If
        Process.Start("NotePad", LogFile)
    End Sub
    Public Sub mnuViewDeviceLogs_Click_Tools(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MySender As MenuItem
        Dim Device As Byte
        Dim LogFile As String
        Dim LogStream As StreamWriter
        sender.GetType()
        MySender = CType(sender, MenuItem)
        Device = CType(MySender.Tag, Byte)

        ' Same steps as the tray handler above, for the menu bar item.
        LogFile = RebuilLogsFile(Device)
        If File.Exists(LogFile) = False Then
            If Directory.Exists(Path.GetDirectoryName(LogFile)) = False Then
                Directory.CreateDirectory(Path.GetDirectoryName(LogFile))
            End If
            LogStream = File.CreateText(LogFile)
            LogStream.WriteLine(Now & " - Log is empty")
            LogStream.Close()
        End If
        Process.Start("NotePad", LogFile)
    End Sub
    Public Sub mnuClearDeviceLogs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MySender As ToolStripMenuItem
        Dim Device As Byte
        Dim LogFile As String
        sender.GetType()
        MySender = CType(sender, ToolStripMenuItem)

        Device = CType(MySender.Tag, Byte)
        ' ClearLogFile receives the same path that LogDeviceLogs writes to for this device.
        LogFile = RebuilLogsFile(Device)
        ClearLogFile(LogFile)
    End Sub
    Public Sub mnuClearDeviceLogs_Click_Tools(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MySender As MenuItem
        Dim Device As Byte
        Dim LogFile As String
        sender.GetType()
        MySender = CType(sender, MenuItem)
        Device = CType(MySender.Tag, Byte)
        LogFile = RebuilLogsFile(Device)
        ClearLogFile(LogFile)
    End Sub
    Public Sub mnuRetriveDeviceLogs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MySender As ToolStripMenuItem
        Dim Device As Byte
        Dim LogFile As String
        sender.GetType()
        MySender = CType(sender, ToolStripMenuItem)
        Device = CType(MySender.Tag, Byte)
        ' The log is opened only after GetRebuildErrorList returns, and unlike the view command,
        ' nothing here creates the file when it is missing.
        LogFile = RebuilLogsFile(Device)
        GetRebuildErrorList(Device)
        Process.Start("NotePad", LogFile)
    End Sub
    Public Sub mnuRetriveDeviceLogs_Click_Tools(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MySender As MenuItem
        Dim Device As Byte
        Dim LogFile As String
        sender.GetType()
        MySender = CType(sender, MenuItem)
        Device = CType(MySender.Tag, Byte)
        LogFile = RebuilLogsFile(Device)
        GetRebuildErrorList(Device)
        Process.Start("NotePad", LogFile)
    End Sub

#End Region

#Region "Log File Routine"

    ''' <summary>
    ''' Appends one line to the device's log file and creates the folder and the file when needed.
    ''' The text is prefixed with the current time and a tab when time is True. Any exception is
    ''' caught and reported through WriteToLog, so a failed log write never reaches the caller.
    ''' </summary>
    Public Sub LogDeviceLogs(ByVal Device As Byte, ByVal Text As String, ByVal time As Boolean)
        Dim LogFile As String
        Dim LogStream As StreamWriter
        Dim LogFileMetaData As FileInfo
        LogFile = RebuilLogsFile(Device)
        Try
            If File.Exists(LogFile) = False Then
                If Directory.Exists(Path.GetDirectoryName(LogFile)) = False Then
                    Directory.CreateDirectory(Path.GetDirectoryName(LogFile))
                End If
            End If
            If File.Exists(LogFile) = False Then
                LogStream = File.CreateText(LogFile)
                LogStream.Close()
            End If
            LogFileMetaData = New FileInfo(LogFile)
            ' Size cap: once the file is over 65536 bytes it is deleted, and AppendText below
            ' creates it again, so the next line starts a new log; a 70000-byte file is replaced
            ' by one holding only this line.
            If LogFileMetaData.Length > 65536 Then
                File.Delete(LogFile)
            End If
            LogStream = File.AppendText(LogFile)
            If time Then
                LogStream.WriteLine(Now & Chr(9) & Text)
            Else
                LogStream.WriteLine(Text)

            End If
            LogStream.Close()
        Catch exec As Exception
            WriteToLog(String.Format("Unable to access device {0} log file: " & exec.ToString, Device))
        End Try
    End Sub

    Public Sub ShouldWeClearTheLog(ByVal log As String)
    End Sub

#End Region

#Region "Configuration Menager"

    ''' <summary>
    ''' Asks the user to confirm, then sends the factory-values command with Setting as the
    ''' subcommand. On success it reads the configuration buffer back and refreshes the form.
    ''' Answering No, or a nonzero status from the first command, leaves the configuration and the
    ''' form unchanged.
    ''' </summary>
    Public Sub RestoreFactorySetting(ByVal Device As Byte, ByVal Setting As Byte)
        Dim Status As Integer
        Dim Result As Windows.Forms.DialogResult
        Result = EzbMsgBox("Continue with factory default setting?", frmEzbMsgBox.EzbMsgBoxButtons.YesNo, "Factory Setting")
        If Result = DialogResult.No Then
            Return
        End If
        Status = SendDD4Command(Chr(0), ActiveDupliDisk, DD4_Commands.DD4_SetFactoryValues, Setting, mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(0))
        If Status = 0 Then
            EzbMsgBox("Factory Default setting restored successfully.", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Configuration Setting")
            ' A failed read-back skips the validity check but still reloads the form from the
            ' existing buffer. A read that succeeds with an invalid buffer exits before any Valid
            ' flag is cleared.
            Status = SendDD4Command(Chr(0), Device, DD4_Commands.DD4_ReadBuffers, DD4_ReadBuffers_Sub.Configuration, mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(0))
            If Status = 0 Then
                If IsConfigurationBufferValid(Device) = False Then
                    Exit Sub
                End If
            End If
            '' clear configuration valid bit, form should be updated from now
            mySysInfo.Devices(Device).DupliInfo.Configuration.RaidUnit.Valid = "NO"
            mySysInfo.Devices(Device).DupliInfo.Configuration.HostUnit.Valid = "NO"
            mySysInfo.Devices(Device).DupliInfo.Configuration.Start.Valid = "NO"
            mySysInfo.Devices(Device).DupliInfo.Configuration.Buzzer.Valid = "NO"
            mySysInfo.Devices(Device).DupliInfo.Configuration.Duplicator.Valid = "NO"
            UpdateStartupOptions(Device)
            UpdateGeneralInfo(Device)
            LoadStartupValues()
            LoadBuzzerValues()
            LoadHostUnitValues()
            LoadRaidUnitValues()
            LoadChannelsValues()
            LoadDuplicatorSettingValues()
        Else
            EzbMsgBox("Setting Factrory Default Setting Failed.", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Configuration Setting")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Converts a protocol code to its enum name with underscores turned into spaces, so
    ''' ATAPI_Buffer becomes "ATAPI Buffer"; a code with no matching member gives its number as
    ''' text.
    ''' </summary>
    Public Function GetTransferProtocol(ByVal Value As Byte) As String
        Return CType(Value, DD4ProtocolTransfer).ToString.Replace("_", " ")
    End Function
#End Region

#Region "Email utility"

    Public Sub IsThereIsANeedForEmail(ByVal Device As Byte)
        If EmailConfigurationState() = False Then Return
    End Sub

#End Region
#Region "DD4 Command Send Function"

    ''' <summary>
    ''' Records the command in mySysInfo.Logging.LastCommand, then dispatches it by the device's
    ''' DD4TransferProtocol. Buffer is passed ByRef, so callers pass the first element of a buffer
    ''' such as ConfigurationBuffer(0). A return of 0 means success, and any other value is logged
    ''' through LogLastCommand.
    ''' </summary>
    Public Function SendDD4Command(ByVal Volume As Char, ByVal Device As Byte, ByVal CommandCode As Byte, ByVal SubCommandCode As Byte, ByRef Buffer As Byte) As Integer
        ' bytes(512) has 513 elements; 512 of them are exchanged with Buffer through CopyBuffer.
        Dim bytes(512) As Byte
        Dim ReturnStatus As Integer
        CopyBuffer(bytes(0), Buffer, 512)

        mySysInfo.Logging.LastCommand.Volume = Volume
        mySysInfo.Logging.LastCommand.Device = Device
        mySysInfo.Logging.LastCommand.Command = CommandCode
        mySysInfo.Logging.LastCommand.SubCommand = SubCommandCode
        mySysInfo.Logging.LastCommand.Protocol = mySysInfo.Devices(Device).DD4TransferProtocol
        ' The ATAPI, ATA and file transfer protocols all take the same SendNew_DD4Command path,
        ' with the caller's buffer and the firmware upgrade progress callback. A protocol value
        ' with no case leaves ReturnStatus at its default of 0, so the command counts as
        ' successful and is not logged.
        Select Case mySysInfo.Devices(Device).DD4TransferProtocol
            Case DD4ProtocolTransfer.ATAPI_Buffer
                ReturnStatus = SendNew_DD4Command(Volume, Device, CommandCode, SubCommandCode, AddressOf UpdateFirmwareUpgradeProgress, Buffer)
            Case DD4ProtocolTransfer.ATA_Buffer
                ReturnStatus = SendNew_DD4Command(Volume, Device, CommandCode, SubCommandCode, AddressOf UpdateFirmwareUpgradeProgress, Buffer)
            Case DD4ProtocolTransfer.File_Transfer
                ReturnStatus = SendNew_DD4Command(Volume, Device, CommandCode, SubCommandCode, AddressOf UpdateFirmwareUpgradeProgress, Buffer)
            Case DD4ProtocolTransfer.Serial_Port
                ReturnStatus = ProcessDD4SerialCommand(Device, CommandCode, SubCommandCode, bytes)
                ' The serial path works on the local copy, so its result is copied back into the
                ' caller's buffer afterward.
                CopyBuffer(Buffer, bytes(0), 512)
        End Select

        mySysInfo.Logging.LastCommand.Status = ReturnStatus

        If ReturnStatus <> 0 Then
            LogLastCommand()
        End If
        Return ReturnStatus
    End Function

    ''' <summary>
    ''' Writes the command stored in mySysInfo.Logging.LastCommand to the general log as two lines:
    ''' a timestamped failure notice, then the device, protocol, command and subcommand numbers with
    ''' the status text from GetDD4ErrorType. The values come from the most recent SendDD4Command
    ''' call.
    ''' </summary>
    Public Sub LogLastCommand()
        Dim Volume As Char
        Dim Device As Byte
        Dim Command As Byte
        Dim SubCommand As Byte
        Dim FunctionDescription As String
        Dim Protocol As Byte
        Dim Status As String

        Volume = mySysInfo.Logging.LastCommand.Volume
        Device = mySysInfo.Logging.LastCommand.Device
        Command = mySysInfo.Logging.LastCommand.Command
        SubCommand = mySysInfo.Logging.LastCommand.SubCommand
        Protocol = mySysInfo.Logging.LastCommand.Protocol
        Status = GetDD4ErrorType(mySysInfo.Logging.LastCommand.Status)

        FunctionDescription = String.Format("Device -> {0} Protocol -> {1} Function -> {2}  Sub Function -> {3} Status -> {4}", Device, Protocol, Command, SubCommand, Status)
        WriteToLog(Now & " Utility Command failure")
        WriteToLog(FunctionDescription)
    End Sub

#End Region

    ''' <summary>
    ''' The host retry count belongs to the HostUnit group, so its change goes through the HostUnit
    ''' check.
    ''' </summary>
    Private Sub NumericUpDownHostMaxRetry_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownHostMaxRetry.ValueChanged
        IsAnyHostUnitValesHasBeenChanged()
    End Sub

    ''' <summary>
    ''' Every control of either channel goes through the same check, which always compares both
    ''' channels.
    ''' </summary>
    Private Sub CBChannelAutoScan1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBChannelAutoScan1.SelectedIndexChanged
        IsAnyChannelsValesHasBeenChanged()
    End Sub

    Private Sub CBChannelAutoScan2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBChannelAutoScan2.SelectedIndexChanged
        IsAnyChannelsValesHasBeenChanged()
    End Sub

    Private Sub CBChannelInterrupt1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBChannelInterrupt1.SelectedIndexChanged
        IsAnyChannelsValesHasBeenChanged()
    End Sub

    Private Sub CBChannelInterrupt2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBChannelInterrupt2.SelectedIndexChanged
        IsAnyChannelsValesHasBeenChanged()
    End Sub

    Private Sub NumericChannelResponseTimeThreshold1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericChannelResponseTimeThreshold1.ValueChanged
        IsAnyChannelsValesHasBeenChanged()
    End Sub

    Private Sub NumericChannelResponseTimeThreshold2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericChannelResponseTimeThreshold2.ValueChanged
        IsAnyChannelsValesHasBeenChanged()
    End Sub

    Private Sub NumericChannelSoftErrorThreshold1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericChannelSoftErrorThreshold1.ValueChanged
        IsAnyChannelsValesHasBeenChanged()
    End Sub

    Private Sub NumericChannelTimeOut1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericChannelTimeOut1.ValueChanged
        IsAnyChannelsValesHasBeenChanged()
    End Sub

    Private Sub NumericChannelTimeOut2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericChannelTimeOut2.ValueChanged
        IsAnyChannelsValesHasBeenChanged()
    End Sub

#Region "Drag and Drop and Others"

    ''' <summary>
    ''' Draws the control into a bitmap and shows it in _DragControlCopy at half opacity (AlphaLevel
    ''' 127), centered on the cursor. The copy's Tag holds the original control for
    ''' IsDragAndDropOperation. DoDragDrop does not return until the drag ends, so the timer runs
    ''' exactly for the length of the drag and the copy is removed afterward.
    ''' </summary>
    Public Sub DragControl(ByRef ctrl As Control)
        Dim bmp As New Bitmap(ctrl.Width, ctrl.Height)
        Dim location As Point
        ctrl.DrawToBitmap(bmp, New Rectangle(0, 0, ctrl.Width, ctrl.Height))
        _DragControlCopy.AllowDrop = True
        _DragControlCopy.BackColor = Color.White
        ' The previous snapshot is disposed before it is replaced, so repeated drags do not keep
        ' old bitmaps alive.
        If _DragControlCopy.Image IsNot Nothing Then _DragControlCopy.Image.Dispose()
        _DragControlCopy.Image = bmp
        _DragControlCopy.Size = bmp.Size
        _DragControlCopy.Tag = ctrl
        location = Me.PointToClient(Cursor.Position)
        ' Width / 2 is floating division, and the result is converted back to an Integer
        ' coordinate; with a width of 75 and a cursor X of 200, 200 - 37.5 = 162.5, which rounds
        ' to 162.
        location.X = location.X - _DragControlCopy.Width / 2
        location.Y = location.Y - _DragControlCopy.Height / 2
        _DragControlCopy.Location = location
        _DragControlCopy.Appearance.AlphaLevel = 127
        Me.Controls.Add(_DragControlCopy)
        _DragControlCopy.BringToFront()
        DraggingTimer.Start()
        ctrl.DoDragDrop(ctrl, DragDropEffects.Move)
        DraggingTimer.Stop()
        Me.Controls.Remove(_DragControlCopy)
    End Sub

    ''' <summary>
    ''' Returns True, with the dragged control and the copy's location in the ByRef arguments, when
    ''' the copy is within 20 pixels of where it would sit centered on the cursor now. For a copy at
    ''' (100,100) and a centered position of (90,95), the differences 10 and 5 pass. Tag is cleared
    ''' on every path, so a drag is reported at most once. With no return type declared, the Boolean
    ''' is returned as Object.
    ''' </summary>
    Public Function IsDragAndDropOperation(ByRef draggedControlReference As Control, ByRef location As Point)
        Dim savedLocation As Point
        If Not _DragControlCopy.Tag Is Nothing Then
            savedLocation = Me.PointToClient(Cursor.Position)
            savedLocation.X = savedLocation.X - _DragControlCopy.Width / 2
            savedLocation.Y = savedLocation.Y - _DragControlCopy.Height / 2
            Dim currentLocation As Point = _DragControlCopy.Location
            If ((currentLocation.X - savedLocation.X) <= 20) AndAlso ((_DragControlCopy.Location.Y - savedLocation.Y) <= 20) Then
                draggedControlReference = _DragControlCopy.Tag
                _DragControlCopy.Tag = Nothing
                location = _DragControlCopy.Location
                Return True
            End If
            _DragControlCopy.Tag = Nothing
        End If
        Return False
    End Function

    Private Sub DragControlCopy_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles _DragControlCopy.DragEnter
        ' The copy sits under the cursor, so drag events land on it; accepting Move here lets the
        ' drop take place on top of it.
        e.Effect = Windows.Forms.DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Keeps the copy centered on the cursor on each tick while DoDragDrop is running, using the
    ''' same centering as DragControl.
    ''' </summary>
    Private Sub DraggingTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DraggingTimer.Tick
        Dim location As Point = Me.PointToClient(Cursor.Position)
        location.X = location.X - _DragControlCopy.Width / 2
        location.Y = location.Y - _DragControlCopy.Height / 2
        _DragControlCopy.Location = location
    End Sub

#End Region

End Class
