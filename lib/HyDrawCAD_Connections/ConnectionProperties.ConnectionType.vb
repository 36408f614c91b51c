''' <summary>
''' What 004's context menu asks of a connection line: that it become a line of another connection
''' type.
''' </summary>
Partial Public Class ConnectionProperties

    ''' <summary>
    ''' Stores the connection type (its name, as the menu shows it) as the line's "Connection"
    ''' internal property, and gives the line that type's layer, colour, linetype and lineweight.
    ''' </summary>
    Public Sub UpadateConnectionType(ByVal LineID As ObjectId, ByVal ConnectionType As String)
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oLine As Entity = acTrans.GetObject(LineID, OpenMode.ForRead)
            If IsValidConnectionLine(oLine) Then
                UpadateInternalPropertyValue(oLine, New HyDrawSystem.PropertySpec("Connection", "Connection", ConnectionType))
                Dim oType As HyDrawCAD2021_Utility.ConnectionConfig.ConnectionType = New HyDrawCAD2021_Utility.ConnectionConfig().ConnectionLines.ConnectionTypeByDisplayName(ConnectionType)
                If oType IsNot Nothing Then CreateConnection.SetConnectionStyle(acTrans, oLine, oType)
            End If
            acTrans.Commit()
        End Using
    End Sub

End Class
