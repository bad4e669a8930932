Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WebServices.EzMessageQueue
    
    ''' <summary>
    ''' SOAP client for the message queue service, which holds the messages support posts for a
    ''' product. The endpoint comes from application settings and can be changed through Url.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="EzMessageQueueSoap", [Namespace]:="http://services.example/webservices")>  _
    Public Class EzMessageQueue
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.EzBackup_WebServices_EzMessageQueue_EzMessageQueue
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.example/webservices/GetProductMessagesForDate", RequestNamespace:="http://services.example/webservices", ResponseNamespace:="http://services.example/webservices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProductMessagesForDate(ByVal productName As String, ByVal [date] As String) As Message()
            ' An empty array, not Nothing, when the product has no message for that date.
            Dim results() As Object = Me.Invoke("GetProductMessagesForDate", New Object() {productName, [date]})
            Return CType(results(0),Message())
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.example/webservices")>  _
    Public Class Message
        
        ''' <summary>
        ''' IDs grow with each new message, so the highest ID shown marks what has been seen.
        ''' </summary>
        Private idField As Integer
        
        Private titleField As String
        
        Private bodyField As String
        
        Private uRLField As String
        
        '''<remarks/>
        Public Property ID() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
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
        
        '''<remarks/>
        Public Property URL() As String
            Get
                Return Me.uRLField
            End Get
            Set
                Me.uRLField = value
            End Set
        End Property
    End Class
    
End Namespace
