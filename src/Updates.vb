Imports System.Web
Imports System.Reflection
Imports SOLROTIA.Update
Module Updates
  '-- Singleton update manager object
  Private updManager As New SOLROTIA.Update.Manager
  Private helpUpdateManager As New SOLROTIA.Update.Manager
  '-- Status window object
  Private statusWin As New frmUpdateStatus
  ''' <summary>
  ''' Each tick refreshes the status window from updManager.
  ''' </summary>
  Private WithEvents downloadTimer As New System.Windows.Forms.Timer
  '-- Update cancelation object
  Private AbortPending As Boolean = False

  ''' <summary>
  ''' Set True by BeginUpdate and cleared by the download completion handlers. CheckForUpdates waits
  ''' on it.
  ''' </summary>
  Public InProgress As Boolean = False
  ''' <summary>
  ''' Written by the download completion handler and read by BeginUpdate only after InProgress turns
  ''' False.
  ''' </summary>
  Private DownloadSuccessful As ReturnCodes = ReturnCodes.SUCCESS

  ' Holds the file path to the current version information xml file.
  Private ReadOnly CURRENT_VERSION_INFORMATION As String = APPDATAPATH & "CurrentVersionInformation.xml"

  ' Stores the date-time of the last time updates were checked.
  ' This is in the CURRENT_VERSION_FILE
  Private Const LAST_UPDATE_CHECK As String = "LastUpdateCheck"
  ''' <summary>
  ''' Days between automatic update checks.
  ''' </summary>
  Private Const UPDATE_CHECK_INTERVAL As Integer = 31

  ' Stores the version # of the last version that the user was notified for upgrade.
  ' This is in the CURRENT_VERSION_FILE
  Private Const LAST_UPGRADE_NOTIFICATION_VERSION As String = "LastUpgradeNotificationVersion"

  Private Const RECOVERY_CD_COMPONENT As String = "EzBackup Recovery Disc"
  ''' <summary>
  ''' Relative to Application.StartupPath.
  ''' </summary>
  Public Const RECOVERY_CD_ISO_FILE As String = "RecoveryCD\EzBackupRecoveryCD.iso"
  Private Const RECOVERY_CD_VERSION_FILE As String = "RecoveryCD\EzBackupRecoveryCDVersion.txt"
  ''' <summary>
  ''' Stored value "-1" means none recorded, and "0.0" means the image was downloaded but no disc
  ''' version is recorded yet.
  ''' </summary>
  Private Const LAST_CREATED_RECOVERY_CD_VERSION As String = "RecoveryCDVersion"

  ''' <summary>
  ''' DoWork runs the blocking download off the calling thread, and Completed reports the result.
  ''' </summary>
  Private WithEvents DownLoadRecoveryCD As New System.ComponentModel.BackgroundWorker
  Public m_GoToCreateRecoveryCDscreen As Boolean

  '--------------------------------------------------------------------------
  ' Main entry point to determine if an update should be performed.
  ' If update check criteria is met than start the list of updates process.
  '--------------------------------------------------------------------------
  Public Sub CheckForUpdates()
    If Not IsReadyToCheckForUpdates() Then
      Exit Sub
    End If

    ' The recovery disc check only runs for the Full app type, and it runs before the update
    ' check.
    If FeatureSets.CurrentFeatureSet.AppType = FeatureSets.EzbAppType.Full Then
      CheckForRecoveryCD()
    End If

    ' wait on thread completion if it is already running for it.
    Do While InProgress
      Application.DoEvents()
    Loop

    CheckForUpdatesOnceAMonth()
  End Sub

  Private Function IsReadyToCheckForUpdates() As Boolean
    'If No Internet connection, then do not proceed
    If FeatureSets.CurrentFeatureSet.AppType <> FeatureSets.EzbAppType.FileSafe AndAlso _
       FeatureSets.CurrentFeatureSet.AppType = FeatureSets.EzbAppType.ImageOnly Then
      Debug_WriteLine("--> Skipping CheckForUpdates(): Updates not enabled for EzMigration!")
      Return False
    End If
    If Not DD4Functions.IsInternetConnectionAvailable() Then
      Debug_WriteLine("--> Skipping CheckForUpdates(): No internet connection!")
      Return False
    End If

    'Do not check if we are in Trial Mode
    If Licensing.IsAppInTrialPeriod Then
      Debug_WriteLine("--> Skipping CheckForUpdates(): in Trial mode!")
      Return False
    End If

    If m_PushButtonStartup Then
      Debug_WriteLine("--> Skipping CheckForUpdates(): app started by push button backup event!")
      Return False
    End If

    Return True
  End Function

#Region " Checking for Updates "

  Private Sub CheckForUpdatesOnceAMonth()
    ' With no saved setting the value is DateTime.MinValue, so the first run always checks.
    Dim LastUpdateCheck As DateTime = CDate(GetSettingFile(LAST_UPDATE_CHECK, DateTime.MinValue))

    ' Check if last update check was performed > 31 days ago.  
    If (Date.Now >= LastUpdateCheck.AddDays(UPDATE_CHECK_INTERVAL)) Then
      Debug_WriteLine("--> Has been >= " & UPDATE_CHECK_INTERVAL & " days since last check for updates")

      Call BeginCheckForUpdates()
      Return
    End If
  End Sub

  Private Sub BeginCheckForUpdates()
    Dim dlgate As New CheckForAppUpdatesDelegate(AddressOf CheckForAppUpdates)
    ' This queues CheckForAppUpdates on the main window's thread (its forms, boxes and the shared
    ' manager belong there) with upgrades on and forced notification off, so
    ' CheckForUpdatesOnceAMonth returns before the check ends.
    MainForm.BeginInvoke(dlgate, True, False)
  End Sub

  Private Delegate Sub CheckForAppUpdatesDelegate(ByVal checkForUpgrades As Boolean, ByVal notifyUser As Boolean)

  '----------------------------------------------------------
  ' Check if updated version of application is available.
  ' If so, prompt user to download EzBackup updates
  '----------------------------------------------------------
  Public Sub CheckForAppUpdates(Optional ByVal checkForUpgrades As Boolean = True, Optional ByVal notifyUser As Boolean = False)
    ' A fresh manager and status window are made for every check, so state from an earlier check
    ' is not reused.
    updManager = New SOLROTIA.Update.Manager
    statusWin = New frmUpdateStatus
    AbortPending = False

    Try
      ' The upgrade check runs before the update check and uses the same updManager.
      If checkForUpgrades Then Updates.CheckForUpgrades(notifyUser)
      CheckForUpdates(notifyUser)

    Catch netErr As System.Net.WebException
      WriteToLog("Web services not available. Could not check for application updates.")
      Call EzbMsgBox("Updates are unavailable at this time. Please try again later.", MessageBoxButtons.OK, "Updates Not Available")

    Catch ex As Exception
      WriteToLog("Error checking for updates: " & ex.ToString)
      Call EzbMsgBox("Error checking for updates: " & ex.Message & "Please contact SOLROTIA for Technical Support.", MessageBoxButtons.OK, "Updates")
    End Try
  End Sub

  ''' <summary>
  ''' Completion callback with no work. Errors from the check are handled inside CheckForAppUpdates.
  ''' </summary>
  Private Sub EndCheckForUpdates(ByVal ar As IAsyncResult)
  End Sub

  Private Sub CheckForUpdates(ByVal notifyUser As Boolean)
    Dim appVersion As String = Application.ProductVersion
    Dim ReturnVal As ReturnCodes

    Debug_WriteLine("--> Checking for updates for application version " & appVersion & "...")

    Try
      If updManager.IsUpdateAvailable(CURRENT_VERSION_INFORMATION) Then
        ' Notify users that an update exists and start download

        Dim productString As String = updManager.UpdatesRequired.Product(0).Versions(0).Number
        Dim versionString As String = "An update is available for the following item(s): " & Chr(13) & Chr(10)
        Dim i As Integer

        ' Every component of that version is listed, one per line, separated by CR LF.
        For i = 0 To updManager.UpdatesRequired.Product(0).Versions(0).Components.Length - 1
          versionString = versionString & updManager.UpdatesRequired.Product(0).Versions(0).Components(i).Name & " (" & updManager.UpdatesRequired.Product(0).Versions(0).Components(i).Version & ")" & Chr(13) & Chr(10)
        Next
        versionString = versionString & Chr(13) & Chr(10) & "Do you want to download the item(s)?"

        Debug_WriteLine("--> Found an update (version = " & productString & ")")
        Dim result As DialogResult = EzbMsgBox(versionString, MessageBoxButtons.YesNo, "Updates")
        If (result = DialogResult.Yes) Then
          ReturnVal = BeginUpdate()
        End If
      Else
        Debug_WriteLine("--> No updates available.")
        WriteToLog("No updates available at " & [Now])
        If notifyUser Then
          EzbMsgBox("No updates available.", MessageBoxButtons.OK, "Updates")
        End If
      End If

      '-- Store the current time as the last update check time
      Debug_WriteLine("--> Saving current time as last update check time.")
      ' This is reached whether the user accepted or declined, so the next check waits another
      ' interval. A WebException or other error skips this save, so the check is tried again on
      ' the next run.
      SaveSettingFile(LAST_UPDATE_CHECK, [Now])

    Catch netErr As System.Net.WebException
      WriteToLog("Web services not available. Could not check for application updates.")
      Call EzbMsgBox("Updates are unavailable at this time. Please try again later.", MessageBoxButtons.OK, "Updates Not Available")

    Catch ex As Exception
      WriteToLog("Error checking for updates: " & ex.ToString)
      Call EzbMsgBox("Error checking for updates: " & ex.Message & "Please contact SOLROTIA for Technical Support.", MessageBoxButtons.OK, "Updates")

    End Try
  End Sub

  '********************************************************************
  ' Purpose:
  '   Check if we can upgrade EzBackup from this version. If an upgrade
  '   is available, we ask the user whether they want to go to our website
  '   to get the upgrade.
  '
  ' Input:
  '   notifyUser - Indicates whether to force an upgrade notification to the user
  '     even if the user has previously been notified for the same upgrade version.
  '     TRUE = Always display the upgrade notification for an available upgrade.
  '     FALSE = Only display the upgrade notification for an available upgrade
  '       if the user has not been notified of this upgrade previously.
  '********************************************************************
  Private Sub CheckForUpgrades(ByVal notifyUser As Boolean)
    Dim appVersion As String = Application.ProductVersion

    Debug_WriteLine("--> Checking for upgrades for application version " & appVersion & "...")

    ' Set mouse cursor to hourglass so that the user will see some activity while network access occurs.
    Cursor.Current = Cursors.WaitCursor

    Try
      ' Indicates whether we want to navigate IExplorer to the upgrade page.
      Dim bGetUpgradeVersion As Boolean

      If updManager.IsUpgradeAvailable(CURRENT_VERSION_INFORMATION) Then
        Dim productString As String = updManager.UpdatesRequired.Product(0).Versions(0).Number

        Debug_WriteLine("--> Upgrade found. Version: " & productString)

        ' Restore default mouse cursor so the user can respond to any prompts.
        Cursor.Current = Cursors.Default

        ' If the user wanted to be notified every time, do it
        If notifyUser Then
          Debug_WriteLine("--> Notifying user of available upgrade to version " & productString & "...")
          If UpgradeForm.ShowUpgradeDialog(productString) = UpgradeForm.UpgradeOptions.Yes Then
            bGetUpgradeVersion = True
          End If

        Else
          ' If the user did not want to be notified every time, just do it once per upgrade version.
          ' This is helpful in some situations when there is an issue on the SOLROTIA server and many
          ' users are prompted to upgrade.

          Dim sLastVersionNotifiedForUpgrade As String = GetSettingFile(LAST_UPGRADE_NOTIFICATION_VERSION, "0.0")
          Debug_WriteLine("--> Last upgrade notification was for version: " & sLastVersionNotifiedForUpgrade)

          ' The default "0.0" makes the first upgrade always notify. For example, "5.1" > "5.0"
          ' notifies, and "5.0" again does not.
          If Convert.ToDouble(productString) > Convert.ToDouble(sLastVersionNotifiedForUpgrade) Then
            ' We have not previously notified the user for this upgrade version. Do the notificaiton now.
            Debug_WriteLine("--> Notifying user of available upgrade to version " & productString & "...")

            If EzbMsgBox("EzBackup " & productString & " is now available. Would you like to learn more about the exciting new features in this release?", MessageBoxButtons.YesNo, Nothing) = frmEzbMsgBox.EzbMsgBoxResult.Yes Then
              bGetUpgradeVersion = True
            End If

          Else
            ' We have previously notified the user for this upgrade version.
            ' Do not re-notify. 
            Debug_WriteLine("--> Not re-notifying user of available upgrade to version " & productString)
          End If
        End If

        ' Should we navigate to the upgrade page?
        If bGetUpgradeVersion Then
          ShowUpgradeWebPage()
        Else
          Debug_WriteLine("--> User selected not to retrieve upgrade.")
        End If

        '--- Store the version associated with this upgrade notification.
        Debug_WriteLine("--> Saving current upgrade version as last upgrade notification setting.")
        ' This is saved even when the user declined or notifyUser forced the dialog, so the
        ' once-per-version prompt will not show this version again.
        SaveSettingFile(LAST_UPGRADE_NOTIFICATION_VERSION, productString)
      End If

      ' Restore default mouse cursor.
      Cursor.Current = Cursors.Default

    Catch netErr As System.Net.WebException
      WriteToLog("Web services not available. Could not check for application upgrades.")
      ' If the network is not available no need to disturb the user

    Catch ex As Exception
      Debug_WriteLine("--> Error checking for upgrades: " & ex.ToString)
      WriteToLog("Error checking for upgrades: " & ex.ToString)

      ' If an error occurs due to bad internet connection, power outage, etc..., 
      ' users shouldn't know about this issue. This is a background process.
    End Try
  End Sub

  '********************************************************************
  ' Purpose:
  '   Display upgrade web page in IExplorer.
  '   Call web page based on SN activation code type.
  '********************************************************************
  Private Sub ShowUpgradeWebPage()
    '-- Open upgrade web page in IExplore
    Debug_WriteLine("--> Showing upgrade web page...")

    Try
      ' Call web page based on current SN activation code being used.
      Dim sUpgradeURL As String = EzUpgrade.GetUpgradeURL(Licensing.LicenseCode)

      Debug_WriteLine("--> Opening upgrade web page '" & sUpgradeURL & "' in Internet Explorer...")
      System.Diagnostics.Process.Start("IExplore", sUpgradeURL)

    Catch ex As Exception
      Debug_WriteLine("--> An error occured while retrieving product upgrade page: " & ex.ToString)
      WriteToLog("An error occured while retrieving product upgrade page: " & ex.Message)
      Call EzbMsgBox("An unknown error occured while retrieving upgrade information. Please try again later or contact SOLROTIA for support.", MessageBoxButtons.OK, Nothing)

    End Try
  End Sub

  '------------------------------------------------------------------
  ' Start update download, prompt user
  ' Possible return codes:
  '  0 - update successful
  '  1 - update failed
  '------------------------------------------------------------------
  Private Function BeginUpdate() As ReturnCodes
    Dim ReturnCode As ReturnCodes
    Dim ThreadStart As ReturnCodes

    '-- Display the version of the update if available
    Dim productString As String = updManager.UpdatesRequired.Product(0).Versions(0).Number
    Debug_WriteLine("--> Begin update of application to version " & productString)

    ' InProgress must be True before the download starts so the loop below waits for the
    ' completion handler to clear it.
    InProgress = True
    AbortPending = False

    ThreadStart = BeginDownloadUpdates()

    ' The loop also ends as soon as the user asks to abort, without waiting for the download to
    ' stop.
    Do While InProgress And Not AbortPending
      '-- Don't lock up UI while download occurs.
      Application.DoEvents()
    Loop

    '-- Close the status window depending on download results
    CloseStatusWindow()

    ' Failure is tested before abort, so a failed download shows the manager status even if an
    ' abort was also requested.
    If DownloadSuccessful = ReturnCodes.FAILURE OrElse ThreadStart = ReturnCodes.FAILURE Then
      InProgress = False
      AbortPending = False

      Call EzbMsgBox(updManager.Status, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Failure")
    ElseIf AbortPending Then
      InProgress = False
      AbortPending = False

      Call EzbMsgBox("Download cancelled by user.", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Cancelled Update")
    Else
      Debug_WriteLine("--> Successfully downloaded update")
      If updManager.InstallerRequired() Then
        Call EzbMsgBox("EzBackup is ready to install the update." & Chr(13) & Chr(10) & _
                       "EzBackup will close temporarily and automatically restart after updates have been completed. This may take a few moments. Click OK to continue.", MessageBoxButtons.OK, "Updates")

        Debug_WriteLine("--> Starting installation of update v." & productString & " at " & [Now])
        ' Start update process complete - no suported handeling of codes that may be returned though...
        If updManager.RunUpdateCurrentProcess = 0 Then
          Debug_WriteLine("--> Successfully started update v." & productString)
        Else
          Debug_WriteLine("--> Error installing update v." & productString & " ReturnCode=" & updManager.UpdateReturnCode)
          Call EzbMsgBox("Error installing update. Please contact SOLROTIA for Technical Support.", MessageBoxButtons.OK, "Updates")
        End If
      Else
        Call EzbMsgBox("Updates were downloaded and installed succesfully.", MessageBoxButtons.OK, Nothing)
      End If
    End If

  End Function

  Private Delegate Function CheckForRecoveryCDUpdatesDlgt() As ReturnCodes
  Private Delegate Function DownloadUpdatesDlgt() As ErrorCode

  Private Sub EndDownloadUpdates(ByVal ar As IAsyncResult)
    Dim ReturnVal As ReturnCodes

    Try
      Dim dd As DownloadUpdatesDlgt = CType(ar.AsyncState, DownloadUpdatesDlgt)
      ReturnVal = dd.EndInvoke(ar)

    Catch ex As InvalidCastException
      Debug_WriteLine("--> Ignored error while downloading updates: " & ex.ToString)
      WriteToLog("Ignored error while downloading updates: " & ex.Message)
      Exit Sub

    Catch ex As Exception
      WriteToLog("Error downloading updates: " & ex.ToString)

      ' Clearing InProgress here lets the waiting loop in BeginUpdate end after an error.
      DownloadSuccessful = ReturnCodes.FAILURE
      InProgress = False

      Exit Sub
    End Try

    ' DownloadSuccessful is set before InProgress is cleared, so the wait loop in BeginUpdate
    ' already sees the result when it exits.
    DownloadSuccessful = ReturnVal
    InProgress = False
  End Sub

#End Region

#Region "Recovery Disc Update"

  Private Sub CheckForRecoveryCD()
    ' With no disc image yet, the user is asked to download it. With an image present, only the
    ' newer-version reminder runs.
    If Not updates.HaveRecoveryCDIso() Then
      If EzbMsgBox("It is now time to create your Recovery Disc." & vbCrLf & _
                "Start the download now?", _
                frmEzbMsgBox.EzbMsgBoxButtons.YesNo, "Create Recovery Disc") = frmEzbMsgBox.EzbMsgBoxResult.Yes Then
        BeginCheckForRecoveryCDUpdates()
      End If
    Else
      CheckForUpdatedRecoveryCD()
    End If
  End Sub

  ''' <summary>
  ''' This uses the absolute startup folder, so it does not depend on the current directory.
  ''' </summary>
  Public Function HaveRecoveryCDIso() As Boolean
    Return IO.File.Exists(Application.StartupPath & "\" & RECOVERY_CD_ISO_FILE)
  End Function

  Public Sub BeginCheckForRecoveryCDUpdates()
    If Not DD4Functions.IsInternetConnectionAvailable() Then
      Debug_WriteLine("--> Error in BeginCheckForRecoveryCDUpdates(): No internet connection!")
      Call EzbMsgBox("This feature requires an internet connection", MessageBoxButtons.OK)
      Return
    End If

    ' Relative recovery paths resolve against the current directory, so this makes them point
    ' into the application folder.
    If Environment.CurrentDirectory <> Application.StartupPath Then
      WriteToLog("--> Current Directory is " & Environment.CurrentDirectory & vbCrLf & _
                 "changing to " & Application.StartupPath)
      Environment.CurrentDirectory = Application.StartupPath
    End If

    WriteToLog("Starting check for Recovery Disc updates at " & [Now])

    CheckForRecoveryCDUpdates()
  End Sub

  Public Sub DownLoadRecoveryCD_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles DownLoadRecoveryCD.DoWork
    ' This is read before the blocking download, from the result of IsUpdateAvailable for the
    ' recovery disc component.
    Dim productString As String = updManager.UpdatesRequired.Product(0).Versions(0).Components(0).Version

    ' This will block until the download is completed.
    Dim ReturnCode As ErrorCode = updManager.DownloadUpdate()

    Debug_WriteLine("--> Starting download of Recovery Disc version " & productString & "...")
    WriteToLog("Starting download of Recovery Disc version " & productString & " at " & [Now])

    '----- return the result
    e.Result = ReturnCode
  End Sub

  Public Sub DownLoadRecoveryCD_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DownLoadRecoveryCD.RunWorkerCompleted
    Try
      ' Reading e.Result throws when DoWork raised an exception, so a failed download with an
      ' exception lands in the Catch below.
      If e.Result = ErrorCode.UPDATE_SUCCESSFUL Then
        Debug_WriteLine("--> Download of Recovery Disc completed successfully")

        ' "-1" means no version was ever recorded. Storing "0.0" turns on the newer-disc reminder
        ' in CheckForUpdatedRecoveryCD: a version file line of "1.2" becomes 12, which is greater
        ' than 0.
        If GetSettingFile(LAST_CREATED_RECOVERY_CD_VERSION, "-1").Equals("-1") Then
          UpdateCreatedRecoveryCDVersion("0.0")
        End If

        statusWin.Hide()
        statusWin.Close()
        statusWin = Nothing

        DownloadComplete()
        EnableDisableMainMenu(True)
      Else
        WriteToLog("There was an error downloading Recovery Disc data: " + updManager.Status)
        CloseStatusWindow()
        EnableDisableMainMenu(True)
        EzbMsgBox(updManager.Status, MessageBoxButtons.OK, "Updates")
      End If
    Catch ex As Exception
      WriteToLog("There was an error downloading Recovery Disc data:" & ex.ToString)
      CloseStatusWindow()
      EnableDisableMainMenu(True)
      EzbMsgBox("Error downloading Recovery Disc data: " & ex.Message & vbCrLf & "Please contact SOLROTIA for Technical Support.", MessageBoxButtons.OK, "Updates")
    End Try
  End Sub

  Private Function CheckForRecoveryCDUpdates() As ReturnCodes
    Dim strComponent As String = "EzBackupRecoveryDisc"
    Dim curVersion As String = "0.0"

    '-- Singleton update manager object
    updManager = New SOLROTIA.Update.Manager
    '-- Status window object
    statusWin = New frmUpdateStatus
    '-- Update cancelation object
    AbortPending = False

    Try
      ' Limits the check to the recovery disc component and reads only its first component's
      ' version.
      If updManager.IsUpdateAvailable(CURRENT_VERSION_INFORMATION, RECOVERY_CD_COMPONENT) Then
        ' Notify users that an update exists and start download
        Dim newVersion As String = updManager.UpdatesRequired.Product(0).Versions(0).Components(0).Version

        Debug_WriteLine("--> Found an update (version = " & newVersion & ")")

        OpenStatusWindow()

        EnableDisableMainMenu(False)

        ' Begin background thread to download the Recovery_Disc
        DownLoadRecoveryCD.RunWorkerAsync()

        ' Wait for the background thread to complete so the status window
        ' can be updated as the download progresses.
        Do While DownLoadRecoveryCD.IsBusy
          UpdateStatusWindow()
          Application.DoEvents()
        Loop
      Else
        WriteToLog("No updates found for Recovery Disc version " & curVersion & "! at " & [Now])
        Call EzbMsgBox("EzBackup is unable to get the Recovery Disc data right now. Please try again later.", MessageBoxButtons.OK, "Updates")
        Return ReturnCodes.FAILURE
      End If

    Catch ex As Exception
      WriteToLog("Error retrieving Recovery Disc data: " & ex.ToString)
      Call EzbMsgBox("Error retrieving Recovery Disc data: " & ex.Message & vbCrLf & "Please contact SOLROTIA for Technical Support.", MessageBoxButtons.OK, "Updates")
      statusWin.Hide()
      statusWin.Close()
      statusWin = Nothing
      DownloadComplete()
      EnableDisableMainMenu(True)

      Return ReturnCodes.FAILURE
    End Try

  End Function

  Private Sub OpenStatusWindow()
    ' The title is set only when the window is created here.
    If statusWin Is Nothing Then
      statusWin = New frmUpdateStatus
      statusWin.lblTitle.Text = "EzBackup Recovery Disc Download"
    End If

    statusWin.Clear()
    statusWin.Show()
    statusWin.BringToFront()
    statusWin.Status = "Starting..."
  End Sub

  Private Sub downloadTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles downloadTimer.Tick
    UpdateStatusWindow()
  End Sub

  Private Sub UpdateStatusWindow()
    ' Abort is called only once. Later ticks skip this block because AbortPending is already True.
    If statusWin.AbortRequested And Not AbortPending Then
      AbortPending = True
      updManager.Abort()
      Return
    End If

    ' Progress is assigned only when it changed.
    If statusWin.Progress <> updManager.Progress Then
      statusWin.Progress = updManager.Progress
    End If

    ' After an abort request the manager status is no longer shown, only "Stopping...".
    If AbortPending Then
      statusWin.Status = "Stopping..."
    Else
      statusWin.Status = updManager.Status
      statusWin.TransferRate = updManager.BPSRate
      statusWin.TimeRemaining = updManager.TimeRemaining
    End If
  End Sub

  Private Sub EndDownloadRecoveryCDIso(ByVal ar As IAsyncResult)
    Dim ReturnVal As ErrorCode = ErrorCode.DOWNLOAD_FAILED

    Debug_WriteLine("--> Download of Recovery Disc ended")
    WriteToLog("Finished download of Recovery Disc at " & [Now])

    If AbortPending Then
      AbortPending = False
      statusWin.Status = updManager.Status
    End If

    downloadTimer.Stop()

    Try
      Dim dd As DownloadUpdatesDlgt = CType(ar.AsyncState, DownloadUpdatesDlgt)
      ReturnVal = dd.EndInvoke(ar)

      If ReturnVal = ErrorCode.UPDATE_SUCCESSFUL Then
        Debug_WriteLine("--> Download of Recovery Disc completed successfully")

        If GetSettingFile(LAST_CREATED_RECOVERY_CD_VERSION, "-1").Equals("-1") Then
          UpdateCreatedRecoveryCDVersion("0.0")
        End If

        DownloadComplete()
      Else
        WriteToLog("There was an error downloading Recovery Disc data: " + updManager.Status)
        EzbMsgBox(updManager.Status, MessageBoxButtons.OK, "Updates")
      End If

    Catch ex As Exception
      WriteToLog("There was an error downloading Recovery Disc data:" & ex.ToString)
      EzbMsgBox("Error downloading Recovery Disc data: " & ex.Message & vbCrLf & "Please contact SOLROTIA for Technical Support.", MessageBoxButtons.OK, "Updates")
      statusWin.Hide()
      statusWin.Close()
      statusWin = Nothing

      EnableDisableMainMenu(True)
    End Try

    CloseStatusWindow()
    InProgress = False
  End Sub

  Private Sub DownloadComplete()
    Try
      EzbMsgBox("Recovery Disc data was successfully downloaded. " & vbCrLf & _
      "You are now ready to create your Recovery Disc", MessageBoxButtons.OK, "Download Complete")
    Catch ex As Exception
      WriteToLog("There was an error downloading Recovery Disc data:" & ex.ToString)
      EzbMsgBox("Error downloading Recovery Disc data: " & ex.Message & vbCrLf & "Please contact SOLROTIA for Technical Support.", MessageBoxButtons.OK, "Updates")
    End Try
  End Sub

  ''' <summary>
  ''' statusWin is set to Nothing, so it must be recreated before it is used again. OpenStatusWindow
  ''' does this when it is Nothing.
  ''' </summary>
  Private Sub CloseStatusWindow()
    statusWin.Hide()
    statusWin.Close()
    statusWin = Nothing

    If downloadTimer.Enabled Then
      downloadTimer.Stop()
    End If
  End Sub

  Private Sub CheckForUpdatedRecoveryCD()
    Dim LastCreatedVersion As String
    Dim CurrentVersion As String

    Try
      ' Read from the startup folder, as HaveRecoveryCDIso looks for the image, whatever the
      ' current directory.
      Dim sr As IO.StreamReader = IO.File.OpenText(Application.StartupPath & "\" & RECOVERY_CD_VERSION_FILE)
      CurrentVersion = sr.ReadLine()
      sr.Close()
    Catch ex As IO.IOException
      WriteToLog("Error updating last created Recovery Disc version: " & ex.Message)
      EzbMsgBox("Error updating last created Recovery Disc version: " & ex.Message, MessageBoxButtons.OK)
      Return
    End Try

    LastCreatedVersion = GetSettingFile(LAST_CREATED_RECOVERY_CD_VERSION, "-1")

    ' No recorded version means no disc download has been recorded, so there is nothing to compare
    ' against and no reminder.
    If LastCreatedVersion.Equals("-1") Then
      Return
    End If

    ' Dots are removed before comparing, so "3.2" becomes 32 and "3.1" becomes 31, and only a
    ' larger result shows the reminder.
    If Convert.ToDouble(CurrentVersion.Replace(".", "")) > Convert.ToDouble(LastCreatedVersion.Replace(".", "")) Then
      DisplayUpdatedRecoveryCDReminder()
    End If

  End Sub

  Private Sub DisplayUpdatedRecoveryCDReminder()
    Const MSG As String = "The Recovery Disc was updated. We recommend that you create a new Recovery Disc." & vbCrLf & _
      "Do you want to create a new Recovery Disc now?"
    Dim result As DialogResult

    result = EzbMsgBox(MSG, frmEzbMsgBox.EzbMsgBoxButtons.YesNo, "Recovery Disc Updated")
    If result = DialogResult.Yes Then
      m_GoToCreateRecoveryCDscreen = True
      MainForm.Show()
    End If

  End Sub

  Public Function UpdateCreatedRecoveryCDVersion(Optional ByVal version As String = "") As ReturnCodes
    Debug_WriteLine("--> Updating last created Recovery Disc version...")

    Try
      ' An empty version means the first line of the recovery disc version file is stored. An
      ' explicit value such as "0.0" is stored as given.
      If version = "" Then
        Dim sr As IO.StreamReader = IO.File.OpenText(Application.StartupPath & "\" & RECOVERY_CD_VERSION_FILE)
        version = sr.ReadLine()
        sr.Close()
      End If

      SaveSettingFile(LAST_CREATED_RECOVERY_CD_VERSION, version)

    Catch ex As IO.IOException
      WriteToLog("Error updating last created Recovery Disc version: " & ex.Message)
      EzbMsgBox("Error updating last created Recovery Disc version: " & ex.Message, MessageBoxButtons.OK)
      Return ReturnCodes.FAILURE
    End Try

    Return ReturnCodes.SUCCESS
  End Function
#End Region

End Module
