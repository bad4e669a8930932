' Drives the main window's navigation bar and its Next, Back and Cancel buttons, routing each
' click to the routine for the current step. The bar handler picks what the Rebuild group does
' from the active unit's ProductType. The three buttons all dispatch on the shared
' RequestedFunction string, so the same button acts differently on each page. Data comes from
' mySysInfo.Devices and the ActiveDupliDisk index, which the called routines also use.
Imports System.Security.Cryptography
Imports System.Security.Permissions
Imports System.Security.AccessControl
Imports Infragistics.Win.UltraWinDataSource
Imports DPS.Update
Imports DPS.Device
Imports DPS.eWebSDK.Enums
Imports Microsoft.Win32.SafeHandles
Imports SwkClientServices2005
Imports System.Text.RegularExpressions
Imports System.Security
Imports System.Threading.Thread


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so their events can be bound with Handles clauses in this class.
    ''' </summary>
    Private WithEvents udsImageSnapHistory As Infragistics.Win.UltraWinDataSource.UltraDataSource
    Private WithEvents ugrdImageSnapHistory As Infragistics.Win.UltraWinGrid.UltraGrid
    Private WithEvents UltraFormattedTextEditor1 As Infragistics.Win.FormattedLinkLabel.UltraFormattedTextEditor
    Private WithEvents tvJobListFiles As Infragistics.Win.UltraWinTree.UltraTree


    ''' <summary>
    ''' The Rebuild group's text is set on every group change, before the key is tested, so the
    ''' Select Case below always sees text that matches the active unit.
    ''' </summary>
    Private Sub uxplbarNavigationBar_ActiveGroupChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.GroupEventArgs) Handles uxplbarNavigationBar.ActiveGroupChanged

        Dim strKey As String = e.Group.Key
        ' The Rebuild group's text follows the active unit (discovery leaves the last unit's text).
        uxplbarNavigationBar.Groups("Rebuild").Text = If(mySysInfo.Devices(ActiveDupliDisk).DupliInfo.ProductType = "Duplicator", "Duplicate", "Rebuild")
        '|----------------------------------------------------------------------------------------
        '|   Group Selection for Rebuild
        '|----------------------------------------------------------------------------------------
        If strKey = "Rebuild" Then
            uxplbarNavigationBar.Enabled = True
            uxplbarNavigationBar.SelectedGroup = uxplbarNavigationBar.Groups("Rebuild")
            uxplbarNavigationBar.Groups("Information").Enabled = False
            ' Example: a unit whose ProductType is "Duplicator" gives the text "Duplicate", which
            ' runs DuplicatorManager; any other ProductType gives "Rebuild" and runs
            ' RebuildMirrorDrive.
            Select Case uxplbarNavigationBar.Groups("Rebuild").Text
                Case "Rebuild"
                    RebuildMirrorDrive()
                Case "Duplicate"
                    DuplicatorManager()
            End Select

            '|---------------------------------------------------------------------------------------
            '| Send all EC to Home/Maintenance page
            '|---------------------------------------------------------------------------------------
        ElseIf strKey = "Home" Then
            ' Home disables the Rebuild, Configuration and Information groups, so Home is the only
            ' group this branch leaves enabled.
            SetArrows("False", "False", "False", "")
            uxplbarNavigationBar.Enabled = True
            uxplbarNavigationBar.SelectedGroup = uxplbarNavigationBar.Groups("Home")
            uxplbarNavigationBar.Groups("Rebuild").Enabled = False
            uxplbarNavigationBar.Groups("Configuration").Enabled = False
            uxplbarNavigationBar.Groups("Information").Enabled = False     ' Information Tool Bar Temp.Disabled
            ViewPanel(PanelRaidDevices)
            '|--------------------------------------------------------------------------------------
            '| Configuration
            '|-------------------------------------------------------------------------------------
        ElseIf strKey = "Configuration" Then
            LoadConfigurationPanl()
        ElseIf strKey = "Information" Then

        End If


    End Sub '"End Sub uxplbarNavigationBar_ActiveGroupChanged"--------------------------------------------------

    ''' <summary>
    ''' Only calls DisabllAllPanels; it shows no panel itself.
    ''' </summary>
    Public Sub LoadSchedulePanel()
        DisabllAllPanels()
    End Sub

    Public Sub LoadHistoryPanel()

    End Sub  'Loading HistoryPanel

    ''' <summary>
    ''' Clears the source list first so repeated clicks don't add duplicates, then adds each
    ''' device's productid in index order 0 to TotalDevices - 1; with zero devices the list stays
    ''' empty.
    ''' </summary>
    Private Sub ComboBoxSourceDrive_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim myDefaultSourceDrive(mySysInfo.TotalDevices) As String
        For lclp As Integer = 1 To mySysInfo.TotalDevices
            myDefaultSourceDrive(lclp - 1) = mySysInfo.Devices(lclp - 1).productid
        Next
        cmbSourceDrive.Items.Clear()
        For lclp As Integer = 1 To mySysInfo.TotalDevices
            cmbSourceDrive.Items.Add(mySysInfo.Devices(lclp - 1).productid)
        Next
    End Sub

    ''' <summary>
    ''' The main menu and the navigation bar are disabled before DrivesSelection runs, so the user
    ''' can't switch groups while choosing drives.
    ''' </summary>
    Private Sub LabelConfigureDrives_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelConfigureDrives.Click
        EnableDisableMainMenu(False)
        uxplbarNavigationBar.Enabled = False
        DrivesSelection()

    End Sub  '"End LabelConfigureDrives_Click"--------------------------------------------------------

    ''' <summary>
    ''' Rebuilds the destination list from every device except the one chosen as source, comparing
    ''' entries of the form drive letter, backslash, productid. Example: with devices "E:\A" and
    ''' "F:\B" and source "E:\A", only "F:\B" is listed.
    ''' </summary>
    Private Sub cmbSourceDrive_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSourceDrive.DropDownClosed
        Dim strSelection As String

        cmbDestDrive.Items.Clear()
        For lclp As Integer = 1 To mySysInfo.TotalDevices
            strSelection = mySysInfo.Devices(lclp - 1).DriveLatter & "\" & mySysInfo.Devices(lclp - 1).productid
            ' The empty branch skips the source device so it can't also be picked as the
            ' destination.
            If strSelection = cmbSourceDrive.Text Then

            Else
                cmbDestDrive.Items.Add(mySysInfo.Devices(lclp - 1).DriveLatter & "\" & mySysInfo.Devices(lclp - 1).productid)
                ' Set after each add, so it keeps pointing at the first entry. If no device
                ' differs from the source, the list stays empty and nothing is selected.
                cmbDestDrive.SelectedIndex = 0
            End If
        Next
    End Sub

    ' Flexiable Next Button -----------------------------------------------
    Private Sub PicNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicNext.Click
        ' Next dispatches on the RequestedFunction string, so each case must match exactly,
        ' spelling included ("Rebuild Conformation"). A value with no case makes
        ' Next do nothing.
        Select Case RequestedFunction
            ' Each case starts the action for the page named by RequestedFunction. The called
            ' routine is expected to set RequestedFunction for the next page.
            Case "Drives Configuration"  'From Configuration Configure Drives
                DriveConfigurationSetup()
            Case "Rebuild Conformation"
                StartRebuildRequest(ActiveDupliDisk)
            ' This string must match exactly the value assigned to RequestedFunction, including
            ' its spelling.
            Case "Duplicattor_3"
                PopulateDuplicator3Devices()
            Case "Duplicator_2"
                StartDuplicationRequest(ActiveDupliDisk)
            Case "Preferences"
                SetPreferences()
            Case "Set Schedules"
                SaveSchedules()
            Case "Firmware - Location Selector"
                StartFirmwareUpgrade()
            Case "Loading Restore Bar"
                SelectRestoreType()
            Case "Duplicate Drives"
                StartDiskCopy("Tools Bar")
        End Select
    End Sub ' nextButton
    ''' <summary>
    ''' Back sends Drives Configuration and Rebuild Conformation to the configuration panel, and
    ''' Preferences and the About page to the last selected bar. Every other value, Firmware
    ''' included, goes to the home panel, so Back always lands somewhere.
    ''' </summary>
    Private Sub PicBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicBack.Click
        Select Case RequestedFunction
            Case "Drives Configuration" 'From Drive Collection Page
                LoadConfigurationPanl()
            Case "Preferences"
                ReLoadLastSelectedBar()
            Case "Help->AboutEzBackup"
                ReLoadLastSelectedBar()
            Case "Rebuild Conformation"
                LoadConfigurationPanl()
            Case "Firmware - Location Selector"
                LoadHomePanel()
            Case Else
                LoadHomePanel()
        End Select
    End Sub ' Back Button

    ''' <summary>
    ''' Cancel asks for confirmation with a message built from RequestedFunction, for example
    ''' "Cancel Rebuilding?". Rebuilding and Duplicating both call CancelRebuild, while the four
    ''' backup, copy, disk-creation and firmware states call CancelBackup_Restore. Answering No
    ''' leaves the operation untouched.
    ''' </summary>
    Private Sub PicCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicCancel.Click
        Dim result As DialogResult
        Select Case RequestedFunction
            Case "Rebuilding" 'Rebuilding
                ' EzbMsgBox's result is cast to DialogResult so it can be compared with
                ' DialogResult.Yes.
                result = CType(EzbMsgBox("Cancel " & RequestedFunction & "?", MessageBoxButtons.YesNo, "Rebuild"), DialogResult)
                If result = DialogResult.Yes Then
                    CancelRebuild()
                End If
            Case "Duplicating" 'Duplicating
                result = CType(EzbMsgBox("Cancel " & RequestedFunction & "?", MessageBoxButtons.YesNo, "Duplication"), DialogResult)
                If result = DialogResult.Yes Then
                    CancelRebuild()
                End If
            Case "Image Backup"
                result = CType(EzbMsgBox("Cancel " & RequestedFunction & "?", MessageBoxButtons.YesNo, Nothing), DialogResult)
                If result = DialogResult.Yes Then
                    CancelBackup_Restore()
                End If
            Case "Disk Copy"
                result = CType(EzbMsgBox("Cancel " & RequestedFunction & "?", MessageBoxButtons.YesNo, Nothing), DialogResult)
                If result = DialogResult.Yes Then
                    CancelBackup_Restore()
                End If
            Case "Creating Disk"
                result = CType(EzbMsgBox("Cancel " & RequestedFunction & "?", MessageBoxButtons.YesNo, Nothing), DialogResult)
                If result = DialogResult.Yes Then
                    CancelBackup_Restore()
                End If
            Case "Programming Firmware"
                result = CType(EzbMsgBox("Cancel " & RequestedFunction & "?", MessageBoxButtons.YesNo, Nothing), DialogResult)
                If result = DialogResult.Yes Then
                    CancelBackup_Restore()
                End If
            ' Any state with no running operation to cancel goes to LoadHistoryPanel without
            ' asking for confirmation.
            Case Else
                LoadHistoryPanel()
        End Select
    End Sub ' CANCEL

End Class
