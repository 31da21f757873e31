''' <summary>
''' Asks for one value. Types: "S" text, "V" long text, "D" number, "F" date, or a list (DataSource
''' with value and display members). With DialogResult OK, Tag holds the text, the Decimal (or ""
''' when left empty), the Date, or the chosen item of the list.
''' </summary>
Public Class FrmIngresar
    Inherits Form

    Public ReadOnly lblMensaje As New Label With {.Name = "lblMensaje", .AutoSize = False}
    Public ReadOnly txtValor As New TextBox With {.Name = "txtValor"}
    Public ReadOnly dtpValor As New DateTimePicker With {.Name = "dtpValor", .Format = DateTimePickerFormat.Short}
    Public ReadOnly cbxValor As New ComboBox With {.Name = "cbxValor", .DropDownStyle = ComboBoxStyle.DropDownList}
    Public ReadOnly btnAceptar As New Button With {.Name = "btnAceptar", .Text = "Aceptar"}
    Public ReadOnly btnCancelar As New Button With {.Name = "btnCancelar", .Text = "Cancelar", .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Chosen by the constructor that runs: "L" for the list one, otherwise the uppercased letter
    ''' passed in. It decides which control is shown and what btnAceptar_Click stores in Tag.
    ''' </summary>
    Private ReadOnly tipo As Char
    Private ReadOnly seleccionado As Object
    Private ReadOnly valueMember As String

    ''' <param name="tipo">"S" text, "V" long text, "D" number, "F" date.</param>
    ''' <remarks>The callers pass maxLargo 0, permiteVacio and seleccionarTexto True: no limit, empty allowed, text selected.</remarks>
    Public Sub New(mensaje As String, titulo As String, valor As String, Optional tipo As Char = "S"c, Optional maxLargo As Integer = 0,
                   Optional permiteVacio As Boolean = True, Optional seleccionarTexto As Boolean = True)
        ' Uppercasing makes "f" behave like "F". A letter with no case below gets the single-line
        ' text box and returns its text.
        Me.tipo = Char.ToUpper(tipo)
        Dim ctl As Control = txtValor
        Select Case Me.tipo
            Case "F"c
                Dim d As Date
                ' An empty or unparseable valor starts the picker at today's date.
                dtpValor.Value = If(Date.TryParse(valor, d), d, Date.Today)
                ctl = dtpValor
            Case "V"c
                txtValor.Multiline = True
                txtValor.AcceptsReturn = True
                txtValor.ScrollBars = ScrollBars.Vertical
                txtValor.Height = 100
            Case "D"c
                ' Negatives are allowed, with up to 10 decimals. A refused key is replaced by the
                ' Chr(0) that contDecimal returns. The click handler still parses the text.
                AddHandler txtValor.KeyPress, Sub(s, e) e.KeyChar = FuncUtiles.contDecimal(txtValor, e.KeyChar, True, 10)
        End Select
        ' The text is set for every tipo, even "F", where the box is never added to the form.
        txtValor.Text = valor
        Armar(mensaje, titulo, ctl)
    End Sub

    ''' <summary>Choice from a list; <paramref name="seleccionado"/> is compared, as text, with each item's value.</summary>
    Public Sub New(mensaje As String, titulo As String, lista As Object, valueMember As String, displayMember As String, Optional seleccionado As Object = Nothing)
        tipo = "L"c
        ' Kept until OnLoad, where it is matched against the bound items.
        Me.seleccionado = seleccionado
        Me.valueMember = valueMember
        cbxValor.DisplayMember = displayMember
        cbxValor.ValueMember = valueMember
        cbxValor.DataSource = lista
        Armar(mensaje, titulo, cbxValor)
    End Sub

    Private Sub Armar(mensaje As String, titulo As String, ctl As Control)
        Name = "FrmIngresar"
        Text = titulo
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        lblMensaje.Text = mensaje
        lblMensaje.SetBounds(10, 10, 380, 34)
        ' The control keeps its own height. For "V" (100) the buttons land at 48+100+10=158, and
        ' the client height becomes 158+25+10=193.
        ctl.SetBounds(10, 48, 380, ctl.Height)
        btnAceptar.SetBounds(234, ctl.Bottom + 10, 75, 25)
        btnCancelar.SetBounds(315, ctl.Bottom + 10, 75, 25)
        ClientSize = New Size(400, btnAceptar.Bottom + 10)
        Controls.AddRange({lblMensaje, ctl, btnAceptar, btnCancelar})
        ' Without an AcceptButton, Enter in the long-text box adds a line instead of accepting.
        If tipo <> "V"c Then AcceptButton = btnAceptar
        CancelButton = btnCancelar
        AddHandler btnAceptar.Click, AddressOf btnAceptar_Click
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        If tipo = "L"c AndAlso seleccionado IsNot Nothing Then
            For i = 0 To cbxValor.Items.Count - 1
                Dim it = cbxValor.Items(i)
                ' With no valueMember the item itself is compared. An unknown property name yields
                ' Nothing through ?., which converts to "".
                Dim v = If(String.IsNullOrEmpty(valueMember), it, ComponentModel.TypeDescriptor.GetProperties(it)(valueMember)?.GetValue(it))
                ' Both sides are compared as text, so 5 and "5" match, and the first match wins.
                If Convert.ToString(v) = Convert.ToString(seleccionado) Then cbxValor.SelectedIndex = i : Exit For
            Next
        End If
        ' Selecting the text means typing replaces the initial value.
        txtValor.SelectAll()
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs)
        Select Case tipo
            Case "L"c
                Tag = cbxValor.SelectedItem
            Case "F"c
                Tag = dtpValor.Value.Date
            Case Else
                Dim t As String = txtValor.Text
                Dim d As Decimal
                ' Blank text skips the check. A non-number returns before DialogResult is set, so
                ' the dialog stays open.
                If tipo = "D"c AndAlso t.Trim <> "" AndAlso Not Decimal.TryParse(t, d) Then
                    MessageBox.Show("Debe indicar un número.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                ' With a comma culture, "12,5" becomes 12.5D; blank text is stored as typed.
                Tag = If(tipo = "D"c AndAlso t.Trim <> "", CObj(d), t)
        End Select
        ' Setting DialogResult closes the modal dialog with OK.
        DialogResult = DialogResult.OK
    End Sub
End Class
