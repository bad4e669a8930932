' Help: Help Topics opens the PDF manual where a reader is registered, else shows the
' program's message and opens the reader's page; the tab help icons open the HTML manual beside the
' program; the home page, register and support links open their pages. Application logs
' (Tools > Logs): a log opens in NotePad, clearing asks first and empties it, a missing log is
' reported, the mount driver log is deleted. The host programs are the stand-ins in stubs/bin,
' which record what they were asked to open.
Public Class HelpAndLogsTests
    Implements IDisposable

    ''' <summary>
    ''' Each test starts from the running program, with its host programs taken from HostPrograms,
    ''' so each launch the program makes is recorded in HostPrograms.Opened for comparison.
    ''' </summary>
    Public Sub New()
        TestApp.Start()
        HostPrograms.Use()
    End Sub

    ''' <summary>
    ''' Going back to the home panel keeps a view that one test brought up from carrying over into
    ''' the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TestApp.Main.LoadHomePanel()
    End Sub

    <Fact>
    Public Sub HelpTopicsOpensTheManualWithAReaderElseShowsTheMessageAndOpensTheReadersPage()
        ' The program is expected to pass the manual as a file URI in the test runner's folder, so
        ' the expected launch is built the same way.
        Dim manual As String = New Uri(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EzRAID_Manual.pdf")).AbsoluteUri
        ' Creating the key is enough for the program to treat a reader as registered; only the
        ' key's presence matters, so it is closed at once.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Adobe\Acrobat Reader").Close()
        ' Opened keeps growing across tests, so the count taken here marks where this test's
        ' launches begin.
        Dim before As Integer = HostPrograms.Opened.Count

        TestApp.Main.mnuHelpTopics.PerformClick()
        ' Without the key, the second click takes the other branch: the program's message,
        ' answered Yes, then the reader's page.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\Adobe\Acrobat Reader", False)
        Dim shown As String = TestApp.AnswerMessageBox(System.Windows.Forms.DialogResult.Yes, Sub() TestApp.Main.mnuHelpTopics.PerformClick())

        Assert.Equal(AppResources.Messages.AdobeReaderRequired, shown)
        ' The manual from the first click comes first, then the page from the Yes answer;
        ' Skip(before) drops launches from earlier tests.
        Assert.Equal({"xdg-open " & manual, "IExplore http://www.adobe.com/products/acrobat/readstep2.html"}, HostPrograms.Opened(before + 2).Skip(before))
    End Sub

    <Fact>
    Public Sub AnsweringNoToTheReaderMessageOpensNothing()
        ' Passing False lets DeleteSubKeyTree return quietly when the key is already absent.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\Adobe\Acrobat Reader", False)
        Dim before As Integer = HostPrograms.Opened.Count

        TestApp.AnswerMessageBox(System.Windows.Forms.DialogResult.No, Sub() TestApp.Main.mnuHelpTopics.PerformClick())

        ' Gives the message loop a moment so that a late launch would still show in the count.
        TestApp.Pump(1)
        Assert.Equal(before, HostPrograms.Opened.Count)
    End Sub

    <Fact>
    Public Sub TabHelpIconsOpenTheManualBesideTheProgram()
        Dim manual As String = New Uri(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HTM_EzRAID_DD4_Manual.htm")).AbsoluteUri
        Dim before As Integer = HostPrograms.Opened.Count

        ' Both icons lead to the same HTML manual, so two identical launches are expected.
        TestApp.Click(TestApp.Main.Help_GeneralTab)
        TestApp.Click(TestApp.Main.Help_ChannelsTab)

        Assert.Equal({"xdg-open " & manual, "xdg-open " & manual}, HostPrograms.Opened(before + 2).Skip(before))
    End Sub

    <Fact>
    Public Sub LinksOpenTheirPagesInTheBrowser()
        Dim before As Integer = HostPrograms.Opened.Count

        TestApp.Main.mnuBrireliaHomePage.PerformClick()
        ' Calling Opened with the next expected count between clicks keeps the three pages in
        ' click order.
        HostPrograms.Opened(before + 1)
        TestApp.Main.mnuRegisterApp.PerformClick()
        HostPrograms.Opened(before + 2)
        TestApp.Main.mnuGetTechSupport.PerformClick()

        Assert.Equal({"IExplore http://www.vendor-site.example",
                      "IExplore http://www.vendor-site.example/product_registration.php",
                      "IExplore http://www.vendor-site.example/support_contact.php"}, HostPrograms.Opened(before + 3).Skip(before))
    End Sub

    <Fact>
    Public Sub TheApplicationLogOpensInNotePadAndClearingEmptiesIt()
        ' A known entry lets the assertions tell a cleared log from an untouched one.
        WriteToLog("an entry before the clear")
        Dim before As Integer = HostPrograms.Opened.Count

        TestApp.Main.mnuViewApplicationLog.PerformClick()
        ' Clearing asks first; OK confirms, and the shown question is returned for comparison.
        Dim asked As String = TestApp.AnswerMessageBox(System.Windows.Forms.DialogResult.OK, Sub() TestApp.Main.mnuClearApplicationLogs.PerformClick())
        Dim cleared As String = File.ReadAllText(m_LogFile)

        ' NotePad receives the path in its native form, while the question quotes m_LogFile as the
        ' program holds it.
        Assert.Equal({"NotePad " & HostPrograms.NativePath(m_LogFile)}, HostPrograms.Opened(before + 1).Skip(before))
        Assert.Equal("Are you sure you want to clear the log file " & m_LogFile & "?", asked)
        Assert.StartsWith("Log Cleared at ", cleared)
        Assert.DoesNotContain("an entry before the clear", cleared)
    End Sub

    <Fact>
    Public Sub CancellingTheClearKeepsTheLog()
        WriteToLog("an entry that stays")

        ' This goes through the DupliDisk log menu, yet the check is on m_LogFile, where the entry
        ' was written.
        TestApp.AnswerMessageBox(System.Windows.Forms.DialogResult.Cancel, Sub() TestApp.Main.MenuClearDupliDiskLogs.PerformClick())

        Assert.Contains("an entry that stays", File.ReadAllText(m_LogFile))
    End Sub

    <Fact>
    Public Sub AMissingLogIsReportedAndNotOpened()
        ' With the monitor log gone, the view command has nothing to open.
        File.Delete(m_MonitorLog)
        Dim before As Integer = HostPrograms.Opened.Count
        Dim shown As Integer = TestApp.Messages.Count

        TestApp.Main.mnuViewMonitorLogs.PerformClick()

        Assert.Equal({"No monitor program logs were found."}, TestApp.Messages.Skip(shown))
        TestApp.Pump(1)
        Assert.Equal(before, HostPrograms.Opened.Count)
    End Sub

    <Fact>
    Public Sub TheMountDriverLogOpensAndClearingDeletesIt()
        File.WriteAllText(m_EzMountLog, "mount driver entry" & vbLf)
        Dim before As Integer = HostPrograms.Opened.Count
        Dim shown As Integer = TestApp.Messages.Count

        TestApp.Main.mnuViewEzMountLogs.PerformClick()
        Dim opened As String() = HostPrograms.Opened(before + 1).Skip(before).ToArray()
        ' Two clears: the first deletes the file, the second finds none and reports it, which is
        ' the single message expected.
        TestApp.Main.mnuClearEzMountLogs.PerformClick()
        TestApp.Main.mnuClearEzMountLogs.PerformClick()

        Assert.Equal({"NotePad " & HostPrograms.NativePath(m_EzMountLog)}, opened)
        Assert.False(File.Exists(m_EzMountLog))
        Assert.Equal({"No logs were found."}, TestApp.Messages.Skip(shown))
    End Sub

End Class
