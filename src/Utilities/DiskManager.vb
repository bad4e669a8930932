' Enumerates physical disks and their volumes through a native imaging library, turns the results
' into DiskDrive records, and drives Windows command-line tools (DiskPart, DevCon, convert,
' bcdedit, regedit) through redirected standard input, standard output or temporary batch files.
' The nested EzImage class loads each disk's native record into one shared byte buffer, decodes
' its fields at offsets the library reports, and builds a PhysicalDisk whose DeviceLayout holds
' DiskVolume entries; GetDisks then copies these into the public DiskDrive and Volume shapes. A
' volume move takes two calls in order: RearrangeVolumeLayout plans the new layout and returns an
' operation, and MoveVolume then executes that operation with a progress callback. ExpandVolume
' runs DiskPart repeatedly with a shrinking size until DiskPart's output reports success.
Imports DD4.Win32
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Utilities

    ''' <summary>
    ''' All members are Shared, so the class keeps no per-instance state; the only shared mutable
    ''' data is the record buffer inside EzImage.
    ''' </summary>
    Public Class DiskManager

        ''' <summary>
        ''' Selects the DevCon switch that RunDevCon puts before its parameter; RemoveDevice also
        ''' sends RunDevCon down its batch-file path.
        ''' </summary>
        Private Enum DevConCommands
            ListClass = 0
            RemoveDevice = 1
            RescanDevices = 2
        End Enum

        ''' <summary>
        ''' Selector for the per-volume numeric queries; each value is passed unchanged to the
        ''' native volume-data exports, so the numbers must match what the library expects.
        ''' </summary>
        Private Enum VolumeDataType
            SystemID = 0
            StartLBA = 1
            OffsetLBA = 2
            LayoutWidth = 3
            Size = 4
            Position = 5
            TotalExtendedSize = 6
            TotalExtendedLayout = 7
        End Enum

        Private Enum DiskPartCommands
            ExtendVolume = 0
        End Enum

        ''' <summary>
        ''' Result of one enumeration: TotalDevices counts the filled entries, which occupy Disks
        ''' from index 0 upward; the array has nine slots, indexes 0 to 8.
        ''' </summary>
        Private Class DiskInformation
            Public TotalDevices As Integer
            Public Disks(8) As PhysicalDisk
        End Class

        ''' <summary>
        ''' One disk as decoded by BuildDiskInfoTable or BuildTempDiskInfoTable. DiskID is the disk
        ''' number from byte 2 of the native record, and DiskIndex is the enumeration position used
        ''' for every other native call.
        ''' </summary>
        Private Class PhysicalDisk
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
            Public Handle As Int64
            Public PartitionID As String
            Public ProductID As String
            Public VendorID As String
            Public SerialID As String
            ''' <summary>
            ''' Set to 4 when DriveLetter holds a letter and to 1 when it is empty.
            ''' </summary>
            Public NameStartingPosition As Byte
            Public ProductRevision(2) As Byte
            ''' <summary>
            ''' Block count from the native capacity call; TotalBytesPerDisk is this value times
            ''' 512.
            ''' </summary>
            Public MaxBlocksPerDisk As Double
            Public TotalBytesPerDisk As Double
            Public TotalVolumes As Integer
            Public Volume() As VolumeInformation
            ''' <summary>
            ''' Created together with the disk, so DiskLayout is never Nothing on a new
            ''' PhysicalDisk.
            ''' </summary>
            Public DiskLayout As New DeviceLayout
            Public ComboListIndex As Integer
            ''' <summary>
            ''' Decimal (1000-based) sizes rounded by CLng; CapacityGB is 0 for disks under
            ''' 1,000,000,000 bytes.
            ''' </summary>
            Public CapacityGB As Int64
            Public CapacityMB As Int64
            Public TotalDiskCapacity As Double
            Public TotalDiskFreeSpace As Double
            Public TotalFreeSpace As Double
            Public DiskCapacityGB As Double
            Public GUID As String
            Public DiskType As Byte
        End Class

        Private Class VolumeInformation
            Public Number As Byte
            Public DriveLetter As String
            Public SystemType As String
        End Class

        ''' <summary>
        ''' Units is the number of valid entries at the start of Volumes; the array has 27 slots,
        ''' indexes 0 to 26.
        ''' </summary>
        Private Class DeviceLayout
            Public DeviceIndex As Byte
            Public Units As Integer
            Public Volumes(26) As DiskVolume
        End Class

        Private Class DiskVolume
            Public DriveLetter As String
            Public SystemType As String
            Public CanFormat As Boolean
            Public CanDelete As Boolean
            Public CanExpand As Boolean
            Public CanMove As Boolean
            Public CanCreate As Boolean
            Public InExtendedPartition As Boolean
            Public Group As Byte
            ''' <summary>
            ''' Raw size from the native data call; TotalSizeGB and TotalSizeMB divide it by
            ''' 2,097,152 and by 2048, so a value of 2,097,152 gives 1 GB and 1024 MB.
            ''' </summary>
            Public VolumeSize As Integer
            ''' <summary>
            ''' Width in pixels, converted from the twips value the library returns.
            ''' </summary>
            Public Width As Integer
            Public StartLBA As Int64
            Public RawLayout As String
            Public TotalSizeGB As Double
            Public TotalSizeMB As Double
            Public TotalUsedGB As Double
            Public TotalFreeGB As Double
        End Class

        ''' <summary>
        ''' Member selectors passed to GetDeviceMemberOffset to find where each field sits in the
        ''' shared record buffer.
        ''' </summary>
        Private Enum DeviceInfo
            DeviceType = 0
            BusType = 1
            MediaType = 2
            BootSector = 3
            Removable = 4
            ZBackup = 5
            TotalPartitions = 6
            Handle = 7
            PartitionID = 8
            ProductID = 9
            VendorID = 10
            SerialID = 11
            ProductRevision = 12
            Capacities = 13
            ValidBootSector = 14
            Partition1 = 15
            Partition2 = 16
            Partition3 = 17
            Partition4 = 18
        End Enum

        ''' <summary>
        ''' Signature of the progress callback the native duplication export receives; the parameter
        ''' order and types must match what the native side calls.
        ''' </summary>
        Public Delegate Sub MigrateDataCallback(ByVal percent As Byte, ByVal partition As Byte, ByVal totalPartitions As Byte)
        ''' <summary>
        ''' Progress callback handed to the native partition-tools call by MoveVolume; it reports
        ''' phase, volume, percent and a counter.
        ''' </summary>
        Public Delegate Sub MoveVolumeCallback(ByVal phase As Byte, ByVal volume As Byte, ByVal percent As Byte, ByVal counter As Integer)

        ''' <summary>
        ''' Native reboot entry point. Every parameter is optional, and RebootSystem passes only
        ''' Reboot=True, which leaves a zero timeout and no user prompt.
        ''' </summary>
        Private Declare Function ShutdownSystem Lib "EzDupliwin.dll" Alias _
           "SystemReboot" (Optional ByVal Timeout As Integer = 0, Optional ByVal AskUser As Boolean = False, Optional ByVal Reboot As Boolean = False) As Integer

        Private Const FAILED_TO_EXTEND As String = "failed to extend"
        Private Const NOT_ENOUGH_SPACE As String = "not enough usable free space"
        ''' <summary>
        ''' ExpandVolume treats any DiskPart output containing this text as success, and any output
        ''' containing DISKPART_VALIDATION_ERROR as a failure that is not retried.
        ''' </summary>
        Private Const SUCCESSFULLY_EXTENDED As String = "successfully extended"
        Private Const DISKPART_VALIDATION_ERROR As String = "Please make sure the volume is valid for extending"
        ''' <summary>
        ''' RunDiskPart checks this path first and falls back to DISKPART_ALT_PATH.
        ''' </summary>
        Private Shared ReadOnly DISKPART_PATH As String = Path.Combine(Environment.SystemDirectory, "diskpart.exe")
        Private Shared ReadOnly DISKPART_ALT_PATH As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "Resource Kit" & Path.DirectorySeparatorChar & "diskpart.exe")
        ''' <summary>
        ''' Root of the system directory with its separator removed, for example C:\ becomes C:. The
        ''' layout builders compare it with a volume's letter plus a colon when they decide CanMove
        ''' and CanExpand.
        ''' </summary>
        Private Shared ReadOnly SYSTEM_VOLUME As String = Path.GetPathRoot(Environment.SystemDirectory).Replace(Path.DirectorySeparatorChar, "")
        Private Const CONVERSION_COMPLETE As String = "Conversion complete"
        Private Const DISK_MODEL_QUERY As String = "SELECT Model FROM Win32_DiskDrive WHERE Index="
        Private Const VOLUME_LABEL_QUERY As String = "SELECT VolumeName FROM Win32_LogicalDisk Where Name='{0}:'"
        Private Const DEVICE_ID As String = "\\.\PHYSICALDRIVE"

        ''' <summary>
        ''' Wraps the native imaging library. Every method is Shared, and decoding goes through
        ''' _Buffer, so a disk's record must be loaded into _Buffer immediately before the build
        ''' step that reads it. Calls from different threads must not interleave.
        ''' </summary>
        Private Class EzImage
            ''' <summary>
            ''' Divisor used by TwipsToPixels: 1500 twips become 100 pixels.
            ''' </summary>
            Private Const TWIPS_PER_PIXEL As Integer = 15
            Private Const REMOVE_ON_REBOOT As String = "Removed on reboot"
            ''' <summary>
            ''' Shared record buffer of 32,769 bytes, because the VB upper bound is 32768.
            ''' GetDiskInformation and GetTempDisk refill it, and the build methods read it.
            ''' </summary>
            Private Shared _Buffer() As Byte = New Byte(32768) {}

            ''' <summary>
            ''' Written into byte 3 of the command block that MoveVolume sends.
            ''' </summary>
            Private Enum EzImageCommands
                MoveVolume = 5
            End Enum

            ''' <summary>
            ''' P/Invoke declarations for the library's exports. The VB-facing names differ from the
            ''' EntryPoint names, so match native code by EntryPoint. Byte arrays are passed pinned,
            ''' so whatever the native side writes into them becomes visible to the caller.
            ''' </summary>
            Private Class Interop
                <DllImport("EzImage.dll", EntryPoint:="SetStorageDevicesData")> _
                Public Shared Function InitializeDiskDrives() As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="GetStorageDevicesInfoLength")> _
                Public Shared Function GetDiskInformationLength(ByVal device As Integer) As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="GetDeviceInformation")> _
                Public Shared Function GetDiskInformation(ByVal disk As Integer, ByVal buffer() As Byte) As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="GetDiskDriveLetters")> _
                Public Shared Function GetDiskDriveLetters(ByVal diskIndex As Integer, ByVal drives() As Byte) As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="GetDeviceMemberOffset")> _
                Public Shared Function GetDeviceMemberOffset(ByVal member As Integer) As Integer
                End Function

                ''' <summary>
                ''' The build methods treat the result as a block count and multiply it by 512.
                ''' </summary>
                <DllImport("EzImage.dll", EntryPoint:="Get_DeviceCapacity")> _
                Public Shared Function GetDiskCapacity(ByVal device As Byte) As Long
                End Function

                ''' <summary>
                ''' Prepares the layout of one disk and returns its unit count, which bounds the
                ''' GetVolumeInfo loop in BuildDiskLayout.
                ''' </summary>
                <DllImport("EzImage.dll", EntryPoint:="SetDeviceLayOut")> _
                Public Shared Function SetDiskLayout(ByVal device As Byte) As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="GetVolumesDataInfo")> _
                Public Shared Function GetVolumeInfo(ByVal device As Byte, ByVal volumeIndex As Byte, ByVal layoutBuffer() As Byte) As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="DuplicateDiskData")> _
                Public Shared Function DuplicateDiskData(ByVal callback As MigrateDataCallback, ByVal source As Byte, ByVal destination As Byte, ByVal duplicationType As Byte, ByVal copyPercent As Byte) As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="CloseAllHandles")> _
                Public Shared Function CloseAllHandles() As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="CloseAllSignaturesHandles")> _
                Public Shared Function CloseAllSignatureHandles() As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="DisMountDevice")> _
                Public Shared Function DismountDevice(ByVal device As Byte) As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="GetDiskVolumeData")> _
                Public Shared Function GetDiskVolumeData(ByVal device As Byte, ByVal volumeIndex As Byte, ByVal dataType As VolumeDataType) As Integer
                End Function

                ''' <summary>
                ''' The Get_-prefixed exports are the ones used wherever the code works on the
                ''' layout planned by RearrangeVolumeLayout instead of the disk's current layout.
                ''' </summary>
                <DllImport("EzImage.dll", EntryPoint:="Get_VolumesDataInfo")> _
                Public Shared Function GetIntermediateVolumeInfo(ByVal device As Byte, ByVal volumeIndex As Byte, ByVal buffer() As Byte) As Long
                End Function

                <DllImport("EzImage.dll", EntryPoint:="GetExtraSizeValue")> _
                Public Shared Function GetVolumeSizeFromPercent(ByVal device As Byte, ByVal volumeIndex As Byte, ByVal percent As Byte) As Long
                End Function

                <DllImport("EzImage.dll", EntryPoint:="Get_ExtraSizeValue")> _
                Public Shared Function GetVolumeSizeFromPercentForTempDisk(ByVal device As Byte, ByVal volumeIndex As Byte, ByVal percent As Byte) As Long
                End Function

                <DllImport("EzImage.dll", EntryPoint:="MovePartition_LayOut")> _
                Public Shared Function RearrangeVolumeLayout(ByVal device As Byte, ByVal sourceVolumeID As Byte, ByVal targetVolumeID As Byte, ByVal dropPosition As Byte) As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="Get_DiskVolumeData")> _
                Public Shared Function GetIntermediateDiskVolumeData(ByVal device As Byte, ByVal volumeIndex As Byte, ByVal dataType As VolumeDataType) As Integer
                End Function

                ''' <summary>
                ''' Index of the volume produced by the last rearrangement; RearrangeVolumeLayout
                ''' stores it as operation.Volume.
                ''' </summary>
                <DllImport("EzImage.dll", EntryPoint:="Get_NewVolumeIndex")> _
                Public Shared Function GetTempVolumeIndex() As Byte
                End Function

                <DllImport("EzImage.dll", EntryPoint:="Partition_Tools")> _
                Public Shared Function RunPartitionTools(ByVal commandBuffer() As Byte, ByVal callback As MoveVolumeCallback, ByVal buffer() As Byte) As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="GetEzImageComponentsVerstion")> _
                Public Shared Function GetEzImageVersions(ByVal buffer() As Byte) As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="CancelBackup_Restore")> _
                Public Shared Function CancelCurrentOperation() As Integer
                End Function

                <DllImport("EzImage.dll", EntryPoint:="DumpDebugData")> _
                Public Shared Function GetDebugBuffer(ByVal buffer() As Byte, ByVal bufferSize As UInteger) As Integer
                End Function

                ''' <summary>
                ''' The path is marshalled as an ANSI string.
                ''' </summary>
                <DllImport("EzImage.dll", EntryPoint:="SimulateUserData")> _
                Public Shared Function EnableDiskSimulation(<MarshalAs(UnmanagedType.LPStr)> ByVal debugBufferFile As String, ByVal enabled As Byte) As Integer
                End Function
            End Class

            ''' <summary>
            ''' Enumerates every disk. The native initializer returns the device count; then, for
            ''' each zero-based position, the record is loaded into _Buffer and decoded at once by
            ''' BuildDiskInfoTable, before the next load overwrites it. A count of 0 skips the loop
            ''' and returns an empty DiskInformation.
            ''' </summary>
            Public Shared Function GetDiskInformation() As DiskInformation
                Dim diskInfo As New DiskInformation
                ' The native initializer must run first; the positions passed to the per-device
                ' calls below range from 0 to this count minus 1.
                diskInfo.TotalDevices = Interop.InitializeDiskDrives()
                Dim diskNumber As Integer
                Dim infoLength As Integer

                For device As Integer = 1 To diskInfo.TotalDevices
                    infoLength = Interop.GetDiskInformationLength(device - 1)
                    Interop.GetDiskInformation(device - 1, _Buffer)
                    ' Byte 2 of the record is the disk number. DiskID keeps it and is passed as
                    ' the drive-letter lookup index, while DiskIndex keeps the loop position.
                    diskNumber = _Buffer(2)
                    diskInfo.Disks(device - 1) = New PhysicalDisk
                    diskInfo.Disks(device - 1).DiskID = CByte(diskNumber)
                    diskInfo.Disks(device - 1).DiskIndex = CByte(device - 1)
                    BuildDiskInfoTable(diskInfo, diskNumber, CByte(device - 1))
                Next

                Return diskInfo
            End Function

            ''' <summary>
            ''' Re-enumerates every disk on each call and returns one entry. An index at or beyond
            ''' the count but within the nine slots gives Nothing; an index beyond the slots throws.
            ''' </summary>
            Public Shared Function GetDiskInformation(ByVal diskIndex As Integer) As PhysicalDisk
                Dim diskInfo As DiskInformation = GetDiskInformation()
                Return diskInfo.Disks(diskIndex)
            End Function

            ''' <summary>
            ''' Forwards to the native duplication call with the duplication-type and copy-percent
            ''' arguments both set to 0.
            ''' </summary>
            Public Shared Function MigrateDisk(ByVal source As Byte, ByVal destination As Byte, ByVal callback As MigrateDataCallback) As Integer
                Return Interop.DuplicateDiskData(callback, source, destination, 0, 0)
            End Function

            Public Shared Function RemoveDisk(ByVal diskIndex As Byte, ByVal diskGUID As String) As Boolean
                Interop.CloseAllHandles()
                Interop.CloseAllSignatureHandles()
                Return False
            End Function

            ''' <summary>
            ''' isTempDisk chooses the export: True reads from the rearranged layout and False reads
            ''' from the current one.
            ''' </summary>
            Public Shared Function GetVolumeSizeFromPercent(ByVal diskIndex As Byte, ByVal volumeIndex As Byte, ByVal percent As Byte, ByVal isTempDisk As Boolean) As Long
                If isTempDisk Then
                    Return Interop.GetVolumeSizeFromPercentForTempDisk(diskIndex, volumeIndex, percent)
                End If
                Return Interop.GetVolumeSizeFromPercent(diskIndex, volumeIndex, percent)
            End Function

            ''' <summary>
            ''' First half of a volume move. The native call plans moving sourceVolumeID relative to
            ''' targetVolumeID at the drop position given by percent, and returns the new unit
            ''' count. The operation records the new volume's index, its start LBA from the
            ''' intermediate data, the device, the source partition and the MoveVolume command code.
            ''' disk is replaced with a PhysicalDisk rebuilt from the planned layout before
            ''' MoveVolume runs.
            ''' </summary>
            Public Shared Function RearrangeVolumeLayout(ByVal diskIndex As Byte, ByVal sourceVolumeID As Byte, ByVal targetVolumeID As Byte, ByVal percent As Byte, ByRef disk As PhysicalDisk) As MoveVolumeOperation
                Dim operation As New MoveVolumeOperation
                Dim units As Integer = Interop.RearrangeVolumeLayout(diskIndex, sourceVolumeID, targetVolumeID, percent)
                operation.Volume = Interop.GetTempVolumeIndex()
                operation.Application = 1
                operation.Device = diskIndex
                operation.Partition = sourceVolumeID
                operation.CommandCode = CByte(EzImageCommands.MoveVolume)
                ' Must follow GetTempVolumeIndex, because it reads data for the volume index just
                ' stored.
                operation.NewLBALocation = Interop.GetIntermediateDiskVolumeData(diskIndex, operation.Volume, VolumeDataType.StartLBA)
                ' The unit count returned by the rearrangement bounds the rebuilt layout's volume
                ' loop.
                disk = GetTempDisk(diskIndex, units)
                Return operation
            End Function

            ''' <summary>
            ''' Second half of a move: packs the operation built by RearrangeVolumeLayout into the
            ''' command bytes the native tool reads and returns the native result, with progress
            ''' arriving through callback.
            ''' </summary>
            Public Shared Function MoveVolume(ByVal operation As MoveVolumeOperation, ByVal callback As MoveVolumeCallback) As Integer
                ' Scratch output buffer of 1025 bytes for the native call.
                Dim buffer(1024) As Byte
                ' Command block of 33 bytes. Only bytes 0 to 5 are assigned, byte 4 explicitly to
                ' 0; the rest keep their default of 0.
                Dim commandBuffer(32) As Byte
                commandBuffer(0) = operation.Volume
                commandBuffer(1) = operation.Device
                commandBuffer(2) = operation.Partition
                commandBuffer(3) = operation.CommandCode
                commandBuffer(4) = 0
                commandBuffer(5) = operation.Application
                Return Interop.RunPartitionTools(commandBuffer, callback, buffer)
            End Function

            ''' <summary>
            ''' Returns a 51-byte array filled by the native version query; the caller decodes its
            ''' contents.
            ''' </summary>
            Public Shared Function GetVersionBuffer() As Byte()
                Dim buffer(50) As Byte
                Interop.GetEzImageVersions(buffer)
                Return buffer
            End Function

            Public Shared Sub CancelCurrentOperation()
                Interop.CancelCurrentOperation()
            End Sub

            ''' <summary>
            ''' Grows the buffer until the native call returns 0 or less, using each positive return
            ''' as the next size. The buffer starts at 1024 bytes; a return of 4096 reallocates 4096
            ''' bytes, and a following return of 0 ends the loop with that 4096-byte buffer.
            ''' </summary>
            Public Shared Function GetDebugBuffer() As Byte()
                Dim buffer() As Byte
                Dim requiredSize As Integer = 1024
                Do While requiredSize > 0
                    ReDim buffer(requiredSize - 1)
                    requiredSize = Interop.GetDebugBuffer(buffer, Convert.ToUInt32(buffer.Length))
                Loop
                Return buffer
            End Function

            Public Shared Sub EnableDiskSimulation(ByVal debugBufferFile As String)
                ' Passes the file path along with a fixed flag byte.
                Interop.EnableDiskSimulation(debugBufferFile, 165)
            End Sub

            ''' <summary>
            ''' Builds a PhysicalDisk for the rearranged layout of one disk. It reloads that disk's
            ''' record into _Buffer and decodes it with the temp build methods, which take the
            ''' layout from the intermediate exports and the given unit count. The result sits in a
            ''' throwaway DiskInformation at slot diskIndex, so diskIndex must be 0 to 8.
            ''' </summary>
            Private Shared Function GetTempDisk(ByVal diskIndex As Integer, ByVal units As Integer) As PhysicalDisk
                Dim diskNumber As Integer
                Dim tempInfo As New DiskInformation
                tempInfo.Disks(diskIndex) = New PhysicalDisk
                tempInfo.Disks(diskIndex).DiskLayout.Units = units
                Dim infoLength As Integer = Interop.GetDiskInformationLength(diskIndex)
                Interop.GetDiskInformation(diskIndex, _Buffer)
                diskNumber = _Buffer(2)
                tempInfo.Disks(diskIndex) = New PhysicalDisk
                tempInfo.Disks(diskIndex).DiskID = CByte(diskNumber)
                tempInfo.Disks(diskIndex).DiskIndex = CByte(diskIndex)
                BuildTempDiskInfoTable(tempInfo, diskNumber, CByte(diskIndex), units)
                Return tempInfo.Disks(diskIndex)
            End Function

            ''' <summary>
            ''' Decodes the record currently in _Buffer into diskInfo.Disks(device), which the
            ''' caller must already have created. index is the disk number, used only for the
            ''' drive-letter query; device is the enumeration position, used as the slot and for
            ''' every other native call. Most fields sit at GetDeviceMemberOffset minus 4, while
            ''' bytes 3, 6 and 7 are read at fixed positions.
            ''' </summary>
            Private Shared Sub BuildDiskInfoTable(ByRef diskInfo As DiskInformation, ByVal index As Integer, ByVal device As Byte)
                Dim driveLetters(32) As Byte
                ' DiskType is read at its reported offset minus 4; GetDisks reports 0 as Basic.
                diskInfo.Disks(device).DiskType = _Buffer(Interop.GetDeviceMemberOffset(DeviceInfo.DeviceType) - 4)
                ' Byte 3 is the bus code; its name is later appended to ProductID.
                diskInfo.Disks(device).BusType = GetBusTypeString(_Buffer(3))
                Interop.GetDiskDriveLetters(index, driveLetters)
                Dim offset As Integer

                ' Only the first letter in the returned list is kept. A 0 there leaves DriveLetter
                ' as Nothing, which VB's = operator treats as equal to String.Empty in the check
                ' below.
                If driveLetters(0) <> 0 Then
                    diskInfo.Disks(device).DriveLetter &= Convert.ToChar(driveLetters(0)) & ":"
                End If

                If diskInfo.Disks(device).DriveLetter = String.Empty Then
                    diskInfo.Disks(device).NameStartingPosition = 1
                Else
                    diskInfo.Disks(device).NameStartingPosition = 4
                End If

                diskInfo.Disks(device).TotalPartitions = _Buffer(Interop.GetDeviceMemberOffset(DeviceInfo.TotalPartitions) - 4)

                offset = Interop.GetDeviceMemberOffset(DeviceInfo.PartitionID) - 4
                ' Prints four bytes from the highest address to the lowest without zero padding:
                ' bytes 0A 01 00 FF, from offset upward, give FF01A.
                diskInfo.Disks(device).PartitionID = Hex(_Buffer(offset + 3)) & Hex(_Buffer(offset + 2)) & Hex(_Buffer(offset + 1)) & Hex(_Buffer(offset))

                offset = Interop.GetDeviceMemberOffset(DeviceInfo.ProductID) - 4
                ' Reads up to 40 bytes and skips zero bytes instead of stopping at the first one.
                For productIndex As Integer = 1 To 40
                    If _Buffer(offset + productIndex - 1) <> 0 Then
                        diskInfo.Disks(device).ProductID &= Convert.ToChar(_Buffer(offset + productIndex - 1))
                    End If
                Next
                ' Appending "" turns a Nothing ProductID into an empty string before TrimEnd.
                ' Trailing spaces are then cut and the bus name is added, so an empty bus name
                ' leaves a trailing space.
                diskInfo.Disks(device).ProductID = (diskInfo.Disks(device).ProductID & "").TrimEnd(" ".ToCharArray) & " " & diskInfo.Disks(device).BusType

                offset = Interop.GetDeviceMemberOffset(DeviceInfo.VendorID) - 4
                For vendorIndex As Integer = 1 To 40
                    If _Buffer(offset + vendorIndex - 1) <> 0 Then
                        diskInfo.Disks(device).VendorID &= Convert.ToChar(_Buffer(offset + vendorIndex - 1))
                    End If
                Next

                diskInfo.Disks(device).MaxBlocksPerDisk = Interop.GetDiskCapacity(device)
                ' For 976,773,168 blocks this gives 500,107,862,016 bytes.
                diskInfo.Disks(device).TotalBytesPerDisk = diskInfo.Disks(device).MaxBlocksPerDisk * 512

                ' Sizes use decimal units. The example above gives 500.1, so CapacityGB is 500 and
                ' CapacityMB is 500,108. A disk of 1,000,000 blocks has 512,000,000 bytes, under 1
                ' GB, so CapacityGB is 0 and CapacityMB is 512.
                If diskInfo.Disks(device).TotalBytesPerDisk / 1000 / 1000 / 1000 < 1 Then
                    diskInfo.Disks(device).CapacityGB = 0
                Else
                    diskInfo.Disks(device).CapacityGB = CLng(diskInfo.Disks(device).TotalBytesPerDisk / 1000 / 1000 / 1000)
                End If
                diskInfo.Disks(device).CapacityMB = CLng(diskInfo.Disks(device).TotalBytesPerDisk / 1000 / 1000)

                offset = Interop.GetDeviceMemberOffset(DeviceInfo.SerialID) - 4
                ' The serial number is read from up to 20 bytes, with zero bytes skipped.
                For serialIndex As Integer = 1 To 20
                    If _Buffer(offset + serialIndex - 1) <> 0 Then
                        diskInfo.Disks(device).SerialID &= Convert.ToChar(_Buffer(offset + serialIndex - 1))
                    End If
                Next

                ' An empty vendor becomes a single space, so VendorID is never empty after this
                ' step.
                If diskInfo.Disks(device).VendorID = String.Empty Then
                    diskInfo.Disks(device).VendorID = " "
                End If

                ' The label uses GB when CapacityGB is nonzero and MB otherwise, for example
                ' "Model ATA (500 GB)" or "Model USB (512 MB)".
                If diskInfo.Disks(device).CapacityGB <> 0 Then
                    diskInfo.Disks(device).ProductID &= " (" & diskInfo.Disks(device).CapacityGB & " GB)"
                Else
                    diskInfo.Disks(device).ProductID &= " (" & diskInfo.Disks(device).CapacityMB & " MB)"
                End If

                offset = Interop.GetDeviceMemberOffset(DeviceInfo.BootSector) - 4
                ' Only the value 1 marks the boot sector valid; any other value, including 0,
                ' clears the flag.
                If _Buffer(offset) = 1 Then
                    diskInfo.Disks(device).IsBootSectorValid = True
                Else
                    diskInfo.Disks(device).IsBootSectorValid = False
                End If

                ' Fixed bytes 6 and 7 hold the removable and backup flags. Only the value 1 sets
                ' them, and they are never cleared here, so a new PhysicalDisk keeps its False
                ' defaults.
                If _Buffer(6) = 1 Then
                    diskInfo.Disks(device).IsRemovable = True
                End If

                If _Buffer(7) = 1 Then
                    diskInfo.Disks(device).IsZBackup = True
                End If

                ' The layout is built last, from native calls rather than from _Buffer.
                BuildDiskLayout(diskInfo, device)
            End Sub

            ''' <summary>
            ''' Uses the same decoding as BuildDiskInfoTable with two differences: DiskType is not
            ''' read, and the layout comes from BuildTempDiskLayout with the unit count from the
            ''' rearrangement. A change to field decoding belongs in both methods so the two views
            ''' stay alike.
            ''' </summary>
            Private Shared Sub BuildTempDiskInfoTable(ByRef diskInfo As DiskInformation, ByVal index As Integer, ByVal device As Byte, ByVal units As Integer)
                Dim driveLetters(32) As Byte
                diskInfo.Disks(device).BusType = GetBusTypeString(_Buffer(3))
                Interop.GetDiskDriveLetters(index, driveLetters)
                Dim offset As Integer

                If driveLetters(0) <> 0 Then
                    diskInfo.Disks(device).DriveLetter &= Convert.ToChar(driveLetters(0)) & ":"
                End If

                If diskInfo.Disks(device).DriveLetter = String.Empty Then
                    diskInfo.Disks(device).NameStartingPosition = 1
                Else
                    diskInfo.Disks(device).NameStartingPosition = 4
                End If

                diskInfo.Disks(device).TotalPartitions = _Buffer(Interop.GetDeviceMemberOffset(DeviceInfo.TotalPartitions) - 4)

                offset = Interop.GetDeviceMemberOffset(DeviceInfo.PartitionID) - 4
                diskInfo.Disks(device).PartitionID = Hex(_Buffer(offset + 3)) & Hex(_Buffer(offset + 2)) & Hex(_Buffer(offset + 1)) & Hex(_Buffer(offset))

                offset = Interop.GetDeviceMemberOffset(DeviceInfo.ProductID) - 4
                For productIndex As Integer = 1 To 40
                    If _Buffer(offset + productIndex - 1) <> 0 Then
                        diskInfo.Disks(device).ProductID &= Convert.ToChar(_Buffer(offset + productIndex - 1))
                    End If
                Next
                diskInfo.Disks(device).ProductID = (diskInfo.Disks(device).ProductID & "").TrimEnd(" ".ToCharArray) & " " & diskInfo.Disks(device).BusType

                offset = Interop.GetDeviceMemberOffset(DeviceInfo.VendorID) - 4
                For vendorIndex As Integer = 1 To 40
                    If _Buffer(offset + vendorIndex - 1) <> 0 Then
                        diskInfo.Disks(device).VendorID &= Convert.ToChar(_Buffer(offset + vendorIndex - 1))
                    End If
                Next

                diskInfo.Disks(device).MaxBlocksPerDisk = Interop.GetDiskCapacity(device)
                diskInfo.Disks(device).TotalBytesPerDisk = diskInfo.Disks(device).MaxBlocksPerDisk * 512

                If diskInfo.Disks(device).TotalBytesPerDisk / 1000 / 1000 / 1000 < 1 Then
                    diskInfo.Disks(device).CapacityGB = 0
                Else
                    diskInfo.Disks(device).CapacityGB = CLng(diskInfo.Disks(device).TotalBytesPerDisk / 1000 / 1000 / 1000)
                End If
                diskInfo.Disks(device).CapacityMB = CLng(diskInfo.Disks(device).TotalBytesPerDisk / 1000 / 1000)

                offset = Interop.GetDeviceMemberOffset(DeviceInfo.SerialID) - 4
                For serialIndex As Integer = 1 To 20
                    If _Buffer(offset + serialIndex - 1) <> 0 Then
                        diskInfo.Disks(device).SerialID &= Convert.ToChar(_Buffer(offset + serialIndex - 1))
                    End If
                Next

                If diskInfo.Disks(device).VendorID = String.Empty Then
                    diskInfo.Disks(device).VendorID = " "
                End If

                If diskInfo.Disks(device).CapacityGB <> 0 Then
                    diskInfo.Disks(device).ProductID &= " (" & diskInfo.Disks(device).CapacityGB & " GB)"
                Else
                    diskInfo.Disks(device).ProductID &= " (" & diskInfo.Disks(device).CapacityMB & " MB)"
                End If

                offset = Interop.GetDeviceMemberOffset(DeviceInfo.BootSector) - 4
                If _Buffer(offset) = 1 Then
                    diskInfo.Disks(device).IsBootSectorValid = True
                Else
                    diskInfo.Disks(device).IsBootSectorValid = False
                End If

                If _Buffer(6) = 1 Then
                    diskInfo.Disks(device).IsRemovable = True
                End If

                If _Buffer(7) = 1 Then
                    diskInfo.Disks(device).IsZBackup = True
                End If

                BuildTempDiskLayout(diskInfo, device, units)
            End Sub

            ''' <summary>
            ''' Maps the record's bus code to a short name. 0 and any unlisted code give an empty
            ''' string, which ProductID then carries as a trailing space.
            ''' </summary>
            Private Shared Function GetBusTypeString(ByVal busType As Byte) As String
                Select Case busType
                    Case 0
                        Return String.Empty
                    Case 1
                        Return "SCSI"
                    Case 2
                        Return "ATAPI"
                    Case 3
                        Return "ATA"
                    Case 4
                        Return "IEEE 1394"
                    Case 5
                        Return "SSA"
                    Case 6
                        Return "FIBER"
                    Case 7
                        Return "USB"
                    Case 8
                        Return "RAID"
                    Case Else
                        Return String.Empty
                End Select
            End Function

            ''' <summary>
            ''' Queries free space for a drive path through the Win32 wrapper and stores the total,
            ''' free and caller-available byte counts on the disk entry. DiskCapacityGB here is
            ''' 1024-based, unlike the 1000-based CapacityGB, so 1,073,741,824 bytes give 1.0. The
            ''' return value is always 0.
            ''' </summary>
            Private Shared Function GetFreeBytesOnDisk(ByRef diskInfo As DiskInformation, ByVal disk As Integer, ByVal drive As String) As Long
                Dim freeBytesAvailable As ULong
                Dim totalBytes As ULong
                Dim totalFreeBytes As ULong
                Win32.Windows.GetDiskFreeSpace(drive, freeBytesAvailable, totalBytes, totalFreeBytes)
                diskInfo.Disks(disk).TotalDiskFreeSpace = totalFreeBytes
                diskInfo.Disks(disk).TotalDiskCapacity = totalBytes
                diskInfo.Disks(disk).DiskCapacityGB = totalBytes / 1024 / 1024 / 1024
                diskInfo.Disks(disk).TotalFreeSpace = freeBytesAvailable
                Return 0
            End Function

            ''' <summary>
            ''' The native layout call returns the unit count and must run before the per-volume
            ''' queries that the loop makes. Each pass fills layoutBuffer for one zero-based volume:
            ''' byte 0 is the drive-letter character, byte 1 is the system type code, and bytes 5, 6
            ''' and 7 are flags where only 1 counts. The count must not exceed 27, the size of
            ''' Volumes.
            ''' </summary>
            Private Shared Sub BuildDiskLayout(ByRef diskInfo As DiskInformation, ByVal device As Byte)
                Dim layoutBuffer(512) As Byte
                diskInfo.Disks(device).DiskLayout.Units = Interop.SetDiskLayout(device)
                Dim volumeData As DiskVolume

                For volumeIndex As Integer = 1 To diskInfo.Disks(device).DiskLayout.Units
                    Interop.GetVolumeInfo(device, CByte(volumeIndex - 1), layoutBuffer)
                    volumeData = New DiskVolume

                    ' A zero first byte means the volume has no letter. The field is then set to
                    ' empty explicitly, unlike PhysicalDisk.DriveLetter, which stays Nothing.
                    If layoutBuffer(0) <> 0 Then
                        volumeData.DriveLetter = Convert.ToChar(layoutBuffer(0))
                    Else
                        volumeData.DriveLetter = String.Empty
                    End If

                    volumeData.SystemType = GetSystemTypeString(layoutBuffer(1))
                    volumeData.VolumeSize = Interop.GetDiskVolumeData(device, CByte(volumeIndex - 1), VolumeDataType.Size)
                    volumeData.StartLBA = Interop.GetDiskVolumeData(device, CByte(volumeIndex - 1), VolumeDataType.StartLBA)
                    ' The size is divided by 2048 for MB and by 2,097,152 for GB; for example,
                    ' 41,943,040 gives 20 GB and 20,480 MB.
                    volumeData.TotalSizeGB = volumeData.VolumeSize / 1024 / 1024 / 2
                    volumeData.TotalSizeMB = volumeData.VolumeSize / 1024 / 2

                    ' A volume whose letter plus colon equals SYSTEM_VOLUME never gets CanMove or
                    ' CanExpand. A volume without a letter compares as ":" and is therefore not
                    ' excluded by this test.
                    If layoutBuffer(6) = 1 AndAlso Not (volumeData.DriveLetter & ":").Equals(SYSTEM_VOLUME) Then
                        volumeData.CanMove = True
                    End If

                    ' Only the value 1 marks a volume as inside an extended partition; this flag
                    ' does not depend on the system volume.
                    If layoutBuffer(7) = 1 Then
                        volumeData.InExtendedPartition = True
                    End If

                    If layoutBuffer(5) = 1 AndAlso Not (volumeData.DriveLetter & ":").Equals(SYSTEM_VOLUME) Then
                        volumeData.CanExpand = True
                    End If

                    ' The twips value from the native call is divided by 15 and rounded.
                    volumeData.Width = TwipsToPixels(Interop.GetDiskVolumeData(device, CByte(volumeIndex - 1), VolumeDataType.LayoutWidth))
                    diskInfo.Disks(device).DiskLayout.Volumes(volumeIndex - 1) = volumeData
                Next
            End Sub

            ''' <summary>
            ''' Mirrors BuildDiskLayout for the rearranged layout. The unit count is passed in
            ''' instead of queried, and every read goes through the Get_-prefixed exports, so the
            ''' volumes reflect their planned positions.
            ''' </summary>
            Private Shared Sub BuildTempDiskLayout(ByRef diskInfo As DiskInformation, ByVal device As Byte, ByVal units As Integer)
                Dim layoutBuffer(512) As Byte
                diskInfo.Disks(device).DiskLayout.Units = units
                Dim volumeData As DiskVolume

                For volumeIndex As Integer = 1 To diskInfo.Disks(device).DiskLayout.Units
                    Interop.GetIntermediateVolumeInfo(device, CByte(volumeIndex - 1), layoutBuffer)
                    volumeData = New DiskVolume

                    If layoutBuffer(0) <> 0 Then
                        volumeData.DriveLetter = Convert.ToChar(layoutBuffer(0))
                    Else
                        volumeData.DriveLetter = String.Empty
                    End If

                    volumeData.SystemType = GetSystemTypeString(layoutBuffer(1))
                    volumeData.VolumeSize = Interop.GetIntermediateDiskVolumeData(device, CByte(volumeIndex - 1), VolumeDataType.Size)
                    volumeData.StartLBA = Interop.GetIntermediateDiskVolumeData(device, CByte(volumeIndex - 1), VolumeDataType.StartLBA)
                    volumeData.TotalSizeGB = volumeData.VolumeSize / 1024 / 1024 / 2
                    volumeData.TotalSizeMB = volumeData.VolumeSize / 1024 / 2

                    If layoutBuffer(6) = 1 AndAlso Not (volumeData.DriveLetter & ":").Equals(SYSTEM_VOLUME) Then
                        volumeData.CanMove = True
                    End If

                    If layoutBuffer(7) = 1 Then
                        volumeData.InExtendedPartition = True
                    End If

                    If layoutBuffer(5) = 1 AndAlso Not (volumeData.DriveLetter & ":").Equals(SYSTEM_VOLUME) Then
                        volumeData.CanExpand = True
                    End If

                    volumeData.Width = TwipsToPixels(Interop.GetIntermediateDiskVolumeData(device, CByte(volumeIndex - 1), VolumeDataType.LayoutWidth))
                    diskInfo.Disks(device).DiskLayout.Volumes(volumeIndex - 1) = volumeData
                Next
            End Sub

            ''' <summary>
            ''' Maps the partition type byte from layoutBuffer(1) to a file-system name. Several
            ''' codes share a name, and every unlisted code gives "Unknown", which GetDisks treats
            ''' as not convertible.
            ''' </summary>
            Private Shared Function GetSystemTypeString(ByVal systemType As Byte) As String
                Select Case systemType
                    Case 1
                        Return "FAT12"
                    Case 4
                        Return "FAT16"
                    Case 6
                        Return "FAT16"
                    Case 14
                        Return "FAT16"
                    Case 7
                        Return "NTFS"
                    Case 11
                        Return "FAT32"
                    Case 12
                        Return "FAT32"
                    Case 219
                        Return "FAT32"
                    Case 222
                        Return "FAT32"
                    Case 32
                        Return "Unallocated"
                    Case Else
                        Return "Unknown"
                End Select
            End Function

            Private Shared Sub GetDiskGUIDs(ByRef diskInfo As DiskInformation)
                Dim reader As StreamReader
                Dim diskCounter As Integer = 0
                reader = RunDevCon(DevConCommands.ListClass, "DiskDrive")
                reader.ReadLine()

                Do While Not reader.EndOfStream
                    Dim line As String
                    Dim deviceId As String = "@"
                    line = reader.ReadLine()

                    For charIndex As Integer = 1 To line.Length
                        If Mid(line, charIndex, 1) = ":" Then
                            Exit For
                        End If
                        ' "^" is cmd's escape character for "&", which matters when an id is
                        ' written into a batch line, as RunDevCon does for removals.
                        If Mid(line, charIndex, 1) = "&" Then
                            deviceId &= "^"
                        End If
                        deviceId &= Mid(line, charIndex, 1)
                    Next

                    diskInfo.Disks(diskCounter).GUID = deviceId.Trim()
                    diskCounter += 1
                Loop
                reader.Close()
            End Sub

            ''' <summary>
            ''' Divides by 15 and rounds to the nearest integer, so 22 twips (1.47) become 1 pixel
            ''' and 23 twips (1.53) become 2.
            ''' </summary>
            Private Shared Function TwipsToPixels(ByVal twips As Integer) As Integer
                Return CInt(twips / TWIPS_PER_PIXEL)
            End Function
        End Class

        ''' <summary>
        ''' Enumerates disks through EzImage and maps each PhysicalDisk and its DiskVolume entries
        ''' onto a DiskDrive and its Volumes array. It adds two rules that depend on the running
        ''' system: whether a volume holds the system directory, and whether it may be converted.
        ''' When no disk is found the result is an empty array, never Nothing.
        ''' </summary>
        Public Shared Function GetDisks() As DiskDrive()
            Dim diskInfo As DiskInformation = EzImage.GetDiskInformation()
            Dim disks As ArrayList = New ArrayList
            Dim currentDisk As PhysicalDisk
            Dim drive As DiskDrive

            For index As Integer = 0 To diskInfo.TotalDevices - 1
                drive = New DiskDrive
                currentDisk = diskInfo.Disks(index)
                drive.DiskID = currentDisk.DiskID
                drive.DiskIndex = currentDisk.DiskIndex

                ' DiskType 0 is reported as Basic and every other value as Dynamic.
                If currentDisk.DiskType = 0 Then
                    drive.DiskType = "Basic"
                Else
                    drive.DiskType = "Dynamic"
                End If

                drive.Model = currentDisk.ProductID
                drive.GUID = currentDisk.GUID
                ' Sizes the array to the layout's unit count; a count of 0 gives ReDim(-1), an
                ' empty array.
                ReDim drive.Volumes(currentDisk.DiskLayout.Units - 1)
                Dim volumeData As DiskVolume

                For volumeIndex As Integer = 0 To currentDisk.DiskLayout.Units - 1
                    volumeData = currentDisk.DiskLayout.Volumes(volumeIndex)
                    drive.Volumes(volumeIndex).CanCreate = volumeData.CanCreate
                    drive.Volumes(volumeIndex).CanDelete = volumeData.CanDelete
                    ' Expansion also requires a drive letter, because ExpandVolume selects volumes
                    ' by letter.
                    drive.Volumes(volumeIndex).CanExpand = volumeData.CanExpand AndAlso volumeData.DriveLetter <> String.Empty
                    drive.Volumes(volumeIndex).CanFormat = volumeData.CanFormat
                    drive.Volumes(volumeIndex).CanMove = volumeData.CanMove
                    drive.Volumes(volumeIndex).DriveLetter = volumeData.DriveLetter
                    drive.Volumes(volumeIndex).Format = volumeData.SystemType
                    drive.Volumes(volumeIndex).FreeSpaceGB = volumeData.TotalFreeGB
                    drive.Volumes(volumeIndex).InExtendedPartition = volumeData.InExtendedPartition
                    ' True when the system directory path contains the letter plus a colon, for
                    ' example C: in C:\Windows\System32. A volume without a letter is never the
                    ' system volume.
                    drive.Volumes(volumeIndex).IsSystemVolume = ((volumeData.DriveLetter <> String.Empty) AndAlso _
                            (Environment.SystemDirectory.Contains(volumeData.DriveLetter & ":")))
                    drive.Volumes(volumeIndex).SizeGB = volumeData.TotalSizeGB
                    drive.Volumes(volumeIndex).SizeMB = volumeData.TotalSizeMB
                    drive.Volumes(volumeIndex).UsedSpaceGB = volumeData.TotalUsedGB
                    drive.Volumes(volumeIndex).VolumeID = volumeIndex
                    drive.Volumes(volumeIndex).Width = volumeData.Width

                    With drive.Volumes(volumeIndex)
                        ' A volume is convertible only when its file system is one of the three
                        ' FAT names, the OS is not Windows 2000, it is not the system volume, and
                        ' it has a letter.
                        .CanConvert = ((volumeData.SystemType.Equals("FAT12") OrElse volumeData.SystemType.Equals("FAT16") OrElse volumeData.SystemType.Equals("FAT32")) AndAlso _
                                       (Win32.Windows.GetVersion() <> WindowsVersions.v2000 AndAlso Not drive.Volumes(volumeIndex).IsSystemVolume AndAlso volumeData.DriveLetter <> String.Empty))
                    End With
                Next
                disks.Add(drive)
            Next

            If disks.Count > 0 Then
                ' ReDim on the function name sizes the return value directly, and the ArrayList is
                ' then copied into it.
                ReDim GetDisks(disks.Count - 1)
                disks.CopyTo(GetDisks, 0)
            Else
                ReDim GetDisks(-1)
            End If
        End Function

        ''' <summary>
        ''' Returns Nothing if enumeration throws, because Exit Function leaves the default return
        ''' value. An index outside the returned array throws instead.
        ''' </summary>
        Public Shared Function GetDisk(ByVal diskIndex As Integer) As DiskDrive
            Dim disks() As DiskDrive
            Try
                disks = GetDisks()
            Catch ex As Exception
                Exit Function
            End Try
            Return disks(diskIndex)
        End Function

        ''' <summary>
        ''' Returns True as soon as one volume is flagged; a disk with no volumes gives False.
        ''' </summary>
        Public Shared Function ContainsSystemVolume(ByVal disk As DiskDrive) As Boolean
            For volumeIndex As Integer = 0 To disk.Volumes.Length - 1
                If disk.Volumes(volumeIndex).IsSystemVolume Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Shared Function MigrateDisk(ByVal source As DiskDrive, ByVal destination As DiskDrive, _
          ByVal callback As MigrateDataCallback) As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Expands a volume by the given drive letter by the size in MB given.
        ''' </summary>
        ''' <param name="driveLetter">Drive letter of the volume to extend.</param>
        ''' <param name="additionalSizeMB">Size in MB to expand the volume.</param>
        ''' <remarks>Extends the volume by additionalSizeMB.  Historically, there have been errors in getting DiskPart to expand by a desired amount.
        ''' This method tries repeatedly, subtracting 1GB with each attempt, until it is successful or nine attempts have been made.</remarks>
        Public Shared Function ExpandVolume(ByVal driveLetter As String, ByVal additionalSizeMB As Integer) As Boolean
            ' Each pass sends a fresh script and reads DiskPart's whole output before matching. At
            ' most nine attempts run, because retries counts 1 through 9 and the loop exits after
            ' the ninth. Starting from 5000 MB, the sizes tried are 5000, 3976, 2952, 1928 and
            ' 904. After that the size is 0 or less, so the size clause is dropped and a plain
            ' extend is sent.
            Dim retries As Integer = 0
            Dim result As String
            Dim commands As String
            Do
                commands = "select volume " & driveLetter & vbNewLine & "extend"

                ' A size of 0 or less sends a bare extend; an initial value of 0 also produces
                ' this.
                If additionalSizeMB > 0 Then
                    commands &= " size=" & additionalSizeMB
                End If

                result = RunDiskPart(commands).ReadToEnd

                If result.Contains(SUCCESSFULLY_EXTENDED) Then
                    Return True
                ElseIf result.Contains(DISKPART_VALIDATION_ERROR) Then
                    WriteToLog("Could not expand volume " & driveLetter & " by additional size: " & additionalSizeMB & "MB. Result: " & result)
                    Throw New Exception("Unable to expand the volume. Your DiskPart utility may be corrupted. Please contact SOLROTIA for support.")
                Else
                    additionalSizeMB -= 1024 '-1 GB
                End If
                retries += 1
            Loop While retries <= 8
            ' The logged size is the value after the last reduction; 5000 MB becomes 5000 - 9*1024
            ' = -4216 after nine failed passes. result holds only the last attempt's output.
            WriteToLog("Could not expand volume " & driveLetter & " by additional size: " & additionalSizeMB & "MB. Result: " & result)
            Return False
        End Function

        ''' <summary>
        ''' Binary conversion: 2048 MB gives 2.0 and 1536 MB gives 1.5.
        ''' </summary>
        Public Shared Function ConvertMBtoGB(ByVal sizeMB As Long) As Double
            Return sizeMB / 1024
        End Function

        Public Shared Sub RebootSystem()
            DiskManager.ShutdownSystem(, , True)
        End Sub

        Public Shared Sub Install64bitDrivers()
            ' The installer must sit beside the application executable. A failure to start it is
            ' logged and not rethrown, and the method does not wait for the installer to finish.
            Dim ezImage64DriverInstallFile As String = Path.Combine(Application.StartupPath, "EzImage64DriverInstall.exe")
            Try
                Process.Start(ezImage64DriverInstallFile)
            Catch ex As Exception
                WriteToLog("Error installing drivers: " & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Launches regedit hidden, with the script path as its argument, and returns without
        ''' waiting for it.
        ''' </summary>
        Private Shared Sub RunRegistryScript(ByVal scriptFile As String)
            Dim reg As New Process
            reg.StartInfo.Arguments = scriptFile
            reg.StartInfo.FileName = "regedit.exe"
            reg.StartInfo.UseShellExecute = False
            reg.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            reg.Start()
        End Sub

        ''' <summary>
        ''' Starts DevCon's rescan and returns at once, without reading the returned output stream.
        ''' </summary>
        Private Shared Sub RescanAllDisks()
            RunDevCon(DevConCommands.RescanDevices, String.Empty)
        End Sub

        ''' <summary>
        ''' Updates the boot store on every volume of the disk that has a drive letter. Volumes
        ''' without a letter are skipped, because the commands address the store by letter.
        ''' </summary>
        Private Shared Sub PrepareVistaBootForDisk(ByVal disk As DiskDrive)
            For Each vol As Volume In disk.Volumes
                If vol.DriveLetter <> String.Empty Then
                    ChangeVistaBootSettingsForVolume(vol)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Writes four bcdedit commands against the store at X:\boot\bcd on the given volume. They
        ''' point the default entry's osdevice and device, the boot manager, and the ntldr entry at
        ''' partition X:. The batch file is written to, run from and deleted from the current
        ''' working directory. Each stage has its own handler, so a failure is logged and later
        ''' stages still run; the delete is attempted even if the run failed.
        ''' </summary>
        Private Shared Sub ChangeVistaBootSettingsForVolume(ByVal bootVolume As Volume)
            Dim cmdBuilder As New StringBuilder
            Dim updateFile As StreamWriter
            Dim batch As New Process

            cmdBuilder.Append("bcdedit /store " & bootVolume.DriveLetter & ":\boot\bcd /set {default} osdevice partition=" & bootVolume.DriveLetter & ":" & vbCrLf)
            cmdBuilder.Append("bcdedit /store " & bootVolume.DriveLetter & ":\boot\bcd /set {default} device partition=" & bootVolume.DriveLetter & ":" & vbCrLf)
            cmdBuilder.Append("bcdedit /store " & bootVolume.DriveLetter & ":\boot\bcd /set {bootmgr} device partition=" & bootVolume.DriveLetter & ":" & vbCrLf)
            cmdBuilder.Append("bcdedit /store " & bootVolume.DriveLetter & ":\boot\bcd /set {ntldr} device partition=" & bootVolume.DriveLetter & ":" & vbCrLf)

            Try
                updateFile = File.CreateText("ChangeVistaBootSettings.bat")
                updateFile.Write(cmdBuilder.ToString)
                updateFile.Close()
            Catch ex As Exception
                WriteToLog("Error creating Vista boot settings script: " & ex.ToString)
            End Try

            Try
                batch.StartInfo.CreateNoWindow = True
                batch.StartInfo.RedirectStandardOutput = True
                batch.StartInfo.UseShellExecute = False
                batch.StartInfo.FileName = "ChangeVistaBootSettings.bat"
                batch.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                batch.Start()

                ' Reading the output to the end waits until the batch closes its output, so the
                ' script has finished before its file is deleted below.
                WriteToLog("Vista boot settings set for volume " & bootVolume.DriveLetter & ":" & vbCrLf & batch.StandardOutput.ReadToEnd)
            Catch ex As Exception
                WriteToLog("Error running Vista boot settings script: " & ex.ToString)
            End Try
            Try
                File.Delete("ChangeVistaBootSettings.bat")
            Catch ex As Exception
                WriteToLog("Error deleting Vista boot settings script: " & ex.ToString)
            End Try

        End Sub

        ''' <summary>
        ''' Runs devcon.exe from the system directory with the selected switch followed by the
        ''' parameter; for example, ListClass with "DiskDrive" gives "-listclass DiskDrive". For
        ''' commands other than removal it returns the live process output, which the caller reads
        ''' and closes.
        ''' </summary>
        Private Shared Function RunDevCon(ByVal command As DevConCommands, ByVal parameter As String) As StreamReader
            Dim proc As New Process
            Dim devconFullPath As String = Environment.SystemDirectory & "\devcon.exe"
            proc.StartInfo.FileName = devconFullPath

            Select Case command
                Case DevConCommands.ListClass
                    proc.StartInfo.Arguments = "-listclass "
                Case DevConCommands.RemoveDevice
                    proc.StartInfo.Arguments = "-remove "
                Case DevConCommands.RescanDevices
                    proc.StartInfo.Arguments = "-rescan "
            End Select
            proc.StartInfo.Arguments += parameter
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.StartInfo.CreateNoWindow = True
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.UseShellExecute = False

            ' Removals go through a batch file instead. Output is redirected into
            ' DevConAnswer.txt, Shell waits for the batch to end because its third argument is
            ' True, the batch is deleted, and a reader on the answer file is returned. Both files
            ' live in the current directory, and the answer file stays on disk.
            If command = DevConCommands.RemoveDevice Then
                Dim devConBatcher As StreamWriter

                'This section works around an odd bug that won't allow devcon commands to work when run e.
                devConBatcher = File.CreateText("DevCon.bat")
                devConBatcher.Write(proc.StartInfo.FileName & " " & proc.StartInfo.Arguments & " >DevConAnswer.txt")
                devConBatcher.Flush()
                devConBatcher.Close()
                Shell("DevCon.bat", AppWinStyle.Hide, True)
                File.Delete("DevCon.bat")
                Return File.OpenText("DevConAnswer.txt")
            Else
                proc.Start()
                Return proc.StandardOutput
            End If

        End Function

        ''' <summary>
        ''' Runs convert.exe on the drive with /fs:ntfs and /x, then writes the volume label to its
        ''' input, because convert asks for the current label before it converts. An empty label
        ''' becomes "New Volume".
        ''' </summary>
        Private Shared Function RunConvertTool(ByVal driveLetter As String, ByVal volumeLabel As String) As StreamReader
            Dim p As New Process
            If volumeLabel = String.Empty Then volumeLabel = "New Volume"
            p.StartInfo.FileName = Path.Combine(Environment.SystemDirectory, "convert.exe")
            p.StartInfo.Arguments = driveLetter & ": /fs:ntfs /x"
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            p.StartInfo.CreateNoWindow = True
            p.StartInfo.RedirectStandardInput = True
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.UseShellExecute = False
            p.Start()
            p.StandardInput.AutoFlush = True
            p.StandardInput.WriteLine(volumeLabel)
            p.StandardInput.Close()
            Try
                Return p.StandardOutput
            Finally
                p.Close()
            End Try
        End Function

        ''' <summary>
        ''' Locates DiskPart, starts it with redirected input and output, and feeds the script one
        ''' line at a time; closing the input ends the command stream. Throws
        ''' DiskPartNotInstalledException when neither path exists.
        ''' </summary>
        Private Shared Function RunDiskPart(ByVal input As String) As StreamReader
            Dim proc As New Process

            'Manual check for DiskPart
            If File.Exists(DISKPART_PATH) Then
                proc.StartInfo.FileName = DISKPART_PATH
            ElseIf File.Exists(DISKPART_ALT_PATH) Then
                proc.StartInfo.FileName = DISKPART_ALT_PATH
            Else
                Throw New DiskPartNotInstalledException
            End If

            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.StartInfo.CreateNoWindow = True
            proc.StartInfo.RedirectStandardInput = True
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.UseShellExecute = False

            proc.Start()
            proc.StandardInput.AutoFlush = True

            ' vbNewLine is CR+LF, and splitting on its two characters separately leaves an empty
            ' string between each pair. Those empty strings are skipped, so DiskPart receives only
            ' real commands, for example "select volume E" and "extend size=5000".
            For Each line As String In input.Split(vbNewLine.ToCharArray)
                If line = String.Empty Then Continue For
                proc.StandardInput.WriteLine(line)
            Next
            proc.StandardInput.Close()

            Try
                Return proc.StandardOutput
            Finally
                proc.Close()
            End Try
        End Function
    End Class

End Namespace
