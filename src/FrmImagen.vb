' Shows a list of photo records one at a time, sorted by nro_orden, with wrapping previous/next
' navigation, arrow and Escape keys, a maximize toggle and a download link. The constructor stores
' the sorted list and the starting index. Load applies styles and, if asked, calls the web service
' for the list before the first MostrarImagen. The index nro is shared by navigation, display and
' download. MostrarImagen reads the record at nro and shows either a PDF in the viewer pane or a
' bitmap scaled into pnlTodo. A panel resize calls it again with True, which rescales bitmaps but
' leaves an open PDF as it is.
Imports modEntities
Imports modFunciones.FuncUtiles

Public Class FrmImagen
    Private Cls As New ClsImagenFoto
    Private imag As Image
    ''' <summary>
    ''' Index into Cls.lstFotosTodas of the record on screen. It stays 0 when no starting photo is
    ''' given.
    ''' </summary>
    Private nro As Integer = 0
    Private traerFotosWS As Boolean = True
    ''' <summary>
    ''' Chooses between fotoReal and foto for records that are images. Records that are not images
    ''' always use foto.
    ''' </summary>
    Private usarFotoReal As Boolean = True

    Public Sub New(ByVal lstF As List(Of foto),
                   Optional ByVal fotoUbicar As foto = Nothing,
                   Optional ByVal traerFotosRealesDelWS As Boolean = True, Optional ByVal mostrarFotoReal As Boolean = True)
        ' This call is required by the designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        IndicarImagenes(lstF, fotoUbicar)
        traerFotosWS = traerFotosRealesDelWS
        usarFotoReal = mostrarFotoReal 'Se usan fotos del Blob
    End Sub

    Public Sub IndicarImagenes(ByVal lstF As List(Of foto), Optional ByVal fotoUbicar As foto = Nothing)
        ' OrderBy is stable, so records with the same nro_orden keep their incoming order.
        Cls.lstFotosTodas = lstF.OrderBy(Function(fot) fot.nro_orden).ToList
        If Not fotoUbicar Is Nothing Then
            ' When no record has the same id, Find returns Nothing and IndexOf gives -1, which the
            ' next line turns into 0.
            Dim fotoEncontrada As foto = Cls.lstFotosTodas.Find(Function(x) x.id = fotoUbicar.id)
            nro = Cls.lstFotosTodas.IndexOf(fotoEncontrada)
            If nro = -1 Then nro = 0 'Si no se encontró la foto, se coloca la primera
        End If
    End Sub

    Public Sub FrmImagen_Load(sender As Object, e As EventArgs) Handles Me.Load
        modEstilos.ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        pbxIzq.Image = My.Resources.Resources.left
        pbxDcha.Image = My.Resources.Resources.right
        modEstilos.ClsEstilo.AplicarPropiedad(lblTitulo, "Forecolor", "colorresaltado")
        AddHandler pbxImagen.DoubleClick, AddressOf pnlTodo_DoubleClick
        pbxIzq.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
        pbxDcha.Anchor = AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        WindowState = FormWindowState.Maximized 'No funciona si está en MostrarImagen()
        If traerFotosWS Then
            With Cls
                ' This runs before the first MostrarImagen, so whatever the call puts into the
                ' list is there when the first record is drawn.
                Call modWebServices.ClsFoto.GetWsFotosReales(.lstFotosTodas, True)
            End With
        End If
        TopMost = True
        MostrarImagen()
    End Sub

    Public Sub MostrarImagen(Optional ByVal redimensionaFormulario As Boolean = False)
        ' With an empty list this does nothing, so a wrapped index of -1 or 0 from navigation is
        ' harmless.
        If nro > -1 AndAlso Cls.lstFotosTodas.Count > 0 Then
            Cls.Foto = Cls.lstFotosTodas(nro)
            With Cls.Foto
                ' Only the first linked entity with a positive id sets the title. If none matches,
                ' the label keeps its previous text.
                If .producto_id > 0 Then
                    lblTitulo.Text = .Producto.cod_bar & ": " & .vAdicNombreArchivo
                ElseIf .orden_id > 0 Then
                    lblTitulo.Text = .Orden.nro_orden & ": " & .vAdicNombreArchivo
                ElseIf .modelo_id > 0 Then
                    lblTitulo.Text = .Modelo.vMarcaModelo & ": " & .vAdicNombreArchivo
                ElseIf .tramite_id > 0 Then
                    lblTitulo.Text = .Tramite.numero & ": " & .vAdicNombreArchivo
                ElseIf .entidad_id > 0 Then
                    lblTitulo.Text = .Entidad.ApeyNom & ": " & .vAdicNombreArchivo
                ElseIf .salutacion_id > 0 Then
                    lblTitulo.Text = .Salutacion.asunto & ": " & .vAdicNombreArchivo
                End If

                If .vAdicExtensionArchivo = "pdf" Then
                    ' On a resize the PDF is not reloaded, so the viewer keeps the document it
                    ' already shows.
                    If Not redimensionaFormulario Then
                        splPrincipal.Panel1Collapsed = True
                        splPrincipal.Panel2Collapsed = False
                        ' At least two bytes are needed. With fewer, the panes still switch to the
                        ' viewer, but nothing new is loaded.
                        If Not .fotoReal Is Nothing AndAlso .fotoReal.Length > 1 Then
                            Dim stream As System.IO.Stream = New System.IO.MemoryStream(.fotoReal)
                            If stream Is Nothing Then
                                Exit Sub
                            End If
                            pdfViewer.LoadFromStream(stream)
                            lklDescargar.Visible = True
                            Me.Focus() 'No pasa el foco al PBP
                        End If
                    End If
                Else
                    splPrincipal.Panel1Collapsed = False
                    splPrincipal.Panel2Collapsed = True


                    Dim bmp As Image
                    If .vEsImagen Then
                        If usarFotoReal Then
                            bmp = Bytes2Image(.fotoReal)
                        Else
                            bmp = Bytes2Image(.foto)
                        End If
                        If bmp Is Nothing Then
                            Exit Sub
                        End If
                        pbxImagen.SizeMode = PictureBoxSizeMode.AutoSize
                        ' The bitmap shown before is released; each call decodes a new one.
                        If pbxImagen.Image IsNot Nothing Then pbxImagen.Image.Dispose()
                        pbxImagen.Image = bmp
                        pbxImagen.SizeMode = PictureBoxSizeMode.StretchImage

                        ' Portrait example: a 900x1600 bitmap in a 722x514 panel gives porcentaje
                        ' 0.5625. The height is 514 and the width 289.125 becomes 289. Left is
                        ' (722 - 289) / 2 = 216.5, which VB rounds to the even value 216.
                        If bmp.Height >= bmp.Width Then 'Si la altura es mayor o igual que el ancho, se ajustará a la altura del panel
                            Dim porcentaje = bmp.Width / bmp.Height
                            pbxImagen.Height = pnlTodo.Height
                            pbxImagen.Width = pnlTodo.Height * porcentaje
                            pbxImagen.Top = 0
                            pbxImagen.Left = (pnlTodo.Width - pbxImagen.Width) / 2
                        Else 'Si el ancho es mayor que el alto, lo ajusto al ancho del panel
                            ' Landscape example: a 1600x900 bitmap in a 722x514 panel gets width
                            ' 722. Its height is 406.125, which becomes 406, and Top is (514 -
                            ' 406) / 2 = 54. The width never exceeds the bitmap's own width, nor
                            ' the width whose height fills the panel: a 1000x900 bitmap there gets
                            ' height 514 and width 571.
                            Dim porcentaje = bmp.Height / bmp.Width
                            Dim anchoAUsar = Math.Min(Math.Min(pnlTodo.Width, bmp.Width), pnlTodo.Height / porcentaje)
                            pbxImagen.Width = anchoAUsar
                            pbxImagen.Height = anchoAUsar * porcentaje
                            pbxImagen.Left = 0
                            pbxImagen.Top = (pnlTodo.Height - pbxImagen.Height) / 2
                        End If
                        lklDescargar.Visible = False
                    Else
                        ' Records that are not images show their foto bytes centered at native
                        ' size over the whole panel, with no scaling.
                        bmp = Bytes2Image(.foto)
                        If bmp Is Nothing Then
                            Exit Sub
                        End If
                        pbxImagen.SizeMode = PictureBoxSizeMode.CenterImage
                        If pbxImagen.Image IsNot Nothing Then pbxImagen.Image.Dispose()
                        pbxImagen.Image = bmp
                        pbxImagen.Size = pnlTodo.Size
                        pbxImagen.Location = New Point(0, 0)
                        ' Download is offered only for records with a positive id.
                        lklDescargar.Visible = .id > 0
                        Me.Focus() 'No pasa el foco al PBP
                    End If
                End If
            End With

        End If
    End Sub

    Private Sub pbx_Click(sender As Object, e As EventArgs) Handles pbxDcha.Click, pbxIzq.Click
        ' Next wraps from the last record to index 0, and Previous wraps from 0 to the last. With
        ' an empty list Previous sets nro to -1, which MostrarImagen's guard ignores.
        If sender Is pbxDcha Then 'Sólo trae la próxima imagen. Si no hay hace un loop.
            If nro < (Cls.lstFotosTodas.Count - 1) Then
                nro += 1
            Else
                nro = 0
            End If
        Else
            If nro > 0 Then
                nro -= 1
            Else
                nro = (Cls.lstFotosTodas.Count - 1)
            End If
        End If
        MostrarImagen()
    End Sub

    Private Sub pnlTodo_SizeChanged(sender As Object, e As EventArgs) Handles pnlTodo.SizeChanged
        ' Passing True makes MostrarImagen skip the PDF reload and only refit bitmaps.
        MostrarImagen(True) ' si solo se redimensiona el formulario se reajusta la imagen
    End Sub
    ''' <summary>
    ''' Load also attaches this handler to pbxImagen.DoubleClick, so double-clicking the picture
    ''' toggles the window state too.
    ''' </summary>
    Private Sub pnlTodo_DoubleClick(sender As Object, e As EventArgs) Handles pnlTodo.DoubleClick
        If WindowState = FormWindowState.Maximized Then
            WindowState = FormWindowState.Normal
        Else
            WindowState = FormWindowState.Maximized
        End If
    End Sub
    Private Sub FrmImagen_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyCode ignores modifiers, so Shift or Ctrl with an arrow still navigates. Arrows call
        ' the click handler, passing the matching arrow picture box as sender.
        If e.KeyCode = Keys.Right Then
            pbx_Click(pbxDcha, Nothing)
        ElseIf e.KeyCode = Keys.Left Then
            pbx_Click(pbxIzq, Nothing)
        ElseIf e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub lklDescargar_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles lklDescargar.PreviewKeyDown
        ' Keys pressed while the link has focus are sent to the form's key handler, so navigation
        ' and Escape work from there too.
        FrmImagen_KeyDown(sender, New KeyEventArgs(e.KeyData))
    End Sub
    Private Sub lklDescargar_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklDescargar.LinkClicked
        If nro > -1 AndAlso Cls.lstFotosTodas.Count > 0 Then
            Cls.Foto = Cls.lstFotosTodas(nro)
            ' TopMost is turned off only while DescargarImagenes runs, so other windows can come
            ' above the form. If that call throws, TopMost stays off.
            TopMost = False
            Dim lst As New List(Of foto)
            lst.Add(Cls.Foto)
            Cls.DescargarImagenes(lst)
            TopMost = True
        End If
    End Sub

    ''' <summary>
    ''' Gives other code access to the panel that holds the picture box.
    ''' </summary>
    Public Function getPanel() As Panel
        getPanel = pnlTodo
    End Function

    Private Sub pdfViewer_Click(sender As Object, e As EventArgs) Handles pdfViewer.Click
    End Sub

    Private Sub pbxImagen_Click(sender As Object, e As EventArgs) Handles pbxImagen.Click
    End Sub
End Class
