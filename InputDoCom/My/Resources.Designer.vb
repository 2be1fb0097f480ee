Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  一个强类型的资源类，用于查找本地化的字符串等。
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("InputDoCom.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property FrameTop() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FrameTop"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sq_next_icon_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sq_next_icon_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
