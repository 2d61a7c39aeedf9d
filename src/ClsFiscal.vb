' Produces fiscal documents for a point of sale in one of two ways: through the SPI_Fiscal printer
' driver, or through the ClsWsfev1 electronic-invoice client when the TIPO_FACTURA adicional
' starts with "E". Entry points such as FacturaFiscal, TicketNotaCredito, ReciboFiscal and
' RemitoFiscal store the document in _Factura, _Recibo or _Remito, and the header getters, line
' lists and payment lists all read whichever of these is set. ImprimirComprobante then opens the
' printer document, prints the body, payments and footer, and closes it. When a driver call in
' that sequence returns False, the document is usually cancelled and an exception is thrown.
' Initialization is tracked per point of sale so that a failed printer connection is retried at
' most once a minute, and ConsultarArca follows the same path to predict the next document number.
Imports modEntities
Imports SPI_FiscalLib
Imports modFunciones

''' <summary>
''' All public calls on one instance share the document fields and the driver objects. Two prints
''' running at the same time on one instance would therefore read each other's document.
''' </summary>
Public Class ClsFiscal
    ''' <summary>
    ''' Filled on the first read of oFiscal. Every printer call in this class goes through that
    ''' property, not through this field.
    ''' </summary>
    Private _oFiscal As SPI_Fiscal
    ''' <summary>
    ''' Filled on the first read of oFiscalElectronica. Its Errmensaje also carries error text from
    ''' ControlarSiTieneFiscal to ConsultarArca.
    ''' </summary>
    Private _oFiscalElectronica As ClsWsfev1
    ''' <summary>
    ''' Set by puedeImprimir and setFactura. During TicketNotaCredito it is replaced by a clone with
    ''' negated amounts.
    ''' </summary>
    Private _Factura As factura
    Private _Recibo As recibo
    Private _Remito As remito
    ''' <summary>
    ''' Holds the electronic client's error message just before Inicializar throws it.
    ''' </summary>
    Private _ErrorFiscal As String
    ''' <summary>
    ''' Plays the role of the driver's LIF_FISCALIZADA for electronic points of sale. It becomes
    ''' True after ClsWsfev1.Inicializar succeeds, and ConsultarArca clears it when the
    ''' last-authorized query reports an error.
    ''' </summary>
    Private _FeInicializada As Boolean
    ''' <summary>
    ''' Zero means the value has not yet been read from parametro (see cantDecimales).
    ''' </summary>
    Private _cantDecimales As Integer
    ''' <summary>
    ''' Zero means the value has not yet been read from parametro (see cantDecimalesCant).
    ''' </summary>
    Private _cantDecimalesCant As Integer
    ''' <summary>
    ''' Holds one entry per point of sale with the time of its last successful initialization.
    ''' ControlarSiTieneFiscal uses it to space out retries.
    ''' </summary>
    Private lstTieneImpFiscal As New List(Of tieneImpFiscal)

    ''' <summary>
    ''' A fechahora of Nothing means no time is stored, so the next check is free to initialize at
    ''' once.
    ''' </summary>
    Public Class tieneImpFiscal
        Public Property pto_vta_id As Integer
        Public Property fechahora As DateTime?
    End Class

    ''' <summary>
    ''' The lock belongs to the instance. It serializes ConsultarArca only among calls on this same
    ''' object, not across instances.
    ''' </summary>
    Private ReadOnly lockConsultaArca As New Object()

    ''' <summary>
    ''' Shared by all instances. It stays 0 until the first PrecalentarArca call swaps in 1, and
    ''' nothing in this class resets it.
    ''' </summary>
    Private Shared precalentadoArca As Integer = 0

    ''' <summary>
    ''' Holds a unit net amount with its VAT rate and quantity. AgregaRedondeo uses it to compare
    ''' invoice gross totals computed with and without first rounding the net.
    ''' </summary>
    Public Class ImpFiscal
        Public Property Importe As Decimal
        Public Property Iva As Decimal
        Public Property Cantidad As Decimal

        ReadOnly Property Bruto As Decimal
            Get
                ' Example: Importe 100 with Iva 21 gives 100 × 1.21 = 121.
                Return Importe * (1 + Iva / 100)
            End Get
        End Property

        ''' <summary>
        ''' Default indexed property, so l(2) means l.BrutoRedond(2). Only the net is rounded; the
        ''' product with the VAT factor keeps full precision. Math.Round rounds half to even here,
        ''' so 10.005 at 2 places becomes 10.00.
        ''' </summary>
        Default ReadOnly Property BrutoRedond(cantDec As Integer) As Decimal
            Get
                Return Math.Round(Importe, cantDec) * (1 + Iva / 100)
            End Get
        End Property

        ''' <summary>
        ''' Applies the same rounding as BrutoRedond but leaves out the VAT factor.
        ''' </summary>
        ReadOnly Property ImporteRedond(cantDec As Integer) As Decimal
            Get
                Return Math.Round(Importe, cantDec)
            End Get
        End Property
    End Class

    Public Property ErrorFiscal() As String
        Get
            Return _ErrorFiscal
        End Get
        Set(ByVal Value As String)
            _ErrorFiscal = Value
        End Set
    End Property

    ''' <summary>
    ''' After TicketNotaCredito this returns the negated clone, not the factura the caller passed
    ''' in.
    ''' </summary>
    ReadOnly Property getFactura() As factura
        Get
            Return _Factura
        End Get
    End Property

    ''' <summary>
    ''' Resolution order is factura, then recibo, then remito. ReciboFiscal, ReciboOficial and
    ''' RemitoFiscal clear the other two, so each resolves to the document it prints.
    ''' </summary>
    Private ReadOnly Property ptovta As pto_vta
        Get
            If _Factura IsNot Nothing Then
                Return _Factura.Pto_vta
            ElseIf _Recibo IsNot Nothing Then
                Return _Recibo.PtoVta
            ElseIf _Remito IsNot Nothing Then
                Return _Remito.PtoVta
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' The driver object is created on first use. The setter lets callers supply a driver instance
    ''' instead.
    ''' </summary>
    Property oFiscal() As SPI_Fiscal
        Get
            If _oFiscal Is Nothing Then
                _oFiscal = New SPI_Fiscal
            End If
            Return _oFiscal
        End Get
        Set(ByVal Value As SPI_Fiscal)
            _oFiscal = Value
        End Set
    End Property

    ''' <summary>
    ''' The electronic client is created on first use in the same way as oFiscal.
    ''' </summary>
    Property oFiscalElectronica() As ClsWsfev1
        Get
            If _oFiscalElectronica Is Nothing Then
                _oFiscalElectronica = New ClsWsfev1
            End If
            Return _oFiscalElectronica
        End Get
        Set(ByVal Value As ClsWsfev1)
            _oFiscalElectronica = Value
        End Set
    End Property

    Property FeInicializada() As Boolean
        Get
            Return _FeInicializada
        End Get
        Set(ByVal Value As Boolean)
            _FeInicializada = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so Me(PtoVtaFiscal) reads it. Electronic points of sale report
    ''' FeInicializada; all others ask the driver through LIF_FISCALIZADA. Any exception is replaced
    ''' by a fixed message about the printer libraries and the original is dropped. One example is a
    ''' failure while constructing the driver.
    ''' </summary>
    Default ReadOnly Property inicializada(ByVal PtoVtaFiscal As fiscal) As Boolean
        Get
            Try
                If PtoVtaFiscal.Pto_vta.v_FEWebService Then
                    Return FeInicializada
                Else
                    Return oFiscal.LIF_FISCALIZADA
                End If
            Catch ex As Exception
                Throw New Exception("Puede que no esten instaladas las librerias para impresoras fiscales")
            End Try
        End Get
    End Property

    Public Property FechaHoraFiscal As Date
        Get
            ' Reading the property calls Fecha_Hora with "T" and the application's current date
            ' and time; the driver's return value becomes the property value. The date and time
            ' are sent as culture-dependent ToString text.
            Return oFiscal.Fecha_Hora("T", _
                                      ClsMain.FechaHoy.Date.ToString, ClsMain.FechaHora.TimeOfDay.ToString)
        End Get
        Set(value As Date)
            ' Writing sends the given date and time to Fecha_Hora with "F". The value goes out as
            ' text, in the same way as the getter.
            oFiscal.Fecha_Hora("F", value.Date.ToString, value.TimeOfDay.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Returns the customer name line for the printer header, at most 39 characters. A
    ''' consumer-final factura that is not tipo A gets a placeholder instead of the name: "--" for
    ''' credit notes, and otherwise a run of spaces. The spaces trim to an empty string, so
    ''' RAZONSOCIAL_DEFECTO replaces them when it is configured, while "--" is never replaced.
    ''' </summary>
    ReadOnly Property getRazonSocial() As String
        Get
            Dim cRazon As String = ""
            If _Factura IsNot Nothing Then
                If (_Factura.vConsumidorFinal = True And Not _Factura.tipo = "A") Then
                    If _Factura.tipo_factura = "NOTA DE CREDITO" Then
                        cRazon = "--"
                    Else
                        cRazon = "                "
                    End If
                Else
                    cRazon = Entidad.AyN
                End If
            Else
                cRazon = Entidad.AyN
            End If
            'Si no cargaron nada en Razon Social entonces pongo el defecto si existe.
            If cRazon.Trim.Length = 0 And ptovta.Adicional.getAdicional("RAZONSOCIAL_DEFECTO").Length > 0 Then
                cRazon = ptovta.Adicional.getAdicional("RAZONSOCIAL_DEFECTO")
            End If
            'Cortamos si tiene mas de 39 caracteres
            If cRazon.Length > 39 Then
                Return cRazon.Substring(0, 39)
            Else
                Return cRazon
            End If


        End Get
    End Property

    ''' <summary>
    ''' Tipo A always sends the client's CUIT or DNI. Other consumer-final facturas send a
    ''' placeholder, and everyone else sends the entity's number. A result of "0" or empty is then
    ''' replaced by DNI_DEFECTO when that adicional is set; otherwise it is returned unchanged.
    ''' </summary>
    ReadOnly Property getDocumento() As String
        Get
            Dim cDocumento As String = ""
            If _Factura IsNot Nothing Then
                If _Factura.tipo = "A" Then
                    cDocumento = _Factura.Cliente.cuitOdni
                Else
                    If _Factura.vConsumidorFinal Then
                        ' Aunque estemos en B/S la empresa no quiere facturar a Consumidor Final pero indicando un DNI sino colocamos 0 (cero)
                        If _Factura.Pto_vta.v_FEWebService Then
                            ' On electronic points this reads DNI_DEFECTO through
                            ' Pto_vta.getAdicional. The fallback below reads it through
                            ' ptovta.Adicional instead.
                            cDocumento = _Factura.Pto_vta.getAdicional("DNI_DEFECTO")
                        Else
                            cDocumento = "0"
                        End If
                    Else
                        cDocumento = Entidad.cuitOdni
                    End If
                End If
            Else
                cDocumento = Entidad.cuitOdni
            End If
            ' Catches both the printer placeholder "0" and an entity with no number.
            If cDocumento = "0" Or cDocumento.Length = 0 Then
                'Si no tiene Cuit/DNI, entonces pongo el defecto si existe.
                If ptovta.Adicional.getAdicional("DNI_DEFECTO").Length > 0 Then
                    cDocumento = ptovta.Adicional.getAdicional("DNI_DEFECTO")
                End If
            End If
            Return cDocumento
        End Get
    End Property

    ''' <summary>
    ''' Tipo A always uses the entity's address. Other tipos get it only when the client has an
    ''' address and is not consumer final; otherwise the result stays empty. With no factura loaded,
    ''' such as for a recibo or remito, the entity's address is used as is.
    ''' </summary>
    ReadOnly Property getDomicilio() As String
        Get
            Dim cDomicilio As String = ""
            If _Factura IsNot Nothing Then
                If Not ((_Factura.Cliente.domicilio.Trim.Length = 0 Or _Factura.vConsumidorFinal) And Not _Factura.tipo = "A") Then
                    cDomicilio = Entidad.domicilio.Trim 'Asignamos el domicilio de la entidad
                End If
            Else
                cDomicilio = Entidad.domicilio.Trim
            End If
            'Cortamos si tiene mas de 39 caracteres
            If cDomicilio.Length > 39 Then
                Return cDomicilio.Substring(0, 39)
            Else 'Sino chequeamos si está vacío y tiene el defaut
                ' A DOMICILIO_DEFECTO chosen here is returned as configured, without the
                ' 39-character cut applied above.
                If cDomicilio.Trim.Length = 0 AndAlso ptovta.Adicional.getAdicional("DOMICILIO_DEFECTO").Length > 0 Then
                    cDomicilio = ptovta.Adicional.getAdicional("DOMICILIO_DEFECTO")
                End If
                Return cDomicilio
            End If
        End Get
    End Property

    ReadOnly Property getLocProv() As String
        Get
            Dim cLocProv As String = ""
            If _Factura IsNot Nothing AndAlso (_Factura.vConsumidorFinal = True And Not _Factura.tipo = "A") Then
                ' A single space is returned rather than an empty string for consumer-final
                ' facturas that are not tipo A.
                Return " "
            Else
                ' The text is built as locality, comma, space, province, and the result is then
                ' cut to 39 characters.
                cLocProv = Entidad.vLocalidad + ", " + Entidad.Localidad.v_provincia
                'Cortamos si tiene mas de 39 caracteres
                If cLocProv.Length > 39 Then
                    Return cLocProv.Substring(0, 39)
                Else
                    Return cLocProv
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the IVA-condition code sent in the Abre_Documento header. Tipo A always gets "2" and
    ''' consumer-final facturas get "1". Otherwise the entity's IVA text is mapped through this
    ''' table, and text not listed falls back to "1".
    ''' </summary>
    ReadOnly Property getRFiscal() As String
        Get
            If _Factura IsNot Nothing AndAlso _Factura.tipo = "A" Then
                Return "2"
            ElseIf _Factura IsNot Nothing AndAlso _Factura.vConsumidorFinal Then
                Return "1"
            Else
                Select Case Entidad.iva
                    Case "CONSUMIDOR FINAL"
                        Return "1"
                    Case "RESPONSABLE INSCRIPTO"
                        Return "2"
                    Case "MONOTRIBUTISTA"
                        Return "6"
                    Case "EXTRANJERO"
                        Return "1"
                    Case "EXENTO"
                        Return "5"
                    Case "RESPONSABLE NO INSCRIPTO"
                        Return "3"
                    Case "SUJETO NO CATEGORIZADO"
                        Return "10"
                    Case Else
                        Return "1"
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the document-type code sent in the Abre_Documento header. Consumer-final facturas
    ''' always get "3" without checking the CUIL. For all other cases, a CUIL that passes
    ''' FuncUtiles.CuitValido overrides the table and gives "1", whatever tipo_documento says.
    ''' </summary>
    ReadOnly Property getTipoDoc() As String
        Get
            Dim cTipoDoc As String
            If _Factura IsNot Nothing AndAlso _Factura.vConsumidorFinal Then
                cTipoDoc = "3"
            Else
                Select Case Entidad.tipo_documento
                    Case "D.N.I."
                        cTipoDoc = "3"
                    Case "L.E"
                        cTipoDoc = "5"
                    Case "L.C"
                        cTipoDoc = "6"
                    Case "Pasaporte"
                        cTipoDoc = "7"
                    Case "Cédula Federal"
                        cTipoDoc = "8"
                    Case "Cédula Provincial"
                        cTipoDoc = "8"
                    Case Else
                        cTipoDoc = "3"
                End Select
                If FuncUtiles.CuitValido(Entidad.cuil) Then
                    cTipoDoc = "1"
                End If
            End If
            Return cTipoDoc
        End Get
    End Property

    ''' <summary>
    ''' Remitos have no payments, so this returns Nothing for them. The payment lists are built only
    ''' from paths where a factura or recibo is set.
    ''' </summary>
    Private ReadOnly Property lstPago() As List(Of pago)
        Get
            If _Factura IsNot Nothing Then
                Return _Factura.lst_Pago
            ElseIf _Recibo IsNot Nothing Then
                Return _Recibo.lst_Pago
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Feeds the "Vend:" footer line in ImprimirPie. The field read depends on which document is
    ''' loaded.
    ''' </summary>
    Private ReadOnly Property UsuarioNombre() As String
        Get
            If _Factura IsNot Nothing Then
                Return _Factura.UsuarioNombre
            ElseIf _Recibo IsNot Nothing Then
                Return _Recibo.vUsuarioNombre
            ElseIf _Remito IsNot Nothing Then
                Return _Remito.v_Usuario
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Feeds the second footer line in ImprimirPie when the OBSERVACIONES adicional is "1".
    ''' </summary>
    Private ReadOnly Property Observaciones() As String
        Get
            If _Factura IsNot Nothing Then
                Return _Factura.observacion
            ElseIf _Recibo IsNot Nothing Then
                Return _Recibo.observaciones
            ElseIf _Remito IsNot Nothing Then
                Return _Remito.observaciones
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Resolves the customer whose data fills the header getters. A remito that carries both an
    ''' origin and a destination branch id above zero uses the destination branch's entity; any
    ''' other remito uses EntidadDestino.
    ''' </summary>
    ReadOnly Property Entidad() As entidad
        Get
            If _Factura IsNot Nothing Then
                Return _Factura.Cliente.Entidad
            ElseIf _Recibo IsNot Nothing Then
                Return _Recibo.Cliente.Entidad
            ElseIf _Remito IsNot Nothing Then
                If _Remito.sucursal_origen_id > 0 And _Remito.sucursal_destino_id > 0 Then
                    Return _Remito.Sucursal_destino.Entidad
                Else
                    Return _Remito.EntidadDestino
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Takes an Object and assigns it to the factura field, so a value of another type only fails
    ''' at run time when the conversion is attempted.
    ''' </summary>
    WriteOnly Property setFactura() As Object
        Set(ByVal value As Object)
            _Factura = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing when the point of sale already reports itself initialized. An "E" TIPO_FACTURA
    ''' selects the electronic client, while a fiscal point of sale opens the printer with its
    ''' marca, modelo, port and baud rate. Any other configuration throws.
    ''' </summary>
    Private Sub Inicializar(ByVal PtoVtaFiscal As fiscal)
        If Not inicializada(PtoVtaFiscal) Then
            ' AndAlso makes sure Substring runs only on a non-empty adicional.
            If PtoVtaFiscal.Pto_vta.getAdicional("TIPO_FACTURA").Length > 0 AndAlso PtoVtaFiscal.Pto_vta.getAdicional("TIPO_FACTURA").Substring(0, 1) = "E" Then
                ' Verificar si hay certificado en la base de datos
                Dim strFile As String = ""
                ' The certificate is looked up in the database first. The file path is asked for
                ' only when the database returns Nothing.
                Dim certBytes() As Byte = oFiscalElectronica.ObtenerCertificadoBD(PtoVtaFiscal.Pto_vta)
                If (certBytes Is Nothing) Then
                    strFile = oFiscalElectronica.ObtenerRutaCertificado(PtoVtaFiscal.Pto_vta)
                End If
                ' Verificar si hay certificado en la base de datos
                If Not String.IsNullOrEmpty(strFile) OrElse (certBytes IsNot Nothing AndAlso certBytes.Length > 0) Then
                    ' The arguments are passed through exactly as written: the WSAA URL from the
                    ' client, the "wsfe" service name, the file path, four empty strings, "1" and
                    ' the certificate bytes.
                    If oFiscalElectronica.Inicializar(oFiscalElectronica.urlWsa, "wsfe", strFile,
                                                      "", "", "", "", "1", certBytes) = False Then
                        ErrorFiscal = oFiscalElectronica.Errmensaje
                        Throw New Exception(ErrorFiscal)
                    End If
                    ' Set only after a successful Inicializar, so inicializada turns True for
                    ' electronic points from here on.
                    FeInicializada = True
                Else
                    Throw New Exception("Falta configurar el CERTIFICADO en la empresa o punto de venta.")
                End If
            ElseIf PtoVtaFiscal.vEsFiscal Then
                Try
                    oFiscal.Inicializa(PtoVtaFiscal.marca, PtoVtaFiscal.modelo, PtoVtaFiscal.puerto, PtoVtaFiscal.baudios)
                Catch ex As Exception
                    ' The driver's own message is appended without a separator.
                    Throw New Exception("No se pudo establecer la comunicación con la Impresora Fiscal." & ex.Message)
                End Try
                ' Inicializa can return without throwing and still leave LIF_ABORTA set. That case
                ' is treated as a failed connection.
                If oFiscal.LIF_ABORTA Then
                    'Si no se logró comunicar con la Impresora Fiscal dejamos tiempo para que vuelva a intentar
                    setHoraInicializacion(PtoVtaFiscal.pto_vta_id, Nothing)
                    Throw New Exception("No se pudo establecer la comunicación con la Impresora Fiscal.")
                End If
            Else
                Throw New Exception("La configuracion del Punto de Venta es incorrecta o está incompleta.")
            End If
        End If
    End Sub

    'Este compotamiento es similar a lo que hace la Impresora Fiscal 210 operando Bienes muebles.
    Private Function CalcularImporte(ByVal F As factura, ByVal l As factura_linea) As Decimal
        Dim Importe As Decimal = 0
        If F.tipo = "A" Then
            Importe = l.v_PrecioBonificado / (1 + (l.iva) / 100)
        Else
            Importe = l.v_PrecioBonificado
        End If
        Return Math.Abs(Importe)
    End Function

    ' ------------------------------------------------------------------------------------------------
    ' -- cantDecimales
    ' -- Esta función se fija si la empresa utiliza 2 o 4 decimales para imprimir importes y precios en
    ' -- la impresora fiscal.
    ' -- Lo guarda en la variable _cantDecimales
    ' -- Reemplaza los 4 que habia harcodeados en el código.
    ' ------------------------------------------------------------------------------------------------
    ReadOnly Property cantDecimales As Integer
        Get
            ' Read once and cached; the parametro default is "4".
            If _cantDecimales = 0 Then
                _cantDecimales = CInt(parametro.GetValor("CANT_DECIMALES_FISCAL", "4", "Indica la cantidad de decimales que se utiliza en la impresion fiscal", ClsEnumerados.Acceso.Lectura, "SISTEMA"))
            End If
            'Si estamos emitiendo Remito tengo solo 2 decimales
            If Not _Remito Is Nothing Then _cantDecimales = 2
            Return _cantDecimales
        End Get
    End Property

    ' ------------------------------------------------------------------------------------------------
    ' -- cantDecimalesCant
    ' -- Esta función se fija si la empresa utiliza 2 o 4 decimales para imprimir las cantidades en
    ' -- la impresora fiscal.
    ' -- Lo guarda en la variable _cantDecimalesCant y lo retorna
    ' ------------------------------------------------------------------------------------------------
    ReadOnly Property cantDecimalesCant As Integer
        Get
            ' Read once and cached with a default of "4". Unlike cantDecimales, remitos do not
            ' change it.
            If _cantDecimalesCant = 0 Then
                _cantDecimalesCant = CInt(parametro.GetValor("CANT_CANT_DECIMALES_FISCAL", "4", "Indica la cantidad de decimales que se utiliza en el campo cantidad de la factura en la impresion fiscal", ClsEnumerados.Acceso.Lectura, "SISTEMA"))
            End If
            Return _cantDecimalesCant
        End Get
    End Property

    ''' <summary>
    ''' Rounds to cDecimales, or to cantDecimales when cDecimales is 0 or less, and always writes
    ''' four decimal places with a dot. Example: 12.3456 with 2 gives "12.3500". Callers pass 0 to
    ''' mean "use cantDecimales", not "no decimals".
    ''' </summary>
    Public Function N2String(ByVal Numero As Decimal, Optional cDecimales As Integer = 0) As String
        If cDecimales > 0 Then
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.0000}", Math.Round(Numero, cDecimales))
        Else
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.0000}", Math.Round(Numero, cantDecimales))
        End If
    End Function

    Public Function DescripCut(ByVal Descripcion As String) As String
        ' Example: with DESC_LIMITE "20", a 30-character description is cut to its first 20
        ' characters. A non-numeric DESC_LIMITE leaves descriptions unchanged. The comparison and
        ' the Substring length rely on implicit conversion of the adicional text to a number.
        If ptovta.Adicional.getAdicional("DESC_LIMITE").Length > 0 Then
            If IsNumeric(ptovta.Adicional.getAdicional("DESC_LIMITE")) Then
                If Descripcion.Length > ptovta.Adicional.getAdicional("DESC_LIMITE") Then
                    Return Descripcion.Substring(0, ptovta.Adicional.getAdicional("DESC_LIMITE"))
                Else
                    Return Descripcion
                End If
            Else
                Return Descripcion
            End If
        Else
            Return Descripcion
        End If
    End Function

    ''' <summary>
    ''' Reads the driver's counter without initializing it first.
    ''' </summary>
    Public Function getUltimoCierreZ() As Integer
        Return oFiscal.NIF_ULT_Z
    End Function

    Public Function getCantidadZEmitidos() As Integer
        Return oFiscal.NIF_TOT_Z
    End Function

    ''' <summary>
    ''' Electronic points ask the web service for the last authorized number. Printer points read a
    ''' driver counter chosen by tipo_factura and letter. Debit notes share the sales counters, and
    ''' for the marca tested here credit notes read the non-fiscal counter. Any other tipo_factura
    ''' returns 0.
    ''' </summary>
    Public Function getUltimoNroFactura(ByVal Factura As factura) As Integer
        Dim nUltimaFact As Integer = 0
        If Factura.Pto_vta.hasAdicional("TIPO_FACTURA", "E") Then
            nUltimaFact = oFiscalElectronica.UltimoAutorizado(Factura.Pto_vta, Factura.tipo_factura, Factura.tipo)
        ElseIf Factura.tipo_factura = "VENTA" Then
            If Factura.tipo = "A" Then
                nUltimaFact = oFiscal.NIF_ULT_DF_A
            Else
                nUltimaFact = oFiscal.NIF_ULT_DF_BC
            End If
        ElseIf Factura.tipo_factura = "NOTA DE CREDITO" Then
            If Factura.Pto_vta.PtoVtaFiscal.marca = "EPSON" Then
                nUltimaFact = oFiscal.NIF_ULT_DNF
            Else
                If Factura.tipo = "A" Then
                    nUltimaFact = oFiscal.NIF_ULT_NC_A
                Else
                    nUltimaFact = oFiscal.NIF_ULT_NC_BC
                End If
            End If
        ElseIf Factura.tipo_factura = "NOTA DE DEBITO" Then
            If Factura.tipo = "A" Then
                nUltimaFact = oFiscal.NIF_ULT_DF_A
            Else
                nUltimaFact = oFiscal.NIF_ULT_DF_BC
            End If
        End If
        Return nUltimaFact
    End Function

    Public Function getUltimoNroRemito(ByVal Remi As remito) As Integer
        ' Reads the driver's last-remito counter, whatever remito is passed in.
        Return oFiscal.NIF_ULT_REMITO
    End Function

    ' ESTA FUNCION ES SIEMPRE 1000. Nunca varia!!.
    Public Function getLimiteConsumidorFinal(ByVal PtoVtaFiscal As fiscal) As Single
        Return oFiscal.NIF_LIM_CFINAL
    End Function

    ' ------------------------------------------------------------------------------------------
    ' -- DESCONTINUADO: Resulta que se realizó un cambio en la configuracion de la impresora
    ' -- y el valor que devuelve este campo no se corresponde con el seteado.
    ' -- De modo que se reemplazó y ahora se utiliza el Valor de Pto_vta.vLimiteFiscalAdic
    ' ------------------------------------------------------------------------------------------
    <Obsolete("Usar Pto_vta.vLimiteFiscalAdic. (Lucía 2017-12-13) Decidimos utilizar un adicional en pto_vta para tener el límite, pues a veces no está bien configurado en la impresora.")>
    Public Function getLimiteTicketFiscal(ByVal PtoVtaFiscal As fiscal) As Single
        Return oFiscal.NIF_LIM_TF
    End Function

    ''' <summary>
    ''' Initializes, then asks the driver for a "Z" day close. A False result throws, so a normal
    ''' return is always True.
    ''' </summary>
    Public Function CierreZ(ByVal PtoVtaFiscal As fiscal) As Boolean
        Inicializar(PtoVtaFiscal)
        If Not oFiscal.Cierra_Jornada("Z", "S") Then
            Throw New Exception("Error al realizar el cierre Z.")
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same pattern as CierreZ but with an "X" report, which throws on failure and otherwise
    ''' returns True.
    ''' </summary>
    Public Function CierreX(ByVal PtoVtaFiscal As fiscal) As Boolean
        Inicializar(PtoVtaFiscal)
        If Not oFiscal.Cierra_Jornada("X", "S") Then
            Throw New Exception("Error al realizar el cierre X.")
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sends the number range and cTotal to the driver unchanged. Failure throws; otherwise the
    ''' result is True.
    ''' </summary>
    Public Function ReporteZCierreZ(ByVal PtoVtaFiscal As fiscal, ByVal NroDesde As Integer, ByVal NroHasta As Integer, ByVal cTotal As String) As Boolean
        Inicializar(PtoVtaFiscal)
        If Not oFiscal.Reporte_Z_Por_Numeros(NroDesde, NroHasta, cTotal) Then
            Throw New Exception("Error al imprimir el Cierre Z.")
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Cancels whatever document is open on the printer after making sure the printer is
    ''' initialized.
    ''' </summary>
    Public Function Cancela(ByVal PtoVtaFiscal As fiscal) As Boolean
        Inicializar(PtoVtaFiscal)
        If Not oFiscal.Cancela_Documento() Then
            Throw New Exception("Error al Cancelar Documento.")
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' An index above Cabecera_Cantidad returns an empty string without calling Cabecera_Lee.
    ''' </summary>
    Public Function Cabecera_Lee(ByVal PtoVtaFiscal As fiscal, ByVal Indice As Integer) As String
        Inicializar(PtoVtaFiscal)
        If Indice <= oFiscal.Cabecera_Cantidad Then
            Return oFiscal.Cabecera_Lee(Indice)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing both for an unknown point of sale and for one whose time was cleared.
    ''' </summary>
    Private Function getHoraInicializacion(ptoVtaID As Integer) As DateTime?
        Dim reg = lstTieneImpFiscal.Find(Function(x) x.pto_vta_id = ptoVtaID)
        If reg IsNot Nothing Then
            Return reg.fechahora
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' An existing entry takes Valor, even when Valor is Nothing. A missing entry is added only for
    ''' a non-Nothing Valor, and it is stored with Now rather than with Valor.
    ''' </summary>
    Private Sub setHoraInicializacion(ptoVtaID As Integer, Valor As DateTime?)
        Dim reg = lstTieneImpFiscal.Find(Function(x) x.pto_vta_id = ptoVtaID)
        If Not reg Is Nothing Then
            reg.fechahora = Valor
        ElseIf Valor IsNot Nothing Then
            lstTieneImpFiscal.Add(New tieneImpFiscal With {.pto_vta_id = ptoVtaID, .fechahora = Now})
        End If
    End Sub

    ''' <summary>
    ''' Reports failure through the return value instead of exceptions. Any exception message goes
    ''' into oFiscalElectronica.Errmensaje, even for printer points, and ConsultarArca reads it from
    ''' there.
    ''' </summary>
    Public Function ControlarSiTieneFiscal(ByVal PtoVtaFiscal As fiscal) As Boolean
        Try
            ' Clears the previous message so a stale error is never read after a successful check.
            oFiscalElectronica.Errmensaje = Nothing
            If Not Me.inicializada(PtoVtaFiscal) Then
                ' Initialization is tried when no time is stored, or when at least one minute, by
                ' DateDiff's minute count, has passed since the stored time.
                If getHoraInicializacion(PtoVtaFiscal.pto_vta_id) Is Nothing OrElse DateDiff(DateInterval.Minute, getHoraInicializacion(PtoVtaFiscal.pto_vta_id).Value, Now) >= 1 Then
                    Inicializar(PtoVtaFiscal)
                    ' Runs only when Inicializar did not throw, so a failed attempt leaves no time
                    ' behind and the next call tries again at once.
                    setHoraInicializacion(PtoVtaFiscal.pto_vta_id, Now)
                End If
            End If
            ' Also returns True when initialization was skipped because the last attempt was less
            ' than a minute ago.
            Return True
        Catch ex As Exception
            oFiscalElectronica.Errmensaje = ex.Message
            Return False
        End Try
    End Function

    <Obsolete("Setear el adicional TIPO_FACTURA y utilizar FacturaFiscal.")>
    Public Function TicketFactura(ByVal Factura As factura) As String
        puedeImprimir(Factura)

        Dim TipoFactura As String = "TF"
        If Not ptovta.Adicional.getAdicional("TIPO_FACTURA").Length = 0 Then
            TipoFactura = ptovta.Adicional.getAdicional("TIPO_FACTURA")
        End If
        ImprimirComprobante(TipoFactura)
        If _Factura.tipo = "A" Then
            Return oFiscal.NIF_ULT_DF_A
        Else
            Return oFiscal.NIF_ULT_DF_BC
        End If
    End Function

    ''' <summary>
    ''' Prints with code "ND" and returns the sales counter for its letter, because debit notes
    ''' share that counter.
    ''' </summary>
    Public Function TicketNotaDebito(ByVal Factura As factura) As String
        puedeImprimir(Factura)
        ImprimirComprobante("ND")
        If _Factura.tipo = "A" Then
            Return oFiscal.NIF_ULT_DF_A
        Else
            Return oFiscal.NIF_ULT_DF_BC
        End If
    End Function

    ''' <summary>
    ''' The validations in puedeImprimir run on the original factura. Printing then uses a clone
    ''' whose line prices, bonuses, interest and payment amounts are negated, so the line lists and
    ''' the payment list see credit-note signs.
    ''' </summary>
    Public Function TicketNotaCredito(ByVal Factura As factura, ByVal Tipo As String, ByVal NroFactura As String) As String
        puedeImprimir(Factura)
        Dim fc As factura = Factura.Clone
        For Each l In fc.lst_FacturaLinea
            l.precio = l.precio * -1
            l.bonificacion = l.bonificacion * -1
            l.interes = l.interes * -1
        Next
        For Each p In fc.lst_Pago
            p.importe = p.importe * -1
        Next
        ' getDocumento still reads the original factura here, because _Factura is swapped to the
        ' clone only afterwards.
        If getDocumento.Trim.Length = 0 Then
            Throw New Exception("Falta el Documento o Cuit del cliente")
        End If
        ' With no referenced invoice number, the factura's own letter and an all-zero number are
        ' sent. Example: a tipo "B" credit note sends "B0000-00000000".
        If NroFactura.Trim.Length = 0 Then
            Tipo = Factura.tipo
            NroFactura = "0000-00000000"
        End If
        ' From this point every getter reads the negated clone, and getFactura keeps returning it
        ' after the call ends.
        _Factura = fc
        ImprimirComprobante("NC", Tipo & NroFactura)
        If _Factura.tipo = "A" Then
            Return oFiscal.NIF_ULT_NC_A
        Else
            Return oFiscal.NIF_ULT_NC_BC
        End If
    End Function

    ' ------------------------------------------------------------
    ' -- FacturaFiscal
    ' -- Función Dominante para emitir la factura en las
    ' -- impresoras fiscales sean electrónicas o no.
    ' ------------------------------------------------------------
    Public Function FacturaFiscal(ByVal Factura As factura) As String
        ' puedeImprimir both validates and sets _Factura, so it must run before anything reads
        ' ptovta.
        puedeImprimir(Factura)
        'Colocamos por defecto FC por si no se elige el tipo de comprobante.
        Dim TipoFactura As String = "FC"
        If Not ptovta.Adicional.getAdicional("TIPO_FACTURA").Length = 0 Then
            TipoFactura = ptovta.Adicional.getAdicional("TIPO_FACTURA")
        End If

        ' TipoFactura is never empty here because it defaults to "FC". On success the electronic
        ' path returns the nro_factura of the factura that puedeImprimir stored, and "" on
        ' failure.
        If TipoFactura.Substring(0, 1) = "E" Then
            If oFiscalElectronica.GenerarFacturaElectronica(TipoFactura, Factura, Me) Then Return _Factura.nro_factura Else Return ""
        Else
            ' Printer path: the document code is the TIPO_FACTURA adicional, or "FC" when it is
            ' not set.
            ImprimirComprobante(TipoFactura)
            If _Factura.tipo = "A" Then
                Return oFiscal.NIF_ULT_DF_A
            Else
                Return oFiscal.NIF_ULT_DF_BC
            End If
        End If
    End Function

    Public Function NotaDebitoFiscal(ByVal Factura As factura) As String
        ' Wraps TicketNotaDebito.
        Return TicketNotaDebito(Factura)
    End Function

    Public Function NotaCreditoFiscal(ByVal Factura As factura, ByVal Tipo As String, ByVal NroFactura As String) As String
        ' Wraps TicketNotaCredito.
        Return TicketNotaCredito(Factura, Tipo, NroFactura)
    End Function

    ''' <summary>
    ''' Clears the other two documents so every getter resolves to this recibo. The receipt number
    ''' is passed as NroRecibo.
    ''' </summary>
    Public Sub ReciboFiscal(ByVal Re As recibo)
        _Factura = Nothing
        _Remito = Nothing
        _Recibo = Re
        ImprimirComprobante("RC", "", Re.nro_recibo)
    End Sub

    ''' <summary>
    ''' Follows the same steps as ReciboFiscal but sends document code "RCX".
    ''' </summary>
    Public Sub ReciboOficial(ByVal Re As recibo)
        _Factura = Nothing
        _Remito = Nothing
        _Recibo = Re
        ImprimirComprobante("RCX", "", Re.nro_recibo)
    End Sub

    ''' <summary>
    ''' Clears the other documents and passes num_remito as the invoice reference, the receipt
    ''' number and the remito number. It then returns the driver's last-remito counter.
    ''' </summary>
    Public Function RemitoFiscal(ByVal R As remito) As String
        _Factura = Nothing
        _Recibo = Nothing
        _Remito = R
        ImprimirComprobante("RM", R.num_remito, R.num_remito, R.num_remito)
        Return oFiscal.NIF_ULT_REMITO
    End Function

    ''' <summary>
    ''' Leaves out lines whose subtotal is zero.
    ''' </summary>
    Public Function lstLineasFactura()
        Return lstLineasFactura(False)
    End Function

    ''' <summary>
    ''' Returns an untyped List of anonymous objects that callers read late-bound, so a renamed
    ''' field only fails at run time. In both branches, lines that share product, order, service,
    ''' description, price, promotion, bonus, interest, IVA, suntuario and IVA type are merged and
    ''' their quantities summed. The second branch sorts by vOrdenAdic before grouping, keys the
    ''' product by the stock item's producto_id, adds interest IVA into TotIvaPeso, exposes
    ''' factura_linea_id, and takes cant_bultos from the product.
    ''' </summary>
    Public Function lstLineasFactura(incluirLineasSubtotalCero As Boolean)
        ' The first branch is used only for the project value tested here. It first folds the
        ' global-discount service lines into one bonus, then groups and orders the result by
        ' bonified price, highest first.
        If ClsVariablesSesion.Instancia.cfg.proyecto = cfg_Configuracion.cfg_proyecto.SOLVANO Then
            'Todos los descuentos globales aplicados en otras versiones se van a retornar en una línea como
            'una bonificación por las líneas de productos para resumir el impacto en la impresión Fiscal
            'Primero calculo todos los descuentos que no se aplican a un servicio. 
            'Los servicios siempre tienen el importe en Cero, y le pongo como importe el descuento aplicado.
            'Para imprimir los totales de cada descuento se considera que si el servicio no aplica IVA los procesos anteriores asignan
            'un Negativo a las bonificaciones (que para los tratamientos posteriores infringe una regla de negocios que es deducir líneas con Neto
            'menor al Descuento). En la práctica puedo poner en positivo el importe del servicio Sin IVA o Suntuario, pues
            'las lineas de Servicios SIEMPRE deben tener Neto Negativo.
            If _Factura.tipo_factura <> "NOTA DE CREDITO" Then
                ' Lines with servicio_id 1, a negative price and a non-zero subtotal count as
                ' global discounts.
                Dim DescuentosImpFiscal As List(Of factura_linea) = _Factura.lst_FacturaLinea.FindAll(Function(x) x.servicio_id = 1 And x.precio < 0 And x.v_Subtotal <> 0)
                If DescuentosImpFiscal.Count <> 0 Then
                    Dim cImporteTotalDescuentos As Decimal
                    'Borramos las lineas de servicio para no tener que sumarlas.
                    _Factura.lst_FacturaLinea.RemoveAll(Function(x) x.servicio_id = 1 And x.precio < 0)
                    'Crear una nueva línea por el total de descuentos
                    cImporteTotalDescuentos = Aggregate d In DescuentosImpFiscal Into Sum(d.precio)
                    ' The sum is negative, so the first line whose price is above it receives the
                    ' opposite as a positive bonus. Example: discounts of -10 and -20 sum to -30,
                    ' and the first line priced above -30 gets bonificacion 30.
                    _Factura.lst_FacturaLinea.Find(Function(x) x.precio > cImporteTotalDescuentos).bonificacion = cImporteTotalDescuentos * -1
                End If
            End If
            ' ImporteNeto is the unit net: the absolute value of the bonified price minus the
            ' per-unit IVA and suntuario (net of their bonuses), plus per-unit interest. Example:
            ' cantidad 2, v_PrecioBonificado 121, TotIvaPeso 42 and nothing else gives |121 − 21|
            ' = 100.
            Return (From fl In
                        (
                            From fl In _Factura.lst_FacturaLinea
                            Where incluirLineasSubtotalCero OrElse fl.v_Subtotal <> 0
                            Group By producto_id = fl.vProducto.id,
                                     fl.orden_id,
                                     fl.servicio_id,
                                     fl.descripcion,
                                     fl.precio,
                                     fl.promocion_linea_id,
                                     fl.bonificacion,
                                     fl.interes,
                                     fl.iva,
                                     fl.suntuario,
                                     fl.vTipoIvaAdic
                            Into Group, cantidad = Sum(fl.cantidad)
                        )
                    Select fl.cantidad,
                           fl.Group.First.descripcion,
                           fl.Group.First.vDescripcionConfigurada,
                           magnitud = If(fl.Group.First.producto_stk_id > 0, fl.Group.First.Producto_stk.Producto.magnitud,
                               If(fl.Group.First.producto_id > 0, fl.Group.First.Producto.magnitud, "")),
                           fl.vTipoIvaAdic,
                           fl.Group.First.v_PrecioBonificado,
                           bonificacion = (Aggregate z In fl.Group Into Sum(z.bonificacion)),
                           interes = (Aggregate z In fl.Group Into Sum(z.interes)),
                           v_Subtotal = (Aggregate z In fl.Group Into Sum(z.v_Subtotal)),
                           vSubtotalSinIva = (Aggregate z In fl.Group Into Sum(z.vSubtotalSinIva)),
                           fl.Group.First.suntuario,
                           fl.Group.First.iva,
                           fl.Group.First.Producto_stk.producto_id,
                           fl.Group.First.producto_stk_id,
                           fl.Group.First.orden_id,
                           fl.Group.First.servicio_id,
                           fl.Group.First.promocion_linea_id,
                           fl.Group.First.vAdicPorcPromocion,
                           fl.Group.First.v_CodigoBarra,
                           fl.Group.First.cod_bar,
                           fl.Group.First.v_montoIvaPeso,
                           fl.Group.First.v_montoSuntuarioPeso,
                           fl.Group.First.v_iva_bonificacion,
                           fl.Group.First.v_suntuario_bonificacion,
                           TotIvaPeso = fl.Group.Sum(Function(x) x.v_montoIvaPeso),
                           TotSuntuarioPeso = fl.Group.Sum(Function(x) x.v_montoSuntuarioPeso),
                           TotIvaBonif = fl.Group.Sum(Function(x) x.v_iva_bonificacion),
                           TotIvaInteres = fl.Group.Sum(Function(x) x.vMontoIvaInteresPeso),
                           TotSuntuarioBonif = fl.Group.Sum(Function(x) x.v_suntuario_bonificacion),
                           fl.Group.First.precio,
                           fl.Group.First.v_PrecioSinIva,
                           v_InteresSinIva = fl.Group.Sum(Function(x) x.v_InteresSinIva),
                           cant_bultos = fl.Group.Sum(Function(x) x.cantidad)
                    Select bonificacion,
                           interes,
                           cantidad,
                           descripcion,
                           iva,
                           suntuario,
                           v_CodigoBarra,
                           cod_bar,
                           v_iva_bonificacion,
                           v_montoIvaPeso,
                           v_montoSuntuarioPeso,
                           v_PrecioBonificado,
                           v_Subtotal,
                           vSubtotalSinIva,
                           v_suntuario_bonificacion,
                           ImporteNeto = Math.Abs(v_PrecioBonificado - (TotIvaPeso - TotIvaBonif) / cantidad - (TotSuntuarioPeso - TotSuntuarioBonif) / cantidad) + interes / cantidad,
                           montoSuntuario = v_montoSuntuarioPeso - v_suntuario_bonificacion,
                           servicio_id,
                           magnitud,
                           vTipoIvaAdic,
                           TotIvaPeso,
                           TotSuntuarioPeso,
                           TotSuntuarioBonif,
                           TotIvaBonif,
                           TotIvaInteres,
                           precio,
                           v_PrecioSinIva,
                           v_InteresSinIva,
                           producto_id,
                           cant_bultos,
                           promocion_linea_id,
                           vAdicPorcPromocion
                    Order By v_PrecioBonificado Descending).ToList
        Else
            'Si es otra configuración
            Return (From fl In
                        (
                            From fl In _Factura.lst_FacturaLinea.OrderBy(Function(x) x.vOrdenAdic).ToList
                            Where incluirLineasSubtotalCero OrElse fl.v_Subtotal <> 0
                            Group By producto_id = fl.Producto_stk.producto_id,
                                     fl.orden_id,
                                     fl.servicio_id,
                                     fl.descripcion,
                                     fl.precio,
                                     fl.promocion_linea_id,
                                     fl.bonificacion,
                                     fl.interes,
                                     fl.iva,
                                     fl.suntuario,
                                     fl.vTipoIvaAdic
                            Into Group, cantidad = Sum(fl.cantidad)
                        )
                    Select fl.cantidad,
                           fl.Group.First.descripcion,
                           fl.Group.First.vDescripcionConfigurada,
                           magnitud = If(fl.Group.First.producto_stk_id > 0, fl.Group.First.Producto_stk.Producto.magnitud,
                               If(fl.Group.First.producto_id > 0, fl.Group.First.Producto.magnitud, "")),
                           fl.vTipoIvaAdic,
                           fl.Group.First.v_PrecioBonificado,
                           bonificacion = (Aggregate z In fl.Group Into Sum(z.bonificacion)),
                           interes = (Aggregate z In fl.Group Into Sum(z.interes)),
                           v_Subtotal = (Aggregate z In fl.Group Into Sum(z.v_Subtotal)),
                           vSubtotalSinIva = (Aggregate z In fl.Group Into Sum(z.vSubtotalSinIva)),
                           fl.Group.First.vAdicPorcPromocion,
                           fl.Group.First.suntuario,
                           fl.Group.First.iva,
                           fl.Group.First.Producto_stk.producto_id,
                           fl.Group.First.producto_stk_id,
                           fl.Group.First.orden_id,
                           fl.Group.First.servicio_id,
                           fl.Group.First.promocion_linea_id,
                           fl.Group.First.v_CodigoBarra,
                           fl.Group.First.cod_bar,
                           TotIvaPeso = fl.Group.Sum(Function(x) x.v_montoIvaPeso + x.vMontoIvaInteresPeso),
                           TotSuntuarioPeso = fl.Group.Sum(Function(x) x.v_montoSuntuarioPeso),
                           TotIvaBonif = fl.Group.Sum(Function(x) x.v_iva_bonificacion),
                           TotIvaInteres = fl.Group.Sum(Function(x) x.vMontoIvaInteresPeso),
                           TotSuntuarioBonif = fl.Group.Sum(Function(x) x.v_suntuario_bonificacion),
                           factura_linea_id = fl.Group.First.id,
                           fl.Group.First.v_PrecioSinIva,
                           v_InteresSinIva = fl.Group.Sum(Function(x) x.v_InteresSinIva),
                           fl.Group.First.precio,
                           cant_bultos = fl.Group.First.Producto.vCantBultos(fl.cantidad)
                    Select servicio_id,
                           bonificacion,
                           interes,
                           cantidad,
                           descripcion,
                           vDescripcionConfigurada,
                           iva,
                           suntuario,
                           v_CodigoBarra,
                           cod_bar,
                           TotIvaBonif,
                           TotIvaInteres,
                           TotIvaPeso,
                           TotSuntuarioPeso,
                           v_PrecioBonificado,
                           v_Subtotal,
                           vSubtotalSinIva,
                           TotSuntuarioBonif,
                           ImporteNeto = Math.Abs(v_PrecioBonificado - (TotIvaPeso - TotIvaBonif) / cantidad - (TotSuntuarioPeso - TotSuntuarioBonif) / cantidad) + interes / cantidad,
                           montoSuntuario = TotSuntuarioPeso - TotSuntuarioBonif,
                           factura_linea_id,
                           magnitud,
                           vTipoIvaAdic,
                           precio,
                           v_PrecioSinIva,
                           v_InteresSinIva,
                           producto_id,
                           cant_bultos,
                           promocion_linea_id,
                           vAdicPorcPromocion).ToList
        End If
    End Function

    Public Function lstLineasRecibo()
        ' Recibo lines with the same comprobante, cuota, vencimiento and description become one
        ' row whose subtotal is summed. The row's date is the economic aid's date when the line
        ' has one, and the due date otherwise.
        Return (From rl In _Recibo.lst_ReciboLinea
                Group By rl.comprobante, rl.cuota, rl.vencimiento, rl.descripcion Into Group
                Select l = Group.First,
                       vSubtotal = Group.Sum(Function(x) x.vSubtotal)
                Select l.id,
                       v_FacturaFecha = If(l.ayuda_economica_id > 0, l.AyudaEconomica.fecha, l.vencimiento),
                       l.descripcion,
                       l.comprobante,
                       l.cuota,
                       l.vencimiento,
                       vSubtotal).ToList
    End Function

    Public Function lstLineasRemito()
        ' Remito lines are grouped by product with their quantities summed. The unit price is the
        ' first stock item's sale price, not a value stored on the remito line.
        Return (From rl In _Remito.lst_RemitoLinea
                Group By rl.Producto_Stk.producto_id Into Group, cantidad = Sum(rl.cantidad)
                Select cantidad,
                       importe = Group.First.Producto_Stk.vPrecioVta,
                       descripcion = Group.First.v_Descripcion,
                       Group.First.cod_bar,
                       Group.First.v_DepositoOrigenNombre).ToList
    End Function

    ''' <summary>
    ''' A card payment is kept only if it does not point to another card payment and no other
    ''' payment points to it, so both sides of a linked pair are left out. Card payments are
    ''' described as card name plus " C:" and the cupon. Rows with the same description are summed,
    ''' and vuelto is taken from the first of them.
    ''' </summary>
    Public Function lstFormaPago()
        'Lista de Pagos con formas de pago diferente del tipo Anticipo.
        'Además si el pago es con tarjeta validamos que no se repita el mismo pago de la tarjeta en el otro pago_tarjeta
        'Esto lo hacemos porque tenemos la vinculación completa entre pagos y pagos_tarjeta.
        Return (From p In (From p In lstPago
                           Where p.Forma_pago.tipo <> "ANTICIPO" And p.PagoTarjeta.pago_tarjeta_id = 0 And
                               (If(p.PagoTarjeta.id > 0, lstPago.Find(Function(x) x.PagoTarjeta.pago_tarjeta_id = p.PagoTarjeta.id), Nothing) Is Nothing)
                          )
                Select descripcion = If(p.Forma_pago.tipo.ToUpper.Contains("TARJETA"), p.PagoTarjeta.v_TarjetaNombre & " C:" & p.PagoTarjeta.cupon, p.NombreFormaPago),
                       importe = p.v_total,
                       p.vuelto
                Group By descripcion Into Group, total = Sum(importe)
                Select descripcion, total, vuelto = Group.First.vuelto).ToList
    End Function

    ''' <summary>
    ''' Joins one "description symbol amount" entry per payment row with " | ". The amount uses N2
    ''' in the current culture, and " Cuotas: …" is appended for current-account payments.
    ''' </summary>
    ReadOnly Property vStrFormaPagoInfoCuotas(Optional ByVal Moneda As moneda = Nothing) As String
        Get
            Dim cSeparador As String = " | "
            Dim lstDescCuotas As New List(Of String)

            For Each p In lstFormaPagoInfoCuotas(Moneda)
                If Moneda IsNot Nothing Then
                    ' A given currency supplies the symbol for every row; the amounts were already
                    ' converted in lstFormaPagoInfoCuotas.
                    lstDescCuotas.Add(p.descripcion & " " & Moneda.v_Base_o_Moneda.simbolo & String.Format("{0:N2}", p.total) & IIf(Not String.IsNullOrWhiteSpace(p.pago_cuotas), " Cuotas: " & p.pago_cuotas, ""))
                Else
                    ' Without a currency, each row uses the symbol of its own forma de pago's
                    ' currency and keeps its peso amount.
                    lstDescCuotas.Add(p.descripcion & " " & CType(p.Forma_pago, forma_pago).Moneda.v_Base_o_Moneda.simbolo & String.Format("{0:N2}", p.total) & IIf(Not String.IsNullOrWhiteSpace(p.pago_cuotas), " Cuotas: " & p.pago_cuotas, ""))
                End If
            Next
            Return String.Join(cSeparador, lstDescCuotas)
        End Get
    End Property

    ''' <summary>
    ''' Applies the same filtering and grouping as lstFormaPago, and adds the forma de pago plus an
    ''' instalment text for "CTA CTE" payments. Example: 3 cuotas over a total of 100 gives "3 de
    ''' 33.33".
    ''' </summary>
    Public Function lstFormaPagoInfoCuotas(Optional ByVal Moneda As moneda = Nothing)
        'Lista de Pagos con formas de pago diferente del tipo Anticipo.
        'Además si el pago es con tarjeta validamos que no se repita el mismo pago de la tarjeta en el otro pago_tarjeta
        'Esto lo hacemos porque tenemos la vinculación completa entre pagos y pagos_tarjeta.

        If (Moneda IsNot Nothing) Then
            ' Each payment is converted from pesos and rounded to 2 places before the group sum,
            ' so the total can differ from a converted grand total by the accumulated rounding.
            Return (From p In (From p In lstPago
                               Where p.Forma_pago.tipo <> "ANTICIPO" And p.PagoTarjeta.pago_tarjeta_id = 0 And
                                   (If(p.PagoTarjeta.id > 0, lstPago.Find(Function(x) x.PagoTarjeta.pago_tarjeta_id = p.PagoTarjeta.id), Nothing) Is Nothing)
                              )
                    Select descripcion = If(p.Forma_pago.tipo.ToUpper.Contains("TARJETA"), p.PagoTarjeta.v_TarjetaNombre & " C:" & p.PagoTarjeta.cupon, p.NombreFormaPago),
                           importe = Math.Round(Moneda.CotizarDePeso(p.v_total), 2),
                           p.vuelto,
                           forma_pago_tipo = p.Forma_pago.tipo.ToUpper(),
                           cuotas = If(p.Forma_pago.tipo.ToUpper.Contains("CTA CTE"), p.PagoCtaCte.cuotas, ""),
                           p.Forma_pago
                    Group By descripcion Into Group, total = Sum(importe)
                    Select descripcion,
                           total,
                           Group.First.vuelto,
                           pago_cuotas = If(Group.First.forma_pago_tipo.Contains("CTA CTE"), Group.First.cuotas & " de " & Math.Round(total / Group.First.cuotas, 2), ""),
                           Group.First.Forma_pago).ToList
        Else
            ' Without a currency, the peso totals are used unconverted.
            Return (From p In (From p In lstPago
                               Where p.Forma_pago.tipo <> "ANTICIPO" And p.PagoTarjeta.pago_tarjeta_id = 0 And
                                   (If(p.PagoTarjeta.id > 0, lstPago.Find(Function(x) x.PagoTarjeta.pago_tarjeta_id = p.PagoTarjeta.id), Nothing) Is Nothing)
                              )
                    Select descripcion = If(p.Forma_pago.tipo.ToUpper.Contains("TARJETA"), p.PagoTarjeta.v_TarjetaNombre & " C:" & p.PagoTarjeta.cupon, p.NombreFormaPago),
                           importe = p.v_total,
                           p.vuelto,
                           forma_pago_tipo = p.Forma_pago.tipo.ToUpper(),
                           cuotas = If(p.Forma_pago.tipo.ToUpper.Contains("CTA CTE"), p.PagoCtaCte.cuotas, ""),
                           p.Forma_pago
                    Group By descripcion Into Group, total = Sum(importe)
                    Select descripcion,
                           total,
                           Group.First.vuelto,
                           pago_cuotas = If(Group.First.forma_pago_tipo.Contains("CTA CTE"), Group.First.cuotas & " de " & Math.Round(total / Group.First.cuotas, 2), ""),
                           Group.First.Forma_pago).ToList
        End If


    End Function

    ''' <summary>
    ''' Besides validating, this sets _Factura, which every other step reads. The checks run only
    ''' for fiscal points of sale and conciliated facturas; otherwise nothing is validated.
    ''' </summary>
    Public Sub puedeImprimir(ByVal Factura As factura)
        _Factura = Factura
        If Factura.Pto_vta.vEsFiscal Then
            'Controlar que el descuento no supere al neto de la factura
            Dim neto As Decimal
            Dim totalDtoNeto As Decimal
            If Factura.conciliado Then
                ' Credit-note lines carry negated prices, so a negative bonified price counts as
                ' net and a positive one as discount; for other tipos it is the other way round. A
                ' line whose bonified price is zero counts toward the discount total.
                If _Factura.tipo_factura = "NOTA DE CREDITO" Then
                    For Each l In lstLineasFactura()
                        If l.v_PrecioBonificado < 0 Then
                            neto += Math.Round((l.cantidad * l.ImporteNeto), cantDecimales)
                        Else
                            totalDtoNeto += Math.Round((l.cantidad * l.ImporteNeto), cantDecimales)
                        End If
                    Next
                Else
                    For Each l In lstLineasFactura()
                        If l.v_PrecioBonificado > 0 Then
                            neto += Math.Round((l.cantidad * l.ImporteNeto), cantDecimales)
                        Else
                            totalDtoNeto += Math.Round((l.cantidad * l.ImporteNeto), cantDecimales)
                        End If
                    Next
                End If
                ' The suntuario adds to the net by its size; a credit note's is stored negative.
                neto += Math.Abs(_Factura.v_TotalSuntuarioNeto)
                ' The totals are compared at 2 decimals, and an equal value is rejected too.
                ' Example: neto 100.00 against discounts 100.00 throws.
                If Math.Round(totalDtoNeto, 2) >= Math.Round(neto, 2) Then
                    Throw New Exception("La impresora fiscal no admite descuentos con un neto superior al neto de la factura. Intente desde otro punto de venta." & vbNewLine & "Detalle: Total Descuento: " & Math.Round(totalDtoNeto, 2) & " Total Neto: " & Math.Round(neto, 2))
                End If
                'Si hay más de 6 formas de pago que son en efectivo o distintas tarjetas la impresora no la admite
                ' Porque los tickets que tengan muchas formas de pago distintas (en general tarjetas)
                ' producen un error al intentar imprimir. Podría evitarse si se unieran los pagos de una misma tarjeta, en diferentes cuotas
                ' pero eso hay que hacerlo.
                If lstFormaPago().count > 6 Then
                    ' The six-payment limit matches the six payment slots that ImprimirPie passes
                    ' when closing a recibo.
                    Throw New Exception("La impresora fiscal sólo admite un maximo de " & 6 & " formas de pago distintas.")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the printer document with the header built from the getters, then prints the body that
    ''' matches the code, then payments and the footer. The footer also closes the document.
    ''' </summary>
    Private Sub ImprimirComprobante(ByVal cTipoComprob As String, Optional ByVal TipoNroFactura As String = "", Optional ByVal NroRecibo As String = "", Optional ByVal NroRemito As String = "")
        If NroRemito = "" Then
            ' An empty remito number is sent as "..", the same filler used for the fixed argument
            ' that follows it.
            NroRemito = ".."
        End If
        ' CANT_COPIAS is used only when it is numeric; otherwise one copy is printed.
        Dim cantCopias As Integer = 1
        If Not ptovta.Adicional.getAdicional("CANT_COPIAS").Length = 0 Then
            If IsNumeric(ptovta.Adicional.getAdicional("CANT_COPIAS")) Then
                cantCopias = ptovta.Adicional.getAdicional("CANT_COPIAS")
            End If
        End If

        ' A factura of tipo "T" replaces the sale's document code with "TI"; its notes keep "NC" and "ND".
        If Not _Factura Is Nothing AndAlso _Factura.tipo = "T" AndAlso Not {"NC", "ND"}.Contains(cTipoComprob) Then 'Si es ticket factural tengo que cambiar el tipo del comprobante
            cTipoComprob = "TI"
        End If

        ' The literal codes are passed to the driver as they are. The document-specific values are
        ' the copies, the header getters and the three reference numbers.
        If Not oFiscal.Abre_Documento(cTipoComprob, "C", cantCopias.ToString, "A", "12", "C", getRazonSocial, "", getDomicilio,
                        getLocProv, "", getRFiscal, getTipoDoc, getDocumento, NroRemito, "..", NroRecibo,
                        TipoNroFactura) Then
            ' A failed open is cancelled before throwing, which is the same cleanup used after
            ' every failed body call.
            oFiscal.Cancela_Documento()
            Throw New Exception("Error en apertura.")
        Else
            'Agrego Observaciones Cabecera1
            If Not ptovta.Adicional.getAdicional("CABECERA_DETALLE").Length = 0 AndAlso Not oFiscal.Cabecera_Modifica(1, ptovta.Adicional.getAdicional("CABECERA_DETALLE"), "F", "F") Then
                oFiscal.Cancela_Documento()
                Throw New Exception("No se pudo agregar las observaciones.")
            End If
        End If

        ' Recibos and remitos get their own bodies. Every other code gets factura lines followed
        ' by the rounding adjustment, which must come after all items and discounts.
        If cTipoComprob = "RC" Or cTipoComprob = "RCX" Then
            ImprimirCuerpoRecibo()
        ElseIf cTipoComprob = "RM" Then
            ImprimirCuerpoRemito()
        Else
            ImprimirCuerpoFactura()
            AgregaRedondeo()
        End If

        ' Called for every document kind, but ImprimirFormaPago prints only for sale and
        ' debit-note facturas.
        ImprimirFormaPago()
        ImprimirPie()
    End Sub

    ''' <summary>
    ''' Compares the invoice gross computed from unrounded unit nets with the gross computed after
    ''' rounding each net to cantDecimales. A difference above zero and within the accounting
    ''' tolerance is printed as one general recharge or discount line.
    ''' </summary>
    Private Sub AgregaRedondeo()
        Dim ListadoConIva As New List(Of ImpFiscal)
        For Each fl In lstLineasFactura()
            Dim impLinea As New ImpFiscal
            impLinea.Importe = fl.ImporteNeto
            impLinea.Iva = fl.iva
            impLinea.Cantidad = fl.cantidad
            ListadoConIva.Add(impLinea)
        Next

        'Calculamos:
        '1) el Total de las líneas de la factura sin redondear el neto.
        '2) el Total de las líneas de la factura redondeando el neto.

        Dim nSumaBrutoTotFac As Decimal = Aggregate l In ListadoConIva Into Sum(l.Bruto * l.Cantidad)  '1)
        ' BrutoRedond rounds each unit net before adding VAT, and both sums count each line's
        ' quantity. Example with 2 decimals: two units with net 10.004 at 21% give a raw gross
        ' of 24.20968 but a rounded gross of 24.20.
        ' The difference rounds to 0.01 and is added as a recharge.
        Dim nSumaBrutoRedondTotFac = Aggregate l In ListadoConIva Into Sum(l.BrutoRedond(cantDecimales) * l.Cantidad) '2)
        ' The parametro default is "0.02" and is created with write access. Differences larger
        ' than this are never printed by the printer.
        Dim cToleranciaAju As String = parametro.GetValor("TOLERANCIA AJUSTE CONTABLE", "0.02", "Margen de tolerancia aceptada como diferencia en un asiento contable. Se registrará una ajuste por el valor.", ClsEnumerados.Acceso.Escritura, "SISTEMA")
        ' Rounding the difference to cantDecimales makes a tiny raw difference become zero, which
        ' prints nothing.
        Dim nAjuste As Decimal = Math.Round(Math.Abs(nSumaBrutoTotFac - nSumaBrutoRedondTotFac), cantDecimales)


        ' Example with the default tolerance: a difference of 0.01 prints a line, while 0.05
        ' prints none. A non-numeric tolerance disables the adjustment.
        If IsNumeric(cToleranciaAju) AndAlso nAjuste > 0 AndAlso nAjuste <= CDbl(cToleranciaAju) Then 'Validación para evitar ajustar con la impresora fiscal lo que debemos ajustar desde ADN.
            'Agrega línea de redondeo:                
            If nSumaBrutoTotFac > nSumaBrutoRedondTotFac Then
                ' When the raw gross is higher, the missing amount is added as a recharge ("R").
                If Not oFiscal.Descto_Recargo_General("R", "ajuste redondeo", N2String(nAjuste, 0)) Then
                    oFiscal.Cancela_Documento()
                    Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                End If
            ElseIf Not oFiscal.Descto_Recargo_General("D", "ajuste redondeo", N2String(nAjuste, 0)) Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints positive lines as items, then prints every negative line as a general discount after
    ''' all items, and finally the suntuario as a perception. Lines whose bonified price is zero
    ''' print nothing.
    ''' </summary>
    Private Sub ImprimirCuerpoFactura()
        'Imprimir lineas: Sin IVA.
        Dim lstLineasFinal As New List(Of factura_linea)
        For Each l In lstLineasFactura()
            If l.v_PrecioBonificado > 0 Then
                ' Amounts use the unit net; the quantity uses cantDecimalesCant.
                If Not oFiscal.Imprimir_Item(DescripCut(l.descripcion), N2String(l.cantidad, cantDecimalesCant), N2String(l.ImporteNeto, 0),
                                            N2String(l.iva, 0), "0", "P", "I", "", "", "") Then
                    oFiscal.Cancela_Documento()
                    Throw New Exception("Error al imprimir linea. " & l.descripcion)
                End If
            ElseIf l.v_PrecioBonificado < 0 Then
                ' Negative lines are only collected here and printed after the loop, so every
                ' discount follows all items.
                Dim lineaNegativa As New factura_linea
                lineaNegativa.descripcion = l.descripcion
                lineaNegativa.cantidad = l.cantidad
                'En B/C con EPSON toma los negativos en ABS
                If ptovta.PtoVtaFiscal.marca = "EPSON" And _Factura.tipo <> "A" Then
                    lineaNegativa.precio = Math.Abs(l.v_PrecioBonificado)
                Else
                    lineaNegativa.precio = l.ImporteNeto
                End If
                lineaNegativa.iva = l.iva
                lineaNegativa.suntuario = l.suntuario
                lstLineasFinal.Add(lineaNegativa)
            End If
            ' Checked after each line so a printer abort stops the loop at the line that failed.
            ' No cancel is sent here.
            If oFiscal.LIF_ABORTA Then
                Throw New Exception("Se cancela la operación. Error en " & l.descripcion)
            End If
        Next
        'Item descontados.
        For Each linea In lstLineasFinal
            ' The discount amount is always sent positive.
            If Not oFiscal.Descto_Recargo_General("D", linea.descripcion, N2String(Math.Abs(linea.precio), 0)) Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al imprimir linea. " & linea.descripcion)
            End If
        Next

        'Cargo suntuarios si hubieran.
        'ESTO FUNCIONA PARA LA SAMSUNG. Como la Argenox está desconectada no sé cómo hacer para tener una impresora del 2010 y probar con ella.
        'La solución sería que el driver pida los suntuarios. Como la ultima vez que el sistema Fiscal manejó suntuarios fue con la Epson del 2010.
        'Entonces, estamos en una especie de limbo.
        'El evento de apertura y el de linea deben permitir puntero de trabajo para agregar los suntuarios. La epinitia más actualizada
        'que pude conseguir no posee esta configuración.
        'Pensar en esto cuando compres una nueva impresora o cuando la Argenox dé señales de vida.
        If _Factura.v_TotalSuntuarioNeto <> 0 Then
            'No hace falta lo del Porcentaje (porque viene cero)
            'Si lo hago así, no exige el parámetro.
            If Not oFiscal.Percepcion("G", "Suntuario", N2String(_Factura.v_TotalSuntuarioNeto, 0), "21") Then
                ' The suntuario net is sent as the perception amount together with the literal
                ' "21" argument, and a failure cancels the document.
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al aplicar la percepcion. ")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each grouped recibo row is printed as one unit with IVA "0". Rows that are not positive are
    ''' collected and printed as discounts after all items.
    ''' </summary>
    Private Sub ImprimirCuerpoRecibo()
        Dim lstLineasFinal As New List(Of recibo_linea)
        For Each l In lstLineasRecibo()
            ' The test is strictly greater than zero, so a row with a zero subtotal becomes a
            ' discount of 0.
            If l.vSubtotal > 0 Then
                If Not oFiscal.Imprimir_Item(l.descripcion, N2String(1, 0), N2String(l.vSubtotal, 0), "0", "0", "P", "I", "", "", "") Then
                    oFiscal.Cancela_Documento()
                    Throw New Exception("Error al imprimir linea. " & l.descripcion)
                End If
            Else
                Dim lineaNegativa As New recibo_linea
                lineaNegativa.descripcion = l.descripcion
                lineaNegativa.importe = l.vSubtotal
                lstLineasFinal.Add(lineaNegativa)
            End If
            If oFiscal.LIF_ABORTA Then
                Throw New Exception("Se cancela la operación. Error en " & l.descripcion)
            End If
        Next
        'Reemplaza los negativos por positivo y los imputa como descontados.
        For Each linea In lstLineasFinal
            ' Negative subtotals are sent as positive discount amounts.
            If Not oFiscal.Descto_Recargo_General("D", linea.descripcion, N2String(Math.Abs(linea.importe), 0)) Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al imprimir linea. " & linea.descripcion)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Prints one item per product row, with quantity, sale price, barcode and origin depot name.
    ''' It has no discount handling and no abort check.
    ''' </summary>
    Private Sub ImprimirCuerpoRemito()
        For Each l In lstLineasRemito()
            If Not oFiscal.Imprimir_Item(l.descripcion, N2String(l.cantidad, 0), N2String(l.importe, 0), "0", "0", "P", "I", l.cod_bar, l.v_DepositoOrigenNombre, "") Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al imprimir linea. " & l.descripcion)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prints one payment line per lstFormaPago row for sale and debit-note facturas only. Credit
    ''' notes, recibos and remitos get no payment lines here; recibos pass theirs when the document
    ''' is closed.
    ''' </summary>
    Private Sub ImprimirFormaPago()
        'El total de la factura se puede utilizar siempre y cuando se haya impreso la factura con IVA (No se ha utilizado linea de servicios).
        'En otros casos debería ser el total de las formas de pago. Con la precision requerida en la impresora.
        If Not _Factura Is Nothing AndAlso (_Factura.tipo_factura = "VENTA" Or _Factura.tipo_factura = "NOTA DE DEBITO") Then
            'Ojo !!!! Los pagos con vueltos quedan pronto a ser obsoletos. El sistema
            'los resuelve como un pago nada más, y lo imputa a pago en efectivo.
            'Este modo de resolver el vuelto tiene un tilde en la impresora: Si generás un vuelto
            'pago en efectivo, y luego querés cancelar parcialmente una deuda la impresora
            'lo resuelve como un vuelto en lugar de pago.
            'Este limita al usuario a pagar efectivo solo el total de la deuda.
            'Descartamos el vuelto para evitar este inconveniente.
            'Otro tilde es que esto no es real si queremos registrar el pago de un cheque.
            'Cuando eso suceda, esto va a cambiar, con lo cual, si tuviéramos el vuelto en el pago
            'cheque me da más problema que lo poco que ayuda.

            For Each fp In lstFormaPago()
                ' Rows flagged as vuelto are skipped.
                If Not fp.vuelto Then
                    ' Amounts are sent positive, which also covers the negated payments of a
                    ' credit-note clone.
                    If Not oFiscal.Forma_Pago(fp.descripcion, N2String(Math.Abs(fp.total), 0), "A") Then
                        oFiscal.Cancela_Documento()
                        Throw New Exception("Error al imprimir pago. " & fp.descripcion)
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub ImprimirPie()
        ' Only the exact value "1" enables the vendor line.
        If Not ptovta.Adicional.getAdicional("VENDEDOR").Length = 0 AndAlso ptovta.Adicional.getAdicional("VENDEDOR") = "1" Then
            If Not oFiscal.Pie_Modifica(1, "Vend:" & UsuarioNombre, "F", "F") Then
                Throw New Exception("No se pudo agregar la primer linea del Pie. ")
            End If
        Else
            If Not oFiscal.Pie_Modifica(1, "", "T", "F") Then
                Throw New Exception("No se pudo agregar el Vendedor. ")
            End If
        End If
        If Not oFiscal.Pie_Modifica(2, "", "T", "F") Then
            Throw New Exception("No se pudo agregar las observaciones. ")
        End If

        If Not ptovta.Adicional.getAdicional("OBSERVACIONES").Length = 0 AndAlso ptovta.Adicional.getAdicional("OBSERVACIONES") = "1" Then
            If Not oFiscal.Pie_Modifica(2, Observaciones, "F", "F") Then
                Throw New Exception("No se pudo agregar la segunda linea del Pie. ")
            End If
        End If

        If Not ptovta.Adicional.getAdicional("PIE_DETALLE").Length = 0 Then
            If Not oFiscal.Pie_Modifica(3, ptovta.Adicional.getAdicional("PIE_DETALLE"), "F", "F") Then
                Throw New Exception("No se pudo agregar la tercer linea del Pie. ")
            End If
        Else
            If Not oFiscal.Pie_Modifica(3, "", "T", "F") Then
                Throw New Exception("No se pudo agregar las observaciones. ")
            End If
        End If

        ' Facturas, and remitos in the last branch, close with empty arguments. Recibos pass up to
        ' six payment texts.
        If Not _Factura Is Nothing Then
            If Not oFiscal.Cierra_Documento("", "", "", "", "", "", "", "", "") Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error al cerrar documento. ")
            End If
        ElseIf Not _Recibo Is Nothing Then
            ' Six slots filled in order with rows that are not vuelto; unused slots stay Nothing.
            Dim Pagos(5) As String
            Dim i As Integer
            For Each fp In lstFormaPago()
                If Not fp.vuelto Then
                    ' The amount uses the current culture's currency format with 2 decimals,
                    ' placed after the description and two spaces.
                    Pagos(i) = String.Format(fp.descripcion & "  {0:C2}", Math.Abs(fp.total))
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
        ' Calls Cierra_IF and then closes the open document. If the close fails, the document is
        ' cancelled and an exception is thrown.
        oFiscal.Cierra_IF()
        If Not oFiscal.Cierra_Documento("", "", "", "", "", "", "", "", "") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error al cerrar documento. ")
        End If
    End Sub

    ''' <summary>
    ''' Prints a fixed sample receipt from literal values, calling the driver directly without
    ''' ImprimirComprobante or any loaded document.
    ''' </summary>
    Public Sub testRecibo()
        If Not oFiscal.Abre_Documento("RCX", "", "", "", , , "Pérez, Juan", "",
                        "Calle Ejemplo 100,LOCALIDAD EJEMPLO", "PROVINCIA EJEMPLO", "", "1", "3", "20000000", , ,
                        "X0011-00000007") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error en apertura.")
        Else
        End If

        If Not oFiscal.Imprimir_Item("Cuota 1 / 1 de Factura 0011-00000136", "1.0000", "4936.0000", "21",
                                     "0", "P", "I", "AA", "BB", "CC") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error al imprimir linea. ")
        End If

        If Not oFiscal.Cierra_Documento("", "TRANSFERENCIA  $ 4.936, 00", "", "", "", "", "") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error al cerrar documento. ")
        End If
    End Sub

    ''' <summary>
    ''' Prints a fixed sample remito from literal values in the same direct way as testRecibo.
    ''' </summary>
    Public Sub testRemitoFiscal()

        If Not oFiscal.Abre_Documento("RM", "", "", "", , , "Pérez, Juan", "", "Calle Ejemplo 100,LOCALIDAD EJEMPLO", _
                    "PROVINCIA EJEMPLO", "", "1", "3", "20000000", , , "X0011-00000007") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error en apertura.")
        End If

        If Not oFiscal.Imprimir_Item("Cuota 1 / 1 de Factura 0011-00000136", "1.0000", "4936.0000", "21", _
                "0", "P", "I", "AA", "BB", "CC") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error al imprimir linea. ")
        End If

        If Not oFiscal.Cierra_Documento("", "TRANSFERENCIA  $ 4.936, 00", "", "", "", "", "") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error al cerrar documento. ")
        End If

    End Sub

    ''' <summary>
    ''' Opens a non-fiscal document, prints one literal line and closes it. A failure at any step
    ''' cancels the document and throws.
    ''' </summary>
    Private Sub ImprimeDocNoFiscal()
        If Not oFiscal.Abre_DNF("REMITO", "T") Then
            oFiscal.Cancela_Documento()
            Throw New Exception("Error en apertura DNF.")
        Else
            If Not oFiscal.Imprime_DNF("Prueba 1", "F") Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error en apertura.")
            End If
            If Not oFiscal.Cierra_DNF Then
                oFiscal.Cancela_Documento()
                Throw New Exception("Error en apertura.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Predicts the next document number for a point of sale and letter without issuing one. The
    ''' number is zero-padded to 8 digits in Res.Nro, Res.Ok is True on success, and Res.Msg holds
    ''' the reason on failure.
    ''' </summary>
    Public Function ConsultarArca(pv As pto_vta, fac As factura, tipo As String) As ResultadoArca
        Dim Res As New ResultadoArca

        ' Holding the lock across the whole check keeps two ConsultarArca calls on this instance
        ' from initializing or querying at the same time.
        SyncLock lockConsultaArca
            Try

                ' This marca has its own driver class, so a new instance of that class is created
                ' on every call and this class's state is not used.
                If pv.PtoVtaFiscal.marca = "EPSON_TICKET" Then
                    Dim eptk = New ClsFiscalEPSONTICKET(pv)
                    If Not eptk.ControlarSiTieneFiscal Then
                        Res.Msg = "No se pudo conectar con la impresora fiscal."
                        Return Res
                    End If
                    eptk.InicializarFinalizar(False) ' Simulamos pedir el último número para que lo inicialice sin imprimir.
                    ' Example: a last number of 41 gives "00000042".
                    Res.Nro = (eptk.BuscarUltimoNroGenerado(tipo, fac.tipo_factura) + 1).ToString.PadLeft(8, "0"c)
                Else
                    ' This reuses the one-minute retry rule; any failure message comes from
                    ' Errmensaje, where ControlarSiTieneFiscal stored it.
                    If Not ControlarSiTieneFiscal(pv.PtoVtaFiscal) Then
                        Res.Msg = oFiscalElectronica.Errmensaje
                        Return Res
                    End If

                    ' Asignamos el tipo de factura
                    fac.tipo = tipo
                    ' The caller's factura is changed: its tipo and Pto_vta stay set after the
                    ' call returns.
                    fac.Pto_vta = pv

                    ' For electronic points this query also fills ErrorUltimoAutorizado, which the
                    ' next test checks.
                    Dim ult As Integer = getUltimoNroFactura(fac)

                    If pv.hasAdicional("TIPO_FACTURA", "E") AndAlso Not String.IsNullOrEmpty(oFiscalElectronica.ErrorUltimoAutorizado) Then
                        ' Clearing FeInicializada and the stored time means the next
                        ' ControlarSiTieneFiscal re-initializes at once, with no one-minute
                        ' wait. The message is passed through without the "Arca respondió con
                        ' errores" prefix only when it is MENSAJE_ARCA_NO_DISPONIBLE.
                        FeInicializada = False
                        setHoraInicializacion(pv.PtoVtaFiscal.pto_vta_id, Nothing)
                        ' Si ARCA no responde se muestra el mensaje tal cual, sin "Arca respondió con errores".
                        ' El resto (errores SOAP/validación del usuario) sigue con el mensaje anterior.
                        If oFiscalElectronica.ErrorUltimoAutorizado = ArcaDisponibilidad.MENSAJE_ARCA_NO_DISPONIBLE Then
                            Res.Msg = oFiscalElectronica.ErrorUltimoAutorizado
                        Else
                            Res.Msg = "Arca respondió con errores: " & oFiscalElectronica.ErrorUltimoAutorizado
                        End If
                        Return Res
                    End If
                    ' Example: a last number of 41 gives "00000042".
                    Res.Nro = (ult + 1).ToString.PadLeft(8, "0"c)
                End If
                Res.Ok = True
            Catch ex As Exception
                ' Exceptions never leave the method. Electronic points get a message chosen by
                ' ArcaDisponibilidad.MensajeSegunCausa; others get the raw message.
                Res.Ok = False
                Res.Msg = If(pv.hasAdicional("TIPO_FACTURA", "E"),
                             ArcaDisponibilidad.MensajeSegunCausa(ex),
                             ex.Message)
            End Try
        End SyncLock

        Return Res
    End Function

    ' Pre-calienta la conexión a ARCA arrancando un FEDummy en background.
    ' Una vez por sesión (Interlocked) y siempre en un Task background, con un Timeout de 20 segundos.
    Public Shared Sub PrecalentarArca()
        ' Exchange returns the earlier value, so only the first caller in the process sees 0 and
        ' goes on; all later callers return at once.
        If System.Threading.Interlocked.Exchange(precalentadoArca, 1) = 1 Then Exit Sub
        ' The task is started and not awaited, so the caller never waits for the call and never
        ' sees its outcome.
        System.Threading.Tasks.Task.Run(Sub()
                                            Try
                                                Using ws As New wsfev1.Service()
                                                    ' The timeout is in milliseconds.
                                                    ws.Timeout = 20000
                                                    ' Exceptions from FEDummy are swallowed. Because the
                                                    ' flag stays 1, a failed attempt is not repeated.
                                                    ws.FEDummy()
                                                End Using
                                            Catch
                                                ' best-effort
                                            End Try
                                        End Sub)
    End Sub
End Class
