' Moves selected symbols, envelopes and connectors in the active drawing and keeps the items
' attached to them in step. The HyDrawMove command, or the overload that takes IDs, hands the
' objects to MoveSelectedSymbol. MoveSelectedSymbol asks for a base point, records start positions
' for a drag preview, and applies one displacement matrix to the objects through
' MoveSelectedSymbolPart, all inside one transaction. MoveSelectedSymbolPart transforms a single
' entity and then relocates its terminators, envelope text, balloons, design-note icon,
' connections and orifice disks. Stacked symbols move as a group, and the shared
' AlreadyMovedOrificeDisks collection, reset at the start of each move, keeps a disk from being
' moved twice.
Option Explicit On

Imports System.Linq

Imports Autodesk.AutoCAD.Internal

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors


Imports HyDrawCAD_InsertSymbol
Imports ValnoNex
Imports HyDrawSystem


Partial Public Class CCommand

    ''' <summary>
    ''' For a port symbol, the result comes from which edge of the symbol's best-fit extents lies
    ''' nearest to Posistion: top gives 0, bottom 180, left 90 and right -90. Example: extents
    ''' (0,0)-(10,4) and position (3,4) give top 0, bottom 4, left 3 and right 7, so the result is
    ''' 0. Other symbols are handled by looking for the line in the symbol's definition that the
    ''' port block meets.
    ''' </summary>
    Private Function GetTerminatorRotation(ByVal Posistion As Point3d, ByVal SymbolblkRef As BlockReference, ByVal PortBlockRef As BlockReference) As Double
        Dim SymbolMax As Point3d
        Dim SymbolMin As Point3d
        Dim PortMaxLiftUp As Double
        Dim PortMinLiftUp As Double
        Dim PortMaxRight As Double
        Dim PortMinLeft As Double

        If oSymbolProperty.IsPortSymbol(SymbolblkRef) = True Then
            SymbolMin = SymbolblkRef.GeometryExtentsBestFit.MinPoint
            SymbolMax = SymbolblkRef.GeometryExtentsBestFit.MaxPoint

            ' Absolute distances are used, so a position outside the box is still judged by how
            ' far it is from each edge line.
            PortMinLeft = Math.Abs(Posistion.X - SymbolblkRef.GeometryExtentsBestFit.MinPoint.X)
            PortMaxRight = Math.Abs(Posistion.X - SymbolblkRef.GeometryExtentsBestFit.MaxPoint.X)
            PortMaxLiftUp = Math.Abs(Posistion.Y - SymbolblkRef.GeometryExtentsBestFit.MaxPoint.Y)
            PortMinLiftUp = Math.Abs(Posistion.Y - SymbolblkRef.GeometryExtentsBestFit.MinPoint.Y)

            ' The strict comparison against the opposite edge means a top/bottom tie falls through
            ' to the left/right tests, and a full tie ends in the last branch with 0.
            If PortMaxLiftUp <= PortMaxRight And PortMaxLiftUp <= PortMinLeft And PortMaxLiftUp < PortMinLiftUp Then
                GetTerminatorRotation = 0
            ElseIf PortMinLiftUp <= PortMaxRight And PortMinLiftUp <= PortMinLeft And PortMinLiftUp < PortMaxLiftUp Then
                GetTerminatorRotation = 180
            ElseIf PortMinLeft < PortMaxRight Then
                GetTerminatorRotation = 90
            ElseIf PortMaxRight < PortMinLeft Then
                GetTerminatorRotation = -90
            Else 'Special case (less probable to happen)
                GetTerminatorRotation = 0
            End If

        Else
            ' This branch opens its own transaction and lock, and the Finally block releases both
            ' even when a Return inside the loop skips Commit.
            Dim acTransSym As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try
                Dim PtrIntegerOne As New IntPtr
                Dim PtrIntegerTwo As New IntPtr
                Dim PointCollection As New Point3dCollection
                ' The definition's entities are in block coordinates, so each line's points are
                ' transformed by the reference's BlockTransform before being compared with
                ' Posistion.
                Dim acBlkTblRecToGetPort As BlockTableRecord = acTransSym.GetObject(SymbolblkRef.BlockTableRecord, OpenMode.ForWrite) 'Open the BlockTableRecord with openmode=acForWrite
                For Each ObjId As ObjectId In acBlkTblRecToGetPort
                    Dim acPortLine As DBObject = acTransSym.GetObject(ObjId, OpenMode.ForRead)
                    If TypeOf acPortLine Is Line Then
                        Dim acPortLine2d As Line = acPortLine
                        PointCollection.Clear()
                        ' ExtendArgument extends the definition line, so a port block that touches
                        ' only the line's extension still counts as connected.
                        PortBlockRef.IntersectWith(acPortLine2d, Intersect.ExtendArgument, PointCollection, PtrIntegerOne, PtrIntegerTwo)
                        Dim PortPt1 As Point3d
                        Dim PortPt2 As Point3d
                        Dim PortDirection As Vector3d
                        If PointCollection.Count > 0 Then
                            PortPt2 = acPortLine2d.StartPoint.TransformBy(SymbolblkRef.BlockTransform)
                            PortPt1 = acPortLine2d.EndPoint.TransformBy(SymbolblkRef.BlockTransform)
                            PortDirection = PortPt2.GetVectorTo(PortPt1)
                            Dim Port2DDirection As Vector3d = PortDirection.GetNormal
                            ' A line counts as horizontal when it is parallel to X or its ends
                            ' differ in Y by less than 0.01, which tolerates small drawing
                            ' inaccuracy.
                            If Port2DDirection.IsParallelTo(Vector3d.XAxis) Or Math.Abs(PortPt2.Y - PortPt1.Y) < 0.01 Then 'This is a port which is parallel to X axis
                                ' The end matching Posistion (within 0.01) is the outer terminal.
                                ' The result is 90 only when the other end lies more than 0.05 to
                                ' its right. Example: position (5,0) and other end (8,0) give 5.05
                                ' > 5 and 8 > 5.05, so 90; with the other end at (2,0), the result
                                ' is -90.
                                Dim SlightlyLiftUpYCoordinate As Double = Posistion.X + 0.05
                                If PortPt2.IsEqualTo(Posistion) Or Posistion.DistanceTo(PortPt2) < 0.01 Then 'It is the start point wich is the external termaniter
                                    If SlightlyLiftUpYCoordinate > PortPt2.X And PortPt1.X > SlightlyLiftUpYCoordinate Then 'Available space is on the left side
                                        Return 90
                                    Else
                                        Return -90
                                    End If
                                ElseIf PortPt1.IsEqualTo(Posistion) Or Posistion.DistanceTo(PortPt1) < 0.01 Then 'It is the start point wich is the external termaniter
                                    If SlightlyLiftUpYCoordinate > PortPt1.X And PortPt2.X > SlightlyLiftUpYCoordinate Then 'Available space is on the left side
                                        Return 90
                                    Else
                                        Return -90
                                    End If
                                End If
                            ElseIf Port2DDirection.IsParallelTo(Vector3d.YAxis) Or Math.Abs(PortPt2.X - PortPt1.X) < 0.01 Then 'This is a port which is parallel to Y axis
                                ' Vertical lines follow the same rule on Y: the other end more
                                ' than 0.05 above the terminal gives 180, otherwise 0.
                                Dim SlightlyLiftUpYCoordinate As Double = Posistion.Y + 0.05
                                If PortPt2.IsEqualTo(Posistion) Or Posistion.DistanceTo(PortPt2) < 0.01 Then 'It is the start point wich is the external termaniter
                                    If SlightlyLiftUpYCoordinate > PortPt2.Y And PortPt1.Y > SlightlyLiftUpYCoordinate Then 'Available space is on the left side
                                        Return 180
                                    Else
                                        Return 0
                                    End If
                                ElseIf PortPt1.IsEqualTo(Posistion) Or Posistion.DistanceTo(PortPt1) < 0.01 Then 'It is the start point wich is the external termaniter
                                    If SlightlyLiftUpYCoordinate > PortPt1.Y And PortPt2.Y > SlightlyLiftUpYCoordinate Then 'Available space is on the left side
                                        Return 180
                                    Else
                                        Return 0
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' This point is reached when no line yields a direction. The symbol is then marked
                ' graphically modified and the transaction committed, and the function returns the
                ' default 0 because no value was assigned.
                If Not SymbolblkRef.IsWriteEnabled Then
                    SymbolblkRef.UpgradeOpen()
                End If
                SymbolblkRef.RecordGraphicsModified(True)
                SymbolblkRef.DowngradeOpen()
                acTransSym.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTransSym.Abort()
            Finally
                docLock.Dispose()
                acTransSym.Dispose()
            End Try
        End If
    End Function

    ''' <summary>
    ''' A sub-system reference is preselected and opened with REFEDIT; a plain valid symbol has its
    ''' block opened in the block editor by name. Any other reference does nothing.
    ''' </summary>
    Public Sub EditSymbolInPlace(ByVal SymbolObjID As ObjectId)
        Dim InsertKeywordAtCommandLine As String = String.Empty
        Dim BlockInplaceEditName As String = String.Empty
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            ' The names are only captured inside the transaction; the editing commands are issued
            ' after it is disposed, so no transaction is open while they run.
            Dim acBlkRef As BlockReference = acTrans.GetObject(SymbolObjID, OpenMode.ForRead)
            Dim SymbolHandler As SymbolProperty = New SymbolProperty(acDoc)
            If SymbolHandler.IsValidSubSystem(acBlkRef) Then
                ' REFEDIT below picks up this implied selection as the reference to edit.
                acDoc.Editor.SetImpliedSelection(New ObjectId() {acBlkRef.ObjectId})
                BlockInplaceEditName = acBlkRef.Name
            ElseIf SymbolHandler.IsValidSymbol(acBlkRef) Then
                InsertKeywordAtCommandLine = acBlkRef.Name
            End If
            SymbolHandler = Nothing
            acTrans.Commit()
        Catch Ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        If InsertKeywordAtCommandLine <> String.Empty Then
            ' SendStringToExecute queues the command to run after the current one, and the
            ' trailing carriage return answers the block-name prompt.
            acDoc.SendStringToExecute("_-bedit " & InsertKeywordAtCommandLine & vbCr, True, False, False)
        End If
        If BlockInplaceEditName <> String.Empty Then
            acDoc.Editor.Command("_.-REFEDIT", "_O", "_A", "_N")
        End If
    End Sub

    ''' <summary>
    ''' Entry point for callers that already have the IDs; Nothing returns without any prompt.
    ''' </summary>
    Public Sub MoveSymbol(ByVal SymbolIDs As ObjectIdCollection)
        If SymbolIDs Is Nothing Then Exit Sub
        MoveSelectedSymbol(SymbolIDs)
    End Sub

    ''' <summary>
    ''' The command refreshes the shared acDoc from the active document before selecting, so the
    ''' later steps act on the drawing the user is in. A cancelled selection returns Nothing and
    ''' ends the command.
    ''' </summary>
    <CommandMethod("HyDrawMove")> _
    Public Sub MoveSymbol()
        acDoc = Application.DocumentManager.MdiActiveDocument
        Dim acResMan As RenneRo.ResManager = New RenneRo.ResManager()
        Dim acCommand As CCommand = New CCommand(acDoc)
        Dim ObjectsToBeMoved As ObjectIdCollection = SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, True, True, True, True, acResMan.GetString("SelectSymboltoMove"))
        If ObjectsToBeMoved Is Nothing Then Exit Sub

        MoveSelectedSymbol(ObjectsToBeMoved)
    End Sub

    ''' <summary>
    ''' The caller must have set acDoc. The method does nothing unless a base point or the
    ''' Displacement keyword is given.
    ''' </summary>
    Private Sub MoveSelectedSymbol(ByVal SymbolIDs As ObjectIdCollection)
        Dim acDocEditor As Editor = acDoc.Editor
        Dim PromptPointMove As PromptPointOptions = New PromptPointOptions(vbLf & GetResManagerObject().GetString("SpecifyBasePointOr"))
        PromptPointMove.Keywords.Add(GetResManagerObject().GetString("Displacement"))
        PromptPointMove.Keywords.Default = GetResManagerObject().GetString("Displacement")
        Dim PromptPointResultMove As PromptPointResult = acDocEditor.GetPoint(PromptPointMove)
        If PromptPointResultMove.Status = PromptStatus.OK Or PromptPointResultMove.Status = PromptStatus.Keyword Then
            Dim acDocLock As DocumentLock
            Dim acTrans As Transaction
            ' When the keyword was chosen, this value is not a picked point; the base point is
            ' replaced by the origin further down.
            Dim InsertionPoint As Point3d = PromptPointResultMove.Value
            Utils.PostCommandPrompt()
            acTrans = acDoc.Database.TransactionManager.StartTransaction
            acDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try
                ' The shared guard set is cleared before any part moves, so disks moved by an
                ' earlier command do not block this one.
                AlreadyMovedOrificeDisks = New ObjectIdCollection
                Dim StrMsg As String = GetResManagerObject().GetString("SpecifySecondPointOrUseFirstPointAsDisplacement")
                Dim BasePt As Point3d = PromptPointResultMove.Value
                Dim SymbolPropertyHelper As SymbolProperty = New SymbolProperty(acDoc)
                Dim acBlockRef As BlockReference = Nothing
                Dim acLines As Collection = New Collection
                Dim acBlockRefs As Collection = New Collection
                Dim acEnvelops As Collection = New Collection

                Dim EnvelopRelationshipToSymbol As New Dictionary(Of Polyline, Point3d)
                Dim NormalSymbolInsertion As New Dictionary(Of BlockReference, Point3d)
                Dim StackedSymbolInsertion As New Dictionary(Of BlockReference, Point3d)
                Dim StackedSymbolIDs As New ObjectIdCollection
                ' The first pass only records start positions for the preview. Envelopes and
                ' connectors are treated as polylines keyed to their start points, and everything
                ' else is treated as a block reference. The dictionaries are keyed by object, so a
                ' duplicate ID adds nothing.
                For Each objId As ObjectId In SymbolIDs
                    Dim acEntity As Entity = acTrans.GetObject(objId, OpenMode.ForWrite)
                    If SymbolPropertyHelper.IsEnvelope(acEntity) Or SymbolPropertyHelper.IsHyDrawConnector(acEntity) Then
                        Dim acLine As Polyline = acEntity
                        acEnvelops.Add(acEntity)
                        If Not EnvelopRelationshipToSymbol.ContainsKey(acLine) Then EnvelopRelationshipToSymbol.Add(acLine, acLine.StartPoint)
                    Else
                        acBlockRef = acEntity
                        Dim AllStackedSymbolIDs As New ObjectIdCollection
                        If Not AllStackedSymbolIDs.Contains(objId) Then
                            ' IsStackedSymbols fills StackedSymbolIDs with the whole group, and
                            ' each member's position goes to the stacked dictionary. The selected
                            ' object itself goes to the normal dictionary only if it is not in its
                            ' own group.
                            Dim IsStacked As Boolean = IsStackedSymbols(objId, StackedSymbolIDs)
                            If IsStacked Then
                                For Each StackedObjectID As ObjectId In StackedSymbolIDs
                                    Dim StackedEntity As Entity = acTrans.GetObject(StackedObjectID, OpenMode.ForWrite)
                                    Dim StackedBlockRef As BlockReference = CType(StackedEntity, Autodesk.AutoCAD.DatabaseServices.BlockReference)
                                    If Not StackedSymbolInsertion.ContainsKey(StackedBlockRef) Then StackedSymbolInsertion.Add(StackedBlockRef, StackedBlockRef.Position)
                                    AllStackedSymbolIDs.Add(StackedObjectID)
                                Next
                            End If
                        End If
                        If Not AllStackedSymbolIDs.Contains(objId) Then
                            If Not NormalSymbolInsertion.ContainsKey(acBlockRef) Then NormalSymbolInsertion.Add(acBlockRef, acBlockRef.Position)
                        End If
                    End If
                Next
                ' In displacement mode the base is the origin, so the point entered next is itself
                ' the offset. Example: entering (10,5) moves everything by 10 in X and 5 in Y.
                If PromptPointResultMove.Status = PromptStatus.Keyword Then
                    StrMsg = GetResManagerObject().GetString("SpecifyDisplacement")
                    BasePt = New Point3d(0, 0, 0)
                End If
                Dim AlreadyMovedSymbolsIDs As New ObjectIdCollection
                ' The preview drags the recorded polylines and references from their start
                ' positions. DoGetPoint is true only when a point was accepted, and any other
                ' result aborts the whole move.
                Dim MovingSymbolPreview As SymbolPreview = New SymbolPreview(BasePt, StrMsg, EnvelopRelationshipToSymbol, NormalSymbolInsertion, StackedSymbolInsertion)
                If MovingSymbolPreview.DoGetPoint = True Then
                    InsertionPoint = MovingSymbolPreview.InSertionPoint
                    ' One matrix serves every object. Example: base (2,3) and insertion point
                    ' (7,3) give a displacement of (5,0,0).
                    Dim SnapOnMoveMatrix As Matrix3d = Matrix3d.Displacement(BasePt.GetVectorTo(InsertionPoint))
                    For Each objId As ObjectId In SymbolIDs
                        ' Stack members are recorded once moved, so a member that appears again in
                        ' the selection is skipped; erased members are skipped as well.
                        If Not AlreadyMovedSymbolsIDs.Contains(objId) Then
                            If IsStackedSymbols(objId, StackedSymbolIDs) Then
                                For Each StackedObjectID As ObjectId In StackedSymbolIDs
                                    If Not StackedObjectID.IsErased Then
                                        MoveSelectedSymbolPart(StackedObjectID, SnapOnMoveMatrix, acTrans)
                                        AlreadyMovedSymbolsIDs.Add(StackedObjectID)
                                    End If
                                Next
                            Else
                                MoveSelectedSymbolPart(objId, SnapOnMoveMatrix, acTrans)
                            End If
                        End If
                    Next
                    ' Commit happens only after every part has moved, so a failure midway leaves
                    ' the drawing unchanged.
                    acTrans.Commit()
                Else
                    acTrans.Abort()
                End If
                MovingSymbolPreview = Nothing
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' An AutoCAD error is shown to the user and the whole move is rolled back.
                MsgBox(ex.Message)
                acTrans.Abort()
            Finally
                acDocLock.Dispose()
                acTrans.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the entity's "OrificeDisk" XData holds a real value equal to 1. A missing
    ''' entity or XData, or an AutoCAD error while reading, leaves the result False.
    ''' </summary>
    Private Shared Function IsOrificeDisk(ByVal acTrans As Transaction, ByVal objId As ObjectId) As Boolean
        IsOrificeDisk = False
        Dim ent As Entity
        Try
            ent = acTrans.GetObject(objId, OpenMode.ForRead)
            Dim Data As ResultBuffer = ent.GetXDataForApplication("OrificeDisk")
            If Not Data Is Nothing Then
                For Each orifTv As TypedValue In Data
                    If orifTv.TypeCode = DxfCode.ExtendedDataReal Then
                        If orifTv.Value = 1 Then IsOrificeDisk = True
                    End If
                Next
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

    ''' <summary>
    ''' Moves one entity by Displacement and then updates everything tied to it. The caller owns
    ''' acTrans and commits it. With AfterSplittingLine set, port connections are neither collected
    ''' nor updated.
    ''' </summary>
    Public Shared Sub MoveSelectedSymbolPart(ByVal SymbID As ObjectId, ByVal Displacement As Matrix3d, ByVal acTrans As Transaction, Optional ByVal AfterSplittingLine As Boolean = False)
        ' A disk can be reached both directly and through its symbol, so the shared set ensures
        ' each disk is transformed only once per move.
        If IsOrificeDisk(acTrans, SymbID) Then
            If AlreadyMovedOrificeDisks.Contains(SymbID) Then Exit Sub
            AlreadyMovedOrificeDisks.Add(SymbID)
        End If
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim MovingSymbolBlkRef As BlockReference = Nothing
        Dim ConnectionsIDs As ObjectIdCollection = New ObjectIdCollection
        Dim PortIDs() As ObjectId
        ' Port connections are collected before the transform, while they still match the symbol's
        ' current position. PortIDs stays unset when AfterSplittingLine is true, and the update
        ' step is guarded by the same flag.
        If AfterSplittingLine = False Then IsSymbolPortConnected(SymbID, PortIDs, ConnectionsIDs)
        Dim SymbolEnt As Entity = acTrans.GetObject(SymbID, OpenMode.ForRead)
        ' Upgrading here happens only when the caller opened the entity for read; it is then
        ' downgraded again afterwards.
        Dim WasWriteEnabled As Boolean = SymbolEnt.IsWriteEnabled
        If Not WasWriteEnabled Then SymbolEnt.UpgradeOpen()
        SymbolEnt.TransformBy(Displacement)
        If Not WasWriteEnabled Then SymbolEnt.DowngradeOpen()
        Dim CDocumentSymbolProperty As SymbolProperty = New SymbolProperty(acDoc)
        If CDocumentSymbolProperty.IsEnvelope(SymbolEnt) = False And CDocumentSymbolProperty.IsHyDrawConnector(SymbolEnt) = False Then
            MovingSymbolBlkRef = SymbolEnt
            Dim OldBlockExtents As Extents3d = MovingSymbolBlkRef.GeometryExtentsBestFit
            If CDocumentSymbolProperty.IsPortSymbol(MovingSymbolBlkRef) Then
                UpdateEnvelopeAtPort(acDoc, acTrans, OldBlockExtents, MovingSymbolBlkRef.GeometryExtentsBestFit)
                ' The last ASCII string in the "EnvelopeData" XData is taken as the handle of the
                ' envelope that surrounds the port.
                Dim data As ResultBuffer = MovingSymbolBlkRef.GetXDataForApplication("EnvelopeData")
                Dim EnvelopAllHandler As String = ""
                If Not data Is Nothing Then
                    For Each dataTv As TypedValue In data
                        If dataTv.TypeCode = DxfCode.ExtendedDataAsciiString Then EnvelopAllHandler = CStr(dataTv.Value)
                    Next
                End If
                ' A non-blank value is converted to a Handle and looked up in the database, and
                ' that envelope is redrawn.
                If EnvelopAllHandler.Trim <> "" Then
                    RegenerateEnvelope(acDoc.Database.GetObjectId(False, New Handle(CLng(EnvelopAllHandler)), 0))
                End If
            End If
            ' Terminators are found by the symbol's handle and moved by the same matrix.
            RelocateSymbolTerminators(acDoc, acTrans, SymbolEnt.Handle, Displacement)
        ElseIf CDocumentSymbolProperty.IsHyDrawConnector(SymbolEnt) Then
            ' Moving a connector only needs its location text refreshed.
            Dim HyDrawConnectProperty2 As HyDrawCAD_Connections.ConnectionProperties = New HyDrawCAD_Connections.ConnectionProperties(acDoc)
            HyDrawConnectProperty2.UpdateLocationDisplayText(SymbolEnt, acTrans)
            HyDrawConnectProperty2 = Nothing
        Else
            ' What remains here is an envelope, whose text is shifted by the same displacement.
            CDocumentSymbolProperty.RelocateEnvelopeText(SymbolEnt, Displacement, acTrans)
        End If
        ' Balloons follow every kind of entity, while the design-note icon only follows block
        ' references.
        CDocumentSymbolProperty.RelocateBalloons(SymbolEnt, Displacement, acTrans)
        If MovingSymbolBlkRef IsNot Nothing Then HelperClass.RelocateDesignNoteIcon(acTrans, MovingSymbolBlkRef, Displacement)
        ' Connections are only touched when the earlier scan found some.
        If AfterSplittingLine = False And ConnectionsIDs.Count > 0 Then UpdateConnectionNearSymbol(acDoc, SymbolEnt.ObjectId, PortIDs, ConnectionsIDs)
        RelocateOrificeDisk(acDoc, acTrans, SymbolEnt, Displacement, CDocumentSymbolProperty)
        CDocumentSymbolProperty = Nothing
    End Sub

    ''' <summary>
    ''' Forces the envelope to redraw by marking its graphics modified. When called during a move,
    ''' this transaction is nested inside the caller's open one. Any error aborts it silently.
    ''' </summary>
    Public Shared Sub RegenerateEnvelope(ByVal EnvObjectID As ObjectId)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim acEnt As Entity = acTrans.GetObject(EnvObjectID, OpenMode.ForRead)
            acEnt.UpgradeOpen()
            acEnt.RecordGraphicsModified(True)
            acEnt.DowngradeOpen()
            acTrans.Commit()
        Catch
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Sub

End Class
