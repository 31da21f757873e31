Imports System.IO

''' <summary>Data and menu helpers of the export, viewer and template tests (helper t2).</summary>
Friend Module T2Util
    Friend Function T2Producto() As producto
        Dim p As New producto With {.cod_bar = "A1", .descripcion = "ARROZ"}
        p.Insert(ClsVariablesSesion.Instancia.getConn, Nothing)
        Return p
    End Function

    ''' <summary>Stores a photo (picture, or the icon of a document) and returns it as read from the table.</summary>
    Friend Function T2Foto(productoId As Integer, nombre As String, archivo As Byte(), nro As Integer, Optional salutacionId As Integer = 0) As foto
        Dim img = modFunciones.FuncUtiles.Bytes2Image(archivo)
        Dim f As New foto With {.producto_id = productoId, .salutacion_id = salutacionId, .nro_orden = nro, .fecha_alta = Now, .vArchivoAGuardar = archivo,
            .foto = If(img Is Nothing, modFunciones.FuncUtiles.Image2Bytes(foto.vIconoArchivo(nombre)), archivo)}
        If img IsNot Nothing Then f.ancho = img.Width : f.alto = img.Height
        f.setAdicional("NOMBRE", nombre)
        f.Insert(ClsVariablesSesion.Instancia.getConn, Nothing)
        Dim leida As New foto
        leida.FillByfoto(f.id, ClsVariablesSesion.Instancia.getConn)
        Return leida
    End Function

    Friend Function T2Png(ancho As Integer, alto As Integer, Optional color As Color = Nothing) As Byte()
        Return File.ReadAllBytes(ImagenNueva(CarpetaNueva(), "x.png", ancho, alto, color))
    End Function

    Friend Function T2Pdf(paginas As Integer) As Byte()
        Return Text.Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & String.Concat(Enumerable.Range(3, paginas).Select(Function(i) i & " 0 obj << /Type /Page /Parent 2 0 R >> endobj" & vbLf)) & "%%EOF")
    End Function

    ''' <summary>Opens the gallery on the product with every tile ticked.</summary>
    Friend Function T2Galeria(p As producto) As FrmImagenes
        Dim frm As New FrmImagenes(False, True)
        frm.CargarImagenes(p)
        frm.Show()
        Esperar()
        For Each chk In Controles(frm).OfType(Of CheckBox).Where(Function(c) TypeOf c.Tag Is foto)
            chk.Checked = True
        Next
        Return frm
    End Function

    ''' <summary>Opens and closes the context menu (its Opening sets the items up) and returns the item.</summary>
    Friend Function T2Menu(frm As Form, item As String, Optional menu As String = "_cmsImagen", Optional origen As Control = Nothing) As ToolStripMenuItem
        Dim cms = CType(Campo(frm, menu), ContextMenuStrip)
        cms.Show(If(origen, frm), New Point(2, 2))
        ' A right click on a control makes it the menu's SourceControl.
        If origen IsNot Nothing Then Llamar(cms, "SetSourceControl", origen)
        Esperar(30)
        cms.Close()
        Return CType(Campo(frm, "_" & item), ToolStripMenuItem)
    End Function

    Friend Sub T2Tecla(frm As Form, tecla As Keys)
        Llamar(frm, "OnKeyDown", New KeyEventArgs(tecla))
    End Sub

    Friend Sub T2Descargar(frm As Form)
        Dim lkl = Control(Of LinkLabel)(frm, "lklDescargar")
        Assert.True(lkl.Visible)
        T2SinAvisos(Sub() Llamar(lkl, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(lkl.Links(0))))
    End Sub

    ''' <summary>Runs the action and checks that it showed no dialog (one that shows up is closed, not left hanging).</summary>
    Friend Sub T2SinAvisos(accion As Action)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK))
            accion()
            Assert.True(d.Pendientes = 1, String.Join(" / ", d.Vistos))
        End Using
    End Sub
End Module

Public Class ExportarVisoresTests

    <Fact>
    Public Sub ExportarFotosAUnaCarpeta()
        Preparar()
        Dim destino = CarpetaNueva()
        Dim p = T2Producto()
        T2Foto(p.id, "a.png", T2Png(40, 30), 1)
        T2Foto(p.id, "b.pdf", T2Pdf(1), 2)
        Dim frm = T2Galeria(p)
        ' The permission is unknown at first: it is stored and refused, so Exportar is disabled.
        Assert.False(T2Menu(frm, "btnExportarFoto").Enabled)
        Sql("UPDATE usuario_autorizado SET autorizado = true WHERE usuario = 'admin' AND nombre = @p0", "EXPORTAR IMAGENES PRODUCTOS")
        Dim item = T2Menu(frm, "btnExportarFoto")
        Assert.True(item.Enabled)
        Dim aviso = ""
        Using d As New Dialogos(Dialogos.Archivos(Path.Combine(destino, "x")), Sub(f)
                                                                                  aviso = CStr(Campo(f, "msgbox_text"))
                                                                                  f.DialogResult = DialogResult.OK
                                                                              End Sub)
            item.PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal("Se descargaron 2 imágenes en: " & destino, aviso)
        Using img = Image.FromFile(Path.Combine(destino, "a.png"))
            Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, img.RawFormat.Guid)
            Assert.Equal(New Size(40, 30), img.Size)
        End Using
        Assert.Equal(T2Pdf(1), File.ReadAllBytes(Path.Combine(destino, "b.pdf")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub FotosSinGuardarNiSeExportanNiSeVen()
        Preparar()
        Sql("INSERT INTO usuario_autorizado (usuario, nombre, autorizado) VALUES ('admin', @p0, true)", "EXPORTAR IMAGENES PRODUCTOS")
        Dim p = T2Producto()
        Dim nueva As New foto With {.producto_id = p.id, .foto = T2Png(20, 10), .EstadoFila = "N"c}
        Dim frm As New FrmImagenes(False, True, persistir:=False)
        frm.CargarImagenes(New List(Of foto) From {nueva})
        frm.Show()
        Esperar()
        Dim tile = Controles(frm).OfType(Of PictureBox).Single(Function(x) TypeOf x.Tag Is foto)
        Controles(frm).OfType(Of CheckBox).Single(Function(x) TypeOf x.Tag Is foto).Checked = True
        Assert.False(T2Menu(frm, "btnExportarFoto").Enabled)
        Dim aviso = ""
        Using d As New Dialogos(Sub(f)
                                    aviso = CStr(Campo(f, "msgbox_text"))
                                    f.DialogResult = DialogResult.OK
                                End Sub)
            Llamar(tile, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal("Debe guardar los cambios para poder ver el contenido del archivo.", aviso)
        Assert.Empty(Application.OpenForms.OfType(Of FrmImagen))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ExportarComoDescargaEnVirtualUI()
        Preparar()
        Dim descargas = CarpetaNueva()
        Environment.SetEnvironmentVariable("VIRTUALUI_DESCARGAS", descargas)
        Dim p = T2Producto()
        Dim png = T2Png(20, 10)
        Dim a = T2Foto(p.id, "a.png", png, 1), b = T2Foto(p.id, "b.pdf", T2Pdf(2), 2)
        Dim cls As New ClsImagenFoto
        ' One photo is delivered as it is.
        T2SinAvisos(Sub() cls.DescargarImagenes(New List(Of foto) From {b}))
        Assert.Equal({"b.pdf"}, Directory.GetFiles(descargas).Select(Function(x) Path.GetFileName(x)))
        Assert.Equal(T2Pdf(2), File.ReadAllBytes(Path.Combine(descargas, "b.pdf")))
        ' Several go in one zip.
        T2SinAvisos(Sub() cls.DescargarImagenes(New List(Of foto) From {a, b}))
        Using zip = IO.Compression.ZipFile.OpenRead(Directory.GetFiles(descargas, "Imagenes_*.zip").Single)
            Assert.Equal({"a.png", "b.pdf"}, zip.Entries.Select(Function(x) x.FullName))
            Using s = zip.Entries(0).Open, ms As New MemoryStream
                s.CopyTo(ms)
                Assert.Equal(png, ms.ToArray)
            End Using
        End Using
        Environment.SetEnvironmentVariable("VIRTUALUI_DESCARGAS", Nothing)
    End Sub

    <Fact>
    Public Sub VerPdfDeLasFotosSeleccionadas()
        Preparar()
        Dim descargas = CarpetaNueva()
        Dim p = T2Producto()
        T2Foto(p.id, "a.png", T2Png(20, 10), 1)
        T2Foto(p.id, "uno.pdf", T2Pdf(1), 2)
        T2Foto(p.id, "tres.pdf", T2Pdf(3), 3)
        Dim frm = T2Galeria(p)
        Dim item = T2Menu(frm, "btnVerPdf")
        Assert.True(item.Available)
        item.PerformClick()
        Esperar()
        ' Only the PDFs are in the viewer, in their order; arrows and keys go round.
        Dim v = Application.OpenForms.OfType(Of FrmPdfViewer).Single
        Dim pdf = Control(Of Spire.PdfViewer.Forms.PdfViewer)(v, "pdfViewer")
        Assert.Equal("PDF 1.4, 1 página", pdf.Text)
        Assert.Equal("A1: uno.pdf", Control(Of Label)(v, "lblTitulo").Text)
        Llamar(Control(Of PictureBox)(v, "pbxDcha"), "OnClick", EventArgs.Empty)
        Assert.Equal("PDF 1.4, 3 páginas", pdf.Text)
        T2Tecla(v, Keys.Right)
        Assert.Equal("PDF 1.4, 1 página", pdf.Text)
        Llamar(Control(Of PictureBox)(v, "pbxIzq"), "OnClick", EventArgs.Empty)
        Assert.Equal("PDF 1.4, 3 páginas", pdf.Text)
        Assert.Contains("tres.pdf", Control(Of Label)(v, "lblTitulo").Text)
        Environment.SetEnvironmentVariable("VIRTUALUI_DESCARGAS", descargas)
        T2Descargar(v)
        Assert.Equal(T2Pdf(3), File.ReadAllBytes(Path.Combine(descargas, "tres.pdf")))
        T2Tecla(v, Keys.Escape)
        Assert.True(v.IsDisposed OrElse Not v.Visible)
        CerrarFormularios()
    End Sub

    <Fact>
    Public Sub VisorDeFotosYDocumentos()
        Preparar()
        Dim descargas = CarpetaNueva()
        Dim p = T2Producto()
        T2Foto(p.id, "ancha.png", T2Png(1600, 400), 1)
        T2Foto(p.id, "alta.png", T2Png(300, 600), 2)
        T2Foto(p.id, "doc.pdf", T2Pdf(2), 3)
        T2Foto(p.id, "nota.docx", {1, 2, 3, 4}, 4)
        Dim frm = T2Galeria(p)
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
        ' Portrait: as high as the panel.
        T2Tecla(v, Keys.Right)
        Assert.Equal(pnl.Height, pbx.Height)
        Assert.InRange(pbx.Width, pnl.Height \ 2 - 1, pnl.Height \ 2 + 1)
        ' A PDF goes to the PDF viewer.
        Llamar(Control(Of PictureBox)(v, "pbxDcha"), "OnClick", EventArgs.Empty)
        Assert.True(spl.Panel1Collapsed)
        Assert.Equal("PDF 1.4, 2 páginas", Control(Of Spire.PdfViewer.Forms.PdfViewer)(v, "pdfViewer").Text)
        ' Another document shows its icon, unscaled, and can be downloaded.
        T2Tecla(v, Keys.Right)
        Assert.False(spl.Panel1Collapsed)
        Assert.Equal(PictureBoxSizeMode.CenterImage, pbx.SizeMode)
        Assert.Equal(64, pbx.Image.Width)
        Environment.SetEnvironmentVariable("VIRTUALUI_DESCARGAS", descargas)
        T2Descargar(v)
        Assert.Equal(New Byte() {1, 2, 3, 4}, File.ReadAllBytes(Path.Combine(descargas, "nota.docx")))
        ' Past the last comes the first; before the first, the last.
        T2Tecla(v, Keys.Right)
        Assert.Equal("A1: ancha.png", Control(Of Label)(v, "lblTitulo").Text)
        T2Tecla(v, Keys.Left)
        Assert.Equal("A1: nota.docx", Control(Of Label)(v, "lblTitulo").Text)
        T2Tecla(v, Keys.Escape)
        Assert.True(v.IsDisposed OrElse Not v.Visible)
        CerrarFormularios()
    End Sub

End Class
