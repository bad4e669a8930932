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

End Module
