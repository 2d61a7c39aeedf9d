Imports System.Configuration
Imports System.IO
Imports modEntities
Imports modFiscal

''' <summary>
''' The library as the sales program uses it, on a little sample data: an e-invoice authorized by
''' ARCA (here its stand-in), then an invoice printed on the fiscal printer (here its stand-in).
''' </summary>
Module Programa

    Sub Main()
        Dim empresa As New empresa With {.cuit = "20-12345678-6", .marca = "EJEMPLO"}
        empresa.setAdicional("CERTIFICADO", Path.Combine(Environment.GetEnvironmentVariable("MODFISCAL_CERT_DIR"), "cert.p12"))
        ClsVariablesSesion.Instancia.Empresa = empresa
        ClsVariablesSesion.Instancia.Sucursal = New sucursal With {.Empresa = empresa, .Entidad = New entidad}

        ' 1. An e-invoice B on point of sale 3, whose TIPO_FACTURA "E" sends it to ARCA.
        Dim electronico = PuntoDeVenta(3, "E", "", "")
        Dim fiscal As New ClsFiscal
        fiscal.oFiscalElectronica.urlWsa = ConfigurationManager.AppSettings("urlWsaa")
        Dim factura = NuevaFactura(electronico)
        If Not fiscal.ControlarSiTieneFiscal(electronico.PtoVtaFiscal) Then Throw New Exception(fiscal.oFiscalElectronica.Errmensaje)
        Dim nro = fiscal.FacturaFiscal(factura)
        If nro = "" Then Throw New Exception(fiscal.oFiscalElectronica.Errmensaje)
        Console.WriteLine("Factura electrónica {0}{1}: CAE {2}, vence {3}", factura.tipo, nro, factura.getAdicional("fe_cae"), factura.getAdicional("fe_cae_vto"))

        ' 2. The same sale printed on the fiscal printer of point of sale 4.
        Dim impresora = PuntoDeVenta(4, "FC", "HASAR", "1")
        fiscal = New ClsFiscal
        If Not fiscal.ControlarSiTieneFiscal(impresora.PtoVtaFiscal) Then Throw New Exception(fiscal.oFiscalElectronica.Errmensaje)
        nro = fiscal.FacturaFiscal(NuevaFactura(impresora))
        Console.WriteLine("Factura B impresa, número {0}. Diario de la impresora: {1}", nro,
                          If(Environment.GetEnvironmentVariable("SPI_FISCAL_JOURNAL"), Path.Combine(Path.GetTempPath, "spi_fiscal_journal.txt")))
    End Sub

    Private Function PuntoDeVenta(nro As Integer, tipoFactura As String, marca As String, puerto As String) As pto_vta
        Dim pv As New pto_vta With {.id = nro, .nro = nro, .Sucursal = ClsVariablesSesion.Instancia.Sucursal}
        pv.setAdicional("TIPO_FACTURA", tipoFactura)
        pv.PtoVtaFiscal = New fiscal With {.pto_vta_id = nro, .Pto_vta = pv, .marca = marca, .puerto = puerto, .baudios = "9600"}
        Return pv
    End Function

    ''' <summary>Two products at 21 % and 10.5 % (prices with IVA) for a final consumer, paid in cash.</summary>
    Private Function NuevaFactura(pv As pto_vta) As factura
        Dim cliente As New cliente With {.apellido = "GOMEZ", .nombre = "ANA", .iva = "CONSUMIDOR FINAL", .tipo_documento = "D.N.I.",
                                         .nro_documento = "30111222", .domicilio = "SAN MARTIN 123",
                                         .Localidad = New localidad With {.nombre = "ROSARIO", .Provincia = New provincia With {.nombre = "SANTA FE"}}}
        Dim f As New factura With {.tipo = "B", .tipo_factura = "VENTA", .fecha = Date.Today, .vencimiento = Date.Today, .Cliente = cliente, .Pto_vta = pv}
        f.lst_FacturaLinea.Add(New factura_linea With {.Factura = f, .producto_id = 1, .descripcion = "YERBA 1KG", .precio = 121, .cantidad = 2, .iva = 21})
        f.lst_FacturaLinea.Add(New factura_linea With {.Factura = f, .producto_id = 2, .descripcion = "AZUCAR 1KG", .precio = 110.5D, .cantidad = 1, .iva = 10.5D})
        f.lst_Pago.Add(New pago With {.importe = f.v_TotalFactura, .Forma_pago = New forma_pago With {.nombre = "EFECTIVO", .tipo = "EFECTIVO", .Moneda = New moneda With {.simbolo = "$"}}})
        f.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
        Return f
    End Function

End Module
