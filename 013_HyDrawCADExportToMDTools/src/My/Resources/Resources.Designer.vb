Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The icon of a net in the cavity browser (a blank placeholder).
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("HyDrawCAD_ExportToMDTools.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property net() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("net"), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
