''' <summary>
''' A bar that edits the font (family, size, bold, italic, underline) and the colour of an object
''' through the properties named in Iniciar (e.g. a Label's "Font" and "ForeColor").
''' </summary>
Public Class UCBarraFormato
    Inherits UserControl

    ''' <summary>
    ''' Every installed family name is listed, but the DropDown style also accepts typed text.
    ''' CambioFuente passes whatever text the box holds straight to the Font constructor.
    ''' </summary>
    Public ReadOnly cbxFuente As New ComboBox With {.Name = "cbxFuente", .DropDownStyle = ComboBoxStyle.DropDown, .Width = 100}
    ''' <summary>
    ''' The listed sizes are only suggestions. Any typed text is parsed by CambioFuente, and text
    ''' that is not numeric, or is zero or less, falls back to the current size.
    ''' </summary>
    Public ReadOnly cbxTamanio As New ComboBox With {.Name = "cbxTamanio", .DropDownStyle = ComboBoxStyle.DropDown, .Width = 42}
    ''' <summary>
    ''' Each toggle's own face shows the style it sets, so "N" is drawn bold, "K" italic and "S"
    ''' underlined.
    ''' </summary>
    Public ReadOnly chkNegrita As CheckBox = Boton("chkNegrita", "N", FontStyle.Bold)
    Public ReadOnly chkCursiva As CheckBox = Boton("chkCursiva", "K", FontStyle.Italic)
    Public ReadOnly chkSubrayado As CheckBox = Boton("chkSubrayado", "S", FontStyle.Underline)
    ''' <summary>
    ''' The button has no text. MostrarValores paints its BackColor with the current colour, so it
    ''' works as a swatch.
    ''' </summary>
    Public ReadOnly btnColor As New Button With {.Name = "btnColor", .Size = New Size(24, 23), .FlatStyle = FlatStyle.Flat}
    Public ReadOnly dlgColor As New ColorDialog

    ''' <summary>
    ''' The target object that is read and written by reflection. While it is Nothing, the bar keeps
    ''' the font and colour itself in _fuente and _color.
    ''' </summary>
    Private _objeto As Object
    Private _fuente As Font
    Private _color As Color
    ''' <summary>
    ''' True while MostrarValores pushes values into the controls. The Changed events those
    ''' assignments raise would otherwise reach CambioFuente and write a font back to the target.
    ''' </summary>
    Private cargando As Boolean

    Public Sub New()
        Dim flp As New FlowLayoutPanel With {.Name = "flpBarra", .Dock = DockStyle.Fill, .WrapContents = False, .Margin = New Padding(0)}
        cbxFuente.Items.AddRange(FontFamily.Families.Select(Function(f) f.Name).ToArray)
        cbxTamanio.Items.AddRange({"8", "9", "10", "11", "12", "14", "16", "18", "20", "24", "28", "36", "48", "72"})
        flp.Controls.AddRange({cbxFuente, cbxTamanio, chkNegrita, chkCursiva, chkSubrayado, btnColor})
        For Each c As Control In flp.Controls
            c.Margin = New Padding(1, 2, 1, 0)
        Next
        Controls.Add(flp)
        ' This width fits the six controls in one row, and WrapContents False keeps them from
        ' wrapping.
        Size = New Size(269, 27)
        ' SelectedIndexChanged covers picking from the list. Validated covers typed text, which
        ' only counts once focus leaves the box.
        For Each c In {cbxFuente, cbxTamanio}
            AddHandler c.SelectedIndexChanged, AddressOf CambioFuente
            AddHandler c.Validated, AddressOf CambioFuente
        Next
        For Each c In {chkNegrita, chkCursiva, chkSubrayado}
            AddHandler c.CheckedChanged, AddressOf CambioFuente
        Next
        ' The dialog opens on the current colour. Only OK writes back, and it goes through
        ' PropiedadColor so that both the target and the swatch update.
        AddHandler btnColor.Click, Sub()
                                       dlgColor.Color = PropiedadColor
                                       If dlgColor.ShowDialog = DialogResult.OK Then PropiedadColor = dlgColor.Color
                                   End Sub
    End Sub

    Private Shared Function Boton(nombre As String, texto As String, estilo As FontStyle) As CheckBox
        Return New CheckBox With {.Name = nombre, .Text = texto, .Appearance = Appearance.Button, .Size = New Size(24, 23),
            .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font(SystemFonts.DefaultFont, estilo)}
    End Function

    ''' <summary>Name of the target's Font property.</summary>
    Public Property NombrePropiedadFuente As String

    ''' <summary>Name of the target's Color property.</summary>
    Public Property NombrePropiedadColor As String

    ''' <summary>The target's font (the bar's own when there is no target); set, it goes to the target.</summary>
    Public Property PropiedadFuente As Font
        Get
            ' Falls back to _fuente when Leer gives Nothing: no target, an empty property name, or
            ' a target property that holds Nothing.
            Return If(Leer(NombrePropiedadFuente), _fuente)
        End Get
        Set(value As Font)
            ' _fuente is kept in step even when a target exists. MostrarValores then refreshes the
            ' controls from the value read back through the getter.
            _fuente = value
            Escribir(NombrePropiedadFuente, value)
            MostrarValores()
        End Set
    End Property

    ''' <summary>The target's colour (the bar's own when there is no target); set, it goes to the target.</summary>
    Public Property PropiedadColor As Color
        Get
            Dim v = Leer(NombrePropiedadColor)
            ' A Color is a structure, so the getter unboxes it. Nothing from Leer means the bar's
            ' own _color is used.
            Return If(v Is Nothing, _color, CType(v, Color))
        End Get
        Set(value As Color)
            _color = value
            Escribir(NombrePropiedadColor, value)
            MostrarValores()
        End Set
    End Property

    ''' <summary>Binds the bar to <paramref name="objeto"/> (Nothing for none) and its properties;
    ''' <paramref name="deshabilitado"/> greys the bar out.</summary>
    Public Sub Iniciar(objeto As Object, nombrePropiedadFuente As String, nombrePropiedadColor As String, deshabilitado As Boolean)
        ' The target and names are stored before MostrarValores runs, so the controls show the new
        ' target's values.
        _objeto = objeto
        Me.NombrePropiedadFuente = nombrePropiedadFuente
        Me.NombrePropiedadColor = nombrePropiedadColor
        Enabled = Not deshabilitado
        MostrarValores()
    End Sub

    ''' <summary>
    ''' The name must match a public property of the target's runtime type, case included.
    ''' </summary>
    Private Function Leer(nombre As String) As Object
        If _objeto Is Nothing OrElse String.IsNullOrEmpty(nombre) Then Return Nothing
        Return _objeto.GetType.GetProperty(nombre).GetValue(_objeto)
    End Function

    ''' <summary>
    ''' The value must be assignable to the named property's type, because SetValue is called with
    ''' it unchanged.
    ''' </summary>
    Private Sub Escribir(nombre As String, valor As Object)
        If _objeto Is Nothing OrElse String.IsNullOrEmpty(nombre) Then Return
        _objeto.GetType.GetProperty(nombre).SetValue(_objeto, valor)
    End Sub

    ''' <summary>
    ''' The font is read once. When it is Nothing, the font controls keep whatever they showed
    ''' before.
    ''' </summary>
    Private Sub MostrarValores()
        cargando = True
        Dim f = PropiedadFuente
        If f IsNot Nothing Then
            cbxFuente.Text = f.FontFamily.Name
            ' Up to two decimals are shown: 9 shows as "9", 8.25 as "8.25".
            cbxTamanio.Text = f.SizeInPoints.ToString("0.##")
            chkNegrita.Checked = f.Bold
            chkCursiva.Checked = f.Italic
            chkSubrayado.Checked = f.Underline
        End If
        ' Color.Empty means no colour was set, so the swatch shows the ordinary control face.
        btnColor.BackColor = If(PropiedadColor.IsEmpty, SystemColors.Control, PropiedadColor)
        cargando = False
    End Sub

    ''' <summary>
    ''' A whole new Font is built from all five controls, whichever control raised the event.
    ''' </summary>
    Private Sub CambioFuente(sender As Object, e As EventArgs)
        If cargando Then Return
        Dim tam As Single
        ' With the text "abc" or "0", the current font's size is used, or 9 when there is no font.
        ' Parsing follows the current culture.
        If Not Single.TryParse(cbxTamanio.Text, tam) OrElse tam <= 0 Then tam = If(PropiedadFuente?.SizeInPoints, 9)
        ' The styles are combined as flags. With bold and underline checked, the result is Bold Or
        ' Underline = 1 Or 4 = 5.
        Dim estilo = If(chkNegrita.Checked, FontStyle.Bold, 0) Or If(chkCursiva.Checked, FontStyle.Italic, 0) Or If(chkSubrayado.Checked, FontStyle.Underline, 0)
        ' An empty family box uses the default system font's family. The setter writes to the
        ' target and calls MostrarValores, whose cargando flag stops the control updates from
        ' re-entering here.
        PropiedadFuente = New Font(If(cbxFuente.Text = "", SystemFonts.DefaultFont.FontFamily.Name, cbxFuente.Text), tam, CType(estilo, FontStyle))
    End Sub
End Class
