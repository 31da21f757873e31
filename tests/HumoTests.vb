Public Class HumoTests
    <Fact>
    Public Sub GaleriaDeProducto()
        Preparar()
        Dim p As New producto With {.cod_bar = "A1", .descripcion = "ARROZ"}
        p.Insert(ClsVariablesSesion.Instancia.getConn, Nothing)
        Dim frm As New FrmImagenes(False, True)
        frm.CargarImagenes(p)
        frm.Show()
        Esperar(200)
        Assert.True(frm.Visible)
        frm.Close()
    End Sub
End Class
