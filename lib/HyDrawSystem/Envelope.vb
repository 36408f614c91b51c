''' <summary>
''' An envelope of a hydraulic system.
''' </summary>
Public Class Envelope
    Inherits ComponentBase
End Class
