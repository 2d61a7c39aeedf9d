' Requests a WSAA login ticket for a business service. Inicializar fills empty arguments with the
' class defaults, copies the key password into a read-only SecureString, and calls
' LoginTicket.Instancia.ObtenerLoginTicketResponse. In verbose mode it then prints the ticket,
' read back from that shared instance. Failures surface as an exception that wraps the original,
' so callers walking InnerException chains, such as ArcaDisponibilidad.PuedeSerCaidaArca, still
' reach the underlying SOAP or network error.
Imports System.Security.SecureString
Imports System.Security
Imports System

Public Class ClsWsAA

    ''' <summary>
    ''' Used only when the caller passes an empty WSDL URL; production callers supply their own
    ''' address.
    ''' </summary>
    Const DEFAULT_URLWSAAWSDL As String = "https://wsaahomo.afip.gov.ar/ws/services/LoginCms?WSDL"
    Const DEFAULT_SERVICIO As String = "wsfe"
    Const DEFAULT_CERTSIGNER As String = ""
    Const DEFAULT_PROXY As String = Nothing
    Const DEFAULT_PROXY_USER As String = Nothing
    Const DEFAULT_PROXY_PASSWORD As String = ""
    Const DEFAULT_VERBOSE As Boolean = True

#Region "Atributos"

    'Primitives
    Private _Sign As String
    Private _Token As String


#End Region

#Region "Propiedades"

    'Primitives Properties
    Public Property Sign As String
        Get
            Return Me._Sign
        End Get
        Set(ByVal value As String)
            Me._Sign = value
        End Set
    End Property

    Public Property Token As String
        Get
            Return Me._Token
        End Get
        Set(ByVal value As String)
            Me._Token = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Each string argument must be non-Nothing, since its Length is read before any default
    ''' applies; an empty string picks the matching DEFAULT_ constant. Success returns True, and
    ''' failure throws, so the Boolean never reports a failure.
    ''' </summary>
    Public Function Inicializar(strUrlWsaaWsdl As String, strIdServicioNegocio As String, strRutaCertSigner As String, strPassword As String, strProxy As String, strProxyUser As String, strProxyPassword As String, blnVerboseMode As String, Optional rawArchCertByte() As Byte = Nothing) As Boolean

        If strUrlWsaaWsdl.Length = 0 Then
            strUrlWsaaWsdl = DEFAULT_URLWSAAWSDL
        End If
        If strIdServicioNegocio.Length = 0 Then
            strIdServicioNegocio = DEFAULT_SERVICIO
        End If
        If strRutaCertSigner.Length = 0 Then
            strRutaCertSigner = DEFAULT_CERTSIGNER
        End If
        Dim strPasswordSecureString As System.Security.SecureString = New System.Security.SecureString()
        If strProxy.Length = 0 Then
            strProxy = DEFAULT_PROXY
        End If
        If strProxyUser.Length = 0 Then
            strProxyUser = DEFAULT_PROXY_USER
        End If
        If strProxyPassword.Length = 0 Then
            strProxyPassword = DEFAULT_PROXY_PASSWORD
        End If
        If blnVerboseMode.Length = 0 Then
            blnVerboseMode = DEFAULT_VERBOSE
        End If

        ' The password is copied character by character and sealed with MakeReadOnly before the
        ' ticket request receives it.
        For Each caracter As Char In strPassword
            strPasswordSecureString.AppendChar(caracter)
        Next
        strPasswordSecureString.MakeReadOnly()

        Try
            ' Muestro parámetros de invocación
            If blnVerboseMode Then
                Console.WriteLine("***Servicio a acceder: {0}", strIdServicioNegocio)
                Console.WriteLine("***URL del WSAA: {0}", strUrlWsaaWsdl)
                Console.WriteLine("***Ruta del certificado: {0}", strRutaCertSigner)
                Console.WriteLine("***Modo verbose: {0}", blnVerboseMode)
            End If

            ' Invoco al WSAA para obtener el Login Ticket 
            If blnVerboseMode Then
                Console.WriteLine("***Accediendo a {0}", strUrlWsaaWsdl)
            End If

            ' Results land on the shared LoginTicket.Instancia, which the verbose block below
            ' reads; nothing is returned from this call.
            LoginTicket.Instancia.ObtenerLoginTicketResponse(strIdServicioNegocio, strUrlWsaaWsdl, strRutaCertSigner, strPasswordSecureString, strProxy, strProxyUser, strProxyPassword, blnVerboseMode, rawArchCertByte)

            ' Imprimo el Login Ticket recibido
            If blnVerboseMode Then
                Console.WriteLine("***CONTENIDO DEL TICKET RESPUESTA:")
                ' Only the presence of Token and Sign is printed, as (oculto), never their values.
                Console.WriteLine("   Token: {0}", If(String.IsNullOrEmpty(LoginTicket.Instancia.Token), "", "(oculto)"))
                Console.WriteLine("   Sign: {0}", If(String.IsNullOrEmpty(LoginTicket.Instancia.Sign), "", "(oculto)"))
                Console.WriteLine("   GenerationTime: {0}", CStr(LoginTicket.Instancia.GenerationTime))
                Console.WriteLine("   ExpirationTime: {0}", CStr(LoginTicket.Instancia.ExpirationTime))
                Console.WriteLine("   Service: {0}", LoginTicket.Instancia.Service)
                Console.WriteLine("   UniqueID: {0}", CStr(LoginTicket.Instancia.UniqueId))

            End If


        Catch excepcionAlInvocarWsaa As System.Exception

            ' Keeps the original message and nests the original exception as InnerException.
            Throw New Exception(excepcionAlInvocarWsaa.Message, excepcionAlInvocarWsaa)

        End Try

        Return True
    End Function

End Class
