' Resources of the module (the file that Visual Studio generates from Resources.resx).
Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("modImagenes.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ERROR_GUARDAR() As String
            Get
                Return ResourceManager.GetString("ERROR_GUARDAR")
            End Get
        End Property

        Friend ReadOnly Property EXITO_GUARDAR() As String
            Get
                Return ResourceManager.GetString("EXITO_GUARDAR")
            End Get
        End Property

        Friend ReadOnly Property add() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("add"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property borrar() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("borrar"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property buscar() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("buscar"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancel"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cross() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cross"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property disk() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("disk"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property eye() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("eye"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property image_add() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("image_add"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property left() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("left"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property right() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("right"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property modif() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("modif"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property persona() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("persona"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property predeterminado() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("predeterminado"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property vacio() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("vacio"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
