' Works out which way the lines at a port leave its insertion point, then moves the port's
' attribute label to a matching spot beside the port. PortPosExplodedSymbol labels each line by
' the direction it runs away from the port. When a single line passes the port without ending
' there, it asks one of the two CheckPortPosAtMiddle helpers how a neighbouring line runs. For
' exploded geometry the helper finds neighbours with a crossing-polygon selection; inside a block
' it uses a given line collection transformed by the block's BlockTransform. Both
' SelectPolygonCrossing overloads pad a region by a unit-dependent offset and return the editor's
' crossing-polygon selection, or an empty collection.
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD2021_Utility


Partial Public Class CCommand
#Region "Port Position"
    ''' <summary>
    ''' Picks at most one of four placement flags from the line layout around PortInsPoint, then
    ''' shifts Attrib by the vector that puts a chosen corner of its extents at a computed point. It
    ''' writes nothing except the attribute's AlignmentPoint.
    ''' </summary>
    Private Sub PortPosExplodedSymbol(ByVal LineObjCol As ObjectIdCollection, ByVal PortInsPoint As Point3d,
                                      ByVal Attrib As AttributeReference, ByVal acTrans As Transaction,
                                      ByVal IsOpenInEdit As Boolean, Optional ByVal AllLineCol As ObjectIdCollection = Nothing,
                                      Optional ByVal BlkRef As BlockReference = Nothing)
        ' These two are filled ByRef by the CheckPortPosAtMiddle helpers. When a helper finds no
        ' neighbour they stay False.
        Dim LineUpward As Boolean
        Dim LineLeft As Boolean
        Dim Dic As New Dictionary(Of ObjectId, String)
        Dim PosList As New List(Of String)
        ' The decision chain below sets at most one of these. If none is set, the label is not
        ' moved.
        Dim PortUpward As Boolean = False
        Dim PortDownward As Boolean = False
        Dim PortRight As Boolean = False
        Dim PortLeft As Boolean = False

        ' Every id must be a Line; CType throws InvalidCastException for any other entity type.
        For Each ObjIDLn As ObjectId In LineObjCol
            Dim acLine As Line = CType(acTrans.GetObject(ObjIDLn, OpenMode.ForRead), Line)

            ' A line counts as vertical when its X ends differ by less than 0.01. Every other line
            ' is handled as horizontal.
            If Math.Abs(acLine.StartPoint.X - acLine.EndPoint.X) < 0.01 Then
                ' The differences are signed, so this passes when either end lies below the port's
                ' Y or within 0.01 above it. A code is added only when an end is within 0.01 on
                ' either side.
                If acLine.StartPoint.Y - PortInsPoint.Y < 0.01 Or acLine.EndPoint.Y - PortInsPoint.Y < 0.01 Then
                    Dim Pos As String = String.Empty
                    ' The code records the direction the line runs away from the port. Example:
                    ' port Y 5, start (10,5), end (10,9) gives "V@U".
                    If Math.Abs(acLine.StartPoint.Y - PortInsPoint.Y) < 0.01 Then
                        If acLine.EndPoint.Y > acLine.StartPoint.Y Then
                            Pos = "V@U"
                        Else
                            Pos = "V@D"
                        End If
                        PosList.Add(Pos)
                    ElseIf Math.Abs(acLine.EndPoint.Y - PortInsPoint.Y) < 0.01 Then
                        If acLine.EndPoint.Y > acLine.StartPoint.Y Then
                            Pos = "V@D"
                        Else
                            Pos = "V@U"
                        End If
                        PosList.Add(Pos)
                    End If
                    Dic.Add(ObjIDLn, Pos)
                End If
            Else
                ' Same test on X for horizontal lines. Example: port X 10, start (10,5), end (6,5)
                ' gives "H@L".
                If acLine.StartPoint.X - PortInsPoint.X < 0.01 Or acLine.EndPoint.X - PortInsPoint.X < 0.01 Then
                    Dim Pos As String = String.Empty
                    If Math.Abs(acLine.StartPoint.X - PortInsPoint.X) < 0.01 Then
                        If acLine.EndPoint.X > acLine.StartPoint.X Then
                            Pos = "H@R"
                        Else
                            Pos = "H@L"
                        End If
                        PosList.Add(Pos)
                    ElseIf Math.Abs(acLine.EndPoint.X - PortInsPoint.X) < 0.01 Then
                        If acLine.EndPoint.X > acLine.StartPoint.X Then
                            Pos = "H@L"
                        Else
                            Pos = "H@R"
                        End If
                        PosList.Add(Pos)
                    End If
                    Dic.Add(ObjIDLn, Pos)
                End If
            End If
        Next
        ' Two lines with no end at the port put the label in the PortLeft position.
        If LineObjCol.Count = 2 And PosList.Count = 0 Then
            PortLeft = True
        ElseIf LineObjCol.Count = 1 And PosList.Count = 0 Then
            Dim LnID As ObjectId = LineObjCol(0)
            ' Passing AllLineCol selects the block-reference helper, which also needs BlkRef for
            ' its BlockTransform.
            If AllLineCol IsNot Nothing Then
                ' True means a vertical neighbour decided the result. False leaves LineLeft from a
                ' horizontal neighbour, or False when none was found, which gives PortRight.
                If CheckPortPosAtMiddleBlkRef(acTrans, LnID, AllLineCol, BlkRef, LineUpward, LineLeft) Then
                    If LineUpward Then
                        PortLeft = True
                    Else
                        PortDownward = True
                    End If
                ElseIf LineLeft Then
                    PortLeft = True
                Else
                    PortRight = True
                End If
            Else
                If CheckPortPosAtMiddleExploded(acTrans, LnID, LineUpward, LineLeft) Then
                    If LineUpward Then
                        PortLeft = True
                    Else
                        PortDownward = True
                    End If
                ElseIf LineLeft Then
                    PortLeft = True
                Else
                    PortRight = True
                End If
            End If
        ElseIf PosList.Contains("V@U") And PosList.Contains("H@L") Then   '右上
            PortLeft = True
        ElseIf PosList.Contains("V@U") And PosList.Contains("H@R") Then   '左上
            PortRight = True
        ElseIf PosList.Contains("V@D") And PosList.Contains("H@L") Then   '右下
            PortDownward = True
        ElseIf PosList.Contains("V@D") And PosList.Contains("H@R") Then  '左下
            PortUpward = True
        ElseIf PosList.Count = 1 And PosList.Contains("V@U") Then  '上
            PortLeft = True
        ElseIf PosList.Count = 1 And PosList.Contains("V@D") Then  '下
            PortDownward = True
        ElseIf PosList.Count = 1 And PosList.Contains("H@R") Then   '右
            PortRight = True
        ElseIf PosList.Count = 1 And PosList.Contains("H@L") Then  '左
            PortLeft = True
        End If

        ' Without an attribute the classification has no effect.
        If Not Attrib Is Nothing Then
            ' Only AutoCAD runtime exceptions are caught; the label keeps whatever change was made
            ' before the failure. Other exception types propagate to the caller.
            Try
                ' Alignment is adjusted before GeometricExtents is read, so the extents match the
                ' attribute's current alignment.
                Attrib.AdjustAlignment(acDoc.Database)
                Dim AttribExtent As Extents3d = Attrib.GeometricExtents
                ' Gap between port and label: 0.75 by default, 0.0295 when the drawing setting is
                ' metric.
                Dim Offset As Double = 0.75
                Dim SetData As Settings = CUtility.ReadData(acDoc)
                If SetData.DrawingUnit = Settings.EnumUnitType.kMetric Then
                    Offset = 0.0295
                End If
                ' For a block reference not open in edit, the port point is mapped into the
                ' block's own coordinates with the inverse BlockTransform. The gap is reset to
                ' 0.75 whatever the unit.
                If Not BlkRef Is Nothing And IsOpenInEdit = False Then   '沒有Open in Edit
                    Dim mtx As Matrix3d = BlkRef.BlockTransform
                    PortInsPoint = PortInsPoint.TransformBy(mtx.Inverse)
                    Offset = 0.75
                End If
                Dim PortLabel As String = Attrib.TextString
                ' nCount is the label's character count. Dividing the extents width by it gives an
                ' average character width: width 3.0 for "P12" gives 1.0.
                Dim nCount As Integer = PortLabel.Count
                Dim MovePoint As New Point3d(PortInsPoint.X + Offset, PortInsPoint.Y + Offset, 0)
                ' Example: port (10,5), gap 0.75, extents 3 wide and 1 high give MovePoint (13.75,
                ' 6.75).
                If PortRight Then
                    '第一象限，右上，標籤在InserPoint的右上
                    MovePoint = New Point3d(PortInsPoint.X + Offset + (AttribExtent.MaxPoint.X - AttribExtent.MinPoint.X),
                                            PortInsPoint.Y + Offset + (AttribExtent.MaxPoint.Y - AttribExtent.MinPoint.Y), 0)
                    ' Only AlignmentPoint moves, by the vector from the extents' max corner to
                    ' MovePoint. The label then spans from port+gap to port+gap+size, up and to
                    ' the right.
                    Attrib.AlignmentPoint = Attrib.AlignmentPoint.TransformBy(
                                            Matrix3d.Displacement(AttribExtent.MaxPoint.GetVectorTo(MovePoint)))
                ElseIf PortUpward Then
                    '第二象限，左上
                    MovePoint = New Point3d(PortInsPoint.X - Offset + (AttribExtent.MaxPoint.X - AttribExtent.MinPoint.X) / nCount,
                                            PortInsPoint.Y - Offset - (AttribExtent.MaxPoint.Y - AttribExtent.MinPoint.Y), 0)
                    ' The min corner goes to (x-gap+width/nCount, y-gap-height). The label sits
                    ' below the port, starting about one character right of x-gap.
                    Attrib.AlignmentPoint = Attrib.AlignmentPoint.TransformBy(
                                            Matrix3d.Displacement(AttribExtent.MinPoint.GetVectorTo(MovePoint)))
                ElseIf PortDownward Then
                    '第三象限，左下
                    MovePoint = New Point3d(PortInsPoint.X - Offset - (AttribExtent.MaxPoint.X - AttribExtent.MinPoint.X),
                                            PortInsPoint.Y - Offset - (AttribExtent.MaxPoint.Y - AttribExtent.MinPoint.Y), 0)
                    ' The min corner goes to (x-gap-width, y-gap-height), so the label's top-right
                    ' corner lands at (x-gap, y-gap), below-left of the port.
                    Attrib.AlignmentPoint = Attrib.AlignmentPoint.TransformBy(
                                            Matrix3d.Displacement(AttribExtent.MinPoint.GetVectorTo(MovePoint)))
                ElseIf PortLeft Then
                    '第四象限，右下
                    MovePoint = New Point3d(PortInsPoint.X + Offset - (AttribExtent.MaxPoint.X - AttribExtent.MinPoint.X) / nCount,
                                            PortInsPoint.Y + Offset + (AttribExtent.MaxPoint.Y - AttribExtent.MinPoint.Y), 0)
                    ' The max corner goes to (x+gap-width/nCount, y+gap+height). The label sits
                    ' above the port and ends about one character left of x+gap.
                    Attrib.AlignmentPoint = Attrib.AlignmentPoint.TransformBy(
                                            Matrix3d.Displacement(AttribExtent.MaxPoint.GetVectorTo(MovePoint)))
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End If
    End Sub
    '檢查Port是否在爆炸後的線中間
    Private Function CheckPortPosAtMiddleExploded(ByVal acTrans As Transaction, ByVal ObjIDLn As ObjectId, ByRef LineUpward As Boolean, ByRef LineLeft As Boolean) As Boolean
        ' Finds neighbours by a window selection at one end of the line. It returns True when the
        ' deciding neighbour is vertical, reporting its direction in LineUpward; when it is
        ' horizontal, it reports the direction in LineLeft.
        Dim IsMiddle As Boolean = False
        Dim acLine1 As Line = CType(acTrans.GetObject(ObjIDLn, OpenMode.ForRead), Line)
        Dim objidCol As New ObjectIdCollection
        Dim OpenEnd As Boolean = True
        ' The start point is searched first. The end point is searched only when nothing crosses
        ' the window at the start.
        objidCol = SelectPolygonCrossing(acLine1.StartPoint)
        If objidCol.Count = 0 Then
            objidCol = SelectPolygonCrossing(acLine1.EndPoint)
            OpenEnd = False
        End If
        ' The line itself always crosses its own window, so it is removed before neighbours are
        ' examined.
        If objidCol.Contains(ObjIDLn) Then
            objidCol.Remove(ObjIDLn)
        End If
        If Not objidCol.Count = 0 Then
            ' There is no Exit For, so each Line overwrites IsMiddle and the flags, and the last
            ' Line in selection order decides. Entities that are not lines are skipped.
            For Each i As ObjectId In objidCol
                Dim acEntity As Entity = CType(acTrans.GetObject(i, OpenMode.ForRead), Entity)
                If TypeOf acEntity Is Line Then
                    Dim acLine2 As Line = CType(acEntity, Line)
                    If Math.Abs(acLine2.StartPoint.X - acLine2.EndPoint.X) < 0.01 Then
                        IsMiddle = True
                        ' Neighbour ends are compared with acLine1.StartPoint even when the window
                        ' was built at EndPoint. Example: a neighbour starting at that Y and
                        ' rising gives LineUpward True.
                        If Math.Abs(acLine2.StartPoint.Y - acLine1.StartPoint.Y) < 0.01 Then
                            If acLine2.EndPoint.Y > acLine2.StartPoint.Y Then
                                LineUpward = True
                            Else
                                LineUpward = False
                            End If
                        Else
                            If acLine2.EndPoint.Y > acLine2.StartPoint.Y Then
                                LineUpward = False
                            Else
                                LineUpward = True
                            End If
                        End If
                    Else
                        IsMiddle = False
                        ' A horizontal neighbour that starts at acLine1's start X and runs right
                        ' gives LineLeft False. One that ends there and runs right gives True.
                        If Math.Abs(acLine2.StartPoint.X - acLine1.StartPoint.X) < 0.01 Then
                            If acLine2.EndPoint.X > acLine2.StartPoint.X Then
                                LineLeft = False
                            Else
                                LineLeft = True
                            End If
                        Else
                            If acLine2.EndPoint.X > acLine2.StartPoint.X Then
                                LineLeft = True
                            Else
                                LineLeft = False
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' With no neighbouring Line the ByRef flags keep the caller's values and the result is
        ' False.
        Return IsMiddle
    End Function
    '檢查Port是否在爆炸前的線中間
    Private Function CheckPortPosAtMiddleBlkRef(ByVal acTrans As Transaction, ByVal ObjLn As ObjectId, ByVal objidCol As ObjectIdCollection, ByVal BlkRef As BlockReference,
                                    ByRef LineUpward As Boolean, ByRef LineLeft As Boolean) As Boolean
        ' Tests each other line in the block's collection for an intersection with the port line.
        ' The first touching line whose end matches acLine1's start decides the result and the
        ' flags, and the loop exits there.
        Dim IsMiddle As Boolean = False
        Dim acLine1 As Line = CType(acTrans.GetObject(ObjLn, OpenMode.ForRead), Line)
        Dim gsMark1 As IntPtr = IntPtr.Zero
        Dim gsMark2 As IntPtr = IntPtr.Zero

        ' objidCol is the caller's AllLineCol object, so this removal also changes the caller's
        ' collection.
        If objidCol.Contains(ObjLn) Then
            objidCol.Remove(ObjLn)
        End If
        If Not objidCol.Count = 0 Then
            For Each i As ObjectId In objidCol
                ' Opened ForWrite because TransformBy changes the entity. Each forward transform
                ' is paired with an inverse one before the loop exits or moves on.
                Dim acEntity As Entity = CType(acTrans.GetObject(i, OpenMode.ForWrite), Entity)
                If TypeOf acEntity Is Line Then
                    Dim acLine2 As Line = CType(acEntity, Line)
                    ' The neighbour is moved by the block transform before being intersected with
                    ' acLine1.
                    acLine2.TransformBy(BlkRef.BlockTransform)
                    Dim points As New Point3dCollection
                    ' OnBothOperands reports only points lying on both segments, so lines that
                    ' would meet only when extended are ignored.
                    acLine2.IntersectWith(acLine1, Intersect.OnBothOperands, points, gsMark1, gsMark2)
                    If points.Count > 0 Then
                        If Math.Abs(acLine2.StartPoint.X - acLine2.EndPoint.X) < 0.01 Then
                            IsMiddle = True
                            ' A vertical neighbour whose start and end Y both miss acLine1's start
                            ' Y keeps IsMiddle True but sets no flag. It falls through to the
                            ' restore below and the loop continues.
                            If Math.Abs(acLine2.StartPoint.Y - acLine1.StartPoint.Y) < 0.01 Then
                                If acLine2.EndPoint.Y > acLine2.StartPoint.Y Then
                                    LineUpward = True
                                    ' The restore must happen before Exit For, because the shared
                                    ' restore after the If is skipped on exit.
                                    acLine2.TransformBy(BlkRef.BlockTransform.Inverse)
                                    Exit For
                                Else
                                    LineUpward = False
                                    acLine2.TransformBy(BlkRef.BlockTransform.Inverse)
                                    Exit For
                                End If
                            ElseIf Math.Abs(acLine2.EndPoint.Y - acLine1.StartPoint.Y) < 0.01 Then
                                If acLine2.EndPoint.Y > acLine2.StartPoint.Y Then
                                    LineUpward = False
                                    acLine2.TransformBy(BlkRef.BlockTransform.Inverse)
                                    Exit For
                                Else
                                    LineUpward = True
                                    acLine2.TransformBy(BlkRef.BlockTransform.Inverse)
                                    Exit For
                                End If
                            End If
                        Else
                            IsMiddle = False
                            If Math.Abs(acLine2.StartPoint.X - acLine1.StartPoint.X) < 0.01 Then
                                If acLine2.EndPoint.X > acLine2.StartPoint.X Then
                                    LineLeft = False
                                    acLine2.TransformBy(BlkRef.BlockTransform.Inverse)
                                    Exit For
                                Else
                                    LineLeft = True
                                    acLine2.TransformBy(BlkRef.BlockTransform.Inverse)
                                    Exit For
                                End If
                            ElseIf Math.Abs(acLine2.EndPoint.X - acLine1.StartPoint.X) < 0.01 Then
                                If acLine2.EndPoint.X > acLine2.StartPoint.X Then
                                    LineLeft = True
                                    acLine2.TransformBy(BlkRef.BlockTransform.Inverse)
                                    Exit For
                                Else
                                    LineLeft = False
                                    acLine2.TransformBy(BlkRef.BlockTransform.Inverse)
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                    ' Restores neighbours that did not end the loop, whether or not they
                    ' intersected.
                    acLine2.TransformBy(BlkRef.BlockTransform.Inverse)
                End If
            Next

        End If
        ' False when no neighbour intersected, or when the last checked one was horizontal.
        Return IsMiddle
    End Function
    Public Function SelectPolygonCrossing(ByVal PortInsPoint As Point3d) As ObjectIdCollection
        ' Half-size of the square search window: 2 by default, 0.0788 for metric drawings.
        Dim Offset As Double = 2
        Dim SetData As Settings = CUtility.ReadData(acDoc)
        If SetData.DrawingUnit = Settings.EnumUnitType.kMetric Then
            Offset = 0.0788
        End If

        Dim ed As Editor = acDoc.Editor

        Dim objidCol As New ObjectIdCollection
        ' Example: point (10,5) and offset 2 give corners (8,7), (12,7), (12,3), (8,3), clockwise
        ' from top-left.
        Dim pt1 As New Point3d(PortInsPoint.X - Offset, PortInsPoint.Y + Offset, 0)         '第二象限，左上
        Dim pt2 As New Point3d(PortInsPoint.X + Offset, PortInsPoint.Y + Offset, 0)        '第一象限，右上
        Dim pt3 As New Point3d(PortInsPoint.X + Offset, PortInsPoint.Y - Offset, 0)        '第四象限，右下
        Dim pt4 As New Point3d(PortInsPoint.X - Offset, PortInsPoint.Y - Offset, 0)        '第三象限，左下
        Dim pts As New Point3dCollection

        pts.Add(pt1)
        pts.Add(pt2)
        pts.Add(pt3)
        pts.Add(pt4)
        Dim i As Integer = 0
        Dim psr As PromptSelectionResult = Nothing

        ' Any status other than OK, including an empty selection, returns an empty collection.
        psr = ed.SelectCrossingPolygon(pts)
        If psr.Status = PromptStatus.OK Then

            Dim ObjIDs() As ObjectId = psr.Value.GetObjectIds()
            For Each ObjID As ObjectId In ObjIDs
                objidCol.Add(ObjID)
            Next
        End If
        Return objidCol
    End Function
    Public Function SelectPolygonCrossing(ByVal SymbolObjID As ObjectId) As ObjectIdCollection
        ' This overload runs its own transaction on the active document, separate from any
        ' caller's transaction.
        Dim tr As Transaction = acDoc.TransactionManager.StartTransaction
        Dim objidCol As New ObjectIdCollection
        Try
            Dim acSymbol As Entity = CType(tr.GetObject(SymbolObjID, OpenMode.ForRead), Entity)
            ' Bounds is nullable. When an entity has no bounds, .Value throws; the Catch aborts,
            ' and an empty collection is returned.
            Dim SymbolBounds As Extents3d = acSymbol.Bounds.Value

            Dim Offset As Double = 2
            Dim SetData As Settings = CUtility.ReadData(acDoc)
            If SetData.DrawingUnit = Settings.EnumUnitType.kMetric Then
                Offset = 0.0788
            End If

            Dim ed As Editor = acDoc.Editor

            ' The symbol's bounding box is grown by the offset on every side, with corners listed
            ' counter-clockwise from lower-left.
            Dim pt1 As New Point3d(SymbolBounds.MinPoint.X - Offset, SymbolBounds.MinPoint.Y - Offset, 0)     '第三象限，左下
            Dim pt2 As New Point3d(SymbolBounds.MaxPoint.X + Offset, SymbolBounds.MinPoint.Y - Offset, 0)       '第四象限，右下
            Dim pt3 As New Point3d(SymbolBounds.MaxPoint.X + Offset, SymbolBounds.MaxPoint.Y + Offset, 0)      '第一象限，右上
            Dim pt4 As New Point3d(SymbolBounds.MinPoint.X - Offset, SymbolBounds.MaxPoint.Y + Offset, 0)      '第二象限，左上
            Dim pts As New Point3dCollection
            pts.Add(pt1)
            pts.Add(pt2)
            pts.Add(pt3)
            pts.Add(pt4)
            Dim i As Integer = 0
            Dim psr As PromptSelectionResult = Nothing

            psr = ed.SelectCrossingPolygon(pts)
            If psr.Status = PromptStatus.OK Then
                Dim ObjIDs() As ObjectId = psr.Value.GetObjectIds()
                For Each ObjID As ObjectId In ObjIDs
                    objidCol.Add(ObjID)
                Next
            End If
            ' The transaction only reads, so committing ends it without changing the drawing.
            tr.Commit()
        Catch ex As System.Exception
            ' Any failure aborts the transaction and returns whatever ids were collected so far.
            tr.Abort()
        Finally
            tr.Dispose()
        End Try

        Return objidCol
    End Function
#End Region
End Class
