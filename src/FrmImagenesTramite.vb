''' <summary>
''' Shows and imports the photos of a tramite, keeping only photos that carry a characteristic of
''' type tipoCar, ordered by vCaracteristicaAMostrarOrden. On load, the form applies the ClsEstilo
''' style, then CargarImagenes filters Cls.Tramite.lstFoto, displays it and fills the header with
''' the tramite number. Imports rebuild Cls.lstFotosTodas and redraw, and DatosActualizados events
''' are raised with the tramite.
''' </summary>
Public Class FrmImagenesTramite
    Inherits FrmImagenes

    Public tipoCar As String = "TRAMITE"

    ''' <summary>
    ''' This styling helper is built with Nothing and applied to the whole form during load.
    ''' </summary>
    Protected ClsEst As New modEstilos.ClsEstilo(Nothing)
    Public Sub New(Tramite As modEntities.tramite, alFrente As Boolean, permitirOperar As Boolean, tipoCar As String, persistir As Boolean)
        MyBase.New(alFrente, permitirOperar, tipoCar, persistir, True, True)


        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Cls.Tramite = Tramite
        Me.tipoCar = tipoCar

    End Sub
    ''' <summary>
    ''' Swaps the tramite held by Cls without reloading anything. Call CargarImagenes to show the
    ''' new tramite's photos.
    ''' </summary>
    Public Sub SetTramite(Tramite As modEntities.tramite)
        Cls.Tramite = Tramite
    End Sub

    Public Event DatosActualizados(ByVal Tramite As modEntities.tramite, ByVal motivo As String)


    ''' <summary>
    ''' Runs the base and then the child load logic directly, without waiting for the Load event. It
    ''' then removes the base dropdown handler so only the child's menu builder runs.
    ''' </summary>
    Public Sub FrmImagenesLoad()
        Call FrmImagenes_Load(Nothing, Nothing)
        Call FrmImagenesHijo_Load(Nothing, Nothing)
        RemoveHandler btnModificar.DropDownOpening, AddressOf btnModificar_DropDownOpening

        nombreAutExportar = ""

    End Sub
    Private Sub FrmImagenesHijo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Call ClsEst.AplicarEstilo(Me, False)
        lblTitTitulo.Text = "Nro:"
        Call CargarImagenes(Cls.Tramite)


    End Sub
    Public Sub CargarImagenes(ByRef Tramite As modEntities.tramite)
        Cls.Tramite = Tramite

        Dim fotos As List(Of modEntities.foto) = getFotosTramite()

        Call MostrarImagenes(fotos)
        Call MostrarTramite()

    End Sub
    Private Sub MostrarTramite()
        ' An id of 0 marks a tramite that has not been saved, so the header panel is hidden.
        If Cls.Tramite.id = 0 Then
            spcTodo.Panel1Collapsed = True
        Else
            spcTodo.Panel1Collapsed = False

            With Cls.Tramite
                lblTitulo.Text = .numero
            End With
        End If

    End Sub

    ''' <summary>
    ''' A photo matches when any characteristic type, trimmed and upper-cased, equals tipoCar.
    ''' tipoCar must therefore already be upper case.
    ''' </summary>
    Private Function getFotosTramite() As List(Of modEntities.foto)
        Return Cls.Tramite.lstFoto.FindAll(Function(x) x.lstFotoCaracteristica.Exists(Function(y) y.Caracteristica.tipo.Trim.ToUpper() = tipoCar)).OrderBy(Function(x) x.vCaracteristicaAMostrarOrden).ToList
    End Function
    Protected Sub btnModificarHijo_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles btnModificar.DropDownOpening
        Dim btn = btnModificar

        btn.DropDownItems.Clear()
        btn.DropDownItems.Add(btnModificarObservacion)
        btn.DropDownItems.Add(btnModificarCaracteristicas)

    End Sub

    Public Sub btnImportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportar.Click

        ' Imports run only for a saved tramite. TopMost is lowered for the duration so that import
        ' dialogs can show in front of this form.
        If Cls.Tramite.id > 0 Then
            TopMost = False


            If Cls.ImportarImagenesTramite(Cls.Tramite, persistir, tipoCar) Then
                Cls.Tramite.lstFoto = Nothing
                Cls.lstFotosTodas = getFotosTramite()

                If persistir Then
                    Call Cls.RefrescarObjetos(Cls.Tramite)
                End If

                Call DibujarImagenes()
                RaiseEvent DatosActualizados(Cls.Tramite, "Imágenes Importadas")
            End If
            TopMost = True
        End If

    End Sub
    ''' <summary>
    ''' Raises the event again with the current tramite in place of the base form's product list.
    ''' </summary>
    Private Sub frmImg_DatosActualizados(lstP As List(Of modEntities.producto), motivo As String) Handles MyBase.DatosActualizados
        RaiseEvent DatosActualizados(Cls.Tramite, motivo)
    End Sub
End Class
