''' <summary>
''' An invoice, debit note or credit note (tipo_factura VENTA, NOTA DE DEBITO, NOTA DE CREDITO) of
''' letter tipo (A, B, C, M, T). Its amounts are those of its lines: prices, discounts and interest
''' include IVA, and credit notes are stored with negative prices. Adicionales hold the electronic
''' voucher data (fe_cae, fe_cae_vto, fe_pto_vta, fe_nro_factura, fe_fecha_proceso,
''' fe_codigo_comprobante) and FCE_ANULACION.
''' </summary>
Public Class factura
    Inherits ConAdicionales

    Public Property id As Integer
    Public Property tipo As String = ""
    Public Property tipo_factura As String = ""
    Public Property nro_factura As String = ""
    Public Property fecha As Date
    Public Property vencimiento As Date
    Public Property observacion As String = ""
    Public Property conciliado As Boolean
    Public Property fe_request As String = ""
    Public Property fe_response As String = ""
    Public Property Cliente As cliente
    Public Property Pto_vta As pto_vta
    Public Property Usuario As usuario
    Public Property lst_FacturaLinea As New List(Of factura_linea)
    Public Property lst_FacturaImpuesto As New List(Of factura_impuesto)
    Public Property lst_Pago As New List(Of pago)

    ''' <summary>The client's entity (the client itself).</summary>
    Public ReadOnly Property Entidad As entidad
        Get
            Return Cliente
        End Get
    End Property

    Public ReadOnly Property vEntidadApeYNom As String
        Get
            Return Entidad.AyN
        End Get
    End Property

    Public ReadOnly Property UsuarioNombre As String
        Get
            Return Usuario?.nombre
        End Get
    End Property

    ''' <summary>A sale to an unidentified final consumer: IVA condition CONSUMIDOR FINAL and no document.</summary>
    Public ReadOnly Property vConsumidorFinal As Boolean
        Get
            Return Entidad.iva.Trim.ToUpper = "CONSUMIDOR FINAL" AndAlso Val(Entidad.cuitOdni.Replace("-", "")) = 0
        End Get
    End Property

    ''' <summary>Letter and number, as the printers take an invoice reference: "A0001-00000042".</summary>
    Public ReadOnly Property v_PrefijoTipoNro As String
        Get
            Return tipo & nro_factura
        End Get
    End Property

    ''' <summary>An FCE note that cancels its invoice (adicional FCE_ANULACION = S).</summary>
    Public ReadOnly Property vFCEAnulacionAdic As Boolean
        Get
            Return {"S", "SI"}.Contains(getAdicional("FCE_ANULACION").ToUpper)
        End Get
    End Property

    Private ReadOnly Property Lineas As IEnumerable(Of factura_linea)
        Get
            Return lst_FacturaLinea.Where(Function(x) x.EstadoFila <> "D")
        End Get
    End Property

    ''' <summary>Lines plus taxes (perceptions): net + IVA + suntuario + taxes.</summary>
    Public ReadOnly Property v_TotalFactura As Decimal
        Get
            Return Lineas.Sum(Function(x) x.v_Subtotal) + lst_FacturaImpuesto.Sum(Function(x) x.importe)
        End Get
    End Property

    ''' <summary>
    ''' IVA of the lines, net of the IVA of their discounts, plus the IVA of their interest: per
    ''' rate rounded to cents, as the voucher lists it (Iva by rate), then added up.
    ''' </summary>
    Public ReadOnly Property v_TotalIva As Decimal
        Get
            Return Lineas.GroupBy(Function(x) x.iva).Sum(Function(g) Math.Round(g.Sum(Function(x) x.v_montoIvaPeso - x.v_iva_bonificacion + x.vMontoIvaInteresPeso), 2))
        End Get
    End Property

    Public ReadOnly Property v_TotalSuntuario As Decimal
        Get
            Return Lineas.Sum(Function(x) x.v_montoSuntuarioPeso)
        End Get
    End Property

    Public ReadOnly Property v_TotalSuntuarioBonificacion As Decimal
        Get
            Return Lineas.Sum(Function(x) x.v_suntuario_bonificacion)
        End Get
    End Property

    Public ReadOnly Property v_TotalSuntuarioNeto As Decimal
        Get
            Return v_TotalSuntuario - v_TotalSuntuarioBonificacion
        End Get
    End Property

    Public ReadOnly Property v_TotalImpuestosCredito As Decimal
        Get
            Return lst_FacturaImpuesto.Where(Function(x) x.Impuesto?.tipo = "CREDITO").Sum(Function(x) x.importe)
        End Get
    End Property

    Public ReadOnly Property v_TotalImpuestosDebito As Decimal
        Get
            Return lst_FacturaImpuesto.Where(Function(x) x.Impuesto?.tipo = "DEBITO").Sum(Function(x) x.importe)
        End Get
    End Property

    Public ReadOnly Property v_TotalImpuestosOtro As Decimal
        Get
            Return lst_FacturaImpuesto.Where(Function(x) Not {"CREDITO", "DEBITO"}.Contains(x.Impuesto?.tipo)).Sum(Function(x) x.importe)
        End Get
    End Property

    Public ReadOnly Property vTotalPagos As Decimal
        Get
            Return lst_Pago.Sum(Function(x) x.v_total)
        End Get
    End Property

    ''' <summary>A copy with its own lines and payments, so their amounts can change without touching this one.</summary>
    Public Function Clone() As factura
        Dim c = CType(MemberwiseClone(), factura)
        c.lst_FacturaLinea = lst_FacturaLinea.Select(Function(x) x.Copia()).ToList
        c.lst_Pago = lst_Pago.Select(Function(x) x.Copia()).ToList
        c.lst_FacturaImpuesto = New List(Of factura_impuesto)(lst_FacturaImpuesto)
        Return c
    End Function

    ''' <summary>Writes the factura row: inserts it (setting id) when new, else updates it.</summary>
    Public Sub Update(conn As MySqlConnection, trn As MySqlTransaction)
        Dim cmd = ClsVariablesSesion.Comando(conn, trn,
            "INSERT INTO factura (id, pto_vta_id, cliente_id, tipo, tipo_factura, nro_factura, fecha, vencimiento, observacion, conciliado, fe_request, fe_response, adicionales) " &
            "VALUES (@id, @pto_vta_id, @cliente_id, @tipo, @tipo_factura, @nro_factura, @fecha, @vencimiento, @observacion, @conciliado, @fe_request, @fe_response, @adicionales) " &
            "ON DUPLICATE KEY UPDATE pto_vta_id = VALUES(pto_vta_id), cliente_id = VALUES(cliente_id), tipo = VALUES(tipo), tipo_factura = VALUES(tipo_factura), " &
            "nro_factura = VALUES(nro_factura), fecha = VALUES(fecha), vencimiento = VALUES(vencimiento), observacion = VALUES(observacion), conciliado = VALUES(conciliado), " &
            "fe_request = VALUES(fe_request), fe_response = VALUES(fe_response), adicionales = VALUES(adicionales)",
            "@id", If(id > 0, CObj(id), DBNull.Value), "@pto_vta_id", If(Pto_vta Is Nothing, 0, Pto_vta.id), "@cliente_id", If(Cliente Is Nothing, 0, Cliente.id),
            "@tipo", tipo, "@tipo_factura", tipo_factura, "@nro_factura", nro_factura, "@fecha", fecha, "@vencimiento", vencimiento,
            "@observacion", observacion, "@conciliado", conciliado, "@fe_request", fe_request, "@fe_response", fe_response, "@adicionales", adicionales)
        cmd.ExecuteNonQuery()
        If id = 0 Then id = CInt(cmd.LastInsertedId)
    End Sub
End Class

''' <summary>
''' An invoice line. precio is the unit price with IVA and suntuario included; bonificacion
''' (discount) and interes are amounts for the whole line, IVA included; iva and suntuario are
''' rates (%). The v_ amounts are unrounded. Adicionales: TIPO_IVA (G gravado, the default; NG no
''' gravado; EX exento), ORDEN, PORC_PROMOCION.
''' </summary>
Public Class factura_linea
    Inherits ConAdicionales

    Public Property id As Integer
    Public Property producto_id As Integer
    Public Property producto_stk_id As Integer
    Public Property servicio_id As Integer
    Public Property orden_id As Integer
    Public Property promocion_linea_id As Integer
    Public Property descripcion As String = ""
    Public Property cod_bar As String = ""
    Public Property cantidad As Decimal
    Public Property precio As Decimal
    Public Property bonificacion As Decimal
    Public Property interes As Decimal
    Public Property iva As Decimal
    Public Property suntuario As Decimal
    ''' <summary>"D" marks a line deleted in memory; such lines count in no total.</summary>
    Public Property EstadoFila As String = ""
    Public Property Factura As factura
    Public Property Producto As New producto
    Public Property Producto_stk As New producto_stk
    ''' <summary>For a note's line, the invoice line it credits or debits.</summary>
    Public Property CredDeb As New factura_linea_cred_deb

    ''' <summary>A price with IVA and suntuario is net × Divisor / 100.</summary>
    Private ReadOnly Property Divisor As Decimal
        Get
            Return 100 + iva + suntuario
        End Get
    End Property

    ''' <summary>Unit price less the unit share of the discount, IVA included; interest apart.</summary>
    Public ReadOnly Property v_PrecioBonificado As Decimal
        Get
            Return precio - If(cantidad = 0, 0, bonificacion / cantidad)
        End Get
    End Property

    ''' <summary>precio × cantidad − bonificacion + interes, everything included.</summary>
    Public ReadOnly Property v_Subtotal As Decimal
        Get
            Return precio * cantidad - bonificacion + interes
        End Get
    End Property

    ''' <summary>IVA of precio × cantidad: 121 × 2 at 21% gives 42.</summary>
    Public ReadOnly Property v_montoIvaPeso As Decimal
        Get
            Return precio * cantidad * iva / Divisor
        End Get
    End Property

    Public ReadOnly Property v_iva_bonificacion As Decimal
        Get
            Return bonificacion * iva / Divisor
        End Get
    End Property

    ''' <summary>IVA of the interest (interest bears no suntuario).</summary>
    Public ReadOnly Property vMontoIvaInteresPeso As Decimal
        Get
            Return interes * iva / (100 + iva)
        End Get
    End Property

    Public ReadOnly Property v_montoSuntuarioPeso As Decimal
        Get
            Return precio * cantidad * suntuario / Divisor
        End Get
    End Property

    Public ReadOnly Property v_suntuario_bonificacion As Decimal
        Get
            Return bonificacion * suntuario / Divisor
        End Get
    End Property

    ''' <summary>The subtotal without its IVA (suntuario still in).</summary>
    Public ReadOnly Property vSubtotalSinIva As Decimal
        Get
            Return v_Subtotal - v_montoIvaPeso + v_iva_bonificacion - vMontoIvaInteresPeso
        End Get
    End Property

    ''' <summary>The net amount of the line: subtotal without IVA and suntuario (the IVA base).</summary>
    Public ReadOnly Property v_SubtotalBruto As Decimal
        Get
            Return vSubtotalSinIva - v_montoSuntuarioPeso + v_suntuario_bonificacion
        End Get
    End Property

    Public ReadOnly Property v_PrecioSinIva As Decimal
        Get
            Return precio - precio * iva / Divisor
        End Get
    End Property

    Public ReadOnly Property v_InteresSinIva As Decimal
        Get
            Return interes - vMontoIvaInteresPeso
        End Get
    End Property

    Public ReadOnly Property v_BonificacionSinIva As Decimal
        Get
            Return bonificacion - v_iva_bonificacion
        End Get
    End Property

    ''' <summary>G (gravado) unless the line says NG or EX.</summary>
    Public ReadOnly Property vTipoIvaAdic As String
        Get
            Dim tipoIva = getAdicional("TIPO_IVA")
            Return If(tipoIva = "", "G", tipoIva)
        End Get
    End Property

    Public ReadOnly Property vOrdenAdic As Integer
        Get
            Return CInt(Val(getAdicional("ORDEN")))
        End Get
    End Property

    Public ReadOnly Property vAdicPorcPromocion As Decimal
        Get
            Return AdicionalDecimal("PORC_PROMOCION")
        End Get
    End Property

    Public ReadOnly Property vEsLineaPromocion As Boolean
        Get
            Return promocion_linea_id > 0
        End Get
    End Property

    Public ReadOnly Property vDescripcionConfigurada As String
        Get
            Return descripcion
        End Get
    End Property

    ''' <summary>The product sold: the stock item's product, else the line's.</summary>
    Public ReadOnly Property vProducto As producto
        Get
            Return If(If(producto_stk_id > 0, Producto_stk.Producto, Nothing), Producto)
        End Get
    End Property

    Public ReadOnly Property v_CodigoBarra As String
        Get
            Return If(String.IsNullOrWhiteSpace(cod_bar), vProducto.cod_bar, cod_bar)
        End Get
    End Property

    Friend Function Copia() As factura_linea
        Return CType(MemberwiseClone(), factura_linea)
    End Function
End Class

Public Class factura_linea_cred_deb
    Public Property factura_linea_id As Integer
    Public Property Factura_linea As factura_linea
End Class

''' <summary>A tax charged on the invoice (e.g. an IIBB perception). Adicional PORCENTAJE: its rate.</summary>
Public Class factura_impuesto
    Inherits ConAdicionales

    Public Property importe As Decimal
    Public Property Impuesto As impuesto

    Public ReadOnly Property vAdicPorcentaje As Decimal
        Get
            Return AdicionalDecimal("PORCENTAJE")
        End Get
    End Property
End Class

''' <summary>A tax; tipo CREDITO, DEBITO or another kind.</summary>
Public Class impuesto
    Public Property nombre As String = ""
    Public Property tipo As String = ""
End Class

''' <summary>A payment. vuelto marks change given back.</summary>
Public Class pago
    Public Property importe As Decimal
    Public Property vuelto As Boolean
    Public Property Forma_pago As forma_pago
    Public Property PagoTarjeta As New pago_tarjeta
    Public Property PagoCtaCte As New pago_ctacte

    Public ReadOnly Property NombreFormaPago As String
        Get
            Return Forma_pago.nombre
        End Get
    End Property

    Public ReadOnly Property v_total As Decimal
        Get
            Return importe
        End Get
    End Property

    Friend Function Copia() As pago
        Return CType(MemberwiseClone(), pago)
    End Function
End Class

''' <summary>The card part of a payment; pago_tarjeta_id links it to another card payment it repeats.</summary>
Public Class pago_tarjeta
    Public Property id As Integer
    Public Property pago_tarjeta_id As Integer
    Public Property cupon As String = ""
    Public Property Tarjeta As tarjeta

    Public ReadOnly Property v_TarjetaNombre As String
        Get
            Return If(Tarjeta Is Nothing, "", Tarjeta.nombre)
        End Get
    End Property
End Class

Public Class tarjeta
    Public Property nombre As String = ""
End Class

''' <summary>The current-account part of a payment: its number of installments.</summary>
Public Class pago_ctacte
    Public Property cuotas As String = ""
End Class

''' <summary>A way of paying; tipo EFECTIVO, TARJETA ..., CTA CTE, ANTICIPO.</summary>
Public Class forma_pago
    Public Property nombre As String = ""
    Public Property tipo As String = ""
    Public Property Moneda As moneda
End Class

''' <summary>A currency; cotizacion is its value in pesos.</summary>
Public Class moneda
    Public Property simbolo As String = ""
    Public Property cotizacion As Decimal = 1
    ''' <summary>The currency this one is quoted from, if any.</summary>
    Public Property Base As moneda

    Public ReadOnly Property v_Base_o_Moneda As moneda
        Get
            Return If(Base, Me)
        End Get
    End Property

    ''' <summary>A peso amount in this currency.</summary>
    Public Function CotizarDePeso(importe As Decimal, Optional decimales As Integer = 2) As Decimal
        Return Math.Round(importe / cotizacion, decimales)
    End Function
End Class

Public Class usuario
    Public Property nombre As String = ""
End Class
