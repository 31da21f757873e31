Imports System.Text
Imports modEntities
Imports Newtonsoft.Json

''' <summary>Cliente de la API de venta web de Delimart: con "VENTA WEB DELIMART" en 1 envía los productos (JSON por POST) a "URL VENTA WEB DELIMART".</summary>
Public Class api_delimart

    ''' <summary>Envía cada producto; agrega a errores una línea por cada uno que no se pudo enviar.</summary>
    Public Shared Sub SendProducts(productos As List(Of producto), ByRef errores As String)
        If "1" <> parametro.GetValor("VENTA WEB DELIMART", "0", "1=Indicar que la empresa utiliza venta web con la API de Delimart. 0=No utiliza venta web de Delimart.", ClsEnumerados.Acceso.Administrador, "VENTA") Then Exit Sub
        Dim url = parametro.GetValor("URL VENTA WEB DELIMART", "http://127.0.0.1:8090/productos", "Dirección de la API de venta web de Delimart que recibe los productos.", ClsEnumerados.Acceso.Administrador, "VENTA")
        Dim urlFotos = If(ClsFoto.UsaWebService(), ClsFoto.UrlWebService() & "fotos/", Nothing)
        For Each p In productos
            If p Is Nothing Then Continue For
            Try
                Dim fotos = p.lst_Foto.Where(Function(f) Not f.vBaja).ToList()
                Dim json = JsonConvert.SerializeObject(New With {.id = p.id, .codigo = p.cod_bar, .descripcion = p.descripcion, .precio = p.vPrecioVta, .cantidad_imagenes = fotos.Count,
                    .imagenes = If(urlFotos Is Nothing, New List(Of String), fotos.Select(Function(f) urlFotos & f.id).ToList())})
                If ClsFoto.Pedir(url, "POST", Encoding.UTF8.GetBytes(json), "application/json") Is Nothing Then Throw New Exception("No encontrado (404): " & url)
            Catch ex As Exception
                errores &= $"{p.cod_bar} {p.descripcion}: {ex.Message}{vbNewLine}"
            End Try
        Next
    End Sub

End Class
