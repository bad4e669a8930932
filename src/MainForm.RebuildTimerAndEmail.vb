' Handles this window's menu, schedule, history-grid, copy and restore events, and runs the
' periodic per-device poll that tracks array rebuilds and triggers notification e-mail. The tick
' handler takes its timer from sender. That timer's Tag holds a panel whose Tag holds the device
' index. Each tick reads the device buffers, refreshes the shared state in mySysInfo, asks
' ShouldWeSendAnyEmailNotification whether mail is due, and then reacts to the rebuild status.
' E-mail is throttled through the registry: IsThatTimeToSendEmail reads a next-due value for each
' message kind, and RegisterNextEmailTime writes the next one after a send, using the settings
' GetDeviceEmailProperties loads into mySysInfo.Email.
Imports Microsoft.Win32
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region " Event Handler area "

#Region "Menu Items"

    ''' <summary>
    ''' Display  Module version 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuAboutApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAboutApp.Click
        Dim iPos As Int64
        Dim iTmpPos As Int64 = 0
        Dim i As Int64
        Dim iNumberOfItem As Int64
        Dim x As DataRow
        Dim dt As New DataTable

        ' Builds a two-column Name/Version table whose first row is this assembly's version,
        ' appends component entries decoded from Buffer, and binds the table to the combo box.
        dt.Columns.Add("Name")
        dt.Columns.Add("Version")

        SetArrows("True", "False", "False", "Help->AboutEzBackup")
        x = dt.NewRow
        x.Item(0) = "Application"
        x.Item(1) = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString()
        dt.Rows.Add(x)
        ' The call fills Buffer with fixed 12-byte records, one per component: byte 5 of a record
        ' is its status and bytes 6 through 16 hold eleven version characters.
        GetEzImageComponentsVerstion(Buffer(0))
        iNumberOfItem = 10

        ' The loop fills slots 0 to 9, and only the first four of them are given a name here.
        ReDim mySysInfo.Versions(iNumberOfItem)
        For i = 1 To iNumberOfItem

            ' Record i starts at (i - 1) * 12, so for i = 3 the status byte is Buffer(29).
            mySysInfo.Versions(i - 1).Status = Buffer((i - 1) * 12 + 5)

            mySysInfo.Versions(i - 1).Version = ""

            Select Case i - 1
                Case 0
                    mySysInfo.Versions(i - 1).Name = "EzImage.dll"

                Case 1
                    mySysInfo.Versions(i - 1).Name = "EzImage.sys"

                Case 2
                    mySysInfo.Versions(i - 1).Name = "EzSnap.sys"

                Case 3
                    mySysInfo.Versions(i - 1).Name = "EzMount.sys"

            End Select
            For iPos = 1 To 11
                ' Version characters sit at record start + 6 through + 16; for i = 2 and iPos = 1
                ' this is Buffer(18), and for iPos = 11 it is Buffer(28).
                iTmpPos = (i - 1) * 12 + 6 + iPos - 1
                mySysInfo.Versions(i - 1).Version = mySysInfo.Versions(i - 1).Version + Convert.ToChar(Buffer(iTmpPos))
            Next
            ' Only records whose status byte equals &HA5 reach the table; the others are decoded
            ' but not shown.
            If mySysInfo.Versions(i - 1).Status = &HA5 Then
                x = dt.NewRow
                x.Item(0) = mySysInfo.Versions(i - 1).Name
                x.Item(1) = mySysInfo.Versions(i - 1).Version
                dt.Rows.Add(x)
            End If

        Next
        ' The data source is cleared first because a bound combo box does not allow its Items
        ' collection to be changed. DisplayMember and ValueMember are set before rebinding so the
        ' list shows names and yields versions.
        cmbModuleVersions.DataSource = Nothing
        cmbModuleVersions.Items.Clear()
        cmbModuleVersions.DisplayMember = "Name"
        cmbModuleVersions.ValueMember = "Version"
        cmbModuleVersions.DataSource = dt

        ViewPanel(PanelAboutEzBackup)

    End Sub


    Private Sub cmbModuleVersions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbModuleVersions.SelectedIndexChanged

        ' SelectedValue comes from the Version column set as ValueMember, so the label shows the
        ' version of the chosen entry.
        lblVersion.Text = CStr(cmbModuleVersions.SelectedValue)

    End Sub
    Private Sub lnkWebSite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWebSite.LinkClicked
        System.Diagnostics.Process.Start("IExplore", "http://www.vendor-site.example")

    End Sub
#End Region


    Private Sub LabelModifyConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelModifyConfiguration.Click

        SelectNewSchedule()

    End Sub
    ''' <summary>
    ''' The three schedule options share one layout. Daily hides both the day group and the date
    ''' picker, and weekly shows the day group. Monthly shows the date picker and widens the
    ''' background picture from 110 to 292 pixels to make room for it.
    ''' </summary>
    Private Sub RbtDaily_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbtDaily.CheckedChanged

        GroupBoxDays.Visible = False
        dtBackupDate.Visible = False
        picSchedStartBg.Size = New Size(110, 33)

    End Sub
    Private Sub RdbWeekly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdbWeekly.CheckedChanged

        GroupBoxDays.Visible = True
        dtBackupDate.Visible = False
        picSchedStartBg.Size = New Size(110, 33)

    End Sub
    Private Sub RdbMontly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdbMontly.CheckedChanged

        GroupBoxDays.Visible = False
        dtBackupDate.Visible = True
        picSchedStartBg.Size = New Size(292, 33)

    End Sub
    ''' <summary>
    ''' Decides whether the history grid's context menu may open. It is cancelled unless the cursor
    ''' is over an element that belongs to both a row and a column whose header Tag is set; in that
    ''' case HistoryGrid prepares the menu for that row.
    ''' </summary>
    Private Sub cmuUgrdImageSnapHistory_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmuUgrdImageSnapHistory.Opening


        'Verify that the user has clicked the right mouse button on a column, not the header
        'Otherwise do not show the popup menu at all

        Dim pointInControl As Point = Me.ugrdImageSnapHistory.PointToClient(Control.MousePosition)

        Dim elem As Infragistics.Win.UIElement
        ' The mouse position is converted to grid client coordinates so ElementFromPoint can find
        ' the element under the cursor.
        elem = Me.ugrdImageSnapHistory.DisplayLayout.UIElement.ElementFromPoint(New Point(pointInControl.X, pointInControl.Y))
        If elem Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If

        Dim selectedRow As UltraGridRow
        selectedRow = CType(elem.GetContext(GetType(UltraGridRow)), UltraGridRow)
        Dim Column As UltraGridColumn
        Column = CType(elem.GetContext(GetType(UltraGridColumn)), UltraGridColumn)

        'If the column is Nothing it means we clicked the right mouse button 
        'on the headre or totally outside the control, so we can just
        'cancel the popup
        If Column Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If
        ' Columns whose header carries no Tag get no menu, even when a row was hit.
        If Column.Header.Tag Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If

        'If we get here it means we clicked on a column
        If Not selectedRow Is Nothing Then
            'Prepare the menu
            HistoryGrid.cmuUgrdImageSnapHistory_RowPopup(selectedRow, e)
        Else
            'We clicked on a column header or outside a column - do not show the popup menu
            e.Cancel = True
        End If

    End Sub

#End Region


#Region "Private Properties"
#End Region

#Region "Menu Items"
    ''' <summary>
    ''' Lets the user pick an existing .vhd file and hands its path to the mountImageFile background
    ''' worker, so mounting runs off the UI thread; cancelling the dialog does nothing.
    ''' </summary>
    Private Sub mnuMountImageFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim CtlFileName As String
        Dim VhdFileDlg As New OpenFileDialog
        With VhdFileDlg
            .CheckFileExists = True
            .RestoreDirectory = True
            .Title = "Select an image file:"
            .Filter = "All Image Files (*.vhd)|*.vhd"
        End With
        If VhdFileDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        CtlFileName = VhdFileDlg.FileName


        ' BackgroundWorker.RunWorkerAsync throws if the worker is still busy with an earlier run.
        mountImageFile.RunWorkerAsync(CtlFileName)

    End Sub

    ''' <summary>
    ''' Each preference comes from the registry section "Prefernces". A box is ticked only when the
    ''' stored text is exactly "Yes", so a missing or differently cased value leaves it unticked.
    ''' </summary>
    Private Sub mnuPreferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreferences.Click

        SetArrows("True", "False", "True", "Preferences")

        If GetDeviceRegistryValue("Prefernces", "Load At Startup") = "Yes" Then
            CheckBoxLoadAtStartup.Checked = True
        Else
            CheckBoxLoadAtStartup.Checked = False
        End If


        If GetDeviceRegistryValue("Prefernces", "Serial Ports Search") = "Yes" Then
            CBSearchSerailPort.Checked = True
        Else
            CBSearchSerailPort.Checked = False
        End If

        If GetDeviceRegistryValue("Prefernces", "Log Application Data") = "Yes" Then
            ChBEnableApplicationLogs.Checked = True
        Else
            ChBEnableApplicationLogs.Checked = False
        End If
        ChBEnableEzImageDllLogs.Checked = (GetDeviceRegistryValue("Prefernces", "Log EzImage Dll Data") = "Yes")

        ' The radio button reflects only whether the stored rate is exactly "9600"; any other
        ' value unchecks it.
        If GetDeviceRegistryValue("Prefernces", "Serial Port Baud Rate") = "9600" Then
            RBBaudRate.Checked = True
        Else
            RBBaudRate.Checked = False
        End If

        ViewPanel(PanelPreferaces)

    End Sub

    Private Sub mnuConsolidateSnapshots_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConsolidateSnapshots.Click


        ConsolidateSnapShots()

    End Sub

#End Region


#Region "DirectCopy"

    ''' <summary>
    ''' These four handlers form a cascade: the backup drive refreshes the users, a user refreshes
    ''' the volumes, a volume refreshes the images, and an image refreshes the snapshots.
    ''' </summary>
    Private Sub cmbBackupDrive2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBackupDrive2.TextChanged

        UpdateListOfUsers()

    End Sub
    Private Sub cmbVolume2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbVolume2.SelectedIndexChanged

        UpdateListOfImages()

    End Sub

    Private Sub cmbUserIdName2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUserIdName2.SelectedIndexChanged

        UpdateListOfVolumes()

    End Sub
    Private Sub cmbImageBackup2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbImageBackup2.SelectedIndexChanged

        UpdateListOfSnapShot()

    End Sub
#End Region

#Region "Restore"
    Private Sub CbRetoreTragetDriveList_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The placeholder text must match the one added in ListRestoreTargetDrives. Closing the list on it
        ' leaves the arrows unchanged.
        If CbRetoreTragetDriveList.Text = "None are avalible" Then

        Else
            SetArrows("True", "False", "True", "Image Restore")
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the restore target list from freshly gathered device structures. It offers only
    ''' non-system devices whose drive letter differs from the drive holding the backup.
    ''' </summary>
    Private Sub ListRestoreTargetDrives(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer

        SetStorageDevicesStuctures()

        CbRetoreTragetDriveList.Items.Clear()
        For i = 1 To mySysInfo.TotalDevices
            ' The backup root's first two characters are its drive, so for a root of D:\Images
            ' every device with letter D: is skipped.
            If mySysInfo.Devices(i - 1).SystemDisk = "NO" And Not mySysInfo.Devices(i - 1).DriveLatter = mySysInfo.ResetoreRequest.BackupDeviceRoot.Substring(0, 2) Then
                CbRetoreTragetDriveList.Items.Add(mySysInfo.Devices(i - 1).DriveLatter + "\" + mySysInfo.Devices(i - 1).productid)
                ' Selecting index 0 on each add keeps the first entry selected once the list has
                ' any entry.
                CbRetoreTragetDriveList.SelectedIndex = 0
            End If
        Next

        ' With no candidate, SetArrows gets "False" as its third argument and a placeholder entry
        ' is shown instead.
        If CbRetoreTragetDriveList.Items.Count = 0 Then
            SetArrows("True", "False", "False", "Image Restore")
            CbRetoreTragetDriveList.Items.Add("None are avalible")
            CbRetoreTragetDriveList.SelectedIndex = 0

        Else
            SetArrows("True", "False", "True", "Image Restore")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Polls one device per tick, using the device index found in the Tag of the panel held in the
    ''' timer's Tag. It reads the array buffer, refreshes the device state and checks e-mail, then
    ''' acts on RebuildUnitStatus. Status 1 shows rebuild progress and 7 marks a pending rebuild.
    ''' Status 0 closes a rebuild that was in progress by reporting its sub-status.
    ''' </summary>
    Private Sub DupliTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim DupliTimer As Timer = CType(sender, Timer)
        Dim Volume As Char = ChrW(0)
        Dim strMsg As String = ""
        Dim Panel As Panel
        Dim Device As Byte
        Dim i As Integer
        Dim ret As Integer
        Dim dlgRes As DialogResult
        Dim CurrentTime As Date
        Dim eta As TimeSpan
        Dim iHours As Integer
        Dim iMinutes As Integer


        Panel = CType(DupliTimer.Tag, Panel)
        Device = Panel.Tag


        Try
            ' Every tick sets the interval to 5000 ms, so polling runs every five seconds whatever
            ' interval the timer started with.
            DupliTimer.Interval = 5000

            Dim tPBR As Infragistics.Win.UltraWinProgressBar.UltraProgressBar = _
              mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBar
            Dim PBRIndex As Integer = _
               mySysInfo.Devices(Device).DupliInfo.DupliDisk.ProgressBarIndex

            ' Configuration options are enabled for the active device only while no rebuild is in
            ' progress on it.
            If Device = ActiveDupliDisk Then
                EnableDisableSensetiveConfigurationOptions(Device, Not mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress)

            End If
            ' A non-zero return leaves the timer running so the next tick retries. A successful
            ' read with an invalid buffer instead stops this device's polling.
            ret = SendDD4Command(Volume, Device, DD4_Commands.DD4_ReadBuffers, DD4_ReadBuffers_Sub.ArrayBuffer, mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(0))

            If ret = 0 Then
                If Not IsArrayBufferValid(Device) Then
                    DupliTimer.Enabled = False
                    Exit Sub
                End If

            Else 'Error occured
                Exit Sub

            End If
            ' The timer is off while the device data are refreshed and mail may be sent, so it
            ' raises no Tick during that work; it is switched back on right after.
            DupliTimer.Enabled = False

            UpdateGeneralArrayData(Device)

            UpdateChannelInfos(Device)
            UpdateAnySystemChange(Device)

            ShouldWeSendAnyEmailNotification(Device)

            DupliTimer.Enabled = True

            ' A cancel request hides the progress bar and direction indicator, clears the
            ' in-progress flag and keeps polling without looking at the rebuild status.
            If mySysInfo.Devices(Device).DupliInfo.Rebuild.CancelRequest = "YES" Then

                mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = False : tPBR.Visible = False : mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction.Visible = False
                mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True
                DupliTimer.Enabled = True
                Exit Sub
            End If

            Select Case mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitStatus
                Case 0

                    ' Status 0 matters only right after a rebuild: the status-1 branch sets
                    ' RebuildIsInProgress, so an idle device with the flag clear just keeps
                    ' polling.
                    If mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = False Then
                        DupliTimer.Enabled = True
                        Exit Sub
                    End If


                    EnableDisableMainMenu(True)

                    ' The flag is cleared before the sub-status is handled, so the completion
                    ' handling below runs once per rebuild.
                    mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = False

                    Select Case mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitSubStatus
                        Case 0

                            GetRebuildErrorList(Device)
                            ' Sub-statuses 0 and 2 show the same success box, which closes itself
                            ' after 5 seconds, then hide the progress display and return to the
                            ' home panel.
                            EzbMsgBox("Rebuild process completed succesfully.", "This window closes automatically in {0} seconds...", 5, frmEzbMsgBox.EzbMsgBoxResult.OK, frmEzbMsgBox.EzbMsgBoxButtons.OK, Nothing)

                            tPBR.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
                            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction.Visible = tPBR.Visible

                            ' Switching the device timer off and on again restarts its interval
                            ' countdown.
                            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = False
                            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True
                            DupliTimer.Enabled = True
                            LoadHomePanel()

                            Exit Sub
                        Case 2
                            GetRebuildErrorList(Device)
                            EzbMsgBox("Rebuild process completed succesfully.", "This window closes automatically in {0} seconds...", 5, frmEzbMsgBox.EzbMsgBoxResult.OK, frmEzbMsgBox.EzbMsgBoxButtons.OK, Nothing)
                            tPBR.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
                            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction.Visible = tPBR.Visible
                            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True
                            DupliTimer.Enabled = True
                            LoadHomePanel()
                            Exit Sub

                        Case 3 :


                            strMsg = "Rebuild process completed with errors."
                            GetRebuildErrorList(Device)

                        ' Sub-status 4 only hides the progress display and shows no message.
                        Case 4 :
                            tPBR.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
                            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction.Visible = tPBR.Visible
                            mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True
                            DupliTimer.Enabled = True
                            Exit Sub

                        ' Channels are stored zero-based, so an ActiveChannel of 0 is reported as
                        ' Channel - 1.
                        Case 5 : strMsg = "Drive on Channel - " & mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel + 1 & " Failed during Rebuild"
                        Case 6 : strMsg = "Drive on Channel - " & mySysInfo.Devices(Device).DupliInfo.RaidArray.NoneActiveChannel + 1 & " Failed during Rebuild"
                        ' Sub-statuses 8 and 10 set no text, so the box below opens with strMsg's
                        ' empty initial value.
                        Case 8
                        Case 10
                        Case 11 : strMsg = "Rebuild process paused by user request."
                        Case 12 : strMsg = "Target drive must be larger ot equal to the source drive."
                    End Select

                    ' Every sub-status not handled above ends here. RebuildIsInProgress is already
                    ' False, so the progress display is hidden. The device timer is held off while
                    ' the modal box is open, then a buzzer command with argument 0 is sent and
                    ' polling resumes.
                    tPBR.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress
                    mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction.Visible = tPBR.Visible
                    mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = False


                    dlgRes = EzbMsgBox(strMsg, MessageBoxButtons.OK, "Rebuild")
                    ret = SendDD4Command(Volume, Device, DD4_Commands.DD4_BuzzerControl, 0, mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(0))
                    mySysInfo.Devices(Device).DupliInfo.DupliDisk.DupliTimer.Enabled = True
                    DupliTimer.Enabled = True
                    LoadHomePanel()
                    Exit Sub

                ' Status 7 locks the main menu and leaves the pending-rebuild handling to
                ' RebuildisPennding.
                Case 7
                    EnableDisableMainMenu(False)
                    RebuildisPennding(Device)


                Case 1

                    EnableDisableMainMenu(False)
                    Me.PBRebuildDirection.Visible = True

                    ' Reads rebuild progress into RebuildBuffer with sub-command 15. If this fails
                    ' the display is left as it was, but the in-progress flag is still set below.
                    ret = SendDD4Command(Volume, Device, DD4_Commands.DD4_RebuildChannel, 15, mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(0))
                    If ret = 0 Then


                        ' If the rebuild buffer cannot be turned into task pointers, the
                        ' percentage is logged and the tick ends without touching the bar.
                        If UpdateRebuildTaskPointers(Device) = False Then
                            WriteToLog("Invalid Rebuild Buffer. Progress Bar Value -> " & mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent & Now)
                            DupliTimer.Enabled = True
                            Exit Sub
                        End If

                        tPBR.Value = mySysInfo.Devices(Device).DupliInfo.Rebuild.Pecent
                        tPBR.UseOsThemes = DefaultableBoolean.True : tPBR.Visible = mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress : mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction.Visible = tPBR.Visible : tPBR.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous

                        ' No estimate is made at 0 percent, which also keeps the division below
                        ' from dividing by zero.
                        If tPBR.Value <> 0 Then

                            ' The start time is fetched once per rebuild and compared in seconds,
                            ' since CurrentTime divides Ticks (100 ns units) by 10,000,000.
                            If mySysInfo.Devices(Device).DupliInfo.Rebuild.StartTime = 0 Then mySysInfo.Devices(Device).DupliInfo.Rebuild.StartTime = GetRebuildStartTime(Device)

                            mySysInfo.Devices(Device).DupliInfo.Rebuild.CurrentTime = CLng(Now.Ticks / 10000000)
                            ' Remaining minutes equal seconds elapsed per percent times percent
                            ' left, divided by 60. For example, 600 s elapsed at 25 percent gives
                            ' 24 s per percent; 24 * 75 = 1800 s, which is 30 minutes.
                            mySysInfo.Devices(Device).DupliInfo.Rebuild.RemminnigTime = CLng((mySysInfo.Devices(Device).DupliInfo.Rebuild.CurrentTime - mySysInfo.Devices(Device).DupliInfo.Rebuild.StartTime) / tPBR.Value)
                            mySysInfo.Devices(Device).DupliInfo.Rebuild.RemminnigTime = CLng(mySysInfo.Devices(Device).DupliInfo.Rebuild.RemminnigTime * (100 - tPBR.Value) / 60)

                            CurrentTime = Now
                            CurrentTime = CurrentTime.AddMinutes(mySysInfo.Devices(Device).DupliInfo.Rebuild.RemminnigTime)

                            ' Adding the minutes to Now and subtracting Now again turns them into
                            ' a TimeSpan; its first 8 characters are the hh:mm:ss part.
                            eta = CurrentTime - Now()
                            Me.LabelTimeLeft.Text = "Time Left - " & Mid(Convert.ToString(eta), 1, 8)

                            Me.LabelTimeLeft.Visible = True

                        End If

                        ' The full-screen progress value and ShowRebuildProgress are updated only
                        ' for the device currently shown.
                        If Device = ActiveDupliDisk Then
                            UltraProgressScreen.Value = mySysInfo.Devices(ActiveDupliDisk).DupliInfo.Rebuild.Pecent

                            ShowRebuildProgress(Device)

                        End If

                    End If

                    ' Marking the rebuild as in progress lets the next status-0 tick run the
                    ' completion handling above.
                    mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = True

            End Select
            DupliTimer.Enabled = True

        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so they do not leave the handler.
            WriteToLog("Timer - >" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sends at most one single-mode message and one failure message per call, each only when its
    ''' registry next-due check allows it, and records the next due time after each send. Nothing is
    ''' sent for a mirrored array or when e-mail is disabled.
    ''' </summary>
    Sub ShouldWeSendAnyEmailNotification(ByVal Device As Byte)
        Dim i As Integer
        Dim MessageText As String

        Dim ret As Integer
        Dim dlgRes As DialogResult

        If mySysInfo.Devices(Device).DupliInfo.RaidArray.Mirror Then
            Exit Sub
        End If

        If mySysInfo.Email.Disable = "YES" Then
            Exit Sub
        End If

        ' Reaching this point means the array is not mirrored, which is the condition the
        ' single-mode message reports.
        If IsThatTimeToSendEmail("Single") Then
            MessageText = String.Format(Now() & " DupliDisk Serial Number - {0}({1}) is running in single mode", mySysInfo.Devices(Device).DupliInfo.Serial_Number, Device)
            SendNotificationEmail(MessageText)
            RegisterNextEmailTime("Single")
        End If


        If IsThatTimeToSendEmail("Failure") Then
            ' Channels are scanned in order, and only the first one with status 9 is reported,
            ' using its 1-based number from the loop counter; Exit Sub ends the call after that
            ' one message.
            For i = 1 To mySysInfo.Devices(Device).DupliInfo.MaxChennels
                If mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(i - 1).Status = 9 Then
                    MessageText = String.Format(Now() & " DupliDisk Serial Number - {0}({1}) reporting drive failure at channel - {2}", mySysInfo.Devices(Device).DupliInfo.Serial_Number, Device, i)
                    SendNotificationEmail(MessageText)
                    RegisterNextEmailTime("Failure")
                    Exit Sub
                End If

            Next
        End If


    End Sub

    ''' <summary>
    ''' Returns whether a message of the given kind is due. The kind must be enabled in
    ''' mySysInfo.Email; after that the registry value decides. "Any Time" means due, "Done" means
    ''' already sent under the Once frequency, and anything else is read as the next due date and
    ''' time.
    ''' </summary>
    Public Function IsThatTimeToSendEmail(ByVal Type As String) As Boolean
        Dim LastExcutionTime As Date
        Dim CurrentTime As Date
        Dim strValue As String
        Dim FromRegistry As String = ""

        CurrentTime = Now()

        Select Case Type
            Case "Single"
                FromRegistry = "Next.Notify.If.Running.Single.Mode"
                If Not mySysInfo.Email.ReportSingleMode = "YES" Then Return False
            Case "Failure"
                FromRegistry = "Next.Notify.After.Drive.Failure"
                If Not mySysInfo.Email.ReportFailure = "YES" Then Return False
        End Select

        Try
            strValue = GetSwapRegistryValue("Email.Notification", FromRegistry)

            If strValue = "Any Time" Then
                IsThatTimeToSendEmail = True
                Exit Function
            ElseIf strValue = "Done" Then
                IsThatTimeToSendEmail = False
                Exit Function
            End If

            ' A value that is not a valid date makes Convert.ToDateTime throw, and the Catch turns
            ' that into False, so that kind stays not due until the value is rewritten.
            LastExcutionTime = Convert.ToDateTime(GetSwapRegistryValue("Email.Notification", FromRegistry))
            ' A stored time is due once it has been reached, so a tick that misses its minute
            ' (program closed, timer busy) still sends on a later tick.
            If CurrentTime >= LastExcutionTime Then
                Return True
            Else
                Return False
            End If



        Catch ex As Exception
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Stores when the next message of the given kind may be sent, based on
    ''' mySysInfo.Email.Frequency. Once writes "Done"; the other frequencies write the current hour
    ''' rounded down plus the interval. Any exception is swallowed.
    ''' </summary>
    Sub RegisterNextEmailTime(ByVal Type As String)

        Dim reg As RegistryKey
        Dim nextTime As DateTime
        Dim CurrentTime As DateTime

        reg = Registry.LocalMachine
        CurrentTime = Now
        ' Removing the minutes and then the seconds rounds down to the hour. For example, 14:37:22
        ' becomes 14:00:22 and then 14:00:00, so Every 2 Hour yields 16:00:00.
        CurrentTime = CurrentTime.AddMinutes(CurrentTime.Minute * -1)
        CurrentTime = CurrentTime.AddSeconds(CurrentTime.Second * -1)

        ' If the parent key does not exist, nothing is written and the previous next-due value
        ' stays in place.
        If reg.OpenSubKey("Software\DPS\DupliDisk-4\", False) Is Nothing Then Exit Sub

        Try
            ' Opening with writable True is needed for SetValue. The name differs only in case
            ' from the "Email.Notification" section read elsewhere, which still matches because
            ' registry key names are case-insensitive.
            reg = reg.OpenSubKey("Software\DPS\DupliDisk-4\email.Notification", True)

            Select Case mySysInfo.Email.Frequency
                Case "Once"
                    Select Case Type
                        Case "Single" : reg.SetValue("Next.Notify.If.Running.Single.Mode", "Done")
                        Case "Failure" : reg.SetValue("Next.Notify.After.Drive.Failure", "Done")
                    End Select
                    reg.Close()
                    Exit Sub
                Case "Every 1 Hour" : nextTime = CurrentTime.AddHours(1)
                Case "Every 2 Hour" : nextTime = CurrentTime.AddHours(2)
                Case "Every 4 Hour" : nextTime = CurrentTime.AddHours(4)
                Case "Every 6 Hour" : nextTime = CurrentTime.AddHours(6)
                Case "Every 12 Hour" : nextTime = CurrentTime.AddHours(12)
                Case "Daily" : nextTime = CurrentTime.AddDays(1)
                Case "Weekly" : nextTime = CurrentTime.AddDays(7)


            End Select

            Select Case Type
                ' The time is stored as text in the general date format and is later parsed back
                ' with Convert.ToDateTime by IsThatTimeToSendEmail.
                Case "Single" : reg.SetValue("Next.Notify.If.Running.Single.Mode", FormatDateTime(nextTime))
                Case "Failure" : reg.SetValue("Next.Notify.After.Drive.Failure", FormatDateTime(nextTime))
            End Select
            reg.Close()

        Catch ex As Exception


        End Try

    End Sub


    ''' <summary>
    ''' Copies the e-mail settings from the registry into mySysInfo.Email. The notification checks
    ''' read these fields, so they reflect the registry only as of the last call.
    ''' </summary>
    Public Sub GetDeviceEmailProperties()
        mySysInfo.Email.Disable = GetSwapRegistryValue("Email.Notification", "Notify.Disabled")
        mySysInfo.Email.Frequency = GetSwapRegistryValue("Email.Notification", "Email.Frequency")
        mySysInfo.Email.ReportFailure = GetSwapRegistryValue("Email.Notification", "Notify.After.Drive.Failure")
        mySysInfo.Email.ReportSingleMode = GetSwapRegistryValue("Email.Notification", "Notify.If.Running.Single.Mode")
        mySysInfo.Email.FromAddress = GetSwapRegistryValue("Email.Notification", "From.Email.Address")
        mySysInfo.Email.Toaddress = GetSwapRegistryValue("Email.Notification", "To.Email.Address")
        mySysInfo.Email.SmtpHost = GetSwapRegistryValue("Email.Notification", "SMPT.Mail.Host")
        mySysInfo.Email.Subject = GetSwapRegistryValue("Email.Notification", "Email.Subject")

    End Sub


End Class
