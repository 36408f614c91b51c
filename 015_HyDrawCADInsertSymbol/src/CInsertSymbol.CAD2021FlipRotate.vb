' Adds or updates solenoid ID attributes on an inserted symbol, and mirrors or rotates inserted
' symbols. AddOrUpdateSolenoidID writes the ID text into an existing "Solenoid<n>ID" attribute
' reference. If there is none, it adds an attribute definition to the block definition, builds a
' matching reference on the insert and tags it with extended data. CAD2021FlipRotate works inside
' the caller's transaction. For a subsystem insert it transforms each entity of the block
' definition and then each attribute reference of the insert, so text stays upright and readable.
' For other inserts it hands the whole insert to MyMirrorSymbol or MyRotateSymbol.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcCol = Autodesk.AutoCAD.Colors
Imports RenneRo
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD2021_Utility

Partial Public Class CInsertSymbol


    ''' <summary>
    ''' Opens its own document lock and transaction, so it must not run inside another open
    ''' transaction on the same insert. The returned value is the Nothing assigned to solIDOid,
    ''' since nothing reassigns it. Any failure aborts the transaction and is rethrown to the
    ''' caller.
    ''' </summary>
    Private Function AddOrUpdateSolenoidID(oInsertedBlkRef As BlockReference,
                                           SolIndex As Integer, Propvalue As String, show As Boolean,
                                           TextAlignmentPosition As String, SolUSName As String,
                                           SolEUName As String, oPosition As Point3d, IsFlipUsed As Boolean,
                                           FlipHorizontal As Boolean, isRotated As Boolean, RotAngle As Double) As Object
        Dim solIDOid As Entity = Nothing
        If TextAlignmentPosition Is Nothing Then TextAlignmentPosition = String.Empty
        Dim oSetting = CUtility.ReadData(oDocument)
        ' The text height comes from the document's settings, not from a parameter, so every
        ' solenoid label on a drawing shares one size.
        Dim textHeight As Double = oSetting.DisplaySolenoidTextSize

        Dim ypt1, xpt As Double
        ' Labels stack further down as the index grows: with textHeight 2.5 and SolIndex 2,
        ' labelDistance is 2.5 * 1.5 * 2 + 2.5 = 10, and ypt1 then drops by 5.
        Dim labelDistance = textHeight * 1.5 * SolIndex + textHeight
        Try
            Dim attrb As String = "Solenoid" & SolIndex & "ID"
            ' xpt and ypt1 are filled by reference from the insert's best-fit extents; an empty
            ' alignment gets a per-index default there.
            GetTextLocationForSol(oInsertedBlkRef, SolIndex, TextAlignmentPosition, xpt, ypt1)
            ypt1 -= labelDistance / 2

            Dim isOK As Boolean = False

            ' ProtectedAutoWrite lets this method modify the database even when called outside a
            ' command context; the lock is released when the Using block ends.
            Using oDocLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Using oTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction()
                    Try

                        Dim oBlkRef As BlockReference
                        oBlkRef = oTrans.GetObject(oInsertedBlkRef.ObjectId, OpenMode.ForWrite)
                        ' The block definition is opened for write because a new attribute
                        ' definition may be appended to it below.
                        Dim ow As BlockTableRecord = oTrans.GetObject(oBlkRef.BlockTableRecord, OpenMode.ForWrite)


                        Dim positionPoint As New Point3d
                        Dim attdef As AttributeDefinition = Nothing
                        Dim atrFound As Boolean = False
                        Dim colAt As AttributeCollection = oBlkRef.AttributeCollection
                        ' Tags are compared case-insensitively, so "solenoid1id" on the insert
                        ' counts as the same attribute as "Solenoid1ID".
                        For Each oAt As ObjectId In colAt

                            Dim asr As AttributeReference = oTrans.GetObject(oAt, OpenMode.ForWrite)

                            If asr.Tag.ToUpperInvariant = attrb.ToUpperInvariant Then

                                ' Existing attribute: only text, height and visibility change;
                                ' position and extended data are left as they are.
                                asr.TextString = Propvalue
                                asr.Height = textHeight
                                asr.Invisible = Not show

                                atrFound = True
                                Exit For
                            ElseIf asr.Tag.ToUpperInvariant = ItemIDTag.ToUpperInvariant Then
                                positionPoint = asr.Position
                            End If

                        Next

                        ' No matching reference exists, so a definition and a reference must both
                        ' be created; a reference alone would not survive a block attribute sync.
                        If Not atrFound Then
                            ' attdef is Nothing before this call, and the copy below depends on it
                            ' holding a definition after this step, either the one created here or
                            ' whatever the call left in it.
                            If Not AtrbDefinitionExist(attdef, ItemIDTag, ow, oTrans) Then
                                attdef = New AttributeDefinition()
                                attdef.Tag = attrb
                                attdef.Visible = True
                                attdef.TextString = Propvalue
                                attdef.Position = New Point3d(1, 1, 0)
                                ' Height is divided by the insert's X scale so the displayed size
                                ' equals the setting: a 2.5 height on an insert scaled 0.5 becomes
                                ' 5 in block units.
                                attdef.Height = textHeight / oBlkRef.ScaleFactors.X
                                attdef.Preset = True
                                attdef.Justify = AttachmentPoint.MiddleCenter
                                ow.AppendEntity(attdef)
                                oTrans.AddNewlyCreatedDBObject(attdef, True)
                            End If


                            Dim attdef1 As New AttributeDefinition()
                            attdef1.CopyFrom(attdef)
                            ' The case-sensitive tag check erases the template just created here,
                            ' leaving only the copy; a definition that AtrbDefinitionExist left in
                            ' attdef under another tag stays.
                            If attdef.Tag = attrb Then attdef.Erase()
                            attdef1.TextString = Propvalue
                            attdef1.Height = textHeight / oBlkRef.ScaleFactors.X
                            attdef1.Invisible = Not show
                            attdef1.Justify = AttachmentPoint.MiddleCenter
                            Dim newPoint As Point3d = oPosition.TransformBy(oInsertedBlkRef.BlockTransform)
                            ' oPosition is used as given, in block-definition coordinates, not
                            ' transformed.
                            attdef1.Position = oPosition
                            attdef1.Tag = attrb

                            attdef1.LayerId = GetLayer(oDocument, oTrans, "ISO_TEX_DES")

                            ow.AppendEntity(attdef1)
                            oTrans.AddNewlyCreatedDBObject(attdef1, True)


                            Dim attref1 As AttributeReference = New AttributeReference()
                            ' SetAttributeFromBlock places the reference using the insert's
                            ' transform, so it follows the insert's position, scale and rotation.
                            attref1.SetAttributeFromBlock(attdef1, oBlkRef.BlockTransform)
                            oBlkRef.AttributeCollection.AppendAttribute(attref1)

                            Dim rbAttributes As ResultBuffer = New ResultBuffer()
                            ' The first extended-data item is a registered application name built
                            ' from the tag, so each solenoid index keeps its own data group.
                            rbAttributes.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, attrb))
                            rbAttributes.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SolUSName))
                            rbAttributes.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SolEUName))
                            ' Visibility is stored as 1 for shown and 0 for hidden, after the US
                            ' and EU names.
                            rbAttributes.Add(New TypedValue(DxfCode.ExtendedDataInteger32, Convert.ToInt32(show)))

                            SymbolProperty.AddXDataToEntity(oDocument, oTrans, attref1, rbAttributes, attrb)

                            ' The reference is registered with the transaction only after its
                            ' extended data is attached.
                            oTrans.AddNewlyCreatedDBObject(attref1, True)
                        End If

                        oTrans.Commit()

                    Catch ex As Exception
                        ' Abort undoes every change made in this transaction, including a
                        ' definition appended before the failure.
                        oTrans.Abort()
                        Throw
                    End Try
                End Using
            End Using

        Catch ex As Exception
            ' Passed on, so AddSolenoidInformation keeps the solenoid text it came from.
            Throw
        End Try
        Return solIDOid
    End Function

    ''' <summary>
    ''' Only TextAlignmentPosition is ByVal; the defaults applied here are not seen by the caller.
    ''' </summary>
    Private Sub GetTextLocationForSol(visSymbolShape As BlockReference, SolIndex As Integer,
                                      TextAlignmentPosition As String, ByRef xpt As Double,
                                      ByRef ypt As Double)
        ' Solenoid 2 defaults to the right-bottom corner and every other index to left-bottom, so
        ' two labels on one symbol do not overlap.
        If SolIndex = 2 Then
            If TextAlignmentPosition Is Nothing Then
                TextAlignmentPosition = "RIGHT|BOTTOM"
            ElseIf TextAlignmentPosition.Trim = String.Empty Then
                TextAlignmentPosition = "RIGHT|BOTTOM"
            End If
        Else
            If TextAlignmentPosition Is Nothing Then
                TextAlignmentPosition = "LEFT|BOTTOM"
            ElseIf TextAlignmentPosition.Trim = String.Empty Then
                TextAlignmentPosition = "LEFT|BOTTOM"
            End If
        End If
        ' GeometryExtentsBestFit gives world-coordinate bounds of the whole insert.
        Dim xMax As Double = visSymbolShape.GeometryExtentsBestFit.MaxPoint.X
        Dim xMin As Double = visSymbolShape.GeometryExtentsBestFit.MinPoint.X
        Dim yMax As Double = visSymbolShape.GeometryExtentsBestFit.MaxPoint.Y
        Dim yMin As Double = visSymbolShape.GeometryExtentsBestFit.MinPoint.Y

        ' Matching is case-sensitive; an alignment with neither "LEFT" nor "RIGHT" leaves xpt at
        ' the caller's value, and the same holds for ypt below.
        If TextAlignmentPosition.Contains("LEFT") Then
            xpt = xMin
        ElseIf TextAlignmentPosition.Contains("RIGHT") Then
            xpt = xMax
        End If
        If TextAlignmentPosition.Contains("TOP") Then
            ypt = yMax
        ElseIf TextAlignmentPosition.Contains("BOTTOM") Then
            ypt = yMin
        End If
    End Sub

    ''' <summary>
    ''' Flipping takes precedence: when either flip flag is set, angleR is ignored. Every object is
    ''' opened through trans, so the caller commits or aborts all changes.
    ''' </summary>
    Public Sub CAD2021FlipRotate(flipHorz As Boolean, flipVert As Boolean, angleR As Double,
                                 trans As Transaction, oInsertedBlkRef As BlockReference, obid As ObjectId)
        Dim oUtility As New CCommand
        If flipHorz Or flipVert Then
            ' A subsystem's parts are moved one by one inside its block definition rather than
            ' transforming the insert, which keeps nested symbols and text readable.
            If IsSubSystem Then
                Dim mirr As Matrix3d
                If flipHorz Then
                    ' The mirror axis passes through the block's own origin, so positions are
                    ' mirrored in block-definition coordinates.
                    mirr = Matrix3d.Mirroring(New Line3d(New Point3d, New Point3d(0, 1, 0)))
                Else
                    mirr = Matrix3d.Mirroring(New Line3d(New Point3d, New Point3d(1, 0, 0)))
                End If
                Dim otr As BlockTableRecord = trans.GetObject(oInsertedBlkRef.BlockTableRecord, OpenMode.ForRead)
                For Each oid As ObjectId In otr
                    Dim oEnt As Entity = trans.GetObject(oid, OpenMode.ForWrite)
                    If TypeOf oEnt Is BlockReference Then
                        Dim thisBlkRef As BlockReference = DirectCast(oEnt, BlockReference)
                        Dim pt1 = thisBlkRef.Position.TransformBy(mirr)

                        ' The nested symbol is mirrored in place first, then moved so its
                        ' insertion point lands at the mirrored position computed beforehand.
                        MyMirrorSymbol(thisBlkRef.ObjectId, flipHorz)

                        Dim disMatrix1 = Matrix3d.Displacement(thisBlkRef.Position.GetVectorTo(pt1))
                        thisBlkRef.TransformBy(disMatrix1)

                    ElseIf TypeOf oEnt Is AttributeDefinition Then
                        Dim atrDef As AttributeDefinition = DirectCast(oEnt, AttributeDefinition)
                        ' Attribute definitions are only moved, so their text is never mirrored:
                        ' the alignment point goes to its mirror image.
                        Dim pt1 = atrDef.AlignmentPoint.TransformBy(mirr)
                        Dim disMatrix1 = Matrix3d.Displacement(atrDef.AlignmentPoint.GetVectorTo(pt1))
                        atrDef.TransformBy(disMatrix1)
                    ElseIf TypeOf oEnt Is DBText Then
                        Dim textE = DirectCast(oEnt, DBText)
                        If textE.TextString <> "" Then
                            Dim oldextents = oEnt.GeometricExtents

                            If flipHorz Then
                                ' Clearing the mirror flag keeps the text reading left to right or
                                ' upright after the flip.
                                textE.IsMirroredInX = False
                            Else
                                textE.IsMirroredInY = False
                            End If

                            ' Re-anchors the text after the flag change so its extents stay where
                            ' they were before the reset.
                            GetLocationAfterResetUsedINRotate(oldextents, oEnt.GeometricExtents, textE)


                            Dim maxP As Point3d = oEnt.GeometricExtents.MaxPoint
                            Dim minP As Point3d = oEnt.GeometricExtents.MinPoint
                            ' The extents' centre is mirrored rather than the insertion point, so
                            ' text of any justification swaps sides symmetrically.
                            Dim cP As New Point3d(minP.X + (maxP.X - minP.X) / 2,
                                                  minP.Y + (maxP.Y - minP.Y) / 2, 0)
                            Dim pt1 = cP.TransformBy(mirr)
                            Dim disMatrix = Matrix3d.Displacement(cP.GetVectorTo(pt1))
                            textE.Position = textE.Position.TransformBy(disMatrix)
                        End If
                    ElseIf TypeOf oEnt Is MText Then
                        ' MText in the definition is left untouched by a flip.
                        Continue For
                    Else 'for dimension lines
                        ' Any other entity, such as dimension lines, is mirrored outright.
                        oEnt.TransformBy(mirr)
                    End If
                Next
                ' Attribute references are in world space, so the mirror axis now runs through the
                ' insert's position: with the insert at (10,5) and a horizontal flip, an attribute
                ' centred at (12,7) moves by (-4,0).
                If flipHorz Then
                    Dim pt1 As Point3d = oInsertedBlkRef.Position
                    mirr = Matrix3d.Mirroring(New Line3d(pt1, New Point3d(oInsertedBlkRef.Position.X, oInsertedBlkRef.Position.Y + 1, 0)))
                Else
                    Dim pt1 As Point3d = oInsertedBlkRef.Position
                    mirr = Matrix3d.Mirroring(New Line3d(pt1, New Point3d(oInsertedBlkRef.Position.X + 1, oInsertedBlkRef.Position.Y, 0)))
                End If
                For Each attrId As ObjectId In oInsertedBlkRef.AttributeCollection
                    Dim attrRef As AttributeReference = trans.GetObject(attrId, OpenMode.ForWrite)
                    ' Blank attributes are skipped, so their extents are never read.
                    If attrRef.TextString.Trim <> String.Empty Then
                        Dim maxP As Point3d = attrRef.GeometricExtents.MaxPoint
                        Dim minP As Point3d = attrRef.GeometricExtents.MinPoint
                        Dim cP As New Point3d(minP.X + (maxP.X - minP.X) / 2,
                                              minP.Y + (maxP.Y - minP.Y) / 2, 0)
                        Dim pt1 = cP.TransformBy(mirr)
                        attrRef.TransformBy(Matrix3d.Displacement(cP.GetVectorTo(pt1)))
                    End If

                Next

            Else
                ' Non-subsystem symbols are mirrored whole through their ObjectId.
                MyMirrorSymbol(obid, flipHorz)
            End If
        ElseIf angleR <> 0 Then
            If IsSubSystem Then
                Dim otr As BlockTableRecord = trans.GetObject(oInsertedBlkRef.BlockTableRecord, OpenMode.ForRead)
                ' Rotation is about the Z axis through the block-definition origin, matching the
                ' block's own coordinate space.
                Dim mirr As Matrix3d = Matrix3d.Rotation(angleR, New Vector3d(0, 0, 1), New Point3d(0, 0, 0))
                For Each oid As ObjectId In otr

                    Dim oEnt As Entity = trans.GetObject(oid, OpenMode.ForWrite)
                    If TypeOf oEnt Is BlockReference Then
                        Dim thisBlkRef As BlockReference = DirectCast(oEnt, BlockReference)
                        Dim pt1 = thisBlkRef.Position.TransformBy(mirr)

                        ' Same order as the flip case: rotate the nested symbol, then move it to
                        ' the rotated insertion point.
                        MyRotateSymbol(trans, thisBlkRef, angleR)

                        thisBlkRef.TransformBy(Matrix3d.Displacement(thisBlkRef.Position.GetVectorTo(pt1)))

                    ElseIf TypeOf oEnt Is AttributeDefinition Then
                        Dim atrDef As AttributeDefinition = DirectCast(oEnt, AttributeDefinition)
                        atrDef.TransformBy(mirr)
                        ' Attribute definitions move with the rotation but are reset to
                        ' horizontal.
                        atrDef.Rotation = 0
                    ElseIf TypeOf oEnt Is DBText Then
                        Dim textE = DirectCast(oEnt, DBText)
                        If textE.TextString.Trim <> String.Empty Then
                            textE.TransformBy(mirr)
                            Try
                                Dim oldextents = textE.GeometricExtents
                                ' Item ID and accessory ID text is always kept horizontal,
                                ' whatever the angle.
                                If oUtility.GetENVtextPropertyName(textE).ToString.ToUpperInvariant = "ITEMID" _
                                    Or oUtility.GetENVtextPropertyName(textE).ToString.Contains("AccessoryID") _
                                    Then
                                    textE.Rotation = 0
                                Else
                                    ' Other text is corrected only if it would read upside down: a
                                    ' rotation of pi becomes 0 and 3pi/2 becomes pi/2. Rounding to
                                    ' 10 places absorbs floating-point noise from the transform.
                                    If Math.Round(textE.Rotation, 10) = Math.Round(Math.PI, 10) Then
                                        textE.Rotation = 0
                                    ElseIf Math.Round(textE.Rotation, 10) = Math.Round((3 * Math.PI) / 2, 10) Then
                                        textE.Rotation = Math.PI * 0.5
                                    End If
                                End If

                                ' The old extents are read after the rotation but before the
                                ' reset, so the text is shifted back to the spot the rotation gave
                                ' it.
                                textE.Position = GetLocationAfterReset(textE.Position, oldextents, textE.GeometricExtents)
                            Catch ex As Exception
                                ' A failure here is only reported, and the loop carries on with
                                ' the next entity.
                                oDocument.Editor.WriteMessage(vbLf & "Text rotation could not be adjusted: " & ex.Message)
                            End Try
                        End If
                    ElseIf TypeOf oEnt Is MText Then
                        Dim textE = DirectCast(oEnt, MText)
                        ' Only MText that carries connection-text extended data is rotated; other
                        ' MText stays where it is.
                        If isConnectionText(textE) Then
                            textE.TransformBy(mirr)
                            Try
                                Dim oldextents = textE.GeometricExtents
                                ' Same upside-down correction as for DBText, compared at 2
                                ' decimals; errors here are silently ignored.
                                If Math.Round(textE.Rotation, 2) = Math.Round(Math.PI, 2) Then
                                    textE.Rotation = 0
                                ElseIf Math.Round(textE.Rotation, 2) = Math.Round((3 * Math.PI) / 2, 2) Then
                                    textE.Rotation = Math.PI * 0.5
                                End If
                                textE.Location = GetLocationAfterReset(textE.Location, oldextents, textE.GeometricExtents)
                            Catch ex As Exception
                            End Try
                        End If
                    Else 'for dimension lines
                        oEnt.TransformBy(mirr)
                    End If
                Next

                ' Attribute references rotate about the insert's world position, not the block
                ' origin.
                mirr = Matrix3d.Rotation(angleR, New Vector3d(0, 0, 1), oInsertedBlkRef.Position)
                For Each attrId As ObjectId In oInsertedBlkRef.AttributeCollection
                    Dim attrRef As AttributeReference = trans.GetObject(attrId, OpenMode.ForWrite)
                    attrRef.TransformBy(mirr)
                    ' The upper-cased tag is compared to ItemIDTag as it stands, while the
                    ' AccessoryID check is case-sensitive; matching attributes are set back to
                    ' horizontal.
                    If attrRef.Tag.ToUpperInvariant = ItemIDTag _
                        Or attrRef.Tag.Contains("AccessoryID") Then
                        attrRef.Rotation = 0
                    End If
                Next
            Else
                ' Non-subsystem symbols are rotated whole.
                MyRotateSymbol(trans, oInsertedBlkRef, angleR)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the MText has extended data registered under "HyDrawConText", which marks
    ''' it as connection text.
    ''' </summary>
    Private Function isConnectionText(oText As MText) As Boolean
        Dim rb As ResultBuffer = oText.GetXDataForApplication("HyDrawConText")
        If Not rb Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
