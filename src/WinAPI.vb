''' <summary>
''' Window and shell helpers. There is no user32/shell32 here, so the first instance is marked by a
''' file holding its process id, and a second start asks it to come forward by writing an
''' activation file that the first instance watches.
''' </summary>
Module WinAPI

    Public Const SW_SHOW As Integer = 5

    Private m_InstanceWatcher As IO.FileSystemWatcher

    Private ReadOnly Property InstanceFile() As String
        Get
            Return IO.Path.Combine(IO.Path.GetTempPath(), Application.ProductName & ".instance")
        End Get
    End Property

    ''' <summary>
    ''' True when the process named in the instance file is still running. Otherwise this process
    ''' becomes the first instance and starts watching for later starts.
    ''' </summary>
    Public Function AnotherInstanceIsRunning() As Boolean
        Try
            Dim other As Process = Process.GetProcessById(CInt(IO.File.ReadAllText(InstanceFile)))
            If other.Id <> Process.GetCurrentProcess.Id AndAlso Not other.HasExited Then Return True
        Catch ex As Exception
            ' no file, or its process has ended
        End Try
        IO.File.WriteAllText(InstanceFile, CStr(Process.GetCurrentProcess.Id))
        m_InstanceWatcher = New IO.FileSystemWatcher(IO.Path.GetTempPath(), Application.ProductName & ".activate")
        ' The events are raised on the main form's thread; MainForm names that thread's instance.
        m_InstanceWatcher.SynchronizingObject = MainForm
        AddHandler m_InstanceWatcher.Created, AddressOf ShowThisInstance
        AddHandler m_InstanceWatcher.Changed, AddressOf ShowThisInstance
        m_InstanceWatcher.EnableRaisingEvents = True
        Return False
    End Function

    Public Sub ShowOtherInstance()
        IO.File.WriteAllText(IO.Path.Combine(IO.Path.GetTempPath(), Application.ProductName & ".activate"), CStr(Process.GetCurrentProcess.Id))
    End Sub

    Private Sub ShowThisInstance(ByVal sender As Object, ByVal e As IO.FileSystemEventArgs)
        WriteToLog("Another start asked this instance to show itself at " & Now)
        MainForm.Show()
        ActivateWindow(MainForm.Handle)
    End Sub

    ''' <summary>
    ''' Brings the form of this program that owns hwnd to the front; other windows are not reachable.
    ''' </summary>
    Public Sub ActivateWindow(ByVal hwnd As IntPtr)
        For Each frm As Form In Application.OpenForms
            If frm.Handle = hwnd Then
                frm.Show()
                If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
                frm.Activate()
            End If
        Next
    End Sub

    Public Function IsWindowVisible(ByVal hwnd As IntPtr) As Boolean
        For Each frm As Form In Application.OpenForms
            If frm.Handle = hwnd Then Return frm.Visible
        Next
        Return False
    End Function

    Public Function IsIconic(ByVal hwnd As IntPtr) As Boolean
        For Each frm As Form In Application.OpenForms
            If frm.Handle = hwnd Then Return frm.WindowState = FormWindowState.Minimized
        Next
        Return False
    End Function

    Public Sub RestoreWindow(ByVal hwnd As IntPtr, ByVal command As Integer)
        ActivateWindow(hwnd)
    End Sub

    Public Sub ShowWindow(ByVal hwnd As IntPtr, ByVal command As Integer)
        ActivateWindow(hwnd)
    End Sub

    ''' <summary>
    ''' csidl is a CSIDL number; Environment.SpecialFolder carries the same numbers. The all-users
    ''' start-up folder (24) is this desktop's autostart folder under the first of XDG_CONFIG_DIRS.
    ''' "" when the folder does not exist here.
    ''' </summary>
    Public Function GetFolderPath(ByVal csidl As Integer) As String
        If csidl = Environment.SpecialFolder.CommonStartup Then
            Dim dirs As String = Environment.GetEnvironmentVariable("XDG_CONFIG_DIRS")
            If String.IsNullOrEmpty(dirs) Then dirs = "/etc/xdg"
            Dim folder As String = IO.Path.Combine(dirs.Split(":"c)(0), "autostart")
            Return If(IO.Directory.Exists(folder), folder, "")
        End If
        Return Environment.GetFolderPath(CType(csidl, Environment.SpecialFolder))
    End Function

    Public Function GetSmallIconForPath(ByVal path As String) As Icon
        If IO.File.Exists(path) Then Return New Icon(Icon.ExtractAssociatedIcon(path), 16, 16)
        Return New Icon(SystemIcons.Application, 16, 16)
    End Function

End Module
