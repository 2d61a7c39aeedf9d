Imports modEntities
Imports modFunciones


''' <summary>
''' Shared lookups over ClsEnumerados.Instancia.lstAfipTablas. Rows are picked by trimmed,
''' upper-cased table name plus adicionales. Find returns the first match, and a miss gives 0, "" or
''' a stated placeholder.
''' </summary>
Public Class FeTablas


    ''' <summary>
    ''' This is the fallback for GetCodigoCondicionIvaReceptor and the code returned for "CONSUMIDOR
    ''' FINAL" text.
    ''' </summary>
    Public Const CONDICION_IVA_CONSUMIDOR_FINAL = 5
#Region "tablas afip"
    ''' <summary>
    ''' Dado un string devuelve el Codigo Alicuota, este string proviene de las propiedades de FacturaProducto
    ''' Devuelve un entero
    ''' </summary>
    ''' <param name="valor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAlicuotaIvaByValor(ByVal valor As String) As Int32
        ' Codes that are not numeric are treated like a miss, so callers must read 0 as "no rate
        ' found".
        Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "ALICUOTAS" AndAlso x.hasAdicional("valor", valor))

        If _afip_tabla IsNot Nothing AndAlso IsNumeric(_afip_tabla.codigo) Then
            Return _afip_tabla.codigo
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Retorna un Entero cuyo atributo codigo de la tabla afip_tablaBuscada coincide con el parámetro
    ''' </summary>
    ''' <param name="alicuota"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAlicuotaIva(alicuota As Decimal) As Int32
        ' Rows are matched on exact Decimal equality of vValorIVA, so the rate must be stored with
        ' the same value.
        Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "ALICUOTAS" AndAlso x.vValorIVA = alicuota)

        If _afip_tabla IsNot Nothing AndAlso IsNumeric(_afip_tabla.codigo) Then
            Return _afip_tabla.codigo
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Devuelve el Codigo de la Tabla Afip según valor que le pasa
    ''' </summary>
    ''' <param name="nombreImpuesto"></param>
    ''' <param name="alicuota"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOtrosTributo(nombreImpuesto As String, alicuota As Decimal) As Int32
        ' A blank tax name is looked up as "OTROS".
        If String.IsNullOrWhiteSpace(nombreImpuesto) Then
            nombreImpuesto = "OTROS"
        End If


        ' An alicuota of 0 matches any rate, so the first row for that tax wins.
        Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "OTROS_TRIBUTOS" AndAlso
                                                                                            x.hasAdicional("impuesto", nombreImpuesto) AndAlso
                                                                                            (alicuota = 0 OrElse x.hasAdicional("alicuota", alicuota)))

        If _afip_tabla IsNot Nothing AndAlso IsNumeric(_afip_tabla.codigo) Then
            Return _afip_tabla.codigo
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Retorna el Código del tipo de Comprobante dependiento de la factura que se envía.
    ''' </summary>
    ''' <param name="factura"></param>
    ''' <param name="tipoCbteAsoc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCodigoTipoComprobante(factura As factura, Optional tipoCbteAsoc As String = "") As Int32
        Return afip_tablas.GetCodigoTipoComprobante(factura, tipoCbteAsoc)
    End Function
    ''' <summary>
    ''' Devuelve el  numero del campo codigo dentro de la tabla COMPROBANTES_VENTAS_FCE dada una factura o nota de débito o crédito.
    ''' </summary>
    ''' <param name="factura"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetCodigoTipoComprobanteFCE(factura As factura) As Int32
        Return afip_tablas.GetCodigoTipoComprobanteFCE(factura)
    End Function
    ''' <summary>
    ''' Dada una factura informada a la FD, devuelve true o false si es necesario hacer este tipo de factura, basándose
    ''' en los requisitos de valor y tipo de responsable del cliente.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function HacerFacturaCreditoElectronica(_factura As factura) As Boolean
        Dim montoMinimo As Decimal
        Dim clienteAdheridoFCE As Boolean = False

        ' Only the exact text "SI" counts as enrolled; the comparison is case-sensitive.
        clienteAdheridoFCE = _factura.Cliente.vCaractAFIPFCE = "SI"
        ' "100000" is passed as the default when the parameter is read.
        montoMinimo = CDec(parametro.GetValor(parametro.p.AFIP_FCE_FACTURACION_MINIMA, "100000",
                                              "Minimo que impone la AFIP para hacer FCE"))
        ' The absolute value lets negative totals compare by size, and the comparison is strict.
        ' With a minimum of 100000, a total of -150000 qualifies, but exactly 100000 does not.
        If Math.Abs(_factura.v_TotalFactura) > montoMinimo And clienteAdheridoFCE Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Dada una factura, calcula si es uan factura de credito electronica
    ''' </summary>
    ''' <param name="_factura"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function EsFacturaCreditoElectronica(_factura As factura) As Boolean
        'en el caso de tener que hacer una factura de credito electronica se buscan los codigos en la tabla
        'afip_tablas - COMPROBANTES_VENTAS_FCE devolviendo el código
        'si no es de credito electronica se buscan las notas de credito para comprobantes de ventas
        Dim codigo_comprobante As String = _factura.getAdicional("fe_codigo_comprobante")
        ' An invoice without the fe_codigo_comprobante adicional is never treated as FCE.
        If IsNothing(codigo_comprobante) OrElse codigo_comprobante.Length = 0 Then Return False

        If afip_tablas.TipoCbteEsFacturaCredito(codigo_comprobante) Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Devuelve el valor del adicional tipo_dato igual al que le pasa.
    ''' pero sólo para la tabla tipos_dato_opcional y cuando el nombre es opcionales_str.
    ''' </summary>
    ''' <param name="nombreDelOpcional"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOpcionalesStringFCE(nombreDelOpcional As String) As String
        ' A non-null name is expected. An empty name returns "" without searching.
        If nombreDelOpcional.Length > 0 Then
            Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(
               Function(x) x.nombre.Trim.ToUpper = "TIPOS_DATO_OPCIONAL" AndAlso
                           x.hasAdicional("nombre", nombreDelOpcional))
            If _afip_tabla IsNot Nothing Then
                ' The code is returned as text with no numeric check, unlike GetOpcionalesFCE.
                Return _afip_tabla.codigo
            End If
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Devuelve el Codigo de la Tabla Afip según valor que le pasa
    ''' pero sólo para la tabla tipos_dato_opcional
    ''' </summary>
    ''' <param name="nombreDelOpcional"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOpcionalesFCE(nombreDelOpcional As String) As Int32
        ' A non-null name is expected. An empty name or a non-numeric code returns 0.
        If nombreDelOpcional.Length > 0 Then
            Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(
               Function(x) x.nombre.Trim.ToUpper = "TIPOS_DATO_OPCIONAL" AndAlso
                           x.hasAdicional("nombre", nombreDelOpcional))
            If _afip_tabla IsNot Nothing AndAlso IsNumeric(_afip_tabla.codigo) Then
                Return _afip_tabla.codigo
            End If
        End If
        Return 0

    End Function

    Public Shared Function GetCodigoTipoComprobante(Tipo_Factura As String, Tipo As String) As Int32
        ' Both tipo_factura and tipo must match on the same row.
        Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "COMPROBANTES_VENTAS" AndAlso x.hasAdicional("tipo_factura", Tipo_Factura) AndAlso x.hasAdicional("tipo", Tipo))
        If _afip_tabla IsNot Nothing AndAlso IsNumeric(_afip_tabla.codigo) Then
            Return _afip_tabla.codigo
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Dada un objeto factura y un entero con el codigo de un tipo de comprobante, devuelve la letra
    ''' correspondiente
    ''' </summary>
    ''' <param name="factura"></param>
    ''' <param name="codigoTipoComprobante"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLetraTipoComprobante(factura As factura, codigoTipoComprobante As Int32) As String
        If factura IsNot Nothing Then

            If EsFacturaCreditoElectronica(factura) Then
                'El oontción de COMPROBANTES_VENTAS_FCE tiene adicionales tipo y tipo_factura. cuando 
                'cuando hay que informar un auxiliar no acepta espacios por eso tipo siempre debe ser de 1 caracter
                'EL adicional tipo se refiere a una "A" 
                Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(
                    Function(x) x.nombre.Trim.ToUpper = "COMPROBANTES_VENTAS_FCE" AndAlso
                                x.hasAdicional("tipo_factura", factura.tipo_factura) AndAlso
                                x.hasAdicional("tipo", factura.tipo.Substring(1, 1)) AndAlso
                                x.codigo = codigoTipoComprobante)
                If _afip_tabla IsNot Nothing Then
                    Return _afip_tabla.getAdicional("tipo")
                End If
            Else

                ' Non-FCE invoices match the full tipo against COMPROBANTES_VENTAS.
                Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(
                    Function(x) x.nombre.Trim.ToUpper = "COMPROBANTES_VENTAS" AndAlso
                                x.hasAdicional("tipo_factura", factura.tipo_factura) AndAlso
                                x.hasAdicional("tipo", factura.tipo) AndAlso
                                x.codigo = codigoTipoComprobante)
                If _afip_tabla IsNot Nothing Then
                    Return _afip_tabla.getAdicional("tipo")
                End If
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Dado un codigo de Tipo de Comprobante Devuelve una letra
    ''' </summary>
    ''' <param name="codigoTipoComprobante"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLetraTipoComprobante(codigoTipoComprobante As Int32) As String
        ' Only the code is matched, so if several rows share a code, the first one decides the
        ' letter.
        Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "COMPROBANTES_VENTAS" AndAlso x.codigo = codigoTipoComprobante)
        If _afip_tabla IsNot Nothing Then
            Return _afip_tabla.getAdicional("tipo")
        End If

        Return ""
    End Function

    Public Shared Function GetTipoFactura(codigoTipoComprobante As Int32) As String
        ' Only the code is matched; the first row with that code supplies tipo_factura.
        Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "COMPROBANTES_VENTAS" AndAlso x.codigo = codigoTipoComprobante)
        If _afip_tabla IsNot Nothing Then
            Return _afip_tabla.getAdicional("tipo_factura")
        End If
        Return ""
    End Function

    Public Shared Function GetTipoDocNombre(codigo As Int32) As String
        ' The name comes from the TIPO_DOCUMENTO adicional, not from descripcion.
        Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "DOCUMENTOS" AndAlso x.codigo = codigo)
        If _afip_tabla IsNot Nothing Then
            Return _afip_tabla.getAdicional("TIPO_DOCUMENTO")
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Devuelve una leyenda de acuerdo a lo que le pasa
    ''' </summary>
    ''' <param name="factura"></param>
    ''' <param name="codigoTipoComprobante"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOperacionTipoComprobante(factura As factura, codigoTipoComprobante As Int32) As String
        If factura IsNot Nothing Then
            Dim nombreTabla As String = "COMPROBANTES_VENTAS"
            Dim tipo As String = factura.tipo
            ' This is the same FCE rule as GetLetraTipoComprobante: a different table and the
            ' second character of tipo.
            If EsFacturaCreditoElectronica(factura) Then

                nombreTabla = "COMPROBANTES_VENTAS_FCE"
                'si es FCE tipo_factura será A ó M y tipo un número
                tipo = factura.tipo.Substring(1, 1)
            End If

            Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = nombreTabla AndAlso x.hasAdicional("tipo_factura", factura.tipo_factura) AndAlso x.hasAdicional("tipo", tipo) AndAlso x.codigo = codigoTipoComprobante)
            If _afip_tabla IsNot Nothing Then
                ' A non-blank extra legend on the row takes precedence over the operation name.
                Dim vLeyendaTipoFacturaAdic As String = _afip_tabla.vLeyendaTipoFacturaAdic
                If Not String.IsNullOrWhiteSpace(vLeyendaTipoFacturaAdic) Then
                    Return vLeyendaTipoFacturaAdic
                End If

                Dim operacion As String = _afip_tabla.getAdicional("TIPO_FACTURA")
                ' "VENTA" is shown as "FACTURA", and any other operation is returned unchanged.
                If operacion = "VENTA" Then
                    Return "FACTURA"
                Else
                    Return operacion
                End If
            End If
        End If
        Return ""
    End Function
#Region "Tipo Documento"
    ''' <summary>
    ''' Dada una _Factura busca el TipoDoc y devuelve el codigo de acuerdo a la tabla Afip
    ''' </summary>
    ''' <param name="_Factura"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCodigoTipoDoc(_Factura As factura) As Int32
        If _Factura IsNot Nothing Then

            Dim Tipo_Doc_Fact As String = ""
            ' The checks run in order: consumidor final first, then a valid CUIT held in the cuil
            ' field, then the entity's own document type. GetDescripcionTipoDoc repeats this
            ' order, so both must change together.
            If _Factura.vConsumidorFinal Then
                Tipo_Doc_Fact = "CONSUMIDOR FINAL"
            ElseIf (FuncUtiles.CuitValido(_Factura.Entidad.cuil)) Then
                Tipo_Doc_Fact = "CUIT"
            Else
                Tipo_Doc_Fact = _Factura.Entidad.tipo_documento
            End If

            Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "DOCUMENTOS" AndAlso x.hasAdicional("TIPO_DOCUMENTO", Tipo_Doc_Fact))
            If _afip_tabla IsNot Nothing AndAlso IsNumeric(_afip_tabla.codigo) Then
                Return _afip_tabla.codigo
            Else
                Return 0
            End If
        End If
        Return 0
    End Function

    Public Shared Function GetDescripcionTipoDoc(_Factura As factura, codigoTipoDoc As Int32) As String
        If _Factura IsNot Nothing Then
            ' This must classify exactly as GetCodigoTipoDoc does, or the description will not
            ' match the code sent.
            Dim Tipo_Doc_Fact As String = ""
            If _Factura.vConsumidorFinal Then
                Tipo_Doc_Fact = "CONSUMIDOR FINAL"
            ElseIf FuncUtiles.CuitValido(_Factura.Entidad.cuil) Then
                Tipo_Doc_Fact = "CUIT"
            Else
                Tipo_Doc_Fact = _Factura.Entidad.tipo_documento
            End If

            Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "DOCUMENTOS" AndAlso x.hasAdicional("TIPO_DOCUMENTO", Tipo_Doc_Fact) AndAlso x.codigo = codigoTipoDoc)
            If _afip_tabla IsNot Nothing Then
                Return _afip_tabla.descripcion
            End If
        End If
        Return ""
    End Function

#End Region
#Region "Unidades"

    Public Shared Function GetCodigoUnidad(mag As String) As Int32
        ' A blank magnitude is looked up as "UNIDAD".
        If String.IsNullOrWhiteSpace(mag) Then
            mag = "UNIDAD"
        End If

        Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "UNIDADES" AndAlso x.hasAdicional("magnitud", mag))
        If _afip_tabla IsNot Nothing AndAlso IsNumeric(_afip_tabla.codigo) Then
            Return _afip_tabla.codigo
        Else
            Return 0
        End If
    End Function

    Public Shared Function GetDescripcionUnidadMedida(codigoUnidadMedida As Int32) As String
        Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "UNIDADES" AndAlso x.codigo = codigoUnidadMedida)
        If _afip_tabla IsNot Nothing Then
            Return _afip_tabla.descripcion
        Else
            ' "SD" is returned for an unknown unit code instead of "".
            Return "SD"
        End If
    End Function

#End Region
#Region "Monedas"
    Public Shared Function GetCodigoMoneda(idMoneda As Integer) As String
        ' Ids of zero or below return "" without searching. Only rows flagged TABLA = MONEDA are
        ' considered.
        If idMoneda > 0 Then
            Dim _afip_tabla As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas.Find(Function(x) x.nombre.Trim.ToUpper = "MONEDAS" AndAlso x.hasAdicional("TABLA", "MONEDA") AndAlso x.hasAdicional("ID", idMoneda))

            If _afip_tabla IsNot Nothing Then
                Return _afip_tabla.codigo
            End If
        End If
        Return ""
    End Function
#End Region

#End Region
#Region "condicion iva receptor"
    ''' <summary>
    ''' Calcula el código AFIP para CondicionIVAReceptor para un cliente o empresa (entidad).
    ''' Si el cliente tiene condicion frente al IVA mapeado se utiliza. De lo contrario
    ''' Se intenta inferir desde descripciones en texto libre y se cae en Consumidor Final si no se puede determinar.
    ''' </summary>
    ''' <param name="ent"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Solo las facturas a partir del 01/07/2021 y actualizada la tabla de códigos de AFIP pueden elegirse.
    ''' Ref.: https://www.afip.gob.ar/fe/documentos/MANUAL-DESARROLLADOR-COMPLETO-V2_9.pdf
    ''' Apartado 4.5 Tabla campo CondicionIVAReceptor
    ''' </remarks>
    Public Shared Function GetCodigoCondicionIvaReceptor(ent As entidad) As Int32
        ' The precedence is: no entity, then a mapped afip_id other than 0, then inference from
        ' free text, then consumidor final. The result is never 0.
        If ent Is Nothing Then Return CONDICION_IVA_CONSUMIDOR_FINAL

        Dim ci As condicion_iva = ent.CondicionIva
        If ci IsNot Nothing AndAlso ci.afip_id <> 0 Then Return ci.afip_id

        Dim porTexto As Int32 = GetCodigoCondicionIvaReceptorPorTexto(ent.iva)
        If porTexto <> 0 Then Return porTexto
        Return CONDICION_IVA_CONSUMIDOR_FINAL
    End Function

    ''' <summary>
    ''' En base a un texto libre se intenta determinar el código de la condición ante a IVA del receptor.
    ''' </summary>
    ''' <param name="texto"></param>
    ''' <returns>
    ''' Si la equivalencia es inconfundible se retorna el código. ó 0 (cero) si no se puede inferir de manera segura.
    ''' </returns>
    ''' <remarks>
    ''' Solo las facturas a partir del 01/07/2021 y actualizada la tabla de códigos de AFIP pueden elegirse.
    ''' Ref.: https://www.afip.gob.ar/fe/documentos/MANUAL-DESARROLLADOR-COMPLETO-V2_9.pdf
    ''' Apartado 4.5 Tabla campo CondicionIVAReceptor
    ''' </remarks>
    Public Shared Function GetCodigoCondicionIvaReceptorPorTexto(texto As String) As Int32
        ' Text is compared upper-cased and without accents, so "Exento" and "EXENTO" give the same
        ' code.
        Dim clean As String = NormalizarParaComparar(texto)
        If clean.Length = 0 Then Return 0

        ' Order matters because Contains matches substrings. The social monotributo phrases must
        ' come before "MONOTRIBUT", or they would return 6. Text holding several phrases gets the
        ' first match in this order.
        If clean.Contains("MONOTRIBUTISTA SOCIAL") OrElse clean.Contains("MONOTRIBUTO SOCIAL") Then Return 13
        If clean.Contains("RESPONSABLE INSCRIPTO") Then Return 1
        If clean.Contains("MONOTRIBUT") Then Return 6
        If clean.Contains("NO ALCANZADO") Then Return 15
        If clean.Contains("NO CATEGORIZADO") Then Return 7
        If clean.Contains("EXENTO") Then Return 4
        If clean.Contains("CONSUMIDOR FINAL") Then Return CONDICION_IVA_CONSUMIDOR_FINAL

        ' 0 means no phrase matched, and the caller then uses consumidor final.
        Return 0
    End Function

    ''' <summary>
    ''' Normaliza el texto a fin de eliminar todos los acentos y quitar delante y detrás todo tipo de espacios sean blancos o no.
    ''' </summary>
    ''' <param name="texto"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' https://stackoverflow.com/a/249126
    ''' </remarks>
    Private Shared Function NormalizarParaComparar(texto As String) As String
        If String.IsNullOrWhiteSpace(texto) Then Return ""

        ' FormD splits an accented letter into its base letter plus a combining mark. Dropping
        ' NonSpacingMark removes the accent, and FormC recomposes the rest. For example, " Régimen
        ' " becomes "REGIMEN".
        Dim muestra As String = texto.Trim.ToUpperInvariant.Normalize(System.Text.NormalizationForm.FormD)
        Dim sb As New Text.StringBuilder(muestra.Length)
        For Each ch As Char In muestra
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(ch) <> Globalization.UnicodeCategory.NonSpacingMark Then sb.Append(ch)
        Next
        Return sb.ToString.Normalize(System.Text.NormalizationForm.FormC)
    End Function

#End Region

End Class
