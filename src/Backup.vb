Module Backup
    Private WithEvents BackupImageFile As New System.ComponentModel.BackgroundWorker
    Private WithEvents BackupSnapShotFile As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' The sender decides the prompt. "Tools Bar" and "Configuration" ask first and go back to the
    ''' history panel on No. "Schedule" shows a notice that closes itself after 5 seconds. Any other
    ''' value starts at once.
    ''' </summary>
    Public Sub StartQuickBackup(ByVal sender As String)

        Dim result As DialogResult
        Application.DoEvents() 'To update all the form just at the begininin

        Select Case sender
            Case "Tools Bar"

                result = EzbMsgBox("Do you like to start a new image backup?", _
                       frmEzbMsgBox.EzbMsgBoxButtons.YesNo, _
                       "Imageing Process")

                If result = Windows.Forms.DialogResult.No Then
                    MainForm.LoadHistoryPanel()
                    Exit Sub
                End If

            Case "Configuration"

                result = EzbMsgBox("Do you like to start a new image backup?", _
                       frmEzbMsgBox.EzbMsgBoxButtons.YesNo, _
                       "Imageing Process")

                If result = Windows.Forms.DialogResult.No Then
                    MainForm.LoadHistoryPanel()
                    Exit Sub
                End If

            Case "Schedule"
                EzbMsgBox("Staring Image Backup", _
                "This window closes automatically in {0} seconds...", 5, _
                frmEzbMsgBox.EzbMsgBoxResult.OK, frmEzbMsgBox.EzbMsgBoxButtons.OK)

        End Select

        mySysInfo.ProgressBarInfo.User = "Image Backup"
        mySysInfo.ProgressBarInfo.Header = "Image Backup in progress...."
        mySysInfo.ProgressBarInfo.Footer = "Calculating Data Size...."
        mySysInfo.ProgressBarInfo.Picture = MainForm.PicBackupAnimation

        '=== Must set busy for moving winodws
        SetCurrentImageStatus("InProgress")
        ' The registry status, the close permission and ImageProcess are set together here and put
        ' back together after the loop; any new exit between the two points must restore all
        ' three.
        mySysInfo.AllowClosingForm = "NO"
        mySysInfo.ImageProcess = "InProgress"

        StartProgressBarScreen(0)
        mySysInfo.BackupRequest.SourceOsIndex = App.GetDriveInfo("SourceDrive", "OsIndex")
        MainForm.uxplbarNavigationBar.Enabled = True
        MainForm.Timer1.Enabled = False
        BackupImageFile.RunWorkerAsync(mySysInfo.ResetoreRequest.FilePath)
        EnableDisableMainMenu(False)
        ' The UI thread polls the worker and copies the shared percent and footer on each pass.
        ' BackgroundWorker raises RunWorkerCompleted on this thread through the message pump, so
        ' the completed handler runs inside one of these DoEvents calls. IsBusy stays True until
        ' then, so the result message comes before the schedule and status below are written.
        While (BackupImageFile.IsBusy)
            MainForm.UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
            MainForm.LabelProgressScreeenFooter.Text = mySysInfo.ProgressBarInfo.Footer
            Application.DoEvents() 'To update all the form just at the begininin
        End While
        MainForm.UltraProgressScreen.Value = 0


        '==== Next run of snapshots and Imges
        RegisterNextSnapShotTime()
        RegisterNextImageTime()
        SetCurrentImageStatus("Ideal")
        mySysInfo.AllowClosingForm = "YES"
        mySysInfo.ImageProcess = "Ideal"

        '=== Must set busy for moving winodws
        EnableDisableMainMenu(True)
        MainForm.LoadHistoryPanel()

    End Sub

    ''' <summary>
    ''' Runs on a pool thread. If the target drive is not ready, no backup runs and e.Result is
    ''' FAILURE. An exception here, including one from DriveInfo for an unusable drive letter,
    ''' reaches the completed handler as e.Error.
    ''' </summary>
    Public Sub BackupImageFile_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackupImageFile.DoWork

        Dim Letter As String = App.GetDriveInfo("TargetDrive", "Drive Letter")
        Dim diRemovableDrive As System.IO.DriveInfo = New System.IO.DriveInfo(Letter)

        Dim returncode As Integer
        Dim index As Integer
        ' myParam(256) declares 257 bytes (indexes 0 to 256), and the loop below clears all of
        ' them. The ReDims give VolumeList 27 entries and Reserved 33.
        Dim myParam(256) As Byte

        ReDim mySysInfo.ImageBackupParameters.VolumeList(26)
        ReDim mySysInfo.ImageBackupParameters.Reserved(32)
        For index = 1 To myParam.Length
            myParam(index - 1) = 0
        Next index

        mySysInfo.ImageBackupParameters.CommandType = 165
        mySysInfo.ImageBackupParameters.SnapShot = 0
        mySysInfo.ImageBackupParameters.VolumeList(0) = 0

        '== Enter values to ImageBackupParameters
        myParam(0) = mySysInfo.ImageBackupParameters.CommandType
        myParam(1) = mySysInfo.ImageBackupParameters.Application
        myParam(2) = mySysInfo.ImageBackupParameters.Compresion
        myParam(3) = mySysInfo.ImageBackupParameters.SnapShot

        If diRemovableDrive.IsReady Then

            returncode = EzImage.Backup_Disk_To_File(mySysInfo.BackupRequest.SourceOsIndex, _
           myParam, AddressOf Restore.GetProgressDelegate, _
                Letter, 1, 0)
            e.Result = returncode
        Else
            e.Result = ReturnCodes.FAILURE
        End If

    End Sub

    Private Sub BackupImageFile_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackupImageFile.RunWorkerCompleted

        Application.DoEvents() 'To update all the form just at the begininin

        ' When the worker threw, e.Error is set and its message is shown; reading e.Result in that
        ' case would rethrow the error.
        If e.Error Is Nothing Then

            If e.Result = ReturnCodes.SUCCESS Then

                EzbMsgBox("Image Backup Completed Succesfful", _
                           "This window closes automatically in {0} seconds...", 10, _
                           frmEzbMsgBox.EzbMsgBoxResult.OK, frmEzbMsgBox.EzbMsgBoxButtons.OK)

            Else
                NotefyUserWithTypeOfError("Image Backup", e.Result)
            End If

        Else
            EzbMsgBox("Image Backup Failed" & vbCrLf & e.Error.Message, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Imageing Process")
        End If

    End Sub

    ''' <summary>
    ''' Writes Next.Snapshot.Run under HKLM, which needs write access to that key; nothing is
    ''' written when the key is absent. Until Initialization is "Valid" the value is "None".
    ''' </summary>
    Public Sub RegisterNextSnapShotTime()

        Dim rregistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Dim refreq As Integer
        Dim current As DateTime
        Dim scanres As DateTime

        '== Do not write any scanning time, if not initialize yes
        If GetSwapRegValue("Initialization") <> "Valid" Then
            Using check As Microsoft.Win32.RegistryKey = rregistry.OpenSubKey("Software\DPS\DupliDisk-4\", False)
                If check Is Nothing Then Exit Sub '// No such key
            End Using
            rregistry = rregistry.OpenSubKey("Software\DPS\DupliDisk-4\", True)
            rregistry.SetValue("Next.Snapshot.Run", "None")
            rregistry.Close()
            Exit Sub
        End If


        '=== Check current register defined ...
        Dim rval As String = GetFrequncyValue("SnopShot")
        If rval <> "" Then 'we found one register ...

            '==== The regitery value should split ... ie: every 4 Hour, after Now
            Dim words As String() = rval.Split(New Char() {" "c})
            ' The second word of the frequency text must be a whole number of hours, e.g. "every 4
            ' Hour" at 10:15 gives 14:15; a single word or a non-number makes the index or CInt
            ' throw.
            refreq = CInt(words(1))
            current = DateAndTime.Now
            scanres = current.AddHours(refreq)

            '===== 1. Write new date for next time run
            Using check As Microsoft.Win32.RegistryKey = rregistry.OpenSubKey("Software\DPS\DupliDisk-4\", False)
                If check Is Nothing Then Exit Sub '// No such key
            End Using
            rregistry = rregistry.OpenSubKey("Software\DPS\DupliDisk-4\", True)
            ' FormatDateTime uses the general date format of the current culture, so whatever
            ' reads this value must parse it with the same culture.
            rregistry.SetValue("Next.Snapshot.Run", FormatDateTime(scanres))
            rregistry.Close()

        End If


    End Sub

    ''' <summary>
    ''' Same rules as RegisterNextSnapShotTime, but the step comes from the first word of the image
    ''' frequency: Daily, Weekly or Monthly.
    ''' </summary>
    Public Sub RegisterNextImageTime()

        Dim rregistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Dim rstrFreq As String
        Dim words As String()
        Dim current As DateTime, scanres As DateTime

        current = DateAndTime.Now                    '// Current date
        current = current.AddMinutes(-current.Minute) '// always go to hour boundary
        current = current.AddSeconds(-current.Second)

        '== Do not write any scanning time, if not initialize yes
        If GetSwapRegValue("Initialization") <> "Valid" Then
            Using check As Microsoft.Win32.RegistryKey = rregistry.OpenSubKey("Software\DPS\DupliDisk-4\", False)
                If check Is Nothing Then Exit Sub '// No such key
            End Using
            rregistry = rregistry.OpenSubKey("Software\DPS\DupliDisk-4\", True)
            rregistry.SetValue("Next.Image.Run", "None")
            rregistry.Close()
            Exit Sub
        End If


        '=== Check current register defined ...
        rstrFreq = GetFrequncyValue("Image")
        If rstrFreq <> "" Then 'we found one register ...

            '==== The regitery value should split ... ie: every 4 Hour, after Now
            words = rstrFreq.Split(New Char() {" "c})
            Select Case words(0)
                Case Is = "Daily"
                    scanres = current.AddDays(1)    '// Add 24 hours to now

                Case Is = "Weekly"
                    scanres = current.AddDays(7)    '// Add 1 week to now

                Case Is = "Monthly"
                    ' AddMonths keeps the day where it can and clamps otherwise: from 31 January
                    ' the next run is the last day of February.
                    scanres = current.AddMonths(1)  '// Add 1 month to now

            End Select

            '===== 1. Write new date for next time run
            Using check As Microsoft.Win32.RegistryKey = rregistry.OpenSubKey("Software\DPS\DupliDisk-4\", False)
                If check Is Nothing Then Exit Sub '// No such key
            End Using
            rregistry = rregistry.OpenSubKey("Software\DPS\DupliDisk-4\", True)
            rregistry.SetValue("Next.Image.Run", FormatDateTime(scanres))
            rregistry.Close()

        End If

    End Sub

    ''' <summary>
    ''' Stores the status in "Image Process": "InProgress" during a run, "Ideal" after it. Does
    ''' nothing when the key is missing.
    ''' </summary>
    Public Sub SetCurrentImageStatus(ByVal ImageStaus As String)
        Dim rregistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Using check As Microsoft.Win32.RegistryKey = rregistry.OpenSubKey("Software\SOLROTIA\DupliDisk-4\", False)
            If check Is Nothing Then Exit Sub '// No such key
        End Using
        rregistry = rregistry.OpenSubKey("Software\SOLROTIA\DupliDisk-4\", True)
        rregistry.SetValue("Image Process", ImageStaus)
        rregistry.Close()
    End Sub

    '============== Quick Snapshot ========================
    '     ======================================

    Public Sub StartQuickSnapshot(ByVal sender As String)

        ' Only "Tools Bar" asks for confirmation and "Schedule" shows a 5-second notice;
        ' "Configuration" and any other sender start without asking.
        Dim result As DialogResult
        Application.DoEvents() 'To update all the form just at the begininin


        Select Case sender
            Case "Tools Bar"

                result = EzbMsgBox("Do you like to take a new snapshot backup?", _
                        frmEzbMsgBox.EzbMsgBoxButtons.YesNo, _
                        "Snapshot Process")
                If result = Windows.Forms.DialogResult.No Then
                    MainForm.LoadHistoryPanel()
                    Exit Sub
                End If

            Case "Schedule"
                EzbMsgBox("Taking new snapshot", _
                "This window closes automatically in {0} seconds...", 5, _
                frmEzbMsgBox.EzbMsgBoxResult.OK, frmEzbMsgBox.EzbMsgBoxButtons.OK)

        End Select

        mySysInfo.ProgressBarInfo.User = "Snapshot backup"
        mySysInfo.ProgressBarInfo.Header = "Snapshot Backup in progress...."
        mySysInfo.ProgressBarInfo.Footer = "Calculating Data Size...."
        mySysInfo.ProgressBarInfo.Picture = MainForm.PicBackupAnimation

        '=== Must set busy for moving winodws
        SetCurrentImageStatus("InProgress")
        mySysInfo.AllowClosingForm = "NO"
        mySysInfo.ImageProcess = "InProgress"

        StartProgressBarScreen(0)
        mySysInfo.BackupRequest.SourceOsIndex = App.GetDriveInfo("SourceDrive", "OsIndex")
        MainForm.uxplbarNavigationBar.Enabled = True
        MainForm.Timer1.Enabled = False
        BackupSnapShotFile.RunWorkerAsync()
        EnableDisableMainMenu(False)
        While (BackupSnapShotFile.IsBusy)
            MainForm.UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
            MainForm.LabelProgressScreeenFooter.Text = mySysInfo.ProgressBarInfo.Footer
            Application.DoEvents() 'To update all the form just at the begininin
        End While
        MainForm.UltraProgressScreen.Value = 0

        '==== Next run of snapshots and Images
        RegisterNextSnapShotTime()
        RegisterNextImageTime()
        SetCurrentImageStatus("Ideal")
        mySysInfo.AllowClosingForm = "YES"
        mySysInfo.ImageProcess = "Ideal"

        '=== Must set busy for moving winodws
        EnableDisableMainMenu(True)
        MainForm.LoadHistoryPanel()

    End Sub

    ''' <summary>
    ''' Same rules as the image worker: no run and FAILURE when the target drive is not ready. The
    ''' parameter block is 27 bytes, all zero.
    ''' </summary>
    Public Sub BackupSnapShotFile_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackupSnapShotFile.DoWork

        Dim Letter As String = App.GetDriveInfo("TargetDrive", "Drive Letter")
        Dim diRemovableDrive As System.IO.DriveInfo = New System.IO.DriveInfo(Letter)
        Dim returncode As Integer
        Dim myParam(26) As Byte
        myParam(0) = 0

        If diRemovableDrive.IsReady Then

            returncode = EzImage.Take_Snap_Data_To_File(mySysInfo.BackupRequest.SourceOsIndex, _
            myParam, AddressOf Restore.GetProgressDelegate, _
                Letter, 1, 0)

            e.Result = returncode

        Else
            e.Result = ReturnCodes.FAILURE
        End If

    End Sub

    ''' <summary>
    ''' Errors raised by the worker likewise show their message here.
    ''' </summary>
    Private Sub BackupSnapShotFile_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackupSnapShotFile.RunWorkerCompleted

        If e.Error Is Nothing Then

            If e.Result = ReturnCodes.SUCCESS Then
                EzbMsgBox("Snapshot Backup Completed Succesfful", _
                          "This window closes automatically in {0} seconds...", 10, _
                          frmEzbMsgBox.EzbMsgBoxResult.OK, frmEzbMsgBox.EzbMsgBoxButtons.OK)
            Else
                NotefyUserWithTypeOfError("Snapshot Backup", e.Result)
            End If

        Else
            EzbMsgBox("Snapshot Backup Failed" & vbCrLf & e.Error.Message, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Snapshot Process")
        End If

    End Sub

    '============== Disk Copy ========================
    '     ======================================

    Public Function DiskCopyMenu()

    End Function

End Module
