''' <summary>
''' The design properties of an object, as set for the circuit.
''' </summary>
Public Class DesignData
    Inherits Properties
End Class
