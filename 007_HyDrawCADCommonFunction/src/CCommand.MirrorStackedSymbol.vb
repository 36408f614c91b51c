' Mirrors a placed symbol block and everything it carries across the centre line of the current
' stack, given by the StackMinPoint and StackMaxPoint fields, which must be set before the call.
' The block reference is mirrored first, and its balloons are moved with the same matrix. The
' entities inside its block definition are then mirrored one by one, and text is repositioned so
' it stays readable. Selected attributes are flipped back in place, and the flip state is written
' to XData. All of this runs in one transaction under a document lock and is committed only when
' every step succeeds.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_Utility
Imports System.Collections.Concurrent
Imports ValnoNex.DataReader
Imports ValnoNex.LocalDataProvider
Imports ValnoNex.InstrumentSpecHandler
Imports ValnoNex.InstrumentSpecMapper

Imports GartaLix
Imports HyDrawCAD_ObjectsManager

Partial Public Class CCommand

    ''' <summary>
    ''' FlipHorizontal True mirrors across a vertical axis, swapping left and right; False mirrors
    ''' across a horizontal axis, swapping top and bottom.
    ''' </summary>
    Public Sub MirrorStackedSymbol(ByVal SymbolsObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal FlipHorizontal As Boolean)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        ' The lock is taken after the transaction starts and released in Finally after the
        ' transaction is disposed, so writes to the database happen while the document is locked.
        Dim acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            Dim acEnt As Entity
            Dim acBlkRef As BlockReference
            Dim AttCol As AttributeCollection
            Dim acBlkTblRec As BlockTableRecord
            Dim ptEx, ptNx As Point3d

            acBlkRef = acTrans.GetObject(SymbolsObjID, OpenMode.ForWrite)

            ptEx = acBlkRef.GeometryExtentsBestFit.MaxPoint
            ptNx = acBlkRef.GeometryExtentsBestFit.MinPoint

            ' The stack midpoints fix the mirror axis; every symbol mirrored against the same
            ' stack bounds shares this axis.
            Dim StackMidY As Double = (StackMaxPoint.Y + StackMinPoint.Y) / 2
            Dim StackMidX As Double = (StackMaxPoint.X + StackMinPoint.X) / 2
            Dim EntLineStPt As Point3d
            Dim EntLineEdPt As Point3d

            Dim acMatObj As Matrix3d
            Dim EntLocPt As Point3d
            ' Worked example: with StackMinPoint (2,4) and StackMaxPoint (10,8), a horizontal flip
            ' uses the line X=6, so a point at X=3 moves to X=9. A vertical flip uses the line
            ' Y=6.
            If FlipHorizontal Then
                'Flip in X
                EntLineStPt = New Point3d(StackMidX, StackMaxPoint.Y, 0)
                EntLineEdPt = New Point3d(StackMidX, StackMinPoint.Y, 0)

                acMatObj = Matrix3d.Mirroring(New Line3d(EntLineStPt, EntLineEdPt))
                EntLocPt = New Point3d(StackMinPoint.X + (StackMaxPoint.X - StackMinPoint.X) / 2, StackMaxPoint.Y, 0)
            Else
                EntLineStPt = New Point3d(StackMinPoint.X, StackMidY, 0)
                EntLineEdPt = New Point3d(StackMaxPoint.X, StackMidY, 0)

                acMatObj = Matrix3d.Mirroring(New Line3d(EntLineStPt, EntLineEdPt))
                EntLocPt = New Point3d(StackMinPoint.X, StackMinPoint.Y + (StackMaxPoint.Y - StackMinPoint.Y) / 2, 0)
            End If

            ' Mirroring the reference also reverses its own attribute text, which the attribute
            ' pass further down corrects for some tags.
            acBlkRef.TransformBy(acMatObj)

            ' RelocateBalloons receives the same matrix, so balloons follow the symbol across the
            ' same axis.
            oSymbolProperty.RelocateBalloons(acBlkRef, acMatObj, acTrans, False)

            acBlkTblRec = acTrans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)
            AttCol = acBlkRef.AttributeCollection
            Dim dicSymAttLst As New Dictionary(Of String, Boolean)
            Dim dicSymAttLoc As New Dictionary(Of String, Point3d)
            ' A repeated tag replaces the earlier entry, so the last one with that tag is
            ' kept.
            For Each ObjID As ObjectId In AttCol
                acEnt = acTrans.GetObject(ObjID, OpenMode.ForRead)
                If TypeOf acEnt Is AttributeReference Then
                    Dim AttRef = DirectCast(acEnt, AttributeReference)
                    dicSymAttLoc(AttRef.Tag) = AttRef.Position
                    ' Each tag is marked by whether AttRefPosIn places its position inside the
                    ' mirrored block.
                    If AttRefPosIn(acBlkRef, AttRef.Position) Then
                        dicSymAttLst(AttRef.Tag) = True '設定為於設備內text
                    Else
                        dicSymAttLst(AttRef.Tag) = False '設定為於設備外text
                    End If
                End If

            Next

            ' These entities belong to the block definition, not to this reference, so every
            ' reference to the same definition sees the edits made below.
            Dim acBlkTblRecEnum As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator

            While acBlkTblRecEnum.MoveNext

                Dim Ent As Entity = acTrans.GetObject(acBlkTblRecEnum.Current, OpenMode.ForWrite)
                If Not TypeOf (Ent) Is AttributeDefinition Then
                    Dim FlipAtt As Boolean = False

                    Dim mir As Matrix3d

                    '由於Flip時，Text與Symbol一起DoFlip，故需計算flip後的text location
                    Dim pointEnd As Point3d
                    Dim pointStart As Point3d
                    mir = Matrix3d.Mirroring(New Autodesk.AutoCAD.Geometry.Line3d(pointStart, pointEnd))
                    If TypeOf Ent Is BlockReference Then
                        Dim BlockRef As BlockReference = DirectCast(Ent, BlockReference)
                        ' A name starting with *U marks an anonymous block. Its attributes are all
                        ' mirrored, including blank ones; other nested blocks only get their
                        ' non-blank attributes mirrored.
                        If BlockRef.Name.ToUpperInvariant().StartsWith("*U") Then FlipAtt = True

                        Dim dicOldNewName As New Collection
                        AttCol = BlockRef.AttributeCollection
                        For Each ObjID As ObjectId In AttCol
                            Dim OAttRef As AttributeReference = acTrans.GetObject(ObjID, OpenMode.ForWrite)
                            If FlipAtt Then
                                If FlipHorizontal Then
                                    ' The axis lies half a stack width to the right of
                                    ' StackMinPoint.X, e.g. Min X 2 and Max X 10 give an axis at X
                                    ' 6.
                                    pointStart = New Point3d(StackMinPoint.X + (StackMaxPoint.X - StackMinPoint.X) / 2, StackMinPoint.Y, 0)
                                    pointEnd = New Point3d(pointStart.X, StackMaxPoint.Y, 0)
                                Else
                                    pointStart = New Point3d(StackMinPoint.X, StackMinPoint.Y + (StackMaxPoint.Y - StackMinPoint.Y) / 2, 0)
                                    pointEnd = New Point3d(StackMaxPoint.X, pointStart.Y, 0)
                                End If
                                mir = Matrix3d.Mirroring(New Autodesk.AutoCAD.Geometry.Line3d(pointStart, pointEnd))

                                ' Blank text gives no usable extents, so the attribute briefly
                                ' holds "1" while it is measured and mirrored. It is then emptied
                                ' again.
                                If OAttRef.TextString.Trim = "" Then
                                    OAttRef.TextString = 1
                                    Dim TextExt = OAttRef.GeometricExtents
                                    OAttRef.TransformBy(mir)
                                    ' The extents before and after the mirror go to
                                    ' GetLocationAfterReset, which returns the new alignment point
                                    ' for the mirrored text.
                                    OAttRef.AlignmentPoint = GetLocationAfterReset(OAttRef.AlignmentPoint, TextExt, OAttRef.GeometricExtents)
                                    OAttRef.TextString = ""
                                Else
                                    Dim TextExt = OAttRef.GeometricExtents
                                    OAttRef.TransformBy(mir)
                                    OAttRef.AlignmentPoint = GetLocationAfterReset(OAttRef.AlignmentPoint, TextExt, OAttRef.GeometricExtents)
                                End If
                            Else
                                ' Blank attributes of ordinary nested blocks are left untouched
                                ' here.
                                If OAttRef.TextString.Trim <> String.Empty Then
                                    If FlipHorizontal Then
                                        pointStart = New Point3d(StackMinPoint.X + (StackMaxPoint.X - StackMinPoint.X) / 2, StackMinPoint.Y, 0)
                                        pointEnd = New Point3d(pointStart.X, StackMaxPoint.Y, 0)
                                    Else
                                        pointStart = New Point3d(StackMinPoint.X, StackMinPoint.Y + (StackMaxPoint.Y - StackMinPoint.Y) / 2, 0)
                                        pointEnd = New Point3d(StackMaxPoint.X, pointStart.Y, 0)
                                    End If
                                    mir = Matrix3d.Mirroring(New Autodesk.AutoCAD.Geometry.Line3d(pointStart, pointEnd))
                                    ' An AutoCAD exception from measuring or transforming one
                                    ' attribute is swallowed, so the loop goes on with the next
                                    ' attribute.
                                    Try
                                        Dim TextExt = OAttRef.GeometricExtents
                                        OAttRef.TransformBy(mir)
                                        Dim TextLoc = GetLocationAfterReset(OAttRef.AlignmentPoint, TextExt, OAttRef.GeometricExtents)
                                        OAttRef.AlignmentPoint = TextLoc
                                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                    End Try
                                End If
                            End If
                        Next
                    ElseIf TypeOf Ent Is MText Then
                        Dim EntMtext As MText = CType(Ent, MText)
                        If EntMtext.Text.Trim <> String.Empty Then
                            Try
                                Dim TextExt = GetMTextExtents(EntMtext)
                                ' MText is mirrored across the stack axis. Its Location is then
                                ' recomputed from its extents before and after, taken through
                                ' GetMTextExtents.
                                EntMtext.TransformBy(acMatObj)
                                EntMtext.Location = GetLocationAfterReset(EntMtext.Location, TextExt, GetMTextExtents(EntMtext))
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            End Try
                        End If
                    ElseIf TypeOf Ent Is DBText Then
                        Dim EntDBText = DirectCast(Ent, DBText)
                        If EntDBText.TextString.Trim <> String.Empty Then
                            Try
                                Dim Ext As Extents3d = Ent.GeometricExtents
                                Dim maxP = Ext.MaxPoint
                                Dim minP = Ext.MinPoint
                                ' DBText is mirrored across the centre line of its own extents, so
                                ' it flips in place rather than moving across the stack.
                                If FlipHorizontal Then
                                    pointStart = New Point3d(minP.X + (maxP.X - minP.X) / 2, minP.Y, 0)
                                    pointEnd = New Point3d(pointStart.X, maxP.Y, 0)
                                Else
                                    pointStart = New Point3d(minP.X, minP.Y + (maxP.Y - minP.Y) / 2, 0)
                                    pointEnd = New Point3d(maxP.X, pointStart.Y, 0)
                                End If
                                mir = Matrix3d.Mirroring(New Autodesk.AutoCAD.Geometry.Line3d(pointStart, pointEnd))
                                EntDBText.TransformBy(mir)
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            End Try
                        End If
                    End If
                Else
                    Dim EntAttDef = DirectCast(Ent, AttributeDefinition)
                    ' Attribute definitions tagged ITEM#, compared case-insensitively, are left as
                    ' they are; ITEM# references are handled in the final attribute pass.
                    If EntAttDef.Tag.ToUpperInvariant() <> "ITEM#" Then

                        EntAttDef.TransformBy(acMatObj)
                        '<=== Solve issue of Alignment for Flip and Flop in multileader text when width Is Set to 0 
                        If EntAttDef.TextString.Trim <> String.Empty Then
                            Dim OriginalExtents As Extents3d = DirectCast(EntAttDef, Entity).GeometricExtents
                            If FlipHorizontal Then
                                ' After the axis transform, the mirror flag for the flip direction
                                ' is toggled. The position is then rebuilt from the extents before
                                ' and after the toggle, so the text keeps its footprint.
                                EntAttDef.IsMirroredInX = Not (EntAttDef.IsMirroredInX)
                            Else
                                EntAttDef.IsMirroredInY = Not (EntAttDef.IsMirroredInY)
                            End If
                            EntAttDef.Position = GetLocationAfterReset(EntAttDef.Position, OriginalExtents, DirectCast(EntAttDef, Entity).GeometricExtents)
                        End If
                    End If
                End If
            End While

            '將裏面的屬性作對位
            For Each objID As ObjectId In acBlkRef.AttributeCollection
                If Not objID.IsErased Then
                    Dim acEntAtt As AttributeReference = acTrans.GetObject(objID, OpenMode.ForWrite)
                    ' VB gives And higher precedence than Or. The test therefore reads (tag
                    ' contains Solenoid And (Function Or ID)) Or tag is ITEM#. The Solenoid,
                    ' Function and ID checks are case-sensitive; the ITEM# check is not.
                    If acEntAtt.Tag.Trim().Contains("Solenoid") And (acEntAtt.Tag.Trim().Contains("Function") Or acEntAtt.Tag.Trim().Contains("ID")) Or acEntAtt.Tag.ToUpperInvariant.Equals("ITEM#") Then
                        If acEntAtt.TextString <> "" Then
                            Dim MaxPt As Point3d = acEntAtt.GeometricExtents.MaxPoint
                            Dim MinPt As Point3d = acEntAtt.GeometricExtents.MinPoint

                            'Flip Main Symbol
                            Dim EntLoc1Pt As Point3d
                            Dim EntLoc2Pt As Point3d
                            Dim DeltaPt As Point3d
                            ' Each selected attribute is mirrored across its own extents' centre
                            ' line. This flips it in place, undoing the text reversal caused by
                            ' mirroring the whole reference while keeping its new position.
                            If FlipHorizontal Then
                                EntLoc1Pt = New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MinPt.Y, 0)
                                EntLoc2Pt = New Point3d(EntLoc1Pt.X, MaxPt.Y, 0)
                            Else
                                EntLoc1Pt = New Point3d(MinPt.X, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0)
                                EntLoc2Pt = New Point3d(MaxPt.X, EntLoc1Pt.Y, 0)
                            End If

                            Dim TagMirror As Matrix3d = Matrix3d.Mirroring(New Autodesk.AutoCAD.Geometry.Line3d(EntLoc1Pt, EntLoc2Pt))
                            acEntAtt.TransformBy(TagMirror)
                        End If
                    End If
                End If
            Next
            'Update SubSystem Block XData for Flip and Flop Issue (Not only for IsSystem Boolean XData but also whole SubSystem information)
            If oSymbolProperty.IsValidSubSystem(acBlkRef) Then
                If FlipHorizontal Then
                    UpdateFlipXDataForSubSystem(acBlkRef, acTrans, True, False, False, 0)
                Else
                    UpdateFlipXDataForSubSystem(acBlkRef, acTrans, False, True, False, 0)
                End If
            Else
                If FlipHorizontal Then
                    UpdateFlipXData(acBlkRef, acTrans, True, False, False)
                Else
                    UpdateFlipXData(acBlkRef, acTrans, False, True, False)
                End If
            End If

            ' Only an AutoCAD runtime exception leads to Abort; other exception types pass
            ' straight to Finally.
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            ' Disposing the transaction before the lock ends all database access before the
            ' document is unlocked.
            acTrans.Dispose()
            acDocLock.Dispose()
        End Try

    End Sub
End Class
