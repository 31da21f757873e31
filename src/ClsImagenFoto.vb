' Imports photo and document files, turns each into a foto record linked to a product, rubro,
' entity, order, tramite or salutation, and saves, edits, deletes or downloads those records.
' CargarArchivoEnFoto is the common entry: it reads a file through CargarRegistroFoto, picks the
' owner, numbers the record and attaches characteristics, while ExcluirFotosRepetidas asks before
' keeping records that look like existing ones. The saving methods start a transaction with
' IniciarTrn and insert the rows. When the web-service parameter is on, they insert the row with
' no bytes and send the bytes through ClsFoto afterwards. State is shared across calls: strErr
' collects per-file problems that GuardarError writes to a text file, lstProducto, lstRubro,
' lstFotosTodas and lstFotosFiltradas hold the current listing, and one progress form serves every
' method.
Imports modEntities
Imports modFunciones
Imports modWebServices
Imports System.IO

Public Class ClsImagenFoto : Inherits ClsMain

    Public Sub New()
        ' The storage mode is read from the parameter only here, so an instance keeps the mode it
        ' was built with even if the parameter changes later. Only the exact value "1" turns
        ' web-service storage on; the default "0" and any other value keep the bytes in the
        ' database.
        _usaWSFotos = ("1" = parametro.GetValor("USA WEBSERVICE FOTOS", "0", "1=Las fotos se guardan en un webservice en vez de la BD. 0=Las fotos se guardan en la base de datos.", ClsEnumerados.Acceso.Administrador, "IMAGENES"))
    End Sub

#Region "Atributos"
    ''' <summary>
    ''' Lets the user pick the characteristics of one existing or new photo again, then rebuilds its
    ''' characteristic rows. Returns False when the dialog is cancelled, and nothing on the photo
    ''' changes in that case. With guardar False only the in-memory states change and the result is
    ''' True. With guardar True the photo row is updated and the characteristic rows are written in
    ''' their own transaction, and the result reports whether that commit succeeded.
    ''' </summary>
    Public Function ModificarCaracteristicas(ByVal fot As foto, ByVal prefijoTipoCar As String, ByVal guardar As Boolean, Optional conciliado As Boolean = True) As Boolean
        ' The current characteristics, with their extra field values, are passed to the dialog so
        ' that it opens with the photo's present selection rather than an empty one.
        Dim newLstCar = caracteristica.CargarCamposAdicionalesEnCaracteristica(fot.lstFotoCaracteristica)
        Dim OpcImg = SolicitarOpcionesImagenes(False, False, True, prefijoTipoCar, newLstCar, conciliado, True)
        If Not OpcImg Is Nothing Then
            If fot.id > 0 Then
                fot.EstadoFila = "U"c
            Else
                fot.EstadoFila = "N"c
            End If
            ' Every current characteristic is marked for deletion first. The loop below then
            ' revives the ones still selected: CargarCaracteristicaAFoto with guardar False finds
            ' an existing row by caracteristica_id and sets it to "U", or adds a new "N" row. For
            ' example, with rows for characteristics 4 and 7 and a selection of 7 and 9, the
            ' result is 4 "D", 7 "U" and 9 "N".
            For Each fotoCar In fot.lstFotoCaracteristica
                fotoCar.EstadoFila = "D"c
            Next
            fot.conciliado = OpcImg.Conciliado
            If guardar Then
                Try
                    ' The update runs on whatever transaction gettrn holds at this point, before
                    ' IniciarTrn is called below. A failure is only shown to the user, and the
                    ' characteristic changes are still applied and saved afterwards.
                    fot.Update(getConn, gettrn)
                Catch ex As Exception
                    MessageBox.Show(My.Resources.Resources.ERROR_GUARDAR & vbNewLine & vbNewLine & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
            Dim lstCar = OpcImg.getLstCaracteristicas
            For Each car In lstCar
                CargarCaracteristicaAFoto(fot, car, False)
            Next
                If guardar Then
                    Dim flag As Boolean = False
                    IniciarTrn()
                    Try
                        ' Writes the deletions, updates and insertions prepared above in one
                        ' transaction, so the photo never keeps only part of its new
                        ' characteristic set.
                        PersistirFotoCaracteristicas(fot)
                        gettrn.Commit()
                        flag = True
                    Catch ex As Exception
                        gettrn.Rollback()
                        MessageBox.Show(My.Resources.Resources.ERROR_GUARDAR & vbNewLine & vbNewLine & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    Return flag
                End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes a photo's characteristic rows according to each row's EstadoFila: "D" deletes, "N"
    ''' and "U" go through InsertUpdate, and any other state is skipped. foto_id is copied from the
    ''' photo on every row, so rows created before the photo had an id get the id assigned by its
    ''' insert. The caller must already have a transaction open, because getConn and gettrn are used
    ''' as they stand.
    ''' </summary>
    Private Sub PersistirFotoCaracteristicas(ByVal f As foto)
        For Each fcar In f.lstFotoCaracteristica
            fcar.foto_id = f.id
            Select Case fcar.EstadoFila
                Case "D"c
                    fcar.Delete(getConn, gettrn)
                Case "N"c, "U"c
                    fcar.InsertUpdate(getConn, gettrn)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Applies each photo's EstadoFila ("N", "U" or "D") to the database and to the in-memory
    ''' product and rubro lists, and writes one combined log entry for the batch. If no transaction
    ''' is open, this method opens it, commits or rolls it back, and shows the result messages
    ''' itself. Inside a caller's transaction it only rethrows the error message, so the caller
    ''' decides whether to commit.
    ''' </summary>
    Public Function PersistirFotos(ByRef lstF As List(Of foto)) As Boolean
        Dim flag As Boolean = False
        Dim flagInterno As Boolean = False
        If gettrn Is Nothing Then
            flagInterno = True
            IniciarTrn()
        End If
        Dim flagPersiste As Boolean = False
        Dim flagPersisteRubro As Boolean = False
        Try
            ' Looks up the log category with the properties to compare (the second list) and their
            ' titles (the first list). ClsDiffObject uses both lists to build each photo's detail
            ' text.
            Dim cat_log As log_categoria = log.GetCategoria("CARGA DE IMAGEN MANUAL", "Código_Descripción|Nombre_Archivo|Observacion|Caracteristicas", "vDescripcionProducto|vAdicNombreArchivo|observacion|vCaracteristicasLog")
            Dim detalle As String = ""
            Dim inicioLog As String = ""
            Dim lstIdFotoLog As New List(Of String)
            Dim flagNueva As Boolean = False
            ' Whether the batch is logged is decided from the first photo only: a product id wins,
            ' then a rubro id, and otherwise nothing is logged. The chosen branch then applies to
            ' every photo. For example, a list holding a product photo followed by a rubro photo
            ' logs both through the product branch.
            If lstF.Count > 0 AndAlso lstF.First.producto_id > 0 Then
                flagPersiste = True
            ElseIf lstF.Count > 0 AndAlso lstF.First.rubro_id > 0 Then
                flagPersisteRubro = True
            End If
            ' One timestamp is taken for the whole batch, so every new photo saved in this call
            ' gets the same fecha_alta.
            Dim fechaAlta As Date = ClsMain.FechaHora

            For Each foto As foto In lstF
                ' fotoOriginal stays empty unless the batch is being logged. When it is filled
                ' from the database before the save, it holds the stored values, so the
                ' modification diff below compares the edited photo with what was saved before.
                Dim fotoOriginal As New foto
                Dim fila As Char = foto.EstadoFila
                ' Decided again for each photo, so a new one does not make later ones log as new.
                flagNueva = False
                Select Case fila
                    Case "N"c, "U"c
                        If foto.id = 0 Then
                            foto.fecha_alta = fechaAlta
                        End If
                        ' The bytes are set aside so that, in web-service mode, the row is written
                        ' with no image, and the same bytes are restored right after the insert.
                        ' SetWsFoto runs only after InsertUpdate, so the photo already has its id
                        ' when its bytes are sent.
                        Dim ArchivoAGuardar = foto.foto
                        If usaWSFotos Then
                            foto.foto = Nothing
                        End If
                        If flagPersiste Then
                            fotoOriginal.FillByfoto(foto.id, ClsVariablesSesion.Instancia.getConn)
                            Dim detalleLog = fotoOriginal.vCaracteristicasLog
                            If foto.id = 0 Then
                                flagNueva = True
                            End If
                        ElseIf flagPersisteRubro Then
                            fotoOriginal.FillByfoto(foto.id, ClsVariablesSesion.Instancia.getConn)
                            Dim detalleLog = fotoOriginal.vCaracteristicasLog
                            If foto.id = 0 Then
                                flagNueva = True
                            End If
                        End If
                        foto.InsertUpdate(getConn, gettrn)
                        'Para dejarla con la foto normal y que se puedan utilizar en la logica general: pasar las fotos a la coleccion de productos/ordenes
                        foto.foto = ArchivoAGuardar
                        If usaWSFotos Then
                            ClsFoto.SetWsFoto(foto, Nothing)
                        End If
                        PersistirFotoCaracteristicas(foto)
                        If flagPersiste Then
                            If cat_log Is Nothing AndAlso cat_log.id = 0 Then Throw New Exception("Es necesario crear una categoria de log para CARGA DE IMAGEN MANUAL")

                            ' An update counts as new for the log when the photo had no id before
                            ' this save. Otherwise the text is chosen in this order: a photo
                            ' withdrawn with FotoDadaDeBaja, a FotoReactivada, and then a plain
                            ' modification diffed against fotoOriginal.
                            If foto.EstadoFila = "U" AndAlso Not flagNueva Then
                                If foto.vBaja AndAlso foto.FotoDadaDeBaja Then
                                    inicioLog = $"...BAJA DE IMAGEN... {Environment.NewLine}"
                                    ' For a withdrawal, an empty foto goes first and the photo
                                    ' second, the same argument order used for deletion, while new
                                    ' and reactivated photos put the photo first with Nothing.
                                    Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, New foto, foto, False, Environment.NewLine, False)
                                    detalle &= $"{inicioLog}{diffObj.logDetalle}{Environment.NewLine}"
                                ElseIf foto.FotoReactivada Then
                                    inicioLog = $"...IMAGEN REACTIVADA... {Environment.NewLine}"
                                    Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, foto, Nothing, False, Environment.NewLine, False)
                                    detalle &= $"{inicioLog}{diffObj.logDetalle}{Environment.NewLine}"
                                Else
                                    inicioLog = $"...MODIFICACIÓN DE IMAGEN... {Environment.NewLine}"
                                    Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, foto, fotoOriginal, False, Environment.NewLine, False)
                                    detalle &= $"{inicioLog}{diffObj.logDetalle}{Environment.NewLine}"
                                End If
                            Else
                                inicioLog = $"...NUEVA IMAGEN... {Environment.NewLine}"
                                Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, foto, Nothing, False, Environment.NewLine, False)
                                detalle &= $"{inicioLog}{diffObj.logDetalle}{Environment.NewLine}"
                            End If
                            ' The photo's id is collected so that the single log entry written
                            ' after the loop can carry every id it describes.
                            lstIdFotoLog.Add(foto.id)
                        ElseIf flagPersisteRubro Then
                            If cat_log Is Nothing AndAlso cat_log.id = 0 Then Throw New Exception("Es necesario crear una categoria de log para CARGA DE IMAGEN MANUAL")
                            ' Same decision as in the product branch, for batches whose first
                            ' photo belongs to a rubro.
                            If foto.EstadoFila = "U" AndAlso Not flagNueva Then
                                If foto.vBaja AndAlso foto.FotoDadaDeBaja Then
                                    inicioLog = $"...BAJA DE IMAGEN... {Environment.NewLine}"
                                    Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, New foto, foto, False, Environment.NewLine, False)
                                    detalle &= $"{inicioLog}{diffObj.logDetalle}{Environment.NewLine}"
                                ElseIf foto.FotoReactivada Then
                                    inicioLog = $"...IMAGEN REACTIVADA... {Environment.NewLine}"
                                    Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, foto, Nothing, False, Environment.NewLine, False)
                                    detalle &= $"{inicioLog}{diffObj.logDetalle}{Environment.NewLine}"
                                Else
                                    inicioLog = $"...MODIFICACIÓN DE IMAGEN... {Environment.NewLine}"
                                    Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, foto, fotoOriginal, False, Environment.NewLine, False)
                                    detalle &= $"{inicioLog}{diffObj.logDetalle}{Environment.NewLine}"
                                End If
                            Else
                                inicioLog = $"...NUEVA IMAGEN... {Environment.NewLine}"
                                Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, foto, Nothing, False, Environment.NewLine, False)
                                detalle &= $"{inicioLog}{diffObj.logDetalle}{Environment.NewLine}"
                            End If
                            lstIdFotoLog.Add(foto.id)
                        End If
                        ' The saved photo is added to its product and rubro in lstProducto and
                        ' lstRubro so that the listing shows it without reloading. The Is
                        ' comparison matches by object reference, so the same object is never
                        ' added twice to an owner's list.
                        Dim prod = lstProducto.Find(Function(x) x.id = foto.producto_id)
                        If Not prod Is Nothing AndAlso Not prod.lst_Foto.Exists(Function(x) x Is foto) Then
                            prod.lst_Foto.Add(foto)
                        End If
                        Dim ru = lstRubro.Find(Function(x) x.id = foto.rubro_id)
                        If Not ru Is Nothing AndAlso Not ru.lstFoto.Exists(Function(x) x Is foto) Then
                            ru.lstFoto.Add(foto)
                        End If
                    ' A deletion is logged before the row is removed, while the photo still
                    ' carries its data. Its characteristic rows are deleted next and the photo row
                    ' last, so no characteristic is left pointing at a missing photo. In
                    ' web-service mode the stored bytes are removed as well.
                    Case "D"c
                        If flagPersiste Then
                            If cat_log Is Nothing AndAlso cat_log.id = 0 Then Throw New Exception("Es necesario crear una categoria de log para CARGA DE IMAGEN MANUAL")
                            inicioLog = $"...ELIMINACIÓN DE IMAGEN... {Environment.NewLine}"
                            Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, New foto, foto, False, Environment.NewLine, False)
                            detalle &= $"{inicioLog}{diffObj.logDetalle}{Environment.NewLine}"
                            lstIdFotoLog.Add(foto.id)
                        ElseIf flagPersisteRubro Then
                            If cat_log Is Nothing AndAlso cat_log.id = 0 Then Throw New Exception("Es necesario crear una categoria de log para CARGA DE IMAGEN MANUAL")
                            inicioLog = $"...ELIMINACIÓN DE IMAGEN... {Environment.NewLine}"
                            Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, New foto, foto, False, Environment.NewLine, False)
                            detalle &= $"{inicioLog}{diffObj.logDetalle}{Environment.NewLine}"
                            lstIdFotoLog.Add(foto.id)
                        End If
                        For Each fotoCar In foto.lstFotoCaracteristica
                            fotoCar.EstadoFila = "D"c
                        Next
                        PersistirFotoCaracteristicas(foto)
                        If usaWSFotos Then
                            ClsFoto.EliminarWsFoto(foto)
                        End If
                        foto.Delete(getConn, gettrn)
                        'También se eliminan de la colección de productos y de rubros
                        Dim pro = lstProducto.Find(Function(x) x.id = foto.producto_id)
                        If Not pro Is Nothing Then
                            pro.lst_Foto.Remove(foto)
                        End If
                        Dim ru = lstRubro.Find(Function(x) x.id = foto.rubro_id)
                        If Not ru Is Nothing Then
                            ru.lstFoto.Remove(foto)
                        End If
                End Select
            Next
            'Actualizar el log para la operacion en conjunto
            If flagPersiste Then
                If Not String.IsNullOrWhiteSpace(detalle) Then
                    Dim logg As New log("CARGA DE IMAGEN MANUAL", "foto", $"{detalle}")
                    logg.setAdicional("id", lstIdFotoLog.ToArray)
                    logg.Insert(getConn, gettrn)
                End If
            ElseIf flagPersisteRubro Then
                If Not String.IsNullOrWhiteSpace(detalle) Then
                    Dim logg As New log("CARGA DE IMAGEN MANUAL", "foto", $"{detalle}")
                    logg.setAdicional("id", lstIdFotoLog.ToArray)
                    logg.Insert(getConn, gettrn)
                End If
            End If
            ' The bar moves one step per call, not per photo.
            AvanzarBarraProgreso()
            If flagInterno Then
                gettrn.Commit()
            End If
            flag = True
        Catch ex As Exception
            If flagInterno Then
                gettrn.Rollback()
                MessageBox.Show(My.Resources.Resources.ERROR_GUARDAR, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                ' Only the message text reaches the caller, wrapped in a new exception. The
                ' caller's transaction is left for the caller to roll back.
                Throw New Exception(ex.Message)
            End If
            CerrarBarraProgreso()
        End Try
        ' The success message is shown only when this method owned the transaction. Inside a
        ' caller's transaction the caller reports the outcome.
        If flag Then
            CerrarBarraProgreso()
            If flagInterno Then
                MessageBox.Show(My.Resources.Resources.EXITO_GUARDAR, "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Builds an unsaved foto in state "N" from either a loaded image or an open file stream. It
    ''' stores the file name and the dated folder from PathAUtilizar as additional values. For an
    ''' image, foto, fotoReal and vArchivoAGuardar all point to the same byte array. For any other
    ''' file, foto holds the bytes of the extension's icon and vArchivoAGuardar holds the file's own
    ''' contents. With both arguments Nothing, only the state, name and path are set.
    ''' </summary>
    Public Function CargarRegistroFoto(ByVal fileName As String, ByRef img As Image, ByRef arch As FileStream) As foto
        Dim f As New foto
        With f
            .EstadoFila = "N"c
            .setAdicional("NOMBRE", FuncUtiles.GetFileNameFromPath(fileName))
            .setAdicional("PATH", PathAUtilizar)
            If Not img Is Nothing Then
                ' The hash is the hash code of the image's physical size, so images with equal
                ' dimensions, say two 800 by 600 photos, get the same value. Duplicate detection
                ' first groups candidates by this value.
                .hash = CStr(img.PhysicalDimension.GetHashCode())
                .alto = img.Height
                .ancho = img.Width
                .foto = FuncUtiles.Image2Bytes(img)
                .fotoReal = .foto
                .vArchivoAGuardar = .foto
                .fecha_alta = ClsVariablesSesion.Instancia.FechaHora
            ElseIf Not arch Is Nothing Then
                .foto = FuncUtiles.Image2Bytes(foto.vIconoArchivo(fileName))
                ' The buffer is sized from the stream length and filled by a single Read call.
                ' Only new images get fecha_alta here; file records get theirs when they are
                ' saved.
                .vArchivoAGuardar = New Byte(CInt(arch.Length) - 1) {}
                arch.Read(.vArchivoAGuardar, 0, arch.Length)
            End If
        End With
        Return f
    End Function

    Private _usaWSFotos As Boolean = False
    ''' <summary>
    ''' Set only in the constructor. Every save, delete and load path branches on this flag to
    ''' decide where the bytes live.
    ''' </summary>
    Public ReadOnly Property usaWSFotos As Boolean
        Get
            Return _usaWSFotos
        End Get
    End Property

    Private _PermiteImagen As Boolean
    ''' <summary>
    ''' Together with PermiteArchivo, decides which extensions the file dialog offers and which
    ''' files CargarArchivoEnFoto accepts. Both start False until a caller sets them.
    ''' </summary>
    Public Property PermiteImagen As Boolean
        Get
            Return _PermiteImagen
        End Get
        Set(value As Boolean)
            _PermiteImagen = value
        End Set
    End Property

    Private _PermiteArchivo As Boolean
    Public Property PermiteArchivo As Boolean
        Get
            Return _PermiteArchivo
        End Get
        Set(value As Boolean)
            _PermiteArchivo = value
        End Set
    End Property

    Private _Producto As producto
    ''' <summary>
    ''' Like the other lazy properties in this class, the getter creates an empty object on first
    ''' read, so reading it never returns Nothing.
    ''' </summary>
    Public Property Producto() As producto
        Get
            If _Producto Is Nothing Then
                _Producto = New producto
            End If
            Return _Producto
        End Get
        Set(ByVal value As producto)
            _Producto = value
        End Set
    End Property

    Private _Rubro As rubro
    Public Property Rubro() As rubro
        Get
            If _Rubro Is Nothing Then
                _Rubro = New rubro
            End If
            Return _Rubro
        End Get
        Set(ByVal value As rubro)
            _Rubro = value
        End Set
    End Property

    Private _Foto As foto
    Public Property Foto() As foto
        Get
            If _Foto Is Nothing Then
                _Foto = New foto
            End If
            Return _Foto
        End Get
        Set(ByVal value As foto)
            _Foto = value
        End Set
    End Property

    Private _Proveedor As proveedor
    Public Property Proveedor() As proveedor
        Get
            If _Proveedor Is Nothing Then
                _Proveedor = New proveedor
            End If
            Return _Proveedor
        End Get
        Set(ByVal value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private _Tramite As tramite
    ''' <summary>
    ''' CargarArchivoEnFoto links new records to this tramite whenever its id is above zero. Because
    ''' the getter never returns Nothing, only the id decides.
    ''' </summary>
    Public Property Tramite() As tramite
        Get
            If _Tramite Is Nothing Then
                _Tramite = New tramite
            End If
            Return _Tramite
        End Get
        Set(ByVal value As tramite)
            _Tramite = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the import options form modally and on top, with only the requested sections visible.
    ''' Returns the form itself when the user confirms, so callers read the chosen options from it,
    ''' and returns Nothing on any other result, which every caller treats as a cancel.
    ''' </summary>
    Public Overridable Function SolicitarOpcionesImagenes(ByVal mostrarCodigo As Boolean, ByVal mostrarObservacion As Boolean, ByVal mostrarCaracteristicas As Boolean,
                                              Optional prefijoTipoCar As String = "IMAGEN.", Optional lstCar As List(Of caracteristica) = Nothing, Optional mostrarConciliado As Boolean = False, Optional esModificacion As Boolean = False) As FrmImagenesOpciones
        Dim frmOpc As New FrmImagenesOpciones
        frmOpc.StartPosition = FormStartPosition.CenterScreen
        frmOpc.TopMost = True
        frmOpc.IndicarSecciones(mostrarCodigo, mostrarObservacion, mostrarCaracteristicas, prefijoTipoCar, lstCar, mostrarConciliado)
        ' Foto is a lazy property and is never Nothing here. When modifying, the checkbox
        ' therefore starts from the class-level Foto's conciliado, which is an empty photo's value
        ' unless a caller has set Foto first.
        If esModificacion AndAlso Not Foto Is Nothing Then
            frmOpc.chkConciliado.Checked = Foto.conciliado
        End If
        If frmOpc.ShowDialog() = DialogResult.OK Then
            Return frmOpc
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Opens the dynamic characteristics form with an empty starting selection and returns whatever
    ''' the form reports as selected once it closes, however it was closed.
    ''' </summary>
    Public Function SolicitarCaracteristicasImagenes() As List(Of caracteristica)
        Dim lstCar As New List(Of caracteristica)
        Dim frmCar As New FrmCaracteristicasDinam("IMAGEN.", lstCar, ClsVariablesSesion.Instancia) With {.Height = 300}
        frmCar.ShowDialog()
        lstCar = frmCar.getCaracteristicasSeleccionadas
        Return lstCar
    End Function

#End Region

#Region "Producto"

    ''' <summary>
    ''' Lets the user pick several files, builds a foto for each (linked to the owner passed in),
    ''' drops the ones the user rejects as duplicates, and optionally saves them all in one
    ''' transaction. Returns the built list, or Nothing when either dialog is cancelled. The
    ''' ImportarImagenes wrappers below call it with one owner each.
    ''' </summary>
    Public Function SolicitarImagenes(ByVal guardar As Boolean, Optional prod As producto = Nothing, Optional ent As entidad = Nothing, Optional ord As orden = Nothing, Optional tra As tramite = Nothing,
                                      Optional ByVal prefijoTipoCar As String = "IMAGEN.", Optional ByVal pedirCaracteristicas As Boolean = True, Optional salut As salutacion = Nothing, Optional conciliado As Boolean = False, Optional rubro As rubro = Nothing) As List(Of foto)
        Dim frmF As New OpenFileDialog
        frmF.Title = "Selecccionar archivos"
        ' The filter lists every allowed extension with a wildcard. For example, extensions ".jpg"
        ' and ".png" give "Archivos soportados|*.jpg;*.png".
        frmF.Filter = "Archivos soportados|" & String.Join(";", foto.vExtensiones(PermiteImagen, PermiteArchivo).Select(Function(x) "*" & x))
        frmF.FileName = ""
        frmF.Multiselect = True

        If frmF.ShowDialog() = DialogResult.OK Then
            strErr = ""
            Dim lstCar As List(Of caracteristica) = New List(Of caracteristica)
            Dim frmOpcImg As New FrmImagenesOpciones

            ' The options dialog is skipped when no characteristic has the requested prefix. In
            ' that case frmOpcImg stays the new form that was never shown, and its default values
            ' for own code, observation, supplier and conciliado apply to every file.
            If Not ClsEnumerados.Instancia.lstCaracteristica.Exists(Function(x) x.vPrefijoOTipo.Trim.ToUpper = prefijoTipoCar.Trim.ToUpper) Then
                pedirCaracteristicas = False
            End If

            If pedirCaracteristicas Then
                frmOpcImg.StartPosition = FormStartPosition.CenterScreen
                frmOpcImg = SolicitarOpcionesImagenes(False, False, True, prefijoTipoCar, Nothing, conciliado)
                If frmOpcImg Is Nothing Then Return Nothing
                lstCar = frmOpcImg.getLstCaracteristicas
            End If

            AbrirBarraProgreso(frmF.FileNames.Count)
            Dim lstArchivos As List(Of String) = frmF.FileNames.ToList
            Dim lstF As New List(Of foto)
            If lstArchivos.Count() = 0 Then
                Throw New Exception("No se encontraron archivos en la ubicación indicada.")
            End If
            For Each arch In lstArchivos
                Dim fot As New foto
                ' The files are built with guardar False, so nothing reaches the database in this
                ' loop. A file that fails validation or matching returns Nothing, is left out, and
                ' leaves its reason in strErr.
                fot = CargarArchivoEnFoto(arch, False, prod, lstCar, frmOpcImg.UsarCodigoPropio, frmOpcImg.GuardarObservacion, frmOpcImg.ProveedorSeleccionado, ent, ord, salut, False, rubro)
                If Not fot Is Nothing Then
                    lstF.Add(fot)
                    fot.conciliado = frmOpcImg.Conciliado
                End If
                AvanzarBarraProgreso()
            Next
            ' Runs before any saving, so photos the user rejects here are never inserted and are
            ' also removed from their owner's list.
            lstF = ExcluirFotosRepetidas(lstF)

            Dim flagNueva As Boolean = False
            Dim flagNuevoRubro As Boolean = False
            If guardar Then
                AbrirBarraProgreso(lstF.Count)
                IniciarTrn()
                ' The photos already uploaded, which a rollback does not remove from the web service.
                Dim lstGuardadas As New List(Of foto)
                Try
                    Dim cat_log As log_categoria = log.GetCategoria("CARGA DE IMAGEN MANUAL", "Código_Descripción|Nombre_Archivo|Observacion|Caracteristicas", "vDescripcionProducto|vAdicNombreArchivo|observacion|vCaracteristicasLog")
                    Dim detalle As String = ""
                    Dim lstIdFotoLog As New List(Of String)
                    ' As in PersistirFotos, the first photo decides whether the batch is logged as
                    ' product or rubro photos. flagNueva keeps its value after the save and later
                    ' gates the web-sales upload.
                    If lstF.Count > 0 AndAlso lstF.First.producto_id > 0 Then
                        flagNueva = True
                    ElseIf lstF.Count > 0 AndAlso lstF.First.rubro_id > 0 Then
                        flagNuevoRubro = True
                    End If
                    For Each foto As foto In lstF
                        foto.fecha_alta = ClsMain.FechaHora
                        Dim ArchivoAGuardar = foto.foto
                        If usaWSFotos Then
                            foto.foto = Nothing
                        End If
                        ' Insert is used rather than InsertUpdate because every photo here is new.
                        ' In web-service mode the row gets no bytes, and the bytes are sent only
                        ' after the insert gives the photo an id.
                        foto.Insert(getConn, gettrn)
                        foto.foto = ArchivoAGuardar
                        If usaWSFotos Then
                            ClsFoto.SetWsFoto(foto, Nothing)
                            lstGuardadas.Add(foto)
                        End If
                        PersistirFotoCaracteristicas(foto)
                        If flagNueva Then
                            If cat_log Is Nothing AndAlso cat_log.id = 0 Then Throw New Exception("Es necesario crear una categoria de log para CARGA DE IMAGEN MANUAL")
                            Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, foto, Nothing, False, Environment.NewLine, False)
                            detalle &= $"{diffObj.logDetalle}{Environment.NewLine}"
                            lstIdFotoLog.Add(foto.id)
                        ElseIf flagNuevoRubro Then
                            If cat_log Is Nothing AndAlso cat_log.id = 0 Then Throw New Exception("Es necesario crear una categoria de log para CARGA DE IMAGEN MANUAL")
                            Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, foto, Nothing, False, Environment.NewLine, False)
                            detalle &= $"{diffObj.logDetalle}{Environment.NewLine}"
                            lstIdFotoLog.Add(foto.id)
                        End If
                        AvanzarBarraProgreso()
                    Next
                    'Actualizar el log para la operacion en conjunto
                    If flagNueva Then
                        ' All detail lines share one "NUEVA IMAGEN" header in a single log row.
                        Dim logg As New log("CARGA DE IMAGEN MANUAL", "foto", $"...NUEVA IMAGEN... {Environment.NewLine}{detalle}")
                        logg.setAdicional("id", lstIdFotoLog.ToArray)
                        logg.Insert(getConn, gettrn)
                    ElseIf flagNuevoRubro Then
                        Dim logg As New log("CARGA DE IMAGEN MANUAL", "foto", $"...NUEVA IMAGEN... {Environment.NewLine}{detalle}")
                        logg.setAdicional("id", lstIdFotoLog.ToArray)
                        logg.Insert(getConn, gettrn)
                    End If
                    gettrn.Commit()
                Catch ex As Exception
                    ' Rolling back removes the database rows, and the loop then removes each
                    ' upload recorded in lstGuardadas, so the database and the web service agree
                    ' again.
                    gettrn.Rollback()
                    For Each fotoGuardada In lstGuardadas
                        ClsFoto.EliminarWsFoto(fotoGuardada)
                    Next
                    CerrarBarraProgreso()
                    MessageBox.Show(My.Resources.Resources.ERROR_GUARDAR & vbNewLine & vbNewLine & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
            CerrarBarraProgreso()
            ' Per-file problems gathered in strErr while building the photos are offered for
            ' saving, whether or not the save itself succeeded.
            If Not String.IsNullOrWhiteSpace(strErr) Then
                GuardarError(strErr, "")
            End If
            If usaWSFotos Then
                If guardar Then
                    'Levantar todas las imagenes para mostrarlas
                    ClsFoto.GetWsFotos(lstF, True)
                End If
            End If
            ' The web-sales upload runs only for product batches, and only when its parameter is
            ' exactly "1". Each distinct producto_id in the list contributes the Producto of its
            ' first photo, so three photos of two products send two products.
            If flagNueva AndAlso "1" = parametro.GetValor("VENTA WEB DELIMART", "0", "1=Indicar que la empresa utiliza venta web con la API de Delimart. 0=No utiliza venta web de Delimart.", ClsEnumerados.Acceso.Administrador, "VENTA") Then
                Dim strPros As String = ""
                Dim pros As New List(Of producto)
                For Each prodVenta In (From f In lstF Group By f.producto_id Into Group Select Group.First.Producto).ToList()
                    pros.Add(prodVenta)
                Next
                ' This check reads the class-level Producto property, not the products grouped
                ' above. Any problems the send reports in strPros are shown without undoing the
                ' saved photos.
                If Producto.vPrecioVta <> 0 Then
                    api_delimart.SendProducts(pros, strPros)
                    If Not String.IsNullOrWhiteSpace(strPros) Then
                        MessageBox.Show("Los cambios se guardaron en el sistema, pero algunos no se pudieron subir al sistema de Venta Web. Por favor, fuerce la actualización nuevamente." & vbNewLine & strPros)
                    End If
                End If
            End If
            Return lstF
        Else
            frmF = Nothing
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Imports every image in a chosen folder. Each file name must start with a product code, since
    ''' no owner is passed and CargarArchivoEnFoto falls back to matching the name. Matched photos
    ''' are saved in one transaction and logged as one entry. Returns the imported list, or Nothing
    ''' when the folder or options dialog is cancelled.
    ''' </summary>
    Public Function ImportarMasivamente() As List(Of foto)
        Dim flagNueva As Boolean = False
        Dim fd As New FolderBrowserDialog
        fd.Description = "Seleccione la carpeta con las imágenes a importar"
        If fd.ShowDialog = DialogResult.OK Then
            Dim lstCar As List(Of caracteristica) = New List(Of caracteristica)
            Dim frmOpcImg As New FrmImagenesOpciones
            frmOpcImg = SolicitarOpcionesImagenes(True, True, True, "IMAGEN.", Nothing, True, False)
            If frmOpcImg Is Nothing Then Return Nothing
            lstCar = frmOpcImg.getLstCaracteristicas
            Dim lst As New List(Of foto)
            Dim dirname As String = fd.SelectedPath
            Me.strErr = ""
            ' Only files directly in the folder with one of these image extensions are taken,
            ' compared in lower case. The list is typed Object, so Count and the loop below are
            ' resolved at run time.
            Dim lstArch As Object = (My.Computer.FileSystem.GetFiles(dirname).Where(Function(a) {".jpg", ".jpeg", ".png", ".gif", ".tif", ".bmp", ".ico"}.Contains(FuncUtiles.GetExtensionFromPath(a).ToLower))).ToList()
            AbrirBarraProgreso(lstArch.Count)
            If lstArch.Count = 0 Then
                Throw New Exception("No se encontraron imágenes en la ubicación indicada.")
            End If
            For Each arch In lstArch
                Dim fot As New foto
                fot = CargarArchivoEnFoto(arch, False, Nothing, lstCar, frmOpcImg.UsarCodigoPropio, frmOpcImg.GuardarObservacion, frmOpcImg.ProveedorSeleccionado, Nothing, Nothing, Nothing, False, Nothing)
                If Not fot Is Nothing Then lst.Add(fot)
                AvanzarBarraProgreso()
            Next
            lst = ExcluirFotosRepetidas(lst)
            CerrarBarraProgreso()
            AbrirBarraProgreso(lst.Count)
            Dim flag As Boolean = False
            IniciarTrn()
            Dim lstGuardadas As New List(Of foto)
            Try
                Dim cat_log As log_categoria = log.GetCategoria("CARGA DE IMAGEN MASIVA", "Código_Descripción|Nombre_Archivo|Observacion|Caracteristicas", "vDescripcionProducto|vAdicNombreArchivo|observacion|vCaracteristicasLog")
                Dim detalle As String = ""
                Dim lstIdFotoLog As New List(Of String)
                ' Only the first photo decides whether the batch is logged. Because every photo
                ' here is matched by product code, that is normally the product case.
                If lst.Count > 0 AndAlso lst.First.producto_id > 0 Then
                    flagNueva = True
                End If
                For Each foto As foto In lst
                    foto.fecha_alta = ClsMain.FechaHora
                    Dim ArchivoAGuardar = foto.foto
                    If usaWSFotos Then
                        foto.foto = Nothing
                    End If
                    foto.Insert(getConn, gettrn)
                    foto.foto = ArchivoAGuardar
                    If usaWSFotos Then
                        ClsFoto.SetWsFoto(foto, Nothing)
                    End If
                    ' Unlike SolicitarImagenes, every inserted photo is recorded here. On failure
                    ' its web-service copy is removed only when that mode is on.
                    lstGuardadas.Add(foto)
                    PersistirFotoCaracteristicas(foto)
                    If flagNueva Then
                        If cat_log Is Nothing AndAlso cat_log.id = 0 Then Throw New Exception("Es necesario crear una categoria de log para CARGA DE IMAGEN MASIVA")
                        Dim diffObj As New ClsDiffObject(cat_log.vLstPropiedadesLog, cat_log.vLstTitulosPropLog, foto, Nothing, False, Environment.NewLine, False)
                        detalle &= $"{diffObj.logDetalle}{Environment.NewLine}"
                        lstIdFotoLog.Add(foto.id)
                    End If
                    AvanzarBarraProgreso()
                Next
                'Actualizar el log para la operacion en conjunto
                If flagNueva Then
                    Dim logg As New log("CARGA DE IMAGEN MASIVA", "foto", $"{detalle}")
                    logg.setAdicional("id", lstIdFotoLog.ToArray)
                    logg.Insert(getConn, gettrn)
                End If
                gettrn.Commit()
                flag = True
            Catch ex As Exception
                gettrn.Rollback()
                CerrarBarraProgreso()

                AbrirBarraProgreso(lstGuardadas.Count)
                For Each fotoGuardada In lstGuardadas
                    If usaWSFotos Then
                        ClsFoto.EliminarWsFoto(fotoGuardada)
                    End If
                    AvanzarBarraProgreso()
                Next
                CerrarBarraProgreso()

                MessageBox.Show(My.Resources.Resources.ERROR_GUARDAR & vbNewLine & vbNewLine & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            CerrarBarraProgreso()
            If Not String.IsNullOrWhiteSpace(Me.strErr) Then
                Dim inicio As String = ""
                ' The leading sentence is added only when the commit succeeded, so the message
                ' separates an import with a few skipped files from an import that failed.
                If flag Then inicio = "Se han importado las imágenes."
                GuardarError(Me.strErr, inicio)
            End If
            If Me.usaWSFotos Then
                ClsFoto.GetWsFotos(lst, True)
            End If
            ' Unlike SolicitarImagenes, this upload is not gated on the log flag or on a sale
            ' price. It sends the first photo's product for each distinct producto_id whenever the
            ' parameter is "1".
            If "1" = parametro.GetValor("VENTA WEB DELIMART", "0", "1=Indicar que la empresa utiliza venta web con la API de Delimart. 0=No utiliza venta web de Delimart.", ClsEnumerados.Acceso.Administrador, "VENTA") Then
                Dim strPros As String = ""
                Dim pros As New List(Of producto)
                For Each prodVenta In (From f In lst Group By f.producto_id Into Group Select Group.First.Producto).ToList()
                    pros.Add(prodVenta)
                Next
                api_delimart.SendProducts(pros, strPros)
                If Not String.IsNullOrWhiteSpace(strPros) Then
                    MessageBox.Show("Los cambios se guardaron en el sistema, pero no se pudieron subir al sistema de Venta Web. Por favor, fuerce la actualización nuevamente." & vbNewLine & strPros)
                End If
            End If
            Return lst
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Las carpetas con imagenes se cargan en la tabla DOCUMENTO CLIENTE y el nombre del archivo imagen debe ser el NUMERO DE DOCUMENTO DEL CLIENTE
    ''' </summary>
    ''' <returns></returns>
    Public Function importarMasivamenteDocumentacionCliente() As List(Of foto)
        ' Unlike the image imports, each record is inserted as soon as it is built inside the
        ' loop, because CargarArchivoEnFoto is called with guardar True. One transaction covers
        ' the whole folder, and no duplicate check is made.
        Dim fd As New FolderBrowserDialog
        fd.Description = "Seleccione la carpeta con los documentos a importar"
        If fd.ShowDialog = DialogResult.OK Then
            Dim lstCar As List(Of caracteristica) = New List(Of caracteristica)
            Dim prefijoTipoCar As String = "DOCUMENTO CLIENTE"
            Dim lst As New List(Of foto)
            Dim frmOpcImg As New FrmImagenesOpciones
            frmOpcImg = SolicitarOpcionesImagenes(False, False, True, prefijoTipoCar, Nothing, True, False)
            If frmOpcImg Is Nothing Then Return Nothing
            lstCar = frmOpcImg.getLstCaracteristicas
            Dim dirname As String = fd.SelectedPath
            Me.strErr = ""
            ' Accepts office documents and PDFs besides images. The allow flags are then set to
            ' True inside the loop so that CargarArchivoEnFoto's own extension check agrees with
            ' this list, and they stay True on the instance after the import.
            Dim lstArch As Object = (My.Computer.FileSystem.GetFiles(dirname).Where(Function(a) {".pdf", ".doc", ".docx", ".xls", ".xlsx", ".ppt", ".pptx", ".jpg", ".jpeg", ".png", ".gif", ".tif", ".bmp", ".ico"}.Contains(FuncUtiles.GetExtensionFromPath(a).ToLower))).ToList()
            AbrirBarraProgreso(lstArch.Count)
            If lstArch.Count() = 0 Then
                Throw New Exception("No se encontraron archivos en la ubicación indicada.")
            End If
            Dim flag As Boolean = False
            IniciarTrn()
            Try
                For Each arch In lstArch
                    Dim fot As New foto
                    Me.PermiteArchivo = True
                    Me.PermiteImagen = True
                    ' The last argument sends each file through CargarEntidadEnFoto, which takes
                    ' the document number from the name. Files whose number matches no single
                    ' client return Nothing and add a reason to strErr.
                    fot = CargarArchivoEnFoto(arch, True, Nothing, lstCar, frmOpcImg.UsarCodigoPropio, True, Nothing, Nothing, Nothing, Nothing, True)
                    If Not fot Is Nothing Then lst.Add(fot)
                    AvanzarBarraProgreso()
                Next
                gettrn.Commit()
                flag = True
            Catch ex As Exception
                gettrn.Rollback()
                CerrarBarraProgreso()

                ' After the rollback, only the web-service copies of files that were built before
                ' the failure need removing. Those are exactly the ones already in lst.
                AbrirBarraProgreso(lst.Count)
                For Each foto As foto In lst
                    If usaWSFotos Then
                        ClsFoto.EliminarWsFoto(foto)
                    End If
                    AvanzarBarraProgreso()
                Next
                CerrarBarraProgreso()

                MessageBox.Show(My.Resources.Resources.ERROR_GUARDAR & vbNewLine & vbNewLine & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            CerrarBarraProgreso()
            If Not String.IsNullOrWhiteSpace(Me.strErr) Then
                Dim inicio As String = ""
                If flag Then inicio = "Se han importado los archivos."
                GuardarError(Me.strErr, inicio)
            End If
            If Me.usaWSFotos Then
                ClsFoto.GetWsFotos(lst, True)
            End If
            Return lst
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' For each path, loads the image only to take the size-based hash and releases it at once. It
    ''' then asks about every file whose hash matches stored photos. Any answer other than Yes,
    ''' including Cancel, puts the path on the returned skip list, and files with no match are never
    ''' asked about.
    ''' </summary>
    Private Function ArchivosRepetidosAOmitir(ByVal lstArch As List(Of String)) As List(Of String)
        Dim lstArchOmitir As New List(Of String)
        For Each arch In lstArch
            Dim img = Image.FromFile(arch)
            Dim hash = img.PhysicalDimension.GetHashCode()
            img.Dispose()
            Dim lstF = foto.FillListByHash(getConn, CStr(hash))
            If lstF.Count > 0 Then
                Dim inicio As String = $"Se han encontrado {lstF.Count} imágenes similares"
                Dim detalle As String = "Imagen a importar: " & FuncUtiles.GetFileNameFromPath(arch) & vbNewLine & "Imágenes existentes: "
                If lstF.Count = 1 Then
                    inicio = "Se ha encontrado una imagen similar"
                    detalle = "Imagen a importar: " & FuncUtiles.GetFileNameFromPath(arch) & vbNewLine & "Imagen existente: "
                End If
                detalle &= String.Join(", ", lstF.Select(Function(x) $"{x.getAdicional("NOMBRE")} ({x.Producto.cod_bar})"))
                inicio &= " a la que está intentando importar. ¿Desea importar la imagen de todos modos?"

                ' The progress form loses its top-most flag while the question is open, so it
                ' cannot hide the confirmation dialog, and gets it back afterwards.
                Me.BarraProgresoAlFondo()
                Dim frmC As New FrmConfirmar(inicio, detalle, MessageBoxButtons.YesNoCancel, MessageBoxDefaultButton.Button1, False, False)
                If frmC.ShowDialog <> DialogResult.Yes Then
                    lstArchOmitir.Add(arch)
                End If
                Me.BarraProgresoAlFrente()
            End If
        Next
        Return lstArchOmitir
    End Function

    ''' <summary>
    ''' Keeps the photos the user still wants when similar ones already exist. Candidates come from
    ''' the size hash and are then narrowed by CoincideObjeto, so only records that also match on
    ''' the compared data are reported. A rejected photo is also removed from its owner's in-memory
    ''' list, checking entity, product, order, rubro and tramite in that order, and only the first
    ''' id above zero is used.
    ''' </summary>
    Private Function ExcluirFotosRepetidas(ByVal lstFotos As List(Of foto)) As List(Of foto)
        Dim lstFSinRep As New List(Of foto)
        For Each f In lstFotos
            ' The hash is taken from foto. For non-image files that holds the icon bytes, so all
            ' such files of one type share the same size hash, and CoincideObjeto alone decides
            ' whether they match.
            Dim img = FuncUtiles.GetImageFromBytes(f.foto)
            Dim hash = img.PhysicalDimension.GetHashCode()
            Dim lstF = foto.FillListByHash(getConn, CStr(hash))
            lstF = lstF.FindAll(Function(x) x.CoincideObjeto(f))
            If lstF.Count > 0 Then
                ' Singular and plural forms of the message are built separately. The owner text
                ' names the product's bar code when a product is set, otherwise the rubro
                ' description, otherwise nothing.
                Dim inicio As Object = $"Se han encontrado {lstF.Count} imágenes similares a la que está intentando importar" & IIf(f.producto_id > 0, " para el producto " & f.Producto.cod_bar, IIf(f.rubro_id > 0, " para el rubro " & f.Rubro.descripcion, ""))
                Dim detalle As String = "Imagen a importar: " & FuncUtiles.GetFileNameFromPath(f.vAdicNombreArchivo) & vbNewLine & "Imágenes existentes: "
                If lstF.Count = 1 Then
                    inicio = "Se ha encontrado una imagen similar a la que está intentando importar" & IIf(f.producto_id > 0, " para el producto " & f.Producto.cod_bar, IIf(f.rubro_id > 0, " para el rubro " & f.Rubro.descripcion, ""))
                    detalle = "Imagen a importar: " & FuncUtiles.GetFileNameFromPath(f.vAdicNombreArchivo) & vbNewLine & "Imagen existente: "
                End If
                detalle &= String.Join(", ", lstF.Select(Function(x) x.vAdicNombreArchivo))
                inicio &= ". ¿Desea importar la imagen de todos modos?"
                Me.BarraProgresoAlFondo()
                Dim frmC As New FrmConfirmar(inicio, detalle, MessageBoxButtons.YesNoCancel, MessageBoxDefaultButton.Button1, False, False)
                If frmC.ShowDialog = DialogResult.Yes Then
                    lstFSinRep.Add(f)
                Else 'Si ya se encuentra en la lista eliminarla
                    If f.entidad_id > 0 Then
                        f.Entidad.lstFoto.Remove(f)
                    ElseIf f.producto_id > 0 Then
                        f.Producto.lst_Foto.Remove(f)
                    ElseIf f.orden_id > 0 Then
                        f.Orden.lst_Foto.Remove(f)
                    ElseIf f.rubro_id > 0 Then
                        f.Rubro.lstFoto.Remove(f)
                    ElseIf f.tramite_id > 0 Then
                        f.Tramite.lstFoto.Remove(f)
                    End If
                End If
                Me.BarraProgresoAlFrente()
            Else
                lstFSinRep.Add(f)
            End If
        Next
        Return lstFSinRep
    End Function

    ''' <summary>
    ''' Tells the user some files were not imported and writes the error text to a .txt file at the
    ''' chosen path. The suggested name joins date and time parts with no zero padding, so month 1
    ''' and day 12 give the same "112" as month 11 and day 2.
    ''' </summary>
    Private Sub GuardarError(ByVal strErr As String, ByVal inicioMensaje As String)
        MessageBox.Show(inicioMensaje & $"{vbNewLine}{vbNewLine}Algunas imágenes o archivos no puedieron importarse. Indique la ubicación donde desea guardar el archivo con el detalle.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Dim sd As New SaveFileDialog
        Dim fechaAct = ClsMain.FechaHora
        Dim nombreSug As String = "ImagenesNoImportadas_" & fechaAct.Year & fechaAct.Month & fechaAct.Day & "_" & fechaAct.Hour & fechaAct.Minute & ".txt"
        With sd
            .Title = "Selecccione únicamente el directorio"
            .FileName = nombreSug
            'Si no puso nada requerirlo
            Do
                If .ShowDialog() = DialogResult.OK Then
                    nombreSug = .FileName
                End If
            Loop While String.IsNullOrWhiteSpace(nombreSug)
        End With
        ' Appends ".txt" when the chosen name ends in any other extension, so "errores.log"
        ' becomes "errores.log.txt".
        If Not FuncUtiles.GetExtensionFromPath(nombreSug) = ".txt" Then
            nombreSug &= ".txt"
        End If
        My.Computer.FileSystem.WriteAllText(nombreSug, strErr, False)
        ' Clears only the parameter, which shadows the class property, so the class-level strErr
        ' keeps its text until an import resets it.
        strErr = ""
    End Sub

    ''' <summary>
    ''' Opens the file import for one product with conciliado set. The return value does not depend
    ''' on what SolicitarImagenes did, and it is True even on cancel.
    ''' </summary>
    Public Function ImportarImagenesProducto(prod As producto, persistir As Boolean)
        SolicitarImagenes(persistir, prod, , , , , , , True)
        Return True
    End Function

    Public Function ImportarImagenesRubro(rubro As rubro, persistir As Boolean)
        SolicitarImagenes(persistir, , , , , , , , True, rubro)
        Return True
    End Function

    ''' <summary>
    ''' The characteristic prefix defaults to "DOCUMENTO CLIENTE", the same prefix the bulk
    ''' client-document import uses.
    ''' </summary>
    Public Function ImportarImagenesEntidad(ent As entidad, persistir As Boolean, Optional tipoCar As String = "DOCUMENTO CLIENTE", Optional conciliado As Boolean = False)
        SolicitarImagenes(persistir, , ent, , , tipoCar, , , conciliado)
        Return True
    End Function
    Public Function ImportarImagenesTramite(Tramite As tramite, persistir As Boolean, Optional tipoCar As String = "TRAMITE")
        SolicitarImagenes(persistir, , , , Tramite, tipoCar)
        Return True
    End Function
    ''' <summary>
    ''' Passes the order and an explicit characteristic prefix. The options dialog appears only if
    ''' some characteristic has that exact prefix.
    ''' </summary>
    Public Function ImportarImagenesOrden(ord As orden, persistir As Boolean)
        SolicitarImagenes(persistir, , , ord, , "")
        Return True
    End Function

    ''' <summary>
    ''' Folder stored with each new record as "/year/month/day" from FechaHoy, with no zero padding,
    ''' so month 3 and day 7 end in "/3/7".
    ''' </summary>
    Public Shared ReadOnly Property PathAUtilizar() As String
        Get
            Return "/" & FechaHoy.Year & "/" & FechaHoy.Month & "/" & FechaHoy.Day
        End Get
    End Property

    Private Property strErr As String
    ''' <summary>
    ''' Validates one path, reads it into a new foto, links it to a single owner, gives it the next
    ''' nro_orden for that owner, optionally inserts it, and attaches the chosen characteristics.
    ''' Returns Nothing, with a reason in strErr where the check gives one, when the extension is
    ''' not allowed, the image cannot be read, or no owner can be matched from the file name.
    ''' </summary>
    Private Function CargarArchivoEnFoto(ByVal fileName As String, ByVal guardar As Boolean, Optional prod As producto = Nothing, Optional lstCar As List(Of caracteristica) = Nothing, Optional usarCodPropio As Boolean = True,
                                         Optional guardarObservacion As Boolean = True, Optional Prov As proveedor = Nothing, Optional ent As entidad = Nothing, Optional ord As orden = Nothing, Optional salut As salutacion = Nothing, Optional ImportarMasivamenteDocumentacionEntidad As Boolean = False, Optional rubro As rubro = Nothing) As foto
        If Not foto.vExtensionValida(fileName, PermiteImagen, PermiteArchivo) Then
            Me.strErr &= "El archivo no tiene una extensión válida (" & foto.vExtensionesStr(PermiteImagen, PermiteArchivo) & "): " & FuncUtiles.GetFileNameFromPath(fileName) & vbNewLine
            Return Nothing
        End If
        If Prov Is Nothing Then
            Prov = New proveedor
        End If
        Dim img As Image
        Dim arch As FileStream
        ' Images are decoded so their size and hash can be taken. Any other allowed file is opened
        ' as a stream and copied byte for byte.
        If foto.vEsImagen(fileName) Then
            img = Image.FromFile(fileName)
            If img Is Nothing Then
                Me.strErr &= "No se pudo obtener la imagen del archivo: " & FuncUtiles.GetFileNameFromPath(fileName) & vbNewLine
                Return Nothing
            End If
        Else
            arch = File.Open(fileName, FileMode.Open)
        End If
        Dim f = CargarRegistroFoto(fileName, img, arch)
        ' The file has been read into f, so it is released here.
        If img IsNot Nothing Then img.Dispose()
        If arch IsNot Nothing Then arch.Close()
        With f
            ' The owner is chosen in a fixed order: the order passed in, then the entity, then a
            ' client matched from the name in the bulk document import, then the salutation, then
            ' the class-level Tramite with an id, then the record's own Producto, then the rubro,
            ' and finally a product passed in or matched from the file name.
            If Not ord Is Nothing Then
                .Orden = ord
                .orden_id = .Orden.id
                If .Orden.lst_Foto.Count > 0 Then
                    ' The new number is one more than the owner's current highest, not the count,
                    ' so existing numbers 1, 2 and 5 give 6, and an owner with no photos starts at
                    ' 1.
                    .nro_orden = ((From a In .Orden.lst_Foto Select a.nro_orden).Max()) + 1
                Else
                    .nro_orden = 1
                End If
            ElseIf Not ent Is Nothing Then
                .Entidad = ent
                .entidad_id = .Entidad.id
                If .Entidad.lstFoto.Count > 0 Then
                    .nro_orden = ((From a In .Entidad.lstFoto Select a.nro_orden).Max()) + 1
                Else
                    .nro_orden = 1
                End If
            ElseIf ImportarMasivamenteDocumentacionEntidad Then
                ' CargarEntidadEnFoto leaves entidad_id at 0 when the name matches no single
                ' client. This call then returns Nothing; the reason is already in strErr unless
                ' the code part of the name was blank.
                CargarEntidadEnFoto(f, fileName, usarCodPropio)
                If f.entidad_id = 0 Then Return Nothing
            Else
                If Not salut Is Nothing Then
                    .Salutacion = salut
                    .salutacion_id = .Salutacion.id
                    If .Salutacion.lstFoto.Count > 0 Then
                        .nro_orden = ((From a In .Salutacion.lstFoto Select a.nro_orden).Max()) + 1
                    Else
                        .nro_orden = 1
                    End If
                ElseIf Not Tramite Is Nothing AndAlso Tramite.id > 0 Then
                    .Tramite = Tramite
                    .tramite_id = .Tramite.id
                    If .Tramite.lstFoto.Count > 0 Then
                        .nro_orden = ((From a In .Tramite.lstFoto Select a.nro_orden).Max()) + 1
                    Else
                        .nro_orden = 1
                    End If
                ElseIf .Producto.id > 0 Then
                    If prod Is Nothing Then
                        CargarProductoObservacionEnFoto(f, fileName, usarCodPropio, guardarObservacion, Prov)
                        If f.producto_id = 0 Then Return Nothing
                    Else
                        .Producto = prod
                        .producto_id = prod.id
                    End If
                    If .Producto.lst_Foto.Count > 0 Then
                        .nro_orden = ((From a In .Producto.lst_Foto Select a.nro_orden).Max()) + 1
                    Else
                        .nro_orden = 1
                    End If
                ElseIf Not rubro Is Nothing Then
                    .Rubro = rubro
                    .rubro_id = rubro.id
                    If .Rubro.lstFoto.Count > 0 Then
                        .nro_orden = ((From a In .Rubro.lstFoto Select a.nro_orden).Max()) + 1
                    Else
                        .nro_orden = 1
                    End If
                Else
                    ' Without a product passed in, the product is matched from the code in the
                    ' file name. A zero id afterwards means the file is dropped, and a reason was
                    ' logged unless the code part of the name was blank.
                    If prod Is Nothing Then
                        CargarProductoObservacionEnFoto(f, fileName, usarCodPropio, guardarObservacion, Prov)
                        If f.producto_id = 0 Then Return Nothing
                    Else
                        .Producto = prod
                        .producto_id = prod.id
                    End If
                    If .Producto.lst_Foto.Count > 0 Then
                        .nro_orden = ((From a In .Producto.lst_Foto Select a.nro_orden).Max()) + 1
                    Else
                        .nro_orden = 1
                    End If
                End If
            End If
            ' Saving here follows the same sequence as the batch savers: the row is inserted
            ' without bytes in web-service mode, the bytes are restored, and the bytes are
            ' uploaded once the id exists.
            If guardar Then
                .fecha_alta = ClsMain.FechaHora
                Dim ArchivoAGuardar = .foto
                If usaWSFotos Then
                    .foto = Nothing
                End If
                .Insert(getConn, gettrn)
                .foto = ArchivoAGuardar
                If usaWSFotos Then
                    ClsFoto.SetWsFoto(f, Nothing)
                End If
            End If
            ' With guardar True each characteristic row is inserted right away against the new id.
            ' Otherwise the rows wait in lstFotoCaracteristica in state "N" for
            ' PersistirFotoCaracteristicas.
            If Not lstCar Is Nothing Then
                For Each car In lstCar
                    CargarCaracteristicaAFoto(f, car, guardar)
                Next
            End If
        End With
        ' The record is added to the owner objects passed in. In the file-name matching paths the
        ' helper methods have already added it to the matched owner's list.
        If Not ord Is Nothing Then
            ord.lst_Foto.Add(f)
        End If
        If Not ent Is Nothing Then
            ent.lstFoto.Add(f)
        End If
        If Not prod Is Nothing Then
            prod.lst_Foto.Add(f) ''Con esto ya queda guardado en el producto
        End If
        If Not rubro Is Nothing Then
            rubro.lstFoto.Add(f)
        End If
        Return f
    End Function

    ''' <summary>
    ''' Adds a characteristic to a photo, or refreshes the values of one it already has, matched by
    ''' caracteristica_id. Extra field values move from the characteristic to the photo's row. With
    ''' guardar True and a saved photo the row is written at once and the photo's list is set to
    ''' Nothing. Otherwise the row is only marked "N" or "U" for a later save.
    ''' </summary>
    Public Sub CargarCaracteristicaAFoto(ByRef f As foto, carIstica As caracteristica, ByVal guardar As Boolean)
        ' Works on a clone, so blanking the field values below never changes the characteristic
        ' object the caller passed in.
        Dim car = carIstica.Clone
        Dim fc = f.lstFotoCaracteristica.Find(Function(x) x.caracteristica_id = car.id)
        If fc Is Nothing Then
            fc = New foto_caracteristica
            With fc
                .EstadoFila = "N"c
                .Foto = f
                .foto_id = f.id
                .caracteristica_id = car.id
                ' Each extra field named c is read from the characteristic's additional value "v"
                ' plus the name and stored on the row under vNombreAdicCampo plus the name. For
                ' example, a field "Color" is read from "vColor". The source value is then
                ' blanked.
                For Each c In car.vLstCamposAdic
                    Dim cpoVal As String = car.getAdicional("v" & c)
                    fc.setAdicional(fc.vNombreAdicCampo & c, cpoVal)
                    car.setAdicional("v" & c, "")   'hago esto para borrar la info, para que quede sólo en la tabla foto_caracteristica
                Next
                ' A photo with id 0 cannot have rows written yet, so its characteristics are held
                ' in the list even when guardar is True.
                If guardar And f.id > 0 Then
                    .Insert(getConn, gettrn)
                    f.lstFotoCaracteristica = Nothing
                Else
                    f.lstFotoCaracteristica.Add(fc)
                End If
            End With
        Else
            For Each c In car.vLstCamposAdic
                Dim cpoVal As String = car.getAdicional("v" & c)
                fc.setAdicional(fc.vNombreAdicCampo & c, cpoVal)
                car.setAdicional("v" & c, "")   'hago esto para borrar la info, para que quede sólo en la tabla foto_caracteristica
            Next
            If guardar And f.id > 0 Then
                fc.Update(getConn, gettrn)
                f.lstFotoCaracteristica = Nothing
            Else
                fc.EstadoFila = "U"c
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the product whose code starts the file name and links the photo to it when exactly one
    ''' product matches. With guardarObservacion the text after the first separator becomes the
    ''' observation. With the "_" default, "ABC123_frente.jpg" gives code "ABC123" and observation
    ''' "frente", and "ABC123_.jpg" or "ABC123.jpg" give no observation. A blank code does nothing
    ''' and records no error.
    ''' </summary>
    Private Sub CargarProductoObservacionEnFoto(ByRef f As foto, ByVal fileName As String, ByVal usarCodPropio As Boolean, ByVal guardarObservacion As Boolean, Optional ByVal provCatalogo As proveedor = Nothing)
        Dim arch As String = FuncUtiles.GetFileNameWithoutExtFromPath(fileName)
        Dim archNombre As String = FuncUtiles.GetFileNameFromPath(fileName)
        ' SeparadorCodigoArchivo reads the parameter on every access, so a changed separator
        ' applies to the next file name without restarting.
        Dim pos = arch.IndexOf(SeparadorCodigoArchivo)
        Dim cod As String = ""
        Dim observacion As String = ""
        If provCatalogo Is Nothing Then
            provCatalogo = New proveedor
        End If
        If pos = -1 Then
            cod = arch
        Else
            cod = arch.Substring(0, pos)
            If guardarObservacion AndAlso arch.Length > pos + 1 Then
                observacion = arch.Substring(pos + 1)
            End If
        End If
        If Not String.IsNullOrWhiteSpace(cod) Then
            Dim lstProd As New List(Of producto)
            ' The own-code option searches the product's own code. Otherwise the code goes in the
            ' supplier-code position, restricted to the selected supplier's catalogue.
            If usarCodPropio Then
                lstProd = producto.FillListByFilter(getConn, "", cod, "", 0, "", Nothing, "", 0, 0, False, 0, True, False, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)
            Else
                lstProd = producto.FillListByFilter(getConn, "", "", cod, 0, "", Nothing, "", 0, 0, False, provCatalogo.id, True, True, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)
            End If
            ' Only a single match links the photo. Two or more matches, or none, append a line to
            ' strErr naming the code, the supplier when one is set, and the file.
            If lstProd.Count = 1 Then
                With f
                    .Producto = lstProd.First
                    .producto_id = .Producto.id
                    If guardarObservacion Then
                        .observacion = observacion
                    End If
                    .Producto.lst_Foto.Add(f)
                End With
            ElseIf lstProd.Count > 1 Then
                strErr &= $"Se encontraron {lstProd.Count} productos para el código ""{cod}"" {IIf(provCatalogo.id > 0, " (Prov. " & provCatalogo.razon_social & ")", "")} del archivo: {archNombre}{vbNewLine}"
            Else
                strErr &= "No se pudo identificar el producto código """ & cod & """ " & IIf(provCatalogo.id > 0, " (Prov. " & provCatalogo.razon_social & ")", "") & " del archivo: " & archNombre & vbNewLine
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same name parsing as CargarProductoObservacionEnFoto, but the code is looked up as a rubro
    ''' and a single match links the photo to it. Both code options run the same lookup, so the
    ''' supplier only appears in the error text.
    ''' </summary>
    Private Sub CargarRubroObservacionEnFoto(ByRef f As foto, ByVal fileName As String, ByVal usarCodPropio As Boolean, ByVal guardarObservacion As Boolean, Optional ByVal provCatalogo As proveedor = Nothing)
        Dim arch As String = FuncUtiles.GetFileNameWithoutExtFromPath(fileName)
        Dim archNombre As String = FuncUtiles.GetFileNameFromPath(fileName)
        Dim pos = arch.IndexOf(SeparadorCodigoArchivo)
        Dim cod As String = ""
        Dim observacion As String = ""
        If provCatalogo Is Nothing Then
            provCatalogo = New proveedor
        End If
        If pos = -1 Then
            cod = arch
        Else
            cod = arch.Substring(0, pos)
            If guardarObservacion AndAlso arch.Length > pos + 1 Then
                observacion = arch.Substring(pos + 1)
            End If
        End If
        If Not String.IsNullOrWhiteSpace(cod) Then
            Dim lstrub As New List(Of rubro)
            If usarCodPropio Then
                lstrub = rubro.FillListByRubro(cod, getConn)
            Else
                lstrub = rubro.FillListByRubro(cod, getConn)
            End If
            If lstrub.Count = 1 Then
                With f
                    .Rubro = lstrub.First
                    .rubro_id = .Rubro.id
                    If guardarObservacion Then
                        .observacion = observacion
                    End If
                    .Rubro.lstFoto.Add(f)
                End With
            ElseIf lstrub.Count > 1 Then
                strErr &= $"Se encontraron {lstrub.Count} rubros para el código ""{cod}"" {IIf(provCatalogo.id > 0, " (Prov. " & provCatalogo.razon_social & ")", "")} del archivo: {archNombre}{vbNewLine}"
            Else
                strErr &= "No se pudo identificar el rubro código """ & cod & """ " & IIf(provCatalogo.id > 0, " (Prov. " & provCatalogo.razon_social & ")", "") & " del archivo: " & archNombre & vbNewLine
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the part of the file name before the first separator as a client's document number and
    ''' links the photo when exactly one client matches. For example, "12345_frente.pdf" looks up
    ''' "12345". A search is made only when the own-code option is on and the code is numeric;
    ''' otherwise the list stays empty and the "not identified" message is recorded.
    ''' </summary>
    Private Sub CargarEntidadEnFoto(ByRef f As foto, ByVal fileName As String, ByVal usarCodPropio As Boolean)
        Dim arch As String = FuncUtiles.GetFileNameWithoutExtFromPath(fileName)
        Dim archNombre As String = FuncUtiles.GetFileNameFromPath(fileName)
        Dim pos = arch.IndexOf(SeparadorCodigoArchivo)
        Dim cod As String = ""
        If pos = -1 Then
            cod = arch
        Else
            cod = arch.Substring(0, pos)
        End If
        If Not String.IsNullOrWhiteSpace(cod) Then
            Dim lstEnt As New List(Of entidad)
            If usarCodPropio Then
                If IsNumeric(cod) Then
                    lstEnt = entidad.FillListByFilter(getConn, "", "", cod, "", "TODOS", True, "")
                End If
            End If
            If lstEnt.Count = 1 Then
                With f
                    .Entidad = lstEnt.First
                    .entidad_id = .Entidad.id
                    .Entidad.lstFoto.Add(f)
                End With
            ElseIf lstEnt.Count > 1 Then
                strErr &= "Se encontraron " & lstEnt.Count & " clientes para el nro de documento """ & cod & " del archivo: " & archNombre & vbNewLine
            Else
                strErr &= "No se pudo identificar al cliente con nro de documento """ & cod & " del archivo: " & archNombre & vbNewLine
            End If
        End If
    End Sub

#End Region

#Region "Carga directa"

    ''' <summary>
    ''' Copies a set of photos onto another product as new rows. The objects passed in are changed
    ''' in place: their ids and characteristic ids are cleared and their owner is set to the target
    ''' product, so callers still holding them see the new owner. After the duplicate check the rest
    ''' are inserted in one transaction. Returns True only on commit.
    ''' </summary>
    Public Function AgregarFotosAProducto(ByVal prod As producto, lstF As List(Of foto)) As Boolean
        AbrirBarraProgreso(lstF.Count)
        '''levantar las imagenes reales y proceder a guardarlas como nuevas
        If usaWSFotos Then
            ' In web-service mode the full-size bytes are fetched first and copied into foto and
            ' vArchivoAGuardar, so the new rows are saved from the original images.
            ClsFoto.GetWsFotosReales(lstF, True)    'Levanta las fotos
        End If
        For Each f In lstF

            For Each fc In f.lstFotoCaracteristica

                ' Resetting the ids and marking every characteristic "N" makes
                ' PersistirFotoCaracteristicas insert new rows for the copy, tied to the new photo
                ' id, instead of updating the source rows.
                fc.EstadoFila = "N"c
                fc.foto_id = 0
                fc.id = 0
            Next

            f.id = 0
            f.producto_id = prod.id
            f.Producto = prod
            If usaWSFotos Then
                f.foto = f.fotoReal
                f.vArchivoAGuardar = f.foto
            End If
            AvanzarBarraProgreso()
        Next


        lstF = Me.ExcluirFotosRepetidas(lstF)

        Dim flag As Boolean = False
        IniciarTrn()
        Try
            For Each f In lstF
                f.fecha_alta = ClsMain.FechaHora
                Dim ArchivoAGuardar = f.foto
                If usaWSFotos Then
                    f.foto = Nothing
                End If
                f.Insert(getConn, gettrn)
                f.foto = ArchivoAGuardar
                If usaWSFotos Then
                    ClsFoto.SetWsFoto(f, Nothing)
                End If
                PersistirFotoCaracteristicas(f)
            Next
            gettrn.Commit()
            flag = True
        Catch ex As Exception
            gettrn.Rollback()
            CerrarBarraProgreso()
            MessageBox.Show(My.Resources.Resources.ERROR_GUARDAR & vbNewLine & ex.Message, "Atenciòn", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return flag
        End Try
        CerrarBarraProgreso()
        Return flag
    End Function

#End Region

#Region "Descargar Imagenes"

    ''' <summary>
    ''' Uses the virtual UI browser download when a session is active, and a desktop folder save
    ''' otherwise.
    ''' </summary>
    Public Sub DescargarImagenes(ByVal lstF As List(Of foto))
        Dim thinfinity As New Cybele.Thinfinity.VirtualUI
        If thinfinity.Active Then
            DescargarImagenesThinfinity(lstF, thinfinity)
        Else
            DescargarImagenesEscritorio(lstF)
        End If
    End Sub

    ''' <summary>
    ''' Uses a save dialog only to choose a folder: the typed name is ignored and each file keeps
    ''' its stored name. Images are decoded and saved in JPEG format under that name whatever its
    ''' extension, while other files are written as raw bytes. Images whose bytes cannot be decoded
    ''' are skipped and not counted.
    ''' </summary>
    Private Sub DescargarImagenesEscritorio(ByVal lstF As List(Of foto))
        Dim sfd As New SaveFileDialog
        Dim dir As String = ""
        With sfd
            .Title = "Selecccione únicamente el directorio"
            .FileName = "(Seleccione sólo el directorio)"
            .CheckFileExists = False
            .CreatePrompt = False
            .OverwritePrompt = False
            If .ShowDialog() = DialogResult.OK Then
                AbrirBarraProgreso(lstF.Count)
                If usaWSFotos Then
                    ClsFoto.GetWsFotosReales(lstF, True)
                End If
                Dim cantDescargadas As Integer = 0
                dir = FuncUtiles.GetDirFromPath(.FileName)
                For Each f In lstF
                    If f.vEsImagen Then
                        Dim img = FuncUtiles.Bytes2Image(f.fotoReal)
                        If Not img Is Nothing Then
                            img.Save(Path.Combine(dir, f.getAdicional("NOMBRE")), System.Drawing.Imaging.ImageFormat.Jpeg)
                            cantDescargadas += 1
                        End If
                    Else
                        Using archivo = File.Create(Path.Combine(dir, f.getAdicional("NOMBRE")))
                            archivo.Write(f.fotoReal, 0, f.fotoReal.Length)
                        End Using
                        cantDescargadas += 1
                    End If
                    AvanzarBarraProgreso()
                Next
                CerrarBarraProgreso()
                MessageBox.Show("Se descargaron " & cantDescargadas & " imágenes en: " & dir)
            End If
        End With
    End Sub

    ''' <summary>
    ''' A single photo is written to the temp folder under its own name and sent as is. Several
    ''' photos are packed into one zip named from the current date and time, with one entry per
    ''' photo under its stored name. Any earlier temp zip with the same name is deleted first,
    ''' because the archive is opened in create mode.
    ''' </summary>
    Private Sub DescargarImagenesThinfinity(ByVal lstF As List(Of foto), ByVal virtualUI As Cybele.Thinfinity.VirtualUI)
        Try
            If usaWSFotos Then
                ClsFoto.GetWsFotosReales(lstF, True)
            End If
            Dim dtpFecha = ClsMain.FechaHora
            AbrirBarraProgreso(lstF.Count)
            If lstF.Count = 1 Then
                Dim varFoto = lstF(0)
                Dim pathArchivo As String = varFoto.getAdicional("NOMBRE")
                Dim tempPath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath, pathArchivo)
                System.IO.File.WriteAllBytes(tempPath, varFoto.fotoReal)
                AvanzarBarraProgreso()
                CerrarBarraProgreso()
                virtualUI.DownloadFile(tempPath, pathArchivo)
            Else
                Dim NombreArchivoZip As String = $"Imagenes_{dtpFecha.Year}{dtpFecha.Month}{dtpFecha.Day}_{dtpFecha.Hour}{dtpFecha.Minute}.zip"
                Dim ArchivoTemp As String = System.IO.Path.Combine(System.IO.Path.GetTempPath, $"{NombreArchivoZip}")
                System.IO.File.Delete(ArchivoTemp)
                Using zip = IO.Compression.ZipFile.Open(ArchivoTemp, IO.Compression.ZipArchiveMode.Create)
                    For Each varFoto In lstF
                        Using archTemp As Stream = zip.CreateEntry(varFoto.getAdicional("NOMBRE")).Open
                            archTemp.Write(varFoto.fotoReal, 0, varFoto.fotoReal.Length)
                        End Using
                        AvanzarBarraProgreso()
                    Next
                End Using
                CerrarBarraProgreso()
                virtualUI.DownloadFile(ArchivoTemp, NombreArchivoZip)
            End If
        Catch ex As Exception
            CerrarBarraProgreso()
            MessageBox.Show("Error al descargar las imágenes: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "ProgressBar"

    ''' <summary>
    ''' One progress form, bar and label serve the whole instance, so nested calls from different
    ''' methods share the same window.
    ''' </summary>
    Dim FrmPB As New Form
    Dim Pro As New ProgressBar
    Dim lbl As New Label
    ''' <summary>
    ''' Builds a new progress form only when none is showing. While one is visible, a call only
    ''' changes Maximum and keeps the current value, which lets a caller start a second phase on the
    ''' same window.
    ''' </summary>
    Public Sub AbrirBarraProgreso(max As Integer)
        If FrmPB Is Nothing OrElse Not FrmPB.Visible Then
            FrmPB = New Form
            Pro = New ProgressBar
            lbl = New Label
            FrmPB = FuncUtiles.FormularioProgreso(Pro, lbl)
            Pro.Value = 0
        End If
        Pro.Maximum = max
        If Not FrmPB.Visible Then FrmPB.Show()
    End Sub

    Public Sub AvanzarBarraProgreso()
        ' Stops at Maximum, so extra calls do nothing, and a zero Maximum is never used as a
        ' divisor. The percentage is rounded with Math.Round's default to-even rule: 1 of 8 is
        ' 12.5 and shows 12%, 3 of 8 is 37.5 and shows 38%. DoEvents lets the form repaint during
        ' long loops, and other pending UI events run then as well.
        If Not Pro Is Nothing AndAlso Pro.Value < Pro.Maximum Then
            Pro.Value += 1
            lbl.Text = Math.Round(Pro.Value * 100 / Pro.Maximum).ToString & "%"
            FrmPB.Refresh()
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Resets the value before closing, and AbrirBarraProgreso builds a fresh form on its next call
    ''' because the closed form is no longer visible.
    ''' </summary>
    Public Sub CerrarBarraProgreso()
        If Not Pro Is Nothing Then Pro.Value = 0
        If Not FrmPB Is Nothing Then FrmPB.Close()
    End Sub

    Public Sub BarraProgresoAlFondo()
        If Not FrmPB Is Nothing AndAlso FrmPB.Visible Then FrmPB.TopMost = False
    End Sub

    Public Sub BarraProgresoAlFrente()
        If Not FrmPB Is Nothing AndAlso FrmPB.Visible Then FrmPB.TopMost = True
    End Sub

#End Region

#Region "Lista de productos / categoria"

    ''' <summary>
    ''' Loads the products matching rubro (with all its child rubros), brand or code into
    ''' lstProducto, then loads their photos according to conSinImagen. When no rubro, brand or code
    ''' is given, lstProducto is left empty and no photos are loaded, whatever the other filters
    ''' are.
    ''' </summary>
    Public Sub CargarProductos(ByVal rubro_id As Integer, ByVal marca_id As Integer, ByVal codigo As String, ByVal conSinImagen As Boolean?, ByVal categoria_id As Integer,
                               ByVal calidad_id As Integer, ByVal ancho As Integer, ByVal anchoOperador As String, ByVal alto As Integer, ByVal altoOperador As String, Optional fecha_alta_desde As Date = Nothing, Optional fecha_alta_hasta As Date = Nothing)

        Dim lstRubroPorFiltrar As New List(Of Integer)
        If rubro_id > 0 Then
            lstRubroPorFiltrar.Add(rubro_id)
            Dim rb = ClsEnumerados.Instancia.lst_Rubro.Find(Function(x) x.id = rubro_id)
            If Not rb Is Nothing Then
                lstRubroPorFiltrar.AddRange((From a In rb.v_lst_Hijos Select a.id).ToList)
            End If
        End If
        lstProducto = Nothing
        ' The rubro filter is passed as a comma-joined id list. For example, rubro 4 with children
        ' 9 and 12 gives "4,9,12".
        If lstRubroPorFiltrar.Count > 0 Or marca_id > 0 Or Not String.IsNullOrWhiteSpace(codigo) Then
            Dim lstPropiedades As New List(Of propiedad_valor)
            Dim rubros = String.Join(",", lstRubroPorFiltrar)
            Dim proveedor_id As Integer = 0
            Dim porCodigo As Boolean = Not String.IsNullOrWhiteSpace(codigo)
            lstProducto = producto.FillListByFilter(getConn, "", codigo, "", 0, "", Nothing, rubros, 0, marca_id, False, proveedor_id, porCodigo, proveedor_id > 0, lstPropiedades, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)

        End If 'obtener todos los productos de un rubro y descendientes

        ' The category and quality ids are collected in one list and used only as characteristic
        ' filters on the photos, never on the products.
        Dim lstCar As List(Of Integer) = New List(Of Integer)
        If categoria_id > 0 Then
            lstCar.Add(categoria_id)
        End If
        If calidad_id > 0 Then
            lstCar.Add(calidad_id)
        End If

        lstFotosFiltradas = Nothing
        lstFotosTodas = Nothing
        If lstProducto.Count > 0 Then
            Dim prodIds As List(Of Integer) = (From a In lstProducto Select a.id Distinct).ToList()
            ' conSinImagen has three states. Nothing loads every photo of the products with no
            ' size, characteristic or date filter, and uses that one list as both the full and
            ' filtered list. True keeps only products with at least one photo passing the filters
            ' and links those photos. False keeps only products with no photo passing the filters,
            ' then loads all their photos.
            If conSinImagen Is Nothing Then
                'Obtener todas las fotografias (si las hubiera)
                lstFotosTodas = foto.FillListByFilter(getConn, prodIds, 0, "", 0, "", Nothing, Date.MinValue, Date.MinValue)
                CargarFotosTodas()
                lstFotosFiltradas = lstFotosTodas
            Else
                Dim lstFiltradas = foto.FillListByFilter(getConn, prodIds, ancho, anchoOperador, alto, altoOperador, lstCar, fecha_alta_desde, fecha_alta_hasta)
                If conSinImagen = True Then
                    lstFotosFiltradas = lstFiltradas
                    ''Vincular la imagen al producto de la lista
                    VincularFotosProductos(False)
                    prodIds = (From a In lstFotosFiltradas Select a.producto_id Distinct).ToList()
                    lstProducto = lstProducto.Where(Function(p) prodIds.Contains(p.id)).ToList()
                ElseIf conSinImagen = False Then
                    prodIds = (From a In lstFiltradas Select a.producto_id Distinct).ToList()
                    lstProducto = lstProducto.Where(Function(p) Not prodIds.Contains(p.id)).ToList()
                    'Tengo que obtener todas las fotos
                    CargarFotosTodas()
                End If
            End If
            If usaWSFotos Then
                ClsFoto.GetWsFotos(lstFotosFiltradas, True)
                If lstFotosTodas.Count > 0 Then
                    ClsFoto.GetWsFotos(lstFotosTodas, True)
                End If
            End If
        End If 'Cargar productos
    End Sub

    Public Sub CargarFotosTodas(Optional mostrarBarraProgr As Boolean = False)
        If mostrarBarraProgr Then
            AbrirBarraProgreso(0)
        End If
        ' Loads every photo of the products in lstProducto and puts each product's photos on it.
        ' With the progress bar on, the window first opens with no maximum while the query runs.
        ' It is then reset to the photo count, although VincularFotosProductos advances it once
        ' per product.
        Dim prodIds As List(Of Integer) = (From a In lstProducto Select a.id Distinct).ToList()
        lstFotosTodas = foto.FillListByProductoIds(prodIds, getConn, Date.MinValue)
        If mostrarBarraProgr Then
            AbrirBarraProgreso(lstFotosTodas.Count)
        End If
        If usaWSFotos AndAlso lstFotosTodas.Count > 0 Then
            ClsFoto.GetWsFotos(lstFotosTodas, True)
        End If
        VincularFotosProductos(True, mostrarBarraProgr)
        If mostrarBarraProgr Then
            CerrarBarraProgreso()
        End If
    End Sub

    ''' <summary>
    ''' Replaces each product's lst_Foto with the photos from the chosen list that carry its id.
    ''' FindAll returns an empty list, never Nothing, so a product without matches ends with an
    ''' empty list rather than keeping its old photos.
    ''' </summary>
    Sub VincularFotosProductos(todas As Boolean, Optional avanzarBarraProgr As Boolean = False)
        Dim lst As List(Of foto) = lstFotosFiltradas
        If todas Then
            lst = lstFotosTodas
        End If
        For Each prod In lstProducto
            Dim lstF = lst.FindAll(Function(x) x.producto_id = prod.id)
            If Not lstF Is Nothing Then
                prod.lst_Foto = lstF
            End If
            If avanzarBarraProgr Then
                AvanzarBarraProgreso()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Refresh reloads each product from the database. Its current in-memory photo list is copied
    ''' first and put back afterwards, so photos added or removed in memory survive, and each photo
    ''' is then refreshed on its own. In web-service mode the bytes of all refreshed photos are
    ''' loaded in one call at the end.
    ''' </summary>
    Public Sub RefrescarObjetos(ByRef lstProd As List(Of producto))
        ''Con esto es más probable encontrar una relación directa, antes de levantar
        Dim lstF As New List(Of foto)

        For Each prod In lstProd
            ''Sincronizar con lstfotos
            Dim lst As New List(Of foto)
            lst.AddRange(prod.lst_Foto)
            prod.Refresh()
            prod.lst_Foto = lst
            For Each fot In prod.lst_Foto
                fot.Refresh()
            Next
            lstF.AddRange(prod.lst_Foto)
        Next
        If Me.usaWSFotos Then
            ClsFoto.GetWsFotos(lstF, True)
        End If
    End Sub

    ''' <summary>
    ''' Same sequence for rubros: the in-memory photo list is kept across the rubro's refresh, each
    ''' photo is refreshed, and the bytes are loaded at the end.
    ''' </summary>
    Public Sub RefrescarObjetos(ByRef lstRubro As List(Of rubro))
        ''Con esto es más probable encontrar una relación directa, antes de levantar
        Dim lstF As New List(Of foto)

        For Each ru In lstRubro
            ''Sincronizar con lstfotos
            Dim lst As New List(Of foto)
            lst.AddRange(ru.lstFoto)
            ru.Refresh()
            ru.lstFoto = lst
            For Each fot In ru.lstFoto
                fot.Refresh()
            Next
            lstF.AddRange(ru.lstFoto)
        Next
        If Me.usaWSFotos Then
            ClsFoto.GetWsFotos(lstF, True)
        End If
    End Sub

    ''' <summary>
    ''' The overloads for a single entity, tramite or order follow the same sequence: keep the photo
    ''' list, refresh the owner, restore the list, refresh each photo, and load the bytes in
    ''' web-service mode.
    ''' </summary>
    Public Sub RefrescarObjetos(ByRef ent As entidad)
        ''Sincronizar con lstfotos
        Dim lstF As New List(Of foto)
        lstF.AddRange(ent.lstFoto)
        ent.Refresh()
        ent.lstFoto = lstF
        For Each fot In ent.lstFoto
            fot.Refresh()
        Next
        If Me.usaWSFotos Then
            ClsFoto.GetWsFotos(lstF, True)
        End If
    End Sub

    Public Sub RefrescarObjetos(ByRef tra As tramite)
        ''Sincronizar con lstfotos
        Dim lstF As New List(Of foto)
        lstF.AddRange(tra.lstFoto)
        tra.Refresh()
        tra.lstFoto = lstF
        For Each fot In tra.lstFoto
            fot.Refresh()
        Next
        If Me.usaWSFotos Then
            ClsFoto.GetWsFotos(lstF, True)
        End If
    End Sub

    Public Sub RefrescarObjetos(ByRef ord As orden)
        ''Sincronizar con lstfotos
        Dim lstF As New List(Of foto)
        lstF.AddRange(ord.lst_Foto)
        ord.Refresh()
        ord.lst_Foto = lstF
        For Each fot In ord.lst_Foto
            fot.Refresh()
        Next
        If Me.usaWSFotos Then
            ClsFoto.GetWsFotos(lstF, True)
        End If
    End Sub

    Private _lstProducto As List(Of producto)
    ''' <summary>
    ''' Listing state shared by CargarProductos and PersistirFotos. Setting it to Nothing is
    ''' allowed, because the getter then returns a new empty list.
    ''' </summary>
    Public Property lstProducto As List(Of producto)
        Get
            If _lstProducto Is Nothing Then
                _lstProducto = New List(Of producto)
            End If
            Return _lstProducto
        End Get
        Set(value As List(Of producto))
            _lstProducto = value
        End Set
    End Property

    Private _lstRubro As List(Of rubro)
    Public Property lstRubro As List(Of rubro)
        Get
            If _lstRubro Is Nothing Then
                _lstRubro = New List(Of rubro)
            End If
            Return _lstRubro
        End Get
        Set(value As List(Of rubro))
            _lstRubro = value
        End Set
    End Property

    Private _lstFotosTodas As List(Of foto)
    Public Property lstFotosTodas As List(Of foto)
        Get
            If _lstFotosTodas Is Nothing Then
                _lstFotosTodas = New List(Of foto)
            End If
            Return _lstFotosTodas
        End Get
        Set(value As List(Of foto))
            _lstFotosTodas = value
        End Set
    End Property

    Private _lstFotosFiltradas As List(Of foto)
    Public Property lstFotosFiltradas As List(Of foto)
        Get
            If _lstFotosFiltradas Is Nothing Then
                _lstFotosFiltradas = New List(Of foto)
            End If
            Return _lstFotosFiltradas
        End Get
        Set(value As List(Of foto))
            _lstFotosFiltradas = value
        End Set
    End Property

#End Region

#Region "Otros objetos"

    Private _Entidad As entidad
    Public Property Entidad() As entidad
        Get
            If _Entidad Is Nothing Then
                _Entidad = New entidad
            End If
            Return _Entidad
        End Get
        Set(ByVal value As entidad)
            _Entidad = value
        End Set
    End Property

    Private _Orden As orden
    Public Property Orden() As orden
        Get
            If _Orden Is Nothing Then
                _Orden = New orden
            End If
            Return _Orden
        End Get
        Set(ByVal value As orden)
            _Orden = value
        End Set
    End Property

#End Region

#Region "parametros"
    ''' <summary>
    ''' Read from the parameters on every access, with "_" as the default. The property has no
    ''' declared type, so callers get an Object that IndexOf converts when the name is split.
    ''' </summary>
    Public Shared ReadOnly Property SeparadorCodigoArchivo()
        Get
            Return parametro.GetValor("SEPARADOR CODIGO EN ARCHIVO", "_", "Caracter que permite identificar dónde termina el código de un producto en el nombre de un archivo -imagen-.", ClsEnumerados.Acceso.Administrador, "IMAGENES")
        End Get
    End Property
#End Region

End Class
