' Lets the user take webcam photos, attach characteristics to them, browse them one at a time,
' delete them and hand the collected list back to the caller. Photos live in Cls.lstFotosTodas,
' and nroFoto is a 1-based position in it; MostrarFoto redraws the picture, counter and navigation
' from those two values. Capture runs Iniciar, then Capturar, then Confirmar or Descartar, and
' confirming goes through ConfirmoFoto, which builds the record, may ask for characteristics,
' appends it and jumps to it. Accepting puts the list in Tag and closes with OK; both exit buttons
' refuse while a captured frame awaits a decision.
Imports modFunciones
Imports modEstilos
Imports modEntities
Imports System.Drawing.Printing
Imports Telerik.WinControls.UI
Imports System.IO.Compression

Public Class FrmCapturaImagenes
    ''' <summary>
    ''' A value of 0 or one above the list count makes MostrarFoto show the placeholder instead of a
    ''' photo.
    ''' </summary>
    Protected nroFoto As Integer = 1
    Protected Cls As New ClsImagenFoto
    ''' <summary>
    ''' Keeps the last chosen characteristics, so when no options dialog is shown the next photo
    ''' reuses them; it starts as an empty list.
    ''' </summary>
    Private lstCar As Object = New List(Of caracteristica)
    ''' <summary>
    ''' Set only by the second constructor and compared with the trimmed, upper-cased tipo, so it
    ''' only matches when passed in upper case without spaces.
    ''' </summary>
    Private tipoCar As String
    Private WebCam As New WebCamNuevo

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Public Sub New(tipoCaracteristica As String)
        tipoCar = tipoCaracteristica

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub FrmCapturaImagenes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        MostrarFoto()
    End Sub
    Private Sub MostrarFoto()
        ' Removing is enabled again only in the in-range branch below.
        If Cls.lstFotosTodas.Count = 0 Then
            lblFotoQuitar.Enabled = False
        End If

        ' For example, with 3 photos and nroFoto 3, the third photo shows with the label "3 de 3".
        If nroFoto > 0 And Cls.lstFotosTodas.Count > 0 And nroFoto <= Cls.lstFotosTodas.Count Then
            pbFoto.Image = Bytes2Image(Cls.lstFotosTodas(nroFoto - 1).foto)
            pbxFotoNext.Enabled = True
            pbxFotoPrev.Enabled = True
            lblNumImg.Visible = True
            lblNumImg.Text = nroFoto & " de " & Cls.lstFotosTodas.Count
            lblFotoQuitar.Enabled = True
        Else
            pbFoto.Image = My.Resources.Resources.persona
            pbxFotoNext.Enabled = False
            pbxFotoPrev.Enabled = False
            lblNumImg.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' A click on the picture adds whatever NewImage returns as a new photo; with no image it just
    ''' restores the current view.
    ''' </summary>
    Private Sub PbFoto_Click(sender As Object, e As EventArgs) Handles pbFoto.Click
        pbFoto.Image = NewImage()
        If pbFoto.Image Is Nothing Then
            MostrarFoto()
        Else
            ConfirmoFoto()
            MostrarFoto()
        End If
    End Sub

    Private Function ConfirmoFoto() As Boolean
        Dim nuevaFoto As New foto
        Dim MomentoActual As String
        ' Slashes and colons are stripped from the short date-time so the generated file name has
        ' no separator characters.
        MomentoActual = ClsMain.FechaHora.ToString("g").Replace("/", "").Replace(":", "")
        nuevaFoto = Cls.CargarRegistroFoto("Captura-" & MomentoActual & ".jpg",
                                           pbFoto.Image, Nothing)

        ' The options dialog appears only when some characteristic type matches tipoCar;
        ' cancelling it returns False and no photo is added.
        If ClsEnumerados.Instancia.lstCaracteristica.Exists(Function(x) x.tipo.Trim().ToUpper() = tipoCar) Then
            Dim FormOpciones As New FrmImagenesOpciones
            FormOpciones = Cls.SolicitarOpcionesImagenes(False, False, True, tipoCar, Nothing, True, False)
            If FormOpciones IsNot Nothing Then ' se eligieron opciones
                lstCar = FormOpciones.getLstCaracteristicas
            Else
                Return False
            End If
            nuevaFoto.conciliado = FormOpciones.Conciliado
        End If

        For Each _caracteristica In lstCar
            Cls.CargarCaracteristicaAFoto(nuevaFoto, _caracteristica, False)
        Next

        Cls.lstFotosTodas.Add(nuevaFoto)

        ' Jumps to the new photo, which is always the last one.
        nroFoto = Cls.lstFotosTodas.Count
        MostrarFoto()
        Return True
    End Function
    Private Sub lblFotoQuitar_Click(sender As Object, e As EventArgs) Handles lblFotoQuitar.Click
        If nroFoto > 0 Then
            If MessageBox.Show("¿Está seguro de que desea eliminar la foto?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                ' After removing, the previous-photo handler steps back. Showing 2 of 3 leads to 1
                ' of 2; showing 1 of 3 wraps to 2 of 2; removing the only photo sets nroFoto to 0
                ' and shows the placeholder.
                Dim fotoEliminar As foto = Cls.lstFotosTodas(nroFoto - 1)
                If fotoEliminar IsNot Nothing Then
                    Cls.lstFotosTodas.Remove(fotoEliminar)
                    pbxFotoPrev_Click(Nothing, Nothing)
                End If
            End If
        End If
    End Sub

    'Botones Captura
    Private Sub btnFotoIniciar_Click(sender As Object, e As EventArgs) Handles btnFotoIniciar.Click
        ' The buttons change only if the camera started; navigation is hidden during the live
        ' preview.
        If WebCam.Iniciar(pbFoto) Then
            btnFotoIniciar.Visible = False
            btnFotoDetener.Visible = True
            btnFotoCapturar.Visible = True
            btnFotoDescartar.Visible = False
            btnFotoConfirmar.Visible = False
            pbxFotoNext.Visible = False
            pbxFotoPrev.Visible = False
            lblNumImg.Visible = False
        End If
    End Sub
    Private Sub btnFotoCapturar_Click(sender As Object, e As EventArgs) Handles btnFotoCapturar.Click
        WebCam.Capturar(pbFoto)
        btnFotoCapturar.Visible = False
        btnFotoDescartar.Visible = True
        btnFotoConfirmar.Visible = True
        Me.btnAceptar.Visible = True
    End Sub
    Private Sub btnFotoConfirmar_Click(sender As Object, e As EventArgs) Handles btnFotoConfirmar.Click
        ' If the options dialog is cancelled the capture state stays, so the user can confirm
        ' again or discard.
        If Not ConfirmoFoto() Then
            Exit Sub
        End If
        WebCam.Confirmar(pbFoto)
        btnFotoIniciar.Visible = True
        btnFotoCapturar.Visible = False
        btnFotoDescartar.Visible = False
        btnFotoDetener.Visible = False
        btnFotoConfirmar.Visible = False
        pbxFotoNext.Visible = True
        pbxFotoPrev.Visible = True
        MostrarFoto()
    End Sub
    Private Sub btnFotoDescartar_Click(sender As Object, e As EventArgs) Handles btnFotoDescartar.Click
        ' Discarding restarts the live preview through the start handler.
        btnFotoIniciar_Click(Nothing, Nothing)
    End Sub
    Private Sub btnFotoDetener_Click(sender As Object, e As EventArgs) Handles btnFotoDetener.Click
        WebCam.Cancelar()
        btnFotoIniciar.Visible = True
        btnFotoDetener.Visible = False
        btnFotoCapturar.Visible = False
        btnFotoDescartar.Visible = False
        btnFotoConfirmar.Visible = False
        ' MostrarFoto disables these again when no photo is in range.
        pbxFotoNext.Enabled = True
        pbxFotoPrev.Enabled = True
        pbxFotoNext.Visible = True
        pbxFotoPrev.Visible = True
        MostrarFoto()
    End Sub


    Private Sub pbxFotoNext_Click(sender As Object, e As EventArgs) Handles pbxFotoNext.Click
        ' Stepping past the last photo wraps to the first.
        If nroFoto < Cls.lstFotosTodas.Count Then
            nroFoto += 1
        Else
            nroFoto = 1
        End If
        MostrarFoto()
    End Sub

    Private Sub pbxFotoPrev_Click(sender As Object, e As EventArgs) Handles pbxFotoPrev.Click
        If nroFoto > 1 Then
            nroFoto -= 1
        Else
            ' Stepping before the first photo wraps to the last; with an empty list this gives 0.
            nroFoto = Cls.lstFotosTodas.Count
        End If
        MostrarFoto()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        ' A visible discard button means a captured frame is unconfirmed, so closing is blocked
        ' and marked with an error.
        If btnFotoDescartar.Visible Then
            erpError.SetError(btnFotoDescartar, "Confirme o cancele la captura.")
            Return
        End If
        ' A visible capture button means the preview is running, so the camera is stopped.
        If btnFotoCapturar.Visible Then
            WebCam.Cancelar()
        End If
        erpError.SetError(btnFotoDescartar, Nothing)

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        If btnFotoDescartar.Visible Then
            erpError.SetError(btnFotoDescartar, "Confirme o cancele la captura.")
            Return
        End If
        WebCam.Cancelar()
        ' The caller reads the photo list from Tag after an OK result.
        Me.Tag = Cls.lstFotosTodas

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
