Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The images of the connector list's buttons (blank placeholders).
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("HyDrawCAD_ConnectorsList.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Capture() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Capture"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Move_down_copy() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Move_down_copy"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Move_Up_copy() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Move_Up_copy"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteSmall() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteSmall"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
