Option Strict Off
Option Explicit On

Imports System.Web.Services.Protocols

Namespace wsfev1
    
    ''' <summary>
    ''' Proxy for ARCA's WSFEv1 (ServiceSoap binding), document/literal wrapped. Each call's body
    ''' is an element named after the operation with its parameters as children, and the answer
    ''' is OperationResponse with OperationResult; every element, down to the data types below, is
    ''' qualified in http://ar.gov.afip.dif.FEV1/. SOAPAction is that namespace plus the
    ''' operation name. Only the operations this library calls are here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The endpoint comes from the application setting modFiscal_wsfev1_Service, so the host
        ''' program's config file picks the server.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first and Url is assigned after it, so the setting
            ' replaces whatever address the base class starts with. Invoke reads Url again at each
            ' call, so a caller can still send one instance to another server by assigning Url
            ' after New.
            MyBase.New
            ' The setting is read once per instance, when it is built. Changing the setting later
            ' moves only Service objects created afterwards, never one already in use.
            Me.Url = My.MySettings.Default.modFiscal_wsfev1_Service
        End Sub
        
        ''' <summary>
        ''' Asks for the CAE of the vouchers in FeCAEReq. The answer's FeCabResp.Resultado and Errors tell
        ''' whether they were authorized; a SOAP fault throws a SoapException instead.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.FEV1/FECAESolicitar", RequestNamespace:="http://ar.gov.afip.dif.FEV1/", ResponseNamespace:="http://ar.gov.afip.dif.FEV1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FECAESolicitar(ByVal Auth As FEAuthRequest, ByVal FeCAEReq As FECAERequest) As FECAEResponse
            ' Invoke matches the object array to the method's parameters by position, so Auth must
            ' stay before FeCAEReq as in the signature. It writes both as children of a
            ' FECAESolicitar element, posts them with the SOAPAction of the attribute and reads
            ' the reply. A broken connection or an HTTP error surfaces as a WebException, not as a
            ' SoapException.
            Dim results() As Object = Me.Invoke("FECAESolicitar", New Object() {Auth, FeCAEReq})
            ' results holds the return value first, followed by any ByRef parameters; there are
            ' none here, so only results(0) matters. A call that returns normally has not
            ' authorized anything by itself: read FeCabResp.Resultado, each FeDetResp entry and
            ' Errors.
            Return CType(results(0),FECAEResponse)
        End Function
        
        ''' <summary>
        ''' Last voucher number ARCA authorized for this point of sale and voucher type (0 when none).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.FEV1/FECompUltimoAutorizado", RequestNamespace:="http://ar.gov.afip.dif.FEV1/", ResponseNamespace:="http://ar.gov.afip.dif.FEV1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FECompUltimoAutorizado(ByVal Auth As FEAuthRequest, ByVal PtoVta As Integer, ByVal CbteTipo As Integer) As FERecuperaLastCbteResponse
            ' The count is kept per point of sale and voucher type, which is why both are sent. A
            ' caller numbering the next voucher adds one: an answer of 41 gives CbteDesde and
            ' CbteHasta of 42, and an answer of 0 gives 1. Read Errors from the same answer as
            ' well as CbteNro.
            Dim results() As Object = Me.Invoke("FECompUltimoAutorizado", New Object() {Auth, PtoVta, CbteTipo})
            Return CType(results(0),FERecuperaLastCbteResponse)
        End Function
        
        ''' <summary>
        ''' Reads back an authorized voucher; ResultGet is Nothing when ARCA answers with Errors.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.FEV1/FECompConsultar", RequestNamespace:="http://ar.gov.afip.dif.FEV1/", ResponseNamespace:="http://ar.gov.afip.dif.FEV1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FECompConsultar(ByVal Auth As FEAuthRequest, ByVal FeCompConsReq As FECompConsultaReq) As FECompConsultaResponse
            ' The request names one voucher by type, number and point of sale. The answer repeats
            ' what was sent for it plus its authorization code and expiry, so an authorized
            ' voucher can be read back and compared with the local record.
            Dim results() As Object = Me.Invoke("FECompConsultar", New Object() {Auth, FeCompConsReq})
            Return CType(results(0),FECompConsultaResponse)
        End Function
        
        ''' <summary>
        ''' Needs no credentials: reports the state of ARCA's application, database and authentication
        ''' servers.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.FEV1/FEDummy", RequestNamespace:="http://ar.gov.afip.dif.FEV1/", ResponseNamespace:="http://ar.gov.afip.dif.FEV1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FEDummy() As DummyResponse
            ' New Object(-1) {} is an array with no elements, because Visual Basic takes the upper
            ' bound and -1 leaves it empty. Invoke still needs an array with one entry per
            ' parameter, and this operation has none. No Auth is sent, so the call needs no login
            ' ticket.
            Dim results() As Object = Me.Invoke("FEDummy", New Object(-1) {})
            Return CType(results(0),DummyResponse)
        End Function
        
        ''' <summary>
        ''' Receptor IVA conditions ARCA accepts for a voucher class ("A", "B", "C", ...).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.FEV1/FEParamGetCondicionIvaReceptor", RequestNamespace:="http://ar.gov.afip.dif.FEV1/", ResponseNamespace:="http://ar.gov.afip.dif.FEV1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FEParamGetCondicionIvaReceptor(ByVal Auth As FEAuthRequest, ByVal ClaseCmp As String) As CondicionIvaReceptorResponse
            ' ClaseCmp is the voucher class as a letter in a string, not a numeric voucher type.
            ' Each Id in the answer is a value for FECAEDetRequest.CondicionIVAReceptorId, which
            ' only travels once CondicionIVAReceptorIdSpecified is True.
            Dim results() As Object = Me.Invoke("FEParamGetCondicionIvaReceptor", New Object() {Auth, ClaseCmp})
            Return CType(results(0),CondicionIvaReceptorResponse)
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FEAuthRequest
        
        ''' <summary>
        ''' Credentials sent with every call: Token and Sign from the WSAA login ticket, Cuit of the
        ''' issuer without hyphens.
        ''' </summary>
        Private tokenField As String
        
        ''' <summary>
        ''' Filled from LoginTicket.Sign, together with Token from the same ticket. The pair stays
        ''' usable only until that ticket's ExpirationTime; after that a new login is needed before
        ''' calling again.
        ''' </summary>
        Private signField As String
        
        ''' <summary>
        ''' Long because an 11-digit CUIT does not fit an Integer, whose maximum of 2147483647 has
        ''' ten digits. A CUIT held as text with dashes must lose them before conversion, for
        ''' example with the same Replace("-", "") that FuncUtiles.CuitValido applies.
        ''' </summary>
        Private cuitField As Long
        
        ''' <summary>
        ''' The elements go out in the order these properties are declared: Token, Sign, Cuit. Keep
        ''' that order when editing, since the schema lists them as a sequence.
        ''' </summary>
        Public Property Token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                ' A Set with no parameter list gets the new value in the implicit parameter value;
                ' every setter in this file only stores it, with no checks.
                Me.tokenField = value
            End Set
        End Property
        
        Public Property Sign() As String
            Get
                Return Me.signField
            End Get
            Set
                Me.signField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer writes a Long in invariant form, as digits only with no separators or
        ''' dashes.
        ''' </summary>
        Public Property Cuit() As Long
            Get
                Return Me.cuitField
            End Get
            Set
                Me.cuitField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FECAERequest
        
        ''' <summary>
        ''' The header sets the point of sale and voucher type shared by every detail, and CantReg
        ''' announces how many details follow. For one voucher per call, CantReg is 1 and FeDetReq
        ''' has one element.
        ''' </summary>
        Private feCabReqField As FECAECabRequest
        
        Private feDetReqField As FECAEDetRequest()
        
        Public Property FeCabReq() As FECAECabRequest
            Get
                Return Me.feCabReqField
            End Get
            Set
                Me.feCabReqField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The array becomes a FeDetReq element with one FECAEDetRequest child per entry. With
        ''' IsNullable false, a Nothing entry is skipped instead of being written as nil, so the
        ''' children can number fewer than the array length and than CantReg. An empty array writes
        ''' an empty FeDetReq; Nothing leaves it out.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("FECAEDetRequest", IsNullable:=false)>  _
        Public Property FeDetReq() As FECAEDetRequest()
            Get
                Return Me.feDetReqField
            End Get
            Set
                Me.feDetReqField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FECAECabRequest
        
        ''' <summary>
        ''' ARCA's schema derives this from FECabRequest; the three members are flattened here, in
        ''' the same order, so the XML is the same.
        ''' </summary>
        Private cantRegField As Integer
        
        ''' <summary>
        ''' The point of sale number, the same value that FECompUltimoAutorizado and
        ''' FECompConsultaReq take for the same voucher.
        ''' </summary>
        Private ptoVtaField As Integer
        
        ''' <summary>
        ''' Voucher type code applying to every entry in FeDetReq. When the numbers come from
        ''' FECompUltimoAutorizado, ask there with this same type, since the count is kept per type.
        ''' </summary>
        Private cbteTipoField As Integer
        
        Public Property CantReg() As Integer
            Get
                Return Me.cantRegField
            End Get
            Set
                Me.cantRegField = value
            End Set
        End Property
        
        Public Property PtoVta() As Integer
            Get
                Return Me.ptoVtaField
            End Get
            Set
                Me.ptoVtaField = value
            End Set
        End Property
        
        Public Property CbteTipo() As Integer
            Get
                Return Me.cbteTipoField
            End Get
            Set
                Me.cbteTipoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FECAEDetRequest
        
        ''' <summary>
        ''' ARCA's schema derives this from FEDetRequest; its members are flattened here, in the same
        ''' order. Not sealed: FECompConsResponse extends it, as in ARCA's schema. Amounts are Double
        ''' as in the WSDL. MonCotiz and CondicionIVAReceptorId are optional: each is sent only while
        ''' its Specified flag is True. A Nothing string or array leaves its element out.
        ''' </summary>
        Private conceptoField As Integer
        
        ''' <summary>
        ''' DocTipo says what kind of number DocNro is; the codes are ARCA's and nothing here maps
        ''' or checks them.
        ''' </summary>
        Private docTipoField As Integer
        
        ''' <summary>
        ''' Long for the same reason as FEAuthRequest.Cuit: an 11-digit CUIT or CUIL exceeds
        ''' Integer.
        ''' </summary>
        Private docNroField As Long
        
        ''' <summary>
        ''' CbteDesde to CbteHasta is the range of voucher numbers this detail covers. For a single
        ''' voucher both hold the last authorized number plus one, for example 42 and 42.
        ''' </summary>
        Private cbteDesdeField As Long
        
        Private cbteHastaField As Long
        
        ''' <summary>
        ''' Every date in this class is a plain string, so nothing here enforces a format. Write it
        ''' as eight digits, year then month then day, the same form as CAEFchVto in the answer.
        ''' </summary>
        Private cbteFchField As String
        
        ''' <summary>
        ''' ImpTotal is checked against its parts: ImpTotConc + ImpNeto + ImpOpEx + ImpTrib +
        ''' ImpIVA. For example, a net of 1000 with IVA of 210 and no other parts gives a total of
        ''' 1210.
        ''' </summary>
        Private impTotalField As Double
        
        ''' <summary>
        ''' Amount not subject to IVA (non-taxed); it stays outside ImpNeto and outside every
        ''' AlicIva base.
        ''' </summary>
        Private impTotConcField As Double
        
        ''' <summary>
        ''' Taxed net amount, compared with the sum of BaseImp over Iva; in the example a single
        ''' AlicIva with BaseImp 1000 matches an ImpNeto of 1000.
        ''' </summary>
        Private impNetoField As Double
        
        ''' <summary>
        ''' Exempt amount, kept apart from ImpNeto and ImpTotConc but still counted in ImpTotal.
        ''' </summary>
        Private impOpExField As Double
        
        ''' <summary>
        ''' Compared with the sum of Importe over Tributos; with no Tributos it is 0.
        ''' </summary>
        Private impTribField As Double
        
        ''' <summary>
        ''' Compared with the sum of Importe over Iva: 210 in the example, from a single 21% rate on
        ''' 1000.
        ''' </summary>
        Private impIVAField As Double
        
        ''' <summary>
        ''' FchServDesde, FchServHasta and FchVtoPago apply when Concepto includes services; as
        ''' strings, Nothing leaves each element out, so products-only vouchers can leave them
        ''' unset.
        ''' </summary>
        Private fchServDesdeField As String
        
        Private fchServHastaField As String
        
        Private fchVtoPagoField As String
        
        ''' <summary>
        ''' Currency code as a string; MonCotiz gives its rate against the local currency, 1 when
        ''' the voucher is in local currency.
        ''' </summary>
        Private monIdField As String
        
        Private monCotizField As Double
        
        ''' <summary>
        ''' Starts False, so a new detail sends no MonCotiz until a caller sets MonCotizSpecified,
        ''' whatever MonCotiz holds.
        ''' </summary>
        Private monCotizFieldSpecified As Boolean
        
        ''' <summary>
        ''' A string with no Specified flag: it is sent whenever it is not Nothing.
        ''' </summary>
        Private canMisMonExtField As String
        
        ''' <summary>
        ''' Takes an Id returned by FEParamGetCondicionIvaReceptor for the voucher's class.
        ''' </summary>
        Private condicionIVAReceptorIdField As Integer
        
        Private condicionIVAReceptorIdFieldSpecified As Boolean
        
        ''' <summary>
        ''' Vouchers this one refers to, such as the invoice a credit or debit note corrects;
        ''' Nothing leaves the whole CbtesAsoc element out.
        ''' </summary>
        Private cbtesAsocField As CbteAsoc()
        
        Private tributosField As Tributo()
        
        ''' <summary>
        ''' One AlicIva per IVA rate used on the voucher; their sums feed the checks on ImpNeto and
        ''' ImpIVA above.
        ''' </summary>
        Private ivaField As AlicIva()
        
        Private opcionalesField As Opcional()
        
        ''' <summary>
        ''' Concepto tells whether the voucher covers products, services or both, which decides
        ''' whether the service dates and FchVtoPago are needed.
        ''' </summary>
        Public Property Concepto() As Integer
            Get
                Return Me.conceptoField
            End Get
            Set
                Me.conceptoField = value
            End Set
        End Property
        
        Public Property DocTipo() As Integer
            Get
                Return Me.docTipoField
            End Get
            Set
                Me.docTipoField = value
            End Set
        End Property
        
        Public Property DocNro() As Long
            Get
                Return Me.docNroField
            End Get
            Set
                Me.docNroField = value
            End Set
        End Property
        
        Public Property CbteDesde() As Long
            Get
                Return Me.cbteDesdeField
            End Get
            Set
                Me.cbteDesdeField = value
            End Set
        End Property
        
        Public Property CbteHasta() As Long
            Get
                Return Me.cbteHastaField
            End Get
            Set
                Me.cbteHastaField = value
            End Set
        End Property
        
        Public Property CbteFch() As String
            Get
                Return Me.cbteFchField
            End Get
            Set
                Me.cbteFchField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Amounts are Double, so Decimal values from the sales entities are converted on
        ''' assignment. XmlSerializer writes a Double in invariant culture with a dot, for example
        ''' 1210.5, whatever the machine's culture. Round to cents on the Decimal side first so that
        ''' the sums checked above still agree.
        ''' </summary>
        Public Property ImpTotal() As Double
            Get
                Return Me.impTotalField
            End Get
            Set
                Me.impTotalField = value
            End Set
        End Property
        
        Public Property ImpTotConc() As Double
            Get
                Return Me.impTotConcField
            End Get
            Set
                Me.impTotConcField = value
            End Set
        End Property
        
        Public Property ImpNeto() As Double
            Get
                Return Me.impNetoField
            End Get
            Set
                Me.impNetoField = value
            End Set
        End Property
        
        Public Property ImpOpEx() As Double
            Get
                Return Me.impOpExField
            End Get
            Set
                Me.impOpExField = value
            End Set
        End Property
        
        Public Property ImpTrib() As Double
            Get
                Return Me.impTribField
            End Get
            Set
                Me.impTribField = value
            End Set
        End Property
        
        Public Property ImpIVA() As Double
            Get
                Return Me.impIVAField
            End Get
            Set
                Me.impIVAField = value
            End Set
        End Property
        
        Public Property FchServDesde() As String
            Get
                Return Me.fchServDesdeField
            End Get
            Set
                Me.fchServDesdeField = value
            End Set
        End Property
        
        Public Property FchServHasta() As String
            Get
                Return Me.fchServHastaField
            End Get
            Set
                Me.fchServHastaField = value
            End Set
        End Property
        
        Public Property FchVtoPago() As String
            Get
                Return Me.fchVtoPagoField
            End Get
            Set
                Me.fchVtoPagoField = value
            End Set
        End Property
        
        Public Property MonId() As String
            Get
                Return Me.monIdField
            End Get
            Set
                Me.monIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Setting MonCotiz alone is not enough: with MonCotizSpecified False the element is left
        ''' out whatever the value, so a rate of 1 assigned here with the flag False sends nothing.
        ''' </summary>
        Public Property MonCotiz() As Double
            Get
                Return Me.monCotizField
            End Get
            Set
                Me.monCotizField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer pairs it with MonCotiz by
        ''' name, the member name followed by Specified, so renaming either breaks the pairing and
        ''' MonCotiz is then always written. On reading, the flag comes back True when the element
        ''' was present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MonCotizSpecified() As Boolean
            Get
                Return Me.monCotizFieldSpecified
            End Get
            Set
                Me.monCotizFieldSpecified = value
            End Set
        End Property
        
        Public Property CanMisMonExt() As String
            Get
                Return Me.canMisMonExtField
            End Get
            Set
                Me.canMisMonExtField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like MonCotiz, this value travels only while CondicionIVAReceptorIdSpecified is True; a
        ''' non-zero Id with the flag left False is silently dropped.
        ''' </summary>
        Public Property CondicionIVAReceptorId() As Integer
            Get
                Return Me.condicionIVAReceptorIdField
            End Get
            Set
                Me.condicionIVAReceptorIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Paired with CondicionIVAReceptorId by name in the same way as MonCotizSpecified; keep
        ''' both names together.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CondicionIVAReceptorIdSpecified() As Boolean
            Get
                Return Me.condicionIVAReceptorIdFieldSpecified
            End Get
            Set
                Me.condicionIVAReceptorIdFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each array here becomes a wrapper element with one child per entry, named as the
        ''' attribute gives; Nothing omits the wrapper, and Nothing entries are skipped.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("CbteAsoc", IsNullable:=false)>  _
        Public Property CbtesAsoc() As CbteAsoc()
            Get
                Return Me.cbtesAsocField
            End Get
            Set
                Me.cbtesAsocField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Other taxes on the voucher, each a Tributo whose Importe adds up to ImpTrib.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Tributo", IsNullable:=false)>  _
        Public Property Tributos() As Tributo()
            Get
                Return Me.tributosField
            End Get
            Set
                Me.tributosField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute("AlicIva", IsNullable:=false)>  _
        Public Property Iva() As AlicIva()
            Get
                Return Me.ivaField
            End Get
            Set
                Me.ivaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Extra data as pairs of Id and Valor strings, sent only when the array is not Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Opcional", IsNullable:=false)>  _
        Public Property Opcionales() As Opcional()
            Get
                Return Me.opcionalesField
            End Get
            Set
                Me.opcionalesField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FECAEResponse
        
        ''' <summary>
        ''' Errors stays Nothing when the answer has no Errors element, so Nothing means no errors.
        ''' </summary>
        Private feCabRespField As FECAECabResponse
        
        ''' <summary>
        ''' One FECAEDetResponse for each detail sent, each with its own Resultado and CAE; with an
        ''' overall "P", look at each entry to see which ones were approved.
        ''' </summary>
        Private feDetRespField As FECAEDetResponse()
        
        ''' <summary>
        ''' Notices from ARCA that travel beside the result without rejecting the request; Nothing
        ''' when there are none.
        ''' </summary>
        Private eventsField As Evt()
        
        Private errorsField As Err()
        
        ''' <summary>
        ''' Echoes the header with the overall Resultado; it can be read alongside Errors, which
        ''' describe the request as a whole.
        ''' </summary>
        Public Property FeCabResp() As FECAECabResponse
            Get
                Return Me.feCabRespField
            End Get
            Set
                Me.feCabRespField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Read back from a FeDetResp element with FECAEDetResponse children; no element gives
        ''' Nothing, so test for Nothing before looping.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("FECAEDetResponse", IsNullable:=false)>  _
        Public Property FeDetResp() As FECAEDetResponse()
            Get
                Return Me.feDetRespField
            End Get
            Set
                Me.feDetRespField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute("Evt", IsNullable:=false)>  _
        Public Property Events() As Evt()
            Get
                Return Me.eventsField
            End Get
            Set
                Me.eventsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute("Err", IsNullable:=false)>  _
        Public Property Errors() As Err()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FECAECabResponse
        
        ''' <summary>
        ''' Resultado is "A" (approved), "R" (rejected) or "P" (partial).
        ''' </summary>
        Private cuitField As Long
        
        Private ptoVtaField As Integer
        
        Private cbteTipoField As Integer
        
        ''' <summary>
        ''' Processing date and time of the request, as a string in ARCA's own format; nothing here
        ''' parses it.
        ''' </summary>
        Private fchProcesoField As String
        
        Private cantRegField As Integer
        
        Private resultadoField As String
        
        Private reprocesoField As String
        
        ''' <summary>
        ''' The issuer's CUIT as ARCA echoes it, held as a Long like FEAuthRequest.Cuit.
        ''' </summary>
        Public Property Cuit() As Long
            Get
                Return Me.cuitField
            End Get
            Set
                Me.cuitField = value
            End Set
        End Property
        
        Public Property PtoVta() As Integer
            Get
                Return Me.ptoVtaField
            End Get
            Set
                Me.ptoVtaField = value
            End Set
        End Property
        
        Public Property CbteTipo() As Integer
            Get
                Return Me.cbteTipoField
            End Get
            Set
                Me.cbteTipoField = value
            End Set
        End Property
        
        Public Property FchProceso() As String
            Get
                Return Me.fchProcesoField
            End Get
            Set
                Me.fchProcesoField = value
            End Set
        End Property
        
        Public Property CantReg() As Integer
            Get
                Return Me.cantRegField
            End Get
            Set
                Me.cantRegField = value
            End Set
        End Property
        
        Public Property Resultado() As String
            Get
                Return Me.resultadoField
            End Get
            Set
                Me.resultadoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Tells whether ARCA treated the request as a repeat of one already processed; it is a
        ''' string flag, not a Boolean.
        ''' </summary>
        Public Property Reproceso() As String
            Get
                Return Me.reprocesoField
            End Get
            Set
                Me.reprocesoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FECAEDetResponse
        
        ''' <summary>
        ''' ARCA's schema derives this from FEDetResponse; its members come first, then CAE and
        ''' CAEFchVto (yyyyMMdd).
        ''' </summary>
        Private conceptoField As Integer
        
        Private docTipoField As Integer
        
        Private docNroField As Long
        
        Private cbteDesdeField As Long
        
        Private cbteHastaField As Long
        
        Private cbteFchField As String
        
        ''' <summary>
        ''' The result of this detail alone, "A" or "R"; a request can be "P" overall with both
        ''' kinds among its details.
        ''' </summary>
        Private resultadoField As String
        
        ''' <summary>
        ''' ARCA's explanations for this detail as Code and Msg pairs; Nothing when there are none,
        ''' so check before use.
        ''' </summary>
        Private observacionesField As Obs()
        
        ''' <summary>
        ''' The authorization code, kept as a string because it is a long run of digits; use it
        ''' together with CAEFchVto, its expiry.
        ''' </summary>
        Private cAEField As String
        
        Private cAEFchVtoField As String
        
        Public Property Concepto() As Integer
            Get
                Return Me.conceptoField
            End Get
            Set
                Me.conceptoField = value
            End Set
        End Property
        
        Public Property DocTipo() As Integer
            Get
                Return Me.docTipoField
            End Get
            Set
                Me.docTipoField = value
            End Set
        End Property
        
        Public Property DocNro() As Long
            Get
                Return Me.docNroField
            End Get
            Set
                Me.docNroField = value
            End Set
        End Property
        
        Public Property CbteDesde() As Long
            Get
                Return Me.cbteDesdeField
            End Get
            Set
                Me.cbteDesdeField = value
            End Set
        End Property
        
        Public Property CbteHasta() As Long
            Get
                Return Me.cbteHastaField
            End Get
            Set
                Me.cbteHastaField = value
            End Set
        End Property
        
        Public Property CbteFch() As String
            Get
                Return Me.cbteFchField
            End Get
            Set
                Me.cbteFchField = value
            End Set
        End Property
        
        Public Property Resultado() As String
            Get
                Return Me.resultadoField
            End Get
            Set
                Me.resultadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute("Obs", IsNullable:=false)>  _
        Public Property Observaciones() As Obs()
            Get
                Return Me.observacionesField
            End Get
            Set
                Me.observacionesField = value
            End Set
        End Property
        
        Public Property CAE() As String
            Get
                Return Me.cAEField
            End Get
            Set
                Me.cAEField = value
            End Set
        End Property
        
        Public Property CAEFchVto() As String
            Get
                Return Me.cAEFchVtoField
            End Get
            Set
                Me.cAEFchVtoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class AlicIva
        
        ''' <summary>
        ''' ARCA's code for the IVA rate; the code is passed through as it is, never turned into a
        ''' percentage here.
        ''' </summary>
        Private idField As Integer
        
        ''' <summary>
        ''' Base taxed at this rate; in the example, 1000.
        ''' </summary>
        Private baseImpField As Double
        
        ''' <summary>
        ''' IVA on BaseImp at this rate: 1000 at 21% gives 210.
        ''' </summary>
        Private importeField As Double
        
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        Public Property BaseImp() As Double
            Get
                Return Me.baseImpField
            End Get
            Set
                Me.baseImpField = value
            End Set
        End Property
        
        Public Property Importe() As Double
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class Tributo
        
        ''' <summary>
        ''' Short rather than Integer, as in the schema; codes that do not fit a Short cannot be
        ''' sent.
        ''' </summary>
        Private idField As Short
        
        Private descField As String
        
        Private baseImpField As Double
        
        ''' <summary>
        ''' The rate as a percentage: a BaseImp of 1000 with an Alic of 3 gives an Importe of 30.
        ''' </summary>
        Private alicField As Double
        
        Private importeField As Double
        
        Public Property Id() As Short
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        Public Property Desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = value
            End Set
        End Property
        
        Public Property BaseImp() As Double
            Get
                Return Me.baseImpField
            End Get
            Set
                Me.baseImpField = value
            End Set
        End Property
        
        Public Property Alic() As Double
            Get
                Return Me.alicField
            End Get
            Set
                Me.alicField = value
            End Set
        End Property
        
        Public Property Importe() As Double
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class CbteAsoc
        
        ''' <summary>
        ''' Type, point of sale and number identify the referenced voucher in the same terms as
        ''' FECompConsultaReq.
        ''' </summary>
        Private tipoField As Integer
        
        Private ptoVtaField As Integer
        
        ''' <summary>
        ''' Long, like CbteDesde and CbteHasta.
        ''' </summary>
        Private nroField As Long
        
        ''' <summary>
        ''' A string here, unlike the Long CUITs elsewhere, so it goes as text: digits only, and
        ''' Nothing leaves it out.
        ''' </summary>
        Private cuitField As String
        
        ''' <summary>
        ''' Date of the referenced voucher, in the same eight-digit string form as CbteFch.
        ''' </summary>
        Private cbteFchField As String
        
        Public Property Tipo() As Integer
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        Public Property PtoVta() As Integer
            Get
                Return Me.ptoVtaField
            End Get
            Set
                Me.ptoVtaField = value
            End Set
        End Property
        
        Public Property Nro() As Long
            Get
                Return Me.nroField
            End Get
            Set
                Me.nroField = value
            End Set
        End Property
        
        Public Property Cuit() As String
            Get
                Return Me.cuitField
            End Get
            Set
                Me.cuitField = value
            End Set
        End Property
        
        Public Property CbteFch() As String
            Get
                Return Me.cbteFchField
            End Get
            Set
                Me.cbteFchField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class Opcional
        
        ''' <summary>
        ''' Both members are strings, so any value is sent as text with no checking here.
        ''' </summary>
        Private idField As String
        
        Private valorField As String
        
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        Public Property Valor() As String
            Get
                Return Me.valorField
            End Get
            Set
                Me.valorField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class Obs
        
        ''' <summary>
        ''' Obs, Err and Evt share the shape Code plus Msg; Code is ARCA's number, and Msg is the
        ''' text to show.
        ''' </summary>
        Private codeField As Integer
        
        Private msgField As String
        
        Public Property Code() As Integer
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        Public Property Msg() As String
            Get
                Return Me.msgField
            End Get
            Set
                Me.msgField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class Err
        
        ''' <summary>
        ''' One entry per problem with the request; a non-empty Errors array can come with an
        ''' otherwise empty result.
        ''' </summary>
        Private codeField As Integer
        
        Private msgField As String
        
        Public Property Code() As Integer
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        Public Property Msg() As String
            Get
                Return Me.msgField
            End Get
            Set
                Me.msgField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class Evt
        
        ''' <summary>
        ''' Events are notices only; they do not change Resultado.
        ''' </summary>
        Private codeField As Integer
        
        Private msgField As String
        
        Public Property Code() As Integer
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        Public Property Msg() As String
            Get
                Return Me.msgField
            End Get
            Set
                Me.msgField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FERecuperaLastCbteResponse
        
        ''' <summary>
        ''' Integer here while CbteDesde is Long: CbteNro + 1 widens to Long on assignment with no
        ''' cast needed.
        ''' </summary>
        Private cbteNroField As Integer
        
        ''' <summary>
        ''' Nothing when ARCA reports no problem; when it is set, CbteNro does not give the last
        ''' number.
        ''' </summary>
        Private errorsField As Err()
        
        Public Property CbteNro() As Integer
            Get
                Return Me.cbteNroField
            End Get
            Set
                Me.cbteNroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute("Err", IsNullable:=false)>  _
        Public Property Errors() As Err()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FECompConsultaReq
        
        ''' <summary>
        ''' CbteTipo, CbteNro and PtoVta together name one voucher; they go out in this declaration
        ''' order.
        ''' </summary>
        Private cbteTipoField As Integer
        
        ''' <summary>
        ''' Long, like CbteDesde, so any number authorized through FECAESolicitar can be asked for.
        ''' </summary>
        Private cbteNroField As Long
        
        Private ptoVtaField As Integer
        
        Public Property CbteTipo() As Integer
            Get
                Return Me.cbteTipoField
            End Get
            Set
                Me.cbteTipoField = value
            End Set
        End Property
        
        Public Property CbteNro() As Long
            Get
                Return Me.cbteNroField
            End Get
            Set
                Me.cbteNroField = value
            End Set
        End Property
        
        Public Property PtoVta() As Integer
            Get
                Return Me.ptoVtaField
            End Get
            Set
                Me.ptoVtaField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FECompConsultaResponse
        
        ''' <summary>
        ''' Nothing when ARCA answers with Errors; it also holds the fields inherited from
        ''' FECAEDetRequest.
        ''' </summary>
        Private resultGetField As FECompConsResponse
        
        Private errorsField As Err()
        
        Public Property ResultGet() As FECompConsResponse
            Get
                Return Me.resultGetField
            End Get
            Set
                Me.resultGetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute("Err", IsNullable:=false)>  _
        Public Property Errors() As Err()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class FECompConsResponse
        Inherits FECAEDetRequest
        
        ''' <summary>
        ''' A voucher as FECompConsultar returns it: the request fields of FECAEDetRequest first, then
        ''' these. Not sealed: modFiscal.FECompConsResponse extends it.
        ''' </summary>
        Private codAutorizacionField As String
        
        ''' <summary>
        ''' Expiry of CodAutorizacion, as a string in the eight-digit form, with no parsing here.
        ''' </summary>
        Private fchVtoField As String
        
        ''' <summary>
        ''' Point of sale and type sit on the voucher here, whereas in a request they come from
        ''' FECAECabRequest; they are written after the inherited fields.
        ''' </summary>
        Private ptoVtaField As Integer
        
        Private cbteTipoField As Integer
        
        Public Property CodAutorizacion() As String
            Get
                Return Me.codAutorizacionField
            End Get
            Set
                Me.codAutorizacionField = value
            End Set
        End Property
        
        Public Property FchVto() As String
            Get
                Return Me.fchVtoField
            End Get
            Set
                Me.fchVtoField = value
            End Set
        End Property
        
        Public Property PtoVta() As Integer
            Get
                Return Me.ptoVtaField
            End Get
            Set
                Me.ptoVtaField = value
            End Set
        End Property
        
        Public Property CbteTipo() As Integer
            Get
                Return Me.cbteTipoField
            End Get
            Set
                Me.cbteTipoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class DummyResponse
        
        ''' <summary>
        ''' Each server reads "OK" when it is up.
        ''' </summary>
        Private appServerField As String
        
        ''' <summary>
        ''' Like AppServer, a plain string; compare it with "OK" as text.
        ''' </summary>
        Private dbServerField As String
        
        Private authServerField As String
        
        Public Property AppServer() As String
            Get
                Return Me.appServerField
            End Get
            Set
                Me.appServerField = value
            End Set
        End Property
        
        Public Property DbServer() As String
            Get
                Return Me.dbServerField
            End Get
            Set
                Me.dbServerField = value
            End Set
        End Property
        
        Public Property AuthServer() As String
            Get
                Return Me.authServerField
            End Get
            Set
                Me.authServerField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class CondicionIvaReceptorResponse
        
        Private resultGetField As CondicionIvaReceptor()
        
        Private errorsField As Err()
        
        <System.Xml.Serialization.XmlArrayItemAttribute("CondicionIvaReceptor", IsNullable:=false)>  _
        Public Property ResultGet() As CondicionIvaReceptor()
            Get
                Return Me.resultGetField
            End Get
            Set
                Me.resultGetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute("Err", IsNullable:=false)>  _
        Public Property Errors() As Err()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ar.gov.afip.dif.FEV1/")>  _
    Partial Public Class CondicionIvaReceptor
        
        ''' <summary>
        ''' The value for FECAEDetRequest.CondicionIVAReceptorId.
        ''' </summary>
        Private idField As Integer
        
        ''' <summary>
        ''' ARCA's text for the condition, useful for display in a selection list.
        ''' </summary>
        Private descField As String
        
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        Public Property Desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = value
            End Set
        End Property
    End Class
End Namespace
