Imports System.IO

Public Class ExportarVisoresTests

    ''' <summary>
    ''' Builds a minimal PDF-like byte array with one "/Type /Page" object per page, numbered from
    ''' 3. For 2 pages it holds "3 0 obj" and "4 0 obj", and the viewer checks expect "2 páginas"
    ''' for it.
    ''' </summary>
    Private Shared Function PdfCon(paginas As Integer) As Byte()
        Return Text.Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & String.Concat(Enumerable.Range(3, paginas).Select(Function(i) i & " 0 obj << /Type /Page /Parent 2 0 R >> endobj" & vbLf)) & "%%EOF")
    End Function

    ''' <summary>A photo of the product p, number nro.</summary>
    Private Shared Function Foto(p As producto, nombre As String, archivo As Byte(), nro As Integer) As foto
        ' nro becomes nro_orden, which sets the order the viewers step through.
        Return FotoNueva(New foto With {.producto_id = p.id, .nro_orden = nro}, nombre, archivo)
    End Function

    Private Shared Sub Tecla(frm As Form, k As Keys)
        ' Passes a KeyEventArgs for k to the form's OnKeyDown, as a key press would.
        Llamar(frm, "OnKeyDown", New KeyEventArgs(k))
    End Sub

    Private Shared Sub Descargar(frm As Form)
        ' The download link must be visible before its first link is passed as the clicked one.
        Dim lkl = Control(Of LinkLabel)(frm, "lklDescargar")
        Assert.True(lkl.Visible)
        SinAvisos(Sub() Llamar(lkl, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(lkl.Links(0))))
    End Sub

    ''' <summary>Runs the action and checks that it showed no dialog (one that shows up is closed, not left hanging).</summary>
    Private Shared Sub SinAvisos(accion As Action)
        ' One OK answer is queued and must still be pending afterwards, which proves that no
        ' dialog appeared. If one does appear, that answer closes it and the failure message lists
        ' what was seen.
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK))
            accion()
            Assert.True(d.Pendientes = 1, String.Join(" / ", d.Vistos))
        End Using
    End Sub

    ''' <summary>
    ''' Export to a folder, gated by the EXPORTAR IMAGENES PRODUCTOS permission.
    ''' </summary>
    <Fact>
    Public Sub ExportarFotosAUnaCarpeta()
        Preparar()
        Dim destino = CarpetaNueva()
        Dim p = Prod("A1")
        Dim a = Foto(p, "a.png", Png(40, 30), 1), b = Foto(p, "b.pdf", PdfCon(1), 2)
        Dim frm = Galeria(p)
        Marcar(frm, a.id, b.id)
        ' The permission is unknown at first: it is stored and refused, so Exportar is disabled.
        AbrirMenu(frm)
        Assert.False(Item(frm, "btnExportarFoto").Enabled)
        Sql("UPDATE usuario_autorizado SET autorizado = true WHERE usuario = 'admin' AND nombre = @p0", "EXPORTAR IMAGENES PRODUCTOS")
        AbrirMenu(frm)
        Assert.True(Item(frm, "btnExportarFoto").Enabled)
        Using d As New Dialogos(Dialogos.Archivos(Path.Combine(destino, "x")), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnExportarFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
            ' The folder dialog is the first dialog seen; the second is the summary with the count
            ' of 2 and the chosen folder, without the "x" part of the path.
            Assert.Equal("MessageBoxForm: : Se descargaron 2 imágenes en: " & destino, d.Vistos(1))
        End Using
        Using img = Image.FromFile(Path.Combine(destino, "a.png"))
            ' The PNG is written as JPEG under its own name and keeps its 40 x 30 size, while the
            ' PDF is copied byte for byte.
            Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, img.RawFormat.Guid)
            Assert.Equal(New Size(40, 30), img.Size)
        End Using
        Assert.Equal(PdfCon(1), File.ReadAllBytes(Path.Combine(destino, "b.pdf")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub FotosSinGuardarNiSeExportanNiSeVen()
        Preparar()
        ' The permission is granted up front, so the disabled Exportar can only be due to the
        ' unsaved photo.
        Sql("INSERT INTO usuario_autorizado (usuario, nombre, autorizado) VALUES ('admin', @p0, true)", "EXPORTAR IMAGENES PRODUCTOS")
        Dim p = Prod("A1")
        Dim nueva As New foto With {.producto_id = p.id, .foto = Png(20, 10), .EstadoFila = "N"c}
        Dim frm = Galeria(New List(Of foto) From {nueva}, persistir:=False)
        ' The tile is the PictureBox whose Tag is a foto; Single requires exactly one.
        Dim tile = Controles(frm).OfType(Of PictureBox).Single(Function(x) TypeOf x.Tag Is foto)
        Marcar(frm, nueva.id)
        AbrirMenu(frm)
        Assert.False(Item(frm, "btnExportarFoto").Enabled)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK))
            ' A double-click shows the "save first" message, and no FrmImagen is opened.
            Llamar(tile, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal(0, d.Pendientes)
            Assert.Equal("MessageBoxForm: : Debe guardar los cambios para poder ver el contenido del archivo.", d.Vistos(0))
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of FrmImagen))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ExportarComoDescargaEnVirtualUI()
        Preparar()
        Dim descargas = CarpetaNueva()
        Environment.SetEnvironmentVariable("VIRTUALUI_DESCARGAS", descargas)
        Dim p = Prod("A1")
        Dim bytesPng = Png(20, 10)
        Dim a = Foto(p, "a.png", bytesPng, 1), b = Foto(p, "b.pdf", PdfCon(2), 2)
        Dim cls As New ClsImagenFoto
        ' One photo is delivered as it is.
        SinAvisos(Sub() cls.DescargarImagenes(New List(Of foto) From {b}))
        Assert.Equal({"b.pdf"}, Directory.GetFiles(descargas).Select(Function(x) Path.GetFileName(x)))
        Assert.Equal(PdfCon(2), File.ReadAllBytes(Path.Combine(descargas, "b.pdf")))
        ' Several go in one zip.
        SinAvisos(Sub() cls.DescargarImagenes(New List(Of foto) From {a, b}))
        Using zip = IO.Compression.ZipFile.OpenRead(Directory.GetFiles(descargas, "Imagenes_*.zip").Single)
            Assert.Equal({"a.png", "b.pdf"}, zip.Entries.Select(Function(x) x.FullName))
            Using s = zip.Entries(0).Open, ms As New MemoryStream
                s.CopyTo(ms)
                Assert.Equal(bytesPng, ms.ToArray)
            End Using
        End Using
        ' The variable is cleared so that later tests in the same process do not download into
        ' this folder.
        Environment.SetEnvironmentVariable("VIRTUALUI_DESCARGAS", Nothing)
    End Sub

    <Fact>
    Public Sub VerPdfDeLasFotosSeleccionadas()
        Preparar()
        Dim descargas = CarpetaNueva()
        Dim p = Prod("A1")
        Dim a = Foto(p, "a.png", Png(20, 10), 1), b = Foto(p, "uno.pdf", PdfCon(1), 2), c = Foto(p, "tres.pdf", PdfCon(3), 3)
        Dim frm = Galeria(p)
        Marcar(frm, a.id, b.id, c.id)
        AbrirMenu(frm)
        Assert.True(Item(frm, "btnVerPdf").Available)
        Item(frm, "btnVerPdf").PerformClick()
        Esperar()
        ' Only the PDFs are in the viewer, in their order; arrows and keys go round.
        Dim v = Application.OpenForms.OfType(Of FrmPdfViewer).Single
        Dim pdf = Control(Of Spire.PdfViewer.Forms.PdfViewer)(v, "pdfViewer")
        ' The PNG is skipped, so the viewer opens at uno.pdf (1 page). Right goes to tres.pdf (3
        ' pages), right again wraps to uno.pdf, and left wraps back to tres.pdf.
        Assert.Equal("PDF 1.4, 1 página", pdf.Text)
        Assert.Equal("A1: uno.pdf", Control(Of Label)(v, "lblTitulo").Text)
        Llamar(Control(Of PictureBox)(v, "pbxDcha"), "OnClick", EventArgs.Empty)
        Assert.Equal("PDF 1.4, 3 páginas", pdf.Text)
        Tecla(v, Keys.Right)
        Assert.Equal("PDF 1.4, 1 página", pdf.Text)
        Llamar(Control(Of PictureBox)(v, "pbxIzq"), "OnClick", EventArgs.Empty)
        Assert.Equal("PDF 1.4, 3 páginas", pdf.Text)
        Assert.Contains("tres.pdf", Control(Of Label)(v, "lblTitulo").Text)
        ' Set just before the download, so Descargar writes the PDF on screen, tres.pdf, into this
        ' folder.
        Environment.SetEnvironmentVariable("VIRTUALUI_DESCARGAS", descargas)
        Descargar(v)
        Assert.Equal(PdfCon(3), File.ReadAllBytes(Path.Combine(descargas, "tres.pdf")))
        Tecla(v, Keys.Escape)
        ' Escape may either dispose or hide the viewer; both count as closed.
        Assert.True(v.IsDisposed OrElse Not v.Visible)
        CerrarFormularios()
    End Sub

    <Fact>
    Public Sub VisorDeFotosYDocumentos()
        Preparar()
        Dim descargas = CarpetaNueva()
        Dim p = Prod("A1")
        ' The sizes hit each scaling case: 1600 x 400 (ratio 4), 2000 x 1900 (landscape but nearly
        ' square) and 300 x 600 (ratio 0.5). The docx bytes are not an image.
        Dim fotos = {Foto(p, "ancha.png", Png(1600, 400), 1), Foto(p, "cuadrada.png", Png(2000, 1900), 2), Foto(p, "alta.png", Png(300, 600), 3),
            Foto(p, "doc.pdf", PdfCon(2), 4), Foto(p, "nota.docx", {1, 2, 3, 4}, 5)}
        Dim frm = Galeria(p)
        Marcar(frm, fotos.Select(Function(f) f.id).ToArray)
        ' A double-click on a tile opens the viewer at that photo.
        Dim tile = Controles(frm).OfType(Of PictureBox).First(Function(x) TypeOf x.Tag Is foto AndAlso CType(x.Tag, foto).vAdicNombreArchivo = "ancha.png")
        Llamar(tile, "OnDoubleClick", EventArgs.Empty)
        Esperar()
        Dim v = Application.OpenForms.OfType(Of FrmImagen).Single
        Dim pbx = Control(Of PictureBox)(v, "pbxImagen"), pnl = Control(Of Panel)(v, "pnlTodo")
        Dim spl = Control(Of SplitContainer)(v, "splPrincipal")
        Assert.Equal("A1: ancha.png", Control(Of Label)(v, "lblTitulo").Text)
        ' Landscape: as wide as the panel (never wider than the picture), height in proportion.
        Assert.Equal(Math.Min(pnl.Width, 1600), pbx.Width)
        Assert.InRange(pbx.Height, pbx.Width \ 4 - 1, pbx.Width \ 4 + 1)
        Assert.False(Control(Of LinkLabel)(v, "lklDescargar").Visible)
        ' Landscape, but too high at the panel's width: as high as the panel.
        Tecla(v, Keys.Right)
        ' At the panel's width, 2000 x 1900 would be taller than the panel, so the height is bound
        ' to the panel and the image sits at the top.
        Assert.Equal(pnl.Height, pbx.Height)
        Assert.Equal(0, pbx.Top)
        ' Portrait: as high as the panel.
        Tecla(v, Keys.Right)
        Assert.Equal(pnl.Height, pbx.Height)
        ' The height equals the panel's and the width is half of it, within 1 for rounding.
        Assert.InRange(pbx.Width, pnl.Height \ 2 - 1, pnl.Height \ 2 + 1)
        ' A PDF goes to the PDF viewer.
        Llamar(Control(Of PictureBox)(v, "pbxDcha"), "OnClick", EventArgs.Empty)
        ' The image pane collapses while the embedded viewer shows the two-page PDF.
        Assert.True(spl.Panel1Collapsed)
        Assert.Equal("PDF 1.4, 2 páginas", Control(Of Spire.PdfViewer.Forms.PdfViewer)(v, "pdfViewer").Text)
        ' Another document shows its icon, unscaled, and can be downloaded.
        Tecla(v, Keys.Right)
        Assert.False(spl.Panel1Collapsed)
        ' The docx shows a 64-pixel-wide icon, centred and unscaled, and the download link is
        ' available for it.
        Assert.Equal(PictureBoxSizeMode.CenterImage, pbx.SizeMode)
        Assert.Equal(64, pbx.Image.Width)
        Environment.SetEnvironmentVariable("VIRTUALUI_DESCARGAS", descargas)
        Descargar(v)
        Assert.Equal(New Byte() {1, 2, 3, 4}, File.ReadAllBytes(Path.Combine(descargas, "nota.docx")))
        ' Past the last comes the first; before the first, the last.
        Tecla(v, Keys.Right)
        Assert.Equal("A1: ancha.png", Control(Of Label)(v, "lblTitulo").Text)
        Tecla(v, Keys.Left)
        Assert.Equal("A1: nota.docx", Control(Of Label)(v, "lblTitulo").Text)
        Tecla(v, Keys.Escape)
        Assert.True(v.IsDisposed OrElse Not v.Visible)
        CerrarFormularios()
    End Sub

End Class
