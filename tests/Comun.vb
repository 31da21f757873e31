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
    ''' <summary>The type and title of each dialog answered (a MessageBox's text too).</summary>
    Public ReadOnly Vistos As New List(Of String)

    Public Sub New(ParamArray acciones As Action(Of Form)())
        For Each a In acciones
            respuestas.Enqueue(a)
        Next
        tmr.Start()
    End Sub

    Public Function Luego(accion As Action(Of Form)) As Dialogos
        respuestas.Enqueue(accion)
        Return Me
    End Function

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
                Vistos.Add(f.GetType.Name & ": " & f.Text & ": " & String.Join(" ", Controles(f).OfType(Of Label).Select(Function(l) l.Text)))
                respuestas.Dequeue()(f)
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
