Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Gvvb.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Image1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Image1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Image2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Image2"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Image3() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Image3"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Check() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Check"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Favorites() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Favorites"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DELETE() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DELETE"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ExitBtn() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExitBtn"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
