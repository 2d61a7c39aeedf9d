' Requests a CAE for an invoice from the wsmtxca web service and writes the result back onto the
' invoice. Inicializar gets a token and signature through ClsWsAA and keeps them in an auth object
' that every later service call sends, so it must run before FE_AbreDocumento. FE_AbreDocumento
' stores the invoice and fiscal helper in fields and builds the request from them. It then
' validates the required fields, asks the service to authorize the request, and saves the number,
' CAE and expiry in the session transaction. Any failure in that sequence is reported through
' Errmensaje and a False result.
Imports System.Math
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols
Imports modEntities
Imports modFunciones

Public Class ClsWsmtxca


  ''' <summary>
  ''' Replaced in Inicializar with the represented CUIT (dashes removed), the sign and the token.
  ''' Every service call below sends this object, so a call made before Inicializar sends the
  ''' default, unfilled one.
  ''' </summary>
  Private _objAuthType As New wsmtxcaServicio.AuthRequestType
  ''' <summary>
  ''' Set by FE_AbreDocumento before the request is built. The loading, totals and saving methods
  ''' read these fields instead of taking them as arguments.
  ''' </summary>
  Private _factura As factura

  Private _iFiscal As ClsFiscal


  ''' <summary>
  ''' Holds the message of the last failed FE_AbreDocumento. A later success does not clear it.
  ''' </summary>
  Public Property Errmensaje As String

  ''' <summary>
  ''' Returns True or throws. The access ticket is asked for the service name "wsmtxca". The catch
  ''' throws a new exception that carries only the inner message, so callers get the text but not
  ''' the original exception type.
  ''' </summary>
  Public Function Inicializar(
                             ByVal strUrlWsaaWsdl As String,
                             ByVal strIdServicioNegocio As String,
                             ByVal strRutaCertSigner As String,
                             ByVal strPassword As String,
                             ByVal strProxy As String,
                             ByVal strProxyUser As String,
                             ByVal strProxyPassword As String,
                             ByVal blnVerboseMode As String
                             ) As Boolean


    Try
      ' Obtiene Ticket de Acceso
      Dim WSAA As New ClsWsAA()
      WSAA.Inicializar(strUrlWsaaWsdl, "wsmtxca", strRutaCertSigner, strPassword, strProxy, strProxyUser, strProxyPassword, blnVerboseMode)

      _objAuthType = New wsmtxcaServicio.AuthRequestType With {
        .cuitRepresentada = ClsVariablesSesion.Instancia.Empresa.cuit.Replace("-", ""),
        .sign = WSAA.Sign,
        .token = WSAA.Token
        }

    Catch excepcionAlInicializar As Exception
      Throw New Exception(excepcionAlInicializar.Message)
    End Try

    Return True

  End Function

  ''' <summary>
  ''' The steps must run in this order. Loading queries the last number with the auth object and
  ''' fills the request, validation then checks it, and only an authorization that did not throw
  ''' reaches the save. A rejected voucher therefore never updates the invoice. Any exception,
  ''' rejection included, ends in False with Errmensaje set.
  ''' </summary>
  Public Function FE_AbreDocumento(tComprobante As String, fac As factura, iFiscal As ClsFiscal) As Boolean

    _iFiscal = iFiscal
    _factura = fac


    Try

      'Carga los datos de la FC a partir de la Factura 
      Dim ComprobanteCae As New wsmtxcaServicio.ComprobanteType

      FE_CargarComprobanteCae(ComprobanteCae)
      FE_ValidarDatos(ComprobanteCae)
      Dim ComprobanteCaeResp As wsmtxcaServicio.ComprobanteCAEResponseType = FE_AutorizarComprobanteCae(ComprobanteCae)

      FE_GuardarResponse(ComprobanteCae, ComprobanteCaeResp)

    Catch ex As Exception
      Errmensaje = ex.Message
      Return False
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Fills the header, items, IVA subtotals and other taxes from _factura and _iFiscal. The voucher
  ''' number comes from the service, not from the invoice.
  ''' </summary>
  Private Sub FE_CargarComprobanteCae(ByRef ComprobanteCae As wsmtxcaServicio.ComprobanteType)
    Dim i As Integer
    Dim detalleArray() As wsmtxcaServicio.ItemType

    Dim tIva_Array() As wsmtxcaServicio.SubtotalIVAType
    Dim tOtrosTributos_Array() As wsmtxcaServicio.OtroTributoType

    Dim varImpIva_Acum As Decimal
    Dim varConcepto As Integer

    Dim varImporteTotal As Decimal
    Dim varImporteOtrosTributos As Decimal


    ' Count of all fiscal lines, used to size the item array.
    i = _iFiscal.lstLineasFactura.count 'cantidad de ítems

    'Carga de encabezado
    With ComprobanteCae
      .codigoTipoComprobante = FeTablas.GetCodigoTipoComprobante(_factura, "")
      .numeroPuntoVenta = _factura.Pto_vta.nro

      Dim n As Int32 = _factura.nro_factura.IndexOf("-")
      ' Depends on the type and point of sale set just above, because the query uses them. For
      ' example, a last authorized number of 41 gives 42, and when the query returns 0 the number
      ' becomes 1.
      .numeroComprobante = FE_ConsultarUltimoAutorizado(ComprobanteCae) + 1


      .fechaEmision = _factura.fecha

      ' XmlSerializer leaves out an optional value element whose Specified flag is False, so each
      ' flag decides whether its field is sent at all.
      .fechaEmisionSpecified = True

      .codigoTipoDocumento = FeTablas.GetCodigoTipoDoc(_factura)

      Dim lngNroDoc As Long = 0

      ' Dashes are removed first. A non-numeric document leaves the number at 0, which
      ' FE_ValidarDatos accepts only when the document type code is also 0.
      Dim strNroDoc As String = _iFiscal.getDocumento.Replace("-", "")
      If IsNumeric(strNroDoc) Then
        lngNroDoc = CLng(strNroDoc)
      End If

      .numeroDocumento = lngNroDoc
      .codigoTipoDocumentoSpecified = True
      .numeroDocumentoSpecified = True

      'importes generales
      varImporteTotal = _factura.v_TotalFactura
      varImporteOtrosTributos = _factura.v_TotalSuntuario

      ' The taxed amount comes from the line subtotals. No-gravado and exempt are always 0 here,
      ' so their elements are never sent and the subtotal equals the taxed amount.
      .importeGravado = Redon(ImporteTotalGravado)
      .importeGravadoSpecified = (.importeGravado > 0)
      .importeNoGravado = Redon(ImporteTotalNOGravado)
      .importeNoGravadoSpecified = (.importeNoGravado > 0)
      .importeExento = Redon(ImporteTotalExcento)
      .importeExentoSpecified = (.importeExento > 0)

      .importeSubtotal = Redon(.importeGravado + .importeNoGravado + .importeExento)

      .importeOtrosTributos = Redon(varImporteOtrosTributos)

      .importeTotal = Redon(varImporteTotal)

      ' Currency code 1 with a fixed rate of 1.
      .codigoMoneda = FeTablas.GetCodigoMoneda(1)
      .cotizacionMoneda = 1

      .observaciones = _factura.observacion.Trim

      'Tipos
      '1 = Productos
      '2 = Servicios
      '3 = Productos y Servicios
      varConcepto = 3
      ' Concept 1 when every line has a product or stock product id, 2 when no line has either,
      ' otherwise it stays 3. For example, one product line plus one line with both ids 0 gives 3.
      ' An empty line list passes neither test and stays 3.
      If _factura.lst_FacturaLinea.Exists(Function(x) x.producto_id > 0 Or x.producto_stk_id > 0) And
          Not _factura.lst_FacturaLinea.Exists(Function(x) x.producto_id = 0 And x.producto_stk_id = 0) Then
        varConcepto = 1

      ElseIf Not _factura.lst_FacturaLinea.Exists(Function(x) x.producto_id > 0 Or x.producto_stk_id > 0) And
          _factura.lst_FacturaLinea.Exists(Function(x) x.producto_id = 0 And x.producto_stk_id = 0) Then

        varConcepto = 2
      End If

      .codigoConcepto = varConcepto

      'fecha de servicio es obligatorio para servicios y productos y servicios
      If {2, 3}.Contains(varConcepto) Then
        .fechaServicioDesde = _factura.fecha
        .fechaServicioHasta = _factura.fecha

        ' For concepts 2 and 3 both service dates are the invoice date. The due date falls back to
        ' the invoice date when vencimiento holds the default value for its type.
        .fechaVencimientoPago = IIf(_factura.vencimiento = dbCOLUMNS.getDefaultValue(_factura.vencimiento.GetType), _factura.fecha, _factura.vencimiento)

        .fechaServicioDesdeSpecified = True
        .fechaServicioHastaSpecified = True
        .fechaVencimientoPagoSpecified = True

      End If

      'Carga el detalle de la factura
      ReDim detalleArray(i - 1)

      Dim pos As Integer = 0

      For Each lineaF In _iFiscal.lstLineasFactura

        ' Only lines with a positive discounted price become items.
        If lineaF.v_PrecioBonificado > 0 Then

          Dim detalle As New wsmtxcaServicio.ItemType

          With detalle
            .unidadesMtxSpecified = True
            .unidadesMtx = 1

            .codigoMtx = lineaF.v_CodigoBarra
            .codigoUnidadMedida = FeTablas.GetCodigoUnidad(lineaF.magnitud)

            'codigo es obligatorio
            'codigoMtx debe tener contenido si no envío código
            If String.IsNullOrWhiteSpace(lineaF.v_CodigoBarra) Then
              ' With no barcode, the code is built from the description through CerosAIzq with
              ' width 8 and a space. It is copied into codigoMtx so both fields have content.
              .codigo = FuncUtiles.CerosAIzq(lineaF.descripcion, 8, " ", True)
              .codigoMtx = .codigo
            Else
              .codigo = lineaF.v_CodigoBarra
            End If

            .descripcion = lineaF.descripcion
            .cantidad = lineaF.cantidad
            .cantidadSpecified = True
            .codigoCondicionIVA = FeTablas.GetAlicuotaIva(Redon(lineaF.iva))

            ' For type codes 1, 2 and 3 the price is sent net of IVA: a price of 121 at 21% gives
            ' 121 / 1.21 = 100. The discount and the IVA amount each have the IVA on the discount
            ' subtracted.
            If {1, 2, 3}.Contains(ComprobanteCae.codigoTipoComprobante) Then 'Factura A o B

              .importeBonificacion = Redon(lineaF.bonificacion - lineaF.TotIvaBonif)
              .importeBonificacionSpecified = .importeBonificacion > 0

              .precioUnitario = Redon(lineaF.precio / (1 + (lineaF.iva / 100)))

              .importeIVA = Redon(lineaF.TotIvaPeso - lineaF.TotIvaBonif)
              .importeIVASpecified = True

              .precioUnitarioSpecified = .precioUnitario > 0

              Dim varIvaIndice = .precioUnitario / (lineaF.iva / 100)

              .importeItem = Redon(lineaF.v_Subtotal)

            Else 'Factura C u otro tipo

              ' Other types send the gross price and discount. importeIVA is assigned, but its
              ' Specified flag is False, so it is not serialized.
              .importeBonificacion = Redon(lineaF.bonificacion)
              .importeBonificacionSpecified = .importeBonificacion > 0

              .precioUnitario = Redon(lineaF.precio)

              .importeIVA = lineaF.iva
              .importeIVASpecified = False

              .precioUnitarioSpecified = .precioUnitario > 0

              .importeItem = Redon(lineaF.v_Subtotal)
            End If

          End With

          detalleArray(pos) = detalle
          pos += 1
        End If

      Next


      .arrayItems = detalleArray

      'Carga de ventas Tipo de IVA e importe
      Dim agrupadoXivaLst = (From d In _iFiscal.lstLineasFactura _
                             Group d By iva = d.iva Into impIva = Sum(CDec(d.TotIvaPeso - d.TotIvaBonif)) Where (iva <> 0)).ToList


      ' Lines are grouped by IVA rate, rate 0 left out, each group summing TotIvaPeso minus
      ' TotIvaBonif. For example, two 21% lines with 10 and 5 and one 10.5% line with 3 give
      ' entries of 15 and 3.
      ReDim tIva_Array(agrupadoXivaLst.Count)

      pos = 0
      For Each fila In agrupadoXivaLst
        varImpIva_Acum = Redon(fila.impIva)

        Dim tIva = New wsmtxcaServicio.SubtotalIVAType With {
          .codigo = FeTablas.GetAlicuotaIva(Redon(fila.iva)),
          .importe = varImpIva_Acum
          }

        tIva_Array(pos) = tIva
        pos += 1
      Next

      ' Subtotals are attached only when at least one nonzero rate exists.
      If agrupadoXivaLst.Count > 0 Then
        .arraySubtotalesIVA = tIva_Array
      End If

      ' Same grouping by suntuario, with zero left out. Every group gets the code returned by
      ' GetOtrosTributo("", 0).
      Dim agrupadoXsuntLst = (From d In _iFiscal.lstLineasFactura _
                                 Group d By suntuario = d.suntuario Into impSuntuario = Sum(CDec(d.TotSuntuarioPeso)) Where (suntuario <> 0)).ToList
      ReDim tOtrosTributos_Array(agrupadoXsuntLst.Count)

      pos = 0
      For Each fila In agrupadoXsuntLst
        Dim impSuntuario As Integer = Redon(fila.impSuntuario)

        Dim otroTributo As New wsmtxcaServicio.OtroTributoType With {
        .codigo = FeTablas.GetOtrosTributo("", 0),
        .importe = impSuntuario
        }

        tOtrosTributos_Array(pos) = otroTributo
        pos += 1
      Next

      ' The other-taxes total is flagged only when groups exist. Otherwise importeOtrosTributos is
      ' filled but not sent.
      If agrupadoXsuntLst.Count > 0 Then
        .arrayOtrosTributos = tOtrosTributos_Array
        .importeOtrosTributosSpecified = True
      End If

    End With
  End Sub

  ''' <summary>
  ''' Sums v_SubtotalBruto over invoice lines whose EstadoFila is not "D". The sum is unrounded, and
  ''' the caller rounds it.
  ''' </summary>
  Private Function ImporteTotalGravado() As Decimal
    ImporteTotalGravado = 0
    For Each d In _factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").ToList
      ImporteTotalGravado += d.v_SubtotalBruto
    Next
    Return ImporteTotalGravado
  End Function

  Private Function ImporteTotalNOGravado() As Decimal
    ImporteTotalNOGravado = 0

    Return ImporteTotalNOGravado
  End Function

  Private Function ImporteTotalExcento() As Decimal
    ImporteTotalExcento = 0

    Return ImporteTotalExcento
  End Function

  ''' <summary>
  ''' Asks for the last authorized number for the request's point of sale and type. With no error
  ''' list, the service value is returned. Otherwise the first listed error decides: code "1502"
  ''' returns 0 so numbering starts at 1, and any other code throws with every code and description.
  ''' An empty error array returns 0.
  ''' </summary>
  Private Function FE_ConsultarUltimoAutorizado(ByRef ComprobanteCae As wsmtxcaServicio.ComprobanteType) As Long
    Dim wsService As New wsmtxcaServicio.MTXCAService()
    Dim ultimoNumComp As Long
    Dim consultaRequest As New wsmtxcaServicio.ConsultaUltimoComprobanteAutorizadoRequestType

    Dim ListaErrores() As wsmtxcaServicio.CodigoDescripcionType = Nothing
    Dim evento As New wsmtxcaServicio.CodigoDescripcionType

    consultaRequest.numeroPuntoVenta = ComprobanteCae.numeroPuntoVenta
    consultaRequest.codigoTipoComprobante = ComprobanteCae.codigoTipoComprobante

    wsService.consultarUltimoComprobanteAutorizado(
                                                   _objAuthType,
                                                   consultaRequest,
                                                   ultimoNumComp,
                                                   True,
                                                   ListaErrores,
                                                   evento
                                                  )

    ' Muestra Resultados de la Autorización
    Dim mensaje As String = ""

    If ListaErrores Is Nothing Then
      Return ultimoNumComp
    End If

    For Each err As wsmtxcaServicio.CodigoDescripcionType In ListaErrores
      If err.codigo = "1502" Then
        Return 0
      End If

      mensaje &= vbCrLf & vbCrLf & "Errores: " & String.Join(", ", ListaErrores.Select(Function(x) x.codigo & " " & x.descripcion))
      Throw New Exception("Resultado de la Autorización: " & mensaje)
    Next

    Return 0
  End Function


  ''' <summary>
  ''' Looks up one voucher by point of sale, number and type code, and returns what the service
  ''' gives back.
  ''' </summary>
  Private Function FE_ConsultarComprobanteCae(ByVal nroPtoVta As Integer, ByVal nroComprobante As Integer, ByVal codigoTipoCompro As Integer) As wsmtxcaServicio.ComprobanteType
    Dim wsService As New wsmtxcaServicio.MTXCAService
    Dim consultaRequest As New wsmtxcaServicio.ConsultaComprobanteRequestType
    Dim comprobante As New wsmtxcaServicio.ComprobanteType()
    Dim ListaErrores() As wsmtxcaServicio.CodigoDescripcionType = Nothing
    Dim observaciones() As wsmtxcaServicio.CodigoDescripcionType = Nothing
    Dim evento As New wsmtxcaServicio.CodigoDescripcionType

    consultaRequest.numeroPuntoVenta = nroPtoVta
    consultaRequest.numeroComprobante = nroComprobante
    consultaRequest.codigoTipoComprobante = codigoTipoCompro

    comprobante = wsService.consultarComprobante(_objAuthType, consultaRequest, observaciones, ListaErrores, evento)

    ' Muestra Resultados de la Autorización
    Dim mensaje As String = ""
    If ListaErrores Is Nothing Then
      Return comprobante
    End If

    Return comprobante
  End Function


  ''' <summary>
  ''' Returns the service's list of points of sale for the CUIT in the auth object.
  ''' </summary>
  Private Function FE_ConsultarPuntosVenta() As wsmtxcaServicio.PuntoVentaType()
    Dim wsService As New wsmtxcaServicio.MTXCAService()
    Dim pto As New wsmtxcaServicio.PuntoVentaType()
    Dim evento As New wsmtxcaServicio.CodigoDescripcionType()

    Dim puntosVenta As wsmtxcaServicio.PuntoVentaType() = wsService.consultarPuntosVenta(_objAuthType, evento)

    Return puntosVenta


  End Function

  ''' <summary>
  ''' A result of R throws with the built message, so FE_AbreDocumento reports it and skips the
  ''' save. O or any other result shows the message in a blocking MsgBox and returns the response.
  ''' The message adds the response fields, errors and observations when present.
  ''' </summary>
  Private Function FE_AutorizarComprobanteCae(ByRef ComprobanteCae As wsmtxcaServicio.ComprobanteType) As wsmtxcaServicio.ComprobanteCAEResponseType

    Dim wsService As New wsmtxcaServicio.MTXCAService()
    Dim ComprobanteCaeResp As New wsmtxcaServicio.ComprobanteCAEResponseType()

    Dim listaObservaciones() As wsmtxcaServicio.CodigoDescripcionType = Nothing
    Dim listaErrores() As wsmtxcaServicio.CodigoDescripcionType = Nothing
    Dim evento As New wsmtxcaServicio.CodigoDescripcionType
    Dim Result As wsmtxcaServicio.ResultadoSimpleType


    Result = wsService.autorizarComprobante(_objAuthType, ComprobanteCae, ComprobanteCaeResp, listaObservaciones, listaErrores, evento)



    ' Muestra Resultados de la Autorización

    Dim rechazado As Boolean = False
    Dim mensaje As String = ""

    If Result = wsmtxcaServicio.ResultadoSimpleType.R Then
      mensaje &= "Comprobante Rechazado."
      rechazado = True
    ElseIf Result = wsmtxcaServicio.ResultadoSimpleType.O Then
      mensaje &= "Comprobante Autorizado con Observaciones."
    Else
      mensaje &= "Comprobante Autorizado."
    End If

    If ComprobanteCaeResp IsNot Nothing Then
      mensaje &= vbCrLf & vbCrLf & "Resultados: " & ComprobanteCaeResp.cuit & " " & ComprobanteCaeResp.CAE & " " & ComprobanteCaeResp.numeroComprobante & " " & ComprobanteCaeResp.codigoTipoComprobante
    End If

    If listaErrores IsNot Nothing Then
      mensaje &= vbCrLf + vbCrLf + "Errores: " + String.Join(", ", listaErrores.Select(Function(x) x.codigo & " " & x.descripcion))
    End If

    If listaObservaciones IsNot Nothing Then
      mensaje &= vbCrLf + vbCrLf + "Observaciones: " + String.Join(", ", listaObservaciones.Select(Function(x) x.codigo & " " & x.descripcion))
    End If


    If rechazado Then
      ComprobanteCaeResp = Nothing
      Throw New Exception("Resultado de la Autorización: " & mensaje)
    End If

    MsgBox("Resultado de la Autorización: " & mensaje)

    Return ComprobanteCaeResp

  End Function

  ''' <summary>
  ''' Stores the sent request as JSON in fe_response. It rebuilds nro_factura from the point of sale
  ''' (width 4) and the number (width 8) joined by "-". The CAE is saved as Decimal and its expiry
  ''' as a string in additional fields, and the invoice is updated with the session connection and
  ''' transaction. CDec throws on a non-numeric CAE, which FE_AbreDocumento turns into False.
  ''' </summary>
  Private Sub FE_GuardarResponse(ByRef ComprobanteCae As wsmtxcaServicio.ComprobanteType, ByRef ComprobanteCaeResp As wsmtxcaServicio.ComprobanteCAEResponseType)

    _factura.fe_response = Newtonsoft.Json.JsonConvert.SerializeObject(ComprobanteCae)
    _factura.nro_factura = FuncUtiles.CerosAIzq(ComprobanteCae.numeroPuntoVenta, 4, "0", True) &
                          "-" &
                          FuncUtiles.CerosAIzq(ComprobanteCae.numeroComprobante, 8, "0", True)
    _factura.setAdicional("fe_cae", CDec(ComprobanteCaeResp.CAE))
    _factura.setAdicional("fe_cae_vto", CStr(ComprobanteCaeResp.fechaVencimientoCAE))

    _factura.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)

    Dim deserializeComprobante As New wsmtxcaServicio.ComprobanteType
    deserializeComprobante = Newtonsoft.Json.JsonConvert.DeserializeObject(Of wsmtxcaServicio.ComprobanteType)(_factura.fe_response)
  End Sub


  ''' <summary>
  ''' Two decimals with banker's rounding: 2.345 gives 2.34, 2.355 gives 2.36 and 2.3451 gives 2.35.
  ''' </summary>
  Private Function Redon(Valor As Decimal) As Decimal
    Return Math.Round(Valor, 2, MidpointRounding.ToEven)
  End Function

  ''' <summary>
  ''' Runs every check before throwing once, so the message lists all problems found.
  ''' </summary>
  Private Sub FE_ValidarDatos(comprobanteCae As wsmtxcaServicio.ComprobanteType)

    Dim msgError As String = ""
    Dim error_identificado As Boolean = False

    With comprobanteCae

      If .codigoTipoComprobante = 0 Then
        msgError &= "Tipo de comprobante inválido"
        error_identificado = True
      End If

      If .numeroPuntoVenta = 0 Then
        msgError &= "Punto de Venta inválido"
        error_identificado = True
      End If

      ' Xor fails only when exactly one of the two is zero. Both zero or both set pass.
      If (.codigoTipoDocumento = 0 Xor .numeroDocumento = 0) Then
        msgError &= "Tipo o número de documento inválido: Si se informa uno, se deben informar ambos."
        error_identificado = True
      End If

      If String.IsNullOrWhiteSpace(.codigoMoneda) Then
        msgError &= "Código de moneda inválido"
        error_identificado = True
      End If

      If .codigoConcepto = 0 Then
        msgError &= "Código de concepto inválido"
        error_identificado = True
      End If

    End With

    If error_identificado Then
      Throw New Exception("Error de validación de datos: " & vbCrLf & msgError)
    End If

  End Sub


  ''' <summary>
  ''' Builds a wsfev1.AlicIva with a fixed Id of 5 and a rounded base and IVA amount. Description
  ''' and quantity are not read.
  ''' </summary>
  Private Function Imprimir_Item(Descripcion As String, Cantidad As Int32, varIva As Decimal, varImpNeto As Decimal) As wsfev1.AlicIva

    Dim totalIvaItemArray As New wsfev1.AlicIva

    With totalIvaItemArray
      .Id = 5
      .BaseImp = Redon(varImpNeto)
      .Importe = Redon(varIva)
    End With

    Return totalIvaItemArray
  End Function
End Class
