' Stands in for ARCA's WSMTXCA (electronic vouchers with item detail): consultarUltimoComprobanteAutorizado
' and autorizarComprobante. It checks numbering, items, IVA subtotals and totals the way the client
' builds them, grants CAEs and keeps the last number per CUIT, point of sale and voucher type in memory.
Module Wsmtxca
    Public ReadOnly Ns As XNamespace = "http://impl.service.wsmtxca.afip.gov.ar/service/"
    Private ReadOnly Ultimos As New Dictionary(Of String, Long)   ' cuit|puntoVenta|tipo -> last number

    Function Atender(p As XElement) As XElement
        Dim op = p.Name.LocalName
        ' Other WSMTXCA operations, such as dummy and consultarComprobante, get Nothing here,
        ' while ARCA's service answers them.
        If op <> "consultarUltimoComprobanteAutorizadoRequest" AndAlso op <> "autorizarComprobanteRequest" Then Return Nothing
        Dim cuit = Txt(p, "authRequest/cuitRepresentada")
        Dim v = Wsaa.Validar(Txt(p, "authRequest/token"), Txt(p, "authRequest/sign"), cuit, "wsmtxca")
        Dim errores As New List(Of XElement)
        If v.Codigo <> 0 Then errores.Add(CodigoDescripcion(v.Codigo, v.Mensaje))

        If op = "consultarUltimoComprobanteAutorizadoRequest" Then
            Dim req = Hijo(p, "consultaUltimoComprobanteAutorizadoRequest"), ultimo As Long
            If errores.Count = 0 AndAlso Not Ultimos.TryGetValue(cuit & "|" & Num(req, "numeroPuntoVenta") & "|" & Num(req, "codigoTipoComprobante"), ultimo) Then
                errores.Add(CodigoDescripcion(1502, "No existen comprobantes autorizados para el punto de venta " & Num(req, "numeroPuntoVenta") & " y el tipo de comprobante " & Num(req, "codigoTipoComprobante")))
            End If
            Return New XElement(Ns + "consultarUltimoComprobanteAutorizadoResponse",
                If(errores.Count = 0, New XElement("numeroComprobante", ultimo), Nothing), Lote("arrayErrores", errores))
        End If

        Dim c = Hijo(p, "comprobanteCAERequest")
        Dim tipo = Num(c, "codigoTipoComprobante"), pv = Num(c, "numeroPuntoVenta"), nro = Num(c, "numeroComprobante")
        Dim clave = cuit & "|" & pv & "|" & tipo, ultimoNro As Long
        Ultimos.TryGetValue(clave, ultimoNro)
        Dim obs As New List(Of XElement)
        If errores.Count = 0 Then
            If nro <> ultimoNro + 1 Then errores.Add(CodigoDescripcion(1503, "El numeroComprobante " & nro & " no es el proximo a autorizar (" & (ultimoNro + 1) & ")"))
            Dim items = Lista(c, "arrayItems", "item"), subtotales = Lista(c, "arraySubtotalesIVA", "subtotalIVA")
            Dim ivaTotal = subtotales.Sum(Function(s) Dec(s, "importe")), otros = Dec(c, "importeOtrosTributos")
            ' Each item and each subtotal is rounded to cents on its own, so the sums may drift by a cent per item.
            Dim tol = 0.01D * Math.Max(1, items.Count)
            If Math.Abs(Dec(c, "importeSubtotal") - (Dec(c, "importeGravado") + Dec(c, "importeNoGravado") + Dec(c, "importeExento"))) > 0.01D Then
                errores.Add(CodigoDescripcion(1504, "El importeSubtotal debe ser igual a importeGravado + importeNoGravado + importeExento"))
            End If
            If Math.Abs(Dec(c, "importeTotal") - (Dec(c, "importeSubtotal") + ivaTotal + otros)) > tol Then
                errores.Add(CodigoDescripcion(1505, "El importeTotal debe ser igual a importeSubtotal + la suma de arraySubtotalesIVA + importeOtrosTributos"))
            End If
            If Math.Abs(Lista(c, "arrayOtrosTributos", "otroTributo").Sum(Function(t) Dec(t, "importe")) - otros) > 0.01D Then
                errores.Add(CodigoDescripcion(1506, "La suma de los importes de arrayOtrosTributos debe ser igual a importeOtrosTributos"))
            End If
            If items.Count = 0 OrElse Math.Abs(items.Sum(Function(i) Dec(i, "importeItem")) - Dec(c, "importeTotal")) > tol Then
                errores.Add(CodigoDescripcion(1507, "La suma de los importeItem de arrayItems debe ser igual al importeTotal"))
            End If
            ' Types 1, 2 and 3 carry items without IVA plus their importeIVA; the others carry prices with IVA.
            Dim sinIva = {1L, 2L, 3L}.Contains(tipo)
            If sinIva AndAlso Math.Abs(items.Sum(Function(i) Dec(i, "importeIVA")) - ivaTotal) > tol Then
                errores.Add(CodigoDescripcion(1508, "La suma de los importeIVA de los items debe ser igual a la suma de arraySubtotalesIVA"))
            End If
            If {2L, 3L, 7L, 8L, 12L, 13L, 52L, 53L}.Contains(tipo) AndAlso Lista(c, "arrayComprobantesAsociados", "comprobanteAsociado").Count = 0 Then
                errores.Add(CodigoDescripcion(1509, "Las notas de debito y credito deben informar arrayComprobantesAsociados"))
            End If
            For Each i In items
                Dim calculado = Dec(i, "cantidad") * Dec(i, "precioUnitario") - Dec(i, "importeBonificacion") + If(sinIva, Dec(i, "importeIVA"), 0D)
                If Math.Abs(calculado - Dec(i, "importeItem")) > 0.01D + Math.Abs(Dec(i, "cantidad")) * 0.005D Then
                    obs.Add(CodigoDescripcion(1510, "Item " & Txt(i, "codigo") & ": importeItem " & Dec(i, "importeItem") & " difiere de cantidad x precioUnitario - importeBonificacion" & If(sinIva, " + importeIVA", "") & " (" & calculado & ")"))
                End If
            Next
        End If

        Dim respuesta As XElement = Nothing
        If errores.Count = 0 Then
            Dim emision = Date.ParseExact(Left(Txt(c, "fechaEmision"), 10), "yyyy-MM-dd", CultureInfo.InvariantCulture)
            Ultimos(clave) = nro
            respuesta = New XElement("comprobanteResponse",
                New XElement("cuit", cuit), New XElement("codigoTipoComprobante", tipo), New XElement("numeroPuntoVenta", pv),
                New XElement("numeroComprobante", nro), New XElement("fechaEmision", emision.ToString("yyyy-MM-dd")),
                New XElement("CAE", NuevoCae()), New XElement("fechaVencimientoCAE", emision.AddDays(10).ToString("yyyy-MM-dd")))
        End If
        Return New XElement(Ns + "autorizarComprobanteResponse",
            New XElement("resultado", If(errores.Count > 0, "R", If(obs.Count > 0, "O", "A"))),
            respuesta, Lote("arrayObservaciones", obs), Lote("arrayErrores", errores))
    End Function

    Private Function CodigoDescripcion(codigo As Integer, descripcion As String) As XElement
        Return New XElement("codigoDescripcion", New XElement("codigo", codigo), New XElement("descripcion", descripcion))
    End Function

    Private Function Lote(nombre As String, items As List(Of XElement)) As XElement
        Return If(items.Count = 0, Nothing, New XElement(nombre, items))
    End Function
End Module
