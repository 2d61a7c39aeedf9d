Imports modEntities
Imports modFunciones

''' <summary>
''' Clase para extender la estructura FECompConsResponse y ponerla como en la vb6
''' </summary>
''' <remarks></remarks>
Public Class FECompConsResponse
    Inherits wsfev1.FECompConsResponse
    'Para tener acceso a los adicionales de entidad

    Public ReadOnly Property v_CbteFch As String
        Get
            ' CbteFch must be in yyyyMMdd form or ParseExact throws FormatException. CStr formats
            ' the date in the current culture's date pattern.
            Dim fecha As DateTime = Date.ParseExact(CbteFch, "yyyyMMdd", Nothing)
            Return CStr(fecha)
        End Get
    End Property

    Public ReadOnly Property v_CbteDesde() As String
        Get
            ' The number is padded to 8 characters, the same width used for it in
            ' v_CbteNroConPtoVta.
            Return FuncUtiles.CerosAIzq(CbteDesde, 8, "0", True)
        End Get
    End Property

    Public ReadOnly Property v_CbteNroConPtoVta() As String
        Get
            ' The point of sale is padded to 4 characters and the number to 8, joined by "-".
            Return FuncUtiles.CerosAIzq(PtoVta, 4, "0", True) & "-" & FuncUtiles.CerosAIzq(CbteDesde, 8, "0", True)
        End Get
    End Property

    ''' <summary>
    ''' Con este campo se busca principalmente cargar el cliente (entidad) en una factura a través de los datos que se recibieron
    ''' vía FECompConsRequest. Una vez cargado el cliente rescatamos el apellido y nombre que tiene para mostrar en la grilla
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property v_Cliente As String
        Get
            ' The Factura getter never returns Nothing, so id > 0 is what separates a loaded
            ' invoice from the empty placeholder.
            If Factura IsNot Nothing AndAlso Factura.id > 0 Then
                Return Factura.vEntidadApeYNom
            Else
                'Tratamos de cargar el Cliente en el cliente
                Dim nCliente As cliente = cargarCliente(DocNro)
                If nCliente IsNot Nothing AndAlso nCliente.id > 0 Then
                    Return nCliente.ApeyNom
                Else
                    Return ""
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' CLng throws if NroDoc cannot be converted. The same object is first filled by document
    ''' number and then by CUIL. Nothing is returned when neither fill sets entidad_id above zero.
    ''' </summary>
    Public Function cargarCliente(NroDoc As Object) As cliente
        Dim nCliente As New cliente
        Dim nroDocumento As Int64 = CLng(NroDoc)
        nCliente.FillByNroDoc(nroDocumento)
        If nCliente.entidad_id > 0 Then
            Return nCliente
        Else
            'si no es cuit busco por cuil
            nCliente.FillByCuil(nroDocumento)
            If nCliente.entidad_id > 0 Then
                Return nCliente
            End If
        End If
        Return Nothing
    End Function

    Private __Factura As factura
    Private Property _Factura As factura
        Get
            Return __Factura
        End Get
        Set(ByVal value As factura)
            __Factura = value
        End Set
    End Property

    Public Property Factura As factura

        Get
            ' The invoice is created on first read, so callers always get an instance.
            If _Factura Is Nothing Then
                _Factura = New factura
            End If
            Return _Factura
        End Get
        Set(ByVal value As factura)
            _Factura = value
        End Set
    End Property

End Class
