Imports System.IO
Imports modEntities
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json

''' <summary>
''' The e-invoicing jobs through ClsFiscal and ClsWsfev1, against MariaDB and the
''' ARCA stand-in. Each test has its own point of sale (1-19), so the numbers it expects are its own.
''' </summary>
Public Class EFacturaTests

    ''' <summary>A ClsFiscal connected, as the sales program does, to an "E" point of sale.</summary>
    Private Shared Function Conectar(pv As pto_vta) As ClsFiscal
        ' Only urlWsa is set before ControlarSiTieneFiscal. When that check fails, the assert
        ' shows the electronic module's Errmensaje as its failure text, so a broken setup reports
        ' ARCA's own reason instead of a bare False.
        Dim fiscal As New ClsFiscal
        fiscal.oFiscalElectronica.urlWsa = Datos.UrlWsaa
        Assert.True(fiscal.ControlarSiTieneFiscal(pv.PtoVtaFiscal), fiscal.oFiscalElectronica.Errmensaje)
        Return fiscal
    End Function

    Private Shared Function ConsumidorFinal() As cliente
        Return Datos.Cliente("CONSUMIDOR FINAL", "30111222")
    End Function

    <Theory>
    <InlineData("empresa")>
    <InlineData("pto_vta")>
    <InlineData("archivo")>
    Public Sub J1_Inicializar_ConCertificado_IniciaSesionYReusaElTicket(origen As String)
        Dim pv = Datos.PtoVta(1, "E")
        ' For "empresa" and "pto_vta", the certificate bytes go into a new certificado row and the
        ' company's CERTIFICADO setting is cleared. The login can then only come from the row id
        ' set on the company or on the point of sale. For "archivo" nothing is inserted and the
        ' setting is left as the session has it.
        If origen <> "archivo" Then
            ' The value Ejecutar returns is taken as the new row's id.
            Dim id = CInt(Datos.Ejecutar("INSERT INTO certificado (archivo) VALUES (@p0)", File.ReadAllBytes(Datos.RutaCertificado)))
            ClsVariablesSesion.Instancia.Empresa.setAdicional("CERTIFICADO", "")
            If origen = "empresa" Then ClsVariablesSesion.Instancia.Empresa.certificado_id = id Else pv.certificado_id = id
        End If
        ' Whatever ticket an earlier test left is made to expire, so this certificate logs in.
        Dim anterior = LoginTicket.Instancia.Token
        ' Setting the expiry one minute in the past is enough for Inicializar to treat the shared
        ' ticket as expired. The old token is read first so the new one can be told apart from it.
        LoginTicket.Instancia.ExpirationTime = Date.Now.AddMinutes(-1)

        Dim ws As New ClsWsfev1 With {.urlWsa = Datos.UrlWsaa}
        ws.Inicializar(pv)
        Dim token = LoginTicket.Instancia.Token
        Assert.False(String.IsNullOrEmpty(token))
        ' A fresh login must yield a token different from the one the shared LoginTicket held
        ' before.
        Assert.NotEqual(anterior, token)

        ' A second Inicializar takes the kept ticket: no new login, same token, and ARCA accepts it.
        Dim otro As New ClsWsfev1 With {.urlWsa = Datos.UrlWsaa}
        otro.Inicializar(pv)
        ' The second client's own auth and the shared ticket hold the same token, which shows no
        ' second login replaced it.
        Assert.Equal(token, otro._objFeAuth.Token)
        Assert.Equal(token, LoginTicket.Instancia.Token)
        ' Asking for the last authorized number is a real call to the service, so a null
        ' ErrorUltimoAutorizado means the reused token was accepted.
        otro.UltimoAutorizado(pv, "VENTA", "B")
        Assert.Null(otro.ErrorUltimoAutorizado)
    End Sub

    <Fact>
    Public Sub J1_Inicializar_SinCertificado_PideConfigurarlo()
        Dim pv = Datos.PtoVta(1, "E")
        ' With the company setting empty and the point of sale carrying no certificado_id,
        ' Inicializar has no certificate source and throws.
        ClsVariablesSesion.Instancia.Empresa.setAdicional("CERTIFICADO", "")
        Dim ws As New ClsWsfev1 With {.urlWsa = Datos.UrlWsaa}
        Dim ex = Assert.Throws(Of Exception)(Sub() ws.Inicializar(pv))
        Assert.Equal("Falta configurar el CERTIFICADO en la empresa o punto de venta.", ex.Message)
    End Sub

    <Fact>
    Public Sub J2_UltimoAutorizadoYConsultarArca_DanElProximoNumero()
        Dim pv = Datos.PtoVta(2, "E")
        Dim fiscal = Conectar(pv)
        ' ConsultarArca returns the next number to use, padded to 8 digits, while UltimoAutorizado
        ' returns the last one as an integer. On a point of sale with nothing authorized they give
        ' "00000001" and 0.
        Dim res = fiscal.ConsultarArca(pv, New factura With {.tipo_factura = "VENTA"}, "B")
        Assert.True(res.Ok, res.Msg)
        Assert.Equal("00000001", res.Nro)
        Assert.Equal(0, fiscal.oFiscalElectronica.UltimoAutorizado(pv, "VENTA", "B"))

        ' 121 at 21 % is net 100 plus IVA 21.
        Dim f = Datos.Factura(pv, ConsumidorFinal(), "B", "VENTA", Datos.Linea("YERBA", 121, 1, 21))
        ' The returned number joins the point of sale padded to 4 digits and the voucher number
        ' padded to 8.
        Assert.Equal("0002-00000001", fiscal.FacturaFiscal(f))
        ' After one authorization both views move by one: the next is "00000002", the last is 1,
        ' and getUltimoNroFactura on the saved invoice also reads 1.
        Assert.Equal("00000002", fiscal.ConsultarArca(pv, New factura With {.tipo_factura = "VENTA"}, "B").Nro)
        Assert.Equal(1, fiscal.oFiscalElectronica.UltimoAutorizado(pv, "VENTA", "B"))
        Assert.Equal(1, fiscal.getUltimoNroFactura(f))
    End Sub

    <Fact>
    Public Sub J2_ConsultarArca_EmpresaConOtroCuitQueElCertificado_DaElErrorDeArca()
        Dim pv = Datos.PtoVta(2, "E")
        ' This CUIT differs from the one the certificate logs in for. ARCA's error 601 echoes it
        ' with the dashes stripped, so 30-71234567-1 becomes 30712345671.
        ClsVariablesSesion.Instancia.Empresa.cuit = "30-71234567-1"
        Dim fiscal As New ClsFiscal
        fiscal.oFiscalElectronica.urlWsa = Datos.UrlWsaa
        ' Conectar is not used here: the expected outcome is a failed result carrying the
        ' service's error text, not a failed assert or an exception.
        Dim res = fiscal.ConsultarArca(pv, New factura With {.tipo_factura = "VENTA"}, "B")
        Assert.False(res.Ok)
        Assert.Equal("Arca respondió con errores: 601 - CUIT representada no incluida en Token (30712345671)", res.Msg)
    End Sub

    <Theory>
    <InlineData(3, "A", 1, 3)>
    <InlineData(13, "M", 51, 53)>
    Public Sub J3_FacturaFiscal_AutorizaFacturaBFacturaAOMYSuNotaDeCredito(nro As Integer, letra As String, codigo As Integer, codigoNc As Integer)
        Dim pv = Datos.PtoVta(nro, "E")
        Dim fiscal = Conectar(pv)
        ' For nro 3 and n 1 this gives "0003-00000001".
        Dim numero = Function(n As Integer) $"{nro:0000}-{n:00000000}"
        Dim fb = Datos.Factura(pv, ConsumidorFinal(), "B", "VENTA",
                               Datos.Linea("YERBA", 121, 2, 21, 24.2D), Datos.Linea("PAN", 110.5D, 1, 10.5D))
        ' Each voucher class keeps its own counter, so the B invoice, the A or M invoice and its
        ' credit note all take number 1.
        Assert.Equal(numero(1), fiscal.FacturaFiscal(fb))
        Dim ri = Datos.Cliente("RESPONSABLE INSCRIPTO", "30-71234567-1", 1)
        Dim fa = Datos.Factura(pv, ri, letra, "VENTA", Datos.Linea("ACEITE", 242, 1, 21))
        Assert.Equal(numero(1), fiscal.FacturaFiscal(fa))
        Dim nc = Datos.Factura(pv, ri, letra, "NOTA DE CREDITO", Datos.Linea("ACEITE", -242, 1, 21))
        ' Linking the credit line to the invoice line produces the single CbtesAsoc entry checked
        ' below. That entry carries the invoice's type code, its point of sale and number 1.
        nc.lst_FacturaLinea(0).CredDeb.Factura_linea = fa.lst_FacturaLinea(0)
        Assert.Equal(numero(1), fiscal.FacturaFiscal(nc))

        For Each f In {fb, fa, nc}
            Dim g = Datos.Guardada(f.id)
            Assert.Equal(f.nro_factura, g.nro_factura)
            ' The stored response is the service reply as JSON, and the CAE and expiry saved as
            ' adicionales must match its first detail.
            Dim respuesta = JsonConvert.DeserializeObject(Of wsfev1.FECAEResponse)(g.fe_response).FeDetResp(0)
            Assert.NotEmpty(g.getAdicional("fe_cae"))
            Assert.Equal({respuesta.CAE, respuesta.CAEFchVto}, {g.getAdicional("fe_cae"), g.getAdicional("fe_cae_vto")})
            Assert.Equal(CStr(nro), g.getAdicional("fe_pto_vta"))
            Assert.Equal("1", g.getAdicional("fe_nro_factura"))
            ' fe_fecha_proceso begins with the processing day as yyyyMMdd, so only that prefix is
            ' compared.
            Assert.StartsWith(Date.Today.ToString("yyyyMMdd"), g.getAdicional("fe_fecha_proceso"))
        Next
        ' The B invoice maps to code 6. The A and M vouchers take the codes from the InlineData
        ' rows: 1 and 3 for A, 51 and 53 for M.
        Assert.Equal({"6", CStr(codigo), CStr(codigoNc)}, {fb, fa, nc}.Select(Function(f) Datos.Guardada(f.id).getAdicional("fe_codigo_comprobante")))
        ' This reads what was sent for the credit note, not what came back.
        Dim det = JsonConvert.DeserializeObject(Of wsfev1.FECAERequest)(Datos.Guardada(nc.id).fe_request).FeDetReq(0)
        Assert.Equal({CLng(codigo), CLng(nro), 1L}, {CLng(det.CbtesAsoc.Single().Tipo), CLng(det.CbtesAsoc.Single().PtoVta), det.CbtesAsoc.Single().Nro})
        ' The credit note is stored negative and sent positive.
        Assert.Equal({200.0, 42.0, 242.0}, {det.ImpNeto, det.ImpIVA, det.ImpTotal})

        ' The same ClsFiscal goes on with an invoice after the credit note: its totals are sent positive.
        Assert.Equal(numero(2), fiscal.FacturaFiscal(Datos.Factura(pv, ConsumidorFinal(), "B", "VENTA", Datos.Linea("PAN", 110.5D, 1, 10.5D))))
    End Sub

    <Theory>
    <InlineData("A", "", 0, 0, "tiene el código 5, que ARCA no admite en un comprobante clase A")>
    <InlineData("B", "CONSUMIDOR FINAL", -10, 0, "Para concepto igual a 1, la fecha de emisión del comprobante puede ser hasta 5 días")>
    <InlineData("B", "CONSUMIDOR FINAL", 0, -55.25, "La suma de los campos <BaseImp> en <AlicIva> debe ser igual al valor ingresado en <ImpNeto>.")>
    Public Sub J3_FacturaFiscal_ComprobanteQueArcaRechazaria_SeRechazaAntesDeEnviar(tipo As String, iva As String, dias As Integer, devolucion As Double, mensaje As String)
        ' A receptor with no IVA condition (afip_id 0, no text) goes as consumidor final (5), which
        ' ARCA does not take on a class A voucher; a date out of range; a return line whose rate has no base.
        Dim pv = Datos.PtoVta(6, "E")
        Dim fiscal = Conectar(pv)
        ' The Where drops the return line when devolucion is 0, so the first two rows send only
        ' the YERBA line and the third adds -55.25 at 10.5 %.
        Dim lineas = {Datos.Linea("YERBA", 121, 1, 21), Datos.Linea("DEVOLUCION", CDec(devolucion), 1, 10.5D)}
        Dim f = Datos.Factura(pv, Datos.Cliente(iva, "30111222"), tipo, "VENTA", lineas.Where(Function(l) l.precio <> 0).ToArray())
        ' A dias of -10 puts the emission date ten days back, beyond the five days the service
        ' allows for concepto 1.
        f.fecha = Date.Today.AddDays(dias)
        ' An empty string is how FacturaFiscal reports a refusal, and the reason is then read from
        ' Errmensaje.
        Assert.Equal("", fiscal.FacturaFiscal(f))
        Assert.Contains(mensaje, fiscal.oFiscalElectronica.Errmensaje)
        ' The last authorized number on point of sale 6 stays 0, so none of the three rows got a
        ' voucher authorized.
        Assert.Equal(0, fiscal.oFiscalElectronica.UltimoAutorizado(pv, "VENTA", tipo))
    End Sub

    <Fact>
    Public Sub J3_FacturaFiscal_NotaDeCreditoSinFacturaAsociada_ArcaLaRechazaYQuedanLosXml()
        Dim pv = Datos.PtoVta(7, "E")
        Dim fiscal = Conectar(pv)
        Dim nc = Datos.Factura(pv, ConsumidorFinal(), "B", "NOTA DE CREDITO", Datos.Linea("YERBA", -121, 1, 21))
        ' The files are named after the number the voucher would have had, "0007-00000001 - "
        ' followed by the request or response file name, and are placed on the current user's
        ' Desktop.
        Dim archivos = {"wsfe_FERequest.xml", "wsfe_FEResponse.xml"}.Select(Function(n) Path.Combine(My.Computer.FileSystem.SpecialDirectories.Desktop, "0007-00000001 - " & n)).ToArray()
        ' Deleting first means the reads below only pass on files written by this call.
        For Each a In archivos
            File.Delete(a)
        Next
        Assert.Equal("", fiscal.FacturaFiscal(nc))
        Assert.Equal("Error en el comprobante, se generaron archivos de los errores en el Escritorio.", fiscal.oFiscalElectronica.Errmensaje)
        ' J15 shows, through GetLetraTipoComprobante and GetTipoFactura, that code 8 is the B
        ' credit note.
        Assert.Contains("<CbteTipo>8</CbteTipo>", File.ReadAllText(archivos(0)))
        Assert.Contains("<Code>10040</Code>", File.ReadAllText(archivos(1)))
        ' When the service rejects the voucher, no CAE is stored on the saved factura.
        Assert.Equal("", Datos.Guardada(nc.id).getAdicional("fe_cae"))
    End Sub

    <Theory>
    <InlineData("A", 9, 201)>
    <InlineData("C", 12, 211)>
    Public Sub J3_FacturaFiscal_FacturaDeCreditoMiPyme_LlevaOpcionalesYVencimiento(letra As String, nro As Integer, codigo As Integer)
        Dim pv = Datos.PtoVta(nro, "E")
        Dim fiscal = Conectar(pv)
        Dim cli = Datos.Cliente("RESPONSABLE INSCRIPTO", "30-71234567-1", 1)
        ' The CARACT_AFIP_FCE adicional is what marks the client as enrolled for FCE.
        cli.setAdicional("CARACT_AFIP_FCE", "SI")
        ' Above the FCE minimum (100000) to an enrolled client: a Factura de Crédito Electrónica.
        Dim f = Datos.Factura(pv, cli, letra, "VENTA", Datos.Linea("TORNO", 242000, 1, 21))
        ' Refused while the branch has no CBU, then sent again once it has one.
        Assert.Equal("", fiscal.FacturaFiscal(f))
        Assert.Contains("Es necesario indicar el CBU", fiscal.oFiscalElectronica.Errmensaje)
        Dim sucursal = ClsVariablesSesion.Instancia.Sucursal.Entidad
        ' The session branch gets an entidad row so the CBU can be tied to its id. The second
        ' FacturaFiscal call on the same invoice then finds that CBU.
        sucursal.id = CInt(Datos.Ejecutar("INSERT INTO entidad (apellido) VALUES ('CASA CENTRAL')"))
        Datos.Ejecutar("INSERT INTO entidad_cuenta (entidad_id, cbu) VALUES (@p0, '0110599520000001234567')", sucursal.id)
        ' The refused first attempt took no number, so the retry still gets 00000001.
        Assert.Equal(nro.ToString("0000") & "-00000001", fiscal.FacturaFiscal(f))
        ' FacturaFiscal rewrites the invoice's tipo to "C" plus its letter, giving "CA" or "CC".
        ' GetLetraTipoComprobante maps the code back to the plain letter.
        Assert.Equal("C" & letra, f.tipo)
        Dim g = Datos.Guardada(f.id)
        Assert.Equal(CStr(codigo), g.getAdicional("fe_codigo_comprobante"))
        Assert.Equal(letra, FeTablas.GetLetraTipoComprobante(f, codigo))
        Dim det = JsonConvert.DeserializeObject(Of wsfev1.FECAERequest)(g.fe_request).FeDetReq(0)
        ' The payment due date is sent as today plus 30 days, formatted yyyyMMdd.
        Assert.Equal(Date.Today.AddDays(30).ToString("yyyyMMdd"), det.FchVtoPago)
        ' Opcional 23 carries the invoice's own id, 2101 the branch CBU inserted above, 2102 the
        ' value MODFISCAL-PRUEBA, and 27 the SCA value that FeTablas gives for FCE TRANSMISION.
        Assert.Equal({"23=" & f.id, "2101=0110599520000001234567", "2102=MODFISCAL-PRUEBA", "27=SCA"}, det.Opcionales.Select(Function(o) o.Id & "=" & o.Valor))
        ' Class C carries no IVA breakdown: the whole total is its net.
        Assert.Equal(If(letra = "C", {242000.0, 0.0}, {200000.0, 42000.0}), {det.ImpNeto, det.ImpIVA})
        ' Class C sends no Iva array at all, rather than an empty one.
        Assert.Equal(letra = "C", det.Iva Is Nothing)
    End Sub

    <Theory>
    <InlineData(10, "B", True, False)>
    <InlineData(11, "B", False, True)>
    <InlineData(14, "B", True, True)>
    <InlineData(15, "C", False, True)>
    Public Sub J3_FacturaFiscal_SuntuarioOPercepcionIIBB_VanEnTributos(nro As Integer, letra As String, suntuario As Boolean, percepcion As Boolean)
        Dim pv = Datos.PtoVta(nro, "E")
        Dim fiscal = Conectar(pv)
        ' 121 is net 100 + IVA 21; impuestos internos (suntuario 8 %) add 8.
        Dim l = Datos.Linea("VINO", If(suntuario, 129, 121), 1, 21)
        ' A suntuario of 8 on the line is what makes it go out as tributo 4, with amount 8 and
        ' rate 0.
        If suntuario Then l.suntuario = 8
        Dim f = Datos.Factura(pv, ConsumidorFinal(), letra, "VENTA", l)
        If percepcion Then
            ' A 6 % IIBB perception, collected as an agent.
            Dim p As New factura_impuesto With {.importe = 7.26D, .Impuesto = New impuesto With {.nombre = "IIBB SANTA FE"}}
            p.setAdicional("PORCENTAJE", "6")
            f.lst_FacturaImpuesto.Add(p)
            ' ON DUPLICATE KEY UPDATE lets the insert succeed whether or not the parameter row
            ' already exists, and turns it on either way.
            Datos.Ejecutar("INSERT INTO parametro (nombre, valor, descripcion) VALUES ('ES AGENTE DE PERCEPCION', 'SI', '') ON DUPLICATE KEY UPDATE valor = 'SI'")
        End If
        ' The Finally switches the parameter back even when the assert fails, so later tests do
        ' not send a perception.
        Try
            Assert.Equal(pv.nro.ToString("0000") & "-00000001", fiscal.FacturaFiscal(f))
        Finally
            Datos.Ejecutar("UPDATE parametro SET valor = 'NO' WHERE nombre = 'ES AGENTE DE PERCEPCION'")
        End Try
        Dim det = JsonConvert.DeserializeObject(Of wsfev1.FECAERequest)(Datos.Guardada(f.id).fe_request).FeDetReq(0)
        ' Each tributo is formatted as id, amount and rate with up to two decimals. Empty
        ' expectations are filtered out, so a row with only one tax expects exactly one tributo.
        Assert.Equal({If(suntuario, "4 8 0", ""), If(percepcion, "7 7.26 6", "")}.Where(Function(t) t <> ""), det.Tributos.Select(Function(t) $"{t.Id} {t.Importe:0.##} {t.Alic:0.##}"))
        ' Class C carries no IVA: its net is the total less the tributos, to the cent.
        Dim total = 121.0 + If(suntuario, 8, 0) + If(percepcion, 7.26, 0)
        ' With both taxes the total is 121 + 8 + 7.26 = 136.26. Class B still sends net 100 and
        ' IVA 21 whatever the tributos add.
        Assert.Equal(If(letra = "C", {121.0, 0.0, total}, {100.0, 21.0, total}), {det.ImpNeto, det.ImpIVA, det.ImpTotal})
    End Sub

    <Fact>
    Public Sub J3_ActuallizarFacturaConDatosFE_GuardaLosDatosEnLaFacturaDada()
        Dim pv = Datos.PtoVta(8, "E")
        Dim f = Datos.Factura(pv, ConsumidorFinal(), "B", "VENTA", Datos.Linea("YERBA", 121, 1, 21))
        f.nro_factura = "0008-00000042"
        ' This ClsWsfev1 is never initialised nor given a URL, because
        ' ActuallizarFacturaConDatosFE only writes the values it is given to the saved factura.
        Dim ws As New ClsWsfev1
        ws.ActuallizarFacturaConDatosFE(f, "{""pedido"":1}", "{""respuesta"":1}", "71234567890123", "20260110", "8", "42", "20260101120000", "6")
        Dim g = Datos.Guardada(f.id)
        ' The number, request and response go into their own columns. The other six values go into
        ' adicionales under the keys listed below.
        Assert.Equal({"0008-00000042", "{""pedido"":1}", "{""respuesta"":1}"}, {g.nro_factura, g.fe_request, g.fe_response})
        Assert.Equal({"71234567890123", "20260110", "8", "42", "20260101120000", "6"},
                     {"fe_cae", "fe_cae_vto", "fe_pto_vta", "fe_nro_factura", "fe_fecha_proceso", "fe_codigo_comprobante"}.Select(Function(k) g.getAdicional(k)))
    End Sub

    <Fact>
    Public Sub J4_ConsultarComprobantes_DevuelveElComprobanteOtorgado()
        Dim pv = Datos.PtoVta(4, "E")
        ' The entity and client rows carry the same CUIT as the invoice's client, so a name can be
        ' found for the voucher by its document.
        Dim entidadId = Datos.Ejecutar("INSERT INTO entidad (apellido, nombre, tipo_documento, cuil, iva) VALUES ('LOPEZ', 'MARTA', 'CUIT', '27-28033514-8', 'RESPONSABLE INSCRIPTO')")
        Datos.Ejecutar("INSERT INTO cliente (entidad_id) VALUES (@p0)", entidadId)
        Dim fiscal = Conectar(pv)
        Dim f = Datos.Factura(pv, Datos.Cliente("RESPONSABLE INSCRIPTO", "27-28033514-8", 1), "A", "VENTA", Datos.Linea("ACEITE", 242, 1, 21))
        Assert.Equal("0004-00000001", fiscal.FacturaFiscal(f))

        ' This asks for voucher type 1, number 1, on this point of sale.
        Dim resp = fiscal.oFiscalElectronica.ConsultarComprobantes(pv, "1", 1)
        Assert.Null(resp.Errors)
        ' ResultGet is turned into JSON and back so it can be read as FECompConsResponse with its
        ' v_ display fields.
        Dim cbte = JsonConvert.DeserializeObject(Of FECompConsResponse)(JsonConvert.SerializeObject(resp.ResultGet))
        ' The date is compared with CStr of today, so its format follows the current culture.
        Assert.Equal(CStr(Date.Today), cbte.v_CbteFch)
        Assert.Equal("00000001", cbte.v_CbteDesde)
        Assert.Equal("0004-00000001", cbte.v_CbteNroConPtoVta)
        Assert.Equal(Datos.Guardada(f.id).getAdicional("fe_cae"), cbte.CodAutorizacion)
        ' 242 is the gross total: net 200 plus IVA 42.
        Assert.Equal(242D, cbte.ImpTotal)
        ' No factura loaded: the client is looked up by the voucher's document.
        Assert.Equal("LOPEZ MARTA", cbte.v_Cliente)
    End Sub

    <Fact>
    Public Sub J5_FacturaElectronica_LeeLaFacturaGuardada()
        Dim pv = Datos.PtoVta(5, "E")
        Dim fiscal = Conectar(pv)
        ' The lines work out as follows. 2 x 121 less 24.20 is 217.80, which at 21 % is net 180
        ' and IVA 37.80. Adding 110.50 (net 100, IVA 10.50) gives a total of 328.30, net 280 and
        ' IVA 48.30. No line is at 27 %, so that rate totals 0.
        Dim f = Datos.Factura(pv, ConsumidorFinal(), "B", "VENTA",
                              Datos.Linea("YERBA", 121, 2, 21, 24.2D), Datos.Linea("PAN", 110.5D, 1, 10.5D))
        Assert.Equal("0005-00000001", fiscal.FacturaFiscal(f))

        Dim g = Datos.Guardada(f.id)
        ' factura_electronica is built from the saved row, so it reads what FacturaFiscal stored,
        ' not the invoice in memory.
        Dim fe As New factura_electronica(g)
        Assert.Equal(g.getAdicional("fe_cae"), fe.fe_CAE)
        ' The CAE expiry is stored as yyyyMMdd text and exposed as a Date.
        Assert.Equal(Date.ParseExact(g.getAdicional("fe_cae_vto"), "yyyyMMdd", Nothing), fe.fe_CAEVto)
        Assert.Equal(Date.Today, fe.fe_FechaCbte)
        Assert.Equal({"0005", "00000001", "6"}, {fe.fe_NumeroPuntoVenta, fe.fe_NumeroComprobante, fe.fe_CodigoTipoComprobante})
        ' 2 x 121 less 24.20 at 21 % (net 180) and 110.50 at 10.5 % (net 100).
        Assert.Equal({328.3D, 280D, 48.3D, 37.8D, 10.5D, 0D}, {fe.fe_ImporteTotal, fe.fe_TotalSinIVA, fe.fe_TotalIva, fe.fe_TotalIva(21), fe.fe_TotalIva(10.5D), fe.fe_TotalIva(27)})
        ' A plain B sale carries no payment due date, unlike the FCE vouchers above.
        Assert.False(fe.fe_TieneFchVtoPago)
        ' ARCA's worked example of the module-10 check digit.
        Assert.Equal(5, fe.GenerarCodigoVerificador("01234567890"))
    End Sub

    <Fact>
    Public Sub J7_ArcaDisponibilidad_MensajeSegunLaCausa()
        Datos.AbrirSesion()
        ' PrecalentarArca asks FEDummy once, in the background.
        Dim dummies = Function() File.ReadAllLines("/tmp/arca-stub.log").Count(Function(l) l.Contains("FEDummy"))
        ' Counting FEDummy lines in the service log before and after tells the background call
        ' apart from earlier ones.
        Dim antes = dummies()
        ClsFiscal.PrecalentarArca()
        ' PrecalentarArca returns at once, so the test polls every 100 ms for up to 20 seconds.
        ' Exactly one more line then shows it asked once.
        Dim hasta = Date.Now.AddSeconds(20)
        Do While dummies() = antes AndAlso Date.Now < hasta
            Threading.Thread.Sleep(100)
        Loop
        Assert.Equal(antes + 1, dummies())

        Assert.False(ArcaDisponibilidad.ArcaNoDisponible())
        ' An ArcaErrorInternoException as the inner exception turns into the standard unavailable
        ' message, while an exception without one keeps its own message.
        Assert.Equal(ArcaDisponibilidad.MENSAJE_ARCA_NO_DISPONIBLE,
                     ArcaDisponibilidad.MensajeSegunCausa(New Exception("FECAESolicitar", New ArcaErrorInternoException("500 - Error interno de aplicación"))))
        Assert.Equal("Sin papel", ArcaDisponibilidad.MensajeSegunCausa(New Exception("Sin papel")))
        ' A SOAP fault from WSAA while ARCA is up: the fault's own message.
        Dim ws As New ClsWsfev1
        ' This overload takes the WSAA URL, a service name and the certificate path directly. For
        ' an unknown service it returns False and keeps the fault text in Errmensaje.
        Assert.False(ws.Inicializar(Datos.UrlWsaa, "wsnoexiste", Datos.RutaCertificado, "", "", "", "", "0"))
        Assert.Equal("Computador no autorizado a acceder al servicio wsnoexiste", ws.Errmensaje)
    End Sub

    <Fact>
    Public Sub J15_FeTablas_BuscaLosCodigosDeArca()
        Datos.AbrirSesion()
        ' Rate 21 maps to code 5 by number, and "27" maps to 6 by its text.
        Assert.Equal({5, 6}, {FeTablas.GetAlicuotaIva(21), FeTablas.GetAlicuotaIvaByValor("27")})
        Assert.Equal(3, FeTablas.GetCodigoTipoComprobante("NOTA DE CREDITO", "A"))
        ' Code 8 maps back to letter B and to operation NOTA DE CREDITO.
        Assert.Equal({"B", "NOTA DE CREDITO"}, {FeTablas.GetLetraTipoComprobante(8), FeTablas.GetTipoFactura(8)})
        Dim fa As New factura With {.tipo = "A", .tipo_factura = "VENTA", .Cliente = Datos.Cliente("RESPONSABLE INSCRIPTO", "30-71234567-1", 1)}
        Assert.Equal({"A", "FACTURA"}, {FeTablas.GetLetraTipoComprobante(fa, 1), FeTablas.GetOperacionTipoComprobante(fa, 1)})
        ' An FCE credit note has tipo "CA"; with code 203 the lookups still give letter A and NOTA
        ' DE CREDITO.
        Dim fce As New factura With {.tipo = "CA", .tipo_factura = "NOTA DE CREDITO"}
        fce.setAdicional("fe_codigo_comprobante", "203")
        Assert.Equal({"A", "NOTA DE CREDITO"}, {FeTablas.GetLetraTipoComprobante(fce, 203), FeTablas.GetOperacionTipoComprobante(fce, 203)})
        Dim fb As New factura With {.tipo = "B", .tipo_factura = "VENTA", .Cliente = Datos.Cliente("CONSUMIDOR FINAL", "0")}
        Dim fdni As New factura With {.tipo = "B", .tipo_factura = "VENTA", .Cliente = Datos.Cliente("MONOTRIBUTISTA", "30111222")}
        ' A client with a CUIT gets 80, a consumidor final with document "0" gets 99, and a DNI
        ' holder gets 96. The next line confirms 80 as CUIT and 96 as D.N.I.
        Assert.Equal({80, 99, 96}, {FeTablas.GetCodigoTipoDoc(fa), FeTablas.GetCodigoTipoDoc(fb), FeTablas.GetCodigoTipoDoc(fdni)})
        Assert.Equal({"CUIT", "D.N.I."}, {FeTablas.GetDescripcionTipoDoc(fa, 80), FeTablas.GetTipoDocNombre(96)})
        ' An empty unit falls back to 7, and an unknown unit code is described as "SD".
        Assert.Equal({7, 1}, {FeTablas.GetCodigoUnidad(""), FeTablas.GetCodigoUnidad("KILOGRAMO")})
        Assert.Equal({"litros", "SD"}, {FeTablas.GetDescripcionUnidadMedida(5), FeTablas.GetDescripcionUnidadMedida(12345)})
        ' Currency id 0 has no code, and an empty tributo name falls back to 99.
        Assert.Equal({"DOL", ""}, {FeTablas.GetCodigoMoneda(2), FeTablas.GetCodigoMoneda(0)})
        Assert.Equal({7, 99}, {FeTablas.GetOtrosTributo("PERCEPCION IIBB", 0), FeTablas.GetOtrosTributo("", 0)})
        Assert.Equal(2101, FeTablas.GetOpcionalesFCE("FCE CBU EMISOR"))
        Assert.Equal("SCA", FeTablas.GetOpcionalesStringFCE("FCE TRANSMISION"))
    End Sub

    <Theory>
    <InlineData(6, "CONSUMIDOR FINAL", 6)>
    <InlineData(0, "Monotributista Social", 13)>
    <InlineData(0, " iva responsable inscripto ", 1)>
    <InlineData(0, "Régimen Simplificado", 5)>
    Public Sub J15_CondicionIvaReceptor_DeLaEntidadODelTexto(afipId As Integer, iva As String, codigo As Integer)
        ' The first row has afip_id 6 and returns 6. With afip_id 0 the text decides, and it is
        ' matched here despite surrounding spaces, lower case and accents.
        Assert.Equal(codigo, FeTablas.GetCodigoCondicionIvaReceptor(Datos.Cliente(iva, "30111222", afipId)))
    End Sub

End Class
