' Mirrors an inserted symbol (a block reference) left-right or top-bottom while keeping it where
' it was. It first records which attributes sit inside the symbol. It gives the reference its own
' copy of the block definition when the definition is shared, and always for subsystem symbols. It
' then mirrors every entity of the definition about an axis through the definition's base point,
' and mirrors text again about its own centre line. Afterwards it shifts the reference so its
' extents centre returns to the old centre, relocates attributes through RelocateSolenoidIDS, and
' records the flip in XData. All edits run in one transaction under a document lock and are
' committed together or aborted together.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports VB = Microsoft.VisualBasic
Imports HyDrawCAD_InsertSymbol

Partial Public Class CCommand

    ''' <summary>
    ''' FlipHorizontal True mirrors across the definition's Y axis (left-right); False mirrors
    ''' across its X axis (top-bottom). SymbolsObjID must identify a BlockReference, because it is
    ''' opened and cast as one.
    ''' </summary>
    Public Sub MirrorSymbol(ByVal SymbolsObjID As ObjectId,
                            ByVal FlipHorizontal As Boolean)
        ' The transaction is disposed in the Finally block inside the Using, so it is closed
        ' before the document lock is released.
        Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Using docloc As DocumentLock = acDoc.LockDocument
            Try
                Dim acBlkRef As BlockReference = oTrans.GetObject(SymbolsObjID, OpenMode.ForWrite)
                Dim acBlkTblRec As BlockTableRecord = oTrans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)
                'Consider attrib'
                Dim attCol As AttributeCollection = acBlkRef.AttributeCollection
                ' For each tag, holds whether AttRefPosIn reports the attribute position as inside
                ' the reference. This is captured before any mirroring, so RelocateSolenoidIDS
                ' sees the original layout. Tags must be unique on the reference, since
                ' Dictionary.Add throws on a repeated key.
                Dim i2nPosition As New Dictionary(Of String, Boolean)
                Dim dPositions As New Dictionary(Of String, Point3d)
                Dim eEntity As Entity
                Dim eAttribRef As AttributeReference
                For Each eAttribId As ObjectId In attCol
                    eEntity = oTrans.GetObject(eAttribId, OpenMode.ForRead)
                    If TypeOf eEntity Is AttributeReference Then
                        eAttribRef = eEntity
                        dPositions.Add(eAttribRef.Tag, eAttribRef.Position)
                        If Me.AttRefPosIn(acBlkRef, eAttribRef.Position) = True Then
                            i2nPosition.Add(eAttribRef.Tag, True)
                        Else
                            i2nPosition.Add(eAttribRef.Tag, False)
                        End If
                    End If
                Next
                Dim maxPT As Point3d = acBlkRef.GeometryExtentsBestFit().MaxPoint
                Dim minPT As Point3d = acBlkRef.GeometryExtentsBestFit().MinPoint
                ' Centre of the best-fit extents before mirroring; with extents min (0,0) and max
                ' (20,10) this is (10,5). The reference is moved back to this centre at the end.
                Dim insBP As Point3d = New Point3d(minPT.X + (maxPT.X - minPT.X) / 2, minPT.Y + (maxPT.Y - minPT.Y) / 2, 0) '中心點
                '原點
                Dim blkOriPT As Point3d
                ' The anchor is the top-centre point for a horizontal flip and the left-middle
                ' point otherwise. With the example above that is (10,10) or (0,5). It is only
                ' used by RelocateSolenoidIDS.
                If FlipHorizontal = True Then
                    blkOriPT = New Point3d(minPT.X + (maxPT.X - minPT.X) / 2, maxPT.Y, 0) '左右鏡射時原點
                Else
                    blkOriPT = New Point3d(minPT.X, minPT.Y + (maxPT.Y - minPT.Y) / 2, 0) '中間點
                End If

                '***********************************************************************
                'Make sure only this block is using the block table record
                If oSymbolProperty.IsValidSubSystem(acBlkRef) = True Then
                    ' For subsystem symbols the count includes this reference, so the definition
                    ' is copied whenever it has any reference. Other symbols are copied only when
                    ' another reference shares the definition, so other inserts of the same
                    ' definition are not mirrored too.
                    If acBlkTblRec.GetBlockReferenceIds(True, False).Count > 0 Then
                        Dim newBlockId As ObjectId
                        ' Wblock exports the definition into a temporary database, and Insert
                        ' brings it back as a new block table record. The reference is repointed
                        ' to it, a GUID name keeps it distinct, and the temporary database is
                        ' disposed.
                        Dim newBlock As Database = acDoc.Database.Wblock(acBlkTblRec.ObjectId)
                        newBlockId = acDoc.Database.Insert(String.Empty, newBlock, True)
                        acBlkRef.BlockTableRecord = newBlockId
                        acBlkTblRec = oTrans.GetObject(newBlockId, OpenMode.ForWrite)
                        acBlkTblRec.Name = Guid.NewGuid.ToString
                        newBlock.Dispose()
                    End If
                Else
                    If acBlkTblRec.GetBlockReferenceIds(True, False).Count > 1 Then
                        Dim newBlockId As ObjectId
                        Dim newBlock As Database = acDoc.Database.Wblock(acBlkTblRec.ObjectId)
                        newBlockId = acDoc.Database.Insert(String.Empty, newBlock, True)
                        acBlkRef.BlockTableRecord = newBlockId
                        acBlkTblRec = oTrans.GetObject(newBlockId, OpenMode.ForWrite)
                        acBlkTblRec.Name = Guid.NewGuid.ToString
                        newBlock.Dispose()
                    End If
                End If


                '******************************************************************
                acBlkTblRec.UpgradeOpen()

                ' Both mirror lines pass through the definition origin, which is the insertion
                ' base point. A horizontal flip negates X, so (3,2) becomes (-3,2); a vertical
                ' flip negates Y, so (3,2) becomes (3,-2).
                Dim matMirror As Matrix3d
                If FlipHorizontal = True Then
                    matMirror = Matrix3d.Mirroring(New Line3d(New Point3d(0, 0, 0), New Point3d(0, 1, 0))) '以Y軸鏡射
                Else
                    matMirror = Matrix3d.Mirroring(New Line3d(New Point3d(0, 0, 0), New Point3d(1, 0, 0))) '以X軸鏡射
                End If
                For Each blkObjID As ObjectId In acBlkTblRec
                    Dim eTrsEnt As Entity = oTrans.GetObject(blkObjID, OpenMode.ForWrite)
#Region "Transform"
                    If TypeOf eTrsEnt Is AttributeReference Then
                        Dim eTrsAttribRef As AttributeReference = eTrsEnt
                        ' Attributes tagged ITEM# are neither mirrored nor reset. Other attributes
                        ' with text have their IsMirroredInX/Y flag toggled so the glyphs read
                        ' normally again. The extents taken before the toggle and the extents
                        ' after it are passed to GetLocationAfterReset, whose result replaces the
                        ' position.
                        If eTrsAttribRef.Tag.ToUpperInvariant <> "ITEM#" Then
                            eTrsAttribRef.TransformBy(matMirror) '1.先轉換
                            If eTrsAttribRef.TextString.Trim <> String.Empty Then
                                Dim oriAttribRefExt As Extents3d = eTrsAttribRef.GeometricExtents
                                If FlipHorizontal = True Then
                                    eTrsAttribRef.IsMirroredInX = Not eTrsAttribRef.IsMirroredInX
                                Else
                                    eTrsAttribRef.IsMirroredInY = Not eTrsAttribRef.IsMirroredInY
                                End If

                                eTrsAttribRef.Position = GetLocationAfterReset(eTrsAttribRef.Position, oriAttribRefExt, eTrsAttribRef.GeometricExtents)
                            End If
                        End If
                        ' Skips the second, per-entity mirror below, because attribute references
                        ' have already been reset by the toggle.
                        Continue For
                    ElseIf TypeOf eTrsEnt Is BlockReference Then
                        Dim BlkRef As BlockReference = eTrsEnt
                        'DonotMirror HyDrawDesingnotes blockRef
                        If BlkRef.Name.Contains("HyDrawDesignNotes") = False Then
                            eTrsEnt.TransformBy(matMirror)
                        End If
                    Else
                        eTrsEnt.TransformBy(matMirror)
                    End If
#End Region

                    '2014.5月後將所有正反向文字一併翻轉
                    Dim eTrsEntOrgExt As Extents3d = New Extents3d
                    ' If GeometricExtents raises an AutoCAD runtime exception, the default
                    ' Extents3d is kept, and the mirror line below is built from it.
                    Try
                        eTrsEntOrgExt = eTrsEnt.GeometricExtents
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                    End Try
                    Dim oriPT, endPT As Point3d
                    ' Builds a line through the centre of the entity's extents: vertical for a
                    ' horizontal flip, horizontal otherwise. For min (2,4) and max (10,6), a
                    ' horizontal flip gives (6,4)-(6,6), the line x=6; a vertical flip gives
                    ' (2,5)-(10,5), the line y=5.
                    If FlipHorizontal = True Then
                        oriPT = New Point3d(eTrsEntOrgExt.MinPoint.X + (eTrsEntOrgExt.MaxPoint.X - eTrsEntOrgExt.MinPoint.X) / 2, eTrsEntOrgExt.MinPoint.Y, 0) '3.基準點
                        endPT = New Point3d(oriPT.X, eTrsEntOrgExt.MaxPoint.Y, 0)
                    Else
                        oriPT = New Point3d(eTrsEntOrgExt.MinPoint.X, eTrsEntOrgExt.MinPoint.Y + (eTrsEntOrgExt.MaxPoint.Y - eTrsEntOrgExt.MinPoint.Y) / 2, 0) '3.基準點
                        endPT = New Point3d(eTrsEntOrgExt.MaxPoint.X, oriPT.Y, 0)
                    End If
                    Dim IsMirrorTextReset As Boolean = False
                    ' Mirroring text a second time about its own centre line reverses the glyph
                    ' flip from the first mirror while keeping the text in the same box. This
                    ' matrix is used for MText and DBText.
                    Dim matrixMirror1 As Matrix3d = Matrix3d.Mirroring(New Line3d(oriPT, endPT))
                    If TypeOf eTrsEnt Is BlockReference Then
                        Dim oBlk As BlockReference = eTrsEnt
                        'IDSCircleBlcok Name的字頭都是*U  不翻轉 */
                        If oBlk.Name.ToUpperInvariant.StartsWith("*U") = True Then
                            IsMirrorTextReset = True '於IDSCircleBlcok定義於Block內文字才不隨CircleBlock翻轉
                        End If

                        Dim oBlkAttribRefList As New VB.Collection
                        Dim oBlkAttribCol As AttributeCollection = oBlk.AttributeCollection
                        Dim oBlkAttribRef As AttributeReference
                        For Each oBlkAttribRefId As ObjectId In oBlkAttribCol
                            Dim oTrsEntity As Entity = oTrans.GetObject(oBlkAttribRefId, OpenMode.ForWrite)
                            oBlkAttribRef = oTrsEntity
                            If IsMirrorTextReset = True Then
                                If FlipHorizontal = True Then
                                    ' The line is rebuilt from the nested block's extents, not
                                    ' from the attribute's own extents. So every attribute of that
                                    ' block is mirrored about one shared line.
                                    oriPT = New Point3d(eTrsEntOrgExt.MinPoint.X + (eTrsEntOrgExt.MaxPoint.X - eTrsEntOrgExt.MinPoint.X) / 2, eTrsEntOrgExt.MinPoint.Y, 0) '3.基準點
                                    endPT = New Point3d(oriPT.X, eTrsEntOrgExt.MaxPoint.Y, 0)
                                Else
                                    oriPT = New Point3d(eTrsEntOrgExt.MinPoint.X, eTrsEntOrgExt.MinPoint.Y + (eTrsEntOrgExt.MaxPoint.Y - eTrsEntOrgExt.MinPoint.Y) / 2, 0) '3.基準點
                                    endPT = New Point3d(eTrsEntOrgExt.MaxPoint.X, oriPT.Y, 0)
                                End If

                                matrixMirror1 = Matrix3d.Mirroring(New Line3d(oriPT, endPT))
                                ' An empty attribute gets the text 1 (converted to "1") so that
                                ' its extents can be measured. After it is mirrored and its
                                ' alignment point reset, the text is cleared again.
                                If oBlkAttribRef.TextString.Trim = "" Then
                                    oBlkAttribRef.TextString = 1
                                    Dim eOriAttribRefExt As Extents3d = oTrsEntity.GeometricExtents
                                    oTrsEntity.TransformBy(matrixMirror1)
                                    oBlkAttribRef.AlignmentPoint = GetLocationAfterReset(oBlkAttribRef.AlignmentPoint, eOriAttribRefExt, oTrsEntity.GeometricExtents)

                                    oBlkAttribRef.TextString = "" '反向後TEXTSTRING可能藏有值
                                Else
                                    Dim eOriAttribRefExt As Extents3d = oTrsEntity.GeometricExtents
                                    oTrsEntity.TransformBy(matrixMirror1)
                                    oBlkAttribRef.AlignmentPoint = GetLocationAfterReset(oBlkAttribRef.AlignmentPoint, eOriAttribRefExt, oTrsEntity.GeometricExtents)
                                End If
                            Else
                                If oBlkAttribRef.TextString.Trim <> String.Empty Then
                                    If FlipHorizontal = True Then
                                        oriPT = New Point3d(eTrsEntOrgExt.MinPoint.X + (eTrsEntOrgExt.MaxPoint.X - eTrsEntOrgExt.MinPoint.X) / 2, eTrsEntOrgExt.MinPoint.Y, 0) '3.基準點
                                        endPT = New Point3d(oriPT.X, eTrsEntOrgExt.MaxPoint.Y, 0)
                                    Else
                                        oriPT = New Point3d(eTrsEntOrgExt.MinPoint.X, eTrsEntOrgExt.MinPoint.Y + (eTrsEntOrgExt.MaxPoint.Y - eTrsEntOrgExt.MinPoint.Y) / 2, 0) '3.基準點
                                        endPT = New Point3d(eTrsEntOrgExt.MaxPoint.X, oriPT.Y, 0)
                                    End If
                                    Dim matrixMirror As Matrix3d = Matrix3d.Mirroring(New Line3d(oriPT, endPT))

                                    ' Errors from extents or the transform are swallowed per
                                    ' attribute, so one attribute cannot abort the whole mirror.
                                    Try
                                        Dim eOriAttribRefExt As Extents3d = oTrsEntity.GeometricExtents
                                        oTrsEntity.TransformBy(matrixMirror)
                                        Dim reLoc As Point3d = GetLocationAfterReset(oBlkAttribRef.AlignmentPoint, eOriAttribRefExt, oTrsEntity.GeometricExtents)
                                        oBlkAttribRef.AlignmentPoint = reLoc
                                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                                    End Try

                                End If
                            End If
                        Next
                    ElseIf TypeOf eTrsEnt Is MText Then

                        ' MText is measured with GetMTextExtents and its Location is reset. The
                        ' DBText branch below uses GeometricExtents and Position instead.
                        ' AttributeDefinition derives from DBText, so attribute definitions in the
                        ' definition take that branch.
                        Dim oMText As MText = eTrsEnt
                        If oMText.Text.Trim <> String.Empty Then
                            Try
                                Dim oriAttribRefExt = GetMTextExtents(oMText)
                                oMText.TransformBy(matrixMirror1)
                                oMText.Location = GetLocationAfterReset(oMText.Location, oriAttribRefExt, GetMTextExtents(oMText))
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception

                            End Try
                        End If
                    ElseIf TypeOf eTrsEnt Is DBText Then
                        Dim oDBText As DBText = eTrsEnt
                        If oDBText.TextString.Trim <> String.Empty Then
                            Try
                                Dim oriAttribRefExt As Extents3d = eTrsEnt.GeometricExtents
                                eTrsEnt.TransformBy(matrixMirror1)
                                oDBText.Position = GetLocationAfterReset(oDBText.Position, oriAttribRefExt, eTrsEnt.GeometricExtents)
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception

                            End Try
                        End If
                    End If

                Next

                Dim attCol2 As AttributeCollection = acBlkRef.AttributeCollection

                ' Recomputes the centre after mirroring and moves the reference by the vector from
                ' the new centre to the old one. If the old centre was (10,5) and the new one is
                ' (-10,5), the reference shifts by (20,0).
                maxPT = acBlkRef.GeometryExtentsBestFit().MaxPoint
                minPT = acBlkRef.GeometryExtentsBestFit().MinPoint
                Dim insAfterMirrorBP = New Point3d(minPT.X + (maxPT.X - minPT.X) / 2, minPT.Y + (maxPT.Y - minPT.Y) / 2, 0) '中心點
                acBlkRef.Position = acBlkRef.Position.TransformBy(Matrix3d.Displacement(insAfterMirrorBP.GetVectorTo(insBP)))
                ' Receives the pre-mirror anchor, the flip direction, the reference's attributes
                ' and the inside/outside flags recorded before mirroring.
                Me.RelocateSolenoidIDS(oTrans, blkOriPT, FlipHorizontal, attCol2, i2nPosition)

                ' The same subsystem test as in the copy step picks the XData routine. A
                ' horizontal flip sets the first flag and a vertical flip sets the second.
                If oSymbolProperty.IsValidSubSystem(acBlkRef) = True Then
                    If FlipHorizontal = True Then
                        UpdateFlipXDataForSubSystem(acBlkRef, oTrans, True, False, False, 0)
                    Else
                        UpdateFlipXDataForSubSystem(acBlkRef, oTrans, False, True, False, 0)
                    End If
                Else
                    If FlipHorizontal = True Then
                        Me.UpdateFlipXData(acBlkRef, oTrans, True, False, False)
                    Else
                        UpdateFlipXData(acBlkRef, oTrans, False, True, False)
                    End If
                End If

                ' Commits only after every step succeeds. An AutoCAD runtime exception aborts all
                ' edits, including the definition copy. Other exception types are not caught here,
                ' but Finally still disposes the transaction.
                oTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                oTrans.Abort()

            Finally
                oTrans.Dispose()
            End Try
        End Using


    End Sub

End Class
