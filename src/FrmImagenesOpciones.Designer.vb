<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImagenesOpciones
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
        Me.flpTodo = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlCodigo = New System.Windows.Forms.Panel()
        Me.rbtCodPropio = New System.Windows.Forms.RadioButton()
        Me.rbtCodProv = New System.Windows.Forms.RadioButton()
        Me.lblCodigo = New System.Windows.Forms.Label()
        Me.pnlProveedor = New System.Windows.Forms.Panel()
        Me.btnBuscarProv = New System.Windows.Forms.Button()
        Me.lblProveedor = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlObservaciones = New System.Windows.Forms.Panel()
        Me.chkObservacion = New System.Windows.Forms.CheckBox()
        Me.pnlCaracteristicas = New System.Windows.Forms.Panel()
        Me.btnConfirmar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.pnlConciliado = New System.Windows.Forms.Panel()
        Me.chkConciliado = New System.Windows.Forms.CheckBox()
        Me.flpTodo.SuspendLayout()
        Me.pnlCodigo.SuspendLayout()
        Me.pnlProveedor.SuspendLayout()
        Me.pnlObservaciones.SuspendLayout()
        Me.pnlConciliado.SuspendLayout()
        Me.SuspendLayout()
        '
        'flpTodo
        '
        Me.flpTodo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flpTodo.AutoScroll = True
        Me.flpTodo.Controls.Add(Me.pnlCodigo)
        Me.flpTodo.Controls.Add(Me.pnlProveedor)
        Me.flpTodo.Controls.Add(Me.pnlObservaciones)
        Me.flpTodo.Controls.Add(Me.pnlConciliado)
        Me.flpTodo.Controls.Add(Me.pnlCaracteristicas)
        Me.flpTodo.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpTodo.Location = New System.Drawing.Point(1, 12)
        Me.flpTodo.Name = "flpTodo"
        Me.flpTodo.Size = New System.Drawing.Size(504, 350)
        Me.flpTodo.TabIndex = 0
        '
        'pnlCodigo
        '
        Me.pnlCodigo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCodigo.Controls.Add(Me.rbtCodPropio)
        Me.pnlCodigo.Controls.Add(Me.rbtCodProv)
        Me.pnlCodigo.Controls.Add(Me.lblCodigo)
        Me.pnlCodigo.Location = New System.Drawing.Point(10, 3)
        Me.pnlCodigo.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.pnlCodigo.Name = "pnlCodigo"
        Me.pnlCodigo.Size = New System.Drawing.Size(483, 34)
        Me.pnlCodigo.TabIndex = 0
        '
        'rbtCodPropio
        '
        Me.rbtCodPropio.AutoSize = True
        Me.rbtCodPropio.Location = New System.Drawing.Point(163, 8)
        Me.rbtCodPropio.Name = "rbtCodPropio"
        Me.rbtCodPropio.Size = New System.Drawing.Size(91, 17)
        Me.rbtCodPropio.TabIndex = 1
        Me.rbtCodPropio.TabStop = True
        Me.rbtCodPropio.Text = "Código Propio"
        Me.rbtCodPropio.UseVisualStyleBackColor = True
        '
        'rbtCodProv
        '
        Me.rbtCodProv.AutoSize = True
        Me.rbtCodProv.Location = New System.Drawing.Point(280, 8)
        Me.rbtCodProv.Name = "rbtCodProv"
        Me.rbtCodProv.Size = New System.Drawing.Size(125, 17)
        Me.rbtCodProv.TabIndex = 1
        Me.rbtCodProv.TabStop = True
        Me.rbtCodProv.Text = "Código de Proveedor"
        Me.rbtCodProv.UseVisualStyleBackColor = True
        '
        'lblCodigo
        '
        Me.lblCodigo.AutoSize = True
        Me.lblCodigo.Location = New System.Drawing.Point(13, 10)
        Me.lblCodigo.Name = "lblCodigo"
        Me.lblCodigo.Size = New System.Drawing.Size(124, 13)
        Me.lblCodigo.TabIndex = 0
        Me.lblCodigo.Text = "Identificar productos por:"
        '
        'pnlProveedor
        '
        Me.pnlProveedor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProveedor.Controls.Add(Me.btnBuscarProv)
        Me.pnlProveedor.Controls.Add(Me.lblProveedor)
        Me.pnlProveedor.Controls.Add(Me.Label1)
        Me.pnlProveedor.Location = New System.Drawing.Point(10, 43)
        Me.pnlProveedor.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.pnlProveedor.Name = "pnlProveedor"
        Me.pnlProveedor.Size = New System.Drawing.Size(483, 34)
        Me.pnlProveedor.TabIndex = 3
        Me.pnlProveedor.Visible = False
        '
        'btnBuscarProv
        '
        Me.btnBuscarProv.Location = New System.Drawing.Point(79, 3)
        Me.btnBuscarProv.Name = "btnBuscarProv"
        Me.btnBuscarProv.Size = New System.Drawing.Size(26, 26)
        Me.btnBuscarProv.TabIndex = 1
        Me.btnBuscarProv.UseVisualStyleBackColor = True
        '
        'lblProveedor
        '
        Me.lblProveedor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProveedor.AutoEllipsis = True
        Me.lblProveedor.Location = New System.Drawing.Point(111, 10)
        Me.lblProveedor.Name = "lblProveedor"
        Me.lblProveedor.Size = New System.Drawing.Size(358, 13)
        Me.lblProveedor.TabIndex = 0
        Me.lblProveedor.Text = "(Seleccione el proveedor...)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Proveedor:"
        '
        'pnlObservaciones
        '
        Me.pnlObservaciones.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlObservaciones.Controls.Add(Me.chkObservacion)
        Me.pnlObservaciones.Location = New System.Drawing.Point(10, 83)
        Me.pnlObservaciones.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.pnlObservaciones.Name = "pnlObservaciones"
        Me.pnlObservaciones.Size = New System.Drawing.Size(483, 49)
        Me.pnlObservaciones.TabIndex = 2
        '
        'chkObservacion
        '
        Me.chkObservacion.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkObservacion.AutoEllipsis = True
        Me.chkObservacion.Location = New System.Drawing.Point(17, 3)
        Me.chkObservacion.Name = "chkObservacion"
        Me.chkObservacion.Size = New System.Drawing.Size(452, 41)
        Me.chkObservacion.TabIndex = 0
        Me.chkObservacion.Text = "Guardar como descripción de la imagen el texto a continuación del código en el no" & _
    "mbre del archivo. Ejemplo: ""ABC123_Alguna descripción.jpg"" "
        Me.chkObservacion.UseVisualStyleBackColor = True
        '
        'pnlCaracteristicas
        '
        Me.pnlCaracteristicas.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCaracteristicas.Location = New System.Drawing.Point(10, 178)
        Me.pnlCaracteristicas.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.pnlCaracteristicas.Name = "pnlCaracteristicas"
        Me.pnlCaracteristicas.Size = New System.Drawing.Size(483, 152)
        Me.pnlCaracteristicas.TabIndex = 1
        '
        'btnConfirmar
        '
        Me.btnConfirmar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConfirmar.Location = New System.Drawing.Point(335, 368)
        Me.btnConfirmar.Name = "btnConfirmar"
        Me.btnConfirmar.Size = New System.Drawing.Size(75, 23)
        Me.btnConfirmar.TabIndex = 3
        Me.btnConfirmar.Text = "Aceptar"
        Me.btnConfirmar.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.Location = New System.Drawing.Point(418, 368)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 3
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'pnlConciliado
        '
        Me.pnlConciliado.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlConciliado.Controls.Add(Me.chkConciliado)
        Me.pnlConciliado.Location = New System.Drawing.Point(10, 138)
        Me.pnlConciliado.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.pnlConciliado.Name = "pnlConciliado"
        Me.pnlConciliado.Size = New System.Drawing.Size(483, 34)
        Me.pnlConciliado.TabIndex = 5
        '
        'chkConciliado
        '
        Me.chkConciliado.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkConciliado.AutoEllipsis = True
        Me.chkConciliado.Location = New System.Drawing.Point(16, 3)
        Me.chkConciliado.Name = "chkConciliado"
        Me.chkConciliado.Size = New System.Drawing.Size(452, 26)
        Me.chkConciliado.TabIndex = 2
        Me.chkConciliado.Text = "Conciliado"
        Me.chkConciliado.UseVisualStyleBackColor = True
        '
        'FrmImagenesOpciones
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(505, 403)
        Me.Controls.Add(Me.flpTodo)
        Me.Controls.Add(Me.btnConfirmar)
        Me.Controls.Add(Me.btnCancelar)
        Me.Name = "FrmImagenesOpciones"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Datos Adicionales"
        Me.flpTodo.ResumeLayout(False)
        Me.pnlCodigo.ResumeLayout(False)
        Me.pnlCodigo.PerformLayout()
        Me.pnlProveedor.ResumeLayout(False)
        Me.pnlProveedor.PerformLayout()
        Me.pnlObservaciones.ResumeLayout(False)
        Me.pnlConciliado.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents flpTodo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnlCodigo As System.Windows.Forms.Panel
    Friend WithEvents rbtCodPropio As System.Windows.Forms.RadioButton
    Friend WithEvents rbtCodProv As System.Windows.Forms.RadioButton
    Friend WithEvents lblCodigo As System.Windows.Forms.Label
    Friend WithEvents pnlObservaciones As System.Windows.Forms.Panel
    Friend WithEvents chkObservacion As System.Windows.Forms.CheckBox
    Friend WithEvents pnlCaracteristicas As System.Windows.Forms.Panel
    Friend WithEvents btnConfirmar As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents pnlProveedor As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents btnBuscarProv As System.Windows.Forms.Button
    Protected Friend WithEvents lblProveedor As System.Windows.Forms.Label
    Friend WithEvents pnlConciliado As System.Windows.Forms.Panel
    Friend WithEvents chkConciliado As System.Windows.Forms.CheckBox
End Class
