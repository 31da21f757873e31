Imports System.IO
Imports Newtonsoft.Json

Public Class PlantillasWebTests

    ''' <summary>A greeting of category CUMPLE with its variables, sent to the client PEREZ ANA.</summary>
    Private Function Saludo() As salutacion_linea
        Dim cli As New entidad With {.apellido = "PEREZ", .nombre = "ANA", .nro_documento = "123"}
        cli.Insert(Conn, Nothing)
        Dim s As New salutacion With {.asunto = "Cumple", .Salutacion_categoria = "CUMPLE"}
        s.Insert(Conn, Nothing)
        Dim sl As New salutacion_linea With {.salutacion_id = s.id, .cliente_id = cli.id}
        sl.Insert(Conn, Nothing)
        Sql("INSERT INTO parametro (nombre, valor) VALUES (@p0, @p1)", "VARIABLES SALUTACION CUMPLE", "AyN=NOMBRE Y APELLIDO|nro_documento=DOCUMENTO")
        Return sl
    End Function

    ''' <summary>The columns of img where rows desde to desde + 40 hold a pixel of the text's colour (tinta).</summary>
    Private Shared Function ColumnasConTinta(img As Bitmap, desde As Integer, tinta As Func(Of Color, Boolean)) As List(Of Integer)
        Return Enumerable.Range(0, img.Width).Where(Function(x) Enumerable.Range(desde, 40).Any(Function(y) tinta(img.GetPixel(x, y)))).ToList
    End Function
    ''' <summary>Text drawn in red.</summary>
    Private Shared ReadOnly Rojo As Func(Of Color, Boolean) = Function(c) c.R > 200 AndAlso c.G < 80

    <Fact>
    Public Sub EditorDePlantilla()
        Preparar()
        Dim sl = Saludo()
        Dim f = FotoNueva(New foto With {.salutacion_id = sl.salutacion_id, .nro_orden = 1}, "fondo.png", Png(600, 450, Color.White))
        ' Edited with a greeting line without a client, through the example's start "plantilla FOTO LINEA": the
        ' host stores the photo when the editor returns OK.
        Dim sinCliente As New salutacion_linea With {.salutacion_id = sl.salutacion_id}
        sinCliente.Insert(Conn, Nothing)
        Dim esperado As String() = Nothing
        Arrancar(Of FrmImgEdit)(
            Sub(frm)
                ' The variables of the greeting's category are offered; each one chosen becomes a label.
                Dim agregar = CType(Campo(frm, "_btnAgregar"), ToolStripDropDownButton)
                Assert.Equal({"NOMBRE Y APELLIDO", "DOCUMENTO"}, agregar.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text))
                agregar.DropDownItems(0).PerformClick()
                agregar.DropDownItems(1).PerformClick()
                Dim panel = CType(Campo(frm, "_spcTodo"), SplitContainer).Panel2
                Dim lbl = panel.Controls.OfType(Of Label).Single(Function(l) l.Text = "NOMBRE Y APELLIDO")
                Dim doc = panel.Controls.OfType(Of Label).Single(Function(l) l.Text = "DOCUMENTO")
                ' Drag: the label follows the mouse from where it was grabbed.
                Dim inicio = lbl.Location
                Cursor.Position = New Point(300, 300)
                Llamar(lbl, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                Cursor.Position = New Point(340, 320)
                Llamar(CType(Campo(frm, "_picImagen"), PictureBox), "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 50, 60, 0))
                Llamar(lbl, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                Assert.Equal(New Point(inicio.X + 40, inicio.Y + 20), lbl.Location)
                ' The format bar now edits the grabbed label.
                Dim barra = CType(Campo(frm, "_UcBarraFormato1"), UC_BarraFormato.UCBarraFormato)
                Assert.True(barra.Enabled)
                barra.chkNegrita.Checked = True
                barra.cbxTamanio.SelectedItem = "14"
                Using d As New Dialogos(Sub(c)
                                            CType(Campo(c, "owner"), ColorDialog).Color = Color.Red
                                            c.DialogResult = DialogResult.OK
                                        End Sub)
                    barra.btnColor.PerformClick()
                    Assert.Equal(0, d.Pendientes)
                End Using
                Assert.True(lbl.Font.Bold)
                Assert.Equal(14.0F, lbl.Font.SizeInPoints)
                Assert.Equal(Color.Red.ToArgb, lbl.ForeColor.ToArgb)
                ' Align and remove from the label's own menu.
                AbrirMenu(frm, menu:="cmtLbl", origen:=lbl)
                Item(frm, "btnAlinearIzquierda").PerformClick()
                AbrirMenu(frm, menu:="cmtLbl", origen:=doc)
                Item(frm, "btnQuitarLbl").PerformClick()
                Assert.False(panel.Controls.Contains(doc))
                ' Preview hides the labels (their text is drawn: aligned left, it starts where the label
                ' starts), a second click brings them back.
                Dim preview = CType(Campo(frm, "_btnPreview"), ToolStripButton)
                preview.PerformClick()
                Assert.False(lbl.Visible OrElse panel.Controls.Contains(lbl))
                Dim pic = CType(Campo(frm, "_picImagen"), PictureBox), x = lbl.Left + 4
                Using pantalla As New Bitmap(pic.Width, pic.Height), g = Graphics.FromImage(pantalla)
                    g.CopyFromScreen(pic.PointToScreen(Point.Empty), Point.Empty, pic.Size)
                    Dim rojas = ColumnasConTinta(pantalla, lbl.Top + 1, Rojo)
                    Assert.True(rojas.Count > 20 AndAlso rojas.Min >= x - 2, String.Join(",", rojas))
                End Using
                preview.PerformClick()
                Assert.True(lbl.Visible AndAlso panel.Controls.Contains(lbl))
                AbrirMenu(frm, menu:="cmtLbl", origen:=lbl)
                Item(frm, "btnCentrar").PerformClick()
                Assert.Equal(ContentAlignment.BottomCenter, lbl.TextAlign)
                Using d As New Dialogos(Dialogos.Escribir("www.ejemplo.com"))
                    CType(Campo(frm, "_btnUrl"), ToolStripButton).PerformClick()
                    Assert.Equal(0, d.Pendientes)
                End Using
                CType(Campo(frm, "_btnGuardar"), ToolStripButton).PerformClick()
                esperado = {"NOMBRE Y APELLIDO", CStr(lbl.Left + 4), CStr(lbl.Top + 1), "14", "True", "512", CStr(Color.Red.ToArgb)}
            End Sub, "plantilla", CStr(f.id), CStr(sinCliente.id))
        f.Refresh()
        Assert.Equal("www.ejemplo.com", f.getAdicional("url_foto"))
        Dim j = JsonConvert.DeserializeObject(Of List(Of jsonImg))(f.json).Single
        Assert.Equal(esperado, {j.nombreVariable, CStr(j.x), CStr(j.y), CStr(j.font_size), CStr(j.font_bold), j.alienacion, CStr(j.font_color)})
        ' Read-only preview: no tool bar, the client's values drawn instead of the labels.
        Dim vista As New FrmImgEdit(f, False, sl)
        vista.Show()
        Esperar(300)
        Assert.True(CType(Campo(vista, "_spcTodo"), SplitContainer).Panel1Collapsed)
        Dim etiqueta = CType(Campo(vista, "cls"), ClsImgEdit).lstImageEdit.Single.lblTexto
        Assert.Equal("PEREZ ANA", etiqueta.Text)
        Assert.False(etiqueta.Visible)
        CerrarFormularios()
        ' A template without a photo shows the placeholder.
        Using vacia As New FrmImgEdit(Nothing, False)
            Assert.NotNull(CType(Campo(vacia, "_picImagen"), PictureBox).Image)
        End Using
    End Sub

    <Fact>
    Public Sub PlantillaConLosDatosDelCliente()
        Preparar()
        Dim sl = Saludo()
        Dim fondo = Png(300, 200, Color.White)
        Dim f = FotoNueva(New foto With {.salutacion_id = sl.salutacion_id, .nro_orden = 1}, "fondo.png", fondo)
        Dim familia = FontFamily.GenericSansSerif.Name
        f.json = JsonConvert.SerializeObject({New jsonImg With {.x = 150, .y = 50, .nombreVariable = "NOMBRE Y APELLIDO", .font_size = 12, .fontfamily = familia,
                                                                .font_bold = True, .font_color = Color.Red.ToArgb, .alienacion = CStr(CInt(ContentAlignment.BottomCenter))}})
        Dim img = CType(New ClsImgEdit().getImagenSinVariables(f, sl), Bitmap)
        ' The same picture with the client's value drawn centred on x, from y down.
        Dim esperado = New Bitmap(Image.FromStream(New MemoryStream(fondo)))
        Using g = Graphics.FromImage(esperado), fuente As New Font(familia, 12, FontStyle.Bold)
            g.DrawString("PEREZ ANA", fuente, Brushes.Red, 150, 50, New StringFormat With {.Alignment = StringAlignment.Center})
        End Using
        Assert.Equal(esperado.Size, img.Size)
        Dim distintos = 0, rojos = 0
        For x = 0 To img.Width - 1
            For y = 0 To img.Height - 1
                If img.GetPixel(x, y) <> esperado.GetPixel(x, y) Then distintos += 1
                If img.GetPixel(x, y).R > 200 AndAlso img.GetPixel(x, y).G < 80 Then rojos += 1
            Next
        Next
        Assert.Equal(0, distintos)
        Assert.True(rojos > 20)
        ' Aligned left the text starts at x; aligned right it ends there.
        For Each alineacion In {ContentAlignment.BottomLeft, ContentAlignment.BottomRight}
            Dim j = JsonConvert.DeserializeObject(Of List(Of jsonImg))(f.json)
            j(0).alienacion = CStr(CInt(alineacion))
            f.json = JsonConvert.SerializeObject(j)
            Dim rojas = ColumnasConTinta(CType(New ClsImgEdit().getImagenSinVariables(f, sl), Bitmap), 50, Rojo)
            Assert.True(rojas.Count > 20 AndAlso If(alineacion = ContentAlignment.BottomLeft, rojas.Min >= 148, rojas.Max <= 152), alineacion & ": " & String.Join(",", rojas))
        Next
        ' A variable that is not of the greeting's category gives no picture.
        f.json = f.json.Replace("NOMBRE Y APELLIDO", "EDAD")
        Assert.Null(New ClsImgEdit().getImagenSinVariables(f, sl))
        ' The sample template (db/ejemplo.sql) for client 1: its variable, saved without an alignment, is
        ' drawn whole from its x (20).
        Preparar()
        Sql(File.ReadAllText(Path.Combine(RaizRepositorio, "db", "ejemplo.sql")))
        Dim muestra As New foto With {.id = 1}, linea As New salutacion_linea With {.id = 1}
        muestra.Refresh()
        linea.Refresh()
        Dim negras = ColumnasConTinta(CType(New ClsImgEdit().getImagenSinVariables(muestra, linea), Bitmap), 20, Function(c) c.GetBrightness < 0.3)
        Assert.True(negras.Count > 80 AndAlso negras.Min >= 18, String.Join(",", negras))
    End Sub

    <Fact>
    Public Sub IconoDeRelleno()
        Dim rojo = CType(ClsImgDinamica.getPlaceHolder(Color.Red, "A"), Bitmap)
        Dim azul = CType(ClsImgDinamica.getPlaceHolder(Color.Blue, ""), Bitmap)
        Assert.Equal(New Size(32, 32), rojo.Size)
        ' The shape in the given colour, transparent around it, the letter in black.
        Assert.Equal(Color.Red.ToArgb, rojo.GetPixel(5, 12).ToArgb)
        Assert.Equal(Color.Blue.ToArgb, azul.GetPixel(5, 12).ToArgb)
        Assert.Equal(0, rojo.GetPixel(28, 28).A)
        Dim negros = Function(b As Bitmap) Enumerable.Range(0, 32 * 32).Count(Function(i) b.GetPixel(i Mod 32, i \ 32).ToArgb = Color.Black.ToArgb)
        Assert.True(negros(rojo) > 5)
        Assert.Equal(0, negros(azul))
    End Sub

    <Fact>
    Public Sub FotosGuardadasEnElWebService()
        Preparar()
        Dim carpeta = CarpetaNueva()
        Dim url As String = Nothing
        Dim srv = ServidorWeb(carpeta, url)
        Try
            Sql("INSERT INTO parametro (nombre, valor) VALUES ('USA WEBSERVICE FOTOS', '1'), ('URL WEBSERVICE FOTOS', @p0)", url)
            Dim p = Prod("A1")
            Dim frm = Galeria(p)
            ' Saved: the row keeps no bytes, the service has the picture and the file.
            Using d As New Dialogos(Dialogos.Archivos(ImagenNueva(CarpetaNueva(), "w.png", 50, 20)), Dialogos.Cerrar(DialogResult.OK))
                Control(Of Button)(frm, "btnImportar").PerformClick()
                Assert.True(d.Pendientes = 1, String.Join(" / ", d.Vistos))
            End Using
            Dim id = CInt(Sql("SELECT id FROM foto WHERE producto_id = @p0", p.id))
            Assert.True(CBool(Sql("SELECT foto IS NULL AND archivo IS NULL FROM foto WHERE id = @p0", id)))
            Dim enWs = {"fotos", "archivos"}.Select(Function(x) Path.Combine(carpeta, x, id.ToString)).ToList
            For Each arch In enWs
                Using img = Image.FromFile(arch)
                    Assert.Equal(New Size(50, 20), img.Size)
                End Using
            Next
            ' Shown: the tile's picture was fetched back from the service.
            Dim tile = Controles(frm).OfType(Of PictureBox).Single(Function(x) TypeOf x.Tag Is foto)
            Assert.Equal(New Size(50, 20), tile.Image.Size)
            ' Deleted: the row and both files are gone.
            Marcar(frm, id)
            AbrirMenu(frm)
            Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes), Dialogos.Cerrar(DialogResult.OK))
                Item(frm, "btnEliminarFoto").PerformClick()
                Assert.Equal(0, d.Pendientes)
            End Using
            Assert.Equal(0L, CLng(Sql("SELECT count(*) FROM foto")))
            Assert.False(enWs.Any(Function(x) File.Exists(x)))
            ' Service down: the upload fails, is undone and told; the screen goes on.
            srv.Kill()
            srv.WaitForExit()
            Using d As New Dialogos(Dialogos.Archivos(ImagenNueva(CarpetaNueva(), "w.png")), Dialogos.Cerrar(DialogResult.OK), Dialogos.Cerrar(DialogResult.OK))
                Control(Of Button)(frm, "btnImportar").PerformClick()
                Assert.True(d.Pendientes = 1, String.Join(" / ", d.Vistos))
                Assert.Contains("Error al guardar", d.Vistos(1))
            End Using
            Assert.Equal(0L, CLng(Sql("SELECT count(*) FROM foto")))
            frm.Close()
        Finally
            If Not srv.HasExited Then srv.Kill()
            srv.WaitForExit()
        End Try
    End Sub

End Class
