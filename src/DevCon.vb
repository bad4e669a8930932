Namespace DPS.DevCon

    ''' <summary>
    ''' Drives the Windows device console (devcon.exe in the system folder) for single devices.
    ''' </summary>
    Public Class DevCon

        ''' <summary>
        ''' devcon's own exit code for a failed command, also returned when devcon cannot be run.
        ''' </summary>
        Private Const DEVCON_FAILURE As Integer = 2

        ''' <summary>
        ''' Restarts the disk whose device instance id is deviceGuid so that Windows reads its new
        ''' layout. Returns devcon's exit code: 0 restarted, 1 a reboot is needed, 2 failed.
        ''' </summary>
        Public Shared Function RestartDiskDrive(ByVal deviceGuid As String) As Integer
            Dim proc As New Process
            proc.StartInfo.FileName = System.IO.Path.Combine(Environment.SystemDirectory, "devcon.exe")
            ' A leading "@" makes devcon take the text as an instance id rather than a hardware id.
            If Left(deviceGuid, 1) = "@" Then
                proc.StartInfo.Arguments = "restart """ & deviceGuid & """"
            Else
                proc.StartInfo.Arguments = "restart ""@" & deviceGuid & """"
            End If
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.StartInfo.CreateNoWindow = True
            proc.StartInfo.UseShellExecute = False
            proc.StartInfo.RedirectStandardOutput = True

            Try
                proc.Start()
                WriteToLog("DevCon restart " & deviceGuid & ": " & proc.StandardOutput.ReadToEnd())
                proc.WaitForExit()
                Return proc.ExitCode
            Catch ex As Exception
                WriteToLog("Error restarting disk drive " & deviceGuid & ": " & ex.Message)
                Return DEVCON_FAILURE
            Finally
                proc.Close()
            End Try
        End Function
    End Class

End Namespace
