' Shows the photos or files of one product, one rubro or a free list of photos as a grid of
' bordered cards, and lets the user tick cards and act on them from a context menu: import, change
' the observation or characteristics, reorder, deactivate, reactivate, delete, export, copy or
' view as PDF. A CargarImagenes overload puts the owner and its photo list into the shared
' ClsImagenFoto instance Cls. MostrarImagenes sets the title, and DibujarImagenes rebuilds every
' card from Cls.lstFotosTodas, filtered by the cbxBaja combo. Every control on a card carries its
' foto in Tag, so getFotosSeleccionadas reads the selection back from the checkboxes. Each edit
' marks rows through EstadoFila, persists through Cls when persistir is True, redraws, and raises
' DatosActualizados or DatosActualizadosR so the caller can refresh.
Imports modEntities
Imports modFunciones
Imports modFunciones.FuncUtiles
Imports modEstilos
Imports modPermisos
Imports Spire.PdfViewer.Forms


Public Class FrmImagenes

    ''' <summary>
    ''' Raised after product photos change, with Cls.lstProducto and a Spanish text naming the
    ''' operation; DatosActualizadosR is its counterpart for rubro mode.
    ''' </summary>
    Public Event DatosActualizados(ByVal lstProducto As List(Of producto), motivo As String)
    Public Event DatosActualizadosR(ByVal lstRubro As List(Of rubro), motivo As String)
    ''' <summary>
    ''' Raised by the copy menu item with the ticked photos; the form itself does nothing else with
    ''' them.
    ''' </summary>
    Public Event ImagenesCopiadas(ByVal lstFoto As List(Of foto))

    ''' <summary>
    ''' Shared state for every handler: the current owner (Producto or Rubro), the owner lists, the
    ''' photo list being shown, the photo chosen for a move, and the import, persistence and
    ''' progress-bar operations.
    ''' </summary>
    Protected Cls As New ClsImagenFoto
    ''' <summary>
    ''' When True, MostrarImagenes asks before replacing the shown list, and keeps the current one
    ''' if the user declines.
    ''' </summary>
    Protected editando As Boolean = False
    ''' <summary>
    ''' False hides the import button and every context-menu item; the PDF and copy items then
    ''' follow only permitirPDF and permitirCopiar.
    ''' </summary>
    Protected permitirOperar As Boolean = True
    Protected permitirCopiar As Boolean = True
    Protected permitirPDF As Boolean = True

    ''' <summary>
    ''' Compared, trimmed and case-insensitive, with each characteristic's vPrefijoOTipo to choose
    ''' which characteristic types the Modify menu offers; it is also passed to
    ''' Cls.ModificarCaracteristicas.
    ''' </summary>
    Protected prefijoOTipo As String = "IMAGEN."
    ''' <summary>
    ''' When False, edits stay in memory as EstadoFila marks and the handlers only redraw; no
    ''' persistence call or refresh takes place, and most handlers then raise no event.
    ''' </summary>
    Protected persistir As Boolean = True
    ''' <summary>
    ''' Kept False while Load fills cbxBaja, so setting its DataSource and SelectedValue does not
    ''' trigger DibujarImagenes before the first MostrarImagenes.
    ''' </summary>
    Protected refrescar As Boolean = False

    ''' <summary>
    ''' Permission checked by cmsImagen_Opening before the export item is enabled; an empty or
    ''' whitespace value skips the check.
    ''' </summary>
    Public nombreAutExportar As String = "EXPORTAR IMAGENES PRODUCTOS"
    ''' <summary>
    ''' The viewer opened by the last double-click. If it is still visible when a new one opens, it
    ''' is closed, so this form keeps at most one open.
    ''' </summary>
    Protected frmImg As FrmImagen

    Protected Friend Property conciliado As Boolean = False

    ''' <summary>
    ''' alFrente sets TopMost. The handlers clear TopMost while they show message boxes or input
    ''' forms, so those are not covered by this form, and set it to True afterwards. permitirImagen
    ''' and permitirArchivo go straight to Cls. permitirCopiar defaults to False; the other flags
    ''' default to True.
    ''' </summary>
    Public Sub New(ByVal alFrente As Boolean, ByVal permitirOperar As Boolean, Optional ByVal prefijoOTipo As String = "IMAGEN.", Optional ByVal persistir As Boolean = True, Optional ByVal permitirImagen As Boolean = True, Optional ByVal permitirArchivo As Boolean = True, Optional ByVal permitirCopiar As Boolean = False, Optional ByVal conciliado As Boolean = False, Optional ByVal permitirPDF As Boolean = True)

        InitializeComponent()
        topMost = alFrente
        Me.permitirOperar = permitirOperar
        Me.prefijoOTipo = prefijoOTipo
        Me.persistir = persistir
        Cls.PermiteImagen = permitirImagen
        Cls.PermiteArchivo = permitirArchivo
        Me.permitirCopiar = permitirCopiar
        Me.permitirPDF = permitirPDF
        Me.conciliado = conciliado

    End Sub


    ''' <summary>
    ''' Applies the session style and builds the baja filter, then draws whatever Cls.lstFotosTodas
    ''' holds at that moment. A list loaded through CargarImagenes before the form loads is
    ''' therefore shown here.
    ''' </summary>
    Public Sub FrmImagenes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        refrescar = False
        AdecuarEstilos()
        flpImagenes.AutoScroll = True

        ' Without permission to operate, importing is not offered; the context menu is restricted
        ' separately in cmsImagen_Opening.
        If Not permitirOperar Then
            btnImportar.Visible = False
        End If
        ' The three entries map to Nothing (show all), False (active only) and True (deactivated
        ' only). DibujarImagenes and the move code read SelectedValue as a Nullable(Of Boolean).
        With cbxBaja
            .ValueMember = "id"
            .DisplayMember = "valor"
            Dim lstBaja As New List(Of datoBooleano)
            lstBaja.Add(New datoBooleano(Nothing, "Todas"))
            lstBaja.Add(New datoBooleano(False, "Activas"))
            lstBaja.Add(New datoBooleano(True, "Dadas de baja"))
            .DataSource = lstBaja
            ' Starts on "Activas", so deactivated photos stay hidden until the user changes the
            ' filter.
            .SelectedValue = False
        End With

        ' refrescar is turned on only after this first draw, so later combo changes redraw
        ' immediately.
        MostrarImagenes(Cls.lstFotosTodas)
        refrescar = True
    End Sub

    ''' <summary>
    ''' DibujarImagenes copies lblTitulo.ForeColor onto the owner labels of each card, so this
    ''' styling must run before the first draw, as it does in Load.
    ''' </summary>
    Public Sub AdecuarEstilos()
        lblTitulo.Font = New Font(lblTitulo.Font.FontFamily, 9, FontStyle.Bold)
        ClsEstilo.AplicarPropiedad(lblTitulo, "ForeColor", "ColorResaltado")
    End Sub

    ''' <summary>
    ''' Makes the product the owner, gives lstProducto that single product, and shows its photos
    ''' except those marked "D" (deleted pending save). The ByRef argument is never reassigned.
    ''' </summary>
    Public Sub CargarImagenes(ByRef prod As producto)
        Cls.Producto = prod
        Cls.lstProducto = Nothing
        Cls.lstProducto.Add(prod)

        MostrarImagenes(prod.lst_Foto.FindAll(Function(x) x.EstadoFila <> "D"))
    End Sub


    ''' <summary>
    ''' Same as the product overload, for a rubro and its lstFoto.
    ''' </summary>
    Public Sub CargarImagenes(ByRef rubro As rubro)
        Cls.Rubro = rubro
        Cls.lstRubro = Nothing
        Cls.lstRubro.Add(rubro)

        MostrarImagenes(rubro.lstFoto.FindAll(Function(x) x.EstadoFila <> "D"))
    End Sub


    ''' <summary>
    ''' Used for photos of several products. Cls.Producto is cleared, so DibujarImagenes takes the
    ''' product branch and shows each product's barcode on its cards. lstProducto gets one product
    ''' per distinct producto_id, taken from the first photo of each group; photos with producto_id
    ''' 5, 5 and 8 give two products. An empty list skips the grouping.
    ''' </summary>
    Public Sub CargarImagenes(ByRef lstF As List(Of foto))
        Cls.Producto = Nothing
        Cls.lstProducto = Nothing
        If lstF.Count > 0 Then
            Cls.lstProducto = (From f In lstF Group By f.producto_id Into Group Select Group.First.Producto).ToList
        End If
        MostrarImagenes(lstF)
    End Sub


    ''' <summary>
    ''' Guards against losing an edit, installs the list as Cls.lstFotosTodas, sets the header for
    ''' the current owner and redraws. The product is checked before the rubro, so a product with id
    ''' &gt; 0 wins when both are set.
    ''' </summary>
    Protected Sub MostrarImagenes(ByRef lstF As List(Of foto))
        If editando Then
            topMost = False
            ' The default button is No, so pressing Enter keeps the edit. TopMost is restored only
            ' when the user agrees to discard.
            If Windows.Forms.DialogResult.Yes <> MessageBox.Show("Está editando un archivo. ¿Desea descartar los cambios?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) Then
                Exit Sub
            Else
                topMost = True
            End If
        End If

        Cls.lstFotosTodas = lstF
        If Cls.Producto.id > 0 Then
            MostrarProducto()
        ElseIf Cls.Rubro.id > 0 Then
            MostrarRubro()
        End If

        DibujarImagenes()
    End Sub

    ''' <summary>
    ''' Shows the header panel (Panel1 of spcTodo) for a saved product (id &gt; 0) or a new one
    ''' (EstadoFila "N"), and collapses it otherwise. The title is the trimmed barcode and
    ''' description joined by a space. When both are blank the result is a single space, which
    ''' counts as whitespace, so the "new product" text is shown instead.
    ''' </summary>
    Private Sub MostrarProducto()
        If Cls.Producto.id > 0 Or
           Cls.Producto.EstadoFila = "N" Then
            spcTodo.Panel1Collapsed = False
            With Cls.Producto
                lblTitulo.Text = .cod_bar.Trim & " " & .descripcion.Trim
            End With
            If String.IsNullOrWhiteSpace(lblTitulo.Text) Then
                lblTitulo.Text = "CREANDO PRODUCTO NUEVO"
            End If
        Else
            spcTodo.Panel1Collapsed = True
        End If
    End Sub


    ''' <summary>
    ''' Rubro counterpart of MostrarProducto, using the rubro's cod_bar and descripcion; its
    ''' blank-title fallback uses the same text.
    ''' </summary>
    Private Sub MostrarRubro()
        If Cls.Rubro.id > 0 Or
           Cls.Rubro.EstadoFila = "N" Then
            spcTodo.Panel1Collapsed = False
            With Cls.Rubro
                lblTitulo.Text = .cod_bar.Trim & " " & .descripcion.Trim
            End With
            If String.IsNullOrWhiteSpace(lblTitulo.Text) Then
                lblTitulo.Text = "CREANDO PRODUCTO NUEVO"
            End If
        Else
            spcTodo.Panel1Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Removes every card and rebuilds them. In rubro mode (Cls.Rubro.id &gt; 0) photos are grouped
    ''' by rubro; otherwise, including free lists, they are grouped by product. Groups follow their
    ''' owner's cod_bar. Inside each group the shown photos are renumbered 1..n in their current
    ''' nro_orden order: 3, 7, 10 become 1, 2, 3. The foto objects change in memory without an
    ''' EstadoFila mark, and hidden photos keep their numbers.
    ''' </summary>
    Public Sub DibujarImagenes()
        flpImagenes.Controls.Clear()
        ' SelectedValue is Nothing for "Todas", which turns the baja condition in the queries
        ' below into True.
        Dim baja As Nullable(Of Boolean) = cbxBaja.SelectedValue

        If Cls.Rubro.id > 0 Then

            ' Photos marked "D" are always left out. When a filter value is set, only photos whose
            ' vBaja equals it remain.
            For Each lstF In (From fot In Cls.lstFotosTodas
                                Where (If(baja IsNot Nothing, fot.vBaja = baja, True)) AndAlso fot.EstadoFila <> "D"
                           Group By rubro_id = fot.rubro_id Into Group
                           Order By Group.First.Rubro.cod_bar
                           Select Group.ToList).ToList

                ' Numbering restarts at 1 for each owner group, so positions are per rubro (or per
                ' product in the other branch).
                Dim numero As Integer = 1
                For Each foto In (From fot In lstF Order By fot.nro_orden).ToList
                    foto.nro_orden = numero
                    numero += 1

                    ' The card: a top-down, auto-sized, bordered panel with the context menu.
                    ' Every child below also gets the foto in Tag and its Click wired to
                    ' flpImagen_Click, so clicking anywhere on the card toggles its checkbox.
                    Dim flp As New FlowLayoutPanel
                    flp.Tag = foto
                    ' Names come from foto.id, so all unsaved photos (id 0) share the same names;
                    ' checkboxes are found by type, not by name.
                    flp.Name = "flp" & foto.id
                    flp.FlowDirection = FlowDirection.TopDown
                    flp.AutoSize = True
                    flp.BorderStyle = BorderStyle.FixedSingle
                    flp.AutoSizeMode = AutoSizeMode.GrowAndShrink
                    flp.ContextMenuStrip = cmsImagen
                    AddHandler flp.Click, AddressOf flpImagen_Click
                    flpImagenes.Controls.Add(flp)

                    Dim pbx As New PictureBox
                    pbx.Tag = foto
                    pbx.Name = "pbx" & foto.id
                    pbx.Image = Bytes2Image(foto.foto)

                    ' Unsaved photos are shown as a 100 x 100 stretched thumbnail. Saved ones take
                    ' the image's own size through AutoSize. The labels below use pbx.Width, so
                    ' each card is as wide as its picture.
                    If foto.id = 0 Then
                        pbx.Size = New Size(100, 100)
                        pbx.SizeMode = PictureBoxSizeMode.StretchImage
                    Else
                        pbx.SizeMode = PictureBoxSizeMode.AutoSize
                    End If
                    AddHandler pbx.Click, AddressOf flpImagen_Click
                    AddHandler pbx.DoubleClick, AddressOf pbxImagen_DoubleClick

                    ' pnl holds the checkbox, and in some cases an owner label beside it. It is
                    ' added to the card first, so this row sits above the picture.
                    Dim pnl As New Panel
                    pnl.Tag = foto
                    pnl.Name = "pnl" & foto.id
                    pnl.AutoSizeMode = AutoSizeMode.GrowAndShrink
                    pnl.AutoSize = True
                    AddHandler pnl.Click, AddressOf flpImagen_Click
                    flp.Controls.Add(pnl)

                    ' The only selection state. getFotosSeleccionadas returns the foto in its Tag
                    ' for each checked box.
                    Dim chk As New CheckBox
                    chk.Tag = foto
                    chk.Name = "chk" & foto.id
                    chk.AutoSize = True
                    pnl.Controls.Add(chk)

                    Dim lbl As Label
                    If Cls.Rubro.id = 0 And Cls.Entidad.id = 0 And Cls.Orden.id = 0 Then
                        lbl = New Label
                        lbl.Tag = foto
                        lbl.Text = foto.Rubro.descripcion
                        lbl.Font = New Font(lbl.Font.FontFamily, 7, FontStyle.Bold)
                        lbl.AutoSize = False
                        ' The label fills what is left of the picture width after the checkbox, so
                        ' both fit on one row.
                        lbl.Width = pbx.Width - chk.Width
                        lbl.Height = 11
                        lbl.Left = chk.Right + lbl.Margin.Left
                        lbl.AutoEllipsis = True
                        lbl.TextAlign = ContentAlignment.MiddleCenter
                        lbl.ForeColor = lblTitulo.ForeColor
                        AddHandler lbl.Click, AddressOf flpImagen_Click
                        pnl.Controls.Add(lbl)
                    End If

                    ' The picture is added after pnl, so it appears under the checkbox row.
                    flp.Controls.Add(pbx)

                    ' Optional observation line, shown only when the text is not blank.
                    If Not String.IsNullOrWhiteSpace(foto.observacion) Then
                        lbl = New Label
                        lbl.Tag = foto
                        lbl.Text = foto.observacion
                        lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                        lbl.AutoSize = False
                        lbl.Width = pbx.Width
                        lbl.Height = 11
                        lbl.AutoEllipsis = True
                        lbl.TextAlign = ContentAlignment.MiddleCenter
                        AddHandler lbl.Click, AddressOf flpImagen_Click
                        flp.Controls.Add(lbl)
                    End If

                    ' Characteristics are sorted by their type. Those marked "D" are skipped. Each
                    ' one adds a line with its type description, followed by one line per
                    ' additional field from vLstCamposAdic.
                    For Each fotoCara In (From x In foto.lstFotoCaracteristica Order By x.Caracteristica.tipo).ToList
                        If fotoCara.EstadoFila <> "D" Then
                            lbl = New Label
                            lbl.Tag = foto
                            lbl.Text = fotoCara.vTipoDescripcion
                            lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                            lbl.AutoSize = False
                            lbl.Width = pbx.Width
                            lbl.Height = 11
                            lbl.AutoEllipsis = True
                            lbl.TextAlign = ContentAlignment.MiddleCenter
                            AddHandler lbl.Click, AddressOf flpImagen_Click
                            flp.Controls.Add(lbl)

                            'Mostramos los campos adicionales si se trata de una caracteristica.
                            For Each campoAdic In fotoCara.vLstCamposAdic
                                lbl = New Label
                                lbl.Tag = foto
                                lbl.Text = fotoCara.vDetalleCampoAdic(campoAdic)
                                lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                                lbl.AutoSize = False
                                lbl.Width = pbx.Width
                                lbl.Height = 11
                                lbl.AutoEllipsis = True
                                lbl.TextAlign = ContentAlignment.MiddleCenter
                                AddHandler lbl.Click, AddressOf flpImagen_Click
                                flp.Controls.Add(lbl)
                            Next
                        End If
                    Next

                    ' Shows the stored ancho and alto values, not the size of the decoded picture.
                    lbl = New Label
                    lbl.Tag = foto
                    lbl.Text = foto.ancho & " x " & foto.alto
                    lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                    lbl.AutoSize = False
                    lbl.Width = pbx.Width
                    lbl.Height = 11
                    lbl.AutoEllipsis = True
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    AddHandler lbl.Click, AddressOf flpImagen_Click
                    flp.Controls.Add(lbl)

                    ' Shows the short date; the tooltip shows the full date and time.
                    lbl = New Label
                    lbl.Tag = foto
                    lbl.Text = foto.fecha_alta.ToShortDateString
                    ToolTip1.SetToolTip(lbl, foto.fecha_alta)
                    lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                    lbl.AutoSize = False
                    lbl.Width = pbx.Width
                    lbl.Height = 11
                    lbl.AutoEllipsis = True
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    AddHandler lbl.Click, AddressOf flpImagen_Click
                    flp.Controls.Add(lbl)

                    ' Only deactivated photos get this line, coloured with the style's
                    ' SEMAFORO_ROJO entry.
                    If foto.vBaja Then
                        lbl = New Label
                        lbl.Tag = foto
                        lbl.Text = "Baja: " & foto.fecha_baja.ToShortDateString
                        ToolTip1.SetToolTip(lbl, foto.fecha_baja)
                        lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                        ClsEstilo.AplicarPropiedad(lbl, "ForeColor", "SEMAFORO_ROJO")
                        lbl.AutoSize = False
                        lbl.Width = pbx.Width
                        lbl.Height = 11
                        lbl.AutoEllipsis = True
                        lbl.TextAlign = ContentAlignment.MiddleCenter
                        AddHandler lbl.Click, AddressOf flpImagen_Click
                        flp.Controls.Add(lbl)
                    End If

                Next
            Next
        Else


            ' Product branch, also taken when neither a product nor a rubro is loaded. Photos are
            ' grouped by producto_id and groups are ordered by product barcode. Filtering and
            ' numbering work as in the rubro branch.
            For Each lstF In (From fot In Cls.lstFotosTodas
                               Where (If(baja IsNot Nothing, fot.vBaja = baja, True)) AndAlso fot.EstadoFila <> "D"
                       Group By producto_id = fot.producto_id Into Group
                       Order By Group.First.Producto.cod_bar
                       Select Group.ToList).ToList

                Dim numero As Integer = 1
                For Each foto In (From fot In lstF Order By fot.nro_orden).ToList
                    foto.nro_orden = numero
                    numero += 1

                    Dim flp As New FlowLayoutPanel
                    flp.Tag = foto
                    flp.Name = "flp" & foto.id
                    flp.FlowDirection = FlowDirection.TopDown
                    flp.AutoSize = True
                    flp.BorderStyle = BorderStyle.FixedSingle
                    flp.AutoSizeMode = AutoSizeMode.GrowAndShrink
                    flp.ContextMenuStrip = cmsImagen
                    AddHandler flp.Click, AddressOf flpImagen_Click
                    flpImagenes.Controls.Add(flp)

                    Dim pbx As New PictureBox
                    pbx.Tag = foto
                    pbx.Name = "pbx" & foto.id
                    pbx.Image = Bytes2Image(foto.foto)

                    If foto.id = 0 Then
                        pbx.Size = New Size(100, 100)
                        pbx.SizeMode = PictureBoxSizeMode.StretchImage
                    Else
                        pbx.SizeMode = PictureBoxSizeMode.AutoSize
                    End If

                    AddHandler pbx.Click, AddressOf flpImagen_Click
                    AddHandler pbx.DoubleClick, AddressOf pbxImagen_DoubleClick

                    Dim pnl As New Panel
                    pnl.Tag = foto
                    pnl.Name = "pnl" & foto.id
                    pnl.AutoSizeMode = AutoSizeMode.GrowAndShrink
                    pnl.AutoSize = True
                    AddHandler pnl.Click, AddressOf flpImagen_Click
                    flp.Controls.Add(pnl)

                    Dim chk As New CheckBox
                    chk.Tag = foto
                    chk.Name = "chk" & foto.id
                    chk.AutoSize = True
                    pnl.Controls.Add(chk)

                    Dim lbl As Label
                    ' With no single product, entidad or orden loaded, as after CargarImagenes
                    ' with a list of photos, each card shows its product's barcode beside the
                    ' checkbox so photos of different products can be told apart.
                    If Cls.Producto.id = 0 And Cls.Entidad.id = 0 And Cls.Orden.id = 0 Then
                        lbl = New Label
                        lbl.Tag = foto
                        lbl.Text = foto.Producto.cod_bar
                        lbl.Font = New Font(lbl.Font.FontFamily, 7, FontStyle.Bold)
                        lbl.AutoSize = False
                        lbl.Width = pbx.Width - chk.Width
                        lbl.Height = 11
                        lbl.Left = chk.Right + lbl.Margin.Left
                        lbl.AutoEllipsis = True
                        lbl.TextAlign = ContentAlignment.MiddleCenter
                        lbl.ForeColor = lblTitulo.ForeColor
                        AddHandler lbl.Click, AddressOf flpImagen_Click
                        pnl.Controls.Add(lbl)
                    End If

                    flp.Controls.Add(pbx)

                    If Not String.IsNullOrWhiteSpace(foto.observacion) Then
                        lbl = New Label
                        lbl.Tag = foto
                        lbl.Text = foto.observacion
                        lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                        lbl.AutoSize = False
                        lbl.Width = pbx.Width
                        lbl.Height = 11
                        lbl.AutoEllipsis = True
                        lbl.TextAlign = ContentAlignment.MiddleCenter
                        AddHandler lbl.Click, AddressOf flpImagen_Click
                        flp.Controls.Add(lbl)
                    End If

                    For Each fotoCara In (From x In foto.lstFotoCaracteristica Order By x.Caracteristica.tipo).ToList
                        If fotoCara.EstadoFila <> "D" Then
                            lbl = New Label
                            lbl.Tag = foto
                            lbl.Text = fotoCara.vTipoDescripcion
                            lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                            lbl.AutoSize = False
                            lbl.Width = pbx.Width
                            lbl.Height = 11
                            lbl.AutoEllipsis = True
                            lbl.TextAlign = ContentAlignment.MiddleCenter
                            AddHandler lbl.Click, AddressOf flpImagen_Click
                            flp.Controls.Add(lbl)

                            'Mostramos los campos adicionales si se trata de una caracteristica.
                            For Each campoAdic In fotoCara.vLstCamposAdic
                                lbl = New Label
                                lbl.Tag = foto
                                lbl.Text = fotoCara.vDetalleCampoAdic(campoAdic)
                                lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                                lbl.AutoSize = False
                                lbl.Width = pbx.Width
                                lbl.Height = 11
                                lbl.AutoEllipsis = True
                                lbl.TextAlign = ContentAlignment.MiddleCenter
                                AddHandler lbl.Click, AddressOf flpImagen_Click
                                flp.Controls.Add(lbl)
                            Next
                        End If
                    Next

                    lbl = New Label
                    lbl.Tag = foto
                    lbl.Text = foto.ancho & " x " & foto.alto
                    lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                    lbl.AutoSize = False
                    lbl.Width = pbx.Width
                    lbl.Height = 11
                    lbl.AutoEllipsis = True
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    AddHandler lbl.Click, AddressOf flpImagen_Click
                    flp.Controls.Add(lbl)

                    lbl = New Label
                    lbl.Tag = foto
                    lbl.Text = foto.fecha_alta.ToShortDateString
                    ToolTip1.SetToolTip(lbl, foto.fecha_alta)
                    lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                    lbl.AutoSize = False
                    lbl.Width = pbx.Width
                    lbl.Height = 11
                    lbl.AutoEllipsis = True
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    AddHandler lbl.Click, AddressOf flpImagen_Click
                    flp.Controls.Add(lbl)

                    If foto.vBaja Then
                        lbl = New Label
                        lbl.Tag = foto
                        lbl.Text = "Baja: " & foto.fecha_baja.ToShortDateString
                        ToolTip1.SetToolTip(lbl, foto.fecha_baja)
                        lbl.Font = New Font(lbl.Font.FontFamily, 6.5)
                        ClsEstilo.AplicarPropiedad(lbl, "ForeColor", "SEMAFORO_ROJO")
                        lbl.AutoSize = False
                        lbl.Width = pbx.Width
                        lbl.Height = 11
                        lbl.AutoEllipsis = True
                        lbl.TextAlign = ContentAlignment.MiddleCenter
                        AddHandler lbl.Click, AddressOf flpImagen_Click
                        flp.Controls.Add(lbl)
                    End If

                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Collects the foto from the Tag of every checked checkbox in every card. Only when none is
    ''' checked does it fall back to the sender's Tag, if that is a foto. Callers passing no sender
    ''' therefore get an empty list when nothing is ticked.
    ''' </summary>
    Private Function getFotosSeleccionadas(Optional sender As Object = Nothing) As List(Of foto)
        getFotosSeleccionadas = New List(Of foto)
        ' getControles walks nested controls, which is needed because each checkbox sits two
        ' levels down, inside pnl inside the card.
        For Each c As Control In getControles(flpImagenes.Controls, "", GetType(CheckBox))
            If c.GetType Is GetType(CheckBox) Then
                With DirectCast(c, CheckBox)
                    If .Checked Then
                        getFotosSeleccionadas.Add(.Tag)
                    End If
                End With
            End If
        Next

        If getFotosSeleccionadas.Count = 0 Then
            If sender IsNot Nothing AndAlso sender.tag IsNot Nothing AndAlso sender.tag.GetType Is GetType(foto) Then
                getFotosSeleccionadas.Add(sender.tag)
            End If
        End If

    End Function

    ''' <summary>
    ''' Hides the baja filter, the title, the import button, the select-all and select-none links
    ''' and the context menu strip; the cards and their checkboxes stay.
    ''' </summary>
    Public Sub ocultarBotonesParaOrdenTrabajo()
        cbxBaja.Visible = False
        lblTitulo.Visible = False
        btnImportar.Visible = False
        lklNinguno.Visible = False
        lklTodos.Visible = False
        cmsImagen.Visible = False
    End Sub
    ''' <summary>
    ''' Redraws on a filter change, but not while Load is filling the combo.
    ''' </summary>
    Private Sub cbxBaja_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxBaja.SelectedIndexChanged
        If refrescar Then
            DibujarImagenes()
        End If
    End Sub

    Private Sub lkl_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklNinguno.LinkClicked, lklTodos.LinkClicked
        For Each c As Control In getControles(flpImagenes.Controls, "", GetType(CheckBox))
            If c IsNot Nothing AndAlso c.GetType Is GetType(CheckBox) Then
                CType(c, CheckBox).Checked = (sender Is lklTodos)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs on each right-click and sets the items from the current selection. Visibility of PDF
    ''' and copy is set after any hiding, so they follow their own flags even without permission to
    ''' operate. The selection is read without a sender, so the menu opens only when at least one
    ''' box is ticked.
    ''' </summary>
    Private Sub cmsImagen_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsImagen.Opening

        If Not permitirOperar Then
            For Each item In cmsImagen.Items
                CType(item, ToolStripItem).Visible = False
            Next
        End If
        btnVerPdf.Visible = permitirPDF
        btnCopiarImagenes.Visible = permitirCopiar

        Dim cant As Integer = getFotosSeleccionadas().Count
        If cant = 0 Then
            e.Cancel = True
        Else
            If permitirOperar Then
                ' Characteristics can be edited for a single photo only. Export needs at least one
                ' saved photo (id > 0) and, if nombreAutExportar is set, the user's permission;
                ' OrElse skips the permission check when the name is blank.
                btnModificarCaracteristicas.Enabled = cant = 1
                btnExportarFoto.Enabled = getFotosSeleccionadas().Exists(Function(x) x.id > 0) AndAlso (String.IsNullOrWhiteSpace(nombreAutExportar) OrElse ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, nombreAutExportar))

                ' Moving is offered only when a product is loaded, and it is enabled only for a
                ' single selection.
                btnMover.Visible = Cls.Producto.id > 0
                btnMover.Enabled = cant = 1
                ' Fills the move submenu now. With more than one photo ticked it does nothing, and
                ' the disabled button keeps its old items.
                btnMover_DropDownOpening(Nothing, Nothing)

                ' Both items can be enabled together: a mix of active and deactivated photos
                ' allows either action.
                btnReactivarFoto.Enabled = getFotosSeleccionadas().Exists(Function(x) x.vBaja)
                btnBajaFoto.Enabled = getFotosSeleccionadas().Exists(Function(x) Not x.vBaja)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Click handler for every part of a card. Only the left button toggles, so a right-click opens
    ''' the menu without changing the selection. A control without children hands the click to its
    ''' parent, one step at a time. A click on the size label or the picture reaches the card panel,
    ''' which then toggles every checkbox found beneath it, in practice the card's single checkbox.
    ''' </summary>
    Private Sub flpImagen_Click(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Dim control As Control = sender
            If Not control.HasChildren Then
                If control.Parent IsNot Nothing Then
                    flpImagen_Click(CType(sender, Control).Parent, e)
                End If
            Else
                For Each c As Control In getControles(control.Controls, "", GetType(CheckBox))
                    If c IsNot Nothing AndAlso c.GetType Is GetType(CheckBox) Then
                        CType(c, CheckBox).Checked = Not CType(c, CheckBox).Checked
                    End If
                Next
            End If
            control = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Recursive search through a control collection and all descendants. A non-empty nombre
    ''' matches names through ContienePalabras and ignores tipo. Otherwise a control matches only if
    ''' its runtime type is exactly tipo, so subclasses are not matched. With neither argument
    ''' nothing is collected.
    ''' </summary>
    Private Function getControles(ByVal lstC As IList, Optional nombre As String = "", Optional tipo As Type = Nothing) As List(Of Control)
        getControles = New List(Of Control)
        For Each obj In lstC
            If nombre <> "" Then
                If ContienePalabras(obj.Name, nombre) Then
                    getControles.Add(obj)
                End If
            ElseIf tipo IsNot Nothing AndAlso obj.GetType Is tipo Then
                getControles.Add(obj)
            End If
            ' The search also descends into controls that matched, so matches inside matches are
            ' returned too.
            If obj.HasChildren Then
                getControles.AddRange(getControles(obj.Controls, nombre, tipo))
            End If
        Next
    End Function

    ''' <summary>
    ''' Rebuilt on every opening. First come the two fixed items for observation and
    ''' characteristics, then one item per characteristic type among the active characteristics with
    ''' this form's prefix, in type order. Each item's Tag is the first characteristic of its type,
    ''' and btnModCaracteristica_Click uses it only for its type and label.
    ''' </summary>
    Protected Sub btnModificar_DropDownOpening(sender As Object, e As EventArgs) Handles btnModificar.DropDownOpening
        With btnModificar
            ' Clear also removes the two designer items, which is why they are added back right
            ' after.
            .DropDownItems.Clear()
            .DropDownItems.Add(btnModificarObservacion)
            .DropDownItems.Add(btnModificarCaracteristicas)
            For Each lstC In (From c In ClsEnumerados.Instancia.lstCaracteristicaActivas
                               Where c.vPrefijoOTipo.Trim.ToUpper = prefijoOTipo.Trim.ToUpper
                        Group By tipo = c.tipo Into Group
                        Order By tipo
                        Select Group.ToList).ToList
                Dim menu As New ToolStripMenuItem
                menu.Text = lstC.First.vTipoSinPrefijo
                ' Spaces become underscores so the menu name stays one word; the text keeps the
                ' spaces.
                menu.Name = "btnMod" & menu.Text.Replace(" ", "_")
                menu.Tag = lstC.First
                AddHandler menu.Click, AddressOf btnModCaracteristica_Click
                .DropDownItems.Add(menu)
            Next
        End With
    End Sub


    ''' <summary>
    ''' Requires exactly one selected photo. It sets Cls.Foto, which btnMover_Click later reads as
    ''' the origin, and lists the positions of the shown photos with the same owner, orden and
    ''' entidad, with the photo's own position disabled.
    ''' </summary>
    Private Sub btnMover_DropDownOpening(sender As Object, e As EventArgs) Handles btnMover.DropDownOpening
        If getFotosSeleccionadas().Count = 1 Then
            btnMover.DropDownItems.Clear()
            Cls.Foto = getFotosSeleccionadas().First
            ' Only the positions the filter shows are offered, as numbered by DibujarImagenes.
            Dim baja As Nullable(Of Boolean) = cbxBaja.SelectedValue

            If Cls.Producto.id > 0 Then
                For Each foto In (From x In Cls.lstFotosTodas
                                  Where x.producto_id = Cls.Foto.producto_id And
                                      x.orden_id = Cls.Foto.orden_id And
                                      x.entidad_id = Cls.Foto.entidad_id AndAlso
                                      (If(baja IsNot Nothing, x.vBaja = baja, True)) AndAlso x.EstadoFila <> "D"
                                  Order By x.nro_orden).ToList

                    ' Text and Tag are the target position. btnMover_Click reads the Tag with
                    ' IsNumeric and CInt.
                    Dim menu As New ToolStripMenuItem
                    menu.Text = foto.nro_orden
                    menu.Name = "btnMover" & foto.id & "_" & foto.nro_orden
                    menu.Tag = foto.nro_orden
                    menu.Enabled = Not foto.nro_orden = Cls.Foto.nro_orden
                    AddHandler menu.Click, AddressOf btnMover_Click
                    btnMover.DropDownItems.Add(menu)
                Next
            ElseIf Cls.Rubro.id > 0 Then
                For Each foto In (From x In Cls.lstFotosTodas
                                  Where x.rubro_id = Cls.Foto.rubro_id And
                                      x.orden_id = Cls.Foto.orden_id And
                                      x.entidad_id = Cls.Foto.entidad_id AndAlso
                                      (If(baja IsNot Nothing, x.vBaja = baja, True)) AndAlso x.EstadoFila <> "D"
                                  Order By x.nro_orden).ToList

                    Dim menu As New ToolStripMenuItem
                    menu.Text = foto.nro_orden
                    menu.Name = "btnMover" & foto.id & "_" & foto.nro_orden
                    menu.Tag = foto.nro_orden
                    menu.Enabled = Not foto.nro_orden = Cls.Foto.nro_orden
                    AddHandler menu.Click, AddressOf btnMover_Click
                    btnMover.DropDownItems.Add(menu)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unsaved photos (id 0) cannot be opened, and a message says so. For saved ones a new viewer
    ''' opens on the clicked photo, with every saved photo in Cls.lstFotosTodas, regardless of the
    ''' cbxBaja filter.
    ''' </summary>
    Private Sub pbxImagen_DoubleClick(sender As Object, e As EventArgs)
        If sender IsNot Nothing AndAlso sender.GetType Is GetType(PictureBox) AndAlso CType(sender, PictureBox).Tag.GetType Is GetType(foto) Then
            With CType(sender, PictureBox)
                If CType(.Tag, foto).id = 0 Then
                    MessageBox.Show("Debe guardar los cambios para poder ver el contenido del archivo.")
                Else
                    If frmImg IsNot Nothing AndAlso frmImg.Visible Then
                        frmImg.Close()
                    End If
                    frmImg = New FrmImagen(Cls.lstFotosTodas.FindAll(Function(x) x.id > 0), .Tag, True)
                    frmImg.Show()
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Imports into the product when one is saved or new, otherwise into a saved or new rubro. When
    ''' the import reports success, the shown list becomes the owner's photo list, the owners are
    ''' refreshed if persisting, the grid is redrawn and the event is raised. TopMost is off during
    ''' the import so windows opened meanwhile are not covered.
    ''' </summary>
    Private Sub btnImportar_Click(sender As Object, e As EventArgs) Handles btnImportar.Click
        If Cls.Producto.id > 0 Or
          Cls.Producto.EstadoFila = "N" Then
            topMost = False
            If Cls.ImportarImagenesProducto(Cls.Producto, persistir) Then
                Cls.lstFotosTodas = Cls.Producto.lst_Foto
                If persistir Then
                    Cls.RefrescarObjetos(Cls.lstProducto)
                End If
                DibujarImagenes()
                RaiseEvent DatosActualizados(Cls.lstProducto, "Imágenes Importadas")
            End If
            topMost = True
        ElseIf Cls.Rubro.id > 0 Or
          Cls.Rubro.EstadoFila = "N" Then
            topMost = False
            If Cls.ImportarImagenesRubro(Cls.Rubro, persistir) Then
                Cls.lstFotosTodas = Cls.Rubro.lstFoto
                If persistir Then
                    Cls.RefrescarObjetos(Cls.lstRubro)
                End If
                DibujarImagenes()
                RaiseEvent DatosActualizadosR(Cls.lstRubro, "Imágenes Importadas")
            End If
            topMost = True
        End If
    End Sub


    ''' <summary>
    ''' Works on exactly one photo, with cmsImagen.Parent as the fallback sender. After a successful
    ''' change it redraws and raises the event for the current mode; unlike the other editors it
    ''' does not call RefrescarObjetos here.
    ''' </summary>
    Public Overridable Sub btnModificarCaracteristicas_Click(sender As Object, e As EventArgs) Handles btnModificarCaracteristicas.Click
        Dim fotos As List(Of foto) = getFotosSeleccionadas(cmsImagen.Parent)
        If fotos.Count = 1 Then
            If Cls.ModificarCaracteristicas(fotos.First, prefijoOTipo, persistir) Then
                DibujarImagenes()
                If Cls.Producto.id > 0 Then
                    RaiseEvent DatosActualizados(Cls.lstProducto, "Modificacion de Características")
                ElseIf Cls.Rubro.id > 0 Then
                    RaiseEvent DatosActualizadosR(Cls.lstRubro, "Modificacion de Características")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sets one observation on all selected photos. Current observations are grouped trimmed and
    ''' case-insensitive; if they all fall into one group, its first original text is offered as the
    ''' starting value. "Frente" and "FRENTE " prefill "Frente", while "Frente" and "Dorso" start
    ''' empty.
    ''' </summary>
    Public Overridable Sub btnModificarObservacion_Click(sender As Object, e As EventArgs) Handles btnModificarObservacion.Click
        Dim lstObs As New List(Of String)
        Dim fotos As List(Of foto) = getFotosSeleccionadas(cmsImagen.Parent)
        Dim cantF As Integer = fotos.Count
        If cantF > 0 Then
            lstObs = (From foto In fotos
                           Select f = foto, obs = foto.observacion.Trim.ToUpper
                           Group By obs = obs Into Group
                           Select Group.First.f.observacion).ToList
        End If
        Dim obsInicial As String = ""
        If lstObs.Count = 1 Then
            obsInicial = lstObs.First
        End If

        topMost = False
        Dim frm As New modFunciones.FrmIngresar("Indique una descripción para las " & cantF & " fotos seleccionadas.", "Descripción", obsInicial)
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            If persistir Then
                ' The bar is sized for two steps per photo; the loop below advances one step per
                ' photo.
                Cls.AbrirBarraProgreso(cantF * 2)
            End If
            For Each foto As foto In fotos
                ' The input form returns the entered text in its Tag; each photo is marked "U" so
                ' it is saved as an update.
                foto.observacion = frm.Tag
                foto.EstadoFila = "U"
                Cls.AvanzarBarraProgreso()
            Next

            If persistir Then
                If Cls.PersistirFotos(fotos) Then
                    ' This branch tests lstProducto rather than Producto.id, so a free list of
                    ' several products also has its products refreshed.
                    If Cls.lstProducto.Count > 0 Then
                        Cls.RefrescarObjetos(Cls.lstProducto)
                        DibujarImagenes()
                        RaiseEvent DatosActualizados(Cls.lstProducto, "Modificacion de Descripción")
                    ElseIf Cls.lstRubro.Count > 0 Then
                        Cls.RefrescarObjetos(Cls.lstRubro)
                        DibujarImagenes()
                        RaiseEvent DatosActualizadosR(Cls.lstRubro, "Modificacion de Descripción")
                    End If
                End If
            Else
                ' Without persistence the change stays in memory, and no event is raised.
                DibujarImagenes()
            End If
        End If
        topMost = True
    End Sub

    ''' <summary>
    ''' Handler of the per-type items built by btnModificar_DropDownOpening. It offers the active
    ''' characteristics of that type, ordered by orden. On OK, each selected photo gets its current
    ''' characteristics of that type marked "D" and one new "N" row with the chosen one, so each
    ''' photo keeps a single value per type. A photo with colour Red set to Blue gets its Red row
    ''' marked "D" and a Blue row added.
    ''' </summary>
    Public Sub btnModCaracteristica_Click(sender As Object, e As EventArgs)
        If sender.tag IsNot Nothing AndAlso sender.tag.GetType Is GetType(caracteristica) Then
            Dim carac As caracteristica = sender.tag
            Dim btnTexto As String = carac.vTipoSinPrefijo
            Dim blanco As String = ""
            Dim fotos As List(Of foto) = getFotosSeleccionadas(sender)
            Dim cantF As Integer = fotos.Count
            Dim lstO As List(Of caracteristica) = (From x In ClsEnumerados.Instancia.lstCaracteristicaActivas.FindAll(Function(x) x.tipo.Trim.ToUpper = carac.tipo.Trim.ToUpper) Order By x.orden).ToList

            topMost = False
            Dim frm As New modFunciones.FrmIngresar("Indicar: " & btnTexto & " para las " & cantF & " fotos seleccionadas.", btnTexto, lstO, "id", "descripcion", blanco)
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim carSel As caracteristica = frm.Tag
                Cls.AbrirBarraProgreso(cantF * 2)
                For Each foto As foto In fotos
                    For Each fc In foto.lstFotoCaracteristica.FindAll(Function(x) x.Caracteristica.tipo.Trim.ToUpper = carSel.tipo.Trim.ToUpper)
                        fc.EstadoFila = "D"
                    Next

                    Dim nueC As New foto_caracteristica
                    ' The new row takes the photo's id, which is 0 for a photo that has not been
                    ' saved yet.
                    nueC.foto_id = foto.id
                    nueC.caracteristica_id = carSel.id
                    nueC.EstadoFila = "N"
                    foto.lstFotoCaracteristica.Add(nueC)
                    foto.EstadoFila = "U"
                    Cls.AvanzarBarraProgreso()
                Next

                If persistir Then
                    If Cls.PersistirFotos(fotos) Then
                        If Cls.Producto.id > 0 Then
                            Cls.RefrescarObjetos(Cls.lstProducto)
                            ' After a save the shown list is rebuilt from the refreshed owners'
                            ' photo lists, so the redraw uses the refreshed objects.
                            Cls.lstFotosTodas = Nothing
                            For Each p In Cls.lstProducto
                                Cls.lstFotosTodas.AddRange(p.lst_Foto)
                            Next
                            DibujarImagenes()
                            RaiseEvent DatosActualizados(Cls.lstProducto, "Modificacion de " & btnTexto)
                        ElseIf Cls.Rubro.id > 0 Then
                            Cls.RefrescarObjetos(Cls.lstRubro)
                            Cls.lstFotosTodas = Nothing
                            For Each p In Cls.lstRubro
                                Cls.lstFotosTodas.AddRange(p.lstFoto)
                            Next
                            DibujarImagenes()
                            RaiseEvent DatosActualizadosR(Cls.lstRubro, "Modificacion de " & btnTexto)
                        End If
                    End If
                Else
                    DibujarImagenes()
                    ' The bar is opened whatever persistir is; here, in the non-persisting path,
                    ' it is closed explicitly.
                    Cls.CerrarBarraProgreso()
                End If
            End If
            topMost = True
        End If
    End Sub


    ''' <summary>
    ''' Expects a ToolStripButton whose Tag is a foto_caracteristica and whose Name holds "btn"
    ''' followed by the additional field's name: "btnPeso" gives "Peso". The field's declared type
    ''' chooses the input form, the value is written with setAdicional, and the photos are persisted
    ''' whatever persistir is.
    ''' </summary>
    Private Sub btnModCampoAdicional_Click(sender As Object, e As EventArgs)
        If sender.tag IsNot Nothing AndAlso sender.tag.GetType Is GetType(foto_caracteristica) Then
            Dim fotoCarac As foto_caracteristica = sender.tag
            ' IndexOf finds the first "btn", so everything after it, including any later "btn",
            ' becomes the field name.
            Dim posi As Integer = CType(sender, ToolStripButton).Name.IndexOf("btn")
            If posi > -1 Then
                Dim nombreCampoAdic As String = CType(sender, ToolStripButton).Name.Substring(posi + 3)
                If Not String.IsNullOrWhiteSpace(nombreCampoAdic) Then
                    Dim fotos As List(Of foto) = getFotosSeleccionadas(sender)
                    Dim tipo As String = fotoCarac.Caracteristica.vTipoCampoAdic(nombreCampoAdic)
                    Dim texto As String = fotoCarac.Caracteristica.vTextoCampoAdic(nombreCampoAdic)
                    Dim valor As String = fotoCarac.vValorCampoAdic(nombreCampoAdic)
                    Dim frm As FrmIngresar
                    ' Each simple type passes its own character code to FrmIngresar. LOGICO offers
                    ' a three-entry list whose first entry is an unset placeholder. ENUMERADO
                    ' offers the values listed by the characteristic.
                    Select Case tipo.Trim.ToUpper
                        Case "NUMERO"
                            frm = New FrmIngresar("Indicar: " & texto, texto, valor, "D"c)
                        Case "TEXTO"
                            frm = New FrmIngresar("Indicar: " & texto, texto, valor, "S"c)
                        Case "TEXTO LARGO"
                            frm = New FrmIngresar("Indicar: " & texto, texto, valor, "V"c)
                        Case "FECHA"
                            frm = New FrmIngresar("Indicar: " & texto, texto, valor, "F"c)
                        Case "LOGICO"
                            Dim lstS As New List(Of datoBooleano)
                            lstS.Add(New datoBooleano(Nothing, "(Indicar...)"))
                            lstS.Add(New datoBooleano(True, "Sí"))
                            lstS.Add(New datoBooleano(False, "No"))
                            frm = New FrmIngresar("Indicar: " & texto, texto, lstS, "id", "valor", valor)
                        Case "ENUMERADO"
                            Dim lstO As List(Of String) = fotoCarac.Caracteristica.vEnumeradoCampoAdic(nombreCampoAdic)
                            frm = New FrmIngresar("Indicar: " & texto, texto, lstO, "", "", valor)
                    End Select

                    topMost = False
                    If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Cls.AbrirBarraProgreso(1)
                        fotoCarac.EstadoFila = "U"
                        ' Both the characteristic row and its photo are marked "U", so the photo
                        ' is included as changed when persisted.
                        fotoCarac.Foto.EstadoFila = "U"
                        fotoCarac.setAdicional(foto_caracteristica.vNombreAdicCampo & nombreCampoAdic, frm.Tag)
                        If Cls.PersistirFotos(fotos) Then
                            If Cls.Producto.id > 0 Then
                                Cls.RefrescarObjetos(Cls.lstProducto)
                                Cls.lstFotosTodas = Nothing
                                For Each p In Cls.lstProducto
                                    Cls.lstFotosTodas.AddRange(p.lst_Foto)
                                Next
                                DibujarImagenes()
                                RaiseEvent DatosActualizados(Cls.lstProducto, "Modificacion de " & texto)
                            ElseIf Cls.Rubro.id > 0 Then
                                Cls.RefrescarObjetos(Cls.lstRubro)
                                Cls.lstFotosTodas = Nothing
                                For Each p In Cls.lstRubro
                                    Cls.lstFotosTodas.AddRange(p.lstFoto)
                                Next
                                DibujarImagenes()
                                RaiseEvent DatosActualizadosR(Cls.lstRubro, "Modificacion de " & texto)
                            End If
                        End If
                    End If
                    topMost = True

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves Cls.Foto, set when the move submenu opened, to the position in the clicked item's Tag,
    ''' shifting the photos between the old and new positions by one.
    ''' </summary>
    Private Sub btnMover_Click(sender As Object, e As EventArgs)
        If sender.tag IsNot Nothing AndAlso IsNumeric(sender.tag) Then
            Dim numero As Integer = 1
            Dim nuevoUbicacion As Integer = CInt(sender.tag)
            Dim origen As Integer = Cls.Foto.nro_orden
            ' The query is turned into a list before the loop starts, so the loop follows the old
            ' order even while nro_orden is being rewritten. numero tracks the old position and
            ' drops back by one once the moved photo has been passed. The loop runs over the
            ' photos the filter shows, the ones DibujarImagenes numbered; hidden ones keep theirs.
            Dim baja As Nullable(Of Boolean) = cbxBaja.SelectedValue
            For Each foto In (From x In Cls.lstFotosTodas Where (If(baja IsNot Nothing, x.vBaja = baja, True)) AndAlso x.EstadoFila <> "D" Order By x.nro_orden).ToList
                ' Photos before both positions are left alone. Example, five photos, moving 2 to
                ' 4: photo 1 is untouched; photo 2 becomes 4; photo 3 becomes 2; photo 4 becomes
                ' 3; photo 5 stays 5. Moving 4 to 2 gives 3, 4, 2 for the photos that were at 2, 3
                ' and 4.
                If foto.nro_orden >= origen Or foto.nro_orden >= nuevoUbicacion Then
                    If foto.nro_orden = origen Then
                        foto.nro_orden = nuevoUbicacion
                        numero -= 1
                        foto.EstadoFila = "U"
                    ElseIf foto.nro_orden = nuevoUbicacion Then
                        ' When moving up, numero equals the target as it is reached and is bumped
                        ' once to leave that slot for the moved photo. The second test avoids an
                        ' extra bump in that case; when moving down, the extra bump makes up for
                        ' the earlier decrement.
                        If numero = nuevoUbicacion Then
                            numero += 1
                        End If
                        foto.nro_orden = numero
                        If numero <> nuevoUbicacion + 1 Then
                            numero += 1
                        End If
                        foto.EstadoFila = "U"
                    Else
                        foto.nro_orden = numero
                        foto.EstadoFila = "U"
                    End If
                End If
                numero += 1
            Next

            topMost = False
            If persistir Then
                ' The whole shown list is persisted, not just the moved photos, and the bar is
                ' sized to its count.
                Cls.AbrirBarraProgreso(Cls.lstFotosTodas.Count)
                If Cls.PersistirFotos(Cls.lstFotosTodas) Then
                    If Cls.Producto.id > 0 Then
                        Cls.RefrescarObjetos(Cls.lstProducto)
                        DibujarImagenes()
                        RaiseEvent DatosActualizados(Cls.lstProducto, "Modificacion de orden")
                    ElseIf Cls.Rubro.id > 0 Then
                        Cls.RefrescarObjetos(Cls.lstRubro)
                        DibujarImagenes()
                        RaiseEvent DatosActualizadosR(Cls.lstRubro, "Modificacion de orden")

                    End If
                End If
            Else
                DibujarImagenes()
            End If
            topMost = True

        End If
    End Sub


    ''' <summary>
    ''' Shared by the deactivate and reactivate items; the action depends on which item is the
    ''' sender. Only photos whose state differs change. Deactivated photos all get the same
    ''' timestamp from ClsMain.FechaHora. Reactivation resets fecha_baja to the default value for
    ''' its type from dbCOLUMNS.getDefaultValue.
    ''' </summary>
    Public Overridable Sub btnBajaFoto_Click(sender As Object, e As EventArgs) Handles btnBajaFoto.Click, btnReactivarFoto.Click

        Dim fotos As List(Of foto) = getFotosSeleccionadas(sender)
        Dim cantF As Integer = fotos.Count()
        Dim baja As Boolean = sender Is btnBajaFoto
        topMost = False
        If MessageBox.Show("¿Está seguro de que desea " & IIf(baja, "dar de baja", "reactivar") & " las " & cantF & " imágenes seleccionadas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            If persistir Then
                Cls.AbrirBarraProgreso(cantF * 2)
            End If
            Dim fBaja As DateTime = ClsMain.FechaHora
            For Each foto As foto In fotos
                If baja Then
                    If Not foto.vBaja Then
                        foto.fecha_baja = fBaja
                        foto.EstadoFila = "U"
                        foto.FotoDadaDeBaja = True
                    End If
                Else
                    If foto.vBaja Then
                        foto.fecha_baja = dbCOLUMNS.getDefaultValue(foto.fecha_baja.GetType)
                        foto.EstadoFila = "U"
                        ' A photo deactivated and reactivated again before saving just clears
                        ' FotoDadaDeBaja; only a photo that was already deactivated gets
                        ' FotoReactivada.
                        If foto.FotoDadaDeBaja Then
                            foto.FotoDadaDeBaja = False
                        Else
                            foto.FotoReactivada = True
                        End If
                    End If
                End If
                Cls.AvanzarBarraProgreso()
            Next

            If persistir Then
                If Cls.PersistirFotos(fotos) Then
                    If Cls.Producto.id > 0 Then
                        Cls.RefrescarObjetos(Cls.lstProducto)
                        DibujarImagenes()
                        ' IIf chooses the event text from the same flag that chose the action.
                        RaiseEvent DatosActualizados(Cls.lstProducto, IIf(baja, "Baja de Imágenes", "Reactivación de Imágenes"))
                    ElseIf Cls.Rubro.id > 0 Then
                        Cls.RefrescarObjetos(Cls.lstRubro)
                        DibujarImagenes()
                        RaiseEvent DatosActualizadosR(Cls.lstRubro, IIf(baja, "Baja de Imágenes", "Reactivación de Imágenes"))
                    End If
                End If
            Else
                DibujarImagenes()
            End If

        End If
        topMost = True
    End Sub


    ''' <summary>
    ''' Marks the selected photos "D", which every query in this form skips, then persists if
    ''' required and redraws.
    ''' </summary>
    Public Overridable Sub btnEliminarFoto_Click(sender As Object, e As EventArgs) Handles btnEliminarFoto.Click

        Dim fotos As List(Of foto) = getFotosSeleccionadas(sender)
        Dim cantF As Integer = fotos.Count
        topMost = False
        If MessageBox.Show("¿Está seguro de que desea eliminar las " & cantF & " imágenes seleccionadas? Esta acción no puede deshacerse.", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            If persistir Then
                Cls.AbrirBarraProgreso(cantF * 2)
            End If
            For Each foto In fotos
                foto.EstadoFila = "D"
                Cls.AvanzarBarraProgreso()
            Next

            If persistir Then
                If Cls.PersistirFotos(fotos) Then
                    If Cls.Producto.id > 0 Then
                        Cls.RefrescarObjetos(Cls.lstProducto)
                    ElseIf Cls.Rubro.id > 0 Then
                        Cls.RefrescarObjetos(Cls.lstRubro)
                    End If
                    DibujarImagenes()
                End If
            Else
                DibujarImagenes()
            End If

            ' Unlike the other editors, this event is raised whether or not persistir is set, so
            ' the caller also learns of deletions kept only in memory.
            If Cls.Producto.id > 0 Then
                RaiseEvent DatosActualizados(Cls.lstProducto, "Eliminación de imágenes")
            ElseIf Cls.Rubro.id > 0 Then
                RaiseEvent DatosActualizadosR(Cls.lstRubro, "Eliminación de imágenes")
            End If
        End If
        topMost = True

    End Sub

    ''' <summary>
    ''' Downloads the selected photos through Cls. The menu enables this item only when a saved
    ''' photo is selected and export is allowed.
    ''' </summary>
    Public Sub btnExportarFoto_Click(sender As Object, e As EventArgs) Handles btnExportarFoto.Click
        Dim fotos As List(Of foto) = getFotosSeleccionadas(sender)
        If fotos.Count > 0 Then
            topMost = False
            Cls.DescargarImagenes(fotos)
            topMost = True
        End If
    End Sub

    ''' <summary>
    ''' Takes only ticked photos, with no sender fallback, saved or not, and hands them to the
    ''' caller through ImagenesCopiadas.
    ''' </summary>
    Private Sub btnCopiarImagenes_Click(sender As Object, e As EventArgs) Handles btnCopiarImagenes.Click
        Dim fotos As List(Of foto) = getFotosSeleccionadas()
        RaiseEvent ImagenesCopiadas(fotos)
    End Sub

    ''' <summary>
    ''' Opens a non-modal viewer with the saved (id &gt; 0) photos among those ticked.
    ''' </summary>
    Private Sub btnVerPdf_Click(sender As Object, e As EventArgs) Handles btnVerPdf.Click
        Dim frmPdf As New FrmPdfViewer(getFotosSeleccionadas().FindAll(Function(x) x.id > 0))
        frmPdf.Show()
    End Sub
End Class
