' Wraps a stored invoice entity and exposes its electronic-invoice data by lazily deserializing
' the JSON request and response texts held on that entity. Almost every fe_ property picks its
' source through vRespuestaCaeCargada: when the stored response parses as an FECAEResponse with a
' header, values come from the first detail of the CAE request or response; otherwise they come
' from the same text parsed as an FECompConsResponse. Dates arrive as yyyyMMdd strings and become
' Date values through FormatoFecha. Each parsed object is cached on first read, so later changes
' to the entity's JSON are not seen, and SetFechaVtoPago edits only the cached object.
' GenerarCodigoVerificador separately computes a check digit from a digit string.
Imports System.Globalization
Imports modFiscal.wsfev1
Imports modFunciones

Public Class factura_electronica
    Private _Factura As modEntities.factura
    Public Property Factura() As modEntities.factura
        Get
            ' Creating an empty entity on first read lets the JSON properties below read its
            ' fields even when the constructor received Nothing.
            If _Factura Is Nothing Then _Factura = New modEntities.factura
            Return _Factura
        End Get
        Set(ByVal value As modEntities.factura)
            _Factura = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the entity as given; Nothing is accepted because the Factura getter replaces it on
    ''' first use.
    ''' </summary>
    Public Sub New(ParFactura As modEntities.factura)
        _Factura = ParFactura
    End Sub
    Private _FECAERequest As FECAERequest
    Public ReadOnly Property FECAERequest() As FECAERequest
        Get
            ' Parsed once and cached; unlike the two response properties, a parse error here is
            ' not caught and reaches the caller.
            If _FECAERequest Is Nothing Then
                _FECAERequest = Newtonsoft.Json.JsonConvert.DeserializeObject(Of FECAERequest)(Factura.fe_request)
            End If
            Return _FECAERequest
        End Get
    End Property
    Private _FECAEResponse As FECAEResponse
    Public ReadOnly Property FECAEResponse() As FECAEResponse
        Get
            If _FECAEResponse Is Nothing Then
                ' Any parse failure is swallowed and the Finally block substitutes an empty
                ' object, so this property never returns Nothing.
                Try
                    _FECAEResponse = Newtonsoft.Json.JsonConvert.DeserializeObject(Of FECAEResponse)(Factura.fe_response)
                Catch ex As Exception
                    Exit Try
                Finally
                    If _FECAEResponse Is Nothing Then _FECAEResponse = New FECAEResponse
                End Try
            End If
            Return _FECAEResponse
        End Get
    End Property
    Private _FECompConsResponse As FECompConsResponse
    Public ReadOnly Property FECompConsResponse() As FECompConsResponse
        Get
            If _FECompConsResponse Is Nothing Then
                Try
                    ' The same fe_response text is parsed a second time as the query-result shape;
                    ' which shape carries a header decides the source of every fe_ property.
                    _FECompConsResponse = Newtonsoft.Json.JsonConvert.DeserializeObject(Of FECompConsResponse)(Factura.fe_response)
                Catch ex As Exception
                    Exit Try
                Finally
                    If _FECompConsResponse Is Nothing Then _FECompConsResponse = New FECompConsResponse
                End Try
            End If
            Return _FECompConsResponse
        End Get
    End Property
    Private ReadOnly Property vRespuestaCaeCargada As Boolean
        Get
            ' Because FECAEResponse never returns Nothing, the deciding test is whether FeCabResp
            ' was filled by the parse.
            Return ((Not FECAEResponse Is Nothing) AndAlso (Not FECAEResponse.FeCabResp Is Nothing))
        End Get
    End Property
    Public ReadOnly Property fe_NumeroPuntoVenta() As String
        Get
            If vRespuestaCaeCargada Then
                ' Width 4 is passed for the point of sale, against width 8 for the receipt number
                ' below.
                Return FuncUtiles.CerosAIzq(FECAEResponse.FeCabResp.PtoVta, 4, "0", True)
            Else
                Return FuncUtiles.CerosAIzq(FECompConsResponse.PtoVta, 4, "0", True)
            End If
        End Get
    End Property
    Public ReadOnly Property fe_NumeroComprobante() As String
        Get
            If vRespuestaCaeCargada Then
                ' Only the first detail entry is read; the CAE path expects FeDetResp to hold at
                ' least one element whenever the header is present.
                Return FuncUtiles.CerosAIzq(FECAEResponse.FeDetResp(0).CbteDesde, 8, "0", True)
            Else
                Return FuncUtiles.CerosAIzq(FECompConsResponse.CbteDesde, 8, "0", True)
            End If
        End Get
    End Property
    Public ReadOnly Property fe_FechaCbte() As Date
        Get
            If vRespuestaCaeCargada Then
                ' An unparseable or missing date comes back as the default Date rather than
                ' raising an error.
                Return FormatoFecha(FECAEResponse.FeDetResp(0).CbteFch)
            Else
                Return FormatoFecha(FECompConsResponse.CbteFch)
            End If
        End Get
    End Property
    Public ReadOnly Property fe_TieneFechaDesde() As Boolean
        Get
            If vRespuestaCaeCargada Then
                ' On the CAE path the service dates are read from the request that was sent, not
                ' from the response.
                If Not FECAERequest.FeDetReq(0).FchServDesde Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            Else
                If Not FECompConsResponse.FchServDesde Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property fe_FechaServicioDesde() As Date
        Get
            If vRespuestaCaeCargada Then
                If fe_TieneFechaDesde Then
                    Return FormatoFecha(FECAERequest.FeDetReq(0).FchServDesde)
                Else
                    ' Returning Nothing from a Date property yields the default Date (year 1),
                    ' which callers have to treat as "no date".
                    Return Nothing
                End If
            Else
                If fe_TieneFechaDesde Then
                    Return FormatoFecha(FECompConsResponse.FchServDesde)
                Else
                    Return Nothing
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property fe_FchVtoPago() As Date
        Get
            If vRespuestaCaeCargada Then
                ' Same pattern as the service-from date: presence is checked first, then the
                ' yyyyMMdd text is converted.
                If fe_TieneFchVtoPago Then
                    Return FormatoFecha(FECAERequest.FeDetReq(0).FchVtoPago)
                Else
                    Return Nothing
                End If
            Else
                If fe_TieneFchVtoPago Then
                    Return FormatoFecha(FECompConsResponse.FchVtoPago)
                Else
                    Return Nothing
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property fe_TieneFchVtoPago() As Boolean
        Get
            If vRespuestaCaeCargada Then
                If Not FECAERequest.FeDetReq(0).FchVtoPago Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            Else
                If Not FECompConsResponse.FchVtoPago Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property fe_FechaServicioHasta() As Date
        Get
            If vRespuestaCaeCargada Then
                If fe_TieneFechaHasta Then
                    Return FormatoFecha(FECAERequest.FeDetReq(0).FchServHasta)
                Else
                    Return Nothing
                End If
            Else
                If fe_TieneFechaHasta Then
                    Return FormatoFecha(FECompConsResponse.FchServHasta)
                Else
                    Return Nothing
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property fe_TieneFechaHasta() As Boolean
        Get
            If vRespuestaCaeCargada Then
                If Not FECAERequest.FeDetReq(0).FchServHasta Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            Else
                If Not FECompConsResponse.FchServHasta Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property fe_CAE() As String
        Get
            If vRespuestaCaeCargada Then
                ' The query result names the authorization code CodAutorizacion instead of CAE.
                Return FECAEResponse.FeDetResp(0).CAE
            Else
                Return FECompConsResponse.CodAutorizacion
            End If
        End Get
    End Property
    Public ReadOnly Property fe_CAEVto() As Date
        Get
            If vRespuestaCaeCargada Then
                Return FormatoFecha(FECAEResponse.FeDetResp(0).CAEFchVto)
            Else
                Return FormatoFecha(FECompConsResponse.FchVto)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the expiry as the raw yyyyMMdd text, without going through FormatoFecha.
    ''' </summary>
    Public ReadOnly Property fe_CAEVtoSinFormato() As String
        Get
            If vRespuestaCaeCargada Then
                Return FECAEResponse.FeDetResp(0).CAEFchVto
            Else
                Return FECompConsResponse.FchVto
            End If
        End Get
    End Property
    Public ReadOnly Property fe_ImporteTotal() As Decimal
        Get
            If vRespuestaCaeCargada Then
                ' On the CAE path all amounts come from the first detail of the request.
                Return FECAERequest.FeDetReq(0).ImpTotal
            Else
                Return FECompConsResponse.ImpTotal
            End If
        End Get
    End Property
    Public ReadOnly Property fe_TotalSinIVA() As Decimal
        Get
            If vRespuestaCaeCargada Then
                Return FECAERequest.FeDetReq(0).ImpNeto
            Else
                Return FECompConsResponse.ImpNeto
            End If
        End Get
    End Property
    Public ReadOnly Property fe_TotalIva() As Decimal
        Get
            If vRespuestaCaeCargada Then
                Return FECAERequest.FeDetReq(0).ImpIVA
            Else
                Return FECompConsResponse.ImpIVA
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the Importe of the VAT entry whose Id matches FeTablas.GetAlicuotaIva(valorDeIva);
    ''' when several entries match, only the first counts.
    ''' </summary>
    Public ReadOnly Property fe_TotalIva(ByVal valorDeIva As Decimal) As Decimal
        Get
            If vRespuestaCaeCargada Then
                If Not FECAERequest.FeDetReq(0).Iva Is Nothing Then
                    If FECAERequest.FeDetReq(0).Iva.Any Then
                        ' Where is evaluated lazily, so GetAlicuotaIva runs again for each element
                        ' during both Any and First; Where never yields Nothing, so the null check
                        ' below always passes.
                        Dim dato = FECAERequest.FeDetReq(0).Iva.Where(Function(i) i.Id = FeTablas.GetAlicuotaIva(valorDeIva))
                        If Not dato Is Nothing Then
                            If dato.Any Then
                                Return dato.First.Importe
                            End If
                        End If
                    End If
                End If
            Else
                If Not FECompConsResponse.Iva Is Nothing Then
                    If FECompConsResponse.Iva.Any Then
                        Dim dato = FECompConsResponse.Iva.Where(Function(i) i.Id = FeTablas.GetAlicuotaIva(valorDeIva))
                        If Not dato Is Nothing Then
                            If dato.Any Then
                                Return dato.First.Importe
                            End If
                        End If
                    End If
                End If
            End If
            ' Reached when the VAT array is Nothing or empty, or when no entry matches the
            ' requested rate.
            Return 0
        End Get
    End Property
    Public ReadOnly Property ImporteSubtotal As Decimal
        Get
            If vRespuestaCaeCargada Then
                With FECAERequest.FeDetReq(0)
                    ' The subtotal is net plus exempt plus VAT, leaving out ImpTotConc and
                    ' ImpTrib; for example 100 + 0 + 21 gives 121.
                    Return .ImpNeto + .ImpOpEx + .ImpIVA
                End With
            Else
                With FECompConsResponse
                    Return .ImpNeto + .ImpOpEx + .ImpIVA
                End With
            End If
        End Get
    End Property
    ''' <summary>
    ''' Triples the sum of digits at odd 1-based positions, adds the sum at even positions, then
    ''' picks the digit that brings the total up to a multiple of 10. For "123": odd positions give
    ''' 1+3=4, tripled to 12; the even position gives 2; the sum is 14, so the result is 6 because
    ''' 14+6=20.
    ''' </summary>
    Public Function GenerarCodigoVerificador(codigo As String) As Integer
        Dim sumaImpar, sumaPar As Integer
        sumaImpar = SumarImpares(codigo)

        Dim tripleImpar As Integer = 3 * sumaImpar

        sumaPar = SumarPares(codigo)
        Dim suma As Integer = tripleImpar + sumaPar

        Return BuscarDigitoVerificador(suma)
    End Function
    Private Function SumarImpares(codigo As String) As Integer
        Dim suma As Integer = 0
        For I As Integer = 1 To codigo.Length
            If I Mod 2 <> 0 Then
                Dim valor As String = codigo.Substring(I - 1, 1)
                ' Adding a String to an Integer relies on implicit conversion; a non-digit
                ' character raises InvalidCastException, and an empty code gives a sum of 0.
                suma += valor
            End If
        Next I
        Return suma
    End Function
    Private Function SumarPares(codigo As String) As Integer
        Dim suma As Integer = 0
        For I As Integer = 1 To codigo.Length
            If I Mod 2 = 0 Then
                Dim valor As String = codigo.Substring(I - 1, 1)
                suma += valor
            End If
        Next I
        Return suma
    End Function
    Private Function BuscarDigitoVerificador(Suma As Integer) As Integer
        For I As Integer = 0 To 9
            Dim total As Integer = Suma + I
            If total Mod 10 = 0 Then
                Return I
            End If
        Next I
        Return 0
    End Function
    Public ReadOnly Property fe_ImporteOtrosTributos() As Decimal
        Get
            If vRespuestaCaeCargada Then
                Return FECAERequest.FeDetReq(0).ImpTrib
            Else
                Return FECompConsResponse.ImpTrib
            End If
        End Get
    End Property
    Public ReadOnly Property DocTipoDescripcion() As String
        Get
            If vRespuestaCaeCargada Then
                ' The document type code is turned into its name through the FeTablas lookup.
                Return FeTablas.GetTipoDocNombre(FECAERequest.FeDetReq(0).DocTipo)
            Else
                Return FeTablas.GetTipoDocNombre(FECompConsResponse.DocTipo)
            End If
        End Get
    End Property
    Public ReadOnly Property DocTipoCodigo() As Integer
        Get
            If vRespuestaCaeCargada Then
                Return FECAERequest.FeDetReq(0).DocTipo
            Else
                Return FECompConsResponse.DocTipo
            End If
        End Get
    End Property
    Public ReadOnly Property fe_Mon() As String
        Get
            If vRespuestaCaeCargada Then
                Return FECAERequest.FeDetReq(0).MonId
            Else
                Return FECompConsResponse.MonId
            End If
        End Get
    End Property
    Public ReadOnly Property fe_MonCtz() As Decimal
        Get
            If vRespuestaCaeCargada Then
                Return FECAERequest.FeDetReq(0).MonCotiz
            Else
                Return FECompConsResponse.MonCotiz
            End If
        End Get
    End Property
    Public ReadOnly Property fe_NumeroDocumento() As String
        Get
            If vRespuestaCaeCargada Then
                ' The document number is taken from the response and trimmed after conversion to
                ' text.
                Return FECAEResponse.FeDetResp(0).DocNro.ToString.Trim
            Else
                Return FECompConsResponse.DocNro.ToString.Trim
            End If
        End Get
    End Property
    Public ReadOnly Property fe_ImporteGravado() As Decimal
        Get
            If vRespuestaCaeCargada Then
                ' Returns the same value as fe_TotalSinIVA.
                Return FECAERequest.FeDetReq(0).ImpNeto
            Else
                Return FECompConsResponse.ImpNeto
            End If
        End Get
    End Property
    Public ReadOnly Property fe_ImporteExento() As Decimal
        Get
            If vRespuestaCaeCargada Then
                Return FECAERequest.FeDetReq(0).ImpOpEx
            Else
                Return FECompConsResponse.ImpOpEx
            End If
        End Get
    End Property
    Public ReadOnly Property fe_ImporteNoGravado() As Decimal
        Get
            If vRespuestaCaeCargada Then
                ' ImpTotConc is reported as the non-taxed amount, which is separate from the
                ' exempt amount ImpOpEx.
                Return FECAERequest.FeDetReq(0).ImpTotConc
            Else
                Return FECompConsResponse.ImpTotConc
            End If
        End Get
    End Property
    Public ReadOnly Property fe_Observaciones() As String
        Get
            ' This is the only value read straight from the entity rather than from the parsed
            ' JSON.
            Return Factura.observacion
        End Get
    End Property
    Public ReadOnly Property fe_CodigoTipoComprobante() As String
        Get
            If vRespuestaCaeCargada Then
                Return FECAEResponse.FeCabResp.CbteTipo
            Else
                Return FECompConsResponse.CbteTipo
            End If
        End Get
    End Property
    Public ReadOnly Property fe_Tributos() As Tributo()
        Get
            If vRespuestaCaeCargada Then
                ' Returns the cached array itself, so changes to its elements also change the
                ' cached request or response object.
                Return FECAERequest.FeDetReq(0).Tributos
            Else
                Return FECompConsResponse.Tributos
            End If
        End Get
    End Property
    Public Function FormatoFecha(fechaString As String) As Date
        Dim Resultado As Date
        ' Only an exact eight-digit year-month-day string parses; Nothing, an empty string or any
        ' other layout falls through to the default Date.
        If Date.TryParseExact(fechaString, "yyyyMMdd", Nothing, DateTimeStyles.None, Resultado) Then Return Resultado
        Return Nothing
    End Function 'FormatoFecha
    Public Sub SetFechaVtoPago(nuevaFecha As Date)
        ' Written in the same yyyyMMdd layout that FormatoFecha reads back.
        Dim nuevaFechaString = String.Format("{0:yyyyMMdd}", nuevaFecha)
        If vRespuestaCaeCargada Then
            ' Reading the FECAERequest property triggers the lazy parse, which fills the
            ' _FECAERequest field written on the next line; the change stays in memory and is not
            ' copied back to Factura.fe_request.
            If (Not FECAERequest Is Nothing) Then
                _FECAERequest.FeDetReq(0).FchVtoPago = nuevaFechaString
            End If
        Else
            ' The same applies on the query path: going through the property first makes sure
            ' _FECompConsResponse has been parsed before it is modified.
            If (Not FECompConsResponse Is Nothing) Then
                _FECompConsResponse.FchVtoPago = nuevaFechaString
            End If
        End If

    End Sub
End Class 'factura_electronica
