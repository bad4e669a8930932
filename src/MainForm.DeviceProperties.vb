' Decodes the configuration and array buffers read from each DD4 device into the shared
' mySysInfo.Devices records, and builds the device list and home view of the main form.
' LoadDupliDiskProperties drives the read path. It fills two buffers through SendDD4Command and
' checks their signature bytes, then hands the configuration buffer to UpdateStartupOptions and
' UpdateGeneralInfo. Those two walk the buffer at offsets supplied by EzImage and join low and
' high bytes into little-endian words. LoadEzRaidDevices runs over the device entries, sets
' channel count, button array and product type by sub-array type, calls the matching loader and
' ends on the home panel. All methods share the per-device DupliInfo state, so a buffer must be
' read and validated before any Update method decodes it.
Imports System.Resources

Imports System.IO.Ports
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Threading
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Drawing.Printing

Imports System.Runtime.InteropServices
Imports System.Security.AccessControl

Imports DD4.FormsHelper
Imports DD4.DialogHelper

Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinSplitter


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that methods of MainForm can bind to its events through Handles
    ''' clauses; the picture box is created together with the form.
    ''' </summary>
    Private WithEvents _DragControlCopy As New Infragistics.Win.UltraWinEditors.UltraPictureBox
    Private _ButtonStateHelper As New ButtonStateHelper()
    ''' <summary>
    ''' The three BackgroundWorker fields are created with the form and declared WithEvents, so
    ''' their DoWork, ProgressChanged and RunWorkerCompleted events can be bound with Handles
    ''' clauses in MainForm.
    ''' </summary>
    Private WithEvents DiskCopy As New BackgroundWorker
    Private WithEvents mountImageFile As New BackgroundWorker
    Private WithEvents unmountImageFile As New BackgroundWorker
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can touch controls
    ''' directly; each starts stopped until Enabled is set or Start is called.
    ''' </summary>
    Private WithEvents isoTimer As New System.Windows.Forms.Timer
    Private WithEvents burnTimer As New System.Windows.Forms.Timer
    Private WithEvents cancelTimer As New System.Windows.Forms.Timer

    ''' <summary>
    ''' InitializeComponent must run first so the designer-created controls, such as
    ''' uxplbarNavigationBar and the panels, exist before any Load method touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Loading Configuration"

    ''' <summary>
    ''' Resets the form to its start view. It clears the arrow state, re-enables the main menu,
    ''' makes the Home group of the navigation bar selected, enabled and active, and shows the RAID
    ''' device panel; LoadEzRaidDevices calls it as its last step.
    ''' </summary>
    Public Sub LoadHomePanel()
        Call SetArrows("False", "False", "False", "")
        EnableDisableMainMenu(True)

        ' The Home group is both selected and made active, and the bar itself is enabled
        ' afterwards, so the group is shown even when the bar had been disabled.
        uxplbarNavigationBar.SelectedGroup = uxplbarNavigationBar.Groups.Item("Home")
        uxplbarNavigationBar.Groups.Item("Home").Enabled = True
        uxplbarNavigationBar.ActiveGroup = uxplbarNavigationBar.Groups.Item("Home")
        uxplbarNavigationBar.Enabled = True

        ' ViewPanel runs only after the navigation state is set and always shows PanelRaidDevices,
        ' whatever panel was visible before.
        Call ViewPanel(PanelRaidDevices)
    End Sub
    ''' <summary>
    ''' Reads the configuration buffer and the array buffer of one device and checks both
    ''' signatures. It then decodes the configuration fields and sets the channel count and the
    ''' Rebuild group caption from the array type. A failed command or a bad signature ends the
    ''' method silently, so the caller gets no error and fields decoded up to that point keep their
    ''' values.
    ''' </summary>
    Public Sub LoadDupliDiskProperties(ByVal Device As Byte)
        ' ===========================================================================================================
        ' = CONFIGURATION BUFFER:  Read the configuration buffer and the array buffer of the device
        ' ===========================================================================================================
        Dim RaidArrayType As Byte
        Dim ArrayInfoOffset As Integer
        Dim Volume As Char

        ' A null character is passed as the volume argument to both SendDD4Command calls.
        Volume = Chr(0)
        ArrayInfoOffset = 0

        ' == GET THE DEVICE PROPERTIES  HERE ================================================
        '  = And update the device information  
        ' ===================================================================================
        Dim Result As Integer
        ' New Byte(512) {} gives 513 elements, indices 0 to 512, so index 511 used by the
        ' signature check is in range; each call replaces the device's previous buffers.
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer = New Byte(512) {}
        mySysInfo.Devices(Device).DupliInfo.ArrayBuffer = New Byte(512) {}
        ' SendDD4Command receives element 0 of the new buffer as its target, and a result of 0
        ' counts as success; the signature check then reads this same array.
        Result = SendDD4Command(Volume, Device, DD4_Commands.DD4_ReadBuffers, DD4_ReadBuffers_Sub.Configuration, mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(0))
        ' The signature check only runs when the command returns 0; with any other result the
        ' buffer is not decoded either.
        If Result = 0 Then
            ' On a bad signature the method returns before UpdateStartupOptions, so the Startup
            ' and GeneralInfo fields keep the values of an earlier load while ConfigurationBuffer
            ' already refers to the new array.
            If Not IsConfigurationBufferValid(Device) Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        ' Both decoders read only ConfigurationBuffer, so they run before the array buffer is
        ' requested; if the array read fails later, the configuration fields are still updated.
        UpdateStartupOptions(Device)
        UpdateGeneralInfo(Device)

        Result = SendDD4Command(Volume, Device, DD4_Commands.DD4_ReadBuffers, DD4_ReadBuffers_Sub.ArrayBuffer, mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(0))
        If Result = 0 Then
            If Not IsArrayBufferValid(Device) Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        ' EzImage supplies the offset of the array type member for array index 0, and the type
        ' byte sits one byte past it; for example, an offset of 16 reads ArrayBuffer(17).
        ArrayInfoOffset = EzImage.GetDupliDiskRaidArrayMemberOffset(ArrayBufferMemberInfo.ArrayType, 0)
        RaidArrayType = mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(ArrayInfoOffset + 1)

        ' A type byte of &H14 gives three channels and the caption "Duplicate". Any other value,
        ' for example &H0E, gives two channels and the caption "Rebuild".
        Select Case RaidArrayType
            Case &H14
                ' Duplicator
                mySysInfo.Devices(Device).DupliInfo.MaxChennels = 3
                uxplbarNavigationBar.Groups.Item("Rebuild").Text = "Duplicate"
            Case Else
                mySysInfo.Devices(Device).DupliInfo.MaxChennels = 2
                uxplbarNavigationBar.Groups.Item("Rebuild").Text = "Rebuild"
        End Select

        ' UpdateGeneralArrayData runs after MaxChennels is set. The rebuild buffer that follows is
        ' replaced by a fresh 513-byte array only when both reads and both signature checks
        ' passed; an early exit keeps the previous RebuildBuffer.
        UpdateGeneralArrayData(Device)

        ' = Initialize the rebuild buffer
        mySysInfo.Devices(Device).DupliInfo.RebuildBuffer = New Byte(512) {}

    End Sub

    ''' <summary>
    ''' A configuration buffer is valid only when indices 0 and 1 hold &amp;H5A, &amp;HA5 and
    ''' indices 510 and 511 hold the same pair reversed, &amp;HA5, &amp;H5A. For example, a buffer
    ''' that begins 5A A5 and also ends 5A A5 fails the second test. Index 512 is not part of the
    ''' check.
    ''' </summary>
    Public Function IsConfigurationBufferValid(ByVal Device As Byte) As Boolean
        If mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(0) <> &H5A Or mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(1) <> &HA5 Then Return False
        If mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(510) <> &HA5 Or mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(511) <> &H5A Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Only the leading &amp;H5A, &amp;HA5 pair is tested here; unlike the configuration buffer, no
    ''' trailing bytes are checked.
    ''' </summary>
    Public Function IsArrayBufferValid(ByVal Device As Byte) As Boolean
        If mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(0) <> &H5A Or mySysInfo.Devices(Device).DupliInfo.ArrayBuffer(1) <> &HA5 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Copies the Startup block of the configuration buffer into Configuration.Startup, advancing a
    ''' running offset from the Startup member offset S. Most fields are one byte; three are
    ''' little-endian words built as low byte plus high byte times 256, so bytes &amp;H2C, &amp;H01
    ''' give 44 + 256 = 300. The block spans S to S+33, and the field order must match the device
    ''' layout exactly: adding or dropping one increment shifts every later field.
    ''' </summary>
    Public Sub UpdateStartupOptions(ByVal Device As Byte)

        Dim ByteOffset As Integer

        ByteOffset = EzImage.GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.Startup)
        ' SerialPortBaud gets three elements, indices 0 to 2; only indices 0 and 1 are filled
        ' below, from S and S+1, so index 2 stays 0.
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.SerialPortBaud = New Byte(2) {}

        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.SerialPortBaud(0) = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.SerialPortBaud(1) = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        ' LazyDriveDeleay takes the byte at S+2, and the single-byte fields then follow one per
        ' offset up to EzCopySourceDrive at S+9.
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.LazyDriveDeleay = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.BeepAfterColdBootFailure = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.BeepAfterColdBootSingle = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.SwitchChannelSoftError = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.FailDriveForSoftError = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.BootSectorProtection = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.UdmaExtendedCycle = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.EzCopySourceDrive = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        ' The first word spans S+10 and S+11; the offset advances by 2 after each word, so
        ' MaxDriveSizeToCopy is at S+12 and MaxHostRetryCommand at S+14.
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.MinimumTimeBeforeTurnningBuzzerOff = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.MaxDriveSizeToCopy = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.MaxHostRetryCommand = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        ' From S+16 the fields are single bytes again, ending with EzCopyTransferMode at S+33; the
        ' offset is not advanced after that last read.
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.SmartOperation = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.SmartAtribute = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.InformationBufferLog = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1

        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.AutoRebuild = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.AutoScan = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.MirrorBackupDrive = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.RTCStatus = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.UsedBlockCopy = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.BaseCodeUpgrade = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.AtapiWriteProtect = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.LastKey = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.LogInformation = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.KeyLockPosition = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.FourceEzBackupAsFixedDisk = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.AtapiUtilityReqest = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.CopyTolerance = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.EzCopyTargetDrive = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        ByteOffset = ByteOffset + 1
        mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.EzCopyTransferMode = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)

        ' DuplicatorType is located by its own member offset rather than the running offset. The
        ' Try block discards any exception from the lookup or the index, which leaves
        ' DuplicatorType at its previous value.
        Try
            ByteOffset = EzImage.GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.DuplicatorType)
            mySysInfo.Devices(Device).DupliInfo.Configuration.Startup.DuplicatorType = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Decodes the product code, the General block, the type and serial strings and four revision
    ''' numbers from the configuration buffer into DupliInfo. All multi-byte values are
    ''' little-endian words. Each string and revision is located through its own EzImage offset, so
    ''' their order within this method does not affect the result.
    ''' </summary>
    Public Sub UpdateGeneralInfo(ByVal Device As Byte)

        Dim ByteOffset As Integer
        Dim RevisionHex As String
        Dim RevisionWord As Integer
        Dim Counter As Integer

        ' ProductCode is the word in bytes 2 and 3, directly after the two signature bytes; bytes
        ' &H34, &H12 give &H1234.
        mySysInfo.Devices(Device).DupliInfo.Configuration.ProductCode = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(2) _
        + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(3) * 256)

        ' The General block is 15 consecutive words from offset G: ArrayType at G, PowerMode at
        ' G+2 and so on, up to BuzzerStatus at G+28, 30 bytes in all.
        ByteOffset = EzImage.GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.General)
        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.ArrayType = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.PowerMode = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.RebuildReleaseTime = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.RebuildType = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.RebuildTimeOut = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.WatchDogTimerInterval = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.HostType = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ' HostConnection is derived immediately from the HostType just decoded, so the two always
        ' match the current buffer.
        mySysInfo.Devices(Device).DupliInfo.HostConnection = GetHostConnection(mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.HostType)

        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.RejectLevel = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.ReadLoadShering = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.UdmaSetting = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.MdmaSetting = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.BuzzerControl = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.BeepOnTimeControl = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.BeepOffTimeControl = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)
        ByteOffset = ByteOffset + 2

        mySysInfo.Devices(Device).DupliInfo.Configuration.GeneralInfo.BuzzerStatus = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) _
            + (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)

        ' Update DupliType String
        ByteOffset = EzImage.GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.DupliDiskType)
        ' The type string is cleared, then built from at most 14 bytes, one character per byte,
        ' stopping at the first zero byte. A zero first byte leaves it empty, and a field with no
        ' zero yields all 14 characters.
        mySysInfo.Devices(Device).DupliInfo.DupliType = String.Empty
        For Counter = 1 To 14
            If mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + Counter - 1) = 0 Then Exit For
            mySysInfo.Devices(Device).DupliInfo.DupliType = mySysInfo.Devices(Device).DupliInfo.DupliType & Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + Counter - 1))
        Next

        ' Update Serial Number String
        ByteOffset = EzImage.GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.DupliDiskSerailNumber)
        ' The serial number follows the same rule with a limit of 16 bytes.
        mySysInfo.Devices(Device).DupliInfo.Serial_Number = String.Empty
        For Counter = 1 To 16
            If mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + Counter - 1) = 0 Then Exit For
            mySysInfo.Devices(Device).DupliInfo.Serial_Number = mySysInfo.Devices(Device).DupliInfo.Serial_Number & Convert.ToChar(mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + Counter - 1))
        Next

        ' Update Base Bios Revision Number
        ByteOffset = EzImage.GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.BaseBiosVerion)
        ' Revision words are shown as the first hex digit, a dot, the second digit, a dot, then
        ' the next two digits. Bytes &H15, &H12 form &H1215, Hex gives "1215" and the result is
        ' "1.2.15". Hex drops leading zeros, so the word must be at least &H1000; a shorter string
        ' makes Substring throw ArgumentOutOfRangeException, which propagates out of this method.
        RevisionWord = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) + mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256
        RevisionHex = Hex(RevisionWord)
        mySysInfo.Devices(Device).DupliInfo.BaseBiosRev = RevisionHex.Substring(0, 1)

        mySysInfo.Devices(Device).DupliInfo.BaseBiosRev = mySysInfo.Devices(Device).DupliInfo.BaseBiosRev & "."
        mySysInfo.Devices(Device).DupliInfo.BaseBiosRev = mySysInfo.Devices(Device).DupliInfo.BaseBiosRev & RevisionHex.Substring(1, 1)
        mySysInfo.Devices(Device).DupliInfo.BaseBiosRev = mySysInfo.Devices(Device).DupliInfo.BaseBiosRev & "."
        mySysInfo.Devices(Device).DupliInfo.BaseBiosRev = mySysInfo.Devices(Device).DupliInfo.BaseBiosRev & RevisionHex.Substring(2, 2)

        ' Get Upgrade Bios Version 
        ByteOffset = EzImage.GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.UpgrateBiosVerion)
        RevisionWord = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) + mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256
        ' The upgrade revision defaults to "None" and is formatted only for a non-zero word, so a
        ' zero word never reaches Substring.
        mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev = "None"

        If RevisionWord <> 0 Then
            RevisionHex = Hex(RevisionWord)
            mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev = RevisionHex.Substring(0, 1)
            mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev = mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev & "."
            mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev = mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev & RevisionHex.Substring(1, 1)
            mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev = mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev & "."
            mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev = mySysInfo.Devices(Device).DupliInfo.UpgradeBiosRev & RevisionHex.Substring(2, 2)
        End If

        ' Update FPGA Code Revision Number
        ByteOffset = EzImage.GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.BaseFPGAVerion)
        ' Unlike the two upgrade revisions, the base FPGA revision has no zero check, so it
        ' depends on the same four-digit rule as the base BIOS revision.
        RevisionWord = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) + mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256
        RevisionHex = Hex(RevisionWord)

        mySysInfo.Devices(Device).DupliInfo.FPGACodeRev = RevisionHex.Substring(0, 1)
        mySysInfo.Devices(Device).DupliInfo.FPGACodeRev = mySysInfo.Devices(Device).DupliInfo.FPGACodeRev & "."
        mySysInfo.Devices(Device).DupliInfo.FPGACodeRev = mySysInfo.Devices(Device).DupliInfo.FPGACodeRev & RevisionHex.Substring(1, 1)
        mySysInfo.Devices(Device).DupliInfo.FPGACodeRev = mySysInfo.Devices(Device).DupliInfo.FPGACodeRev & "."
        mySysInfo.Devices(Device).DupliInfo.FPGACodeRev = mySysInfo.Devices(Device).DupliInfo.FPGACodeRev & RevisionHex.Substring(2, 2)

        ' Update Upgrade FPGA Code Version
        ByteOffset = EzImage.GetDupliDiskConfigurationMemberOffset(ConfigurationMemberInfo.UpgradeFPGAVerion)
        RevisionWord = mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) + mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256
        mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev = "None"
        If RevisionWord <> 0 Then
            RevisionHex = Hex(RevisionWord)
            mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev = RevisionHex.Substring(0, 1)
            mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev = mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev & "."
            mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev = mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev & RevisionHex.Substring(1, 1)
            mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev = mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev & "."
            mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev = mySysInfo.Devices(Device).DupliInfo.UpgradeFPGARev & RevisionHex.Substring(2, 2)
        End If


    End Sub

    ''' <summary>
    ''' Decodes one channel's settings from the configuration buffer into ChanelsInfo(Channel). Four
    ''' consecutive words start at the channel's _AutoScan offset A: AutoScan at A, ChannelTimeOut
    ''' at A+2, SoftErrorThreshold at A+4 and ResponseTimeThreshold at A+6. Interrupt is read at its
    ''' own per-channel offset rather than after them. ConfigurationBuffer must already hold a
    ''' buffer that LoadDupliDiskProperties has read and validated.
    ''' </summary>
    Public Sub UpdateChannelsInfo(ByVal Device As Byte, ByVal Channel As Byte)

        Dim ByteOffset As Integer

        ByteOffset = EzImage.GetChannelConfigurationMemberOffset(ChannelConfigurationMemberInfo._AutoScan, Channel)
        mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(Channel).AutoScan = _
            mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) + _
            (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)

        ByteOffset = ByteOffset + 2
        mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(Channel).ChannelTimeOut = _
            mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) + _
            (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)

        ByteOffset = ByteOffset + 2
        mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(Channel).SoftErrorThreshold = _
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) + _
            (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)

        ByteOffset = ByteOffset + 2
        mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(Channel).ResponseTimeThreshold = _
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) + _
            (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)

        ByteOffset = EzImage.GetChannelConfigurationMemberOffset(ChannelConfigurationMemberInfo.Interrupt, Channel)

        mySysInfo.Devices(Device).DupliInfo.Configuration.ChanelsInfo(Channel).Interrupt = _
        mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset) + _
            (mySysInfo.Devices(Device).DupliInfo.ConfigurationBuffer(ByteOffset + 1) * 256)

    End Sub

    ''' <summary>
    ''' Rebuilds the device list. It clears the device panel and the Tools menu, then, for each
    ''' entry whose DD4Device is "YES", picks a loader by sub-array type, and finally returns to the
    ''' home panel. Entries with any other DD4Device value are skipped.
    ''' </summary>
    Public Sub LoadEzRaidDevices()
        ' ===========================================================================================================
        ' ================================================
        ' = Declare variables, objects, and settings
        ' ================================================
        ' = Variables
        Dim SubArrayType As Byte = 0
        Dim Device As Integer

        ' ================================================
        ' = Initialize objects
        ' ================================================
        ' Loop through each device connected to that controller

        PanelDupliDisks.Controls.Clear()
        MenuItemTools.MenuItems.Clear()

        ' The counter is 1-based and every access uses Device - 1, so entries 0 to TotalDevices -
        ' 1 are read; with TotalDevices of 0 the body never runs and only the home panel is shown.
        For Device = 1 To mySysInfo.TotalDevices
            If (mySysInfo.Devices(Device - 1).DD4Device = "YES") Then
                ' Load Device image
                SubArrayType = mySysInfo.Devices(Device - 1).DupliInfo.RaidArray.SubArrayType
                ' &H14 gives three channels and a four-element button array, indices 0 to 3; &HE
                ' gives two channels and a three-element array. Each branch sets Channels and
                ' ProductType before its loader runs.
                Select Case SubArrayType
                    Case &H14
                        ' Duplicator unit
                        mySysInfo.Devices(Device - 1).DupliInfo.MaxChennels = 3
                        mySysInfo.Devices(Device - 1).DupliInfo.DupliDisk.Channels = New Infragistics.Win.Misc.UltraButton(3) {}
                        mySysInfo.Devices(Device - 1).DupliInfo.ProductType = "Duplicator"
                        LoadDuplicatorDevice(Device - 1)
                    Case &HE
                        mySysInfo.Devices(Device - 1).DupliInfo.MaxChennels = 2
                        mySysInfo.Devices(Device - 1).DupliInfo.DupliDisk.Channels = New Infragistics.Win.Misc.UltraButton(2) {}
                        mySysInfo.Devices(Device - 1).DupliInfo.ProductType = "EzCopy"
                        LoadDEzCopyDevice(Device - 1)
                    ' &HD has an empty branch, so such a device gets no button array, product type
                    ' or loader call.
                    Case &HD
                    Case Else
                        ' Every other sub-array type is treated as "Raid-1", with tab values
                        ' loaded before the button array and LoadDupliDiskDevice. MaxChennels is
                        ' not set in this branch and keeps whatever value the record already
                        ' holds. LoadTabsValues takes a Byte, so Device - 1 must stay within 0 to
                        ' 255.
                        LoadTabsValues(Device - 1)
                        mySysInfo.Devices(Device - 1).DupliInfo.DupliDisk.Channels = New Infragistics.Win.Misc.UltraButton(2) {}
                        mySysInfo.Devices(Device - 1).DupliInfo.ProductType = "Raid-1"
                        LoadDupliDiskDevice(Device - 1)
                End Select
            End If
        Next Device

        ' Show Home panel
        LoadHomePanel()

    End Sub

    ''' <summary>
    ''' Loads the General tab values before the initial channel tab values for one device; both
    ''' helpers receive the same device index.
    ''' </summary>
    Public Sub LoadTabsValues(ByVal Device As Byte)
        ' ==========================================
        ' = Load the current default configuration
        ' ==========================================
        LoadGeneralTabValues(Device)
        LoadIntiaChannelsTabValues(Device)
    End Sub



#End Region

End Class
