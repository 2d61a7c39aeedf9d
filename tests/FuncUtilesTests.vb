Imports modFunciones

Public Class FuncUtilesTests

    <Fact>
    Public Sub CuitValido_AceptaDigitoVerificadorCorrecto()
        Assert.True(FuncUtiles.CuitValido("20-12345678-6"))
        Assert.True(FuncUtiles.CuitValido("20123456786"))
        Assert.False(FuncUtiles.CuitValido("20-12345678-5"))
        Assert.False(FuncUtiles.CuitValido("2012345678"))
    End Sub

    <Fact>
    Public Sub CerosAIzq_RellenaAIzquierdaOADerecha()
        Assert.Equal("00000042", FuncUtiles.CerosAIzq("42", 8, "0", True))
        Assert.Equal("MARCA---", FuncUtiles.CerosAIzq("MARCA", 8, "-", False))
    End Sub

End Class
