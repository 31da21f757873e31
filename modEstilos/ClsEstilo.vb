Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>The program's look: a named colour palette applied to forms, grids and single properties.</summary>
Public Class ClsEstilo

    ''' <summary>The palette; names are compared ignoring case.</summary>
    Private Shared ReadOnly Paleta As New Dictionary(Of String, Color)(StringComparer.OrdinalIgnoreCase) From {
        {"ColorFondo", Color.WhiteSmoke}, {"ForeColor", Color.Black}, {"ColorResaltado", Color.SteelBlue},
        {"ColorEncabezado", Color.LightSteelBlue}, {"ColorSeleccion", Color.LightSkyBlue}, {"SEMAFORO_ROJO", Color.Red}}

    Public Sub New(sesion As Object)
    End Sub

    ''' <summary>Styles the control and, when <paramref name="recursivo"/>, everything inside it.</summary>
    Public Sub AplicarEstilo(ctrl As Control, recursivo As Boolean)
        Estilar(ctrl, recursivo)
    End Sub

    ''' <summary>Styles the control (usually a form) and everything inside it.</summary>
    Public Shared Sub AplicarEstilo(ctrl As Control, Optional sesion As Object = Nothing)
        Estilar(ctrl, True)
    End Sub

    Private Shared Sub Estilar(c As Control, recursivo As Boolean)
        If TypeOf c Is Form Then
            c.BackColor = Paleta("ColorFondo")
            c.ForeColor = Paleta("ForeColor")
        ElseIf TypeOf c Is DataGridView Then
            Dim g = DirectCast(c, DataGridView)
            g.BackgroundColor = Paleta("ColorFondo")
            g.EnableHeadersVisualStyles = False
            g.ColumnHeadersDefaultCellStyle.BackColor = Paleta("ColorEncabezado")
            g.ColumnHeadersDefaultCellStyle.ForeColor = Paleta("ForeColor")
            g.DefaultCellStyle.ForeColor = Paleta("ForeColor")
            g.DefaultCellStyle.SelectionBackColor = Paleta("ColorSeleccion")
            g.DefaultCellStyle.SelectionForeColor = Paleta("ForeColor")
        End If
        If recursivo Then
            For Each h As Control In c.Controls
                Estilar(h, True)
            Next
        End If
    End Sub

    ''' <summary>Sets the colour property named <paramref name="propiedad"/> (any case) of the control to the
    ''' palette colour <paramref name="nombreColor"/> (or the known colour of that name).</summary>
    Public Shared Sub AplicarPropiedad(ctrl As Object, propiedad As String, nombreColor As String)
        Dim col As Color
        If Not Paleta.TryGetValue(nombreColor, col) Then col = Color.FromName(nombreColor)
        ctrl.GetType.GetProperty(propiedad, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase).SetValue(ctrl, col)
    End Sub

    ''' <summary>The colour back from the text that Color.ToString wrote ("Color [Red]",
    ''' "Color [A=255, R=1, G=2, B=3]"); Transparent for an empty text.</summary>
    Public Shared Function getColor(texto As String) As Color
        If String.IsNullOrWhiteSpace(texto) Then Return Color.Transparent
        Dim m = Regex.Match(texto, "^\s*Color\s*\[(.*)\]\s*$")
        Dim interior As String = If(m.Success, m.Groups(1).Value, texto).Trim
        If Not interior.Contains("=") Then Return If(interior = "Empty", Color.Empty, Color.FromName(interior))
        Dim v = Regex.Matches(interior, "([ARGB])=(\d+)").Cast(Of Match).ToDictionary(Function(x) x.Groups(1).Value, Function(x) CInt(x.Groups(2).Value))
        Return Color.FromArgb(If(v.ContainsKey("A"), v("A"), 255), v("R"), v("G"), v("B"))
    End Function

    ''' <summary>Makes the controls and everything inside them read-only: text boxes become ReadOnly,
    ''' other input controls are disabled, labels and containers stay as they are.</summary>
    Public Shared Sub SoloLecturaHijos(controles As Control.ControlCollection)
        For Each c As Control In controles
            If TypeOf c Is TextBoxBase Then
                DirectCast(c, TextBoxBase).ReadOnly = True
            ElseIf TypeOf c Is Label Then
            ElseIf TypeOf c Is Panel OrElse TypeOf c Is SplitContainer OrElse TypeOf c Is GroupBox OrElse TypeOf c Is TabControl Then
                SoloLecturaHijos(c.Controls)
            Else
                c.Enabled = False
            End If
        Next
    End Sub
End Class
