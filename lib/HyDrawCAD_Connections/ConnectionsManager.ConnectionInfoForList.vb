''' <summary>
''' What the connector list (008) asks of the connection lines.
''' </summary>
Partial Public Class ConnectionsManager

    ''' <summary>
    ''' For each of the lines that is a connection line: "From" and "To", the item ID and port name
    ''' ("V1-P", as the net list names ports) of the symbol that its start and its end meet (empty
    ''' for an end that meets none), and "IsConnectedToHoseAssembly", whether an end meets a hose
    ''' assembly (a symbol of the Hoses component group).
    ''' </summary>
    Public Shared Function GetConnectionInfoForList(ByVal acDoc As Document, ByVal ConnectionIDs As ObjectIdCollection) As Dictionary(Of ObjectId, Collection)
        Dim oResult As New Dictionary(Of ObjectId, Collection)
        Dim oConnections As Connections = GetAllConnections(acDoc)
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            For Each oId As ObjectId In ConnectionIDs
                Dim oConn As Connection = oConnections.Item(oId)
                If oConn Is Nothing Then Continue For
                Dim oInfo As New Collection
                oInfo.Add(EndName(acTrans, oConn.isStartContsToSymbol, oConn.StartConnectedToSymbolID, oConn.StartConnectedToPortID), "From")
                oInfo.Add(EndName(acTrans, oConn.isEndContsToSymbol, oConn.EndConnectedToSymbolID, oConn.EndConnectedToPortID), "To")
                oInfo.Add((oConn.isStartContsToSymbol AndAlso IsHoseAssembly(acTrans, oConn.StartConnectedToSymbolID)) OrElse
                          (oConn.isEndContsToSymbol AndAlso IsHoseAssembly(acTrans, oConn.EndConnectedToSymbolID)), "IsConnectedToHoseAssembly")
                oResult.Add(oId, oInfo)
            Next
            acTrans.Commit()
        End Using
        Return oResult
    End Function

    Private Shared Function EndName(ByVal acTrans As Transaction, ByVal IsOnSymbol As Boolean, ByVal SymbolID As ObjectId, ByVal PortID As ObjectId) As String
        If Not IsOnSymbol Then Return String.Empty
        Dim ItemID As String = String.Empty
        For Each oAttId As ObjectId In CType(acTrans.GetObject(SymbolID, OpenMode.ForRead), BlockReference).AttributeCollection
            Dim oAtt As AttributeReference = acTrans.GetObject(oAttId, OpenMode.ForRead)
            If oAtt.Tag.ToUpperInvariant() = "ITEM#" Then ItemID = oAtt.TextString
        Next
        Return ItemID & "-" & Connections.PortName(acTrans, PortID)
    End Function

    Private Shared Function IsHoseAssembly(ByVal acTrans As Transaction, ByVal SymbolID As ObjectId) As Boolean
        Dim oXml As XElement = ConnectionProperties.XmlOf(CType(acTrans.GetObject(SymbolID, OpenMode.ForRead), Entity).GetXDataForApplication(ConnectionProperties.XDataAppName))
        Return oXml IsNot Nothing AndAlso oXml.Descendants("Property").Any(Function(p) CStr(p.Attribute("InternalName")) = "ComponentTypeGroup" AndAlso String.Equals(CStr(p.Attribute("Value")), "Hoses", StringComparison.OrdinalIgnoreCase))
    End Function

End Class
