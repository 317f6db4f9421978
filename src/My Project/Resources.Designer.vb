Option Strict On
Option Explicit On

Namespace My.Resources

    'The images of the FTP settings dialog, read from Resources.resx.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Galritra.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property plain() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("plain"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property smile() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("smile"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sad() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sad"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
