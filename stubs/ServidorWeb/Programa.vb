' Stand-in for the two web services that modWebServices calls: the photo web service (ClsFoto,
' pictures at fotos/ID and files at archivos/ID) and the web-sales API (api_delimart,
' products POSTed as JSON to productos). Usage: ServidorWeb PORT FOLDER; listens only on 127.0.0.1.
' Every URL path is a file under FOLDER: PUT stores the body, POST appends the body as one line
' (so GET productos lists the products received), GET returns the file or 404, DELETE removes it.
Imports System.IO
Imports System.Net

Module Programa

    Sub Main(args As String())
        Dim puerto = If(args.Length > 0, args(0), "8090")
        Dim carpeta = Path.GetFullPath(If(args.Length > 1, args(1), "ws-store"))
        Directory.CreateDirectory(carpeta)
        Dim srv As New HttpListener
        srv.Prefixes.Add($"http://127.0.0.1:{puerto}/")
        srv.Start()
        Console.WriteLine($"ServidorWeb en http://127.0.0.1:{puerto}/ guardando en {carpeta}")
        Do
            Dim ctx = srv.GetContext()
            Try
                Atender(ctx, carpeta)
            Catch ex As Exception
                ctx.Response.StatusCode = 500
                Console.WriteLine(ex.Message)
            End Try
            ctx.Response.Close()
        Loop
    End Sub

    Private Sub Atender(ctx As HttpListenerContext, carpeta As String)
        Dim partes = Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath).Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim resp = ctx.Response
        Dim archivo = Path.Combine(carpeta, Path.Combine(partes))
        Dim cuerpo As New MemoryStream
        ctx.Request.InputStream.CopyTo(cuerpo)
        Console.WriteLine($"{ctx.Request.HttpMethod} {String.Join("/", partes)} {cuerpo.Length}")
        Select Case ctx.Request.HttpMethod
            Case "PUT", "POST"
                Directory.CreateDirectory(Path.GetDirectoryName(archivo))
                If ctx.Request.HttpMethod = "PUT" Then
                    File.WriteAllBytes(archivo, cuerpo.ToArray())
                Else
                    Using f = New FileStream(archivo, FileMode.Append)
                        cuerpo.WriteTo(f)
                        f.WriteByte(10)
                    End Using
                End If
            Case "GET", "DELETE"
                If Not File.Exists(archivo) Then
                    resp.StatusCode = 404
                ElseIf ctx.Request.HttpMethod = "DELETE" Then
                    File.Delete(archivo)
                Else
                    Dim datos = File.ReadAllBytes(archivo)
                    resp.ContentLength64 = datos.Length
                    resp.OutputStream.Write(datos, 0, datos.Length)
                End If
            Case Else
                resp.StatusCode = 405
        End Select
    End Sub

End Module
