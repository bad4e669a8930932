' Declares the numeric codes shared across the Globals module. They cover array kinds, rebuild,
' snapshot and firmware-upgrade states, product and device codes, selectors for configuration,
' array, channel and utility members, and error codes from the unit, the serial link and the
' imaging and mount calls. Each enum is part of Globals through Partial, so code that reaches
' Globals can use it unqualified. Where no number is written, a member takes its position counted
' from zero, so inserting or reordering one renumbers every member after it. Only the entries with
' explicit numbers keep their values when the list around them changes.
Partial Module Globals
#Region "Global Enums"


''' <summary>
''' The stored number is a code, not the RAID level: Raid_5 is 2 and Raid_10 is 3.
''' ArrayTabValues.ArrayType holds this enum, while DupliDiskInfo.ArrayType is a bare Byte and
''' DupliDiskRaidArray.ArrayType uses DupliDiskType.
''' </summary>
Public Enum ArrayType As Byte
    Raid_0 = 0
    Raid_1 = 1
    Raid_5 = 2
    Raid_10 = 3
End Enum

''' <summary>
''' Default Integer codes 0 to 2. The numbers have no link to Product_Code.Duplicator, which is 20.
''' </summary>
Public Enum Duplicator
    Duplicator_2
    Duplicator_3
    Duplicator_Image
End Enum

''' <summary>
''' Byte codes 0 to 3 in listed order. Device.DD4TransferProtocol is a plain Byte, so it can also
''' hold 4 to 255, which have no name here.
''' </summary>
Public Enum DD4ProtocolTransfer As Byte
    ATAPI_Buffer
    ATA_Buffer
    File_Transfer
    Serial_Port
End Enum

''' <summary>
''' Selectors 0 to 23 in listed order. Several names recur in other selector enums with other
''' numbers: UdmaSetting is 17 here but 22 in ConfigurationMemberInfo, and ArrayType is 10 here but
''' 0 in ArrayBufferMemberInfo. A member of one enum cannot stand in for its namesake in another.
''' </summary>
Public Enum DupliDiskMemberInfo
    Status
    ServiceMode
    DeviceType
    LazyDriveDeleay
    SerialPortBaudRate_1
    SerialPortBaudRate_2
    MaxDriveSizeToCopy
    MaxHostRetryCommand
    AutoRebuild
    AutoScan
    ArrayType
    RebuildReleaseTime
    RebuildType
    RebuildTimeOut
    HostType
    RejectLevel
    ReadLoadShering
    UdmaSetting
    MdmaSetting
    DupliType
    HardwareSerialNumber
    BaseBiosVerion
    UpgradeBiosVerion
    Logging
End Enum

''' <summary>
''' Integer states 0 to 12 in listed order. IdealMode is 0, so a zero-initialised field of this type
''' reads as IdealMode, and TagetDriveSmallerThenSource is 12.
''' </summary>
Public Enum Rebuild As Integer
    IdealMode
    RebuildInProgress
    RebuildCompletedSuccesfully
    RebuildCompletedUnSuccesfully
    RebuildStopedByUser
    SourceDriveFailedDuringRebuild
    TargetDriveFailedDuringRebuild
    RebuildIsPennding
    DriveFailedDuringRebuild
    TargetDriveIsNotValid
    RebuildIsPaused
    RebuildPausedByUser
    TagetDriveSmallerThenSource
End Enum

''' <summary>
''' The ten Undefine entries fill 0 to 9, which puts EzRaid_Bay at 10 and EzBackup247 at 20.
''' DupliDiskRaidArray.ArrayType has this type, so a 2 stored there reads as Undefine_2, not as
''' ArrayType.Raid_5.
''' </summary>
Public Enum DupliDiskType As Integer
    Undefine_0
    Undefine_1
    Undefine_2
    Undefine_3
    Undefine_4
    Undefine_5
    Undefine_6
    Undefine_7
    Undefine_8
    Undefine_9
    EzRaid_Bay
    EzBackup
    ZRaid
    ZBackup
    EzCopy
    HSwap
    HSwap_XT
    MicroRaid
    EzCopy_P
    Flex
    EzBackup247
End Enum


''' <summary>
''' Byte codes 0 to 3. InProgress is 0, so a zeroed field reads as still in progress until set.
''' </summary>
Public Enum EzImageSnapshotStatus As Byte
    InProgress
    SuccessfullyClosed
    StoppedByUser
    Failed
End Enum

''' <summary>
''' Reserved_1 to Reserved_10 fill 0 to 9, so the names match DupliDiskType numerically up to HSwap
''' at 15. This enum has no HSwap_XT, so from MicroRaid on its values are one lower: MicroRaid is 16
''' here against 17, and EzBackup247 is 19 against 20. Duplicator, at 20, has no counterpart in
''' DupliDiskType.
''' </summary>
Public Enum Product_Code As Integer
    Reserved_1
    Reserved_2
    Reserved_3
    Reserved_4
    Reserved_5
    Reserved_6
    Reserved_7
    Reserved_8
    Reserved_9
    Reserved_10

    EzRaid_Bay
    EzBackup
    ZRaid
    ZBackup
    EzCopy
    HSwap
    MicroRaid
    EzCopy_P
    Flex

    EzBackup247
    Duplicator
End Enum

''' <summary>
''' Integer codes by position: Erasing is 0 and CountingRecords is 4.
''' </summary>
Public Enum FirmWareUpgradePhase As Integer
    Erasing
    Programing
    CompletedSuccessfully
    CompletedwithErrors
    CountingRecords
End Enum


''' <summary>
''' Selectors 0 to 7 in listed order, with ArrayType at 0 and LogicalDiskCapacity at 7.
''' </summary>
Public Enum ArrayBufferMemberInfo
    ArrayType
    ChannelServiceMode
    ChannelModelNumber
    ChannelSerialNumber
    LedStatus
    StatusLEDState
    DiskCapacity
    LogicalDiskCapacity
End Enum

''' <summary>
''' The twelve members, 0 to 11, name ChannelSpecificInfo's twelve fields in the same order, with
''' _AutoScan for AutoScan. Position n therefore matches the n-th field; ECCErrors is 5, for
''' example.
''' </summary>
Public Enum ChannelConfigurationMemberInfo
    _AutoScan
    ChannelTimeOut
    SoftErrorThreshold
    ResponseTimeThreshold
    SoftErrors
    ECCErrors
    CrcErrors
    IDError
    UnCorectableECC
    CorectableECC
    Interrupt
    Counters
End Enum

''' <summary>
''' Selectors 0 to 26 in listed order, from Signature at 0 to DuplicatorType at 26.
''' </summary>
Public Enum ConfigurationMemberInfo

    Signature
    ProductType
    Startup
    Information
    General
    DupliDiskType
    DupliDiskSerailNumber
    BaseBiosVerion
    BaseFPGAVerion
    UpgrateBiosVerion
    UpgradeFPGAVerion
    Logging
    BuzzerControl
    BuzzerOfTime
    BuzzerOnIfSingle
    BuzzerOnIffailure
    DriveSizeToCopy
    CopyTolerance
    RejectedLevel
    ReleaseTime
    SmartOpertion
    SmartAttribute
    UdmaSetting
    HostMaxRetry
    RebuildStrucure
    ImageCopyType
    DuplicatorType

End Enum

''' <summary>
''' The blank line splits the members into CheckSum1 to BaseAddress (0 to 13) and CopyCompare to
''' RebuildStatus (14 to 24). Numbering runs straight across the gap. RebuildStatus at 24 is the
''' highest value, which leaves 25 to 31 unused below DD4_UTILTIY_BUFFER.
''' </summary>
Public Enum UtilityMemberInfo

    CheckSum1
    CheckSum2
    Command
    SubCommand
    Channel
    Constant_AA
    Constant_55
    Constant_A5
    Status
    NoneSubStatus
    LastCommand
    LastSubCommand
    DataPointers
    BaseAddress

    CopyCompare
    SourceChannel
    TargetChannels
    StartTime
    EndTime
    Precent
    CurrentLba
    TotalCapacity
    TotalPartition
    CurrentPartition
    RebuildStatus

End Enum

''' <summary>
''' Sub commands of command 11 (rebuild). Sub command 15 asks for the rebuild status.
''' </summary>
Public Enum RebuildSubCommand As Byte
    ''' <summary>
    ''' Explicit Byte values: REBUILD_CONFORMATON 0, REBUILD_EXECUTION 1, REBUILD_CANCEL 2.
    ''' </summary>
    REBUILD_CONFORMATON = 0
    REBUILD_EXECUTION = 1
    REBUILD_CANCEL = 2
End Enum

''' <summary>
''' How the last rebuild or duplication ended (array buffer, rebuild sub status).
''' </summary>
Public Enum ReBuildSubStatus As Byte
    ''' <summary>
    ''' Codes are sparse: 1, 5, 6, 7 and 9 have no name. A Byte holding one of them still converts
    ''' to this type; it simply matches no member.
    ''' </summary>
    Completed = 0
    CompletedButSectorsBad = 2
    AbortedWithErrors = 3
    Aborted = 4
    CompletedDueToRAM1Error = 8
    CompletedDueToRAM2Error = 10
    CompletedDueToRAM3Error = 11
    CompletedDueTo2ndLogicalevel = 12
End Enum

''' <summary>
''' Members of the serial utility block for GetUtiltyBufferMemberOffset. They follow the
''' UtilityMemberInfo numbers, so the two never ask for the same member.
''' </summary>
Public Enum DD4_UTILTIY_BUFFER
    ''' <summary>
    ''' The explicit 32 starts the run, so the ten members take 32 to 41 in order, with
    ''' UtlityBufferHostCommand at 41.
    ''' </summary>
    UtltyBufferMemberFlags = 32
    UtltyBufferMemberChecksum
    UtltyBufferMemberHeader
    UtlityBufferErrorCode
    UtlityBufferActionStep
    UtlityBufferTotalSteps
    UtlityBufferPercent
    UtlityBufferdataSize
    UtlityBufferCommand
    UtlityBufferHostCommand
End Enum

''' <summary>
''' The commands a serial command block carries: the DD4_Commands they stand for.
''' </summary>
Public Enum HOST_COMMAND As Byte
    ''' <summary>
    ''' Each value is copied from a DD4_Commands member and must fit the Byte base, or the
    ''' declaration does not compile.
    ''' </summary>
    UtilityGetStatus = DD4_Commands.DD4_Initilization
    UtilityGetConfiguration = DD4_Commands.DD4_ReadBuffers
    UtilityUpdateHexBuffer = DD4_Commands.DD4_WriteBuffers
    UtilityRaidConfig = DD4_Commands.DD4_ArrayControl
    UtilityFlashUpdate = DD4_Commands.DD4_FlashSupports
    UtilityFlashStatus = DD4_Commands.DD4_RebuildChannel
End Enum

''' <summary>
''' Commands beyond DD4_Commands. CLEAR_LOGS takes the channel as its sub command.
''' </summary>
Public Enum CommandSet As Byte
    CLEAR_LOGS = 22
End Enum

''' <summary>
''' Results of a serial command that never got a usable reply, kept apart from the unit's own
''' error bytes (UtilityCommandErrorCodes).
''' </summary>
Public Enum DD4SerialPortErrorCodes
    ''' <summary>
    ''' 128 and 129 sit well above 48, the highest UtilityCommandErrorCodes value. A single status
    ''' number can therefore carry either kind without the two colliding.
    ''' </summary>
    CommUnicationFailed = 128
    InvalidStatusBufferReceived
End Enum

''' <summary>
''' The unit's error byte for a utility command, numbered from 1 in this order.
''' </summary>
Public Enum UtilityCommandErrorCodes
    ''' <summary>
    ''' The explicit 1 starts the run, so the 48 members take 1 to 48; ERR_UTIL_BAD_CHECKSUM, for
    ''' one, is 21. Zero has no name here.
    ''' </summary>
    ERR_UTIL_DEFECT_LOG_INVALID = 1
    ERR_UTIL_DEFECT_LOG_INVALID_TRACK
    ERR_UTIL_CMD_FAILED
    ERR_UTIL_CMD_NOT_SUPPORTED
    ERR_UTIL_SUBCMD_NOT_SUPPORTED
    ERR_UTIL_SUBCMD_INVALID
    ERR_UTIL_HOST_NO_FW
    ERR_UTIL_INVALID_DRIVE_PATH
    ERR_UTIL_INVALID_FW_HEADER
    ERR_UTIL_INVALID_FW_REV
    ERR_UTIL_HOT_UPGRADE_FAILURE
    ERR_UTIL_MEMORY_UPGRADE_FAILURE
    ERR_UTIL_MEMORY_READ_FAILURE
    ERR_UTIL_COMM_FAILUE
    ERR_UTIL_NO_COVERSION_PATH_AVAL
    ERR_UTIL_CMD_ABORTED
    ERR_UTIL_INVALD_START_SECTOR
    ERR_UTIL_CHS_CONVERSION_FAILED
    ERR_UTIL_INVALID_OPCODE
    ERR_UTIL_INVALID_FEATURE
    ERR_UTIL_BAD_CHECKSUM
    ERR_UTIL_INVALID_SIG_BYTES
    ERR_UTIL_PLOG_EMPTY
    ERR_UTIL_LOG_MISSING_SIG
    ERR_UTIL_INVALED_PART_MANAGER_ENTRY
    ERR_UTIL_PART_MANAGER_INVAILD
    ERR_UTIL_PART_MANAGER_LOG_SIG_BAD
    ERR_UTIL_DUPLICATE_PART_DETECTED
    ERR_UTIL_DRIVE_NOT_NTFS_FAT
    ERR_UTIL_NO_ACTIVE_PARTITION
    ERR_UTIL_SOURCE_DEVICE_CAP_TOOBIG
    ERR_UTIL_TARGET_DEVICE_CAP_TOOSMALL
    ERR_UTIL_MIRROR_HARDWARE_NOT_PRESENT
    ERR_UTIL_CANNOT_DETERMINED_SMART_THRES
    ERR_UTIL_PRIMARY_HDD_SMART_THRES_EXCEED
    ERR_UTIL_MIRROR_HDD_SMART_THRES_EXCEED
    ERR_UTIL_SMART_CANNOT_BE_DISABLE
    ERR_UTIL_SMART_CANNOT_BE_ENABLE
    ERR_UTIL_EZB_NO_ARRAY
    ERR_UTIL_EZB_ARRAY_ALREADY
    ERR_UTIL_UNKNOWN_SYSTEM_TYPE
    ERR_UTIL_UNKNOWN_SECTOR_SIZE
    ERR_UTIL_BAD_UPGRADE_IMAGE
    ERR_UTIL_INVALID_FW_IMAGE_SIZE
    ERR_UTIL_SMART_THDS_SMALLER_THAN_FACTORY_V
    ERR_UTIL_REJECT_DELTA_MORE_THAN_10_RETRY
    ERR_UTIL_START_UP_MODE
    ERR_UTIL_MODE_NOT_SUPPORTED_WHEN_NOT_FP
End Enum

''' <summary>
''' Codes 0 to 5 in listed order. DupliDiskInfo.HostConnection is a String, not this type.
''' </summary>
Public Enum HostConnection
    Parallel_
    SATA_
    FireWire_
    USB_
    TCP_IP_
    NAS_
End Enum

Public Enum EzMount_Logging As Integer

    DisableLogging
    EnableLogging
    GetFileHandle
    CloseFileHandle

End Enum

Public Enum ApplicationType As Integer

    VB6
    DotNet
    Debug

End Enum

Public Enum DuplicationType As Integer

    ValidData
    Full ' We have all the data
    DynamicDisk

End Enum

''' <summary>
''' Hex literals give 0, 1 and 2. DupliDiskInfo.DeviceType has this type, so any byte converts into
''' that field, named or not.
''' </summary>
Public Enum EzRaidTypes As Byte

    Bay = &H0
    DualSwap = &H1
    FlexMount = &H2
End Enum


''' <summary>
''' Codes 0 to 75 by position. Entries 0 to 23 mix success and failure outcomes. The Err_ entries
''' run from Err_OpenningFile at 24 to Err_FailedToSetDriveLayOut at 75.
''' </summary>
Public Enum EzImageStatus As Integer
    DoneSuccesfully
    DoneWithErrors
    SourceDriveIsMissing
    BackupDrivesIsMissing
    InvalidSignature
    InvalidLicense
    TargetDriveIsSmall
    AbortedByUser
    BothHandleAreIdentcal
    IvalidSourceDevice
    IvalidBackupDevice
    DriveSuccesfullyInitiliazed
    DriveFailedInitiliazed
    SuccesfullBackup
    SuccesfullRestore
    ConsolidationIsOver
    Consolodation_SourceDrivesIsMissing
    Consolodation_BackupDrivesIsMissing
    BootSectorSuccssfullyEreased
    EntireDiskSuccesfullyEreased
    EntireDiskRequestFailed
    DuplicationComletedSuccesfully
    DuplicationComletedWithErrors
    ModifiedSignatureCompletedSuccesfully
    Err_OpenningFile
    Err_GettingFileHandle
    Err_GettingVolumeHandle
    Err_ReadingFlashData
    Err_InvalidFlashDataRecord
    Err_InvalidZBackupDevice
    Err_ExecuteingDD4Command
    Err_FlashUpagrdeFailed
    Err_SendingATACommand
    Err_InvalidPartitionStructure
    Err_NotIplementedYet
    Err_UnidentifiedExtendedPartition
    Err_UnableToLockVolume
    Err_Marge_InvalidVhdFile
    Err_Marge_InvalidSnapFile
    Err_DD4IsNotInstalled
    Err_WritingData
    Err_RemovingDevice
    Err_RequiresReboot
    Err_FixingVistaBoot
    Err_ScanningInProgress
    Err_InvalidSourecDriveCapacity
    Err_InvalidTargetDriveCapacity
    Err_DisMountingDevice
    Err_InvalidPath
    Err_InvalidParameters
    Err_Allocating_Memory
    Err_UnableToIndentifyVolume
    Err_BufferSizeTooSmall
    Err_UnableToIndentifySourceDevice
    Err_InvalidVhdFileFormat
    Err_TragetDeviceIsNotFunctioning
    Err_UnableToIndentifyDD4
    Err_DeletingSwapPartition
    Err_EzMountDriveIsNotInstalled
    Err_InvalidRequest
    Err_ErrorCreatingDeviceObject
    Err_CreatingSymbolincLink
    Err_InvalidSnapFileFormat
    Err_CreatingFile
    Err_ReadingBlockAllocationTable
    Err_InvalidDiskIndex
    Err_ReadingLDMBuffer
    Err_ReadingPrivateHeader
    Err_ReadingTOCTable
    Err_InvalidTOCTable
    Err_ReadingDataBaseHeader
    Err_InvalidDataBaseHeader
    Err_ReadingLDMRecords
    Err_ReadingFileData
    Err_VolumeIsNotMounted
    Err_FailedToSetDriveLayOut
End Enum

''' <summary>
''' Shares names with EzImageStatus but not numbers: Err_Allocating_Memory is 2 here and 50 there,
''' and Err_OpenningFile is 3 here and 24 there. Map between the two enums by name, never by value.
''' </summary>
Public Enum EzMountStatus As Integer
    DoneSuccesfully
    DoneWithErrors

    Err_Allocating_Memory
    Err_OpenningFile
    Err_InvalidRequest
    Err_InvalidVhdFileFormat
    Err_InvalidSnapFileFormat
    Err_EzMountDriveIsNotInstalled
    Err_ErrorCreatingDeviceObject
    Err_CreatingSymbolincLink
    Err_ReadingFileData
    Err_VolumeIsNotMounted
End Enum

#End Region
End Module
