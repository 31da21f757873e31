' Shows the PDF entries of a list of foto records one at a time in a maximized, topmost form, with
' navigation that wraps around from either end. The constructor keeps only the pdf entries, sorted
' by nro_orden, and picks the starting index. Load passes that list to ClsFoto.GetWsFotosReales
' before the first MostrarPdf call, which displays each entry's fotoReal bytes. NroOrdenFoto is
' the shared cursor: navigation moves it, and both MostrarPdf and the download link read it.
Imports System.IO
Imports modEntities
Imports modEstilos
Imports modFunciones
Imports modWebServices

Public Class FrmPdfViewer
    ''' <summary>
    ''' Index into Cls.lstFotosTodas of the PDF on screen. It stays 0 unless the constructor finds
    ''' fotoUbicar.
    ''' </summary>
    Private NroOrdenFoto As Integer

    Private Cls As New ClsImagenFoto

    Public Sub New(ByVal lstF As List(Of foto), Optional ByVal fotoUbicar As foto = Nothing)
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Cls.lstFotosTodas = lstF.Where(Function(fot) fot.vAdicExtensionArchivo = "pdf").OrderBy(Function(fot) fot.nro_orden).ToList

        ' Only the id is compared, so fotoUbicar can be a different instance. If it is not among
        ' the pdf entries, IndexOf returns -1 and the cursor falls back to the first PDF.
        If fotoUbicar IsNot Nothing Then
            Dim fot As foto = Cls.lstFotosTodas.Find(Function(x) x.id = fotoUbicar.id)
            NroOrdenFoto = Cls.lstFotosTodas.IndexOf(fot)

            If NroOrdenFoto = -1 Then NroOrdenFoto = 0
        End If
    End Sub

    Private Sub FrmImagen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        pbxIzq.Image = My.Resources.left
        pbxDcha.Image = My.Resources.right

        ClsEstilo.AplicarPropiedad(lblTitulo, "Forecolor", "colorresaltado")

        ' Double-clicking the viewer uses the panel's handler, so both toggle the window size.
        AddHandler pdfViewer.DoubleClick, AddressOf pnlTodo_DoubleClick

        pbxIzq.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
        pbxDcha.Anchor = AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom

        WindowState = FormWindowState.Maximized

        ClsFoto.GetWsFotosReales(Cls.lstFotosTodas, True)

        TopMost = True

        MostrarPdf()
    End Sub

    Private Sub MostrarPdf()
        ' Skips the case with no PDFs, where indexing the list would throw.
        If NroOrdenFoto > -1 AndAlso Cls.lstFotosTodas.Count > 0 Then
            Cls.Foto = Cls.lstFotosTodas(NroOrdenFoto)
            With Cls.Foto
                ' The title is "cod_bar: name" for a product entry, and it is replaced by
                ' "nro_orden: name" when the entry has an order.
                lblTitulo.Text = IIf(.producto_id = 0, "", .Producto.cod_bar & ": ") & .vAdicNombreArchivo
                If .orden_id <> 0 Then lblTitulo.Text = .Orden.nro_orden & ": " & .vAdicNombreArchivo

                ' When an entry has no fotoReal, the title still changes but the viewer keeps
                ' showing the previous document.
                If .fotoReal IsNot Nothing Then
                    Dim strm As Stream = New MemoryStream(.fotoReal)

                    If strm IsNot Nothing Then
                        pdfViewer.LoadFromStream(strm)
                        lklDescargar.Visible = True

                        Me.Focus() 'esto es para que me tome los botones de derecha a izquierda
                    End If
                End If
            End With

        End If
    End Sub

    Private Sub pdfViewer_Click(sender As Object, e As EventArgs) Handles pdfViewer.Click
        If WindowState = FormWindowState.Maximized Then
            WindowState = FormWindowState.Normal
        Else
            WindowState = FormWindowState.Maximized
        End If
    End Sub

    ''' <summary>
    ''' With 3 PDFs, going right from index 2 gives 0 and going left from 0 gives 2. With an empty
    ''' list, going left sets -1, which the display and download code skip.
    ''' </summary>
    Private Sub pbx_Click(sender As Object, e As EventArgs) Handles pbxIzq.Click, pbxDcha.Click
        If sender Is pbxDcha Then
            If NroOrdenFoto < Cls.lstFotosTodas.Count - 1 Then
                NroOrdenFoto += 1
            Else
                NroOrdenFoto = 0
            End If
        Else
            If NroOrdenFoto > 0 Then
                NroOrdenFoto -= 1
            Else
                NroOrdenFoto = Cls.lstFotosTodas.Count - 1
            End If
        End If

        MostrarPdf()
    End Sub

    Private Sub pnlTodo_SizeChanged(sender As Object, e As EventArgs) Handles pnlTodo.SizeChanged
    End Sub

    Private Sub pnlTodo_DoubleClick(sender As Object, e As EventArgs) Handles pnlTodo.DoubleClick
        If WindowState = FormWindowState.Maximized Then
            WindowState = FormWindowState.Normal
        Else
            WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub FrmImagen_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Right Then
            pbx_Click(pbxDcha, Nothing)
        ElseIf e.KeyCode = Keys.Left Then
            pbx_Click(pbxIzq, Nothing)
        ElseIf e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Forwards the arrow and Escape keys so they still work while the link label has focus.
    ''' </summary>
    Private Sub lklDescargar_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles lklDescargar.PreviewKeyDown
        FrmImagen_KeyDown(sender, New KeyEventArgs(e.KeyData))
    End Sub

    Private Sub lklDescargar_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklDescargar.LinkClicked
        If NroOrdenFoto > -1 AndAlso Cls.lstFotosTodas.Count > 0 Then
            Cls.Foto = Cls.lstFotosTodas(NroOrdenFoto)

            ' The form is no longer topmost while DescargarImagenes runs on a one-item list
            ' holding the current entry, and becomes topmost again afterward.
            TopMost = False
            Dim lstS As New List(Of foto)
            lstS.Add(Cls.Foto)


            Cls.DescargarImagenes(lstS)

            TopMost = True
        End If
    End Sub
End Class
