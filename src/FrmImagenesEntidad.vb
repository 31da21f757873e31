''' <summary>
''' Shows and imports the photos of one entidad, keeping only photos that carry a characteristic of
''' type tipoCar and, when visualizacion is set, only those whose conciliado flag matches it.
''' CargarImagenes filters Cls.Entidad.lstFoto through getFotosEntidad, passes the result to the
''' base form's MostrarImagenes and fills the header. An import rebuilds Cls.lstFotosTodas with the
''' same filter and redraws. DatosActualizados events from the base form are raised again carrying
''' the entity instead of a product list.
''' </summary>
Public Class FrmImagenesEntidad
    Inherits FrmImagenes

    Public tipoCar As String = "DOCUMENTO ENTIDAD"
    Dim _visualizacion As String
    Public Property visualizacion() As String
        Get
            Return _visualizacion
        End Get
        Set(ByVal Value As String)
            _visualizacion = Value
        End Set
    End Property

    Public Sub New(Ent As modEntities.entidad, alFrente As Boolean, permitirOperar As Boolean, tipoCar As String, persistir As Boolean, Optional ByVal conciliado As Boolean = False)
        MyBase.New(alFrente, permitirOperar, tipoCar, persistir, True, True, False, conciliado)


        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Cls.Entidad = Ent
        Me.tipoCar = tipoCar


    End Sub

    Public Event DatosActualizados(ByVal Entidad As modEntities.entidad, ByVal motivo As String)


    ''' <summary>
    ''' Runs the base and child load logic directly, without waiting for the Load event. It then
    ''' detaches the base dropdown handler, so only btnModificarHijo_DropDownOpening fills the
    ''' Modificar menu.
    ''' </summary>
    Public Sub FrmImagenesLoad()
        Call FrmImagenes_Load(Nothing, Nothing)
        Call FrmImagenesHijo_Load(Nothing, Nothing)
        RemoveHandler btnModificar.DropDownOpening, AddressOf btnModificar_DropDownOpening

        nombreAutExportar = ""

    End Sub
    Private Sub FrmImagenesHijo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        lblTitTitulo.Text = "Nombre:"
        Call CargarImagenes(Cls.Entidad)


    End Sub

    Public Sub CargarImagenes(ByRef Ent As modEntities.entidad)
        Cls.Entidad = Ent

        Dim fotos As New List(Of modEntities.foto)
        ' visualizacion is converted with CBool, so it must be text CBool accepts, such as "True"
        ' or "False". Nothing means both conciliado and non-conciliado photos are shown.
        If Not visualizacion Is Nothing Then
            fotos.AddRange(getFotosEntidad().FindAll(Function(x) x.conciliado = CBool(visualizacion)))
        Else
            fotos.AddRange(getFotosEntidad)
        End If

        Call MostrarImagenes(fotos)
        Call MostrarEntidad()

    End Sub
    Private Sub MostrarEntidad()
        ' An id of 0 marks an entity that has not been saved, so the header panel with its name is
        ' collapsed.
        If Cls.Entidad.id = 0 Then
            spcTodo.Panel1Collapsed = True
        Else
            spcTodo.Panel1Collapsed = False

            With Cls.Entidad
                lblTitulo.Text = .AyN
            End With
        End If

    End Sub

    ''' <summary>
    ''' A photo is kept when any of its characteristics has a type that equals tipoCar after
    ''' trimming and upper-casing. For example, " documento entidad " matches "DOCUMENTO ENTIDAD".
    ''' tipoCar itself is not normalised, so it must already be upper case with no padding.
    ''' </summary>
    Private Function getFotosEntidad() As List(Of modEntities.foto)
        Return Cls.Entidad.lstFoto.FindAll(Function(x) x.lstFotoCaracteristica.Exists(Function(y) y.Caracteristica.tipo.Trim.ToUpper() = tipoCar)).OrderBy(Function(x) x.vCaracteristicaAMostrarOrden).ToList
    End Function
    ''' <summary>
    ''' The menu is rebuilt on every opening, which keeps items from piling up. It offers only the
    ''' observation and characteristics edits.
    ''' </summary>
    Protected Sub btnModificarHijo_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles btnModificar.DropDownOpening
        Dim btn = btnModificar

        btn.DropDownItems.Clear()
        btn.DropDownItems.Add(btnModificarObservacion)
        btn.DropDownItems.Add(btnModificarCaracteristicas)

    End Sub

    Public Sub btnImportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportar.Click

        ' Imports apply only to a saved entity. TopMost is lowered so that the import dialogs can
        ' appear in front of this form, and it is set back to True afterwards.
        If Cls.Entidad.id > 0 Then
            TopMost = False


            If Cls.ImportarImagenesEntidad(Cls.Entidad, persistir, tipoCar, conciliado) Then

                ' The visualizacion filter is applied as on load, so after an import lstFotosTodas
                ' holds the photos of this type that it lets through.
                Cls.lstFotosTodas = getFotosEntidad().FindAll(Function(x) visualizacion Is Nothing OrElse x.conciliado = CBool(visualizacion))

                ' The objects are refreshed only when changes are being persisted.
                If persistir Then
                    Call Cls.RefrescarObjetos(Cls.Entidad)
                End If


                Call DibujarImagenes()
                RaiseEvent DatosActualizados(Cls.Entidad, "Imágenes Importadas")

            End If
            TopMost = True
        End If

    End Sub

    ''' <summary>
    ''' The product list from the base event is dropped, and the event is raised again with the
    ''' current entity.
    ''' </summary>
    Private Sub frmImg_DatosActualizados(lstP As List(Of modEntities.producto), motivo As String) Handles MyBase.DatosActualizados
        RaiseEvent DatosActualizados(Cls.Entidad, motivo)
    End Sub

End Class
