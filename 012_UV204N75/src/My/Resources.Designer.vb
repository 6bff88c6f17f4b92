Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The arrow images of Resources.resx, read by Form2's scroll buttons.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("UV204N75.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property arrow_down() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_down"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow_left() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_left"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow_right() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_right"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow_up() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_up"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
