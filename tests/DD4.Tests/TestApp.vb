<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The program as App.Initalize starts it, against the device stand-in (stubs/native, default units
' file), and a hand that answers its message boxes. build.sh runs the tests on one thread, so the
' program's timers tick whenever a test pumps messages.
Friend Module TestApp

    Public ReadOnly Messages As New List(Of String)
    Public Answer As frmEzbMsgBox.EzbMsgBoxResult = frmEzbMsgBox.EzbMsgBoxResult.OK
    Private started As Boolean
    Private answerer As System.Threading.Timer

    ' The program's default MainForm instance, the one its own code uses.
    Public ReadOnly Property Main() As MainForm
        Get
            Return Global.DD4.My.MyProject.Forms.MainForm
        End Get
    End Property

    Public Sub Start()
        If started Then Return
        started = True
        Dim data As String = Path.Combine(Path.GetTempPath(), "dd4-tests-" & Process.GetCurrentProcess.Id)
        Directory.CreateDirectory(data)
        Environment.SetEnvironmentVariable("DD4_DATA", data)
        answerer = New System.Threading.Timer(AddressOf AnswerBoxes, Nothing, 100, 100)
        ' The application log is on, as the Preferences leave it with "Enable application logs".
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\DPS\DupliDisk-4\Prefernces").SetValue("Log Application Data", "Yes")
        App.Initalize()
    End Sub

    ' Reads each open message box and closes it with Answer, on the box's own thread.
    Private Sub AnswerBoxes(ByVal state As Object)
        For Each box As frmEzbMsgBox In System.Windows.Forms.Application.OpenForms.OfType(Of frmEzbMsgBox).ToList()
            If Not box.IsHandleCreated OrElse Not box.Visible Then Continue For
            box.BeginInvoke(New Action(Sub()
                                           If Not box.Visible Then Return
                                           SyncLock Messages
                                               Messages.Add(box.lblMessage.Text)
                                           End SyncLock
                                           box.EzbMsgBoxDlgResult = Answer
                                       End Sub))
        Next
    End Sub

    ' Lets the program's timers and message boxes run until the condition holds or time is up.
    Public Function Pump(ByVal seconds As Double, Optional ByVal until As Func(Of Boolean) = Nothing) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do While Now < deadline
            System.Windows.Forms.Application.DoEvents()
            If until IsNot Nothing AndAlso until() Then Return True
            System.Threading.Thread.Sleep(20)
        Loop
        Return until Is Nothing
    End Function

    ' A click on the control, as the user's.
    Public Sub Click(ByVal control As System.Windows.Forms.Control)
        GetType(System.Windows.Forms.Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    ' The screens show help text read from BarMenuDD4.rtf beside the started exe: under the test
    ' runner that is the runner's folder, where there is none. Each missing one becomes an empty box.
    Public Sub NoHelpFile(ByVal ParamArray helps As System.Windows.Forms.RichTextBox()())
        For Each help As System.Windows.Forms.RichTextBox() In helps
            For i As Integer = 0 To help.Length - 1
                If help(i) Is Nothing Then help(i) = New System.Windows.Forms.RichTextBox()
            Next
        Next
    End Sub

    ' A file of a simulated unit or disk (device stand-in: <data>/<index>-<name>/<file>).
    Public Function DeviceFile(ByVal device As Integer, ByVal file As String) As String
        Return Path.Combine(Directory.GetDirectories(Environment.GetEnvironmentVariable("DD4_DATA"), device & "-*").Single(), file)
    End Function

    ' Overwrites the file with zeros, its length kept.
    Public Sub Blank(ByVal file As String)
        IO.File.WriteAllBytes(file, New Byte(CInt(New FileInfo(file).Length) - 1) {})
    End Sub

    ' Runs the action and gives each shown dialog that fits (looked for every 100 ms) the answer;
    ' seen, where given, is handed each dialog first.
    Public Sub AnswerDialogs(ByVal fits As Func(Of System.Windows.Forms.Form, Boolean), ByVal answer As System.Windows.Forms.DialogResult, ByVal action As Action, Optional ByVal seen As Action(Of System.Windows.Forms.Form) = Nothing)
        Dim answerer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler answerer.Tick, Sub()
                                      For Each dlg As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.OfType(Of System.Windows.Forms.Form).Where(Function(f) fits(f) AndAlso f.Visible).ToList()
                                          If seen IsNot Nothing Then seen(dlg)
                                          dlg.DialogResult = answer
                                      Next
                                  End Sub
        answerer.Start()
        Try
            action()
        Finally
            answerer.Dispose()
        End Try
    End Sub

    ' Runs the action and answers the plain message box (MessageBox.Show, MsgBox) that it shows;
    ' returns the box's text.
    Public Function AnswerMessageBox(ByVal answer As System.Windows.Forms.DialogResult, ByVal action As Action) As String
        Dim text As String = Nothing
        AnswerDialogs(Function(f) f.GetType().Name = "MessageBoxForm", answer, action,
                      Sub(box) text = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
        Return text
    End Function

    ' Starts a server program and waits (up to seconds) until it answers on host:port; what it
    ' prints is read, and kept in received where one is given.
    Public Function StartServer(ByVal program As String, ByVal arguments As String, ByVal host As String, ByVal port As Integer, ByVal seconds As Integer, Optional ByVal received As System.Text.StringBuilder = Nothing) As Process
        Dim server As New Process
        server.StartInfo = New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}
        If received IsNot Nothing Then
            AddHandler server.OutputDataReceived, Sub(s, e)
                                                      SyncLock received
                                                          received.AppendLine(e.Data)
                                                      End SyncLock
                                                  End Sub
        End If
        server.Start()
        server.BeginErrorReadLine()
        server.BeginOutputReadLine()
        For i As Integer = 1 To seconds * 10
            Try
                Using probe As New System.Net.Sockets.TcpClient(host, port)
                End Using
                Exit For
            Catch ex As System.Net.Sockets.SocketException
                System.Threading.Thread.Sleep(100)
            End Try
        Next
        Return server
    End Function

End Module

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
        Return Recorded()
    End Function

    ' The lines recorded so far, at once.
    Public Function Recorded() As List(Of String)
        Return If(File.Exists(record), File.ReadAllLines(record).ToList(), New List(Of String))
    End Function

    ' A Windows path of the program's (backslashes) as a path of this system.
    Public Function NativePath(ByVal windowsPath As String) As String
        Return Path.GetFullPath(windowsPath.Replace("\"c, "/"c))
    End Function

End Module

' Registry values (HKEY_LOCAL_MACHINE) that a test sets as the installer or the program leaves
' them; PutBack restores what was there before.
Friend Class SeededRegistry

    Private ReadOnly seeded As New List(Of Tuple(Of String, String, Object))

    ' Sets the value (Nothing: removes it), keeping what it was.
    Public Sub Seed(ByVal keyName As String, ByVal name As String, ByVal value As String)
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(keyName)
            seeded.Add(Tuple.Create(keyName, name, key.GetValue(name)))
            If value Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, value)
        End Using
    End Sub

    ' Puts back every value that Seed set, the last first.
    Public Sub PutBack()
        For Each s As Tuple(Of String, String, Object) In Enumerable.Reverse(seeded)
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(s.Item1)
                If s.Item3 Is Nothing Then key.DeleteValue(s.Item2, False) Else key.SetValue(s.Item2, s.Item3)
            End Using
        Next
    End Sub

End Class
