' Builds an electronic invoice request from a factura and its fiscal line list, sends it to the
' wsmtxca web service for authorization, and writes the result back into the factura. Inicializar
' must run first: it runs the WSAA login for "wsmtxca" and fills _objAuthType, which every service
' call then passes. FE_AbreDocumento stores the factura and fiscal object in shared fields and
' then runs load, validate, authorize and save in that order. An exception at any step stops the
' chain, puts its message in Errmensaje and makes FE_AbreDocumento return False.
Imports modFiscal.wsmtxcaServicio
Imports modFunciones
Imports Newtonsoft.Json
Imports modEntities

Public Class ClsWsmtxca
    ''' <summary>
    ''' Credentials sent with every service call; until Inicializar replaces it, this is an empty
    ''' instance.
    ''' </summary>
    Dim _objAuthType As New wsmtxcaServicio.AuthRequestType
    ''' <summary>
    ''' Set by FE_AbreDocumento, then read by every private helper, so the helpers only work after
    ''' that call.
    ''' </summary>
    Dim _factura As factura
    Dim _iFiscal As ClsFiscal

    ''' <summary>
    ''' Holds the message of the last failed FE_AbreDocumento; a later success does not clear it.
    ''' </summary>
    Public Property Errmensaje As String
    ''' <summary>
    ''' Returns True only when no step throws; any exception is rethrown as a plain Exception that
    ''' keeps only the message, so callers cannot catch it by its original type.
    ''' </summary>
    Public Function Inicializar(ByVal strUrlWsaaWsdl As String, ByVal strIdServicioNegocio As String, _
                                ByVal strRutaCertSigner As String, ByVal strPassword As String, _
                                ByVal strProxy As String, ByVal strProxyUser As String, ByVal strProxyPassword As String, ByVal blnVerboseMode As String, _
                                Optional ByVal rawArchCertByte() As Byte = Nothing) As Boolean
        Try
            Dim objWsaa As New ClsWsAA
            objWsaa.Inicializar(strUrlWsaaWsdl, "wsmtxca", strRutaCertSigner, strPassword, strProxy, strProxyUser, strProxyPassword, blnVerboseMode, rawArchCertByte)

            _objAuthType = New wsmtxcaServicio.AuthRequestType()
            ' Dashes are removed before conversion, so "30-11111111-1" becomes 30111111111; CLng
            ' throws if any other non-digit remains.
            _objAuthType.cuitRepresentada = CLng(ClsVariablesSesion.Instancia.Empresa.cuit.Replace("-", ""))
            ' Sign and token are read from the LoginTicket singleton after the WSAA call, so they
            ' hold whatever that call left there.
            _objAuthType.sign = LoginTicket.Instancia.Sign
            _objAuthType.token = LoginTicket.Instancia.Token

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Inicializar = True
    End Function

    Public Function FE_AbreDocumento(ByVal tComprobante As String, _
                                     ByVal fac As factura, _
                                     ByVal iFiscal As ClsFiscal) As Boolean
        _iFiscal = iFiscal
        _factura = fac
        Try
            Dim comprobanteCae As New ComprobanteType()
            ' Loading must come before validation, and authorization only runs if validation
            ' passes. If saving throws after a successful authorization, this still returns False
            ' although the service has already authorized the voucher.
            FE_CargarComprobanteCae(comprobanteCae)
            FE_ValidarDatos(comprobanteCae)
            Dim rta = FE_AutorizarComprobanteCae(comprobanteCae)
            FE_GuardarResponse(comprobanteCae, rta)
        Catch ex As Exception
            Errmensaje = ex.Message
            Return False
        End Try
        Return True
    End Function
    Private Sub FE_CargarComprobanteCae(ByRef ComprobanteCae As ComprobanteType)
        ' Sizes the item array from every fiscal line; lines skipped by the price filter below
        ' leave their trailing slots as Nothing.
        Dim cantitems As Integer = _iFiscal.lstLineasFactura.count

        With ComprobanteCae
            .codigoTipoComprobante = FeTablas.GetCodigoTipoComprobante(_factura, "")
            .numeroPuntoVenta = _factura.Pto_vta.nro

            Dim nro = _factura.nro_factura.IndexOf("-")
            ' The last-authorized query reads the point of sale and voucher type set just above,
            ' so those two assignments must stay first. For example, a last authorized number of
            ' 41 gives 42.
            .numeroComprobante = FE_ConsultarUltimoAutorizado(ComprobanteCae) + 1

            .fechaEmision = _factura.fecha
            .fechaEmisionSpecified = True

            .codigoTipoDocumento = FeTablas.GetCodigoTipoDoc(_factura)
            Dim docStr As String = _iFiscal.getDocumento.Replace("-", "")
            Dim doc As Long = 0
            ' A document that is not numeric after removing dashes stays 0; validation then fails
            ' only if a document type code is set.
            If IsNumeric(docStr) Then doc = docStr
            .numeroDocumento = doc

            .codigoTipoDocumentoSpecified = True
            .numeroDocumentoSpecified = True

            Dim totFac = _factura.v_TotalFactura
            Dim ImpSunt = _factura.v_TotalSuntuarioNeto

            ' Only the taxed amount has a value. The untaxed and exempt totals are always 0, so
            ' their Specified flags stay False and importeSubtotal equals importeGravado, e.g.
            ' 100.00 + 0 + 0 = 100.00.
            .importeGravado = Redon(ImporteTotalGravado) 'Neto Grabado

            .importeGravadoSpecified = .importeGravado > 0
            .importeNoGravado = Redon(ImporteTotalNOGravado) 'Neto No Grabado
            .importeNoGravadoSpecified = .importeNoGravado > 0

            .importeExento = Redon(ImporteTotalExcento) ' 0, Op. Exentas
            .importeExentoSpecified = .importeExento > 0

            .importeSubtotal = Redon(.importeGravado + .importeNoGravado + .importeExento) 'ImpNeto + ImpOpEx

            .importeOtrosTributos = Redon(ImpSunt)
            .importeTotal = Redon(totFac)

            ' The currency is always the code for 1, with a fixed rate of 1.
            .codigoMoneda = FeTablas.GetCodigoMoneda(1)
            .cotizacionMoneda = 1
            .observaciones = _factura.observacion.Trim
            ' The concept is 1 when every line has a product or stock product id, 2 when none has
            ' one, and stays 3 when lines are mixed. An empty line list also keeps 3, because both
            ' Exists calls return False.
            Dim conceptoId As Integer = 3

            Dim hayLineasConProducto = _factura.lst_FacturaLinea.Exists(Function(x) x.producto_id > 0 Or x.producto_stk_id > 0)
            Dim hayLineasSinProducto = _factura.lst_FacturaLinea.Exists(Function(x) x.producto_id = 0 And x.producto_stk_id = 0)

            If hayLineasConProducto And Not hayLineasSinProducto Then
                conceptoId = 1
            ElseIf Not hayLineasConProducto And hayLineasSinProducto Then
                conceptoId = 2
            End If

            .codigoConcepto = conceptoId
            ' For concepts 2 and 3, both service dates are the invoice date. The due date falls
            ' back to the invoice date when vencimiento still equals the default value of its
            ' type.
            If conceptoId = 2 Or conceptoId = 3 Then
                .fechaServicioDesde = _factura.fecha
                .fechaServicioHasta = _factura.fecha
                .fechaVencimientoPago = IIf(_factura.vencimiento = dbCOLUMNS.getDefaultValue(_factura.vencimiento.GetType), _factura.fecha, _factura.vencimiento)
                .fechaServicioDesdeSpecified = True
                .fechaServicioHastaSpecified = True
                .fechaVencimientoPagoSpecified = True
            End If

            ' When cantitems is 0 this declares an empty array.
            Dim lstItems(cantitems - 1) As ItemType
            Dim iCount = 0

            'Detalle de Items
            For Each lin In _iFiscal.lstLineasFactura
                ' Only lines with a positive discounted price become items.
                If lin.v_PrecioBonificado > 0 Then
                    Dim Item As New ItemType
                    With Item
                        ' Every item reports one unit here, whatever the line quantity.
                        .unidadesMtx = 1
                        .unidadesMtxSpecified = True
                        .codigoMtx = CStr(lin.v_CodigoBarra)

                        .codigoUnidadMedida = FeTablas.GetCodigoUnidad(CStr(lin.magnitud))

                        ' With no barcode, the description padded to 8 characters with spaces by
                        ' CerosAIzq serves as both codigo and codigoMtx.
                        If String.IsNullOrWhiteSpace(lin.v_CodigoBarra) Then
                            .codigo = CerosAIzq(CStr(lin.descripcion), 8, " ", True)
                            .codigoMtx = .codigo
                        Else
                            .codigo = lin.v_CodigoBarra
                        End If

                        .descripcion = lin.descripcion
                        .cantidad = CDec(lin.cantidad)
                        .cantidadSpecified = True

                        ' The VAT condition code is looked up from the line's rate rounded to 2
                        ' decimals.
                        .codigoCondicionIVA = FeTablas.GetAlicuotaIva(Redon(CDec(lin.iva)))
                        ' Types 1, 2 and 3 carry the price without VAT (suntuario still in), for
                        ' example precio 121 at iva 21 gives 100.00, and 131 with suntuario 10 gives 110.00.
                        If {"1", "2", "3"}.Contains(ComprobanteCae.codigoTipoComprobante) Then
                            'Tipo Factura     A / M
                            .importeBonificacion = Redon(CDec(lin.bonificacion - lin.TotIvaBonif))
                            ' The discount is sent without its VAT share, e.g. bonificacion 12.10
                            ' less TotIvaBonif 2.10 gives 10.00. The VAT amount below is reduced
                            ' by the same TotIvaBonif.
                            .importeBonificacionSpecified = .importeBonificacion > 0

                            .precioUnitario = Redon(CDec(lin.v_PrecioSinIva))

                            .importeIVA = Redon(CDec(lin.TotIvaPeso - lin.TotIvaBonif))
                            .importeIVASpecified = True
                            .precioUnitarioSpecified = .precioUnitario > 0
                            .importeItem = Redon(CDec(lin.v_Subtotal))
                        Else
                            'Tipo Factura C
                            .importeBonificacion = Redon(CDec(lin.bonificacion))
                            .importeBonificacionSpecified = .importeBonificacion > 0

                            .precioUnitario = Redon(CDec(lin.precio))
                            ' The other types keep the raw line VAT unrounded and mark it as not
                            ' specified. The discount and unit price are sent as they stand on the
                            ' line.
                            .importeIVA = CDec(lin.iva)
                            .importeIVASpecified = False

                            .precioUnitarioSpecified = .precioUnitario > 0
                            .importeItem = Redon(CDec(lin.v_Subtotal))
                        End If
                    End With
                    lstItems(iCount) = Item
                    iCount += 1
                End If
            Next

            .arrayItems = lstItems

            'Tributos AFIP
            'Importes segun totales por Alicuota
            '------------------------------------------
            'SubTotales por Alicuota
            ' Agrego al array de subTotales de Ivas para mandar a la afip
            Dim subtotalesPorAlicuota =
                (From d In CType(_iFiscal.lstLineasFactura, IList)
                 Group By iva = d.iva
                     Into Group, imp = Sum(CDec(d.TotIvaPeso - d.TotIvaBonif))
                 Where iva <> 0
                 Select iva = Group.First.iva, imp).ToList

            ' The fiscal lines are grouped by VAT rate, each group sums TotIvaPeso minus
            ' TotIvaBonif, and rate 0 is dropped. For example, two 21% lines with 21.00 and 10.50
            ' give one entry of 31.50. The loop fills indexes 0 to Count-1.
            Dim ArraysubtotalesIVA(subtotalesPorAlicuota.Count) As SubtotalIVAType
            iCount = 0
            For Each subTotalIva In subtotalesPorAlicuota
                Dim subTotalIvaAfip As New SubtotalIVAType
                subTotalIvaAfip.codigo = FeTablas.GetAlicuotaIva(Redon(CDec(subTotalIva.iva)))
                subTotalIvaAfip.importe = Redon(subTotalIva.imp)

                ArraysubtotalesIVA(iCount) = subTotalIvaAfip
                iCount += 1
            Next

            ' The array is attached only when at least one nonzero rate exists, so all-zero-rate
            ' lines leave arraySubtotalesIVA unset.
            If subtotalesPorAlicuota.Count > 0 Then
                .arraySubtotalesIVA = ArraysubtotalesIVA
            End If

            'Importes segun totales por suntuario
            '------------------------------------------
            ' Agrego array de otros tributos para mandar a la afip
            Dim TotalesporSuntuario =
               (From d In CType(_iFiscal.lstLineasFactura, IList)
                Group By suntuario = d.suntuario
                    Into Group
                Where suntuario <> 0
                Select suntuario = Group.First.suntuario, imp = Group.Sum(Function(x) CDec(x.TotSuntuarioPeso - x.TotSuntuarioBonif))).ToList

            ' Every entry gets the same code from GetOtrosTributo("", 0), and its amount is the
            ' sum of TotSuntuarioPeso less TotSuntuarioBonif for one suntuario rate.
            Dim Arraytributo(TotalesporSuntuario.Count) As OtroTributoType
            iCount = 0
            For Each fila In TotalesporSuntuario
                Dim otroTributo As New OtroTributoType
                otroTributo.codigo = FeTablas.GetOtrosTributo("", 0)
                otroTributo.importe = Redon(fila.imp)
                Arraytributo(iCount) = otroTributo
                iCount += 1
            Next

            ' The per-rate array and its flag are set only when some line has a nonzero suntuario.
            ' importeOtrosTributos was already taken from v_TotalSuntuarioNeto above, not from
            ' these sums.
            If TotalesporSuntuario.Count > 0 Then
                .arrayOtrosTributos = Arraytributo
                .importeOtrosTributosSpecified = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Sums v_SubtotalBruto over the factura's own lines, skipping those with EstadoFila "D". The
    ''' items come from the fiscal object's list instead, so the totals and the items are drawn from
    ''' different lists.
    ''' </summary>
    Private Function ImporteTotalGravado() As Decimal
        Dim total As Decimal = 0.0
        For Each lin In _factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").ToList
            total += CDec(lin.v_SubtotalBruto)
        Next
        Return total
    End Function
    ''' <summary>
    ''' Always returns 0; the exempt total below behaves the same.
    ''' </summary>
    Private Function ImporteTotalNOGravado() As Decimal
        Dim total As Decimal = 0.0
        Return total
    End Function
    Private Function ImporteTotalExcento() As Decimal
        Dim total As Decimal = 0.0

        Return total
    End Function

    ''' <summary>
    ''' Returns the last authorized number for the voucher's point of sale and type. With no errors,
    ''' it returns the number the service filled in through the ByRef argument. Only the first error
    ''' is examined: code 1502 gives 0, so numbering starts at 1. Any other code throws with every
    ''' error listed, even if a later one is 1502.
    ''' </summary>
    Private Function FE_ConsultarUltimoAutorizado(ByRef ComprobanteCae As ComprobanteType) As Long

        Dim wsMTXCA As New wsmtxcaServicio.MTXCAService()
        Dim ultimoNumComp As Long
        Dim nroComprobante As Long
        Dim ConsultaRequest As New wsmtxcaServicio.ConsultaUltimoComprobanteAutorizadoRequestType()
        Dim errores As wsmtxcaServicio.CodigoDescripcionType()
        Dim evento As New wsmtxcaServicio.CodigoDescripcionType
        Dim mensaje As String

        ConsultaRequest.numeroPuntoVenta = ComprobanteCae.numeroPuntoVenta
        ConsultaRequest.codigoTipoComprobante = ComprobanteCae.codigoTipoComprobante

        wsMTXCA.consultarUltimoComprobanteAutorizado(_objAuthType, ConsultaRequest, nroComprobante, True, errores, evento)

        mensaje = ""

        If Not errores Is Nothing Then
            For Each cmpEvento In errores
                If cmpEvento.codigo = "1502" Then
                    ultimoNumComp = 0
                    Exit For
                End If
                mensaje += vbCrLf & vbCrLf & "Errores: " + String.Join(", ", errores.Select(Function(x) x.codigo & " " & x.descripcion))
                Throw New Exception("Resultado de la Autorización: " & mensaje)
            Next
        Else
            ultimoNumComp = nroComprobante
        End If

        Return ultimoNumComp
    End Function
    ''' <summary>
    ''' Fetches one voucher by point of sale, number and type. The errors and observations the
    ''' service fills in are not inspected; only the returned voucher reaches the caller.
    ''' </summary>
    Private Function FE_ConsultarComprobanteCae(ByVal nroPtoVta As Integer, ByVal nroComprobante As Integer, ByVal codigoTipoCompro As Integer) As wsmtxcaServicio.ComprobanteType

        Dim wsMTXCA As New wsmtxcaServicio.MTXCAService()
        Dim consultaRequest As New wsmtxcaServicio.ConsultaComprobanteRequestType()
        Dim errores As wsmtxcaServicio.CodigoDescripcionType()
        Dim observaciones As wsmtxcaServicio.CodigoDescripcionType()
        Dim evento As New wsmtxcaServicio.CodigoDescripcionType

        consultaRequest.numeroPuntoVenta = nroPtoVta
        consultaRequest.numeroComprobante = nroComprobante
        consultaRequest.codigoTipoComprobante = codigoTipoCompro

        Return wsMTXCA.consultarComprobante(_objAuthType, consultaRequest, observaciones, errores, evento)

    End Function
    ''' <summary>
    ''' Lists the points of sale for the credentials from Inicializar; the event output is
    ''' discarded.
    ''' </summary>
    Private Function FE_ConsultarPuntosVenta() As wsmtxcaServicio.PuntoVentaType()

        Dim wsMTXCA As New wsmtxcaServicio.MTXCAService()
        Dim evento As New wsmtxcaServicio.CodigoDescripcionType

        Return wsMTXCA.consultarPuntosVenta(_objAuthType, evento)

    End Function
    ''' <summary>
    ''' The service result decides the outcome. R throws with the full message, and the caller
    ''' catches it into Errmensaje. O or any other result shows the message in a modal MsgBox, which
    ''' needs an interactive session, and then returns the response.
    ''' </summary>
    Private Function FE_AutorizarComprobanteCae(ByRef ComprobanteCae As ComprobanteType) As wsmtxcaServicio.ComprobanteCAEResponseType

        Dim wsMTXCA As New wsmtxcaServicio.MTXCAService()
        Dim ComprobanteCaeResp As New wsmtxcaServicio.ComprobanteCAEResponseType()
        Dim errores As wsmtxcaServicio.CodigoDescripcionType()
        Dim observaciones As wsmtxcaServicio.CodigoDescripcionType()
        Dim evento As New wsmtxcaServicio.CodigoDescripcionType
        Dim ResultadoFactura As wsmtxcaServicio.ResultadoSimpleType
        Dim mensaje As String

        ResultadoFactura = wsMTXCA.autorizarComprobante(_objAuthType, ComprobanteCae, ComprobanteCaeResp, observaciones, errores, evento)

        Dim rechazado As Boolean = False
        mensaje = ""

        If ResultadoFactura = ResultadoSimpleType.R Then
            mensaje += "Comprobante Rechazado."
            rechazado = True
        ElseIf ResultadoFactura = ResultadoSimpleType.O Then
            mensaje += "Comprobante Autorizado con Observaciones."
        Else
            mensaje += "Comprobante Autorizado."
        End If

        ' The message is built in sections. For example, a rejection with one error reads
        ' "Comprobante Rechazado.", followed by a blank line and "Errores: code description".
        If Not ComprobanteCaeResp Is Nothing Then
            mensaje += vbCrLf & vbCrLf & "Resultados: " & ComprobanteCaeResp.cuit & " " & ComprobanteCaeResp.CAE & " " & ComprobanteCaeResp.numeroComprobante & " " & ComprobanteCaeResp.codigoTipoComprobante
        End If

        If Not errores Is Nothing Then
            mensaje += vbCrLf & vbCrLf & "Errores: " + String.Join(", ", errores.Select(Function(x) x.codigo & " " & x.descripcion))

        End If

        If Not observaciones Is Nothing Then
            mensaje += vbCrLf & vbCrLf & "Observaciones: " + String.Join(", ", observaciones.Select(Function(x) x.codigo & " " & x.descripcion))
        End If


        If rechazado Then
            ComprobanteCaeResp = Nothing
            Throw New Exception("Resultado de la Autorización: " & mensaje)
        Else
            MsgBox("Resultado de la Autorización: " & mensaje)
        End If


        Return ComprobanteCaeResp

    End Function
    ''' <summary>
    ''' Stores the request voucher as JSON, not the service response. It then sets the formatted
    ''' number and the CAE data and updates the factura with the session connection and transaction.
    ''' </summary>
    Private Sub FE_GuardarResponse(ByRef ComprobanteCae As ComprobanteType,
                                   ByRef ComprobanteCaeResp As ComprobanteCAEResponseType)

        _factura.fe_response = JsonConvert.SerializeObject(ComprobanteCae)
        ' Point of sale 2 and number 42 become "0002-00000042".
        _factura.nro_factura = CerosAIzq(CStr(ComprobanteCae.numeroPuntoVenta), 4, "0", True) & "-" &
                                 CerosAIzq(CStr(ComprobanteCae.numeroComprobante), 8, "0", True)
        ' CDec throws if the returned CAE is not numeric; the CAE due date is stored as text.
        _factura.setAdicional("fe_cae", CDec(ComprobanteCaeResp.CAE))
        _factura.setAdicional("fe_cae_vto", CStr(ComprobanteCaeResp.fechaVencimientoCAE))

        _factura.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
    End Sub
    ''' <summary>
    ''' Funcion para Redondear un decimal de 2 digitos solamente.
    ''' </summary>
    ''' <param name="Valor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Redon(ByVal Valor As Decimal) As Decimal
        'Tenemos que redondear en 2 decimales, pero usando el criterio bancario
        '(si el original es .5, siempre usar el par más cercano).

        'Redondear en 2 (en la suma puede agregar residuos muy chicos).
        '.525 queda en .52: cercano al par.
        '.535 queda en .54: cercano al par.
        'Con toRound pasa esto:
        '.525 queda en .53.
        '.535 queda en .54.

        Return Math.Round(Valor, 2, MidpointRounding.ToEven)

    End Function
    ''' <summary>
    ''' Collects every failed check before throwing once. The messages are joined with no separator
    ''' between them.
    ''' </summary>
    Private Sub FE_ValidarDatos(ByVal comprobanteCae As ComprobanteType)
        Dim errorMsg As String = String.Empty
        Dim hayErrores As Boolean = False
        With comprobanteCae
            If .codigoTipoComprobante = 0 Then
                errorMsg &= "Tipo de comprobante inválido"
                hayErrores = True
            End If

            If .numeroPuntoVenta = 0 Then
                errorMsg &= "Punto de Venta inválido"
                hayErrores = True
            End If

            ' Xor fails only when exactly one of the two is 0. For example, type 80 with number 0
            ' fails, while both 0 or both set pass.
            If .codigoTipoDocumento = 0 Xor .numeroDocumento = 0 Then
                errorMsg &= "Tipo o número de documento inválido: Si se informa uno, se deben informar ambos."
                hayErrores = True
            End If

            If String.IsNullOrWhiteSpace(.codigoMoneda) Then
                errorMsg &= "Código de moneda inválido"
                hayErrores = True
            End If

            If .codigoConcepto = 0 Then
                errorMsg &= "Código de concepto inválido"
                hayErrores = True
            End If
        End With

        If hayErrores Then
            Throw New Exception("Error de validación de datos: " & vbCrLf & errorMsg)
        End If
    End Sub
    ''' <summary>
    ''' Builds a wsfev1 VAT entry with Id fixed at 5, base and amount rounded to 2 decimals and then
    ''' converted to Double. Descripcion and Cantidad do not affect the result.
    ''' </summary>
    Private Function Imprimir_Item(ByVal Descripcion As String, ByVal Cantidad As Integer, ByVal varIva As Decimal, ByVal varImpNeto As Decimal) As modFiscal.wsfev1.AlicIva
        Dim varTasaIVA As modFiscal.wsfev1.AlicIva
        varTasaIVA = New modFiscal.wsfev1.AlicIva() With {
            .Id = 5,
            .BaseImp = CDbl(Redon(varImpNeto)),
            .Importe = CDbl(Redon(varIva))
        }
        Return varTasaIVA
    End Function

End Class
