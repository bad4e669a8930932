' Stand-in for a DupliDisk unit (RAID-1) attached to the computer by a serial cable: the device
' itself. start-serial.sh runs it on the far end of a pseudo-terminal that socat makes; it reads
' the program's command blocks from standard input and writes its replies to standard output.
'
' Usage: SerialUnit.exe [folder]   (default $DD4_DATA/serial-unit, DD4_DATA default /tmp/dd4sim)
' The folder keeps the unit's configuration (config.bin) and its flashed upgrade image (flash.bin),
' so a saved setting or an upgrade is what the unit reports the next time it is asked.
'
' A command block (stubs/native/ezimage.c GenerateDD4CommandBlock): a 16-byte header ("ARCO",
' protocol 17, command, sub command, payload length at 7..8, reply length at 9..10, a checksum at
' 11 that makes bytes 0..11 sum to 0), then the payload: the 256-byte utility block, followed by
' 512 data bytes for (5,0) and (12,2). The reply is the utility block ("ARCO", 293 at 64..65, &H5A
' at 66, the command and sub command echoed at 68..69, the error byte at 70), followed by 512 data
' bytes when the header asks for a 768-byte reply. Offsets in the utility block, the configuration
' and the array buffer are those that the device library stand-in hands out (ezimage.c).
'
' Commands: (0,0) status; (4,0) configuration; (4,2) array; (5,0) write the configuration;
' (2,1) erase the upgrade flash, which leaves the unit on its base firmware; (12,2) program 512
' bytes at the address at 80..83, checked against the word sum at 78..79; (1,1) end of programming,
' the programmed image becomes the upgrade firmware; (8,0) buzzer off; (10,n) factory defaults.

Imports System.Text

Public Module SerialUnit

    ' Unit error bytes (UtilityCommandErrorCodes in the program).
    Private Const ERR_CMD_NOT_SUPPORTED As Byte = 4
    Private Const ERR_SUBCMD_NOT_SUPPORTED As Byte = 5
    Private Const ERR_SUBCMD_INVALID As Byte = 6
    Private Const ERR_BAD_CHECKSUM As Byte = 21
    Private Const ERR_INVALID_SIG_BYTES As Byte = 22
    Private Const ERR_BAD_UPGRADE_IMAGE As Byte = 43
    Private Const ERR_INVALID_FW_IMAGE_SIZE As Byte = 44

    ' Configuration layout (ezimage.c): type text at 4, serial at 20, firmware words at 36 (base),
    ' 38 (base FPGA), 40 (upgrade), 42 (upgrade FPGA), general words from 48, startup bytes from 80,
    ' duplicator type at 114, channel blocks of 32 bytes from 160.
    Private Const CFG_SIZE As Integer = 513
    Private Const G As Integer = 48
    Private Const S As Integer = 80
    Private Const CFG_CHANNEL As Integer = 160

    Private Const UNIT_TYPE As String = "EzRaid Serial"
    Private Const UNIT_SERIAL As String = "0123456789ABCD10"
    Private Const PRODUCT As Integer = 15
    Private Const BASE_FIRMWARE As Integer = &H1204
    Private Const BASE_FPGA As Integer = &H2105
    Private ReadOnly ChannelModel() As String = {"WDC WD3200AAKS-00B3A0", "WDC WD3200AAKS-00B3A0"}
    Private ReadOnly ChannelSerial() As String = {"WD-WCAT1A100001", "WD-WCAT1A100002"}
    Private Const CHANNEL_BLOCKS As Long = 320000000000L \ 512

    Private Folder As String
    Private Config(CFG_SIZE - 1) As Byte
    Private Flash As New SortedDictionary(Of Integer, Byte())

    Public Sub Main(ByVal args() As String)
        Dim data As String = Environment.GetEnvironmentVariable("DD4_DATA")
        If String.IsNullOrEmpty(data) Then data = "/tmp/dd4sim"
        Folder = If(args.Length > 0, args(0), Path.Combine(data, "serial-unit"))
        Directory.CreateDirectory(Folder)
        LoadConfig()

        Dim input As Stream = Console.OpenStandardInput()
        Dim output As Stream = Console.OpenStandardOutput()
        Dim header(15) As Byte
        Do
            ' Find the next header: "ARCO" and a checksum that makes bytes 0..11 sum to 0.
            If Not ReadAll(input, header, 0, 16) Then Exit Do
            Do While Not IsHeader(header)
                Array.Copy(header, 1, header, 0, 15)
                If Not ReadAll(input, header, 15, 1) Then Exit Do
            Loop
            If Not IsHeader(header) Then Exit Do
            Dim payload(header(7) + header(8) * 256 - 1) As Byte
            If Not ReadAll(input, payload, 0, payload.Length) Then Exit Do

            Dim replyLength As Integer = Math.Min(header(9) + header(10) * 256, 768)
            Dim reply(Math.Max(replyLength, 256) - 1) As Byte
            Dim errorCode As Byte = Execute(header(5), header(6), payload, reply)
            FillUtility(reply, header(5), header(6), errorCode)
            Console.Error.WriteLine("serial unit: command ({0},{1}) status {2}", header(5), header(6), errorCode)
            output.Write(reply, 0, replyLength)
            output.Flush()
        Loop
    End Sub

    Private Function ReadAll(ByVal input As Stream, ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Boolean
        Do While count > 0
            Dim n As Integer = input.Read(buffer, offset, count)
            If n <= 0 Then Return False
            offset += n
            count -= n
        Loop
        Return True
    End Function

    Private Function IsHeader(ByVal header() As Byte) As Boolean
        If Encoding.ASCII.GetString(header, 0, 4) <> "ARCO" Then Return False
        Dim sum As Integer = 0
        For i As Integer = 0 To 11
            sum += header(i)
        Next
        Return (sum And &HFF) = 0
    End Function

    ' Runs one command; the payload is the utility block and, for (5,0) and (12,2), 512 data bytes
    ' from 256. Data for the host goes to reply(256..767).
    Private Function Execute(ByVal command As Byte, ByVal subCommand As Byte, ByVal payload() As Byte, ByVal reply() As Byte) As Byte
        Select Case command
            Case 0
                Return 0
            Case 1
                If subCommand <> 1 Then Return ERR_SUBCMD_NOT_SUPPORTED
                If Flash.Count = 0 Then Return ERR_BAD_UPGRADE_IMAGE
                SaveFlash()
                Dim current As Integer = GetWord(Config, 40)
                If current = 0 Then current = GetWord(Config, 36)
                PutWord(Config, 40, Math.Min(current + 1, &HFFFF))
                PutWord(Config, 42, GetWord(Config, 38))
                SaveConfig()
                Return 0
            Case 2
                If subCommand <> 1 Then Return ERR_SUBCMD_NOT_SUPPORTED
                Threading.Thread.Sleep(1500)
                Flash.Clear()
                File.Delete(Path.Combine(Folder, "flash.bin"))
                PutWord(Config, 40, 0)
                PutWord(Config, 42, 0)
                SaveConfig()
                Return 0
            Case 4
                Select Case subCommand
                    Case 0
                        Array.Copy(Config, 0, reply, 256, 512)
                    Case 2
                        FillArray(reply, 256)
                    Case Else
                        Return ERR_SUBCMD_NOT_SUPPORTED
                End Select
                Return 0
            Case 5
                If subCommand <> 0 Then Return ERR_SUBCMD_NOT_SUPPORTED
                If payload(256) <> &H5A OrElse payload(257) <> &HA5 OrElse payload(256 + 510) <> &HA5 OrElse payload(256 + 511) <> &H5A Then Return ERR_INVALID_SIG_BYTES
                ' The unit's identity and firmware words (below 48) are its own.
                Array.Copy(payload, 256 + G, Config, G, 510 - G)
                SaveConfig()
                Return 0
            Case 8
                Return 0
            Case 10
                If subCommand < 1 OrElse subCommand > 6 Then Return ERR_SUBCMD_INVALID
                RestoreDefaults(subCommand)
                SaveConfig()
                Return 0
            Case 12
                If subCommand <> 2 Then Return ERR_SUBCMD_NOT_SUPPORTED
                Dim sum As Integer = 0
                For i As Integer = 0 To 255
                    sum = (sum + payload(256 + 2 * i) + payload(257 + 2 * i) * 256) And &HFFFF
                Next
                If sum <> GetWord(payload, 78) Then Return ERR_BAD_CHECKSUM
                Dim address As Long = payload(80) + payload(81) * 256L + payload(82) * 65536L + payload(83) * 16777216L
                If address Mod 512 <> 0 OrElse address >= 16 * 1024 * 1024 Then Return ERR_INVALID_FW_IMAGE_SIZE
                Dim block(511) As Byte
                Array.Copy(payload, 256, block, 0, 512)
                Flash(CInt(address)) = block
                Return 0
        End Select
        Return ERR_CMD_NOT_SUPPORTED
    End Function

    Private Sub FillUtility(ByVal reply() As Byte, ByVal command As Byte, ByVal subCommand As Byte, ByVal errorCode As Byte)
        Encoding.ASCII.GetBytes("ARCO").CopyTo(reply, 0)
        reply(10) = command
        reply(11) = subCommand
        reply(13) = &HAA : reply(14) = &H55 : reply(15) = &HA5
        PutWord(reply, 64, 293)
        reply(66) = &H5A
        reply(68) = command
        reply(69) = subCommand
        reply(70) = errorCode
    End Sub

    ' The array buffer (ezimage.c layout) of a RAID-1 unit with two good, identical drives.
    Private Sub FillArray(ByVal b() As Byte, ByVal at As Integer)
        b(at) = &H5A : b(at + 1) = &HA5
        Dim a As Integer = at + 8
        b(a) = 1
        b(a + 1) = PRODUCT
        b(a + 2) = 2
        b(a + 5) = 1 : b(a + 6) = &HFF : b(a + 7) = &HFF
        b(a + 8) = 3
        b(a + 10) = 1 : b(a + 11) = 1
        b(a + 12) = Config(S + 19) : b(a + 13) = Config(S + 20)
        PutLong(b, at + 32, CHANNEL_BLOCKS)
        b(at + 40) = 1
        For c As Integer = 0 To 1
            Dim p As Integer = at + 64 + 96 * c
            b(p) = 1
            b(p + 1) = If(c = 0, 1, 2)
            b(p + 2) = 1
            b(p + 3) = 1
            PutLong(b, p + 8, CHANNEL_BLOCKS)
            PutSwapped(b, p + 16, ChannelModel(c), 40)
            PutSwapped(b, p + 56, ChannelSerial(c), 20)
        Next
    End Sub

    ' ATA identify text: each pair of characters is stored swapped, padded with spaces.
    Private Sub PutSwapped(ByVal b() As Byte, ByVal at As Integer, ByVal text As String, ByVal length As Integer)
        For i As Integer = 0 To length - 1
            b(at + (i Xor 1)) = CByte(Asc(If(i < text.Length, text(i), " "c)))
        Next
    End Sub

    Private Sub DefaultConfig(ByVal b() As Byte)
        Array.Clear(b, 0, b.Length)
        PutWord(b, G + 0, 1)
        PutWord(b, G + 4, 10)
        PutWord(b, G + 8, 30)
        PutWord(b, G + 12, 1)
        PutWord(b, G + 14, 5)
        PutWord(b, G + 18, 7)
        PutWord(b, G + 22, 1)
        b(G + 25) = 12 : b(G + 27) = 12
        b(S + 0) = 2
        b(S + 3) = 1 : b(S + 4) = 1
        PutWord(b, S + 10, 1)
        PutWord(b, S + 12, 100)
        PutWord(b, S + 14, 3)
        b(S + 16) = 1 : b(S + 18) = 1 : b(S + 19) = 1 : b(S + 20) = 1 : b(S + 27) = 1
        b(S + 32) = 1
        For c As Integer = 0 To 2
            Dim o As Integer = CFG_CHANNEL + 32 * c
            PutWord(b, o + 0, 1) : PutWord(b, o + 2, 30) : PutWord(b, o + 4, 10) : PutWord(b, o + 6, 5)
            PutWord(b, o + 20, 1)
        Next
    End Sub

    ' Factory defaults: 1 all settings, 2 startup, 3 buzzer, 4 RAID unit, 5 host unit, 6 logs; the
    ' byte ranges (from, to) are those the tabs load from.
    Private Sub RestoreDefaults(ByVal setting As Integer)
        Dim ranges()() As Integer = {
            New Integer() {},
            New Integer() {G, 115, CFG_CHANNEL, CFG_CHANNEL + 96},
            New Integer() {S, S + 3, S + 18, S + 19, S + 23, S + 24},
            New Integer() {G + 22, G + 28, S + 10, S + 12, S + 3, S + 5},
            New Integer() {S + 12, S + 14, S + 31, S + 32, G + 14, G + 16, G + 4, G + 6, 114, 115},
            New Integer() {S + 16, S + 18, G + 18, G + 20, S + 14, S + 16},
            New Integer() {S + 18, S + 19, S + 27, S + 28}}
        Dim def(CFG_SIZE - 1) As Byte
        DefaultConfig(def)
        For i As Integer = 0 To ranges(setting).Length - 1 Step 2
            Array.Copy(def, ranges(setting)(i), Config, ranges(setting)(i), ranges(setting)(i + 1) - ranges(setting)(i))
        Next
    End Sub

    Private Sub LoadConfig()
        Dim file As String = Path.Combine(Folder, "config.bin")
        If IO.File.Exists(file) Then
            Dim saved() As Byte = IO.File.ReadAllBytes(file)
            If saved.Length = CFG_SIZE AndAlso saved(0) = &H5A AndAlso saved(1) = &HA5 Then Config = saved
        End If
        If Config(0) <> &H5A Then DefaultConfig(Config)
        ' The identity the unit was built with.
        Config(0) = &H5A : Config(1) = &HA5 : Config(510) = &HA5 : Config(511) = &H5A
        PutWord(Config, 2, PRODUCT)
        Array.Clear(Config, 4, 32)
        Encoding.ASCII.GetBytes(UNIT_TYPE).CopyTo(Config, 4)
        Encoding.ASCII.GetBytes(UNIT_SERIAL).CopyTo(Config, 20)
        PutWord(Config, 36, BASE_FIRMWARE)
        PutWord(Config, 38, BASE_FPGA)
        SaveConfig()
    End Sub

    Private Sub SaveConfig()
        File.WriteAllBytes(Path.Combine(Folder, "config.bin"), Config)
    End Sub

    Private Sub SaveFlash()
        Using f As FileStream = File.Create(Path.Combine(Folder, "flash.bin"))
            For Each block As KeyValuePair(Of Integer, Byte()) In Flash
                f.Position = block.Key
                f.Write(block.Value, 0, 512)
            Next
        End Using
    End Sub

    Private Function GetWord(ByVal b() As Byte, ByVal at As Integer) As Integer
        Return b(at) + b(at + 1) * 256
    End Function

    Private Sub PutWord(ByVal b() As Byte, ByVal at As Integer, ByVal value As Integer)
        b(at) = CByte(value And &HFF)
        b(at + 1) = CByte((value >> 8) And &HFF)
    End Sub

    Private Sub PutLong(ByVal b() As Byte, ByVal at As Integer, ByVal value As Long)
        For i As Integer = 0 To 7
            b(at + i) = CByte((value >> (8 * i)) And &HFF)
        Next
    End Sub

End Module
