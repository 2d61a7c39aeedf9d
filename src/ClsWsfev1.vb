Imports modEntities
Imports modEntities.ClsEnumerados
Imports modFiscal.wsfev1
Imports modFunciones.FuncUtiles
Imports System.IO
Imports System.Xml.Serialization

Public Class ClsWsfev1
    Inherits ClsMain

    Private _wsFev1 As wsfev1.Service = New wsfev1.Service
    Public _objFeAuth As wsfev1.FEAuthRequest = New wsfev1.FEAuthRequest

    Private _objFECAERequest As wsfev1.FECAERequest = New wsfev1.FECAERequest
    Public _objFECAEResponse As wsfev1.FECAEResponse = New wsfev1.FECAEResponse
    Private _objFECAEDetRequest As wsfev1.FECAEDetRequest = New wsfev1.FECAEDetRequest
    Private _objFECAEDetResponse As wsfev1.FECAEDetResponse = New wsfev1.FECAEDetResponse
    Private _factura As factura
    Private _FacturaAsociada As factura = New factura
    Private Property FacturaAsociada() As factura
        Get
            If _FacturaAsociada Is Nothing Then
                _FacturaAsociada = New factura()
            End If
            Return _FacturaAsociada
        End Get
        Set(ByVal Valor As factura)
            _FacturaAsociada = Valor
        End Set
    End Property
    Private _feFacAsoc As factura_electronica
    Private _iFiscal As ClsFiscal
    Public Property urlWsa = If(ClsVariablesSesion.DbDomain = "203.0.113.15", "https://wsaahomo.afip.gov.ar/ws/services/LoginCms", "https://wsaa.afip.gov.ar/ws/services/LoginCms")
    Public Property urlPersonaServiceA5 = If(ClsVariablesSesion.DbDomain = "203.0.113.15", "https://awshomo.afip.gov.ar/sr-padron/webservices/personaServiceA5?WSDL", "https://aws.afip.gov.ar/sr-padron/webservices/personaServiceA5?WSDL")
    Public Property urlFEV = _wsFev1.Url
    Public Property Errmensaje As String
    Private _InvertirTotales As Decimal = 1
    ''' <summary>
    ''' This tolerance is used both to adjust ImpNeto and to compare the total with its parts.
    ''' </summary>
    Private diferenciaAceptada As Decimal = 0.02
    ' Cache del listado de Condiciones IVA del receptor por tipo de comprobante (clase A/B/C/...).
    ' Se carga una vez por clase desde AFIP (FEParamGetCondicionIvaReceptor) y luego se reutiliza
    ' para validar en el momento de facturar sin perder tiempo, y poder avisar con un mensaje claro
    ' en vez de recibir el rechazo crudo de ARCA.
    Private Shared ReadOnly _condIvaReceptorPorClase As New Dictionary(Of String, List(Of wsfev1.CondicionIvaReceptor))
    Public Sub New()
        ' 
        '  Guardamos los string de las url a utilizar segun donde estemos
        ' 
    End Sub
    Public Function Inicializar(ByVal strUrlWsaaWsdl As String, ByVal strIdServicioNegocio As String, ByVal strRutaCertSigner As String, ByVal strPassword As String, ByVal strProxy As String, ByVal strProxyUser As String, ByVal strProxyPassword As String, ByVal blnVerboseMode As String, Optional ByVal rawArchCertByte As Byte() = Nothing) As Boolean
        Try
            Dim objWsaa As ClsWsAA = New ClsWsAA()

            ' A cached ticket for the same service is reused until its expiration time. A
            ' different service or a missing token forces a new login.
            If LoginTicket.Instancia.Token IsNot Nothing AndAlso LoginTicket.Instancia.Service = strIdServicioNegocio Then
                If LoginTicket.Instancia.ExpirationTime < FechaHora Then
                    objWsaa.Inicializar(strUrlWsaaWsdl, strIdServicioNegocio, strRutaCertSigner, strPassword, strProxy, strProxyUser, strProxyPassword, blnVerboseMode, rawArchCertByte)
                End If
            Else
                objWsaa.Inicializar(strUrlWsaaWsdl, strIdServicioNegocio, strRutaCertSigner, strPassword, strProxy, strProxyUser, strProxyPassword, blnVerboseMode, rawArchCertByte)
            End If

            ' Datos de usuario
            _objFeAuth = New wsfev1.FEAuthRequest()
            ' Sign and Token are read from LoginTicket after the optional login, so they hold the
            ' current ticket's values.
            With _objFeAuth
                .Cuit = ClsVariablesSesion.Instancia.Empresa.cuit.Replace("-", "")
                .Sign = LoginTicket.Instancia.Sign ' Sign y Token se obtienen al loguearse con el certificado digital (WSAA)
                .Token = LoginTicket.Instancia.Token
            End With
            Return True
        Catch ex As Exception
            Errmensaje = ArcaDisponibilidad.MensajeSegunCausa(ex)
            Return False
        End Try
    End Function

    Public Property ErrorUltimoAutorizado As String
    Public Function UltimoAutorizado(ptoVta As pto_vta, tipoFactura As String, tipo As String) As Integer
        Dim cbteTipo As Integer = 0
        Dim nroUltimoCbte As Integer = 0
        ' Returns 0 for an empty type, a missing answer or any error. ErrorUltimoAutorizado tells
        ' a failure apart from a real 0, and it stays Nothing for an empty type.
        ErrorUltimoAutorizado = Nothing
        If Not String.IsNullOrEmpty(tipoFactura) Then
            cbteTipo = FeTablas.GetCodigoTipoComprobante(tipoFactura, tipo)
            Dim resp As wsfev1.FERecuperaLastCbteResponse = _wsFev1.FECompUltimoAutorizado(_objFeAuth, ptoVta.nro, cbteTipo)
            If resp Is Nothing Then
                ErrorUltimoAutorizado = "Arca no devolvió respuesta al consultar el último comprobante autorizado."
            ElseIf resp.Errors IsNot Nothing AndAlso resp.Errors.Any(Function(x) ArcaDisponibilidad.EsCodigoErrorInterno(x.Code)) Then
                ErrorUltimoAutorizado = ArcaDisponibilidad.MENSAJE_ARCA_NO_DISPONIBLE

            Else
                If resp.Errors IsNot Nothing AndAlso resp.Errors.Length > 0 Then
                    ErrorUltimoAutorizado = String.Join(vbCrLf, resp.Errors.Select(Function(x) x.Code & " - " & x.Msg).ToArray())
                Else
                    nroUltimoCbte = resp.CbteNro
                End If
            End If
        End If

        Return nroUltimoCbte

    End Function

    Public Function ConsultarComprobantes(ptoVta As pto_vta, codigoCbteTipo As String, comprobanteNro As Integer) As FECompConsultaResponse
        Dim req = New FECompConsultaReq With {
            .CbteTipo = codigoCbteTipo,
            .PtoVta = ptoVta.nro,
            .CbteNro = comprobanteNro
        }
        Return _wsFev1.FECompConsultar(_objFeAuth, req)
    End Function

    ''' <summary>
    ''' Genera el comprobante electronico de factura y actualiza la factura con los datos obtenidos
    ''' </summary>
    ''' <param name="TComprobante">Codigo del tipo de comprobante</param>
    ''' <param name="Factura">Objeto factura</param>
    ''' <param name="iFiscal">Lineas factura</param>
    ''' <returns></returns>
    Public Function GenerarFacturaElectronica(TComprobante As String, Factura As factura, iFiscal As ClsFiscal) As Boolean
        Dim comienzoFacturaEnviada As Boolean = False
        Try
            _factura = Factura
            _iFiscal = iFiscal
            Dim url As String = _wsFev1.Url ' datos del webservice que usamos

            FE_CargarComprobante()
            FE_ValidarDatosComprobanteCargado()

            ' Llamo al Web Service de Autorización
            FE_AutorizarComprobante()
            comienzoFacturaEnviada = True
            'Save datos enviados en factura

            FE_GuardarDatosEnviados()
            Return True

        Catch ex As Exception
            ' comienzoFacturaEnviada turns True only after the voucher is authorized. Failures
            ' while building or requesting go through MensajeSegunCausa, while a failure saving
            ' the authorized data reports its own message.
            Me.Errmensaje = If(comienzoFacturaEnviada, ex.Message, ArcaDisponibilidad.MensajeSegunCausa(ex))
            Return False
        End Try

    End Function
    Private Sub FE_CargarComprobante()
        _objFECAEDetRequest = New wsfev1.FECAEDetRequest()

        Try
            Dim cabecera As wsfev1.FECAECabRequest = New wsfev1.FECAECabRequest()
            ' One detail per request, matching CantReg = 1.
            Dim detalle As wsfev1.FECAEDetRequest() = New wsfev1.FECAEDetRequest(0) {}
            Dim cbte_nro As Object
            Dim esFacturaCredito As Boolean = False

            With cabecera
                ' CargarFacturaAsociada returns Nothing when there is no linked invoice. The
                ' property getter then swaps in a blank factura with id 0, so the id check below
                ' never meets a null reference.
                FacturaAsociada = CargarFacturaAsociada(_factura)

                'Inicializamos la factura electronica si existe la factura asociada es necesario para saber los datos si es factura de credito (mipyme)

                Dim codTipoFacturaAsociada As String = ""
                If FacturaAsociada.id > 0 Then
                    _feFacAsoc = New factura_electronica(FacturaAsociada)
                    codTipoFacturaAsociada = _feFacAsoc.fe_CodigoTipoComprobante
                Else
                    _feFacAsoc = Nothing
                End If

                'Obtengo el codigo del tipo de comprobante de la tabla afip_tablas, según el texto del comprobante
                .CbteTipo = FeTablas.GetCodigoTipoComprobante(_factura, codTipoFacturaAsociada)

                esFacturaCredito = afip_tablas.TipoCbteEsFacturaCredito(.CbteTipo)

                Dim diasVencFCE As String
                If esFacturaCredito Then
                    ' ClaseComprobante reads only the last character of tipo, so adding the "C"
                    ' prefix keeps the class used in the receptor IVA check. A retry keeps the one prefix.
                    If _factura.tipo.Length = 1 Then _factura.tipo = "C" & _factura.tipo
                    'Para las factura de credito, se debe modificar el vencimiento de la factura (agregar dias al vencimiento)
                    diasVencFCE = parametro.GetValor("DIAS VENCIMIENTO FCE", "30",
                                          "Dias minimos de vencimiento para Facturas de Credito Electronica. " &
                                          "Si la factura tiene un vencimiento anterior, se coloca este. " &
                                          "Si es posterior, queda el de la factura.", Acceso.MUESTRA, "VENTA")
                    ' For credit-invoice vouchers the due date is pushed out to at least the
                    ' configured number of days. Example: with the parameter at 30 and a due date
                    ' 10 days after the invoice date, it becomes the invoice date plus 30. A due
                    ' date 45 days out stays as it is. A non-numeric or zero parameter leaves the
                    ' due date alone.
                    If IsNumeric(diasVencFCE) AndAlso CInt(diasVencFCE) > 0 AndAlso DateDiff(DateInterval.Day, _factura.fecha, _factura.vencimiento) < CDbl(diasVencFCE) Then
                        _factura.vencimiento = _factura.fecha.AddDays(CInt(diasVencFCE))
                    End If
                End If
                .PtoVta = _factura.Pto_vta.nro

                Dim cantidadLineasFactura As Integer = _iFiscal.lstLineasFactura.count
                'Obtenemos el valor desde ARCA de cual seria el proximo numero a facturar
                .CantReg = 1
                ' The next number is ARCA's last authorized number for this point of sale and
                ' type, plus one.
                cbte_nro = _wsFev1.FECompUltimoAutorizado(_objFeAuth, .PtoVta, .CbteTipo).CbteNro + 1
                'Configuramos el numero de factura en el objeto
                _factura.nro_factura = CerosAIzq(CStr(_factura.Pto_vta.nro), 4, "0", True) & "-" & CerosAIzq(CStr(cbte_nro), 8, "0", True)

                ' Credit-note types set the sign to -1, any other type back to 1. Every amount built
                ' after this point is multiplied by _InvertirTotales, so these vouchers are sent with
                ' negated totals. This must be set before the amounts and the Cargar* helpers below run.
                _InvertirTotales = 1
                If {"3", "8", "203", "208", "13", "53", "213"}.Contains(CStr(.CbteTipo)) Then
                    'Nota de credito o devolucion
                    _InvertirTotales = -1

                End If

            End With
            Dim fchFactura As String = String.Format("{0:yyyyMMdd}", _factura.fecha)
            Dim fchVencimiento As String = String.Format("{0:yyyyMMdd}", _factura.vencimiento)

            With _objFECAEDetRequest
                .DocTipo = FeTablas.GetCodigoTipoDoc(_factura)

                'Obtengo el codigo del tipo de documento de la tabla afip_tablas, según el texto del documento
                Dim docNro As Long = 0
                ' Hyphens are stripped. Any other non-numeric document leaves DocNro at 0.
                Dim docSinGuiones As String = Me._iFiscal.getDocumento.Replace("-", "")
                If IsNumeric(docSinGuiones) Then docNro = CLng(docSinGuiones)
                .DocNro = docNro

                .CbteDesde = cbte_nro   'Numeramos desde
                .CbteHasta = cbte_nro
                'Determino el concepto según los productos y/o servicios facturados
                Dim concepto As Integer = 3
                Dim hayLineasConProducto As Boolean = _factura.lst_FacturaLinea.Exists(Function(x) x.producto_id > 0 Or x.producto_stk_id > 0)
                Dim hayLineasSinProducto As Boolean = _factura.lst_FacturaLinea.Exists(Function(x) x.producto_id = 0 And x.producto_stk_id = 0)
                If hayLineasConProducto And Not hayLineasSinProducto Then
                    concepto = 1
                ElseIf Not hayLineasConProducto And hayLineasSinProducto Then
                    concepto = 2
                End If
                .Concepto = concepto
                ' Service dates are sent only for concepts 2 and 3, and both are set to the
                ' invoice date.
                If {2, 3}.Contains(.Concepto) Then 'Si es Servicio
                    .FchServDesde = fchFactura
                    .FchServHasta = fchFactura
                End If


                'Si es vencimiento es igual a "defaultvalue", lo mismo si es menor que la fecha de la factura.
                If (Not esFacturaCredito AndAlso {2, 3}.Contains(.Concepto)) Or (esFacturaCredito AndAlso _factura.tipo_factura = "VENTA") Then
                    ' A due date left at the column default, or earlier than the invoice date,
                    ' falls back to the invoice date.
                    If _factura.vencimiento = dbCOLUMNS.getDefaultValue(_factura.vencimiento.GetType) _
                        OrElse _factura.vencimiento < _factura.fecha Then
                        fchVencimiento = String.Format("{0:yyyyMMdd}", _factura.fecha)
                    End If
                    .FchVtoPago = fchVencimiento
                End If

                .CbteFch = fchFactura

                ' Tributes total is the suntuario amount net of its discount plus every invoice
                ' tax. Each part is rounded to 2 decimals, then the voucher's sign is applied.
                .ImpTrib = (Redondear(_factura.v_TotalSuntuario - _factura.v_TotalSuntuarioBonificacion) + Redondear(_factura.lst_FacturaImpuesto.Sum(Function(fi) fi.importe))) * _InvertirTotales
                'Redondear valores a 2 decimales
                .ImpTotal = Redondear(_factura.v_TotalFactura) * _InvertirTotales

                ' For these types no VAT breakdown is sent. The total less the tributos goes into
                ' ImpNeto, and the Iva array is skipped further down, so the base-sum check is not applied.
                If {"11", "12", "13", "211", "212", "213"}.Contains(CStr(cabecera.CbteTipo)) Then 'Monotibutista, calcular el IVA adicionandolo al subtotal!
                    .ImpTotConc = 0
                    .ImpOpEx = 0
                    .ImpIVA = 0
                    .ImpNeto = Redondear(.ImpTotal - .ImpTrib)
                Else
                    .ImpNeto = Redondear(ImporteTotalGravado()) * _InvertirTotales
                    .ImpTotConc = Redondear(ImporteTotalNOGravado()) * _InvertirTotales
                    .ImpOpEx = Redondear(ImporteTotalExento()) * _InvertirTotales
                    .ImpIVA = Redondear(_factura.v_TotalIva) * _InvertirTotales
                End If


                ' The currency is always pesos, at rate 1.
                .MonId = "PES" 'Use la funcion .GetCodigoDocumento, Asi puedo obtener el Codigo correspondiente, en cambio lo puse directo
                .MonCotiz = 1 'Cotizacion de la moneda usada (1 para pesos argentinos)  (opcional, sólo se informa para comprobantes en moneda extranjera, se puede obtener de la tabla parametros con Cod = 23)
                .CanMisMonExt = "N"
                .MonCotizSpecified = True

                ' Associated vouchers are attached only for these types.
                ' CargarArrayComprobanteAsociado returns Nothing when there is no linked invoice.
                If {"2", "3", "7", "8", "12", "13", "52", "53", "202", "203", "207", "208", "212", "213"}.Contains(CStr(cabecera.CbteTipo)) Then 'si es NC o ND 
                    .CbtesAsoc = CargarArrayComprobanteAsociado()
                End If
                If Not {"11", "12", "13", "211", "212", "213"}.Contains(CStr(cabecera.CbteTipo)) Then
                    .Iva = CargarArrayIva()
                End If
                .Tributos = CargarArrayTributos()


                ' Adds to the array from CargarArrayTributos: ImpTrib counts both the suntuario
                ' amount and the invoice taxes, and the tributo check compares ImpTrib with this array's sum.
                If cfg_Configuracion.Param_ES_AGENTE_DE_PERCEPCION AndAlso _factura.lst_FacturaImpuesto.Any Then
                    .Tributos = If(.Tributos, {}).Concat(CargarArrayImpuestosIIBB()).ToArray()
                End If

                ' Incluye datos en factura con comprobantes MiPyme (Factura de Crédito Electrónica). Es obligatorio informar datos en matriz 'Opcionales'. Cada número de opcional debe contener una sola ocurrencia. Si solo desea informar Ref Comercial, envíe unicamente ese Opcional.
                If afip_tablas.TipoCbteEsFacturaCredito(cabecera.CbteTipo) Then
                    .Opcionales = CargarArrayDatosOpcionales()

                End If

                .CondicionIVAReceptorId = FeTablas.GetCodigoCondicionIvaReceptor(_factura.Entidad)
                .CondicionIVAReceptorIdSpecified = True

            End With

            ' Has to run before the detail is stored and before FE_ValidarDatosComprobanteCargado,
            ' which demands that the BaseImp sum equal ImpNeto exactly.
            validarTotales(_objFECAEDetRequest)

            detalle(0) = _objFECAEDetRequest


            ' Agrego al request la cabecera y el detalle
            With _objFECAERequest
                .FeCabReq = cabecera
                .FeDetReq = detalle
            End With
        Catch ex As Exception
            ' Rewraps the error while keeping the original as the inner exception.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Absorbs rounding drift between the VAT bases and ImpNeto. When they differ by at most
    ''' diferenciaAceptada, ImpNeto is moved onto the sum of the bases. Example: bases 100.01 and
    ''' ImpNeto 100.00 differ by 0.01, so ImpNeto becomes 100.01. A larger gap is left as it is, and
    ''' the exact check in FE_ValidarDatosComprobanteCargado then throws.
    ''' </summary>
    Private Sub validarTotales(obj As FECAEDetRequest)
        Dim nTotalBases As Decimal = 0
        If obj.Iva IsNot Nothing Then
            nTotalBases = obj.Iva.Sum(Function(I) I.BaseImp)
        End If

        If nTotalBases <> obj.ImpNeto Then
            Dim nDiferencia As Decimal = Redondear(Math.Abs(nTotalBases - obj.ImpNeto))

            If nDiferencia <= Me.diferenciaAceptada Then
                If nTotalBases > obj.ImpNeto Then
                    obj.ImpNeto = Redondear(obj.ImpNeto + nDiferencia)
                ElseIf nTotalBases < obj.ImpNeto Then
                    obj.ImpNeto = Redondear(obj.ImpNeto - nDiferencia)
                End If
            End If
        End If
    End Sub
    Private Function ImporteTotalGravado() As Decimal
        Dim d As Decimal = 0
        For Each item As factura_linea In _factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").ToList
            If String.IsNullOrWhiteSpace(item.vTipoIvaAdic) OrElse item.vTipoIvaAdic = "G" Then
                d += item.v_SubtotalBruto
            End If
        Next
        Return d

    End Function
    Private Function ImporteTotalNOGravado() As Decimal
        Dim d As Decimal = 0
        For Each item As factura_linea In _factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").ToList
            If item.vTipoIvaAdic = "NG" Then
                d += item.v_SubtotalBruto
            End If
        Next
        Return d
    End Function
    Private Function ImporteTotalExento() As Decimal
        Dim d As Decimal = 0
        For Each item As factura_linea In _factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").ToList
            If item.vTipoIvaAdic = "EX" Then
                d += item.v_SubtotalBruto
            End If
        Next
        Return d
    End Function

    Private Function CargarArrayIva() As wsfev1.AlicIva()
        ' Groups lines by VAT rate and VAT type. The base per group is the subtotal minus VAT and
        ' suntuario, with their discounts added back. The rate is rounded half away from zero,
        ' unlike Redondear.
        Dim ivaPorAlicuota = From obj In CType(_iFiscal.lstLineasFactura, IList).Cast(Of Object)()
                            Group By obj.iva, obj.vTipoIvaAdic Into Group, impIva = Sum(CDec(obj.TotIvaPeso - obj.TotIvaBonif)), Importe = Sum(CDec(obj.v_subtotal - obj.TotIvaPeso + obj.TotIvaBonif - obj.TotSuntuarioPeso + obj.TotSuntuarioBonif))
                            Select iva = Math.Round(Group.First().iva, 2, MidpointRounding.AwayFromZero), vTipoIvaAdic, impIva = impIva * _InvertirTotales, Importe = Importe * _InvertirTotales

        ' Only taxed ("G") groups whose base is positive after the sign is applied are reported.
        Dim gruposIva = (From f In ivaPorAlicuota
                                Where f.Importe > 0 AndAlso f.vTipoIvaAdic = "G").ToList()

        ' With no groups this declares an empty array, but Nothing is returned, so the request
        ' carries no Iva element.
        Dim arrayIva(gruposIva.Count - 1) As wsfev1.AlicIva
        Dim pos As Integer = 0
        For Each imp In gruposIva

            Dim alicuota = New wsfev1.AlicIva()
            alicuota.Id = FeTablas.GetAlicuotaIva(imp.iva)
            alicuota.BaseImp = Redondear(imp.Importe)
            alicuota.Importe = Redondear(imp.impIva)
            arrayIva(pos) = alicuota

            pos += 1
        Next

        Return If(gruposIva.Count > 0, arrayIva, Nothing)
    End Function
    Private Function CargarArrayTributos() As wsfev1.Tributo()
        If _factura.v_TotalSuntuario <> 0 Then
            Dim auxArrayTributos(0) As wsfev1.Tributo
            Dim tributo As New wsfev1.Tributo
            Dim codigoSuntuario As String = afip_tablas.getCodigo("SUNTUARIO")
            If codigoSuntuario = "" Then Throw New Exception($"Falta configurar el código para {"SUNTUARIO"} en la tabla afip_tablas")
            tributo.Id = codigoSuntuario
            tributo.Importe = Redondear(_factura.v_TotalSuntuario - _factura.v_TotalSuntuarioBonificacion) * _InvertirTotales
            tributo.Desc = "Suntuario"

            auxArrayTributos(0) = tributo

            Return auxArrayTributos
        Else
            Return Nothing
        End If
    End Function
    Private Function CargarArrayImpuestosIIBB() As wsfev1.Tributo()
        Dim listaTributos = New List(Of Tributo)
        For Each item As factura_impuesto In _factura.lst_FacturaImpuesto

            Dim tributo As New wsfev1.Tributo
            Dim codigoIIBB As String = afip_tablas.getCodigo("PERCEPCION IIBB") 'Sufijo para especificar que es del codigo de la tabla AfipTablas
            If codigoIIBB = "" Then Throw New Exception($"Falta configurar el código para {"PERCEPCION IIBB"} en la tabla afip_tablas")
            tributo.Id = codigoIIBB
            tributo.Importe = Redondear(item.importe) * _InvertirTotales
            tributo.Desc = item.Impuesto.nombre 'Descripcion del impuesto (IBB)
            tributo.Alic = item.vAdicPorcentaje

            listaTributos.Add(tributo)
        Next

        ' The caller runs this only when the invoice has taxes, so the array has at least one
        ' element.
        Dim arrayTributos = New wsfev1.Tributo(listaTributos.Count - 1) {}
        Dim i As Integer = 0
        For Each imp In listaTributos
            arrayTributos(i) = imp
            i += 1
        Next

        Return arrayTributos
    End Function

    Private Function CargarArrayComprobanteAsociado() As wsfev1.CbteAsoc()
        Dim arrayCbteAsoc As CbteAsoc()
        If FacturaAsociada IsNot Nothing AndAlso FacturaAsociada.id > 0 AndAlso _feFacAsoc IsNot Nothing Then
            'Creamos primero el comprobante asociado, y luego devolvemos el array con el comprobante
            Dim auxArrayCbteAsoc(0) As wsfev1.CbteAsoc
            Dim ca As CbteAsoc = New CbteAsoc
            With FacturaAsociada
                Dim cuit As Long = 0
                Dim cuitEmisor As String = .Pto_vta.Sucursal.Empresa.cuit.Replace("-", "") 'Obtenemos el cuit sin las barras
                ' Cuit is set only when the company's cuit, without hyphens, is a non-empty
                ' number.
                If cuitEmisor.Length <> 0 AndAlso IsNumeric(cuitEmisor) Then
                    cuit = CLng(cuitEmisor)
                    ca.Cuit = cuit
                End If
                ca.PtoVta = .Pto_vta.nro
                ' Reads the number from the last 8 characters of nro_factura, matching the
                ' dash-joined format built in FE_CargarComprobante.
                ca.Nro = CLng(Right(.nro_factura, 8))
                ca.Tipo = _feFacAsoc.fe_CodigoTipoComprobante
                Dim fechaAsoc As String = String.Format("{0:yyyyMMdd}", .fecha)
                ca.CbteFch = fechaAsoc
            End With
            auxArrayCbteAsoc(0) = ca
            arrayCbteAsoc = auxArrayCbteAsoc
        Else
            arrayCbteAsoc = Nothing
        End If
        Return arrayCbteAsoc
    End Function
    Private Function CargarArrayDatosOpcionales() As wsfev1.Opcional()
        Dim opcional As wsfev1.Opcional
        Dim lstOpcionales = New List(Of Opcional)


        opcional = New Opcional
        opcional.Id = FeTablas.GetOpcionalesFCE("FCE REF COMERCIAL")
        opcional.Valor = CStr(_factura.id)
        lstOpcionales.Add(opcional)

        ' Credit and debit notes carry only the reference and the cancellation flag ("S" or "N").
        ' Invoices carry the reference, CBU, alias and transmission instead.
        If {"NOTA DE CREDITO", "NOTA DE DEBITO"}.Contains(_factura.tipo_factura) Then
            opcional = New wsfev1.Opcional
            opcional.Id = FeTablas.GetOpcionalesFCE("FCE ANULACION")
            opcional.Valor = "N"
            If _factura.vFCEAnulacionAdic = True Then
                opcional.Valor = "S"
            End If
            lstOpcionales.Add(opcional)
        Else
            Dim objEntidadCuenta As New entidad_cuenta
            ' The CBU comes from the first account of the session branch's entity. Without one, a
            ' credit invoice cannot be issued.
            objEntidadCuenta = (ClsVariablesSesion.Instancia.Sucursal.Entidad.lstEntidadCuenta).FirstOrDefault
            If objEntidadCuenta IsNot Nothing AndAlso objEntidadCuenta.id > 0 Then
                'Dato obligatorio, vuelvo a consultar obteniendo el valor del primer cbu de la entidad
                opcional = New Opcional
                opcional.Id = FeTablas.GetOpcionalesFCE("FCE CBU EMISOR")
                opcional.Valor = objEntidadCuenta.cbu
                lstOpcionales.Add(opcional)
            Else
                Throw New Exception("Es necesario indicar el CBU para hacer FCredito Electronica insertando en la tabla entidad_cuenta con el entidad_id de la sucursal")
            End If


            opcional = New wsfev1.Opcional
            opcional.Id = FeTablas.GetOpcionalesFCE("FCE ALIAS EMISOR")
            ' The alias is at most the first 20 characters of the brand, with spaces turned into
            ' dashes and padding with dashes to at least 6. Example: a 3-character brand is padded
            ' to 6.
            Dim largoAlias As Integer = Math.Min(20, ClsVariablesSesion.Instancia.Empresa.marca.Length)
            Dim largoRelleno As Integer = Math.Max(largoAlias, 6)
            opcional.Valor = CerosAIzq(ClsVariablesSesion.Instancia.Empresa.marca.Substring(0, largoAlias).Replace(" ", "-"), largoRelleno, "-", False)
            lstOpcionales.Add(opcional)

            opcional = New wsfev1.Opcional
            opcional.Id = CStr(27)
            opcional.Valor = FeTablas.GetOpcionalesStringFCE("FCE TRANSMISION")
            lstOpcionales.Add(opcional)
        End If


        ' The list holds at least two entries here, so the array is never empty.
        Dim arrayOpcionales = New wsfev1.Opcional(lstOpcionales.Count - 1) {}
        Dim i As Integer = 0
        For Each op In lstOpcionales
            arrayOpcionales(i) = op
            i += 1
        Next

        Return arrayOpcionales
    End Function
    ''' <summary>
    ''' Follows the credit/debit link of the first line. Any missing step, or a non-positive id,
    ''' returns Nothing.
    ''' </summary>
    Private Function CargarFacturaAsociada(NC As factura) As factura
        ' Si es un comprobante de Débito/Credito obtengo los datos de la factura asociada
        If NC Is Nothing OrElse NC.lst_FacturaLinea.Count = 0 _
                             OrElse NC.lst_FacturaLinea.First.CredDeb.Factura_linea Is Nothing _
                             OrElse NC.lst_FacturaLinea.First.CredDeb.Factura_linea.Factura.id <= 0 Then Return Nothing

        Return NC.lst_FacturaLinea.First.CredDeb.Factura_linea.Factura

    End Function
    ''' <summary>
    ''' Banker's rounding to 2 decimals: 2.345 becomes 2.34 and 2.355 becomes 2.36.
    ''' </summary>
    Private Function Redondear(Valor As Decimal) As Decimal
        Dim decimales As Integer = 2
        Return Math.Round(Valor, decimales, MidpointRounding.ToEven)
    End Function
    Private Sub FE_ValidarDatosComprobanteCargado()
        With Me._objFECAEDetRequest
            If .Concepto = 1 Then
                ' The issue date must fall within a window around today: 5 days either side for
                ' concept 1, and 10 days for concepts 2 and 3.
                If Not (FechaHoy.AddDays(-5) <= _factura.fecha And _factura.fecha <= FechaHoy.AddDays(5)) Then
                    Throw New Exception("Para concepto igual a 1, la fecha de emisión del comprobante puede ser hasta 5 días anteriores o posteriores respecto de la fecha de generación")
                End If
            End If
            If .Concepto = 2 Or .Concepto = 3 Then
                If Not (FechaHoy.AddDays(-10) <= _factura.fecha And _factura.fecha <= FechaHoy.AddDays(10)) Then
                    Throw New Exception("Para <concepto> igual a 2 o 3, la fecha de emisión del comprobante puede ser hasta 10 días anteriores o posteriores respecto de la fecha de generación")
                End If
            End If

            Dim TotalIva As Decimal = 0
            Dim TotalTributos As Decimal = 0

            If .Iva IsNot Nothing Then
                Dim totalBaseImp As Decimal = .Iva.Sum(Function(x) x.BaseImp)
                TotalIva = .Iva.Sum(Function(x) x.Importe)
                ' This is an exact comparison. validarTotales has already closed gaps up to
                ' diferenciaAceptada.
                If totalBaseImp <> .ImpNeto Then
                    Throw New Exception("La suma de los campos <BaseImp> en <AlicIva> debe ser igual al valor ingresado en <ImpNeto>.")
                End If
            End If
            If .Tributos IsNot Nothing Then
                TotalTributos = .Tributos.Sum(Function(x) x.Importe)
            End If

            If Math.Round(TotalTributos, 2) <> Math.Round(_objFECAEDetRequest.ImpTrib, 2) Then
                Throw New Exception("La suma de los Tributos debe ser igual al valor ingresado en ImpTrib.")
            End If
            Dim suma As Double = .ImpTotConc + .ImpOpEx + .ImpNeto + TotalIva + TotalTributos

            ' The total may differ from the sum of its parts by up to diferenciaAceptada. Example:
            ' with ImpNeto 100, IVA 21 and tributes 3, an ImpTotal of 124.02 passes and 124.03
            ' fails.
            If Math.Abs(Redondear(.ImpTotal) - Redondear(suma)) > diferenciaAceptada Then
                Throw New Exception($"Importe total del comprobante {.CbteDesde}, Debe ser igual a Importe neto no gravado + Importe exento + Importe neto gravado + todos los campos de IVA al XX% + Importe de tributos")
            End If

            ' Un comprobante no puede ser emitido con un CondicionIVAReceptor distinto a los que figuran en la tabla de parámetros de tipos de condiciones frente al IVA.
            ' Se valida antes de enviar a ARCA, cruzando el valor cargado en la entidad contra el listado oficial de condiciones válidas
            ' para la clase del comprobante (FEParamGetCondicionIvaReceptor), y por nombre del receptor para informar mejor cuando el dato faltó o quedó desactualizado.
            ValidarCondicionIvaReceptor(.CondicionIVAReceptorId, _factura.tipo, NombreReceptor(_factura.Entidad))

        End With
    End Sub
    ''' <summary>
    ''' The class is the last character, so "FACTURA A" gives "A". An already extracted "A" gives
    ''' "A" again, which lets ObtenerCondicionesIvaReceptorValidas accept either form.
    ''' </summary>
    Private Shared Function ClaseComprobante(tipoFactura As String) As String
        ' Extrae la letra final desde el tipo de comprobante textual del sistema (llega como "FACTURA A", "NOTA DE CREDITO B", etc.).
        Dim tipo As String = If(tipoFactura, "").Trim().ToUpper()
        If tipo.Length = 0 Then Return ""
        Return tipo.Substring(tipo.Length - 1)
    End Function
    Private Function ObtenerCondicionesIvaReceptorValidas(tipoOClase As String) As List(Of wsfev1.CondicionIvaReceptor)
        Dim clase As String = ClaseComprobante(tipoOClase)
        If clase.Length = 0 Then Return Nothing
        ' The cache is shared by all instances and guarded by a lock. The web call runs outside
        ' the lock, so two threads may fetch the same class, and the later write stores an equal
        ' list.
        SyncLock _condIvaReceptorPorClase
            If _condIvaReceptorPorClase.ContainsKey(clase) Then Return _condIvaReceptorPorClase(clase)
        End SyncLock
        Try
            Dim resp As CondicionIvaReceptorResponse = _wsFev1.FEParamGetCondicionIvaReceptor(_objFeAuth, clase)
            ' Failed or empty answers are not cached, so the next emission asks again.
            If resp Is Nothing OrElse resp.Errors IsNot Nothing OrElse resp.ResultGet Is Nothing Then Return Nothing
            Dim lista As List(Of wsfev1.CondicionIvaReceptor) = resp.ResultGet.ToList()
            SyncLock _condIvaReceptorPorClase
                _condIvaReceptorPorClase(clase) = lista
            End SyncLock
            Return lista
        Catch
            ' Si no se pudo consultar el listado (sin conexión, servicio caído, cliente de prueba sin WS disponible), no se bloquea la emisión.
            ' La validación previa sólo evita errores por los que hay que reintentar. La verdad absoluta la tiene ARCA al autorizar.
            Return Nothing
        End Try
    End Function
    Private Sub ValidarCondicionIvaReceptor(condicionIvaReceptorId As Integer, tipoFactura As String, nombreReceptor As String)
        Dim clase As String = ClaseComprobante(tipoFactura)
        Dim refReceptor As String = If(nombreReceptor.Length > 0, " de " & nombreReceptor, "")
        ' A zero id is rejected even when the list of valid conditions cannot be fetched.
        If condicionIvaReceptorId = 0 Then
            Throw New Exception("No se puede emitir el comprobante electrónico: falta la Condición frente al IVA del receptor" & refReceptor & "." & vbCrLf & vbCrLf &
                                "ARCA exige informar este dato en todos los comprobantes y rechaza los que no lo traigan." & vbCrLf & vbCrLf &
                                "Cómo se corrige: abra la ficha de la persona/entidad, cargue el campo 'Condición IVA' y vuelva a emitir el comprobante.")
        End If
        Dim validas As List(Of wsfev1.CondicionIvaReceptor) = ObtenerCondicionesIvaReceptorValidas(clase)
        ' Without a list from ARCA the check is skipped, and ARCA's own authorization decides.
        If validas Is Nothing OrElse validas.Count = 0 Then Return
        If validas.Any(Function(x) x.Id = condicionIvaReceptorId) Then Return
        Dim opcionesValidas As String = String.Join(vbCrLf, validas.Select(Function(x) "    " & x.Id & " - " & x.Desc).ToArray())
        Throw New Exception("No se puede emitir el comprobante electrónico: la Condición frente al IVA del receptor" & refReceptor & " tiene el código " & condicionIvaReceptorId &
                            ", que ARCA no admite en un comprobante clase " & clase & "." & vbCrLf & vbCrLf &
                            "Valores permitidos para la clase " & clase & ":" & vbCrLf & opcionesValidas & vbCrLf & vbCrLf &
                            "Cómo se corrige: revise el campo 'Condición IVA' en la ficha de la persona/entidad, o emita el comprobante con otra letra.")
    End Sub
    Private Shared Function NombreReceptor(ent As entidad) As String
        If ent Is Nothing Then Return ""
        Return (If(ent.apellido, "").Trim() & " " & If(ent.nombre, "").Trim()).Trim()
    End Function

    Private Sub FE_AutorizarComprobante()
        Try

            _objFECAEResponse = _wsFev1.FECAESolicitar(_objFeAuth, _objFECAERequest)

            ' Either a list of errors or a rejected header counts as failure. Request and response
            ' are then serialized to XML files on the desktop, named after the invoice number.
            If _objFECAEResponse.Errors IsNot Nothing OrElse _objFECAEResponse.FeCabResp.Resultado = "R" Then
                'Segun recomendación de ARCA creamos archivos de log para Request y Response en el escritorio

                Dim serializadorRequest As XmlSerializer = New XmlSerializer(_objFECAERequest.[GetType]())
                Dim serializadorResponse As XmlSerializer = New XmlSerializer(_objFECAEResponse.[GetType]())

                Dim writer As StreamWriter = New StreamWriter(My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & _factura.nro_factura & " - wsfe_FERequest.xml")

                serializadorRequest.Serialize(writer, _objFECAERequest)
                writer.Close()

                Dim writerRta As StreamWriter = New StreamWriter(My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & _factura.nro_factura & " - wsfe_FEResponse.xml")

                serializadorResponse.Serialize(writerRta, _objFECAEResponse)
                writerRta.Close()

                ' Internal-service error codes raise ArcaErrorInternoException so availability
                ' problems can be told apart. It reaches the caller as the inner exception of the
                ' wrapper below.
                If _objFECAEResponse.Errors IsNot Nothing Then
                    If _objFECAEResponse.Errors.Any(Function(x) ArcaDisponibilidad.EsCodigoErrorInterno(x.Code)) Then
                        Throw New ArcaErrorInternoException(String.Join(vbCrLf, _objFECAEResponse.Errors.Select(Function(x) x.Code & " - " & x.Msg).ToArray()))
                    End If
                End If
                Throw New Exception("Error en el comprobante, se generaron archivos de los errores en el Escritorio.")

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Private Sub FE_GuardarDatosEnviados()
        Try

            Dim fe_request As String = Newtonsoft.Json.JsonConvert.SerializeObject(_objFECAERequest)
            Dim fe_response As String = Newtonsoft.Json.JsonConvert.SerializeObject(_objFECAEResponse)

            ' CAE and its expiry are taken from the single detail that was sent.
            Dim adicional_fe_cae As String = _objFECAEResponse.FeDetResp(0).CAE
            Dim adicional_fe_cae_vto As String = _objFECAEResponse.FeDetResp(0).CAEFchVto

            Dim adicional_fe_pto_vta As Integer = _objFECAERequest.FeCabReq.PtoVta
            ' The stored number is the one ARCA authorized for the detail that was sent.
            Dim adicional_fe_nro_factura As Integer = _objFECAEResponse.FeDetResp(0).CbteDesde
            Dim adicional_codigo_comprobante As Integer = _objFECAERequest.FeCabReq.CbteTipo
            Dim adicional_fe_fecha_proceso As String = _objFECAEResponse.FeCabResp.FchProceso

            ActuallizarFacturaConDatosFE(Nothing, fe_request, fe_response, adicional_fe_cae, adicional_fe_cae_vto, adicional_fe_pto_vta, adicional_fe_nro_factura, adicional_fe_fecha_proceso, adicional_codigo_comprobante)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Incorpora los datos en la factura y los guarda en la base de datos, si la factura esta en blanco, se actualizan los datos de factura guardada
    ''' </summary>
    ''' <param name="Factura"></param>
    ''' <param name="fe_request"></param>
    ''' <param name="fe_response"></param>
    ''' <param name="adicional_fe_cae"></param>
    ''' <param name="adicional_fe_cae_vto"></param>
    ''' <param name="adicional_fe_pto_vta"></param>
    ''' <param name="adicional_fe_nro_factura"></param>
    ''' <param name="adicional_fe_fecha_proceso"></param>
    ''' <param name="adicional_codigo_comprobante"></param>
    Public Sub ActuallizarFacturaConDatosFE(Factura As factura, fe_request As String, fe_response As String, adicional_fe_cae As String, adicional_fe_cae_vto As String, adicional_fe_pto_vta As String, adicional_fe_nro_factura As String, adicional_fe_fecha_proceso As String, adicional_codigo_comprobante As String)

        ' With Nothing, the invoice loaded by GenerarFacturaElectronica is updated. The save uses
        ' the session connection and transaction.
        If Factura IsNot Nothing Then _factura = Factura

        _factura.fe_request = fe_request
        _factura.fe_response = fe_response
        _factura.setAdicional("fe_cae", adicional_fe_cae)
        _factura.setAdicional("fe_cae_vto", adicional_fe_cae_vto)
        _factura.setAdicional("fe_pto_vta", adicional_fe_pto_vta)
        _factura.setAdicional("fe_nro_factura", adicional_fe_nro_factura)
        _factura.setAdicional("fe_fecha_proceso", adicional_fe_fecha_proceso)
        _factura.setAdicional("fe_codigo_comprobante", adicional_codigo_comprobante)

        _factura.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn) 'Actualice los datos de la factura
    End Sub

    Public Sub Inicializar(ByVal PtoVta As pto_vta)

        'Si el punto de venta esta configurado para emitir facturas transaccionales
        If PtoVta.getAdicional("TIPO_FACTURA").Length > 0 AndAlso PtoVta.getAdicional("TIPO_FACTURA").Substring(0, 1) = "E" Then
            ' Obtener el archivo de Certificados 
            ' CERTIFICADO DESDE ARCHIVO
            Dim auxArchCertPath As String = ""
            ' A certificate stored in the database is preferred. The file path is looked up only
            ' when none is found.
            Dim auxArchCertByte As Byte() = Me.ObtenerCertificadoBD(PtoVta)
            If auxArchCertByte Is Nothing Then auxArchCertPath = Me.ObtenerRutaCertificado(PtoVta)

            If auxArchCertPath.Length > 0 OrElse (auxArchCertByte IsNot Nothing AndAlso auxArchCertByte.Length > 0) Then
                If Not Me.Inicializar(CStr(urlWsa), "wsfe", auxArchCertPath, "", "", "", "", "1", auxArchCertByte) Then Throw New Exception(Me.Errmensaje)
            Else
                Throw New Exception("Falta configurar el CERTIFICADO en la empresa o punto de venta.")
            End If
        End If
    End Sub
    Public Function ObtenerRutaCertificado(ptoVta As pto_vta) As String
        Dim auxArchCertPath As String = ""

        ' The company path wins. The point-of-sale path is used when the company path is blank.
        auxArchCertPath = ClsVariablesSesion.Instancia.Empresa.getAdicional("CERTIFICADO")
        'Si está vacío lo buscamos en el punto de venta
        If auxArchCertPath.Trim.Length = 0 Then auxArchCertPath = ptoVta.getAdicional("CERTIFICADO")

        Return auxArchCertPath
    End Function
    Public Function ObtenerCertificadoBD(ptoVta As pto_vta) As Byte()

        ' The company's certificate wins over the point of sale's.
        If ClsVariablesSesion.Instancia.Empresa.certificado_id > 0 Then
            'Busco los certificados que están cargados en la firma electrónica de la empresa
            Return ClsVariablesSesion.Instancia.Empresa.Certificado.archivo
        ElseIf ptoVta IsNot Nothing AndAlso ptoVta.certificado_id > 0 Then
            Return ptoVta.Certificado.archivo
        Else
            Return Nothing
        End If

    End Function

End Class
