#Region "Namespaces"

Imports System.IO
Imports DD4.WebServices.LogSupport
Imports DD4.SystemInfo
Imports DPS.Util
Imports ComponentAce.Compression.ZipForge
Imports DD4.LogManagement
Imports System.Web.Mail

#End Region 'Namespaces

''' <summary>
''' Performs all operations related to sending of backup 
''' application logs to technical support
''' </summary>
Partial Public Class LogSupportManager

#Region "Private Members"
    'WebService
    Private _LogSupportService As LogSupport
    Private _LogSupportPackage As LogSupportPackage

    Private _InProgress As Boolean
    Private _ProgressUntrackable As Boolean
    Private _SendInProgress As Boolean
    Private _Progress As Integer
    Private _Status As String

    'UserInformation
    Private _UserInformation As UserInfo
    Private _ProblemDescription As String

    'Log files and reports
    Private _LogStream As FileStream
    Private _LogReader As StreamReader

    'Reports
    Private ReadOnly MSINFO32_REPORT As String = AppDataPath & "SystemInformationReport.txt"
    Private Const MSINFO32_PROCESS As String = Chr(34) & "C:\Program Files\Common Files\Microsoft Shared\MSInfo\MSINFO32.EXE" & Chr(34)
    Private ReadOnly MSINFO32_ARGUMENTS As String = "/report " & Chr(34) & MSINFO32_REPORT & Chr(34) & " /categories +SystemSummary-all+ComponentsStorage"
    Private ReadOnly USERLICENSE_REPORT As String = AppDataPath & "UserLicenseInformation.txt"
    Private ReadOnly DupliDiskInfo_REPORT As String = AppDataPath & "DupliDiskInfo.txt"
    Private Const EZIMAGE_LOG As String = "EzImage.log"

    Private Const FTP_COMMAND As String = "ftp"
    Private ReadOnly FTP_DOWNLOAD_SITE As String = My.MySettings.Default.LogSupportFtpSite
    Private Const FTP_UPDATE_USER As String = "webservices"
    Private Const FTP_PASSWORD As String = "<FTP_PASSWORD>"
    Private ReadOnly FTP_BEGIN As String = FTP_UPDATE_USER & Environment.NewLine & FTP_PASSWORD
    Private Const FTP_BINARY_MODE_ON As String = "binary"
    Private Const FTP_PUT As String = "put "
    Private Const FTP_PUT_PATH As String = "/LogSupport"
    Private Const FTP_END As String = "quit"
    Private Const FTP_CD As String = "cd "

#End Region 'Private Members

#Region "Public Properties"
    ''' <summary>
    ''' Gets the current state of the sending of backup application
    ''' logs to support
    ''' </summary>
    ''' <value>True or False</value>
    ''' <returns>A boolean value indicating whether or not the sending
    ''' of the backup application logs to support is currently in progress</returns>
    Public ReadOnly Property InProgress() As Boolean
        Get
            Return _InProgress
        End Get
    End Property

    Public ReadOnly Property ProgressUntrackable() As Boolean
        Get
            Return _ProgressUntrackable
        End Get
    End Property

    ''' <summary>
    ''' Gets the current level of progress in sending of backup
    ''' application logs to support
    ''' </summary>
    ''' <value>An integer denoting the current level of progress of sending
    ''' of backup application logs to support</value>
    ''' <returns>An integer denoting the current level of progress of sending
    ''' of backup application logs to support</returns>
    Public ReadOnly Property Progress() As Integer
        Get
            Return _Progress
        End Get
    End Property

    ''' <summary>
    ''' Gets the current state of the sending of backup application logs to support
    ''' </summary>
    ''' <returns>A String describing the current state of the sending of backup
    ''' application logs to support</returns>
    Public ReadOnly Property Status() As String
        Get
            Return _Status
        End Get
    End Property

    ''' <summary>
    ''' Gets the current user's information
    ''' </summary>
    ''' <returns>A UserInfo object containing information about the current user
    ''' providing the backup logs</returns>
    Public ReadOnly Property UserInformation() As UserInfo
        Get
            Return _UserInformation
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the problem description detailing the problem for which the
    ''' user is seeking support for
    ''' </summary>
    ''' <value>A String denoting the problem description</value>
    ''' <returns>A String denoting the problem description</returns>
    Public Property ProblemDescription() As String
        Get
            Return _ProblemDescription
        End Get
        Set(ByVal Value As String)
            _ProblemDescription = Value
        End Set
    End Property

#End Region 'Public Properties

#Region "Public Methods"

    Public Sub New()
        _LogSupportService = New LogSupport
        _LogSupportPackage = New LogSupportPackage
        _LogSupportPackage.UserInformation = New UserInfo

        _UserInformation = New UserInfo
        _InProgress = False
    End Sub

    Public Sub SendLogsToSupport()
        'make sure user has entered name, phone number and email address
        If UserInformation.FirstName.Equals("") OrElse _
        UserInformation.LastName.Equals("") OrElse _
        UserInformation.PhoneNumber.Equals("") OrElse _
        UserInformation.EmailAddress.Equals("") Then
            Throw New ArgumentException("Please complete all required fields to proceed.")
        End If

        _InProgress = True

        If Not System.IO.Directory.Exists(BackupLogs.BACKUP_LOGS_FOLDER) Then
            System.IO.Directory.CreateDirectory(BackupLogs.BACKUP_LOGS_FOLDER)
        End If

        'generates the location of the zip file containing the logs
        Dim zipFileName As String = BackupLogs.BACKUP_LOGS_FOLDER & _
                                    FeatureSets.AppName & " Logs_" & _
                                    UserInformation.FirstName & " " & UserInformation.LastName & " " & _
                                    DateTime.Today.ToString("MM-dd-yyyy") & _
                                    ".zip"

        'The zip file to which all files will be compressed to before sending to the server
        Dim zip As New ZipForge
        zip.FileName = zipFileName
        zip.OpenArchive(IO.FileMode.Create)
        zip.BaseDir = m_AppPath

        'set user info to log support package
        _LogSupportPackage.UserInformation.FirstName = UserInformation.FirstName
        _LogSupportPackage.UserInformation.LastName = UserInformation.LastName
        _LogSupportPackage.UserInformation.PhoneNumber = UserInformation.PhoneNumber
        _LogSupportPackage.UserInformation.EmailAddress = UserInformation.EmailAddress

        'Sets the name of the application and the problem description
        _LogSupportPackage.ProductName = FeatureSets.AppName
        _LogSupportPackage.ProblemDescription = ProblemDescription

        Try
            'logs directory
            Dim logs(0) As Log
            _LogSupportPackage.Logs = logs

            _Status = "Collecting non-personal system information..."

            'Report Files
            GenerateSystemInformationReport()
            zip.AddFiles(MSINFO32_REPORT)

            GenerateDupliDiskInformationReport()
            zip.AddFiles(DupliDiskInfo_REPORT)

            'Reading and compressing the logs to prepare for transfer
            'Add DupliDisk logs to zipfile
            For i As Integer = 1 To mySysInfo.TotalDevices
                If mySysInfo.Devices(i - 1).DD4Device = "YES" Then
                    Dim dupliFolder = m_AppPath & "Reports\" & mySysInfo.Devices(i - 1).DupliInfo.Serial_Number

                    If Directory.Exists(dupliFolder) Then
                        For Each logFile As String In Directory.GetFiles(dupliFolder)
                            zip.AddFiles(logFile)
                        Next
                    End If
                End If
            Next 'DupliDisk logs

            _Status = "Compiling " & FeatureSets.AppName & " logs..."
            zip.AddFiles(ModuleFuncs.m_LogFile)

            If System.IO.File.Exists(m_AppPath & "\EzImage\" & EZIMAGE_LOG) Then
                zip.AddFiles(m_AppPath & "\EzImage\" & EZIMAGE_LOG)
            ElseIf System.IO.File.Exists(m_CopySource & EZIMAGE_LOG) Then
                zip.AddFiles(m_CopySource & EZIMAGE_LOG)
            End If

            Dim logCount, itemNum As Integer
            logCount = System.IO.Directory.GetFiles(BackupLogs.BACKUP_LOGS_FOLDER, "????-??-?? ??-??-??.log").Length
            itemNum = 0

            'Add FT logs to zipfile
            zip.BaseDir = BackupLogs.BACKUP_LOGS_FOLDER
            For Each logFile As String In Directory.GetFiles(BackupLogs.BACKUP_LOGS_FOLDER, "????-??-?? ??-??-??.log")
                zip.AddFiles(System.IO.Path.GetFileName(logFile))

                itemNum += 1
                _Progress = CInt((itemNum / logCount) * 100)
            Next

            _Progress = 100
            zip.CloseArchive()

            'Send log support package
            _Status = "Sending " & FeatureSets.AppName & " logs to Brightline..."
            SendLogSupportPackage(_LogSupportPackage, zipFileName)

            While _SendInProgress
                Application.DoEvents()
            End While

            _Status = "Send complete."
            _Progress = 100
            _InProgress = False

        Catch ex As IO.IOException
            WriteToLog("---> Error attempting to compile logs for Brightline: " & ex.Message)
            _InProgress = False

            Throw ex
        End Try
    End Sub

#End Region 'Public Methods

#Region "Private Methods"

    Private Delegate Sub EndSendLogSupportPackageDelegate(ByVal ar As IAsyncResult)
    Private Delegate Function StartSendLogSupportPackageDelegate(ByVal logSupportPackage As LogSupportPackage, ByVal zipFileName As String) As Boolean

    Private Sub SendLogSupportPackage(ByVal logSupportPackage As LogSupportPackage, ByVal zipFileName As String)
        _SendInProgress = True

        Dim DownloadScriptFile As String = "DownloadScript"
        Dim strRandomVersion As String = (New Random).Next(10000).ToString
        Dim ftpBatchFile As String = DownloadScriptFile & strRandomVersion & (DateTime.Now.ToString("hhmmssffff"))

        Dim SW As StreamWriter
        SW = File.CreateText(ftpBatchFile)
        SW.WriteLine(FTP_BEGIN)
        SW.WriteLine(FTP_BINARY_MODE_ON)
        SW.WriteLine("cd " & FTP_PUT_PATH)
        SW.WriteLine("put " & _
                       Chr(34) & _
                       zipFileName & _
                       Chr(34))
        SW.WriteLine(FTP_END)
        SW.Flush()
        SW.Close()

        'Upload the files
        Dim p As New Process()
        p.StartInfo.WorkingDirectory = m_AppPath
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.UseShellExecute = False
        p.StartInfo.FileName = FTP_COMMAND
        p.StartInfo.Arguments = String.Format("-s:{0} {1}", ftpBatchFile, FTP_DOWNLOAD_SITE)
        p.StartInfo.RedirectStandardOutput = True

        _ProgressUntrackable = True
        p.Start()

        p.WaitForExit()
        File.Delete(ftpBatchFile)

        Dim sd As New StartSendLogSupportPackageDelegate(AddressOf StartSendLogSupportPackage)
        sd.BeginInvoke(logSupportPackage, zipFileName, AddressOf EndSendLogSupportPackage, sd)
    End Sub

    Private Function StartSendLogSupportPackage(ByVal logSupportPackage As LogSupportPackage, ByVal zipFileName As String) As Boolean
        Try
            _LogSupportService.Timeout = 10000
            Return _LogSupportService.SendLogSupportPackage(logSupportPackage, (New System.IO.FileInfo(zipFileName)).Name)
        Catch ex As Exception
            Dim innerText As String = ""
            If ex.InnerException IsNot Nothing Then
                innerText = ex.InnerException.ToString
            End If
            EzbMsgBox(ex.Message & Environment.NewLine & innerText, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Error")
            WriteToLog("--> Error sending log support package: " & ex.Message)
            ModuleFuncs.Debug_WriteLine("--> Error sending log support package: " & ex.Message)
        End Try
    End Function


    Private Sub EndSendLogSupportPackage(ByVal ar As IAsyncResult)
        _ProgressUntrackable = False
        _SendInProgress = False

        Try
            Dim d As StartSendLogSupportPackageDelegate = DirectCast(ar.AsyncState, StartSendLogSupportPackageDelegate)
            Dim Success As Boolean = d.EndInvoke(ar)
            If Not Success Then
                Throw New Exception(FeatureSets.AppName & " was unable to send the application logs to Brightline. Please try again later or contact Brightline.")
            End If
        Catch ex As Exception
            WriteToLog("--> Error sending log support package: " & ex.Message)
            ModuleFuncs.Debug_WriteLine("--> Error sending log support package: " & ex.Message)

            Dim strException As String
            If Not ex.InnerException Is Nothing Then
                strException = Environment.NewLine & ex.InnerException.ToString
            End If

            EzbMsgBox(ex.Message & strException, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Gather and compile non-personal system information into a report text
    ''' file using the Microsoft MSInfo command line utility found in
    ''' Program Files\Common Files\Microsoft Shared\MSInfo. Reports are
    ''' saved to the application data folder as SystemInformationReport.txt
    ''' </summary>
    Private Sub GenerateSystemInformationReport()
        _ProgressUntrackable = True

        Dim myProcess As New Process
        myProcess.StartInfo.WorkingDirectory = m_AppPath

        ' Display the command window.
        myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        myProcess.StartInfo.CreateNoWindow = False
        myProcess.StartInfo.UseShellExecute = False
        'process arguments for generation of a system information report file
        myProcess.StartInfo.FileName = MSINFO32_PROCESS
        myProcess.StartInfo.Arguments = MSINFO32_ARGUMENTS

        Try
            'start generation
            myProcess.Start()
            myProcess.WaitForExit()
        Catch ex As Exception
            Debug_WriteLine("Error collecting system information: " & ex.Message)
            WriteToLog("--> Error collecting system information: " & ex.Message)
        End Try

        TrimSystemInformationReport()

        _ProgressUntrackable = False
    End Sub

    Private Sub TrimSystemInformationReport()
        If (Environment.OSVersion.Version.Major < 6) Then
            Return
        End If
        ' Nothing to trim when MSINFO32 could not run (the error is logged above).
        If Not File.Exists(MSINFO32_REPORT) Then Return

        Dim m_SystemInformationReport As New FileStream(MSINFO32_REPORT, FileMode.Open, FileAccess.ReadWrite)
        Dim m_SiRReader As New StreamReader(m_SystemInformationReport)
        Dim SiRText As String

        SiRText = m_SiRReader.ReadToEnd
        m_SiRReader.Close()
        ' Each part is cut only where the report holds its headers (the category set may leave them out).
        If SiRText.Contains("[Hardware Resources]") AndAlso SiRText.Contains("[Components]") Then SiRText = SiRText.Remove(SiRText.IndexOf("[Hardware Resources]"), SiRText.IndexOf("[Components]") - SiRText.IndexOf("[Hardware Resources]"))
        If SiRText.Contains("[Multimedia]") AndAlso SiRText.Contains("[Storage]") Then SiRText = SiRText.Remove(SiRText.IndexOf("[Multimedia]"), SiRText.IndexOf("[Storage]") - SiRText.IndexOf("[Multimedia]"))
        If SiRText.Contains("[Printing]") Then SiRText = SiRText.Remove(SiRText.IndexOf("[Printing]"), SiRText.Length - SiRText.IndexOf("[Printing]"))

        m_SystemInformationReport = New FileStream(MSINFO32_REPORT, FileMode.Create)
        Dim m_SiRWriter As New StreamWriter(m_SystemInformationReport)
        m_SiRWriter.Write(SiRText)
        m_SiRWriter.Flush()
        m_SiRWriter.Close()
    End Sub


    ''' <summary>
    ''' Gather the user's license information and place in a specified report
    ''' file. Reports are saved to the application data folder as 
    ''' UserLicenseInformation.txt
    ''' </summary>
    Private Sub GenerateUserLicenseInformationReport()
        _ProgressUntrackable = True

        Dim m_UserLicenseInfoReport As New FileStream(USERLICENSE_REPORT, FileMode.Create)
        Dim m_ULicIRWriter As New StreamWriter(m_UserLicenseInfoReport)

        m_ULicIRWriter.WriteLine("License Code: " & Licensing.LicenseCode)
        m_ULicIRWriter.WriteLine("License Type: " & Licensing.LicenseType)
        m_ULicIRWriter.Flush()
        m_ULicIRWriter.Close()

        _ProgressUntrackable = False
    End Sub

#End Region 'Private Methods

End Class
