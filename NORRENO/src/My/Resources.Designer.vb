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
                    resourceMan = New Global.System.Resources.ResourceManager("NORRENO.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property LogoObremex2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LogoObremex2", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Iniciar() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Iniciar", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Borrar() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Borrar", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _Mod() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_Mod", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Mas() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Mas", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Menos() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Menos", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property backup() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("backup", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Cargando() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cargando", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Fondo_Azul() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Fondo_Azul", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IMG1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IMG1", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property x() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("x", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BtnLeft() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BtnLeft", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BtnRigth() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BtnRigth", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Chek_sin_fondo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Chek_sin_fondo", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property backup_40x40() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("backup_40x40", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CheckP() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CheckP", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Cargando_40x40() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cargando_40x40", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Bak1_40x40() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Bak1_40x40", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property XP() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("XP", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Windows_Navigation_Start() As Global.System.IO.Stream
            Get
                Return CType(ResourceManager.GetObject("Windows_Navigation_Start", resourceCulture), Global.System.IO.Stream)
            End Get
        End Property
    End Module
End Namespace
