' Mirrors selected symbol block references in the active drawing, either horizontally (about a
' vertical axis) or vertically (about a horizontal axis). MirrorSymbols opens one transaction and
' a document lock, mirrors each stack of stacked symbols only once, and passes every block to
' MirrorPartFunction. For subsystem blocks, MirrorPartFunction gives the reference its own copy of
' the block definition. It then reflects the definition's children in block coordinates using
' TranslateChildEntity or a mirror matrix, shifts the reference so its extents centre stays in
' place, and regenerates it through RegenSingleEntity. Other symbols go to external mirror
' routines, and afterwards orifice disks, balloons, terminators and design-note items are moved to
' follow. MirrorSubSystemChildEntity separately mirrors port-name attributes and texts in place
' about their own centres.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_Connections
Imports GartaLix
Imports ValnoNex
Imports HyDrawCAD_InsertSymbol
Imports RenneRo

Partial Public Class CCommand
    ''' <summary>
    ''' Works on the first level of blkRef's definition: each non-blank port-name attribute of a
    ''' nested block reference and each non-empty DBText is mirrored about a line through its own
    ''' extents centre, so it stays within the same box.
    ''' </summary>
    Public Sub MirrorSubSystemChildEntity(ByVal acTrans As Transaction, ByVal blkRef As BlockReference, ByVal IsFlipHorizontal As Boolean, ByVal ParentblkRef As BlockReference, ByVal RotationAngle As Double)
        Dim btr As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        Dim btrEnum As BlockTableRecordEnumerator

        ' When the definition has references, it is copied: Wblock writes it to a temporary
        ' database, Insert brings it back as a new definition, and blkRef is pointed at the copy
        ' so the edits below don't reach other references sharing the original.
        If (btr.GetBlockReferenceIds(True, False).Count > 0) Then
            Dim acWorkDb As Database = acDoc.Database.Wblock(btr.ObjectId)
            Dim bBtrId As ObjectId = acDoc.Database.Insert(String.Empty, acWorkDb, True)
            blkRef.BlockTableRecord = bBtrId
            btr = acTrans.GetObject(bBtrId, OpenMode.ForWrite)
            ' A fresh GUID name keeps the copied definition from clashing with any existing block
            ' name.
            btr.Name = Guid.NewGuid.ToString
            acWorkDb.Dispose()
        End If

        btr.UpgradeOpen()
        btrEnum = btr.GetEnumerator

        While (btrEnum.MoveNext)
            Dim ent As Entity = acTrans.GetObject(btrEnum.Current, OpenMode.ForRead)
            If TypeOf (ent) Is BlockReference Then
                Dim oBlkRef As BlockReference = ent
                Dim blkAttcol As AttributeCollection = oBlkRef.AttributeCollection

                For Each attobjid As ObjectId In blkAttcol
                    Dim AttribRef As AttributeReference = acTrans.GetObject(attobjid, OpenMode.ForRead)
                    ' Only attributes tagged SymbolPortNameTag with non-blank text are touched;
                    ' all other attributes keep their place.
                    If AttribRef.Tag = SymbolPortNameTag Then
                        If AttribRef.TextString.Trim <> String.Empty Then
                            AttribRef.UpgradeOpen()
                            Dim MaxPt As Point3d = AttribRef.GeometricExtents.MaxPoint
                            Dim MinPt As Point3d = AttribRef.GeometricExtents.MinPoint
                            ' TextPos is the extents centre; for example, Min (2,4) and Max (6,5)
                            ' give (4,4.5).
                            Dim TextPos As New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0.0)

                            ' The axis is chosen by exact comparison: on a horizontal flip, a
                            ' rotation of ±90 or ±270 picks a horizontal line through the centre
                            ' and any other value (such as 0, 180 or 89.9) picks a vertical line.
                            ' Without the horizontal flip, the choice is the reverse.
                            If IsFlipHorizontal Then
                                If RotationAngle = -90.0 Or RotationAngle = -270.0 Or RotationAngle = 90.0 Or RotationAngle = 270.0 Then
                                    Dim vMirror1 As New Point3d(MinPt.X, TextPos.Y, 0.0)
                                    Dim vMirror2 As New Point3d(MaxPt.X, TextPos.Y, 0.0)

                                    Dim MIrrorMatrix1 As Matrix3d = Matrix3d.Mirroring(New Line3d(vMirror1, vMirror2))
                                    AttribRef.TransformBy(MIrrorMatrix1)
                                Else
                                    ' With centre (4,4.5) and extents Y from 4 to 5, the line runs
                                    ' from (4,5) to (4,4), i.e. x = 4, so left and right swap
                                    ' inside the same box.
                                    Dim vMirror11 As New Point3d(TextPos.X, MaxPt.Y, 0.0)
                                    Dim vMirror12 As New Point3d(TextPos.X, MinPt.Y, 0.0)
                                    Dim MIrrorMatrix2 As Matrix3d = Matrix3d.Mirroring(New Line3d(vMirror11, vMirror12))
                                    AttribRef.TransformBy(MIrrorMatrix2)

                                End If
                            Else
                                If RotationAngle = -90.0 Or RotationAngle = -270.0 Or RotationAngle = 90.0 Or RotationAngle = 270.0 Then
                                    Dim vMirror111 As New Point3d(TextPos.X, MaxPt.Y, 0.0)
                                    Dim vMirror112 As New Point3d(TextPos.X, MinPt.Y, 0.0)
                                    Dim MIrrorMatrix21 As Matrix3d = Matrix3d.Mirroring(New Line3d(vMirror111, vMirror112))
                                    AttribRef.TransformBy(MIrrorMatrix21)
                                Else
                                    Dim vMirror1 As New Point3d(MinPt.X, TextPos.Y, 0.0)
                                    Dim vMirror2 As New Point3d(MaxPt.X, TextPos.Y, 0.0)
                                    Dim MIrrorMatrix1 As Matrix3d = Matrix3d.Mirroring(New Line3d(vMirror1, vMirror2))
                                    AttribRef.TransformBy(MIrrorMatrix1)
                                End If
                            End If
                        End If
                    End If
                Next
            ElseIf TypeOf (ent) Is DBText Then
                ent.UpgradeOpen()
                Dim txt As DBText = ent
                If txt.TextString <> String.Empty Then
                    ' Reading GeometricExtents can raise an AutoCAD exception; it is caught and
                    ' ignored, so such a text is left unmirrored and the loop continues.
                    Try
                        Dim MaxPt As Point3d = txt.GeometricExtents.MaxPoint
                        Dim MinPt As Point3d = txt.GeometricExtents.MinPoint
                        Dim TextPos As New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0.0)

                        If IsFlipHorizontal Then
                            If RotationAngle = -90.0 Or RotationAngle = -270.0 Or RotationAngle = 90.0 Or RotationAngle = 270.0 Then
                                Dim vMirror1 As New Point3d(MinPt.X, TextPos.Y, 0.0)
                                Dim vMirror2 As New Point3d(MaxPt.X, TextPos.Y, 0.0)
                                Dim MIrrorMatrix1 As Matrix3d = Matrix3d.Mirroring(New Line3d(vMirror1, vMirror2))
                                txt.TransformBy(MIrrorMatrix1)
                            Else
                                Dim vMirror11 As New Point3d(TextPos.X, MaxPt.Y, 0.0)
                                Dim vMirror12 As New Point3d(TextPos.X, MinPt.Y, 0.0)
                                Dim MIrrorMatrix2 As Matrix3d = Matrix3d.Mirroring(New Line3d(vMirror11, vMirror12))
                                txt.TransformBy(MIrrorMatrix2)

                            End If
                        Else
                            If RotationAngle = -90.0 Or RotationAngle = -270.0 Or RotationAngle = 90.0 Or RotationAngle = 270.0 Then
                                Dim vMirror111 As New Point3d(TextPos.X, MaxPt.Y, 0.0)
                                Dim vMirror112 As New Point3d(TextPos.X, MinPt.Y, 0.0)
                                Dim MIrrorMatrix21 As Matrix3d = Matrix3d.Mirroring(New Line3d(vMirror111, vMirror112))
                                txt.TransformBy(MIrrorMatrix21)

                            Else
                                Dim vMirror1 As New Point3d(MinPt.X, TextPos.Y, 0.0)
                                Dim vMirror2 As New Point3d(MaxPt.X, TextPos.Y, 0.0)
                                Dim MIrrorMatrix1 As Matrix3d = Matrix3d.Mirroring(New Line3d(vMirror1, vMirror2))
                                txt.TransformBy(MIrrorMatrix1)
                            End If
                        End If

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                    End Try
                End If
            End If
        End While
    End Sub
    ''' <summary>
    ''' Everything runs in one transaction, so the whole selection is committed together.
    ''' </summary>
    Public Sub MirrorSymbols(ByVal SymbolsObjID As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection, ByVal FlipHorizontal As Boolean)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim acDocLck As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim lst As New ObjectIdCollection
            For Each objID As ObjectId In SymbolsObjID
                Dim acEnt As Entity = acTrans.GetObject(objID, OpenMode.ForRead)
                If TypeOf (acEnt) Is BlockReference Then
                    ' Stacked symbols are mirrored as a group through IsStackedSymbols instead of
                    ' one by one.
                    If IsStacked(acEnt.ObjectId) Then
                        Dim lstForConnm As New ObjectIdCollection
                        Dim i As Integer

                        ' lst records each stack member already mirrored, so when two members of
                        ' the same stack are selected, the stack is flipped only once.
                        If Not lst.Contains(objID) Then
                            If IsStackedSymbols(objID, lstForConnm, i) Then
                                For Each restObjID As ObjectId In lstForConnm
                                    acEnt = acTrans.GetObject(restObjID, OpenMode.ForRead)
                                    ' IsStack = True sends non-subsystem members to
                                    ' MyMirrorstackedSymbol rather than the single-symbol mirror.
                                    MirrorPartFunction(acTrans, acEnt, FlipHorizontal, True)
                                    lst.Add(restObjID)
                                Next
                            End If
                        End If
                    Else
                        MirrorPartFunction(acTrans, acEnt, FlipHorizontal, False)
                    End If
                End If
            Next
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are aborted here and rethrown; any other exception
            ' leaves through Finally, where disposing the uncommitted transaction rolls it back.
            acTrans.Abort()
            Throw
        Finally
            ' The lock is released before the transaction is disposed.
            acDocLck.Dispose()
            acTrans.Dispose()
        End Try

    End Sub
    Public Sub MirrorPartFunction(ByVal acTrans As Transaction, ByVal ParentBlkRef As BlockReference, ByVal FlipHorizontal As Boolean, ByVal IsStack As Boolean)
        ' Jumping references are skipped completely, including balloons and terminators.
        If oSymbolProperty.IsHyDrawJumpingReference(ParentBlkRef) = False Then
            Dim matrix As Matrix3d
            Dim Orifice_BlkRef As BlockReference = Nothing
            ' GetDesignNote returns the manual-exit flag and may fill Orifice_BlkRef; both are
            ' used at the end of this method.
            Dim IsManualExit As Boolean = GetDesignNote(acTrans, ParentBlkRef, Orifice_BlkRef)
            Dim OrificeDiskBlkRef As BlockReference = GetOrificeDiskBlock(acDoc, acTrans, ParentBlkRef)

            ' The orifice matrix mirrors about the parent's best-fit extents centreline in world
            ' coordinates. For Min (0,0) and Max (10,4), a horizontal flip uses x = 5 from (5,4)
            ' to (5,0); otherwise it uses y = 2 from (0,2) to (10,2).
            If OrificeDiskBlkRef Is Nothing = False Then
                Dim MaxPt As Point3d = ParentBlkRef.GeometryExtentsBestFit.MaxPoint
                Dim MinPt As Point3d = ParentBlkRef.GeometryExtentsBestFit.MinPoint
                If FlipHorizontal = True Then
                    Dim StartPoint As New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MaxPt.Y, 0.0)
                    Dim Endpoint As New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MinPt.Y, 0.0)
                    Dim MirrorLine As Line3d = New Line3d(StartPoint, Endpoint)

                    matrix = Matrix3d.Mirroring(New Line3d(StartPoint, Endpoint))

                Else
                    Dim StartPoint As New Point3d(MinPt.X, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0.0)
                    Dim Endpoint As New Point3d(MaxPt.X, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0.0)
                    matrix = Matrix3d.Mirroring(New Line3d(StartPoint, Endpoint))
                End If
            End If
            ' Saved before matrix is reassigned in the subsystem branch; it is used only when an
            ' orifice disk was found.
            Dim OrificeMatrix As Matrix3d = matrix

            If oSymbolProperty.IsValidSubSystem(ParentBlkRef) Then
                Dim FlippededPosition As Point3d
                Dim AttribCol As AttributeCollection

                ' The extents are read before any change so that pCenter can restore the block's
                ' visual centre at the end.
                Dim MinPt As Point3d = ParentBlkRef.GeometryExtentsBestFit.MinPoint
                Dim MaxPt As Point3d = ParentBlkRef.GeometryExtentsBestFit.MaxPoint

                Dim pCenter As New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0.0)

                'for removing block duplication issue
                ParentBlkRef.UpgradeOpen()
                ' The same private-copy step as in MirrorSubSystemChildEntity, so the child edits
                ' below affect only this reference.
                Dim btr As BlockTableRecord = acTrans.GetObject(ParentBlkRef.BlockTableRecord, OpenMode.ForWrite)
                If (btr.GetBlockReferenceIds(True, False).Count > 0) Then
                    Dim acWorkDb As Database = acDoc.Database.Wblock(btr.ObjectId)
                    Dim bBtrId As ObjectId = acDoc.Database.Insert(String.Empty, acWorkDb, True)
                    ParentBlkRef.BlockTableRecord = bBtrId
                    btr = acTrans.GetObject(bBtrId, OpenMode.ForWrite)
                    btr.Name = Guid.NewGuid.ToString
                    acWorkDb.Dispose()
                End If

                Dim btrEnum2 As BlockTableRecordEnumerator
                Dim StartPoint As Point3d
                Dim Endpoint As Point3d

                ' StartPoint is a world-space extents point passed to RelocateSolenoidIDS.
                ' Endpoint serves as TranslateChildEntity's base point in block coordinates:
                ' (0,1,0) reflects about x = 0 and (1,0,0) reflects about y = 0.
                If FlipHorizontal = True Then
                    StartPoint = New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MinPt.Y, 0.0)

                    Endpoint = New Point3d(0, 1, 0)

                    ' Reassigns matrix as a mirror about an axis through the block origin, because
                    ' children are in block-definition coordinates. For a subsystem with an
                    ' orifice disk, NewOrificeFlip later receives the extents-based one built
                    ' above, kept in OrificeMatrix.
                    matrix = Matrix3d.Mirroring(New Line3d(New Point3d, New Point3d(0, 1, 0)))

                Else
                    StartPoint = New Point3d(MinPt.X, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0.0)
                    Endpoint = New Point3d(1, 0, 0)
                    matrix = Matrix3d.Mirroring(New Line3d(New Point3d, New Point3d(1, 0, 0)))
                End If

                ' The definition is reopened through ParentBlkRef.BlockTableRecord so the
                ' enumeration walks the copy, if one was made.
                Dim btrRead As BlockTableRecord = acTrans.GetObject(ParentBlkRef.BlockTableRecord, OpenMode.ForRead)
                btrEnum2 = btrRead.GetEnumerator
                While (btrEnum2.MoveNext)
                    Dim ent As Entity = acTrans.GetObject(btrEnum2.Current, OpenMode.ForWrite)
                    If TypeOf (ent) Is BlockReference Then
                        Dim oBlkRef As BlockReference = ent

                        ' Nested blocks are not reflected by matrix. Their insertion point is
                        ' mirrored by TranslateChildEntity, their content by MyMirrorSymbol, and
                        ' then they are moved by displacement.
                        FlippededPosition = TranslateChildEntity(Endpoint, FlipHorizontal, oBlkRef.Position)
                        Dim itembe As Boolean = False
                        MyMirrorSymbol(oBlkRef.ObjectId, FlipHorizontal, itembe)
                        Dim blkAttcol As AttributeCollection = oBlkRef.AttributeCollection
                        Dim oColTexpos As New Dictionary(Of ObjectId, Point3d)
                        ' If itembe is True after MyMirrorSymbol, attribute text positions are
                        ' recorded before the move and restored afterwards, so those texts do not
                        ' travel with the displacement.
                        If itembe Then
                            oColTexpos = GetTextPosBeforeFlip(blkAttcol, acTrans)
                        End If
                        ' For example, with a horizontal flip, position (3,2) maps to (-3,2),
                        ' giving a displacement of (-6,0).
                        Dim matrix2 As Matrix3d = Matrix3d.Displacement(oBlkRef.Position.GetVectorTo(FlippededPosition))

                        oBlkRef.TransformBy(matrix2)
                        If itembe Then
                            SetTextPosAfterFlip(blkAttcol, oColTexpos, acTrans)

                        End If
                    Else

                        If TypeOf (ent) Is AttributeDefinition Then
                            Dim attDef As AttributeDefinition = CType(ent, AttributeDefinition)
                            ' Attribute definitions are repositioned by TranslateItemidINBE with
                            ' the same base point.
                            TranslateItemidINBE(attDef, FlipHorizontal, Endpoint)
                        ElseIf TypeOf (ent) Is DBText Then
                            Dim oText As DBText = ent
                            ' Texts are moved rather than reflected, so they still read normally.
                            ' The extents centre goes to its mirror image and Position shifts by
                            ' the same vector; for example, centre (4,1) goes to (-4,1), moving
                            ' Position by (-8,0).
                            If oText.TextString <> "" Then
                                Dim MaxPt2 As Point3d = oText.GeometricExtents.MaxPoint
                                Dim MinPt2 As Point3d = oText.GeometricExtents.MinPoint
                                Dim TextPos As New Point3d(MinPt2.X + (MaxPt2.X - MinPt2.X) / 2, MinPt2.Y + (MaxPt2.Y - MinPt2.Y) / 2, 0.0)
                                Dim retPnt = TranslateChildEntity(Endpoint, FlipHorizontal, TextPos)
                                Dim mx As Matrix3d = Matrix3d.Displacement(TextPos.GetVectorTo(retPnt))
                                oText.Position = oText.Position.TransformBy(mx)
                            End If
                        ElseIf TypeOf (ent) Is MText Then

                        Else
                            ' All remaining entity types, such as lines and arcs, are reflected by
                            ' the origin-axis mirror matrix. MText falls into the empty branch
                            ' above and is left as it was.
                            ent.TransformBy(matrix)
                        End If
                    End If
                End While
                'relocate the solenoid IDS
                AttribCol = ParentBlkRef.AttributeCollection
                ' Solenoid IDs on the parent's attributes are relocated using the extents point
                ' taken before mirroring.
                RelocateSolenoidIDS(acTrans, StartPoint, FlipHorizontal, AttribCol)
                MaxPt = ParentBlkRef.GeometryExtentsBestFit.MaxPoint
                MinPt = ParentBlkRef.GeometryExtentsBestFit.MinPoint
                Dim center2 As New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0.0)
                ' Recentres the parent: if the old centre was (10,5) and the mirrored content now
                ' centres at (12,5), the position moves by (-2,0).
                Dim FMatrix As Matrix3d = Matrix3d.Displacement(center2.GetVectorTo(pCenter))
                ParentBlkRef.Position = ParentBlkRef.Position.TransformBy(FMatrix)
                ' A reference's Name is its definition's name, so after copying this is the GUID
                ' name.
                RegenSingleEntity(ParentBlkRef.Name)
            Else
                If IsStack Then
                    MyMirrorstackedSymbol(ParentBlkRef.ObjectId, FlipHorizontal)
                Else
                    ' Late-bound call through reflection; Type.GetType with throwOnError = True
                    ' throws if the type or assembly cannot be loaded.
                    Activator.CreateInstance(Type.GetType("HyDrawCAD_InsertSymbol.CInsertSymbol, HyDrawCADInsertSymbol", True)).MyMirrorSymbol(ParentBlkRef.ObjectId, FlipHorizontal)
                End If
            End If
            ' Balloons and terminators are updated for both subsystem and ordinary symbols.
            oSymbolProperty.ReLocateSymbolsBalloons(acTrans, ParentBlkRef)
            UpdateSymbolTerminater(acDoc, acTrans, ParentBlkRef)


            If OrificeDiskBlkRef Is Nothing = False Then
                ' The disk uses the world-space extents matrix saved in OrificeMatrix, not the
                ' origin-axis matrix used for children.
                NewOrificeFlip(acTrans, OrificeDiskBlkRef, OrificeMatrix, FlipHorizontal)
            End If
            If IsManualExit Then
                If Not Orifice_BlkRef Is Nothing Then
                    Dim acrifice_BlkRef As BlockReference = ParentBlkRef
                    Dim oSettings As Settings = CUtility.ReadData(acDoc)
                    Dim points As Point3d, Os As ObjectId
                    GetDesignNoteGeometryData(Os, points, "ITEM#", ParentBlkRef, acTrans)
                    Dim newPPnt As Point3d
                    ' The offset above the ITEM# point depends on the drawing unit setting.
                    If oSettings.DrawingUnit = Settings.EnumUnitType.kMetric Then
                        newPPnt = New Point3d(points.X, points.Y + 0.152, points.Z)
                    Else
                        newPPnt = New Point3d(points.X, points.Y + 3.4, points.Z)
                    End If
                    ' The inverse BlockTransform converts the world point into the parent's
                    ' definition coordinates, where Orifice_BlkRef's position is set; its rotation
                    ' is then reset to 0.
                    newPPnt = newPPnt.TransformBy(acrifice_BlkRef.BlockTransform.Inverse)
                    Orifice_BlkRef.Position = newPPnt
                    Orifice_BlkRef.Rotation = 0.0R

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Publishes the block name in the document's UserData only for the duration of one Regen, so
    ''' code running during that regen can read it.
    ''' </summary>
    Private Sub RegenSingleEntity(ByVal blkrefName As String)
        Try

            ' UserData is a Hashtable, and Add throws on an existing key, so any stale entry is
            ' removed first.
            If acDoc.UserData.ContainsKey("ModifiedBlockName") Then
                acDoc.UserData.Remove("ModifiedBlockName")
            End If
            acDoc.UserData.Add("ModifiedBlockName", blkrefName)

            acDoc.Editor.Regen()
        Catch ex As System.Exception
        Finally
            ' The key is removed even when Regen fails, and the exception is swallowed.
            acDoc.UserData.Remove("ModifiedBlockName")
        End Try
    End Sub
    ''' <summary>
    ''' Reflects insertpt across the vertical line x = BasePoint.X on a horizontal flip, or across
    ''' the horizontal line y = BasePoint.Y otherwise; Z is always set to 0. With base X = 0, X = -3
    ''' maps to 3 and X = 5 maps to -5.
    ''' </summary>
    Private Function TranslateChildEntity(ByVal BasePoint As Point3d, ByVal FlipHorizontal As Boolean, ByVal insertpt As Point3d) As Point3d
        If FlipHorizontal = True Then
            If insertpt.X < BasePoint.X Then
                Dim basediff As Double = Math.Abs(Math.Abs(BasePoint.X) - Math.Abs(insertpt.X))
                Dim ChildPoint As New Point3d(BasePoint.X + basediff, insertpt.Y, 0.0)
                Return ChildPoint
            Else
                Dim basediff As Double = Math.Abs(Math.Abs(insertpt.X) - Math.Abs(BasePoint.X))
                Dim ChildPoint As New Point3d(BasePoint.X - basediff, insertpt.Y, 0.0)

                Return ChildPoint
            End If
        Else
            ' With base Y = 0, Y = 2 maps to -2. A point exactly on the base line takes the Else
            ' branch with a difference of 0 and stays where it is.
            If insertpt.Y > BasePoint.Y Then
                Dim basediff As Double = Math.Abs(Math.Abs(insertpt.Y) - Math.Abs(BasePoint.Y))
                Dim RChildPoint As New Point3d(insertpt.X, BasePoint.Y - basediff, 0.0)

                Return RChildPoint
            Else
                Dim basediff As Double = Math.Abs(Math.Abs(BasePoint.Y) - Math.Abs(insertpt.Y))
                Dim RChildPoint As New Point3d(insertpt.X, BasePoint.Y + basediff, 0.0)
                Return RChildPoint
            End If
        End If

    End Function

End Class
