''' <summary>
''' A confirmation: a message, a read-only detail area and the given buttons. ShowDialog returns the
''' DialogResult of the button pressed (btnAceptar, btnCancelar, btnSi, btnNo, btnAnular,
''' btnReintentar, btnOmitir).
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

        Dim defs As (String, String, DialogResult)()
        Select Case botones
            Case MessageBoxButtons.OKCancel : defs = {("btnAceptar", "Aceptar", DialogResult.OK), ("btnCancelar", "Cancelar", DialogResult.Cancel)}
            Case MessageBoxButtons.AbortRetryIgnore : defs = {("btnAnular", "Anular", DialogResult.Abort), ("btnReintentar", "Reintentar", DialogResult.Retry), ("btnOmitir", "Omitir", DialogResult.Ignore)}
            Case MessageBoxButtons.YesNoCancel : defs = {("btnSi", "Sí", DialogResult.Yes), ("btnNo", "No", DialogResult.No), ("btnCancelar", "Cancelar", DialogResult.Cancel)}
            Case MessageBoxButtons.YesNo : defs = {("btnSi", "Sí", DialogResult.Yes), ("btnNo", "No", DialogResult.No)}
            Case MessageBoxButtons.RetryCancel : defs = {("btnReintentar", "Reintentar", DialogResult.Retry), ("btnCancelar", "Cancelar", DialogResult.Cancel)}
            Case Else : defs = {("btnAceptar", "Aceptar", DialogResult.OK)}
        End Select
        Dim btns = defs.Select(Function(d) New Button With {.Name = d.Item1, .Text = d.Item2, .DialogResult = d.Item3}).ToList
        For i = btns.Count - 1 To 0 Step -1
            flpBotones.Controls.Add(btns(i))
        Next
        AcceptButton = btns(Math.Min(CInt(botonDefecto) \ 256, btns.Count - 1))
        CancelButton = If(btns.Find(Function(b) b.DialogResult = DialogResult.Cancel), btns.Last)
        ActiveControl = AcceptButton
    End Sub
End Class
