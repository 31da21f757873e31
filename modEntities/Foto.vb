Imports Npgsql

''' <summary>
''' A photo or document of one owner. The picture (foto: the image, or the icon of a document's
''' extension) is a column; the file itself is kept in the column archivo, written from
''' vArchivoAGuardar and read back on demand into fotoReal. NOMBRE, PATH and url_foto live in adicional.
''' </summary>
Public Class foto : Inherits ClsTabla
    ''' <summary>
    ''' These are compared with lower-cased Path.GetExtension results, so entries must stay lower
    ''' case and keep their dot.
    ''' </summary>
    Private Shared ReadOnly _extImagen As String() = {".jpg", ".jpeg", ".png", ".gif", ".tif", ".bmp", ".ico"}
    Private Shared ReadOnly _extArchivo As String() = {".pdf", ".doc", ".docx", ".xls", ".xlsx", ".ppt", ".pptx"}

    Public Property foto As Byte()
    Public Property hash As String
    Public Property alto As Integer
    Public Property ancho As Integer
    Public Property nro_orden As Integer
    Public Property observacion As String
    Public Property fecha_alta As Date
    Public Property fecha_baja As Date
    Public Property conciliado As Boolean
    Public Property json As String
    ''' <summary>
    ''' There is one id column per kind of owner. DeDueno filters on one of them, and CoincideObjeto
    ''' compares all seven.
    ''' </summary>
    Public Property producto_id As Integer
    Public Property rubro_id As Integer
    Public Property entidad_id As Integer
    Public Property orden_id As Integer
    Public Property tramite_id As Integer
    Public Property salutacion_id As Integer
    Public Property modelo_id As Integer

    ''' <summary>The bytes to write as the file on the next Insert/Update.</summary>
    Public Property vArchivoAGuardar As Byte()
    <NoPersistir> Public Property FotoDadaDeBaja As Boolean
    <NoPersistir> Public Property FotoReactivada As Boolean
    ''' <summary>The characteristic type whose value the grids show.</summary>
    Public Property vTipoCarAMostrar As String = ""

    ''' <summary>
    ''' The id the object was loaded with. It stays 0 for a photo built in code, so fotoReal never
    ''' queries for one. It keeps its value even if id changes afterwards.
    ''' </summary>
    Private _idOrigen As Integer
    Private _fotoReal As Byte()
    ''' <summary>The file; read on demand from the row this photo was loaded from.</summary>
    <NoPersistir> Public Property fotoReal As Byte()
        Get
            ' After a successful read the bytes are kept, so the query runs once. A result that is
            ' not a Byte() turns into Nothing through TryCast, which leaves the cache empty, so
            ' the next get queries again.
            If _fotoReal Is Nothing AndAlso _idOrigen > 0 Then _fotoReal = TryCast(Escalar(Nothing, "SELECT archivo FROM foto WHERE id=@id", "id", _idOrigen), Byte())
            Return _fotoReal
        End Get
        Set(value As Byte())
            _fotoReal = value
        End Set
    End Property

    Protected Overrides Sub Cargar(r As NpgsqlDataReader)
        MyBase.Cargar(r)
        ' Set after the base load has filled id, so fotoReal knows which row holds the file.
        _idOrigen = id
    End Sub

    ''' <summary>
    ''' With USA WEBSERVICE FOTOS at "1" the row keeps no bytes. Otherwise an insert writes the file
    ''' (vArchivoAGuardar, or the file of the row it was copied from) and an update only a new one.
    ''' </summary>
    Protected Overrides Function Valores(insertando As Boolean) As Dictionary(Of String, Object)
        Dim v = MyBase.Valores(insertando)
        ' The parameter is read on every save, and the first save stores it as "0". Only the exact
        ' text "1" counts as using the webservice.
        If "1" = parametro.GetValor("USA WEBSERVICE FOTOS", "0", "1=Las fotos se guardan en un webservice en vez de la BD. 0=Las fotos se guardan en la base de datos.", ClsEnumerados.Acceso.Administrador, "IMAGENES") Then
            ' Only the picture column is cleared here; archivo is not set in this branch.
            v("foto") = Nothing
        ElseIf insertando OrElse vArchivoAGuardar IsNot Nothing Then
            ' With no new bytes, fotoReal reads the file from the row _idOrigen points to, so a
            ' photo loaded and then inserted again carries that row's file.
            v("archivo") = If(vArchivoAGuardar, fotoReal)
        End If
        Return v
    End Function

#Region "Dueños y características"
    Private _Producto As producto
    Public Property Producto As producto
        Get
            ' Each owner getter goes through Cargado with its backing field and its id column. The
            ' setters let a caller attach an owner already in memory.
            Return Cargado(_Producto, producto_id)
        End Get
        Set(value As producto)
            _Producto = value
        End Set
    End Property

    Private _Rubro As rubro
    Public Property Rubro As rubro
        Get
            Return Cargado(_Rubro, rubro_id)
        End Get
        Set(value As rubro)
            _Rubro = value
        End Set
    End Property

    Private _Entidad As entidad
    Public Property Entidad As entidad
        Get
            Return Cargado(_Entidad, entidad_id)
        End Get
        Set(value As entidad)
            _Entidad = value
        End Set
    End Property

    Private _Orden As orden
    Public Property Orden As orden
        Get
            Return Cargado(_Orden, orden_id)
        End Get
        Set(value As orden)
            _Orden = value
        End Set
    End Property

    Private _Tramite As tramite
    Public Property Tramite As tramite
        Get
            Return Cargado(_Tramite, tramite_id)
        End Get
        Set(value As tramite)
            _Tramite = value
        End Set
    End Property

    Private _Salutacion As salutacion
    Public Property Salutacion As salutacion
        Get
            Return Cargado(_Salutacion, salutacion_id)
        End Get
        Set(value As salutacion)
            _Salutacion = value
        End Set
    End Property

    Private _Modelo As modelo
    Public ReadOnly Property Modelo As modelo
        Get
            ' Read-only, so the model is only ever obtained through Cargado from modelo_id.
            Return Cargado(_Modelo, modelo_id)
        End Get
    End Property

    Private _lstFotoCaracteristica As List(Of foto_caracteristica)
    ''' <summary>Set to Nothing, it is read again from the table.</summary>
    Public Property lstFotoCaracteristica As List(Of foto_caracteristica)
        Get
            ' A photo not yet saved (id 0) gets a new empty list without a query; a saved one gets
            ' its rows ordered by id.
            Return Perezoso(_lstFotoCaracteristica, Function() If(id = 0, New List(Of foto_caracteristica), Lista(Of foto_caracteristica)(Nothing, "foto_id=@id ORDER BY id", "id", id)))
        End Get
        Set(value As List(Of foto_caracteristica))
            _lstFotoCaracteristica = value
        End Set
    End Property

    ''' <summary>Same owner as the other photo.</summary>
    Public Function CoincideObjeto(f As foto) As Boolean
        ' All seven owner ids must be equal, so two photos with no owner at all (every id 0) also
        ' match.
        Return producto_id = f.producto_id AndAlso rubro_id = f.rubro_id AndAlso entidad_id = f.entidad_id AndAlso orden_id = f.orden_id AndAlso
               tramite_id = f.tramite_id AndAlso salutacion_id = f.salutacion_id AndAlso modelo_id = f.modelo_id
    End Function
#End Region

#Region "Consultas"
    Friend Shared Function DeDueno(columna As String, id As Integer) As List(Of foto)
        ' The column name is joined into the SQL text, and the callers pass fixed names such as
        ' "producto_id". Photos come back in nro_orden order, with id breaking ties.
        Return If(id = 0, New List(Of foto), Lista(Of foto)(Nothing, columna & "=@id ORDER BY nro_orden, id", "id", id))
    End Function

    ''' <summary>Loads this object with the photo of that id (nothing when there is none).</summary>
    Public Sub FillByfoto(idFoto As Integer, conn As NpgsqlConnection)
        ' An idFoto of 0 or below leaves the object untouched.
        If idFoto > 0 Then LeerPorId(conn, idFoto)
    End Sub

    Public Shared Function FillListByHash(conn As NpgsqlConnection, hash As String) As List(Of foto)
        ' Exact comparison on hash; several rows may share it, ordered by id.
        Return Lista(Of foto)(conn, "hash=@h ORDER BY id", "h", hash)
    End Function

    Public Shared Function FillListByProductoIds(prodIds As List(Of Integer), conn As NpgsqlConnection, fechaAltaDesde As Date) As List(Of foto)
        ' No size, operator or characteristic filter is given, and Date.MinValue as the end date,
        ' so only the product ids and the start date apply.
        Return FillListByFilter(conn, prodIds, 0, "", 0, "", Nothing, fechaAltaDesde, Date.MinValue)
    End Function

    ''' <summary>
    ''' Photos of the products with every characteristic of lstCar, width and height compared with the
    ''' operator given (=, &lt;, &gt;, &lt;=, &gt;=, &lt;&gt;) when above 0, loaded between the dates given.
    ''' </summary>
    Public Shared Function FillListByFilter(conn As NpgsqlConnection, prodIds As List(Of Integer), ancho As Integer, anchoOperador As String, alto As Integer, altoOperador As String,
                                            lstCar As List(Of Integer), fecha_alta_desde As Date, fecha_alta_hasta As Date) As List(Of foto)
        ' Only these six texts may be joined into the SQL. Any other operator, such as "" or
        ' "like", drops that size filter instead of failing.
        Dim ops = {"=", "<", ">", "<=", ">=", "<>"}
        ' The product filter is always present. An empty prodIds gives ANY over an empty array,
        ' which matches no row; prodIds Nothing makes ToArray throw.
        Dim w As New List(Of String) From {"producto_id = ANY(@prods)"}
        Dim p As New Dictionary(Of String, Object) From {{"prods", prodIds.ToArray}}
        If ancho > 0 AndAlso ops.Contains(anchoOperador) Then w.Add("ancho " & anchoOperador & " @ancho") : p("ancho") = ancho
        If alto > 0 AndAlso ops.Contains(altoOperador) Then w.Add("alto " & altoOperador & " @alto") : p("alto") = alto
        If lstCar IsNot Nothing AndAlso lstCar.Count > 0 Then
            ' Counts how many of the requested characteristics the photo has and requires all of
            ' them. Asked {4,9}, a photo with 4 and 9 gives 2 = 2 and passes; one with only 4
            ' gives 1 and is left out.
            w.Add("(SELECT count(DISTINCT caracteristica_id) FROM foto_caracteristica fc WHERE fc.foto_id = foto.id AND fc.caracteristica_id = ANY(@cars)) = @ncars")
            ' Duplicates are removed from both the array and the count, so {4,4,9} still expects
            ' 2. CLng is used because count() returns bigint in PostgreSQL.
            p("cars") = lstCar.Distinct.ToArray : p("ncars") = CLng(lstCar.Distinct.Count)
        End If
        ' Date.MinValue means no lower bound. The time part is dropped so the range starts at
        ' midnight.
        If fecha_alta_desde > Date.MinValue Then w.Add("fecha_alta >= @desde") : p("desde") = fecha_alta_desde.Date
        ' The end bound is midnight of the following day and exclusive, so the whole end day
        ' counts: an end day D gives fecha_alta < D+1 at 00:00.
        If fecha_alta_hasta > Date.MinValue Then w.Add("fecha_alta < @hasta") : p("hasta") = fecha_alta_hasta.Date.AddDays(1)
        Return Lista(Of foto)(conn, String.Join(" AND ", w) & " ORDER BY producto_id, nro_orden, id", p)
    End Function
#End Region

#Region "Archivo"
    Public Shared Function vExtensiones(permiteImagen As Boolean, permiteArchivo As Boolean) As List(Of String)
        ' Image extensions come first, then documents. With both flags False the list is empty and
        ' vExtensionValida refuses every file.
        Return If(permiteImagen, _extImagen, {}).Concat(If(permiteArchivo, _extArchivo, {})).ToList
    End Function

    Public Shared Function vExtensionesStr(permiteImagen As Boolean, permiteArchivo As Boolean) As String
        Return String.Join(", ", vExtensiones(permiteImagen, permiteArchivo))
    End Function

    Public Shared Function vExtensionValida(fileName As String, permiteImagen As Boolean, permiteArchivo As Boolean) As Boolean
        ' GetExtension keeps the dot, and ToLower lets "A.PDF" match ".pdf". A name without an
        ' extension gives "" and never matches.
        Return vExtensiones(permiteImagen, permiteArchivo).Contains(IO.Path.GetExtension(fileName).ToLower)
    End Function

    Public Shared Function vEsImagen(fileName As String) As Boolean
        Return _extImagen.Contains(IO.Path.GetExtension(fileName).ToLower)
    End Function

    Public Function vEsImagen() As Boolean
        ' Judged by the file name stored as NOMBRE, not by the bytes.
        Return vEsImagen(vAdicNombreArchivo)
    End Function

    ''' <summary>A 64 x 64 icon with the file's extension.</summary>
    Public Shared Function vIconoArchivo(fileName As String) As Image
        ' The returned bitmap belongs to the caller; only the Graphics and the Font are disposed
        ' here.
        Dim bmp As New Bitmap(64, 64)
        Using g = Graphics.FromImage(bmp), f As New Font(FontFamily.GenericSansSerif, 11, FontStyle.Bold)
            g.Clear(Color.White)
            ' A 63 by 63 rectangle drawn from 0 covers pixels 0 to 63, the exact edge of the 64 px
            ' image.
            g.DrawRectangle(Pens.Gray, 0, 0, 63, 63)
            ' The extension is shown without its dot, upper case and centred both ways:
            ' "informe.docx" shows DOCX.
            g.DrawString(IO.Path.GetExtension(fileName).TrimStart("."c).ToUpper, f, Brushes.DarkRed, New RectangleF(0, 0, 64, 64), New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
        End Using
        Return bmp
    End Function

    Public ReadOnly Property vAdicNombreArchivo As String
        Get
            Return getAdicional("NOMBRE")
        End Get
    End Property

    ''' <summary>The extension of NOMBRE, lower case and without its dot ("pdf").</summary>
    Public ReadOnly Property vAdicExtensionArchivo As String
        Get
            ' "informe.PDF" gives "pdf"; a name without an extension gives "".
            Return IO.Path.GetExtension(vAdicNombreArchivo).TrimStart("."c).ToLower
        End Get
    End Property
#End Region

#Region "Textos"
    Public ReadOnly Property vBaja As Boolean
        Get
            ' A photo counts as withdrawn as soon as fecha_baja differs from the default Date that
            ' dbCOLUMNS reports.
            Return fecha_baja <> CDate(dbCOLUMNS.getDefaultValue(GetType(Date)))
        End Get
    End Property

    Public ReadOnly Property vFechaAlta As Date?
        Get
            ' Date.MinValue is turned into Nothing, so a photo with no date shows an empty cell
            ' instead of the minimum date.
            Return If(fecha_alta = Date.MinValue, CType(Nothing, Date?), fecha_alta)
        End Get
    End Property

    Public ReadOnly Property vDescripcionProducto As String
        Get
            ' The product is loaded through Producto only when producto_id is set.
            Return If(producto_id = 0, "", (Producto.cod_bar & " " & Producto.descripcion).Trim)
        End Get
    End Property

    Private ReadOnly Property CaracteristicasVigentes As List(Of foto_caracteristica)
        Get
            ' Rows whose EstadoFila is "D" are left out of every text built below.
            Return lstFotoCaracteristica.FindAll(Function(fc) fc.EstadoFila <> "D"c)
        End Get
    End Property

    ''' <summary>"Type: value (field: value)" of each characteristic, for the audit log.</summary>
    Public ReadOnly Property vCaracteristicasLog As String
        Get
            ' A characteristic without extra fields gets no parentheses, and items are separated
            ' by ", ".
            Return String.Join(", ", CaracteristicasVigentes.Select(Function(fc) fc.vTipoDescripcion & If(fc.vLstCamposAdic.Count = 0, "", " (" & String.Join(", ", fc.vLstCamposAdic.Select(Function(c) fc.vDetalleCampoAdic(c))) & ")")))
        End Get
    End Property

    Private ReadOnly Property CaracteristicaAMostrar As foto_caracteristica
        Get
            ' Types are compared trimmed and upper-cased. The first match wins, and Nothing comes
            ' back when none matches.
            Return CaracteristicasVigentes.Find(Function(fc) fc.Caracteristica.tipo.Trim.ToUpper = vTipoCarAMostrar.Trim.ToUpper)
        End Get
    End Property

    Public ReadOnly Property vCaracteristicaAMostrar As String
        Get
            ' ?. gives Nothing when no characteristic matches, and If turns that into "".
            Return If(CaracteristicaAMostrar?.Caracteristica.descripcion, "")
        End Get
    End Property

    Public ReadOnly Property vCaracteristicaAMostrarOrden As Integer
        Get
            ' Gives 0 when no characteristic of that type is present.
            Return If(CaracteristicaAMostrar?.Caracteristica.orden, 0)
        End Get
    End Property

    ''' <summary>The extra values of the characteristics of vTipoCarAMostrar (of all, when it is empty).</summary>
    Public ReadOnly Property vCamposAdicionales As String
        Get
            ' Only the exact empty string selects every characteristic. A vTipoCarAMostrar of "  "
            ' instead matches types that are blank after Trim.
            Return String.Join(" | ", CaracteristicasVigentes.Where(Function(fc) vTipoCarAMostrar = "" OrElse fc.Caracteristica.tipo.Trim.ToUpper = vTipoCarAMostrar.Trim.ToUpper).SelectMany(Function(fc) fc.vLstCamposAdic.Select(Function(c) fc.vDetalleCampoAdic(c))))
        End Get
    End Property

    Public ReadOnly Property dniNomYApeEntidad As String
        Get
            ' The entidad is loaded only when entidad_id is set; the text reads "documento -
            ' apellido nombre".
            Return If(entidad_id = 0, "", Entidad.nro_documento & " - " & Entidad.AyN)
        End Get
    End Property
#End Region

End Class
