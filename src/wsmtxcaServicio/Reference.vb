Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace wsmtxcaServicio

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class DummyResponseType

        ''' <summary>
        ''' Each element here is Unqualified, so it is written and read by local name with no
        ''' namespace, even though the type itself sits in the service namespace. These strings stay
        ''' Nothing when the response leaves the element out, so check before use.
        ''' </summary>
        Private appserverField As String

        ''' <summary>
        ''' XmlSerializer fills this only through the authserver property setter, because it reads
        ''' and writes public properties, not private fields. The field name therefore has no effect
        ''' on the XML. It is, however, the name the Serializable attribute records in a binary
        ''' payload, so renaming it breaks binary round-trips while the wire format stays the same.
        ''' </summary>
        Private authserverField As String

        ''' <summary>
        ''' Like the other two server strings, this is free text with no parsing. Whatever the
        ''' element holds arrives here as is once XML entities are decoded, so an escaped ampersand
        ''' in the response reads back as a plain ampersand.
        ''' </summary>
        Private dbserverField As String

        ''' <summary>
        ''' No ElementName is given, so the element name is exactly the property name, appserver, in
        ''' lower case. XML names are case-sensitive. A response element spelled AppServer would not
        ''' match, and this property would stay Nothing without any error, because unknown elements
        ''' are skipped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property appserver() As String
            Get
                Return Me.appserverField
            End Get
            Set
                Me.appserverField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property authserver() As String
            Get
                Return Me.authserverField
            End Get
            Set
                Me.authserverField = value
            End Set
        End Property

        ''' <summary>
        ''' Properties are written in declaration order, so a serialized instance lists appserver,
        ''' authserver and dbserver in that sequence. Moving a property in this class moves its
        ''' element in the output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property dbserver() As String
            Get
                Return Me.dbserverField
            End Get
            Set
                Me.dbserverField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class ActividadVigenteType

        ''' <summary>
        ''' codigo and orden are Long with no Specified flag. An element missing from a response
        ''' therefore reads as 0, which cannot be told apart from a real 0.
        ''' </summary>
        Private codigoField As Long

        ''' <summary>
        ''' orden is stored exactly as received. Nothing in this type sorts or checks it, so
        ''' ordering a list of ActividadVigenteType by orden is left to the caller.
        ''' </summary>
        Private ordenField As Long

        Private descripcionField As String

        ''' <summary>
        ''' The element text is parsed with invariant rules that allow no group separators. A value
        ''' written as 1.000 or 1,000 cannot be read into a Long and makes deserialization throw
        ''' rather than round or default. An empty element throws the same way.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigo() As Long
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property orden() As Long
            Get
                Return Me.ordenField
            End Get
            Set
                Me.ordenField = value
            End Set
        End Property

        ''' <summary>
        ''' An element that is present but empty gives an empty String, while an absent one leaves
        ''' Nothing. String.IsNullOrEmpty covers both cases when the description is shown or
        ''' compared.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set
                Me.descripcionField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class PuntoVentaType

        ''' <summary>
        ''' fechaBaja is optional. When the response has no fechaBaja element it stays at
        ''' Date.MinValue and fechaBajaSpecified stays False, so test the flag before reading the
        ''' date.
        ''' </summary>
        Private numeroPuntoVentaField As Integer

        ''' <summary>
        ''' bloqueado is read by the member names of SiNoSimpleType. A response value that matches
        ''' no member makes XmlSerializer throw instead of returning a default.
        ''' </summary>
        Private bloqueadoField As SiNoSimpleType

        ''' <summary>
        ''' On a new instance this holds Date.MinValue. If fechaBajaSpecified were set True without
        ''' a date being assigned, the serializer would write Date.MinValue's calendar day as the
        ''' element text. The flag, not the value, decides whether the element appears.
        ''' </summary>
        Private fechaBajaField As Date

        ''' <summary>
        ''' Private Booleans start False, so a PuntoVentaType built in code reports no fechaBaja.
        ''' Code that copies one instance into another by hand must copy this flag along with the
        ''' date, or the copy drops the date the next time it is serialized.
        ''' </summary>
        Private fechaBajaFieldSpecified As Boolean

        ''' <summary>
        ''' Integer parsing of the element text accepts leading zeros, so 0005 reads as 5. It
        ''' accepts any whole number from -2,147,483,648 to 2,147,483,647. A value outside that
        ''' range, or one with a fraction, makes deserialization throw.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroPuntoVenta() As Integer
            Get
                Return Me.numeroPuntoVentaField
            End Get
            Set
                Me.numeroPuntoVentaField = value
            End Set
        End Property

        ''' <summary>
        ''' SiNoSimpleType.S has the underlying value 0. A PuntoVentaType created in code, or one
        ''' whose response has no bloqueado element, therefore reads bloqueado = S. Only the text N
        ''' yields SiNoSimpleType.N, whose value is 1.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property bloqueado() As SiNoSimpleType
            Get
                Return Me.bloqueadoField
            End Get
            Set
                Me.bloqueadoField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType "date" carries only the yyyy-MM-dd part. The time is dropped on write and is
        ''' midnight after reading.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property fechaBaja() As Date
            Get
                Return Me.fechaBajaField
            End Get
            Set
                Me.fechaBajaField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. On reading, the serializer sets it True
        ''' only when fechaBaja was present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fechaBajaSpecified() As Boolean
            Get
                Return Me.fechaBajaFieldSpecified
            End Get
            Set
                Me.fechaBajaFieldSpecified = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class CodigoDescripcionStringType

        ''' <summary>
        ''' codigo is a String here but a Short in CodigoDescripcionType. Only this form keeps
        ''' leading zeros: "01" stays "01", while the Short form reads it as 1.
        ''' </summary>
        Private codigoField As String

        ''' <summary>
        ''' When the response omits descripcion this stays Nothing. Joining it with &amp; gives an
        ''' empty piece, but calling a method on it, such as Trim, throws NullReferenceException.
        ''' </summary>
        Private descripcionField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set
                Me.descripcionField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class ConsultaComprobanteRequestType

        ''' <summary>
        ''' All three members are value types with no Specified flag, so they are always sent. A
        ''' numeroComprobante left unset goes out as 0 rather than being left out.
        ''' </summary>
        Private codigoTipoComprobanteField As Short

        ''' <summary>
        ''' The request names one voucher by three values. For example, type 1, sales point 5 and
        ''' number 123 go out as three sibling elements holding those digits. They are written in
        ''' the order codigoTipoComprobante, numeroPuntoVenta, numeroComprobante, which is the order
        ''' of the property declarations below.
        ''' </summary>
        Private numeroPuntoVentaField As Integer

        Private numeroComprobanteField As Long

        ''' <summary>
        ''' Short limits the type code to 32767. A caller holding an Integer must narrow it. Under
        ''' Visual Basic's default checked arithmetic, CShort(40000) throws OverflowException
        ''' instead of wrapping to a negative number.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoTipoComprobante() As Short
            Get
                Return Me.codigoTipoComprobanteField
            End Get
            Set
                Me.codigoTipoComprobanteField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroPuntoVenta() As Integer
            Get
                Return Me.numeroPuntoVentaField
            End Get
            Set
                Me.numeroPuntoVentaField = value
            End Set
        End Property

        ''' <summary>
        ''' Long accepts an Integer or Short voucher number by implicit widening, so callers can
        ''' assign either one without a cast.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroComprobante() As Long
            Get
                Return Me.numeroComprobanteField
            End Get
            Set
                Me.numeroComprobanteField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class ConsultaUltimoComprobanteAutorizadoRequestType

        ''' <summary>
        ''' Both members are always written. A request built without setting them still sends 0 for
        ''' each.
        ''' </summary>
        Private codigoTipoComprobanteField As Short

        ''' <summary>
        ''' This request holds only the type and sales point pair. It has no numeroComprobante
        ''' element, so it cannot point at a single voucher the way ConsultaComprobanteRequestType
        ''' does.
        ''' </summary>
        Private numeroPuntoVentaField As Integer

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoTipoComprobante() As Short
            Get
                Return Me.codigoTipoComprobanteField
            End Get
            Set
                Me.codigoTipoComprobanteField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroPuntoVenta() As Integer
            Get
                Return Me.numeroPuntoVentaField
            End Get
            Set
                Me.numeroPuntoVentaField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class ComprobanteCAEAResponseType

        ''' <summary>
        ''' No member has a Specified flag. An element missing from the response leaves 0 instead of
        ''' raising an error.
        ''' </summary>
        Private cAEAField As Long

        ''' <summary>
        ''' codigoTipoComprobante is Short in every type of this namespace that declares it. A value
        ''' read here can therefore be assigned straight into ComprobanteType,
        ''' ComprobanteAsociadoType or a request type with no conversion.
        ''' </summary>
        Private codigoTipoComprobanteField As Short

        ''' <summary>
        ''' numeroPuntoVenta is Integer in every type here that declares it, PuntoVentaType
        ''' included. A sales point number taken from any of these responses fits any of the request
        ''' types without a cast.
        ''' </summary>
        Private numeroPuntoVentaField As Integer

        ''' <summary>
        ''' numeroComprobante is Long in each type that declares it. Comparing a number read here
        ''' with one from ComprobanteCAEResponseType or ComprobanteType needs no conversion.
        ''' </summary>
        Private numeroComprobanteField As Long

        ''' <summary>
        ''' The XML element name comes from the property name, so it is the upper-case CAEA while
        ''' the backing field is cAEAField. Renaming the property renames the element on the wire.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property CAEA() As Long
            Get
                Return Me.cAEAField
            End Get
            Set
                Me.cAEAField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoTipoComprobante() As Short
            Get
                Return Me.codigoTipoComprobanteField
            End Get
            Set
                Me.codigoTipoComprobanteField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroPuntoVenta() As Integer
            Get
                Return Me.numeroPuntoVentaField
            End Get
            Set
                Me.numeroPuntoVentaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroComprobante() As Long
            Get
                Return Me.numeroComprobanteField
            End Get
            Set
                Me.numeroComprobanteField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class CodigoDescripcionType

        ''' <summary>
        ''' codigo is a Short, so it must fall in -32768..32767. A larger value in a response makes
        ''' deserialization throw.
        ''' </summary>
        Private codigoField As Short

        Private descripcionField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigo() As Short
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set
                Me.descripcionField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class SolicitudCAEAType

        ''' <summary>
        ''' periodo and orden are always serialized. Leaving either unset sends 0, not an empty
        ''' request.
        ''' </summary>
        Private periodoField As Integer

        ''' <summary>
        ''' orden is Short here but Long in ActividadVigenteType, and the two members share only a
        ''' name. Moving a value from that Long into this Short needs CShort, which throws
        ''' OverflowException for anything above 32767.
        ''' </summary>
        Private ordenField As Short

        ''' <summary>
        ''' periodo is stored and written exactly as the caller gives it. Nothing here checks its
        ''' digits or its range, so any Integer, including a negative one, becomes the element text.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property periodo() As Integer
            Get
                Return Me.periodoField
            End Get
            Set
                Me.periodoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property orden() As Short
            Get
                Return Me.ordenField
            End Get
            Set
                Me.ordenField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class ComprobanteCAEResponseType

        ''' <summary>
        ''' Every member is a value type with no Specified flag. An element missing from the
        ''' response leaves 0 or Date.MinValue and raises no error, so a zero CAE should not be
        ''' taken as a valid code.
        ''' </summary>
        Private cuitField As Long

        ''' <summary>
        ''' The codigoTipoComprobante, numeroPuntoVenta and numeroComprobante trio has the same
        ''' Short, Integer and Long widths as in ComprobanteType. A response can therefore be
        ''' matched to the voucher that was sent by comparing the three fields directly, with no
        ''' conversion.
        ''' </summary>
        Private codigoTipoComprobanteField As Short

        Private numeroPuntoVentaField As Integer

        Private numeroComprobanteField As Long

        ''' <summary>
        ''' Only the calendar day is kept. Compare fechaEmision against DateTime.Now.Date rather
        ''' than DateTime.Now, or the time of day will skew same-day checks.
        ''' </summary>
        Private fechaEmisionField As Date

        ''' <summary>
        ''' Long holds values above Integer's limit of 2,147,483,647. Narrowing CAE to Integer would
        ''' overflow on larger codes.
        ''' </summary>
        Private cAEField As Long

        ''' <summary>
        ''' Same date-only handling as fechaEmision. A code that expires on a given day reads back
        ''' as midnight at the start of that day.
        ''' </summary>
        Private fechaVencimientoCAEField As Date

        ''' <summary>
        ''' Long, because an 11-digit number such as 99999999999 is far above Integer's
        ''' 2,147,483,647. It has the same width as AuthRequestType.cuitRepresentada and
        ''' ComprobanteAsociadoType.cuit, so values move between them without a cast.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property cuit() As Long
            Get
                Return Me.cuitField
            End Get
            Set
                Me.cuitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoTipoComprobante() As Short
            Get
                Return Me.codigoTipoComprobanteField
            End Get
            Set
                Me.codigoTipoComprobanteField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroPuntoVenta() As Integer
            Get
                Return Me.numeroPuntoVentaField
            End Get
            Set
                Me.numeroPuntoVentaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroComprobante() As Long
            Get
                Return Me.numeroComprobanteField
            End Get
            Set
                Me.numeroComprobanteField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property fechaEmision() As Date
            Get
                Return Me.fechaEmisionField
            End Get
            Set
                Me.fechaEmisionField = value
            End Set
        End Property

        ''' <summary>
        ''' Like CAEA, the element name is the upper-case CAE taken from the property, not from the
        ''' field name.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property CAE() As Long
            Get
                Return Me.cAEField
            End Get
            Set
                Me.cAEField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property fechaVencimientoCAE() As Date
            Get
                Return Me.fechaVencimientoCAEField
            End Get
            Set
                Me.fechaVencimientoCAEField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class ActividadType

        ''' <summary>
        ''' codigo is always written, and as 0 if never assigned.
        ''' </summary>
        Private codigoField As Long

        ''' <summary>
        ''' This is the only member of ActividadType, written as a single codigo element. Its Long
        ''' width matches ActividadVigenteType.codigo, so a code from that response copies over
        ''' without a cast.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigo() As Long
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class CompradorType

        ''' <summary>
        ''' All three elements are always written, and in declaration order.
        ''' </summary>
        Private codigoTipoDocumentoField As Short

        ''' <summary>
        ''' codigoTipoDocumento and numeroDocumento have the same Short and Long widths as the
        ''' matching members of ComprobanteType. Here, though, neither has a Specified flag, so
        ''' neither can be left out of the buyer element.
        ''' </summary>
        Private numeroDocumentoField As Long

        ''' <summary>
        ''' Decimal keeps exact base-10 fractions. For example, 33.33 is written as 33.33 with the
        ''' invariant "." separator whatever the machine locale, with none of the binary drift a
        ''' Double could add.
        ''' </summary>
        Private porcentajeField As Decimal

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoTipoDocumento() As Short
            Get
                Return Me.codigoTipoDocumentoField
            End Get
            Set
                Me.codigoTipoDocumentoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroDocumento() As Long
            Get
                Return Me.numeroDocumentoField
            End Get
            Set
                Me.numeroDocumentoField = value
            End Set
        End Property

        ''' <summary>
        ''' A Decimal keeps its scale when written, because trailing zeros survive the conversion to
        ''' text. So 50D goes out as 50 and 50.00D as 50.00. The value is not rounded or limited to
        ''' any number of places here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property porcentaje() As Decimal
            Get
                Return Me.porcentajeField
            End Get
            Set
                Me.porcentajeField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class DatoAdicionalType

        ''' <summary>
        ''' t is always written, as 0 if unset. c1 to c6 are strings, so a Nothing value leaves that
        ''' element out and an empty string writes an empty element.
        ''' </summary>
        Private tField As Short

        ''' <summary>
        ''' Elements are written in the order t, then c1 to c6. A Nothing in one of them removes
        ''' only that element. The next element keeps its own name, so c3 is never read back as c2.
        ''' </summary>
        Private c1Field As String

        Private c2Field As String

        Private c3Field As String

        Private c4Field As String

        Private c5Field As String

        Private c6Field As String

        ''' <summary>
        ''' t is a Short, so response text outside -32768 to 32767 makes deserialization throw. When
        ''' writing, any Short goes out as plain decimal digits.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property t() As Short
            Get
                Return Me.tField
            End Get
            Set
                Me.tField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property c1() As String
            Get
                Return Me.c1Field
            End Get
            Set
                Me.c1Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property c2() As String
            Get
                Return Me.c2Field
            End Get
            Set
                Me.c2Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property c3() As String
            Get
                Return Me.c3Field
            End Get
            Set
                Me.c3Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property c4() As String
            Get
                Return Me.c4Field
            End Get
            Set
                Me.c4Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property c5() As String
            Get
                Return Me.c5Field
            End Get
            Set
                Me.c5Field = value
            End Set
        End Property

        ''' <summary>
        ''' Text is escaped on writing, so a value holding &lt; or &amp; is sent as an entity
        ''' reference and reads back unchanged. Characters XML does not allow at all, such as most
        ''' control characters below space, make the write throw instead.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property c6() As String
            Get
                Return Me.c6Field
            End Get
            Set
                Me.c6Field = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class SubtotalIVAType

        ''' <summary>
        ''' codigo and importe are always sent. A subtotal whose importe was never assigned goes out
        ''' as 0.
        ''' </summary>
        Private codigoField As Short

        ''' <summary>
        ''' No rounding happens here: 10.5D + 0.25D stays exactly 10.75. Whatever scale the caller
        ''' leaves on the Decimal is the scale that is sent.
        ''' </summary>
        Private importeField As Decimal

        ''' <summary>
        ''' Nothing in this type ties importe to codigo. The caller sets both, and a mismatch
        ''' between them is not detected here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigo() As Short
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set
                Me.importeField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class ItemType

        ''' <summary>
        ''' One invoice line. XmlSerializer writes elements in property declaration order, so moving
        ''' a property changes the sequence the service schema checks. unidadesMtx, cantidad,
        ''' precioUnitario, importeBonificacion and importeIVA are optional. Each is sent only while
        ''' its Specified flag is True.
        ''' </summary>
        Private unidadesMtxField As Integer

        ''' <summary>
        ''' This starts False, so a new item leaves out unidadesMtx even after a nonzero value has
        ''' been assigned.
        ''' </summary>
        Private unidadesMtxFieldSpecified As Boolean

        ''' <summary>
        ''' Unlike the optional numeric members, the string members codigoMtx, codigo and
        ''' descripcion have no Specified flags. Whether each one appears is governed by Nothing,
        ''' not by a Boolean.
        ''' </summary>
        Private codigoMtxField As String

        Private codigoField As String

        Private descripcionField As String

        ''' <summary>
        ''' Defaults to 0. Because sending depends only on cantidadSpecified, an item can either
        ''' send cantidad 0 explicitly, with the flag True, or send no quantity at all, with the
        ''' flag False.
        ''' </summary>
        Private cantidadField As Decimal

        Private cantidadFieldSpecified As Boolean

        Private codigoUnidadMedidaField As Short

        Private precioUnitarioField As Decimal

        Private precioUnitarioFieldSpecified As Boolean

        Private importeBonificacionField As Decimal

        Private importeBonificacionFieldSpecified As Boolean

        Private codigoCondicionIVAField As Short

        Private importeIVAField As Decimal

        Private importeIVAFieldSpecified As Boolean

        ''' <summary>
        ''' No member here computes importeItem. With cantidad 2 and precioUnitario 10.50,
        ''' importeItem stays 0 until the caller assigns 21.00. Any discount in importeBonificacion
        ''' is likewise not subtracted here.
        ''' </summary>
        Private importeItemField As Decimal

        ''' <summary>
        ''' Setting this does not set unidadesMtxSpecified. Both must be set, or the element is
        ''' silently dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property unidadesMtx() As Integer
            Get
                Return Me.unidadesMtxField
            End Get
            Set
                Me.unidadesMtxField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML. On reading, it becomes True only when the
        ''' element was present, which separates a received 0 from an absent element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property unidadesMtxSpecified() As Boolean
            Get
                Return Me.unidadesMtxFieldSpecified
            End Get
            Set
                Me.unidadesMtxFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' A Nothing string leaves this element out, and an empty string writes an empty element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoMtx() As String
            Get
                Return Me.codigoMtxField
            End Get
            Set
                Me.codigoMtxField = value
            End Set
        End Property

        ''' <summary>
        ''' Declared between codigoMtx and descripcion, so its element is always written between
        ''' theirs. Assigning the values in a different order in code does not change that.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set
                Me.descripcionField = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal is written with the invariant culture, so 2.5 becomes
        ''' &lt;cantidad&gt;2.5&lt;/cantidad&gt; on any locale. Whether it is sent at all depends
        ''' only on cantidadSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property cantidad() As Decimal
            Get
                Return Me.cantidadField
            End Get
            Set
                Me.cantidadField = value
            End Set
        End Property

        ''' <summary>
        ''' Must be True alongside cantidad. Otherwise the line goes out with no quantity element at
        ''' all.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cantidadSpecified() As Boolean
            Get
                Return Me.cantidadFieldSpecified
            End Get
            Set
                Me.cantidadFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' codigoUnidadMedida has no Specified flag and is always written, as 0 if never assigned.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoUnidadMedida() As Short
            Get
                Return Me.codigoUnidadMedidaField
            End Get
            Set
                Me.codigoUnidadMedidaField = value
            End Set
        End Property

        ''' <summary>
        ''' precioUnitario follows the same pattern: assigning it alone does not send it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property precioUnitario() As Decimal
            Get
                Return Me.precioUnitarioField
            End Get
            Set
                Me.precioUnitarioField = value
            End Set
        End Property

        ''' <summary>
        ''' False on a new item. After reading, it is True only when the item had a precioUnitario
        ''' element, in the same way as cantidadSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property precioUnitarioSpecified() As Boolean
            Get
                Return Me.precioUnitarioFieldSpecified
            End Get
            Set
                Me.precioUnitarioFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' A discount of 0 with importeBonificacionSpecified True is sent as an explicit 0. With
        ''' the flag False, no element is written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importeBonificacion() As Decimal
            Get
                Return Me.importeBonificacionField
            End Get
            Set
                Me.importeBonificacionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property importeBonificacionSpecified() As Boolean
            Get
                Return Me.importeBonificacionFieldSpecified
            End Get
            Set
                Me.importeBonificacionFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' codigoCondicionIVA has no Specified flag and is always sent, 0 by default.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoCondicionIVA() As Short
            Get
                Return Me.codigoCondicionIVAField
            End Get
            Set
                Me.codigoCondicionIVAField = value
            End Set
        End Property

        ''' <summary>
        ''' importeIVA is sent only when importeIVASpecified is True. Setting the amount alone has
        ''' no effect on the request.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importeIVA() As Decimal
            Get
                Return Me.importeIVAField
            End Get
            Set
                Me.importeIVAField = value
            End Set
        End Property

        ''' <summary>
        ''' Each Specified flag is independent. Setting importeIVASpecified does not switch on
        ''' precioUnitarioSpecified or any other flag, so an item that sends both a price and an IVA
        ''' amount needs both flags set True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property importeIVASpecified() As Boolean
            Get
                Return Me.importeIVAFieldSpecified
            End Get
            Set
                Me.importeIVAFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' importeItem is always written. Leaving it unset sends 0 rather than leaving the element
        ''' out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importeItem() As Decimal
            Get
                Return Me.importeItemField
            End Get
            Set
                Me.importeItemField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class OtroTributoType

        ''' <summary>
        ''' codigo, baseImponible and importe are always written, each as 0 if unset. descripcion is
        ''' left out when Nothing.
        ''' </summary>
        Private codigoField As Short

        Private descripcionField As String

        Private baseImponibleField As Decimal

        ''' <summary>
        ''' For example, with baseImponible 1000 and a tax amount the caller works out as 30, both
        ''' values must be assigned. 30D is written as 30 and 30.00D as 30.00, keeping the scale
        ''' given.
        ''' </summary>
        Private importeField As Decimal

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigo() As Short
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set
                Me.descripcionField = value
            End Set
        End Property

        ''' <summary>
        ''' baseImponible and importe are independent fields. Nothing here derives one from the
        ''' other, so each must be filled in by the caller.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property baseImponible() As Decimal
            Get
                Return Me.baseImponibleField
            End Get
            Set
                Me.baseImponibleField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set
                Me.importeField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class ComprobanteAsociadoType

        ''' <summary>
        ''' A reference to a linked voucher. The tipo, punto de venta and número trio is always
        ''' written, while cuit and fechaEmision are optional and sent only when their Specified
        ''' flags are True.
        ''' </summary>
        Private codigoTipoComprobanteField As Short

        ''' <summary>
        ''' Same Integer width as every other numeroPuntoVenta in this namespace. The sales point of
        ''' the linked voucher can be copied straight from a ComprobanteType or a response without
        ''' conversion.
        ''' </summary>
        Private numeroPuntoVentaField As Integer

        Private numeroComprobanteField As Long

        ''' <summary>
        ''' Holds 0 on a new instance. While cuitSpecified is False that 0 is never sent. After
        ''' reading, a False flag means the element was absent, so this 0 is not a received value.
        ''' </summary>
        Private cuitField As Long

        ''' <summary>
        ''' While this is False, cuit stays out of the request even if it holds a number.
        ''' </summary>
        Private cuitFieldSpecified As Boolean

        Private fechaEmisionField As Date

        Private fechaEmisionFieldSpecified As Boolean

        ''' <summary>
        ''' Declaration order puts the type, sales point and number first, then cuit, then
        ''' fechaEmision. The elements are written in that same order whenever the flags allow them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoTipoComprobante() As Short
            Get
                Return Me.codigoTipoComprobanteField
            End Get
            Set
                Me.codigoTipoComprobanteField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroPuntoVenta() As Integer
            Get
                Return Me.numeroPuntoVentaField
            End Get
            Set
                Me.numeroPuntoVentaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroComprobante() As Long
            Get
                Return Me.numeroComprobanteField
            End Get
            Set
                Me.numeroComprobanteField = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning cuit does not set cuitSpecified. Set both, or the value is silently dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property cuit() As Long
            Get
                Return Me.cuitField
            End Get
            Set
                Me.cuitField = value
            End Set
        End Property

        ''' <summary>
        ''' The serializer pairs this flag with cuit through the name pattern cuit plus Specified.
        ''' Renaming either property breaks the pairing, and cuit is then written on every request
        ''' whatever this flag holds.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cuitSpecified() As Boolean
            Get
                Return Me.cuitFieldSpecified
            End Get
            Set
                Me.cuitFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' DataType "date" writes only yyyy-MM-dd. A time of day on the Date is discarded, so two
        ''' values on the same day serialize the same.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property fechaEmision() As Date
            Get
                Return Me.fechaEmisionField
            End Get
            Set
                Me.fechaEmisionField = value
            End Set
        End Property

        ''' <summary>
        ''' Without this set True, fechaEmision is omitted. After reading, False means the element
        ''' was absent and fechaEmision holds Date.MinValue.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fechaEmisionSpecified() As Boolean
            Get
                Return Me.fechaEmisionFieldSpecified
            End Get
            Set
                Me.fechaEmisionFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class AuthRequestType
        
        ''' <summary>
        ''' The WSAA ticket's token and sign, and the CUIT the vouchers are issued for.
        ''' </summary>
        Private tokenField As String
        
        ''' <summary>
        ''' token and sign go into the request exactly as assigned, with no trimming or length
        ''' check. A Nothing value removes its element from the request altogether.
        ''' </summary>
        Private signField As String
        
        ''' <summary>
        ''' Long with no Specified flag, so an unset value is sent as 0 rather than being left out.
        ''' </summary>
        Private cuitRepresentadaField As Long
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                Me.tokenField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property sign() As String
            Get
                Return Me.signField
            End Get
            Set
                Me.signField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property cuitRepresentada() As Long
            Get
                Return Me.cuitRepresentadaField
            End Get
            Set
                Me.cuitRepresentadaField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class ComprobanteType
        
        ''' <summary>
        ''' One voucher, with the elements this library sends, in the order of the WSMTXCA schema.
        ''' Optional elements go out only while their Specified flag is True; dates carry only the day.
        ''' </summary>
        Private codigoTipoComprobanteField As Short
        
        Private numeroPuntoVentaField As Integer
        
        Private numeroComprobanteField As Long
        
        ''' <summary>
        ''' ComprobanteType has ten Specified flags, and each starts False on a new instance. A
        ''' voucher built in code therefore sends none of those optional elements until each flag is
        ''' set, even when the value beside it has been filled in.
        ''' </summary>
        Private fechaEmisionField As Date
        
        Private fechaEmisionFieldSpecified As Boolean
        
        Private codigoTipoDocumentoField As Short
        
        ''' <summary>
        ''' The document type and the document number have separate flags. Setting only
        ''' codigoTipoDocumentoSpecified sends the type without the number, and setting only
        ''' numeroDocumentoSpecified sends the number without the type.
        ''' </summary>
        Private codigoTipoDocumentoFieldSpecified As Boolean
        
        Private numeroDocumentoField As Long
        
        Private numeroDocumentoFieldSpecified As Boolean
        
        Private importeGravadoField As Decimal
        
        Private importeGravadoFieldSpecified As Boolean
        
        Private importeNoGravadoField As Decimal
        
        Private importeNoGravadoFieldSpecified As Boolean
        
        Private importeExentoField As Decimal
        
        Private importeExentoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Unlike the amounts declared around it, importeSubtotal has no Specified flag, so it is
        ''' always written, as 0 when unset.
        ''' </summary>
        Private importeSubtotalField As Decimal
        
        Private importeOtrosTributosField As Decimal
        
        Private importeOtrosTributosFieldSpecified As Boolean
        
        ''' <summary>
        ''' No property here adds amounts together. Assigning importeGravado 100 and importeExento
        ''' 20 leaves importeTotal at 0 until the caller sets it. It has no flag, so that 0 would be
        ''' sent.
        ''' </summary>
        Private importeTotalField As Decimal
        
        ''' <summary>
        ''' codigoMoneda has no flag: Nothing drops the element and an empty string writes an empty
        ''' one. The code is not checked against any list here.
        ''' </summary>
        Private codigoMonedaField As String
        
        ''' <summary>
        ''' Always written, so a rate never assigned goes out as 0. Like every Decimal here it is
        ''' formatted with the invariant culture, so 1.5 is written with a dot on any machine
        ''' locale.
        ''' </summary>
        Private cotizacionMonedaField As Decimal
        
        Private observacionesField As String
        
        ''' <summary>
        ''' Always written. The service and payment dates that follow have their own flags, and no
        ''' code here sets or clears them based on this value.
        ''' </summary>
        Private codigoConceptoField As Short
        
        Private fechaServicioDesdeField As Date
        
        ''' <summary>
        ''' This flag and the two date flags after it start False. The three dates are therefore
        ''' absent from a new voucher, even though each date field holds Date.MinValue.
        ''' </summary>
        Private fechaServicioDesdeFieldSpecified As Boolean
        
        Private fechaServicioHastaField As Date
        
        Private fechaServicioHastaFieldSpecified As Boolean
        
        Private fechaVencimientoPagoField As Date
        
        Private fechaVencimientoPagoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nothing on a new instance, which leaves the arrayOtrosTributos wrapper out of the XML
        ''' entirely. An empty array instead writes an empty wrapper with no otroTributo children.
        ''' </summary>
        Private arrayOtrosTributosField As OtroTributoType()
        
        ''' <summary>
        ''' The setter stores the caller's array reference, not a copy. Replacing an element of that
        ''' array after assignment changes what a later serialization sends.
        ''' </summary>
        Private arrayItemsField As ItemType()
        
        Private arraySubtotalesIVAField As SubtotalIVAType()
        
        ''' <summary>
        ''' codigoTipoComprobante is the first property, so its element opens the voucher. The three
        ''' arrays are declared last, so their wrappers close it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoTipoComprobante() As Short
            Get
                Return Me.codigoTipoComprobanteField
            End Get
            Set
                Me.codigoTipoComprobanteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroPuntoVenta() As Integer
            Get
                Return Me.numeroPuntoVentaField
            End Get
            Set
                Me.numeroPuntoVentaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroComprobante() As Long
            Get
                Return Me.numeroComprobanteField
            End Get
            Set
                Me.numeroComprobanteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property fechaEmision() As Date
            Get
                Return Me.fechaEmisionField
            End Get
            Set
                Me.fechaEmisionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fechaEmisionSpecified() As Boolean
            Get
                Return Me.fechaEmisionFieldSpecified
            End Get
            Set
                Me.fechaEmisionFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoTipoDocumento() As Short
            Get
                Return Me.codigoTipoDocumentoField
            End Get
            Set
                Me.codigoTipoDocumentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property codigoTipoDocumentoSpecified() As Boolean
            Get
                Return Me.codigoTipoDocumentoFieldSpecified
            End Get
            Set
                Me.codigoTipoDocumentoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numeroDocumento() As Long
            Get
                Return Me.numeroDocumentoField
            End Get
            Set
                Me.numeroDocumentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property numeroDocumentoSpecified() As Boolean
            Get
                Return Me.numeroDocumentoFieldSpecified
            End Get
            Set
                Me.numeroDocumentoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The flag pattern in practice: importeGravado = 100D with importeGravadoSpecified still
        ''' False writes no importeGravado element, and setting the flag True writes 100.
        ''' importeNoGravado, importeExento and importeOtrosTributos behave the same way.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importeGravado() As Decimal
            Get
                Return Me.importeGravadoField
            End Get
            Set
                Me.importeGravadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property importeGravadoSpecified() As Boolean
            Get
                Return Me.importeGravadoFieldSpecified
            End Get
            Set
                Me.importeGravadoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importeNoGravado() As Decimal
            Get
                Return Me.importeNoGravadoField
            End Get
            Set
                Me.importeNoGravadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property importeNoGravadoSpecified() As Boolean
            Get
                Return Me.importeNoGravadoFieldSpecified
            End Get
            Set
                Me.importeNoGravadoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importeExento() As Decimal
            Get
                Return Me.importeExentoField
            End Get
            Set
                Me.importeExentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property importeExentoSpecified() As Boolean
            Get
                Return Me.importeExentoFieldSpecified
            End Get
            Set
                Me.importeExentoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importeSubtotal() As Decimal
            Get
                Return Me.importeSubtotalField
            End Get
            Set
                Me.importeSubtotalField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This amount is not linked to arrayOtrosTributos. Filling the array does not set this
        ''' total or its flag, and setting the total does not require the array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importeOtrosTributos() As Decimal
            Get
                Return Me.importeOtrosTributosField
            End Get
            Set
                Me.importeOtrosTributosField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property importeOtrosTributosSpecified() As Boolean
            Get
                Return Me.importeOtrosTributosFieldSpecified
            End Get
            Set
                Me.importeOtrosTributosFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property importeTotal() As Decimal
            Get
                Return Me.importeTotalField
            End Get
            Set
                Me.importeTotalField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoMoneda() As String
            Get
                Return Me.codigoMonedaField
            End Get
            Set
                Me.codigoMonedaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property cotizacionMoneda() As Decimal
            Get
                Return Me.cotizacionMonedaField
            End Get
            Set
                Me.cotizacionMonedaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property observaciones() As String
            Get
                Return Me.observacionesField
            End Get
            Set
                Me.observacionesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property codigoConcepto() As Short
            Get
                Return Me.codigoConceptoField
            End Get
            Set
                Me.codigoConceptoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' fechaServicioDesde and fechaServicioHasta are written independently. Nothing here checks
        ''' that one is not after the other, or that both are set together.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property fechaServicioDesde() As Date
            Get
                Return Me.fechaServicioDesdeField
            End Get
            Set
                Me.fechaServicioDesdeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fechaServicioDesdeSpecified() As Boolean
            Get
                Return Me.fechaServicioDesdeFieldSpecified
            End Get
            Set
                Me.fechaServicioDesdeFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property fechaServicioHasta() As Date
            Get
                Return Me.fechaServicioHastaField
            End Get
            Set
                Me.fechaServicioHastaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fechaServicioHastaSpecified() As Boolean
            Get
                Return Me.fechaServicioHastaFieldSpecified
            End Get
            Set
                Me.fechaServicioHastaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property fechaVencimientoPago() As Date
            Get
                Return Me.fechaVencimientoPagoField
            End Get
            Set
                Me.fechaVencimientoPagoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fechaVencimientoPagoSpecified() As Boolean
            Get
                Return Me.fechaVencimientoPagoFieldSpecified
            End Get
            Set
                Me.fechaVencimientoPagoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlArray turns the property into a wrapper element named arrayOtrosTributos, and
        ''' XmlArrayItem names each child otroTributo. Two entries therefore serialize as one
        ''' wrapper holding two otroTributo elements. Each child carries OtroTributoType's own
        ''' codigo, descripcion, baseImponible and importe.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("otroTributo", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property arrayOtrosTributos() As OtroTributoType()
            Get
                Return Me.arrayOtrosTributosField
            End Get
            Set
                Me.arrayOtrosTributosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Children are named item. On reading, a wrapper present with no children yields a
        ''' zero-length array, while an absent wrapper leaves Nothing, so test for Nothing before
        ''' reading Length.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property arrayItems() As ItemType()
            Get
                Return Me.arrayItemsField
            End Get
            Set
                Me.arrayItemsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Declared last, so the subtotalIVA list closes the voucher element, after the items.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("subtotalIVA", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property arraySubtotalesIVA() As SubtotalIVAType()
            Get
                Return Me.arraySubtotalesIVAField
            End Get
            Set
                Me.arraySubtotalesIVAField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Only named by the CAEA operations, which this library does not call: no member is read,
    ''' so none is declared and the answer's children are skipped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Partial Public Class CAEAResponseType
    End Class
    
    ''' <summary>
    ''' A approved, O approved with observations, R rejected.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Public Enum ResultadoSimpleType
        ''' <summary>
        ''' No XmlEnum names are given, so each member is written and read by its own name: A as the
        ''' text A. The implicit values are A = 0, O = 1 and R = 2. A ResultadoSimpleType that was
        ''' never assigned holds A.
        ''' </summary>
        A
        
        ''' <summary>
        ''' Renaming a member changes the text read and written on the wire. Reordering members
        ''' changes only their numbers, which the XML never carries.
        ''' </summary>
        O
        
        ''' <summary>
        ''' Matching is case-sensitive. A lowercase r does not map to R and makes deserialization
        ''' throw.
        ''' </summary>
        R
    End Enum
    
    ''' <summary>
    ''' No Flags attribute, so a value is exactly one member, with the implicit values S = 0 and N =
    ''' 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Public Enum SiNoSimpleType
        ''' <summary>
        ''' S is what any SiNoSimpleType field holds before assignment. Nothing here converts S or N
        ''' to Boolean; callers compare against the members.
        ''' </summary>
        S
        
        N
    End Enum
    
    ''' <summary>
    ''' An event typed with this delegate hands its handler the raising object as sender and a
    ''' dummyCompletedEventArgs as e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub dummyCompletedEventHandler(ByVal sender As Object, ByVal e As dummyCompletedEventArgs)
    
    ''' <summary>
    ''' MTXCAService raises the *Completed events of its Async calls with these; this library
    ''' makes only the blocking calls and reads no result from them, so each keeps its constructor
    ''' alone.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class dummyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Friend limits construction to code in the same assembly, so outside code can receive
        ''' these arguments but cannot create them. The last three arguments go to
        ''' AsyncCompletedEventArgs, which exposes them as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error, Cancelled and UserState are all the outcome data this instance carries, so a
            ' handler checks e.Error and e.Cancelled first. UserState comes back as the object
            ' passed in, which lets a handler tell overlapping calls apart.
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    ''' <summary>
    ''' Each operation below gets a delegate and an EventArgs class that share the operation name as
    ''' a prefix, so the handler signature can be found from the event name alone.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub autorizarComprobanteCompletedEventHandler(ByVal sender As Object, ByVal e As autorizarComprobanteCompletedEventArgs)
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over this class's constructor instead of into
    ''' it. DesignerCategory code keeps the designer from opening the class as a component.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class autorizarComprobanteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub solicitarCAEACompletedEventHandler(ByVal sender As Object, ByVal e As solicitarCAEACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class solicitarCAEACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub informarComprobanteCAEACompletedEventHandler(ByVal sender As Object, ByVal e As informarComprobanteCAEACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class informarComprobanteCAEACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarUltimoComprobanteAutorizadoCompletedEventHandler(ByVal sender As Object, ByVal e As consultarUltimoComprobanteAutorizadoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarUltimoComprobanteAutorizadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarComprobanteCompletedEventHandler(ByVal sender As Object, ByVal e As consultarComprobanteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarComprobanteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    ''' <summary>
    ''' Visual Basic's relaxed delegate conversion lets one handler whose second parameter is
    ''' AsyncCompletedEventArgs be attached to any of these events. Such a handler sees only Error,
    ''' Cancelled and UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarTiposComprobanteCompletedEventHandler(ByVal sender As Object, ByVal e As consultarTiposComprobanteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarTiposDocumentoCompletedEventHandler(ByVal sender As Object, ByVal e As consultarTiposDocumentoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarAlicuotasIVACompletedEventHandler(ByVal sender As Object, ByVal e As consultarAlicuotasIVACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarCondicionesIVACompletedEventHandler(ByVal sender As Object, ByVal e As consultarCondicionesIVACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarMonedasCompletedEventHandler(ByVal sender As Object, ByVal e As consultarMonedasCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarCotizacionMonedaCompletedEventHandler(ByVal sender As Object, ByVal e As consultarCotizacionMonedaCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarUnidadesMedidaCompletedEventHandler(ByVal sender As Object, ByVal e As consultarUnidadesMedidaCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarTiposTributoCompletedEventHandler(ByVal sender As Object, ByVal e As consultarTiposTributoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarPuntosVentaCompletedEventHandler(ByVal sender As Object, ByVal e As consultarPuntosVentaCompletedEventArgs)
    
    ''' <summary>
    ''' Like the other EventArgs classes here, this one adds no properties of its own, so everything
    ''' a handler reads comes from the AsyncCompletedEventArgs base.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarPuntosVentaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarPuntosVentaCAECompletedEventHandler(ByVal sender As Object, ByVal e As consultarPuntosVentaCAECompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarPuntosVentaCAECompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarPuntosVentaCAEACompletedEventHandler(ByVal sender As Object, ByVal e As consultarPuntosVentaCAEACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarPuntosVentaCAEACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub informarCAEANoUtilizadoCompletedEventHandler(ByVal sender As Object, ByVal e As informarCAEANoUtilizadoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class informarCAEANoUtilizadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub informarCAEANoUtilizadoPtoVtaCompletedEventHandler(ByVal sender As Object, ByVal e As informarCAEANoUtilizadoPtoVtaCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class informarCAEANoUtilizadoPtoVtaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarPtosVtaCAEANoInformadosCompletedEventHandler(ByVal sender As Object, ByVal e As consultarPtosVtaCAEANoInformadosCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarPtosVtaCAEANoInformadosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarCAEACompletedEventHandler(ByVal sender As Object, ByVal e As consultarCAEACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarCAEACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarCAEAEntreFechasCompletedEventHandler(ByVal sender As Object, ByVal e As consultarCAEAEntreFechasCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarCAEAEntreFechasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub autorizarAjusteIVACompletedEventHandler(ByVal sender As Object, ByVal e As autorizarAjusteIVACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class autorizarAjusteIVACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub informarAjusteIVACAEACompletedEventHandler(ByVal sender As Object, ByVal e As informarAjusteIVACAEACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class informarAjusteIVACAEACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarTiposDatosAdicionalesCompletedEventHandler(ByVal sender As Object, ByVal e As consultarTiposDatosAdicionalesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarTiposDatosAdicionalesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub consultarActividadesVigentesCompletedEventHandler(ByVal sender As Object, ByVal e As consultarActividadesVigentesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarActividadesVigentesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passing cancelled as True makes the base report Cancelled = True while Error may be
            ' Nothing. A handler that treats a Nothing Error as success must therefore check
            ' Cancelled as well.
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

End Namespace
