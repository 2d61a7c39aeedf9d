' Plain stand-in for Epson's fiscal printer driver library (EPSON_Impresora_Fiscal.PrinterFiscal). The
' printer is a device and its driver is not rebuilt here: this class holds only the members modFiscal's
' ClsFiscalEPSONTICKET calls, so the project's code runs without the printer. It keeps the open ticket or
' invoice, numbers each closed one by its kind, answers through AnswerField_3..19 and appends each closed
' document as text to the journal file named by EPSON_FISCAL_JOURNAL (default epson_fiscal_journal.txt
' in the system temp folder).
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace EPSON_Impresora_Fiscal
    Public Class PrinterFiscal
        ' One printer per process: counters, clock and the day's totals are Shared.
        Private Shared ReadOnly Cnt As New Dictionary(Of String, Integer)
        Private Shared ReadOnly Lock As New Object
        Private Shared Desfase As TimeSpan, DiaDocs As Integer, DiaTotal As Decimal
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        ' Amounts and quantities come as digits with implied decimals; the printer is set to 4 for both
        ' (the module's default CANT_DECIMALES_FISCAL and CANT_CANT_DECIMALES_FISCAL). Rates use 2.
        Private Const DecImporte As Integer = 4, DecCantidad As Integer = 4

        Private Class Documento
            Public Tipo, Letra As String
            Public Encabezado As New StringBuilder, Cuerpo As New StringBuilder, Pagos As New StringBuilder
            Public Neto, Bruto, Total, Pagado As Decimal, Items As Integer
        End Class
        Private Doc As Documento
        Private Fallo As Boolean

        Public Property MessagesOn As Boolean
        Public Property PortNumber As String
        Public Property BaudRate As String
        ' Answers of the last command (fields 1 and 2 are the printer and fiscal status words).
        Public AnswerField_3, AnswerField_4, AnswerField_5, AnswerField_6, AnswerField_7, AnswerField_8,
               AnswerField_9, AnswerField_10, AnswerField_11, AnswerField_12, AnswerField_13, AnswerField_14,
               AnswerField_15, AnswerField_16, AnswerField_17, AnswerField_18, AnswerField_19 As String

        ' Bit 0x2000: a document is open; bit 0x0001: the last command was refused.
        Public ReadOnly Property FiscalStatus As String
            Get
                Return (If(Doc Is Nothing, 0, &H2000) Or If(Fallo, 1, 0)).ToString("X4")
            End Get
        End Property

        ' "N" checks the port (needs PortNumber and BaudRate); "A" answers the last numbers:
        ' field 3 last Z, 5 invoice/ticket B/C, 7 invoice A, 11 credit note A, 12 credit note B/C.
        Public Function Status(tipo As String) As Boolean
            If Not Conectado() Then Return Rechazar("")
            If tipo = "N" Then Return Responder()
            If tipo = "A" Then Return Responder(Ult("Z"), "", Ult("FBC"), "", Ult("FA"), "", "", "", Ult("NCA"), Ult("NCBC"))
            Return Rechazar("COMANDO DESCONOCIDO")
        End Function

        ' "S" sets the clock from fecha YYMMDD and hora HHMMSS; "G" answers them in fields 3 and 4.
        Public Function SetGetDateTime(modo As String, Optional fecha As String = "", Optional hora As String = "") As Boolean
            If Not Conectado() Then Return Rechazar("")
            Dim f As Date
            If modo = "S" AndAlso Date.TryParseExact(fecha & hora, "yyMMddHHmmss", Inv, DateTimeStyles.None, f) Then
                Desfase = f - Now
                Return Responder()
            End If
            If modo = "G" Then Return Responder((Now + Desfase).ToString("yyMMdd", Inv), (Now + Desfase).ToString("HHmmss", Inv))
            Return Rechazar("FECHA U HORA INVALIDA")
        End Function

        ' "Z" closes the day (field 3 its number, 4 documents, 5 total) and resets the day; "X" only reports.
        Public Function CloseJournal(tipo As String, opcion As String) As Boolean
            If Not Listo("") OrElse (tipo <> "Z" AndAlso tipo <> "X") Then Return Rechazar("NO SE PUEDE CERRAR LA JORNADA")
            SyncLock Lock
                If tipo = "Z" Then Cnt("Z") = Ult("Z") + 1
                Responder(Ult("Z"), DiaDocs, Digitos(DiaTotal))
                Journal(String.Format(Inv, "{0} Nro {2:00000000} {1}: documentos {3}, total {4:0.00}",
                                      If(tipo = "Z", "CIERRE Z", "INFORME X"), Ahora(), Ult("Z") + If(tipo = "Z", 0, 1), DiaDocs, DiaTotal))
                If tipo = "Z" Then DiaDocs = 0 : DiaTotal = 0
            End SyncLock
            Return True
        End Function

        Public Function OpenTicket() As Boolean
            If Not Listo("") Then Return Rechazar("DOCUMENTO ABIERTO")
            Doc = New Documento With {.Tipo = "TIQUE", .Letra = "T"}
            Return Responder()
        End Function

        ' tipo "T" invoice, "M" credit note; letra A, B or C.
        Public Function OpenInvoice(tipo As String, salida As String, letra As String, copias As String, formulario As String,
                                    caracteres As String, ivaEmisor As String, ivaComprador As String, nombre1 As String,
                                    nombre2 As String, tipoDocumento As String, nroDocumento As String, bienDeUso As String,
                                    domicilio1 As String, domicilio2 As String, domicilio3 As String, texto1 As String,
                                    texto2 As String, formato As String) As Boolean
            If Not Listo("") OrElse (tipo <> "T" AndAlso tipo <> "M") OrElse String.IsNullOrEmpty(letra) Then
                Return Rechazar("NO SE PUEDE ABRIR EL DOCUMENTO")
            End If
            Doc = New Documento With {.Tipo = tipo, .Letra = letra}
            With Doc.Encabezado
                .AppendLine(("Cliente: " & Texto(nombre1) & " " & Texto(nombre2)).Trim)
                .AppendLine("Documento: " & tipoDocumento & " " & nroDocumento & "  IVA comprador: " & ivaComprador)
                .AppendLine(("Domicilio: " & Texto(domicilio1) & " " & Texto(domicilio2) & " " & Texto(domicilio3)).Trim)
                For Each t In {texto1, texto2}
                    If Texto(t) <> "" Then .AppendLine(If(tipo = "M", "Comprobante asociado: ", "") & t)
                Next
                .AppendLine("Copias: " & copias)
            End With
            Return Responder()
        End Function

        Public Function SendTicketItem(descripcion As String, cantidad As String, precio As String, tasaIva As String,
                                       calificador As String, impuesto1 As String, impuesto2 As String) As Boolean
            Return Item("T", descripcion, cantidad, precio, tasaIva)
        End Function

        Public Function SendInvoiceItem(descripcion As String, cantidad As String, precio As String, tasaIva As String,
                                        calificador As String, impuesto1 As String, impuesto2 As String,
                                        Optional texto1 As String = "", Optional texto2 As String = "", Optional texto3 As String = "",
                                        Optional impuesto3 As String = "", Optional impuesto4 As String = "") As Boolean
            Return Item("F", descripcion, cantidad, precio, tasaIva)
        End Function

        ' tipo "D" discount, "R" surcharge, "T" tender (payment).
        Public Function SendTicketPayment(descripcion As String, importe As String, tipo As String) As Boolean
            Return Pago("T", descripcion, importe, tipo)
        End Function

        Public Function SendInvoicePayment(descripcion As String, importe As String, tipo As String) As Boolean
            Return Pago("F", descripcion, importe, tipo)
        End Function

        ' Field 3: subtotal (implied decimals), field 4: number of items.
        Public Function GetTicketSubtotal(opcion As String, texto As String) As Boolean
            Return Subtotal("T")
        End Function

        Public Function GetInvoiceSubtotal(opcion As String, texto As String) As Boolean
            Return Subtotal("F")
        End Function

        ' Field 3: the number given to the ticket (tickets share the B/C invoice numbering).
        Public Function CloseTicket() As Boolean
            If Not Listo("T") Then Return Rechazar("NO HAY TIQUE ABIERTO")
            Return Cerrar("FBC", "TIQUE", "")
        End Function

        Public Function CloseInvoice(tipo As String, letra As String, texto As String) As Boolean
            If Not Listo("F") OrElse tipo <> Doc.Tipo OrElse letra <> Doc.Letra Then Return Rechazar("NO HAY FACTURA ABIERTA")
            Dim ab = If(letra = "A", "A", "BC")
            Return If(tipo = "M", Cerrar("NC" & ab, "NOTA DE CREDITO " & letra, texto), Cerrar("F" & ab, "FACTURA " & letra, texto))
        End Function

        Public Function CutPaper() As Boolean
            Return If(Conectado(), Responder(), Rechazar(""))
        End Function

        ' "0705" cancels the open document.
        Public Function SysCommand(comando As String) As Boolean
            If comando <> "0705" OrElse Not Conectado() OrElse Doc Is Nothing Then Return Rechazar("COMANDO RECHAZADO")
            Journal((Ahora() & "  DOCUMENTO CANCELADO" & vbCrLf & Doc.Encabezado.ToString & Doc.Cuerpo.ToString).TrimEnd())
            Doc = Nothing
            Return Responder()
        End Function

        Private Function Item(tipo As String, descripcion As String, cantidad As String, precio As String, tasaIva As String) As Boolean
            Dim c, p, t As Decimal
            If Not Listo(tipo) OrElse Not (Num(cantidad, DecCantidad, c) AndAlso Num(precio, DecImporte, p) AndAlso Num(tasaIva, 2, t)) OrElse c = 0 Then
                Return Rechazar("ITEM RECHAZADO")
            End If
            ' Letter A takes net prices and adds the rate; B, C and tickets take prices with IVA.
            Dim bruto = If(Doc.Letra = "A", c * p * (1 + t / 100), c * p)
            Doc.Bruto += bruto : Doc.Neto += bruto / (1 + t / 100) : Doc.Total += bruto : Doc.Items += 1
            Doc.Cuerpo.AppendLine(Renglon(String.Format(Inv, "{0:0.####} x {1:0.00##} {2} (IVA {3:0.##}%)", c, p, descripcion, t), bruto))
            Return Responder()
        End Function

        Private Function Pago(tipo As String, descripcion As String, importe As String, clase As String) As Boolean
            Dim m As Decimal
            If Not Listo(tipo) OrElse Not Num(importe, DecImporte, m) OrElse (clase <> "D" AndAlso clase <> "R" AndAlso clase <> "T") Then
                Return Rechazar("PAGO RECHAZADO")
            End If
            If clase = "T" Then
                Doc.Pagado += m
                Doc.Pagos.AppendLine(Renglon("Pago: " & descripcion, m))
                Return Responder(Digitos(Doc.Pagado - Doc.Total))
            End If
            ' On letter A discounts and surcharges are net: IVA is prorated over them.
            If Doc.Letra = "A" AndAlso Doc.Neto <> 0 Then m = m * Doc.Bruto / Doc.Neto
            If clase = "D" Then m = -m
            If Doc.Total + m <= 0 Then Return Rechazar("DESCUENTO MAYOR AL TOTAL")
            Doc.Total += m
            Doc.Cuerpo.AppendLine(Renglon(If(clase = "D", "Descuento: ", "Recargo: ") & descripcion, m))
            Return Responder()
        End Function

        Private Function Subtotal(tipo As String) As Boolean
            If Not Listo(tipo) Then Return Rechazar("NO HAY DOCUMENTO ABIERTO")
            Return Responder(Digitos(Doc.Total), Doc.Items)
        End Function

        Private Function Cerrar(clave As String, nombre As String, texto As String) As Boolean
            SyncLock Lock
                Cnt(clave) = Ult(clave) + 1
                DiaDocs += 1
                DiaTotal += If(clave.StartsWith("NC"), -Doc.Total, Doc.Total)
                Dim s As New StringBuilder
                s.AppendLine(String.Format("{0}  {1}  Nro {2:00000000}", Ahora(), nombre, Cnt(clave)))
                s.Append(Doc.Encabezado).AppendLine(New String("-"c, 52)).Append(Doc.Cuerpo)
                s.AppendLine(New String("-"c, 52)).AppendLine(Renglon("TOTAL", Doc.Total)).Append(Doc.Pagos)
                If Doc.Pagado > Doc.Total Then s.AppendLine(Renglon("Vuelto", Doc.Pagado - Doc.Total))
                If Not String.IsNullOrEmpty(texto) Then s.AppendLine(texto)
                Journal(s.ToString.TrimEnd())
                Doc = Nothing
                Return Responder(Cnt(clave))
            End SyncLock
        End Function

        ' estado "": port set, no document open; "T": ticket open; "F": invoice or credit note open.
        Private Function Listo(estado As String) As Boolean
            Return Conectado() AndAlso estado = If(Doc Is Nothing, "", If(Doc.Tipo = "TIQUE", "T", "F"))
        End Function

        Private Function Conectado() As Boolean
            Return Dado(PortNumber) AndAlso Dado(BaudRate)
        End Function

        ' A refused command answers its reason in field 3.
        Private Function Rechazar(motivo As String) As Boolean
            Responder(If(Conectado(), motivo, "SIN CONEXION"))
            Fallo = True
            Return False
        End Function

        Private Function Responder(ParamArray v() As Object) As Boolean
            Dim f = v.Select(Function(x) CStr(x)).Concat(Enumerable.Repeat("", 17)).ToArray
            AnswerField_3 = f(0) : AnswerField_4 = f(1) : AnswerField_5 = f(2) : AnswerField_6 = f(3) : AnswerField_7 = f(4)
            AnswerField_8 = f(5) : AnswerField_9 = f(6) : AnswerField_10 = f(7) : AnswerField_11 = f(8) : AnswerField_12 = f(9)
            AnswerField_13 = f(10) : AnswerField_14 = f(11) : AnswerField_15 = f(12) : AnswerField_16 = f(13)
            AnswerField_17 = f(14) : AnswerField_18 = f(15) : AnswerField_19 = f(16)
            Fallo = False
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

        Private Shared Function Texto(v As String) As String
            Return If(v Is Nothing OrElse v = "-", "", v)
        End Function

        Private Shared Function Num(s As String, decimales As Integer, ByRef v As Decimal) As Boolean
            If Not Decimal.TryParse(s, NumberStyles.AllowLeadingSign, Inv, v) Then Return False
            v /= CDec(10 ^ decimales)
            Return True
        End Function

        Private Shared Function Digitos(v As Decimal) As String
            Return Math.Round(v * CDec(10 ^ DecImporte)).ToString(Inv)
        End Function

        Private Shared Function Renglon(texto As String, importe As Decimal) As String
            Return texto.PadRight(40) & importe.ToString("0.00", Inv).PadLeft(12)
        End Function

        Private Shared Function Ahora() As String
            Return (Now + Desfase).ToString("yyyy-MM-dd HH:mm:ss", Inv)
        End Function

        Private Shared Sub Journal(texto As String)
            Dim ruta = Environment.GetEnvironmentVariable("EPSON_FISCAL_JOURNAL")
            If String.IsNullOrEmpty(ruta) Then ruta = Path.Combine(Path.GetTempPath(), "epson_fiscal_journal.txt")
            SyncLock Lock
                File.AppendAllText(ruta, New String("="c, 52) & vbCrLf & texto & vbCrLf)
            End SyncLock
        End Sub
    End Class
End Namespace
