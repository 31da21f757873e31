' Manages the photos and files of a tramite. A grid lists the ones that carry a characteristic of
' type tipoCar, filtered by the withdrawal combo. A second form, FrmImagenesTramite, is built
' without being shown, and its controls are moved into the right panel of the split container. Cls
' is shared state: it holds the tramite and the photo selected in the grid. Each menu action edits
' Cls.Foto, persists the tramite's whole photo list, relists the grid and redraws the embedded
' panel. Load must run first, because frmImg is created there.
Imports modEntities

Public Class FrmImagenesTramiteAdm

    ''' <summary>
    ''' Cls.Foto follows the grid selection and is the photo that every context menu action works
    ''' on.
    ''' </summary>
    Private Cls As New ClsImagenFoto
    Friend WithEvents frmImg As FrmImagenesTramite
    ''' <summary>
    ''' Only photos with a characteristic of this type are listed, compared trimmed and
    ''' case-insensitively. The type is also passed to the embedded form and to the capture form.
    ''' </summary>
    Private tipoCar As String = "TRAMITE"
    ''' <summary>
    ''' Stays False during Load, so setting the combo's DataSource and SelectedValue does not relist
    ''' the grid before setup ends.
    ''' </summary>
    Private refrescar As Boolean = False

    Protected ClsEst As New modEstilos.ClsEstilo(Nothing)
    ''' <summary>
    ''' When True, webcam captures are saved at once and ModificarCaracteristicas is asked to
    ''' persist.
    ''' </summary>
    Private persistir As Boolean = False

    Public Sub New(Tramite As tramite, Optional persistir As Boolean = False)
        Me.InitializeComponent()
        Me.Cls.Tramite = Tramite
        Me.Cls.PermiteImagen = True
        Me.Cls.PermiteArchivo = True
        Me.persistir = persistir
    End Sub

    ''' <summary>
    ''' Needs Load to have run first, since frmImg is Nothing until AgregarPanelImagenes creates it.
    ''' </summary>
    Public Sub SetTramite(Tramite As tramite)
        Me.Cls.Tramite = Tramite
        MostrarFotos()
        Me.frmImg.SetTramite(Tramite)
        Me.frmImg.CargarImagenes(Me.Cls.Tramite)
    End Sub

    ''' <summary>
    ''' Leaves persistir False, so captured images are only added to the tramite in memory.
    ''' </summary>
    Public Sub New(Tramite As tramite, tipoCarcteristica As String)
        Me.tipoCar = tipoCarcteristica
        Me.InitializeComponent()
        Me.Cls.Tramite = Tramite
        Me.Cls.PermiteImagen = True
        Me.Cls.PermiteArchivo = True
    End Sub

    Public Sub FrmImagenesTramiteAdm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ClsEst.AplicarEstilo(Me, False)
        Me.btnImportarTS.ForeColor = Color.Black
        Me.refrescar = False
        Me.dgvFotos.AutoGenerateColumns = False
        Me.btnVerFotos.Image = My.Resources.Resources.right

        ' Must come before the cbxBaja setup, which borrows its data source from the embedded
        ' form's combo.
        Me.AgregarPanelImagenes()

        With Me.cbxBaja
            .ValueMember = "id"
            .DisplayMember = "valor"
            .DataSource = Me.frmImg.cbxBaja.DataSource
            ' Starts the filter at False, so only photos not withdrawn are shown.
            .SelectedValue = False
        End With

        MostrarFotos()
        ' Toggles the documents panel once, setting the button image and tooltip to match the new
        ' state.
        btnVerFotos_Click(Nothing, Nothing)
        Me.refrescar = True
    End Sub

    Private Sub MostrarFotos()
        ' Each call binds a new list, which raises DataBindingComplete, so the count label and the
        ' strikeout fonts are recomputed.
        Me.dgvFotos.DataSource = New modEntities.SortList(Of modEntities.foto)(getFotosTramite())
    End Sub

    Private Function getFotosTramite() As List(Of foto)
        ' Photos with no image data yet are fetched from the web service in one call before
        ' filtering.
        If Me.Cls.Tramite.lstFoto.Exists(Function(x) x.foto Is Nothing) Then
            modWebServices.ClsFoto.GetWsFotos(Me.Cls.Tramite.lstFoto, True)
        End If

        ' Nothing means no withdrawal filter. True or False keeps only photos whose vBaja matches.
        ' Rows with EstadoFila "D" are always dropped. Example: with False, a photo with a TRAMITE
        ' characteristic, vBaja False and EstadoFila "U" is kept, while the same photo with vBaja
        ' True is dropped.
        Dim baja As Boolean? = CType(Me.cbxBaja.SelectedValue, Boolean?)
        getFotosTramite = Me.Cls.Tramite.lstFoto.FindAll(Function(x)
                                                             If Not x.lstFotoCaracteristica.Exists(Function(y) y.Caracteristica.tipo.Trim.ToUpper = Me.tipoCar.Trim.ToUpper) Then
                                                                 Return False
                                                             ElseIf baja.HasValue Then
                                                                 Return x.vBaja = baja.Value AndAlso x.EstadoFila <> "D"
                                                             End If
                                                             Return x.EstadoFila <> "D"
                                                         End Function)
        ' Each kept photo is told which characteristic type to show, then the list is ordered by
        ' vCaracteristicaAMostrarOrden.
        For Each foto In getFotosTramite
            foto.vTipoCarAMostrar = Me.tipoCar
        Next
        getFotosTramite = getFotosTramite.OrderBy(Function(x) x.vCaracteristicaAMostrarOrden).ToList
    End Function

    Private Sub AgregarPanelImagenes()
        ' FrmImagenesLoad is called directly because the form is never shown, only stripped of its
        ' controls.
        Me.frmImg = New FrmImagenesTramite(Me.Cls.Tramite, True, True, Me.tipoCar, True)
        Me.frmImg.FrmImagenesLoad()

        ' Over a copy, because each Add takes the control out of frmImg.Controls.
        For Each control In frmImg.Controls.Cast(Of Control).ToList
            Me.spcTodo.Panel2.Controls.Add(control)
        Next

        Me.spcTodo.HorizontalScroll.Enabled = False
        Me.spcTodo.VerticalScroll.Enabled = True
    End Sub

    Private Sub cbxBaja_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxBaja.SelectedIndexChanged
        If Me.refrescar Then
            MostrarFotos()
        End If
    End Sub

    Private Sub btnVerFotos_Click(sender As Object, e As EventArgs) Handles btnVerFotos.Click
        If Me.spcTodo.Panel2Collapsed Then
            Me.btnVerFotos.Image = My.Resources.Resources.right
            Me.ToolTip1.SetToolTip(Me.btnVerFotos, "Ocultar Documentos")
            Me.spcTodo.Panel2Collapsed = False
        Else
            Me.btnVerFotos.Image = My.Resources.Resources.left
            Me.ToolTip1.SetToolTip(Me.btnVerFotos, "Mostrar Documentos")
            Me.spcTodo.Panel2Collapsed = True
        End If
    End Sub

    Private Sub cmsImagen_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsImagen.Opening
        ' With no current row the menu does not open, so the items below never run with Cls.Foto
        ' set to Nothing.
        If Me.dgvFotos.CurrentRow Is Nothing Then
            e.Cancel = True
            Return
        End If
        ' Export needs a positive id. The withdraw and reactivate items are exclusive, chosen by
        ' the current vBaja.
        Me.btnExportarFoto.Enabled = Me.Cls.Foto.id > 0
        Me.btnReactivarFoto.Enabled = Me.Cls.Foto.vBaja
        Me.btnBajaFoto.Enabled = Not Me.Cls.Foto.vBaja
    End Sub

    Private Sub dgvFotos_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFotos.SelectionChanged
        If Me.dgvFotos.CurrentRow Is Nothing Then
            Me.Cls.Foto = Nothing
        Else
            Me.Cls.Foto = Me.dgvFotos.CurrentRow.DataBoundItem
        End If
    End Sub

    Private Sub dgvFotos_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFotos.DataBindingComplete
        ' The grid row count after filtering.
        Me.lblCantFotos.Text = "#" & Me.dgvFotos.RowCount

        For Each row As DataGridViewRow In Me.dgvFotos.Rows

            Dim style As FontStyle = FontStyle.Regular

            ' CAMBIA LA FUENTE SEGUN SI ESTA DE BAJA
            If CType(row.DataBoundItem, foto).vBaja Then
                style = FontStyle.Strikeout
            End If

            ' ESTABLECE EL ESTILO EN CADA CELDA
            For Each cell As DataGridViewCell In row.Cells
                If Me.dgvFotos.Font IsNot Nothing Then
                    ' Each cell gets a new Font built from the grid's font, struck out when the
                    ' photo is withdrawn.
                    cell.Style.Font = New Font(Me.dgvFotos.Font, style)
                End If
            Next
        Next
    End Sub

    Private Sub btnExportarFoto_Click(sender As Object, e As EventArgs) Handles btnExportarFoto.Click
        Dim FotoLst As New List(Of modEntities.foto)
        FotoLst.Add(Me.Cls.Foto)
        Me.Cls.DescargarImagenes(FotoLst)
    End Sub

    Private Sub btnEliminarFoto_Click(sender As Object, e As EventArgs) Handles btnEliminarFoto.Click
        If MessageBox.Show("¿Está seguro de que desea eliminar el archivo seleccionado? Esta acción no puede deshacerse.", "Atención", MessageBoxButtons.YesNo, Nothing, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' Marked "D", then the whole list is persisted. The relist then hides it, since "D"
            ' rows are filtered out.
            Me.Cls.Foto.EstadoFila = "D"
            Me.Cls.PersistirFotos(Me.Cls.Tramite.lstFoto)
            MostrarFotos()
            Me.frmImg.DibujarImagenes()
        End If
    End Sub

    Private Sub btnBajaFoto_Click(sender As Object, e As EventArgs) Handles btnBajaFoto.Click, btnReactivarFoto.Click
        ' Both menu items share this handler. esBaja is True for withdrawal and False for
        ' reactivation.
        Dim esBaja As Boolean = sender Is Me.btnBajaFoto
        If MessageBox.Show("¿Está seguro de que desea " & IIf(esBaja, "dar de baja", "reactivar") & " el archivo seleccionado?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' Withdrawal date taken from ClsMain.FechaHora.
            Dim fecha As Date = modEntities.ClsMain.FechaHora

            With Me.Cls.Foto
                If esBaja Then
                    ' If the photo is already in the requested state, nothing is marked, though
                    ' the list is still persisted and the views refreshed.
                    If Not .vBaja Then
                        .fecha_baja = fecha
                        .EstadoFila = "U"
                    End If
                Else
                    If .vBaja Then
                        ' Reactivation resets fecha_baja to the default value for its type.
                        .fecha_baja = modEntities.dbCOLUMNS.getDefaultValue(.fecha_baja.GetType)
                        .EstadoFila = "U"
                    End If
                End If
            End With
            Me.Cls.PersistirFotos(Me.Cls.Tramite.lstFoto)
            MostrarFotos()
            Me.frmImg.DibujarImagenes()
        End If
    End Sub

    Private Sub btnModificarObservacion_Click(sender As Object, e As EventArgs) Handles btnModificarObservacion.Click
        Dim actual As String = Me.Cls.Foto.observacion
        Dim IngresarForm As New modFunciones.FrmIngresar("Indique una descripción para el archivo seleccionado.", "Descripción", actual, "V", 0, True, True)

        If IngresarForm.ShowDialog() = DialogResult.OK Then
            With Me.Cls.Foto
                ' The dialog returns the entered text through its Tag.
                .observacion = IngresarForm.Tag
                .EstadoFila = "U"
            End With

            Me.Cls.PersistirFotos(Me.Cls.Tramite.lstFoto)
            MostrarFotos()
            Me.frmImg.DibujarImagenes()
            Me.dgvFotos.Refresh()
        End If
    End Sub

    Private Sub btnModificarCaracteristicas_Click(sender As Object, e As EventArgs) Handles btnModificarCaracteristicas.Click
        ' Views are refreshed only when ModificarCaracteristicas returns True. The type comes from
        ' the embedded form.
        If Me.Cls.ModificarCaracteristicas(Me.Cls.Foto, Me.frmImg.tipoCar, Me.persistir, True) Then
            MostrarFotos()
            Me.frmImg.DibujarImagenes()
        End If
    End Sub

    Private Sub dgvFotos_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvFotos.DataError
        Dim indice As Integer = e.ColumnIndex
        Dim fila As Integer = e.RowIndex
        Dim detalleError As String = e.Exception.Message
        ' Handling DataError keeps the grid from showing its default error dialog.
        Dim fotoFila As foto = Me.dgvFotos.CurrentRow.DataBoundItem
    End Sub

    Private Sub frmImg_DatosActualizados(Tramite As tramite, motivo As String) Handles frmImg.DatosActualizados
        ' Keeps the grid in step when the embedded panel changes the tramite's data.
        MostrarFotos()
    End Sub

    Private Sub ImportarDesdeArchivoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles btnSeleccionarArch.Click
        ' Import is done by the embedded form's own handler, then the grid is relisted here.
        Me.frmImg.btnImportar_Click(sender, e)
        MostrarFotos()
    End Sub

    Private Sub DesdeCamaraWebToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles btnCapturarImg.Click
        Dim frm As New FrmCapturaImagenes(Me.tipoCar)
        frm.StartPosition = FormStartPosition.CenterScreen

        If frm.ShowDialog = DialogResult.OK Then
            ' The capture form returns a List(Of foto) in Tag. Each entry is added to the tramite,
            ' which is marked "N".
            For Each imagen In frm.Tag
                Me.Cls.Tramite.lstFoto.Add(imagen)
                Me.Cls.Tramite.EstadoFila = "N"
            Next

            If Me.persistir Then
                Dim clsImg As New ClsImagenFoto
                ' Only the captured photos get the tramite id and are saved, through a separate
                ' ClsImagenFoto.
                For Each img As foto In CType(frm.Tag, List(Of foto))
                    img.tramite_id = Me.Cls.Tramite.id
                Next
                clsImg.PersistirFotos(CType(frm.Tag, List(Of foto)))
            End If

            MostrarFotos()
            ' The embedded panel is reloaded from the tramite so the new photos appear there too.
            Me.frmImg.CargarImagenes(Me.Cls.Tramite)
            Me.dgvFotos.Refresh()
        End If
    End Sub

End Class
