''' <summary>
''' The documents and geometry files linked to an object.
''' </summary>
Public Class LinkedData
    Public Property LinkedDocuments As New LinkedDocuments
    Public Property LinkedGeometries As New LinkedDocuments
End Class
