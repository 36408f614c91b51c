' Works out which aligned pairs of ports on a placed symbol block are still free, and rebuilds the
' connection polylines around a symbol. IsSymbolPortConnected selects every lightweight polyline
' that carries VESTHyDraw extended data and asks GetCollinearSymPortObjIdCol for the port pairs
' that share an X or a Y coordinate. It then drops each pair whose port centre lies on a polyline
' end, or whose port carries TerminatorHandle data. The polyline ids and the remaining pairs come
' back through ByRef arguments of the same kinds that UpdateConnectionNearSymbol accepts. That
' method picks a connection to split and uses SelectAllConnectionsForALine to collect the
' connections whose extents touch it. It then splits the connection and moves the symbol onto the
' first split point, all inside one transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD2021_Utility
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class CCommand
    ''' <summary>
    ''' Helper to check which symbol port is already connected and returns the collinear port ids in free collinear ports collection
    ''' </summary>
    ''' <param name="SymbolID"></param>
    ''' <param name="idArray"></param>
    ''' <param name="FreeCollinearPorts"></param>
    Public Shared Sub IsSymbolPortConnected(ByVal SymbolID As ObjectId, ByRef idArray As ObjectId(), ByRef FreeCollinearPorts As ObjectIdCollection)

        Dim ActiveDoc As Document =
            Core.Application.DocumentManager.MdiActiveDocument
        ' The two filter entries are combined, so only lightweight polylines with extended data
        ' registered to VESTHyDraw pass.
        Dim AcSelFilter(1) As TypedValue

        AcSelFilter.SetValue(New TypedValue(DxfCode.Start, "LWPOLYLINE"), 0)
        AcSelFilter.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 1)

        Dim AcSelFilt As New SelectionFilter(AcSelFilter)
        Dim AcSelRes As PromptSelectionResult = ActiveDoc.Editor.
            SelectAll(AcSelFilt)

        Dim AcObjId As ObjectId
        Dim AcSS As SelectionSet = AcSelRes.Value
        Dim ObjIdCollection As New ObjectIdCollection
        Dim IsConnectedFl As Boolean = False
        Dim PortCollinearIds As ObjectId
        Dim CheckCollinearCol As New ObjectIdCollection

        ' SelectAll scans the whole drawing without prompting; when nothing matches the status is
        ' not OK, and both ByRef arguments are left as the caller passed them.
        If (AcSelRes.Status = PromptStatus.OK) Then

            AcSS = AcSelRes.Value

            If (Not (AcSS Is Nothing)) Then

                ' The caller receives the selected connection ids through idArray.
                idArray = AcSS.GetObjectIds

                If (idArray.Count > 0) Then

                    ' declare a transaction object variable

                    Dim AcTrans As Transaction = ActiveDoc.Database.
                    TransactionManager.StartTransaction()

                    Try
                        Dim oEnt As Entity = AcTrans.GetObject(SymbolID, OpenMode.ForRead)

                        If TypeOf oEnt Is BlockReference Then
                            Dim oBlk As BlockReference = CType(oEnt, BlockReference)

                            ' FreeCollinearPorts is set to the same collection object that the
                            ' loop reads, which is why removals are deferred until after the loop.
                            Dim FreeCollinearCol As ObjectIdCollection = GetCollinearSymPortObjIdCol(AcTrans, oBlk)
                            FreeCollinearPorts = FreeCollinearCol
                            ' The helper adds ids two at a time, so each even index and the next
                            ' one form an aligned port pair.
                            For PortCount = 0 To FreeCollinearCol.Count - 2 Step 2
                                Dim portInnerBlkRef As BlockReference = AcTrans.GetObject(FreeCollinearCol(PortCount), OpenMode.ForRead)
                                ' A port's centre is the midpoint of its best-fit extents, taken
                                ' into drawing coordinates through the symbol's transform; extents
                                ' from (10,5) to (11,6) give a centre of (10.5,5.5).
                                Dim maxPt = portInnerBlkRef.GeometryExtentsBestFit().MaxPoint.TransformBy((oBlk.BlockTransform))
                                Dim minPt = portInnerBlkRef.GeometryExtentsBestFit().MinPoint.TransformBy((oBlk.BlockTransform))
                                Dim portXPos As Double = (maxPt.X + minPt.X) / 2
                                Dim portYPos As Double = (maxPt.Y + minPt.Y) / 2

                                Dim portInnerBlkRef1 As BlockReference = AcTrans.GetObject(FreeCollinearCol(PortCount + 1), OpenMode.ForRead)
                                Dim maxPt1 = portInnerBlkRef1.GeometryExtentsBestFit().MaxPoint.TransformBy((oBlk.BlockTransform))
                                Dim minPt1 = portInnerBlkRef1.GeometryExtentsBestFit().MinPoint.TransformBy((oBlk.BlockTransform))
                                Dim portXPos1 As Double = (maxPt1.X + minPt1.X) / 2
                                Dim portYPos1 As Double = (maxPt1.Y + minPt1.Y) / 2


                                ' The first polyline found touching either port marks the whole
                                ' pair as connected and ends the search for that pair.
                                For Each AcObjId In idArray

                                    Dim AcPolyline As Polyline = AcTrans.GetObject(AcObjId,
                                                                                           OpenMode.ForRead)

                                    IsConnectedFl = False

                                    ' A polyline counts as vertical when its end X values differ
                                    ' by at most 0.1; And binds tighter than Or, so each test
                                    ' reads as (centre on start point) Or (centre Y on end Y with
                                    ' centre X on start X), all within 0.01.
                                    If (Math.Abs(AcPolyline.StartPoint.X - AcPolyline.EndPoint.X) <= 0.1) Then

                                        If (Math.Abs(portYPos - AcPolyline.StartPoint.Y) <= 0.01 And Math.Abs(portXPos - AcPolyline.StartPoint.X) <= 0.01 Or
                                            (Math.Abs(portYPos - AcPolyline.EndPoint.Y) <= 0.01 And Math.Abs(portXPos - AcPolyline.StartPoint.X) <= 0.01)) Then
                                            IsConnectedFl = True
                                        End If

                                        If (Math.Abs(portYPos1 - AcPolyline.StartPoint.Y) <= 0.01 And Math.Abs(portXPos1 - AcPolyline.StartPoint.X) <= 0.01 Or
                                            (Math.Abs(portYPos1 - AcPolyline.EndPoint.Y) <= 0.01 And Math.Abs(portXPos1 - AcPolyline.StartPoint.X) <= 0.01)) Then

                                            IsConnectedFl = True
                                        End If
                                    Else

                                        ' For other polylines the X is matched against the start
                                        ' or end X, while the Y is always compared with the start
                                        ' Y.
                                        If (Math.Abs(portXPos - AcPolyline.StartPoint.X) <= 0.01 And Math.Abs(portYPos - AcPolyline.StartPoint.Y) <= 0.01 Or
                                            (Math.Abs(portXPos - AcPolyline.EndPoint.X) <= 0.01 And Math.Abs(portYPos - AcPolyline.StartPoint.Y) <= 0.01)) Then
                                            IsConnectedFl = True
                                        End If

                                        If (Math.Abs(portXPos1 - AcPolyline.StartPoint.X) <= 0.01 And Math.Abs(portYPos1 - AcPolyline.StartPoint.Y) <= 0.01 Or
                                       (Math.Abs(portXPos1 - AcPolyline.EndPoint.X) <= 0.01 And Math.Abs(portYPos1 - AcPolyline.StartPoint.Y) <= 0.01)) Then
                                            IsConnectedFl = True
                                        End If

                                    End If

                                    ' A TerminatorHandle entry on either port marks the pair
                                    ' connected whatever the geometry; because this check sits
                                    ' inside the polyline loop, it takes effect on the first
                                    ' polyline examined.
                                    Dim PortTerminatorH As ResultBuffer = portInnerBlkRef.GetXDataForApplication("TerminatorHandle")

                                    Dim PortTerminatorH1 As ResultBuffer = portInnerBlkRef1.GetXDataForApplication("TerminatorHandle")

                                    If (Not PortTerminatorH Is Nothing) Then
                                        IsConnectedFl = True
                                    End If

                                    If (Not PortTerminatorH1 Is Nothing) Then
                                        IsConnectedFl = True
                                    End If

                                    ' Connected pairs are recorded in CheckCollinearCol rather
                                    ' than removed here, since the outer loop still indexes the
                                    ' shared collection.
                                    If (IsConnectedFl = True) Then
                                        CheckCollinearCol.Add(FreeCollinearCol(PortCount))
                                        CheckCollinearCol.Add(FreeCollinearCol(PortCount + 1))
                                        Exit For
                                    End If
                                Next
                            Next
                            For Each element As ObjectId In CheckCollinearCol
                                FreeCollinearPorts.Remove(element)
                            Next

                        End If
                        AcTrans.Commit()

                    Catch es As Autodesk.AutoCAD.Runtime.Exception
                        AcTrans.Abort()
                    Finally
                        AcTrans.Dispose()
                    End Try

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Helper function to get the Collinear port objectid collection
    ''' </summary>
    ''' <param name="acTrans"></param>
    ''' <param name="blkRef"></param>
    ''' <returns></returns>
    Private Shared Function GetCollinearSymPortObjIdCol(ByVal acTrans As Transaction, ByVal blkRef As BlockReference) As ObjectIdCollection
        Dim FreeCollinearColl As New ObjectIdCollection
        Dim portIdCollection As New ObjectIdCollection
        ' The symbol's definition is enumerated, so the nested ports are read in block-local
        ' coordinates and must be transformed by blkRef afterwards.
        Dim btr As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        Dim btrEnum As BlockTableRecordEnumerator = btr.GetEnumerator()
        Dim blkName As String = ""
        While btrEnum.MoveNext()
            Dim oEnt As DBObject = acTrans.GetObject(btrEnum.Current, OpenMode.ForRead)
            If (TypeOf oEnt Is BlockReference) Then
                Dim oBlk As BlockReference = CType(oEnt, BlockReference)
                ' A dynamic block reference takes its name from its base dynamic definition,
                ' because its own record may be an anonymous copy.
                If oBlk.IsDynamicBlock Then
                    Dim DynamicTableId As BlockTableRecord = acTrans.GetObject(oBlk.DynamicBlockTableRecord, OpenMode.ForRead)
                    blkName = DynamicTableId.Name
                Else
                    blkName = oBlk.Name
                End If

                ' Only the drawing-side name is uppercased, so SymbolPortBlockName must hold an
                ' uppercase name to match.
                If blkName.ToUpperInvariant() = SymbolPortBlockName Then
                    portIdCollection.Add(oBlk.ObjectId)
                End If

            End If
        End While
        ' Each unordered pair is visited once, with the second index always above the first; with
        ' fewer than two ports the result is empty.
        For PortCount = 0 To portIdCollection.Count - 2 Step 1
            Dim portInnerBlkRef As BlockReference = acTrans.GetObject(portIdCollection(PortCount), OpenMode.ForRead)
            Dim portInnerBlkRefPostion = portInnerBlkRef.Position
            Dim portPos As Point3d = portInnerBlkRefPostion.TransformBy((blkRef.BlockTransform))
            For PortCountNext = PortCount + 1 To portIdCollection.Count - 1 Step 1
                Dim portInnerBlkRef1 As BlockReference = acTrans.GetObject(portIdCollection(PortCountNext), OpenMode.ForRead)
                Dim portin1BlkRefPos = portInnerBlkRef1.Position

                Dim portPos1 As Point3d = portin1BlkRefPos.TransformBy((blkRef.BlockTransform))

                ' The comparison uses insertion points in drawing coordinates, not extents
                ' centres; a pair is added once for an X match and again for a Y match, so ports
                ' within 0.1 on both axes appear twice.
                If (Math.Abs(portPos.X - portPos1.X) <= 0.1) Then
                    FreeCollinearColl.Add(portIdCollection(PortCount))
                    FreeCollinearColl.Add(portIdCollection(PortCountNext))

                End If
                ' With ports at (0,0), (0,5) and (5,0), the result is [p0,p1,p0,p2]; p1 and p2
                ' differ on both axes and are never paired.
                If (Math.Abs(portPos.Y - portPos1.Y) <= 0.1) Then
                    FreeCollinearColl.Add(portIdCollection(PortCount))
                    FreeCollinearColl.Add(portIdCollection(PortCountNext))


                End If
            Next
        Next
        ' The result is a flat list read two ids at a time, in the same layout that
        ' IsSymbolPortConnected expects.
        Return FreeCollinearColl
    End Function

    ''' <summary>
    ''' Helper to check if a symbol port part is vertical based on its orinentation
    ''' </summary>
    ''' <param name="acTrans"></param>
    ''' <param name="blkRef"></param>
    ''' <param name="PortRef"></param>
    ''' <param name="Tolerance"></param>
    ''' <returns></returns>
    Private Shared Function IsSymbolVertical(ByVal acTrans As Transaction, ByVal blkRef As BlockReference,
                                            ByVal PortRef As BlockReference, ByVal Tolerance As Double) As Boolean

        Dim btr As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        Dim blkIdCollection As New ObjectIdCollection
        Dim btrEnum As BlockTableRecordEnumerator = btr.GetEnumerator()
        ' The port extents are not transformed, so the test outline lies in the same block-local
        ' space as the definition's own entities.
        Dim portHighPt As Point3d = PortRef.GeometryExtentsBestFit().MaxPoint
        Dim portlowPt As Point3d = PortRef.GeometryExtentsBestFit().MinPoint
        Dim sideRectangleToIntersect As New Polyline()
        ' Each side is pushed out by Tolerance/4; with Tolerance 0.4 and extents from (1,1) to
        ' (2,3), the outline runs from (0.9,0.9) to (2.1,3.1); the fifth vertex repeats the first
        ' to close it without setting Closed.
        sideRectangleToIntersect.AddVertexAt(0, New Point2d(portlowPt.X - (Tolerance / 4), portlowPt.Y - (Tolerance / 4)), 0, 0, 0)
        sideRectangleToIntersect.AddVertexAt(1, New Point2d(portHighPt.X + (Tolerance / 4), portlowPt.Y - (Tolerance / 4)), 0, 0, 0)
        sideRectangleToIntersect.AddVertexAt(2, New Point2d(portHighPt.X + (Tolerance / 4), portHighPt.Y + (Tolerance / 4)), 0, 0, 0)
        sideRectangleToIntersect.AddVertexAt(3, New Point2d(portlowPt.X - (Tolerance / 4), portHighPt.Y + (Tolerance / 4)), 0, 0, 0)
        sideRectangleToIntersect.AddVertexAt(4, New Point2d(portlowPt.X - (Tolerance / 4), portlowPt.Y - (Tolerance / 4)), 0, 0, 0)
        ' The first line, arc or polyline that crosses the outline exactly once decides the
        ' result; entities crossing it twice or not at all are skipped, and if none qualify the
        ' function returns the Boolean default False.
        While btrEnum.MoveNext()
            Dim oEnt As DBObject = acTrans.GetObject(btrEnum.Current, OpenMode.ForRead)
            If (TypeOf oEnt Is Line) Then
                Dim sym_line As Line = CType(oEnt, Line)
                Dim longpoints As New Point3dCollection
                sym_line.IntersectWith(sideRectangleToIntersect, Intersect.OnBothOperands, longpoints, IntPtr.Zero, New IntPtr)
                If longpoints.Count = 1 Then
                    ' The endpoints are transformed before the comparison, so a rotated symbol is
                    ' judged by its placed orientation; a gap of 0.07 or less in X means vertical.
                    Dim start = sym_line.StartPoint.TransformBy(blkRef.BlockTransform)
                    Dim [end] = sym_line.EndPoint.TransformBy(blkRef.BlockTransform)
                    If Math.Abs(start.X - [end].X) <= 0.07 Then
                        IsSymbolVertical = True
                        Exit While
                    Else
                        IsSymbolVertical = False
                        Exit While
                    End If
                End If
            ElseIf (TypeOf oEnt Is Arc) Then
                Dim sym_arc As Arc = CType(oEnt, Arc)
                Dim longpoints_arc As New Point3dCollection
                sym_arc.IntersectWith(sideRectangleToIntersect, Intersect.OnBothOperands, longpoints_arc, IntPtr.Zero, New IntPtr)
                If longpoints_arc.Count = 1 Then
                    Dim start_arc = sym_arc.StartPoint.TransformBy(blkRef.BlockTransform)
                    Dim end_arc = sym_arc.EndPoint.TransformBy(blkRef.BlockTransform)
                    ' Arcs use the tighter limit of 0.05 between their end X values.
                    If Math.Abs(start_arc.X - end_arc.X) <= 0.05 Then
                        IsSymbolVertical = True
                        Exit While
                    Else
                        IsSymbolVertical = False
                        Exit While
                    End If
                End If
            ElseIf (TypeOf oEnt Is Polyline) Then

                Dim sym_polyline As Polyline = CType(oEnt, Polyline)
                Dim longpoints_polyline As New Point3dCollection
                sym_polyline.IntersectWith(sideRectangleToIntersect, Intersect.OnBothOperands, longpoints_polyline, IntPtr.Zero, New IntPtr)
                If longpoints_polyline.Count = 1 Then
                    Dim start_polyline = sym_polyline.StartPoint.TransformBy(blkRef.BlockTransform)
                    Dim end_polyline = sym_polyline.EndPoint.TransformBy(blkRef.BlockTransform)
                    If Math.Abs(start_polyline.X - end_polyline.X) <= 0.07 Then
                        IsSymbolVertical = True
                        Exit While
                    Else
                        IsSymbolVertical = False
                        Exit While
                    End If
                End If
            End If
        End While
    End Function
    Public Shared Sub UpdateConnectionNearSymbol(ByVal acDoc As Document, ByVal SymbolID As ObjectId, ByVal Connections As ObjectId(), FreeCollinearPorts As ObjectIdCollection)

        ' These defaults, in millimetres, are replaced only when the drawing unit is inches.
        Dim NearestDistance As Double = 2.54

        Dim divDistance As Double
        Dim divConnection As ObjectId
        Dim SymPartInsPoint As Point3d
        Dim SplitPoint As Point3d
        Dim SplitPointList As New Point3dCollection
        ' The metric and inch values describe the same lengths (2.002/25.4 is about 0.0788, and
        ' 2.54/25.4 is 0.1), so the behaviour does not depend on the unit.
        divDistance = 2.002

        Dim DisplayTextHeight As Double = 0.0

        Dim drawingSettings As Settings = CUtility.ReadData(acDoc)
        If drawingSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
            divDistance = 0.0788
            NearestDistance = 0.1
        End If

        DisplayTextHeight = drawingSettings.DisplayTextSize

        ' The settings object is dropped once the text height and distances have been copied out.
        drawingSettings = Nothing
        ' A null id here means no connection qualifies, and the drawing is left unchanged;
        ' otherwise SplitPointList and SymPartInsPoint are expected to be filled for the steps
        ' below.
        divConnection = SelectHyDrawConnectionNearSymbol(Connections, acDoc, SymbolID,
                                        divDistance, FreeCollinearPorts, SplitPointList,
                                        SymPartInsPoint)

        If (Not divConnection.IsNull) Then

            Dim AcTrans As Transaction = acDoc.TransactionManager.StartTransaction()
            Try
                Dim ObjIdColl As ObjectIdCollection = New ObjectIdCollection()
                ' Neighbours are gathered within NearestDistance before the split, so the split
                ' routine receives the connections that touch the original line.
                SelectAllConnectionsForALine(acDoc, divConnection, Connections, NearestDistance, ObjIdColl)
                SplitConnLineOnSymbolInsertion(acDoc, SplitPointList, divConnection, FreeCollinearPorts, DisplayTextHeight, ObjIdColl)

                ' The displacement runs from the symbol's insertion point to the first split
                ' point, so an insertion at (10,5) with a split at (12,5) moves the symbol by
                ' (2,0); at least one split point is required.
                Dim MoveVector As Matrix3d = Matrix3d.Displacement(SymPartInsPoint.GetVectorTo(SplitPointList(0)))

                MoveSelectedSymbolPart(SymbolID, MoveVector, AcTrans, True)

                AcTrans.Commit()
            Catch es As Autodesk.AutoCAD.Runtime.Exception
                AcTrans.Abort()
            Finally
                AcTrans.Dispose()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Collects the connections whose extents touch the extents of the selected connection within the join tolerance
    ''' </summary>
    ''' <param name="acDoc"></param>
    ''' <param name="oConnectionobj"></param>
    ''' <param name="ObjIdCollection"></param>
    Private Shared Sub SelectAllConnectionsForALine(ByVal acDoc As Document,
                                  ByVal oConnectionobj As ObjectId, idArray As ObjectId(), JoinTolerance As Double, ByRef ObjIdCollection As ObjectIdCollection)

        ' An open-close transaction lets this read entities while the caller's own transaction
        ' stays open.
        Dim AcTrans As OpenCloseTransaction = acDoc.
          Database.TransactionManager.StartOpenCloseTransaction()

        Try

            Dim v2 As Polyline = AcTrans.GetObject(oConnectionobj,
                                                  OpenMode.ForRead)
            Dim v2MaxPoint As Point3d
            Dim v2MinPoint As Point3d

            v2MaxPoint = v2.GeometricExtents.MaxPoint
            v2MinPoint = v2.GeometricExtents.MinPoint
            ' Despite their names, v2LL holds the minimum corner, v2UL.X the maximum X and v2UR.Y
            ' the maximum Y; only those coordinates are compared.
            Dim v2LL As New Point3d(v2MinPoint.X, v2MinPoint.Y, 0)
            Dim v2UL As New Point3d(v2MaxPoint.X, v2MinPoint.Y, 0)
            Dim v2UR As New Point3d(v2MinPoint.X, v2MaxPoint.Y, 0)


            For idcount = 0 To (idArray.Count - 1) Step 1
                ' Erased ids are skipped rather than opened.
                If Not idArray(idcount).IsErased Then
                    Dim v1 As Polyline = AcTrans.GetObject(idArray(idcount),
                               OpenMode.ForRead)

                    ' A failure while measuring one candidate is swallowed, so the remaining
                    ' candidates are still checked.
                    Try
                        Dim v1tmp As Polyline = AcTrans.GetObject(idArray(idcount),
                               OpenMode.ForRead)
                        Dim v1MaxPoint As Point3d
                        Dim v1MinPoint As Point3d

                        v1MaxPoint = v1tmp.GeometricExtents.MaxPoint
                        v1MinPoint = v1tmp.GeometricExtents.MinPoint
                        Dim v1LL As New Point3d(v1MinPoint.X, v1MinPoint.Y, 0)
                        Dim v1UL As New Point3d(v1MaxPoint.X, v1MinPoint.Y, 0)
                        Dim v1UR As New Point3d(v1MinPoint.X, v1MaxPoint.Y, 0)
                        ' This is a bounding-box overlap test padded by JoinTolerance on every
                        ' side: with the chosen box spanning X 0 to 10 at Y 0, a candidate
                        ' spanning X 12 to 20 at Y 0 passes with tolerance 2.54, because 12 is at
                        ' most 10+2.54.
                        If v2LL.X <= v1UL.X + JoinTolerance AndAlso v1LL.X <= v2UL.X + JoinTolerance AndAlso
                           v2LL.Y <= v1UR.Y + JoinTolerance AndAlso v1LL.Y <= v2UR.Y + JoinTolerance Then
                            ' The chosen connection also passes when it is in idArray, since its
                            ' box overlaps itself; results are appended, and the collection is
                            ' never cleared.
                            ObjIdCollection.Add(idArray(idcount))
                        End If
                        v1tmp.Dispose()

                    Catch ex As Exception

                    End Try


                End If

            Next


            AcTrans.Commit()

        Catch es As Autodesk.AutoCAD.Runtime.Exception
            AcTrans.Abort()
        Finally
            AcTrans.Dispose()
        End Try

    End Sub

End Class
