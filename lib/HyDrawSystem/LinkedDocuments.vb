''' <summary>
''' A list of linked documents.
''' </summary>
Public Class LinkedDocuments
    Inherits List(Of LinkedDocument)
End Class
