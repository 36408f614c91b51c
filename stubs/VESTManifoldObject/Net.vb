' Stand-in for the manifold design program's VESTManifoldObject.Net: a named hydraulic net of the
' manifold and its pressure.
Namespace VESTManifoldObject

    Public Class Net
        Public NetName As String = String.Empty
        Public Pressure As String = "0"
        Public Flow As String = "0"
    End Class

End Namespace
