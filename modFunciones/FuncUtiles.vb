Imports System.IO
Imports System.Drawing.Imaging

Public Module FuncUtiles

    ''' <summary>A Boolean value (Nothing = unset) with its text, for combo boxes.</summary>
    Public Class datoBooleano
        Public Property id As Boolean?
        Public Property valor As String
        Public Sub New(id As Boolean?, valor As String)
            Me.id = id
            Me.valor = valor
        End Sub
        Public Overrides Function ToString() As String
            Return If(id.HasValue, id.Value.ToString, "")
        End Function
    End Class

    ''' <summary>A key with its text, for combo boxes and variable lists.</summary>
    Public Class datoCadena
        Public Property id As String
        Public Property valor As String
        Public Sub New(id As String, valor As String)
            Me.id = id
            Me.valor = valor
        End Sub
        Public Overrides Function ToString() As String
            Return id
        End Function
    End Class

#Region "Rutas"
    Public Function GetFileNameFromPath(path As String) As String
        Return IO.Path.GetFileName(path)
    End Function

    Public Function GetFileNameWithoutExtFromPath(path As String) As String
        Return IO.Path.GetFileNameWithoutExtension(path)
    End Function

    ''' <summary>The extension with its dot (".jpg"), or "".</summary>
    Public Function GetExtensionFromPath(path As String) As String
        Return IO.Path.GetExtension(path)
    End Function

    Public Function GetDirFromPath(path As String) As String
        Return IO.Path.GetDirectoryName(path)
    End Function
#End Region

#Region "Imagenes"
    ''' <summary>The image held in the bytes, or Nothing when there are none or they are not an image.</summary>
    Public Function GetImageFromBytes(bytes As Byte()) As Image
        If bytes Is Nothing OrElse bytes.Length = 0 Then Return Nothing
        Try
            Return Image.FromStream(New MemoryStream(bytes))
        Catch ex As ArgumentException
            Return Nothing
        End Try
    End Function

    Public Function Bytes2Image(bytes As Byte()) As Image
        Return GetImageFromBytes(bytes)
    End Function

    ''' <summary>The image encoded in its own format (PNG when it has none), or Nothing.</summary>
    Public Function Image2Bytes(img As Image) As Byte()
        If img Is Nothing Then Return Nothing
        Dim fmt As ImageFormat = img.RawFormat
        If Not ImageCodecInfo.GetImageEncoders.Any(Function(c) c.FormatID = fmt.Guid) Then fmt = ImageFormat.Png
        Using ms As New MemoryStream
            img.Save(ms, fmt)
            Return ms.ToArray
        End Using
    End Function

    ''' <summary>Asks for a picture file and returns it, scaled to ancho x alto when given; Nothing when cancelled.</summary>
    Public Function NewImage(Optional ancho As Integer = 0, Optional alto As Integer = 0, Optional directorioInicial As String = "") As Image
        Using ofd As New OpenFileDialog
            ofd.Title = "Seleccione una imagen"
            ofd.Filter = "Imágenes|*.jpg;*.jpeg;*.png;*.gif;*.bmp;*.tif;*.tiff;*.ico|Todos los archivos|*.*"
            If directorioInicial <> "" Then ofd.InitialDirectory = directorioInicial
            If ofd.ShowDialog <> DialogResult.OK Then Return Nothing
            Dim img As Image
            Using orig = Image.FromFile(ofd.FileName)
                img = If(ancho > 0 AndAlso alto > 0, New Bitmap(orig, ancho, alto), New Bitmap(orig))
            End Using
            Return img
        End Using
    End Function
#End Region

#Region "Controles"
    ''' <summary>A small window holding the given progress bar and, beside it, the given label.</summary>
    Public Function FormularioProgreso(pb As ProgressBar, lbl As Label) As Form
        Dim frm As New Form With {.Name = "FrmProgreso", .Text = "Procesando...", .FormBorderStyle = FormBorderStyle.FixedToolWindow,
            .StartPosition = FormStartPosition.CenterScreen, .ClientSize = New Size(320, 40), .ShowInTaskbar = False, .ControlBox = False, .TopMost = True}
        pb.SetBounds(8, 8, 250, 24)
        lbl.SetBounds(264, 12, 50, 20)
        lbl.Text = "0%"
        frm.Controls.Add(pb)
        frm.Controls.Add(lbl)
        Return frm
    End Function

    Private Function AnchoTextoMaximo(textos As IEnumerable(Of String), fuente As Font) As Integer
        Return textos.Select(Function(t) TextRenderer.MeasureText(If(t, ""), fuente).Width).DefaultIfEmpty(0).Max
    End Function

    ''' <summary>Widens the drop-down of the combo box to its longest item.</summary>
    Public Sub cbxAjustaAncho(cbx As ComboBox)
        Dim ancho = AnchoTextoMaximo(cbx.Items.Cast(Of Object).Select(Function(i) cbx.GetItemText(i)), cbx.Font) + SystemInformation.VerticalScrollBarWidth + 4
        cbx.DropDownWidth = Math.Max(cbx.Width, ancho)
    End Sub

    ''' <summary>Widens the drop-down of the Telerik-style list (its inner ComboBox) to its longest item.</summary>
    Public Sub cbxAjustaAnchoLista(cbx As Telerik.WinControls.UI.RadDropDownList)
        Dim cb = cbx.Controls.OfType(Of ComboBox).FirstOrDefault
        If cb Is Nothing Then Return
        cb.DropDownWidth = Math.Max(cbx.Width, AnchoTextoMaximo(cbx.Items.Select(Function(i) i.Text), cbx.Font) + SystemInformation.VerticalScrollBarWidth + 4)
    End Sub

    ''' <summary>Keystroke filter for a number text box: digits, one decimal separator with at most
    ''' <paramref name="decimales"/> digits after it, and a leading minus when allowed. A refused key
    ''' comes back as Chr(0).</summary>
    Public Function contDecimal(txt As TextBox, c As Char, permiteNegativo As Boolean, decimales As Integer) As Char
        If Char.IsControl(c) Then Return c
        Dim sep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim texto As String = txt.Text.Remove(txt.SelectionStart, txt.SelectionLength)
        Dim pos As Integer = txt.SelectionStart
        If c = "."c OrElse c = ","c Then c = sep(0)
        Dim nuevo As String = texto.Insert(pos, c)
        Dim iSep As Integer = nuevo.IndexOf(sep(0))
        If Char.IsDigit(c) Then
            If iSep >= 0 AndAlso pos > iSep AndAlso nuevo.Length - iSep - 1 > decimales Then Return Chr(0)
            Return c
        ElseIf c = sep(0) Then
            If decimales > 0 AndAlso Not texto.Contains(sep(0)) AndAlso nuevo.Length - pos - 1 <= decimales Then Return c
        ElseIf c = "-"c Then
            If permiteNegativo AndAlso pos = 0 AndAlso Not texto.Contains("-") Then Return c
        End If
        Return Chr(0)
    End Function
#End Region

    ''' <summary>True when every word of <paramref name="buscado"/> appears in <paramref name="texto"/>, ignoring case.</summary>
    Public Function ContienePalabras(texto As String, buscado As String) As Boolean
        Dim t As String = If(texto, "").ToUpperInvariant
        Return If(buscado, "").ToUpperInvariant.Split({" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries).All(Function(p) t.Contains(p))
    End Function

End Module
