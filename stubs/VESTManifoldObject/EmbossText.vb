' Stand-in for the manifold design program's VESTManifoldObject.EmbossText: a text stamped on the
' block beside a cavity.
Namespace VESTManifoldObject

    Public Class EmbossText
        Public Text As String = String.Empty
        Public AttachedCavityID As String = String.Empty
        Public Font As String = String.Empty
        Public TextHeight As Double
        Public Rotation As Double
    End Class

End Namespace
