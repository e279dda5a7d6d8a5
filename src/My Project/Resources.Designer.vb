Namespace My.Resources
    ' Accesso tipizzato alle risorse di "My Project\Resources.resx".
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Flight_in_The_Skies.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property
        Friend ReadOnly Property audio() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("audio")
            End Get
        End Property
        Friend ReadOnly Property clouds() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("clouds"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property explosion() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("explosion")
            End Get
        End Property
        Friend ReadOnly Property fire() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fire"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property font() As Byte()
            Get
                Return CType(ResourceManager.GetObject("font"), Byte())
            End Get
        End Property
        Friend ReadOnly Property gameover() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("gameover")
            End Get
        End Property
        Friend ReadOnly Property getheart() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("getheart")
            End Get
        End Property
        Friend ReadOnly Property gun() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("gun")
            End Get
        End Property
        Friend ReadOnly Property heart() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("heart"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property lines() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lines"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property logo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property missile() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("missile"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property plane() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("plane"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property punteggi() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("punteggi"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property showheart() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("showheart")
            End Get
        End Property
        Friend ReadOnly Property startgame() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("startgame")
            End Get
        End Property
    End Module
End Namespace
