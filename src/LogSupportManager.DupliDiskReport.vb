Imports System.IO

Partial Public Class LogSupportManager

    ''' <summary>
    ''' Writes what the program knows of each DupliDisk unit to DupliDiskInfo.txt in the application
    ''' data folder: its identity and revisions, then its array, configuration and rebuild buffers as
    ''' rows of 16 hex bytes (as DumpBuffers writes them to the log).
    ''' </summary>
    Private Sub GenerateDupliDiskInformationReport()
        ' Progress stays marked untrackable while the report is written and is set back to
        ' trackable once the file is closed.
        _ProgressUntrackable = True

        ' False opens the file for overwriting, so each report replaces the previous one instead
        ' of appending to it.
        Dim ReportWriter As New StreamWriter(DupliDiskInfo_REPORT, False)
        ReportWriter.WriteLine(FeatureSets.AppName & " DupliDisk information report, " & Now())

        ' The loop counter is 1-based while devices are indexed at i - 1. The device number
        ' printed in the report is therefore zero-based.
        For i As Integer = 1 To mySysInfo.TotalDevices
            ' Only devices whose DD4Device is exactly "YES" are written. Any other device is
            ' skipped without a line in the report.
            If mySysInfo.Devices(i - 1).DD4Device = "YES" Then
                With mySysInfo.Devices(i - 1)
                    ReportWriter.WriteLine()
                    ReportWriter.WriteLine("Device " & (i - 1) & ": " & .VendorId & " " & .productid)
                    ReportWriter.WriteLine("Serial number: " & .DupliInfo.Serial_Number)
                    ReportWriter.WriteLine("Type: " & .DupliInfo.DupliType & " (" & .DupliInfo.ProductType & ")")
                    ReportWriter.WriteLine("Firmware revision: " & .DupliInfo.BaseBiosRev & "  FPGA revision: " & .DupliInfo.FPGACodeRev)
                    ReportWriter.WriteLine("Upgrade firmware revision: " & .DupliInfo.UpgradeBiosRev & "  Upgrade FPGA revision: " & .DupliInfo.UpgradeFPGARev)
                    ReportWriter.WriteLine("Transfer protocol: " & .DD4TransferProtocol & "  Capacity (GB): " & .CapacityGB)
                    WriteBufferToReport(ReportWriter, "Array Buffer", .DupliInfo.ArrayBuffer)
                    WriteBufferToReport(ReportWriter, "Configuration Buffer", .DupliInfo.ConfigurationBuffer)
                    WriteBufferToReport(ReportWriter, "Rebuild Buffer", .DupliInfo.RebuildBuffer)
                End With
            End If
        Next

        ReportWriter.Flush()
        ReportWriter.Close()

        _ProgressUntrackable = False
    End Sub

    Private Sub WriteBufferToReport(ByVal ReportWriter As StreamWriter, ByVal Name As String, ByVal Buffer() As Byte)
        ReportWriter.WriteLine(Name)
        ' A buffer that was never read gets a placeholder line instead of throwing on
        ' Buffer.Length.
        If Buffer Is Nothing Then
            ReportWriter.WriteLine("(not read)")
            Exit Sub
        End If

        ' At most the first 512 bytes, the part DumpBuffers shows.
        Dim Length As Integer = Math.Min(512, Buffer.Length)
        ' Example: a Length of 40 gives rows starting at 0, 16 and 32. The last row holds bytes 32
        ' to 39, which is eight values.
        For LineStart As Integer = 0 To Length - 1 Step 16
            Dim Line As String = ""
            ' Math.Min ends the final row at Length - 1, so a short last row reads no byte past
            ' the limit.
            For Index As Integer = LineStart To Math.Min(LineStart + 15, Length - 1)
                ' Each byte becomes two uppercase hex digits and a space, so 10 becomes "0A ".
                ' Every row therefore ends with a trailing space.
                Line = Line & Buffer(Index).ToString("X2") & " "
            Next
            ReportWriter.WriteLine(Line)
        Next
    End Sub

End Class
