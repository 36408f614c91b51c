' Finds a connection polyline that passes straight through a newly placed symbol between two of
' its collinear free ports, and splits it so a gap is left where the symbol sits.
' SelectHyDrawConnectionNearSymbol scans the candidate polylines, returns the first that qualifies
' and appends two split points, the first one level with the first port of the matching pair.
' SplitConnLineOnSymbolInsertion reads the first two of those points, clones the polyline and
' trims the original and the clone to the two sides of the gap in one transaction. It then passes
' the clone to CopyDisplayPropertiesAndLabel, which moves the label and display text settings onto
' it and calls ChangeDrawOrderForMasking to bring that text to the front. Splitting relies on the
' point collection filled by the selection step, since it reads its items 0 and 1.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Publishing
Imports Autodesk.AutoCAD.Geometry
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports HyDrawCAD_Connections

Partial Public Class CCommand


#Region "Private Methods"

    ''' <summary>
    ''' Returns the polyline from idArray whose straight segment runs through a pair of the symbol's
    ''' free collinear ports, or ObjectId.Null. FreeCollinearPorts is read as consecutive pairs, and
    ''' for each pair the polylines and their segments are searched in order. On a hit, two points
    ''' are appended to SplitPoints, the first level with the pair's first port, and PortPosPoint
    ''' gets that port's position. A hit is discarded if the connection already ends on this symbol,
    ''' but SplitPoints keeps the appended points even then.
    ''' </summary>
    Private Shared Function SelectHyDrawConnectionNearSymbol(ByVal idArray() As ObjectId, ByVal acDoc As Document, ByVal SymbolID As ObjectId, ByVal NearerDist As Double, ByVal FreeCollinearPorts As ObjectIdCollection, ByRef SplitPoints As Point3dCollection, ByRef PortPosPoint As Point3d) As ObjectId
        ' Stays null until a segment matches; it is both the result and the flag that ends the
        ' outer loops.
        Dim CloseConObj As New ObjectId

        ' With no candidate ids, no transaction is opened and Null is returned.
        If idArray.Count > 0 Then
            ' Objects are only read here; the transaction is still committed on success and
            ' aborted if AutoCAD throws.
            Dim myTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                Dim bref As BlockReference = DirectCast(myTrans.GetObject(SymbolID, OpenMode.ForRead), BlockReference)
                ' Ports are taken two at a time (0 and 1, 2 and 3, ...); with fewer than two ports
                ' no pair is tested, and an odd last port is ignored.
                For iPick As Integer = 0 To FreeCollinearPorts.Count - 2 Step 2
                    Dim brefcon As BlockReference = DirectCast(myTrans.GetObject(FreeCollinearPorts(iPick), OpenMode.ForRead), BlockReference)
                    ' Port positions are stored relative to the symbol's block definition, so the
                    ' symbol's BlockTransform maps them into drawing coordinates.
                    Dim pt1 As Point3d = brefcon.Position.TransformBy(bref.BlockTransform)
                    Dim brefcon1 As BlockReference = DirectCast(myTrans.GetObject(FreeCollinearPorts.Item(iPick + 1), OpenMode.ForRead), BlockReference)
                    Dim pt2 As Point3d = brefcon1.Position.TransformBy(bref.BlockTransform)
                    Dim predifined As Boolean = False
                    ' Ports whose X values differ by at most 0.1 form a vertical pair; every other
                    ' pair goes through the horizontal branch.
                    If Math.Abs(pt1.X - pt2.X) <= 0.1 Then predifined = True
                    For b As Integer = 0 To idArray.Count - 1
                        Dim oPoly As Polyline = DirectCast(myTrans.GetObject(idArray(b), OpenMode.ForRead), Polyline)
                        ' Each c tests the segment from vertex c to c+1. A polyline with fewer
                        ' than two vertices has no segments, and the closing segment of a closed
                        ' polyline is not visited.
                        For c As Integer = 0 To oPoly.NumberOfVertices - 2
                            If predifined Then
                                ' Only vertical segments (X spread at most 0.1) that lie within
                                ' NearerDist of the ports in X are considered.
                                If Math.Abs(oPoly.GetPoint3dAt(c).X - oPoly.GetPoint3dAt(c + 1).X) <= 0.1 Then
                                    If Math.Abs(oPoly.GetPoint3dAt(c).X - pt1.X) <= NearerDist Then
                                        ' The four branches cover the port order and the segment
                                        ' direction, and each demands that the segment reach at
                                        ' least NearerDist beyond both ports. Example: ports
                                        ' (10,20) and (10,12), NearerDist 1, segment (10.2,30) to
                                        ' (10.2,0): 30 >= 21 and 12 >= 1, so it matches.
                                        If pt1.Y > pt2.Y Then
                                            If oPoly.GetPoint3dAt(c).Y > oPoly.GetPoint3dAt(c + 1).Y Then
                                                If oPoly.GetPoint3dAt(c).Y >= pt1.Y + NearerDist And pt2.Y >= oPoly.GetPoint3dAt(c + 1).Y + NearerDist Then
                                                    ' A vertical pair is accepted only if
                                                    ' IsSymbolVertical agrees; the horizontal branch
                                                    ' below requires the opposite result.
                                                    If IsSymbolVertical(myTrans, bref, brefcon, NearerDist) Then
                                                        CloseConObj = idArray(b)
                                                        ' The split points sit on the segment's X at the two
                                                        ' ports' Y values, so the example gives (10.2,20)
                                                        ' and then (10.2,12); Z is forced to 0.
                                                        SplitPoints.Add(New Point3d(oPoly.GetPoint3dAt(c).X, pt1.Y, 0))
                                                        SplitPoints.Add(New Point3d(oPoly.GetPoint3dAt(c).X, pt2.Y, 0))
                                                        PortPosPoint = pt1
                                                        ' This leaves the vertex loop; the check after it
                                                        ' then stops the polyline loop at this first
                                                        ' match.
                                                        Exit For
                                                    End If
                                                End If
                                            Else
                                                If oPoly.GetPoint3dAt(c + 1).Y >= pt1.Y + NearerDist And pt2.Y >= oPoly.GetPoint3dAt(c).Y + NearerDist Then
                                                    If IsSymbolVertical(myTrans, bref, brefcon, NearerDist) Then
                                                        CloseConObj = idArray(b)
                                                        SplitPoints.Add(New Point3d(oPoly.GetPoint3dAt(c).X, pt1.Y, 0))
                                                        SplitPoints.Add(New Point3d(oPoly.GetPoint3dAt(c).X, pt2.Y, 0))
                                                        PortPosPoint = pt1
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        Else
                                            If oPoly.GetPoint3dAt(c).Y > oPoly.GetPoint3dAt(c + 1).Y Then
                                                If oPoly.GetPoint3dAt(c).Y >= pt2.Y + NearerDist And pt1.Y >= oPoly.GetPoint3dAt(c + 1).Y + NearerDist Then
                                                    If IsSymbolVertical(myTrans, bref, brefcon, NearerDist) Then
                                                        CloseConObj = idArray(b)
                                                        SplitPoints.Add(New Point3d(oPoly.GetPoint3dAt(c).X, pt1.Y, 0))
                                                        SplitPoints.Add(New Point3d(oPoly.GetPoint3dAt(c).X, pt2.Y, 0))
                                                        PortPosPoint = pt1
                                                        Exit For
                                                    End If
                                                End If
                                            Else
                                                If oPoly.GetPoint3dAt(c + 1).Y >= pt2.Y + NearerDist And pt1.Y >= oPoly.GetPoint3dAt(c).Y + NearerDist Then
                                                    If IsSymbolVertical(myTrans, bref, brefcon, NearerDist) Then
                                                        CloseConObj = idArray(b)
                                                        SplitPoints.Add(New Point3d(oPoly.GetPoint3dAt(c).X, pt1.Y, 0))
                                                        SplitPoints.Add(New Point3d(oPoly.GetPoint3dAt(c).X, pt2.Y, 0))
                                                        PortPosPoint = pt1
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                If Not predifined Then

                                    ' Mirrors the vertical case with X and Y swapped: the
                                    ' segment's Y spread is at most 0.1, it lies within NearerDist
                                    ' of the ports in Y, and it extends NearerDist past both ports
                                    ' in X.
                                    If Math.Abs(oPoly.GetPoint3dAt(c).Y - oPoly.GetPoint3dAt(c + 1).Y) <= 0.1 Then
                                        If Math.Abs(oPoly.GetPoint3dAt(c).Y - pt1.Y) <= NearerDist Then
                                            If pt1.X > pt2.X Then
                                                If oPoly.GetPoint3dAt(c).X > oPoly.GetPoint3dAt(c + 1).X Then
                                                    If oPoly.GetPoint3dAt(c).X >= pt1.X + NearerDist And pt2.X >= oPoly.GetPoint3dAt(c + 1).X + NearerDist Then
                                                        If Not IsSymbolVertical(myTrans, bref, brefcon, NearerDist) Then
                                                            CloseConObj = idArray(b)
                                                            ' Here the split points take the ports' X values and
                                                            ' the segment's Y.
                                                            SplitPoints.Add(New Point3d(pt1.X, oPoly.GetPoint3dAt(c).Y, 0))
                                                            SplitPoints.Add(New Point3d(pt2.X, oPoly.GetPoint3dAt(c).Y, 0))
                                                            PortPosPoint = pt1
                                                            Exit For
                                                        End If
                                                    End If
                                                Else
                                                    If oPoly.GetPoint3dAt(c + 1).X >= pt1.X + NearerDist And pt2.X >= oPoly.GetPoint3dAt(c).X + NearerDist Then
                                                        If Not IsSymbolVertical(myTrans, bref, brefcon, NearerDist) Then
                                                            CloseConObj = idArray(b)
                                                            SplitPoints.Add(New Point3d(pt1.X, oPoly.GetPoint3dAt(c).Y, 0))
                                                            SplitPoints.Add(New Point3d(pt2.X, oPoly.GetPoint3dAt(c).Y, 0))
                                                            PortPosPoint = pt1
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                If oPoly.GetPoint3dAt(c).X > oPoly.GetPoint3dAt(c + 1).X Then
                                                    If oPoly.GetPoint3dAt(c).X >= pt2.X + NearerDist And pt1.X >= oPoly.GetPoint3dAt(c + 1).X + NearerDist Then
                                                        If Not IsSymbolVertical(myTrans, bref, brefcon, NearerDist) Then
                                                            CloseConObj = idArray(b)
                                                            SplitPoints.Add(New Point3d(pt1.X, oPoly.GetPoint3dAt(c).Y, 0))
                                                            SplitPoints.Add(New Point3d(pt2.X, oPoly.GetPoint3dAt(c).Y, 0))
                                                            PortPosPoint = pt1
                                                            Exit For
                                                        End If
                                                    End If
                                                Else
                                                    If oPoly.GetPoint3dAt(c + 1).X >= pt2.X + NearerDist And pt1.X >= oPoly.GetPoint3dAt(c).X + NearerDist Then
                                                        If Not IsSymbolVertical(myTrans, bref, brefcon, NearerDist) Then
                                                            CloseConObj = idArray(b)
                                                            SplitPoints.Add(New Point3d(pt1.X, oPoly.GetPoint3dAt(c).Y, 0))
                                                            SplitPoints.Add(New Point3d(pt2.X, oPoly.GetPoint3dAt(c).Y, 0))
                                                            PortPosPoint = pt1
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                End If

                            End If

                        Next
                        ' Stops scanning further polylines once one has matched for this pair.
                        If Not CloseConObj.IsNull Then
                            Exit For
                        End If
                    Next
                    ' Stops trying further port pairs, so at most one connection is returned per
                    ' call.
                    If Not CloseConObj.IsNull Then
                        Exit For
                    End If

                Next

                myTrans.Commit()
            Catch Excep As Autodesk.AutoCAD.Runtime.Exception
                myTrans.Abort()
            Finally
                myTrans.Dispose()
            End Try

        End If

        ' A connection whose start or end is already attached to this symbol is not split again,
        ' and Null is returned for it.
        If Not CloseConObj.IsNull Then
            'code to check ending ports are  not connected to the symbol
            Dim conditem As Connection = HyDrawCAD_Connections.ConnectionsManager.GetConnection(acDoc, CloseConObj)
            If conditem.StartConnectedToSymbolID = SymbolID Or conditem.EndConnectedToSymbolID = SymbolID Then

            Else
                Return CloseConObj
            End If
        End If
        ' Reached when nothing matched, when idArray was empty or the transaction threw, or when
        ' the match was rejected above.
        Return ObjectId.Null
    End Function

    ''' <summary>
    ''' Splits oConnObj into two polylines around the gap given by the first two points of
    ''' oPointColl. The original is trimmed to one side and a deep clone to the other, and
    ''' DistFromStart decides which side each keeps. Both pieces keep the split segment, whose inner
    ''' end moves onto the gap edge next to that piece and is then repeated as an extra vertex. All
    ''' edits share one transaction, which is aborted on an AutoCAD exception.
    ''' </summary>
    Private Shared Sub SplitConnLineOnSymbolInsertion(ByVal acDoc As Document, ByVal oPointColl As Point3dCollection, ByVal oConnObj As ObjectId, ByVal FreeCollinearPorts As ObjectIdCollection, ByVal TextSize As Double, ByVal AllConnectedConnectionLines As ObjectIdCollection)
        Dim DistToHyPoint As Double, DistToOtherPoint As Double
        ' Starts as True and is passed to GetDistanceFromDispProps before the branch below tests
        ' it.
        Dim DistFromStart As Boolean = True
        Using actTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Dim objoldp As Polyline
            objoldp = DirectCast(actTrans.GetObject(oConnObj, OpenMode.ForRead), Polyline)

            Try

                ' The polyline was opened for read, so it must be upgraded before its vertices are
                ' edited.
                objoldp.UpgradeOpen()
                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                acBlkTbl = actTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForWrite)
                acBlkTblRec = actTrans.GetObject(acBlkTbl.Item(BlockTableRecord.ModelSpace),
                                                OpenMode.ForWrite)
                Dim myGroup As ObjectIdCollection = New ObjectIdCollection()
                myGroup.Add(objoldp.ObjectId)

                Dim mapping = New IdMapping()

                ' The clone goes into the current space; the IdMapping entry for the original id
                ' gives the clone's id.
                acDoc.Database.DeepCloneObjects(myGroup,
                                                acDoc.Database.CurrentSpaceId,
                                                mapping, False)

                Dim objnewp As Polyline = CType(actTrans.GetObject(mapping(objoldp.ObjectId).Value, OpenMode.ForWrite), Polyline)

                Dim pts1, pts2 As Point2d
                Dim OtherPoint As Point2d
                ' Only the first two split points are used, reduced to 2D.
                pts1 = New Point2d(oPointColl.Item(0).X, oPointColl.Item(0).Y)
                pts2 = New Point2d(oPointColl.Item(1).X, oPointColl.Item(1).Y)

                GetDistanceFromDispProps(acDoc, actTrans, DistFromStart, objoldp)
                Dim RemoveVertextIndex As Integer = 0
                ' The returned index is used as the first vertex of the segment holding the gap;
                ' each piece keeps vertices up to or from it.
                RemoveVertextIndex = GetConnectionVertextoRemove(objoldp, pts1)

                ' True: the original keeps the part before the gap and the clone the part after.
                ' Example: vertices (0,0),(0,100),(50,100), index 0 and points (0,60),(0,40) leave
                ' the original as (0,0),(0,40),(0,40) and the clone as
                ' (0,60),(0,60),(0,100),(50,100).
                If DistFromStart Then


                    ' Both branches of this test remove the same vertices, so the clone's result
                    ' does not depend on it.
                    If objnewp.StartPoint.DistanceTo(oPointColl.Item(0)) < objnewp.EndPoint.DistanceTo(oPointColl.Item(0)) Then
                        ' Deleting from the highest index down keeps lower indices pointing at the
                        ' same vertices; afterwards the clone's vertex 0 is the gap segment's
                        ' first vertex.
                        For ipath As Integer = RemoveVertextIndex - 1 To 0 Step -1
                            objnewp.RemoveVertexAt(ipath)
                        Next
                    Else
                        For ipath As Integer = RemoveVertextIndex - 1 To 0 Step -1
                            objnewp.RemoveVertexAt(ipath)
                        Next
                    End If

                    ' The original keeps vertices 0 through index+1, that is, up to the end of the
                    ' gap segment.
                    For ipath As Integer = objoldp.NumberOfVertices - 1 To RemoveVertextIndex + 2 Step -1
                        objoldp.RemoveVertexAt(ipath)
                    Next

                    Dim pEndingPoint As Point2d = objoldp.GetPoint2dAt(RemoveVertextIndex + 1)
                    ' A split point exactly at the origin skips its distance, leaving the variable
                    ' at its previous value (0 on first use).
                    If pts1.IsEqualTo(Point2d.Origin) = False Then DistToHyPoint = DistanceFromPoint(objnewp.GetPoint2dAt(0), pts1)
                    If pts2.IsEqualTo(Point2d.Origin) = False Then DistToOtherPoint = DistanceFromPoint(objnewp.GetPoint2dAt(0), pts2)
                    ' The clone runs from the gap segment's start onward, so its start moves to
                    ' the split point farther from that start, the far edge of the gap.
                    If DistToHyPoint > DistToOtherPoint Then
                        OtherPoint = New Point2d(oPointColl.Item(0).X, oPointColl.Item(0).Y)
                        objnewp.SetPointAt(0, OtherPoint)
                        ' Inserting the same point at 0 leaves the clone with two coincident
                        ' leading vertices.
                        objnewp.AddVertexAt(0, OtherPoint, 0, 0, 0)
                    Else
                        OtherPoint = New Point2d(oPointColl.Item(1).X, oPointColl.Item(1).Y)
                        objnewp.SetPointAt(0, OtherPoint)
                        objnewp.AddVertexAt(0, OtherPoint, 0, 0, 0)
                    End If

                    If pts1.IsEqualTo(Point2d.Origin) = False Then DistToHyPoint = DistanceFromPoint(pEndingPoint, pts1)
                    If pts2.IsEqualTo(Point2d.Origin) = False Then DistToOtherPoint = DistanceFromPoint(pEndingPoint, pts2)
                    ' The original's last vertex moves to the split point farther from the
                    ' segment's end, the near edge of the gap, again followed by a duplicate
                    ' vertex.
                    If DistToHyPoint > DistToOtherPoint Then
                        OtherPoint = New Point2d(oPointColl.Item(0).X, oPointColl.Item(0).Y)
                        objoldp.SetPointAt(RemoveVertextIndex + 1, OtherPoint)

                        objoldp.AddVertexAt(RemoveVertextIndex + 1, OtherPoint, 0, 0, 0)
                    Else
                        OtherPoint = New Point2d(oPointColl.Item(1).X, oPointColl.Item(1).Y)
                        objoldp.SetPointAt(RemoveVertextIndex + 1, OtherPoint)
                        objoldp.AddVertexAt(RemoveVertextIndex + 1, OtherPoint, 0, 0, 0)
                    End If


                Else
                    ' False: the roles swap and the original keeps the part after the gap. These
                    ' distances are taken from the clone's vertex 0 before the clone is trimmed,
                    ' which is the line's original first vertex.
                    DistToHyPoint = DistanceFromPoint(objnewp.GetPoint2dAt(0), pts1)
                    DistToOtherPoint = DistanceFromPoint(objnewp.GetPoint2dAt(0), pts2)
                    If DistToHyPoint > DistToOtherPoint Then
                        For ipath As Integer = RemoveVertextIndex - 1 To 0 Step -1
                            objoldp.RemoveVertexAt(ipath)
                        Next
                        ' After the removal the original's vertex 0 is the gap segment's start; it
                        ' moves to the split point farther from the line's first vertex.
                        objoldp.SetPointAt(0, pts1)
                        objoldp.AddVertexAt(0, pts1, 0, 0, 0)
                    Else
                        For ipath As Integer = RemoveVertextIndex - 1 To 0 Step -1
                            objoldp.RemoveVertexAt(ipath)
                        Next
                        objoldp.SetPointAt(0, pts2)
                        objoldp.AddVertexAt(0, pts2, 0, 0, 0)
                    End If

                    ' The clone keeps vertices 0 through index+1, and its last vertex then moves
                    ' to the split point farther from that vertex.
                    For ipath As Integer = objnewp.NumberOfVertices - 1 To RemoveVertextIndex + 2 Step -1
                        objnewp.RemoveVertexAt(ipath)
                    Next


                    Dim pEndingPoint As Point2d = objnewp.GetPoint2dAt(RemoveVertextIndex + 1)
                    DistToHyPoint = DistanceFromPoint(pEndingPoint, pts1)
                    DistToOtherPoint = DistanceFromPoint(pEndingPoint, pts2)
                    If DistToHyPoint > DistToOtherPoint Then
                        objnewp.SetPointAt(RemoveVertextIndex + 1, pts1)
                        objnewp.AddVertexAt(RemoveVertextIndex + 1, pts1, 0, 0, 0)
                    Else
                        objnewp.SetPointAt(RemoveVertextIndex + 1, pts2)
                        objnewp.AddVertexAt(RemoveVertextIndex + 1, pts2, 0, 0, 0)
                    End If
                End If

                ' The caller's collection gains the clone, so regeneration covers the new piece
                ' along with the other lines.
                AllConnectedConnectionLines.Add(objnewp.ObjectId)

                RegenerateConnectionLine(actTrans, AllConnectedConnectionLines)

                ' Label and display text settings move from the trimmed original to the clone.
                CopyDisplayPropertiesAndLabel(acDoc, actTrans, objoldp.ObjectId, objnewp)
                HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(objnewp.ObjectId)

                ' Nothing is saved unless every step above has succeeded.
                actTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Only AutoCAD runtime exceptions are caught here; aborting discards the clone and
                ' all vertex edits. Other exceptions propagate, and the Using block still disposes
                ' the transaction.
                actTrans.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' When the trimmed line has display text, gives acPLine the same ItemID label and display
    ''' settings and then updates the trimmed line's remaining text. A line without display text is
    ''' left unchanged. All objects are read and written in the caller's transaction.
    ''' </summary>
    Private Shared Sub CopyDisplayPropertiesAndLabel(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal TrimmedConID As ObjectId, ByVal acPLine As Polyline)
        Dim pHyCon As ConnectionProperties = New ConnectionProperties(acDoc)
        Dim TrimmedCon As Polyline = acTrans.GetObject(TrimmedConID, OpenMode.ForRead)
        ' An empty handle means no display text, and the method then does nothing.
        Dim handle As String = pHyCon.GetHandleOfDisplayText(TrimmedCon)
        If handle <> "" Then
            ' Any display text handles acPLine already holds are cleared before its own label is
            ' created.
            pHyCon.RemoveAllDisplayTextHandlesFromLine(acPLine)
            ' ItemID is read from the trimmed line's InternalProperties group and written to
            ' acPLine under Label.
            Dim itemIDValue As String = pHyCon.GetPropValue(acTrans, TrimmedCon, "ItemID", "InternalProperties")
            pHyCon.UpadateInternalPropertyValue(acPLine, New HyDrawSystem.PropertySpec("ItemID", "Label", itemIDValue))
            pHyCon.ShowLabelValue(acPLine.ObjectId, itemIDValue)
            Dim cusDisplay As MText
            handle = pHyCon.GetHandleOfDisplayText(acPLine)
            ' The MText is found through the handle now stored on acPLine and opened for write so
            ' its XData can be set below.
            cusDisplay = acTrans.GetObject(pHyCon.ConvertHandleToObjectID(handle), OpenMode.ForWrite)

            ChangeDrawOrderForMasking(acTrans, cusDisplay, pHyCon)
            ' Failures while copying the display properties or the visibility XData are ignored,
            ' so the label is still shown and the old text still updated.
            Try
                Dim rb = pHyCon.ReadDisplayPropertiesAsResultBuffer(TrimmedCon)
                pHyCon.SaveDisplayProperties(acPLine, rb)
                handle = pHyCon.GetHandleOfDisplayText(TrimmedCon)
                Dim cusOldDisplay As MText = acTrans.GetObject(pHyCon.ConvertHandleToObjectID(handle), OpenMode.ForRead)
                ' Only the XData registered under HyDrawConTextVisible is copied to the new text.
                cusDisplay.XData = cusOldDisplay.GetXDataForApplication("HyDrawConTextVisible")
            Catch
            End Try
            pHyCon.ShowHideDisplayText(acPLine, "", True)
            pHyCon.UpdateLocationOfOtherDisplayTextAfterTrim(TrimmedCon, acTrans)
        End If
    End Sub

    ''' <summary>
    ''' Moves oText, plus the matching text on the other side when one exists, to the top of the
    ''' draw order of the space that owns oText. AutoCAD exceptions are swallowed, so the draw order
    ''' may stay unchanged.
    ''' </summary>
    Private Shared Sub ChangeDrawOrderForMasking(ByVal tr As Transaction, ByVal oText As MText, ByVal oCon As ConnectionProperties)
        Try
            Dim acBlkTblRec As BlockTableRecord = TryCast(tr.GetObject(oText.BlockId, OpenMode.ForRead), BlockTableRecord)
            Dim acDrawOrderTab As Autodesk.AutoCAD.DatabaseServices.DrawOrderTable = TryCast(tr.GetObject(acBlkTblRec.DrawOrderTableId, OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.DrawOrderTable)
            Dim acIdArr As New ObjectIdCollection
            acIdArr.Add(oText.ObjectId)
            ' An empty handle, or one that resolves to a null or erased id, leaves only oText to
            ' move.
            Dim OtherSideTextHandle As String = oCon.GetOtherSideDisplayTextHandle(oText.ObjectId)
            If OtherSideTextHandle <> "" Then
                Dim OtherSideCusTextID As ObjectId = oCon.ConvertHandleToObjectID(OtherSideTextHandle)
                If OtherSideCusTextID.IsNull = False AndAlso OtherSideCusTextID.IsErased = False Then
                    acIdArr.Add(OtherSideCusTextID)
                End If
            End If
            acDrawOrderTab.MoveToTop(acIdArr)
            ' The table goes back to read access once its order has been changed.
            acDrawOrderTab.DowngradeOpen()
            acDrawOrderTab.Dispose()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

#End Region


End Class
