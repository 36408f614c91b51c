Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The image of the port grid's delete column (a blank placeholder).
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("HyDrawCAD_EditSymbolPortName.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property DeleteSmall() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteSmall"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
