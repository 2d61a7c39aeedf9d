Imports System.Configuration

''' <summary>
''' The session of the host program: its company, branch and configuration, and one database
''' connection named "modEntities" in the host's configuration (connectionStrings).
''' </summary>
Public Class ClsVariablesSesion
    Public Shared ReadOnly Property Instancia As New ClsVariablesSesion

    Public Property Empresa As empresa
    Public Property Sucursal As sucursal
    Public Property cfg As New cfg_Configuracion
    ''' <summary>The transaction the host has open on getConn, if any; the host clears it when done.</summary>
    Public Property Trn As MySqlTransaction

    Private _conn As MySqlConnection

    Private Shared ReadOnly Property CadenaConexion As String
        Get
            Return ConfigurationManager.ConnectionStrings("modEntities")?.ConnectionString
        End Get
    End Property

    ''' <summary>The database server named by the connection string.</summary>
    Public Shared ReadOnly Property DbDomain As String
        Get
            Return New MySqlConnectionStringBuilder(If(CadenaConexion, "")).Server
        End Get
    End Property

    ''' <summary>The session connection, opened on first use.</summary>
    Public Function getConn() As MySqlConnection
        If _conn Is Nothing Then _conn = New MySqlConnection(CadenaConexion)
        If _conn.State <> Data.ConnectionState.Open Then _conn.Open()
        Return _conn
    End Function

    ''' <summary>The transaction open on the session connection (Trn), or Nothing.</summary>
    Public Function getTrn() As MySqlTransaction
        Return Trn
    End Function

    ''' <summary>A command on the session connection, inside its transaction.</summary>
    Friend Shared Function Comando(sql As String, ParamArray parametros() As Object) As MySqlCommand
        Return Comando(Instancia.getConn, Instancia.getTrn, sql, parametros)
    End Function

    ''' <summary>Parameters are given as name, value pairs.</summary>
    Friend Shared Function Comando(conn As MySqlConnection, trn As MySqlTransaction, sql As String, ParamArray parametros() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, conn, trn)
        For i = 0 To parametros.Length - 2 Step 2
            cmd.Parameters.AddWithValue(CStr(parametros(i)), parametros(i + 1))
        Next
        Return cmd
    End Function
End Class

Public Class ClsMain
    Public Shared ReadOnly Property FechaHoy As Date
        Get
            Return Date.Today
        End Get
    End Property

    Public Shared ReadOnly Property FechaHora As Date
        Get
            Return Date.Now
        End Get
    End Property
End Class

Public Class ClsEnumerados
    ''' <summary>Who may see or change a parameter.</summary>
    Public Enum Acceso
        General
        MUESTRA
        Lectura
        Escritura
    End Enum

    Public Shared ReadOnly Property Instancia As New ClsEnumerados

    Private _lstAfipTablas As List(Of afip_tablas)
    ''' <summary>ARCA's code tables, read once from the afip_tablas table.</summary>
    Public ReadOnly Property lstAfipTablas As List(Of afip_tablas)
        Get
            If _lstAfipTablas Is Nothing Then _lstAfipTablas = afip_tablas.Cargar()
            Return _lstAfipTablas
        End Get
    End Property
End Class

Public Class cfg_Configuracion
    Public Enum cfg_proyecto
        GENERAL
        SOLVANO
    End Enum

    Public Property proyecto As cfg_proyecto

    ''' <summary>Whether the company collects IIBB perceptions (parameter "ES AGENTE DE PERCEPCION" = SI).</summary>
    Public Shared ReadOnly Property Param_ES_AGENTE_DE_PERCEPCION As Boolean
        Get
            Return parametro.GetValor("ES AGENTE DE PERCEPCION", "NO", "SI si la empresa es agente de percepción de IIBB",
                                      ClsEnumerados.Acceso.Escritura, "VENTA").Trim.ToUpper = "SI"
        End Get
    End Property
End Class

Public Class dbCOLUMNS
    ''' <summary>The value a column of this type holds when it was never set: "" for text, the type's zero otherwise.</summary>
    Public Shared Function getDefaultValue(tipo As Type) As Object
        If tipo Is GetType(String) Then Return ""
        Return If(tipo.IsValueType, Activator.CreateInstance(tipo), Nothing)
    End Function
End Class
