' Builds and refreshes the on-screen panel for one DupliDisk device, and handles the MainForm
' events that flag unsaved configuration edits. LoadDupliDiskDevice creates the device picture,
' two channel buttons, three LEDs, a progress bar, a direction arrow, a Tools submenu and a
' one-second timer, and stores each control in
' Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk so later code can reach it. The Get...
' helpers read that device's RaidArray state and return text or a bitmap. For the channel buttons
' and LEDs they also write the new image straight into those stored controls, so the controls must
' be stored before the helpers are called. UpdateChannelInfos reruns the same helpers to refresh
' tooltips, button text and LEDs. The configuration checks compare combo box selections with the
' stored settings of Globals.ActiveDupliDisk and show or hide the save button.
Imports System.IO.StringReader
Imports ZipForge
Imports Infragistics.Win.SupportDialogs
Imports DPS.Update
Imports System.Web.Mail
Imports System.Web
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Infragistics.Win.UIElement
Imports Microsoft.Win32.RegistryKey

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Device indexes Globals.mySysInfo.Devices, and every control built here is added to a new
    ''' panel and also recorded in that device's DupliDisk entry. Sizes and positions are copied
    ''' from template controls already on the form (PanelDupli, Picture_Dupli, PriDisk, MirDisk, the
    ''' ChannelNLed boxes, UltraProgressRebuild, RebuildDir), so moving a template moves every
    ''' device's copy.
    ''' </summary>
    Private Sub LoadDupliDiskDevice(ByVal Device As Byte)
        Dim MainPanel As New Panel
        Dim myButton1 As New Infragistics.Win.Misc.UltraButton
        Dim DupliTimer As New Windows.Forms.Timer  ' Create A Timer
        Dim myButton2 As New Infragistics.Win.Misc.UltraButton
        Dim RebuildArrow As New PictureBox
        Dim myPictureBox As New PictureBox
        Dim myChannel1Led As New PictureBox
        Dim myChannel2Led As New PictureBox
        Dim myStatusLed As New PictureBox
        Dim myProgressBar As New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Dim myToolTip As String
        ' ReDim with upper bound 2 gives three slots, 0 to 2, and drops any LED controls stored by
        ' an earlier load of this device; only slots 0 and 1 are filled here.
        ReDim Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.ChannelsLed(2)
        Try
            ' Add Device Name and Device ID
            MainPanel.Name = "Device" & Device
            MainPanel.Cursor = Cursors.Default
            MainPanel.Size = PanelDupli.Size
            MainPanel.BackColor = Color.Transparent
            MainPanel.BorderStyle = BorderStyle.FixedSingle
            MainPanel.BackColor = PanelDupli.BackColor
            ' Picture Box that hold the DupliDisk Picture
            myPictureBox.Size = Picture_Dupli.Size
            myPictureBox.Location = Picture_Dupli.Location
            myPictureBox.BackColor = Color.Transparent
            myPictureBox.Tag = Device
            myPictureBox.Name = "zzzzzzzzz"
            myPictureBox.Cursor = Cursors.Hand
            myPictureBox.SizeMode = PictureBoxSizeMode.StretchImage
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.Dupli = myPictureBox
            MainPanel.Controls.Add(myPictureBox)
            ' Load Device Information Into Tools -> Device (DupliDisk)
            Dim DeviceMenu As MenuItem
            Dim MenuItemLogs As MenuItem
            ' Menu building has its own Try, so a failure here only shows a message box and the
            ' rest of the panel is still built; each command item carries the device number in its
            ' Tag.
            Try
                ' One submenu per loaded device is appended under Tools and labelled with the
                ' device number, for example DupliDisk (0).
                DeviceMenu = MenuItemTools.MenuItems.Add(String.Format("DupliDisk ({0})", Device))
                MenuItemLogs = DeviceMenu.MenuItems.Add("Logs")
                MenuItemLogs.MenuItems.Add("View", AddressOf mnuViewDeviceLogs_Click_Tools).Tag = Device
                MenuItemLogs.MenuItems.Add("-")
                MenuItemLogs.MenuItems.Add("Clear", AddressOf mnuClearDeviceLogs_Click_Tools).Tag = Device
                MenuItemLogs.MenuItems.Add("-")
                MenuItemLogs.MenuItems.Add("Retrive", AddressOf mnuRetriveDeviceLogs_Click_Tools).Tag = Device
                DeviceMenu.MenuItems.Add("-")
                DeviceMenu.MenuItems.Add("Rebuild Drive", AddressOf mnuRebuild_Click_Tools).Tag = Device
                DeviceMenu.MenuItems.Add("-")
                DeviceMenu.MenuItems.Add("Upgrade Firmware", AddressOf mmuDupliFirmwareUpgrade_Click_Tools).Tag = Device
                DeviceMenu.MenuItems.Add("-")
                DeviceMenu.MenuItems.Add("Restore Factory Settings", AddressOf mnuFactoryDefault_Click_Tools).Tag = Device
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            ' Primary Channel
            myButton1.Appearance = btnSourceDisk.Appearance.Clone
            myButton1.Size = New Size(60, 70)
            myButton1.UseOsThemes = Infragistics.Win.DefaultableBoolean.False
            myButton1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
            myButton1.Location = PriDisk.Location
            myButton1.BackColor = Color.Transparent
            myButton1.Appearance.Image = My.Resources.copy_disk64x53
            myButton1.Font = New Font("Verdana", 10, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            ' Store the button before calling GetChannelState, because when FormIsLoaded is
            ' "YES" that call sets the image on whatever Channels(0) holds.
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(0) = myButton1
            myButton1.Text = Me.GetChannelState(Device, CByte(0))
            myButton1.Cursor = System.Windows.Forms.Cursors.Hand
            myButton1.ImageSize = AppResources.Images.SystemDrive.Size
            myButton1.ContextMenuStrip = New ContextMenuStrip
            myButton1.ContextMenuStrip.Tag = Device
            ' The strip is created empty here and carries the device number in its Tag, like the
            ' menu items.
            AddHandler myButton1.ContextMenuStrip.Opening, AddressOf PrimaryChanel_Openning
            MainPanel.Controls.Add(myButton1)
            ' Set Tip impo For Primary Drive
            myToolTip = SetDriveTipInfo(Device, 0)
            SetToolTip(myButton1, myToolTip)
            ' Mirror Channel
            myButton2.Appearance = btnSourceDisk.Appearance.Clone
            myButton2.Size = New Size(60, 70)
            myButton2.UseOsThemes = Infragistics.Win.DefaultableBoolean.False
            myButton2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
            myButton2.Location = MirDisk.Location
            myButton2.BackColor = Color.Transparent
            myButton2.Appearance.Image = My.Resources.copy_disk64x53
            myButton2.Font = New Font("Verdana", 10, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            ' As with the primary button, the mirror button must be in Channels(1) before
            ' GetChannelState runs.
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(1) = myButton2
            myButton2.Text = Me.GetChannelState(Device, CByte(1))
            myButton2.ContextMenuStrip = New ContextMenuStrip
            myButton2.ContextMenuStrip.Tag = Device
            AddHandler myButton2.ContextMenuStrip.Opening, AddressOf MirroredChanel_Openning
            myButton2.Cursor = System.Windows.Forms.Cursors.Hand
            myButton2.ImageSize = AppResources.Images.SystemDrive.Size
            MainPanel.Controls.Add(myButton2)
            ' Set Tip impo For Mirror Drive
            myToolTip = SetDriveTipInfo(Device, 1)
            SetToolTip(myButton2, myToolTip)
            ' Primary Channel Led
            myChannel1Led.Size = Channel1Led.Size
            myChannel1Led.Location = Channel1Led.Location
            myChannel1Led.BackColor = Color.Transparent
            ' The LED must be stored before GetLedStatus is called, because that function writes
            ' the image straight into ChannelsLed(Channel) whenever the colour changes.
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.ChannelsLed(0) = myChannel1Led
            myChannel1Led.Image = GetLedStatus(Device, 0)
            myChannel1Led.SizeMode = PictureBoxSizeMode.StretchImage
            myChannel1Led.Cursor = System.Windows.Forms.Cursors.Default
            myToolTip = "Channel(1) - LED"
            SetToolTip(myChannel1Led, myToolTip)
            MainPanel.Controls.Add(myChannel1Led)
            ' Mirror Channel Led
            myChannel2Led.Size = Channel2Led.Size
            myChannel2Led.Location = Channel2Led.Location
            myChannel2Led.BackColor = Color.Transparent
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.ChannelsLed(1) = myChannel2Led
            myChannel2Led.Image = GetLedStatus(Device, 1)
            myChannel2Led.SizeMode = PictureBoxSizeMode.StretchImage
            myChannel2Led.Cursor = System.Windows.Forms.Cursors.Default
            myToolTip = "Channel(2) - LED"
            SetToolTip(myChannel2Led, myToolTip)
            MainPanel.Controls.Add(myChannel2Led)
            ' STATUS_DISK

            myStatusLed.Size = Channel3Led.Size
            myStatusLed.Location = Channel3Led.Location
            myStatusLed.BackColor = Color.Transparent
            ' Stored before GetStatusLedColor, which may set StatusLed.Image directly when the
            ' status code differs from the cached StatusLedColor.
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.StatusLed = myStatusLed
            myStatusLed.Image = GetStatusLedColor(Device)
            myStatusLed.SizeMode = PictureBoxSizeMode.StretchImage
            myStatusLed.Cursor = System.Windows.Forms.Cursors.Default
            myToolTip = "Status - LED"
            SetToolTip(myStatusLed, myToolTip)
            MainPanel.Controls.Add(myStatusLed)


            ' Progress Bar information 
            myProgressBar.Appearance = UltraProgressRebuild.Appearance.Clone
            myProgressBar.FillAppearance = UltraProgressRebuild.FillAppearance.Clone
            myProgressBar.UseOsThemes = Infragistics.Win.DefaultableBoolean.Default
            myProgressBar.Size = UltraProgressRebuild.Size
            myProgressBar.Location = UltraProgressRebuild.Location
            myProgressBar.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Default
            myProgressBar.BorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4
            ' The bar is shown only while a rebuild is in progress, and it starts at 0.
            myProgressBar.Visible = Globals.mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
            myProgressBar.Value = 0
            ' Is there is Rebuild 
            If Globals.mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress Then
                ' Called before Rebuild.Pecent is read, so the starting value is taken after this
                ' device's rebuild pointers have been updated.
                UpdateRebuildTaskPointers(Device)
                myProgressBar.Value = Globals.mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent
            End If
            myProgressBar.Name = "Progress Bar"
            MainPanel.Controls.Add(myProgressBar)
            ' Set Pointers to the Dup-Disk in the structure 
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliDisk = MainPanel
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBar = myProgressBar
            ' Progress Bar Index 
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBarIndex = MainPanel.Controls.Count
            ' Direction Arrow
            RebuildArrow.Size = RebuildDir.Size
            RebuildArrow.Location = RebuildDir.Location
            ' Set Pointer to the arrow "Yo Yo"
            If Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel = 0 Then
                RebuildArrow.Image = My.Resources.moving_arrow_right
            Else
                RebuildArrow.Image = My.Resources.moving_arrow_left
            End If
            RebuildArrow.SizeMode = PictureBoxSizeMode.StretchImage
            RebuildArrow.Visible = False
            MainPanel.Controls.Add(RebuildArrow)
            ' Set Pointer to the dup-disk 
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliDisk = MainPanel
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction = RebuildArrow
            ' Go with the Dup-Timer 
            DupliTimer.Enabled = True
            ' Set the Timer Interval to 1 Sec
            DupliTimer.Interval = 1000
            ' Each device gets its own one-second Windows Forms timer. Its Tag holds this device's
            ' panel, and the timer is kept in DupliDisk.DupliTimer.
            DupliTimer.Tag = MainPanel
            AddHandler DupliTimer.Tick, AddressOf DupliTimer_Tick
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer = DupliTimer
            ' Sets the Duplicator Image
            myPictureBox.Image = GetDupliDiskImage(Device)
            ' Add Mouse Our Event 
            MainPanel.Tag = Device
            ' The picture's context menu strip is also kept in DuplicontextMenu, so it can be
            ' reached outside this method.
            myPictureBox.ContextMenuStrip = New ContextMenuStrip
            myPictureBox.ContextMenuStrip.Tag = Device
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.DuplicontextMenu = myPictureBox.ContextMenuStrip
            AddHandler myPictureBox.ContextMenuStrip.Opening, AddressOf DupliDiskContextMenu_Openning
            ' Event Handler 
            AddHandler myPictureBox.MouseDown, AddressOf DupliDisk_MouseDown
            AddHandler myPictureBox.MouseEnter, AddressOf DupliDisk_MouseEnter
            AddHandler myPictureBox.MouseLeave, AddressOf DupliDisk_MouseLeave
            AddHandler myPictureBox.MouseClick, AddressOf DupliDisk_MouseClick
            ' The tooltip has three CRLF-separated lines: the device type, the GetArrayStatus text
            ' (for example Broken or " Identical Data") and the host connection, with a tab before
            ' each dash.
            myToolTip = Globals.mySysInfo.Devices(Device).DupliInfo.DupliType & _
                vbCrLf & "Array Status" & vbTab & "- " & GetArrayStatus(Device) & _
                vbCrLf & "Host Connection" & vbTab & "- " & Globals.mySysInfo.Devices(Device).DupliInfo.HostConnection

            SetToolTip(myPictureBox, myToolTip)
            MainPanel.Visible = True
            ' Add my dup-disk to the Dupli-Panel 
            PanelDupliDisks.Controls.Add(MainPanel)
            ' Runs only after the panel is on PanelDupliDisks. An exception anywhere above jumps
            ' to the outer Catch, so a failed load shows no panel, although any Tools menu items
            ' already added stay.
            Call IsThereIsANeedForEmail(Device)
            ModuleFuncs.WriteToLog("Adding DupliDisk Device at  - " & Now())
        Catch ex As Exception
            ModuleFuncs.WriteToLog("Error adding button for disk drive: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Drive is zero-based but shown one-based. For Drive 0 on the active channel, the first line
    ''' reads "Channel - (1) (Primary) - Active for Read/Write", followed by the model number and,
    ''' when capacity is non-zero, a capacity line. GetChannelStatus goes through GetChannelState,
    ''' so building the tip can also change the button image once the form is loaded.
    ''' </summary>
    Public Function SetDriveTipInfo(ByVal Device As Byte, ByVal Drive As Byte) As String
        Return "Channel - (" & CStr(Drive + 1) & ") " & Me.GetChannelStatus(Device, Drive) & vbCrLf & Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Drive).Model_Number & GetDiskCapacity(Device, Drive)

    End Function

    ''' <summary>
    ''' EzCopy and Duplicator types always get an empty label and no image change. For other types,
    ''' a channel whose Service is False reads Failed whatever its Status, since 9 and every other
    ''' value give the same text. A serviced channel reads (R/W) if it is ActiveChannel, otherwise
    ''' (W/O) when Mirror is set and (OK) when it is not. Example: ActiveChannel 1 with Mirror True
    ''' gives channel 0 (W/O) and channel 1 (R/W).
    ''' </summary>
    Public Function GetChannelState(ByVal Device As Byte, ByVal Channel As Byte) As String
        Select Case Globals.mySysInfo.Devices(Device).DupliInfo.ProductType
            Case "EzCopy"
                Return ""
            Case "Duplicator"
                Return ""
            Case Else
                If Not Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).Service Then
                    Select Case Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).Status
                        Case 9
                            GetChannelState = "Failed"
                        Case Else
                            GetChannelState = "Failed"
                    End Select
                    ' Update image only if loaded and not at start up.
                    If Globals.FormIsLoaded = "YES" Then
                        Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(Channel).Appearance.Image = My.Resources.copy_disk64x53_X
                    End If
                    Return GetChannelState
                Else
                    ' Sets the Duplicator Image
                    If Globals.FormIsLoaded = "YES" Then
                        Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(Channel).Appearance.Image = My.Resources.copy_disk64x53_OK
                    End If
                    ' Check if it's the Primary Disk 
                    If Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel = Channel Then
                        GetChannelState = "(R/W)"
                        Return GetChannelState
                    Else
                        If Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Mirror Then
                            GetChannelState = "(W/O)"
                        Else
                            GetChannelState = "(OK)"
                        End If
                        Return GetChannelState
                    End If
                End If
        End Select


    End Function

    ''' <summary>
    ''' A capacity of 0 is treated as no disk data and adds nothing. Otherwise CapacityGB comes with
    ''' a leading CRLF, so it becomes its own tooltip line.
    ''' </summary>
    Public Function GetDiskCapacity(ByVal Device As Byte, ByVal Drive As Byte) As String
        If Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Drive).Capacity = 0 Then
            Return ""
        Else
            Return vbCrLf & "Disk Capacity - " & Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Drive).CapacityGB
        End If
    End Function

    ''' <summary>
    ''' Unlike GetChannelState, this looks only at ActiveChannel and ignores Service and Mirror, so
    ''' every non-active channel reads (W/O).
    ''' </summary>
    Public Function GetReadWrite(ByVal Device As Byte, ByVal Channel As Byte) As String

        If Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel = Channel Then
            Return "(R/W)"
        Else
            Return "(W/O)"
        End If

    End Function

    ''' <summary>
    ''' The loop counter runs from 1 to MaxChennels and is turned into zero-based indexes, so
    ''' MaxChennels 2 refreshes Channels(0) and Channels(1). Duplicator devices are skipped
    ''' entirely, while EzCopy devices still get tooltips and an empty label.
    ''' </summary>
    Public Sub UpdateChannelInfos(ByVal Device As Byte)
        Dim ToolTip As String

        If Globals.mySysInfo.Devices(Device).DupliInfo.ProductType = "Duplicator" Then
            Return
        End If
        For Channel As Integer = 1 To Globals.mySysInfo.Devices(Device).DupliInfo.MaxChennels
            ToolTip = SetDriveTipInfo(Device, CByte(Channel - 1))
            SetToolTip(Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(Channel - 1), ToolTip)
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(Channel - 1).Text = GetChannelState(Device, CByte(Channel - 1))
            ' The returned bitmaps are discarded here and for the status LED below. Both calls are
            ' made for their side effect of redrawing the stored LED controls when the colour has
            ' changed.
            GetLedStatus(Device, CByte(Channel - 1))
        Next
        GetStatusLedColor(Device)
    End Sub

    ''' <summary>
    ''' Maps SubArrayType to the device picture and, as a side effect, sets DownLoadFile, plus
    ''' CaseStatus for 20. Any other value matches no case, so the function returns Nothing and
    ''' DownLoadFile keeps its previous value.
    ''' </summary>
    Public Function GetDupliDiskImage(ByVal Device As Byte) As Bitmap
        Dim SubArrayType As Short = CShort(Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.SubArrayType)

        Select Case SubArrayType
            Case 10
                GetDupliDiskImage = My.Resources.EzRaid_BayMount_5_25  ' Bay Mount
                Globals.mySysInfo.Devices(Device).DupliInfo.DownLoadFile = "EzRaid"
            Case 15
                GetDupliDiskImage = My.Resources.DD4_EzRaid ' EzRaid 3.5
                Globals.mySysInfo.Devices(Device).DupliInfo.DownLoadFile = "HSwap"
            Case 16
                GetDupliDiskImage = My.Resources.DD4_Microraid ' EzRaid Small Footprint
                Globals.mySysInfo.Devices(Device).DupliInfo.DownLoadFile = "MicroRaid"
            Case 18
                GetDupliDiskImage = My.Resources.DD4_SATA_Flexmount
                Globals.mySysInfo.Devices(Device).DupliInfo.DownLoadFile = "FlexMount"
            Case 14
                GetDupliDiskImage = My.Resources.DD4_EzCopy '  EzCopy
                Globals.mySysInfo.Devices(Device).DupliInfo.DownLoadFile = "EzCopy"
            Case 20
                GetDupliDiskImage = My.Resources.EzSolution_Front1 '  EzSolution
                Globals.mySysInfo.Devices(Device).DupliInfo.CaseStatus = "Open Case"
                Globals.mySysInfo.Devices(Device).DupliInfo.DownLoadFile = "EzSolution"
        End Select
    End Function
    ''' <summary>
    ''' Returns the channel's LED bitmap and keeps ChannelsLed(Channel).Image in step, using
    ''' LedColor as the last code drawn so the image is only reassigned on a change. Status 9 is
    ''' checked first: the first time it is seen, LedColor becomes 9, the LED is set to flashing red
    ''' and the function returns at once.
    ''' </summary>
    Public Function GetLedStatus(ByVal Device As Byte, ByVal Channel As Byte) As Bitmap
        Dim LedStatus As Integer
        LedStatus = Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).Status

        If LedStatus = 9 Then
            GetLedStatus = My.Resources.Flashing_red
            ' Check if the last time is the same color as now 
            If Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).LedColor <> 9 Then
                Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).LedColor = 9
                ' Sets the Led Status 
                Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.ChannelsLed(Channel).Image = GetLedStatus
                Exit Function
            End If
        End If

        ' Reached when Status is not 9, or when Status is 9 but LedColor was already 9. From here
        ' the Led code chooses the bitmap, and unknown codes show green; for example Led 4 gives
        ' YellowLed.
        Select Case Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).Led
            Case 1
                GetLedStatus = My.Resources.GreenLed
            Case 2
                GetLedStatus = My.Resources.RedLed
            Case 3
                GetLedStatus = My.Resources.Flashing_yellow
            Case 4
                GetLedStatus = My.Resources.YellowLed
            Case 5
                GetLedStatus = My.Resources.Flashing_green
            Case 6
                GetLedStatus = My.Resources.Flashing_red
            Case 7
                GetLedStatus = My.Resources.Flashing_yellow
            Case Else
                GetLedStatus = My.Resources.GreenLed
        End Select


        'Check if the last time is the same color as now 
        If Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).LedColor = _
            Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).Led Then
            Exit Function
        Else
            Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).LedColor = _
                Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(Channel).Led

            ' Sets the Led Status 
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.ChannelsLed(Channel).Image = _
                GetLedStatus
        End If

    End Function

    ''' <summary>
    ''' Codes 1, 2, 16 and 32 map to solid green, flashing green, solid red and flashing red, and
    ''' any other code is solid red. StatusLedColor caches the last code drawn, so moving from 1 to
    ''' 16 redraws the stored LED once, and later calls with 16 leave it alone.
    ''' </summary>
    Public Function GetStatusLedColor(ByVal Device As Byte) As Bitmap
        Select Case Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.StatusLed
            Case 1
                GetStatusLedColor = My.Resources.GreenLed
            Case 2
                GetStatusLedColor = My.Resources.Flashing_green
            Case 16
                GetStatusLedColor = My.Resources.RedLed
            Case 32
                GetStatusLedColor = My.Resources.Flashing_red
            Case Else
                GetStatusLedColor = My.Resources.RedLed
        End Select

        'Check if the last time is the same color as now 
        If Not (Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.StatusLed = _
            Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.StatusLedColor) Then
            ' Sets the Led Status 
            Globals.mySysInfo.Devices(Device).DupliInfo.DupliDisk.StatusLed.Image = GetStatusLedColor
            ' Update Status in the Structure  
            Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.StatusLedColor = Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.StatusLed
        End If

    End Function

    ''' <summary>
    ''' Turns the short label from GetChannelState into the tooltip sentence. Labels with no case
    ''' here, such as (OK) or the empty label of EzCopy and Duplicator types, leave the result
    ''' Nothing, which adds nothing when concatenated in SetDriveTipInfo.
    ''' </summary>
    Public Function GetChannelStatus(ByVal Device As Byte, ByVal Channel As Byte) As String
        ' Determain if it is a Primary or a Mirrored
        Select Case GetChannelState(Device, Channel)
            Case "(R/W)"
                Return "(Primary) - Active for Read/Write"
            Case "(W/O)"
                Return "(Mirrored) - Active for Write Only"
            Case "(Lost)"
                Return "No disk is connected."
            Case "Failed"
                Return "This channel marked as bad due to failed drive."
        End Select

    End Function

    ''' <summary>
    ''' A non-mirrored array returns just Broken. Otherwise ArrayStatus is emptied and joined with a
    ''' space, so the result starts with a space: " Identical Data" when Identical is set, else "
    ''' Not Identical Data".
    ''' </summary>
    Public Function GetArrayStatus(ByVal Device As Byte) As String
        Dim ArrayStatus As String = "Miror Mode"
        Dim DataStatus As String = "Not Identical Data"

        ' Check if the Array is Broken or not 
        If Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Mirror Then
            ArrayStatus = ""
        Else
            ArrayStatus = "Broken"
            Return ArrayStatus
        End If

        If Globals.mySysInfo.Devices(Device).DupliInfo.RaidArray.Identical Then
            DataStatus = "Identical Data"
        End If

        Return ArrayStatus & " " & DataStatus

    End Function

    Private Sub DupliDisk_MouseDown(ByVal sender As Object, _
    ByVal e As System.EventArgs)

    End Sub
    Private Sub mnuFrimwareUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Each of the four startup combo boxes reruns the same comparison, so the save button follows
    ''' every selection change.
    ''' </summary>
    Private Sub CBSerialPortOptions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBSerialPortOptions.SelectedIndexChanged
        Call IsAnyStartupValesHasBeenChanged()
    End Sub

    Private Sub CBImageTypeOptions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBImageTypeOptions.SelectedIndexChanged
        'ANY Start Up Change then 
        Call IsAnyStartupValesHasBeenChanged()
    End Sub

    Private Sub CBLazyDriveTypeOptions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBLazyDriveTypeOptions.SelectedIndexChanged
        Call IsAnyStartupValesHasBeenChanged()
    End Sub

    Private Sub CBImageLoggingOptions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBImageLoggingOptions.SelectedIndexChanged
        'ANY Start Up Change then 
        Call IsAnyStartupValesHasBeenChanged()
    End Sub
    ' ANY  Change of configuration Start up - {Every things except the Buzzer}
    Public Sub IsAnyStartupValesHasBeenChanged()
        ' Always works on Globals.ActiveDupliDisk rather than a device passed in, so the combo
        ' boxes are compared against that device's stored settings.
        Dim Device As Byte = Globals.ActiveDupliDisk
        'Check if the Form is Loaded 
        If Not Globals.FormIsLoaded = "YES" Then Exit Sub
        'Check if the forms has been loaded 
        If Not Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Start.Valid = "YES" Then Exit Sub
        ' Combo indexes are compared with the stored values directly, so index 0 matches a stored
        ' 0, and only the first element of SerialPortBaud is used. Any one difference sets
        ' Start.Save and shows the save button; when all four match again, the flag is cleared and
        ' the button is hidden.
        If CBSerialPortOptions.SelectedIndex <> Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.SerialPortBaud(0) _
            Or CBImageTypeOptions.SelectedIndex <> Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.UsedBlockCopy _
            Or CBLazyDriveTypeOptions.SelectedIndex <> Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.LazyDriveDeleay _
            Or CBImageLoggingOptions.SelectedIndex <> Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.InformationBufferLog _
            Then
            Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Start.Save = True
            ' SaveConfigurationSetting is also shown and hidden by IsAnyBuzzerValesHasBeenChanged,
            ' so its visibility reflects whichever check ran last, while Start.Save and
            ' Buzzer.Save stay separate flags.
            SaveConfigurationSetting.Visible = True
        Else
            Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Start.Save = False
            SaveConfigurationSetting.Visible = False
        End If
    End Sub
    ' ANY  Change of configuration Buzzer 
    Public Sub IsAnyBuzzerValesHasBeenChanged()
        ' Follows the same pattern as the startup check, but is guarded by Buzzer.Valid instead of
        ' Start.Valid.
        Dim Device As Byte = Globals.ActiveDupliDisk
        'Check if the Form is Loaded 
        If Not Globals.FormIsLoaded = "YES" Then Exit Sub
        'Check if the forms has been loaded 
        If Not Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Buzzer.Valid = "YES" Then Exit Sub
        ' Beep on and off times are stored one-based while the lists are zero-based, hence the -1:
        ' a stored BeepOnTimeControl of 3 matches SelectedIndex 2. The other four fields compare
        ' index to value directly.
        If CBBuzzerModeControl.SelectedIndex <> Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.BuzzerControl _
            Or CBBuzzerOnTime.SelectedIndex <> Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.BeepOnTimeControl - 1 _
            Or CBBuzzerOffTime.SelectedIndex <> Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.BeepOffTimeControl - 1 _
            Or CBBuzzerOff.SelectedIndex <> Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.MinimumTimeBeforeTurnningBuzzerOff _
            Or CBBeepAtStartupIfFail.SelectedIndex <> Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.BeepAfterColdBootFailure _
            Or CBBeepAtStartupIfSingle.SelectedIndex <> Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.BeepAfterColdBootSingle _
            Then
            Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Buzzer.Save = True
            SaveConfigurationSetting.Visible = True
        Else
            Globals.mySysInfo.Devices(Device).DupliInfo.Configuration.Buzzer.Save = False
            SaveConfigurationSetting.Visible = False
        End If
    End Sub

End Class
