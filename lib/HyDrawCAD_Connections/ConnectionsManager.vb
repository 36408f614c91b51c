''' <summary>
''' Reads and deletes the connection lines of a drawing for the commands.
''' </summary>
Partial Public Class ConnectionsManager

    Public Shared Function GetAllConnections(ByVal acDoc As Document) As Connections
        Dim oConnections As New Connections(acDoc)
        oConnections.ReadConnections()
        Return oConnections
    End Function

    ''' <summary>
    ''' The connection of one line, read with the whole drawing so its ends are known; Nothing
    ''' when the object is not a connection line.
    ''' </summary>
    Public Shared Function GetConnection(ByVal acDoc As Document, ByVal ConnectionID As ObjectId) As Connection
        Return GetAllConnections(acDoc).Item(ConnectionID)
    End Function

    ''' <summary>
    ''' Erases, in the caller's transaction, every connection line with an end on one of the
    ''' symbols.
    ''' </summary>
    Public Shared Sub DeleteConnectionsToSymbols(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal SymbolIDs As ObjectIdCollection)
        For Each oConn As Connection In GetAllConnections(acDoc).Connections
            If (oConn.isStartContsToSymbol AndAlso SymbolIDs.Contains(oConn.StartConnectedToSymbolID)) OrElse
               (oConn.isEndContsToSymbol AndAlso SymbolIDs.Contains(oConn.EndConnectedToSymbolID)) Then
                Dim oLine As Entity = acTrans.GetObject(oConn.ObjectId, OpenMode.ForWrite)
                oLine.Erase()
            End If
        Next
    End Sub

End Class
