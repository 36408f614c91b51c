''' <summary>
''' One connection line of a drawing and what its two ends meet: a port of a symbol, or another
''' connection line that the end lies on. FromConnectsId and ToConnectsId hold the lines whose
''' start and whose end lie on this line.
''' </summary>
Public Class Connection

    Public Sub New(ByVal ObjectId As ObjectId, ByVal StartPoint As Point3d, ByVal EndPoint As Point3d)
        Me.ObjectId = ObjectId
        Me.StartPoint = StartPoint
        Me.EndPoint = EndPoint
    End Sub

    Public ReadOnly Property ObjectId As ObjectId
    Public ReadOnly Property StartPoint As Point3d
    Public ReadOnly Property EndPoint As Point3d

    Public Property isStartContsToSymbol As Boolean
    Public Property StartConnectedToSymbolID As ObjectId
    Public Property StartConnectedToPortID As ObjectId
    Public Property isEndContsToSymbol As Boolean
    Public Property EndConnectedToSymbolID As ObjectId
    Public Property EndConnectedToPortID As ObjectId

    Public Property isStartContsToConnection As Boolean
    Public Property StartConnectedToConnectionID As ObjectId
    Public Property isEndContsToConnection As Boolean
    Public Property EndConnectedToConnectionID As ObjectId

    Public ReadOnly Property FromConnectsId As New ObjectIdCollection
    Public ReadOnly Property ToConnectsId As New ObjectIdCollection

End Class
