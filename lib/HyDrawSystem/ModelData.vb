''' <summary>
''' The model (catalogue) properties of an object.
''' </summary>
Public Class ModelData
    Inherits Properties
End Class
