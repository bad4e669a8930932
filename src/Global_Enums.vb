Partial Module Globals
#Region "Global Enums"


''' <summary>
''' The values are list positions, not RAID levels: Raid_5 is 2 and Raid_10 is 3.
''' </summary>
Public Enum ArrayType As Byte
    Raid_0 = 0
    Raid_1 = 1
    Raid_5 = 2
    Raid_10 = 3
End Enum

Public Enum Duplicator
    Duplicator_2
    Duplicator_3
    Duplicator_Image
End Enum

Public Enum DD4ProtocolTransfer As Byte
    ATAPI_Buffer
    ATA_Buffer
    File_Transfer
    Serial_Port
End Enum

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
''' This enum agrees with Product_Code only up to HSwap = 15. HSwap_XT takes 16 here, so a numeric
''' cast shifts later names, for example MicroRaid (17) becomes Product_Code.EzCopy_P.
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


Public Enum EzImageSnapshotStatus As Byte
    InProgress
    SuccessfullyClosed
    StoppedByUser
    Failed
End Enum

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
    ''' <summary>
    ''' Duplicator is 20, the same number as DupliDiskType.EzBackup247.
    ''' </summary>
    Duplicator
End Enum

''' <summary>
''' CountingRecords is 4, numbered after both completion values.
''' </summary>
Public Enum FirmWareUpgradePhase As Integer
    Erasing
    Programing
    CompletedSuccessfully
    CompletedwithErrors
    CountingRecords
End Enum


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

    ''' <summary>
    ''' The blank line does not restart numbering, so CopyCompare is 14 and RebuildStatus is 24.
    ''' </summary>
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

Public Enum EzRaidTypes As Byte

    Bay = &H0
    DualSwap = &H1
    FlexMount = &H2
End Enum


''' <summary>
''' Success and failure values interleave. EntireDiskRequestFailed is 20, between success values,
''' and the Err_ block starts at Err_OpenningFile = 24.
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
''' These names repeat EzImageStatus names with different values. Err_OpenningFile is 3 here but 24
''' there, so the two enums cannot be cast into each other.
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
