Imports System.IO

''' <summary>Bulk imports and the product photo lists of a host screen (issue 9, jobs 19, 20 and 25).</summary>
Public Class ImportacionTests
    Private Shared Function Rubro(cod As String, Optional padre As Integer = 0) As rubro
        Dim r As New rubro With {.cod_bar = cod, .descripcion = "RUBRO " & cod, .rubro_padre_id = padre}
        r.Insert(Conn, Nothing)
        ' Clears the shared category list after the insert, so it no longer holds a list taken
        ' before this category existed.
        ClsEnumerados.Instancia.lst_Rubro = Nothing
        Return r
    End Function

    ''' <summary>
    ''' Adds a photo of the given size to product p, optionally tagged with characteristic car, and
    ''' then sets its registration date to alta.
    ''' </summary>
    Private Shared Sub Foto(p As producto, ancho As Integer, alto As Integer, alta As Date, Optional car As caracteristica = Nothing)
        Dim f = FotoNueva(New foto With {.producto_id = p.id, .ancho = ancho, .alto = alto}, p.cod_bar & ".png", c:=car)
        ' The date is written with a separate UPDATE after the photo is created, so each test
        ' chooses the date the date filter sees: P2's photo, ten days old, is dropped by the
        ' Date.Today filter in the last test.
        Sql("UPDATE foto SET fecha_alta = @p0 WHERE id = @p1", alta, f.id)
    End Sub

    ''' <summary>Answers the options dialog of a bulk import (characteristic c; with the supplier's code when porProveedor).</summary>
    Private Shared Function OpcionesMasivas(c As caracteristica, Optional porProveedor As Boolean = False) As Action(Of Form)
        ' Ticks chkObservacion, so that the text after the separator in a file name is stored as
        ' the photo's observation. Sets rbtCodProv from porProveedor, so that file names are
        ' matched against supplier codes instead of the product's own code.
        Return Opciones(c, Sub(f)
                                               Control(Of CheckBox)(f, "chkObservacion").Checked = True
                                               Control(Of RadioButton)(f, "rbtCodProv").Checked = porProveedor
                                           End Sub)
    End Function

    Private Shared Function Codigos(lst As IEnumerable(Of producto)) As String
        ' The codes are sorted so that the comparisons do not depend on load order. An empty list
        ' gives "", which the last assertion of the filter test relies on.
        Return String.Join(",", lst.Select(Function(p) p.cod_bar).OrderBy(Function(x) x))
    End Function

    <Fact>
    Public Sub ImportacionMasivaDeImagenesDeProductos()
        Preparar()
        Dim alta = Car("IMAGEN.CALIDAD", "ALTA")
        Dim a1 = Prod("A1"), b2 = Prod("B2")
        Dim carpeta = CarpetaNueva(), errores = Path.Combine(CarpetaNueva(), "errores.txt")
        ImagenNueva(carpeta, "A1_frente.png", 60, 40)
        ' The name is lowercase but still reaches product B2: of the four files, only
        ' A1_frente.png and b2.png become photos.
        ImagenNueva(carpeta, "b2.png", 30, 70)
        ImagenNueva(carpeta, "ZZ_lado.png", 20, 20)
        File.WriteAllText(Path.Combine(carpeta, "nota.txt"), "no es una imagen")
        Dim lst As List(Of foto)
        ' The queued answers are consumed in this order: the folder, the import options, OK on the
        ' closing message, then the path for the error list. Pendientes = 0 proves that the import
        ' asked for every one of them.
        Using d As New Dialogos(Dialogos.Carpeta(carpeta), OpcionesMasivas(alta), Dialogos.Cerrar(DialogResult.OK), Dialogos.Archivos(errores))
            lst = (New ClsImagenFoto With {.PermiteImagen = True}).ImportarMasivamente()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' ZZ_lado.png matches no product and nota.txt is not an image, so neither produces a
        ' photo. Only ZZ_lado.png is checked in the error file.
        Assert.Equal(2, lst.Count)
        ' File name: product code, then the observation after the separator.
        Assert.Equal("frente", Sql("SELECT observacion FROM foto WHERE producto_id = @p0 AND ancho = 60", a1.id))
        Assert.Equal("", Sql("SELECT observacion FROM foto WHERE producto_id = @p0 AND ancho = 30", b2.id))
        ' Each imported photo is linked to the characteristic chosen in the options dialog, so
        ' there is one link per photo, two in all.
        Assert.Equal(2L, Sql("SELECT count(*) FROM foto_caracteristica WHERE caracteristica_id = @p0", alta.id))
        Dim log = CStr(Sql("SELECT detalle FROM log WHERE categoria = 'CARGA DE IMAGEN MASIVA'"))
        Assert.Contains("A1 PRODUCTO A1", log)
        Assert.Contains("ZZ_lado.png", File.ReadAllText(errores))
    End Sub

    <Fact>
    Public Sub ImportacionMasivaPorCodigoDeProveedor()
        Preparar()
        Dim alta = Car("IMAGEN.CALIDAD", "ALTA")
        Dim p = Prod("A1", cod_proveedor:="P-77")
        Prod("B2", cod_proveedor:="P-88")
        Prod("C3", cod_proveedor:="P-88")
        Dim carpeta = CarpetaNueva(), errores = Path.Combine(CarpetaNueva(), "errores.txt")
        ImagenNueva(carpeta, "P-77_lateral.png", 60, 40)
        ImagenNueva(carpeta, "P-88.png", 30, 70)
        ' With supplier matching on, "A1" is looked up as a supplier code and is not found, even
        ' though it is product A1's own code.
        ImagenNueva(carpeta, "A1.png", 20, 20)
        Using d As New Dialogos(Dialogos.Carpeta(carpeta), OpcionesMasivas(alta, True), Dialogos.Cerrar(DialogResult.OK), Dialogos.Archivos(errores))
            ' Only P-77 yields a photo. P-88 belongs to both B2 and C3, so it is reported in the
            ' error file and attached to neither.
            Assert.Single((New ClsImagenFoto With {.PermiteImagen = True}).ImportarMasivamente())
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal("lateral", Sql("SELECT observacion FROM foto WHERE producto_id = @p0", p.id))
        ' Two products share P-88; A1 is the own code, not a supplier's.
        Dim txt = File.ReadAllText(errores)
        Assert.Contains("Se encontraron 2 productos para el código ""P-88""", txt)
        Assert.Contains("No se pudo identificar el producto código ""A1""", txt)
    End Sub

    <Fact>
    Public Sub ImportacionMasivaFallidaDeshaceLasSubidas()
        Preparar()
        Dim alta = Car("IMAGEN.CALIDAD", "ALTA")
        Prod("A1") : Prod("B2")
        Dim carpeta = CarpetaNueva(), almacen = CarpetaNueva()
        ImagenNueva(carpeta, "A1.png", 60, 40)
        ImagenNueva(carpeta, "B2.png", 30, 70)
        Dim url As String = Nothing
        Using srv = ServidorWeb(almacen, url)
            Try
                ' These parameters send the uploads to the local test server at url instead of
                ' storing the bytes in the row.
                Sql("INSERT INTO parametro (nombre, valor) VALUES ('USA WEBSERVICE FOTOS', '1'), ('URL WEBSERVICE FOTOS', @p0)", url)
                ' The audit log row, written after every upload, fails.
                Sql("CREATE OR REPLACE FUNCTION t3_falla() RETURNS trigger LANGUAGE plpgsql AS $$ BEGIN RAISE EXCEPTION 'falla de prueba'; END $$;
                     CREATE TRIGGER t3_falla BEFORE INSERT ON log FOR EACH ROW EXECUTE PROCEDURE t3_falla()")
                ' Only three answers are queued. The third dialog seen must be the message box
                ' carrying the trigger's exception text.
                Using d As New Dialogos(Dialogos.Carpeta(carpeta), OpcionesMasivas(alta), Dialogos.Cerrar(DialogResult.OK))
                    Dim r = (New ClsImagenFoto With {.PermiteImagen = True}).ImportarMasivamente()
                    Assert.Equal(0, d.Pendientes)
                    Assert.StartsWith("MessageBoxForm: ", d.Vistos(2))
                    Assert.Contains("falla de prueba", d.Vistos(2))
                End Using
                ' After the failure, no foto row remains and the server's store is empty, so the
                ' uploads already made are taken back as well.
                Assert.Equal(0L, Sql("SELECT count(*) FROM foto"))
                Assert.Empty(Directory.GetFiles(almacen, "*", SearchOption.AllDirectories))
            Finally
                ' The server is killed in Finally, so it never outlives the test. Its standard
                ' output can then be read to the end, because the process has exited.
                srv.Kill()
            End Try
            Dim pedidos = srv.StandardOutput.ReadToEnd()
            ' The server writes one line per request. Four of them start with "PUT ", which shows
            ' that uploads did reach the service before the store was emptied.
            Assert.Equal(4, pedidos.Split({vbLf}, StringSplitOptions.None).Count(Function(x) x.StartsWith("PUT ")))
        End Using
    End Sub

    <Fact>
    Public Sub ImportacionMasivaDeDocumentosDeClientes()
        Preparar()
        Dim dni = Car("DOCUMENTO CLIENTE", "DNI")
        Dim ent As New entidad With {.apellido = "PEREZ", .nombre = "JUAN", .nro_documento = "123"}
        ent.Insert(Conn, Nothing)
        Dim carpeta = CarpetaNueva(), errores = Path.Combine(CarpetaNueva(), "errores.txt")
        ' 123.pdf and 123_dorso.png carry the client's document number "123". 999.pdf matches no
        ' client and goes to the error file. 123.txt is skipped, so two documents are imported.
        File.WriteAllText(Path.Combine(carpeta, "123.pdf"), "%PDF-1.4")
        ImagenNueva(carpeta, "123_dorso.png")
        File.WriteAllText(Path.Combine(carpeta, "999.pdf"), "%PDF-1.4")
        File.WriteAllText(Path.Combine(carpeta, "123.txt"), "ignorado")
        Dim frm As New FrmImportacionMasivaPDF
        frm.Show()
        ' The answers are: the folder, the DNI options, OK on the result, the path of the error
        ' file, and Yes to the final question.
        Using d As New Dialogos(Dialogos.Carpeta(carpeta), Opciones(dni), Dialogos.Cerrar(DialogResult.OK), Dialogos.Archivos(errores), Dialogos.Cerrar(DialogResult.Yes))
            Control(Of Button)(frm, "btnImportacionMasiva").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal(2L, Sql("SELECT count(*) FROM foto f JOIN foto_caracteristica fc ON fc.foto_id = f.id WHERE f.entidad_id = @p0 AND fc.caracteristica_id = @p1", ent.id, dni.id))
        Assert.Contains("999.pdf", File.ReadAllText(errores))
        Dim dgv = Control(Of DataGridView)(frm, "dgvFotos")
        Assert.Equal("Cantidad de archivos: #2", Control(Of Label)(frm, "lblCantFotos").Text)
        Assert.All(dgv.Rows.Cast(Of DataGridViewRow), Sub(r)
                                                           Assert.Equal("123 - PEREZ JUAN", r.Cells("dniAyN").Value)
                                                           Assert.Equal("DNI", r.Cells("coFotoTipo").Value)
                                                       End Sub)
        frm.Close()
    End Sub

    <Fact>
    Public Sub ProductosDeUnRubroConSusFotos()
        Preparar()
        ' R2 is a child of R1. Loading R1 therefore also brings in P2 and P3 from R2, but not P4
        ' from R3.
        Dim r1 = Rubro("R1"), r2 = Rubro("R2", r1.id), r3 = Rubro("R3")
        Dim p1 = Prod("P1", r1.id), p2 = Prod("P2", r2.id)
        Prod("P3", r2.id) : Prod("P4", r3.id)
        Foto(p1, 100, 50, Date.Today)
        Foto(p2, 40, 30, Date.Today)
        Dim cls As New ClsImagenFoto
        ' The fourth argument filters by photos: Nothing keeps every product, True keeps those
        ' with a photo (P1, P2), and False keeps those without one (P3).
        cls.CargarProductos(r1.id, 0, "", Nothing, 0, 0, 0, "", 0, "")
        Assert.Equal("P1,P2,P3", Codigos(cls.lstProducto))
        Assert.Equal(2, cls.lstFotosTodas.Count)
        Assert.Single(cls.lstProducto.Find(Function(p) p.cod_bar = "P1").lst_Foto)
        cls.CargarProductos(r1.id, 0, "", True, 0, 0, 0, "", 0, "")
        Assert.Equal("P1,P2", Codigos(cls.lstProducto))
        cls.CargarProductos(r1.id, 0, "", False, 0, 0, 0, "", 0, "")
        Assert.Equal("P3", Codigos(cls.lstProducto))
    End Sub

    <Fact>
    Public Sub ProductosFiltradosPorMarcaCodigoCaracteristicaTamanioYFecha()
        Preparar()
        Dim alta = Car("IMAGEN.CALIDAD", "ALTA")
        Dim r1 = Rubro("R1")
        ' P1 and P2 share the value 5 that is passed as marca at 169. P3 has 6, so it appears only
        ' when searched by its code.
        Dim p1 = Prod("P1", r1.id, 5), p2 = Prod("P2", r1.id, 5), p3 = Prod("P3", r1.id, 6)
        Foto(p1, 100, 50, Date.Today, alta)
        Foto(p2, 40, 30, Date.Today.AddDays(-10))
        Foto(p3, 100, 50, Date.Today)
        Dim cls As New ClsImagenFoto
        Dim cargar = Function(marca As Integer, cod As String, con As Boolean?, car As Integer, ancho As Integer, op As String, desde As Date) As String
                         cls.CargarProductos(0, marca, cod, con, car, 0, ancho, op, 0, "", desde)
                         Return Codigos(cls.lstProducto)
                     End Function
        Assert.Equal("P1,P2", cargar(5, "", Nothing, 0, 0, "", Nothing))
        ' The code "p3" is given in lowercase and still finds P3.
        Assert.Equal("P3", cargar(0, "p3", Nothing, 0, 0, "", Nothing))
        Assert.Equal("P1", cargar(5, "", True, alta.id, 0, "", Nothing))
        Assert.Single(cls.lstFotosFiltradas)
        ' With False and characteristic alta, P2 is returned: its photo lacks that characteristic.
        ' P1, whose photo has it, is left out.
        Assert.Equal("P2", cargar(5, "", False, alta.id, 0, "", Nothing))
        ' Width 50 with ">" keeps P1, whose photo is 100 wide, and drops P2, whose photo is 40
        ' wide.
        Assert.Equal("P1", cargar(5, "", True, 0, 50, ">", Nothing))
        ' A start date of today drops P2, whose photo was dated ten days earlier by the Foto
        ' helper.
        Assert.Equal("P1", cargar(5, "", True, 0, 0, "", Date.Today))
        ' Neither category, brand nor code: nothing is loaded.
        Assert.Equal("", cargar(0, "", Nothing, 0, 0, "", Nothing))
        ' When nothing is loaded, the full photo list is emptied too, not only the product list.
        Assert.Empty(cls.lstFotosTodas)
    End Sub
End Class
