' Turns a snapshot chosen in the history grid into a new VHD image, and drives the shared
' progress-bar screen used by rebuild, copy, backup, restore, firmware and duplicator tasks.
' Snapshot lookups go from a grid row to the parent row's image path, then to its index file, then
' to the index line at the row's position, and finally to a .snp file whose status HistoryGrid
' reports. Disk creation starts from a menu click that fills Task_CreateDisk, shows the progress
' screen and runs the CreateVhdFile worker. Until that worker finishes, the click handler copies
' mySysInfo.ProgressBarInfo into the controls, and UpdateCreateImageFileProgress writes those
' fields. The later regions only set copy-status flags and status-panel text that other code
' reads.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports SwkClientServices2005
Imports System.Text


Partial Module VhdFileFunction
#Region "Declarations"
    Const SNAPSHOT_INDEX_SEARCH_PATTERN As String = "*.txt"
#End Region

#Region "CreateDd4Disk"
    Dim mountedImages As New List(Of EzImage.ImageFile)

    Private WithEvents mountImageFile As New System.ComponentModel.BackgroundWorker
    Private WithEvents unmountImageFile As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Returns False when the parent row's Tag holds no image path; otherwise it checks the
    ''' snapshot file at the row's position in the index. A Tag of Nothing also counts as empty,
    ''' because VB's string = treats Nothing as "".
    ''' </summary>
    Public Function IsSnapshotValid(ByVal snapGridRow As UltraGridRow) As Boolean
        Dim parentImageFilePath As String
        Dim selectedSnapIndex As Integer = -1
        Dim parentRow As Infragistics.Win.UltraWinDataSource.UltraDataRow
        Dim selectedDataRow As Infragistics.Win.UltraWinDataSource.UltraDataRow

        selectedDataRow = snapGridRow.ListObject
        ' The row's position among its parent's child rows is used as the zero-based line number
        ' in the index file, so grid order must follow index-file order.
        selectedSnapIndex = selectedDataRow.Index
        parentRow = selectedDataRow.ParentRow
        parentImageFilePath = parentRow.Tag
        If (parentImageFilePath = "") Then
            Return False
        End If

        ' The index file path is derived from the image path by Mounting; this module never builds
        ' it itself.
        Dim snapIndexFilePath As String = Mounting.GetSnapshotIndexFileFromImageFilePath(parentImageFilePath)

        Return IsSnapshotClosed(snapIndexFilePath, selectedSnapIndex)
    End Function

    ''' <summary>
    ''' Only the InProgress and Failed statuses count as open; any other status text returns True.
    ''' </summary>
    Public Function IsSnapshotClosed(ByVal snapIndexPath As String, ByVal selectedSnapIndex As Integer) As Boolean

        Dim snapStatus As String = GetSnapshotStatus(snapIndexPath, selectedSnapIndex)

        ' The status string is compared with the enum member names as text, so HistoryGrid must
        ' return exactly those names for a snapshot to be treated as open.
        If ((snapStatus = Globals.EzImageSnapshotStatus.InProgress.ToString) OrElse (snapStatus = Globals.EzImageSnapshotStatus.Failed.ToString)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Maps an index file and a line position to a .snp path, then passes that path to HistoryGrid
    ''' for its status text.
    ''' </summary>
    Public Function GetSnapshotStatus(ByVal snapIndexPath As String, ByVal selectedSnapIndex As Integer) As String

        Dim snapFilePath As String = VhdFileFunction.GetSnapshotFilePath(snapIndexPath, selectedSnapIndex)

        Return HistoryGrid.GetImageSnapshotStatus(snapFilePath)
    End Function

    Public Function GetSnapshotFilePath(ByVal snapIndexPath As String, ByVal selectedSnapIndex As Integer) As String

        ' Raw lines are requested (False) because the file name needs the stored text, not the
        ' converted date string shown in the grid.
        Dim imageSnaps As String() = VhdFileFunction.GetSnapshots(snapIndexPath, False)
        Dim snapFilePath As String

        ' An index of -1, or one at or beyond the line count, throws IndexOutOfRangeException
        ' here.
        Dim snapFileDate As String = imageSnaps(selectedSnapIndex)
        snapFilePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(snapIndexPath), _
            System.IO.Path.GetFileNameWithoutExtension(snapIndexPath) & "- " & snapFileDate & ".snp")

        Return snapFilePath
    End Function

    ''' <summary>
    ''' Returns one entry per line of the index file, in file order, either raw or passed through
    ''' HistoryGrid.GetSnapshotDateString. An empty path returns an empty array without touching the
    ''' disk, and a missing file makes File.OpenText throw.
    ''' </summary>
    Public Function GetSnapshots(ByVal snapIndexPath As String, Optional ByVal getSnapDateString As Boolean = True) As String()
        Dim snapList As New List(Of String)

        Dim snapIndexFile As System.IO.StreamReader
        Dim line As String
        If (snapIndexPath <> "") Then
            snapIndexFile = System.IO.File.OpenText(snapIndexPath)
            ' Peek returns -1 only at end of stream, so every line is read, including blank ones,
            ' which become entries and shift nothing.
            While snapIndexFile.Peek <> -1
                If (getSnapDateString) Then
                    snapList.Add(HistoryGrid.GetSnapshotDateString(snapIndexFile.ReadLine()))
                Else
                    snapList.Add(snapIndexFile.ReadLine())
                End If
            End While

            snapIndexFile.Close()
        End If

        Return snapList.ToArray
    End Function

    ''' <summary>
    ''' Its DoWork and RunWorkerCompleted handlers are wired below through Handles clauses.
    ''' </summary>
    Private WithEvents CreateVhdFile As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Confirms with the user, then runs CreateVhdFile while keeping the progress screen updated
    ''' from this thread. Afterwards it may mount the new file and always reloads the history panel.
    ''' </summary>
    Public Sub mnuCreateImageFromSnapshot_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim SenderInfo As ToolStripItem
        Dim SelectedSnapIndex As Integer = -1
        Dim mResult As DialogResult

        SenderInfo = CType(sender, ToolStripItem)
        ' The path is cleared first, so the check below passes only if a path is set after this
        ' point, during the index lookup.
        Task_CreateDisk.ImageFilePath = ""

        SelectedSnapIndex = GetSnapFileIndex(SenderInfo.Tag)
        ' -1 means the menu item's Tag gave no usable snapshot, and the handler returns without a
        ' message.
        If SelectedSnapIndex = -1 Then Exit Sub

        If Task_CreateDisk.ImageFilePath = "" Then
            Debug_WriteLine("--> mnuCreateImageFromSnapshot_Click(): unable to get image file path")
            Exit Sub
        End If

        mResult = EzbMsgBox("Start Creating image from selected snapshot file?", MessageBoxButtons.OKCancel, Nothing)
        If mResult <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' The "Creating Disk" text must match the Select Case label in StartProgressBarScreen
        ' exactly to get the consolidate animation, help text and arrows.
        mySysInfo.ProgressBarInfo.User = "Creating Disk"
        mySysInfo.ProgressBarInfo.Header = "Creating New Image file in progress...."
        mySysInfo.AllowClosingForm = "NO"
        ' Device 0 is passed, so mySysInfo.Devices(0) and its RaidArray must exist even for this
        ' non-RAID task.
        StartProgressBarScreen(0)
        MainForm.uxplbarNavigationBar.Enabled = True
        EnableDisableMainMenu(False)

        Control.CheckForIllegalCrossThreadCalls = False
        ' The argument reaches e.Argument, but DoWork reads its inputs from Task_CreateDisk
        ' instead.
        CreateVhdFile.RunWorkerAsync(Task_CreateDisk.ImageFilePath)

        ' IsBusy clears only when the worker's completion callback runs on this thread, and
        ' DoEvents lets it run, so CreateVhdFile_Completed has already finished when the loop
        ' exits.
        While CreateVhdFile.IsBusy
            MainForm.UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
            MainForm.LabelProgressScreeenFooter.Text = mySysInfo.ProgressBarInfo.Footer
            System.Windows.Forms.Application.DoEvents()
        End While

        ' NewCreatedFile is non-empty only when DoWork got 0 back and Completed saw no exception,
        ' so failures never offer a mount.
        If (Task_CreateDisk.NewCreatedFile <> "") Then
            mResult = EzbMsgBox("Do You like to mount the new created VHD file?", MessageBoxButtons.YesNo, Nothing)
            If mResult = Windows.Forms.DialogResult.Yes Then
                ' The request is handed to MountAndDisplayImage with the original sender, an empty
                ' mount point, Type "Image" and Display "No".
                Dim mountRequest As New MountRequest
                mountRequest.FileName = Task_CreateDisk.NewCreatedFile
                mountRequest.Type = "Image"
                mountRequest.MountPoint = ""
                mountRequest.Display = "No"

                MountAndDisplayImage(sender, mountRequest)
            End If
        End If

        ' The history panel reloads on every path that gets past the confirmation, whether
        ' creation succeeded or not and whether the user mounted.
        MainForm.LoadHistoryPanel()
    End Sub

    ''' <summary>
    ''' Shows the progress panel and picks the animation, help text and arrow state from the
    ''' ProgressBarInfo.User string. An unmatched string gets only the generic bar, header and
    ''' footer setup. Every case ends in ViewPanel, except duplicator type 1, which loads the
    ''' copy-drive panel instead.
    ''' </summary>
    Public Sub StartProgressBarScreen(ByVal Device As Byte)
        Dim active_sys_array(2) As Byte

        ' Reading these makes every call depend on mySysInfo.Devices(Device) having a RaidArray,
        ' whatever the User value.
        active_sys_array(0) = mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel
        active_sys_array(1) = mySysInfo.Devices(Device).DupliInfo.RaidArray.NoneActiveChannel

        MainForm.UltraProgressScreen.Visible = True
        MainForm.LabelProgressScreeenFooter.Visible = True
        MainForm.UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
        MainForm.LabelProgressBarHeader.Text = mySysInfo.ProgressBarInfo.Header

        ' Labels are matched as exact strings with their spellings as written, so callers must use
        ' identical text, including "Pennding Rebuild".
        Select Case mySysInfo.ProgressBarInfo.User
            ' Confirmation state: the bar, footer and time are hidden and the header asks for
            ' Next. The first and third arrow arguments are "True".
            Case "Rebuild Conformation" ' For Rebuild
                MainForm.PicDuplicatorAnimation.BringToFront()
                SetProgressBarDriveInformation(Device)
                MainForm.LabelProgressBarHeader.Text = "Click Next To Start Rebuilding...."
                MainForm.LabelProgressBarHeader.Visible = True
                MainForm.LabelProgressBarHeader.BringToFront()
                MainForm.UltraProgressScreen.Visible = False
                MainForm.LabelProgressScreeenFooter.Visible = False
                MainForm.LabelTimeLeft.Visible = False
                MainForm.LabelProgressScreeenFooter.Text = "Click Next To Start Rebuilding...."
                SetArrows("True", "False", "True", mySysInfo.ProgressBarInfo.User)
            Case "Rebuilding"  ' For Rebuild
                MainForm.PicDuplicatorAnimation.BringToFront()
                MainForm.LabelProgressScreeenFooter.Text = mySysInfo.ProgressBarInfo.Footer
                SetProgressBarDriveInformation(Device)

                SetArrows("False", "True", "False", mySysInfo.ProgressBarInfo.User)
            Case "Pennding Rebuild" ' For Rebuild when there is an error - need to give the user to repace the none system drive and try again
                MainForm.UltraProgressScreen.Visible = False
                MainForm.LabelProgressScreeenFooter.Visible = False
                MainForm.PicDuplicatorAnimation.BringToFront()
                SetProgressBarDriveInformation(Device)
                SetArrows("False", "False", "False", mySysInfo.ProgressBarInfo.User)
            Case "Image Backup"
                MainForm.PicBackupAnimation.BringToFront()
                ProgressBarHelp.Text = ImageBackupHelp.Text
                ProgressBarHelp.Rtf = ImageBackupHelp.Rtf
                SetArrows("False", "True", "False", mySysInfo.ProgressBarInfo.User)
            Case "Disk Copy"
                MainForm.PicDuplicatorAnimation.BringToFront()
                MainForm.DuplicatorSourceDisk.Appearance.Tag = MainForm.btnSourceDisk.Appearance.Tag
                MainForm.DuplicatorSourceDisk.Appearance.Image = MainForm.btnSourceDisk.Appearance.Image
                MainForm.DuplicatorSourceDisk.Text = MainForm.btnSourceDisk.Text
                MainForm.DuplicatorSourceDisk.ImageSize = MainForm.btnSourceDisk.ImageSize
                MainForm.DuplicatorSourceDisk.UseOsThemes = Infragistics.Win.DefaultableBoolean.False
                MainForm.DuplicatorSourceDisk.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ItemButtonToolbar
                MainForm.DuplicatorSourceDisk.AcceptsFocus = False
                MainForm.DuplicatorSourceDisk.Cursor = System.Windows.Forms.Cursors.Hand

                MainForm.DuplicatorTargetDisk.Appearance.Tag = MainForm.btnDestinationDisk.Appearance.Tag
                MainForm.DuplicatorTargetDisk.Appearance.Image = MainForm.btnDestinationDisk.Appearance.Image
                MainForm.DuplicatorTargetDisk.Text = MainForm.btnDestinationDisk.Text
                MainForm.DuplicatorTargetDisk.ImageSize = MainForm.btnDestinationDisk.ImageSize
                MainForm.DuplicatorTargetDisk.UseOsThemes = Infragistics.Win.DefaultableBoolean.False
                MainForm.DuplicatorTargetDisk.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ItemButtonToolbar
                MainForm.DuplicatorTargetDisk.AcceptsFocus = False
                MainForm.DuplicatorTargetDisk.Cursor = System.Windows.Forms.Cursors.Hand
                ProgressBarHelp.Text = DiskCopyHelp.Text
                ProgressBarHelp.Rtf = DiskCopyHelp.Rtf
                SetArrows("False", "True", "False", mySysInfo.ProgressBarInfo.User)
            Case "Image Restore"
                MainForm.PicRestoreAnimation.BringToFront()
                ProgressBarHelp.Text = ImageRestoreHelp.Text
                ProgressBarHelp.Rtf = ImageRestoreHelp.Rtf
                SetArrows("False", "True", "False", mySysInfo.ProgressBarInfo.User)
            Case "Creating Disk"
                MainForm.PicConsolidate.BringToFront()
                ProgressBarHelp.Text = CreateDiskHelp.Text
                ProgressBarHelp.Rtf = CreateDiskHelp.Rtf
                SetArrows("False", "True", "False", mySysInfo.ProgressBarInfo.User)
            Case "Consolidate Snap Files"
                MainForm.PicConsolidate.BringToFront()
                ProgressBarHelp.Text = ConsolidateHelp.Text
                ProgressBarHelp.Rtf = ConsolidateHelp.Rtf
                SetArrows("False", "True", "False", mySysInfo.ProgressBarInfo.User)
            ' Unlike most cases, this one and the firmware and volume-format cases do not call
            ' SetArrows, so the arrows keep their previous state.
            Case "Internet Connection"
                MainForm.PicDownLoadingFrimware.BringToFront()
                MainForm.PictureBoxFrom.Image = My.Resources.globe
                MainForm.PictureBoxTo.Image = My.Resources.computer

            Case "Volume Format"
                MainForm.PicFormatingVolume.BringToFront()
                ProgressBarHelp.Text = FormatingDriveHelp.Text
                ProgressBarHelp.Rtf = FormatingDriveHelp.Rtf
            Case "Firmware Download"
                MainForm.PicDownLoadingFrimware.BringToFront()
                MainForm.PictureBoxFrom.Image = My.Resources.globe
                MainForm.PictureBoxTo.Image = My.Resources.computer
            Case "Firmware Upgrade"
                MainForm.PicDownLoadingFrimware.BringToFront()
                MainForm.PictureBoxFrom.Image = My.Resources.computer
                MainForm.PictureBoxTo.Image = MainForm.GetDupliDiskImage(Globals.ActiveDupliDisk)
            Case "Duplicator"
                ' Type 0 shows the one-to-two duplicator confirmation. Type 1 switches to the
                ' copy-drive panel. Any other value only reaches the final ViewPanel.
                Select Case mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.DuplicatorType
                    Case 0
                        MainForm.PicEzDuplicator1to2.BringToFront()
                        MainForm.SetProgressBarDuplicatorInformation(Device)
                        MainForm.LabelProgressBarHeader.Text = "Click Next To Start Duplication...."
                        MainForm.LabelProgressBarHeader.Visible = True
                        MainForm.LabelProgressBarHeader.BringToFront()
                        MainForm.UltraProgressScreen.Visible = False
                        MainForm.LabelProgressScreeenFooter.Visible = False
                        MainForm.LabelTimeLeft.Visible = False
                        MainForm.LabelProgressScreeenFooter.Text = "Click Next To Start Rebuilding...."
                        ' "Duplicator_2" is passed instead of the User string, so SetArrows gets a
                        ' different key for this screen.
                        SetArrows("True", "False", "True", "Duplicator_2")

                    Case 1
                        MainForm.LoadPanelCopyDrive()
                        ' Returning here skips ViewPanel, so the copy-drive panel loaded above
                        ' stays visible.
                        Exit Sub
                End Select

            Case "Duplicating"
                MainForm.PicEzDuplicator1to2.BringToFront()
                MainForm.SetProgressBarDuplicatorInformation(Device)
                MainForm.LabelProgressBarHeader.Visible = True
                MainForm.LabelProgressBarHeader.BringToFront()
                MainForm.UltraProgressScreen.Visible = True
                MainForm.LabelProgressScreeenFooter.Text = mySysInfo.ProgressBarInfo.Footer
                MainForm.LabelProgressScreeenFooter.Visible = True
                MainForm.LabelTimeLeft.Visible = True
                SetArrows("False", "True", "False", mySysInfo.ProgressBarInfo.User)
        End Select
        MainForm.ViewPanel(MainForm.PanelProgressBar)
    End Sub

    ''' <summary>
    ''' Channel 0 is always shown as the source button and channel 1 as the target, each with its
    ''' model number and a capacity tooltip. The icons and arrow show which one is active. With
    ''' ActiveChannel 0 the source gets the SystemDrive icon and a right arrow, and with 1 the
    ''' target gets it and the arrow points left. Any other value shows DiskDrive on both.
    ''' </summary>
    Private Sub SetProgressBarDriveInformation(ByVal Device As Byte)
        ' Set the copy direction
        If mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel = 0 Then
            MainForm.RebuildSourceDisk.Appearance.Image = My.Resources.SystemDrive
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction.Image = My.Resources.moving_arrow_right
        Else
            MainForm.RebuildSourceDisk.Appearance.Image = My.Resources.DiskDrive
            mySysInfo.Devices(Device).DupliInfo.DupliDisk.Direction.Image = My.Resources.moving_arrow_left
        End If
        MainForm.RebuildSourceDisk.Text = mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(0).Model_Number
        MainForm.RebuildSourceDisk.UseOsThemes = Infragistics.Win.DefaultableBoolean.False
        MainForm.RebuildSourceDisk.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ItemButtonToolbar
        MainForm.RebuildSourceDisk.AcceptsFocus = False

        ' The tooltip reads "Capacity - " followed by the channel's CapacityGB value as text.
        MainForm.SetToolTip(MainForm.RebuildSourceDisk, ("Capacity - " & mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(0).CapacityGB))

        MainForm.DuplicatorTargetDisk.Appearance.Tag = MainForm.btnDestinationDisk.Appearance.Tag
        If mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel = 1 Then
            MainForm.RebuildTargetDisk.Appearance.Image = My.Resources.SystemDrive
        Else
            MainForm.RebuildTargetDisk.Appearance.Image = My.Resources.DiskDrive
        End If
        MainForm.RebuildTargetDisk.Text = mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(1).Model_Number
        MainForm.RebuildTargetDisk.UseOsThemes = Infragistics.Win.DefaultableBoolean.False
        MainForm.RebuildTargetDisk.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ItemButtonToolbar
        MainForm.RebuildTargetDisk.AcceptsFocus = False
        MainForm.SetToolTip(MainForm.RebuildTargetDisk, ("Capacity - " & mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(1).CapacityGB))

        If mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel = 0 Then
            MainForm.PBRebuildDirection.Image = My.Resources.arrow_64x42_2
        Else
            MainForm.PBRebuildDirection.Image = My.Resources.arrow_64x42
        End If
        ' The direction picture gets an image but is left hidden, so only the moving arrow on the
        ' DupliDisk direction is seen.
        MainForm.PBRebuildDirection.Visible = False

    End Sub

    ''' <summary>
    ''' Runs on a pool thread and calls EzImage.CreateNewVhdDisk with the snapshot text file and
    ''' index from Task_CreateDisk, reporting progress through Restore.GetProgressDelegate. The
    ''' builder doubles as an output buffer: on a 0 return its contents become the new file's path.
    ''' </summary>
    Private Sub CreateVhdFile_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CreateVhdFile.DoWork
        Dim lReturn As Integer
        Dim VhdName As StringBuilder = New StringBuilder

        ' The capacity and the "Z:" text are set before the call because the callee receives this
        ' same builder instance and its final text is read back afterwards.
        VhdName.Capacity = 260
        VhdName.Append("Z:")

        lReturn = EzImage.CreateNewVhdDisk(VhdName, _
                                      AddressOf Restore.GetProgressDelegate, _
                                      Task_CreateDisk.TextFile, _
                                      Task_CreateDisk.SnapIndex)

        ' Any nonzero code clears NewCreatedFile, so a stale path from an earlier run cannot
        ' trigger the mount prompt.
        If lReturn = 0 Then
            Task_CreateDisk.NewCreatedFile = VhdName.ToString
        Else
            Task_CreateDisk.NewCreatedFile = ""
        End If

        ' The raw return code travels to CreateVhdFile_Completed through e.Result.
        e.Result = lReturn
    End Sub

    Private Sub CreateVhdFile_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CreateVhdFile.RunWorkerCompleted
        System.Windows.Forms.Application.DoEvents()

        ' When the worker threw, e.Error is set: no new file is offered and its message is shown.
        If e.Error Is Nothing Then
            ' NewCreatedFile was already set by DoWork, so success needs no further action here.
            If e.Result = Module1.ReturnCodes.SUCCESS Then Exit Sub
            ' Each non-success code is passed to NotefyUserWithTypeOfError under the "Creating
            ' Disk" label, and NewCreatedFile is already empty because DoWork cleared it.
            NotefyUserWithTypeOfError("Creating Disk", e.Result)
        Else
            Task_CreateDisk.NewCreatedFile = ""
            EzbMsgBox("Error creating image file: " & e.Error.Message, MessageBoxButtons.OK, Nothing)
        End If
    End Sub

    ' change label - copy to backup, restore , erase -
    ' VHD background worker
    Public Sub UpdateCreateImageFileProgress( _
    ByVal phase As Byte, _
    ByVal percent As Byte, _
    ByVal currentBlock As Integer, _
    ByVal totalBlocks As Integer, _
    ByVal partition As Byte)


        ' Only the shared ProgressBarInfo fields change and no control is touched; the polling
        ' loop in the click handler then copies Percent into the bar.
        mySysInfo.ProgressBarInfo.Phase = phase
        mySysInfo.ProgressBarInfo.Percent = percent
        mySysInfo.ProgressBarInfo.currentBlock = currentBlock
        mySysInfo.ProgressBarInfo.totalBlocks = totalBlocks
        mySysInfo.ProgressBarInfo.partition = partition

    End Sub
#End Region

#Region "create_image from snapshot"
    ''' <summary>
    ''' CreatingImageFromSnapshot is set before the screen loads so it can pick the create-disk
    ''' text. That text appears only if restore mode and consolidation are both off, because those
    ''' are checked first.
    ''' </summary>
    Public Sub CreateImageFromSnapshotOnDD4()
        Dim mResult As DialogResult
        mResult = EzbMsgBox("Creating image from this snapshot?", MessageBoxButtons.OKCancel, Nothing)
        If mResult = Windows.Forms.DialogResult.OK Then
            CreatingImageFromSnapshot = True
            LoadCreateImageProgressScreen()
            ' This runs after the screen load because the load sets acpStartingImageCopy, and this
            ' call must then overwrite it with acpImageCopyStarted.
            BeginCreateImageFromSnapshot()
            Exit Sub
        End If
    End Sub

    Private Sub BeginCreateImageFromSnapshot()
        CreateImageInProgress = True
        m_CopyStatus = CopyStatus.acpImageCopyStarted
    End Sub

    ''' <summary>
    ''' Asks for the copy-progress panel through m_GoToCopyProgress, then pumps messages until other
    ''' code sets m_CopyPanelLoaded. Only after that does it set the copy type, status and text.
    ''' </summary>
    Public Sub LoadCreateImageProgressScreen()
        m_CopyPanelLoaded = False
        m_GoToCopyProgress = True
        While Not m_CopyPanelLoaded
            Application.DoEvents()
        End While
        m_CopyType = CopyType.acpImageCopy
        m_CopyStatus = CopyStatus.acpStartingImageCopy
        ' The flags are checked in priority order: restore, then consolidation, then
        ' create-from-snapshot, with backup as the fallback when none is set.
        If m_RestoreMode Then
            m_CopyProgressText = "Preparing for Image Restore..."
            MainForm.lblStatusPanel.Text = "Image restore in progress..."
        ElseIf ConsolidatingImageSnapshots Then
            m_CopyProgressText = "Preparing for Consolidation..."
            MainForm.lblStatusPanel.Text = "Consolidation in progress..."
        ElseIf CreatingImageFromSnapshot Then
            m_CopyProgressText = "Preparing to Create Disk from Snapshot..."
            MainForm.lblStatusPanel.Text = "Creating Disk in progress..."
        Else
            m_CopyProgressText = "Preparing for Image Backup..."
            MainForm.lblStatusPanel.Text = "Image backup in progress..."
        End If
    End Sub
#End Region
#Region "Create New Image from Snapshot"
    ''' <summary>
    ''' The sender must be a ToolStripItem whose Tag is an UltraGridRow backed by an UltraDataRow,
    ''' or the CType casts throw InvalidCastException. The index taken is the row's position among
    ''' its siblings, as in IsSnapshotValid.
    ''' </summary>
    Public Sub DisplayConsolidateSnapshotsScreen(ByVal sender As Object)
        Dim SenderInfo As ToolStripItem
        Dim SelectedSnapRow As UltraGridRow
        Dim SelectedDataRow As UltraDataRow
        Dim SelectedSnapIndex As Integer = -1

        SenderInfo = CType(sender, ToolStripItem)
        SelectedSnapRow = CType(SenderInfo.Tag, UltraGridRow)
        SelectedDataRow = CType(SelectedSnapRow.ListObject, UltraDataRow)
        SelectedSnapIndex = SelectedDataRow.Index

    End Sub
#End Region
End Module
