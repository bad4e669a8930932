Imports System.Data
Imports System.Windows.Forms
Imports Module1
Imports DD4.Globals
Imports PFWbase
Imports EzImage
Imports System.Runtime.InteropServices
Imports DD4.WinStruc
Imports System.ComponentModel
Imports System.IO


Partial Module Restore

    ''' <summary>
    ''' Shared list of mounted images for restore. UnmountImagesForRestore removes each entry it
    ''' unmounts and keeps any that fail, so the list can still hold entries after a partial
    ''' failure.
    ''' </summary>
    Public ImagesMountedForRestore As New List(Of ImageFile)

    ''' <summary>
    ''' Declared WithEvents so the DoWork handlers below can attach through Handles clauses.
    ''' StartImageRestore polls IsBusy on this worker and on RestoreSnapFiles instead of using
    ''' completion events.
    ''' </summary>
    Private WithEvents RestoreImageFile As New BackgroundWorker
    Private WithEvents RestoreSnapFiles As New BackgroundWorker

    Private Const VHD_SEARCH_PATTERN As String = "*.vhd"
    Private Const SNAPSHOT_INDEX_SEARCH_PATTERN As String = "*.txt"

    ''' <summary>
    ''' Fills the target-drive combo with every non-system device except the one on the drive that
    ''' holds the backups. The text shown for each device is its drive letter and product id, and
    ''' its value is the zero-based device index. When no device qualifies, a single placeholder row
    ''' is shown.
    ''' </summary>
    Public Sub ListAllAvalibleTargetDrives()

        Dim myDestDrivesTb As New DataTable

        Dim myRow As DataRow
        Dim i As Integer

        myDestDrivesTb.Columns.Add("Product Id")
        myDestDrivesTb.Columns.Add("Index")

        ' The device table must be refreshed first because the loop reads mySysInfo.Devices and
        ' TotalDevices.
        SetStorageDevicesStuctures()

        For i = 1 To mySysInfo.TotalDevices
            ' The source drive is matched on the first two characters of the combo text. For
            ' example, text beginning "D:" excludes the device whose drive letter is "D:".
            If mySysInfo.Devices(i - 1).SystemDisk = "NO" And mySysInfo.Devices(i - 1).DriveLatter <> MainForm.CbDriveToRestoreFrom.Text.Substring(0, 2) Then
                myRow = myDestDrivesTb.NewRow
                If mySysInfo.Devices(i - 1).DriveLatter <> "" Then
                    myRow(0) = mySysInfo.Devices(i - 1).DriveLatter & "\" & mySysInfo.Devices(i - 1).productid
                Else
                    myRow(0) = mySysInfo.Devices(i - 1).productid
                End If
                ' The device index is stored zero-based, so the first device gets 0 even though
                ' the loop counts from 1.
                myRow(1) = i - 1
                myDestDrivesTb.Rows.Add(myRow)
            End If
        Next

        ' DataSource is cleared before Items.Clear because a ComboBox will not let Items be
        ' changed while it is data-bound.
        MainForm.CbRetoreTragetDriveList.DataSource = Nothing
        MainForm.CbRetoreTragetDriveList.Items.Clear()
        MainForm.CbRetoreTragetDriveList.DisplayMember = "Product Id"
        MainForm.CbRetoreTragetDriveList.ValueMember = "Index"
        MainForm.CbRetoreTragetDriveList.DataSource = myDestDrivesTb

        ' The placeholder row is added after binding, and the bound table shows it in the combo.
        ' The two SetArrows calls differ only in their third argument.
        If myDestDrivesTb.Rows.Count = 0 Then
            myRow = myDestDrivesTb.NewRow
            myRow(0) = "None are avalible"
            myRow(1) = "0"
            myDestDrivesTb.Rows.Add(myRow)
            SetArrows("True", "False", "False", "Image Restore")
        Else
            SetArrows("True", "False", "True", "Image Restore")
        End If

    End Sub

    ''' <summary>
    ''' Runs the image restore on a background worker, then merges the chosen snapshot into each
    ''' volume. Results and progress pass through shared fields in mySysInfo, not through the
    ''' worker's arguments.
    ''' </summary>
    Public Sub StartImageRestore()

        Dim drive As Integer
        Dim UserIdIndex As Integer
        Dim RestorePointsIndex As Integer

        mySysInfo.ProgressBarInfo.User = "Image Restore"
        mySysInfo.ProgressBarInfo.Header = "Image Restore in progress...."
        mySysInfo.ProgressBarInfo.Picture = MainForm.PicRestoreAnimation
        ' The target device index is read from the label's TabIndex property. The OS index of that
        ' device is then looked up from it.
        mySysInfo.ResetoreRequest.TargetIndex = MainForm.lblTargetDriveIndex.TabIndex
        mySysInfo.ResetoreRequest.TragetOsIndex = mySysInfo.Devices(mySysInfo.ResetoreRequest.TargetIndex).OsIndex
        drive = MainForm.CbDriveToRestoreFrom.SelectedIndex
        UserIdIndex = MainForm.CbRestoreUserId.SelectedIndex
        RestorePointsIndex = MainForm.CbRestoreImageDate.SelectedIndex
        ' The catalog path is found from the drive, user and image-date combos. The three indexes
        ' must line up with how RestorePoints was used to fill those combos.
        mySysInfo.ResetoreRequest.FilePath = RestorePoints.Devices(drive).UserID(UserIdIndex).UserRestorePoints(RestorePointsIndex).CatalogPath
        StartProgressBarScreen(0)
        EnableDisableMainMenu(False)
        MainForm.Timer1.Enabled = False
        MainForm.uxplbarNavigationBar.Enabled = False

        ' The UI thread stays in this loop until the worker finishes. DoEvents keeps the form
        ' responsive, and each pass copies the progress values that GetProgressDelegate writes
        ' from the worker thread.
        RestoreImageFile.RunWorkerAsync(mySysInfo.ResetoreRequest.FilePath)
        Do Until RestoreImageFile.IsBusy = False
            MainForm.UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
            MainForm.LabelProgressScreeenFooter.Text = mySysInfo.ProgressBarInfo.Footer
            Application.DoEvents()
        Loop

        ' A non-zero Result set by the worker counts as failure, and that number is shown to the
        ' user.
        If mySysInfo.ResetoreRequest.Result <> 0 Then
            Dim Ans As DialogResult = EzbMsgBox("Image Failed To Completed Succesfful" & vbCrLf & "Error - " & mySysInfo.ResetoreRequest.Result, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Restore Process")
            MainForm.LoadHistoryPanel()
        End If

        ' The snapshot merge runs only when the image restore succeeded and a date other than the
        ' leading "None" entry is selected.
        If MainForm.CbSnapShotDate.Text <> "None" And mySysInfo.ResetoreRequest.Result = 0 Then

            Dim driveIndex, userIndex, imageIndex As Integer
            Dim Ans As DialogResult
            driveIndex = MainForm.CbDriveToRestoreFrom.SelectedIndex
            userIndex = MainForm.CbRestoreUserId.SelectedIndex
            imageIndex = MainForm.CbRestoreImageDate.SelectedIndex
            ' The list holds only the closed snapshots, so the chosen date gives the file index.
            mySysInfo.ResetoreRequest.SnapFileIndex = Array.IndexOf(RestorePoints.Devices(driveIndex).UserID(userIndex).UserRestorePoints(imageIndex).Volume(0).SnapFilesDate, MainForm.CbSnapShotDate.Text)

            ' Volumes are merged one at a time. RunWorkerAsync cannot be called again until the
            ' poll loop sees the worker idle. TxtFile must be set before each start because DoWork
            ' reads it from shared state, not from the argument passed.
            For i As Integer = 1 To RestorePoints.Devices(driveIndex).UserID(userIndex).UserRestorePoints(imageIndex).TotalVolumes
                mySysInfo.ResetoreRequest.TxtFile = RestorePoints.Devices(driveIndex).UserID(userIndex).UserRestorePoints(imageIndex).Volume(i - 1).VolumeTxtFilePath
                RestoreSnapFiles.RunWorkerAsync(mySysInfo.ResetoreRequest.FilePath)
                Do Until RestoreSnapFiles.IsBusy = False
                    MainForm.UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
                    MainForm.LabelProgressScreeenFooter.Text = mySysInfo.ProgressBarInfo.Footer
                    Application.DoEvents()
                Loop
                ' The first volume that fails stops the loop, so later volumes are not merged.
                If mySysInfo.ResetoreRequest.Result <> 0 Then
                    Ans = EzbMsgBox("Image Failed To Completed Succesfful" & vbCrLf & "Error - " & mySysInfo.ResetoreRequest.Result, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Restore Process")
                    MainForm.LoadHistoryPanel()
                    Exit For
                End If
            Next
        End If

        MainForm.UltraProgressScreen.Visible = False
        MainForm.LabelProgressScreeenFooter.Visible = False
        Application.DoEvents()

        ' The success message appears only when RefreshDisk returns False and Result is still 0.
        If RefreshDisk(mySysInfo.ResetoreRequest.TargetIndex) Then
        ElseIf mySysInfo.ResetoreRequest.Result = 0 Then
            EzbMsgBox("Image Rstore Completed Succesfful", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Restore Process")
            MainForm.LoadHistoryPanel()
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. The library's return code is stored in ResetoreRequest.Result,
    ''' which the UI loop checks after IsBusy turns False.
    ''' </summary>
    Public Sub RestoreImageFile_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles RestoreImageFile.DoWork
        Dim returnCode As Integer
        returnCode = Restore_File_To_Disk(mySysInfo.ResetoreRequest.TragetOsIndex, AddressOf GetProgressDelegate, mySysInfo.ResetoreRequest.FilePath, 0, 1, 0)
        mySysInfo.ResetoreRequest.Result = returnCode
        e.Result = returnCode
    End Sub

    ''' <summary>
    ''' Merges one volume's snapshot. The index file comes from TxtFile and the snapshot position
    ''' from SnapFileIndex, both set by StartImageRestore before the start.
    ''' </summary>
    Public Sub RestoreSnapFiles_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles RestoreSnapFiles.DoWork
        Dim returnCode As Integer
        returnCode = MergeSnapFilePoint(mySysInfo.ResetoreRequest.TragetOsIndex, AddressOf GetProgressDelegate, mySysInfo.ResetoreRequest.TxtFile, mySysInfo.ResetoreRequest.SnapFileIndex, 1)

        mySysInfo.ResetoreRequest.Result = returnCode
        e.Result = returnCode
    End Sub

    ''' <summary>
    ''' Progress callback given to the imaging library and called on the worker thread. It only
    ''' writes into mySysInfo.ProgressBarInfo and never touches controls; the polling loops copy the
    ''' values to the screen.
    ''' </summary>
    Public Sub GetProgressDelegate(ByVal phase As Byte, _
                                            ByVal percent As Byte, _
                                            ByVal currentBlock As Int32, _
                                            ByVal totalBlocks As Int32, _
                                            ByVal partition As Byte)

        ' The footer text depends on the phase number. For example, phase 4 with partition 2 gives
        ' "Merging Snap File - 2". An unlisted phase shows its number after "Undefined...- ".
        Select Case phase
            Case 3
                mySysInfo.ProgressBarInfo.Footer = "Calculating Data Size...."
            Case 4
                mySysInfo.ProgressBarInfo.Footer = "Merging Snap File - " & partition
            Case 0
                ' Phase 0 shares one code for backup and restore, so the wording comes from the
                ' User field set by whoever started the operation.
                If mySysInfo.ProgressBarInfo.User = "Image Backup" Then
                    mySysInfo.ProgressBarInfo.Footer = "Imaging Data...."
                Else
                    mySysInfo.ProgressBarInfo.Footer = "Restoring Data...."
                End If
            Case 7
                mySysInfo.ProgressBarInfo.Footer = "Creating New VHD file from slected snapshot...."
            Case 8
                mySysInfo.ProgressBarInfo.Footer = "Creating New VHD file from slected snapshot...."
            Case 10
                mySysInfo.ProgressBarInfo.Footer = "Formating...."
            Case 6
                mySysInfo.ProgressBarInfo.Footer = "Consolidation....Snap File Index - " & partition
            Case Else
                mySysInfo.ProgressBarInfo.Footer = "Undefined...- " & phase
        End Select

        mySysInfo.ProgressBarInfo.Phase = phase
        mySysInfo.ProgressBarInfo.Percent = percent
        mySysInfo.ProgressBarInfo.currentBlock = currentBlock
        mySysInfo.ProgressBarInfo.totalBlocks = totalBlocks
        mySysInfo.ProgressBarInfo.partition = partition

    End Sub

    ''' <summary>
    ''' The menu item's Tag holds a path to an image file. Every .vhd file in that file's folder is
    ''' mounted for file restore without being displayed, and then the file-selection panel is
    ''' shown.
    ''' </summary>
    Public Sub mnuRestoreFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menuItem As System.Windows.Forms.ToolStripItem
        Dim imageFolder As String
        Dim request As New MountRequest

        menuItem = CType(sender, System.Windows.Forms.ToolStripItem)

        request.FileName = CStr(menuItem.Tag)
        request.Type = "Image"
        request.FileRestore = "Yes"
        request.MountPoint = ""
        request.Display = "No"

        ' An empty Tag ends the handler before Path.GetDirectoryName is given an empty path.
        If request.FileName = "" Then
            Exit Sub
        End If

        imageFolder = Path.GetDirectoryName(CStr(menuItem.Tag))

        For Each mountedImage As String In Directory.GetFiles(imageFolder, VHD_SEARCH_PATTERN)
            request.FileName = mountedImage
            MountAndDisplayImage(sender, request)
        Next

        MainForm.ViewPanel(MainForm.PanelSelectFiles2)
    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Object. The early exit for an empty Tag
    ''' returns Nothing rather than a return code.
    ''' </summary>
    Public Function MountImagesForRestore(ByVal sender As Object)

        Dim menuItem As System.Windows.Forms.ToolStripItem
        Dim imgFile As ImageFile
        Dim selectedImageFolder As String
        Dim imageFolder As String = ""

        menuItem = CType(sender, System.Windows.Forms.ToolStripItem)

        selectedImageFolder = CStr(menuItem.Tag)

        '* exit if selectedImageFolder is empty; jic user clicks on horizonal bars 
        If selectedImageFolder = "" Then
            Exit Function
        End If
        Try
            ' The loop lists .vhd files in EzImage.ImageBackupPath, not in the folder named by the
            ' menu Tag.
            For Each mountedImage As String In Directory.GetFiles(EzImage.ImageBackupPath, VHD_SEARCH_PATTERN)
                imgFile = New ImageFile()
                imgFile.FullPath = mountedImage
            Next
            MountImagesForRestore = Module1.ReturnCodes.SUCCESS
        Catch ex As Exception
            WriteToLog("Error mounting image file(s) for restore: " & ex.ToString)
            EzbMsgBox("Error mounting image file(s) for restore: " & ex.Message, MessageBoxButtons.OK, Nothing)
            MountImagesForRestore = Module1.ReturnCodes.FAILURE
        End Try

    End Function

    ''' <summary>
    ''' Tries to unmount every image in the shared list. Any exception stops the pass and returns
    ''' FAILURE; an unmount that simply returns a failure code leaves that entry in the list and
    ''' moves on.
    ''' </summary>
    Public Function UnmountImagesForRestore() As Module1.ReturnCodes
        Dim mountedImages() As ImageFile

        Try
            ' Iterates over a copy because removing from a List while a For Each runs over it
            ' would throw.
            mountedImages = Restore.ImagesMountedForRestore.ToArray
            For Each imgFile As EzImage.ImageFile In mountedImages
                If UnmountImageFile(imgFile) = Module1.ReturnCodes.SUCCESS Then
                    Restore.ImagesMountedForRestore.Remove(imgFile)
                End If
            Next
        Catch ex As Exception
            WriteToLog("Error unmounting image file(s) for restore: " & ex.ToString)
            EzbMsgBox("Error unmounting image file(s) for restore: " & ex.Message, MessageBoxButtons.OK, Nothing)
            UnmountImagesForRestore = Module1.ReturnCodes.FAILURE
            Exit Function
        End Try
        UnmountImagesForRestore = Module1.ReturnCodes.SUCCESS
    End Function

    ''' <summary>
    ''' CChar keeps only the first character of MountPoint, so the mount point is passed as a drive
    ''' letter. A non-zero result becomes a Win32Exception so the catch filters can act on the
    ''' native code.
    ''' </summary>
    Public Function UnmountImageFile(ByVal imgFile As EzImage.ImageFile) As Module1.ReturnCodes
        Try
            Dim result As Integer = EzImage.UnMountVhd(CChar(imgFile.MountPoint))
            If result <> 0 Then Throw New Win32Exception(result)

        Catch winEx As System.ComponentModel.Win32Exception When winEx.NativeErrorCode = 2404
            Return HandleUnmountImageFileError(winEx, imgFile)
        Catch ex As Exception
            WriteToLog("Error unmounting image file: " & ex.ToString)
            EzbMsgBox("Error unmounting image file: " & ex.Message, MessageBoxButtons.OK, Nothing)
            Return Module1.ReturnCodes.FAILURE
        End Try
        Return Module1.ReturnCodes.SUCCESS
    End Function

    ''' <summary>
    ''' Tells the user the volume is in use, then offers a retry. Choosing OK calls UnmountImageFile
    ''' again, which can come back here, so this repeats until the unmount succeeds, fails with
    ''' another code, or the user cancels.
    ''' </summary>
    Private Function HandleUnmountImageFileError(ByVal winEx As Win32Exception, _
                                                 ByVal imgFile As EzImage.ImageFile) As Module1.ReturnCodes
        Dim msgBoxResults As frmEzbMsgBox.EzbMsgBoxResult

        EzbMsgBox("EzBackup is unable to unmount " & imgFile.MountPoint & " because it is being used by another program." & vbCrLf & vbCrLf _
                   & "Check all open Explorer windows and other running programs, and close any that are accessing this volume.", MessageBoxButtons.OK, Nothing)

        msgBoxResults = EzbMsgBox("Click OK to try unmounting the volume again.", frmEzbMsgBox.EzbMsgBoxButtons.OKCancel, _
                                  "Error unmounting " & imgFile.MountPoint)

        If msgBoxResults = frmEzbMsgBox.EzbMsgBoxResult.OK Then
            Return UnmountImageFile(imgFile)
        Else
            WriteToLog("Error unmounting image file: " & winEx.ToString)
            Return Module1.ReturnCodes.FAILURE
        End If
    End Function

    Public Sub mnuRestoreSnapFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Builds a list of snapshot index paths: just the given one, or every .txt file in the backup
    ''' folder when snapIndexPath is empty.
    ''' </summary>
    Public Function MountSnapshotsForRestore(ByVal imageBackupPath As String, _
                                             ByVal snapIndexPath As String, _
                                             ByVal selectedSnapIndex As Integer) As Module1.ReturnCodes
        Dim snapIndexPaths As New List(Of String)
        Dim imgFile As ImageFile
        Dim returnCode As Module1.ReturnCodes

        Try
            If snapIndexPath <> "" Then
                snapIndexPaths.Add(snapIndexPath)
            Else
                snapIndexPaths.AddRange(Directory.GetFiles(imageBackupPath, SNAPSHOT_INDEX_SEARCH_PATTERN))
            End If

            For Each snapIndex As String In snapIndexPaths
                If returnCode = Module1.ReturnCodes.SUCCESS Then
                    ImagesMountedForRestore.Add(imgFile)
                Else
                    ' On a non-success code, everything mounted so far is unmounted before FAILURE
                    ' is returned.
                    UnmountImagesForRestore()
                    Return Module1.ReturnCodes.FAILURE
                End If
            Next
        Catch ex As Exception
            WriteToLog("Error mounting snapshot(s) for restore: " & ex.ToString)
            EzbMsgBox("Error mounting snapshot(s) for restore: " & ex.Message, MessageBoxButtons.OK, Nothing)
            Return Module1.ReturnCodes.FAILURE
        End Try

        Return Module1.ReturnCodes.SUCCESS
    End Function

    ''' <summary>
    ''' Chooses the restore flow from the checked radio button. If none is checked, nothing happens.
    ''' </summary>
    Public Sub SelectRestoreType()
        If MainForm.RbRestoreImage.Checked Then
            UserSelectedRestoreImage()
        ElseIf MainForm.RbRestoreFile.Checked Then
            UserSelectedRestoreFile()
        ElseIf MainForm.RbRestoreEmail.Checked Then
            UserSelectedRestoreEmail()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the restore-point data and selects the first drive, user and image date. It fills
    ''' the snapshot list from volume 0 of that image, records the backup source and shows the
    ''' image-restore panel. An exception, such as when there are no restore points to index, shows
    ''' the no-images message and the history panel.
    ''' </summary>
    Public Sub UserSelectedRestoreImage()
        Dim driveIndex As Integer
        Dim networkIdIndex As Integer
        Dim resotePointsIndex As Integer
        Dim TotalSnapFiles As Integer
        Dim i As Integer

        Try
            BuildMyrestorePointsTree("NavigationBar", "")

            MainForm.CbDriveToRestoreFrom.Enabled = True
            MainForm.CbRestoreUserId.Enabled = True
            MainForm.CbRestoreImageDate.Enabled = True
            MainForm.CbSnapShotDate.Enabled = True

            MainForm.CbDriveToRestoreFrom.SelectedIndex = 0
            MainForm.CbRestoreUserId.SelectedIndex = 0
            MainForm.CbRestoreImageDate.SelectedIndex = 0

            ' "None" is always item 0, so the default selection is no snapshot merge.
            ' StartImageRestore checks for this text before merging.
            MainForm.CbSnapShotDate.Items.Clear()
            MainForm.CbSnapShotDate.Items.Add("None")
            driveIndex = MainForm.CbDriveToRestoreFrom.SelectedIndex
            networkIdIndex = MainForm.CbRestoreUserId.SelectedIndex
            resotePointsIndex = MainForm.CbRestoreImageDate.SelectedIndex
            TotalSnapFiles = RestorePoints.Devices(driveIndex).UserID(networkIdIndex).UserRestorePoints(resotePointsIndex).Volume(0).TotalSnapFiles
            For i = 1 To TotalSnapFiles
                ' Only snapshots whose status text matches SuccessfullyClosed are listed. List
                ' positions therefore do not match positions in SnapFilesDate, which is why
                ' StartImageRestore looks the date up again.
                If RestorePoints.Devices(driveIndex).UserID(networkIdIndex).UserRestorePoints(resotePointsIndex).Volume(0).SnapFilesStatus(i - 1) = EzImageSnapshotStatus.SuccessfullyClosed.ToString Then
                    MainForm.CbSnapShotDate.Items.Add(RestorePoints.Devices(driveIndex).UserID(networkIdIndex).UserRestorePoints(resotePointsIndex).Volume(0).SnapFilesDate(i - 1))
                End If
            Next
            MainForm.CbSnapShotDate.SelectedIndex = 0

            ' FilePath is cleared here. StartImageRestore fills it from the selected catalog path.
            mySysInfo.ResetoreRequest.FilePath = ""
            mySysInfo.ResetoreRequest.Path = ImageBackupPath
            mySysInfo.ResetoreRequest.BackupDeviceRoot = MainForm.CbDriveToRestoreFrom.Text
            mySysInfo.ResetoreRequest.Type = "Image File"

            ListAllAvalibleTargetDrives()
            MainForm.ViewPanel(MainForm.PanelImageRestore)

        Catch ex As Exception
            WriteToLog("User Selected Restore Image: " & ex.ToString)
            EzbMsgBox("There is no valid images to restore.", MessageBoxButtons.OK, Nothing)
            MainForm.LoadHistoryPanel()
        End Try

    End Sub

    Public Sub UserSelectedRestoreFile()
        SetArrows("True", "False", "False", "Restore Specific File")
        MainForm.ViewPanel(MainForm.PanelMessages)
    End Sub

    Public Sub UserSelectedRestoreEmail()

    End Sub

    ''' <summary>
    ''' Closes the program's handle on the disk, then asks the device manager to restart it by GUID.
    ''' It returns True when that call returns non-zero.
    ''' </summary>
    Public Function RefreshDisk(ByVal DiskIndex As Byte, _
                                Optional ByVal useVistaBootPrep As Boolean = False) As Boolean

        Dim RestartTryOut As Boolean = False
        Dim drive As Integer

        CloseDeviceHandle(DiskIndex)
        Dim deviceGuid As String = mySysInfo.Devices(DiskIndex).GUID
        RefreshDisk = (DPS.DevCon.DevCon.RestartDiskDrive(deviceGuid) <> 0)

        ' On the False path, the loop runs once because RestartTryOut is set at the end of the
        ' first pass. Each device with the same GUID costs a 5-second wait, and the pass ends with
        ' a 2-second wait.
        If Not RefreshDisk Then
            Do Until RestartTryOut
                For drive = 1 To mySysInfo.TotalDevices
                    If mySysInfo.Devices(drive - 1).GUID = deviceGuid Then
                        Threading.Thread.Sleep(5000)

                        ' Boot settings are rewritten only when the caller asks for it and Windows
                        ' is Vista or Server 2008. The drive letter is taken as the first
                        ' character of the device's drive letter, and the method then returns at
                        ' once.
                        If useVistaBootPrep = True AndAlso (Win32.Windows.GetVersion = Win32.WindowsVersions.Vista Or Win32.Windows.GetVersion = Win32.WindowsVersions.Server2008) Then
                            ChangeVistaBootSettingsForVolume(CChar(mySysInfo.Devices(DiskIndex).DriveLatter.Substring(0, 1)))
                            Return RefreshDisk
                        End If
                    End If
                Next
                Threading.Thread.Sleep(2000)
                RestartTryOut = True
            Loop
        End If

    End Function

    ''' <summary>
    ''' Points the default OS entry, the boot manager and the ntldr entry in the volume's own BCD
    ''' store at that volume. For volume E the first line is "bcdedit /store E:\boot\bcd /set
    ''' {default} osdevice partition=E:".
    ''' </summary>
    Private Sub ChangeVistaBootSettingsForVolume(ByVal volume As Char)
        Dim sbVistaScript As New System.Text.StringBuilder
        Dim sw As StreamWriter
        Dim p As New Process

        sbVistaScript.Append("bcdedit /store " + volume + ":\boot\bcd /set {default} osdevice partition=" + volume + ":" & vbCrLf)
        sbVistaScript.Append("bcdedit /store " + volume + ":\boot\bcd /set {default} device partition=" + volume + ":" & vbCrLf)
        sbVistaScript.Append("bcdedit /store " + volume + ":\boot\bcd /set {bootmgr} device partition=" + volume + ":" & vbCrLf)
        sbVistaScript.Append("bcdedit /store " + volume + ":\boot\bcd /set {ntldr} device partition=" + volume + ":" & vbCrLf)

        Try
            ' The batch file is created by relative name, so it lands in the process's current
            ' directory. Running and deleting it below use the same relative name.
            sw = File.CreateText("ChangeVistaBootSettings.bat")
            sw.Write(sbVistaScript.ToString)
            sw.Close()
        Catch ex As Exception
            WriteToLog("Error creating Vista boot settings script: " & ex.ToString)
        End Try

        ' Each stage has its own Try, so a failure in writing or running the script is logged and
        ' the later stages still run.
        Try
            p.StartInfo.CreateNoWindow = True
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.UseShellExecute = False
            p.StartInfo.FileName = "ChangeVistaBootSettings.bat"
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            p.Start()
            ' ReadToEnd blocks until the script's redirected output closes, so the log holds the
            ' full bcdedit output before the file is deleted.
            WriteToLog("Vista boot settings set for volume " & volume & ":" & vbCrLf & p.StandardOutput.ReadToEnd())
        Catch ex As Exception
            WriteToLog("Error running Vista boot settings script: " & ex.ToString)
        End Try

        Try
            System.IO.File.Delete("ChangeVistaBootSettings.bat")
        Catch ex As Exception
            WriteToLog("Error deleting Vista boot settings script: " & ex.ToString)
        End Try
    End Sub
End Module
