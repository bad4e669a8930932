#Region " Import Statements... "

Imports System
Imports System.Drawing
Imports System.Windows
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Threading
Imports ConfigDLL
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.IO.Ports

Imports DD4.clsEnumerations
Imports DD4.IO.Ports.clsComPort
Imports DD4.MainForm.ButtonStateHelper
Imports DD4.DD4Demo
Imports Infragistics.Win.UltraWinTree

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region " Public objects... "

    ''' <summary>
    ''' Stays Nothing until a panel is first assigned. Code that reads it before then must
    ''' handle Nothing.
    ''' </summary>
    Dim _CurrentPanel As Panel


#End Region

#Region "Private Members"

#End Region

    ''' <summary>
    ''' Non-visual components that accept a container reference are kept here so they can be
    ''' disposed together with the form. It is Nothing until it is assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Like each WithEvents field in this class, this starts as Nothing until a control is assigned
    ''' to it. Assigning a different control moves any Handles-bound handlers from the old instance
    ''' to the new one, but the old control stays on screen until it is removed from its parent's
    ''' Controls collection.
    ''' </summary>
    Friend WithEvents lblConsolidateSnapshots2 As System.Windows.Forms.Label
    Friend WithEvents lblConsolidateSnapshots As System.Windows.Forms.Label
    Friend WithEvents lblConsolidateSnapshots1 As System.Windows.Forms.Label
    ''' <summary>
    ''' MainMenu and MenuItem are the older menu classes. They are separate from the ToolStrip
    ''' family used by the context menus declared here, so items cannot be moved between the two
    ''' kinds.
    ''' </summary>
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' Each MenuItem has a single parent menu, and adding it to a second menu's MenuItems
    ''' collection takes it out of the first. The same item therefore cannot appear under two
    ''' top-level menus at once.
    ''' </summary>
    Friend WithEvents MenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDiv1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCloseApp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFileDiv2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExitApp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPreferences As System.Windows.Forms.MenuItem
    Friend WithEvents MenuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDiv4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreateRecoveryCD As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsDiv2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConsolidateSnapshots As System.Windows.Forms.MenuItem
    Friend WithEvents mnuApplySnapshots As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBackupToDisc As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpTopics As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDiv5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPurchaseLicense As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUpdateLicenseRegistration As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCheckForUpdates As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRegisterApp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGetTechSupport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSendLogs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBrireliaHomePage As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEzBackupHomePage As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDiv6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAboutApp As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Panels are plain containers. Setting Visible to False hides every child control as well, but
    ''' the children keep their values, checked states and selections until code changes them.
    ''' </summary>
    Friend WithEvents PanelChooseRestoreType As System.Windows.Forms.Panel
    Friend WithEvents lblChooseRestoreType_DD4_2 As System.Windows.Forms.Label
    Friend WithEvents pnlRestoreTypeDD4 As System.Windows.Forms.Panel
    Friend WithEvents picRestoreTypeDD4Hdr As System.Windows.Forms.PictureBox
    Friend WithEvents lblChooseRestoreType_DD4 As System.Windows.Forms.Label
    Friend WithEvents lblChooseRestoreType_DD4_1 As System.Windows.Forms.Label
    Friend WithEvents MenuItemQuickBackup As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSwapSpecific As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mmuMountSwap As System.Windows.Forms.MenuItem
    Friend WithEvents mmuEjectSwap As System.Windows.Forms.MenuItem
    Friend WithEvents mmuSwapProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mmuFirmwareUpgrade As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Radio buttons with AutoCheck set exclude each other only when they share a parent container,
    ''' so the parent they are placed in decides which choices go together, not the order of
    ''' declaration. A change of selection raises CheckedChanged twice, once on the button being
    ''' cleared and once on the one being set, so a shared handler must test Checked.
    ''' </summary>
    Friend WithEvents RbRestoreFile As System.Windows.Forms.RadioButton
    Friend WithEvents RbRestoreEmail As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread through the message loop. Handlers
    ''' may touch controls, ticks never overlap, and a slow handler freezes the window and
    ''' delays later ticks.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PanelArchive As System.Windows.Forms.Panel
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' CheckedChanged fires when code sets Checked as well as on a user click. Handlers on these
    ''' boxes therefore also run while values are being loaded unless they are guarded.
    ''' </summary>
    Friend WithEvents CbArchiveDataEncription As System.Windows.Forms.CheckBox
    Friend WithEvents CbArchiveConpressData As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents RbArchiveDataToFTP As System.Windows.Forms.RadioButton
    Friend WithEvents RbArchiveDataToLocalVolume As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' With nothing chosen, SelectedIndex is -1 and SelectedItem is Nothing, so code reading the
    ''' choice must handle that case. Setting SelectedIndex below -1, or at or past Items.Count,
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents ComBArchiveToFTP As System.Windows.Forms.ComboBox
    Friend WithEvents ComBArchiveToLocalVolume As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PanelHardwareProperties As System.Windows.Forms.Panel
    ''' <summary>
    ''' These labels must be written from the thread that created the form. A background thread has
    ''' to go through Invoke or BeginInvoke, because Windows Forms does not support touching a
    ''' control from another thread.
    ''' </summary>
    Friend WithEvents lblActivationStatusLabel As System.Windows.Forms.Label
    Friend WithEvents lblActivationStatus As System.Windows.Forms.Label
    Friend WithEvents lblLastImageRestoreLabel As System.Windows.Forms.Label
    Friend WithEvents lblLastImageRestore As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents lblDestDriveSerial As System.Windows.Forms.Label
    Friend WithEvents lblSourceDriveSerial As System.Windows.Forms.Label
    Friend WithEvents lblLastImageBackup As System.Windows.Forms.Label
    Friend WithEvents lblDestDriveCapacity As System.Windows.Forms.Label
    Friend WithEvents lblDestDriveID As System.Windows.Forms.Label
    Friend WithEvents lblSourceDriveCapacity As System.Windows.Forms.Label
    Friend WithEvents lblSourceID As System.Windows.Forms.Label
    Friend WithEvents lblHardwareProperties As System.Windows.Forms.Label
    Friend WithEvents MenuUnMount As System.Windows.Forms.MenuItem
    Friend WithEvents PanelMessages As System.Windows.Forms.Panel
    Friend WithEvents Label22 As System.Windows.Forms.Label
    ''' <summary>
    ''' Infragistics buttons raise Click like standard buttons, on the UI thread, so a slow handler
    ''' freezes the window for as long as it runs.
    ''' </summary>
    Friend WithEvents UltraButton2 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraButton1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PanelViewFiles As System.Windows.Forms.Panel
    ''' <summary>
    ''' Replacing a PictureBox Image does not dispose the previous Image. Code that loads new
    ''' bitmaps into these boxes owns the old ones and must dispose them to release their resources.
    ''' </summary>
    Friend WithEvents Email As System.Windows.Forms.PictureBox
    Friend WithEvents Documents As System.Windows.Forms.PictureBox
    Friend WithEvents Videos As System.Windows.Forms.PictureBox
    Friend WithEvents Music As System.Windows.Forms.PictureBox
    Friend WithEvents Images As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' This type comes from the VbPowerPack library rather than Windows Forms, so its members and
    ''' events are the ones that library defines.
    ''' </summary>
    Friend WithEvents tvwFileSystem As VbPowerPack.EnhancedTreeView
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents chkReformatSwapBeforeImageBackup As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A group box is a container, so radio buttons placed inside it form their own exclusive set,
    ''' apart from radio buttons outside it.
    ''' </summary>
    Friend WithEvents GroupBoxFreguncy As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    ''' <summary>
    ''' This control hosts ordinary controls inside a group of an UltraExplorerBar. The controls
    ''' placed on it are its children, so they move and hide with it.
    ''' </summary>
    Friend WithEvents UltraExplorerBarContainerControl2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents PanelFrimWareUpgrade As System.Windows.Forms.Panel
    Friend WithEvents LabelFirmwareupgarePhase As System.Windows.Forms.Label
    ''' <summary>
    ''' Like any control, this progress bar must be updated on the UI thread, so progress reported
    ''' from a worker thread has to be marshalled through Invoke or BeginInvoke.
    ''' </summary>
    Friend WithEvents UltraProgressBar2 As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents RbUpgradeFromLocalVolume As System.Windows.Forms.RadioButton
    Friend WithEvents RbUpgrateFromDpsWebSite As System.Windows.Forms.RadioButton
    Friend WithEvents PanelSwapHardwareProperty As System.Windows.Forms.Panel
    Friend WithEvents Label26 As System.Windows.Forms.Label
    ''' <summary>
    ''' Writing Nothing to a Label's Text reads back as an empty string, so these value labels never
    ''' return Nothing when read.
    ''' </summary>
    Friend WithEvents lblTransferMode_DD4 As System.Windows.Forms.Label
    Friend WithEvents lblFirmwareRevision_DD4 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents lblBackupDriveSerial_DD4 As System.Windows.Forms.Label
    Friend WithEvents lblBackupDriveCapacity_DD4 As System.Windows.Forms.Label
    Friend WithEvents lblBackupDriveModel_DD4 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents lblFPGARevision_DD4 As System.Windows.Forms.Label
    Friend WithEvents lblIsMounted_DD4 As System.Windows.Forms.Label
    Friend WithEvents lblIsWriteProtected_DD4 As System.Windows.Forms.Label
    Friend WithEvents lblType_DD4 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNumber_DD4 As System.Windows.Forms.Label
    Friend WithEvents lblHardwareInfo_DD4 As System.Windows.Forms.Label
    Friend WithEvents UltraExplorerBarContainerControl3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    ''' <summary>
    ''' This joins RbRestoreFile and RbRestoreEmail. The three exclude each other only if they share
    ''' a parent container.
    ''' </summary>
    Friend WithEvents RbRestoreImage As System.Windows.Forms.RadioButton
    Friend WithEvents PanelImageRestore As System.Windows.Forms.Panel
    Friend WithEvents LabelImageRestoreDriveList As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Setting SelectedIndex in code raises SelectedIndexChanged just as a user pick does, once the
    ''' value actually changes. Handlers on these lists therefore also run when code fills or resets
    ''' them.
    ''' </summary>
    Friend WithEvents CbRetoreTragetDriveList As System.Windows.Forms.ComboBox
    Friend WithEvents CbDriveToRestoreFrom As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Items are objects, and the list shows each one through DisplayMember or, failing that,
    ''' ToString. A date added as an item is shown in whatever format that call produces for the
    ''' current culture.
    ''' </summary>
    Friend WithEvents CbSnapShotDate As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CbRestoreImageDate As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CbRestoreUserId As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PanelPreferaces As System.Windows.Forms.Panel
    Friend WithEvents ChBEnableApplicationLogs As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLoadAtStartup As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PanelRestoreCalalder As System.Windows.Forms.Panel
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    ''' <summary>
    ''' MonthCalendar allows a range selection of up to MaxSelectionCount days, seven by
    ''' default. Code that wants one date must read SelectionStart or lower that limit to 1.
    ''' </summary>
    Friend WithEvents MonthCalendar1 As System.Windows.Forms.MonthCalendar
    Friend WithEvents lblInterrface_DD4 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents lblBackupModeLabel As System.Windows.Forms.Label
    Friend WithEvents lblBackupMode As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lblTargetDriveIndex As System.Windows.Forms.Label
    ''' <summary>
    ''' If DropDownStyle allows typing, the user can enter text that matches no item. SelectedIndex
    ''' is then -1 while Text is not empty, so reading only one of the two can miss the user's
    ''' entry.
    ''' </summary>
    Friend WithEvents CbSnapShotFrequncy As System.Windows.Forms.ComboBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents PanelSelectFiles2 As System.Windows.Forms.Panel
    Friend WithEvents lblPanelSelectFilesHeader2 As System.Windows.Forms.Label
    Friend WithEvents lblPanelSelectFilesHeader As System.Windows.Forms.Label
    Friend WithEvents lblPanelSelectFilesHeader1 As System.Windows.Forms.Label
    ''' <summary>
    ''' A ContextMenuStrip appears only when it is assigned to a control's ContextMenuStrip property
    ''' or shown with Show. It belongs to the ToolStrip family, not to the MainMenu family used
    ''' above.
    ''' </summary>
    Friend WithEvents ContextMenuUnMount As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PanelPreperingDrive As System.Windows.Forms.Panel
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents FormatBarProgress As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents ChBEnableEzImageDllLogs As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A PictureBox cannot take focus. A help picture that acts only on Click can be reached with
    ''' the mouse but not with the keyboard.
    ''' </summary>
    Friend WithEvents Help_RaidTab As System.Windows.Forms.PictureBox
    Friend WithEvents Help_HostTab As System.Windows.Forms.PictureBox
    Friend WithEvents Help_ChannelsTab As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuDowngradBios As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' Despite its prefix this is a Panel, not a PictureBox, so it holds child controls instead of
    ''' a single image.
    ''' </summary>
    Friend WithEvents PicEzDuplicator As System.Windows.Forms.Panel
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents PictureBox14 As System.Windows.Forms.PictureBox
    Friend WithEvents Duplicator_3_Source As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Duplicator_Channel_3 As System.Windows.Forms.PictureBox
    Friend WithEvents Duplicator_Channel_2 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' This is also a Panel. Hiding it hides every drive picture, label and button placed on it.
    ''' </summary>
    Friend WithEvents PicEzDuplicator1to2 As System.Windows.Forms.Panel
    Friend WithEvents Duplicator1_2_TargetDrive2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents PictureBox18 As System.Windows.Forms.PictureBox
    Friend WithEvents Source1_2 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Duplicator1_2_TargetDrive1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents Label94 As System.Windows.Forms.Label
    ''' <summary>
    ''' Each tab page control holds the controls of one tab of an UltraTabControl. The controls on a
    ''' page that is not selected are hidden along with it.
    ''' </summary>
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents Label105 As System.Windows.Forms.Label
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents CBDuplicationType As System.Windows.Forms.ComboBox
    Friend WithEvents Label96 As System.Windows.Forms.Label
    Friend WithEvents Label95 As System.Windows.Forms.Label
    ''' <summary>
    ''' An empty TextBox returns an empty string from Text, not Nothing. Checks for no input should
    ''' test the length or use String.IsNullOrEmpty.
    ''' </summary>
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Value is a Decimal kept between Minimum and Maximum. Typed text outside that range is
    ''' clamped when the control validates it, but assigning Value in code outside the range throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents PictureBox15 As System.Windows.Forms.PictureBox
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label97 As System.Windows.Forms.Label
    Friend WithEvents Label98 As System.Windows.Forms.Label
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents Label100 As System.Windows.Forms.Label
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents Label102 As System.Windows.Forms.Label
    ''' <summary>
    ''' Its Text is free input, so turning it into a number needs parsing that handles empty,
    ''' non-numeric and overflowing text. For example, Long.TryParse returns False for "12GB" and
    ''' leaves the result at 0.
    ''' </summary>
    Friend WithEvents TBDuplicationSize As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Same range rule: a Value outside Minimum..Maximum throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents NumericUpDownPercentToDuplicate As System.Windows.Forms.NumericUpDown
    Friend WithEvents CB2Percent As System.Windows.Forms.ComboBox
    Friend WithEvents CBDuplicatorStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Friend WithEvents Label108 As System.Windows.Forms.Label
    Friend WithEvents Label107 As System.Windows.Forms.Label
    Friend WithEvents Label109 As System.Windows.Forms.Label
    ''' <summary>
    ''' Like the restore choices, these two radio buttons exclude each other only when they sit in
    ''' the same container. Each change of selection raises CheckedChanged on both of them.
    ''' </summary>
    Friend WithEvents RBBaudRate As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Menu Click handlers run on the UI thread. A long task started from one blocks the window
    ''' until it returns, and that includes Timer1 ticks.
    ''' </summary>
    Friend WithEvents MenuItemTools As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A MenuItem with child items raises Popup just before its submenu opens. The Enabled and
    ''' Checked states of those children can be refreshed there from current data.
    ''' </summary>
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Private and Nothing until assigned. Code that builds a drive path from it must handle
    ''' Nothing and the empty string.
    ''' </summary>
    Dim BurnerDrive As String
    ''' <summary>
    ''' Private, and Nothing until a restore file is chosen. Callers must check before using it
    ''' as a path.
    ''' </summary>
    Dim _SelectedRestoreFile As String
    ''' <summary>
    ''' Private, and Nothing until a folder is chosen. The same Nothing check applies before any
    ''' path use.
    ''' </summary>
    Dim _SelectedFolder As String

    ''' <summary>
    ''' Point is a structure, so this starts as (0,0) rather than Nothing. A click that has not
    ''' happened yet cannot be told apart from one at the origin without a separate flag.
    ''' </summary>
    Private lastMouseDownPoint As Point

End Class
