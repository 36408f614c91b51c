' Mirrors a placed symbol by flipping the entities inside its block definition instead of the
' block reference itself, and then puts the symbol back where it was. MyMirrorSymbol holds a
' document lock and a single transaction for the whole edit. It first gives the reference its own
' copy of the definition when the definition is shared. It then mirrors each nested entity, flips
' text a second time so it still reads forwards, moves the reference so its centre stays put, and
' finally calls RelocateSolenoidIDS to reflect the reference's attribute texts across that centre.
' GetTextPosBeforeFlip and SetTextPosAfterFlip form a pair that records attribute alignment points
' and later writes them back.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol

Partial Public Class CCommand

#Region " Private Data Member "

#End Region



#Region " Mirror Symbol "

    ''' <summary>
    ''' Pumpsymbol is only ever set to True here and never cleared. A caller that passes True
    ''' therefore gets the pump handling even for symbols that are not pumps. Any exception aborts
    ''' the whole transaction, so no partial flip is kept, and the caller is not told that it
    ''' failed.
    ''' </summary>
    Public Sub MyMirrorSymbol(ByVal SymbolObjID As ObjectId, ByVal FlipHorizontal As Boolean, ByRef Pumpsymbol As Boolean)
        Dim MirErr As Exception
        ' The transaction and the lock are both released in the Finally block, whether the edit
        ' commits or aborts.
        Dim acTransMirror = acDoc.Database.TransactionManager.StartTransaction
        Dim MirrorLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try

            '------- Get the BlockReference of selected symbol  ------
            Dim oBlkRef As BlockReference = acTransMirror.GetObject(SymbolObjID, OpenMode.ForWrite)
            Dim oBlkTblRcd As BlockTableRecord = acTransMirror.GetObject(oBlkRef.BlockTableRecord, OpenMode.ForWrite)

            Dim MirrorPostion As Point3d

            '------------------------------------------------------------
            'Calculate symbol center 
            '------------------------------------------------------------
            Dim m_maxPoint As Point3d = oBlkRef.GeometryExtentsBestFit.MaxPoint
            Dim m_minPoint As Point3d = oBlkRef.GeometryExtentsBestFit.MinPoint
            Dim SymbolCenter As New Point3d(m_minPoint.X + (m_maxPoint.X - m_minPoint.X) / 2, _
                                            m_minPoint.Y + (m_maxPoint.Y - m_minPoint.Y) / 2, 0)

            Dim SymbolRedrawCenterDisposition As Point3d

            Dim ptOfFlipAxis As Point3d
            Dim dirOfFlipAxis As Point3d
            Dim matrix3d_Mirror As Matrix3d

            ' The mirror line runs through the definition's origin, not through the symbol centre.
            ' A horizontal flip maps a definition point (3,2) to (-3,2), which shifts the symbol
            ' visually; the re-centring step near the end makes up for that shift.
            If FlipHorizontal = True Then
                'Creating a line through center point and perpendicular to the UCS y-axis. 
                ' This is the line to mirror In.
                'This is a horizontal mirror
                ptOfFlipAxis = New Point3d(m_minPoint.X + (m_maxPoint.X - m_minPoint.X) / 2, m_minPoint.Y, 0)
                dirOfFlipAxis = New Point3d(0, 1, 0)
                'create the Matrix to flip sel objects around FlipAxis
                matrix3d_Mirror = Matrix3d.Mirroring(New Line3d(New Point3d(0, 0, 0), New Point3d(0, 1, 0)))
            Else
                'create a line through center point and perpendicular to the UCS x-axis. 
                ' This is the line to mirror In.
                'This is a Vertical mirror
                ptOfFlipAxis = New Point3d(m_minPoint.X, m_minPoint.Y + (m_maxPoint.Y - m_minPoint.Y) / 2, 0)
                ' A vertical flip mirrors across the definition's X axis, so a point (3,2) becomes
                ' (3,-2).
                dirOfFlipAxis = New Point3d(1, 0, 0)
                'create the Matrix to flip sel objects around FlipAxis
                matrix3d_Mirror = Matrix3d.Mirroring(New Line3d(New Point3d(0, 0, 0), New Point3d(1, 0, 0)))
            End If

            Dim BlkTblRcdObjID As ObjectId = ObjectId.Null

            ' Editing a block table record changes every reference that uses it, so the definition
            ' is copied before it is flipped. Valid subsystems are copied whenever they have any
            ' direct reference, this one included. Other symbols are copied only when more than
            ' one reference shares the definition.
            If oSymbolProperty.IsValidSubSystem(oBlkRef) = True Then
                If oBlkTblRcd.GetBlockReferenceIds(True, False).Count > 0 Then
                    ' The definition is written out to a side database and inserted back as a new
                    ' block definition. This reference is then pointed at the new definition,
                    ' which gets a GUID name so that it is unique. The side database is disposed
                    ' once the insert is done.
                    Dim db As Database = acDoc.Database.Wblock(oBlkTblRcd.ObjectId)
                    BlkTblRcdObjID = acDoc.Database.Insert(String.Empty, db, True)
                    oBlkRef.BlockTableRecord = BlkTblRcdObjID
                    oBlkTblRcd = acTransMirror.GetObject(BlkTblRcdObjID, OpenMode.ForWrite)
                    oBlkTblRcd.Name = System.Guid.NewGuid().ToString
                    db.Dispose()
                End If
            Else
                If oBlkTblRcd.GetBlockReferenceIds(True, False).Count > 1 Then
                    Dim db As Database = acDoc.Database.Wblock(oBlkTblRcd.ObjectId)
                    BlkTblRcdObjID = acDoc.Database.Insert(String.Empty, db, True)
                    oBlkRef.BlockTableRecord = BlkTblRcdObjID
                    oBlkTblRcd = acTransMirror.GetObject(BlkTblRcdObjID, OpenMode.ForWrite)
                    oBlkTblRcd.Name = System.Guid.NewGuid().ToString
                    db.Dispose()
                End If
            End If

            If oSymbolProperty.ISPump(oBlkRef) Then
                Pumpsymbol = True
            End If

            'Cycle thru each item in the block definition
            For Each objID As ObjectId In oBlkTblRcd

                Dim oEnt As Entity = acTransMirror.GetObject(objID, OpenMode.ForWrite)

                ' For pumps, every nested block reference is mirrored. Dynamic ones that are
                ' anonymous (*U) or named RotationArrow also have their Rotation property swapped
                ' between the two direction labels, so the arrow's meaning follows the flip.
                ' Attribute definitions are never mirrored here; TranslateItemidINBE moves them
                ' further down the loop instead.
                If Pumpsymbol = True Then
                    If TypeOf oEnt Is BlockReference Then
                        Dim NestedblkRef As BlockReference = CType(oEnt, BlockReference)
                        oEnt.TransformBy(matrix3d_Mirror)
                        If NestedblkRef.IsDynamicBlock = True And (NestedblkRef.Name.StartsWith("*U") Or NestedblkRef.Name.StartsWith("RotationArrow")) Then
                            Dim dynBlockProperties As DynamicBlockReferencePropertyCollection = NestedblkRef.DynamicBlockReferencePropertyCollection
                            'Get all Properties (In this case, there should be only one)
                            For Each prop As DynamicBlockReferenceProperty In dynBlockProperties
                                If prop.PropertyName.Equals("Rotation") = True Then
                                    ' A Rotation value other than the two listed labels is left
                                    ' unchanged.
                                    If prop.Value = "LH (CCW)" Then
                                        prop.Value = "RH (CW)"
                                    ElseIf prop.Value = "RH (CW)" Then
                                        prop.Value = "LH (CCW)"
                                    End If
                                End If
                            Next
                        End If
                    ElseIf TypeOf oEnt Is AttributeDefinition Then
                        Continue For
                    Else
                        oEnt.TransformBy(matrix3d_Mirror)
                    End If
                Else
                    ' For non-pump symbols, nested references whose name contains
                    ' HyDrawDesignNotes keep their orientation and are the only nested blocks left
                    ' unmirrored.
                    If TypeOf oEnt Is BlockReference Then
                        Dim NestedblkRef As BlockReference = CType(oEnt, BlockReference)
                        If NestedblkRef.Name.Contains("HyDrawDesignNotes") = False Then
                            oEnt.TransformBy(matrix3d_Mirror)
                        End If
                    ElseIf TypeOf oEnt Is AttributeDefinition Then
                        Continue For
                    Else
                        oEnt.TransformBy(matrix3d_Mirror)
                    End If
                End If
                Dim oEntExt As Extents3d

                ' An entity without geometric extents has already been mirrored at this point, but
                ' it skips the text handling below.
                Try
                    oEntExt = oEnt.GeometricExtents
                Catch ex As Exception
                    Continue For
                End Try

                Dim pt1 As Point3d
                Dim pt2 As Point3d

                ' pt1 and pt2 define the mid-line of the entity's own extents. The line is
                ' vertical for a horizontal flip and horizontal for a vertical flip. For example,
                ' extents (2,1)-(6,3) under a horizontal flip give pt1 (4,1) and pt2 (4,3).
                ' Mirroring text again about this line undoes the reversal from the first mirror
                ' while it stays within the same extents.
                If FlipHorizontal = True Then
                    pt1 = New Point3d(oEntExt.MinPoint.X + (oEntExt.MaxPoint.X - oEntExt.MinPoint.X) / 2, oEntExt.MinPoint.Y, 0)
                    pt2 = New Point3d(pt1.X, oEntExt.MaxPoint.Y, 0)
                Else
                    pt1 = New Point3d(oEntExt.MinPoint.X, oEntExt.MinPoint.Y + (oEntExt.MaxPoint.Y - oEntExt.MinPoint.Y) / 2, 0)
                    pt2 = New Point3d(oEntExt.MaxPoint.X, pt1.Y, 0)
                End If

                Dim RevTextMirrorMatrix As Matrix3d = Matrix3d.Mirroring(New Line3d(pt1, pt2))

                ' Dynamic references are named by their dynamic definition because their own name
                ' can be anonymous. Only nested blocks named Port have their attribute references
                ' mirrored back. GetLocationAfterReset then takes the alignment point together
                ' with the old and new extents to give the final alignment point.
                If TypeOf oEnt Is BlockReference Then
                    Dim blkRefEnt As BlockReference = oEnt
                    Dim blkReferenceName As String = ""

                    'check if the block reference is nested. 
                    If blkRefEnt.IsDynamicBlock Then
                        Dim blkTblrcd As BlockTableRecord = acTransMirror.GetObject(blkRefEnt.DynamicBlockTableRecord, OpenMode.ForRead)
                        blkReferenceName = blkTblrcd.Name
                    Else
                        blkReferenceName = blkRefEnt.Name
                    End If

                    If blkReferenceName.Equals("Port") = True Then
                        Dim oAttCol As AttributeCollection = blkRefEnt.AttributeCollection
                        For Each attObjID As Object In oAttCol
                            Dim oAttID As ObjectId = attObjID
                            Dim oAttRef As AttributeReference = acTransMirror.GetObject(oAttID, OpenMode.ForWrite)
                            ' Blank attributes are skipped. A failure on one attribute moves on to
                            ' the next attribute rather than aborting the whole flip.
                            If oAttRef.TextString.Trim <> String.Empty Then
                                Dim AttGeoExt As Extents3d

                                Try
                                    AttGeoExt = oAttRef.GeometricExtents
                                    oAttRef.TransformBy(RevTextMirrorMatrix)
                                    Dim NewPos As Point3d = GetLocationAfterReset(oAttRef.AlignmentPoint, AttGeoExt, oAttRef.GeometricExtents)
                                    oAttRef.AlignmentPoint = NewPos
                                Catch ex As Exception
                                    Continue For
                                End Try
                            End If
                        Next
                    End If
                ElseIf TypeOf oEnt Is AttributeDefinition Then
                    Dim attDefEnt As AttributeDefinition = CType(oEnt, AttributeDefinition)
                    ' Here pt2 lies on the mid-line of the attribute definition's own extents, so
                    ' the definition is reflected across its own centre line rather than across
                    ' the symbol axis.
                    TranslateItemidINBE(attDefEnt, FlipHorizontal, pt2)
                ElseIf TypeOf oEnt Is DBText Then
                    Dim oTextEnt As DBText = CType(oEnt, DBText)
                    If oTextEnt.TextString.Trim <> String.Empty Then
                        Dim AttGeoExt As Extents3d

                        Try
                            AttGeoExt = oTextEnt.GeometricExtents
                            oTextEnt.TransformBy(RevTextMirrorMatrix)
                            ' Single-line text is placed through Position, while MText below uses
                            ' Location. GetMTextExtents supplies the before and after extents for
                            ' MText.
                            oTextEnt.Position = GetLocationAfterReset(oTextEnt.Position, AttGeoExt, oTextEnt.GeometricExtents)
                        Catch ex As Exception
                            Continue For
                        End Try

                    End If

                ElseIf TypeOf oEnt Is MText Then
                    Dim oMTextEnt As MText = CType(oEnt, MText)
                    If oMTextEnt.Text.Trim <> String.Empty Then
                        Dim AttGeoExt As Extents3d
                        Try
                            AttGeoExt = GetMTextExtents(oMTextEnt)
                            oMTextEnt.TransformBy(RevTextMirrorMatrix)
                            oMTextEnt.Location = GetLocationAfterReset(oMTextEnt.Location, AttGeoExt, GetMTextExtents(oMTextEnt))
                        Catch ex As Exception
                            Continue For
                        End Try

                    End If
                End If

            Next

            ' Except for orifice discs, the centre of the flipped reference is measured again and
            ' the reference is moved so that centre lands on the original one. For example, an old
            ' centre of (5,2) and a new centre of (1,2) shift the position by (4,0). Orifice discs
            ' keep their insertion point as the base for the attribute moves.
            If Not oSymbolProperty.ISOrificeDisc(SymbolObjID) Then
                '------------------------------------------------------------
                'Calculate symbol center after flip horizontal  
                '------------------------------------------------------------
                m_maxPoint = oBlkRef.GeometryExtentsBestFit.MaxPoint
                m_minPoint = oBlkRef.GeometryExtentsBestFit.MinPoint
                SymbolRedrawCenterDisposition = _
                   New Point3d(m_minPoint.X + (m_maxPoint.X - m_minPoint.X) / 2, _
                               m_minPoint.Y + (m_maxPoint.Y - m_minPoint.Y) / 2, 0)

                oBlkRef.Position = oBlkRef.Position.TransformBy(Matrix3d.Displacement(SymbolRedrawCenterDisposition.GetVectorTo(SymbolCenter)))
                MirrorPostion = SymbolCenter
            Else
                MirrorPostion = oBlkRef.Position
            End If

            Dim oAttCol1 As AttributeCollection = oBlkRef.AttributeCollection

            ' The attributes of the outer reference are reflected across the line through
            ' MirrorPostion that matches the flip direction.
            RelocateSolenoidIDS(acTransMirror, MirrorPostion, FlipHorizontal, oAttCol1)

            ' Nothing is written unless every step above has completed without an exception.
            acTransMirror.Commit()
        Catch MirErr
            acTransMirror.Abort()
        Finally
            acTransMirror.Dispose()
            MirrorLock.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' TranslateItemidINBE reflects an attribute definition's alignment point across basepoint:
    ''' along X for a horizontal flip and along Y for a vertical flip. The other coordinate is kept
    ''' and Z becomes 0. With both values positive, an alignment X of 3 and a base X of 5 give a
    ''' difference of 2 and a new X of 7.
    ''' </summary>
    Public Sub TranslateItemidINBE(ByVal attrdef As AttributeDefinition, ByVal fliphorizontal As Boolean, ByVal basepoint As Point3d)
        Dim attalignpt As Point3d = CType(attrdef, DBText).AlignmentPoint

        Dim AttTranlateMatrix As Matrix3d
        If fliphorizontal = True Then
            If attalignpt.X < basepoint.X Then
                Dim DiffValue As Double = Math.Abs(Math.Abs(basepoint.X) - Math.Abs(attalignpt.X))
                Dim NewPoint As New Point3d(basepoint.X + DiffValue, attalignpt.Y, 0)
                AttTranlateMatrix = Matrix3d.Displacement(attalignpt.GetVectorTo(NewPoint))
            Else
                Dim DiffValue As Double = Math.Abs(Math.Abs(attalignpt.X) - Math.Abs(basepoint.X))
                Dim NewPoint As New Point3d(basepoint.X - DiffValue, attalignpt.Y, 0)
                AttTranlateMatrix = Matrix3d.Displacement(attalignpt.GetVectorTo(NewPoint))
            End If
        Else
            ' For a vertical flip, a point above the base goes the same distance below it, and a
            ' point below goes above. With a base Y of 4, a Y of 6 becomes 2.
            If attalignpt.Y > basepoint.Y Then
                Dim DiffValue As Double = Math.Abs(Math.Abs(attalignpt.Y) - Math.Abs(basepoint.Y))
                Dim NewPoint As New Point3d(attalignpt.X, basepoint.Y - DiffValue, 0)
                AttTranlateMatrix = Matrix3d.Displacement(attalignpt.GetVectorTo(NewPoint))
            Else
                Dim DiffValue As Double = Math.Abs(Math.Abs(basepoint.Y) - Math.Abs(attalignpt.Y))
                Dim NewPoint As New Point3d(attalignpt.X, basepoint.Y + DiffValue, 0)
                AttTranlateMatrix = Matrix3d.Displacement(attalignpt.GetVectorTo(NewPoint))
            End If
        End If

        ' If the new alignment point cannot be assigned, the error is ignored and the definition
        ' stays where it was.
        Try
            attrdef.AlignmentPoint = CType(attrdef, DBText).AlignmentPoint.TransformBy(AttTranlateMatrix)
        Catch

        End Try


    End Sub

    ' Relocates the solenoid around the basepoint  
    ' after the symbol has been horizotally or vertically mirrored.

    ' 1. Get the coordinate of the text attribute in the solenoid. 
    ' 2. Offset text atrribute from the basepont in x and y 
    ' 3. Relocate the attribute.


    Private Function RelocateSolenoidIDS(ByVal acTrans As Transaction, ByVal BasePoint As Point3d, ByVal FlipHorizontal As Boolean, _
                                         ByVal oAttCol As AttributeCollection) As Point3d

        ' Each attribute that is not erased is opened for write. Non-blank text has its extents
        ' centre reflected across BasePoint. For a horizontal flip, a centre X of 8 with a base X
        ' of 5 becomes 2. Blank attributes are erased unless their tag contains SOLENOID, which is
        ' checked case-insensitively.
        For Each objid As Object In oAttCol

            Dim oAttID As ObjectId = objid

            If oAttID.IsErased = False Then
                Dim oAttRef As AttributeReference = acTrans.GetObject(oAttID, OpenMode.ForWrite)

                If oAttRef.TextString <> "" Then

                    ' Multiline attributes are rebuilt and realigned first, so that the extents
                    ' read next match their current content.
                    If oAttRef.IsMTextAttribute Then
                        oAttRef.UpdateMTextAttribute()
                        oAttRef.AdjustAlignment(acDoc.Database)
                    End If

                    Dim pt1 As Point3d = oAttRef.GeometricExtents.MaxPoint
                    Dim pt2 As Point3d = oAttRef.GeometricExtents.MinPoint
                    Dim ptCtr As Point3d = New Point3d(pt2.X + (pt1.X - pt2.X) / 2, pt2.Y + (pt1.Y - pt2.Y) / 2, 0)

                    Dim SymbMoveCenterMatrix As Matrix3d

                    If FlipHorizontal Then
                        If ptCtr.X < BasePoint.X Then
                            Dim DiffValue As Double = Math.Abs(BasePoint.X - ptCtr.X)
                            Dim NewPoint As New Point3d(BasePoint.X + DiffValue, ptCtr.Y, 0)
                            SymbMoveCenterMatrix = Matrix3d.Displacement(ptCtr.GetVectorTo(NewPoint))
                        Else
                            Dim DiffValue As Double = Math.Abs(ptCtr.X - BasePoint.X)
                            Dim NewPoint As New Point3d(BasePoint.X - DiffValue, ptCtr.Y, 0)
                            SymbMoveCenterMatrix = Matrix3d.Displacement(ptCtr.GetVectorTo(NewPoint))
                        End If
                    Else
                        If ptCtr.Y > BasePoint.Y Then
                            Dim DiffValue As Double = Math.Abs(ptCtr.Y - BasePoint.Y)
                            Dim NewPoint As New Point3d(ptCtr.X, BasePoint.Y - DiffValue, 0)
                            SymbMoveCenterMatrix = Matrix3d.Displacement(ptCtr.GetVectorTo(NewPoint))
                        Else
                            Dim DiffValue As Double = Math.Abs(BasePoint.Y - ptCtr.Y)
                            Dim NewPoint As New Point3d(ptCtr.X, BasePoint.Y + DiffValue, 0)
                            SymbMoveCenterMatrix = Matrix3d.Displacement(ptCtr.GetVectorTo(NewPoint))
                        End If
                    End If

                    ' The whole attribute is moved by the centre's displacement, and its alignment
                    ' is then recomputed against the database.
                    oAttRef.TransformBy(SymbMoveCenterMatrix)
                    oAttRef.AdjustAlignment(acDoc.Database)
                Else
                    If oAttRef.Tag.ToUpperInvariant.Contains("SOLENOID") = False Then
                        oAttRef.Erase()
                    End If
                End If
            End If

        Next

    End Function

    ''' <summary>
    ''' GetTextPosBeforeFlip records the alignment point of each non-blank attribute that is not
    ''' erased, keyed by ObjectId; the first entry for an id wins. An AutoCAD runtime exception ends
    ''' the scan, and the points gathered so far are returned.
    ''' </summary>
    Private Function GetTextPosBeforeFlip(ByVal oAttCol As AttributeCollection, ByVal acTrans As Transaction) As Dictionary(Of ObjectId, Point3d)
        Dim oAttColDict As New Dictionary(Of ObjectId, Point3d)
        Try
            For Each objid As Object In oAttCol
                Dim oAttID As ObjectId = objid
                If Not oAttID.IsErased Then
                    Dim oAttRef As AttributeReference = acTrans.GetObject(oAttID, OpenMode.ForWrite)
                    If oAttRef.TextString <> "" Then
                        If Not oAttColDict.ContainsKey(oAttRef.ObjectId) Then
                            oAttColDict.Add(oAttRef.ObjectId, oAttRef.AlignmentPoint)
                        End If
                    End If
                End If
            Next

        Catch herr As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Return oAttColDict

    End Function

    ''' <summary>
    ''' SetTextPosAfterFlip writes the recorded alignment points back to matching non-blank
    ''' attributes and leaves attributes missing from the dictionary unchanged. An AutoCAD runtime
    ''' exception stops the remaining updates, but earlier ones are kept.
    ''' </summary>
    Private Sub SetTextPosAfterFlip(ByVal oAttCol As AttributeCollection, ByVal PosDict As Dictionary(Of ObjectId, Point3d), ByVal acTrans As Transaction)

        Try
            For Each objid As Object In oAttCol
                Dim oAttID As ObjectId = objid
                If Not oAttID.IsErased Then
                    Dim oAttRef As AttributeReference = acTrans.GetObject(oAttID, OpenMode.ForWrite)
                    If oAttRef.TextString <> "" Then
                        If PosDict.ContainsKey(oAttRef.ObjectId) Then
                            oAttRef.AlignmentPoint = PosDict(oAttRef.ObjectId)
                        End If
                    End If
                End If
            Next

        Catch herr As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

#End Region

End Class
