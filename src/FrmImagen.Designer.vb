<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImagen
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
        Me.pbxImagen = New System.Windows.Forms.PictureBox()
        Me.pnlTodo = New System.Windows.Forms.Panel()
        Me.splPrincipal = New System.Windows.Forms.SplitContainer()
        Me.pdfViewer = New Spire.PdfViewer.Forms.PdfViewer()
        Me.lklDescargar = New System.Windows.Forms.LinkLabel()
        Me.pbxIzq = New System.Windows.Forms.PictureBox()
        Me.pbxDcha = New System.Windows.Forms.PictureBox()
        Me.lblTitulo = New System.Windows.Forms.Label()
        CType(Me.pbxImagen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTodo.SuspendLayout()
        CType(Me.splPrincipal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splPrincipal.Panel1.SuspendLayout()
        Me.splPrincipal.Panel2.SuspendLayout()
        Me.splPrincipal.SuspendLayout()
        CType(Me.pbxIzq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxDcha, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbxImagen
        '
        Me.pbxImagen.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbxImagen.Location = New System.Drawing.Point(0, 0)
        Me.pbxImagen.Name = "pbxImagen"
        Me.pbxImagen.Size = New System.Drawing.Size(342, 514)
        Me.pbxImagen.TabIndex = 0
        Me.pbxImagen.TabStop = False
        '
        'pnlTodo
        '
        Me.pnlTodo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTodo.Controls.Add(Me.splPrincipal)
        Me.pnlTodo.Location = New System.Drawing.Point(31, 34)
        Me.pnlTodo.Name = "pnlTodo"
        Me.pnlTodo.Size = New System.Drawing.Size(722, 514)
        Me.pnlTodo.TabIndex = 1
        '
        'splPrincipal
        '
        Me.splPrincipal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.splPrincipal.Margin = New System.Windows.Forms.Padding(2)
        Me.splPrincipal.Name = "splPrincipal"
        '
        'splPrincipal.Panel1
        '
        Me.splPrincipal.Panel1.Controls.Add(Me.pbxImagen)
        '
        'splPrincipal.Panel2
        '
        Me.splPrincipal.Panel2.Controls.Add(Me.pdfViewer)
        Me.splPrincipal.Size = New System.Drawing.Size(722, 514)
        Me.splPrincipal.SplitterDistance = 342
        Me.splPrincipal.SplitterWidth = 3
        Me.splPrincipal.TabIndex = 2
        '
        'pdfViewer
        '
        Me.pdfViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pdfViewer.FindTextHighLightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(218, Byte), Integer))
        Me.pdfViewer.IgnoreCase = False
        Me.pdfViewer.IsToolBarVisible = True
        Me.pdfViewer.Location = New System.Drawing.Point(0, 0)
        Me.pdfViewer.MultiPagesThreshold = 60
        Me.pdfViewer.Name = "pdfViewer"
        Me.pdfViewer.Size = New System.Drawing.Size(377, 514)
        Me.pdfViewer.TabIndex = 3
        Me.pdfViewer.Text = "pdfViewer1"
        Me.pdfViewer.Threshold = 60
        Me.pdfViewer.ViewerBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer))
        '
        'lklDescargar
        '
        Me.lklDescargar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lklDescargar.AutoSize = True
        Me.lklDescargar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lklDescargar.Location = New System.Drawing.Point(343, 539)
        Me.lklDescargar.Name = "lklDescargar"
        Me.lklDescargar.Size = New System.Drawing.Size(74, 17)
        Me.lklDescargar.TabIndex = 1
        Me.lklDescargar.TabStop = True
        Me.lklDescargar.Text = "Descargar"
        '
        'pbxIzq
        '
        Me.pbxIzq.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.pbxIzq.Location = New System.Drawing.Point(-1, 108)
        Me.pbxIzq.Name = "pbxIzq"
        Me.pbxIzq.Size = New System.Drawing.Size(26, 345)
        Me.pbxIzq.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbxIzq.TabIndex = 2
        Me.pbxIzq.TabStop = False
        '
        'pbxDcha
        '
        Me.pbxDcha.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.pbxDcha.Location = New System.Drawing.Point(758, 108)
        Me.pbxDcha.Name = "pbxDcha"
        Me.pbxDcha.Size = New System.Drawing.Size(26, 345)
        Me.pbxDcha.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbxDcha.TabIndex = 2
        Me.pbxDcha.TabStop = False
        '
        'lblTitulo
        '
        Me.lblTitulo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitulo.AutoEllipsis = True
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.Location = New System.Drawing.Point(31, 9)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(722, 22)
        Me.lblTitulo.TabIndex = 3
        Me.lblTitulo.Text = "(Imagen)"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FrmImagen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.lklDescargar)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.pbxDcha)
        Me.Controls.Add(Me.pbxIzq)
        Me.Controls.Add(Me.pnlTodo)
        Me.KeyPreview = True
        Me.Name = "FrmImagen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Imagen"
        CType(Me.pbxImagen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTodo.ResumeLayout(False)
        Me.splPrincipal.Panel1.ResumeLayout(False)
        Me.splPrincipal.Panel2.ResumeLayout(False)
        CType(Me.splPrincipal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splPrincipal.ResumeLayout(False)
        CType(Me.pbxIzq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxDcha, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbxImagen As System.Windows.Forms.PictureBox
    Friend WithEvents pnlTodo As System.Windows.Forms.Panel
    Friend WithEvents pbxIzq As System.Windows.Forms.PictureBox
    Friend WithEvents pbxDcha As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents lklDescargar As System.Windows.Forms.LinkLabel
    Friend WithEvents splPrincipal As System.Windows.Forms.SplitContainer
    Private WithEvents pdfViewer As Spire.PdfViewer.Forms.PdfViewer
End Class
