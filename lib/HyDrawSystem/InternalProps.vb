''' <summary>
''' The properties that the add-in keeps for itself on an object (application, version, ...).
''' </summary>
Public Class InternalProps
    Inherits Properties
End Class
