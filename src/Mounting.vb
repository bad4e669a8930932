' Mounts disk image and snapshot files as drive letters when the user clicks a toolstrip item.
' Each click handler builds a MountRequest from the item's Tag and passes it to
' MountAndDisplayImage, which checks the shared mountedImages list before calling MountImage.
' MountImage runs a BackgroundWorker whose DoWork picks the first free letter from D: to Z: and
' calls EzImage according to the request type. It then waits for the worker by pumping the UI
' loop, looks the file up in mountedImages, and adds per-drive and "All" items to the main form's
' unmount menu.
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid


Module Mounting

#Region "Mount Drive"

    ''' <summary>
    ''' Only the extension of this pattern is used: GetSnapshotIndexFileFromImageFilePath takes
    ''' GetExtension of it, which is ".txt".
    ''' </summary>
    Private Const SNAPSHOT_INDEX_SEARCH_PATTERN As String = "*.txt"
    Friend WithEvents utvFileSystem As UltraTree
    ''' <summary>
    ''' MountAndDisplayImage and MountImage both search this list by comparing FullPath with the
    ''' request's FileName.
    ''' </summary>
    Public mountedImages As New List(Of EzImage.ImageFile)

#Region "Mount Menu Clicks"
    ''' <summary>
    ''' The sender must be a ToolStripItem, or the CType below throws InvalidCastException.
    ''' </summary>
    Public Sub mnuViewImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Toolstrip objects ("buttons") have Tags instead of Captions.

        Dim mnuObject As ToolStripItem
        Dim Request As Globals.MountRequest

        ' Get the image file path.

        mnuObject = CType(sender, ToolStripItem)
        Request.FileName = mnuObject.Tag
        Request.Type = "Image"
        ' An empty mount point is what makes MountAndDisplayImage call MountImage to assign a
        ' drive letter.
        Request.MountPoint = ""
        Request.Display = "Yes"

        ' Stops before any mount attempt when the clicked item carried no path.
        If Request.FileName = "" Then Exit Sub
        MountAndDisplayImage(sender, Request)

    End Sub

    Public Sub mnuUnmountImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Follows the same flow as mnuViewImage_Click, but with Type "Snap", so DoWork mounts through
    ''' MountSnapFile using the request's TextFile and SnapIndexId instead of FileName.
    ''' </summary>
    Public Sub mnuViewSnapshot_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Toolstrip objects ("buttons") have Tags instead of Captions.

        Dim mnuObject As ToolStripItem
        Dim Request As Globals.MountRequest

        ' Get the image file path.

        mnuObject = CType(sender, ToolStripItem)
        Request.FileName = mnuObject.Tag
        ' Runs after FileName is set and before Type, MountPoint and Display are assigned, so
        ' those three fields end with the values set here whatever the helper writes.
        FillMountRequestWithSnapShotSpecificData(Request)
        Request.Type = "Snap"
        Request.MountPoint = ""
        Request.Display = "Yes"

        If Request.FileName = "" Then Exit Sub
        MountAndDisplayImage(sender, Request)

    End Sub
#End Region

    ''' <summary>
    ''' Request is passed ByRef, so the mount point returned by MountImage is written back into the
    ''' caller's request.
    ''' </summary>
    Public Sub MountAndDisplayImage(ByVal sender As Object, ByRef Request As Globals.MountRequest)

        ' Check to see if the image is already mounted.

        Dim fi As EzImage.ImageFile
        Dim mp As String = ""

        ' A path that is already in the list reports its existing mount point and returns without
        ' mounting a second time.
        For Each fi In mountedImages
            If fi.FullPath = Request.FileName Then
                mp = fi.MountPoint
                EzbMsgBox("Image is already mounted at " & fi.MountPoint, MessageBoxButtons.OK, Nothing)
                Exit Sub
            End If
        Next

        ' Now that we know the drive is not mounted, assign a drive letter and mount it.
        If Request.MountPoint = "" Then Request.MountPoint = MountImage(Request)

    End Sub

    ''' <summary>
    ''' Blocks the calling UI thread until the background mount finishes, then returns the mount
    ''' point recorded in mountedImages for Request.FileName, or "" when no entry matches. It must
    ''' not be called while mountImageFile is still busy, because RunWorkerAsync throws
    ''' InvalidOperationException in that case.
    ''' </summary>
    Public Function MountImage(ByVal Request As Globals.MountRequest) As String

        Dim mp As String = ""
        Dim fi As EzImage.ImageFile

        ' Mount the file as an image file.

        mountImageFile.RunWorkerAsync(Request)

        ' Mounting is asynchronous... we'll hang out 'til done.

        While mountImageFile.IsBusy
            ' Polls every 250 ms, and DoEvents keeps the form painting and responding while it
            ' waits.
            System.Threading.Thread.Sleep(250)
            Application.DoEvents()
        End While

        ' Now that we know the drive is mounted, check it.

        For Each fi In mountedImages
            If fi.FullPath = Request.FileName Then
                mp = fi.MountPoint

                ' Add UnMount menu item for this drive.
                MainForm.MenuUnMount.Visible = True

                ' Only keep the latest unmount "All" menu around, but allow multiple drive unmount menu items.
                Dim i As Integer
                ' The upper bound is evaluated once. This method always adds "All" after a drive
                ' item, so the removed "All" is the last item and its removal happens on the final
                ' pass.
                For i = 1 To MainForm.MenuUnMount.MenuItems.Count
                    If MainForm.MenuUnMount.MenuItems.Item(i - 1).Text = "All" Then
                        MainForm.MenuUnMount.MenuItems.Remove(MainForm.MenuUnMount.MenuItems.Item(i - 1))
                    End If
                Next
                ' The item's text is the mount point, such as "E:\", and its Click goes to
                ' UnMountVolumes with the menu item as sender.
                MainForm.MenuUnMount.MenuItems.Add(mp)
                AddHandler MainForm.MenuUnMount.MenuItems.Item(MainForm.MenuUnMount.MenuItems.Count - 1).Click, AddressOf UnMountVolumes
                ' Example: the first mount leaves one item, "E:\", with no "All". The second adds
                ' "F:\" and then "All". The third removes "All", adds "G:\" and appends "All"
                ' again, so "All" stays last.
                If MainForm.MenuUnMount.MenuItems.Count > 1 Then
                    MainForm.MenuUnMount.MenuItems.Add("All")
                    AddHandler MainForm.MenuUnMount.MenuItems.Item(MainForm.MenuUnMount.MenuItems.Count - 1).Click, AddressOf UnMountVolumes
                End If

                ' Only the first matching entry updates the menu.
                Exit For
            End If
        Next

        Return mp

    End Function

    Private WithEvents mountImageFile As New System.ComponentModel.BackgroundWorker
    Private WithEvents unmountImageFile As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Runs on the worker thread, and e.Argument is the MountRequest that MountImage passed in.
    ''' When no letter is free, the result still carries the request's path and flags, with an empty
    ''' MountPoint.
    ''' </summary>
    Private Sub mountImageFile_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles mountImageFile.DoWork
        Dim ImageFile As New EzImage.ImageFile
        Dim MP As String
        Dim Request As Globals.MountRequest = e.Argument
        Dim MountStatus As Integer

        MP = GetNextAvailableDriveLetter()
        If MP = "" Then
            EzbMsgBox("No Drive letter are available?", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Mounting Image")

            ImageFile.FullPath = Request.FileName
            ImageFile.MountPoint = MP
            ImageFile.Display = Request.Display
            ImageFile.FileRestore = Request.FileRestore
            e.Result = ImageFile
            Exit Sub
        End If

        Select Case Request.Type
            Case "Image"
                MountStatus = EzImage.MountVhd(Request.FileName, MP)
            Case "Snap"
                MountStatus = EzImage.MountSnapFile(Request.TextFile, Request.SnapIndexId, MP)
        End Select

        ' Zero from either EzImage call is treated as success. Otherwise the ImageFile is returned
        ' with none of its fields set.
        If MountStatus = 0 Then

            ImageFile.FullPath = Request.FileName
            ImageFile.MountPoint = MP
            ImageFile.Display = Request.Display
            ImageFile.FileRestore = Request.FileRestore
            If MP = "" Then Throw New IO.IOException("Could not get mount point for image file")

        End If

        e.Result = ImageFile
    End Sub

    Private Sub mountImageFile_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles mountImageFile.RunWorkerCompleted
    End Sub
#End Region

#Region "DisplayImage"

    ''' <summary>
    ''' Example: "C:\img\disk.dd4.vhd" becomes "C:\img\disk.dd4.txt", because ChangeExtension
    ''' replaces only the last extension.
    ''' </summary>
    Public Function GetSnapshotIndexFileFromImageFilePath(ByVal imageFilePath As String) As String

        ' *.dd4.vhd --> *.txt
        Return System.IO.Path.ChangeExtension(imageFilePath, System.IO.Path.GetExtension(SNAPSHOT_INDEX_SEARCH_PATTERN))

    End Function

    ''' <summary>
    ''' Does nothing for an empty mount point. Otherwise it shows a wait cursor for a fixed 3 s on
    ''' the calling thread, then opens the mount point through the shell with Process.Start when
    ''' InExplorer is True.
    ''' </summary>
    Private Sub DisplayImage(ByVal mountPoint As String, Optional ByVal InExplorer As Boolean = True)

        ' Turn the cursor into a wait cursor and display.

        If mountPoint <> "" Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Threading.Thread.Sleep(3000)
            Application.DoEvents()

            If InExplorer Then
                System.Diagnostics.Process.Start(mountPoint)
            End If

            ' Restore from a wait cursor.

            Windows.Forms.Cursor.Current = Cursors.Default
        End If

    End Sub
#End Region

#Region "FindDrive"

    ''' <summary>
    ''' Returns the first of D:\ to Z:\ that is not in GetLogicalDrives, or "" when all are in use.
    ''' The "X:\" form matches the strings GetLogicalDrives returns, so the exact IndexOf match
    ''' works. Example: if C:\, D:\ and E:\ are in use, the result is "F:\". A: to C: are never
    ''' offered.
    ''' </summary>
    Public Function GetNextAvailableDriveLetter() As String
        Dim DefaultDrives() As String = {"D:\", "E:\", "F:\", "G:\", "H:\", "I:\", "J:\", "K:\", _
                                         "L:\", "M:\", "N:\", "O:\", "P:\", "Q:\", "R:\", "S:\", _
                                         "T:\", "U:\", "V:\", "W:\", "X:\", "Y:\", "Z:\"}

        ' Assigning to the function name sets the "" returned when the loop finds no free letter.
        GetNextAvailableDriveLetter = ""
        Dim UsedDrives() As String = IO.Directory.GetLogicalDrives
        For Each Drive As String In DefaultDrives
            If Array.IndexOf(UsedDrives, Drive) < 0 Then
                GetNextAvailableDriveLetter = Drive
                Exit For
            End If
        Next

    End Function

#End Region

#Region "UnloadDrive"
    Public Sub UnMountVolumes(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' utvFileSystem must already be assigned, or this lookup throws NullReferenceException.
    ''' </summary>
    Private Sub UnloadFileSystemTree(ByVal directoryPath As String)

        If utvFileSystem.Nodes.IndexOf(directoryPath) >= 0 Then
            RemoveFileSystemPathFromTree(directoryPath, utvFileSystem)
        End If

    End Sub

    ''' <summary>
    ''' Any exception from the lookup or removal is swallowed, so a path with no node leaves the
    ''' tree unchanged.
    ''' </summary>
    Private Sub RemoveFileSystemPathFromTree(ByVal path As String, ByRef tree As UltraTree)

        Try
            tree.Nodes.Remove(tree.Nodes.Item(path))
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Module
