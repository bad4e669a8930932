Imports System.Threading

Imports atrdll
Imports PartitionInfo
Imports DD4.UI
Imports System.Data.SqlClient
Imports System.Management
Imports DD4.utils
Imports System.ServiceProcess
Imports System.Web
Imports RestoreFilesOrEmail
Imports System.Security
Imports ImageBackupRestoreLib.SourceMachine
Imports System.Drawing.Drawing2D
Imports DD4.PartitionManager
Imports Rebex.Net
Imports Rebex.Mime
Imports Rebex.IO.Compression
Imports DD4.ClientSnapshotInfo
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinExplorerBar
Imports ImageBackupRestoreLib
Imports ImageBackupRestoreLib.Exceptions
Imports ImageBackupRestoreLib.Enums
Imports DD4.LogMaster
Imports DD4.CustomModal
Imports DD4.CentralSettings
Imports ZeroHangFix
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

    'Required by the Windows Form Designer

#End Region

End Class
