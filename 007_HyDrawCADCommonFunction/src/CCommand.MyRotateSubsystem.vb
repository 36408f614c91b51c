' Rotates the contents of a parent block reference by an angle given in degrees, then moves the
' parent so the centre of its best-fit extents returns to where it was. Nested block references
' are handed to RotateSubSystem, which rotates their own contents and re-centres them; the parent
' loop then puts each one at its rotated position. Text and attributes turn with the geometry, but
' their rotation is reset or counter-rotated so they stay readable, and their position is
' corrected against their earlier extents. Display-property state is captured before any entity
' moves and is relocated afterwards, so that order must be kept. All work runs in the caller's
' transaction and relies on the class members acDoc and oSymbolProperty.
Option Explicit On

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports HyDrawCAD_InsertSymbol
Imports Autodesk.AutoCAD.EditorInput
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Publishing
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Windows.Data
Imports Autodesk.AutoCAD.Internal.PropertyInspector
Imports System.Deployment.Application
Partial Public Class CCommand
#Region "Rotate"
    Private Sub MyRotateSubsystem(acTrans As Transaction, Parentblkref As BlockReference, RotationAngle As Double)
        ' Opened for write because the definition may be replaced by a copy further down.
        Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(Parentblkref.BlockTableRecord, OpenMode.ForWrite)
        Dim acBlkTblRecEnum As BlockTableRecordEnumerator
        Dim ParentInsertionPoint As Point3d
        Dim hasBlkrefgrp As Boolean = False
        'Find the Insertion point of the selected parent block
        Dim MaxPoint As Point3d = Parentblkref.GeometryExtentsBestFit.MaxPoint
        Dim MinPoint As Point3d = Parentblkref.GeometryExtentsBestFit.MinPoint
        ' Centre of the best-fit extents with Z forced to 0. For example, Min (0,0) and Max (10,4)
        ' give (5,2). The parent is shifted back to this point at the end.
        ParentInsertionPoint = New Point3d(MinPoint.X + ((MaxPoint.X - MinPoint.X) / 2), MinPoint.Y + ((MaxPoint.Y - MinPoint.Y) / 2), 0)
        Dim txtDisplayRotation As New Dictionary(Of ObjectId, Boolean)
        ' get the textrotation and blk rotation
        DisplayTextRotation(Parentblkref, acTrans, txtDisplayRotation, hasBlkrefgrp)
        Dim grpprop As New GroupProperties(txtDisplayRotation)
        ' Grouping of the display properties is worked out from the same pre-rotation map and is
        ' passed to the relocation step below.
        Dim htGrdDisplayProp As Dictionary(Of ObjectId, HashSet(Of ObjectId)) = grpprop.GetGroupedDisplayProperties(acTrans)
        Dim blnIsOrificeDisc As Boolean = False
        ' Only an angle of exactly 90 sets the flag that RelocateDisplayPropertiesAfterRotation
        ' receives as its first argument.
        Dim flip As Boolean = (RotationAngle = 90)
        If flip = True Then
            blnIsOrificeDisc = True
        Else
            blnIsOrificeDisc = False
        End If
        ' When the definition has references, it is copied through Wblock and Insert into a new
        ' definition named with a fresh GUID. The parent is repointed to the copy, so the edits
        ' below change only the copy.
        If acBlkTblRec.GetBlockReferenceIds(True, False).Count > 0 Then
            Dim idmap As Database = acDoc.Database.Wblock(acBlkTblRec.ObjectId)
            Dim objId As ObjectId = acDoc.Database.Insert(String.Empty, idmap, True)
            Parentblkref.BlockTableRecord = objId
            acBlkTblRec = acTrans.GetObject(objId, OpenMode.ForWrite)
            acBlkTblRec.Name = Guid.NewGuid.ToString
            idmap.Dispose()
        End If
        If Not acBlkTblRec.IsWriteEnabled Then acBlkTblRec.UpgradeOpen()
        Dim ConnectionObject As BlockTableRecord
        ' Re-read through the parent so the enumeration walks the copy when one was made.
        ConnectionObject = acTrans.GetObject(Parentblkref.BlockTableRecord, OpenMode.ForRead)
        acBlkTblRecEnum = ConnectionObject.GetEnumerator
        ' Degrees to radians, so 90 becomes π/2.
        Dim rad As Double = Math.PI / 180 * RotationAngle
        Dim axis As Vector3d = New Vector3d(0, 0, 1)
        Dim ocsn As Point3d = New Point3d(0, 0, 0)
        ' Rotation about the definition origin, because the entities live in block space rather
        ' than world space.
        Dim Rotationmatrix As Matrix3d = Matrix3d.Rotation(rad, axis, ocsn)
        While acBlkTblRecEnum.MoveNext
            Dim obj As Entity
            obj = acTrans.GetObject(acBlkTblRecEnum.Current, OpenMode.ForWrite)
            Dim BlkRef As BlockReference
            Dim AttRef As AttributeDefinition
            Dim oDbText As DBText
            If TypeOf (obj) Is BlockReference Then
                BlkRef = obj
                Dim OldPosition As Point3d
                OldPosition = BlkRef.Position
                Dim NewRelPosition As Point3d
                ' The target position is computed before RotateSubSystem runs, because that call
                ' re-centres the nested reference and changes its Position. The displacement
                ' afterwards moves it from its re-centred position to the rotated target. For
                ' example, with the nested block at (10,0) and a 90° turn, it ends at (0,10).
                NewRelPosition = OldPosition.TransformBy(Rotationmatrix)
                RotateSubSystem(acTrans, BlkRef, RotationAngle, BlkRef.Position)
                OldPosition = BlkRef.Position
                Dim m As Matrix3d = Matrix3d.Displacement(OldPosition.GetVectorTo(NewRelPosition))
                BlkRef.TransformBy(m)
            ElseIf (TypeOf (obj) Is AttributeDefinition) Then
                AttRef = obj
                ' Attribute definitions follow the rotation, but their text is set back to
                ' horizontal.
                AttRef.TransformBy(Rotationmatrix)
                AttRef.Rotation = 0
            ElseIf (TypeOf (obj) Is DBText) Then
                oDbText = obj
                ' Blank text is left untouched.
                If oDbText.TextString.Trim <> String.Empty Then
                    oDbText.TransformBy(Rotationmatrix)
                    ' Extents are read after rotation but before the rotation reset, so
                    ' GetLocationAfterReset can shift the text to match the box it just had. Any
                    ' AutoCAD exception here is swallowed, and the text stays rotated with no
                    ' position correction.
                    Try
                        Dim boundary As Extents3d = oDbText.GeometricExtents
                        ' ITEMID text is always made horizontal. Other text that ends upside down
                        ' (π) becomes 0, and text at 3π/2 becomes π/2. Values are rounded to 10
                        ' places so floating-point error still matches.
                        If GetENVtextPropertyName(oDbText).ToString.ToUpperInvariant = "ITEMID" Then
                            oDbText.Rotation = 0
                        ElseIf Math.Round(oDbText.Rotation, 10) = Math.Round(Math.PI, 10) Then
                            oDbText.Rotation = 0
                        ElseIf Math.Round(oDbText.Rotation, 10) = Math.Round(3 * Math.PI / 2, 10) Then
                            oDbText.Rotation = Math.PI / 2
                        End If
                        oDbText.Position = GetLocationAfterReset(oDbText.Position, boundary, oDbText.GeometricExtents)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                    End Try

                End If
            ElseIf TypeOf obj Is MText Then
                ' Only MText carrying HyDrawConText xdata is rotated; all other MText keeps its
                ' place and angle.
                If isConnectionText(obj) Then
                    obj.TransformBy(Rotationmatrix)
                End If
            Else
                ' Every other entity type simply takes the rotation.
                obj.TransformBy(Rotationmatrix)
            End If
        End While
        ' relocation of display properties
        Dim Rotationmatrix2 As Matrix3d = Matrix3d.Rotation(rad, axis, Parentblkref.Position)
        ' The second matrix rotates about the parent's world Position, because display properties
        ' sit outside the block definition.
        Dim RelocateDisplayPropertiesAfterRotation As New RelocateDisplayPropertiesAfterRotation(blnIsOrificeDisc, Rotationmatrix2, ParentInsertionPoint)
        RelocateDisplayPropertiesAfterRotation.RelocateDisplayProperties(txtDisplayRotation, acTrans, htGrdDisplayProp)

        ' Unless the parent is an orifice disc, its new best-fit centre is measured and the parent
        ' is moved back onto the centre it had before rotation. For example, if the centre drifted
        ' from (5,2) to (3,4), the parent moves by (2,-2).
        If oSymbolProperty.ISOrificeDisc(Parentblkref) = False Then
            MaxPoint = Parentblkref.GeometryExtentsBestFit.MaxPoint
            MinPoint = Parentblkref.GeometryExtentsBestFit.MinPoint
            Dim ParentInsert As New Point3d(MinPoint.X + ((MaxPoint.X - MinPoint.X) / 2), MinPoint.Y + ((MaxPoint.Y - MinPoint.Y) / 2), 0)
            Parentblkref.TransformBy(Matrix3d.Displacement(ParentInsert.GetVectorTo(ParentInsertionPoint)))
        End If

        ' Balloons are handled last, after the parent has reached its final position.
        RotateBalloonsForSubSystem(acDoc, Parentblkref)
    End Sub

    ''' <summary>
    ''' Any xdata under the HyDrawConText application name counts; its content is not checked.
    ''' </summary>
    Private Function isConnectionText(ByVal oText As MText) As Boolean
        Dim HydraulicBufferText As ResultBuffer = oText.GetXDataForApplication("HyDrawConText")
        If HydraulicBufferText Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns Object because there is no As clause. The first binary xdata chunk that parses as
    ''' XML and holds an IntName element supplies the value. Chunks that fail to parse, or that lack
    ''' the element, raise an exception that is caught, and the next value is tried. Returns an
    ''' empty string when nothing matches.
    ''' </summary>
    Public Function GetENVtextPropertyName(ByVal oEnt As Entity)
        Dim oResType As ResultBuffer = oEnt.GetXDataForApplication(DisplayEnvTextAppName)
        'If the resultbuffer is not nothing, then we know that the block has the
        'XDATA for our application and we can try to read the data.

        If Not oResType Is Nothing Then
            For Each TV As TypedValue In oResType
                Try
                    If TV.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                        Dim strXMLBlkName As String = ByteArrayToStr(TV.Value)
                        Dim xmlDoc As XDocument = XDocument.Parse(strXMLBlkName)
                        ' Indexing (0) throws when no IntName element exists, which drops into the
                        ' catch and moves on to the next value.
                        Return xmlDoc.Descendants("IntName")(0).Value
                    End If

                Catch ex As System.Exception
                End Try
            Next
        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' Rotate the subsystem grouped entity 
    ''' </summary>
    ''' <param name="acTrans">active transaction</param>
    ''' <param name="blkRef">blok reference of the subsystem</param>
    ''' <param name="RotationAngle">Angle to rotate the blkref</param>
    ''' <remarks>rotate all the grouped object selected for subsystem</remarks>
    Private Sub RotateSubSystem(ByVal acTrans As Transaction, ByVal blkRef As BlockReference, ByVal RotationAngle As Double, ByVal insertPT As Point3d)
        Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        Dim acBlkTblRecEnum As BlockTableRecordEnumerator
        Dim MaxPoint As Point3d = blkRef.GeometryExtentsBestFit.MaxPoint
        Dim MinPoint As Point3d = blkRef.GeometryExtentsBestFit.MinPoint
        ' Centre of the nested reference's best-fit extents before rotation, used for re-centring
        ' at the end.
        Dim ParentInsertionPoint As New Point3d(MinPoint.X + ((MaxPoint.X - MinPoint.X) / 2), MinPoint.Y + ((MaxPoint.Y - MinPoint.Y) / 2), 0)

        ' Same copy-on-write step as in the parent routine, so a shared nested definition is
        ' copied and renamed before it is edited.
        If acBlkTblRec.GetBlockReferenceIds(True, False).Count > 0 Then
            Dim idmap As Database = acDoc.Database.Wblock(acBlkTblRec.ObjectId)
            Dim objId As ObjectId = acDoc.Database.Insert(String.Empty, idmap, True)
            blkRef.BlockTableRecord = objId
            acBlkTblRec = acTrans.GetObject(objId, OpenMode.ForWrite)
            acBlkTblRec.Name = Guid.NewGuid.ToString
            idmap.Dispose()
        End If
        If Not acBlkTblRec.IsWriteEnabled Then acBlkTblRec.UpgradeOpen()
        ' The parameter is overwritten with radians. Every later use (text, Port attributes and
        ' the matrix at the end) expects radians.
        RotationAngle = (Math.PI / 180 * RotationAngle)
        Dim Rotationmatrix As Matrix3d = Matrix3d.Rotation(RotationAngle, New Vector3d(0, 0, 1), New Point3d())
        acBlkTblRecEnum = acBlkTblRec.GetEnumerator
        Dim boundary As Extents3d

        While acBlkTblRecEnum.MoveNext
            Dim obj As Entity = acTrans.GetObject(acBlkTblRecEnum.Current, OpenMode.ForWrite)
            ' Every entity is rotated first; the branches below then undo or adjust the rotation
            ' for text-like objects.
            obj.TransformBy(Rotationmatrix)
            If TypeOf (obj) Is BlockReference Then
                Dim childBlkRef As BlockReference = obj
                Dim BlockName As String = ""
                If childBlkRef.IsDynamicBlock Then 'Check if block is a dynamic block
                    Dim acBlkTblRecDyn As BlockTableRecord = acTrans.GetObject(childBlkRef.DynamicBlockTableRecord, OpenMode.ForRead)
                    BlockName = acBlkTblRecDyn.Name 'Get the dynamic block's effective name
                Else
                    BlockName = childBlkRef.Name
                End If
                ' Only blocks whose effective name is exactly "Port" get their attributes
                ' counter-rotated. For dynamic blocks the name comes from DynamicBlockTableRecord.
                ' Subtracting the angle undoes the turn, so an attribute at 0 that became π/2
                ' returns to 0.
                If BlockName.Equals("Port") Then
                    Dim attRefCol As AttributeCollection = childBlkRef.AttributeCollection
                    For Each attRefObjID As ObjectId In attRefCol
                        If (attRefObjID.IsErased = False) Then
                            Dim acAttRef As AttributeReference = acTrans.GetObject(attRefObjID, OpenMode.ForWrite)
                            If Not (acAttRef.TextString.Trim = String.Empty) Then
                                Try
                                    boundary = acAttRef.GeometricExtents
                                    acAttRef.Rotation = acAttRef.Rotation - RotationAngle
                                    acAttRef.Position = GetLocationAfterReset(acAttRef.Position, boundary, acAttRef.GeometricExtents)
                                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                                End Try

                            End If
                        End If
                    Next
                End If

            ElseIf TypeOf (obj) Is AttributeDefinition Then
                Dim AttDef As AttributeDefinition = obj
                ' Attribute definitions are forced horizontal rather than counter-rotated.
                AttDef.Rotation = 0
            ElseIf TypeOf (obj) Is DBText Then
                Dim DBText As DBText = obj
                If DBText.TextString.Trim <> String.Empty Then
                    Try
                        boundary = DBText.GeometricExtents
                        ' Counter-rotating by the same angle restores the text's original angle.
                        ' The position is then corrected from its pre-reset extents.
                        DBText.Rotation = DBText.Rotation - RotationAngle
                        DBText.Position = GetLocationAfterReset(DBText.Position, boundary, DBText.GeometricExtents)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                    End Try
                End If

            End If
        End While
        ' Rotation about the nested reference's position, used to turn its attribute references,
        ' which sit outside its definition.
        Dim m As Matrix3d = Matrix3d.Rotation(RotationAngle, New Vector3d(0, 0, 1), blkRef.Position)
        RelocateItemIDandAttrbRefSubSys(m, blkRef, acTrans)

        ' Re-centres the nested reference on its original best-fit centre, just as the parent
        ' routine does for the parent.
        If oSymbolProperty.ISOrificeDisc(blkRef) = False Then
            MaxPoint = blkRef.GeometryExtentsBestFit.MaxPoint
            MinPoint = blkRef.GeometryExtentsBestFit.MinPoint
            Dim ParentInsert As New Point3d(MinPoint.X + ((MaxPoint.X - MinPoint.X) / 2), MinPoint.Y + ((MaxPoint.Y - MinPoint.Y) / 2), 0)
            blkRef.TransformBy(Matrix3d.Displacement(ParentInsert.GetVectorTo(ParentInsertionPoint)))
        End If
    End Sub

    ''' <summary>
    ''' For each non-erased attribute reference that is not blank, applies the matrix and then
    ''' normalises the angle. The boundary is read after the transform, and the attribute is
    ''' relocated relative to that boundary. AutoCAD exceptions are swallowed for each attribute.
    ''' </summary>
    Public Sub RelocateItemIDandAttrbRefSubSys(ByVal RotationMatrix As Matrix3d, ByVal blkref As BlockReference, ByVal actrans As Transaction)
        Dim attRefCol As AttributeCollection = blkref.AttributeCollection
        Dim Boundary As Extents3d
        Dim InsertionPoint As New Point3d
        For Each attRefObjID As ObjectId In attRefCol
            If (attRefObjID.IsErased = False) Then
                Dim acAttRef As AttributeReference = actrans.GetObject(attRefObjID, OpenMode.ForWrite)
                If Not (acAttRef.TextString.Trim = String.Empty) Then
                    acAttRef.TransformBy(RotationMatrix)
                    Try
                        Boundary = acAttRef.GeometricExtents
                        ' The tag check is case-insensitive for "ITEM#" but a case-sensitive
                        ' substring match for "AccessoryID". These attributes are only set
                        ' horizontal and are not relocated.
                        If acAttRef.Tag.ToUpperInvariant = "ITEM#" Or acAttRef.Tag.Contains("AccessoryID") Then
                            acAttRef.Rotation = 0
                        Else
                            If Math.Round(acAttRef.Rotation, 10) = Math.Round(Math.PI, 10) Then
                                acAttRef.Rotation = 0
                            ElseIf Math.Round(acAttRef.Rotation, 10) = Math.Round(3 * Math.PI / 2, 10) Then
                                acAttRef.Rotation = Math.PI / 2
                            End If
                            ' Multi-line attributes are refreshed and realigned so their extents
                            ' are current before relocation reads them.
                            If acAttRef.IsMTextAttribute Then
                                acAttRef.UpdateMTextAttribute()
                                acAttRef.AdjustAlignment(acDoc.Database)
                            End If

                            CommonFunction.AfterChangingRotationDegreeRelocateAttToOriginalPosition(acAttRef.AlignmentPoint, Boundary, acAttRef.GeometricExtents, acAttRef)
                        End If

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                    End Try

                End If
            End If

        Next
    End Sub
#End Region

End Class
