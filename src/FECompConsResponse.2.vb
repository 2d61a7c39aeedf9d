' Adds read-only display values on top of the web-service response it inherits. The date and
' voucher number are reformatted for display. A client name is resolved first from the attached
' factura and, failing that, by looking up a client from the response's document number. The
' Factura getter creates an empty factura on first read, so callers never get Nothing from it.
Imports modEntities
Imports modFunciones
Public Class FECompConsResponse
    Inherits wsfev1.FECompConsResponse
    Public ReadOnly Property v_CbteFch As String
        Get
            ' ParseExact throws if CbteFch is not exactly yyyyMMdd. CStr then writes the date in
            ' the current culture's pattern.
            Dim fecha As Date = DateTime.ParseExact(Me.CbteFch, "yyyyMMdd", Nothing)
            Return CStr(fecha)
        End Get
    End Property
    Public ReadOnly Property v_CbteDesde As String
        Get
            ' Passes width 8 and "0" as filler for the voucher number, the same arguments used for
            ' the number part of v_CbteNroConPtoVta.
            Return FuncUtiles.CerosAIzq(CStr(Me.CbteDesde), 8, "0", True)
        End Get
    End Property
    Public ReadOnly Property v_CbteNroConPtoVta As String
        Get
            Return FuncUtiles.CerosAIzq(CStr(Me.PtoVta), 4, "0", True) & "-" & FuncUtiles.CerosAIzq(CStr(Me.CbteDesde), 8, "0", True)
        End Get
    End Property
    Public ReadOnly Property v_Cliente As String
        Get
            ' Factura never returns Nothing, so the branch depends on id: a new, empty factura
            ' without a positive id falls through to the document lookup.
            If IsNothing(Me.Factura) = False AndAlso Me.Factura.id > 0 Then
                Return Me.Factura.vEntidadApeYNom
            Else
                Dim ocliente As New cliente
                ocliente = cargarCliente(Me.DocNro)
                If Not IsNothing(ocliente) AndAlso ocliente.id > 0 Then
                    Return ocliente.ApeyNom
                Else
                    Return ""
                End If
            End If
        End Get
    End Property
    ''' <summary>
    ''' Tries the number as a document number, then as a CUIL, and returns the first fill that sets
    ''' a positive entidad_id. CLng throws when NroDoc is not numeric.
    ''' </summary>
    Public Function cargarCliente(ByVal NroDoc As Object) As cliente
        Dim _Cliente As New cliente
        _Cliente.FillByNroDoc(CLng(NroDoc))
        If _Cliente.entidad_id > 0 Then Return _Cliente
        _Cliente.FillByCuil(CLng(NroDoc))
        If _Cliente.entidad_id > 0 Then Return _Cliente
        Return Nothing
    End Function
    Private Property _Factura As factura
    Public Property Factura As factura
        Get
            If IsNothing(Me._Factura) Then
                Me._Factura = New factura
            End If
            Return Me._Factura
        End Get
        Set(value As factura)
            Me._Factura = value
        End Set
    End Property
End Class
