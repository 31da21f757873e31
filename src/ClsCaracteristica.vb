' Builds and drives a WinForms editor for caracteristica records. DibujarCaracteristicas fills a
' panel with one labelled selector per tipo, plus hidden rows for each characteristic's additional
' fields. MostrarAdicionales reveals those rows as choices change, and
' getCaracteristicasSeleccionadas and setCaracteristicasSeleccionadas move choices and field
' values between the controls and lstCaracteristicasSelec. Controls are told apart by their Tag: a
' String Tag holds the tipo and marks a main selector, while a caracteristica Tag marks an
' additional-field input or its row, whose SplitContainer Name is the field name.
' DibujarCaracteristicas must run, with lstCaracteristica loaded, before the other UI methods find
' anything.
Imports modEntities
Imports modFunciones
Imports System.Windows.Forms

Public Class ClsCaracteristica
    Inherits ClsMain

    ''' <summary>
    ''' Record written by PreservarCaracteristica; the property creates an empty one on first read,
    ''' so callers never get Nothing.
    ''' </summary>
    Private _Caracteristica As caracteristica
    ''' <summary>
    ''' Source for DibujarCaracteristicas. Its items are the same objects bound to the selectors and
    ''' placed in row Tags, so field values written by getSeleccionadas land on them.
    ''' </summary>
    Private _lstCaracteristica As List(Of caracteristica)
    ''' <summary>
    ''' Chosen characteristics: rebuilt by getCaracteristicasSeleccionadas and read by
    ''' setCaracteristicasSeleccionadas to restore the controls.
    ''' </summary>
    Private _lstCaracteristicasSelec As List(Of caracteristica)

    ''' <summary>
    ''' One provider serves every validated combo and keeps a separate error icon per control.
    ''' </summary>
    Private erp As New ErrorProvider()

    ''' <summary>
    ''' Lazily created, so a caller can fill its fields without assigning an instance first.
    ''' </summary>
    Public Property Caracteristica() As caracteristica
        Get
            If _Caracteristica Is Nothing Then _Caracteristica = New caracteristica
            Return _Caracteristica
        End Get
        Set(ByVal value As caracteristica)
            _Caracteristica = value
        End Set
    End Property

    Public Property lstCaracteristica() As List(Of caracteristica)
        Get
            If _lstCaracteristica Is Nothing Then _lstCaracteristica = New List(Of caracteristica)
            Return _lstCaracteristica
        End Get
        Set(ByVal Value As List(Of caracteristica))
            _lstCaracteristica = Value
        End Set
    End Property

    Public Property lstCaracteristicasSelec() As List(Of caracteristica)
        Get
            If _lstCaracteristicasSelec Is Nothing Then _lstCaracteristicasSelec = New List(Of caracteristica)
            Return _lstCaracteristicasSelec
        End Get
        Set(ByVal Value As List(Of caracteristica))
            _lstCaracteristicasSelec = Value
        End Set
    End Property

    ''' <summary>
    ''' Deletes the current record when EstadoFila is "D". Otherwise it saves the record and copies
    ''' its cardinalidad onto every record of the same tipo in the shared ClsEnumerados list that
    ''' differs. This keeps one cardinalidad per tipo, which DibujarCaracteristicas relies on when
    ''' it picks the control from the first record of each tipo.
    ''' </summary>
    Public Sub PreservarCaracteristica()
        If Caracteristica.EstadoFila = "D" Then
            ' Delete, save and the cardinalidad updates below all run on getConn and gettrn.
            Caracteristica.Delete(getConn, gettrn)
        Else
            Caracteristica.InsertUpdate(getConn, gettrn)

            Dim lstCars As List(Of caracteristica)
            ' Example: saving a Color record as MULTIPLE while two other Color records hold
            ' another cardinalidad updates those two to MULTIPLE; Color records already MULTIPLE
            ' are skipped.
            lstCars = ClsEnumerados.Instancia.lstCaracteristica.FindAll(Function(x) x.tipo = Caracteristica.tipo And x.cardinalidad <> Caracteristica.cardinalidad)

            If lstCars IsNot Nothing Then
                For Each car As caracteristica In lstCars
                    car.cardinalidad = Caracteristica.cardinalidad
                    car.Update(getConn, gettrn)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the editor inside pnl. Each distinct tipo gets a SplitContainer row holding its label
    ''' and selector, followed by one hidden row per additional field of each characteristic of that
    ''' tipo, all stacked in a top-down FlowLayoutPanel. top adds up row heights plus jump and is
    ''' used to size the flow panel at the end.
    ''' </summary>
    Public Sub DibujarCaracteristicas(ByVal pnl As Panel)
        Dim top As Integer = 10
        Dim jump As Integer = 10

        pnl.AutoScroll = True

        Dim tlyPnl As New FlowLayoutPanel
        tlyPnl.Size = pnl.Size
        tlyPnl.AutoScroll = True
        tlyPnl.FlowDirection = FlowDirection.TopDown
        tlyPnl.Dock = DockStyle.Fill

        pnl.Controls.Add(tlyPnl)
        ' Grouping by tipo and keeping the first record gives one representative per tipo, ordered
        ' by tipo; its cardinalidad alone decides which control the whole tipo gets.
        For Each ki As caracteristica In (From car In lstCaracteristica Group By tipo = car.tipo Into Group Select First = Group.First() Order By First.tipo).ToList
            'crear panel contendor de las caracteristicas
            Dim sctP As New SplitContainer

            sctP.Width = tlyPnl.Width - 30

            Dim lbl As New Label
            Dim cbx As Telerik.WinControls.UI.RadCheckedDropDownList

            'hacer el label 
            lbl.Text = ki.vTipoSinPrefijo
            lbl.AutoEllipsis = True
            lbl.AutoSize = False
            ' The label spans Panel1 and is right aligned, so it sits against the selector in
            ' Panel2.
            lbl.Width = sctP.Panel1.Width
            lbl.TextAlign = ContentAlignment.MiddleRight
            lbl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right


            sctP.Panel1.Controls.Add(lbl)

            ' MULTIPLE, in any case, gets a checked drop-down that allows several values; any
            ' other cardinalidad gets a single-choice ComboBox.
            If ki.cardinalidad.ToUpper = "MULTIPLE" Then
                cbx = New Telerik.WinControls.UI.RadCheckedDropDownList
                With cbx
                    .ValueMember = "id"
                    .DisplayMember = "descripcion"


                    ' Only the values of this tipo, ordered by orden; they are the same objects
                    ' held in lstCaracteristica.
                    .DataSource = lstCaracteristica.FindAll(Function(a) a.tipo = ki.tipo).OrderBy(Function(a) a.orden).ToList

                    ' This String Tag holding the tipo is what marks the control as a main
                    ' selector for MostrarAdicionales and for the get and set walkers.
                    .Tag = ki.tipo
                    ' Two thirds of Panel2: a 150-pixel panel gives 100. Height grows with the
                    ' item count, so 4 values give 4*20+5 = 85.
                    .Width = (sctP.Panel2.Width / 3) * 2
                    .Height = (.DataSource.Count * 20) + 5
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    .AutoCompleteMode = AutoCompleteMode.Suggest
                    .DropDownListElement.AutoCompleteSuggest = New CustomAutoCompleteSuggestHelper(cbx.DropDownListElement)
                    ' Suggestions match the typed text anywhere in a description, not only at its
                    ' start.
                    .DropDownListElement.AutoCompleteSuggest.SuggestMode = Telerik.WinControls.UI.SuggestMode.Contains
                    FuncUtiles.cbxAjustaAnchoLista(cbx)

                    sctP.Height = .Height
                    top += .Height + jump

                    ' The multiple selector only drives the additional rows; no required-value
                    ' validation is attached to it.
                    AddHandler .SelectedIndexChanged, AddressOf MostrarAdicionales
                End With
                sctP.Panel2.Controls.Add(cbx)
            Else
                Dim cb As New ComboBox
                With cb
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    .ValueMember = "id"
                    .Name = "cbx" & ki.id
                    .DisplayMember = "descripcion"


                    ' A fresh list, so inserting the placeholder leaves lstCaracteristica
                    ' untouched. The placeholder sits at index 0, and validation and
                    ' getSeleccionadas treat a SelectedValue of 0 as no choice.
                    Dim lstCar As List(Of caracteristica) = lstCaracteristica.FindAll(Function(a) a.tipo = ki.tipo).OrderBy(Function(a) a.orden).ToList
                    Dim unCar As New caracteristica
                    unCar.descripcion = "(Indique un valor)"
                    lstCar.Insert(0, unCar)
                    .DataSource = lstCar

                    .Tag = ki.tipo
                    .Width = (sctP.Panel2.Width / 3) * 2
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    FuncUtiles.cbxAjustaAncho(cb)

                    ' Agregar manejador de evento si la cardinalidad no es "cero o uno"
                    If Not ki.cardinalidad.ToUpper.Contains("CERO") Then
                        ' Attached after DataSource is set, so the initial binding does not
                        ' trigger validation; a cardinalidad containing CERO is optional and gets
                        ' no handlers.
                        AddHandler .Validating, AddressOf cbx_Validating
                        AddHandler .SelectedIndexChanged, AddressOf cbx_SelectedIndexChanged
                    End If

                    sctP.Panel2.Controls.Add(cb)

                    sctP.Height = .Height
                    top += .Height + jump

                    ' Added for every single-choice selector, whether required or not, after the
                    ' validation handler, so validation runs first on each change.
                    AddHandler .SelectedIndexChanged, AddressOf MostrarAdicionales
                End With

                ' Clears only the local reference; the combo stays in Panel2.
                cb = Nothing
            End If

            ' Added once its controls are sized from its panels: under Mono a container in the
            ' FlowLayoutPanel of a form not yet shown reports its panels 0 pixels wide.
            tlyPnl.Controls.Add(sctP)
            'colocar los campos adicionales

            'por cada caracteristica que tenga campos adicionales, agregarlos abajo
            For Each car In lstCaracteristica.Where(Function(x) x.tipo.Trim.ToUpper = ki.tipo.Trim.ToUpper).OrderBy(Function(c) c.orden).ToList
                ' vLstCamposAdic lists the field names. Each name becomes the row's Name, which
                ' the get and set walkers read back as the field key. The enclosing loop matches
                ' tipo ignoring case and surrounding spaces, in orden order.
                For Each campo As String In car.vLstCamposAdic
                    'crear el splitcontainer
                    Dim sctC As New SplitContainer
                    ' Several characteristics may declare the same field name; they are still told
                    ' apart by the Tag set next.
                    sctC.Name = campo
                    'quedará invisible porque no es seleccionado. Pero se setea el tag para que sea utilizado en el evento SelectedIndexChanged del combo
                    sctC.Tag = car

                    ' Field rows take the selector row's width, so they line up under it in the
                    ' flow panel.
                    sctC.Width = sctP.Width
                    sctC.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                    Dim lblA As New Label

                    'colocar el titulo
                    lblA.Text = car.vTextoCampoAdic(campo)
                    lblA.AutoEllipsis = True
                    lblA.AutoSize = False
                    lblA.Width = sctC.Panel1.Width
                    lblA.TextAlign = ContentAlignment.MiddleRight
                    lblA.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                    sctC.Panel1.Controls.Add(lblA)

                    'agregar segun tipo
                    Select Case car.vTipoCampoAdic(campo).Trim.ToUpper
                        ' The field's declared type picks the input; a type not listed here leaves
                        ' the row with only its label.
                        Case "NUMERO", "TEXTO", "TEXTO LARGO"
                            Dim txt As New TextBox
                            With txt
                                ' Example: tipo "Tipo Motor" and field "Serie" give
                                ' txtTipo_MotorSerie. Values are read back through the row name,
                                ' not this one.
                                .Name = "txt" & car.tipo.Replace(" ", "_") & campo
                                .Tag = car
                                .Width = (sctC.Panel2.Width / 3) * 2
                                If car.vTipoCampoAdic(campo).Trim.ToUpper = "TEXTO LARGO" Then
                                    .Height = .Height * 3
                                    .Multiline = True
                                ElseIf car.vTipoCampoAdic(campo).Trim.ToUpper = "NUMERO" Then
                                    ' Each typed key is passed through FuncUtiles.contDecimal and
                                    ' the character it returns replaces the one typed. Numeric
                                    ' boxes are one third of Panel2 wide.
                                    AddHandler .KeyPress, AddressOf txtNumero_KeyPress
                                    .Width = sctC.Panel2.Width / 3
                                End If
                            End With
                            sctC.Panel2.Controls.Add(txt)
                            ' The row height follows its input, so the flow layout stacks rows
                            ' with no extra gap.
                            sctC.Height = txt.Height
                        Case "FECHA"
                            Dim dtp As New DateTimePicker
                            With dtp
                                .Name = "dtp" & car.tipo.Replace(" ", "_") & campo
                                .Tag = car
                                ' No handlers are attached, so date fields are never validated.
                                .Format = DateTimePickerFormat.Short
                            End With
                            sctC.Panel2.Controls.Add(dtp)
                            sctC.Height = dtp.Height
                        Case "LOGICO"
                            Dim cbxC As New ComboBox
                            With cbxC
                                .DropDownStyle = ComboBoxStyle.DropDownList
                                .Name = "cbx" & car.tipo.Replace(" ", "_") & campo
                                Dim listaValores As New List(Of FuncUtiles.datoBooleano)
                                ' Index 0 is the "(Indicar...)" entry with no value, which
                                ' cbxCampo_Validating rejects by index.
                                listaValores.Add(New FuncUtiles.datoBooleano(Nothing, "(Indicar...)"))
                                listaValores.Add(New FuncUtiles.datoBooleano(True, "Sí"))
                                listaValores.Add(New FuncUtiles.datoBooleano(False, "No"))
                                .ValueMember = "id"
                                .DisplayMember = "valor"
                                .DataSource = listaValores
                                .Tag = car
                                .Width = (sctC.Panel2.Width / 3) * 2
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                                FuncUtiles.cbxAjustaAncho(cbxC)
                                ' These fields are required while their row is visible; a hidden
                                ' row has its error cleared instead.
                                AddHandler .Validating, AddressOf cbxCampo_Validating
                                AddHandler .SelectedIndexChanged, AddressOf cbxCampo_SelectedIndexChanged
                                cbxC.Refresh()
                            End With
                            sctC.Panel2.Controls.Add(cbxC)
                            sctC.Height = cbxC.Height
                            top += cbxC.Height + jump
                        Case "ENUMERADO"
                            Dim cbxC As New ComboBox
                            With cbxC
                                .DropDownStyle = ComboBoxStyle.DropDownList
                                .Name = "cbx" & car.tipo.Replace(" ", "_") & campo
                                Dim lstT As List(Of String) = car.vEnumeradoCampoAdic(campo)
                                ' The placeholder goes at index 0 of the list returned by
                                ' vEnumeradoCampoAdic, matching the index-0 rule in
                                ' cbxCampo_Validating.
                                lstT.Insert(0, "(Selecionar...)")
                                ' Bound to plain strings with no ValueMember, so the text shown is
                                ' also the value saved and restored.
                                .DataSource = lstT
                                .Tag = car
                                .Width = (sctC.Panel2.Width / 3) * 2
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                                FuncUtiles.cbxAjustaAncho(cbxC)
                                AddHandler .Validating, AddressOf cbxCampo_Validating
                                AddHandler .SelectedIndexChanged, AddressOf cbxCampo_SelectedIndexChanged
                                cbxC.Refresh()
                            End With
                            sctC.Panel2.Controls.Add(cbxC)
                            sctC.Height = cbxC.Height
                            top += cbxC.Height + jump
                    End Select

                    ' Stays hidden until MostrarAdicionales sees its characteristic chosen.
                    sctC.Visible = False

                    tlyPnl.Controls.Add(sctC)
                Next

            Next

        Next

        'ajustar el alto del panel si es necesario
        If top < pnl.Height Then
            ' Example: with pnl 300 high, a top of 220 keeps the flow panel at 300, while a top of
            ' 420 makes it 420.
            tlyPnl.Height = pnl.Height
        Else 'ajustar sólo si es necesario
            tlyPnl.Height = top
        End If

        ' The outer panel only grows to fit the flow panel; it never shrinks.
        If pnl.Width < tlyPnl.Width Then pnl.Width = tlyPnl.Width
    End Sub

    ''' <summary>
    ''' Raised with the combo that failed validation, from both validation handlers.
    ''' </summary>
    Public Event OcurrioError(ByRef sender As Object)

#Region "eventos"

    ''' <summary>
    ''' Check for a required single-choice selector. While visible, no item or a SelectedValue of 0
    ''' shows the error, cancels so focus stays, and raises OcurrioError. A hidden combo always has
    ''' its error cleared.
    ''' </summary>
    Private Sub cbx_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim cbx As ComboBox = DirectCast(sender, ComboBox)

        If cbx.Visible Then
            If cbx.SelectedItem Is Nothing OrElse cbx.SelectedValue = 0 Then
                erp.SetError(sender, "Indique el dato")
                e.Cancel = True
                RaiseEvent OcurrioError(sender)
            Else
                erp.SetError(sender, Nothing)
            End If
        Else
            erp.SetError(sender, Nothing)
        End If

        cbx = Nothing
    End Sub

    ''' <summary>
    ''' Same rule for LOGICO and ENUMERADO fields, but tested by SelectedIndex, because index 0 is
    ''' their placeholder and their values are not numeric ids.
    ''' </summary>
    Private Sub cbxCampo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim cbx As ComboBox = DirectCast(sender, ComboBox)

        If cbx.Visible Then
            If cbx.SelectedItem Is Nothing OrElse cbx.SelectedIndex = 0 Then
                erp.SetError(sender, "Indique el dato")
                e.Cancel = True
                RaiseEvent OcurrioError(sender)
            Else
                erp.SetError(sender, Nothing)
            End If
        Else
            erp.SetError(sender, Nothing)
        End If

        cbx = Nothing
    End Sub

    ''' <summary>
    ''' Revalidates on each change with a throwaway CancelEventArgs, so Cancel does nothing here;
    ''' only the error icon and OcurrioError follow.
    ''' </summary>
    Private Sub cbx_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        cbx_Validating(sender, New System.ComponentModel.CancelEventArgs())
    End Sub

    Private Sub cbxCampo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        cbxCampo_Validating(sender, New System.ComponentModel.CancelEventArgs())
    End Sub

    ''' <summary>
    ''' Runs on every selector change. Only senders whose Tag is the tipo string are handled. The
    ''' additional rows of that tipo are hidden across the whole form, because they are siblings in
    ''' the flow panel rather than children of the selector. Then the rows of each chosen
    ''' characteristic are shown.
    ''' </summary>
    Private Sub MostrarAdicionales(ByVal sender As Object, ByVal e As System.EventArgs)
        'codigo que muestre los campos adicionales. Capturar el form
        'Obtener en el Tag del sender el nombre del grupo de controles a mostrar
        If sender.tag IsNot Nothing Then
            If sender.tag.GetType Is GetType(String) Then
                ' A control not yet placed on a form has no form, and nothing changes.
                Dim frm As Form = sender.FindForm()
                If frm IsNot Nothing Then
                    ' The checks compare exact types, so a subclass of these controls matches no
                    ' branch.
                    If sender.GetType Is GetType(ComboBox) Then
                        'Ocultar todos los campos adicionales del formulario
                        Dim car As caracteristica = CType(CType(sender, ComboBox).SelectedItem, caracteristica)

                        ' Hiding by tipo before showing by id leaves visible only the rows of the
                        ' current choice.
                        OcultarCamposAdicionales(sender.tag, frm.Controls.Cast(Of Control).ToList)

                        MostrarCamposAdicionales(car, frm.Controls.Cast(Of Control).ToList)
                    ElseIf sender.GetType Is GetType(CheckedListBox) Then

                        OcultarCamposAdicionales(sender.tag, frm.Controls.Cast(Of Control).ToList)

                        ' Every checked item shows its rows, so several characteristics can have
                        ' visible fields at once.
                        For Each car As caracteristica In DirectCast(sender, CheckedListBox).CheckedItems
                            MostrarCamposAdicionales(car, frm.Controls.Cast(Of Control).ToList)
                        Next
                    ElseIf sender.GetType Is GetType(Telerik.WinControls.UI.RadCheckedDropDownList) Then
                        ' The multiple-choice dropdown works the same way, over its checked items.
                        OcultarCamposAdicionales(sender.tag, frm.Controls.Cast(Of Control).ToList)

                        For Each ckI As Telerik.WinControls.UI.RadCheckedListDataItem In DirectCast(sender, Telerik.WinControls.UI.RadCheckedDropDownList).CheckedItems
                            ' DataBoundItem is the caracteristica bound through DataSource in
                            ' DibujarCaracteristicas.
                            MostrarCamposAdicionales(DirectCast(ckI.DataBoundItem, caracteristica), frm.Controls.Cast(Of Control).ToList)
                        Next
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Recursively hides every SplitContainer, at any depth, whose Tag is a caracteristica of the
    ''' given tipo. The tipo comparison is exact, including case.
    ''' </summary>
    Public Sub OcultarCamposAdicionales(ByVal tipo As String, ByVal lstC As List(Of Control))
        'recorrido especial para atrapar los controles correspondientes a los campos adicionales de estas caracteristicas
        For Each ctr As Control In lstC

            'si es un controlName 
            If ctr.GetType Is GetType(SplitContainer) Then
                If ctr.Tag IsNot Nothing Then
                    If ctr.Tag.GetType Is GetType(caracteristica) Then

                        If DirectCast(ctr.Tag, caracteristica).tipo = tipo Then

                            ctr.Visible = False

                        End If
                    End If
                End If
            End If

            'si el control tiene hijos, va a recurrir para obtener ell valor del tag
            If ctr.Controls.Count > 0 Then
                OcultarCamposAdicionales(tipo, ctr.Controls.Cast(Of Control).ToList)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows every row whose Tag has the same id as car, searching the whole control tree, so all
    ''' fields of one characteristic appear together.
    ''' </summary>
    Private Sub MostrarCamposAdicionales(ByVal car As caracteristica, ByVal lstC As List(Of Control))
        'recorrido especial para atrapar los controles correspondientes a los campos adicionales de estas caracteristicas
        For Each ctr As Control In lstC

            'si es un controlName 
            If ctr.GetType Is GetType(SplitContainer) Then
                If ctr.Tag IsNot Nothing Then
                    If ctr.Tag.GetType Is GetType(caracteristica) Then

                        If DirectCast(ctr.Tag, caracteristica).id = car.id Then

                            ctr.Visible = True

                        End If
                    End If
                End If
            End If

            'si el control tiene hijos, va a recurrir para obtener ell valor del tag
            If ctr.Controls.Count > 0 Then
                MostrarCamposAdicionales(car, ctr.Controls.Cast(Of Control).ToList)
            End If
        Next
    End Sub


    Private Sub txtNumero_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        e.KeyChar = FuncUtiles.contDecimal(sender, e.KeyChar, True, 2)
    End Sub

#End Region

    ''' <summary>
    ''' Restores lstCaracteristicasSelec into the controls built by DibujarCaracteristicas; this is
    ''' the reverse of getCaracteristicasSeleccionadas.
    ''' </summary>
    Public Sub setCaracteristicasSeleccionadas(ByVal pnl As Panel)
        setCaracteristicasSeleccionadas(pnl.Controls)
    End Sub

    ''' <summary>
    ''' Walks the control tree. Selectors are matched by tipo and field inputs by their Tag's id;
    ''' values come from the chosen characteristic's additional data under "v" plus the field name.
    ''' </summary>
    Public Sub setCaracteristicasSeleccionadas(ByVal controles As Control.ControlCollection)
        'buscar en los controles de la coleccion, pueden haber combos, checkboxlist y listviews anidados.. ver que tipos faltarian
        For Each obj In controles
            If obj.GetType Is GetType(ComboBox) Then
                Dim cbx As ComboBox = DirectCast(obj, ComboBox)

                'colocar o objeto 
                If obj.tag IsNot Nothing Then
                    If obj.tag.GetType Is GetType(String) Then
                        ' Reset first, so a tipo with no saved choice ends at 0. Changing
                        ' SelectedValue raises SelectedIndexChanged, so validation and
                        ' MostrarAdicionales run and reveal the rows of the restored choice.
                        cbx.SelectedValue = 0
                        ' Only the first saved characteristic of this tipo is used.
                        Dim car As caracteristica = lstCaracteristicasSelec.Find(Function(x) x.tipo = cbx.Tag)
                        If car IsNot Nothing Then
                            cbx.SelectedValue = car.id
                        Else
                            cbx.SelectedValue = 0
                        End If

                    ElseIf obj.tag IsNot Nothing AndAlso obj.tag.GetType Is GetType(caracteristica) Then
                        'obtener el nombre del panel contenedor, que indica el nombre del campo a recuperar
                        Dim nomCampo$ = cbx.Parent.Name

                        ' The direct parent is a split panel. When it has no name, the
                        ' SplitContainer, named after the field in DibujarCaracteristicas,
                        ' supplies it.
                        If String.IsNullOrWhiteSpace(nomCampo) Then nomCampo = cbx.Parent.Parent.Name


                        If nomCampo IsNot Nothing AndAlso nomCampo.GetType Is GetType(String) AndAlso Not String.IsNullOrWhiteSpace(nomCampo) Then
                            Dim car As caracteristica = lstCaracteristicasSelec.Find(Function(x) x.id = DirectCast(cbx.Tag, caracteristica).id)
                            If car IsNot Nothing Then
                                ' Example: field Serie reads key vSerie, the same key
                                ' getSeleccionadas writes. Setting Text on a drop-down list
                                ' selects the item with that text.
                                Dim valor$ = car.getAdicional("v" & nomCampo)
                                cbx.Text = valor
                            End If
                        End If
                    End If
                End If
            ElseIf obj.GetType Is GetType(CheckedListBox) Then
                Dim cbx As CheckedListBox = DirectCast(obj, CheckedListBox)

                If obj.tag IsNot Nothing Then
                    If obj.tag.GetType Is GetType(String) Then
                        For i As Integer = 0 To cbx.Items.Count - 1
                            ' A copy of the loop index for the lambda to capture.
                            Dim inti As Integer = i
                            ' Each item is checked exactly when a saved characteristic has this
                            ' tipo and this item's id, and cleared otherwise.
                            cbx.SetItemChecked(inti, lstCaracteristicasSelec.Exists(Function(x) x.tipo = cbx.Tag And x.id = DirectCast(cbx.Items(inti), caracteristica).id))
                        Next
                    End If
                End If
            ElseIf obj.GetType Is GetType(Telerik.WinControls.UI.RadCheckedDropDownList) Then
                Dim cbx As Telerik.WinControls.UI.RadCheckedDropDownList = DirectCast(obj, Telerik.WinControls.UI.RadCheckedDropDownList)

                If obj.tag IsNot Nothing Then
                    If obj.tag.GetType Is GetType(String) Then
                        For i As Integer = 0 To cbx.Items.Count - 1
                            Dim inti As Integer = i
                            ' Matching items are checked and the others cleared, so an earlier
                            ' load leaves no stale checks.
                            If lstCaracteristicasSelec.Exists(Function(x) x.tipo = cbx.Tag And x.id = DirectCast(cbx.Items(inti).DataBoundItem, caracteristica).id) Then
                                cbx.Items(inti).Checked = True
                            Else
                                cbx.Items(inti).Checked = False
                            End If
                        Next

                    End If
                End If

            ElseIf obj.GetType Is GetType(TextBox) Then
                'tomar el valor del nombre del control, nombrarlo como campo adicional 
                Dim txt As TextBox = DirectCast(obj, TextBox)

                If txt.Tag IsNot Nothing AndAlso txt.Tag.GetType Is GetType(caracteristica) Then
                    'obtener el nombre del panel contenedor, que indica el nombre del campo a recuperar
                    Dim nomCampo$ = txt.Parent.Name

                    If String.IsNullOrWhiteSpace(nomCampo) Then nomCampo = txt.Parent.Parent.Name


                    If nomCampo IsNot Nothing AndAlso nomCampo.GetType Is GetType(String) AndAlso Not String.IsNullOrWhiteSpace(nomCampo) Then
                        Dim car As caracteristica = lstCaracteristicasSelec.Find(Function(x) x.id = DirectCast(txt.Tag, caracteristica).id)
                        ' When no saved characteristic has this id, the box keeps its current
                        ' text.
                        If car IsNot Nothing Then
                            Dim valor$ = car.getAdicional("v" & nomCampo)
                            txt.Text = valor
                        End If
                    End If

                End If
            ElseIf obj.GetType Is GetType(DateTimePicker) Then
                'tomar el valor del nombre del control, nombrarlo como campo adicional 
                Dim dtp As DateTimePicker = DirectCast(obj, DateTimePicker)

                If dtp.Tag IsNot Nothing AndAlso dtp.Tag.GetType Is GetType(caracteristica) Then
                    'obtener el nombre del panel contenedor, que indica el nombre del campo a recuperar
                    Dim nomCampo$ = dtp.Parent.Name

                    If String.IsNullOrWhiteSpace(nomCampo) Then nomCampo = dtp.Parent.Parent.Name


                    If nomCampo IsNot Nothing AndAlso nomCampo.GetType Is GetType(String) AndAlso Not String.IsNullOrWhiteSpace(nomCampo) Then
                        Dim car As caracteristica = lstCaracteristicasSelec.Find(Function(x) x.id = DirectCast(dtp.Tag, caracteristica).id)
                        If car IsNot Nothing Then
                            Dim valor$ = car.getAdicional("v" & nomCampo)

                            ' Blank values leave the picker unchanged; otherwise the short date
                            ' text stored by getSeleccionadas is converted back to a date.
                            If Not String.IsNullOrWhiteSpace(valor) Then
                                dtp.Value = valor
                            End If
                        End If
                    End If

                End If
            ElseIf obj.GetType Is GetType(SplitContainer) Then
                'proceder con los hijos
                With DirectCast(obj, SplitContainer)
                    ' SplitterPanel derives from Panel, but the exact type checks here would not
                    ' match it, so a SplitContainer's two panels are walked explicitly.
                    setCaracteristicasSeleccionadas(.Panel1)
                    setCaracteristicasSeleccionadas(.Panel2)
                End With
            ElseIf obj.GetType Is GetType(Panel) Then
                'proceder con los hijos
                setCaracteristicasSeleccionadas(DirectCast(obj, Panel).Controls)
            ElseIf obj.GetType Is GetType(FlowLayoutPanel) Then
                'proceder con los hijos
                setCaracteristicasSeleccionadas(DirectCast(obj, FlowLayoutPanel).Controls)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds lstCaracteristicasSelec from the controls. The old list is emptied before being
    ''' replaced, so any other holder of that list object also sees it empty.
    ''' </summary>
    Public Sub getCaracteristicasSeleccionadas(ByVal pnl As Panel)
        lstCaracteristicasSelec.Clear()
        lstCaracteristicasSelec = getSeleccionadas(pnl)
    End Sub

    ''' <summary>
    ''' Collects the chosen characteristics and, along the way, writes every field input's value
    ''' into its Tag characteristic under "v" plus the field name. Those Tag objects are the ones
    ''' bound to the selectors, so chosen items come back carrying their field values. Hidden rows
    ''' are written too.
    ''' </summary>
    Public Function getSeleccionadas(ByVal lstControles As Control.ControlCollection) As List(Of caracteristica)
        Dim lstT As New List(Of caracteristica)
        For Each ctr In lstControles
            If ctr.GetType Is GetType(ComboBox) Then

                Dim cbx As ComboBox = DirectCast(ctr, ComboBox)
                'si es un combo que representa una imagen
                If ctr.tag IsNot Nothing Then
                    If ctr.tag.GetType Is GetType(String) Then

                        ' Only values above 0 count, so the placeholder is never returned;
                        ' SelectedItem is the bound caracteristica itself.
                        If cbx.SelectedValue > 0 Then lstT.Add(cbx.SelectedItem)

                    ElseIf ctr.tag IsNot Nothing AndAlso ctr.tag.GetType Is GetType(caracteristica) Then

                        'obtener el nombre del panel contenedor, que indica el nombre del campo a recuperar
                        Dim nomCampo$ = cbx.Parent.Name

                        If String.IsNullOrWhiteSpace(nomCampo) Then nomCampo = cbx.Parent.Parent.Name

                        'si el nombre es un string guardar el valor
                        If nomCampo IsNot Nothing AndAlso nomCampo.GetType Is GetType(String) AndAlso Not String.IsNullOrWhiteSpace(nomCampo) Then
                            ' LOGICO and ENUMERADO fields store their displayed text, such as "Sí"
                            ' or "No", not the bound value.
                            DirectCast(ctr.tag, caracteristica).setAdicional("v" & nomCampo, cbx.Text)
                        End If

                    End If
                End If

                cbx = Nothing
            ElseIf ctr.GetType Is GetType(CheckedListBox) Then
                Dim cbx As CheckedListBox = DirectCast(ctr, CheckedListBox)

                'si es un combo que representa una imagen
                If ctr.tag IsNot Nothing Then
                    If ctr.tag.GetType Is GetType(String) Then

                        For i As Integer = 0 To cbx.Items.Count - 1
                            If cbx.GetItemChecked(i) = True Then
                                lstT.Add(cbx.Items(i))
                            End If
                        Next

                    End If
                End If

                cbx = Nothing
            ElseIf ctr.GetType Is GetType(Telerik.WinControls.UI.RadCheckedDropDownList) Then
                Dim cbx As Telerik.WinControls.UI.RadCheckedDropDownList = DirectCast(ctr, Telerik.WinControls.UI.RadCheckedDropDownList)

                'si es un combo que representa una imagen
                If ctr.tag IsNot Nothing Then
                    If ctr.tag.GetType Is GetType(String) Then

                        For Each ckI As Telerik.WinControls.UI.RadCheckedListDataItem In cbx.CheckedItems
                            lstT.Add(DirectCast(ckI.DataBoundItem, caracteristica))
                        Next
                    End If
                End If

                cbx = Nothing

            ElseIf ctr.GetType Is GetType(TextBox) Then
                Dim txt As TextBox = DirectCast(ctr, TextBox)

                If txt.Tag IsNot Nothing AndAlso txt.Tag.GetType Is GetType(caracteristica) Then
                    'obtener el nombre del panel contenedor, que indica el nombre del campo a recuperar
                    Dim nomCampo$ = txt.Parent.Name

                    If String.IsNullOrWhiteSpace(nomCampo) Then nomCampo = txt.Parent.Parent.Name


                    If nomCampo IsNot Nothing AndAlso nomCampo.GetType Is GetType(String) AndAlso Not String.IsNullOrWhiteSpace(nomCampo) Then
                        ' Text is stored exactly as typed, with no trimming or number parsing.
                        DirectCast(ctr.tag, caracteristica).setAdicional("v" & nomCampo, txt.Text)
                    End If

                End If

                txt = Nothing

            ElseIf ctr.GetType Is GetType(DateTimePicker) Then
                Dim dtp As DateTimePicker = DirectCast(ctr, DateTimePicker)

                If dtp.Tag IsNot Nothing AndAlso dtp.Tag.GetType Is GetType(caracteristica) Then
                    'obtener el nombre del panel contenedor, que indica el nombre del campo a recuperar
                    Dim nomCampo$ = dtp.Parent.Name

                    If String.IsNullOrWhiteSpace(nomCampo) Then nomCampo = dtp.Parent.Parent.Name


                    If nomCampo IsNot Nothing AndAlso nomCampo.GetType Is GetType(String) AndAlso Not String.IsNullOrWhiteSpace(nomCampo) Then
                        ' Stored with ToShortDateString, so the text follows the current culture's
                        ' short date format.
                        DirectCast(ctr.tag, caracteristica).setAdicional("v" & nomCampo, dtp.Value.ToShortDateString)
                    End If

                End If

                dtp = Nothing

            ElseIf ctr.GetType Is GetType(SplitContainer) Then
                'proceder con los hijos
                With DirectCast(ctr, SplitContainer)
                    ' Nested results are appended in control order, so the returned list follows
                    ' the order of rows in the flow panel.
                    lstT.AddRange(getSeleccionadas(.Panel1))
                    lstT.AddRange(getSeleccionadas(.Panel2))
                End With
            ElseIf ctr.GetType Is GetType(FlowLayoutPanel) Then
                lstT.AddRange(getSeleccionadas(DirectCast(ctr, FlowLayoutPanel).Controls))
            End If
        Next

        Return lstT
    End Function

    ''' <summary>
    ''' Entry used by getCaracteristicasSeleccionadas with the outer panel; the walk starts at that
    ''' panel's controls, where DibujarCaracteristicas placed the flow panel.
    ''' </summary>
    Private Function getSeleccionadas(ByVal pnl As Panel) As List(Of caracteristica)
        Return getSeleccionadas(pnl.Controls)

    End Function
End Class
