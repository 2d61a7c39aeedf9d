Imports modEntities
Imports modFunciones

Public Class ClsFiscalEPSONTICKET
    Private clsFis As New ClsFiscal
    Private PtoVenta As pto_vta

    Dim _EPSONTICKET As EPSON_Impresora_Fiscal.PrinterFiscal

    ''' <summary>
    ''' Created on first access, so reading this property always yields a driver instance.
    ''' </summary>
    Property EPSONTICKET As EPSON_Impresora_Fiscal.PrinterFiscal
        Get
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
    ''' Read once at construction and used to split Decimal.ToString output, which also uses the
    ''' current culture. If the culture changes after construction, the split in ArmarStringImporte
    ''' no longer finds the separator.
    ''' </summary>
    Dim separadoDecimal As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

    Public Sub Cancela()
        EPSONTICKET.SysCommand("0705")
    End Sub

    Sub New(_PtoVent As pto_vta)
        PtoVenta = _PtoVent
    End Sub
    ''' <summary>
    ''' Leaves PtoVenta as Nothing, so NroPuertoTicket and BaudiosTicket throw if a connection is
    ''' opened.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only opening does any work. Opening needs the pto_vta constructor, since the port and baud
    ''' rate come from PtoVenta. The rethrow keeps the message but drops the original stack trace.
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
    ''' Any failure, from opening the port or from reading FiscalStatus, is reported as False.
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
    ''' Only the date is compared, as a two-digit year with zero-padded month and day, against
    ''' Respuestas(0). The time is not checked.
    ''' </summary>
    Public Function HoraIgualAlSistema() As Boolean
        Try
            InicializarFinalizar(True)

            With EPSONTICKET
                ' The Boolean result goes through ToString and back to Boolean by implicit
                ' conversion.
                If .SetGetDateTime("G").ToString Then
                    CargarListaRespuesta()

                    Dim fechafiscal = ClsMain.FechaHora.Year.ToString.Substring(2, 2) & FuncUtiles.CerosAIzq(ClsMain.FechaHora.Month.ToString, 2, "0", True) & FuncUtiles.CerosAIzq(ClsMain.FechaHora.Day.ToString, 2, "0", True)

                    If fechafiscal <> CStr(Respuestas(0)) Then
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
    ''' The date comes from FechaHoy and the time from FechaHora, formatted as yymmdd and hhmmss.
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
    ''' Reads the counters from Status("A"). For example, Respuestas(4) is AnswerField_7. An
    ''' unmatched operacion falls out of the Select and returns 0.
    ''' </summary>
    Public Function BuscarUltimoNroGenerado(ByVal tipo As String, ByVal operacion As String) As Integer
        Try
            InicializarFinalizar(True)
            With EPSONTICKET
                Dim Estado = .Status("A")
                CargarListaRespuesta()
                Select Case operacion
                    Case "LOTE"
                        ' The Object entry is converted implicitly to Integer, so a non-numeric
                        ' answer throws here.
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

    Public Sub GenerarDocumentoFiscalCantidad(ByVal Fac As factura)

        Dim tasd As New ParametroFACTABRE

        Dim tipsd As New factura
        tipsd = Fac.Clone()

        clsFis.setFactura = tipsd


        ' Credit notes are printed with negated prices, discounts, interest and payments. Only the
        ' copy tipsd is changed here, not Fac.
        If tipsd.tipo_factura = "NOTA DE CREDITO" Then
            For Each fl As factura_linea In tipsd.lst_FacturaLinea
                fl.precio *= -1
                fl.bonificacion *= -1
                fl.interes *= -1
            Next
            For Each p As pago In tipsd.lst_Pago
                p.importe *= -1
            Next
        End If


        Try
            If tasd.CargarDatosFactura(tipsd) Then

                InicializarFinalizar(True)
                With EPSONTICKET

                    If tipsd.tipo = "T" Then
                        If .OpenTicket() Then
                            For Each L In clsFis.lstLineasFactura
                                ImprimirItem(L)
                            Next
                            For Each L In clsFis.lstLineasFactura
                                ImprimirItemNegativo(L)
                            Next

                            Dim impBonifGral As Decimal = tipsd.lst_FacturaLinea.FindAll(Function(x) x.vEsLineaPromocion AndAlso x.bonificacion > 0).Sum(Function(x) x.bonificacion)
                            If impBonifGral > 0 Then
                                .SendTicketPayment("Bonif.Gral", ArmarStringImporte(impBonifGral, clsFis.cantDecimales), "D")
                            ElseIf impBonifGral < 0 Then
                                .SendTicketPayment("Rec.Gral", ArmarStringImporte(impBonifGral * -1, clsFis.cantDecimales), "R")
                            End If


                            ' Net tax difference, credit minus debit plus other, sent as a general
                            ' discount when positive and a surcharge when negative.
                            Dim imp_Bonif_Sin_Iva As Decimal = (tipsd.v_TotalImpuestosCredito - tipsd.v_TotalImpuestosDebito) + tipsd.v_TotalImpuestosOtro
                            If imp_Bonif_Sin_Iva > 0 Then
                                .SendTicketPayment("Bonif.Gral", ArmarStringImporte(imp_Bonif_Sin_Iva, clsFis.cantDecimales), "D")
                            ElseIf imp_Bonif_Sin_Iva < 0 Then
                                .SendTicketPayment("Rec.Gral", ArmarStringImporte(imp_Bonif_Sin_Iva * -1, clsFis.cantDecimales), "R")
                            End If

                            ' Both adjustments go after items and discounts and before the
                            ' subtotal, so that the subtotal and the payments include them.
                            AgregaRedondeo()
                            CompararTotalesParaRedondeo(tipsd)

                            .GetTicketSubtotal("P", "Subtotal")

                            CargarListaRespuesta()

                            ' Lines marked as change (vuelto) are not sent as payments.
                            For Each pago As Object In clsFis.lstFormaPago
                                If Not pago.vuelto Then
                                    .SendTicketPayment(pago.descripcion, ArmarStringImporte(pago.total, clsFis.cantDecimales), "T")
                                End If
                            Next
                            .CloseTicket()

                            .CutPaper()

                        Else
                            ' The status fields are read before CloseInvoice, because that call
                            ' overwrites the printer's answer fields.
                            Dim mensaje = "Estado impresor:" & EPSONTICKET.AnswerField_3 & vbCrLf & "Estado fiscal" & EPSONTICKET.FiscalStatus
                            .CloseInvoice(tasd.Var01TipoDeDocumentoFiscal, tasd.Var03LetraDocmuentoFiscal, "ERROR")
                            Throw New Exception(mensaje)
                        End If
                    Else
                        If .OpenInvoice(tasd.Var01TipoDeDocumentoFiscal, tasd.Var02TipoSalidaImpresa, tasd.Var03LetraDocmuentoFiscal, tasd.Var04Copias, tasd.Var05TipoFormulario, tasd.Var06TamanoCaracteres,
                              tasd.Var07IvaEmisor, tasd.Var08IvaComprador, tasd.Var09NombreComercial, tasd.Var10NombreComercial, tasd.Var11TipoDocumento, tasd.Var12NroDocumento, tasd.Var13LineaBienDeUso,
                              tasd.Var14Domicilio, tasd.Var15Domicilio, tasd.Var16Domicilio, tasd.Var17LineTexto, tasd.Var18LineTexto, tasd.Var19FormatoAlmacenarDatos) Then
                            ' All positive lines are sent first, then the negative lines as
                            ' discounts. ImprimirItem skips lines whose v_PrecioBonificado is zero
                            ' or negative.
                            For Each Item In clsFis.lstLineasFactura
                                ImprimirItem(Item)
                            Next
                            For Each Item In clsFis.lstLineasFactura
                                ImprimirItemNegativo(Item)
                            Next

                            'Bonificaciones 
                            '=========================================
                            Dim impBonif As Decimal = tipsd.lst_FacturaLinea.FindAll(Function(x) x.vEsLineaPromocion AndAlso x.bonificacion > 0).Sum(Function(x) CDec(IIf(tipsd.tipo = "A", x.v_BonificacionSinIva, x.bonificacion)))
                            If impBonif > 0 Then
                                .SendInvoicePayment("Bonif.Gral", ArmarStringImporte(impBonif, clsFis.cantDecimales), "D")
                            ElseIf impBonif < 0 Then
                                .SendInvoicePayment("Rec.Gral", ArmarStringImporte(impBonif * -1, clsFis.cantDecimales), "R")
                            End If

                            'Bonificaciones sin IVa
                            '=========================================
                            Dim imp_Bonif_Sin_Iva As Decimal = (tipsd.v_TotalImpuestosCredito - tipsd.v_TotalImpuestosDebito) + tipsd.v_TotalImpuestosOtro

                            ' Converts the amount to net for "A" documents, in the proportion of the
                            ' lines' VAT, so 121 on lines all at 21% becomes 100.
                            If tipsd.tipo = "A" Then
                                imp_Bonif_Sin_Iva = imp_Bonif_Sin_Iva * tipsd.lst_FacturaLinea.Sum(Function(x) x.vSubtotalSinIva) / tipsd.lst_FacturaLinea.Sum(Function(x) x.v_Subtotal)
                            End If

                            If imp_Bonif_Sin_Iva > 0 Then
                                .SendInvoicePayment("Bonif.Gral", ArmarStringImporte(imp_Bonif_Sin_Iva, clsFis.cantDecimales), "D")
                            ElseIf imp_Bonif_Sin_Iva < 0 Then
                                .SendInvoicePayment("Rec.Gral", ArmarStringImporte(imp_Bonif_Sin_Iva * -1, clsFis.cantDecimales), "R")
                            End If

                            AgregaRedondeo()
                            CompararTotalesParaRedondeo(tipsd)


                            .GetInvoiceSubtotal("P", "Subtotal") 'Subtotal'

                            CargarListaRespuesta()

                            Dim dblSUM As Decimal = 0
                            For Each pago In clsFis.lstFormaPago
                                If Not pago.vuelto Then
                                    .SendInvoicePayment(pago.descripcion, ArmarStringImporte(pago.total, clsFis.cantDecimales), "T")
                                    dblSUM += pago.total
                                End If
                            Next

                            ' Whatever the printed payments do not cover is sent as a "CTA CTE"
                            ' payment. For example, a total of 1000 with 800 printed sends 200.
                            Dim dblRed As Decimal = Math.Round((tipsd.vTotalPagos - dblSUM), clsFis.cantDecimales)
                            If dblRed <> 0 Then
                                .SendInvoicePayment("CTA CTE", ArmarStringImporte(dblRed, clsFis.cantDecimales), "T")
                            End If


                            .CloseInvoice(tasd.Var01TipoDeDocumentoFiscal, tasd.Var03LetraDocmuentoFiscal, "FINAL")
                            .CutPaper()

                        Else
                            Dim mensaje = "Estado impresor:" & EPSONTICKET.AnswerField_3 & vbCrLf & "Estado fiscal" & EPSONTICKET.FiscalStatus
                            .CloseInvoice(tasd.Var01TipoDeDocumentoFiscal, tasd.Var03LetraDocmuentoFiscal, "ERROR")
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
            ' pending. tasd is created before the Try so its values exist here.
            If tipsd.tipo = "T" Then
                EPSONTICKET.CloseTicket()
            Else
                EPSONTICKET.CloseInvoice(tasd.Var01TipoDeDocumentoFiscal, tasd.Var03LetraDocmuentoFiscal, "ERROR")
            End If
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub ImprimirItem(L As Object)
        Dim precio As Decimal
        Dim descr = ""
        Dim signo As String = ""
        ' Rates other than 21, 10.5 and 27 are sent as "0000". The rate is sent as four digits,
        ' the percent times 100.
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
            ' "A" documents print the net unit price. Other document types print
            ' v_PrecioBonificado.
            If clsFis.getFactura.tipo = "A" Then
                precio = L.ImporteNeto
            End If

            Dim end1 As Boolean
            If clsFis.getFactura.tipo = "T" Then
                Dim cant = ArmarStringImporte(L.cantidad, clsFis.cantDecimalesCant)
                Dim imp = ArmarStringImporte(precio, clsFis.cantDecimales)
                With EPSONTICKET
                    end1 = .SendTicketItem(descr, cant, imp, iva, signo, 0, 0, Nothing)
                    If Not end1 Then
                        Throw New Exception(String.Format("Error al imprimir la línea {0} {1} ${2}.", cant, descr, imp))
                    End If
                End With

            Else
                Dim cant = ArmarStringImporte(L.cantidad, clsFis.cantDecimalesCant)
                Dim imp = ArmarStringImporte(precio, clsFis.cantDecimales)
                With EPSONTICKET
                    end1 = .SendInvoiceItem(descr, cant, imp, iva, signo, 0, 0, Nothing, Nothing, Nothing, 0, 0)
                    If Not end1 Then
                        Throw New Exception(String.Format("Error al imprimir la línea {0} {1} ${2}.", cant, descr, imp))
                    End If
                End With

            End If
        End If
    End Sub

    Private Sub ImprimirItemNegativo(L As Object)
        Dim precio As Object = L.v_PrecioBonificado

        ' Lines with a zero price and a nonzero bonificacion are not printed here. Their amount is
        ' expected to reach the printer through the general discount instead.
        If (precio < 0) And Not (L.precio = 0 And L.bonificacion <> 0) Then
            Dim descr = clsFis.DescripCut(L.descripcion)
            Dim cant = ArmarStringImporte(L.cantidad, clsFis.cantDecimalesCant)

            If clsFis.getFactura.tipo = "A" Then
                precio = L.ImporteNeto
            End If
            Dim imp = ArmarStringImporte(precio, clsFis.cantDecimales)
            With EPSONTICKET
                Dim end1 As Boolean = If(clsFis.getFactura.tipo = "T", .SendTicketPayment(descr, imp, "D"), .SendInvoicePayment(descr, imp, "D"))
                If Not end1 Then
                    Throw New Exception(String.Format("Error al imprimir la línea {0} {1} ${2}.", cant, descr, imp))
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds the amount string the printer expects: no separator, with the last cantDecimales
    ''' digits as the fraction. With 2 decimals, 12.5 gives "1250" and 3 gives "300". The sign is
    ''' dropped, so callers choose "D" or "R" to carry direction.
    ''' </summary>
    Private Function ArmarStringImporte(ByVal importe As Decimal, ByVal cantDecimales As Integer) As String
        Dim importeString As String
        Dim decimalesString As String
        ' Math.Round on Decimal defaults to banker's rounding here, unlike the AwayFromZero
        ' rounding in CompararTotalesParaRedondeo.
        Dim importeAbs = Math.Round(Math.Abs(importe), cantDecimales)


        importeString = Math.Truncate(importeAbs).ToString

        decimalesString = (Math.Round(importeAbs, cantDecimales) - Math.Truncate(importeAbs)).ToString

        ' When the fraction is zero, "0" has no separator, IndexOf returns -1 and the whole "0" is
        ' kept, then padded to "00".
        decimalesString = decimalesString.Substring(decimalesString.IndexOf(separadoDecimal) + 1)

        If decimalesString.Length < cantDecimales Then
            Dim cant = decimalesString.Length
            For a = 1 To cantDecimales - cant
                decimalesString &= "0"
            Next
        End If

        Return importeString & decimalesString

    End Function

    ''' <summary>
    ''' Compares the sum of unrounded line amounts with the sum of per-line rounded amounts and
    ''' prints the gap as an adjustment. A gap above TOLERANCIA AJUSTE CONTABLE (default "0.02"), or
    ''' a non-numeric value for it, throws, and the caller's catch closes the document as "ERROR".
    ''' </summary>
    Private Sub AgregaRedondeo()
        Dim lstimporte As New List(Of ClsFiscal.ImpFiscal)
        For Each Item In clsFis.lstLineasFactura
            Dim tt As New ClsFiscal.ImpFiscal
            tt.Importe = IIf(clsFis.getFactura.tipo = "A", Item.ImporteNeto, Item.v_PrecioBonificado) * Item.cantidad
            tt.Iva = Item.iva
            lstimporte.Add(tt)
        Next

        Dim impT = lstimporte.Sum(Function(x) x.Importe)
        Dim impPago = lstimporte.Sum(Function(x) x.ImporteRedond(clsFis.cantDecimales))

        Dim tol_ajuste_contable = parametro.GetValor("TOLERANCIA AJUSTE CONTABLE", "0.02",
                                                     "Margen de tolerancia aceptada como diferencia en un asiento contable. Se registrará una ajuste por el valor.",
                                                     ClsEnumerados.Acceso.Administracion, "SISTEMA")

        Dim dblRedondeo As Decimal = Math.Round(Math.Abs(impT - impPago), clsFis.cantDecimales)
        AjusteRedondeo = If(impT > impPago, dblRedondeo, -dblRedondeo)

        If dblRedondeo > 0 Then
            If IsNumeric(tol_ajuste_contable) AndAlso dblRedondeo <= CDbl(tol_ajuste_contable) Then

                If clsFis.getFactura.tipo = "T" Then
                    Dim end1 As Boolean

                    With EPSONTICKET
                        ' "R" (surcharge) when the unrounded total is larger, "D" (discount)
                        ' otherwise. For example, 10.005 against 10.00 prints 0.01 as "R" with 2
                        ' decimals.
                        end1 = .SendTicketPayment("ajuste redondeo", ArmarStringImporte(dblRedondeo, clsFis.cantDecimales), IIf(impT > impPago, "R", "D"))
                        If Not end1 Then Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                    End With

                Else
                    Dim end1 As Boolean
                    With EPSONTICKET
                        end1 = .SendInvoicePayment("ajuste redondeo", ArmarStringImporte(dblRedondeo, clsFis.cantDecimales), IIf(impT > impPago, "R", "D"))
                        If Not end1 Then Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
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
        Dim _totFacturaOrig = Math.Round(Fc.vTotalPagos, clsFis.cantDecimales,
                                         MidpointRounding.AwayFromZero)
        Dim _totImprimirRedondeado As Decimal = AjusteRedondeo

        For Each Item In clsFis.lstLineasFactura
            _totImprimirRedondeado += Math.Round(Math.Round(Item.cantidad, clsFis.cantDecimalesCant,
                                                 MidpointRounding.AwayFromZero) *
                                      Math.Round(Item.v_PrecioBonificado, clsFis.cantDecimales,
                                                 MidpointRounding.AwayFromZero), clsFis.cantDecimales,
                                                 MidpointRounding.AwayFromZero)
        Next


        Dim tol_ajuste_contable = parametro.GetValor("TOLERANCIA AJUSTE CONTABLE", "0.02",
                                                     "Margen de tolerancia aceptada como diferencia en un asiento contable. Se registrará una ajuste por el valor.",
                                                     ClsEnumerados.Acceso.Administracion, "SISTEMA")

        ' For example, a total of 100.00 against 99.99 summed from lines is 0.01, sent as "R"
        ' because the invoice total is larger.
        Dim dblRedondeo As Decimal = Math.Round(Math.Abs(_totFacturaOrig - _totImprimirRedondeado), clsFis.cantDecimales)

        If dblRedondeo > 0 Then
            If IsNumeric(tol_ajuste_contable) AndAlso dblRedondeo <= CDbl(tol_ajuste_contable) Then

                If clsFis.getFactura.tipo = "T" Then
                    Dim end1 As Boolean
                    With EPSONTICKET
                        end1 = .SendTicketPayment("ajuste redondeo", ArmarStringImporte(dblRedondeo, clsFis.cantDecimales), IIf(_totFacturaOrig > _totImprimirRedondeado, "R", "D"))
                        If Not end1 Then Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                    End With
                Else
                    Dim end1 As Boolean
                    With EPSONTICKET
                        end1 = .SendInvoicePayment("ajuste redondeo", ArmarStringImporte(dblRedondeo, clsFis.cantDecimales), IIf(_totFacturaOrig > _totImprimirRedondeado, "R", "D"))
                        If Not end1 Then Throw New Exception("Error al imprimir la línea de Ajuste por Redondeo.")
                    End With
                End If
            Else
                Throw New Exception("Existe una diferencia mayor a la permitida por el parámetro: TOLERANCIA AJUSTE CONTABLE.")
            End If
        End If

    End Sub


End Class
