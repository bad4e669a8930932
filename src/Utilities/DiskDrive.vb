Namespace Utilities

    ''' <summary>
    ''' One physical disk as DiskManager.GetDisks hands it out: its numbers, its model text and
    ''' one Volume per unit of the disk layout.
    ''' </summary>
    Public Class DiskDrive
        Public DiskID As Byte
        Public DiskIndex As Byte
        ''' <summary>
        ''' "Basic" or "Dynamic".
        ''' </summary>
        Public DiskType As String = String.Empty
        Public Model As String = String.Empty
        Public GUID As String = String.Empty
        Public Volumes() As Volume = New Volume() {}
    End Class

    ''' <summary>
    ''' A value type, so DiskDrive.Volumes(i).Member = value writes into the array element itself.
    ''' </summary>
    Public Structure Volume
        Public VolumeID As Integer
        Public DriveLetter As String
        ''' <summary>
        ''' The file system name from the layout ("NTFS", "FAT32", "Unallocated", ...).
        ''' </summary>
        Public Format As String
        Public SizeGB As Double
        Public SizeMB As Double
        Public UsedSpaceGB As Double
        Public FreeSpaceGB As Double
        Public Width As Integer
        Public IsSystemVolume As Boolean
        Public InExtendedPartition As Boolean
        Public CanCreate As Boolean
        Public CanDelete As Boolean
        Public CanExpand As Boolean
        Public CanFormat As Boolean
        Public CanMove As Boolean
        Public CanConvert As Boolean
    End Structure

    ''' <summary>
    ''' The bytes that DiskManager.EzImage.MoveVolume puts into the partition tools command buffer,
    ''' and the start LBA the moved volume gets.
    ''' </summary>
    Public Class MoveVolumeOperation
        Public Volume As Byte
        Public Device As Byte
        Public Partition As Byte
        Public CommandCode As Byte
        Public Application As Byte
        Public NewLBALocation As Long
    End Class

    ''' <summary>
    ''' Thrown when neither the system nor the Resource Kit copy of diskpart.exe exists.
    ''' </summary>
    Public Class DiskPartNotInstalledException
        Inherits System.Exception

        Public Sub New()
            MyBase.New(AppResources.Messages.DiskPartNotInstalled)
        End Sub
    End Class

End Namespace
