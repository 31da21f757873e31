Imports Npgsql

Public Class producto : Inherits ClsTabla
    Public Property cod_bar As String
    Public Property descripcion As String
    Public Property rubro_id As Integer
    Public Property marca_id As Integer
    Public Property proveedor_id As Integer
    Public Property cod_proveedor As String
    Public Property precio_vta As Decimal

    Private _lst_Foto As List(Of foto)
    Public Property lst_Foto As List(Of foto)
        Get
            ' Perezoso receives the backing field and a loader. DeDueno returns an empty list
            ' without querying while id is 0, so a product not yet saved shows no photos.
            Return Perezoso(_lst_Foto, Function() foto.DeDueno("producto_id", id))
        End Get
        Set(value As List(Of foto))
            ' Lets a caller attach a photo list it has already built, instead of the one the
            ' loader would read.
            _lst_Foto = value
        End Set
    End Property

    ''' <summary>
    ''' Returns precio_vta unchanged.
    ''' </summary>
    Public ReadOnly Property vPrecioVta As Decimal
        Get
            Return precio_vta
        End Get
    End Property

    ''' <summary>
    ''' Honours descripcion (part), codigo (own code, exact), codigoProveedor (supplier code, exact),
    ''' rubros (ids separated by commas), marca_id and, with porProveedor, proveedor_id.
    ''' </summary>
    Public Shared Function FillListByFilter(conn As NpgsqlConnection, descripcion As String, codigo As String, codigoProveedor As String, opc4 As Integer, opc5 As String, opc6 As Object,
                                            rubros As String, opc8 As Integer, marca_id As Integer, opc10 As Boolean, proveedor_id As Integer, porCodigo As Boolean, porProveedor As Boolean,
                                            lstPropiedades As List(Of propiedad_valor), opc15 As Date, opc16 As Boolean, opc17 As Object, opc18 As Date, opc19 As String, opc20 As Integer,
                                            opc21 As String, opc22 As Boolean, opc23 As Object, opc24 As Object, opc25 As Integer) As List(Of producto)
        ' The list starts with "true" so the joined text is always a valid condition. With no
        ' filter it reads "true ORDER BY cod_bar, id" and every product is listed; each filter
        ' given adds one more AND term.
        Dim w As New List(Of String) From {"true"}
        ' Values are keyed by placeholder name without the @. Only fixed SQL fragments go into w,
        ' and every value the caller supplies goes through p.
        Dim p As New Dictionary(Of String, Object)
        ' The trimmed text is wrapped in % so ILIKE finds it anywhere, ignoring case: "  tor "
        ' becomes "%tor%".
        If Not String.IsNullOrWhiteSpace(descripcion) Then w.Add("descripcion ILIKE @desc") : p("desc") = "%" & descripcion.Trim & "%"
        ' Both sides go through upper(), so the code must match whole but case is ignored. Trim
        ' drops surrounding spaces from the search text only.
        If Not String.IsNullOrWhiteSpace(codigo) Then w.Add("upper(cod_bar)=upper(@cod)") : p("cod") = codigo.Trim
        If Not String.IsNullOrWhiteSpace(codigoProveedor) Then w.Add("upper(cod_proveedor)=upper(@codp)") : p("codp") = codigoProveedor.Trim
        ' The comma list becomes an Integer array for ANY: "3,7" gives {3,7} and matches category
        ' 3 or 7. An empty entry such as "3,,7", or a non-number, makes CInt throw before any
        ' query runs. Descendant categories are not added here.
        If Not String.IsNullOrWhiteSpace(rubros) Then w.Add("rubro_id = ANY(@rubros)") : p("rubros") = rubros.Split(","c).Select(Function(x) CInt(x)).ToArray
        ' A marca_id of 0 or below means no brand filter.
        If marca_id > 0 Then w.Add("marca_id=@marca") : p("marca") = marca_id
        ' A proveedor_id alone filters nothing; porProveedor must also be True.
        If porProveedor AndAlso proveedor_id > 0 Then w.Add("proveedor_id=@prov") : p("prov") = proveedor_id
        ' id follows cod_bar in the ORDER BY so products sharing a code still come back in a fixed
        ' order.
        Return Lista(Of producto)(conn, String.Join(" AND ", w) & " ORDER BY cod_bar, id", p)
    End Function
End Class

Public Class rubro : Inherits ClsTabla
    Public Property cod_bar As String
    Public Property descripcion As String
    Public Property rubro_padre_id As Integer

    Private _lstFoto As List(Of foto)
    Public Property lstFoto As List(Of foto)
        Get
            ' Same lazy photo loading as producto, keyed on rubro_id.
            Return Perezoso(_lstFoto, Function() foto.DeDueno("rubro_id", id))
        End Get
        Set(value As List(Of foto))
            _lstFoto = value
        End Set
    End Property

    ''' <summary>Every descendant category, from ClsEnumerados.lst_Rubro.</summary>
    Public ReadOnly Property v_lst_Hijos As List(Of rubro)
        Get
            ' Searches the category list held by ClsEnumerados, not the database. r.id <> id stops
            ' a category that names itself as its parent from recursing into itself.
            Dim hijos = ClsEnumerados.Instancia.lst_Rubro.FindAll(Function(r) r.rubro_padre_id = id AndAlso r.id <> id)
            ' Direct children come first, then each child's descendants: for A with children B and
            ' C, where B has child D, the result is B, C, D. Each level recurses into the next, so
            ' the parent links must form a tree.
            Return hijos.Concat(hijos.SelectMany(Function(h) h.v_lst_Hijos)).ToList
        End Get
    End Property

    Public Shared Function FillListByRubro(codigo As String, conn As NpgsqlConnection) As List(Of rubro)
        ' Case is ignored in the code comparison. codigo must not be Nothing, since Trim is called
        ' on it. More than one category may share a code, so a list ordered by id is returned.
        Return Lista(Of rubro)(conn, "upper(cod_bar)=upper(@cod) ORDER BY id", "cod", codigo.Trim)
    End Function
End Class

Public Class proveedor : Inherits ClsTabla
    Public Property razon_social As String
End Class

Public Class entidad : Inherits ClsTabla
    Public Property apellido As String
    Public Property nombre As String
    Public Property nro_documento As String

    Private _lstFoto As List(Of foto)
    Public Property lstFoto As List(Of foto)
        Get
            ' Photos of the person, loaded the same way as for producto, keyed on entidad_id.
            Return Perezoso(_lstFoto, Function() foto.DeDueno("entidad_id", id))
        End Get
        Set(value As List(Of foto))
            _lstFoto = value
        End Set
    End Property

    Public ReadOnly Property AyN As String
        Get
            ' Trim removes the joining space when a part is empty: apellido "A" with nombre
            ' Nothing gives "A", not "A ".
            Return (apellido & " " & nombre).Trim
        End Get
    End Property

    Public ReadOnly Property ApeyNom As String
        Get
            ' Same text as AyN.
            Return AyN
        End Get
    End Property

    ''' <summary>Honours apellidoNombre (part of "apellido nombre") and nroDocumento (exact).</summary>
    Public Shared Function FillListByFilter(conn As NpgsqlConnection, apellidoNombre As String, codigo As String, nroDocumento As String, opc4 As String, tipo As String, incluirBajas As Boolean, opc7 As String) As List(Of entidad)
        ' Same "true" seed as producto.FillListByFilter, so with no filter every entidad is
        ' listed.
        Dim w As New List(Of String) From {"true"}
        Dim p As New Dictionary(Of String, Object)
        ' The match runs on apellido, a space and nombre joined in SQL, so the search must follow
        ' that order: "A B" finds apellido "A" with nombre "B", but "B A" does not. In PostgreSQL
        ' a NULL part makes the joined text NULL, and such a row never matches this filter.
        If Not String.IsNullOrWhiteSpace(apellidoNombre) Then w.Add("(apellido || ' ' || nombre) ILIKE @ayn") : p("ayn") = "%" & apellidoNombre.Trim & "%"
        ' A plain = comparison, so the document number must match exactly, case included. Only the
        ' search text is trimmed.
        If Not String.IsNullOrWhiteSpace(nroDocumento) Then w.Add("nro_documento=@doc") : p("doc") = nroDocumento.Trim
        Return Lista(Of entidad)(conn, String.Join(" AND ", w) & " ORDER BY apellido, nombre, id", p)
    End Function
End Class

Public Class tramite : Inherits ClsTabla
    Public Property numero As String
    Public Property descripcion As String

    Private _lstFoto As List(Of foto)
    Public Property lstFoto As List(Of foto)
        Get
            ' Photos of the procedure, keyed on tramite_id.
            Return Perezoso(_lstFoto, Function() foto.DeDueno("tramite_id", id))
        End Get
        Set(value As List(Of foto))
            _lstFoto = value
        End Set
    End Property
End Class

Public Class orden : Inherits ClsTabla
    Public Property nro_orden As Integer
    Public Property descripcion As String

    Private _lst_Foto As List(Of foto)
    Public Property lst_Foto As List(Of foto)
        Get
            ' Photos of the order, keyed on orden_id.
            Return Perezoso(_lst_Foto, Function() foto.DeDueno("orden_id", id))
        End Get
        Set(value As List(Of foto))
            _lst_Foto = value
        End Set
    End Property
End Class

Public Class modelo : Inherits ClsTabla
    Public Property marca As String
    Public Property modelo As String

    Public ReadOnly Property vMarcaModelo As String
        Get
            ' Trim drops the space when marca or modelo is empty.
            Return (marca & " " & modelo).Trim
        End Get
    End Property
End Class

Public Class salutacion : Inherits ClsTabla
    Public Property asunto As String
    Public Property Salutacion_categoria As String

    Private _lstFoto As List(Of foto)
    Public ReadOnly Property lstFoto As List(Of foto)
        Get
            ' Unlike the other owners, there is no setter, so the list always comes from the
            ' loader through Perezoso.
            Return Perezoso(_lstFoto, Function() foto.DeDueno("salutacion_id", id))
        End Get
    End Property
End Class

''' <summary>A greeting sent to one client (cliente_id is an entidad).</summary>
Public Class salutacion_linea : Inherits ClsTabla
    Public Property salutacion_id As Integer
    Public Property cliente_id As Integer

    Private _Salutacion As salutacion
    Public ReadOnly Property Salutacion As salutacion
        Get
            ' Cargado receives the backing field and salutacion_id.
            Return Cargado(_Salutacion, salutacion_id)
        End Get
    End Property

    Private _Cliente As entidad
    Public ReadOnly Property Cliente As entidad
        Get
            ' Cargado receives the backing field and cliente_id, which points to an entidad row.
            Return Cargado(_Cliente, cliente_id)
        End Get
    End Property

    ''' <summary>
    ''' The variables a template of this category may show (FuncUtiles.datoCadena: id = property of
    ''' the client, valor = its name), from the parameter VARIABLES SALUTACION + category.
    ''' </summary>
    Public Shared Function lstVariables(categoria As String) As List(Of modFunciones.FuncUtiles.datoCadena)
        ' The category is trimmed and upper-cased into the parameter name, so " carta " and
        ' "Carta" both read "VARIABLES SALUTACION CARTA". The first read for a category stores the
        ' default list shown here.
        Dim txt = parametro.GetValor("VARIABLES SALUTACION " & categoria.Trim.ToUpper, "AyN=NOMBRE Y APELLIDO|nombre=NOMBRE|apellido=APELLIDO|nro_documento=DOCUMENTO",
                                     "Variables de las plantillas de la categoría: propiedad=nombre, separadas por ""|"".", ClsEnumerados.Acceso.Administrador, "SALUTACIONES")
        ' Parses "prop=Name|prop2=Name2". Pieces without "=" are dropped and both sides are
        ' trimmed. Only the text between the first and second "=" is kept as the name, so "a=b=c"
        ' gives id "a" and valor "b".
        Return txt.Split("|"c).Where(Function(x) x.Contains("=")).Select(Function(x) New modFunciones.FuncUtiles.datoCadena(x.Split("="c)(0).Trim, x.Split("="c)(1).Trim)).ToList
    End Function

    Public ReadOnly Property lstVariablesCategoria As List(Of modFunciones.FuncUtiles.datoCadena)
        Get
            ' Needs Salutacion to return a loaded greeting; if its category is Nothing, Trim
            ' inside lstVariables throws.
            Return lstVariables(Salutacion.Salutacion_categoria)
        End Get
    End Property

    ''' <summary>The value of the client's property named by a variable's id.</summary>
    Public Function get_vPropiedad(propiedad As String) As String
        ' ValorPropiedad reads the client's property by name, so the ids produced by lstVariables
        ' (AyN, nombre, apellido...) must be property names of entidad.
        Return ValorPropiedad(Cliente, propiedad)
    End Function
End Class

Public Class propiedad_valor : Inherits ClsTabla
    Public Property propiedad As String
    Public Property valor As String
End Class

Public Class parametro : Inherits ClsTabla
    Public Property nombre As String
    Public Property valor As String
    Public Property descripcion As String
    Public Property acceso As Integer
    Public Property grupo As String

    ''' <summary>The parameter's value; a parameter not yet stored is stored with its default, which is returned.</summary>
    Public Shared Function GetValor(nombre As String, porDefecto As String, descripcion As String, acceso As ClsEnumerados.Acceso, grupo As String) As String
        ' The lambda builds the row to store when no row matches nombre=@n. The match is a plain =
        ' in SQL, so names that differ only in case are separate parameters.
        Return BuscarOCrear(Function() New parametro With {.nombre = nombre, .valor = porDefecto, .descripcion = descripcion, .acceso = acceso, .grupo = grupo}, "nombre=@n", "n", nombre).valor
    End Function
End Class

Public Class usuario_autorizado : Inherits ClsTabla
    Public Property usuario As String
    Public Property nombre As String
    Public Property descripcion As String
    Public Property acceso As Integer
    Public Property autorizado As Boolean

    ''' <summary>
    ''' Whether the user (the session's when Nothing) holds this authorization. A name not yet known
    ''' for the user is stored, not authorized, and refused.
    ''' </summary>
    Public Shared Function EstaAutorizado(nombre As String, descripcion As String, acceso As ClsEnumerados.Acceso, Optional usuario As String = Nothing) As Boolean
        ' Only Nothing is replaced by the session user; an empty string is kept as the user name.
        usuario = If(usuario, ClsVariablesSesion.Instancia.Usuario)
        ' The new row never sets autorizado, so it is False and the first check of an unknown name
        ' refuses. A blank descripcion is stored as "Creado dinamicamente". The user and the name
        ' together identify the row.
        Return BuscarOCrear(Function() New usuario_autorizado With {.usuario = usuario, .nombre = nombre, .acceso = acceso, .descripcion = If(String.IsNullOrWhiteSpace(descripcion), "Creado dinamicamente", descripcion)},
                            "usuario=@u AND nombre=@n", "u", usuario, "n", nombre).autorizado
    End Function
End Class

Public Class log_categoria : Inherits ClsTabla
    Public Property nombre As String
    ''' <summary>Titles and property names of the logged values, separated by "|".</summary>
    Public Property titulos As String
    Public Property propiedades As String

    Public ReadOnly Property vLstTitulosPropLog As List(Of String)
        Get
            ' titulos must not be Nothing, or Split throws. An empty text gives a list holding one
            ' empty string.
            Return titulos.Split("|"c).ToList
        End Get
    End Property

    Public ReadOnly Property vLstPropiedadesLog As List(Of String)
        Get
            ' Split the same way as the titles, so an empty text gives one empty item.
            Return propiedades.Split("|"c).ToList
        End Get
    End Property
End Class

Public Class log : Inherits ClsTabla
    Public Property categoria As String
    Public Property tabla As String
    Public Property detalle As String
    Public Property usuario As String
    Public Property fecha_hora As Date

    ''' <summary>
    ''' Leaves every field at its default.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(categoria As String, tabla As String, detalle As String)
        Me.categoria = categoria
        Me.tabla = tabla
        Me.detalle = detalle
        ' The user and the time are stamped when the object is constructed, not when it is saved.
        usuario = ClsVariablesSesion.Instancia.Usuario
        fecha_hora = ClsMain.FechaHora
    End Sub

    ''' <summary>The log category of this name, created with these titles and properties when missing.</summary>
    Public Shared Function GetCategoria(nombre As String, titulos As String, propiedades As String) As log_categoria
        ' The titles and properties given only describe the row to create; the lookup is by nombre
        ' alone.
        Return BuscarOCrear(Function() New log_categoria With {.nombre = nombre, .titulos = titulos, .propiedades = propiedades}, "nombre=@n", "n", nombre)
    End Function
End Class
