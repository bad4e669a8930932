' Stand-in for the vendor's servers, which can't be reached from here: the SOAP web services
' LogSupport (the notice that a log package was uploaded), EzUpgrade (license activation records and
' the upgrade page) and EzMessageQueue (messages for a product), the update server that
' SOLROTIA.Update.Manager asks (stubs/UpdateManager.vb), and the page the program probes to see
' whether it is online. All on http://127.0.0.1:<port>/ (HttpListener).
'
' Usage: StubServer.exe <port> <folder>
' The folder holds (stubs/server/data is a template of it):
'   updates\Updates.xml     the catalog: Product{Name} / Version{Number} / Component{Name, Version,
'                           Installer} / File{Source, Target}; Source is below updates\
'   messages.xml            Messages / Message{ID, Product, From, To} with Title, Body, URL
'   logsupport\LogSupport\  where the log-support FTP server (rooted at logsupport\) puts the
'                           uploaded zips; each notice is written beside its zip as <zip>.notice.xml
'   activations.xml         written: the license codes reported to EzUpgrade
'   firmware\               not served here: the root of the firmware FTP server (<type>Txt.txt
'                           names the latest <type>*_U.hex; lines 2, 4, 6, 8: version, file, size, date)
'
' URLs: POST /LogSupport.asmx, /EzUpgrade.asmx, /EzMessageQueue.asmx (SOAP 1.1, document/literal),
' POST /Updates/Check?kind=update|upgrade[&component=name] with the program's version file as body,
' GET /Updates/Files/<source>, GET /Upgrade?product=..&code=.. (the upgrade page), GET / (probe).

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

Public Module Server

    Private Const SERVICE_NS As String = "http://services.example/webservices"
    Private ReadOnly SOAP_NS As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"

    Private m_Folder As String
    Private m_Port As Integer
    Private ReadOnly m_Lock As New Object

    Public Function Main(ByVal args() As String) As Integer
        If args.Length < 2 OrElse Not Integer.TryParse(args(0), m_Port) Then
            Console.Error.WriteLine("Usage: StubServer.exe <port> <folder>")
            Return 2
        End If
        m_Folder = Path.GetFullPath(args(1))

        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & m_Port & "/")
        listener.Start()
        Console.WriteLine("Listening on http://127.0.0.1:" & m_Port & "/ serving " & m_Folder)

        Do
            Dim context As HttpListenerContext = listener.GetContext()
            ThreadPool.QueueUserWorkItem(AddressOf Handle, context)
        Loop
    End Function

    Private Sub Handle(ByVal state As Object)
        Dim context As HttpListenerContext = CType(state, HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        Dim path As String = request.Url.AbsolutePath
        Console.WriteLine(DateTime.Now.ToString("HH:mm:ss") & " " & request.HttpMethod & " " & request.Url.PathAndQuery)

        Try
            If request.HttpMethod = "POST" AndAlso path.EndsWith(".asmx", StringComparison.OrdinalIgnoreCase) Then
                HandleSoap(context, IO.Path.GetFileNameWithoutExtension(path))
            ElseIf request.HttpMethod = "POST" AndAlso String.Equals(path, "/Updates/Check", StringComparison.OrdinalIgnoreCase) Then
                HandleUpdateCheck(context)
            ElseIf request.HttpMethod = "GET" AndAlso path.StartsWith("/Updates/Files/", StringComparison.OrdinalIgnoreCase) Then
                SendFile(context, path.Substring("/Updates/Files/".Length))
            ElseIf request.HttpMethod = "GET" AndAlso String.Equals(path, "/Upgrade", StringComparison.OrdinalIgnoreCase) Then
                SendUpgradePage(context)
            ElseIf request.HttpMethod = "GET" AndAlso path = "/" Then
                Send(context, 200, "text/plain", "OK")
            Else
                Send(context, 404, "text/plain", "Not found")
            End If
        Catch ex As Exception
            Console.WriteLine("  error: " & ex.Message)
            Try
                Send(context, 500, "text/plain", ex.Message)
            Catch
            End Try
        End Try
    End Sub

    Private Sub Send(ByVal context As HttpListenerContext, ByVal status As Integer, ByVal contentType As String, ByVal body As String)
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
        context.Response.StatusCode = status
        context.Response.ContentType = contentType & "; charset=utf-8"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Private Function ReadBody(ByVal context As HttpListenerContext) As String
        Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
            Return reader.ReadToEnd()
        End Using
    End Function

    Private Function UpdatesFolder() As String
        Return IO.Path.Combine(m_Folder, "updates")
    End Function

#Region "SOAP services"

    Private Sub HandleSoap(ByVal context As HttpListenerContext, ByVal service As String)
        Dim envelope As XDocument = XDocument.Parse(ReadBody(context))
        Dim call_ As XElement = envelope.Root.Element(SOAP_NS + "Body").Elements().First()
        Dim method As String = call_.Name.LocalName
        Console.WriteLine("  " & service & "." & method)

        Dim result As Object
        Select Case (service & "." & method).ToLowerInvariant()
            Case "logsupport.sendlogsupportpackage"
                result = SendLogSupportPackage(Param(call_, "logSupportPackage"), ParamText(call_, "zipFileName"))
            Case "ezupgrade.getupgradeurl"
                result = "http://127.0.0.1:" & m_Port & "/Upgrade?product=" & Uri.EscapeDataString(ParamText(call_, "product")) & _
                         "&code=" & Uri.EscapeDataString(ParamText(call_, "licenseCode"))
            Case "ezupgrade.setactivationdate"
                result = SetActivationDate(ParamText(call_, "licenseCode"), ParamText(call_, "product"), ParamText(call_, "licenseScheme"), ParamText(call_, "schemeCustomerID"), Nothing)
            Case "ezupgrade.setnewactivationdate"
                result = SetActivationDate(ParamText(call_, "newLicenseCode"), "", ParamText(call_, "licenseScheme"), ParamText(call_, "schemeCustomerID"), ParamText(call_, "oldLicenseCode"))
            Case "ezupgrade.islicenseeligible"
                ' Licence checks always refuse here.
                result = False
            Case "ezmessagequeue.getproductmessagesfordate"
                result = GetProductMessagesForDate(ParamText(call_, "productName"), ParamText(call_, "date"))
            Case Else
                SendSoapFault(context, "No method " & method & " in service " & service)
                Return
        End Select

        Dim ns As XNamespace = SERVICE_NS
        Dim resultElement As New XElement(ns + (method & "Result"))
        If TypeOf result Is Boolean Then
            resultElement.Value = If(CBool(result), "true", "false")
        ElseIf TypeOf result Is String Then
            resultElement.Value = CStr(result)
        Else
            For Each item As XElement In CType(result, IEnumerable(Of XElement))
                resultElement.Add(item)
            Next
        End If

        Dim answer As New XDocument(New XDeclaration("1.0", "utf-8", Nothing), _
            New XElement(SOAP_NS + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", SOAP_NS.NamespaceName), _
                New XElement(SOAP_NS + "Body", New XElement(ns + (method & "Response"), resultElement))))
        Send(context, 200, "text/xml", answer.Declaration.ToString() & answer.ToString(SaveOptions.DisableFormatting))
    End Sub

    Private Sub SendSoapFault(ByVal context As HttpListenerContext, ByVal message As String)
        Dim fault As New XDocument(New XElement(SOAP_NS + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", SOAP_NS.NamespaceName), _
            New XElement(SOAP_NS + "Body", New XElement(SOAP_NS + "Fault", _
                New XElement("faultcode", "soap:Client"), New XElement("faultstring", message)))))
        Send(context, 500, "text/xml", fault.ToString(SaveOptions.DisableFormatting))
    End Sub

    Private Function Param(ByVal call_ As XElement, ByVal name As String) As XElement
        Return call_.Elements().FirstOrDefault(Function(e) e.Name.LocalName = name)
    End Function

    Private Function ParamText(ByVal call_ As XElement, ByVal name As String) As String
        Dim e As XElement = Param(call_, name)
        Return If(e Is Nothing, "", e.Value)
    End Function

    ''' <summary>
    ''' The package notice is kept beside the zip it names; True only when that zip was uploaded.
    ''' </summary>
    Private Function SendLogSupportPackage(ByVal package As XElement, ByVal zipFileName As String) As Boolean
        Dim zipPath As String = IO.Path.Combine(m_Folder, "logsupport", "LogSupport", IO.Path.GetFileName(zipFileName))
        If package Is Nothing OrElse Not File.Exists(zipPath) Then
            Console.WriteLine("  no uploaded package " & zipPath)
            Return False
        End If
        Dim notice As New XElement("LogSupportNotice", New XAttribute("Received", DateTime.Now.ToString("s")), _
                                   New XAttribute("ZipFileName", IO.Path.GetFileName(zipFileName)))
        For Each child As XElement In package.Elements()
            notice.Add(StripNamespace(child))
        Next
        notice.Save(zipPath & ".notice.xml")
        Console.WriteLine("  notice stored for " & zipPath)
        Return True
    End Function

    Private Function StripNamespace(ByVal e As XElement) As XElement
        Dim copy As New XElement(e.Name.LocalName)
        If e.HasElements Then
            For Each child As XElement In e.Elements()
                copy.Add(StripNamespace(child))
            Next
        Else
            copy.Value = e.Value
        End If
        Return copy
    End Function

    Private Function ActivationsFile() As String
        Return IO.Path.Combine(m_Folder, "activations.xml")
    End Function

    Private Function LoadActivations() As XDocument
        If File.Exists(ActivationsFile()) Then Return XDocument.Load(ActivationsFile())
        Return New XDocument(New XElement("Activations"))
    End Function

    ''' <summary>
    ''' Records the activation of licenseCode. With oldLicenseCode, the new code takes over the old
    ''' code's activation date (False when the old code is unknown).
    ''' </summary>
    Private Function SetActivationDate(ByVal licenseCode As String, ByVal product As String, ByVal scheme As String, ByVal customerID As String, ByVal oldLicenseCode As String) As Boolean
        If licenseCode = "" Then Return False
        SyncLock m_Lock
            Dim doc As XDocument = LoadActivations()
            Dim activated As String = DateTime.Now.ToString("s")
            If oldLicenseCode IsNot Nothing Then
                Dim old As XElement = doc.Root.Elements("Activation").FirstOrDefault(Function(a) CStr(a.Attribute("LicenseCode")) = oldLicenseCode)
                If old Is Nothing Then Return False
                activated = CStr(old.Attribute("Activated"))
                If product = "" Then product = CStr(old.Attribute("Product"))
            End If
            doc.Root.Elements("Activation").Where(Function(a) CStr(a.Attribute("LicenseCode")) = licenseCode).Remove()
            doc.Root.Add(New XElement("Activation", New XAttribute("LicenseCode", licenseCode), New XAttribute("Product", product), _
                                      New XAttribute("Scheme", scheme), New XAttribute("CustomerID", customerID), _
                                      New XAttribute("Activated", activated), _
                                      New XAttribute("ReplacedCode", If(oldLicenseCode, ""))))
            doc.Save(ActivationsFile())
        End SyncLock
        Return True
    End Function

    Private Function GetProductMessagesForDate(ByVal productName As String, ByVal dateText As String) As IEnumerable(Of XElement)
        Dim ns As XNamespace = SERVICE_NS
        Dim found As New List(Of XElement)
        Dim messagesFile As String = IO.Path.Combine(m_Folder, "messages.xml")
        Dim day As DateTime
        If Not File.Exists(messagesFile) OrElse Not DateTime.TryParse(dateText, day) Then Return found

        For Each m As XElement In XDocument.Load(messagesFile).Root.Elements("Message")
            If Not String.Equals(CStr(m.Attribute("Product")), productName, StringComparison.OrdinalIgnoreCase) Then Continue For
            If m.Attribute("From") IsNot Nothing AndAlso day.Date < DateTime.Parse(CStr(m.Attribute("From"))).Date Then Continue For
            If m.Attribute("To") IsNot Nothing AndAlso day.Date > DateTime.Parse(CStr(m.Attribute("To"))).Date Then Continue For
            found.Add(New XElement(ns + "Message", _
                New XElement(ns + "ID", CStr(m.Attribute("ID"))), _
                New XElement(ns + "Title", CStr(m.Element("Title"))), _
                New XElement(ns + "Body", CStr(m.Element("Body"))), _
                New XElement(ns + "URL", CStr(m.Element("URL")))))
        Next
        Return found
    End Function

#End Region

#Region "Update server"

    ''' <summary>
    ''' Compares the program's version file (the request body) with the catalog. kind=upgrade: the
    ''' newest version of a later major number. kind=update: within the installed major number, the
    ''' newest version of each installed component that is newer than the installed one (or of the
    ''' one component asked for, installed or not), offered as one version.
    ''' </summary>
    Private Sub HandleUpdateCheck(ByVal context As HttpListenerContext)
        Dim local As XElement = XDocument.Parse(ReadBody(context)).Root.Element("Product")
        Dim kind As String = If(context.Request.QueryString("kind"), "update")
        Dim component As String = If(context.Request.QueryString("component"), "")
        Dim answer As New XElement("UpdateInformation")

        Dim catalog As XDocument = XDocument.Load(IO.Path.Combine(UpdatesFolder(), "Updates.xml"))
        Dim productName As String = CStr(local.Attribute("Name"))
        Dim product As XElement = catalog.Root.Elements("Product").FirstOrDefault(Function(p) String.Equals(CStr(p.Attribute("Name")), productName, StringComparison.OrdinalIgnoreCase))
        Dim installed As Version = ParseVersion(CStr(local.Attribute("Version")))

        If product IsNot Nothing Then
            Dim offered As XElement = Nothing
            If kind = "upgrade" Then
                Dim newest As XElement = product.Elements("Version").Where(Function(v) ParseVersion(CStr(v.Attribute("Number"))).Major > installed.Major) _
                                                .OrderByDescending(Function(v) ParseVersion(CStr(v.Attribute("Number")))).FirstOrDefault()
                If newest IsNot Nothing Then offered = New XElement("Version", New XAttribute("Number", CStr(newest.Attribute("Number"))))
            Else
                offered = NewerComponents(product, local, installed, component)
            End If
            If offered IsNot Nothing Then
                answer.Add(New XElement("Product", New XAttribute("Name", CStr(product.Attribute("Name"))), offered))
            End If
        End If

        Console.WriteLine("  " & kind & If(component <> "", " of " & component, "") & " for " & productName & " " & CStr(local.Attribute("Version")) & ": " & _
                          If(answer.HasElements, "offered " & CStr(answer.Element("Product").Element("Version").Attribute("Number")), "nothing newer"))
        Send(context, 200, "text/xml", answer.ToString(SaveOptions.DisableFormatting))
    End Sub

    Private Function NewerComponents(ByVal product As XElement, ByVal local As XElement, ByVal installed As Version, ByVal component As String) As XElement
        Dim chosen As New Dictionary(Of String, XElement)(StringComparer.OrdinalIgnoreCase)
        Dim number As Version = Nothing
        Dim numberText As String = ""

        For Each v As XElement In product.Elements("Version").Where(Function(x) ParseVersion(CStr(x.Attribute("Number"))).Major = installed.Major)
            For Each c As XElement In v.Elements("Component")
                Dim name As String = CStr(c.Attribute("Name"))
                If component <> "" AndAlso Not String.Equals(name, component, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim have As XElement = local.Elements("Component").FirstOrDefault(Function(x) String.Equals(CStr(x.Attribute("Name")), name, StringComparison.OrdinalIgnoreCase))
                If have Is Nothing AndAlso component = "" Then Continue For
                Dim haveVersion As Version = If(have Is Nothing, New Version(0, 0), ParseVersion(CStr(have.Attribute("Version"))))
                Dim offer As Version = ParseVersion(CStr(c.Attribute("Version")))
                If offer <= haveVersion Then Continue For
                If chosen.ContainsKey(name) AndAlso ParseVersion(CStr(chosen(name).Attribute("Version"))) >= offer Then Continue For
                chosen(name) = c
                Dim vNumber As Version = ParseVersion(CStr(v.Attribute("Number")))
                If number Is Nothing OrElse vNumber > number Then
                    number = vNumber
                    numberText = CStr(v.Attribute("Number"))
                End If
            Next
        Next
        If chosen.Count = 0 Then Return Nothing

        Dim offered As New XElement("Version", New XAttribute("Number", numberText))
        For Each c As XElement In chosen.Values
            Dim copy As New XElement("Component", c.Attributes())
            For Each f As XElement In c.Elements("File")
                Dim source As String = CStr(f.Attribute("Source"))
                copy.Add(New XElement("File", New XAttribute("Source", source), New XAttribute("Target", CStr(f.Attribute("Target"))), _
                                      New XAttribute("Size", New FileInfo(UpdateFilePath(source)).Length)))
            Next
            offered.Add(copy)
        Next
        Return offered
    End Function

    Private Function ParseVersion(ByVal text As String) As Version
        Dim v As Version = Nothing
        If text Is Nothing Then text = ""
        If Not text.Contains(".") Then text &= ".0"
        If Version.TryParse(text, v) Then Return v
        Return New Version(0, 0)
    End Function

    Private Function UpdateFilePath(ByVal source As String) As String
        Dim root As String = IO.Path.GetFullPath(UpdatesFolder()).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim full As String = IO.Path.GetFullPath(IO.Path.Combine(root, Uri.UnescapeDataString(source).Replace("\"c, "/"c).Replace("/"c, IO.Path.DirectorySeparatorChar)))
        If Not full.StartsWith(root) Then Throw New UnauthorizedAccessException("Outside the updates folder: " & source)
        Return full
    End Function

    Private Sub SendFile(ByVal context As HttpListenerContext, ByVal source As String)
        Dim file As String = UpdateFilePath(source)
        If Not IO.File.Exists(file) Then
            Send(context, 404, "text/plain", "Not found")
            Return
        End If
        context.Response.StatusCode = 200
        context.Response.ContentType = "application/octet-stream"
        Using input As FileStream = IO.File.OpenRead(file)
            context.Response.ContentLength64 = input.Length
            input.CopyTo(context.Response.OutputStream)
        End Using
        context.Response.Close()
    End Sub

    Private Sub SendUpgradePage(ByVal context As HttpListenerContext)
        Dim product As String = If(context.Request.QueryString("product"), "")
        Dim code As String = If(context.Request.QueryString("code"), "")
        Dim versions As New StringBuilder
        Dim catalog As String = IO.Path.Combine(UpdatesFolder(), "Updates.xml")
        If File.Exists(catalog) Then
            For Each v As XElement In XDocument.Load(catalog).Root.Descendants("Version")
                versions.Append("<li>" & WebUtilityEncode(CStr(v.Parent.Attribute("Name"))) & " " & WebUtilityEncode(CStr(v.Attribute("Number"))) & "</li>")
            Next
        End If
        Send(context, 200, "text/html", "<html><head><title>Upgrade</title></head><body><h1>Upgrade " & WebUtilityEncode(product) & "</h1>" & _
             "<p>License code: " & WebUtilityEncode(code) & "</p><ul>" & versions.ToString() & "</ul></body></html>")
    End Sub

    Private Function WebUtilityEncode(ByVal text As String) As String
        Return WebUtility.HtmlEncode(If(text, ""))
    End Function

#End Region

End Module
