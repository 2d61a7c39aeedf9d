''' <summary>A point of sale. Its adicionales configure it (TIPO_FACTURA, CERTIFICADO, DNI_DEFECTO, ...).</summary>
Public Class pto_vta
    Inherits ConAdicionales

    Public Property id As Integer
    Public Property nro As Integer
    Public Property certificado_id As Integer
    Public Property Sucursal As sucursal
    Public Property PtoVtaFiscal As fiscal

    ''' <summary>The point of sale's adicionales.</summary>
    Public ReadOnly Property Adicional As ConAdicionales
        Get
            Return Me
        End Get
    End Property

    ''' <summary>True when it issues electronic vouchers through ARCA's web services (TIPO_FACTURA starting with "E").</summary>
    Public ReadOnly Property v_FEWebService As Boolean
        Get
            Return getAdicional("TIPO_FACTURA").StartsWith("E")
        End Get
    End Property

    ''' <summary>True when it prints on a fiscal printer.</summary>
    Public ReadOnly Property vEsFiscal As Boolean
        Get
            Return Not v_FEWebService AndAlso PtoVtaFiscal IsNot Nothing AndAlso PtoVtaFiscal.vEsFiscal
        End Get
    End Property

    ''' <summary>The certificate, read from the database by certificado_id.</summary>
    Public ReadOnly Property Certificado As certificado
        Get
            Return If(certificado_id > 0, certificado.Cargar(certificado_id), Nothing)
        End Get
    End Property
End Class

''' <summary>The fiscal printer of a point of sale.</summary>
Public Class fiscal
    Public Property pto_vta_id As Integer
    Public Property Pto_vta As pto_vta
    Public Property marca As String = ""
    Public Property modelo As String = ""
    Public Property puerto As String = ""
    Public Property baudios As String = ""

    ''' <summary>True when a printer is configured (it has a make).</summary>
    Public ReadOnly Property vEsFiscal As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(marca)
        End Get
    End Property
End Class

Public Class sucursal
    Public Property Entidad As entidad
    Public Property Empresa As empresa
End Class

''' <summary>The issuing company. Adicional CERTIFICADO: path of its certificate file.</summary>
Public Class empresa
    Inherits ConAdicionales

    Public Property cuit As String = ""
    Public Property marca As String = ""
    Public Property certificado_id As Integer

    ''' <summary>The certificate, read from the database by certificado_id.</summary>
    Public ReadOnly Property Certificado As certificado
        Get
            Return If(certificado_id > 0, certificado.Cargar(certificado_id), Nothing)
        End Get
    End Property
End Class

''' <summary>A signing certificate (PKCS#12 bytes) kept in the database.</summary>
Public Class certificado
    Public Property archivo As Byte()

    ''' <summary>The certificate row with that id, or Nothing.</summary>
    Friend Shared Function Cargar(id As Integer) As certificado
        Dim archivo = ClsVariablesSesion.Comando("SELECT archivo FROM certificado WHERE id = @id", "@id", id).ExecuteScalar()
        Return If(archivo Is Nothing, Nothing, New certificado With {.archivo = If(IsDBNull(archivo), Nothing, CType(archivo, Byte()))})
    End Function
End Class
