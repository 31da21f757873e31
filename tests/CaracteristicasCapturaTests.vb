Imports System.Configuration
Imports AForge.Video.DirectShow

''' <summary>Webcam capture, characteristics maintenance, dynamic characteristics entry and the signature pad.</summary>
Public Class CaracteristicasCapturaTests

    ''' <summary>A designer member of a form (its WithEvents backing field).</summary>
    Private Shared Function M(Of T)(frm As Object, nombre As String) As T
        ' Prefixes the name with an underscore, so "pbFoto" reads the field _pbFoto; the CType
        ' then throws InvalidCastException if that field holds something other than a T.
        Return CType(Campo(frm, "_" & nombre), T)
    End Function

    Private Shared Sub Clic(c As Control)
        ' Raises Click through the protected OnClick by name, because PictureBox and LinkLabel,
        ' unlike Button, have no PerformClick.
        Llamar(c, "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub CapturaConWebcam()
        Preparar()
        Dim dni = Car("DOCUMENTO CLIENTE", "DNI FRENTE")
        ' The modImagenes settings are reached by type name through reflection, and the stored
        ' device is blanked, so the first start below has to go through the device dialog.
        Dim ajustes = CType(Type.GetType("modImagenes.My.MySettings, modImagenes").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        ajustes("VideoCaptureDevice") = ""
        Dim frm As New FrmCapturaImagenes("DOCUMENTO CLIENTE")
        frm.Show()
        Esperar()
        ' Buttons are looked up again on each call, so every assertion reads the control's current
        ' Visible state.
        Dim b = Function(n As String) M(Of Button)(frm, n)
        Dim pb = M(Of PictureBox)(frm, "pbFoto"), lbl = M(Of Label)(frm, "lblNumImg")

        ' The device is chosen once and remembered.
        Using d As New Dialogos(Dialogos.Pulsar("OK"))
            ' The queued answer presses OK on the device dialog; Pendientes at 0 proves that this
            ' one dialog did appear during the click.
            b("btnFotoIniciar").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' Pressing OK in the stub's dialog leaves MonikerPrueba in the setting, and that stored
        ' value is what lets the second start skip the dialog.
        Assert.Equal(VideoCaptureDevice.MonikerPrueba, ajustes("VideoCaptureDevice"))
        Esperar(400)
        ' Frames are shown from the UI thread (none while it sleeps), each one releasing the one before.
        Dim cuadro = pb.Image
        ' Sleeping blocks the UI thread, so pb.Image cannot change until Esperar lets the pending
        ' frames through.
        Threading.Thread.Sleep(300)
        Assert.Same(cuadro, pb.Image)
        Esperar(300)
        Assert.NotSame(cuadro, pb.Image)
        ' A disposed Bitmap throws ArgumentException when Width is read, so this proves that the
        ' replaced frame was disposed, not merely dropped.
        Assert.Throws(Of ArgumentException)(Function() cuadro.Width)
        b("btnFotoCapturar").PerformClick()
        ' The captured image keeps the stub's 640-pixel frame width, the same ancho that is
        ' checked on the returned photo at the end.
        Assert.Equal(640, pb.Image.Width)
        Assert.True(b("btnFotoConfirmar").Visible And b("btnFotoDescartar").Visible)
        Using d As New Dialogos(Opciones(dni))
            ' Confirming opens a dialog answered by Opciones(dni), which picks the DNI
            ' characteristic that the last assertion finds on the photo.
            b("btnFotoConfirmar").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal("1 de 1", lbl.Text)

        ' Second start: no device dialog. Discard goes back to the preview.
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Cancel))
            ' Cancel is queued only in case a dialog shows; Pendientes staying at 1 proves that
            ' the device dialog was not shown again once the setting held a moniker.
            b("btnFotoIniciar").PerformClick()
            Esperar(300)
            Assert.Equal(1, d.Pendientes)
        End Using
        b("btnFotoCapturar").PerformClick()
        ' Discarding drops the captured frame without adding a photo, so the count stays at one
        ' until the next confirm makes it "2 de 2".
        b("btnFotoDescartar").PerformClick()
        Assert.True(b("btnFotoCapturar").Visible)
        Assert.False(b("btnFotoConfirmar").Visible)
        Esperar(300)
        b("btnFotoCapturar").PerformClick()
        Using d As New Dialogos(Opciones(dni))
            b("btnFotoConfirmar").PerformClick()
        End Using
        Assert.Equal("2 de 2", lbl.Text)

        ' Browse, wrapping around, and remove the first photo.
        Clic(M(Of PictureBox)(frm, "pbxFotoNext"))
        Assert.Equal("1 de 2", lbl.Text)
        ' The Next click above wrapped from "2 de 2" to "1 de 2"; Prev from the first photo now
        ' wraps back to the last.
        Clic(M(Of PictureBox)(frm, "pbxFotoPrev"))
        Assert.Equal("2 de 2", lbl.Text)
        ' A second Prev lands on photo 1, which the removal below deletes.
        Clic(M(Of PictureBox)(frm, "pbxFotoPrev"))
        Dim lst = CType(Campo(frm, "Cls"), ClsImagenFoto).lstFotosTodas
        ' Index 1 is the photo expected to survive, and it is kept by reference for the
        ' Assert.Same at the end.
        Dim segunda = lst(1)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes))
            Clic(M(Of LinkLabel)(frm, "lblFotoQuitar"))
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal("1 de 1", lbl.Text)

        ' Start and stop without capturing.
        b("btnFotoIniciar").PerformClick()
        ' Stopping right after a start, with no capture, must bring back Iniciar and the browse
        ' arrows and hide Capturar.
        b("btnFotoDetener").PerformClick()
        Assert.True(b("btnFotoIniciar").Visible)
        Assert.False(b("btnFotoCapturar").Visible)
        Assert.True(M(Of PictureBox)(frm, "pbxFotoNext").Visible AndAlso M(Of PictureBox)(frm, "pbxFotoPrev").Visible)

        b("btnAceptar").PerformClick()
        Assert.Equal(DialogResult.OK, frm.DialogResult)
        ' Tag carries the accepted photos; Single combined with Same shows that only the second
        ' capture remains and that the list holds that same object.
        Dim fotos = CType(frm.Tag, List(Of foto))
        Assert.Same(segunda, fotos.Single)
        Assert.Equal(640, fotos(0).ancho)
        ' The Captura- file name prefix and conciliado mark a webcam capture, and the
        ' characteristic is the one chosen when the photo was confirmed.
        Assert.StartsWith("Captura-", fotos(0).vAdicNombreArchivo)
        Assert.True(fotos(0).conciliado)
        Assert.Equal(dni.id, fotos(0).lstFotoCaracteristica.Single.caracteristica_id)
    End Sub

    ''' <summary>Draws a stroke on the pad with the left button held.</summary>
    Private Shared Sub Trazo(hoja As PictureBox, x1 As Integer, x2 As Integer, y As Integer)
        ' MouseDown is sent at x1, then moves follow in 10-pixel steps; for 10 to 100 that is nine
        ' moves, at 20, 30 and so on up to 100, all with the left button held and no MouseUp.
        Llamar(hoja, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x1, y, 0))
        For x = x1 + 10 To x2 Step 10
            Llamar(hoja, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, x, y, 0))
        Next
    End Sub

    ''' <summary>How many pixels of ink the column x holds around y (a pen's width).</summary>
    Private Shared Function Tinta(bmp As Bitmap, x As Integer, y As Integer) As Double
        ' Sums the 13 rows from y-6 to y+6, each adding its darkness from the red channel (black
        ' 1, white 0); a solid black pen 3 pixels thick gives about 3.
        Return Enumerable.Range(y - 6, 13).Sum(Function(yy) (255 - bmp.GetPixel(x, yy).R) / 255.0)
    End Function

    <Fact>
    Public Sub FirmaDigital()
        Preparar()
        Dim frm As New FrmFirmaDigital
        Dim tintas As New List(Of Double)
        ' bmp is taken once, so tintas(3) being 0 requires Limpiar to clear that same bitmap
        ' rather than replace it.
        Using d As New Dialogos(Sub(f)
                                    Dim hoja = M(Of PictureBox)(f, "HojaFirma")
                                    Dim bmp = CType(hoja.Image, Bitmap)
                                    Trazo(hoja, 10, 100, 20)
                                    M(Of Button)(f, "N1").PerformClick()
                                    Trazo(hoja, 10, 100, 40)
                                    M(Of Button)(f, "N2").PerformClick()
                                    Trazo(hoja, 10, 100, 60)
                                    ' All three are measured at x=50, inside every stroke: row 20
                                    ' drawn with the starting pen, row 40 after N1 and row 60
                                    ' after N2.
                                    tintas.AddRange({Tinta(bmp, 50, 20), Tinta(bmp, 50, 40), Tinta(bmp, 50, 60)})
                                    M(Of Button)(f, "Limpiar").PerformClick()
                                    tintas.Add(Tinta(bmp, 50, 20))
                                    ' This is the only stroke drawn after clearing, so it is the
                                    ' only ink the saved signature should hold.
                                    Trazo(hoja, 10, 100, 30)
                                    Dim nombre = M(Of TextBox)(f, "txtNombre")
                                    For Each c In "juan perez"
                                        ' &H102 is WM_CHAR; passing it through WndProc types each
                                        ' character as a keystroke would, so the text box's own
                                        ' handling applies before aclaracion is read back in upper
                                        ' case.
                                        Llamar(nombre, "WndProc", Message.Create(nombre.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero))
                                    Next
                                    M(Of Button)(f, "Guardar").PerformClick()
                                End Sub)
            Assert.Equal(DialogResult.OK, frm.ShowDialog())
        End Using
        ' Pen N1 draws thinner than N2, and N2 thinner than the starting pen (N3).
        Assert.True(tintas(1) > 0.5 AndAlso tintas(1) < tintas(2) AndAlso tintas(2) < tintas(0), String.Join(" ", tintas))
        ' Clearing left no ink on row 20 of the bitmap.
        Assert.Equal(0.0, tintas(3))
        Dim firma = CType(frm.Tag, Bitmap)
        ' The row-30 stroke was drawn with the N2 pen still selected, so its ink matches tintas(2)
        ' to 3 decimals, while row 60 from before the clearing is gone.
        Assert.Equal(tintas(2), Tinta(firma, 50, 30), 3)
        Assert.Equal(0.0, Tinta(firma, 50, 60))
        Assert.Equal("JUAN PEREZ", frm.aclaracion)
    End Sub

    Private Shared Function Leer(descripcion As String) As caracteristica
        ' The stored row is read again by its id, so assertions see what was saved rather than the
        ' form's in-memory object.
        Dim c As New caracteristica With {.id = CInt(Sql("SELECT id FROM caracteristica WHERE descripcion=@p0", descripcion))}
        c.Refresh()
        Return c
    End Function

    Private Shared Function Filas(grid As DataGridView) As String()
        ' Descriptions are returned in grid order, so each assertion checks both the filtering and
        ' the ordering.
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, caracteristica).descripcion).ToArray
    End Function

    Private Shared Sub Elegir(grid As DataGridView, descripcion As String)
        ' Setting CurrentCell selects the row as a click would; First throws if the description is
        ' not listed.
        grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CType(r.DataBoundItem, caracteristica).descripcion = descripcion).Cells("colDescripcion")
    End Sub

    <Fact>
    Public Sub MantenimientoDeCaracteristicas()
        Preparar()
        Dim png = ImagenNueva(CarpetaNueva(), "icono.png", 30, 30, Color.Red)
        Car("IMAGEN.CALIDAD", "ALTA", grupo:="GENERAL")
        Car("IMAGEN.CALIDAD", "BAJA", orden:=2)
        Dim dni = Car("DOCUMENTO CLIENTE", "DNI")
        Dim frm As New FrmCaracteristica(False, "ORDEN, COLOR, IMAGEN, DETALLE, CAMPOS, GRUPO", "", "", "")
        frm.Show()
        Esperar()
        Dim grid = M(Of DataGridView)(frm, "dgvCaracteristicas")
        Dim boton = Function(n As String) M(Of ToolStripButton)(frm, n)
        Dim txt = Function(n As String) M(Of TextBox)(frm, n)
        ' DNI comes first although it was added last, which is consistent with sorting by type
        ' ("DOCUMENTO CLIENTE" before "IMAGEN.CALIDAD") and then by orden.
        Assert.Equal({"DNI", "ALTA", "BAJA"}, Filas(grid))
        ' The search ignores case: "baja" finds BAJA.
        M(Of ToolStripTextBox)(frm, "txtBuscar").Text = "baja"
        boton("btnBuscar").PerformClick()
        Assert.Equal({"BAJA"}, Filas(grid))
        M(Of ToolStripTextBox)(frm, "txtBuscar").Text = ""
        boton("btnBuscar").PerformClick()
        Elegir(grid, "ALTA")

        ' New, with two extra fields, colour, image, group, related characteristic and detail.
        boton("btnNuevo").PerformClick()
        M(Of ComboBox)(frm, "cbxTipo").SelectedItem = "IMAGEN.CALIDAD"
        txt("txtDescripcion").Text = "MEDIA"
        txt("txtDetalle").Text = "uso, general"
        ' Each row holds name, label, field type and the enumeration values separated by "|";
        ' "NUEVO|USADO" comes back as two values.
        For Each c In {({"nota", "Nota", "TEXTO", ""}), ({"estado", "Estado", "ENUMERADO", "NUEVO|USADO"})}
            txt("txtNombreCampo").Text = c(0)
            txt("txtTextoCampo").Text = c(1)
            M(Of ComboBox)(frm, "cbxTipoCampo").SelectedItem = c(2)
            txt("txtEnumeradoCampo").Text = c(3)
            M(Of Button)(frm, "btnCampo").PerformClick()
        Next
        ' The answers are used in order: the first sets the colour dialog reached through the
        ' shown form's owner field, and the second answers the file dialog with the PNG, matching
        ' the colour panel being double-clicked before the picture.
        Using d As New Dialogos(Sub(f)
                                    CType(Campo(f, "owner"), ColorDialog).Color = Color.Red
                                    f.DialogResult = DialogResult.OK
                                End Sub, Dialogos.Archivos(png))
            Llamar(M(Of Panel)(frm, "pnlColor"), "OnDoubleClick", EventArgs.Empty)
            Llamar(M(Of PictureBox)(frm, "pbxImagen"), "OnDoubleClick", EventArgs.Empty)
            Assert.Equal(0, d.Pendientes)
        End Using
        Dim grupo = M(Of Telerik.WinControls.UI.RadDropDownList)(frm, "cbxGrupo")
        grupo.SelectedItem = grupo.Items.First(Function(i) i.Text = "GENERAL")
        ' The stub's SelectedValue compares values as text, so the Integer id finds its item
        ' whatever numeric type the list stores.
        M(Of Telerik.WinControls.UI.RadDropDownList)(frm, "cbxCaracteristicaRelacionada").SelectedValue = dni.id
        M(Of CheckBox)(frm, "ckbVisualizarImagen").Checked = True
        boton("btnGuardar").PerformClick()
        Dim media = Leer("MEDIA")
        Assert.Equal("1", media.getAdicional("visualiza"))
        ' The colour is stored as Color.ToString, and the detail comes back as "uso general"
        ' without its comma.
        Assert.Equal({"IMAGEN.CALIDAD", "UNO", "Color [Red]", "GENERAL", "uso general"}, {media.tipo, media.cardinalidad, media.color, media.grupo, media.vDetalleAdic})
        ' Orden 3 is one past BAJA's 2, the highest orden of the type.
        Assert.Equal(3, media.orden)
        Assert.Equal(dni.id, media.caracteristica_relacionada_id)
        ' The 30-pixel icon is stored 20 pixels wide.
        Assert.Equal(20, media.vSoloImagen.Width)
        Assert.Equal({"nota", "estado"}, media.vLstCamposAdic)
        Assert.Equal({"NUEVO", "USADO"}, media.vEnumeradoCampoAdic("estado"))

        ' Modify: one extra field edited, the other removed.
        Elegir(grid, "MEDIA")
        boton("btnModificar").PerformClick()
        Dim campos = M(Of DataGridView)(frm, "dgvCampos")
        ' Each call moves CurrentCell to the field's row and then raises CellClick on the action
        ' column, the way a click on Modificar or Quitar would.
        Dim clicCampo = Sub(nombre As String, columna As String)
                            Dim r = campos.Rows.Cast(Of DataGridViewRow).First(Function(x) CStr(x.Cells("colCampNombre").Value) = nombre)
                            campos.CurrentCell = r.Cells("colCampo")
                            Llamar(campos, "OnCellClick", New DataGridViewCellEventArgs(campos.Columns(columna).Index, r.Index))
                        End Sub
        clicCampo("nota", "colCampModificar")
        Assert.Equal("Nota", txt("txtTextoCampo").Text)
        txt("txtTextoCampo").Text = "Nota breve"
        M(Of Button)(frm, "btnCampo").PerformClick()
        clicCampo("estado", "colCampQuitar")
        boton("btnGuardar").PerformClick()
        media = Leer("MEDIA")
        Assert.Equal({"nota"}, media.vLstCamposAdic)
        Assert.Equal("Nota breve", media.vTextoCampoAdic("nota"))
        ' The edit keeps what was not touched: the related characteristic and the visualiza flag
        ' survive the save.
        Assert.Equal(dni.id, media.caracteristica_relacionada_id)
        Assert.Equal("1", media.getAdicional("visualiza"))

        ' Retire, find it among the retired, reactivate.
        Elegir(grid, "MEDIA")
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes))
            boton("btnEliminar").PerformClick()
        End Using
        Assert.True(Leer("MEDIA").baja)
        Assert.DoesNotContain("MEDIA", Filas(grid))
        ' Index 2 of the filter lists only retired rows, so MEDIA is now the only one shown.
        M(Of ComboBox)(frm, "cbxBusBaja").SelectedIndex = 2
        Assert.Equal({"MEDIA"}, Filas(grid))
        Elegir(grid, "MEDIA")
        ' On a retired row the same button turns into Reactivar, and the Yes answer below brings
        ' MEDIA back.
        Assert.Equal("Reactivar", boton("btnEliminar").Text)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes))
            boton("btnEliminar").PerformClick()
        End Using
        Assert.False(Leer("MEDIA").baja)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub CaracteristicasTipoFijoPrefijoYSeleccion()
        Preparar()
        Dim alta = Car("IMAGEN.CALIDAD", "ALTA"), baja = Car("IMAGEN.CALIDAD", "BAJA", orden:=2)
        Car("IMAGEN.CATEGORIA", "FRENTE")
        Car("TRAMITE", "FORMULARIO")
        ' With True and a fixed type, the handler selects every row and accepts; only the two
        ' IMAGEN.CALIDAD rows come back, in no asserted order, hence the OrderBy.
        Dim sel As New FrmCaracteristica(ClsVariablesSesion.Instancia, True, "IMAGEN.CALIDAD")
        Using d As New Dialogos(Sub(f)
                                    M(Of DataGridView)(f, "dgvCaracteristicas").SelectAll()
                                    Dialogos.Pulsar("btnAceptar")(f)
                                End Sub)
            Assert.Equal(DialogResult.OK, sel.ShowDialog())
        End Using
        Assert.Equal({alta.id, baja.id}, CType(sel.Tag, List(Of caracteristica)).Select(Function(c) c.id).OrderBy(Function(i) i))

        ' A fixed type that is not configured: warned, nothing listed, and the screen asks to close
        ' (Mono's close validates every child, so the empty type keeps it open).
        Dim nada As New FrmCaracteristica(ClsVariablesSesion.Instancia, False, "NO EXISTE")
        Dim cierra = False
        AddHandler nada.FormClosing, Sub() cierra = True
        ' OK answers the warning about the unconfigured type; Pendientes at 0 shows that the
        ' warning appeared during Show.
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK))
            nada.Show()
            Esperar(200)
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.True(cierra)
        Assert.Empty(Filas(M(Of DataGridView)(nada, "dgvCaracteristicas")))
        nada.Dispose()

        ' A fixed prefix: only its types and rows.
        Dim pre As New FrmCaracteristica(ClsVariablesSesion.Instancia, "imagen")
        pre.Show()
        Esperar()
        ' The prefix is upper-cased in the title, which ends with a space.
        Assert.Equal("Características IMAGEN ", pre.Text)
        Assert.All(M(Of ComboBox)(pre, "cbxTipo").Items.Cast(Of String), Sub(t) Assert.StartsWith("IMAGEN.", t))
        ' Only IMAGEN rows appear, CALIDAD's ALTA and BAJA and then CATEGORIA's FRENTE; TRAMITE is
        ' left out.
        Assert.Equal({"ALTA", "BAJA", "FRENTE"}, Filas(M(Of DataGridView)(pre, "dgvCaracteristicas")))
        pre.Dispose()
    End Sub

    <Fact>
    Public Sub CaracteristicasReglasDeEdicion()
        Preparar()
        Car("IMAGEN.CALIDAD", "ALTA")
        Car("IMAGEN.CALIDAD", "BAJA", orden:=2)
        ' The system characteristic is inserted directly with esPrecargadaSistema set, not through
        ' Car.
        Dim sis As New caracteristica With {.tipo = "DOCUMENTO CLIENTE", .descripcion = "DNI", .cardinalidad = "UNO", .esPrecargadaSistema = True}
        sis.Insert(Conn, Nothing)
        ' Clearing the cached list makes the next read load it again, this time including DNI.
        ClsEnumerados.Instancia.lstCaracteristica = Nothing
        Dim frm As New FrmCaracteristica(False, "", "", "", "")
        frm.Show()
        Esperar()
        Dim grid = M(Of DataGridView)(frm, "dgvCaracteristicas")
        Dim boton = Function(n As String) M(Of ToolStripButton)(frm, n)
        Dim desc = M(Of TextBox)(frm, "txtDescripcion")

        ' A description is required.
        Elegir(grid, "ALTA")
        boton("btnNuevo").PerformClick()
        desc.Text = ""
        boton("btnGuardar").PerformClick()
        ' There are still three rows (ALTA, BAJA and DNI), so the save without a description
        ' inserted nothing.
        Assert.Equal(3L, Sql("SELECT count(*) FROM caracteristica"))
        Assert.Equal("Indique la descripción", M(Of ErrorProvider)(frm, "ErrorProvider1").GetError(desc))
        boton("btnCancelar").PerformClick()

        ' A system characteristic is not retired, and its description stays locked.
        Elegir(grid, "DNI")
        ' Two OK answers are queued, one for each click on the system row, and both must be
        ' consumed.
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK), Dialogos.Cerrar(DialogResult.OK))
            boton("btnEliminar").PerformClick()
            boton("btnModificar").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.False(Leer("DNI").baja)
        Assert.False(desc.Enabled)
        boton("btnCancelar").PerformClick()

        ' A new quantity, once confirmed, goes to every characteristic of the type.
        Elegir(grid, "ALTA")
        boton("btnModificar").PerformClick()
        M(Of ComboBox)(frm, "cbxCardinalidad").SelectedItem = "MULTIPLE"
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes))
            boton("btnGuardar").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' BAJA was never edited, so reading MULTIPLE on it proves that the confirmed change
        ' reached the other row of the type.
        Assert.Equal("MULTIPLE", Leer("BAJA").cardinalidad)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub CaracteristicasDinamicas()
        Preparar()
        Dim alta As New caracteristica With {.tipo = "IMAGEN.CALIDAD", .descripcion = "ALTA", .cardinalidad = "UNO", .orden = 1}
        ' Extra fields are stored as adicional entries under prefixed keys, holding label, order
        ' and type for each field name: "nota" on ALTA, "tono" on ROJO.
        alta.setAdicional(caracteristica.vNombreAdicCampo & "nota", "Nota")
        alta.setAdicional(caracteristica.vNombreAdicOrdenCampo & "nota", 1)
        alta.setAdicional(caracteristica.vNombreAdicTipoCampo & "nota", "TEXTO")
        alta.Insert(Conn, Nothing)
        Dim baja = Car("IMAGEN.CALIDAD", "BAJA", orden:=2)
        Dim rojo As New caracteristica With {.tipo = "IMAGEN.COLOR", .descripcion = "ROJO", .cardinalidad = "MULTIPLE", .orden = 1}
        rojo.setAdicional(caracteristica.vNombreAdicCampo & "tono", "Tono")
        rojo.setAdicional(caracteristica.vNombreAdicOrdenCampo & "tono", 1)
        rojo.setAdicional(caracteristica.vNombreAdicTipoCampo & "tono", "TEXTO")
        rojo.Insert(Conn, Nothing)
        Dim verde = Car("IMAGEN.COLOR", "VERDE", "MULTIPLE", 2)
        Car("DOCUMENTO CLIENTE", "DNI")
        ' A clone of the cached ALTA carries a previous value under "vnota", the key that
        ' getCaracteristicasSeleccionadas writes back.
        Dim previa = ClsEnumerados.Instancia.lstCaracteristica.Find(Function(c) c.id = alta.id).Clone
        previa.setAdicional("vnota", "previa")
        ' The previous choice is ALTA for the single-choice type and VERDE for the multiple one,
        ' so the combo shows ALTA and only VERDE is checked.
        Dim frm As New FrmCaracteristicasDinam("IMAGEN.", New List(Of caracteristica) From {previa, verde}, ClsVariablesSesion.Instancia)
        frm.Show()
        Esperar()
        Dim cbx = Controles(frm).OfType(Of ComboBox).Single
        ' Each extra field sits in a SplitContainer named after the field.
        Dim nota = Controles(frm).OfType(Of SplitContainer).Single(Function(s) s.Name = "nota")
        Dim txt = Controles(nota).OfType(Of TextBox).Single
        Dim lista = Controles(frm).OfType(Of CheckedListBox).Single
        Dim tono = Controles(frm).OfType(Of SplitContainer).Single(Function(s) s.Name = "tono")

        ' The previous choice is shown, with its extra value.
        Assert.Equal(alta.id, cbx.SelectedValue)
        Assert.True(nota.Visible)
        Assert.Equal("previa", txt.Text)
        ' List index 0 is ROJO (orden 1) and index 1 is VERDE (orden 2).
        Assert.Equal({False, True}, Enumerable.Range(0, 2).Select(Function(i) lista.GetItemChecked(i)))

        ' Another value hides the extra field; no value fails the required-value check.
        cbx.SelectedValue = baja.id
        Assert.False(nota.Visible)
        ' Value 0 matches no characteristic, which leaves the single-choice type empty.
        cbx.SelectedValue = 0
        Assert.False(frm.ValidateChildren())
        ' The error sits on the erp ErrorProvider of the form's _Cls object, not on a provider of
        ' the form itself.
        Assert.Equal("Indique el dato", CType(Campo(Campo(frm, "_Cls"), "erp"), ErrorProvider).GetError(cbx))

        cbx.SelectedValue = alta.id
        Assert.True(nota.Visible)
        txt.Text = "nueva"
        ' Checking a value of the multiple list shows its extra field.
        Assert.False(tono.Visible)
        lista.SetItemChecked(0, True)
        Assert.True(tono.Visible)
        Assert.True(frm.ValidateChildren())
        Dim elegidas = frm.getCaracteristicasSeleccionadas
        ' The result is ALTA from the combo plus both checked colours.
        Assert.Equal({alta.id, rojo.id, verde.id}, elegidas.Select(Function(c) c.id).OrderBy(Function(i) i))
        ' The typed text is saved under vnota on the returned ALTA.
        Assert.Equal("nueva", elegidas.Find(Function(c) c.id = alta.id).getAdicional("vnota"))
        ' Loaded again with another stored choice, the list shows only that one.
        CType(Campo(frm, "_Cls"), ClsCaracteristica).lstCaracteristicasSelec = New List(Of caracteristica) From {verde}
        ' Reloading with only VERDE unchecks ROJO and hides its extra field.
        frm.setCaracteristicasSeleccionadas()
        Assert.Equal({False, True}, Enumerable.Range(0, 2).Select(Function(i) lista.GetItemChecked(i)))
        Assert.False(tono.Visible)
        frm.Dispose()

        ' The public call asks for the image characteristics in the same dialog and returns the choice.
        Using d As New Dialogos(Sub(f)
                                    Controles(f).OfType(Of ComboBox).Single.SelectedValue = baja.id
                                    f.Close()
                                End Sub)
            ' The handler picks BAJA and closes the dialog without pressing a button, and the
            ' choice is still returned.
            Assert.Equal({baja.id}, New ClsImagenFoto().SolicitarCaracteristicasImagenes().Select(Function(c) c.id))
        End Using
        ' The options dialog without its characteristics section opens even with a preselected list.
        Using d As New Dialogos(Dialogos.Pulsar("btnConfirmar"))
            Assert.NotNull(New ClsImagenFoto().SolicitarOpcionesImagenes(True, False, False, "IMAGEN.", New List(Of caracteristica) From {baja}))
        End Using
    End Sub

    <Fact>
    Public Sub CaracteristicasDeClienteSoloLectura()
        Preparar()
        Car("CLIENTE.CATEGORIA", "VIP")
        ' A fresh form is built on each call, so each check reflects the parameter and permission
        ' rows as they stand at that moment.
        Dim editable = Function() As Boolean
                           Dim frm As New FrmCaracteristicasDinam("cliente.", New List(Of caracteristica), ClsVariablesSesion.Instancia)
                           frm.Show()
                           Esperar(50)
                           Dim r = Controles(frm).OfType(Of ComboBox).Single.Enabled
                           frm.Dispose()
                           Return r
                       End Function
        Const PARAM = "CARACTERISTICAS DE CLIENTE SOLO LECTURA"
        Assert.True(editable())
        ' The check starts with the parameter at "0" and no permission rows.
        Assert.Equal("0", Sql("SELECT valor FROM parametro WHERE nombre=@p0", PARAM))
        Assert.Equal(0L, Sql("SELECT count(*) FROM usuario_autorizado"))
        Sql("UPDATE parametro SET valor='1' WHERE nombre=@p0", PARAM)
        Assert.False(editable())
        ' After the locked load, a row for admin exists with autorizado false; granting it below
        ' makes the combo editable again.
        Assert.Equal(False, Sql("SELECT autorizado FROM usuario_autorizado WHERE usuario='admin' AND nombre='MODIFICAR CARACTERISTICAS DE CLIENTE'"))
        Sql("UPDATE usuario_autorizado SET autorizado=true")
        Assert.True(editable())
    End Sub
End Class
