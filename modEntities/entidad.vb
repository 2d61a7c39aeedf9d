''' <summary>A person or company: client, branch or destination of a delivery note.</summary>
Public Class entidad
    Inherits ConAdicionales

    Public Property id As Integer
    Public Property apellido As String = ""
    Public Property nombre As String = ""
    Public Property tipo_documento As String = ""
    Public Property nro_documento As String = ""
    ''' <summary>CUIT or CUIL, usually with dashes ("20-12345678-6").</summary>
    Public Property cuil As String = ""
    ''' <summary>IVA condition as text ("RESPONSABLE INSCRIPTO", "CONSUMIDOR FINAL", ...).</summary>
    Public Property iva As String = ""
    Public Property domicilio As String = ""
    Public Property CondicionIva As condicion_iva
    Public Property Localidad As localidad

    Public ReadOnly Property AyN As String
        Get
            Return (apellido.Trim & " " & nombre.Trim).Trim
        End Get
    End Property

    ''' <summary>The CUIT/CUIL when there is one, else the document number.</summary>
    Public ReadOnly Property cuitOdni As String
        Get
            Return If(String.IsNullOrWhiteSpace(cuil), nro_documento, cuil)
        End Get
    End Property

    Public ReadOnly Property vLocalidad As String
        Get
            Return If(Localidad Is Nothing, "", Localidad.nombre)
        End Get
    End Property

    ''' <summary>The bank accounts of the entity, read from entidad_cuenta.</summary>
    Public ReadOnly Property lstEntidadCuenta As List(Of entidad_cuenta)
        Get
            Dim lst As New List(Of entidad_cuenta)
            Using dr = ClsVariablesSesion.Comando("SELECT id, cbu FROM entidad_cuenta WHERE entidad_id = @id ORDER BY id", "@id", id).ExecuteReader()
                While dr.Read()
                    lst.Add(New entidad_cuenta With {.id = dr.GetInt32(0), .cbu = dr.GetString(1)})
                End While
            End Using
            Return lst
        End Get
    End Property
End Class

''' <summary>A client: a row of cliente tied to its entidad, whose data it carries.</summary>
Public Class cliente
    Inherits entidad

    ''' <summary>The client's own id; seen as an entidad, id is the entity's.</summary>
    Public Shadows Property id As Integer

    Public Property entidad_id As Integer
        Get
            Return MyBase.id
        End Get
        Set(value As Integer)
            MyBase.id = value
        End Set
    End Property

    Public ReadOnly Property Entidad As entidad
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property ApeyNom As String
        Get
            Return AyN
        End Get
    End Property

    ''' <summary>"SI" when the client is enrolled for Facturas de Crédito Electrónica.</summary>
    Public ReadOnly Property vCaractAFIPFCE As String
        Get
            Return getAdicional("CARACT_AFIP_FCE").ToUpper
        End Get
    End Property

    ''' <summary>Loads the client whose document number is nroDoc; entidad_id stays 0 when there is none.</summary>
    Public Sub FillByNroDoc(nroDoc As Long)
        Fill("e.nro_documento = @doc", nroDoc)
    End Sub

    ''' <summary>Loads the client whose CUIT/CUIL, without dashes, is cuil; entidad_id stays 0 when there is none.</summary>
    Public Sub FillByCuil(cuil As Long)
        Fill("REPLACE(e.cuil, '-', '') = @doc", cuil)
    End Sub

    Private Sub Fill(condicion As String, doc As Long)
        Using dr = ClsVariablesSesion.Comando("SELECT c.id, e.id, e.apellido, e.nombre, e.tipo_documento, e.nro_documento, e.cuil, e.iva, e.domicilio, e.adicionales " &
                                              "FROM cliente c JOIN entidad e ON e.id = c.entidad_id WHERE " & condicion & " ORDER BY c.id LIMIT 1",
                                              "@doc", doc.ToString).ExecuteReader()
            If dr.Read() Then
                id = dr.GetInt32(0) : entidad_id = dr.GetInt32(1) : apellido = dr.GetString(2) : nombre = dr.GetString(3)
                tipo_documento = dr.GetString(4) : nro_documento = dr.GetString(5) : cuil = dr.GetString(6)
                iva = dr.GetString(7) : domicilio = dr.GetString(8) : adicionales = dr.GetString(9)
            End If
        End Using
    End Sub
End Class

Public Class entidad_cuenta
    Public Property id As Integer
    Public Property cbu As String = ""
End Class

Public Class condicion_iva
    ''' <summary>ARCA's code for the receptor's IVA condition (1 RI, 4 exento, 5 consumidor final, 6 monotributo, ...).</summary>
    Public Property afip_id As Integer
End Class

Public Class localidad
    Public Property nombre As String = ""
    Public Property Provincia As provincia

    Public ReadOnly Property v_provincia As String
        Get
            Return If(Provincia Is Nothing, "", Provincia.nombre)
        End Get
    End Property
End Class

Public Class provincia
    Public Property nombre As String = ""
End Class
