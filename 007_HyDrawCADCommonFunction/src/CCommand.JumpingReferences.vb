' Splits a connection polyline where it meets a port symbol block, and keeps the pieces and their
' jumping-reference markers consistent. SplitEnvelopeAtPort_My finds where the line crosses the
' port block. One crossing snaps the nearer line end onto a port point. Two crossings clone the
' line, trim the original and the clone on opposite sides of the port, and reattach their cut
' ends. The clone's handle goes into the extended data of any jumping-reference marker at its
' ends: GetOldValues first loads the marker's values into shared class fields, then
' AttachXDataToJumpingReference writes them back, so these two calls must run in that order.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawAutoCAD
Imports HyDrawCAD_Connections
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_InsertSymbol
Imports GartaLix
Imports HyDrawCAD2021_Utility
Imports HyDrawSystem
Imports UnitConverter
Imports g = HyDrawAutoCAD.General

Partial Public Class CCommand
#Region "Variable"
#End Region
#Region "Finish Crossing Lines"

    ''' <summary>
    ''' Returns a collection holding only the clone's id when the line crosses the port block twice,
    ''' and Nothing for any other number of crossings.
    ''' </summary>
    Private Function SplitEnvelopeAtPort_My(ByVal hyDrawConnection As HyDrawCAD_Connections.ConnectionProperties, _
                                 ByVal PortRef As BlockReference,
                                 ByVal oConnLine As Polyline, _
                                 ByVal ISCrossingLineVertical As Boolean, _
                                 ByVal DrawingSettings As settings, _
                                 ByVal ConnDisplayName As String, ByVal InternalName As String) As ObjectIdCollection
        Dim PortPt As Point2d = Nothing
        Dim tranID As ObjectId = Nothing
        Dim extPortID As ObjectId = Nothing
        Dim pts As New Point3dCollection
        Dim PortPtCls As Point2d
        Dim newConnID As Objectid = Nothing
        Dim newConnCrossIDCol As ObjectIdCollection = Nothing
        Dim BoolDistance As Boolean = True
        Dim Port2dPt As Point2d
        Dim JumpedConnLine As Polyline
        ' All edits happen in this transaction. An AutoCAD runtime exception aborts it, so the
        ' line and any clone are left as they were.
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                ' The caller must pass the line already open, so that it can be switched to write
                ' here.
                oConnLine.UpgradeOpen()
                ' pts receives the crossings of the line with the port block. Its count picks the
                ' case: 1 snaps an end, 2 splits the line, and any other count changes nothing.
                GetPortConnectionIntersectionPt(oConnLine, pts, PortRef)
                If pts.Count = 1 Then
                    Port2dPt = New Point2d(pts(0).X, pts(0).Y)
                    ' GetPortPoint returns the nested port nearest the crossing, or the crossing
                    ' itself when no port is found.
                    PortPt = GetPortPoint(PortRef, Port2dPt)
                    ' Example: start (0,0), end (20,0), crossing (18,0). The start distance 18 is
                    ' greater than the end distance 2, so the last vertex is the one moved onto
                    ' the port.
                    If oConnLine.StartPoint.DistanceTo(pts(0)) > oConnLine.EndPoint.DistanceTo(pts(0)) Then
                        ' The last vertex is moved onto the port, then a copy is inserted just
                        ' before it, so the line ends with two coincident vertices at the port
                        ' point.
                        oConnLine.SetPointAt(oConnLine.NumberOfVertices - 1, PortPt)
                        oConnLine.AddVertexAt(oConnLine.NumberOfVertices - 1, PortPt, 0, 0, 0)
                    Else
                        ' Same as the end case, but the first vertex is moved and a coincident
                        ' copy is inserted in front of it.
                        oConnLine.SetPointAt(0, PortPt)
                        oConnLine.AddVertexAt(0, PortPt, 0, 0, 0)
                    End If
                ElseIf pts.Count = 2 Then
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForWrite)
                    ' Open the Block table record Model space for write
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' Only the line itself is cloned. Both copies start with identical vertices,
                    ' so the one Index computed from the original can trim either of them.
                    Dim objects = New ObjectIdCollection
                    objects.Add(oConnLine.ObjectId)
                    Dim objectMapping = New IdMapping
                    ' The clone goes into the original line's owner space, and the mapping is keyed by the
                    ' original id to give the clone's id.
                    acDoc.Database.DeepCloneObjects(objects, oConnLine.OwnerId, objectMapping, False)
                    JumpedConnLine = acTrans.GetObject(objectMapping(oConnLine.ObjectId).Value, OpenMode.ForWrite)

                    Dim oPt1DIstFromStartpt As Double
                    Dim oPt2DIstFromStartpt As Double
                    Port2dPt = New Point2d(pts(0).X, pts(0).Y) ' The intersection point in Vertical
                    Dim Port2dPt2 = New Point2d(pts(1).X, pts(1).Y) ' The intersection point in Vertical

                    ' call the subroutine to get the distance factors. 
                    hyDrawConnection.GetDistanceFromDispProp(acTrans, BoolDistance, oConnLine)
                    Dim Index As Integer = 0
                    ' Both branches cut around Index and Index+1, so the segment between those
                    ' vertices is the one treated as passing through the port.
                    Index = GetConnectionVertextoRemove(oConnLine, Port2dPt)
                    ' Example with six vertices and Index 2: the clone keeps vertices 2–5 and the
                    ' original keeps 0–3. After snapping, the original runs 0,1,2 to the port, and
                    ' the clone runs from the port through 3,4,5.
                    If BoolDistance = True Then
                        ' Get the additional Vertices from the circuits
                        If JumpedConnLine.StartPoint.DistanceTo(pts(0)) < JumpedConnLine.EndPoint.DistanceTo(pts(0)) Then
                            ' Removal counts down from Index-1 so that indices still to be removed
                            ' do not shift. The clone then begins at the original's vertex Index.
                            For I = Index - 1 To 0 Step -1
                                JumpedConnLine.RemoveVertexAt(I)
                            Next
                        Else
                            For I = Index - 1 To 0 Step -1
                                JumpedConnLine.RemoveVertexAt(I)
                            Next
                        End If

                        ' Remove the vertex from the main circuit when the element is to displayed as break. 
                        For i = oConnLine.NumberOfVertices - 1 To (Index + 2) Step (-1)
                            oConnLine.RemoveVertexAt(i)
                        Next
                        ' After trimming, the original keeps vertices 0 to Index+1. Its last
                        ' vertex is saved before it is overwritten, so the distance check below
                        ' measures from its old position.
                        Dim oPtminusOnePoint As Point2d = oConnLine.GetPoint2dAt(Index + 1)

                        ' Assign the port point to the defined index values
                        If Not Port2dPt.IsEqualTo(Point2d.Origin) Then
                            ' A crossing exactly at the origin counts as unset. Its distance then
                            ' keeps its earlier value, which is 0 on first use.
                            oPt1DIstFromStartpt = DistanceFromPoint(JumpedConnLine.GetPoint2dAt(0), Port2dPt)
                        End If

                        If Not Port2dPt2.IsEqualTo(Point2d.Origin) Then
                            oPt2DIstFromStartpt = DistanceFromPoint(JumpedConnLine.GetPoint2dAt(0), Port2dPt2)
                        End If

                        ' The crossing farther from the clone's first vertex is snapped to a port
                        ' and written over that vertex, with a coincident copy inserted in front
                        ' of it. On equal distances, the second crossing is used.
                        If oPt1DIstFromStartpt > oPt2DIstFromStartpt Then
                            PortPtCls = GetPortPoint(PortRef, Port2dPt)
                            JumpedConnLine.SetPointAt(0, PortPtCls)
                            JumpedConnLine.AddVertexAt(0, PortPtCls, 0, 0, 0)
                        Else
                            PortPtCls = GetPortPoint(PortRef, Port2dPt2)
                            JumpedConnLine.SetPointAt(0, PortPtCls)
                            JumpedConnLine.AddVertexAt(0, PortPtCls, 0, 0, 0)
                        End If

                        ' The same farther-crossing rule picks the point for the original's last
                        ' vertex, measured from its position before the snap.
                        If Not Port2dPt.IsEqualTo(Point2d.Origin) Then
                            oPt1DIstFromStartpt = DistanceFromPoint(oPtminusOnePoint, Port2dPt)
                        End If

                        If Not Port2dPt2.IsEqualTo(Point2d.Origin) Then
                            oPt2DIstFromStartpt = DistanceFromPoint(oPtminusOnePoint, Port2dPt2)
                        End If

                        ' The chosen port point replaces vertex Index+1, and a coincident copy is
                        ' inserted before it, so the original now ends on the port.
                        If oPt1DIstFromStartpt > oPt2DIstFromStartpt Then
                            PortPtCls = GetPortPoint(PortRef, Port2dPt)
                            oConnLine.SetPointAt(Index + 1, PortPtCls)
                            oConnLine.AddVertexAt(Index + 1, PortPtCls, 0, 0, 0)
                        Else
                            PortPtCls = GetPortPoint(PortRef, Port2dPt2)
                            oConnLine.SetPointAt(Index + 1, PortPtCls)
                            oConnLine.AddVertexAt(Index + 1, PortPtCls, 0, 0, 0)
                        End If
                    Else
                        ' Here the roles are swapped: the original becomes the tail piece and the
                        ' clone the head. The raw crossing points are used, without snapping
                        ' through GetPortPoint. The clone is still untouched, so its first vertex
                        ' is the original's start.
                        oPt1DIstFromStartpt = DistanceFromPoint(JumpedConnLine.GetPoint2dAt(0), Port2dPt)
                        oPt2DIstFromStartpt = DistanceFromPoint(JumpedConnLine.GetPoint2dAt(0), Port2dPt2)

                        If oPt1DIstFromStartpt > oPt2DIstFromStartpt Then
                            ' The original drops vertices 0 to Index-1, counting down, and then
                            ' starts at its old vertex Index.
                            For I = Index - 1 To 0 Step -1
                                oConnLine.RemoveVertexAt(I)
                            Next
                            oConnLine.SetPointAt(0, Port2dPt)
                            oConnLine.AddVertexAt(0, Port2dPt, 0, 0, 0)
                        Else
                            For I = Index - 1 To 0 Step -1
                                oConnLine.RemoveVertexAt(I)
                            Next
                            oConnLine.SetPointAt(0, Port2dPt2)
                            oConnLine.AddVertexAt(0, Port2dPt2, 0, 0, 0)
                        End If

                        ' Remove the vertex from the main circuit when the element is to displayed as break. 
                        For i = JumpedConnLine.NumberOfVertices - 1 To (Index + 2) Step (-1)
                            ' The clone keeps vertices 0 to Index+1 and ends inside the port
                            ' segment.
                            JumpedConnLine.RemoveVertexAt(i)
                        Next
                        ' The clone's last vertex becomes whichever crossing lies farther from its
                        ' current position, followed by a coincident copy.
                        Dim OnePassttheOtherPort = JumpedConnLine.GetPoint2dAt(Index + 1)
                        oPt1DIstFromStartpt = DistanceFromPoint(OnePassttheOtherPort, Port2dPt)
                        oPt2DIstFromStartpt = DistanceFromPoint(OnePassttheOtherPort, Port2dPt2)
                        If oPt1DIstFromStartpt > oPt2DIstFromStartpt Then
                            JumpedConnLine.SetPointAt(Index + 1, Port2dPt)
                            JumpedConnLine.AddVertexAt(Index + 1, Port2dPt, 0, 0, 0)
                        Else
                            JumpedConnLine.SetPointAt(Index + 1, Port2dPt2)
                            JumpedConnLine.AddVertexAt(Index + 1, Port2dPt2, 0, 0, 0)
                        End If
                    End If

                    ' Reconstructing the connection. 
                    newConnCrossIDCol = New ObjectIdCollection
                    ' Only the clone's id is returned. The original line keeps its own id.
                    newConnCrossIDCol.Add(JumpedConnLine.ObjectId)

                    ' The decimal string of the clone's handle is stored in a shared field and
                    ' later written into the markers' extended data.
                    NewLineHandle = JumpedConnLine.Handle.Value.ToString()
                    Dim oConns As New HyDrawCAD_Connections.Connections(acDoc)
                    ' Connections are read again here so that the clone, created in this
                    ' transaction, can be looked up by its id.
                    oConns.ReadConnections()
                    Dim JumpedConnProp As HyDrawCAD_Connections.Connection = oConns.Item(JumpedConnLine.ObjectId)
                    ' Each end that is attached to a jumping reference marker is updated.
                    If JumpedConnProp.isEndContsToSymbol Then
                        Dim endsymbol As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(JumpedConnProp.EndConnectedToSymbolID, OpenMode.ForRead)
                        '' Check if End connection is jumping reference if, check the valid jumping reference. 
                        If oSymbolProperty.IsHyDrawJumpingReference(endsymbol) Then
                            ' GetOldValues fills ReferenceName, DS, SGP, CT, btrname and Alignment
                            ' from the marker. AttachXDataToJumpingReference then rewrites them
                            ' unchanged, except that the connection handle becomes the clone's.
                            GetOldValues(endsymbol)
                            AttachXDataToJumpingReference(acTrans, endsymbol, ReferenceName, CT, DS, SGP, Alignment, NewLineHandle, btrname)
                        End If
                    End If
                    If JumpedConnProp.isStartContsToSymbol Then
                        Dim startsymbol As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(JumpedConnProp.StartConnectedToSymbolID, OpenMode.ForRead)
                        '' Check if Start connection is jumping reference if, check the valid jumping reference. 
                        If oSymbolProperty.IsHyDrawJumpingReference(startsymbol) Then
                            ' Same update for a jumping-reference marker at the clone's start.
                            GetOldValues(startsymbol)
                            AttachXDataToJumpingReference(acTrans, startsymbol, ReferenceName, CT, DS, SGP, Alignment, NewLineHandle, btrname)
                        End If
                    End If

                    'Erase the hanging connection. 
                    extPortID = GetExtPortID(acTrans, PortRef)
                    ' A piece is erased only if either of its ends is attached to the port's
                    ' external port and IsHangingConnection finds an end with nothing attached.
                    If JumpedConnProp.StartConnectedToPortID = extPortID Or JumpedConnProp.EndConnectedToPortID = extPortID Then
                        If IsHangingConnection(JumpedConnProp) Then
                            JumpedConnLine.Erase()
                        End If
                    End If
                    ' The original is tested the same way, using its record from the same
                    ' connection read.
                    JumpedConnProp = oConns.Item(oConnLine.ObjectId)
                    If JumpedConnProp.StartConnectedToPortID = extPortID Or JumpedConnProp.EndConnectedToPortID = extPortID Then
                        If IsHangingConnection(JumpedConnProp) Then
                            oConnLine.Erase()
                        End If
                    End If
                End If
                ' Commits the changes and disposes the transaction
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Aborts the changes
                acTrans.Abort()
            End Try
        End Using
        Return newConnCrossIDCol
    End Function
    ''' <summary>
    ''' Returns True exactly when at least one end has neither a symbol nor a connection. The five
    ''' branches cover every such mix, and False means both ends are attached to something. Example:
    ''' start on a symbol, end free gives True; start on a connection, end on a symbol gives False.
    ''' </summary>
    Private Function IsHangingConnection(ByVal oConn As HyDrawCAD_Connections.Connection) As Boolean
        If oConn.isStartContsToSymbol And Not oConn.isEndContsToSymbol And Not oConn.isEndContsToConnection Then
            Return True
        ElseIf Not oConn.isStartContsToSymbol And oConn.isEndContsToSymbol And Not oConn.isStartContsToConnection Then
            Return True
        ElseIf Not oConn.isStartContsToSymbol And Not oConn.isEndContsToSymbol And Not oConn.isStartContsToConnection And Not oConn.isEndContsToConnection Then
            Return True
        ElseIf oConn.isStartContsToConnection And Not oConn.isEndContsToConnection And Not oConn.isEndContsToSymbol Then
            Return True
        ElseIf Not oConn.isStartContsToConnection And oConn.isEndContsToConnection And Not oConn.isStartContsToSymbol Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Copies the marker's JumpingReference values into shared fields, matching the order
    ''' AttachXDataToJumpingReference writes. Position 1 is the application name. Position 7, the
    ''' connection handle, is skipped because the caller supplies a new one. Positions missing from
    ''' a shorter buffer leave the field's earlier value in place.
    ''' </summary>
    Private Sub GetOldValues(ByVal jr As Entity)
        Dim acxDataBuffer As ResultBuffer
        Dim counter As Integer
        acxDataBuffer = jr.GetXDataForApplication("JumpingReference")
        counter = 0
        For Each IndividualValue As TypedValue In acxDataBuffer
            counter = counter + 1
            If counter = 2 Then
                ReferenceName = IndividualValue.Value.ToString()
            ElseIf counter = 3 Then
                DS = IndividualValue.Value.ToString()
            ElseIf counter = 4 Then
                SGP = IndividualValue.Value.ToString()
            ElseIf counter = 5 Then
                CT = IndividualValue.Value.ToString()
            ElseIf counter = 6 Then
                btrname = IndividualValue.Value.ToString()
            ElseIf counter = 8 Then
                Alignment = IndividualValue.Value.ToString()
            End If
        Next
        ' The buffer is disposed once its values have been copied into strings.
        acxDataBuffer.Dispose()
    End Sub
    ''' <summary>
    ''' Writes a fixed eight-entry buffer: application name, mark, sheet, grid path, circuit type,
    ''' block name, handle and alignment. GetOldValues reads by these positions, so the order must
    ''' stay the same in both methods.
    ''' </summary>
    Public Sub AttachXDataToJumpingReference(ByVal acTrans As Transaction, ByVal JRblkRef As Entity, ByVal ReferenceMark As String, ByVal CircuitType As String, ByVal DestinationSheet As String, ByVal GridPath As String, ByVal Alignment As String, ByVal NewConnHandle As String, ByVal btrnamejr As String)
        Dim sAppName As String = "JumpingReference"
        Try
            Dim rgAppTable As RegAppTable
            rgAppTable = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForRead)
            ' An application name must be registered in the database before extended data under
            ' that name can be set on an entity.
            If Not rgAppTable.Has(sAppName) Then
                Dim rgAppTableRcd As RegAppTableRecord
                rgAppTableRcd = New RegAppTableRecord
                rgAppTableRcd.Name = sAppName
                ' The table was opened for read, so it must be upgraded before a record can be
                ' added.
                rgAppTable.UpgradeOpen()
                rgAppTable.Add(rgAppTableRcd)
                ' The new record is registered with the transaction, so it is committed or aborted
                ' along with the other changes.
                acTrans.AddNewlyCreatedDBObject(rgAppTableRcd, True)
            End If
            Dim rb As ResultBuffer
            rb = New ResultBuffer
            rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, sAppName))
            rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, ReferenceMark))
            rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DestinationSheet))
            rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, GridPath))
            rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, CircuitType))
            rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, btrnamejr))
            rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, NewConnHandle))
            rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, Alignment))
            ' Assigning XData replaces the entity's JumpingReference data with this buffer.
            JRblkRef.UpgradeOpen()
            JRblkRef.XData = rb
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Searches the port symbol's block definition for a nested port block whose PORT_TYPE
    ''' attribute is INT, and returns its position in world coordinates.
    ''' </summary>
    Private Function GetPortConnectionPoint(ByVal blkRef As BlockReference) As Point2d
        Dim oPt As Point3d
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                Dim bt As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
                Dim enumerator As BlockTableRecordEnumerator = bt.GetEnumerator()
                Dim index As Integer = 0
                Dim blockName As String = ""
                While enumerator.MoveNext
                    Dim dbObj As DBObject = acTrans.GetObject(enumerator.Current, OpenMode.ForRead)
                    If TypeOf dbObj Is BlockReference Then
                        Dim br As BlockReference = DirectCast(dbObj, BlockReference)
                        If br.IsDynamicBlock Then
                            Dim btr As BlockTableRecord = CType(acTrans.GetObject(br.DynamicBlockTableRecord(), OpenMode.ForRead), BlockTableRecord)
                            blockName = btr.Name
                        Else
                            blockName = br.Name
                        End If
                        ' For a dynamic block, the name of its base definition is compared. The
                        ' comparison matches only if SymbolPortBlockName is in upper case.
                        If blockName.ToUpperInvariant = SymbolPortBlockName Then
                            Dim attRefs As New Collection
                            Dim atts As AttributeCollection = br.AttributeCollection
                            For Each attId As ObjectId In atts
                                Dim attRef As AttributeReference = CType(acTrans.GetObject(attId, OpenMode.ForRead), AttributeReference)
                                If attRef.Tag.ToUpperInvariant = "PORT_TYPE" Then
                                    If attRef.TextString.ToUpperInvariant = "INT" Then
                                        Dim Pt As Point3d = br.Position
                                        ' Nested positions are in definition coordinates. Example:
                                        ' an outer block at (100,50) with no rotation or scale and
                                        ' a port at (2,0) gives (102,50).
                                        oPt = Pt.TransformBy(blkRef.BlockTransform)
                                        ' Jumps out of both loops at the first INT port, so later
                                        ' ports are ignored.
                                        GoTo ForLoopExit
                                    End If
                                End If
                            Next
                        End If
                    End If
                End While
ForLoopExit:
                ' Commits the changes and disposes the transaction
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Aborts the changes
                acTrans.Abort()
            End Try
        End Using
        ' If no INT port is found, or an AutoCAD error occurs, the point keeps its default of
        ' (0,0).
        Return New Point2d(oPt.X, oPt.Y)
    End Function
    ''' <summary>
    ''' Returns the port nearer to oPt among the first two nested port blocks, or oPt itself when
    ''' the nearer candidate was never found.
    ''' </summary>
    Private Function GetPortPoint(ByVal blkRef As BlockReference, _
                                  ByVal oPt As Point2d) As Point2d
        Dim ext1, ext2 As Point3d
        Dim PortPtCls As Point2d
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                Dim Pt1 As Point3d = New Point3d(oPt.X, oPt.Y, 0)
                Dim bt As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
                Dim enumerator As BlockTableRecordEnumerator = bt.GetEnumerator()
                Dim index As Integer = 0, blockName As String = ""
                While enumerator.MoveNext
                    Dim dbObj As DBObject = acTrans.GetObject(enumerator.Current, OpenMode.ForRead)
                    If TypeOf dbObj Is BlockReference Then
                        Dim br As BlockReference = DirectCast(dbObj, BlockReference)
                        If br.IsDynamicBlock Then
                            Dim btr As BlockTableRecord = CType(acTrans.GetObject(br.DynamicBlockTableRecord(), OpenMode.ForRead), BlockTableRecord)
                            blockName = btr.Name
                        Else
                            blockName = br.Name
                        End If
                        If blockName.ToUpperInvariant = SymbolPortBlockName Then
                            Dim attRefs As New Collection
                            Dim atts As AttributeCollection = br.AttributeCollection
                            For Each attId As ObjectId In atts
                                Dim attRef As AttributeReference = CType(acTrans.GetObject(attId, OpenMode.ForRead), AttributeReference)
                                ' index counts attributes with the port-name tag in definition
                                ' order. Only the first two set ext1 and ext2, and any later
                                ' matches are ignored.
                                If attRef.Tag.ToUpperInvariant = SymbolPortNameTag Then
                                    index = index + 1
                                    If index = 1 Then
                                        Dim Pt As Point3d = br.Position
                                        ext1 = Pt.TransformBy(blkRef.BlockTransform)
                                    ElseIf index = 2 Then
                                        Dim Pt As Point3d = br.Position
                                        ext2 = Pt.TransformBy(blkRef.BlockTransform)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End While
                ' Example: ext1 (2,0), ext2 (12,0), oPt (10,0). The distances are 8 and 2, so ext2
                ' is returned as (12,0). On a tie, ext1 is chosen.
                If ext1.DistanceTo(Pt1) > ext2.DistanceTo(Pt1) Then
                    ' An unset position stays at the origin. A port lying exactly at the origin is
                    ' therefore treated as missing, and the input point is returned instead.
                    If ext2.IsEqualTo(Point3d.Origin) Then
                        PortPtCls = New Point2d(Pt1.X, Pt1.Y)
                    Else
                        PortPtCls = New Point2d(ext2.X, ext2.Y)
                    End If
                Else
                    If ext1.IsEqualTo(Point3d.Origin) Then
                        PortPtCls = New Point2d(Pt1.X, Pt1.Y)
                    Else
                        PortPtCls = New Point2d(ext1.X, ext1.Y)
                    End If
                End If

                ' Commits the changes and disposes the transaction
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Aborts the changes
                acTrans.Abort()
            End Try
        End Using
        ' If an AutoCAD error occurs before the choice is made, PortPtCls keeps its default of
        ' (0,0).
        Return PortPtCls
    End Function


#End Region
End Class
