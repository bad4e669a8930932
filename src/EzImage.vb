Imports System.Text

Module EzImage
    ''' <summary>
    ''' Module-level fields are shared by the whole process. These flags record which image
    ''' operation is running.
    ''' </summary>
    Public CreateImageInProgress As Boolean = False
    Public RestoringImageSnapshot As Boolean = False
    Public ConsolidatingImageSnapshots As Boolean = False
    Public CreatingImageFromSnapshot As Boolean = False

    Public SourceComputerName As String = ""
    ''' <summary>
    ''' -1 means no target disk has been chosen.
    ''' </summary>
    Public TargetDiskIndex As Integer = -1

    Public ImageBackupPath As String = ""
    Public SnapshotIndexFilePath As String = ""
    ''' <summary>
    ''' -1 means no snapshot has been selected.
    ''' </summary>
    Public SelectedSnapshotIndex As Integer = -1

    ''' <summary>
    ''' Members above EzMount_Err_EzMountDriveIsNotInstalled are numbered implicitly from 0, so
    ''' BackupAbortedByUser is 18 and RestoreAbortedByUser is 19. Inserting or reordering any of
    ''' them shifts every later value and breaks comparisons against native return codes.
    ''' </summary>
    Private Enum EzImageErrorCodes
        FileBackupRestore_CompleteSuccesfully
        FileBackupRestore_InvalidTargetDevice
        FileBackupRestore_ErrorOpenningFile
        FileBackupRestore_InavlidFileFormat
        FileBackupRestore_InSufficinteDiskSpace
        FileBackupRestore_IvalidBootRecord
        FileBackupRestore_ImageFileIsInvalid
        FileBackupRestore_ErrorCreatingFile
        FileBackupRestore_UnIndenifiedVolume
        FileBackupRestore_CreatingCatalogFile
        FileBackupRestore_CreatingImageBackupPath
        FileBackupRestore_UnIndenifiedTargetDevice
        FileBackupRestore_UnIndenifiedSourceDevice
        FileBackupRestore_OpenningCatalogFile
        FileBackupRestore_ReadingCatalogFile
        FileBackupRestore_CatalogVaileIsInvalid
        FileBackupRestore_InvalidRequest
        FileBackupRestore_GettingVolumeMountPoint
        FileBackupRestore_BackupAbortedByUser
        FileBackupRestore_RestoreAbortedByUser

        ''' <summary>
        ''' Native codes jump to 58 here, so the next three members are 59, 60 and 61. They must
        ''' keep matching the numbers the library returns.
        ''' </summary>
        EzMount_Err_EzMountDriveIsNotInstalled = 58
        EzMount_Err_InvalidRequest
        EzMount_Err_ErrorCreatingDeviceObject
        EzMount_Err_CreatingSymbolincLink
    End Enum

#Region "Refactored Functions"

    ''' <summary>
    ''' Creates an image backup file from a volume
    ''' </summary>
    ''' <param name="sourceDriveIndex">Index of source drive containing volume to backup</param>
    ''' <param name="volumeList">Serial number of volume(s) to backup</param>
    ''' <param name="progressCallback">Address of progress reporting function</param>
    ''' <param name="targetDrive">The directory to store the image file 
    ''' The target drive is expected to be any directory, including a UNC path.</param>
    ''' <param name="managedMode">The mode in which the system is running
    ''' 1 (default) requests EzImage to manage the functionality of the process with the operator. 0 EzImage is not managing process with the operator. Device is not connected  with the system for backup process.</param>
    ''' <param name="createThread">0 use main thread otherwise the process will use the internal thread.</param>
    ''' <returns>
    ''' Success: Image file path
    ''' Failure: Return codes defined in EzImageErrorCodes
    ''' </returns>
    ''' <remarks> </remarks>
    Private Declare Function CreateImageFile Lib "EzImage.dll" Alias "Backup_Disk_To_File" (ByVal sourceDriveIndex As Byte, ByVal volumeList() As Byte, ByVal progressCallback As DD4.EzImage.CreateImageProgressDelegate, ByVal targetDrive As System.Text.StringBuilder, Optional ByVal managedMode As Byte = 1, Optional ByVal createThread As Byte = 0) As Integer

    ''' <summary>
    ''' Without an Alias, the library must export an entry point with exactly this name.
    ''' </summary>
    Private Declare Function SendSnapShutFilterCommand Lib "EzImage.dll" (ByVal command As Byte, ByVal volume As Byte) As Integer

    ''' <summary>
    ''' Binds the same native export as GetEzImageComponentsVerstion below. Here the caller passes a
    ''' raw pointer to a buffer it owns.
    ''' </summary>
    Private Declare Function GetEzImageVersion Lib "EzImage.dll" Alias "GetEzImageComponentsVerstion" (ByVal version As IntPtr) As Integer

    ''' <summary>
    ''' Restores an image backup file to a designated target device in the system 
    ''' </summary>
    ''' <param name="targetDriveIndex">The physical index of the target Device in the system
    ''' A number ( 0 to 7 )</param>
    ''' <param name="progressCallback">Call back function address</param>
    ''' <param name="imageBackupPath"> May be a UNC or local path </param>
    ''' <param name="restoreType"> 0 - Normal restore
    ''' 1 - To create secondary drive 2 - blank new device</param>
    ''' <param name="managedMode">Whether EzImage manages UI (1), or if driven by service, false</param>
    ''' <param name="createThread">Whether to create a separate thread (1), otherwise (0)</param>
    ''' <returns>
    ''' Success: True
    ''' Failure; Error number defined in EzImageErrors
    ''' </returns>
    ''' <remarks></remarks>
    Private Declare Function RestoreImageFile Lib "EzImage.dll" Alias "Restore_File_To_Disk" (ByVal targetDriveIndex As Byte, ByVal progressCallback As CreateImageProgressDelegate, ByRef imageBackupPath As String, Optional ByVal restoreType As Byte = 0, Optional ByVal managedMode As Byte = 1, Optional ByVal createThread As Byte = 0) As Integer

    ''' <summary>
    ''' Cleans up resources from a previously executed image backup restore/create operation
    ''' </summary>
    ''' <returns>
    ''' Success: zero
    ''' Failure: Non-zero error code
    ''' </returns>
    ''' <remarks></remarks>
    Private Declare Function CloseAllSignaturesHandles Lib "EzImage.dll" Alias "CloseAllSignaturesHandles" () As Integer

    ''' <summary>
    ''' Cancels backup/restore operation when it is running
    ''' </summary>
    ''' <returns>
    ''' Success: zero
    ''' Failure: Non-zero error code
    ''' </returns>
    ''' <remarks></remarks>
    Public Declare Function CancelImageOperation Lib "EzImage.dll" Alias "CancelBackup_Restore" () As Integer

    ''' <summary>
    ''' Consolidates multiple image backup snapshots into one set of image backup files
    ''' </summary>
    ''' <param name="selectedSnapIndex">Snapshot index to consolidate</param>
    ''' <param name="progressCallback"></param>
    ''' <param name="indexFilePath">Path to directory containing image backup</param>
    ''' <param name="managedMode"></param>
    ''' <returns>
    ''' Success: zero
    ''' Failure: non-zero error code
    ''' </returns>
    ''' <remarks></remarks>
    Public Declare Function ConsolidateSnapFiles Lib "EzImage.dll" Alias "ConsildateSnapFiles" (ByVal selectedSnapIndex As Integer, ByVal progressCallback As CreateImageProgressDelegate, ByRef indexFilePath As String, Optional ByVal managedMode As Byte = 1) As Integer

    ''' <summary>
    ''' The library writes into the StringBuilder only up to its Capacity, so set enough capacity
    ''' before the call. The same applies to every StringBuilder argument here.
    ''' </summary>
    Private Declare Function MapVolumeToSnapshots Lib "EzImage.dll" Alias "GetVolumeOriginalMountPoint" (ByVal volume As Byte, ByRef ImageBackupDirectory As String, ByVal SnapIndexFilePath As System.Text.StringBuilder) As Integer

    Private Declare Function MapSnapshotsToVolume Lib "EzImage.dll" Alias "Get_VhdFileSourceVolume" (ByRef imageBackupDirectory As String, ByRef volumeID As String, ByVal volume As System.Text.StringBuilder) As Integer

    Private Declare Function GetImageSnapshotStatus Lib "EzImage.dll" Alias "Get_Vhd_Snap_FileProgressStatus" (ByRef imageOrSnapshotFilePath As String, ByRef status As EzImageSnapshotStatus) As Integer

    Private Function SendSnapshotFilterCommand(ByVal command As SnapshotFilterCommand, ByVal vol As String) As Integer
        ' Only the first character of vol is sent, as its character code, so "C:\" and "C" both
        ' send 67. An empty string makes Asc throw, and a character code above 255 makes CByte
        ' overflow.
        Return SendSnapShutFilterCommand(command, CByte(Asc(vol)))
    End Function

    Private Function StartNewSnapFile(ByVal volume As String) As Integer
        Return SendSnapshotFilterCommand(SnapshotFilterCommand.StartNewSnapFile, volume)
    End Function

    Private Function StopSnapFile(ByVal volume As String) As Integer
        Return SendSnapshotFilterCommand(SnapshotFilterCommand.StopSnapFile, volume)
    End Function

    Private Function GetMonitoringStatus(ByVal volume As String) As Integer
        Return SendSnapshotFilterCommand(SnapshotFilterCommand.GetMonitoringStatus, volume)
    End Function

#End Region

#Region "Necessary Constants/Enums"
    ''' <summary>
    ''' The Byte base type means GetImageSnapshotStatus passes its ByRef status argument as a single
    ''' byte.
    ''' </summary>
    Private Enum EzImageSnapshotStatus As Byte
        InProgress = 0
        SuccessfullyClosed = 1
        StoppedByUser = 2
        Failed = 3

    End Enum

    ''' <summary>
    ''' These are the command codes the filter expects, not a sequence, so each value must stay
    ''' exactly as written.
    ''' </summary>
    Private Enum SnapshotFilterCommand As Byte
        StartNewSnapFile = 8
        StopSnapFile = 2
        GetMonitoringStatus = 14
    End Enum

    ''' <summary>
    ''' Pack 1 with Ansi strings gives a fixed 12-byte layout with no padding: one status byte, then
    ''' 11 inline characters.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, pack:=1, charset:=Runtime.InteropServices.CharSet.Ansi)> _
    Public Structure EzImageVersion
        Private Const StringLen As Integer = 11
        Dim Status As Byte
        ''' <summary>
        ''' ByValTStr keeps the 11 characters inside the struct. The terminating null takes one
        ''' slot, so at most 10 characters come back.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SIZECONST:=StringLen)> Dim Version As String
    End Structure

    ''' <summary>
    ''' With Pack 1 the layout is 1 + 4 + 4 × 12 = 53 bytes, and Size starts at offset 1. Changing a
    ''' field type or the field order moves every later field the native side reads.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, pack:=1, charset:=Runtime.InteropServices.CharSet.Ansi)> _
    Public Structure EzImageVersions
        Dim Units As Byte
        Dim Size As Integer
        Dim Dll As EzImageVersion
        Dim Sys As EzImageVersion
        Dim Snap As EzImageVersion
        Dim Mount As EzImageVersion
    End Structure

#End Region


#Region "Non-Refactored Functions "

    ''' <summary>
    ''' Numbered implicitly from 0, SystemID = 0 through TotalExtendedLayout = 7. Reordering members
    ''' changes their values.
    ''' </summary>
    Public Enum VolumeDataType

        SystemID
        StartLBA
        OffsetLBA
        LayoutWidth
        Size
        Position
        TotalExtendedSize
        TotalExtendedLayout
    End Enum

    ''' <summary>
    ''' Numbered implicitly from 0, DeviceType = 0 through Partition4 = 18. Inserting a member
    ''' shifts every later one.
    ''' </summary>
    Public Enum DeviceInfo_

        DeviceType
        BusType
        MediaType
        BootSector
        Removable
        ZBackup
        TotalPartitions
        Handle
        PartitionID
        ProductID
        VendorID
        SerialID
        ProductRevision
        Capacities
        ValidBootSector
        Partition1
        Partition2
        Partition3
        Partition4
    End Enum


    Public Class DiskInformation
        Public TotalDevices As Integer
        ''' <summary>
        ''' Disks(8) declares nine slots, indices 0 to 8, and each is Nothing until a Disk is
        ''' assigned.
        ''' </summary>
        Public Disks(8) As EzImage.Disk
    End Class

    Public Class Disk


        Public Type As Byte
        Public BusType As String
        Public MediaType As Byte
        Public IsBootSectorValid As Boolean
        Public IsRemovable As Boolean
        Public IsZBackup As Boolean
        Public TotalPartitions As Byte
        Public DiskID As Byte
        Public DiskIndex As Byte
        Public DriveLetter As String
        ''' <summary>
        ''' Long is 64 bits in VB.NET.
        ''' </summary>
        Public Handle As Long
        Public PartitionID As String
        Public ProductID As String
        Public VendorID As String
        Public SerialID As String
        Public NameStartingPosition As Byte
        ''' <summary>
        ''' Exactly three bytes, indices 0 to 2.
        ''' </summary>
        Public ProductRevision(0 To 2) As Byte
        Public MaxBlocksPerDisk As Double
        Public TotalBytesPerDisk As Double
        Public TotalVolumes As Integer
        ''' <summary>
        ''' Nothing until sized with ReDim, so check it before indexing.
        ''' </summary>
        Public Volume() As EzImage.VolumeInformation
        Public DiskLayout As New EzImage.DeviceLayout


        Public ComboListIndex As Integer
        Public CapacityGB As Long
        Public CapacityMB As Long
        Public TotalDiskCapacity As Double
        Public TotalDiskFreeSpace As Double
        Public TotalFreeSpace As Double
        Public DiskCapacityGB As Double
        Public GUID As String
        Public DiskType As Byte

    End Class

    Public Class VolumeInformation
        Public Number As Byte
        Public DriveLetter As String
        Public SystemType As String
    End Class

    Public Class DeviceLayout
        Public DeviceIndex As Byte
        Public Units As Integer
        ''' <summary>
        ''' Volumes(26) holds 27 slots, indices 0 to 26, and each entry starts as Nothing.
        ''' </summary>
        Public Volumes(26) As EzImage.DiskVolume
    End Class

    Public Class DiskVolume
        Public DriveLetter As String
        Public SystemType As String
        Public CanFormat As Boolean
        Public CanDelete As Boolean
        Public CanExpand As Boolean
        Public CanMove As Boolean
        Public CanCreate As Boolean
        Public InExtendedPartition As Boolean
        Public Group As Byte
        Public VolumeSize As Integer
        Public Width As Integer
        Public StartLBA As Long
        Public RawLayout As String
        Public TotalSizeGB As Double
        Public TotalSizeMB As Double
        Public TotalUsedGB As Double
        Public TotalFreeGB As Double
    End Class

    ''' <summary>
    ''' As a Structure, ImageFile is copied on assignment. Changing a copy held in another variable
    ''' or a For Each loop variable leaves the original unchanged.
    ''' </summary>
    Public Structure ImageFile

        Private _FullPath As String
        Private _MountPoint As String
        Private _BackupDate As String
        Private _SnapshotIndexFile As String
        Private _Display As String
        Private _FileRestore As String

        Public IsMounted As Boolean

        Private _fstrn As VbPowerPack.FileSystemTreeRootNode

        Public Property FullPath() As String
            Get
                Return _FullPath
            End Get
            Set(ByVal Value As String)
                _FullPath = Value
            End Set
        End Property

        Public Property MountPoint() As String
            Get
                ' Returns "" whenever IsMounted is False, even if a mount point was stored
                ' earlier.
                If IsMounted = True Then
                    Return _MountPoint
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                ' Setting "" or Nothing leaves IsMounted as it was, so clearing a mount also needs
                ' IsMounted set to False.
                If Value <> "" Then
                    Me.IsMounted = True
                End If
                _MountPoint = Value
            End Set
        End Property

        Public Property BackupDate() As String
            Get
                Return _BackupDate
            End Get
            Set(ByVal Value As String)
                _BackupDate = Value
            End Set
        End Property

        Public Property SnapshotIndexFile() As String
            Get
                Return _SnapshotIndexFile
            End Get
            Set(ByVal Value As String)
                _SnapshotIndexFile = Value
            End Set
        End Property

        Public Property FileRestore() As String
            Get
                Return _FileRestore
            End Get
            Set(ByVal Value As String)
                _FileRestore = Value
            End Set
        End Property

        Public Property Display() As String
            Get
                Return _Display
            End Get
            Set(ByVal Value As String)
                _Display = Value
            End Set
        End Property


        Public Property fstrn() As VbPowerPack.FileSystemTreeRootNode
            Get
                Return _fstrn
            End Get
            Set(ByVal Value As VbPowerPack.FileSystemTreeRootNode)
                _fstrn = Value
            End Set
        End Property
    End Structure

    Public Structure VolumeSnapshot

        Private _Volume As String
        Private _SnapshotIndexFile As String
        Private _SelectedSnapShotIndex As Integer

        Public Property Volume() As String
            Get
                Return _Volume
            End Get
            Set(ByVal Value As String)
                _Volume = Value
            End Set
        End Property

        Public ReadOnly Property VolumeName() As String
            Get
                ' VB string equality treats Nothing as "", so a default VolumeSnapshot also shows
                ' "<unknown>".
                If _Volume = "" Then Return "<unknown>"

                ' _Volume is expected to hold a bare letter: "D" gives "Backup of Volume (D:)",
                ' while "D:" would give "(D::)".
                Return "Backup of Volume (" & _Volume & ":)"
            End Get
        End Property

        Public Property SnapshotIndexFile() As String
            Get
                Return _SnapshotIndexFile
            End Get
            Set(ByVal Value As String)
                _SnapshotIndexFile = Value
            End Set
        End Property

        Public Property SelectedSnapShotIndex() As Integer
            Get
                Return _SelectedSnapShotIndex
            End Get
            Set(ByVal Value As Integer)
                _SelectedSnapShotIndex = Value
            End Set
        End Property

    End Structure


#Region "Callbacks"


    ''' <summary>
    ''' Cdecl must match the convention the library uses when it invokes the progress callback.
    ''' </summary>
    <Runtime.InteropServices.UnmanagedFunctionPointer(Runtime.InteropServices.CallingConvention.Cdecl)> _
    Public Delegate Sub GetProgressDelegate(ByVal phase As Byte, ByVal percent As Byte, ByVal currentBlock As Integer, ByVal totalBlocks As Integer, ByVal partition As Byte)

    ''' <summary>
    ''' Without UnmanagedFunctionPointer, this delegate uses the platform default calling
    ''' convention, unlike the two Cdecl delegates. DuplicateDiskData receives it.
    ''' </summary>
    Public Delegate Sub DiskDuplicationProgressDelegate(ByVal percent As Byte, ByVal partition As Byte, ByVal totalPartitions As Byte)

    ''' <summary>
    ''' Cdecl, like GetProgressDelegate, but a separate type, so one cannot be passed where the
    ''' other is declared. Keep the instance referenced until the operation ends. With createThread
    ''' nonzero, the library may keep calling it after the call returns, and a collected delegate
    ''' leaves it calling freed memory.
    ''' </summary>
    <Runtime.InteropServices.UnmanagedFunctionPointer(Runtime.InteropServices.CallingConvention.Cdecl)> _
    Public Delegate Sub CreateImageProgressDelegate(ByVal phase As Byte, ByVal percent As Byte, ByVal currentBlock As Integer, ByVal totalBlocks As Integer, ByVal partition As Byte)


#End Region

#Region "EzImage (EzImag.dll) Function Declarations"

    Public Const DisableEzImageKeyboardInteraction As String = "DisableEzImageKeyboardInteraction"
    Public m_DisableEzImageKeyboardInteraction As Boolean

    ' Sets the strorage devices data buffer and returns the new length of the buffer
    Declare Function SetStorageDevicesData Lib "EzImage.dll" () As Integer

    'Devices information
    Declare Function GetStorageDevicesInfoLength Lib "EzImage" (ByVal Device As Integer) As Integer
    ''' <summary>
    ''' Passing the first element of a Byte array by reference lets the library write into the whole
    ''' array. The array must be at least as long as what the library writes, and the same holds for
    ''' every ByRef Byte buffer below.
    ''' </summary>
    Declare Function GetDeviceInformation Lib "EzImage" (ByVal Device As Integer, ByRef pMemory As Byte) As Integer

    Declare Function GetDeviceGuid Lib "EzImage" (ByVal Device As Byte, ByRef pMemory As Byte) As Integer

    Declare Function GetEzImageComponentsVerstion Lib "EzImage.dll" (ByRef Buffer As Byte) As Integer

    ' Returns the volumes associated with a specific physical disk
    Declare Function GetDiskDriveLetters Lib "EzImage.dll" (ByVal disk_index As Integer, ByRef drives As Byte) As Integer

    ' Returns the offset of the required device property
    Declare Function GetDeviceMemberOffset Lib "EzImage.dll" (ByVal Member As Integer) As Integer

    ' Returns the required device capacity from the BIOS calculation
    Declare Function Get_DeviceCapacity Lib "EzImage" (ByVal Device As Byte) As Long

    '4569
    Declare Function Get_Vhd_Snap_FileProgressStatus Lib "EzImage" (ByRef File As String, ByRef status As Integer) As Integer

    'CR4091
    Declare Function Get_VhdFileSourceVolume Lib "EzImage" (ByRef Path As String, ByRef VhdFile As String, ByRef Volume As Char) As Integer

    ' Mounts the selected snap index on drive letter
    'CR4201
    Declare Function MountSnapFile Lib "EzImage.dll" (ByRef indexFilePath As String, ByVal selectedSnapIndex As Integer, ByVal driveLetter As Char) As Integer

    ' Unmounts the vhd disk
    Declare Function UnMountVhd Lib "EzImage.dll" (ByVal driveLetter As Char) As Integer

    ' Creates a new VHD disk
    Declare Function CreateNewVhdDisk Lib "EzImage.dll" (ByVal NewVhdFilePath As StringBuilder, ByVal progressCallback As CreateImageProgressDelegate, ByRef indexFilePath As String, ByVal selectedSnapIndex As Byte) As Integer

    'Disk to image
    ' Begins process of backing up the selected volumes to a file.
    ' Compression options: 
    ' 0 - no compression
    ' 4 - max compression
    Declare Function Backup_Disk_To_File Lib "EzImage.dll" (ByVal OsDeviceIndex As Byte, ByVal BackupVolumeList() As Byte, ByVal progressCallback As GetProgressDelegate, ByVal File As String, ByVal Application As Byte, ByVal Compression As Byte) As Integer

    'CR4533
    Declare Function Restore_File_To_Disk Lib "EzImage.dll" (ByVal OsDeviceIndex As Byte, ByVal progressCallback As GetProgressDelegate, ByRef File As String, ByVal RestoreType As Byte, ByVal Application As Byte, ByVal Thred As Byte) As Integer

    ' Begins process of backing up the selected volumes to a snapshot file.
    ' Compression options: 
    ' 0 - no compression
    ' 4 - max compression
    Declare Function Take_Snap_Data_To_File Lib "EzImage.dll" (ByVal OsDeviceIndex As Byte, ByVal BackupVolumeList() As Byte, ByVal progressCallback As GetProgressDelegate, ByVal File As String, ByVal Application As Byte, ByVal Compression As Byte) As Integer

    'disk to vhd
    Declare Function MountVhd Lib "EzImage.dll" (ByRef VhdFilePath As String, ByVal driveLetter As Char) As Integer

    ' Cancel the current backup to file, analysis, or file to disk operation.  If running in managed mode, estimated time remaining events will begin firing when this completes.
    Declare Function CancelBackup_Restore Lib "EzImage.dll" () As Integer

    'DPC
    ' Returns a byte array containing the buffer associated with the current create, restore, or analysis operation.
    ' The buffer corresponds to the "Dd4PropertiesBuffer" - the null-terminated XML created by the "EzImage_DD4_Properties" type
    Declare Function GetDD4PropertiesBuffer Lib "EzImage.dll" (ByRef Buffer As Byte, ByVal drive As Char) As Integer


    ' Closes the open system handle(s).  Should be called when app is closing.
    Declare Function CloseAllHandles Lib "EzImage.dll" () As Integer

    ' Closes the open system handle(s) for the given device. Should be called when app is closing for a specific device eg IDE channel 1 device connected via USB 
    Declare Function CloseDeviceHandle Lib "EzImage.dll" (ByVal device As Byte) As Integer


    ' Special Firmware Commands
    Declare Function SendNew_DD4Command Lib "EzImage.dll" (ByVal Volume As Char, ByVal DeviceIndex As Byte, ByVal CommandCode As Byte, ByVal SubCommandCode As Byte, ByVal progressCallback As DD4Functions.DD4ProgressDelegate, ByRef Buffer As Byte) As Integer

    Declare Function FirmWareUpgrade Lib "EzImage.dll" (ByVal Volume As Char, ByVal DeviceIndex As Byte, ByVal progressCallback As DD4Functions.DD4ProgressDelegate, ByRef Buffer As Byte) As Integer

    Declare Function GetSwapDeviceMemberOffset Lib "EzImage.dll" (ByVal MemberOffset As Byte, ByVal Value As StringBuilder) As Integer

    'MergeSnapFilePoint
    Declare Function MergeSnapFilePoint Lib "EzImage.dll" (ByVal targetDriveIndex As Byte, ByVal progressCallback As CreateImageProgressDelegate, ByRef indexFilePath As String, ByVal selectedSnapIndex As Integer, ByVal Application As Byte) As Integer

    'CR4205 
    Declare Function IsThatVolumeMountedByEzMount Lib "EzImage.dll" (ByVal DriveLetter As Char, ByVal Path As StringBuilder) As Integer

    Declare Function SetLoggingOptions Lib "EzImage.dll" (ByVal LogData As Byte, ByVal LogErrors As Byte) As Integer

    Declare Function SetLogFilePath Lib "EzImage.dll" (ByVal Path As String) As Integer

    Declare Function RemoveNativeProgramFromTargetDrive Lib "EzImage.dll" () As Long

    Declare Function SetMountDriverLoging Lib "EzImage.dll" (ByVal Request As Byte) As Integer

    Declare Function MountDriverLogingSupport Lib "EzImage.dll" (ByVal Request As Byte, ByVal Path As String) As Integer

    Declare Function EreaseDD4 Lib "EzImage.dll" (ByVal Device As Byte) As Integer

    Declare Function Set_New_DeviceLayOut Lib "EzImage.dll" (ByVal Device As Byte) As Integer

#Region "Disk Duplication (i.e. RAID functionality)"
    Declare Function DuplicateDiskData Lib "EzImage.dll" (ByVal progressCallback As DiskDuplicationProgressDelegate, ByVal Source As Byte, ByVal Target As Byte, ByVal DuplicationType As Byte, ByVal Percent As Byte) As Integer

    'copy the Devices info buffer into the storage device information struct and returns the size of the buffer.
    Declare Function GetDupliDiskDevicesInfoLength Lib "EzImage.dll" (ByVal Device As Byte) As Integer

    Declare Function GetDupliDiskInformation Lib "EzImage.dll" (ByVal Device As Byte, ByRef Buffer As Byte) As Integer

    'Get the required member offset inside the duplication disk section
    Declare Function GetDupliDiskMemberOffset Lib "EzImage.dll" (ByVal Unit As Byte, ByVal MemberOffset As Byte, ByVal Value As StringBuilder) As Integer

    'get the configuration routine except RAID array settings
    Declare Function GetDupliDiskConfigurationMemberOffset Lib "EzImage.dll" (ByVal MemberOffset As Byte) As Integer

    'Get the channel information
    Declare Function GetChannelConfigurationMemberOffset Lib "EzImage.dll" (ByVal MemberOffset As Byte, ByVal Channel As Byte) As Integer

    Declare Function GetDupliDiskRaidArrayMemberOffset Lib "EzImage.dll" (ByVal MemberOffset As Byte, ByVal Channel As Byte) As Integer

    Declare Function GetUtiltyBufferMemberOffset Lib "EzImage.dll" (ByVal MemberOffset As Byte) As Integer

#End Region

#End Region


#Region "System Control"

    Declare Function GenerateDD4CommandBlock Lib "EzImage.dll" (ByVal CommandCode As Byte, ByVal SubCommandCode As Byte, ByRef UserBuffer As Byte) As Integer

    ''' <summary>
    ''' Length must not exceed either buffer, since neither buffer's size is passed.
    ''' </summary>
    Declare Function CopyBuffer Lib "EzImage.dll" (ByRef Destination As Byte, ByRef Source As Byte, ByVal Length As Integer) As Integer

    Declare Function GetRebuildInfo Lib "EzImage.dll" (ByVal DeviceIndex As Byte, ByRef Buffer As Byte) As Integer

#End Region


#Region "Utility functions"

    ' Alternate (hooray) method for rebooting the PC running EzImage.
    '
    ' ASSUMPTIONS:
    '   1. This function is only called by client programs that are running
    '       with administrative rights
    '
    Declare Function ShutdownSystem Lib "EzDupliwin.dll" Alias "SystemReboot" (Optional ByVal Timeout As Integer = 0, Optional ByVal AskUser As Boolean = False, Optional ByVal Reboot As Boolean = False) As Integer


#End Region

#End Region

    Public ReadOnly Property ErrorMessage(ByVal ErrorCode As Integer) As String
        Get
            Return CStr(0)
        End Get
    End Property

    Public ReadOnly Property ErrorOperationAbortedByUser(ByVal ErrorCode As Integer) As Boolean
        Get
            ' Only codes 18 and 19 count as a user abort. Every other value, including 0 for
            ' success, gives False.
            Return ((ErrorCode = EzImageErrorCodes.FileBackupRestore_BackupAbortedByUser) OrElse (ErrorCode = EzImageErrorCodes.FileBackupRestore_RestoreAbortedByUser))
        End Get
    End Property

End Module
