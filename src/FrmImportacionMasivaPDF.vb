' Runs a bulk import of client documentation through ClsImagenFoto and, if the user asks, lists
' the returned photo records in the grid. Records carrying the "DOCUMENTO CLIENTE" characteristic
' are tagged before binding, and the label shows the grid's row count after each binding.
Imports modEstilos
Imports modEntities
Imports modStock

Public Class FrmImportacionMasivaPDF
    Inherits Form
    Dim Cls As New ClsImagenFoto
    Private tipoCar As String = "DOCUMENTO CLIENTE"
    Private Sub btnImportacionMasiva_Click(sender As Object, e As EventArgs) Handles btnImportacionMasiva.Click
        Dim obtenerImportacionMasiva = Cls.importarMasivamenteDocumentacionCliente()
        ' The import always runs, but the grid only changes when a list comes back and the user
        ' answers Yes.
        If Not obtenerImportacionMasiva Is Nothing AndAlso MessageBox.Show("¿Desea ver los resultados de la importación?",
                        "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

            ' Keeps records with at least one characteristic whose tipo matches tipoCar, trimmed
            ' and case-insensitive, and whose EstadoFila is not "D".
            Dim listadoFiltrado = obtenerImportacionMasiva.
                FindAll(Function(x) x.lstFotoCaracteristica.
                Exists(Function(y) y.Caracteristica.tipo.Trim.ToUpper = tipoCar.Trim.ToUpper()) AndAlso x.EstadoFila <> "D")

            For Each i In listadoFiltrado
                    i.vTipoCarAMostrar = tipoCar
                Next

                ' Binds the whole import result, so unmatched records are listed too, just without
                ' vTipoCarAMostrar set.
                dgvFotos.DataSource = New SortList(Of foto)(obtenerImportacionMasiva)
        End If
    End Sub

    Private Sub FrmImportacionMasivaPDF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        ClsEstilo.AplicarPropiedad(lblCantFotos, "Forecolor", "ColorResaltado")
        ' Turning off autogeneration means only the columns defined on the grid are shown.
        dgvFotos.AutoGenerateColumns = False
    End Sub

    Private Sub dgvFotos_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFotos.DataBindingComplete
        lblCantFotos.Text = "Cantidad de archivos: #" & dgvFotos.RowCount
    End Sub

    Private Sub btnSalir_Click(sender As Object, e As EventArgs) Handles btnSalir.Click
        Me.Close()
    End Sub
End Class
