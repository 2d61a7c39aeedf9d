''' <summary>
''' Base of the rows that carry adicionales: extra key=value settings kept in the row's text column
''' "adicionales", one pair per line. Keys are compared without regard to case.
''' </summary>
Public MustInherit Class ConAdicionales
    Public Property adicionales As String = ""

    ''' <summary>The value of the key, or "" when the row does not have it.</summary>
    Public Function getAdicional(clave As String) As String
        For Each linea In Lineas()
            Dim i = linea.IndexOf("="c)
            If i > 0 AndAlso String.Equals(linea.Substring(0, i).Trim, clave.Trim, StringComparison.OrdinalIgnoreCase) Then
                Return linea.Substring(i + 1).Trim
            End If
        Next
        Return ""
    End Function

    ''' <summary>Sets the key to the value, replacing the line it had.</summary>
    Public Sub setAdicional(clave As String, valor As String)
        Dim resto = Lineas().Where(Function(l) Not (l.IndexOf("="c) > 0 AndAlso
                                       String.Equals(l.Substring(0, l.IndexOf("="c)).Trim, clave.Trim, StringComparison.OrdinalIgnoreCase)))
        adicionales = String.Join(vbLf, resto.Concat({clave.Trim & "=" & If(valor, "")}))
    End Sub

    ''' <summary>True when the key holds the value (trimmed, without regard to case).</summary>
    Public Function hasAdicional(clave As String, valor As String) As Boolean
        Return String.Equals(getAdicional(clave), If(valor, "").Trim, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function Lineas() As String()
        Return If(adicionales, "").Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>A number kept as an adicional (invariant decimal point); 0 when missing.</summary>
    Protected Function AdicionalDecimal(clave As String) As Decimal
        Return CDec(Val(getAdicional(clave)))
    End Function
End Class
