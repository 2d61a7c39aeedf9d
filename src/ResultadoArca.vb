''' <summary>
''' Carries an outcome that starts as failure with empty texts.
''' </summary>
Public Class ResultadoArca
    Public Ok As Boolean = False
    Public Nro As String = ""
    Public Msg As String = ""

End Class

''' <summary>
''' Desconocido has value zero, so unset variables default to it.
''' </summary>
Public Enum EstadoArca
    Desconocido
    Conectando
    Conectado
    SinConexion
End Enum
