' Mirrors a selection of drawing objects in place within one transaction, then refreshes the
' extended data that links them to nets and envelopes. A subsystem block reference whose
' definition has references first gets its own GUID-named copy of that definition. Each nested
' block reference, polyline and MText in that copy is then mirrored one by one. Plain block
' references and polylines from the selection are mirrored directly. Afterwards, net-list xdata is
' stripped, and port symbols are matched again against envelope polylines by intersecting a
' temporary world-space copy of the port's circle with each envelope side. The helpers start their
' own transactions while the caller's is still open, so they run nested inside it.
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application

Imports HyDrawCAD_Utility
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections
Imports RenneRo
Imports HyDrawSystem

Partial Public Class HyDrawObjectsManager

    ''' <summary>
    ''' Mirrors each non-erased object in oCollecion at most once. IsErased and oCollecion are only
    ''' passed on to MirrorSingleSymbol and UpdateTextOfConnection, so the mirroring itself happens
    ''' there.
    ''' </summary>
    Private Sub MirrorSelectesSymbols(oCollecion As ObjectIdCollection, IsErased As Boolean)
        ' Ids already handled, covering both selected objects and objects inside subsystem
        ' definitions, so an object reached twice is mirrored only once.
        Dim oCollectedRefIds As New ObjectIdCollection

        Dim oPropertiesSymbol As New SymbolProperty(ActiveDWGDocument)
        Dim oPropertiesConnection As New ConnectionProperties(ActiveDWGDocument)
        Dim m_Trans As Transaction = ActiveDWGDocument.TransactionManager.StartTransaction()
        ' MIRRTEXT is read once and converted to Boolean, where any nonzero value is True. That
        ' value is then passed to every MirrorSingleSymbol call.
        Dim MirrorText As Boolean = Core.Application.GetSystemVariable("MIRRTEXT")
        Try
            For Each oBjID As ObjectId In oCollecion
                If Not oBjID.IsErased Then
                    ' An AutoCAD exception on one object is swallowed here, so the loop moves on
                    ' and the rest of the selection still gets mirrored and committed.
                    Try
                        Dim acEnt As Entity = DirectCast(m_Trans.GetObject(oBjID, OpenMode.ForRead), Entity)
                        If Not oCollectedRefIds.Contains(oBjID) Then
                            oCollectedRefIds.Add(acEnt.ObjectId)
                            If (oPropertiesSymbol.IsValidSubSystem(acEnt)) Then
                                Dim acBlkRef As BlockReference = DirectCast(acEnt, BlockReference)
                                Dim acBlkTblRec As BlockTableRecord = DirectCast(m_Trans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                                ' When the definition is referenced, it is written out with Wblock
                                ' and inserted back as a new block. The reference is pointed at
                                ' that copy and the copy gets a GUID name. As a result, the edits
                                ' to its contents below change only this reference's definition
                                ' and leave the original intact.
                                If acBlkTblRec.GetBlockReferenceIds(True, False).Count > 0 Then
                                    Dim oEntBlk As Database = ActiveDWGDocument.Database.Wblock(acBlkTblRec.ObjectId)
                                    Dim newBlkId As ObjectId = ActiveDWGDocument.Database.Insert(String.Empty, oEntBlk, True)
                                    acBlkRef.UpgradeOpen()
                                    acBlkRef.BlockTableRecord = newBlkId
                                    acBlkTblRec = CType(m_Trans.GetObject(newBlkId, OpenMode.ForWrite), BlockTableRecord)
                                    acBlkTblRec.Name = System.Guid.NewGuid.ToString()
                                    ' The temporary database created by Wblock is disposed once
                                    ' its contents have been inserted.
                                    oEntBlk.Dispose()
                                End If
                                Dim bMirrorMTEXT As Boolean
                                ' bMirrorMTEXT, as left by GetFlipAxis for this reference's
                                ' rotation, chooses the axis that MText inside the definition is
                                ' flipped across.
                                Call GetFlipAxis(acBlkRef.Rotation, bMirrorMTEXT, acBlkRef)
                                For Each objIdInBlk As ObjectId In acBlkTblRec
                                    ' Each object is opened for write because the MText branch
                                    ' transforms it right here.
                                    Dim acInBlkTblRefObj As DBObject = m_Trans.GetObject(objIdInBlk, OpenMode.ForWrite)
                                    If Not oCollectedRefIds.Contains(acInBlkTblRefObj.ObjectId) Then
                                        oCollectedRefIds.Add(acInBlkTblRefObj.ObjectId)
                                        If TypeOf acInBlkTblRefObj Is BlockReference Then
                                            Dim acBlkRef1 As BlockReference = DirectCast(acInBlkTblRefObj, BlockReference)
                                            ' Nested references are mirrored with the nested flag
                                            ' True and the parent reference's rotation rather than
                                            ' their own.
                                            MirrorSingleSymbol(acBlkRef1, m_Trans, MirrorText, True, acBlkRef.Rotation, IsErased, oPropertiesSymbol, oPropertiesConnection, oCollecion)
                                            RemoveNetListInfo(acInBlkTblRefObj)
                                            If oPropertiesSymbol.IsPortSymbol(acInBlkTblRefObj) Then
                                                UpdatePortEnvelopeData(acInBlkTblRefObj)
                                            End If
                                        ElseIf TypeOf acInBlkTblRefObj Is Polyline Then
                                            ' Polylines inside the definition have their net-list
                                            ' xdata removed only when they are HyDraw connectors.
                                            MirrorSingleSymbol(acInBlkTblRefObj, m_Trans, MirrorText, True, acBlkRef.Rotation, IsErased, oPropertiesSymbol, oPropertiesConnection, oCollecion)
                                            If oPropertiesSymbol.IsHyDrawConnector(acInBlkTblRefObj) Then
                                                RemoveNetListInfo(acInBlkTblRefObj)
                                            End If
                                        ElseIf TypeOf acInBlkTblRefObj Is MText Then
                                            Dim oMtext As MText = DirectCast(acInBlkTblRefObj, MText)
                                            Dim MtextExtens As Extents3d = oMtext.GeometricExtents
                                            Dim LeftBottom As Point3d = MtextExtens.MinPoint
                                            Dim RightTop As Point3d = MtextExtens.MaxPoint
                                            Dim StartPoint As Point3d
                                            Dim EndPoint As Point3d
                                            ' The text is flipped across a line through the centre
                                            ' of its own extents, so it stays over the same area.
                                            ' For extents (0,0)-(10,4), True gives the horizontal
                                            ' axis (0,2)-(10,2), which flips it upside down, while
                                            ' False gives the vertical axis (5,0)-(5,4), which
                                            ' flips it left to right. Z is forced to 0.
                                            If (bMirrorMTEXT) Then
                                                StartPoint = New Point3d(LeftBottom.X, LeftBottom.Y + (RightTop.Y - LeftBottom.Y) / 2, 0)
                                                EndPoint = New Point3d(RightTop.X, StartPoint.Y, 0)
                                            Else
                                                StartPoint = New Point3d(LeftBottom.X + (RightTop.X - LeftBottom.X) / 2, LeftBottom.Y, 0)
                                                EndPoint = New Point3d(StartPoint.X, RightTop.Y, 0)
                                            End If
                                            Dim acLine As New Line3d(StartPoint, EndPoint)
                                            Dim oMirorMtx As Matrix3d
                                            oMirorMtx = Matrix3d.Mirroring(acLine)
                                            oMtext.TransformBy(oMirorMtx)
                                        End If
                                    End If
                                Next
                                acBlkTblRec.Dispose()
                            ElseIf TypeOf acEnt Is BlockReference Then
                                Dim oBlRef As BlockReference = CType(acEnt, BlockReference)
                                ' Top-level references are mirrored with their own rotation and
                                ' the nested flag False.
                                MirrorSingleSymbol(oBlRef, m_Trans, MirrorText, False, oBlRef.Rotation, IsErased, oPropertiesSymbol, oPropertiesConnection, oCollecion)
                                RemoveNetListInfo(acEnt)
                                If oPropertiesSymbol.IsPortSymbol(acEnt) Then
                                    UpdatePortEnvelopeData(acEnt)
                                End If
                            ElseIf TypeOf acEnt Is Polyline Then
                                ' Top-level polylines pass rotation 0, and their connection text
                                ' is updated after mirroring.
                                MirrorSingleSymbol(acEnt, m_Trans, MirrorText, False, 0, IsErased, oPropertiesSymbol, oPropertiesConnection, oCollecion)
                                UpdateTextOfConnection(m_Trans, CType(acEnt, Polyline), oCollecion, oPropertiesSymbol, oPropertiesConnection)
                                If oPropertiesSymbol.IsHyDrawConnector(acEnt) Then
                                    RemoveNetListInfo(acEnt)
                                End If
                            End If
                        End If
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try

                End If
            Next
            m_Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            m_Trans.Abort()
        Finally
            m_Trans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites the port reference's "EnvelopeData" xdata as app name, envelope handle as a decimal
    ''' string, side code as a real and show-label flag as a distance. The stored show-label flag
    ''' and position are read first, so they carry over when no new side code is found.
    ''' </summary>
    Private Sub UpdatePortEnvelopeData(oPortBlockRef As BlockReference)
        Dim strPortName As String = String.Empty
        Dim iPortPosion As Integer = 0
        Dim bShowLabel As Boolean = True
        Dim m_Trans As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction()

        Try
            ' Values convert implicitly here: the distance becomes a Boolean (nonzero is True),
            ' and the real is rounded to an Integer.
            Dim oXData As ResultBuffer = oPortBlockRef.GetXDataForApplication("EnvelopeData")
            If oXData IsNot Nothing Then
                For Each Itm As TypedValue In oXData
                    If Itm.TypeCode = DxfCode.ExtendedDataDist Then
                        bShowLabel = Itm.Value
                    ElseIf Itm.TypeCode = DxfCode.ExtendedDataReal Then
                        iPortPosion = Itm.Value
                    ElseIf Itm.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        strPortName = Itm.Value
                    End If
                Next
            End If
            ' Every envelope is tested with no early exit, so when a port touches several
            ' envelopes, the last one in selection order is the one recorded.
            Dim oEnv As ObjectIdCollection = SelectAllHyDrawEnvelopes(ActiveDWGDocument)
            For Each oEnvId As ObjectId In oEnv
                Dim oEnvLine As Polyline = DirectCast(m_Trans.GetObject(oEnvId, OpenMode.ForRead), Polyline)
                Dim bAdd As Boolean = True
                Dim iPosi As Integer = 0
                If CheckPortEnvelopeIntersection(oEnvLine, oPortBlockRef, iPortPosion) Then
                    oXData = New ResultBuffer
                    oXData.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "EnvelopeData"))
                    oXData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oEnvLine.ObjectId.Handle.Value.ToString))
                    oXData.Add(New TypedValue(DxfCode.ExtendedDataReal, iPortPosion))
                    oXData.Add(New TypedValue(DxfCode.ExtendedDataDist, bShowLabel))
                End If
            Next
            ' If no envelope intersects, oXData still holds the buffer read above and is written
            ' back unchanged. If there was none, oXData is Nothing, the next line throws, and the
            ' catch aborts, leaving the port untouched.
            Dim pRegAppTbl As RegAppTable = CType(ActiveDWGDocument.Database.RegAppTableId.GetObject(OpenMode.ForWrite), RegAppTable)
            ' The first item is the application name. It is registered if missing because AutoCAD
            ' rejects xdata for an unregistered application.
            If pRegAppTbl.Has(oXData.AsArray()(0).Value) = False Then
                Dim regAppTblRecNew As RegAppTableRecord = New RegAppTableRecord
                regAppTblRecNew.Name = oXData.AsArray()(0).Value
                pRegAppTbl.Add(regAppTblRecNew)
                m_Trans.AddNewlyCreatedDBObject(regAppTblRecNew, True)
            End If

            ' The reference is opened for write only for the assignment and then returned to read
            ' mode, since the caller still holds it open.
            oPortBlockRef.UpgradeOpen()
            oPortBlockRef.XData = oXData
            oPortBlockRef.DowngradeOpen()
            m_Trans.Commit()
        Catch ex As System.Exception
            m_Trans.Abort()
        Finally
            m_Trans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Returns the ids of all entities carrying xdata for "VESTHyDrawEnv", or an empty collection
    ''' when SelectAll does not return OK. The caller casts each object to Polyline.
    ''' </summary>
    Private Function SelectAllHyDrawEnvelopes(acDoc As Document) As ObjectIdCollection
        Dim acEnvTlObjID As New ObjectIdCollection
        Dim m_Trans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim filList(0) As TypedValue
            ' Filtering on ExtendedDataRegAppName matches entities that have xdata registered
            ' under that application name.
            filList(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawEnv")
            Dim sFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(filList)
            Dim acSSPrompt As PromptSelectionResult = acDoc.Editor.SelectAll(sFilter)
            Dim acSSet As SelectionSet = acSSPrompt.Value
            If acSSPrompt.Status = PromptStatus.OK Then
                acSSet = acSSPrompt.Value
                If acSSet IsNot Nothing Then
                    ' Each id is opened once and its ObjectId copied, so the result holds the same
                    ' ids the selection returned.
                    Dim sOIDS1() As ObjectId = acSSet.GetObjectIds()
                    For Each sOID1 As ObjectId In sOIDS1
                        Dim oBlkDBObject As DBObject = m_Trans.GetObject(sOID1, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        acEnvTlObjID.Add(oBlkDBObject.ObjectId)
                        oBlkDBObject.Dispose()
                    Next
                End If
            End If
            m_Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            m_Trans.Abort()
        Finally
            m_Trans.Dispose()
        End Try
        Return acEnvTlObjID
    End Function

    ''' <summary>
    ''' Expects the envelope's first four vertices to form two horizontal and two vertical edges
    ''' within 0.1; otherwise the list indexing below throws. On True, oPosion is set for the first
    ''' side found touching the port circle: 0 top, 1 bottom, 2 left, 4 right. On False, oPosion is
    ''' left as passed in.
    ''' </summary>
    Private Function CheckPortEnvelopeIntersection(EnvelopeLine As Polyline, oPortBlockRef As BlockReference, ByRef oPosion As Integer) As Boolean
        Dim bIntersection As Boolean = False
        Dim lines(3) As Line
        lines(0) = New Line(EnvelopeLine.GetPoint3dAt(0), EnvelopeLine.GetPoint3dAt(1))
        lines(1) = New Line(EnvelopeLine.GetPoint3dAt(1), EnvelopeLine.GetPoint3dAt(2))
        lines(2) = New Line(EnvelopeLine.GetPoint3dAt(2), EnvelopeLine.GetPoint3dAt(3))
        lines(3) = New Line(EnvelopeLine.GetPoint3dAt(3), EnvelopeLine.GetPoint3dAt(0))
        Dim pIntPts As Point3dCollection

        ' Zero markers are passed because IntersectWith here needs no subentity information.
        Dim thisGsMarker As IntPtr = CType(0, IntPtr)
        Dim exParam As IntPtr = CType(0, IntPtr)
        Dim ptOSNAP As ObjectId = (oPortBlockRef).ObjectId

        Dim acCurPS As Entity
        acCurPS = GetPortCircleEntity(oPortBlockRef)

        Dim HorizontalLine As New List(Of Line)
        Dim VerticalLine As New List(Of Line)

        Dim i As Integer
        For i = 0 To 3
            ' An edge counts as horizontal when its ends differ by at most 0.1 in Y, and as
            ' vertical when they differ by at most 0.1 in X.
            If Math.Abs(lines(i).StartPoint.Y - lines(i).EndPoint.Y) <= 0.1 Then
                HorizontalLine.Add(lines(i))
            ElseIf Math.Abs(lines(i).StartPoint.X - lines(i).EndPoint.X) <= 0.1 Then
                VerticalLine.Add(lines(i))
            End If
        Next
        pIntPts = New Point3dCollection
        Dim dicEnv As New Dictionary(Of String, Line)
        ' For vertices (0,0),(10,0),(10,5),(0,5), the horizontal edges are edge 0 at Y 0 and edge
        ' 2 at Y 5. Since 0 > 5 is false, edge 2 is TOP. For the vertical edges, edge 1's start X
        ' of 10 is greater than edge 3's end X of 0, so edge 1 is RIGHT.
        If HorizontalLine(0).StartPoint.Y > HorizontalLine(1).EndPoint.Y Then
            dicEnv.Add("TOP", HorizontalLine(0))
            dicEnv.Add("BOTTOM", HorizontalLine(1))
        Else
            dicEnv.Add("TOP", HorizontalLine(1))
            dicEnv.Add("BOTTOM", HorizontalLine(0))
        End If
        If VerticalLine(0).StartPoint.X > VerticalLine(1).EndPoint.X Then
            dicEnv.Add("RIGHT", VerticalLine(0))
            dicEnv.Add("LEFT", VerticalLine(1))
        Else
            dicEnv.Add("RIGHT", VerticalLine(1))
            dicEnv.Add("LEFT", VerticalLine(0))
        End If
        For Each kvp As KeyValuePair(Of String, Line) In dicEnv
            ' OnBothOperands keeps only points lying on both the finite edge and the circle.
            ' Points accumulate in pIntPts across sides, but the loop exits at the first non-empty
            ' result.
            kvp.Value.IntersectWith(acCurPS, Intersect.OnBothOperands, pIntPts, thisGsMarker, exParam)
            If (pIntPts.Count > 0) Then
                If kvp.Key = "TOP" Then
                    oPosion = 0
                    bIntersection = True
                    Exit For
                ElseIf kvp.Key = "BOTTOM" Then
                    oPosion = 1
                    bIntersection = True
                    Exit For
                ElseIf kvp.Key = "LEFT" Then
                    oPosion = 2
                    bIntersection = True
                    Exit For
                ElseIf kvp.Key = "RIGHT" Then
                    oPosion = 4
                    bIntersection = True
                    Exit For
                End If
            End If
        Next
        ' The circle copy that GetPortCircleEntity appended to model space is erased here. When no
        ' circle was found, the port reference itself was returned and must not be erased.
        If acCurPS IsNot oPortBlockRef Then
            acCurPS.Erase()
        End If

        Return bIntersection
    End Function

    ''' <summary>
    ''' Clones the first Circle directly in the port's definition and moves it to world coordinates
    ''' with BlockTransform. It then appends the clone to model space so it can be intersected with
    ''' envelope edges, and the caller must erase it. Circles inside nested blocks are not searched,
    ''' and without a circle the port reference itself is returned.
    ''' </summary>
    Private Function GetPortCircleEntity(ExternalPort As BlockReference) As Entity
        Dim tr As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction
        Dim FirstEnt As Entity = ExternalPort
        Try
            ' Open the Block table for write
            Dim acBlkTbl As BlockTable
            acBlkTbl = tr.GetObject(ActiveDWGDocument.Database.BlockTableId, OpenMode.ForWrite)

            ' Open the Block table record Model space for write
            Dim acCurPS As BlockTableRecord = CType(tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            Dim PortBlkRecord As BlockTableRecord = tr.GetObject(ExternalPort.BlockTableRecord, OpenMode.ForRead)
            For Each objID As ObjectId In PortBlkRecord
                Dim dEnt As Entity = tr.GetObject(objID, OpenMode.ForRead)
                If TypeOf dEnt Is Circle Then
                    FirstEnt = dEnt.Clone()
                    FirstEnt.TransformBy(ExternalPort.BlockTransform)
                    Dim acObjId As ObjectId = acCurPS.AppendEntity(FirstEnt)
                    tr.AddNewlyCreatedDBObject(FirstEnt, True)
                    Exit For
                End If
            Next
            tr.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tr.Abort()
        Finally
            tr.Dispose()
        End Try
        Return FirstEnt
    End Function
    ''' <summary>
    ''' AutoCAD deletes an application's xdata when given a buffer holding only that application's
    ''' name, so this clears "HyDrawNetInfo" and keeps other applications' xdata. The entity's
    ''' original open mode is restored. Any exception is ignored, which leaves the entity unchanged.
    ''' </summary>
    Private Sub RemoveNetListInfo(oEntity As Entity)
        Try
            Dim oXData As ResultBuffer = oEntity.GetXDataForApplication("HyDrawNetInfo")
            If oXData IsNot Nothing Then
                Dim bWasWrite As Boolean = oEntity.IsWriteEnabled
                If Not bWasWrite Then oEntity.UpgradeOpen()
                oEntity.XData = New ResultBuffer(New TypedValue() {New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawNetInfo")})
                If Not bWasWrite Then oEntity.DowngradeOpen()
            End If
        Catch ex As System.Exception

        End Try
    End Sub

End Class
