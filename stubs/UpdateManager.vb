' Stand-in for the SOLROTIA update library (SOLROTIA.Update.Manager), which is not available here.
' It reads the product's version file (the installer's CurrentVersionInformation.xml), sends it to
' the update server named by the appSettings key "SOLROTIA.Update.ServerURL" of the program's
' config file, and the server answers with what is newer: updates of the installed components
' within the installed major version, or an upgrade to a later major version. DownloadUpdate
' fetches the files of the update into the program's folder and records the new component versions
' in the version file. Server side: stubs/server (POST <url>Check, GET <url>Files/<source>).

Imports System.IO
Imports System.Net

Namespace SOLROTIA.Update

    Public Enum ErrorCode
        UPDATE_SUCCESSFUL = 0
        DOWNLOAD_FAILED = 1
    End Enum

    ''' <summary>
    ''' What the update server reported as newer. Product(0).Versions(0) is the version offered.
    ''' </summary>
    Public Class UpdateInformation
        Public Product() As ProductInfo = New ProductInfo() {}
    End Class

    Public Class ProductInfo
        Public Versions() As VersionInfo = New VersionInfo() {}
    End Class

    Public Class VersionInfo
        Public Number As String
        Public Components() As ComponentInfo = New ComponentInfo() {}
    End Class

    Public Class ComponentInfo
        Public Name As String
        Public Version As String
        ''' <summary>
        ''' True when the component is delivered as an installer that must be run.
        ''' </summary>
        Public Installer As Boolean
        Public Files() As UpdateFile = New UpdateFile() {}
    End Class

    Public Class UpdateFile
        ''' <summary>
        ''' Path of the file on the update server, below its Files/ folder.
        ''' </summary>
        Public Source As String
        ''' <summary>
        ''' Where the file goes, relative to the program's folder.
        ''' </summary>
        Public Target As String
        Public Size As Long
    End Class

    Public Class Manager

        Private Const SERVER_URL_KEY As String = "SOLROTIA.Update.ServerURL"
        Private Const BUFFER_SIZE As Integer = 16384

        Private m_VersionFile As String
        Private m_UpdatesRequired As New UpdateInformation
        Private m_Status As String = ""
        Private m_Progress As Integer
        Private m_BPSRate As Double
        Private m_TimeRemaining As TimeSpan
        Private m_AbortRequested As Boolean
        Private m_InstallerFile As String = ""
        Private m_UpdateReturnCode As Integer

        Public ReadOnly Property UpdatesRequired() As UpdateInformation
            Get
                Return m_UpdatesRequired
            End Get
        End Property

        Public ReadOnly Property Status() As String
            Get
                Return m_Status
            End Get
        End Property

        ''' <summary>
        ''' Percent of the bytes of the update downloaded so far.
        ''' </summary>
        Public ReadOnly Property Progress() As Integer
            Get
                Return m_Progress
            End Get
        End Property

        ''' <summary>
        ''' Bytes per second since the download started.
        ''' </summary>
        Public ReadOnly Property BPSRate() As Double
            Get
                Return m_BPSRate
            End Get
        End Property

        Public ReadOnly Property TimeRemaining() As TimeSpan
            Get
                Return m_TimeRemaining
            End Get
        End Property

        ''' <summary>
        ''' 0 when the installer was started, -1 when it could not be.
        ''' </summary>
        Public ReadOnly Property UpdateReturnCode() As Integer
            Get
                Return m_UpdateReturnCode
            End Get
        End Property

        ''' <summary>
        ''' Asks the server for newer versions of the installed components, or of the one component
        ''' named (which then need not be installed yet).
        ''' </summary>
        Public Function IsUpdateAvailable(ByVal versionFile As String, Optional ByVal component As String = "") As Boolean
            Return AskServer(versionFile, "update", component)
        End Function

        ''' <summary>
        ''' Asks the server for a later major version of the product.
        ''' </summary>
        Public Function IsUpgradeAvailable(ByVal versionFile As String) As Boolean
            Return AskServer(versionFile, "upgrade", "")
        End Function

        Private Function AskServer(ByVal versionFile As String, ByVal kind As String, ByVal component As String) As Boolean
            m_VersionFile = versionFile
            m_UpdatesRequired = New UpdateInformation
            m_Status = "Checking for updates..."

            Dim url As String = ServerURL() & "Check?kind=" & kind
            If component <> "" Then url &= "&component=" & Uri.EscapeDataString(component)

            Dim answer As String
            Using client As New WebClient
                client.Headers(HttpRequestHeader.ContentType) = "text/xml; charset=utf-8"
                client.Encoding = Text.Encoding.UTF8
                answer = client.UploadString(url, LoadVersionFile().ToString())
            End Using

            m_UpdatesRequired = ParseAnswer(XDocument.Parse(answer))
            Dim found As Boolean = m_UpdatesRequired.Product.Length > 0 AndAlso m_UpdatesRequired.Product(0).Versions.Length > 0
            m_Status = If(found, "Update available.", "No updates available.")
            Return found
        End Function

        Private Function ServerURL() As String
            ' Read from the program's config file itself: once a web-service proxy has been made, Mono
            ' answers ConfigurationManager.AppSettings from the web configuration instead.
            Dim setting As System.Configuration.KeyValueConfigurationElement = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None).AppSettings.Settings(SERVER_URL_KEY)
            Dim url As String = If(setting Is Nothing, "", setting.Value)
            If String.IsNullOrEmpty(url) Then
                Throw New InvalidOperationException("No update server is configured (appSettings key " & SERVER_URL_KEY & ").")
            End If
            If Not url.EndsWith("/") Then url &= "/"
            Return url
        End Function

        Private Function LoadVersionFile() As XDocument
            Using stream As FileStream = File.OpenRead(m_VersionFile)
                Return XDocument.Load(stream)
            End Using
        End Function

        Private Shared Function ParseAnswer(ByVal doc As XDocument) As UpdateInformation
            Dim info As New UpdateInformation
            Dim products As New List(Of ProductInfo)
            For Each p As XElement In doc.Root.Elements("Product")
                Dim product As New ProductInfo
                Dim versions As New List(Of VersionInfo)
                For Each v As XElement In p.Elements("Version")
                    Dim version As New VersionInfo With {.Number = CStr(v.Attribute("Number"))}
                    Dim components As New List(Of ComponentInfo)
                    For Each c As XElement In v.Elements("Component")
                        Dim comp As New ComponentInfo With {.Name = CStr(c.Attribute("Name")), .Version = CStr(c.Attribute("Version")), _
                                                            .Installer = String.Equals(CStr(c.Attribute("Installer")), "true", StringComparison.OrdinalIgnoreCase)}
                        Dim files As New List(Of UpdateFile)
                        For Each f As XElement In c.Elements("File")
                            files.Add(New UpdateFile With {.Source = CStr(f.Attribute("Source")), .Target = CStr(f.Attribute("Target")), _
                                                           .Size = If(f.Attribute("Size") Is Nothing, 0L, CLng(f.Attribute("Size").Value))})
                        Next
                        comp.Files = files.ToArray()
                        components.Add(comp)
                    Next
                    version.Components = components.ToArray()
                    versions.Add(version)
                Next
                product.Versions = versions.ToArray()
                products.Add(product)
            Next
            info.Product = products.ToArray()
            Return info
        End Function

        ''' <summary>
        ''' Downloads every file of the offered version, blocking until done. Files are written under
        ''' a temporary name and put in place only when all arrived, so a failed or aborted download
        ''' changes nothing.
        ''' </summary>
        Public Function DownloadUpdate() As ErrorCode
            m_AbortRequested = False
            m_Progress = 0
            m_BPSRate = 0
            m_TimeRemaining = TimeSpan.Zero
            m_InstallerFile = ""

            If m_UpdatesRequired.Product.Length = 0 OrElse m_UpdatesRequired.Product(0).Versions.Length = 0 Then
                m_Status = "No update to download."
                Return ErrorCode.DOWNLOAD_FAILED
            End If

            Dim version As VersionInfo = m_UpdatesRequired.Product(0).Versions(0)
            Dim baseDir As String = AppDomain.CurrentDomain.BaseDirectory
            Dim total As Long = 0
            For Each comp As ComponentInfo In version.Components
                For Each f As UpdateFile In comp.Files
                    total += f.Size
                Next
            Next

            Dim done As Long = 0
            Dim started As DateTime = DateTime.Now
            Dim parts As New List(Of String)
            Try
                For Each comp As ComponentInfo In version.Components
                    For Each f As UpdateFile In comp.Files
                        Dim target As String = Path.Combine(baseDir, LocalPath(f.Target))
                        Directory.CreateDirectory(Path.GetDirectoryName(target))
                        m_Status = "Downloading " & Path.GetFileName(target) & "..."

                        Dim request As WebRequest = WebRequest.Create(ServerURL() & "Files/" & f.Source.Replace("\"c, "/"c))
                        Using response As WebResponse = request.GetResponse()
                            Using input As Stream = response.GetResponseStream()
                                Using output As FileStream = File.Create(target & ".part")
                                    parts.Add(target)
                                    Dim buffer(BUFFER_SIZE - 1) As Byte
                                    Dim count As Integer = input.Read(buffer, 0, buffer.Length)
                                    While count > 0
                                        If m_AbortRequested Then
                                            Throw New OperationCanceledException()
                                        End If
                                        output.Write(buffer, 0, count)
                                        done += count
                                        ShowProgress(done, total, started)
                                        count = input.Read(buffer, 0, buffer.Length)
                                    End While
                                End Using
                            End Using
                        End Using
                        If comp.Installer Then m_InstallerFile = target
                    Next
                Next

                For Each target As String In parts
                    If File.Exists(target) Then File.Delete(target)
                    File.Move(target & ".part", target)
                Next
                parts.Clear()
                RecordVersions(version)

                m_Progress = 100
                m_TimeRemaining = TimeSpan.Zero
                m_Status = "Download complete."
                Return ErrorCode.UPDATE_SUCCESSFUL

            Catch ex As OperationCanceledException
                m_Status = "Download cancelled."
                Return ErrorCode.DOWNLOAD_FAILED
            Catch ex As Exception
                m_Status = "Download failed: " & ex.Message
                Return ErrorCode.DOWNLOAD_FAILED
            Finally
                For Each target As String In parts
                    Try : File.Delete(target & ".part") : Catch : End Try
                Next
            End Try
        End Function

        Private Sub ShowProgress(ByVal done As Long, ByVal total As Long, ByVal started As DateTime)
            Dim seconds As Double = (DateTime.Now - started).TotalSeconds
            If total > 0 Then m_Progress = CInt(Math.Min(100, done * 100 \ total))
            If seconds > 0 Then m_BPSRate = done / seconds
            If m_BPSRate > 0 AndAlso total > done Then
                m_TimeRemaining = TimeSpan.FromSeconds((total - done) / m_BPSRate)
            Else
                m_TimeRemaining = TimeSpan.Zero
            End If
        End Sub

        ''' <summary>
        ''' Components that came as plain files are installed now, so their new versions go into the
        ''' version file; an installer records its own when it runs.
        ''' </summary>
        Private Sub RecordVersions(ByVal version As VersionInfo)
            Dim doc As XDocument = LoadVersionFile()
            Dim product As XElement = doc.Root.Element("Product")
            For Each comp As ComponentInfo In version.Components
                If comp.Installer Then Continue For
                Dim entry As XElement = Nothing
                For Each c As XElement In product.Elements("Component")
                    If String.Equals(CStr(c.Attribute("Name")), comp.Name, StringComparison.OrdinalIgnoreCase) Then entry = c
                Next
                If entry Is Nothing Then
                    entry = New XElement("Component", New XAttribute("Name", comp.Name))
                    product.Add(entry)
                End If
                entry.SetAttributeValue("Version", comp.Version)
            Next
            Using stream As FileStream = File.Create(m_VersionFile)
                doc.Save(stream)
            End Using
        End Sub

        Private Shared Function LocalPath(ByVal target As String) As String
            Return target.Replace("\"c, Path.DirectorySeparatorChar).Replace("/"c, Path.DirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' Asks a running DownloadUpdate to stop; it then returns DOWNLOAD_FAILED.
        ''' </summary>
        Public Sub Abort()
            m_AbortRequested = True
        End Sub

        ''' <summary>
        ''' True when the last download brought an installer that must be run.
        ''' </summary>
        Public Function InstallerRequired() As Boolean
            Return m_InstallerFile <> ""
        End Function

        ''' <summary>
        ''' Starts the downloaded installer; 0 when it started.
        ''' </summary>
        Public Function RunUpdateCurrentProcess() As Integer
            Try
                Dim installer As Process = Process.Start(m_InstallerFile)
                m_UpdateReturnCode = 0
                Return 0
            Catch ex As Exception
                m_Status = "Could not start the installer: " & ex.Message
                m_UpdateReturnCode = -1
                Return m_UpdateReturnCode
            End Try
        End Function

    End Class

End Namespace
