Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace wsmtxcaServicio
    
    ''' <summary>
    ''' Proxy for the MTXCAService SOAP binding. Every operation has a blocking method plus two
    ''' Async overloads that report through a Completed event. The binding namespace must match the
    ''' service's, because the request wrappers and actions are built from it. DebuggerStepThrough
    ''' makes the debugger skip these members, so breakpoints belong in calling code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MTXCAServiceSoap11Binding", [Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Public Class MTXCAService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached completion callback per operation. Each stays Nothing until the first Async
        ''' call of that operation and is then reused.
        ''' </summary>
        Private dummyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Once set, it refers to OnautorizarComprobanteOperationCompleted. Only the three-argument
        ''' autorizarComprobanteAsync assigns it or passes it to InvokeAsync.
        ''' </summary>
        Private autorizarComprobanteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the delegate that sends solicitarCAEA completions to
        ''' OnsolicitarCAEAOperationCompleted. Only solicitarCAEAAsync reads or writes it.
        ''' </summary>
        Private solicitarCAEAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for informarComprobanteCAEA. It is handed to InvokeAsync so finished
        ''' calls reach OninformarComprobanteCAEAOperationCompleted.
        ''' </summary>
        Private informarComprobanteCAEAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarUltimoComprobanteAutorizado. It is used only by the
        ''' overload of that Async method that takes a userState.
        ''' </summary>
        Private consultarUltimoComprobanteAutorizadoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Routes finished consultarComprobante calls to OnconsultarComprobanteOperationCompleted.
        ''' It is filled lazily by consultarComprobanteAsync.
        ''' </summary>
        Private consultarComprobanteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for the consultarTiposComprobante catalog query. Only
        ''' consultarTiposComprobanteAsync assigns it.
        ''' </summary>
        Private consultarTiposComprobanteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarTiposDocumento. It points at
        ''' OnconsultarTiposDocumentoOperationCompleted after first use.
        ''' </summary>
        Private consultarTiposDocumentoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarAlicuotasIVA. It is created by
        ''' consultarAlicuotasIVAAsync and passed to InvokeAsync on every later call.
        ''' </summary>
        Private consultarAlicuotasIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarCondicionesIVA. It points at
        ''' OnconsultarCondicionesIVAOperationCompleted once assigned.
        ''' </summary>
        Private consultarCondicionesIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarMonedas, whose handler raises
        ''' consultarMonedasCompleted.
        ''' </summary>
        Private consultarMonedasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarCotizacionMoneda. The rate and its Specified flag come
        ''' back through the handler it points to.
        ''' </summary>
        Private consultarCotizacionMonedaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarUnidadesMedida. It is assigned by
        ''' consultarUnidadesMedidaAsync only.
        ''' </summary>
        Private consultarUnidadesMedidaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarTiposTributo. It routes results to
        ''' OnconsultarTiposTributoOperationCompleted.
        ''' </summary>
        Private consultarTiposTributoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarPuntosVenta. It is kept apart from the CAE and CAEA
        ''' variants below, so each operation raises its own event.
        ''' </summary>
        Private consultarPuntosVentaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarPuntosVentaCAE. It is separate from the
        ''' consultarPuntosVenta field even though the two operations have the same shape.
        ''' </summary>
        Private consultarPuntosVentaCAEOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarPuntosVentaCAEA. It points at
        ''' OnconsultarPuntosVentaCAEAOperationCompleted.
        ''' </summary>
        Private consultarPuntosVentaCAEAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for informarCAEANoUtilizado. Its handler raises
        ''' informarCAEANoUtilizadoCompleted with the echoed CAEA in the results.
        ''' </summary>
        Private informarCAEANoUtilizadoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for informarCAEANoUtilizadoPtoVta. It is assigned by the
        ''' four-argument Async overload.
        ''' </summary>
        Private informarCAEANoUtilizadoPtoVtaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarPtosVtaCAEANoInformados. It routes to
        ''' OnconsultarPtosVtaCAEANoInformadosOperationCompleted.
        ''' </summary>
        Private consultarPtosVtaCAEANoInformadosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarCAEA, which looks up a single CAEA.
        ''' </summary>
        Private consultarCAEAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarCAEAEntreFechas. It is created on the first date-range
        ''' Async call.
        ''' </summary>
        Private consultarCAEAEntreFechasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for autorizarAjusteIVA. It is kept separate from
        ''' autorizarComprobante's field, so the two events stay distinct.
        ''' </summary>
        Private autorizarAjusteIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for informarAjusteIVACAEA. It points at
        ''' OninformarAjusteIVACAEAOperationCompleted.
        ''' </summary>
        Private informarAjusteIVACAEAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarTiposDatosAdicionales. It is filled by
        ''' consultarTiposDatosAdicionalesAsync.
        ''' </summary>
        Private consultarTiposDatosAdicionalesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for consultarActividadesVigentes. It is the only catalog completion
        ''' whose results also carry an error array.
        ''' </summary>
        Private consultarActividadesVigentesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays False only while default credentials were switched on automatically for a local
        ''' endpoint. Once True, changing Url never alters UseDefaultCredentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from the application settings entry, so another service host is
        ''' picked in the configuration file rather than in code.
        ''' </summary>
        Public Sub New()
            ' Runs the SoapHttpClientProtocol constructor first, so the base Url and credential
            ' state exist before the shadowing Url setter reads them below.
            MyBase.New
            ' Goes through the shadowing Url property. It runs before the flag below is decided,
            ' while the flag still holds its default of False.
            Me.Url = My.MySettings.Default.modFiscal_wsmtxcaServicio_MTXCAService
            ' Compares the configured endpoint, which the previous line has already stored. For
            ' example, localhost on port 8080 is true, while localhost on port 80 or any other
            ' host is false.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing UseDefaultCredentials setter, which sets the
                ' explicit flag to True as a side effect. That is why the flag has to be put back
                ' to False on the following statement, after this assignment and not before it.
                Me.UseDefaultCredentials = true
                ' Left False so the automatic choice can be undone if Url is later moved off
                ' localhost.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any non-local endpoint the credential setting counts as settled from the
                ' start, so later Url changes leave it alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows rather than Overrides, so this setter runs only when the object is reached
        ''' through an MTXCAService-typed variable. Assigning Url through a SoapHttpClientProtocol
        ''' or other base-typed reference changes the endpoint but skips the credential handling
        ''' below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads the base value directly and keeps no copy of its own, so a Url set through
                ' a base-typed reference is still what this getter returns.
                Return MyBase.Url
            End Get
            Set
                ' Worked case: the object was built with localhost on port 8080, so credentials
                ' are on and the flag is False. Setting a remote Url makes all three tests true
                ' and turns credentials off. Setting localhost again afterwards fails the first
                ' test, so credentials are not switched back on. Because AndAlso short-circuits,
                ' value is parsed as a Uri only when the first two tests pass.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so useDefaultCredentialsSetExplicitly
                    ' stays False. Going through Me.UseDefaultCredentials would mark the choice as
                    ' explicit and block all later automatic changes.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The test above reads MyBase.Url before this assignment, so it compares the old
                ' endpoint with value. Assigning first would compare the new endpoint with itself,
                ' and the test could never fire.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also Shadows. Assigning through a base-typed reference changes the credentials without
        ''' raising the explicit flag, so a later Url change to a remote host could still switch
        ''' them off.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Returns the base value, so it also reflects assignments made through a
                ' base-typed reference that skipped the flag.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Written before the flag is raised, so the base property holds the new value even
                ' if raising the flag were skipped.
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of the value already in place, makes the choice final. From
                ' then on the Url setter never adjusts credentials for the life of this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once for each finished dummyAsync call, whether it succeeded, failed or was
        ''' cancelled. The Error and Cancelled values in the event arguments tell these cases apart.
        ''' </summary>
        Public Event dummyCompleted As dummyCompletedEventHandler
        
        ''' <summary>
        ''' Raised only from OnautorizarComprobanteOperationCompleted, so blocking
        ''' autorizarComprobante calls never fire it. The args are built from the completion's
        ''' Results, Error, Cancelled and UserState.
        ''' </summary>
        Public Event autorizarComprobanteCompleted As autorizarComprobanteCompletedEventHandler
        
        ''' <summary>
        ''' Fires once per finished solicitarCAEAAsync call. The blocking solicitarCAEA returns its
        ''' values directly and raises nothing.
        ''' </summary>
        Public Event solicitarCAEACompleted As solicitarCAEACompletedEventHandler
        
        ''' <summary>
        ''' Fires for informarComprobanteCAEAAsync completions. The results it carries keep
        ''' fechaProceso at index 1, as in the blocking method.
        ''' </summary>
        Public Event informarComprobanteCAEACompleted As informarComprobanteCAEACompletedEventHandler
        
        ''' <summary>
        ''' Fires for consultarUltimoComprobanteAutorizadoAsync completions. The number and its
        ''' Specified flag are the first two results.
        ''' </summary>
        Public Event consultarUltimoComprobanteAutorizadoCompleted As consultarUltimoComprobanteAutorizadoCompletedEventHandler
        
        ''' <summary>
        ''' Fires for consultarComprobanteAsync completions, carrying the queried comprobante at
        ''' index 0 of the results.
        ''' </summary>
        Public Event consultarComprobanteCompleted As consultarComprobanteCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarTiposComprobanteAsync call ends, successfully or not.
        ''' </summary>
        Public Event consultarTiposComprobanteCompleted As consultarTiposComprobanteCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarTiposDocumentoAsync call ends. Only an attached handler sees the
        ''' result.
        ''' </summary>
        Public Event consultarTiposDocumentoCompleted As consultarTiposDocumentoCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarAlicuotasIVAAsync call ends.
        ''' </summary>
        Public Event consultarAlicuotasIVACompleted As consultarAlicuotasIVACompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarCondicionesIVAAsync call ends.
        ''' </summary>
        Public Event consultarCondicionesIVACompleted As consultarCondicionesIVACompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarMonedasAsync call ends. Its list holds CodigoDescripcionStringType
        ''' items.
        ''' </summary>
        Public Event consultarMonedasCompleted As consultarMonedasCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarCotizacionMonedaAsync call ends. The rate sits at index 0 and its
        ''' Specified flag at index 1.
        ''' </summary>
        Public Event consultarCotizacionMonedaCompleted As consultarCotizacionMonedaCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarUnidadesMedidaAsync call ends.
        ''' </summary>
        Public Event consultarUnidadesMedidaCompleted As consultarUnidadesMedidaCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarTiposTributoAsync call ends.
        ''' </summary>
        Public Event consultarTiposTributoCompleted As consultarTiposTributoCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarPuntosVentaAsync call ends. It is distinct from the CAE and CAEA
        ''' variants, so a handler knows which list arrived.
        ''' </summary>
        Public Event consultarPuntosVentaCompleted As consultarPuntosVentaCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarPuntosVentaCAEAsync call ends.
        ''' </summary>
        Public Event consultarPuntosVentaCAECompleted As consultarPuntosVentaCAECompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarPuntosVentaCAEAAsync call ends.
        ''' </summary>
        Public Event consultarPuntosVentaCAEACompleted As consultarPuntosVentaCAEACompletedEventHandler
        
        ''' <summary>
        ''' Fires when an informarCAEANoUtilizadoAsync call ends. The echoed CAEA is available only
        ''' here, because the Async overload takes CAEA ByVal.
        ''' </summary>
        Public Event informarCAEANoUtilizadoCompleted As informarCAEANoUtilizadoCompletedEventHandler
        
        ''' <summary>
        ''' Fires when an informarCAEANoUtilizadoPtoVtaAsync call ends. The echoed CAEA and
        ''' point-of-sale number arrive only through this event.
        ''' </summary>
        Public Event informarCAEANoUtilizadoPtoVtaCompleted As informarCAEANoUtilizadoPtoVtaCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarPtosVtaCAEANoInformadosAsync call ends.
        ''' </summary>
        Public Event consultarPtosVtaCAEANoInformadosCompleted As consultarPtosVtaCAEANoInformadosCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarCAEAAsync call ends.
        ''' </summary>
        Public Event consultarCAEACompleted As consultarCAEACompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarCAEAEntreFechasAsync call ends.
        ''' </summary>
        Public Event consultarCAEAEntreFechasCompleted As consultarCAEAEntreFechasCompletedEventHandler
        
        ''' <summary>
        ''' Fires when an autorizarAjusteIVAAsync call ends. It is raised separately from
        ''' autorizarComprobanteCompleted even though the result layout matches.
        ''' </summary>
        Public Event autorizarAjusteIVACompleted As autorizarAjusteIVACompletedEventHandler
        
        ''' <summary>
        ''' Fires when an informarAjusteIVACAEAAsync call ends.
        ''' </summary>
        Public Event informarAjusteIVACAEACompleted As informarAjusteIVACAEACompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarTiposDatosAdicionalesAsync call ends.
        ''' </summary>
        Public Event consultarTiposDatosAdicionalesCompleted As consultarTiposDatosAdicionalesCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a consultarActividadesVigentesAsync call ends. Its results hold the activity
        ''' list, then errors, then evento.
        ''' </summary>
        Public Event consultarActividadesVigentesCompleted As consultarActividadesVigentesCompletedEventHandler
        
        ''' <summary>
        ''' Bare style with no parameters: the request body is empty, and the whole dummyResponse
        ''' element is the return value. Unlike the other operations there is no authRequest, so it
        ''' can be called before any credentials exist.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/dummy", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function dummy() As <System.Xml.Serialization.XmlElementAttribute("dummyResponse", [Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")> DummyResponseType
            ' The empty array is deliberate. Invoke expects one entry per request part, and this
            ' operation has none.
            Dim results() As Object = Me.Invoke("dummy", New Object(-1) {})
            ' With Bare style the single response part is the whole dummyResponse element, so
            ' index 0 is the only entry read. A type mismatch here throws InvalidCastException at
            ' run time, because Option Strict is Off.
            Return CType(results(0),DummyResponseType)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so the Completed handler cannot tell this call apart from
        ''' other calls started the same way.
        ''' </summary>
        Public Overloads Sub dummyAsync()
            ' Forwards to the one-argument overload, so delegate caching and the InvokeAsync call
            ' live in one place for both overloads.
            Me.dummyAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' A non-null userState must differ from that of every other call still outstanding on this
        ''' instance. The base class throws ArgumentException when a state object is reused while
        ''' its call is running. The same object is what CancelAsync takes to cancel the call.
        ''' </summary>
        Public Overloads Sub dummyAsync(ByVal userState As Object)
            ' The delegate is created on first use and then reused for every later dummy call on
            ' this instance.
            If (Me.dummyOperationCompleted Is Nothing) Then
                ' AddressOf binds to this instance, so the callback raises events on the same
                ' proxy object that started the call.
                Me.dummyOperationCompleted = AddressOf Me.OndummyOperationCompleted
            End If
            ' Returns at once without waiting. The result arrives later through
            ' OndummyOperationCompleted, and any failure arrives as Error in the event arguments
            ' rather than as an exception here.
            Me.InvokeAsync("dummy", New Object(-1) {}, Me.dummyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Posted through the SynchronizationContext captured when dummyAsync was called. In a
        ''' Windows Forms or WPF application the handler therefore runs on the UI thread.
        ''' </summary>
        Private Sub OndummyOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result is dropped silently, and so is any exception
            ' the call produced.
            If (Not (Me.dummyCompletedEvent) Is Nothing) Then
                ' InvokeAsync passes its callback an InvokeCompletedEventArgs. The parameter is
                ' typed Object only because SendOrPostCallback requires that signature.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged, so a
                ' handler should look at Error and Cancelled before using the result.
                RaiseEvent dummyCompleted(Me, New dummyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Wrapped style: both inputs travel inside autorizarComprobanteRequest. Outputs come back
        ''' as children of the response wrapper in the order resultado, comprobanteResponse,
        ''' arrayObservaciones, arrayErrores, evento. Unqualified form means those children carry no
        ''' namespace, and changing Form would rename them on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/autorizarComprobante", RequestElementName:="autorizarComprobanteRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function autorizarComprobante(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal comprobanteCAERequest As ComprobanteType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef comprobanteResponse As ComprobanteCAEResponseType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayObservaciones() As CodigoDescripcionType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' results(0) is the return value, and results(1) to results(4) are the ByRef outputs
            ' in declaration order. Adding or reordering a response part shifts every index below,
            ' and the casts then hit the wrong objects.
            Dim results() As Object = Me.Invoke("autorizarComprobante", New Object() {authRequest, comprobanteCAERequest})
            ' CType of Nothing to a class gives Nothing. A response without comprobanteResponse
            ' therefore leaves the caller's variable Nothing and replaces whatever it held before
            ' the call.
            comprobanteResponse = CType(results(1),ComprobanteCAEResponseType)
            ' Observations and errors are separate arrays. Either can be Nothing when the response
            ' has no such element, so check before looping.
            arrayObservaciones = CType(results(2),CodigoDescripcionType())
            ' Assigned even when the service reports no errors, so an array the caller passed in
            ' is always replaced, by Nothing when the element is absent.
            arrayErrores = CType(results(3),CodigoDescripcionType())
            ' evento is a single item, not an array, taken from the last response index.
            evento = CType(results(4),CodigoDescripcionType)
            ' The status at index 0 is returned only after every ByRef output is written. If an
            ' earlier cast throws, the return is never reached, and outputs already assigned stay
            ' changed.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' Gives no state object, so handlers receive Nothing as UserState and must tell such calls
        ''' apart by other means.
        ''' </summary>
        Public Overloads Sub autorizarComprobanteAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAERequest As ComprobanteType)
            ' Same argument order as the blocking call. Only userState is added at the end.
            Me.autorizarComprobanteAsync(authRequest, comprobanteCAERequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Only the two request values are sent. The outputs arrive through the Completed event,
        ''' whose results keep the same index order as the blocking call.
        ''' </summary>
        Public Overloads Sub autorizarComprobanteAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAERequest As ComprobanteType, ByVal userState As Object)
            ' The test runs on every call, but the assignment happens only the first time. Later
            ' calls reuse the existing delegate.
            If (Me.autorizarComprobanteOperationCompleted Is Nothing) Then
                ' Binding to this instance keeps authorization completions on the proxy that sent
                ' them.
                Me.autorizarComprobanteOperationCompleted = AddressOf Me.OnautorizarComprobanteOperationCompleted
            End If
            ' The request array must list the inputs in the order the request wrapper declares
            ' them, authRequest first, exactly as in the blocking call.
            Me.InvokeAsync("autorizarComprobante", New Object() {authRequest, comprobanteCAERequest}, Me.autorizarComprobanteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished autorizarComprobanteAsync call, on the context captured when that
        ''' call started.
        ''' </summary>
        Private Sub OnautorizarComprobanteOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the outcome of the authorization, including any error, is lost.
            ' Anything relying on the async form needs the handler attached before calling.
            If (Not (Me.autorizarComprobanteCompletedEvent) Is Nothing) Then
                ' The cast is needed to reach Results, which the typed args constructor receives
                ' in the same index order as the blocking call's results.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args object wraps the results array as is; resultado is not decoded here.
                RaiseEvent autorizarComprobanteCompleted(Me, New autorizarComprobanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The response order is CAEAResponse, arrayErrores, evento. There is no observations
        ''' array, so results has only three entries.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/solicitarCAEA", RequestElementName:="solicitarCAEARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function solicitarCAEA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal solicitudCAEA As SolicitudCAEAType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("CAEAResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> CAEAResponseType
            ' solicitudCAEA is the only request input besides authRequest. Its contents go out as
            ' they are, without any checks here.
            Dim results() As Object = Me.Invoke("solicitarCAEA", New Object() {authRequest, solicitudCAEA})
            ' Index 1 here, not 3 as in autorizarComprobante, because this response has neither a
            ' comprobante part nor observations ahead of the errors.
            arrayErrores = CType(results(1),CodigoDescripcionType())
            ' evento closes the three-entry response at index 2.
            evento = CType(results(2),CodigoDescripcionType)
            ' CAEAResponse is a class, so a response without it returns Nothing. Callers should
            ' check arrayErrores before using the result.
            Return CType(results(0),CAEAResponseType)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState to the three-argument overload.
        ''' </summary>
        Public Overloads Sub solicitarCAEAAsync(ByVal authRequest As AuthRequestType, ByVal solicitudCAEA As SolicitudCAEAType)
            ' The same two inputs and order as the blocking solicitarCAEA.
            Me.solicitarCAEAAsync(authRequest, solicitudCAEA, Nothing)
        End Sub
        
        ''' <summary>
        ''' Shares the userState rule of the other Async methods: a non-null state object may belong
        ''' to only one outstanding call at a time.
        ''' </summary>
        Public Overloads Sub solicitarCAEAAsync(ByVal authRequest As AuthRequestType, ByVal solicitudCAEA As SolicitudCAEAType, ByVal userState As Object)
            ' The delegate is created lazily, the first time solicitarCAEAAsync runs on this
            ' instance.
            If (Me.solicitarCAEAOperationCompleted Is Nothing) Then
                ' Bound to this instance's handler, so the event fires on the proxy that sent the
                ' request.
                Me.solicitarCAEAOperationCompleted = AddressOf Me.OnsolicitarCAEAOperationCompleted
            End If
            ' The request array mirrors the blocking call: authRequest first, then solicitudCAEA.
            Me.InvokeAsync("solicitarCAEA", New Object() {authRequest, solicitudCAEA}, Me.solicitarCAEAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs on the context captured when solicitarCAEAAsync started.
        ''' </summary>
        Private Sub OnsolicitarCAEAOperationCompleted(ByVal arg As Object)
            ' Checks the event's backing delegate field directly. With no handler attached, the
            ' args object is never built and the outcome is dropped.
            If (Not (Me.solicitarCAEACompletedEvent) Is Nothing) Then
                ' InvokeAsync hands this callback an InvokeCompletedEventArgs, and the cast
                ' exposes its Results, Error, Cancelled and UserState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The three results reach the handler in the blocking method's order:
                ' CAEAResponse, errors, evento.
                RaiseEvent solicitarCAEACompleted(Me, New solicitarCAEACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The request is the same ComprobanteType as in autorizarComprobante, but it is sent under
        ''' informarComprobanteCAEARequest. The response adds fechaProceso ahead of the comprobante
        ''' response, so every later index is one higher than in autorizarComprobante.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/informarComprobanteCAEA", RequestElementName:="informarComprobanteCAEARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function informarComprobanteCAEA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal comprobanteCAEARequest As ComprobanteType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByRef fechaProceso As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef comprobanteCAEAResponse As ComprobanteCAEAResponseType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayObservaciones() As CodigoDescripcionType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' Only the two inputs are sent even though six values come back. ByRef outputs here
            ' are not part of the request, unlike CAEA in informarCAEANoUtilizado.
            Dim results() As Object = Me.Invoke("informarComprobanteCAEA", New Object() {authRequest, comprobanteCAEARequest})
            ' fechaProceso uses DataType "date", so it arrives with a zero time of day.
            fechaProceso = CType(results(1),Date)
            ' If this element is absent the cast gives Nothing, and the caller's variable is
            ' overwritten with it.
            comprobanteCAEAResponse = CType(results(2),ComprobanteCAEAResponseType)
            ' Observations sit at index 3 here, one past their position in autorizarComprobante
            ' because fechaProceso comes first.
            arrayObservaciones = CType(results(3),CodigoDescripcionType())
            ' Errors at index 4. Either array can be Nothing independently of the other.
            arrayErrores = CType(results(4),CodigoDescripcionType())
            ' evento is the last of the six entries.
            evento = CType(results(5),CodigoDescripcionType)
            ' The status at index 0 is returned after all five ByRef outputs have been assigned.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' Forwards with no state object, so UserState is Nothing in the handler.
        ''' </summary>
        Public Overloads Sub informarComprobanteCAEAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAEARequest As ComprobanteType)
            ' Same input order as the blocking informarComprobanteCAEA.
            Me.informarComprobanteCAEAAsync(authRequest, comprobanteCAEARequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' The response's fechaProceso and comprobante data reach the handler through the event
        ''' arguments, in the same order as results in the blocking method.
        ''' </summary>
        Public Overloads Sub informarComprobanteCAEAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAEARequest As ComprobanteType, ByVal userState As Object)
            ' Lazily creates the delegate on the first Async call of this operation.
            If (Me.informarComprobanteCAEAOperationCompleted Is Nothing) Then
                ' Routes completions to OninformarComprobanteCAEAOperationCompleted on this
                ' instance.
                Me.informarComprobanteCAEAOperationCompleted = AddressOf Me.OninformarComprobanteCAEAOperationCompleted
            End If
            ' The request array holds authRequest then comprobanteCAEARequest, matching the
            ' blocking call.
            Me.InvokeAsync("informarComprobanteCAEA", New Object() {authRequest, comprobanteCAEARequest}, Me.informarComprobanteCAEAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished informarComprobanteCAEAAsync call.
        ''' </summary>
        Private Sub OninformarComprobanteCAEAOperationCompleted(ByVal arg As Object)
            ' With no subscriber the result and any error are discarded here.
            If (Not (Me.informarComprobanteCAEACompletedEvent) Is Nothing) Then
                ' The cast is needed because SendOrPostCallback delivers its argument as Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The six results pass through in blocking-call order, with fechaProceso at index
                ' 1.
                RaiseEvent informarComprobanteCAEACompleted(Me, New informarComprobanteCAEACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A Sub rather than a Function because the first response part, numeroComprobante, is
        ''' optional and needs a companion Specified flag. Here results(0) is that number, not a
        ''' status.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarUltimoComprobanteAutorizado", RequestElementName:="consultarUltimoComprobanteAutorizadoRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub consultarUltimoComprobanteAutorizado(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal consultaUltimoComprobanteAutorizadoRequest As ConsultaUltimoComprobanteAutorizadoRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef numeroComprobante As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlIgnoreAttribute()> ByRef numeroComprobanteSpecified As Boolean, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType)
            ' No return value is read. All four entries of results map to ByRef outputs, starting
            ' at index 0.
            Dim results() As Object = Me.Invoke("consultarUltimoComprobanteAutorizado", New Object() {authRequest, consultaUltimoComprobanteAutorizadoRequest})
            ' A Long cannot hold Nothing. When the response has no numeroComprobante this reads 0,
            ' so only numeroComprobanteSpecified tells a real 0 apart from a missing value.
            numeroComprobante = CType(results(0),Long)
            ' XmlIgnore keeps this flag off the wire. It only reports whether numeroComprobante
            ' was present in the response.
            numeroComprobanteSpecified = CType(results(1),Boolean)
            ' Errors are at index 2 because the number and its flag take the first two slots.
            arrayErrores = CType(results(2),CodigoDescripcionType())
            ' evento is last, at index 3.
            evento = CType(results(3),CodigoDescripcionType)
        End Sub
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarUltimoComprobanteAutorizadoAsync(ByVal authRequest As AuthRequestType, ByVal consultaUltimoComprobanteAutorizadoRequest As ConsultaUltimoComprobanteAutorizadoRequestType)
            ' Inputs pass unchanged to the three-argument overload.
            Me.consultarUltimoComprobanteAutorizadoAsync(authRequest, consultaUltimoComprobanteAutorizadoRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' The number and its Specified flag come back through the event arguments. The same rule
        ''' applies there: check presence before trusting a 0.
        ''' </summary>
        Public Overloads Sub consultarUltimoComprobanteAutorizadoAsync(ByVal authRequest As AuthRequestType, ByVal consultaUltimoComprobanteAutorizadoRequest As ConsultaUltimoComprobanteAutorizadoRequestType, ByVal userState As Object)
            ' The delegate is built once and then reused for every later call of this operation.
            If (Me.consultarUltimoComprobanteAutorizadoOperationCompleted Is Nothing) Then
                ' Bound to this instance, so the completion event is raised on this proxy.
                Me.consultarUltimoComprobanteAutorizadoOperationCompleted = AddressOf Me.OnconsultarUltimoComprobanteAutorizadoOperationCompleted
            End If
            ' Sends the same two inputs as the blocking method.
            Me.InvokeAsync("consultarUltimoComprobanteAutorizado", New Object() {authRequest, consultaUltimoComprobanteAutorizadoRequest}, Me.consultarUltimoComprobanteAutorizadoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarUltimoComprobanteAutorizadoAsync call.
        ''' </summary>
        Private Sub OnconsultarUltimoComprobanteAutorizadoOperationCompleted(ByVal arg As Object)
            ' Skips building the args when nothing is subscribed.
            If (Not (Me.consultarUltimoComprobanteAutorizadoCompletedEvent) Is Nothing) Then
                ' Converts the Object argument back to the completion args that InvokeAsync
                ' supplied.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The number and its Specified flag reach the handler as the first two results,
                ' with no conversion here.
                RaiseEvent consultarUltimoComprobanteAutorizadoCompleted(Me, New consultarUltimoComprobanteAutorizadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the stored comprobante as a ComprobanteType, the same type used for requests.
        ''' That lets a queried document be inspected with the same code that builds outgoing ones.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarComprobante", RequestElementName:="consultarComprobanteRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarComprobante(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal consultaComprobanteRequest As ConsultaComprobanteRequestType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayObservaciones() As CodigoDescripcionType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("comprobante", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ComprobanteType
            ' results(0) is the comprobante, then observations, errors and evento at 1 to 3.
            Dim results() As Object = Me.Invoke("consultarComprobante", New Object() {authRequest, consultaComprobanteRequest})
            ' Observations at index 1, since the comprobante itself takes index 0.
            arrayObservaciones = CType(results(1),CodigoDescripcionType())
            ' Errors at index 2. Nothing when the response carries none.
            arrayErrores = CType(results(2),CodigoDescripcionType())
            ' evento at index 3, the last entry.
            evento = CType(results(3),CodigoDescripcionType)
            ' The comprobante is returned after all ByRef outputs are written. A missing element
            ' returns Nothing.
            Return CType(results(0),ComprobanteType)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarComprobanteAsync(ByVal authRequest As AuthRequestType, ByVal consultaComprobanteRequest As ConsultaComprobanteRequestType)
            ' Same input order as the blocking consultarComprobante.
            Me.consultarComprobanteAsync(authRequest, consultaComprobanteRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking. Completion arrives through
        ''' consultarComprobanteCompleted.
        ''' </summary>
        Public Overloads Sub consultarComprobanteAsync(ByVal authRequest As AuthRequestType, ByVal consultaComprobanteRequest As ConsultaComprobanteRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarComprobanteOperationCompleted Is Nothing) Then
                ' Bound to this proxy instance.
                Me.consultarComprobanteOperationCompleted = AddressOf Me.OnconsultarComprobanteOperationCompleted
            End If
            ' The request array mirrors the blocking call's inputs.
            Me.InvokeAsync("consultarComprobante", New Object() {authRequest, consultaComprobanteRequest}, Me.consultarComprobanteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarComprobanteAsync call.
        ''' </summary>
        Private Sub OnconsultarComprobanteOperationCompleted(ByVal arg As Object)
            ' No handler means no args object and a discarded outcome.
            If (Not (Me.consultarComprobanteCompletedEvent) Is Nothing) Then
                ' Recovers the completion args from the Object parameter.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The comprobante and the other outputs reach the handler through Results in
                ' blocking-call order.
                RaiseEvent consultarComprobanteCompleted(Me, New consultarComprobanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Catalog queries send only authRequest and return just the list plus evento. There is no
        ''' arrayErrores; a SOAP fault from the service surfaces as a SoapException thrown by
        ''' Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarTiposComprobante", RequestElementName:="consultarTiposComprobanteRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarTiposComprobante(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayTiposComprobante", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' results(0) is the list and results(1) is evento. The list can be Nothing when the
            ' response has no arrayTiposComprobante element.
            Dim results() As Object = Me.Invoke("consultarTiposComprobante", New Object() {authRequest})
            ' evento is read before the list, but both come from the same results array, so the
            ' order of these two reads does not matter.
            evento = CType(results(1),CodigoDescripcionType)
            ' The list is returned as is. Callers must check it for Nothing before iterating.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarTiposComprobanteAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is sent for catalog queries.
            Me.consultarTiposComprobanteAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Catalog Async overloads take only authRequest and the state object.
        ''' </summary>
        Public Overloads Sub consultarTiposComprobanteAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate for this catalog.
            If (Me.consultarTiposComprobanteOperationCompleted Is Nothing) Then
                ' Bound to this instance's handler.
                Me.consultarTiposComprobanteOperationCompleted = AddressOf Me.OnconsultarTiposComprobanteOperationCompleted
            End If
            ' A one-element request array holding authRequest.
            Me.InvokeAsync("consultarTiposComprobante", New Object() {authRequest}, Me.consultarTiposComprobanteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarTiposComprobanteAsync call.
        ''' </summary>
        Private Sub OnconsultarTiposComprobanteOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the catalog list is dropped.
            If (Not (Me.consultarTiposComprobanteCompletedEvent) Is Nothing) Then
                ' Casts the Object argument back to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The list and evento reach the handler at indices 0 and 1.
                RaiseEvent consultarTiposComprobanteCompleted(Me, New consultarTiposComprobanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same catalog shape as consultarTiposComprobante. The list is read from
        ''' arrayTiposDocumento with codigoDescripcion items, and evento follows it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarTiposDocumento", RequestElementName:="consultarTiposDocumentoRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarTiposDocumento(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayTiposDocumento", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' Only authRequest is sent, wrapped in consultarTiposDocumentoRequest.
            Dim results() As Object = Me.Invoke("consultarTiposDocumento", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' The list at index 0 can be Nothing when the element is absent.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarTiposDocumentoAsync(ByVal authRequest As AuthRequestType)
            ' Passes authRequest through unchanged.
            Me.consultarTiposDocumentoAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the catalog query without blocking.
        ''' </summary>
        Public Overloads Sub consultarTiposDocumentoAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarTiposDocumentoOperationCompleted Is Nothing) Then
                ' Bound to this proxy instance.
                Me.consultarTiposDocumentoOperationCompleted = AddressOf Me.OnconsultarTiposDocumentoOperationCompleted
            End If
            ' A one-element request array, as in the blocking call.
            Me.InvokeAsync("consultarTiposDocumento", New Object() {authRequest}, Me.consultarTiposDocumentoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarTiposDocumentoAsync call.
        ''' </summary>
        Private Sub OnconsultarTiposDocumentoOperationCompleted(ByVal arg As Object)
            ' Skips the event entirely when nobody subscribes.
            If (Not (Me.consultarTiposDocumentoCompletedEvent) Is Nothing) Then
                ' Recovers the completion args from the Object parameter.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' List and evento reach the handler unchanged.
                RaiseEvent consultarTiposDocumentoCompleted(Me, New consultarTiposDocumentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same catalog shape again. The list comes from arrayAlicuotasIVA, and each
        ''' codigoDescripcion item becomes a CodigoDescripcionType.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarAlicuotasIVA", RequestElementName:="consultarAlicuotasIVARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarAlicuotasIVA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayAlicuotasIVA", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' Sends only authRequest.
            Dim results() As Object = Me.Invoke("consultarAlicuotasIVA", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' The list at index 0 may be Nothing.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarAlicuotasIVAAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is passed on.
            Me.consultarAlicuotasIVAAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking.
        ''' </summary>
        Public Overloads Sub consultarAlicuotasIVAAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarAlicuotasIVAOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarAlicuotasIVAOperationCompleted = AddressOf Me.OnconsultarAlicuotasIVAOperationCompleted
            End If
            ' A one-element request array.
            Me.InvokeAsync("consultarAlicuotasIVA", New Object() {authRequest}, Me.consultarAlicuotasIVAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarAlicuotasIVAAsync call.
        ''' </summary>
        Private Sub OnconsultarAlicuotasIVAOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is dropped here.
            If (Not (Me.consultarAlicuotasIVACompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results pass through in the blocking order.
                RaiseEvent consultarAlicuotasIVACompleted(Me, New consultarAlicuotasIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same catalog shape. The list is read from arrayCondicionesIVA.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarCondicionesIVA", RequestElementName:="consultarCondicionesIVARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarCondicionesIVA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayCondicionesIVA", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' Sends only authRequest.
            Dim results() As Object = Me.Invoke("consultarCondicionesIVA", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' The list at index 0 may be Nothing.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarCondicionesIVAAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is passed on.
            Me.consultarCondicionesIVAAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking.
        ''' </summary>
        Public Overloads Sub consultarCondicionesIVAAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarCondicionesIVAOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarCondicionesIVAOperationCompleted = AddressOf Me.OnconsultarCondicionesIVAOperationCompleted
            End If
            ' A one-element request array.
            Me.InvokeAsync("consultarCondicionesIVA", New Object() {authRequest}, Me.consultarCondicionesIVAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarCondicionesIVAAsync call.
        ''' </summary>
        Private Sub OnconsultarCondicionesIVAOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is dropped here.
            If (Not (Me.consultarCondicionesIVACompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results pass through in the blocking order.
                RaiseEvent consultarCondicionesIVACompleted(Me, New consultarCondicionesIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Items are CodigoDescripcionStringType, unlike the other catalogs, which use
        ''' CodigoDescripcionType. evento keeps the common type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarMonedas", RequestElementName:="consultarMonedasRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarMonedas(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayMonedas", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionStringType()
            ' Sends only authRequest, like the other catalogs.
            Dim results() As Object = Me.Invoke("consultarMonedas", New Object() {authRequest})
            ' evento keeps the common type even here, so it can be handled by the same code as the
            ' other operations' evento.
            evento = CType(results(1),CodigoDescripcionType)
            ' The list is cast to the string-coded item type. Casting it to
            ' CodigoDescripcionType() instead would throw InvalidCastException.
            Return CType(results(0),CodigoDescripcionStringType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarMonedasAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is passed on.
            Me.consultarMonedasAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the currency list query without blocking.
        ''' </summary>
        Public Overloads Sub consultarMonedasAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarMonedasOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarMonedasOperationCompleted = AddressOf Me.OnconsultarMonedasOperationCompleted
            End If
            ' A one-element request array.
            Me.InvokeAsync("consultarMonedas", New Object() {authRequest}, Me.consultarMonedasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarMonedasAsync call.
        ''' </summary>
        Private Sub OnconsultarMonedasOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the currency list is dropped.
            If (Not (Me.consultarMonedasCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The list keeps its CodigoDescripcionStringType items in the results passed on.
                RaiseEvent consultarMonedasCompleted(Me, New consultarMonedasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same Sub-with-Specified shape as consultarUltimoComprobanteAutorizado. The rate comes
        ''' back as a Decimal, which keeps its decimal digits without binary rounding.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarCotizacionMoneda", RequestElementName:="consultarCotizacionMonedaRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub consultarCotizacionMoneda(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal codigoMoneda As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef cotizacionMoneda As Decimal, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlIgnoreAttribute()> ByRef cotizacionMonedaSpecified As Boolean, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType)
            ' codigoMoneda goes out as plain text exactly as passed. A Nothing value leaves the
            ' element out of the request rather than sending an empty one.
            Dim results() As Object = Me.Invoke("consultarCotizacionMoneda", New Object() {authRequest, codigoMoneda})
            ' A missing rate reads as 0. Check cotizacionMonedaSpecified before treating the value
            ' as a real rate, otherwise an amount converted with it becomes 0.
            cotizacionMoneda = CType(results(0),Decimal)
            ' Read from index 1 and never sent, because the request array above holds only
            ' authRequest and codigoMoneda.
            cotizacionMonedaSpecified = CType(results(1),Boolean)
            ' Errors at index 2, after the rate and its flag.
            arrayErrores = CType(results(2),CodigoDescripcionType())
            ' evento at index 3, the last entry.
            evento = CType(results(3),CodigoDescripcionType)
        End Sub
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarCotizacionMonedaAsync(ByVal authRequest As AuthRequestType, ByVal codigoMoneda As String)
            ' Passes authRequest and codigoMoneda unchanged.
            Me.consultarCotizacionMonedaAsync(authRequest, codigoMoneda, Nothing)
        End Sub
        
        ''' <summary>
        ''' codigoMoneda is copied into the request array now, so changing the caller's string
        ''' afterwards does not affect the call in flight.
        ''' </summary>
        Public Overloads Sub consultarCotizacionMonedaAsync(ByVal authRequest As AuthRequestType, ByVal codigoMoneda As String, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarCotizacionMonedaOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarCotizacionMonedaOperationCompleted = AddressOf Me.OnconsultarCotizacionMonedaOperationCompleted
            End If
            ' Same two inputs, in the same order, as the blocking call.
            Me.InvokeAsync("consultarCotizacionMoneda", New Object() {authRequest, codigoMoneda}, Me.consultarCotizacionMonedaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarCotizacionMonedaAsync call.
        ''' </summary>
        Private Sub OnconsultarCotizacionMonedaOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the rate is dropped.
            If (Not (Me.consultarCotizacionMonedaCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The rate and its Specified flag reach the handler as the first two results. The
                ' same presence check applies there.
                RaiseEvent consultarCotizacionMonedaCompleted(Me, New consultarCotizacionMonedaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same catalog shape. The list is read from arrayUnidadesMedida as CodigoDescripcionType
        ''' items.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarUnidadesMedida", RequestElementName:="consultarUnidadesMedidaRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarUnidadesMedida(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayUnidadesMedida", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' Sends only authRequest.
            Dim results() As Object = Me.Invoke("consultarUnidadesMedida", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' The list at index 0 may be Nothing.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarUnidadesMedidaAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is passed on.
            Me.consultarUnidadesMedidaAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking.
        ''' </summary>
        Public Overloads Sub consultarUnidadesMedidaAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarUnidadesMedidaOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarUnidadesMedidaOperationCompleted = AddressOf Me.OnconsultarUnidadesMedidaOperationCompleted
            End If
            ' A one-element request array.
            Me.InvokeAsync("consultarUnidadesMedida", New Object() {authRequest}, Me.consultarUnidadesMedidaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarUnidadesMedidaAsync call.
        ''' </summary>
        Private Sub OnconsultarUnidadesMedidaOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is dropped here.
            If (Not (Me.consultarUnidadesMedidaCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results pass through in the blocking order.
                RaiseEvent consultarUnidadesMedidaCompleted(Me, New consultarUnidadesMedidaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same catalog shape. The list is read from arrayTiposTributo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarTiposTributo", RequestElementName:="consultarTiposTributoRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarTiposTributo(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayTiposTributo", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' Sends only authRequest.
            Dim results() As Object = Me.Invoke("consultarTiposTributo", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' The list at index 0 may be Nothing.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarTiposTributoAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is passed on.
            Me.consultarTiposTributoAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking.
        ''' </summary>
        Public Overloads Sub consultarTiposTributoAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarTiposTributoOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarTiposTributoOperationCompleted = AddressOf Me.OnconsultarTiposTributoOperationCompleted
            End If
            ' A one-element request array.
            Me.InvokeAsync("consultarTiposTributo", New Object() {authRequest}, Me.consultarTiposTributoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarTiposTributoAsync call.
        ''' </summary>
        Private Sub OnconsultarTiposTributoOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is dropped here.
            If (Not (Me.consultarTiposTributoCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results pass through in the blocking order.
                RaiseEvent consultarTiposTributoCompleted(Me, New consultarTiposTributoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Items are read from puntoVenta elements rather than codigoDescripcion.
        ''' consultarPuntosVentaCAE and consultarPuntosVentaCAEA share this exact shape and differ
        ''' only in the action they call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarPuntosVenta", RequestElementName:="consultarPuntosVentaRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarPuntosVenta(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayPuntosVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("puntoVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> PuntoVentaType()
            ' Sends only authRequest.
            Dim results() As Object = Me.Invoke("consultarPuntosVenta", New Object() {authRequest})
            ' evento at index 1, as in the codigoDescripcion catalogs.
            evento = CType(results(1),CodigoDescripcionType)
            ' Cast to PuntoVentaType(). A missing arrayPuntosVenta gives Nothing rather than an
            ' empty array.
            Return CType(results(0),PuntoVentaType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is passed on.
            Me.consultarPuntosVentaAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarPuntosVentaOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarPuntosVentaOperationCompleted = AddressOf Me.OnconsultarPuntosVentaOperationCompleted
            End If
            ' A one-element request array.
            Me.InvokeAsync("consultarPuntosVenta", New Object() {authRequest}, Me.consultarPuntosVentaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarPuntosVentaAsync call.
        ''' </summary>
        Private Sub OnconsultarPuntosVentaOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the list is dropped.
            If (Not (Me.consultarPuntosVentaCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The point-of-sale list and evento reach the handler unchanged.
                RaiseEvent consultarPuntosVentaCompleted(Me, New consultarPuntosVentaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Identical in shape to consultarPuntosVenta. Only the action URI and request wrapper
        ''' differ, so the name alone selects which list the service returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarPuntosVentaCAE", RequestElementName:="consultarPuntosVentaCAERequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarPuntosVentaCAE(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayPuntosVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("puntoVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> PuntoVentaType()
            ' The only difference from consultarPuntosVenta at run time is this operation name.
            Dim results() As Object = Me.Invoke("consultarPuntosVentaCAE", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' The list at index 0 may be Nothing.
            Return CType(results(0),PuntoVentaType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaCAEAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is passed on.
            Me.consultarPuntosVentaCAEAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaCAEAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Uses its own delegate field, so its completions never reach the consultarPuntosVenta
            ' handler.
            If (Me.consultarPuntosVentaCAEOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarPuntosVentaCAEOperationCompleted = AddressOf Me.OnconsultarPuntosVentaCAEOperationCompleted
            End If
            ' A one-element request array.
            Me.InvokeAsync("consultarPuntosVentaCAE", New Object() {authRequest}, Me.consultarPuntosVentaCAEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarPuntosVentaCAEAsync call.
        ''' </summary>
        Private Sub OnconsultarPuntosVentaCAEOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the list is dropped.
            If (Not (Me.consultarPuntosVentaCAECompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results pass through in the blocking order.
                RaiseEvent consultarPuntosVentaCAECompleted(Me, New consultarPuntosVentaCAECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Identical in shape to consultarPuntosVentaCAE.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarPuntosVentaCAEA", RequestElementName:="consultarPuntosVentaCAEARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarPuntosVentaCAEA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayPuntosVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("puntoVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> PuntoVentaType()
            ' Only the operation name separates this call from the other two point-of-sale
            ' queries.
            Dim results() As Object = Me.Invoke("consultarPuntosVentaCAEA", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' The list at index 0 may be Nothing.
            Return CType(results(0),PuntoVentaType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaCAEAAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is passed on.
            Me.consultarPuntosVentaCAEAAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaCAEAAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarPuntosVentaCAEAOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarPuntosVentaCAEAOperationCompleted = AddressOf Me.OnconsultarPuntosVentaCAEAOperationCompleted
            End If
            ' A one-element request array.
            Me.InvokeAsync("consultarPuntosVentaCAEA", New Object() {authRequest}, Me.consultarPuntosVentaCAEAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarPuntosVentaCAEAAsync call.
        ''' </summary>
        Private Sub OnconsultarPuntosVentaCAEAOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the list is dropped.
            If (Not (Me.consultarPuntosVentaCAEACompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results pass through in the blocking order.
                RaiseEvent consultarPuntosVentaCAEACompleted(Me, New consultarPuntosVentaCAEACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CAEA is ByRef. It is sent in the request and then replaced by the value the response
        ''' carries.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/informarCAEANoUtilizado", RequestElementName:="informarCAEANoUtilizadoRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function informarCAEANoUtilizado(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef CAEA As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByRef fechaProceso As Date, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' Boxing copies CAEA into the array, so the request carries the value held at this
            ' moment. The ByRef overwrite comes only after Invoke returns. For example, passing
            ' 500 sends 500, and the variable then takes whatever the response echoes.
            Dim results() As Object = Me.Invoke("informarCAEANoUtilizado", New Object() {authRequest, CAEA})
            ' Overwrites the caller's variable with the CAEA taken from the response. If the
            ' response lacks it, the variable ends up 0, so keep a copy when the original is
            ' needed afterwards.
            CAEA = CType(results(1),Long)
            ' Read as xs:date, so the time part is always midnight.
            fechaProceso = CType(results(2),Date)
            ' Errors at index 3, after resultado, the echoed CAEA and fechaProceso.
            arrayErrores = CType(results(3),CodigoDescripcionType())
            ' evento at index 4, the last entry.
            evento = CType(results(4),CodigoDescripcionType)
            ' The status is returned after CAEA and fechaProceso have already been overwritten.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub informarCAEANoUtilizadoAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long)
            ' CAEA is already ByVal at this level, so no echo can reach the caller's variable.
            Me.informarCAEANoUtilizadoAsync(authRequest, CAEA, Nothing)
        End Sub
        
        ''' <summary>
        ''' Takes CAEA ByVal here. The echoed value reaches only the event arguments, never the
        ''' caller's variable.
        ''' </summary>
        Public Overloads Sub informarCAEANoUtilizadoAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.informarCAEANoUtilizadoOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.informarCAEANoUtilizadoOperationCompleted = AddressOf Me.OninformarCAEANoUtilizadoOperationCompleted
            End If
            ' CAEA is boxed into the request array here, so later changes to the caller's variable
            ' do not affect the call in flight.
            Me.InvokeAsync("informarCAEANoUtilizado", New Object() {authRequest, CAEA}, Me.informarCAEANoUtilizadoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished informarCAEANoUtilizadoAsync call.
        ''' </summary>
        Private Sub OninformarCAEANoUtilizadoOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the echoed CAEA and the status are lost.
            If (Not (Me.informarCAEANoUtilizadoCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The echoed CAEA sits at index 1 of the results given to the handler.
                RaiseEvent informarCAEANoUtilizadoCompleted(Me, New informarCAEANoUtilizadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both CAEA and numeroPuntoVenta are ByRef. Both are sent and then replaced from
        ''' results(1) and results(2), so the caller's variables hold whatever the service echoes
        ''' back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/informarCAEANoUtilizadoPtoVta", RequestElementName:="informarCAEANoUtilizadoPtoVtaRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function informarCAEANoUtilizadoPtoVta(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef CAEA As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef numeroPuntoVenta As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByRef fechaProceso As Date, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' Three inputs in the order authRequest, CAEA, numeroPuntoVenta, which must match the
            ' request wrapper's element order.
            Dim results() As Object = Me.Invoke("informarCAEANoUtilizadoPtoVta", New Object() {authRequest, CAEA, numeroPuntoVenta})
            ' If results(1) holds Nothing, the cast gives 0 and the caller's CAEA becomes 0.
            CAEA = CType(results(1),Long)
            ' An Integer, unlike the Long used for CAEA. A point-of-sale number that does not fit
            ' in Integer makes this cast throw.
            numeroPuntoVenta = CType(results(2),Integer)
            ' If results(3) holds Nothing, the cast gives the default Date value rather than
            ' throwing.
            fechaProceso = CType(results(3),Date)
            ' Errors at index 4, one later than in informarCAEANoUtilizado because of the extra
            ' point-of-sale number.
            arrayErrores = CType(results(4),CodigoDescripcionType())
            ' evento at index 5, the last entry.
            evento = CType(results(5),CodigoDescripcionType)
            ' The status is returned after both ByRef inputs have been replaced.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub informarCAEANoUtilizadoPtoVtaAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long, ByVal numeroPuntoVenta As Integer)
            ' Passes CAEA and numeroPuntoVenta by value, so the caller's copies stay as they were.
            Me.informarCAEANoUtilizadoPtoVtaAsync(authRequest, CAEA, numeroPuntoVenta, Nothing)
        End Sub
        
        ''' <summary>
        ''' Also ByVal for CAEA and numeroPuntoVenta. Unlike the blocking method, the caller's
        ''' variables are left unchanged.
        ''' </summary>
        Public Overloads Sub informarCAEANoUtilizadoPtoVtaAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long, ByVal numeroPuntoVenta As Integer, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.informarCAEANoUtilizadoPtoVtaOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.informarCAEANoUtilizadoPtoVtaOperationCompleted = AddressOf Me.OninformarCAEANoUtilizadoPtoVtaOperationCompleted
            End If
            ' The same three-input order as the blocking call.
            Me.InvokeAsync("informarCAEANoUtilizadoPtoVta", New Object() {authRequest, CAEA, numeroPuntoVenta}, Me.informarCAEANoUtilizadoPtoVtaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished informarCAEANoUtilizadoPtoVtaAsync call.
        ''' </summary>
        Private Sub OninformarCAEANoUtilizadoPtoVtaOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the echoed values and the status are lost.
            If (Not (Me.informarCAEANoUtilizadoPtoVtaCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The echoed CAEA and point-of-sale number are at indices 1 and 2 of the results
                ' given to the handler.
                RaiseEvent informarCAEANoUtilizadoPtoVtaCompleted(Me, New informarCAEANoUtilizadoPtoVtaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the two informar operations, CAEA is ByVal here and is not echoed back.
        ''' results(0) is the list of points of sale, results(1) the errors and results(2) evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarPtosVtaCAEANoInformados", RequestElementName:="consultarPtosVtaCAEANoInformadosRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarPtosVtaCAEANoInformados(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CAEA As Long, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayPuntosVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("puntoVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> PuntoVentaType()
            ' Sends authRequest and the CAEA to check.
            Dim results() As Object = Me.Invoke("consultarPtosVtaCAEANoInformados", New Object() {authRequest, CAEA})
            ' Errors at index 1, right after the list.
            arrayErrores = CType(results(1),CodigoDescripcionType())
            ' evento at index 2.
            evento = CType(results(2),CodigoDescripcionType)
            ' The list at index 0 can be Nothing when no points of sale are returned.
            Return CType(results(0),PuntoVentaType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarPtosVtaCAEANoInformadosAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long)
            ' CAEA passes through unchanged.
            Me.consultarPtosVtaCAEANoInformadosAsync(authRequest, CAEA, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking.
        ''' </summary>
        Public Overloads Sub consultarPtosVtaCAEANoInformadosAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarPtosVtaCAEANoInformadosOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarPtosVtaCAEANoInformadosOperationCompleted = AddressOf Me.OnconsultarPtosVtaCAEANoInformadosOperationCompleted
            End If
            ' The same two inputs as the blocking call.
            Me.InvokeAsync("consultarPtosVtaCAEANoInformados", New Object() {authRequest, CAEA}, Me.consultarPtosVtaCAEANoInformadosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarPtosVtaCAEANoInformadosAsync call.
        ''' </summary>
        Private Sub OnconsultarPtosVtaCAEANoInformadosOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is dropped.
            If (Not (Me.consultarPtosVtaCAEANoInformadosCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' List, errors and evento pass through in the blocking order.
                RaiseEvent consultarPtosVtaCAEANoInformadosCompleted(Me, New consultarPtosVtaCAEANoInformadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up a single CAEA and returns one CAEAResponseType. consultarCAEAEntreFechas
        ''' returns an array of the same type instead.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarCAEA", RequestElementName:="consultarCAEARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarCAEA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CAEA As Long, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("CAEAResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> CAEAResponseType
            ' CAEA is ByVal here, so the caller's variable is never touched.
            Dim results() As Object = Me.Invoke("consultarCAEA", New Object() {authRequest, CAEA})
            ' Errors at index 1.
            arrayErrores = CType(results(1),CodigoDescripcionType())
            ' evento at index 2.
            evento = CType(results(2),CodigoDescripcionType)
            ' Returns Nothing when the response lacks CAEAResponse.
            Return CType(results(0),CAEAResponseType)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarCAEAAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long)
            ' CAEA passes through unchanged.
            Me.consultarCAEAAsync(authRequest, CAEA, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the lookup without blocking.
        ''' </summary>
        Public Overloads Sub consultarCAEAAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarCAEAOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarCAEAOperationCompleted = AddressOf Me.OnconsultarCAEAOperationCompleted
            End If
            ' The same two inputs as the blocking call.
            Me.InvokeAsync("consultarCAEA", New Object() {authRequest, CAEA}, Me.consultarCAEAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarCAEAAsync call.
        ''' </summary>
        Private Sub OnconsultarCAEAOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is dropped.
            If (Not (Me.consultarCAEACompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The single CAEAResponse reaches the handler at index 0.
                RaiseEvent consultarCAEACompleted(Me, New consultarCAEACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both bounds are serialized as xs:date, so any time of day is dropped. A value at 23:59
        ''' goes out as that same day with no time. The result is an array of CAEAResponse items,
        ''' and it can be Nothing when none match.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarCAEAEntreFechas", RequestElementName:="consultarCAEAEntreFechasRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarCAEAEntreFechas(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByVal fechaDesde As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByVal fechaHasta As Date, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayCAEAResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("CAEAResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CAEAResponseType()
            ' Bounds are passed in the order fechaDesde, fechaHasta. Swapping the two arguments
            ' sends a reversed range.
            Dim results() As Object = Me.Invoke("consultarCAEAEntreFechas", New Object() {authRequest, fechaDesde, fechaHasta})
            ' Errors at index 1, after the array of matches.
            arrayErrores = CType(results(1),CodigoDescripcionType())
            ' evento at index 2.
            evento = CType(results(2),CodigoDescripcionType)
            ' Cast to an array of CAEAResponseType, unlike consultarCAEA's single item.
            Return CType(results(0),CAEAResponseType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarCAEAEntreFechasAsync(ByVal authRequest As AuthRequestType, ByVal fechaDesde As Date, ByVal fechaHasta As Date)
            ' Passes both bounds in the same order, fechaDesde first.
            Me.consultarCAEAEntreFechasAsync(authRequest, fechaDesde, fechaHasta, Nothing)
        End Sub
        
        ''' <summary>
        ''' Dates are serialized when the request is built, so their time parts are dropped in the
        ''' async path too.
        ''' </summary>
        Public Overloads Sub consultarCAEAEntreFechasAsync(ByVal authRequest As AuthRequestType, ByVal fechaDesde As Date, ByVal fechaHasta As Date, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarCAEAEntreFechasOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarCAEAEntreFechasOperationCompleted = AddressOf Me.OnconsultarCAEAEntreFechasOperationCompleted
            End If
            ' The dates are boxed into the request array, so later changes to the caller's
            ' variables do not affect this call.
            Me.InvokeAsync("consultarCAEAEntreFechas", New Object() {authRequest, fechaDesde, fechaHasta}, Me.consultarCAEAEntreFechasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarCAEAEntreFechasAsync call.
        ''' </summary>
        Private Sub OnconsultarCAEAEntreFechasOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the matches are dropped.
            If (Not (Me.consultarCAEAEntreFechasCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The array of matches reaches the handler at index 0.
                RaiseEvent consultarCAEAEntreFechasCompleted(Me, New consultarCAEAEntreFechasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter and response layout as autorizarComprobante. Only the action and wrapper
        ''' names differ, so the two methods are interchangeable in shape and easy to confuse when
        ''' calling.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/autorizarAjusteIVA", RequestElementName:="autorizarAjusteIVARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function autorizarAjusteIVA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal comprobanteCAERequest As ComprobanteType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef comprobanteResponse As ComprobanteCAEResponseType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayObservaciones() As CodigoDescripcionType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' Sent under the autorizarAjusteIVA action. Passing the same ComprobanteType as
            ' autorizarComprobante gives the same request layout under another wrapper.
            Dim results() As Object = Me.Invoke("autorizarAjusteIVA", New Object() {authRequest, comprobanteCAERequest})
            ' The comprobante response at index 1, as in autorizarComprobante.
            comprobanteResponse = CType(results(1),ComprobanteCAEResponseType)
            ' Observations at index 2.
            arrayObservaciones = CType(results(2),CodigoDescripcionType())
            ' Errors at index 3.
            arrayErrores = CType(results(3),CodigoDescripcionType())
            ' evento at index 4.
            evento = CType(results(4),CodigoDescripcionType)
            ' The status is returned after all four ByRef outputs are set.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub autorizarAjusteIVAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAERequest As ComprobanteType)
            ' Same input order as the blocking call.
            Me.autorizarAjusteIVAAsync(authRequest, comprobanteCAERequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same request layout as autorizarComprobanteAsync; only the operation name passed to
        ''' InvokeAsync differs.
        ''' </summary>
        Public Overloads Sub autorizarAjusteIVAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAERequest As ComprobanteType, ByVal userState As Object)
            ' Uses its own delegate field, so adjustment completions never reach the
            ' autorizarComprobante handler.
            If (Me.autorizarAjusteIVAOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.autorizarAjusteIVAOperationCompleted = AddressOf Me.OnautorizarAjusteIVAOperationCompleted
            End If
            ' Two-element request array in wrapper order.
            Me.InvokeAsync("autorizarAjusteIVA", New Object() {authRequest, comprobanteCAERequest}, Me.autorizarAjusteIVAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished autorizarAjusteIVAAsync call.
        ''' </summary>
        Private Sub OnautorizarAjusteIVAOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the adjustment outcome is lost.
            If (Not (Me.autorizarAjusteIVACompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The five results pass through in blocking-call order.
                RaiseEvent autorizarAjusteIVACompleted(Me, New autorizarAjusteIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same layout as informarComprobanteCAEA, including fechaProceso at results(1). Only the
        ''' action and the wrapper element differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/informarAjusteIVACAEA", RequestElementName:="informarAjusteIVACAEARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function informarAjusteIVACAEA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal comprobanteCAEARequest As ComprobanteType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByRef fechaProceso As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef comprobanteCAEAResponse As ComprobanteCAEAResponseType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayObservaciones() As CodigoDescripcionType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' Only the two inputs are sent. The five ByRef outputs come from the response.
            Dim results() As Object = Me.Invoke("informarAjusteIVACAEA", New Object() {authRequest, comprobanteCAEARequest})
            ' fechaProceso is declared as xs:date, as in informarComprobanteCAEA.
            fechaProceso = CType(results(1),Date)
            ' The CAEA comprobante response at index 2.
            comprobanteCAEAResponse = CType(results(2),ComprobanteCAEAResponseType)
            ' Observations at index 3.
            arrayObservaciones = CType(results(3),CodigoDescripcionType())
            ' Errors at index 4.
            arrayErrores = CType(results(4),CodigoDescripcionType())
            ' evento at index 5, the last entry.
            evento = CType(results(5),CodigoDescripcionType)
            ' The status is returned after every ByRef output is written.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub informarAjusteIVACAEAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAEARequest As ComprobanteType)
            ' Same input order as the blocking call.
            Me.informarAjusteIVACAEAAsync(authRequest, comprobanteCAEARequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the report without blocking.
        ''' </summary>
        Public Overloads Sub informarAjusteIVACAEAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAEARequest As ComprobanteType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.informarAjusteIVACAEAOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.informarAjusteIVACAEAOperationCompleted = AddressOf Me.OninformarAjusteIVACAEAOperationCompleted
            End If
            ' Two-element request array, as in the blocking call.
            Me.InvokeAsync("informarAjusteIVACAEA", New Object() {authRequest, comprobanteCAEARequest}, Me.informarAjusteIVACAEAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished informarAjusteIVACAEAAsync call.
        ''' </summary>
        Private Sub OninformarAjusteIVACAEAOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the outcome is lost.
            If (Not (Me.informarAjusteIVACAEACompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The six results pass through in blocking-call order.
                RaiseEvent informarAjusteIVACAEACompleted(Me, New informarAjusteIVACAEACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as the other codigoDescripcion catalogs: the list at results(0) and evento at
        ''' results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarTiposDatosAdicionales", RequestElementName:="consultarTiposDatosAdicionalesRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarTiposDatosAdicionales(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayTiposDatosAdicionales", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' Sends only authRequest.
            Dim results() As Object = Me.Invoke("consultarTiposDatosAdicionales", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' The list at index 0 may be Nothing.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarTiposDatosAdicionalesAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is passed on.
            Me.consultarTiposDatosAdicionalesAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking.
        ''' </summary>
        Public Overloads Sub consultarTiposDatosAdicionalesAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarTiposDatosAdicionalesOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarTiposDatosAdicionalesOperationCompleted = AddressOf Me.OnconsultarTiposDatosAdicionalesOperationCompleted
            End If
            ' A one-element request array.
            Me.InvokeAsync("consultarTiposDatosAdicionales", New Object() {authRequest}, Me.consultarTiposDatosAdicionalesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarTiposDatosAdicionalesAsync call.
        ''' </summary>
        Private Sub OnconsultarTiposDatosAdicionalesOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is dropped.
            If (Not (Me.consultarTiposDatosAdicionalesCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results pass through in the blocking order.
                RaiseEvent consultarTiposDatosAdicionalesCompleted(Me, New consultarTiposDatosAdicionalesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other catalogs, this one also returns arrayErrores at results(1). evento
        ''' moves to results(2), and the items are actividad elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarActividadesVigentes", RequestElementName:="consultarActividadesVigentesRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarActividadesVigentes(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayActividades", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("actividad", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ActividadVigenteType()
            ' Sends only authRequest, yet three values come back.
            Dim results() As Object = Me.Invoke("consultarActividadesVigentes", New Object() {authRequest})
            ' Errors at index 1. Copying the two-entry catalog pattern here would read the wrong
            ' slot.
            arrayErrores = CType(results(1),CodigoDescripcionType())
            ' evento at index 2.
            evento = CType(results(2),CodigoDescripcionType)
            ' The activity list at index 0, cast to ActividadVigenteType(), which may be Nothing.
            Return CType(results(0),ActividadVigenteType())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarActividadesVigentesAsync(ByVal authRequest As AuthRequestType)
            ' Only authRequest is passed on.
            Me.consultarActividadesVigentesAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking.
        ''' </summary>
        Public Overloads Sub consultarActividadesVigentesAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' Lazily creates the completion delegate.
            If (Me.consultarActividadesVigentesOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.consultarActividadesVigentesOperationCompleted = AddressOf Me.OnconsultarActividadesVigentesOperationCompleted
            End If
            ' A one-element request array.
            Me.InvokeAsync("consultarActividadesVigentes", New Object() {authRequest}, Me.consultarActividadesVigentesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished consultarActividadesVigentesAsync call.
        ''' </summary>
        Private Sub OnconsultarActividadesVigentesOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is dropped.
            If (Not (Me.consultarActividadesVigentesCompletedEvent) Is Nothing) Then
                ' Casts the Object argument to the completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' List, errors and evento pass through in the blocking order.
                RaiseEvent consultarActividadesVigentesCompleted(Me, New consultarActividadesVigentesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the outstanding call that was started with this same userState. Its Completed
        ''' event still fires, with Cancelled set to True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Exposes the base CancelAsync, which HttpWebClientProtocol declares as protected, as
            ' a public member. Callers outside the class can cancel only through this wrapper.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether the endpoint counts as local for the credential rules. Nothing or an
        ''' empty string gives False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' The Is test compares references, not contents.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A missing endpoint counts as not local, so the constructor marks the credential
                ' choice as explicit.
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string. The
            ' constructor and the Url setter both call this, so such a value fails there instead
            ' of at the first request.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both tests must pass. For example, localhost on port 8080 gives True, while
            ' localhost on port 80 fails the port test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' The host match ignores case, so LOCALHOST and localhost both count. A numeric
                ' loopback address does not match this name and falls through to False.
                Return true
            End If
            ' Any other host, or localhost on a port below 1024, ends here.
            Return false
        End Function
    End Class
    
End Namespace
