' Drives a fiscal printer through EPSON_Impresora_Fiscal.PrinterFiscal. It opens the port from the
' sale point's settings, checks and sets the printer date, runs the Z close, reads the last
' document numbers, and prints tickets and invoices. Each public operation first calls
' InicializarFinalizar(True), then sends commands and copies the printer's answer fields into
' Respuestas through CargarListaRespuesta. GenerarDocumentoFiscalCantidad assigns a cloned invoice
' to clsFis before calling the private helpers, which read the document type, lines, payment forms
' and decimal counts from clsFis, so they depend on that assignment. Amounts go out as digit
' strings without separator or sign, and two rounding passes either add adjustment lines within
' the TOLERANCIA AJUSTE CONTABLE parameter or abort the document.
Imports modEntities
Imports modFunciones

Public Class ClsFiscalEPSONTICKET
    ''' <summary>
    ''' Shared per-document state: GenerarDocumentoFiscalCantidad sets its invoice, and the printing
    ''' and rounding helpers read the type, lines and decimal counts from it.
    ''' </summary>
    Private clsFis As New ClsFiscal
    ''' <summary>
    ''' Only the constructor that takes a pto_vta sets this. With the parameterless constructor it
    ''' stays Nothing, so reading NroPuertoTicket or BaudiosTicket fails and no connection can be
    ''' opened.
    ''' </summary>
    Private PtoVenta As pto_vta

    Dim _EPSONTICKET As EPSON_Impresora_Fiscal.PrinterFiscal

    Property EPSONTICKET As EPSON_Impresora_Fiscal.PrinterFiscal
        Get
            ' Created lazily on first access, so every method of this instance shares one
            ' PrinterFiscal unless a caller replaces it through the setter.
            If _EPSONTICKET Is Nothing Then _EPSONTICKET = New EPSON_Impresora_Fiscal.PrinterFiscal
            Return _EPSONTICKET
        End Get
        Set(ByVal value As EPSON_Impresora_Fiscal.PrinterFiscal)
            _EPSONTICKET = value
        End Set
    End Property

    Public ReadOnly Property NroPuertoTicket As String
        Get
            Return PtoVenta.PtoVtaFiscal.puerto
        End Get
    End Property
    Public ReadOnly Property BaudiosTicket As String
        Get
            Return PtoVenta.PtoVtaFiscal.baudios
        End Get
    End Property

    ''' <summary>The adjustment AgregaRedondeo printed ("R" positive, "D" negative), which CompararTotalesParaRedondeo counts.</summary>
    Private AjusteRedondeo As Decimal

    Dim _Respuestas As List(Of Object)
    ''' <summary>
    ''' Created lazily and refilled by CargarListaRespuesta after each command that needs its
    ''' answer; it is public, so callers can read the fields of the last answer loaded.
    ''' </summary>
    Property Respuestas As List(Of Object)
        Get
            If _Respuestas Is Nothing Then _Respuestas = New List(Of Object)
            Return _Respuestas
        End Get
        Set(value As List(Of Object))
            _Respuestas = value
        End Set
    End Property

    ''' <summary>
    ''' Read once when the instance is created. ArmarStringImporte uses it to find the fraction
    ''' digits in Decimal.ToString output, which also formats with the current culture.
    ''' </summary>
    Dim separadorDecimal As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

    ''' <summary>
    ''' Sends the fixed system command "0705" without calling InicializarFinalizar, so port and baud
    ''' rate are whatever was last assigned on this instance.
    ''' </summary>
    Public Sub Cancela()
        EPSONTICKET.SysCommand("0705")
    End Sub

    Sub New(_PtoVent As pto_vta)
        PtoVenta = _PtoVent
    End Sub
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only the True branch does work: it sets port and baud rate from PtoVenta and treats a False
    ''' from Status("N") as a failed connection. Calls with False change nothing, so no port is
    ''' closed here. Any exception is rethrown as a new Exception carrying only the original
    ''' message.
    ''' </summary>
    Public Sub InicializarFinalizar(ByVal inicio As Boolean)
        Try
            If inicio Then
                EPSONTICKET.MessagesOn = True
                EPSONTICKET.PortNumber = NroPuertoTicket
                EPSONTICKET.BaudRate = BaudiosTicket
                If Not EPSONTICKET.Status("N") Then Throw New Exception("Error al abrir la conexión")
            Else
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Clears the list and appends AnswerField_3 to AnswerField_19 in order, so Respuestas(n) holds
    ''' AnswerField_(n+3) of the last answer.
    ''' </summary>
    Public Sub CargarListaRespuesta()
        Respuestas.Clear()
        With EPSONTICKET
            Respuestas.Add(.AnswerField_3)
            Respuestas.Add(.AnswerField_4)
            Respuestas.Add(.AnswerField_5)
            Respuestas.Add(.AnswerField_6)
            Respuestas.Add(.AnswerField_7)
            Respuestas.Add(.AnswerField_8)
            Respuestas.Add(.AnswerField_9)
            Respuestas.Add(.AnswerField_10)
            Respuestas.Add(.AnswerField_11)
            Respuestas.Add(.AnswerField_12)
            Respuestas.Add(.AnswerField_13)
            Respuestas.Add(.AnswerField_14)
            Respuestas.Add(.AnswerField_15)
            Respuestas.Add(.AnswerField_16)
            Respuestas.Add(.AnswerField_17)
            Respuestas.Add(.AnswerField_18)
            Respuestas.Add(.AnswerField_19)
        End With
    End Sub

    ''' <summary>
    ''' Returns True when opening the connection and reading FiscalStatus raise no exception. Any
    ''' failure, including a missing PtoVenta, yields False instead of propagating.
    ''' </summary>
    Public Function ControlarSiTieneFiscal() As Boolean
        Try
            InicializarFinalizar(True)
            Dim st = EPSONTICKET.FiscalStatus
            InicializarFinalizar(False)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Despite the name, only the date is compared. ClsMain.FechaHora is formatted as two-digit
    ''' year, month and day and compared as text with AnswerField_3 (Respuestas(0)) of the "G"
    ''' query. Returns False when the query fails or the dates differ; exceptions are rethrown with
    ''' a prefix.
    ''' </summary>
    Public Function HoraIgualAlSistema() As Boolean
        Try
            InicializarFinalizar(True)

            With EPSONTICKET
                If .SetGetDateTime("G") Then
                    CargarListaRespuesta()

                    ' Substring(2, 2) keeps the last two digits of a four-digit year. Month and
                    ' day are passed to CerosAIzq with 2 and "0", and the parts are joined in
                    ' year, month, day order.
                    Dim fechaSistema = ClsMain.FechaHora.Year.ToString.Substring(2, 2) & FuncUtiles.CerosAIzq(ClsMain.FechaHora.Month.ToString, 2, "0", True) & FuncUtiles.CerosAIzq(ClsMain.FechaHora.Day.ToString, 2, "0", True)

                    If fechaSistema <> CStr(Respuestas(0)) Then
                        Return False
                    End If
                    InicializarFinalizar(False)
                    Return True
                Else
                    Return False
                End If
            End With
        Catch ex As Exception
            InicializarFinalizar(False)
            Throw New Exception("Error al consultar la hora del sistema." & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets the printer clock from two sources: the date from ClsMain.FechaHoy and the time from
    ''' ClsMain.FechaHora, laid out like the date in HoraIgualAlSistema. The Boolean result of
    ''' SetGetDateTime is not checked, so a rejected setting raises no error here.
    ''' </summary>
    Public Sub PonerFechaHora()
        Try
            InicializarFinalizar(True)
            Dim fecha_in As String
            fecha_in = ClsMain.FechaHoy.Date.Year.ToString.Substring(2, 2) & FuncUtiles.CerosAIzq(ClsMain.FechaHoy.Month.ToString, 2, "0", True) & FuncUtiles.CerosAIzq(ClsMain.FechaHoy.Day.ToString, 2, "0", True)
            Dim hora_in As String
            hora_in = FuncUtiles.CerosAIzq(ClsMain.FechaHora.Hour.ToString, 2, "0", True) & FuncUtiles.CerosAIzq(ClsMain.FechaHora.Minute.ToString, 2, "0", True) & FuncUtiles.CerosAIzq(ClsMain.FechaHora.Second.ToString, 2, "0", True)
            With EPSONTICKET
                .SetGetDateTime("S", fecha_in, hora_in)
                InicializarFinalizar(False)
            End With

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Issues the daily close with CloseJournal("Z", "P") and leaves its answer fields in
    ''' Respuestas for the caller to read.
    ''' </summary>
    Public Sub CierreZ()
        Try
            InicializarFinalizar(True)
            With EPSONTICKET
                .CloseJournal("Z", "P")
                CargarListaRespuesta()
            End With
            InicializarFinalizar(False)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Queries Status("A") and picks one answer field. LOTE uses Respuestas(0). VENTA uses
    ''' Respuestas(4) (AnswerField_7) for tipo "A" and Respuestas(2) otherwise. NOTA DE CREDITO uses
    ''' Respuestas(8) for "A" and Respuestas(9) otherwise. Any other operacion falls out of the
    ''' Select and returns 0, the Integer default.
    ''' </summary>
    Public Function BuscarUltimoNroGenerado(ByVal tipo As String, ByVal operacion As String) As Integer
        Try
            InicializarFinalizar(True)
            With EPSONTICKET
                Dim Estado = .Status("A")
                CargarListaRespuesta()
                Select Case operacion
                    Case "LOTE"
                        ' The Object answer is converted implicitly to Integer, and a non-numeric
                        ' field raises a cast error that the Catch rewraps. Returning here skips
                        ' InicializarFinalizar(False), which does nothing in any case.
                        Return Respuestas(0)
                    Case "VENTA"
                        If tipo = "A" Then
                            Return Respuestas(4)
                        Else
                            Return Respuestas(2)
                        End If
                    Case "NOTA DE CREDITO"
                        If tipo = "A" Then
                            Return Respuestas(8)
                        Else
                            Return Respuestas(9)
                        End If
                End Select
            End With
            InicializarFinalizar(False)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Prints one fiscal document from a clone of Fac. Tipo "T" uses the ticket commands and
    ''' anything else the invoice commands. Both follow the same order: open, positive lines,
    ''' negative lines as discounts, general bonus, tax difference, two rounding adjustments,
    ''' subtotal, payments, then close and cut. Any failure triggers a close in the Catch and is
    ''' rethrown with only its message.
    ''' </summary>
    Public Sub GenerarDocumentoFiscalCantidad(ByVal Fac As factura)

        Dim ParametroFactAbre As New ParametroFACTABRE

        Dim FacturaFiscal As factura = Fac.Clone()

        ' Must come before any printing, because ImprimirItem, ImprimirItemNegativo,
        ' AgregaRedondeo and CompararTotalesParaRedondeo read the document type and lines through
        ' clsFis.
        clsFis.setFactura = FacturaFiscal


        ' Credit notes are printed with negated prices, discounts, interest and payments. Only the
        ' copy FacturaFiscal is changed here, not Fac.
        If FacturaFiscal.tipo_factura = "NOTA DE CREDITO" Then
            For Each fl As factura_linea In FacturaFiscal.lst_FacturaLinea
                fl.precio *= -1
                fl.bonificacion *= -1
                fl.interes *= -1
            Next
            For Each p As pago In FacturaFiscal.lst_Pago
                p.importe *= -1
            Next
        End If


        Try
            ' CargarDatosFactura fills the values passed to OpenInvoice. A False return throws
            ' before the port is opened, yet the Catch still sends a close for the document type.
            If ParametroFactAbre.CargarDatosFactura(FacturaFiscal) Then

                InicializarFinalizar(True)
                With EPSONTICKET

                    ' Only type "T" uses the ticket commands; every other type, including "A",
                    ' goes through OpenInvoice.
                    If FacturaFiscal.tipo = "T" Then
                        If .OpenTicket() Then
                            ' Positive lines are sent first as items, then negative lines as "D"
                            ' payments. A line with v_PrecioBonificado of zero is printed by
                            ' neither.
                            For Each L In clsFis.lstLineasFactura
                                ImprimirItem(L)
                            Next
                            For Each L In clsFis.lstLineasFactura
                                ImprimirItemNegativo(L)
                            Next

                            ' Sums bonificacion over promotion lines whose value is above zero and
                            ' sends it as a "D" discount. For credit notes these bonuses were
                            ' negated above, so they fail the filter and add nothing.
                            Dim BonifGeneral As Decimal = FacturaFiscal.lst_FacturaLinea.FindAll(Function(x) x.vEsLineaPromocion AndAlso x.bonificacion > 0).Sum(Function(x) x.bonificacion)
                            If BonifGeneral > 0 Then
                                .SendTicketPayment("Bonif.Gral", ArmarStringImporte(BonifGeneral, clsFis.cantDecimales), "D")
                            ElseIf BonifGeneral < 0 Then
                                .SendTicketPayment("Rec.Gral", ArmarStringImporte(BonifGeneral * -1, clsFis.cantDecimales), "R")
                            End If


                            ' Net tax amount: credit taxes minus debit taxes plus other taxes. A
                            ' positive result goes out as a "D" discount, and a negative one, made
                            ' positive, as an "R" surcharge. For example, credit 5, debit 8 and
                            ' other 0 give -3, printed as an "R" line of "300" with two decimals.
                            Dim ImpuestosTotal As Decimal = (FacturaFiscal.v_TotalImpuestosCredito - FacturaFiscal.v_TotalImpuestosDebito) + FacturaFiscal.v_TotalImpuestosOtro
                            If ImpuestosTotal > 0 Then
                                .SendTicketPayment("Bonif.Gral", ArmarStringImporte(ImpuestosTotal, clsFis.cantDecimales), "D")
                            ElseIf ImpuestosTotal < 0 Then
                                .SendTicketPayment("Rec.Gral", ArmarStringImporte(ImpuestosTotal * -1, clsFis.cantDecimales), "R")
                            End If

                            ' AgregaRedondeo must run first because it sets AjusteRedondeo, which
                            ' CompararTotalesParaRedondeo adds to its line sum. Either may throw
                            ' when the difference exceeds the tolerance, and the Catch then closes
                            ' the ticket.
                            AgregaRedondeo()
                            CompararTotalesParaRedondeo(FacturaFiscal)

                            ' The "P" subtotal request follows all adjustments and precedes the
                            ' payments; its answer fields are loaded into Respuestas next.
                            .GetTicketSubtotal("P", "Subtotal")

                            CargarListaRespuesta()

                            ' Payment forms flagged as vuelto are skipped, and each other form is
                            ' sent as a "T" payment of its total. The loop variable is an Object,
                            ' so descripcion, total and vuelto are resolved late-bound.
                            For Each formaPago As Object In clsFis.lstFormaPago
                                If Not formaPago.vuelto Then
                                    .SendTicketPayment(formaPago.descripcion, ArmarStringImporte(formaPago.total, clsFis.cantDecimales), "T")
                                End If
                            Next
                            .CloseTicket()

                            .CutPaper()

                        Else
                            ' OpenTicket failed. The message combines AnswerField_3 and
                            ' FiscalStatus, and CloseInvoice with "ERROR" is sent before throwing;
                            ' the Catch below then also sends CloseTicket.
                            Dim mensaje = "Estado impresor:" & EPSONTICKET.AnswerField_3 & vbCrLf & "Estado fiscal" & EPSONTICKET.FiscalStatus
                            .CloseInvoice(ParametroFactAbre.Var01TipoDeDocumentoFiscal, ParametroFactAbre.Var03LetraDocmuentoFiscal, "ERROR")
                            Throw New Exception(mensaje)
                        End If
                    Else
                        ' Passes the values prepared by CargarDatosFactura in order, Var01 to
                        ' Var19.
                        If .OpenInvoice(ParametroFactAbre.Var01TipoDeDocumentoFiscal, ParametroFactAbre.Var02TipoSalidaImpresa, ParametroFactAbre.Var03LetraDocmuentoFiscal, ParametroFactAbre.Var04Copias, ParametroFactAbre.Var05TipoFormulario, ParametroFactAbre.Var06TamanoCaracteres,
                              ParametroFactAbre.Var07IvaEmisor, ParametroFactAbre.Var08IvaComprador, ParametroFactAbre.Var09NombreComercial, ParametroFactAbre.Var10NombreComercial, ParametroFactAbre.Var11TipoDocumento, ParametroFactAbre.Var12NroDocumento, ParametroFactAbre.Var13LineaBienDeUso,
                              ParametroFactAbre.Var14Domicilio, ParametroFactAbre.Var15Domicilio, ParametroFactAbre.Var16Domicilio, ParametroFactAbre.Var17LineTexto, ParametroFactAbre.Var18LineTexto, ParametroFactAbre.Var19FormatoAlmacenarDatos) Then
                            For Each Item In clsFis.lstLineasFactura
                                ImprimirItem(Item)
                            Next
                            For Each Item In clsFis.lstLineasFactura
                                ImprimirItemNegativo(Item)
                            Next

                            'Bonificaciones 
                            '=========================================
                            Dim BonifGeneral As Decimal = FacturaFiscal.lst_FacturaLinea.FindAll(Function(x) x.vEsLineaPromocion AndAlso x.bonificacion > 0).Sum(Function(x) CDec(IIf(FacturaFiscal.tipo = "A", x.v_BonificacionSinIva, x.bonificacion)))
                            ' For type "A" the bonus summed above uses v_BonificacionSinIva, so
                            ' the discount is net like the items; other invoice types use
                            ' bonificacion. IIf evaluates both properties for every line.
                            If BonifGeneral > 0 Then
                                .SendInvoicePayment("Bonif.Gral", ArmarStringImporte(BonifGeneral, clsFis.cantDecimales), "D")
                            ElseIf BonifGeneral < 0 Then
                                .SendInvoicePayment("Rec.Gral", ArmarStringImporte(BonifGeneral * -1, clsFis.cantDecimales), "R")
                            End If

                            'Bonificaciones sin IVa
                            '=========================================
                            Dim ImpuestosTotal As Decimal = (FacturaFiscal.v_TotalImpuestosCredito - FacturaFiscal.v_TotalImpuestosDebito) + FacturaFiscal.v_TotalImpuestosOtro

                            ' Converts the amount to net for "A" documents, in the proportion of the
                            ' lines' VAT, so 121 on lines all at 21% becomes 100.
                            If FacturaFiscal.tipo = "A" Then
                                ImpuestosTotal = ImpuestosTotal * FacturaFiscal.lst_FacturaLinea.Sum(Function(x) x.vSubtotalSinIva) / FacturaFiscal.lst_FacturaLinea.Sum(Function(x) x.v_Subtotal)
                            End If

                            If ImpuestosTotal > 0 Then
                                .SendInvoicePayment("Bonif.Gral", ArmarStringImporte(ImpuestosTotal, clsFis.cantDecimales), "D")
                            ElseIf ImpuestosTotal < 0 Then
                                .SendInvoicePayment("Rec.Gral", ArmarStringImporte(ImpuestosTotal * -1, clsFis.cantDecimales), "R")
                            End If

                            AgregaRedondeo()
                            CompararTotalesParaRedondeo(FacturaFiscal)


                            .GetInvoiceSubtotal("P", "Subtotal") 'Subtotal'

                            CargarListaRespuesta()

                            ' Counts only the payments actually sent, so that the remainder below
                            ' can be charged to the current account.
                            Dim importePagado As Decimal = 0
                            For Each formaPago In clsFis.lstFormaPago
                                If Not formaPago.vuelto Then
                                    .SendInvoicePayment(formaPago.descripcion, ArmarStringImporte(formaPago.total, clsFis.cantDecimales), "T")
                                    importePagado += formaPago.total
                                End If
                            Next

                            ' Whatever vTotalPagos exceeds the sent payments, rounded to
                            ' cantDecimales, is sent as a "CTA CTE" payment. For example, a total
                            ' of 1000 with 600 paid sends 400, as "40000" with two decimals. A
                            ' negative remainder is sent without its sign, because
                            ' ArmarStringImporte drops it.
                            Dim importeCtaCte As Decimal = Math.Round((FacturaFiscal.vTotalPagos - importePagado), clsFis.cantDecimales)
                            If importeCtaCte <> 0 Then
                                .SendInvoicePayment("CTA CTE", ArmarStringImporte(importeCtaCte, clsFis.cantDecimales), "T")
                            End If


                            ' Closes with "FINAL" using the same document type and letter as the
                            ' open. Paper is cut only on this success path.
                            .CloseInvoice(ParametroFactAbre.Var01TipoDeDocumentoFiscal, ParametroFactAbre.Var03LetraDocmuentoFiscal, "FINAL")
                            .CutPaper()

                        Else
                            Dim mensaje = "Estado impresor:" & EPSONTICKET.AnswerField_3 & vbCrLf & "Estado fiscal" & EPSONTICKET.FiscalStatus
                            .CloseInvoice(ParametroFactAbre.Var01TipoDeDocumentoFiscal, ParametroFactAbre.Var03LetraDocmuentoFiscal, "ERROR")
                            Throw New Exception(mensaje)
                        End If
                    End If

                End With

                InicializarFinalizar(False)
            Else
                Throw New Exception("Error al cargar los datos de la factura.")
            End If
        Catch ex As Exception
            ' Closes the open document so the printer is not left with a ticket or invoice
            ' pending. ParametroFactAbre is created before the Try so its values exist here.
            If FacturaFiscal.tipo = "T" Then
                EPSONTICKET.CloseTicket()
            Else
                EPSONTICKET.CloseInvoice(ParametroFactAbre.Var01TipoDeDocumentoFiscal, ParametroFactAbre.Var03LetraDocmuentoFiscal, "ERROR")
            End If
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prints a line only when v_PrecioBonificado is above zero, with signo "M" and a four-digit
    ''' VAT code: 21 becomes "2100", 10.5 becomes "1050", 27 becomes "2700", and any other rate
    ''' keeps "0000". Type "A" sends ImporteNeto instead. For example, quantity 2 with 3 quantity
    ''' decimals and price 12.5 with 2 decimals send "2000" and "1250". A False from the printer
    ''' throws.
    ''' </summary>
    Private Sub ImprimirItem(L As Object)
        Dim precio As Decimal
        Dim descr = ""
        Dim signo As String = ""
        Dim iva As String = "0000"
        If L.v_PrecioBonificado > 0 Then
            signo = "M"

            descr = clsFis.DescripCut(L.descripcion)

            precio = L.v_PrecioBonificado
            Select Case L.iva
                Case 21D
                    iva = "2100"
                Case 10.5D
                    iva = "1050"
                Case 27D
                    iva = "2700"
            End Select
            If clsFis.getFactura.tipo = "A" Then
                precio = L.ImporteNeto
            End If

            Dim enviado As Boolean
            If clsFis.getFactura.tipo = "T" Then
                Dim cant = ArmarStringImporte(L.cantidad, clsFis.cantDecimalesCant)
                Dim imp = ArmarStringImporte(precio, clsFis.cantDecimales)
                With EPSONTICKET
                    enviado = .SendTicketItem(descr, cant, imp, iva, signo, 0, 0, Nothing)
                    If Not enviado Then
                        Throw New Exception(String.Format("Error al imprimir la línea {0} {1} ${2}.", cant, descr, imp))
                    End If
                End With

            Else
                Dim cant = ArmarStringImporte(L.cantidad, clsFis.cantDecimalesCant)
                Dim imp = ArmarStringImporte(precio, clsFis.cantDecimales)
                With EPSONTICKET
                    enviado = .SendInvoiceItem(descr, cant, imp, iva, signo, 0, 0, Nothing, Nothing, Nothing, 0, 0)
                    If Not enviado Then
                        Throw New Exception(String.Format("Error al imprimir la línea {0} {1} ${2}.", cant, descr, imp))
                    End If
                End With

            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles lines with a negative v_PrecioBonificado, sending each as a "D" discount payment
    ''' whose amount ArmarStringImporte makes positive. Lines whose precio is 0 and whose
    ''' bonificacion is nonzero are excluded. The amount is the unit value (ImporteNeto for type
    ''' "A"); cantidad appears only in the error message.
    ''' </summary>
    Private Sub ImprimirItemNegativo(L As Object)
        Dim precio As Object = L.v_PrecioBonificado

        If (precio < 0) And Not (L.precio = 0 And L.bonificacion <> 0) Then
            Dim descr = clsFis.DescripCut(L.descripcion)
            Dim cant = ArmarStringImporte(L.cantidad, clsFis.cantDecimalesCant)

            If clsFis.getFactura.tipo = "A" Then
                precio = L.ImporteNeto
            End If
            Dim imp = ArmarStringImporte(precio, clsFis.cantDecimales)
            With EPSONTICKET
                Dim enviado As Boolean = If(clsFis.getFactura.tipo = "T", .SendTicketPayment(descr, imp, "D"), .SendInvoicePayment(descr, imp, "D"))
                If Not enviado Then
                    Throw New Exception(String.Format("Error al imprimir la línea {0} {1} ${2}.", cant, descr, imp))
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds the digit string the printer expects. The absolute value is rounded to cantDecimales
    ''' and its integer part is written as is. The fraction digits after the culture's separator are
    ''' then padded with zeros to cantDecimales. For example, -12.5 with 2 decimals gives "12" and
    ''' "5", padded to "50", and returns "1250". The sign is always dropped, so callers set the
    ''' direction with "D" or "R".
    ''' </summary>
    Private Function ArmarStringImporte(ByVal importe As Decimal, ByVal cantDecimales As Integer) As String
        Dim entero As String
        Dim decimalesString As String
        ' Math.Round without a MidpointRounding argument rounds halves to even, unlike the
        ' AwayFromZero rounding in CompararTotalesParaRedondeo; 0.125 to two decimals gives 0.12.
        Dim importeAbs = Math.Round(Math.Abs(importe), cantDecimales)


        entero = Math.Truncate(importeAbs).ToString

        decimalesString = (Math.Round(importeAbs, cantDecimales) - Math.Truncate(importeAbs)).ToString

        ' When the fraction is zero, its text may lack a separator. IndexOf then returns -1, and
        ' Substring(0) keeps the whole "0", which the padding below extends to cantDecimales.
        decimalesString = decimalesString.Substring(decimalesString.IndexOf(separadorDecimal) + 1)

        If decimalesString.Length < cantDecimales Then
            Dim largo = decimalesString.Length
            For a = 1 To cantDecimales - largo
                decimalesString &= "0"
            Next
        End If

        Return entero & decimalesString

    End Function

    ''' <summary>
    ''' First rounding pass. Each line's amount is ImporteNeto for type "A" or v_PrecioBonificado
    ''' otherwise, times cantidad. The plain sum is compared with the sum of
    ''' ImpFiscal.ImporteRedond, and the signed difference is stored in AjusteRedondeo, even when it
    ''' is zero.
    ''' </summary>
    Private Sub AgregaRedondeo()
        Dim lstimporte As New List(Of ClsFiscal.ImpFiscal)
        For Each Item In clsFis.lstLineasFactura
            Dim fila As New ClsFiscal.ImpFiscal
            fila.Importe = IIf(clsFis.getFactura.tipo = "A", Item.ImporteNeto, Item.v_PrecioBonificado) * Item.cantidad
            fila.Iva = Item.iva
            lstimporte.Add(fila)
        Next

        Dim total = lstimporte.Sum(Function(x) x.Importe)
        Dim totalRedondeado = lstimporte.Sum(Function(x) x.ImporteRedond(clsFis.cantDecimales))

        ' Read with the default "0.02". A value that fails IsNumeric makes any nonzero difference
        ' throw.
        Dim tol_ajuste_contable = parametro.GetValor("TOLERANCIA AJUSTE CONTABLE", "0.02",
                                                     "Margen de tolerancia aceptada como diferencia en un asiento contable. Se registrará una ajuste por el valor.",
                                                     ClsEnumerados.Acceso.Administracion, "SISTEMA")

        ' For example, a total of 10.35 against a rounded total of 10.33 gives Monto 0.02 and
        ' AjusteRedondeo 0.02. With tolerance 0.02 an "R" line "002" is printed, while a
        ' difference of 0.03 would throw.
        Dim Monto As Decimal = Math.Round(Math.Abs(total - totalRedondeado), clsFis.cantDecimales)
        AjusteRedondeo = If(total > totalRedondeado, Monto, -Monto)

        ' A throw here happens while the ticket or invoice is open; the Catch in
        ' GenerarDocumentoFiscalCantidad sends the close.
        If Monto > 0 Then
            If IsNumeric(tol_ajuste_contable) AndAlso Monto <= CDbl(tol_ajuste_contable) Then

                If clsFis.getFactura.tipo = "T" Then
                    Dim enviado As Boolean

                    With EPSONTICKET
                        enviado = .SendTicketPayment("ajuste redondeo", ArmarStringImporte(Monto, clsFis.cantDecimales), IIf(total > totalRedondeado, "R", "D"))
                        If Not enviado Then Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                    End With

                Else
                    Dim enviado As Boolean
                    With EPSONTICKET
                        enviado = .SendInvoicePayment("ajuste redondeo", ArmarStringImporte(Monto, clsFis.cantDecimales), IIf(total > totalRedondeado, "R", "D"))
                        If Not enviado Then Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                    End With
                End If
            Else
                Throw New Exception("Existe una diferencia mayor a la permitida por el parámetro: TOLERANCIA AJUSTE CONTABLE.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Second rounding pass against the original invoice total, counting the adjustment that
    ''' AgregaRedondeo printed. Quantity, price and each product
    ''' are rounded AwayFromZero. v_PrecioBonificado is used even for type "A", where items are
    ''' printed with ImporteNeto.
    ''' </summary>
    Private Sub CompararTotalesParaRedondeo(ByVal Fc As factura)
        Dim total = Math.Round(Fc.vTotalPagos, clsFis.cantDecimales,
                                         MidpointRounding.AwayFromZero)
        ' Starts from the first pass's signed adjustment, so a difference already printed is not
        ' printed again.
        Dim totalParcial As Decimal = AjusteRedondeo

        ' For example, a line with quantity 3 and price 3.333 adds 3 × 3.33 = 9.99. Against a
        ' total of 10.00 with AjusteRedondeo 0, Monto is 0.01, and an "R" line of "001" is sent.
        For Each Item In clsFis.lstLineasFactura
            totalParcial += Math.Round(Math.Round(Item.cantidad, clsFis.cantDecimalesCant,
                                                 MidpointRounding.AwayFromZero) *
                                      Math.Round(Item.v_PrecioBonificado, clsFis.cantDecimales,
                                                 MidpointRounding.AwayFromZero), clsFis.cantDecimales,
                                                 MidpointRounding.AwayFromZero)
        Next


        Dim tol_ajuste_contable = parametro.GetValor("TOLERANCIA AJUSTE CONTABLE", "0.02",
                                                     "Margen de tolerancia aceptada como diferencia en un asiento contable. Se registrará una ajuste por el valor.",
                                                     ClsEnumerados.Acceso.Administracion, "SISTEMA")

        Dim Monto As Decimal = Math.Round(Math.Abs(total - totalParcial), clsFis.cantDecimales)

        ' Same tolerance rule as AgregaRedondeo: a nonzero difference beyond it, or a non-numeric
        ' parameter, throws with the document still open.
        If Monto > 0 Then
            If IsNumeric(tol_ajuste_contable) AndAlso Monto <= CDbl(tol_ajuste_contable) Then

                If clsFis.getFactura.tipo = "T" Then
                    Dim enviado As Boolean
                    With EPSONTICKET
                        enviado = .SendTicketPayment("ajuste redondeo", ArmarStringImporte(Monto, clsFis.cantDecimales), IIf(total > totalParcial, "R", "D"))
                        If Not enviado Then Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                    End With
                Else
                    Dim enviado As Boolean
                    With EPSONTICKET
                        enviado = .SendInvoicePayment("ajuste redondeo", ArmarStringImporte(Monto, clsFis.cantDecimales), IIf(total > totalParcial, "R", "D"))
                        If Not enviado Then Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                    End With
                End If
            Else
                Throw New Exception("Existe una diferencia mayor a la permitida por el parámetro: TOLERANCIA AJUSTE CONTABLE.")
            End If
        End If

    End Sub


End Class
