Imports System.Net
Imports modEntities

''' <summary>Cliente del webservice de fotos: con "USA WEBSERVICE FOTOS" en 1 la imagen (fotos/ID) y el archivo (archivos/ID) de cada foto se guardan allí.</summary>
Public Class ClsFoto

    Friend Shared Function UsaWebService() As Boolean
        Return "1" = parametro.GetValor("USA WEBSERVICE FOTOS", "0", "1=Las fotos se guardan en un webservice en vez de la BD. 0=Las fotos se guardan en la base de datos.", ClsEnumerados.Acceso.Administrador, "IMAGENES")
    End Function

    Friend Shared Function UrlWebService() As String
        Dim url = parametro.GetValor("URL WEBSERVICE FOTOS", "http://127.0.0.1:8090/", "Dirección del webservice de fotos.", ClsEnumerados.Acceso.Administrador, "IMAGENES")
        Return If(url.EndsWith("/"), url, url & "/")
    End Function

    ''' <summary>Sube la imagen (foto.foto) y el archivo (vArchivoAGuardar; los llamadores pasan archivoReal Nothing) de la foto.</summary>
    Public Shared Sub SetWsFoto(foto As foto, Optional archivoReal As Byte() = Nothing)
        If Not UsaWebService() Then Exit Sub
        Dim url = UrlWebService()
        If foto.foto IsNot Nothing Then Pedir(url & "fotos/" & foto.id, "PUT", foto.foto)
        If foto.vArchivoAGuardar IsNot Nothing Then Pedir(url & "archivos/" & foto.id, "PUT", foto.vArchivoAGuardar)
    End Sub

    ''' <summary>Carga foto.foto de cada foto guardada (los llamadores pasan forzar True: también las que ya tienen imagen).</summary>
    Public Shared Sub GetWsFotos(lst As IEnumerable(Of foto), Optional forzar As Boolean = False)
        Traer(lst, False)
    End Sub

    ''' <summary>Carga fotoReal (el archivo) de cada foto guardada.</summary>
    Public Shared Sub GetWsFotosReales(lst As IEnumerable(Of foto), Optional forzar As Boolean = False)
        Traer(lst, True)
    End Sub

    Public Shared Sub GetWsFotoReal(foto As foto)
        Traer({foto}, True)
    End Sub

    Public Shared Sub EliminarWsFoto(foto As foto)
        If Not UsaWebService() OrElse foto.id = 0 Then Exit Sub
        Dim url = UrlWebService()
        Pedir(url & "fotos/" & foto.id, "DELETE", Nothing)
        Pedir(url & "archivos/" & foto.id, "DELETE", Nothing)
    End Sub

    Private Shared Sub Traer(lst As IEnumerable(Of foto), real As Boolean)
        If lst Is Nothing OrElse Not UsaWebService() Then Exit Sub
        Dim url = UrlWebService() & If(real, "archivos/", "fotos/")
        For Each f In lst.ToList()
            If f.id = 0 Then Continue For
            Dim b As Byte() = Nothing
            Try
                b = Pedir(url & f.id, "GET", Nothing)
            Catch ex As WebException When Not real
                ' A picture that can't be fetched is left as it is; the screen goes on.
            End Try
            If b Is Nothing Then Continue For
            If real Then f.fotoReal = b Else f.foto = b
        Next
    End Sub

    ''' <summary>Hace el pedido HTTP y devuelve el cuerpo de la respuesta; Nothing cuando el servicio responde 404.</summary>
    Friend Shared Function Pedir(url As String, metodo As String, datos As Byte(), Optional tipo As String = "application/octet-stream") As Byte()
        Dim req = CType(WebRequest.Create(url), HttpWebRequest)
        req.Method = metodo
        If datos IsNot Nothing Then
            req.ContentType = tipo
            req.ContentLength = datos.Length
            Using s = req.GetRequestStream()
                s.Write(datos, 0, datos.Length)
            End Using
        End If
        Try
            Using resp = req.GetResponse(), ms As New IO.MemoryStream
                resp.GetResponseStream().CopyTo(ms)
                Return ms.ToArray()
            End Using
        Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse AndAlso CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound
            Return Nothing
        End Try
    End Function

End Class
