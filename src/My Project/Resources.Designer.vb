Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The program's images, from My Project/Resources.resx.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Financier.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Critical() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Critical"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Exclamation() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Exclamation"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Gear() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Gear"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Info_tree() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Info_tree"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Information() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Information"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OBTELIO() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OBTELIO"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
