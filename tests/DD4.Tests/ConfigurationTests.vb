' Unit configuration: a click on a unit shows its decoded settings on the Configuration tabs, a
' change shows Save, Save sends the edited buffer as (5,0) and the value is read back. Factory
' defaults: Tools > DupliDisk (n) > Restore Factory Settings restores the whole unit and the tab
' button restores that tab's part ((10,n)); the tabs are reloaded. And the rules these rest on.
Public Class ConfigurationTests
    Implements IDisposable

    Public Sub New()
        TestApp.Start()
        TestApp.Main.Show()
        TestApp.NoHelpFile(ConfigurationTabs)
        TestApp.Main.LoadHomePanel()
    End Sub

    ' Each test leaves the units with their factory settings, as the program reads them at a start.
    Public Sub Dispose() Implements IDisposable.Dispose
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.OK
        For Each device As Integer In {Units.Of("Raid-1"), Units.Of("Duplicator"), Units.Of("EzCopy")}
            Dim buffer(512) As Byte
            TestApp.Main.SendDD4Command(Chr(0), CByte(device), 10, 1, buffer(0))
            Units.ReadAtStart(device)
        Next
        TestApp.Main.LoadHomePanel()
    End Sub

    Private Shared Function Asked(ByVal before As Integer) As String()
        SyncLock TestApp.Messages
            Return TestApp.Messages.Skip(before).ToArray()
        End SyncLock
    End Function

    ' The value a tab's control shows, and a change to it, for each tab that saves.
    Private Shared Function Shown(ByVal tab As String) As Decimal
        With TestApp.Main
            Select Case tab
                Case "Startup" : Return .CBLazyDriveTypeOptions.SelectedIndex
                Case "Buzzer" : Return .CBBuzzerOnTime.SelectedIndex
                Case "RaidUnit" : Return .NumericUpDownRejectCount.Value
                Case "HostUnit" : Return .CBHostUdmaSupport.SelectedIndex
                Case "Channels" : Return .NumericChannelSoftErrorThreshold2.Value
                Case Else : Return .CBDuplicatorStyle.SelectedIndex
            End Select
        End With
    End Function

    Private Shared Sub Change(ByVal tab As String, ByVal value As Decimal)
        With TestApp.Main
            Select Case tab
                Case "Startup" : .CBLazyDriveTypeOptions.SelectedIndex = CInt(value)
                Case "Buzzer" : .CBBuzzerOnTime.SelectedIndex = CInt(value)
                Case "RaidUnit" : .NumericUpDownRejectCount.Value = value
                Case "HostUnit" : .CBHostUdmaSupport.SelectedIndex = CInt(value)
                Case "Channels" : .NumericChannelSoftErrorThreshold2.Value = value
                Case Else : .CBDuplicatorStyle.SelectedIndex = CInt(value)
            End Select
        End With
    End Sub

    ' The RAID-1 unit's tabs show what the unit holds; a change on Startup is saved to the unit.
    <Fact>
    Public Sub ClickingAUnitShowsItsSettingsAndSaveSendsThemToTheUnit()
        Dim raid As Integer = Units.Of("Raid-1")
        Units.Click(raid)
        Dim tabs As String() = TestApp.Main.UltraTabControl.Tabs.Cast(Of Infragistics.Win.UltraWinTabControl.UltraTab).Where(Function(t) t.Visible).Select(Function(t) t.Key).ToArray()
        Units.ShowTab("General")
        Dim serial As String = TestApp.Main.GeneralSerailNumber.Text
        Units.ShowTab("Startup")
        Dim lazy As Integer = TestApp.Main.CBLazyDriveTypeOptions.SelectedIndex
        TestApp.Main.CBLazyDriveTypeOptions.SelectedIndex = 4
        Dim offered As Boolean = TestApp.Main.SaveConfigurationSetting.Visible
        Dim before As Integer = TestApp.Messages.Count

        TestApp.Click(TestApp.Main.SaveConfigurationSetting)

        Assert.Equal(TestApp.Main.PanelConfigurationTabControl, TestApp.Main.PanelConfigurationTabControl.Parent.Controls(0))
        Assert.Superset(New HashSet(Of String)({"Array", "General", "Startup", "Buzzer", "RaidUnit"}), New HashSet(Of String)(tabs))
        Assert.Equal("WDC WD5000AAKS-00A7B0", TestApp.Main.LabelChannel1Info.Text.TrimEnd())
        Assert.Equal("0123456789ABCD01", serial)
        Assert.Equal(0, lazy)
        Assert.True(offered)
        Assert.Equal({"Would you like to continue saving your settings?"}, Asked(before))
        Assert.False(TestApp.Main.SaveConfigurationSetting.Visible)
        Assert.Equal(4, Units.Stored(raid)(EzImage.GetDupliDiskConfigurationMemberOffset(2) + 2))
    End Sub

    ' Each saved field is the byte that its tab loads: after a new start the tab shows the edit.
    <Theory>
    <InlineData("Buzzer", 6)>
    <InlineData("RaidUnit", 9)>
    <InlineData("HostUnit", 5)>
    <InlineData("Channels", 300)>
    <InlineData("Duplicator", 2)>
    Public Sub ASavedValueIsReadBackAfterANewStart(ByVal tab As String, ByVal value As Integer)
        Dim device As Integer = Units.Of(If(tab = "Duplicator", "Duplicator", "Raid-1"))
        Units.Click(device)
        Units.ShowTab(tab)
        Dim factory As Decimal = Shown(tab)
        Change(tab, value)
        TestApp.Click(TestApp.Main.SaveConfigurationSetting)

        Units.ReadAtStart(device)
        Change(tab, factory)
        Units.Click(device)
        Units.ShowTab(tab)

        Assert.NotEqual(CDec(value), factory)
        Assert.Equal(CDec(value), Shown(tab))
    End Sub

    <Fact>
    Public Sub CancellingTheSaveSendsNothingAndKeepsSaveOffered()
        Dim raid As Integer = Units.Of("Raid-1")
        Units.Click(raid)
        Units.ShowTab("RaidUnit")
        Dim stored As Byte() = Units.Stored(raid)
        TestApp.Main.NumericUpDownRejectCount.Value = 8
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.Cancel

        TestApp.Click(TestApp.Main.SaveConfigurationSetting)

        Assert.Equal(stored, Units.Stored(raid))
        Assert.True(TestApp.Main.SaveConfigurationSetting.Visible)
    End Sub

    ' Tools > DupliDisk (n) > Restore Factory Settings asks once, restores the whole unit and
    ' reloads the tabs.
    <Fact>
    Public Sub ToolsRestoreFactorySettingsRestoresTheUnitAndReloadsItsTabs()
        Dim raid As Integer = Units.Of("Raid-1")
        Units.Click(raid)
        Units.ShowTab("RaidUnit")
        TestApp.Main.NumericUpDownRejectCount.Value = 9
        TestApp.Click(TestApp.Main.SaveConfigurationSetting)
        Units.ShowTab("Buzzer")
        TestApp.Main.CBBuzzerModeControl.SelectedIndex = 0
        TestApp.Click(TestApp.Main.SaveConfigurationSetting)
        Dim before As Integer = TestApp.Messages.Count

        Units.ToolsItem(raid, "Restore Factory Settings").PerformClick()

        Assert.Equal({"Continue with factory default setting?", "Factory Default setting restored successfully."}, Asked(before))
        Assert.Equal(1, TestApp.Main.CBBuzzerModeControl.SelectedIndex)
        Units.ShowTab("RaidUnit")
        Assert.Equal(5D, TestApp.Main.NumericUpDownRejectCount.Value)
        Units.ReadAtStart(raid)
        Assert.Equal(5, mySysInfo.Devices(raid).DupliInfo.Configuration.GeneralInfo.RejectLevel)
    End Sub

    ' The tab's button restores only that tab's part of the unit.
    <Fact>
    Public Sub ATabsRestoreButtonRestoresOnlyThatTab()
        Dim raid As Integer = Units.Of("Raid-1")
        Units.Click(raid)
        Units.ShowTab("RaidUnit")
        TestApp.Main.NumericUpDownRejectCount.Value = 9
        TestApp.Click(TestApp.Main.SaveConfigurationSetting)
        Units.ShowTab("HostUnit")
        TestApp.Main.NumericUpDownHostMaxRetry.Value = 6
        TestApp.Click(TestApp.Main.SaveConfigurationSetting)

        TestApp.Click(TestApp.Main.RestoreFactoryDefault)

        Assert.Equal(3D, TestApp.Main.NumericUpDownHostMaxRetry.Value)
        Units.ReadAtStart(raid)
        Assert.Equal(3, mySysInfo.Devices(raid).DupliInfo.Configuration.Startup.MaxHostRetryCommand)
        Assert.Equal(9, mySysInfo.Devices(raid).DupliInfo.Configuration.GeneralInfo.RejectLevel)
    End Sub

    <Fact>
    Public Sub AnsweringNoToTheFactoryDefaultQuestionChangesNothing()
        Dim raid As Integer = Units.Of("Raid-1")
        Units.Click(raid)
        Units.ShowTab("Startup")
        TestApp.Main.CBLazyDriveTypeOptions.SelectedIndex = 5
        TestApp.Click(TestApp.Main.SaveConfigurationSetting)
        Dim stored As Byte() = Units.Stored(raid)
        TestApp.Answer = frmEzbMsgBox.EzbMsgBoxResult.No

        TestApp.Click(TestApp.Main.RestoreFactoryDefault)

        Assert.Equal(stored, Units.Stored(raid))
        Assert.Equal(5, TestApp.Main.CBLazyDriveTypeOptions.SelectedIndex)
    End Sub

    ' Swap Specific > Firmware Upgrade runs only its own handler: the unit menus' handlers, which
    ' expect their own menu items, are not hung on it.
    <Fact>
    Public Sub FirmwareUpgradeItemOnlyOpensTheUpgradePanel()
        Dim before As Integer = TestApp.Messages.Count

        TestApp.Main.mmuFirmwareUpgrade.PerformClick()

        Assert.Equal(TestApp.Main.PanelFrimWareUpgrade, TestApp.Main.PanelFrimWareUpgrade.Parent.Controls(0))
        Assert.Empty(Asked(before))
    End Sub

    ' A tab that stays selected from the unit clicked before shows the clicked unit's values.
    <Fact>
    Public Sub ClickingTheNextDuplicatingUnitShowsItsOwnValues()
        Dim duplicator As Integer = Units.Of("Duplicator"), ezcopy As Integer = Units.Of("EzCopy")
        Units.Click(duplicator)
        Units.ShowTab("Duplicator")
        Dim duplicatorSize As String = TestApp.Main.TBDuplicationSize.Text
        Units.ShowTab("General")

        Units.Click(ezcopy)
        Dim serial As String = TestApp.Main.GeneralSerailNumber.Text
        Units.ShowTab("Duplicator")

        Assert.Equal("250 GB", duplicatorSize)
        Assert.Equal("0123456789ABCD03", serial)
        Assert.Equal("160 GB", TestApp.Main.TBDuplicationSize.Text)
    End Sub

    ' The Duplicator's own menu restores it (three channels, two shown on the Channels tab) and its
    ' Duplicator tab shows the defaults again.
    <Fact>
    Public Sub TheDuplicatorsRestoreFactorySettingsReloadsItsDuplicatorTab()
        Dim duplicator As Integer = Units.Of("Duplicator")
        Units.Click(duplicator)
        Units.ShowTab("Duplicator")
        TestApp.Main.CBDuplicatorStyle.SelectedIndex = 3
        TestApp.Click(TestApp.Main.SaveConfigurationSetting)
        Dim before As Integer = TestApp.Messages.Count

        TestApp.Main.mnuFactoryDefault_Click(New System.Windows.Forms.ToolStripMenuItem("Restore Factory Settings") With {.Tag = CByte(duplicator)}, EventArgs.Empty)

        Assert.Equal("Factory Default setting restored successfully.", Asked(before).Last())
        Assert.Equal(0, TestApp.Main.CBDuplicatorStyle.SelectedIndex)
    End Sub

    ' A unit that fails the configuration read: nothing is decoded, the settings read before stay.
    <Fact>
    Public Sub AFailedConfigurationReadKeepsTheSettingsReadBefore()
        Dim raid As Integer = Units.Of("Raid-1")
        Environment.SetEnvironmentVariable("DD4_REFUSE", "4,0")
        Try
            TestApp.Main.LoadDupliDiskProperties(CByte(raid))
        Finally
            Environment.SetEnvironmentVariable("DD4_REFUSE", Nothing)
        End Try
        Assert.Equal("0123456789ABCD01", mySysInfo.Devices(raid).DupliInfo.Serial_Number)
        Assert.Equal(5, mySysInfo.Devices(raid).DupliInfo.Configuration.GeneralInfo.RejectLevel)
    End Sub

    ' A stored copy tolerance above 1 (the list has two entries) shows as Disable.
    <Fact>
    Public Sub ACopyToleranceAboveOneShowsAsDisableOnTheDuplicatorTab()
        Dim duplicator As Integer = Units.Of("Duplicator")
        Dim buffer As Byte() = Units.Stored(duplicator)
        buffer(EzImage.GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.CopyTolerance)) = 2
        Assert.Equal(0, TestApp.Main.SendDD4Command(Chr(0), CByte(duplicator), 5, 0, buffer(0)))
        Units.ReadAtStart(duplicator)

        Units.Click(duplicator)
        Units.ShowTab("Duplicator")

        Assert.Equal(0, TestApp.Main.CB2Percent.SelectedIndex)
    End Sub

End Class

' The simulated units as the program found them, and what a user does with them.
Friend Module Units

    ' The index of the unit of that product type (Raid-1, Duplicator, EzCopy).
    Public Function [Of](ByVal productType As String) As Integer
        Return Array.FindIndex(mySysInfo.Devices, Function(d) d.DD4Device = "YES" AndAlso d.DupliInfo.ProductType = productType)
    End Function

    ' A left click on the unit's picture on the home panel.
    Public Sub Click(ByVal device As Integer)
        TestApp.Main.LoadHomePanel()
        ClickPicture(device)
    End Sub

    ' A left click on the unit's picture, on the panel that is shown now.
    Public Sub ClickPicture(ByVal device As Integer)
        GetType(System.Windows.Forms.Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mySysInfo.Devices(device).DupliInfo.DupliDisk.Dupli, New Object() {New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 10, 10, 0)})
    End Sub

    ' Picks a Configuration tab; Host Unit and Channels are first shown as their context menu items
    ' (on the General and Array pages) do.
    Public Sub ShowTab(ByVal key As String)
        TestApp.Main.UltraTabControl.Tabs(key).Visible = True
        TestApp.Main.UltraTabControl.SelectedTab = TestApp.Main.UltraTabControl.Tabs(key)
    End Sub

    ' The unit's configuration buffer as the unit now holds it ((4,0)).
    Public Function Stored(ByVal device As Integer) As Byte()
        Dim buffer(512) As Byte
        Assert.Equal(0, TestApp.Main.SendDD4Command(Chr(0), CByte(device), 4, 0, buffer(0)))
        Return buffer
    End Function

    ' What a start of the program does for the unit: read and decode its buffers; no tab is loaded.
    Public Sub ReadAtStart(ByVal device As Integer)
        TestApp.Main.LoadDupliDiskProperties(CByte(device))
        With mySysInfo.Devices(device).DupliInfo.Configuration
            .Start.Valid = "NO" : .Buzzer.Valid = "NO" : .RaidUnit.Valid = "NO"
            .HostUnit.Valid = "NO" : .Channels.Valid = "NO" : .Duplicator.Valid = "NO"
            .Start.Save = False : .Buzzer.Save = False : .RaidUnit.Save = False
            .HostUnit.Save = False : .Channels.Save = False : .Duplicator.Save = False
        End With
    End Sub

    ' An item of Tools > DupliDisk (n) (or of its Logs submenu).
    Public Function ToolsItem(ByVal device As Integer, ByVal text As String, Optional ByVal submenu As String = Nothing) As System.Windows.Forms.MenuItem
        Dim unit As System.Windows.Forms.MenuItem = TestApp.Main.MenuItemTools.MenuItems.Cast(Of System.Windows.Forms.MenuItem).Single(Function(m) m.Text = String.Format("DupliDisk ({0})", device))
        If submenu IsNot Nothing Then unit = unit.MenuItems.Cast(Of System.Windows.Forms.MenuItem).Single(Function(m) m.Text = submenu)
        Return unit.MenuItems.Cast(Of System.Windows.Forms.MenuItem).Single(Function(m) m.Text = text)
    End Function

End Module
