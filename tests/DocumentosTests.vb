Imports System.IO
Imports System.Text

''' <summary>The documents of clients, procedures and work orders (issue 9, jobs 13-15).</summary>
Public Class DocumentosTests
    ''' <summary>
    ''' Writes a small file that starts with the "%PDF-1.4 " marker followed by its own name, so
    ''' later checks can recognise the exact bytes stored from it; for "poliza.pdf" the content is
    ''' "%PDF-1.4 poliza.pdf". Returns the full path for a file dialog answer to pick.
    ''' </summary>
    Private Shared Function Pdf(carpeta As String, nombre As String) As String
        Dim ruta = Path.Combine(carpeta, nombre)
        File.WriteAllText(ruta, "%PDF-1.4 " & nombre)
        Return ruta
    End Function

    ''' <summary>
    ''' Makes the grid row bound to the foto with this id the current row by selecting its second
    ''' cell. First throws when no row is bound to that id, so the photo must be listed under the
    ''' current filter before this is called.
    ''' </summary>
    Private Shared Sub Elegir(dgv As DataGridView, id As Integer)
        dgv.CurrentCell = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CType(r.DataBoundItem, foto).id = id).Cells(1)
    End Sub

    ''' <summary>
    ''' Client documents with saving on: the reconciled filter, importing a file that is stored with
    ''' the chosen characteristic, and a note edit that must reach both the table and the grid.
    ''' </summary>
    <Fact>
    Public Sub PantallaDocumentosCliente()
        Preparar()
        Dim dni = Car("DOCUMENTO CLIENTE", "DNI", orden:=1), cuit = Car("DOCUMENTO CLIENTE", "CUIT", orden:=2)
        Dim ent As New entidad With {.apellido = "PEREZ", .nombre = "JUAN", .nro_documento = "123"}
        ent.Insert(Conn, Nothing)
        ' The DNI photo is reconciled and the CUIT one is not, which is why the first count is
        ' "#1" and becomes "#2" once the filter is widened.
        FotoNueva(New foto With {.entidad_id = ent.id, .conciliado = True}, "dni.pdf", c:=dni)
        FotoNueva(New foto With {.entidad_id = ent.id}, "cuit.pdf", c:=cuit)
        Dim frm As New FrmImagenesEntidadAdm(ent, "DOCUMENTO CLIENTE", True, True)
        frm.Show()
        Esperar()
        Dim dgv = Control(Of DataGridView)(frm, "dgvFotos"), lbl = Control(Of Label)(frm, "lblCantFotos")
        Dim galeria = Control(Of FlowLayoutPanel)(frm, "flpImagenes")
        ' Reconciled "Sí" at first: only the DNI, in the grid and in the gallery.
        Assert.Equal("#1", lbl.Text)
        Assert.Equal("DNI", dgv.Rows(0).Cells("coFotoTipo").Value)
        Assert.Equal(1, galeria.Controls.Count)
        ' Index 0 of the reconciled combo lists both photos, so the label and the gallery both go
        ' from one to two.
        Control(Of ComboBox)(frm, "cbxConciliado_PruebaV").SelectedIndex = 0
        Assert.Equal("#2", lbl.Text)
        Assert.Equal(2, galeria.Controls.Count)

        Dim carpeta = CarpetaNueva()
        ' The queued answers are used in order: the file dialog gets the PDF path, then the
        ' options dialog picks CUIT. Pendientes at 0 proves both dialogs appeared.
        Using d As New Dialogos(Dialogos.Archivos(Pdf(carpeta, "poliza.pdf")), Opciones(cuit))
            Item(frm, "btnSeleccionarArch").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal("#3", lbl.Text)
        Assert.Equal(3, galeria.Controls.Count)
        ' The new row is found by client, CUIT link, not reconciled and the file name kept in
        ' adicional. CInt fails when no row matches, so this query also proves that the import
        ' stored the name and left conciliado false.
        Dim nuevo = CInt(Sql("SELECT f.id FROM foto f JOIN foto_caracteristica fc ON fc.foto_id = f.id WHERE f.entidad_id = @p0 AND fc.caracteristica_id = @p1 AND NOT f.conciliado AND f.adicional LIKE '%poliza.pdf%'", ent.id, cuit.id))
        ' The stored archivo bytes are read as ASCII and compared with what Pdf wrote, so the file
        ' is kept byte for byte.
        Assert.Equal("%PDF-1.4 poliza.pdf", Encoding.ASCII.GetString(CType(Sql("SELECT archivo FROM foto WHERE id = @p0", nuevo), Byte())))

        Elegir(dgv, nuevo)
        ' The text dialog gets the new note, and the message box that follows is closed with OK.
        Using d As New Dialogos(Dialogos.Escribir("Póliza 2024"), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnModificarObservacion").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal("Póliza 2024", Sql("SELECT observacion FROM foto WHERE id = @p0", nuevo))
        ' The grid's detail column must show the new note too, so the edit refreshes the displayed
        ' rows and not only the table.
        Assert.Contains(dgv.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells("colFotoDetalle").Value) = "Póliza 2024")
        frm.Close()
    End Sub

    ''' <summary>Runs the action on a modal dialog after the timer tick returns, so a dialog it opens can be answered too.</summary>
    Private Shared Function Luego(accion As Action(Of Form)) As Action(Of Form)
        ' BeginInvoke puts the action on the dialog's message queue. The code that found the
        ' dialog therefore returns first, and a dialog that the action opens can be answered on a
        ' later pass instead of inside this callback.
        Return Sub(f) f.BeginInvoke(New MethodInvoker(Sub() accion(f)))
    End Function

    ''' <summary>Sets the remembered capture device and returns the previous one.</summary>
    Private Shared Function Camara(valor As String) As String
        ' Uses reflection to reach the settings object in the assembly that defines
        ' FrmCapturaImagenes, through its shared Default property. If that type name is absent,
        ' GetType returns Nothing and the next line throws.
        Dim s = GetType(FrmCapturaImagenes).Assembly.GetType("modImagenes.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim p = s.GetType.GetProperty("VideoCaptureDevice")
        ' Assigning to the function name sets the return value before the setter runs, so the
        ' caller gets the old device back and can restore it.
        Camara = CStr(p.GetValue(s))
        p.SetValue(s, valor)
    End Function

    ''' <summary>The capture dialog: start the camera, capture, confirm (options dialog follows), accept.</summary>
    Private Shared Function Capturar() As Action(Of Form)
        ' The clicks follow the capture dialog's flow: start, capture, confirm, accept.
        ' Esperar(600) leaves time between starting the camera and capturing. Confirming opens the
        ' options dialog, which the next queued answer handles.
        Return Luego(Sub(f)
                         Control(Of Button)(f, "btnFotoIniciar").PerformClick()
                         Esperar(600)
                         Control(Of Button)(f, "btnFotoCapturar").PerformClick()
                         Control(Of Button)(f, "btnFotoConfirmar").PerformClick()
                         Control(Of Button)(f, "btnAceptar").PerformClick()
                     End Sub)
    End Function

    ''' <summary>
    ''' Client documents with saving on: webcam capture, export, retire and reactivate, and delete.
    ''' Each step is checked in the table and in the "#n" count label.
    ''' </summary>
    <Fact>
    Public Sub DocumentosClienteCapturaBajaExportacionYEliminacion()
        Preparar()
        Dim dni = Car("DOCUMENTO CLIENTE", "DNI")
        Dim ent As New entidad With {.apellido = "GOMEZ", .nro_documento = "456"}
        ent.Insert(Conn, Nothing)
        Dim f1 = FotoNueva(New foto With {.entidad_id = ent.id, .conciliado = True}, "dni.pdf", c:=dni)
        Dim frm As New FrmImagenesEntidadAdm(ent, "DOCUMENTO CLIENTE", True, True)
        frm.Show()
        Esperar()
        Dim dgv = Control(Of DataGridView)(frm, "dgvFotos"), lbl = Control(Of Label)(frm, "lblCantFotos")
        ' Webcam capture: saved with the client and the chosen characteristic.
        Dim antes = Camara(AForge.Video.DirectShow.VideoCaptureDevice.MonikerPrueba)
        ' Three answers in order: the capture dialog script, the options dialog choosing DNI, and
        ' OK for the closing message.
        Using d As New Dialogos(Capturar(), Opciones(dni), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnCapturarImg").PerformClick()
            Camara(antes)
            Assert.Equal(0, d.Pendientes)
        End Using
        ' The capture is recognised by "Captura-" in adicional and a stored width of 640, linked
        ' to this client and to DNI.
        Assert.Equal(1L, Sql("SELECT count(*) FROM foto f JOIN foto_caracteristica fc ON fc.foto_id = f.id WHERE f.entidad_id = @p0 AND fc.caracteristica_id = @p1 AND f.adicional LIKE '%Captura-%' AND f.ancho = 640", ent.id, dni.id))
        Assert.Equal("#2", lbl.Text)

        ' Export writes the document itself into the chosen folder.
        Dim carpeta = CarpetaNueva()
        Elegir(dgv, f1.id)
        ' The file dialog is answered with a path in the new folder. The check below expects the
        ' document under its stored name "dni.pdf", not under "x".
        Using d As New Dialogos(Dialogos.Archivos(Path.Combine(carpeta, "x")), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnExportarFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' The content must match exactly, so the export writes the document's saved bytes.
        Assert.Equal("%PDF dni.pdf", File.ReadAllText(Path.Combine(carpeta, "dni.pdf")))

        ' Retired: hidden under "Activas", listed under "Dadas de baja"; reactivated.
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnBajaFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' A Date in fecha_baja marks the row as retired. Only the capture is still active, so the
        ' label reads "#1".
        Assert.IsType(Of Date)(Sql("SELECT fecha_baja FROM foto WHERE id = @p0", f1.id))
        Assert.Equal("#1", lbl.Text)
        ' SelectedValue True switches to the retired list, which holds only f1, so the count stays
        ' "#1".
        CType(Campo(frm, "_cbxBaja"), ComboBox).SelectedValue = True
        Assert.Equal("#1", lbl.Text)
        Elegir(dgv, f1.id)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnReactivarFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' Reactivation puts fecha_baja back to NULL. The retired list is then empty, so the label
        ' reads "#0".
        Assert.Equal(DBNull.Value, Sql("SELECT fecha_baja FROM foto WHERE id = @p0", f1.id))
        Assert.Equal("#0", lbl.Text)

        ' Deleted from the table.
        CType(Campo(frm, "_cbxBaja"), ComboBox).SelectedIndex = 0
        Elegir(dgv, f1.id)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnEliminarFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' Deletion removes the row itself; the "#1" that remains is the capture.
        Assert.Equal(0L, Sql("SELECT count(*) FROM foto WHERE id = @p0", f1.id))
        Assert.Equal("#1", lbl.Text)
        frm.Close()
    End Sub

    ''' <summary>
    ''' The form is built with three arguments and False, and the test shows the effect: edits,
    ''' deletions and retirements change the entity's list in memory while the table keeps its rows.
    ''' </summary>
    <Fact>
    Public Sub DocumentosClienteSinPersistirQuedanEnMemoria()
        Preparar()
        Dim dni = Car("DOCUMENTO CLIENTE", "DNI", orden:=1), cuit = Car("DOCUMENTO CLIENTE", "CUIT", orden:=2)
        Dim ent As New entidad With {.apellido = "DIAZ", .nro_documento = "789"}
        ent.Insert(Conn, Nothing)
        Dim f1 = FotoNueva(New foto With {.entidad_id = ent.id, .conciliado = True}, "dni.pdf", c:=dni)
        Dim f2 = FotoNueva(New foto With {.entidad_id = ent.id, .conciliado = True}, "cuit.pdf", c:=cuit)
        Dim frm As New FrmImagenesEntidadAdm(ent, "DOCUMENTO CLIENTE", False)
        frm.Show()
        Esperar()
        Dim dgv = Control(Of DataGridView)(frm, "dgvFotos"), lbl = Control(Of Label)(frm, "lblCantFotos")
        Assert.Equal("#2", lbl.Text)
        ' The characteristic changes in memory only: the grid shows CUIT, the table keeps DNI.
        Elegir(dgv, f1.id)
        Using d As New Dialogos(Opciones(cuit))
            Item(frm, "btnModificarCaracteristicas").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        Assert.Equal(2, dgv.Rows.Cast(Of DataGridViewRow).Count(Function(r) CStr(r.Cells("coFotoTipo").Value) = "CUIT"))
        Assert.Equal(dni.id, Sql("SELECT caracteristica_id FROM foto_caracteristica WHERE foto_id = @p0", f1.id))
        ' Deleted and retired in memory: hidden, the table untouched.
        Elegir(dgv, f2.id)
        ' Only the confirmation is answered here; this block does not check Pendientes.
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes))
            Item(frm, "btnEliminarFoto").PerformClick()
        End Using
        Elegir(dgv, f1.id)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes))
            Item(frm, "btnBajaFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' Both photos are now hidden, f2 deleted and f1 retired, so the label reads "#0".
        Assert.Equal("#0", lbl.Text)
        ' The deleted photo stays in ent.lstFoto with EstadoFila "D" instead of being removed from
        ' the list.
        Assert.Equal("D"c, ent.lstFoto.Find(Function(x) x.id = f2.id).EstadoFila)
        ' Both rows are still active in the table, since nothing was saved.
        Assert.Equal(2L, Sql("SELECT count(*) FROM foto WHERE entidad_id = @p0 AND fecha_baja IS NULL", ent.id))
        frm.Close()
    End Sub

    ''' <summary>
    ''' Procedure documents: import, a characteristic change and retirement, all written to the
    ''' database by this screen.
    ''' </summary>
    <Fact>
    Public Sub PantallaDocumentosTramite()
        Preparar()
        Dim form = Car("TRAMITE", "FORMULARIO", orden:=1), plano = Car("TRAMITE", "PLANO", orden:=2)
        Dim tra As New tramite With {.numero = "T-100"}
        tra.Insert(Conn, Nothing)
        Dim f1 = FotoNueva(New foto With {.tramite_id = tra.id}, "formulario.pdf", c:=form)
        Dim frm As New FrmImagenesTramiteAdm(tra, True)
        frm.Show()
        Esperar()
        Dim dgv = Control(Of DataGridView)(frm, "dgvFotos"), lbl = Control(Of Label)(frm, "lblCantFotos")
        Dim galeria = Control(Of FlowLayoutPanel)(frm, "flpImagenes")
        Assert.Equal("#1", lbl.Text)
        Assert.Equal("FORMULARIO", dgv.Rows(0).Cells("coFotoTipo").Value)

        Using d As New Dialogos(Dialogos.Archivos(Pdf(CarpetaNueva(), "plano.pdf")), Opciones(plano))
            Item(frm, "btnSeleccionarArch").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' The imported row is found by procedure and PLANO link; CInt fails when it is missing.
        Dim nuevo = CInt(Sql("SELECT f.id FROM foto f JOIN foto_caracteristica fc ON fc.foto_id = f.id WHERE f.tramite_id = @p0 AND fc.caracteristica_id = @p1", tra.id, plano.id))
        Assert.Equal("#2", lbl.Text)
        Assert.Equal(2, galeria.Controls.Count)

        ' Its type changed through "Datos adicionales" is saved, as the screen saves.
        Elegir(dgv, f1.id)
        Using d As New Dialogos(Opciones(plano))
            Item(frm, "btnModificarCaracteristicas").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' Unlike the client form built with False, this change reaches foto_caracteristica.
        Assert.Equal(plano.id, CInt(Sql("SELECT caracteristica_id FROM foto_caracteristica WHERE foto_id = @p0", f1.id)))

        ' Retire the new one: saved, then only listed under "Dadas de baja" / "Todas".
        Elegir(dgv, nuevo)
        Using d As New Dialogos(Dialogos.Cerrar(DialogResult.Yes), Dialogos.Cerrar(DialogResult.OK))
            Item(frm, "btnBajaFoto").PerformClick()
            Assert.Equal(0, d.Pendientes)
        End Using
        ' The retired row leaves the active view: the label reads "#1" and the gallery has one
        ' tile.
        Assert.IsType(Of Date)(Sql("SELECT fecha_baja FROM foto WHERE id = @p0", nuevo))
        Assert.Equal("#1", lbl.Text)
        Assert.Equal(1, galeria.Controls.Count)
        ' Index 0 lists all rows, so both photos are back and the label reads "#2".
        CType(Campo(frm, "_cbxBaja"), ComboBox).SelectedIndex = 0
        Assert.Equal("#2", lbl.Text)
        frm.Close()
    End Sub

    ''' <summary>
    ''' Order images guarded by the "OPERAR IMAGENES ORDENES DE TRABAJO" permission for admin. The
    ''' first use stores the permission as refused, and the test then sets it in the table to grant
    ''' or refuse later actions.
    ''' </summary>
    <Fact>
    Public Sub ImagenesOrdenConAutorizacion()
        Preparar()
        ' ANTES is created only so that the options dialog offers more than one value; DESPUES is
        ' the one picked.
        Car("ORDEN.CARACTERISTICA", "ANTES")
        Dim despues = Car("ORDEN.CARACTERISTICA", "DESPUES", orden:=2)
        Dim ord As New orden With {.nro_orden = 77}
        ord.Insert(Conn, Nothing)
        ' Read back after the first refusal to see which value was stored.
        Const Aut = "SELECT autorizado FROM usuario_autorizado WHERE usuario = 'admin' AND nombre = 'OPERAR IMAGENES ORDENES DE TRABAJO'"
        ' Through the example's start "orden ID".
        Arrancar(Of FrmImagenesOrden)(
            Sub(frm)
                ' The form is started with the arguments "orden" and the order id, so these
                ' controls belong to the gallery of that order.
                Dim btn = Control(Of Button)(frm, "btnImportar"), galeria = Control(Of FlowLayoutPanel)(frm, "flpImagenes")
                ' Refused: the authorization is unknown yet, so it is stored refused and no file is asked for.
                Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK))
                    btn.PerformClick()
                    Assert.Equal(0, d.Pendientes)
                    Assert.StartsWith("MessageBoxForm: Autorización", d.Vistos(0))
                End Using
                ' The stored value is False, so the permission row was inserted as refused.
                Assert.Equal(False, Sql(Aut))
                ' Granted: the chosen image is saved for the order.
                Sql("UPDATE usuario_autorizado SET autorizado = true")
                Using d As New Dialogos(Dialogos.Archivos(ImagenNueva(CarpetaNueva(), "motor.png")))
                    btn.PerformClick()
                    Assert.Equal(0, d.Pendientes)
                End Using
                Assert.Equal(1L, Sql("SELECT count(*) FROM foto WHERE orden_id = @p0 AND adicional LIKE '%motor.png%'", ord.id))
                Assert.Equal(1, galeria.Controls.Count)
                ' Its characteristic: ANTES or DESPUES are offered, the choice is saved.
                Controles(galeria).OfType(Of CheckBox).First.Checked = True
                Using d As New Dialogos(Opciones(despues))
                    Item(frm, "btnModificarCaracteristicas").PerformClick()
                    Assert.Equal(0, d.Pendientes)
                End Using
                Assert.Equal(1L, Sql("SELECT count(*) FROM foto_caracteristica fc JOIN foto f ON f.id = fc.foto_id WHERE f.orden_id = @p0 AND fc.caracteristica_id = @p1", ord.id, despues.id))
                ' Refused again: the delete is not done.
                Sql("UPDATE usuario_autorizado SET autorizado = false")
                Using d As New Dialogos(Dialogos.Cerrar(DialogResult.OK))
                    Item(frm, "btnEliminarFoto").PerformClick()
                    Assert.Equal(0, d.Pendientes)
                    Assert.StartsWith("MessageBoxForm: Autorización", d.Vistos(0))
                End Using
                Assert.Equal(1L, Sql("SELECT count(*) FROM foto WHERE orden_id = @p0", ord.id))
                frm.Close()
            End Sub, "orden", CStr(ord.id))
    End Sub
End Class
