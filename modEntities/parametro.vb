''' <summary>A setting of the sales program, one row of the parametro table.</summary>
Public Class parametro
    ''' <summary>Names of parameters read from more than one place.</summary>
    Public Class p
        Public Const AFIP_FCE_FACTURACION_MINIMA As String = "AFIP FCE FACTURACION MINIMA"
    End Class

    ''' <summary>
    ''' The value of the parameter. A parameter not yet in the table is stored with the default,
    ''' description, access and module given, and the default is returned.
    ''' </summary>
    Public Shared Function GetValor(nombre As String, valorDefecto As String, descripcion As String,
                                    Optional acceso As ClsEnumerados.Acceso = ClsEnumerados.Acceso.General,
                                    Optional modulo As String = "") As String
        Dim valor = ClsVariablesSesion.Comando("SELECT valor FROM parametro WHERE nombre = @nombre", "@nombre", nombre).ExecuteScalar()
        If valor IsNot Nothing Then Return If(IsDBNull(valor), "", CStr(valor))

        ClsVariablesSesion.Comando("INSERT INTO parametro (nombre, valor, descripcion, acceso, modulo) VALUES (@nombre, @valor, @descripcion, @acceso, @modulo)",
                                   "@nombre", nombre, "@valor", valorDefecto, "@descripcion", descripcion,
                                   "@acceso", CInt(acceso), "@modulo", modulo).ExecuteNonQuery()
        Return valorDefecto
    End Function
End Class
