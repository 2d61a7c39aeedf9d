' Static lookups into the shared cached list lstAfipTablas. Each one keeps the rows whose nombre,
' trimmed and upper-cased, names a table, then filters further by extras through hasAdicional or
' by code. It returns that row's codigo, descripcion or an extra. List.Find takes the first match,
' so row order settles ties. Integer lookups return 0 when nothing matches or codigo is not
' numeric; string lookups return "". Several lookups first derive a key from a factura: a document
' type, or a switch to the FCE table keyed by the second character of tipo.
Imports modEntities
Imports modFunciones

Public Class FeTablas
    ''' <summary>
    ''' Matches on the "valor" extra as text, whereas GetAlicuotaIva matches the numeric vValorIVA.
    ''' </summary>
    Public Shared Function GetAlicuotaIvaByValor(ByVal valor As String) As Integer
        Dim resultAfipTablas As afip_tablas = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
            Function(x As afip_tablas) x.nombre.Trim.ToUpper = "ALICUOTAS" AndAlso
                                       x.hasAdicional("valor", valor))
        If Not IsNothing(resultAfipTablas) AndAlso IsNumeric(resultAfipTablas.codigo) Then
            Return CInt(resultAfipTablas.codigo)
        Else
            Return 0
        End If
    End Function
    Public Shared Function GetAlicuotaIva(ByVal alicuota As Decimal) As Integer
        Dim resultAfipTablas = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
            Function(x As modEntities.afip_tablas) x.nombre.Trim.ToUpper = "ALICUOTAS" AndAlso
                                       x.vValorIVA = alicuota)
        ' The IsNumeric guard makes a row with a non-numeric codigo behave like a missing row and
        ' yield 0, rather than throwing in CInt.
        If Not IsNothing(resultAfipTablas) AndAlso IsNumeric(resultAfipTablas.codigo) Then
            Return CInt(resultAfipTablas.codigo)
        Else
            Return 0
        End If
    End Function
    Public Shared Function GetOtrosTributo(ByVal nombreImpuesto As String, ByVal alicuota As Decimal) As Integer
        ' A blank or Nothing tax name falls back to the "OTROS" row.
        If String.IsNullOrWhiteSpace(nombreImpuesto) Then nombreImpuesto = "OTROS"
        Dim resultAfipTablas = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
            Function(x As modEntities.afip_tablas) x.nombre.Trim.ToUpper = "OTROS_TRIBUTOS" AndAlso
                                       x.hasAdicional("impuesto", nombreImpuesto) AndAlso (alicuota = 0 OrElse x.hasAdicional("alicuota", CStr(alicuota))))
        If Not IsNothing(resultAfipTablas) AndAlso IsNumeric(resultAfipTablas.codigo) Then
            Return CInt(resultAfipTablas.codigo)
        Else
            Return 0
        End If
    End Function
    Public Shared Function GetCodigoTipoComprobante(ByVal factura As modEntities.factura, Optional ByVal tipoCbteAsoc As String = "") As Integer
        Return modEntities.afip_tablas.GetCodigoTipoComprobante(factura, tipoCbteAsoc)
    End Function

    Private Shared Function GetCodigoTipoComprobanteFCE(factura As factura) As Integer
        Return modEntities.afip_tablas.GetCodigoTipoComprobanteFCE(factura)
    End Function

    ''' <summary>
    ''' Both conditions are always evaluated, because And does not short-circuit. The minimum comes
    ''' from parametro.GetValor with "100000" passed as default. A total of -150000 gives 150000
    ''' &gt; 100000, which is True only if the client has the FCE flag. A total of exactly 100000
    ''' gives False because the comparison is strict.
    ''' </summary>
    Private Shared Function HacerFacturaCreditoElectronica(_factura As factura) As Boolean
        Dim ocliente As New cliente
        ocliente = _factura.Cliente
        Dim caractAFIPFCE As Boolean = ocliente.CaractAFIPFCE("SI")
        Dim fact_min_imp As Decimal = CDec(modEntities.parametro.GetValor("AFIP FCE FACTURACION MINIMA", "100000", "Minimo que impone la AFIP para hacer FCE"))
        If Math.Abs(_factura.v_TotalFactura) > fact_min_imp And caractAFIPFCE Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Relies on the comprobante code already stored on the factura under "fe_codigo_comprobante".
    ''' Missing or empty means not FCE, before any table lookup.
    ''' </summary>
    Private Shared Function EsFacturaCreditoElectronica(_factura As factura) As Boolean
        Dim codigo_tipo_comprobante As String = _factura.getAdicional("fe_codigo_comprobante")
        If IsNothing(codigo_tipo_comprobante) OrElse codigo_tipo_comprobante.Length = 0 Then Return False
        If afip_tablas.TipoCbteEsFacturaCredito(codigo_tipo_comprobante) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function GetOpcionalesStringFCE(ByVal nombreDelOpcional As String) As String
        ' nombreDelOpcional must not be Nothing, because .Length is read on it directly. An empty
        ' name returns "" without searching.
        If nombreDelOpcional.Length > 0 Then
            Dim resultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
                Function(x_afip_tablas As afip_tablas) x_afip_tablas.nombre.Trim.ToUpper = "TIPOS_DATO_OPCIONAL" AndAlso
                                               x_afip_tablas.hasAdicional("nombre", nombreDelOpcional))
            If Not IsNothing(resultAfipTabla) Then
                Return resultAfipTabla.codigo
            End If
        End If
        Return ""
    End Function
    Public Shared Function GetOpcionalesFCE(ByVal nombreDelOpcional As String) As Integer
        ' Same search as GetOpcionalesStringFCE, but the code is converted to Integer; an empty
        ' name, a missing row or a non-numeric code gives 0.
        If nombreDelOpcional.Length > 0 Then
            Dim resultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
                Function(x_afip_tablas As afip_tablas) x_afip_tablas.nombre.Trim.ToUpper = "TIPOS_DATO_OPCIONAL" AndAlso
                                               x_afip_tablas.hasAdicional("nombre", nombreDelOpcional))
            If Not IsNothing(resultAfipTabla) AndAlso IsNumeric(resultAfipTabla.codigo) Then
                Return CInt(resultAfipTabla.codigo)
            End If
        End If
        Return 0
    End Function
    Public Shared Function GetCodigoTipoComprobante(ByVal Tipo_Factura As String, ByVal Tipo As String) As Integer
        ' Both extras must match on the same row; either one alone is not enough.
        Dim resultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
            Function(x As modEntities.afip_tablas) x.nombre.Trim.ToUpper = "COMPROBANTES_VENTAS" AndAlso
                                       x.hasAdicional("tipo_factura", Tipo_Factura) AndAlso
                                       x.hasAdicional("tipo", Tipo))
        If Not IsNothing(resultAfipTabla) AndAlso IsNumeric(resultAfipTabla.codigo) Then
            Return CInt(resultAfipTabla.codigo)
        Else
            Return 0
        End If
    End Function
    Public Shared Function GetLetraTipoComprobante(ByVal factura As modEntities.factura, ByVal codigoTipoComprobante As Integer) As String
        If Not IsNothing(factura) Then
            ' FCE vouchers are searched in COMPROBANTES_VENTAS_FCE with only the second character
            ' of tipo, so tipo "FA" is looked up as "A". A tipo shorter than two characters makes
            ' Substring throw.
            If EsFacturaCreditoElectronica(factura) Then
                Dim resultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
                    Function(x As modEntities.afip_tablas) x.nombre.Trim.ToUpper = "COMPROBANTES_VENTAS_FCE" AndAlso
                                               x.hasAdicional("tipo_factura", factura.tipo_factura) AndAlso
                                               x.hasAdicional("tipo", factura.tipo.Substring(1, 1)) AndAlso CDbl(x.codigo) = codigoTipoComprobante)
                If Not IsNothing(resultAfipTabla) Then
                    ' Returns the row's own "tipo" extra. On the FCE path that is the shortened
                    ' letter, not factura.tipo.
                    Return resultAfipTabla.getAdicional("tipo")
                End If
            Else
                Dim resultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
                    Function(x As modEntities.afip_tablas) x.nombre.Trim.ToUpper = "COMPROBANTES_VENTAS" AndAlso
                                               x.hasAdicional("tipo_factura", factura.tipo_factura) AndAlso
                                               x.hasAdicional("tipo", factura.tipo) AndAlso CDbl(x.codigo) = codigoTipoComprobante)
                If Not IsNothing(resultAfipTabla) Then
                    Return resultAfipTabla.getAdicional("tipo")
                End If
            End If
        End If
        Return ""
    End Function
    Public Shared Function GetLetraTipoComprobante(ByVal codigoTipoComprobante As Integer) As String
        Dim x As modEntities.afip_tablas
        ' Filters by code alone, ignoring the factura, so the first COMPROBANTES_VENTAS row with
        ' that code decides the letter; FCE rows are never consulted.
        x = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
            Function(y As modEntities.afip_tablas) y.nombre.Trim.ToUpper = "COMPROBANTES_VENTAS" AndAlso
                                         CDbl(y.codigo) = codigoTipoComprobante)
        If Not IsNothing(x) Then
            Return x.getAdicional("tipo")
        Else
            Return ""
        End If
    End Function
    Public Shared Function GetTipoFactura(ByVal codigoTipoComprobante As Integer) As String
        Dim x As modEntities.afip_tablas
        x = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
            Function(y As modEntities.afip_tablas) y.nombre.Trim.ToUpper = "COMPROBANTES_VENTAS" AndAlso
                                         CDbl(y.codigo) = codigoTipoComprobante)
        If Not IsNothing(x) Then
            ' Same row selection as GetLetraTipoComprobante(Integer), but it returns the
            ' "tipo_factura" extra.
            Return x.getAdicional("tipo_factura")
        Else
            Return ""
        End If
    End Function
    Public Shared Function GetTipoDocNombre(ByVal codigo As Integer) As String
        ' Reverse of GetCodigoTipoDoc: goes from a numeric code to the row's TIPO_DOCUMENTO extra.
        Dim ResultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
            Function(x As afip_tablas) x.nombre.Trim.ToUpper = "DOCUMENTOS" AndAlso CDbl(x.codigo) = codigo)
        If Not IsNothing(ResultAfipTabla) Then
            Return ResultAfipTabla.getAdicional("TIPO_DOCUMENTO")
        End If
        Return ""
    End Function
    Public Shared Function GetOperacionTipoComprobante(ByVal factura As modEntities.factura, ByVal codigoTipoComprobante As Integer) As String
        If Not IsNothing(factura) Then
            ' The table and tipo are chosen exactly as in GetLetraTipoComprobante, so both
            ' functions resolve the same row for the same factura and code.
            Dim Tabla As String = "COMPROBANTES_VENTAS"
            Dim tipo As String = factura.tipo
            If EsFacturaCreditoElectronica(factura) Then
                Tabla = "COMPROBANTES_VENTAS_FCE"
                tipo = factura.tipo.Substring(1, 1)
            End If
            Dim resultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
                       Function(x As modEntities.afip_tablas) x.nombre.Trim.ToUpper = Tabla AndAlso
                                       x.hasAdicional("tipo_factura", factura.tipo_factura) AndAlso
                                       x.hasAdicional("tipo", tipo) AndAlso CDbl(x.codigo) = codigoTipoComprobante)

            If Not IsNothing(resultAfipTabla) Then
                Dim Leyenda As String = resultAfipTabla.vLeyendaTipoFacturaAdic
                ' A non-blank legend on the row takes precedence over the operation name.
                If Not String.IsNullOrWhiteSpace(Leyenda) Then Return Leyenda
                Dim operacion As String = resultAfipTabla.getAdicional("TIPO_FACTURA")
                ' Only "VENTA" is renamed, to "FACTURA"; any other TIPO_FACTURA value is returned
                ' unchanged.
                If operacion = "VENTA" Then
                    Return "FACTURA"
                Else
                    Return operacion
                End If
            End If
        End If
        Return ""
    End Function
    Public Shared Function GetCodigoTipoDoc(ByVal _Factura As factura) As Integer
        If Not IsNothing(_Factura) Then
            Dim Tipo_Documento As String = ""
            ' Key precedence: consumer-final facturas use "CONSUMIDOR FINAL" whatever their entity
            ' holds. Next comes "CUIT" when the entity's cuil passes CuitValido, and otherwise the
            ' entity's own tipo_documento. An entity with a valid cuil and tipo_documento "DNI"
            ' therefore resolves as "CUIT".
            If _Factura.vConsumidorFinal Then
                Tipo_Documento = "CONSUMIDOR FINAL"
            Else
                If FuncUtiles.CuitValido(_Factura.Entidad.cuil) Then
                    Tipo_Documento = "CUIT"
                Else
                    Tipo_Documento = _Factura.Entidad.tipo_documento
                End If
            End If
            Dim resultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
                Function(x As modEntities.afip_tablas) x.nombre.Trim.ToUpper = "DOCUMENTOS" AndAlso
                                           x.hasAdicional("TIPO_DOCUMENTO", Tipo_Documento))
            If Not IsNothing(resultAfipTabla) AndAlso IsNumeric(resultAfipTabla.codigo) Then
                Return CInt(resultAfipTabla.codigo)
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Derives the key the same way as GetCodigoTipoDoc, but also requires the code to match. A
    ''' code taken from a different key yields "".
    ''' </summary>
    Public Shared Function GetDescripcionTipoDoc(ByVal _Factura As factura, ByVal codigoTipoDoc As Integer) As String
        If Not IsNothing(_Factura) Then
            Dim Tipo_Documento As String = ""
            If _Factura.vConsumidorFinal Then
                Tipo_Documento = "CONSUMIDOR FINAL"
            Else
                If FuncUtiles.CuitValido(_Factura.Entidad.cuil) Then
                    Tipo_Documento = "CUIT"
                Else
                    Tipo_Documento = _Factura.Entidad.tipo_documento
                End If
            End If
            Dim resultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
                Function(x As modEntities.afip_tablas) x.nombre.Trim.ToUpper = "DOCUMENTOS" AndAlso
                                           x.hasAdicional("TIPO_DOCUMENTO", Tipo_Documento) AndAlso CDbl(x.codigo) = codigoTipoDoc)
            If Not IsNothing(resultAfipTabla) Then
                Return resultAfipTabla.descripcion
            End If
        End If
        Return ""
    End Function
    Public Shared Function GetCodigoUnidad(ByVal mag As String) As Integer
        ' A blank or Nothing magnitude is looked up as "UNIDAD".
        If String.IsNullOrWhiteSpace(mag) Then mag = "UNIDAD"
        Dim resultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
            Function(x As modEntities.afip_tablas) x.nombre.Trim.ToUpper = "UNIDADES" AndAlso
                                       x.hasAdicional("magnitud", mag))
        If Not IsNothing(resultAfipTabla) AndAlso IsNumeric(resultAfipTabla.codigo) Then
            Return CInt(resultAfipTabla.codigo)
        Else
            Return 0
        End If
    End Function
    Public Shared Function GetDescripcionUnidadMedida(ByVal codigoUnidadMedida As Integer) As String
        Dim resultAfipTabla = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
           Function(x As modEntities.afip_tablas) x.nombre.Trim.ToUpper = "UNIDADES" AndAlso
                                      CDbl(x.codigo) = codigoUnidadMedida)
        If Not IsNothing(resultAfipTabla) Then
            Return resultAfipTabla.descripcion
        Else
            ' On no match this returns "SD", not "" like the other string lookups, so callers
            ' always get a non-empty description.
            Return "SD"
        End If
    End Function
    Public Shared Function GetCodigoMoneda(ByVal idMoneda As Integer) As String
        ' Ids of zero or below skip the search and return "".
        If idMoneda > 0 Then
            Dim resultAfipTablas = modEntities.ClsEnumerados.Instancia.lstAfipTablas.Find(
                Function(x As afip_tablas) x.nombre.Trim.ToUpper = "MONEDAS" AndAlso
                    x.hasAdicional("TABLA", "MONEDA") AndAlso
                    x.hasAdicional("ID", CStr(idMoneda))
                )
            If Not IsNothing(resultAfipTablas) Then
                ' Returns codigo as stored, with no numeric check, because currency codes here are
                ' strings.
                Return resultAfipTablas.codigo
            Else
                Return ""
            End If
        End If
        Return ""
    End Function
End Class
