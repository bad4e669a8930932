Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports System.IO.Ports
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Infragistics.Win.UltraWinTree
Imports CopyTolerance_Utility
Imports DD4.SourceDrive


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Form Designer"
    Friend WithEvents mnuClearEzMountLogs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHardwareProperties As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBoxTargetDrive As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxSourceDrive As System.Windows.Forms.PictureBox
    Friend WithEvents PicFormatingVolume1 As System.Windows.Forms.PictureBox
    Friend WithEvents PicDuplicatorAnimation As System.Windows.Forms.Panel
    Friend WithEvents PicBackupAnimation As System.Windows.Forms.Panel
    Friend WithEvents PicInternetConnection As System.Windows.Forms.Panel
    Friend WithEvents PicDownLoadingFrimware As System.Windows.Forms.Panel
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents PicRestoreAnimation As System.Windows.Forms.Panel
    Friend WithEvents PicFormatingVolume As System.Windows.Forms.Panel
    Friend WithEvents PicConsolidate As System.Windows.Forms.Panel
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents DuplicatorSourceDisk As Infragistics.Win.Misc.UltraButton
    Friend WithEvents DuplicatorTargetDisk As Infragistics.Win.Misc.UltraButton
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents PanelRaidDevices As System.Windows.Forms.Panel
    Friend WithEvents PanelDupliDisks As Infragistics.Win.Misc.UltraGridBagLayoutPanel
    Friend WithEvents PanelConfigurationTabControl As System.Windows.Forms.Panel
    Friend WithEvents UltraTabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabArrayControl As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents LabelMirrorStatus As System.Windows.Forms.Label
    Friend WithEvents LabelChannel2Info As System.Windows.Forms.Label
    Friend WithEvents LabelChannel1Info As System.Windows.Forms.Label
    Friend WithEvents LabelArrayStatus As System.Windows.Forms.Label
    Friend WithEvents LabelArrayType As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents UltraTabRaidControl As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabBuzzerControl As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabHostControl As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabStartupControl As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabGeneralControl As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents GeneralFirmwarUpgrade As System.Windows.Forms.Label
    Friend WithEvents GeneralBaseFirmware As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents CBImageTypeOptions As System.Windows.Forms.ComboBox
    Friend WithEvents CBSerialPortOptions As System.Windows.Forms.ComboBox
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents CBBuzzerModeControl As System.Windows.Forms.ComboBox
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents CBImageLoggingOptions As System.Windows.Forms.ComboBox
    Friend WithEvents CBLazyDriveTypeOptions As System.Windows.Forms.ComboBox
    Friend WithEvents CBCopyTolerance As System.Windows.Forms.ComboBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents CBBeepAtStartupIfSingle As System.Windows.Forms.ComboBox
    Friend WithEvents CBBuzzerOffTime As System.Windows.Forms.ComboBox
    Friend WithEvents CBBuzzerOff As System.Windows.Forms.ComboBox
    Friend WithEvents CBBeepAtStartupIfFail As System.Windows.Forms.ComboBox
    Friend WithEvents CBBuzzerOnTime As System.Windows.Forms.ComboBox
    Friend WithEvents CBHostSmartAttribute As System.Windows.Forms.ComboBox
    Friend WithEvents CBHostUdmaSupport As System.Windows.Forms.ComboBox
    Friend WithEvents CBHostSmartOperation As System.Windows.Forms.ComboBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
#End Region

End Class
