' Stands in for ARCA's WSFEv1 (electronic vouchers without item detail): FEDummy,
' FECompUltimoAutorizado, FECAESolicitar, FECompConsultar and FEParamGetCondicionIvaReceptor.
' It checks each voucher, grants CAEs, and keeps the last number and the granted vouchers in memory.
Module Wsfev1
    Public ReadOnly Ns As XNamespace = "http://ar.gov.afip.dif.FEV1/"
    Private ReadOnly Ultimos As New Dictionary(Of String, Long)       ' cuit|ptoVta|cbteTipo -> last number
    Private ReadOnly Otorgados As New Dictionary(Of String, XElement)  ' cuit|ptoVta|cbteTipo|nro -> ResultGet

    ' ARCA's receptor IVA conditions and the voucher classes each is valid for.
    Private ReadOnly Condiciones As (Id As Integer, Desc As String, Clases As String)() = {
        (1, "IVA Responsable Inscripto", "A/M/C"), (4, "IVA Sujeto Exento", "B/C"), (5, "Consumidor Final", "B/C"),
        (6, "Responsable Monotributo", "A/M/C"), (7, "Sujeto No Categorizado", "B/C"), (8, "Proveedor del Exterior", "B/C"),
        (9, "Cliente del Exterior", "B/C"), (10, "IVA Liberado - Ley N° 19.640", "B/C"), (13, "Monotributista Social", "A/M/C"),
        (15, "IVA No Alcanzado", "B/C"), (16, "Monotributo Trabajador Independiente Promovido", "A/M/C")}

    Function Atender(p As XElement) As XElement
        Dim op = p.Name.LocalName
        If op = "FEDummy" Then
            Return Respuesta(op, New XElement(Ns + "AppServer", "OK"), New XElement(Ns + "DbServer", "OK"), New XElement(Ns + "AuthServer", "OK"))
        End If
        ' Other WSFEv1 operations, such as FEParamGetTiposCbte, get Nothing here, while ARCA's
        ' service answers them.
        If Not {"FECompUltimoAutorizado", "FECAESolicitar", "FECompConsultar", "FEParamGetCondicionIvaReceptor"}.Contains(op) Then Return Nothing
        Dim cuit = Txt(p, "Auth/Cuit")
        Dim v = Wsaa.Validar(Txt(p, "Auth/Token"), Txt(p, "Auth/Sign"), cuit, "wsfe")
        Dim errores As New List(Of XElement)
        If v.Codigo <> 0 Then errores.Add(Mensaje("Err", v.Codigo, v.Mensaje))
        Select Case op
            Case "FECompUltimoAutorizado"
                Dim pv = Num(p, "PtoVta"), tipo = Num(p, "CbteTipo"), ultimo As Long
                If errores.Count = 0 Then Ultimos.TryGetValue(cuit & "|" & pv & "|" & tipo, ultimo)
                Return Respuesta(op, New XElement(Ns + "PtoVta", pv), New XElement(Ns + "CbteTipo", tipo), New XElement(Ns + "CbteNro", ultimo), Lote("Errors", errores))
            Case "FECompConsultar"
                Dim req = Hijo(p, "FeCompConsReq"), hallado As XElement = Nothing
                If errores.Count = 0 AndAlso Not Otorgados.TryGetValue(cuit & "|" & Num(req, "PtoVta") & "|" & Num(req, "CbteTipo") & "|" & Num(req, "CbteNro"), hallado) Then
                    errores.Add(Mensaje("Err", 602, "Sin Resultados: - en FECompConsultar. No existen datos en nuestros registros para los parametros ingresados."))
                End If
                Return Respuesta(op, hallado, Lote("Errors", errores))
            Case "FEParamGetCondicionIvaReceptor"
                Dim clase = Txt(p, "ClaseCmp").ToUpper()
                Dim lista = Condiciones.Where(Function(c) clase = "" OrElse c.Clases.Split("/"c).Contains(clase)).ToList()
                If errores.Count = 0 AndAlso lista.Count = 0 Then errores.Add(Mensaje("Err", 10243, "El campo ClaseCmp (" & clase & ") no es una clase de comprobante valida (A, B, C, M)"))
                Dim resultado = If(errores.Count > 0, Nothing, New XElement(Ns + "ResultGet", lista.Select(Function(c) New XElement(Ns + "CondicionIvaReceptor",
                    New XElement(Ns + "Id", c.Id), New XElement(Ns + "Desc", c.Desc), New XElement(Ns + "Cmp_Clase", c.Clases)))))
                Return Respuesta(op, resultado, Lote("Errors", errores))
        End Select
        Return Solicitar(p, cuit, errores)
    End Function

    Private Function Solicitar(p As XElement, cuit As String, errores As List(Of XElement)) As XElement
        Dim cab = Hijo(p, "FeCAEReq/FeCabReq")
        Dim pv = Num(cab, "PtoVta"), tipo = Num(cab, "CbteTipo"), clase = ClaseDe(tipo)
        Dim detalles = Lista(p, "FeCAEReq/FeDetReq", "FECAEDetRequest")
        If errores.Count = 0 AndAlso clase = "" Then errores.Add(Mensaje("Err", 10007, "El campo CbteTipo (" & tipo & ") es invalido"))
        If errores.Count = 0 AndAlso (detalles.Count = 0 OrElse Num(cab, "CantReg") <> detalles.Count) Then
            errores.Add(Mensaje("Err", 10001, "El campo CantReg (" & Num(cab, "CantReg") & ") debe ser igual a la cantidad de registros del detalle (" & detalles.Count & ")"))
        End If
        Dim ahora = Date.Now, respuestas As New List(Of XElement)
        If errores.Count = 0 Then
            For Each d In detalles
                Dim clave = cuit & "|" & pv & "|" & tipo, ultimo As Long
                Ultimos.TryGetValue(clave, ultimo)
                Dim obs = Revisar(d, tipo, clase, ultimo)
                Dim cae = "", vto = ""
                If obs.Count = 0 Then
                    cae = NuevoCae()
                    vto = Date.ParseExact(Txt(d, "CbteFch"), "yyyyMMdd", CultureInfo.InvariantCulture).AddDays(10).ToString("yyyyMMdd")
                    Ultimos(clave) = Num(d, "CbteDesde")
                    Otorgados(clave & "|" & Num(d, "CbteDesde")) = New XElement(Ns + "ResultGet",
                        (From n In {"Concepto", "DocTipo", "DocNro", "CbteDesde", "CbteHasta", "CbteFch", "ImpTotal", "ImpTotConc", "ImpNeto", "ImpOpEx", "ImpTrib", "ImpIVA",
                                    "FchServDesde", "FchServHasta", "FchVtoPago", "MonId", "MonCotiz", "CanMisMonExt", "CondicionIVAReceptorId", "CbtesAsoc", "Tributos", "Iva", "Opcionales"}
                         Where Hijo(d, n) IsNot Nothing Select EnNs(Hijo(d, n))),
                        New XElement(Ns + "Resultado", "A"), New XElement(Ns + "CodAutorizacion", cae), New XElement(Ns + "EmisionTipo", "CAE"),
                        New XElement(Ns + "FchVto", vto), New XElement(Ns + "FchProceso", ahora.ToString("yyyyMMddHHmmss")),
                        New XElement(Ns + "PtoVta", pv), New XElement(Ns + "CbteTipo", tipo))
                End If
                respuestas.Add(New XElement(Ns + "FECAEDetResponse",
                    (From n In {"Concepto", "DocTipo", "DocNro", "CbteDesde", "CbteHasta", "CbteFch"} Select New XElement(Ns + n, Txt(d, n))),
                    New XElement(Ns + "Resultado", If(obs.Count = 0, "A", "R")), Lote("Observaciones", obs),
                    New XElement(Ns + "CAE", cae), New XElement(Ns + "CAEFchVto", vto)))
            Next
        End If
        Dim aprobado = errores.Count = 0 AndAlso respuestas.All(Function(r) Txt(r, "Resultado") = "A")
        ' Reproceso is always "N" here. ARCA's service answers "S" when a voucher it has already
        ' approved is sent again, whereas this code rejects the repeat with 10016.
        Return Respuesta("FECAESolicitar",
            New XElement(Ns + "FeCabResp", New XElement(Ns + "Cuit", cuit), New XElement(Ns + "PtoVta", pv), New XElement(Ns + "CbteTipo", tipo),
                New XElement(Ns + "FchProceso", ahora.ToString("yyyyMMddHHmmss")), New XElement(Ns + "CantReg", detalles.Count),
                New XElement(Ns + "Resultado", If(aprobado, "A", "R")), New XElement(Ns + "Reproceso", "N")),
            If(respuestas.Count = 0, Nothing, New XElement(Ns + "FeDetResp", respuestas)), Lote("Errors", errores))
    End Function

    ''' <summary>ARCA's checks on one detail; each failure is an Obs and the detail is rejected.</summary>
    Private Function Revisar(d As XElement, tipo As Long, clase As String, ultimo As Long) As List(Of XElement)
        ' Only the checks below are made. ARCA's service also checks fields such as DocTipo, MonId
        ' and the range allowed for CbteFch, which pass here without any check.
        Dim obs As New List(Of XElement)
        Dim nro = Num(d, "CbteDesde")
        If nro <> Num(d, "CbteHasta") Then obs.Add(Mensaje("Obs", 10011, "El campo CbteDesde debe ser igual al campo CbteHasta"))
        ' Only the number is compared with the last one. ARCA's service also rejects a CbteFch
        ' earlier than that of the last authorized voucher.
        If nro <> ultimo + 1 Then obs.Add(Mensaje("Obs", 10016, "El numero o fecha del comprobante no se corresponde con el proximo a autorizar (" & (ultimo + 1) & "). Consultar metodo FECompUltimoAutorizado."))
        Dim fecha As Date
        If Not Date.TryParseExact(Txt(d, "CbteFch"), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, fecha) Then obs.Add(Mensaje("Obs", 10015, "El campo CbteFch debe tener el formato yyyymmdd"))

        Dim ivas = Lista(d, "Iva", "AlicIva"), tributos = Lista(d, "Tributos", "Tributo")
        If Math.Abs(Dec(d, "ImpTotal") - (Dec(d, "ImpTotConc") + Dec(d, "ImpNeto") + Dec(d, "ImpOpEx") + Dec(d, "ImpTrib") + Dec(d, "ImpIVA"))) > 0.01D Then
            obs.Add(Mensaje("Obs", 10048, "El campo 'Importe Total' ImpTotal, debe ser igual a la suma de ImpTotConc + ImpNeto + ImpOpEx + ImpTrib + ImpIVA."))
        End If
        If clase = "C" Then
            If ivas.Count > 0 OrElse Dec(d, "ImpIVA") <> 0 Then obs.Add(Mensaje("Obs", 10071, "Para comprobantes tipo C el objeto IVA no debe informarse y ImpIVA debe ser 0"))
        Else
            If Math.Abs(ivas.Sum(Function(a) Dec(a, "BaseImp")) - Dec(d, "ImpNeto")) > 0.01D Then
                obs.Add(Mensaje("Obs", 10061, "La suma de los campos BaseImp en AlicIva debe ser igual al valor ingresado en ImpNeto"))
            End If
            If Math.Abs(ivas.Sum(Function(a) Dec(a, "Importe")) - Dec(d, "ImpIVA")) > 0.01D Then
                obs.Add(Mensaje("Obs", 10051, "La suma de los campos Importe en AlicIva debe ser igual al valor ingresado en ImpIVA"))
            End If
        End If
        If Math.Abs(tributos.Sum(Function(t) Dec(t, "Importe")) - Dec(d, "ImpTrib")) > 0.01D Then
            obs.Add(Mensaje("Obs", 10029, "La suma de los campos Importe en Tributo debe ser igual al valor ingresado en ImpTrib"))
        End If

        Dim cond = Num(d, "CondicionIVAReceptorId")
        If cond = 0 Then
            obs.Add(Mensaje("Obs", 10242, "El campo Condicion Frente al IVA del receptor (CondicionIVAReceptorId) es obligatorio"))
        ElseIf Not Condiciones.Any(Function(c) c.Id = cond AndAlso c.Clases.Split("/"c).Contains(clase)) Then
            obs.Add(Mensaje("Obs", 10243, "El campo Condicion Frente al IVA del receptor (" & cond & ") no es valido para comprobantes clase " & clase & ". Consultar metodo FEParamGetCondicionIvaReceptor"))
        End If
        If {2, 3, 7, 8, 12, 13, 52, 53, 202, 203, 207, 208, 212, 213}.Contains(tipo) AndAlso Lista(d, "CbtesAsoc", "CbteAsoc").Count = 0 Then
            obs.Add(Mensaje("Obs", 10040, "Si el comprobante es Debito o Credito, enviar estructura CbteAsoc o PeriodoAsoc."))
        End If
        If tipo >= 201 AndAlso tipo <= 213 AndAlso Lista(d, "Opcionales", "Opcional").Count = 0 Then
            obs.Add(Mensaje("Obs", 10168, "Para comprobantes de Factura de Credito Electronica MiPyMEs (FCE) es obligatorio informar la estructura Opcionales"))
        End If
        Return obs
    End Function

    Private Function ClaseDe(tipo As Long) As String
        Select Case tipo
            Case 1, 2, 3, 201, 202, 203 : Return "A"
            Case 6, 7, 8, 206, 207, 208 : Return "B"
            Case 11, 12, 13, 211, 212, 213 : Return "C"
            Case 51, 52, 53 : Return "M"
        End Select
        Return ""
    End Function

    Private Function Respuesta(op As String, ParamArray contenido() As Object) As XElement
        Return New XElement(Ns + (op & "Response"), New XElement(Ns + (op & "Result"), contenido))
    End Function

    ''' <summary>An Err or Obs: Code and Msg.</summary>
    Private Function Mensaje(nombre As String, codigo As Integer, texto As String) As XElement
        Return New XElement(Ns + nombre, New XElement(Ns + "Code", codigo), New XElement(Ns + "Msg", texto))
    End Function

    ''' <summary>The wrapper (Errors, Observaciones) around items, or nothing when there are none.</summary>
    Private Function Lote(nombre As String, items As List(Of XElement)) As XElement
        Return If(items.Count = 0, Nothing, New XElement(Ns + nombre, items))
    End Function

    ''' <summary>A copy of e with every element in the service's namespace.</summary>
    Private Function EnNs(e As XElement) As XElement
        If e.HasElements Then Return New XElement(Ns + e.Name.LocalName, e.Elements().Select(Function(h) EnNs(h)))
        Return New XElement(Ns + e.Name.LocalName, e.Value)
    End Function
End Module
