Option Strict On
Option Explicit On

Namespace My.Resources

    'The program's images and cursors (Resources/Resources.resx; blank placeholders for the missing art).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("BelneDex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property New_Mark_1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("New_Mark_1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property New_Mark_7() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("New_Mark_7"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property New_Mark_24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("New_Mark_24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2003point2() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("_2003point2"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2004point3() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("_2004point3"), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
