' A Windows Forms dialog lets the user place text labels over a photo, drag them, align them, and
' preview them drawn onto the picture. The constructor hands the photo and the optional line
' entity to a ClsImgEdit instance, which holds the list of ImgEdit entries and the currently
' selected entry, and whose GuardarDatos runs on save. Dragging takes three steps: MouseDown
' records the grab offset and selects the entry, picImagen_MouseMove moves the label, and MouseUp
' stores the drawing coordinates. In read-only mode the edit panel is collapsed and a timer
' triggers a single preview.
Imports modFunciones

Public Class FrmImgEdit
    ''' <summary>
    ''' Appended to each new label's Name and incremented once per label, so each name differs; all
    ''' lookups into lstImageEdit match on Name.
    ''' </summary>
    Private ContadorCtrl As Integer
    Private cls As New ClsImgEdit
    ''' <summary>
    ''' Set from the constructor as the inverse of modoEdicion; Load, CargarImagen and the timer all
    ''' branch on it.
    ''' </summary>
    Private soloLectura As Boolean = False
    Private colBack As Color
    ''' <summary>
    ''' Text colour the style gives to a Label, captured in AdecuarEstilos and applied to labels
    ''' added later.
    ''' </summary>
    Private colFore As Color
    ''' <summary>
    ''' True only between MouseDown and MouseUp on a label, and gates dragging in
    ''' picImagen_MouseMove.
    ''' </summary>
    Private seleccionado As Boolean = False
    Sub New()
        MyBase.New()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' sl defaults to Nothing, but Load dereferences cls.SalutacionLinea when not read-only, so
    ''' edit mode needs a line.
    ''' </summary>
    Sub New(ByRef _foto As modEntities.foto, modoEdicion As Boolean, Optional ByVal sl As modEntities.salutacion_linea = Nothing)
        MyBase.New()
        InitializeComponent()
        cls.Foto = _foto
        picImagen.Image = cls.Imagen
        cls.SalutacionLinea = sl
        soloLectura = Not modoEdicion
    End Sub

    Private Sub FrmImgEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FlowLayoutPanel1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        If (soloLectura) Then
            spcTodo.Panel1Collapsed = True
        Else
            btnAgregar.DropDownItems.Clear()
            ' Builds one menu item per variable of the line's salutation category. The item's Text
            ' becomes the new label's text in btnAgregar_Click.
            For Each dt As FuncUtiles.datoCadena In modEntities.salutacion_linea.lstVariables(cls.SalutacionLinea.Salutacion.Salutacion_categoria)
                Dim i As New ToolStripMenuItem()
                i.Text = dt.valor
                i.Tag = dt
                AddHandler i.Click, AddressOf btnAgregar_Click
                btnAgregar.DropDownItems.Add(i)
            Next
        End If

        ' The bar starts with no target control; lblTexto_MouseDown binds it to the label the user
        ' selects.
        UcBarraFormato1.Iniciar(Nothing, "Font", "ForeColor", True)
        AdecuarEstilos()
        CargarImagen()
        ' The first tick arrives after Load returns, so the read-only preview is drawn once the
        ' picture is on screen.
        tmrPreview.Start()
    End Sub

    Private Sub AdecuarEstilos()
        modEstilos.ClsEstilo.AplicarEstilo(Me, modEntities.ClsVariablesSesion.Instancia)
        btnAgregar.ForeColor = Color.Black
        colBack = Me.BackColor
        ' A throwaway Label receives the styled ForeColor so the theme's text colour can be read.
        Dim lbl As New Label
        modEstilos.ClsEstilo.AplicarPropiedad(lbl, "ForeColor", "ForeColor")
        colFore = lbl.ForeColor
        spcTodo.Panel1.BackColor = tsGuardarCancelar.BackColor
        UcBarraFormato1.BackColor = Me.BackColor
        btnAgregar.Image = My.Resources.Resources.add

        btnPreview.Image = My.Resources.Resources.eye
        btnQuitarLabels.Image = My.Resources.Resources.cross
        btnQuitarLbl.Image = My.Resources.Resources.borrar
        btnGuardar.Image = My.Resources.Resources.disk
        btnCancelar.Image = My.Resources.Resources.cancel
    End Sub

    Private Sub CargarImagen()

        ' Grows the form only when both sides reach 520x420. An 800x600 image gives width 810 and
        ' height 600 + Panel1 height + 30; smaller images keep the designer size.
        If (picImagen.Image.Width >= 520) AndAlso (picImagen.Image.Height >= 420) Then
            Me.Width = picImagen.Image.Width + 10
            Me.Height = picImagen.Image.Height + spcTodo.Panel1.Height + 30
        End If
        cls.CargarConfiguracionImagen(cls.Foto, cls.SalutacionLinea, picImagen.Parent)
        ' In read-only mode the loaded labels get no handlers, so they cannot be dragged or
        ' reached by the context menu.
        If Not soloLectura Then
            For Each dt As ImgEdit In cls.lstImageEdit
                dt.lblTexto.BackColor = Me.BackColor
                dt.lblTexto.ContextMenuStrip = cmtLbl
                dt.lblTexto.BringToFront()
                AddHandler dt.lblTexto.MouseMove, AddressOf picImagen_MouseMove

                AddHandler dt.lblTexto.MouseDown, AddressOf lblTexto_MouseDown
                AddHandler dt.lblTexto.MouseUp, AddressOf lblTexto_MouseUp
                ContadorCtrl += 1
            Next
        End If
    End Sub

    Private Sub tmrPreview_Tick(sender As Object, e As EventArgs) Handles tmrPreview.Tick
        If (soloLectura = True) Then
            ' Stopping first makes the preview run once; a Nothing sender forces the drawing
            ' branch of btnPreview_Click.
            tmrPreview.Stop()
            btnPreview_Click(Nothing, Nothing)

        End If
    End Sub

    ''' <summary>
    ''' sender must be a ToolStripMenuItem from btnAgregar's drop-down. Every new label starts at
    ''' (127,119) in Panel2.
    ''' </summary>
    Private Sub btnAgregar_Click(sender As Object, e As EventArgs)
        Dim i As New ImgEdit
        i.lblTexto = New Label()
        With i.lblTexto
            .AutoSize = True
            .Location = New System.Drawing.Point(127, 119)
            .Name = DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Name & ContadorCtrl.ToString()
            .Text = DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Text
            .ForeColor = colFore
            .BackColor = Me.BackColor
            .ContextMenuStrip = cmtLbl

            spcTodo.Panel2.Controls.Add(i.lblTexto)
            .BringToFront()
        End With
        AddHandler i.lblTexto.MouseMove, AddressOf picImagen_MouseMove

        AddHandler i.lblTexto.MouseDown, AddressOf lblTexto_MouseDown
        AddHandler i.lblTexto.MouseUp, AddressOf lblTexto_MouseUp
        ContadorCtrl += 1
        cls.lstImageEdit.Add(i)
    End Sub

    Private Sub lblTexto_MouseDown(sender As Object, e As MouseEventArgs)
        seleccionado = True
        Dim lbl As Label = DirectCast(sender, System.Windows.Forms.Label)
        ' Offset example: mouse at screen (500,300) and label at (127,119) give X=373 and Y=181.
        ' MouseMove subtracts the same offset, so the label keeps its grab point while moving.
        Dim imgEdit As ImgEdit = cls.lstImageEdit.Find(Function(x) x.lblTexto.Name = lbl.Name)
        imgEdit.X = (Control.MousePosition.X - lbl.Location.X)
        imgEdit.Y = (Control.MousePosition.Y - lbl.Location.Y)
        For Each l In cls.lstImageEdit
            l.lblTexto.BorderStyle = Nothing

        Next
        lbl.BorderStyle = BorderStyle.FixedSingle
        ' Rebinds the format bar only when the selection changes.
        If cls.ImgEdit IsNot imgEdit Then
            UcBarraFormato1.Iniciar(imgEdit.lblTexto, "Font", "ForeColor", False)
            cls.ImgEdit = imgEdit
        End If

    End Sub

    Private Sub lblTexto_MouseUp(sender As Object, e As MouseEventArgs)
        seleccionado = False
        Dim lbl As Label = DirectCast(sender, System.Windows.Forms.Label)
        ' Converts the label position into the point preview uses for DrawString; a label at
        ' (127,119) stores (131,120).
        cls.ImgEdit.x_img = lbl.Location.X + 4
        cls.ImgEdit.y_img = lbl.Location.Y + 1
        lbl = Nothing
    End Sub
    Private Sub lblTexto_MouseMove(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub btnQuitarLbl_Click(sender As Object, e As EventArgs) Handles btnQuitarLbl.Click
        ' sender is a cmtLbl menu item; its owner's SourceControl is the label that was
        ' right-clicked. Late-bound access to owner needs Option Strict Off.
        Dim ctrl As Control = DirectCast(sender.owner, ContextMenuStrip).SourceControl
        Dim imgEdit As ImgEdit = cls.lstImageEdit.Find(Function(x) x.lblTexto.Name = ctrl.Name)
        cls.lstImageEdit.Remove(imgEdit)
        spcTodo.Panel2.Controls.Remove(ctrl)
    End Sub

    Private Sub btnPreview_Click(sender As Object, e As EventArgs) Handles btnPreview.Click


        ' Acts as a toggle. If any label is visible, or the call came from the timer, labels are
        ' removed and their texts are painted into the picture; otherwise the labels are restored.
        If cls.lstImageEdit.Exists(Function(x) x.lblTexto.Visible) Or (sender Is Nothing) Then
            For Each lbl In cls.lstImageEdit

                lbl.lblTexto.Visible = False
                spcTodo.Panel2.Controls.Remove(lbl.lblTexto)


            Next
            ' Repaints the bare image first, so text from an earlier preview does not stay under
            ' the new drawing.
            picImagen.Refresh()
            Dim g As Graphics
            ' CreateGraphics drawing is not kept by the control; the next Refresh, such as the one
            ' in the Else branch, erases it.
            g = picImagen.CreateGraphics()
            For Each lbl In cls.lstImageEdit
                Dim b As New SolidBrush(lbl.lblTexto.ForeColor)
                Dim sf As New StringFormat()
                ' Only the three bottom alignments are mapped; any other TextAlign draws centred
                ' around x_img.
                Select Case lbl.lblTexto.TextAlign
                    Case ContentAlignment.BottomCenter
                        sf.Alignment = StringAlignment.Center
                    Case ContentAlignment.BottomLeft
                        sf.Alignment = StringAlignment.Near
                    Case ContentAlignment.BottomRight
                        sf.Alignment = StringAlignment.Far
                    Case Else
                        sf.Alignment = StringAlignment.Center
                End Select
                g.DrawString(lbl.lblTexto.Text, lbl.lblTexto.Font, b, lbl.x_img, lbl.y_img, sf)
                b.Dispose()
                sf.Dispose()
            Next
            g.Dispose()
        Else
            For Each lbl As ImgEdit In cls.lstImageEdit
                spcTodo.Panel2.Controls.Add(lbl.lblTexto)
                lbl.lblTexto.Visible = True
                lbl.lblTexto.BringToFront()

            Next
            picImagen.Refresh()
        End If



    End Sub

    ''' <summary>
    ''' Empties both Panel2 and the list; ContadorCtrl is not reset, so later names keep counting
    ''' up.
    ''' </summary>
    Private Sub btnQuitarLabels_Click(sender As Object, e As EventArgs) Handles btnQuitarLabels.Click
        For Each dt As ImgEdit In cls.lstImageEdit
            spcTodo.Panel2.Controls.Remove(dt.lblTexto)
        Next
        cls.lstImageEdit.Clear()
    End Sub

    ''' <summary>
    ''' Also handles MouseMove for every label, so e.X and e.Y shown in lblX and lblY are relative
    ''' to whichever control raised the event.
    ''' </summary>
    Private Sub picImagen_MouseMove(sender As Object, e As MouseEventArgs) Handles picImagen.MouseMove
        lblX.Text = e.X.ToString
        lblY.Text = e.Y.ToString
        If seleccionado Then
            Dim pos As New Point
            pos.X = 0
            pos.Y = 0
            ' Only a left-button drag moves the label; the location is screen position minus the
            ' offset saved on MouseDown.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                pos = Control.MousePosition
                pos.X -= cls.ImgEdit.X
                pos.Y -= cls.ImgEdit.Y
                cls.ImgEdit.lblTexto.Location = pos
            End If
        End If
    End Sub

    Private Sub btnUrl_Click(sender As Object, e As EventArgs) Handles btnUrl.Click
        Dim f As New FrmIngresar("Ingrese la URL", "URL", IIf(cls.Foto.getAdicional("url_foto") = "", "www.", cls.Foto.getAdicional("url_foto")), "S"c, 0, True, True)
        modEstilos.ClsEstilo.AplicarEstilo(f, modEntities.ClsVariablesSesion.Instancia)
        If f.ShowDialog = DialogResult.OK Then
            cls.Foto.setAdicional("url_foto", f.Tag)
        End If
    End Sub

    Private Sub btnAlinearDerecha_Click(sender As Object, e As EventArgs) Handles btnAlinearDerecha.Click
        Dim ctrl As Control = DirectCast(sender.owner, ContextMenuStrip).SourceControl
        Dim imgEdit As ImgEdit = cls.lstImageEdit.Find(Function(x) x.lblTexto.Name = ctrl.Name)
        ' Alignment affects the label and the StringFormat chosen in btnPreview_Click.
        imgEdit.lblTexto.TextAlign = System.Drawing.ContentAlignment.BottomRight
    End Sub

    Private Sub btnAlinearIzquierda_Click(sender As Object, e As EventArgs) Handles btnAlinearIzquierda.Click
        Dim ctrl As Control = DirectCast(sender.owner, ContextMenuStrip).SourceControl
        Dim imgEdit As ImgEdit = cls.lstImageEdit.Find(Function(x) x.lblTexto.Name = ctrl.Name)
        imgEdit.lblTexto.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    End Sub
    Private Sub btnCentrar_Click(sender As Object, e As EventArgs) Handles btnCentrar.Click
        Dim ctrl As Control = DirectCast(sender.owner, ContextMenuStrip).SourceControl
        Dim imgEdit As ImgEdit = cls.lstImageEdit.Find(Function(x) x.lblTexto.Name = ctrl.Name)
        imgEdit.lblTexto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        ' Saving goes through cls before the dialog closes with OK; btnCancelar closes without
        ' saving and without setting DialogResult.
        cls.GuardarDatos()
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub
End Class
