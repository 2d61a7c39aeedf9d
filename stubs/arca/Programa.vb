' Stands in for ARCA's (formerly AFIP) web services WSAA LoginCms, WSFEv1 and WSMTXCA: an HTTP
' listener on 127.0.0.1 that answers their SOAP 1.1 calls. Usage: mono arca.exe PORT
' It dispatches on the operation element inside soap:Body; the path is only logged.
Module Programa
    ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private _cae As Long

    ''' <summary>A SOAP fault as ARCA raises it (faultcode in Axis' namespace, e.g. ns1:cms.bad).</summary>
    Class Falla
        Inherits Exception
        Public Codigo As String
        Sub New(codigo As String, mensaje As String)
            MyBase.New(mensaje)
            Me.Codigo = codigo
        End Sub
    End Class

    Sub Main(args As String())
        Dim puerto = If(args.Length > 0, args(0), "18080")
        Dim oyente As New HttpListener()
        oyente.Prefixes.Add("http://127.0.0.1:" & puerto & "/")
        oyente.Start()
        Console.WriteLine("ARCA stand-in listening on http://127.0.0.1:" & puerto & "/")
        Do
            Dim ctx = oyente.GetContext()
            Try
                Atender(ctx)
            Catch ex As Exception
                ' A caller that hung up before the answer was written.
                Console.WriteLine("{0:yyyy-MM-dd HH:mm:ss} {1} not answered: {2}", Date.Now, ctx.Request.Url.AbsolutePath, ex.Message)
            End Try
        Loop
    End Sub

    Sub Atender(ctx As HttpListenerContext)
        Dim op = "?", estado = 200, nota = ""
        Dim cuerpo As XElement = Nothing
        Try
            Dim pedido = XDocument.Load(ctx.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
            op = pedido.Name.LocalName
            If pedido.Name.Namespace = Wsaa.Ns AndAlso op = "loginCms" Then
                cuerpo = Wsaa.LoginCms(pedido)
            ElseIf pedido.Name.Namespace = Wsfev1.Ns Then
                cuerpo = Wsfev1.Atender(pedido)
            ElseIf pedido.Name.Namespace = Wsmtxca.Ns Then
                cuerpo = Wsmtxca.Atender(pedido)
            End If
            If cuerpo Is Nothing Then Throw New Falla("soap:Client", "Operación desconocida: " & pedido.Name.ToString())
            Dim res = cuerpo.Descendants().FirstOrDefault(Function(x) x.Name.LocalName.ToLower() = "resultado")
            Dim cod = cuerpo.Descendants().FirstOrDefault(Function(x) x.Name.LocalName = "Code" OrElse x.Name.LocalName = "codigo")
            nota = If(res Is Nothing, "", res.Value & " ") & If(cod Is Nothing, "", "código " & cod.Value)
        Catch ex As Exception
            Dim falla = TryCast(ex, Falla)
            Dim codigo = If(falla Is Nothing, "soap:Server", falla.Codigo)
            estado = 500
            nota = codigo & " " & ex.Message
            cuerpo = New XElement(Soap + "Fault",
                New XElement("faultcode", New XAttribute(XNamespace.Xmlns + "ns1", "http://xml.apache.org/axis/"), codigo),
                New XElement("faultstring", ex.Message), New XElement("detail"))
        End Try
        Console.WriteLine("{0:yyyy-MM-dd HH:mm:ss} {1} {2} -> {3} {4}", Date.Now, ctx.Request.Url.AbsolutePath, op, estado, nota)
        Dim sobre = New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap),
            New XElement(Soap + "Body", cuerpo))
        Dim bytes = New UTF8Encoding(False).GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & sobre.ToString(SaveOptions.DisableFormatting))
        ctx.Response.StatusCode = estado
        ctx.Response.ContentType = "text/xml; charset=utf-8"
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    ''' <summary>The child reached by a path of local names ("FeCAEReq/FeCabReq"), whatever its namespace; Nothing if absent.</summary>
    Function Hijo(e As XElement, ruta As String) As XElement
        For Each nombre In ruta.Split("/"c)
            If e Is Nothing Then Return Nothing
            e = e.Elements().FirstOrDefault(Function(x) x.Name.LocalName = nombre)
        Next
        Return e
    End Function

    Function Txt(e As XElement, ruta As String) As String
        Dim h = Hijo(e, ruta)
        Return If(h Is Nothing, "", h.Value.Trim())
    End Function

    Function Dec(e As XElement, ruta As String) As Decimal
        Dim s = Txt(e, ruta)
        Return If(s = "", 0D, Decimal.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture))
    End Function

    Function Num(e As XElement, ruta As String) As Long
        Return CLng(Dec(e, ruta))
    End Function

    ''' <summary>The children named item of the element at ruta (an ARCA array).</summary>
    Function Lista(e As XElement, ruta As String, item As String) As List(Of XElement)
        Dim h = Hijo(e, ruta)
        If h Is Nothing Then Return New List(Of XElement)
        Return h.Elements().Where(Function(x) x.Name.LocalName = item).ToList()
    End Function

    ''' <summary>A new 14-digit CAE: 7, the date as yyMMdd and a running number.</summary>
    Function NuevoCae() As String
        _cae += 1
        Return "7" & Date.Now.ToString("yyMMdd") & _cae.ToString("0000000")
    End Function
End Module
