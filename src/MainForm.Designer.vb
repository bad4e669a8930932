Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents PicRightFrame As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatusPanel As System.Windows.Forms.Label
    Friend WithEvents PicCancel As System.Windows.Forms.PictureBox
    Friend WithEvents PicSaveBlank As System.Windows.Forms.PictureBox
    Friend WithEvents PicTabSchedule As System.Windows.Forms.PictureBox
    Friend WithEvents PicEzBackupLogo As System.Windows.Forms.PictureBox
    Friend WithEvents PicBack As System.Windows.Forms.PictureBox
    Friend WithEvents PicNext As System.Windows.Forms.PictureBox
    Friend WithEvents PicContentFrame As System.Windows.Forms.PictureBox
    Friend WithEvents PicLeftBelowLogo2 As System.Windows.Forms.PictureBox
    Friend WithEvents PicLeftBelowLogo As System.Windows.Forms.PictureBox
    Friend WithEvents uxplbarNavigationBar As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents PicTabRestore As System.Windows.Forms.PictureBox
    Friend WithEvents PicTabBackup As System.Windows.Forms.PictureBox
    Friend WithEvents PicBackGrayed As System.Windows.Forms.PictureBox
    Friend WithEvents PicNextGrayed As System.Windows.Forms.PictureBox
    Friend WithEvents PicCancelGrayed As System.Windows.Forms.PictureBox
    Friend WithEvents PanelConfiguration As System.Windows.Forms.Panel
    Friend WithEvents LabelModifyConfiguration As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LabelSnapShot As System.Windows.Forms.Label
    Friend WithEvents cmbDestDrive As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSourceDrive As System.Windows.Forms.ComboBox
    Friend WithEvents lblDestDrive As System.Windows.Forms.Label
    Friend WithEvents lblSourceDrive As System.Windows.Forms.Label
    Friend WithEvents lblChoosePhysicalDrives As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelConfigureDrives As System.Windows.Forms.Label
    Friend WithEvents PanelAboutEzBackup As System.Windows.Forms.Panel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents cmbModuleVersions As System.Windows.Forms.ComboBox
    Friend WithEvents lnkWebSite As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblSalesNumber As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblFaxNumberHeader As System.Windows.Forms.Label
    Friend WithEvents lblEmailHeader As System.Windows.Forms.Label
    Friend WithEvents lblWebSiteHeader As System.Windows.Forms.Label
    Friend WithEvents lblSupportNumberHeader As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents picAboutIcon As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelImageFrequncy As System.Windows.Forms.Label
    Friend WithEvents LabelSnopShotFrequency As System.Windows.Forms.Label
    Friend WithEvents PanelSchedule As System.Windows.Forms.Panel
    Friend WithEvents lblSchedule2 As System.Windows.Forms.Label
    Friend WithEvents pnlScheduleRunAt As System.Windows.Forms.Panel
    Friend WithEvents dtBackupTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtBackupDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents picSchedStartHdr As System.Windows.Forms.PictureBox
    Friend WithEvents picSchedStartBg As System.Windows.Forms.PictureBox
    Friend WithEvents lblSchedule1 As System.Windows.Forms.Label
    Friend WithEvents lblSchedule As System.Windows.Forms.Label
    Friend WithEvents RdbMontly As System.Windows.Forms.RadioButton
    Friend WithEvents RdbWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxFrequncy As System.Windows.Forms.GroupBox
    Friend WithEvents RbtDaily As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxDays As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonFriday As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonThursday As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonWednesday As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTuesday As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonMonday As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSunday As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSaturday As System.Windows.Forms.RadioButton
    Friend WithEvents LabelBackupType As System.Windows.Forms.Label
    Friend WithEvents PanelHistory As System.Windows.Forms.Panel
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents cmuUgrdImageSnapHistory As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PanelConsolidateSnapshots As System.Windows.Forms.Panel
    Friend WithEvents cmbVolume2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblVolume2 As System.Windows.Forms.Label
    Friend WithEvents cmbBackupDrive2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblBackupDrive2 As System.Windows.Forms.Label
    Friend WithEvents cmbSnapshot2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblSnapshot2 As System.Windows.Forms.Label
    Friend WithEvents cmbImageBackup2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblImageBackup2 As System.Windows.Forms.Label
    Friend WithEvents cmbUserIdName2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblComputerName2 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim UltraExplorerBarGroup1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim UltraExplorerBarGroup3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim UltraExplorerBarGroup4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim UltraExplorerBarGroup5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.uxplbarNavigationBar = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar()
        Me.PanelRaidDevices = New System.Windows.Forms.Panel()
        Me.PanelDupli = New System.Windows.Forms.Panel()
        Me.Picture_Dupli = New System.Windows.Forms.PictureBox()
        Me.PriDisk = New System.Windows.Forms.PictureBox()
        Me.RebuildDir = New System.Windows.Forms.PictureBox()
        Me.MirDisk = New System.Windows.Forms.PictureBox()
        Me.Channel1Led = New System.Windows.Forms.PictureBox()
        Me.Channel2Led = New System.Windows.Forms.PictureBox()
        Me.Channel3Led = New System.Windows.Forms.PictureBox()
        Me.UltraProgressRebuild = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.PanelDupliDisks = New Infragistics.Win.Misc.UltraGridBagLayoutPanel()
        Me.PanelConfigurationTabControl = New System.Windows.Forms.Panel()
        Me.UltraTabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.UltraTabArrayControl = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LabelArrayType = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.LabelArrayStatus = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.LabelReadWriteMode_1 = New System.Windows.Forms.Label()
        Me.LabelChannel1Info = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.LabelReadWriteMode_2 = New System.Windows.Forms.Label()
        Me.LabelChannel2Info = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.LabelMirrorStatus = New System.Windows.Forms.Label()
        Me.UltraTabGeneralControl = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.GeneralProductType = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.GeneralSerailNumber = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.GeneralInterffaceType = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.GeneralHostConnection = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.GeneralBaseFirmware = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.GeneralFirmwarUpgrade = New System.Windows.Forms.Label()
        Me.Help_GeneralTab = New System.Windows.Forms.PictureBox()
        Me.UltraTabStartupControl = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.CBSerialPortOptions = New System.Windows.Forms.ComboBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.CBImageTypeOptions = New System.Windows.Forms.ComboBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.CBLazyDriveTypeOptions = New System.Windows.Forms.ComboBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.CBImageLoggingOptions = New System.Windows.Forms.ComboBox()
        Me.Help_StartupTab = New System.Windows.Forms.PictureBox()
        Me.UltraTabBuzzerControl = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.CBBuzzerModeControl = New System.Windows.Forms.ComboBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.CBBuzzerOnTime = New System.Windows.Forms.ComboBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.CBBuzzerOffTime = New System.Windows.Forms.ComboBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.CBBuzzerOff = New System.Windows.Forms.ComboBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.CBBeepAtStartupIfFail = New System.Windows.Forms.ComboBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.CBBeepAtStartupIfSingle = New System.Windows.Forms.ComboBox()
        Me.Help_BuzzerTab = New System.Windows.Forms.PictureBox()
        Me.UltraTabRaidControl = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.NumericUpDownPercentToCopy = New System.Windows.Forms.NumericUpDown()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.TBCopySize = New System.Windows.Forms.TextBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.CBCopyTolerance = New System.Windows.Forms.ComboBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.NumericUpDownRejectCount = New System.Windows.Forms.NumericUpDown()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.NumericUpDownRebuildRealeaseTime = New System.Windows.Forms.NumericUpDown()
        Me.Help_RaidTab = New System.Windows.Forms.PictureBox()
        Me.UltraTabHostControl = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.LabelHostConnection = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.CBHostSmartOperation = New System.Windows.Forms.ComboBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.CBHostSmartAttribute = New System.Windows.Forms.ComboBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.CBHostUdmaSupport = New System.Windows.Forms.ComboBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.NumericUpDownHostMaxRetry = New System.Windows.Forms.NumericUpDown()
        Me.Help_HostTab = New System.Windows.Forms.PictureBox()
        Me.UltraTabChannelProperties = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.CBChannelAutoScan1 = New System.Windows.Forms.ComboBox()
        Me.CBChannelAutoScan2 = New System.Windows.Forms.ComboBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.CBChannelInterrupt1 = New System.Windows.Forms.ComboBox()
        Me.CBChannelInterrupt2 = New System.Windows.Forms.ComboBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.NumericChannelTimeOut1 = New System.Windows.Forms.NumericUpDown()
        Me.NumericChannelTimeOut2 = New System.Windows.Forms.NumericUpDown()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.NumericChannelSoftErrorThreshold1 = New System.Windows.Forms.NumericUpDown()
        Me.NumericChannelSoftErrorThreshold2 = New System.Windows.Forms.NumericUpDown()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.NumericChannelResponseTimeThreshold1 = New System.Windows.Forms.NumericUpDown()
        Me.NumericChannelResponseTimeThreshold2 = New System.Windows.Forms.NumericUpDown()
        Me.Help_ChannelsTab = New System.Windows.Forms.PictureBox()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.CBDuplicationType = New System.Windows.Forms.ComboBox()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.CBDuplicatorStyle = New System.Windows.Forms.ComboBox()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.CB2Percent = New System.Windows.Forms.ComboBox()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.NumericUpDownPercentToDuplicate = New System.Windows.Forms.NumericUpDown()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.TBDuplicationSize = New System.Windows.Forms.TextBox()
        Me.SaveConfigurationSetting = New System.Windows.Forms.PictureBox()
        Me.RestoreFactoryDefault = New System.Windows.Forms.PictureBox()
        Me.PanelProgressBar = New System.Windows.Forms.Panel()
        Me.LabelProgressBarHeader = New System.Windows.Forms.Label()
        Me.PicDuplicatorAnimation = New System.Windows.Forms.Panel()
        Me.RebuildSourceDisk = New Infragistics.Win.Misc.UltraButton()
        Me.PBRebuildDirection = New System.Windows.Forms.PictureBox()
        Me.RebuildTargetDisk = New Infragistics.Win.Misc.UltraButton()
        Me.DuplicatorSourceDisk = New Infragistics.Win.Misc.UltraButton()
        Me.DuplicatorTargetDisk = New Infragistics.Win.Misc.UltraButton()
        Me.PicEzDuplicator1to2 = New System.Windows.Forms.Panel()
        Me.Source1_2 = New Infragistics.Win.Misc.UltraButton()
        Me.Duplicator1_2_TargetDrive1 = New System.Windows.Forms.PictureBox()
        Me.Duplicator1_2_TargetDrive2 = New System.Windows.Forms.PictureBox()
        Me.PicEzDuplicator = New System.Windows.Forms.Panel()
        Me.Duplicator_3_Source = New Infragistics.Win.Misc.UltraButton()
        Me.PicBackupAnimation = New System.Windows.Forms.Panel()
        Me.PicRestoreAnimation = New System.Windows.Forms.Panel()
        Me.PicConsolidate = New System.Windows.Forms.Panel()
        Me.PicFormatingVolume = New System.Windows.Forms.Panel()
        Me.FormatBarProgress = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.PicDownLoadingFrimware = New System.Windows.Forms.Panel()
        Me.PictureBoxFrom = New System.Windows.Forms.PictureBox()
        Me.PictureBoxTo = New System.Windows.Forms.PictureBox()
        Me.UltraProgressScreen = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.LabelProgressScreeenFooter = New System.Windows.Forms.Label()
        Me.LabelTimeLeft = New System.Windows.Forms.Label()
        Me.PanelCopyDrive = New System.Windows.Forms.Panel()
        Me.lblClickDragNotice = New Infragistics.Win.Misc.UltraLabel()
        Me.pnlDiskDrives = New Infragistics.Win.Misc.UltraGridBagLayoutPanel()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.lblTargetDrive = New Infragistics.Win.Misc.UltraLabel()
        Me.btnSourceDisk = New Infragistics.Win.Misc.UltraButton()
        Me.btnDestinationDisk = New Infragistics.Win.Misc.UltraButton()
        Me.PanelAboutEzBackup = New System.Windows.Forms.Panel()
        Me.cmbModuleVersions = New System.Windows.Forms.ComboBox()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lnkWebSite = New System.Windows.Forms.LinkLabel()
        Me.PanelPreferaces = New System.Windows.Forms.Panel()
        Me.CheckBoxLoadAtStartup = New System.Windows.Forms.CheckBox()
        Me.ChBEnableApplicationLogs = New System.Windows.Forms.CheckBox()
        Me.ChBEnableEzImageDllLogs = New System.Windows.Forms.CheckBox()
        Me.CBSearchSerailPort = New System.Windows.Forms.CheckBox()
        Me.RBBaudRate = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.PanelFrimWareUpgrade = New System.Windows.Forms.Panel()
        Me.RbUpgradeFromLocalVolume = New System.Windows.Forms.RadioButton()
        Me.RbUpgrateFromSolrotiaWebSite = New System.Windows.Forms.RadioButton()
        Me.PanelHardwareProperties = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblSourceID = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblSourceDriveSerial = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblSourceDriveCapacity = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblDestDriveID = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblDestDriveSerial = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblDestDriveCapacity = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblLastImageBackup = New System.Windows.Forms.Label()
        Me.lblLastImageRestoreLabel = New System.Windows.Forms.Label()
        Me.lblLastImageRestore = New System.Windows.Forms.Label()
        Me.lblBackupModeLabel = New System.Windows.Forms.Label()
        Me.lblBackupMode = New System.Windows.Forms.Label()
        Me.lblActivationStatusLabel = New System.Windows.Forms.Label()
        Me.lblActivationStatus = New System.Windows.Forms.Label()
        Me.PanelSwapHardwareProperty = New System.Windows.Forms.Panel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lblType_DD4 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.lblInterrface_DD4 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.lblSerialNumber_DD4 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.lblBackupDriveModel_DD4 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.lblBackupDriveSerial_DD4 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.lblFirmwareRevision_DD4 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.lblFPGARevision_DD4 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.lblIsWriteProtected_DD4 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.lblIsMounted_DD4 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.lblTransferMode_DD4 = New System.Windows.Forms.Label()
        Me.PanelConfiguration = New System.Windows.Forms.Panel()
        Me.lblSourceDrive = New System.Windows.Forms.Label()
        Me.cmbSourceDrive = New System.Windows.Forms.ComboBox()
        Me.lblDestDrive = New System.Windows.Forms.Label()
        Me.cmbDestDrive = New System.Windows.Forms.ComboBox()
        Me.chkReformatSwapBeforeImageBackup = New System.Windows.Forms.CheckBox()
        Me.LabelConfigureDrives = New System.Windows.Forms.Label()
        Me.LabelModifyConfiguration = New System.Windows.Forms.Label()
        Me.GroupBoxFreguncy = New Infragistics.Win.Misc.UltraGroupBox()
        Me.LabelImageFrequncy = New System.Windows.Forms.Label()
        Me.LabelSnapShot = New System.Windows.Forms.Label()
        Me.LabelSnopShotFrequency = New System.Windows.Forms.Label()
        Me.LabelNextImageRun = New System.Windows.Forms.Label()
        Me.LabelNextRunSnapShot = New System.Windows.Forms.Label()
        Me.LabelNextSnapShotRun = New System.Windows.Forms.Label()
        Me.PanelSchedule = New System.Windows.Forms.Panel()
        Me.RbtDaily = New System.Windows.Forms.RadioButton()
        Me.RdbWeekly = New System.Windows.Forms.RadioButton()
        Me.RdbMontly = New System.Windows.Forms.RadioButton()
        Me.picSchedStartBg = New System.Windows.Forms.PictureBox()
        Me.dtBackupTime = New System.Windows.Forms.DateTimePicker()
        Me.dtBackupDate = New System.Windows.Forms.DateTimePicker()
        Me.GroupBoxDays = New System.Windows.Forms.GroupBox()
        Me.RadioButtonMonday = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTuesday = New System.Windows.Forms.RadioButton()
        Me.RadioButtonWednesday = New System.Windows.Forms.RadioButton()
        Me.RadioButtonThursday = New System.Windows.Forms.RadioButton()
        Me.RadioButtonFriday = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSaturday = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSunday = New System.Windows.Forms.RadioButton()
        Me.CbSnapShotFrequncy = New System.Windows.Forms.ComboBox()
        Me.PanelHistory = New System.Windows.Forms.Panel()
        Me.SwitchToCalanderView = New System.Windows.Forms.LinkLabel()
        Me.ugrdImageSnapHistory = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.PanelHistory2 = New System.Windows.Forms.Panel()
        Me.SwitchToTreeView = New System.Windows.Forms.LinkLabel()
        Me.CBoxHistoryBackupDrive = New System.Windows.Forms.ComboBox()
        Me.CBoxHistroy2UserId = New System.Windows.Forms.ComboBox()
        Me.MonthCalendarRestorePoints = New System.Windows.Forms.MonthCalendar()
        Me.ListBoxImagesTime = New System.Windows.Forms.ListBox()
        Me.PanelConsolidateSnapshots = New System.Windows.Forms.Panel()
        Me.lblBackupDrive2 = New System.Windows.Forms.Label()
        Me.cmbBackupDrive2 = New System.Windows.Forms.ComboBox()
        Me.lblComputerName2 = New System.Windows.Forms.Label()
        Me.cmbUserIdName2 = New System.Windows.Forms.ComboBox()
        Me.lblVolume2 = New System.Windows.Forms.Label()
        Me.cmbVolume2 = New System.Windows.Forms.ComboBox()
        Me.lblImageBackup2 = New System.Windows.Forms.Label()
        Me.cmbImageBackup2 = New System.Windows.Forms.ComboBox()
        Me.lblSnapshot2 = New System.Windows.Forms.Label()
        Me.cmbSnapshot2 = New System.Windows.Forms.ComboBox()
        Me.PanelArchive = New System.Windows.Forms.Panel()
        Me.RbArchiveDataToLocalVolume = New System.Windows.Forms.RadioButton()
        Me.RbArchiveDataToFTP = New System.Windows.Forms.RadioButton()
        Me.ComBArchiveToLocalVolume = New System.Windows.Forms.ComboBox()
        Me.ComBArchiveToFTP = New System.Windows.Forms.ComboBox()
        Me.PanelChooseRestoreType = New System.Windows.Forms.Panel()
        Me.RbRestoreImage = New System.Windows.Forms.RadioButton()
        Me.RbRestoreFile = New System.Windows.Forms.RadioButton()
        Me.RbRestoreEmail = New System.Windows.Forms.RadioButton()
        Me.PanelImageRestore = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CbDriveToRestoreFrom = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CbRestoreUserId = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CbRestoreImageDate = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CbSnapShotDate = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CbRetoreTragetDriveList = New System.Windows.Forms.ComboBox()
        Me.LabelImageRestoreDriveList = New System.Windows.Forms.Label()
        Me.lblTargetDriveIndex = New System.Windows.Forms.Label()
        Me.PanelMessages = New System.Windows.Forms.Panel()
        Me.PanelSelectFiles2 = New System.Windows.Forms.Panel()
        Me.tvJobListFiles = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.PicContentFrame = New System.Windows.Forms.PictureBox()
        Me.PicBackGrayed = New System.Windows.Forms.PictureBox()
        Me.PicBack = New System.Windows.Forms.PictureBox()
        Me.PicNextGrayed = New System.Windows.Forms.PictureBox()
        Me.PicNext = New System.Windows.Forms.PictureBox()
        Me.PicCancelGrayed = New System.Windows.Forms.PictureBox()
        Me.PicCancel = New System.Windows.Forms.PictureBox()
        Me.lblStatusPanel = New System.Windows.Forms.Label()
        Me.UltraExplorerBarContainerControl1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.RTBoxHome = New System.Windows.Forms.RichTextBox()
        Me.UltraExplorerBarContainerControl3 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.RTBoxRebuild = New System.Windows.Forms.RichTextBox()
        Me.UltraExplorerBarContainerControl2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.RTBoxConfiguration = New System.Windows.Forms.RichTextBox()
        Me.UltraExplorerBarContainerControl4 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.RTBoxInformation = New System.Windows.Forms.RichTextBox()
        Me.MainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.DraggingTimer = New System.Windows.Forms.Timer(Me.components)
        Me.UnitSerialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.ToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.ContextMenuStripPercent = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuChannelProperties = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuHostProperties = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuDowngradBios = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuUnMount = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmuUgrdImageSnapHistory = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImageMenuTools = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuFile = New System.Windows.Forms.MenuItem()
        Me.mnuCloseApp = New System.Windows.Forms.MenuItem()
        Me.MenuFileDiv2 = New System.Windows.Forms.MenuItem()
        Me.mnuExitApp = New System.Windows.Forms.MenuItem()
        Me.MenuEdit = New System.Windows.Forms.MenuItem()
        Me.mnuPreferences = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuConfigureEmail = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuHardwareProperties = New System.Windows.Forms.MenuItem()
        Me.MenuTools = New System.Windows.Forms.MenuItem()
        Me.MenuItemQuickBackup = New System.Windows.Forms.MenuItem()
        Me.MnuQuickSnapshot = New System.Windows.Forms.MenuItem()
        Me.MnuDiskCopy = New System.Windows.Forms.MenuItem()
        Me.mnuDiv4 = New System.Windows.Forms.MenuItem()
        Me.MenuItemTools = New System.Windows.Forms.MenuItem()
        Me.MenuItemSwapSpecific = New System.Windows.Forms.MenuItem()
        Me.mmuSwapProperties = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mmuFirmwareUpgrade = New System.Windows.Forms.MenuItem()
        Me.mnuToolsDiv2 = New System.Windows.Forms.MenuItem()
        Me.mnuCreateRecoveryCD = New System.Windows.Forms.MenuItem()
        Me.mnuConsolidateSnapshots = New System.Windows.Forms.MenuItem()
        Me.mnuApplySnapshots = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuViewApplicationLog = New System.Windows.Forms.MenuItem()
        Me.mnuViewMonitorLogs = New System.Windows.Forms.MenuItem()
        Me.mnuViewDLLLogs = New System.Windows.Forms.MenuItem()
        Me.mnuViewEzMountLogs = New System.Windows.Forms.MenuItem()
        Me.MenuViewDupliDiskLog = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.mnuClearApplicationLogs = New System.Windows.Forms.MenuItem()
        Me.mnuClearMonitorLogs = New System.Windows.Forms.MenuItem()
        Me.mnuClearDLLLogs = New System.Windows.Forms.MenuItem()
        Me.mnuClearEzMountLogs = New System.Windows.Forms.MenuItem()
        Me.MenuClearDupliDiskLogs = New System.Windows.Forms.MenuItem()
        Me.MenuUnMount = New System.Windows.Forms.MenuItem()
        Me.MenuHelp = New System.Windows.Forms.MenuItem()
        Me.mnuHelpTopics = New System.Windows.Forms.MenuItem()
        Me.mnuDiv5 = New System.Windows.Forms.MenuItem()
        Me.mnuCheckForUpdates = New System.Windows.Forms.MenuItem()
        Me.mnuRegisterApp = New System.Windows.Forms.MenuItem()
        Me.mnuPurchaseLicense = New System.Windows.Forms.MenuItem()
        Me.mnuGetTechSupport = New System.Windows.Forms.MenuItem()
        Me.mnuSendLogs = New System.Windows.Forms.MenuItem()
        Me.mnuBrireliaHomePage = New System.Windows.Forms.MenuItem()
        Me.mnuDiv6 = New System.Windows.Forms.MenuItem()
        Me.mnuAboutApp = New System.Windows.Forms.MenuItem()
        Me.PanelRaidDevices.SuspendLayout()
        Me.PanelDupli.SuspendLayout()
        Me.PanelConfigurationTabControl.SuspendLayout()
        Me.UltraTabControl.SuspendLayout()
        Me.UltraTabArrayControl.SuspendLayout()
        Me.UltraTabGeneralControl.SuspendLayout()
        Me.UltraTabStartupControl.SuspendLayout()
        Me.UltraTabBuzzerControl.SuspendLayout()
        Me.UltraTabRaidControl.SuspendLayout()
        Me.UltraTabHostControl.SuspendLayout()
        Me.UltraTabChannelProperties.SuspendLayout()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.PanelProgressBar.SuspendLayout()
        Me.PicDuplicatorAnimation.SuspendLayout()
        Me.PicEzDuplicator1to2.SuspendLayout()
        Me.PicEzDuplicator.SuspendLayout()
        Me.PicFormatingVolume.SuspendLayout()
        Me.PicDownLoadingFrimware.SuspendLayout()
        Me.PanelCopyDrive.SuspendLayout()
        Me.PanelAboutEzBackup.SuspendLayout()
        Me.PanelPreferaces.SuspendLayout()
        Me.PanelFrimWareUpgrade.SuspendLayout()
        Me.PanelHardwareProperties.SuspendLayout()
        Me.PanelSwapHardwareProperty.SuspendLayout()
        Me.PanelConfiguration.SuspendLayout()
        Me.GroupBoxFreguncy.SuspendLayout()
        Me.PanelSchedule.SuspendLayout()
        Me.GroupBoxDays.SuspendLayout()
        Me.PanelHistory.SuspendLayout()
        Me.PanelHistory2.SuspendLayout()
        Me.PanelConsolidateSnapshots.SuspendLayout()
        Me.PanelArchive.SuspendLayout()
        Me.PanelChooseRestoreType.SuspendLayout()
        Me.PanelImageRestore.SuspendLayout()
        Me.PanelSelectFiles2.SuspendLayout()
        Me.UltraExplorerBarContainerControl1.SuspendLayout()
        Me.UltraExplorerBarContainerControl3.SuspendLayout()
        Me.UltraExplorerBarContainerControl2.SuspendLayout()
        Me.UltraExplorerBarContainerControl4.SuspendLayout()
        CType(Me.Picture_Dupli, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PriDisk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RebuildDir, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MirDisk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Channel1Led, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Channel2Led, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Channel3Led, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Help_GeneralTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Help_StartupTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Help_BuzzerTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownPercentToCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownRejectCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownRebuildRealeaseTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Help_RaidTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownHostMaxRetry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Help_HostTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericChannelTimeOut1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericChannelTimeOut2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericChannelSoftErrorThreshold1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericChannelSoftErrorThreshold2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericChannelResponseTimeThreshold1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericChannelResponseTimeThreshold2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Help_ChannelsTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownPercentToDuplicate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SaveConfigurationSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RestoreFactoryDefault, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBRebuildDirection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Duplicator1_2_TargetDrive1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Duplicator1_2_TargetDrive2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSchedStartBg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicContentFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBackGrayed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicNextGrayed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicNext, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicCancelGrayed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'uxplbarNavigationBar
        '
        UltraExplorerBarGroup1.Container = Me.UltraExplorerBarContainerControl1
        UltraExplorerBarGroup1.Key = "Home"
        UltraExplorerBarGroup1.Text = "Home"
        UltraExplorerBarGroup2.Container = Me.UltraExplorerBarContainerControl3
        UltraExplorerBarGroup2.Key = "Rebuild"
        UltraExplorerBarGroup2.Text = "Rebuild"
        UltraExplorerBarGroup3.Container = Me.UltraExplorerBarContainerControl2
        UltraExplorerBarGroup3.Key = "Configuration"
        UltraExplorerBarGroup3.Text = "Configuration"
        UltraExplorerBarGroup4.Container = Me.UltraExplorerBarContainerControl4
        UltraExplorerBarGroup4.Key = "Information"
        UltraExplorerBarGroup4.Text = "Information"
        UltraExplorerBarGroup5.Key = "Dummy"
        UltraExplorerBarGroup5.Text = "Dummy"
        UltraExplorerBarGroup5.Visible = False
        Me.uxplbarNavigationBar.Controls.Add(Me.UltraExplorerBarContainerControl1)
        Me.uxplbarNavigationBar.Controls.Add(Me.UltraExplorerBarContainerControl3)
        Me.uxplbarNavigationBar.Controls.Add(Me.UltraExplorerBarContainerControl2)
        Me.uxplbarNavigationBar.Controls.Add(Me.UltraExplorerBarContainerControl4)
        Me.uxplbarNavigationBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.uxplbarNavigationBar.Location = New System.Drawing.Point(0, 0)
        Me.uxplbarNavigationBar.Name = "uxplbarNavigationBar"
        Me.uxplbarNavigationBar.Size = New System.Drawing.Size(200, 620)
        Me.uxplbarNavigationBar.TabIndex = 0
        Me.uxplbarNavigationBar.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1, UltraExplorerBarGroup2, UltraExplorerBarGroup3, UltraExplorerBarGroup4, UltraExplorerBarGroup5})
        '
        'PanelRaidDevices
        '
        Me.PanelRaidDevices.Controls.Add(Me.PanelDupli)
        Me.PanelRaidDevices.Controls.Add(Me.PanelDupliDisks)
        Me.PanelRaidDevices.Location = New System.Drawing.Point(205, 5)
        Me.PanelRaidDevices.Name = "PanelRaidDevices"
        Me.PanelRaidDevices.Size = New System.Drawing.Size(650, 520)
        Me.PanelRaidDevices.TabIndex = 1
        '
        'PanelDupli
        '
        Me.PanelDupli.Controls.Add(Me.Picture_Dupli)
        Me.PanelDupli.Controls.Add(Me.PriDisk)
        Me.PanelDupli.Controls.Add(Me.RebuildDir)
        Me.PanelDupli.Controls.Add(Me.MirDisk)
        Me.PanelDupli.Controls.Add(Me.Channel1Led)
        Me.PanelDupli.Controls.Add(Me.Channel2Led)
        Me.PanelDupli.Controls.Add(Me.Channel3Led)
        Me.PanelDupli.Controls.Add(Me.UltraProgressRebuild)
        Me.PanelDupli.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelDupli.Location = New System.Drawing.Point(10, 10)
        Me.PanelDupli.Name = "PanelDupli"
        Me.PanelDupli.Size = New System.Drawing.Size(340, 160)
        Me.PanelDupli.TabIndex = 0
        Me.PanelDupli.Visible = False
        '
        'Picture_Dupli
        '
        Me.Picture_Dupli.Location = New System.Drawing.Point(10, 10)
        Me.Picture_Dupli.Name = "Picture_Dupli"
        Me.Picture_Dupli.Size = New System.Drawing.Size(120, 100)
        Me.Picture_Dupli.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picture_Dupli.TabIndex = 0
        '
        'PriDisk
        '
        Me.PriDisk.Location = New System.Drawing.Point(140, 10)
        Me.PriDisk.Name = "PriDisk"
        Me.PriDisk.Size = New System.Drawing.Size(60, 70)
        Me.PriDisk.TabIndex = 1
        '
        'RebuildDir
        '
        Me.RebuildDir.Location = New System.Drawing.Point(200, 35)
        Me.RebuildDir.Name = "RebuildDir"
        Me.RebuildDir.Size = New System.Drawing.Size(20, 20)
        Me.RebuildDir.TabIndex = 2
        '
        'MirDisk
        '
        Me.MirDisk.Location = New System.Drawing.Point(220, 10)
        Me.MirDisk.Name = "MirDisk"
        Me.MirDisk.Size = New System.Drawing.Size(60, 70)
        Me.MirDisk.TabIndex = 3
        '
        'Channel1Led
        '
        Me.Channel1Led.Location = New System.Drawing.Point(162, 85)
        Me.Channel1Led.Name = "Channel1Led"
        Me.Channel1Led.Size = New System.Drawing.Size(16, 16)
        Me.Channel1Led.TabIndex = 4
        '
        'Channel2Led
        '
        Me.Channel2Led.Location = New System.Drawing.Point(242, 85)
        Me.Channel2Led.Name = "Channel2Led"
        Me.Channel2Led.Size = New System.Drawing.Size(16, 16)
        Me.Channel2Led.TabIndex = 5
        '
        'Channel3Led
        '
        Me.Channel3Led.Location = New System.Drawing.Point(62, 115)
        Me.Channel3Led.Name = "Channel3Led"
        Me.Channel3Led.Size = New System.Drawing.Size(16, 16)
        Me.Channel3Led.TabIndex = 6
        '
        'UltraProgressRebuild
        '
        Me.UltraProgressRebuild.Location = New System.Drawing.Point(10, 137)
        Me.UltraProgressRebuild.Name = "UltraProgressRebuild"
        Me.UltraProgressRebuild.Size = New System.Drawing.Size(318, 16)
        Me.UltraProgressRebuild.TabIndex = 7
        '
        'PanelDupliDisks
        '
        Me.PanelDupliDisks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDupliDisks.Location = New System.Drawing.Point(0, 0)
        Me.PanelDupliDisks.Name = "PanelDupliDisks"
        Me.PanelDupliDisks.Size = New System.Drawing.Size(650, 520)
        Me.PanelDupliDisks.TabIndex = 1
        '
        'PanelConfigurationTabControl
        '
        Me.PanelConfigurationTabControl.Controls.Add(Me.UltraTabControl)
        Me.PanelConfigurationTabControl.Controls.Add(Me.SaveConfigurationSetting)
        Me.PanelConfigurationTabControl.Controls.Add(Me.RestoreFactoryDefault)
        Me.PanelConfigurationTabControl.Location = New System.Drawing.Point(205, 5)
        Me.PanelConfigurationTabControl.Name = "PanelConfigurationTabControl"
        Me.PanelConfigurationTabControl.Size = New System.Drawing.Size(650, 520)
        Me.PanelConfigurationTabControl.TabIndex = 2
        '
        'UltraTabControl
        '
        UltraTab1.Key = "Array"
        UltraTab1.TabPage = Me.UltraTabArrayControl
        UltraTab1.Text = "Array"
        UltraTab2.Key = "General"
        UltraTab2.TabPage = Me.UltraTabGeneralControl
        UltraTab2.Text = "General"
        UltraTab3.Key = "Startup"
        UltraTab3.TabPage = Me.UltraTabStartupControl
        UltraTab3.Text = "Startup"
        UltraTab4.Key = "Buzzer"
        UltraTab4.TabPage = Me.UltraTabBuzzerControl
        UltraTab4.Text = "Buzzer"
        UltraTab5.Key = "RaidUnit"
        UltraTab5.TabPage = Me.UltraTabRaidControl
        UltraTab5.Text = "RAID Unit"
        UltraTab6.Key = "HostUnit"
        UltraTab6.TabPage = Me.UltraTabHostControl
        UltraTab6.Text = "Host Unit"
        UltraTab7.Key = "Channels"
        UltraTab7.TabPage = Me.UltraTabChannelProperties
        UltraTab7.Text = "Channels"
        UltraTab7.Visible = False
        UltraTab8.Key = "Duplicator"
        UltraTab8.TabPage = Me.UltraTabPageControl1
        UltraTab8.Text = "Duplicator"
        Me.UltraTabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl.Controls.Add(Me.UltraTabArrayControl)
        Me.UltraTabControl.Controls.Add(Me.UltraTabGeneralControl)
        Me.UltraTabControl.Controls.Add(Me.UltraTabStartupControl)
        Me.UltraTabControl.Controls.Add(Me.UltraTabBuzzerControl)
        Me.UltraTabControl.Controls.Add(Me.UltraTabRaidControl)
        Me.UltraTabControl.Controls.Add(Me.UltraTabHostControl)
        Me.UltraTabControl.Controls.Add(Me.UltraTabChannelProperties)
        Me.UltraTabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl.Location = New System.Drawing.Point(10, 10)
        Me.UltraTabControl.Name = "UltraTabControl"
        Me.UltraTabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl.Size = New System.Drawing.Size(630, 440)
        Me.UltraTabControl.TabIndex = 0
        Me.UltraTabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6, UltraTab7, UltraTab8})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(622, 414)
        Me.UltraTabSharedControlsPage1.TabIndex = 0
        '
        'UltraTabArrayControl
        '
        Me.UltraTabArrayControl.Controls.Add(Me.Label6)
        Me.UltraTabArrayControl.Controls.Add(Me.LabelArrayType)
        Me.UltraTabArrayControl.Controls.Add(Me.Label40)
        Me.UltraTabArrayControl.Controls.Add(Me.LabelArrayStatus)
        Me.UltraTabArrayControl.Controls.Add(Me.Label41)
        Me.UltraTabArrayControl.Controls.Add(Me.LabelReadWriteMode_1)
        Me.UltraTabArrayControl.Controls.Add(Me.LabelChannel1Info)
        Me.UltraTabArrayControl.Controls.Add(Me.Label42)
        Me.UltraTabArrayControl.Controls.Add(Me.LabelReadWriteMode_2)
        Me.UltraTabArrayControl.Controls.Add(Me.LabelChannel2Info)
        Me.UltraTabArrayControl.Controls.Add(Me.Label43)
        Me.UltraTabArrayControl.Controls.Add(Me.LabelMirrorStatus)
        Me.UltraTabArrayControl.ContextMenuStrip = Me.ContextMenuChannelProperties
        Me.UltraTabArrayControl.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabArrayControl.Name = "UltraTabArrayControl"
        Me.UltraTabArrayControl.Size = New System.Drawing.Size(622, 414)
        Me.UltraTabArrayControl.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(15, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(180, 20)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Array type:"
        '
        'LabelArrayType
        '
        Me.LabelArrayType.Location = New System.Drawing.Point(200, 15)
        Me.LabelArrayType.Name = "LabelArrayType"
        Me.LabelArrayType.Size = New System.Drawing.Size(260, 21)
        Me.LabelArrayType.TabIndex = 1
        Me.LabelArrayType.Text = ""
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(15, 48)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(180, 20)
        Me.Label40.TabIndex = 2
        Me.Label40.Text = "Array status:"
        '
        'LabelArrayStatus
        '
        Me.LabelArrayStatus.Location = New System.Drawing.Point(200, 45)
        Me.LabelArrayStatus.Name = "LabelArrayStatus"
        Me.LabelArrayStatus.Size = New System.Drawing.Size(260, 21)
        Me.LabelArrayStatus.TabIndex = 3
        Me.LabelArrayStatus.Text = ""
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(15, 78)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(180, 20)
        Me.Label41.TabIndex = 4
        Me.Label41.Text = "Channel 1"
        '
        'LabelReadWriteMode_1
        '
        Me.LabelReadWriteMode_1.Location = New System.Drawing.Point(200, 78)
        Me.LabelReadWriteMode_1.Name = "LabelReadWriteMode_1"
        Me.LabelReadWriteMode_1.Size = New System.Drawing.Size(50, 20)
        Me.LabelReadWriteMode_1.TabIndex = 5
        Me.LabelReadWriteMode_1.Text = ""
        '
        'LabelChannel1Info
        '
        Me.LabelChannel1Info.Location = New System.Drawing.Point(255, 78)
        Me.LabelChannel1Info.Name = "LabelChannel1Info"
        Me.LabelChannel1Info.Size = New System.Drawing.Size(340, 20)
        Me.LabelChannel1Info.TabIndex = 6
        Me.LabelChannel1Info.Text = ""
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(15, 108)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(180, 20)
        Me.Label42.TabIndex = 7
        Me.Label42.Text = "Channel 2"
        '
        'LabelReadWriteMode_2
        '
        Me.LabelReadWriteMode_2.Location = New System.Drawing.Point(200, 108)
        Me.LabelReadWriteMode_2.Name = "LabelReadWriteMode_2"
        Me.LabelReadWriteMode_2.Size = New System.Drawing.Size(50, 20)
        Me.LabelReadWriteMode_2.TabIndex = 8
        Me.LabelReadWriteMode_2.Text = ""
        '
        'LabelChannel2Info
        '
        Me.LabelChannel2Info.Location = New System.Drawing.Point(255, 108)
        Me.LabelChannel2Info.Name = "LabelChannel2Info"
        Me.LabelChannel2Info.Size = New System.Drawing.Size(340, 20)
        Me.LabelChannel2Info.TabIndex = 9
        Me.LabelChannel2Info.Text = ""
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(15, 138)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(180, 20)
        Me.Label43.TabIndex = 10
        Me.Label43.Text = "Mirror status:"
        '
        'LabelMirrorStatus
        '
        Me.LabelMirrorStatus.Location = New System.Drawing.Point(200, 135)
        Me.LabelMirrorStatus.Name = "LabelMirrorStatus"
        Me.LabelMirrorStatus.Size = New System.Drawing.Size(260, 21)
        Me.LabelMirrorStatus.TabIndex = 11
        Me.LabelMirrorStatus.Text = ""
        '
        'UltraTabGeneralControl
        '
        Me.UltraTabGeneralControl.Controls.Add(Me.Label56)
        Me.UltraTabGeneralControl.Controls.Add(Me.GeneralProductType)
        Me.UltraTabGeneralControl.Controls.Add(Me.Label49)
        Me.UltraTabGeneralControl.Controls.Add(Me.GeneralSerailNumber)
        Me.UltraTabGeneralControl.Controls.Add(Me.Label47)
        Me.UltraTabGeneralControl.Controls.Add(Me.GeneralInterffaceType)
        Me.UltraTabGeneralControl.Controls.Add(Me.Label59)
        Me.UltraTabGeneralControl.Controls.Add(Me.GeneralHostConnection)
        Me.UltraTabGeneralControl.Controls.Add(Me.Label58)
        Me.UltraTabGeneralControl.Controls.Add(Me.GeneralBaseFirmware)
        Me.UltraTabGeneralControl.Controls.Add(Me.Label57)
        Me.UltraTabGeneralControl.Controls.Add(Me.GeneralFirmwarUpgrade)
        Me.UltraTabGeneralControl.Controls.Add(Me.Help_GeneralTab)
        Me.UltraTabGeneralControl.ContextMenuStrip = Me.ContextMenuHostProperties
        Me.UltraTabGeneralControl.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabGeneralControl.Name = "UltraTabGeneralControl"
        Me.UltraTabGeneralControl.Size = New System.Drawing.Size(622, 414)
        Me.UltraTabGeneralControl.TabIndex = 2
        '
        'Label56
        '
        Me.Label56.Location = New System.Drawing.Point(15, 18)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(180, 20)
        Me.Label56.TabIndex = 0
        Me.Label56.Text = "Product type:"
        '
        'GeneralProductType
        '
        Me.GeneralProductType.Location = New System.Drawing.Point(200, 15)
        Me.GeneralProductType.Name = "GeneralProductType"
        Me.GeneralProductType.Size = New System.Drawing.Size(340, 21)
        Me.GeneralProductType.TabIndex = 1
        Me.GeneralProductType.Text = ""
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(15, 48)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(180, 20)
        Me.Label49.TabIndex = 2
        Me.Label49.Text = "Serial number:"
        '
        'GeneralSerailNumber
        '
        Me.GeneralSerailNumber.Location = New System.Drawing.Point(200, 45)
        Me.GeneralSerailNumber.Name = "GeneralSerailNumber"
        Me.GeneralSerailNumber.Size = New System.Drawing.Size(340, 21)
        Me.GeneralSerailNumber.TabIndex = 3
        Me.GeneralSerailNumber.Text = ""
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(15, 78)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(180, 20)
        Me.Label47.TabIndex = 4
        Me.Label47.Text = "Interface:"
        '
        'GeneralInterffaceType
        '
        Me.GeneralInterffaceType.Location = New System.Drawing.Point(200, 75)
        Me.GeneralInterffaceType.Name = "GeneralInterffaceType"
        Me.GeneralInterffaceType.Size = New System.Drawing.Size(340, 21)
        Me.GeneralInterffaceType.TabIndex = 5
        Me.GeneralInterffaceType.Text = ""
        '
        'Label59
        '
        Me.Label59.Location = New System.Drawing.Point(15, 108)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(180, 20)
        Me.Label59.TabIndex = 6
        Me.Label59.Text = "Host connection:"
        '
        'GeneralHostConnection
        '
        Me.GeneralHostConnection.Location = New System.Drawing.Point(200, 105)
        Me.GeneralHostConnection.Name = "GeneralHostConnection"
        Me.GeneralHostConnection.Size = New System.Drawing.Size(340, 21)
        Me.GeneralHostConnection.TabIndex = 7
        Me.GeneralHostConnection.Text = ""
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(15, 138)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(180, 20)
        Me.Label58.TabIndex = 8
        Me.Label58.Text = "Base firmware:"
        '
        'GeneralBaseFirmware
        '
        Me.GeneralBaseFirmware.ContextMenuStrip = Me.ContextMenuDowngradBios
        Me.GeneralBaseFirmware.Location = New System.Drawing.Point(200, 135)
        Me.GeneralBaseFirmware.Name = "GeneralBaseFirmware"
        Me.GeneralBaseFirmware.Size = New System.Drawing.Size(340, 21)
        Me.GeneralBaseFirmware.TabIndex = 9
        Me.GeneralBaseFirmware.Text = ""
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(15, 168)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(180, 20)
        Me.Label57.TabIndex = 10
        Me.Label57.Text = "Upgrade firmware:"
        '
        'GeneralFirmwarUpgrade
        '
        Me.GeneralFirmwarUpgrade.ContextMenuStrip = Me.ContextMenuDowngradBios
        Me.GeneralFirmwarUpgrade.Location = New System.Drawing.Point(200, 165)
        Me.GeneralFirmwarUpgrade.Name = "GeneralFirmwarUpgrade"
        Me.GeneralFirmwarUpgrade.Size = New System.Drawing.Size(340, 21)
        Me.GeneralFirmwarUpgrade.TabIndex = 11
        Me.GeneralFirmwarUpgrade.Text = ""
        '
        'Help_GeneralTab
        '
        Me.Help_GeneralTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Help_GeneralTab.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Help_GeneralTab.Location = New System.Drawing.Point(585, 10)
        Me.Help_GeneralTab.Name = "Help_GeneralTab"
        Me.Help_GeneralTab.Size = New System.Drawing.Size(24, 24)
        Me.Help_GeneralTab.TabIndex = 12
        '
        'UltraTabStartupControl
        '
        Me.UltraTabStartupControl.Controls.Add(Me.Label60)
        Me.UltraTabStartupControl.Controls.Add(Me.CBSerialPortOptions)
        Me.UltraTabStartupControl.Controls.Add(Me.Label61)
        Me.UltraTabStartupControl.Controls.Add(Me.CBImageTypeOptions)
        Me.UltraTabStartupControl.Controls.Add(Me.Label62)
        Me.UltraTabStartupControl.Controls.Add(Me.CBLazyDriveTypeOptions)
        Me.UltraTabStartupControl.Controls.Add(Me.Label63)
        Me.UltraTabStartupControl.Controls.Add(Me.CBImageLoggingOptions)
        Me.UltraTabStartupControl.Controls.Add(Me.Help_StartupTab)
        Me.UltraTabStartupControl.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabStartupControl.Name = "UltraTabStartupControl"
        Me.UltraTabStartupControl.Size = New System.Drawing.Size(622, 414)
        Me.UltraTabStartupControl.TabIndex = 3
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(15, 18)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(180, 20)
        Me.Label60.TabIndex = 0
        Me.Label60.Text = "Serial port baud rate:"
        '
        'CBSerialPortOptions
        '
        Me.CBSerialPortOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBSerialPortOptions.Location = New System.Drawing.Point(200, 15)
        Me.CBSerialPortOptions.Name = "CBSerialPortOptions"
        Me.CBSerialPortOptions.Size = New System.Drawing.Size(260, 21)
        Me.CBSerialPortOptions.TabIndex = 1
        '
        'Label61
        '
        Me.Label61.Location = New System.Drawing.Point(15, 48)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(180, 20)
        Me.Label61.TabIndex = 2
        Me.Label61.Text = "Copy type:"
        '
        'CBImageTypeOptions
        '
        Me.CBImageTypeOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBImageTypeOptions.Location = New System.Drawing.Point(200, 45)
        Me.CBImageTypeOptions.Name = "CBImageTypeOptions"
        Me.CBImageTypeOptions.Size = New System.Drawing.Size(260, 21)
        Me.CBImageTypeOptions.TabIndex = 3
        '
        'Label62
        '
        Me.Label62.Location = New System.Drawing.Point(15, 78)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(180, 20)
        Me.Label62.TabIndex = 4
        Me.Label62.Text = "Lazy drive delay:"
        '
        'CBLazyDriveTypeOptions
        '
        Me.CBLazyDriveTypeOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBLazyDriveTypeOptions.Location = New System.Drawing.Point(200, 75)
        Me.CBLazyDriveTypeOptions.Name = "CBLazyDriveTypeOptions"
        Me.CBLazyDriveTypeOptions.Size = New System.Drawing.Size(260, 21)
        Me.CBLazyDriveTypeOptions.TabIndex = 5
        '
        'Label63
        '
        Me.Label63.Location = New System.Drawing.Point(15, 108)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(180, 20)
        Me.Label63.TabIndex = 6
        Me.Label63.Text = "Information logging:"
        '
        'CBImageLoggingOptions
        '
        Me.CBImageLoggingOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBImageLoggingOptions.Location = New System.Drawing.Point(200, 105)
        Me.CBImageLoggingOptions.Name = "CBImageLoggingOptions"
        Me.CBImageLoggingOptions.Size = New System.Drawing.Size(260, 21)
        Me.CBImageLoggingOptions.TabIndex = 7
        '
        'Help_StartupTab
        '
        Me.Help_StartupTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Help_StartupTab.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Help_StartupTab.Location = New System.Drawing.Point(585, 10)
        Me.Help_StartupTab.Name = "Help_StartupTab"
        Me.Help_StartupTab.Size = New System.Drawing.Size(24, 24)
        Me.Help_StartupTab.TabIndex = 8
        '
        'UltraTabBuzzerControl
        '
        Me.UltraTabBuzzerControl.Controls.Add(Me.Label64)
        Me.UltraTabBuzzerControl.Controls.Add(Me.CBBuzzerModeControl)
        Me.UltraTabBuzzerControl.Controls.Add(Me.Label65)
        Me.UltraTabBuzzerControl.Controls.Add(Me.CBBuzzerOnTime)
        Me.UltraTabBuzzerControl.Controls.Add(Me.Label66)
        Me.UltraTabBuzzerControl.Controls.Add(Me.CBBuzzerOffTime)
        Me.UltraTabBuzzerControl.Controls.Add(Me.Label67)
        Me.UltraTabBuzzerControl.Controls.Add(Me.CBBuzzerOff)
        Me.UltraTabBuzzerControl.Controls.Add(Me.Label68)
        Me.UltraTabBuzzerControl.Controls.Add(Me.CBBeepAtStartupIfFail)
        Me.UltraTabBuzzerControl.Controls.Add(Me.Label69)
        Me.UltraTabBuzzerControl.Controls.Add(Me.CBBeepAtStartupIfSingle)
        Me.UltraTabBuzzerControl.Controls.Add(Me.Help_BuzzerTab)
        Me.UltraTabBuzzerControl.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabBuzzerControl.Name = "UltraTabBuzzerControl"
        Me.UltraTabBuzzerControl.Size = New System.Drawing.Size(622, 414)
        Me.UltraTabBuzzerControl.TabIndex = 4
        '
        'Label64
        '
        Me.Label64.Location = New System.Drawing.Point(15, 18)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(180, 20)
        Me.Label64.TabIndex = 0
        Me.Label64.Text = "Buzzer mode:"
        '
        'CBBuzzerModeControl
        '
        Me.CBBuzzerModeControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBuzzerModeControl.Location = New System.Drawing.Point(200, 15)
        Me.CBBuzzerModeControl.Name = "CBBuzzerModeControl"
        Me.CBBuzzerModeControl.Size = New System.Drawing.Size(260, 21)
        Me.CBBuzzerModeControl.TabIndex = 1
        '
        'Label65
        '
        Me.Label65.Location = New System.Drawing.Point(15, 48)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(180, 20)
        Me.Label65.TabIndex = 2
        Me.Label65.Text = "Beep on time:"
        '
        'CBBuzzerOnTime
        '
        Me.CBBuzzerOnTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBuzzerOnTime.Location = New System.Drawing.Point(200, 45)
        Me.CBBuzzerOnTime.Name = "CBBuzzerOnTime"
        Me.CBBuzzerOnTime.Size = New System.Drawing.Size(260, 21)
        Me.CBBuzzerOnTime.TabIndex = 3
        '
        'Label66
        '
        Me.Label66.Location = New System.Drawing.Point(15, 78)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(180, 20)
        Me.Label66.TabIndex = 4
        Me.Label66.Text = "Beep off time:"
        '
        'CBBuzzerOffTime
        '
        Me.CBBuzzerOffTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBuzzerOffTime.Location = New System.Drawing.Point(200, 75)
        Me.CBBuzzerOffTime.Name = "CBBuzzerOffTime"
        Me.CBBuzzerOffTime.Size = New System.Drawing.Size(260, 21)
        Me.CBBuzzerOffTime.TabIndex = 5
        '
        'Label67
        '
        Me.Label67.Location = New System.Drawing.Point(15, 108)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(180, 20)
        Me.Label67.TabIndex = 6
        Me.Label67.Text = "Buzzer off:"
        '
        'CBBuzzerOff
        '
        Me.CBBuzzerOff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBuzzerOff.Location = New System.Drawing.Point(200, 105)
        Me.CBBuzzerOff.Name = "CBBuzzerOff"
        Me.CBBuzzerOff.Size = New System.Drawing.Size(260, 21)
        Me.CBBuzzerOff.TabIndex = 7
        '
        'Label68
        '
        Me.Label68.Location = New System.Drawing.Point(15, 138)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(180, 20)
        Me.Label68.TabIndex = 8
        Me.Label68.Text = "Beep at startup if failed:"
        '
        'CBBeepAtStartupIfFail
        '
        Me.CBBeepAtStartupIfFail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBeepAtStartupIfFail.Location = New System.Drawing.Point(200, 135)
        Me.CBBeepAtStartupIfFail.Name = "CBBeepAtStartupIfFail"
        Me.CBBeepAtStartupIfFail.Size = New System.Drawing.Size(260, 21)
        Me.CBBeepAtStartupIfFail.TabIndex = 9
        '
        'Label69
        '
        Me.Label69.Location = New System.Drawing.Point(15, 168)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(180, 20)
        Me.Label69.TabIndex = 10
        Me.Label69.Text = "Beep at startup if single:"
        '
        'CBBeepAtStartupIfSingle
        '
        Me.CBBeepAtStartupIfSingle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBeepAtStartupIfSingle.Location = New System.Drawing.Point(200, 165)
        Me.CBBeepAtStartupIfSingle.Name = "CBBeepAtStartupIfSingle"
        Me.CBBeepAtStartupIfSingle.Size = New System.Drawing.Size(260, 21)
        Me.CBBeepAtStartupIfSingle.TabIndex = 11
        '
        'Help_BuzzerTab
        '
        Me.Help_BuzzerTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Help_BuzzerTab.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Help_BuzzerTab.Location = New System.Drawing.Point(585, 10)
        Me.Help_BuzzerTab.Name = "Help_BuzzerTab"
        Me.Help_BuzzerTab.Size = New System.Drawing.Size(24, 24)
        Me.Help_BuzzerTab.TabIndex = 12
        '
        'UltraTabRaidControl
        '
        Me.UltraTabRaidControl.Controls.Add(Me.Label71)
        Me.UltraTabRaidControl.Controls.Add(Me.NumericUpDownPercentToCopy)
        Me.UltraTabRaidControl.Controls.Add(Me.Label73)
        Me.UltraTabRaidControl.Controls.Add(Me.TBCopySize)
        Me.UltraTabRaidControl.Controls.Add(Me.Label74)
        Me.UltraTabRaidControl.Controls.Add(Me.CBCopyTolerance)
        Me.UltraTabRaidControl.Controls.Add(Me.Label75)
        Me.UltraTabRaidControl.Controls.Add(Me.NumericUpDownRejectCount)
        Me.UltraTabRaidControl.Controls.Add(Me.Label76)
        Me.UltraTabRaidControl.Controls.Add(Me.NumericUpDownRebuildRealeaseTime)
        Me.UltraTabRaidControl.Controls.Add(Me.Help_RaidTab)
        Me.UltraTabRaidControl.ContextMenuStrip = Me.ContextMenuStripPercent
        Me.UltraTabRaidControl.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabRaidControl.Name = "UltraTabRaidControl"
        Me.UltraTabRaidControl.Size = New System.Drawing.Size(622, 414)
        Me.UltraTabRaidControl.TabIndex = 5
        '
        'Label71
        '
        Me.Label71.Location = New System.Drawing.Point(15, 18)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(180, 20)
        Me.Label71.TabIndex = 0
        Me.Label71.Text = "Percent of drive to copy:"
        '
        'NumericUpDownPercentToCopy
        '
        Me.NumericUpDownPercentToCopy.Location = New System.Drawing.Point(200, 15)
        Me.NumericUpDownPercentToCopy.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDownPercentToCopy.Name = "NumericUpDownPercentToCopy"
        Me.NumericUpDownPercentToCopy.Size = New System.Drawing.Size(80, 21)
        Me.NumericUpDownPercentToCopy.TabIndex = 1
        '
        'Label73
        '
        Me.Label73.Location = New System.Drawing.Point(15, 48)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(180, 20)
        Me.Label73.TabIndex = 2
        Me.Label73.Text = "Copy size:"
        '
        'TBCopySize
        '
        Me.TBCopySize.Location = New System.Drawing.Point(200, 45)
        Me.TBCopySize.Name = "TBCopySize"
        Me.TBCopySize.ReadOnly = True
        Me.TBCopySize.Size = New System.Drawing.Size(160, 21)
        Me.TBCopySize.TabIndex = 3
        '
        'Label74
        '
        Me.Label74.Location = New System.Drawing.Point(15, 78)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(180, 20)
        Me.Label74.TabIndex = 4
        Me.Label74.Text = "Copy tolerance:"
        '
        'CBCopyTolerance
        '
        Me.CBCopyTolerance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBCopyTolerance.Location = New System.Drawing.Point(200, 75)
        Me.CBCopyTolerance.Name = "CBCopyTolerance"
        Me.CBCopyTolerance.Size = New System.Drawing.Size(260, 21)
        Me.CBCopyTolerance.TabIndex = 5
        '
        'Label75
        '
        Me.Label75.Location = New System.Drawing.Point(15, 108)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(180, 20)
        Me.Label75.TabIndex = 6
        Me.Label75.Text = "Reject count:"
        '
        'NumericUpDownRejectCount
        '
        Me.NumericUpDownRejectCount.Location = New System.Drawing.Point(200, 105)
        Me.NumericUpDownRejectCount.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownRejectCount.Name = "NumericUpDownRejectCount"
        Me.NumericUpDownRejectCount.Size = New System.Drawing.Size(80, 21)
        Me.NumericUpDownRejectCount.TabIndex = 7
        '
        'Label76
        '
        Me.Label76.Location = New System.Drawing.Point(15, 138)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(180, 20)
        Me.Label76.TabIndex = 8
        Me.Label76.Text = "Rebuild release time:"
        '
        'NumericUpDownRebuildRealeaseTime
        '
        Me.NumericUpDownRebuildRealeaseTime.Location = New System.Drawing.Point(200, 135)
        Me.NumericUpDownRebuildRealeaseTime.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownRebuildRealeaseTime.Name = "NumericUpDownRebuildRealeaseTime"
        Me.NumericUpDownRebuildRealeaseTime.Size = New System.Drawing.Size(80, 21)
        Me.NumericUpDownRebuildRealeaseTime.TabIndex = 9
        '
        'Help_RaidTab
        '
        Me.Help_RaidTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Help_RaidTab.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Help_RaidTab.Location = New System.Drawing.Point(585, 10)
        Me.Help_RaidTab.Name = "Help_RaidTab"
        Me.Help_RaidTab.Size = New System.Drawing.Size(24, 24)
        Me.Help_RaidTab.TabIndex = 10
        '
        'UltraTabHostControl
        '
        Me.UltraTabHostControl.Controls.Add(Me.Label77)
        Me.UltraTabHostControl.Controls.Add(Me.LabelHostConnection)
        Me.UltraTabHostControl.Controls.Add(Me.Label78)
        Me.UltraTabHostControl.Controls.Add(Me.CBHostSmartOperation)
        Me.UltraTabHostControl.Controls.Add(Me.Label80)
        Me.UltraTabHostControl.Controls.Add(Me.CBHostSmartAttribute)
        Me.UltraTabHostControl.Controls.Add(Me.Label81)
        Me.UltraTabHostControl.Controls.Add(Me.CBHostUdmaSupport)
        Me.UltraTabHostControl.Controls.Add(Me.Label82)
        Me.UltraTabHostControl.Controls.Add(Me.NumericUpDownHostMaxRetry)
        Me.UltraTabHostControl.Controls.Add(Me.Help_HostTab)
        Me.UltraTabHostControl.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabHostControl.Name = "UltraTabHostControl"
        Me.UltraTabHostControl.Size = New System.Drawing.Size(622, 414)
        Me.UltraTabHostControl.TabIndex = 6
        '
        'Label77
        '
        Me.Label77.Location = New System.Drawing.Point(15, 18)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(180, 20)
        Me.Label77.TabIndex = 0
        Me.Label77.Text = "Host connection:"
        '
        'LabelHostConnection
        '
        Me.LabelHostConnection.Location = New System.Drawing.Point(200, 15)
        Me.LabelHostConnection.Name = "LabelHostConnection"
        Me.LabelHostConnection.Size = New System.Drawing.Size(260, 21)
        Me.LabelHostConnection.TabIndex = 1
        Me.LabelHostConnection.Text = ""
        '
        'Label78
        '
        Me.Label78.Location = New System.Drawing.Point(15, 48)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(180, 20)
        Me.Label78.TabIndex = 2
        Me.Label78.Text = "SMART operation:"
        '
        'CBHostSmartOperation
        '
        Me.CBHostSmartOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBHostSmartOperation.Location = New System.Drawing.Point(200, 45)
        Me.CBHostSmartOperation.Name = "CBHostSmartOperation"
        Me.CBHostSmartOperation.Size = New System.Drawing.Size(260, 21)
        Me.CBHostSmartOperation.TabIndex = 3
        '
        'Label80
        '
        Me.Label80.Location = New System.Drawing.Point(15, 78)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(180, 20)
        Me.Label80.TabIndex = 4
        Me.Label80.Text = "SMART attribute:"
        '
        'CBHostSmartAttribute
        '
        Me.CBHostSmartAttribute.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBHostSmartAttribute.Location = New System.Drawing.Point(200, 75)
        Me.CBHostSmartAttribute.Name = "CBHostSmartAttribute"
        Me.CBHostSmartAttribute.Size = New System.Drawing.Size(260, 21)
        Me.CBHostSmartAttribute.TabIndex = 5
        '
        'Label81
        '
        Me.Label81.Location = New System.Drawing.Point(15, 108)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(180, 20)
        Me.Label81.TabIndex = 6
        Me.Label81.Text = "UDMA support:"
        '
        'CBHostUdmaSupport
        '
        Me.CBHostUdmaSupport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBHostUdmaSupport.Location = New System.Drawing.Point(200, 105)
        Me.CBHostUdmaSupport.Name = "CBHostUdmaSupport"
        Me.CBHostUdmaSupport.Size = New System.Drawing.Size(260, 21)
        Me.CBHostUdmaSupport.TabIndex = 7
        '
        'Label82
        '
        Me.Label82.Location = New System.Drawing.Point(15, 138)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(180, 20)
        Me.Label82.TabIndex = 8
        Me.Label82.Text = "Maximum host retries:"
        '
        'NumericUpDownHostMaxRetry
        '
        Me.NumericUpDownHostMaxRetry.Location = New System.Drawing.Point(200, 135)
        Me.NumericUpDownHostMaxRetry.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownHostMaxRetry.Name = "NumericUpDownHostMaxRetry"
        Me.NumericUpDownHostMaxRetry.Size = New System.Drawing.Size(80, 21)
        Me.NumericUpDownHostMaxRetry.TabIndex = 9
        '
        'Help_HostTab
        '
        Me.Help_HostTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Help_HostTab.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Help_HostTab.Location = New System.Drawing.Point(585, 10)
        Me.Help_HostTab.Name = "Help_HostTab"
        Me.Help_HostTab.Size = New System.Drawing.Size(24, 24)
        Me.Help_HostTab.TabIndex = 10
        '
        'UltraTabChannelProperties
        '
        Me.UltraTabChannelProperties.Controls.Add(Me.Label79)
        Me.UltraTabChannelProperties.Controls.Add(Me.Label87)
        Me.UltraTabChannelProperties.Controls.Add(Me.Label72)
        Me.UltraTabChannelProperties.Controls.Add(Me.CBChannelAutoScan1)
        Me.UltraTabChannelProperties.Controls.Add(Me.CBChannelAutoScan2)
        Me.UltraTabChannelProperties.Controls.Add(Me.Label48)
        Me.UltraTabChannelProperties.Controls.Add(Me.CBChannelInterrupt1)
        Me.UltraTabChannelProperties.Controls.Add(Me.CBChannelInterrupt2)
        Me.UltraTabChannelProperties.Controls.Add(Me.Label45)
        Me.UltraTabChannelProperties.Controls.Add(Me.NumericChannelTimeOut1)
        Me.UltraTabChannelProperties.Controls.Add(Me.NumericChannelTimeOut2)
        Me.UltraTabChannelProperties.Controls.Add(Me.Label44)
        Me.UltraTabChannelProperties.Controls.Add(Me.NumericChannelSoftErrorThreshold1)
        Me.UltraTabChannelProperties.Controls.Add(Me.NumericChannelSoftErrorThreshold2)
        Me.UltraTabChannelProperties.Controls.Add(Me.Label85)
        Me.UltraTabChannelProperties.Controls.Add(Me.NumericChannelResponseTimeThreshold1)
        Me.UltraTabChannelProperties.Controls.Add(Me.NumericChannelResponseTimeThreshold2)
        Me.UltraTabChannelProperties.Controls.Add(Me.Help_ChannelsTab)
        Me.UltraTabChannelProperties.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabChannelProperties.Name = "UltraTabChannelProperties"
        Me.UltraTabChannelProperties.Size = New System.Drawing.Size(622, 414)
        Me.UltraTabChannelProperties.TabIndex = 7
        '
        'Label79
        '
        Me.Label79.Location = New System.Drawing.Point(200, 15)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(130, 20)
        Me.Label79.TabIndex = 0
        Me.Label79.Text = "Channel 1"
        '
        'Label87
        '
        Me.Label87.Location = New System.Drawing.Point(340, 15)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(130, 20)
        Me.Label87.TabIndex = 1
        Me.Label87.Text = "Channel 2"
        '
        'Label72
        '
        Me.Label72.Location = New System.Drawing.Point(15, 43)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(180, 20)
        Me.Label72.TabIndex = 2
        Me.Label72.Text = "Auto scan:"
        '
        'CBChannelAutoScan1
        '
        Me.CBChannelAutoScan1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBChannelAutoScan1.Location = New System.Drawing.Point(200, 40)
        Me.CBChannelAutoScan1.Name = "CBChannelAutoScan1"
        Me.CBChannelAutoScan1.Size = New System.Drawing.Size(130, 21)
        Me.CBChannelAutoScan1.TabIndex = 3
        '
        'CBChannelAutoScan2
        '
        Me.CBChannelAutoScan2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBChannelAutoScan2.Location = New System.Drawing.Point(340, 40)
        Me.CBChannelAutoScan2.Name = "CBChannelAutoScan2"
        Me.CBChannelAutoScan2.Size = New System.Drawing.Size(130, 21)
        Me.CBChannelAutoScan2.TabIndex = 4
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(15, 73)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(180, 20)
        Me.Label48.TabIndex = 5
        Me.Label48.Text = "Interrupt:"
        '
        'CBChannelInterrupt1
        '
        Me.CBChannelInterrupt1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBChannelInterrupt1.Location = New System.Drawing.Point(200, 70)
        Me.CBChannelInterrupt1.Name = "CBChannelInterrupt1"
        Me.CBChannelInterrupt1.Size = New System.Drawing.Size(130, 21)
        Me.CBChannelInterrupt1.TabIndex = 6
        '
        'CBChannelInterrupt2
        '
        Me.CBChannelInterrupt2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBChannelInterrupt2.Location = New System.Drawing.Point(340, 70)
        Me.CBChannelInterrupt2.Name = "CBChannelInterrupt2"
        Me.CBChannelInterrupt2.Size = New System.Drawing.Size(130, 21)
        Me.CBChannelInterrupt2.TabIndex = 7
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(15, 103)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(180, 20)
        Me.Label45.TabIndex = 8
        Me.Label45.Text = "Time-out:"
        '
        'NumericChannelTimeOut1
        '
        Me.NumericChannelTimeOut1.Location = New System.Drawing.Point(200, 100)
        Me.NumericChannelTimeOut1.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumericChannelTimeOut1.Name = "NumericChannelTimeOut1"
        Me.NumericChannelTimeOut1.Size = New System.Drawing.Size(130, 21)
        Me.NumericChannelTimeOut1.TabIndex = 9
        '
        'NumericChannelTimeOut2
        '
        Me.NumericChannelTimeOut2.Location = New System.Drawing.Point(340, 100)
        Me.NumericChannelTimeOut2.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumericChannelTimeOut2.Name = "NumericChannelTimeOut2"
        Me.NumericChannelTimeOut2.Size = New System.Drawing.Size(130, 21)
        Me.NumericChannelTimeOut2.TabIndex = 10
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(15, 133)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(180, 20)
        Me.Label44.TabIndex = 11
        Me.Label44.Text = "Soft error threshold:"
        '
        'NumericChannelSoftErrorThreshold1
        '
        Me.NumericChannelSoftErrorThreshold1.Location = New System.Drawing.Point(200, 130)
        Me.NumericChannelSoftErrorThreshold1.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumericChannelSoftErrorThreshold1.Name = "NumericChannelSoftErrorThreshold1"
        Me.NumericChannelSoftErrorThreshold1.Size = New System.Drawing.Size(130, 21)
        Me.NumericChannelSoftErrorThreshold1.TabIndex = 12
        '
        'NumericChannelSoftErrorThreshold2
        '
        Me.NumericChannelSoftErrorThreshold2.Location = New System.Drawing.Point(340, 130)
        Me.NumericChannelSoftErrorThreshold2.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumericChannelSoftErrorThreshold2.Name = "NumericChannelSoftErrorThreshold2"
        Me.NumericChannelSoftErrorThreshold2.Size = New System.Drawing.Size(130, 21)
        Me.NumericChannelSoftErrorThreshold2.TabIndex = 13
        '
        'Label85
        '
        Me.Label85.Location = New System.Drawing.Point(15, 163)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(180, 20)
        Me.Label85.TabIndex = 14
        Me.Label85.Text = "Response time threshold:"
        '
        'NumericChannelResponseTimeThreshold1
        '
        Me.NumericChannelResponseTimeThreshold1.Location = New System.Drawing.Point(200, 160)
        Me.NumericChannelResponseTimeThreshold1.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumericChannelResponseTimeThreshold1.Name = "NumericChannelResponseTimeThreshold1"
        Me.NumericChannelResponseTimeThreshold1.Size = New System.Drawing.Size(130, 21)
        Me.NumericChannelResponseTimeThreshold1.TabIndex = 15
        '
        'NumericChannelResponseTimeThreshold2
        '
        Me.NumericChannelResponseTimeThreshold2.Location = New System.Drawing.Point(340, 160)
        Me.NumericChannelResponseTimeThreshold2.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumericChannelResponseTimeThreshold2.Name = "NumericChannelResponseTimeThreshold2"
        Me.NumericChannelResponseTimeThreshold2.Size = New System.Drawing.Size(130, 21)
        Me.NumericChannelResponseTimeThreshold2.TabIndex = 16
        '
        'Help_ChannelsTab
        '
        Me.Help_ChannelsTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Help_ChannelsTab.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Help_ChannelsTab.Location = New System.Drawing.Point(585, 10)
        Me.Help_ChannelsTab.Name = "Help_ChannelsTab"
        Me.Help_ChannelsTab.Size = New System.Drawing.Size(24, 24)
        Me.Help_ChannelsTab.TabIndex = 17
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Label104)
        Me.UltraTabPageControl1.Controls.Add(Me.CBDuplicationType)
        Me.UltraTabPageControl1.Controls.Add(Me.Label105)
        Me.UltraTabPageControl1.Controls.Add(Me.CBDuplicatorStyle)
        Me.UltraTabPageControl1.Controls.Add(Me.Label106)
        Me.UltraTabPageControl1.Controls.Add(Me.CB2Percent)
        Me.UltraTabPageControl1.Controls.Add(Me.Label96)
        Me.UltraTabPageControl1.Controls.Add(Me.NumericUpDownPercentToDuplicate)
        Me.UltraTabPageControl1.Controls.Add(Me.Label95)
        Me.UltraTabPageControl1.Controls.Add(Me.TBDuplicationSize)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(622, 414)
        Me.UltraTabPageControl1.TabIndex = 8
        '
        'Label104
        '
        Me.Label104.Location = New System.Drawing.Point(15, 18)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(180, 20)
        Me.Label104.TabIndex = 0
        Me.Label104.Text = "Duplication type:"
        '
        'CBDuplicationType
        '
        Me.CBDuplicationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBDuplicationType.Location = New System.Drawing.Point(200, 15)
        Me.CBDuplicationType.Name = "CBDuplicationType"
        Me.CBDuplicationType.Size = New System.Drawing.Size(260, 21)
        Me.CBDuplicationType.TabIndex = 1
        '
        'Label105
        '
        Me.Label105.Location = New System.Drawing.Point(15, 48)
        Me.Label105.Name = "Label105"
        Me.Label105.Size = New System.Drawing.Size(180, 20)
        Me.Label105.TabIndex = 2
        Me.Label105.Text = "Duplicator style:"
        '
        'CBDuplicatorStyle
        '
        Me.CBDuplicatorStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBDuplicatorStyle.Location = New System.Drawing.Point(200, 45)
        Me.CBDuplicatorStyle.Name = "CBDuplicatorStyle"
        Me.CBDuplicatorStyle.Size = New System.Drawing.Size(260, 21)
        Me.CBDuplicatorStyle.TabIndex = 3
        '
        'Label106
        '
        Me.Label106.Location = New System.Drawing.Point(15, 78)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(180, 20)
        Me.Label106.TabIndex = 4
        Me.Label106.Text = "Copy tolerance:"
        '
        'CB2Percent
        '
        Me.CB2Percent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB2Percent.Location = New System.Drawing.Point(200, 75)
        Me.CB2Percent.Name = "CB2Percent"
        Me.CB2Percent.Size = New System.Drawing.Size(260, 21)
        Me.CB2Percent.TabIndex = 5
        '
        'Label96
        '
        Me.Label96.Location = New System.Drawing.Point(15, 108)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(180, 20)
        Me.Label96.TabIndex = 6
        Me.Label96.Text = "Percent of drive to duplicate:"
        '
        'NumericUpDownPercentToDuplicate
        '
        Me.NumericUpDownPercentToDuplicate.Location = New System.Drawing.Point(200, 105)
        Me.NumericUpDownPercentToDuplicate.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDownPercentToDuplicate.Name = "NumericUpDownPercentToDuplicate"
        Me.NumericUpDownPercentToDuplicate.Size = New System.Drawing.Size(80, 21)
        Me.NumericUpDownPercentToDuplicate.TabIndex = 7
        '
        'Label95
        '
        Me.Label95.Location = New System.Drawing.Point(15, 138)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(180, 20)
        Me.Label95.TabIndex = 8
        Me.Label95.Text = "Duplication size:"
        '
        'TBDuplicationSize
        '
        Me.TBDuplicationSize.Location = New System.Drawing.Point(200, 135)
        Me.TBDuplicationSize.Name = "TBDuplicationSize"
        Me.TBDuplicationSize.ReadOnly = True
        Me.TBDuplicationSize.Size = New System.Drawing.Size(160, 21)
        Me.TBDuplicationSize.TabIndex = 9
        '
        'SaveConfigurationSetting
        '
        Me.SaveConfigurationSetting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SaveConfigurationSetting.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SaveConfigurationSetting.Location = New System.Drawing.Point(10, 460)
        Me.SaveConfigurationSetting.Name = "SaveConfigurationSetting"
        Me.SaveConfigurationSetting.Size = New System.Drawing.Size(32, 32)
        Me.SaveConfigurationSetting.TabIndex = 1
        Me.SaveConfigurationSetting.Visible = False
        '
        'RestoreFactoryDefault
        '
        Me.RestoreFactoryDefault.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RestoreFactoryDefault.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RestoreFactoryDefault.Location = New System.Drawing.Point(50, 460)
        Me.RestoreFactoryDefault.Name = "RestoreFactoryDefault"
        Me.RestoreFactoryDefault.Size = New System.Drawing.Size(32, 32)
        Me.RestoreFactoryDefault.TabIndex = 2
        Me.RestoreFactoryDefault.Visible = False
        '
        'PanelProgressBar
        '
        Me.PanelProgressBar.Controls.Add(Me.LabelProgressBarHeader)
        Me.PanelProgressBar.Controls.Add(Me.PicDuplicatorAnimation)
        Me.PanelProgressBar.Controls.Add(Me.PicEzDuplicator1to2)
        Me.PanelProgressBar.Controls.Add(Me.PicEzDuplicator)
        Me.PanelProgressBar.Controls.Add(Me.PicBackupAnimation)
        Me.PanelProgressBar.Controls.Add(Me.PicRestoreAnimation)
        Me.PanelProgressBar.Controls.Add(Me.PicConsolidate)
        Me.PanelProgressBar.Controls.Add(Me.PicFormatingVolume)
        Me.PanelProgressBar.Controls.Add(Me.PicDownLoadingFrimware)
        Me.PanelProgressBar.Controls.Add(Me.UltraProgressScreen)
        Me.PanelProgressBar.Controls.Add(Me.LabelProgressScreeenFooter)
        Me.PanelProgressBar.Controls.Add(Me.LabelTimeLeft)
        Me.PanelProgressBar.Location = New System.Drawing.Point(205, 5)
        Me.PanelProgressBar.Name = "PanelProgressBar"
        Me.PanelProgressBar.Size = New System.Drawing.Size(650, 520)
        Me.PanelProgressBar.TabIndex = 3
        '
        'LabelProgressBarHeader
        '
        Me.LabelProgressBarHeader.Location = New System.Drawing.Point(10, 10)
        Me.LabelProgressBarHeader.Name = "LabelProgressBarHeader"
        Me.LabelProgressBarHeader.Size = New System.Drawing.Size(630, 24)
        Me.LabelProgressBarHeader.TabIndex = 0
        Me.LabelProgressBarHeader.Text = ""
        '
        'PicDuplicatorAnimation
        '
        Me.PicDuplicatorAnimation.Controls.Add(Me.RebuildSourceDisk)
        Me.PicDuplicatorAnimation.Controls.Add(Me.PBRebuildDirection)
        Me.PicDuplicatorAnimation.Controls.Add(Me.RebuildTargetDisk)
        Me.PicDuplicatorAnimation.Controls.Add(Me.DuplicatorSourceDisk)
        Me.PicDuplicatorAnimation.Controls.Add(Me.DuplicatorTargetDisk)
        Me.PicDuplicatorAnimation.Location = New System.Drawing.Point(10, 40)
        Me.PicDuplicatorAnimation.Name = "PicDuplicatorAnimation"
        Me.PicDuplicatorAnimation.Size = New System.Drawing.Size(630, 320)
        Me.PicDuplicatorAnimation.TabIndex = 1
        '
        'RebuildSourceDisk
        '
        Me.RebuildSourceDisk.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.RebuildSourceDisk.Location = New System.Drawing.Point(60, 20)
        Me.RebuildSourceDisk.Name = "RebuildSourceDisk"
        Me.RebuildSourceDisk.Size = New System.Drawing.Size(200, 130)
        Me.RebuildSourceDisk.TabIndex = 0
        '
        'PBRebuildDirection
        '
        Me.PBRebuildDirection.Location = New System.Drawing.Point(283, 65)
        Me.PBRebuildDirection.Name = "PBRebuildDirection"
        Me.PBRebuildDirection.Size = New System.Drawing.Size(64, 42)
        Me.PBRebuildDirection.TabIndex = 1
        Me.PBRebuildDirection.Visible = False
        '
        'RebuildTargetDisk
        '
        Me.RebuildTargetDisk.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.RebuildTargetDisk.Location = New System.Drawing.Point(370, 20)
        Me.RebuildTargetDisk.Name = "RebuildTargetDisk"
        Me.RebuildTargetDisk.Size = New System.Drawing.Size(200, 130)
        Me.RebuildTargetDisk.TabIndex = 2
        '
        'DuplicatorSourceDisk
        '
        Me.DuplicatorSourceDisk.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.DuplicatorSourceDisk.Location = New System.Drawing.Point(60, 170)
        Me.DuplicatorSourceDisk.Name = "DuplicatorSourceDisk"
        Me.DuplicatorSourceDisk.Size = New System.Drawing.Size(200, 130)
        Me.DuplicatorSourceDisk.TabIndex = 3
        '
        'DuplicatorTargetDisk
        '
        Me.DuplicatorTargetDisk.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.DuplicatorTargetDisk.Location = New System.Drawing.Point(370, 170)
        Me.DuplicatorTargetDisk.Name = "DuplicatorTargetDisk"
        Me.DuplicatorTargetDisk.Size = New System.Drawing.Size(200, 130)
        Me.DuplicatorTargetDisk.TabIndex = 4
        '
        'PicEzDuplicator1to2
        '
        Me.PicEzDuplicator1to2.Controls.Add(Me.Source1_2)
        Me.PicEzDuplicator1to2.Controls.Add(Me.Duplicator1_2_TargetDrive1)
        Me.PicEzDuplicator1to2.Controls.Add(Me.Duplicator1_2_TargetDrive2)
        Me.PicEzDuplicator1to2.Location = New System.Drawing.Point(10, 40)
        Me.PicEzDuplicator1to2.Name = "PicEzDuplicator1to2"
        Me.PicEzDuplicator1to2.Size = New System.Drawing.Size(630, 320)
        Me.PicEzDuplicator1to2.TabIndex = 2
        '
        'Source1_2
        '
        Me.Source1_2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.Source1_2.Location = New System.Drawing.Point(60, 90)
        Me.Source1_2.Name = "Source1_2"
        Me.Source1_2.Size = New System.Drawing.Size(200, 130)
        Me.Source1_2.TabIndex = 0
        '
        'Duplicator1_2_TargetDrive1
        '
        Me.Duplicator1_2_TargetDrive1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Duplicator1_2_TargetDrive1.Location = New System.Drawing.Point(400, 40)
        Me.Duplicator1_2_TargetDrive1.Name = "Duplicator1_2_TargetDrive1"
        Me.Duplicator1_2_TargetDrive1.Size = New System.Drawing.Size(100, 100)
        Me.Duplicator1_2_TargetDrive1.TabIndex = 1
        '
        'Duplicator1_2_TargetDrive2
        '
        Me.Duplicator1_2_TargetDrive2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Duplicator1_2_TargetDrive2.Location = New System.Drawing.Point(400, 170)
        Me.Duplicator1_2_TargetDrive2.Name = "Duplicator1_2_TargetDrive2"
        Me.Duplicator1_2_TargetDrive2.Size = New System.Drawing.Size(100, 100)
        Me.Duplicator1_2_TargetDrive2.TabIndex = 2
        '
        'PicEzDuplicator
        '
        Me.PicEzDuplicator.Controls.Add(Me.Duplicator_3_Source)
        Me.PicEzDuplicator.Location = New System.Drawing.Point(10, 40)
        Me.PicEzDuplicator.Name = "PicEzDuplicator"
        Me.PicEzDuplicator.Size = New System.Drawing.Size(630, 320)
        Me.PicEzDuplicator.TabIndex = 3
        '
        'Duplicator_3_Source
        '
        Me.Duplicator_3_Source.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.Duplicator_3_Source.Location = New System.Drawing.Point(60, 90)
        Me.Duplicator_3_Source.Name = "Duplicator_3_Source"
        Me.Duplicator_3_Source.Size = New System.Drawing.Size(200, 130)
        Me.Duplicator_3_Source.TabIndex = 0
        '
        'PicBackupAnimation
        '
        Me.PicBackupAnimation.Location = New System.Drawing.Point(10, 40)
        Me.PicBackupAnimation.Name = "PicBackupAnimation"
        Me.PicBackupAnimation.Size = New System.Drawing.Size(630, 320)
        Me.PicBackupAnimation.TabIndex = 4
        '
        'PicRestoreAnimation
        '
        Me.PicRestoreAnimation.Location = New System.Drawing.Point(10, 40)
        Me.PicRestoreAnimation.Name = "PicRestoreAnimation"
        Me.PicRestoreAnimation.Size = New System.Drawing.Size(630, 320)
        Me.PicRestoreAnimation.TabIndex = 5
        '
        'PicConsolidate
        '
        Me.PicConsolidate.Location = New System.Drawing.Point(10, 40)
        Me.PicConsolidate.Name = "PicConsolidate"
        Me.PicConsolidate.Size = New System.Drawing.Size(630, 320)
        Me.PicConsolidate.TabIndex = 6
        '
        'PicFormatingVolume
        '
        Me.PicFormatingVolume.Controls.Add(Me.FormatBarProgress)
        Me.PicFormatingVolume.Location = New System.Drawing.Point(10, 40)
        Me.PicFormatingVolume.Name = "PicFormatingVolume"
        Me.PicFormatingVolume.Size = New System.Drawing.Size(630, 320)
        Me.PicFormatingVolume.TabIndex = 7
        '
        'FormatBarProgress
        '
        Me.FormatBarProgress.Location = New System.Drawing.Point(60, 140)
        Me.FormatBarProgress.Name = "FormatBarProgress"
        Me.FormatBarProgress.Size = New System.Drawing.Size(510, 24)
        Me.FormatBarProgress.TabIndex = 0
        '
        'PicDownLoadingFrimware
        '
        Me.PicDownLoadingFrimware.Controls.Add(Me.PictureBoxFrom)
        Me.PicDownLoadingFrimware.Controls.Add(Me.PictureBoxTo)
        Me.PicDownLoadingFrimware.Location = New System.Drawing.Point(10, 40)
        Me.PicDownLoadingFrimware.Name = "PicDownLoadingFrimware"
        Me.PicDownLoadingFrimware.Size = New System.Drawing.Size(630, 320)
        Me.PicDownLoadingFrimware.TabIndex = 8
        '
        'PictureBoxFrom
        '
        Me.PictureBoxFrom.Location = New System.Drawing.Point(100, 90)
        Me.PictureBoxFrom.Name = "PictureBoxFrom"
        Me.PictureBoxFrom.Size = New System.Drawing.Size(128, 128)
        Me.PictureBoxFrom.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxFrom.TabIndex = 0
        '
        'PictureBoxTo
        '
        Me.PictureBoxTo.Location = New System.Drawing.Point(400, 90)
        Me.PictureBoxTo.Name = "PictureBoxTo"
        Me.PictureBoxTo.Size = New System.Drawing.Size(128, 128)
        Me.PictureBoxTo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxTo.TabIndex = 1
        '
        'UltraProgressScreen
        '
        Me.UltraProgressScreen.Location = New System.Drawing.Point(10, 370)
        Me.UltraProgressScreen.Name = "UltraProgressScreen"
        Me.UltraProgressScreen.Size = New System.Drawing.Size(630, 24)
        Me.UltraProgressScreen.TabIndex = 9
        '
        'LabelProgressScreeenFooter
        '
        Me.LabelProgressScreeenFooter.Location = New System.Drawing.Point(10, 400)
        Me.LabelProgressScreeenFooter.Name = "LabelProgressScreeenFooter"
        Me.LabelProgressScreeenFooter.Size = New System.Drawing.Size(630, 40)
        Me.LabelProgressScreeenFooter.TabIndex = 10
        Me.LabelProgressScreeenFooter.Text = ""
        '
        'LabelTimeLeft
        '
        Me.LabelTimeLeft.Location = New System.Drawing.Point(10, 445)
        Me.LabelTimeLeft.Name = "LabelTimeLeft"
        Me.LabelTimeLeft.Size = New System.Drawing.Size(630, 20)
        Me.LabelTimeLeft.TabIndex = 11
        Me.LabelTimeLeft.Text = ""
        '
        'PanelCopyDrive
        '
        Me.PanelCopyDrive.Controls.Add(Me.lblClickDragNotice)
        Me.PanelCopyDrive.Controls.Add(Me.pnlDiskDrives)
        Me.PanelCopyDrive.Controls.Add(Me.UltraLabel1)
        Me.PanelCopyDrive.Controls.Add(Me.lblTargetDrive)
        Me.PanelCopyDrive.Controls.Add(Me.btnSourceDisk)
        Me.PanelCopyDrive.Controls.Add(Me.btnDestinationDisk)
        Me.PanelCopyDrive.Location = New System.Drawing.Point(205, 5)
        Me.PanelCopyDrive.Name = "PanelCopyDrive"
        Me.PanelCopyDrive.Size = New System.Drawing.Size(650, 520)
        Me.PanelCopyDrive.TabIndex = 4
        '
        'lblClickDragNotice
        '
        Me.lblClickDragNotice.Location = New System.Drawing.Point(10, 10)
        Me.lblClickDragNotice.Name = "lblClickDragNotice"
        Me.lblClickDragNotice.Size = New System.Drawing.Size(630, 20)
        Me.lblClickDragNotice.TabIndex = 0
        Me.lblClickDragNotice.Text = "Drag a disk onto the source slot and another disk onto the target slot, then click Next."
        '
        'pnlDiskDrives
        '
        Me.pnlDiskDrives.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDiskDrives.Location = New System.Drawing.Point(10, 35)
        Me.pnlDiskDrives.Name = "pnlDiskDrives"
        Me.pnlDiskDrives.Size = New System.Drawing.Size(630, 250)
        Me.pnlDiskDrives.TabIndex = 1
        '
        'UltraLabel1
        '
        Me.UltraLabel1.Location = New System.Drawing.Point(150, 300)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(120, 20)
        Me.UltraLabel1.TabIndex = 2
        Me.UltraLabel1.Text = "Source"
        '
        'lblTargetDrive
        '
        Me.lblTargetDrive.Location = New System.Drawing.Point(380, 300)
        Me.lblTargetDrive.Name = "lblTargetDrive"
        Me.lblTargetDrive.Size = New System.Drawing.Size(120, 20)
        Me.lblTargetDrive.TabIndex = 3
        Me.lblTargetDrive.Text = "Target"
        '
        'btnSourceDisk
        '
        Me.btnSourceDisk.AcceptsFocus = False
        Me.btnSourceDisk.Location = New System.Drawing.Point(150, 325)
        Me.btnSourceDisk.Name = "btnSourceDisk"
        Me.btnSourceDisk.Size = New System.Drawing.Size(120, 120)
        Me.btnSourceDisk.TabIndex = 4
        '
        'btnDestinationDisk
        '
        Me.btnDestinationDisk.AcceptsFocus = False
        Me.btnDestinationDisk.Location = New System.Drawing.Point(380, 325)
        Me.btnDestinationDisk.Name = "btnDestinationDisk"
        Me.btnDestinationDisk.Size = New System.Drawing.Size(120, 120)
        Me.btnDestinationDisk.TabIndex = 5
        '
        'PanelAboutEzBackup
        '
        Me.PanelAboutEzBackup.Controls.Add(Me.cmbModuleVersions)
        Me.PanelAboutEzBackup.Controls.Add(Me.lblVersion)
        Me.PanelAboutEzBackup.Controls.Add(Me.lnkWebSite)
        Me.PanelAboutEzBackup.Location = New System.Drawing.Point(205, 5)
        Me.PanelAboutEzBackup.Name = "PanelAboutEzBackup"
        Me.PanelAboutEzBackup.Size = New System.Drawing.Size(650, 520)
        Me.PanelAboutEzBackup.TabIndex = 5
        '
        'cmbModuleVersions
        '
        Me.cmbModuleVersions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModuleVersions.Location = New System.Drawing.Point(15, 20)
        Me.cmbModuleVersions.Name = "cmbModuleVersions"
        Me.cmbModuleVersions.Size = New System.Drawing.Size(300, 21)
        Me.cmbModuleVersions.TabIndex = 0
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(330, 23)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(200, 20)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Text = ""
        '
        'lnkWebSite
        '
        Me.lnkWebSite.Location = New System.Drawing.Point(15, 60)
        Me.lnkWebSite.Name = "lnkWebSite"
        Me.lnkWebSite.Size = New System.Drawing.Size(300, 20)
        Me.lnkWebSite.TabIndex = 2
        Me.lnkWebSite.TabStop = True
        Me.lnkWebSite.Text = "Visit the web site"
        '
        'PanelPreferaces
        '
        Me.PanelPreferaces.Controls.Add(Me.CheckBoxLoadAtStartup)
        Me.PanelPreferaces.Controls.Add(Me.ChBEnableApplicationLogs)
        Me.PanelPreferaces.Controls.Add(Me.ChBEnableEzImageDllLogs)
        Me.PanelPreferaces.Controls.Add(Me.CBSearchSerailPort)
        Me.PanelPreferaces.Controls.Add(Me.RBBaudRate)
        Me.PanelPreferaces.Controls.Add(Me.RadioButton4)
        Me.PanelPreferaces.Location = New System.Drawing.Point(205, 5)
        Me.PanelPreferaces.Name = "PanelPreferaces"
        Me.PanelPreferaces.Size = New System.Drawing.Size(650, 520)
        Me.PanelPreferaces.TabIndex = 6
        '
        'CheckBoxLoadAtStartup
        '
        Me.CheckBoxLoadAtStartup.Location = New System.Drawing.Point(15, 15)
        Me.CheckBoxLoadAtStartup.Name = "CheckBoxLoadAtStartup"
        Me.CheckBoxLoadAtStartup.Size = New System.Drawing.Size(400, 24)
        Me.CheckBoxLoadAtStartup.TabIndex = 0
        Me.CheckBoxLoadAtStartup.Text = "Load at startup"
        Me.CheckBoxLoadAtStartup.UseVisualStyleBackColor = True
        '
        'ChBEnableApplicationLogs
        '
        Me.ChBEnableApplicationLogs.Location = New System.Drawing.Point(15, 45)
        Me.ChBEnableApplicationLogs.Name = "ChBEnableApplicationLogs"
        Me.ChBEnableApplicationLogs.Size = New System.Drawing.Size(400, 24)
        Me.ChBEnableApplicationLogs.TabIndex = 1
        Me.ChBEnableApplicationLogs.Text = "Enable application logs"
        Me.ChBEnableApplicationLogs.UseVisualStyleBackColor = True
        '
        'ChBEnableEzImageDllLogs
        '
        Me.ChBEnableEzImageDllLogs.Location = New System.Drawing.Point(15, 75)
        Me.ChBEnableEzImageDllLogs.Name = "ChBEnableEzImageDllLogs"
        Me.ChBEnableEzImageDllLogs.Size = New System.Drawing.Size(400, 24)
        Me.ChBEnableEzImageDllLogs.TabIndex = 2
        Me.ChBEnableEzImageDllLogs.Text = "Enable device library logs"
        Me.ChBEnableEzImageDllLogs.UseVisualStyleBackColor = True
        '
        'CBSearchSerailPort
        '
        Me.CBSearchSerailPort.Location = New System.Drawing.Point(15, 105)
        Me.CBSearchSerailPort.Name = "CBSearchSerailPort"
        Me.CBSearchSerailPort.Size = New System.Drawing.Size(400, 24)
        Me.CBSearchSerailPort.TabIndex = 3
        Me.CBSearchSerailPort.Text = "Search the serial ports for units"
        Me.CBSearchSerailPort.UseVisualStyleBackColor = True
        '
        'RBBaudRate
        '
        Me.RBBaudRate.Location = New System.Drawing.Point(35, 135)
        Me.RBBaudRate.Name = "RBBaudRate"
        Me.RBBaudRate.Size = New System.Drawing.Size(150, 24)
        Me.RBBaudRate.TabIndex = 4
        Me.RBBaudRate.TabStop = True
        Me.RBBaudRate.Text = "9600 baud"
        Me.RBBaudRate.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.Checked = True
        Me.RadioButton4.Location = New System.Drawing.Point(195, 135)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(150, 24)
        Me.RadioButton4.TabIndex = 5
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "38400 baud"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'PanelFrimWareUpgrade
        '
        Me.PanelFrimWareUpgrade.Controls.Add(Me.RbUpgradeFromLocalVolume)
        Me.PanelFrimWareUpgrade.Controls.Add(Me.RbUpgrateFromSolrotiaWebSite)
        Me.PanelFrimWareUpgrade.Location = New System.Drawing.Point(205, 5)
        Me.PanelFrimWareUpgrade.Name = "PanelFrimWareUpgrade"
        Me.PanelFrimWareUpgrade.Size = New System.Drawing.Size(650, 520)
        Me.PanelFrimWareUpgrade.TabIndex = 7
        '
        'RbUpgradeFromLocalVolume
        '
        Me.RbUpgradeFromLocalVolume.Checked = True
        Me.RbUpgradeFromLocalVolume.Location = New System.Drawing.Point(15, 20)
        Me.RbUpgradeFromLocalVolume.Name = "RbUpgradeFromLocalVolume"
        Me.RbUpgradeFromLocalVolume.Size = New System.Drawing.Size(500, 24)
        Me.RbUpgradeFromLocalVolume.TabIndex = 0
        Me.RbUpgradeFromLocalVolume.TabStop = True
        Me.RbUpgradeFromLocalVolume.Text = "Upgrade from a firmware file on this computer"
        Me.RbUpgradeFromLocalVolume.UseVisualStyleBackColor = True
        '
        'RbUpgrateFromSolrotiaWebSite
        '
        Me.RbUpgrateFromSolrotiaWebSite.Location = New System.Drawing.Point(15, 50)
        Me.RbUpgrateFromSolrotiaWebSite.Name = "RbUpgrateFromSolrotiaWebSite"
        Me.RbUpgrateFromSolrotiaWebSite.Size = New System.Drawing.Size(500, 24)
        Me.RbUpgrateFromSolrotiaWebSite.TabIndex = 1
        Me.RbUpgrateFromSolrotiaWebSite.TabStop = True
        Me.RbUpgrateFromSolrotiaWebSite.Text = "Download the firmware from the web site"
        Me.RbUpgrateFromSolrotiaWebSite.UseVisualStyleBackColor = True
        '
        'PanelHardwareProperties
        '
        Me.PanelHardwareProperties.Controls.Add(Me.Label13)
        Me.PanelHardwareProperties.Controls.Add(Me.lblSourceID)
        Me.PanelHardwareProperties.Controls.Add(Me.Label14)
        Me.PanelHardwareProperties.Controls.Add(Me.lblSourceDriveSerial)
        Me.PanelHardwareProperties.Controls.Add(Me.Label15)
        Me.PanelHardwareProperties.Controls.Add(Me.lblSourceDriveCapacity)
        Me.PanelHardwareProperties.Controls.Add(Me.Label16)
        Me.PanelHardwareProperties.Controls.Add(Me.lblDestDriveID)
        Me.PanelHardwareProperties.Controls.Add(Me.Label17)
        Me.PanelHardwareProperties.Controls.Add(Me.lblDestDriveSerial)
        Me.PanelHardwareProperties.Controls.Add(Me.Label18)
        Me.PanelHardwareProperties.Controls.Add(Me.lblDestDriveCapacity)
        Me.PanelHardwareProperties.Controls.Add(Me.Label19)
        Me.PanelHardwareProperties.Controls.Add(Me.lblLastImageBackup)
        Me.PanelHardwareProperties.Controls.Add(Me.lblLastImageRestoreLabel)
        Me.PanelHardwareProperties.Controls.Add(Me.lblLastImageRestore)
        Me.PanelHardwareProperties.Controls.Add(Me.lblBackupModeLabel)
        Me.PanelHardwareProperties.Controls.Add(Me.lblBackupMode)
        Me.PanelHardwareProperties.Controls.Add(Me.lblActivationStatusLabel)
        Me.PanelHardwareProperties.Controls.Add(Me.lblActivationStatus)
        Me.PanelHardwareProperties.Location = New System.Drawing.Point(205, 5)
        Me.PanelHardwareProperties.Name = "PanelHardwareProperties"
        Me.PanelHardwareProperties.Size = New System.Drawing.Size(650, 520)
        Me.PanelHardwareProperties.TabIndex = 8
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(15, 18)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(180, 20)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Source drive ID:"
        '
        'lblSourceID
        '
        Me.lblSourceID.Location = New System.Drawing.Point(200, 15)
        Me.lblSourceID.Name = "lblSourceID"
        Me.lblSourceID.Size = New System.Drawing.Size(400, 21)
        Me.lblSourceID.TabIndex = 1
        Me.lblSourceID.Text = ""
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(15, 46)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(180, 20)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Source drive serial:"
        '
        'lblSourceDriveSerial
        '
        Me.lblSourceDriveSerial.Location = New System.Drawing.Point(200, 43)
        Me.lblSourceDriveSerial.Name = "lblSourceDriveSerial"
        Me.lblSourceDriveSerial.Size = New System.Drawing.Size(400, 21)
        Me.lblSourceDriveSerial.TabIndex = 3
        Me.lblSourceDriveSerial.Text = ""
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(15, 74)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(180, 20)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "Source drive capacity:"
        '
        'lblSourceDriveCapacity
        '
        Me.lblSourceDriveCapacity.Location = New System.Drawing.Point(200, 71)
        Me.lblSourceDriveCapacity.Name = "lblSourceDriveCapacity"
        Me.lblSourceDriveCapacity.Size = New System.Drawing.Size(400, 21)
        Me.lblSourceDriveCapacity.TabIndex = 5
        Me.lblSourceDriveCapacity.Text = ""
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(15, 102)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(180, 20)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "Target drive ID:"
        '
        'lblDestDriveID
        '
        Me.lblDestDriveID.Location = New System.Drawing.Point(200, 99)
        Me.lblDestDriveID.Name = "lblDestDriveID"
        Me.lblDestDriveID.Size = New System.Drawing.Size(400, 21)
        Me.lblDestDriveID.TabIndex = 7
        Me.lblDestDriveID.Text = ""
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(15, 130)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(180, 20)
        Me.Label17.TabIndex = 8
        Me.Label17.Text = "Target drive serial:"
        '
        'lblDestDriveSerial
        '
        Me.lblDestDriveSerial.Location = New System.Drawing.Point(200, 127)
        Me.lblDestDriveSerial.Name = "lblDestDriveSerial"
        Me.lblDestDriveSerial.Size = New System.Drawing.Size(400, 21)
        Me.lblDestDriveSerial.TabIndex = 9
        Me.lblDestDriveSerial.Text = ""
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(15, 158)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(180, 20)
        Me.Label18.TabIndex = 10
        Me.Label18.Text = "Target drive capacity:"
        '
        'lblDestDriveCapacity
        '
        Me.lblDestDriveCapacity.Location = New System.Drawing.Point(200, 155)
        Me.lblDestDriveCapacity.Name = "lblDestDriveCapacity"
        Me.lblDestDriveCapacity.Size = New System.Drawing.Size(400, 21)
        Me.lblDestDriveCapacity.TabIndex = 11
        Me.lblDestDriveCapacity.Text = ""
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(15, 186)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(180, 20)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "Last image backup:"
        '
        'lblLastImageBackup
        '
        Me.lblLastImageBackup.Location = New System.Drawing.Point(200, 183)
        Me.lblLastImageBackup.Name = "lblLastImageBackup"
        Me.lblLastImageBackup.Size = New System.Drawing.Size(400, 21)
        Me.lblLastImageBackup.TabIndex = 13
        Me.lblLastImageBackup.Text = ""
        '
        'lblLastImageRestoreLabel
        '
        Me.lblLastImageRestoreLabel.Location = New System.Drawing.Point(15, 214)
        Me.lblLastImageRestoreLabel.Name = "lblLastImageRestoreLabel"
        Me.lblLastImageRestoreLabel.Size = New System.Drawing.Size(180, 20)
        Me.lblLastImageRestoreLabel.TabIndex = 14
        Me.lblLastImageRestoreLabel.Text = "Last image restore:"
        '
        'lblLastImageRestore
        '
        Me.lblLastImageRestore.Location = New System.Drawing.Point(200, 211)
        Me.lblLastImageRestore.Name = "lblLastImageRestore"
        Me.lblLastImageRestore.Size = New System.Drawing.Size(400, 21)
        Me.lblLastImageRestore.TabIndex = 15
        Me.lblLastImageRestore.Text = ""
        '
        'lblBackupModeLabel
        '
        Me.lblBackupModeLabel.Location = New System.Drawing.Point(15, 242)
        Me.lblBackupModeLabel.Name = "lblBackupModeLabel"
        Me.lblBackupModeLabel.Size = New System.Drawing.Size(180, 20)
        Me.lblBackupModeLabel.TabIndex = 16
        Me.lblBackupModeLabel.Text = "Backup mode:"
        '
        'lblBackupMode
        '
        Me.lblBackupMode.Location = New System.Drawing.Point(200, 239)
        Me.lblBackupMode.Name = "lblBackupMode"
        Me.lblBackupMode.Size = New System.Drawing.Size(400, 21)
        Me.lblBackupMode.TabIndex = 17
        Me.lblBackupMode.Text = ""
        '
        'lblActivationStatusLabel
        '
        Me.lblActivationStatusLabel.Location = New System.Drawing.Point(15, 270)
        Me.lblActivationStatusLabel.Name = "lblActivationStatusLabel"
        Me.lblActivationStatusLabel.Size = New System.Drawing.Size(180, 20)
        Me.lblActivationStatusLabel.TabIndex = 18
        Me.lblActivationStatusLabel.Text = "Activation status:"
        '
        'lblActivationStatus
        '
        Me.lblActivationStatus.Location = New System.Drawing.Point(200, 267)
        Me.lblActivationStatus.Name = "lblActivationStatus"
        Me.lblActivationStatus.Size = New System.Drawing.Size(400, 21)
        Me.lblActivationStatus.TabIndex = 19
        Me.lblActivationStatus.Text = ""
        '
        'PanelSwapHardwareProperty
        '
        Me.PanelSwapHardwareProperty.Controls.Add(Me.Label26)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.lblType_DD4)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.Label54)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.lblInterrface_DD4)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.Label34)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.lblSerialNumber_DD4)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.Label36)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.lblBackupDriveModel_DD4)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.Label37)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.lblBackupDriveSerial_DD4)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.Label50)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.lblFirmwareRevision_DD4)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.Label51)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.lblFPGARevision_DD4)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.Label52)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.lblIsWriteProtected_DD4)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.Label53)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.lblIsMounted_DD4)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.Label55)
        Me.PanelSwapHardwareProperty.Controls.Add(Me.lblTransferMode_DD4)
        Me.PanelSwapHardwareProperty.Location = New System.Drawing.Point(205, 5)
        Me.PanelSwapHardwareProperty.Name = "PanelSwapHardwareProperty"
        Me.PanelSwapHardwareProperty.Size = New System.Drawing.Size(650, 520)
        Me.PanelSwapHardwareProperty.TabIndex = 9
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(15, 18)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(180, 20)
        Me.Label26.TabIndex = 0
        Me.Label26.Text = "Type:"
        '
        'lblType_DD4
        '
        Me.lblType_DD4.Location = New System.Drawing.Point(200, 15)
        Me.lblType_DD4.Name = "lblType_DD4"
        Me.lblType_DD4.Size = New System.Drawing.Size(400, 21)
        Me.lblType_DD4.TabIndex = 1
        Me.lblType_DD4.Text = ""
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(15, 46)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(180, 20)
        Me.Label54.TabIndex = 2
        Me.Label54.Text = "Interface:"
        '
        'lblInterrface_DD4
        '
        Me.lblInterrface_DD4.Location = New System.Drawing.Point(200, 43)
        Me.lblInterrface_DD4.Name = "lblInterrface_DD4"
        Me.lblInterrface_DD4.Size = New System.Drawing.Size(400, 21)
        Me.lblInterrface_DD4.TabIndex = 3
        Me.lblInterrface_DD4.Text = ""
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(15, 74)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(180, 20)
        Me.Label34.TabIndex = 4
        Me.Label34.Text = "Serial number:"
        '
        'lblSerialNumber_DD4
        '
        Me.lblSerialNumber_DD4.Location = New System.Drawing.Point(200, 71)
        Me.lblSerialNumber_DD4.Name = "lblSerialNumber_DD4"
        Me.lblSerialNumber_DD4.Size = New System.Drawing.Size(400, 21)
        Me.lblSerialNumber_DD4.TabIndex = 5
        Me.lblSerialNumber_DD4.Text = ""
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(15, 102)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(180, 20)
        Me.Label36.TabIndex = 6
        Me.Label36.Text = "Drive model:"
        '
        'lblBackupDriveModel_DD4
        '
        Me.lblBackupDriveModel_DD4.Location = New System.Drawing.Point(200, 99)
        Me.lblBackupDriveModel_DD4.Name = "lblBackupDriveModel_DD4"
        Me.lblBackupDriveModel_DD4.Size = New System.Drawing.Size(400, 21)
        Me.lblBackupDriveModel_DD4.TabIndex = 7
        Me.lblBackupDriveModel_DD4.Text = ""
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(15, 130)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(180, 20)
        Me.Label37.TabIndex = 8
        Me.Label37.Text = "Drive serial number:"
        '
        'lblBackupDriveSerial_DD4
        '
        Me.lblBackupDriveSerial_DD4.Location = New System.Drawing.Point(200, 127)
        Me.lblBackupDriveSerial_DD4.Name = "lblBackupDriveSerial_DD4"
        Me.lblBackupDriveSerial_DD4.Size = New System.Drawing.Size(400, 21)
        Me.lblBackupDriveSerial_DD4.TabIndex = 9
        Me.lblBackupDriveSerial_DD4.Text = ""
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(15, 158)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(180, 20)
        Me.Label50.TabIndex = 10
        Me.Label50.Text = "Firmware revision:"
        '
        'lblFirmwareRevision_DD4
        '
        Me.lblFirmwareRevision_DD4.Location = New System.Drawing.Point(200, 155)
        Me.lblFirmwareRevision_DD4.Name = "lblFirmwareRevision_DD4"
        Me.lblFirmwareRevision_DD4.Size = New System.Drawing.Size(400, 21)
        Me.lblFirmwareRevision_DD4.TabIndex = 11
        Me.lblFirmwareRevision_DD4.Text = ""
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(15, 186)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(180, 20)
        Me.Label51.TabIndex = 12
        Me.Label51.Text = "FPGA revision:"
        '
        'lblFPGARevision_DD4
        '
        Me.lblFPGARevision_DD4.Location = New System.Drawing.Point(200, 183)
        Me.lblFPGARevision_DD4.Name = "lblFPGARevision_DD4"
        Me.lblFPGARevision_DD4.Size = New System.Drawing.Size(400, 21)
        Me.lblFPGARevision_DD4.TabIndex = 13
        Me.lblFPGARevision_DD4.Text = ""
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(15, 214)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(180, 20)
        Me.Label52.TabIndex = 14
        Me.Label52.Text = "Write protected:"
        '
        'lblIsWriteProtected_DD4
        '
        Me.lblIsWriteProtected_DD4.Location = New System.Drawing.Point(200, 211)
        Me.lblIsWriteProtected_DD4.Name = "lblIsWriteProtected_DD4"
        Me.lblIsWriteProtected_DD4.Size = New System.Drawing.Size(400, 21)
        Me.lblIsWriteProtected_DD4.TabIndex = 15
        Me.lblIsWriteProtected_DD4.Text = ""
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(15, 242)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(180, 20)
        Me.Label53.TabIndex = 16
        Me.Label53.Text = "Mounted:"
        '
        'lblIsMounted_DD4
        '
        Me.lblIsMounted_DD4.Location = New System.Drawing.Point(200, 239)
        Me.lblIsMounted_DD4.Name = "lblIsMounted_DD4"
        Me.lblIsMounted_DD4.Size = New System.Drawing.Size(400, 21)
        Me.lblIsMounted_DD4.TabIndex = 17
        Me.lblIsMounted_DD4.Text = ""
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(15, 270)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(180, 20)
        Me.Label55.TabIndex = 18
        Me.Label55.Text = "Transfer mode:"
        '
        'lblTransferMode_DD4
        '
        Me.lblTransferMode_DD4.Location = New System.Drawing.Point(200, 267)
        Me.lblTransferMode_DD4.Name = "lblTransferMode_DD4"
        Me.lblTransferMode_DD4.Size = New System.Drawing.Size(400, 21)
        Me.lblTransferMode_DD4.TabIndex = 19
        Me.lblTransferMode_DD4.Text = ""
        '
        'PanelConfiguration
        '
        Me.PanelConfiguration.Controls.Add(Me.lblSourceDrive)
        Me.PanelConfiguration.Controls.Add(Me.cmbSourceDrive)
        Me.PanelConfiguration.Controls.Add(Me.lblDestDrive)
        Me.PanelConfiguration.Controls.Add(Me.cmbDestDrive)
        Me.PanelConfiguration.Controls.Add(Me.chkReformatSwapBeforeImageBackup)
        Me.PanelConfiguration.Controls.Add(Me.LabelConfigureDrives)
        Me.PanelConfiguration.Controls.Add(Me.LabelModifyConfiguration)
        Me.PanelConfiguration.Controls.Add(Me.GroupBoxFreguncy)
        Me.PanelConfiguration.Location = New System.Drawing.Point(205, 5)
        Me.PanelConfiguration.Name = "PanelConfiguration"
        Me.PanelConfiguration.Size = New System.Drawing.Size(650, 520)
        Me.PanelConfiguration.TabIndex = 10
        '
        'lblSourceDrive
        '
        Me.lblSourceDrive.Location = New System.Drawing.Point(15, 18)
        Me.lblSourceDrive.Name = "lblSourceDrive"
        Me.lblSourceDrive.Size = New System.Drawing.Size(180, 20)
        Me.lblSourceDrive.TabIndex = 0
        Me.lblSourceDrive.Text = "Source drive:"
        '
        'cmbSourceDrive
        '
        Me.cmbSourceDrive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSourceDrive.Location = New System.Drawing.Point(200, 15)
        Me.cmbSourceDrive.Name = "cmbSourceDrive"
        Me.cmbSourceDrive.Size = New System.Drawing.Size(300, 21)
        Me.cmbSourceDrive.TabIndex = 1
        '
        'lblDestDrive
        '
        Me.lblDestDrive.Location = New System.Drawing.Point(15, 48)
        Me.lblDestDrive.Name = "lblDestDrive"
        Me.lblDestDrive.Size = New System.Drawing.Size(180, 20)
        Me.lblDestDrive.TabIndex = 2
        Me.lblDestDrive.Text = "Backup drive:"
        '
        'cmbDestDrive
        '
        Me.cmbDestDrive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDestDrive.Location = New System.Drawing.Point(200, 45)
        Me.cmbDestDrive.Name = "cmbDestDrive"
        Me.cmbDestDrive.Size = New System.Drawing.Size(300, 21)
        Me.cmbDestDrive.TabIndex = 3
        '
        'chkReformatSwapBeforeImageBackup
        '
        Me.chkReformatSwapBeforeImageBackup.Location = New System.Drawing.Point(200, 75)
        Me.chkReformatSwapBeforeImageBackup.Name = "chkReformatSwapBeforeImageBackup"
        Me.chkReformatSwapBeforeImageBackup.Size = New System.Drawing.Size(300, 24)
        Me.chkReformatSwapBeforeImageBackup.TabIndex = 4
        Me.chkReformatSwapBeforeImageBackup.Text = "Format Backup Drive "
        Me.chkReformatSwapBeforeImageBackup.UseVisualStyleBackColor = True
        '
        'LabelConfigureDrives
        '
        Me.LabelConfigureDrives.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabelConfigureDrives.Location = New System.Drawing.Point(15, 110)
        Me.LabelConfigureDrives.Name = "LabelConfigureDrives"
        Me.LabelConfigureDrives.Size = New System.Drawing.Size(200, 20)
        Me.LabelConfigureDrives.TabIndex = 5
        Me.LabelConfigureDrives.Text = "Configure drives"
        '
        'LabelModifyConfiguration
        '
        Me.LabelModifyConfiguration.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabelModifyConfiguration.Location = New System.Drawing.Point(230, 110)
        Me.LabelModifyConfiguration.Name = "LabelModifyConfiguration"
        Me.LabelModifyConfiguration.Size = New System.Drawing.Size(200, 20)
        Me.LabelModifyConfiguration.TabIndex = 6
        Me.LabelModifyConfiguration.Text = "Modify schedule"
        '
        'GroupBoxFreguncy
        '
        Me.GroupBoxFreguncy.Controls.Add(Me.LabelImageFrequncy)
        Me.GroupBoxFreguncy.Controls.Add(Me.LabelSnapShot)
        Me.GroupBoxFreguncy.Controls.Add(Me.LabelSnopShotFrequency)
        Me.GroupBoxFreguncy.Controls.Add(Me.LabelNextImageRun)
        Me.GroupBoxFreguncy.Controls.Add(Me.LabelNextRunSnapShot)
        Me.GroupBoxFreguncy.Controls.Add(Me.LabelNextSnapShotRun)
        Me.GroupBoxFreguncy.Location = New System.Drawing.Point(15, 140)
        Me.GroupBoxFreguncy.Name = "GroupBoxFreguncy"
        Me.GroupBoxFreguncy.Size = New System.Drawing.Size(500, 160)
        Me.GroupBoxFreguncy.TabIndex = 7
        Me.GroupBoxFreguncy.Text = "Schedule"
        '
        'LabelImageFrequncy
        '
        Me.LabelImageFrequncy.Location = New System.Drawing.Point(10, 25)
        Me.LabelImageFrequncy.Name = "LabelImageFrequncy"
        Me.LabelImageFrequncy.Size = New System.Drawing.Size(480, 20)
        Me.LabelImageFrequncy.TabIndex = 0
        Me.LabelImageFrequncy.Text = ""
        '
        'LabelSnapShot
        '
        Me.LabelSnapShot.Location = New System.Drawing.Point(10, 50)
        Me.LabelSnapShot.Name = "LabelSnapShot"
        Me.LabelSnapShot.Size = New System.Drawing.Size(100, 20)
        Me.LabelSnapShot.TabIndex = 1
        Me.LabelSnapShot.Text = "Snapshots:"
        '
        'LabelSnopShotFrequency
        '
        Me.LabelSnopShotFrequency.Location = New System.Drawing.Point(115, 50)
        Me.LabelSnopShotFrequency.Name = "LabelSnopShotFrequency"
        Me.LabelSnopShotFrequency.Size = New System.Drawing.Size(375, 20)
        Me.LabelSnopShotFrequency.TabIndex = 2
        Me.LabelSnopShotFrequency.Text = ""
        '
        'LabelNextImageRun
        '
        Me.LabelNextImageRun.Location = New System.Drawing.Point(10, 75)
        Me.LabelNextImageRun.Name = "LabelNextImageRun"
        Me.LabelNextImageRun.Size = New System.Drawing.Size(480, 20)
        Me.LabelNextImageRun.TabIndex = 3
        Me.LabelNextImageRun.Text = ""
        '
        'LabelNextRunSnapShot
        '
        Me.LabelNextRunSnapShot.Location = New System.Drawing.Point(10, 100)
        Me.LabelNextRunSnapShot.Name = "LabelNextRunSnapShot"
        Me.LabelNextRunSnapShot.Size = New System.Drawing.Size(100, 20)
        Me.LabelNextRunSnapShot.TabIndex = 4
        Me.LabelNextRunSnapShot.Text = "Next snapshot:"
        '
        'LabelNextSnapShotRun
        '
        Me.LabelNextSnapShotRun.Location = New System.Drawing.Point(115, 100)
        Me.LabelNextSnapShotRun.Name = "LabelNextSnapShotRun"
        Me.LabelNextSnapShotRun.Size = New System.Drawing.Size(375, 20)
        Me.LabelNextSnapShotRun.TabIndex = 5
        Me.LabelNextSnapShotRun.Text = ""
        '
        'PanelSchedule
        '
        Me.PanelSchedule.Controls.Add(Me.RbtDaily)
        Me.PanelSchedule.Controls.Add(Me.RdbWeekly)
        Me.PanelSchedule.Controls.Add(Me.RdbMontly)
        Me.PanelSchedule.Controls.Add(Me.picSchedStartBg)
        Me.PanelSchedule.Controls.Add(Me.dtBackupTime)
        Me.PanelSchedule.Controls.Add(Me.dtBackupDate)
        Me.PanelSchedule.Controls.Add(Me.GroupBoxDays)
        Me.PanelSchedule.Controls.Add(Me.CbSnapShotFrequncy)
        Me.PanelSchedule.Location = New System.Drawing.Point(205, 5)
        Me.PanelSchedule.Name = "PanelSchedule"
        Me.PanelSchedule.Size = New System.Drawing.Size(650, 520)
        Me.PanelSchedule.TabIndex = 11
        '
        'RbtDaily
        '
        Me.RbtDaily.Checked = True
        Me.RbtDaily.Location = New System.Drawing.Point(15, 15)
        Me.RbtDaily.Name = "RbtDaily"
        Me.RbtDaily.Size = New System.Drawing.Size(100, 24)
        Me.RbtDaily.TabIndex = 0
        Me.RbtDaily.TabStop = True
        Me.RbtDaily.Text = "Daily"
        Me.RbtDaily.UseVisualStyleBackColor = True
        '
        'RdbWeekly
        '
        Me.RdbWeekly.Location = New System.Drawing.Point(125, 15)
        Me.RdbWeekly.Name = "RdbWeekly"
        Me.RdbWeekly.Size = New System.Drawing.Size(100, 24)
        Me.RdbWeekly.TabIndex = 1
        Me.RdbWeekly.TabStop = True
        Me.RdbWeekly.Text = "Weekly"
        Me.RdbWeekly.UseVisualStyleBackColor = True
        '
        'RdbMontly
        '
        Me.RdbMontly.Location = New System.Drawing.Point(235, 15)
        Me.RdbMontly.Name = "RdbMontly"
        Me.RdbMontly.Size = New System.Drawing.Size(100, 24)
        Me.RdbMontly.TabIndex = 2
        Me.RdbMontly.TabStop = True
        Me.RdbMontly.Text = "Monthly"
        Me.RdbMontly.UseVisualStyleBackColor = True
        '
        'picSchedStartBg
        '
        Me.picSchedStartBg.Location = New System.Drawing.Point(15, 50)
        Me.picSchedStartBg.Name = "picSchedStartBg"
        Me.picSchedStartBg.Size = New System.Drawing.Size(110, 33)
        Me.picSchedStartBg.TabIndex = 3
        '
        'dtBackupTime
        '
        Me.dtBackupTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtBackupTime.Location = New System.Drawing.Point(20, 55)
        Me.dtBackupTime.Name = "dtBackupTime"
        Me.dtBackupTime.ShowUpDown = True
        Me.dtBackupTime.Size = New System.Drawing.Size(100, 20)
        Me.dtBackupTime.TabIndex = 4
        '
        'dtBackupDate
        '
        Me.dtBackupDate.Location = New System.Drawing.Point(130, 55)
        Me.dtBackupDate.Name = "dtBackupDate"
        Me.dtBackupDate.Size = New System.Drawing.Size(170, 20)
        Me.dtBackupDate.TabIndex = 5
        Me.dtBackupDate.Visible = False
        '
        'GroupBoxDays
        '
        Me.GroupBoxDays.Controls.Add(Me.RadioButtonMonday)
        Me.GroupBoxDays.Controls.Add(Me.RadioButtonTuesday)
        Me.GroupBoxDays.Controls.Add(Me.RadioButtonWednesday)
        Me.GroupBoxDays.Controls.Add(Me.RadioButtonThursday)
        Me.GroupBoxDays.Controls.Add(Me.RadioButtonFriday)
        Me.GroupBoxDays.Controls.Add(Me.RadioButtonSaturday)
        Me.GroupBoxDays.Controls.Add(Me.RadioButtonSunday)
        Me.GroupBoxDays.Location = New System.Drawing.Point(15, 95)
        Me.GroupBoxDays.Name = "GroupBoxDays"
        Me.GroupBoxDays.Size = New System.Drawing.Size(420, 110)
        Me.GroupBoxDays.TabIndex = 6
        Me.GroupBoxDays.Text = "Day"
        Me.GroupBoxDays.Visible = False
        '
        'RadioButtonMonday
        '
        Me.RadioButtonMonday.Checked = True
        Me.RadioButtonMonday.Location = New System.Drawing.Point(10, 25)
        Me.RadioButtonMonday.Name = "RadioButtonMonday"
        Me.RadioButtonMonday.Size = New System.Drawing.Size(95, 24)
        Me.RadioButtonMonday.TabIndex = 0
        Me.RadioButtonMonday.TabStop = True
        Me.RadioButtonMonday.Text = "Monday"
        Me.RadioButtonMonday.UseVisualStyleBackColor = True
        '
        'RadioButtonTuesday
        '
        Me.RadioButtonTuesday.Location = New System.Drawing.Point(110, 25)
        Me.RadioButtonTuesday.Name = "RadioButtonTuesday"
        Me.RadioButtonTuesday.Size = New System.Drawing.Size(95, 24)
        Me.RadioButtonTuesday.TabIndex = 1
        Me.RadioButtonTuesday.TabStop = True
        Me.RadioButtonTuesday.Text = "Tuesday"
        Me.RadioButtonTuesday.UseVisualStyleBackColor = True
        '
        'RadioButtonWednesday
        '
        Me.RadioButtonWednesday.Location = New System.Drawing.Point(210, 25)
        Me.RadioButtonWednesday.Name = "RadioButtonWednesday"
        Me.RadioButtonWednesday.Size = New System.Drawing.Size(95, 24)
        Me.RadioButtonWednesday.TabIndex = 2
        Me.RadioButtonWednesday.TabStop = True
        Me.RadioButtonWednesday.Text = "Wednesday"
        Me.RadioButtonWednesday.UseVisualStyleBackColor = True
        '
        'RadioButtonThursday
        '
        Me.RadioButtonThursday.Location = New System.Drawing.Point(310, 25)
        Me.RadioButtonThursday.Name = "RadioButtonThursday"
        Me.RadioButtonThursday.Size = New System.Drawing.Size(95, 24)
        Me.RadioButtonThursday.TabIndex = 3
        Me.RadioButtonThursday.TabStop = True
        Me.RadioButtonThursday.Text = "Thursday"
        Me.RadioButtonThursday.UseVisualStyleBackColor = True
        '
        'RadioButtonFriday
        '
        Me.RadioButtonFriday.Location = New System.Drawing.Point(10, 55)
        Me.RadioButtonFriday.Name = "RadioButtonFriday"
        Me.RadioButtonFriday.Size = New System.Drawing.Size(95, 24)
        Me.RadioButtonFriday.TabIndex = 4
        Me.RadioButtonFriday.TabStop = True
        Me.RadioButtonFriday.Text = "Friday"
        Me.RadioButtonFriday.UseVisualStyleBackColor = True
        '
        'RadioButtonSaturday
        '
        Me.RadioButtonSaturday.Location = New System.Drawing.Point(110, 55)
        Me.RadioButtonSaturday.Name = "RadioButtonSaturday"
        Me.RadioButtonSaturday.Size = New System.Drawing.Size(95, 24)
        Me.RadioButtonSaturday.TabIndex = 5
        Me.RadioButtonSaturday.TabStop = True
        Me.RadioButtonSaturday.Text = "Saturday"
        Me.RadioButtonSaturday.UseVisualStyleBackColor = True
        '
        'RadioButtonSunday
        '
        Me.RadioButtonSunday.Location = New System.Drawing.Point(210, 55)
        Me.RadioButtonSunday.Name = "RadioButtonSunday"
        Me.RadioButtonSunday.Size = New System.Drawing.Size(95, 24)
        Me.RadioButtonSunday.TabIndex = 6
        Me.RadioButtonSunday.TabStop = True
        Me.RadioButtonSunday.Text = "Sunday"
        Me.RadioButtonSunday.UseVisualStyleBackColor = True
        '
        'CbSnapShotFrequncy
        '
        Me.CbSnapShotFrequncy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbSnapShotFrequncy.Location = New System.Drawing.Point(15, 220)
        Me.CbSnapShotFrequncy.Name = "CbSnapShotFrequncy"
        Me.CbSnapShotFrequncy.Size = New System.Drawing.Size(200, 21)
        Me.CbSnapShotFrequncy.TabIndex = 7
        '
        'PanelHistory
        '
        Me.PanelHistory.Controls.Add(Me.SwitchToCalanderView)
        Me.PanelHistory.Controls.Add(Me.ugrdImageSnapHistory)
        Me.PanelHistory.Location = New System.Drawing.Point(205, 5)
        Me.PanelHistory.Name = "PanelHistory"
        Me.PanelHistory.Size = New System.Drawing.Size(650, 520)
        Me.PanelHistory.TabIndex = 12
        '
        'SwitchToCalanderView
        '
        Me.SwitchToCalanderView.Location = New System.Drawing.Point(10, 10)
        Me.SwitchToCalanderView.Name = "SwitchToCalanderView"
        Me.SwitchToCalanderView.Size = New System.Drawing.Size(200, 20)
        Me.SwitchToCalanderView.TabIndex = 0
        Me.SwitchToCalanderView.TabStop = True
        Me.SwitchToCalanderView.Text = "Calendar view"
        '
        'ugrdImageSnapHistory
        '
        Me.ugrdImageSnapHistory.ContextMenuStrip = Me.cmuUgrdImageSnapHistory
        Me.ugrdImageSnapHistory.Location = New System.Drawing.Point(10, 35)
        Me.ugrdImageSnapHistory.Name = "ugrdImageSnapHistory"
        Me.ugrdImageSnapHistory.Size = New System.Drawing.Size(630, 475)
        Me.ugrdImageSnapHistory.TabIndex = 1
        '
        'PanelHistory2
        '
        Me.PanelHistory2.Controls.Add(Me.SwitchToTreeView)
        Me.PanelHistory2.Controls.Add(Me.CBoxHistoryBackupDrive)
        Me.PanelHistory2.Controls.Add(Me.CBoxHistroy2UserId)
        Me.PanelHistory2.Controls.Add(Me.MonthCalendarRestorePoints)
        Me.PanelHistory2.Controls.Add(Me.ListBoxImagesTime)
        Me.PanelHistory2.Location = New System.Drawing.Point(205, 5)
        Me.PanelHistory2.Name = "PanelHistory2"
        Me.PanelHistory2.Size = New System.Drawing.Size(650, 520)
        Me.PanelHistory2.TabIndex = 13
        '
        'SwitchToTreeView
        '
        Me.SwitchToTreeView.Location = New System.Drawing.Point(10, 10)
        Me.SwitchToTreeView.Name = "SwitchToTreeView"
        Me.SwitchToTreeView.Size = New System.Drawing.Size(200, 20)
        Me.SwitchToTreeView.TabIndex = 0
        Me.SwitchToTreeView.TabStop = True
        Me.SwitchToTreeView.Text = "List view"
        '
        'CBoxHistoryBackupDrive
        '
        Me.CBoxHistoryBackupDrive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBoxHistoryBackupDrive.Location = New System.Drawing.Point(10, 35)
        Me.CBoxHistoryBackupDrive.Name = "CBoxHistoryBackupDrive"
        Me.CBoxHistoryBackupDrive.Size = New System.Drawing.Size(250, 21)
        Me.CBoxHistoryBackupDrive.TabIndex = 1
        '
        'CBoxHistroy2UserId
        '
        Me.CBoxHistroy2UserId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBoxHistroy2UserId.Location = New System.Drawing.Point(270, 35)
        Me.CBoxHistroy2UserId.Name = "CBoxHistroy2UserId"
        Me.CBoxHistroy2UserId.Size = New System.Drawing.Size(250, 21)
        Me.CBoxHistroy2UserId.TabIndex = 2
        '
        'MonthCalendarRestorePoints
        '
        Me.MonthCalendarRestorePoints.Location = New System.Drawing.Point(10, 70)
        Me.MonthCalendarRestorePoints.MaxSelectionCount = 1
        Me.MonthCalendarRestorePoints.Name = "MonthCalendarRestorePoints"
        Me.MonthCalendarRestorePoints.Size = New System.Drawing.Size(230, 160)
        Me.MonthCalendarRestorePoints.TabIndex = 3
        '
        'ListBoxImagesTime
        '
        Me.ListBoxImagesTime.ContextMenuStrip = Me.ImageMenuTools
        Me.ListBoxImagesTime.Location = New System.Drawing.Point(270, 70)
        Me.ListBoxImagesTime.Name = "ListBoxImagesTime"
        Me.ListBoxImagesTime.Size = New System.Drawing.Size(250, 160)
        Me.ListBoxImagesTime.TabIndex = 4
        Me.ListBoxImagesTime.Visible = False
        '
        'PanelConsolidateSnapshots
        '
        Me.PanelConsolidateSnapshots.Controls.Add(Me.lblBackupDrive2)
        Me.PanelConsolidateSnapshots.Controls.Add(Me.cmbBackupDrive2)
        Me.PanelConsolidateSnapshots.Controls.Add(Me.lblComputerName2)
        Me.PanelConsolidateSnapshots.Controls.Add(Me.cmbUserIdName2)
        Me.PanelConsolidateSnapshots.Controls.Add(Me.lblVolume2)
        Me.PanelConsolidateSnapshots.Controls.Add(Me.cmbVolume2)
        Me.PanelConsolidateSnapshots.Controls.Add(Me.lblImageBackup2)
        Me.PanelConsolidateSnapshots.Controls.Add(Me.cmbImageBackup2)
        Me.PanelConsolidateSnapshots.Controls.Add(Me.lblSnapshot2)
        Me.PanelConsolidateSnapshots.Controls.Add(Me.cmbSnapshot2)
        Me.PanelConsolidateSnapshots.Location = New System.Drawing.Point(205, 5)
        Me.PanelConsolidateSnapshots.Name = "PanelConsolidateSnapshots"
        Me.PanelConsolidateSnapshots.Size = New System.Drawing.Size(650, 520)
        Me.PanelConsolidateSnapshots.TabIndex = 14
        '
        'lblBackupDrive2
        '
        Me.lblBackupDrive2.Location = New System.Drawing.Point(15, 18)
        Me.lblBackupDrive2.Name = "lblBackupDrive2"
        Me.lblBackupDrive2.Size = New System.Drawing.Size(180, 20)
        Me.lblBackupDrive2.TabIndex = 0
        Me.lblBackupDrive2.Text = "Backup drive:"
        '
        'cmbBackupDrive2
        '
        Me.cmbBackupDrive2.Location = New System.Drawing.Point(200, 15)
        Me.cmbBackupDrive2.Name = "cmbBackupDrive2"
        Me.cmbBackupDrive2.Size = New System.Drawing.Size(300, 21)
        Me.cmbBackupDrive2.TabIndex = 1
        '
        'lblComputerName2
        '
        Me.lblComputerName2.Location = New System.Drawing.Point(15, 48)
        Me.lblComputerName2.Name = "lblComputerName2"
        Me.lblComputerName2.Size = New System.Drawing.Size(180, 20)
        Me.lblComputerName2.TabIndex = 2
        Me.lblComputerName2.Text = "Computer:"
        '
        'cmbUserIdName2
        '
        Me.cmbUserIdName2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUserIdName2.Location = New System.Drawing.Point(200, 45)
        Me.cmbUserIdName2.Name = "cmbUserIdName2"
        Me.cmbUserIdName2.Size = New System.Drawing.Size(300, 21)
        Me.cmbUserIdName2.TabIndex = 3
        '
        'lblVolume2
        '
        Me.lblVolume2.Location = New System.Drawing.Point(15, 78)
        Me.lblVolume2.Name = "lblVolume2"
        Me.lblVolume2.Size = New System.Drawing.Size(180, 20)
        Me.lblVolume2.TabIndex = 4
        Me.lblVolume2.Text = "Volume:"
        '
        'cmbVolume2
        '
        Me.cmbVolume2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVolume2.Location = New System.Drawing.Point(200, 75)
        Me.cmbVolume2.Name = "cmbVolume2"
        Me.cmbVolume2.Size = New System.Drawing.Size(300, 21)
        Me.cmbVolume2.TabIndex = 5
        '
        'lblImageBackup2
        '
        Me.lblImageBackup2.Location = New System.Drawing.Point(15, 108)
        Me.lblImageBackup2.Name = "lblImageBackup2"
        Me.lblImageBackup2.Size = New System.Drawing.Size(180, 20)
        Me.lblImageBackup2.TabIndex = 6
        Me.lblImageBackup2.Text = "Image backup:"
        '
        'cmbImageBackup2
        '
        Me.cmbImageBackup2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImageBackup2.Location = New System.Drawing.Point(200, 105)
        Me.cmbImageBackup2.Name = "cmbImageBackup2"
        Me.cmbImageBackup2.Size = New System.Drawing.Size(300, 21)
        Me.cmbImageBackup2.TabIndex = 7
        '
        'lblSnapshot2
        '
        Me.lblSnapshot2.Location = New System.Drawing.Point(15, 138)
        Me.lblSnapshot2.Name = "lblSnapshot2"
        Me.lblSnapshot2.Size = New System.Drawing.Size(180, 20)
        Me.lblSnapshot2.TabIndex = 8
        Me.lblSnapshot2.Text = "Snapshot:"
        '
        'cmbSnapshot2
        '
        Me.cmbSnapshot2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSnapshot2.Location = New System.Drawing.Point(200, 135)
        Me.cmbSnapshot2.Name = "cmbSnapshot2"
        Me.cmbSnapshot2.Size = New System.Drawing.Size(300, 21)
        Me.cmbSnapshot2.TabIndex = 9
        '
        'PanelArchive
        '
        Me.PanelArchive.Controls.Add(Me.RbArchiveDataToLocalVolume)
        Me.PanelArchive.Controls.Add(Me.RbArchiveDataToFTP)
        Me.PanelArchive.Controls.Add(Me.ComBArchiveToLocalVolume)
        Me.PanelArchive.Controls.Add(Me.ComBArchiveToFTP)
        Me.PanelArchive.Location = New System.Drawing.Point(205, 5)
        Me.PanelArchive.Name = "PanelArchive"
        Me.PanelArchive.Size = New System.Drawing.Size(650, 520)
        Me.PanelArchive.TabIndex = 15
        '
        'RbArchiveDataToLocalVolume
        '
        Me.RbArchiveDataToLocalVolume.Checked = True
        Me.RbArchiveDataToLocalVolume.Location = New System.Drawing.Point(15, 15)
        Me.RbArchiveDataToLocalVolume.Name = "RbArchiveDataToLocalVolume"
        Me.RbArchiveDataToLocalVolume.Size = New System.Drawing.Size(300, 24)
        Me.RbArchiveDataToLocalVolume.TabIndex = 0
        Me.RbArchiveDataToLocalVolume.TabStop = True
        Me.RbArchiveDataToLocalVolume.Text = "Archive to a local volume"
        Me.RbArchiveDataToLocalVolume.UseVisualStyleBackColor = True
        '
        'RbArchiveDataToFTP
        '
        Me.RbArchiveDataToFTP.Location = New System.Drawing.Point(15, 45)
        Me.RbArchiveDataToFTP.Name = "RbArchiveDataToFTP"
        Me.RbArchiveDataToFTP.Size = New System.Drawing.Size(300, 24)
        Me.RbArchiveDataToFTP.TabIndex = 1
        Me.RbArchiveDataToFTP.TabStop = True
        Me.RbArchiveDataToFTP.Text = "Archive to an FTP site"
        Me.RbArchiveDataToFTP.UseVisualStyleBackColor = True
        '
        'ComBArchiveToLocalVolume
        '
        Me.ComBArchiveToLocalVolume.Location = New System.Drawing.Point(15, 80)
        Me.ComBArchiveToLocalVolume.Name = "ComBArchiveToLocalVolume"
        Me.ComBArchiveToLocalVolume.Size = New System.Drawing.Size(300, 21)
        Me.ComBArchiveToLocalVolume.TabIndex = 2
        '
        'ComBArchiveToFTP
        '
        Me.ComBArchiveToFTP.Location = New System.Drawing.Point(15, 80)
        Me.ComBArchiveToFTP.Name = "ComBArchiveToFTP"
        Me.ComBArchiveToFTP.Size = New System.Drawing.Size(300, 21)
        Me.ComBArchiveToFTP.TabIndex = 3
        Me.ComBArchiveToFTP.Visible = False
        '
        'PanelChooseRestoreType
        '
        Me.PanelChooseRestoreType.Controls.Add(Me.RbRestoreImage)
        Me.PanelChooseRestoreType.Controls.Add(Me.RbRestoreFile)
        Me.PanelChooseRestoreType.Controls.Add(Me.RbRestoreEmail)
        Me.PanelChooseRestoreType.Location = New System.Drawing.Point(205, 5)
        Me.PanelChooseRestoreType.Name = "PanelChooseRestoreType"
        Me.PanelChooseRestoreType.Size = New System.Drawing.Size(650, 520)
        Me.PanelChooseRestoreType.TabIndex = 16
        '
        'RbRestoreImage
        '
        Me.RbRestoreImage.Checked = True
        Me.RbRestoreImage.Location = New System.Drawing.Point(15, 15)
        Me.RbRestoreImage.Name = "RbRestoreImage"
        Me.RbRestoreImage.Size = New System.Drawing.Size(300, 24)
        Me.RbRestoreImage.TabIndex = 0
        Me.RbRestoreImage.TabStop = True
        Me.RbRestoreImage.Text = "Restore an image"
        Me.RbRestoreImage.UseVisualStyleBackColor = True
        '
        'RbRestoreFile
        '
        Me.RbRestoreFile.Location = New System.Drawing.Point(15, 45)
        Me.RbRestoreFile.Name = "RbRestoreFile"
        Me.RbRestoreFile.Size = New System.Drawing.Size(300, 24)
        Me.RbRestoreFile.TabIndex = 1
        Me.RbRestoreFile.TabStop = True
        Me.RbRestoreFile.Text = "Restore files"
        Me.RbRestoreFile.UseVisualStyleBackColor = True
        '
        'RbRestoreEmail
        '
        Me.RbRestoreEmail.Location = New System.Drawing.Point(15, 75)
        Me.RbRestoreEmail.Name = "RbRestoreEmail"
        Me.RbRestoreEmail.Size = New System.Drawing.Size(300, 24)
        Me.RbRestoreEmail.TabIndex = 2
        Me.RbRestoreEmail.TabStop = True
        Me.RbRestoreEmail.Text = "Restore e-mail"
        Me.RbRestoreEmail.UseVisualStyleBackColor = True
        '
        'PanelImageRestore
        '
        Me.PanelImageRestore.Controls.Add(Me.Label5)
        Me.PanelImageRestore.Controls.Add(Me.CbDriveToRestoreFrom)
        Me.PanelImageRestore.Controls.Add(Me.Label4)
        Me.PanelImageRestore.Controls.Add(Me.CbRestoreUserId)
        Me.PanelImageRestore.Controls.Add(Me.Label3)
        Me.PanelImageRestore.Controls.Add(Me.CbRestoreImageDate)
        Me.PanelImageRestore.Controls.Add(Me.Label2)
        Me.PanelImageRestore.Controls.Add(Me.CbSnapShotDate)
        Me.PanelImageRestore.Controls.Add(Me.Label1)
        Me.PanelImageRestore.Controls.Add(Me.CbRetoreTragetDriveList)
        Me.PanelImageRestore.Controls.Add(Me.LabelImageRestoreDriveList)
        Me.PanelImageRestore.Controls.Add(Me.lblTargetDriveIndex)
        Me.PanelImageRestore.Location = New System.Drawing.Point(205, 5)
        Me.PanelImageRestore.Name = "PanelImageRestore"
        Me.PanelImageRestore.Size = New System.Drawing.Size(650, 520)
        Me.PanelImageRestore.TabIndex = 17
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(15, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(180, 20)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Restore from drive:"
        '
        'CbDriveToRestoreFrom
        '
        Me.CbDriveToRestoreFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbDriveToRestoreFrom.Location = New System.Drawing.Point(200, 15)
        Me.CbDriveToRestoreFrom.Name = "CbDriveToRestoreFrom"
        Me.CbDriveToRestoreFrom.Size = New System.Drawing.Size(300, 21)
        Me.CbDriveToRestoreFrom.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(15, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(180, 20)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Computer:"
        '
        'CbRestoreUserId
        '
        Me.CbRestoreUserId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbRestoreUserId.Location = New System.Drawing.Point(200, 45)
        Me.CbRestoreUserId.Name = "CbRestoreUserId"
        Me.CbRestoreUserId.Size = New System.Drawing.Size(300, 21)
        Me.CbRestoreUserId.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(15, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(180, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Image date:"
        '
        'CbRestoreImageDate
        '
        Me.CbRestoreImageDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbRestoreImageDate.Location = New System.Drawing.Point(200, 75)
        Me.CbRestoreImageDate.Name = "CbRestoreImageDate"
        Me.CbRestoreImageDate.Size = New System.Drawing.Size(300, 21)
        Me.CbRestoreImageDate.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(15, 108)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(180, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Snapshot date:"
        '
        'CbSnapShotDate
        '
        Me.CbSnapShotDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbSnapShotDate.Location = New System.Drawing.Point(200, 105)
        Me.CbSnapShotDate.Name = "CbSnapShotDate"
        Me.CbSnapShotDate.Size = New System.Drawing.Size(300, 21)
        Me.CbSnapShotDate.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(15, 138)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(180, 20)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Restore to drive:"
        '
        'CbRetoreTragetDriveList
        '
        Me.CbRetoreTragetDriveList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbRetoreTragetDriveList.Location = New System.Drawing.Point(200, 135)
        Me.CbRetoreTragetDriveList.Name = "CbRetoreTragetDriveList"
        Me.CbRetoreTragetDriveList.Size = New System.Drawing.Size(300, 21)
        Me.CbRetoreTragetDriveList.TabIndex = 9
        '
        'LabelImageRestoreDriveList
        '
        Me.LabelImageRestoreDriveList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabelImageRestoreDriveList.Location = New System.Drawing.Point(200, 165)
        Me.LabelImageRestoreDriveList.Name = "LabelImageRestoreDriveList"
        Me.LabelImageRestoreDriveList.Size = New System.Drawing.Size(300, 20)
        Me.LabelImageRestoreDriveList.TabIndex = 10
        Me.LabelImageRestoreDriveList.Text = "Refresh the drive list"
        '
        'lblTargetDriveIndex
        '
        Me.lblTargetDriveIndex.Location = New System.Drawing.Point(15, 195)
        Me.lblTargetDriveIndex.Name = "lblTargetDriveIndex"
        Me.lblTargetDriveIndex.Size = New System.Drawing.Size(50, 20)
        Me.lblTargetDriveIndex.TabIndex = 11
        Me.lblTargetDriveIndex.Text = ""
        Me.lblTargetDriveIndex.Visible = False
        '
        'PanelMessages
        '
        Me.PanelMessages.Location = New System.Drawing.Point(205, 5)
        Me.PanelMessages.Name = "PanelMessages"
        Me.PanelMessages.Size = New System.Drawing.Size(650, 520)
        Me.PanelMessages.TabIndex = 18
        '
        'PanelSelectFiles2
        '
        Me.PanelSelectFiles2.Controls.Add(Me.tvJobListFiles)
        Me.PanelSelectFiles2.Location = New System.Drawing.Point(205, 5)
        Me.PanelSelectFiles2.Name = "PanelSelectFiles2"
        Me.PanelSelectFiles2.Size = New System.Drawing.Size(650, 520)
        Me.PanelSelectFiles2.TabIndex = 19
        '
        'tvJobListFiles
        '
        Me.tvJobListFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvJobListFiles.Location = New System.Drawing.Point(0, 0)
        Me.tvJobListFiles.Name = "tvJobListFiles"
        Me.tvJobListFiles.Size = New System.Drawing.Size(650, 520)
        Me.tvJobListFiles.TabIndex = 0
        '
        'PicContentFrame
        '
        Me.PicContentFrame.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicContentFrame.Location = New System.Drawing.Point(205, 5)
        Me.PicContentFrame.Name = "PicContentFrame"
        Me.PicContentFrame.Size = New System.Drawing.Size(650, 520)
        Me.PicContentFrame.TabIndex = 20
        '
        'PicBackGrayed
        '
        Me.PicBackGrayed.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PicBackGrayed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicBackGrayed.Location = New System.Drawing.Point(585, 535)
        Me.PicBackGrayed.Name = "PicBackGrayed"
        Me.PicBackGrayed.Size = New System.Drawing.Size(80, 40)
        Me.PicBackGrayed.TabIndex = 21
        '
        'PicBack
        '
        Me.PicBack.BackColor = System.Drawing.SystemColors.Highlight
        Me.PicBack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicBack.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PicBack.Location = New System.Drawing.Point(585, 535)
        Me.PicBack.Name = "PicBack"
        Me.PicBack.Size = New System.Drawing.Size(80, 40)
        Me.PicBack.TabIndex = 22
        '
        'PicNextGrayed
        '
        Me.PicNextGrayed.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PicNextGrayed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicNextGrayed.Location = New System.Drawing.Point(675, 535)
        Me.PicNextGrayed.Name = "PicNextGrayed"
        Me.PicNextGrayed.Size = New System.Drawing.Size(80, 40)
        Me.PicNextGrayed.TabIndex = 23
        '
        'PicNext
        '
        Me.PicNext.BackColor = System.Drawing.SystemColors.Highlight
        Me.PicNext.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PicNext.Location = New System.Drawing.Point(675, 535)
        Me.PicNext.Name = "PicNext"
        Me.PicNext.Size = New System.Drawing.Size(80, 40)
        Me.PicNext.TabIndex = 24
        '
        'PicCancelGrayed
        '
        Me.PicCancelGrayed.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PicCancelGrayed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicCancelGrayed.Location = New System.Drawing.Point(765, 535)
        Me.PicCancelGrayed.Name = "PicCancelGrayed"
        Me.PicCancelGrayed.Size = New System.Drawing.Size(80, 40)
        Me.PicCancelGrayed.TabIndex = 25
        '
        'PicCancel
        '
        Me.PicCancel.BackColor = System.Drawing.SystemColors.Highlight
        Me.PicCancel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PicCancel.Location = New System.Drawing.Point(765, 535)
        Me.PicCancel.Name = "PicCancel"
        Me.PicCancel.Size = New System.Drawing.Size(80, 40)
        Me.PicCancel.TabIndex = 26
        '
        'lblStatusPanel
        '
        Me.lblStatusPanel.Location = New System.Drawing.Point(205, 590)
        Me.lblStatusPanel.Name = "lblStatusPanel"
        Me.lblStatusPanel.Size = New System.Drawing.Size(650, 20)
        Me.lblStatusPanel.TabIndex = 27
        Me.lblStatusPanel.Text = ""
        '
        'UltraExplorerBarContainerControl1
        '
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.RTBoxHome)
        Me.UltraExplorerBarContainerControl1.Location = New System.Drawing.Point(0, 28)
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        Me.UltraExplorerBarContainerControl1.Size = New System.Drawing.Size(200, 480)
        Me.UltraExplorerBarContainerControl1.TabIndex = 0
        '
        'RTBoxHome
        '
        Me.RTBoxHome.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RTBoxHome.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTBoxHome.Name = "RTBoxHome"
        Me.RTBoxHome.ReadOnly = True
        Me.RTBoxHome.TabIndex = 0
        Me.RTBoxHome.Text = ""
        '
        'UltraExplorerBarContainerControl3
        '
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.RTBoxRebuild)
        Me.UltraExplorerBarContainerControl3.Location = New System.Drawing.Point(0, 28)
        Me.UltraExplorerBarContainerControl3.Name = "UltraExplorerBarContainerControl3"
        Me.UltraExplorerBarContainerControl3.Size = New System.Drawing.Size(200, 480)
        Me.UltraExplorerBarContainerControl3.TabIndex = 0
        '
        'RTBoxRebuild
        '
        Me.RTBoxRebuild.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RTBoxRebuild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTBoxRebuild.Name = "RTBoxRebuild"
        Me.RTBoxRebuild.ReadOnly = True
        Me.RTBoxRebuild.TabIndex = 0
        Me.RTBoxRebuild.Text = ""
        '
        'UltraExplorerBarContainerControl2
        '
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.RTBoxConfiguration)
        Me.UltraExplorerBarContainerControl2.Location = New System.Drawing.Point(0, 28)
        Me.UltraExplorerBarContainerControl2.Name = "UltraExplorerBarContainerControl2"
        Me.UltraExplorerBarContainerControl2.Size = New System.Drawing.Size(200, 480)
        Me.UltraExplorerBarContainerControl2.TabIndex = 0
        '
        'RTBoxConfiguration
        '
        Me.RTBoxConfiguration.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RTBoxConfiguration.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTBoxConfiguration.Name = "RTBoxConfiguration"
        Me.RTBoxConfiguration.ReadOnly = True
        Me.RTBoxConfiguration.TabIndex = 0
        Me.RTBoxConfiguration.Text = ""
        '
        'UltraExplorerBarContainerControl4
        '
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.RTBoxInformation)
        Me.UltraExplorerBarContainerControl4.Location = New System.Drawing.Point(0, 28)
        Me.UltraExplorerBarContainerControl4.Name = "UltraExplorerBarContainerControl4"
        Me.UltraExplorerBarContainerControl4.Size = New System.Drawing.Size(200, 480)
        Me.UltraExplorerBarContainerControl4.TabIndex = 0
        '
        'RTBoxInformation
        '
        Me.RTBoxInformation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RTBoxInformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTBoxInformation.Name = "RTBoxInformation"
        Me.RTBoxInformation.ReadOnly = True
        Me.RTBoxInformation.TabIndex = 0
        Me.RTBoxInformation.Text = ""
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuEdit, Me.MenuItem2, Me.MenuTools, Me.MenuUnMount, Me.MenuHelp})
        '
        'DraggingTimer
        '
        Me.DraggingTimer.Interval = 10
        '
        'ContextMenuStripPercent
        '
        Me.ContextMenuStripPercent.Name = "ContextMenuStripPercent"
        Me.ContextMenuStripPercent.Size = New System.Drawing.Size(61, 4)
        '
        'ContextMenuChannelProperties
        '
        Me.ContextMenuChannelProperties.Name = "ContextMenuChannelProperties"
        Me.ContextMenuChannelProperties.Size = New System.Drawing.Size(61, 4)
        '
        'ContextMenuHostProperties
        '
        Me.ContextMenuHostProperties.Name = "ContextMenuHostProperties"
        Me.ContextMenuHostProperties.Size = New System.Drawing.Size(61, 4)
        '
        'ContextMenuDowngradBios
        '
        Me.ContextMenuDowngradBios.Name = "ContextMenuDowngradBios"
        Me.ContextMenuDowngradBios.Size = New System.Drawing.Size(61, 4)
        '
        'ContextMenuUnMount
        '
        Me.ContextMenuUnMount.Name = "ContextMenuUnMount"
        Me.ContextMenuUnMount.Size = New System.Drawing.Size(61, 4)
        '
        'cmuUgrdImageSnapHistory
        '
        Me.cmuUgrdImageSnapHistory.Name = "cmuUgrdImageSnapHistory"
        Me.cmuUgrdImageSnapHistory.Size = New System.Drawing.Size(61, 4)
        '
        'ImageMenuTools
        '
        Me.ImageMenuTools.Name = "ImageMenuTools"
        Me.ImageMenuTools.Size = New System.Drawing.Size(61, 4)
        '
        'MenuFile
        '
        Me.MenuFile.Index = 0
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCloseApp, Me.MenuFileDiv2, Me.mnuExitApp})
        Me.MenuFile.Text = "&File"
        '
        'mnuCloseApp
        '
        Me.mnuCloseApp.Index = 0
        Me.mnuCloseApp.Text = "&Close"
        '
        'MenuFileDiv2
        '
        Me.MenuFileDiv2.Index = 1
        Me.MenuFileDiv2.Text = "-"
        '
        'mnuExitApp
        '
        Me.mnuExitApp.Index = 2
        Me.mnuExitApp.Text = "E&xit"
        '
        'MenuEdit
        '
        Me.MenuEdit.Index = 1
        Me.MenuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPreferences, Me.MenuItem1, Me.mnuConfigureEmail})
        Me.MenuEdit.Text = "&Edit"
        '
        'mnuPreferences
        '
        Me.mnuPreferences.Index = 0
        Me.mnuPreferences.Text = "&Preferences..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'mnuConfigureEmail
        '
        Me.mnuConfigureEmail.Index = 2
        Me.mnuConfigureEmail.Text = "&Email Notification..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuHardwareProperties})
        Me.MenuItem2.Text = "&View"
        '
        'MenuHardwareProperties
        '
        Me.MenuHardwareProperties.Index = 0
        Me.MenuHardwareProperties.Text = "&Hardware Properties"
        '
        'MenuTools
        '
        Me.MenuTools.Index = 3
        Me.MenuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemQuickBackup, Me.MnuQuickSnapshot, Me.MnuDiskCopy, Me.mnuDiv4, Me.MenuItemTools, Me.MenuItemSwapSpecific, Me.mnuToolsDiv2, Me.mnuCreateRecoveryCD, Me.mnuConsolidateSnapshots, Me.mnuApplySnapshots, Me.MenuItem12, Me.MenuItem4})
        Me.MenuTools.Text = "&Tools"
        '
        'MenuItemQuickBackup
        '
        Me.MenuItemQuickBackup.Index = 0
        Me.MenuItemQuickBackup.Text = "&Quick Backup"
        '
        'MnuQuickSnapshot
        '
        Me.MnuQuickSnapshot.Index = 1
        Me.MnuQuickSnapshot.Text = "Quick &Snapshot"
        Me.MnuQuickSnapshot.Visible = False
        '
        'MnuDiskCopy
        '
        Me.MnuDiskCopy.Index = 2
        Me.MnuDiskCopy.Text = "&Disk Copy..."
        '
        'mnuDiv4
        '
        Me.mnuDiv4.Index = 3
        Me.mnuDiv4.Text = "-"
        '
        'MenuItemTools
        '
        Me.MenuItemTools.Index = 4
        Me.MenuItemTools.Text = "D&evices"
        '
        'MenuItemSwapSpecific
        '
        Me.MenuItemSwapSpecific.Index = 5
        Me.MenuItemSwapSpecific.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mmuSwapProperties, Me.MenuItem3, Me.mmuFirmwareUpgrade})
        Me.MenuItemSwapSpecific.Text = "S&wap Drive"
        '
        'mmuSwapProperties
        '
        Me.mmuSwapProperties.Index = 0
        Me.mmuSwapProperties.Text = "&Properties"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        '
        'mmuFirmwareUpgrade
        '
        Me.mmuFirmwareUpgrade.Index = 2
        Me.mmuFirmwareUpgrade.Text = "&Firmware Upgrade..."
        '
        'mnuToolsDiv2
        '
        Me.mnuToolsDiv2.Index = 6
        Me.mnuToolsDiv2.Text = "-"
        '
        'mnuCreateRecoveryCD
        '
        Me.mnuCreateRecoveryCD.Index = 7
        Me.mnuCreateRecoveryCD.Text = "Create &Recovery CD..."
        '
        'mnuConsolidateSnapshots
        '
        Me.mnuConsolidateSnapshots.Index = 8
        Me.mnuConsolidateSnapshots.Text = "&Consolidate Snapshots..."
        Me.mnuConsolidateSnapshots.Visible = False
        '
        'mnuApplySnapshots
        '
        Me.mnuApplySnapshots.Index = 9
        Me.mnuApplySnapshots.Text = "&Apply Snapshots..."
        Me.mnuApplySnapshots.Visible = False
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 10
        Me.MenuItem12.Text = "-"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 11
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem6})
        Me.MenuItem4.Text = "&Logs"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewApplicationLog, Me.mnuViewMonitorLogs, Me.mnuViewDLLLogs, Me.mnuViewEzMountLogs, Me.MenuViewDupliDiskLog})
        Me.MenuItem5.Text = "&View"
        '
        'mnuViewApplicationLog
        '
        Me.mnuViewApplicationLog.Index = 0
        Me.mnuViewApplicationLog.Text = "&Application Log"
        '
        'mnuViewMonitorLogs
        '
        Me.mnuViewMonitorLogs.Index = 1
        Me.mnuViewMonitorLogs.Text = "&Monitor Program Logs"
        '
        'mnuViewDLLLogs
        '
        Me.mnuViewDLLLogs.Index = 2
        Me.mnuViewDLLLogs.Text = "Device &Library Logs"
        '
        'mnuViewEzMountLogs
        '
        Me.mnuViewEzMountLogs.Index = 3
        Me.mnuViewEzMountLogs.Text = "Mount &Driver Logs"
        '
        'MenuViewDupliDiskLog
        '
        Me.MenuViewDupliDiskLog.Index = 4
        Me.MenuViewDupliDiskLog.Text = "&Unit Log"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClearApplicationLogs, Me.mnuClearMonitorLogs, Me.mnuClearDLLLogs, Me.mnuClearEzMountLogs, Me.MenuClearDupliDiskLogs})
        Me.MenuItem6.Text = "&Clear"
        '
        'mnuClearApplicationLogs
        '
        Me.mnuClearApplicationLogs.Index = 0
        Me.mnuClearApplicationLogs.Text = "&Application Log"
        '
        'mnuClearMonitorLogs
        '
        Me.mnuClearMonitorLogs.Index = 1
        Me.mnuClearMonitorLogs.Text = "&Monitor Program Logs"
        '
        'mnuClearDLLLogs
        '
        Me.mnuClearDLLLogs.Index = 2
        Me.mnuClearDLLLogs.Text = "Device &Library Logs"
        '
        'mnuClearEzMountLogs
        '
        Me.mnuClearEzMountLogs.Index = 3
        Me.mnuClearEzMountLogs.Text = "Mount &Driver Logs"
        '
        'MenuClearDupliDiskLogs
        '
        Me.MenuClearDupliDiskLogs.Index = 4
        Me.MenuClearDupliDiskLogs.Text = "&Unit Log"
        '
        'MenuUnMount
        '
        Me.MenuUnMount.Index = 4
        Me.MenuUnMount.Text = "&UnMount"
        Me.MenuUnMount.Visible = False
        '
        'MenuHelp
        '
        Me.MenuHelp.Index = 5
        Me.MenuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpTopics, Me.mnuDiv5, Me.mnuCheckForUpdates, Me.mnuRegisterApp, Me.mnuPurchaseLicense, Me.mnuGetTechSupport, Me.mnuSendLogs, Me.mnuBrireliaHomePage, Me.mnuDiv6, Me.mnuAboutApp})
        Me.MenuHelp.Text = "&Help"
        '
        'mnuHelpTopics
        '
        Me.mnuHelpTopics.Index = 0
        Me.mnuHelpTopics.Text = "&Help Topics"
        '
        'mnuDiv5
        '
        Me.mnuDiv5.Index = 1
        Me.mnuDiv5.Text = "-"
        '
        'mnuCheckForUpdates
        '
        Me.mnuCheckForUpdates.Index = 2
        Me.mnuCheckForUpdates.Text = "Check for &Updates..."
        '
        'mnuRegisterApp
        '
        Me.mnuRegisterApp.Index = 3
        Me.mnuRegisterApp.Text = "&Register..."
        '
        'mnuPurchaseLicense
        '
        Me.mnuPurchaseLicense.Index = 4
        Me.mnuPurchaseLicense.Text = "&Purchase License..."
        '
        'mnuGetTechSupport
        '
        Me.mnuGetTechSupport.Index = 5
        Me.mnuGetTechSupport.Text = "Get &Technical Support..."
        '
        'mnuSendLogs
        '
        Me.mnuSendLogs.Index = 6
        Me.mnuSendLogs.Text = "&Send Logs to Support..."
        '
        'mnuBrireliaHomePage
        '
        Me.mnuBrireliaHomePage.Index = 7
        Me.mnuBrireliaHomePage.Text = "Home &Page"
        '
        'mnuDiv6
        '
        Me.mnuDiv6.Index = 8
        Me.mnuDiv6.Text = "-"
        '
        'mnuAboutApp
        '
        Me.mnuAboutApp.Index = 9
        Me.mnuAboutApp.Text = "&About..."
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(860, 620)
        Me.Controls.Add(Me.PanelRaidDevices)
        Me.Controls.Add(Me.PanelConfigurationTabControl)
        Me.Controls.Add(Me.PanelProgressBar)
        Me.Controls.Add(Me.PanelCopyDrive)
        Me.Controls.Add(Me.PanelAboutEzBackup)
        Me.Controls.Add(Me.PanelPreferaces)
        Me.Controls.Add(Me.PanelFrimWareUpgrade)
        Me.Controls.Add(Me.PanelHardwareProperties)
        Me.Controls.Add(Me.PanelSwapHardwareProperty)
        Me.Controls.Add(Me.PanelConfiguration)
        Me.Controls.Add(Me.PanelSchedule)
        Me.Controls.Add(Me.PanelHistory)
        Me.Controls.Add(Me.PanelHistory2)
        Me.Controls.Add(Me.PanelConsolidateSnapshots)
        Me.Controls.Add(Me.PanelArchive)
        Me.Controls.Add(Me.PanelChooseRestoreType)
        Me.Controls.Add(Me.PanelImageRestore)
        Me.Controls.Add(Me.PanelMessages)
        Me.Controls.Add(Me.PanelSelectFiles2)
        Me.Controls.Add(Me.PicContentFrame)
        Me.Controls.Add(Me.PicBackGrayed)
        Me.Controls.Add(Me.PicBack)
        Me.Controls.Add(Me.PicNextGrayed)
        Me.Controls.Add(Me.PicNext)
        Me.Controls.Add(Me.PicCancelGrayed)
        Me.Controls.Add(Me.PicCancel)
        Me.Controls.Add(Me.lblStatusPanel)
        Me.Controls.Add(Me.uxplbarNavigationBar)
        Me.Menu = Me.MainMenu
        Me.Name = "MainForm"
        Me.Text = "Management Console"
        CType(Me.PicCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicCancelGrayed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicNext, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicNextGrayed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBackGrayed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicContentFrame, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSchedStartBg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Duplicator1_2_TargetDrive2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Duplicator1_2_TargetDrive1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBRebuildDirection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RestoreFactoryDefault, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SaveConfigurationSetting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownPercentToDuplicate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Help_ChannelsTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericChannelResponseTimeThreshold2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericChannelResponseTimeThreshold1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericChannelSoftErrorThreshold2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericChannelSoftErrorThreshold1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericChannelTimeOut2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericChannelTimeOut1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Help_HostTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownHostMaxRetry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Help_RaidTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownRebuildRealeaseTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownRejectCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownPercentToCopy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Help_BuzzerTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Help_StartupTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Help_GeneralTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Channel3Led, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Channel2Led, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Channel1Led, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MirDisk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RebuildDir, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PriDisk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture_Dupli, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl4.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl2.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl3.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl1.ResumeLayout(False)
        Me.PanelSelectFiles2.ResumeLayout(False)
        Me.PanelImageRestore.ResumeLayout(False)
        Me.PanelChooseRestoreType.ResumeLayout(False)
        Me.PanelArchive.ResumeLayout(False)
        Me.PanelConsolidateSnapshots.ResumeLayout(False)
        Me.PanelHistory2.ResumeLayout(False)
        Me.PanelHistory.ResumeLayout(False)
        Me.GroupBoxDays.ResumeLayout(False)
        Me.PanelSchedule.ResumeLayout(False)
        Me.GroupBoxFreguncy.ResumeLayout(False)
        Me.PanelConfiguration.ResumeLayout(False)
        Me.PanelSwapHardwareProperty.ResumeLayout(False)
        Me.PanelHardwareProperties.ResumeLayout(False)
        Me.PanelFrimWareUpgrade.ResumeLayout(False)
        Me.PanelPreferaces.ResumeLayout(False)
        Me.PanelAboutEzBackup.ResumeLayout(False)
        Me.PanelCopyDrive.ResumeLayout(False)
        Me.PicDownLoadingFrimware.ResumeLayout(False)
        Me.PicFormatingVolume.ResumeLayout(False)
        Me.PicEzDuplicator.ResumeLayout(False)
        Me.PicEzDuplicator1to2.ResumeLayout(False)
        Me.PicDuplicatorAnimation.ResumeLayout(False)
        Me.PanelProgressBar.ResumeLayout(False)
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabChannelProperties.ResumeLayout(False)
        Me.UltraTabHostControl.ResumeLayout(False)
        Me.UltraTabRaidControl.ResumeLayout(False)
        Me.UltraTabBuzzerControl.ResumeLayout(False)
        Me.UltraTabStartupControl.ResumeLayout(False)
        Me.UltraTabGeneralControl.ResumeLayout(False)
        Me.UltraTabArrayControl.ResumeLayout(False)
        Me.UltraTabControl.ResumeLayout(False)
        Me.PanelConfigurationTabControl.ResumeLayout(False)
        Me.PanelDupli.ResumeLayout(False)
        Me.PanelRaidDevices.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
