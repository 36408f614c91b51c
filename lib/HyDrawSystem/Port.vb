''' <summary>
''' A port of a hydraulic system.
''' </summary>
Public Class Port
    Inherits ComponentBase
End Class
