' Moves the active device's configuration between the per-device model in mySysInfo and the
' controls on the form's configuration tabs. Each Load method returns early unless the device's
' DD4Device is "YES". It sets the shared Save button's visibility from that section's Save flag,
' then fills and selects the controls from stored values and marks the section Valid="YES". Later
' calls then skip the refill, except for the channel loader, which rebuilds every time. The Save
' click first writes the current tab's control values into ConfigurationBuffer through an
' Update*Option method, using offsets from GetDupliDiskConfigurationMemberOffset. It then mirrors
' the values into the model, clears the Save flag and passes the buffer to SendDD4Command with a
' write-configuration-buffer command. Combo item order is the value encoding on both sides, so a
' list index read on load must mean the same thing as the index written on save.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the Buzzer tab. It has no Try, so an out-of-range stored value throws to the caller,
    ''' and Valid is then left unset so the next call refills.
    ''' </summary>
    Public Sub LoadBuzzerValues()
        Dim device As Byte
        Dim myValue As Integer
        device = ActiveDupliDisk
        ' Only devices flagged "YES" carry this configuration; for any other device the tab keeps
        ' whatever it showed before.
        If mySysInfo.Devices(device).DD4Device <> "YES" Then Exit Sub
        ' The single Save button is shared by all tabs, so each loader sets its visibility from
        ' its own section's pending Save flag before the Valid check can return.
        SaveConfigurationSetting.Visible = mySysInfo.Devices(device).DupliInfo.Configuration.Buzzer.Save
        'Ok to display these data
        If mySysInfo.Devices(device).DupliInfo.Configuration.Buzzer.Valid = "YES" Then Exit Sub

        ' Clearing before adding keeps the lists from growing if Valid is reset and the tab is
        ' filled again.
        CBBuzzerModeControl.Items.Clear()
        CBBuzzerModeControl.Items.Add("Disable")
        CBBuzzerModeControl.Items.Add("Beep Continuous")
        CBBuzzerModeControl.Items.Add("Beep On/Off")

        CBBuzzerOnTime.Items.Clear()
        ' The list position is the stored value: index n means n+1 seconds. The load and save code
        ' convert between them with the factor 1000 (model) and 4 (buffer).
        CBBuzzerOnTime.Items.Add("1 Seconds")
        CBBuzzerOnTime.Items.Add("2 Seconds")
        CBBuzzerOnTime.Items.Add("3 Seconds")
        CBBuzzerOnTime.Items.Add("4 Seconds")
        CBBuzzerOnTime.Items.Add("5 Seconds")
        CBBuzzerOnTime.Items.Add("6 Seconds")
        CBBuzzerOnTime.Items.Add("7 Seconds")
        CBBuzzerOnTime.Items.Add("8 Seconds")
        CBBuzzerOnTime.Items.Add("9 Seconds")
        CBBuzzerOnTime.Items.Add("10 Seconds")
        CBBuzzerOnTime.Items.Add("11 Seconds")
        CBBuzzerOnTime.Items.Add("12 Seconds")

        CBBuzzerOffTime.Items.Clear()
        CBBuzzerOffTime.Items.Add("1 Seconds")
        CBBuzzerOffTime.Items.Add("2 Seconds")
        CBBuzzerOffTime.Items.Add("3 Seconds")
        CBBuzzerOffTime.Items.Add("4 Seconds")
        CBBuzzerOffTime.Items.Add("5 Seconds")
        CBBuzzerOffTime.Items.Add("6 Seconds")
        CBBuzzerOffTime.Items.Add("7 Seconds")
        CBBuzzerOffTime.Items.Add("8 Seconds")
        CBBuzzerOffTime.Items.Add("9 Seconds")
        CBBuzzerOffTime.Items.Add("10 Seconds")
        CBBuzzerOffTime.Items.Add("11 Seconds")
        CBBuzzerOffTime.Items.Add("12 Seconds")

        CBBuzzerOff.Items.Clear()
        CBBuzzerOff.Items.Add("Disabled")
        CBBuzzerOff.Items.Add("Enabled")

        CBBeepAtStartupIfFail.Items.Clear()
        CBBeepAtStartupIfFail.Items.Add("Disabled")
        CBBeepAtStartupIfFail.Items.Add("Enabled")
        CBBeepAtStartupIfSingle.Items.Clear()
        CBBeepAtStartupIfSingle.Items.Add("Disabled")
        CBBeepAtStartupIfSingle.Items.Add("Enabled")

        'load control vaule from dongle
        CBBuzzerModeControl.SelectedIndex = mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.BuzzerControl
        'On Time
        myValue = (mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.BeepOnTimeControl / 1000) - 1
        ' The stored value is in thousandths, so 3000 gives 3000/1000-1 = 2, selecting "3
        ' Seconds". A stored 0 gives -1, which clears the selection. Values of 13000 and above
        ' exceed the 12 items and throw. The division yields a Double, and assigning it to an
        ' Integer rounds rather than truncates.
        CBBuzzerOnTime.SelectedIndex = myValue
        'Off Time
        myValue = (mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.BeepOffTimeControl / 1000) - 1
        ' Same mapping as the on time: 12000 selects index 11, "12 Seconds".
        CBBuzzerOffTime.SelectedIndex = myValue

        ' These three startup fields are used directly as indices into the two-item
        ' Disabled/Enabled lists, so only 0 and 1 select an item.
        CBBuzzerOff.SelectedIndex = mySysInfo.Devices(device).DupliInfo.Configuration.Startup.MinimumTimeBeforeTurnningBuzzerOff
        CBBeepAtStartupIfFail.SelectedIndex = mySysInfo.Devices(device).DupliInfo.Configuration.Startup.BeepAfterColdBootFailure
        CBBeepAtStartupIfSingle.SelectedIndex = mySysInfo.Devices(device).DupliInfo.Configuration.Startup.BeepAfterColdBootSingle

        'Ok to display these data
        mySysInfo.Devices(device).DupliInfo.Configuration.Buzzer.Valid = "YES"
    End Sub
    ''' <summary>
    ''' Fills the RaidUnit tab inside a Try. Any failure, such as a value outside a NumericUpDown's
    ''' Minimum..Maximum, is only logged, and Valid stays unset so the next call retries.
    ''' </summary>
    Public Sub LoadRaidUnitValues()
        Dim device As Byte
        device = ActiveDupliDisk
        If mySysInfo.Devices(device).DD4Device <> "YES" Then Exit Sub
        Try
            SaveConfigurationSetting.Visible = mySysInfo.Devices(device).DupliInfo.Configuration.RaidUnit.Save
            'Ok to display these data
            If mySysInfo.Devices(device).DupliInfo.Configuration.RaidUnit.Valid = "YES" Then Exit Sub
            ' NumericUpDown.Value throws if the stored percentage is outside the control's
            ' configured range, ending the load here.
            NumericUpDownPercentToCopy.Value = CInt(mySysInfo.Devices(device).DupliInfo.Configuration.Startup.MaxDriveSizeToCopy)
            CBCopyTolerance.Items.Clear()
            CBCopyTolerance.Items.Add("Disabled")
            CBCopyTolerance.Items.Add("Enabled")
            'add default
            If mySysInfo.Devices(device).DupliInfo.Configuration.Startup.CopyTolerance > 1 Then
                ' Repairs the stored model value itself, not just the display, so a later save
                ' writes 0 (Disabled) back.
                mySysInfo.Devices(device).DupliInfo.Configuration.Startup.CopyTolerance = 0
            End If
            ' Only values above 1 are replaced, so 0 or 1 reach this line from any stored value
            ' that is not negative.
            CBCopyTolerance.SelectedIndex = mySysInfo.Devices(device).DupliInfo.Configuration.Startup.CopyTolerance

            ' Shows how much of the logical disk the chosen percentage covers, e.g. 500 GB at 80
            ' percent gives 400 GB. The "####.##" pattern drops leading zeros and keeps at most
            ' two decimals. It is computed once at load and is not recomputed here when the
            ' percentage changes.
            TBCopySize.Text = Format(mySysInfo.Devices(device).DupliInfo.RaidArray.LogicalDiskCapacityInGB * (NumericUpDownPercentToCopy.Value / 100), "####.##").ToString & " GB"

            NumericUpDownRejectCount.Value = mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.RejectLevel

            NumericUpDownRebuildRealeaseTime.Value = mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.RebuildReleaseTime

            'Ok to display these data
            mySysInfo.Devices(device).DupliInfo.Configuration.RaidUnit.Valid = "YES"

            ' These run after the Valid check, so the rebuild lock is set only when the tab is
            ' actually refilled, not on later calls that return early.
            CBCopyTolerance.Enabled = Not mySysInfo.Devices(device).DupliInfo.RebuildIsInProgress
            NumericUpDownRejectCount.Enabled = Not mySysInfo.Devices(device).DupliInfo.RebuildIsInProgress
            NumericUpDownRebuildRealeaseTime.Enabled = Not mySysInfo.Devices(device).DupliInfo.RebuildIsInProgress

        Catch ex As Exception
            ' Errors go to the log rather than the user, so a failed load shows partly filled
            ' controls with no message.
            WriteToLog(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Fills the HostUnit tab the same way as the buzzer loader, without a Try, so an invalid
    ''' stored index throws to the caller.
    ''' </summary>
    Public Sub LoadHostUnitValues()
        Dim device As Byte
        device = ActiveDupliDisk
        If mySysInfo.Devices(device).DD4Device <> "YES" Then Exit Sub
        SaveConfigurationSetting.Visible = mySysInfo.Devices(device).DupliInfo.Configuration.HostUnit.Save
        'Ok to display these data
        If mySysInfo.Devices(device).DupliInfo.Configuration.HostUnit.Valid = "YES" Then Exit Sub
        CBHostSmartOperation.Items.Clear()
        CBHostSmartOperation.Items.Add("Disabled")
        CBHostSmartOperation.Items.Add("Enabled")

        CBHostSmartAttribute.Items.Clear()
        CBHostSmartAttribute.Items.Add("Disabled")
        CBHostSmartAttribute.Items.Add("Enabled")

        CBHostUdmaSupport.Items.Clear()
        ' Eight entries, so the stored UdmaSetting index must be 0 to 7; UpdateHostUnitOption
        ' writes the chosen index back unchanged.
        CBHostUdmaSupport.Items.Add("Disable")
        CBHostUdmaSupport.Items.Add("Mode-0 (16)")
        CBHostUdmaSupport.Items.Add("Mode-1 (24)")
        CBHostUdmaSupport.Items.Add("Mode-2 (33)")
        CBHostUdmaSupport.Items.Add("Mode-3 (48)")
        CBHostUdmaSupport.Items.Add("Mode-4 (66)")
        CBHostUdmaSupport.Items.Add("Mode-5 (100)")
        CBHostUdmaSupport.Items.Add("AUTO")

        CBHostSmartOperation.SelectedIndex = mySysInfo.Devices(device).DupliInfo.Configuration.Startup.SmartOperation
        CBHostSmartAttribute.SelectedIndex = mySysInfo.Devices(device).DupliInfo.Configuration.Startup.SmartAtribute
        CBHostUdmaSupport.SelectedIndex = mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.UdmaSetting
        ' The host connection is display-only: UpdateHostUnitOption does not write HostType, so
        ' this label is never saved.
        LabelHostConnection.Text = GetHostConnection(mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.HostType)
        NumericUpDownHostMaxRetry.Value = mySysInfo.Devices(device).DupliInfo.Configuration.Startup.MaxHostRetryCommand

        'Ok to display these data
        mySysInfo.Devices(device).DupliInfo.Configuration.HostUnit.Valid = "YES"

        ' While a rebuild is in progress these host settings cannot be edited, though the values
        ' are still shown.
        CBHostSmartOperation.Enabled = Not mySysInfo.Devices(device).DupliInfo.RebuildIsInProgress
        CBHostSmartAttribute.Enabled = Not mySysInfo.Devices(device).DupliInfo.RebuildIsInProgress
        CBHostUdmaSupport.Enabled = Not mySysInfo.Devices(device).DupliInfo.RebuildIsInProgress
        NumericUpDownHostMaxRetry.Enabled = Not mySysInfo.Devices(device).DupliInfo.RebuildIsInProgress

    End Sub

    ''' <summary>
    ''' Rebuilds the channel tables and controls on every call, since there is no early return on
    ''' Valid. Any previous ChannelsTab contents are discarded each time.
    ''' </summary>
    Public Sub LoadChannelsValues()
        Dim device As Byte
        device = ActiveDupliDisk
        If mySysInfo.Devices(device).DD4Device <> "YES" Then Exit Sub
        SaveConfigurationSetting.Visible = mySysInfo.Devices(device).DupliInfo.Configuration.Channels.Save

        ' ReDim with upper bound 2 gives three entries (0 to 2); the AutoScan and Interrupt arrays
        ' likewise get three slots, of which only 0 and 1 are filled.
        ReDim mySysInfo.Devices(device).DupliInfo.ChannelsTab(2)
        'Everything for channel AutoScan
        ReDim mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).AutoScan(2)
        'Everything for channel 1
        ReDim mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).Interrupt(2)

        'Everything for channel AutoScan
        ReDim mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).AutoScan(2)
        'Everything for channel 2
        ReDim mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).Interrupt(2)

        ' The text at each position is the value encoding: a stored AutoScan or Interrupt of 0
        ' selects "Disable", 1 selects "Enable".
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).AutoScan(0) = "Disable"
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).AutoScan(1) = "Enable"
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).Interrupt(0) = "Disable"
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).Interrupt(1) = "Enable"
        ' Each entry holds references to its channel's form controls, so the loop below can
        ' address channel 1 and channel 2 controls by index.
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).AutoScanControl = CBChannelAutoScan1
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).InterruptControl = CBChannelInterrupt1
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).ChannelTimeOutControl = NumericChannelTimeOut1
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).ChannelSoftErrorTresholdControl = NumericChannelSoftErrorThreshold1
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(0).ChannelResponseTimeThresholdControl = NumericChannelResponseTimeThreshold1

        mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).AutoScan(0) = "Disable"
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).AutoScan(1) = "Enable"
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).Interrupt(0) = "Disable"
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).Interrupt(1) = "Enable"
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).AutoScanControl = CBChannelAutoScan2
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).InterruptControl = CBChannelInterrupt2
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).ChannelTimeOutControl = NumericChannelTimeOut2
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).ChannelSoftErrorTresholdControl = NumericChannelSoftErrorThreshold2
        mySysInfo.Devices(device).DupliInfo.ChannelsTab(1).ChannelResponseTimeThresholdControl = NumericChannelResponseTimeThreshold2

        'Load Channel Info for each Channels
        Dim myCount, Count As Integer
        ' Only entries 0 and 1 are given controls above, so a third channel is not shown.
        For myCount = 1 To Math.Min(mySysInfo.Devices(device).DupliInfo.MaxChennels, 2)
            mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).AutoScanControl.Items.Clear()
            ' Runs to Length-1, so with three slots it adds only positions 0 and 1 and skips the
            ' unfilled third one.
            For Count = 1 To mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).AutoScan.Length - 1
                mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).AutoScanControl.Items.Add(mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).AutoScan(Count - 1))
            Next
            mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).InterruptControl.Items.Clear()
            For Count = 1 To mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).Interrupt.Length - 1
                mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).InterruptControl.Items.Add(mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).Interrupt(Count - 1))
            Next

            ' Channel myCount reads ChanelsInfo(myCount-1), so model entry 0 feeds the channel 1
            ' controls. If MaxChennels is 0 or less the loop does not run and the controls keep
            ' their previous state.
            mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).AutoScanControl.SelectedIndex = mySysInfo.Devices(device).DupliInfo.Configuration.ChanelsInfo(myCount - 1).AutoScan
            mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).InterruptControl.SelectedIndex = mySysInfo.Devices(device).DupliInfo.Configuration.ChanelsInfo(myCount - 1).Interrupt
            ' The NumericUpDown assignments throw if a stored value is outside the control's
            ' range. There is no Try here, so the error reaches the caller and Valid is not set.
            mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).ChannelTimeOutControl.Value = mySysInfo.Devices(device).DupliInfo.Configuration.ChanelsInfo(myCount - 1).ChannelTimeOut
            mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).ChannelSoftErrorTresholdControl.Value = mySysInfo.Devices(device).DupliInfo.Configuration.ChanelsInfo(myCount - 1).SoftErrorThreshold
            mySysInfo.Devices(device).DupliInfo.ChannelsTab(myCount - 1).ChannelResponseTimeThresholdControl.Value = mySysInfo.Devices(device).DupliInfo.Configuration.ChanelsInfo(myCount - 1).ResponseTimeThreshold
        Next

        'Ok to display these data
        mySysInfo.Devices(device).DupliInfo.Configuration.Channels.Valid = "YES"
    End Sub

    ''' <summary>
    ''' Saves only the section of the currently selected tab. The buffer is filled first, then the
    ''' model, and the whole buffer is written with one device command.
    ''' </summary>
    Public Sub SaveConfigurationSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveConfigurationSetting.Click
        Dim Update As DialogResult

        Dim result As Integer
        Dim device As Byte
        Dim Port As Short = 0, Channel As Short = 0
        Dim Volume As Char
        Dim Category As String
        Volume = Nothing
        device = ActiveDupliDisk

        Try
            ' Nothing is changed if the user cancels; only Cancel exits, any other result
            ' continues.
            Update = EzbMsgBox("Would you like to continue saving your settings?", frmEzbMsgBox.EzbMsgBoxButtons.OKCancel, "Configuration Settings")
            If Update = DialogResult.Cancel Then Exit Sub
            Category = UltraTabControl.SelectedTab.Key

            ' Keys must match the tab keys exactly; a tab with no matching case skips straight to
            ' sending the buffer unchanged.
            Select Case UltraTabControl.SelectedTab.Key
                Case "Startup"
                    'Send command to save this to the Siis
                    UpdateStartUpOption(device)

                    ' The model copies are taken from the same controls the Update call just wrote
                    ' into the buffer, so both stay consistent after a successful save.
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.SerialPortBaud(0) = CBSerialPortOptions.SelectedIndex
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.LazyDriveDeleay = CBLazyDriveTypeOptions.SelectedIndex

                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.InformationBufferLog = CBImageLoggingOptions.SelectedIndex
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.UsedBlockCopy = CBImageTypeOptions.SelectedIndex
                    mySysInfo.Devices(device).DupliInfo.Configuration.Start.Save = False
                Case "Buzzer"
                    'Send command to save this to the Siis
                    UpdateBuzzerOption(device)
                    mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.BuzzerControl = CBBuzzerModeControl.SelectedIndex
                    ' Inverse of the load mapping: index 2 ("3 Seconds") is stored as 3000, while
                    ' UpdateBuzzerOption put 12 in the buffer.
                    mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.BeepOnTimeControl = (CBBuzzerOnTime.SelectedIndex + 1) * 1000
                    mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.BeepOffTimeControl = (CBBuzzerOffTime.SelectedIndex + 1) * 1000
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.MinimumTimeBeforeTurnningBuzzerOff = CBBuzzerOff.SelectedIndex
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.BeepAfterColdBootFailure = CBBeepAtStartupIfFail.SelectedIndex
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.BeepAfterColdBootSingle = CBBeepAtStartupIfSingle.SelectedIndex
                    mySysInfo.Devices(device).DupliInfo.Configuration.Buzzer.Save = False
                Case "RaidUnit"
                    'Send command to save this to the Siis
                    UpdateRaidUnitOption(device)
                    ' NumericUpDown.Value is a Decimal and is converted implicitly when stored in
                    ' the model field.
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.MaxDriveSizeToCopy = NumericUpDownPercentToCopy.Value
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.CopyTolerance = CBCopyTolerance.SelectedIndex

                    mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.RejectLevel = NumericUpDownRejectCount.Value
                    mySysInfo.Devices(device).DupliInfo.Configuration.GeneralInfo.RebuildReleaseTime = NumericUpDownRebuildRealeaseTime.Value

                    mySysInfo.Devices(device).DupliInfo.Configuration.RaidUnit.Save = False
                Case "HostUnit"
                    'Send command to save this to the Siis
                    UpdateHostUnitOption(device)
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.SmartOperation = CBHostSmartOperation.SelectedIndex
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.SmartAtribute = CBHostSmartAttribute.SelectedIndex
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.MaxHostRetryCommand = NumericUpDownHostMaxRetry.Value
                    mySysInfo.Devices(device).DupliInfo.Configuration.HostUnit.Save = False
                Case "Channels"
                    'Send command to save this to the Siis
                    UpdateChannelsOption(device)
                Case "Duplicator"
                    'Send command to save this to the Siis
                    UpdateDuplicatorSettings(device)
                    ' These are the same Startup fields the Startup and RaidUnit tabs use
                    ' (UsedBlockCopy, MaxDriveSizeToCopy, CopyTolerance), so saving here changes
                    ' what those tabs show when they are next refilled.
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.UsedBlockCopy = CBDuplicationType.SelectedIndex
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.MaxDriveSizeToCopy = NumericUpDownPercentToDuplicate.Value
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.CopyTolerance = CB2Percent.SelectedIndex
                    mySysInfo.Devices(device).DupliInfo.Configuration.Startup.DuplicatorType = CBDuplicatorStyle.SelectedIndex

                    mySysInfo.Devices(device).DupliInfo.Configuration.Duplicator.Save = False
            End Select

            ' The button and the Save flag are cleared before the command is sent. On a non-zero
            ' status only a message appears, and they stay cleared.
            SaveConfigurationSetting.Visible = False
            ' ConfigurationBuffer(0) is passed after the Update call above has written this tab's
            ' bytes into that buffer, so the update must come first.
            result = SendDD4Command(Volume, device, DD4_Commands.DD4_WriteBuffers, DD4_WriteBuffers_Sub.Write_ConfigurationBuffer, mySysInfo.Devices(device).DupliInfo.ConfigurationBuffer(0))
            ' Zero is treated as success; any other status is shown to the user next to the
            ' message text.
            If result <> 0 Then
                EzbMsgBox("New setting failed to save." & "Status - " & result, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Configuration Settings")
            End If


        Catch ex As Exception
            ' Any exception, from an Update call, a model write or the command, is shown as a
            ' message box. Changes made before the failure remain in the buffer and model.
            MsgBox(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Writes the Startup tab's choices into the configuration buffer. Each combo's SelectedIndex
    ''' is stored as the byte value.
    ''' </summary>
    Public Sub UpdateStartUpOption(ByVal Device As Byte)
        Dim i As Integer
        'Start Up control

        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.Startup)
        ' The Startup block is laid out as consecutive bytes: offset+0 serial port option,
        ' offset+1 second baud byte, offset+2 lazy drive option.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBSerialPortOptions.SelectedIndex
        i += 1
        ' The second baud byte has no control, so it is re-written from the model's
        ' SerialPortBaud(1) to keep its stored value.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.SerialPortBaud(1)

        i += 1
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBLazyDriveTypeOptions.SelectedIndex

        ' Logging and image copy type sit at their own offsets, looked up separately rather than
        ' following the Startup block.
        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.Logging)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBImageLoggingOptions.SelectedIndex

        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.ImageCopyType)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBImageTypeOptions.SelectedIndex

    End Sub
    ''' <summary>
    ''' Writes the Buzzer tab into the buffer. Mode, on time and off time sit at fixed distances
    ''' from the BuzzerControl offset, and the remaining settings use their own offsets.
    ''' </summary>
    Public Sub UpdateBuzzerOption(ByVal Device As Byte)
        Dim i As Integer
        Dim myCount As Integer
        'Update Buzzer control
        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.BuzzerControl)
        myCount = 0
        ' Mode goes at offset+0; offset+1 is left untouched.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBBuzzerModeControl.SelectedIndex

        ' The on time occupies two bytes, offset+2 and offset+3; the first is always set to 0.
        i = i + 2
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = 0
        ' Index n is written as (n+1)*4, so "3 Seconds" (index 2) becomes 12 and "12 Seconds"
        ' becomes 48.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i + 1) = (CBBuzzerOnTime.SelectedIndex + 1) * 4

        i = i + 2
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = 0
        ' The off time uses offset+4 and offset+5 with the same encoding as the on time.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i + 1) = (CBBuzzerOffTime.SelectedIndex + 1) * 4

        ' The remaining buzzer settings are single bytes holding the two-item Disabled/Enabled
        ' index (0 or 1).
        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.BuzzerOfTime)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBBuzzerOff.SelectedIndex

        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.BuzzerOnIffailure)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBBeepAtStartupIfFail.SelectedIndex

        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.BuzzerOnIfSingle)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBBeepAtStartupIfSingle.SelectedIndex

    End Sub
    ''' <summary>
    ''' Writes the RaidUnit tab into the buffer, one element per setting, each at its own looked-up
    ''' offset.
    ''' </summary>
    Public Sub UpdateRaidUnitOption(ByVal Device As Byte)
        Dim i As Integer

        'Update Raid control
        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.DriveSizeToCopy)
        ' The percentage is stored as a plain number, e.g. 80 percent becomes 80, matching what
        ' LoadRaidUnitValues reads back through MaxDriveSizeToCopy.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = NumericUpDownPercentToCopy.Value

        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.CopyTolerance)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBCopyTolerance.SelectedIndex

        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.RejectedLevel)
        ' The NumericUpDown Decimal values for the reject count and release time are converted
        ' implicitly to the buffer's element type.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = NumericUpDownRejectCount.Value

        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.ReleaseTime)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = NumericUpDownRebuildRealeaseTime.Value

    End Sub
    ''' <summary>
    ''' Writes the HostUnit tab into the buffer; the host connection type is not written because it
    ''' is only displayed.
    ''' </summary>
    Public Sub UpdateHostUnitOption(ByVal Device As Byte)
        Dim i As Integer

        'Update Host control
        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.SmartOpertion)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBHostSmartOperation.SelectedIndex

        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.SmartAttribute)
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBHostSmartAttribute.SelectedIndex

        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.UdmaSetting)
        ' The UDMA list index (0 "Disable" through 7 "AUTO") is written directly as the setting
        ' value.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = CBHostUdmaSupport.SelectedIndex

        i = GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.HostMaxRetry)
        ' The retry count is written as the control's numeric value, the same value the click
        ' handler copies to MaxHostRetryCommand.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(i) = NumericUpDownHostMaxRetry.Value

    End Sub

End Class
