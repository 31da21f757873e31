Imports modEntities
Imports modImagenes

''' <summary>
''' The example does the host program's part: it opens the session (connection from
''' MODIMAGENES_DB, the sample administrator as user), loads the owner named on the command line
''' and shows the module's screen for it.
''' </summary>
Public Module Programa
    Private Const Uso As String = "Uso: Ejemplo producto ID [DESTINO] | rubro ID | entidad ID | tramite ID | orden ID | caracteristicas | importacion | importar-imagenes | captura | firma | plantilla FOTO LINEA"

    <STAThread>
    Sub Main(args As String())
        Application.EnableVisualStyles()
        If args.Length = 0 Then
            Console.WriteLine(Uso)
            Return
        End If
        ClsVariablesSesion.Instancia.Usuario = "admin"
        Dim id = If(args.Length > 1, CInt(args(1)), 0)
        Select Case args(0).ToLower
            Case "producto"
                Dim frm As New FrmImagenes(False, True, "IMAGEN.", True, True, True, args.Length > 2)
                frm.CargarImagenes(Cargar(New producto, id))
                ' Copying: the chosen photos, read again from the table, become new rows of product DESTINO.
                AddHandler frm.ImagenesCopiadas, Sub(l) Call New ClsImagenFoto().AgregarFotosAProducto(Cargar(New producto, CInt(args(2))), l.Select(Function(f) Cargar(New foto, f.id)).ToList)
                Application.Run(frm)
            Case "rubro"
                Dim frm As New FrmImagenes(False, True, "IMAGEN.", True)
                frm.CargarImagenes(Cargar(New rubro, id))
                Application.Run(frm)
            Case "entidad"
                Application.Run(New FrmImagenesEntidadAdm(Cargar(New entidad, id), "DOCUMENTO CLIENTE", True, True))
            Case "tramite"
                Application.Run(New FrmImagenesTramiteAdm(Cargar(New tramite, id), True))
            Case "orden"
                Application.Run(New FrmImagenesOrden(Cargar(New orden, id), False, True, "ORDEN.", True, True))
            Case "caracteristicas"
                Application.Run(New FrmCaracteristica(False, "ORDEN, COLOR, IMAGEN, RECORDATORIO, DETALLE, CAMPOS, GRUPO, AUTORIZACION", "", "", ""))
            Case "importacion"
                Application.Run(New FrmImportacionMasivaPDF)
            Case "importar-imagenes"
                Dim lst = New ClsImagenFoto With {.PermiteImagen = True}.ImportarMasivamente()
                Console.WriteLine("Fotos importadas: " & If(lst Is Nothing, 0, lst.Count))
            Case "captura"
                Application.Run(New FrmCapturaImagenes)
            Case "firma"
                Dim frm As New FrmFirmaDigital
                If frm.ShowDialog = DialogResult.OK Then Console.WriteLine("Firma de " & frm.aclaracion)
            Case "plantilla"
                Dim linea = Cargar(New salutacion_linea, CInt(args(2)))
                Dim plantilla = Cargar(New foto, id)
                ' The editor leaves the layout in the photo's json; the host stores it.
                If New FrmImgEdit(plantilla, True, linea).ShowDialog = DialogResult.OK Then plantilla.Update(ClsVariablesSesion.Instancia.getConn, Nothing)
            Case Else
                Console.WriteLine(Uso)
        End Select
    End Sub

    Private Function Cargar(Of T As ClsTabla)(obj As T, id As Integer) As T
        obj.id = id
        obj.Refresh()
        Return obj
    End Function
End Module
