#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Threading
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports ZipForge
Imports System.Net.Sockets
Imports System.Web
Imports DPS.Update
Imports Microsoft.Win32
#End Region

Module Module1

#Region "Declares, Constants and Global Variables"

    'Return Codes
    Public Enum ReturnCodes
        SUCCESS = 0
        FAILURE = 1
    End Enum


    'Copy Constants
    Public Const SUCCESS As Integer = 0
    ''' <summary>
    ''' Same values as ReturnCodes.SUCCESS and ReturnCodes.FAILURE; change both together.
    ''' </summary>
    Public Const FAILURE As Integer = 1

#Region "EzbAppType Variables"
    'MOVED TO FEATURESET Object
    'IM-EzMigration,
    'FS-Ezbackup File Transfer,
    'SA'EzBackup Start Smart,
    'IMSA-Ezbackup Complete Care,
    'RC-EzRaid Duo
    'BM-EzRaid Bay-Mount Unit
    'FM-EzFlash Backup Raid Unit
    'OEM-EzBackup File Transfer Special Edition
    Public m_EzbAppType As String
    'For forward-compatibility :
    'Current Product Versions to Migrate From:
    'File Transfer Ezbackup, Ezbackup StartSmart, Full Ezbackup, EzRaid Duo, Ez Migration
    '
#End Region

    ''' <summary>
    ''' The bound is the highest index, so this holds 1001 entries, 0 to 1000.
    ''' </summary>
    Public m_CopyList(1000) As String
    Public m_CopySource As String     ' full path for the copy source file
    Public m_CopyDest As String       'full resolved destination path for the copy destination file
    Public m_CopySourceTemp As String 'full path less drive designation of the copy source file
    Public m_CopyDestTemp As String   'full path less drive designation of the copy destination file
    ''' <summary>
    ''' Has no initializer, so it starts at 0, which is acpIdle.
    ''' </summary>
    Public m_CopyStatus As CopyStatus
    ''' <summary>
    ''' Starts at 0, which is acpImageCopy, not acpNone.
    ''' </summary>
    Public m_CopyType As CopyType
    ''' <summary>
    ''' Starts at 0, which matches no BasicCopyType member because those start at 1.
    ''' </summary>
    Public m_BasicCopyType As BasicCopyType
    Public m_CopyStartedCounter As Integer
    Public m_MountTimer As Integer
    Public m_DriveMounted As Boolean
    Public m_QuitOperation As Integer

    Public m_QuitCurrentOperation As Boolean
    Public m_ctr As Long
    Public m_errctr As Long
    Public m_GoodFiles As Integer
    Public m_ListFile As String
    'zip file listing
    Public m_TotalFilesCopied As Long
    Public m_TotalErrCtr As Long
    Public m_Changed As Boolean
    Public m_ChangedSched As Boolean
    Public m_ChangedDirectory As Boolean
    Public m_BackupDescription As String = ""
    Public m_BackupDeviceRegistered As Boolean = False
    Public m_SourceDeviceRegistered As Boolean = False
    Public m_LastBackupAt As String
    Public m_OffsiteBackupSelection As Boolean
    Public m_OffsiteEmailBackupMode As Boolean
    Public m_DemoMode As Boolean = False
    Public m_TestDebug As Boolean = False
    Public m_PushButtonStartup As Boolean = False
    Public m_Arg1 As String
    Public m_Arg2 As String
    Public m_RunInBackground As Boolean
    Public m_RunAsService As Boolean
    Public m_ListFilesDir As String
    Public m_CopyError As Boolean
    Public m_TotalFilesToCopy As Integer
    Public m_SelectFoldersAtStart As Boolean
    Public m_LogFilesNotCopied As Boolean
    Public m_LogAllFiles As Boolean
    Public m_AppPath As String
    Public m_ProgMode As Boolean
    Public m_RestoreMode As Boolean
    Public m_PbrCopyMin As Long
    ''' <summary>
    ''' With m_PbrCopyMin at 0, progress values run from 0 to 100 unless these are changed.
    ''' </summary>
    Public m_PbrCopyMax As Long = 100
    Public m_PbrCopyValue As Long
    Public m_MsgBoxResult As MsgBoxResult
    Public m_DisableAllLogging As Boolean
    Public m_SourceID As String
    Public m_SourceDriveSerial As String
    Public m_DestID As String
    Public m_DestDriveSerial As String
    Public m_FileBkupBeforeImage As Boolean
    Public m_DestFull As Boolean
    Public m_nVolumes As Integer
    Public m_BkupStatusText As String
    Public m_ReturnToMainScreen As Boolean
    Public m_ReturnToChooseBackup As Boolean
    Public m_GoToSelectFiles As Boolean
    Public m_GoToCopyProgress As Boolean
    Public m_DumpStatusText As String
    Public m_CopyProgressText As String
    Public m_FilesNotCopiedText As String
    Public m_SerialNumberText As String
    Public m_BiosRevText As String
    Public m_SourceDriveIDText As String
    Public m_SourceDriveSerialText As String
    Public m_SourceDriveCapacityText As String
    Public m_BackupDriveIDText As String
    Public m_BackupDriveSerialText As String
    Public m_BackupDriveCapacityText As String
    Public m_InternalDriveIDText As String
    Public m_InternalDriveSerialText As String
    Public m_InternalDriveCapacityText As String
    Public m_SelectFilesText As String
    Public m_HelpFileProcessID As Integer = 0


    ' This should contain the panel that is currently being displayed in the content panel in the main application
    Public m_CurrentPanel As Panel

    ' Holds the list of drives in the system
    Public m_SourceVolumes() As String
    Public m_DestVolumes() As String

    ' Indicates that the Choose Source and Destination Physical Drives Panel should be visible.
    Public m_GoToChooseSourceDestPhysicalDrives As Boolean
    ' Indicates that the Incremental Restore Screen should be visible.
    Public m_GoToIncrementalRestoreScreen As Boolean
    Public m_GoToSetUpImageRestore_Snapshot As Boolean
    Public m_GoToOEMDriveSelection As Boolean
    ' Indicates that the Partition and Format Panel should be visible
    Public m_GoToPartAndFormat As Boolean = False
    Public m_PartAndFormatProgress As String = ""

    ' To be used to check if drive has enough space for all partitions 
    Public m_SufficientPartSpace As Boolean

    Public m_DisplayMessage As Boolean
    'Indicates whether Basic Backup Mode is active
    Public m_BasicBackupMode As Boolean

    'Indicates current Backup Mode
    Public m_BackupType As CopyType = CopyType.acpNone
    Public m_SetCopyStatus As CopyStatus = CopyStatus.acpIdle
    Public m_SetCopyType As CopyType = CopyType.acpNone
    Public m_SetQuitCurrentOperation As Boolean = False
    'Added 1/19/05
    'To be used when Show method is called for MainWnd from Login
    Public m_FirstTimeMainWndShown As Boolean = False
    'FileSystem Object
    Public FSys As New Scripting.FileSystemObject
    Public m_PanelProgressType As Integer = 2

    'indicates whether the copy panel is loaded
    Public m_CopyPanelLoaded As Boolean = False

    'Make Drive Capcity Tolerance  10GB (based on our SA offering) 
    Public Const DriveCapacityTolerance As Integer = 10

    'Off-site Copy Panel Status
    Public m_OffsiteCopyProgressText As String
    Public m_ProgressUntrackable As Boolean

    'Indicates that the last incremental backup should be deleted
    Public m_DeleteLastIncrBackup As Boolean

#End Region

#Region "EZBACKUP Registry String Constants"
    ''' <summary>
    ''' These paths carry no hive and end in a backslash, so subkey names are appended directly and
    ''' the caller picks the hive.
    ''' </summary>
    Public Const EZBACKUP_KEY As String = "Software\DPS\EzBackup\"
    Public Const EzRaid_KEY As String = "Software\DPS\DupliDisk-4\"
#End Region

#Region "CopyStatus Enum"
    ' Indicates what is occuring in the program
    Public Enum CopyStatus
        acpIdle = 0
        acpStartingImageCopy = 1
        acpImageCopyStarted = 2
        acpImageCopyInProgress = 3
        acpImageCopyPaused = 4
        acpImageCopyComplete = 5
        acpImageCopyAborted = 6
        acpImageCopyError = 7
        acpMountingDrive = 8
        acpDriveMounted = 9
        acpUnmountingDrive = 10
        acpDriveUnmounted = 11
        acpStartingFileCopy = 12
        acpFileCopyStarted = 13
        acpFileCopyInProgress = 14
        acpFileCopyPaused = 15
        acpFileCopyComplete = 16
        acpFileCopyAborted = 17
        acpFileCopyError = 18
        acpCopyIdle = 19
        acpCopyStarted = 20
        acpCopyInProgress = 21
        acpCopyPaused = 22
        acpCopyComplete = 23
        acpCopyAborted = 24
        acpCopyError = 25
        acpMountingDriveForRestore = 26
        acpDriveMountedForRestore = 27
        acpIdle_DriveMountedForRestore = 28
        acpStartingRestore = 29
        acpRestoreStarted = 30
        acpRestoreInProgress = 31
        acpFirmwareUpgrade = 32
        acpPartandFormat = 33
        acpBurningCD = 34
    End Enum
#End Region

#Region "CopyType Enum"
    ' Indicates what is occuring in the program
    Public Enum CopyType
        ''' <summary>
        ''' -1 marks no copy type; the real types start at 0.
        ''' </summary>
        acpNone = -1
        acpImageCopy = 0
        acpAllFiles = 1
        acpNewModifiedFiles = 2
        acpSelectedFiles = 3
        acpDefaultSchedule = 4
    End Enum
#End Region

#Region "BasicCopyType Enum"
    ' Indicates what is occuring in the program
    Public Enum BasicCopyType
        All_Files = 1
        New_Modified_Files = 2
    End Enum

#End Region

#Region "QuitCode Enum"
    ' Define enumeration for flow control when in the CopyThe Copy Operation Functions
    ' and FilePROcess function.  Used for cancel button Detection
    Public Enum QuitCode
        acpContinue = 0
        acpUserCancel = 1
        acpEmptyList = 2
        acpDiskError = 3
    End Enum
#End Region

#Region "LicenseFlag Enum"
    Public Enum LicenseFlag
        NotValid = 0
        SoftwareKeyDemo = 1
        SoftwareKeyValid = 2
        SoftwareKeyExpired = 3
        SoftwarePassportDemo = 4
        SoftwarePassportValid = 5
        SoftwarePassportExpired = 6

    End Enum
#End Region

#Region "Masks & Regex Strings"
#Region "Validation Strings"
    ''' <summary>
    ''' Accepts ten digits with an optional bracketed area code and optional "-", "." or space
    ''' separators, e.g. "(555) 123-4567" or "555.123.4567". There is no country code.
    ''' </summary>
    Public Const VALID_PHONE_NUMBER As String = "^(\(\d{3}\)|\d{3})[-.\s]?\d{3}[-.\s]?\d{4}$"
    ''' <summary>
    ''' Five digits with an optional four-digit extension, e.g. "12345" or "12345-6789".
    ''' </summary>
    Public Const VALID_ZIPCODE As String = "^\d{5}(-\d{4})?$"
    Public Const VALID_EMAIL_ADDRESS As String = "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"
#End Region

#Region "WebService Session Timeout Constant"
    'Added timeout to prevent app hanging when web services
    'are down.
    ' This does NOT apply to Offsite Backup-related
    'web service calls. New web reference generated within
    ' OS namespace also contains timeout value constant.
    Public Const WEB_SERVICE_TIMEOUT As Integer = 2000
#End Region
#End Region

#Region "DLLImports"
    ''' <summary>
    ''' wParam and lParam are IntPtr so they stay pointer-sized in both 32-bit and 64-bit processes.
    ''' </summary>
    Public Declare Function ProcessWindowsMessage Lib "EzDupliwin.dll" (ByVal uMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    Public Declare Function SetWindowHandle Lib "EzDupliwin.dll" (ByVal hWnd As IntPtr) As Integer

    ''' <summary>
    ''' Declare without Ansi, Unicode or Auto marshals the String arguments as ANSI. Native code
    ''' calls back through the two delegates, so each delegate must stay referenced for as long as
    ''' the native side may call it, or the garbage collector can reclaim it.
    ''' </summary>
    Public Declare Sub ConsolidateRestorePointsToDate Lib "DPS.RestorePointConsolidator.dll" (ByVal backupDirectory As String, _
                                                  ByVal consolidationPointFolder As String, _
                                                  ByVal progressCallback As IncrementConsolidationProgress, _
                                                  ByVal directoryDeletionCallback As DeleteRestorePointDirectory)

    ' Delegate methods for ConsolidateRestorePointsToDate

#Region " IncrementConsolidationProgress"
    ''' <summary>
    ''' The file name arrives as a raw native pointer, not a String, so the callback has to marshal
    ''' it itself.
    ''' </summary>
    Public Delegate Function IncrementConsolidationProgress(ByVal fileName As IntPtr) As Integer
#End Region

#Region " DeleteRestorePointDirectory"
    Public Delegate Function DeleteRestorePointDirectory(ByVal directoryToDelete As IntPtr) As Integer
#End Region
#End Region

End Module
