Imports System.IO

''' <summary>
''' A value that classifies photos and documents. tipo may carry a prefix ending in a dot
''' ("IMAGEN.CALIDAD"). Extra fields are defined in adicional under the vNombreAdic… prefixes.
''' </summary>
Public Class caracteristica : Inherits ClsTabla
    ''' <summary>
    ''' Keys kept in adicional for field X: "campo_X" holds its label, "orden_campo_X" its position,
    ''' "tipo_campo_X" its type and "enumerado_campo_X" its values. Only label keys start with
    ''' "campo_", so only they define which fields exist. Key lookup ignores case.
    ''' </summary>
    Public Const vNombreAdicCampo As String = "campo_"
    Public Const vNombreAdicOrdenCampo As String = "orden_campo_"
    Public Const vNombreAdicTipoCampo As String = "tipo_campo_"
    Public Const vNombreAdicEnumeradoCampo As String = "enumerado_campo_"
    Public Const vNombreAdicDetalle As String = "detalle"

    Public Property tipo As String
    Public Property descripcion As String
    Public Property cardinalidad As String
    Public Property orden As Integer
    Public Property color As String
    Public Property imagen As Byte()
    Public Property baja As Boolean
    Public Property recordatorio As Integer
    Public Property autorizacion As Boolean
    Public Property grupo As String
    Public Property caracteristica_relacionada_id As Integer
    Public Property esPrecargadaSistema As Boolean

    ''' <summary>
    ''' A new list is built on each read, so a caller may change the list it gets.
    ''' </summary>
    Public Shared ReadOnly Property vTiposDatosCamposAdic As List(Of String)
        Get
            Return New List(Of String) From {"NUMERO", "TEXTO", "TEXTO LARGO", "FECHA", "LOGICO", "ENUMERADO"}
        End Get
    End Property

    ''' <summary>
    ''' MemberwiseClone would share the original's parsed dictionary. Assigning adicional again
    ''' resets the clone's dictionary so it is rebuilt from the JSON, and setAdicional on the clone
    ''' leaves the original untouched. The imagen array is still shared.
    ''' </summary>
    Public Function Clone() As caracteristica
        Dim c = CType(MemberwiseClone(), caracteristica)
        c.adicional = adicional
        Return c
    End Function

#Region "Tipo y prefijo"
    ''' <summary>The prefix of a type with its dot ("IMAGEN." for "IMAGEN.CALIDAD"), or "".</summary>
    Public Shared Function getPrefijo(tipo As String) As String
        ' Nothing counts as "". Only the first dot counts: "IMAGEN.CALIDAD" gives i=6 and returns
        ' "IMAGEN.", "A.B.C" returns "A." and "TRAMITE" returns "".
        Dim i = If(tipo, "").IndexOf("."c)
        Return If(i < 0, "", tipo.Substring(0, i + 1))
    End Function

    Public ReadOnly Property vPrefijoTipo As String
        Get
            Return getPrefijo(tipo)
        End Get
    End Property

    Public ReadOnly Property vPrefijoOTipo As String
        Get
            ' "IMAGEN.CALIDAD" gives "IMAGEN.", while "TRAMITE" gives "TRAMITE".
            Return If(vPrefijoTipo = "", tipo, vPrefijoTipo)
        End Get
    End Property

    Public ReadOnly Property vTipoSinPrefijo As String
        Get
            ' "IMAGEN.CALIDAD" gives "CALIDAD". A type without a prefix is returned whole.
            Return tipo.Substring(vPrefijoTipo.Length)
        End Get
    End Property

    Public ReadOnly Property vTieneCaracteristicaRelacionada As Boolean
        Get
            Return caracteristica_relacionada_id > 0
        End Get
    End Property
#End Region

#Region "Campos adicionales"
    ''' <summary>Names of the extra fields, in their order.</summary>
    Public ReadOnly Property vLstCamposAdic As List(Of String)
        Get
            ' Suppose the keys are campo_alto, orden_campo_alto="2", campo_ancho and
            ' orden_campo_ancho="1". This gives ["ancho","alto"]. Field names keep the case they
            ' are stored with, and OrderBy keeps fields with equal order in dictionary order.
            Return ClavesAdicional().Where(Function(k) k.StartsWith(vNombreAdicCampo, StringComparison.OrdinalIgnoreCase)).Select(Function(k) k.Substring(vNombreAdicCampo.Length)).OrderBy(Function(c) vOrdenCampoAdic(c)).ToList
        End Get
    End Property

    Public Function vTextoCampoAdic(campo As String) As String
        Return getAdicional(vNombreAdicCampo & campo)
    End Function

    Public Function vOrdenCampoAdic(campo As String) As Integer
        Dim o As Integer
        ' A missing or non-numeric order counts as 0, so such fields sort first.
        Integer.TryParse(getAdicional(vNombreAdicOrdenCampo & campo), o)
        Return o
    End Function

    Public Function vTipoCampoAdic(campo As String) As String
        Return getAdicional(vNombreAdicTipoCampo & campo)
    End Function

    ''' <summary>The values of an ENUMERADO field (kept separated by "|"), as a new list.</summary>
    Public Function vEnumeradoCampoAdic(campo As String) As List(Of String)
        ' "  A | B ||C " gives ["A","B","C"]. A missing key reads as "" and gives an empty list.
        Return getAdicional(vNombreAdicEnumeradoCampo & campo).Split("|"c).Select(Function(x) x.Trim).Where(Function(x) x <> "").ToList
    End Function

    ''' <summary>How a field shows in the list of fields: "Text (TYPE: values)".</summary>
    Public Function vDetalleCampoAdic(campo As String) As String
        Dim valores = String.Join("|", vEnumeradoCampoAdic(campo))
        ' A NUMERO field labelled "Alto" shows as "Alto (NUMERO)". An ENUMERADO field "Color" with
        ' values A and B shows as "Color (ENUMERADO: A|B)".
        Return $"{vTextoCampoAdic(campo)} ({vTipoCampoAdic(campo)}{If(valores = "", "", ": " & valores)})"
    End Function

    Public Sub LimpiarCampoAdic(campo As String)
        ' Keys that are absent are simply skipped. Each removal serialises adicional again.
        For Each prefijo In {vNombreAdicCampo, vNombreAdicOrdenCampo, vNombreAdicTipoCampo, vNombreAdicEnumeradoCampo}
            QuitarAdicional(prefijo & campo)
        Next
    End Sub

    Public ReadOnly Property vDetalleAdic As String
        Get
            Return getAdicional(vNombreAdicDetalle)
        End Get
    End Property

    ''' <summary>
    ''' Copies of the photo's characteristics (rows not marked "D") carrying each extra value under
    ''' "v" + field, the way the entry panel reads them.
    ''' </summary>
    Public Shared Function CargarCamposAdicionalesEnCaracteristica(lst As List(Of foto_caracteristica)) As List(Of caracteristica)
        ' Rows marked "D" are skipped. Each characteristic is cloned because Caracteristica comes
        ' from the shared list in ClsEnumerados, and writing "v" keys into it would change that
        ' cached list. Each value is read from the row's own "campo_" key.
        Return lst.Where(Function(fc) fc.EstadoFila <> "D"c).Select(Function(fc)
                                                                        Dim c = fc.Caracteristica.Clone
                                                                        For Each campo In c.vLstCamposAdic
                                                                            c.setAdicional("v" & campo, fc.vValorCampoAdic(campo))
                                                                        Next
                                                                        Return c
                                                                    End Function).ToList
    End Function
#End Region

#Region "Grupos, color e imagen"
    ''' <summary>"0" (no group) and the groups in use, as FuncUtiles.datoCadena.</summary>
    Public ReadOnly Property vGrupos As List(Of modFunciones.FuncUtiles.datoCadena)
        Get
            ' Groups come from every cached characteristic, retired ones included, with blanks
            ' dropped. Codes follow sorted position: groups "B" and "A" give ("0","(Sin grupo)"),
            ' ("1","A"), ("2","B"). Adding a group can therefore shift existing codes.
            Dim grupos = ClsEnumerados.Instancia.lstCaracteristica.Select(Function(c) c.grupo).Where(Function(g) Not String.IsNullOrWhiteSpace(g)).Distinct.OrderBy(Function(g) g).ToList
            Dim lst As New List(Of modFunciones.FuncUtiles.datoCadena) From {New modFunciones.FuncUtiles.datoCadena("0", "(Sin grupo)")}
            lst.AddRange(grupos.Select(Function(g, i) New modFunciones.FuncUtiles.datoCadena(CStr(i + 1), g)))
            Return lst
        End Get
    End Property

    ''' <summary>A swatch of the colour (kept as Color.ToString wrote it), or Nothing.</summary>
    Public ReadOnly Property vSoloColor As Image
        Get
            If String.IsNullOrWhiteSpace(color) Then Return Nothing
            Dim n = Text.RegularExpressions.Regex.Matches(color, "\d+")
            ' "Color [A=255, R=10, G=20, B=30]" has four numbers and gives FromArgb(255,10,20,30).
            ' "Color [Red]" has none and goes to FromName("Red"), as does any other count of
            ' numbers.
            Dim c = If(n.Count = 4, Drawing.Color.FromArgb(CInt(n(0).Value), CInt(n(1).Value), CInt(n(2).Value), CInt(n(3).Value)), Drawing.Color.FromName(color.Replace("Color [", "").TrimEnd("]"c)))
            ' A new 16×16 bitmap is made on each read, so the caller owns it.
            Dim bmp As New Bitmap(16, 16)
            Using g = Graphics.FromImage(bmp)
                g.Clear(c)
            End Using
            Return bmp
        End Get
    End Property

    Public ReadOnly Property vSoloImagen As Image
        Get
            ' A new stream and image are made on each read. The stream stays open because
            ' Image.FromStream needs it for the image's whole life.
            Return If(imagen Is Nothing, Nothing, Image.FromStream(New MemoryStream(imagen)))
        End Get
    End Property
#End Region

End Class

''' <summary>A characteristic given to a photo, with the values of its extra fields.</summary>
Public Class foto_caracteristica : Inherits ClsTabla
    ''' <summary>
    ''' The same "campo_" prefix is used here, but the key holds the field's value, whereas in
    ''' caracteristica it holds the label.
    ''' </summary>
    Public Const vNombreAdicCampo As String = caracteristica.vNombreAdicCampo

    Public Property foto_id As Integer
    Public Property caracteristica_id As Integer

    Private _Foto As foto
    Public Property Foto As foto
        Get
            Return Cargado(_Foto, foto_id)
        End Get
        Set(value As foto)
            _Foto = value
        End Set
    End Property

    Private _Caracteristica As caracteristica
    Public ReadOnly Property Caracteristica As caracteristica
        Get
            ' The cached object is looked up again only when the id changed. If Find gets Nothing
            ' because the id is not in the cached list, Cargado reads the row by id, or makes an
            ' empty one when the id is 0.
            If _Caracteristica Is Nothing OrElse _Caracteristica.id <> caracteristica_id Then
                _Caracteristica = ClsEnumerados.Instancia.lstCaracteristica.Find(Function(x) x.id = caracteristica_id)
            End If
            Return Cargado(_Caracteristica, caracteristica_id)
        End Get
    End Property

    Public ReadOnly Property vTipoDescripcion As String
        Get
            ' Type "IMAGEN.CALIDAD" with description "Alta" gives "CALIDAD: Alta".
            Return Caracteristica.vTipoSinPrefijo & ": " & Caracteristica.descripcion
        End Get
    End Property

    Public Function vValorCampoAdic(campo As String) As String
        Return getAdicional(vNombreAdicCampo & campo)
    End Function

    ''' <summary>The characteristic's extra fields that have a value here.</summary>
    Public ReadOnly Property vLstCamposAdic As List(Of String)
        Get
            ' The characteristic's field order is kept, and fields whose value here is blank are
            ' left out.
            Return Caracteristica.vLstCamposAdic.FindAll(Function(c) Not String.IsNullOrWhiteSpace(vValorCampoAdic(c)))
        End Get
    End Property

    Public Function vDetalleCampoAdic(campo As String) As String
        ' Label "Alto" with value "20" gives "Alto: 20".
        Return Caracteristica.vTextoCampoAdic(campo) & ": " & vValorCampoAdic(campo)
    End Function
End Class
