Imports modEntities

''' <summary>
''' The Epson ticket printer and its invoice opening data, on points of sale 50-69,
''' against the Epson stand-in: each document is read back from the text it appends to its journal.
''' </summary>
Public Class EpsonTicketTests

    ''' <summary>The text the printer appended to its journal while accion ran.</summary>
    Private Shared Function Impreso(accion As Action) As String
        ' Datos.Impreso is given EPSON_FISCAL_JOURNAL and the journal file name. Only what accion
        ' added comes back, so documents printed by earlier tests on the same journal do not
        ' interfere.
        Return Datos.Impreso("EPSON_FISCAL_JOURNAL", "epson_fiscal_journal.txt", accion)
    End Function

    Private Shared Function PtoVta(nro As Integer) As pto_vta
        ' Every point of sale here is type "TF" with the EPSON_TICKET brand, on port 1 at 9600
        ' baud.
        Return Datos.PtoVta(nro, "TF", marca:="EPSON_TICKET", puerto:="1", baudios:="9600")
    End Function

    ''' <summary>A ticket to a final consumer, paid in cash.</summary>
    Private Shared Function Ticket(pv As pto_vta, pago As Decimal, ParamArray lineas() As factura_linea) As factura
        ' Tickets use letter "T". The single cash payment must match the lines' total within
        ' tolerance, or printing fails as in the tolerance tests below.
        Dim f = Datos.Factura(pv, Datos.Cliente("CONSUMIDOR FINAL", "25123456"), "T", "VENTA", lineas)
        f.lst_Pago.Add(Datos.Pago("EFECTIVO", "EFECTIVO", pago))
        Return f
    End Function

    ''' <summary>A credit note, paid back in cash, for one unit of the line of invoice tipo & "0050-00000007".</summary>
    Private Shared Function NotaDeCredito(pv As pto_vta, cli As cliente, tipo As String, precio As Decimal, iva As Decimal) As factura
        ' The source invoice exists only to give the credit line an invoice line and a number to
        ' point at.
        Dim fac = Datos.Factura(pv, cli, tipo, "VENTA", Datos.Linea("TORNILLO", precio, 1, iva))
        fac.nro_factura = "0050-00000007"
        Dim l = Datos.Linea("TORNILLO", -precio, 1, iva)
        ' Both the line id and the line object are set, so the credit note counts as linked to an
        ' invoice.
        l.CredDeb = New factura_linea_cred_deb With {.factura_linea_id = 1, .Factura_linea = fac.lst_FacturaLinea(0)}
        Dim nc = Datos.Factura(pv, cli, tipo, "NOTA DE CREDITO", l)
        ' The refund is a negative cash payment equal to the price.
        nc.lst_Pago.Add(Datos.Pago("EFECTIVO", "EFECTIVO", -precio))
        Return nc
    End Function

    <Fact>
    Public Sub Ticket_DosItemsYUnPago()
        Dim pv = PtoVta(50)
        ' 2 x 2500 + 1100 - 100 = 6000, which equals the payment, so no change line is printed.
        Dim f = Ticket(pv, 6000, Datos.Linea("YERBA 1KG", 2500, 2, 21), Datos.Linea("AZUCAR 1KG", 1100, 1, 10.5D), Datos.Linea("ENVASE DEVUELTO", -100, 1, 21))
        Dim ep As New ClsFiscalEPSONTICKET(pv)
        Assert.True(ep.ControlarSiTieneFiscal)
        ep.EPSONTICKET.OpenTicket() ' a sale left open on the printer
        ' Reading the counter before and after shows that exactly one ticket was numbered.
        Dim antes = ep.BuscarUltimoNroGenerado("T", "VENTA")

        Dim texto = Impreso(Sub()
                                ' Cancela closes the sale left open, printed as DOCUMENTO
                                ' CANCELADO, before the new ticket starts. Both end up in the
                                ' captured text.
                                ep.Cancela()
                                ep.GenerarDocumentoFiscalCantidad(f)
                            End Sub)

        Assert.Equal(antes + 1, ep.BuscarUltimoNroGenerado("T", "VENTA"))
        Assert.Contains("DOCUMENTO CANCELADO", texto)
        Assert.Contains($"TIQUE  Nro {antes + 1:00000000}", texto)
        Assert.Contains("2 x 2500.00 YERBA 1KG (IVA 21%)", texto)
        Assert.Contains("1 x 1100.00 AZUCAR 1KG (IVA 10.5%)", texto)
        ' The negative line is printed as a discount, not as an item.
        Assert.Contains("Descuento: ENVASE DEVUELTO", texto)
        Assert.Matches("TOTAL +6000.00\r?\nPago: EFECTIVO +6000.00", texto)
        Assert.DoesNotContain("Vuelto", texto)
    End Sub

    <Fact>
    Public Sub FacturaA_ResponsableInscripto_PreciosNetos()
        Dim pv = PtoVta(51)
        Dim f = Datos.Factura(pv, Datos.Cliente("RESPONSABLE INSCRIPTO", "30-71234567-1"), "A", "VENTA",
                              Datos.Linea("TORNILLO", 121, 2, 21), Datos.Linea("HARINA", 110.5D, 1, 10.5D))
        ' 2 x 121 + 110.50 = 352.50.
        f.lst_Pago.Add(Datos.Pago("EFECTIVO", "EFECTIVO", 352.5D))
        Dim ep As New ClsFiscalEPSONTICKET(pv)
        Assert.True(ep.ControlarSiTieneFiscal)
        Dim antes = ep.BuscarUltimoNroGenerado("A", "VENTA")

        Dim texto = Impreso(Sub() ep.GenerarDocumentoFiscalCantidad(f))

        Assert.Equal(antes + 1, ep.BuscarUltimoNroGenerado("A", "VENTA"))
        Assert.Contains($"FACTURA A  Nro {antes + 1:00000000}", texto)
        Assert.Matches("Cliente: PEREZ JUAN\r?\nDocumento: C 30712345671  IVA comprador: I", texto)
        ' On an A invoice the printer gets prices net of IVA: 121 / 1.21 and 110.50 / 1.105 both
        ' print as 100.00.
        Assert.Contains("2 x 100.00 TORNILLO (IVA 21%)", texto)
        Assert.Contains("1 x 100.00 HARINA (IVA 10.5%)", texto)
        Assert.Matches("TOTAL +352.50\r?\nPago: EFECTIVO +352.50", texto)
        Assert.DoesNotContain("Vuelto", texto)

        ' A CREDITO tax goes as a general discount, sent net of the lines' own IVA (10.5 % here).
        Dim fi = Datos.Factura(pv, f.Cliente, "A", "VENTA", Datos.Linea("HARINA", 110.5D, 1, 10.5D))
        ' 11.05 is 10 plus 10.5 %.
        fi.lst_FacturaImpuesto.Add(New factura_impuesto With {.importe = 11.05D, .Impuesto = New impuesto With {.tipo = "CREDITO"}})
        fi.lst_Pago.Add(Datos.Pago("EFECTIVO", "EFECTIVO", 110.5D))
        Assert.Matches("Descuento: Bonif.Gral +-11.05", Impreso(Sub() ep.GenerarDocumentoFiscalCantidad(fi)))
    End Sub

    <Theory>
    <InlineData(52, "A", "RESPONSABLE INSCRIPTO", "30-71234567-1", "1 x 100.00 TORNILLO (IVA 21%)")>
    <InlineData(55, "B", "CONSUMIDOR FINAL", "25123456", "1 x 121.00 TORNILLO (IVA 21%)")>
    Public Sub NotaDeCredito_DeUnaFactura(nro As Integer, letra As String, iva As String, documento As String, linea As String)
        Dim pv = PtoVta(nro)
        ' At price 121 and 21 %, the A note prints the net 100.00 and the B note the gross 121.00.
        Dim nc = NotaDeCredito(pv, Datos.Cliente(iva, documento), letra, 121, 21)
        Dim ep As New ClsFiscalEPSONTICKET(pv)
        Assert.True(ep.ControlarSiTieneFiscal)
        Dim antes = ep.BuscarUltimoNroGenerado(letra, "NOTA DE CREDITO")

        Dim texto = Impreso(Sub() ep.GenerarDocumentoFiscalCantidad(nc))

        Assert.Equal(antes + 1, ep.BuscarUltimoNroGenerado(letra, "NOTA DE CREDITO"))
        Assert.Contains($"NOTA DE CREDITO {letra}  Nro {antes + 1:00000000}", texto)
        ' The associated voucher is printed as the invoice's letter followed by its number
        ' "0050-00000007".
        Assert.Contains($"Comprobante asociado: {letra}0050-00000007", texto)
        Assert.Contains(linea, texto)
        Assert.Matches("TOTAL +121.00\r?\nPago: EFECTIVO +121.00", texto)
        ' Paid back in full: no current-account tender and no change.
        Assert.DoesNotContain("CTA CTE", texto)
        Assert.DoesNotContain("Vuelto", texto)

        ' A credit note with no line linked to an invoice carries no associated voucher.
        nc.lst_FacturaLinea(0).CredDeb = New factura_linea_cred_deb
        ' CargarDatosFactura runs here without the printer, only to read the opening fields; with
        ' no linked invoice, field 17 holds "-".
        Dim p As New ParametroFACTABRE
        Assert.True(p.CargarDatosFactura(nc))
        Assert.Equal("-", p.Var17LineTexto)
    End Sub

    <Fact>
    Public Sub Jornada_PonerFechaHora_YCierreZ()
        Dim ep As New ClsFiscalEPSONTICKET(PtoVta(53))
        Assert.True(ep.ControlarSiTieneFiscal)
        ep.EPSONTICKET.SetGetDateTime("S", "200101", "120000") ' the printer's clock is off
        Assert.False(ep.HoraIgualAlSistema)

        ' PonerFechaHora copies the system date and time to the printer, after which
        ' HoraIgualAlSistema agrees.
        ep.PonerFechaHora()
        Assert.True(ep.HoraIgualAlSistema)

        ' The Z closure is numbered on the "LOTE" counter.
        Dim antes = ep.BuscarUltimoNroGenerado("T", "LOTE")
        Dim texto = Impreso(Sub() ep.CierreZ())
        Assert.Contains($"CIERRE Z Nro {antes + 1:00000000} {Date.Today:yyyy-MM-dd}", texto)
        ' No counter is read for a receipt.
        Assert.Equal(0, ep.BuscarUltimoNroGenerado("T", "RECIBO"))
    End Sub

    <Fact>
    Public Sub ConsultarArca_ProximoNumeroTrasUnTicket()
        Dim pv = PtoVta(54)
        Dim f = Ticket(pv, 500, Datos.Linea("PAN", 500, 1, 21))
        Dim fiscal As New ClsFiscal
        ' On a ticket point of sale, ConsultarArca with letter "T" reports the next number the
        ' printer will use. The ticket then prints with that number, and the following query is
        ' one higher.
        Dim antes = fiscal.ConsultarArca(pv, f, "T")
        Assert.True(antes.Ok, antes.Msg)

        ' A new ClsFiscalEPSONTICKET prints the ticket, separate from the ClsFiscal used for the
        ' queries.
        Dim texto = Impreso(Sub() Call New ClsFiscalEPSONTICKET(pv).GenerarDocumentoFiscalCantidad(f))

        Assert.Contains("TIQUE  Nro " & antes.Nro, texto)
        Assert.Equal((CInt(antes.Nro) + 1).ToString("00000000"), fiscal.ConsultarArca(pv, f, "T").Nro)
    End Sub

    <Fact>
    Public Sub Ticket_DiferenciaDentroDeLaTolerancia_ImprimeAjusteDeRedondeo()
        Dim pv = PtoVta(56)
        ' A payment of 10.01 against a 10.00 line leaves a 0.01 gap. That is within TOLERANCIA
        ' AJUSTE CONTABLE, so it is printed as a surcharge before the total.
        Dim f = Ticket(pv, 10.01D, Datos.Linea("PAN", 10, 1, 21))

        Dim texto = Impreso(Sub() Call New ClsFiscalEPSONTICKET(pv).GenerarDocumentoFiscalCantidad(f))

        Assert.Matches("Recargo: ajuste redondeo +0.01\r?\n-+\r?\nTOTAL +10.01\r?\nPago: EFECTIVO +10.01", texto)
        Assert.DoesNotContain("Vuelto", texto)
    End Sub

    <Fact>
    Public Sub Ticket_AjusteDeLasLineas_NoSeRepiteContraLosPagos()
        Dim pv = PtoVta(60)
        ' Each price loses 0.00004 at 4 decimals: the lines' 0.0001 is printed once, and the payment matches it.
        Dim f = Ticket(pv, 6.00012D, Datos.Linea("CLAVO", 1.00004D, 1, 21), Datos.Linea("TARUGO", 2.00004D, 1, 21), Datos.Linea("GANCHO", 3.00004D, 1, 21))

        Dim texto = Impreso(Sub() Call New ClsFiscalEPSONTICKET(pv).GenerarDocumentoFiscalCantidad(f))

        ' Splitting on line feeds and requiring a single match checks that the adjustment appears
        ' once, not once for the lines and again for the payment.
        Assert.Single(texto.Split({vbLf}, StringSplitOptions.None), Function(r) r.Contains("ajuste redondeo"))
    End Sub

    <Fact>
    Public Sub Ticket_DiferenciaMayorALaTolerancia_Falla()
        Dim pv = PtoVta(57)
        ' 10.05 against 10.00 is a gap beyond the tolerance, so the document is refused with an
        ' exception.
        Dim f = Ticket(pv, 10.05D, Datos.Linea("PAN", 10, 1, 21))

        Dim ex = Assert.Throws(Of Exception)(Sub() Call New ClsFiscalEPSONTICKET(pv).GenerarDocumentoFiscalCantidad(f))
        Assert.Equal("Existe una diferencia mayor a la permitida por el parámetro: TOLERANCIA AJUSTE CONTABLE.", ex.Message)
    End Sub

    <Fact>
    Public Sub Ticket_PrecioQueRedondeaAlEnteroSiguiente()
        Dim pv = PtoVta(58)
        ' 13 x 3 less 0.0001 for the line: a unit price of 12.99996..., sent with 4 decimals as 13.0000.
        Dim f = Ticket(pv, 39, Datos.Linea("QUESO", 13, 3, 21, 0.0001D))

        Dim texto = Impreso(Sub() Call New ClsFiscalEPSONTICKET(pv).GenerarDocumentoFiscalCantidad(f))

        ' The unit prints as 13.00 and the total as 39.00, not 12.99 or 38.99.
        Assert.Contains("3 x 13.00 QUESO (IVA 21%)", texto)
        Assert.Matches("TOTAL +39.00", texto)
    End Sub

    <Theory>
    <InlineData("RESPONSABLE INSCRIPTO", "30-71234567-1", "I", "C", "30712345671")>
    <InlineData("EXENTO", "30-50001234-6", "E", "C", "30500012346")>
    <InlineData("MONOTRIBUTISTA", "25123456", "M", "D", "25123456")>
    <InlineData("CONSUMIDOR FINAL", "25123456", "F", "D", "25123456")>
    Public Sub CargarDatosFactura_SegunIvaDelComprador(iva As String, documento As String, ivaComprador As String, tipoDocumento As String, nroDocumento As String)
        ' CargarDatosFactura needs only tipo, tipo_factura and the client.
        Dim f As New factura With {.tipo = "B", .tipo_factura = "VENTA", .Cliente = Datos.Cliente(iva, documento)}
        Dim p As New ParametroFACTABRE

        Assert.True(p.CargarDatosFactura(f))
        ' Inscripto and exempt buyers are sent by CUIT, as type "C" with the dashes removed.
        ' Monotributo and final consumers are sent by their document, as type "D".
        Assert.Equal({ivaComprador, tipoDocumento, nroDocumento}, {p.Var08IvaComprador, p.Var11TipoDocumento, p.Var12NroDocumento})
    End Sub

    <Fact>
    Public Sub CuitInvalido_NoLlegaALaImpresora()
        Dim pv = PtoVta(59)
        ' Only the last digit differs from the CUIT the other tests accept.
        Dim f = Datos.Factura(pv, Datos.Cliente("RESPONSABLE INSCRIPTO", "30-71234567-2"), "A", "VENTA", Datos.Linea("TORNILLO", 121, 1, 21))
        f.lst_Pago.Add(Datos.Pago("EFECTIVO", "EFECTIVO", 121))
        Dim ex As Exception = Nothing

        ' Record.Exception keeps the throw inside accion, so Impreso still returns the journal
        ' text, which must be empty.
        Dim texto = Impreso(Sub() ex = Record.Exception(Sub() Call New ClsFiscalEPSONTICKET(pv).GenerarDocumentoFiscalCantidad(f)))

        Assert.Equal("Error al cargar los datos de la factura.", ex?.Message)
        Assert.Equal("", texto)
    End Sub

    <Theory>
    <InlineData(50)>
    <InlineData(95)>
    Public Sub CargarDatosFactura_NombreDeMasDe40_EnDosLineas(largo As Integer)
        Dim cli = Datos.Cliente("CONSUMIDOR FINAL", "25123456")
        ' The first name is cleared, so the printed name is the apellido alone: the letters A to Z
        ' repeated.
        cli.nombre = ""
        cli.apellido = String.Concat(Enumerable.Range(0, largo).Select(Function(i) ChrW(65 + i Mod 26)))
        cli.domicilio = "RUTA NACIONAL 3 KM 2950, PARQUE INDUSTRIAL, NAVE 14"
        Dim p As New ParametroFACTABRE

        Assert.True(p.CargarDatosFactura(New factura With {.tipo = "B", .tipo_factura = "VENTA", .Cliente = cli}))
        ' The first 40 characters go to field 09 and up to 40 more to field 10. A length of 50
        ' leaves 10 for field 10; 95 fills it with 40 and drops the last 15.
        Assert.Equal(cli.apellido.Substring(0, 40), p.Var09NombreComercial)
        Assert.Equal(cli.apellido.Substring(40, Math.Min(40, largo - 40)), p.Var10NombreComercial)
        ' The address has no second field and is cut to 40 characters.
        Assert.Equal("RUTA NACIONAL 3 KM 2950, PARQUE INDUSTRI", p.Var14Domicilio)
    End Sub

End Class
