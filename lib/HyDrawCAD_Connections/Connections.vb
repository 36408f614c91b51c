''' <summary>
''' Reads the connection lines of a drawing and works out what each end meets. An end meets a
''' port when it lies within Tolerance of the port's position (a nested block named PORT in a
''' symbol), else it meets the first other line that passes within Tolerance of it.
''' </summary>
Public Class Connections

    ''' <summary>
    ''' How far apart, in drawing units, an end and what it meets may lie.
    ''' </summary>
    Public Const Tolerance As Double = 0.01

    Private acDoc As Document
    Private mvarConnections As New ConnectionCollection

    Public Sub New(ByVal acDoc As Document)
        Me.acDoc = acDoc
    End Sub

    Public ReadOnly Property Connections As ConnectionCollection
        Get
            Return mvarConnections
        End Get
    End Property

    ''' <summary>
    ''' The connection of this line, or Nothing when it was not read.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal ObjectId As ObjectId) As Connection
        Get
            If mvarConnections.Contains(ObjectId) Then Return mvarConnections(ObjectId)
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reads the connection lines and symbols of model space, or only those among ObjectIds when
    ''' they are given.
    ''' </summary>
    Public Sub ReadConnections(Optional ByVal ObjectIds As ObjectIdCollection = Nothing)
        mvarConnections.Clear()
        Dim oConnProps As New ConnectionProperties(acDoc)
        Dim oLines As New List(Of Polyline)
        Dim oPorts As New List(Of PortPosition)
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oBlockTable As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim oModelSpace As BlockTableRecord = acTrans.GetObject(oBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            For Each oId As ObjectId In oModelSpace
                If ObjectIds IsNot Nothing AndAlso Not ObjectIds.Contains(oId) Then Continue For
                Dim oEnt As Entity = acTrans.GetObject(oId, OpenMode.ForRead)
                If TypeOf oEnt Is Polyline AndAlso oConnProps.IsValidConnectionLine(oEnt) Then
                    oLines.Add(oEnt)
                ElseIf TypeOf oEnt Is BlockReference AndAlso oEnt.GetXDataForApplication(ConnectionProperties.XDataAppName) IsNot Nothing Then
                    oPorts.AddRange(GetPorts(acTrans, oEnt))
                End If
            Next
            For Each oLine As Polyline In oLines
                mvarConnections.Add(New Connection(oLine.ObjectId, oLine.StartPoint, oLine.EndPoint))
            Next
            For Each oConn As Connection In mvarConnections
                ConnectEnd(oConn, True, oLines, oPorts)
                ConnectEnd(oConn, False, oLines, oPorts)
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The lines with an end on a port of this symbol, each with "StartPoint@" or "EndPoint@"
    ''' and the port's name, such as "EndPoint@P". A line with both ends on the symbol is listed
    ''' for its start.
    ''' </summary>
    Public Function GetConnectedConnections(ByVal SymbolObjID As ObjectId) As Dictionary(Of ObjectId, String)
        Dim oResult As New Dictionary(Of ObjectId, String)
        ReadConnections()
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            For Each oConn As Connection In mvarConnections
                If oConn.isStartContsToSymbol AndAlso oConn.StartConnectedToSymbolID = SymbolObjID Then
                    oResult.Add(oConn.ObjectId, "StartPoint@" & PortName(acTrans, oConn.StartConnectedToPortID))
                ElseIf oConn.isEndContsToSymbol AndAlso oConn.EndConnectedToSymbolID = SymbolObjID Then
                    oResult.Add(oConn.ObjectId, "EndPoint@" & PortName(acTrans, oConn.EndConnectedToPortID))
                End If
            Next
            acTrans.Commit()
        End Using
        Return oResult
    End Function

    Private Sub ConnectEnd(ByVal oConn As Connection, ByVal IsStart As Boolean, ByVal oLines As List(Of Polyline), ByVal oPorts As List(Of PortPosition))
        Dim ptEnd As Point3d = If(IsStart, oConn.StartPoint, oConn.EndPoint)
        For Each oPort As PortPosition In oPorts
            If oPort.Position.DistanceTo(ptEnd) <= Tolerance Then
                If IsStart Then
                    oConn.isStartContsToSymbol = True
                    oConn.StartConnectedToSymbolID = oPort.SymbolID
                    oConn.StartConnectedToPortID = oPort.PortID
                Else
                    oConn.isEndContsToSymbol = True
                    oConn.EndConnectedToSymbolID = oPort.SymbolID
                    oConn.EndConnectedToPortID = oPort.PortID
                End If
                Exit Sub
            End If
        Next
        For Each oLine As Polyline In oLines
            If oLine.ObjectId = oConn.ObjectId Then Continue For
            If oLine.GetClosestPointTo(ptEnd, False).DistanceTo(ptEnd) <= Tolerance Then
                Dim oOther As Connection = mvarConnections(oLine.ObjectId)
                If IsStart Then
                    oConn.isStartContsToConnection = True
                    oConn.StartConnectedToConnectionID = oLine.ObjectId
                    oOther.FromConnectsId.Add(oConn.ObjectId)
                Else
                    oConn.isEndContsToConnection = True
                    oConn.EndConnectedToConnectionID = oLine.ObjectId
                    oOther.ToConnectsId.Add(oConn.ObjectId)
                End If
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' The ports of a symbol: its nested blocks named PORT, at their position in the drawing.
    ''' </summary>
    Private Shared Function GetPorts(ByVal acTrans As Transaction, ByVal oSymbol As BlockReference) As List(Of PortPosition)
        Dim oPorts As New List(Of PortPosition)
        Dim oDefinition As BlockTableRecord = acTrans.GetObject(oSymbol.BlockTableRecord, OpenMode.ForRead)
        For Each oId As ObjectId In oDefinition
            Dim oSub As BlockReference = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), BlockReference)
            If oSub IsNot Nothing AndAlso oSub.Name.ToUpperInvariant() = "PORT" Then
                oPorts.Add(New PortPosition With {.SymbolID = oSymbol.ObjectId, .PortID = oId, .Position = oSub.Position.TransformBy(oSymbol.BlockTransform)})
            End If
        Next
        Return oPorts
    End Function

    ''' <summary>
    ''' The PORT_NAME attribute of a port, upper-cased.
    ''' </summary>
    Friend Shared Function PortName(ByVal acTrans As Transaction, ByVal PortID As ObjectId) As String
        Dim oPort As BlockReference = acTrans.GetObject(PortID, OpenMode.ForRead)
        For Each oAttId As ObjectId In oPort.AttributeCollection
            Dim oAtt As AttributeReference = acTrans.GetObject(oAttId, OpenMode.ForRead)
            If oAtt.Tag.ToUpperInvariant() = "PORT_NAME" Then Return oAtt.TextString.ToUpperInvariant()
        Next
        Return String.Empty
    End Function

    Private Class PortPosition
        Public SymbolID As ObjectId
        Public PortID As ObjectId
        Public Position As Point3d
    End Class

End Class
