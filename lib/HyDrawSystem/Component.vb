''' <summary>
''' A component of a hydraulic system.
''' </summary>
Public Class Component
    Inherits ComponentBase
End Class
