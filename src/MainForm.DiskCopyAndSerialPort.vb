' Runs a disk-to-disk copy on a BackgroundWorker while the UI thread polls shared progress fields,
' and exchanges command blocks with a DupliDisk unit over a serial port. StartDiskCopy sets the
' progress fields in mySysInfo, starts DiskCopy and then loops on DoEvents until the worker stops,
' copying Percent and Footer into the progress screen. On the worker side,
' DiskDuplicationProgressDelegate fills those same fields, and DiskCopy_Completed reports the
' outcome. The serial part probes COM1 to COM4 with IsDupliDiskConnected. ProcessDD4SerialCommand
' sends one block built by GenerateDD4CommandBlock, waits for the expected reply size and checks
' the reply with IsStatusBuferValid before copying data back to the caller.
Imports System.Threading
Imports System.Net.Dns
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base class is disposed even if disposing the component list
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

#Region "BackgroundWorker: DiskCopy"
    ''' <summary>
    ''' The sender string chooses the entry path: "Tools Bar" asks for confirmation and returns to
    ''' the history panel on No, "Schedule" shows a notice that closes itself, and any other string
    ''' starts the copy with no prompt. The method does not return until the worker has finished.
    ''' </summary>
    Public Sub StartDiskCopy(ByVal sender As String)
        Application.DoEvents()

        Select Case sender
            Case "Tools Bar"
                Dim msgResult As DialogResult = CType(EzbMsgBox("This function will erase all data on your traget drive" & vbCrLf & "Do you like to Continue?", frmEzbMsgBox.EzbMsgBoxButtons.YesNo, "Disk Copy Process"), DialogResult)
                ' The Then branch is empty, so any answer other than No falls through and starts
                ' the copy.
                If Not (msgResult = Windows.Forms.DialogResult.No) Then

                Else
                    LoadHistoryPanel()
                    Exit Sub
                End If

            Case "Schedule"
                EzbMsgBox("Staring Image Backup", "This window closes automatically in {0} seconds...", 5, frmEzbMsgBox.EzbMsgBoxResult.OK, frmEzbMsgBox.EzbMsgBoxButtons.OK, Nothing)
        End Select

        'define progress bar subtitle
        mySysInfo.ProgressBarInfo.User = "Disk Copy"
        mySysInfo.ProgressBarInfo.Header = "Disk Copy in Progress...."
        mySysInfo.ProgressBarInfo.Footer = "Calculating Data Size...."
        SetCurrentImageStatus("InProgress")
        mySysInfo.AllowClosingForm = "NO"
        mySysInfo.ImageProcess = "InProgress"

        'starts showing progress bar screen
        StartProgressBarScreen(0)
        ' The source button's Tag holds an index into mySysInfo.Devices, and that device's OsIndex
        ' is recorded in the request.
        mySysInfo.BackupRequest.SourceOsIndex = mySysInfo.Devices(CType(btnSourceDisk.Tag, Integer)).OsIndex

        uxplbarNavigationBar.Enabled = True


        ' Timer1 is stopped before the worker starts.
        Timer1.Enabled = False

        'Starts background operation of file process
        DiskCopy.RunWorkerAsync()

        EnableDisableMainMenu(False)
        ' The UI thread stays in this loop and pumps messages with DoEvents, so the form keeps
        ' repainting while the worker's Percent and Footer are copied into the controls.
        ' RunWorkerCompleted is marshalled back to this thread through the message pump, not
        ' raised on the worker thread.
        While DiskCopy.IsBusy = True

            UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
            LabelProgressScreeenFooter.Text = mySysInfo.ProgressBarInfo.Footer
            Application.DoEvents()
        End While
        UltraProgressScreen.Value = 0
        RegisterNextSnapShotTime()
        RegisterNextImageTime()

        ' The status and closing flags set before the copy are restored here, after the wait loop,
        ' whatever result the worker returned.
        SetCurrentImageStatus("Ideal")
        mySysInfo.AllowClosingForm = "YES"
        mySysInfo.ImageProcess = "Ideal"
        EnableDisableMainMenu(True)
        LoadHistoryPanel()

    End Sub
    ''' <summary>
    ''' This runs on the worker thread. It stores the target and source indices from the button Tags
    ''' in BackupRequest, then calls DuplicateDiskData with the progress callback and a 0 to 100
    ''' range. The returned status becomes e.Result for DiskCopy_Completed.
    ''' </summary>
    Public Sub DiskCopy_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles DiskCopy.DoWork
        mySysInfo.BackupRequest.TargetIndex = btnDestinationDisk.Tag
        mySysInfo.BackupRequest.SourceIndex = btnSourceDisk.Tag

        e.Result = DuplicateDiskData(AddressOf DiskDuplicationProgressDelegate, btnSourceDisk.Tag, btnDestinationDisk.Tag, 0, 100)

    End Sub
    Private Sub DiskCopy_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DiskCopy.RunWorkerCompleted
        Application.DoEvents()

        ' An exception thrown in DoWork arrives here as e.Error; only when there is none is
        ' e.Result compared with the success status.
        If e.Error Is Nothing Then
            If e.Result = EzImageStatus.DuplicationComletedSuccesfully Then

                ' After a successful copy, the success message and history reload appear only when
                ' RefreshDisk on the target returns False. A True return shows nothing further
                ' here.
                If RefreshDisk(mySysInfo.BackupRequest.TargetIndex, False) Then

                Else
                    EzbMsgBox("Disk Copy Completed Successful", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Disk Copy Process")
                    LoadHistoryPanel()
                End If

            Else
                ' Any status other than success is passed to NotefyUserWithTypeOfError for the
                ' message.
                NotefyUserWithTypeOfError("Disk Copy", e.Result)
            End If
        Else
            EzbMsgBox("Disk Copy Failed" & vbCrLf & e.Error.Message, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Disk Copy Process")
        End If

    End Sub

#End Region

#Region "EzImage Function and Call backs"

    'Call back used to determain progress of file transfer
    Public Sub DiskDuplicationProgressDelegate(ByVal percent As Byte, ByVal Partition As Byte, ByVal totalPartitions As Byte)

        ' A totalPartitions of 0 marks the sizing phase, and any nonzero count switches the footer
        ' to copying. These fields are read by the poll loop in StartDiskCopy.
        If totalPartitions = 0 Then
            mySysInfo.ProgressBarInfo.Footer = "Calculating Data Size...."
        Else
            mySysInfo.ProgressBarInfo.Footer = "Copying Data...."
        End If
        ' The Byte percent is stored unchanged, and the UI loop assigns it directly to
        ' UltraProgressScreen.Value.
        mySysInfo.ProgressBarInfo.Percent = percent
        mySysInfo.ProgressBarInfo.totalBlocks = totalPartitions
        mySysInfo.ProgressBarInfo.partition = Partition
    End Sub

#End Region

#Region "DD4 Serial port"

    ''' <summary>
    ''' Scans COM1 through COM4 in order and stops at the first port where IsDupliDiskConnected
    ''' succeeds, leaving that port open for later commands. Nothing is scanned unless the
    ''' preference is enabled.
    ''' </summary>
    Public Sub AnyDupliDiskConnectedToSerialPort()
        Dim CommandBlock(1024) As Byte, StatusBuffer(1024) As Byte

        WriteToLog("Entering - Serial port Module")

        ' The scan only proceeds when the preference value equals "Yes" exactly.
        If GetDeviceRegistryValue("Prefernces", "Serial Ports Search") <> "Yes" Then
            WriteToLog("Serial port scanning is disabled, exiting module")
            Exit Sub
        End If

        ' The rate is 9600 only when the preference is "9600"; any other value uses the rate held
        ' in the SerialPort settings.
        If GetDeviceRegistryValue("Prefernces", "Serial Port Baud Rate") = "9600" Then
            UnitSerialPort.BaudRate = 9600
        Else
            UnitSerialPort.BaudRate = SerialPort.BaudRate
        End If

        ' The other line settings are copied from the SerialPort settings object. Parity and
        ' handshake are fixed to None, and the read buffer is 2048 bytes.
        UnitSerialPort.StopBits = CType(SerialPort.StopBits, IO.Ports.StopBits)
        UnitSerialPort.Parity = IO.Ports.Parity.None
        UnitSerialPort.DataBits = SerialPort.DataBits
        UnitSerialPort.WriteTimeout = SerialPort.WriteTimeout
        UnitSerialPort.ReadTimeout = SerialPort.ReadTimeout
        UnitSerialPort.WriteBufferSize = SerialPort.CommandSize
        UnitSerialPort.ReadBufferSize = 2048
        UnitSerialPort.Handshake = IO.Ports.Handshake.None

        Try
            For portIndex As Integer = 1 To 4

                UnitSerialPort.PortName = ("COM" & CStr(portIndex))
                If UnitSerialPort.IsOpen = False Then
                    Try
                        ' A port that cannot be opened, because it is absent or in use, jumps to
                        ' LoopCleanUp and the next name is tried.
                        UnitSerialPort.Open()
                    Catch ex As Exception
                        GoTo LoopCleanUp
                    End Try

                    ' On a match, the port name is saved to SerialPort.Port and the last entry in
                    ' mySysInfo.Devices is marked as a serial DD4 unit with 2 channels. The code
                    ' takes the unit's entry to be the one at TotalDevices - 1.
                    If IsDupliDiskConnected() Then
                        SerialPort.Port = UnitSerialPort.PortName
                        mySysInfo.Devices(mySysInfo.TotalDevices - 1).DD4Device = "YES"
                        mySysInfo.Devices(mySysInfo.TotalDevices - 1).DupliInfo.MaxChennels = 2
                        mySysInfo.Devices(mySysInfo.TotalDevices - 1).DD4TransferProtocol = DD4ProtocolTransfer.Serial_Port
                        LoadDupliDiskProperties(mySysInfo.TotalDevices - 1)
                        Exit Sub

                    Else
                        ' A port that opens but does not answer is closed, so PortName can be
                        ' changed for the next iteration.
                        UnitSerialPort.Close()
                    End If

                End If
LoopCleanUp:
            Next
        Catch ex As Exception
            ' An exception escaping the inner steps ends the whole scan; it is logged and not
            ' rethrown.
            WriteToLog("Searching for DupliDisk via serial port: " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Sends a status request, whose reply is read and ignored, and then a configuration request,
    ''' which must arrive complete, pass IsStatusBuferValid and start with the two expected
    ''' configuration bytes. Any failure or exception returns False.
    ''' </summary>
    Public Function IsDupliDiskConnected() As Boolean
        Dim CommandBlock(1024) As Byte
        Dim RiqDataSize As Integer

        Dim StatusBuffer() As Byte
        Dim FlashData() As Byte

        Dim RetryCount As Integer = 0
        Dim TestCount As Integer

        Dim temp(256) As Byte
        Dim i As Integer
        Dim ProtocolVersion As Integer

        ProtocolVersion = 17

        ReDim FlashData(512)

        Try

            WriteToLog("Scanning Port - " & UnitSerialPort.PortName)

            SerialPort.CommandTimeOut = 20
            TestCount = GenerateDD4CommandBlock(HOST_COMMAND.UtilityGetStatus, 0, CommandBlock(0))
            ' The expected reply length is little-endian in bytes 9 and 10 of the block; for
            ' example, 0 and 3 give 0 + 3 * 256 = 768.
            RiqDataSize = CommandBlock(9) + CommandBlock(10) * 256

            ' 272 bytes are sent: a 16-byte header plus a 256-byte utility area.
            UnitSerialPort.Write(CommandBlock, 0, (16 + 256))
            'Wait for response from DupliDisk
            While (UnitSerialPort.BytesToRead < RiqDataSize) And (RetryCount < SerialPort.CommandTimeOut)
                ' The loop polls every 100 ms for at most CommandTimeOut tries, so 20 tries wait
                ' about 2 seconds.
                Thread.Sleep(100)
                RetryCount = RetryCount + 1
            End While

            ' ReDim n gives n + 1 elements, so whatever has arrived fits. The status reply is
            ' drained this way without being checked.
            ReDim StatusBuffer(UnitSerialPort.BytesToRead)
            UnitSerialPort.Read(StatusBuffer, 0, UnitSerialPort.BytesToRead)
            UnitSerialPort.DiscardInBuffer()

            RetryCount = 0

            TestCount = GenerateDD4CommandBlock(HOST_COMMAND.UtilityGetConfiguration, 0, CommandBlock(0))
            RiqDataSize = CommandBlock(9) + CommandBlock(10) * 256

            UnitSerialPort.Write(CommandBlock, 0, (16 + 256))
            'Wait for response from DupliDisk
            While (UnitSerialPort.BytesToRead < RiqDataSize) And (RetryCount < SerialPort.CommandTimeOut)
                Thread.Sleep(100)
                RetryCount = RetryCount + 1
            End While
            ' A short configuration reply fails the probe at once.
            If (UnitSerialPort.BytesToRead < RiqDataSize) Then

                WriteToLog("Serail Port ->Requested Data Size - " & RiqDataSize & " Recived Data Size - " & UnitSerialPort.BytesToRead)
                Return False
            End If
            ReDim StatusBuffer(RiqDataSize)
            UnitSerialPort.Read(StatusBuffer, 0, RiqDataSize)
            If Not (IsStatusBuferValid(HOST_COMMAND.UtilityGetConfiguration, 0, StatusBuffer)) Then

                WriteToLog("Serial port -> Is Status Bufer Valid")
                Return False
            End If

            ' Reply bytes 256 to 767 become FlashData. A buffer with fewer than 768 elements
            ' throws IndexOutOfRangeException, which the Catch turns into False.
            For i = 1 To 512
                FlashData(i - 1) = StatusBuffer((256 + (i - 1)))

            Next i

            'Pre Process DupliDisk configurations

            UnitSerialPort.DiscardInBuffer()
            UnitSerialPort.DiscardOutBuffer()

            ' The first two configuration bytes must be 90 and 165; any other pair rejects the
            ' port.
            If ((FlashData(0) <> 90) Or (FlashData(1) <> 165)) Then
                WriteToLog("Serial port -> Is Configuration Bufer Valid")
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Timeouts and other port errors are logged and treated as no unit present.
            WriteToLog("Serial Port Time out: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Tries 38400, 9600 and 19200 in that order. At each rate it sends one byte of 27, waits, and
    ''' compares six characters of the reply with "login:". On success the port keeps the matched
    ''' rate; after three misses it is left at 19200.
    ''' </summary>
    Public Function GetBaudRate() As Boolean
        Dim CommandBlock(16) As Byte, responcebyte(512) As Byte

        Dim BaudRateArr(3) As Integer
        Dim loginstr, str1 As String
        Dim str2 As String
        Dim RetryCount As Integer = 0

        loginstr = "login:"
        str1 = ""

        BaudRateArr(0) = 38400
        BaudRateArr(1) = 9600
        BaudRateArr(2) = 19200

        ' CommandTimeOut is overwritten to 30 inside the loop, so each rate waits up to about 3
        ' seconds.
        SerialPort.CommandTimeOut = 10

        WriteToLog("Scanning Port - " & UnitSerialPort.PortName)

        SerialPort.CommandTimeOut = 1
        For i As Integer = 1 To CommandBlock.Length
            CommandBlock(i - 1) = 0
        Next i


        CommandBlock(0) = 27

        For i As Integer = 1 To 3
            UnitSerialPort.BaudRate = BaudRateArr(i - 1)

            UnitSerialPort.Write(CommandBlock, 0, 1)
            'Wait for response from DupliDisk

            SerialPort.CommandTimeOut = 30

            RetryCount = 0
            While (UnitSerialPort.BytesToRead < 6) And (RetryCount < SerialPort.CommandTimeOut)
                Thread.Sleep(100)
                RetryCount = RetryCount + 1
            End While

            ' responcebyte is reused across rates, so positions this read does not fill keep bytes
            ' from an earlier attempt, or zero.
            UnitSerialPort.Read(responcebyte, 0, UnitSerialPort.BytesToRead)
            str1 = ""
            str2 = ""
            ' j runs from 3 to 8, so the characters come from indices 2 to 7 of the response.
            For j As Integer = 3 To (loginstr.Length) + 2
                str1 = str1 + Chr(responcebyte(j - 1))
            Next
            UnitSerialPort.DiscardInBuffer()
            If str1 = "login:" Then
                Return True
            End If

        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns 0 on success, a DD4SerialPortErrorCodes value on timeout or a bad reply, the unit's
    ''' nonzero error byte, or 1 on any exception. UserBuffer is both the 512-byte payload for
    ''' upload commands and the place reply data is copied back to.
    ''' </summary>
    Public Function ProcessDD4SerialCommand(ByVal Device As Byte, ByVal Command As Byte, ByVal SubCommand As Byte, ByRef UserBuffer() As Byte) As Integer
        Dim CommandBlock(1024) As Byte
        Dim RiqDataSize As Integer

        Dim ProtocolVersion As Integer
        Dim StatusBuffer() As Byte
        Dim FlashData() As Byte

        Dim RetryCount As Integer = 0
        Dim TestCount As Integer

        Dim temp(256) As Byte
        Dim i As Integer
        Dim offset As Integer
        Dim BytesToBeSent As Integer

        Dim FlashDataChecksum As Long

        ProtocolVersion = 17
        ReDim FlashData(512)

        Try

            SerialPort.CommandTimeOut = 30
            TestCount = GenerateDD4CommandBlock(Command, SubCommand, CommandBlock(0))
            Select Case Command
                ' The 512 payload bytes go right after the 272-byte header and utility area. The
                ' send length is bytes 7 and 8 plus 16; for example, 0 and 3 give 784.
                Case HOST_COMMAND.UtilityUpdateHexBuffer
                    For i = 1 To 512
                        CommandBlock(272 + i - 1) = UserBuffer(i - 1)
                    Next i
                    RiqDataSize = CommandBlock(9) + CommandBlock(10) * 256
                    BytesToBeSent = CommandBlock(7) + CommandBlock(8) * 256 + 16
                    UnitSerialPort.Write(CommandBlock, 0, BytesToBeSent)
                Case HOST_COMMAND.UtilityRaidConfig
                    ' RAID configuration allows 100 tries, about 10 seconds. The sub-array type is
                    ' written at the flags member offset + 2, shifted by the 16-byte header.
                    SerialPort.CommandTimeOut = 100
                    RiqDataSize = CommandBlock(9) + CommandBlock(10) * 256
                    offset = GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtltyBufferMemberFlags)
                    CommandBlock(offset + 2 + 16) = CType(mySysInfo.Devices(Device).DupliInfo.RaidArray.SubArrayType, Byte)
                    UnitSerialPort.Write(CommandBlock, 0, (272))
                Case HOST_COMMAND.UtilityFlashUpdate
                    ' Only SubCommand 2 builds and sends a block. Other values send nothing and
                    ' leave RiqDataSize at 0.
                    Select Case SubCommand
                        Case 2 ', SDcard
                            For i = 1 To 512
                                CommandBlock(272 + i - 1) = UserBuffer(i - 1)
                            Next i
                            RiqDataSize = CommandBlock(9) + CommandBlock(10) * 256
                            SerialPort.CommandTimeOut = 200
                            'Placed check sum in command buffer
                            offset = GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtltyBufferMemberChecksum)
                            FlashDataChecksum = GetFlashDataCheckSumValue(UserBuffer)

                            ' The checksum is split into low and high bytes; for example, 4660
                            ' gives 52 and 18. A checksum above 65535 overflows the Byte
                            ' conversion and ends in the Catch, returning 1.
                            CommandBlock(offset + 2 + 16) = CType(FlashDataChecksum Mod 256, Byte)
                            CommandBlock(offset + 3 + 16) = CType(Int(FlashDataChecksum / 256), Byte)


                            offset = GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtltyBufferMemberHeader)

                            ' The linear address is written little-endian across four bytes, with
                            ' Int flooring the floating division; for example, 65536 gives 0, 0,
                            ' 1, 0.
                            CommandBlock(offset + 0 + 16) = Int((MyHexRecord.LiniarAddress) Mod 256)
                            CommandBlock(offset + 1 + 16) = Int((MyHexRecord.LiniarAddress / 256) Mod 256)
                            CommandBlock(offset + 2 + 16) = Int((MyHexRecord.LiniarAddress / (256 * 256)) Mod 256)
                            CommandBlock(offset + 3 + 16) = Int((MyHexRecord.LiniarAddress / (256 * 256 * 256)))

                            BytesToBeSent = CommandBlock(7) + CommandBlock(8) * 256 + 16
                            UnitSerialPort.Write(CommandBlock, 0, BytesToBeSent)

                    End Select
                Case Else
                    RiqDataSize = CommandBlock(9) + CommandBlock(10) * 256
                    UnitSerialPort.Write(CommandBlock, 0, (16 + 256))

            End Select
            'Wait for response from DupliDisk
            Do While ((UnitSerialPort.BytesToRead < RiqDataSize) And (RetryCount < SerialPort.CommandTimeOut))
                ' The wait uses the same 100 ms polling. While the footer shows the flash-erase
                ' text, the retry count itself is shown as progress and messages are pumped.
                Thread.Sleep(100)
                If LabelProgressScreeenFooter.Text = "Erasing Flash Memory...." Then
                    UltraProgressScreen.Value = RetryCount
                    Application.DoEvents()
                End If
                RetryCount = RetryCount + 1

            Loop

            ' A reply shorter than expected shows a message and returns CommUnicationFailed
            ' without reading.
            If (UnitSerialPort.BytesToRead < RiqDataSize) Then
                EzbMsgBox("Serail port comunication failed", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Serial Port")

                ProcessDD4SerialCommand = DD4SerialPortErrorCodes.CommUnicationFailed
                Exit Function
            End If

            ReDim StatusBuffer(RiqDataSize)
            UnitSerialPort.Read(StatusBuffer, 0, RiqDataSize)

            If Not (IsStatusBuferValid(Command, SubCommand, StatusBuffer)) Then
                ProcessDD4SerialCommand = DD4SerialPortErrorCodes.InvalidStatusBufferReceived
                Exit Function
            Else
                UnitSerialPort.DiscardInBuffer()
                offset = GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtlityBufferErrorCode)

                ' A nonzero device error byte is returned unchanged, so callers see device codes
                ' in the same Integer as the DD4SerialPortErrorCodes values.
                If StatusBuffer(offset) <> 0 Then

                    ProcessDD4SerialCommand = StatusBuffer(offset)
                    Exit Function
                Else
                    'Pre Process DupliDisk configuration
                    Select Case Command
                        Case HOST_COMMAND.UtilityFlashStatus
                            ' With SubCommand 15, the first 512 reply bytes replace UserBuffer.
                            ' For other flash-status subcommands, the step counts are read from
                            ' what the caller already put in UserBuffer.
                            If SubCommand = 15 Then
                                For i = 1 To 512
                                    UserBuffer(i - 1) = StatusBuffer(i - 1)
                                Next i
                            End If
                            offset = GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtlityBufferActionStep)
                            Dim StepCount As Long = ConvertToLong(UserBuffer, offset)

                            offset = GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtlityBufferTotalSteps)
                            Dim TotalSteps As Long = ConvertToLong(UserBuffer, offset)

                            offset = GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtlityBufferPercent)
                            ' The percent is StepCount * 100 / TotalSteps; for example, 3 of 12
                            ' gives 25. A zero total writes 0, so there is no division by zero.
                            If TotalSteps <> 0 Then
                                UserBuffer(offset) = (StepCount * 100) / (TotalSteps)
                            Else
                                UserBuffer(offset) = 0
                            End If
                            ProcessDD4SerialCommand = 0
                            Exit Function

                        Case Else
                    End Select


                    For i = 1 To 256
                        temp(i - 1) = StatusBuffer(0 + i - 1)
                    Next i
                    ' Reply data is copied back only for a 768-byte reply (three 256-byte parts).
                    ' Other sizes leave UserBuffer unchanged.
                    If (RiqDataSize = 256 + 256 + 256) Then
                        For i = 1 To 512
                            UserBuffer(i - 1) = StatusBuffer(256 + i - 1)
                        Next i
                    End If

                    ProcessDD4SerialCommand = 0
                End If
            End If

        Catch ex As Exception

            WriteToLog("Serial Port Time out: " & ex.Message)
            ' Any exception, including a port read or write timeout, returns 1.
            Return 1

        End Try

    End Function

    ''' <summary>
    ''' Checks, in order, the four fixed leading bytes, a data size of 293, a command byte of 90,
    ''' and that the echoed command and subcommand match the request. The first mismatch returns
    ''' False. Too short a buffer throws IndexOutOfRangeException into the caller's Catch.
    ''' </summary>
    Public Function IsStatusBuferValid(ByVal Command As Byte, ByVal SubCommand As Byte, ByVal Buffer() As Byte) As Boolean
        Dim DataLength As Integer
        If (Buffer(0) <> 65) Or (Buffer(1) <> 82) Or (Buffer(2) <> 67) Or (Buffer(3) <> 79) Then
            Return False
        End If

        Dim offset As Integer = GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtlityBufferdataSize)
        ' The size member is little-endian, low byte first.
        DataLength = Buffer(offset) + Buffer(offset + 1) * 256
        If DataLength <> 293 Then
            Return False
        End If

        offset = GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtlityBufferCommand)
        If Buffer(offset) <> 90 Then
            Return False
        End If

        offset = GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtlityBufferHostCommand)
        If (Buffer(offset) <> Command) Or (Buffer(offset + 1) <> SubCommand) Then
            Return False
        End If

        Return True
    End Function

#End Region
End Class
