' Rotates a symbol's block definition in place, and inserts a drawing file's model space into the
' active document as loose entities. RotateSymbol gives the reference its own copy of the
' definition when other references share it. It then turns the definition's contents and the
' reference's attributes, puts attribute text back at a readable angle, and finally shifts the
' reference so its extents stay centred where they were; GetLocationAfterReset supplies each of
' those centre-keeping shifts. InsertStack and InsertStack_1 read the file into a side database
' and insert it as a temporary block definition for a dragged preview. They then erase that
' definition and, unless the pick failed, clone the file's model-space entities into the document
' and pass the id map, base point and chosen point to UpdateEntityMaping.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports VB = Microsoft.VisualBasic
Imports HyDrawCAD2021_Utility
Imports RenneRo

Partial Public Class CInsertSymbol

    ''' <summary>
    ''' RotationAngle is in radians, as Matrix3d.Rotation expects. acTrans must be open, and blkRef
    ''' must be open for write because its BlockTableRecord and Position are assigned below.
    ''' </summary>
    Public Sub RotateSymbol(ByVal acTrans As Transaction, ByVal blkRef As BlockReference, ByVal RotationAngle As Double)
        Dim btr As BlockTableRecord = CType(acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument

        Dim maxPt, minPt, cPoint As Point3d
        maxPt = blkRef.GeometryExtentsBestFit.MaxPoint
        minPt = blkRef.GeometryExtentsBestFit.MinPoint
        ' Midpoint of the best-fit extents with Z dropped: corners (2,1) and (6,5) give (4,3). It
        ' is the pivot for the reference's own attributes below.
        cPoint = New Point3d(((maxPt.X - minPt.X) / 2) + minPt.X, ((maxPt.Y - minPt.Y) / 2) + minPt.Y, 0)
        ' Extents before any change, used at the end to put the rotated reference back on the same
        ' centre.
        Dim oExtentsBlkBefore As Extents3d = blkRef.GeometricExtents

        ' Rotating a shared definition in place would turn every other reference to it too. So
        ' when more than one direct reference exists, the definition is copied and this reference
        ' is moved onto the copy.
        If btr.GetBlockReferenceIds(True, False).Count > 1 Then
            'make block one reference only
            Dim btrObjectId As ObjectId
            Dim objMap As Database
            ' Wblock copies the definition into a separate database, and Insert brings it back as
            ' a new definition. The GUID name set below keeps the copy from colliding with any
            ' existing block name.
            objMap = doc.Database.Wblock(btr.ObjectId)
            btrObjectId = doc.Database.Insert(String.Empty, objMap, True)
            blkRef.BlockTableRecord = btrObjectId
            btr = CType(acTrans.GetObject(btrObjectId, OpenMode.ForWrite), BlockTableRecord)
            btr.Name = Guid.NewGuid.ToString
            objMap.Dispose()
        End If

        ' On the unshared path btr was opened ForRead, so write access is needed before its
        ' entities are changed.
        btr.UpgradeOpen()

        Dim trans As Matrix3d
        Dim atts As AttributeCollection

        RotationAngle = RotationAngle

        ' The rotation axis passes through the definition's origin, so the contents swing about
        ' the block's base point; the final position shift compensates for that displacement.
        trans = Matrix3d.Rotation(RotationAngle, New Autodesk.AutoCAD.Geometry.Vector3d(0, 0, 1), New Autodesk.AutoCAD.Geometry.Point3d())

        Dim btrIterator As BlockTableRecordEnumerator = btr.GetEnumerator()
        While btrIterator.MoveNext()
            Dim ent As Entity = acTrans.GetObject(btrIterator.Current, OpenMode.ForWrite)
            ' Attribute definitions inside the definition take the separate path below, which keeps
            ' their text readable.
            If Not TypeOf ent Is AttributeDefinition Then
                ' Everything except attribute definitions gets the full rotation. The nested-block
                ' and MText branches below change nothing further.
                ent.TransformBy(trans)
                If TypeOf ent Is BlockReference Then
                    Dim bl As BlockReference = ent
                    Dim blAttList As New Collection
                    Dim blAtts As AttributeCollection
                    blAtts = bl.AttributeCollection
                    For Each blAttId As ObjectId In blAtts
                        Dim blAttRef As AttributeReference
                        blAttRef = acTrans.GetObject(blAttId, OpenMode.ForWrite)

                        If blAttRef.TextString.Trim <> "" Then
                        End If

                    Next
                ElseIf TypeOf ent Is MText Then
                    Dim objMText As MText = ent
                    If objMText.Text.Trim <> "" Then
                        Try
                        Catch ex As System.Exception
                        End Try
                    End If

                ElseIf TypeOf ent Is DBText Then
                    Dim objText As DBText = ent
                    If objText.TextString.Trim <> "" Then
                        Try
                            ' Only a text that is exactly "?" is set back to angle 0, so it stays
                            ' horizontal after the turn.
                            If objText.TextString = "?" Then objText.Rotation = 0
                        Catch ex As System.Exception
                        End Try
                    End If
                End If
            Else
                Dim oTextRef As AttributeDefinition = ent
                ' The tag is upper-cased before the comparison. Attribute definitions carrying
                ' ItemIDTag are left completely untouched.
                If oTextRef.Tag.ToUpperInvariant <> ItemIDTag Then

                    oTextRef.TransformBy(trans)

                    If oTextRef.TextString.Trim <> "" Then
                        Dim oExtentsBefore As Extents3d = oTextRef.GeometricExtents
                        ' Subtracting the angle cancels the rotation the transform just added, so
                        ' the text keeps its earlier angle. The extents were captured before this
                        ' reset, and the next line moves the text so its centre returns to where
                        ' the rotation placed it.
                        oTextRef.Rotation = oTextRef.Rotation - RotationAngle
                        oTextRef.Position = GetLocationAfterReset(oTextRef.Position, oExtentsBefore, oTextRef.GeometricExtents)
                    End If
                End If
            End If
        End While

        ' The current UCS Z axis is the axis for attribute references; in the world UCS that is
        ' (0,0,1).
        Dim oUCS As Matrix3d = doc.Editor.CurrentUserCoordinateSystem
        Dim oCoordSys3d As CoordinateSystem3d = oUCS.CoordinateSystem3d

        Dim attId As ObjectId
        For Each attId In blkRef.AttributeCollection
            Dim attRef As AttributeReference
            attRef = acTrans.GetObject(attId, OpenMode.ForWrite)
            ' Empty texts and the ItemIDTag attribute are skipped. Here the tag is trimmed but not
            ' upper-cased.
            If attRef.TextString <> "" And attRef.Tag.Trim <> ItemIDTag Then

                Dim dAngleBefore As Double
                dAngleBefore = attRef.Rotation

                ' Attribute references belong to the reference, not to the definition, so they are
                ' turned separately about the reference's pre-rotation centre.
                attRef.TransformBy(Matrix3d.Rotation(RotationAngle, oCoordSys3d.Zaxis, cPoint))

                ' Captured after the turn but before the angle reset. The reset then re-centres
                ' the text on this spot.
                Dim oExtentsBefore As Extents3d = attRef.GeometricExtents

                attRef.Rotation = dAngleBefore

                attRef.Position = GetLocationAfterReset(attRef.Position, oExtentsBefore, attRef.GeometricExtents)
            End If
        Next
        ' Re-points the reference at btr, which is the copy when the definition was shared.
        blkRef.BlockTableRecord = btr.ObjectId
        btr.Dispose()
        maxPt = blkRef.GeometryExtentsBestFit.MaxPoint
        minPt = blkRef.GeometryExtentsBestFit.MinPoint

        ' After the definition's contents swing about its base point, the reference's extents have
        ' moved. This shift returns their centre to the one recorded before rotating.
        blkRef.Position = GetLocationAfterReset(blkRef.Position, oExtentsBlkBefore, blkRef.GeometricExtents)
    End Sub

    ''' <summary>
    ''' Moves LocationPoint by the vector from the centre of ExtentsAfter to the centre of
    ''' ExtentsBefore. Before (0,0)-(4,2) has centre (2,1); after (1,1)-(3,5) has centre (2,3); the
    ''' vector is (0,-2), so (5,5) becomes (5,3). The swapped MaxPt/MinPt names do not matter
    ''' because the midpoint formula is symmetric. Both centres have Z 0, so the point keeps its Z.
    ''' </summary>
    Private Function GetLocationAfterReset(ByVal LocationPoint As Point3d, ByVal ExtentsBefore As Extents3d, ByVal ExtentsAfter As Extents3d) As Point3d

        Dim MaxPt, MinPt As Point3d
        Dim CenterOfExtentsBefore, CenterOfExtentsAfter As Point3d

        MaxPt = ExtentsBefore.MinPoint
        MinPt = ExtentsBefore.MaxPoint
        CenterOfExtentsBefore = New Point3d(((MinPt.X - MaxPt.X) / 2) + MaxPt.X, ((MinPt.Y - MaxPt.Y) / 2) + MaxPt.Y, 0)

        MaxPt = ExtentsAfter.MinPoint
        MinPt = ExtentsAfter.MaxPoint
        CenterOfExtentsAfter = New Point3d(((MinPt.X - MaxPt.X) / 2) + MaxPt.X, ((MinPt.Y - MaxPt.Y) / 2) + MaxPt.Y, 0)
        GetLocationAfterReset = LocationPoint.TransformBy(Matrix3d.Displacement(CenterOfExtentsAfter.GetVectorTo(CenterOfExtentsBefore)))
        Return GetLocationAfterReset
    End Function
    ''' <summary>
    ''' Returns False when the file does not exist. Otherwise it returns True, including when the
    ''' point pick fails and nothing is cloned.
    ''' </summary>
    Public Function InsertStack(ByVal drawingPath As String) As Boolean
        Dim sReturnMessage As String
        Dim oUtil As New CUtility
        Dim oSettings As Settings

        If System.IO.File.Exists(drawingPath) = False Then
            sReturnMessage = oResManager.GetString("DrawingFileNotExistOrUsingAHyDrawEvalVersion.")
            Exit Function
        Else
            'Make sure that the scale factor is set based on linear unit

            oSettings = CUtility.ReadData(oDocument)

            ' Metric drawings get 1/25.4 rounded to six places (0.03937), and other drawings get
            ' 1. The value is passed to the preview.
            If oSettings.DrawingUnit = Settings.EnumUnitType.kMetric Then
                '25.4 MM = 1 Inch
                ScaleFactor = Math.Round(1 / 25.4, 6)
            Else
                ScaleFactor = 1
            End If
        End If

        oSettings = Nothing

        ' A fresh GUID on every call, handed to the preview as the block name.
        mvarInsertedBlockName = Guid.NewGuid.ToString

        Dim oNewBlockInsertedId As ObjectId

        Dim oIdMapping As New IdMapping
        Dim oObjectIds As New ObjectIdCollection

        ' A side database with no default drawing and no document. Disposing it at End Using
        ' releases the read file.
        Using oTempDatabase As New Database(False, True)

            With oTempDatabase
                .ReadDwgFile(drawingPath, System.IO.FileShare.Read, True, "")

                ' Inserts the whole source drawing as a block definition, whose id is what the
                ' preview drags. Passing True keeps the side database intact, so its entities can
                ' still be cloned below.
                oNewBlockInsertedId = oDocument.Database.Insert(String.Empty, oTempDatabase, True)

                Using oTr As Transaction = .TransactionManager.StartTransaction
                    Dim oBlkTable As BlockTable
                    Dim oBlkTableRecord As BlockTableRecord
                    Dim oEnt As Entity

                    oBlkTable = oTr.GetObject(oTempDatabase.BlockTableId, OpenMode.ForRead)
                    oBlkTableRecord = oTr.GetObject(oBlkTable(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                    Dim oEntEnumerator As BlockTableRecordEnumerator

                    oEntEnumerator = oBlkTableRecord.GetEnumerator
                    ' Collects the id of every model-space entity in the source drawing; these ids
                    ' are the set to clone.
                    While oEntEnumerator.MoveNext
                        oEnt = oTr.GetObject(oEntEnumerator.Current, OpenMode.ForRead)
                        oObjectIds.Add(oEnt.ObjectId)
                    End While
                    oTr.Commit()

                    ' Base point of the source drawing, later paired with the chosen point in
                    ' UpdateEntityMaping.
                    Dim ptBase As Point3d = .Insbase

                    Dim AllowDBClone As Boolean = False
                    Dim oPt As New Point3d()
                    If AskInsertionPoint = True Then
                        Dim oSymbolPreview As New SymbolPreview(mvarInsertedBlockName, ScaleFactor, False, False, False, False)
                        ' A failed pick sets AllowDBClone to True, and True means the cloning step
                        ' below is skipped.
                        If oSymbolPreview.DoGetPoint(oNewBlockInsertedId) = False Then
                            AllowDBClone = True
                        End If

                        oPt = oSymbolPreview.InSertionPoint
                        oSymbolPreview = Nothing
                    Else
                        'Assign the given insertion point
                        oPt = New Point3d(Me.InsertPointX, Me.InsertPointY, 0)
                    End If

                    ' The document is locked for the duration of the write.
                    Using acDocLock As DocumentLock = oDocument.LockDocument()
                        Using Tr As Transaction = oDocument.Database.TransactionManager.StartTransaction

                            Dim acBlkTbl As BlockTable
                            Dim acBlkTblRec As BlockTableRecord
                            Dim acNewBlkRef As BlockTableRecord


                            acBlkTbl = Tr.GetObject(oDocument.Database.BlockTableId, OpenMode.ForRead)
                            acBlkTblRec = Tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                            acNewBlkRef = Tr.GetObject(oNewBlockInsertedId, OpenMode.ForWrite)

                            ' The temporary definition is erased whether or not the pick
                            ' succeeded, so the preview's block never stays in the drawing.
                            acNewBlkRef.Erase()
                            acNewBlkRef.DowngradeOpen()

                            acNewBlkRef = Nothing

                            If AllowDBClone = False Then
                                ' Clones the collected entities into model space. Ignore keeps the
                                ' document's existing symbol-table records when names clash, and
                                ' oIdMapping records source-to-clone ids for UpdateEntityMaping.
                                oDocument.Database.WblockCloneObjects(oObjectIds, acBlkTblRec.ObjectId, oIdMapping, DuplicateRecordCloning.Ignore, False)

                                UpdateEntityMaping(Tr, oObjectIds, oIdMapping, ptBase, oPt)
                            End If
                            Tr.Commit()
                        End Using
                    End Using
                End Using
            End With
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Same steps as InsertStack, except the document transaction opens before the side database is
    ''' read and stays open through the preview. oDbTemp here is the document's own database.
    ''' </summary>
    Public Function InsertStack_1(ByVal drawingPath As String) As Boolean
        Dim oSettings As Settings
        Dim oEditor As Editor = oDocument.Editor

        Dim sReturnMessage As String
        Dim oUtil As New CUtility

        If System.IO.File.Exists(drawingPath) = False Then
            sReturnMessage = oResManager.GetString("DrawingFileNotExistOrUsingAHyDrawEvalVersion.")
            Exit Function
        Else
            'Make sure that the scale factor is set based on linear unit

            oSettings = CUtility.ReadData(oDocument)

            If oSettings.DrawingUnit = Settings.EnumUnitType.kMetric Then
                '25.4 MM = 1 Inch
                ScaleFactor = Math.Round(1 / 25.4, 6)
            Else
                ScaleFactor = 1
            End If
        End If

        oSettings = Nothing


        mvarInsertedBlockName = Guid.NewGuid.ToString
        Dim oDbTemp As Database = oDocument.Database
        Dim oNewBlockInsertedId As ObjectId

        Using acDocLock As DocumentLock = oDocument.LockDocument()
            Using Tr As Transaction = oDocument.Database.TransactionManager.StartTransaction

                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                Dim acNewBlkRef As BlockTableRecord

                acBlkTbl = Tr.GetObject(oDocument.Database.BlockTableId, OpenMode.ForRead)
                acBlkTblRec = Tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Using oTempDatabase As New Database(False, True)
                    With oTempDatabase
                        .ReadDwgFile(drawingPath, System.IO.FileShare.Read, True, "")

                        oNewBlockInsertedId = oDocument.Database.Insert(String.Empty, oTempDatabase, True)

                        Dim oObjectIds As New ObjectIdCollection

                        Using oTr As Transaction = .TransactionManager.StartTransaction
                            Dim oBlkTable As BlockTable
                            Dim oBlkTableRecord As BlockTableRecord
                            Dim oEnt As Entity

                            oBlkTable = oTr.GetObject(oTempDatabase.BlockTableId, OpenMode.ForRead)
                            oBlkTableRecord = oTr.GetObject(oBlkTable(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                            Dim oEntEnumerator As BlockTableRecordEnumerator

                            oEntEnumerator = oBlkTableRecord.GetEnumerator
                            While oEntEnumerator.MoveNext
                                oEnt = oTr.GetObject(oEntEnumerator.Current, OpenMode.ForRead)
                                oObjectIds.Add(oEnt.ObjectId)
                            End While
                            oTr.Commit()

                            Dim ptBase As Point3d = .Insbase
                            Dim AllowDBClone As Boolean = False
                            Dim oPt As New Point3d()
                            If AskInsertionPoint = True Then
                                Dim oSymbolPreview As New SymbolPreview(mvarInsertedBlockName, ScaleFactor, False, False, False, False)
                                If oSymbolPreview.DoGetPoint(oNewBlockInsertedId) = False Then
                                    AllowDBClone = True
                                End If

                                oPt = oSymbolPreview.InSertionPoint
                                oSymbolPreview = Nothing
                            Else
                                'Assign the given insertion point
                                oPt = New Point3d(Me.InsertPointX, Me.InsertPointY, 0)
                            End If


                            ' Erasure and cloning run in the outer document transaction, not in
                            ' oTr, which was already committed.
                            acNewBlkRef = Tr.GetObject(oNewBlockInsertedId, OpenMode.ForWrite)

                            acNewBlkRef.Erase()
                            acNewBlkRef.DowngradeOpen()

                            acNewBlkRef = Nothing

                            If AllowDBClone = False Then
                                Dim oIdMap As New IdMapping
                                oDbTemp.WblockCloneObjects(oObjectIds, acBlkTblRec.ObjectId, oIdMap, DuplicateRecordCloning.Ignore, False)
                                UpdateEntityMaping(Tr, oObjectIds, oIdMap, ptBase, oPt)

                            End If
                        End Using
                    End With
                End Using
                ' The commit happens only after the side database is disposed. If an exception
                ' occurs first, disposing the uncommitted transaction rolls back the erase and the
                ' clones.
                Tr.Commit()
                Return True
            End Using
        End Using
    End Function
End Class
