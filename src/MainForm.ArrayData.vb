Imports System.Web
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports System.Runtime.InteropServices
Imports System.Threading
Imports SysCon.Error_Handler
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.Misc ' require for UltraButton
Imports System.Security

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Tab General Form Control"
    ''' <summary>
    ''' Fills the General tab labels from the device's DupliInfo. It also sets the device's Protocol
    ''' as a side effect.
    ''' </summary>
    Public Sub LoadGeneralTabValues(ByVal Device As Byte)
        GeneralProductType.Text = mySysInfo.Devices(Device).DupliInfo.DupliType
        GeneralSerailNumber.Text = mySysInfo.Devices(Device).DupliInfo.Serial_Number
        GeneralHostConnection.Text = mySysInfo.Devices(Device).DupliInfo.HostConnection
        GeneralBaseFirmware.Text = mySysInfo.Devices(Device).DupliInfo.BaseBiosRev + " - " + mySysInfo.Devices(Device).DupliInfo.FPGACodeRev

        GeneralFirmwarUpgrade.Text = mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev + " - " + mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev
        ' Protocol is written back onto the device record before it is used on the next line, so
        ' this order must stay.
        mySysInfo.Devices(Device).Protocol = " ( " + Me.GetTransferProtocol(mySysInfo.Devices(Device).DD4TransferProtocol) + ")"
        GeneralInterffaceType.Text = mySysInfo.Devices(Device).BusType + mySysInfo.Devices(Device).Protocol

    End Sub
#End Region

#Region "Load Intial channels Tab default values"

    ''' <summary>
    ''' Binds channel entry 0 to the controls ending in 1 and entry 1 to those ending in 2, with
    ''' option text at index 0 for Disable and 1 for Enable.
    ''' </summary>
    Public Sub LoadIntiaChannelsTabValues(ByVal Device As Byte)


        ' New ChannelTabsValues(2) creates three entries, indices 0 to 2. Only entries 0 and 1 are
        ' filled below, and each AutoScan and Interrupt list also has three slots with only 0 and
        ' 1 set.
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab = New ChannelTabsValues(2) {}
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).AutoScan = New String(2) {}
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).Interrupt = New String(2) {}
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).AutoScan = New String(2) {}
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).Interrupt = New String(2) {}


        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).AutoScan(0) = "Disable"
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).AutoScan(1) = "Enable"
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).Interrupt(0) = "Disable"
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).Interrupt(1) = "Enable"
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).AutoScanControl = CBChannelAutoScan1
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).InterruptControl = CBChannelInterrupt1

        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).ChannelTimeOutControl = NumericChannelTimeOut1
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).ChannelSoftErrorTresholdControl = NumericChannelSoftErrorThreshold1
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(0).ChannelResponseTimeThresholdControl = NumericChannelResponseTimeThreshold1

        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).AutoScan(0) = "Disable"
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).AutoScan(1) = "Enable"
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).Interrupt(0) = "Disable"
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).Interrupt(1) = "Enable"
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).AutoScanControl = CBChannelAutoScan2
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).InterruptControl = CBChannelInterrupt2

        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).ChannelTimeOutControl = NumericChannelTimeOut2
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).ChannelSoftErrorTresholdControl = NumericChannelSoftErrorThreshold2
        mySysInfo.Devices(Device).DupliInfo.ChannelsTab(1).ChannelResponseTimeThresholdControl = NumericChannelResponseTimeThreshold2


    End Sub

#End Region

#Region "Update General Array Data "

    ''' <summary>
    ''' Decodes ArrayBuffer into RaidArray and the per-channel records. Every position comes from
    ''' GetDupliDiskRaidArrayMemberOffset, so ArrayBuffer must already hold the unit's data and be
    ''' long enough for each offset read.
    ''' </summary>
    Public Sub UpdateGeneralArrayData(ByVal Device As Byte)
        Dim i As Integer

        ' Array Type (DupliDiskTechnologies.Disable - Mirror - Incubation)
        i = EzImage.GetDupliDiskRaidArrayMemberOffset(ArrayBufferMemberInfo.ArrayType, 0)

        ' The byte is turned into its decimal text and then converted to DupliDiskType. For
        ' example, byte 1 becomes "1", which becomes the type's value 1.
        mySysInfo.Devices(Device).DupliInfo.RaidArray.ArrayType = CType(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i).ToString, Globals.DupliDiskType)

        ' The fields from ArrayType to RebuildUnitTargetChannel are read as consecutive single
        ' bytes. Each read depends on every increment before it, so adding, dropping or reordering
        ' one read shifts all later fields.
        i = i + 1

        mySysInfo.Devices(Device).DupliInfo.RaidArray.SubArrayType = CType(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i), String)
        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.NumberOfChannels = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)

        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)

        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.PrimaryChannel = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)
        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.MirroredChannel = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)
        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.SpareChannel = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)
        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.BackupChannel = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)
        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.Status = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)
        i = i + 1

        'Updated when RaidArray.Status = DupliDiskTechnologies.CriticalDegraded
        'DupliDiskTechnologies.NotUsed = 0
        'DupliDiskTechnologies.MultipleFailures = 1
        'DupliDiskTechnologies.InvalidConfiguration = 2
        'DupliDiskTechnologies.TargetDriveTooSmall = 3
        'DupliDiskTechnologies.ARSBTargetDriveTooSmall = 4
        'DupliDiskTechnologies.ARSBMultipleDriveFailures = 5
        'DupliDiskTechnologies.ARSBSourceDriveFailed = 6

        mySysInfo.Devices(Device).DupliInfo.RaidArray.NotUsedSubStatus = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)

        i = i + 1

        ' Convert.ToBoolean maps any nonzero byte to True and only 0 to False.
        mySysInfo.Devices(Device).DupliInfo.RaidArray.Identical = Convert.ToBoolean(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i))
        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.Mirror = Convert.ToBoolean(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i))
        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.AutoRebuild = Convert.ToBoolean(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i))
        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.AutoScan = Convert.ToBoolean(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i))
        i = i + 1
        'After sucessful completion of this command the Web Server should wait 3 seconds for Rebuild to start and then send the command any subsequent calls
        'to query status will be to reset the Ultimate Session Timeout.
        ' RebuildUnitStatus = 0 means that array is not being rebuild and any other value means that the rebuild is ongoing
        'The status of the rebuild can be determined by using the GetRebuildStatus interface. The RebuildStatus
        'will be either RAID STATUS Rebuild xx% Done or ARSB STATUS Rebuild xx% Done where xx% is
        'the percent of the drive that had been rebuilt at the time of receiving the status (right justified).
        ' the percentage ranges from 1 to 99; a status of 100% indicates that the rebuild has completed

        mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitStatus = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)

        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitSubStatus = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)
        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitSourceChannel = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)
        i = i + 1
        mySysInfo.Devices(Device).DupliInfo.RaidArray.RebuildUnitTargetChannel = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)
        'The total ammong of disk space available to the host on the array
        ' this as convert to Gigabyte as shown bellow

        i = EzImage.GetDupliDiskRaidArrayMemberOffset(ArrayBufferMemberInfo.LogicalDiskCapacity, 0)
        ' Capacity is found by its own offset lookup, not by continuing the byte run above. It is
        ' a count of 512-byte blocks.
        mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalDiskCapacity = ConvertToLong(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer, i)

        ' Example: 1,953,525,168 blocks * 512 = 1,000,204,886,016 bytes, giving 1000.204886016 GB
        ' in decimal units.
        mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalDiskCapacityInGB = Convert.ToDecimal(mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalDiskCapacity * 512 / 1000 / 1000 / 1000)

        ' "####.##" keeps at most two decimals and drops trailing zeros, so 1000.204886 becomes
        ' "1000.2 GB".
        mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalCapacity = Format(mySysInfo.Devices(Device).DupliInfo.RaidArray.LogicalDiskCapacityInGB, "####.##").ToString + " GB"

        ' New DupliDiskDrives(2) creates three entries, indices 0 to 2, and replaces the previous
        ' array on every call. Model_Number and Serial_Number are built with +=, so this keeps
        ' text from an earlier call from piling up. MaxChennels must not exceed 3, or the loop
        ' indexes past this array and ChanelsInfo. Each channel's Valid is carried over below.
        Dim LastChannels() As DupliDiskDrives = mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels
        mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels = New DupliDiskDrives(2) {}

        'Get Subarray Members Info
        'Get Array Channel(0,1,2, and Status Led info
        ''============================================

        mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo = New ChannelSpecificInfo(2) {}

        ' ch is 1-based; every array index and offset lookup below uses ch - 1.
        For ch As Integer = 1 To mySysInfo.Devices(Device).DupliInfo.MaxChennels
            i = EzImage.GetDupliDiskRaidArrayMemberOffset(ArrayBufferMemberInfo.ChannelServiceMode, CType(ch - 1, Byte))


            mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Service = Convert.ToBoolean(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i))

            '    Active controls the color of the channel icon if it false, the icon is red triangle and the configuration changes are ignored
            i = i + 1
            mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Status = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)

            ' ChannelStatus_Initial = 0
            ' ChannelStatus_Active = 1
            ' ChannelStatus_Idle = 2
            ' ChannelStatus_Failed = 3
            ' ChannelStatus_Discrete = 4

            i = i + 1
            mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Mounted = Convert.ToBoolean(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i))
            ' This control the mount unmount of channel on host.. Will show it on the channel Icon later. Move it out to channel 
            ' later once it has been tested.
            ' On Track Bar it is controled by cbMounted
            i = EzImage.GetDupliDiskRaidArrayMemberOffset(ArrayBufferMemberInfo.ChannelModelNumber, CType(ch - 1, Byte))

            For j As Integer = 1 To 20
                ' Within each two-byte pair the first character sits at the odd byte (i + 1) and
                ' the second at the even byte (i), so they are appended in that order. 20 pairs
                ' give 40 characters.
                mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Model_Number += Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i + ((j - 1) * 2) + 1))
                mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Model_Number += Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i + ((j - 1) * 2)))
            Next

            i = EzImage.GetDupliDiskRaidArrayMemberOffset(ArrayBufferMemberInfo.ChannelSerialNumber, CType(ch - 1, Byte))

            For j As Integer = 1 To 10
                ' Same pair order as the model number, over 10 pairs (20 bytes).
                mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Serial_Number += Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i + ((j - 1) * 2) + 1))
                mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Serial_Number += Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i + ((j - 1) * 2)))

            Next

            ' i still holds the start of the serial-number field, because the loop above only
            ' indexes from it and never moves it. A zero first byte there blanks the model number
            ' just read for this channel.
            If mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i) = 0 Then
                mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Model_Number = ""
            End If

            i = EzImage.GetDupliDiskRaidArrayMemberOffset(ArrayBufferMemberInfo.LedStatus, CType(ch - 1, Byte))


            mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Led = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)
            'The led status is controled by the firmware. Only to read the status and disply it.

            i = EzImage.GetDupliDiskRaidArrayMemberOffset(ArrayBufferMemberInfo.DiskCapacity, CType(ch - 1, Byte))

            mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Capacity = ConvertToLong(mySysInfo.Devices(Device).DupliInfo.ArrayBuffer, i)

            ' The same eight bytes are parsed twice: as the raw block count in Capacity and as
            ' display text in CapacityGB.
            mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).CapacityGB = Me.GetDriveCapacity(Device, i)

            ' Calculate the drive size in blocks and assign it 
            ' to the dup channel

            'The physical disk capacity in numbers of blocks (512 bytes block)
            'Once module has been started it need to be converted to readable numbers

            'used to compare with the logical array size the make sure array size is not bigger than individual disk


            'If setup interface is not being used to disable or enable the channel than....
            ' will only allow to disable one drive and/or change Name. As long as Valid vleu has been changed and GUI
            ' is supose to be updated for that channel because initially  mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Valid and mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Service
            ' is 1 which is like channel has been disabled so there for the UI is not updated

            If LastChannels IsNot Nothing Then mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Valid = LastChannels(ch - 1).Valid
            If mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Valid <> mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Service Then

                ' The tooltip text is built before Valid is updated on the next line.
                Dim ToolTipMessage As String = SetDriveTipInfo(Device, CType(ch - 1, Byte))

                mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Valid = mySysInfo.Devices(Device).DupliInfo.RaidArray.Channels(ch - 1).Service

                Try


                    ' Controls are touched only once FormIsLoaded is "YES". Any exception here is
                    ' swallowed, so a failed UI update does not stop the remaining channels or the
                    ' StatusLed read below.
                    If FormIsLoaded = "YES" Then
                        Me.SetToolTip(mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(ch - 1), ToolTipMessage)
                        mySysInfo.Devices(Device).DupliInfo.DupliDisk.Channels(ch - 1).Text = GetChannelState(Device, CType(ch - 1, Byte))
                    End If
                Catch ex As Exception

                End Try
            End If


            UpdateChannelsInfo(Device, CType(ch - 1, Byte))

        Next


        i = EzImage.GetDupliDiskRaidArrayMemberOffset(ArrayBufferMemberInfo.StatusLEDState, 0)

        mySysInfo.Devices(Device).DupliInfo.RaidArray.StatusLed = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(i)

        ' NoneActiveChannel is the inverse flag: 1 only when ActiveChannel is 0, otherwise 0.
        If mySysInfo.Devices(Device).DupliInfo.RaidArray.ActiveChannel = 0 Then
            mySysInfo.Devices(Device).DupliInfo.RaidArray.NoneActiveChannel = 1
        Else
            mySysInfo.Devices(Device).DupliInfo.RaidArray.NoneActiveChannel = 0

        End If

    End Sub


    '=========================================================
    'This function  returns the  amount of physical space available on HDD
    'in GB's
    'InputParameters:
    '           Device -  specify physical Unit
    '           offset - specify where the drive capacity starts in the array buffer
    '=========================================================
    Function GetDriveCapacity(ByVal Device As Byte, ByVal offset As Int32) As String

        ' Reads eight bytes from offset, least significant first, as a count of 512-byte blocks.
        ' This is the same layout ConvertToLong reads.
        Dim TotalBytes As UInt64 = 0
        ' Multiplier steps through 256, 65,536 and so on up to 256^7. The largest term, 255 *
        ' 256^7, still fits in UInt64.
        Dim Multiplier As UInt64 = 256
        Dim i As Int32 = 0

        TotalBytes += mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(offset)

        TotalBytes += mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(offset + 1) * Multiplier

        Multiplier = Convert.ToUInt64(Multiplier * 256)
        TotalBytes += mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(offset + 2) * Multiplier

        Multiplier = Convert.ToUInt64(Multiplier * 256)
        TotalBytes += mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(offset + 3) * Multiplier

        Multiplier = Convert.ToUInt64(Multiplier * 256)
        TotalBytes += mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(offset + 4) * Multiplier

        Multiplier = Convert.ToUInt64(Multiplier * 256)
        TotalBytes += mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(offset + 5) * Multiplier

        Multiplier = Convert.ToUInt64(Multiplier * 256)
        TotalBytes += mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(offset + 6) * Multiplier

        Multiplier = Convert.ToUInt64(Multiplier * 256)
        TotalBytes += mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(offset + 7) * Multiplier

        If TotalBytes <> 0 Then


            ' Example: 1,953,525,168 blocks gives 1000.204886016, which "###.##" formats as
            ' "1000.2", returned as "1000.2 GB".
            Dim volume As Decimal = Format(Convert.ToDecimal(((TotalBytes * 512) / (1000 * 1000 * 1000))), "###.##")

            Return Convert.ToString(volume) + " GB"
        End If
        ' A zero block count returns "0" with no " GB" suffix.
        Return "0"
    End Function

#End Region

    ''' <summary>
    ''' Assembles eight bytes from offset, least significant first. For example, bytes 0, 16, 0, 0,
    ''' 0, 0, 0, 0 give 16 * 256 = 4096. Buffer must hold offset + 7, or indexing throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function ConvertToLong(ByVal Buffer() As Byte, ByVal offset As Int32) As UInt64

        Dim TotalBytes As Int64 = 0
        Dim Multiplier As UInt64 = 256
        'Lba Capacity Low

        TotalBytes = Buffer(offset)  'C_CDriveCapacity


        'calculate size of Lba capacity
        TotalBytes += Buffer(offset + 1) * Multiplier
        Multiplier = Multiplier * 256
        TotalBytes += Buffer(offset + 2) * Multiplier

        Multiplier = Multiplier * 256
        TotalBytes += Buffer(offset + 3) * Multiplier

        Multiplier = Multiplier * 256
        TotalBytes += Buffer(offset + 4) * Multiplier

        Multiplier = Multiplier * 256
        TotalBytes += Buffer(offset + 5) * Multiplier

        Multiplier = Multiplier * 256
        TotalBytes += Buffer(offset + 6) * Multiplier

        Multiplier = Multiplier * 256
        TotalBytes += Buffer(offset + 7) * Multiplier
        Return CType(TotalBytes, UInt64)
    End Function

End Class
