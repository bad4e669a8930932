' Supplies the helpers behind a grid of image backups and snapshots and behind the restore-point
' calendar. They turn stored file names, timestamps and byte counts into display text, read volume
' counts and drive letters from the RestorePoints structure or from backup folders, and build the
' grid's right-click menu. The popup handler picks an image or a snapshot menu by band key. Each
' action item carries the row's file path in its Tag, and the click handlers read that Tag back to
' learn which file to act on. RestorePointsList and RestoreYearsList are module-level state shared
' by all callers.
Imports System.ComponentModel
Imports System.IO
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinGrid
Module HistoryGrid
#Region "Members"
    Private Class NavBarItems
        Public Const History As String = "History"
        Public Const Schedule As String = "Schedule"
        Public Const Restore As String = "Restore"
        Public Const Backup As String = "Backup"
        Public Const MountedImages As String = "Mounted Images"
    End Class

    ''' <summary>
    ''' Band keys are compared with row.Band.Key when the context menu opens, so they must equal the
    ''' keys of the grid's bands exactly, spaces and case included.
    ''' </summary>
    Private Class HistoryGridBands
        Public Const BackupDrive As String = "Backup Drive"
        Public Const ComputerName As String = "Computer Name"
        Public Const Volumes As String = "Volumes"
        Public Const ImageBackups As String = "Image Backups"
        Public Const Snapshots As String = "Snapshots"
    End Class

    Private Class HistoryGridColumns
        Public Const Capacity As String = "Capacity"
        Public Const FreeSpace As String = "Free Space"
        Public Const ImageDate As String = "Image Date"
        Public Const NumSnapshots As String = "# Snapshots"
        Public Const Status As String = "Status"
        Public Const VolumeName As String = "Original Volume Name"
    End Class

    ''' <summary>
    ''' Module-level lists that live as long as the program. AddRestorePointToMonthCalander appends
    ''' to RestorePointsList and IsCurrentYearListed appends to RestoreYearsList; nothing here
    ''' clears either list.
    ''' </summary>
    Public RestorePointsList As New List(Of RestorePoint)
    Public RestoreYearsList As New List(Of ListOfYears)


#End Region


    Public Sub PopulateHistoryDataGrid()
        LoadImageSnapshotHistory()
    End Sub

    Private Sub LoadImageSnapshotHistory()

    End Sub

    Public Function GetImageSnapshotStatus(ByVal imageOrSnapshotFilePath As String) As String
        Dim ImageStatus As EzImageSnapshotStatus
        ' The status call reports through its second argument and returns a code. Only a code of 0
        ' makes the enum value's name the result; any other code yields an empty string.
        Dim VhdStatus As Integer = Get_Vhd_Snap_FileProgressStatus(imageOrSnapshotFilePath, ImageStatus)

        Select Case VhdStatus
            Case 0 ' Success
                GetImageSnapshotStatus = ImageStatus.ToString
            Case Else
                GetImageSnapshotStatus = "" ' ("unable to determine status")
        End Select
    End Function

    Public Function GetSnapshotDateString(ByVal snapshot As String) As String
        '' Snapshot Date is stored in the form:  "C-2010-08-31 10-54-51.snp"
        Dim snapDate As String = snapshot.Remove(Len(snapshot) - 4, 4)
        snapDate = snapDate.Remove(0, Len(snapDate) - Len("yyyy-MM-dd HH-mm-ss"))

        Dim dTime As DateTime
        Try
            ' Only a parse failure falls back to returning the name unchanged. The trimming above
            ' runs outside the Try, so a name shorter than 23 characters raises from Remove
            ' instead. Parsing uses the current culture.
            dTime = DateTime.ParseExact(snapDate, "yyyy-MM-dd HH-mm-ss", Nothing)
        Catch ex As Exception
            Return snapshot
        End Try

        ' The output joins the culture's month-day pattern, the year and the short time, so under
        ' en-US the example above reads "August 31, 2010 10:54 AM".
        Return dTime.ToString("M") & dTime.ToString(", yyyy ") & dTime.ToShortTimeString
    End Function

    Public Function GetDateString(ByVal ImageDate As String) As String
        '' Image Date is stored in the form:  "2010-08-31 10-54-51.vhd"
        Dim DateTimeObj As DateTime
        Try
            ' The input must match the pattern exactly, with two-digit month and day and nothing
            ' after the seconds; any other text is returned as given.
            DateTimeObj = DateTime.ParseExact(ImageDate, "yyyy-MM-dd HH-mm-ss", Nothing)
        Catch ex As Exception
            Return ImageDate
        End Try

        Return DateTimeObj.ToString("M") & DateTimeObj.ToString(", yyyy ") & DateTimeObj.ToShortTimeString
    End Function
    Public Function GetImageDateString(ByVal ImageDate As String) As String
        '' Image Date is stored in the form:  "2010-8-31 10-54-51.vhd"
        Dim DateTimeObj As DateTime
        Try
            ' A single M or d accepts one or two digits, so "2010-8-31 10-54-51" and "2010-08-31
            ' 10-54-51" both parse. The result uses the same display format as
            ' GetSnapshotDateString.
            DateTimeObj = DateTime.ParseExact(ImageDate, "yyyy-M-d HH-mm-ss", Nothing)
        Catch ex As Exception
            Return ImageDate
        End Try

        Return DateTimeObj.ToString("M") & DateTimeObj.ToString(", yyyy ") & DateTimeObj.ToShortTimeString
    End Function


    Public Function GetTotalVolumes(ByVal Device As Integer, ByVal User As Integer) As Integer
        Dim MaxVolumes As Integer = 0
        Dim i As Integer
        ' Returns the largest TotalVolumes among this user's restore points on the device, or 0
        ' when there are none. For example, restore points with 2, 3 and 1 volumes give 3. The
        ' loop counts from 1 and indexes with i - 1 because UserRestorePoints is zero-based.
        For i = 1 To RestorePoints.Devices(Device).UserID(User).TotalRestorePoints
            If RestorePoints.Devices(Device).UserID(User).UserRestorePoints(i - 1).TotalVolumes > MaxVolumes Then
                MaxVolumes = RestorePoints.Devices(Device).UserID(User).UserRestorePoints(i - 1).TotalVolumes
            End If
        Next i
        Return MaxVolumes
    End Function

    Public Function GetOriginalVolume(ByVal MaxVolumes As Integer, ByVal Device As Integer, ByVal User As Integer, ByVal Volume As Integer) As String
        Dim i As Integer
        ' Meant to receive GetTotalVolumes' result. It takes the first restore point with that
        ' many volumes and returns the requested volume's letter as a root, so "C" becomes "C:\".
        ' An empty string means no restore point has exactly MaxVolumes volumes.
        For i = 1 To RestorePoints.Devices(Device).UserID(User).TotalRestorePoints
            If RestorePoints.Devices(Device).UserID(User).UserRestorePoints(i - 1).TotalVolumes = MaxVolumes Then
                Return RestorePoints.Devices(Device).UserID(User).UserRestorePoints(i - 1).Volume(Volume).Volume + ":\"
            End If
        Next i
        Return ""
    End Function

    Public Function GetSizeToString(ByVal size As Long) As String
        ' Each step divides by 1024 and stops at the first unit below 1024. KB is rounded to a
        ' whole number, MB and GB get one decimal, and GB is the last unit however large. For
        ' example, 1,572,864 gives 1536 KB, which is not below 1024, so it divides again to "1.5
        ' MB". Negative sizes take the Bytes branch.
        If size < 1024 Then
            GetSizeToString = CStr(size) + " Bytes"
        Else
            Dim Temp As Double = size / 1024

            If Temp < 1024 Then
                GetSizeToString = Format(Temp, "0") + " KB"
            Else
                Temp = Temp / 1024
                If Temp < 1024 Then
                    GetSizeToString = Format(Temp, "0.0") + " MB"
                Else
                    Temp = Temp / 1024
                    GetSizeToString = Format(Temp, "0.0") + " GB"
                End If
            End If
        End If
    End Function

#Region "ContextMenuStrip Actions"
    Public Sub cmuUgrdImageSnapHistory_RowPopup(ByVal row As UltraGridRow, ByVal e As CancelEventArgs)

        ' A menu appears only for data rows of the image band, or for data rows of the snapshot
        ' band that IsSnapshotValid accepts. Every other row cancels the popup, so no menu
        ' appears.
        If row.Band.Key = HistoryGridBands.ImageBackups AndAlso row.IsDataRow Then
            cmuUgrdImageSnapHistory_ImageRowPopup(row)

        ElseIf row.Band.Key = HistoryGridBands.Snapshots AndAlso IsSnapshotValid(row) AndAlso row.IsDataRow Then
            cmuUgrdImageSnapHistory_SnapshotRowPopup(row)

        Else ' must be a volume row
            e.Cancel = True
            Exit Sub
        End If

        ' Cancel is reset to False so the menu built above is shown.
        e.Cancel = False
    End Sub

    Private Sub cmuUgrdImageSnapHistory_ImageRowPopup(ByVal row As UltraGridRow)
        Dim selectedDataRow As UltraDataRow
        Dim imageFilePath As Object = Nothing
        Dim mnuItem As ToolStripMenuItem

        ' The same menu strip serves image rows and snapshot rows, so it is emptied and rebuilt on
        ' every popup.
        MainForm.cmuUgrdImageSnapHistory.Items.Clear()

        ' Get selected UltraDataRow (ListObject)
        selectedDataRow = CType(row.ListObject, UltraDataRow)

        If Not selectedDataRow Is Nothing Then
            ' The row's Tag holds the file path. It stays Nothing when the row has no list object.
            imageFilePath = selectedDataRow.Tag
        End If

        ' Mount/Unmount Image
        If IsCurentFileIsMounted(imageFilePath) = False Then
            mnuItem = MainForm.cmuUgrdImageSnapHistory.Items.Add("Mount Image", Nothing, AddressOf Mounting.mnuViewImage_Click)
        Else
            mnuItem = MainForm.cmuUgrdImageSnapHistory.Items.Add("UnMount  (" + GetMountedPoint(imageFilePath) + ")", Nothing, AddressOf Mounting.mnuUnmountImage_Click)
        End If
        mnuItem.Tag = imageFilePath

        MainForm.cmuUgrdImageSnapHistory.Items.Add("-")

        ' Restore Image menu item & sub-items
        mnuItem = MainForm.cmuUgrdImageSnapHistory.Items.Add("Restore")

        mnuItem.DropDownItems.Add("Image", Nothing, AddressOf Restore.mnuRestoreImage_Click).Tag = imageFilePath

        mnuItem.DropDownItems.Add("Files", Nothing, AddressOf Restore.mnuRestoreFiles_Click).Tag = imageFilePath

        MainForm.cmuUgrdImageSnapHistory.Items.Add("-")

        MainForm.cmuUgrdImageSnapHistory.Items.Add("Archive", Nothing, AddressOf Archive.mnuArchiveSnap_Click).Tag = imageFilePath
        ' Delete is offered only when the image's folder differs from the folder returned for
        ' "Last.Image.Backup.Path", so an image in that folder cannot be deleted from this menu.
        Dim ImagePath As String = GetSwapRegistryInfo("Last.Image.Backup.Path")

        If Path.GetDirectoryName(imageFilePath) <> ImagePath Then
            MainForm.cmuUgrdImageSnapHistory.Items.Add("-") ' ' Divider
            MainForm.cmuUgrdImageSnapHistory.Items.Add("Delete", Nothing, AddressOf mnuDeleteImage_Click).Tag = imageFilePath
        End If
    End Sub


    ''' <summary>
    ''' Builds the snapshot menu the same way as the image menu, with three differences. It uses the
    ''' snapshot mount and restore handlers. It offers Create Disk and Consolidate in place of
    ''' Archive and Delete. It ends with a trailing divider.
    ''' </summary>
    Private Sub cmuUgrdImageSnapHistory_SnapshotRowPopup(ByVal row As UltraGridRow)
        Dim selectedDataRow As UltraDataRow
        Dim snapshotFilePath As Object = Nothing
        Dim mnuItem As ToolStripMenuItem

        MainForm.cmuUgrdImageSnapHistory.Items.Clear()

        ' Get selected UltraDataRow (ListObject)
        selectedDataRow = CType(row.ListObject, UltraDataRow)

        If Not selectedDataRow Is Nothing Then
            snapshotFilePath = selectedDataRow.Tag
        End If

        ' Mount/Unmount snapshot
        If IsCurentFileIsMounted(snapshotFilePath) = False Then
            mnuItem = MainForm.cmuUgrdImageSnapHistory.Items.Add("Mount Snapshot", Nothing, AddressOf Mounting.mnuViewSnapshot_Click)
        Else
            mnuItem = MainForm.cmuUgrdImageSnapHistory.Items.Add("UnMount  (" + GetMountedPoint(snapshotFilePath) + ")", Nothing, AddressOf Mounting.mnuUnmountImage_Click)
        End If
        mnuItem.Tag = snapshotFilePath

        MainForm.cmuUgrdImageSnapHistory.Items.Add("-")

        ' Restore Snapshot menu item & sub-items
        mnuItem = MainForm.cmuUgrdImageSnapHistory.Items.Add("Restore")

        mnuItem.DropDownItems.Add("Image", Nothing, AddressOf Restore.mnuRestoreSnapImage_Click).Tag = snapshotFilePath

        mnuItem.DropDownItems.Add("Files", Nothing, AddressOf Restore.mnuRestoreSnapFiles_Click).Tag = snapshotFilePath

        ' Here the parent Restore item also carries the path, unlike in the image menu.
        mnuItem.Tag = snapshotFilePath
        MainForm.cmuUgrdImageSnapHistory.Items.Add("-") ' ' Divider

        ' Create Disk menu item
        Dim mnuCreateDiskFromSnapshot As ToolStripMenuItem
        mnuCreateDiskFromSnapshot = MainForm.cmuUgrdImageSnapHistory.Items.Add("Create Disk", Nothing, AddressOf mnuCreateImageFromSnapshot_Click)
        mnuCreateDiskFromSnapshot.Tag = snapshotFilePath

        MainForm.cmuUgrdImageSnapHistory.Items.Add("-") ' ' Divider
        MainForm.cmuUgrdImageSnapHistory.Items.Add("Consolidate", Nothing, AddressOf Consolidation.mnuConsolidateSnap_Click).Tag = snapshotFilePath
        mnuCreateDiskFromSnapshot.Tag = snapshotFilePath
        MainForm.cmuUgrdImageSnapHistory.Items.Add("-") ' ' Divider
    End Sub
#End Region

    Private Sub DisplayImageRestoreScreen(ByVal sender As Object, ByVal selectedRestoreType As RestoreType)
        Dim mnuItem As ToolStripItem
        Dim deviceName As String
        Dim userName As String
        Dim imagePath As String
        Dim restorePath As String

        ' sender must be a ToolStripItem whose Tag holds the file path. A missing Tag converts to
        ' Nothing, which equals "" in Visual Basic, so that case also exits.
        mnuItem = CType(sender, ToolStripItem)

        ' Get the selected image's file path string
        restorePath = CType(mnuItem.Tag, String)

        If restorePath = "" Then
            Exit Sub
        End If

        ' The path is split by position. For example, "E:\Backups\PC1\2010-08-31
        ' 10-54-51\image.vhd" gives device "E:\", image folder "E:\Backups\PC1\2010-08-31
        ' 10-54-51" and user "PC1", the folder two levels above the file.
        deviceName = Path.GetPathRoot(restorePath)
        imagePath = Path.GetDirectoryName(restorePath)
        userName = Path.GetFileName(Path.GetDirectoryName(imagePath))

        ' Records the chosen restore type in the shared _RestoreType value.
        _RestoreType = selectedRestoreType

        If deviceName <> "" Then

        End If

        If userName <> "" Then

        End If

        If imagePath <> "" Then

        End If


    End Sub

    Public Sub mnuDeleteImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mnuItem As ToolStripItem = CType(sender, ToolStripItem)
        Dim imageFilePath As String

        ' Get the selected image's file path string
        imageFilePath = CType(mnuItem.Tag, String)

        ' A Tag that is Nothing also counts as empty here, so the item is ignored after a debug
        ' message.
        If imageFilePath = "" Then
            Debug_WriteLine("--> mnuDeleteImage_Click(): unable to get image file path")
            Exit Sub
        End If

        ' Deletion happens only when the user answers OK to the confirmation box.
        If EzbMsgBox("Delete this image and all associated snapshots?", MessageBoxButtons.OKCancel, Nothing) = frmEzbMsgBox.EzbMsgBoxResult.OK Then
            DeleteImage(imageFilePath)
        End If
    End Sub

    Private Sub DeleteImage(ByVal imageFilePath As String)
        Dim imageFolderPath As String = Path.GetDirectoryName(imageFilePath)

        Try
            ' Removes the image's whole folder recursively, so snapshots and any other files
            ' stored beside the image are deleted with it.
            Directory.Delete(imageFolderPath, True)

        Catch ex As Exception
            ' On failure the error is logged and shown, and the refresh below is skipped.
            WriteToLog("Error deleting image backup folder '" & imageFolderPath & "' at " & Now & vbCrLf & ex.Message)
            EzbMsgBox("Error deleting image backup: " & ex.Message, MessageBoxButtons.OK, Nothing)
            Exit Sub
        End Try

        ' LoadHardwareProperty reloads only after a successful delete.
        LoadHardwareProperty()
    End Sub

#Region "Image Duplicate"


    Public Function GetTotalVolumes(ByVal Path As String) As Integer
        Dim TotalVolumes As Integer = 0
        ' Counts files directly in the folder whose names end in exactly ".vhd". Subfolders are
        ' not searched, and the comparison is case-sensitive, so ".VHD" is not counted.
        For Each sFile In Directory.GetFiles(Path)
            If sFile.Remove(0, Len(sFile) - 4) = ".vhd" Then
                TotalVolumes += 1
            End If
        Next sFile
        Return TotalVolumes
    End Function

    'Adds the volumes and their corresponding drive letters to the list
    Public Sub GetListOfVolumes(ByVal RestorePointVolumeList As List(Of VolumesList), ByVal Device As Integer, ByVal User As Integer, ByVal RestorePoint As Integer)
        Dim Catalog As String
        Dim VhdName As String
        Dim _VolumesList As New VolumesList
        ' For each ".txt" file in the restore point's folder, the volume name is the full path
        ' minus its extension and minus the catalog path plus one separator. For example, catalog
        ' "E:\Cat" and file "E:\Cat\Vol1.txt" give "Vol1", which assumes the files sit directly
        ' under the catalog path. The drive letter then comes from GetVolumDriveLetter.
        For Each sFile In Directory.GetFiles(RestorePoints.Devices(Device).UserID(User).UserRestorePoints(RestorePoint).Path)
            If sFile.Remove(0, Len(sFile) - 4) = ".txt" Then
                _VolumesList.Text = sFile
                'Remove Path and Get The Volume Name
                Catalog = RestorePoints.Devices(Device).UserID(User).UserRestorePoints(RestorePoint).CatalogPath
                VhdName = sFile.Remove(Len(sFile) - 4, 4)
                VhdName = VhdName.Remove(0, Len(Catalog) + 1)
                'Now Go and To Get Drive Letter
                _VolumesList.DriveLetter = GetVolumDriveLetter(Catalog, VhdName)
                RestorePointVolumeList.Add(_VolumesList)
            End If
        Next sFile
    End Sub

    Public Sub ReArrageListByDriveLetter(ByVal RestorePointVolumeList As List(Of VolumesList), ByVal Device As Integer, ByVal User As Integer, ByVal RestorePoint As Integer)
        Dim DriveLetters() As String, i As Integer
        Dim _VolumesList As New VolumesList
        Dim AllVolumesList As List(Of VolumesList) = New List(Of VolumesList)
        ' Builds the new order by walking the letters C to Z and taking the first entry with each
        ' letter, so D, C, F becomes C, D, F. Entries with a letter outside C to Z are not carried
        ' over, and a second entry with an already taken letter is left out.
        DriveLetters = "C,D,E,F,G,H,I,J,K,L,M,N,O,P,Q,R,S,T,U,V,W,X,Y,Z".Split(",")
        AllVolumesList.Clear()
        For i = 1 To DriveLetters.Length
            For Each _VolumesList In RestorePointVolumeList
                If DriveLetters(i - 1) = _VolumesList.DriveLetter Then
                    AllVolumesList.Add(_VolumesList)
                    Exit For
                End If
            Next _VolumesList
        Next i
        ' The caller's list object is cleared and refilled in place, so the caller sees the new
        ' order without a return value.
        RestorePointVolumeList.Clear()
        For Each _VolumesList In AllVolumesList
            RestorePointVolumeList.Add(_VolumesList)
        Next _VolumesList

    End Sub


    Public Function GetVolumDriveLetter(ByVal Path As String, ByVal VhdFile As String) As String
        Dim sourceDriveLetterArray(26) As Char

        ' Get_VhdFileSourceVolume is given the buffer's first element. Only that first character
        ' is returned, converted to a String.
        Get_VhdFileSourceVolume(Path, VhdFile, sourceDriveLetterArray(0))
        Return sourceDriveLetterArray(0)
    End Function


    Public Function GetTotalSnapFiles(ByVal Snap As String, ByVal MountPoint As String) As Integer
        Dim SnapFileName As String
        Dim TotalSnp As Integer = 0
        For Each sFile In Directory.GetFiles(Snap)
            ' Counts snapshot files for one volume. The name, after dropping the folder and one
            ' separator, must start with MountPoint and must not be exactly MountPoint & ".snp".
            ' With MountPoint "C", "C-2010-08-01 12-49-51.snp" counts, while "C.snp" and
            ' "D-2010-08-01 12-49-51.snp" do not.
            If sFile.Remove(0, Len(sFile) - 4) = ".snp" Then
                SnapFileName = sFile.Remove(0, Len(Snap) + 1)
                If SnapFileName.Substring(0, Len(MountPoint)) = MountPoint AndAlso MountPoint + ".snp" <> SnapFileName Then
                    TotalSnp += 1
                End If
            End If
        Next sFile
        Return TotalSnp
    End Function

    'Format  C-2010-08-01 12-49-51.snp 
    Public Sub GetListOfAllSnapFilesPerVolume(ByVal TextFile As String, ByVal Device As Integer, ByVal UserId As Integer, ByVal RestorePoint As Integer, ByVal Volume As Integer)
        Dim TotalSnap As Integer = 0
    End Sub

    Public Sub AddRestorePointToMonthCalander(ByVal RestorePoint As String)
        Dim Dates As Date
        Dim _RestorePoint As New RestorePoint
        _RestorePoint.ImageFile = RestorePoint
        ' The restore point's date comes from the file's last write time, not from its name.
        ' ImageDate keeps only the day, so the calendar bolds that day. ImageTime holds display
        ' text in the same format as the date helpers above.
        _RestorePoint.ImageDate = System.IO.File.GetLastWriteTime(RestorePoint).Date
        Dates = System.IO.File.GetLastWriteTime(RestorePoint)
        _RestorePoint.ImageTime = Dates.ToString("M") & Dates.ToString(", yyyy ") & Dates.ToShortTimeString

        ' Each call bolds the day and appends an entry, so adding the same file twice lists it
        ' twice.
        MainForm.MonthCalendarRestorePoints.AddBoldedDate(_RestorePoint.ImageDate)
        RestorePointsList.Add(_RestorePoint)
    End Sub


    Public Sub ListAllAvalible_RestorePoints()
        Dim _RestorePoints As New RestorePoint
        Dim MonthlyCalander As New DateTimePicker
        Dim ListOfYear As New ListOfYears
    End Sub

    Public Function IsCurrentYearListed(ByVal CurrentYear As Integer) As String
        Dim _ListOfYear As New ListOfYears
        ' Returns the string "Yes" or "No" rather than a Boolean, and records the year on a miss.
        ' A first call for 2010 returns "No", and later calls for 2010 return "Yes".
        For Each _ListOfYear In RestoreYearsList
            If _ListOfYear.Year = CurrentYear Then
                Return "Yes"
            End If
        Next _ListOfYear
        _ListOfYear.Year = CurrentYear
        RestoreYearsList.Add(_ListOfYear)
        Return "No"
    End Function


#End Region

End Module
