' Rotates one symbol block reference by an angle given in degrees, then re-seats everything
' attached to it. Jumping references are skipped. Subsystem blocks are handled here by rotating
' the contents of their block definition. Plain and stacked symbols go to MyRotateSymbol or
' MyRotateStackedSymbol. The orifice disc's offset from its port is measured before anything
' turns, so UpdateOrificeDisc can reapply it afterwards; terminators and any design note are
' refreshed last. Child balloons of a subsystem are chained edge to edge by
' AlignChildBalloonsAfterRotation and the recursive ChildBalloonGapFilling, and the shared acDoc
' and oSymbolProperty fields supply the document and the symbol lookups throughout.
Imports HyDrawCAD_InsertSymbol
Imports Exception = Autodesk.AutoCAD.Runtime.Exception
Imports GartaLix
Imports System.Runtime.InteropServices
Imports HyDraw_UnitConverter
Imports HyDrawCAD2021_Utility.DataInterface
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class CCommand
#Region "Symbol Rotation Implementation"
    ''' <summary>
    ''' Works inside the caller's transaction and opens objects for write as it goes, so nothing is
    ''' committed here. RotationAngle is in degrees, and IsStack is consulted only for symbols that
    ''' are not subsystems.
    ''' </summary>
    Private Sub RotateSingleSymbol(acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction,
                                       Parentblkref As BlockReference,
                                       DrawingSettings As HyDrawCAD2021_Utility.Settings,
                                       RotationAngle As Double,
                                       IsStack As Boolean)
        If Not oSymbolProperty.IsHyDrawJumpingReference(Parentblkref) Then
            ' Starts True and is handed to DisplayTextRotation; its value at that point is later
            ' given to the display-property relocator and to the symbol rotation routines.
            Dim ItemIDPresent As Boolean = True
            '--------------------------------------------------------------------------------------
            '----------------Get the designnote and orifice disc--------------------------------
            Dim acDesignNote As BlockReference = Nothing
            Dim isDesignNotePresent As Boolean = GetDesignNote(acTrans, Parentblkref, acDesignNote)
            Dim acOrificeDisk As BlockReference = GetOrificeDiskBlock(acDoc, acTrans, Parentblkref)
            ' Defaults to TOP and is handed to GetPortPosition, then to GetTolerance and
            ' UpdateOrificeDisc.
            Dim portAlignment As String = "TOP"
            Dim tolerance As Double = 0.0
            If acOrificeDisk IsNot Nothing Then
                Dim diskExtents As Extents3d = acOrificeDisk.GeometryExtentsBestFit()
                Dim diskMaxPnt As Point3d = diskExtents.MaxPoint
                Dim diskMinPnt As Point3d = diskExtents.MinPoint
                Dim bRefDiskMidPnt As Point3d = New Point3d(diskMinPnt.X + (diskMaxPnt.X - diskMinPnt.X) / 2,
                                                          diskMinPnt.Y + (diskMaxPnt.Y - diskMinPnt.Y) / 2, 0)
                ' Taken before the parent is rotated, because the disc's offset from its port
                ' (tolerance) is reapplied by UpdateOrificeDisc once the port has moved. A port at
                ' the origin counts as not found and leaves tolerance at 0.
                Dim portPosition As Point3d = GetPortPosition(acTrans, Parentblkref, acOrificeDisk, portAlignment)
                If Not portPosition.IsEqualTo(Point3d.Origin) Then
                    tolerance = GetTolerance(portPosition, acOrificeDisk.Position, portAlignment)
                End If
            End If
            '================================ SUB SYSTEM ROTATION ===============================
            If (oSymbolProperty.IsValidSubSystem(Parentblkref))
                Dim ChildBlockCol As ObjectIdCollection = New ObjectIdCollection
                ' Opened for write because its entities are transformed directly below, which
                ' rotates the geometry inside the definition rather than the reference's own
                ' rotation.
                Dim oBlkTblRec As BlockTableRecord = acTrans.GetObject(Parentblkref.BlockTableRecord, OpenMode.ForWrite)
                Dim BlockExtents As Extents3d = Parentblkref.GeometryExtentsBestFit()
                Dim BlockMaxPnt As Point3d = BlockExtents.MaxPoint
                Dim BlockMinPnt As Point3d = BlockExtents.MinPoint
                ' Centre of the reference's extents before rotation, e.g. extents (0,0)-(40,20)
                ' give (20,10). The reference is later moved so its new centre lands back here, so
                ' the symbol turns about its visual centre.
                Dim acBlkRefMidPnt As Point3d = New Point3d(BlockMinPnt.X + (BlockMaxPnt.X - BlockMinPnt.X) / 2,
                                                            BlockMinPnt.Y + (BlockMaxPnt.Y - BlockMinPnt.Y) / 2, 0)
                '================================= Entity Rotation Start in Sub System =============================
                '------------------------------Changing the Displayprop of Text--------------------------------------
                Dim DispPropTextList As New Dictionary(Of ObjectId, Boolean)
                ' Collects the symbol's display-property texts into DispPropTextList before any
                ' geometry moves, so they can be relocated after the rotation.
                DisplayTextRotation(Parentblkref, acTrans, DispPropTextList, ItemIDPresent)
                Dim remGrp As New GroupProperties(DispPropTextList)
                Dim DGrpProp As Dictionary(Of ObjectId, HashSet(Of ObjectId)) = remGrp.GetGroupedDisplayProperties(acTrans)
                Dim TextOrienChange As Boolean = False
                ' Only exactly 90 degrees counts as an orientation change for the display texts;
                ' any other angle, including 270 or -90, leaves it False.
                If RotationAngle = 90 = True Then
                    TextOrienChange = True
                Else
                    TextOrienChange = False
                End If
                '----------------------------------------------------------------------------------------------------
                '========================================End getting the Objid collection of blocks in sub system
                Dim ChildEntitiesObjId As ObjectIdCollection = New ObjectIdCollection
                ' When the definition has direct references, it is copied through Wblock and
                ' Insert into a new definition and this reference is pointed at the copy, so the
                ' edits below change only this reference. The copy gets a GUID name so it cannot
                ' clash with an existing block name.
                If (oBlkTblRec.GetBlockReferenceIds(True, False).Count > 0) Then
                    Dim InsertDb As Database = acDoc.Database.Wblock(oBlkTblRec.ObjectId)
                    Dim ObjId As ObjectId = acDoc.Database.Insert(String.Empty, InsertDb, True)
                    Parentblkref.BlockTableRecord = ObjId
                    oBlkTblRec = acTrans.GetObject(ObjId, OpenMode.ForWrite)
                    oBlkTblRec.Name = Guid.NewGuid().ToString
                    InsertDb.Dispose()
                End If
                If Not oBlkTblRec.IsWriteEnabled Then oBlkTblRec.UpgradeOpen()
                Dim BlkTblRcd As BlockTableRecord
                ' Reopened through Parentblkref so the loop walks the copy when one was made
                ' above.
                BlkTblRcd = acTrans.GetObject(Parentblkref.BlockTableRecord, OpenMode.ForRead)
                Dim TblRcdIter As BlockTableRecordEnumerator = BlkTblRcd.GetEnumerator
                ' Degrees to radians (pi/180), so 90 gives pi/2. The rotation is about the
                ' definition's own origin on the Z axis, because these entities are in block
                ' coordinates.
                Dim RotAngleInRad As Double = 0.017453292519943295 * RotationAngle
                Dim Axis As Vector3d = New Vector3d(0, 0, 1)
                Dim basePt As Point3d = New Point3d(0, 0, 0)
                Dim RotMatrix As Matrix3d = Matrix3d.Rotation(RotAngleInRad, Axis, basePt)
                While TblRcdIter.MoveNext()
                    Dim ent As Entity = acTrans.GetObject(TblRcdIter.Current, OpenMode.ForWrite)
                    If TypeOf ent Is BlockReference Then
                        ChildBlockCol.Add(ent.ObjectId)
                        Dim Childblkref As BlockReference = ent
                        Dim ChildOrgPos As Point3d = Childblkref.Position
                        ' Where the child's insertion point lands under the definition rotation;
                        ' e.g. a child at (10,0) rotated by 90 degrees goes to (0,10).
                        Dim ChildNewPos As Point3d = ChildOrgPos.TransformBy(RotMatrix)
                        ' RotateSubSystem turns the child about its own position. The displacement
                        ' that follows then carries it to the rotated position, so the child both
                        ' turns and orbits with the definition.
                        RotateSubSystem(acTrans, Childblkref, RotationAngle, Childblkref.Position)
                        Dim ChildDisMat As Matrix3d = Matrix3d.Displacement(Childblkref.Position.GetVectorTo(ChildNewPos))
                        Childblkref.TransformBy(ChildDisMat)
                        oSymbolProperty.UpdateChildBalloonsWithNewHandle(acTrans, Childblkref)
                    ElseIf TypeOf ent Is AttributeDefinition Then
                        Dim Attdeflt As AttributeDefinition = ent
                        Attdeflt.TransformBy(RotMatrix)
                        ' Attribute definitions move with the geometry but are kept horizontal.
                        Attdeflt.Rotation = 0
                    ElseIf TypeOf ent Is DBText Then
                        Dim dbText As DBText = ent
                        If dbText.TextString.Trim <> String.Empty Then
                            dbText.TransformBy(RotMatrix)
                            Try
                                ' Measured after the rotation but before the angle reset, so
                                ' GetLocationAfterReset can shift the text to make up for the
                                ' reset.
                                Dim OldBoundryExtent As Extents3d = dbText.GeometricExtents
                                ' Item ID texts are matched case-insensitively, accessory texts by
                                ' a case-sensitive substring; both are forced horizontal at any
                                ' angle.
                                If (GetENVtextPropertyName(dbText).ToString.ToUpperInvariant = "ITEMID" Or
                                    GetENVtextPropertyName(dbText).ToString.Contains("AccessoryID")) Then
                                    dbText.Rotation = 0
                                Else
                                    ' Upside-down text (pi) is flipped to 0. Comparing at 10
                                    ' decimal places absorbs floating error from the matrix
                                    ' transform.
                                    If (Math.Round(dbText.Rotation, 10) = Math.Round(Math.PI, 10)) Then
                                        dbText.Rotation = 0
                                    Else
                                        ' Text at 3*pi/2 (reading downward) is set to pi/2. Both
                                        ' sides are rounded to 10 places as well.
                                        If (Math.Round(dbText.Rotation, 10) = Math.Round(3 * Math.PI / 2, 10)) Then
                                            dbText.Rotation = 1.5707963267948966
                                        End If
                                    End If
                                End If

                                ' Exception is aliased to the AutoCAD runtime exception, so only
                                ' that type is caught here. It leaves the text rotated, with its
                                ' angle or position as they stood when the error occurred.
                                dbText.Position = GetLocationAfterReset(dbText.Position, OldBoundryExtent, dbText.GeometricExtents)
                            Catch ex As Exception
                            End Try
                        End If
                    ElseIf TypeOf ent Is MText Then
                        Dim mtext As MText = ent
                        ' Only connection MText is transformed; any other MText keeps its place
                        ' and angle in the definition.
                        If isConnectionText(mtext) Then
                            mtext.TransformBy(RotMatrix)
                            Try
                                Dim OldBoundryExtent As Extents3d = GetMTextExtents(mtext)
                                ' Rounding to 2 places is looser than for DBText: any angle that
                                ' rounds to 3.14 is treated as upside down and reset to 0.
                                ' Likewise, 3*pi/2 rounds to 4.71, and such text becomes pi/2.
                                If (Math.Round(mtext.Rotation, 2) = Math.Round(Math.PI, 2)) Then
                                    mtext.Rotation = 0
                                Else
                                    If (Math.Round(mtext.Rotation, 2) = Math.Round(3 * Math.PI / 2, 2)) Then
                                        mtext.Rotation = 1.5707963267948966
                                    End If
                                End If
                                mtext.Location = GetLocationAfterReset(mtext.Location, OldBoundryExtent, GetMTextExtents(mtext))

                            Catch ex As Exception
                            End Try
                        End If
                    Else
                        ' Every other entity type is simply rotated with the definition.
                        ent.TransformBy(RotMatrix)

                    End If
                End While

                Dim RotationInRad As Double = 0.017453292519943295 * RotationAngle
                Dim RotationAxis As Vector3d = New Vector3d(0, 0, 1)
                ' Unlike RotMatrix, this matrix turns about the reference's insertion point in
                ' world coordinates, because the display-property texts live outside the
                ' definition.
                Dim TextRotMatrix As Matrix3d = Matrix3d.Rotation(RotationInRad, RotationAxis, Parentblkref.Position)

                Dim RotateDispProperties As RelocateDisplayPropertiesAfterRotation = New RelocateDisplayPropertiesAfterRotation(TextOrienChange, TextRotMatrix, acBlkRefMidPnt)
                RotateDispProperties.ItemIDPresent = ItemIDPresent
                ' Uses the texts and groups captured before the rotation, together with
                ' ItemIDPresent.
                RotateDispProperties.RelocateDisplayProperties(DispPropTextList, acTrans, DGrpProp)

                ' Orifice disc references skip the re-centring, so they stay where the definition
                ' rotation leaves them.
                If oSymbolProperty.ISOrificeDisc(Parentblkref) = False Then
                    '--------------------------------calculate ent center before rotation----------------------------------
                    Dim Ent4OldExtents As Extents3d = Parentblkref.GeometryExtentsBestFit()
                    Dim Ent4MaxPnt As Point3d = Ent4OldExtents.MaxPoint
                    Dim Ent4MinPnt As Point3d = Ent4OldExtents.MinPoint
                    ' Centre after the definition was rotated. E.g. an old centre of (20,10) and a
                    ' new one of (25,5) give a displacement of (-5,5), which puts the centre back
                    ' at (20,10).
                    Dim EntDisplacementPt As Point3d = New Point3d(Ent4MinPnt.X + (Ent4MaxPnt.X - Ent4MinPnt.X) / 2,
                                                            Ent4MinPnt.Y + (Ent4MaxPnt.Y - Ent4MinPnt.Y) / 2, 0)
                    '-------------------------------------------------------------------------------------------------------
                    Parentblkref.TransformBy(Matrix3d.Displacement(EntDisplacementPt.GetVectorTo(acBlkRefMidPnt)))
                End If

                RotateBalloonsForSubSystem(acDoc, Parentblkref)
                ' Child balloons are aligned only after the parent is re-centred and its own
                ' balloons are rotated, so the gap filling works on final positions.
                AlignChildBalloonsAfterRotation(ChildBlockCol, acTrans)

                ' Regenerates by the reference's block name, which is the GUID name when the
                ' definition was copied.
                RegenSingleEntity(Parentblkref.Name)

                '================================SUB SYSTEM =======================================
            Else
                If IsStack = True Then
                    ' Non-subsystem symbols are rotated as references by the stacked or plain
                    ' routine, and their balloons are then relocated.
                    MyRotateStackedSymbol(acTrans, Parentblkref, RotationAngle, ItemIDPresent)
                Else
                    MyRotateSymbol(acTrans, Parentblkref, RotationAngle, ItemIDPresent)
                End If
                oSymbolProperty.ReLocateSymbolsBalloons(acTrans, Parentblkref)
            End If

            ' Runs for every symbol that is not a jumping reference, after either branch.
            UpdateSymbolTerminater(acDoc, acTrans, Parentblkref)
            If Not acOrificeDisk Is Nothing Then
                UpdateOrificeDisc(acOrificeDisk, Parentblkref, acTrans, RotationAngle, portAlignment, tolerance)
            End If
            If isDesignNotePresent = True Then
                ' Both the flag from GetDesignNote and the returned reference are checked before
                ' updating.
                If Not acDesignNote Is Nothing Then
                    UpdateDesignNote(acTrans, Parentblkref, acDesignNote)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' For each child block collected during subsystem rotation, its ITEM# balloon stays fixed as
    ''' the anchor, and the remaining balloons are chained onto it edge to edge. Any
    ''' System.Exception ends the whole pass, leaving later children unaligned.
    ''' </summary>
    Public Sub AlignChildBalloonsAfterRotation(ChilBlockCol As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection,
                                           acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction)
        Try
            For Each BlockId As ObjectId In ChilBlockCol
                Dim TagName As Dictionary(Of ObjectId, String) = New Dictionary(Of ObjectId, String)
                Dim ChilBlkref As BlockReference = acTrans.GetObject(BlockId, OpenMode.ForRead)
                Dim BalloonInfoCol As Collection = Nothing
                '================================  BALLOONS GAP FILLING   ===========================================
                Dim BalloonCol As ObjectIdCollection = oSymbolProperty.GetSymbolBalloonIDs(acTrans, BlockId.Handle, BalloonInfoCol, True)
                Dim ItemBalloonID As ObjectId = Nothing
                For Each balId As ObjectId In BalloonCol
                    Dim Key As String = BalloonInfoCol.Item("k" & balId.ToString)
                    If Key.ToUpperInvariant = "ITEM#" Then
                        ItemBalloonID = balId
                        ' Exit For follows the removal at once, so the loop never advances over
                        ' the changed collection.
                        BalloonCol.Remove(balId)
                        Exit For
                    End If
                Next
                ' A child with no balloons besides its ITEM# balloon needs no gap filling.
                If BalloonCol.Count > 0 Then
                    ChildBalloonGapFilling(acTrans, ChilBlkref, BalloonInfoCol, BalloonCol, ItemBalloonID)
                End If
                '================================  BALLOONS GAP FILLING   ===========================================
            Next
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Each call moves the remaining balloon nearest to BalloonID so that its facing edge meets
    ''' BalloonID's edge, and moves the matching attribute by the same displacement. It then removes
    ''' that balloon from BalloonObjIds and recurses with it as the new anchor. When the list is
    ''' empty, no nearest balloon is found, opening the null id throws, and the catch ends the
    ''' chain.
    ''' </summary>
    Private Sub ChildBalloonGapFilling(acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction,
                                                   BlkRef As BlockReference,
                                                   TagNameCol As Microsoft.VisualBasic.Collection,
                                                   BalloonObjIds As ObjectIdCollection,
                                                   BalloonID As ObjectId)
        Dim TagName As New Dictionary(Of ObjectId, String)
        Try
            Dim initPointPosition As String = ""
            ' Starting bound for the nearest search; a balloon whose centre is 100000 or more
            ' units from the anchor is never picked.
            Dim minDist As Double = 100000
            Dim prevBalloonEnt As Entity = acTrans.GetObject(BalloonID, OpenMode.ForRead)
            Dim prevMinDistanceBalloonID As ObjectId = Nothing
            Dim BalMaxPt As Point3d = prevBalloonEnt.GeometricExtents.MaxPoint
            Dim BalMinPt As Point3d = prevBalloonEnt.GeometricExtents.MinPoint
            Dim WIdth As Double = BalMaxPt.X - BalMinPt.X
            Dim Height As Double = BalMaxPt.Y - BalMinPt.Y
            Dim FltHt As Double = 0.0
            Dim FltWd As Double = 0.0
            Dim prevBalPt As Point3d = New Point3d(BalMinPt.X + (BalMaxPt.X - BalMinPt.X) / 2,
                                                    BalMinPt.Y + (BalMaxPt.Y - BalMinPt.Y) / 2, 0)
            Dim balloonMidPt As Point3d = Nothing
            For Each BalId As ObjectId In BalloonObjIds
                Dim BalEnt As Entity = acTrans.GetObject(BalId, OpenMode.ForRead)
                BalMaxPt = BalEnt.GeometricExtents.MaxPoint
                BalMinPt = BalEnt.GeometricExtents.MinPoint
                FltWd = BalMaxPt.X - BalMinPt.X
                FltHt = BalMaxPt.Y - BalMinPt.Y
                balloonMidPt = New Point3d(BalMinPt.X + (BalMaxPt.X - BalMinPt.X) / 2,
                                                     BalMinPt.Y + (BalMaxPt.Y - BalMinPt.Y) / 2, 0)
                ' Only a strictly nearer balloon replaces the pick, so among equal distances the
                ' first in the collection wins.
                If balloonMidPt.DistanceTo(prevBalPt) < minDist Then
                    minDist = balloonMidPt.DistanceTo(prevBalPt)
                    prevMinDistanceBalloonID = BalId

                    ' The side comes from the first axis that differs at 4 decimals, checking X
                    ' before Y, so a balloon to the right counts as R even when it is also above.
                    ' If both centres match, the side stays empty, both points below stay at the
                    ' origin, and the move is zero.
                    If Math.Round(balloonMidPt.X, 4) > Math.Round(prevBalPt.X, 4) Then
                        initPointPosition = "R"
                    ElseIf Math.Round(balloonMidPt.X, 4) < Math.Round(prevBalPt.X, 4) Then
                        initPointPosition = "L"
                    ElseIf Math.Round(balloonMidPt.Y, 4) > Math.Round(prevBalPt.Y, 4) Then
                        initPointPosition = "T"
                    ElseIf Math.Round(balloonMidPt.Y, 4) < Math.Round(prevBalPt.Y, 4) Then
                        initPointPosition = "B"
                    End If
                End If
            Next

            Dim NewEntPoint As Point3d = Nothing
            Dim OldEntPoint As Point3d = Nothing
            Dim MinErrEnt As Entity = acTrans.GetObject(prevMinDistanceBalloonID, OpenMode.ForRead)
            BalMaxPt = MinErrEnt.GeometricExtents.MaxPoint
            BalMinPt = MinErrEnt.GeometricExtents.MinPoint
            balloonMidPt = New Point3d(BalMinPt.X + (BalMaxPt.X - BalMinPt.X) / 2,
                                   BalMinPt.Y + (BalMaxPt.Y - BalMinPt.Y) / 2, 0)

            ' Example for R: the anchor spans (0,0)-(2,2) with centre (1,1), and the nearest
            ' balloon spans (5,0.5)-(7,2.5). NewEntPoint is (2,1) and OldEntPoint is (5,1.5), so
            ' the move is (-3,-0.5) and the nearest balloon ends at (2,0)-(4,2), touching the
            ' anchor.
            If initPointPosition = "R" Then
                Dim BaloonMaxPt As Point3d = prevBalloonEnt.GeometricExtents.MaxPoint
                NewEntPoint = New Point3d(BaloonMaxPt.X, prevBalPt.Y, 0)
                OldEntPoint = New Point3d(BalMinPt.X, balloonMidPt.Y, 0)
            ElseIf initPointPosition = "L" Then
                Dim BaloonMinPt As Point3d = prevBalloonEnt.GeometricExtents.MinPoint
                NewEntPoint = New Point3d(BaloonMinPt.X, prevBalPt.Y, 0)
                OldEntPoint = New Point3d(BalMaxPt.X, balloonMidPt.Y, 0)
            ElseIf initPointPosition = "T" Then
                Dim BaloonMaxPt As Point3d = prevBalloonEnt.GeometricExtents.MaxPoint
                NewEntPoint = New Point3d(prevBalPt.X, BaloonMaxPt.Y, 0)
                OldEntPoint = New Point3d(balloonMidPt.X, BalMinPt.Y, 0)
            ElseIf initPointPosition = "B" Then
                Dim BaloonMinPt As Point3d = prevBalloonEnt.GeometricExtents.MinPoint
                NewEntPoint = New Point3d(prevBalPt.X, BaloonMinPt.Y, 0)
                OldEntPoint = New Point3d(balloonMidPt.X, BalMaxPt.Y, 0)
            End If

            Dim oTransMatrix As Matrix3d = Matrix3d.Displacement(OldEntPoint.GetVectorTo(NewEntPoint))
            ' Upgraded only for the transform and downgraded afterwards, since it is opened again
            ' as the next anchor.
            MinErrEnt.UpgradeOpen()
            MinErrEnt.TransformBy(oTransMatrix)
            MinErrEnt.DowngradeOpen()

            Dim TagNm As String = TagNameCol.Item("k" & prevMinDistanceBalloonID.ToString)
            ' The balloon's tag name, looked up with the same "k" key, lets the attribute on the
            ' block follow the balloon by the same matrix.
            oSymbolProperty.MoveAttributeReference(acTrans, BlkRef, TagNm, oTransMatrix, OldEntPoint)
            BalloonObjIds.Remove(prevMinDistanceBalloonID)

            ' The moved balloon becomes the anchor, so each balloon is placed against the one
            ' placed before it.
            ChildBalloonGapFilling(acTrans, BlkRef, TagNameCol, BalloonObjIds, prevMinDistanceBalloonID)

        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rotates the orifice disc by the same angle and moves it back onto the parent's port, using
    ''' the tolerance measured before the rotation. It then shifts the disc's balloons by however
    ''' far its item ID moved.
    ''' </summary>
    Private Sub UpdateOrificeDisc(oOrificeDisk As BlockReference, Parentblkref As BlockReference, acTrans As Transaction, RotationAngle As Double, PortAlignment As String, oToleranceDisp As Double)
        oOrificeDisk.UpgradeOpen()
        Dim oldItemIdPosition As Point3d = ItemIDBefPos(oOrificeDisk, acTrans)
        RotateSymbol(acTrans, oOrificeDisk, RotationAngle)
        Dim portPosition As Point3d = GetOnlyPortPosition(acTrans, Parentblkref)
        ' Reapplies the pre-rotation offset for this alignment and angle. A result at the origin
        ' means no port was found, and the disc then keeps the position RotateSymbol gave it.
        portPosition = GetUpdatedTolerance(portPosition, PortAlignment, RotationAngle, oToleranceDisp)
        If (Not portPosition.IsEqualTo(Point3d.Origin)) Then
            oOrificeDisk.TransformBy(Matrix3d.Displacement(oOrificeDisk.Position.GetVectorTo(portPosition)))
        End If
        Dim NewItemidPos As Point3d = ItemIDBefPos(oOrificeDisk, acTrans)
        Dim oEntity As Entity = acTrans.GetObject(oOrificeDisk.ObjectId, OpenMode.ForRead)
        ' The balloon shift equals the item ID's movement, with the old position taken before
        ' RotateSymbol and the new one after the port move.
        Dim oTransmatrix As Matrix3d = Matrix3d.Displacement(oldItemIdPosition.GetVectorTo(NewItemidPos))
        oSymbolProperty.RelocateBalloons(oEntity, oTransmatrix, acTrans, False)
    End Sub

#End Region

End Class
