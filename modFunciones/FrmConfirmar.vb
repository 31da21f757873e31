''' <summary>
''' A confirmation: a message, a read-only detail area and the buttons btnSi, btnNo, btnCancelar (the
''' only set the module asks for). ShowDialog returns the DialogResult of the button pressed.
''' </summary>
Public Class FrmConfirmar
    Inherits Form

    Public ReadOnly lblMensaje As New Label With {.Name = "lblMensaje", .AutoSize = False}
    Public ReadOnly txtDetalle As New TextBox With {.Name = "txtDetalle", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
    Public ReadOnly pbxIcono As New PictureBox With {.Name = "pbxIcono", .SizeMode = PictureBoxSizeMode.CenterImage}
    Public ReadOnly flpBotones As New FlowLayoutPanel With {.Name = "flpBotones", .FlowDirection = FlowDirection.RightToLeft}

    ''' <param name="esError">Shows the error icon instead of the question icon.</param>
    ''' <param name="alFrente">Keeps the dialog above every other window.</param>
    Public Sub New(mensaje As String, detalle As String, botones As MessageBoxButtons, botonDefecto As MessageBoxDefaultButton,
                   Optional esError As Boolean = False, Optional alFrente As Boolean = False)
        Name = "FrmConfirmar"
        Text = If(esError, "Error", "Confirmar")
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        TopMost = alFrente
        ClientSize = New Size(460, 230)
        pbxIcono.Image = If(esError, SystemIcons.Error, SystemIcons.Question).ToBitmap
        pbxIcono.SetBounds(10, 10, 40, 40)
        lblMensaje.Text = mensaje
        lblMensaje.SetBounds(58, 10, 392, 48)
        txtDetalle.Text = detalle
        txtDetalle.SetBounds(10, 64, 440, 116)
        flpBotones.SetBounds(10, 188, 440, 34)
        Controls.AddRange({pbxIcono, lblMensaje, txtDetalle, flpBotones})

        Dim btns = {("btnSi", "Sí", DialogResult.Yes), ("btnNo", "No", DialogResult.No), ("btnCancelar", "Cancelar", DialogResult.Cancel)}.
            Select(Function(d) New Button With {.Name = d.Item1, .Text = d.Item2, .DialogResult = d.Item3}).ToArray
        flpBotones.Controls.AddRange(Enumerable.Reverse(btns).ToArray)
        AcceptButton = btns(CInt(botonDefecto) \ 256)
        CancelButton = btns(2)
        ActiveControl = AcceptButton
    End Sub
End Class
