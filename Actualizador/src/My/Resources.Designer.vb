Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    '''   The project's images (blank placeholders) and sound, read from My/Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Actualizador.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Load_Gris() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Load_Gris", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property x() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("x", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property backup_40x40() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("backup_40x40", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Fondo_Azul() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Fondo_Azul", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Windows_Navigation_Start() As Global.System.IO.Stream
            Get
                Return CType(ResourceManager.GetObject("Windows_Navigation_Start", resourceCulture), Global.System.IO.Stream)
            End Get
        End Property
    End Module
End Namespace
