<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPdfViewer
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
        pdfViewer = New Spire.PdfViewer.Forms.PdfViewer()
        lblTitulo = New Label()
        pbxDcha = New PictureBox()
        pbxIzq = New PictureBox()
        pnlTodo = New Panel()
        lklDescargar = New LinkLabel()
        CType(pbxDcha, ComponentModel.ISupportInitialize).BeginInit()
        CType(pbxIzq, ComponentModel.ISupportInitialize).BeginInit()
        pnlTodo.SuspendLayout()
        SuspendLayout()
        ' 
        ' pdfViewer
        ' 
        pdfViewer.Dock = DockStyle.Fill
        pdfViewer.FindTextHighLightColor = Color.FromArgb(CByte(200), CByte(153), CByte(193), CByte(218))
        pdfViewer.IgnoreCase = False
        pdfViewer.IsToolBarVisible = True
        pdfViewer.Location = New Point(0, 0)
        pdfViewer.Margin = New Padding(4, 4, 4, 4)
        pdfViewer.MultiPagesThreshold = 60
        pdfViewer.Name = "pdfViewer"
        pdfViewer.Size = New Size(929, 634)
        pdfViewer.TabIndex = 2
        pdfViewer.Text = "pdfViewer1"
        pdfViewer.Threshold = 60
        pdfViewer.ViewerBackgroundColor = Color.FromArgb(CByte(229), CByte(229), CByte(229))
        ' 
        ' lblTitulo
        ' 
        lblTitulo.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblTitulo.AutoEllipsis = True
        lblTitulo.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTitulo.Location = New Point(228, 11)
        lblTitulo.Margin = New Padding(4, 0, 4, 0)
        lblTitulo.Name = "lblTitulo"
        lblTitulo.Size = New Size(591, 27)
        lblTitulo.TabIndex = 7
        lblTitulo.Text = "(Imagen)"
        lblTitulo.TextAlign = ContentAlignment.TopCenter
        ' 
        ' pbxDcha
        ' 
        pbxDcha.Anchor = AnchorStyles.Right
        pbxDcha.Location = New Point(995, 15)
        pbxDcha.Margin = New Padding(4, 4, 4, 4)
        pbxDcha.Name = "pbxDcha"
        pbxDcha.Size = New Size(33, 661)
        pbxDcha.SizeMode = PictureBoxSizeMode.CenterImage
        pbxDcha.TabIndex = 5
        pbxDcha.TabStop = False
        ' 
        ' pbxIzq
        ' 
        pbxIzq.Anchor = AnchorStyles.Left
        pbxIzq.Location = New Point(16, 15)
        pbxIzq.Margin = New Padding(4, 4, 4, 4)
        pbxIzq.Name = "pbxIzq"
        pbxIzq.Size = New Size(33, 661)
        pbxIzq.SizeMode = PictureBoxSizeMode.CenterImage
        pbxIzq.TabIndex = 6
        pbxIzq.TabStop = False
        ' 
        ' pnlTodo
        ' 
        pnlTodo.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        pnlTodo.Controls.Add(lklDescargar)
        pnlTodo.Controls.Add(pdfViewer)
        pnlTodo.Location = New Point(57, 42)
        pnlTodo.Margin = New Padding(4, 4, 4, 4)
        pnlTodo.Name = "pnlTodo"
        pnlTodo.Size = New Size(929, 634)
        pnlTodo.TabIndex = 4
        ' 
        ' lklDescargar
        ' 
        lklDescargar.Anchor = AnchorStyles.Bottom
        lklDescargar.AutoSize = True
        lklDescargar.Location = New Point(421, 598)
        lklDescargar.Margin = New Padding(4, 0, 4, 0)
        lklDescargar.Name = "lklDescargar"
        lklDescargar.Size = New Size(74, 17)
        lklDescargar.TabIndex = 1
        lklDescargar.TabStop = True
        lklDescargar.Text = "Descargar"
        ' 
        ' FrmPdfViewer
        ' 
        AutoScaleDimensions = New SizeF(8F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1045, 690)
        Controls.Add(lblTitulo)
        Controls.Add(pbxDcha)
        Controls.Add(pbxIzq)
        Controls.Add(pnlTodo)
        Margin = New Padding(4, 4, 4, 4)
        Name = "FrmPdfViewer"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Ver Archivo PDF"
        WindowState = FormWindowState.Maximized
        CType(pbxDcha, ComponentModel.ISupportInitialize).EndInit()
        CType(pbxIzq, ComponentModel.ISupportInitialize).EndInit()
        pnlTodo.ResumeLayout(False)
        pnlTodo.PerformLayout()
        ResumeLayout(False)
    End Sub

    Private WithEvents pdfViewer As Spire.PdfViewer.Forms.PdfViewer
    Friend WithEvents lblTitulo As Label
    Friend WithEvents pbxDcha As PictureBox
    Friend WithEvents pbxIzq As PictureBox
    Friend WithEvents pnlTodo As Panel
    Friend WithEvents lklDescargar As LinkLabel
End Class
