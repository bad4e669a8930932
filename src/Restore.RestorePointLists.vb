Partial Module Restore

#Region "Restore point lists"

    ''' <summary>
    ''' Scans the backup drives into RestorePoints and lists them, as drive roots, in the restore
    ''' panel's source drive box. A non-empty selectedFile (an image or snapshot path) then selects
    ''' the drive, user and restore point that hold it.
    ''' </summary>
    Public Sub BuildMyrestorePointsTree(ByVal sender As String, ByVal selectedFile As String)
        Debug_WriteLine("--> BuildMyrestorePointsTree() from " & sender)
        ListAllAvalible_VhdFiles()

        MainForm.CbDriveToRestoreFrom.DataSource = Nothing
        MainForm.CbDriveToRestoreFrom.Items.Clear()
        For i As Integer = 1 To RestorePoints.TotalDevices
            MainForm.CbDriveToRestoreFrom.Items.Add(Rem_Zbs_Pc(RestorePoints.Devices(i - 1).DevicePath))
        Next

        If selectedFile <> "" Then SelectRestorePoint(selectedFile)
    End Sub

    ''' <summary>
    ''' Each list is filled from the selection of the box above it, in the same order as the
    ''' RestorePoints arrays, so a box position is the array index. The restore panel and the
    ''' consolidation panel both have these lists; each is refreshed from its own boxes.
    ''' </summary>
    Public Sub UpdateListOfUsers()
        FillUsers(MainForm.CbDriveToRestoreFrom, MainForm.CbRestoreUserId)
        FillUsers(MainForm.cmbBackupDrive2, MainForm.cmbUserIdName2)
    End Sub

    ''' <summary>
    ''' Only the consolidation panel chooses a volume; the restore panel restores all of them.
    ''' </summary>
    Public Sub UpdateListOfVolumes()
        Dim drive As Integer = MainForm.cmbBackupDrive2.SelectedIndex
        Dim user As Integer = MainForm.cmbUserIdName2.SelectedIndex
        Dim maxVolumes As Integer

        MainForm.cmbVolume2.Items.Clear()
        If Not IsValidUser(drive, user) Then Exit Sub

        ' Volume positions are those of the restore point with the most volumes.
        maxVolumes = HistoryGrid.GetTotalVolumes(drive, user)
        For volume As Integer = 1 To maxVolumes
            MainForm.cmbVolume2.Items.Add(HistoryGrid.GetOriginalVolume(maxVolumes, drive, user, volume - 1))
        Next
        If MainForm.cmbVolume2.Items.Count > 0 Then MainForm.cmbVolume2.SelectedIndex = 0
    End Sub

    Public Sub UpdateListOfImages()
        FillImages(MainForm.CbDriveToRestoreFrom.SelectedIndex, MainForm.CbRestoreUserId.SelectedIndex, MainForm.CbRestoreImageDate)
        FillImages(MainForm.cmbBackupDrive2.SelectedIndex, MainForm.cmbUserIdName2.SelectedIndex, MainForm.cmbImageBackup2)
    End Sub

    Public Sub UpdateListOfSnapShot()
        Dim drive, user, restorePoint, volume As Integer

        ' Restore panel: "None" first, then the closed snapshots of the first volume, as
        ' UserSelectedRestoreImage lists them.
        drive = MainForm.CbDriveToRestoreFrom.SelectedIndex
        user = MainForm.CbRestoreUserId.SelectedIndex
        restorePoint = MainForm.CbRestoreImageDate.SelectedIndex
        MainForm.CbSnapShotDate.Items.Clear()
        MainForm.CbSnapShotDate.Items.Add("None")
        If IsValidVolume(drive, user, restorePoint, 0) Then
            With RestorePoints.Devices(drive).UserID(user).UserRestorePoints(restorePoint).Volume(0)
                For i As Integer = 1 To .TotalSnapFiles
                    If .SnapFilesStatus(i - 1) = EzImageSnapshotStatus.SuccessfullyClosed.ToString Then
                        MainForm.CbSnapShotDate.Items.Add(.SnapFilesDate(i - 1))
                    End If
                Next
            End With
        End If
        MainForm.CbSnapShotDate.SelectedIndex = 0

        ' Consolidation panel: every snapshot of the chosen volume, so the box position is the
        ' snapshot's index in the volume's index file.
        drive = MainForm.cmbBackupDrive2.SelectedIndex
        user = MainForm.cmbUserIdName2.SelectedIndex
        restorePoint = MainForm.cmbImageBackup2.SelectedIndex
        volume = MainForm.cmbVolume2.SelectedIndex
        MainForm.cmbSnapshot2.Items.Clear()
        If IsValidVolume(drive, user, restorePoint, volume) Then
            With RestorePoints.Devices(drive).UserID(user).UserRestorePoints(restorePoint).Volume(volume)
                For i As Integer = 1 To .TotalSnapFiles
                    MainForm.cmbSnapshot2.Items.Add(.SnapFilesDate(i - 1))
                Next
            End With
        End If
        If MainForm.cmbSnapshot2.Items.Count > 0 Then MainForm.cmbSnapshot2.SelectedIndex = 0
    End Sub

    Private Sub FillUsers(ByVal driveList As ComboBox, ByVal userList As ComboBox)
        Dim drive As Integer = driveList.SelectedIndex

        userList.Items.Clear()
        If drive < 0 OrElse drive >= RestorePoints.TotalDevices Then Exit Sub
        For user As Integer = 1 To RestorePoints.Devices(drive).TotalUsers
            userList.Items.Add(RestorePoints.Devices(drive).UserID(user - 1).UserIdName)
        Next
        If userList.Items.Count > 0 Then userList.SelectedIndex = 0
    End Sub

    Private Sub FillImages(ByVal drive As Integer, ByVal user As Integer, ByVal imageList As ComboBox)
        imageList.Items.Clear()
        If Not IsValidUser(drive, user) Then Exit Sub
        For restorePoint As Integer = 1 To RestorePoints.Devices(drive).UserID(user).TotalRestorePoints
            imageList.Items.Add(RestorePoints.Devices(drive).UserID(user).UserRestorePoints(restorePoint - 1).RestorePointDate)
        Next
        If imageList.Items.Count > 0 Then imageList.SelectedIndex = 0
    End Sub

    Private Function IsValidUser(ByVal drive As Integer, ByVal user As Integer) As Boolean
        If drive < 0 OrElse drive >= RestorePoints.TotalDevices Then Return False
        Return user >= 0 AndAlso user < RestorePoints.Devices(drive).TotalUsers
    End Function

    Private Function IsValidVolume(ByVal drive As Integer, ByVal user As Integer, ByVal restorePoint As Integer, ByVal volume As Integer) As Boolean
        If Not IsValidUser(drive, user) Then Return False
        If restorePoint < 0 OrElse restorePoint >= RestorePoints.Devices(drive).UserID(user).TotalRestorePoints Then Return False
        Return volume >= 0 AndAlso volume < RestorePoints.Devices(drive).UserID(user).UserRestorePoints(restorePoint).TotalVolumes
    End Function

    ''' <summary>
    ''' Finds the image (.vhd) or snapshot file in RestorePoints and keeps its position in
    ''' RestorePoints.DeviceID, UserID, RestorePoint, VolumeID and SnapFileId (-1 for an image).
    ''' The compare ignores case, as Windows paths do.
    ''' </summary>
    Public Function FindRestorePoint(ByVal file As String) As Boolean
        For d As Integer = 0 To RestorePoints.TotalDevices - 1
            For u As Integer = 0 To RestorePoints.Devices(d).TotalUsers - 1
                For r As Integer = 0 To RestorePoints.Devices(d).UserID(u).TotalRestorePoints - 1
                    For v As Integer = 0 To RestorePoints.Devices(d).UserID(u).UserRestorePoints(r).TotalVolumes - 1
                        With RestorePoints.Devices(d).UserID(u).UserRestorePoints(r).Volume(v)
                            Dim snap As Integer = -2
                            If String.Equals(.VolumeVhdFilePath, file, StringComparison.OrdinalIgnoreCase) Then snap = -1
                            For s As Integer = 0 To .TotalSnapFiles - 1
                                If String.Equals(.SnapFilesInfo(s), file, StringComparison.OrdinalIgnoreCase) Then snap = s
                            Next
                            If snap <> -2 Then
                                RestorePoints.FileNameToRestore = file
                                RestorePoints.DeviceID = d
                                RestorePoints.UserID = u
                                RestorePoints.RestorePoint = r
                                RestorePoints.VolumeID = v
                                RestorePoints.SnapFileId = snap
                                Return True
                            End If
                        End With
                    Next
                Next
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Sets the restore panel's boxes to the restore point holding file; for a snapshot the
    ''' snapshot box too. Each setting refills the boxes below it first.
    ''' </summary>
    Private Sub SelectRestorePoint(ByVal file As String)
        If Not FindRestorePoint(file) Then
            WriteToLog("Restore point not found for " & file)
            Exit Sub
        End If
        MainForm.CbDriveToRestoreFrom.SelectedIndex = RestorePoints.DeviceID
        MainForm.CbRestoreUserId.SelectedIndex = RestorePoints.UserID
        MainForm.CbRestoreImageDate.SelectedIndex = RestorePoints.RestorePoint
        If RestorePoints.SnapFileId >= 0 Then
            Dim snapDate As String = RestorePoints.Devices(RestorePoints.DeviceID).UserID(RestorePoints.UserID).UserRestorePoints(RestorePoints.RestorePoint).Volume(RestorePoints.VolumeID).SnapFilesDate(RestorePoints.SnapFileId)
            If MainForm.CbSnapShotDate.Items.IndexOf(snapDate) >= 0 Then
                MainForm.CbSnapShotDate.SelectedIndex = MainForm.CbSnapShotDate.Items.IndexOf(snapDate)
            End If
        End If
        mySysInfo.ResetoreRequest.BackupDeviceRoot = MainForm.CbDriveToRestoreFrom.Text
    End Sub

#End Region

#Region "Restore menu clicks"

    ''' <summary>
    ''' The Tag holds the image (.vhd) path. Opens the image restore panel on its restore point.
    ''' </summary>
    Public Sub mnuRestoreImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim imageFile As String = CStr(CType(sender, ToolStripItem).Tag)
        If imageFile = "" Then Exit Sub

        _RestoreType = RestoreType.Image
        UserSelectedRestoreImage()
        SelectRestorePoint(imageFile)
    End Sub

    ''' <summary>
    ''' The Tag holds the snapshot file path. Opens the image restore panel on the restore point
    ''' the snapshot belongs to, with that snapshot chosen.
    ''' </summary>
    Public Sub mnuRestoreSnapImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim snapFile As String = CStr(CType(sender, ToolStripItem).Tag)
        If snapFile = "" Then Exit Sub

        _RestoreType = RestoreType.Image
        UserSelectedRestoreImage()
        SelectRestorePoint(snapFile)
    End Sub

#End Region

End Module
