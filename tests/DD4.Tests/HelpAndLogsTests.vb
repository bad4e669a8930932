' J15, help: Help Topics with no PDF reader registered shows the program's message and opens the
' reader's page; the tab help icons open the HTML manual beside the program; the home page,
' register and support links open their pages. J19, application logs (Tools > Logs): a log opens in
' NotePad, clearing asks first and empties it, a missing log is reported, the mount driver log is
' deleted. The host programs are the stand-ins in stubs/bin, which record what they were asked to
' open.
Public Class HelpAndLogsTests
    Implements IDisposable

    Public Sub New()
        TestApp.Start()
        HostPrograms.Use()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestApp.Main.LoadHomePanel()
    End Sub

    Private Shared Sub Click(ByVal control As System.Windows.Forms.Control)
        GetType(System.Windows.Forms.Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub HelpTopicsWithNoReaderShowsTheMessageAndOpensTheReadersPage()
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\Adobe\Acrobat Reader", False)
        Dim before As Integer = HostPrograms.Opened.Count

        Dim shown As String = HostPrograms.AnswerMessageBox(System.Windows.Forms.DialogResult.Yes, Sub() TestApp.Main.mnuHelpTopics.PerformClick())

        Assert.Equal(AppResources.Messages.AdobeReaderRequired, shown)
        Assert.Equal({"IExplore http://www.adobe.com/products/acrobat/readstep2.html"}, HostPrograms.Opened(before + 1).Skip(before))
    End Sub

    <Fact>
    Public Sub AnsweringNoToTheReaderMessageOpensNothing()
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\Adobe\Acrobat Reader", False)
        Dim before As Integer = HostPrograms.Opened.Count

        HostPrograms.AnswerMessageBox(System.Windows.Forms.DialogResult.No, Sub() TestApp.Main.mnuHelpTopics.PerformClick())

        TestApp.Pump(1)
        Assert.Equal(before, HostPrograms.Opened.Count)
    End Sub

    <Fact>
    Public Sub TabHelpIconsOpenTheManualBesideTheProgram()
        Dim manual As String = New Uri(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HTM_EzRAID_DD4_Manual.htm")).AbsoluteUri
        Dim before As Integer = HostPrograms.Opened.Count

        Click(TestApp.Main.Help_GeneralTab)
        Click(TestApp.Main.Help_ChannelsTab)

        Assert.Equal({"xdg-open " & manual, "xdg-open " & manual}, HostPrograms.Opened(before + 2).Skip(before))
    End Sub

    <Fact>
    Public Sub LinksOpenTheirPagesInTheBrowser()
        Dim before As Integer = HostPrograms.Opened.Count

        TestApp.Main.mnuBrireliaHomePage.PerformClick()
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
        WriteToLog("an entry before the clear")
        Dim before As Integer = HostPrograms.Opened.Count

        TestApp.Main.mnuViewApplicationLog.PerformClick()
        Dim asked As String = HostPrograms.AnswerMessageBox(System.Windows.Forms.DialogResult.OK, Sub() TestApp.Main.mnuClearApplicationLogs.PerformClick())
        Dim cleared As String = File.ReadAllText(m_LogFile)

        Assert.Equal({"NotePad " & HostPrograms.NativePath(m_LogFile)}, HostPrograms.Opened(before + 1).Skip(before))
        Assert.Equal("Are you sure you want to clear the log file " & m_LogFile & "?", asked)
        Assert.StartsWith("Log Cleared at ", cleared)
        Assert.DoesNotContain("an entry before the clear", cleared)
    End Sub

    <Fact>
    Public Sub CancellingTheClearKeepsTheLog()
        WriteToLog("an entry that stays")

        HostPrograms.AnswerMessageBox(System.Windows.Forms.DialogResult.Cancel, Sub() TestApp.Main.MenuClearDupliDiskLogs.PerformClick())

        Assert.Contains("an entry that stays", File.ReadAllText(m_LogFile))
    End Sub

    <Fact>
    Public Sub AMissingLogIsReportedAndNotOpened()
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
        TestApp.Main.mnuClearEzMountLogs.PerformClick()
        TestApp.Main.mnuClearEzMountLogs.PerformClick()

        Assert.Equal({"NotePad " & HostPrograms.NativePath(m_EzMountLog)}, opened)
        Assert.False(File.Exists(m_EzMountLog))
        Assert.Equal({"No logs were found."}, TestApp.Messages.Skip(shown))
    End Sub

End Class

' The host programs that the program starts by name (IExplore, NotePad, xdg-open) are the stand-ins
' in stubs/bin, put first on PATH; each appends what it was asked to open to the file in DD4_OPENED.
Friend Module HostPrograms

    Private ReadOnly record As String = Path.Combine(Path.GetTempPath(), "dd4-opened-" & Process.GetCurrentProcess.Id & ".txt")

    Public Sub Use()
        Dim stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "stubs", "bin"))
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(stubs & ":") Then
            Environment.SetEnvironmentVariable("PATH", stubs & ":" & Environment.GetEnvironmentVariable("PATH"))
        End If
        Environment.SetEnvironmentVariable("DD4_OPENED", record)
    End Sub

    ' The lines recorded so far; with a count, waits (pumping) until that many are there.
    Public Function Opened(Optional ByVal count As Integer = 0) As List(Of String)
        TestApp.Pump(10, Function() File.Exists(record) AndAlso File.ReadAllLines(record).Length >= count)
        Return If(File.Exists(record), File.ReadAllLines(record).ToList(), New List(Of String))
    End Function

    ' A Windows path of the program's (backslashes) as a path of this system.
    Public Function NativePath(ByVal windowsPath As String) As String
        Return Path.GetFullPath(windowsPath.Replace("\"c, "/"c))
    End Function

    ' Runs the action and answers the plain message box (MessageBox.Show) that it shows; returns
    ' the box's text.
    Public Function AnswerMessageBox(ByVal answer As System.Windows.Forms.DialogResult, ByVal action As Action) As String
        Dim text As String = Nothing
        Dim answerer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler answerer.Tick, Sub()
                                      For Each box As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.OfType(Of System.Windows.Forms.Form).Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToList()
                                          text = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                          box.DialogResult = answer
                                      Next
                                  End Sub
        answerer.Start()
        Try
            action()
        Finally
            answerer.Dispose()
        End Try
        Return text
    End Function

End Module
