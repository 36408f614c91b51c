' Rotates, moves and clears data on stacked symbols and envelope ports in an AutoCAD drawing.
' RotateStackedSymbols turns a stacked block about the centre of the bounds in StackMinPoint and
' StackMaxPoint, so those fields must be set before it is called. It then turns text inside and on
' the block back so that labels keep their reading angle. The two grip-move routines ask
' IsStackedSymbols for the members of a stack and apply one displacement matrix to each of them.
' PortPositionOnEnvelope works out which side of an envelope polyline a port's bounding box
' crosses, and the XData routines clear the stack or EnvelopeData values, with RemoveXdataFromPort
' first undoing the stored port angle.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.VisualBasic.Devices
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_Connections.CAxis
Imports HyDrawCAD_DataInterface.DataTransferClass
Imports HyDrawCAD_DataInterface.FunctionClass
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager.LayersController
Imports HyDrawCAD_ObjectsManager.SymbolData
Imports HyDrawSystem

Partial Public Class CCommand

    ''' <summary>
    ''' Needs an active transaction, because entities are opened ForWrite through acTrans.
    ''' RotationAngle arrives in degrees and is converted once, and every later rotation uses the
    ''' radian value.
    ''' </summary>
    Public Sub RotateStackedSymbols(acTrans As Transaction, blkRef As BlockReference, RotationAngle As Double)
        ' For example, 90 degrees becomes π/2, about 1.5708 radians.
        RotationAngle = RotationAngle * Math.PI / 180
        ' The pivot is the middle of the stack bounds. With StackMinPoint (0,0) and StackMaxPoint
        ' (10,4) the pivot is (5,2,0), and Z is forced to 0 so the turn stays in the XY plane.
        Dim objCenterPoint As Point3d = New Point3d(StackMinPoint.X + (StackMaxPoint.X - StackMinPoint.X) / 2,
                        StackMinPoint.Y + (StackMaxPoint.Y - StackMinPoint.Y) / 2, 0)
        Dim newAngle As Double = RotationAngle
        Dim Norm As New Vector3d(0.0, 0.0, 1.0)
        Dim mot As Matrix3d = Matrix3d.Rotation(newAngle, Norm, objCenterPoint)
        Dim UCS As CoordinateSystem3d
        Dim blkTable As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        Dim trEnum As BlockTableRecordEnumerator = blkTable.GetEnumerator()
        ' The reference turns by the full angle first. Its balloons are moved with the same matrix
        ' and then redrawn, so they follow the symbol before any text is corrected.
        blkRef.TransformBy(mot)
        oSymbolProperty.RelocateBalloons(blkRef, mot, acTrans, False)
        oSymbolProperty.ReDrawSymbolsBalloons(blkRef.ObjectId, True, False)
        ' The loop walks the entities of the block definition, not of the reference, so these
        ' edits change the definition that every reference to it shows. Each text is turned by the
        ' negative angle so that, added to the reference's rotation, it keeps its on-screen angle.
        While trEnum.MoveNext()
            Dim e As Entity = acTrans.GetObject(trEnum.Current, OpenMode.ForWrite)
            If TypeOf e IsNot AttributeReference Then
                If TypeOf e Is BlockReference Then
                    Dim blkRefSub As BlockReference = CType(e, BlockReference)
                    Dim ColAttRef As Collection = New Collection()
                    Dim objAttCol As AttributeCollection = blkRefSub.AttributeCollection
                    Dim objAttRefId As ObjectId
                    For Each objAttRefId In objAttCol
                        Dim objAttRef As AttributeReference = acTrans.GetObject(objAttRefId, OpenMode.ForWrite)
                        If objAttRef.TextString.Trim <> String.Empty Then
                            ' Extents are taken before the rotation changes so that
                            ' GetLocationAfterReset can compare the old and new boxes and shift
                            ' the position back. Attributes with blank text are skipped.
                            Dim objAttrExtent As Extents3d = CType(objAttRef, Entity).GeometricExtents
                            objAttRef.Rotation = objAttRef.Rotation - RotationAngle
                            objAttRef.Position = GetLocationAfterReset(objAttRef.Position, objAttrExtent, CType(objAttRef, Entity).GeometricExtents)
                        End If
                    Next
                ElseIf TypeOf e Is MText Then
                    Dim mTextSub As MText = CType(e, MText)
                    If mTextSub.Text.Trim <> String.Empty Then
                        Try
                            ' This uses the same before-and-after extents pattern as the
                            ' attributes. Any AutoCAD runtime error for this MText is swallowed,
                            ' and the loop goes on with the next entity.
                            Dim oriMTextExtents As Extents3d = GetMTextExtents(mTextSub)
                            mTextSub.Rotation = mTextSub.Rotation - RotationAngle
                            mTextSub.Location = GetLocationAfterReset(mTextSub.Location, oriMTextExtents, GetMTextExtents(mTextSub))

                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        End Try
                    End If
                ElseIf TypeOf e Is DBText Then
                    Dim blkRefSub As DBText = CType(e, DBText)
                    If blkRefSub.TextString.Trim <> String.Empty Then
                        Try
                            Dim objAttrExtent As Extents3d = blkRefSub.GeometricExtents
                            Dim maxPoint As Point3d = objAttrExtent.MaxPoint
                            Dim minPoint As Point3d = objAttrExtent.MinPoint
                            ' The DBText is turned about the centre of its own extents, so it
                            ' spins in place instead of swinging away. For example, extents
                            ' (2,1)-(6,3) give a centre of (4,2,0).
                            Dim textCenterpoint As Point3d = New Point3d(minPoint.X + (maxPoint.X - minPoint.X) / 2,
                                             minPoint.Y + (maxPoint.Y - minPoint.Y) / 2, 0)
                            blkRefSub.TransformBy(Matrix3d.Rotation(-RotationAngle, Norm, textCenterpoint))
                            blkRefSub.Position = GetLocationAfterReset(blkRefSub.Position, objAttrExtent, CType(blkRefSub, Entity).GeometricExtents)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        End Try
                    End If
                End If
            ElseIf TypeOf e Is AttributeReference Then
                Dim blkRefSub As AttributeReference = CType(e, AttributeReference)
                ' This tag test ignores case, and ITEM# attributes are left for the final loop.
                ' Other attributes first take the full stack rotation and are then turned back by
                ' the same angle.
                If blkRefSub.Tag.ToUpperInvariant <> "ITEM#" Then
                    blkRefSub.TransformBy(mot)
                    If blkRefSub.TextString.Trim <> String.Empty Then
                        Dim objAttrExtent As Extents3d = CType(blkRefSub, Entity).GeometricExtents
                        blkRefSub.Rotation = blkRefSub.Rotation - RotationAngle
                        blkRefSub.Position = GetLocationAfterReset(blkRefSub.Position, objAttrExtent, CType(blkRefSub, Entity).GeometricExtents)
                    End If
                End If
            End If
        End While

        ' The current UCS Z axis is the rotation normal for the reference's own attributes below.
        UCS = acDoc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d
        Dim objAttributesCol As AttributeCollection = blkRef.AttributeCollection
        Dim attRefId As ObjectId
        For Each attRefId In objAttributesCol
            If Not attRefId.IsErased Then
                Dim attributeRef As AttributeReference = acTrans.GetObject(attRefId, OpenMode.ForWrite)
                ' Only solenoid tags that contain Function or ID, and the exact tag ITEM#, are
                ' turned back. This test is case-sensitive, unlike the upper-cased check above,
                ' and every other attribute keeps the block's rotation.
                If (attributeRef.Tag.Trim.Contains("Solenoid") And (attributeRef.Tag.Trim.Contains("Function") Or attributeRef.Tag.Trim.Contains("ID"))) Or (attributeRef.Tag.Equals("ITEM#")) Then
                    If attributeRef.TextString <> "" Then
                        Dim objAttrExtent As Extents3d = CType(attributeRef, Entity).GeometricExtents
                        Dim maxPoint As Point3d = objAttrExtent.MaxPoint
                        objAttrExtent = CType(attributeRef, Entity).GeometricExtents
                        Dim minPoint As Point3d = objAttrExtent.MinPoint
                        ' The centre is the middle of the attribute's current box. Rotating by
                        ' -angle about it stands the text upright again without moving its middle.
                        Dim textCenterpoint As Point3d = New Point3d(minPoint.X + (maxPoint.X - minPoint.X) / 2,
                                             minPoint.Y + (maxPoint.Y - minPoint.Y) / 2, 0)
                        CType(attributeRef, Entity).TransformBy(Matrix3d.Rotation(-RotationAngle, UCS.Zaxis, textCenterpoint))
                    End If
                End If
            End If
        Next
        ' Runs only after the reference and all of its text have their final orientation.
        UpdateFlipXData(blkRef, acTrans, False, False, True)
    End Sub


    ''' <summary>
    ''' Moves each non-erased member of the stack holding OBlockRef by displacement, but skips
    ''' OBlockRef itself. Returns True only when IsStackedSymbols reports a stack, even if no other
    ''' member was moved.
    ''' </summary>
    Public Shared Function GripMoveStackedSymbol(acTrans As Transaction, OBlockRef As BlockReference, displacement As Matrix3d) As Boolean
        Dim stackedIds As ObjectIdCollection = New ObjectIdCollection()
        Dim stepNumber As Integer
        If IsStackedSymbols(OBlockRef.ObjectId, stackedIds, stepNumber) Then
            Dim sOBjID As ObjectId
            For Each sOBjID In stackedIds
                If OBlockRef.ObjectId.Equals(sOBjID) = False Then
                    If sOBjID.IsErased = False Then
                        MoveSelectedSymbolPart(sOBjID, displacement, acTrans, False)
                    End If
                End If
            Next
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Unlike GripMoveStackedSymbol, no member is excluded, so OBlockRef is moved along with the
    ''' rest of the stack. Nothing is reported back to the caller.
    ''' </summary>
    Public Shared Sub GripMoveStackedSymbolForGripMove(acTrans As Transaction, OBlockRef As BlockReference, displacement As Matrix3d)
        Dim stackedIds As ObjectIdCollection = New ObjectIdCollection()
        Dim stepNumber As Integer
        If IsStackedSymbols(OBlockRef.ObjectId, stackedIds, stepNumber) Then
            Dim sOBjID As ObjectId
            For Each sOBjID In stackedIds
                If sOBjID.IsErased = False Then
                    MoveSelectedSymbolPart(sOBjID, displacement, acTrans, False)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writing XData that holds only the application name clears every value stored under
    ''' StackXData on this reference. References with no such XData are left untouched.
    ''' </summary>
    Public Shared Sub DeleteStackXData(oBlockRef As BlockReference)
        Dim rtXdata As ResultBuffer = oBlockRef.GetXDataForApplication(StackXData)
        If rtXdata IsNot Nothing Then
            ' The reference is expected open for read. It is raised to write only for the
            ' assignment and then put back.
            oBlockRef.UpgradeOpen()
            oBlockRef.XData = New ResultBuffer(New TypedValue() {New TypedValue(DxfCode.ExtendedDataRegAppName, StackXData)})
            oBlockRef.DowngradeOpen()
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 for top, 1 for bottom, 2 for left and 4 for right. The default of 5 is returned
    ''' when no side is crossed, the entity is not a polyline, or an error occurs.
    ''' </summary>
    Public Shared Function PortPositionOnEnvelope(LineID As ObjectId, PortSymbol As BlockReference) As Integer
        Dim PortPosition As Integer = 5
        Dim topRightCorner As Point3d = PortSymbol.GeometryExtentsBestFit.MaxPoint
        Dim bottomLeftCorner As Point3d = PortSymbol.GeometryExtentsBestFit.MinPoint
        ' The port's best-fit box is built as a closed polyline in memory only. It is never added
        ' to the database and is disposed in Finally.
        Dim outerPoly As Polyline = New Polyline()
        outerPoly.AddVertexAt(0, New Point2d(bottomLeftCorner.X, bottomLeftCorner.Y), 0, 0, 0)
        outerPoly.AddVertexAt(1, New Point2d(topRightCorner.X, bottomLeftCorner.Y), 0, 0, 0)
        outerPoly.AddVertexAt(2, New Point2d(topRightCorner.X, topRightCorner.Y), 0, 0, 0)
        outerPoly.AddVertexAt(3, New Point2d(bottomLeftCorner.X, topRightCorner.Y), 0, 0, 0)
        outerPoly.Closed = True
        Dim docTem As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim dbTem As Database = docTem.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = dbTem.TransactionManager
        ' Uses its own read-only transaction on the active document, separate from any transaction
        ' the caller holds.
        Using myt As Transaction = tm.StartTransaction()
            Dim lines As Line() = Nothing
            Try
                Dim pLineObj As Entity = myt.GetObject(LineID, OpenMode.ForRead)
                If TypeOf pLineObj Is Polyline Then
                    Dim pPoly As Polyline = pLineObj
                    ' Only the first four vertices are used, so the envelope is treated as a
                    ' rectangle. Edge i runs from vertex i to vertex i+1, wrapping back to vertex
                    ' 0.
                    lines = New Line() {New Line(pPoly.GetPoint3dAt(0), pPoly.GetPoint3dAt(1)),
                          New Line(pPoly.GetPoint3dAt(1), pPoly.GetPoint3dAt(2)),
                          New Line(pPoly.GetPoint3dAt(2), pPoly.GetPoint3dAt(3)),
                          New Line(pPoly.GetPoint3dAt(3), pPoly.GetPoint3dAt(0))}
                    Dim intPtrUnknown As IntPtr = IntPtr.Zero
                    Dim intPtrUnknown1 As IntPtr = IntPtr.Zero

                    Dim collectiblehorizontalLines As New List(Of Line)()
                    Dim collectibleverticalLines As New List(Of Line)()

                    For i As Integer = 0 To 3
                        ' An edge counts as horizontal or vertical when its ends differ by at most
                        ' 0.1 in Y or in X.
                        If Math.Abs(lines(i).StartPoint.Y - lines(i).EndPoint.Y) <= 1 * 10 ^ -1 Then
                            collectiblehorizontalLines.Add(lines(i))
                        ElseIf Math.Abs(lines(i).StartPoint.X - lines(i).EndPoint.X) <= 1 * 10 ^ -1 Then
                            collectibleverticalLines.Add(lines(i))
                        End If
                    Next
                    Dim points As Point3dCollection = New Point3dCollection()

                    Dim lineDict As New Dictionary(Of String, Line)


                    ' Fewer than two horizontal or two vertical edges make this indexing throw.
                    ' The Catch then aborts, and the function returns 5.
                    If (collectiblehorizontalLines(0).StartPoint.Y > collectiblehorizontalLines(1).EndPoint.Y) Then
                        lineDict.Add("TOP", collectiblehorizontalLines(0))
                        lineDict.Add("BOTTOM", collectiblehorizontalLines(1))
                    Else
                        lineDict.Add("TOP", collectiblehorizontalLines(1))
                        lineDict.Add("BOTTOM", collectiblehorizontalLines(0))
                    End If
                    If (collectibleverticalLines(0).StartPoint.X > collectibleverticalLines(1).EndPoint.X) Then
                        lineDict.Add("RIGHT", collectibleverticalLines(0))
                        lineDict.Add("LEFT", collectibleverticalLines(1))
                    Else
                        lineDict.Add("RIGHT", collectibleverticalLines(1))
                        lineDict.Add("LEFT", collectibleverticalLines(0))
                    End If
                    ' Sides are tried in the order they were added: TOP, BOTTOM, then RIGHT before
                    ' LEFT, and the first side that crosses the port box wins. With an envelope
                    ' from (0,0) to (100,50) and a port box from (95,20) to (105,30), only the
                    ' edge x=100 is crossed, so 4 is returned.
                    For Each assignedline In lineDict
                        assignedline.Value.IntersectWith(outerPoly, Intersect.OnBothOperands, points, intPtrUnknown, intPtrUnknown1)
                        If (points.Count > 0) Then
                            If assignedline.Key = "TOP" Then
                                ' An early return skips Commit, so Using disposes the transaction
                                ' uncommitted. Nothing was opened for write, so nothing is lost.
                                Return 0
                            ElseIf assignedline.Key = "BOTTOM" Then
                                Return 1
                            ElseIf assignedline.Key = "LEFT" Then
                                Return 2
                            ElseIf assignedline.Key = "RIGHT" Then
                                Return 4
                            End If
                        End If
                    Next
                End If
                myt.Commit()
            Catch e As System.Exception
                myt.Abort()
            Finally
                If lines IsNot Nothing Then
                    For Each ln As Line In lines
                        ln.Dispose()
                    Next
                End If
                outerPoly.Dispose()
            End Try
        End Using
        Return PortPosition
    End Function

    ''' <summary>
    ''' Reads the angle held in the reference's EnvelopeData XData, rotates the port back by it, and
    ''' then clears that XData. A reference without EnvelopeData is left unchanged.
    ''' </summary>
    Public Shared Sub RemoveXdataFromPort(tr As Transaction, blkRef As BlockReference)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim xdataForPort As New ResultBuffer()
        xdataForPort = blkRef.GetXDataForApplication("EnvelopeData")
        If xdataForPort IsNot Nothing Then
            Dim thisDouble As Double
            For Each item As TypedValue In xdataForPort
                ' The first value with type code 1070 is used as the angle. If there is none,
                ' zero is passed to RotateSymbol.
                If item.TypeCode = DxfCode.ExtendedDataInteger16 Then
                    thisDouble = CType(item.Value(), Double)
                    Exit For
                End If
            Next
            blkRef.UpgradeOpen()
            ' A stored value of 90 passes -90 to RotateSymbol, so the port is turned back by the
            ' stored angle.
            RotateSymbol(tr, blkRef, -thisDouble)
            ' Only the application name is kept, so the stored angle cannot be undone a second
            ' time.
            blkRef.XData = New ResultBuffer(New TypedValue() {New TypedValue(DxfCode.ExtendedDataRegAppName, "EnvelopeData")})
        End If
    End Sub

    ''' <summary>
    ''' Turns the port to follow the line's direction and returns that angle in degrees, while the
    ''' block's Rotation is set in radians.
    ''' </summary>
    Private Shared Function RotateExternalPortMoveToEnvelope(acLine As Line, oPortBlk As BlockReference) As Double
        Dim thisDouble As Double
        ' A horizontal line drawn left to right leaves the port's rotation untouched and returns
        ' 0.
        If Math.Abs(acLine.StartPoint.Y - acLine.EndPoint.Y) <= 1 * 10 ^ -1 Then
            If acLine.StartPoint.X < acLine.EndPoint.X Then

            ElseIf acLine.StartPoint.X > acLine.EndPoint.X Then
                ' A right-to-left line gives 180 degrees, which is π radians on the block.
                thisDouble = 180
                oPortBlk.Rotation = thisDouble * Math.PI / 180
            End If
        ElseIf Math.Abs(acLine.StartPoint.X - acLine.EndPoint.X) <= 1 * 10 ^ -1 Then
            If acLine.StartPoint.Y < acLine.EndPoint.Y Then
                ' An upward line gives 90 degrees and a downward one gives -90.
                thisDouble = 90
                oPortBlk.Rotation = thisDouble * Math.PI / 180
            ElseIf acLine.StartPoint.Y > acLine.EndPoint.Y Then
                thisDouble = -90
                oPortBlk.Rotation = thisDouble * Math.PI / 180
            End If
        End If
        ' Diagonal lines, and lines whose ends match within 0.1, pass neither branch. They return
        ' 0 without changing the port.
        Return thisDouble
    End Function


End Class
