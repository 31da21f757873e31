<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCaracteristica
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCaracteristica))
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.spcTodo = New System.Windows.Forms.SplitContainer()
        Me.cbxBusBaja = New System.Windows.Forms.ComboBox()
        Me.spcArriba = New System.Windows.Forms.SplitContainer()
        Me.dgvCaracteristicas = New System.Windows.Forms.DataGridView()
        Me.colOrden = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCardinalidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colColor = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colImagen = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colRecordatorio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDetalle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsCaracteristica = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnNuevaCaract = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txtBuscar = New System.Windows.Forms.ToolStripTextBox()
        Me.btnBuscar = New System.Windows.Forms.ToolStripButton()
        Me.gbxCaracteristica = New System.Windows.Forms.GroupBox()
        Me.flpControles = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlCtrlTipo = New System.Windows.Forms.Panel()
        Me.cbxTipo = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlCtrlCardinalidad = New System.Windows.Forms.Panel()
        Me.cbxCardinalidad = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.pnlCtrlDescripcion = New System.Windows.Forms.Panel()
        Me.txtDescripcion = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlCtrlOrden = New System.Windows.Forms.Panel()
        Me.lblOrden = New System.Windows.Forms.Label()
        Me.nudOrden = New System.Windows.Forms.NumericUpDown()
        Me.pnlCtrlColor = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlColor = New System.Windows.Forms.Panel()
        Me.cmsColor = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnQuitarColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlCtrlImagen = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pbxImagen = New System.Windows.Forms.PictureBox()
        Me.cmsImagen = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnQuitarImagen = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlCtrlRecordatorio = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.nudRecordatorio = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnlCtrlgrupo = New System.Windows.Forms.Panel()
        Me.cbxGrupo = New Telerik.WinControls.UI.RadDropDownList()
        Me.cbxCaracteristicaRelacionada = New Telerik.WinControls.UI.RadDropDownList()
        Me.lblGrupo = New System.Windows.Forms.Label()
        Me.lblCaracteristicaRelacionada = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ckbVisualizarImagen = New System.Windows.Forms.CheckBox()
        Me.pnlCtrlDetalle = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtDetalle = New System.Windows.Forms.TextBox()
        Me.pnlCtrlCampo = New System.Windows.Forms.Panel()
        Me.lblTitCampos = New System.Windows.Forms.Label()
        Me.spcCampo = New System.Windows.Forms.SplitContainer()
        Me.cbxTipoCampo = New System.Windows.Forms.ComboBox()
        Me.txtTextoCampo = New System.Windows.Forms.TextBox()
        Me.txtNombreCampo = New System.Windows.Forms.TextBox()
        Me.txtEnumeradoCampo = New System.Windows.Forms.TextBox()
        Me.dgvCampos = New System.Windows.Forms.DataGridView()
        Me.colCampQuitar = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colCampModificar = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colCampo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCampNombre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnCampo = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnNuevo = New System.Windows.Forms.ToolStripButton()
        Me.btnModificar = New System.Windows.Forms.ToolStripButton()
        Me.btnEliminar = New System.Windows.Forms.ToolStripButton()
        Me.btnGuardar = New System.Windows.Forms.ToolStripButton()
        Me.btnCancelar = New System.Windows.Forms.ToolStripButton()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkAutorizacion = New System.Windows.Forms.CheckBox()
        Me.pnlCtrlAutorizacion = New System.Windows.Forms.Panel()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcTodo.Panel1.SuspendLayout()
        Me.spcTodo.Panel2.SuspendLayout()
        Me.spcTodo.SuspendLayout()
        CType(Me.spcArriba, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcArriba.Panel1.SuspendLayout()
        Me.spcArriba.Panel2.SuspendLayout()
        Me.spcArriba.SuspendLayout()
        CType(Me.dgvCaracteristicas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsCaracteristica.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.gbxCaracteristica.SuspendLayout()
        Me.flpControles.SuspendLayout()
        Me.pnlCtrlTipo.SuspendLayout()
        Me.pnlCtrlCardinalidad.SuspendLayout()
        Me.pnlCtrlDescripcion.SuspendLayout()
        Me.pnlCtrlOrden.SuspendLayout()
        CType(Me.nudOrden, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCtrlColor.SuspendLayout()
        Me.cmsColor.SuspendLayout()
        Me.pnlCtrlImagen.SuspendLayout()
        CType(Me.pbxImagen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsImagen.SuspendLayout()
        Me.pnlCtrlRecordatorio.SuspendLayout()
        CType(Me.nudRecordatorio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCtrlgrupo.SuspendLayout()
        CType(Me.cbxGrupo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxCaracteristicaRelacionada, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pnlCtrlDetalle.SuspendLayout()
        Me.pnlCtrlCampo.SuspendLayout()
        CType(Me.spcCampo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcCampo.Panel1.SuspendLayout()
        Me.spcCampo.Panel2.SuspendLayout()
        Me.spcCampo.SuspendLayout()
        CType(Me.dgvCampos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.pnlCtrlAutorizacion.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'spcTodo
        '
        Me.spcTodo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcTodo.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.spcTodo.IsSplitterFixed = True
        Me.spcTodo.Location = New System.Drawing.Point(0, 0)
        Me.spcTodo.Name = "spcTodo"
        Me.spcTodo.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcTodo.Panel1
        '
        Me.spcTodo.Panel1.Controls.Add(Me.cbxBusBaja)
        Me.spcTodo.Panel1.Controls.Add(Me.spcArriba)
        Me.spcTodo.Panel1.Controls.Add(Me.ToolStrip2)
        '
        'spcTodo.Panel2
        '
        Me.spcTodo.Panel2.Controls.Add(Me.gbxCaracteristica)
        Me.spcTodo.Panel2.Controls.Add(Me.ToolStrip1)
        Me.spcTodo.Size = New System.Drawing.Size(615, 649)
        Me.spcTodo.SplitterDistance = 197
        Me.spcTodo.SplitterWidth = 8
        Me.spcTodo.TabIndex = 0
        '
        'cbxBusBaja
        '
        Me.cbxBusBaja.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxBusBaja.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBusBaja.FormattingEnabled = True
        Me.cbxBusBaja.Location = New System.Drawing.Point(474, 3)
        Me.cbxBusBaja.Name = "cbxBusBaja"
        Me.cbxBusBaja.Size = New System.Drawing.Size(133, 21)
        Me.cbxBusBaja.TabIndex = 14
        '
        'spcArriba
        '
        Me.spcArriba.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcArriba.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.spcArriba.IsSplitterFixed = True
        Me.spcArriba.Location = New System.Drawing.Point(0, 25)
        Me.spcArriba.Name = "spcArriba"
        Me.spcArriba.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcArriba.Panel1
        '
        Me.spcArriba.Panel1.Controls.Add(Me.dgvCaracteristicas)
        '
        'spcArriba.Panel2
        '
        Me.spcArriba.Panel2.Controls.Add(Me.btnCerrar)
        Me.spcArriba.Panel2.Controls.Add(Me.btnAceptar)
        Me.spcArriba.Size = New System.Drawing.Size(615, 172)
        Me.spcArriba.SplitterDistance = 118
        Me.spcArriba.SplitterWidth = 8
        Me.spcArriba.TabIndex = 13
        '
        'dgvCaracteristicas
        '
        Me.dgvCaracteristicas.AllowUserToAddRows = False
        Me.dgvCaracteristicas.AllowUserToDeleteRows = False
        Me.dgvCaracteristicas.AllowUserToResizeRows = False
        Me.dgvCaracteristicas.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvCaracteristicas.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dgvCaracteristicas.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvCaracteristicas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOrden, Me.colTipo, Me.colDescripcion, Me.colCardinalidad, Me.colColor, Me.colImagen, Me.colRecordatorio, Me.colDetalle})
        Me.dgvCaracteristicas.ContextMenuStrip = Me.cmsCaracteristica
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCaracteristicas.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvCaracteristicas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCaracteristicas.Location = New System.Drawing.Point(0, 0)
        Me.dgvCaracteristicas.MultiSelect = False
        Me.dgvCaracteristicas.Name = "dgvCaracteristicas"
        Me.dgvCaracteristicas.ReadOnly = True
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCaracteristicas.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvCaracteristicas.RowHeadersVisible = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.dgvCaracteristicas.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvCaracteristicas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvCaracteristicas.Size = New System.Drawing.Size(615, 118)
        Me.dgvCaracteristicas.StandardTab = True
        Me.dgvCaracteristicas.TabIndex = 0
        '
        'colOrden
        '
        Me.colOrden.DataPropertyName = "orden"
        Me.colOrden.HeaderText = "Orden"
        Me.colOrden.Name = "colOrden"
        Me.colOrden.ReadOnly = True
        Me.colOrden.Width = 67
        '
        'colTipo
        '
        Me.colTipo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colTipo.DataPropertyName = "vTipoSinPrefijo"
        Me.colTipo.HeaderText = "Tipo"
        Me.colTipo.Name = "colTipo"
        Me.colTipo.ReadOnly = True
        Me.colTipo.Width = 56
        '
        'colDescripcion
        '
        Me.colDescripcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colDescripcion.DataPropertyName = "descripcion"
        Me.colDescripcion.HeaderText = "Descripción"
        Me.colDescripcion.Name = "colDescripcion"
        Me.colDescripcion.ReadOnly = True
        Me.colDescripcion.Width = 98
        '
        'colCardinalidad
        '
        Me.colCardinalidad.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colCardinalidad.DataPropertyName = "cardinalidad"
        Me.colCardinalidad.HeaderText = "Cant"
        Me.colCardinalidad.Name = "colCardinalidad"
        Me.colCardinalidad.ReadOnly = True
        Me.colCardinalidad.Width = 59
        '
        'colColor
        '
        Me.colColor.HeaderText = "Color"
        Me.colColor.Name = "colColor"
        Me.colColor.ReadOnly = True
        Me.colColor.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colColor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colColor.Width = 63
        '
        'colImagen
        '
        Me.colImagen.HeaderText = "Imagen"
        Me.colImagen.Name = "colImagen"
        Me.colImagen.ReadOnly = True
        Me.colImagen.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colImagen.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colImagen.Width = 76
        '
        'colRecordatorio
        '
        Me.colRecordatorio.DataPropertyName = "recordatorio"
        Me.colRecordatorio.HeaderText = "Recordatorio"
        Me.colRecordatorio.Name = "colRecordatorio"
        Me.colRecordatorio.ReadOnly = True
        Me.colRecordatorio.Width = 105
        '
        'colDetalle
        '
        Me.colDetalle.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colDetalle.DataPropertyName = "vDetalleAdic"
        Me.colDetalle.HeaderText = "Detalle"
        Me.colDetalle.Name = "colDetalle"
        Me.colDetalle.ReadOnly = True
        Me.colDetalle.Width = 72
        '
        'cmsCaracteristica
        '
        Me.cmsCaracteristica.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNuevaCaract})
        Me.cmsCaracteristica.Name = "cmsCaracteristica"
        Me.cmsCaracteristica.Size = New System.Drawing.Size(109, 26)
        '
        'btnNuevaCaract
        '
        Me.btnNuevaCaract.Image = CType(resources.GetObject("btnNuevaCaract.Image"), System.Drawing.Image)
        Me.btnNuevaCaract.Name = "btnNuevaCaract"
        Me.btnNuevaCaract.Size = New System.Drawing.Size(108, 22)
        Me.btnNuevaCaract.Text = "Nueva"
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.Location = New System.Drawing.Point(528, 3)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(75, 23)
        Me.btnCerrar.TabIndex = 1
        Me.btnCerrar.Text = "Cancelar"
        Me.btnCerrar.UseVisualStyleBackColor = True
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAceptar.Location = New System.Drawing.Point(447, 3)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(75, 23)
        Me.btnAceptar.TabIndex = 0
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.txtBuscar, Me.btnBuscar})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(615, 25)
        Me.ToolStrip2.TabIndex = 0
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(45, 22)
        Me.ToolStripLabel1.Text = "Buscar:"
        '
        'txtBuscar
        '
        Me.txtBuscar.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBuscar.ForeColor = System.Drawing.Color.Black
        Me.txtBuscar.Name = "txtBuscar"
        Me.txtBuscar.Size = New System.Drawing.Size(200, 25)
        '
        'btnBuscar
        '
        Me.btnBuscar.Image = CType(resources.GetObject("btnBuscar.Image"), System.Drawing.Image)
        Me.btnBuscar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Size = New System.Drawing.Size(23, 22)
        '
        'gbxCaracteristica
        '
        Me.gbxCaracteristica.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxCaracteristica.Controls.Add(Me.flpControles)
        Me.gbxCaracteristica.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxCaracteristica.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxCaracteristica.Location = New System.Drawing.Point(7, 28)
        Me.gbxCaracteristica.Name = "gbxCaracteristica"
        Me.gbxCaracteristica.Size = New System.Drawing.Size(600, 400)
        Me.gbxCaracteristica.TabIndex = 0
        Me.gbxCaracteristica.TabStop = False
        Me.gbxCaracteristica.Text = "Característica"
        '
        'flpControles
        '
        Me.flpControles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flpControles.AutoScroll = True
        Me.flpControles.Controls.Add(Me.pnlCtrlTipo)
        Me.flpControles.Controls.Add(Me.pnlCtrlCardinalidad)
        Me.flpControles.Controls.Add(Me.pnlCtrlDescripcion)
        Me.flpControles.Controls.Add(Me.pnlCtrlOrden)
        Me.flpControles.Controls.Add(Me.pnlCtrlColor)
        Me.flpControles.Controls.Add(Me.pnlCtrlImagen)
        Me.flpControles.Controls.Add(Me.pnlCtrlRecordatorio)
        Me.flpControles.Controls.Add(Me.pnlCtrlgrupo)
        Me.flpControles.Controls.Add(Me.pnlCtrlAutorizacion)
        Me.flpControles.Controls.Add(Me.Panel1)
        Me.flpControles.Controls.Add(Me.pnlCtrlDetalle)
        Me.flpControles.Controls.Add(Me.pnlCtrlCampo)
        Me.flpControles.Location = New System.Drawing.Point(6, 20)
        Me.flpControles.Name = "flpControles"
        Me.flpControles.Size = New System.Drawing.Size(588, 374)
        Me.flpControles.TabIndex = 224
        '
        'pnlCtrlTipo
        '
        Me.pnlCtrlTipo.Controls.Add(Me.cbxTipo)
        Me.pnlCtrlTipo.Controls.Add(Me.Label3)
        Me.pnlCtrlTipo.Location = New System.Drawing.Point(3, 3)
        Me.pnlCtrlTipo.Name = "pnlCtrlTipo"
        Me.pnlCtrlTipo.Size = New System.Drawing.Size(578, 25)
        Me.pnlCtrlTipo.TabIndex = 225
        Me.pnlCtrlTipo.Tag = ""
        '
        'cbxTipo
        '
        Me.cbxTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipo.DropDownWidth = 250
        Me.cbxTipo.FormattingEnabled = True
        Me.cbxTipo.Location = New System.Drawing.Point(87, 4)
        Me.cbxTipo.Name = "cbxTipo"
        Me.cbxTipo.Size = New System.Drawing.Size(277, 21)
        Me.cbxTipo.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(45, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 91
        Me.Label3.Text = "Tipo:"
        '
        'pnlCtrlCardinalidad
        '
        Me.pnlCtrlCardinalidad.Controls.Add(Me.cbxCardinalidad)
        Me.pnlCtrlCardinalidad.Controls.Add(Me.Label7)
        Me.pnlCtrlCardinalidad.Location = New System.Drawing.Point(3, 34)
        Me.pnlCtrlCardinalidad.Name = "pnlCtrlCardinalidad"
        Me.pnlCtrlCardinalidad.Size = New System.Drawing.Size(578, 26)
        Me.pnlCtrlCardinalidad.TabIndex = 225
        Me.pnlCtrlCardinalidad.Tag = ""
        '
        'cbxCardinalidad
        '
        Me.cbxCardinalidad.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCardinalidad.DropDownWidth = 250
        Me.cbxCardinalidad.FormattingEnabled = True
        Me.cbxCardinalidad.Location = New System.Drawing.Point(87, 3)
        Me.cbxCardinalidad.Name = "cbxCardinalidad"
        Me.cbxCardinalidad.Size = New System.Drawing.Size(211, 21)
        Me.cbxCardinalidad.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(42, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 91
        Me.Label7.Text = "Cant:"
        '
        'pnlCtrlDescripcion
        '
        Me.pnlCtrlDescripcion.Controls.Add(Me.txtDescripcion)
        Me.pnlCtrlDescripcion.Controls.Add(Me.Label1)
        Me.pnlCtrlDescripcion.Location = New System.Drawing.Point(3, 66)
        Me.pnlCtrlDescripcion.Name = "pnlCtrlDescripcion"
        Me.pnlCtrlDescripcion.Size = New System.Drawing.Size(578, 27)
        Me.pnlCtrlDescripcion.TabIndex = 225
        Me.pnlCtrlDescripcion.Tag = ""
        '
        'txtDescripcion
        '
        Me.txtDescripcion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescripcion.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDescripcion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtDescripcion.Location = New System.Drawing.Point(87, 4)
        Me.txtDescripcion.Name = "txtDescripcion"
        Me.txtDescripcion.Size = New System.Drawing.Size(473, 20)
        Me.txtDescripcion.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 92
        Me.Label1.Text = "Descripción:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlCtrlOrden
        '
        Me.pnlCtrlOrden.Controls.Add(Me.lblOrden)
        Me.pnlCtrlOrden.Controls.Add(Me.nudOrden)
        Me.pnlCtrlOrden.Location = New System.Drawing.Point(3, 99)
        Me.pnlCtrlOrden.Name = "pnlCtrlOrden"
        Me.pnlCtrlOrden.Size = New System.Drawing.Size(132, 30)
        Me.pnlCtrlOrden.TabIndex = 225
        Me.pnlCtrlOrden.Tag = ""
        '
        'lblOrden
        '
        Me.lblOrden.AutoEllipsis = True
        Me.lblOrden.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrden.ForeColor = System.Drawing.Color.White
        Me.lblOrden.Location = New System.Drawing.Point(3, 3)
        Me.lblOrden.Name = "lblOrden"
        Me.lblOrden.Size = New System.Drawing.Size(78, 13)
        Me.lblOrden.TabIndex = 94
        Me.lblOrden.Text = "Orden:"
        Me.lblOrden.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nudOrden
        '
        Me.nudOrden.Location = New System.Drawing.Point(87, 0)
        Me.nudOrden.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudOrden.Name = "nudOrden"
        Me.nudOrden.Size = New System.Drawing.Size(38, 21)
        Me.nudOrden.TabIndex = 3
        Me.nudOrden.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'pnlCtrlColor
        '
        Me.pnlCtrlColor.Controls.Add(Me.Label4)
        Me.pnlCtrlColor.Controls.Add(Me.pnlColor)
        Me.pnlCtrlColor.Location = New System.Drawing.Point(141, 99)
        Me.pnlCtrlColor.Name = "pnlCtrlColor"
        Me.pnlCtrlColor.Size = New System.Drawing.Size(132, 22)
        Me.pnlCtrlColor.TabIndex = 225
        Me.pnlCtrlColor.Tag = ""
        '
        'Label4
        '
        Me.Label4.AutoEllipsis = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(3, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Color:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlColor
        '
        Me.pnlColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlColor.ContextMenuStrip = Me.cmsColor
        Me.pnlColor.Location = New System.Drawing.Point(87, 0)
        Me.pnlColor.Name = "pnlColor"
        Me.pnlColor.Size = New System.Drawing.Size(36, 19)
        Me.pnlColor.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.pnlColor, "Doble click para buscar color")
        '
        'cmsColor
        '
        Me.cmsColor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnQuitarColor})
        Me.cmsColor.Name = "cmsQuitar"
        Me.cmsColor.Size = New System.Drawing.Size(108, 26)
        '
        'btnQuitarColor
        '
        Me.btnQuitarColor.Image = CType(resources.GetObject("btnQuitarColor.Image"), System.Drawing.Image)
        Me.btnQuitarColor.Name = "btnQuitarColor"
        Me.btnQuitarColor.Size = New System.Drawing.Size(107, 22)
        Me.btnQuitarColor.Text = "Quitar"
        '
        'pnlCtrlImagen
        '
        Me.pnlCtrlImagen.Controls.Add(Me.Label2)
        Me.pnlCtrlImagen.Controls.Add(Me.pbxImagen)
        Me.pnlCtrlImagen.Location = New System.Drawing.Point(279, 99)
        Me.pnlCtrlImagen.Name = "pnlCtrlImagen"
        Me.pnlCtrlImagen.Size = New System.Drawing.Size(126, 34)
        Me.pnlCtrlImagen.TabIndex = 225
        Me.pnlCtrlImagen.Tag = ""
        '
        'Label2
        '
        Me.Label2.AutoEllipsis = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(3, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Imagen:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pbxImagen
        '
        Me.pbxImagen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbxImagen.ContextMenuStrip = Me.cmsImagen
        Me.pbxImagen.Location = New System.Drawing.Point(87, 0)
        Me.pbxImagen.Name = "pbxImagen"
        Me.pbxImagen.Size = New System.Drawing.Size(30, 30)
        Me.pbxImagen.TabIndex = 96
        Me.pbxImagen.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbxImagen, "Doble click para buscar imagen")
        '
        'cmsImagen
        '
        Me.cmsImagen.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnQuitarImagen})
        Me.cmsImagen.Name = "cmsImagen"
        Me.cmsImagen.Size = New System.Drawing.Size(108, 26)
        '
        'btnQuitarImagen
        '
        Me.btnQuitarImagen.Image = CType(resources.GetObject("btnQuitarImagen.Image"), System.Drawing.Image)
        Me.btnQuitarImagen.Name = "btnQuitarImagen"
        Me.btnQuitarImagen.Size = New System.Drawing.Size(107, 22)
        Me.btnQuitarImagen.Text = "Quitar"
        '
        'pnlCtrlRecordatorio
        '
        Me.pnlCtrlRecordatorio.Controls.Add(Me.Label5)
        Me.pnlCtrlRecordatorio.Controls.Add(Me.nudRecordatorio)
        Me.pnlCtrlRecordatorio.Controls.Add(Me.Label6)
        Me.pnlCtrlRecordatorio.Location = New System.Drawing.Point(411, 99)
        Me.pnlCtrlRecordatorio.Name = "pnlCtrlRecordatorio"
        Me.pnlCtrlRecordatorio.Size = New System.Drawing.Size(170, 22)
        Me.pnlCtrlRecordatorio.TabIndex = 225
        Me.pnlCtrlRecordatorio.Tag = ""
        '
        'Label5
        '
        Me.Label5.AutoEllipsis = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(-2, 2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 94
        Me.Label5.Text = "Recordatorio:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nudRecordatorio
        '
        Me.nudRecordatorio.Location = New System.Drawing.Point(87, 1)
        Me.nudRecordatorio.Name = "nudRecordatorio"
        Me.nudRecordatorio.Size = New System.Drawing.Size(38, 21)
        Me.nudRecordatorio.TabIndex = 6
        Me.nudRecordatorio.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(131, 2)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "días"
        '
        'pnlCtrlgrupo
        '
        Me.pnlCtrlgrupo.Controls.Add(Me.cbxGrupo)
        Me.pnlCtrlgrupo.Controls.Add(Me.cbxCaracteristicaRelacionada)
        Me.pnlCtrlgrupo.Controls.Add(Me.lblGrupo)
        Me.pnlCtrlgrupo.Controls.Add(Me.lblCaracteristicaRelacionada)
        Me.pnlCtrlgrupo.Location = New System.Drawing.Point(3, 139)
        Me.pnlCtrlgrupo.Name = "pnlCtrlgrupo"
        Me.pnlCtrlgrupo.Size = New System.Drawing.Size(578, 25)
        Me.pnlCtrlgrupo.TabIndex = 227
        Me.pnlCtrlgrupo.Tag = ""
        '
        'cbxGrupo
        '
        Me.cbxGrupo.Location = New System.Drawing.Point(86, 3)
        Me.cbxGrupo.Name = "cbxGrupo"
        Me.cbxGrupo.Size = New System.Drawing.Size(166, 20)
        Me.cbxGrupo.TabIndex = 101
        '
        'cbxCaracteristicaRelacionada
        '
        Me.cbxCaracteristicaRelacionada.Location = New System.Drawing.Point(344, 3)
        Me.cbxCaracteristicaRelacionada.Name = "cbxCaracteristicaRelacionada"
        Me.cbxCaracteristicaRelacionada.Size = New System.Drawing.Size(215, 20)
        Me.cbxCaracteristicaRelacionada.TabIndex = 0
        '
        'lblGrupo
        '
        Me.lblGrupo.AutoSize = True
        Me.lblGrupo.ForeColor = System.Drawing.Color.White
        Me.lblGrupo.Location = New System.Drawing.Point(34, 4)
        Me.lblGrupo.Name = "lblGrupo"
        Me.lblGrupo.Size = New System.Drawing.Size(47, 13)
        Me.lblGrupo.TabIndex = 100
        Me.lblGrupo.Text = "Grupo:"
        '
        'lblCaracteristicaRelacionada
        '
        Me.lblCaracteristicaRelacionada.AutoSize = True
        Me.lblCaracteristicaRelacionada.ForeColor = System.Drawing.Color.White
        Me.lblCaracteristicaRelacionada.Location = New System.Drawing.Point(258, 4)
        Me.lblCaracteristicaRelacionada.Name = "lblCaracteristicaRelacionada"
        Me.lblCaracteristicaRelacionada.Size = New System.Drawing.Size(81, 13)
        Me.lblCaracteristicaRelacionada.TabIndex = 99
        Me.lblCaracteristicaRelacionada.Text = "Relacionada:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ckbVisualizarImagen)
        Me.Panel1.Location = New System.Drawing.Point(307, 170)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(201, 26)
        Me.Panel1.TabIndex = 226
        '
        'ckbVisualizarImagen
        '
        Me.ckbVisualizarImagen.AutoSize = True
        Me.ckbVisualizarImagen.ForeColor = System.Drawing.Color.White
        Me.ckbVisualizarImagen.Location = New System.Drawing.Point(40, 3)
        Me.ckbVisualizarImagen.Name = "ckbVisualizarImagen"
        Me.ckbVisualizarImagen.Size = New System.Drawing.Size(129, 17)
        Me.ckbVisualizarImagen.TabIndex = 98
        Me.ckbVisualizarImagen.Text = "Visualizar Imagen"
        Me.ckbVisualizarImagen.UseVisualStyleBackColor = True
        '
        'pnlCtrlDetalle
        '
        Me.pnlCtrlDetalle.Controls.Add(Me.Label8)
        Me.pnlCtrlDetalle.Controls.Add(Me.txtDetalle)
        Me.pnlCtrlDetalle.Location = New System.Drawing.Point(3, 202)
        Me.pnlCtrlDetalle.Name = "pnlCtrlDetalle"
        Me.pnlCtrlDetalle.Size = New System.Drawing.Size(578, 50)
        Me.pnlCtrlDetalle.TabIndex = 225
        Me.pnlCtrlDetalle.Tag = ""
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(29, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 94
        Me.Label8.Text = "Detalle:"
        '
        'txtDetalle
        '
        Me.txtDetalle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDetalle.Location = New System.Drawing.Point(87, 0)
        Me.txtDetalle.Multiline = True
        Me.txtDetalle.Name = "txtDetalle"
        Me.txtDetalle.Size = New System.Drawing.Size(473, 47)
        Me.txtDetalle.TabIndex = 97
        '
        'pnlCtrlCampo
        '
        Me.pnlCtrlCampo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCtrlCampo.Controls.Add(Me.lblTitCampos)
        Me.pnlCtrlCampo.Controls.Add(Me.spcCampo)
        Me.pnlCtrlCampo.Controls.Add(Me.dgvCampos)
        Me.pnlCtrlCampo.Controls.Add(Me.btnCampo)
        Me.pnlCtrlCampo.Location = New System.Drawing.Point(3, 258)
        Me.pnlCtrlCampo.Name = "pnlCtrlCampo"
        Me.pnlCtrlCampo.Size = New System.Drawing.Size(578, 106)
        Me.pnlCtrlCampo.TabIndex = 0
        '
        'lblTitCampos
        '
        Me.lblTitCampos.AutoSize = True
        Me.lblTitCampos.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitCampos.ForeColor = System.Drawing.Color.White
        Me.lblTitCampos.Location = New System.Drawing.Point(22, 7)
        Me.lblTitCampos.Name = "lblTitCampos"
        Me.lblTitCampos.Size = New System.Drawing.Size(59, 13)
        Me.lblTitCampos.TabIndex = 94
        Me.lblTitCampos.Text = "Campos:"
        '
        'spcCampo
        '
        Me.spcCampo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spcCampo.Location = New System.Drawing.Point(87, 3)
        Me.spcCampo.Name = "spcCampo"
        '
        'spcCampo.Panel1
        '
        Me.spcCampo.Panel1.Controls.Add(Me.cbxTipoCampo)
        Me.spcCampo.Panel1.Controls.Add(Me.txtTextoCampo)
        Me.spcCampo.Panel1.Controls.Add(Me.txtNombreCampo)
        '
        'spcCampo.Panel2
        '
        Me.spcCampo.Panel2.Controls.Add(Me.txtEnumeradoCampo)
        Me.spcCampo.Size = New System.Drawing.Size(445, 22)
        Me.spcCampo.SplitterDistance = 303
        Me.spcCampo.TabIndex = 0
        '
        'cbxTipoCampo
        '
        Me.cbxTipoCampo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxTipoCampo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipoCampo.FormattingEnabled = True
        Me.cbxTipoCampo.Location = New System.Drawing.Point(198, 1)
        Me.cbxTipoCampo.Name = "cbxTipoCampo"
        Me.cbxTipoCampo.Size = New System.Drawing.Size(102, 21)
        Me.cbxTipoCampo.TabIndex = 2
        '
        'txtTextoCampo
        '
        Me.txtTextoCampo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTextoCampo.Location = New System.Drawing.Point(109, 2)
        Me.txtTextoCampo.Name = "txtTextoCampo"
        Me.txtTextoCampo.Size = New System.Drawing.Size(83, 21)
        Me.txtTextoCampo.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtTextoCampo, "Texto a mostrar")
        '
        'txtNombreCampo
        '
        Me.txtNombreCampo.Location = New System.Drawing.Point(3, 2)
        Me.txtNombreCampo.Name = "txtNombreCampo"
        Me.txtNombreCampo.Size = New System.Drawing.Size(100, 21)
        Me.txtNombreCampo.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtNombreCampo, "Nombre sin espacios")
        '
        'txtEnumeradoCampo
        '
        Me.txtEnumeradoCampo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEnumeradoCampo.Location = New System.Drawing.Point(3, 1)
        Me.txtEnumeradoCampo.Name = "txtEnumeradoCampo"
        Me.txtEnumeradoCampo.Size = New System.Drawing.Size(132, 21)
        Me.txtEnumeradoCampo.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtEnumeradoCampo, "Valores separados por ""|""")
        '
        'dgvCampos
        '
        Me.dgvCampos.AllowUserToAddRows = False
        Me.dgvCampos.AllowUserToDeleteRows = False
        Me.dgvCampos.AllowUserToResizeRows = False
        Me.dgvCampos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvCampos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvCampos.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvCampos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCampos.ColumnHeadersVisible = False
        Me.dgvCampos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCampQuitar, Me.colCampModificar, Me.colCampo, Me.colCampNombre})
        Me.dgvCampos.Location = New System.Drawing.Point(87, 29)
        Me.dgvCampos.MultiSelect = False
        Me.dgvCampos.Name = "dgvCampos"
        Me.dgvCampos.ReadOnly = True
        Me.dgvCampos.RowHeadersVisible = False
        Me.dgvCampos.Size = New System.Drawing.Size(473, 74)
        Me.dgvCampos.TabIndex = 2
        '
        'colCampQuitar
        '
        Me.colCampQuitar.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colCampQuitar.HeaderText = ""
        Me.colCampQuitar.Name = "colCampQuitar"
        Me.colCampQuitar.ReadOnly = True
        Me.colCampQuitar.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colCampQuitar.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colCampQuitar.ToolTipText = "Quitar"
        Me.colCampQuitar.Width = 5
        '
        'colCampModificar
        '
        Me.colCampModificar.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colCampModificar.HeaderText = ""
        Me.colCampModificar.Name = "colCampModificar"
        Me.colCampModificar.ReadOnly = True
        Me.colCampModificar.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colCampModificar.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colCampModificar.ToolTipText = "Modificar"
        Me.colCampModificar.Width = 5
        '
        'colCampo
        '
        Me.colCampo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colCampo.DataPropertyName = "vDetalleCampoAdic"
        Me.colCampo.HeaderText = "Campo"
        Me.colCampo.Name = "colCampo"
        Me.colCampo.ReadOnly = True
        Me.colCampo.Width = 5
        '
        'colCampNombre
        '
        Me.colCampNombre.DataPropertyName = "nombre_campo"
        Me.colCampNombre.HeaderText = "Nombre"
        Me.colCampNombre.Name = "colCampNombre"
        Me.colCampNombre.ReadOnly = True
        Me.colCampNombre.Visible = False
        Me.colCampNombre.Width = 5
        '
        'btnCampo
        '
        Me.btnCampo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCampo.Location = New System.Drawing.Point(535, 1)
        Me.btnCampo.Name = "btnCampo"
        Me.btnCampo.Size = New System.Drawing.Size(26, 26)
        Me.btnCampo.TabIndex = 1
        Me.btnCampo.Tag = "AGREGAR"
        Me.btnCampo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnCampo, "Agregar Campo")
        Me.btnCampo.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNuevo, Me.btnModificar, Me.btnEliminar, Me.btnGuardar, Me.btnCancelar})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(615, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnNuevo
        '
        Me.btnNuevo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnNuevo.Image = CType(resources.GetObject("btnNuevo.Image"), System.Drawing.Image)
        Me.btnNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNuevo.Name = "btnNuevo"
        Me.btnNuevo.Size = New System.Drawing.Size(62, 22)
        Me.btnNuevo.Text = "Nuevo"
        '
        'btnModificar
        '
        Me.btnModificar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnModificar.Image = CType(resources.GetObject("btnModificar.Image"), System.Drawing.Image)
        Me.btnModificar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnModificar.Name = "btnModificar"
        Me.btnModificar.Size = New System.Drawing.Size(78, 22)
        Me.btnModificar.Text = "Modificar"
        '
        'btnEliminar
        '
        Me.btnEliminar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEliminar.Image = CType(resources.GetObject("btnEliminar.Image"), System.Drawing.Image)
        Me.btnEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEliminar.Name = "btnEliminar"
        Me.btnEliminar.Size = New System.Drawing.Size(86, 22)
        Me.btnEliminar.Text = "Dar de Baja"
        '
        'btnGuardar
        '
        Me.btnGuardar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnGuardar.Image = CType(resources.GetObject("btnGuardar.Image"), System.Drawing.Image)
        Me.btnGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(69, 22)
        Me.btnGuardar.Text = "Guardar"
        '
        'btnCancelar
        '
        Me.btnCancelar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(73, 22)
        Me.btnCancelar.Text = "Cancelar"
        '
        'chkAutorizacion
        '
        Me.chkAutorizacion.AutoSize = True
        Me.chkAutorizacion.ForeColor = System.Drawing.Color.White
        Me.chkAutorizacion.Location = New System.Drawing.Point(6, 1)
        Me.chkAutorizacion.Name = "chkAutorizacion"
        Me.chkAutorizacion.Size = New System.Drawing.Size(263, 17)
        Me.chkAutorizacion.TabIndex = 99
        Me.chkAutorizacion.Text = "Requiere Autorización para ser Finalizada"
        Me.chkAutorizacion.UseVisualStyleBackColor = True
        '
        'pnlCtrlAutorizacion
        '
        Me.pnlCtrlAutorizacion.Controls.Add(Me.chkAutorizacion)
        Me.pnlCtrlAutorizacion.Location = New System.Drawing.Point(3, 170)
        Me.pnlCtrlAutorizacion.Name = "pnlCtrlAutorizacion"
        Me.pnlCtrlAutorizacion.Size = New System.Drawing.Size(298, 21)
        Me.pnlCtrlAutorizacion.TabIndex = 100
        '
        'FrmCaracteristica
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(615, 649)
        Me.Controls.Add(Me.spcTodo)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 360)
        Me.Name = "FrmCaracteristica"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Características"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcTodo.Panel1.ResumeLayout(False)
        Me.spcTodo.Panel1.PerformLayout()
        Me.spcTodo.Panel2.ResumeLayout(False)
        Me.spcTodo.Panel2.PerformLayout()
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcTodo.ResumeLayout(False)
        Me.spcArriba.Panel1.ResumeLayout(False)
        Me.spcArriba.Panel2.ResumeLayout(False)
        CType(Me.spcArriba, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcArriba.ResumeLayout(False)
        CType(Me.dgvCaracteristicas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsCaracteristica.ResumeLayout(False)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.gbxCaracteristica.ResumeLayout(False)
        Me.flpControles.ResumeLayout(False)
        Me.pnlCtrlTipo.ResumeLayout(False)
        Me.pnlCtrlTipo.PerformLayout()
        Me.pnlCtrlCardinalidad.ResumeLayout(False)
        Me.pnlCtrlCardinalidad.PerformLayout()
        Me.pnlCtrlDescripcion.ResumeLayout(False)
        Me.pnlCtrlDescripcion.PerformLayout()
        Me.pnlCtrlOrden.ResumeLayout(False)
        CType(Me.nudOrden, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCtrlColor.ResumeLayout(False)
        Me.cmsColor.ResumeLayout(False)
        Me.pnlCtrlImagen.ResumeLayout(False)
        CType(Me.pbxImagen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsImagen.ResumeLayout(False)
        Me.pnlCtrlRecordatorio.ResumeLayout(False)
        Me.pnlCtrlRecordatorio.PerformLayout()
        CType(Me.nudRecordatorio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCtrlgrupo.ResumeLayout(False)
        Me.pnlCtrlgrupo.PerformLayout()
        CType(Me.cbxGrupo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxCaracteristicaRelacionada, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlCtrlDetalle.ResumeLayout(False)
        Me.pnlCtrlDetalle.PerformLayout()
        Me.pnlCtrlCampo.ResumeLayout(False)
        Me.pnlCtrlCampo.PerformLayout()
        Me.spcCampo.Panel1.ResumeLayout(False)
        Me.spcCampo.Panel1.PerformLayout()
        Me.spcCampo.Panel2.ResumeLayout(False)
        Me.spcCampo.Panel2.PerformLayout()
        CType(Me.spcCampo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcCampo.ResumeLayout(False)
        CType(Me.dgvCampos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.pnlCtrlAutorizacion.ResumeLayout(False)
        Me.pnlCtrlAutorizacion.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents spcTodo As SplitContainer
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents txtBuscar As ToolStripTextBox
    Friend WithEvents btnBuscar As ToolStripButton
    Friend WithEvents gbxCaracteristica As GroupBox
    Friend WithEvents cbxTipo As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtDescripcion As TextBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents btnNuevo As ToolStripButton
    Friend WithEvents btnModificar As ToolStripButton
    Friend WithEvents btnEliminar As ToolStripButton
    Friend WithEvents btnGuardar As ToolStripButton
    Friend WithEvents btnCancelar As ToolStripButton
    Friend WithEvents spcArriba As SplitContainer
    Friend WithEvents dgvCaracteristicas As DataGridView
    Friend WithEvents btnCerrar As Button
    Friend WithEvents btnAceptar As Button
    Friend WithEvents cmsCaracteristica As ContextMenuStrip
    Friend WithEvents btnNuevaCaract As ToolStripMenuItem
    Friend WithEvents nudOrden As NumericUpDown
    Friend WithEvents lblOrden As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents pnlColor As Panel
    Friend WithEvents pbxImagen As PictureBox
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents nudRecordatorio As NumericUpDown
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents cmsColor As ContextMenuStrip
    Friend WithEvents btnQuitarColor As ToolStripMenuItem
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents cmsImagen As ContextMenuStrip
    Friend WithEvents btnQuitarImagen As ToolStripMenuItem
    Friend WithEvents cbxCardinalidad As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtDetalle As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents flpControles As FlowLayoutPanel
    Friend WithEvents pnlCtrlOrden As Panel
    Friend WithEvents pnlCtrlColor As Panel
    Friend WithEvents pnlCtrlImagen As Panel
    Friend WithEvents pnlCtrlRecordatorio As Panel
    Friend WithEvents pnlCtrlDetalle As Panel
    Friend WithEvents pnlCtrlTipo As Panel
    Friend WithEvents pnlCtrlCardinalidad As Panel
    Friend WithEvents pnlCtrlDescripcion As Panel
    Friend WithEvents cbxBusBaja As ComboBox
    Friend WithEvents colOrden As DataGridViewTextBoxColumn
    Friend WithEvents colTipo As DataGridViewTextBoxColumn
    Friend WithEvents colDescripcion As DataGridViewTextBoxColumn
    Friend WithEvents colCardinalidad As DataGridViewTextBoxColumn
    Friend WithEvents colColor As DataGridViewImageColumn
    Friend WithEvents colImagen As DataGridViewImageColumn
    Friend WithEvents colRecordatorio As DataGridViewTextBoxColumn
    Friend WithEvents colDetalle As DataGridViewTextBoxColumn
    Friend WithEvents pnlCtrlCampo As Panel
    Friend WithEvents cbxTipoCampo As ComboBox
    Friend WithEvents btnCampo As Button
    Friend WithEvents txtEnumeradoCampo As TextBox
    Friend WithEvents dgvCampos As DataGridView
    Friend WithEvents lblTitCampos As Label
    Friend WithEvents spcCampo As SplitContainer
    Friend WithEvents txtTextoCampo As TextBox
    Friend WithEvents txtNombreCampo As TextBox
    Friend WithEvents colCampQuitar As DataGridViewImageColumn
    Friend WithEvents colCampModificar As DataGridViewImageColumn
    Friend WithEvents colCampo As DataGridViewTextBoxColumn
    Friend WithEvents colCampNombre As DataGridViewTextBoxColumn
    Friend WithEvents ckbVisualizarImagen As CheckBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents cbxCaracteristicaRelacionada As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents lblCaracteristicaRelacionada As Label
    Friend WithEvents lblGrupo As Label
    Friend WithEvents cbxGrupo As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents pnlCtrlgrupo As Panel
    Friend WithEvents chkAutorizacion As CheckBox
    Friend WithEvents pnlCtrlAutorizacion As Panel
End Class
