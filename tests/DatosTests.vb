''' <summary>Rules of the data layer (modEntities) that the jobs rest on.</summary>
Public Class DatosTests

    ''' <summary>
    ''' Each call writes a new 40x30 PNG in its own temporary folder, so tests never share a file;
    ''' that size is what the width and height check further down expects.
    ''' </summary>
    Private Shared Function Imagen() As Image
        Return Image.FromFile(ImagenNueva(CarpetaNueva(), "frente.png", 40, 30))
    End Function

    <Fact>
    Public Sub FotoConCaracteristicasVuelveEntera()
        ' Preparar recreates every table, so the counts and single-row reads below see only what
        ' this test inserts.
        Preparar()
        Dim p = Prod("P1")
        Dim car As New caracteristica With {.tipo = "IMAGEN.CATEGORIA", .descripcion = "FRENTE", .cardinalidad = "UNO", .orden = 1}
        ' The characteristic declares an extra field "peso" of type NUMERO; the photo's copy below
        ' gives it the value under "vpeso", which later reads as "Peso: 250".
        car.setAdicional(caracteristica.vNombreAdicCampo & "peso", "Peso")
        car.setAdicional(caracteristica.vNombreAdicTipoCampo & "peso", "NUMERO")
        car.Insert(Conn, Nothing)
        Dim cls As New ClsImagenFoto
        Dim f = cls.CargarRegistroFoto("frente.png", Imagen(), Nothing)
        f.producto_id = p.id
        f.observacion = "de frente"
        ' Preparar cleared the session list, so it is read again from the table, where the
        ' characteristic just inserted is the only row, which is why Single holds.
        Dim elegida = ClsEnumerados.Instancia.lstCaracteristica.Single.Clone
        elegida.setAdicional("vpeso", "250")
        cls.CargarCaracteristicaAFoto(f, elegida, False)
        ' One OK answer is queued; Pendientes 0 shows PersistirFotos opened exactly one modal
        ' dialog when it ran its own transaction.
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK))
            Assert.True(cls.PersistirFotos(New List(Of foto) From {f}))
            Assert.Equal(0, d.Pendientes)
        End Using

        Dim g As New foto
        g.FillByfoto(f.id, Conn)
        Assert.Equal(f.foto, g.foto)
        ' A picture is stored as itself, so the shown bytes and the real file are the same.
        Assert.Equal(f.foto, g.fotoReal)
        Assert.Equal({40, 30, p.id}, {g.ancho, g.alto, g.producto_id})
        ' vDescripcionProducto joins the product's code and description ("P1" and "PRODUCTO P1").
        Assert.Equal({"frente.png", "de frente", "P1 PRODUCTO P1"}, {g.vAdicNombreArchivo, g.observacion, g.vDescripcionProducto})
        Assert.True(g.vFechaAlta.HasValue)
        Assert.False(g.vBaja)
        ' vCaracteristicaAMostrar picks among the photo's characteristics by this type, so the
        ' type is set before reading it.
        g.vTipoCarAMostrar = "IMAGEN.CATEGORIA"
        Assert.Equal("FRENTE", g.vCaracteristicaAMostrar)
        Assert.Equal("Peso: 250", g.vCamposAdicionales)
        Assert.Equal("CATEGORIA: FRENTE (Peso: 250)", g.vCaracteristicasLog)
        Assert.Contains("Caracteristicas: CATEGORIA: FRENTE (Peso: 250)", CStr(Sql("SELECT detalle FROM log")))

        ' An update that did not load the file keeps it; a retired photo reads vBaja.
        g.fecha_baja = Date.Now
        ' The update runs without loading the file again, yet the archivo column still holds the
        ' original bytes.
        g.Update(Conn, Nothing)
        g.Refresh()
        Assert.True(g.vBaja)
        Assert.Equal(f.foto, CType(Sql("SELECT archivo FROM foto WHERE id=@p0", f.id), Byte()))
    End Sub

    <Fact>
    Public Sub TransaccionDeLaSesion()
        Preparar()
        Dim m As New ClsMain
        ' gettrn is Nothing outside a transaction and again after Commit or Rollback, so
        ' IniciarTrn can be called again.
        Assert.Null(m.gettrn)
        m.IniciarTrn()
        ' Sql runs on the session connection, so it joins the open transaction; rolling back drops
        ' "B" and string_agg returns only "A".
        Sql("INSERT INTO proveedor (razon_social) VALUES ('A')")
        m.gettrn.Commit()
        Assert.Null(m.gettrn)
        m.IniciarTrn()
        Sql("INSERT INTO proveedor (razon_social) VALUES ('B')")
        m.gettrn.Rollback()
        Assert.Null(m.gettrn)
        Assert.Equal("A", Sql("SELECT string_agg(razon_social, ',') FROM proveedor"))

        ' Inside a transaction opened by the caller, PersistirFotos neither commits nor tells.
        Dim cls As New ClsImagenFoto
        ' With the transaction opened here, the 200 ms wait gives the 50 ms timer several ticks,
        ' yet the queued answer stays unused: no dialog opened.
        cls.IniciarTrn()
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK))
            Assert.True(cls.PersistirFotos(New List(Of foto) From {cls.CargarRegistroFoto("a.png", Imagen(), Nothing)}))
            Esperar(200)
            Assert.Equal(1, d.Pendientes)
        End Using
        cls.gettrn.Rollback()
        Assert.Null(cls.gettrn)
        ' count(*) comes back as a 64-bit integer, hence 0L; the rollback removed the photo.
        Assert.Equal(0L, Sql("SELECT count(*) FROM foto"))
    End Sub

    <Fact>
    Public Sub ParametroDesconocidoSeGuardaUnaVez()
        Preparar()
        ' The first call stores the unknown parameter with its default and description; the second
        ' returns the stored "5", ignoring its own default and text.
        Assert.Equal("5", parametro.GetValor("PRUEBA", "5", "Un parámetro", ClsEnumerados.Acceso.Admin, "GRUPO"))
        Assert.Equal("5", parametro.GetValor("PRUEBA", "7", "Otro texto", ClsEnumerados.Acceso.Admin, "GRUPO"))
        Assert.Equal(1L, Sql("SELECT count(*) FROM parametro WHERE nombre='PRUEBA'"))
        Assert.Equal("Un parámetro", Sql("SELECT descripcion FROM parametro WHERE nombre='PRUEBA'"))
        Sql("UPDATE parametro SET valor='9' WHERE nombre='PRUEBA'")
        ' Once the row is changed, the stored value wins over the default passed.
        Assert.Equal("9", parametro.GetValor("PRUEBA", "5", "", ClsEnumerados.Acceso.Admin, ""))
    End Sub

    <Fact>
    Public Sub ProductoPorCodigoPropioYDeProveedor()
        Preparar()
        ' P1 and P3 share supplier code X-1 under suppliers 1 and 2; P2 and P3 are in rubro 2.
        For Each x In {({"P1", "X-1", 1, 1}), ({"P2", "X-2", 1, 2}), ({"P3", "X-1", 2, 2})}
            Dim p As New producto With {.cod_bar = x(0), .cod_proveedor = x(1), .proveedor_id = x(2), .rubro_id = x(3), .descripcion = "D" & x(0)}
            p.Insert(Conn, Nothing)
        Next
        Dim buscar = Function(cod As String, codProv As String, prov As Integer, rubros As String) String.Join(",",
            producto.FillListByFilter(Conn, "", cod, codProv, 0, "", Nothing, rubros, 0, 0, False, prov, True, prov > 0, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0).Select(Function(p) p.cod_bar))
        ' Searching "p2" finds P2, so the code match ignores case; X-1 gives P1,P3 and narrows to
        ' P3 when supplier 2 is given.
        Assert.Equal("P2", buscar("p2", "", 0, ""))
        Assert.Equal("P1,P3", buscar("", "X-1", 0, ""))
        Assert.Equal("P3", buscar("", "X-1", 2, ""))
        Assert.Equal("P2,P3", buscar("", "", 0, "2"))
        Assert.Equal("", buscar("P9", "", 0, ""))
    End Sub

    <Fact>
    Public Sub ReglasDeCaracteristicasLogYAutorizacion()
        Preparar()
        Dim cal As New caracteristica With {.tipo = "IMAGEN.CALIDAD"}, doc As New caracteristica With {.tipo = "DOCUMENTO CLIENTE"}
        ' The prefix is the type up to and including its dot; without a dot it is empty and
        ' vPrefijoOTipo falls back to the whole type.
        Assert.Equal({"IMAGEN.", "IMAGEN.", "CALIDAD"}, {cal.vPrefijoTipo, cal.vPrefijoOTipo, cal.vTipoSinPrefijo})
        Assert.Equal({"", "DOCUMENTO CLIENTE", "DOCUMENTO CLIENTE"}, {doc.vPrefijoTipo, doc.vPrefijoOTipo, doc.vTipoSinPrefijo})

        Dim antes As New foto With {.observacion = "a", .ancho = 5}, ahora As New foto With {.observacion = "b", .ancho = 5}
        Dim props = New List(Of String) From {"observacion", "ancho"}, titulos = New List(Of String) From {"Observacion_Foto", "Ancho"}
        ' Underscores in titles become spaces; against an earlier object only changed properties
        ' appear as "old → new", while with Nothing every property is listed, joined by "|".
        Assert.Equal("Observacion Foto: a → b", New ClsDiffObject(props, titulos, ahora, antes, False, "|", False).logDetalle)
        Assert.Equal("Observacion Foto: b|Ancho: 5", New ClsDiffObject(props, titulos, ahora, Nothing, False, "|", False).logDetalle)

        ' An unknown authorization is stored, refused, and granted once set in the table.
        Assert.False(usuario_autorizado.EstaAutorizado("VER COSAS", "", ClsEnumerados.Acceso.Usuario))
        ' Asking about an unknown authorization stores a refused row for the session user, with a
        ' description starting "Creado dinamicamente".
        Assert.False(modPermisos.ClsPermisos.EstaAutorizadoPara("admin", "VER COSAS"))
        Assert.Equal(1L, Sql("SELECT count(*) FROM usuario_autorizado WHERE usuario='admin' AND nombre='VER COSAS' AND NOT autorizado"))
        Assert.StartsWith("Creado dinamicamente", CStr(Sql("SELECT descripcion FROM usuario_autorizado")))
        Sql("UPDATE usuario_autorizado SET autorizado=true")
        Assert.True(modPermisos.ClsPermisos.EstaAutorizadoPara("admin", "VER COSAS"))
    End Sub
End Class
