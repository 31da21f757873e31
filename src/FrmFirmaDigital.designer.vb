<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmFirmaDigital
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.HojaFirma = New System.Windows.Forms.PictureBox()
        Me.Limpiar = New System.Windows.Forms.Button()
        Me.Guardar = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.N1 = New System.Windows.Forms.Button()
        Me.N2 = New System.Windows.Forms.Button()
        Me.N3 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LabAclaracion = New System.Windows.Forms.Label()
        Me.txtNombre = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.HojaFirma, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HojaFirma
        '
        Me.HojaFirma.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HojaFirma.BackColor = System.Drawing.Color.White
        Me.HojaFirma.Location = New System.Drawing.Point(12, 12)
        Me.HojaFirma.Name = "HojaFirma"
        Me.HojaFirma.Size = New System.Drawing.Size(1043, 502)
        Me.HojaFirma.TabIndex = 2
        Me.HojaFirma.TabStop = False
        '
        'Limpiar
        '
        Me.Limpiar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Limpiar.AutoSize = True
        Me.Limpiar.Location = New System.Drawing.Point(401, 567)
        Me.Limpiar.Name = "Limpiar"
        Me.Limpiar.Size = New System.Drawing.Size(79, 35)
        Me.Limpiar.TabIndex = 3
        Me.Limpiar.Text = "Limpiar"
        Me.Limpiar.UseVisualStyleBackColor = True
        '
        'Guardar
        '
        Me.Guardar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Guardar.AutoSize = True
        Me.Guardar.Location = New System.Drawing.Point(486, 567)
        Me.Guardar.Name = "Guardar"
        Me.Guardar.Size = New System.Drawing.Size(79, 35)
        Me.Guardar.TabIndex = 7
        Me.Guardar.Text = "Guardar"
        Me.Guardar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(682, 582)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Trazos"
        '
        'N1
        '
        Me.N1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.N1.AutoSize = True
        Me.N1.Location = New System.Drawing.Point(727, 576)
        Me.N1.Name = "N1"
        Me.N1.Size = New System.Drawing.Size(45, 23)
        Me.N1.TabIndex = 9
        Me.N1.Text = "N° 1"
        Me.N1.UseVisualStyleBackColor = True
        '
        'N2
        '
        Me.N2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.N2.AutoSize = True
        Me.N2.Location = New System.Drawing.Point(778, 576)
        Me.N2.Name = "N2"
        Me.N2.Size = New System.Drawing.Size(45, 23)
        Me.N2.TabIndex = 10
        Me.N2.Text = "N° 2"
        Me.N2.UseVisualStyleBackColor = True
        '
        'N3
        '
        Me.N3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.N3.AutoSize = True
        Me.N3.Location = New System.Drawing.Point(829, 576)
        Me.N3.Name = "N3"
        Me.N3.Size = New System.Drawing.Size(42, 23)
        Me.N3.TabIndex = 11
        Me.N3.Text = "N° 3"
        Me.N3.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.AutoSize = True
        Me.Button1.Location = New System.Drawing.Point(976, 567)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(79, 35)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "Cancelar"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'LabAclaracion
        '
        Me.LabAclaracion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabAclaracion.AutoSize = True
        Me.LabAclaracion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabAclaracion.Location = New System.Drawing.Point(92, 520)
        Me.LabAclaracion.Name = "LabAclaracion"
        Me.LabAclaracion.Size = New System.Drawing.Size(128, 20)
        Me.LabAclaracion.TabIndex = 13
        Me.LabAclaracion.Text = "ACLARACION:"
        '
        'txtNombre
        '
        Me.txtNombre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNombre.Location = New System.Drawing.Point(226, 520)
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(829, 20)
        Me.txtNombre.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 578)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(146, 17)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "F3: FINALIZAR FIRMA"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 558)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 17)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "F1: CAPTURAR FIRMA"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 190)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(0, 13)
        Me.Label4.TabIndex = 17
        '
        'FrmFirmaDigital
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1067, 614)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtNombre)
        Me.Controls.Add(Me.LabAclaracion)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.N3)
        Me.Controls.Add(Me.N2)
        Me.Controls.Add(Me.N1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Guardar)
        Me.Controls.Add(Me.Limpiar)
        Me.Controls.Add(Me.HojaFirma)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFirmaDigital"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Firma Digitalizada"
        CType(Me.HojaFirma, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HojaFirma As PictureBox
    Friend WithEvents Limpiar As Button
    Friend WithEvents Guardar As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents N1 As Button
    Friend WithEvents N2 As Button
    Friend WithEvents N3 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents LabAclaracion As Label
    Friend WithEvents txtNombre As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
End Class
