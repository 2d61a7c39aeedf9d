Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Web.Services.Protocols
Imports modFiscal.wsfev1

''' <summary>
''' Detecta si ARCA esta caido (no es un problema de la red del negocio) y permite
''' formular un mensaje claro para el usuario.
'''
''' El estado "ARCA no disponible" se deduce de las dos verificaciones reales:
''' 1) FEDummy    -> si responde parcial/mal, ARCA no responde.
''' 2) Internet   -> si no hay internet, no echamos la culpa a ARCA.
''' El resultado se cachea unos segundos para no martillar los WS.
''' </summary>
Public NotInheritable Class ArcaDisponibilidad

    ''' <summary>
    ''' Mensaje que se le muestra SIEMPRE al usuario cuando la caida es de ARCA.
    ''' </summary>
    Public Const MENSAJE_ARCA_NO_DISPONIBLE As String =
        "ARCA no está respondiendo en este momento. No es un problema de tu sistema." & vbCrLf & vbCrLf &
        "Si necesitás facturar ya, guardala como Factura Prueba y usá Conciliar cuando ARCA vuelva." & vbCrLf & vbCrLf

    ''' <summary>
    ''' Timeouts are in milliseconds; VIGENCIA_CONSULTA_SEG is in seconds.
    ''' </summary>
    Private Const TIMEOUT_DUMMY_MS As Integer = 10000
    Private Const TIMEOUT_INTERNET_MS As Integer = 5000
    Private Const URL_CONTROL_INTERNET As String = "https://www.google.com/generate_204"
    Private Const VIGENCIA_CONSULTA_SEG As Integer = 60

    ''' <summary>
    ''' MinValue makes the first call always probe.
    ''' </summary>
    Private Shared _ultimaConsulta As DateTime = DateTime.MinValue
    Private Shared _ultimoResultado As Boolean = False
    Private Shared ReadOnly _lock As New Object()

    Private Sub New()
    End Sub

#Region "Mensaje por causa"

    ''' <summary>
    ''' Elige el mensaje de error a mostrarle al usuario segun la causa:
    ''' - error interno de ARCA: mensaje amigable unico.
    ''' - posible caida y ARCA realmente no disponible: mensaje amigable unico.
    ''' - cualquier otro caso: mensaje original.
    ''' </summary>
    Public Shared Function MensajeSegunCausa(ByVal ex As Exception) As String
        If ex Is Nothing Then Return Nothing
        ' Walks the whole InnerException chain, so the exception wrapping in ClsWsAA.Inicializar
        ' does not hide the cause.
        If EsErrorInternoArca(ex) Then Return MENSAJE_ARCA_NO_DISPONIBLE
        ' The cheap type check runs first, so the network probe runs only for errors that could be
        ' an outage.
        If PuedeSerCaidaArca(ex) AndAlso ArcaNoDisponible() Then Return MENSAJE_ARCA_NO_DISPONIBLE
        Return ex.Message
    End Function

    ''' <summary>
    ''' Indica si un codigo de error de ARCA corresponde a error de servidor.
    ''' </summary>
    Public Shared Function EsCodigoErrorInterno(ByVal codigo As Integer) As Boolean
        ' Only 500, 501 and 502 count; other 5xx codes do not.
        Return codigo = 500 OrElse codigo = 501 OrElse codigo = 502
    End Function

    Private Shared Function EsErrorInternoArca(ByVal ex As Exception) As Boolean
        Dim actual As Exception = ex
        Do While actual IsNot Nothing
            If TypeOf actual Is ArcaErrorInternoException Then Return True
            actual = actual.InnerException
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Indica si el error sugiere que NO se pudo completar la operacion porque
    ''' ARCA no contesto (fault SOAP, timeout, conexion rota, error HTTP de servidor
    ''' o respuesta invalida), y no porque el comprobante o los datos tengan un problema propio.
    ''' </summary>
    Public Shared Function PuedeSerCaidaArca(ByVal ex As Exception) As Boolean
        Dim actual As Exception = ex
        Do While actual IsNot Nothing
            If TypeOf actual Is SoapException Then Return True
            If TypeOf actual Is TimeoutException OrElse
               TypeOf actual Is SocketException OrElse
               TypeOf actual Is System.IO.IOException Then Return True
            Dim we = TryCast(actual, WebException)
            If we IsNot Nothing Then
                If we.Status = WebExceptionStatus.ProtocolError Then
                    ' 5xx puede ser caida del servidor; 4xx es del cliente (no es caida).
                    Dim resp = TryCast(we.Response, HttpWebResponse)
                    ' No HttpWebResponse at all is also treated as a possible outage.
                    Return resp Is Nothing OrElse resp.StatusCode >= HttpStatusCode.InternalServerError
                End If
                ' Non-protocol statuses (connect failures, timeouts, name resolution) count as
                ' possible outages.
                Return True
            End If
            ' A SOAP client that receives an HTML page instead of XML reports it this way; that
            ' means something other than the service answered.
            If TypeOf actual Is InvalidOperationException AndAlso actual.Message.Contains("text/html") Then Return True
            actual = actual.InnerException
        Loop
        Return False
    End Function

#End Region

#Region "Consulta de estado"

    ''' <summary>
    ''' Determina si ARCA esta no disponible: FEDummy informa algun servidor caido,
    ''' o no responde y hay internet. El resultado se reutiliza durante
    ''' VIGENCIA_CONSULTA_SEG segundos para no sobrecargar los WS.
    ''' </summary>
    Public Shared Function ArcaNoDisponible() As Boolean
        ' The lock covers only the cache read and write, not the probe. Concurrent callers after
        ' expiry may each run their own probe. A cached False is reused just like True.
        SyncLock _lock
            Dim edad = DateTime.Now - _ultimaConsulta
            If edad.TotalSeconds < VIGENCIA_CONSULTA_SEG Then Return _ultimoResultado
        End SyncLock

        Dim resultado As Boolean
        Try
            Using servicio As New wsfev1.Service()
                servicio.Timeout = TIMEOUT_DUMMY_MS
                Dim dummy = servicio.FEDummy()
                resultado = (dummy Is Nothing OrElse
                             Not EsOk(dummy.AppServer) OrElse
                             Not EsOk(dummy.DbServer) OrElse
                             Not EsOk(dummy.AuthServer))
            End Using
        Catch
            ' No contesta FEDummy: caida de ARCA, salvo que no haya internet.
            resultado = HayInternet()
        End Try

        SyncLock _lock
            _ultimaConsulta = DateTime.Now
            _ultimoResultado = resultado
        End SyncLock

        Return resultado
    End Function

    Private Shared Function EsOk(ByVal valor As String) As Boolean
        ' Nothing is treated as empty. Surrounding spaces and letter case are ignored.
        Return String.Equals((If(valor, "")).Trim(), "OK", StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Function HayInternet() As Boolean
        Try
            Dim req = CType(WebRequest.Create(URL_CONTROL_INTERNET), HttpWebRequest)
            req.Method = "GET"
            req.Timeout = TIMEOUT_INTERNET_MS
            Using resp As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
                Return True
            End Using
        Catch ex As WebException When ex.Status = WebExceptionStatus.ProtocolError
            ' Llego una respuesta HTTP de error: hay internet.
            Return True
        Catch
            Return False
        End Try
    End Function

#End Region

End Class

''' <summary>
''' Excepcion que se lanza cuando ARCA devuelve un error de servidor.
''' </summary>
Public Class ArcaErrorInternoException
    Inherits Exception

    Public Sub New(ByVal mensaje As String)
        MyBase.New(mensaje)
    End Sub

End Class
