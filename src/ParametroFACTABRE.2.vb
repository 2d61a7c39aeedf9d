' Translates an invoice and its customer entity into a fixed set of short codes and text lines,
' held as the properties of ParametroFACTABRE. CargarDatosFactura overwrites those properties in
' place, in declaration order. It returns False as soon as a registered or exempt customer's CUIT
' fails validation. In that case the fields assigned before the check keep their new values and
' the rest keep their old ones. Most properties start as "-" until loaded.
Imports modEntities
Imports modFunciones
Public Class ParametroFACTABRE
   Property Var01TipoDeDocumentoFiscal As String = "-"
   Property Var02TipoSalidaImpresa As String
   Property Var03LetraDocmuentoFiscal As String = "-"
   Property Var04Copias As Short
   Property Var05TipoFormulario As String = "-"
   Property Var06TamanoCaracteres As String = "-"
   Property Var07IvaEmisor As String = "-"
   Property Var08IvaComprador As String = "-"
   Property Var09NombreComercial As String = "-"
   Property Var10NombreComercial As String = "-"
   Property Var11TipoDocumento As String = "-"
   Property Var12NroDocumento As String = "-"
   Property Var13LineaBienDeUso As String = "-"
   Property Var14Domicilio As String = "-"
   Property Var15Domicilio As String = "-"
   Property Var16Domicilio As String = "-"
   Property Var17LineTexto As String = "-"
   Property Var18LineTexto As String = "-"
   Property Var19FormatoAlmacenarDatos As String = "" 'C=caracter, N=numero  pasar a PO='P' o PD='D' y luego para controlador V='V'
   Public Function CargarDatosFactura(F As factura) As Boolean
      ' An invoice type other than VENTA or NOTA DE CREDITO leaves Var01 unchanged, which is "-"
      ' on a fresh instance.
      If F.tipo_factura = "VENTA" Then
         Var01TipoDeDocumentoFiscal = "T"
      Else
         If F.tipo_factura = "NOTA DE CREDITO" Then
            Var01TipoDeDocumentoFiscal = "M"
         End If
      End If
      Var02TipoSalidaImpresa = "C"
      ' Any letter other than A, C or T, including an empty one, falls to "B".
      Select Case F.tipo
         Case "A"
            Var03LetraDocmuentoFiscal = "A"
         Case "C"
            Var03LetraDocmuentoFiscal = "C"
         Case "T"
            Var03LetraDocmuentoFiscal = "T"
         Case Else
            Var03LetraDocmuentoFiscal = "B"
      End Select
      Var04Copias = 2
      Var05TipoFormulario = "P"
      Var06TamanoCaracteres = "10"
      Var07IvaEmisor = "I"
      ' For RESPONSABLE INSCRIPTO and EXENTO the document number is the CUIT with dots and dashes
      ' stripped, so "20-12.345.678-9" becomes "20123456789". An invalid CUIT returns False with
      ' Var08 and Var11 already overwritten.
      Select Case F.Entidad.iva
         Case "RESPONSABLE INSCRIPTO"
            Var08IvaComprador = "I"
            Var11TipoDocumento = "C"
            If FuncUtiles.CuitValido(F.Entidad.cuil) Then
               Var12NroDocumento = F.Entidad.cuil.Replace(".", "")
               Var12NroDocumento = Var12NroDocumento.Replace("-", "")
            Else
               Return False
            End If
         Case "EXENTO"
            Var08IvaComprador = "E"
            Var11TipoDocumento = "C"
            If FuncUtiles.CuitValido(F.Entidad.cuil) Then
               Var12NroDocumento = F.Entidad.cuil.Replace(".", "")
               Var12NroDocumento = Var12NroDocumento.Replace("-", "")
            Else
               Return False
            End If
         ' Monotributista and every other category copy nro_documento as stored, with no
         ' validation.
         Case "MONOTRIBUTISTA"
            Var08IvaComprador = "M"
            Var11TipoDocumento = "D"
            Var12NroDocumento = F.Entidad.nro_documento
         Case Else
            Var08IvaComprador = "F"
            Var11TipoDocumento = "D"
            Var12NroDocumento = F.Entidad.nro_documento
      End Select
      'se debe separar el nombre en 2 lineas
      'la primera linea de 40 caracteres y la segunda tambien de 40
      If F.Entidad.AyN.Trim.Length > 40 Then
         Var09NombreComercial = F.Entidad.AyN.Trim.Substring(0, 40)
         If F.Entidad.AyN.Trim.Length > 80 Then
            Var10NombreComercial = F.Entidad.AyN.Trim.Substring(40, 40)
         Else
            Var10NombreComercial = F.Entidad.AyN.Trim.Substring(40, F.Entidad.AyN.Trim.Length - 40)
         End If
      Else
         Var09NombreComercial = F.Entidad.AyN.Trim
         Var10NombreComercial = "-"
      End If
      Var13LineaBienDeUso = "N"
      'se debe separar el domicilio del cliente en 2 lineas de 40 caracteres acada una
      If F.Entidad.domicilio.Trim.Length > 40 Then
         Var14Domicilio = F.Entidad.domicilio.Substring(0, 40)
      Else
         Var14Domicilio = IIf(F.Entidad.domicilio.Length = 0, "-", F.Entidad.domicilio)
      End If
      ' The second and third address fields carry the locality and province names.
      Var15Domicilio = F.Entidad.Localidad.nombre
      Var16Domicilio = F.Entidad.Localidad.Provincia.nombre
      If F.tipo_factura = "NOTA DE CREDITO" AndAlso F.lst_FacturaLinea.Exists(Function(x) x.CredDeb.factura_linea_id > 0) Then
         ' The original invoice comes from the first line whose CredDeb points to an invoice
         ' line, which is one with an id above 0. Without one, Var17 is "-".
         Dim linea = F.lst_FacturaLinea.Find(Function(x) x.CredDeb.factura_linea_id > 0)
         Dim FacturaOriginal = linea.CredDeb.Factura_linea.Factura
         Var17LineTexto = FacturaOriginal.v_PrefijoTipoNro
      Else
         Var17LineTexto = "-"
      End If
      Var18LineTexto = "-"
      Var19FormatoAlmacenarDatos = "C"
      ' True means every field was assigned from this invoice.
      Return True
   End Function
End Class
