' Plain stand-in for the SPI fiscal printer driver library (SPI_FiscalLib.SPI_Fiscal). The printer is a
' device and its driver is not rebuilt here: this class holds only the members modFiscal's ClsFiscal
' calls, so the project's code runs without the printer. It keeps the open document, numbers each closed
' document by its kind and appends it as text to the journal file named by SPI_FISCAL_JOURNAL (default
' spi_fiscal_journal.txt in the system temp folder).
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace SPI_FiscalLib
    Public Class SPI_Fiscal
        ' One printer per process: counters, clock, header/footer lines and the day's totals are Shared.
        Private Shared ReadOnly Cnt As New Dictionary(Of String, Integer)
        Private Shared ReadOnly Zs As New List(Of String)
        Private Shared ReadOnly Cab As New Dictionary(Of Integer, String), Pie As New Dictionary(Of Integer, String)
        Private Shared ReadOnly Lock As New Object
        Private Shared Desfase As TimeSpan, DiaDocs As Integer, DiaTotal As Decimal
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Private Class Documento
            Public Tipo, Letra As String, Dnf, ItemsCerrados As Boolean
            Public Encabezado As New StringBuilder, Cuerpo As New StringBuilder, Pagos As New StringBuilder
            Public Neto, Bruto, Total, Pagado As Decimal
        End Class
        Private Doc As Documento
        Private Marca As String

        Public Property LIF_FISCALIZADA As Boolean
        Public Property LIF_ABORTA As Boolean
        ' Limits configured in the printer (the consumer-final limit is 1000, as ClsFiscal notes).
        Public ReadOnly Property NIF_LIM_CFINAL As Single = 1000
        Public ReadOnly Property NIF_LIM_TF As Single = 1000

        Public ReadOnly Property NIF_ULT_DF_A As Integer
            Get
                Return Ult("DF_A")
            End Get
        End Property
        Public ReadOnly Property NIF_ULT_DF_BC As Integer
            Get
                Return Ult("DF_BC")
            End Get
        End Property
        Public ReadOnly Property NIF_ULT_NC_A As Integer
            Get
                Return Ult("NC_A")
            End Get
        End Property
        Public ReadOnly Property NIF_ULT_NC_BC As Integer
            Get
                Return Ult("NC_BC")
            End Get
        End Property
        Public ReadOnly Property NIF_ULT_DNF As Integer
            Get
                Return Ult("DNF")
            End Get
        End Property
        Public ReadOnly Property NIF_ULT_REMITO As Integer
            Get
                Return Ult("REMITO")
            End Get
        End Property
        Public ReadOnly Property NIF_ULT_Z As Integer
            Get
                Return Ult("Z")
            End Get
        End Property
        Public ReadOnly Property NIF_TOT_Z As Integer
            Get
                Return Zs.Count
            End Get
        End Property
        Public ReadOnly Property Cabecera_Cantidad As Integer
            Get
                Return If(Cab.Count = 0, 0, Cab.Keys.Max)
            End Get
        End Property

        ' Opens the port: it succeeds only with a port and a baud rate.
        Public Function Inicializa(marca As String, modelo As String, puerto As String, baudios As String) As Boolean
            Me.Marca = marca
            LIF_FISCALIZADA = Dado(puerto) AndAlso Dado(baudios)
            LIF_ABORTA = Not LIF_FISCALIZADA
            Return LIF_FISCALIZADA
        End Function

        ' "F" sets the printer clock from fecha (current culture) and hora (hh:mm:ss); every call returns it.
        Public Function Fecha_Hora(modo As String, fecha As String, hora As String) As Date
            If Not Conectado() Then Return Nothing
            If modo = "F" Then Desfase = Date.Parse(fecha).Date + TimeSpan.Parse(hora) - Now
            Return Now + Desfase
        End Function

        Public Function Abre_Documento(tipo As String, formato As String, copias As String, salida As String,
                                       Optional tamanio As String = "", Optional modo As String = "",
                                       Optional razonSocial As String = "", Optional razonSocial2 As String = "",
                                       Optional domicilio As String = "", Optional locProv As String = "",
                                       Optional domicilio3 As String = "", Optional respFiscal As String = "",
                                       Optional tipoDoc As String = "", Optional nroDoc As String = "",
                                       Optional nroRemito As String = "", Optional texto16 As String = "",
                                       Optional nroRecibo As String = "", Optional tipoNroFactura As String = "") As Boolean
            ' A credit note needs the invoice it refers to.
            If Not Listo("") OrElse String.IsNullOrEmpty(tipo) OrElse (tipo = "NC" AndAlso String.IsNullOrEmpty(tipoNroFactura)) Then Return False
            ' The letter follows the buyer's IVA condition: "2" (registered) gives A.
            Doc = New Documento With {.Tipo = tipo, .Letra = If(tipo = "RCX" OrElse tipo = "RM", "X", If(respFiscal = "2", "A", "B"))}
            With Doc.Encabezado
                .AppendLine(("Cliente: " & razonSocial & " " & razonSocial2).Trim)
                .AppendLine("Documento: tipo " & tipoDoc & " nro " & nroDoc & "  Resp. IVA: " & respFiscal)
                .AppendLine(("Domicilio: " & domicilio & " " & locProv & " " & domicilio3).Trim)
                For Each r In {"Remito: " & nroRemito, "Recibo: " & nroRecibo, "Comprobante asociado: " & tipoNroFactura}
                    If Not r.EndsWith(": ") AndAlso Not r.EndsWith("..") Then .AppendLine(r)
                Next
                .AppendLine("Copias: " & copias)
            End With
            Return True
        End Function

        Public Function Imprimir_Item(descripcion As String, cantidad As String, precio As String, iva As String,
                                      impInterno As String, opcion1 As String, opcion2 As String,
                                      codigo1 As String, codigo2 As String, codigo3 As String) As Boolean
            Dim c, p, t, ii As Decimal
            If Not Listo("F") OrElse Doc.ItemsCerrados OrElse Not (Num(cantidad, c) AndAlso Num(precio, p) AndAlso Num(iva, t) AndAlso Num(impInterno, ii)) OrElse c <= 0 OrElse p < 0 Then Return False
            ' Prices are net; the printer adds the IVA rate (and a per-unit internal tax).
            Dim bruto = c * (p * (1 + t / 100) + ii)
            Doc.Neto += c * p : Doc.Bruto += bruto : Doc.Total += bruto
            Dim codigos = String.Join(" ", {codigo1, codigo2, codigo3}.Where(Function(x) Not String.IsNullOrEmpty(x)))
            Doc.Cuerpo.AppendLine(Renglon(String.Format(Inv, "{0:0.####} x {1:0.00##} {2} (IVA {3:0.##}%) {4}", c, p, descripcion, t, codigos), bruto))
            Return True
        End Function

        ' "D" discount, "R" surcharge; the amount is net like item prices, so IVA is prorated over it
        ' (except on EPSON B/C, which takes these amounts with IVA).
        Public Function Descto_Recargo_General(tipo As String, descripcion As String, importe As String) As Boolean
            Dim m As Decimal
            If Not Listo("F") OrElse Not Num(importe, m) OrElse m < 0 OrElse (tipo <> "D" AndAlso tipo <> "R") Then Return False
            If Doc.Neto <> 0 AndAlso Not (Marca = "EPSON" AndAlso Doc.Letra <> "A") Then m = m * Doc.Bruto / Doc.Neto
            If tipo = "D" Then m = -m
            If Doc.Total + m <= 0 Then Return False
            Doc.Total += m
            Doc.Cuerpo.AppendLine(Renglon(If(tipo = "D", "Descuento: ", "Recargo: ") & descripcion, m))
            Return True
        End Function

        Public Function Percepcion(tipo As String, descripcion As String, importe As String, porcentaje As String) As Boolean
            Dim m As Decimal
            If Not Listo("F") OrElse Not Num(importe, m) Then Return False
            Doc.Total += m
            Doc.Cuerpo.AppendLine(Renglon("Percepcion " & tipo & ": " & descripcion & " (" & porcentaje & "%)", m))
            Return True
        End Function

        Public Function Forma_Pago(descripcion As String, importe As String, opcion As String) As Boolean
            Dim m As Decimal
            If Not Listo("F") OrElse Not Num(importe, m) OrElse m <= 0 Then Return False
            Doc.Pagado += m
            Doc.Pagos.AppendLine(Renglon("Pago: " & descripcion, m))
            Return True
        End Function

        ' Ends the item part of the open document: after it only discounts, payments and closing.
        Public Function Cierra_IF() As Boolean
            If Not Listo("F") Then Return False
            Doc.ItemsCerrados = True
            Return True
        End Function

        ' Closes and numbers the open document; the text lines print under its payments.
        Public Function Cierra_Documento(texto As String, Optional linea1 As String = "", Optional linea2 As String = "",
                                         Optional linea3 As String = "", Optional linea4 As String = "", Optional linea5 As String = "",
                                         Optional linea6 As String = "", Optional linea7 As String = "", Optional linea8 As String = "") As Boolean
            If Not Listo("F") Then Return False
            Dim ab = If(Doc.Letra = "A", "A", "BC"), clave = "DF_" & ab, nombre = "FACTURA " & Doc.Letra
            Select Case Doc.Tipo
                Case "NC" : clave = If(Marca = "EPSON", "DNF", "NC_" & ab) : nombre = "NOTA DE CREDITO " & Doc.Letra
                Case "ND" : nombre = "NOTA DE DEBITO " & Doc.Letra
                Case "TI" : nombre = "TIQUE"
                Case "RC", "RCX" : clave = "DNF" : nombre = "RECIBO " & Doc.Letra
                Case "RM" : clave = "REMITO" : nombre = "REMITO"
            End Select
            For Each l In {texto, linea1, linea2, linea3, linea4, linea5, linea6, linea7, linea8}
                If Not String.IsNullOrEmpty(l) Then Doc.Pagos.AppendLine(l)
            Next
            Cerrar(clave, nombre & " (" & Doc.Tipo & ")")
            Return True
        End Function

        Public Function Cancela_Documento() As Boolean
            If Not Conectado() OrElse Doc Is Nothing Then Return False
            Journal((Ahora() & "  DOCUMENTO " & Doc.Tipo & " CANCELADO" & vbCrLf & Doc.Encabezado.ToString & Doc.Cuerpo.ToString).TrimEnd())
            Doc = Nothing
            Return True
        End Function

        Public Function Abre_DNF(titulo As String, opcion As String) As Boolean
            If Not Listo("") Then Return False
            Doc = New Documento With {.Tipo = titulo, .Letra = "X", .Dnf = True}
            Return True
        End Function

        Public Function Imprime_DNF(texto As String, opcion As String) As Boolean
            If Not Listo("N") Then Return False
            Doc.Cuerpo.AppendLine(texto)
            Return True
        End Function

        Public Function Cierra_DNF() As Boolean
            If Not Listo("N") Then Return False
            Cerrar("DNF", "DOCUMENTO NO FISCAL " & Doc.Tipo)
            Return True
        End Function

        ' Header and footer lines stay in the printer; borrar "T" clears the line.
        Public Function Cabecera_Modifica(linea As Integer, texto As String, borrar As String, opcion As String) As Boolean
            Return Modifica(Cab, linea, texto, borrar)
        End Function

        Public Function Pie_Modifica(linea As Integer, texto As String, borrar As String, opcion As String) As Boolean
            Return Modifica(Pie, linea, texto, borrar)
        End Function

        Public Function Cabecera_Lee(indice As Integer) As String
            Dim t As String = ""
            If Conectado() Then Cab.TryGetValue(indice, t)
            Return If(t, "")
        End Function

        ' "Z" closes the day (numbered, totals reset); "X" reports the day so far.
        Public Function Cierra_Jornada(tipo As String, opcion As String) As Boolean
            If Not Listo("") OrElse (tipo <> "Z" AndAlso tipo <> "X") Then Return False
            SyncLock Lock
                Dim resumen = String.Format(Inv, "documentos {0}, total {1:0.00}", DiaDocs, DiaTotal)
                If tipo = "Z" Then
                    Cnt("Z") = Ult("Z") + 1
                    resumen = String.Format("CIERRE Z Nro {0:00000000} {1}: ", Cnt("Z"), Ahora()) & resumen
                    Zs.Add(resumen) : DiaDocs = 0 : DiaTotal = 0
                Else
                    resumen = "INFORME X " & Ahora() & ": " & resumen
                End If
                Journal(resumen)
            End SyncLock
            Return True
        End Function

        Public Function Reporte_Z_Por_Numeros(desde As Integer, hasta As Integer, total As String) As Boolean
            If Not Listo("") OrElse desde < 1 OrElse hasta < desde OrElse hasta > Zs.Count Then Return False
            Journal(String.Format("REPORTE Z {0} a {1} ({2}) {3}", desde, hasta, total, Ahora()) & vbCrLf & String.Join(vbCrLf, Zs.Skip(desde - 1).Take(hasta - desde + 1)))
            Return True
        End Function

        ' estado "": connected, no document open; "F": fiscal document open; "N": non-fiscal one open.
        Private Function Listo(estado As String) As Boolean
            Return Conectado() AndAlso estado = If(Doc Is Nothing, "", If(Doc.Dnf, "N", "F"))
        End Function

        Private Function Conectado() As Boolean
            If Not LIF_FISCALIZADA Then LIF_ABORTA = True
            Return LIF_FISCALIZADA
        End Function

        Private Sub Cerrar(clave As String, nombre As String)
            SyncLock Lock
                Cnt(clave) = Ult(clave) + 1
                DiaDocs += 1
                If clave.StartsWith("DF") Then DiaTotal += Doc.Total
                If clave.StartsWith("NC") Then DiaTotal -= Doc.Total
                Dim s As New StringBuilder
                s.AppendLine(String.Format("{0}  {1}  Nro {2:00000000}", Ahora(), nombre, Cnt(clave)))
                For Each k In Cab.Keys.OrderBy(Function(x) x) : s.AppendLine(Cab(k)) : Next
                s.Append(Doc.Encabezado).AppendLine(New String("-"c, 52)).Append(Doc.Cuerpo)
                If Not Doc.Dnf Then
                    s.AppendLine(New String("-"c, 52)).AppendLine(Renglon("TOTAL", Doc.Total)).Append(Doc.Pagos)
                    If Doc.Pagado > Doc.Total Then s.AppendLine(Renglon("Vuelto", Doc.Pagado - Doc.Total))
                End If
                For Each k In Pie.Keys.OrderBy(Function(x) x) : s.AppendLine(Pie(k)) : Next
                Journal(s.ToString.TrimEnd())
            End SyncLock
            Doc = Nothing
        End Sub

        Private Function Modifica(lineas As Dictionary(Of Integer, String), linea As Integer, texto As String, borrar As String) As Boolean
            If Not Conectado() OrElse linea < 1 Then Return False
            SyncLock Lock
                If borrar = "T" Then lineas.Remove(linea) Else lineas(linea) = texto
            End SyncLock
            Return True
        End Function

        Private Shared Function Ult(clave As String) As Integer
            Dim n As Integer
            Cnt.TryGetValue(clave, n)
            Return n
        End Function

        Private Shared Function Dado(v As String) As Boolean
            Return Not String.IsNullOrWhiteSpace(v) AndAlso v.Trim <> "0"
        End Function

        Private Shared Function Num(s As String, ByRef v As Decimal) As Boolean
            Return Decimal.TryParse(s, NumberStyles.Number, Inv, v)
        End Function

        Private Shared Function Renglon(texto As String, importe As Decimal) As String
            Return texto.PadRight(40) & importe.ToString("0.00", Inv).PadLeft(12)
        End Function

        Private Shared Function Ahora() As String
            Return (Now + Desfase).ToString("yyyy-MM-dd HH:mm:ss", Inv)
        End Function

        Private Shared Sub Journal(texto As String)
            Dim ruta = Environment.GetEnvironmentVariable("SPI_FISCAL_JOURNAL")
            If String.IsNullOrEmpty(ruta) Then ruta = Path.Combine(Path.GetTempPath(), "spi_fiscal_journal.txt")
            SyncLock Lock
                File.AppendAllText(ruta, New String("="c, 52) & vbCrLf & texto & vbCrLf)
            End SyncLock
        End Sub
    End Class
End Namespace
