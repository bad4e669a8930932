' Client proxy for a SOAP log-support service with two operations, each callable synchronously or
' asynchronously, plus the data classes that the XML serializer writes as the request payload. A
' synchronous call passes its arguments in order to Invoke and casts the first returned value to
' Boolean. An asynchronous call creates its completion callback once and hands the arguments to
' InvokeAsync. That callback wraps the raw results in typed event args and raises the matching
' Completed event. The shadowed Url and UseDefaultCredentials properties tie default credentials
' to local endpoints unless the caller set them directly.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WebServices.LogSupport
    
    ''' <summary>
    ''' The binding attribute supplies the SOAP binding name and XML namespace that every request
    ''' and response of this class is matched against.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="LogSupportSoap", [Namespace]:="http://services.example/webservices")>  _
    Public Class LogSupport
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for SendLogSupportEmailAsync, created on first use and then reused
        ''' by every later asynchronous call.
        ''' </summary>
        Private SendLogSupportEmailOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendLogSupportPackageOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once credentials were chosen by the caller or the endpoint is not local; while it
        ''' is false, the Url setter may switch default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings; a localhost address on port 1024 or
            ' above turns default credentials on automatically, and any other address leaves them
            ' untouched but marks them as explicitly chosen.
            Me.Url = My.MySettings.Default.EzBackup_WebServices_LogSupport_LogSupport
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are dropped only when moving from a local to a non-local
                ' address and they were set automatically. For example, a proxy built for
                ' localhost on port 8080 that is then pointed at a remote host sends no default
                ' credentials; if the caller had assigned UseDefaultCredentials, the value is
                ' kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any assignment, even of the current value, counts as an explicit choice, so
                ' later Url changes never reset it.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event SendLogSupportEmailCompleted As SendLogSupportEmailCompletedEventHandler
        
        '''<remarks/>
        Public Event SendLogSupportPackageCompleted As SendLogSupportPackageCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.example/webservices/SendLogSupportEmail", RequestNamespace:="http://services.example/webservices", ResponseNamespace:="http://services.example/webservices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendLogSupportEmail(ByVal zipFileName As String, ByVal firstName As String, ByVal lastName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal productName As String, ByVal problemDescription As String) As Boolean
            ' The array order must match the service's parameter order; results(0) holds the
            ' operation's return value, and a SOAP fault is thrown from Invoke.
            Dim results() As Object = Me.Invoke("SendLogSupportEmail", New Object() {zipFileName, firstName, lastName, phoneNumber, emailAddress, productName, problemDescription})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendLogSupportEmailAsync(ByVal zipFileName As String, ByVal firstName As String, ByVal lastName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal productName As String, ByVal problemDescription As String)
            Me.SendLogSupportEmailAsync(zipFileName, firstName, lastName, phoneNumber, emailAddress, productName, problemDescription, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendLogSupportEmailAsync(ByVal zipFileName As String, ByVal firstName As String, ByVal lastName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal productName As String, ByVal problemDescription As String, ByVal userState As Object)
            If (Me.SendLogSupportEmailOperationCompleted Is Nothing) Then
                Me.SendLogSupportEmailOperationCompleted = AddressOf Me.OnSendLogSupportEmailOperationCompleted
            End If
            ' userState is handed back in the Completed event and is the key CancelAsync uses to
            ' find this call.
            Me.InvokeAsync("SendLogSupportEmail", New Object() {zipFileName, firstName, lastName, phoneNumber, emailAddress, productName, problemDescription}, Me.SendLogSupportEmailOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendLogSupportEmailOperationCompleted(ByVal arg As Object)
            ' SendLogSupportEmailCompletedEvent is the delegate Visual Basic declares behind the
            ' event; with no handlers attached, the results are dropped and nothing is raised.
            If (Not (Me.SendLogSupportEmailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors and cancellation are not thrown here; they travel in the event args and
                ' surface when Result is read.
                RaiseEvent SendLogSupportEmailCompleted(Me, New SendLogSupportEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.example/webservices/SendLogSupportPackage", RequestNamespace:="http://services.example/webservices", ResponseNamespace:="http://services.example/webservices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendLogSupportPackage(ByVal logSupportPackage As LogSupportPackage, ByVal zipFileName As String) As Boolean
            ' Same pattern as SendLogSupportEmail: the package object is serialized by the XML
            ' serializer, and the first result is the Boolean reply.
            Dim results() As Object = Me.Invoke("SendLogSupportPackage", New Object() {logSupportPackage, zipFileName})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendLogSupportPackageAsync(ByVal logSupportPackage As LogSupportPackage, ByVal zipFileName As String)
            Me.SendLogSupportPackageAsync(logSupportPackage, zipFileName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendLogSupportPackageAsync(ByVal logSupportPackage As LogSupportPackage, ByVal zipFileName As String, ByVal userState As Object)
            If (Me.SendLogSupportPackageOperationCompleted Is Nothing) Then
                Me.SendLogSupportPackageOperationCompleted = AddressOf Me.OnSendLogSupportPackageOperationCompleted
            End If
            ' Both asynchronous operations share the base class's pending-call bookkeeping, so
            ' userState values should be distinct across calls in flight.
            Me.InvokeAsync("SendLogSupportPackage", New Object() {logSupportPackage, zipFileName}, Me.SendLogSupportPackageOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendLogSupportPackageOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendLogSupportPackageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendLogSupportPackageCompleted(Me, New SendLogSupportPackageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call whose userState matches; its Completed event
            ' then reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats only a localhost address on a port of 1024 or above as local; for example,
        ''' localhost on port 80 returns false. Null or empty input returns false before any
        ''' parsing, and any other string must be an absolute URI or the Uri constructor throws.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.example/webservices")>  _
    Public Class LogSupportPackage
        
        ''' <summary>
        ''' Each private field backs one public property, and the XML serializer reads and writes
        ''' the values through those properties.
        ''' </summary>
        Private userInformationField As UserInfo
        
        Private productNameField As String
        
        Private problemDescriptionField As String
        
        ''' <summary>
        ''' Each array entry becomes one element; with IsNullable false, null entries are not
        ''' written as nil elements.
        ''' </summary>
        Private logsField() As Log
        
        '''<remarks/>
        Public Property UserInformation() As UserInfo
            Get
                Return Me.userInformationField
            End Get
            Set
                Me.userInformationField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ProductName() As String
            Get
                Return Me.productNameField
            End Get
            Set
                Me.productNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ProblemDescription() As String
            Get
                Return Me.problemDescriptionField
            End Get
            Set
                Me.problemDescriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
        Public Property Logs() As Log()
            Get
                Return Me.logsField
            End Get
            Set
                Me.logsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.example/webservices")>  _
    Public Class UserInfo
        
        ''' <summary>
        ''' Carries the same contact details that SendLogSupportEmail takes as separate parameters,
        ''' grouped for the package operation.
        ''' </summary>
        Private firstNameField As String
        
        Private lastNameField As String
        
        Private phoneNumberField As String
        
        Private emailAddressField As String
        
        '''<remarks/>
        Public Property FirstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set
                Me.firstNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LastName() As String
            Get
                Return Me.lastNameField
            End Get
            Set
                Me.lastNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PhoneNumber() As String
            Get
                Return Me.phoneNumberField
            End Get
            Set
                Me.phoneNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EmailAddress() As String
            Get
                Return Me.emailAddressField
            End Get
            Set
                Me.emailAddressField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.example/webservices")>  _
    Public Class Log
        
        ''' <summary>
        ''' One named log file together with its text content, sent inside the package.
        ''' </summary>
        Private nameField As String
        
        Private bodyField As String
        
        '''<remarks/>
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Body() As String
            Get
                Return Me.bodyField
            End Get
            Set
                Me.bodyField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub SendLogSupportEmailCompletedEventHandler(ByVal sender As Object, ByVal e As SendLogSupportEmailCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SendLogSupportEmailCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values returned by the service; index 0 is the operation's Boolean reply.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, namely the proxy's completion callback, creates
        ''' these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws if the call failed or was cancelled, wrapping the stored error, so
                ' handlers should check Error and Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub SendLogSupportPackageCompletedEventHandler(ByVal sender As Object, ByVal e As SendLogSupportPackageCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SendLogSupportPackageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Same rule as the email result: reading this on a failed or cancelled call throws
                ' instead of returning False.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace
