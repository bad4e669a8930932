' Help > Send Logs to Support: the form shows the user's stored details, refuses an empty
' field with the program's message, and Send builds the zip of the reports and logs, uploads it to
' the log-support FTP server (stubs/bin/ftp, the stand-in of Windows' ftp -s:) and notifies the
' LogSupport web service stand-in, which keeps the notice beside the zip; the details are stored.
Public Class LogSupportTests
    Implements IDisposable

    ''' <summary>
    ''' m_AppPath as it was before the constructor replaces it, so that Dispose can put it back.
    ''' </summary>
    Private ReadOnly appPath As String
    ''' <summary>
    ''' The working folder at creation, restored in Dispose after the constructor points it at the
    ''' runner's folder.
    ''' </summary>
    Private ReadOnly current As String = Environment.CurrentDirectory
    ''' <summary>
    ''' The expected zip name: the program's name, the first and last names that Fill enters, and
    ''' today's date as month-day-year.
    ''' </summary>
    Private ReadOnly zipName As String = FeatureSets.AppName & " Logs_Ada Lovelace " & DateTime.Today.ToString("MM-dd-yyyy") & ".zip"

    Public Sub New()
        TestApp.Start()
        HostPrograms.Use()
        ' The key the installer leaves (stubs/install.sh), under which the details are stored.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\SOLROTIA\DupliDisk-4").Close()
        appPath = m_AppPath
        ' As DD4.exe runs: from its own folder, which m_AppPath names ("<folder>\"; build.sh links
        ' that name to the folder); the upload script is written to the current folder and read
        ' from m_AppPath.
        m_AppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "\"
        ' With the current folder equal to the folder m_AppPath names, the script written to one
        ' and read from the other is the same file.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' OpenForms is copied first because closing a form removes it from that collection during
        ' the loop.
        For Each form As LogSupportForm In System.Windows.Forms.Application.OpenForms.OfType(Of LogSupportForm).ToList()
            form.Close()
        Next
        ' Later tests see the program's own path and folder again.
        m_AppPath = appPath
        Environment.CurrentDirectory = current
    End Sub

    Private Shared Function OpenForm() As LogSupportForm
        ' The menu shows the form without waiting for it to close, so the newest open
        ' LogSupportForm is the one just opened.
        TestApp.Main.mnuSendLogs.PerformClick()
        Return System.Windows.Forms.Application.OpenForms.OfType(Of LogSupportForm).Last()
    End Function

    ''' <summary>
    ''' Fills every required field; the refusal test then blanks one of them.
    ''' </summary>
    Private Shared Sub Fill(ByVal form As LogSupportForm)
        form.txtFirstName.Text = "Ada"
        form.txtLastName.Text = "Lovelace"
        form.txtEmailAddress.Text = "ada@example.org"
        form.txtPhoneNumber.Text = "555-0100"
        form.txtProblemDescription.Text = "The rebuild stops at 40%."
    End Sub

    <Fact>
    Public Sub SendLogsUploadsTheZipNotifiesSupportAndKeepsTheDetails()
        Using servers As New ServiceStandIns(True)
            Dim form As LogSupportForm = OpenForm()
            Fill(form)

            form.btnSend.PerformClick()

            ' Send finishes inside PerformClick, so the status can be checked at once.
            Assert.Equal("Send complete.", form.lblStatus.Text)
            form.Close()
            Dim uploaded As String = Path.Combine(servers.Folder, "logsupport", "LogSupport", zipName)
            ' The upload lands under logsupport\LogSupport in the servers' folder and must match,
            ' byte for byte, the zip built in the backup logs folder.
            Assert.Equal(File.ReadAllBytes(HostPrograms.NativePath(BackupLogs.BACKUP_LOGS_FOLDER & zipName)), File.ReadAllBytes(uploaded))
            ' The notice sits beside the zip under its name plus .notice.xml and carries the
            ' user's details as XML elements.
            Dim notice As String = File.ReadAllText(uploaded & ".notice.xml")
            Assert.Contains("<FirstName>Ada</FirstName>", notice)
            Assert.Contains("<ProblemDescription>The rebuild stops at 40%.</ProblemDescription>", notice)

            ' Reopened, the form shows the stored contact details; the problem description is not
            ' among them.
            Dim again As LogSupportForm = OpenForm()
            Assert.Equal({"Ada", "Lovelace", "ada@example.org", "555-0100"}, {again.txtFirstName.Text, again.txtLastName.Text, again.txtEmailAddress.Text, again.txtPhoneNumber.Text})
        End Using
    End Sub

    <Theory>
    <InlineData("txtPhoneNumber")>
    Public Sub SendRefusesAnEmptyField(ByVal field As String)
        Using servers As New ServiceStandIns()
            Dim form As LogSupportForm = OpenForm()
            Fill(form)
            ' Two spaces rather than an empty string: whitespace alone must still count as
            ' missing.
            form.Controls(field).Text = "  "
            ' Cleared so that the list holds only what Send shows.
            TestApp.Messages.Clear()

            form.btnSend.PerformClick()

            Assert.Equal({"Please complete all required fields to proceed."}, TestApp.Messages)
            ' After a refusal, Send stays enabled and no status is shown, so the user can correct
            ' the field and try again.
            Assert.True(form.btnSend.Enabled)
            Assert.Equal("", form.lblStatus.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheZipHoldsTheUnitReportsAndLogsTheProgramLogAndTheBackupLogs()
        ' The backup logs folder in native form, where the program also leaves the zip it builds.
        Dim logs As String = HostPrograms.NativePath(BackupLogs.BACKUP_LOGS_FOLDER)
        Dim unit As Device = mySysInfo.Devices.First(Function(d) d.DD4Device = "YES")
        ' Unit reports are gathered from Reports\ and the unit's serial number under the runner's
        ' folder.
        Dim reports As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Reports", unit.DupliInfo.Serial_Number)
        ' MSINFO32's report for the program's category set, which has no [Hardware Resources] part.
        Dim systemReport As String = HostPrograms.NativePath(APPDATAPATH & "SystemInformationReport.txt")
        File.WriteAllText(systemReport, "[System Summary]" & vbCrLf & "[Storage]" & vbCrLf)
        Directory.CreateDirectory(logs)
        Directory.CreateDirectory(reports)
        ' The .log file is expected in the zip and notes.txt beside it is not, as the last
        ' assertion checks.
        File.WriteAllText(Path.Combine(logs, "2026-01-02 03-04-05.log"), "a backup run")
        File.WriteAllText(Path.Combine(logs, "notes.txt"), "not a backup log")
        File.WriteAllText(Path.Combine(reports, "Support-Test.log"), "a unit report")
        WriteToLog("an entry for support")
        ' Maps each entry's name in the built zip to its text.
        Dim entries As New Dictionary(Of String, String)
        Try
            Using servers As New ServiceStandIns(True)
                Dim manager As New LogSupportManager
                manager.UserInformation.FirstName = "Ada"
                manager.UserInformation.LastName = "Lovelace"
                manager.UserInformation.EmailAddress = "ada@example.org"
                manager.UserInformation.PhoneNumber = "555-0100"

                ' Called without the form, to build and send the zip from the details set above.
                manager.SendLogsToSupport()
            End Using
            ' The zip stays in the logs folder after the send and is read back from there.
            Using archive As New System.IO.Compression.ZipArchive(File.OpenRead(Path.Combine(logs, zipName)))
                For Each entry As System.IO.Compression.ZipArchiveEntry In archive.Entries
                    Using reader As New StreamReader(entry.Open())
                        entries(entry.FullName) = reader.ReadToEnd()
                    End Using
                Next
            End Using
        Finally
            ' The seeded files are removed even when the send or the read fails, so later runs
            ' start without them.
            File.Delete(Path.Combine(logs, "2026-01-02 03-04-05.log"))
            File.Delete(Path.Combine(logs, "notes.txt"))
            File.Delete(Path.Combine(reports, "Support-Test.log"))
            File.Delete(systemReport)
        End Try

        ' Reports keep their Reports/serial/ path inside the zip, while the program log and backup
        ' logs sit at its top level under their file names.
        Assert.Contains("Serial number: " & unit.DupliInfo.Serial_Number, entries("DupliDiskInfo.txt"))
        Assert.Equal("[System Summary]" & vbCrLf & "[Storage]" & vbCrLf, entries("SystemInformationReport.txt"))
        Assert.Equal("a unit report", entries("Reports/" & unit.DupliInfo.Serial_Number & "/Support-Test.log"))
        Assert.Contains("an entry for support", entries(Path.GetFileName(HostPrograms.NativePath(m_LogFile))))
        Assert.Equal("a backup run", entries("2026-01-02 03-04-05.log"))
        Assert.DoesNotContain("notes.txt", entries.Keys)
    End Sub

End Class
