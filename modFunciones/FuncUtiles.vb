Public Class FuncUtiles

    ''' <summary>
    ''' Pads valor to largo characters with relleno, on the left when izquierda is True and on the
    ''' right otherwise. A longer value is returned as it is.
    ''' </summary>
    Public Shared Function CerosAIzq(valor As String, largo As Integer, relleno As String, izquierda As Boolean) As String
        If valor Is Nothing Then valor = ""
        If izquierda Then
            Return valor.PadLeft(largo, CChar(relleno))
        End If
        Return valor.PadRight(largo, CChar(relleno))
    End Function

    ''' <summary>
    ''' True for an 11-digit CUIT or CUIL (dashes allowed) whose last digit is the modulo 11 check
    ''' digit of the first ten.
    ''' </summary>
    Public Shared Function CuitValido(cuit As String) As Boolean
        Dim digitos As String = If(cuit, "").Replace("-", "").Trim()
        If digitos.Length <> 11 OrElse Not digitos.All(AddressOf Char.IsDigit) Then Return False
        Dim pesos() As Integer = {5, 4, 3, 2, 7, 6, 5, 4, 3, 2}
        Dim suma As Integer = 0
        For i As Integer = 0 To 9
            suma += CInt(Val(digitos(i))) * pesos(i)
        Next
        Dim verificador As Integer = 11 - (suma Mod 11)
        If verificador = 11 Then verificador = 0
        If verificador = 10 Then verificador = 9
        Return verificador = CInt(Val(digitos(10)))
    End Function

End Class
