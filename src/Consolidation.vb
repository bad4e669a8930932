' Runs snapshot consolidation in two ways: through an interactive wizard and as a direct call made
' during image creation. The wizard fills the backup-drive list from RestorePoints.
' StartSnapShotConsolidation then copies the chosen combo indices into mySysInfo.Consolidation,
' starts the background worker and refreshes the progress screen from mySysInfo.ProgressBarInfo
' until the worker stops. DoWork reads those stored indices to locate the volume's text file and
' calls EzImage.ConsolidateSnapFiles, and the completed handler reports the outcome. The
' ConsolidateSnapShots function makes the same library call on the calling thread.
Imports System.ComponentModel
Imports System.IO
Imports ezBackupAPI
Module Consolidation
    ''' <summary>
    ''' One shared worker, whose DoWork and RunWorkerCompleted events are bound to the handlers
    ''' below through Handles.
    ''' </summary>
    Private WithEvents ConsolidateSnap As New BackgroundWorker

    Sub ConsolidateSnapShots()
        SetArrows("True", "False", "True", "Snap Files Consolidation")
        ListAllAvalible_VhdFiles()
        With MainForm
            .cmbBackupDrive2.Items.Clear()
            ' When there are no devices, the message is shown and the list stays empty, but the
            ' consolidation panel is still opened below.
            If RestorePoints.TotalDevices = 0 Then
                EzbMsgBox("There is no valid snapshot files to consolidate.", frmEzbMsgBox.EzbMsgBoxButtons.OK, "Snapshot Consolidation Wizard")
            Else
                For i = 1 To RestorePoints.TotalDevices
                    ' Devices is zero-based, hence i - 1. SelectedIndex is reset to 0 on every
                    ' pass, so with three devices the first entry ends up selected.
                    .cmbBackupDrive2.Items.Add(Rem_Zbs_Pc(RestorePoints.Devices(i - 1).DevicePath))
                    .cmbBackupDrive2.SelectedIndex = 0
                Next
            End If
        End With
        mySysInfo.Consolidation.Sender = "Tool Bar"
        MainForm.ViewPanel(MainForm.PanelConsolidateSnapshots)
    End Sub
    Sub StartSnapShotConsolidation()
        With MainForm
            ' The indices go through mySysInfo because DoWork reads them from there rather than
            ' from the controls.
            mySysInfo.Consolidation.Drive = .cmbBackupDrive2.SelectedIndex
            mySysInfo.Consolidation.User = .cmbUserIdName2.SelectedIndex
            mySysInfo.Consolidation.Volume = .cmbVolume2.SelectedIndex

            mySysInfo.Consolidation.RestorePoint = .cmbImageBackup2.SelectedIndex
            mySysInfo.Consolidation.SnapFileIndex = .cmbSnapshot2.SelectedIndex
        End With

        mySysInfo.ProgressBarInfo.User = "Consolidate Snap Files"
        mySysInfo.ProgressBarInfo.Header = "Consolidateing snap files in progress...."

        mySysInfo.AllowClosingForm = "NO"
        StartProgressBarScreen(0)

        MainForm.uxplbarNavigationBar.Enabled = True
        EnableDisableMainMenu(False)

        Control.CheckForIllegalCrossThreadCalls = False

        ConsolidateSnap.RunWorkerAsync()
        ' The UI thread waits here and calls DoEvents to keep the form responsive, so the history
        ' panel reloads only after the worker has finished.
        Do While ConsolidateSnap.IsBusy
            With MainForm
                .UltraProgressScreen.Value = mySysInfo.ProgressBarInfo.Percent
                .LabelProgressScreeenFooter.Text = mySysInfo.ProgressBarInfo.Footer
            End With
            Application.DoEvents()
        Loop
        MainForm.LoadHistoryPanel()
    End Sub
    Sub ConsolidateSnap_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ConsolidateSnap.DoWork
        Dim drv, usr, vlm, nrp, sfi As Integer
        drv = mySysInfo.Consolidation.Drive
        usr = mySysInfo.Consolidation.User
        vlm = mySysInfo.Consolidation.Volume

        nrp = mySysInfo.Consolidation.RestorePoint
        sfi = mySysInfo.Consolidation.SnapFileIndex

        ' The index chain resolves drive, then user, then restore point, then volume, which gives
        ' the text file path passed to the library.
        Dim path As String = RestorePoints.Devices(drv).UserID(usr).UserRestorePoints(nrp).Volume(vlm).VolumeTxtFilePath
        ' The return code is placed in e.Result for the completed handler.
        e.Result = EzImage.ConsolidateSnapFiles(sfi, AddressOf Restore.GetProgressDelegate, path, 1)
    End Sub
    Private Sub ConsolidateSnap_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ConsolidateSnap.RunWorkerCompleted
        Application.DoEvents()
        ' The error is checked first because reading e.Result after DoWork has thrown raises an
        ' exception.
        If Not (e.Error Is Nothing) Then
            EzbMsgBox("Error consolidating snap files: " & e.Error.Message, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Snapshot Consolidation Wizard")
        ElseIf e.Result = ReturnCodes.SUCCESS Then
            EzbMsgBox("Consolidation Completed Succesfful", "This window closes automatically in {0} seconds...", 10, frmEzbMsgBox.EzbMsgBoxResult.OK, frmEzbMsgBox.EzbMsgBoxButtons.OK, Nothing)
        Else
            ' Any return code other than SUCCESS is passed on for a typed error message.
            NotefyUserWithTypeOfError("Consolidate Snap Files", CInt(e.Result))
        End If
    End Sub

    ''' <summary>
    ''' Consolidates Image Files as part of image creation
    ''' </summary>
    Public Function ConsolidateSnapShots(ByVal indexFilePath As String, ByVal selectedSnapIndex As Integer, Optional ByVal progressCallback As EzImage.CreateImageProgressDelegate = Nothing) As ReturnCodes
        Dim res As ReturnCodes = ReturnCodes.FAILURE
        Debug_WriteLine("--> Consolidating image snapshot(s) " & selectedSnapIndex & ", index file '" & indexFilePath & "'...")
        ' The default callback and copy status are used only when the caller supplies no callback.
        If (progressCallback Is Nothing) Then
            progressCallback = AddressOf UpdateCreateImageFileProgress
            m_CopyStatus = CopyStatus.acpImageCopyInProgress
        End If
        ' The in-progress flag is set for the length of the library call and cleared after it
        ' returns, whether or not it succeeded.
        EzImage.CreateImageInProgress = True
        res = EzImage.ConsolidateSnapFiles(selectedSnapIndex, progressCallback, indexFilePath, 1)
        If (res = ReturnCodes.SUCCESS) Then
            Debug_WriteLine("--> Successfully consolidated image snapshot(s) " & selectedSnapIndex & ", index file '" & indexFilePath & "' at " & Now)
        Else
            Debug_WriteLine("--> Error (" & res & ") consolidating image snapshot(s) " & selectedSnapIndex & ", index file '" & indexFilePath & "': " & EzImage.ErrorMessage(res) & " at " & Now)
        End If
        EzImage.CreateImageInProgress = False
        Return (res)

    End Function
End Module
