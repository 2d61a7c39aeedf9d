Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' The WSAA login ticket (access ticket) of this process: one, in Instancia. Logging in again
''' replaces it, whatever service it was for; callers compare Service and ExpirationTime to
''' decide whether it can be reused.
''' </summary>
Public Class LoginTicket

    Public Shared ReadOnly Instancia As New LoginTicket

    Public Property UniqueId As UInt32
    Public Property GenerationTime As DateTime
    Public Property ExpirationTime As DateTime
    Public Property Service As String
    Public Property Sign As String
    Public Property Token As String

    Private Shared _ultimoUniqueId As UInt32 = 0

    ''' <summary>
    ''' Builds the loginTicketRequest for servicio, signs it as CMS with the certificate
    ''' (certificadoBytes when given, else the PKCS#12 file at rutaCertificado), sends it to
    ''' LoginCms at url and keeps the ticket of the answer in this object. Returns the
    ''' loginTicketResponse XML. A fault from WSAA throws (SoapException).
    ''' </summary>
    Public Function ObtenerLoginTicketResponse(servicio As String, url As String, rutaCertificado As String, password As SecureString,
                                               proxy As String, proxyUser As String, proxyPassword As String, verbose As Boolean,
                                               Optional certificadoBytes As Byte() = Nothing) As String
        ' uniqueId: seconds since 1970, and never the same twice in this process.
        Dim ahora As DateTimeOffset = DateTimeOffset.Now
        _ultimoUniqueId = Math.Max(_ultimoUniqueId + 1UI, CUInt(ahora.ToUnixTimeSeconds()))
        Dim pedido As New XElement("loginTicketRequest", New XAttribute("version", "1.0"),
                                   New XElement("header",
                                                New XElement("uniqueId", _ultimoUniqueId),
                                                New XElement("generationTime", ahora.AddMinutes(-10).ToString("yyyy-MM-ddTHH:mm:sszzz")),
                                                New XElement("expirationTime", ahora.AddMinutes(10).ToString("yyyy-MM-ddTHH:mm:sszzz"))),
                                   New XElement("service", servicio))
        If verbose Then Console.WriteLine("***Pedido de ticket: {0}", pedido)

        ' Attached CMS (the request travels inside the signature) with the signer's certificate.
        Dim cms As New SignedCms(New ContentInfo(Text.Encoding.UTF8.GetBytes(pedido.ToString(SaveOptions.DisableFormatting))))
        Dim firmante As New CmsSigner(CargarCertificado(rutaCertificado, password, certificadoBytes))
        firmante.IncludeOption = X509IncludeOption.EndCertOnly
        cms.ComputeSignature(firmante)

        Dim respuesta As String
        Using cliente As New wsaa.LoginCMSService()
            cliente.Url = url
            If Not String.IsNullOrEmpty(proxy) Then
                cliente.Proxy = New Net.WebProxy(proxy, True)
                If Not String.IsNullOrEmpty(proxyUser) Then cliente.Proxy.Credentials = New Net.NetworkCredential(proxyUser, proxyPassword)
            End If
            respuesta = cliente.loginCms(Convert.ToBase64String(cms.Encode()))
        End Using

        Dim ticket As XElement = XElement.Parse(respuesta)
        UniqueId = UInt32.Parse(ticket.Element("header").Element("uniqueId").Value)
        GenerationTime = DateTime.Parse(ticket.Element("header").Element("generationTime").Value)
        ExpirationTime = DateTime.Parse(ticket.Element("header").Element("expirationTime").Value)
        Service = servicio
        Sign = ticket.Element("credentials").Element("sign").Value
        Token = ticket.Element("credentials").Element("token").Value
        Return respuesta
    End Function

    ''' <summary>
    ''' A PKCS#12 without password may not open with the password given (empty for none), so a
    ''' failed open is retried without password.
    ''' </summary>
    Private Shared Function CargarCertificado(ruta As String, password As SecureString, bytes As Byte()) As X509Certificate2
        If bytes Is Nothing OrElse bytes.Length = 0 Then bytes = IO.File.ReadAllBytes(ruta)
        Try
            Return New X509Certificate2(bytes, password)
        Catch ex As CryptographicException
            Return New X509Certificate2(bytes, "")
        End Try
    End Function

End Class
