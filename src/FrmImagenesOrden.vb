''' <summary>
''' Shows and imports the photos of a work order, which are all photos in Cls.Orden.lst_Foto except
''' those whose EstadoFila is "D". When the form is built with pedirAutorizacion, every import,
''' delete, removal and edit action first passes through permiteOperar, which checks the session
''' user's permission. Successful imports rebuild Cls.lstFotosTodas, redraw and raise
''' DatosActualizados with the order. Base-form DatosActualizados events are raised again carrying
''' the order.
''' </summary>
Public Class FrmImagenesOrden
    Inherits FrmImagenes

    Public tipoCar As String = "ORDEN.CARACTERISTICA"

    Public Event DatosActualizados(ByVal orden As modEntities.orden, ByVal motivo As String)
    Dim _persistir As Boolean = False
    Dim _pedirAutorizacion As Boolean = False


    Public Sub New(ordenTrabajo As modEntities.orden, alFrente As Boolean, permitirOperar As Boolean, tipoCar As String, persistir As Boolean, pedirAutorizacion As Boolean)
        MyBase.New(alFrente, permitirOperar, tipoCar, persistir, True, True)


        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Cls.Orden = ordenTrabajo
        Me.tipoCar = tipoCar
        _persistir = persistir

        _pedirAutorizacion = pedirAutorizacion

    End Sub
    ''' <summary>
    ''' Runs the base and then the child load logic directly, without waiting for the Load event. It
    ''' then detaches the base dropdown handler so the child's menu builder is the only one left.
    ''' </summary>
    Public Sub FrmImagenesLoad()
        Call FrmImagenes_Load(Nothing, Nothing)
        Call FrmImagenesHijo_Load(Nothing, Nothing)
        RemoveHandler btnModificar.DropDownOpening, AddressOf btnModificar_DropDownOpening

        nombreAutExportar = ""

    End Sub
    Private Sub FrmImagenesHijo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        lblTitTitulo.Text = "Orden:"
        Call CargarImagenes(Cls.Orden)

        Me.Text = "Imágenes Orden de Trabajo"

        ' The form is fixed at 700 by 450 pixels and centred over its parent window.
        Me.Size = New Size(700, 450)
        Me.StartPosition = FormStartPosition.CenterParent

    End Sub
    Public Sub CargarImagenes(ByRef orden As modEntities.orden)
        Cls.Orden = orden

        Dim fotos As List(Of modEntities.foto) = getFotosOrden()

        ' Calls ClsFoto.GetWsFotos on the order's photo list, passing True.
        Call modWebServices.ClsFoto.GetWsFotos(Cls.Orden.lst_Foto, True)


        Call MostrarImagenes(fotos)
        Call MostrarOrden()

    End Sub
    Private Sub MostrarOrden()
        ' Unlike the entity and tramite forms, the header is always shown, even for an order that
        ' has not been saved.
        spcTodo.Panel1Collapsed = False

        With Cls.Orden
            lblTitulo.Text = .nro_orden
        End With
    End Sub

    Private Function getFotosOrden() As List(Of modEntities.foto)
        Return Cls.Orden.lst_Foto.FindAll(Function(x) x.EstadoFila <> "D")
    End Function

    ''' <summary>
    ''' The menu is cleared before the two edit items are added, so repeated openings do not
    ''' duplicate them.
    ''' </summary>
    Protected Sub btnModificarHijo_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles btnModificar.DropDownOpening
        Dim btn = btnModificar

        btn.DropDownItems.Clear()
        btn.DropDownItems.Add(btnModificarObservacion)
        btn.DropDownItems.Add(btnModificarCaracteristicas)

    End Sub


    ''' <summary>
    ''' Without pedirAutorizacion, every action is allowed. With it, the result depends on whether
    ''' the session user holds the "OPERAR IMAGENES ORDENES DE TRABAJO" permission, checked through
    ''' ClsPermisos.EstaAutorizadoPara.
    ''' </summary>
    Public Function permiteOperar() As Boolean
        If _pedirAutorizacion Then
            If modPermisos.ClsPermisos.EstaAutorizadoPara(modEntities.ClsVariablesSesion.Instancia.Usuario, "OPERAR IMAGENES ORDENES DE TRABAJO", True, "", "Creado dinamicamente, agregar descripcion") Then
                Return True
            Else
                Return False
            End If
        End If
        Return True

    End Function
    Public Sub btnImportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportar.Click

        ' TopMost is lowered before the permission check, so that any prompt it shows can appear
        ' in front of this form.
        TopMost = False
        If permiteOperar() Then
            TopMost = True

            ' When authorization is required, the import also needs a saved order (id > 0).
            ' Without it, photos can be imported into an order that has not been saved yet.
            If _pedirAutorizacion Then
                If Cls.Orden.id > 0 Then
                    importar()


                End If
            Else
                importar()

            End If
        End If

    End Sub
    Private Sub importar()
        TopMost = False
        ' The import uses the persistir value passed to this form's constructor.
        If Cls.ImportarImagenesOrden(Cls.Orden, _persistir) Then

            Cls.lstFotosTodas = getFotosOrden()

            If persistir Then
                Call Cls.RefrescarObjetos(Cls.Orden)
            End If


            Call DibujarImagenes()
            RaiseEvent DatosActualizados(Cls.Orden, "Imágenes Importadas")

        End If
        TopMost = True

    End Sub
    ''' <summary>
    ''' Each overridden action follows the same pattern: it checks the permission, raises TopMost
    ''' again, and then hands off to the base handler.
    ''' </summary>
    Public Overrides Sub btnEliminarFoto_Click(sender As Object, e As EventArgs)
        TopMost = False
        If permiteOperar() Then
            TopMost = True

            Call MyBase.btnEliminarFoto_Click(sender, e)


        End If


    End Sub
    Public Overrides Sub btnBajaFoto_Click(sender As Object, e As EventArgs)
        TopMost = False
        If permiteOperar() Then
            TopMost = True
            Call MyBase.btnBajaFoto_Click(sender, e)

        End If


    End Sub
    Public Overrides Sub btnModificarObservacion_Click(sender As Object, e As EventArgs)
        TopMost = False
        If permiteOperar() Then
            TopMost = True
            Call MyBase.btnModificarObservacion_Click(sender, e)

        End If
    End Sub
    Public Overrides Sub btnModificarCaracteristicas_Click(sender As Object, e As EventArgs)
        TopMost = False
        If permiteOperar() Then
            TopMost = True
            Call MyBase.btnModificarCaracteristicas_Click(sender, e)

        End If
    End Sub

    ''' <summary>
    ''' Replaces the base event's product list with the current order.
    ''' </summary>
    Private Sub frmImg_DatosActualizados(lstP As List(Of modEntities.producto), motivo As String) Handles MyBase.DatosActualizados
        RaiseEvent DatosActualizados(Cls.Orden, motivo)
    End Sub
End Class
