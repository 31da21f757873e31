' Administers the images and files attached to an entity, listing them in a grid filtered by
' characteristic type, withdrawal state and reconciliation, beside a preview panel. The preview is
' a FrmImagenesEntidad whose controls are moved into Panel2 of the splitter, and its withdrawal
' combo supplies the options for this form's combo. Grid selection sets Cls.Foto, which every
' context-menu action edits. Each action then saves only when persistir is set, and refreshes both
' the grid and the preview. During Load, refrescar and inicio stay raised until the controls are
' bound, so that early SelectedIndexChanged events do not query half-built state.
Imports System.ComponentModel
Imports modEntities
Imports AForge
Imports AForge.Video
Imports AForge.Video.DirectShow
Imports modFunciones.FuncUtiles

Partial Public Class FrmImagenesEntidadAdm
    '#Region "Variables"
    Private Cls As New ClsImagenFoto
    ''' <summary>
    ''' The preview form's DatosActualizados event re-filters the grid. Its controls end up hosted
    ''' in this window.
    ''' </summary>
    Private WithEvents frmImg As FrmImagenesEntidad
    ''' <summary>
    ''' The characteristic type a foto must carry to be listed. The four-argument constructor
    ''' replaces it.
    ''' </summary>
    Private tipoCar As String = "DOCUMENTO CLIENTE"
    ''' <summary>
    ''' Load overwrites this in AgregarPanelImagenes with the visibility of the reconciliation
    ''' combo. The constructor value only decides that visibility.
    ''' </summary>
    Private Property conciliado As Boolean = False
    ''' <summary>
    ''' Stays False until Load has bound every control. MostrarFotos does nothing while it is False.
    ''' </summary>
    Private refrescar As Boolean = False
    ''' <summary>
    ''' Stops the reconciliation combo handler from reloading the preview while Load binds the
    ''' combo.
    ''' </summary>
    Private inicio As Boolean = True
    ''' <summary>
    ''' When True, every edit is saved at once through PersistirFotos. Otherwise changes stay only
    ''' on the entity's in-memory list.
    ''' </summary>
    Private persistir As Boolean = False

    Private clsVisibilidad As New modPermisos.ClsVisibilidadCtrl
    '#End Region

    '#Region "Inicio"
    ' Constructor
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
    End Sub

    Public Sub New(Ent As entidad, Optional Conciliado As Boolean = True)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Cls.Entidad = Ent
        Cls.PermiteImagen = True
        Cls.PermiteArchivo = True
        Me.conciliado = Conciliado
    End Sub

    Public Sub New(Ent As entidad, tipoCarcteristica As String, Conciliado As Boolean, Optional persistir As Boolean = False)
        Me.tipoCar = tipoCarcteristica
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Cls.Entidad = Ent
        Cls.PermiteImagen = True
        Cls.PermiteArchivo = True
        Me.conciliado = Conciliado
        Me.persistir = persistir
    End Sub

    ''' <summary>
    ''' Initialize form controls
    ''' </summary>
    Public Sub FrmImagenesEntidadAdm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        modEstilos.ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        modEstilos.ClsEstilo.AplicarPropiedad(lblCantFotos, "Forecolor", "ColorResaltado")
        btnImportarTS.ForeColor = Color.Black

        Me.refrescar = False


        dgvFotos.AutoGenerateColumns = False

        btnVerFotos.Image = My.Resources.Resources.right

        'Conciliado Combo
        Dim lstConciliado As New List(Of modFunciones.FuncUtiles.datoBooleano)
        lstConciliado.Add(New modFunciones.FuncUtiles.datoBooleano(Nothing, "Ambas"))
        lstConciliado.Add(New modFunciones.FuncUtiles.datoBooleano(True, "Sí"))
        lstConciliado.Add(New modFunciones.FuncUtiles.datoBooleano(False, "No"))
        With Me.cbxConciliado_PruebaV
            .ValueMember = "id"
            .DisplayMember = "valor"
            .DataSource = lstConciliado
            .SelectedValue = True
        End With
        ' The combo is hidden only for a non-persisting reconciled view. It keeps its initial
        ' value True, so the grid still shows only reconciled fotos.
        If Not persistir AndAlso conciliado Then
            cbxConciliado_PruebaV.Visible = False
            lblConciliado_PruebaV.Visible = False
        End If

        ' Must run before cbxBaja is bound, because that combo reuses frmImg.cbxBaja.DataSource.
        AgregarPanelImagenes()
        With Me.cbxBaja
            .ValueMember = "id"
            .DisplayMember = "valor"
            .DataSource = frmImg.cbxBaja.DataSource
            .SelectedValue = False
        End With

        ' Toggles the splitter once, so the arrow icon and tooltip match the panel's resulting
        ' state.
        Me.btnVerFotos_Click(Nothing, Nothing)

        Me.refrescar = True

        inicio = False
        ' The closing call to the reconciliation handler also runs MostrarFotos, because inicio is
        ' now False.
        If Not e Is Nothing Then
            Me.MostrarFotos()
        End If

        cbxConciliado_PruebaV_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Public Sub MostrarFotos()
        If Me.refrescar Then
            Dim FotosMostradas As New List(Of foto)
            ' "Ambas" has a Nothing value, so it skips the equality filter and lists every
            ' matching foto.
            If Not cbxConciliado_PruebaV.SelectedValue Is Nothing Then
                FotosMostradas.AddRange(getFotosEntidad.FindAll(Function(x) x.conciliado = cbxConciliado_PruebaV.SelectedValue))
            Else
                FotosMostradas.AddRange(getFotosEntidad)
            End If
            ' Wrapping the list in SortList gives the grid a fresh binding, which raises
            ' DataBindingComplete and restyles the rows.
            Me.dgvFotos.DataSource = New SortList(Of foto)(FotosMostradas)
        End If
    End Sub

    Private Function getFotosEntidad() As List(Of foto)
        ' Nothing means both states. True or False keeps only fotos whose vBaja matches.
        Dim i_baja As Boolean? = Me.cbxBaja.SelectedValue

        ' A foto is kept only if one of its characteristics has a type equal to tipoCar (trimmed,
        ' case-insensitive), it passes the withdrawal filter, and it is not marked "D". Deleted
        ' rows therefore vanish even when they are not persisted.
        Dim FotosMostradas As List(Of foto) = Me.Cls.Entidad.lstFoto.FindAll(Function(x) If(Not x.lstFotoCaracteristica.Exists(Function(y) y.Caracteristica.tipo.Trim.ToUpper = Me.tipoCar.Trim.ToUpper),
                                                                                         False,
                                                                                         If(Not i_baja Is Nothing, x.vBaja = i_baja, True)) AndAlso x.EstadoFila <> "D")
        For Each ft In FotosMostradas
            ' Each listed foto is tagged with this form's type before the sort that reads
            ' vCaracteristicaAMostrarOrden.
            ft.vTipoCarAMostrar = Me.tipoCar
        Next

        FotosMostradas = FotosMostradas.OrderBy(Function(x) x.vCaracteristicaAMostrarOrden).ToList

        Return FotosMostradas
    End Function

    Private Sub AgregarPanelImagenes()
        ' The preview is told it is reconciled exactly when the combo is visible. For example,
        ' persistir False with Conciliado True hides the combo, so False is passed.
        If Me.cbxConciliado_PruebaV.Visible Then
            Me.conciliado = True
        Else
            Me.conciliado = False
        End If
        frmImg = New FrmImagenesEntidad(Cls.Entidad, True, True, Me.tipoCar, Me.persistir, Me.conciliado)
        If Not Me.cbxConciliado_PruebaV.SelectedValue Is Nothing Then
            ' CStr turns the selected Boolean into "True" or "False". "Ambas" passes Nothing.
            frmImg.visualizacion = CStr(Me.cbxConciliado_PruebaV.SelectedValue)
        Else
            frmImg.visualizacion = Nothing
        End If
        frmImg.FrmImagenesLoad()
        ' The controls of the preview form are moved into Panel2 of this window, over a copy
        ' because each Add takes the control out of frmImg.Controls.
        For Each ctrl In frmImg.Controls.Cast(Of Control).ToList
            spcTodo.Panel2.Controls.Add(ctrl)
        Next

        ' Only vertical scrolling is left active on the splitter.
        spcTodo.HorizontalScroll.Enabled = False
        spcTodo.VerticalScroll.Enabled = True

    End Sub

    Private Sub cbxBaja_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxBaja.SelectedIndexChanged
        If refrescar Then
            MostrarFotos()
        End If
    End Sub

    Private Sub btnVerFotos_Click(sender As Object, e As EventArgs) Handles btnVerFotos.Click
        ' The icon and tooltip are chosen from the state before the toggle. When the panel is
        ' collapsed, the tooltip offers "Ocultar", which describes the panel once expanded.
        If spcTodo.Panel2Collapsed Then btnVerFotos.Image = My.Resources.Resources.right Else btnVerFotos.Image = My.Resources.Resources.left
        ToolTip1.SetToolTip(btnVerFotos, If(spcTodo.Panel2Collapsed, "Ocultar Documentos", "Mostrar Documentos"))
        spcTodo.Panel2Collapsed = Not spcTodo.Panel2Collapsed
    End Sub

    Private Sub cmsImagen_Opening(sender As Object, e As CancelEventArgs) Handles cmsImagen.Opening
        ' With no current row, Cls.Foto is Nothing, so the menu is not opened at all.
        If dgvFotos.CurrentRow Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If

        ' Only fotos with a positive id can be exported. Reactivate and withdraw are mutually
        ' exclusive and follow vBaja.
        btnExportarFoto.Enabled = Cls.Foto.id > 0
        btnReactivarFoto.Enabled = Cls.Foto.vBaja
        btnBajaFoto.Enabled = Not Cls.Foto.vBaja
    End Sub

    Private Sub dgvFotos_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFotos.SelectionChanged
        If dgvFotos.CurrentRow IsNot Nothing Then
            Cls.Foto = dgvFotos.CurrentRow.DataBoundItem
        Else
            Cls.Foto = Nothing
        End If
    End Sub

    Private Sub dgvFotos_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFotos.DataBindingComplete
        ' For example, three rows show "#3".
        lblCantFotos.Text = "#" & dgvFotos.RowCount()
        For Each row As DataGridViewRow In Me.dgvFotos.Rows
            Dim ft_st As FontStyle = FontStyle.Regular
            ' Withdrawn fotos are drawn struck through.
            If DirectCast(row.DataBoundItem, foto).vBaja Then
                ft_st = FontStyle.Strikeout
            End If
            row.DefaultCellStyle.Font = New Font(Me.dgvFotos.DefaultCellStyle.Font, ft_st)
        Next
    End Sub

    Private Sub btnExportarFoto_Click(sender As Object, e As EventArgs) Handles btnExportarFoto.Click
        Dim lst As New List(Of foto)
        lst.Add(Cls.Foto)
        Cls.DescargarImagenes(lst)
    End Sub

    Private Sub btnEliminarFoto_Click(sender As Object, e As EventArgs) Handles btnEliminarFoto.Click
        If MessageBox.Show("¿Está seguro de que desea eliminar el archivo seleccionado? Esta acción no puede deshacerse.", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None,
                           MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' Marking the row "D" is enough to drop it from getFotosEntidad. Saving happens only
            ' when persistir is set.
            Cls.Foto.EstadoFila = "D"c
            Dim ltsFotos As New List(Of foto)
            ltsFotos.Add(Cls.Foto)
            If persistir Then
                Cls.PersistirFotos(ltsFotos)
            End If
            MostrarFotos()
            frmImg.DibujarImagenes()
        End If

    End Sub
    Private Sub btnBajaFoto_Click(sender As Object, e As EventArgs) Handles btnBajaFoto.Click, btnReactivarFoto.Click
        ' One handler serves both buttons, and the clicked sender decides the direction.
        Dim esBaja As Boolean = sender Is btnBajaFoto

        If MessageBox.Show("¿Está seguro de que desea " & IIf(esBaja, "dar de baja", "reactivar") & " el archivo seleccionado?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Dim fecha_actual As DateTime = ClsMain.FechaHora
            With Cls.Foto
                If esBaja Then
                    ' State and EstadoFila change only when the foto is not already in the
                    ' requested state. Withdrawal stamps the session date and time, while
                    ' reactivation resets fecha_baja to its type's default value.
                    If Not .vBaja Then .fecha_baja = fecha_actual : .EstadoFila = "U"c
                Else
                    If .vBaja Then .fecha_baja = dbCOLUMNS.getDefaultValue(.fecha_baja.GetType) : .EstadoFila = "U"c
                End If
            End With

            Dim ltsFotos As New List(Of foto)
            ltsFotos.Add(Cls.Foto)
            If persistir Then
                Cls.PersistirFotos(ltsFotos)
            End If
            MostrarFotos()
            frmImg.DibujarImagenes()
        End If

    End Sub

    Private Sub btnModificarObservacion_Click(sender As Object, e As EventArgs) Handles btnModificarObservacion.Click
        Dim obs As String = Cls.Foto.observacion
        ' The dialog starts with the current observation and returns the edited text in Tag.
        Dim Msg As New modFunciones.FrmIngresar("Indique una descripción para el archivo seleccionado.", "Descripción", obs, "V"c, 0, True, True)
        If Msg.ShowDialog() = DialogResult.OK Then
            With Cls.Foto
                .observacion = CStr(Msg.Tag)
                .EstadoFila = "U"c
            End With
            If persistir Then
                Dim lst As New List(Of foto)
                lst.Add(Cls.Foto)
                Cls.PersistirFotos(lst)
            End If

            MostrarFotos()
            frmImg.DibujarImagenes()
            Me.dgvFotos.Refresh()
        End If

    End Sub

    Private Sub btnModificarCaracteristicas_Click(sender As Object, e As EventArgs) Handles btnModificarCaracteristicas.Click
        Dim mostrarCalidad As Boolean = True
        ' Quality is shown only when "Sí" is selected. "No" and "Ambas" hide it.
        If Me.cbxConciliado_PruebaV.SelectedValue = True Then
            mostrarCalidad = True
        Else
            mostrarCalidad = False
        End If
        ' The grid and preview are redrawn only when the edit reports a change.
        If Cls.ModificarCaracteristicas(Me.Cls.Foto, Me.frmImg.tipoCar, Me.persistir, mostrarCalidad) Then
            MostrarFotos()
            Me.frmImg.DibujarImagenes()
            Me.dgvFotos.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Handling this event keeps DataGridView from showing its default error dialog.
    ''' </summary>
    Private Sub dgvFotos_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvFotos.DataError
        Dim iColumn As Integer = e.ColumnIndex
        Dim iRow As Integer = e.RowIndex

        Dim detalleError As String = e.Exception.Message

        Dim fotoFila As foto = CType(dgvFotos.CurrentRow.DataBoundItem, foto)
    End Sub

    Private Sub frmImg_DatosActualizados(Entidad As entidad, motivo As String) Handles frmImg.DatosActualizados
        MostrarFotos()
    End Sub
    Private Sub ImportarDesdeArchivoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles btnSeleccionarArch.Click
        If Not Me.cbxConciliado_PruebaV.SelectedValue Is Nothing Then
            ' Imported files take the selected reconciliation state. "Ambas" imports them as not
            ' reconciled.
            frmImg.conciliado = Me.cbxConciliado_PruebaV.SelectedValue
        Else
            frmImg.conciliado = False
        End If
        frmImg.btnImportar_Click(sender, e)
        MostrarFotos()

    End Sub

    Private Sub DesdeCamaraWebToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles btnCapturarImg.Click
        Dim frmCaptura As New FrmCapturaImagenes(Me.tipoCar)
        frmCaptura.StartPosition = FormStartPosition.CenterScreen
        If frmCaptura.ShowDialog = DialogResult.OK Then
            ' The capture dialog returns its fotos in Tag. They are added to the entity, which is
            ' marked "N".
            For Each f In CType(frmCaptura.Tag, IEnumerable)
                Cls.Entidad.lstFoto.Add(f)
                Cls.Entidad.EstadoFila = "N"c
            Next
            If persistir Then
                Dim FotoCls As New ClsImagenFoto
                ' Each foto gets the entity id before it is saved through a separate ClsImagenFoto
                ' instance.
                For Each f In CType(frmCaptura.Tag, List(Of foto))
                    f.entidad_id = Cls.Entidad.id
                Next
                FotoCls.PersistirFotos(CType(frmCaptura.Tag, List(Of foto)))
            End If
            MostrarFotos()

            ' Uses CargarImagenes instead of DibujarImagenes because the entity's foto list has
            ' grown.
            frmImg.CargarImagenes(Cls.Entidad)
            Me.dgvFotos.Refresh()
        End If

    End Sub

    Private Sub cbxConciliado_PruebaV_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxConciliado_PruebaV.SelectedIndexChanged
        ' Skipped while Load is binding. Afterwards it re-filters the grid, then reloads the
        ' preview with the same reconciliation view.
        If Not inicio Then
            MostrarFotos()
            If Not cbxConciliado_PruebaV.SelectedValue Is Nothing Then
                frmImg.visualizacion = CStr(Me.cbxConciliado_PruebaV.SelectedValue)
            Else
                frmImg.visualizacion = Nothing
            End If
            frmImg.CargarImagenes(Cls.Entidad)
        End If
    End Sub

    '#End Region
End Class
