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
    ''' Client for the service's SOAP 1.1 binding. Every operation can be called two ways: a
    ''' blocking method that returns its outputs through the return value and ByRef parameters, or a
    ''' pair of Async overloads that report through a Completed event. Several async calls can be
    ''' pending on one instance at once, each identified by its userState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MTXCAServiceSoap11Binding", [Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")>  _
    Public Class MTXCAService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks, one per operation. Each stays Nothing until the first async call
        ''' of that operation creates it.
        ''' </summary>
        Private dummyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set and read only by the two autorizarComprobanteAsync overloads. Once created it is
        ''' never reset to Nothing, so the one delegate serves every later asynchronous
        ''' authorization made through this instance.
        ''' </summary>
        Private autorizarComprobanteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled in on the first solicitarCAEAAsync call. The blocking solicitarCAEA never reads
        ''' it, so an instance used only synchronously leaves this field, like all of its
        ''' neighbours, at Nothing.
        ''' </summary>
        Private solicitarCAEAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private informarComprobanteCAEAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The handler behind this field passes on a Sub-based result set, where the first two
        ''' slots hold the number and its Specified flag rather than a return value.
        ''' </summary>
        Private consultarUltimoComprobanteAutorizadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarComprobanteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarTiposComprobanteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarTiposDocumentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarAlicuotasIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarCondicionesIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarMonedasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Serves the rate query. Its completion carries a Decimal and a presence flag, so handlers
        ''' face the same zero-versus-missing question as callers of the blocking method.
        ''' </summary>
        Private consultarCotizacionMonedaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarUnidadesMedidaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarTiposTributoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The three point-of-sale fields are kept apart even though their operations share one
        ''' result shape. Each asynchronous operation therefore keeps its own delegate and raises
        ''' only its own event.
        ''' </summary>
        Private consultarPuntosVentaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarPuntosVentaCAEOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarPuntosVentaCAEAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Used by the single-CAEA "not used" report. It is separate from the per-point-of-sale
        ''' variant below, because the two calls send different argument lists.
        ''' </summary>
        Private informarCAEANoUtilizadoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Paired with informarCAEANoUtilizadoPtoVtaAsync only. That call sends CAEA and
        ''' numeroPuntoVenta, and both come back in the completion results.
        ''' </summary>
        Private informarCAEANoUtilizadoPtoVtaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarPtosVtaCAEANoInformadosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarCAEAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarCAEAEntreFechasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private autorizarAjusteIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private informarAjusteIVACAEAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultarTiposDatosAdicionalesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Last callback field. Declaration order has no effect at runtime; each field is tied to
        ''' its operation only through the AddressOf assignment in the matching Async overload.
        ''' </summary>
        Private consultarActividadesVigentesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were switched on automatically by the constructor
        ''' for a local endpoint. Once it is True, changing Url never alters UseDefaultCredentials
        ''' again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Creates the proxy against the URL held in application settings. For a local endpoint the
        ''' current user's Windows credentials are sent by default. For any other endpoint the
        ''' credentials stay as the base class sets them.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs before the settings URL is read. The shadowed Url setter
            ' on the next line therefore sees the base class's initial URL as the old value. That
            ' value has no localhost host, so the setter leaves the credentials alone on this
            ' first assignment.
            MyBase.New
            ' Assigning Url later overrides this settings value for this instance only.
            Me.Url = My.MySettings.Default.modFiscal_wsmtxcaServicio_MTXCAService
            ' Reads the value back through the getter, which returns the base URL just stored.
            ' Example: an http address on host localhost with port 8080 gives True and takes the
            ' first branch. An https address on a remote host, or localhost on the default port
            ' 80, gives False and takes the Else branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed UseDefaultCredentials setter, which marks the
                ' choice as explicit. The next line then clears the flag so that a later move to a
                ' remote Url can still switch the credentials off. Swapping these two lines would
                ' leave the flag True and keep the current user's credentials on a remote
                ' endpoint.
                Me.UseDefaultCredentials = true
                ' This branch ends with the credentials on and the flag False. That is the only
                ' state in which the Url setter will later switch the credentials off by itself.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote endpoint starts in the explicit state, so later Url changes never touch
                ' the credentials the base class or the caller chose.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This is Shadows, not Overrides. Code that holds this object through a
        ''' SoapHttpClientProtocol or WebClientProtocol reference sets the base Url directly and
        ''' skips the credential check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reading never changes any state. The value is simply the base URL, which an
                ' assignment made through a base-typed reference may also have changed.
                Return MyBase.Url
            End Get
            Set
                ' The old URL is tested through MyBase.Url before the new value is stored, so this
                ' check must stay ahead of the assignment below. Credentials are switched off only
                ' when all of these hold: the old endpoint was local, the constructor turned the
                ' credentials on by itself, and the new endpoint is not local. A choice the caller
                ' made explicitly is kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' The base property is written directly, not through Me.UseDefaultCredentials,
                    ' so the flag stays False. Trace: built on localhost port 8080, the
                    ' credentials are on. Url set to a remote host turns them off. Url set back to
                    ' localhost finds a remote old URL, so the test fails and the credentials stay
                    ' off, because only the constructor turns them on.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Every assignment reaches this line unless the test above threw. AndAlso stops at
                ' the first False, so value is parsed only when the old URL was local and the flag
                ' False. In that case a malformed value throws UriFormatException and the old URL
                ' stays. Otherwise any string is stored unparsed, and the next assignment parses
                ' it as the old URL.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also Shadows, so the explicit-choice flag is updated only when the property is set
        ''' through an MTXCAService reference.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Returns the base value. The Url setter may have switched it off without going
                ' through this property, so the getter can report False even though no caller ever
                ' assigned False.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' An explicit False also sets the flag. A later move from localhost to a remote
                ' host then finds the flag True and skips its own change, which would have set the
                ' same False anyway.
                MyBase.UseDefaultCredentials = value
                ' Any assignment, True or False, counts as explicit and stops the Url setter from
                ' changing the credentials afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Completion events for the async methods. Each is raised only if a handler is attached
        ''' when the call completes; attaching a handler later does not replay earlier results.
        ''' </summary>
        Public Event dummyCompleted As dummyCompletedEventHandler
        
        ''' <summary>
        ''' Handlers are called when the base class posts the completion through the synchronization
        ''' context that was current when the async call started. In a forms application that
        ''' started the call on the UI thread, the handler therefore runs on that thread.
        ''' </summary>
        Public Event autorizarComprobanteCompleted As autorizarComprobanteCompletedEventHandler
        
        Public Event solicitarCAEACompleted As solicitarCAEACompletedEventHandler
        
        Public Event informarComprobanteCAEACompleted As informarComprobanteCAEACompletedEventHandler
        
        ''' <summary>
        ''' The arguments of this event come from a Sub-based operation. They carry the number and
        ''' its Specified flag in the first two result slots rather than a single return value.
        ''' </summary>
        Public Event consultarUltimoComprobanteAutorizadoCompleted As consultarUltimoComprobanteAutorizadoCompletedEventHandler
        
        Public Event consultarComprobanteCompleted As consultarComprobanteCompletedEventHandler
        
        Public Event consultarTiposComprobanteCompleted As consultarTiposComprobanteCompletedEventHandler
        
        Public Event consultarTiposDocumentoCompleted As consultarTiposDocumentoCompletedEventHandler
        
        Public Event consultarAlicuotasIVACompleted As consultarAlicuotasIVACompletedEventHandler
        
        Public Event consultarCondicionesIVACompleted As consultarCondicionesIVACompletedEventHandler
        
        Public Event consultarMonedasCompleted As consultarMonedasCompletedEventHandler
        
        ''' <summary>
        ''' Carries the exchange rate and its Specified flag. A handler needs the same presence
        ''' check as a caller of the blocking consultarCotizacionMoneda before dividing by the rate.
        ''' </summary>
        Public Event consultarCotizacionMonedaCompleted As consultarCotizacionMonedaCompletedEventHandler
        
        Public Event consultarUnidadesMedidaCompleted As consultarUnidadesMedidaCompletedEventHandler
        
        Public Event consultarTiposTributoCompleted As consultarTiposTributoCompletedEventHandler
        
        Public Event consultarPuntosVentaCompleted As consultarPuntosVentaCompletedEventHandler
        
        Public Event consultarPuntosVentaCAECompleted As consultarPuntosVentaCAECompletedEventHandler
        
        Public Event consultarPuntosVentaCAEACompleted As consultarPuntosVentaCAEACompletedEventHandler
        
        Public Event informarCAEANoUtilizadoCompleted As informarCAEANoUtilizadoCompletedEventHandler
        
        ''' <summary>
        ''' Raised after a call that sent both CAEA and numeroPuntoVenta. The values the server sent
        ''' back are found in the event results, never in the caller's variables, because the async
        ''' overloads take both ByVal.
        ''' </summary>
        Public Event informarCAEANoUtilizadoPtoVtaCompleted As informarCAEANoUtilizadoPtoVtaCompletedEventHandler
        
        Public Event consultarPtosVtaCAEANoInformadosCompleted As consultarPtosVtaCAEANoInformadosCompletedEventHandler
        
        Public Event consultarCAEACompleted As consultarCAEACompletedEventHandler
        
        Public Event consultarCAEAEntreFechasCompleted As consultarCAEAEntreFechasCompletedEventHandler
        
        Public Event autorizarAjusteIVACompleted As autorizarAjusteIVACompletedEventHandler
        
        Public Event informarAjusteIVACAEACompleted As informarAjusteIVACAEACompletedEventHandler
        
        Public Event consultarTiposDatosAdicionalesCompleted As consultarTiposDatosAdicionalesCompletedEventHandler
        
        ''' <summary>
        ''' Last completion event. Each event here is raised from exactly one
        ''' On...OperationCompleted method, and each of those methods is reached only through its
        ''' own callback field.
        ''' </summary>
        Public Event consultarActividadesVigentesCompleted As consultarActividadesVigentesCompletedEventHandler
        
        ''' <summary>
        ''' Blocking call that takes no authRequest and uses Bare style: no wrapper element is sent,
        ''' and the reply is read directly as dummyResponse. As with every blocking call here, a
        ''' SOAP fault surfaces as SoapException and a transport failure as WebException.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/dummy", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function dummy() As <System.Xml.Serialization.XmlElementAttribute("dummyResponse", [Namespace]:="http://impl.service.wsmtxca.afip.gov.ar/service/")> DummyResponseType
            ' The string passed to Invoke must equal this method's name, because the base class
            ' looks up the SOAP action and serialization metadata by that name. Renaming the
            ' method alone breaks the call. New Object(-1) {} has upper bound -1, so it is a
            ' zero-length array matching the empty parameter list.
            Dim results() As Object = Me.Invoke("dummy", New Object(-1) {})
            ' With Bare style the single result is the whole response body element, deserialized
            ' as dummyResponse in the service namespace. There are no ByRef outputs, so index 0 is
            ' the only entry read.
            Return CType(results(0),DummyResponseType)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. Every call made through this overload carries the same
        ''' state, so a handler cannot tell such calls apart by UserState.
        ''' </summary>
        Public Overloads Sub dummyAsync()
            Me.dummyAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Takes no request data at all. userState is the only input, and it stays on the client:
        ''' it is never serialized into the request.
        ''' </summary>
        Public Overloads Sub dummyAsync(ByVal userState As Object)
            ' The delegate is created once per instance and then reused. The field is checked
            ' without a lock, but every delegate that can be stored here points at
            ' OndummyOperationCompleted, so later calls are routed the same way.
            If (Me.dummyOperationCompleted Is Nothing) Then
                Me.dummyOperationCompleted = AddressOf Me.OndummyOperationCompleted
            End If
            ' Same operation name and empty argument array as the blocking dummy, so the request
            ' on the wire is identical. InvokeAsync returns at once, and the reply arrives later
            ' through the callback.
            Me.InvokeAsync("dummy", New Object(-1) {}, Me.dummyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each dummyAsync call that completes, whether it succeeded, failed or was
        ''' cancelled. arg carries all three kinds of outcome.
        ''' </summary>
        Private Sub OndummyOperationCompleted(ByVal arg As Object)
            ' Tests the event's backing field so that no argument object is built when nobody
            ' listens. RaiseEvent alone would also do nothing in that case; the test only saves
            ' the allocation.
            If (Not (Me.dummyCompletedEvent) Is Nothing) Then
                ' arg is typed Object because SendOrPostCallback takes Object. This method is
                ' reached only through the delegate handed to InvokeAsync, and the base class
                ' passes an InvokeCompletedEventArgs to it.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Me is passed as the sender, so a handler attached to several proxy instances can
                ' tell which one finished. For a failed call, Error holds the exception the
                ' blocking dummy would have thrown.
                RaiseEvent dummyCompleted(Me, New dummyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Requests authorization of one invoice. The XmlElement attributes give no ElementName, so
        ''' each parameter name becomes the element name on the wire. Renaming authRequest or
        ''' comprobanteCAERequest changes the request XML. The ByRef parameters are outputs only;
        ''' whatever the caller passes in them is never sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/autorizarComprobante", RequestElementName:="autorizarComprobanteRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function autorizarComprobante(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal comprobanteCAERequest As ComprobanteType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef comprobanteResponse As ComprobanteCAEResponseType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayObservaciones() As CodigoDescripcionType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' results holds the response elements in declaration order: 0 resultado (the return
            ' value), 1 comprobanteResponse, 2 arrayObservaciones, 3 arrayErrores, 4 evento.
            ' Adding, removing or reordering ByRef parameters shifts every index after the change.
            Dim results() As Object = Me.Invoke("autorizarComprobante", New Object() {authRequest, comprobanteCAERequest})
            ' CType of an Object holding Nothing gives Nothing for a class type. Every ByRef
            ' output is therefore overwritten on each call, and whatever the caller held there
            ' before is lost even when the reply omits that element.
            comprobanteResponse = CType(results(1),ComprobanteCAEResponseType)
            ' results(2) already holds a CodigoDescripcionType array built by the serializer from
            ' the codigoDescripcion items. The cast only retypes the reference; no item-by-item
            ' conversion happens.
            arrayObservaciones = CType(results(2),CodigoDescripcionType())
            ' An array element absent from the response comes back as Nothing, not as an empty
            ' array. Test for Nothing before reading Length or looping.
            arrayErrores = CType(results(3),CodigoDescripcionType())
            ' evento is a single CodigoDescripcionType rather than an array. It is always the last
            ' slot of the results, here index 4.
            evento = CType(results(4),CodigoDescripcionType)
            ' The return value sits at index 0 but is read last. By this point every ByRef output
            ' has already been assigned.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking and passes Nothing as userState. The outcome is
        ''' delivered only through autorizarComprobanteCompleted.
        ''' </summary>
        Public Overloads Sub autorizarComprobanteAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAERequest As ComprobanteType)
            ' Forwards to the three-argument overload, so the callback setup and the InvokeAsync
            ' call are written in one place only.
            Me.autorizarComprobanteAsync(authRequest, comprobanteCAERequest, Nothing)
        End Sub
        
        Public Overloads Sub autorizarComprobanteAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAERequest As ComprobanteType, ByVal userState As Object)
            ' The callback delegate is created on first use and cached in the field. Every later
            ' async call of this operation reuses that one delegate.
            If (Me.autorizarComprobanteOperationCompleted Is Nothing) Then
                ' AddressOf binds the delegate to this instance. Completions are therefore
                ' delivered to the same proxy that started the call and raise this instance's
                ' event.
                Me.autorizarComprobanteOperationCompleted = AddressOf Me.OnautorizarComprobanteOperationCompleted
            End If
            ' userState travels with the call and comes back in the event arguments. It is also
            ' the value CancelAsync uses to find this call, so concurrent calls that need separate
            ' cancellation need distinct userState objects.
            Me.InvokeAsync("autorizarComprobante", New Object() {authRequest, comprobanteCAERequest}, Me.autorizarComprobanteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the async call finishes. If no handler is attached at that moment, the
        ''' outcome, including any error, is dropped without notice. invokeArgs.Results has the same
        ''' index layout as results in the blocking call.
        ''' </summary>
        Private Sub OnautorizarComprobanteOperationCompleted(ByVal arg As Object)
            ' autorizarComprobanteCompletedEvent is the backing field VB creates for the event.
            ' Because Is binds tighter than Not, Not (...) Is Nothing means "at least one handler
            ' is attached".
            If (Not (Me.autorizarComprobanteCompletedEvent) Is Nothing) Then
                ' The same cast as in every other completion method. Only the event and the
                ' argument type built on the next line differ between operations.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed on unchanged, so its slots keep the blocking layout. For
                ' example, index 1 holds comprobanteResponse and index 4 holds evento, exactly as
                ' read in autorizarComprobante.
                RaiseEvent autorizarComprobanteCompleted(Me, New autorizarComprobanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Requests an advance authorization code. There is no arrayObservaciones output here.
        ''' Results: 0 CAEAResponse, 1 arrayErrores, 2 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/solicitarCAEA", RequestElementName:="solicitarCAEARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function solicitarCAEA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal solicitudCAEA As SolicitudCAEAType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("CAEAResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> CAEAResponseType
            ' The request carries authRequest and then solicitudCAEA as unqualified children of
            ' the solicitarCAEARequest wrapper, in the order of the argument array.
            Dim results() As Object = Me.Invoke("solicitarCAEA", New Object() {authRequest, solicitudCAEA})
            ' Index 1 is arrayErrores here. Copying index numbers from autorizarComprobante would
            ' read the wrong slot: there results(1) is a comprobante response, and this cast to an
            ' array would throw InvalidCastException.
            arrayErrores = CType(results(1),CodigoDescripcionType())
            ' evento sits at index 2 because this operation has only three results.
            evento = CType(results(2),CodigoDescripcionType)
            ' Returns CAEAResponseType, the same type consultarCAEA returns. Code that shows a
            ' CAEA can therefore handle both the requested and the looked-up code alike.
            Return CType(results(0),CAEAResponseType)
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState. Its completion arrives with UserState Nothing.
        ''' </summary>
        Public Overloads Sub solicitarCAEAAsync(ByVal authRequest As AuthRequestType, ByVal solicitudCAEA As SolicitudCAEAType)
            Me.solicitarCAEAAsync(authRequest, solicitudCAEA, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends the same two request objects as the blocking solicitarCAEA. The errors and evento
        ''' come back only through the event arguments.
        ''' </summary>
        Public Overloads Sub solicitarCAEAAsync(ByVal authRequest As AuthRequestType, ByVal solicitudCAEA As SolicitudCAEAType, ByVal userState As Object)
            ' The delegate is created on the first asynchronous request and cached for every later
            ' one on this instance.
            If (Me.solicitarCAEAOperationCompleted Is Nothing) Then
                Me.solicitarCAEAOperationCompleted = AddressOf Me.OnsolicitarCAEAOperationCompleted
            End If
            ' The operation name must match the blocking method's name, because the base class
            ' looks up the SOAP action and wrapper names by that string.
            Me.InvokeAsync("solicitarCAEA", New Object() {authRequest, solicitudCAEA}, Me.solicitarCAEAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles success, failure and cancellation of solicitarCAEAAsync. Error is set instead of
        ''' meaningful results when the call failed.
        ''' </summary>
        Private Sub OnsolicitarCAEAOperationCompleted(ByVal arg As Object)
            ' Skips all work when no handler is attached, so an unobserved failure of this request
            ' leaves no trace.
            If (Not (Me.solicitarCAEACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the three-slot results on unchanged: 0 CAEAResponse, 1 arrayErrores, 2
                ' evento.
                RaiseEvent solicitarCAEACompleted(Me, New solicitarCAEACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Reports an invoice issued under a CAEA. fechaProceso is typed as an XML date, so only
        ''' the calendar day is read and it carries no time of day. Results: 0 resultado, 1
        ''' fechaProceso, 2 comprobanteCAEAResponse, 3 arrayObservaciones, 4 arrayErrores, 5 evento.
        ''' Index 1 is the date, unlike autorizarComprobante, where index 1 is the invoice response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/informarComprobanteCAEA", RequestElementName:="informarComprobanteCAEARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function informarComprobanteCAEA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal comprobanteCAEARequest As ComprobanteType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByRef fechaProceso As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef comprobanteCAEAResponse As ComprobanteCAEAResponseType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayObservaciones() As CodigoDescripcionType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' The invoice is sent under the element name comprobanteCAEARequest, taken from the
            ' parameter name, although its type is the same ComprobanteType that
            ' autorizarComprobante sends as comprobanteCAERequest.
            Dim results() As Object = Me.Invoke("informarComprobanteCAEA", New Object() {authRequest, comprobanteCAEARequest})
            ' An omitted fechaProceso yields Date's default value, not an error, so a result on
            ' the earliest possible day means the date was missing.
            fechaProceso = CType(results(1),Date)
            ' This is ComprobanteCAEAResponseType, a different type from the
            ' ComprobanteCAEResponseType that autorizarComprobante returns, and it sits at index 2
            ' because the date occupies index 1.
            comprobanteCAEAResponse = CType(results(2),ComprobanteCAEAResponseType)
            ' Observations are at index 3 here, one slot later than in autorizarComprobante, again
            ' because of the date.
            arrayObservaciones = CType(results(3),CodigoDescripcionType())
            ' Errors are at index 4. Absent errors give Nothing, so an empty error list and a
            ' missing one look the same to the caller.
            arrayErrores = CType(results(4),CodigoDescripcionType())
            ' evento closes the six-slot layout at index 5.
            evento = CType(results(5),CodigoDescripcionType)
            ' resultado is the wrapper's first child and therefore index 0, the same position it
            ' has in every Function-based operation here.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' Convenience form passing Nothing as userState.
        ''' </summary>
        Public Overloads Sub informarComprobanteCAEAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAEARequest As ComprobanteType)
            Me.informarComprobanteCAEAAsync(authRequest, comprobanteCAEARequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends the same two request objects as the blocking call. fechaProceso and the other
        ''' outputs arrive only through the event.
        ''' </summary>
        Public Overloads Sub informarComprobanteCAEAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAEARequest As ComprobanteType, ByVal userState As Object)
            ' The delegate is cached on the first asynchronous report and reused afterwards.
            If (Me.informarComprobanteCAEAOperationCompleted Is Nothing) Then
                Me.informarComprobanteCAEAOperationCompleted = AddressOf Me.OninformarComprobanteCAEAOperationCompleted
            End If
            ' The argument array holds only the two inputs. Output-only ByRef parameters of the
            ' blocking method never appear in any request array.
            Me.InvokeAsync("informarComprobanteCAEA", New Object() {authRequest, comprobanteCAEARequest}, Me.informarComprobanteCAEAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for informarComprobanteCAEAAsync. Its results keep the six-slot
        ''' layout with the date at index 1.
        ''' </summary>
        Private Sub OninformarComprobanteCAEAOperationCompleted(ByVal arg As Object)
            ' Without a handler the completion, including any error, is dropped here.
            If (Not (Me.informarComprobanteCAEACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The sender is this proxy, and UserState is whatever the caller passed to the
                ' three-argument overload.
                RaiseEvent informarComprobanteCAEACompleted(Me, New informarComprobanteCAEACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A Sub, so nothing is returned and results(0) is numeroComprobante.
        ''' numeroComprobanteSpecified is set from whether that element was present in the reply.
        ''' When the flag is False, numeroComprobante reads 0 exactly as it would for a real zero.
        ''' Read the flag before using the number.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarUltimoComprobanteAutoriz"& _ 
            "ado", RequestElementName:="consultarUltimoComprobanteAutorizadoRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub consultarUltimoComprobanteAutorizado(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal consultaUltimoComprobanteAutorizadoRequest As ConsultaUltimoComprobanteAutorizadoRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef numeroComprobante As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlIgnoreAttribute()> ByRef numeroComprobanteSpecified As Boolean, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType)
            ' The child element is named consultaUltimoComprobanteAutorizadoRequest, without the r
            ' that the operation name has. Both names come straight from the parameter and the
            ' attribute, so renaming either changes the XML.
            Dim results() As Object = Me.Invoke("consultarUltimoComprobanteAutorizado", New Object() {authRequest, consultaUltimoComprobanteAutorizadoRequest})
            ' The results slot holds a boxed Long from the serializer. Example: a reply with
            ' numeroComprobante 125 gives 125 and a True flag, while a reply without the element
            ' gives 0 and False.
            numeroComprobante = CType(results(0),Long)
            ' Index 1 is this flag, not arrayErrores. Results: 0 numeroComprobante, 1
            ' numeroComprobanteSpecified, 2 arrayErrores, 3 evento.
            numeroComprobanteSpecified = CType(results(1),Boolean)
            ' Errors are at index 2, after the number and its flag.
            arrayErrores = CType(results(2),CodigoDescripcionType())
            ' evento is at index 3, the last slot of this four-slot layout.
            evento = CType(results(3),CodigoDescripcionType)
        End Sub
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub consultarUltimoComprobanteAutorizadoAsync(ByVal authRequest As AuthRequestType, ByVal consultaUltimoComprobanteAutorizadoRequest As ConsultaUltimoComprobanteAutorizadoRequestType)
            Me.consultarUltimoComprobanteAutorizadoAsync(authRequest, consultaUltimoComprobanteAutorizadoRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Takes the same two inputs as the blocking Sub. The number, its flag and the errors come
        ''' back only through the event.
        ''' </summary>
        Public Overloads Sub consultarUltimoComprobanteAutorizadoAsync(ByVal authRequest As AuthRequestType, ByVal consultaUltimoComprobanteAutorizadoRequest As ConsultaUltimoComprobanteAutorizadoRequestType, ByVal userState As Object)
            ' The delegate is created on the first asynchronous query and reused afterwards.
            If (Me.consultarUltimoComprobanteAutorizadoOperationCompleted Is Nothing) Then
                Me.consultarUltimoComprobanteAutorizadoOperationCompleted = AddressOf Me.OnconsultarUltimoComprobanteAutorizadoOperationCompleted
            End If
            ' The request array holds only authRequest and the query object.
            ' numeroComprobanteSpecified is never sent, because it is marked XmlIgnore.
            Me.InvokeAsync("consultarUltimoComprobanteAutorizado", New Object() {authRequest, consultaUltimoComprobanteAutorizadoRequest}, Me.consultarUltimoComprobanteAutorizadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarUltimoComprobanteAutorizadoOperationCompleted(ByVal arg As Object)
            ' For this Sub-based operation, Results(0) is numeroComprobante and Results(1) its
            ' Specified flag, not a return value.
            If (Not (Me.consultarUltimoComprobanteAutorizadoCompletedEvent) Is Nothing) Then
                ' The same cast as in every completion method here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event arguments receive the raw four-slot results, so a handler must apply
                ' the same Specified check as a caller of the blocking method.
                RaiseEvent consultarUltimoComprobanteAutorizadoCompleted(Me, New consultarUltimoComprobanteAutorizadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the stored invoice as ComprobanteType, the same type sent to
        ''' autorizarComprobante, with observations and errors returned alongside it. Results: 0
        ''' comprobante, 1 arrayObservaciones, 2 arrayErrores, 3 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarComprobante", RequestElementName:="consultarComprobanteRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarComprobante(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal consultaComprobanteRequest As ConsultaComprobanteRequestType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayObservaciones() As CodigoDescripcionType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("comprobante", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ComprobanteType
            ' The query object is sent under the element name consultaComprobanteRequest inside
            ' the consultarComprobanteRequest wrapper.
            Dim results() As Object = Me.Invoke("consultarComprobante", New Object() {authRequest, consultaComprobanteRequest})
            ' Observations are at index 1, directly after the returned comprobante.
            arrayObservaciones = CType(results(1),CodigoDescripcionType())
            ' Errors are at index 2. When the lookup fails, the comprobante at index 0 may be
            ' missing, so test it for Nothing as well as reading these errors.
            arrayErrores = CType(results(2),CodigoDescripcionType())
            ' evento is at index 3, the last slot.
            evento = CType(results(3),CodigoDescripcionType)
            ' The invoice comes back as ComprobanteType, the request type of the authorization
            ' calls. Code that builds or shows an invoice can therefore work on either.
            Return CType(results(0),ComprobanteType)
        End Function
        
        ''' <summary>
        ''' Convenience form passing Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarComprobanteAsync(ByVal authRequest As AuthRequestType, ByVal consultaComprobanteRequest As ConsultaComprobanteRequestType)
            Me.consultarComprobanteAsync(authRequest, consultaComprobanteRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends the same two objects as the blocking consultarComprobante.
        ''' </summary>
        Public Overloads Sub consultarComprobanteAsync(ByVal authRequest As AuthRequestType, ByVal consultaComprobanteRequest As ConsultaComprobanteRequestType, ByVal userState As Object)
            ' The delegate is created once per instance for this operation.
            If (Me.consultarComprobanteOperationCompleted Is Nothing) Then
                Me.consultarComprobanteOperationCompleted = AddressOf Me.OnconsultarComprobanteOperationCompleted
            End If
            ' The operation name string selects the same SOAP action as the blocking call.
            Me.InvokeAsync("consultarComprobante", New Object() {authRequest, consultaComprobanteRequest}, Me.consultarComprobanteOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarComprobanteOperationCompleted(ByVal arg As Object)
            ' Nothing is raised unless a handler is attached.
            If (Not (Me.consultarComprobanteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keep the blocking layout: 0 comprobante, 1 arrayObservaciones, 2
                ' arrayErrores, 3 evento.
                RaiseEvent consultarComprobanteCompleted(Me, New consultarComprobanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Reference-table query with no arrayErrores output. Results: 0 arrayTiposComprobante,
        ''' with items named codigoDescripcion, 1 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarTiposComprobante", RequestElementName:="consultarTiposComprobanteRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarTiposComprobante(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayTiposComprobante", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' Only authRequest is sent, so the argument array has a single entry and the wrapper
            ' element holds one child.
            Dim results() As Object = Me.Invoke("consultarTiposComprobante", New Object() {authRequest})
            ' With no error array, evento at index 1 is the only extra output of this table query.
            evento = CType(results(1),CodigoDescripcionType)
            ' An absent arrayTiposComprobante element gives Nothing here rather than a zero-length
            ' array, so code that loops over the table must test for Nothing first.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub consultarTiposComprobanteAsync(ByVal authRequest As AuthRequestType)
            Me.consultarTiposComprobanteAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' authRequest is the only request value. userState only tags the completion.
        ''' </summary>
        Public Overloads Sub consultarTiposComprobanteAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is cached on the first use of this table query.
            If (Me.consultarTiposComprobanteOperationCompleted Is Nothing) Then
                Me.consultarTiposComprobanteOperationCompleted = AddressOf Me.OnconsultarTiposComprobanteOperationCompleted
            End If
            ' A one-element argument array, matching the blocking call.
            Me.InvokeAsync("consultarTiposComprobante", New Object() {authRequest}, Me.consultarTiposComprobanteOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarTiposComprobanteOperationCompleted(ByVal arg As Object)
            ' The completion is dropped when no handler is attached.
            If (Not (Me.consultarTiposComprobanteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results hold 0 arrayTiposComprobante and 1 evento, as in the blocking call.
                RaiseEvent consultarTiposComprobanteCompleted(Me, New consultarTiposComprobanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as the other table queries: 0 arrayTiposDocumento, 1 evento, with no
        ''' arrayErrores.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarTiposDocumento", RequestElementName:="consultarTiposDocumentoRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarTiposDocumento(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayTiposDocumento", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' Same single-input request as the other table queries. Only the operation name
            ' selects the document-type table.
            Dim results() As Object = Me.Invoke("consultarTiposDocumento", New Object() {authRequest})
            ' evento at index 1 is the only extra output.
            evento = CType(results(1),CodigoDescripcionType)
            ' The table comes back as CodigoDescripcionType items named codigoDescripcion inside
            ' arrayTiposDocumento. A missing array gives Nothing.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Convenience form passing Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarTiposDocumentoAsync(ByVal authRequest As AuthRequestType)
            Me.consultarTiposDocumentoAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Takes authRequest and an optional userState, nothing else.
        ''' </summary>
        Public Overloads Sub consultarTiposDocumentoAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is created on the first asynchronous document-type query.
            If (Me.consultarTiposDocumentoOperationCompleted Is Nothing) Then
                Me.consultarTiposDocumentoOperationCompleted = AddressOf Me.OnconsultarTiposDocumentoOperationCompleted
            End If
            ' Sends the same request as consultarTiposDocumento.
            Me.InvokeAsync("consultarTiposDocumento", New Object() {authRequest}, Me.consultarTiposDocumentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarTiposDocumentoOperationCompleted(ByVal arg As Object)
            ' Skips the event when no handler listens.
            If (Not (Me.consultarTiposDocumentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keep the two-slot table layout.
                RaiseEvent consultarTiposDocumentoCompleted(Me, New consultarTiposDocumentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Results: 0 arrayAlicuotasIVA, 1 evento. No error array is returned for this table.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarAlicuotasIVA", RequestElementName:="consultarAlicuotasIVARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarAlicuotasIVA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayAlicuotasIVA", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' The VAT-rate table takes only authRequest; nothing in the request narrows the list.
            Dim results() As Object = Me.Invoke("consultarAlicuotasIVA", New Object() {authRequest})
            ' evento is the only extra output, at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' Items use the same codigoDescripcion element and type as the other tables, so one
            ' display routine can handle this table and the document-type table alike.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub consultarAlicuotasIVAAsync(ByVal authRequest As AuthRequestType)
            Me.consultarAlicuotasIVAAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the VAT-rate query without blocking.
        ''' </summary>
        Public Overloads Sub consultarAlicuotasIVAAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is cached per instance.
            If (Me.consultarAlicuotasIVAOperationCompleted Is Nothing) Then
                Me.consultarAlicuotasIVAOperationCompleted = AddressOf Me.OnconsultarAlicuotasIVAOperationCompleted
            End If
            ' Same one-element argument array as the blocking method.
            Me.InvokeAsync("consultarAlicuotasIVA", New Object() {authRequest}, Me.consultarAlicuotasIVAOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarAlicuotasIVAOperationCompleted(ByVal arg As Object)
            ' No handler means no event and no argument object.
            If (Not (Me.consultarAlicuotasIVACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results: 0 arrayAlicuotasIVA, 1 evento.
                RaiseEvent consultarAlicuotasIVACompleted(Me, New consultarAlicuotasIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Results: 0 arrayCondicionesIVA, 1 evento, with the same item element name as the other
        ''' tables.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarCondicionesIVA", RequestElementName:="consultarCondicionesIVARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarCondicionesIVA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayCondicionesIVA", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' Another single-input table query, selected only by the name string passed to Invoke.
            Dim results() As Object = Me.Invoke("consultarCondicionesIVA", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' Returns the VAT-condition table. A missing array comes back as Nothing, not empty.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Convenience form passing Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarCondicionesIVAAsync(ByVal authRequest As AuthRequestType)
            Me.consultarCondicionesIVAAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the VAT-condition query without blocking.
        ''' </summary>
        Public Overloads Sub consultarCondicionesIVAAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.consultarCondicionesIVAOperationCompleted Is Nothing) Then
                Me.consultarCondicionesIVAOperationCompleted = AddressOf Me.OnconsultarCondicionesIVAOperationCompleted
            End If
            ' Sends the same request as the blocking call.
            Me.InvokeAsync("consultarCondicionesIVA", New Object() {authRequest}, Me.consultarCondicionesIVAOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarCondicionesIVAOperationCompleted(ByVal arg As Object)
            ' The completion is dropped when no handler is attached.
            If (Not (Me.consultarCondicionesIVACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keep the same two-slot layout as the blocking call.
                RaiseEvent consultarCondicionesIVACompleted(Me, New consultarCondicionesIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Items are CodigoDescripcionStringType, not the CodigoDescripcionType used by the other
        ''' tables, although the XML element names match. Code that handles every table the same way
        ''' must convert this one separately. Results: 0 arrayMonedas, 1 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarMonedas", RequestElementName:="consultarMonedasRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarMonedas(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayMonedas", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionStringType()
            ' Only authRequest is sent, as for the other tables.
            Dim results() As Object = Me.Invoke("consultarMonedas", New Object() {authRequest})
            ' evento is still a CodigoDescripcionType even though the list items below are of the
            ' string-coded type.
            evento = CType(results(1),CodigoDescripcionType)
            ' The cast must name CodigoDescripcionStringType(). Casting this slot to
            ' CodigoDescripcionType() would throw InvalidCastException, because the serializer
            ' builds the array with the declared return type.
            Return CType(results(0),CodigoDescripcionStringType())
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub consultarMonedasAsync(ByVal authRequest As AuthRequestType)
            Me.consultarMonedasAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the currency-table query without blocking.
        ''' </summary>
        Public Overloads Sub consultarMonedasAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is cached per instance.
            If (Me.consultarMonedasOperationCompleted Is Nothing) Then
                Me.consultarMonedasOperationCompleted = AddressOf Me.OnconsultarMonedasOperationCompleted
            End If
            ' One-element argument array, as in the blocking call.
            Me.InvokeAsync("consultarMonedas", New Object() {authRequest}, Me.consultarMonedasOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarMonedasOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler listens.
            If (Not (Me.consultarMonedasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler reads Results(0) as a CodigoDescripcionStringType array, not the
                ' item type the other tables use.
                RaiseEvent consultarMonedasCompleted(Me, New consultarMonedasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Also a Sub with a Specified flag: results are 0 cotizacionMoneda, 1
        ''' cotizacionMonedaSpecified, 2 arrayErrores, 3 evento. An absent rate reads as 0. Because
        ''' Decimal division by zero throws, converting an amount such as 1000 by dividing by that 0
        ''' raises DivideByZeroException. Check cotizacionMonedaSpecified first.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarCotizacionMoneda", RequestElementName:="consultarCotizacionMonedaRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub consultarCotizacionMoneda(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal codigoMoneda As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef cotizacionMoneda As Decimal, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlIgnoreAttribute()> ByRef cotizacionMonedaSpecified As Boolean, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType)
            ' codigoMoneda is sent as a plain string element. A Nothing value leaves the element
            ' out of the request rather than sending it empty.
            Dim results() As Object = Me.Invoke("consultarCotizacionMoneda", New Object() {authRequest, codigoMoneda})
            ' Decimal keeps the digits of the rate as received, without binary floating-point
            ' rounding.
            cotizacionMoneda = CType(results(0),Decimal)
            ' True only when the reply contained the rate element. Example: a rate of 350.25 gives
            ' that Decimal and True, and a missing rate gives 0 and False.
            cotizacionMonedaSpecified = CType(results(1),Boolean)
            ' Errors are at index 2, after the rate and its flag.
            arrayErrores = CType(results(2),CodigoDescripcionType())
            ' evento is at index 3.
            evento = CType(results(3),CodigoDescripcionType)
        End Sub
        
        ''' <summary>
        ''' Convenience form passing Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarCotizacionMonedaAsync(ByVal authRequest As AuthRequestType, ByVal codigoMoneda As String)
            Me.consultarCotizacionMonedaAsync(authRequest, codigoMoneda, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends authRequest and codigoMoneda. The rate arrives only through the event.
        ''' </summary>
        Public Overloads Sub consultarCotizacionMonedaAsync(ByVal authRequest As AuthRequestType, ByVal codigoMoneda As String, ByVal userState As Object)
            ' The delegate is created on the first asynchronous rate query.
            If (Me.consultarCotizacionMonedaOperationCompleted Is Nothing) Then
                Me.consultarCotizacionMonedaOperationCompleted = AddressOf Me.OnconsultarCotizacionMonedaOperationCompleted
            End If
            ' The two-element argument array matches the blocking call's request.
            Me.InvokeAsync("consultarCotizacionMoneda", New Object() {authRequest, codigoMoneda}, Me.consultarCotizacionMonedaOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarCotizacionMonedaOperationCompleted(ByVal arg As Object)
            ' Results(0) is the rate and Results(1) its Specified flag, the same as in the
            ' blocking call.
            If (Not (Me.consultarCotizacionMonedaCompletedEvent) Is Nothing) Then
                ' The same cast as in every completion method here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event arguments receive the raw four-slot results.
                RaiseEvent consultarCotizacionMonedaCompleted(Me, New consultarCotizacionMonedaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Results: 0 arrayUnidadesMedida, 1 evento, with no error array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarUnidadesMedida", RequestElementName:="consultarUnidadesMedidaRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarUnidadesMedida(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayUnidadesMedida", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' The unit-of-measure table takes only authRequest.
            Dim results() As Object = Me.Invoke("consultarUnidadesMedida", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' A missing array gives Nothing. Test for it before looping.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub consultarUnidadesMedidaAsync(ByVal authRequest As AuthRequestType)
            Me.consultarUnidadesMedidaAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the unit-of-measure query without blocking.
        ''' </summary>
        Public Overloads Sub consultarUnidadesMedidaAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is cached per instance.
            If (Me.consultarUnidadesMedidaOperationCompleted Is Nothing) Then
                Me.consultarUnidadesMedidaOperationCompleted = AddressOf Me.OnconsultarUnidadesMedidaOperationCompleted
            End If
            ' Same request as the blocking call.
            Me.InvokeAsync("consultarUnidadesMedida", New Object() {authRequest}, Me.consultarUnidadesMedidaOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarUnidadesMedidaOperationCompleted(ByVal arg As Object)
            ' Dropped when no handler is attached.
            If (Not (Me.consultarUnidadesMedidaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results: 0 arrayUnidadesMedida, 1 evento.
                RaiseEvent consultarUnidadesMedidaCompleted(Me, New consultarUnidadesMedidaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Results: 0 arrayTiposTributo, 1 evento, with no error array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarTiposTributo", RequestElementName:="consultarTiposTributoRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarTiposTributo(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayTiposTributo", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' The tax-type table takes only authRequest.
            Dim results() As Object = Me.Invoke("consultarTiposTributo", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' Items are CodigoDescripcionType named codigoDescripcion. A missing array gives
            ' Nothing.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Convenience form passing Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarTiposTributoAsync(ByVal authRequest As AuthRequestType)
            Me.consultarTiposTributoAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the tax-type query without blocking.
        ''' </summary>
        Public Overloads Sub consultarTiposTributoAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.consultarTiposTributoOperationCompleted Is Nothing) Then
                Me.consultarTiposTributoOperationCompleted = AddressOf Me.OnconsultarTiposTributoOperationCompleted
            End If
            ' One-element argument array.
            Me.InvokeAsync("consultarTiposTributo", New Object() {authRequest}, Me.consultarTiposTributoOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarTiposTributoOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler listens.
            If (Not (Me.consultarTiposTributoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keep the two-slot layout.
                RaiseEvent consultarTiposTributoCompleted(Me, New consultarTiposTributoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Results: 0 arrayPuntosVenta, with items named puntoVenta, 1 evento. The three
        ''' point-of-sale queries share this shape exactly, so only the Invoke string decides which
        ''' list comes back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarPuntosVenta", RequestElementName:="consultarPuntosVentaRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarPuntosVenta(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayPuntosVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("puntoVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> PuntoVentaType()
            ' Only authRequest is sent. The operation name alone picks this general point-of-sale
            ' list.
            Dim results() As Object = Me.Invoke("consultarPuntosVenta", New Object() {authRequest})
            ' evento is at index 1. There is no error array in this operation.
            evento = CType(results(1),CodigoDescripcionType)
            ' Items are PuntoVentaType, named puntoVenta inside arrayPuntosVenta. A missing array
            ' gives Nothing.
            Return CType(results(0),PuntoVentaType())
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaAsync(ByVal authRequest As AuthRequestType)
            Me.consultarPuntosVentaAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the general point-of-sale query without blocking.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is cached per instance.
            If (Me.consultarPuntosVentaOperationCompleted Is Nothing) Then
                Me.consultarPuntosVentaOperationCompleted = AddressOf Me.OnconsultarPuntosVentaOperationCompleted
            End If
            ' Same request as the blocking consultarPuntosVenta.
            Me.InvokeAsync("consultarPuntosVenta", New Object() {authRequest}, Me.consultarPuntosVentaOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarPuntosVentaOperationCompleted(ByVal arg As Object)
            ' Dropped when no handler is attached.
            If (Not (Me.consultarPuntosVentaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results: 0 PuntoVentaType array, 1 evento.
                RaiseEvent consultarPuntosVentaCompleted(Me, New consultarPuntosVentaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same result shape as consultarPuntosVenta; only the operation name differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarPuntosVentaCAE", RequestElementName:="consultarPuntosVentaCAERequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarPuntosVentaCAE(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayPuntosVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("puntoVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> PuntoVentaType()
            ' Identical to consultarPuntosVenta except for this name string, which selects the
            ' CAE-enabled list.
            Dim results() As Object = Me.Invoke("consultarPuntosVentaCAE", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' Returns the same PuntoVentaType array shape, so results from the three point-of-sale
            ' queries can be merged or shown by one routine.
            Return CType(results(0),PuntoVentaType())
        End Function
        
        ''' <summary>
        ''' Convenience form passing Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaCAEAsync(ByVal authRequest As AuthRequestType)
            Me.consultarPuntosVentaCAEAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the CAE point-of-sale query without blocking.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaCAEAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is cached per instance.
            If (Me.consultarPuntosVentaCAEOperationCompleted Is Nothing) Then
                Me.consultarPuntosVentaCAEOperationCompleted = AddressOf Me.OnconsultarPuntosVentaCAEOperationCompleted
            End If
            ' The name string is what separates this request from the other point-of-sale queries.
            Me.InvokeAsync("consultarPuntosVentaCAE", New Object() {authRequest}, Me.consultarPuntosVentaCAEOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarPuntosVentaCAEOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler listens.
            If (Not (Me.consultarPuntosVentaCAECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keep the point-of-sale layout.
                RaiseEvent consultarPuntosVentaCAECompleted(Me, New consultarPuntosVentaCAECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same result shape as consultarPuntosVenta; only the operation name differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarPuntosVentaCAEA", RequestElementName:="consultarPuntosVentaCAEARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarPuntosVentaCAEA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayPuntosVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("puntoVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> PuntoVentaType()
            ' The name string selects the CAEA-enabled point-of-sale list. The arguments are the
            ' same as in the other two variants.
            Dim results() As Object = Me.Invoke("consultarPuntosVentaCAEA", New Object() {authRequest})
            ' evento at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' The array is of PuntoVentaType, named puntoVenta. A missing array gives Nothing.
            Return CType(results(0),PuntoVentaType())
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaCAEAAsync(ByVal authRequest As AuthRequestType)
            Me.consultarPuntosVentaCAEAAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the CAEA point-of-sale query without blocking.
        ''' </summary>
        Public Overloads Sub consultarPuntosVentaCAEAAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is cached per instance.
            If (Me.consultarPuntosVentaCAEAOperationCompleted Is Nothing) Then
                Me.consultarPuntosVentaCAEAOperationCompleted = AddressOf Me.OnconsultarPuntosVentaCAEAOperationCompleted
            End If
            ' Same single-argument request as the blocking call.
            Me.InvokeAsync("consultarPuntosVentaCAEA", New Object() {authRequest}, Me.consultarPuntosVentaCAEAOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarPuntosVentaCAEAOperationCompleted(ByVal arg As Object)
            ' Dropped when no handler is attached.
            If (Not (Me.consultarPuntosVentaCAEACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results: 0 arrayPuntosVenta, 1 evento.
                RaiseEvent consultarPuntosVentaCAEACompleted(Me, New consultarPuntosVentaCAEACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CAEA is ByRef here. The caller's value is sent, then replaced by the value the response
        ''' returns in results(1). If the response omits it, the variable becomes 0, because that is
        ''' Long's default. Pass a copy if the original must survive. Results: 0 resultado, 1 CAEA,
        ''' 2 fechaProceso, 3 arrayErrores, 4 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/informarCAEANoUtilizado", RequestElementName:="informarCAEANoUtilizadoRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function informarCAEANoUtilizado(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef CAEA As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByRef fechaProceso As Date, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' CAEA is boxed into the argument array at its current value, so the request carries
            ' what the caller passed. The caller's variable is replaced only on the next line.
            Dim results() As Object = Me.Invoke("informarCAEANoUtilizado", New Object() {authRequest, CAEA})
            ' Overwrites the caller's variable with the value from the reply. Example: a caller
            ' passes 12345678901234 and the reply echoes it, so the variable is unchanged; if the
            ' reply omits CAEA, the variable becomes 0.
            CAEA = CType(results(1),Long)
            ' fechaProceso is output only; it is never sent, because it is not in the argument
            ' array above.
            fechaProceso = CType(results(2),Date)
            ' Errors are at index 3, after CAEA and the date.
            arrayErrores = CType(results(3),CodigoDescripcionType())
            ' evento is at index 4.
            evento = CType(results(4),CodigoDescripcionType)
            ' resultado is at index 0 and is returned after every ByRef output has been set.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' The async form sends CAEA but returns the echoed value only in the event arguments; the
        ''' caller's variable is untouched.
        ''' </summary>
        Public Overloads Sub informarCAEANoUtilizadoAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long)
            ' The three-argument overload receives the caller's CAEA by value, so the echo from
            ' the server never reaches the caller's variable.
            Me.informarCAEANoUtilizadoAsync(authRequest, CAEA, Nothing)
        End Sub
        
        ''' <summary>
        ''' CAEA is ByVal here, unlike in the blocking call. The request sends the same element, and
        ''' the echoed value appears only in the completion results.
        ''' </summary>
        Public Overloads Sub informarCAEANoUtilizadoAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long, ByVal userState As Object)
            ' The delegate is created on the first asynchronous report.
            If (Me.informarCAEANoUtilizadoOperationCompleted Is Nothing) Then
                Me.informarCAEANoUtilizadoOperationCompleted = AddressOf Me.OninformarCAEANoUtilizadoOperationCompleted
            End If
            ' The argument array matches the blocking call's request: authRequest, then CAEA.
            Me.InvokeAsync("informarCAEANoUtilizado", New Object() {authRequest, CAEA}, Me.informarCAEANoUtilizadoOperationCompleted, userState)
        End Sub
        
        Private Sub OninformarCAEANoUtilizadoOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler listens.
            If (Not (Me.informarCAEANoUtilizadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keep the blocking layout: 0 resultado, 1 CAEA, 2 fechaProceso, 3
                ' arrayErrores, 4 evento.
                RaiseEvent informarCAEANoUtilizadoCompleted(Me, New informarCAEANoUtilizadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both CAEA and numeroPuntoVenta are sent, then overwritten from the response (results 1
        ''' and 2). A caller that reuses those variables afterwards gets the returned values, not
        ''' the ones it passed. Results: 0 resultado, 1 CAEA, 2 numeroPuntoVenta, 3 fechaProceso, 4
        ''' arrayErrores, 5 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/informarCAEANoUtilizadoPtoVta", RequestElementName:="informarCAEANoUtilizadoPtoVtaRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function informarCAEANoUtilizadoPtoVta(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef CAEA As Long, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef numeroPuntoVenta As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByRef fechaProceso As Date, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' Both ByRef inputs are boxed at their current values, so the request carries CAEA and
            ' numeroPuntoVenta exactly as the caller passed them. The variables are replaced
            ' below.
            Dim results() As Object = Me.Invoke("informarCAEANoUtilizadoPtoVta", New Object() {authRequest, CAEA, numeroPuntoVenta})
            ' The returned CAEA replaces the caller's value. A reply without it sets the variable
            ' to 0.
            CAEA = CType(results(1),Long)
            ' numeroPuntoVenta is an Integer while CAEA is a Long. Each cast must name its own
            ' type, because the slots hold boxed values of those declared types.
            numeroPuntoVenta = CType(results(2),Integer)
            ' The date is at index 3 here, one slot later than in informarCAEANoUtilizado, because
            ' the point of sale takes index 2.
            fechaProceso = CType(results(3),Date)
            ' Errors are at index 4.
            arrayErrores = CType(results(4),CodigoDescripcionType())
            ' evento is at index 5, the last of six slots.
            evento = CType(results(5),CodigoDescripcionType)
            ' resultado is returned after all outputs, including both overwritten inputs, have
            ' been set.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' As in the blocking call, the sent CAEA and point of sale come back in the event results.
        ''' The arguments passed here are never modified.
        ''' </summary>
        Public Overloads Sub informarCAEANoUtilizadoPtoVtaAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long, ByVal numeroPuntoVenta As Integer)
            ' Forwards CAEA and numeroPuntoVenta by value to the four-argument overload.
            Me.informarCAEANoUtilizadoPtoVtaAsync(authRequest, CAEA, numeroPuntoVenta, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends the same three request values as the blocking call.
        ''' </summary>
        Public Overloads Sub informarCAEANoUtilizadoPtoVtaAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long, ByVal numeroPuntoVenta As Integer, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.informarCAEANoUtilizadoPtoVtaOperationCompleted Is Nothing) Then
                Me.informarCAEANoUtilizadoPtoVtaOperationCompleted = AddressOf Me.OninformarCAEANoUtilizadoPtoVtaOperationCompleted
            End If
            ' The three-element argument array keeps the order authRequest, CAEA,
            ' numeroPuntoVenta, which is the element order of the request.
            Me.InvokeAsync("informarCAEANoUtilizadoPtoVta", New Object() {authRequest, CAEA, numeroPuntoVenta}, Me.informarCAEANoUtilizadoPtoVtaOperationCompleted, userState)
        End Sub
        
        Private Sub OninformarCAEANoUtilizadoPtoVtaOperationCompleted(ByVal arg As Object)
            ' Dropped when no handler is attached.
            If (Not (Me.informarCAEANoUtilizadoPtoVtaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results hold the six-slot layout, with the echoed CAEA at 1 and the point of
                ' sale at 2.
                RaiseEvent informarCAEANoUtilizadoPtoVtaCompleted(Me, New informarCAEANoUtilizadoPtoVtaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Here CAEA is ByVal: it is only sent and never overwritten, unlike in the
        ''' informarCAEANoUtilizado calls. Results: 0 arrayPuntosVenta, 1 arrayErrores, 2 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarPtosVtaCAEANoInformados"& _ 
            "", RequestElementName:="consultarPtosVtaCAEANoInformadosRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarPtosVtaCAEANoInformados(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CAEA As Long, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayPuntosVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("puntoVenta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> PuntoVentaType()
            ' The CAEA to check is sent once. Because it is ByVal, the reply never echoes it into
            ' the caller's variable.
            Dim results() As Object = Me.Invoke("consultarPtosVtaCAEANoInformados", New Object() {authRequest, CAEA})
            ' Errors are at index 1, directly after the returned list.
            arrayErrores = CType(results(1),CodigoDescripcionType())
            ' evento is at index 2.
            evento = CType(results(2),CodigoDescripcionType)
            ' Returns the points of sale that have not reported under this CAEA. A missing array
            ' gives Nothing, and it can mean either no entries or a failed query, so read
            ' arrayErrores too.
            Return CType(results(0),PuntoVentaType())
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub consultarPtosVtaCAEANoInformadosAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long)
            Me.consultarPtosVtaCAEANoInformadosAsync(authRequest, CAEA, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends authRequest and CAEA, as in the blocking call.
        ''' </summary>
        Public Overloads Sub consultarPtosVtaCAEANoInformadosAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long, ByVal userState As Object)
            ' The delegate is cached per instance.
            If (Me.consultarPtosVtaCAEANoInformadosOperationCompleted Is Nothing) Then
                Me.consultarPtosVtaCAEANoInformadosOperationCompleted = AddressOf Me.OnconsultarPtosVtaCAEANoInformadosOperationCompleted
            End If
            ' The two-element argument array matches the blocking request.
            Me.InvokeAsync("consultarPtosVtaCAEANoInformados", New Object() {authRequest, CAEA}, Me.consultarPtosVtaCAEANoInformadosOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarPtosVtaCAEANoInformadosOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler listens.
            If (Not (Me.consultarPtosVtaCAEANoInformadosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results: 0 arrayPuntosVenta, 1 arrayErrores, 2 evento.
                RaiseEvent consultarPtosVtaCAEANoInformadosCompleted(Me, New consultarPtosVtaCAEANoInformadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the same CAEAResponseType as solicitarCAEA, but looks up an existing code
        ''' instead of requesting one. Results: 0 CAEAResponse, 1 arrayErrores, 2 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarCAEA", RequestElementName:="consultarCAEARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarCAEA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CAEA As Long, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("CAEAResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> CAEAResponseType
            ' Sends the CAEA to look up. Nothing comes back through the caller's variable.
            Dim results() As Object = Me.Invoke("consultarCAEA", New Object() {authRequest, CAEA})
            ' Errors are at index 1.
            arrayErrores = CType(results(1),CodigoDescripcionType())
            ' evento is at index 2.
            evento = CType(results(2),CodigoDescripcionType)
            ' A missing CAEAResponse gives Nothing, so a failed lookup returns Nothing together
            ' with entries in arrayErrores.
            Return CType(results(0),CAEAResponseType)
        End Function
        
        ''' <summary>
        ''' Convenience form passing Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarCAEAAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long)
            Me.consultarCAEAAsync(authRequest, CAEA, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the CAEA lookup without blocking.
        ''' </summary>
        Public Overloads Sub consultarCAEAAsync(ByVal authRequest As AuthRequestType, ByVal CAEA As Long, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.consultarCAEAOperationCompleted Is Nothing) Then
                Me.consultarCAEAOperationCompleted = AddressOf Me.OnconsultarCAEAOperationCompleted
            End If
            ' Same request as the blocking consultarCAEA.
            Me.InvokeAsync("consultarCAEA", New Object() {authRequest, CAEA}, Me.consultarCAEAOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarCAEAOperationCompleted(ByVal arg As Object)
            ' Dropped when no handler is attached.
            If (Not (Me.consultarCAEACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keep the same three-slot layout as solicitarCAEA.
                RaiseEvent consultarCAEACompleted(Me, New consultarCAEACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both bounds are sent as XML dates, so any time of day on fechaDesde or fechaHasta is
        ''' dropped before sending. Results: 0 arrayCAEAResponse, with items named CAEAResponse, 1
        ''' arrayErrores, 2 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarCAEAEntreFechas", RequestElementName:="consultarCAEAEntreFechasRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarCAEAEntreFechas(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByVal fechaDesde As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByVal fechaHasta As Date, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayCAEAResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("CAEAResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CAEAResponseType()
            ' The bounds are sent in the order fechaDesde, fechaHasta. The code does not compare
            ' them, so a reversed range reaches the server as given.
            Dim results() As Object = Me.Invoke("consultarCAEAEntreFechas", New Object() {authRequest, fechaDesde, fechaHasta})
            ' Errors are at index 1.
            arrayErrores = CType(results(1),CodigoDescripcionType())
            ' evento is at index 2.
            evento = CType(results(2),CodigoDescripcionType)
            ' Returns an array of CAEAResponseType items named CAEAResponse. A missing array gives
            ' Nothing.
            Return CType(results(0),CAEAResponseType())
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub consultarCAEAEntreFechasAsync(ByVal authRequest As AuthRequestType, ByVal fechaDesde As Date, ByVal fechaHasta As Date)
            Me.consultarCAEAEntreFechasAsync(authRequest, fechaDesde, fechaHasta, Nothing)
        End Sub
        
        ''' <summary>
        ''' Takes the two dates by value. Their time of day is dropped when the request is
        ''' serialized.
        ''' </summary>
        Public Overloads Sub consultarCAEAEntreFechasAsync(ByVal authRequest As AuthRequestType, ByVal fechaDesde As Date, ByVal fechaHasta As Date, ByVal userState As Object)
            ' The delegate is cached per instance.
            If (Me.consultarCAEAEntreFechasOperationCompleted Is Nothing) Then
                Me.consultarCAEAEntreFechasOperationCompleted = AddressOf Me.OnconsultarCAEAEntreFechasOperationCompleted
            End If
            ' The three-element argument array matches the blocking request.
            Me.InvokeAsync("consultarCAEAEntreFechas", New Object() {authRequest, fechaDesde, fechaHasta}, Me.consultarCAEAEntreFechasOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarCAEAEntreFechasOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler listens.
            If (Not (Me.consultarCAEAEntreFechasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results: 0 arrayCAEAResponse, 1 arrayErrores, 2 evento.
                RaiseEvent consultarCAEAEntreFechasCompleted(Me, New consultarCAEAEntreFechasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameters and result layout as autorizarComprobante; only the operation name
        ''' differs. Calling one in place of the other compiles and sends a valid-looking request to
        ''' the wrong operation. Results: 0 resultado, 1 comprobanteResponse, 2 arrayObservaciones,
        ''' 3 arrayErrores, 4 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/autorizarAjusteIVA", RequestElementName:="autorizarAjusteIVARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function autorizarAjusteIVA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal comprobanteCAERequest As ComprobanteType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef comprobanteResponse As ComprobanteCAEResponseType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayObservaciones() As CodigoDescripcionType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' Sends the VAT-adjustment invoice under the same element name, comprobanteCAERequest,
            ' that autorizarComprobante uses. Only the wrapper element and SOAP action differ.
            Dim results() As Object = Me.Invoke("autorizarAjusteIVA", New Object() {authRequest, comprobanteCAERequest})
            ' comprobanteResponse is at index 1, as in autorizarComprobante.
            comprobanteResponse = CType(results(1),ComprobanteCAEResponseType)
            ' Observations are at index 2.
            arrayObservaciones = CType(results(2),CodigoDescripcionType())
            ' Errors are at index 3. A missing array gives Nothing.
            arrayErrores = CType(results(3),CodigoDescripcionType())
            ' evento is at index 4.
            evento = CType(results(4),CodigoDescripcionType)
            ' resultado is returned after all outputs are set.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' Convenience form passing Nothing as userState.
        ''' </summary>
        Public Overloads Sub autorizarAjusteIVAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAERequest As ComprobanteType)
            Me.autorizarAjusteIVAAsync(authRequest, comprobanteCAERequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the VAT-adjustment authorization without blocking.
        ''' </summary>
        Public Overloads Sub autorizarAjusteIVAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAERequest As ComprobanteType, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.autorizarAjusteIVAOperationCompleted Is Nothing) Then
                Me.autorizarAjusteIVAOperationCompleted = AddressOf Me.OnautorizarAjusteIVAOperationCompleted
            End If
            ' Same two-element request as the blocking autorizarAjusteIVA.
            Me.InvokeAsync("autorizarAjusteIVA", New Object() {authRequest, comprobanteCAERequest}, Me.autorizarAjusteIVAOperationCompleted, userState)
        End Sub
        
        Private Sub OnautorizarAjusteIVAOperationCompleted(ByVal arg As Object)
            ' Dropped when no handler is attached.
            If (Not (Me.autorizarAjusteIVACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keep the five-slot layout of autorizarComprobante.
                RaiseEvent autorizarAjusteIVACompleted(Me, New autorizarAjusteIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameters and result layout as informarComprobanteCAEA, with index 1 holding
        ''' fechaProceso. Only the operation name tells the two apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/informarAjusteIVACAEA", RequestElementName:="informarAjusteIVACAEARequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function informarAjusteIVACAEA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal comprobanteCAEARequest As ComprobanteType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByRef fechaProceso As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef comprobanteCAEAResponse As ComprobanteCAEAResponseType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayObservaciones() As CodigoDescripcionType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlElementAttribute("resultado", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ResultadoSimpleType
            ' Sends the adjustment invoice as comprobanteCAEARequest, the same element name as
            ' informarComprobanteCAEA.
            Dim results() As Object = Me.Invoke("informarAjusteIVACAEA", New Object() {authRequest, comprobanteCAEARequest})
            ' The date is at index 1; only the calendar day is present in the reply.
            fechaProceso = CType(results(1),Date)
            ' The CAEA comprobante response is at index 2.
            comprobanteCAEAResponse = CType(results(2),ComprobanteCAEAResponseType)
            ' Observations are at index 3.
            arrayObservaciones = CType(results(3),CodigoDescripcionType())
            ' Errors are at index 4.
            arrayErrores = CType(results(4),CodigoDescripcionType())
            ' evento is at index 5.
            evento = CType(results(5),CodigoDescripcionType)
            ' resultado is returned last.
            Return CType(results(0),ResultadoSimpleType)
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub informarAjusteIVACAEAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAEARequest As ComprobanteType)
            Me.informarAjusteIVACAEAAsync(authRequest, comprobanteCAEARequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the VAT-adjustment report without blocking.
        ''' </summary>
        Public Overloads Sub informarAjusteIVACAEAAsync(ByVal authRequest As AuthRequestType, ByVal comprobanteCAEARequest As ComprobanteType, ByVal userState As Object)
            ' The delegate is cached per instance.
            If (Me.informarAjusteIVACAEAOperationCompleted Is Nothing) Then
                Me.informarAjusteIVACAEAOperationCompleted = AddressOf Me.OninformarAjusteIVACAEAOperationCompleted
            End If
            ' Same request as the blocking informarAjusteIVACAEA.
            Me.InvokeAsync("informarAjusteIVACAEA", New Object() {authRequest, comprobanteCAEARequest}, Me.informarAjusteIVACAEAOperationCompleted, userState)
        End Sub
        
        Private Sub OninformarAjusteIVACAEAOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler listens.
            If (Not (Me.informarAjusteIVACAEACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keep the six-slot layout, with the date at index 1.
                RaiseEvent informarAjusteIVACAEACompleted(Me, New informarAjusteIVACAEACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Results: 0 arrayTiposDatosAdicionales, 1 evento, with no error array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarTiposDatosAdicionales", RequestElementName:="consultarTiposDatosAdicionalesRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarTiposDatosAdicionales(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayTiposDatosAdicionales", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CodigoDescripcionType()
            ' The additional-data-type table takes only authRequest.
            Dim results() As Object = Me.Invoke("consultarTiposDatosAdicionales", New Object() {authRequest})
            ' evento is at index 1.
            evento = CType(results(1),CodigoDescripcionType)
            ' Items are CodigoDescripcionType named codigoDescripcion. A missing array gives
            ' Nothing.
            Return CType(results(0),CodigoDescripcionType())
        End Function
        
        ''' <summary>
        ''' Convenience form passing Nothing as userState.
        ''' </summary>
        Public Overloads Sub consultarTiposDatosAdicionalesAsync(ByVal authRequest As AuthRequestType)
            Me.consultarTiposDatosAdicionalesAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the additional-data-type query without blocking.
        ''' </summary>
        Public Overloads Sub consultarTiposDatosAdicionalesAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.consultarTiposDatosAdicionalesOperationCompleted Is Nothing) Then
                Me.consultarTiposDatosAdicionalesOperationCompleted = AddressOf Me.OnconsultarTiposDatosAdicionalesOperationCompleted
            End If
            ' One-element argument array.
            Me.InvokeAsync("consultarTiposDatosAdicionales", New Object() {authRequest}, Me.consultarTiposDatosAdicionalesOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarTiposDatosAdicionalesOperationCompleted(ByVal arg As Object)
            ' Dropped when no handler is attached.
            If (Not (Me.consultarTiposDatosAdicionalesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results: 0 arrayTiposDatosAdicionales, 1 evento.
                RaiseEvent consultarTiposDatosAdicionalesCompleted(Me, New consultarTiposDatosAdicionalesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other table queries, this one also returns arrayErrores. Results: 0
        ''' arrayActividades, with items named actividad, 1 arrayErrores, 2 evento.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://impl.service.wsmtxca.afip.gov.ar/service/consultarActividadesVigentes", RequestElementName:="consultarActividadesVigentesRequest", RequestNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", ResponseNamespace:="http://impl.service.wsmtxca.afip.gov.ar/service/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function consultarActividadesVigentes(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal authRequest As AuthRequestType, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("codigoDescripcion", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef arrayErrores() As CodigoDescripcionType, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef evento As CodigoDescripcionType) As <System.Xml.Serialization.XmlArrayAttribute("arrayActividades", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("actividad", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ActividadVigenteType()
            ' Only authRequest is sent. The reply still has three slots, because this query also
            ' reports errors.
            Dim results() As Object = Me.Invoke("consultarActividadesVigentes", New Object() {authRequest})
            ' Errors are at index 1. Code written for the other table queries would read evento
            ' from this slot and fail the cast.
            arrayErrores = CType(results(1),CodigoDescripcionType())
            ' evento is at index 2, not 1 as in the other tables.
            evento = CType(results(2),CodigoDescripcionType)
            ' Items are ActividadVigenteType named actividad. A missing array gives Nothing.
            Return CType(results(0),ActividadVigenteType())
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState.
        ''' </summary>
        Public Overloads Sub consultarActividadesVigentesAsync(ByVal authRequest As AuthRequestType)
            Me.consultarActividadesVigentesAsync(authRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the current-activities query without blocking.
        ''' </summary>
        Public Overloads Sub consultarActividadesVigentesAsync(ByVal authRequest As AuthRequestType, ByVal userState As Object)
            ' The delegate is cached per instance.
            If (Me.consultarActividadesVigentesOperationCompleted Is Nothing) Then
                Me.consultarActividadesVigentesOperationCompleted = AddressOf Me.OnconsultarActividadesVigentesOperationCompleted
            End If
            ' Same request as the blocking consultarActividadesVigentes.
            Me.InvokeAsync("consultarActividadesVigentes", New Object() {authRequest}, Me.consultarActividadesVigentesOperationCompleted, userState)
        End Sub
        
        Private Sub OnconsultarActividadesVigentesOperationCompleted(ByVal arg As Object)
            ' Skipped when no handler listens.
            If (Not (Me.consultarActividadesVigentesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results: 0 arrayActividades, 1 arrayErrores, 2 evento.
                RaiseEvent consultarActividadesVigentesCompleted(Me, New consultarActividadesVigentesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base CancelAsync is Protected; this Shadows wrapper makes it Public. It targets the
        ''' pending call started with the same userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards the state unchanged. If no pending call matches, nothing happens. A
            ' matching call still completes through its On...OperationCompleted method, with
            ' Cancelled True in the event arguments.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as a local service. It returns True only for the host
        ''' "localhost", in any letter case, on port 1024 or above. For example, localhost on port
        ''' 8080 gives True. Localhost on the default HTTP port 80, or the loopback address written
        ''' as digits, gives False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL counts as not local. A settings value that is Nothing therefore takes
            ' the constructor's Else branch and leaves the credentials as the base class set them.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing returns here before New Uri is reached, because New Uri would throw
                ' ArgumentNullException.
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed string. A bad URL in
            ' settings therefore makes the constructor fail before any call is made.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' The port test runs first. The host comparison is ordinal and ignores case, so
            ' "LOCALHOST" matches, but any other spelling of the local machine does not.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Reached for localhost on any port from 1024 upward. Example: port 1024 gives
                ' True, while port 1023 fails the first test and falls through.
                Return true
            End If
            ' Covers every other case. An https address on localhost without a port reports the
            ' scheme's default port 443, which passes the port test, so it gives True. An http
            ' address on localhost without a port reports 80 and gives False here.
            Return false
        End Function
    End Class
    
End Namespace
