Namespace Win32

    ''' <summary>
    ''' The Windows releases the program tells apart. Unknown is any other release or system (also
    ''' a non-Windows host).
    ''' </summary>
    Public Enum WindowsVersions
        Unknown
        v2000
        XP
        Server2003
        Vista
        Server2008
    End Enum

    Public Class Windows

        Private Const PRODUCT_OPTIONS_KEY As String = "SYSTEM\CurrentControlSet\Control\ProductOptions"
        Private Const WORKSTATION_PRODUCT_TYPE As String = "WinNT"

        ''' <summary>
        ''' Reads the NT version number; 6.0 is told apart as workstation or server by the
        ''' ProductType that Windows keeps in the registry.
        ''' </summary>
        Public Shared Function GetVersion() As WindowsVersions
            Dim os As OperatingSystem = Environment.OSVersion
            If os.Platform <> PlatformID.Win32NT Then Return WindowsVersions.Unknown

            Select Case os.Version.Major
                Case 5
                    Select Case os.Version.Minor
                        Case 0
                            Return WindowsVersions.v2000
                        Case 1
                            Return WindowsVersions.XP
                        Case Else
                            Return WindowsVersions.Server2003
                    End Select
                Case 6
                    If os.Version.Minor = 0 Then
                        If IsWorkstation() Then Return WindowsVersions.Vista
                        Return WindowsVersions.Server2008
                    End If
            End Select
            Return WindowsVersions.Unknown
        End Function

        Private Shared Function IsWorkstation() As Boolean
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(PRODUCT_OPTIONS_KEY)
            If key Is Nothing Then Return True
            Try
                Return CStr(key.GetValue("ProductType", WORKSTATION_PRODUCT_TYPE)) = WORKSTATION_PRODUCT_TYPE
            Finally
                key.Close()
            End Try
        End Function

        ''' <summary>
        ''' Free bytes for the caller, total bytes and total free bytes of the volume holding
        ''' drive ("E:", "E:\" or any path on it). False, with all three 0, when it is not ready.
        ''' </summary>
        Public Shared Function GetDiskFreeSpace(ByVal drive As String, ByRef freeBytesAvailable As ULong, ByRef totalBytes As ULong, ByRef totalFreeBytes As ULong) As Boolean
            freeBytesAvailable = 0
            totalBytes = 0
            totalFreeBytes = 0
            Try
                Dim info As New System.IO.DriveInfo(drive)
                If Not info.IsReady Then Return False
                freeBytesAvailable = CULng(info.AvailableFreeSpace)
                totalBytes = CULng(info.TotalSize)
                totalFreeBytes = CULng(info.TotalFreeSpace)
                Return True
            Catch ex As Exception
                WriteToLog("Error reading free space of " & drive & ": " & ex.Message)
                Return False
            End Try
        End Function
    End Class

End Namespace
