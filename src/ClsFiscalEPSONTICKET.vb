' Drives a fiscal printer through a PrinterFiscal object to print a sale or credit note as a
' ticket or an invoice, run the Z closing, set and check the date, and read the last document
' numbers. Every printer operation except Cancela starts with InicializarFinalizar(True), which
' takes the port and baud rate from the point of sale given to the constructor.
' GenerarDocumentoFiscalCantidad hands a cloned factura to clsFis, then sends its items, negative
' lines, general discount, taxes, rounding adjustments, subtotal and payments before closing.
' Printer answers are copied into Respuestas and read by position.
Imports modEntities
Imports modEntities.ClsEnumerados
Imports modFunciones
Imports EPSON_Impresora_Fiscal
Imports System.Collections.Generic

Public Class ClsFiscalEPSONTICKET

    ''' <summary>
    ''' Shared state for the private printing helpers: GenerarDocumentoFiscalCantidad assigns
    ''' setFactura first, and ImprimirItem, ImprimirItemNegativo and the rounding methods then read
    ''' getFactura.tipo, lstLineasFactura and the decimal counts from it.
    ''' </summary>
    Private clsFis As New ClsFiscal
    ''' <summary>
    ''' Left Nothing by the parameterless constructor, in which case reading NroPuertoTicket or
    ''' BaudiosTicket throws, and so does every operation that calls InicializarFinalizar(True).
    ''' </summary>
    Private PtoVenta As pto_vta

    Private _EPSONTICKET As PrinterFiscal
    Private _Respuestas As List(Of Object)
    ''' <summary>
    ''' Taken from the current culture, the same one Decimal.ToString uses, so ArmarStringImporte
    ''' can find where the fractional digits start.
    ''' </summary>
    Private separadorDecimal As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    ''' <summary>The adjustment AgregaRedondeo printed ("R" positive, "D" negative), which CompararTotalesParaRedondeo counts.</summary>
    Private AjusteRedondeo As Decimal

    Sub New(_PtoVent As pto_vta)
        PtoVenta = _PtoVent
    End Sub
    Sub New()

    End Sub
    ''' <summary>
    ''' Creates the PrinterFiscal on first read, so every call in this class talks to one instance
    ''' unless a caller assigns another through the setter.
    ''' </summary>
    Public Property EPSONTICKET As PrinterFiscal
        Get
            If _EPSONTICKET Is Nothing Then
                _EPSONTICKET = New PrinterFiscal
            End If
            Return _EPSONTICKET
        End Get
        Set(value As PrinterFiscal)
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
    Public Property Respuestas As List(Of Object)
        Get
            If _Respuestas Is Nothing Then
                _Respuestas = New List(Of Object)
            End If
            Return _Respuestas
        End Get
        Set(value As List(Of Object))
            _Respuestas = value
        End Set
    End Property

    Public Sub Cancela()
        ' CObj makes the call late-bound, so SysCommand is resolved at run time.
        ' InicializarFinalizar is not called here, so port and baud rate must already be set.
        CObj(EPSONTICKET).SysCommand("0705")
    End Sub
    ''' <summary>
    ''' Only inicio = True does any work: it sets messages, port and baud rate, then a False result
    ''' from Status("N") throws. Callers pass False after their commands, and that branch changes
    ''' nothing.
    ''' </summary>
    Public Sub InicializarFinalizar(inicio As Boolean)
        Try
            If inicio Then
                EPSONTICKET.MessagesOn = True
                EPSONTICKET.PortNumber = NroPuertoTicket
                EPSONTICKET.BaudRate = BaudiosTicket
                If Not EPSONTICKET.Status("N") Then Throw New Exception("Error al abrir la conexión")
            End If
        Catch ex As Exception
            ' Callers receive a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the answers with the 17 of the last command, in order. Item(n) is
    ''' AnswerField_(n+3): Item(0) is AnswerField_3 and Item(16) is AnswerField_19.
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
    ''' Reports True only when setup and the FiscalStatus read both finish without an exception; any
    ''' failure, including the status check in InicializarFinalizar, becomes False.
    ''' </summary>
    Public Function ControlarSiTieneFiscal() As Boolean
        Try
            InicializarFinalizar(True)
            Dim estado = EPSONTICKET.FiscalStatus
            InicializarFinalizar(False)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function HoraIgualAlSistema() As Boolean
        Try
            InicializarFinalizar(True)
            If EPSONTICKET.SetGetDateTime("G") Then
                CargarListaRespuesta()
                ' Builds the system date as the last two digits of the year followed by month and
                ' day, each passed through FuncUtiles.CerosAIzq with width 2, to match the
                ' printer's first answer field (Item(0), AnswerField_3). Only the date is
                ' compared, not the time of day.
                Dim fechaSistema As String = ClsMain.FechaHora.Year.ToString.Substring(2, 2) & FuncUtiles.CerosAIzq(ClsMain.FechaHora.Month.ToString, 2, "0", True) & FuncUtiles.CerosAIzq(ClsMain.FechaHora.Day.ToString, 2, "0", True)
                If fechaSistema <> CStr(Respuestas.Item(0)) Then
                    Return False
                End If
                InicializarFinalizar(False)
                Return True
            End If
            Return False
        Catch ex As Exception
            InicializarFinalizar(False)
            Throw New Exception("Error al consultar la hora del sistema." & vbNewLine & ex.Message)
        End Try
    End Function

    Public Sub PonerFechaHora()
        Dim Fecha, Hora As String
        Try
            InicializarFinalizar(True)
            ' The date comes from ClsMain.FechaHoy and the time from ClsMain.FechaHora, each part
            ' formatted as two digits with "00", giving six-digit date and time strings for the
            ' "S" call.
            Fecha = ClsMain.FechaHoy.Date.Year.ToString.Substring(2, 2) & ClsMain.FechaHoy.Date.Month.ToString("00") & ClsMain.FechaHoy.Date.Day.ToString("00")
            Hora = ClsMain.FechaHora.Hour.ToString("00") & ClsMain.FechaHora.Minute.ToString("00") & ClsMain.FechaHora.Second.ToString("00")
            With EPSONTICKET
                .SetGetDateTime("S", Fecha, Hora)
                InicializarFinalizar(False)
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Public Sub CierreZ()
        Try
            InicializarFinalizar(True)
            With EPSONTICKET
                ' Answers of the closing command are copied into Respuestas so the caller can read
                ' them after the method returns.
                .CloseJournal("Z", "P")
                CargarListaRespuesta()
                InicializarFinalizar(False)
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Public Function BuscarUltimoNroGenerado(tipo As String, operacion As String) As Integer
        Try
            InicializarFinalizar(True)

            With EPSONTICKET
                ' Answer positions read below: LOTE gives Item(0) (AnswerField_3), VENTA gives
                ' Item(4) (AnswerField_7) for type "A" and Item(2) (AnswerField_5) otherwise, NOTA
                ' DE CREDITO gives Item(8) (AnswerField_11) for "A" and Item(9) (AnswerField_12)
                ' otherwise. Each Object is converted to Integer on return.
                .Status("A")
                CargarListaRespuesta()
                ' Any other operacion leaves the Select and reaches the end, so the function
                ' returns the Integer default 0.
                Select Case operacion
                    Case "LOTE"
                        Return Respuestas.Item(0)
                    Case "VENTA"
                        If tipo = "A" Then
                            Return Respuestas.Item(4)
                        Else
                            Return Respuestas.Item(2)
                        End If
                    Case "NOTA DE CREDITO"
                        If tipo = "A" Then
                            Return Respuestas.Item(8)
                        Else
                            Return Respuestas.Item(9)
                        End If
                End Select
                InicializarFinalizar(False)
            End With

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    Public Sub GenerarDocumentoFiscalCantidad(Fac As factura)
        Dim ParametroFactAbre As New ParametroFACTABRE

        'imprime un item negativo por bonificacion ya que no las toma
        Dim FacturaFiscal As factura = Fac.Clone
        ' Must be assigned before the helpers run, because they read the line list, the payments
        ' and the document type through clsFis.
        clsFis.setFactura = FacturaFiscal

        ' Flipping precio, bonificacion, interes and the payment amounts on the clone leaves the
        ' caller's factura unchanged. ImprimirItem only prints lines whose v_PrecioBonificado is
        ' above zero, and ImprimirItemNegativo only those below it.
        If FacturaFiscal.tipo_factura = "NOTA DE CREDITO" Then
            For Each l As factura_linea In FacturaFiscal.lst_FacturaLinea
                l.precio *= -1
                l.bonificacion *= -1
                l.interes *= -1
            Next
            For Each l As pago In FacturaFiscal.lst_Pago
                l.importe *= -1
            Next
        End If

        Try

            'Si se cargaron los datos de la factura 
            If ParametroFactAbre.CargarDatosFactura(FacturaFiscal) Then
                ' Reached only when CargarDatosFactura filled ParametroFactAbre; otherwise the
                ' throw below goes to the Catch, which still sends a close.
                InicializarFinalizar(True)
                With EPSONTICKET
                    'REEMPLAZO PARA TIQUETS
                    If FacturaFiscal.tipo = "T" Then
                        'Si se abre el ticket
                        If .OpenTicket Then
                            ' Every positive item is sent before any negative line, so the
                            ' discount payments come after all items on the printout.
                            For Each l In clsFis.lstLineasFactura
                                ImprimirItem(l)
                            Next
                            For Each l In clsFis.lstLineasFactura
                                ImprimirItemNegativo(l)
                            Next

                            Dim BonifGeneral As Decimal
                            ' Only promotion lines with a positive bonificacion count. Their sum
                            ' is sent once as a discount "D" after the items, not attached to any
                            ' single item.
                            BonifGeneral = FacturaFiscal.lst_FacturaLinea.FindAll(Function(x) x.vEsLineaPromocion AndAlso x.bonificacion > 0).Sum(Function(x) x.bonificacion)
                            If BonifGeneral > 0 Then
                                .SendTicketPayment("Bonif.Gral", ArmarStringImporte(BonifGeneral, clsFis.cantDecimales), "D")
                            ElseIf BonifGeneral < 0 Then
                                .SendTicketPayment("Rec.Gral", ArmarStringImporte(BonifGeneral * -1, clsFis.cantDecimales), "R")
                            End If

                            Dim ImpuestosTotal As Decimal
                            ' Net tax is credit minus debit plus other. A positive result is sent
                            ' as discount "D" and a negative one as surcharge "R" of its absolute
                            ' value. For example, credit 5, debit 8 and other 0 give -3, sent as
                            ' "Rec.Gral" with amount "300" when cantDecimales is 2.
                            ImpuestosTotal = FacturaFiscal.v_TotalImpuestosCredito - FacturaFiscal.v_TotalImpuestosDebito + FacturaFiscal.v_TotalImpuestosOtro
                            If ImpuestosTotal > 0 Then
                                .SendTicketPayment("Bonif.Gral", ArmarStringImporte(ImpuestosTotal, clsFis.cantDecimales), "D")
                            ElseIf ImpuestosTotal < 0 Then
                                .SendTicketPayment("Rec.Gral", ArmarStringImporte(ImpuestosTotal * -1, clsFis.cantDecimales), "R")
                            End If

                            ' AgregaRedondeo stores AjusteRedondeo, and
                            ' CompararTotalesParaRedondeo adds it to its own sum, so the two calls
                            ' must keep this order.
                            AgregaRedondeo()
                            CompararTotalesParaRedondeo(FacturaFiscal)

                            ' Answers of the subtotal command are copied into Respuestas, where
                            ' they stay readable after the method returns.
                            .GetTicketSubtotal("P", "Subtotal")
                            CargarListaRespuesta()
                            For Each l In clsFis.lstFormaPago
                                ' Payments marked as vuelto are not sent. Each other payment is
                                ' sent as a "T" payment with its total.
                                If Not l.vuelto Then
                                    .SendTicketPayment(l.descripcion, ArmarStringImporte(l.total, clsFis.cantDecimales), "T")
                                End If
                            Next
                            .CloseTicket()
                            .CutPaper()

                        Else
                            ' The message is built before the close command so it carries the
                            ' printer and fiscal status left by the failed open. The throw then
                            ' reaches the Catch, which also sends CloseTicket.
                            Dim MensajeError As String = "Estado impresor:" & EPSONTICKET.AnswerField_3 & vbNewLine & "Estado fiscal" & EPSONTICKET.FiscalStatus
                            .CloseInvoice(ParametroFactAbre.Var01TipoDeDocumentoFiscal, ParametroFactAbre.Var03LetraDocmuentoFiscal, "ERROR")
                            Throw New Exception(MensajeError)
                        End If

                    Else

                        ' All nineteen arguments come from ParametroFactAbre as filled by
                        ' CargarDatosFactura; a False result takes the error branch below.
                        If .OpenInvoice(ParametroFactAbre.Var01TipoDeDocumentoFiscal, ParametroFactAbre.Var02TipoSalidaImpresa, ParametroFactAbre.Var03LetraDocmuentoFiscal, ParametroFactAbre.Var04Copias, ParametroFactAbre.Var05TipoFormulario, ParametroFactAbre.Var06TamanoCaracteres, ParametroFactAbre.Var07IvaEmisor, ParametroFactAbre.Var08IvaComprador, ParametroFactAbre.Var09NombreComercial, ParametroFactAbre.Var10NombreComercial, ParametroFactAbre.Var11TipoDocumento, ParametroFactAbre.Var12NroDocumento, ParametroFactAbre.Var13LineaBienDeUso, ParametroFactAbre.Var14Domicilio, ParametroFactAbre.Var15Domicilio, ParametroFactAbre.Var16Domicilio, ParametroFactAbre.Var17LineTexto, ParametroFactAbre.Var18LineTexto, ParametroFactAbre.Var19FormatoAlmacenarDatos) Then

                            For Each l In clsFis.lstLineasFactura
                                ImprimirItem(l)
                            Next

                            For Each l In clsFis.lstLineasFactura
                                ImprimirItemNegativo(l)
                            Next

                            Dim BonifGeneral As Decimal
                            ' For type "A" each promotion line contributes v_BonificacionSinIva,
                            ' otherwise bonificacion. IIf evaluates both properties on every line
                            ' before choosing.
                            BonifGeneral = FacturaFiscal.lst_FacturaLinea.FindAll(Function(x) x.vEsLineaPromocion AndAlso x.bonificacion > 0).Sum(Function(x) CDec(IIf(FacturaFiscal.tipo = "A", x.v_BonificacionSinIva, x.bonificacion)))
                            If BonifGeneral > 0 Then
                                .SendInvoicePayment("Bonif.Gral", ArmarStringImporte(BonifGeneral, clsFis.cantDecimales), "D")
                            ElseIf BonifGeneral < 0 Then
                                .SendInvoicePayment("Rec.Gral", ArmarStringImporte(BonifGeneral * -1, clsFis.cantDecimales), "R")
                            End If

                            Dim ImpuestosTotal As Decimal
                            ImpuestosTotal = FacturaFiscal.v_TotalImpuestosCredito - FacturaFiscal.v_TotalImpuestosDebito + FacturaFiscal.v_TotalImpuestosOtro
                            ' Type "A" strips the VAT in the proportion of the lines, as the printer
                            ' adds it back. For example, 121.00 on lines all at 21% becomes 100.00.
                            If FacturaFiscal.tipo = "A" Then ImpuestosTotal = ImpuestosTotal * FacturaFiscal.lst_FacturaLinea.Sum(Function(x) x.vSubtotalSinIva) / FacturaFiscal.lst_FacturaLinea.Sum(Function(x) x.v_Subtotal)
                            If ImpuestosTotal > 0 Then
                                .SendInvoicePayment("Bonif.Gral", ArmarStringImporte(ImpuestosTotal, clsFis.cantDecimales), "D")
                            ElseIf ImpuestosTotal < 0 Then
                                .SendInvoicePayment("Rec.Gral", ArmarStringImporte(ImpuestosTotal * -1, clsFis.cantDecimales), "R")
                            End If

                            AgregaRedondeo()
                            CompararTotalesParaRedondeo(FacturaFiscal)

                            .GetInvoiceSubtotal("P", "Subtotal")
                            CargarListaRespuesta()
                            Dim importePagado As Decimal = 0
                            For Each l In clsFis.lstFormaPago
                                If Not l.vuelto Then
                                    .SendInvoicePayment(l.descripcion, ArmarStringImporte(l.total, clsFis.cantDecimales), "T")
                                    importePagado += l.total
                                End If
                            Next
                            ' Whatever part of vTotalPagos the sent payments leave uncovered is
                            ' printed as a "CTA CTE" payment. For example, vTotalPagos 150.00 with
                            ' 100.00 paid sends 50.00 as "5000" when cantDecimales is 2. Tickets
                            ' get no such line.
                            Dim importeCtaCte As Decimal = Math.Round(FacturaFiscal.vTotalPagos - importePagado, clsFis.cantDecimales)
                            If importeCtaCte <> 0 Then .SendInvoicePayment("CTA CTE", ArmarStringImporte(importeCtaCte, clsFis.cantDecimales), "T")
                            .CloseInvoice(ParametroFactAbre.Var01TipoDeDocumentoFiscal, ParametroFactAbre.Var03LetraDocmuentoFiscal, "FINAL")
                            .CutPaper()
                        Else
                            Dim MensajeError As String = "Estado impresor:" & EPSONTICKET.AnswerField_3 & vbNewLine & "Estado fiscal" & EPSONTICKET.FiscalStatus
                            .CloseInvoice(ParametroFactAbre.Var01TipoDeDocumentoFiscal, ParametroFactAbre.Var03LetraDocmuentoFiscal, "ERROR")
                            Throw New Exception(MensajeError)
                        End If
                    End If
                End With
                ' Reached only when the document was opened and closed without an exception.
                InicializarFinalizar(False)
            Else
                Throw New Exception("Error al cargar los datos de la factura.")
            End If
        Catch ex As Exception
            ' Runs for any failure, including one raised before the document was opened: a ticket
            ' gets CloseTicket, any other type gets CloseInvoice with "ERROR", and the message is
            ' thrown again.
            If FacturaFiscal.tipo = "T" Then
                EPSONTICKET.CloseTicket()
            Else
                EPSONTICKET.CloseInvoice(ParametroFactAbre.Var01TipoDeDocumentoFiscal, ParametroFactAbre.Var03LetraDocmuentoFiscal, "ERROR")
            End If
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' L is Object, so every member is resolved at run time. Lines whose v_PrecioBonificado is zero
    ''' or negative print nothing here. The VAT rate is sent as four digits, the rate times 100: 21
    ''' gives "2100", 10.5 gives "1050" and 27 gives "2700", and any other rate keeps "0000".
    ''' </summary>
    Private Sub ImprimirItem(L As Object)
        Dim DescripcionItem As String = ""
        Dim importeUnit As Decimal
        Dim FlagExentoOGravadoTicket As String = ""
        Dim tasaIva As String = "0000"

        If L.v_PrecioBonificado > 0 Then
            FlagExentoOGravadoTicket = "M"
            DescripcionItem = clsFis.DescripCut(L.descripcion)
            importeUnit = L.v_PrecioBonificado

            Select Case L.iva
                Case 21D
                    tasaIva = "2100"
                Case 10.5D
                    tasaIva = "1050"
                Case 27D
                    tasaIva = "2700"
            End Select

            ' Type "A" sends the net amount, ImporteNeto, as the unit price, while other types
            ' send v_PrecioBonificado. Quantity is formatted with cantDecimalesCant and price with
            ' cantDecimales.
            If clsFis.getFactura.tipo = "A" Then
                importeUnit = L.ImporteNeto
            End If

            If clsFis.getFactura.tipo = "T" Then
                Dim StrCantidad As String = ArmarStringImporte(L.cantidad, clsFis.cantDecimalesCant)
                Dim StrimporteUnit As String = ArmarStringImporte(importeUnit, clsFis.cantDecimales)
                With EPSONTICKET
                    If Not .SendTicketItem(DescripcionItem, StrCantidad, StrimporteUnit, tasaIva, FlagExentoOGravadoTicket, 0, 0) Then
                        Throw New Exception(String.Format("Error al imprimir la línea {0} {1} ${2}.", StrCantidad, DescripcionItem, StrimporteUnit))
                    End If
                End With
            Else
                Dim StrCantidad As String = ArmarStringImporte(L.cantidad, clsFis.cantDecimalesCant)
                Dim StrimporteUnit As String = ArmarStringImporte(importeUnit, clsFis.cantDecimales)
                With EPSONTICKET
                    If Not .SendInvoiceItem(DescripcionItem, StrCantidad, StrimporteUnit, tasaIva, FlagExentoOGravadoTicket, 0, 0, , , , 0, 0) Then
                        Throw New Exception(String.Format("Error al imprimir la línea {0} {1} ${2}.", StrCantidad, DescripcionItem, StrimporteUnit))
                    End If
                End With
            End If

        End If

    End Sub
    ''' <summary>
    ''' Sends a negative line as a discount payment "D" on the ticket or invoice, using its absolute value.
    ''' Lines with precio 0 and a nonzero bonificacion are skipped.
    ''' </summary>
    Private Sub ImprimirItemNegativo(L As Object)
        Dim Valor = L.v_PrecioBonificado
        'si el precio es negativo (nota de credito)
        'se imprime un renglon mas con el importe negativo 
        If Valor < 0 And Not (L.precio = 0 And L.bonificacion <> 0) Then
            Dim DescripcionItem As String = clsFis.DescripCut(L.descripcion)
            Dim StrCantidad As String = ArmarStringImporte(L.cantidad, clsFis.cantDecimalesCant)
            Dim StrimporteUnit As String

            ' Type "A" uses ImporteNeto as the discount amount, matching the net prices sent by
            ' ImprimirItem.
            If clsFis.getFactura.tipo = "A" Then
                Valor = L.ImporteNeto
            End If
            StrimporteUnit = ArmarStringImporte(Valor, clsFis.cantDecimales)
            With EPSONTICKET
                ' The If operator runs only the chosen call, so a ticket never receives an invoice
                ' payment command, and a False result from either call throws.
                If Not If(clsFis.getFactura.tipo = "T", .SendTicketPayment(DescripcionItem, StrimporteUnit, "D"), .SendInvoicePayment(DescripcionItem, StrimporteUnit, "D")) Then
                    Throw New Exception(String.Format("Error al imprimir la línea {0} {1} ${2}.", StrCantidad, DescripcionItem, StrimporteUnit))
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Returns the absolute value as plain digits: the integer part followed by exactly
    ''' cantDecimales fractional digits, with no separator or sign. For example, 12.5 with 2 rounds
    ''' to 12.5; the fraction 0.5 prints as "0.5", is cut to "5", padded to "50", and the result is
    ''' "1250".
    ''' </summary>
    Private Function ArmarStringImporte(importe As Decimal, cantDecimales As Integer) As String
        Dim entero, decim As String
        Dim importeAbs As Decimal
        ' Math.Round with no mode rounds half to even, so 2.125 becomes 2.12 here, while
        ' CompararTotalesParaRedondeo rounds the same value away from zero to 2.13.
        importeAbs = Math.Round(Math.Abs(importe), cantDecimales)
        entero = Math.Truncate(importeAbs).ToString
        decim = (Math.Round(importeAbs, cantDecimales) - Math.Truncate(importeAbs)).ToString
        ' When the fraction is zero the text holds no separator, IndexOf returns -1 and
        ' Substring(0) keeps "0", which the loop below pads to the required width.
        decim = decim.Substring(decim.IndexOf(separadorDecimal) + 1)

        If (decim.Length < cantDecimales) Then
            Dim largo As Integer = decim.Length
            For j As Integer = 1 To (cantDecimales - largo)
                decim = decim + "0"
            Next
        End If

        Return entero + decim
    End Function

    ''' <summary>
    ''' Compares the unrounded line amounts (price × quantity, net for "A") in total with their
    ''' per-line rounded sum in totalRedondeado. A gap within tolerance is printed as an "ajuste
    ''' redondeo" line; a larger gap throws.
    ''' </summary>
    Private Sub AgregaRedondeo()
        Dim impFis As List(Of ClsFiscal.ImpFiscal) = New List(Of ClsFiscal.ImpFiscal)
        For Each lin In clsFis.lstLineasFactura
            Dim fila As New ClsFiscal.ImpFiscal
            ' IIf evaluates both ImporteNeto and v_PrecioBonificado on every line. The unrounded
            ' line total is kept so its rounded form can be summed separately.
            fila.Importe = IIf(clsFis.getFactura.tipo = "A", lin.ImporteNeto, lin.v_PrecioBonificado) * lin.cantidad
            fila.Iva = lin.iva
            impFis.Add(fila)
        Next
        Dim total As Decimal = impFis.Sum(Function(l) l.Importe)
        Dim totalRedondeado As Decimal = impFis.Sum(Function(l) l.ImporteRedond(clsFis.cantDecimales))
        ' The tolerance comes back from parametro.GetValor, with "0.02" passed as the default
        ' argument. If it is not numeric, any nonzero gap throws.
        Dim tolerancia = parametro.GetValor("TOLERANCIA AJUSTE CONTABLE", "0.02", "Margen de tolerancia aceptada como diferencia en un asiento contable. Se registrará una ajuste por el valor.", ClsEnumerados.Acceso.General, "SISTEMA")
        Dim Monto As Decimal = Math.Round(Math.Abs(total - totalRedondeado), clsFis.cantDecimales)
        ' Stored with the sign of total minus totalRedondeado, and set to zero when there is no
        ' gap. For example, total 10.007 against 10.00 gives Monto 0.01, an "R" line, and
        ' AjusteRedondeo +0.01.
        AjusteRedondeo = If(total > totalRedondeado, Monto, -Monto)
        If Monto > 0 Then
            If IsNumeric(tolerancia) AndAlso Monto <= tolerancia Then
                'Si la Diferencia esta dentro de la Tolerancia (se toma el valor absoluto para que siempre se evalue como numero positivo)

                If clsFis.getFactura.tipo = "T" Then
                    With EPSONTICKET
                        If Not (.SendTicketPayment("ajuste redondeo", ArmarStringImporte(Monto, clsFis.cantDecimales), IIf(total > totalRedondeado, "R", "D"))) Then
                            Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                        End If
                    End With
                Else
                    With EPSONTICKET
                        If Not (.SendInvoicePayment("ajuste redondeo", ArmarStringImporte(Monto, clsFis.cantDecimales), IIf(total > totalRedondeado, "R", "D"))) Then
                            Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                        End If
                    End With
                End If


            Else
                ' This throw reaches the Catch in GenerarDocumentoFiscalCantidad, which closes the
                ' open document.
                Throw New Exception("Existe una diferencia mayor a la permitida por el parámetro: TOLERANCIA AJUSTE CONTABLE.")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds each line in the same steps as its printed values: quantity rounded to
    ''' cantDecimalesCant, price to cantDecimales, then the product. The sum, with the adjustment
    ''' AgregaRedondeo printed, is checked against vTotalPagos with the same tolerance.
    ''' </summary>
    Private Sub CompararTotalesParaRedondeo(Fc As factura)
        ' The target total is rounded away from zero to cantDecimales, the same mode the line sum
        ' below uses.
        Dim total As Decimal = Math.Round(Fc.vTotalPagos, clsFis.cantDecimales, MidpointRounding.AwayFromZero)
        Dim totalParcial As Decimal = AjusteRedondeo
        For Each l In clsFis.lstLineasFactura
            'en esta line cuenta la multiplicacion
            totalParcial += Math.Round(Math.Round(l.cantidad, clsFis.cantDecimalesCant, MidpointRounding.AwayFromZero) * Math.Round(l.v_PrecioBonificado, clsFis.cantDecimales, MidpointRounding.AwayFromZero), clsFis.cantDecimales, MidpointRounding.AwayFromZero)
        Next
        ' The tolerance is kept as a String, and the comparison below converts it to a number. If
        ' it is not numeric, any nonzero gap throws.
        Dim tolerancia As String = parametro.GetValor("TOLERANCIA AJUSTE CONTABLE", "0.02", "Margen de tolerancia aceptada como diferencia en un asiento contable. Se registrará una ajuste por el valor.", ClsEnumerados.Acceso.General, "SISTEMA")
        Dim Monto As Decimal = Math.Round(Math.Abs(total - totalParcial), clsFis.cantDecimales)
        If Monto > 0 Then
            If IsNumeric(tolerancia) AndAlso Monto <= tolerancia Then
                'Si la Diferencia esta dentro de la Tolerancia (se toma el valor absoluto para que siempre se evalue como numero positivo)
                If clsFis.getFactura.tipo = "T" Then
                    With EPSONTICKET
                        If Not (.SendTicketPayment("ajuste redondeo", ArmarStringImporte(Monto, clsFis.cantDecimales), IIf(total > totalParcial, "R", "D"))) Then
                            Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                        End If
                    End With
                Else
                    With EPSONTICKET
                        If Not (.SendInvoicePayment("ajuste redondeo", ArmarStringImporte(Monto, clsFis.cantDecimales), IIf(total > totalParcial, "R", "D"))) Then
                            Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                        End If
                    End With
                End If

            Else
                Throw New Exception("Existe una diferencia mayor a la permitida por el parámetro: TOLERANCIA AJUSTE CONTABLE.")
            End If
        End If
    End Sub

End Class
