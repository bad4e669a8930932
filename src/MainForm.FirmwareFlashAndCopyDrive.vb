' Upgrades a device's firmware from an Intel HEX text file, and fills and checks the drive buttons
' and slots of the copy-drive panel. ProcessFlashFileDD4 reads the file twice. The first pass
' checks every record with CheckRecoredIntegrity, which also counts segment records into the
' shared MyHexRecord. After EraseFlashMemory, the second pass decodes records into a 64 KB buffer,
' and ProgramRecord sends that buffer in 512-byte blocks when a later segment starts or the last
' record arrives. On the copy panel, each button's Tag (a device index) and image Tag (the drive
' kind) decide which slot may take a dragged drive.
#Region " Imports "

Imports jalsaRen.EzSolution.Logger
Imports jalsaRen.EzSolution.FileManagement
Imports jalsaRen.EzSolution.AppResources
Imports System.Runtime.InteropServices
Imports System.Xml.XPath
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinToolTip
Imports System.Drawing

#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Const & Enums "
    ''' <summary>
    ''' Set as the image Tag of system-disk buttons, so the drag code can refuse them as a
    ''' destination.
    ''' </summary>
    Private Const SYSTEM_DRIVE_TAG As String = "SystemDrive"
    ''' <summary>
    ''' Set as the image Tag of the destination slot when it holds a ZBackup device, so that image
    ''' is never copied into a slot.
    ''' </summary>
    Private Const EzSolution_DRIVE_TAG As String = "EzSolutions"
    Private Const NO_VOLUMES_ON_DISK As String = "No volumes on this drive."
#End Region

#Region " Form Controls "

#End Region

#Region " Form Methods "

    ''' <summary>
    ''' Returns -1 if a record is bad or the erase fails. Otherwise it returns the first nonzero
    ''' programming status, the status of the final command, or 0 when the file ends without a Last
    ''' Record.
    ''' </summary>
    Public Function ProcessFlashFileDD4(ByVal Device As Byte, ByVal flashname As String) As Integer
        Dim MyValue As Long
        Dim Buffer() As Byte
        Dim FlashData(160) As Byte
        Dim OneLine As String
        Dim ContinueUpgrade As Boolean
        Dim myRetVal As Integer
        Dim input As System.IO.StreamReader
        Dim HexBuffer(65536) As Byte
        Dim SectorBuffer(16) As Byte
        Dim InputRecord As String
        Dim continueUpgrade2 As Boolean = True
        Dim LineCount As Long

        ContinueUpgrade = True
        continueUpgrade2 = True


        ' Reset because CheckRecoredIntegrity adds one for each New Segment record during the
        ' first pass.
        MyHexRecord.TotalSegments = 0
        input = System.IO.File.OpenText(flashname)

        ' The first pass stops at the first bad record, so nothing is erased unless the whole file
        ' checks out.
        While (Not input.Peek() = -1) And continueUpgrade2
            InputRecord = input.ReadLine()
            If (CheckRecoredIntegrity(InputRecord) = False) Then
                WriteToLog("Frimware upgrade error - Invalid Record")
                continueUpgrade2 = False
            End If
            LineCount += 1
        End While
        input.Close()

        If Not continueUpgrade2 Then
            Return -1
        End If

        If EraseFlashMemory(Device) <> 0 Then
            Return -1
        End If

        Me.UltraProgressScreen.Value = 100
        Application.DoEvents()
        Me.LabelProgressScreeenFooter.Text = "Programming Flash Memory...."
        ' One segment is 128 blocks of 512 bytes, which fills the 65536-byte HexBuffer. Two
        ' segments give 256 blocks for the progress percentage. A file without segment records
        ' holds one segment, the first, at address 0.
        MyHexRecord.TotalSectors = Math.Max(MyHexRecord.TotalSegments, 1) * 128
        input = System.IO.File.OpenText(flashname)
        ' A file without segment records starts in segment 1, so the serial patch and the progress
        ' math apply. With segments it starts at 0, and the first New Segment record raises it to
        ' 1 without programming anything.
        MyHexRecord.Segment = If(MyHexRecord.TotalSegments = 0, 1, 0)
        MyHexRecord.LiniarAddress = 0
        LineCount = 0

        While (Not input.Peek() = -1) And continueUpgrade2
            OneLine = input.ReadLine()
            LineCount += 1
            ' Buffer holds one value from 0 to 15 for each hex digit after the colon. For example,
            ' ":00000001FF" gives 10 entries.
            ReDim Buffer(OneLine.Length - 2)
            For MyValue = 1 To OneLine.Length - 1
                Buffer(MyValue - 1) = GetHexData(Asc(OneLine.Substring(MyValue, 1)))
            Next MyValue
            MyHexRecord.Colon = CChar(OneLine.Substring(0, 1))
            ' The digits are read as size (2), offset (4) and type (2) from the front, and
            ' checksum (2) from the end.
            MyHexRecord.Size = (Buffer(0) * 16) + Buffer(1)
            MyHexRecord.offset = (Buffer(2) * 4096) + (Buffer(3) * 256) + (Buffer(4) * 16) + Buffer(5)
            MyHexRecord.Checksum = (Buffer(Buffer.Length - 2) * 16) + Buffer(Buffer.Length - 1)
            MyHexRecord.Type = GetRecordType(CByte((Buffer(6) * 16) + Buffer(7)))
            Select Case MyHexRecord.Type
                Case "Standard"
                    ' Each data byte is two digits starting at index 8. A record with offset 0100
                    ' and size 10 hex fills HexBuffer(256) through HexBuffer(271).
                    For MyValue = 0 To Math.Round(MyHexRecord.Size - 1)
                        HexBuffer(MyHexRecord.offset + MyValue) = CByte((Buffer(8 + (MyValue * 2)) * 16) + Buffer(8 + (MyValue * 2) + 1))
                    Next MyValue
                    ' A data record at offset 80 in the first segment has 7 bytes overwritten with
                    ' the device serial number. The serial is read as 14 hex digits, so it needs
                    ' at least 14 characters, and they must be 0-9 or A-F for GetHexData.
                    If (MyHexRecord.offset = 80 And MyHexRecord.Segment = 1) Then
                        Dim SerialNumber As String
                        SerialNumber = mySysInfo.Devices(Device).DupliInfo.Serial_Number
                        HexBuffer(MyHexRecord.offset + 0) = GetHexData(Asc(SerialNumber.Substring(0, 1))) * 16 + GetHexData(Asc(SerialNumber.Substring(1, 1)))
                        HexBuffer(MyHexRecord.offset + 1) = GetHexData(Asc(SerialNumber.Substring(2, 1))) * 16 + GetHexData(Asc(SerialNumber.Substring(3, 1)))
                        HexBuffer(MyHexRecord.offset + 2) = GetHexData(Asc(SerialNumber.Substring(4, 1))) * 16 + GetHexData(Asc(SerialNumber.Substring(5, 1)))
                        HexBuffer(MyHexRecord.offset + 3) = GetHexData(Asc(SerialNumber.Substring(6, 1))) * 16 + GetHexData(Asc(SerialNumber.Substring(7, 1)))
                        HexBuffer(MyHexRecord.offset + 4) = GetHexData(Asc(SerialNumber.Substring(8, 1))) * 16 + GetHexData(Asc(SerialNumber.Substring(9, 1)))
                        HexBuffer(MyHexRecord.offset + 5) = GetHexData(Asc(SerialNumber.Substring(10, 1))) * 16 + GetHexData(Asc(SerialNumber.Substring(11, 1)))
                        HexBuffer(MyHexRecord.offset + 6) = GetHexData(Asc(SerialNumber.Substring(12, 1))) * 16 + GetHexData(Asc(SerialNumber.Substring(13, 1)))
                    End If
                Case "Last Record"
                    ' The current segment is flushed first, and only if that succeeds is command 1
                    ' sent. The result of command 1 becomes the return value.
                    myRetVal = ProgramRecord(Device, HexBuffer, 128)
                    input.Close()
                    If (myRetVal <> 0) Then Return myRetVal
                    myRetVal = ProcessDD4SerialCommand(Device, 1, 1, HexBuffer)
                    Return myRetVal
                Case "New Segment"
                    ' A buffer is flushed only after a segment has started, so the New Segment
                    ' record that comes first programs nothing.
                    If (MyHexRecord.Segment > 0) Then
                        myRetVal = ProgramRecord(Device, HexBuffer, 128)
                        If (myRetVal <> 0) Then
                            input.Close()
                            Return myRetVal
                        End If
                    End If
                    MyHexRecord.Segment += 1
                    ' The two data bytes become the upper 16 bits of the address. Data 0001 gives
                    ' 1 * 65536 = 65536.
                    MyHexRecord.LiniarAddress = (Buffer(8) * 268435456) + (Buffer(9) * 16777216) + (Buffer(10) * 1048576) + (Buffer(11) * 65536)
                    ' Fills the buffer with FF, so any address the next segment leaves unwritten
                    ' is sent as FF.
                    ClearDataBuffer(HexBuffer)

            End Select
        End While

        input.Close()
        Return 0

    End Function

    ''' <summary>
    ''' Besides returning the result, it writes Checksum and Type into MyHexRecord and increments
    ''' TotalSegments for each New Segment record.
    ''' </summary>
    Public Function CheckRecoredIntegrity(ByVal Record As String) As Boolean
        Dim MyValue As Integer, I As Double, myChkSum As Short
        ' Eleven characters is the shortest record: colon, 2 size, 4 offset, 2 type and 2 checksum
        ' digits.
        If (Record Is Nothing) OrElse (Record.Length < 11) Then
            Return False
        End If
        For MyValue = 1 To Record.Length - 1
            ' Only uppercase hex digits pass. The first character, the colon, is not checked.
            If ("0123456789ABCDEF".IndexOf(Record.Chars(MyValue)) < 0) Then
                Return False
            End If
        Next MyValue
        Dim Buffer(Record.Length - 2) As Byte

        For MyValue = 1 To Record.Length - 1
            Buffer(MyValue - 1) = GetHexData(Asc(Record.Substring(MyValue, 1)))
        Next MyValue

        Dim RecordSize As Integer = (CInt(Buffer(0)) * 16) + Buffer(1)
        Dim RecordOffset As Integer = (CInt(Buffer(2)) * 4096) + (CInt(Buffer(3)) * 256) + (CInt(Buffer(4)) * 16) + Buffer(5)
        ' The length must match the declared size. A size of 10 hex (16 bytes) requires 11 + 32 =
        ' 43 characters.
        If (Record.Length <> 11 + (RecordSize * 2)) Then
            Return False
        End If

        MyHexRecord.Checksum = (Buffer(Buffer.Length - 2) * 16) + Buffer(Buffer.Length - 1)
        MyHexRecord.Type = GetRecordType(CByte((Buffer(6) * 16) + Buffer(7)))
        ' Keeps data writes inside HexBuffer during the second pass.
        If (MyHexRecord.Type = "Standard") AndAlso (RecordOffset + RecordSize > 65536) Then
            Return False
        End If
        ' The second pass reads four data digits from a New Segment record, so at least two data
        ' bytes are required.
        If (MyHexRecord.Type = "New Segment") AndAlso (RecordSize < 2) Then
            Return False
        End If
        If (MyHexRecord.Type = "New Segment") Then
            MyHexRecord.TotalSegments += 1
        End If
        myChkSum = 0
        ' Sums every byte except the checksum byte, taking two digits at a time.
        For I = 1 To (Buffer.Length - 2) / 2
            myChkSum += ((Buffer(Math.Round(((I - 1) * 2))) * 16) + Buffer(Math.Round(((I - 1) * 2) + 1)))
        Next I
        myChkSum = myChkSum And &HFF
        ' Two's complement of the low byte. For ":00000001FF" the sum is 1, Not 1 + 1 is -1, and
        ' -1 And FF is FF, which matches.
        myChkSum = (Not (myChkSum)) + 1
        myChkSum = myChkSum And &HFF
        If (myChkSum <> MyHexRecord.Checksum) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sends command 2, subcommand 1, with a zeroed 1025-byte buffer. No return type is declared,
    ''' so the status comes back as Object and the caller compares it with 0.
    ''' </summary>
    Private Function EraseFlashMemory(ByVal Device As Byte)
        Dim Buffer(1024) As Byte

        Me.LabelProgressScreeenFooter.Text = "Erasing Flash Memory...."
        Application.DoEvents()
        Return ProcessDD4SerialCommand(Device, 2, 1, Buffer)
    End Function

    ''' <summary>
    ''' Turns one ASCII hex digit into its value. 'A' (65) - 55 = 10, and '7' (55) - 48 = 7. Only
    ''' 0-9 and A-F give values from 0 to 15.
    ''' </summary>
    Private Function GetHexData(ByVal HighByte As Byte) As Byte
        Dim myValue As Byte

        If (HighByte > &H39) Then
            myValue = HighByte - 55
        Else
            myValue = HighByte - 48
        End If
        Return myValue

    End Function

    ''' <summary>
    ''' These are the Intel HEX types 00 (data), 01 (end of file) and 04 (extended linear address).
    ''' Any other type maps to "", and ProcessFlashFileDD4 has no case for it, so such records are
    ''' skipped.
    ''' </summary>
    Public Function GetRecordType(ByVal Type As Byte) As String

        Select Case Type
            Case &H0
                Return "Standard"
            Case &H1
                Return "Last Record"
            Case &H4
                Return "New Segment"
            Case Else
                Return ""
        End Select

    End Function

    Private Sub ClearDataBuffer(ByRef Buffer() As Byte)
        Dim I As Integer

        For I = 1 To Buffer.Length
            Buffer(I - 1) = &HFF
        Next
    End Sub

    ''' <summary>
    ''' Block i is bytes i*512 through i*512+511 of Buffer, so 128 blocks cover bytes 0 through
    ''' 65535. The loop has no Return after it, so success returns the Integer default of 0.
    ''' </summary>
    Private Function ProgramRecord(ByVal Device As Byte, ByVal Buffer() As Byte, ByVal Blocks As Integer) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim Status As Integer
        ' Holds 513 bytes. The copy loop fills only the first 512, so the last byte stays 0.
        Dim MyBuffer(512) As Byte

        For i = 0 To Blocks - 1
            For j = 1 To 512
                MyBuffer(j - 1) = Buffer((i * 512) + j - 1)
            Next j

            Status = ProcessDD4SerialCommand(Device, HOST_COMMAND.UtilityFlashUpdate, 2, MyBuffer)
            ' Advances by 512 for every block sent, whatever the status.
            MyHexRecord.LiniarAddress += 512
            If (Status = 0) Then
                ' Progress counts across segments. With 2 segments, TotalSectors is 256, so block
                ' 64 of segment 2 shows (128 + 64) * 100 / 256 = 75.
                Me.UltraProgressScreen.Value = ((((MyHexRecord.Segment - 1) * 128) + i) * 100) / MyHexRecord.TotalSectors
                Application.DoEvents()
            Else
                Return Status
            End If
        Next i

    End Function

    ''' <summary>
    ''' Adds the first 512 bytes as 256 little-endian words, so bytes 01 02 give 0201 hex. Only the
    ''' low 16 bits are kept, so FFFF + 0002 becomes 0001.
    ''' </summary>
    Private Function GetFlashDataCheckSumValue(ByVal Buffer() As Byte) As Long
        Dim MyValue As Long
        Dim I As Integer

        MyValue = 0
        For I = 0 To 255
            Dim HiValue As Integer = Buffer((I * 2) + 1)
            Dim LowValue As Integer = Buffer(I * 2)
            Dim WordValue As Integer = (HiValue * 256) + LowValue
            MyValue += WordValue
            MyValue = MyValue And &HFFFF
        Next I
        Return MyValue

    End Function

#End Region

    ''' <summary>
    ''' Reports on the device stored in ActiveDupliDisk, which DupliDisk_MouseClick sets.
    ''' </summary>
    Public Sub DisplayFinalUpgradeStatus(ByVal Status As Integer)
        Dim DupliDisk As Byte

        DupliDisk = CByte(ActiveDupliDisk)
        If (Status = 0) Then
            WriteToLog("Successfully completed firmware upgrade at " & Now)
            ' The serial port protocol asks only for a power cycle, and every other protocol offers a
            ' full system shutdown.
            If (mySysInfo.Devices(DupliDisk).DD4TransferProtocol = DD4ProtocolTransfer.Serial_Port) Then
                EzbMsgBox("Plesae trun the power off/on to your " & mySysInfo.Devices(DupliDisk).DupliInfo.ProductType & " in order for the firmware upgrade to take effect.", MessageBoxButtons.OK, "Firmware Upgrade Completed Successfully")
            Else
                Dim MyVal As frmEzbMsgBox.EzbMsgBoxResult
                MyVal = EzbMsgBox("Your system must be shut down completely" & vbCrLf & "in order for the firmware upgrade to take effect." & vbCrLf & "Shut down now?", MessageBoxButtons.YesNo, "Firmware Upgrade Completed Successfully")
                If (MyVal = frmEzbMsgBox.EzbMsgBoxResult.Yes) Then
                    WriteToLog("Requested system shutdown after firmware upgrade at " & Now)
                    EzbMsgBox("Please close all open applications" & vbCrLf & "and click OK.", MessageBoxButtons.OK, "Firmware Upgrade")
                    ' A return value of 1 is treated as a failed shutdown, and the user is asked
                    ' to shut down by hand.
                    If (EzImage.ShutdownSystem(0, False, False) = 1) Then
                        WriteToLog("System Shutdown failed at " & Now)
                        EzbMsgBox("Automatic shutdown failed. Please shut down your computer manually.", MessageBoxButtons.OK, "Firmware Upgrade")
                    End If
                End If
            End If
        Else
            ' The error branch logs the status twice and shows two message boxes.
            WriteToLog("There was an error (" & Status & ") upgrading firmware at " & Now)
            EzbMsgBox("Error (" & Status & ") upgrading firmware", MessageBoxButtons.OK)
            WriteToLog("There was an error upgrading firmware: " & Status)
            EzbMsgBox("Error upgrading firmware: " & Status & vbCrLf & "Please contact SOLROTIA for Technical Support.", MessageBoxButtons.OK, "Firmware Upgrade")
        End If
    End Sub

#Region " Form Controls: Buttons "

#Region " Navigation Button Procedures "

    Private Sub LoadPanelByName(ByVal panelName As String)
    End Sub

    Private Sub DisableNavButton(ByVal button As NavButtons)
    End Sub

    Private Sub EnableNavButton(ByVal button As NavButtons)
    End Sub

    Private Sub FocusNavButton(ByVal button As NavButtons)
    End Sub

    Private Sub SetNavButtonToolTip(ByVal button As NavButtons, ByVal text As String)
    End Sub

#End Region

    Private Sub SetExplorerBar(ByVal enabled As Boolean)
    End Sub

    Private Sub SetCurrentScreen(ByRef panel As Panel)
    End Sub

    Private Sub DisplayPopup(ByRef ctrl As Control)
    End Sub

    Private Sub ClosePopup()
    End Sub

    Public Sub SetToolTip(ByRef ctrl As Control, ByVal text As String)
        Me.ToolTipManager.SetUltraToolTip(ctrl, New UltraToolTipInfo(text, ToolTipImage.Info, Nothing, DefaultableBoolean.True))
    End Sub

#End Region

#Region " Panel Copy Drive "

#Region " Members "

#End Region

#Region " Panel Copy Drive Properties "

#End Region

#Region " Panel Copy Drive Methods "

    ''' <summary>
    ''' The drive buttons are built before the panel is shown.
    ''' </summary>
    Public Sub LoadPanelCopyDrive()
        PanelCopyDrive_LoadFixedDrives()
        ViewPanel(PanelCopyDrive)
        SetArrows("True", "False", "False", "Disk Copy")
    End Sub

    ''' <summary>
    ''' Empties both slots and the drive list before rebuilding it from mySysInfo.Devices, which is
    ''' indexed from 0.
    ''' </summary>
    Private Sub PanelCopyDrive_LoadFixedDrives()
        Dim DupliDiskIndex As Integer

        pnlDiskDrives.Controls.Clear()
        btnSourceDisk.Appearance.Image = Nothing
        btnSourceDisk.Text = String.Empty
        btnDestinationDisk.Appearance.Image = Nothing
        btnDestinationDisk.Text = String.Empty

        ' The first loop adds only the first system disk, so it leads the list. Other disks marked
        ' as system disks are excluded by the second loop and never shown.
        For DupliDiskIndex = 1 To mySysInfo.TotalDevices
            If (mySysInfo.Devices(DupliDiskIndex - 1).SystemDisk = "YES") Then
                AddDiskDriveButton(DupliDiskIndex - 1)
                Exit For
            End If
        Next DupliDiskIndex

        For DupliDiskIndex = 1 To mySysInfo.TotalDevices
            If (mySysInfo.Devices(DupliDiskIndex - 1).SystemDisk <> "YES") Then
                AddDiskDriveButton(DupliDiskIndex - 1)
            End If
        Next DupliDiskIndex
    End Sub

    ''' <summary>
    ''' Each button starts from a clone of the source slot's appearance, so changing its image does
    ''' not alter the slot.
    ''' </summary>
    Private Sub AddDiskDriveButton(ByVal Index As Integer)
        Dim btn As New UltraButton
        Dim Msg As String
        Dim ex As Exception

        Try
            btn.Appearance = btnSourceDisk.Appearance.Clone
            btn.AcceptsFocus = False
            btn.Cursor = Cursors.Hand
            If (mySysInfo.Devices(Index).SystemDisk = "YES") Then
                btn.Appearance.Image = AppResources.Images.SystemDrive
                ' Each image gets a non-Nothing Tag, because the mouse handlers call Tag.Equals on
                ' it.
                btn.Appearance.Image.Tag = SYSTEM_DRIVE_TAG
                btn.ImageSize = AppResources.Images.SystemDrive.Size
            ElseIf (mySysInfo.Devices(Index).ZBackup = "YES") Then
                btnDestinationDisk.Appearance.Image = My.Resources.EzSolution_Front1
                btnDestinationDisk.Appearance.Image.Tag = EzSolution_DRIVE_TAG
                btnDestinationDisk.Text &= mySysInfo.Devices(Index).productid
                btnDestinationDisk.Tag = Index

                Exit Sub
            Else
                btn.Appearance.Image = AppResources.Images.DiskDrive
                btn.Appearance.Image.Tag = String.Empty
                btn.ImageSize = AppResources.Images.DiskDrive.Size
            End If

            btn.UseOsThemes = DefaultableBoolean.False
            btn.ButtonStyle = UIElementButtonStyle.WindowsVista
            ' With a drive letter, the text has two lines: the letter, then the product id.
            If (mySysInfo.Devices(Index).DriveLatter <> "") Then
                btn.Text = " (" & mySysInfo.Devices(Index).DriveLatter & ")" & vbCrLf
            End If

            btn.Text &= mySysInfo.Devices(Index).productid
            btn.Size = New Size(100, 100)
            ' The device index in Tag is copied into a slot on drop and compared by
            ' PanelCopyDrive_AreSameDrivesSelected.
            btn.Tag = Index

            AddHandler btn.MouseDown, AddressOf DiskDrives_MouseDown
            AddHandler btn.MouseEnter, AddressOf DiskDrives_MouseEnter
            AddHandler btn.MouseLeave, AddressOf DiskDrives_MouseLeave

            Msg = FormatVolumeLetters(Index)
            SetToolTip(btn, Msg)

            pnlDiskDrives.Controls.Add(btn)
        Catch ex
            WriteToLog("Error adding button for disk drive: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Lists the letters of the disk's volumes. Bytes 'C' and 'D' give "Volume(s): C:, D:", and no
    ''' letters gives NO_VOLUMES_ON_DISK.
    ''' </summary>
    Private Function FormatVolumeLetters(ByVal Index As Byte) As String
        Dim Ret As String = String.Empty
        Dim VolumeLetters() As Byte
        Dim Idx As Integer

        ReDim VolumeLetters(32)
        ' Passing the first element by reference lets the native call fill the 33-byte array. Each
        ' nonzero byte is read as a letter.
        EzImage.GetDiskDriveLetters(mySysInfo.Devices(Index).OsIndex, VolumeLetters(0))

        For Idx = 1 To VolumeLetters.Length
            If (VolumeLetters(Idx - 1) <> 0) Then
                Ret &= Convert.ToChar(VolumeLetters(Idx - 1)) & ":, "
            End If
        Next Idx

        If (Ret = String.Empty) Then
            Return NO_VOLUMES_ON_DISK
        Else
            'Remove the comma after the last drive volume
            Ret = "Volume(s): " + Ret.Remove(Ret.Length - 2)
            Return Ret
        End If
    End Function

    Private Sub HighlightButtonControlBorder(ByRef button As UltraButton)
        button.Appearance.BorderColor = AppResources.Colors.BrightGreen
        button.Appearance.BorderColor2 = AppResources.Colors.BrightGreen
    End Sub

    Private Sub HotTrackDupliDiskControlBorder(ByRef DupliDisk As PictureBox)
        DupliDisk.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub ResetDupliDiskControlBorder(ByRef DupliDisk As PictureBox)
        ' A border change remakes the window, which reports a leave while the pointer is still over it.
        If DupliDisk.ClientRectangle.Contains(DupliDisk.PointToClient(Control.MousePosition)) Then Return
        DupliDisk.BorderStyle = BorderStyle.None
    End Sub

    ''' <summary>
    ''' The third SetArrows argument becomes "True" only when both slots hold a drive and the drives
    ''' differ.
    ''' </summary>
    Private Sub PanelCopyDrive_ValidateForm()
        If (btnSourceDisk.Text = String.Empty) OrElse _
            (btnDestinationDisk.Text = String.Empty) OrElse _
            (PanelCopyDrive_AreSameDrivesSelected() = True) Then
            SetArrows("True", "False", "False", "Duplicate Drives")
        Else
            SetArrows("True", "False", "True", "Duplicate Drives")
        End If

    End Sub

    ''' <summary>
    ''' Compares the device indexes stored in the two slots' Tags.
    ''' </summary>
    Private Function PanelCopyDrive_AreSameDrivesSelected() As Boolean
        If (btnSourceDisk.Tag = btnDestinationDisk.Tag) Then
            Return True
        Else
            Return False
        End If
    End Function


    Private Sub PanelCopyDrive_Back()
    End Sub

    Private Sub PanelCopyDrive_Forward()

    End Sub

#End Region

#Region " Panel Copy Drive Events "

    ''' <summary>
    ''' Borders are highlighted only while DragControl runs and are cleared once it returns.
    ''' </summary>
    Private Sub DiskDrives_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            Dim DiskButton As UltraButton = CType(sender, Infragistics.Win.Misc.UltraButton)
            HighlightButtonControlBorder(DiskButton)
            ' The destination is highlighted only for drives it accepts. A system disk may go only
            ' to the source slot.
            If (Not (DiskButton.Appearance.Image.Tag.Equals(SYSTEM_DRIVE_TAG))) Then
                HighlightButtonControlBorder(btnDestinationDisk)
            End If
            DragControl(DiskButton)

            ResetButtonControlBorder(DiskButton)
            ResetButtonControlBorder(btnSourceDisk)
            ResetButtonControlBorder(btnDestinationDisk)
        End If
    End Sub

    ''' <summary>
    ''' A right click does nothing. The PictureBox Tag holds the device index, which becomes
    ''' ActiveDupliDisk.
    ''' </summary>
    Private Sub DupliDisk_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim pbox As PictureBox
        Dim DupliDisk As Byte

        If (e.Button() = Windows.Forms.MouseButtons.Right) Then
            Return
        End If
        pbox = CType(sender, PictureBox)
        ActiveDupliDisk = CType(pbox.Tag, Integer)
        DupliDisk = CType(ActiveDupliDisk, Byte)

        ' The four configuration sections are marked not valid before their Load calls run for
        ' this device.
        mySysInfo.Devices(DupliDisk).DupliInfo.Configuration.RaidUnit.Valid = "NO"
        mySysInfo.Devices(DupliDisk).DupliInfo.Configuration.Buzzer.Valid = "NO"
        mySysInfo.Devices(DupliDisk).DupliInfo.Configuration.HostUnit.Valid = "NO"
        mySysInfo.Devices(DupliDisk).DupliInfo.Configuration.Channels.Valid = "NO"

        LoadArrayValues(DupliDisk)
        LoadRaidUnitValues()
        LoadBuzzerValues()
        LoadHostUnitValues()
        LoadChannelsValues()

        uxplbarNavigationBarGroup(True)
        Me.uxplbarNavigationBar.Enabled = True

        ' The rebuild check must run before the menu is enabled, because it may set
        ' RebuildIsInProgress.
        AreWeInRebuildMode(DupliDisk)
        EnableDisableMainMenu(Not mySysInfo.Devices(DupliDisk).DupliInfo.RebuildIsInProgress)

        ' During a rebuild, only the Configuration, Home and Rebuild groups are enabled, and
        ' Rebuild is selected. Otherwise the configuration panel opens.
        If mySysInfo.Devices(DupliDisk).DupliInfo.RebuildIsInProgress Then
            Me.uxplbarNavigationBar.Groups("Configuration").Enabled = True
            Me.uxplbarNavigationBar.Groups("Home").Enabled = True
            Me.uxplbarNavigationBar.Groups("Rebuild").Enabled = True
            Me.uxplbarNavigationBar.Groups("Information").Enabled = False
            Me.uxplbarNavigationBar.SelectedGroup = Me.uxplbarNavigationBar.Groups("Rebuild")
            Me.uxplbarNavigationBar.ActiveGroup = Me.uxplbarNavigationBar.Groups("Rebuild")
            ShowRebuildProgress(DupliDisk)
        Else
            Configuration.LoadConfigurationPanl()
        End If

    End Sub

    ''' <summary>
    ''' Reads the array buffer into the device's ArrayBuffer. It sets RebuildIsInProgress when
    ''' RebuildUnitStatus is 1, and never clears it here.
    ''' </summary>
    Private Sub AreWeInRebuildMode(ByVal Device As Byte)
        Dim Result As Integer
        Dim Volume As Char

        Result = SendDD4Command(Volume, Device, DD4_Commands.DD4_ReadBuffers, DD4_ReadBuffers_Sub.ArrayBuffer, mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(0))
        ' Once the flag is set, the device data is not updated again.
        If (mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = True) Then
            Exit Sub
        End If

        ' A nonzero result skips the validity test and still runs the updates. A successful read
        ' with an invalid buffer stops here.
        If (Result <> 0) Then
        Else
            If (Not (IsArrayBufferValid(Device))) Then
                Exit Sub
            End If
        End If

        UpdateGeneralArrayData(Device)
        UpdateChannelInfos(Device)
        UpdateAnySystemChange(Device)

        Select Case mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitStatus
            Case 1
                mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress = True
            Case Else
        End Select
    End Sub

    Private Sub DupliDisk_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ResetDupliDiskControlBorder(CType(sender, PictureBox))
    End Sub

    Private Sub DiskDrives_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ResetButtonControlBorder(CType(sender, Infragistics.Win.Misc.UltraButton))
    End Sub

    ''' <summary>
    ''' Handles the processing of user visuals when the mouse cursor first enters disk slot.
    ''' </summary>
    ''' <param name="sender">Button slot being entered with the mouse cursor</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks>Visuals: If a disk image that is not a system disk dropped on the destination slot
    ''' and not an EzS image is currently being dragged over a disk slot, the slot shows that disk image
    ''' (i.e. valid drop target).</remarks>
    Public Sub DiskSlots_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
                                  Handles btnSourceDisk.MouseEnter, btnDestinationDisk.MouseEnter
        Dim pbox As UltraButton
        Dim DragSource As New UltraButton
        Dim relativeCursorPosition As New Point

        pbox = CType(sender, UltraButton)

        'Determine if current control initiated a drag and drop operation
        If (IsDragAndDropOperation(DragSource, relativeCursorPosition)) Then

            'Determine if proposed drop zone 
            'System image inside a destination disk
            If ((pbox Is btnDestinationDisk) AndAlso DragSource.Appearance.Image.Tag.Equals(SYSTEM_DRIVE_TAG)) OrElse _
                    (DragSource.Appearance.Image.Tag.Equals(EzSolution_DRIVE_TAG)) Then 'EzSolution image
                'Do not highlight the proposed drop zone
                Exit Sub
            End If

            ' The slot takes on the dragged drive's image, text and device index in Tag, and the
            ' copy panel is then validated again.
            pbox.Appearance.Image = DragSource.Appearance.Image
            pbox.ImageSize = DragSource.ImageSize
            pbox.Tag = DragSource.Tag
            pbox.Text = DragSource.Text

            PanelCopyDrive_ValidateForm()

        End If
    End Sub

    Private Sub DupliDisk_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        HotTrackDupliDiskControlBorder(CType(sender, PictureBox))
    End Sub

    Private Sub DiskDrives_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        HotTrackButtonControlBorder(CType(sender, Infragistics.Win.Misc.UltraButton))
    End Sub

#End Region

#End Region

End Class
