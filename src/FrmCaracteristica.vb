' Lists characteristic records from the shared ClsEnumerados list and edits the selected one,
' saving it through Cls.PreservarCaracteristica. Each constructor sets restriction fields (type,
' prefix, cardinality, selection mode, optional controls), and Load applies them to the combos,
' the grid and the layout before running the first search. Selecting a grid row copies the bound
' object into Cls.Caracteristica, and CargarCaracteristica fills the editors from it; btnGuardar
' writes the editors back, saves, resets the shared list and searches again. CerrarTodo switches
' between a browse state and an edit state. In selection mode the editor is collapsed and Aceptar
' returns the selected rows in Tag with DialogResult OK.
Imports modEntities
Imports modFunciones
Imports modPermisos
Public Class FrmCaracteristica
    ''' <summary>
    ''' Holds the entity being shown or edited (Caracteristica) and the picker result
    ''' (lstCaracteristica); every editor reads from and writes to it.
    ''' </summary>
    Private Cls As New ClsCaracteristica
    ''' <summary>
    ''' When True the form works as a picker: editor collapsed, grid multi-select, double-click
    ''' accepts, and the state filter combo is hidden.
    ''' </summary>
    Private modoSeleccion As Boolean = False
    ''' <summary>
    ''' When not empty, restricts the type combo and the grid to exactly this type and hides the
    ''' type column and panel.
    ''' </summary>
    Private soloTipo As String = ""
    ''' <summary>
    ''' Compared with caracteristica.getPrefijo and vPrefijoTipo; Load makes sure it ends with a dot
    ''' before use.
    ''' </summary>
    Private soloPrefijo As String = ""
    ''' <summary>
    ''' When not empty, cardinality is fixed: the combo holds only the matching entry (trimmed,
    ''' case-insensitive), and its panel and column are hidden.
    ''' </summary>
    Private soloCardinalidad As String = ""

    ''' <summary>
    ''' The grid's default cell colors are captured in Load so pintarGrilla can reset every row to
    ''' them.
    ''' </summary>
    Private backColorCelda As Color
    Private foreColorCelda As Color
    Private selForeColCelda As Color
    Private selBackColCelda As Color

    ''' <summary>
    ''' Names of optional panels and columns to keep, compared trimmed and case-insensitive against
    ''' their Tag. Only the last constructor fills it, so with the other constructors every tagged
    ''' panel and column is removed.
    ''' </summary>
    Private lstCtrl As New List(Of String)

    ''' <summary>
    ''' Set by Load when the requested type or prefix has no configured types; Shown checks it and
    ''' closes the form.
    ''' </summary>
    Private cerrar As Boolean = False
    Private caracteristicaRelacionada As modEntities.caracteristica
    ''' <summary>
    ''' When False, the grid hides any row that another row in the same result points to as its
    ''' related characteristic.
    ''' </summary>
    Private mostrarCaracteristicarRelacionadas As Boolean = True


    ''' <summary>
    ''' Leaves ClsVariablesSesion.Instancia as it is.
    ''' </summary>
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Replaces the shared ClsVariablesSesion.Instancia, so any code that reads Instancia
    ''' afterwards sees this session.
    ''' </summary>
    Public Sub New(ClsVariablesSesion As modEntities.ClsVariablesSesion)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        modEntities.ClsVariablesSesion.Instancia = ClsVariablesSesion
    End Sub

    ''' <summary>
    ''' Picker constructor; an empty soloTipo keeps the field at "", meaning no type restriction.
    ''' </summary>
    Public Sub New(ClsVariablesSesion As modEntities.ClsVariablesSesion,
                   modoSeleccion As Boolean, Optional ByVal soloTipo As String = "",
                   Optional verCarcacteristicasRelacionadas As Boolean = True)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        modEntities.ClsVariablesSesion.Instancia = ClsVariablesSesion
        Me.modoSeleccion = modoSeleccion
        ' The form's Name changes only in selection mode.
        If modoSeleccion Then
            Me.Name = "DlgCaracteristica"
        End If
        If soloTipo <> "" Then
            Me.soloTipo = soloTipo
        End If
        Me.mostrarCaracteristicarRelacionadas = verCarcacteristicasRelacionadas

    End Sub

    ''' <summary>
    ''' Browse-mode constructor restricted to a type prefix, e.g. "ventas" becomes "VENTAS.".
    ''' </summary>
    Public Sub New(ClsVariablesSesion As modEntities.ClsVariablesSesion, prefijoTipo As String)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        modEntities.ClsVariablesSesion.Instancia = ClsVariablesSesion
        modoSeleccion = False
        If prefijoTipo.EndsWith(".") = False Then
            prefijoTipo &= "."
        End If
        soloPrefijo = prefijoTipo.ToUpper
    End Sub

    ''' <summary>
    ''' Does not set ClsVariablesSesion.Instancia, so it relies on an earlier assignment. Blank
    ''' arguments leave their restriction empty; the prefix is stored as given, not upper-cased.
    ''' </summary>
    Public Sub New(modoSeleccion As Boolean, controlesAMostrar As String, prefijo As String, soloTipo As String, cardinalidad As String)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.modoSeleccion = modoSeleccion
        If modoSeleccion Then
            Me.Name = "DlgCaracteristica"
        End If
        If Not String.IsNullOrWhiteSpace(soloTipo) Then
            Me.soloTipo = soloTipo
        End If
        If Not String.IsNullOrWhiteSpace(prefijo) Then
            Me.soloPrefijo = prefijo
        End If
        If Not String.IsNullOrWhiteSpace(cardinalidad) Then
            Me.soloCardinalidad = cardinalidad
        End If

        ' controlesAMostrar is comma separated, e.g. "ORDEN, color" registers "ORDEN" and "color".
        ' Calling Split on Nothing throws, so an empty string is the way to pass no controls.
        For Each ctrl As String In controlesAMostrar.Split(",")
            MostrarControl(ctrl.Trim)
        Next

    End Sub


    ''' <summary>
    ''' Stays True until Load finishes, so the searches fired by setting combo data sources and
    ''' values return early. If Load exits because the type is not configured, it stays True and no
    ''' search ever runs.
    ''' </summary>
    Private iniciando As Boolean = True

    ''' <summary>
    ''' The order matters: style, capture cell colors, fill combos under the restrictions, trim
    ''' optional controls, and only then leave iniciando and run the first search.
    ''' </summary>
    Private Sub FrmCaracteristica_Load(sender As Object, e As EventArgs) Handles Me.Load

        modEstilos.ClsEstilo.AplicarEstilo(Me, modEntities.ClsVariablesSesion.Instancia)

        Me.WindowState = FormWindowState.Normal

        ' Read after AplicarEstilo so the styled colors, not the designer ones, are restored per
        ' row.
        backColorCelda = dgvCaracteristicas.DefaultCellStyle.BackColor
        selBackColCelda = dgvCaracteristicas.DefaultCellStyle.SelectionBackColor
        foreColorCelda = dgvCaracteristicas.DefaultCellStyle.ForeColor
        selForeColCelda = dgvCaracteristicas.DefaultCellStyle.SelectionForeColor

        ' Only the designer columns are shown, so AdecuarControlesAMostrar can remove them by Tag.
        dgvCaracteristicas.AutoGenerateColumns = False

        btnCampo.Image = My.Resources.Resources.add
        cbxTipo.DataSource = ClsEnumerados.Instancia.lstTiposCaracteristicas

        If soloTipo <> "" Then
            ' Exact match; if the type is not in the configured list the combo ends up empty and
            ' the check below stops loading.
            cbxTipo.DataSource = ClsEnumerados.Instancia.lstTiposCaracteristicas.FindAll(Function(x) x = soloTipo).ToList

            Me.Text = soloTipo

            colTipo.Visible = False
            pnlCtrlTipo.Visible = False
            gbxCaracteristica.Text = soloTipo

            If cbxTipo.Items.Count = 0 Then
                MessageBox.Show("No está configurado el tipo """ & soloTipo & """. Consulte con el administrador del sistema.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cerrar = True
                ' Leaving here skips everything below, including the first search; the Shown
                ' handler then closes the form.
                Exit Sub
            End If
        Else
            pnlCtrlTipo.Visible = True

            If Not String.IsNullOrWhiteSpace(soloPrefijo) Then
                ' Needed because the last constructor stores the prefix without adding the dot.
                If soloPrefijo.EndsWith(".") = False Then
                    soloPrefijo &= "."
                End If
                cbxTipo.DataSource = ClsEnumerados.Instancia.lstTiposCaracteristicas.FindAll(Function(x) caracteristica.getPrefijo(x) = soloPrefijo).ToList

                ' Title example: "VENTAS." gives "Características VENTAS ".
                Me.Text = "Características " & soloPrefijo.Replace(".", " ")

                If cbxTipo.Items.Count = 0 Then
                    MessageBox.Show("No están configurados los tipos para """ & soloPrefijo & """. Consulte con el administrador del sistema.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cerrar = True
                    Exit Sub
                End If
            End If

        End If
        cbxAjustaAncho(cbxTipo)

        ' Items map Nothing to all, False to active and True to deactivated; the search compares
        ' SelectedValue with each row's baja.
        With cbxBusBaja
            .ValueMember = "id"
            .DisplayMember = "valor"
            Dim estados As New List(Of datoBooleano)
            estados.Add(New datoBooleano(Nothing, "Todos"))
            estados.Add(New datoBooleano(False, "Activos"))
            estados.Add(New datoBooleano(True, "Dados de Baja"))
            .DataSource = estados
            ' Defaults to active rows. In selection mode the combo is hidden below but this value
            ' still filters, so a picker lists only active records.
            .SelectedValue = False
            FuncUtiles.cbxAjustaAncho(cbxBusBaja)
            .Visible = IIf(modoSeleccion, False, True)
        End With

        cbxCardinalidad.DataSource = ClsEnumerados.Instancia.lstCardinalidadCaracteristicas
        FuncUtiles.cbxAjustaAncho(cbxCardinalidad)

        If Not String.IsNullOrWhiteSpace(soloCardinalidad) Then
            ' Trimmed, case-insensitive match; setting Text afterwards selects that single entry.
            cbxCardinalidad.DataSource = ClsEnumerados.Instancia.lstCardinalidadCaracteristicas.Where(Function(cc)
                                                                                                         Return cc.Trim.ToUpper = soloCardinalidad.Trim.ToUpper
                                                                                                     End Function).ToList
            cbxCardinalidad.Text = soloCardinalidad
            pnlCtrlCardinalidad.Visible = False
            colCardinalidad.Visible = False
        Else
            pnlCtrlCardinalidad.Visible = True
            colCardinalidad.Visible = True
        End If


        ' Data types offered for extra fields; CargarCampo needs this list bound because it sets
        ' SelectedIndex to 0.
        cbxTipoCampo.DataSource = caracteristica.vTiposDatosCamposAdic
        cbxAjustaAncho(cbxTipoCampo)

        CargarCampo("")

        ' Runs before the first search so removed columns are never painted.
        AdecuarControlesAMostrar()

        iniciando = False
        ' Only when the form stays open: apply the mode, enter browse state, search, and focus the
        ' search box.
        If cerrar = False Then
            AdecuarModo()
            CerrarTodo(True)
            btnBuscar_Click(Nothing, Nothing)
            txtBuscar.Control.Select()
        End If

        ' pnlCtrlImagen stays in the panel only when "IMAGEN" was requested; this checkbox's
        ' visibility later decides whether the "visualiza" flag is read and written.
        If flpControles.Controls.Contains(pnlCtrlImagen) Then
            ckbVisualizarImagen.Visible = True
        Else
            ckbVisualizarImagen.Visible = False
        End If

        ' The related-characteristic and group combos are filled only when the group panel was
        ' kept.
        If pnlCtrlgrupo.Visible Then
            CargarCaracteristicaRelacionada(False)
            CargarGrupos(False)
        End If

    End Sub

    ''' <summary>
    ''' Binds the groups offered by the entity; a row's group is stored as text and is selected by
    ''' matching it to an item's valor. "0" selects nothing, for empty groups or a new record.
    ''' </summary>
    Private Sub CargarGrupos(Optional cargarNuevo As Boolean = False)
        With cbxGrupo
            .DataSource = Cls.Caracteristica.vGrupos
            .DisplayMember = "valor"
            .ValueMember = "id"
            .AutoCompleteMode = AutoCompleteMode.Suggest
            .DropDownListElement.AutoCompleteSuggest = New CustomAutoCompleteSuggestHelper(cbxGrupo.DropDownListElement)
            ' Contains mode suggests items that hold the typed text anywhere, not only at the
            ' start.
            .DropDownListElement.AutoCompleteSuggest.SuggestMode = Telerik.WinControls.UI.SuggestMode.Contains
            cbxAjustaAnchoLista(cbxGrupo)

            If dgvCaracteristicas.CurrentRow IsNot Nothing Then
                Dim grupo = CType(dgvCaracteristicas.CurrentRow.DataBoundItem, caracteristica).grupo
                If String.IsNullOrWhiteSpace(grupo) Or cargarNuevo Then
                    cbxGrupo.SelectedValue = "0"
                Else
                    cbxGrupo.SelectedValue = Cls.Caracteristica.vGrupos.Find(Function(x) x.valor = grupo).id
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Builds the candidate list for the related characteristic: "SIN ESPECIFICAR" with id 0 first,
    ''' then the same filter as the search, minus the current row itself, ordered by type and then
    ''' orden.
    ''' </summary>
    Private Sub CargarCaracteristicaRelacionada(Optional cargarNueva As Boolean = False)

        If dgvCaracteristicas.CurrentRow IsNot Nothing Then
            Dim caracteristica = CType(dgvCaracteristicas.CurrentRow.DataBoundItem, caracteristica)

            Dim lstCar As New List(Of modEntities.caracteristica)

            Dim carDefault As New modEntities.caracteristica
            carDefault.id = 0
            carDefault.descripcion = "SIN ESPECIFICAR"
            lstCar.Add(carDefault)

            lstCar.AddRange(ClsEnumerados.Instancia.lstCaracteristica.Where(Function(c)
                                                                                Return ((txtBuscar.Text.Trim = "" Or
                                                                                             ContienePalabras(c.descripcion, txtBuscar.Text) Or
                                                                                             ContienePalabras(c.tipo, txtBuscar.Text)) And
                                                                                             (soloTipo = "" Or
                                                                                             c.tipo = soloTipo) And
                                                                                             (soloPrefijo = "" Or
                                                                                             c.vPrefijoTipo = soloPrefijo) And
                                                                                             (cbxBusBaja.SelectedValue Is Nothing OrElse
                                                                                             cbxBusBaja.SelectedValue = c.baja) And
                                                                                             (c.id <> caracteristica.id))

                                                                            End Function).OrderBy(Function(c) c.tipo).ThenBy(Function(c) c.orden).ToList)

            ' The combo is rebound only for a stored row (id above 0).
            If caracteristica.id > 0 Then
                With cbxCaracteristicaRelacionada
                    .DataSource = lstCar
                    .DisplayMember = "descripcion"
                    .ValueMember = "id"
                    .AutoCompleteMode = AutoCompleteMode.Suggest
                    .DropDownListElement.AutoCompleteSuggest = New CustomAutoCompleteSuggestHelper(cbxCaracteristicaRelacionada.DropDownListElement)
                    .DropDownListElement.AutoCompleteSuggest.SuggestMode = Telerik.WinControls.UI.SuggestMode.Contains
                    cbxAjustaAnchoLista(cbxCaracteristicaRelacionada)
                    If cargarNueva = False Then
                        ' Example: a row whose caracteristica_relacionada_id is 12 shows entry 12;
                        ' Exit Sub skips the reset to 0. With cargarNueva or no link, the combo
                        ' falls back to "SIN ESPECIFICAR".
                        If caracteristica.caracteristica_relacionada_id > 0 Then
                            cbxCaracteristicaRelacionada.SelectedValue = caracteristica.caracteristica_relacionada_id
                            Exit Sub
                        End If
                    End If

                    cbxCaracteristicaRelacionada.SelectedValue = 0
                End With
            End If
        End If

    End Sub

    ''' <summary>
    ''' Selection mode collapses the editor side of spcTodo, opens the second panel of spcArriba and
    ''' enables multi-select with the context menu; browse mode does the reverse.
    ''' </summary>
    Private Sub AdecuarModo()
        If modoSeleccion Then
            spcTodo.Panel2Collapsed = True
            spcArriba.Panel2Collapsed = False
            dgvCaracteristicas.MultiSelect = True
            dgvCaracteristicas.ContextMenuStrip = cmsCaracteristica
            colCardinalidad.Visible = False
        Else
            spcTodo.Panel2Collapsed = False
            spcArriba.Panel2Collapsed = True
            dgvCaracteristicas.MultiSelect = False
            dgvCaracteristicas.ContextMenuStrip = Nothing
        End If
    End Sub

    ''' <summary>
    ''' True puts the form in browse state (grid, search and action buttons enabled, editor locked);
    ''' False puts it in edit state (editor plus Guardar and Cancelar enabled).
    ''' </summary>
    Private Sub CerrarTodo(ByRef valor As Boolean)
        dgvCaracteristicas.Enabled = valor
        btnBuscar.Enabled = valor
        cbxBusBaja.Enabled = valor
        btnNuevo.Enabled = valor
        btnModificar.Enabled = valor
        btnEliminar.Enabled = valor
        ' Editing keeps the flag loaded from the row, so saving does not erase it.
        If valor Then ckbVisualizarImagen.Checked = False

        ' Locking the group box also disables its children, which is why the Validating handlers
        ' pass while browsing.
        gbxCaracteristica.Enabled = Not valor

        btnGuardar.Enabled = Not valor
        btnCancelar.Enabled = Not valor

        ' Returning to browse resets the extra-field editor to its placeholders.
        If valor Then CargarCampo("")

        If dgvCaracteristicas.CurrentRow IsNot Nothing Then
            If Not valor Then
                ' Preloaded system rows open for editing with the description locked, after
                ' warning the user.
                If CType(dgvCaracteristicas.CurrentRow.DataBoundItem, caracteristica).esPrecargadaSistema Then
                    MessageBox.Show("Algunos campos no pueden ser modificados (Usados por el sistema)", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtDescripcion.Enabled = False
                Else
                    txtDescripcion.Enabled = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs after every binding: fills the color and image cells, restores the captured default
    ''' colors and strikes out deactivated rows.
    ''' </summary>
    Private Sub pintarGrilla()
        For Each row As DataGridViewRow In dgvCaracteristicas.Rows
            If colColor.Visible Then
                ' The Contains check is needed because AdecuarControlesAMostrar may have removed
                ' the column from the grid.
                If dgvCaracteristicas.Columns.Contains(colColor) Then
                    row.Cells(colColor.Name).Value = CType(row.DataBoundItem, caracteristica).vSoloColor
                End If
            End If
            If colImagen.Visible Then
                If dgvCaracteristicas.Columns.Contains(colImagen) Then
                    row.Cells(colImagen.Name).Value = CType(row.DataBoundItem, caracteristica).vSoloImagen
                End If
            End If

            With row.DefaultCellStyle
                .BackColor = backColorCelda
                .SelectionBackColor = selBackColCelda
                .ForeColor = foreColorCelda
                .SelectionForeColor = selForeColCelda
            End With

            Dim estiloFuente As FontStyle = FontStyle.Regular
            If CType(row.DataBoundItem, caracteristica).baja Then
                estiloFuente = FontStyle.Strikeout
            End If

            If dgvCaracteristicas.Font IsNot Nothing Then
                ' A new Font is created per row from the grid font with the chosen style.
                row.DefaultCellStyle.Font = New Font(dgvCaracteristicas.Font, estiloFuente)
            End If
        Next
    End Sub

    Private Sub MostrarControl(ctrl As Control)
        If TypeOf ctrl.Tag Is String Then
            MostrarControl(CStr(ctrl.Tag))
        End If
    End Sub

    ''' <summary>
    ''' Ignores names already present, compared trimmed and case-insensitive; the name is stored as
    ''' given.
    ''' </summary>
    Private Sub MostrarControl(nombreCtrl As String)
        If lstCtrl.Exists(Function(x) x.ToUpper.Trim = nombreCtrl.ToUpper.Trim) = False Then
            lstCtrl.Add(nombreCtrl)
        End If
    End Sub

    ''' <summary>
    ''' Tags link each optional column and panel to a name in lstCtrl; CAMPOS, GRUPO and
    ''' AUTORIZACION have only a panel.
    ''' </summary>
    Private Sub InicializarControlesAMostrar()
        colOrden.Tag = "ORDEN"
        colColor.Tag = "COLOR"
        colImagen.Tag = "IMAGEN"
        colRecordatorio.Tag = "RECORDATORIO"
        colDetalle.Tag = "DETALLE"

        pnlCtrlOrden.Tag = "ORDEN"
        pnlCtrlColor.Tag = "COLOR"
        pnlCtrlImagen.Tag = "IMAGEN"
        pnlCtrlRecordatorio.Tag = "RECORDATORIO"
        pnlCtrlDetalle.Tag = "DETALLE"
        pnlCtrlCampo.Tag = "CAMPOS"
        pnlCtrlgrupo.Tag = "GRUPO"
        pnlCtrlAutorizacion.Tag = "AUTORIZACION"
    End Sub

    ''' <summary>
    ''' Removes every tagged panel whose tag was not requested, then shrinks the editor area by the
    ''' height left free.
    ''' </summary>
    Private Sub AdecuarControlesAMostrar()
        InicializarControlesAMostrar()

        Dim bottom As Integer = 0
        ' Iterates over a ToList snapshot because controls are removed from the same collection
        ' inside the loop.
        For Each ctrl As Control In flpControles.Controls.Cast(Of Object).ToList
            If ctrl.Tag IsNot Nothing AndAlso TypeOf ctrl.Tag Is String AndAlso Not String.IsNullOrWhiteSpace(ctrl.Tag) Then
                If lstCtrl.Exists(Function(x) x.ToUpper.Trim = CStr(ctrl.Tag).ToUpper.Trim) = False Then
                    flpControles.Controls.Remove(ctrl)
                Else
                    If ctrl.Bottom > bottom Then
                        bottom = ctrl.Bottom
                    End If
                End If
            Else
                If ctrl.Bottom > bottom Then
                    bottom = ctrl.Bottom
                End If
            End If
        Next
        ' Example: panel height 400, lowest kept control ending at 250 and a bottom margin of 3
        ' move the splitter by 147.
        spcTodo.SplitterDistance += flpControles.Height - bottom - gbxCaracteristica.Margin.Bottom

        ' Columns without a Tag are always kept; tagged ones follow the same rule as the panels.
        For Each col As DataGridViewColumn In dgvCaracteristicas.Columns.Cast(Of Object).ToList
            If Not col.Tag Is Nothing Then
                If lstCtrl.Exists(Function(x) x.ToUpper.Trim = CStr(col.Tag).ToUpper.Trim) = False Then
                    dgvCaracteristicas.Columns.Remove(col)
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Closes here when Load flagged that the requested types are not configured.
    ''' </summary>
    Private Sub FrmCaracteristica_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If cerrar Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Changing the state filter searches again at once.
    ''' </summary>
    Private Sub cbxBusBaja_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxBusBaja.SelectedIndexChanged
        btnBuscar_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Filters the shared list: an empty search text matches everything, otherwise ContienePalabras
    ''' must match the description or the type. The exact type, the prefix and the state filter must
    ''' also pass, and results are sorted by type and then orden.
    ''' </summary>
    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        If iniciando Then Exit Sub

        Dim lstCaracteristica = ClsEnumerados.Instancia.lstCaracteristica.Where(Function(c)
                                                                                    Return ((txtBuscar.Text.Trim = "" Or
                                                                                             ContienePalabras(c.descripcion, txtBuscar.Text) Or
                                                                                             ContienePalabras(c.tipo, txtBuscar.Text)) And
                                                                                             (soloTipo = "" Or
                                                                                             c.tipo = soloTipo) And
                                                                                             (soloPrefijo = "" Or
                                                                                             c.vPrefijoTipo = soloPrefijo) And
                                                                                             (cbxBusBaja.SelectedValue Is Nothing OrElse
                                                                                             cbxBusBaja.SelectedValue = c.baja))

                                                                                End Function).OrderBy(Function(c) c.tipo).ThenBy(Function(c) c.orden).ToList

        ' Example: if row 3 points to row 5 and both pass the filter, row 5 is hidden and row 3
        ' stays. Only links inside the filtered result count.
        If mostrarCaracteristicarRelacionadas Then
            dgvCaracteristicas.DataSource = lstCaracteristica
        Else
            Dim lstCaractRelac As New List(Of Integer)
            For Each caract As caracteristica In lstCaracteristica.FindAll(Function(x) x.vTieneCaracteristicaRelacionada)
                lstCaractRelac.Add(caract.caracteristica_relacionada_id)
            Next
            If lstCaractRelac.Count > 0 Then
                dgvCaracteristicas.DataSource = lstCaracteristica.FindAll(Function(x) lstCaractRelac.Exists(Function(y) y = x.id) = False)
            Else
                dgvCaracteristicas.DataSource = lstCaracteristica
            End If
        End If

    End Sub

    Private Sub txtBuscar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBuscar.KeyPress
        ' Enter in the search box runs the same search as the button.
        If e.KeyChar = ChrW(Keys.Enter) Then
            btnBuscar_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Cls.Caracteristica becomes the grid's bound object itself, not a copy, so later writes to it
    ''' change the entry in the shared list.
    ''' </summary>
    Private Sub dgvCaracteristicas_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCaracteristicas.SelectionChanged
        If dgvCaracteristicas.CurrentRow IsNot Nothing Then
            Cls.Caracteristica = CType(dgvCaracteristicas.CurrentRow.DataBoundItem, caracteristica)
        Else
            Cls.Caracteristica = Nothing
        End If
        CargarCaracteristica()

        If pnlCtrlgrupo.Visible Then
            ' The related list excludes the row itself, so it is rebuilt for the selected row.
            CargarCaracteristicaRelacionada(False)
            ' The group is found by text in vGrupos, and its id is selected.
            If String.IsNullOrWhiteSpace(Cls.Caracteristica.grupo) Then
                cbxGrupo.SelectedValue = "0"
            Else
                cbxGrupo.SelectedValue = Cls.Caracteristica.vGrupos.Find(Function(x) x.valor = Cls.Caracteristica.grupo).id
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies Cls.Caracteristica into every editor. A fixed type or cardinality overrides the
    ''' entity's value; an empty value falls back to the first combo item.
    ''' </summary>
    Private Sub CargarCaracteristica()
        With Cls.Caracteristica
            If Not String.IsNullOrWhiteSpace(soloTipo) Then
                cbxTipo.Text = soloTipo
            ElseIf .tipo <> "" Then
                cbxTipo.Text = .tipo
            Else
                cbxTipo.SelectedIndex = 0
            End If

            If Not String.IsNullOrWhiteSpace(soloCardinalidad) Then
                cbxCardinalidad.Text = soloCardinalidad
            ElseIf .cardinalidad <> "" Then
                cbxCardinalidad.Text = .cardinalidad
            Else
                cbxCardinalidad.SelectedIndex = 0
            End If
            txtDescripcion.Text = .descripcion
            ' An orden of 0 or less shows the control's minimum instead.
            If .orden > 0 Then
                nudOrden.Value = .orden
            Else
                nudOrden.Value = nudOrden.Minimum
            End If

            If .color <> "" Then
                pnlColor.BackColor = modEstilos.ClsEstilo.getColor(.color)
            Else
                pnlColor.BackColor = Color.Transparent
            End If

            ' The image's Tag and BorderStyle act as a pair: Tag "QUITAR" plus a single border
            ' marks the placeholder, which btnGuardar saves as no image and cmsImagen_Opening
            ' offers to replace.
            If Not .imagen Is Nothing Then
                pbxImagen.Image = FuncUtiles.Bytes2Image(.imagen)
                pbxImagen.BorderStyle = BorderStyle.None
                pbxImagen.Tag = ""
            Else
                pbxImagen.Image = My.Resources.Resources.vacio
                pbxImagen.BorderStyle = BorderStyle.FixedSingle
                pbxImagen.Tag = "QUITAR"
            End If

            ' btnGuardar stores 1 or ""; a stored 1 converts to True, and an empty value leaves
            ' the box unchecked without converting.
            If ckbVisualizarImagen.Visible = True AndAlso Not String.IsNullOrWhiteSpace(.getAdicional("visualiza")) AndAlso CType(.getAdicional("visualiza"), Boolean) = True Then
                ckbVisualizarImagen.Checked = True
            Else
                ckbVisualizarImagen.Checked = False
            End If

            ' The same button deactivates or reactivates, depending on the row's state.
            If .baja Then
                btnEliminar.Text = "Reactivar"
            Else
                btnEliminar.Text = "Dar de Baja"
            End If
            nudRecordatorio.Value = .recordatorio
            txtDetalle.Text = .vDetalleAdic

            chkAutorizacion.Checked = .autorizacion

            MostrarCampos()
        End With

    End Sub

    ''' <summary>
    ''' Only unlocks the editor; the editors already hold the selected row.
    ''' </summary>
    Private Sub btnModificar_Click(sender As Object, e As EventArgs) Handles btnModificar.Click
        CerrarTodo(False)
    End Sub

    ''' <summary>
    ''' Prepares a new record: orden is one past the highest orden of the type shown in the combo,
    ''' e.g. existing 1, 2 and 5 give 6, and cardinality is copied from the first existing record of
    ''' that type unless it is fixed.
    ''' </summary>
    Private Sub btnNuevo_Click(sender As Object, e As EventArgs) Handles btnNuevo.Click
        Cls.Caracteristica = Nothing
        Dim prevCar = ClsEnumerados.Instancia.lstCaracteristica.FindAll(Function(x) x.tipo = cbxTipo.Text)
        If prevCar.Count > 0 Then
            Cls.Caracteristica.orden = prevCar.Max(Function(x) x.orden) + 1

            If String.IsNullOrWhiteSpace(soloCardinalidad) Then
                Cls.Caracteristica.cardinalidad = prevCar.First.cardinalidad
            End If
        End If
        CargarCaracteristica()

        If pnlCtrlgrupo.Visible Then
            ' True makes both combos start at "no relation" and "no group".
            CargarCaracteristicaRelacionada(True)
            CargarGrupos(True)
        End If


        CerrarTodo(False)
        txtDescripcion.Select()
    End Sub

    ''' <summary>
    ''' Flips baja and saves at once through btnGuardar_Click, which rewrites every field from the
    ''' editors; they still hold this row because it was loaded in browse state.
    ''' </summary>
    Private Sub btnEliminar_Click(sender As Object, e As EventArgs) Handles btnEliminar.Click
        If dgvCaracteristicas.CurrentRow IsNot Nothing Then
            If Cls.Caracteristica.baja Then
                If MessageBox.Show("¿Esta seguro que desea volver a activar la característica " & Cls.Caracteristica.descripcion & "?", "Atencion", MessageBoxButtons.YesNo, MessageBoxIcon.None) = DialogResult.Yes Then
                    Cls.Caracteristica.baja = False
                    btnGuardar_Click(sender, Nothing)
                End If
            Else
                ' Preloaded system rows cannot be deactivated, though a deactivated one can still
                ' be reactivated above.
                If CType(dgvCaracteristicas.CurrentRow.DataBoundItem, caracteristica).esPrecargadaSistema Then
                    MessageBox.Show("No se puede dar de baja en esta característica. (Usada por el sistema)", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    If MessageBox.Show("¿Esta seguro que desea dar de baja la característica " & Cls.Caracteristica.descripcion & "?", "Atencion", MessageBoxButtons.YesNo, MessageBoxIcon.None) = DialogResult.Yes Then
                        Cls.Caracteristica.baja = True
                        btnGuardar_Click(sender, Nothing)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks only while the combo is enabled; e.Cancel keeps the focus here and makes
    ''' ValidateChildren in btnGuardar return False.
    ''' </summary>
    Private Sub cbxTipo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cbxTipo.Validating
        If cbxTipo.Enabled AndAlso cbxTipo.Text.Trim = "" Then
            Me.ErrorProvider1.SetError(sender, "Indique el tipo")
            e.Cancel = True
        Else
            Me.ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    Private Sub txtDescripcion_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDescripcion.Validating
        ' Skipped when the description is locked for a system row.
        If txtDescripcion.Enabled AndAlso txtDescripcion.Text.Trim = "" Then
            Me.ErrorProvider1.SetError(sender, "Indique la descripción")
            e.Cancel = True
        Else
            Me.ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Opens another, non-picker instance of this form for the same type or prefix; afterwards the
    ''' shared list is set to Nothing and the search runs again.
    ''' </summary>
    Private Sub btnNuevaCaract_Click(sender As Object, e As EventArgs) Handles btnNuevaCaract.Click

        Dim frmCar As Form
        If soloPrefijo.Trim.Length = 0 Then
            frmCar = ClsPermisos.loadForm(New FrmCaracteristica(modEntities.ClsVariablesSesion.Instancia, False, soloTipo), True)
        Else
            frmCar = ClsPermisos.loadForm(New FrmCaracteristica(modEntities.ClsVariablesSesion.Instancia, soloPrefijo), True)
        End If
        frmCar.ShowDialog()
        frmCar.Dispose()
        ClsEnumerados.Instancia.lstCaracteristica = Nothing
        btnBuscar_Click(Nothing, Nothing)
    End Sub

    Private Sub dgvCaracteristicas_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCaracteristicas.CellContentDoubleClick
        ' In selection mode a double-click accepts, just like the Aceptar button.
        If modoSeleccion Then
            btnAceptar_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub dgvCaracteristicas_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvCaracteristicas.DataBindingComplete
        pintarGrilla()
    End Sub

    ''' <summary>
    ''' The chosen color stays only in the panel until btnGuardar stores it.
    ''' </summary>
    Private Sub pnlColor_DoubleClick(sender As Object, e As EventArgs) Handles pnlColor.DoubleClick
        If ColorDialog1.ShowDialog = DialogResult.OK Then
            pnlColor.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub pbxImagen_DoubleClick(sender As Object, e As EventArgs) Handles pbxImagen.DoubleClick
        ' When NewImage returns Nothing, the placeholder and its "QUITAR" marker are put back;
        ' otherwise the marker is cleared so the image is saved.
        pbxImagen.Image = FuncUtiles.NewImage(20, 20, "")
        If pbxImagen.Image Is Nothing Then
            pbxImagen.Image = My.Resources.Resources.vacio
            pbxImagen.BorderStyle = BorderStyle.FixedSingle
            pbxImagen.Tag = "QUITAR"
        Else
            pbxImagen.BorderStyle = BorderStyle.None
            pbxImagen.Tag = ""
        End If

    End Sub

    Private Sub btnQuitarColor_Click(sender As Object, e As EventArgs) Handles btnQuitarColor.Click
        ' The same menu item removes or picks, depending on the text set in cmsColor_Opening.
        If btnQuitarColor.Text.ToLower.Contains("quitar") Then
            pnlColor.BackColor = Color.Transparent
        Else
            pnlColor_DoubleClick(Nothing, Nothing)
        End If

    End Sub

    Private Sub btnQuitarImagen_Click(sender As Object, e As EventArgs) Handles btnQuitarImagen.Click
        If btnQuitarImagen.Text.ToLower.Contains("quitar") Then
            pbxImagen.Image = My.Resources.Resources.vacio
            pbxImagen.BorderStyle = BorderStyle.FixedSingle
            pbxImagen.Tag = "QUITAR"
        Else
            pbxImagen_DoubleClick(Nothing, Nothing)
        End If
    End Sub

    Private Sub cmsColor_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsColor.Opening
        ' Transparent means no color, so the item offers to pick one.
        If pnlColor.BackColor = Color.Transparent Then
            btnQuitarColor.Text = "Seleccionar color"
            btnQuitarColor.Image = Nothing
        Else
            btnQuitarColor.Text = "Quitar"
            btnQuitarColor.Image = My.Resources.Resources.borrar
        End If
    End Sub

    Private Sub cmsImagen_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsImagen.Opening
        ' A single border marks the placeholder, so the item offers to search for an image.
        If pbxImagen.BorderStyle = BorderStyle.FixedSingle Then
            btnQuitarImagen.Text = "Buscar imagen"
            btnQuitarImagen.Image = My.Resources.Resources.buscar
        Else
            btnQuitarImagen.Text = "Quitar"
            btnQuitarImagen.Image = My.Resources.Resources.borrar
        End If
    End Sub

    Private Sub cbxTipo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTipo.SelectedIndexChanged
        ' nudOrden is enabled only in edit state, so browsing does not change anything. A type
        ' change proposes the next orden and the cardinality of that type.
        If nudOrden.Enabled Then
            Dim prevCar = ClsEnumerados.Instancia.lstCaracteristica.FindAll(Function(x) x.tipo = cbxTipo.Text)
            If prevCar.Count > 0 Then
                nudOrden.Value = prevCar.Max(Function(x) x.orden) + 1

                cbxCardinalidad.Text = prevCar.First.cardinalidad
            Else
                nudOrden.Value = nudOrden.Minimum
            End If
        End If
    End Sub

    Private Sub cbxCardinalidad_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cbxCardinalidad.Validating
        ' Warns when another record of the same type has a different cardinality; No is the
        ' default, and answering No cancels and keeps the focus.
        If cbxCardinalidad.Enabled AndAlso cbxCardinalidad.Visible Then
            Dim carPrevia As caracteristica = ClsEnumerados.Instancia.lstCaracteristica.Find(Function(x) x.tipo = cbxTipo.Text And
                                                                                                         x.cardinalidad <> cbxCardinalidad.Text)

            If carPrevia IsNot Nothing Then
                Dim rta As DialogResult = MessageBox.Show(String.Format("Existen otras características del tipo '{0}' con una cantidad diferente. Si continúa, se cambiarán todas a '{1}'. ¿Desea continuar?", carPrevia.vTipoSinPrefijo, cbxCardinalidad.Text), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
                If rta = DialogResult.No Then
                    e.Cancel = True
                End If
            End If
        End If
    End Sub


    Private Sub MostrarCampos()
        ' Shows the entity's extra fields as rows of name and detail, ordered by each field's
        ' stored order.
        dgvCampos.DataSource = (From c In Cls.Caracteristica.vLstCamposAdic Order By Cls.Caracteristica.vOrdenCampoAdic(c) Select New With {.nombre_campo = c, .vDetalleCampoAdic = Cls.Caracteristica.vDetalleCampoAdic(c)}).ToList
    End Sub

    ''' <summary>
    ''' Selecting all the text lets typing replace the placeholder at once.
    ''' </summary>
    Private Sub txtCampo_Enter(sender As Object, e As EventArgs) Handles txtNombreCampo.Enter, txtTextoCampo.Enter, txtEnumeradoCampo.Enter
        Dim txt As TextBox = sender
        txt.Focus()
        txt.SelectAll()
    End Sub

    Private Sub txtNombreCampo_Leave(sender As Object, e As EventArgs) Handles txtNombreCampo.Leave
        ' Normalizes the key, e.g. " Fecha Alta " becomes "fecha_alta".
        txtNombreCampo.Text = txtNombreCampo.Text.Trim.ToLower.Replace(" ", "_")
    End Sub

    Private Function CampoValido() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Stores the field's text, order, type and enum values as adicional entries whose keys join
    ''' the vNombreAdic prefixes with the field name. They stay on the in-memory entity until
    ''' btnGuardar saves it.
    ''' </summary>
    Private Sub btnCampo_Click(sender As Object, e As EventArgs) Handles btnCampo.Click
        If CampoValido() Then
            With Cls.Caracteristica
                Dim key As String = txtNombreCampo.Text.Trim.ToLower
                .setAdicional(.vNombreAdicCampo & key, txtTextoCampo.Text.Trim)

                ' Order is one past the highest order of the other fields, e.g. others at 1 and 3
                ' give 4; the field's own key is skipped so re-adding it does not count itself.
                Dim orden As Integer = 1
                For Each adic In .vLstCamposAdic
                    If adic <> key Then
                        Dim o As Integer = .vOrdenCampoAdic(adic)
                        If o >= orden Then
                            orden = o + 1
                        End If
                    End If
                Next

                .setAdicional(.vNombreAdicOrdenCampo & key, orden)

                .setAdicional(.vNombreAdicTipoCampo & key, cbxTipoCampo.Text)

                ' The value list is visible only while the type is ENUMERADO; for any other type
                ' an empty value is stored.
                If txtEnumeradoCampo.Visible Then
                    .setAdicional(.vNombreAdicEnumeradoCampo & key, txtEnumeradoCampo.Text.Trim)
                Else
                    .setAdicional(.vNombreAdicEnumeradoCampo & key, "")
                End If
            End With

            btnCampo.Image = My.Resources.Resources.add
            MostrarCampos()

            CargarCampo("")
        End If
    End Sub

    ''' <summary>
    ''' Quitar removes the field; Modificar loads it into the editor and then removes it, so
    ''' btnCampo adds it again, placed after the other fields.
    ''' </summary>
    Private Sub dgvCampos_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCampos.CellClick
        If dgvCampos.CurrentRow IsNot Nothing Then
            Dim key As String = dgvCampos.CurrentRow.Cells(colCampNombre.Name).Value
            If e.ColumnIndex = colCampQuitar.Index Then
                Cls.Caracteristica.LimpiarCampoAdic(key)
                MostrarCampos()
            ElseIf e.ColumnIndex = colCampModificar.Index Then
                btnCampo.Image = My.Resources.Resources.predeterminado
                CargarCampo(key)
                Cls.Caracteristica.LimpiarCampoAdic(key)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads a field's stored values, joining enum values with "|"; an empty name resets the editor
    ''' to placeholder texts.
    ''' </summary>
    Private Sub CargarCampo(nombreCampo As String)

        If Not String.IsNullOrWhiteSpace(nombreCampo) Then
            With Cls.Caracteristica
                txtNombreCampo.Text = nombreCampo
                txtTextoCampo.Text = .vTextoCampoAdic(nombreCampo)
                cbxTipoCampo.Text = .vTipoCampoAdic(nombreCampo)
                txtEnumeradoCampo.Text = String.Join("|", .vEnumeradoCampoAdic(nombreCampo))
            End With
        Else
            txtNombreCampo.Text = "(Nombre)"
            txtTextoCampo.Text = "(Texto)"
            cbxTipoCampo.SelectedIndex = 0
            txtEnumeradoCampo.Text = "(Valores separados por ""|"")"
        End If
        txtNombreCampo.Focus()

    End Sub
    Private Sub cbxTipoCampo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTipoCampo.SelectedIndexChanged

        ' The value-list panel opens only for the ENUMERADO type.
        If cbxTipoCampo.Text.Trim.ToUpper = "ENUMERADO" Then
            spcCampo.Panel2Collapsed = False
        Else
            spcCampo.Panel2Collapsed = True
        End If

    End Sub

    Private Sub dgvCampos_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvCampos.DataBindingComplete
        ' The action icons are put into the cells after each binding.
        For Each row As DataGridViewRow In dgvCampos.Rows
            row.Cells(colCampQuitar.Name).Value = My.Resources.Resources.borrar
            row.Cells(colCampModificar.Name).Value = My.Resources.Resources.modif
        Next

    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        ' ValidateChildren runs every Validating handler; one cancelled check stops the save.
        If Me.ValidateChildren Then
            With Cls.Caracteristica
                .descripcion = (txtDescripcion.Text)
                .tipo = cbxTipo.Text
                .cardinalidad = cbxCardinalidad.Text
                .orden = Convert.ToInt32(nudOrden.Value)
                ' The "SIN ESPECIFICAR" entry (0) clears the link.
                If cbxCaracteristicaRelacionada.SelectedValue > 0 Then
                    .caracteristica_relacionada_id = cbxCaracteristicaRelacionada.SelectedValue
                Else
                    .caracteristica_relacionada_id = Nothing
                End If
                If cbxGrupo.SelectedValue > 0 Then
                    ' The group is saved by its text (valor), not by its id.
                    .grupo = CType(cbxGrupo.SelectedItem.DataBoundItem, FuncUtiles.datoCadena).valor
                Else
                    .grupo = ""
                End If
                If chkAutorizacion.Checked Then
                    .autorizacion = True
                Else
                    .autorizacion = False
                End If
                If pnlColor.BackColor <> Color.Transparent Then
                    ' Saved as Color.ToString, e.g. "Color [Red]".
                    .color = pnlColor.BackColor.ToString
                Else
                    .color = ""
                End If
                If pbxImagen.Tag = "QUITAR" Then
                    .imagen = Nothing
                Else
                    .imagen = FuncUtiles.Image2Bytes(pbxImagen.Image)
                End If
                .recordatorio = Convert.ToInt32(nudRecordatorio.Value)
                ' Commas are stripped from the detail, e.g. "a,b" is saved as "ab".
                .setAdicional(.vNombreAdicDetalle, txtDetalle.Text.Replace(",", ""))
                If ckbVisualizarImagen.Visible AndAlso ckbVisualizarImagen.Checked Then
                    .setAdicional("visualiza", 1)
                Else
                    .setAdicional("visualiza", "")
                End If

            End With

            Dim ok As Boolean = False
            ' On failure the error is shown and the form stays in edit state with the editors
            ' intact.
            Try
                Cls.PreservarCaracteristica()
                ok = True
            Catch ex As Exception
                MessageBox.Show("Ha ocurrido un error al intentar guardar los datos." & vbNewLine & ex.Message, "Error")
            End Try

            ' After a successful save the shared list is set to Nothing, the search runs again,
            ' and Cancelar returns to browse state and reloads the current row.
            If ok Then
                ClsEnumerados.Instancia.lstCaracteristica = Nothing
                btnBuscar_Click(Nothing, Nothing)
                btnCancelar_Click(Nothing, Nothing)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Discards the editor contents by reloading them from the currently selected row.
    ''' </summary>
    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        CerrarTodo(True)

        dgvCaracteristicas_SelectionChanged(Nothing, Nothing)

        If pnlCtrlgrupo.Visible Then
            CargarCaracteristicaRelacionada(False)
            CargarGrupos(False)
        End If
        txtBuscar.TextBox.Select()
    End Sub

    ''' <summary>
    ''' Collects every selected row, since multi-select is on in selection mode; the list is also
    ''' placed in Tag for the caller, and the form closes only when at least one row was chosen.
    ''' </summary>
    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        Cls.lstCaracteristica = Nothing
        For Each row As DataGridViewRow In dgvCaracteristicas.SelectedRows
            Cls.lstCaracteristica.Add(CType(row.DataBoundItem, caracteristica))
        Next

        If Cls.lstCaracteristica.Count > 0 Then
            Me.Tag = Cls.lstCaracteristica
            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

End Class
