''' <summary>A receipt for payments on account (installments, invoices).</summary>
Public Class recibo
    Public Property nro_recibo As String = ""
    Public Property observaciones As String = ""
    Public Property Cliente As cliente
    Public Property PtoVta As pto_vta
    Public Property Usuario As usuario
    Public Property lst_ReciboLinea As New List(Of recibo_linea)
    Public Property lst_Pago As New List(Of pago)

    Public ReadOnly Property vUsuarioNombre As String
        Get
            Return Usuario?.nombre
        End Get
    End Property
End Class

''' <summary>What a receipt line pays: an installment (cuota) of a voucher (comprobante) or of a loan.</summary>
Public Class recibo_linea
    Public Property id As Integer
    Public Property descripcion As String = ""
    Public Property comprobante As String = ""
    Public Property cuota As Integer
    Public Property vencimiento As Date
    Public Property importe As Decimal
    Public Property ayuda_economica_id As Integer
    Public Property AyudaEconomica As ayuda_economica

    Public ReadOnly Property vSubtotal As Decimal
        Get
            Return importe
        End Get
    End Property
End Class

''' <summary>A loan to a client, paid in installments.</summary>
Public Class ayuda_economica
    Public Property fecha As Date
End Class

''' <summary>A delivery note, to an entity or from one branch to another.</summary>
Public Class remito
    Public Property num_remito As String = ""
    Public Property observaciones As String = ""
    Public Property sucursal_origen_id As Integer
    Public Property sucursal_destino_id As Integer
    Public Property Sucursal_destino As sucursal
    Public Property EntidadDestino As entidad
    Public Property PtoVta As pto_vta
    Public Property Usuario As usuario
    Public Property lst_RemitoLinea As New List(Of remito_linea)

    Public ReadOnly Property v_Usuario As String
        Get
            Return Usuario?.nombre
        End Get
    End Property
End Class

Public Class remito_linea
    Public Property cantidad As Decimal
    Public Property cod_bar As String = ""
    Public Property Producto_Stk As producto_stk

    Public ReadOnly Property v_Descripcion As String
        Get
            Return Producto_Stk.Producto.descripcion
        End Get
    End Property

    ''' <summary>The deposit the goods leave from: that of the stock item.</summary>
    Public ReadOnly Property v_DepositoOrigenNombre As String
        Get
            Return If(Producto_Stk.Deposito Is Nothing, "", Producto_Stk.Deposito.nombre)
        End Get
    End Property
End Class

Public Class producto
    Public Property id As Integer
    Public Property descripcion As String = ""
    Public Property magnitud As String = ""
    Public Property cod_bar As String = ""
    Public Property precio As Decimal
    Public Property unidades_bulto As Decimal

    ''' <summary>Packages for a quantity of units; the quantity itself when the product has no package size.</summary>
    Public Function vCantBultos(cantidad As Decimal) As Decimal
        Return If(unidades_bulto > 0, cantidad / unidades_bulto, cantidad)
    End Function
End Class

''' <summary>The stock of a product in a deposit.</summary>
Public Class producto_stk
    Public Property producto_id As Integer
    Public Property Producto As producto
    Public Property Deposito As deposito

    Public ReadOnly Property vPrecioVta As Decimal
        Get
            Return Producto.precio
        End Get
    End Property
End Class

Public Class deposito
    Public Property nombre As String = ""
End Class
