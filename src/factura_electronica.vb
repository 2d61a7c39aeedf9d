' Reads the fields of an electronic invoice from the JSON stored on a factura entity. The request
' text (fe_request) is deserialized into FECAERequest. The response text (fe_response) is
' deserialized twice, once as FECAEResponse and once as FECompConsResponse. Each of these is done
' lazily on first access and then cached. Every fe_ property asks vRespuestaCaeCargada which shape
' is present: with a CAE response, amounts, dates and document type come from the first request
' detail, and CAE, number and point of sale from the first response detail; otherwise all come
' from the consult response. GenerarCodigoVerificador separately computes a check digit for a
' numeric code.
Imports modFiscal.wsfev1

Public Class factura_electronica
    Private _Factura As modEntities.factura

    ''' <summary>
    ''' The getter replaces Nothing with a new empty entity, so Factura never returns Nothing.
    ''' </summary>
    Public Property Factura As modEntities.factura
        Get
            If _Factura Is Nothing Then
                _Factura = New modEntities.factura
            End If
            Return _Factura
        End Get
        Set(value As modEntities.factura)
            ' Assigning a new factura does not clear the cached request and response objects
            ' below; they keep whatever was deserialized on first access.
            _Factura = value
        End Set
    End Property


    Sub New(ParFactura As modEntities.factura)
        _Factura = ParFactura
    End Sub

    ''' <summary>
    ''' Cached request; unlike the response getters, deserialization errors propagate to the caller,
    ''' and a Nothing result is not replaced, so the next access tries again.
    ''' </summary>
    Private _FECAERequest As FECAERequest
    Public ReadOnly Property FECAERequest() As FECAERequest
        Get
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
                ' Any deserialization error is swallowed, and Finally substitutes an empty
                ' FECAEResponse, so this property never returns Nothing; an empty object has no
                ' FeCabResp, which steers vRespuestaCaeCargada to the consult branch.
                Try
                    _FECAEResponse = Newtonsoft.Json.JsonConvert.DeserializeObject(Of FECAEResponse)(Factura.fe_response)
                Catch ex As Exception
                Finally
                    If _FECAEResponse Is Nothing Then
                        _FECAEResponse = New FECAEResponse()
                    End If
                End Try
            End If
            Return _FECAEResponse
        End Get
    End Property

    Private _FECompConsResponse As FECompConsResponse
    Public ReadOnly Property FECompConsResponse() As FECompConsResponse
        Get
            If _FECompConsResponse Is Nothing Then
                ' Same fe_response text, read as a consult response, with the same fallback to an
                ' empty object, so the else branches below see zero or Nothing fields rather than
                ' an exception when deserialization fails or yields Nothing.
                Try
                    _FECompConsResponse = Newtonsoft.Json.JsonConvert.DeserializeObject(Of FECompConsResponse)(Factura.fe_response)
                Catch ex As Exception
                Finally
                    If _FECompConsResponse Is Nothing Then
                        _FECompConsResponse = New FECompConsResponse()
                    End If
                End Try
            End If
            Return _FECompConsResponse
        End Get
    End Property
    Private ReadOnly Property vRespuestaCaeCargada() As Boolean
        Get
            ' The CAE branch is chosen only when the deserialized response carries a FeCabResp
            ' header; the IsNot Nothing test always passes because the getter never returns
            ' Nothing.
            Return FECAEResponse IsNot Nothing AndAlso Not FECAEResponse.FeCabResp Is Nothing
        End Get
    End Property
    Public ReadOnly Property fe_NumeroPuntoVenta As String
        Get
            If vRespuestaCaeCargada() Then
                ' Point of sale is passed to CerosAIzq with width 4 and fill character 0; the
                ' comprobante number below uses width 8.
                Return modFunciones.FuncUtiles.CerosAIzq(FECAEResponse.FeCabResp.PtoVta, 4, "0", True)
            Else
                Return modFunciones.FuncUtiles.CerosAIzq(FECompConsResponse.PtoVta, 4, "0", True)
            End If
        End Get
    End Property

    Public ReadOnly Property fe_NumeroComprobante As String
        Get
            If vRespuestaCaeCargada() Then
                ' Only the first response detail is read, so a CAE response must hold at least one
                ' FeDetResp entry; an empty array makes the index throw.
                Return modFunciones.FuncUtiles.CerosAIzq(FECAEResponse.FeDetResp(0).CbteDesde, 8, "0", True)
            Else
                Return modFunciones.FuncUtiles.CerosAIzq(FECompConsResponse.CbteDesde, 8, "0", True)
            End If
        End Get
    End Property

    Public ReadOnly Property fe_FechaCbte As Date
        Get
            If vRespuestaCaeCargada() Then
                Return FormatoFecha(FECAEResponse.FeDetResp(0).CbteFch)
            Else
                Return FormatoFecha(FECompConsResponse.CbteFch)
            End If
        End Get
    End Property

    Public ReadOnly Property fe_TieneFechaDesde As Boolean
        Get
            If vRespuestaCaeCargada() Then
                ' In the CAE branch the service and payment dates are taken from the first request
                ' detail, not from the response; the consult branch reads them from the consult
                ' response.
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

    ''' <summary>
    ''' An absent date and an unparsable one both come back as Date's default value, because Nothing
    ''' here and FormatoFecha's failure return are the same value.
    ''' </summary>
    Public ReadOnly Property fe_FechaServicioDesde() As Date
        Get
            If vRespuestaCaeCargada() Then
                If fe_TieneFechaDesde Then
                    Return FormatoFecha(FECAERequest.FeDetReq(0).FchServDesde)
                Else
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
            If vRespuestaCaeCargada() Then
                If fe_TieneFchVtoPago Then
                    Return FormatoFecha(FECAERequest.FeDetReq(0).FchVtoPago)
                Else
                    Return Nothing
                End If
            Else
                If fe_TieneFchVtoPago() Then
                    Return FormatoFecha(FECompConsResponse.FchVtoPago)
                Else
                    Return Nothing
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property fe_TieneFchVtoPago As Boolean
        Get
            If vRespuestaCaeCargada() Then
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
            If vRespuestaCaeCargada() Then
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

    Public ReadOnly Property fe_TieneFechaHasta As Boolean
        Get
            If vRespuestaCaeCargada() Then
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

    Public ReadOnly Property fe_CAE As String
        Get
            If vRespuestaCaeCargada() Then
                Return FECAEResponse.FeDetResp(0).CAE
            Else
                Return FECompConsResponse.CodAutorizacion
            End If
        End Get
    End Property

    Public ReadOnly Property fe_CAEVto As Date
        Get
            If vRespuestaCaeCargada() Then
                Return FormatoFecha(FECAEResponse.FeDetResp(0).CAEFchVto)
            Else
                Return FormatoFecha(FECompConsResponse.FchVto)
            End If
        End Get
    End Property

    Public ReadOnly Property fe_CAEVtoSinFormato() As String
        Get
            If vRespuestaCaeCargada() Then
                Return FECAEResponse.FeDetResp(0).CAEFchVto
            Else
                Return FECompConsResponse.FchVto
            End If
        End Get
    End Property

    Public ReadOnly Property fe_ImporteTotal As Decimal
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).ImpTotal
            Else
                Return FECompConsResponse.ImpTotal
            End If
        End Get
    End Property

    Public ReadOnly Property fe_TotalSinIVA As Decimal
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).ImpNeto
            Else
                Return FECompConsResponse.ImpNeto
            End If
        End Get
    End Property

    Public ReadOnly Property fe_TotalIva() As Decimal
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).ImpIVA
            Else
                Return FECompConsResponse.ImpIVA
            End If
        End Get
    End Property

    ''' <summary>
    ''' Keeps the detail's AlicIva entries whose Id equals the code FeTablas.GetAlicuotaIva returns
    ''' for valorDeIva, and returns the first one's Importe. With no Iva array, an empty one or no
    ''' match, the result is 0.
    ''' </summary>
    Public ReadOnly Property fe_TotalIva(ByVal valorDeIva As Decimal) As Decimal
        Get
            If vRespuestaCaeCargada() Then
                If Not FECAERequest.FeDetReq(0).Iva Is Nothing AndAlso FECAERequest.FeDetReq(0).Iva.Any Then
                    Dim Resultado = From i As AlicIva In FECAERequest.FeDetReq(0).Iva Where i.Id = FeTablas.GetAlicuotaIva(valorDeIva)
                    If Resultado IsNot Nothing AndAlso Resultado.Any Then
                        Return Resultado.First.Importe
                    End If
                End If
            Else
                If Not FECompConsResponse.Iva Is Nothing AndAlso FECompConsResponse.Iva.Any Then

                    Dim Resultado = From i As AlicIva In FECompConsResponse.Iva Where i.Id = FeTablas.GetAlicuotaIva(valorDeIva)
                    If Resultado IsNot Nothing AndAlso Resultado.Any Then
                        Return Resultado.First.Importe
                    End If
                End If
            End If
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Subtotal is net plus exempt plus IVA, leaving out ImpTotConc and ImpTrib; for ImpNeto 100,
    ''' ImpOpEx 10 and ImpIVA 21 it returns 131.
    ''' </summary>
    Public ReadOnly Property ImporteSubtotal() As Decimal
        Get
            If vRespuestaCaeCargada() Then
                With FECAERequest.FeDetReq(0)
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
    ''' Check digit over a string of digits. Digits at odd 1-based positions are summed and tripled,
    ''' digits at even positions are added, and the result is what is needed to reach the next
    ''' multiple of 10. For 1234: odd 1+3=4, tripled 12; even 2+4=6; total 18; digit 2.
    ''' </summary>
    Public Function GenerarCodigoVerificador(codigo As String) As Integer
        Dim suma_impares As Integer = SumarImpares(codigo)
        Dim triple_impares As Integer = 3 * suma_impares
        Dim suma_pares As Integer = SumarPares(codigo)
        Dim suma_total As Integer = triple_impares + suma_pares
        Return BuscarDigitoVerificador(suma_total)
    End Function

    Private Function SumarImpares(ByVal codigo As String) As Integer

        Dim res As Integer = 0
        Dim Largo As Integer = codigo.Length
        Dim i As Integer
        For i = 1 To Largo
            'Impar 1,3,5...etc 
            If ((i Mod 2) = 0) = False Then
                ' Each one-character substring is added to the Integer through implicit
                ' String-to-number conversion, so codigo must contain only digits; any other
                ' character makes the addition throw.
                Dim substr As String = codigo.Substring(i - 1, 1)
                res = res + substr
            End If
        Next i

        Return res
    End Function

    Private Function SumarPares(ByVal codigo As String) As Integer

        Dim res As Integer = 0
        Dim Largo As Integer = codigo.Length
        Dim i As Integer
        For i = 1 To Largo
            ' Par 2,4,6,...,n
            If (i Mod 2) = 0 Then
                Dim substr As String = codigo.Substring(i - 1, 1)
                res = res + substr
            End If
        Next i

        Return res
    End Function

    ''' <summary>
    ''' Tries 0 through 9 and returns the first i that makes Suma + i a multiple of 10; a sum
    ''' already ending in 0 yields 0, and 27 yields 3.
    ''' </summary>
    Private Function BuscarDigitoVerificador(ByVal Suma As Integer) As Integer
        Dim res As Integer
        Dim i As Integer = 0
        Do While i <= 9
            res = Suma + i
            If (res Mod 10) = 0 Then
                Return i
            End If
            i = i + 1
        Loop
        Return 0
    End Function

    Public ReadOnly Property fe_ImporteOtrosTributos As Decimal
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).ImpTrib
            Else
                Return FECompConsResponse.ImpTrib
            End If
        End Get
    End Property

    Public ReadOnly Property DocTipoDescripcion As String
        Get
            If vRespuestaCaeCargada() Then
                Return FeTablas.GetTipoDocNombre(FECAERequest.FeDetReq(0).DocTipo)
            Else
                Return FeTablas.GetTipoDocNombre(FECompConsResponse.DocTipo)
            End If
        End Get
    End Property

    Public ReadOnly Property DocTipoCodigo As Integer
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).DocTipo
            Else
                Return FECompConsResponse.DocTipo
            End If
        End Get
    End Property

    Public ReadOnly Property fe_Mon As String
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).MonId
            Else
                Return FECompConsResponse.MonId
            End If
        End Get
    End Property

    Public ReadOnly Property fe_MonCtz As Decimal
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).MonCotiz
            Else
                Return FECompConsResponse.MonCotiz
            End If
        End Get
    End Property

    Public ReadOnly Property fe_NumeroDocumento As String
        Get
            If vRespuestaCaeCargada() Then
                ' The document number comes from the first CAE response detail, not from the
                ' request, and is turned into text and trimmed.
                Return FECAEResponse.FeDetResp(0).DocNro.ToString.Trim
            Else
                Return FECompConsResponse.DocNro.ToString.Trim
            End If
        End Get
    End Property

    Public ReadOnly Property fe_ImporteGravado As Decimal
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).ImpNeto
            Else
                Return FECompConsResponse.ImpNeto
            End If
        End Get
    End Property

    Public ReadOnly Property fe_ImporteExento As Decimal
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).ImpOpEx
            Else
                Return FECompConsResponse.ImpOpEx
            End If
        End Get
    End Property

    Public ReadOnly Property fe_ImporteNoGravado As Decimal
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).ImpTotConc
            Else
                Return FECompConsResponse.ImpTotConc
            End If
        End Get
    End Property

    Public ReadOnly Property fe_Observaciones() As String
        Get
            ' Observations are read from the factura entity itself, not from the JSON, so both
            ' branches give the same value.
            Return Factura.observacion
        End Get
    End Property

    Public ReadOnly Property fe_CodigoTipoComprobante() As String
        Get
            If vRespuestaCaeCargada() Then
                Return FECAEResponse.FeCabResp.CbteTipo
            Else
                Return FECompConsResponse.CbteTipo
            End If
        End Get
    End Property

    Public ReadOnly Property fe_Tributos As Tributo()
        Get
            If vRespuestaCaeCargada() Then
                Return FECAERequest.FeDetReq(0).Tributos
            Else
                Return FECompConsResponse.Tributos
            End If
        End Get
    End Property

    ''' <summary>
    ''' Parses an eight-digit year-month-day string, the form used by CbteFch and CAEFchVto; a
    ''' Nothing provider means the current culture. Any other text, empty or Nothing yields Date's
    ''' default value instead of an error.
    ''' </summary>
    Public Function FormatoFecha(fechaString As String) As Date
        Dim nuevaFecha As Date
        If Date.TryParseExact(fechaString, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, nuevaFecha) Then
            Return nuevaFecha
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Changes only the cached objects, not Factura.fe_request or fe_response, so the new due date
    ''' lives only in this instance. It is written as yyyyMMdd to match what FormatoFecha parses.
    ''' </summary>
    Public Sub SetFechaVtoPago(ByVal nuevaFecha As Date)
        Dim nuevaFechaString As String = String.Format("{0:yyyyMMdd}", nuevaFecha)

        If vRespuestaCaeCargada() Then
            ' Reading the FECAERequest property forces the lazy load, so the field _FECAERequest
            ' is populated before it is written; the CAE branch edits the request even though the
            ' branch test looked at the response.
            If Not FECAERequest Is Nothing Then
                _FECAERequest.FeDetReq(0).FchVtoPago = nuevaFechaString
            End If
        Else
            If Not FECompConsResponse Is Nothing Then
                _FECompConsResponse.FchVtoPago = nuevaFechaString
            End If
        End If

    End Sub

End Class
