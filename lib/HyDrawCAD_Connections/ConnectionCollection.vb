''' <summary>
''' The connection lines read from a drawing, in drawing order, found by their ObjectId.
''' </summary>
Public Class ConnectionCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of ObjectId, Connection)

    Protected Overrides Function GetKeyForItem(ByVal item As Connection) As ObjectId
        Return item.ObjectId
    End Function

    Public ReadOnly Property Values As IEnumerable(Of Connection)
        Get
            Return Me
        End Get
    End Property

End Class
