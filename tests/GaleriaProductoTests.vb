Imports System.IO

''' <summary>FrmImagenes with a product or a category: gallery, import, description, characteristics, order, retire, delete, copy.</summary>
Public Class GaleriaProductoTests
    Implements IDisposable

    ''' <summary>
    ''' Folder for the image files made by NuevaFoto and by the import tests.
    ''' </summary>
    Private ReadOnly carpeta As String

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so Preparar runs before every test and each test
    ''' gets its own folder.
    ''' </summary>
    Public Sub New()
        Preparar()
        carpeta = CarpetaNueva()
    End Sub

    ''' <summary>
    ''' xUnit calls Dispose after each test, so forms are closed even when a test fails before it
    ''' calls Close.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CerrarFormularios()
    End Sub

#Region "Ayudas"
    Private Shared Function Contar(texto As String, ParamArray valores As Object()) As Integer
        ' texto is the FROM clause plus any WHERE, for example "foto WHERE producto_id=@p0", and
        ' valores fill @p0, @p1 in order. The count is converted with CInt for comparison with
        ' Integer values.
        Return CInt(Sql("SELECT count(*) FROM " & texto, valores))
    End Function

    ''' <summary>IMAGEN.CALIDAD value with the NUMERO extra field PESO.</summary>
    Private Shared Function NuevaCalidad(descripcion As String, orden As Integer) As caracteristica
        ' The three adicional keys declare an extra field PESO with the label "Peso", type NUMERO
        ' and position 1. The tiles later show it as "Peso: 5".
        Dim c As New caracteristica With {.tipo = "IMAGEN.CALIDAD", .descripcion = descripcion, .cardinalidad = "UNO", .orden = orden}
        c.setAdicional("campo_PESO", "Peso")
        c.setAdicional("tipo_campo_PESO", "NUMERO")
        c.setAdicional("orden_campo_PESO", "1")
        c.Insert(Conn, Nothing)
        ' The cached list is cleared after the insert, so a list loaded earlier does not miss the
        ' new characteristic.
        ClsEnumerados.Instancia.lstCaracteristica = Nothing
        Return c
    End Function

    ''' <summary>A stored photo (a 40 x 30 picture unless told) of a product or category, with a characteristic and its PESO.</summary>
    Private Function NuevaFoto(Optional p As producto = Nothing, Optional nro As Integer = 1, Optional obs As String = "", Optional car As caracteristica = Nothing,
                               Optional peso As String = "", Optional r As rubro = Nothing, Optional ancho As Integer = 40) As foto
        ' A GUID name avoids clashes inside the shared folder; the height is always 30.
        Dim ruta = ImagenNueva(carpeta, Guid.NewGuid.ToString("N") & ".png", ancho, 30)
        ' If(p?.id, 0) stores 0 when no product or category is given, so one helper serves both
        ' owners. fecha_alta is fixed so the tile's date text can be predicted.
        Dim f As New foto With {.producto_id = If(p?.id, 0), .rubro_id = If(r?.id, 0), .nro_orden = nro, .observacion = obs, .foto = File.ReadAllBytes(ruta),
            .ancho = ancho, .alto = 30, .fecha_alta = New Date(2024, 3, 5, 10, 20, 0)}
        ' The hash is taken from PhysicalDimension, so any two pictures with the same dimensions
        ' get the same value.
        Using img = Image.FromFile(ruta)
            f.hash = CStr(img.PhysicalDimension.GetHashCode())
        End Using
        ' The name follows nro; nro 2 gives "foto2.png".
        f.setAdicional("NOMBRE", "foto" & nro & ".png")
        f.vArchivoAGuardar = f.foto
        f.Insert(Conn, Nothing)
        ' A link row is made only when a characteristic is given, and PESO goes into its adicional
        ' as "campo_PESO" only when a value is passed.
        If car IsNot Nothing Then
            Dim fc As New foto_caracteristica With {.foto_id = f.id, .caracteristica_id = car.id}
            If peso <> "" Then fc.setAdicional("campo_PESO", peso)
            fc.Insert(Conn, Nothing)
        End If
        Return f
    End Function

    Private Shared Function Fichas(frm As FrmImagenes) As List(Of FlowLayoutPanel)
        ' Only the gallery's FlowLayoutPanel children, one per shown photo in display order, each
        ' with its foto in Tag.
        Return Control(Of FlowLayoutPanel)(frm, "flpImagenes").Controls.OfType(Of FlowLayoutPanel).ToList
    End Function

    Private Shared Function Textos(ficha As Control) As List(Of String)
        ' Label texts in control order, which is the order the assertions compare.
        Return Controles(ficha).OfType(Of Label).Select(Function(l) l.Text).ToList
    End Function

    Private Shared Function Peso(f As Form, car As caracteristica) As TextBox
        ' The PESO box is the TextBox whose Tag is the characteristic with this id; First throws
        ' when the dialog has none.
        Return Controles(f).OfType(Of TextBox).First(Function(t) TypeOf t.Tag Is caracteristica AndAlso CType(t.Tag, caracteristica).id = car.id)
    End Function

    Private Shared Function Combo(frm As FrmImagenes) As ComboBox
        Return Control(Of ComboBox)(frm, "cbxBaja")
    End Function

    ''' <summary>Answers FrmImagenesOpciones choosing car and writing its PESO; visto first sees the dialog as it opened.</summary>
    Private Shared Function OpcionesPeso(car As caracteristica, valor As String, Optional visto As Action(Of Form) = Nothing) As Action(Of Form)
        ' visto runs first, so it sees the dialog's proposed values before Opciones chooses car
        ' and fills its PESO box.
        Return Sub(f)
                   visto?.Invoke(f)
                   Opciones(car, Sub(g) Peso(g, car).Text = valor)(f)
               End Sub
    End Function
#End Region

#Region "Trabajos"
    <Fact>
    Public Sub Galeria_MuestraFichasFiltraYMarca()
        Dim alta = NuevaCalidad("ALTA", 1)
        Dim p = Prod("P1")
        Dim f1 = NuevaFoto(p, 1, "Frente", alta, "5")
        Dim f2 = NuevaFoto(p, 2, ancho:=50)
        Dim f3 = NuevaFoto(p, 3)
        ' f3 is retired, so the default view lists only f1 and f2.
        Sql("UPDATE foto SET fecha_baja=@p0 WHERE id=@p1", New Date(2024, 4, 6), f3.id)
        Dim frm = Galeria(p)

        Assert.Equal("P1 PRODUCTO P1", Control(Of Label)(frm, "lblTitulo").Text)
        Dim fs = Fichas(frm)
        Assert.Equal({f1.id, f2.id}, fs.Select(Function(x) CType(x.Tag, foto).id))
        ' Tile text order: note, "CALIDAD: ALTA" (the type after the dot), PESO, width x height,
        ' and date. f2 has no note or characteristic, so it shows only size and date.
        Assert.Equal({"Frente", "CALIDAD: ALTA", "Peso: 5", "40 x 30", New Date(2024, 3, 5).ToShortDateString}, Textos(fs(0)))
        Assert.Equal({"50 x 30", New Date(2024, 3, 5).ToShortDateString}, Textos(fs(1)))

        ' True lists only the retired f3 with its "Baja:" date; index 0 then lists all three.
        Combo(frm).SelectedValue = True
        Assert.Equal({f3.id}, Fichas(frm).Select(Function(x) CType(x.Tag, foto).id))
        Assert.Contains("Baja: " & New Date(2024, 4, 6).ToShortDateString, Textos(Fichas(frm)(0)))
        Combo(frm).SelectedIndex = 0
        Assert.Equal(3, Fichas(frm).Count)

        Dim todos = Control(Of LinkLabel)(frm, "lklTodos"), ninguno = Control(Of LinkLabel)(frm, "lklNinguno")
        Llamar(todos, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(todos.Links(0)))
        Assert.All(Controles(frm).OfType(Of CheckBox), Sub(c) Assert.True(c.Checked))
        Llamar(ninguno, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(ninguno.Links(0)))
        Assert.All(Controles(frm).OfType(Of CheckBox), Sub(c) Assert.False(c.Checked))
    End Sub

    <Fact>
    Public Sub Importar_ConCaracteristicasDuplicadoLogYVentaWeb()
        Dim alta = NuevaCalidad("ALTA", 1)
        NuevaCalidad("BAJA", 2)
        Dim p = Prod("P1", precio:=100)
        Dim vieja = NuevaFoto(p)
        Dim almacen = CarpetaNueva(), url As String = Nothing
        ' The test server's url plus "productos" is stored as the web sale URL, and what it
        ' received is read back from that file in almacen. Kill in Finally stops the server even
        ' when an assertion fails.
        Using srv = ServidorWeb(almacen, url)
            Sql("INSERT INTO parametro (nombre, valor) VALUES ('VENTA WEB DELIMART', '1'), ('URL VENTA WEB DELIMART', @p0)", url & "productos")
            Try
                Dim frm = Galeria(p)
                Dim repetida = ImagenNueva(carpeta, "igual.png")
                Dim nueva = ImagenNueva(carpeta, "P1_FRENTE.png", 50, 50)
                ' The CALIDAD list and its extra field are drawn at their widths, the dialog built before it shows.
                Dim anchos As Integer() = Nothing
                ' Records the widths of the CALIDAD combo and the PESO box as the options dialog
                ' is first seen, before it is answered.
                Dim visto = Sub(f As Form) anchos = {Controles(f).OfType(Of ComboBox).First(Function(x) Equals(x.Tag, alta.tipo)).Width, Peso(f, alta).Width}
                ' The file dialog returns both files, the options dialog sets PESO to 7, and the
                ' third dialog seen, the "similar image" confirmation, is answered No.
                Using d As New Dialogos(Dialogos.Archivos(repetida, nueva), OpcionesPeso(alta, "7", visto), Dialogos.Pulsar("btnNo"))
                    Control(Of Button)(frm, "btnImportar").PerformClick()
                    Assert.Equal(0, d.Pendientes)
                    Assert.StartsWith("FrmConfirmar: Confirmar: Se ha encontrado una imagen similar", d.Vistos(2))
                End Using
                ' Both widths must be above zero; the failure message lists them.
                Assert.True(anchos.Min > 0, String.Join(", ", anchos))

                Dim ids = Fichas(frm).Select(Function(x) CType(x.Tag, foto).id).ToList
                Assert.Equal(2, ids.Count)
                ' Two tiles remain, the old photo and one new one, so only P1_FRENTE.png was added
                ' and the similar image was skipped.
                Dim idNueva = ids.Single(Function(i) i <> vieja.id)
                Assert.Equal(2, Contar("foto WHERE producto_id=@p0", p.id))
                Assert.Equal(50, CInt(Sql("SELECT ancho FROM foto WHERE id=@p0", idNueva)))
                ' PESO is read back by parsing the stored adicional through a foto_caracteristica
                ' built only for that.
                Assert.Equal("7", New foto_caracteristica With {.adicional = CStr(Sql("SELECT adicional FROM foto_caracteristica WHERE foto_id=@p0 AND caracteristica_id=@p1", idNueva, alta.id))}.vValorCampoAdic("PESO"))
                ' One import makes one log row, whose adicional id is the new photo and whose
                ' detail names the file.
                Assert.Equal(1, Contar("log"))
                Dim lg As New log With {.adicional = CStr(Sql("SELECT adicional FROM log"))}
                Assert.Equal(CStr(idNueva), lg.getAdicional("id"))
                Assert.Contains("P1_FRENTE.png", CStr(Sql("SELECT detalle FROM log")))
                Dim recibido = File.ReadAllText(Path.Combine(almacen, "productos"))
                Assert.Contains("""codigo"":""P1""", recibido)
                ' The notice body carries the product code and the new image count of 2.
                Assert.Contains("""cantidad_imagenes"":2", recibido)
            Finally
                srv.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Rubro_GaleriaEImportacion()
        Dim r As New rubro With {.cod_bar = "R1", .descripcion = "BEBIDAS"}
        r.Insert(Conn, Nothing)
        Dim vieja = NuevaFoto(r:=r, obs:="Vieja")
        Dim frm = Galeria(r)
        Assert.Equal("R1 BEBIDAS", Control(Of Label)(frm, "lblTitulo").Text)
        Assert.Contains("Vieja", Textos(Fichas(frm).Single))

        Using d As New Dialogos(Dialogos.Archivos(ImagenNueva(carpeta, "nueva.png", 60, 20)))
            Control(Of Button)(frm, "btnImportar").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal(2, Fichas(frm).Count)
        ' The new photo gets nro_orden 2, after the existing 1.
        Assert.Equal(2, CInt(Sql("SELECT nro_orden FROM foto WHERE rubro_id=@p0 AND ancho=60", r.id)))
        Assert.Equal(1, Contar("log WHERE detalle LIKE '%nueva.png%'"))
    End Sub

    <Fact>
    Public Sub Descripcion_DeLasFotosMarcadas()
        Dim p = Prod("P1")
        ' "Frente" and "FRENTE " differ only in case and a trailing space; the dialog proposes
        ' "Frente".
        Dim f1 = NuevaFoto(p, 1, "Frente"), f2 = NuevaFoto(p, 2, "FRENTE "), f3 = NuevaFoto(p, 3, "Otra")
        Dim frm = Galeria(p)
        Marcar(frm, f1.id, f2.id)
        Dim propuesta As String = Nothing
        Using d As New Dialogos(Sub(f)
                                    propuesta = Control(Of TextBox)(f, "txtValor").Text
                                    Control(Of TextBox)(f, "txtValor").Text = "Lateral"
                                    Dialogos.Pulsar("btnAceptar")(f)
                                End Sub, Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnModificarObservacion").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal("Frente", propuesta)
        Assert.Equal(2, Contar("foto WHERE observacion='Lateral'"))
        Assert.Equal("Otra", Sql("SELECT observacion FROM foto WHERE id=@p0", f3.id))
        ' The log detail shows the old and the new value joined by an arrow.
        Assert.Contains("Observacion: Frente → Lateral", CStr(Sql("SELECT detalle FROM log")))
        Assert.Equal(2, Fichas(frm).Where(Function(x) Textos(x).Contains("Lateral")).Count)
    End Sub

    <Fact>
    Public Sub Caracteristicas_PorDialogoYPorSubmenu()
        Dim alta = NuevaCalidad("ALTA", 1), baja = NuevaCalidad("BAJA", 2)
        Dim cliente As New caracteristica With {.tipo = "DOCUMENTO CLIENTE", .descripcion = "DNI"}
        cliente.Insert(Conn, Nothing)
        Dim interior As New caracteristica With {.tipo = "IMAGEN.CATEGORIA", .descripcion = "INTERIOR", .cardinalidad = "UNO"}
        interior.Insert(Conn, Nothing)
        ClsEnumerados.Instancia.lstCaracteristica = Nothing
        Dim p = Prod("P1")
        Dim f1 = NuevaFoto(p, 1, car:=alta, peso:="5"), f2 = NuevaFoto(p, 2)
        ' INTERIOR is linked by a direct insert, without PESO.
        Sql("INSERT INTO foto_caracteristica (foto_id, caracteristica_id) VALUES (@p0, @p1)", f1.id, interior.id)
        ' Lists a photo's characteristic ids in link-row id order. After the change INTERIOR comes
        ' before BAJA, so the CALIDAD link row was replaced by a newer one rather than edited in
        ' place.
        Dim ids = Function(idFoto As Integer) CStr(Sql("SELECT string_agg(caracteristica_id::text, ',' ORDER BY id) FROM foto_caracteristica WHERE foto_id=@p0", idFoto))
        Dim frm = Galeria(p)

        Marcar(frm, f1.id)
        Dim propuesto As String = Nothing
        ' The dialog's first combo with a String Tag and alta's PESO box show the current values,
        ' which read "ALTA 5".
        Using d As New Dialogos(OpcionesPeso(baja, "9", Sub(f) propuesto = Controles(f).OfType(Of ComboBox).First(Function(c) TypeOf c.Tag Is String).Text & " " & Peso(f, alta).Text))
            Item(frm, "btnModificarCaracteristicas").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal("ALTA 5", propuesto)
        ' INTERIOR is kept and CALIDAD goes from ALTA to BAJA, shown as "Peso: 9" on the tile.
        Assert.Equal($"{interior.id},{baja.id}", ids(f1.id))
        Assert.Contains("Peso: 9", Textos(Fichas(frm)(0)))

        Marcar(frm, f1.id, f2.id)
        Dim modificar = Item(frm, "btnModificar")
        Assert.True(AbrirMenu(frm, Sub() modificar.ShowDropDown()))
        ' After the two fixed items comes one btnMod item per IMAGEN type, named after the part
        ' after the dot. No item is listed for DOCUMENTO CLIENTE.
        Assert.Equal({"btnModificarObservacion", "btnModificarCaracteristicas", "btnModCALIDAD", "btnModCATEGORIA"}, modificar.DropDownItems.Cast(Of ToolStripItem).Select(Function(x) x.Name))
        Using d As New Dialogos(Sub(f)
                                    Control(Of ComboBox)(f, "cbxValor").SelectedIndex = 0
                                    Dialogos.Pulsar("btnAceptar")(f)
                                End Sub, Dialogos.Cerrar(DialogResult.OK))
            ' Item 2 is btnModCALIDAD, and index 0 of cbxValor gives ALTA, as the checks below
            ' show.
            modificar.DropDownItems(2).PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' f1 gets ALTA after INTERIOR, and f2, which had no characteristic, now has ALTA.
        Assert.Equal($"{interior.id},{alta.id}", ids(f1.id))
        Assert.Equal(CStr(alta.id), ids(f2.id))
        Assert.All(Fichas(frm), Sub(x) Assert.Contains("CALIDAD: ALTA", Textos(x)))
    End Sub

    <Fact>
    Public Sub Mover_UnaFotoAOtraPosicion()
        Dim p = Prod("P1")
        ' The nro_orden values 2, 5 and 9 have gaps, yet the menu offers positions 1 to 3 by rank.
        Dim f1 = NuevaFoto(p, 2), f2 = NuevaFoto(p, 5), f3 = NuevaFoto(p, 9)
        Dim frm = Galeria(p)
        Marcar(frm, f1.id)
        Assert.True(AbrirMenu(frm))
        Dim mover = Item(frm, "btnMover")
        Assert.Equal({"1", "2", "3"}, mover.DropDownItems.Cast(Of ToolStripItem).Select(Function(x) x.Text))
        ' Position 1 is disabled because the marked f1 already holds it.
        Assert.False(mover.DropDownItems(0).Enabled)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK))
            mover.DropDownItems(2).PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' Moving f1 to position 3 renumbers the rows 1 to 3 as f2, f3, f1, both in the table and
        ' on screen.
        Assert.Equal({f2.id, f3.id, f1.id}, Enumerable.Range(1, 3).Select(Function(n) CInt(Sql("SELECT id FROM foto WHERE nro_orden=@p0", n))))
        Assert.Equal({f2.id, f3.id, f1.id}, Fichas(frm).Select(Function(x) CType(x.Tag, foto).id))

        ' A retired photo, hidden by the filter, is neither offered nor moved with the shown ones.
        Dim p2 = Prod("P2")
        Dim a = NuevaFoto(p2, 1), b = NuevaFoto(p2, 2), c = NuevaFoto(p2, 3)
        Sql("UPDATE foto SET fecha_baja=@p0 WHERE id=@p1", Date.Now, b.id)
        frm = Galeria(p2)
        Marcar(frm, a.id)
        Assert.True(AbrirMenu(frm))
        mover = Item(frm, "btnMover")
        ' Retired b is hidden by the filter, so only positions 1 and 2 are offered.
        Assert.Equal({"1", "2"}, mover.DropDownItems.Cast(Of ToolStripItem).Select(Function(x) x.Text))
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK))
            mover.DropDownItems(1).PerformClick()
        End Using
        Assert.Equal({c.id, a.id}, Fichas(frm).Select(Function(x) CType(x.Tag, foto).id))
        ' Only the two shown photos are renumbered, c to 1 and a to 2.
        Assert.Equal({1, 2}, {c.id, a.id}.Select(Function(id) CInt(Sql("SELECT nro_orden FROM foto WHERE id=@p0", id))))
    End Sub

    <Fact>
    Public Sub Baja_YReactivacionConSuLog()
        Dim p = Prod("P1")
        Dim f1 = NuevaFoto(p, 1, "Uno"), f2 = NuevaFoto(p, 2, "Dos")
        Dim frm = Galeria(p)
        Marcar(frm, f1.id, f2.id)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnBajaFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal(2, Contar("foto WHERE fecha_baja IS NOT NULL"))
        Assert.Empty(Fichas(frm))
        ' The retirement is logged as "...BAJA DE IMAGEN...".
        Assert.Contains("...BAJA DE IMAGEN...", CStr(Sql("SELECT detalle FROM log")))
        Combo(frm).SelectedValue = True
        Marcar(frm, f1.id)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnReactivarFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' Reactivating f1 from the same open form logs a "...MODIFICACIÓN DE IMAGEN..." row.
        Assert.Equal(1, Contar("log WHERE detalle LIKE '...MODIFICACIÓN DE IMAGEN...%'"))
        frm.Close()

        ' A producto with the same id is reloaded with Refresh, so the new gallery starts from the
        ' stored rows.
        Dim leido As New producto With {.id = p.id}
        leido.Refresh()
        frm = Galeria(leido)
        Combo(frm).SelectedValue = True
        Assert.Equal({f2.id}, Fichas(frm).Select(Function(x) CType(x.Tag, foto).id))
        Marcar(frm, f2.id)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnReactivarFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal(0, Contar("foto WHERE fecha_baja IS NOT NULL"))
        Assert.Empty(Fichas(frm))
        ' In this gallery the reactivation is logged as "...IMAGEN REACTIVADA..." with the photo's
        ' id in adicional.
        Dim reactivada As New log With {.adicional = CStr(Sql("SELECT adicional FROM log WHERE detalle LIKE '...IMAGEN REACTIVADA...%'"))}
        Assert.Equal(CStr(f2.id), reactivada.getAdicional("id"))
    End Sub

    <Fact>
    Public Sub Eliminar_ConSuLog()
        Dim alta = NuevaCalidad("ALTA", 1)
        Dim p = Prod("P1")
        Dim f1 = NuevaFoto(p, 1, "Uno", alta, "5"), f2 = NuevaFoto(p, 2)
        Dim frm = Galeria(p)
        Dim motivo As String = Nothing
        ' Captures the reason that the form passes with DatosActualizados.
        AddHandler frm.DatosActualizados, Sub(l, m) motivo = m
        Marcar(frm, f1.id)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnEliminarFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal(f2.id, CInt(Sql("SELECT id FROM foto")))
        ' The photo's characteristic link is deleted with it.
        Assert.Equal(0, Contar("foto_caracteristica"))
        Assert.Equal({f2.id}, Fichas(frm).Select(Function(x) CType(x.Tag, foto).id))
        Assert.Equal("Eliminación de imágenes", motivo)
        Dim detalle = CStr(Sql("SELECT detalle FROM log"))
        Assert.StartsWith("...ELIMINACIÓN DE IMAGEN...", detalle)
        ' The log keeps the deleted photo's characteristic and its PESO.
        Assert.Contains("CALIDAD: ALTA (Peso: 5)", detalle)
    End Sub

    <Fact>
    Public Sub Copiar_AOtroProducto()
        Dim alta = NuevaCalidad("ALTA", 1)
        Dim origen = Prod("P1"), destino = Prod("P2")
        Dim f1 = NuevaFoto(origen, 1, "Uno", alta, "5")
        ' archivo is set to distinct bytes so the copy can be shown to carry it separately from
        ' foto.
        Sql("UPDATE foto SET archivo=@p0 WHERE id=@p1", New Byte() {1, 2, 3}, f1.id)
        NuevaFoto(origen, 2)
        ' Through the example's start "producto ID DESTINO", whose handler copies into DESTINO.
        Arrancar(Of FrmImagenes)(
            Sub(frm)
                ' The form is started with "producto", the source id and the destination id.
                Marcar(frm, f1.id)
                Assert.True(AbrirMenu(frm))
                Assert.True(Item(frm, "btnCopiarImagenes").Available)
                Item(frm, "btnCopiarImagenes").PerformClick()
                ' The gallery still acts on the source's rows: retiring the copied tile retires f1, not its copy.
                Marcar(frm, f1.id)
                Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes), Dialogos.Cerrar(DialogResult.OK))
                    Item(frm, "btnBajaFoto").PerformClick()
                    Assert.Equal(0, d.Pendientes)
                End Using
                frm.Close()
            End Sub, "producto", CStr(origen.id), CStr(destino.id))

        ' CInt fails when the destination has no photo, so a copy must exist and have its own id.
        Dim idCopia = CInt(Sql("SELECT id FROM foto WHERE producto_id=@p0", destino.id))
        Assert.NotEqual(f1.id, idCopia)
        Assert.Equal("Uno", Sql("SELECT observacion FROM foto WHERE id=@p0", idCopia))
        Assert.Equal(New Byte() {1, 2, 3}, CType(Sql("SELECT archivo FROM foto WHERE id=@p0", idCopia), Byte()))
        Assert.Equal(Sql("SELECT foto FROM foto WHERE id=@p0", f1.id), Sql("SELECT foto FROM foto WHERE id=@p0", idCopia))
        ' The link's PESO is copied as the same JSON text.
        Assert.Equal("{""campo_PESO"":""5""}", Sql("SELECT adicional FROM foto_caracteristica WHERE foto_id=@p0", idCopia))
        Assert.Equal(2, Contar("foto WHERE producto_id=@p0", origen.id))
        Assert.Equal(1, Contar("foto_caracteristica WHERE foto_id=@p0", f1.id))
        ' f1 is the only retired row, so the copy stays active.
        Assert.Equal(f1.id.ToString, Sql("SELECT string_agg(id::text, ',') FROM foto WHERE fecha_baja IS NOT NULL").ToString)
    End Sub
#End Region

#Region "Reglas"
    <Fact>
    Public Sub Menu_SegunSeleccionPermisoYSoloLectura()
        Dim p = Prod("P1")
        Dim f1 = NuevaFoto(p, 1), f2 = NuevaFoto(p, 2)
        Sql("UPDATE foto SET fecha_baja=@p0 WHERE id=@p1", New Date(2024, 4, 6), f2.id)
        Dim frm = Galeria(p)
        Combo(frm).SelectedIndex = 0
        ' With nothing marked the menu does not open.
        Assert.False(AbrirMenu(frm))
        Marcar(frm, f1.id, f2.id)
        Assert.True(AbrirMenu(frm))
        ' With one active and one retired photo marked, retire and reactivate are both enabled,
        ' while characteristics, move and export are disabled.
        Assert.True(Item(frm, "btnBajaFoto").Enabled AndAlso Item(frm, "btnReactivarFoto").Enabled)
        Assert.False(Item(frm, "btnModificarCaracteristicas").Enabled OrElse Item(frm, "btnMover").Enabled OrElse Item(frm, "btnExportarFoto").Enabled)
        Assert.False(Item(frm, "btnCopiarImagenes").Available)
        ' Opening the menu stored the export permission as refused.
        Assert.False(CBool(Sql("SELECT autorizado FROM usuario_autorizado WHERE usuario='admin' AND nombre='EXPORTAR IMAGENES PRODUCTOS'")))

        Sql("UPDATE usuario_autorizado SET autorizado=true")
        Marcar(frm, f1.id)
        Assert.True(AbrirMenu(frm))
        Assert.True(Item(frm, "btnExportarFoto").Enabled AndAlso Item(frm, "btnModificarCaracteristicas").Enabled AndAlso Item(frm, "btnMover").Enabled)
        ' With only the active photo marked, reactivate is disabled.
        Assert.False(Item(frm, "btnReactivarFoto").Enabled)
        frm.Close()

        ' With operar False the import button is hidden and only Ver PDF is available in the menu.
        frm = Galeria(p, operar:=False)
        Assert.False(Control(Of Button)(frm, "btnImportar").Visible)
        Marcar(frm, f1.id)
        Assert.True(AbrirMenu(frm))
        Dim cms = CType(Campo(frm, "_cmsImagen"), ContextMenuStrip)
        Assert.Equal({"btnVerPdf"}, cms.Items.Cast(Of ToolStripItem).Where(Function(x) x.Available).Select(Function(x) x.Name))
    End Sub

    <Fact>
    Public Sub SinPersistir_LosCambiosQuedanEnMemoria()
        Dim p = Prod("P1")
        Dim f1 = NuevaFoto(p, 1, "Uno"), f2 = NuevaFoto(p, 2, "Dos")
        Dim frm = Galeria(p, persistir:=False)
        Marcar(frm, f1.id)
        Using d As New Dialogos(Dialogos.Escribir("Nueva"))
            Item(frm, "btnModificarObservacion").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Marcar(frm, f2.id)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes))
            Item(frm, "btnEliminarFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Contains("Nueva", Textos(Fichas(frm).Single))
        ' The edited photo is marked "U" and the deleted one "D", and both stay in p.lst_Foto.
        Assert.Equal({"U"c, "D"c}, p.lst_Foto.Select(Function(f) f.EstadoFila))
        Assert.Equal(2, Contar("foto WHERE observacion IN ('Uno', 'Dos')"))

        ' A product that is itself new ("N") can still take imports, which stay in memory.
        Dim nuevo As New producto With {.EstadoFila = "N"c}
        frm = Galeria(nuevo, persistir:=False)
        Using d As New Dialogos(Dialogos.Archivos(ImagenNueva(carpeta, "n.png", 60, 20)))
            Control(Of Button)(frm, "btnImportar").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal({"N"c}, nuevo.lst_Foto.Select(Function(f) f.EstadoFila))
        ' The new photo's tile picture is 100 x 100.
        Assert.Equal(New Size(100, 100), Controles(Fichas(frm).Single).OfType(Of PictureBox).Single.Size)
        Assert.Equal(2, Contar("foto"))
        ' The table still holds only the two earlier photos, and no log was written.
        Assert.Equal(0, Contar("log"))
    End Sub

    <Fact>
    Public Sub Importar_CanceladoOConArchivoInvalido()
        Dim alta = NuevaCalidad("ALTA", 1)
        Dim p = Prod("P1")
        Dim frm = Galeria(p)
        Dim png = ImagenNueva(carpeta, "a.png"), txt = Path.Combine(carpeta, "notas.txt"), errores = Path.Combine(carpeta, "errores.txt")
        File.WriteAllText(txt, "x")
        ' Two clicks: the first file dialog is cancelled; the second picks the PNG, but its
        ' options dialog is cancelled, so nothing is stored.
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Cancel), Dialogos.Archivos(png), Dialogos.Pulsar("btnCancelar"))
            Control(Of Button)(frm, "btnImportar").PerformClick()
            Control(Of Button)(frm, "btnImportar").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal(0, Contar("foto"))

        ' The txt and the PNG are chosen. The PNG is imported with PESO 1, OK closes the message,
        ' and a file dialog gets the path where the error list is written.
        Using d As New Dialogos(Dialogos.Archivos(txt, png), OpcionesPeso(alta, "1"), Dialogos.Cerrar(DialogResult.OK), Dialogos.Archivos(errores))
            Control(Of Button)(frm, "btnImportar").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal(1, Contar("foto WHERE producto_id=@p0", p.id))
        ' The error list names the rejected file and its invalid extension.
        Assert.Contains("extensión válida", File.ReadAllText(errores))
        Assert.Contains("notas.txt", File.ReadAllText(errores))
    End Sub
#End Region
End Class
