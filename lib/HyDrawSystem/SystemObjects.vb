''' <summary>
''' The objects of one kind in a system, found by position or by NameID, the ID of their symbol
''' (Symbol.ShapeID). Adding an object joins it to the system, so that its changes raise
''' the system's events.
''' </summary>
Public MustInherit Class SystemObjects(Of T As ComponentBase)
    Implements IEnumerable

    Private mvarList As New List(Of T)
    Friend Owner As HyDSystem

    Public Sub Add(ByVal Item As T)
        mvarList.Add(Item)
        Item.System = Owner
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return mvarList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As T
        Get
            Return mvarList(Index)
        End Get
    End Property

    ''' <summary>
    ''' The object whose symbol has this ID, or Nothing.
    ''' </summary>
    Public Function ItembyNameID(ByVal NameID As String) As T
        Return mvarList.Find(Function(o) o.Symbol.ShapeID = NameID)
    End Function

    ''' <summary>
    ''' Removes the object whose symbol has this ID; True when one was removed.
    ''' </summary>
    Public Function RemoveItembyNameID(ByVal NameID As String) As Boolean
        Dim Item As T = ItembyNameID(NameID)
        If Item Is Nothing Then Return False
        mvarList.Remove(Item)
        Return True
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mvarList.GetEnumerator()
    End Function

End Class

Public Class Components
    Inherits SystemObjects(Of Component)
End Class

Public Class Ports
    Inherits SystemObjects(Of Port)
End Class

Public Class Envelopes
    Inherits SystemObjects(Of Envelope)
End Class

Public Class Connections
    Inherits SystemObjects(Of Connection)
End Class
