''' <summary>
''' Describes a product build as a set of named features, each with an on/off flag, and holds the
''' process-wide current set in CurrentFeatureSet. Setting FeatureSet.AppType maps the app type to a
''' FeatureSetType through the Type property. Setting Type fills in the set's name and description,
''' picks the backup source and destination, and enables the shared backup features. Control then
''' returns to the AppType path, which enables the extra features for that app type. In the shown
''' code flags are only ever set to True, so assigning AppType or Type again adds features and never
''' clears earlier ones.
''' </summary>
Module FeatureSets
#Region "Current FeatureSet"
    ''' <summary>
    ''' Starts as Not_Yet_Set, so every feature is disabled and Name is the placeholder text until
    ''' AppType or Type is assigned.
    ''' </summary>
    Public CurrentFeatureSet As New FeatureSet(FeatureSet.FeatureSetType.Not_Yet_Set)
    ''' <summary>
    ''' Comes from AppTypeName, which returns a fixed string whatever AppType is.
    ''' </summary>
    Public ReadOnly Property AppName() As String
        Get
            Return CurrentFeatureSet.AppTypeName
        End Get
    End Property
#End Region

#Region "EzbAppType Stuff"
    ''' <summary>
    ''' Several names share one value, so IM and EzMigration are the same value as ImageOnly. A
    ''' Select Case on any one name therefore also matches its aliases.
    ''' </summary>
    Public Enum EzbAppType
        InitDriveMode = 0
        ImageOnly = 1   'EzbIm
        IM = 1          'Global/Backward-compatibility
        EzMigration = 1
        FileSafe = 2    'EzbFileSafe
        FS = 2          'Global/Backward-compatibility
        OEM = 2         'Global/Backward-compatibility
        _101 = 2        'Global/Backward-compatibility
        StandAlone = 3
        SA = 3          'Global/Backward-compatibility
        Full = 4        'SA + EzbFileSafe
        RaidCase = 5    'DD3 (RAID Case)
        RC = 5          'Global/Backward-compatibility
        BayMount = 6    'DD3 (Bay Mount)
        BM = 6          'Global/Backward-compatibility
        SingleSwap = 7  'DD4
        SS = 7          'Global/Backward compatibility
        Swap = 8
        Not_Yet_Set = -1
    End Enum

    ''' <summary>
    ''' Turns the current AppType into a short legacy code and stores it in m_EzbAppType. ImageOnly
    ''' and FileSafe give "FS" and Full gives "SA". Any other type reads the stored
    ''' "EzBackupAppType" setting instead.
    ''' </summary>
    Private Sub SetOldApptype()
        Dim new_app_type As String
        If CurrentFeatureSet.AppType = EzbAppType.ImageOnly Then
            new_app_type = "FS"
        ElseIf CurrentFeatureSet.AppType = EzbAppType.Full Then
            new_app_type = "SA"
        ElseIf CurrentFeatureSet.AppType = EzbAppType.FileSafe Then
            new_app_type = "FS"
        End If
        ' When no branch above matched, new_app_type is still Nothing, and VB treats Nothing = ""
        ' as True, so the stored setting is used.
        If new_app_type = "" Then
            new_app_type = GetSettingFile("EzBackupAppType", "")
        End If
        m_EzbAppType = new_app_type
    End Sub
#End Region

#Region "Feature Set Class"
    Public Class FeatureSet

#Region "Define Feature Types (and their subtypes)"
        Public Enum FeatureSetType
            FileCopyOnly
            BackupDrive
            DD3_Unit
            DD4_Unit
            Utility
            Not_Yet_Set = -1
        End Enum
#End Region

#Region "Define Features"
        Public File_Backup As Backup_Feature
        Public File_Restore As Feature
        Public Schedules As Feature
        Public Logging As Logging_Feature
        Public Debug_Mode As Feature
        Public Run_In_Background As Feature
        Public Notification As Feature
        Public Licensing As Feature
        Public Initialize_Drive As Feature
        Public HiddenDriveTechnology As Feature
        Public SystemTrayIcon As Feature
#End Region

#Region "Properties"
        Private m_AppType As EzbAppType
        ''' <summary>
        ''' The setter stores the value first and then calls SetEzbAppType. That call rewrites Type,
        ''' Name, Description, backup endpoints and feature flags, so one assignment reconfigures
        ''' the whole set.
        ''' </summary>
        Public Property AppType() As EzbAppType
            Get
                Return m_AppType
            End Get
            Set(ByVal Value As EzbAppType)
                m_AppType = Value
                SetEzbAppType(m_AppType)
            End Set
        End Property

        Public ReadOnly Property AppTypeName() As String
            Get
                Return "DupliDisk-4"
            End Get
        End Property

        Private m_Name As String
        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Private m_Description As String
        Public ReadOnly Property Description() As String
            Get
                Return m_Description
            End Get
        End Property

        ''' <summary>
        ''' The constructor assigns Type right away, so this initial value is only seen while the
        ''' constructor runs.
        ''' </summary>
        Private m_Type As FeatureSetType = FeatureSetType.Not_Yet_Set
        Public Property Type() As FeatureSetType
            Get
                Return m_Type
            End Get
            Set(ByVal Value As FeatureSetType)
                m_Type = Value
                SetType(m_Type)
            End Set

        End Property
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Initialize_Features must run first, because setting Type goes on to
        ''' Set_Features_By_Type, which uses the feature objects. If the order were swapped, they
        ''' would still be Nothing at that point.
        ''' </summary>
        Public Sub New(Optional ByVal feature_set_type As FeatureSetType = FeatureSetType.Not_Yet_Set)
            Initialize_Features()
            Type = feature_set_type
        End Sub
#End Region

#Region "Set Stuff"
        Private Sub Initialize_Features()

            File_Backup = New Backup_Feature("File Backup", "Backs up files", Backup_Feature.Backup_Source.Not_Yet_Set, Backup_Feature.Backup_Destination.Not_Yet_Set)
            File_Restore = New Feature("File Restore", "Restores files from the backup to the source")
            Schedules = New Feature("Schedules", "Schedule one-time and recurring backups")
            Logging = New Logging_Feature("Logging", "Logs important information", 5)
            Debug_Mode = New Feature("Debug Mode", "For debugging use only")
            Run_In_Background = New Feature("Run in Background", "Do not display any graphical interface")
            Notification = New Feature("Notification", "Sends notification messages after backup is complete")
            Licensing = New Feature("Licensing", "Provides trialware functionality")
            Initialize_Drive = New Feature("Initialize Drive", "Initializes the backup destination")
            HiddenDriveTechnology = New Feature("Hidden Drive Technology", "Hides the backup drive from the Operating System")
            SystemTrayIcon = New Feature("System Tray Icon", "Displays the application icon in the system tray with status information")

        End Sub

        ''' <summary>
        ''' Assigning Type runs SetType and its feature setup, and Set_Features_By_EzbAppType runs
        ''' after it. That order lets app-specific flags add to the type defaults. For example,
        ''' AppType = Full gives BackupDrive, named "(full)", with source System_Drive and
        ''' destination External_Drive, and then also turns on Notification, Licensing and
        ''' Initialize_Drive.
        ''' </summary>
        Private Sub SetEzbAppType(ByVal app_type As EzbAppType)
            If app_type <> EzbAppType.Not_Yet_Set Then
                Select Case app_type
                    Case EzbAppType.RaidCase, EzbAppType.BayMount
                        Type = FeatureSetType.DD3_Unit
                    Case EzbAppType.StandAlone, EzbAppType.Full
                        Type = FeatureSetType.BackupDrive
                    Case EzbAppType.FileSafe
                        Type = FeatureSetType.FileCopyOnly
                    Case EzbAppType.ImageOnly
                        Type = FeatureSetType.Utility
                    Case EzbAppType.SingleSwap
                        Type = FeatureSetType.DD4_Unit
                    ' InitDriveMode (0) and Swap (8) land here. They reset Name to the placeholder
                    ' but leave any flags already enabled.
                    Case Else
                        Type = FeatureSetType.Not_Yet_Set
                        'not supported
                End Select
            End If
            ' This runs even for Not_Yet_Set, where the Select Case below matches nothing and
            ' nothing changes.
            Set_Features_By_EzbAppType(app_type)
        End Sub

        ''' <summary>
        ''' Each branch only enables flags. RaidCase and BayMount add nothing beyond what DD3_Unit
        ''' already set.
        ''' </summary>
        Private Sub Set_Features_By_EzbAppType(ByVal app_type As EzbAppType)
            Select Case app_type
                Case EzbAppType.RaidCase
                    'since base doesn't have anything to do with these
                Case EzbAppType.BayMount

                ' SingleSwap has already gone through DD4_Unit, which set Local_Drive on both ends
                ' and enabled HiddenDriveTechnology. Setting that flag again here has no further
                ' effect.
                Case EzbAppType.SingleSwap
                    Notification.IsEnabled = True
                    HiddenDriveTechnology.IsEnabled = True
                Case EzbAppType.StandAlone
                    Notification.IsEnabled = True
                Case EzbAppType.Full
                    Notification.IsEnabled = True
                    Licensing.IsEnabled = True
                    Initialize_Drive.IsEnabled = True
                Case EzbAppType.FileSafe
                    Notification.IsEnabled = True
                    Licensing.IsEnabled = True
                Case EzbAppType.ImageOnly
                    Licensing.IsEnabled = True
            End Select
        End Sub

        ''' <summary>
        ''' Sets the display name and description for the type and then applies the type's feature
        ''' defaults. Not_Yet_Set clears Description to an empty string.
        ''' </summary>
        Private Sub SetType(ByVal type As FeatureSetType)
            Select Case type
                Case FeatureSetType.Not_Yet_Set
                    m_Name = "Feature Set Type Not Yet Set"
                    m_Description = ""

                Case FeatureSetType.FileCopyOnly
                    m_Name = "File Copy"
                    m_Description = "Copies files from a source volume to the backup volume"

                Case FeatureSetType.BackupDrive
                    m_Name = "(full)"
                    m_Description = "Updates backup image by copying files from the source drive to the backup drive"

                Case FeatureSetType.DD3_Unit
                    m_Name = "DD3 RAID Unit"
                    m_Description = "Copies data from the source drive to the backup drive using DD3 technology"

                Case FeatureSetType.DD4_Unit
                    m_Name = "DD4 RAID"
                    m_Description = "Copies data from the source drive to the backup drive using DD4 technology"

                Case FeatureSetType.Utility
                    m_Name = "Utility"
                    m_Description = "Tools"
            End Select

            Set_Features_By_Type(type)
        End Sub

        ''' <summary>
        ''' The local flag collects the type-specific choice, so the shared backup features are
        ''' switched on in one place below.
        ''' </summary>
        Private Sub Set_Features_By_Type(ByVal type As FeatureSetType)
            Dim backup_and_restore_included As Boolean = False
            Select Case type
                Case FeatureSetType.FileCopyOnly
                    backup_and_restore_included = True
                    File_Backup.Source = Backup_Feature.Backup_Source.Local_Volume
                    File_Backup.Destination = Backup_Feature.Backup_Destination.Local_Volume
                Case FeatureSetType.BackupDrive
                    backup_and_restore_included = True
                    File_Backup.Source = Backup_Feature.Backup_Source.System_Drive
                    File_Backup.Destination = Backup_Feature.Backup_Destination.External_Drive
                ' DD3 and DD4 units get the same local-drive endpoints and hidden-drive setting.
                ' They differ only in the name and description set in SetType.
                Case FeatureSetType.DD3_Unit, FeatureSetType.DD4_Unit
                    backup_and_restore_included = True
                    File_Backup.Source = Backup_Feature.Backup_Source.Local_Drive
                    File_Backup.Destination = Backup_Feature.Backup_Destination.Local_Drive
                    HiddenDriveTechnology.IsEnabled = True
                ' Utility sets no backup endpoints, so File_Backup keeps Not_Yet_Set for both
                ' source and destination, and only Logging is enabled.
                Case FeatureSetType.Utility
                    backup_and_restore_included = False
                    Logging.IsEnabled = True
                Case FeatureSetType.Not_Yet_Set
                    ''do nothing
            End Select

            ' Applies to FileCopyOnly, BackupDrive, DD3_Unit and DD4_Unit. Debug_Mode and
            ' Run_In_Background are never enabled by this class.
            If backup_and_restore_included Then
                File_Backup.IsEnabled = True
                File_Restore.IsEnabled = True
                Schedules.IsEnabled = True
                Logging.IsEnabled = True 'its default
                SystemTrayIcon.IsEnabled = True
            End If
        End Sub

#End Region

    End Class
#End Region

#Region "Feature Class"
    ''' <summary>
    ''' Base record for one feature: a name fixed at construction, a description that can be
    ''' changed, and an enabled flag that starts False.
    ''' </summary>
    Public Class Feature

        Protected m_Name As String
        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property


        Protected m_Description As String
        Public Property Description() As String
            Get
                Return m_Description
            End Get
            Set(ByVal Value As String)
                m_Description = Value
            End Set
        End Property

        Protected m_IsEnabled As Boolean
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_IsEnabled = Value
            End Set
        End Property

        Public Sub New(ByVal name As String, ByVal desc As String)
            m_Name = name
            m_Description = desc
        End Sub
    End Class
#End Region

#Region "File Backup Feature Class"
    ''' <summary>
    ''' Adds backup source and destination kinds to a Feature. FeatureSet sets them from the
    ''' feature-set type.
    ''' </summary>
    Public Class Backup_Feature
        Inherits Feature
        Public Enum Backup_Destination
            DupliDiskUnit        'EzDrive
            LocalFolder
            Local_Volume    'generic local Name
            External_Drive
            SA_Drive        'EzDrive
            Internal_Drive
            Local_Drive
            Network_Folder
            Not_Yet_Set = -1
        End Enum
        Private m_Destination As Backup_Destination
        Public Property Destination() As Backup_Destination
            Get
                Return m_Destination
            End Get
            Set(ByVal Value As Backup_Destination)
                m_Destination = Value
            End Set
        End Property

        Public Enum Backup_Source
            DupliDiskUnit         'EzDrive
            LocalFolder
            Local_Volume  'generic local name
            System_Drive
            Local_Drive
            Not_Yet_Set = -1
        End Enum
        Private m_Source As Backup_Source
        Public Property Source() As Backup_Source
            Get
                Return m_Source
            End Get
            Set(ByVal Value As Backup_Source)
                m_Source = Value
            End Set
        End Property

        ''' <summary>
        ''' Both endpoints default to Not_Yet_Set. FeatureSet relies on this default and assigns
        ''' real values later.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal desc As String, Optional ByVal backup_source As Backup_Source = Backup_Feature.Backup_Source.Not_Yet_Set, Optional ByVal backup_dest As Backup_Destination = Backup_Feature.Backup_Destination.Not_Yet_Set)
            MyBase.New(name, desc)
            m_Source = backup_source
            m_Destination = backup_dest
        End Sub

    End Class
#End Region

#Region "System-Level Features"

#Region "Logging"
    ''' <summary>
    ''' Adds a numeric log level to a Feature. No range is enforced when it is set.
    ''' </summary>
    Public Class Logging_Feature
        Inherits Feature

        Private m_Level As Integer
        Public Property Level() As Integer
            Get
                Return m_Level
            End Get
            Set(ByVal Value As Integer)
                m_Level = Value
            End Set
        End Property

        ''' <summary>
        ''' FeatureSet passes 5 explicitly, which is the same as the default.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal desc As String, Optional ByVal log_level As Integer = 5)
            MyBase.New(name, desc)
            m_Level = log_level
        End Sub
    End Class
#End Region

#End Region

End Module
