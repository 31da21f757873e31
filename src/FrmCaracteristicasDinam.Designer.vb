<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCaracteristicasDinam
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCaracteristicasDinam))
        Me.tbcCaracteristicas = New System.Windows.Forms.TabControl()
        Me.tbpCaracteristicas = New System.Windows.Forms.TabPage()
        Me.pnlTodo = New System.Windows.Forms.Panel()
        Me.btnProbar = New System.Windows.Forms.Button()
        Me.tbcCaracteristicas.SuspendLayout()
        Me.tbpCaracteristicas.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcCaracteristicas
        '
        Me.tbcCaracteristicas.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcCaracteristicas.Controls.Add(Me.tbpCaracteristicas)
        Me.tbcCaracteristicas.Location = New System.Drawing.Point(12, 12)
        Me.tbcCaracteristicas.Name = "tbcCaracteristicas"
        Me.tbcCaracteristicas.SelectedIndex = 0
        Me.tbcCaracteristicas.Size = New System.Drawing.Size(640, 438)
        Me.tbcCaracteristicas.TabIndex = 0
        '
        'tbpCaracteristicas
        '
        Me.tbpCaracteristicas.Controls.Add(Me.pnlTodo)
        Me.tbpCaracteristicas.Location = New System.Drawing.Point(4, 22)
        Me.tbpCaracteristicas.Name = "tbpCaracteristicas"
        Me.tbpCaracteristicas.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpCaracteristicas.Size = New System.Drawing.Size(632, 412)
        Me.tbpCaracteristicas.TabIndex = 0
        Me.tbpCaracteristicas.Text = "Características"
        Me.tbpCaracteristicas.UseVisualStyleBackColor = True
        '
        'pnlTodo
        '
        Me.pnlTodo.AutoScroll = True
        Me.pnlTodo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTodo.Location = New System.Drawing.Point(3, 3)
        Me.pnlTodo.Name = "pnlTodo"
        Me.pnlTodo.Size = New System.Drawing.Size(626, 406)
        Me.pnlTodo.TabIndex = 0
        '
        'btnProbar
        '
        Me.btnProbar.Location = New System.Drawing.Point(570, 5)
        Me.btnProbar.Name = "btnProbar"
        Me.btnProbar.Size = New System.Drawing.Size(75, 23)
        Me.btnProbar.TabIndex = 0
        Me.btnProbar.Text = "Probar"
        Me.btnProbar.UseVisualStyleBackColor = True
        Me.btnProbar.Visible = False
        '
        'FrmCaracteristicasDinam
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.ClientSize = New System.Drawing.Size(664, 462)
        Me.Controls.Add(Me.btnProbar)
        Me.Controls.Add(Me.tbcCaracteristicas)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FrmCaracteristicasDinam"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Características"
        Me.tbcCaracteristicas.ResumeLayout(False)
        Me.tbpCaracteristicas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbcCaracteristicas As System.Windows.Forms.TabControl
    Friend WithEvents btnProbar As System.Windows.Forms.Button
    Public WithEvents tbpCaracteristicas As System.Windows.Forms.TabPage
    Public WithEvents pnlTodo As Panel
End Class
