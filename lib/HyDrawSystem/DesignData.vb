''' <summary>
''' The design properties of an object, as set for the circuit.
''' </summary>
Public Class DesignData
    Inherits Properties

    ''' <summary>
    ''' The object's design note, kept in the drawing apart from its properties.
    ''' </summary>
    Public Property DesignNote As String = String.Empty

End Class
