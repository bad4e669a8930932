''' <summary>
''' Holds program-wide state and the record types it is built from. It covers fixed constants and
''' serial-link defaults, module-level fields any code can read and write, and value structures for
''' host disks and volumes, RAID-unit configuration, array and rebuild data, restore-point catalogs
''' and hex records. Because these are Structures, assigning one copies its scalar and
''' nested-structure fields, while arrays and control references inside stay shared between the
''' copies. Fields start at their language defaults: Nothing for arrays, strings and controls
''' declared without New, zero for numbers. Only the lists and text boxes created with New exist
''' from the start.
''' </summary>
Module Globals

    Public Const EzRaid_Manual As String = "EzRAID_Manual.pdf"
    Public Const ADOBE_READER_DOWNLOAD As String = "http://www.adobe.com/products/acrobat/readstep2.html"
    Public Const BRIRELIA_WEBSITE As String = "http://www.product-site.example"
    Public Const EzBackup_Full_UserGuideURL As String = "http://www.product-site.example/Links/Manuals/EzBackup_Full_v4.0_manual/"
    Public Const APP_TYPE As FeatureSets.EzbAppType = FeatureSets.EzbAppType.Swap
    Public Const CURRENT_LICENSING_SCHEME As Licensing.LicensingScheme = Licensing.LicensingScheme.SoftwareKey
    Public Const EZREGISTRATION_VALUE As String = "EzRegistration"
    Public Const SnapShatSupports As Boolean = False
    ''' <summary>
    ''' SerialPort.CommandSize is this size plus 256.
    ''' </summary>
    Public Const SerailPortCommandBufferSize As Integer = 272
    ''' <summary>
    ''' 768 bytes, three times 256, held apart from the 272-byte command buffer size.
    ''' </summary>
    Public Const SerailPortReciveDataSize As Integer = 768

    ''' <summary>
    ''' A VB Structure must declare at least one instance field, and unused supplies it. Every
    ''' setting is Shared, so there is one process-wide copy, read and changed without any instance.
    ''' </summary>
    Structure SerialPort
        Public unused As String
        ''' <summary>
        ''' These are starting values only. Being Shared and not constant, any code may reassign
        ''' them, and every later reader sees the new value.
        ''' </summary>
        Public Shared Port As String = "COM1"
        Public Shared BaudRate As Integer = 38400
        Public Shared StopBits As Integer = 1
        Public Shared Parity As Integer = 0
        Public Shared DataBits As Integer = 8
        Public Shared WriteTimeout As Integer = 2000
        Public Shared ReadTimeout As Integer = 3000
        Public Shared CommandTimeOut As Integer = 30
        ''' <summary>
        ''' This evaluates to 528, the 272-byte command buffer plus 256.
        ''' </summary>
        Public Shared CommandSize As Integer = SerailPortCommandBufferSize + 256
    End Structure
    ''' <summary>
    ''' NoThred and Compresion_Off are Byte zeros, matching SystemInfo.Thred and
    ''' BackupParameters.Compresion, which are both Byte.
    ''' </summary>
    Public Const NoThred As Byte = &H0
    Public Const Compresion_Off As Byte = &H0

    Public ActiveDupliDisk As Integer
    ''' <summary>
    ''' Buffer and DupliDiskBuffer are Nothing until sized with ReDim or assigned, so taking their
    ''' length or indexing them before that fails.
    ''' </summary>
    Public Buffer() As Byte
    Public DupliDiskBuffer() As Byte
    Public ConfigurationState As String
    Public RequestedFunction As String
    ''' <summary>
    ''' A single value-type instance. Dim s = mySysInfo copies it, so edits to s do not reach the
    ''' global, though arrays such as Devices stay shared with the copy.
    ''' </summary>
    Public mySysInfo As SystemInfo
    Public SerialRequestTimeOut As Boolean = False
    Public HardwareProperty As Hardware_Property
    Public MyHexRecord As HexRecord
    Public RestorePoints As VhdRestorePoints
    Public FormIsLoaded As String
    Public Task_CreateDisk As CreateDisk
    ''' <summary>
    ''' Built once, when the module is first used, from the per-user local application data folder.
    ''' It ends with a backslash, so a file name can be appended directly.
    ''' </summary>
    Public DOWNLOADPATH As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\DPS\Updates\Downloads\"
    Public m_RestoreAll As Boolean
    Public _RestoreType As RestoreType
    ''' <summary>
    ''' TotalYears is set by whoever fills Years; nothing here derives one from the other.
    ''' </summary>
    Public HistoryCalander As RestoreCalanter
    ''' <summary>
    ''' A list of structures: the indexer returns a copy, so PanelDescription(i).Name = x is
    ''' rejected by the compiler. Read the item, change it and assign it back.
    ''' </summary>
    Public PanelDescription As New List(Of PanelInfo)
    Public ListOfVolumes As New List(Of VolumesList)
    ''' <summary>
    ''' ProgressBarHelp and ConsolidateHelp exist as soon as the module initialises, so they are
    ''' never Nothing.
    ''' </summary>
    Public ProgressBarHelp As New RichTextBox
    Public ConsolidateHelp As New RichTextBox
    ''' <summary>
    ''' Declared without New, so each of these six stays Nothing until a box is assigned, unlike the
    ''' boxes created on the lines around it.
    ''' </summary>
    Public EmailHelp, ImageBackupHelp, ImageRestoreHelp, CreateDiskHelp, FormatingDriveHelp, ProgrammingFirmwareHelp As RichTextBox
    ''' <summary>
    ''' ConfigurationTabs, RebuildHelp and FirmwareUpgradeHelp are arrays of controls. Each array is
    ''' Nothing until sized, and each slot is Nothing until a box is stored in it.
    ''' </summary>
    Public ConfigurationTabs() As RichTextBox
    Public DiskCopyHelp As New RichTextBox
    Public NoDupliDisk As New RichTextBox
    Public RebuildHelp() As RichTextBox
    Public FirmwareUpgradeHelp() As RichTextBox
    ''' <summary>
    ''' Starts with Signature and Startup at zero until assigned.
    ''' </summary>
    Public DupliDiskConfiguration As ConfigurationDataPointers

    ''' <summary>
    ''' Signature is a 16-bit Short and Startup a single Byte, so a converted value above 255 cannot
    ''' go into Startup.
    ''' </summary>
    Structure ConfigurationDataPointers
        Public Signature As Short
        Public Startup As Byte
    End Structure

#Region "Strucures"


    ''' <summary>
    ''' Task_CreateDisk holds one of these. SnapIndex is a Byte, limiting it to 0 to 255, while the
    ''' four paths are plain strings.
    ''' </summary>
    Structure CreateDisk
        Public ImageFilePath As String
        Public NewCreatedFile As String
        Public SnapPathFile As String
        Public TextFile As String
        Public SnapIndex As Byte
    End Structure
    ''' <summary>
    ''' Private fields reached only through the properties below. Every property stores and returns
    ''' its field unchanged except SnapIndexId, which converts between text and Integer.
    ''' </summary>
    Structure MountRequest
        Private _Type As String
        Private _Display As String
        Private _FileName As String
        Private _TextFile As String
        Private _SnapIndexId As Integer
        Private _MountPoint As String
        Private _FileRestore As String
        Private _fstrn As VbPowerPack.FileSystemTreeRootNode

        Public Property FileName() As String
            Get
                Return _FileName
            End Get
            Set(ByVal value As String)
                _FileName = value
            End Set
        End Property
        Public Property Type() As String
            Get
                Return _Type
            End Get
            Set(ByVal value As String)
                _Type = value
            End Set
        End Property
        Public Property Display() As String
            Get
                Return _Display
            End Get
            Set(ByVal value As String)
                _Display = value
            End Set
        End Property
        Public Property TextFile() As String
            Get
                Return _TextFile
            End Get
            Set(ByVal value As String)
                _TextFile = value
            End Set
        End Property
        ''' <summary>
        ''' Exposes the Integer field as text: the getter gives "0" before any set. The setter runs
        ''' CInt, so "3.7" stores 4, "2.5" stores 2 by banker's rounding, and an empty or
        ''' non-numeric string throws InvalidCastException.
        ''' </summary>
        Public Property SnapIndexId() As String
            Get
                Return CStr(_SnapIndexId)
            End Get
            Set(ByVal value As String)
                _SnapIndexId = CInt(value)
            End Set
        End Property

        Public Property MountPoint() As String
            Get
                Return _MountPoint
            End Get
            Set(ByVal value As String)
                _MountPoint = value
            End Set
        End Property
        Public Property FileRestore() As String
            Get
                Return _FileRestore
            End Get
            Set(ByVal value As String)
                _FileRestore = value
            End Set
        End Property
        Public Property fstrn() As VbPowerPack.FileSystemTreeRootNode
            Get
                Return _fstrn
            End Get
            Set(ByVal value As VbPowerPack.FileSystemTreeRootNode)
                _fstrn = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Entries of PanelDescription. Panel and Text hold control references, so copies of an entry
    ''' point at the same controls; Help and Name are strings.
    ''' </summary>
    Structure PanelInfo
        Private _Panel As System.Windows.Forms.Panel
        Private _Text As System.Windows.Forms.RichTextBox
        Private _Help As String
        Private _Name As String
        Property Panel() As System.Windows.Forms.Panel
            Get
                Return _Panel
            End Get
            Set(ByVal Value As System.Windows.Forms.Panel)
                _Panel = Value
            End Set
        End Property
        Property Help() As String
            Get
                Return _Help
            End Get
            Set(ByVal Value As String)
                _Help = Value
            End Set
        End Property
        Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property

        Property Text() As System.Windows.Forms.RichTextBox
            Get
                Return _Text
            End Get
            Set(ByVal Value As System.Windows.Forms.RichTextBox)
                _Text = Value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Each property stores its value as given. Nothing ties Year, Month and Day to the ImageDate
    ''' or ImageTime text, so code that sets one keeps the others in step itself.
    ''' </summary>
    Structure RestorePoint
        Private _Volume As String
        Private _ImageDate As String
        Private _ImageTime As String
        Private _ImageFile As String
        Private _TextFile As String
        Private _SnapFile As String
        Private _SnapIndex As Integer
        Private _Year As Integer
        Private _Month As Integer
        Private _Day As Integer
        Property Volume() As String
            Get
                Return _Volume
            End Get
            Set(ByVal Value As String)
                _Volume = Value
            End Set
        End Property
        Property ImageDate() As String
            Get
                Return _ImageDate
            End Get
            Set(ByVal Value As String)
                _ImageDate = Value
            End Set
        End Property
        Property ImageTime() As String
            Get
                Return _ImageTime
            End Get
            Set(ByVal Value As String)
                _ImageTime = Value
            End Set
        End Property
        Property ImageFile() As String
            Get
                Return _ImageFile
            End Get
            Set(ByVal Value As String)
                _ImageFile = Value
            End Set
        End Property
        Property SnapFile() As String
            Get
                Return _SnapFile
            End Get
            Set(ByVal Value As String)
                _SnapFile = Value
            End Set
        End Property
        Property TextFile() As String
            Get
                Return _TextFile
            End Get
            Set(ByVal Value As String)
                _TextFile = Value
            End Set
        End Property
        Property SnapIndex() As Integer
            Get
                Return _SnapIndex
            End Get
            Set(ByVal Value As Integer)
                _SnapIndex = Value
            End Set
        End Property
        Property Year() As Integer
            Get
                Return _Year
            End Get
            Set(ByVal Value As Integer)
                _Year = Value
            End Set
        End Property
        Property Month() As Integer
            Get
                Return _Month
            End Get
            Set(ByVal Value As Integer)
                _Month = Value
            End Set
        End Property
        Property Day() As Integer
            Get
                Return _Day
            End Get
            Set(ByVal Value As Integer)
                _Day = Value
            End Set
        End Property
    End Structure

    Structure ListOfYears
        Private _Year As Integer
        Property Year() As Integer
            Get
                Return _Year
            End Get
            Set(ByVal Value As Integer)
                _Year = Value
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Days, TimeOfDay, Year and RestoreCalanter nest as calendar, years, months, days, times.
    ''' RestoreCalanter.Years holds Year values, Year.Month holds Days, Days.Day holds TimeOfDay,
    ''' and TimeOfDay.Time holds strings. Every array level is Nothing until ReDim, so each must be
    ''' sized before indexing into the next.
    ''' </summary>
    Structure Days
        Dim Day() As TimeOfDay
    End Structure
    ''' <summary>
    ''' ValidTime is an Integer stored beside the Time array; the type does not tie it to that
    ''' array's length.
    ''' </summary>
    Structure TimeOfDay
        Dim ValidTime As Integer
        Dim Time As String()

    End Structure

    Structure Year
        Dim h As Integer
        Dim Month() As Days
    End Structure

    Structure RestoreCalanter
        Dim TotalYears As Integer
        Dim Years() As Year
    End Structure


    ''' <summary>
    ''' SystemInfo.BackupRequest carries one of these. Its three indices are Bytes, 0 to 255,
    ''' whereas RetoreRequestInfo keeps TargetIndex as an Integer.
    ''' </summary>
    Structure BackupRequestInfo
        Dim FilePath As String
        Dim Path As String
        Dim BackupDeviceRoot As String
        Dim Type As String
        Dim File As String
        Dim VolumeMountPoint As String
        Dim SourceOsIndex As Byte
        Dim SourceIndex As Byte
        Dim TargetIndex As Byte
    End Structure

    ''' <summary>
    ''' SystemInfo.ResetoreRequest carries one of these. TargetIndex, Result and SnapFileIndex are
    ''' Integers, while TragetOsIndex is a Byte.
    ''' </summary>
    Structure RetoreRequestInfo
        Dim FilePath As String
        Dim Path As String
        Dim TxtFile As String
        Dim BackupDeviceRoot As String
        Dim Type As String
        Dim File As String
        Dim VolumeMountPoint As String
        Dim TragetOsIndex As Byte
        Dim TargetIndex As Integer
        Dim Result As Integer
        Dim SnapFileIndex As Integer
        Dim TargetDeviceID As String
    End Structure

    ''' <summary>
    ''' All scalars are single bytes. VolumeList and Reserved are Nothing until sized, and
    ''' SystemInfo.ImageBackupParameters holds one copy.
    ''' </summary>
    Structure BackupParameters
        Dim CommandType As Byte
        Dim Application As Byte
        Dim Compresion As Byte
        Dim SnapShot As Byte
        Dim VolumeList() As Byte
        Dim Reserved() As Byte
    End Structure

    ''' <summary>
    ''' Backup_Device and Source_Device have the same three fields but are distinct types, so one
    ''' cannot be assigned to the other; the fields are copied one by one.
    ''' </summary>
    Structure Backup_Device
        Dim Path As String
        Dim OsIndex As Integer
        Dim Index As Integer
    End Structure

    Structure Source_Device
        Dim Path As String
        Dim OsIndex As Integer
        Dim Index As Integer
    End Structure

    ''' <summary>
    ''' Items of the global ListOfVolumes. As with PanelDescription, an item is changed by copying
    ''' it out, editing the copy and storing it back.
    ''' </summary>
    Structure VolumesList
        Private _txt As String
        Private _DriveLetter As String
        Private _Index As Integer
        Property Text() As String
            Get
                Return _txt
            End Get
            Set(ByVal Value As String)
                _txt = Value
            End Set
        End Property
        Property DriveLetter() As String
            Get
                Return _DriveLetter
            End Get
            Set(ByVal Value As String)
                _DriveLetter = Value
            End Set
        End Property
        Property Index() As Integer
            Get
                Return _Index
            End Get
            Set(ByVal Value As Integer)
                _Index = Value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Volume is one Char and the other five fields are single bytes; Logs.LastCommand keeps one of
    ''' these.
    ''' </summary>
    Structure UtilityCommand
        Dim Volume As Char
        Dim Device As Byte
        Dim Command As Byte
        Dim SubCommand As Byte
        Dim Protocol As Byte
        Dim Status As Byte
    End Structure

    ''' <summary>
    ''' SystemInfo.Logging holds one. The five strings and the nested LastCommand are copied along
    ''' with it.
    ''' </summary>
    Structure Logs
        Dim Application As String
        Dim MonitorProgram As String
        Dim EzImageDll As String
        Dim SnapDriver As String
        Dim MountDriver As String
        Dim LastCommand As UtilityCommand
    End Structure

    ''' <summary>
    ''' Elements of SystemInfo.Versions: Status is a Byte, Name and Version are text.
    ''' </summary>
    Structure Verstions
        Dim Status As Byte
        Dim Name As String
        Dim Version As String
    End Structure

    ''' <summary>
    ''' Every setting, including Disable, Frequency and Intervals, is held as a String, so numeric
    ''' or flag meaning is left to the code that reads it.
    ''' </summary>
    Structure EmailProperty
        Dim Disable As String
        Dim Frequency As String
        Dim Intervals As String
        Dim ReportSingleMode As String
        Dim ReportFailure As String
        Dim FromAddress As String
        Dim Toaddress As String
        Dim SmtpHost As String
        Dim Subject As String
    End Structure

    ''' <summary>
    ''' Phase and Percent are Bytes, so converting a value above 255 or below 0 into them throws
    ''' OverflowException unless overflow checks are off. Picture is a panel reference shared by any
    ''' copy.
    ''' </summary>
    Structure ProgressBar_Info
        Dim User As String
        Dim Header As String
        Dim Footer As String
        Dim Phase As Byte
        Dim Percent As Byte
        Dim currentBlock As Integer
        Dim totalBlocks As Integer
        Dim partition As Byte
        Dim Picture As System.Windows.Forms.Panel
    End Structure

    Structure Messages
        Dim SwapMesages() As String
    End Structure

    ''' <summary>
    ''' The aggregate behind the global mySysInfo. Nested structures such as Logging, Email and the
    ''' two request records copy with it, while Devices, Versions and ExploerBar are references the
    ''' copy shares. TotalDevices is set separately from the Devices array; nothing here keeps the
    ''' count equal to the array length.
    ''' </summary>
    Structure SystemInfo
        Dim TotalValidSignatures As Byte
        Dim SelectedSignature As Byte
        Dim TotalDevices As Integer
        Dim Debug As String
        Dim ValidSignature As String
        Dim License As String
        Dim LicenseType As String
        Dim SwapDevice As String
        Dim AllowClosingForm As String
        Dim ImageProcess As String
        Dim LicenceVolume As String
        Dim SystemLogFileSize As Long
        Dim DeviceIndex As Byte
        Dim VolumeIndex As Byte
        Dim VolumeLeftPosition As Integer
        Dim Mode As String
        Dim SignatureIndex As Byte
        Dim RequestType As String
        Dim Devices() As Device
        Dim Versions() As Verstions
        Dim Logging As Logs
        Dim Email As EmailProperty
        Dim ResetoreRequest As RetoreRequestInfo
        Dim BackupRequest As BackupRequestInfo
        Dim ProgressBarInfo As ProgressBar_Info
        Dim SelectedBar As String
        Dim ExploerBar As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Consolidation As ConsolidationInfo
        Dim ImageBackupParameters As BackupParameters
        Dim Thred As Byte
    End Structure

    ''' <summary>
    ''' Every field, capacities and revisions included, is a String; the global HardwareProperty
    ''' holds one copy.
    ''' </summary>
    Structure Hardware_Property
        Dim SerialNumber As String
        Dim BiosRev As String
        Dim SourceID As String
        Dim SourceDriveSerial As String
        Dim SourceDriveCapacity As String
        Dim DestDriveID As String
        Dim DestDriveSerial As String
        Dim DestDriveCapacity As String
        Dim LastImageBackup As String
        Dim LastImageRestore As String
        Dim BackupMode As String
        Dim ActivationStatus As String
    End Structure

#Region "Devices"

    ''' <summary>
    ''' One disk as seen by the host. Partitions, Volume, DiskLayout.Volume and ProductRevision are
    ''' arrays, Nothing until sized. TotalPartition (Byte) and TotalVolumes (Integer) are kept
    ''' beside them, not derived from them.
    ''' </summary>
    Structure Device
        Dim BusType As String
        Dim Protocol As String
        Dim MediaType As Byte
        Dim BootSector As String
        Dim SystemDisk As String
        Dim Removable As String
        Dim ZBackup As String
        Dim DD4Device As String
        Dim DD4TransferProtocol As Byte
        Dim TotalPartition As Byte
        Dim OsIndex As Byte
        Dim DriveLatter As String
        Dim Publichandle As Long
        Dim PartitionID As String
        Dim productid As String
        Dim VendorId As String
        Dim SerialId As String
        Dim NameStatringPos As Byte
        Dim ProductRevision() As Byte
        ''' <summary>
        ''' Capacity appears in several fields: MaxBlocksPerDisk and TotalBytesPerDisk as Double,
        ''' CapacityGB and CapacityMB as Long, and DiskCapcityGB as Decimal. None is computed from
        ''' another here.
        ''' </summary>
        Dim MaxBlocksPerDisk As Double
        Dim TotalBytesPerDisk As Double
        Dim Partitions() As Partition
        Dim TotalVolumes As Integer
        Dim Volume() As VolumeInformation
        Dim DiskLayout As DeviceLayout
        Dim ComboListIndex As Integer
        Dim CapacityGB As Long
        Dim CapacityMB As Long
        Dim TotalDiskCapacity As Double
        Dim TotalDiskFreeSpace As Double
        Dim TotalUserFreeSpace As Double
        Dim DiskCapcityGB As Decimal
        Dim GUID As String
        Dim Properties As DeviceProperty
        ''' <summary>
        ''' Embeds a whole DupliDiskInfo by value, so copying a Device copies that record too, while
        ''' its buffers and control references stay shared.
        ''' </summary>
        Dim DupliInfo As DupliDiskInfo
    End Structure

    Structure DeviceLayout
        Dim DeviceIndex As Byte
        Dim Units As Integer
        Dim Volume() As Volumes
    End Structure

    ''' <summary>
    ''' All text, except DipSwitchPosistion, which is a string array that is Nothing until sized.
    ''' </summary>
    Structure DeviceProperty
        Dim DeviceType As String
        Dim Removable As String
        Dim VendorInformation As String
        Dim ProductRevistionLevel As String
        Dim DD4Type As String
        Dim InterfaceType As String
        Dim DriveCondition As String
        Dim MountDriveSetup As String
        Dim IsDriveMounted As String
        Dim WriteProtectedSetup As String
        Dim IsDriveWriteProtected As String
        Dim DipSwitchPosistion() As String
        Dim KeyLockPosition As String
        Dim BiosType As String
        Dim LedPosition As String
        Dim FPGARevision As String
        Dim FirmwareRevision As String
        Dim PowerCondistion As String
        Dim ControllerSerialNumber As String
        Dim OpertaionMode As String
        Dim TransferMode As String
        Dim DllVersion As String
        Dim DiskModelNumber As String
        Dim DiskSerialNumber As String
    End Structure

    ''' <summary>
    ''' The ten fields follow the order of an MBR partition table entry: boot flag, start head,
    ''' sector and cylinder, system type, end head, sector and cylinder, then start LBA and size,
    ''' with the last two widened to Long.
    ''' </summary>
    Structure Partition
        Dim BootFlagas As Byte
        Dim BeginHeadas As Byte
        Dim BeginSectoras As Byte
        Dim BeginCylinderas As Byte
        Dim SystemTypeas As Byte
        Dim LastHeadas As Byte
        Dim LastSectoras As Byte
        Dim LastCylinderas As Byte
        Dim StartLbaas As Long
        Dim Sizeas As Long
    End Structure

    ''' <summary>
    ''' DriveLatter here is a single Char, whereas Device.DriveLatter and Volumes.DriveLatter are
    ''' Strings.
    ''' </summary>
    Structure VolumeInformation
        Dim number As Byte
        Dim DriveLatter As Char
        Dim SystemType As String
    End Structure

    ''' <summary>
    ''' volumeSize and StartLba are Long, the three _GB totals are Decimal, and the Enable flags are
    ''' Strings.
    ''' </summary>
    Structure Volumes
        Dim DriveLatter As String
        Dim SystemType As String
        Dim EnableFormat As String
        Dim EnableDelete As String
        Dim EnableExpention As String
        Dim EnableMove As String
        Dim EnableCreate As String
        Dim ExtendedVolume As String
        Dim Group As Byte
        Dim volumeSize As Long
        Dim StartLba As Long
        Dim RawLayOut As String
        Dim TotalSize_GB As Decimal
        Dim TotalUsed_GB As Decimal
        Dim TotalFree_GB As Decimal
    End Structure

#End Region

#Region "DupliDisk"

    ''' <summary>
    ''' Per-unit record. The raw ConfigurationBuffer, ArrayBuffer and RebuildBuffer byte arrays sit
    ''' beside the separate Configuration, RaidArray and Rebuild structures. No code here links a
    ''' buffer to its structure, so refreshing one does not update the other.
    ''' </summary>
    Structure DupliDiskInfo
        Dim MaxChennels As Integer
        Dim ServiceMode As Byte
        Dim Status As Byte
        ''' <summary>
        ''' EzRaidTypes has a Byte base, so any byte converts into DeviceType even where no member
        ''' is named for it.
        ''' </summary>
        Dim DeviceType As EzRaidTypes
        Dim SerialPortBaudRate_1 As Byte
        Dim SerialPortBaudRate_2 As Byte
        Dim LazyDriveDeleayas As Byte
        Dim MaxDriveSizeToCopy As Byte
        Dim MaxHostRetryCommand As Byte
        Dim AutoRebuild As String
        Dim AutoScan As String
        ''' <summary>
        ''' ArrayType here is a plain Byte, RaidArray.ArrayType is DupliDiskType and
        ''' ArrayTab.ArrayType is the ArrayType enum. The same 2 therefore means Raid_5 in ArrayTab
        ''' but Undefine_2 in RaidArray.
        ''' </summary>
        Dim ArrayType As Byte
        Dim RebuildReleaseTime As Byte
        Dim RebuildType As String
        Dim RebuildTimeOut As Byte
        Dim HostConnection As String
        Dim RejectLevel As Byte
        Dim BuzzerControl As Byte
        Dim BeepOnTimeControl As Byte
        Dim BeepOffTimeControl As Byte
        Dim BuzzerStatus As Byte
        Dim UpgradeBiosRev As String
        Dim FPGACodeRev As String
        Dim UpgradeFPGARev As String
        Dim CodeUpgradeFlag As Byte
        Dim DupliType As String
        Dim Serial_Number As String
        Dim BaseBiosRevIsvalid As Byte
        Dim BaseBiosRev As String
        Dim FpgaBaseCodeRev As Byte
        Dim LoadedCode As Byte
        Dim CaseStatus As String
        ''' <summary>
        ''' PrimaryChannel and MirroredChannel also exist in RaidArray; the two pairs are separate
        ''' fields.
        ''' </summary>
        Dim PrimaryChannel As Byte
        Dim MirroredChannel As Byte
        Dim Identical As String
        Dim ConfigurationBuffer() As Byte
        Dim ArrayBuffer() As Byte
        Dim RebuildBuffer() As Byte
        Dim DownLoadFile As String
        Dim ProductType As String
        Dim Rebuild As RebuildTask
        Dim Configuration As DupliDiskConfig
        Dim RaidArray As DupliDiskRaidArray
        Dim ArrayTab As ArrayTabValues
        Dim RaidUnitTab As RaidUnitTabValues
        ''' <summary>
        ''' ChannelsTab is Nothing until sized, and each element carries its own control references.
        ''' </summary>
        Dim ChannelsTab() As ChannelTabsValues
        Dim DupliDisk As DupliDiskPanel
        Dim RebuildIsInProgress As Boolean
        Dim RebuildErrors As Rebuild_Errors
    End Structure

    ''' <summary>
    ''' Every member except ProgressBarIndex is a control reference, so copying a DupliDiskInfo does
    ''' not duplicate the controls. Channels and ChannelsLed are Nothing until sized.
    ''' </summary>
    Structure DupliDiskPanel
        Dim DupliDisk As System.Windows.Forms.Panel
        Dim DuplicontextMenu As System.Windows.Forms.ContextMenuStrip
        Dim ProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Dim Channels() As Infragistics.Win.Misc.UltraButton
        Dim ChannelsLed() As System.Windows.Forms.PictureBox
        Dim StatusLed As System.Windows.Forms.PictureBox
        Dim DupliTimer As System.Windows.Forms.Timer
        Dim Dupli As System.Windows.Forms.PictureBox
        Dim Direction As System.Windows.Forms.PictureBox
        Dim ProgressBarIndex As Integer
    End Structure

    ''' <summary>
    ''' Channels is Nothing until sized, with NumberOfChannels kept beside it as a Byte.
    ''' LogicalDiskCapacity (Long), LogicalDiskCapacityInGB (Decimal) and LogicalCapacity (String)
    ''' are three separate fields, each set on its own.
    ''' </summary>
    Structure DupliDiskRaidArray
        Dim StartSignature As Short
        Dim ArrayType As DupliDiskType
        Dim SubArrayType As String
        Dim NumberOfChannels As Byte
        Dim LogicalDiskCapacity As Long
        Dim LogicalDiskCapacityInGB As Decimal
        Dim LogicalCapacity As String
        Dim Channels() As DupliDiskDrives
        Dim ActiveChannel As Byte
        Dim NoneActiveChannel As Byte
        Dim PrimaryChannel As Byte
        Dim MirroredChannel As Byte
        Dim SpareChannel As Byte
        Dim BackupChannel As Byte
        Dim Status As Byte
        Dim NotUsedSubStatus As Byte
        Dim Identical As Boolean
        Dim Mirror As Boolean
        Dim AutoRebuild As Boolean
        Dim AutoScan As Boolean
        Dim RebuildUnitStatus As Byte
        Dim RebuildUnitSubStatus As Byte
        Dim RebuildUnitSourceChannel As Byte
        Dim RebuildUnitTargetChannel As Byte
        Dim StatusLed As Byte
        Dim StatusLedColor As Byte
    End Structure

    ''' <summary>
    ''' Capacity is a Long and CapacityGB its own text field; StaringLba and EndingLba are Long.
    ''' </summary>
    Structure DupliDiskDrives
        Dim Valid As Boolean
        Dim Service As Boolean
        Dim Status As Byte
        Dim Mounted As Boolean
        Dim Failure As FailureType
        Dim Model_Number As String
        Dim Serial_Number As String
        Dim StaringLba As Long
        Dim EndingLba As Long
        Dim CapacityGB As String
        Dim Capacity As Long
        Dim Led As Byte
        Dim LedColor As Byte
    End Structure

    ''' <summary>
    ''' HardErrors, SoftError and FailCounter are Bytes, so a counter at 255 cannot take one more:
    ''' adding 1 throws OverflowException unless integer overflow checks are off.
    ''' </summary>
    Structure FailureType
        Dim KeyLock As Boolean
        Dim PowerLose As Boolean
        Dim HardErrors As Byte
        Dim SoftError As Byte
        Dim FailCounter As Byte
    End Structure

    ''' <summary>
    ''' Start, Buzzer, RaidUnit, HostUnit and Channels each pair a Valid string with a Save flag.
    ''' ChanelsInfo is an array of ChannelSpecificInfo that is Nothing until sized.
    ''' </summary>
    Structure DupliDiskConfig
        Dim StartSignature As Short
        Dim ProductCode As Short
        Dim Start As ModifiedValues
        Dim Buzzer As ModifiedValues
        Dim RaidUnit As ModifiedValues
        Dim HostUnit As ModifiedValues
        Dim Startup As StartupOptions
        Dim Channels As ModifiedValues
        Dim GeneralInfo As GeneralData
        Dim Duplicator As DuplicatorSetting
        Dim Information As InformationData
        Dim ChanelsInfo() As ChannelSpecificInfo
        Dim SelectedTab As String
    End Structure

    Structure ModifiedValues
        Dim Valid As String
        Dim Save As Boolean
    End Structure

    ''' <summary>
    ''' Same two fields as ModifiedValues, yet a distinct type, so values cannot be assigned between
    ''' them.
    ''' </summary>
    Structure DuplicatorSetting
        Dim Valid As String
        Dim Save As Boolean
    End Structure

    ''' <summary>
    ''' Mostly single bytes, with MinimumTimeBeforeTurnningBuzzerOff, MaxDriveSizeToCopy and
    ''' MaxHostRetryCommand as Shorts. DupliDiskInfo keeps the last two as Bytes, so a value above
    ''' 255 cannot be moved across unchanged.
    ''' </summary>
    Structure StartupOptions
        Dim Valid As String
        ''' <summary>
        ''' Nothing until sized; DupliDiskInfo instead holds two separate baud bytes,
        ''' SerialPortBaudRate_1 and SerialPortBaudRate_2.
        ''' </summary>
        Dim SerialPortBaud() As Byte
        Dim LazyDriveDeleay As Byte
        Dim BeepAfterColdBootFailure As Byte
        Dim BeepAfterColdBootSingle As Byte
        Dim SwitchChannelSoftError As Byte
        Dim FailDriveForSoftError As Byte
        Dim BootSectorProtection As Byte
        Dim UdmaExtendedCycle As Byte
        Dim EzCopySourceDrive As Byte
        Dim MinimumTimeBeforeTurnningBuzzerOff As Short
        Dim MaxDriveSizeToCopy As Short
        Dim MaxHostRetryCommand As Short
        Dim SmartOperation As Byte
        Dim SmartAtribute As Byte
        Dim InformationBufferLog As Byte
        Dim AutoRebuild As Byte
        Dim AutoScan As Byte
        Dim MirrorBackupDrive As Byte
        Dim RTCStatus As Byte
        Dim UsedBlockCopy As Byte
        Dim BaseCodeUpgrade As Byte
        Dim AtapiWriteProtect As Byte
        Dim LastKey As Byte
        Dim LogInformation As Byte
        Dim KeyLockPosition As Byte
        Dim FourceEzBackupAsFixedDisk As Byte
        Dim AtapiUtilityReqest As Byte
        Dim CopyTolerance As Byte
        Dim EzCopyTargetDrive As Byte
        Dim EzCopyTransferMode As Byte
        Dim DuplicatorType As Byte
        Dim Constant_A5 As Byte
    End Structure

    ''' <summary>
    ''' Every field is a Short, while DupliDiskInfo stores ArrayType, RebuildReleaseTime,
    ''' RejectLevel and the four buzzer values as Bytes. A Short outside 0 to 255 cannot be
    ''' converted into those.
    ''' </summary>
    Structure GeneralData
        Dim ArrayType As Short
        Dim PowerMode As Short
        Dim RebuildReleaseTime As Short
        Dim RebuildType As Short
        Dim RebuildTimeOut As Short
        Dim WatchDogTimerInterval As Short
        Dim HostType As Short
        Dim RejectLevel As Short
        Dim ReadLoadShering As Short
        Dim UdmaSetting As Short
        Dim MdmaSetting As Short
        Dim BuzzerControl As Short
        Dim BeepOnTimeControl As Short
        Dim BeepOffTimeControl As Short
        Dim BuzzerStatus As Short
    End Structure

    ''' <summary>
    ''' LoadedCode and BackupChannelIntrface are Bytes, the revisions are strings, and CurrentTime
    ''' and CurrentDate are two separate Date values. DupliDiskInfo holds FpgaBaseCodeRev as a Byte
    ''' where this holds it as a String.
    ''' </summary>
    Structure InformationData
        Dim BiosRev As String
        Dim UpgradeBiosRev As String
        Dim FPGACodeRev As String
        Dim UpgradeFPGARev As String
        Dim FpgaUpgradeFlag_A As Short
        Dim CodeUpgradeFlag As Short
        Dim FlashManfactureID As String
        Dim FlashDeviceCodeID As String
        Dim CurrentTime As Date
        Dim CurrentDate As Date
        Dim DupliType As String
        Dim Serial_Number As String
        Dim FrontAdapter As Short
        Dim BaseBiosRevIsvalid As Short
        Dim BaseBiosRev As String
        Dim FpgaBaseCodeRev As String
        Dim LoadedCode As Byte
        Dim BackupChannelIntrface As Byte
        Dim WriteLog As Short
        Dim HostErrorLog As Short
        Dim InformationLog As Short
        Dim Copy_CompareLog As Short
        Dim ChannelErrorLog As Short
        Dim AtapiPointer As Byte
        Dim HardResetRequest As Short
        Dim RunningPE As Byte
    End Structure

    ''' <summary>
    ''' AutoScan is a Short and the other eleven fields are Integers.
    ''' </summary>
    Structure ChannelSpecificInfo
        Dim AutoScan As Short
        Dim ChannelTimeOut As Integer
        Dim SoftErrorThreshold As Integer
        Dim ResponseTimeThreshold As Integer
        Dim SoftErrors As Integer
        Dim ECCErrors As Integer
        Dim CrcErrors As Integer
        Dim IDError As Integer
        Dim UnCorectableECC As Integer
        Dim CorectableECC As Integer
        Dim Interrupt As Integer
        Dim Counters As Integer
    End Structure

    ''' <summary>
    ''' Status, SubStatus and Pecent are Bytes. The three times are Long values with no unit fixed
    ''' here. InProgress is separate from DupliDiskInfo.RebuildIsInProgress, and CancelRequest is a
    ''' String.
    ''' </summary>
    Structure RebuildTask
        Dim Status As Byte
        Dim SubStatus As Byte
        Dim CancelRequest As String
        Dim InProgress As Boolean
        Dim Direction As Boolean
        Dim Pecent As Byte
        Dim CurrentPartition As Byte
        Dim TotalPartitions As Byte
        Dim StartTime As Long
        Dim CurrentTime As Long
        Dim RemminnigTime As Long
    End Structure

#End Region

    ''' <summary>
    ''' TimeStemp is a byte array, Nothing until sized; LBA is a Long and Blocks a Short.
    ''' </summary>
    Structure RebuildErrorType
        Dim TimeStemp() As Byte
        Dim Channel As Byte
        Dim ErrorCode As Short
        Dim LBA As Long
        Dim Blocks As Short
    End Structure


    ''' <summary>
    ''' Holds one Description record, not an array, next to an Index kept as a Short.
    ''' </summary>
    Structure Rebuild_Errors
        Dim Valid As Byte
        Dim Request As Byte
        Dim Source As Byte
        Dim Targets As Byte
        Dim MaxBlocs As Byte
        Dim Index As Short
        Dim Description As RebuildErrorType
    End Structure

    ''' <summary>
    ''' ArrayType uses the ArrayType enum; ArrayStatus and MirrorStatus are text.
    ''' </summary>
    Structure ArrayTabValues
        Dim ArrayType As ArrayType
        Dim ArrayStatus As String
        Dim MirrorStatus As String
    End Structure

    ''' <summary>
    ''' Allow2Percent is a string array, Nothing until sized. TotalCpacityToCopy is an Integer and
    ''' the rest are Bytes.
    ''' </summary>
    Structure RaidUnitTabValues
        Dim Precent As Byte
        Dim Allow2Percent() As String
        Dim TotalCpacityToCopy As Integer
        Dim RejectCountLevel As Byte
        Dim RebuildReleaseTime As Byte
    End Structure

    ''' <summary>
    ''' HostUnitTabValues, BuzzerTabValues and StartUpTabValues are made mostly of string arrays,
    ''' each Nothing until sized.
    ''' </summary>
    Structure HostUnitTabValues
        Dim HostInterfface As String
        Dim SmatOpertion() As String
        Dim SmatAttribute() As String
        Dim UdmaValues() As String
        Dim MaxHostRetry As Byte
    End Structure

    Structure BuzzerTabValues
        Dim ModeControl() As String
        Dim BeepOnTime() As String
        Dim BeepOffTime() As String
        Dim BuzzerOff() As String
        Dim BeepAtStartUp() As String
        Dim BeepIfSingleMode() As String
    End Structure

    Structure StartUpTabValues

        Dim SerialPort() As String
        Dim ImageType() As String
        Dim LazyDrive() As String
        Dim Logging() As String
        Dim Setting() As Byte


    End Structure

    ''' <summary>
    ''' Pairs control references (ComboBox, NumericUpDown) with Integer copies in TimeOut,
    ''' SoftErrorTreshold and ResponseTimeTreshold. The Integers do not follow the controls and
    ''' change only when assigned.
    ''' </summary>
    Structure ChannelTabsValues
        Dim AutoScan() As String
        Dim Interrupt() As String
        Dim AutoScanControl As ComboBox
        Dim InterruptControl As ComboBox
        Dim ChannelTimeOutControl As NumericUpDown
        Dim ChannelSoftErrorTresholdControl As NumericUpDown
        Dim ChannelResponseTimeThresholdControl As NumericUpDown
        Dim TimeOut As Integer
        Dim SoftErrorTreshold As Integer
        Dim ResponseTimeTreshold As Integer

    End Structure

#End Region

#Region "HexRecord"

    ''' <summary>
    ''' Colon, Size, offset, Type, RecordData and Checksum follow, in order, the parts of a hex-file
    ''' record line: start colon, byte count, address offset, record type, data, checksum. Type is
    ''' kept as a String. RecordData and Data are separate byte arrays, each Nothing until sized.
    ''' </summary>
    Structure HexRecord
        Public Colon As Char
        Public Size As Integer
        Public offset As Integer
        Public Type As String
        Public RecordData() As Byte
        Public BufferOffset As Integer
        Public LiniarAddress As Long
        Public Checksum As Integer
        Public Segment As Integer
        Public TotalSegments As Integer
        Public TotalSectors As Integer
        Public Data() As Byte
    End Structure


#End Region

#Region "Consolidation"

    ''' <summary>
    ''' SystemInfo.Consolidation holds one of these: five Integer positions and a Sender string.
    ''' </summary>
    Structure ConsolidationInfo
        Dim Drive As Integer
        Dim User As Integer
        Dim Volume As Integer
        Dim RestorePoint As Integer
        Dim SnapFileIndex As Integer
        Dim Sender As String
    End Structure

#End Region

#Region "Restore Points"

    ''' <summary>
    ''' Root of a nested catalog: Devices holds VhdDevice, each with UserID of UserAccountInfo, each
    ''' with UserRestorePoints of AccountInfo, each with Volume of SnapVolume. Every level keeps its
    ''' own Total count beside its array, and none is derived from the array length. The global
    ''' RestorePoints holds one copy.
    ''' </summary>
    Structure VhdRestorePoints
        Dim TotalDevices As Integer
        Dim Status As Integer
        Dim Devices() As VhdDevice
        Dim FileNameToRestore As String
        Dim CatalogFilePath As String
        Dim SnapFilesPath As String
        Dim TragetDeviceName As String
        Dim TargetDeviceID As String
        Dim TargetDeviceIndex As Byte
        Dim DeviceID As Integer
        Dim UserID As Integer
        Dim RestorePoint As Integer
        Dim VolumeID As Integer
        Dim SnapFileId As Integer
        Dim TotalYears As Integer
        Dim BeggingDate As Date
        Dim LastDate As Date
        Dim BakupType As String
        Dim ImageFilePath() As String
        ''' <summary>
        ''' SnapVolumeRestore and the string arrays around it are Nothing until sized; BeggingDate
        ''' and LastDate start as the default Date.
        ''' </summary>
        Dim SnapVolumeRestore() As SnapFileRestore
        Dim SnapListRestorePoints() As String
        Dim Drive() As String
        Dim UserSelectedRestorePoint() As String
        Dim SelectedRestorePointIndex As Integer
        Dim CurrentRestorePointDescription() As String
    End Structure

    Structure VhdDevice
        Dim TotalUsers As Integer
        Dim DevicePath As String
        Dim UserID() As UserAccountInfo
    End Structure

    Structure UserAccountInfo
        Dim TotalRestorePoints As Integer
        Dim UserIdName As String
        Dim UserAccoutPath As String
        Dim UserRestorePoints() As AccountInfo
    End Structure

    Structure AccountInfo
        Dim Path As String
        Dim RestorePointDate As String
        Dim CatalogPath As String
        Dim TotalVolumes As Integer
        Dim Volume() As SnapVolume
    End Structure

    Structure SnapFileRestore
        Dim TotalVolumes As Integer
        Dim CatalogFile As String
        Dim SnapVolumeInfo() As SnapVolume
    End Structure

    ''' <summary>
    ''' SnapFilesInfo, SnapFilesDate, SnapFilesStatus and IsSnapFileIsMounted are four separate
    ''' arrays, with TotalSnapFiles beside them. Nothing keeps their lengths equal, so each is sized
    ''' on its own.
    ''' </summary>
    Structure SnapVolume
        Dim Volume As String
        Dim VolumeMountPoint As String
        Dim VolumeVhdFilePath As String
        Dim TotalSnapFiles As Integer
        Dim SnapFilesInfo() As String
        Dim SnapFilesDate() As String
        Dim SnapFilesStatus() As String
        Dim IsSnapFileIsMounted() As Boolean
        Dim IsVhdFileIsMounted As Boolean
        Dim VolumeTxtFilePath As String
    End Structure

#End Region

#Region "Backup Restore"

    ''' <summary>
    ''' Only the explicit &amp;H0, CompleteSuccesfully, names success. The rest take 1 to 22 in
    ''' order, ending with CreateDiskAbortedByUser at 22.
    ''' </summary>
    Public Enum FileBackupRestoreErrorCodes
        CompleteSuccesfully = &H0
        InvalidTargetDevice
        ErrorOpenningFile
        InavlidFileFormat
        InSufficinteDiskSpace
        IvalidBootRecord
        ImageFileIsInvalid
        ErrorCreatingFile
        UnIndenifiedVolume
        CreatingCatalogFile
        CreatingImageBackupPath
        UnIndenifiedTargetDevice
        UnIndenifiedSourceDevice
        OpenningCatalogFile
        ReadingCatalogFile
        CatalogVaileIsInvalid
        InvalidRequest
        GettingVolumeMountPoint
        BackupAbortedByUser
        RestoreAbortedByUser
        UnAbleToDisMountDevice
        RequiresReboot
        CreateDiskAbortedByUser
    End Enum

    ''' <summary>
    ''' Codes 0 to 10 in listed order, ScanMode at 0 and Formating at 10.
    ''' </summary>
    Public Enum FileBackupRestoreProgress
        ScanMode
        CopyMode
        CompareMode
        CalculateDataSize
        MergingFiles
        DuplicateVhdFile
        SnapFilesConsildation
        CreatingNewVhd
        CreateNewDisk_MergingNewData
        Compressing
        Formating
    End Enum
    ''' <summary>
    ''' The global _RestoreType holds one of these; Image is 0, so the field starts as Image.
    ''' </summary>
    Public Enum RestoreType
        Image
        Files
    End Enum

    Public Enum RestoreMode
        Catalog
        Vhd
    End Enum
#End Region

#Region "DeviceInformation"
    ''' <summary>
    ''' Selectors 0 to 20 in listed order; Partitions1 to Partitions4 are 15 to 18.
    ''' </summary>
    Enum DeviceInfo
        DeviceType
        BusType
        MediaType
        BootSector
        Removable
        ZBackup
        TotalPartition
        handle
        PartitionID
        productid
        VendorId
        SerialId
        ProductRevision
        Capacitys
        ValidBootSecor
        Partitions1
        Partitions2
        Partitions3
        Partitions4
        SystemDisk
        DD4Device
    End Enum

#End Region

#Region "DD4 Error Codes"

    ''' <summary>
    ''' Err_NotUsed_0 to Err_NotUsed_32 fill 0 to 32, so Err_InvalidChannel is 33 (&amp;H21) and
    ''' Err_WrongUpgradeFile is 76 (&amp;H4C).
    ''' </summary>
    Public Enum DD4ErrorCodes
        Err_NotUsed_0
        Err_NotUsed_1
        Err_NotUsed_2
        Err_NotUsed_3
        Err_NotUsed_4
        Err_NotUsed_5
        Err_NotUsed_6
        Err_NotUsed_7
        Err_NotUsed_8
        Err_NotUsed_9
        Err_NotUsed_10
        Err_NotUsed_11
        Err_NotUsed_12
        Err_NotUsed_13
        Err_NotUsed_14
        Err_NotUsed_15
        Err_NotUsed_16
        Err_NotUsed_17
        Err_NotUsed_18
        Err_NotUsed_19
        Err_NotUsed_20
        Err_NotUsed_21
        Err_NotUsed_22
        Err_NotUsed_23
        Err_NotUsed_24
        Err_NotUsed_25
        Err_NotUsed_26
        Err_NotUsed_27
        Err_NotUsed_28
        Err_NotUsed_29
        Err_NotUsed_30
        Err_NotUsed_31
        Err_NotUsed_32
        Err_InvalidChannel
        Err_TargetDriveIsSmallerThenActiveChannel
        Err_UtilityCommandError
        Err_UtilityCommandNotSupported
        Err_UtilitySubCommandNotSupported
        Err_BrokenArray
        Err_MemoryTedtFailure
        Err_DupliDiskIsBusy
        Err_ChannelIsBusy
        Err_InavlidDataBuffer
        Err_LogBufferIsFull
        Err_FlashUpgradeFailure
        Err_Channel_1_KeyLockIsOpen
        Err_Channel_2_KeyLockIsOpen
        Err_Channel_3_KeyLockIsOpen
        Err_Channel_1_NotInstalled
        Err_Channel_2_NotInstalled
        Err_Channel_3_NotInstalled
        Err_CanNotQualifyTheActiveChannel
        Err_RequestedChannelIsNotQualified
        Err_CommandBlockChecksumError
        Err_CommandBlockConstantError
        Err_CommandBlockParameterError
        Err_CommandBlockDataNotValid
        Err_Channel_1_PowerIsOff
        Err_Channel_2_PowerIsOff
        Err_Channel_3_PowerIsOff
        Err_InvalidFlashRequest
        Err_Undefined
        Err_FalshSegmetIsnotErased
        Err_FlashProgrammingHasFailed
        Err_ChennalsAreNotInMirrorMode
        Err_FalshProgrammingChecksumError
        Err_TagetIsSmaller
        Err_InvalidSource
        Err_InavlidTagets
        Err_LibraryChecksumError
        Err_LibraryModelNumberError
        Err_LibrarySerialNumberError
        Err_LibraryCapacityError
        Err_TotalPartitionCapacityError
        Err_InvalidLibraryPartition
        Err_TargetDriveDoNotSupport48Bit
        Err_WrongUpgradeFile
        ''' <summary>
        ''' The later NotUsed names carry their own hex value, &amp;H4D through &amp;H5F, which
        ''' checks the count above: Err_NotUsed_4D is 77.
        ''' </summary>
        Err_NotUsed_4D
        Err_NotUsed_4E
        Err_NotUsed_4F
        Err_NotUsed_50
        Err_NotUsed_51
        Err_NotUsed_52
        Err_NotUsed_53
        Err_NotUsed_54
        Err_NotUsed_55
        Err_NotUsed_56
        Err_NotUsed_57
        Err_NotUsed_58
        Err_NotUsed_59
        Err_NotUsed_5A
        Err_NotUsed_5B
        Err_NotUsed_5C
        Err_NotUsed_5D
        Err_NotUsed_5E
        Err_NotUsed_5F
        ''' <summary>
        ''' The Msg_ entries start at 96 (&amp;H60) and end with Msg_MustBePowerCycle at 105
        ''' (&amp;H69).
        ''' </summary>
        Msg_RequestedChannelIsQualified
        Msg_ScanningForDriveInTheRequestedChannel
        Msg_UdmaMode
        Msg_PioMode
        Msg_ScanningBackupChannel
        Msg_ChannelDiagnosticIsOver
        Msg_CanNotExecuteDiagWithCurrentChannel
        Msg_InvalidDiagnosticRequest
        Msg_SettingdiskWriterArray
        Msg_MustBePowerCycle

    End Enum

#End Region


End Module
