Imports System.IO
Imports System.Reflection
Imports Npgsql

''' <summary>What every test shares: a clean database, the session, and answers to modal dialogs.</summary>
Public Module Comun
    ''' <summary>Recreates the tables of db/esquema.sql and opens the session as the administrator.</summary>
    Public Sub Preparar()
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(dir, "db", "esquema.sql"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        RaizRepositorio = dir
        ClsVariablesSesion.Instancia.Usuario = "admin"
        Using cmd As New NpgsqlCommand(File.ReadAllText(Path.Combine(dir, "db", "esquema.sql")), ClsVariablesSesion.Instancia.getConn)
            cmd.ExecuteNonQuery()
        End Using
        ClsEnumerados.Instancia.lstCaracteristica = Nothing
        Environment.SetEnvironmentVariable("VIRTUALUI_DESCARGAS", Nothing)
    End Sub

    Public Property RaizRepositorio As String

    ''' <summary>Runs SQL with parameters @p0, @p1… and returns the first value.</summary>
    Public Function Sql(texto As String, ParamArray valores As Object()) As Object
        Using cmd As New NpgsqlCommand(texto, ClsVariablesSesion.Instancia.getConn)
            For i = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("p" & i, valores(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A new empty folder under the temporary folder.</summary>
    Public Function CarpetaNueva() As String
        Dim d = Path.Combine(Path.GetTempPath(), "modimagenes-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    Public Function Conn() As NpgsqlConnection
        Return ClsVariablesSesion.Instancia.getConn
    End Function

    ''' <summary>A new product "PRODUCTO cod".</summary>
    Public Function Prod(cod As String, Optional rubro_id As Integer = 0, Optional marca_id As Integer = 0, Optional cod_proveedor As String = "", Optional precio As Decimal = 0) As producto
        Dim p As New producto With {.cod_bar = cod, .descripcion = "PRODUCTO " & cod, .rubro_id = rubro_id, .marca_id = marca_id, .cod_proveedor = cod_proveedor, .precio_vta = precio}
        p.Insert(Conn, Nothing)
        Return p
    End Function

    ''' <summary>A new characteristic (the session's list of them is read again).</summary>
    Public Function Car(tipo As String, descripcion As String, Optional cardinalidad As String = "UNO", Optional orden As Integer = 1, Optional grupo As String = "") As caracteristica
        Dim c As New caracteristica With {.tipo = tipo, .descripcion = descripcion, .cardinalidad = cardinalidad, .orden = orden, .grupo = grupo}
        c.Insert(Conn, Nothing)
        ClsEnumerados.Instancia.lstCaracteristica = Nothing
        Return c
    End Function

    ''' <summary>Stores f as the file nombre holding archivo (by default the text "%PDF nombre"): a picture, or else a
    ''' document shown by its icon; with the characteristic c when given. Returns it as read from the table.</summary>
    Public Function FotoNueva(f As foto, nombre As String, Optional archivo As Byte() = Nothing, Optional c As caracteristica = Nothing) As foto
        If archivo Is Nothing Then archivo = Text.Encoding.ASCII.GetBytes("%PDF " & nombre)
        Dim img = modFunciones.FuncUtiles.Bytes2Image(archivo)
        f.foto = If(img Is Nothing, modFunciones.FuncUtiles.Image2Bytes(foto.vIconoArchivo(nombre)), archivo)
        If img IsNot Nothing Then f.ancho = img.Width : f.alto = img.Height
        f.vArchivoAGuardar = archivo
        f.setAdicional("NOMBRE", nombre)
        f.fecha_alta = Date.Now
        f.Insert(Conn, Nothing)
        If c IsNot Nothing Then
            Dim fc As New foto_caracteristica With {.foto_id = f.id, .caracteristica_id = c.id}
            fc.Insert(Conn, Nothing)
        End If
        Dim leida As New foto
        leida.FillByfoto(f.id, Conn)
        Return leida
    End Function

    Public Function Png(ancho As Integer, alto As Integer, Optional color As Color = Nothing) As Byte()
        Return File.ReadAllBytes(ImagenNueva(CarpetaNueva(), "x.png", ancho, alto, color))
    End Function

    ''' <summary>Starts the stand-in web service (stubs/ServidorWeb) on a free port of 127.0.0.1, storing under almacen;
    ''' url gets its address. Its standard output (a line per request) is redirected.</summary>
    Public Function ServidorWeb(almacen As String, ByRef url As String) As Process
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim puerto = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        url = $"http://127.0.0.1:{puerto}/"
        Dim exe = Path.Combine(RaizRepositorio, "stubs", "ServidorWeb", "bin", "Debug", "ServidorWeb.exe")
        Dim srv = Process.Start(New ProcessStartInfo("mono", $"""{exe}"" {puerto} ""{almacen}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        srv.StandardOutput.ReadLine()
        Return srv
    End Function

    ''' <summary>Opens FrmImagenes on a product, a category or a list of photos.</summary>
    Public Function Galeria(p As Object, Optional operar As Boolean = True, Optional copiar As Boolean = False, Optional persistir As Boolean = True) As FrmImagenes
        Dim frm As New FrmImagenes(False, operar, persistir:=persistir, permitirCopiar:=copiar)
        frm.CargarImagenes(p)
        frm.Show()
        Esperar(100)
        Return frm
    End Function

    ''' <summary>Ticks the gallery tiles of the photos with these ids (and clears the others).</summary>
    Public Sub Marcar(frm As Form, ParamArray ids As Integer())
        For Each chk In Controles(Control(Of FlowLayoutPanel)(frm, "flpImagenes")).OfType(Of CheckBox)
            chk.Checked = ids.Contains(CType(chk.Tag, foto).id)
        Next
    End Sub

    ''' <summary>A menu item of a form (its WithEvents backing field).</summary>
    Public Function Item(frm As Form, nombre As String) As ToolStripMenuItem
        Return CType(Campo(frm, "_" & nombre), ToolStripMenuItem)
    End Function

    ''' <summary>Opens a context menu of frm (its Opening sets the items up) the way a right click (on origen) does,
    ''' runs abierto while it is open, and closes it; False when it did not open.</summary>
    Public Function AbrirMenu(frm As Form, Optional abierto As Action = Nothing, Optional menu As String = "cmsImagen", Optional origen As Control = Nothing) As Boolean
        Dim cms = CType(Campo(frm, "_" & menu), ContextMenuStrip)
        cms.Show(If(origen, frm), New Point(5, 5))
        If origen IsNot Nothing Then Llamar(cms, "SetSourceControl", origen)
        Esperar(50)
        Dim visible = cms.Visible
        If visible Then abierto?.Invoke()
        cms.Close()
        Return visible
    End Function

    ''' <summary>Answers the options dialog (FrmImagenesOpciones) choosing the characteristic c; antes runs before confirming.</summary>
    Public Function Opciones(c As caracteristica, Optional antes As Action(Of Form) = Nothing) As Action(Of Form)
        Return Sub(f)
                   Controles(f).OfType(Of ComboBox).First(Function(x) Equals(x.Tag, c.tipo)).SelectedValue = c.id
                   antes?.Invoke(f)
                   Control(Of Button)(f, "btnConfirmar").PerformClick()
               End Sub
    End Function

    ''' <summary>Writes a PNG of the given size and colour and returns its path.</summary>
    Public Function ImagenNueva(carpeta As String, nombre As String, Optional ancho As Integer = 40, Optional alto As Integer = 30, Optional color As Color = Nothing) As String
        Dim ruta = Path.Combine(carpeta, nombre)
        Using bmp As New Bitmap(ancho, alto), g = Graphics.FromImage(bmp)
            g.Clear(If(color.IsEmpty, Color.SteelBlue, color))
            bmp.Save(ruta, Imaging.ImageFormat.Png)
        End Using
        Return ruta
    End Function

    ''' <summary>Every control under c, at any depth.</summary>
    Public Function Controles(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Controles(x)))
    End Function

    Public Function Control(Of T As Control)(c As Control, nombre As String) As T
        Return CType(c.Controls.Find(nombre, True).First, T)
    End Function

    ''' <summary>A private field of obj (or of its base classes).</summary>
    Public Function Campo(obj As Object, nombre As String) As Object
        Dim t = obj.GetType
        While t IsNot Nothing
            Dim fi = t.GetField(nombre, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            If fi IsNot Nothing Then Return fi.GetValue(obj)
            t = t.BaseType
        End While
        Return Nothing
    End Function

    ''' <summary>Calls a private method of obj.</summary>
    Public Function Llamar(obj As Object, nombre As String, ParamArray args As Object()) As Object
        Return obj.GetType.GetMethod(nombre, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(obj, args)
    End Function

    ''' <summary>Lets the message loop run for the given time (shown forms paint, timers tick).</summary>
    Public Sub Esperar(Optional ms As Integer = 100)
        Dim fin = Date.Now.AddMilliseconds(ms)
        While Date.Now < fin
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>Runs the example's start with these arguments, as the host does; en gets its screen (of type T) once
    ''' it shows, and closes it. What en throws is thrown here.</summary>
    Public Sub Arrancar(Of T As Form)(en As Action(Of T), ParamArray args As String())
        Dim fallo As Exception = Nothing
        Using tmr As New Timer With {.Interval = 50}
            AddHandler tmr.Tick, Sub()
                                     Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible)
                                     If f Is Nothing Then Return
                                     tmr.Stop()
                                     Try
                                         en(f)
                                     Catch ex As Exception
                                         fallo = ex
                                         f.Close()
                                     End Try
                                 End Sub
            tmr.Start()
            Global.Ejemplo.Programa.Main(args)
        End Using
        If fallo IsNot Nothing Then Throw fallo
    End Sub

    ''' <summary>Closes every open form but the ones given.</summary>
    Public Sub CerrarFormularios()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
        Esperar(20)
    End Sub
End Module

''' <summary>
''' Answers the modal dialogs that a job opens, in order, from a timer that runs inside their modal
''' loop. Each answer gets the dialog's form and returns nothing; Pendientes tells what is left.
''' </summary>
Public Class Dialogos
    Implements IDisposable
    Private ReadOnly respuestas As New Queue(Of Action(Of Form))
    Private ReadOnly tratados As New HashSet(Of Form)
    Private WithEvents tmr As New Timer With {.Interval = 50}
    ''' <summary>Type, title and text (a MessageBox's, or else its labels') of each dialog answered.</summary>
    Public ReadOnly Vistos As New List(Of String)

    Public Sub New(ParamArray acciones As Action(Of Form)())
        For Each a In acciones
            respuestas.Enqueue(a)
        Next
        ' Forms already open (a screen shown as a dialog) are not among the answered ones.
        tratados.UnionWith(Application.OpenForms.Cast(Of Form))
        tmr.Start()
    End Sub

    Public ReadOnly Property Pendientes As Integer
        Get
            Return respuestas.Count
        End Get
    End Property

    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        If respuestas.Count = 0 Then Return
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal AndAlso f.Visible AndAlso Not tratados.Contains(f) Then
                tratados.Add(f)
                Vistos.Add(f.GetType.Name & ": " & f.Text & ": " & If(Campo(f, "msgbox_text"), String.Join(" ", Controles(f).OfType(Of Label).Select(Function(l) l.Text))))
                Try
                    respuestas.Dequeue()(f)
                Catch ex As Exception
                    ' A dialog that can't be answered is closed, so that its test fails instead of hanging.
                    Vistos.Add("Error: " & ex.Message)
                    f.Close()
                End Try
                Return
            End If
        Next
    End Sub

    ''' <summary>Closes the dialog with the given result (a MessageBox, a FrmConfirmar…).</summary>
    Public Shared Function Cerrar(resultado As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = resultado
    End Function

    ''' <summary>Clicks the button with the given name or text.</summary>
    Public Shared Function Pulsar(boton As String) As Action(Of Form)
        Return Sub(f) Controles(f).OfType(Of Button).First(Function(b) b.Name = boton OrElse b.Text.Replace("&", "") = boton).PerformClick()
    End Function

    ''' <summary>Writes the text in FrmIngresar and accepts it.</summary>
    Public Shared Function Escribir(texto As String) As Action(Of Form)
        Return Sub(f)
                   Control(Of TextBox)(f, "txtValor").Text = texto
                   Pulsar("btnAceptar")(f)
               End Sub
    End Function

    ''' <summary>Chooses the given files in an OpenFileDialog (or the name in a SaveFileDialog).</summary>
    Public Shared Function Archivos(ParamArray rutas As String()) As Action(Of Form)
        Return Sub(f)
                   Controles(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = String.Join(" ", rutas.Select(Function(r) """" & r & """"))
                   Controles(f).OfType(Of Button).First(Function(b) {"Open", "Save"}.Contains(b.Text.Replace("&", ""))).PerformClick()
               End Sub
    End Function

    ''' <summary>Chooses the given folder in a FolderBrowserDialog.</summary>
    Public Shared Function Carpeta(ruta As String) As Action(Of Form)
        Return Sub(f)
                   CType(Campo(f, "owner"), FolderBrowserDialog).SelectedPath = ruta
                   f.DialogResult = DialogResult.OK
               End Sub
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Stop()
        tmr.Dispose()
    End Sub
End Class
