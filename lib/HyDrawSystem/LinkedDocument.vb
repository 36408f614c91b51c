''' <summary>
''' A document or CAD geometry file linked to an object.
''' </summary>
Public Class LinkedDocument
    Public Property FileName As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property FolderPath As String = String.Empty
End Class
