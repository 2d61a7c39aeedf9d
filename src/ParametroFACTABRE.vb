Imports modEntities
Imports modFunciones

Public Class ParametroFACTABRE

#Region "Variables Públicas"
    ''' <summary>
    ''' Var.01: (X) Tipo de documento fiscal    Cadena   1
    ''' </summary>
    ''' <remarks>“T” : Factura
    ''' “M” : Nota de Crédito
    ''' “X” : Documento No Fiscal
    ''' “D” : Cierre Diario Memoria Fiscal</remarks>
    Public Property Var01TipoDeDocumentoFiscal As String = "-"

    ''' <summary>
    ''' Var.02: (X) Tipo de Salida Impresa    Caracter        1   
    ''' </summary>
    ''' <remarks>"C" : Cerrado (Recomendado)        
    '''  "A" : Abierto</remarks>
    Public Property Var02TipoSalidaImpresa As String

    ''' <summary>
    ''' Var.03: Letra Documento Fiscal  Caracter    1   
    ''' </summary>
    ''' <remarks>A, B o C según el IVA del cliente</remarks>
    Public Property Var03LetraDocmuentoFiscal As String = "-"

    ''' <summary>
    ''' Var.04: (X) Cantidad de Copias (opcional)   Numérico        1   
    ''' </summary>
    ''' <remarks>producir una segunda copia, o bien no llevar ningún dato si no requiere copias.</remarks>
    Public Property Var04Copias As Short

    ''' <summary>
    ''' Var.05 (X) Tipo de Formulario   Caracter        1   
    ''' </summary>
    ''' <remarks>"P" : Rollo y “N”: Hoja suelta</remarks>
    Public Property Var05TipoFormulario As String = "-"

    ''' <summary>
    ''' Var.06 (X) Tamaño de Letra Caracter 2   
    ''' </summary>
    ''' <remarks>“10” : Letra Normal y “05”: Letra Condensada</remarks>
    Public Property Var06TamanoCaracteres As String = "-"

    ''' <summary>
    ''' Var.07 X) IVA del Definido para el Emisor del Documento Caracter    1   
    ''' </summary>
    ''' <remarks>“I” : Responsable Inscripto o “E”: Exento</remarks>
    Public Property Var07IvaEmisor As String = "-"

    ''' <summary>
    ''' Var.08 (X) Tipo de responsabilidad frente al IVA del Comprador Caracter 1   
    ''' </summary>
    ''' <remarks>inscripto (“I”), Exento (“E”), Monotributistas (“M”), Responsable no Inscripto (“F”),Consumidor Final (“C”), y Cliente del Exterior (“X”)</remarks>
    Public Property Var08IvaComprador As String = "-"

    ''' <summary>
    ''' Var.09 (X) Nombre del Comprador (1ra línea)    Texto   40  
    ''' </summary>
    Public Property Var09NombreComercial As String = "-"

    ''' <summary>
    ''' Var.10 (X) Nombre del Comprador (2da línea)    Texto   40  
    ''' </summary>
    Public Property Var10NombreComercial As String = "-"

    ''' <summary>
    ''' Var.11 (X) Tipo de documento del Comprador Caracter 1   
    ''' </summary>
    ''' <remarks>“C” : CUIT, “L” : Libreta Cívica o “D”: DNI</remarks>
    Public Property Var11TipoDocumento As String = "-"

    ''' <summary>
    ''' Var.12 (X) Nro. de Documento del Comprador  Texto 11
    ''' </summary>
    ''' <remarks> Los guiones dentro del número cuyo código tienen sentido interno del sistema Ejemplo: CUIT de 11 dígitos: ‘20123456781’</remarks>
    Public Property Var12NroDocumento As String = "-"

    ''' <summary>
    ''' Var.13 (X) Utilizado para aplicar los controles de CAI. 1
    ''' </summary>
    ''' <remarks>"S" si muestra la línea de Bienes de Uso. "N" no muestra la línea de Bienes de Uso.</remarks>
    Public Property Var13LineaBienDeUso As String = "-"

    ''' <summary>
    ''' Var.14 (X) Domicilio del Comprador (1ra línea)  Texto   40
    ''' </summary>
    ''' <remarks>Nota: Valor por defecto a utilizar: ‘-’ si no hay dato</remarks>
    Public Property Var14Domicilio As String = "-"

    ''' <summary>
    ''' Var.15 (X) Domicilio del Comprador (2da línea)  Texto   40
    ''' </summary>
    ''' <remarks>Valor por defecto a utilizar: ‘-’ si no hay dato</remarks>
    Public Property Var15Domicilio As String = "-"

    ''' <summary>
    ''' Var.16 (X) Domicilio del Comprador (3ra línea)  Texto   40
    ''' </summary>
    ''' <remarks>Valor por defecto a utilizar: ‘-’ si no hay dato</remarks>
    Public Property Var16Domicilio As String = "-"

    ''' <summary>
    ''' Var.17 (X) Línea opcional de texto  Texto   56 (Ver modelos conformados)
    ''' </summary>
    ''' <returns>Notas de crédito: Si es una devolución vincula el RTC a la factura que se le está anulando el valor. Para ello informar los primeros 4 dígitos del punto de venta de la factura original seguido de un guión (-) y luego el número de la factura original (incluir ceros y guiones
    ''' Ejemplo: ‘0024-00000101’ (X) Si la impresora fiscal lo permite se imprimirá esta información en la</returns>
    ''' <remarks> FACTA del Cliente como información adicional no obligatoria.
    ''' Las impresoras fiscales que no incluyen la información suministrada en la línea adicional de texto
    ''' </remarks>
    Public Property Var17LineTexto As String = "-"

    ''' <summary>
    ''' Var.18 (X) Línea de texto para almacenar    Texto   26
    ''' </summary>
    ''' <returns>(X) Totales Facturado y otro IVA: Para poder resolver si se debe o no imprimir la información suministrada se utiliza un carácter al principio del mismo.
    ''' Si el carácter es “*” entonces la información se imprime. El resto de caracteres que no sean “*” implica que no se imprima.
    ''' Ejemplo: “*Tot.IVA Fact 80:$5,36-Tot.Oth.IVA 21:$6,176” (X) Si la impresora fiscal lo permite se imprimirá esta información a continuación del pie de la FACTA del Cliente como información adicional no obligatoria.
    ''' Las impresoras fiscales que no incluyen la información suministrada en la línea adicional de almacenamiento utilizarán la impresora fiscal en el caso de Nota de Crédito sin el comprador ingresado, o estampándolo en el reverso del documento en el resto.
    ''' (X) Formato de datos almacenados propios de cada fabricante: Para resolver el agrupamiento e impresión o no de esta información se utiliza un carácter al principio del mismo.
    ''' Si el carácter es “C” entonces la información se imprime a continuación de los datos del comprador.
    ''' Si el carácter es “N” entonces la información se utilizará para ser mostrada en las Notas de Crédito
    ''' Los caracteres ‘C’ y ‘N’ nunca pueden imprimirse. El carácter “P” seguido del número de la línea a partir de la cual se imprimirán esos datos.
    ''' El resto de caracteres que no sean “C”, “N” ó “P” implica que no se imprima esa información. El valor de “P” debe ser un número uno o dos que indica cuál es la línea (2 ó 3) a partir de la cual se imprimirán los datos.
    ''' Ejemplos:
    ''' - “CSR” La información que contiene el campo se guardará a continuación de los datos del comprador y será impresa.
    ''' - “NLAVA” La información que contiene el campo se guardará y se utilizará en notas de crédito y no será impresa.
    ''' - “S” A partir de la segunda línea del domicilio del cliente se utilizará para imprimir los datos contenidos en este campo.
    ''' - “NP2” Los datos que contiene este campo se guardarán y serán utilizados para las notas de crédito y a partir de la línea 2, es decir, en el mismo lugar en que en las facturas se podría imprimir el dominio del automóvil.
    ''' Así el tique se imprimirá con un solo pie de tique, ahorrando el espacio que insumiría adicionarlo</returns>
    ''' <remarks>Para almacenar algún dato que utiliza el controlador fiscal para sus propias necesidades. (Ver modelos conformados)</remarks>
    Public Property Var18LineTexto As String = "-"

    ''' <summary>
    ''' Var.19 (X) Formato de datos almacenados propios de cada fabricante
    ''' </summary>
    ''' <remarks>Para resolver el agrupamiento e impresión o no de esta información se utiliza un carácter al principio del mismo.
    ''' Si el carácter es “C” entonces la información se imprime a continuación de los datos del comprador.
    ''' Si el carácter es “N” entonces la información se utilizará para ser mostrada en las Notas de Crédito
    '''(X) Totales Facturado y otro IVA: Para poder resolver si se debe o no imprimir la información suministrada se utiliza un carácter al principio del mismo.
    ''' Si el carácter es “*” entonces la información se imprime. El resto de caracteres que no sean “*” implica que no se imprima.
    ''' Ejemplo: “*Tot.IVA Fact 80:$5,36-Tot.Oth.IVA 21:$6,176” (X) Si la impresora fiscal lo permite se imprimirá esta información a continuación del pie de la FACTA del Cliente como información adicional no obligatoria.
    ''' Las impresoras fiscales que no incluyen la información suministrada en la línea adicional de almacenamiento utilizarán la impresora fiscal en el caso de Nota de Crédito sin el comprador ingresado, o estampándolo en el reverso del documento en el resto.
    ''' </remarks>
    Public Property Var19FormatoAlmacenarDatos As String = ""

#End Region

#Region "Metodos"
    ''' <summary>
    ''' Returns False only when a registered or exempt buyer fails the CUIT check; every other path
    ''' returns True. Fields set before that failure stay set on this instance, so a False result
    ''' leaves it half filled.
    ''' </summary>
    Public Function CargarDatosFactura(ByVal F As factura) As Boolean
        ' Any other tipo_factura leaves Var01 at its default "-".
        If F.tipo_factura = "VENTA" Then
            Me.Var01TipoDeDocumentoFiscal = "T"
        ElseIf F.tipo_factura = "NOTA DE CREDITO" Then
            Me.Var01TipoDeDocumentoFiscal = "M"
        End If
        ' Closed printed output, the value the field's own remarks recommend.
        Me.Var02TipoSalidaImpresa = "C"

        ' Only A, C and T pass through as they are; every other stored letter, including an empty
        ' one, becomes "B".
        Select Case F.tipo
            Case "A"
                Me.Var03LetraDocmuentoFiscal = "A"
            Case "C"
                Me.Var03LetraDocmuentoFiscal = "C"
            Case "T"
                Me.Var03LetraDocmuentoFiscal = "T"
            Case Else
                Me.Var03LetraDocmuentoFiscal = "B"
        End Select

        Me.Var04Copias = 2
        Me.Var05TipoFormulario = "P"
        Me.Var06TamanoCaracteres = "10"
        Me.Var07IvaEmisor = "I"

        ' The buyer's tax status picks the status code, the document type and where the number
        ' comes from. Only the two CUIT cases can make the method fail.
        Select Case F.Entidad.iva
            Case "RESPONSABLE INSCRIPTO"
                Me.Var08IvaComprador = "I"
                Me.Var11TipoDocumento = "C"
                ' The CUIT is checked before it is copied, so a bad one stops the load instead of
                ' reaching the printer.
                If FuncUtiles.CuitValido(F.Entidad.cuil) Then
                    ' Dots and dashes are stripped so only digits reach the printer, e.g.
                    ' "20-12345678-1" becomes "20123456781".
                    Me.Var12NroDocumento = F.Entidad.cuil.Replace(".", "")
                    Me.Var12NroDocumento = Me.Var12NroDocumento.Replace("-", "")
                Else
                    Return False
                End If

            Case "EXENTO"
                Me.Var08IvaComprador = "E"
                Me.Var11TipoDocumento = "C"
                If FuncUtiles.CuitValido(F.Entidad.cuil) Then
                    Me.Var12NroDocumento = F.Entidad.cuil.Replace(".", "")
                    Me.Var12NroDocumento = Me.Var12NroDocumento.Replace("-", "")
                Else
                    Return False
                End If

            ' The document number is copied as stored, with no check and no removal of dots or
            ' dashes.
            Case "MONOTRIBUTISTA"
                Me.Var08IvaComprador = "M"
                Me.Var11TipoDocumento = "D"
                Me.Var12NroDocumento = F.Entidad.nro_documento

            ' Any status not matched above, including an empty one, is sent as "F" with a DNI.
            Case Else
                Me.Var08IvaComprador = "F"
                Me.Var11TipoDocumento = "D"
                Me.Var12NroDocumento = F.Entidad.nro_documento
        End Select

        ' The name is split across two 40-character printer lines. For a 41 to 80 character name,
        ' the second line takes the rest of it. For a longer one it takes characters 40 to 79, so
        ' a 95-character name loses its last 15.
        If F.Entidad.AyN.Trim.Length > 40 Then
            Me.Var09NombreComercial = F.Entidad.AyN.Trim.Substring(0, 40)
            If F.Entidad.AyN.Trim.Length > 80 Then
                Me.Var10NombreComercial = F.Entidad.AyN.Trim.Substring(40, 40)
            Else
                Me.Var10NombreComercial = F.Entidad.AyN.Trim.Substring(40)
            End If
        Else
            ' Names of 40 characters or fewer fit on the first line, and the second gets the
            ' printer's empty value "-".
            Me.Var09NombreComercial = F.Entidad.AyN.Trim
            Me.Var10NombreComercial = "-"
        End If

        Me.Var13LineaBienDeUso = "N"

        If F.Entidad.domicilio.Trim.Length > 40 Then
            Me.Var14Domicilio = F.Entidad.domicilio.Substring(0, 40)
        Else
            ' An empty address is sent as "-", the default the printer fields call for when there
            ' is no data.
            Me.Var14Domicilio = IIf(F.Entidad.domicilio.Length = 0, "-", F.Entidad.domicilio)
        End If
        ' The second and third address lines take the locality and province names as they are,
        ' without the "-" fallback or length limit used for the first line.
        Me.Var15Domicilio = F.Entidad.Localidad.nombre
        Me.Var16Domicilio = F.Entidad.Localidad.Provincia.nombre


        ' On a credit note, the first line whose CredDeb points to a factura_linea id above zero
        ' decides which invoice is taken as the original. Without one, Var17 stays "-".
        If F.tipo_factura = "NOTA DE CREDITO" AndAlso F.lst_FacturaLinea.Exists(Function(x) x.CredDeb.factura_linea_id > 0) Then
            Dim CredDeb = F.lst_FacturaLinea.Find(Function(x) x.CredDeb.factura_linea_id > 0).CredDeb
            Dim FacturaOriginal = CredDeb.Factura_linea.Factura
            ' Var17 ties the credit note to the invoice it cancels, through that invoice's number.
            Me.Var17LineTexto = FacturaOriginal.v_PrefijoTipoNro
        Else
            Me.Var17LineTexto = "-"
        End If

        Me.Var18LineTexto = "-"
        ' By the rule in the field's remarks, a leading "C" asks for the stored data to be printed
        ' after the buyer's details.
        Me.Var19FormatoAlmacenarDatos = "C"

        Return True
    End Function


#End Region


End Class
