' Stands in for ARCA's WSAA (LoginCms): verifies the signed loginTicketRequest, issues a token and
' sign for the certificate's CUIT and the service asked for, and checks them for the other services.
Module Wsaa
    Public ReadOnly Ns As XNamespace = "http://wsaa.view.sua.dvadac.desein.afip.gov"
    Private ReadOnly Tickets As New Dictionary(Of String, (Cuit As String, Servicio As String, Vence As DateTimeOffset))
    Private ReadOnly Azar As New RNGCryptoServiceProvider()
    Private _unico As Long

    Function LoginCms(pedido As XElement) As XElement
        Dim cms As New SignedCms()
        Try
            cms.Decode(Convert.FromBase64String(Txt(pedido, "in0")))
            ' CheckSignature(True) checks only the signature, while ARCA's WSAA also requires the
            ' signing certificate to be one that ARCA issued.
            cms.CheckSignature(True)
        Catch ex As Exception
            Throw New Falla("ns1:cms.bad", "No se ha podido verificar la firma del CMS: " & ex.Message)
        End Try
        Dim cert = cms.SignerInfos(0).Certificate
        Dim m = Regex.Match(cert.Subject, "CUIT\s*(\d{11})")
        If Not m.Success Then Throw New Falla("ns1:cms.cert.invalid", "El certificado no informa SERIALNUMBER=CUIT nnnnnnnnnnn: " & cert.Subject)

        Dim servicio As String, desde, hasta As DateTimeOffset
        Try
            Dim ltr = XElement.Parse(Encoding.UTF8.GetString(cms.ContentInfo.Content))
            If ltr.Name.LocalName <> "loginTicketRequest" OrElse Txt(ltr, "header/uniqueId") = "" Then Throw New FormatException()
            desde = DateTimeOffset.Parse(Txt(ltr, "header/generationTime"), CultureInfo.InvariantCulture)
            hasta = DateTimeOffset.Parse(Txt(ltr, "header/expirationTime"), CultureInfo.InvariantCulture)
            servicio = Txt(ltr, "service")
        Catch ex As Exception
            Throw New Falla("ns1:xml.bad", "No se ha podido interpretar el XML contra el SCHEMA (loginTicketRequest)")
        End Try
        Dim ahora = DateTimeOffset.Now
        If desde > ahora Then Throw New Falla("ns1:xml.generationTime.invalid", "El campo generationTime posee una fecha futura")
        If hasta <= ahora Then Throw New Falla("ns1:xml.expirationTime.invalid", "El campo expirationTime posee una fecha vencida")
        If servicio <> "wsfe" AndAlso servicio <> "wsmtxca" Then Throw New Falla("ns1:coe.notAuthorized", "Computador no autorizado a acceder al servicio " & servicio)

        ' A new ticket is issued on every call. ARCA's WSAA refuses a new ticket while one for the
        ' same service is still valid. Here the token and sign are random bytes rather than ARCA's
        ' signed data.
        Dim token = Aleatorio(96), sign = Aleatorio(48), vence = ahora.AddHours(12)
        Tickets(token & "|" & sign) = (m.Groups(1).Value, servicio, vence)
        _unico += 1
        Dim ltResp = New XElement("loginTicketResponse", New XAttribute("version", "1.0"),
            New XElement("header",
                New XElement("source", "CN=wsaa, O=ARCA, C=AR, SERIALNUMBER=CUIT 33693450239"),
                New XElement("destination", cert.Subject),
                New XElement("uniqueId", _unico),
                New XElement("generationTime", ahora.ToString("yyyy-MM-ddTHH:mm:ss.fffzzz")),
                New XElement("expirationTime", vence.ToString("yyyy-MM-ddTHH:mm:ss.fffzzz"))),
            New XElement("credentials", New XElement("token", token), New XElement("sign", sign)))
        Return New XElement(Ns + "loginCmsResponse",
            New XElement(Ns + "loginCmsReturn", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & vbLf & ltResp.ToString()))
    End Function

    ''' <summary>Checks token and sign against the tickets issued for servicio, and the CUIT they were issued to.
    ''' Codigo 0 when they hold; otherwise ARCA's 600/601 and its message.</summary>
    Function Validar(token As String, sign As String, cuit As String, servicio As String) As (Codigo As Integer, Mensaje As String)
        Dim t As (Cuit As String, Servicio As String, Vence As DateTimeOffset) = Nothing
        If Not Tickets.TryGetValue(token & "|" & sign, t) OrElse t.Servicio <> servicio Then
            Return (600, "ValidacionDeToken: No validaron las firmas digitales")
        End If
        If t.Vence <= DateTimeOffset.Now Then
            Return (600, "ValidacionDeToken: No validaron las fechas del token GenTime, ExpTime, NowUTC: ExpTime " & t.Vence.ToString("yyyy-MM-ddTHH:mm:sszzz"))
        End If
        If cuit.TrimStart("0"c) <> t.Cuit.TrimStart("0"c) Then
            Return (601, "CUIT representada no incluida en Token (" & cuit & ")")
        End If
        Return (0, "")
    End Function

    Private Function Aleatorio(n As Integer) As String
        Dim b(n - 1) As Byte
        Azar.GetBytes(b)
        Return Convert.ToBase64String(b)
    End Function
End Module
