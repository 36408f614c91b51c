' Rotates the contents of one block reference by a whole number of degrees about the Z axis. Text
' inside it is turned back so it keeps its on-screen direction. The reference is then moved so the
' centre of its best-fit extents stays where it was, and the change is recorded in "FlipAndRotate"
' XData. RotateSubSystem drives the work: for each nested reference that
' oSymbolProperty.IsValidSymbol accepts, it calls RotateSubSystemChildEntity, and it finishes with
' UpdateFlipXDataForSubSystem. All three methods use the caller's open transaction and the acDoc
' database, and they may swap a reference onto a freshly cloned, GUID-named definition.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Interop.Common
Imports RenneRo
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.DocumentService
Imports Autodesk.AutoCAD.GraphicsSystem

Imports Autodesk.AutoCAD.PlottingServices.PlotEngine

Imports System.Text.RegularExpressions.Regex
Imports System.Math
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports HyDrawCAD_Connections

Partial Public Class CCommand

#Region "Rotate Systems"
    ''' <summary>
    ''' Rotates blkRef's definition by RotationAngle, given in degrees. The caller must pass an open
    ''' transaction, and blkRef must be open for write, because its BlockTableRecord, Position and
    ''' XData are changed here.
    ''' </summary>
    Private Sub RotateSubSystem(ByVal acTrans As Transaction, ByVal blkRef As BlockReference, ByVal RotationAngle As Double)
        Dim blkTbl As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        Dim acBlkTblEnu As BlockTableRecordEnumerator
        Dim VertexPosition, BlkCenterPosition, VectorTo As Point3d
        Dim MinPoint As Point3d
        Dim MaxPoint As Point3d
        Dim GeometricExtents As Extents3d
        Dim RotationMatrix3d As Matrix3d
        ' Takes the centre of the reference before rotating, with Z forced to 0. For example, Min
        ' (2,4) and Max (10,8) give a centre of (6,6,0), which is restored at the end.
        MaxPoint = blkRef.GeometryExtentsBestFit.MaxPoint
        MinPoint = blkRef.GeometryExtentsBestFit.MinPoint
        BlkCenterPosition = New Point3d(MinPoint.X + (MaxPoint.X - MinPoint.X) / 2, MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2, 0)
        ' GetBlockReferenceIds(True, False) counts direct references. When there are any, the
        ' definition is copied through Wblock and Insert into a new record, so later edits change
        ' only blkRef's geometry.
        If blkTbl.GetBlockReferenceIds(True, False).Count > 0 Then
            Dim ObjectId As ObjectId
            Dim wblk As Database = acDoc.Database.Wblock(blkTbl.ObjectId)
            ' The inserted copy gets a GUID name below, so its name cannot collide with any
            ' existing block.
            ObjectId = acDoc.Database.Insert(String.Empty, wblk, True)
            blkRef.BlockTableRecord = ObjectId
            blkTbl = acTrans.GetObject(ObjectId, OpenMode.ForWrite)
            blkTbl.Name = Guid.NewGuid.ToString()
            ' The temporary Wblock database is disposed once its contents have been inserted.
            wblk.Dispose()
        End If
        ' Needed when no clone was made, since the record was opened ForRead at the top.
        blkTbl.UpgradeOpen()
        ' Converts degrees to radians (90 becomes PI/2). The parameter itself is reused and is
        ' converted back to degrees before the XData update.
        RotationAngle = PI / 180 * RotationAngle
        ' The rotation is about the Z axis through the definition's origin, not through the block
        ' centre. The centre shift is corrected after the loop.
        RotationMatrix3d = Matrix3d.Rotation(RotationAngle, New Vector3d(0, 0, 1), New Point3d(0, 0, 0))
        acBlkTblEnu = blkTbl.GetEnumerator()
        Dim oEnt As Entity
        Dim oChBlk As BlockReference
        While acBlkTblEnu.MoveNext()
            oEnt = acTrans.GetObject(acBlkTblEnu.Current, OpenMode.ForWrite)
            ' Attribute definitions are handled in the Else branch so that ones tagged ITEM# can
            ' be left out entirely.
            If Not TypeOf oEnt Is AttributeDefinition Then
                ' Every other entity is rotated first. Text then gets the opposite angle, so it
                ' follows the geometry's new position without turning.
                oEnt.TransformBy(RotationMatrix3d)
                If TypeOf oEnt Is BlockReference Then
                    oChBlk = oEnt
                    ' Only nested references that are valid symbols get the text inside their own
                    ' definition counter-rotated.
                    If oSymbolProperty.IsValidSymbol(oChBlk) Then
                        Call RotateSubSystemChildEntity(acTrans, oChBlk, RotationAngle)
                    End If
                    For Each attId As ObjectId In oChBlk.AttributeCollection
                        Dim acAttRef As AttributeReference = acTrans.GetObject(attId, OpenMode.ForWrite)
                        ' Attributes with blank text are skipped. The others have rotated along
                        ' with their owning reference, so subtracting the angle restores their
                        ' direction. GetLocationAfterReset receives the extents from before and
                        ' after that change.
                        If acAttRef.TextString.Trim <> String.Empty Then
                            Dim TextObjExtents As Extents3d = acAttRef.GeometricExtents
                            acAttRef.Rotation = acAttRef.Rotation - RotationAngle
                            acAttRef.Position = GetLocationAfterReset(acAttRef.Position, TextObjExtents, acAttRef.GeometricExtents)
                        End If
                    Next
                ElseIf TypeOf oEnt Is MText Then
                    Dim oMtext As MText = oEnt
                    If oMtext.Text.Trim <> String.Empty Then
                        ' Any AutoCAD runtime exception from one MText is swallowed so the loop
                        ' carries on with the remaining entities.
                        Try
                            Dim TextObjExtents As Extents3d = GetMTextExtents(oMtext)
                            oMtext.Rotation = oMtext.Rotation - RotationAngle
                            oMtext.Location = GetLocationAfterReset(oMtext.Location, TextObjExtents, GetMTextExtents(oMtext))
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        End Try
                    End If
                ElseIf TypeOf oEnt Is DBText Then
                    Dim oDbtext As DBText = oEnt
                    If oDbtext.TextString.Trim <> String.Empty Then
                        ' DBText is handled the same way as MText, but it uses GeometricExtents
                        ' directly for the before and after extents.
                        Try
                            Dim TextObjExtents As Extents3d = oDbtext.GeometricExtents
                            oDbtext.Rotation = oDbtext.Rotation - RotationAngle
                            oDbtext.Position = GetLocationAfterReset(oDbtext.Position, TextObjExtents, oDbtext.GeometricExtents)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        End Try
                    End If
                End If
            Else
                Dim TextObjExtents As Extents3d
                Dim AttBlk As AttributeDefinition = oEnt
                ' The tag is compared case-insensitively. Definitions tagged ITEM# are neither
                ' rotated nor counter-rotated, so they keep their original place in block space.
                If AttBlk.Tag.ToUpperInvariant() <> "ITEM#" Then
                    AttBlk.TransformBy(RotationMatrix3d)
                    If AttBlk.TextString.Trim <> String.Empty Then
                        TextObjExtents = AttBlk.GeometricExtents
                        AttBlk.Rotation = AttBlk.Rotation - RotationAngle
                        AttBlk.Position = GetLocationAfterReset(AttBlk.Position, TextObjExtents, AttBlk.GeometricExtents)
                    End If
                End If
            End If
        End While
        Dim InsertionPos As Point3d
        Dim Ext As Extents3d = blkRef.GeometricExtents
        ' Re-points the reference at the edited record, which is the clone if one was made, before
        ' its extents are read again.
        blkRef.BlockTableRecord = blkTbl.ObjectId
        blkTbl.Dispose()
        ' The extents are read again after the contents have turned, so the new centre can be
        ' compared with the old one.
        MaxPoint = blkRef.GeometryExtentsBestFit.MaxPoint
        MinPoint = blkRef.GeometryExtentsBestFit.MinPoint
        VertexPosition = New Point3d(MinPoint.X + (MaxPoint.X - MinPoint.X) / 2, MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2, 0)
        ' Moves the reference by the vector from the new centre to the old one. For example, an
        ' old centre of (6,6) and a new centre of (4,7) add (2,-1) to Position.
        blkRef.Position = blkRef.Position.TransformBy(Matrix3d.Displacement(VertexPosition.GetVectorTo(BlkCenterPosition)))
        ' Converts the angle back to degrees, which is the unit the XData accumulates in.
        RotationAngle = RotationAngle * 180.0 / PI
        Call UpdateFlipXDataForSubSystem(blkRef, acTrans, False, False, True, RotationAngle)
    End Sub
    ''' <summary>
    ''' Rewrites the four-value "FlipAndRotate" record: horizontal flag, vertical flag, third flag
    ''' and total angle. Each Boolean argument that is True appends its own set of four values.
    ''' </summary>
    Private Sub UpdateFlipXDataForSubSystem(ByRef blkRef As BlockReference, ByVal oTrans As Transaction, ByVal IsFHorizontal As Boolean, ByVal IsFvertical As Boolean, ByVal IsRotation As Boolean, ByVal RotationAngle As Double)
        Dim oResValue As ResultBufferEnumerator
        Dim IsFHorizontalBlock, IsFverticalBlock, IsFHorizontalBlockDuplicated, IsRotationDone As Boolean
        Dim RotationAngleDone As Double
        Dim oResult, FlipResultBuffer As ResultBuffer
        Dim iCount As Integer
        oResult = blkRef.GetXDataForApplication("FlipAndRotate")
        If Not oResult Is Nothing Then
            iCount = 0
            oResValue = oResult.GetEnumerator
            ' Only ExtendedDataReal items are counted. The first four map to positions 0 to 3, and
            ' any extra items are ignored.
            Do While oResValue.MoveNext
                If oResValue.Current.TypeCode = DxfCode.ExtendedDataReal Then
                    If iCount = 0 Then
                        IsFHorizontalBlock = oResValue.Current.Value
                    ElseIf iCount = 1 Then
                        IsFverticalBlock = oResValue.Current.Value
                    ElseIf iCount = 2 Then
                        IsFHorizontalBlockDuplicated = oResValue.Current.Value
                    ElseIf iCount = 3 Then
                        RotationAngleDone = oResValue.Current.Value
                    End If
                    iCount = iCount + 1
                End If
            Loop
            FlipResultBuffer = New ResultBuffer
            FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "FlipAndRotate"))
            ' A horizontal flip toggles the first flag. A stored False becomes True. A stored True
            ' becomes False only when the other two stored flags are both False. The remaining
            ' values are copied unchanged.
            If IsFHorizontal = True Then
                If IsFHorizontalBlock = True Then
                    If IsFverticalBlock = True Or IsFHorizontalBlockDuplicated = True Then
                        FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                    Else
                        FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, False))
                    End If
                Else
                    FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                End If
                FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, IsFverticalBlock))
                FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, IsFHorizontalBlockDuplicated))
                FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, RotationAngleDone))
            End If
            ' A vertical flip applies the same toggle rule to the second flag and keeps the first
            ' flag, the third flag and the angle.
            If IsFvertical = True Then
                FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, IsFHorizontalBlock))
                If IsFverticalBlock = True Then
                    If IsFHorizontalBlock = True Or IsFHorizontalBlockDuplicated = True Then
                        FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                    Else
                        FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, False))
                    End If
                Else
                    FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                End If
                FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, IsFHorizontalBlockDuplicated))
                FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, RotationAngleDone))
            End If
            ' A rotation applies the toggle rule to the third flag and adds the new angle to the
            ' stored total. For example, 30 stored plus 90 gives 120, with no wrapping at 360.
            If IsRotation = True Then
                FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, IsFHorizontalBlock))
                FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, IsFverticalBlock))
                If IsFHorizontalBlockDuplicated = True Then
                    If IsFHorizontalBlock = True Or IsFverticalBlock = True Then
                        FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                    Else
                        FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, False))
                    End If
                Else
                    FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                End If
                FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, RotationAngleDone + RotationAngle))
            End If
        Else
            FlipResultBuffer = New ResultBuffer
            FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "FlipAndRotate"))
            FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, IsFHorizontal))
            FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, IsFvertical))
            FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, IsRotation))
            FlipResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, RotationAngle))
        End If
        ' XData can only be attached for a registered application name, so the name in the
        ' buffer's first item is added to the RegApp table if it is missing.
        Dim reAppTblId As ObjectId = acDoc.Database.RegAppTableId
        Dim acReAppTbl As RegAppTable
        acReAppTbl = reAppTblId.GetObject(OpenMode.ForWrite)
        If acReAppTbl.Has(FlipResultBuffer.AsArray()(0).Value) = False Then
            Dim pRegAppTblRec As New RegAppTableRecord
            pRegAppTblRec.Name = FlipResultBuffer.AsArray()(0).Value
            acReAppTbl.Add(pRegAppTblRec)
            oTrans.AddNewlyCreatedDBObject(pRegAppTblRec, True)
        End If
        ' Assigning XData replaces blkRef's existing data for this application with the rebuilt
        ' buffer.
        blkRef.XData = FlipResultBuffer
    End Sub

    ''' <summary>
    ''' Counter-rotates text in a nested symbol's definition and attributes. RotationAngle is
    ''' already in radians here. The geometry is not transformed, because the parent's TransformBy
    ''' has already rotated this reference.
    ''' </summary>
    Private Sub RotateSubSystemChildEntity(ByVal acTrans As Transaction, ByVal chBlkRef As BlockReference, ByVal RotationAngle As Double)
        Dim blkTbl As BlockTableRecord = acTrans.GetObject(chBlkRef.BlockTableRecord, OpenMode.ForWrite)
        Dim acBlkTblEnu As BlockTableRecordEnumerator
        Dim VertexPosition, BlkCenterPosition, VectorTo As Point3d
        Dim MinPoint As Point3d
        Dim MaxPoint As Point3d
        Dim acAtt As AttributeReference
        Dim acAttEnt As Entity
        MaxPoint = chBlkRef.GeometryExtentsBestFit.MaxPoint
        MinPoint = chBlkRef.GeometryExtentsBestFit.MinPoint
        BlkCenterPosition = New Point3d(MinPoint.X + (MaxPoint.X - MinPoint.X) / 2, MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2, 0)
        ' Maps each attribute tag to its position and to whether AttRefPosIn places it inside the
        ' block. Dictionary.Add throws if two attributes share a tag.
        Dim ChildAttCol As AttributeCollection = chBlkRef.AttributeCollection
        Dim ChildAttInBlock As New Dictionary(Of String, Boolean)
        Dim ChildAttRefDic As New Dictionary(Of String, Point3d)
        For Each idAtt As ObjectId In ChildAttCol
            acAttEnt = acTrans.GetObject(idAtt, OpenMode.ForRead)
            If TypeOf acAttEnt Is AttributeReference Then
                acAtt = acAttEnt
                ChildAttRefDic.Add(acAtt.Tag, acAtt.Position)
                If AttRefPosIn(chBlkRef, acAtt.Position) = True Then
                    ChildAttInBlock.Add(acAtt.Tag, True)
                Else
                    ChildAttInBlock.Add(acAtt.Tag, False)
                End If
            End If
        Next
        ' Same cloning step as in RotateSubSystem, so the nested definition edited below belongs
        ' to this reference only.
        If blkTbl.GetBlockReferenceIds(True, False).Count > 0 Then
            Dim ObjectId As ObjectId
            Dim wblk As Database = acDoc.Database.Wblock(blkTbl.ObjectId)
            ObjectId = acDoc.Database.Insert(String.Empty, wblk, True)
            chBlkRef.BlockTableRecord = ObjectId
            blkTbl = acTrans.GetObject(ObjectId, OpenMode.ForWrite)
            blkTbl.Name = Guid.NewGuid.ToString()
            wblk.Dispose()
        End If
        Dim acBlkTr As Entity
        acBlkTblEnu = blkTbl.GetEnumerator()
        ' Only text objects and the attributes of nested references are adjusted. Other geometry
        ' in the definition is left as it is.
        Do While acBlkTblEnu.MoveNext()
            acBlkTr = acTrans.GetObject(acBlkTblEnu.Current, OpenMode.ForWrite)
            ' Nested references keep their own transform, and only their non-blank attributes are
            ' turned back by the angle.
            If TypeOf acBlkTr Is BlockReference Then
                Dim ChBlkInSubSymbol As BlockReference = acBlkTr
                Dim ChAttDefColRecur As New Collection
                Dim ChAttColRecur As AttributeCollection = ChBlkInSubSymbol.AttributeCollection
                For Each idAtt As ObjectId In ChAttColRecur
                    Dim acAttRef As AttributeReference = acTrans.GetObject(idAtt, OpenMode.ForWrite)
                    If acAttRef.TextString.Trim <> String.Empty Then
                        Dim TextObjExtents As Extents3d = acAttRef.GeometricExtents
                        acAttRef.Rotation = acAttRef.Rotation - RotationAngle
                        acAttRef.Position = GetLocationAfterReset(acAttRef.Position, TextObjExtents, acAttRef.GeometricExtents)
                    End If
                Next
            ElseIf TypeOf acBlkTr Is MText Then
                Dim oMtext As MText = acBlkTr
                If oMtext.Text.Trim <> String.Empty Then
                    Try
                        Dim TextObjExtents As Extents3d = GetMTextExtents(oMtext)
                        oMtext.Rotation = oMtext.Rotation - RotationAngle
                        oMtext.Location = GetLocationAfterReset(oMtext.Location, TextObjExtents, GetMTextExtents(oMtext))
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                End If
            ElseIf TypeOf acBlkTr Is DBText Then
                Dim oDbtext As DBText = acBlkTr
                If oDbtext.TextString.Trim <> String.Empty Then
                    Try
                        Dim TextObjExtents As Extents3d = oDbtext.GeometricExtents
                        oDbtext.Rotation = oDbtext.Rotation - RotationAngle
                        oDbtext.Position = GetLocationAfterReset(oDbtext.Position, TextObjExtents, oDbtext.GeometricExtents)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                End If
            End If
        Loop
        Dim RotationMatrix3d As Matrix3d = Matrix3d.Rotation(RotationAngle, New Vector3d(0, 0, 1), New Point3d(0, 0, 0))
        Dim AttCol As AttributeCollection = chBlkRef.AttributeCollection
        ' Walks the child's own attributes, skipping erased ids, ITEM# tags and empty text. Both
        ' extents passed to GetLocationAfterReset here are read at the same point.
        For Each attId As ObjectId In AttCol
            If attId.IsErased = False Then
                Dim oAtt As AttributeReference = acTrans.GetObject(attId, OpenMode.ForWrite)
                If oAtt.Tag.ToUpperInvariant <> "ITEM#" And oAtt.TextString <> "" Then
                    Dim TextObjExtents As Extents3d = oAtt.GeometricExtents
                    oAtt.Position = GetLocationAfterReset(oAtt.Position, TextObjExtents, oAtt.GeometricExtents)
                End If
            End If
        Next
    End Sub

#End Region
End Class
