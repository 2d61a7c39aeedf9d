Imports modEntities
Imports MySql.Data.MySqlClient
Imports System.Configuration
Imports System.IO

' The jobs share one session, one database and the printers' shared counters: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Sample data for the job tests, set up the way the sales program does before calling the
''' library: the session's company and branch, a point of sale, a client, an invoice with lines.
''' </summary>
Public Module Datos

    ''' <summary>The company's certificate for the WSAA login, made by tests/run.sh.</summary>
    Public ReadOnly Property RutaCertificado As String =
        Path.Combine(If(Environment.GetEnvironmentVariable("MODFISCAL_CERT_DIR"), Path.Combine(Path.GetTempPath, "modfiscal-cert")), "cert.p12")

    ''' <summary>The WSAA of the ARCA stand-in (test configuration).</summary>
    Public ReadOnly Property UrlWsaa As String = ConfigurationManager.AppSettings("urlWsaa")

    Private _serviciosApuntados As Boolean

    ''' <summary>
    ''' Opens the session: company CUIT 20-12345678-6 with its certificate by file path. The first
    ''' call points modFiscal's My.Settings at the services of the test configuration: Mono's test
    ''' host reads a program's own .exe.config, not the test's, and its first SOAP client puts
    ''' System.Web's configuration system, which does not see the test configuration, in place of
    ''' the client one (only once), so that is put back first.
    ''' </summary>
    Public Sub AbrirSesion()
        If Not _serviciosApuntados Then
            Using New modFiscal.wsaa.LoginCMSService()
            End Using
            Dim cm = GetType(ConfigurationManager)
            Dim sistema = Activator.CreateInstance(cm.Assembly.GetType("System.Configuration.ClientConfigurationSystem", True), True)
            cm.GetMethod("ChangeConfigurationSystem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {sistema})
            Dim seccion = CType(ConfigurationManager.GetSection("applicationSettings/modFiscal.My.MySettings"), ClientSettingsSection)
            Dim ajustes = GetType(modFiscal.ClsFiscal).Assembly.GetType("modFiscal.My.MySettings").GetProperty("Default").GetValue(Nothing)
            For Each ajuste As SettingElement In seccion.Settings
                ajustes(ajuste.Name) = ajuste.Value.ValueXml.InnerText
            Next
            _serviciosApuntados = True
        End If
        Dim empresa As New empresa With {.cuit = "20-12345678-6", .marca = "MODFISCAL PRUEBA"}
        empresa.setAdicional("CERTIFICADO", RutaCertificado)
        ClsVariablesSesion.Instancia.Empresa = empresa
        ClsVariablesSesion.Instancia.Sucursal = New sucursal With {.Empresa = empresa, .Entidad = New entidad With {.apellido = "CASA CENTRAL"}}
    End Sub

    ''' <summary>
    ''' A point of sale: TIPO_FACTURA "E" for e-invoices, or a printer marca with its port and baud rate.
    ''' </summary>
    Public Function PtoVta(nro As Integer, tipoFactura As String, Optional marca As String = "", Optional puerto As String = "", Optional baudios As String = "") As pto_vta
        AbrirSesion()
        Dim pv As New pto_vta With {.id = nro, .nro = nro, .Sucursal = ClsVariablesSesion.Instancia.Sucursal}
        pv.setAdicional("TIPO_FACTURA", tipoFactura)
        pv.PtoVtaFiscal = New fiscal With {.pto_vta_id = nro, .Pto_vta = pv, .marca = marca, .modelo = "PRUEBA", .puerto = puerto, .baudios = baudios}
        Return pv
    End Function

    ''' <summary>A client with its IVA condition as text (and ARCA's code, 0 for none); documento is a CUIT or a DNI.</summary>
    Public Function Cliente(iva As String, documento As String, Optional afipId As Integer = 0) As cliente
        Dim esCuit = documento.Replace("-", "").Length = 11
        Return New cliente With {.id = 1, .apellido = "PEREZ", .nombre = "JUAN", .iva = iva, .domicilio = "SAN MARTIN 123",
            .tipo_documento = If(esCuit, "CUIT", "D.N.I."), .nro_documento = If(esCuit, "", documento), .cuil = If(esCuit, documento, ""),
            .CondicionIva = New condicion_iva With {.afip_id = afipId},
            .Localidad = New localidad With {.nombre = "ROSARIO", .Provincia = New provincia With {.nombre = "SANTA FE"}}}
    End Function

    ''' <summary>A line of a product: precio with IVA, for cantidad units; bonificacion for the whole line.</summary>
    Public Function Linea(descripcion As String, precio As Decimal, cantidad As Decimal, iva As Decimal, Optional bonificacion As Decimal = 0) As factura_linea
        Return New factura_linea With {.producto_id = 1, .descripcion = descripcion, .precio = precio, .cantidad = cantidad, .iva = iva, .bonificacion = bonificacion}
    End Function

    ''' <summary>An invoice or note of today, saved so that it has its row in the database.</summary>
    Public Function Factura(pv As pto_vta, cli As cliente, tipo As String, tipoFactura As String, ParamArray lineas() As factura_linea) As factura
        Dim f As New factura With {.tipo = tipo, .tipo_factura = tipoFactura, .fecha = Date.Today, .vencimiento = Date.Today, .Cliente = cli, .Pto_vta = pv}
        For Each l In lineas
            l.Factura = f
            f.lst_FacturaLinea.Add(l)
        Next
        f.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
        Return f
    End Function

    ''' <summary>A payment of the given kind (EFECTIVO, TARJETA, CTA CTE ...).</summary>
    Public Function Pago(nombre As String, tipo As String, importe As Decimal) As pago
        Return New pago With {.importe = importe, .Forma_pago = New forma_pago With {.nombre = nombre, .tipo = tipo, .Moneda = New moneda With {.simbolo = "$"}}}
    End Function

    ''' <summary>Runs SQL on the session's connection, with values as @p0, @p1 ...; gives the id inserted.</summary>
    Public Function Ejecutar(sql As String, ParamArray valores() As Object) As Long
        Using cmd As New MySqlCommand(sql, ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
            For i = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            cmd.ExecuteNonQuery()
            Return cmd.LastInsertedId
        End Using
    End Function

    ''' <summary>The factura row as stored: number, request, response and adicionales.</summary>
    Public Function Guardada(id As Integer) As factura
        Using cmd As New MySqlCommand("SELECT nro_factura, fe_request, fe_response, adicionales FROM factura WHERE id = @id", ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
            cmd.Parameters.AddWithValue("@id", id)
            Using dr = cmd.ExecuteReader()
                Assert.True(dr.Read())
                Return New factura With {.id = id, .nro_factura = dr.GetString(0), .fe_request = dr.GetString(1), .fe_response = dr.GetString(2), .adicionales = dr.GetString(3)}
            End Using
        End Using
    End Function

    ''' <summary>What a printer stand-in appended to its journal (variable, else archivo in the temp folder) while accion ran.</summary>
    Public Function Impreso(variable As String, archivo As String, accion As Action) As String
        Dim ruta = If(Environment.GetEnvironmentVariable(variable), Path.Combine(Path.GetTempPath, archivo))
        Dim antes = If(File.Exists(ruta), New FileInfo(ruta).Length, 0)
        accion()
        If Not File.Exists(ruta) Then Return ""
        Using fs As New FileStream(ruta, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            fs.Seek(antes, SeekOrigin.Begin)
            Return New StreamReader(fs).ReadToEnd
        End Using
    End Function

End Module
