' Keeps a photo entity and a list of text-label overlays whose layout is stored in the photo's
' json string. GuardarDatos turns each label's position, text, colour, font and alignment into a
' jsonImg record. CargarConfiguracionImagen rebuilds the labels from those records, can swap each
' text for a value taken from a salutacion_linea, and can attach the labels to a parent control.
' getImagenSinVariables reloads the labels, loads the photo bytes and paints every label onto the
' image. Each lazy getter creates its object on first read, so these properties never return
' Nothing.
Imports Newtonsoft.Json

Public Class ClsImgEdit
    Property Foto As modEntities.foto
        Get
            If _foto Is Nothing Then _foto = New modEntities.foto
            Return _foto
        End Get
        Set(value As modEntities.foto)
            _foto = value
        End Set
    End Property


    Property Imagen As Image
        Get
            ' The fotoReal bytes win over foto, and the bundled resource is the last fallback. The
            ' setter writes only foto, so while fotoReal is set, the getter still returns the
            ' fotoReal image after an assignment.
            Dim img = modFunciones.FuncUtiles.Bytes2Image(Foto.fotoReal)
            If img Is Nothing Then img = modFunciones.FuncUtiles.Bytes2Image(Foto.foto)
            If img Is Nothing Then img = My.Resources.Resources.image_add
            Return img
        End Get
        Set(value As Image)
            Foto.foto = modFunciones.FuncUtiles.Image2Bytes(value)
        End Set
    End Property

    Property ImgEdit As ImgEdit
        Get
            If _ImgEdit Is Nothing Then _ImgEdit = New ImgEdit
            Return _ImgEdit
        End Get
        Set(value As ImgEdit)
            _ImgEdit = value
        End Set
    End Property

    Property lstImageEdit As List(Of modImagenes.ImgEdit)
        Get
            If _lstImageEdit Is Nothing Then _lstImageEdit = New List(Of modImagenes.ImgEdit)
            Return _lstImageEdit
        End Get
        Set(value As List(Of modImagenes.ImgEdit))
            _lstImageEdit = value
        End Set
    End Property

    Private _foto As modEntities.foto
    Private _ImgEdit As modImagenes.ImgEdit
    Private _lstImageEdit As List(Of ImgEdit)
    Property SalutacionLinea As modEntities.salutacion_linea
        Get
            If _SalutacionLinea Is Nothing Then _SalutacionLinea = New modEntities.salutacion_linea
            Return _SalutacionLinea
        End Get
        Set(value As modEntities.salutacion_linea)
            _SalutacionLinea = value
        End Set
    End Property
    Private _SalutacionLinea As modEntities.salutacion_linea


    Friend Sub GuardarDatos()
        ' With no labels, Foto.json is left as it was, so a layout saved earlier is kept rather
        ' than cleared.
        If lstImageEdit.Any Then
            Dim lst As New List(Of jsonImg)
            For Each img In lstImageEdit
                Dim json As New jsonImg
                json.x = img.x_img
                json.y = img.y_img
                json.nombreVariable = img.lblTexto.Text
                ' The colour is stored as a signed ARGB integer and restored with Color.FromArgb
                ' on load.
                json.font_color = img.lblTexto.ForeColor.ToArgb
                json.fontfamily = img.lblTexto.Font.FontFamily.Name
                ' font_size is an Integer, so the Single size is rounded to a whole number; for
                ' example, 8.25 is saved as 8.
                json.font_size = img.lblTexto.Font.Size
                json.font_bold = img.lblTexto.Font.Bold
                json.font_italic = img.lblTexto.Font.Italic
                json.font_underline = img.lblTexto.Font.Underline
                ' The enum value goes into a String property, so BottomLeft (256) is stored as
                ' "256" and converted back to ContentAlignment on load.
                json.alienacion = CInt(img.lblTexto.TextAlign)
                lst.Add(json)
            Next
            Foto.json = JsonConvert.SerializeObject(lst)
        End If
    End Sub

    Function getImagenSinVariables(f As modEntities.foto, sl As modEntities.salutacion_linea) As Image
        ' The PictureBox is placed in a throwaway Panel, and the result depends only on its Image.
        Dim pbx As New PictureBox
        Dim pnl As New Panel
        pnl.Controls.Add(pbx)

        Return getImagenSinVariables(f, sl, pbx)
    End Function
    ''' <summary>
    ''' Because pbx is passed ByRef, a new PictureBox created here for a Nothing argument goes back
    ''' to the caller. Any exception, including image bytes that do not convert, makes the function
    ''' return Nothing.
    ''' </summary>
    Function getImagenSinVariables(f As modEntities.foto, sl As modEntities.salutacion_linea, ByRef pbx As PictureBox) As Image
        Try
            If pbx Is Nothing Then
                pbx = New PictureBox
                Dim pnl As New Panel
                pnl.Controls.Add(pbx)
            End If

            ' This clears and rebuilds lstImageEdit from f's JSON. Labels that were added to the
            ' list but never saved are therefore lost before drawing.
            CargarConfiguracionImagen(f, sl)

            ' For a photo with a positive id, a missing fotoReal is fetched through the web
            ' service. Otherwise the local fotoReal is used, then foto.
            If f.id > 0 Then
                If f.fotoReal Is Nothing Then modWebServices.ClsFoto.GetWsFotoReal(f)
                pbx.Image = modFunciones.FuncUtiles.Bytes2Image(f.fotoReal)
            Else
                If f.fotoReal IsNot Nothing Then
                    pbx.Image = modFunciones.FuncUtiles.Bytes2Image(f.fotoReal)
                Else
                    pbx.Image = modFunciones.FuncUtiles.Bytes2Image(f.foto)

                End If
            End If
            pbx.Refresh()
            ' The text is drawn straight into the bitmap held by pbx.Image, so the image returned
            ' is that same modified object.
            Dim g As Graphics = Graphics.FromImage(pbx.Image)
            '  aquí se genera el texto para cada etiqueta 
            For Each img In lstImageEdit
                Dim SolidBrush As New System.Drawing.SolidBrush(img.lblTexto.ForeColor)
                ' creamos un objeto StringFormat para poder alinear y orientar el texto 
                Dim oStringFormat As New System.Drawing.StringFormat()

                ' Alignment is relative to (x_img, y_img): Center centres the text on x_img, Near
                ' (left) starts there and Far (right) ends there. The top of the text is always at
                ' y_img.
                Select Case img.lblTexto.TextAlign
                    Case ContentAlignment.BottomCenter
                        oStringFormat.Alignment = StringAlignment.Center
                    Case ContentAlignment.BottomLeft
                        oStringFormat.Alignment = StringAlignment.Near
                    Case ContentAlignment.BottomRight
                        oStringFormat.Alignment = StringAlignment.Far
                    ' Top and Middle alignments are not told apart from the bottom ones; any
                    ' alignment that is not Bottom is drawn centred.
                    Case Else
                        oStringFormat.Alignment = StringAlignment.Center
                End Select

                ' The position comes from x_img and y_img, not from the label's current Left and
                ' Top.
                g.DrawString(img.lblTexto.Text, img.lblTexto.Font, SolidBrush, img.x_img, img.y_img, oStringFormat)
                SolidBrush.Dispose()
                oStringFormat.Dispose()
            Next
            g.Dispose()

            Return pbx.Image
        Catch ex As Exception
            Return Nothing
        End Try


    End Function
    Friend Sub CargarConfiguracionImagen()
        ' Loads from this instance's own Foto, with no text substitution and no parent to attach
        ' labels to.
        Call CargarConfiguracionImagen(Foto, Nothing, Nothing)
    End Sub

    Friend Sub CargarConfiguracionImagen(f As modEntities.foto, sl As modEntities.salutacion_linea, Optional padre As Control = Nothing)
        'borrar todo en caso de existir
        lstImageEdit.Clear()

        ' An empty or whitespace json leaves the cleared list empty.
        If Not String.IsNullOrWhiteSpace(f.json) Then
            Dim lst As New List(Of jsonImg)
            lst = JsonConvert.DeserializeObject(Of List(Of jsonImg))(f.json)
            For Each i In lst
                Dim ei As New modImagenes.ImgEdit
                ei.lblTexto = New Label
                With ei.lblTexto
                    .Left = i.x
                    .Top = i.y
                    .AutoSize = True
                    .Text = i.nombreVariable

                    ' Labels saved without an alignment default to BottomLeft, so they are drawn from
                    ' their x.
                    If i.alienacion Is Nothing Then
                        .TextAlign = ContentAlignment.BottomLeft
                    Else
                        .TextAlign = i.alienacion
                    End If

                    ' Only a line with a positive cliente_id replaces the text. The saved variable
                    ' name is matched against valor in lstVariablesCategoria, and the id found is
                    ' used to fetch the value.
                    If sl IsNot Nothing AndAlso sl.cliente_id > 0 Then
                        Dim kv As modFunciones.FuncUtiles.datoCadena = sl.lstVariablesCategoria.Find(Function(x) x.valor = i.nombreVariable)
                        .Text = sl.get_vPropiedad(kv.id)
                    End If
                    ' The name joins the variable name with its list position; for example, the
                    ' first entry named Nombre becomes "Nombre0".
                    .Name = String.Concat(i.nombreVariable, CStr(lst.IndexOf(i)))
                    Dim estilos As FontStyle = FontStyle.Regular
                    If i.font_bold Then estilos = estilos Or FontStyle.Bold
                    If i.font_italic Then estilos = estilos Or FontStyle.Italic
                    If i.font_underline Then estilos = estilos Or FontStyle.Underline
                    .Font = New Font(i.fontfamily, i.font_size, estilos)
                    .ForeColor = Color.FromArgb(i.font_color)
                    ' Attaching the label to a parent makes it visible and editable on that
                    ' control; without a parent it exists only in the list.
                    If padre IsNot Nothing Then padre.Controls.Add(ei.lblTexto)
                End With
                ' The drawing coordinates start out equal to the label's Left and Top, and they
                ' are the values GuardarDatos writes back.
                ei.x_img = i.x
                ei.y_img = i.y
                lstImageEdit.Add(ei)
            Next
        End If
    End Sub


End Class

''' <summary>
''' Pairs an overlay label, which carries the text, font, colour and alignment, with x_img and
''' y_img, the point where that text is drawn on the photo.
''' </summary>
Public Class ImgEdit
    Private WithEvents _lblTexto As Label
    Property y_img As Integer
    Property x_img As Integer
    Property Y As Integer
    Property X As Integer
    Property lblTexto As Label
        Get
            Return _lblTexto
        End Get
        Set(value As Label)
            _lblTexto = value
        End Set
    End Property
End Class

''' <summary>
''' Holds one stored overlay record, and its property names are the JSON keys. alienacion may be
''' Nothing in records saved without an alignment.
''' </summary>
Public Class jsonImg
    Property x As Integer
    Property y As Integer
    Property nombreVariable As String
    Property font_size As Integer
    Property fontfamily As String
    Property font_bold As Boolean
    Property font_italic As Boolean
    Property font_underline As Boolean
    Property font_color As Integer
    Property alienacion As String
End Class
