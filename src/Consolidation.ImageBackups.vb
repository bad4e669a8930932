Imports System.IO

Partial Module Consolidation

    ''' <summary>
    ''' Image backups lie on a backup drive as root\ZBS\PC\user\restore point\volume.vhd, each
    ''' image with its snapshot index volume.txt beside it (Mounting.GetSnapshotIndexFileFromImageFilePath).
    ''' </summary>
    Private ReadOnly VHD_BACKUP_FOLDER As String = Path.Combine("ZBS", "PC")
    Private Const VHD_SEARCH_PATTERN As String = "*.vhd"

    ''' <summary>
    ''' Rebuilds RestorePoints from the image backups on every drive. Devices, users, restore
    ''' points and volumes are each in name order; a restore point folder is named by its date.
    ''' </summary>
    Public Sub ListAllAvalible_VhdFiles()
        Dim devices As New List(Of VhdDevice)
        Dim devicePath As String

        For Each root As String In Directory.GetLogicalDrives()
            devicePath = Path.Combine(root, VHD_BACKUP_FOLDER)
            Try
                If Directory.Exists(devicePath) Then devices.Add(GetVhdDevice(devicePath))
            Catch ex As Exception
                WriteToLog("Error listing image backups on " & root & ": " & ex.Message)
            End Try
        Next

        RestorePoints.Devices = devices.ToArray
        RestorePoints.TotalDevices = devices.Count
    End Sub

    Private Function GetVhdDevice(ByVal devicePath As String) As VhdDevice
        Dim device As New VhdDevice
        Dim users As New List(Of UserAccountInfo)
        Dim user As UserAccountInfo

        device.DevicePath = devicePath
        For Each userPath As String In GetSortedFolders(devicePath)
            user = New UserAccountInfo
            user.UserIdName = Path.GetFileName(userPath)
            user.UserAccoutPath = userPath
            user.UserRestorePoints = GetRestorePoints(userPath)
            user.TotalRestorePoints = user.UserRestorePoints.Length
            users.Add(user)
        Next
        device.UserID = users.ToArray
        device.TotalUsers = users.Count
        Return device
    End Function

    Private Function GetRestorePoints(ByVal userPath As String) As AccountInfo()
        Dim restorePoints As New List(Of AccountInfo)
        Dim restorePoint As AccountInfo
        Dim images() As String

        For Each restorePointPath As String In GetSortedFolders(userPath)
            images = Directory.GetFiles(restorePointPath, VHD_SEARCH_PATTERN)
            If images.Length = 0 Then Continue For
            Array.Sort(images, StringComparer.OrdinalIgnoreCase)

            restorePoint = New AccountInfo
            restorePoint.Path = restorePointPath
            restorePoint.CatalogPath = restorePointPath
            restorePoint.RestorePointDate = HistoryGrid.GetDateString(Path.GetFileName(restorePointPath))
            ReDim restorePoint.Volume(images.Length - 1)
            For i As Integer = 1 To images.Length
                restorePoint.Volume(i - 1) = GetSnapVolume(restorePointPath, images(i - 1))
            Next
            restorePoint.TotalVolumes = images.Length
            restorePoints.Add(restorePoint)
        Next
        Return restorePoints.ToArray
    End Function

    ''' <summary>
    ''' One image and the snapshots listed in its index file, in file order, so position i is the
    ''' snapshot index the image library takes.
    ''' </summary>
    Private Function GetSnapVolume(ByVal restorePointPath As String, ByVal imageFile As String) As SnapVolume
        Dim volume As New SnapVolume
        Dim snapDates() As String = New String() {}

        volume.VolumeVhdFilePath = imageFile
        volume.VolumeTxtFilePath = Mounting.GetSnapshotIndexFileFromImageFilePath(imageFile)
        volume.Volume = HistoryGrid.GetVolumDriveLetter(restorePointPath, Path.GetFileNameWithoutExtension(imageFile))
        volume.VolumeMountPoint = GetMountedPoint(imageFile)
        volume.IsVhdFileIsMounted = IsCurentFileIsMounted(imageFile)

        If File.Exists(volume.VolumeTxtFilePath) Then snapDates = VhdFileFunction.GetSnapshots(volume.VolumeTxtFilePath)
        volume.TotalSnapFiles = snapDates.Length
        volume.SnapFilesDate = snapDates
        ReDim volume.SnapFilesInfo(snapDates.Length - 1)
        ReDim volume.SnapFilesStatus(snapDates.Length - 1)
        ReDim volume.IsSnapFileIsMounted(snapDates.Length - 1)
        For i As Integer = 1 To snapDates.Length
            volume.SnapFilesInfo(i - 1) = VhdFileFunction.GetSnapshotFilePath(volume.VolumeTxtFilePath, i - 1)
            volume.SnapFilesStatus(i - 1) = HistoryGrid.GetImageSnapshotStatus(volume.SnapFilesInfo(i - 1))
            volume.IsSnapFileIsMounted(i - 1) = IsCurentFileIsMounted(volume.SnapFilesInfo(i - 1))
        Next
        Return volume
    End Function

    Private Function GetSortedFolders(ByVal parentPath As String) As String()
        Dim folders() As String = Directory.GetDirectories(parentPath)
        Array.Sort(folders, StringComparer.OrdinalIgnoreCase)
        Return folders
    End Function

    ''' <summary>
    ''' Turns a backup device path into the drive it is on: "E:\ZBS\PC" gives "E:\". Any other path
    ''' is returned as it is.
    ''' </summary>
    Public Function Rem_Zbs_Pc(ByVal devicePath As String) As String
        If devicePath.EndsWith(VHD_BACKUP_FOLDER, StringComparison.OrdinalIgnoreCase) Then
            Return devicePath.Substring(0, devicePath.Length - VHD_BACKUP_FOLDER.Length)
        End If
        Return devicePath
    End Function

    ''' <summary>
    ''' The Tag holds a snapshot file path. Opens the consolidation wizard with that snapshot's
    ''' drive, user, volume, image and snapshot chosen; Next starts StartSnapShotConsolidation.
    ''' </summary>
    Public Sub mnuConsolidateSnap_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim snapFile As String = CStr(CType(sender, ToolStripItem).Tag)
        If snapFile = "" Then Exit Sub

        ConsolidateSnapShots()
        mySysInfo.Consolidation.Sender = "Context Menu"
        If Not Restore.FindRestorePoint(snapFile) OrElse RestorePoints.SnapFileId < 0 Then
            WriteToLog("Snapshot to consolidate not found: " & snapFile)
            Exit Sub
        End If

        ' Each setting refills the boxes below it, so they are set from the top down.
        With MainForm
            .cmbBackupDrive2.SelectedIndex = RestorePoints.DeviceID
            .cmbUserIdName2.SelectedIndex = RestorePoints.UserID
            .cmbVolume2.SelectedIndex = RestorePoints.VolumeID
            .cmbImageBackup2.SelectedIndex = RestorePoints.RestorePoint
            .cmbSnapshot2.SelectedIndex = RestorePoints.SnapFileId
        End With
    End Sub

End Module
