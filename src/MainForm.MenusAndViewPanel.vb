' Handles the main window's menu commands, navigation-bar switching and the restore-history
' controls, and shows one content panel at a time. Handlers pick a panel and call ViewPanel, which
' finds that panel's help text in PanelDescription, loads it into the matching rich-text box,
' enables or disables navigation-bar groups, and brings the panel to the front. Several handlers
' first set the shared ActiveDupliDisk from the clicked menu item's Tag, or save the selected
' group in mySysInfo.ExploerBar so it can be restored later. The restore-point handlers fill
' ListBoxImagesTime from HistoryGrid.RestorePointsList for a chosen date, sort it, and build the
' context menu for the selected image.
Option Strict Off
Option Explicit On

Imports DD4.DD4Functions
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets both "next notify" values under the notification subkey to "Any Time", writing each one
    ''' only when its stored value differs.
    ''' </summary>
    Public Sub SetNextEmailToAnyTime(ByVal Device As Byte)
        Dim yourkey As Microsoft.Win32.RegistryKey

        yourkey = Microsoft.Win32.Registry.LocalMachine
        Try
            ' This read-only probe of the base key returns early without creating anything when
            ' the application's key is absent.
            If yourkey.OpenSubKey("Software\DPS\DupliDisk-4\", False) Is Nothing Then
                Exit Sub
            End If

            ' Reopened writable. If the notification subkey is missing, OpenSubKey returns Nothing
            ' and the next call throws. The empty Catch swallows that and any access error, so the
            ' method then does nothing.
            yourkey = yourkey.OpenSubKey("Software\DPS\DupliDisk-4\email.Notification", True)

            ' With Option Strict Off this is a late-bound string comparison, so a missing value
            ' (Nothing) counts as different and gets written.
            If yourkey.GetValue("Next.Notify.If.Running.Single.Mode") <> "Any Time" Then
                yourkey.SetValue("Next.Notify.If.Running.Single.Mode", "Any Time")
            End If

            If yourkey.GetValue("Next.Notify.After.Drive.Failure") <> "Any Time" Then
                yourkey.SetValue("Next.Notify.After.Drive.Failure", "Any Time")
            End If
            yourkey.Close()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Reloads the array values only when the changed device is the active one. It then rebuilds
    ''' the hover text for any device that is not a duplicator.
    ''' </summary>
    Public Sub UpdateAnySystemChange(ByVal Device As Byte)

        If Device = ActiveDupliDisk Then
            LoadArrayValues(Device)
        End If

        'No need to change tooltips if the device is a duplicator
        If mySysInfo.Devices(Device).DupliInfo.ProductType = "Duplicator" Then Exit Sub

        Dim strTooltip As String
        ' Produces three lines, for example "<type>", "Array Status<tab>- <status>" and "Host
        ' Connection<tab>- <connection>", with GetArrayStatus queried at this moment.
        strTooltip = mySysInfo.Devices(Device).DupliInfo.DupliType & vbNewLine & _
                     "Array Status" & vbTab & "- " & GetArrayStatus(Device) & vbNewLine & _
                     "Host Connection" & vbTab & "- " & mySysInfo.Devices(Device).DupliInfo.HostConnection

        SetToolTip(mySysInfo.Devices(Device).DupliInfo.DupliDisk.Dupli, strTooltip)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    End Sub

    Private Sub RbArchiveDataToLocalVolume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbArchiveDataToLocalVolume.Click
        ' The two archive-destination radio buttons toggle which target combo box is visible, so
        ' only one of local volume or FTP is shown.
        ComBArchiveToLocalVolume.Visible = True
        ComBArchiveToFTP.Visible = False
    End Sub

    Private Sub RbArchiveDataToFTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbArchiveDataToFTP.Click
        ComBArchiveToLocalVolume.Visible = False
        ComBArchiveToFTP.Visible = True
    End Sub

    Private Sub mnuCloseApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCloseApp.Click
        ' Only hides the window; the process and its tray icon stay alive.
        Me.Hide()
    End Sub

    Public Sub mnuExitApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExitApp.Click
        ' The tray icon is hidden before exiting so it does not linger in the notification area
        ' after the process ends.
        App.mNotify.Visible = False
        Application.Exit()
    End Sub

    Private Sub mnuLicenseInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub lblChoosePhysicalDrives1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub MenuItemQuickBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemQuickBackup.Click
        ' The string tells StartQuickBackup which control started the backup.
        Backup.StartQuickBackup("Tools Bar")
    End Sub

    Private Sub mmuFirmwareUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmuFirmwareUpgrade.Click
        'Upgrade Info Panel.
        ModuleFuncs.SetArrows("True", "False", "True", "Firmware - Location Selector")
        ' The text passed to SetArrows is the same "Firmware - Location Selector" value that
        ' ViewPanel tests in RequestedFunction to choose FirmwareUpgradeHelp(0), so SetArrows runs
        ' first.
        ViewPanel(PanelFrimWareUpgrade)

    End Sub

    Private Sub mnuFrimwareDowngrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ctlSender As ToolStripMenuItem
        Dim FwBytes() As Byte
        Dim ActiveDevice As Byte
        Dim iRetVal As Integer
        Dim Volume As Char

        Dim answer As System.Windows.Forms.DialogResult

        sender.GetType()

        ctlSender = sender
        Volume = ""

        ' ReDim with upper bound 512 gives 513 zeroed bytes, and the buffer starts at FwBytes(0)
        ' in the device call.
        ReDim FwBytes(512)
        ' The menu item's Tag must hold a number from 0 to 255; otherwise CByte throws here,
        ' before any prompt.
        ActiveDevice = CByte(ctlSender.Tag)

        answer = EzbMsgBox("Do you like to downgrade the firmware revision?", frmEzbMsgBox.EzbMsgBoxButtons.YesNo, "Frimware")

        ' Any answer other than No carries on to the downgrade.
        If answer = Windows.Forms.DialogResult.No Then Exit Sub

        EzbMsgBox("Downgrading may take few seconds.....", "This window closes automatically in {0} seconds...", 5, frmEzbMsgBox.EzbMsgBoxResult.Cancel, frmEzbMsgBox.EzbMsgBoxButtons.OK)

        ' Sends command 2 with argument 1 to the selected device; a non-zero return is treated as
        ' failure and its code is shown.
        iRetVal = SendDD4Command(Volume, ActiveDevice, 2, 1, FwBytes(0))

        If iRetVal <> 0 Then
            EzbMsgBox("Error Downgrading " & CStr(iRetVal))
            Exit Sub
        End If

        ' A shutdown is offered only after a zero return. The user is asked to close applications
        ' first because the shutdown call follows straight after OK.
        If EzbMsgBox("Your system must be shut down completely" & vbNewLine & _
            "in order for the firmware upgrade to take effect." & vbNewLine & _
            "Shut down now?", MessageBoxButtons.YesNo, "Firmware Upgrade Completed Successfully") = frmEzbMsgBox.EzbMsgBoxResult.Yes Then

            WriteToLog("Requested system shutdown after firmware upgrade at " & Now)

            EzbMsgBox("Please close all open applications" & vbNewLine & _
                "and click OK.", , "Firmware Upgrade")

            ' A return of 1 from ShutdownSystem is treated as failure, which is logged and
            ' followed by a manual-shutdown prompt.
            If EzImage.ShutdownSystem(0, False, False) = 1 Then
                WriteToLog("System Shutdown failed at " & Now)

                EzbMsgBox("Automatic shutdown failed. Please shut down your computer manually.", , "Firmware Upgrade")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Selects the device from the clicked ToolStripMenuItem's Tag and opens the firmware panel at
    ''' the location-selector step.
    ''' </summary>
    Private Sub mmuDupliFirmwareUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim ctlSender As ToolStripMenuItem

        sender.GetType()

        ' Assigning sender to a typed variable under Option Strict Off throws InvalidCastException
        ' for other control types. That is why a separate handler below exists for classic
        ' MenuItem senders.
        ctlSender = sender
        ActiveDupliDisk = CInt(ctlSender.Tag)

        ModuleFuncs.SetArrows("True", "False", "True", "Firmware - Location Selector")
        ViewPanel(PanelFrimWareUpgrade)
    End Sub
    ''' <summary>
    ''' Does the same as the handler above for a classic MenuItem sender.
    ''' </summary>
    Private Sub mmuDupliFirmwareUpgrade_Click_Tools(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ctlSender As MenuItem

        sender.GetType()

        ctlSender = sender
        ActiveDupliDisk = CInt(ctlSender.Tag)

        ModuleFuncs.SetArrows("True", "False", "True", "Firmware - Location Selector")
        ViewPanel(PanelFrimWareUpgrade)
    End Sub

    ''' <summary>
    ''' Makes the Tag's device active, then enables the whole navigation bar and the Rebuild group
    ''' before activating that group. The group is enabled first because the bar uses the Enabled
    ''' flag to allow activation.
    ''' </summary>
    Private Sub mnuRebuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ctlSender As ToolStripMenuItem

        sender.GetType()

        ctlSender = sender
        ActiveDupliDisk = CInt(ctlSender.Tag)
        uxplbarNavigationBar.Enabled = True
        uxplbarNavigationBar.Groups("Rebuild").Enabled = True
        uxplbarNavigationBar.ActiveGroup = uxplbarNavigationBar.Groups("Rebuild")

    End Sub
    ''' <summary>
    ''' Does the same as the handler above, for a classic MenuItem sender.
    ''' </summary>
    Private Sub mnuRebuild_Click_Tools(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ctlSender As MenuItem

        sender.GetType()

        ctlSender = sender
        ActiveDupliDisk = CInt(ctlSender.Tag)
        uxplbarNavigationBar.Enabled = True
        uxplbarNavigationBar.Groups("Rebuild").Enabled = True
        uxplbarNavigationBar.ActiveGroup = uxplbarNavigationBar.Groups("Rebuild")

    End Sub

    Private Sub mnuBrireliaHomePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBrireliaHomePage.Click
        ' Starts the system's IExplore process with the vendor page as its argument, separate from
        ' this application's own process.
        Process.Start("IExplore", "http://www.vendor-site.example")
    End Sub

    Private Sub mnuRegisterApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRegisterApp.Click
        Process.Start("IExplore", "http://www.vendor-site.example/product_registration.php")
    End Sub

    Private Sub lblFPGARevision_DD4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFPGARevision_DD4.Click
    End Sub

    Private Sub MenuItemSwapProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmuSwapProperties.Click
        ' Reloads the hardware information panel for the swap device.
        LoadPanelHardwareInfo_DD4()
    End Sub

    Private Sub mnuConfigureEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConfigureEmail.Click
        ' The current group is saved before switching so ReLoadLastSelectedBar can return to it
        ' when the dialog is done.
        mySysInfo.ExploerBar = uxplbarNavigationBar.SelectedGroup

        uxplbarNavigationBar.Groups("Information").Enabled = True
        uxplbarNavigationBar.SelectedGroup = uxplbarNavigationBar.Groups("Information")
        uxplbarNavigationBar.ActiveGroup = uxplbarNavigationBar.Groups("Information")

        RTBoxInformation.Clear()
        ' Configuration and Rebuild stay disabled while the email dialog is shown and are
        ' re-enabled only after ShowConfigureEmailDialog returns.
        uxplbarNavigationBarGroup(False)
        RTBoxInformation.Text = EmailHelp.Text
        ' Setting Rtf after Text replaces the plain text with the formatted version; the same
        ' Clear, Text, Rtf order is used throughout this form.
        RTBoxInformation.Rtf = EmailHelp.Rtf

        Notification.ShowConfigureEmailDialog()

        uxplbarNavigationBarGroup(True)
        ReLoadLastSelectedBar()
    End Sub

    ''' <summary>
    ''' Adds a red bold message label to PanelDupliDisks at Picture_Dupli's position. Each call adds
    ''' another label, and any failure is logged instead of raised.
    ''' </summary>
    Sub DisplayNoDupliDiskMessege()

        Dim lblMessege As New Label()
        Try
            lblMessege.Text = "No EzRaid devices were found"
            lblMessege.BackColor = System.Drawing.Color.Transparent
            lblMessege.Font = New Font("Verdana", 10, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            lblMessege.ForeColor = System.Drawing.Color.Red
            lblMessege.AutoSize = True
            lblMessege.Location = Me.Picture_Dupli.Location
            Me.PanelDupliDisks.Controls.Add(lblMessege)
        Catch ex As Exception
            WriteToLog("Error adding lable for no duplidisk found: " + ex.Message)
        End Try

    End Sub

    Private Sub mnuCheckForUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCheckForUpdates.Click
        ' The license check comes first. An unlicensed copy is stopped only while
        ' IsAppInTrialPeriod is true, and only then is connectivity tested.
        If mySysInfo.License <> "Valid" AndAlso IsAppInTrialPeriod Then
            EzbMsgBox("You need to activate EzBackup to use this feature.", , "Check For Updates...")
        ElseIf Not IsInternetConnectionAvailable() Then
            EzbMsgBox("This feature requires an internet connection", , "Check For Updates...")
        Else
            ' The wait cursor is set before the check, which may block the UI thread.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            CheckForAppUpdates(True, True)
        End If
    End Sub

    Private Sub mnuSendLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSendLogs.Click
        ' Without a connection the request is logged and the user is told, and no form is created.
        If Not IsInternetConnectionAvailable() Then
            Debug_WriteLine("--> Error in SendLogs(): No internet connection!")
            EzbMsgBox("This feature requires an internet connection", , "Send Logs to Support...")
            Exit Sub
        End If

        Dim LogForm As New LogSupportForm

        ' The support form is filled with user details before it is shown modelessly, so this
        ' handler returns at once.
        GetUserData(LogForm)
        LogForm.Show()

    End Sub

    Private Sub CbRetoreTragetDriveList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbRetoreTragetDriveList.SelectedIndexChanged

        ' The label's TabIndex holds the chosen target drive's value. SelectedValue is converted
        ' late, so a non-numeric value throws.
        lblTargetDriveIndex.TabIndex = CbRetoreTragetDriveList.SelectedValue

    End Sub

    Private Sub mnuApplySnapshots_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuApplySnapshots.Click

    End Sub

    Private Sub LabelImageRestoreDriveList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelImageRestoreDriveList.Click

        ' Clicking the label refreshes the list of possible restore targets.
        Restore.ListAllAvalibleTargetDrives()

    End Sub

    Private Sub uxplbarNavigationBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxplbarNavigationBar.Click

    End Sub

    Private Sub CbDriveToRestoreFrom_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbDriveToRestoreFrom.SelectedValueChanged
        ' A new source drive changes which users exist, so the user list is refreshed before the
        ' target drive list.
        Restore.UpdateListOfUsers()

        Restore.ListAllAvalibleTargetDrives()

    End Sub

    Private Sub CbRestoreImageDate_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbRestoreImageDate.SelectedValueChanged

        ' A new image date refreshes the snapshot list for that date.
        Restore.UpdateListOfSnapShot()

    End Sub

    Private Sub CbRestoreUserId_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbRestoreUserId.SelectedValueChanged

        ' A new user refreshes that user's image list.
        Restore.UpdateListOfImages()


    End Sub
    Private Sub cmbDestDrive_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDestDrive.SelectedValueChanged

        ' The caption is reset first so the drive suffix never builds up over repeated changes.
        chkReformatSwapBeforeImageBackup.Text = "Format Backup Drive "

        ' Adds a drive letter only when the second character is a colon. For example, "E:\Backup"
        ' gives "Format Backup Drive (E:)", while text shorter than two characters leaves no
        ' suffix.
        If cmbDestDrive.Text.Length >= 2 AndAlso cmbDestDrive.Text.Substring(1, 1) = ":" Then
            chkReformatSwapBeforeImageBackup.Text &= "(" & cmbDestDrive.Text.Substring(0, 2) & ")"
        End If
    End Sub

    Private Sub mnuHelpTopics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTopics.Click
        ' The PDF manual is opened only when a reader registry key exists. Otherwise the user may
        ' open the reader download page.
        If ReaderIsInstalled() Then
            Help.ShowHelp(Me, m_AppPath & "EzRAID_Manual.pdf")
        Else
            Dim ans As DialogResult = MessageBox.Show(AppResources.Messages.AdobeReaderRequired, _
                                                      "Acrobat Reader Required", _
                                                      MessageBoxButtons.YesNo, _
                                                      MessageBoxIcon.Question)
            If ans = Windows.Forms.DialogResult.Yes Then LaunchURL("http://www.adobe.com/products/acrobat/readstep2.html")
        End If
    End Sub

    ''' <summary>
    ''' Tests only whether the reader's registry key exists, not its version or whether the program
    ''' is present on disk.
    ''' </summary>
    Public Function ReaderIsInstalled() As Boolean
        Dim regkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Adobe\Acrobat Reader")
        Return (Not regkey Is Nothing)
    End Function

    ''' <summary>
    ''' Keeps one help viewer process. It starts a new one when none is recorded, or brings the
    ''' recorded one forward.
    ''' </summary>
    Private Sub OpenHelpFile(ByVal helpFile As String)
        Try
            If m_HelpFileProcessID = 0 Then
                m_HelpFileProcessID = Process.Start(helpFile).Id
            Else
                Try
                    Dim hwnd As IntPtr
                    Dim p As Process

                    ' GetProcessById throws ArgumentException when that process has exited, and
                    ' the inner Catch then starts a fresh viewer and records its ID.
                    p = Process.GetProcessById(m_HelpFileProcessID)
                    hwnd = p.MainWindowHandle

                    ' A visible minimized window is restored, a visible normal one is activated,
                    ' and a hidden one is shown.
                    If IsWindowVisible(hwnd) Then
                        If IsIconic(hwnd) Then
                            RestoreWindow(hwnd, 9)
                        Else
                            ActivateWindow(hwnd)
                        End If
                    Else
                        ShowWindow(hwnd, SW_SHOW)
                    End If
                Catch exNoProcess As ArgumentException
                    m_HelpFileProcessID = Process.Start(helpFile).Id
                End Try
            End If
        Catch ex As Exception
            WriteToLog("Error opening Help file " & helpFile & ": " & ex.Message & " at " & CStr(Now))
            EzbMsgBox("Error opening Help file " & helpFile & ": " & vbNewLine & ex.Message)


        End Try
    End Sub

    Private Sub mnuGetTechSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGetTechSupport.Click
        Process.Start("IExplore", "http://www.vendor-site.example/support_contact.php")
    End Sub


    Private Sub MenuView_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Hardware Properties is offered only when the swap "Initialization" registry value is
        ' exactly "Valid".
        If GetSwapRegistryInfo("Initialization") = "Valid" Then
            MenuHardwareProperties.Visible = True
        Else
            MenuHardwareProperties.Visible = False
        End If
    End Sub

    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Reached only for closes that FormClosing did not cancel, such as Exit or a system
        ' shutdown, and it ends the message loop.
        Application.Exit()
    End Sub

    ''' <summary>
    ''' A user's close is cancelled, so the program keeps running with the window hidden; Exit
    ''' (File menu or tray) closes it for good, and FormClosed then ends the program.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Hide()
        ' For example, a Windows shutdown has CloseReason.WindowsShutDown, so it is not cancelled
        ' and the session can end. The form has already been hidden either way.
        e.Cancel = (e.CloseReason = CloseReason.UserClosing)
    End Sub

    ''' <summary>
    ''' Shows one panel and its help text. PanelDescription is searched for an entry with the
    ''' panel's Name; with no match, the panel is only brought to the front.
    ''' </summary>
    Sub ViewPanel(ByVal CurrentPanel As System.Windows.Forms.Panel)

        Dim CurrentGroupPanel As Globals.PanelInfo = Nothing

        Dim TempFont As Font = New Font("Arial", 10, FontStyle.Bold)

        For Each CurrentGroupPanel In PanelDescription
            If CurrentGroupPanel.Name = CurrentPanel.Name Then
                Select Case CurrentPanel.Name
                    Case "PanelRaidDevices"
                        RTBoxHome.Clear()
                        ' This panel's Text comes from the stored box's SelectedText, but the Rtf
                        ' set just after replaces it anyway.
                        RTBoxHome.Text = CurrentGroupPanel.Text.SelectedText
                        RTBoxHome.Rtf = CurrentGroupPanel.Text.Rtf
                        uxplbarNavigationBarGroup(False)


                    Case "PanelConfiguration"
                        RTBoxConfiguration.Clear()
                        RTBoxConfiguration.Text = CurrentGroupPanel.Text.Text
                        RTBoxConfiguration.Rtf = CurrentGroupPanel.Text.Rtf
                        uxplbarNavigationBarGroup(True)


                    Case "PanelProgressBar"
                        RTBoxRebuild.Clear()
                        ' The progress panel's help depends on mySysInfo.ProgressBarInfo.User. The
                        ' two rebuild states fill RTBoxRebuild and then select the Rebuild group
                        ' below.
                        Select Case (mySysInfo.ProgressBarInfo.User)
                            Case "Rebuild Conformation"
                                RTBoxRebuild.Text = RebuildHelp(0).Text
                                RTBoxRebuild.Rtf = RebuildHelp(0).Rtf

                            Case "Rebuilding"
                                RTBoxRebuild.Text = RebuildHelp(1).Text
                                RTBoxRebuild.Rtf = RebuildHelp(1).Rtf

                            ' For an internet check the panel is shown with no change to help text
                            ' or groups.
                            Case "Internet Connection"
                                CurrentPanel.BringToFront()
                                Exit Sub

                            ' The firmware states write to RTBoxInformation, not RTBoxRebuild, and
                            ' return early so the Rebuild group is not selected.
                            Case "Firmware Download"
                                RTBoxInformation.Text = FirmwareUpgradeHelp(1).Text
                                RTBoxInformation.Rtf = FirmwareUpgradeHelp(1).Rtf
                                CurrentPanel.BringToFront()
                                Exit Sub

                            Case "Firmware Upgrade"
                                RTBoxInformation.Text = FirmwareUpgradeHelp(2).Text
                                RTBoxInformation.Rtf = FirmwareUpgradeHelp(2).Rtf
                                CurrentPanel.BringToFront()
                                Exit Sub

                        End Select

                        uxplbarNavigationBar.SelectedGroup = uxplbarNavigationBar.Groups("Rebuild")
                        uxplbarNavigationBar.Groups("Rebuild").Enabled = True

                    Case "PanelFrimWareUpgrade"
                        RTBoxInformation.Clear()
                        ' RequestedFunction chooses FirmwareUpgradeHelp index 0, 1 or 2 for
                        ' location selector, download or upgrade. Any other value leaves the box
                        ' empty.
                        Select Case (RequestedFunction)
                            Case "Firmware - Location Selector"
                                RTBoxInformation.Text = FirmwareUpgradeHelp(0).Text
                                RTBoxInformation.Rtf = FirmwareUpgradeHelp(0).Rtf

                            Case "Firmware Download"
                                RTBoxInformation.Text = FirmwareUpgradeHelp(1).Text
                                RTBoxInformation.Rtf = FirmwareUpgradeHelp(1).Rtf

                            Case "Firmware Upgrade"
                                RTBoxInformation.Text = FirmwareUpgradeHelp(2).Text
                                RTBoxInformation.Rtf = FirmwareUpgradeHelp(2).Rtf
                        End Select
                        uxplbarNavigationBar.SelectedGroup = uxplbarNavigationBar.Groups("Information")
                        ' During firmware work Home is disabled and Information is enabled.
                        ' Configuration and Rebuild are disabled through
                        ' uxplbarNavigationBarGroup.
                        uxplbarNavigationBar.Groups("Home").Enabled = False
                        uxplbarNavigationBar.Groups("Information").Enabled = True
                        uxplbarNavigationBarGroup(False)
                    Case Else
                        ' Every panel not named above saves the current group so it can be
                        ' restored, and shows its description in the Information group.
                        mySysInfo.ExploerBar = uxplbarNavigationBar.SelectedGroup
                        uxplbarNavigationBar.Enabled = True
                        uxplbarNavigationBarGroup(False)
                        uxplbarNavigationBar.Groups("Home").Enabled = False

                        uxplbarNavigationBar.Groups("Information").Enabled = True
                        uxplbarNavigationBar.SelectedGroup = uxplbarNavigationBar.Groups("Information")
                        uxplbarNavigationBar.ActiveGroup = uxplbarNavigationBar.Groups("Information")
                        RTBoxInformation.Clear()

                        RTBoxInformation.Text = CurrentGroupPanel.Text.SelectedText
                        RTBoxInformation.Rtf = CurrentGroupPanel.Text.Rtf

                        uxplbarNavigationBar.Groups("Information").Enabled = True
                End Select
                ' Stops at the first matching entry, so a later entry with the same Name is never
                ' used.
                Exit For
            End If
        Next

        ' Panels that did not return early are brought in front of the other panels here.
        CurrentPanel.BringToFront()
    End Sub

    ''' <summary>
    ''' Enables or disables Configuration and Rebuild together; Home and Information are set by the
    ''' callers.
    ''' </summary>
    Sub uxplbarNavigationBarGroup(ByVal state As Boolean)
        uxplbarNavigationBar.Groups("Configuration").Enabled = state
        uxplbarNavigationBar.Groups("Rebuild").Enabled = state

    End Sub

    Private Sub MenuTools_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuTools.Popup

        ' The swap-specific item is visible only when SwapDevice is exactly "YES", checked case by
        ' case each time the menu opens.
        If mySysInfo.SwapDevice = "YES" Then
            MenuItemSwapSpecific.Visible = True
        Else
            MenuItemSwapSpecific.Visible = False
        End If
    End Sub


    Private Sub ListBoxImagesTime_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBoxImagesTime.MouseDown

        Dim targetItem As String = Me.ListBoxImagesTime.GetItemText(Me.ListBoxImagesTime.SelectedItem)
    End Sub

    Private Sub MonthCalendarRestorePoints_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendarRestorePoints.DateChanged

        ' Any date change hides the time list until DateSelected fills it again.
        ListBoxImagesTime.Visible = False
    End Sub

    Private Sub MonthCalendarRestorePoints_DateSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendarRestorePoints.DateSelected
        Dim RestorePoint As RestorePoint = Nothing
        Dim MyDate As Date = Nothing

        ' e.Start is a date at midnight, so a restore point matches only when CDate of its
        ' ImageDate has no time part and falls on that day.
        MyDate = e.Start

        ListBoxImagesTime.Items.Clear()
        For Each RestorePoint In HistoryGrid.RestorePointsList
            If MyDate = CDate(RestorePoint.ImageDate) Then
                ListBoxImagesTime.Items.Add(RestorePoint.ImageTime)
            End If
        Next

        'order the time of snustods in assending order
        If ListBoxImagesTime.Items.Count = 0 Then
            ListBoxImagesTime.Visible = False
        Else
            ' Sorting, showing and selecting index 0 happen in that order, so
            ' ListBoxImagesTime.Text holds the earliest time. ImageMenuTools_Opening later reads
            ' that text.
            SordListByTimeAndDate()
            ListBoxImagesTime.Visible = True
            ListBoxImagesTime.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Sorts ListBoxImagesTime in ascending time order by repeated minimum selection on a copy;
    ''' despite its name, MaxDateTime holds the smallest value found in each pass.
    ''' </summary>
    Private Sub SordListByTimeAndDate()
        Dim index As Integer
        Dim NewListBox As New ListBox
        Dim MaxDateTime As Date
        NewListBox.Items.Clear()
        'Save items in the ListBoxImagesTime in in new Listbox
        For index = 1 To ListBoxImagesTime.Items.Count
            NewListBox.Items.Add(ListBoxImagesTime.Items(index - 1))
        Next

        ListBoxImagesTime.Items.Clear()
        ' Each outer pass adds exactly one entry to ListBoxImagesTime, the earliest time left in
        ' the copy. So the refilled list always has as many entries as the copy.
        For index1 = 1 To NewListBox.Items.Count
            ' Each pass starts from the item at its own position and then scans the whole copy. A
            ' strict ">" keeps the earlier of two equal times, so duplicates are each added once.
            MaxDateTime = NewListBox.Items(index1 - 1)
            index = index1
            For index2 = 1 To NewListBox.Items.Count
                If MaxDateTime > NewListBox.Items(index2 - 1) Then
                    MaxDateTime = NewListBox.Items(index2 - 1)
                    index = index2
                End If
            Next
            ' The chosen slot is overwritten with Now so later passes skip it, which relies on
            ' every stored time being earlier than Now. For example, [10:30, 09:15, 11:00] yields
            ' 09:15, then 10:30, then 11:00.
            NewListBox.Items(index - 1) = Now
            ListBoxImagesTime.Items.Add(MaxDateTime)

        Next


    End Sub

    Private Sub CBoxHistoryBackupDrive_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBoxHistoryBackupDrive.SelectedIndexChanged

        CBoxHistroy2UserId.Items.Clear()
        ' Lists the user IDs of the selected backup drive. When TotalUsers is 0 the combo stays
        ' empty with no selection.
        For index = 1 To RestorePoints.Devices(CBoxHistoryBackupDrive.SelectedIndex).TotalUsers

            CBoxHistroy2UserId.Items.Add(RestorePoints.Devices(CBoxHistoryBackupDrive.SelectedIndex).UserID(index - 1).UserIdName)
            CBoxHistroy2UserId.SelectedIndex = 0
        Next
    End Sub

    Private Sub CBoxHistroy2UserId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBoxHistroy2UserId.SelectedIndexChanged
        Dim BackupdriveIndex As Integer = CBoxHistoryBackupDrive.SelectedIndex
        Dim UesridIndex As Integer = CBoxHistroy2UserId.SelectedIndex

        ' Changing the user hides the time list until a new date is picked.
        ListBoxImagesTime.Visible = False
    End Sub

    Private Sub ImageMenuTools_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ImageMenuTools.Opening
        Dim CurrentImageFile As Object = Nothing
        Dim mnuItem As ToolStripMenuItem
        Dim SelectedImageTime As Date
        Dim RestorePoint As RestorePoint

        ' The menu is rebuilt from scratch each time it opens, for the time now selected.
        ImageMenuTools.Items.Clear()

        ' Converts the selected time text to a Date late-bound; the text must parse as a date or
        ' time, so an empty selection throws here.
        SelectedImageTime = ListBoxImagesTime.Text

        For Each RestorePoint In HistoryGrid.RestorePointsList
            ' Matches on ImageTime only. Each restore point whose time converts to the selected
            ' value adds its own set of items.
            If CDate(RestorePoint.ImageTime) = SelectedImageTime Then

                CurrentImageFile = RestorePoint.ImageFile

                If Not IsCurentFileIsMounted(RestorePoint.ImageFile) Then
                    ' The Mount item carries the image path in its Tag for Mounting's handler. The
                    ' UnMount caption shows the current mount point.
                    mnuItem = ImageMenuTools.Items.Add("Mount Image", Nothing, AddressOf Mounting.mnuViewImage_Click)
                    mnuItem.Tag = RestorePoint.ImageFile
                Else
                    mnuItem = ImageMenuTools.Items.Add("UnMount  (" & GetMountedPoint(CurrentImageFile) & ")", Nothing, AddressOf Mounting.mnuUnmountImage_Click)
                End If

                ImageMenuTools.Items.Add("-")

                mnuItem = ImageMenuTools.Items.Add("Restore")
                ' Both Restore sub-items are tagged with the image path so the restore handlers
                ' know which file to use.
                mnuItem.DropDownItems.Add("Image", Nothing, AddressOf Restore.mnuRestoreImage_Click).Tag = CurrentImageFile
                mnuItem.DropDownItems.Add("Files", Nothing, AddressOf Restore.mnuRestoreFiles_Click).Tag = CurrentImageFile

                ' A case-sensitive test of the last four characters. A path ending ".VHD" gets the
                ' snapshot menus, and a path shorter than four characters throws.
                If RestorePoint.ImageFile.Substring(RestorePoint.ImageFile.Length - 4, 4) = ".vhd" Then
                    AddvhdFileMenues(CurrentImageFile)
                Else
                    AddSnapFileMenues(CurrentImageFile)
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Adds Archive for every VHD image, and Delete only for images outside the last backup folder.
    ''' </summary>
    Private Sub AddvhdFileMenues(ByVal File As String)
        Dim LastBkDir As String

        ImageMenuTools.Items.Add("-")
        ImageMenuTools.Items.Add("Archive", Nothing, AddressOf Archive.mnuArchiveSnap_Click).Tag = File

        LastBkDir = GetSwapRegistryInfo("Last.Image.Backup.Path")

        ' Exact string comparison. For "D:\Backups\img.vhd", GetDirectoryName gives "D:\Backups";
        ' a stored "D:\Backups" hides Delete, while "D:\Backups\" with a trailing slash does not.
        If Path.GetDirectoryName(File) <> LastBkDir Then
            ImageMenuTools.Items.Add("-")
            ImageMenuTools.Items.Add("Delete", Nothing, AddressOf HistoryGrid.mnuDeleteImage_Click).Tag = File
        End If

    End Sub

End Class
