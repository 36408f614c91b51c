' Reconnects a polyline connection to a port block wherever the two intersect. SplitEnvelopeAtPort
' collects the intersection points. With one point it moves the nearer end of the line onto the
' port. With two it deep-clones the line and trims the original and the copy so each stops at the
' port, then refreshes connection data, updates a jumping reference at one end and queues hanging
' pieces into ErasedConn. SpliConnectionEndPoinStartPointInBetween finishes a snapped end, while
' RemoveSelfOverlappingOfConnection and SelectConnLine are separate direction-based helpers. Every
' edit changes the polyline in place, so it must be open for write.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_Connections
Imports HyDrawCAD_Connections.ConnectionsManager
Imports System.Runtime.InteropServices.Marshal
Imports HyDrawCAD_ObjectsManagers.ObjectsManager
Imports HyDrawCAD2021_Utility
Imports RenneRo.VestLoc
Imports HyDrawCAD_DataInterface.DataInterface
Imports ReturnEventArgs = GartaLix.PropertyPaletteClass.ReturnEventArgs
Imports Autodesk.AutoCAD.PlottingServices
Imports ClassHyDrawSystemToConsturctionDesingNote

Imports ClassHyDrawSystem
Imports GartaLix
Imports ValnoNex

Partial Public Class CCommand

#Region "New Envelope"
    ''' <summary>
    ''' Finishes an end of oConnLine that the caller has already moved onto oPoint. The neighbour
    ''' vertex (index 1 for the start, NumberOfVertices - 2 for the end) is compared with that end
    ''' along the axis named by Position, matched case-insensitively. If the neighbour lies on the
    ''' Position side it is replaced by oPoint; otherwise oPoint is inserted beside the end, and any
    ''' unrecognised Position also inserts. Example: start (10,0), vertex 1 (10,5), "TOP": 5 &gt; 0,
    ''' so vertex 1 becomes oPoint. Either way the end then holds two coincident vertices.
    ''' </summary>
    Private Sub SpliConnectionEndPoinStartPointInBetween(ByVal oConnLine As Polyline, ByVal Position As String, ByVal oPoint As Point2d, ByVal IsStartPoint As Boolean)
        Dim IsInBetween As Boolean = False

        If IsStartPoint = True Then

            If Position.ToUpperInvariant.Equals("TOP") = True Then

                'remove vertex support if the end point are in between.
                If oConnLine.GetPoint2dAt(1).Y > oConnLine.StartPoint.Y Then
                    oConnLine.SetPointAt(1, oPoint)

                    IsInBetween = True
                End If
            ElseIf Position.ToUpperInvariant.Equals("BOTTOM") = True Then
                'remove vertex support if the end point are in between.
                If oConnLine.GetPoint2dAt(1).Y < oConnLine.StartPoint.Y Then
                    oConnLine.SetPointAt(1, oPoint)

                    IsInBetween = True
                End If
            ElseIf Position.ToUpperInvariant.Equals("LEFT") = True Then
                'remove vertex support if the end point are in between.
                If oConnLine.GetPoint2dAt(1).X < oConnLine.StartPoint.X Then
                    oConnLine.SetPointAt(1, oPoint)

                    IsInBetween = True
                End If
            ElseIf Position.ToUpperInvariant.Equals("RIGHT") = True Then
                If oConnLine.GetPoint2dAt(1).X > oConnLine.StartPoint.X Then
                    oConnLine.SetPointAt(1, oPoint)

                    IsInBetween = True
                End If
            End If

            ' Inserting at index 0 pushes the already moved start to index 1, so the first two
            ' vertices both sit at oPoint.
            If IsInBetween = False Then
                oConnLine.AddVertexAt(0, oPoint, 0, 0, 0)
            End If
        Else
            If Position.ToUpperInvariant.Equals("TOP") = True Then

                'remove vertex support if the end point are in between.
                If oConnLine.GetPoint2dAt(oConnLine.NumberOfVertices - 2).Y > oConnLine.EndPoint.Y Then
                    oConnLine.SetPointAt(oConnLine.NumberOfVertices - 2, oPoint)

                    IsInBetween = True
                End If
            ElseIf Position.ToUpperInvariant.Equals("BOTTOM") = True Then
                'remove vertex support if the end point are in between.
                If oConnLine.GetPoint2dAt(oConnLine.NumberOfVertices - 2).Y < oConnLine.EndPoint.Y Then
                    oConnLine.SetPointAt(oConnLine.NumberOfVertices - 2, oPoint)

                    IsInBetween = True
                End If
            ElseIf Position.ToUpperInvariant.Equals("LEFT") = True Then
                'remove vertex support if the end point are in between.
                If oConnLine.GetPoint2dAt(oConnLine.NumberOfVertices - 2).X < oConnLine.EndPoint.X Then
                    oConnLine.SetPointAt(oConnLine.NumberOfVertices - 2, oPoint)

                    IsInBetween = True
                End If
            ElseIf Position.ToUpperInvariant.Equals("RIGHT") = True Then
                'remove vertex support if the end point are in between.
                If oConnLine.GetPoint2dAt(oConnLine.NumberOfVertices - 2).X > oConnLine.EndPoint.X Then
                    oConnLine.SetPointAt(oConnLine.NumberOfVertices - 2, oPoint)

                    IsInBetween = True
                End If
            End If


            If IsInBetween = False Then
                ' Inserting at NumberOfVertices - 1 places oPoint just before the last vertex, so
                ' the last vertex stays the end point.
                oConnLine.AddVertexAt(oConnLine.NumberOfVertices - 1, oPoint, 0, 0, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the ids of the pieces left after splitting at PortRef. It returns Nothing for a
    ''' single intersection (the line is only re-snapped), for zero or more than two intersections,
    ''' and after an AutoCAD runtime error.
    ''' </summary>
    Private Function SplitEnvelopeAtPort(ByVal hyDrawConnection As ConnectionProperties, ByVal PortRef As BlockReference, ByVal oConnLine As Polyline, ByVal ISCrossingLineVertical As Boolean, DrawingSettings As Settings, ByVal ConnDisplayName As String, ByVal InternalName As String, ByVal CurrentEnvelopeLine As String, ByVal Position As String) As ObjectIdCollection
        Dim ptSelected As Point3dCollection = New Point3dCollection
        Dim ObjIdColl As ObjectIdCollection = Nothing

        ' isDefault starts True and is handed to GetDistanceFromDispProp before the
        ' two-intersection branch tests it. Its value decides whether the original or the clone
        ' keeps the head of the line.
        Dim isDefault As Boolean = True

        Using oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction

            Try
                UpdateSymbolInfo(PortRef, acDoc)
                ' oConnLine is passed in rather than opened by oTrans, so it is upgraded here
                ' before any vertex edits.
                oConnLine.UpgradeOpen()

                ' ptSelected receives the points where the line meets the port, and its count
                ' chooses the branch below.
                GetPortConnectionIntersectionPt(oConnLine, ptSelected, PortRef)

                Dim oPt As Point2d
                Dim oPt1 As Point2d
                If ptSelected.Count = 1 Then
                    oPt = New Point2d(ptSelected(0).X, ptSelected(0).Y)
                    Dim aPt As Point2d = GetPortPoint(PortRef, oPt)

                    'Check if the selected intersection point was at the end of line or at the starting of line.
                    If oConnLine.StartPoint.DistanceTo(ptSelected(0)) > oConnLine.EndPoint.DistanceTo(ptSelected(0)) Then
                        'Check if the end vertex and the last vertex are the same.  If they are the same then only move the vertex
                        'if they are not the same then remove the vertex and then set the vertex to the new point.
                        If oConnLine.GetPoint2dAt(oConnLine.NumberOfVertices() - 1) = oConnLine.GetPoint2dAt(oConnLine.NumberOfVertices() - 2) Then
                            ' When the last two vertices already coincide from an earlier snap,
                            ' one is dropped first so repeated calls do not pile up duplicates
                            ' before the helper adds its own.
                            oConnLine.RemoveVertexAt(oConnLine.NumberOfVertices - 1)
                            oConnLine.SetPointAt(oConnLine.NumberOfVertices - 1, aPt)
                        Else
                            oConnLine.SetPointAt(oConnLine.NumberOfVertices - 1, aPt)
                        End If
                        'remove vertex support after snapped / connected to port.

                        SpliConnectionEndPoinStartPointInBetween(oConnLine, Position, aPt, False)
                    Else
                        'Check if the start vertex and the second vertex are the same.  If they are the same then only move the vertex
                        'if they are not the same then remove the vertex and then set the vertex to the new point.
                        If oConnLine.GetPoint2dAt(0) = oConnLine.GetPoint2dAt(1) Then
                            oConnLine.RemoveVertexAt(0)
                            oConnLine.SetPointAt(0, aPt)
                        Else
                            oConnLine.SetPointAt(0, aPt)
                        End If

                        ' For the start end, the helper either replaces vertex 1 or inserts aPt at
                        ' index 0, leaving two vertices at aPt.
                        SpliConnectionEndPoinStartPointInBetween(oConnLine, Position, aPt, True)
                    End If

                ElseIf ptSelected.Count = 2 Then


                    Dim oBlkTbl As BlockTable = oTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForWrite)
                    Dim oBlkTblRcd As BlockTableRecord = oTrans.GetObject(oBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim objids As ObjectIdCollection = New ObjectIdCollection()
                    objids.Add(oConnLine.ObjectId)

                    Dim mapping As IdMapping = New IdMapping()

                    ' Deep-cloning into the current space gives a second polyline with the same
                    ' vertices, and mapping links the original id to the clone's id.
                    acDoc.Database.DeepCloneObjects(objids, acDoc.Database.CurrentSpaceId, mapping, False)

                    Dim oNewLine As Polyline = oTrans.GetObject(mapping(oConnLine.ObjectId).Value, OpenMode.ForWrite)

                    oPt = New Point2d(ptSelected(0).X, ptSelected(0).Y)
                    oPt1 = New Point2d(ptSelected(1).X, ptSelected(1).Y)

                    Dim distance As Double = 0.0
                    Dim distance1 As Double = 0.0
                    hyDrawConnection.GetDistanceFromDispProp(oTrans, isDefault, oConnLine)

                    Dim nIndex As Integer = 0
                    ' nIndex is found from the first intersection, and both pieces are cut around
                    ' vertices nIndex and nIndex + 1.
                    nIndex = GetConnectionVertextoRemove(oConnLine, oPt)

                    ' Default split: the original keeps vertices 0 to nIndex + 1, the clone keeps
                    ' nIndex to the end, and each inner end moves to a port point. Example: nIndex
                    ' at (0,0), nIndex + 1 at (10,0), intersections (4,0) and (6,0). The clone
                    ' starts at (0,0), 4 from (4,0) and 6 from (6,0), so it takes the port point
                    ' for (6,0). The original ends at (10,0), 6 and 4 away, so it takes the port
                    ' point for (4,0).
                    If isDefault = True Then

                        If oNewLine.StartPoint.DistanceTo(ptSelected(0)) < oNewLine.EndPoint.DistanceTo(ptSelected(0)) Then
                            ' Deleting from nIndex - 1 down to 0 keeps the lower indices valid
                            ' while vertices are removed.
                            For index As Integer = nIndex - 1 To 0 Step -1
                                oNewLine.RemoveVertexAt(index)
                            Next
                        Else
                            For index As Integer = nIndex - 1 To 0 Step -1
                                oNewLine.RemoveVertexAt(index)
                            Next
                        End If

                        ' Deleting from the top down to nIndex + 2 leaves vertex nIndex + 1 as the
                        ' original's new last vertex.
                        For index As Integer = oConnLine.NumberOfVertices() - 1 To nIndex + 2 Step -1
                            oConnLine.RemoveVertexAt(index)
                        Next

                        Dim oPtDrag As Point2d = oConnLine.GetPoint2dAt(nIndex + 1)

                        Dim aPt As Point2d

                        ' An intersection at the origin is skipped and its distance stays 0, so
                        ' the other point wins the comparison below.
                        If Not oPt.IsEqualTo(Point2d.Origin) Then
                            distance = DistanceFromPoint(oNewLine.GetPoint2dAt(0), oPt)
                        End If

                        If Not oPt1.IsEqualTo(Point2d.Origin) Then
                            distance1 = DistanceFromPoint(oNewLine.GetPoint2dAt(0), oPt1)
                        End If

                        ' The intersection farther from the clone's first vertex is used.
                        ' SetPointAt moves that vertex and AddVertexAt doubles it, so the clone
                        ' starts with two vertices at the port point.
                        If distance > distance1 Then
                            aPt = GetPortPoint(PortRef, oPt)
                            oNewLine.SetPointAt(0, aPt)
                            oNewLine.AddVertexAt(0, aPt, 0, 0, 0)

                        Else
                            aPt = GetPortPoint(PortRef, oPt1)
                            oNewLine.SetPointAt(0, aPt)
                            oNewLine.AddVertexAt(0, aPt, 0, 0, 0)
                        End If

                        If Not oPt.IsEqualTo(Point2d.Origin) Then
                            distance = DistanceFromPoint(oPtDrag, oPt)
                        End If

                        If Not oPt1.IsEqualTo(Point2d.Origin) Then
                            distance1 = DistanceFromPoint(oPtDrag, oPt1)
                        End If
                        ' The original's last vertex likewise takes the intersection farther from
                        ' oPtDrag and is doubled in place at nIndex + 1.
                        If distance > distance1 Then
                            aPt = GetPortPoint(PortRef, oPt)
                            oConnLine.SetPointAt(nIndex + 1, aPt)
                            oConnLine.AddVertexAt(nIndex + 1, aPt, 0, 0, 0)
                        Else
                            aPt = GetPortPoint(PortRef, oPt1)
                            oConnLine.SetPointAt(nIndex + 1, aPt)
                            oConnLine.AddVertexAt(nIndex + 1, aPt, 0, 0, 0)
                        End If

                    Else

                        ' This branch mirrors the default one: the original keeps the tail and the
                        ' clone the head. The cut ends take the raw intersection points, not
                        ' GetPortPoint results. Distances are measured from the clone's first
                        ' vertex, which is still the line's original start here.
                        distance = DistanceFromPoint(oNewLine.GetPoint2dAt(0), oPt)
                        distance1 = DistanceFromPoint(oNewLine.GetPoint2dAt(0), oPt1)

                        'check if distance from oPt from the start of oNewLine
                        If distance > distance1 Then
                            For index As Integer = nIndex - 1 To 0 Step -1
                                oConnLine.RemoveVertexAt(index)
                            Next
                            oConnLine.SetPointAt(0, oPt)
                            oConnLine.AddVertexAt(0, oPt, 0, 0, 0)
                        Else
                            For index As Integer = nIndex - 1 To 0 Step -1
                                oConnLine.RemoveVertexAt(index)
                            Next
                            oConnLine.SetPointAt(0, oPt1)
                            oConnLine.AddVertexAt(0, oPt1, 0, 0, 0)
                        End If

                        ' The clone is trimmed after index nIndex + 1, so oPtDrag below is its
                        ' last vertex.
                        For index As Integer = oNewLine.NumberOfVertices - 1 To nIndex + 2 Step -1
                            oNewLine.RemoveVertexAt(index)
                        Next


                        Dim oPtDrag As Point2d = oNewLine.GetPoint2dAt(nIndex + 1)

                        distance = DistanceFromPoint(oPtDrag, oPt)
                        distance1 = DistanceFromPoint(oPtDrag, oPt1)
                        If distance > distance1 Then
                            oNewLine.SetPointAt(nIndex + 1, oPt)
                            oNewLine.AddVertexAt(nIndex + 1, oPt, 0, 0, 0)
                        Else
                            oNewLine.SetPointAt(nIndex + 1, oPt1)
                            oNewLine.AddVertexAt(nIndex + 1, oPt1, 0, 0, 0)
                        End If
                    End If
                    ObjIdColl = New ObjectIdCollection
                    ObjIdColl.Add(oNewLine.ObjectId)
                    ObjIdColl.Add(oConnLine.ObjectId)


                    ' NewLineHandle is not local; it takes the clone's handle as a decimal string
                    ' and is written into the jumping reference xdata below.
                    NewLineHandle = oNewLine.Handle.Value.ToString

                    ' Connection data is refreshed before GetConnection so that its symbol and
                    ' port links describe the trimmed clone.
                    UpdateConnectionInfo(oNewLine, acDoc)
                    Dim oHyDrawConn As Connection = GetConnection(acDoc, oNewLine.ObjectId)

                    ' Only one symbol is updated: the one at the end if present, otherwise the one
                    ' at the start. GetOldValues runs first, and ReferenceName, CT, DS, SGP,
                    ' Alignment and btrname are not locals of this method.
                    If oHyDrawConn.isEndContsToSymbol = True Then
                        Dim oEnt As Entity = oTrans.GetObject(oHyDrawConn.EndConnectedToSymbolID, OpenMode.ForRead)

                        If oSymbolProperty.IsHyDrawJumpingReference(oEnt) Then
                            GetOldValues(oEnt)
                            AttachXDataToJumpingReference(oTrans, oEnt, ReferenceName, CT, DS, SGP, Alignment, NewLineHandle, btrname)
                        End If
                    ElseIf oHyDrawConn.isStartContsToSymbol = True Then
                        Dim oEnt As Entity = oTrans.GetObject(oHyDrawConn.StartConnectedToSymbolID, OpenMode.ForRead)

                        If oSymbolProperty.IsHyDrawJumpingReference(oEnt) Then
                            GetOldValues(oEnt)
                            AttachXDataToJumpingReference(oTrans, oEnt, ReferenceName, CT, DS, SGP, Alignment, NewLineHandle, btrname)
                        End If
                    End If

                    ' A piece whose start or end links to PortID and that IsHangingConnection
                    ' flags is added to ErasedConn and dropped from the returned ids.
                    Dim PortID As ObjectId = GetExtPortID(oTrans, PortRef)


                    Dim RegAppTable As RegAppTable = oTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForRead)


                    If oHyDrawConn.StartConnectedToPortID = PortID Or oHyDrawConn.EndConnectedToPortID = PortID Then
                        If IsHangingConnection(oHyDrawConn) = True Then
                            ErasedConn.Add(oNewLine)
                            If ObjIdColl.Contains(oNewLine.ObjectId) Then
                                ObjIdColl.Remove(oNewLine.ObjectId)
                            End If
                        End If
                    End If

                    ' The original is refreshed only after the clone has been handled, and then
                    ' gets the same hanging check.
                    UpdateConnectionInfo(oConnLine, acDoc)
                    oHyDrawConn = GetConnection(acDoc, oConnLine.ObjectId)

                    If oHyDrawConn.StartConnectedToPortID = PortID Or oHyDrawConn.EndConnectedToPortID = PortID Then
                        If IsHangingConnection(oHyDrawConn) = True Then
                            ErasedConn.Add(oConnLine)
                            If ObjIdColl.Contains(oConnLine.ObjectId) Then
                                ObjIdColl.Remove(oConnLine.ObjectId)
                            End If
                        End If
                    End If
                End If
                ' The transaction commits for every intersection count, including counts where
                ' nothing was edited.
                oTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Only AutoCAD runtime errors are caught here. The edits are rolled back and
                ' Nothing is returned.
                oTrans.Abort()
                ObjIdColl = Nothing
            End Try

        End Using

        Return ObjIdColl
    End Function

    ''' <summary>
    ''' Undoes a doubling back at either end of a connection whose start and end are aligned within
    ''' 0.01 on X or Y; other lines are left unchanged. firstVertex and lastVertex skip a duplicated
    ''' end vertex. Example: start (5,0), vertex 1 (0,0), end (10,0). The end is 5 from the start
    ''' but 10 from vertex 1, so vertices 0 and 1 swap, giving (0,0), (5,0), (10,0). AutoCAD runtime
    ''' errors are swallowed and any swap already made stays.
    ''' </summary>
    Public Sub RemoveSelfOverlappingOfConnection(ByVal Conline As Polyline)
        Try

            If Math.Abs(Conline.StartPoint.X - Conline.EndPoint.X) < 0.01 Or Math.Abs(Conline.StartPoint.Y - Conline.EndPoint.Y) < 0.01 Then
                Dim firstVertex As Integer = 1
                Dim lastVertex As Integer = Conline.NumberOfVertices - 2

                If Conline.GetPoint2dAt(0) = Conline.GetPoint2dAt(1) Then
                    firstVertex = 2
                End If

                If Conline.GetPoint2dAt(Conline.NumberOfVertices() - 1) = Conline.GetPoint2dAt(Conline.NumberOfVertices() - 2) Then
                    lastVertex = Conline.NumberOfVertices - 3
                End If

                'Check if the start point and end point of the line is start and end vertex respectively.
                'if the start point of the line is at the end vertex of the line interchange it.
                If Math.Abs(Conline.EndPoint.DistanceTo(Conline.StartPoint)) < Math.Abs(Conline.EndPoint.DistanceTo(Conline.GetPoint3dAt(firstVertex))) Then
                    Dim vertex1 As Point2d = Conline.GetPoint2dAt(0)
                    Dim vertex2 As Point2d = Conline.GetPoint2dAt(firstVertex)

                    'interchange vertex
                    Conline.SetPointAt(0, vertex2)
                    Conline.SetPointAt(firstVertex, vertex1)


                End If

                'if the end point of the line is at the start vertex of the line interchange it.
                If Math.Abs(Conline.StartPoint.DistanceTo(Conline.EndPoint)) < Math.Abs(Conline.StartPoint.DistanceTo(Conline.GetPoint3dAt(lastVertex))) Then
                    Dim vertex1 As Point2d = Conline.GetPoint2dAt(Conline.NumberOfVertices - 1)
                    Dim vertex2 As Point2d = Conline.GetPoint2dAt(lastVertex)

                    'interchange vertex
                    Conline.SetPointAt(Conline.NumberOfVertices - 1, vertex2)
                    Conline.SetPointAt(lastVertex, vertex1)

                End If

            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub


    ''' <summary>
    ''' Picks one of two points by envelope side: TOP returns the lower point, BOTTOM the higher,
    ''' RIGHT the smaller X and LEFT the larger X. Ties go to oPt1 for TOP and RIGHT and to oPt2 for
    ''' BOTTOM and LEFT. Matching is case-sensitive, and any other string returns the default
    ''' Point2d, (0,0).
    ''' </summary>
    Private Function SelectConnLine(ByVal CurrentEnvelopeLine As String, ByVal oPt1 As Point2d, ByVal oPt2 As Point2d) As Point2d
        Dim ptSelected As Point2d

        If CurrentEnvelopeLine.Equals("TOP") = True Then
            If oPt1.Y > oPt2.Y Then
                ptSelected = oPt2
            Else
                ptSelected = oPt1
            End If
        ElseIf CurrentEnvelopeLine.Equals("BOTTOM") = True Then

            If oPt1.Y > oPt2.Y Then
                ptSelected = oPt1
            Else
                ptSelected = oPt2
            End If

        ElseIf CurrentEnvelopeLine.Equals("RIGHT") = True Then
            If oPt1.X > oPt2.X Then
                ptSelected = oPt2
            Else
                ptSelected = oPt1
            End If
        ElseIf CurrentEnvelopeLine.Equals("LEFT") = True Then
            If oPt1.X > oPt2.X Then
                ptSelected = oPt1
            Else
                ptSelected = oPt2
            End If
        End If

        Return ptSelected
    End Function
#End Region

End Class
