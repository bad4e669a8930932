' Holds the MainForm event handlers for menus, log viewers, the device configuration tabs, and the
' checkbox tree that shows the files of mounted images. The configuration tabs share the device
' index read from ActiveDupliDisk and the RTF help entries in ConfigurationTabs, which are matched
' to tabs by a fixed index from 0 to 5. Log handlers open or reset log files in Notepad. The tree
' is filled one folder level at a time by AddFileSystemTree and PopulateFileTreeNode.
' Right-clicking the job tree builds an UnMount submenu whose items carry the root node paths that
' UnMountVolume later reads from each item's Tag.
Imports System.IO
Imports DPS.Update
Imports DPS.CDDVD
Imports System.Threading
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Web
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinTabControl


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Global Variables"

    ''' <summary>
    ''' Appends a separator, a Create Disk item, another separator and a Consolidate item to the
    ''' image menu; only the Consolidate item receives the snapshot path in its Tag.
    ''' </summary>
    Private Sub AddSnapFileMenues(ByVal File As String)
        ImageMenuTools.Items.Add("-")
        ImageMenuTools.Items.Add("Create Disk", Nothing, AddressOf VhdFileFunction.mnuCreateImageFromSnapshot_Click)
        ImageMenuTools.Items.Add("-")
        ImageMenuTools.Items.Add("Consolidate", Nothing, AddressOf Consolidation.mnuConsolidateSnap_Click).Tag = File
    End Sub

    Private Sub SwitchToCalanderView_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SwitchToCalanderView.LinkClicked
        ViewPanel(PanelHistory2)
    End Sub

    Private Sub SwitchToTreeView_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SwitchToTreeView.LinkClicked
        ViewPanel(PanelHistory)
    End Sub

#End Region

#Region "Update Control Panel"

#End Region

#Region "Recovery Media - Create and Options"

    ''' <summary>
    ''' Unlicensed users are stopped at once. If the recovery ISO is missing and the user answers
    ''' OK, any earlier download file is removed before a fresh update check starts. When the ISO is
    ''' already present, this handler does nothing further.
    ''' </summary>
    Private Sub mnuCreateRecoveryCD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCreateRecoveryCD.Click
        If mySysInfo.License <> "Valid" Then
            ModuleFuncs.EzbMsgBox("You need to activate EzBackup to use this feature.", MessageBoxButtons.OK, "Create Recovery Disc...")
            Exit Sub
        End If

        If Updates.HaveRecoveryCDIso() = False Then
            If ModuleFuncs.EzbMsgBox("EzRaid first needs to download the Recovery Disc data from the web. Get it now?", frmEzbMsgBox.EzbMsgBoxButtons.OKCancel, "Updates") = frmEzbMsgBox.EzbMsgBoxResult.OK Then
                ' Errors while deleting are ignored, so a missing or locked file does not block
                ' the update check.
                Try : File.Delete(DOWNLOADPATH) : Catch ex As Exception : End Try

                Updates.BeginCheckForRecoveryCDUpdates()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub UpdateCdDvdList_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles UpdateCdDvdList.LinkClicked
    End Sub

    Private Sub ViewEzMountLogs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If IO.File.Exists(m_EzMountLog) Then
            System.Diagnostics.Process.Start("NotePad", m_EzMountLog)
        Else
            ModuleFuncs.EzbMsgBox("No logs were found.", MessageBoxButtons.OK, "View EzMount Logs")
        End If
    End Sub

    Private Sub ClearEzMountLogs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If IO.File.Exists(m_EzMountLog) Then
            IO.File.Delete(m_EzMountLog)
        Else
            ModuleFuncs.EzbMsgBox("No logs were found.", MessageBoxButtons.OK, "Clear EzMount Logs")
        End If
    End Sub

#End Region

#Region "FUNC to get access to settings"

    Private Sub MnuQuickSnapshot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuQuickSnapshot.Click
        Configuration.SetSwapRegValue("Take.Quick.Snapshot", "Yes")
    End Sub

    Private Sub MnuDiskCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDiskCopy.Click
        LoadPanelCopyDrive()
    End Sub

#End Region

#Region "Log Viewers"

    Private Sub mnuViewMonitorLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewMonitorLogs.Click
        If IO.File.Exists(m_MonitorLog) Then
            System.Diagnostics.Process.Start("NotePad", m_MonitorLog)
        Else
            ModuleFuncs.EzbMsgBox("No monitor program logs were found.", MessageBoxButtons.OK, "View Monitor Program Logs")
        End If
    End Sub

    Private Sub mnuViewDLLLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewDLLLogs.Click
        If IO.File.Exists(m_EzImageDllLog) Then
            System.Diagnostics.Process.Start("NotePad", m_EzImageDllLog)
        Else
            ModuleFuncs.EzbMsgBox("No EzImade.dll logs were found.", MessageBoxButtons.OK, "View EzImage.dll Logs")
        End If
    End Sub

    Private Sub mnuViewEzMountLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewEzMountLogs.Click
        If IO.File.Exists(m_EzMountLog) Then
            System.Diagnostics.Process.Start("NotePad", m_EzMountLog)
        Else
            ModuleFuncs.EzbMsgBox("No logs were found.", MessageBoxButtons.OK, "View EzMount Logs")
        End If
    End Sub

    Private Sub mnuViewApplicationLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewApplicationLog.Click
        ' Creates the log with a single header line when it does not exist, so Notepad always
        ' opens an existing file.
        If Not IO.File.Exists(m_LogFile) Then
            Dim sw As IO.StreamWriter
            sw = IO.File.CreateText(m_LogFile)
            sw.WriteLine("Log Cleared at " & Now())
            sw.Close()
        End If

        System.Diagnostics.Process.Start("NotePad", m_LogFile)
    End Sub

    Private Sub mnuClearApplicationLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearApplicationLogs.Click
        ClearLogFile(m_LogFile)
    End Sub

    Private Sub mnuClearMonitorLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearMonitorLogs.Click
        ClearLogFile(m_MonitorLog)
    End Sub

    Private Sub mnuClearDLLLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearDLLLogs.Click
        ClearLogFile(m_EzImageDllLog)
    End Sub

    ''' <summary>
    ''' Deletes the EzMount log outright instead of passing it to ClearLogFile as the other clear
    ''' handlers do.
    ''' </summary>
    Private Sub mnuClearEzMountLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearEzMountLogs.Click
        If IO.File.Exists(m_EzMountLog) Then
            IO.File.Delete(m_EzMountLog)
        Else
            ModuleFuncs.EzbMsgBox("No logs were found.", MessageBoxButtons.OK, "Clear EzMount Logs")
        End If
    End Sub

#End Region

#Region "Menu Tools"

    ''' <summary>
    ''' Copies each stored HardwareProperty value into its label, then shows the hardware panel.
    ''' </summary>
    Private Sub MenuHardwareProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHardwareProperties.Click
        Dim min As Byte = 0
        Dim max As Byte = 1
        ModuleFuncs.SetArrows("True", "False", "False", "View Hardware Properties")
        lblSourceID.Text = HardwareProperty.SourceID
        lblSourceDriveSerial.Text = HardwareProperty.SourceDriveSerial
        lblSourceDriveCapacity.Text = HardwareProperty.SourceDriveCapacity
        lblDestDriveID.Text = HardwareProperty.DestDriveID
        lblDestDriveSerial.Text = HardwareProperty.DestDriveSerial
        lblDestDriveCapacity.Text = HardwareProperty.DestDriveCapacity
        lblLastImageBackup.Text = HardwareProperty.LastImageBackup
        lblLastImageRestore.Text = HardwareProperty.LastImageRestore
        lblBackupMode.Text = HardwareProperty.BackupMode
        lblActivationStatus.Text = HardwareProperty.ActivationStatus
        ViewPanel(PanelHardwareProperties)
    End Sub

    Private Sub UltraTabBuzzerControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraTabBuzzerControl.Click

    End Sub

    ''' <summary>
    ''' Loads the selected tab's values for the active device and shows that tab's RTF help text.
    ''' </summary>
    Private Sub UltraTabControl_ActiveTabChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles UltraTabControl.ActiveTabChanged
        Dim Device As Byte = CByte(ActiveDupliDisk)
        Dim Index As Integer

        ' Changes made to the tabs while the form is still loading are ignored.
        If Not FormIsLoaded = "YES" Then Exit Sub

        ' Records the tab key on the device so the last selected tab is kept with that device's
        ' configuration.
        mySysInfo.Devices(Device).DupliInfo.Configuration.SelectedTab = e.Tab.Key

        ' Index selects the help entry: Array 0, General 1, Startup 2, Buzzer 3, RaidUnit 4,
        ' HostUnit 5. Array and General exit early, so they keep the restore button hidden and
        ' leave the tooltips unchanged.
        Select Case e.Tab.Key
            Case "Array"
                LoadArrayValues(Device)
                Index = 0
                RestoreFactoryDefault.Visible = False   'Hide the restore buttons...

                ' Rtf is set after Text, so the formatted help is what remains in the box.
                RTBoxConfiguration.Clear()
                RTBoxConfiguration.Text = ConfigurationTabs(Index).Text
                RTBoxConfiguration.Rtf = ConfigurationTabs(Index).Rtf
                Exit Sub

            Case "General"
                LoadGeneralTabValues(Device)
                Index = 1
                RestoreFactoryDefault.Visible = False   'Hide the restore buttons...

                RTBoxConfiguration.Clear()
                RTBoxConfiguration.Text = ConfigurationTabs(Index).Text
                RTBoxConfiguration.Rtf = ConfigurationTabs(Index).Rtf
                Exit Sub

            Case "Startup"
                LoadStartupValues()
                Index = 2

            Case "Buzzer"
                LoadBuzzerValues()
                Index = 3

            Case "RaidUnit"
                LoadRaidUnitValues()
                Index = 4

            Case "HostUnit"
                LoadHostUnitValues()
                Index = 5

            ' Channels and Duplicator do not set Index, so it keeps its default of 0 and entry 0
            ' is shown.
            Case "Channels"
                LoadChannelsValues()

            Case "Duplicator"
                LoadDuplicatorSettingValues()

        End Select

        RTBoxConfiguration.Clear()
        RTBoxConfiguration.Text = ConfigurationTabs(Index).Text
        RTBoxConfiguration.Rtf = ConfigurationTabs(Index).Rtf

        'The restore button is shown only while no rebuild is in progress
        RestoreFactoryDefault.Visible = Not mySysInfo.Devices(Device).DupliInfo.RebuildIsInProgress

        ' Tooltips are built from the tab key; for "Buzzer" they read "Save Startup Buzzer" and
        ' "Restore Factory", a new line, then "Buzzer Setting".
        SetToolTip(SaveConfigurationSetting, "Save Startup " & e.Tab.Key)
        SetToolTip(RestoreFactoryDefault, "Restore Factory" & vbNewLine & e.Tab.Key & " Setting")
    End Sub

    ''' <summary>
    ''' Writes one of the device's 512-byte buffers to the log as 32 lines of 16 hex bytes, after a
    ''' heading line that holds the buffer name.
    ''' </summary>
    Sub DumpBuffers(ByVal Device As Byte, ByVal Buffer As String)

        Dim Line As String = ""
        Dim HexChar As String
        Dim hexNumber(512) As Byte
        Dim index As Integer
        Dim index1 As Integer
        Dim index2 As Integer
        ' A name that matches none of the three cases leaves hexNumber all zeros, so 32 lines of
        ' "00" are logged.
        Select Case Buffer
            Case "Array Buffer"
                For index = 1 To 512
                    hexNumber(index - 1) = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(index - 1)
                Next
            Case "Configuration Buffer"
                For index1 = 1 To 512
                    hexNumber(index1 - 1) = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(index1 - 1)
                Next
            Case "Rebuild Buffer"
                For index2 = 1 To 512
                    hexNumber(index2 - 1) = mySysInfo.Devices(Device).DupliInfo.RebuildBuffer(index2 - 1)
                Next
        End Select

        WriteToLog(Buffer)
        For ConsoleLine As Integer = 1 To 32

            Line = ""
            For StringIndex As Integer = 1 To 16
                HexChar = Hex$(hexNumber(((ConsoleLine - 1) * 16) + (StringIndex - 1)))
                ' Hex$ drops leading zeros, so values below 16 are padded; 10 gives "A", which
                ' becomes "0A".
                If hexNumber(((ConsoleLine - 1) * 16) + (StringIndex - 1)) < 16 Then HexChar = "0" & HexChar
                Line = Line & HexChar & " "
            Next

            WriteToLog(Line)
        Next

    End Sub

    Private Sub UltraTabControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraTabControl.Click

    End Sub

    ''' <summary>
    ''' On and off times only apply to the "Beep On/Off" mode, so they are enabled only for that
    ''' mode. Every buzzer combo box then calls the same change check.
    ''' </summary>
    Private Sub CBBuzzerModeControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBBuzzerModeControl.SelectedIndexChanged
        If CBBuzzerModeControl.Text = "Beep On/Off" Then
            CBBuzzerOnTime.Enabled = True
            CBBuzzerOffTime.Enabled = True
        Else
            CBBuzzerOnTime.Enabled = False
            CBBuzzerOffTime.Enabled = False
        End If

        IsAnyBuzzerValesHasBeenChanged()
    End Sub

    Private Sub CBBeepAtStartupIfFail_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBBeepAtStartupIfFail.SelectedIndexChanged
        IsAnyBuzzerValesHasBeenChanged()
    End Sub

    Private Sub CBBeepAtStartupIfSingle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBBeepAtStartupIfSingle.SelectedIndexChanged
        IsAnyBuzzerValesHasBeenChanged()
    End Sub

    Private Sub CBBuzzerOff_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBBuzzerOff.SelectedIndexChanged
        IsAnyBuzzerValesHasBeenChanged()
    End Sub

    Private Sub CBBuzzerOffTime_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBBuzzerOffTime.SelectedIndexChanged
        IsAnyBuzzerValesHasBeenChanged()
    End Sub

    Private Sub CBBuzzerOnTime_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBBuzzerOnTime.SelectedIndexChanged
        IsAnyBuzzerValesHasBeenChanged()
    End Sub

    ''' <summary>
    ''' The TabCollection numbers match the help indexes used when tabs change (Startup 2 to
    ''' HostUnit 5). A Startup restore also marks the device's startup settings invalid.
    ''' </summary>
    Private Sub RestoreFactoryDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreFactoryDefault.Click
        Dim ActiveDevice As Byte = CByte(ActiveDupliDisk)
        Dim TabCollection As Byte
        Select Case UltraTabControl.SelectedTab.Key
            Case "Startup"
                TabCollection = 2
                mySysInfo.Devices(ActiveDevice).DupliInfo.Configuration.Start.Valid = "NO"
            Case "Buzzer"
                TabCollection = 3
            Case "RaidUnit"
                TabCollection = 4
            Case "HostUnit"
                TabCollection = 5
        End Select
        ' Only the Startup values are reloaded afterwards, whichever tab was restored.
        RestoreFactorySetting(ActiveDevice, TabCollection)
        LoadStartupValues()
    End Sub

    Private Sub MenuViewDupliDiskLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewDupliDiskLog.Click
        If Not IO.File.Exists(m_LogFile) Then
            Dim sw As IO.StreamWriter
            sw = IO.File.CreateText(m_LogFile)
            sw.WriteLine("Log Cleared at " & Now())
            sw.Close()
        End If

        System.Diagnostics.Process.Start("NotePad", m_LogFile)
    End Sub

    Private Sub MenuClearDupliDiskLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuClearDupliDiskLogs.Click
        ModuleFuncs.ClearLogFile(m_LogFile)
    End Sub

    ''' <summary>
    ''' The menu is rebuilt each time it opens, so it offers only the opposite of the spinner's
    ''' current enabled state.
    ''' </summary>
    Private Sub ContextMenuStripPercent_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripPercent.Opening
        ContextMenuStripPercent.Items.Clear()
        If NumericUpDownPercentToCopy.Enabled = False Then
            ContextMenuStripPercent.Items.Add("Enable", Nothing, AddressOf mmuAllowPercentChange_Click)
        Else
            ContextMenuStripPercent.Items.Add("Disable", Nothing, AddressOf mmuDisAllowPercentChange_Click)
        End If
    End Sub

    Private Sub mmuAllowPercentChange_Click()
        NumericUpDownPercentToCopy.Enabled = True
    End Sub

    Private Sub mmuDisAllowPercentChange_Click()
        NumericUpDownPercentToCopy.Enabled = False
    End Sub

    ''' <summary>
    ''' The item appears only while the Channels tab is hidden; otherwise the menu opens empty.
    ''' </summary>
    Private Sub ContextMenuChannelProperties_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuChannelProperties.Opening
        ContextMenuChannelProperties.Items.Clear()
        If UltraTabControl.Tabs("Channels").Visible = False Then
            ContextMenuChannelProperties.Items.Add("Show Channel Properties", Nothing, AddressOf mmuShowChannelProperies_Click)
        End If
    End Sub

    ''' <summary>
    ''' Shows and selects the Channels tab, then clears the device's Channels Save flag.
    ''' </summary>
    Private Sub mmuShowChannelProperies_Click()
        Dim Device As Byte = CByte(ActiveDupliDisk)
        UltraTabControl.Tabs("Channels").Visible = True
        ' Selecting the tab goes through UltraTabControl_ActiveTabChanged, which loads the channel
        ' values.
        UltraTabControl.SelectedTab = UltraTabControl.Tabs("Channels")
        mySysInfo.Devices(Device).DupliInfo.Configuration.Channels.Save = False
    End Sub

    Private Sub ContextMenuHostProperties_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuHostProperties.Opening
        ContextMenuHostProperties.Items.Clear()
        If UltraTabControl.Tabs("HostUnit").Visible = False Then
            ContextMenuHostProperties.Items.Add("Show Host Unit Properties", Nothing, AddressOf mmuShowHostUnitProperies_Click)
        End If
    End Sub

    Private Sub mmuShowHostUnitProperies_Click()
        UltraTabControl.Tabs("HostUnit").Visible = True
        UltraTabControl.SelectedTab = UltraTabControl.Tabs("HostUnit")
    End Sub

    ''' <summary>
    ''' Each help handler opens the compiled help at a keyword index entry; the General tab button
    ''' goes to the "Array Tab" keyword.
    ''' </summary>
    Private Sub Help_GeneralTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help_GeneralTab.Click
        Help.ShowHelp(Me, "HTM_EzRAID_DD4_Manual.htm", HelpNavigator.KeywordIndex, "Array Tab")
    End Sub

    Private Sub Help_StartupTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help_StartupTab.Click
        Help.ShowHelp(Me, "HTM_EzRAID_DD4_Manual.htm", HelpNavigator.KeywordIndex, "Chapter 8: Configuration Tabs")
    End Sub

    Private Sub Help_BuzzerTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help_BuzzerTab.Click
        Help.ShowHelp(Me, "HTM_EzRAID_DD4_Manual.htm", HelpNavigator.KeywordIndex, "Chapter 8: Configuration Tabs")
    End Sub

    Private Sub Help_RaidTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help_RaidTab.Click
        Help.ShowHelp(Me, "HTM_EzRAID_DD4_Manual.htm", HelpNavigator.KeywordIndex, "Chapter 8: Configuration Tabs")
    End Sub

    Private Sub Help_HostTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help_HostTab.Click
        Help.ShowHelp(Me, "HTM_EzRAID_DD4_Manual.htm", HelpNavigator.KeywordIndex, "Chapter 8: Configuration Tabs")
    End Sub

    Private Sub Help_ChannelsTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help_ChannelsTab.Click
        Help.ShowHelp(Me, "HTM_EzRAID_DD4_Manual.htm", HelpNavigator.KeywordIndex, "Chapter 8: Configuration Tabs")
    End Sub

#End Region

#Region "Load: End Sub"

    ''' <summary>
    ''' Scales the form's fonts to the system DPI when the form loads.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DPI As New SystemDPI
        DPI.FontAdjustSize(Me)
    End Sub

#End Region

End Class

#Region "File System Tree"
Partial Public Class MainForm

    ''' <summary>
    ''' Adds a root node keyed and captioned by path, with a checkbox and the path's shell icon, and
    ''' fills in its first folder level. If the path already has a node, that node is returned and
    ''' no second node is added.
    ''' </summary>
    Public Function AddFileSystemTree(ByVal path As String, ByRef tree As UltraTree) As UltraTreeNode

        If IsFileSystemInTree(path, tree) Then
            Return tree.Nodes(path)
        End If

        Dim fsNode As UltraTreeNode = tree.Nodes.Add(path)
        fsNode.Override.NodeStyle = NodeStyle.CheckBox

        ' A missing icon is only logged, so the node is still added.
        Try
            fsNode.LeftImages.Add(WinAPI.GetSmallIconForPath(fsNode.Key).ToBitmap())
        Catch ex As Exception
            Debug_WriteLine("--> " & ex.ToString())
        End Try

        ' Errors from listing the root folder are not caught here and pass to the caller after the
        ' node has been added.
        PopulateFileTreeNode(path, fsNode)


        Return fsNode

    End Function


    ''' <summary>
    ''' A right-click puts the UnMount menu on the tree and rebuilds it with one submenu item per
    ''' root node.
    ''' </summary>
    Public Sub tvJobListFiles_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvJobListFiles.MouseDown

        Dim msub As ToolStripMenuItem
        Dim subtext As String = ""

        Dim ContextMenu As New ContextMenuStrip

        ' The job list's drag starts once the pointer leaves the drag rectangle around this point.
        lastMouseDownPoint = e.Location
        If e.Button = Windows.Forms.MouseButtons.Right Then


            ContextMenuUnMount.Items.Clear()
            Dim tree As UltraTree = CType(sender, UltraTree)

            tree.ContextMenuStrip = ContextMenuUnMount
            msub = ContextMenuUnMount.Items.Add("UnMount")

            ' Root nodes are added with the path as their text, so FullPath returns that mount
            ' path. UnMountVolume reads it back from the item's Tag.
            For iCurrentNode As Integer = 1 To tree.Nodes.Count
                subtext = tree.Nodes(iCurrentNode - 1).FullPath() 'Gives back path & folder
                msub.DropDownItems.Add(subtext, Nothing, AddressOf UnMountVolume).Tag = subtext
                ContextMenuUnMount.Show(tree, e.Location)
            Next

        End If
    End Sub

    Public Sub tree_Mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Unmounts the path stored in the menu item's Tag. Only when the unmount returns 0 is the
    ''' matching mounted image dropped from mountedImages and, for file-restore images, from the
    ''' tree.
    ''' </summary>
    Public Sub UnMountVolume(ByVal sender As Object, ByVal e As EventArgs)
        Dim tsm As ToolStripItem
        tsm = CType(sender, ToolStripItem)
        Dim path As String = tsm.Tag
        Dim result As Integer
        Dim imageFile As EzImage.ImageFile

        ' CChar passes only the first character of the path; for "E:\" that is 'E'.
        result = EzImage.UnMountVhd(CChar(path))

        If result = 0 Then
            For Each imageFile In mountedImages
                If imageFile.MountPoint = path Then

                    If imageFile.FileRestore = "Yes" Then
                        RemoveFileSystemTree(path, tvJobListFiles)
                    End If

                    ' The loop is left right after Remove, so enumeration does not go on over the
                    ' changed collection.
                    mountedImages.Remove(imageFile)
                    ' When the last tree root is removed, the history panel is loaded again.
                    If tvJobListFiles.Nodes.Count = 0 Then
                        LoadHistoryPanel()
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Removes the root node keyed by path; an unknown path does nothing.
    ''' </summary>
    Public Sub RemoveFileSystemTree(ByVal path As String, ByRef tree As UltraTree)

        If IsFileSystemInTree(path, tree) Then
            tree.Nodes(path).Remove()
        End If

    End Sub

    Private Sub RemoveAllFileSystemsFromTree(ByRef tree As UltraTree)
        tree.Nodes.Clear()
    End Sub


    ''' <summary>
    ''' Returns True only when a node with this key exists among the tree's roots.
    ''' </summary>
    Private Function IsFileSystemInTree(ByVal path As String, ByRef tree As UltraTree) As Boolean
        Try
            ' A missing key raises ArgumentException, which maps to False. If the lookup returns
            ' Nothing instead, the function ends with the Boolean default of False.
            If tree.Nodes(path) IsNot Nothing Then
                Return True
            End If
        Catch ex As ArgumentException
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Adds one level of children under node: folders first, then files, each keyed by its full
    ''' path with a checkbox and an icon. Hidden entries and $RECYCLE.BIN are skipped.
    ''' </summary>
    Private Sub PopulateFileTreeNode(ByVal path As String, ByRef node As UltraTreeNode)

        Dim dirs As String() = Directory.GetDirectories(path)
        For Each FileName As String In dirs
            Try
                Dim info As New DirectoryInfo(FileName)

                ' Hidden is tested as a bit flag, because an entry can also carry other
                ' attributes.
                If (info.Attributes And FileAttributes.Hidden) <> 0 Then
                    Continue For
                End If


                ' Takes the last path segment as the caption; "E:\Docs\Work" gives "Work".
                Dim splitDir As String() = FileName.Split("\".ToCharArray())
                Dim folderName As String = splitDir(splitDir.Length - 1)

                If folderName.Equals("$RECYCLE.BIN") Then
                    Continue For
                End If

                Dim childNode As UltraTreeNode = node.Nodes.Add(FileName, folderName)
                childNode.Override.NodeStyle = NodeStyle.CheckBox

                ' If the directory has any files or directories, then add a fake node

                Try
                    ' A folder that has contents gets a placeholder child keyed
                    ' "<folder>\FAKE_NODE", so the tree shows it can expand before its real
                    ' contents are read.
                    If (Directory.GetFiles(FileName).Length > 0) OrElse (Directory.GetDirectories(FileName).Length > 0) Then
                        childNode.Nodes.Add(FileName & "\FAKE_NODE")
                    End If

                Catch ex As UnauthorizedAccessException
                    ' A folder whose contents cannot be read is taken back out of the tree.
                    childNode.Remove()
                    Debug_WriteLine("--> " & ex.ToString())
                Catch ex As InvalidOperationException
                    Debug_WriteLine("--> " & ex.ToString())
                End Try

                childNode.LeftImages.Add(WinAPI.GetSmallIconForPath(childNode.Key).ToBitmap())

            Catch ex As ArgumentException
                Debug_WriteLine("--> " & ex.ToString())

            Catch ex As IOException
                Debug_WriteLine("--> " & ex.ToString())
            End Try
        Next

        ' Errors on a single file are logged, and the loop moves on to the next file.
        Dim folder As New DirectoryInfo(path)
        For Each file As FileInfo In folder.GetFiles()
            Try
                If (file.Attributes And FileAttributes.Hidden) <> 0 Then
                    Continue For
                End If
                Dim childNode As UltraTreeNode
                childNode = node.Nodes.Add(file.FullName, file.Name)
                childNode.Override.NodeStyle = NodeStyle.CheckBox
                childNode.LeftImages.Add(WinAPI.GetSmallIconForPath(childNode.Key).ToBitmap())

            Catch ex As Exception
                Debug_WriteLine("--> " & ex.ToString())
            End Try

        Next

    End Sub


    ''' <summary>
    ''' Sets the node and all of its descendants, depth first, to the same state. Any state other
    ''' than Checked, Indeterminate included, is applied as Unchecked.
    ''' </summary>
    Private Sub SelectNode(ByVal node As UltraTreeNode, ByVal checked As CheckState)

        If checked = CheckState.Checked Then
            node.CheckedState = CheckState.Checked
        Else
            node.CheckedState = CheckState.Unchecked
        End If

        ' Select all of its children
        For Each childNode As UltraTreeNode In node.Nodes

            SelectNode(childNode, checked)
        Next

    End Sub

    ''' <summary>
    ''' Sets the parent's state from its children. The parent becomes Checked if
    ''' HasAllChildNodesChecked is true, Indeterminate if only HasCheckedChildNodes is true, and
    ''' Unchecked otherwise. The same update is then repeated one level higher.
    ''' </summary>
    Private Sub CheckParentsForNode(ByVal node As UltraTreeNode)
        If node.Parent IsNot Nothing Then
            If HasAllChildNodesChecked(node.Parent) Then
                node.Parent.CheckedState = CheckState.Checked
            Else
                If HasCheckedChildNodes(node.Parent) Then
                    node.Parent.CheckedState = CheckState.Indeterminate
                Else
                    node.Parent.CheckedState = CheckState.Unchecked
                End If
            End If

            ' Recursion stops below the root, so the root's state is set but nothing is evaluated
            ' above it.
            If node.Parent.Parent IsNot Nothing Then
                CheckParentsForNode(node.Parent)
            End If
        End If
    End Sub

End Class
#End Region
