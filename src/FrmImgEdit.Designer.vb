<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImgEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmImgEdit))
        Me.picImagen = New System.Windows.Forms.PictureBox()
        Me.lblX = New System.Windows.Forms.Label()
        Me.lblY = New System.Windows.Forms.Label()
        Me.cmtLbl = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnQuitarLbl = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCentrar = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnAlinearIzquierda = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnAlinearDerecha = New System.Windows.Forms.ToolStripMenuItem()
        Me.spcTodo = New System.Windows.Forms.SplitContainer()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.tsImagen = New System.Windows.Forms.ToolStrip()
        Me.btnAgregar = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ApellidoYNombreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EtcToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnQuitarLabels = New System.Windows.Forms.ToolStripButton()
        Me.btnPreview = New System.Windows.Forms.ToolStripButton()
        Me.btnUrl = New System.Windows.Forms.ToolStripButton()
        Me.UcBarraFormato1 = New UC_BarraFormato.UCBarraFormato()
        Me.tsGuardarCancelar = New System.Windows.Forms.ToolStrip()
        Me.btnGuardar = New System.Windows.Forms.ToolStripButton()
        Me.btnCancelar = New System.Windows.Forms.ToolStripButton()
        Me.tmrPreview = New System.Windows.Forms.Timer(Me.components)
        Me.btnAgregarUrl = New System.Windows.Forms.ToolStripButton()
        CType(Me.picImagen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmtLbl.SuspendLayout()
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcTodo.Panel1.SuspendLayout()
        Me.spcTodo.Panel2.SuspendLayout()
        Me.spcTodo.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.tsImagen.SuspendLayout()
        Me.tsGuardarCancelar.SuspendLayout()
        Me.SuspendLayout()
        '
        'picImagen
        '
        Me.picImagen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picImagen.Image = CType(resources.GetObject("picImagen.Image"), System.Drawing.Image)
        Me.picImagen.Location = New System.Drawing.Point(0, 0)
        Me.picImagen.Name = "picImagen"
        Me.picImagen.Size = New System.Drawing.Size(589, 348)
        Me.picImagen.TabIndex = 1
        Me.picImagen.TabStop = False
        '
        'lblX
        '
        Me.lblX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblX.AutoSize = True
        Me.lblX.Location = New System.Drawing.Point(510, 359)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(22, 13)
        Me.lblX.TabIndex = 2
        Me.lblX.Text = "0.0"
        '
        'lblY
        '
        Me.lblY.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblY.AutoSize = True
        Me.lblY.Location = New System.Drawing.Point(555, 359)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(22, 13)
        Me.lblY.TabIndex = 3
        Me.lblY.Text = "0.0"
        '
        'cmtLbl
        '
        Me.cmtLbl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnQuitarLbl, Me.btnCentrar, Me.btnAlinearIzquierda, Me.btnAlinearDerecha})
        Me.cmtLbl.Name = "cmtLbl"
        Me.cmtLbl.Size = New System.Drawing.Size(184, 92)
        '
        'btnQuitarLbl
        '
        Me.btnQuitarLbl.Name = "btnQuitarLbl"
        Me.btnQuitarLbl.Size = New System.Drawing.Size(183, 22)
        Me.btnQuitarLbl.Text = "Quitar"
        '
        'btnCentrar
        '
        Me.btnCentrar.Name = "btnCentrar"
        Me.btnCentrar.Size = New System.Drawing.Size(183, 22)
        Me.btnCentrar.Text = "Centrar"
        '
        'btnAlinearIzquierda
        '
        Me.btnAlinearIzquierda.Name = "btnAlinearIzquierda"
        Me.btnAlinearIzquierda.Size = New System.Drawing.Size(183, 22)
        Me.btnAlinearIzquierda.Text = "Alinear a la Izquierda"
        '
        'btnAlinearDerecha
        '
        Me.btnAlinearDerecha.Name = "btnAlinearDerecha"
        Me.btnAlinearDerecha.Size = New System.Drawing.Size(183, 22)
        Me.btnAlinearDerecha.Text = "Alinear a la Derecha"
        '
        'spcTodo
        '
        Me.spcTodo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcTodo.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spcTodo.IsSplitterFixed = True
        Me.spcTodo.Location = New System.Drawing.Point(0, 0)
        Me.spcTodo.Name = "spcTodo"
        Me.spcTodo.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcTodo.Panel1
        '
        Me.spcTodo.Panel1.Controls.Add(Me.FlowLayoutPanel1)
        '
        'spcTodo.Panel2
        '
        Me.spcTodo.Panel2.Controls.Add(Me.picImagen)
        Me.spcTodo.Size = New System.Drawing.Size(589, 381)
        Me.spcTodo.SplitterDistance = 25
        Me.spcTodo.SplitterWidth = 8
        Me.spcTodo.TabIndex = 6
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.tsImagen)
        Me.FlowLayoutPanel1.Controls.Add(Me.UcBarraFormato1)
        Me.FlowLayoutPanel1.Controls.Add(Me.tsGuardarCancelar)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(589, 29)
        Me.FlowLayoutPanel1.TabIndex = 6
        '
        'tsImagen
        '
        Me.tsImagen.BackColor = System.Drawing.SystemColors.Control
        Me.tsImagen.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAgregar, Me.btnQuitarLabels, Me.btnPreview, Me.btnUrl})
        Me.tsImagen.Location = New System.Drawing.Point(0, 0)
        Me.tsImagen.Name = "tsImagen"
        Me.tsImagen.Size = New System.Drawing.Size(168, 25)
        Me.tsImagen.TabIndex = 0
        Me.tsImagen.Text = "ToolStrip1"
        '
        'btnAgregar
        '
        Me.btnAgregar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ApellidoYNombreToolStripMenuItem, Me.EtcToolStripMenuItem})
        Me.btnAgregar.Image = CType(resources.GetObject("btnAgregar.Image"), System.Drawing.Image)
        Me.btnAgregar.Name = "btnAgregar"
        Me.btnAgregar.Size = New System.Drawing.Size(78, 22)
        Me.btnAgregar.Text = "Agregar"
        '
        'ApellidoYNombreToolStripMenuItem
        '
        Me.ApellidoYNombreToolStripMenuItem.Name = "ApellidoYNombreToolStripMenuItem"
        Me.ApellidoYNombreToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.ApellidoYNombreToolStripMenuItem.Text = "Apellido y Nombre"
        '
        'EtcToolStripMenuItem
        '
        Me.EtcToolStripMenuItem.Name = "EtcToolStripMenuItem"
        Me.EtcToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.EtcToolStripMenuItem.Text = "etc"
        '
        'btnQuitarLabels
        '
        Me.btnQuitarLabels.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnQuitarLabels.Image = CType(resources.GetObject("btnQuitarLabels.Image"), System.Drawing.Image)
        Me.btnQuitarLabels.Name = "btnQuitarLabels"
        Me.btnQuitarLabels.Size = New System.Drawing.Size(23, 22)
        Me.btnQuitarLabels.Text = "Eliminar todas las variables"
        '
        'btnPreview
        '
        Me.btnPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPreview.Image = CType(resources.GetObject("btnPreview.Image"), System.Drawing.Image)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(23, 22)
        Me.btnPreview.Text = "Previsualizar"
        '
        'btnUrl
        '
        Me.btnUrl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnUrl.Image = CType(resources.GetObject("btnUrl.Image"), System.Drawing.Image)
        Me.btnUrl.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnUrl.Name = "btnUrl"
        Me.btnUrl.Size = New System.Drawing.Size(32, 22)
        Me.btnUrl.Text = "URL"
        '
        'UcBarraFormato1
        '
        Me.UcBarraFormato1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcBarraFormato1.Location = New System.Drawing.Point(168, 0)
        Me.UcBarraFormato1.Margin = New System.Windows.Forms.Padding(0)
        Me.UcBarraFormato1.Name = "UcBarraFormato1"
        Me.UcBarraFormato1.NombrePropiedadColor = Nothing
        Me.UcBarraFormato1.NombrePropiedadFuente = Nothing
        Me.UcBarraFormato1.PropiedadColor = System.Drawing.Color.Empty
        Me.UcBarraFormato1.PropiedadFuente = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.UcBarraFormato1.Size = New System.Drawing.Size(269, 27)
        Me.UcBarraFormato1.TabIndex = 1
        '
        'tsGuardarCancelar
        '
        Me.tsGuardarCancelar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tsGuardarCancelar.AutoSize = False
        Me.tsGuardarCancelar.Dock = System.Windows.Forms.DockStyle.None
        Me.tsGuardarCancelar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnGuardar, Me.btnCancelar})
        Me.tsGuardarCancelar.Location = New System.Drawing.Point(437, 0)
        Me.tsGuardarCancelar.Name = "tsGuardarCancelar"
        Me.tsGuardarCancelar.Size = New System.Drawing.Size(74, 25)
        Me.tsGuardarCancelar.TabIndex = 2
        Me.tsGuardarCancelar.Text = "ToolStrip1"
        '
        'btnGuardar
        '
        Me.btnGuardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnGuardar.Image = CType(resources.GetObject("btnGuardar.Image"), System.Drawing.Image)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(23, 22)
        Me.btnGuardar.Text = "Guardar"
        '
        'btnCancelar
        '
        Me.btnCancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(23, 22)
        Me.btnCancelar.Text = "Salir"
        '
        'tmrPreview
        '
        Me.tmrPreview.Interval = 50
        '
        'btnAgregarUrl
        '
        Me.btnAgregarUrl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAgregarUrl.Image = CType(resources.GetObject("btnAgregarUrl.Image"), System.Drawing.Image)
        Me.btnAgregarUrl.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAgregarUrl.Name = "btnAgregarUrl"
        Me.btnAgregarUrl.Size = New System.Drawing.Size(23, 22)
        Me.btnAgregarUrl.Text = "Agregar Url"
        '
        'FrmImgEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 381)
        Me.Controls.Add(Me.lblY)
        Me.Controls.Add(Me.lblX)
        Me.Controls.Add(Me.spcTodo)
        Me.Name = "FrmImgEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Modificar Imagen"
        CType(Me.picImagen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmtLbl.ResumeLayout(False)
        Me.spcTodo.Panel1.ResumeLayout(False)
        Me.spcTodo.Panel2.ResumeLayout(False)
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcTodo.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.tsImagen.ResumeLayout(False)
        Me.tsImagen.PerformLayout()
        Me.tsGuardarCancelar.ResumeLayout(False)
        Me.tsGuardarCancelar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picImagen As System.Windows.Forms.PictureBox
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents cmtLbl As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnQuitarLbl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents spcTodo As System.Windows.Forms.SplitContainer
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsImagen As System.Windows.Forms.ToolStrip
    Friend WithEvents btnAgregar As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ApellidoYNombreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EtcToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnCancelar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnQuitarLabels As System.Windows.Forms.ToolStripButton
    Friend WithEvents UcBarraFormato1 As UC_BarraFormato.UCBarraFormato
    Friend WithEvents tsGuardarCancelar As System.Windows.Forms.ToolStrip
    Friend WithEvents tmrPreview As Timer
    Friend WithEvents btnAgregarUrl As ToolStripButton
    Friend WithEvents btnUrl As ToolStripButton
    Friend WithEvents btnCentrar As ToolStripMenuItem
    Friend WithEvents btnAlinearIzquierda As ToolStripMenuItem
    Friend WithEvents btnAlinearDerecha As ToolStripMenuItem
End Class
