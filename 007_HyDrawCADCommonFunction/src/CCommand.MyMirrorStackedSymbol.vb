' Mirrors one block reference of a stacked symbol across the centre line of the stack bounds held
' in StackMinPoint and StackMaxPoint, either left-right or top-bottom. The reference's insertion
' point is mirrored across that stack line, while the entities inside its block definition are
' mirrored about an axis through the definition's origin, after the definition is first copied
' under a GUID name when it is shared. Text, port attributes and attribute definitions are then
' mirrored back or moved so they stay readable, and solenoid IDs and flip XData are updated. All
' of this runs in one transaction under a document lock and is aborted on any failure.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Imports Autodesk.AutoCAD.GraphicsInterface
Partial Public Class CCommand

    ''' <summary>
    ''' FlipHorizontal True mirrors across a vertical line (a left-right swap); False mirrors across
    ''' a horizontal line. StackMinPoint and StackMaxPoint must already hold the stack bounds, since
    ''' they are only read here.
    ''' </summary>
    Private Sub MyMirrorstackedSymbol(ByVal SymbolObjID As ObjectId, ByVal FlipHorizontal As Boolean)

        ' Mirror about the current entity's own centre line, rebuilt for each entity. If that
        ' entity's extents cannot be read, it keeps the value from an earlier entity.
        Dim TempTrainsformation As Matrix3d

        Dim TempTransform As Matrix3d

        Dim CurrBlockBEID As ObjectId

        ' Start a transaction
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        ' The lock is released in Finally after the transaction is disposed, so it is held through
        ' the commit or abort.
        Dim tmpDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim Bins As Point3d
        Dim BinDirection As Point3d
        Try
            ' Open the Block reference for write
            Dim acSSrcBlk As BlockReference = acTrans.GetObject(SymbolObjID, OpenMode.ForWrite)
            ' Open the Block table record for write
            Dim acSSrcBlkTblRec As BlockTableRecord = acTrans.GetObject(acSSrcBlk.BlockTableRecord, OpenMode.ForWrite)

            Dim BMax As Point3d = acSSrcBlk.GeometryExtentsBestFit.MaxPoint
            Dim BMin As Point3d = acSSrcBlk.GeometryExtentsBestFit.MinPoint

            Dim CenterY As Double = (StackMaxPoint.Y + StackMinPoint.Y) / 2
            Dim CenterX As Double = (StackMaxPoint.X + StackMinPoint.X) / 2
            ' With stack min (0,0) and max (10,4), a horizontal flip mirrors across x = 5, so a
            ' position of (2,1) becomes (8,1). Otherwise it mirrors across y = 2, and (2,1)
            ' becomes (2,3).
            If FlipHorizontal Then
                TempTransform = Matrix3d.Mirroring(New Line3d(New Point3d(CenterX, StackMaxPoint.Y, 0), New Point3d(CenterX, StackMinPoint.Y, 0)))
            Else
                TempTransform = Matrix3d.Mirroring(New Line3d(New Point3d(StackMinPoint.X, CenterY, 0), New Point3d(StackMaxPoint.X, CenterY, 0)))
            End If

            Dim oldPos As Point3d = acSSrcBlk.Position

            ' The new position is computed now but applied only after the definition is edited,
            ' and it is skipped for orifice discs.
            Dim newpos As Point3d = oldPos.TransformBy(TempTransform)

            ' Entities inside the definition are in block-local coordinates, so they are mirrored
            ' about the local Y or X axis through the origin, not about the stack line.
            Dim MirrorNormalFilpHzn As Matrix3d
            If FlipHorizontal Then
                ' Bins is the midpoint of the stack's bottom edge (horizontal flip) or left edge
                ' (vertical flip). For the stack above it is (5,0) or (0,2).
                Bins = New Point3d(StackMinPoint.X + (StackMaxPoint.X - StackMinPoint.X) / 2, StackMinPoint.Y, 0)
                BinDirection = New Point3d(0, 1, 0)
                MirrorNormalFilpHzn = Matrix3d.Mirroring(New Line3d(New Point3d(0, 0, 0), New Point3d(0, 1, 0)))
            Else
                Bins = New Point3d(StackMinPoint.X, StackMinPoint.Y + (StackMaxPoint.Y - StackMinPoint.Y) / 2, 0)
                BinDirection = New Point3d(1, 0, 0)
                MirrorNormalFilpHzn = Matrix3d.Mirroring(New Line3d(New Point3d(0, 0, 0), New Point3d(1, 0, 0)))
            End If

            ' Editing a shared definition would flip every reference to it, so the definition is
            ' cloned and this reference is repointed to the copy. Subsystems are cloned whenever
            ' the definition has any reference, including this one; other symbols are cloned only
            ' when more than one reference shares it.
            If oSymbolProperty.IsValidSubSystem(acSSrcBlk) Then
                If acSSrcBlkTblRec.GetBlockReferenceIds(True, False).Count > 0 Then
                    Dim oBlock As Database = acDoc.Database.Wblock(acSSrcBlkTblRec.ObjectId)
                    CurrBlockBEID = acDoc.Database.Insert(String.Empty, oBlock, True)
                    acSSrcBlk.BlockTableRecord = CurrBlockBEID
                    acSSrcBlkTblRec = acTrans.GetObject(CurrBlockBEID, OpenMode.ForWrite)
                    ' The GUID name keeps the inserted copy from clashing with existing block
                    ' names.
                    acSSrcBlkTblRec.Name = Guid.NewGuid.ToString
                    oBlock.Dispose()
                End If
            Else
                If acSSrcBlkTblRec.GetBlockReferenceIds(True, False).Count > 1 Then
                    Dim oBlock As Database = acDoc.Database.Wblock(acSSrcBlkTblRec.ObjectId)
                    CurrBlockBEID = acDoc.Database.Insert(String.Empty, oBlock, True)
                    acSSrcBlk.BlockTableRecord = CurrBlockBEID
                    acSSrcBlkTblRec = acTrans.GetObject(CurrBlockBEID, OpenMode.ForWrite)
                    acSSrcBlkTblRec.Name = Guid.NewGuid.ToString
                    oBlock.Dispose()
                End If
            End If
            Dim bIsPump As Boolean = False
            If oSymbolProperty.ISPump(acSSrcBlk) Then bIsPump = True
            ' Step through the Block table record
            For Each idObj As ObjectId In acSSrcBlkTblRec
                ' Open the Entity in the Block for write
                Dim oEnt As Entity = CType(acTrans.GetObject(idObj, OpenMode.ForWrite), Entity)
                ' For pumps, nested block references are mirrored too, and attribute definitions
                ' are left unmirrored in both branches.
                If bIsPump Then
                    If TypeOf oEnt Is BlockReference Then
                        Dim oBr As BlockReference = CType(oEnt, BlockReference)
                        oEnt.TransformBy(MirrorNormalFilpHzn)
                        ' Mirroring reverses the turning sense, so a dynamic rotation arrow's
                        ' Rotation value is swapped between "LH (CCW)" and "RH (CW)". Any other
                        ' value is left unchanged.
                        If oBr.IsDynamicBlock And (oBr.Name.StartsWith("*U") Or oBr.Name.StartsWith("RotationArrow")) Then
                            Dim properties As DynamicBlockReferencePropertyCollection
                            properties = oBr.DynamicBlockReferencePropertyCollection
                            Dim prop As DynamicBlockReferenceProperty
                            For Each prop In properties
                                If prop.PropertyName.Equals("Rotation") Then
                                    If prop.Value = "LH (CCW)" Then
                                        prop.Value = "RH (CW)"
                                    ElseIf prop.Value = "RH (CW)" Then
                                        prop.Value = "LH (CCW)"
                                    End If
                                End If
                            Next prop
                        End If
                    ElseIf TypeOf oEnt Is AttributeDefinition Then
                    Else
                        oEnt.TransformBy(MirrorNormalFilpHzn)
                    End If
                Else
                    If TypeOf oEnt Is BlockReference Then
                        Dim oBlockReference As BlockReference = CType(oEnt, BlockReference)
                        ' Nested design-note blocks are not mirrored.
                        If oBlockReference.Name.Contains("HyDrawDesignNotes") = False Then oEnt.TransformBy(MirrorNormalFilpHzn)
                    ElseIf TypeOf oEnt Is AttributeDefinition Then
                    Else
                        oEnt.TransformBy(MirrorNormalFilpHzn)
                    End If
                End If
                ' If text extents run from (1,1) to (3,2) on a horizontal flip, the line runs from
                ' (2,1) to (2,2), a vertical line at x = 2. A second mirror about it turns the
                ' text back to reading normally without moving it off its own area.
                Try
                    Dim tempext As Extents3d
                    tempext = oEnt.GeometricExtents
                    Dim ptMidLocation As Point3d
                    Dim ptTop As Point3d
                    Dim ptEnd As Point3d
                    If FlipHorizontal Then
                        ptMidLocation = New Point3d(tempext.MinPoint.X + (tempext.MaxPoint.X - tempext.MinPoint.X) / 2, tempext.MinPoint.Y, 0)
                        ptTop = New Point3d(ptMidLocation.X, tempext.MaxPoint.Y, 0)
                    Else
                        ptMidLocation = New Point3d(tempext.MinPoint.X, tempext.MinPoint.Y + (tempext.MaxPoint.Y - tempext.MinPoint.Y) / 2, 0)
                        ptTop = New Point3d(tempext.MaxPoint.X, ptMidLocation.Y, 0)
                    End If
                    TempTrainsformation = Matrix3d.Mirroring(New Line3d(ptMidLocation, ptTop))
                Catch ex As System.Exception
                End Try

                ' If the Entity is a Block Reference
                If TypeOf oEnt Is BlockReference Then
                    Dim OBR As BlockReference = CType(oEnt, BlockReference)
                    Dim Name As String = ""
                    ' For a dynamic block the reference's own name can be an anonymous one, so the
                    ' name is read from the dynamic block table record to recognise "Port".
                    If OBR.IsDynamicBlock Then
                        Dim btrP As BlockTableRecord
                        btrP = acTrans.GetObject(OBR.DynamicBlockTableRecord, OpenMode.ForRead)
                        Name = btrP.Name
                    Else
                        Name = OBR.Name
                    End If
                    If Name.Equals("Port") Then
                        Dim attColl As AttributeCollection
                        attColl = OBR.AttributeCollection
                        Dim objectId_Att As New ObjectId
                        For Each objectId_Att In attColl
                            Dim t_objectId_Att As ObjectId = objectId_Att
                            Dim Att As AttributeReference
                            Att = acTrans.GetObject(t_objectId_Att, OpenMode.ForWrite)
                            If Att.TextString.Trim <> String.Empty Then
                                Try
                                    Dim newPt As Point3d
                                    Dim tempext As Extents3d
                                    tempext = Att.GeometricExtents
                                    ' The old extents are taken before the self-mirror, so
                                    ' GetLocationAfterReset can derive the new alignment point
                                    ' from the old and new extents. Failures for a single
                                    ' attribute are swallowed so the rest of the loop still runs.
                                    Att.TransformBy(TempTrainsformation)
                                    newPt = GetLocationAfterReset(Att.AlignmentPoint, tempext, Att.GeometricExtents)
                                    Att.AlignmentPoint = newPt
                                Catch ex As System.Exception
                                End Try
                            End If
                        Next
                    End If
                Else
                    If TypeOf oEnt Is AttributeDefinition Then

                        Dim oAttdef As AttributeDefinition = CType(oEnt, AttributeDefinition)
                        ' Attribute definitions were not mirrored above; their placement is
                        ' handled instead from the flip axis and direction.
                        TranslateItemidINBE(oAttdef, FlipHorizontal, BinDirection)
                    Else
                        If TypeOf oEnt Is DBText Then

                            Dim TempText As DBText = CType(oEnt, DBText)
                            If TempText.TextString.Trim <> String.Empty Then
                                Try
                                    Dim newPt As Point3d
                                    Dim tempext As Extents3d
                                    tempext = oEnt.GeometricExtents
                                    ' Plain text gets the same self-mirror and repositioning as
                                    ' port attributes, and blank strings are skipped.
                                    oEnt.TransformBy(TempTrainsformation)
                                    newPt = GetLocationAfterReset(TempText.Position, tempext, oEnt.GeometricExtents)
                                    TempText.Position = newPt
                                Catch ex As System.Exception
                                End Try
                            End If
                        End If
                    End If
                End If
            Next
            ' Orifice discs keep their insertion point, and their position becomes the anchor for
            ' solenoid IDs in place of the stack midpoint.
            If Not oSymbolProperty.ISOrificeDisc(SymbolObjID) Then
                ' Displacing by the vector from the current position to newpos places the
                ' reference exactly at the mirrored point.
                acSSrcBlk.Position = acSSrcBlk.Position.TransformBy(Matrix3d.Displacement(acSSrcBlk.Position.GetVectorTo(newpos)))

            Else
                Bins = acSSrcBlk.Position

            End If

            Dim atrRep As AttributeCollection = acSSrcBlk.AttributeCollection
            ' Solenoid ID attributes on the reference are moved using the anchor point and the
            ' flip direction.
            RelocateSolenoidIDS(acTrans, Bins, FlipHorizontal, atrRep)
            ' The XData records which axis was flipped; the argument order differs between a
            ' horizontal and a vertical flip.
            If FlipHorizontal Then
                UpdateFlipXData(acSSrcBlk, acTrans, True, False, False)
            Else
                UpdateFlipXData(acSSrcBlk, acTrans, False, True, False)
            End If
            acTrans.Commit()
        Catch ex As System.Exception
            ' Aborting also rolls back the definition copy and any entities already changed, so a
            ' failure part-way leaves the drawing as it was.
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            tmpDocLock.Dispose()
        End Try
    End Sub

End Class
