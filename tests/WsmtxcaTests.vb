Imports modEntities
Imports modFiscal.wsmtxcaServicio
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json.Linq
Imports System.Diagnostics
Imports System.IO
Imports System.Threading.Tasks

''' <summary>Vouchers with item detail authorized through WSMTXCA (ClsWsmtxca) by the ARCA stand-in.</summary>
Public Class WsmtxcaTests

    Private Shared Function Conectar() As ClsWsmtxca
        Dim ws As New ClsWsmtxca
        ' The company's certificate kept under a password of several characters (made by tests/run.sh).
        Dim ruta = Path.Combine(Path.GetDirectoryName(Datos.RutaCertificado), "cert-clave.p12")
        Assert.True(ws.Inicializar(Datos.UrlWsaa, "wsmtxca", ruta, "clave-1", "", "", "", "False"))
        Return ws
    End Function

    ''' <summary>The stand-in's last number for the point of sale and voucher type (0 before the first).</summary>
    Private Shared Function UltimoAutorizado(pv As Integer, tipo As Short) As Long
        Dim auth As New AuthRequestType With {.cuitRepresentada = 20123456786, .token = LoginTicket.Instancia.Token, .sign = LoginTicket.Instancia.Sign}
        Dim nro As Long, errores As CodigoDescripcionType() = Nothing, evento As CodigoDescripcionType = Nothing
        Call New MTXCAService().consultarUltimoComprobanteAutorizado(auth, New ConsultaUltimoComprobanteAutorizadoRequestType With {.numeroPuntoVenta = pv, .codigoTipoComprobante = tipo}, nro, False, errores, evento)
        Return nro
    End Function

    ''' <summary>
    ''' FE_AbreDocumento as a person at the counter meets it: a dialog it shows (MsgBox, titled with the
    ''' calling assembly's title) is closed with Return through xdotool, under the Xvfb of tests/run.sh;
    ''' dialogos tells whether one was. Fails instead of hanging when it never returns.
    ''' </summary>
    Private Shared Function Emitir(ws As ClsWsmtxca, f As factura, ByRef dialogos As Integer) As Boolean
        Dim cerrados = Path.GetTempFileName()
        Dim cerrador = Process.Start(New ProcessStartInfo("bash", "-c ""while sleep 0.3; do for w in $(xdotool search --onlyvisible --name '^modFiscal$'); do echo $w >> " & cerrados & "; xdotool windowfocus --sync $w key Return; done; done""") With {.UseShellExecute = False})
        Try
            Dim t = Task.Run(Function() ws.FE_AbreDocumento("E", f, New ClsFiscal With {.setFactura = f}))
            Assert.True(t.Wait(TimeSpan.FromSeconds(60)), "FE_AbreDocumento no terminó (¿un diálogo abierto?)")
            dialogos = File.ReadAllLines(cerrados).Length
            Return t.Result
        Finally
            cerrador.Kill()
            File.Delete(cerrados)
        End Try
    End Function

    <Fact>
    Public Sub FacturaA_TresItems_SeAutorizaMuestraElResultadoYGuardaElCae()
        Dim pv = Datos.PtoVta(40, "E")
        Dim vino = Datos.Linea("VINO", 131, 1, 21)
        vino.suntuario = 10
        Dim f = Datos.Factura(pv, Datos.Cliente("RESPONSABLE INSCRIPTO", "30-70000000-8", 1), "A", "VENTA",
                              Datos.Linea("ARROZ", 121, 2, 21), Datos.Linea("LECHE", 110.5D, 1, 10.5D), vino)
        Dim ws = Conectar()
        Dim siguiente = UltimoAutorizado(40, 1) + 1
        Dim dialogos As Integer

        Assert.True(Emitir(ws, f, dialogos), ws.Errmensaje)
        Assert.NotEqual(0, dialogos)
        Assert.Equal(siguiente, UltimoAutorizado(40, 1))

        Dim leida = Datos.Guardada(f.id)
        Assert.Equal("0040-" & siguiente.ToString("00000000"), leida.nro_factura)
        Assert.NotEmpty(leida.getAdicional("fe_cae"))
        ' The voucher sent: net 400 at two rates, IVA 73.50, suntuario 10; the wine at 110 without IVA.
        Dim enviado = JObject.Parse(leida.fe_response)
        Assert.Equal(483.5D, enviado("importeTotal").Value(Of Decimal))
        Assert.Equal(110D, enviado("arrayItems")(2)("precioUnitario").Value(Of Decimal))
    End Sub

    <Fact>
    Public Sub FacturaA_SuntuarioConBonificacion_EnviaLosOtrosTributosNetos()
        Dim pv = Datos.PtoVta(42, "E")
        ' 1460 is net 1000 + IVA 210 + suntuario 250 (25 %); the 146 off the line takes 25 of the suntuario.
        Dim licor = Datos.Linea("LICOR", 1460, 2, 21, 146)
        licor.suntuario = 25
        Dim f = Datos.Factura(pv, Datos.Cliente("RESPONSABLE INSCRIPTO", "30-70000000-8", 1), "A", "VENTA", licor, Datos.Linea("ARROZ", 121, 1, 21))
        Dim ws = Conectar()
        Dim dialogos As Integer

        Assert.True(Emitir(ws, f, dialogos), ws.Errmensaje)
        Dim enviado = JObject.Parse(Datos.Guardada(f.id).fe_response)
        Assert.Equal(475D, enviado("importeOtrosTributos").Value(Of Decimal))
        Assert.Equal(475D, enviado("arrayOtrosTributos")(0)("importe").Value(Of Decimal))
    End Sub

    <Fact>
    Public Sub TipoDeDocumentoSinCodigoArca_SeRechazaSinAutorizarNiMostrarDialogo()
        Dim pv = Datos.PtoVta(41, "E")
        Dim cli = Datos.Cliente("CONSUMIDOR FINAL", "12345678")
        cli.tipo_documento = "CEDULA"   ' a number, but a type ARCA has no code for
        Dim f = Datos.Factura(pv, cli, "B", "VENTA", Datos.Linea("ARROZ", 121, 1, 21))
        Dim ws = Conectar()
        Dim ultimo = UltimoAutorizado(41, 6)
        Dim dialogos As Integer

        Assert.False(Emitir(ws, f, dialogos))
        Assert.Contains("Tipo o número de documento inválido", ws.Errmensaje)
        Assert.Equal(0, dialogos)
        Assert.Equal(ultimo, UltimoAutorizado(41, 6))
    End Sub

End Class
