Module Programa
    Sub Main()
    End Sub
End Module
