' A unit on a serial port: with Preferences set to search the serial ports, the start's search
' finds the serial stand-in unit (stubs/serial/start-serial.sh, on "COM1" in the working directory)
' and reads its configuration over the serial protocol; a hex file without segment records is
' flashed to it; the Intel HEX record checks that the serial firmware upgrade runs on every line
' first, and the checks of a unit's reply.
' Opening a pseudo-terminal as a port needs bin/libptymodem.so in LD_PRELOAD (build.sh sets it).
Public Class SerialUnitTests

    Private Const PREFERENCES_KEY As String = "Software\DPS\DupliDisk-4\Prefernces"

    Public Sub New()
        TestApp.Start()
    End Sub

    <Fact>
    Public Sub SearchFindsTheUnitOnASerialPortAndReadsItsConfiguration()
        WithSerialUnit(Sub(slot)
                           Assert.Equal("COM1", TestApp.Main.UnitSerialPort.PortName)
                           Assert.True(TestApp.Main.UnitSerialPort.IsOpen)
                           With mySysInfo.Devices(slot)
                               Assert.Equal("YES", .DD4Device)
                               Assert.Equal(DD4ProtocolTransfer.Serial_Port, .DD4TransferProtocol)
                               Assert.Equal("0123456789ABCD10", .DupliInfo.Serial_Number)
                               Assert.Equal("1.2.04", .DupliInfo.BaseBiosRev)
                               Assert.Equal(15, .DupliInfo.RaidArray.SubArrayType)
                           End With
                       End Sub)
    End Sub

    ' A hex file of data records and the end record, with no segment record: its data is the
    ' first segment, flashed whole.
    <Fact>
    Public Sub AHexFileWithoutASegmentRecordIsFlashedAsTheFirstSegment()
        Dim hexFile As String = Path.Combine(Path.GetTempPath(), "dd4-flat-" & Guid.NewGuid.ToString("N") & "_U.hex")
        File.WriteAllLines(hexFile, {":10000000457A52616964206669726D776172652014", ":00000001FF"})
        Try
            WithSerialUnit(Sub(slot) Assert.Equal(0, TestApp.Main.ProcessFlashFileDD4(CByte(slot), hexFile)))
        Finally
            File.Delete(hexFile)
        End Try
    End Sub

    ' Starts the serial stand-in unit and lets the start's search find it (Preferences: search the
    ' serial ports); hands the unit's slot to use, then closes the port and ends the unit.
    Private Shared Sub WithSerialUnit(ByVal use As Action(Of Integer))
        Assert.Contains("libptymodem.so", Environment.GetEnvironmentVariable("LD_PRELOAD") & "")
        Dim folder As String = Path.Combine(Path.GetTempPath(), "dd4-serial-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Dim script As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "stubs", "serial", "start-serial.sh"))
        Dim start As Process = Process.Start(New ProcessStartInfo("/bin/bash", script & " " & folder) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim output As String = start.StandardOutput.ReadToEnd()
        start.WaitForExit()
        Dim socat As Integer = CInt(output.Substring(output.IndexOf("SERIAL_UNIT_PID=") + 16).Trim())

        Dim slot As Integer = mySysInfo.TotalDevices - 1
        Dim before As Device = mySysInfo.Devices(slot)
        Dim workingDirectory As String = Environment.CurrentDirectory
        Dim preferences As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(PREFERENCES_KEY)
        preferences.SetValue("Serial Ports Search", "Yes")
        Try
            Environment.CurrentDirectory = folder
            TestApp.Main.AnyDupliDiskConnectedToSerialPort()
            use(slot)
        Finally
            preferences.DeleteValue("Serial Ports Search", False)
            preferences.Close()
            TestApp.Main.UnitSerialPort.Close()
            Environment.CurrentDirectory = workingDirectory
            mySysInfo.Devices(slot) = before
            Process.GetProcessById(socat).Kill()
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub HexRecordChecksAcceptOnlyWholeRecordsWithTheirChecksum()
        Dim main As MainForm = TestApp.Main
        Assert.True(main.CheckRecoredIntegrity(":10000000457A52616964206669726D776172652014"))
        Assert.True(main.CheckRecoredIntegrity(":020000040001F9"))
        Assert.True(main.CheckRecoredIntegrity(":00000001FF"))
        Assert.False(main.CheckRecoredIntegrity(":10000000457A52616964206669726D776172652015")) ' checksum
        Assert.False(main.CheckRecoredIntegrity(":10000000457A52616964206669726D7761726520")) ' shorter than its size
        Assert.False(main.CheckRecoredIntegrity(":00000001ff")) ' not upper-case hex
        Assert.False(main.CheckRecoredIntegrity(":00000001F")) ' too short to be a record
        Assert.False(main.CheckRecoredIntegrity(":02FFFF0000000000")) ' data beyond the 64 KB segment
        Assert.False(main.CheckRecoredIntegrity(":0100000400FB")) ' segment record without its address
    End Sub

    <Fact>
    Public Sub ReplyChecksWantTheSignatureTheSizeTheMarkerAndTheEcho()
        Dim main As MainForm = TestApp.Main
        Dim size As Integer = EzImage.GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtlityBufferdataSize)
        Dim marker As Integer = EzImage.GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtlityBufferCommand)
        Dim echo As Integer = EzImage.GetUtiltyBufferMemberOffset(DD4_UTILTIY_BUFFER.UtlityBufferHostCommand)
        Dim reply As Func(Of Byte()) = Function()
                                           Dim b(767) As Byte
                                           System.Text.Encoding.ASCII.GetBytes("ARCO").CopyTo(b, 0)
                                           b(size) = 293 Mod 256 : b(size + 1) = 293 \ 256
                                           b(marker) = &H5A
                                           b(echo) = HOST_COMMAND.UtilityGetConfiguration : b(echo + 1) = 0
                                           Return b
                                       End Function
        Assert.True(main.IsStatusBuferValid(HOST_COMMAND.UtilityGetConfiguration, 0, reply()))
        Dim bad As Byte() = reply() : bad(3) = Asc("X")
        Assert.False(main.IsStatusBuferValid(HOST_COMMAND.UtilityGetConfiguration, 0, bad))
        bad = reply() : bad(size) = 0
        Assert.False(main.IsStatusBuferValid(HOST_COMMAND.UtilityGetConfiguration, 0, bad))
        bad = reply() : bad(marker) = 0
        Assert.False(main.IsStatusBuferValid(HOST_COMMAND.UtilityGetConfiguration, 0, bad))
        Assert.False(main.IsStatusBuferValid(HOST_COMMAND.UtilityGetConfiguration, 2, reply()))
        Assert.False(main.IsStatusBuferValid(HOST_COMMAND.UtilityGetStatus, 0, reply()))
    End Sub

End Class
