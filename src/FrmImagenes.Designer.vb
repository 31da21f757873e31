<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImagenes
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
        Me.spcTodo = New System.Windows.Forms.SplitContainer()
        Me.btnImportar = New System.Windows.Forms.Button()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.lblTitTitulo = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.flpImagenes = New System.Windows.Forms.FlowLayoutPanel()
        Me.cbxBaja = New System.Windows.Forms.ComboBox()
        Me.lklNinguno = New System.Windows.Forms.LinkLabel()
        Me.lklTodos = New System.Windows.Forms.LinkLabel()
        Me.cmsImagen = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnExportarFoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificar = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarObservacion = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarCaracteristicas = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnBajaFoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnReactivarFoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnEliminarFoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnMover = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCopiarImagenes = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnVerPdf = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcTodo.Panel1.SuspendLayout()
        Me.spcTodo.Panel2.SuspendLayout()
        Me.spcTodo.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.cmsImagen.SuspendLayout()
        Me.SuspendLayout()
        '
        'spcTodo
        '
        Me.spcTodo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcTodo.Location = New System.Drawing.Point(0, 0)
        Me.spcTodo.Name = "spcTodo"
        Me.spcTodo.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcTodo.Panel1
        '
        Me.spcTodo.Panel1.Controls.Add(Me.btnImportar)
        Me.spcTodo.Panel1.Controls.Add(Me.lblTitulo)
        Me.spcTodo.Panel1.Controls.Add(Me.lblTitTitulo)
        '
        'spcTodo.Panel2
        '
        Me.spcTodo.Panel2.Controls.Add(Me.Panel1)
        Me.spcTodo.Panel2.Controls.Add(Me.cbxBaja)
        Me.spcTodo.Panel2.Controls.Add(Me.lklNinguno)
        Me.spcTodo.Panel2.Controls.Add(Me.lklTodos)
        Me.spcTodo.Size = New System.Drawing.Size(517, 448)
        Me.spcTodo.SplitterDistance = 84
        Me.spcTodo.SplitterWidth = 8
        Me.spcTodo.TabIndex = 0
        '
        'btnImportar
        '
        Me.btnImportar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportar.Location = New System.Drawing.Point(12, 50)
        Me.btnImportar.Name = "btnImportar"
        Me.btnImportar.Size = New System.Drawing.Size(115, 23)
        Me.btnImportar.TabIndex = 1
        Me.btnImportar.Text = "Importar"
        Me.btnImportar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnImportar.UseVisualStyleBackColor = True
        '
        'lblTitulo
        '
        Me.lblTitulo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitulo.AutoEllipsis = True
        Me.lblTitulo.Location = New System.Drawing.Point(71, 9)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(434, 28)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "(Código)"
        '
        'lblTitTitulo
        '
        Me.lblTitTitulo.AutoSize = True
        Me.lblTitTitulo.Location = New System.Drawing.Point(12, 9)
        Me.lblTitTitulo.Name = "lblTitTitulo"
        Me.lblTitTitulo.Size = New System.Drawing.Size(53, 13)
        Me.lblTitTitulo.TabIndex = 0
        Me.lblTitTitulo.Text = "Producto:"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.flpImagenes)
        Me.Panel1.Location = New System.Drawing.Point(0, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(514, 295)
        Me.Panel1.TabIndex = 5
        '
        'flpImagenes
        '
        Me.flpImagenes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flpImagenes.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flpImagenes.Location = New System.Drawing.Point(3, 3)
        Me.flpImagenes.Name = "flpImagenes"
        Me.flpImagenes.Size = New System.Drawing.Size(514, 295)
        Me.flpImagenes.TabIndex = 0
        '
        'cbxBaja
        '
        Me.cbxBaja.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxBaja.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBaja.FormattingEnabled = True
        Me.cbxBaja.Location = New System.Drawing.Point(138, 7)
        Me.cbxBaja.Name = "cbxBaja"
        Me.cbxBaja.Size = New System.Drawing.Size(121, 21)
        Me.cbxBaja.TabIndex = 4
        '
        'lklNinguno
        '
        Me.lklNinguno.AutoSize = True
        Me.lklNinguno.Location = New System.Drawing.Point(52, 10)
        Me.lklNinguno.Name = "lklNinguno"
        Me.lklNinguno.Size = New System.Drawing.Size(47, 13)
        Me.lklNinguno.TabIndex = 3
        Me.lklNinguno.TabStop = True
        Me.lklNinguno.Text = "Ninguna"
        '
        'lklTodos
        '
        Me.lklTodos.AutoSize = True
        Me.lklTodos.Location = New System.Drawing.Point(9, 10)
        Me.lklTodos.Name = "lklTodos"
        Me.lklTodos.Size = New System.Drawing.Size(37, 13)
        Me.lklTodos.TabIndex = 2
        Me.lklTodos.TabStop = True
        Me.lklTodos.Text = "Todas"
        '
        'cmsImagen
        '
        Me.cmsImagen.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmsImagen.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnExportarFoto, Me.btnModificar, Me.btnBajaFoto, Me.btnReactivarFoto, Me.btnEliminarFoto, Me.btnMover, Me.btnCopiarImagenes, Me.btnVerPdf})
        Me.cmsImagen.Name = "cmsImagen"
        Me.cmsImagen.Size = New System.Drawing.Size(166, 180)
        '
        'btnExportarFoto
        '
        Me.btnExportarFoto.Name = "btnExportarFoto"
        Me.btnExportarFoto.Size = New System.Drawing.Size(165, 22)
        Me.btnExportarFoto.Text = "Exportar"
        '
        'btnModificar
        '
        Me.btnModificar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnModificarObservacion, Me.btnModificarCaracteristicas})
        Me.btnModificar.Name = "btnModificar"
        Me.btnModificar.Size = New System.Drawing.Size(165, 22)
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
        Me.btnBajaFoto.Size = New System.Drawing.Size(165, 22)
        Me.btnBajaFoto.Text = "Dar de Baja"
        '
        'btnReactivarFoto
        '
        Me.btnReactivarFoto.Name = "btnReactivarFoto"
        Me.btnReactivarFoto.Size = New System.Drawing.Size(165, 22)
        Me.btnReactivarFoto.Text = "Reactivar"
        '
        'btnEliminarFoto
        '
        Me.btnEliminarFoto.Name = "btnEliminarFoto"
        Me.btnEliminarFoto.Size = New System.Drawing.Size(165, 22)
        Me.btnEliminarFoto.Text = "Eliminar"
        '
        'btnMover
        '
        Me.btnMover.Name = "btnMover"
        Me.btnMover.Size = New System.Drawing.Size(165, 22)
        Me.btnMover.Text = "Mover a posición"
        '
        'btnCopiarImagenes
        '
        Me.btnCopiarImagenes.Name = "btnCopiarImagenes"
        Me.btnCopiarImagenes.Size = New System.Drawing.Size(165, 22)
        Me.btnCopiarImagenes.Text = "Copiar Imágenes"
        '
        'btnVerPdf
        '
        Me.btnVerPdf.Name = "btnVerPdf"
        Me.btnVerPdf.Size = New System.Drawing.Size(165, 22)
        Me.btnVerPdf.Text = "Ver PDF"
        Me.btnVerPdf.Visible = False
        '
        'FrmImagenes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(517, 448)
        Me.Controls.Add(Me.spcTodo)
        Me.Name = "FrmImagenes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Imágenes"
        Me.spcTodo.Panel1.ResumeLayout(False)
        Me.spcTodo.Panel1.PerformLayout()
        Me.spcTodo.Panel2.ResumeLayout(False)
        Me.spcTodo.Panel2.PerformLayout()
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcTodo.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.cmsImagen.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents spcTodo As System.Windows.Forms.SplitContainer
    Friend WithEvents flpImagenes As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents lblTitTitulo As System.Windows.Forms.Label
    Friend WithEvents cmsImagen As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnModificar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnEliminarFoto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnExportarFoto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnModificarObservacion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lklNinguno As System.Windows.Forms.LinkLabel
    Friend WithEvents lklTodos As System.Windows.Forms.LinkLabel
    Friend WithEvents btnMover As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Protected Friend WithEvents btnImportar As System.Windows.Forms.Button
    Friend WithEvents btnModificarCaracteristicas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnBajaFoto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnReactivarFoto As System.Windows.Forms.ToolStripMenuItem
    Protected Friend WithEvents cbxBaja As System.Windows.Forms.ComboBox
    Friend WithEvents btnCopiarImagenes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnVerPdf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
