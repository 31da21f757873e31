' Captures a handwritten signature and a typed name, then hands both to the caller. Load creates a
' bitmap the size of the canvas, whitens it and shows it in the picture box. Holding the left
' button and moving the mouse draws line segments onto that bitmap with the current pen. Guardar
' stores the bitmap in Tag and the name in aclaracion, then returns OK. F1 confines the cursor to
' the canvas; F3 or closing the form frees it.
Imports System.Runtime.InteropServices.ComTypes
Imports System.Threading.Thread
Imports modEstilos.ClsEstilo
Imports modEntities

Public Class FrmFirmaDigital
    Dim bmFirma As Bitmap
    Dim posIni As Point
    Dim bolígrafo As Pen
    Dim g As Graphics

    Dim firmaOblig1 As Integer
    Dim firmaOblig2 As Integer

    Public aclaracion As String


    ''' <summary>
    ''' Runs before the focused control sees a key. Function keys are only observed here and always
    ''' passed to the base handler, so they keep their normal behaviour.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Static tecleSoloUno As Keys = Keys.None
        Dim pulsadaTecla As Boolean = PulsadaTeclaFuncion(keyData)
        Static CursorLocked As Boolean = False

        Dim locX As Integer = HojaFirma.Location.X
        Dim locY As Integer = HojaFirma.Location.Y
        ' The canvas location is relative to the form's client area, and Cursor.Clip needs screen
        ' coordinates, so the point is converted first.
        Dim p As Point = PointToScreen(New Point(locX, locY))
        Dim r As New Rectangle(p, HojaFirma.Size)

        If pulsadaTecla Then
            'devolvemos la llamada al método base de la clase Control
            If tecleSoloUno = Keys.None Then
                tecleSoloUno = keyData
            End If

            If keyData = Keys.F1 Then
                Cursor.Clip = r
                CursorLocked = True
            End If

            If keyData = Keys.F3 Then
                ' An empty rectangle clears the clip, letting the cursor move over the whole
                ' screen again.
                Cursor.Clip = New Rectangle()
                CursorLocked = False
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    Private Function PulsadaTeclaFuncion(ByVal keyData As Keys) As Boolean
        ' Returns True only for the plain keys F1 to F12. Modifiers are part of keyData, so
        ' Shift+F1 returns False.
        Dim count = (From tecla In {Keys.F1, Keys.F2, Keys.F3, Keys.F4, Keys.F5, Keys.F6, Keys.F7, Keys.F8, Keys.F9, Keys.F10, Keys.F11, Keys.F12}
                 Where tecla = keyData
                 Select tecla).Count
        Return count > 0
    End Function

    Private Sub FrmFirmaDigital_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        ' Must run before any drawing handler, since they all use bmFirma. Its size is fixed here,
        ' so a later resize of the canvas does not grow it.
        bmFirma = New Bitmap(HojaFirma.ClientSize.Width, HojaFirma.ClientSize.Height)
        Borra()

        HojaFirma.Image = bmFirma

        bolígrafo = New Pen(Color.Black, 3.0F)
        bolígrafo.LineJoin = Drawing2D.LineJoin.Round
        Guardar.Select()
        txtNombre.CharacterCasing = CharacterCasing.Upper
    End Sub


    Private Sub HojaFirma_MouseDown(sender As Object, e As MouseEventArgs) Handles HojaFirma.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            posIni = e.Location
        End If
    End Sub

    Private Sub HojaFirma_MouseMove(sender As Object, e As MouseEventArgs) Handles HojaFirma.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Aquí pintamos
            g = Graphics.FromImage(bmFirma)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.DrawLine(bolígrafo, posIni, e.Location)
            ' Moving the start point to the current point makes consecutive moves join into one
            ' continuous stroke.
            posIni = e.Location
            g.Dispose()

            ' Forzar repintado del PictureBox
            HojaFirma.Invalidate()
            firmaOblig1 = g.GetHashCode() 'la firma que se ha capturado
        End If
    End Sub

    Public Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        ' Callers read the signature from Tag after an OK result; the form's own bitmap is handed
        ' over.
        Me.Tag = bmFirma
        aclaracion = txtNombre.Text
        HojaFirma.Invalidate()
        DialogResult = DialogResult.OK

    End Sub

    Private Sub Limpiar_Click(sender As Object, e As EventArgs) Handles Limpiar.Click
        Borra()
        HojaFirma.Invalidate()
        firmaOblig1 = 0
    End Sub

    Private Sub Borra()
        Dim g As Graphics = Graphics.FromImage(bmFirma)
        g.FillRectangle(Brushes.White, 0, 0, bmFirma.Width, bmFirma.Height)
        g.Dispose()
    End Sub

    Private Sub N1_Click(sender As Object, e As EventArgs) Handles N1.Click
        ' The old pen is disposed before being replaced, because a Pen holds a GDI resource.
        bolígrafo.Dispose()
        bolígrafo = New Pen(Color.Black, 1.0F)
        bolígrafo.LineJoin = Drawing2D.LineJoin.Round
    End Sub

    Private Sub N2_Click(sender As Object, e As EventArgs) Handles N2.Click
        bolígrafo.Dispose()
        bolígrafo = New Pen(Color.Black, 2.0F)
        bolígrafo.LineJoin = Drawing2D.LineJoin.Round
    End Sub

    Private Sub N3_Click(sender As Object, e As EventArgs) Handles N3.Click
        bolígrafo.Dispose()
        bolígrafo = New Pen(Color.Black, 3.0F)
        bolígrafo.LineJoin = Drawing2D.LineJoin.Round
    End Sub

    ''' <summary>
    ''' Wipes the drawing and closes without setting DialogResult, so a modal caller gets Cancel.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Borra()
        HojaFirma.Invalidate()
        Me.Close()

    End Sub

    Private Sub FrmFirmaDigital_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Frees the cursor if F1 confined it to the canvas.
        Cursor.Clip = New Rectangle()
    End Sub

    Private Sub FrmFirmaDigital_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If bolígrafo IsNot Nothing Then bolígrafo.Dispose()
    End Sub


End Class
