<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCapturaImagenes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCapturaImagenes))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pbFoto = New System.Windows.Forms.PictureBox()
        Me.lblNumImg = New System.Windows.Forms.Label()
        Me.btnFotoConfirmar = New System.Windows.Forms.Button()
        Me.btnFotoDescartar = New System.Windows.Forms.Button()
        Me.pbxFotoPrev = New System.Windows.Forms.PictureBox()
        Me.pbxFotoNext = New System.Windows.Forms.PictureBox()
        Me.btnFotoCapturar = New System.Windows.Forms.Button()
        Me.btnFotoIniciar = New System.Windows.Forms.Button()
        Me.lblFotoQuitar = New System.Windows.Forms.LinkLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.erpError = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.btnFotoDetener = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.pbFoto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxFotoPrev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxFotoNext, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.erpError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.btnFotoDetener)
        Me.GroupBox1.Controls.Add(Me.pbFoto)
        Me.GroupBox1.Controls.Add(Me.lblNumImg)
        Me.GroupBox1.Controls.Add(Me.btnFotoConfirmar)
        Me.GroupBox1.Controls.Add(Me.btnFotoDescartar)
        Me.GroupBox1.Controls.Add(Me.pbxFotoPrev)
        Me.GroupBox1.Controls.Add(Me.pbxFotoNext)
        Me.GroupBox1.Controls.Add(Me.btnFotoCapturar)
        Me.GroupBox1.Controls.Add(Me.btnFotoIniciar)
        Me.GroupBox1.Controls.Add(Me.lblFotoQuitar)
        Me.GroupBox1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(594, 468)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Foto "
        '
        'pbFoto
        '
        Me.pbFoto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbFoto.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.pbFoto.Image = CType(resources.GetObject("pbFoto.Image"), System.Drawing.Image)
        Me.pbFoto.Location = New System.Drawing.Point(67, 19)
        Me.pbFoto.Name = "pbFoto"
        Me.pbFoto.Size = New System.Drawing.Size(466, 415)
        Me.pbFoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbFoto.TabIndex = 0
        Me.pbFoto.TabStop = False
        '
        'lblNumImg
        '
        Me.lblNumImg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNumImg.AutoEllipsis = True
        Me.lblNumImg.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumImg.Location = New System.Drawing.Point(88, 172)
        Me.lblNumImg.Name = "lblNumImg"
        Me.lblNumImg.Size = New System.Drawing.Size(426, 15)
        Me.lblNumImg.TabIndex = 18
        Me.lblNumImg.Text = "NumImg"
        Me.lblNumImg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNumImg.Visible = False
        '
        'btnFotoConfirmar
        '
        Me.btnFotoConfirmar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFotoConfirmar.Image = CType(resources.GetObject("btnFotoConfirmar.Image"), System.Drawing.Image)
        Me.btnFotoConfirmar.Location = New System.Drawing.Point(350, 440)
        Me.btnFotoConfirmar.Name = "btnFotoConfirmar"
        Me.btnFotoConfirmar.Size = New System.Drawing.Size(145, 22)
        Me.btnFotoConfirmar.TabIndex = 17
        Me.btnFotoConfirmar.UseVisualStyleBackColor = True
        Me.btnFotoConfirmar.Visible = False
        '
        'btnFotoDescartar
        '
        Me.btnFotoDescartar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.erpError.SetIconAlignment(Me.btnFotoDescartar, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.btnFotoDescartar.Image = CType(resources.GetObject("btnFotoDescartar.Image"), System.Drawing.Image)
        Me.btnFotoDescartar.Location = New System.Drawing.Point(106, 440)
        Me.btnFotoDescartar.Name = "btnFotoDescartar"
        Me.btnFotoDescartar.Size = New System.Drawing.Size(145, 22)
        Me.btnFotoDescartar.TabIndex = 17
        Me.btnFotoDescartar.UseVisualStyleBackColor = True
        Me.btnFotoDescartar.Visible = False
        '
        'pbxFotoPrev
        '
        Me.pbxFotoPrev.Image = CType(resources.GetObject("pbxFotoPrev.Image"), System.Drawing.Image)
        Me.pbxFotoPrev.Location = New System.Drawing.Point(37, 201)
        Me.pbxFotoPrev.Name = "pbxFotoPrev"
        Me.pbxFotoPrev.Size = New System.Drawing.Size(24, 24)
        Me.pbxFotoPrev.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxFotoPrev.TabIndex = 16
        Me.pbxFotoPrev.TabStop = False
        '
        'pbxFotoNext
        '
        Me.pbxFotoNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbxFotoNext.Image = CType(resources.GetObject("pbxFotoNext.Image"), System.Drawing.Image)
        Me.pbxFotoNext.Location = New System.Drawing.Point(539, 201)
        Me.pbxFotoNext.Name = "pbxFotoNext"
        Me.pbxFotoNext.Size = New System.Drawing.Size(24, 24)
        Me.pbxFotoNext.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxFotoNext.TabIndex = 15
        Me.pbxFotoNext.TabStop = False
        '
        'btnFotoCapturar
        '
        Me.btnFotoCapturar.Image = CType(resources.GetObject("btnFotoCapturar.Image"), System.Drawing.Image)
        Me.btnFotoCapturar.Location = New System.Drawing.Point(6, 75)
        Me.btnFotoCapturar.Name = "btnFotoCapturar"
        Me.btnFotoCapturar.Size = New System.Drawing.Size(41, 33)
        Me.btnFotoCapturar.TabIndex = 3
        Me.btnFotoCapturar.UseVisualStyleBackColor = True
        Me.btnFotoCapturar.Visible = False
        '
        'btnFotoIniciar
        '
        Me.btnFotoIniciar.Image = CType(resources.GetObject("btnFotoIniciar.Image"), System.Drawing.Image)
        Me.btnFotoIniciar.Location = New System.Drawing.Point(6, 36)
        Me.btnFotoIniciar.Name = "btnFotoIniciar"
        Me.btnFotoIniciar.Size = New System.Drawing.Size(41, 33)
        Me.btnFotoIniciar.TabIndex = 1
        Me.btnFotoIniciar.UseVisualStyleBackColor = True
        '
        'lblFotoQuitar
        '
        Me.lblFotoQuitar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFotoQuitar.AutoSize = True
        Me.lblFotoQuitar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFotoQuitar.ForeColor = System.Drawing.Color.White
        Me.lblFotoQuitar.Location = New System.Drawing.Point(545, 19)
        Me.lblFotoQuitar.Name = "lblFotoQuitar"
        Me.lblFotoQuitar.Size = New System.Drawing.Size(40, 15)
        Me.lblFotoQuitar.TabIndex = 0
        Me.lblFotoQuitar.TabStop = True
        Me.lblFotoQuitar.Text = "Quitar"
        '
        'Timer1
        '
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAceptar.Location = New System.Drawing.Point(438, 475)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(75, 22)
        Me.btnAceptar.TabIndex = 45
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        Me.btnAceptar.Visible = False
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.Location = New System.Drawing.Point(519, 475)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 22)
        Me.btnCancelar.TabIndex = 46
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'erpError
        '
        Me.erpError.ContainerControl = Me
        '
        'btnFotoDetener
        '
        Me.btnFotoDetener.Image = CType(resources.GetObject("btnFotoDetener.Image"), System.Drawing.Image)
        Me.btnFotoDetener.Location = New System.Drawing.Point(6, 114)
        Me.btnFotoDetener.Name = "btnFotoDetener"
        Me.btnFotoDetener.Size = New System.Drawing.Size(41, 33)
        Me.btnFotoDetener.TabIndex = 20
        Me.btnFotoDetener.UseVisualStyleBackColor = True
        Me.btnFotoDetener.Visible = False
        '
        'FrmCapturaImagenes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.WindowFrame
        Me.ClientSize = New System.Drawing.Size(594, 502)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmCapturaImagenes"
        Me.Text = "Capturar Imágenes"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.pbFoto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxFotoPrev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxFotoNext, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.erpError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblNumImg As System.Windows.Forms.Label
    Friend WithEvents btnFotoConfirmar As System.Windows.Forms.Button
    Friend WithEvents btnFotoDescartar As System.Windows.Forms.Button
    Friend WithEvents pbxFotoPrev As System.Windows.Forms.PictureBox
    Friend WithEvents pbxFotoNext As System.Windows.Forms.PictureBox
    Friend WithEvents btnFotoCapturar As System.Windows.Forms.Button
    Friend WithEvents btnFotoIniciar As System.Windows.Forms.Button
    Friend WithEvents lblFotoQuitar As System.Windows.Forms.LinkLabel
    Friend WithEvents pbFoto As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents erpError As System.Windows.Forms.ErrorProvider
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnFotoDetener As Button
End Class
