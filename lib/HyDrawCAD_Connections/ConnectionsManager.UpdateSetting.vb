Partial Public Class ConnectionsManager

    ''' <summary>
    ''' Brings the connection lines of the active drawing up to date before it is shown or
    ''' captured: each line's label shows its item ID again.
    ''' </summary>
    Public Sub UpdateSetting()
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then Exit Sub
        Dim oProperties As New ConnectionProperties(acDoc)
        For Each oConnection As Connection In GetAllConnections(acDoc).Connections
            oProperties.RefreshDisplayText(oConnection.ObjectId)
        Next
    End Sub

End Class
