' Builds and runs the on-screen view of each duplicator unit on the main form. Each unit gets a
' panel holding the unit picture, one button per channel, a rebuild progress bar and a hidden
' direction picture, all copied from hidden designer template controls. References to these
' controls are stored in the device's DupliDisk record in mySysInfo, and the device number is
' carried in control Tags, so later clicks and timer ticks can find both the device and its
' controls. A per-device timer polls the unit through SendDD4Command, reads its array buffer, and
' updates progress, remaining time and menus, showing a result box when a rebuild ends. Clicking
' the unit picture makes it the active device and opens either the progress view or the
' configuration view, depending on whether a rebuild is running.
Imports SwkClientServices2005
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinProgressBar

Imports System.Math

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one duplicator unit's panel and records every child control in
    ''' mySysInfo.Devices(Device).DupliInfo.DupliDisk, so ticks and clicks can reach them by device
    ''' number. Sizes, positions and appearances come from the templates PanelDupli, Picture_Dupli
    ''' and UltraProgressRebuild. The panel joins PanelDupliDisks only near the end. An exception
    ''' before that point is logged and leaves the panel off screen, while any references stored
    ''' before the failure stay in the device record.
    ''' </summary>
    Private Sub LoadDuplicatorDevice(ByVal Device As Byte)
        Dim Panel As New Panel
        Dim PictureBox As New PictureBox
        Dim Direction As New PictureBox
        Dim DD2 As New PictureBox
        Dim DD3 As New PictureBox
        Dim SyncMod As New PictureBox
        Dim PBProgress As New UltraProgressBar
        Dim ProgressTimer As New Timer
        Try
            ' Appending the number, e.g. "Device3", gives each unit's panel its own name inside
            ' PanelDupliDisks.
            Panel.Name = "Device" & Device
            Panel.Cursor = Cursors.Default
            Panel.Size = PanelDupli.Size
            Panel.BackColor = Color.Transparent
            Panel.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
            Panel.BackColor = Me.PanelDupli.BackColor

            '-- Duplicator Picture Box
            '-- ---------------------
            PictureBox.Size = Picture_Dupli.Size
            PictureBox.Location = Picture_Dupli.Location
            PictureBox.BackColor = Color.Transparent
            ' Duplicator_MouseClick reads this Tag to set ActiveDupliDisk.
            PictureBox.Tag = Device
            PictureBox.Name = "zzzzzzzzz"
            PictureBox.Cursor = Cursors.Hand
            PictureBox.SizeMode = PictureBoxSizeMode.StretchImage
            ' Kept in the device record so mnuOpenClose_Click can later swap this picture's image.
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Dupli = PictureBox
            Panel.Controls.Add(PictureBox)
            '-- ---------------------

            For i As Integer = 1 To mySysInfo.Devices(Device).DupliInfo.MaxChennels
                AddNewChannel(Device, i - 1, Panel, "Duplicator")
            Next
            '-- Start Direction 
            '-- ---------------------
            PBProgress.Appearance = UltraProgressRebuild.Appearance.Clone
            PBProgress.FillAppearance = UltraProgressRebuild.FillAppearance.Clone
            PBProgress.UseOsThemes = Infragistics.Win.DefaultableBoolean.Default
            PBProgress.Size = UltraProgressRebuild.Size
            PBProgress.Location = UltraProgressRebuild.Location
            PBProgress.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous
            PBProgress.BorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded1Etched
            ' The bar is shown only while a rebuild runs. If one is already running at load time,
            ' the rebuild pointers are refreshed first, so the bar starts at the current percent
            ' rather than zero.
            PBProgress.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
            PBProgress.Value = 0
            If mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress Then
                UpdateRebuildTaskPointers(Device)
                PBProgress.Value = mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent

            End If

            PBProgress.Name = "Progress Bar"
            Panel.Controls.Add(PBProgress)
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliDisk = Panel
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBar = PBProgress
            ' Holds the control count right after the bar is added: the picture, every channel
            ' button and the bar. With two channels this is 4.
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBarIndex = Panel.Controls.Count

            Direction.Visible = False
            Panel.Controls.Add(Direction)
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliDisk = Panel
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction = Direction
            '-- End Direction 


            ProgressTimer.Enabled = True
            ProgressTimer.Interval = 1000
            ' The tick handler finds its device through a chain: the timer Tag gives the panel,
            ' and the panel Tag set below gives the device number.
            ProgressTimer.Tag = Panel
            AddHandler ProgressTimer.Tick, AddressOf Me.DuplicatorTimer_Tick
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer = ProgressTimer

            '-- Get Duplicator Picture
            PictureBox.Image = GetDupliDiskImage(Device)

            Panel.Tag = Device
            ' Each unit picture gets its own menu tagged with the device number, which
            ' DuplicatorContextMenu_Openning reads to fill the menu for that unit.
            PictureBox.ContextMenuStrip = New ContextMenuStrip
            PictureBox.ContextMenuStrip.Tag = Device

            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DuplicontextMenu = PictureBox.ContextMenuStrip
            AddHandler PictureBox.ContextMenuStrip.Opening, New System.ComponentModel.CancelEventHandler(AddressOf Me.DuplicatorContextMenu_Openning)
            AddHandler PictureBox.MouseDown, New MouseEventHandler(AddressOf Me.Duplicator_MouseDown)
            AddHandler PictureBox.MouseEnter, New System.EventHandler(AddressOf Me.Duplicator_MouseEnter)
            AddHandler PictureBox.MouseLeave, New System.EventHandler(AddressOf Me.Duplicator_MouseLeave)
            AddHandler PictureBox.MouseClick, New MouseEventHandler(AddressOf Me.Duplicator_MouseClick)

            ' The tooltip has two lines: the unit type, then "Serial Number", a tab, "- " and the
            ' serial.
            Dim ToolTip As String = mySysInfo.Devices(Device).DupliInfo.DupliType & vbCrLf & _
                                    "Serial Number" & vbTab & "- " & mySysInfo.Devices(Device).DupliInfo.Serial_Number
            SetToolTip(PictureBox, ToolTip)

            Panel.Visible = True
            Me.PanelDupliDisks.Controls.Add(Panel)

            IsThereIsANeedForEmail(Device)

            WriteToLog("Adding Duplicator Device at  - " & Now)
        Catch ex As Exception
            WriteToLog("Error adding button for disk drive: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the panel the same way as LoadDuplicatorDevice, with two differences. Channels use
    ''' the "EzCopy" layout in AddNewChannel, and the timer starts disabled and is wired to
    ''' EzCopyTimer_Tick instead of DuplicatorTimer_Tick.
    ''' </summary>
    Private Sub LoadDEzCopyDevice(ByVal Device As Byte)
        Dim Panel As New Panel
        Dim PictureBox As New PictureBox
        Dim Direction As New PictureBox
        Dim DD2 As New PictureBox
        Dim DD3 As New PictureBox
        Dim SyncMod As New PictureBox
        Dim PBProgress As New UltraProgressBar
        Dim ProgressTimer As New Timer
        Try
            Panel.Name = "Device" & Device
            Panel.Cursor = Cursors.Default
            Panel.Size = PanelDupli.Size
            Panel.BackColor = Color.Transparent
            Panel.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
            Panel.BackColor = Me.PanelDupli.BackColor

            '-- Duplicator Picture Box
            '-- ---------------------
            PictureBox.Size = Picture_Dupli.Size
            PictureBox.Location = Picture_Dupli.Location
            PictureBox.BackColor = Color.Transparent
            PictureBox.Tag = Device
            PictureBox.Name = "zzzzzzzzz"
            PictureBox.Cursor = Cursors.Hand
            PictureBox.SizeMode = PictureBoxSizeMode.StretchImage
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Dupli = PictureBox
            Panel.Controls.Add(PictureBox)
            '-- ---------------------

            For i As Integer = 1 To mySysInfo.Devices(Device).DupliInfo.MaxChennels
                ' In the "EzCopy" layout, channel 0 sits on PriDisk and every later channel sits
                ' on MirDisk.
                AddNewChannel(Device, i - 1, Panel, "EzCopy")
            Next
            '-- Start Direction 
            '-- ---------------------
            PBProgress.Appearance = UltraProgressRebuild.Appearance.Clone
            PBProgress.FillAppearance = UltraProgressRebuild.FillAppearance.Clone
            PBProgress.UseOsThemes = Infragistics.Win.DefaultableBoolean.Default
            PBProgress.Size = UltraProgressRebuild.Size
            PBProgress.Location = UltraProgressRebuild.Location
            PBProgress.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous
            PBProgress.BorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded1Etched
            PBProgress.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
            PBProgress.Value = 0
            If mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress Then
                UpdateRebuildTaskPointers(Device)
                PBProgress.Value = mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent

            End If

            PBProgress.Name = "Progress Bar"
            Panel.Controls.Add(PBProgress)
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliDisk = Panel
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBar = PBProgress
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBarIndex = Panel.Controls.Count

            Direction.Visible = False
            Panel.Controls.Add(Direction)
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliDisk = Panel
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction = Direction
            '-- End Direction 


            ProgressTimer.Enabled = False
            ProgressTimer.Interval = 1000
            ProgressTimer.Tag = Panel
            AddHandler ProgressTimer.Tick, AddressOf Me.EzCopyTimer_Tick
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer = ProgressTimer

            '-- Get Duplicator Picture
            PictureBox.Image = GetDupliDiskImage(Device)

            Panel.Tag = Device
            PictureBox.ContextMenuStrip = New ContextMenuStrip
            PictureBox.ContextMenuStrip.Tag = Device

            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DuplicontextMenu = PictureBox.ContextMenuStrip
            AddHandler PictureBox.ContextMenuStrip.Opening, New System.ComponentModel.CancelEventHandler(AddressOf Me.DuplicatorContextMenu_Openning)
            AddHandler PictureBox.MouseDown, New MouseEventHandler(AddressOf Me.Duplicator_MouseDown)
            AddHandler PictureBox.MouseEnter, New System.EventHandler(AddressOf Me.Duplicator_MouseEnter)
            AddHandler PictureBox.MouseLeave, New System.EventHandler(AddressOf Me.Duplicator_MouseLeave)
            AddHandler PictureBox.MouseClick, New MouseEventHandler(AddressOf Me.Duplicator_MouseClick)

            Dim ToolTip As String = mySysInfo.Devices(Device).DupliInfo.DupliType & vbCrLf & _
                                    "Serial Number" & vbTab & "- " & mySysInfo.Devices(Device).DupliInfo.Serial_Number
            SetToolTip(PictureBox, ToolTip)

            Panel.Visible = True
            Me.PanelDupliDisks.Controls.Add(Panel)

            IsThereIsANeedForEmail(Device)

            WriteToLog("Adding Duplicator Device at  - " & Now)
        Catch ex As Exception
            WriteToLog("Error adding button for disk drive: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Creates one channel button, places it according to the product, gives it a context menu
    ''' tagged with the device, and stores it in DupliDisk.Channels(Channel), so other code can
    ''' reach it by device and zero-based channel.
    ''' </summary>
    Public Sub AddNewChannel(ByVal Device As Byte, ByVal Channel As Byte, ByVal DupliDisk As Panel, ByVal Product As String)
        Dim ChannelButton As New UltraButton
        ' The template appearance is cloned, so the image assigned below changes only this button
        ' and not btnSourceDisk.
        ChannelButton.Appearance = btnSourceDisk.Appearance.Clone
        Dim ToolTip As String

        ChannelButton.Size = New Size(60, 70)
        ChannelButton.UseOsThemes = Infragistics.Win.DefaultableBoolean.False
        ChannelButton.ButtonStyle = CType(20, Infragistics.Win.UIElementButtonStyle)

        Select Case Product
            Case "Duplicator"
                ' Duplicator channels sit in one row starting at PriDisk, each shifted by
                ' PriDisk's width. With PriDisk.Left = 10 and Width = 60, channel 2 lands at Left
                ' 130. A Product matching neither case leaves the button at its default location.
                ChannelButton.Left = PriDisk.Left + Channel * PriDisk.Width
                ChannelButton.Top = PriDisk.Top
            Case "EzCopy"
                ' There are only two positions, so every channel above 0 shares MirDisk's
                ' location.
                If Channel = 0 Then
                    ChannelButton.Location = PriDisk.Location
                Else
                    ChannelButton.Location = MirDisk.Location
                End If
        End Select

        ChannelButton.BackColor = Color.Transparent
        ChannelButton.Appearance.Image = My.Resources.copy_disk64x53
        ChannelButton.Font = New Font("Verdana", 10.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        ChannelButton.Cursor = Cursors.Hand
        ChannelButton.ImageSize = AppResources.Images.SystemDrive.Size
        ChannelButton.ContextMenuStrip = New ContextMenuStrip
        ChannelButton.ContextMenuStrip.Tag = Device
        AddHandler ChannelButton.ContextMenuStrip.Opening, New System.ComponentModel.CancelEventHandler(AddressOf Me.PrimaryChanel_Openning)
        DupliDisk.Controls.Add(ChannelButton)

        ' The tooltip counts channels from one, so channel 0 reads "Channel - (1)", followed by
        ' the model number and the capacity text from GetDiskCapacity.
        ToolTip = "Channel - (" & (Channel + 1) & ") " & vbCrLf & _
                  mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).Model_Number & _
                  GetDiskCapacity(Device, Channel)
        SetToolTip(ChannelButton, ToolTip)

        ' DupliDisk.Channels must already have a slot at this zero-based index, since the button
        ' is stored by direct assignment.
        mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(Channel) = ChannelButton
    End Sub
    ''' <summary>
    ''' Paired with Duplicator_MouseEnter: leaving the unit picture restores the border that
    ''' entering had hot-tracked.
    ''' </summary>
    Private Sub Duplicator_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ResetDupliDiskControlBorder(sender)
    End Sub
    Private Sub Duplicator_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub Duplicator_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        HotTrackDupliDiskControlBorder(sender)
    End Sub
    ''' <summary>
    ''' Any button other than the right one makes the clicked unit active. A right click returns at
    ''' once and is left to the picture's context menu.
    ''' </summary>
    Private Sub Duplicator_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Exit Sub
        Else
            Dim ctrl As System.Type = sender.GetType()
            Dim Device As Byte

            Dim myPictureBox As PictureBox = sender

            ' DuplicatorTimer_Tick compares each device against ActiveDupliDisk to decide whether
            ' to push progress and option states to the shared screen controls.
            ActiveDupliDisk = myPictureBox.Tag
            Device = ActiveDupliDisk

            uxplbarNavigationBarGroup(True)
            Me.uxplbarNavigationBar.Enabled = True
            ' The unit is polled first because this call may set RebuildIsInProgress, and every
            ' decision below reads that flag.
            AreWeInDuplicationPhase(Device)

            ' The main menu stays usable only when no rebuild is running on this unit.
            EnableDisableMainMenu(Not mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress)
            ' The tabs are filled from the clicked unit: a tab that stays selected raises no tab
            ' change.
            mySysInfo.Devices(Device).DupliInfo.Configuration.Duplicator.Valid = "NO"
            LoadGeneralTabValues(Device)
            LoadDuplicatorSettingValues()
            ' A running rebuild leads to the progress view under the group relabelled "Duplicate";
            ' otherwise the configuration panel opens.
            If mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress Then
                ShowRDuplicationProgress(Device)
                LoadDuplicatorPanel()
            Else
                LoadConfigurationPanl()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the unit's array buffer and sets RebuildIsInProgress to True when the unit reports a
    ''' rebuild in progress. The method only ever sets the flag and never clears it. When the flag
    ''' is already set, the read command is still sent, but the method returns right after it.
    ''' </summary>
    Private Sub AreWeInDuplicationPhase(ByVal Device As Byte)
        Dim CommandState As Integer
        Dim Volume As Char = ControlChars.NullChar

        CommandState = SendDD4Command(Volume, Device, _
                                        DD4_Commands.DD4_ReadBuffers, DD4_ReadBuffers_Sub.ArrayBuffer, _
                                        mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(0))
        If mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress Then
            Exit Sub
        End If

        ' Only a zero result with a valid buffer goes on to read the buffer below.
        Select Case CommandState
            Case 0
                If Not IsArrayBufferValid(Device) Then
                    Exit Sub
                End If
            Case Else
                Exit Sub
        End Select

        UpdateGeneralArrayData(Device)
        Dim Rebuildphase As Byte = mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitStatus

        ' Any status other than RebuildInProgress leaves the flag as it was.
        Select Case Rebuildphase
            Case Rebuild.RebuildInProgress
                mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = True
        End Select
    End Sub
    ''' <summary>
    ''' Fills the shared mySysInfo.ProgressBarInfo. The header names the copy type from
    ''' GetTypeOfCopy. A "(Full)" copy shows the array's LogicalCapacity as the footer, and any
    ''' other type shows the partition currently being rebuilt. Percent is copied from
    ''' Rebuild.Pecent.
    ''' </summary>
    Public Sub ShowRDuplicationProgress(ByVal Device As Byte)

        mySysInfo.ProgressBarInfo.User = "Duplicating"
        mySysInfo.ProgressBarInfo.Header = "Rebuilding Mirror drive progress...." & _
                                           GetTypeOfCopy(Device)
        If GetTypeOfCopy(Device) = "(Full)" Then
            mySysInfo.ProgressBarInfo.Footer = "Total Disk Capacity To Copy...." & _
                                            mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalCapacity
        Else
            mySysInfo.ProgressBarInfo.Footer = GetCurrentRebuildPartition(Device)
        End If
        mySysInfo.ProgressBarInfo.Percent = mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent

    End Sub
    Public Sub EzCopyTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    ''' <summary>
    ''' Polls one unit per tick. A failed read changes nothing, and an invalid buffer stops the
    ''' polling. Otherwise the array data is refreshed and RebuildUnitStatus decides the work. In
    ''' stand-by, the timer either keeps polling or, if a rebuild had been running, reports how it
    ''' ended. A pending status hands off to RebuildisPennding. A running rebuild refreshes the bar
    ''' and the time-left estimate.
    ''' </summary>
    Public Sub DuplicatorTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim MyTimer As Timer = sender
        Dim Volume As Char = ControlChars.NullChar
        Dim CmdState As Integer
        Dim RebuildStatString As String = ""
        Dim MyPanel As Panel = MyTimer.Tag
        ' The device number comes from timer Tag, then panel, then panel Tag, as set in
        ' LoadDuplicatorDevice.
        Dim Device As Byte = MyPanel.Tag
        Dim PBProgress As UltraProgressBar
        Dim PBProgressIndex As Integer

        ' Only the first tick follows the one-second start; every tick after it comes at five
        ' seconds.
        MyTimer.Interval = 5000
        PBProgress = mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBar
        PBProgressIndex = mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBarIndex

        ' Only the active device's sensitive configuration options follow its rebuild state; ticks
        ' for other units leave them alone.
        If Device = ActiveDupliDisk Then
            EnableDisableSensetiveConfigurationOptions(Device, Not mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress)
        End If

        CmdState = SendDD4Command(Volume, Device, _
                                     DD4_Commands.DD4_ReadBuffers, DD4_ReadBuffers_Sub.ArrayBuffer, _
                                       mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(0))

        ' A nonzero result skips the whole body and leaves the timer enabled, so the next tick
        ' simply tries again.
        If CmdState = 0 Then

            ' With an invalid buffer the timer is switched off and this device is no longer polled
            ' until something enables it again.
            If Not IsArrayBufferValid(Device) Then
                MyTimer.Enabled = False
                Exit Sub
            End If

            ' The timer stays off while this tick runs, so modal boxes shown below, which keep
            ' messages flowing, cannot start another tick of the same timer. Each path that should
            ' keep polling turns it back on.
            MyTimer.Enabled = False


            UpdateGeneralArrayData(Device)

            ' A cancel request ends the rebuild state locally, hides the bar and the direction
            ' picture, and resumes polling. DupliTimer is this same timer, stored at load.
            If mySysInfo.Devices(Device).DupliInfo.Rebuild.CancelRequest = "YES" Then
                mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = False

                PBProgress.Visible = False
                mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction.Visible = False
                mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True
                Exit Sub
            End If

            Select Case mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitStatus

                '-- Stand By
                Case Rebuild.IdealMode

                    ' In stand-by with no rebuild recorded, nothing has changed, so polling
                    ' resumes. If the flag is still set, a rebuild has just ended: the flag is
                    ' cleared, the menu is re-enabled, and the sub-status picks the message.
                    If Not mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress Then
                        MyTimer.Enabled = True
                    Else
                        EnableDisableMainMenu(True)

                        mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = False
                        ' This is the default text. Sub-statuses without their own text, such as
                        ' CompletedDueToRAM1Error and CompletedDueToRAM2Error whose cases are
                        ' empty, or codes not listed at all, reach the result box as "Sub Status -
                        ' " followed by the code.
                        RebuildStatString = "Sub Status - " & _
                                            mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitSubStatus

                        Select Case mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitSubStatus
                            '-- Completed succesfully
                            Case ReBuildSubStatus.Completed
                                'set last rebuild error list
                                GetRebuildErrorList(Device)
                                ' Passes 5 as the seconds value for the "{0}" notice, with OK as
                                ' both the button and the default result.
                                EzbMsgBox("Rebuild process completed succesfully.", _
                                                     "This window closes automatically in {0} seconds...", _
                                                    5, frmEzbMsgBox.EzbMsgBoxResult.OK, _
                                                    frmEzbMsgBox.EzbMsgBoxButtons.OK, Nothing)

                                PBProgress.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
                                mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True
                                LoadHomePanel()
                                Exit Sub

                            Case ReBuildSubStatus.CompletedButSectorsBad
                                'set last rebuild error list
                                GetRebuildErrorList(Device)
                                EzbMsgBox("Rebuild process completed succesfully.", MessageBoxButtons.OKCancel, Nothing)
                                PBProgress.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
                                mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True

                                LoadHomePanel()
                                Exit Sub
                            Case ReBuildSubStatus.AbortedWithErrors
                                RebuildStatString = "Rebuild process completed with errors."
                                'set last rebuild error list
                                GetRebuildErrorList(Device)
                            Case ReBuildSubStatus.CompletedDueToRAM1Error
                            Case ReBuildSubStatus.CompletedDueToRAM2Error

                            Case ReBuildSubStatus.CompletedDueToRAM3Error
                                RebuildStatString = "Rebuild process paused by user request."

                            Case ReBuildSubStatus.CompletedDueTo2ndLogicalevel
                                RebuildStatString = "Target drive must be larger ot equal to the source drive."

                            ' An aborted rebuild only updates the bar's visibility and returns. It
                            ' shows no message and no home panel, and it does not re-enable the
                            ' timer, so polling of this device stops here.
                            Case ReBuildSubStatus.Aborted
                                PBProgress.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
                                Exit Sub
                        End Select

                        PBProgress.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
                        ' Kept off while the result box is open and DD4_BuzzerControl is sent. It is
                        ' re-enabled afterwards.
                        mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = False

                        Dim MsGBoxAnswer As DialogResult = EzbMsgBox(RebuildStatString, _
                                                                    MessageBoxButtons.OK, _
                                                                    "Rebuild")

                        ' After the result box is dismissed, a DD4_BuzzerControl command with
                        ' sub-code 0 is sent to the unit before polling resumes and the home panel
                        ' loads.
                        CmdState = SendDD4Command(Volume, Device, _
                                                    DD4_Commands.DD4_BuzzerControl, 0, _
                                                    mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(0))
                        mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True

                        LoadHomePanel()
                        Exit Sub
                    End If


                ' Duplication is pennding
                Case Rebuild.RebuildIsPennding
                    ' For a pending rebuild the main menu is locked and the work goes to
                    ' RebuildisPennding. The timer is re-enabled after the Select.
                    EnableDisableMainMenu(False)

                    RebuildisPennding(Device)

                '-- Duplication is running
                Case Rebuild.RebuildInProgress
                    ' For a running rebuild the main menu is locked, the form's direction
                    ' indicator is shown, and the rebuild buffer is read with DD4_RebuildChannel.
                    EnableDisableMainMenu(False)

                    PBRebuildDirection.Visible = True
                    CmdState = SendDD4Command(Volume, Device, _
                                                DD4_Commands.DD4_RebuildChannel, 15, _
                                                mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(0))
                    ' Only a successful read updates the bar. Either way, RebuildIsInProgress is
                    ' set True below, so a later stand-by status is treated as the end of this
                    ' rebuild.
                    If CmdState = 0 Then
                        UpdateRebuildTaskPointers(Device)
                        PBProgress.Value = mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent
                        PBProgress.UseOsThemes = Infragistics.Win.DefaultableBoolean.True


                        PBProgress.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress

                        PBProgress.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous

                        ' The estimate needs a nonzero percent to divide by. Elapsed seconds
                        ' divided by percent gives seconds per percent. Multiplying by the percent
                        ' still left and dividing by 60 gives minutes. Example: started 600 s ago
                        ' and now at 20 percent gives 30 s per percent, times 80 is 2400 s, which
                        ' is 40 minutes.
                        If PBProgress.Value <> 0 Then
                            ' A StartTime of 0 means it has not been fetched yet. It is taken once
                            ' from GetRebuildStartTime and kept for later ticks.
                            If mySysInfo.Devices(Device).DupliInfo.Rebuild.StartTime = 0 Then
                                mySysInfo.Devices(Device).DupliInfo.Rebuild.StartTime = GetRebuildStartTime(Device)
                            End If
                            ' This counts seconds since DateTime's zero point, and the subtraction
                            ' below treats StartTime as seconds on that same scale.
                            mySysInfo.Devices(Device).DupliInfo.Rebuild.CurrentTime = Now.Ticks / TimeSpan.TicksPerSecond
                            mySysInfo.Devices(Device).DupliInfo.Rebuild.RemminnigTime = _
                                (mySysInfo.Devices(Device).DupliInfo.Rebuild.CurrentTime - mySysInfo.Devices(Device).DupliInfo.Rebuild.StartTime) / PBProgress.Value

                            mySysInfo.Devices(Device).DupliInfo.Rebuild.RemminnigTime = _
                                mySysInfo.Devices(Device).DupliInfo.Rebuild.RemminnigTime * (100 - PBProgress.Value) / 60

                            ' The minutes become a TimeSpan by way of a future date. Mid keeps the
                            ' first eight characters, hh:mm:ss, dropping fractional seconds, e.g.
                            ' "00:40:00" for 40 minutes. Now is read twice, so the result can fall
                            ' a fraction short and show "00:39:59".
                            Dim EstimatedTime As Date = Now
                            EstimatedTime = EstimatedTime.AddMinutes(mySysInfo.Devices(Device).DupliInfo.Rebuild.RemminnigTime)
                            Dim TimeLeft As TimeSpan = EstimatedTime - Now
                            LabelTimeLeft.Text = "Time Left - " & Mid(Convert.ToString(TimeLeft), 1, 8)
                            LabelTimeLeft.Visible = True

                        End If


                        ' The screen-wide progress bar and progress view follow only the active
                        ' device.
                        If Device = ActiveDupliDisk Then
                            UltraProgressScreen.Value = mySysInfo.Devices(ActiveDupliDisk).DupliInfo.Rebuild.Pecent
                            ShowRebuildProgress(Device)

                        End If
                    End If
                    mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = True
            End Select
            ' Every path that does not exit early reaches this line, including statuses the Select
            ' does not list, so polling continues.
            MyTimer.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Switches the navigation bar to the rebuild group relabelled "Duplicate", with Configuration
    ''' and Home enabled and Information disabled.
    ''' </summary>
    Public Sub LoadDuplicatorPanel()

        Me.uxplbarNavigationBar.Groups("Configuration").Enabled = True
        Me.uxplbarNavigationBar.Groups("Home").Enabled = True
        Me.uxplbarNavigationBar.Groups("Rebuild").Enabled = True
        Me.uxplbarNavigationBar.Groups("Rebuild").Text = "Duplicate"
        Me.uxplbarNavigationBar.Groups("Information").Enabled = False
        Me.uxplbarNavigationBar.SelectedGroup = Me.uxplbarNavigationBar.Groups("Rebuild")
        Me.uxplbarNavigationBar.ActiveGroup = Me.uxplbarNavigationBar.Groups("Rebuild")

    End Sub
    ''' <summary>
    ''' Rebuilds the unit's menu each time it opens, clearing it first so items do not pile up over
    ''' repeated openings. The Logs submenu is always present. Firmware upgrade and factory restore
    ''' are added only when no rebuild is running. Each item's Tag carries the device number for the
    ''' shared click handlers.
    ''' </summary>
    Private Sub DuplicatorContextMenu_Openning(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctrl As System.Type = sender.GetType()
        Dim Device As Byte
        Dim ClickedContextMenu As System.Windows.Forms.ContextMenuStrip = CType(sender, System.Windows.Forms.ContextMenuStrip)
        Device = ClickedContextMenu.Tag

        ' The menu stored in the device record at load is the same object that raised this event.
        Dim Menu As System.Windows.Forms.ContextMenuStrip = mySysInfo.Devices(Device).DupliInfo.DupliDisk.DuplicontextMenu
        Dim Mi As System.Windows.Forms.ToolStripMenuItem
        Menu.Items.Clear()

        Mi = Menu.Items.Add("Logs")
        Mi.DropDownItems.Add("View", Nothing, AddressOf mnuViewDeviceLogs_Click).Tag = Device
        Mi.DropDownItems.Add("-")
        Mi.DropDownItems.Add("Clear", Nothing, AddressOf mnuClearDeviceLogs_Click).Tag = Device
        Mi.DropDownItems.Add("-")
        Mi.DropDownItems.Add("Retrive", Nothing, AddressOf mnuRetriveDeviceLogs_Click).Tag = Device

        If mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress Then
            Exit Sub
        End If

        Menu.Items.Add("-")
        Menu.Items.Add("Upgrade Firmware", Nothing, AddressOf mmuDupliFirmwareUpgrade_Click).Tag = Device
        Menu.Items.Add("-")
        Menu.Items.Add("Restore Factory Settings", Nothing, AddressOf mnuFactoryDefault_Click).Tag = Device
    End Sub
    ''' <summary>
    ''' Toggles the unit picture and CaseStatus. "Open Case" switches to the opened image and sets
    ''' "Close Case"; any other value switches to the front image and sets "Open Case". The device
    ''' comes from the clicked item's Tag.
    ''' </summary>
    Private Sub mnuOpenClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctrl As System.Type = sender.GetType()
        Dim Device As Byte
        Dim ClickedMenuItem As System.Windows.Forms.ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        Device = ClickedMenuItem.Tag

        If mySysInfo.Devices(Device).DupliInfo.CaseStatus = "Open Case" Then
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Dupli.Image = My.Resources.EzSolution_Opened
            mySysInfo.Devices(Device).DupliInfo.CaseStatus = "Close Case"
        Else
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Dupli.Image = My.Resources.EzSolution_Front1
            mySysInfo.Devices(Device).DupliInfo.CaseStatus = "Open Case"
        End If
    End Sub
End Class
