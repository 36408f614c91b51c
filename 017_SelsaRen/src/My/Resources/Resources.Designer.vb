Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The net list's status images: a net changed since it was made, a net in order (blank placeholders).
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SelsaRen.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property NetErr() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NetErr"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GreenTick() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GreenTick"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
