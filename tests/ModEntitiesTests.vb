Imports modEntities
Imports MySql.Data.MySqlClient

''' <summary>The entity model's amounts and its database lookups (MariaDB loaded with modEntities/schema.sql).</summary>
<Collection("BaseDeDatos")>
Public Class ModEntitiesTests

    ''' <summary>
    ''' Builds a line with only the amount fields set; discount and interest default to 0.
    ''' </summary>
    Private Shared Function Linea(precio As Decimal, cantidad As Decimal, iva As Decimal,
                                  Optional bonificacion As Decimal = 0, Optional interes As Decimal = 0) As factura_linea
        Return New factura_linea With {.precio = precio, .cantidad = cantidad, .iva = iva, .bonificacion = bonificacion, .interes = interes}
    End Function

    <Fact>
    Public Sub Linea_ConBonificacionEInteres_SeparaElIva()
        ' 2 x 121 at 21%, less a discount of 24.20 and plus interest of 12.10 for the whole line,
        ' all with IVA: net 200 - 20 + 10.
        Dim l = Linea(121, 2, 21, 24.2D, 12.1D)
        ' (242 - 24.20) / 2 = 108.90 for each unit after the discount.
        Assert.Equal(108.9D, l.v_PrecioBonificado)
        ' 242 - 24.20 + 12.10 = 229.90, IVA included.
        Assert.Equal(229.9D, l.v_Subtotal)
        ' IVA on the undiscounted 2 × 121: 242 - 200 = 42.
        Assert.Equal(42D, l.v_montoIvaPeso)
        ' The discount's IVA is 24.20 - 20 = 4.20, and the interest's is 12.10 - 10 = 2.10.
        Assert.Equal(4.2D, l.v_iva_bonificacion)
        Assert.Equal(2.1D, l.vMontoIvaInteresPeso)
        Assert.Equal(190D, l.v_SubtotalBruto)
    End Sub

    <Fact>
    Public Sub Factura_ConDosAlicuotas_IvaRedondeadoPorAlicuota()
        Dim f As New factura With {.tipo = "A", .tipo_factura = "VENTA"}
        f.lst_FacturaLinea.Add(Linea(1, 1, 21))        ' IVA 0.17355...
        f.lst_FacturaLinea.Add(Linea(1.1D, 1, 10.5D))  ' IVA 0.10452...
        Dim borrada = Linea(1000, 1, 21)
        ' A row with EstadoFila "D" counts in no total; its 1000 would otherwise swamp both sums.
        borrada.EstadoFila = "D"
        f.lst_FacturaLinea.Add(borrada)

        ' 0.17 + 0.10, as the voucher lists IVA by rate; not 0.27807 rounded to 0.28.
        Assert.Equal(0.27D, f.v_TotalIva)
        ' 0.83 + 1.00 of net by rate plus 0.27 of IVA gives 2.10.
        Assert.Equal(2.1D, f.v_TotalFactura)
        ' The total is the net by rate (the IVA bases, 0.83 + 1.00) plus that IVA.
        Dim bases = f.lst_FacturaLinea.Where(Function(l) l.EstadoFila <> "D").GroupBy(Function(l) l.iva).Sum(Function(g) Math.Round(g.Sum(Function(l) l.v_SubtotalBruto), 2))
        Assert.Equal(f.v_TotalFactura, bases + f.v_TotalIva)
    End Sub

    <Fact>
    Public Sub Parametro_Faltante_SeGuardaConSuValorPorDefecto()
        ' A fresh Guid makes sure the parameter does not exist yet.
        Dim nombre = "PRUEBA " & Guid.NewGuid.ToString("N")

        ' The first call stores the missing parameter with default "7", this description, read
        ' access and the SISTEMA section, and returns the default.
        Assert.Equal("7", parametro.GetValor(nombre, "7", "Parámetro de prueba", ClsEnumerados.Acceso.Lectura, "SISTEMA"))
        ' Once stored, its value wins over another default.
        Assert.Equal("7", parametro.GetValor(nombre, "9", "Otra descripción"))
        ' Read back through the session's transaction; the second call did not replace the first
        ' description.
        Using cmd As New MySqlCommand("SELECT descripcion FROM parametro WHERE nombre = @n", ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
            cmd.Parameters.AddWithValue("@n", nombre)
            Assert.Equal("Parámetro de prueba", cmd.ExecuteScalar())
        End Using
    End Sub

    <Theory>
    <InlineData("VENTA", "A", 1)>
    <InlineData("NOTA DE CREDITO", "B", 8)>
    Public Sub CodigoTipoComprobante_SegunOperacionYLetra(tipoFactura As String, tipo As String, codigo As Integer)
        Dim f As New factura With {.tipo_factura = tipoFactura, .tipo = tipo, .Cliente = New cliente}
        ' Credit note lines are stored with negative prices, sales lines with positive ones.
        f.lst_FacturaLinea.Add(Linea(If(tipoFactura = "VENTA", 121, -121), 1, 21))
        Assert.Equal(codigo, afip_tablas.GetCodigoTipoComprobante(f))
    End Sub

    <Fact>
    Public Sub CodigoTipoComprobante_FCE_ClienteAdheridoSobreElMinimo_YSuNotaDeCredito()
        Dim cl As New cliente
        cl.setAdicional("CARACT_AFIP_FCE", "SI")
        Dim f As New factura With {.tipo_factura = "VENTA", .tipo = "A", .Cliente = cl}
        f.lst_FacturaLinea.Add(Linea(121000, 1, 21))
        Assert.Equal(201, afip_tablas.GetCodigoTipoComprobante(f))

        ' Not above the minimum (AFIP FCE FACTURACION MINIMA, 100000 by default): an ordinary invoice.
        f.lst_FacturaLinea(0).precio = 100000
        Assert.Equal(1, afip_tablas.GetCodigoTipoComprobante(f))

        ' A credit note takes the class of the invoice its line credits.
        f.setAdicional("fe_codigo_comprobante", "201")
        Dim l = Linea(-1210, 1, 21)
        ' The credited line belongs to f, whose stored class is 201, so the note takes 203 instead
        ' of an ordinary credit note code.
        l.CredDeb.Factura_linea = New factura_linea With {.Factura = f}
        Dim nc As New factura With {.tipo_factura = "NOTA DE CREDITO", .tipo = "A", .Cliente = cl}
        nc.lst_FacturaLinea.Add(l)
        Assert.Equal(203, afip_tablas.GetCodigoTipoComprobante(nc))
    End Sub

    <Fact>
    Public Sub Cliente_SeBuscaPorDocumentoYPorCuil()
        ' A random document makes it unlikely that a repeated run hits an existing row.
        Dim doc As Long = 30000000 + New Random().Next(9000000)
        Dim cuil = "27-" & doc & "-4"
        ' Ejecutar returns the new row's id, later compared with what the lookups fill in.
        Dim entidadId = Datos.Ejecutar("INSERT INTO entidad (apellido, nombre, tipo_documento, nro_documento, cuil, iva) VALUES ('Gómez', 'Ana', 'D.N.I.', @p0, @p1, 'CONSUMIDOR FINAL')", doc.ToString, cuil)
        Dim clienteId = Datos.Ejecutar("INSERT INTO cliente (entidad_id) VALUES (@p0)", entidadId)

        Dim porDoc As New cliente
        porDoc.FillByNroDoc(doc)
        Assert.Equal(clienteId, porDoc.id)
        Assert.Equal(entidadId, porDoc.entidad_id)
        ' ApeyNom is the surname, a space, then the first name.
        Assert.Equal("Gómez Ana", porDoc.ApeyNom)

        Dim porCuil As New cliente
        ' The CUIL is searched as a number, so the hyphens are removed first.
        porCuil.FillByCuil(CLng(cuil.Replace("-", "")))
        Assert.Equal(clienteId, porCuil.id)

        Dim ninguno As New cliente
        ninguno.FillByNroDoc(1)
        ' No match leaves the client empty, with entidad_id at 0.
        Assert.Equal(0, ninguno.entidad_id)
    End Sub

End Class
