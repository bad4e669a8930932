Partial Module VhdFileFunction

    ''' <summary>
    ''' For a snapshot file (the Tag of a snapshot menu item): its index in its image's snapshot
    ''' index file, or -1 when no index file beside it lists it. On success Task_CreateDisk gets the
    ''' snapshot, its index file and index, and ImageFilePath the image the index file belongs to
    ''' (left as it was when that image is missing).
    ''' </summary>
    Public Function GetSnapFileIndex(ByVal snapFile As Object) As Integer
        Dim snapFilePath As String = CStr(snapFile)
        Dim snapIndexPath As String = ""
        Dim snapIndex As Integer = FindSnapshotInIndex(snapFilePath, snapIndexPath)
        Dim imageFilePath As String

        If snapIndex = -1 Then
            Debug_WriteLine("--> GetSnapFileIndex(): no snapshot index lists '" & snapFilePath & "'")
            Return -1
        End If

        Task_CreateDisk.SnapPathFile = snapFilePath
        Task_CreateDisk.TextFile = snapIndexPath
        Task_CreateDisk.SnapIndex = CByte(snapIndex)
        imageFilePath = System.IO.Path.ChangeExtension(snapIndexPath, ".vhd")
        If System.IO.File.Exists(imageFilePath) Then Task_CreateDisk.ImageFilePath = imageFilePath
        Return snapIndex
    End Function

    ''' <summary>
    ''' A snapshot is mounted from its index file and its index in it (see Mounting.mountImageFile_DoWork).
    ''' The request is left as it was when no index file lists the snapshot.
    ''' </summary>
    Public Sub FillMountRequestWithSnapShotSpecificData(ByRef Request As Globals.MountRequest)
        Dim snapIndexPath As String = ""
        Dim snapIndex As Integer = FindSnapshotInIndex(Request.FileName, snapIndexPath)

        If snapIndex = -1 Then Exit Sub
        Request.TextFile = snapIndexPath
        Request.SnapIndexId = CStr(snapIndex)
    End Sub

    ''' <summary>
    ''' Looks through the snapshot index files in the snapshot's folder for the line that
    ''' GetSnapshotFilePath turns into this file's path (compared without case).
    ''' </summary>
    Private Function FindSnapshotInIndex(ByVal snapFilePath As String, ByRef snapIndexPath As String) As Integer
        Dim folder As String

        If snapFilePath = "" Then Return -1
        folder = System.IO.Path.GetDirectoryName(snapFilePath)
        If Not System.IO.Directory.Exists(folder) Then Return -1

        For Each indexFile As String In System.IO.Directory.GetFiles(folder, SNAPSHOT_INDEX_SEARCH_PATTERN)
            For i As Integer = 1 To GetSnapshots(indexFile, False).Length
                If String.Equals(GetSnapshotFilePath(indexFile, i - 1), snapFilePath, StringComparison.OrdinalIgnoreCase) Then
                    snapIndexPath = indexFile
                    Return i - 1
                End If
            Next
        Next
        Return -1
    End Function

End Module
