''' <summary>
''' One row of ARCA's code tables (ALICUOTAS, COMPROBANTES_VENTAS, DOCUMENTOS, ...): the table
''' name, ARCA's code and description, and adicionales that tie the code to the program's own
''' values (tipo_factura, tipo, valor, TIPO_DOCUMENTO, magnitud, impuesto, ...).
''' </summary>
Public Class afip_tablas
    Inherits ConAdicionales

    Public Property nombre As String = ""
    Public Property codigo As String = ""
    Public Property descripcion As String = ""

    ''' <summary>The rate of an ALICUOTAS row (its "valor" adicional).</summary>
    Public ReadOnly Property vValorIVA As Decimal
        Get
            Return AdicionalDecimal("valor")
        End Get
    End Property

    ''' <summary>A legend that replaces the operation name of a voucher type.</summary>
    Public ReadOnly Property vLeyendaTipoFacturaAdic As String
        Get
            Return getAdicional("LEYENDA_TIPO_FACTURA")
        End Get
    End Property

    Friend Shared Function Cargar() As List(Of afip_tablas)
        Dim lst As New List(Of afip_tablas)
        Using dr = ClsVariablesSesion.Comando("SELECT nombre, codigo, descripcion, adicionales FROM afip_tablas ORDER BY id").ExecuteReader()
            While dr.Read()
                lst.Add(New afip_tablas With {.nombre = dr.GetString(0), .codigo = dr.GetString(1), .descripcion = dr.GetString(2), .adicionales = dr.GetString(3)})
            End While
        End Using
        Return lst
    End Function

    Private Shared Function Tabla(nombre As String) As IEnumerable(Of afip_tablas)
        Return ClsEnumerados.Instancia.lstAfipTablas.Where(Function(x) x.nombre.Trim.ToUpper = nombre)
    End Function

    ''' <summary>
    ''' The ARCA code of the OTROS_TRIBUTOS row for a tax the program names (its "impuesto"
    ''' adicional, e.g. SUNTUARIO, PERCEPCION IIBB); "" when there is none.
    ''' </summary>
    Public Shared Function getCodigo(impuesto As String) As String
        Dim fila = Tabla("OTROS_TRIBUTOS").FirstOrDefault(Function(x) x.hasAdicional("impuesto", impuesto))
        Return If(fila Is Nothing, "", fila.codigo)
    End Function

    ''' <summary>True when the voucher code is a Factura de Crédito Electrónica MiPyME type.</summary>
    Public Shared Function TipoCbteEsFacturaCredito(codigo As String) As Boolean
        Return Tabla("COMPROBANTES_VENTAS_FCE").Any(Function(x) x.codigo = If(codigo, "").Trim)
    End Function

    ''' <summary>
    ''' The voucher code of the invoice or note. A note takes the class of the invoice it refers to
    ''' (tipoCbteAsoc, or else the fe_codigo_comprobante of the invoice its first line points to):
    ''' FCE when that one was. An invoice is FCE when the client is enrolled (CARACT_AFIP_FCE = SI)
    ''' and its total is above the AFIP FCE FACTURACION MINIMA parameter. 0 when no row matches.
    ''' </summary>
    Public Shared Function GetCodigoTipoComprobante(factura As factura, Optional tipoCbteAsoc As String = "") As Integer
        Dim esFCE As Boolean
        If factura.tipo_factura = "VENTA" Then
            esFCE = factura.Cliente IsNot Nothing AndAlso factura.Cliente.vCaractAFIPFCE = "SI" AndAlso
                    Math.Abs(factura.v_TotalFactura) > CDec(Val(parametro.GetValor(parametro.p.AFIP_FCE_FACTURACION_MINIMA, "100000",
                                                                                    "Minimo que impone la AFIP para hacer FCE")))
        Else
            If String.IsNullOrEmpty(tipoCbteAsoc) AndAlso factura.lst_FacturaLinea.Count > 0 Then
                Dim linea = factura.lst_FacturaLinea.First.CredDeb.Factura_linea
                If linea IsNot Nothing AndAlso linea.Factura IsNot Nothing Then tipoCbteAsoc = linea.Factura.getAdicional("fe_codigo_comprobante")
            End If
            esFCE = TipoCbteEsFacturaCredito(tipoCbteAsoc)
        End If
        If esFCE Then Return GetCodigoTipoComprobanteFCE(factura)
        Return CodigoPorLetra("COMPROBANTES_VENTAS", factura)
    End Function

    ''' <summary>The COMPROBANTES_VENTAS_FCE code for the invoice's operation and letter; 0 when none.</summary>
    Public Shared Function GetCodigoTipoComprobanteFCE(factura As factura) As Integer
        Return CodigoPorLetra("COMPROBANTES_VENTAS_FCE", factura)
    End Function

    ''' <summary>The letter is the last character of tipo, so "A" and an FCE "CA" both give A.</summary>
    Private Shared Function CodigoPorLetra(nombreTabla As String, factura As factura) As Integer
        Dim letra = Right(If(factura.tipo, "").Trim, 1)
        Dim fila = Tabla(nombreTabla).FirstOrDefault(Function(x) x.hasAdicional("tipo_factura", factura.tipo_factura) AndAlso x.hasAdicional("tipo", letra))
        Return If(fila IsNot Nothing AndAlso IsNumeric(fila.codigo), CInt(fila.codigo), 0)
    End Function
End Class
