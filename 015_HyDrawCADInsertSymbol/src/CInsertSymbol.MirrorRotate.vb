' Mirrors or rotates an inserted symbol by rewriting the entities inside its block definition; the
' block reference's own transform is left unchanged. When the definition has references, each
' routine first copies it into a new GUID-named record attached to this reference. It then
' transforms every entity about the definition origin and corrects text so it stays readable.
' MyMirrorSymbol owns its transaction and lock, moves attribute definitions through
' TranslateItemidINBE and then shifts the reference's attributes to mirrored world positions.
' MyRotateSymbol runs inside the caller's transaction and hands the world rotation to relocation
' helpers, and IsSubSystem switches on extra handling for nested "Port" blocks.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports DSIX = HyDrawCAD_DataInterface.DataService
Imports HyDrawSystem
Imports Autodesk.AutoCAD.ApplicationServices

Imports HyDrawCAD_InsertSymbol.SetCrossSectionLayer
Imports HyDrawCAD_InsertSymbol.ConvertDynamicBlock
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class CInsertSymbol

    ''' <summary>
    ''' FlipHorizontal true reflects across the definition's Y axis (x becomes -x); false reflects
    ''' across its X axis (y becomes -y). The whole edit commits or aborts as one transaction.
    ''' </summary>
    Public Sub MyMirrorSymbol(ByVal SymbolObjID As ObjectId, ByVal FlipHorizontal As Boolean)

        Dim M3dItem As Matrix3d
        Dim acTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction()
        ' The lock is taken after the transaction starts and is released after it in Finally, so
        ' the database stays locked until the transaction is disposed.
        Dim oDocLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try

            Dim blkref As BlockReference = acTrans.GetObject(SymbolObjID, OpenMode.ForWrite)
            Dim blkRecord As BlockTableRecord = acTrans.GetObject(blkref.BlockTableRecord, OpenMode.ForWrite)
            Dim blockCurrentEncPos As Point3d
            Dim pMMove As Point3d
            Dim InsertionPosition As Point3d
            Dim DefaultBasePoint As Point3d
            Dim DefaultBasePoint_Vector As Point3d
            Dim PctExt As Extents3d

            Dim EncPos As Point3d = blkref.GeometryExtentsBestFit.MaxPoint
            Dim EncPos_go As Point3d = blkref.GeometryExtentsBestFit.MinPoint
            blockCurrentEncPos = New Point3d((EncPos_go.X) + ((EncPos.X - EncPos_go.X) / 2), ((EncPos_go.Y) + ((EncPos.Y - EncPos_go.Y) / 2)), 0)
            Dim M3d As Matrix3d

            ' M3d's mirror line passes through the definition origin, not the symbol's extents.
            ' The vector point passed on to TranslateItemidINBE has X = 0 for a horizontal flip
            ' and Y = 0 for a vertical one, so attribute definitions reflect about the same axis.
            If FlipHorizontal = True Then
                DefaultBasePoint = New Point3d(EncPos_go.X + ((EncPos.X - EncPos_go.X) / 2), EncPos_go.Y, 0)
                DefaultBasePoint_Vector = New Point3d(0, 1, 0)
                M3d = Matrix3d.Mirroring(New Line3d(New Point3d(), New Point3d(0, 1, 0)))
            Else
                DefaultBasePoint = New Point3d(EncPos_go.X, EncPos_go.Y + ((EncPos.Y - EncPos_go.Y) / 2), 0)
                DefaultBasePoint_Vector = New Point3d(1, 0, 0)
                M3d = Matrix3d.Mirroring(New Line3d(New Point3d(), New Point3d(1, 0, 0)))
            End If

            oSymbolProperty = New SymbolProperty(oDocument)

            ' The count includes this reference, so any referenced definition is written out and
            ' reinserted as a copy. The reference is repointed to the copy and given a unique
            ' name, so the edits below touch the copy and not a definition that other symbols
            ' share.
            If blkRecord.GetBlockReferenceIds(True, False).Count > 0 Then
                Dim objblk As Database = oDocument.Database.Wblock(blkRecord.ObjectId)
                Dim newblk As ObjectId = oDocument.Database.Insert("", objblk, True)
                blkref.BlockTableRecord = newblk
                blkRecord = acTrans.GetObject(newblk, OpenMode.ForWrite)
                blkRecord.Name = Guid.NewGuid.ToString()
                objblk.Dispose()
            End If
            Dim DoubleWall As Boolean = False
            ' For pumps, nested blocks whose name contains "HyDrawDesignNotes" are mirrored with
            ' everything else. Otherwise those notes keep their original placement.
            If oSymbolProperty.ISPump(blkref) Then
                DoubleWall = True
            End If
            For Each objId As ObjectId In blkRecord
                Dim ent As Entity = acTrans.GetObject(objId, OpenMode.ForWrite)
                ' Attribute definitions are never passed through M3d; TranslateItemidINBE later
                ' moves only their alignment point, so their text is not reflected.
                If DoubleWall Then
                    If TypeOf ent Is BlockReference Then
                        ent.TransformBy(M3d)
                    Else
                        If TypeOf ent Is AttributeDefinition Then
                        Else

                            ent.TransformBy(M3d)
                        End If
                    End If

                Else
                    If TypeOf ent Is BlockReference Then
                        Dim Blkrfn As BlockReference = ent
                        If Blkrfn.Name.Contains("HyDrawDesignNotes") = False Then
                            ent.TransformBy(M3d)
                        End If
                    Else
                        If TypeOf ent Is AttributeDefinition Then
                        Else
                            ent.TransformBy(M3d)
                        End If
                    End If
                End If
                ' M3dItem is a mirror line through the centre of the entity's already-mirrored
                ' extents: a vertical line for a horizontal flip, a horizontal line otherwise.
                ' Applying it to text reflects the text in place, which undoes the reversed
                ' reading while keeping its new location. If the extents throw, M3dItem keeps its
                ' value from an earlier entity.
                Try
                    PctExt = ent.GeometricExtents
                    If FlipHorizontal Then
                        pMMove = New Point3d((PctExt.MinPoint.X) + ((PctExt.MaxPoint.X - PctExt.MinPoint.X) / 2), PctExt.MinPoint.Y, 0)
                        InsertionPosition = New Point3d(pMMove.X, PctExt.MaxPoint.Y, 0)
                    Else
                        pMMove = New Point3d((PctExt.MinPoint.X), (PctExt.MinPoint.Y) + ((PctExt.MaxPoint.Y - PctExt.MinPoint.Y) / 2), 0)
                        InsertionPosition = New Point3d(PctExt.MaxPoint.X, pMMove.Y, 0)
                    End If
                    M3dItem = Matrix3d.Mirroring(New Line3d(pMMove, InsertionPosition))
                Catch ex As Exception
                End Try
                If IsSubSystem Then
                    If TypeOf ent Is BlockReference Then
                        Dim bt As BlockReference = ent
                        Dim symbolname As String = ""
                        ' A dynamic block reference's own name can differ from its dynamic
                        ' definition's name, so the definition's name is used when testing for
                        ' "Port".
                        If bt.IsDynamicBlock Then

                            Dim dynamicBlock As BlockTableRecord = acTrans.GetObject(bt.DynamicBlockTableRecord, OpenMode.ForRead)
                            symbolname = dynamicBlock.Name

                        Else

                            symbolname = bt.Name
                        End If
                        If symbolname.Equals("Port") Then
                            For Each it As ObjectId In bt.AttributeCollection
                                Dim HyAttf As AttributeReference = acTrans.GetObject(it, OpenMode.ForWrite)
                                If HyAttf.TextString.Trim <> String.Empty Then
                                    Try
                                        Dim pctextent As Extents3d = HyAttf.GeometricExtents
                                        ' Each non-blank attribute of a nested Port is mirrored in
                                        ' place. Its alignment point is then replaced with the
                                        ' value GetLocationAfterReset returns from the old point
                                        ' and the extents before and after. Any failure leaves
                                        ' that attribute as it is.
                                        HyAttf.TransformBy(M3dItem)
                                        HyAttf.AlignmentPoint = GetLocationAfterReset(HyAttf.AlignmentPoint, pctextent, HyAttf.GeometricExtents)
                                    Catch ex As Exception

                                    End Try
                                End If
                            Next
                        End If
                    End If
                End If
                ' Attribute definitions are handled here rather than by M3d. Non-blank DBText,
                ' already mirrored by M3d, is mirrored again by M3dItem and its position is reset
                ' from the before and after extents.
                If TypeOf ent Is AttributeDefinition Then
                    Dim attdef As AttributeDefinition = ent
                    TranslateItemidINBE(attdef, FlipHorizontal, DefaultBasePoint_Vector)
                Else
                    If TypeOf ent Is DBText Then
                        Dim dbt As DBText = ent
                        If dbt.TextString.Trim <> String.Empty Then
                            Try
                                Dim pctextent As Extents3d = dbt.GeometricExtents
                                dbt.TransformBy(M3dItem)
                                dbt.Position = GetLocationAfterReset(dbt.Position, pctextent, dbt.GeometricExtents)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If

            Next
            ' M3d is rebuilt as a world-space mirror line through the insertion point, because
            ' attribute references live in drawing coordinates, not definition coordinates.
            If FlipHorizontal Then
                M3d = Matrix3d.Mirroring(New Line3d(blkref.Position, New Point3d(blkref.Position.X, blkref.Position.Y + 1, 0)))
            Else
                M3d = Matrix3d.Mirroring(New Line3d(blkref.Position, New Point3d(blkref.Position.X + 1, blkref.Position.Y, 0)))
            End If
            For Each objid As ObjectId In blkref.AttributeCollection
                Dim refItem1 As AttributeReference = acTrans.GetObject(objid, OpenMode.ForWrite)
                If refItem1.TextString.Trim <> String.Empty Then

                    Dim PointMax As Point3d = refItem1.GeometricExtents.MaxPoint
                    Dim PointMin As Point3d = refItem1.GeometricExtents.MinPoint
                    Dim blockCurrentEncPos_Item As Point3d = New Point3d((PointMin.X) + ((PointMax.X - PointMin.X) / 2), ((PointMin.Y) + ((PointMax.Y - PointMin.Y) / 2)), 0)
                    Dim ptdumy As Point3d = blockCurrentEncPos_Item.TransformBy(M3d)

                    ' Only the centre of each attribute is reflected, and the attribute is moved
                    ' by a pure displacement, so its text is not mirrored. Example: insertion at
                    ' (10,0), attribute centre (14,5), horizontal flip gives (6,5) and a shift of
                    ' (-8,0).
                    refItem1.TransformBy(Matrix3d.Displacement(blockCurrentEncPos_Item.GetVectorTo(ptdumy)))
                    If IsSubSystem Then

                        Dim HyExtents = refItem1.GeometricExtents
                        If FlipHorizontal Then


                            ' In a sub-system the mirrored flag for the flip axis is cleared.
                            ' MText attributes are rebuilt and realigned before
                            ' GetLocationAfterResetUsedINRotate compares the extents captured
                            ' before these changes with the new ones.
                            refItem1.IsMirroredInX = False
                        Else


                            refItem1.IsMirroredInY = False

                        End If
                        If refItem1.IsMTextAttribute Then
                            refItem1.UpdateMTextAttribute()

                            refItem1.AdjustAlignment(oDocument.Database)
                        End If
                        GetLocationAfterResetUsedINRotate(HyExtents, refItem1.GeometricExtents, refItem1)
                    End If

                End If
            Next
            acTrans.Commit()

        Catch ex As Exception
            ' The transaction is aborted and the exception rethrown, so the caller sees the
            ' failure and none of the partial edits persist.
            acTrans.Abort()
            Throw
        Finally
            acTrans.Dispose()
            oDocLock.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Reflects only the alignment point across the vertical line x = basepoint.X (horizontal flip)
    ''' or the horizontal line y = basepoint.Y. Example with basepoint.X = 0: alignment X = 4 gives
    ''' mirrorlen 4, target X = -4 and a displacement of (-8,0).
    ''' </summary>
    Public Sub TranslateItemidINBE(ByVal attrdef As AttributeDefinition, ByVal fliphorizontal As Boolean, ByVal basepoint As Point3d)
        Dim pointITo As Point3d
        Dim pointInTransfer_flip_test As Point3d = attrdef.AlignmentPoint
        Dim TransfferMatrix As Matrix3d
        If fliphorizontal Then
            If pointInTransfer_flip_test.X < basepoint.X Then
                Dim mirrorlen As Double
                mirrorlen = Math.Abs(Math.Abs(basepoint.X) - Math.Abs(pointInTransfer_flip_test.X))
                pointITo = New Point3d(basepoint.X + mirrorlen, pointInTransfer_flip_test.Y, 0)
                TransfferMatrix = Matrix3d.Displacement(pointInTransfer_flip_test.GetVectorTo(pointITo))
            Else
                Dim mirrorlen As Double
                mirrorlen = Math.Abs(Math.Abs(pointInTransfer_flip_test.X) - Math.Abs(basepoint.X))
                pointITo = New Point3d(basepoint.X - mirrorlen, pointInTransfer_flip_test.Y, 0)
                TransfferMatrix = Matrix3d.Displacement(pointInTransfer_flip_test.GetVectorTo(pointITo))
            End If
        Else
            ' For the vertical case, with basepoint.Y = 0 and a point at Y = 2.5, mirrorlen is 2.5
            ' and the point moves to Y = -2.5.
            If pointInTransfer_flip_test.Y > basepoint.Y Then
                Dim mirrorlen As Double
                mirrorlen = Math.Abs(Math.Abs(pointInTransfer_flip_test.Y) - Math.Abs(basepoint.Y))
                pointITo = New Point3d((pointInTransfer_flip_test.X), basepoint.Y - mirrorlen, 0)
                TransfferMatrix = Matrix3d.Displacement(pointInTransfer_flip_test.GetVectorTo(pointITo))
            Else
                Dim mirrorlen As Double
                mirrorlen = Math.Abs(Math.Abs(basepoint.Y) - Math.Abs(pointInTransfer_flip_test.Y))
                pointITo = New Point3d(pointInTransfer_flip_test.X, basepoint.Y + mirrorlen, 0)
                TransfferMatrix = Matrix3d.Displacement(pointInTransfer_flip_test.GetVectorTo(pointITo))
            End If
        End If
        ' If setting the alignment point throws, the exception is swallowed and the definition
        ' stays where it was.
        Try
            attrdef.AlignmentPoint = attrdef.AlignmentPoint.TransformBy(TransfferMatrix)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Works inside the caller's transaction and takes no lock, so the caller must commit it. The
    ''' document for the definition copy is the active MDI document, not oDocument.
    ''' </summary>
    Public Sub MyRotateSymbol(ByVal acTrans As Transaction, ByVal blkref As BlockReference, ByVal RotationAngle As Double)

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim blkRecord As BlockTableRecord = acTrans.GetObject(blkref.BlockTableRecord, OpenMode.ForWrite)
        Dim blockCurrentEncPos As Point3d
        Dim DisplayTextInSub As Dictionary(Of ObjectId, HashSet(Of ObjectId))
        Dim EncPos As Point3d = blkref.GeometryExtentsBestFit.MaxPoint
        Dim EncPos_go As Point3d = blkref.GeometryExtentsBestFit.MinPoint
        blockCurrentEncPos = New Point3d((EncPos_go.X) + ((EncPos.X - EncPos_go.X) / 2), ((EncPos_go.Y) + ((EncPos.Y - EncPos_go.Y) / 2)), 0)
        ' Outside sub-systems, DisplayTextRotation fills DisplayTextList before the definition is
        ' copied, and GroupProperties groups those entries for the relocation step at the end.
        Dim DisplayTextList As New Dictionary(Of ObjectId, Boolean)
        If Not IsSubSystem Then
            DisplayTextRotation(blkref, acTrans, DisplayTextList)
        End If
        Dim GroupProperties As New HyDrawCAD_CommonFunction.GroupProperties(DisplayTextList)
        DisplayTextInSub = GroupProperties.GetGroupedDisplayProperties(acTrans)
        If blkRecord.GetBlockReferenceIds(True, False).Count > 0 Then
            Dim objblk As Database = acDoc.Database.Wblock(blkRecord.ObjectId)
            Dim newblk As ObjectId = acDoc.Database.Insert("", objblk, True)
            blkref.BlockTableRecord = newblk
            blkRecord = acTrans.GetObject(newblk, OpenMode.ForWrite)
            blkRecord.Name = Guid.NewGuid.ToString()
            objblk.Dispose()

        End If
        Dim ReverseMirroring As Boolean = False
        ' The tolerance test treats any angle within 0.01 of 1.57 radians, roughly a quarter turn,
        ' as the case that needs reversed mirroring during relocation.
        If Math.Abs(RotationAngle - 1.57) < 0.01 Then
            ReverseMirroring = True
        Else
            ReverseMirroring = False
        End If
        ' Entities rotate about the definition origin around Z, and each text item is
        ' counter-rotated afterwards. Example: DBText at rotation 0 rotated by 1.57 reaches 1.57;
        ' subtracting the angle returns it to 0, and its position is reset from the extents.
        Dim M3d As Matrix3d = Matrix3d.Rotation(RotationAngle, New Vector3d(0, 0, 1), New Point3d)
        For Each objId As ObjectId In blkRecord
            Dim ent As Entity = acTrans.GetObject(objId, OpenMode.ForWrite)

            ent.TransformBy(M3d)
            If IsSubSystem Then
                If TypeOf ent Is BlockReference Then
                    Dim bt As BlockReference = ent
                    Dim symbolname As String = ""
                    If bt.IsDynamicBlock Then

                        Dim dynamicBlock As BlockTableRecord = acTrans.GetObject(bt.DynamicBlockTableRecord, OpenMode.ForRead)
                        symbolname = dynamicBlock.Name

                    Else

                        symbolname = bt.Name
                    End If
                    If symbolname.Equals("Port") Then
                        For Each it As ObjectId In bt.AttributeCollection
                            Dim HyAttf As AttributeReference = acTrans.GetObject(it, OpenMode.ForWrite)
                            If HyAttf.TextString.Trim <> String.Empty Then
                                Try
                                    Dim pctextent As Extents3d = HyAttf.GeometricExtents
                                    ' The Port reference's attributes turned with it, so
                                    ' subtracting the angle restores their previous orientation.
                                    ' Their position is then reset from the extents before and
                                    ' after.
                                    HyAttf.Rotation = HyAttf.Rotation - RotationAngle
                                    HyAttf.Position = GetLocationAfterReset(HyAttf.Position, pctextent, HyAttf.GeometricExtents)
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    End If
                End If
            End If
            If TypeOf ent Is AttributeDefinition Then
                Dim attdef As AttributeDefinition = ent
                ' Attribute definitions are given an absolute rotation of 0 rather than
                ' counter-rotated.
                attdef.Rotation = 0
            Else
                If TypeOf ent Is DBText Then
                    Dim dbt As DBText = ent
                    If dbt.TextString.Trim <> String.Empty Then
                        Try
                            Dim pctextent As Extents3d = dbt.GeometricExtents
                            dbt.Rotation = dbt.Rotation - RotationAngle
                            dbt.Position = GetLocationAfterReset(dbt.Position, pctextent, dbt.GeometricExtents)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        Next

        ' The reference itself is never rotated. This world-space rotation about the insertion
        ' point is used only to reposition sub-system attributes or display text.
        ' blockCurrentEncPos, taken before any change, is passed on as the reference centre.
        M3d = Matrix3d.Rotation(RotationAngle, New Vector3d(0, 0, 1), blkref.Position)

        If IsSubSystem Then
            RelocateItemIDandAttrbRefSubSys(M3d, blkref, acTrans)
        Else
            Dim RelocateDisplayProperties As New HyDrawCAD_CommonFunction.RelocateDisplayPropertiesAfterRotation(ReverseMirroring, M3d, blockCurrentEncPos)
            RelocateDisplayProperties.RelocateDisplayProperties(DisplayTextList, acTrans, DisplayTextInSub)
        End If

    End Sub


End Class
