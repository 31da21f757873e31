''' <summary>The session user's authorizations and the preparation of forms opened by the program.</summary>
Public Class ClsPermisos

    ''' <summary>True when <paramref name="usuario"/> holds the authorization <paramref name="nombre"/> in the
    ''' database. An unknown name is stored with <paramref name="descripcion"/> and refused. With
    ''' <paramref name="avisar"/>, a refusal is told in a message (<paramref name="mensaje"/>, or a default one).</summary>
    Public Shared Function EstaAutorizadoPara(usuario As String, nombre As String, Optional avisar As Boolean = False, Optional mensaje As String = "",
                                              Optional descripcion As String = "Creado dinamicamente, agregar descripcion") As Boolean
        Dim ok As Boolean = modEntities.usuario_autorizado.EstaAutorizado(nombre, descripcion, modEntities.ClsEnumerados.Acceso.Usuario, usuario)
        If Not ok AndAlso avisar Then
            MessageBox.Show(If(String.IsNullOrWhiteSpace(mensaje), "El usuario " & usuario & " no está autorizado para: " & nombre, mensaje),
                            "Autorización", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Return ok
    End Function

    ''' <summary>Prepares a form that the program shows with ShowDialog (the callers pass dialogo True) and returns it.</summary>
    Public Shared Function loadForm(frm As Form, Optional dialogo As Boolean = False) As Form
        frm.StartPosition = FormStartPosition.CenterParent
        frm.ShowInTaskbar = False
        Return frm
    End Function
End Class

''' <summary>Keeps which controls of a form are visible; the screens hold one.</summary>
Public Class ClsVisibilidadCtrl
End Class
