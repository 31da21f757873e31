<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImagenesEntidadAdm
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmImagenesEntidadAdm))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tbcImagenes = New System.Windows.Forms.TabControl()
        Me.tbpImagenes = New System.Windows.Forms.TabPage()
        Me.spcTodo = New System.Windows.Forms.SplitContainer()
        Me.lblConciliado_PruebaV = New System.Windows.Forms.Label()
        Me.cbxConciliado_PruebaV = New System.Windows.Forms.ComboBox()
        Me.tsImportar = New System.Windows.Forms.ToolStrip()
        Me.btnImportarTS = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btnSeleccionarArch = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCapturarImg = New System.Windows.Forms.ToolStripMenuItem()
        Me.cbxBaja = New System.Windows.Forms.ComboBox()
        Me.btnVerFotos = New System.Windows.Forms.Button()
        Me.lblCantFotos = New System.Windows.Forms.Label()
        Me.dgvFotos = New System.Windows.Forms.DataGridView()
        Me.cmsImagen = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnExportarFoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificar = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarObservacion = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarCaracteristicas = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnBajaFoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnReactivarFoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnEliminarFoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.colFotoOrdenCaracteristica = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.coFotoTipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFotoFechaAlta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFotoDetalle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFotoOrden = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFotoImagen = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colFotoCampos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tbcImagenes.SuspendLayout()
        Me.tbpImagenes.SuspendLayout()
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcTodo.Panel1.SuspendLayout()
        Me.spcTodo.SuspendLayout()
        Me.tsImportar.SuspendLayout()
        CType(Me.dgvFotos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsImagen.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcImagenes
        '
        Me.tbcImagenes.Controls.Add(Me.tbpImagenes)
        Me.tbcImagenes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcImagenes.Location = New System.Drawing.Point(0, 0)
        Me.tbcImagenes.Margin = New System.Windows.Forms.Padding(4)
        Me.tbcImagenes.Name = "tbcImagenes"
        Me.tbcImagenes.SelectedIndex = 0
        Me.tbcImagenes.Size = New System.Drawing.Size(694, 461)
        Me.tbcImagenes.TabIndex = 0
        '
        'tbpImagenes
        '
        Me.tbpImagenes.Controls.Add(Me.spcTodo)
        Me.tbpImagenes.Location = New System.Drawing.Point(4, 22)
        Me.tbpImagenes.Margin = New System.Windows.Forms.Padding(4)
        Me.tbpImagenes.Name = "tbpImagenes"
        Me.tbpImagenes.Padding = New System.Windows.Forms.Padding(4)
        Me.tbpImagenes.Size = New System.Drawing.Size(686, 435)
        Me.tbpImagenes.TabIndex = 0
        Me.tbpImagenes.Text = "Documentación"
        Me.tbpImagenes.UseVisualStyleBackColor = True
        '
        'spcTodo
        '
        Me.spcTodo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spcTodo.Location = New System.Drawing.Point(4, 4)
        Me.spcTodo.Margin = New System.Windows.Forms.Padding(4)
        Me.spcTodo.Name = "spcTodo"
        '
        'spcTodo.Panel1
        '
        Me.spcTodo.Panel1.Controls.Add(Me.lblConciliado_PruebaV)
        Me.spcTodo.Panel1.Controls.Add(Me.cbxConciliado_PruebaV)
        Me.spcTodo.Panel1.Controls.Add(Me.tsImportar)
        Me.spcTodo.Panel1.Controls.Add(Me.cbxBaja)
        Me.spcTodo.Panel1.Controls.Add(Me.btnVerFotos)
        Me.spcTodo.Panel1.Controls.Add(Me.lblCantFotos)
        Me.spcTodo.Panel1.Controls.Add(Me.dgvFotos)
        Me.spcTodo.Size = New System.Drawing.Size(678, 427)
        Me.spcTodo.SplitterDistance = 341
        Me.spcTodo.SplitterWidth = 8
        Me.spcTodo.TabIndex = 1
        '
        'lblConciliado_PruebaV
        '
        Me.lblConciliado_PruebaV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblConciliado_PruebaV.AutoSize = True
        Me.lblConciliado_PruebaV.Location = New System.Drawing.Point(128, 46)
        Me.lblConciliado_PruebaV.Name = "lblConciliado_PruebaV"
        Me.lblConciliado_PruebaV.Size = New System.Drawing.Size(59, 13)
        Me.lblConciliado_PruebaV.TabIndex = 8
        Me.lblConciliado_PruebaV.Text = "Conciliado:"
        Me.lblConciliado_PruebaV.Visible = False
        '
        'cbxConciliado_PruebaV
        '
        Me.cbxConciliado_PruebaV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxConciliado_PruebaV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxConciliado_PruebaV.FormattingEnabled = True
        Me.cbxConciliado_PruebaV.Location = New System.Drawing.Point(212, 43)
        Me.cbxConciliado_PruebaV.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxConciliado_PruebaV.Name = "cbxConciliado_PruebaV"
        Me.cbxConciliado_PruebaV.Size = New System.Drawing.Size(125, 21)
        Me.cbxConciliado_PruebaV.TabIndex = 7
        Me.cbxConciliado_PruebaV.Visible = False
        '
        'tsImportar
        '
        Me.tsImportar.AutoSize = False
        Me.tsImportar.Dock = System.Windows.Forms.DockStyle.None
        Me.tsImportar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsImportar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsImportar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnImportarTS})
        Me.tsImportar.Location = New System.Drawing.Point(9, 11)
        Me.tsImportar.Name = "tsImportar"
        Me.tsImportar.Size = New System.Drawing.Size(110, 28)
        Me.tsImportar.TabIndex = 6
        Me.tsImportar.Text = "Importar"
        '
        'btnImportarTS
        '
        Me.btnImportarTS.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnImportarTS.AutoSize = False
        Me.btnImportarTS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnImportarTS.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSeleccionarArch, Me.btnCapturarImg})
        Me.btnImportarTS.Image = CType(resources.GetObject("btnImportarTS.Image"), System.Drawing.Image)
        Me.btnImportarTS.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnImportarTS.Name = "btnImportarTS"
        Me.btnImportarTS.Size = New System.Drawing.Size(100, 25)
        Me.btnImportarTS.Text = "Importar"
        '
        'btnSeleccionarArch
        '
        Me.btnSeleccionarArch.Name = "btnSeleccionarArch"
        Me.btnSeleccionarArch.Size = New System.Drawing.Size(176, 22)
        Me.btnSeleccionarArch.Text = "Seleccionar archivo"
        '
        'btnCapturarImg
        '
        Me.btnCapturarImg.Name = "btnCapturarImg"
        Me.btnCapturarImg.Size = New System.Drawing.Size(176, 22)
        Me.btnCapturarImg.Text = "Capturar imágen"
        '
        'cbxBaja
        '
        Me.cbxBaja.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxBaja.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBaja.FormattingEnabled = True
        Me.cbxBaja.Location = New System.Drawing.Point(131, 14)
        Me.cbxBaja.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxBaja.Name = "cbxBaja"
        Me.cbxBaja.Size = New System.Drawing.Size(153, 21)
        Me.cbxBaja.TabIndex = 5
        '
        'btnVerFotos
        '
        Me.btnVerFotos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVerFotos.Location = New System.Drawing.Point(292, 11)
        Me.btnVerFotos.Margin = New System.Windows.Forms.Padding(4)
        Me.btnVerFotos.Name = "btnVerFotos"
        Me.btnVerFotos.Size = New System.Drawing.Size(45, 28)
        Me.btnVerFotos.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnVerFotos, "Ver Documentos")
        Me.btnVerFotos.UseVisualStyleBackColor = True
        '
        'lblCantFotos
        '
        Me.lblCantFotos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCantFotos.AutoSize = True
        Me.lblCantFotos.Location = New System.Drawing.Point(6, 400)
        Me.lblCantFotos.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCantFotos.Name = "lblCantFotos"
        Me.lblCantFotos.Size = New System.Drawing.Size(14, 13)
        Me.lblCantFotos.TabIndex = 3
        Me.lblCantFotos.Text = "#"
        '
        'dgvFotos
        '
        Me.dgvFotos.AllowUserToAddRows = False
        Me.dgvFotos.AllowUserToDeleteRows = False
        Me.dgvFotos.AllowUserToResizeRows = False
        Me.dgvFotos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFotos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvFotos.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvFotos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvFotos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFotos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFotoOrdenCaracteristica, Me.coFotoTipo, Me.colFotoFechaAlta, Me.colFotoDetalle, Me.colFotoOrden, Me.colFotoImagen, Me.colFotoCampos})
        Me.dgvFotos.ContextMenuStrip = Me.cmsImagen
        Me.dgvFotos.Location = New System.Drawing.Point(9, 67)
        Me.dgvFotos.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvFotos.MultiSelect = False
        Me.dgvFotos.Name = "dgvFotos"
        Me.dgvFotos.ReadOnly = True
        Me.dgvFotos.RowHeadersVisible = False
        Me.dgvFotos.RowTemplate.Height = 70
        Me.dgvFotos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFotos.Size = New System.Drawing.Size(328, 329)
        Me.dgvFotos.TabIndex = 0
        '
        'cmsImagen
        '
        Me.cmsImagen.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmsImagen.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnExportarFoto, Me.btnModificar, Me.btnBajaFoto, Me.btnReactivarFoto, Me.btnEliminarFoto})
        Me.cmsImagen.Name = "cmsImagen"
        Me.cmsImagen.Size = New System.Drawing.Size(134, 114)
        '
        'btnExportarFoto
        '
        Me.btnExportarFoto.Name = "btnExportarFoto"
        Me.btnExportarFoto.Size = New System.Drawing.Size(133, 22)
        Me.btnExportarFoto.Text = "Exportar"
        '
        'btnModificar
        '
        Me.btnModificar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnModificarObservacion, Me.btnModificarCaracteristicas})
        Me.btnModificar.Name = "btnModificar"
        Me.btnModificar.Size = New System.Drawing.Size(133, 22)
        Me.btnModificar.Text = "Modificar"
        '
        'btnModificarObservacion
        '
        Me.btnModificarObservacion.Name = "btnModificarObservacion"
        Me.btnModificarObservacion.Size = New System.Drawing.Size(166, 22)
        Me.btnModificarObservacion.Text = "Descripción"
        '
        'btnModificarCaracteristicas
        '
        Me.btnModificarCaracteristicas.Name = "btnModificarCaracteristicas"
        Me.btnModificarCaracteristicas.Size = New System.Drawing.Size(166, 22)
        Me.btnModificarCaracteristicas.Text = "Datos adicionales"
        '
        'btnBajaFoto
        '
        Me.btnBajaFoto.Name = "btnBajaFoto"
        Me.btnBajaFoto.Size = New System.Drawing.Size(133, 22)
        Me.btnBajaFoto.Text = "Dar de Baja"
        '
        'btnReactivarFoto
        '
        Me.btnReactivarFoto.Name = "btnReactivarFoto"
        Me.btnReactivarFoto.Size = New System.Drawing.Size(133, 22)
        Me.btnReactivarFoto.Text = "Reactivar"
        '
        'btnEliminarFoto
        '
        Me.btnEliminarFoto.Name = "btnEliminarFoto"
        Me.btnEliminarFoto.Size = New System.Drawing.Size(133, 22)
        Me.btnEliminarFoto.Text = "Eliminar"
        '
        'colFotoOrdenCaracteristica
        '
        Me.colFotoOrdenCaracteristica.DataPropertyName = "vCaracteristicaAMostrarOrden"
        Me.colFotoOrdenCaracteristica.HeaderText = ""
        Me.colFotoOrdenCaracteristica.Name = "colFotoOrdenCaracteristica"
        Me.colFotoOrdenCaracteristica.ReadOnly = True
        Me.colFotoOrdenCaracteristica.ToolTipText = "Orden Documento"
        Me.colFotoOrdenCaracteristica.Width = 19
        '
        'coFotoTipo
        '
        Me.coFotoTipo.DataPropertyName = "vCaracteristicaAMostrar"
        Me.coFotoTipo.HeaderText = "Documento"
        Me.coFotoTipo.Name = "coFotoTipo"
        Me.coFotoTipo.ReadOnly = True
        Me.coFotoTipo.Width = 87
        '
        'colFotoFechaAlta
        '
        Me.colFotoFechaAlta.DataPropertyName = "vFechaAlta"
        DataGridViewCellStyle2.Format = "d"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.colFotoFechaAlta.DefaultCellStyle = DataGridViewCellStyle2
        Me.colFotoFechaAlta.HeaderText = "Carga"
        Me.colFotoFechaAlta.Name = "colFotoFechaAlta"
        Me.colFotoFechaAlta.ReadOnly = True
        Me.colFotoFechaAlta.Width = 60
        '
        'colFotoDetalle
        '
        Me.colFotoDetalle.DataPropertyName = "observacion"
        Me.colFotoDetalle.HeaderText = "Descripción"
        Me.colFotoDetalle.Name = "colFotoDetalle"
        Me.colFotoDetalle.ReadOnly = True
        Me.colFotoDetalle.Width = 88
        '
        'colFotoOrden
        '
        Me.colFotoOrden.DataPropertyName = "nro_orden"
        Me.colFotoOrden.HeaderText = ""
        Me.colFotoOrden.Name = "colFotoOrden"
        Me.colFotoOrden.ReadOnly = True
        Me.colFotoOrden.ToolTipText = "Orden Foto"
        Me.colFotoOrden.Visible = False
        Me.colFotoOrden.Width = 19
        '
        'colFotoImagen
        '
        Me.colFotoImagen.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colFotoImagen.DataPropertyName = "foto"
        Me.colFotoImagen.HeaderText = "Vista Previa"
        Me.colFotoImagen.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Stretch
        Me.colFotoImagen.Name = "colFotoImagen"
        Me.colFotoImagen.ReadOnly = True
        Me.colFotoImagen.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colFotoImagen.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'colFotoCampos
        '
        Me.colFotoCampos.DataPropertyName = "vCamposAdicionales"
        Me.colFotoCampos.HeaderText = "Datos Adicionales"
        Me.colFotoCampos.Name = "colFotoCampos"
        Me.colFotoCampos.ReadOnly = True
        Me.colFotoCampos.Width = 117
        '
        'FrmImagenesEntidadAdm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(694, 461)
        Me.Controls.Add(Me.tbcImagenes)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FrmImagenesEntidadAdm"
        Me.Text = "Administrar Imágenes"
        Me.tbcImagenes.ResumeLayout(False)
        Me.tbpImagenes.ResumeLayout(False)
        Me.spcTodo.Panel1.ResumeLayout(False)
        Me.spcTodo.Panel1.PerformLayout()
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcTodo.ResumeLayout(False)
        Me.tsImportar.ResumeLayout(False)
        Me.tsImportar.PerformLayout()
        CType(Me.dgvFotos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsImagen.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvFotos As System.Windows.Forms.DataGridView
    Friend WithEvents spcTodo As System.Windows.Forms.SplitContainer
    Friend WithEvents lblCantFotos As System.Windows.Forms.Label
    Friend WithEvents tbcImagenes As System.Windows.Forms.TabControl
    Public WithEvents tbpImagenes As System.Windows.Forms.TabPage
    Friend WithEvents btnVerFotos As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents cmsImagen As ContextMenuStrip
    Friend WithEvents btnExportarFoto As ToolStripMenuItem
    Friend WithEvents btnModificar As ToolStripMenuItem
    Friend WithEvents btnModificarObservacion As ToolStripMenuItem
    Friend WithEvents btnModificarCaracteristicas As ToolStripMenuItem
    Friend WithEvents btnEliminarFoto As ToolStripMenuItem
    Friend WithEvents cbxBaja As ComboBox
    Friend WithEvents btnBajaFoto As ToolStripMenuItem
    Friend WithEvents btnReactivarFoto As ToolStripMenuItem
    Friend WithEvents tsImportar As ToolStrip
    Friend WithEvents btnImportarTS As ToolStripDropDownButton
    Friend WithEvents btnSeleccionarArch As ToolStripMenuItem
    Friend WithEvents btnCapturarImg As ToolStripMenuItem
    Friend WithEvents lblConciliado_PruebaV As Label
    Public WithEvents cbxConciliado_PruebaV As ComboBox
    Friend WithEvents colFotoOrdenCaracteristica As DataGridViewTextBoxColumn
    Friend WithEvents coFotoTipo As DataGridViewTextBoxColumn
    Friend WithEvents colFotoFechaAlta As DataGridViewTextBoxColumn
    Friend WithEvents colFotoDetalle As DataGridViewTextBoxColumn
    Friend WithEvents colFotoOrden As DataGridViewTextBoxColumn
    Friend WithEvents colFotoImagen As DataGridViewImageColumn
    Friend WithEvents colFotoCampos As DataGridViewTextBoxColumn
End Class
