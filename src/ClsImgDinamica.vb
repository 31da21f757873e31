''' <summary>
''' Builds a 32 by 32 placeholder bitmap. A fixed list of points is parsed from embedded JSON into
''' the private point class and filled as one polygon in the caller's color. The given text is then
''' drawn over the polygon in bold 8-point black Arial, starting at (7,7). Every drawing object is
''' disposed before returning, and the bitmap itself passes to the caller.
''' </summary>
Public Class ClsImgDinamica
    Private Class pixeles
        Public Property y As Integer
        Public Property x As Integer
    End Class
    Public Shared Function getPlaceHolder(Color As Color, Letra As String) As Image
        'Initialize a new Bitmap (dummy image)  
        Dim imageFile = New Bitmap(32, 32)
        Dim graph = Graphics.FromImage(imageFile)
        'Initialize a brush  
        Dim brush As SolidBrush = New SolidBrush(Color)
        ' The JSON keys match the private class's property names, so each entry becomes one
        ' vertex, and the vertices are joined in the order listed to form the outline.
        Dim lstPixeles As List(Of pixeles) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of pixeles))("[
	                        {""y"":4,""x"":9},
	                        {""y"":6,""x"":6},
	                        {""y"":8,""x"":5},
	                        {""y"":10,""x"":4},	
	                        {""y"":13,""x"":4},
	                        {""y"":19,""x"":7},
	                        {""y"":22,""x"":9},
	                        {""y"":26,""x"":12},
	                        {""y"":24,""x"":13},
	                        {""y"":21,""x"":15},
	                        {""y"":19,""x"":16},
	                        {""y"":16,""x"":18},
	                        {""y"":14,""x"":19},
	                        {""y"":13,""x"":19},
	                        {""y"":10,""x"":19},
	                        {""y"":9,""x"":19},
	                        {""y"":7,""x"":18},
	                        {""y"":6,""x"":17},
	                        {""y"":5,""x"":16},
	                        {""y"":4,""x"":13}
                        ]")
        Dim p = (From x In lstPixeles
                 Select New Point With {.X = x.x, .Y = x.y}).ToArray
        graph.FillPolygon(brush, p)
        Dim fuente As New Font("Arial", 8, FontStyle.Bold)
        Dim negro As New SolidBrush(System.Drawing.Color.Black)
        ' The text is neither measured nor clipped, so anything too long for the space right of
        ' x=7 runs past the bitmap edge and is lost.
        graph.DrawString(Letra,
        fuente,
        negro,
        7, 7)
        fuente.Dispose()
        negro.Dispose()
        brush.Dispose()
        graph.Dispose()

        Return imageFile
    End Function

End Class
