' Drives a fiscal printer through SPI_FiscalLib, or the electronic-invoice client ClsWsfev1, to
' issue invoices, debit and credit notes, receipts and remitos, and to run Z and X closings and
' read counters. The public entry points store the document in _Factura, _Recibo or _Remito, and
' the header, line and payment properties read whichever is set, checking the factura first.
' Printing follows one path in ImprimirComprobante: open the document with customer data, write
' the header detail and the grouped body lines, add a rounding adjustment for invoices, then print
' payments and the footer, which also closes the document. Most print steps that fail call
' Cancela_Documento and then throw. The driver and web-service sessions are created lazily and
' reused, and a per point-of-sale timestamp limits how often initialisation is retried.
Imports SPI_FiscalLib
Imports modEntities
Imports MySql.Data.MySqlClient
Imports modEntities.cfg_Configuracion
Imports modFunciones.FuncUtiles

Public Class ClsFiscal

    ''' <summary>
    ''' Created on the first read of oFiscal and reused by every later command on this instance.
    ''' </summary>
    Private _oFiscal As SPI_FiscalLib.SPI_Fiscal
    Private _oFiscalElectronica As ClsWsfev1
    ''' <summary>
    ''' Current document. The receipt and remito entry points clear the other two fields; invoice
    ''' paths only overwrite _Factura, which still wins every lookup because it is checked first.
    ''' </summary>
    Private _Factura As modEntities.factura
    Private _Recibo As modEntities.recibo
    Private _Remito As modEntities.remito
    ''' <summary>
    ''' Receives the web-service error message when electronic initialisation fails, just before
    ''' Inicializar throws it.
    ''' </summary>
    Public Property ErrorFiscal As String
    ''' <summary>
    ''' Set to True only by Inicializar after a successful web-service login; nothing here sets it
    ''' back to False.
    ''' </summary>
    Private _FeInicializada As Boolean
    ''' <summary>
    ''' Cached decimal count for amounts; 0 means it has not been read from the parameters yet.
    ''' </summary>
    Private _cantDecimales As Integer
    ''' <summary>
    ''' Cached decimal count for printed quantities; 0 means it has not been read yet.
    ''' </summary>
    Private _cantDecimalesCant As Integer

    ''' <summary>
    ''' One entry per point of sale holding when initialisation last succeeded;
    ''' ControlarSiTieneFiscal uses it to limit retries.
    ''' </summary>
    Private lstTieneImpFiscal As New List(Of tieneImpFiscal)

    ''' <summary>
    ''' Entry of lstTieneImpFiscal; a fechahora of Nothing lets the next ControlarSiTieneFiscal call
    ''' initialise at once.
    ''' </summary>
    Public Class tieneImpFiscal
        Public Property pto_vta_id As Integer
        Public Property fechahora As Date?
    End Class

    ''' <summary>
    ''' After TicketNotaCredito this returns the sign-reversed clone, not the factura the caller
    ''' passed in.
    ''' </summary>
    ReadOnly Property getFactura As modEntities.factura
        Get
            Return _Factura
        End Get
    End Property

    ''' <summary>
    ''' Factura, then recibo, then remito: the first one that is not Nothing wins. ReciboFiscal,
    ''' ReciboOficial and RemitoFiscal set the other two back to Nothing, so each reads its own
    ''' point of sale. Entidad, lstPago, UsuarioNombre and Observaciones follow the same order.
    ''' </summary>
    Private ReadOnly Property ptovta As modEntities.pto_vta
        Get
            If _Factura IsNot Nothing Then
                Return _Factura.Pto_vta
            ElseIf _Recibo IsNot Nothing Then
                Return _Recibo.PtoVta
            ElseIf _Remito IsNot Nothing Then
                Return _Remito.PtoVta
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Creates the driver on first use; assigning a new instance leaves FeInicializada and
    ''' lstTieneImpFiscal as they were.
    ''' </summary>
    Public Property oFiscal As SPI_FiscalLib.SPI_Fiscal
        Get
            If _oFiscal Is Nothing Then
                _oFiscal = New SPI_FiscalLib.SPI_Fiscal
            End If
            Return _oFiscal
        End Get
        Set(value As SPI_FiscalLib.SPI_Fiscal)
            _oFiscal = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first use like oFiscal; ControlarSiTieneFiscal also uses its Errmensaje to report
    ''' printer failures.
    ''' </summary>
    Public Property oFiscalElectronica As modFiscal.ClsWsfev1
        Get
            If _oFiscalElectronica Is Nothing Then _oFiscalElectronica = New ClsWsfev1
            Return _oFiscalElectronica
        End Get
        Set(value As modFiscal.ClsWsfev1)
            _oFiscalElectronica = value
        End Set
    End Property

    Property FeInicializada As Boolean
        Get
            Return _FeInicializada
        End Get
        Set(value As Boolean)
            _FeInicializada = value
        End Set
    End Property

    ''' <summary>
    ''' A TIPO_FACTURA starting with "E" means electronic invoicing, so the web-service flag is
    ''' returned instead of the printer state; an empty TIPO_FACTURA is a printer. Any exception is
    ''' rethrown as the missing-library message.
    ''' </summary>
    Default ReadOnly Property inicializada(PtoVtaFiscal As modEntities.fiscal) As Boolean
        Get
            Try
                If PtoVtaFiscal.Pto_vta.getAdicional("TIPO_FACTURA").StartsWith("E") Then
                    Return FeInicializada
                Else
                    Return oFiscal.LIF_FISCALIZADA
                End If

            Catch ex As Exception
                Throw New Exception("Puede que no esten instaladas las librerias para impresoras fiscales")
            End Try
        End Get
    End Property

    Property FechaHoraFiscal As Date
        Get
            ' Reading sends command "T" with today's date and the current time as
            ' culture-formatted strings and returns the driver's reply; writing sends "F" with the
            ' given value split into date and time text.
            Return oFiscal.Fecha_Hora("T", modEntities.ClsMain.FechaHoy.Date.ToString, modEntities.ClsMain.FechaHora.TimeOfDay.ToString)
        End Get
        Set(value As Date)
            oFiscal.Fecha_Hora("F", value.Date.ToString, value.TimeOfDay.ToString)
        End Set
    End Property

    Public ReadOnly Property getRazonSocial As String
        Get
            Dim RazonSocial As String = ""

            ' Final consumers on non-A invoices print no name: credit notes use "--" and other
            ' types 16 spaces.
            If _Factura IsNot Nothing AndAlso _Factura.vConsumidorFinal AndAlso _Factura.tipo <> "A" Then
                If _Factura.tipo_factura = "NOTA DE CREDITO" Then
                    RazonSocial = "--"
                Else
                    RazonSocial = Space(16)
                End If
            Else
                RazonSocial = Entidad.AyN
            End If
            ' The 16 spaces trim to empty, so they are replaced by RAZONSOCIAL_DEFECTO when it is
            ' set, while "--" is kept. And evaluates both operands, so ptovta must not be Nothing
            ' even when a name exists.
            If RazonSocial.Trim.Length = 0 And Me.ptovta.Adicional.getAdicional("RAZONSOCIAL_DEFECTO").Length > 0 Then
                RazonSocial = Me.ptovta.Adicional.getAdicional("RAZONSOCIAL_DEFECTO")
            End If
            ' A name of exactly 40 characters passes unchanged; one of 41 or more is cut to its
            ' first 39 characters.
            If RazonSocial.Length > 40 Then
                Return RazonSocial.Substring(0, 39)
            Else
                Return RazonSocial
            End If
        End Get
    End Property

    Public ReadOnly Property getDocumento As String
        Get
            Dim Doc As String = ""
            ' Type A invoices take the client's cuitOdni; final consumers on B or C take
            ' DNI_DEFECTO from the invoice's own point of sale when it uses the web service, else
            ' "0". Receipts and remitos take the entity's cuitOdni.
            If _Factura IsNot Nothing Then
                If _Factura.tipo = "A" Then
                    Doc = _Factura.Cliente.cuitOdni
                Else
                    If _Factura.vConsumidorFinal Then
                        If _Factura.Pto_vta.v_FEWebService Then
                            Doc = _Factura.Pto_vta.getAdicional("DNI_DEFECTO")
                        Else
                            Doc = "0"
                        End If
                    Else
                        Doc = Entidad.cuitOdni
                    End If
                End If
            Else
                Doc = Entidad.cuitOdni
            End If

            ' Both "0" and an empty result fall back to DNI_DEFECTO from ptovta.Adicional; if that
            ' is empty too, the "0" or "" is returned unchanged, and TicketNotaCredito rejects an
            ' empty one.
            If Doc = "0" Or Doc.Length = 0 Then
                If ptovta.Adicional.getAdicional("DNI_DEFECTO").Length > 0 Then
                    Doc = ptovta.Adicional.getAdicional("DNI_DEFECTO")
                End If
            End If

            Return Doc
        End Get
    End Property

    Public ReadOnly Property getDomicilio As String
        Get
            Dim Domicilio As String = ""
            If _Factura IsNot Nothing Then
                ' Non-A invoices print no address for final consumers or when the client's own
                ' domicilio is blank; otherwise the text comes from Entidad. Or and And evaluate
                ' every operand, so Cliente.domicilio must not be Nothing.
                If (_Factura.Cliente.domicilio.Trim.Length = 0 Or _Factura.vConsumidorFinal) And _Factura.tipo <> "A" Then
                    Domicilio = ""
                Else
                    Domicilio = Entidad.domicilio.Trim
                End If
            Else
                Domicilio = Entidad.domicilio.Trim
            End If

            ' Only an address of 39 characters or fewer can reach the default: a longer one is cut
            ' to 39 and returned, and DOMICILIO_DEFECTO is returned as is, without the cut.
            If Domicilio.Length > 39 Then
                Return Domicilio.Substring(0, 39)
            Else
                If Domicilio.Trim.Length = 0 Then
                    If Me.ptovta.Adicional.getAdicional("DOMICILIO_DEFECTO").Length > 0 Then
                        Domicilio = Me.ptovta.Adicional.getAdicional("DOMICILIO_DEFECTO")
                    End If
                End If

                Return Domicilio
            End If
        End Get
    End Property

    Public ReadOnly Property getLocProv As String
        Get
            Dim LocProv As String = ""
            ' A single space, not an empty string, is returned for non-A final consumers;
            ' otherwise locality and province are joined with ", " and cut to 39 characters.
            If _Factura IsNot Nothing AndAlso _Factura.vConsumidorFinal AndAlso _Factura.tipo <> "A" Then
                Return " "
            Else
                LocProv = Entidad.vLocalidad & ", " & Entidad.Localidad.v_provincia
                If LocProv.Length > 39 Then
                    Return LocProv.Substring(0, 39)
                Else
                    Return LocProv
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property getRFiscal As String
        Get
            ' The invoice checks come first, so a type A invoice reports "2" and a final consumer
            ' "1" whatever the entity's IVA category; receipts and remitos go by the category text
            ' alone.
            If _Factura IsNot Nothing AndAlso _Factura.tipo = "A" Then
                Return "2" 'RESPONSABLE INSCRIPTO
            ElseIf _Factura IsNot Nothing AndAlso _Factura.vConsumidorFinal Then
                Return "1" 'CONSUMIDOR FINAL
            Else
                ' EXTRANJERO and any unlisted category share "1" with CONSUMIDOR FINAL; only exact
                ' text matches reach the other codes.
                Select Case Entidad.iva
                    Case "CONSUMIDOR FINAL" : Return "1"
                    Case "MONOTRIBUTISTA" : Return "6"
                    Case "EXTRANJERO" : Return "1"
                    Case "EXENTO" : Return "5"
                    Case "RESPONSABLE NO INSCRIPTO" : Return "3"
                    Case "SUJETO NO CATEGORIZADO" : Return "10"
                    Case Else : Return "1"
                End Select
            End If
        End Get
    End Property

    Public ReadOnly Property getTipoDoc As String
        Get
            Dim tipodoc As String
            ' A final-consumer invoice is reported as document type "3" without looking at the
            ' entity at all.
            If _Factura IsNot Nothing AndAlso _Factura.vConsumidorFinal Then
                tipodoc = "3"
            Else
                Select Case Entidad.tipo_documento
                    Case "D.N.I." : tipodoc = "3"
                    Case "L.E" : tipodoc = "5"
                    Case "L.C" : tipodoc = "6"
                    Case "Pasaporte" : tipodoc = "7"
                    Case "Cédula Federal" : tipodoc = "8"
                    Case "Cédula Provincial" : tipodoc = "8"
                    Case Else : tipodoc = "3"
                End Select
                ' When CuitValido accepts Entidad.cuil, the type becomes "1" whatever
                ' tipo_documento said.
                If CuitValido(Entidad.cuil) Then
                    tipodoc = "1"
                End If
            End If
            Return tipodoc
        End Get
    End Property

    Private ReadOnly Property lstPago As List(Of pago)
        Get
            If _Factura IsNot Nothing Then
                Return _Factura.lst_Pago
            ElseIf _Recibo IsNot Nothing Then
                Return _Recibo.lst_Pago
            End If
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property UsuarioNombre As String
        Get
            If _Factura IsNot Nothing Then
                Return _Factura.UsuarioNombre
            ElseIf _Recibo IsNot Nothing Then
                Return _Recibo.vUsuarioNombre
            ElseIf _Remito IsNot Nothing Then
                Return _Remito.v_Usuario
            End If
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property Observaciones As String
        Get
            If _Factura IsNot Nothing Then
                Return _Factura.observacion
            ElseIf _Recibo IsNot Nothing Then
                Return _Recibo.observaciones
            ElseIf _Remito IsNot Nothing Then
                Return _Remito.observaciones
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' For a remito whose origin and destination branch ids are both positive, the destination
    ''' branch's entity is used; otherwise EntidadDestino.
    ''' </summary>
    ReadOnly Property Entidad As entidad
        Get
            If _Factura IsNot Nothing Then
                Return _Factura.Cliente.Entidad
            ElseIf _Recibo IsNot Nothing Then
                Return _Recibo.Cliente.Entidad
            ElseIf _Remito IsNot Nothing Then
                If (_Remito.sucursal_origen_id > 0 And _Remito.sucursal_destino_id > 0) Then
                    Return _Remito.Sucursal_destino.Entidad
                Else
                    Return _Remito.EntidadDestino
                End If
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Takes Object and assigns it without a cast, so the value must convert to factura at run
    ''' time; _Recibo and _Remito are left untouched.
    ''' </summary>
    WriteOnly Property setFactura As Object
        Set(value As Object)
            _Factura = value
        End Set
    End Property

    ''' <summary>
    ''' Returns at once when inicializada already reports a live session; otherwise the TIPO_FACTURA
    ''' prefix picks the web service or the printer, and every failure throws so callers stop before
    ''' printing.
    ''' </summary>
    Private Sub Inicializar(PtoVtaFiscal As modEntities.fiscal)
        If Me.inicializada(PtoVtaFiscal) Then Exit Sub
        ' Length is checked first so Substring cannot fail on an empty value; inicializada makes
        ' the same test with StartsWith.
        If PtoVtaFiscal.Pto_vta.getAdicional("TIPO_FACTURA").Length > 0 AndAlso PtoVtaFiscal.Pto_vta.getAdicional("TIPO_FACTURA").Substring(0, 1) = "E" Then
            Dim cCertificado As String = oFiscalElectronica.ObtenerRutaCertificado(PtoVtaFiscal.Pto_vta)
            If cCertificado.Length > 0 Then
                ' The login takes the URL from urlWsa, the service name "wsfe" and the certificate
                ' path; a False result copies Errmensaje into ErrorFiscal before throwing.
                If Not oFiscalElectronica.Inicializar(oFiscalElectronica.urlWsa, "wsfe", cCertificado, "", "", "", "", "1") Then
                    Me.ErrorFiscal = oFiscalElectronica.Errmensaje
                    Throw New Exception(Me.ErrorFiscal)
                End If
                Me.FeInicializada = True
            Else
                Throw New Exception("Falta configurar la ruta del CERTIFICADO en el punto de venta.")
            End If
        ElseIf PtoVtaFiscal.vEsFiscal Then
            Try
                ' Brand, model, port and baud rate come from the fiscal record; a driver exception
                ' is rethrown with its message appended.
                oFiscal.Inicializa(PtoVtaFiscal.marca, PtoVtaFiscal.modelo, PtoVtaFiscal.puerto, PtoVtaFiscal.baudios)
            Catch ex As Exception
                Throw New Exception("No se pudo establecer la comunicación con la Impresora Fiscal." & ex.Message)
            End Try
            ' The driver can return without throwing and still raise LIF_ABORTA; any stored time
            ' for this point of sale is cleared so ControlarSiTieneFiscal retries on its next
            ' call.
            If oFiscal.LIF_ABORTA Then
                Me.setHoraInicializacion(PtoVtaFiscal.pto_vta_id, Nothing)
                Throw New Exception("No se pudo establecer la comunicación con la Impresora Fiscal.")
            End If
        Else
            ' A point of sale that is neither electronic nor marked fiscal cannot print through
            ' this class.
            Throw New Exception("La configuracion del Punto de Venta es incorrecta o está incompleta.")
        End If

    End Sub

    ''' <summary>
    ''' Type A amounts exclude IVA: a bonified price of 121 at 21% gives 121 / 1.21 = 100. Other
    ''' types keep the gross price. The sign is dropped, so negative lines also give a positive
    ''' value.
    ''' </summary>
    Private Function CalcularImporte(F As factura, l As factura_linea) As Decimal
        Dim Importe As Decimal = 0

        If F.tipo = "A" Then
            Importe = l.v_PrecioBonificado / (1 + (l.iva / 100))
        Else
            Importe = l.v_PrecioBonificado
        End If

        Return Math.Abs(Importe)
    End Function

    Public ReadOnly Property cantDecimales As Integer
        Get
            If _cantDecimales = 0 Then
                ' GetValor reads CANT_DECIMALES_FISCAL with default "4"; a stored 0 leaves the
                ' field at 0, so the parameter is read again on every call.
                _cantDecimales = parametro.GetValor("CANT_DECIMALES_FISCAL", "4", "Indica la cantidad de decimales que se utiliza en la impresion fiscal", ClsEnumerados.Acceso.Sistema, "SISTEMA")
            End If
            ' Remitos force two decimals. The 2 is stored in the field, which is then no longer 0,
            ' so on this instance later calls keep returning 2 even after a factura is set.
            If _Remito IsNot Nothing Then
                _cantDecimales = 2
            End If
            Return _cantDecimales
        End Get
    End Property

    Public ReadOnly Property cantDecimalesCant As Integer
        Get
            If _cantDecimalesCant = 0 Then
                ' Read once per instance with default "4"; only the quantity printed on invoice
                ' items uses it.
                _cantDecimalesCant = parametro.GetValor("CANT_CANT_DECIMALES_FISCAL", "4", "Indica la cantidad de decimales que se utiliza en el campo cantidad de la factura en la impresion fiscal", ClsEnumerados.Acceso.Sistema, "SISTEMA")
            End If
            Return _cantDecimalesCant
        End Get
    End Property

    ''' <summary>
    ''' Rounds to cDecimales when positive, else to cantDecimales, but always formats with four
    ''' decimals and a dot. Example: 12.34567 with cDecimales 2 gives "12.3500"; with the default 4,
    ''' "12.3457". Passing 0, as many calls do, means cantDecimales, not zero places. Math.Round
    ''' uses banker's rounding here, so 0.12345 to four places gives 0.1234.
    ''' </summary>
    Public Function N2String(ByVal Numero As Decimal, Optional cDecimales As Integer = 0) As String
        If cDecimales > 0 Then
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.0000}", Math.Round(Numero, cDecimales))
        End If
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.0000}", Math.Round(Numero, Me.cantDecimales))
    End Function

    Public Function DescripCut(Descripcion As String) As String
        ' DESC_LIMITE, when numeric, caps the description length; the string is converted
        ' implicitly for both the comparison and Substring. Example: limit "20" and a 25-character
        ' description keep its first 20 characters. An empty or non-numeric limit leaves
        ' descriptions whole.
        If Me.ptovta.Adicional.getAdicional("DESC_LIMITE").Length > 0 _
            AndAlso IsNumeric(Me.ptovta.Adicional.getAdicional("DESC_LIMITE")) Then
            If Descripcion.Length > Me.ptovta.Adicional.getAdicional("DESC_LIMITE") Then
                Return Descripcion.Substring(0, Me.ptovta.Adicional.getAdicional("DESC_LIMITE"))
            Else
                Return Descripcion
            End If
        Else
            Return Descripcion
        End If
    End Function

    Public Function getUltimoCierreZ() As Integer
        ' Read straight from the driver; this method does not call Inicializar, and neither does
        ' getCantidadZEmitidos.
        Return oFiscal.NIF_ULT_Z
    End Function

    Public Function getCantidadZEmitidos() As Integer
        Return oFiscal.NIF_TOT_Z
    End Function

    Public Function getUltimoNroFactura(Factura As modEntities.factura) As Integer
        Dim UltNro As Integer = 0
        ' Electronic points of sale ask the web service for the last authorised number of this
        ' document and letter. Printers read driver counters: debit notes share the invoice
        ' counters for A and for B/C, and EPSON credit notes read the non-fiscal document counter.
        ' Any other tipo_factura returns 0.
        If Factura.Pto_vta.hasAdicional("TIPO_FACTURA", "E") Then
            UltNro = oFiscalElectronica.UltimoAutorizado(Factura.Pto_vta, Factura.tipo_factura, Factura.tipo)
        ElseIf Factura.tipo_factura = "VENTA" Then
            If Factura.tipo = "A" Then
                UltNro = oFiscal.NIF_ULT_DF_A
            Else
                UltNro = oFiscal.NIF_ULT_DF_BC
            End If
        ElseIf Factura.tipo_factura = "NOTA DE CREDITO" Then
            If Factura.Pto_vta.PtoVtaFiscal.marca = "EPSON" Then
                UltNro = oFiscal.NIF_ULT_DNF
            Else
                If Factura.tipo = "A" Then
                    UltNro = oFiscal.NIF_ULT_NC_A
                Else
                    UltNro = oFiscal.NIF_ULT_NC_BC
                End If
            End If
        ElseIf Factura.tipo_factura = "NOTA DE DEBITO" Then
            If Factura.tipo = "A" Then
                UltNro = oFiscal.NIF_ULT_DF_A
            Else
                UltNro = oFiscal.NIF_ULT_DF_BC
            End If
        End If
        Return UltNro
    End Function

    Public Function getUltimoNroRemito(Remi As modEntities.remito) As Integer
        Return oFiscal.NIF_ULT_REMITO

    End Function

    Public Function getLimiteConsumidorFinal(PtoVtaFiscal As modEntities.fiscal) As Single
        Return oFiscal.NIF_LIM_CFINAL
    End Function

    <Obsolete("Usar Pto_vta.vLimiteFiscalAdic. (Marta 2017-12-13) Decidimos utilizar un adicional en pto_vta para tener el límite, pues a veces no está bien configurado en la impresora.")>
    Public Function getLimiteTicketFiscal(PtoVtaFiscal As modEntities.fiscal) As Single
        Return oFiscal.NIF_LIM_TF
    End Function

    Public Function CierreZ(PtoVtaFiscal As modEntities.fiscal) As Boolean
        ' Opens the session if needed; a False reply from the driver throws, so the method returns
        ' True or raises. CierreX, ReporteZCierreZ and Cancela follow the same pattern.
        Inicializar(PtoVtaFiscal)

        If Not oFiscal.Cierra_Jornada("Z", "S") Then
            Throw New Exception("Error al realizar el cierre Z.")
        End If
        Return True
    End Function

    Public Function CierreX(PtoVtaFiscal As modEntities.fiscal) As Boolean
        Inicializar(PtoVtaFiscal)

        If Not oFiscal.Cierra_Jornada("X", "S") Then
            Throw New Exception("Error al realizar el cierre X.")
        End If
        Return True
    End Function

    Public Function ReporteZCierreZ(PtoVtaFiscal As modEntities.fiscal, NroDesde As Integer, NroHasta As Integer, cTotal As String) As Boolean
        Inicializar(PtoVtaFiscal)

        ' Prints a Z report for the closing numbers NroDesde to NroHasta, passing cTotal to the
        ' driver as given.
        If Not oFiscal.Reporte_Z_Por_Numeros(NroDesde, NroHasta, cTotal) Then
            Throw New Exception("Error al imprimir el Cierre Z.")
        End If

        Return True
    End Function

    Public Function Cancela(PtoVtaFiscal As modEntities.fiscal) As Boolean
        Inicializar(PtoVtaFiscal)

        If Not oFiscal.Cancela_Documento() Then
            Throw New Exception("Error al Cancelar Documento.")
        End If
        Return True
    End Function

    Public Function Cabecera_Lee(PtoVtaFiscal As modEntities.fiscal, Indice As Integer) As String
        Inicializar(PtoVtaFiscal)

        ' Indices up to Cabecera_Cantidad are passed to the driver; larger ones return "" without
        ' a driver call.
        If Indice <= oFiscal.Cabecera_Cantidad() Then
            Return oFiscal.Cabecera_Lee(Indice)
        End If
        Return ""
    End Function

    Private Function getHoraInicializacion(ptoVtaID As Integer) As Date?
        ' Nothing when the point of sale has no entry or its time was cleared.
        Dim regFiscal = lstTieneImpFiscal.Find(Function(x) x.pto_vta_id = ptoVtaID)
        If regFiscal IsNot Nothing Then Return regFiscal.fechahora
        Return Nothing

    End Function

    Private Sub setHoraInicializacion(ptoVtaID As Integer, Valor As Date?)
        ' An existing entry takes Valor, including Nothing; a missing entry is added only for a
        ' non-Nothing Valor and is stamped with Now rather than Valor.
        Dim regFiscal = lstTieneImpFiscal.Find(Function(x) x.pto_vta_id = ptoVtaID)
        If regFiscal IsNot Nothing Then
            regFiscal.fechahora = Valor
        Else
            If Valor IsNot Nothing Then
                lstTieneImpFiscal.Add(New tieneImpFiscal With {.pto_vta_id = ptoVtaID, .fechahora = Now})
            End If
        End If
    End Sub

    Public Function ControlarSiTieneFiscal(PtoVtaFiscal As modEntities.fiscal) As Boolean
        Try
            ' Clears the web-service error, then initialises only when inicializada is False and
            ' either no time is stored or DateDiff counts at least one minute since it. A
            ' successful Inicializar stamps the time; a failing one throws before that, so it is
            ' retried on the next call. Errors never escape: the message goes to
            ' oFiscalElectronica.Errmensaje, printer failures included, and False is returned.
            Me.oFiscalElectronica.Errmensaje = Nothing
            If Not Me.inicializada(PtoVtaFiscal) Then
                'Si no está inicializada, siempre vuelvo a tener que inicializar
                If Me.getHoraInicializacion(PtoVtaFiscal.pto_vta_id) Is Nothing OrElse DateDiff(DateInterval.Minute, Me.getHoraInicializacion(PtoVtaFiscal.pto_vta_id), Now) >= 1 Then
                    Me.Inicializar(PtoVtaFiscal)
                    setHoraInicializacion(PtoVtaFiscal.pto_vta_id, Now)
                End If
            End If
            Return True
        Catch ex As Exception
            Me.oFiscalElectronica.Errmensaje = ex.Message
            Return False
        End Try
    End Function

    <Obsolete("Setear el adicional TIPO_FACTURA y utilizar FacturaFiscal.")>
    Public Function TicketFactura(Factura As modEntities.factura) As String
        ' Validates and stores the invoice, prints with TIPO_FACTURA or "TF", and returns the
        ' driver's last A or B/C number as text. Unlike FacturaFiscal, an "E" type is still sent
        ' to the printer here.
        puedeImprimir(Factura)

        Dim cTipoFactura As String = "TF"
        If ptovta.Adicional.getAdicional("TIPO_FACTURA").Length > 0 Then
            cTipoFactura = ptovta.Adicional.getAdicional("TIPO_FACTURA")
        End If

        ImprimirComprobante(cTipoFactura)
        If _Factura.tipo = "A" Then
            Return oFiscal.NIF_ULT_DF_A
        End If
        Return oFiscal.NIF_ULT_DF_BC
    End Function

    Public Function TicketNotaDebito(Factura As modEntities.factura) As String
        puedeImprimir(Factura)

        ' Prints as "ND" and returns the invoice counters, which getUltimoNroFactura also reads
        ' for debit notes.
        ImprimirComprobante("ND")
        If _Factura.tipo = "A" Then
            Return oFiscal.NIF_ULT_DF_A
        End If
        Return oFiscal.NIF_ULT_DF_BC
    End Function

    Public Function TicketNotaCredito(Factura As modEntities.factura, Tipo As String, NroFactura As String) As String
        puedeImprimir(Factura)

        Dim F As New factura

        ' The sign flip below is applied to F, which replaces _Factura only after the document
        ' check.
        F = Factura.Clone

        For Each l In F.lst_FacturaLinea
            l.precio *= -1
            l.bonificacion *= -1
            l.interes *= -1
        Next

        For Each p In F.lst_Pago
            p.importe *= -1
        Next

        ' Checked against the caller's factura, which puedeImprimir left in _Factura.
        If Me.getDocumento.Trim.Length = 0 Then Throw New Exception("Falta el Documento o Cuit del cliente")
        ' Without an original number the reference becomes the invoice's own tipo plus
        ' "0000-00000000", for example "B0000-00000000"; Tipo & NroFactura is then sent as the
        ' referenced document.
        If NroFactura.Trim.Length = 0 Then
            Tipo = Factura.tipo
            NroFactura = "0000-00000000"
        End If

        ' From here every header property, body method and counter choice reads the negated clone.
        _Factura = F


        ImprimirComprobante("NC", Tipo & NroFactura)

        If _Factura.tipo = "A" Then
            Return oFiscal.NIF_ULT_NC_A
        End If
        Return oFiscal.NIF_ULT_NC_BC
    End Function

    Public Function FacturaFiscal(Factura As modEntities.factura) As String
        Dim cTipoFactura As String = "FC"
        puedeImprimir(Factura)

        If ptovta.Adicional.getAdicional("TIPO_FACTURA").Length > 0 Then
            cTipoFactura = ptovta.Adicional.getAdicional("TIPO_FACTURA")
        End If

        ' An "E" prefix sends the invoice and this instance to the web service, reads the number
        ' back from _Factura.nro_factura, and returns "" on failure. Other types print on the
        ' printer and return the driver counter.
        If cTipoFactura.Substring(0, 1) = "E" Then
            If oFiscalElectronica.GenerarFacturaElectronica(cTipoFactura, Factura, Me) Then
                Return _Factura.nro_factura
            Else
                Return ""
            End If
        Else
            ImprimirComprobante(cTipoFactura)
            If _Factura.tipo = "A" Then
                Return oFiscal.NIF_ULT_DF_A
            End If
            Return oFiscal.NIF_ULT_DF_BC
        End If
    End Function

    Public Function NotaDebitoFiscal(Factura As modEntities.factura) As String
        Return TicketNotaDebito(Factura)
    End Function

    Public Function NotaCreditoFiscal(Factura As modEntities.factura, Tipo As String, NroFactura As String) As String
        Return TicketNotaCredito(Factura, Tipo, NroFactura)
    End Function

    Public Sub ReciboFiscal(Re As modEntities.recibo)
        _Factura = Nothing
        _Remito = Nothing
        _Recibo = Re
        ' Prints as "RC" with the receipt number in the receipt-number slot and no referenced
        ' document; ReciboOficial does the same with "RCX".
        ImprimirComprobante("RC", "", Re.nro_recibo)
    End Sub

    Public Sub ReciboOficial(Re As modEntities.recibo)
        _Factura = Nothing
        _Remito = Nothing
        _Recibo = Re
        ImprimirComprobante("RCX", "", Re.nro_recibo)
    End Sub

    Public Function RemitoFiscal(R As modEntities.remito) As String
        _Factura = Nothing
        _Recibo = Nothing
        _Remito = R
        ' The remito number fills the reference, receipt and remito slots; the printer's last
        ' remito counter is returned as text.
        ImprimirComprobante("RM", R.num_remito, R.num_remito, R.num_remito)
        Return oFiscal.NIF_ULT_REMITO
    End Function

    Public Function lstLineasFactura()
        ' Groups with a zero subtotal are left out.
        Return lstLineasFactura(False)
    End Function

    ''' <summary>
    ''' Collapses identical invoice lines into one printable entry each, summing quantity,
    ''' discounts, interest, subtotals and tax totals, and derives ImporteNeto, the unit amount sent
    ''' to the printer. The result is returned as Object, so callers read the anonymous fields by
    ''' late binding, and a renamed field fails only at run time.
    ''' </summary>
    Public Function lstLineasFactura(ByVal incluirLineasSubtotalCero As Boolean)
        If ClsVariablesSesion.Instancia.cfg.proyecto = cfg_proyecto.Farmacia Then
            'Armo las lineas de negativo para la factura, pero si es una N/C no lo hago porque 
            'ya paso por una mapeo al obtener la N/C
            If _Factura.tipo_factura <> "NOTA DE CREDITO" Then
                ' Negative service-1 lines are folded into one line's bonificacion. Example: lines
                ' at -5 and -3 sum to -8; they are removed and the first line with precio above -8
                ' gets bonificacion 8, replacing its own. This edits _Factura.lst_FacturaLinea, so
                ' later calls during the same print find no negatives.
                Dim Negativos = _Factura.lst_FacturaLinea.FindAll(Function(x) x.servicio_id = 1 And x.precio < 0 And x.v_Subtotal <> 0)
                If Negativos.Count <> 0 Then
                    Dim totalDescuentos As Decimal
                    ' RemoveAll also drops service-1 negative lines with a zero subtotal, which
                    ' Negativos left out of the sum.
                    _Factura.lst_FacturaLinea.RemoveAll(Function(x) x.servicio_id = 1 And x.precio < 0)
                    totalDescuentos = Negativos.Sum(Function(x) x.precio)
                    Dim lineaConNegativo = _Factura.lst_FacturaLinea.Find(Function(x) x.precio > totalDescuentos)
                    lineaConNegativo.bonificacion = totalDescuentos * -1
                End If
            End If

            ' The group key includes discount and interest, so equal products with different
            ' discounts stay apart. Per-unit fields come from the first line and amounts are
            ' summed; the list is sorted by v_PrecioBonificado descending. ImporteNeto here
            ' subtracts the first line's IVA and suntuario amounts divided by the group quantity
            ' and adds interest per unit, so a group whose cantidad sums to 0 divides by zero.
            ' cant_bultos is the summed quantity.
            Return _Factura.lst_FacturaLinea.Where(Function(fl) incluirLineasSubtotalCero OrElse fl.v_Subtotal <> 0).
            GroupBy(Function(fl) New With {Key .producto_id = fl.vProducto.id, Key fl.orden_id, Key fl.servicio_id, Key fl.descripcion, Key fl.precio, Key fl.promocion_linea_id, Key fl.bonificacion, Key fl.interes, Key fl.iva, Key fl.suntuario, Key fl.vTipoIvaAdic},
                        Function(fl) fl,
                        Function(x, fls) New With {Key x.producto_id, x.orden_id, x.servicio_id, Key x.descripcion, Key x.precio, Key x.promocion_linea_id, Key x.bonificacion, Key x.interes, Key x.iva, Key x.suntuario, Key x.vTipoIvaAdic, Key .Group = fls, Key .cantidad = fls.Sum(Function(fl) fl.cantidad)}).
            Select(Function(gr) New With {Key gr.cantidad,
                                           Key .descripcion = gr.Group.First.descripcion,
                                           Key .vDescripcionConfigurada = gr.Group.First.vDescripcionConfigurada,
                                           Key .magnitud = If(gr.Group.First.producto_stk_id > 0, gr.Group.First.Producto_stk.Producto.magnitud, If(gr.Group.First.producto_id > 0, gr.Group.First.Producto.magnitud, "")),
                                           Key .vTipoIvaAdic = gr.vTipoIvaAdic,
                                           Key .v_PrecioBonificado = gr.Group.First.v_PrecioBonificado,
                                           Key .bonificacion = gr.Group.Sum(Function(z) z.bonificacion),
                                           Key .interes = gr.Group.Sum(Function(z) z.interes),
                                           Key .v_Subtotal = gr.Group.Sum(Function(z) z.v_Subtotal),
                                           Key .vSubtotalSinIva = gr.Group.Sum(Function(z) z.vSubtotalSinIva),
                                           Key .suntuario = gr.Group.First.suntuario,
                                           Key .iva = gr.Group.First.iva,
                                           Key .producto_id = gr.Group.First.Producto_stk.producto_id,
                                           Key .producto_stk_id = gr.Group.First.producto_stk_id,
                                           Key .orden_id = gr.Group.First.orden_id,
                                           Key .servicio_id = gr.Group.First.servicio_id,
                                           Key .promocion_linea_id = gr.Group.First.promocion_linea_id,
                                           Key .vAdicPorcPromocion = gr.Group.First.vAdicPorcPromocion,
                                           Key .v_CodigoBarra = gr.Group.First.v_CodigoBarra,
                                           Key .cod_bar = gr.Group.First.cod_bar,
                                           Key .v_montoIvaPeso = gr.Group.First.v_montoIvaPeso,
                                           Key .v_montoSuntuarioPeso = gr.Group.First.v_montoSuntuarioPeso,
                                           Key .v_iva_bonificacion = gr.Group.First.v_iva_bonificacion,
                                           Key .v_suntuario_bonificacion = gr.Group.First.v_suntuario_bonificacion,
                                           Key .TotIvaPeso = gr.Group.Sum(Function(x) x.v_montoIvaPeso),
                                           Key .TotSuntuarioPeso = gr.Group.Sum(Function(x) x.v_montoSuntuarioPeso),
                                           Key .TotIvaBonif = gr.Group.Sum(Function(x) x.v_iva_bonificacion),
                                           Key .TotIvaInteres = gr.Group.Sum(Function(x) x.vMontoIvaInteresPeso),
                                           Key .TotSuntuarioBonif = gr.Group.Sum(Function(x) x.v_suntuario_bonificacion),
                                           Key .precio = gr.Group.First.precio,
                                           Key .v_PrecioSinIva = gr.Group.First.v_PrecioSinIva,
                                           Key .v_InteresSinIva = gr.Group.Sum(Function(x) x.v_InteresSinIva),
                                           Key .cant_bultos = gr.Group.Sum(Function(fl) fl.cantidad)}).
            Select(Function(x) New With {Key x.bonificacion,
                                Key x.interes,
                                Key x.cantidad,
                                Key x.descripcion,
                                Key x.iva,
                                Key x.suntuario,
                                Key x.v_CodigoBarra,
                                Key x.cod_bar,
                                Key x.v_iva_bonificacion,
                                Key x.v_montoIvaPeso,
                                Key x.v_montoSuntuarioPeso,
                                Key x.v_PrecioBonificado,
                                Key x.v_Subtotal,
                                Key x.vSubtotalSinIva,
                                Key x.v_suntuario_bonificacion,
                                Key .ImporteNeto = Math.Abs(x.v_PrecioBonificado - ((x.v_montoIvaPeso - x.v_iva_bonificacion) / x.cantidad) - ((x.v_montoSuntuarioPeso - x.v_suntuario_bonificacion) / x.cantidad)) + (x.interes / x.cantidad),
                                Key .vSuntuarioPorcentaje = x.v_montoSuntuarioPeso - x.v_suntuario_bonificacion,
                                Key x.servicio_id,
                                Key x.magnitud,
                                Key x.vTipoIvaAdic,
                                Key x.TotIvaPeso,
                                Key x.TotSuntuarioPeso,
                                Key x.TotSuntuarioBonif,
                                Key x.TotIvaBonif,
                                Key x.TotIvaInteres,
                                Key x.precio,
                                Key x.v_PrecioSinIva,
                                Key x.v_InteresSinIva,
                                Key x.producto_id,
                                Key x.cant_bultos,
                                Key x.promocion_linea_id,
                                Key x.vAdicPorcPromocion}).
            OrderByDescending(Function(x) x.v_PrecioBonificado).ToList()
        Else
            ' Lines are sorted by vOrdenAdic first, and GroupBy keeps first-seen order, so printed
            ' order follows it. TotIvaPeso adds interest IVA. ImporteNeto = |v_PrecioBonificado -
            ' (TotIvaPeso - TotIvaBonif)/cantidad - (TotSuntuarioPeso -
            ' TotSuntuarioBonif)/cantidad| + interes/cantidad; for example price 121, quantity 2
            ' and TotIvaPeso 42, with no discounts, suntuario or interest, give 121 - 21 = 100.
            ' cant_bultos comes from the product's vCantBultos.
            Return _Factura.lst_FacturaLinea.OrderBy(Function(x) x.vOrdenAdic).ToList.
                Where(Function(fl) incluirLineasSubtotalCero OrElse fl.v_Subtotal <> 0).
                GroupBy(Function(fl) New With {Key fl.Producto_stk.producto_id, Key fl.orden_id, Key fl.servicio_id, Key fl.descripcion, Key fl.precio, Key fl.promocion_linea_id, Key fl.bonificacion, Key fl.interes, Key fl.iva, Key fl.suntuario, Key fl.vTipoIvaAdic},
                        Function(fl) fl,
                        Function(x, fls) New With {Key x.producto_id, x.orden_id, x.servicio_id, Key x.descripcion, Key x.precio, Key x.promocion_linea_id, Key x.bonificacion, Key x.interes, Key x.iva, Key x.suntuario, Key x.vTipoIvaAdic, Key .Group = fls, Key .cantidad = fls.Sum(Function(fl) fl.cantidad)}).
                    Select(Function(gr) New With {Key gr.cantidad,
                                                   Key .descripcion = gr.Group.First.descripcion,
                                                   Key .vDescripcionConfigurada = gr.Group.First.vDescripcionConfigurada,
                                                   Key .magnitud = If(gr.Group.First.producto_stk_id > 0, gr.Group.First.Producto_stk.Producto.magnitud, If(gr.Group.First.producto_id > 0, gr.Group.First.Producto.magnitud, "")),
                                                   Key .vTipoIvaAdic = gr.vTipoIvaAdic,
                                                   Key .v_PrecioBonificado = gr.Group.First.v_PrecioBonificado,
                                                   Key .bonificacion = gr.Group.Sum(Function(z) z.bonificacion),
                                                   Key .interes = gr.Group.Sum(Function(z) z.interes),
                                                   Key .v_Subtotal = gr.Group.Sum(Function(z) z.v_Subtotal),
                                                   Key .vSubtotalSinIva = gr.Group.Sum(Function(z) z.vSubtotalSinIva),
                                                   Key .vAdicPorcPromocion = gr.Group.First.vAdicPorcPromocion,
                                                   Key .suntuario = gr.Group.First.suntuario,
                                                   Key .iva = gr.Group.First.iva,
                                                   Key .producto_id = gr.Group.First.Producto_stk.producto_id,
                                                   Key .producto_stk_id = gr.Group.First.producto_stk_id,
                                                   Key .orden_id = gr.Group.First.orden_id,
                                                   Key .servicio_id = gr.Group.First.servicio_id,
                                                   Key .promocion_linea_id = gr.Group.First.promocion_linea_id,
                                                   Key .v_CodigoBarra = gr.Group.First.v_CodigoBarra,
                                                   Key .cod_bar = gr.Group.First.cod_bar,
                                                   Key .TotIvaPeso = gr.Group.Sum(Function(x) x.v_montoIvaPeso + x.vMontoIvaInteresPeso),
                                                   Key .TotSuntuarioPeso = gr.Group.Sum(Function(x) x.v_montoSuntuarioPeso),
                                                   Key .TotIvaBonif = gr.Group.Sum(Function(x) x.v_iva_bonificacion),
                                                   Key .TotIvaInteres = gr.Group.Sum(Function(x) x.vMontoIvaInteresPeso),
                                                   Key .TotSuntuarioBonif = gr.Group.Sum(Function(x) x.v_suntuario_bonificacion),
                                                   Key .factura_linea_id = gr.Group.First.id,
                                                   Key .v_PrecioSinIva = gr.Group.First.v_PrecioSinIva,
                                                   Key .v_InteresSinIva = gr.Group.Sum(Function(x) x.v_InteresSinIva),
                                                   Key .precio = gr.Group.First.precio,
                                                   Key .cant_bultos = gr.Group.First.Producto.vCantBultos(gr.cantidad)}).
                    Select(Function(x) New With {Key x.servicio_id,
                                                 Key x.bonificacion,
                                                 Key x.interes,
                                                 Key x.cantidad,
                                                 Key x.descripcion,
                                                 Key x.vDescripcionConfigurada,
                                                 Key x.iva,
                                                 Key x.suntuario,
                                                 Key x.v_CodigoBarra,
                                                 Key x.cod_bar,
                                                 Key x.TotIvaBonif,
                                                 Key x.TotIvaInteres,
                                                 Key x.TotIvaPeso,
                                                 Key x.TotSuntuarioPeso,
                                                 Key x.v_PrecioBonificado,
                                                 Key x.v_Subtotal,
                                                 Key x.vSubtotalSinIva,
                                                 Key x.TotSuntuarioBonif,
                                                 Key .ImporteNeto = Math.Abs(x.v_PrecioBonificado - ((x.TotIvaPeso - x.TotIvaBonif) / x.cantidad) - ((x.TotSuntuarioPeso - x.TotSuntuarioBonif) / x.cantidad)) + (x.interes / x.cantidad),
                                                 Key .vSuntuarioPorcentaje = x.TotSuntuarioPeso - x.TotSuntuarioBonif,
                                                 Key x.factura_linea_id,
                                                 Key x.magnitud,
                                                 Key x.vTipoIvaAdic,
                                                 Key x.precio,
                                                 Key x.v_PrecioSinIva,
                                                 Key x.v_InteresSinIva,
                                                 Key x.producto_id,
                                                 Key x.cant_bultos,
                                                 Key x.promocion_linea_id,
                                                 Key x.vAdicPorcPromocion}).ToList
        End If
    End Function

    Public Function lstLineasRecibo()
        ' Merges receipt lines with the same comprobante, cuota, vencimiento and descripcion and
        ' sums vSubtotal; cVencimiento takes the linked AyudaEconomica date when
        ' ayuda_economica_id is positive, else the line's own vencimiento.
        Return _Recibo.lst_ReciboLinea.GroupBy(Function(x) New With {Key x.comprobante, Key x.cuota, Key x.vencimiento, Key x.descripcion},
                                            Function(z) z,
                                            Function(g, gf) New With {Key g.comprobante, Key g.cuota, Key g.vencimiento, Key g.descripcion, Key .Group = gf}).
                                            Select(Function(x) New With {Key .l = x.Group.First, Key .vSubtotal = x.Group.Sum(Function(z) z.vSubtotal)}).
                                            Select(Function(x) New With {Key x.l.id, Key .cVencimiento = If(x.l.ayuda_economica_id > 0, x.l.AyudaEconomica.fecha, x.l.vencimiento), Key .descripcion = x.l.descripcion, Key .comprobante = x.l.comprobante, Key .cuota = x.l.cuota, Key .vencimiento = x.l.vencimiento, Key x.vSubtotal}).ToList
    End Function

    Public Function lstLineasRemito()
        ' One entry per stock product with its summed quantity; price, description, barcode and
        ' origin depot come from the first line of each group, and the price is the stock item's
        ' vPrecioVta rather than any line amount.
        Return _Remito.lst_RemitoLinea.
            GroupBy(Function(l) l.Producto_Stk.producto_id,
                    Function(l) l,
                    Function(producto_id, gf) New With {Key producto_id, Key .Group = gf, Key .cantidad = gf.Sum(Function(l) l.cantidad)}).
            Select(Function(gr) New With {Key gr.cantidad, Key .importe = gr.Group.First.Producto_Stk.vPrecioVta, Key .descripcion = gr.Group.First.v_Descripcion, Key .cod_bar = gr.Group.First.cod_bar, Key .v_DepositoOrigenNombre = gr.Group.First.v_DepositoOrigenNombre}).ToList
    End Function

    Public Function lstFormaPago()
        ' Skips ANTICIPO payments and linked card payments: a payment that points at a parent card
        ' payment is dropped, and so is a card payment that any other payment points at. Card
        ' entries are labelled with the card name plus " C:" and the coupon, and payments with the
        ' same label are summed into one group whose vuelto flag is its first member's. And
        ' evaluates every condition on every payment.
        Return lstPago.Where(Function(p) p.Forma_pago.tipo <> "ANTICIPO" And p.PagoTarjeta.pago_tarjeta_id = 0 And If(p.PagoTarjeta.id > 0, lstPago.Find(Function(x) x.PagoTarjeta.pago_tarjeta_id = p.PagoTarjeta.id) Is Nothing, True)).
            Select(Function(p) New With {Key .descripcion = If(p.Forma_pago.tipo.ToUpper.Contains("TARJETA"), p.PagoTarjeta.v_TarjetaNombre & " C:" & p.PagoTarjeta.cupon, p.NombreFormaPago), Key .importe = p.v_total, Key .vuelto = p.vuelto}).
            GroupBy(Function(p) p.descripcion,
                    Function(p) p,
                    Function(descripcion, pgrupo) New With {Key descripcion, Key .Group = pgrupo, Key .total = pgrupo.Sum(Function(p) p.importe)}).
            Select(Function(p) New With {Key .descripcion = p.descripcion, Key .total = p.total, p.Group.First.vuelto}).ToList
    End Function

    Public Function lstFormaPagoInfoCuotas(Optional Moneda As Moneda = Nothing)
        If Moneda IsNot Nothing Then
            ' Same filter and grouping as lstFormaPago, but each payment is converted from pesos
            ' by CotizarDePeso and rounded to 2 before summing. For CTA CTE groups pago_cuotas
            ' reads "cuotas de total/cuotas", so 3 cuotas over 300 give "3 de 100"; other forms
            ' get "".
            Return lstPago.Where(Function(p) p.Forma_pago.tipo <> "ANTICIPO" And p.PagoTarjeta.pago_tarjeta_id = 0 And If(p.PagoTarjeta.id > 0, lstPago.Find(Function(x) x.PagoTarjeta.pago_tarjeta_id = p.PagoTarjeta.id) Is Nothing, True)).
            Select(Function(p) New With {
                       .descripcion = If(p.Forma_pago.tipo.ToUpper.Contains("TARJETA"), p.PagoTarjeta.v_TarjetaNombre & " C:" & p.PagoTarjeta.cupon, p.NombreFormaPago),
                       .importe = Math.Round(Moneda.CotizarDePeso(p.v_total), 2),
                       .vuelto = p.vuelto,
                       .forma_pago_tipo = p.Forma_pago.tipo.ToUpper,
                       .cuotas = If(p.Forma_pago.tipo.ToUpper.Contains("CTA CTE"), p.PagoCtaCte.cuotas, ""),
                       .Forma_pago = p.Forma_pago}).
            GroupBy(Function(p) p.descripcion,
                    Function(p) p,
                    Function(descripcion, pgrupo) New With {Key descripcion, Key .Group = pgrupo, Key .total = pgrupo.Sum(Function(p) p.importe)}).
            Select(Function(p) New With {Key p.descripcion, Key p.total, Key .vuelto = p.Group.First.vuelto, .pago_cuotas = If(p.Group.First.forma_pago_tipo.Contains("CTA CTE"), p.Group.First.cuotas & " de " & Math.Round(p.total / p.Group.First.cuotas, 2), ""), Key p.Group.First.Forma_pago}).ToList
        Else
            ' Without a Moneda the amounts stay as v_total; the cuotas text is built the same way.
            Return lstPago.Where(Function(p) p.Forma_pago.tipo <> "ANTICIPO" And p.PagoTarjeta.pago_tarjeta_id = 0 And If(p.PagoTarjeta.id > 0, lstPago.Find(Function(x) x.PagoTarjeta.pago_tarjeta_id = p.PagoTarjeta.id) Is Nothing, True)).
            Select(Function(p) New With {
                       .descripcion = If(p.Forma_pago.tipo.ToUpper.Contains("TARJETA"), p.PagoTarjeta.v_TarjetaNombre & " C:" & p.PagoTarjeta.cupon, p.NombreFormaPago),
                       .importe = p.v_total,
                       .vuelto = p.vuelto,
                       .forma_pago_tipo = p.Forma_pago.tipo.ToUpper,
                       .cuotas = If(p.Forma_pago.tipo.ToUpper.Contains("CTA CTE"), p.PagoCtaCte.cuotas, ""),
                       .Forma_pago = p.Forma_pago}).
            GroupBy(Function(p) p.descripcion,
                    Function(p) p,
                    Function(descripcion, pgrupo) New With {Key descripcion, Key .Group = pgrupo, Key .total = pgrupo.Sum(Function(p) p.importe)}).
            Select(Function(p) New With {Key p.descripcion, Key p.total, Key .vuelto = p.Group.First.vuelto, .pago_cuotas = If(p.Group.First.forma_pago_tipo.Contains("CTA CTE"), p.Group.First.cuotas & " de " & Math.Round(p.total / p.Group.First.cuotas, 2), ""), Key p.Group.First.Forma_pago}).ToList
        End If

    End Function

    ReadOnly Property vStrFormaPagoInfoCuotas(Optional Moneda As Moneda = Nothing) As String
        Get
            ' Each group becomes "descripcion symbol total", with " Cuotas: " and the pago_cuotas
            ' text added when present, and the parts are joined with " | ". The symbol is the
            ' given Moneda's, else each payment's own currency; N2 uses the current culture's
            ' separators.
            Dim cSeparador As String = " | "
            Dim lstDescCuotas As New List(Of String)

            For Each o In Me.lstFormaPagoInfoCuotas(Moneda)
                If Moneda IsNot Nothing Then
                    lstDescCuotas.Add(o.descripcion & " " & Moneda.v_Base_o_Moneda.simbolo & String.Format("{0:N2}", o.total) & IIf(
                                 Not String.IsNullOrWhiteSpace(o.pago_cuotas), " Cuotas: " & o.pago_cuotas, ""))
                Else
                    lstDescCuotas.Add(o.descripcion & " " & o.Forma_pago.Moneda.v_Base_o_Moneda.simbolo & String.Format("{0:N2}", o.total) & IIf(
                                 Not String.IsNullOrWhiteSpace(o.pago_cuotas), " Cuotas: " & o.pago_cuotas, ""))
                End If
            Next
            Return String.Join(cSeparador, lstDescCuotas)
        End Get
    End Property

    Public Sub puedeImprimir(Factura As modEntities.factura)
        Dim SumaNeto As Decimal
        Dim SumaDescuentos As Decimal

        ' Every invoice print path calls this first: it stores the invoice for all later steps
        ' and, only when the point of sale is fiscal and the invoice conciliado, checks discounts
        ' against net and the payment count, throwing on failure.
        _Factura = Factura

        If Factura.Pto_vta.vEsFiscal AndAlso Factura.conciliado Then
            ' Credit notes count negative-priced groups as net and the rest as discounts; other
            ' types the reverse. Each group adds cantidad times ImporteNeto, rounded to
            ' cantDecimales, and zero-priced groups land on the discount side.
            If _Factura.tipo_factura = "NOTA DE CREDITO" Then
                For Each x In Me.lstLineasFactura
                    If x.v_PrecioBonificado < 0 Then
                        SumaNeto += Math.Round(x.cantidad * x.ImporteNeto, Me.cantDecimales)
                    Else
                        SumaDescuentos += Math.Round(x.cantidad * x.ImporteNeto, Me.cantDecimales)
                    End If
                Next
            Else
                For Each x In Me.lstLineasFactura
                    If x.v_PrecioBonificado > 0 Then
                        SumaNeto += Math.Round(x.cantidad * x.ImporteNeto, Me.cantDecimales)
                    Else
                        SumaDescuentos += Math.Round(x.cantidad * x.ImporteNeto, Me.cantDecimales)
                    End If
                Next
            End If

            SumaNeto += _Factura.v_TotalSuntuarioNeto

            ' Compared at 2 decimals, and equality fails too: net 100 against discounts 100
            ' throws.
            If Math.Round(SumaDescuentos, 2) >= Math.Round(SumaNeto, 2) Then
                Throw New Exception("La impresora fiscal no admite descuentos con un neto superior al neto de la factura. Intente desde otro punto de venta." & vbCrLf & "Detalle: Total Descuento: " & Math.Round(SumaDescuentos, 2) & " Total Neto: " & Math.Round(SumaNeto, 2))
            End If
            ' Counts payment groups after lstFormaPago has filtered and merged them, not raw
            ' payments.
            If Me.lstFormaPago.count > 6 Then
                Throw New Exception("La impresora fiscal sólo admite un maximo de " & 6 & " formas de pago distintas.")
            End If

        End If
    End Sub

    Private Sub ImprimirComprobante(ByVal cTipoComprob As String, Optional ByVal TipoNroFactura As String = "", Optional ByVal NroRecibo As String = "", Optional NroRemito As String = "")
        ' An empty remito number is sent as "..", the same filler used for another unused slot in
        ' Abre_Documento.
        If NroRemito = "" Then NroRemito = ".."
        Dim Copias As Integer = 1
        ' CANT_COPIAS is used only when numeric; otherwise one copy is printed.
        If ptovta.Adicional.getAdicional("CANT_COPIAS").Length > 0 AndAlso IsNumeric(ptovta.Adicional.getAdicional("CANT_COPIAS")) Then
            Copias = ptovta.Adicional.getAdicional("CANT_COPIAS")
        End If

        ' Invoices of tipo "T" always print as "TI", whatever type was requested.
        If _Factura IsNot Nothing AndAlso _Factura.tipo = "T" Then
            cTipoComprob = "TI"
        End If
        ' The header properties are evaluated here, so the current document and its point of sale
        ' must already be set; a failed open is cancelled before throwing.
        If Not (oFiscal.Abre_Documento(cTipoComprob, "C", Copias.ToString, "A", "12", "C", getRazonSocial, "", getDomicilio, getLocProv, "", getRFiscal, getTipoDoc, getDocumento, NroRemito, "..", NroRecibo, TipoNroFactura)) Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error en apertura.")
        End If

        If Me.ptovta.Adicional.getAdicional("CABECERA_DETALLE").Length > 0 Then
            If Not oFiscal.Cabecera_Modifica(1, Me.ptovta.Adicional.getAdicional("CABECERA_DETALLE"), "F", "F") Then
                oFiscal.Cancela_Documento()
                Throw New Exception("No se pudo agregar las observaciones.")
            End If
        End If

        ' AgregaRedondeo runs after the item lines and only for types other than receipts and
        ' remitos, credit and debit notes included.
        If cTipoComprob = "RC" Or cTipoComprob = "RCX" Then
            ImprimirCuerpoRecibo()
        ElseIf cTipoComprob = "RM" Then
            ImprimirCuerpoRemito()
        Else
            ImprimirCuerpoFactura()
            'Detectar si da diferencia de centavos y generar la linea de ajuste de decimales
            AgregaRedondeo()
        End If

        ImprimirFormaPago()

        ImprimirPie()

    End Sub

    ''' <summary>
    ''' Compares the sum of gross amounts from unrounded unit nets with the sum from nets rounded to
    ''' cantDecimales. Example: net 10.12345 at 21% gives 12.2493745 against 10.1235 * 1.21 =
    ''' 12.249435. The difference rounds to 0.0001, so a 0.0001 discount line is printed. Each line
    ''' counts its unit net cantidad times.
    ''' </summary>
    Private Sub AgregaRedondeo()
        Dim lstImpFiscal As New List(Of ImpFiscal)
        Dim sumaBruto As Decimal
        Dim sumaBrutoRedond As Decimal
        Dim stolerancia As String
        Dim diferencia As Decimal

        ' Reads lstLineasFactura again; in Farmacia the negatives were already folded by earlier
        ' calls during this print.
        For Each l In Me.lstLineasFactura
            lstImpFiscal.Add(New ImpFiscal With {.Importe = l.ImporteNeto, .Iva = l.iva, .Cantidad = l.cantidad})
        Next

        sumaBruto = lstImpFiscal.Sum(Function(l) l.Bruto * l.Cantidad)
        sumaBrutoRedond = lstImpFiscal.Sum(Function(l) l.BrutoRedond(Me.cantDecimales) * l.Cantidad)
        ' Tolerance comes from TOLERANCIA AJUSTE CONTABLE with default "0.02".
        stolerancia = parametro.GetValor("TOLERANCIA AJUSTE CONTABLE", "0.02", "Margen de tolerancia aceptada como diferencia en un asiento contable. Se registrará una ajuste por el valor.", ClsEnumerados.Acceso.Administrador, "SISTEMA")
        ' The absolute difference is rounded to cantDecimales, so anything under half a unit of
        ' that place becomes 0 and prints nothing.
        diferencia = Math.Round(Math.Abs(sumaBruto - sumaBrutoRedond), Me.cantDecimales)

        ' Adjusts only when the difference is positive and within tolerance: with 0.02, a 0.03
        ' difference prints no line. A non-numeric tolerance skips the adjustment.
        If IsNumeric(stolerancia) AndAlso diferencia > 0 AndAlso Convert.ToDouble(diferencia) <= stolerancia Then
            ' A rounded sum below the exact one is lifted by a surcharge; a rounded sum above it
            ' gets a discount.
            If sumaBruto > sumaBrutoRedond Then
                'Genero un recargo por la diferencia
                If Not oFiscal.Descto_Recargo_General("R", "ajuste redondeo", Me.N2String(diferencia, 0)) Then
                    oFiscal.Cancela_Documento()
                    Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                End If
            Else
                'Genero un descuento  por la diferencia
                If Not oFiscal.Descto_Recargo_General("D", "ajuste redondeo", Me.N2String(diferencia, 0)) Then
                    oFiscal.Cancela_Documento()
                    Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                End If
            End If
        End If

    End Sub

    Private Sub ImprimirCuerpoFactura()
        Dim lst_negativos As New List(Of factura_linea)
        For Each l In Me.lstLineasFactura()
            ' Positive groups print as items at ImporteNeto, with the quantity at
            ' cantDecimalesCant; groups at exactly zero are not printed at all.
            If l.v_PrecioBonificado > 0 Then
                If Not oFiscal.Imprimir_Item(DescripCut(l.descripcion), N2String(l.cantidad, Me.cantDecimalesCant), N2String(l.ImporteNeto), N2String(l.iva), "0", "P", "I", "", "", "") Then
                    oFiscal.Cancela_Documento()
                    Throw New Exception("Error al imprimir linea. " & l.descripcion)
                End If
            ElseIf l.v_PrecioBonificado < 0 Then
                'Debe imprimirlos luego de las líneas de productos
                Dim lineaNegativa As New factura_linea
                lineaNegativa.descripcion = l.descripcion
                lineaNegativa.cantidad = l.cantidad
                ' EPSON on non-A invoices takes the gross unit price; other cases take
                ' ImporteNeto. And evaluates both operands.
                If Me.ptovta.PtoVtaFiscal.marca = "EPSON" And _Factura.tipo <> "A" Then
                    lineaNegativa.precio = Math.Abs(l.v_PrecioBonificado)
                Else
                    lineaNegativa.precio = l.ImporteNeto
                End If
                lineaNegativa.iva = l.iva
                lineaNegativa.suntuario = l.suntuario

                lst_negativos.Add(lineaNegativa)
            End If
            ' LIF_ABORTA is checked after every group; this throw does not call Cancela_Documento.
            If oFiscal.LIF_ABORTA Then
                Throw New Exception("Se cancela la operación. Error en " & l.descripcion)
            End If


        Next

        ' One general discount per negative group, using the absolute stored unit amount; cantidad
        ' is not applied.
        For Each l As factura_linea In lst_negativos
            If Not oFiscal.Descto_Recargo_General("D", l.descripcion, N2String(Math.Abs(l.precio), 0)) Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al imprimir linea. " & l.descripcion)
            End If
        Next

        ' Any nonzero v_TotalSuntuarioNeto converts to True, so a suntuario amount of either sign
        ' adds the percepción line.
        If _Factura.v_TotalSuntuarioNeto Then


            'Cuando aplica el suntuario, la afectación del impuesto interno se registra como percepción
            'Ver Página 65 del Manual para Programadores 
            If Not oFiscal.Percepcion("G", "Suntuario", Me.N2String(_Factura.v_TotalSuntuarioNeto, 0), "21") Then 'G = IMPUESTOS INTERNOS , 21 = Suntuario
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al aplicar la percepcion. ")
            End If
        End If


    End Sub


    Private Sub ImprimirCuerpoRecibo()
        Dim lst_negativos As New List(Of recibo_linea)
        For Each l In Me.lstLineasRecibo()
            ' Each positive group prints as one unit at its subtotal with IVA "0"; zero and
            ' negative groups are deferred, so a zero subtotal prints as a zero discount.
            If l.vSubtotal > 0 Then
                If Not oFiscal.Imprimir_Item(l.descripcion, N2String(1), N2String(l.vSubtotal), "0", "0", "P", "I", "", "", "") Then
                    oFiscal.Cancela_Documento()
                    Throw New Exception("Error al imprimir linea. " & l.descripcion)
                End If
            Else
                'Debe imprimirlos luego de las líneas de productos
                Dim lineaNegativa As New recibo_linea
                lineaNegativa.descripcion = l.descripcion
                lineaNegativa.importe = l.vSubtotal

                lst_negativos.Add(lineaNegativa)
            End If
            If oFiscal.LIF_ABORTA Then
                Throw New Exception("Se cancela la operación. Error en " & l.descripcion)
            End If

        Next

        For Each l As recibo_linea In lst_negativos
            ' Deferred receipt discounts are printed after all items, with absolute amounts.
            If Not oFiscal.Descto_Recargo_General("D", l.descripcion, N2String(Math.Abs(l.importe), 0)) Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al imprimir linea. " & l.descripcion)
            End If
        Next
    End Sub

    Private Sub ImprimirCuerpoRemito()
        For Each l In Me.lstLineasRemito()
            ' Quantity and price use N2String with 0, which means cantDecimales, forced to 2 while
            ' a remito is set; barcode and origin depot fill extra item fields.
            If Not oFiscal.Imprimir_Item(l.descripcion, N2String(l.cantidad, 0), N2String(l.importe, 0), "0", "0", "P", "I", l.cod_bar, l.v_DepositoOrigenNombre, "") Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al imprimir linea. " & l.descripcion)
            End If
        Next
    End Sub

    Private Sub ImprimirFormaPago()
        ' Only sales and debit notes list payments here; credit notes list none, and receipts send
        ' theirs through Cierra_Documento in ImprimirPie.
        If _Factura IsNot Nothing AndAlso (_Factura.tipo_factura = "VENTA" Or _Factura.tipo_factura = "NOTA DE DEBITO") Then
            For Each p In Me.lstFormaPago
                ' Change groups are skipped, and totals are printed as absolute values.
                If Not p.vuelto Then
                    If Not oFiscal.Forma_Pago(p.descripcion, N2String(Math.Abs(p.total), 0), "A") Then
                        oFiscal.Cancela_Documento()
                        Throw New Exception("Error al imprimir pago. " & p.descripcion)
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub ImprimirPie()
        If Me.ptovta.Adicional.getAdicional("VENDEDOR").Length > 0 AndAlso Me.ptovta.Adicional.getAdicional("VENDEDOR") = "1" Then
            'PRIMER LINEA
            If Not oFiscal.Pie_Modifica(1, "Vend:" & UsuarioNombre, "F", "F") Then
                Throw New Exception("No se pudo agregar la primer linea del Pie. ")
            End If
        Else
            If Not oFiscal.Pie_Modifica(1, "", "T", "F") Then
                Throw New Exception("No se pudo agregar el Vendedor. ")
            End If
        End If

        'OBSERVACIONES CAMPO PERSONALIZADO Numero 1
        If Not oFiscal.Pie_Modifica(2, "", "T", "F") Then
            Throw New Exception("No se pudo agregar las observaciones. ")
        End If

        'OBSERVACIONES CAMPO PERSONALIZADO
        If Me.ptovta.Adicional.getAdicional("OBSERVACIONES").Length > 0 AndAlso Me.ptovta.Adicional.getAdicional("OBSERVACIONES") = "1" Then
            'SEGUNDA LINEA
            If Not oFiscal.Pie_Modifica(2, Observaciones, "F", "F") Then
                Throw New Exception("No se pudo agregar la segunda linea del Pie. ")
            End If
        End If

        'OBSERVACIONES CAMPO PERSONALIZADO Numero 3
        If Me.ptovta.Adicional.getAdicional("PIE_DETALLE").Length > 0 Then
            If Not oFiscal.Pie_Modifica(3, Me.ptovta.Adicional.getAdicional("PIE_DETALLE"), "F", "F") Then
                Throw New Exception("No se pudo agregar la tercer linea del Pie. ")
            End If
        Else
            If Not oFiscal.Pie_Modifica(3, "", "T", "F") Then
                Throw New Exception("No se pudo agregar las observaciones. ")
            End If
        End If

        ' Only receipts close differently, sending up to six non-change payments as text lines.
        If _Factura IsNot Nothing Then
            If Not oFiscal.Cierra_Documento("", "", "", "", "", "", "", "", "") Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al cerrar documento. ")
            End If
        ElseIf _Recibo IsNot Nothing Then
            ' Six slots, 0 to 5, filled in order; unused ones stay Nothing.
            Dim Pagos(5) As String
            Dim i As Integer
            For Each p In Me.lstFormaPago
                If Not p.vuelto Then
                    ' {0:C2} formats the amount with the current culture's currency.
                    Pagos(i) = String.Format(p.descripcion & "  {0:C2}", Math.Abs(p.total))
                    i += 1
                End If
            Next
            If Not oFiscal.Cierra_Documento("", Pagos(0), Pagos(1), Pagos(2), Pagos(3), Pagos(4), Pagos(5)) Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al cerrar documento. ")
            End If
        Else
            If Not oFiscal.Cierra_Documento("", "", "", "", "", "", "", "", "") Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al cerrar documento. ")
            End If
        End If
    End Sub

    Public Sub CierraDocumento()
        ' Calls Cierra_IF before closing the current document; a close failure cancels and throws.
        oFiscal.Cierra_IF()

        If Not oFiscal.Cierra_Documento("", "", "", "", "", "", "", "", "") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error al cerrar documento. ")
        End If
    End Sub

    Public Sub testRecibo()
        ' Prints a fixed sample "RCX" receipt from hard-coded values without reading the current
        ' document or calling Inicializar.
        If Not oFiscal.Abre_Documento("RCX", , , , , , "Gómez, Martín", "", "Calle Falsa 123,BARRIO EJEMPLO", "CIUDAD EJEMPLO", "", "1", "3", "12345678", , , "X0011-00000007") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error en apertura.")
        End If

        If Not oFiscal.Imprimir_Item("Cuota" & " 1 / 1 de Factura 0011-00000136", "1.0000", "4936.0000", "21", "0", "P", "I", "AA", "BB", "CC") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error al imprimir linea. ")
        End If

        If Not oFiscal.Cierra_Documento("", "TRANSFERENCIA" & "  " & "$ 4.936, 00", "", "", "", "", "") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error al cerrar documento. ")
        End If
    End Sub

    Public Sub testRemitoFiscal()
        ' Same fixed sample as testRecibo but opened as "RM".
        If Not oFiscal.Abre_Documento("RM", , , , , , "Gómez, Martín", "", "Calle Falsa 123,BARRIO EJEMPLO", "CIUDAD EJEMPLO", "", "1", "3", "12345678", , , "X0011-00000007") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error en apertura.")
        End If

        If Not oFiscal.Imprimir_Item("Cuota" & " 1 / 1 de Factura 0011-00000136", "1.0000", "4936.0000", "21", "0", "P", "I", "AA", "BB", "CC") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error al imprimir linea. ")
        End If

        If Not oFiscal.Cierra_Documento("", "TRANSFERENCIA" & "  " & "$ 4.936, 00", "", "", "", "", "") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error al cerrar documento. ")
        End If
    End Sub

    Private Sub ImprimeDocNoFiscal()
        'Búsqueda de Solución Temporal para revisar Remitos (DNF)
        If Not oFiscal.Abre_DNF("REMITO", "T") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error en apertura DNF.")
        End If

        If Not oFiscal.Imprime_DNF("Prueba 1", "F") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error en apertura.")
        End If

        If Not oFiscal.Cierra_DNF() Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error en apertura.")
        End If
    End Sub

    ''' <summary>
    ''' Per-line helper for AgregaRedondeo: Bruto applies IVA to the exact net, BrutoRedond to the
    ''' net rounded to cantDec. Example: net 100.004 at 21% gives 121.00484 exact and, at 2
    ''' decimals, 100.00 * 1.21 = 121.00.
    ''' </summary>
    Public Class ImpFiscal
        Public Property Importe As Decimal
        Public Property Iva As Decimal
        Public Property Cantidad As Decimal

        Public ReadOnly Property Bruto As Decimal
            Get
                Return Importe * (1 + (Iva / 100))
            End Get
        End Property

        ''' <summary>
        ''' Declared Default, so an ImpFiscal indexed as item(4) reads BrutoRedond(4);
        ''' AgregaRedondeo calls it by name.
        ''' </summary>
        Default Public ReadOnly Property BrutoRedond(cantDec As Integer) As Decimal
            Get
                Return Math.Round(Importe, cantDec) * (1 + (Iva / 100))
            End Get
        End Property

        Public ReadOnly Property ImporteRedond(cantDec As Integer) As Decimal
            Get
                Return Math.Round(Importe, cantDec)
            End Get
        End Property
    End Class

End Class
