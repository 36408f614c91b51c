''' <summary>
''' A connection line (or connector symbol) of a hydraulic system, with what its two ends are
''' connected to.
''' </summary>
Public Class Connection
    Inherits ComponentBase

    Public Property StartConnectedToPortID As String = String.Empty
    Public Property EndConnectedToPortID As String = String.Empty
    Public Property StartConnectedToSymbolID As String = String.Empty
    Public Property EndConnectedToSymbolID As String = String.Empty
    Public Property isStartContsToSymbol As Boolean
    Public Property isEndContsToSymbol As Boolean

End Class
