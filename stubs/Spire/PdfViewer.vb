' Stand-in for Spire.PdfViewer.Forms.PdfViewer (Spire.PDFViewer for WinForms), not Spire's code: it does
' not render; LoadFromStream reads the document and the control shows what it holds in its Text,
' e.g. "PDF 1.4, 3 páginas".
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Spire.PdfViewer.Forms

    Public Class PdfViewer
        Inherits Control

        Public Property FindTextHighLightColor As Color
        Public Property IgnoreCase As Boolean
        Public Property IsToolBarVisible As Boolean
        Public Property MultiPagesThreshold As Integer
        Public Property Threshold As Integer
        Public Property ViewerBackgroundColor As Color = Color.FromArgb(229, 229, 229)

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        ''' <summary>Reads the whole stream; the pages are the /Type /Page objects, or else the largest /Count.</summary>
        Public Sub LoadFromStream(stream As Stream)
            Dim ms As New MemoryStream
            stream.CopyTo(ms)
            Dim s = System.Text.Encoding.GetEncoding(28591).GetString(ms.ToArray)
            Dim m = Regex.Match(s, "^%PDF-(\d\.\d)")
            If Not m.Success Then
                Me.Text = "No es un documento PDF (" & ms.Length & " bytes)"
            Else
                Dim paginas = Regex.Matches(s, "/Type\s*/Page(?![a-zA-Z])").Count
                If paginas = 0 Then paginas = Regex.Matches(s, "/Count\s+(\d+)").Cast(Of Match).Select(Function(c) CInt(c.Groups(1).Value)).DefaultIfEmpty(0).Max
                Me.Text = "PDF " & m.Groups(1).Value & ", " & paginas & If(paginas = 1, " página", " páginas")
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(ViewerBackgroundColor)
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
        End Sub
    End Class

End Namespace
