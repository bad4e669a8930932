Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WebServices.EzUpgrade
    
    ''' <summary>
    ''' SOAP client for the upgrade service: license activation records and the upgrade page of a
    ''' product. The endpoint comes from application settings and can be changed through Url.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="EzUpgradeSoap", [Namespace]:="http://services.example/webservices")>  _
    Public Class EzUpgrade
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            ' Each new instance starts on the endpoint stored in application settings. Every
            ' Invoke uses the current Url, so a caller that sets Url after construction sends all
            ' later calls to that address instead.
            MyBase.New
            Me.Url = My.MySettings.Default.EzBackup_WebServices_EzUpgrade_EzUpgrade
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.example/webservices/SetActivationDate", RequestNamespace:="http://services.example/webservices", ResponseNamespace:="http://services.example/webservices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetActivationDate(ByVal licenseCode As String, ByVal product As Products, ByVal licenseScheme As LicenseScheme, ByVal schemeCustomerID As Integer) As Boolean
            ' Invoke sends the array as the wrapped request's elements in this order, so the order
            ' must match the service's message. The enum arguments are sent as their member names,
            ' for example Discounted, not as numbers. A SOAP fault from the server surfaces as a
            ' SoapException and a transport failure as a WebException; neither is caught here.
            Dim results() As Object = Me.Invoke("SetActivationDate", New Object() {licenseCode, product, licenseScheme, schemeCustomerID})
            ' The deserialized return value is the first element of results. The library has
            ' already read it as Boolean from this method's signature, so CType only unboxes it.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.example/webservices/SetNewActivationDate", RequestNamespace:="http://services.example/webservices", ResponseNamespace:="http://services.example/webservices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetNewActivationDate(ByVal oldLicenseCode As String, ByVal newLicenseCode As String, ByVal licenseScheme As LicenseScheme, ByVal schemeCustomerID As Integer) As Boolean
            ' The old code's activation is carried over to the new code on the server.
            Dim results() As Object = Me.Invoke("SetNewActivationDate", New Object() {oldLicenseCode, newLicenseCode, licenseScheme, schemeCustomerID})
            ' The Boolean comes straight from the service. Nothing on this side checks that the
            ' old and new codes differ or are filled in.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.example/webservices/IsLicenseEligible", RequestNamespace:="http://services.example/webservices", ResponseNamespace:="http://services.example/webservices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsLicenseEligible(ByVal licenseCode As String) As Boolean
            ' Invoke is synchronous. The calling thread, which is the UI when a form calls this,
            ' waits until the reply arrives or the Timeout inherited from SoapHttpClientProtocol
            ' runs out.
            Dim results() As Object = Me.Invoke("IsLicenseEligible", New Object() {licenseCode})
            ' Nothing is cached, so each call makes a new round trip and returns the server's
            ' current answer.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://services.example/webservices/GetUpgradeURL", RequestNamespace:="http://services.example/webservices", ResponseNamespace:="http://services.example/webservices", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpgradeURL(ByVal product As Products, ByVal licenseCode As String) As String
            ' The page depends on the kind of license the code belongs to.
            Dim results() As Object = Me.Invoke("GetUpgradeURL", New Object() {product, licenseCode})
            ' The string is returned exactly as the service wrote it. Nothing here checks that it
            ' is a well-formed address before callers use it.
            Return CType(results(0),String)
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.example/webservices")>  _
    Public Enum Products
        
        '''<remarks/>
        EzBackup
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.example/webservices")>  _
    Public Enum LicenseScheme
        
        '''<remarks/>
        Charged
        
        '''<remarks/>
        Discounted
    End Enum
    
End Namespace
