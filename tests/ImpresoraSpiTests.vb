Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports modEntities
Imports modFiscal
Imports MySql.Data.MySqlClient

''' <summary>
''' The SPI fiscal printer jobs through ClsFiscal, against the SPI stand-in and MariaDB.
''' Points of sale 20-39. The printer's counters are shared in the process: read the last number first.
''' </summary>
Public Class ImpresoraSpiTests

    ''' <summary>A ClsFiscal connected to the point of sale's printer, as the sales program does first.</summary>
    Private Shared Function Conectado(pv As pto_vta) As ClsFiscal
        ' ControlarSiTieneFiscal has to succeed before any print call. The assertion message
        ' carries oFiscalElectronica.Errmensaje, so a failed connection shows the printer's own
        ' error text in the test output.
        Dim cf As New ClsFiscal
        Assert.True(cf.ControlarSiTieneFiscal(pv.PtoVtaFiscal), cf.oFiscalElectronica.Errmensaje)
        Return cf
    End Function

    ''' <summary>What the printer's journal got while accion ran.</summary>
    Private Shared Function Impreso(accion As Action) As String
        ' Each call captures only what is printed while accion runs. Because of that, several jobs
        ' in one test can be checked one by one, and line counts such as Renglones are not
        ' inflated by earlier jobs.
        Return Datos.Impreso("SPI_FISCAL_JOURNAL", "spi_fiscal_journal.txt", accion)
    End Function

    ''' <summary>
    ''' Splits on CRLF or on LF, so either line ending works, and counts the lines that contain
    ''' parte anywhere. For example, a journal with two item lines ending in "(IVA 21%)" gives 2.
    ''' </summary>
    Private Shared Function Renglones(texto As String, parte As String) As Integer
        Return texto.Split({vbCrLf, vbLf}, StringSplitOptions.None).Count(Function(r) r.Contains(parte))
    End Function

    ''' <summary>
    ''' Appends the payments to the invoice's own list in the order given and returns the same
    ''' instance, so a paid invoice can be built in a single expression.
    ''' </summary>
    Private Shared Function ConPago(f As factura, ParamArray pagos() As pago) As factura
        f.lst_Pago.AddRange(pagos)
        Return f
    End Function

    ''' <summary>
    ''' The printer's counters are shared, so every number is expected as the last number read just
    ''' before the job plus one, never as a fixed value.
    ''' </summary>
    <Fact>
    Public Sub FacturaB_AgrupaLineasYPagos_LuegoFacturaA_ConPreciosNetos()
        Dim pv = Datos.PtoVta(20, "FC", "HASAR", "1", "9600")
        pv.setAdicional("VENDEDOR", "1")
        pv.setAdicional("PIE_DETALLE", "GRACIAS POR SU COMPRA")
        Dim cf = Conectado(pv)
        ' Each line's price includes 21% IVA. 121 / 1.21 = 100 net for each YERBA unit and 60.50 /
        ' 1.21 = 50 for AZUCAR. The two payments, 100 + 202.50 = 302.50, match 121 + 121 + 60.50.
        Dim fb = ConPago(Datos.Factura(pv, Datos.Cliente("CONSUMIDOR FINAL", "0"), "B", "VENTA",
                                       Datos.Linea("YERBA 1KG", 121, 1, 21), Datos.Linea("YERBA 1KG", 121, 1, 21), Datos.Linea("AZUCAR 1KG", 60.5D, 1, 21)),
                         Datos.Pago("EFECTIVO", "EFECTIVO", 100), Datos.Pago("CUENTA CORRIENTE", "CTA CTE", 202.5D))
        ' With VENDEDOR set to "1" on the point of sale, the journal shows this user's name as the
        ' seller, asserted below as "Vend:ANA".
        fb.Usuario = New usuario With {.nombre = "ANA"}
        ' Read before printing, since another test may have advanced the shared B counter.
        Dim ultB = cf.getUltimoNroFactura(fb)
        Dim nro As String = ""
        ' nro is set inside the lambda; FacturaFiscal returns the new voucher number as a string,
        ' which is compared with CStr(ultB + 1).
        Dim texto = Impreso(Sub() nro = cf.FacturaFiscal(fb))

        Assert.Equal(CStr(ultB + 1), nro)
        ' The header pads the number to eight digits through the 00000000 format, so 41 prints as
        ' 00000041.
        Assert.Contains($"FACTURA B (FC)  Nro {ultB + 1:00000000}", texto)
        ' Only two item lines carry the rate: the two identical YERBA lines were merged into one
        ' "2 x" line.
        Assert.Equal(2, Renglones(texto, "(IVA 21%)"))
        Assert.Contains("2 x 100.00 YERBA 1KG (IVA 21%)", texto)
        Assert.Contains("1 x 50.00 AZUCAR 1KG (IVA 21%)", texto)
        Assert.Equal(2, Renglones(texto, "Pago: "))
        ' The regex allows any run of spaces between TOTAL and the amount, so the test does not
        ' depend on the printer's column padding.
        Assert.Matches("TOTAL +302\.50", texto)
        Assert.Contains("Vend:ANA", texto)
        Assert.Contains("GRACIAS POR SU COMPRA", texto)

        ' Invoice A to a registered client: the printer gets the net price and adds the IVA.
        Dim fa = Datos.Factura(pv, Datos.Cliente("RESPONSABLE INSCRIPTO", "30-71234567-1", 1), "A", "VENTA", Datos.Linea("HELADERA", 242, 1, 21))
        ' Invoice A has its own counter, read from fa and not from fb.
        Dim ultA = cf.getUltimoNroFactura(fa)
        ' The line's 242 is sent as 242 / 1.21 = 200 net, and the printer adds 42 of IVA back,
        ' giving TOTAL 242.00.
        texto = Impreso(Sub() nro = cf.FacturaFiscal(fa))
        Assert.Equal(CStr(ultA + 1), nro)
        ' Printing an A invoice left the B counter where the first invoice put it.
        Assert.Equal(ultB + 1, cf.getUltimoNroFactura(fb))
        Assert.Contains($"FACTURA A (FC)  Nro {ultA + 1:00000000}", texto)
        Assert.Contains("1 x 200.00 HELADERA (IVA 21%)", texto)
        Assert.Matches("TOTAL +242\.00", texto)

        ' A tique (tipo T) through the older call prints as TI and shares the B counter.
        Dim tique = Datos.Factura(pv, Datos.Cliente("CONSUMIDOR FINAL", "0"), "T", "VENTA", Datos.Linea("YERBA 1KG", 121, 1, 21))
#Disable Warning BC40000
        texto = Impreso(Sub() nro = cf.TicketFactura(tique))
#Enable Warning BC40000
        ' ultB + 2 because the B invoice above already took ultB + 1.
        Assert.Equal(CStr(ultB + 2), nro)
        Assert.Contains($"TIQUE (TI)  Nro {ultB + 2:00000000}", texto)
    End Sub

    <Fact>
    Public Sub NotaCredito_ConLaFacturaReferida_YNotaDebito()
        Dim pv = Datos.PtoVta(21, "FC", "HASAR", "1", "9600")
        Dim cf = Conectado(pv)
        Dim cli = Datos.Cliente("CONSUMIDOR FINAL", "0")
        ' Credit notes are stored with negative prices; the printer gets them positive.
        Dim nc = Datos.Factura(pv, cli, "B", "NOTA DE CREDITO", Datos.Linea("YERBA 1KG", -121, 1, 21))
        ' Credit notes keep a counter apart from invoices, read from the note itself.
        Dim ultNc = cf.getUltimoNroFactura(nc)
        Dim nro As String = ""
        ' The letter passed as the second argument is prefixed to the referred voucher number,
        ' which prints as "B0021-00000042".
        Dim texto = Impreso(Sub() nro = cf.NotaCreditoFiscal(nc, "B", "0021-00000042"))
        Assert.Equal(CStr(ultNc + 1), nro)
        Assert.Contains($"NOTA DE CREDITO B (NC)  Nro {ultNc + 1:00000000}", texto)
        Assert.Contains("Comprobante asociado: B0021-00000042", texto)
        Assert.Contains("1 x 100.00 YERBA 1KG (IVA 21%)", texto)
        Assert.Matches("TOTAL +121\.00", texto)
        ' A tique's credit note (tipo T) prints as a note too, on the same counter.
        texto = Impreso(Sub() nro = cf.TicketNotaCredito(Datos.Factura(pv, cli, "T", "NOTA DE CREDITO", Datos.Linea("YERBA 1KG", -121, 1, 21)), "T", "0021-00000043"))
        Assert.Equal(CStr(ultNc + 2), nro)
        Assert.Contains($"NOTA DE CREDITO B (NC)  Nro {ultNc + 2:00000000}", texto)

        ' 60.50 / 1.21 = 50 net, and the single cash payment equals the total, so the payment line
        ' reads 60.50.
        Dim nd = ConPago(Datos.Factura(pv, cli, "B", "NOTA DE DEBITO", Datos.Linea("INTERES POR MORA", 60.5D, 1, 21)), Datos.Pago("EFECTIVO", "EFECTIVO", 60.5D))
        ' Debit notes have a counter of their own, separate from invoices and credit notes.
        Dim ultNd = cf.getUltimoNroFactura(nd)
        texto = Impreso(Sub() nro = cf.NotaDebitoFiscal(nd))
        Assert.Equal(CStr(ultNd + 1), nro)
        Assert.Contains($"NOTA DE DEBITO B (ND)  Nro {ultNd + 1:00000000}", texto)
        Assert.Contains("1 x 50.00 INTERES POR MORA (IVA 21%)", texto)
        Assert.Matches("Pago: EFECTIVO +60\.50", texto)
    End Sub

    <Fact>
    Public Sub Recibo_DosLineas_YReciboOficial()
        Dim pv = Datos.PtoVta(22, "FC", "HASAR", "1", "9600")
        Dim cf = Conectado(pv)
        ' nro_recibo is printed as its own "Recibo:" line, apart from the printer's number.
        Dim re As New recibo With {.nro_recibo = "0022-00000015", .Cliente = Datos.Cliente("CONSUMIDOR FINAL", "30111222"), .PtoVta = pv}
        ' Two installments of 1000 each. Each prints as "1 x 1000.00 ... (IVA 0%)" with no IVA
        ' split, so the total is 2000.00.
        For cuota = 1 To 2
            re.lst_ReciboLinea.Add(New recibo_linea With {.descripcion = $"Cuota {cuota}/3 Factura 0022-00000010", .comprobante = "0022-00000010",
                                   .cuota = cuota, .vencimiento = Date.Today.AddMonths(cuota), .importe = 1000})
        Next
        re.lst_Pago.Add(Datos.Pago("EFECTIVO", "EFECTIVO", 2000))
        ' The same ClsFiscal printed an invoice A before: the receipt is still the receipt's own.
        cf.FacturaFiscal(Datos.Factura(pv, Datos.Cliente("RESPONSABLE INSCRIPTO", "30-71234567-1", 1), "A", "VENTA", Datos.Linea("HELADERA", 242, 1, 21)))
        ' Read after the invoice. The receipt expects ult + 1 and the official receipt ult + 2, so
        ' both take numbers from this one counter.
        Dim ult = cf.oFiscal.NIF_ULT_DNF

        Dim texto = Impreso(Sub() cf.ReciboFiscal(re))
        Assert.Contains($"RECIBO B (RC)  Nro {ult + 1:00000000}", texto)
        Assert.Contains("Recibo: 0022-00000015", texto)
        Assert.Contains("1 x 1000.00 Cuota 1/3 Factura 0022-00000010 (IVA 0%)", texto)
        Assert.Contains("1 x 1000.00 Cuota 2/3 Factura 0022-00000010 (IVA 0%)", texto)
        Assert.Matches("TOTAL +2000\.00", texto)
        ' The payment is shown by its description followed by two spaces.
        Assert.Contains("EFECTIVO  ", texto)

        ' ReciboOficial reuses the same recibo and prints as RECIBO X on the next number.
        texto = Impreso(Sub() cf.ReciboOficial(re))
        Assert.Contains($"RECIBO X (RCX)  Nro {ult + 2:00000000}", texto)
        ' The official receipt repeats both installment lines.
        Assert.Equal(2, Renglones(texto, "(IVA 0%)"))
    End Sub

    <Fact>
    Public Sub Remito_AgrupaPorProducto_YLaCabeceraQuedaEnLaImpresora()
        Dim pv = Datos.PtoVta(24, "FC", "HASAR", "1", "9600")
        ' CABECERA_DETALLE is printed on the remito and also stays stored in the printer, as
        ' Cabecera_Lee shows below.
        pv.setAdicional("CABECERA_DETALLE", "SUCURSAL CENTRO")
        Dim cf = Conectado(pv)
        ' Both lines point to this one stock record, so they are grouped into a single line of 2 +
        ' 1 = 3 units at the product's price of 50.
        Dim stk As New producto_stk With {.producto_id = 7, .Producto = New producto With {.id = 7, .descripcion = "TORNILLO 6MM", .precio = 50},
                                          .Deposito = New deposito With {.nombre = "DEPOSITO 1"}}
        Dim r As New remito With {.num_remito = "0024-00000031", .PtoVta = pv, .EntidadDestino = Datos.Cliente("RESPONSABLE INSCRIPTO", "30-71234567-1", 1)}
        r.lst_RemitoLinea.Add(New remito_linea With {.cantidad = 2, .cod_bar = "7790001", .Producto_Stk = stk})
        r.lst_RemitoLinea.Add(New remito_linea With {.cantidad = 1, .cod_bar = "7790001", .Producto_Stk = stk})
        ' Remitos use their own counter, read through getUltimoNroRemito.
        Dim ult = cf.getUltimoNroRemito(r)
        Dim nro As String = ""

        Dim texto = Impreso(Sub() nro = cf.RemitoFiscal(r))
        Assert.Equal(CStr(ult + 1), nro)
        Assert.Contains($"REMITO (RM)  Nro {ult + 1:00000000}", texto)
        Assert.Contains("SUCURSAL CENTRO", texto)
        Assert.Contains("Remito: 0024-00000031", texto)
        Assert.Contains("Resp. IVA: 2", texto)
        ' The grouped line shows quantity, price, description, a 0% rate, the barcode and the
        ' deposit name.
        Assert.Contains("3 x 50.00 TORNILLO 6MM (IVA 0%) 7790001 DEPOSITO 1", texto)
        Assert.Equal("SUCURSAL CENTRO", cf.Cabecera_Lee(pv.PtoVtaFiscal, 1))
        Assert.Equal("", cf.Cabecera_Lee(pv.PtoVtaFiscal, 99))
    End Sub

    <Fact>
    Public Sub Jornada_CierresXZ_Reporte_YDocumentosDePrueba()
        Dim pv = Datos.PtoVta(23, "FC", "HASAR", "1", "9600")
        Dim cf = Conectado(pv)
        Dim fiscal = pv.PtoVtaFiscal

        ' The test documents print as a receipt X and a remito, both through the same journal
        ' capture.
        Dim texto = Impreso(Sub()
                                cf.testRecibo()
                                cf.testRemitoFiscal()
                            End Sub)
        Assert.Contains("RECIBO X (RCX)", texto)
        Assert.Contains("REMITO (RM)", texto)

        ' Both Z counters are read before closing, so the expected values are relative to what
        ' earlier runs left.
        Dim ultZ = cf.getUltimoCierreZ(), cantZ = cf.getCantidadZEmitidos()
        texto = Impreso(Sub()
                            ' Order: X report first, then the Z closing, then a Z report covering
                            ' only the closing just made (ultZ + 1 to ultZ + 1).
                            Assert.True(cf.CierreX(fiscal))
                            Assert.True(cf.CierreZ(fiscal))
                            Assert.True(cf.ReporteZCierreZ(fiscal, ultZ + 1, ultZ + 1, "T"))
                        End Sub)
        ' A single Z closing raises both the last Z number and the count of Z closings by exactly
        ' one.
        Assert.Equal(ultZ + 1, cf.getUltimoCierreZ())
        Assert.Equal(cantZ + 1, cf.getCantidadZEmitidos())
        Assert.Contains("INFORME X", texto)
        Assert.Contains($"CIERRE Z Nro {ultZ + 1:00000000}", texto)
        Assert.Contains($"REPORTE Z {ultZ + 1} a {ultZ + 1}", texto)
    End Sub

    <Fact>
    Public Sub ControlarSiTieneFiscal_SinPuerto_FalseConElMensaje_ConPuerto_True()
        ' No TIPO_FACTURA: the printer's own documents (FC), as FacturaFiscal takes it.
        Dim pv = Datos.PtoVta(25, "", "HASAR", "", "9600")
        Dim cf As New ClsFiscal
        ' With an empty port the connection fails: the call returns False and leaves the message
        ' in oFiscalElectronica.Errmensaje.
        Assert.False(cf.ControlarSiTieneFiscal(pv.PtoVtaFiscal))
        Assert.Equal("No se pudo establecer la comunicación con la Impresora Fiscal.", cf.oFiscalElectronica.Errmensaje)
        ' A failed attempt does not hold the next one back.
        pv.PtoVtaFiscal.puerto = "1"
        ' The same instance connects once a port is set.
        Assert.True(cf.ControlarSiTieneFiscal(pv.PtoVtaFiscal))
        Dim f = Datos.Factura(pv, Datos.Cliente("CONSUMIDOR FINAL", "0"), "B", "VENTA", Datos.Linea("YERBA 1KG", 121, 1, 21))
        Dim ult = cf.getUltimoNroFactura(f)
        ' Printing works right after the retry, with the number following the counter read just
        ' before.
        Assert.Contains($"FACTURA B (FC)  Nro {ult + 1:00000000}", Impreso(Sub() cf.FacturaFiscal(f)))
    End Sub

    <Fact>
    Public Sub FormaPagoInfoCuotas_CtaCteEnTresCuotasYTarjeta()
        Dim ctaCte = Datos.Pago("CUENTA CORRIENTE", "CTA CTE", 300)
        ' cuotas is a string; 300 / 3 = 100 per installment, shown as "Cuotas: 3 de 100".
        ctaCte.PagoCtaCte.cuotas = "3"
        Dim tarjeta = Datos.Pago("TARJETA DE CREDITO", "TARJETA", 200)
        tarjeta.PagoTarjeta = New pago_tarjeta With {.Tarjeta = New tarjeta With {.nombre = "VISA"}, .cupon = "1234"}
        ' No printer is connected; only the payment text is built from the invoice given through
        ' setFactura.
        Dim cf As New ClsFiscal With {.setFactura = ConPago(New factura With {.tipo = "B", .tipo_factura = "VENTA"}, ctaCte, tarjeta)}
        Dim dolar As New moneda With {.simbolo = "U$S", .cotizacion = 50}
        ' The culture is switched to es-AR for the comma decimals in "$300,00" and restored in
        ' Finally, so later code on this thread keeps its own culture.
        Dim cultura = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-AR")
        Try
            Assert.Equal("CUENTA CORRIENTE $300,00 Cuotas: 3 de 100 | VISA C:1234 $200,00", cf.vStrFormaPagoInfoCuotas)
            ' At a cotizacion of 50: 300 / 50 = 6, 100 / 50 = 2 per installment, and 200 / 50 = 4.
            ' U$S replaces $ as the symbol.
            Assert.Equal("CUENTA CORRIENTE U$S6,00 Cuotas: 3 de 2 | VISA C:1234 U$S4,00", cf.vStrFormaPagoInfoCuotas(dolar))
            ' Index 1 is the card, the second payment added, at 200 / 50 = 4.
            Assert.Equal(4D, CDec(cf.lstFormaPagoInfoCuotas(dolar)(1).total))
        Finally
            Thread.CurrentThread.CurrentCulture = cultura
        End Try
    End Sub

    <Fact>
    Public Sub PuedeImprimir_DescuentoContraElNeto_YMasDeSeisPagos()
        Dim pv = Datos.PtoVta(26, "FC", "HASAR", "1", "9600")
        Dim cf = Conectado(pv)
        Dim cli = Datos.Cliente("CONSUMIDOR FINAL", "0")
        ' The DESCUENTO line cancels the whole HELADERA amount, and the print is refused with an
        ' exception.
        Dim f = Datos.Factura(pv, cli, "B", "VENTA", Datos.Linea("HELADERA", 121, 1, 21), Datos.Linea("DESCUENTO", -121, 1, 21))
        f.conciliado = True
        Dim ult = cf.getUltimoNroFactura(f)
        ' A Function lambda is needed here because FacturaFiscal returns a value.
        Dim ex = Assert.Throws(Of Exception)(Function() cf.FacturaFiscal(f))
        Assert.StartsWith("La impresora fiscal no admite descuentos", ex.Message)
        ' A credit note's suntuario (stored negative) adds to its net: 100 + 9 against a discount of 96.
        Dim sunt = Datos.Linea("LICOR", -130, 1, 21)
        sunt.suntuario = 9
        ' 116.16 / 1.21 = 96 net of discount. LICOR's 130 is 100 net + 21 IVA + 9 suntuario.
        Dim nc = Datos.Factura(pv, cli, "B", "NOTA DE CREDITO", sunt, Datos.Linea("DESCUENTO", 116.16D, 1, 21))
        nc.conciliado = True
        ' The assertion is that no exception is thrown: the note is accepted.
        cf.NotaCreditoFiscal(nc, "B", "0026-00000001")

        f = Datos.Factura(pv, cli, "B", "VENTA", Datos.Linea("HELADERA", 700, 1, 21))
        f.conciliado = True
        ' Seven payments, one more than the six allowed.
        For i = 1 To 7
            f.lst_Pago.Add(Datos.Pago("EFECTIVO " & i, "EFECTIVO", 100))
        Next
        ex = Assert.Throws(Of Exception)(Function() cf.FacturaFiscal(f))
        Assert.Equal("La impresora fiscal sólo admite un maximo de 6 formas de pago distintas.", ex.Message)
        ' Neither rejected invoice used up a number on the B counter.
        Assert.Equal(ult, cf.getUltimoNroFactura(f))
    End Sub

    <Fact>
    Public Sub AgregaRedondeo_DiferenciaDentroDeLaTolerancia_ImprimeRecargo()
        ' The current value is read first (default "4") so that Finally can put it back.
        Dim anterior = parametro.GetValor("CANT_DECIMALES_FISCAL", "4", "")
        Dim Guardar = Sub(valor As String)
                          ' Runs on the session's connection and transaction, the same ones the
                          ' code under test reads parameters through.
                          Using cmd As New MySqlCommand("UPDATE parametro SET valor = @v WHERE nombre = 'CANT_DECIMALES_FISCAL'", ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                              cmd.Parameters.AddWithValue("@v", valor)
                              cmd.ExecuteNonQuery()
                          End Using
                      End Sub
        ' Set to two decimals before connecting and printing, so the job uses it.
        Guardar("2")
        Try
            Dim pv = Datos.PtoVta(27, "FC", "HASAR", "1", "9600")
            Dim cf = Conectado(pv)
            ' Each net of 10.00 at 21% (8.2644...) prints as 8.26: the three units lose 0.0162 with IVA.
            Dim f = Datos.Factura(pv, Datos.Cliente("CONSUMIDOR FINAL", "0"), "B", "VENTA",
                                  Datos.Linea("LAPIZ", 10, 2, 21), Datos.Linea("GOMA", 10, 1, 21))
            Dim texto = Impreso(Sub() cf.FacturaFiscal(f))
            ' LAPIZ and GOMA stay on separate lines because their products differ, even though
            ' both have the same price.
            Assert.Equal({1, 1}, {Renglones(texto, "2 x 8.26 "), Renglones(texto, "1 x 8.26 ")})
            ' 3 × 8.26 × 1.21 = 29.9838 against 30.00. The 0.0162 gap rounds to 0.02 and is
            ' printed as a surcharge.
            Assert.Matches("Recargo: ajuste redondeo +0\.02", texto)
        Finally
            Guardar(anterior)
        End Try
    End Sub

    <Theory>
    <InlineData(cfg_Configuracion.cfg_proyecto.GENERAL)>
    <InlineData(cfg_Configuracion.cfg_proyecto.SOLVANO)>
    Public Sub LineasFactura_AgrupaMismoProductoYPrecio(proyecto As cfg_Configuracion.cfg_proyecto)
        Dim f As New factura With {.tipo = "B", .tipo_factura = "VENTA"}
        ' YERBA appears twice and AZUCAR once with 2 units, so the lines form 2 groups.
        f.lst_FacturaLinea.AddRange({Datos.Linea("YERBA 1KG", 121, 1, 21), Datos.Linea("AZUCAR 1KG", 60.5D, 2, 21), Datos.Linea("YERBA 1KG", 121, 1, 21)})
        Dim cf As New ClsFiscal With {.setFactura = f}
        ' proyecto is session-wide state, reset to GENERAL in Finally. Both theory cases expect
        ' the same grouping.
        ClsVariablesSesion.Instancia.cfg.proyecto = proyecto
        Try
            ' The result is cast to Object items; the later member access on descripcion and
            ' cantidad is late-bound.
            Dim lineas = CType(cf.lstLineasFactura(), IEnumerable).Cast(Of Object).ToList
            Assert.Equal(2, lineas.Count)
            Dim yerba = lineas.First(Function(l) l.descripcion = "YERBA 1KG")
            Assert.Equal(2D, CDec(yerba.cantidad))
            ' ImporteNeto is per unit: 121 / 1.21 = 100. v_Subtotal is the group's gross, 2 × 121
            ' = 242.
            Assert.Equal(100D, CDec(yerba.ImporteNeto))
            Assert.Equal(242D, CDec(yerba.v_Subtotal))
        Finally
            ClsVariablesSesion.Instancia.cfg.proyecto = cfg_Configuracion.cfg_proyecto.GENERAL
        End Try
    End Sub

    <Fact>
    Public Sub ConsumidorFinal_TomaRazonSocialDocumentoYDomicilioPorDefecto()
        Dim pv = Datos.PtoVta(28, "FC", "HASAR", "1", "9600")
        pv.setAdicional("RAZONSOCIAL_DEFECTO", "CONSUMIDOR FINAL")
        pv.setAdicional("DNI_DEFECTO", "99999999")
        pv.setAdicional("DOMICILIO_DEFECTO", "SIN DOMICILIO")
        ' A client with document "0" gets the point of sale's default name, document and address.
        Dim f As New factura With {.tipo = "B", .tipo_factura = "VENTA", .Pto_vta = pv, .Cliente = Datos.Cliente("CONSUMIDOR FINAL", "0")}
        Dim cf As New ClsFiscal With {.setFactura = f}
        Assert.Equal("CONSUMIDOR FINAL", cf.getRazonSocial)
        Assert.Equal("99999999", cf.getDocumento)
        Assert.Equal("SIN DOMICILIO", cf.getDomicilio)
        ' A credit note keeps its "--" name; an identified client keeps its own data.
        f.tipo_factura = "NOTA DE CREDITO"
        ' A credit note does not take RAZONSOCIAL_DEFECTO; it keeps "--".
        Assert.Equal("--", cf.getRazonSocial)
        f.Cliente = Datos.Cliente("MONOTRIBUTISTA", "30111222")
        ' An identified client's own name, document and address win over the defaults.
        Assert.Equal("PEREZ JUAN", cf.getRazonSocial)
        Assert.Equal("30111222", cf.getDocumento)
        Assert.Equal("SAN MARTIN 123", cf.getDomicilio)
    End Sub

    <Fact>
    Public Sub N2String_RedondeaConCuatroDecimales_YDescripCut_CortaSegunElPuntoDeVenta()
        Dim pv = Datos.PtoVta(29, "FC", "HASAR", "1", "9600")
        Dim cf As New ClsFiscal With {.setFactura = New factura With {.Pto_vta = pv}}
        ' The second argument rounds to that many decimals, but the text still has four: 12.35
        ' becomes "12.3500". By default it rounds to four.
        Assert.Equal("12.3500", cf.N2String(12.345678D, 2))
        Assert.Equal("12.3457", cf.N2String(12.345678D))
        ' With no DESC_LIMITE the description is kept whole.
        Assert.Equal("YERBA MATE SUAVE 1KG", cf.DescripCut("YERBA MATE SUAVE 1KG"))
        pv.setAdicional("DESC_LIMITE", "10")
        ' DESC_LIMITE 10 keeps the first ten characters.
        Assert.Equal("YERBA MATE", cf.DescripCut("YERBA MATE SUAVE 1KG"))
        pv.setAdicional("DESC_LIMITE", "DIEZ")
        ' A limit that is not a number is ignored, and the text is not cut.
        Assert.Equal("YERBA MATE SUAVE 1KG", cf.DescripCut("YERBA MATE SUAVE 1KG"))
    End Sub

End Class
