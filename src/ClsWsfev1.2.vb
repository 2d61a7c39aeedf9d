' Builds one electronic voucher authorization request from an invoice, submits it to the wsfev1
' service and writes the returned authorization data back onto the invoice. Inicializar must run
' first, because it fills _objFeAuth, which every service call sends. GenerarFacturaElectronica
' then runs four steps in a fixed order: load, validate, authorize and save. Each step throws on
' failure, so a failed step stops the rest. The steps share _factura, _iFiscal, the request
' objects and the _InvertirTotales sign, which FE_CargarComprobante sets before the array builders
' read it.
Imports System.IO
Imports System.Xml
Imports modEntities
Imports modEntities.factura
Imports modFiscal.wsfev1
Imports modFunciones.FuncUtiles
Imports Newtonsoft.Json

Public Class ClsWsfev1
    Inherits ClsMain

    ''' <summary>
    ''' Service proxy used for every call in this class; its default Url becomes urlFEV.
    ''' </summary>
    Private _wsFev1 As New wsfev1.Service
    ''' <summary>
    ''' Sent with every service call; it holds an empty request until Inicializar copies the CUIT,
    ''' sign and token into it.
    ''' </summary>
    Public _objFeAuth As New wsfev1.FEAuthRequest
    Private _objFECAERequest As New wsfev1.FECAERequest
    ''' <summary>
    ''' Holds the result of the last FECAESolicitar call; FE_AutorizarComprobante and
    ''' FE_GuardarDatosEnviados read it, and it is public so callers can inspect the CAE or errors.
    ''' </summary>
    Public _objFECAEResponse As New wsfev1.FECAEResponse
    Private _objFECAEDetRequest As New wsfev1.FECAEDetRequest
    Private _objFECAEDetResponse As New wsfev1.FECAEDetResponse
    Private _factura As factura
    Private _FacturaAsociada As New factura
    ''' <summary>
    ''' Electronic view of the associated invoice, or Nothing when there is none;
    ''' CargarArrayComprobanteAsociado sends an associated voucher only when this is set.
    ''' </summary>
    Private _feFacAsoc As factura_electronica
    Private _iFiscal As ClsFiscal
    ''' <summary>
    ''' Sign multiplier, either 1 or -1; FE_CargarComprobante resets it for each voucher before
    ''' CargarArrayIva, CargarArrayTributos and CargarArrayImpuestosIIBB apply it.
    ''' </summary>
    Private _InvertirTotales As Decimal
    ''' <summary>
    ''' Rounding tolerance shared by validarTotales and by the total check in
    ''' FE_ValidarDatosComprobanteCargado.
    ''' </summary>
    Private diferenciaAceptada As Decimal

    'Es la factura ELECTRONICA autorizada anteriormente que se va a usar en la NC
    Private Property FacturaAsociada As factura
        Get
            ' CargarFacturaAsociada can return Nothing, so the getter swaps in an empty invoice;
            ' this lets the id check in FE_CargarComprobante run without a null reference.
            If _FacturaAsociada Is Nothing Then _FacturaAsociada = New factura
            Return _FacturaAsociada
        End Get
        Set(value As factura)
            _FacturaAsociada = value
        End Set
    End Property

    Public Property urlWsa
    Public Property urlPersonaServiceA5
    Public Property urlFEV
    Public Property Errmensaje As String

    Public Sub New()
        ' When the session database domain equals the configured test host, the login and registry
        ' endpoints point to the homologation (testing) services; otherwise they point to
        ' production.
        urlWsa = If(ClsVariablesSesion.DbDomain = "203.0.113.15", "https://wsaahomo.afip.gov.ar/ws/services/LoginCms", "https://wsaa.afip.gov.ar/ws/services/LoginCms")
        urlPersonaServiceA5 = If(ClsVariablesSesion.DbDomain = "203.0.113.15", "https://awshomo.afip.gov.ar/sr-padron/webservices/personaServiceA5?WSDL", "https://aws.afip.gov.ar/sr-padron/webservices/personaServiceA5?WSDL")
        urlFEV = _wsFev1.Url
        _InvertirTotales = 1
        diferenciaAceptada = 0.02D
    End Sub

    ''' <summary>
    ''' Gets or reuses a login ticket for the given service and copies it into _objFeAuth. It
    ''' returns False, with the reason in Errmensaje, instead of throwing.
    ''' </summary>
    Public Function Inicializar(strUrlWsaaWsdl As String, strIdServicioNegocio As String, strRutaCertSigner As String, strPassword As String, strProxy As String, strProxyUser As String, strProxyPassword As String, blnVerboseMode As String) As Boolean
        Try
            Dim wsaa = New ClsWsAA
            ' A stored ticket is reused only when it is for the same service and has not expired;
            ' for example, a "wsfe" ticket expiring at 10:00 is reused at 09:30, but at 10:05 a
            ' new login is made.
            If LoginTicket.Instancia.Token IsNot Nothing AndAlso LoginTicket.Instancia.Service = strIdServicioNegocio Then
                If LoginTicket.Instancia.ExpirationTime < FechaHora Then
                    wsaa.Inicializar(strUrlWsaaWsdl, strIdServicioNegocio, strRutaCertSigner, strPassword, strProxy, strProxyUser, strProxyPassword, blnVerboseMode)
                End If
            Else
                wsaa.Inicializar(strUrlWsaaWsdl, strIdServicioNegocio, strRutaCertSigner, strPassword, strProxy, strProxyUser, strProxyPassword, blnVerboseMode)
            End If
            'Cargo los datos en el objeto de la clase para acceder a las funciones del webservice
            _objFeAuth = New wsfev1.FEAuthRequest()
            With _objFeAuth
                ' Dashes are stripped before the CUIT is converted to Long; a non-numeric CUIT
                ' throws here and ends as a False return.
                .Cuit = CLng(ClsVariablesSesion.Instancia.Empresa.cuit.Replace("-", ""))
                .Sign = LoginTicket.Instancia.Sign
                .Token = LoginTicket.Instancia.Token
            End With
        Catch excepcionAfip As Exception
            Errmensaje = excepcionAfip.Message
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Returns 0 without calling the service when tipoFactura is empty; otherwise it asks for the
    ''' last number authorized for this point of sale and voucher code.
    ''' </summary>
    Public Function UltimoAutorizado(ptoVta As pto_vta, tipoFactura As String, tipo As String) As Integer
        Dim nroUltimoCbte As Integer = 0
        Dim tipoCbte As Integer = 0
        If String.IsNullOrEmpty(tipoFactura) = False Then
            Dim ResConsultaUltimoVoucher As New wsfev1.FERecuperaLastCbteResponse
            tipoCbte = FeTablas.GetCodigoTipoComprobante(tipoFactura, tipo)
            nroUltimoCbte = _wsFev1.FECompUltimoAutorizado(_objFeAuth, ptoVta.nro, tipoCbte).CbteNro
        End If
        Return nroUltimoCbte
    End Function
    ''' <summary>
    ''' Queries one already authorized voucher by point of sale, voucher code and number; it needs
    ''' _objFeAuth filled by Inicializar.
    ''' </summary>
    Public Function ConsultarComprobantes(ptoVta As pto_vta, codigoCbteTipo As String, comprobanteNro As Integer) As FECompConsultaResponse
        Dim req As New FECompConsultaReq With {.CbteTipo = codigoCbteTipo, .PtoVta = ptoVta.nro, .CbteNro = comprobanteNro}
        Return _wsFev1.FECompConsultar(_objFeAuth, req)
    End Function
    ''' <summary>
    ''' Runs load, validate, authorize and save in that order. A validation error means nothing is
    ''' sent, and a rejected authorization means nothing is saved. Any exception becomes a False
    ''' return with the message in Errmensaje.
    ''' </summary>
    Public Function GenerarFacturaElectronica(TComprobante As String, Factura As modEntities.factura, iFiscal As ClsFiscal) As Boolean
        Try
            _factura = Factura
            _iFiscal = iFiscal
            Dim _strUrlWsaaWsdl = _wsFev1.Url
            'Cargar factura E, NC, ND, etc..
            FE_CargarComprobante()
            FE_ValidarDatosComprobanteCargado()
            FE_AutorizarComprobante()
            FE_GuardarDatosEnviados()
            Return True
        Catch ex As Exception
            Errmensaje = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds the header and the single detail from _factura and the fiscal lines, and takes the
    ''' next voucher number from the service. It also changes _factura itself: its tipo, vencimiento
    ''' and nro_factura.
    ''' </summary>
    Private Sub FE_CargarComprobante()
        _objFECAEDetRequest = New wsfev1.FECAEDetRequest()

        Try
            Dim cabecera As New wsfev1.FECAECabRequest
            Dim detalle(0) As wsfev1.FECAEDetRequest 'Una factura en cada QR
            Dim nroComprobante As Object
            Dim ultimoVoucher As wsfev1.FERecuperaLastCbteResponse
            Dim concepto As Integer
            Dim esFacturaDeCredito As Boolean = False

            With cabecera
                ' The associated invoice is the one linked through the credit/debit reference of
                ' the first invoice line; its voucher code changes which code the header gets.
                FacturaAsociada = CargarFacturaAsociada(_factura)
                Dim codTipoFacturaAsociada = ""
                If FacturaAsociada.id > 0 Then
                    _feFacAsoc = New factura_electronica(FacturaAsociada)
                    codTipoFacturaAsociada = _feFacAsoc.fe_CodigoTipoComprobante
                Else
                    _feFacAsoc = Nothing
                End If
                'Obtengo la Factura 'A' 'B' 'C' E 'M' 'X' 'T'
                .CbteTipo = FeTablas.GetCodigoTipoComprobante(_factura, codTipoFacturaAsociada)
                esFacturaDeCredito = modEntities.afip_tablas.TipoCbteEsFacturaCredito(.CbteTipo)
                If esFacturaDeCredito = True Then  'son facturas A de Créditaco
                    ' Credit invoices get "C" prefixed to their tipo, and their due date is pushed
                    ' to at least the configured minimum number of days.
                    _factura.tipo = "C" & _factura.tipo
                    Dim diasVtoFCE = modEntities.parametro.GetValor("DIAS VENCIMIENTO FCE", "30", "Dias minimos de vencimiento para Facturas de Credito Electronica. Si la factura tiene un vencimiento anterior, se coloca este. Si es posterior, queda el de la factura.", ClsEnumerados.Acceso.Lectura, "VENTA")
                    If IsNumeric(diasVtoFCE) AndAlso CInt(diasVtoFCE) > 0 Then
                        ' Example with the parameter at 30: a due date 10 days after issue is
                        ' moved to issue date plus 30, while a due date 45 days after issue is
                        ' kept.
                        If DateDiff(DateInterval.Day, _factura.fecha, _factura.vencimiento) < diasVtoFCE Then
                            _factura.vencimiento = _factura.fecha.AddDays(CInt(diasVtoFCE))
                        End If
                    End If

                End If
                .PtoVta = _factura.Pto_vta.nro
                Dim cant_fact = CInt(_iFiscal.lstLineasFactura().count)
                ' Only one voucher goes in each request, which matches the single-element detail
                ' array.
                .CantReg = 1

                ' The next number is the last authorized number plus one, so a last number of 41
                ' gives 42. nro_factura joins the padded point of sale and this number with "-".
                ultimoVoucher = _wsFev1.FECompUltimoAutorizado(_objFeAuth, .PtoVta, .CbteTipo)
                nroComprobante = ultimoVoucher.CbteNro + 1
                _factura.nro_factura = String.Concat(CerosAIzq(_factura.Pto_vta.nro, 4, "0", True), "-", CerosAIzq(nroComprobante, 8, "0", True))

                ' For these voucher codes every amount sent from here on, including VAT, tributes
                ' and totals, is multiplied by -1; any other code sends them as they are.
                _InvertirTotales = 1
                If {"3", "8", "203", "208", "13"}.Contains(.CbteTipo) Then
                    'NC E INVIERTO LOS TOTALESSSS !!!!
                    _InvertirTotales = -1
                End If

            End With

            Dim vFechaEmision
            ' The service takes dates as yyyyMMdd strings.
            vFechaEmision = String.Format("{0:yyyyMMdd}", _factura.fecha)
            Dim vFechaVtoPago
            vFechaVtoPago = String.Format("{0:yyyyMMdd}", _factura.vencimiento)

            '//cargo detalle
            With _objFECAEDetRequest
                .DocTipo = FeTablas.GetCodigoTipoDoc(_factura)
                Dim docNro As Long = 0
                ' Dashes are removed from the buyer's document; a value that is still non-numeric
                ' is sent as 0.
                Dim docSinGuiones As String = _iFiscal.getDocumento.Replace("-", "")
                If IsNumeric(docSinGuiones) Then docNro = CLng(docSinGuiones)
                .DocNro = docNro 'El numero de documento del comprador
                ' From and to carry the same number because exactly one voucher is requested.
                .CbteDesde = nroComprobante
                .CbteHasta = nroComprobante
                concepto = 3  'A=1=Producto, B=2=Servicio, C=3=Productos y Servicios 
                ' Lines with a product or stock product id count as products, and lines where both
                ' ids are zero count as services. For example, two product lines plus one zero-id
                ' line give concept 3, and product lines alone give 1.
                Dim tieneProductos As Boolean = _factura.lst_FacturaLinea.Exists(Function(x) x.producto_id > 0 Or x.producto_stk_id > 0)
                Dim tieneServicios As Boolean = _factura.lst_FacturaLinea.Exists(Function(x) x.producto_id = 0 And x.producto_stk_id = 0)
                If tieneProductos And Not tieneServicios Then   'TODOS Productos
                    concepto = 1
                ElseIf Not tieneProductos And tieneServicios Then 'TODOS Servicios o cosa rara
                    concepto = 2
                End If 'si tiene Productos y servicios quedan con concepto 3
                .Concepto = concepto '1  '= Productos / 2 = Servicios / 3 = Productos y Servicios
                ' Concepts 2 and 3 need a service period, and both ends are set to the issue date.
                If {2, 3}.Contains(.Concepto) Then   'A=Producto, B=Servicio, C=Productos y Servicios 
                    .FchServDesde = vFechaEmision
                    .FchServHasta = vFechaEmision
                End If
                ' A payment due date is sent for non-credit vouchers with services, and for credit
                ' invoices of type VENTA.
                If (Not esFacturaDeCredito AndAlso {2, 3}.Contains(.Concepto)) _
                  Or (esFacturaDeCredito AndAlso _factura.tipo_factura = "VENTA") Then
                    'Si es A y es de credito es obligatorio y es fecha de "Venta con el Rec."
                    'Si es menor a la de emision, la pone a esta.
                    If _factura.vencimiento = dbCOLUMNS.getDefaultValue(_factura.vencimiento.GetType) OrElse _factura.vencimiento < _factura.fecha Then
                        vFechaVtoPago = String.Format("{0:yyyyMMdd}", _factura.fecha)
                    End If
                    .FchVtoPago = vFechaVtoPago
                End If
                .CbteFch = vFechaEmision 'Fecha del comprobante.
                ' Tribute total is the luxury tax net of its discount plus the invoice taxes, each
                ' rounded first. For example, 100 - 10 plus 5.004 gives 95.00, and -95.00 for an
                ' inverted voucher.
                .ImpTrib = (Redondear(_factura.v_TotalSuntuario - _factura.v_TotalSuntuarioBonificacion) + Redondear(_factura.lst_FacturaImpuesto.Sum(Function(fi) fi.importe))) * _InvertirTotales
                .ImpTotal = Redondear(_factura.v_TotalFactura) * _InvertirTotales
                ' For these codes no VAT breakdown is sent; the whole total goes as net, and
                ' untaxed, exempt and VAT amounts are zero.
                If {"11", "12", "13"}.Contains(cabecera.CbteTipo) Then 'Facturas C
                    .ImpTotConc = 0
                    .ImpOpEx = 0
                    .ImpIVA = 0
                    .ImpNeto = .ImpTotal
                Else
                    ' For other codes the net is split by each line's tax class through the
                    ' ImporteTotal functions.
                    .ImpNeto = Redondear(ImporteTotalGravado) * _InvertirTotales
                    .ImpTotConc = Redondear(ImporteTotalNOGravado) * _InvertirTotales
                    .ImpOpEx = Redondear(ImporteTotalExento) * _InvertirTotales
                    .ImpIVA = Redondear(_factura.v_TotalIva) * _InvertirTotales
                End If
                .MonId = "PES"
                .MonCotiz = 1
                .CanMisMonExt = "N"
                ' The Specified flag makes the serializer include MonCotiz in the request.
                .MonCotizSpecified = True

                ' Codes that need a reference to an earlier voucher; the builder returns Nothing
                ' when no associated invoice was found.
                If {"2", "3", "7", "8", "12", "13", "52", "53", "202", "203", "207", "208", "212", "213"}.Contains(cabecera.CbteTipo) Then
                    .CbtesAsoc = CargarArrayComprobanteAsociado() 'NC o ND
                End If
                If Not {"11", "12", "13"}.Contains(cabecera.CbteTipo) Then
                    .Iva = CargarArrayIva()
                End If
                ' CargarArrayTributos returns Nothing when there is no luxury tax, which is why
                ' the line below falls back to an empty array before concatenating.
                .Tributos = CargarArrayTributos()
                If modEntities.cfg_Configuracion.Param_ES_AGENTE_DE_PERCEPCION AndAlso _factura.lst_FacturaImpuesto.Any Then
                    ' This adds to the luxury-tax array: ImpTrib counts both the luxury tax and the
                    ' invoice taxes, and validation rejects the request when Tributos does not add up to ImpTrib.
                    .Tributos = If(.Tributos, {}).Concat(CargarArrayImpuestosIIBB()).ToArray()
                End If
                ' Optional FCE data is sent only when the header code is a credit invoice.
                If modEntities.afip_tablas.TipoCbteEsFacturaCredito(cabecera.CbteTipo) Then
                    .Opcionales = CargarArrayDatosOpcionales()
                End If
                Const idCondResponsableInscripto = 1 '<--- ANALIZAR si se puede cambiar por "Consumidor Final (B)" del codigo del estado de cta de pagos
                'Cond IVA Receptor Obligatorio a partir del 15 de junio de 2020
                Dim ivaResponsableInscripto As String = condicion_iva.GetDescripcionPorAfipId(idCondResponsableInscripto, ClsVariablesSesion.Instancia.getConn)
                Dim ivaMonotributo = condicion_iva.GetDescripcionPorAfipId(6, ClsVariablesSesion.Instancia.getConn)
                Dim ivaExento = condicion_iva.GetDescripcionPorAfipId(4, ClsVariablesSesion.Instancia.getConn)
                ' The receiver's VAT condition comes first from the entity's stored AFIP id.
                ' Failing that, its description text is matched against the names stored for ids
                ' 1, 4 and 6, and anything else becomes final consumer.
                Dim condIva = _factura.Entidad.CondicionIva
                If condIva IsNot Nothing AndAlso condIva.afip_id <> 0 Then
                    'Si tipo de IVA del Receptor está completo actualizo la facturaE
                    .CondicionIVAReceptorId = condIva.afip_id
                Else
                    Select Case _factura.Entidad.iva
                        Case ivaResponsableInscripto
                            .CondicionIVAReceptorId = idCondResponsableInscripto ' iva receptor
                        Case ivaExento
                            .CondicionIVAReceptorId = 4
                        Case ivaMonotributo
                            .CondicionIVAReceptorId = 6
                        Case Else
                            .CondicionIVAReceptorId = FeTablas.CONDICION_IVA_CONSUMIDOR_FINAL
                    End Select
                End If

            End With

            ' Runs before validation so that small rounding gaps between the net and the sum of
            ' VAT bases are closed; the exact check in FE_ValidarDatosComprobanteCargado would
            ' otherwise reject them.
            validarTotales(_objFECAEDetRequest) 'Chequeando la diferencia y adds o rest al neto

            detalle(0) = _objFECAEDetRequest
            With _objFECAERequest
                .FeCabReq = cabecera
                .FeDetReq = detalle
            End With
        Catch ex As Exception
            ' Only the message is carried up, and GenerarFacturaElectronica stores it in
            ' Errmensaje.
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Moves ImpNeto onto the sum of Iva.BaseImp only when the gap is within the tolerance. For
    ''' example, bases of 100.00 against a net of 99.99 make the net 100.00, while a gap of 0.05
    ''' leaves it unchanged.
    ''' </summary>
    Private Sub validarTotales(obj As FECAEDetRequest)
        'Verificar si el Neto es diferentes que la suma de  los Iva.BaseImp
        Dim sumaSubtotales As Decimal = 0
        If obj.Iva IsNot Nothing Then
            sumaSubtotales = obj.Iva.Sum(Function(I) I.BaseImp)
        End If
        If sumaSubtotales = obj.ImpNeto Then Exit Sub
        Dim dif = Redondear(Math.Abs(sumaSubtotales - obj.ImpNeto))
        If dif > diferenciaAceptada Then Exit Sub

        If sumaSubtotales > obj.ImpNeto Then 'Suma a la base imponible
            obj.ImpNeto = Redondear(obj.ImpNeto + dif)
        ElseIf sumaSubtotales < obj.ImpNeto Then 'Resta a la base imponible
            obj.ImpNeto = Redondear(obj.ImpNeto - dif)
        End If
    End Sub
    ''' <summary>
    ''' Sums the gross subtotal of lines not marked "D" whose tax class is blank or "G"; the two
    ''' functions below do the same for "NG" and "EX".
    ''' </summary>
    Private Function ImporteTotalGravado() As Decimal
        ImporteTotalGravado = 0
        For Each Linea In _factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").ToList
            ImporteTotalGravado += If(String.IsNullOrWhiteSpace(Linea.vTipoIvaAdic) OrElse Linea.vTipoIvaAdic = "G", Linea.v_SubtotalBruto, 0)
        Next
    End Function
    Private Function ImporteTotalNOGravado() As Decimal
        ImporteTotalNOGravado = 0
        For Each Linea In _factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").ToList
            ImporteTotalNOGravado += If(Linea.vTipoIvaAdic = "NG", Linea.v_SubtotalBruto, 0)
        Next
    End Function
    Private Function ImporteTotalExento() As Decimal
        ImporteTotalExento = 0
        For Each Linea In _factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").ToList
            ImporteTotalExento += If(Linea.vTipoIvaAdic = "EX", Linea.v_SubtotalBruto, 0)
        Next
    End Function
    ''' <summary>
    ''' Groups the fiscal lines by VAT rate and tax class. The VAT amount is VAT less its discount,
    ''' and the base is the subtotal less VAT and luxury tax, each net of discounts. Example:
    ''' subtotal 121 with 21 VAT and no discounts gives base 100 and VAT 21.
    ''' </summary>
    Private Function CargarArrayIva() As wsfev1.AlicIva()

        Dim vGroupIva = From d In CType(_iFiscal.lstLineasFactura(), IList).Cast(Of Object)
                        Group d By tasa = d.iva, tipoIva = d.vTipoIvaAdic Into g = Group
                        Select tasa,
                                tipoIva,
                                impIva = g.Sum(Function(x) CDec(x.TotIvaPeso - x.TotIvaBonif)),
                                sumaSubTotal = g.Sum(Function(x) CDec(x.v_subtotal - x.TotIvaPeso + x.TotIvaBonif - x.TotSuntuarioPeso + x.TotSuntuarioBonif))
        Dim lstIvas = From Iva In vGroupIva
                      Let tasa = Math.Round(Iva.tasa, 2, MidpointRounding.AwayFromZero)
                      Select tasa,
                            Iva.tipoIva,
                            sumaSubTotal = Iva.sumaSubTotal * _InvertirTotales,
                            impIva = Iva.impIva * _InvertirTotales
        ' Only taxed ("G") groups with a positive signed base are sent, so untaxed and exempt
        ' lines never appear as VAT rows.
        lstIvas = lstIvas.Where(Function(Iva) Iva.sumaSubTotal > 0 AndAlso Iva.tipoIva = "G")
        ' The query is deferred, so Count and ToList each evaluate it again over the same lines.
        Dim vIva(lstIvas.Count - 1) As wsfev1.AlicIva
        Dim iPos As Integer = 0
        For Each iva In lstIvas.ToList
            Dim alicuotaIva As New wsfev1.AlicIva
            With alicuotaIva
                .Id = FeTablas.GetAlicuotaIva(iva.tasa)
                .BaseImp = Redondear(iva.sumaSubTotal)
                .Importe = Redondear(iva.impIva)
            End With
            vIva(iPos) = alicuotaIva
            iPos += 1
        Next

        ' Returns Nothing rather than an empty array, so no Iva element is sent and validation
        ' skips the BaseImp check.
        If lstIvas.Count > 0 Then
            Return vIva
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Sends the luxury tax as one tribute, using the code configured in afip_tablas; a missing
    ''' code throws and stops the whole voucher.
    ''' </summary>
    Private Function CargarArrayTributos() As wsfev1.Tributo()
        If _factura.v_TotalSuntuario = 0 Then
            Return Nothing
        End If
        Dim vArrayTributos(0) As wsfev1.Tributo
        Dim tributo As New wsfev1.Tributo()
        Dim codSuntuario As String = modEntities.afip_tablas.getCodigo("SUNTUARIO")
        If codSuntuario = "" Then Throw New Exception(String.Format("Falta configurar el código para {0} en la tabla afip_tablas", "SUNTUARIO"))
        tributo.Id = CShort(codSuntuario)
        ' Uses the same discounted and rounded amount as ImpTrib, so the tribute sum check in
        ' validation can match.
        tributo.Importe = Redondear(_factura.v_TotalSuntuario - _factura.v_TotalSuntuarioBonificacion) * _InvertirTotales
        tributo.Desc = "Suntuario"
        vArrayTributos(0) = tributo
        Return vArrayTributos
    End Function

    ''' <summary>
    ''' Makes one tribute per invoice tax, all with the perception code, each carrying its own
    ''' amount, name and percentage.
    ''' </summary>
    Private Function CargarArrayImpuestosIIBB() As wsfev1.Tributo()
        Dim TributoImpuestos As New List(Of wsfev1.Tributo)
        For Each item In _factura.lst_FacturaImpuesto
            Dim tributo As New wsfev1.Tributo()
            Dim codPercepcion As String = modEntities.afip_tablas.getCodigo("PERCEPCION IIBB")
            If codPercepcion = "" Then Throw New Exception(String.Format("Falta configurar el código para {0} en la tabla afip_tablas", "PERCEPCION IIBB"))
            tributo.Id = CShort(codPercepcion)
            tributo.Importe = Redondear(item.importe) * _InvertirTotales
            tributo.Desc = item.Impuesto.nombre
            tributo.Alic = item.vAdicPorcentaje
            TributoImpuestos.Add(tributo)
        Next

        ' An upper bound of Count - 1 gives an empty array when the list is empty.
        Dim arrayTributos(TributoImpuestos.Count - 1) As wsfev1.Tributo
        Dim i As Integer = 0
        For Each Tributo In TributoImpuestos
            arrayTributos(i) = Tributo
            i += 1
        Next
        Return arrayTributos
    End Function

    ''' <summary>
    ''' Refers to the associated invoice through its company CUIT, point of sale, number, voucher
    ''' code and date; it returns Nothing unless both the invoice and its electronic view are
    ''' present.
    ''' </summary>
    Private Function CargarArrayComprobanteAsociado() As wsfev1.CbteAsoc()
        If Not FacturaAsociada Is Nothing AndAlso FacturaAsociada.id > 0 AndAlso Not _feFacAsoc Is Nothing Then
            Dim vArrayCbteAsoc(0) As wsfev1.CbteAsoc
            Dim objCbteAsoc = New wsfev1.CbteAsoc()
            With FacturaAsociada
                Dim cuit_In2 As Long = 0
                Dim cuitEmisor As String = .Pto_vta.Sucursal.Empresa.cuit.Replace("-", "")
                ' A CUIT that is empty or non-numeric after removing dashes leaves Cuit unset.
                If Not cuitEmisor.Length = 0 AndAlso IsNumeric(cuitEmisor) Then
                    cuit_In2 = CLng(cuitEmisor)
                    objCbteAsoc.Cuit = cuit_In2
                End If
                objCbteAsoc.PtoVta = .Pto_vta.nro
                ' Takes the last 8 characters, which is the number part of the nro_factura format
                ' built during loading.
                objCbteAsoc.Nro = Right(.nro_factura, 8)

                objCbteAsoc.Tipo = _feFacAsoc.fe_CodigoTipoComprobante
                Dim vFechaEmisionFacAsoc = String.Format("{0:yyyyMMdd}", .fecha)
                objCbteAsoc.CbteFch = vFechaEmisionFacAsoc 'Fecha del comprobante.
            End With
            vArrayCbteAsoc(0) = objCbteAsoc
            Return vArrayCbteAsoc
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Always sends the commercial reference as the invoice id. Credit and debit notes add only the
    ''' cancellation flag; other vouchers add the issuer CBU, alias and transmission value, and a
    ''' missing CBU throws.
    ''' </summary>
    Private Function CargarArrayDatosOpcionales() As wsfev1.Opcional()
        Dim lstOpcionales As New List(Of wsfev1.Opcional)

        Dim DatoOpcional As New wsfev1.Opcional()
        DatoOpcional.Id = FeTablas.GetOpcionalesFCE("FCE REF COMERCIAL")
        DatoOpcional.Valor = _factura.id
        lstOpcionales.Add(DatoOpcional)
        If {"NOTA DE CREDITO", "NOTA DE DEBITO"}.Contains(_factura.tipo_factura) Then
            DatoOpcional = New wsfev1.Opcional()
            DatoOpcional.Id = FeTablas.GetOpcionalesFCE("FCE ANULACION")
            DatoOpcional.Valor = "N" 'Si Rechaza parcialmente el CBU, no informa 27
            If _factura.vFCEAnulacionAdic Then
                DatoOpcional.Valor = "S"
            End If
            lstOpcionales.Add(DatoOpcional)
        Else
            Dim objEntidadCuenta As New entidad_cuenta
            ' Only the first account of the session branch's entity is used as the CBU.
            objEntidadCuenta = ClsVariablesSesion.Instancia.Sucursal.Entidad.lstEntidadCuenta.FirstOrDefault
            If Not objEntidadCuenta Is Nothing AndAlso objEntidadCuenta.id > 0 Then
                DatoOpcional = New wsfev1.Opcional()
                DatoOpcional.Id = FeTablas.GetOpcionalesFCE("FCE CBU EMISOR")
                DatoOpcional.Valor = objEntidadCuenta.cbu
                lstOpcionales.Add(DatoOpcional)
            Else
                Throw New Exception("Es necesario indicar el CBU para hacer FCredito Electronica insertando en la tabla entidad_cuenta con el entidad_id de la sucursal")
            End If

            DatoOpcional = New wsfev1.Opcional()
            DatoOpcional.Id = FeTablas.GetOpcionalesFCE("FCE ALIAS EMISOR")
            ' The alias is up to 20 characters of the company brand with spaces turned into "-",
            ' padded with "-" to at least 6. For example, "Acme SA" becomes "Acme-SA".
            Dim posMinorFin As Integer = Math.Min(20, ClsVariablesSesion.Instancia.Empresa.marca.Length)
            Dim posMaxorFin As Integer = Math.Max(posMinorFin, 6)
            DatoOpcional.Valor = CerosAIzq(ClsVariablesSesion.Instancia.Empresa.marca.Substring(0, posMinorFin).Replace(" ", "-"), posMaxorFin, "-", False)
            lstOpcionales.Add(DatoOpcional)

            DatoOpcional = New wsfev1.Opcional()
            DatoOpcional.Id = 27
            DatoOpcional.Valor = FeTablas.GetOpcionalesStringFCE("FCE TRANSMISION")
            lstOpcionales.Add(DatoOpcional)
        End If

        Dim arrayOPC(lstOpcionales.Count - 1) As Opcional
        Dim i As Integer = 0
        For Each op In lstOpcionales
            arrayOPC(i) = op
            i += 1
        Next

        Return arrayOPC
    End Function
    ''' <summary>
    ''' Looks only at the first line's credit/debit link. It returns the linked invoice when its id
    ''' is positive, and Nothing otherwise or when there are no lines.
    ''' </summary>
    Private Function CargarFacturaAsociada(NC As factura) As factura
        If Not NC Is Nothing AndAlso NC.lst_FacturaLinea.Count Then
            Dim FC As New factura
            If NC.lst_FacturaLinea.First.CredDeb.Factura_linea IsNot Nothing AndAlso
                    NC.lst_FacturaLinea.First.CredDeb.Factura_linea.Factura.id > 0 Then
                FC = NC.lst_FacturaLinea.First.CredDeb.Factura_linea.Factura
                Return FC
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Rounds to two decimals with banker's rounding, so 2.345 becomes 2.34 and 2.355 becomes 2.36;
    ''' VAT rates use away-from-zero instead.
    ''' </summary>
    Private Function Redondear(Valor As Decimal) As Decimal
        Dim cantDecimales As Integer = 2
        Return Math.Round(Valor, cantDecimales, MidpointRounding.ToEven)
    End Function

    ''' <summary>
    ''' Checks the rules the service applies before anything is sent, and throws with a message on
    ''' the first one that fails.
    ''' </summary>
    Private Sub FE_ValidarDatosComprobanteCargado()

        With _objFECAEDetRequest
            If .Concepto = 1 Then
                ' Concept 1 accepts an issue date within 5 days of today; concepts 2 and 3 accept
                ' one within 10.
                If Not (FechaHoy.AddDays(-5) <= _factura.fecha And _factura.fecha <= FechaHoy.AddDays(5)) Then
                    Throw New Exception("Para concepto igual a 1, la fecha de emisión del comprobante puede ser hasta 5 días anteriores o posteriores respecto de la fecha de generación")
                End If
            End If

            If .Concepto = 2 Or .Concepto = 3 Then
                If Not (FechaHoy.AddDays(-10) <= _factura.fecha And _factura.fecha <= FechaHoy.AddDays(10)) Then
                    Throw New Exception("Para <concepto> igual a 2 o 3, la fecha de emisión del comprobante puede ser hasta 10 días anteriores o posteriores respecto de la fecha de generación")
                End If
            End If

            Dim lngTotalNeto As Decimal = 0
            Dim lngTotalIVA As Decimal = 0
            Dim lngTotalTributos As Decimal = 0

            If Not .Iva Is Nothing Then
                lngTotalNeto = .Iva.Sum(Function(x) x.BaseImp)
                lngTotalIVA = .Iva.Sum(Function(x) x.Importe)
                ' Requires exact equality, which validarTotales may already have forced within the
                ' tolerance.
                If Not lngTotalNeto = .ImpNeto Then
                    Throw New Exception("La suma de los campos <BaseImp> en <AlicIva> debe ser igual al valor ingresado en <ImpNeto>.")
                End If
            End If

            If Not .Tributos Is Nothing Then
                lngTotalTributos = .Tributos.Sum(Function(x) x.Importe)
            End If

            ' When Tributos is Nothing its sum counts as 0, so ImpTrib must also be 0.
            If Not Math.Round(lngTotalTributos, 2) = Math.Round(_objFECAEDetRequest.ImpTrib, 2) Then
                Throw New Exception("La suma de los Tributos debe ser igual al valor ingresado en ImpTrib.")
            End If

            'Calculos de Factura B
            Dim SubTotal As Double = .ImpTotConc + .ImpOpEx + .ImpNeto + lngTotalIVA + lngTotalTributos
            Dim dif = Math.Abs(Redondear(.ImpTotal) - Redondear(SubTotal))
            If dif > diferenciaAceptada Then
                Throw New Exception($"Importe total del comprobante {.CbteDesde}, Debe ser igual a Importe neto no gravado + Importe exento + Importe neto gravado + todos los campos de IVA al XX% + Importe de tributos")
            End If

        End With

    End Sub
    ''' <summary>
    ''' Submits the request. Errors or a header result of "R" cause both request and response to be
    ''' written as XML files on the desktop, named after the invoice number, and then an exception
    ''' is thrown.
    ''' </summary>
    Private Sub FE_AutorizarComprobante()
        Try
            _objFECAEResponse = _wsFev1.FECAESolicitar(_objFeAuth, _objFECAERequest)

            If _objFECAEResponse.Errors IsNot Nothing OrElse _objFECAEResponse.FeCabResp.Resultado = "R" Then
                Dim serializadorRequest As New Xml.Serialization.XmlSerializer(_objFECAERequest.GetType())
                Dim serializadorResponse As New Xml.Serialization.XmlSerializer(_objFECAEResponse.GetType())
                Dim writer As New StreamWriter(My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & _factura.nro_factura & " - wsfe_FERequest.xml")
                serializadorRequest.Serialize(writer, _objFECAERequest)
                writer.Close()
                Dim writerRta As New StreamWriter(My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & _factura.nro_factura & " - wsfe_FEResponse.xml")
                serializadorResponse.Serialize(writerRta, _objFECAEResponse)
                writerRta.Close()

                Throw New Exception("Error en el comprobante, se generaron archivos de los errores en el Escritorio.")
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Serializes the request and response to JSON and stores them, together with the CAE, due
    ''' date, point of sale, number, process date and code of the first detail response, on the
    ''' loaded invoice.
    ''' </summary>
    Private Sub FE_GuardarDatosEnviados()
        Try
            Dim strRequestJson As String = JsonConvert.SerializeObject(_objFECAERequest)
            Dim strResponseJson As String = JsonConvert.SerializeObject(_objFECAEResponse)

            Dim CAE As String = _objFECAEResponse.FeDetResp(0).CAE
            Dim CAEFchVto As String = _objFECAEResponse.FeDetResp(0).CAEFchVto

            Dim PtoVta As Integer = _objFECAERequest.FeCabReq.PtoVta

            ' The number saved is the one ARCA authorized for the detail that was sent.
            Dim nroCbte As Integer = _objFECAEResponse.FeDetResp(0).CbteDesde

            Dim tipoCbte As Integer = _objFECAERequest.FeCabReq.CbteTipo
            Dim fechaProceso As String = _objFECAEResponse.FeCabResp.FchProceso
            ActuallizarFacturaConDatosFE(Nothing, strRequestJson, strResponseJson, CAE, CAEFchVto, PtoVta, nroCbte, fechaProceso, tipoCbte)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' When an invoice is passed it replaces _factura; with Nothing, the invoice loaded by
    ''' GenerarFacturaElectronica is updated. The update uses the session connection and
    ''' transaction.
    ''' </summary>
    Public Sub ActuallizarFacturaConDatosFE(Factura As factura, fe_request As String, fe_response As String, adicional_fe_cae As String, adicional_fe_cae_vto As String, adicional_fe_pto_vta As String, adicional_fe_nro_factura As String, adicional_fe_fecha_proceso As String, adicional_codigo_comprobante As String)
        If Not Factura Is Nothing Then
            _factura = Factura
        End If

        _factura.fe_request = fe_request
        _factura.fe_response = fe_response
        _factura.setAdicional("fe_cae", adicional_fe_cae)
        _factura.setAdicional("fe_cae_vto", adicional_fe_cae_vto)
        _factura.setAdicional("fe_pto_vta", adicional_fe_pto_vta)
        _factura.setAdicional("fe_nro_factura", adicional_fe_nro_factura)
        _factura.setAdicional("fe_fecha_proceso", adicional_fe_fecha_proceso)
        _factura.setAdicional("fe_codigo_comprobante", adicional_codigo_comprobante)
        _factura.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
    End Sub

    ''' <summary>
    ''' Logs in to "wsfe" only for points of sale whose TIPO_FACTURA starts with "E"; other points
    ''' of sale return without logging in, so _objFeAuth stays empty.
    ''' </summary>
    Public Sub Inicializar(PtoVta As pto_vta)
        If PtoVta.getAdicional("TIPO_FACTURA").Length > 0 AndAlso PtoVta.getAdicional("TIPO_FACTURA").Substring(0, 1) = "E" Then 'E = Factura Electronica
            Dim rutaCertificado As String = ObtenerRutaCertificado(PtoVta)
            If rutaCertificado.Length > 0 Then
                If Not Inicializar(urlWsa, "wsfe", rutaCertificado, "", "", "", "", "1") Then
                    Throw New Exception(Errmensaje)
                End If
            Else
                Throw New Exception("Falta configurar la ruta del CERTIFICADO")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The company's CERTIFICADO setting takes precedence, and the point of sale's setting is used
    ''' only when that is blank.
    ''' </summary>
    Public Function ObtenerRutaCertificado(ptoVta As pto_vta) As String
        Dim rutaCertificado As String = ""
        rutaCertificado = ClsVariablesSesion.Instancia.Empresa.getAdicional("CERTIFICADO")
        If rutaCertificado.Trim.Length = 0 Then
            rutaCertificado = ptoVta.getAdicional("CERTIFICADO")
        End If
        Return rutaCertificado
    End Function

End Class
