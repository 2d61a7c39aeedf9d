Option Strict Off
Option Explicit On

Imports System.Web.Services.Protocols

Namespace wsaa
    
    ''' <summary>
    ''' Proxy for ARCA's WSAA LoginCms service, document/literal wrapped. The request body is
    ''' loginCms with the child in0 (the signed CMS in base64); the answer is loginCmsResponse with
    ''' the child loginCmsReturn (the loginTicketResponse XML). All of them sit qualified in the
    ''' namespace http://wsaa.view.sua.dvadac.desein.afip.gov, and SOAPAction is empty. No URL
    ''' setting: the caller sets Url before calling. A fault from the service (for example a bad
    ''' CMS or an expired certificate) comes back as a SoapException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="LoginCmsSoapBinding", [Namespace]:="https://wsaahomo.afip.gov.ar/ws/services/LoginCms")>  _
    Public Class LoginCMSService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://wsaa.view.sua.dvadac.desein.afip.gov", ResponseNamespace:="http://wsaa.view.sua.dvadac.desein.afip.gov", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function loginCms(ByVal in0 As String) As <System.Xml.Serialization.XmlElementAttribute("loginCmsReturn")> String
            Dim results() As Object = Me.Invoke("loginCms", New Object() {in0})
            Return CType(results(0),String)
        End Function
    End Class
End Namespace
