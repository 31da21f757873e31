Imports modEstilos

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImportacionMasivaPDF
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnImportacionMasiva = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.dgvFotos = New System.Windows.Forms.DataGridView()
        Me.lblCantFotos = New System.Windows.Forms.Label()
        Me.btnSalir = New System.Windows.Forms.Button()
        Me.dniAyN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.coFotoTipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFotoFechaAlta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFotoDetalle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFotoOrden = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFotoCampos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgvFotos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnImportacionMasiva
        '
        Me.btnImportacionMasiva.Location = New System.Drawing.Point(3, 3)
        Me.btnImportacionMasiva.Name = "btnImportacionMasiva"
        Me.btnImportacionMasiva.Size = New System.Drawing.Size(134, 23)
        Me.btnImportacionMasiva.TabIndex = 0
        Me.btnImportacionMasiva.Text = "Importacion masiva"
        Me.btnImportacionMasiva.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dgvFotos, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnImportacionMasiva, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 15)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.443272!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 91.55672!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(781, 379)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'dgvFotos
        '
        Me.dgvFotos.AllowUserToAddRows = False
        Me.dgvFotos.AllowUserToDeleteRows = False
        Me.dgvFotos.AllowUserToResizeRows = False
        Me.dgvFotos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvFotos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvFotos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFotos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dniAyN, Me.coFotoTipo, Me.colFotoFechaAlta, Me.colFotoDetalle, Me.colFotoOrden, Me.colFotoCampos})
        Me.dgvFotos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFotos.Location = New System.Drawing.Point(4, 36)
        Me.dgvFotos.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvFotos.MultiSelect = False
        Me.dgvFotos.Name = "dgvFotos"
        Me.dgvFotos.ReadOnly = True
        Me.dgvFotos.RowHeadersVisible = False
        Me.dgvFotos.RowTemplate.Height = 70
        Me.dgvFotos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFotos.Size = New System.Drawing.Size(773, 339)
        Me.dgvFotos.TabIndex = 2
        '
        'lblCantFotos
        '
        Me.lblCantFotos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCantFotos.AutoSize = True
        Me.lblCantFotos.Location = New System.Drawing.Point(13, 400)
        Me.lblCantFotos.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCantFotos.Name = "lblCantFotos"
        Me.lblCantFotos.Size = New System.Drawing.Size(14, 13)
        Me.lblCantFotos.TabIndex = 4
        Me.lblCantFotos.Text = "#"
        '
        'btnSalir
        '
        Me.btnSalir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSalir.Location = New System.Drawing.Point(703, 400)
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(86, 23)
        Me.btnSalir.TabIndex = 5
        Me.btnSalir.Text = "Salir"
        Me.btnSalir.UseVisualStyleBackColor = True
        '
        'dniAyN
        '
        Me.dniAyN.DataPropertyName = "dniNomYApeEntidad"
        Me.dniAyN.HeaderText = "Cliente"
        Me.dniAyN.Name = "dniAyN"
        Me.dniAyN.ReadOnly = True
        Me.dniAyN.Width = 64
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
        'colFotoCampos
        '
        Me.colFotoCampos.DataPropertyName = "vCamposAdicionales"
        Me.colFotoCampos.HeaderText = "Datos Adicionales"
        Me.colFotoCampos.Name = "colFotoCampos"
        Me.colFotoCampos.ReadOnly = True
        Me.colFotoCampos.Width = 117
        '
        'FrmImportacionMasivaPDF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(806, 433)
        Me.Controls.Add(Me.btnSalir)
        Me.Controls.Add(Me.lblCantFotos)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "FrmImportacionMasivaPDF"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importación masiva de documentación "
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgvFotos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnImportacionMasiva As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents dgvFotos As DataGridView
    Friend WithEvents lblCantFotos As Label
    Friend WithEvents btnSalir As Button
    Friend WithEvents dniAyN As DataGridViewTextBoxColumn
    Friend WithEvents coFotoTipo As DataGridViewTextBoxColumn
    Friend WithEvents colFotoFechaAlta As DataGridViewTextBoxColumn
    Friend WithEvents colFotoDetalle As DataGridViewTextBoxColumn
    Friend WithEvents colFotoOrden As DataGridViewTextBoxColumn
    Friend WithEvents colFotoCampos As DataGridViewTextBoxColumn
End Class
