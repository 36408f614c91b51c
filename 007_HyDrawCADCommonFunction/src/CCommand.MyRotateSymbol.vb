' Rotates block references by an angle given in degrees, either as one member of a stack turned
' about a shared center or alone about the symbol's own box center. Both rotate paths follow the
' same steps. DisplayTextRotation first records each attribute's angle in XData and marks it as
' inside or outside the symbol. A shared block definition is then replaced by a private copy. The
' definition's geometry is rotated while text and Port labels are turned back, and
' RelocateDisplayPropertiesAfterRotation uses the recorded marks to move the attributes. The
' reference's own Rotation is left unchanged and only its definition content turns, so the copy
' step must come before the geometry transform.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Colors
Imports Microsoft.Win32
Imports HyDrawCAD_Utility
Imports System.Drawing


Partial Public Class CCommand
#Region "Rotate Functions"

    ''' <summary>
    ''' Rotates one member of a stack about the center of the rectangle given by the StackMinPoint
    ''' and StackMaxPoint fields, so those must describe the current stack before the call. The
    ''' reference ends at its insertion point rotated about that center, while the symbol's geometry
    ''' is turned about its definition origin. ItemIDPresent is only ever set to False here, through
    ''' DisplayTextRotation, so the caller's starting value survives when ITEM# has text.
    ''' </summary>
    Public Sub MyRotateStackedSymbol(ByVal acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal blkref As Autodesk.AutoCAD.DatabaseServices.BlockReference, ByVal RotationAngle As Double, ByRef ItemIDPresent As Boolean)

        Dim acDocManager As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument


        Dim blkdef As BlockTableRecord = CType(acTrans.GetObject(blkref.BlockTableRecord, OpenMode.ForWrite), BlockTableRecord)

        Dim blkdefEnum As BlockTableRecordEnumerator
        ' Taken before anything changes, so the relocation step can place labels relative to where
        ' the symbol sat.
        Dim originalBoxCenter As Point3d = GetCenterPointOfBoundingBox(blkref.GeometryExtentsBestFit)

        Dim GroupedDisplayPropertyIds As Dictionary(Of ObjectId, HashSet(Of ObjectId))
        Dim oGroupProperty As GroupProperties
        Dim oRelocateDP As RelocateDisplayPropertiesAfterRotation
        Dim SelectSymbolFlip As Boolean
        ' Degrees to radians, e.g. 90 becomes pi/2 (about 1.5708).
        Dim RotationAngleRad As Double = Math.PI / 180 * RotationAngle


        Dim Newblk As ObjectId
        Dim newblkdb As Database

        Dim componentiter As Entity
        Dim symname As String

        Dim blref As BlockReference
        Dim blktblrec As BlockTableRecord

        Dim attcollection As AttributeCollection
        Dim attid As ObjectId
        Dim attref As AttributeReference

        Dim centerPoint As Point3d

        Dim attdef As AttributeDefinition
        Dim dbtex As DBText
        Dim sourcepoint As Point3d
        Dim targetpoint As Point3d
        Dim transmat As Matrix3d
        Dim axis As Vector3d = New Vector3d(0, 0, 1)
        Dim orignalLocation As Point3d

        ' Midpoint of the stack extents with Z forced to 0; for a stack from (0,0) to (10,4) this
        ' gives (5,2).
        centerPoint = New Point3d(StackMinPoint.X + ((StackMaxPoint.X - StackMinPoint.X) / 2), StackMinPoint.Y + ((StackMaxPoint.Y - StackMinPoint.Y) / 2), 0)
        sourcepoint = centerPoint
        transmat = Matrix3d.Rotation(RotationAngleRad, axis, sourcepoint)

        orignalLocation = blkref.Position

        ' Where the insertion point lands after the whole stack turns; with center (5,2), position
        ' (10,2) and 90 degrees the target is (5,7).
        targetpoint = orignalLocation.TransformBy(transmat)

        Dim InsideDictionary As Dictionary(Of ObjectId, Boolean) = New Dictionary(Of ObjectId, Boolean)
        ' Must run before the geometry is transformed, so the inside test and the recorded angles
        ' describe the unrotated symbol.
        DisplayTextRotation(blkref, acTrans, InsideDictionary, ItemIDPresent)

        oGroupProperty = New GroupProperties(InsideDictionary)
        GroupedDisplayPropertyIds = oGroupProperty.GetGroupedDisplayProperties(acTrans)

        ' When other references share this definition, rotating its entities would turn them too.
        ' The definition is therefore cloned through Wblock and Insert and given a GUID name to
        ' keep it unique, and the temporary database is disposed once it has been inserted.
        If blkdef.GetBlockReferenceIds(True, False).Count > 1 Then

            newblkdb = acDocManager.Database.Wblock(blkdef.ObjectId)
            Newblk = acDocManager.Database.Insert(String.Empty, newblkdb, True)

            blkref.BlockTableRecord = Newblk
            blkdef = CType(acTrans.GetObject(Newblk, OpenMode.ForWrite), BlockTableRecord)
            blkdef.Name = Guid.NewGuid().ToString()
            newblkdb.Dispose()
        End If

        SelectSymbolFlip = False

        ' Only an exact 90 sets the flip flag; 270, -90 or 90.0001 leave it False.
        If RotationAngle = 90 Then
            SelectSymbolFlip = True
        Else
            SelectSymbolFlip = False

        End If

        ' Rotating about the definition origin turns the content inside the reference instead of
        ' turning the reference itself.
        transmat = Matrix3d.Rotation(RotationAngleRad, axis, Point3d.Origin)

        blkdefEnum = blkdef.GetEnumerator()     ' Transform all the block components

        While blkdefEnum.MoveNext()
            componentiter = CType(acTrans.GetObject(blkdefEnum.Current, OpenMode.ForWrite), Entity)
            componentiter.TransformBy(transmat)

            If (TypeOf (componentiter) Is BlockReference) Then
                blref = CType(componentiter, BlockReference)
                symname = ""

                If blref.IsDynamicBlock Then
                    blktblrec = CType(acTrans.GetObject(blref.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    symname = blktblrec.Name
                Else
                    symname = blref.Name
                End If

                ' For dynamic blocks the name is read from the dynamic definition, because the
                ' reference may point to an anonymous copy whose name would not match Port.
                If symname.Equals("Port") Then

                    attcollection = blref.AttributeCollection

                    For Each attid In attcollection

                        If Not attid.IsErased Then

                            attref = CType(acTrans.GetObject(attid, OpenMode.ForWrite), AttributeReference)

                            If Not attref.TextString.Trim() = String.Empty Then

                                Try
                                    Dim attrefgeometryextents As Extents3d
                                    attrefgeometryextents = attref.GeometricExtents()
                                    ' The Port reference was just rotated together with its text,
                                    ' so subtracting the angle restores the label's orientation.
                                    ' GetLocationAfterReset receives the extents from before and
                                    ' after this step to re-place the label, and any failure
                                    ' leaves that attribute as it was.
                                    attref.Rotation -= RotationAngleRad
                                    attref.Position = GetLocationAfterReset(attref.Position, attrefgeometryextents, attref.GeometricExtents)
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Next

                End If
            ElseIf (TypeOf (componentiter) Is AttributeDefinition) Then
                attdef = CType(componentiter, AttributeDefinition)
                ' Attribute definitions are forced to horizontal whatever their previous angle
                ' was.
                attdef.Rotation = 0
            ElseIf (TypeOf (componentiter) Is DBText) Then
                dbtex = CType(componentiter, DBText)
                If Not dbtex.TextString.Trim = String.Empty Then
                    Try
                        Dim dbtextgeometryextents As Extents3d
                        dbtextgeometryextents = dbtex.GeometricExtents()
                        ' Plain text is counter-rotated in the same way as Port labels, and errors
                        ' are ignored one entity at a time.
                        dbtex.Rotation -= RotationAngleRad
                        dbtex.Position = GetLocationAfterReset(dbtex.Position, dbtextgeometryextents, dbtex.GeometricExtents)
                    Catch ex As Exception

                    End Try
                End If
            End If
        End While

        ' Turns world points about the insertion point by the same angle; the relocation step uses
        ' it to move the attributes collected earlier.
        transmat = Matrix3d.Rotation(RotationAngleRad, axis, blkref.Position)

        oRelocateDP = New RelocateDisplayPropertiesAfterRotation(SelectSymbolFlip,
                                                                 transmat,
                                                                 originalBoxCenter)
        oRelocateDP.ItemIDPresent = ItemIDPresent
        oRelocateDP.RelocateDisplayProperties(InsideDictionary,
                                              acTrans,
                                              GroupedDisplayPropertyIds)

        ' Orifice discs stay at their insertion point, and every other symbol is moved to the
        ' stack target point.
        If Not oSymbolProperty.ISOrificeDisc(blkref) Then
            blkref.TransformBy(Matrix3d.Displacement(blkref.Position.GetVectorTo(targetpoint)))
        End If


        UpdateFlipXData(blkref, acTrans, False, False, True)
    End Sub

    ''' <summary>
    ''' Rotates a single symbol about its own bounding box center. A mirrored reference (negative X
    ''' scale) gets its definition geometry turned by the negated angle, because a rotation in
    ''' definition space appears reversed in world space. rangle keeps the requested angle for
    ''' world-space work. For example, a request of 90 on a reference with X scale -1 turns the
    ''' content by -90, which shows as +90 on screen.
    ''' </summary>
    Public Sub MyRotateSymbol(ByVal acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal blkref As Autodesk.AutoCAD.DatabaseServices.BlockReference, ByVal RotationAngle As Double, ByRef ItemIDPresent As Boolean)

        Dim rangle As Double = RotationAngle

        If blkref.ScaleFactors.X < 0 Then
            RotationAngle = -RotationAngle
        End If

        Dim acDocManager As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim blkdef As BlockTableRecord = CType(acTrans.GetObject(blkref.BlockTableRecord, OpenMode.ForWrite), BlockTableRecord)


        Dim blkdefEnum As BlockTableRecordEnumerator
        ' Captured before the rotation; at the end the reference is moved so that its new box
        ' center matches this point.
        Dim originalBoxCenter As Point3d = GetCenterPointOfBoundingBox(blkref.GeometryExtentsBestFit)

        Dim GroupedDisplayPropertyIds As Dictionary(Of ObjectId, HashSet(Of ObjectId))
        Dim oGroupProperty As GroupProperties
        Dim oRelocateDP As RelocateDisplayPropertiesAfterRotation
        Dim SelectSymbolFlip As Boolean


        Dim Newblk As ObjectId
        Dim newblkdb As Database

        Dim componentiter As Entity
        Dim symname As String

        Dim blref As BlockReference
        Dim blktblrec As BlockTableRecord

        Dim attcollection As AttributeCollection
        Dim attid As ObjectId
        Dim attref As AttributeReference
        Dim transmat As Matrix3d

        Dim attdef As AttributeDefinition
        Dim dbtex As DBText

        Dim InsideDictionary As Dictionary(Of ObjectId, Boolean) = New Dictionary(Of ObjectId, Boolean)
        ' As in the stacked version, attributes are classified before anything moves.
        DisplayTextRotation(blkref, acTrans, InsideDictionary, ItemIDPresent)

        oGroupProperty = New GroupProperties(InsideDictionary)
        GroupedDisplayPropertyIds = oGroupProperty.GetGroupedDisplayProperties(acTrans)

        ' A shared definition is cloned for the same reason as in MyRotateStackedSymbol.
        If blkdef.GetBlockReferenceIds(True, False).Count > 1 Then

            newblkdb = acDocManager.Database.Wblock(blkdef.ObjectId)
            Newblk = acDocManager.Database.Insert(String.Empty, newblkdb, True)


            blkref.BlockTableRecord = Newblk
            blkdef = CType(acTrans.GetObject(Newblk, OpenMode.ForWrite), BlockTableRecord)
            blkdef.Name = Guid.NewGuid().ToString()
            newblkdb.Dispose()

        End If

        SelectSymbolFlip = False

        If RotationAngle = 90 Then
            SelectSymbolFlip = True
        Else
            SelectSymbolFlip = False

        End If

        ' Both angles become radians here; RotationAngle drives the definition transform and the
        ' text counter-rotation, and rangle drives the world-space matrix.
        RotationAngle = (Math.PI / 180) * RotationAngle
        rangle = (Math.PI / 180) * rangle
        transmat = Matrix3d.Rotation(RotationAngle, New Vector3d(0, 0, 1), Point3d.Origin)
        blkdefEnum = blkdef.GetEnumerator()     ' Transform all the block components

        While blkdefEnum.MoveNext()
            componentiter = CType(acTrans.GetObject(blkdefEnum.Current, OpenMode.ForWrite), Entity)

            componentiter.TransformBy(transmat)

            If (TypeOf (componentiter) Is BlockReference) Then
                blref = CType(componentiter, BlockReference)
                symname = ""

                If blref.IsDynamicBlock Then
                    blktblrec = CType(acTrans.GetObject(blref.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    symname = blktblrec.Name
                Else
                    symname = blref.Name
                End If

                If symname.Equals("Port") Then

                    attcollection = blref.AttributeCollection

                    For Each attid In attcollection

                        If Not attid.IsErased Then

                            attref = CType(acTrans.GetObject(attid, OpenMode.ForWrite), AttributeReference)

                            If Not attref.TextString.Trim() = String.Empty Then

                                ' A Y mirror on a Port label is swapped for an X mirror before its
                                ' extents are measured.
                                If attref.IsMirroredInY Then attref.IsMirroredInY = False : attref.IsMirroredInX = True

                                Try
                                    Dim attrefgeometryextents As Extents3d
                                    attrefgeometryextents = attref.GeometricExtents()

                                    ' Port labels are reset to horizontal here rather than
                                    ' counter-rotated by the angle, unlike in the stacked version.
                                    attref.Rotation = 0

                                    ' When the reference's own rotation is within 0.01 of 3.142
                                    ' radians, the label gets the negated reference rotation,
                                    ' which cancels it.
                                    If Math.Abs(blkref.Rotation - 3.142) < 0.01 Then attref.Rotation = -blkref.Rotation

                                    attref.Position = GetLocationAfterReset(attref.Position, attrefgeometryextents, attref.GeometricExtents)

                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Next

                End If
            ElseIf (TypeOf (componentiter) Is AttributeDefinition) Then
                attdef = CType(componentiter, AttributeDefinition)
                attdef.Rotation = 0
            ElseIf (TypeOf (componentiter) Is DBText) Then
                dbtex = CType(componentiter, DBText)

                If Not dbtex.TextString.Trim = String.Empty Then

                    Try
                        Dim dbtextgeometryextents As Extents3d
                        dbtextgeometryextents = dbtex.GeometricExtents()

                        dbtex.Rotation -= RotationAngle
                        dbtex.Position = GetLocationAfterReset(dbtex.Position, dbtextgeometryextents, dbtex.GeometricExtents)

                    Catch ex As Exception

                    End Try

                End If
            End If
        End While

        ' World-space rotation about the insertion point using the requested angle, not the
        ' mirrored one.
        transmat = Matrix3d.Rotation(rangle, New Vector3d(0, 0, 1), blkref.Position)

        ' For a mirrored reference the flip flag was taken from the negated angle, so it is
        ' taken again here from the requested angle. A request of 90 on a mirrored symbol gives -90 at the check (False), then
        ' True. At 0 both angles are equal and nothing changes.
        If Not rangle = RotationAngle Then
            SelectSymbolFlip = (rangle = (Math.PI / 180) * 90)
        End If

        oRelocateDP = New RelocateDisplayPropertiesAfterRotation(SelectSymbolFlip,
                                                                             transmat,
                                                                             originalBoxCenter)

        oRelocateDP.ItemIDPresent = ItemIDPresent
        oRelocateDP.RelocateDisplayProperties(InsideDictionary, acTrans, GroupedDisplayPropertyIds)

        ' Orifice discs are left in place. Other symbols are shifted so that the box center after
        ' rotation returns to originalBoxCenter; for example, a center that moved from (5,5) to
        ' (6,4) gets a displacement of (-1,1).
        If Not oSymbolProperty.ISOrificeDisc(blkref) Then
            Dim _refCenterPoint = GetCenterPointOfBoundingBox(blkref.GeometryExtentsBestFit)
            blkref.TransformBy(Matrix3d.Displacement(_refCenterPoint.GetVectorTo(originalBoxCenter)))
        End If

    End Sub
    ''' <summary>
    ''' Stores an angle in degrees as a single real value in XData under the given application name,
    ''' after registering that name through RegisterXData. Assigning XData under that name replaces
    ''' any earlier data for it on the attribute.
    ''' </summary>
    Private Sub updatedisplayPropertyXdata(ByVal RotationAngleINDegree As Double, ByVal actrans As Autodesk.AutoCAD.DatabaseServices.Transaction,
                                            ByVal Attref As Autodesk.AutoCAD.DatabaseServices.AttributeReference, ByVal PropertyName As String, ByVal IsDPInside As Boolean)
        Dim DPResultBuffer As New ResultBuffer
        DPResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, PropertyName))
        DPResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, RotationAngleINDegree))
        RegisterXData(actrans, DPResultBuffer)


        Attref.XData = DPResultBuffer
        DPResultBuffer.Dispose()
    End Sub

    ''' <summary>
    ''' Tests whether an attribute's extents lie strictly within the reference's best-fit extents,
    ''' grown by a margin on every side. Both corners must pass, and a corner lying exactly on the
    ''' grown edge counts as outside.
    ''' </summary>
    Private Function AttRefInorOut(ByVal bref As BlockReference, ByVal attextents As Extents3d, ByVal actrans As Transaction) As Boolean
        ' ###################################################################################
        ' ###    We checking here if other display properties inside the block extents    ###
        ' ###################################################################################

        Dim attMaxpoint As New Point3d()
        Dim attMinpoint As New Point3d()
        Dim bxMaxX As Double
        Dim bxMaxY As Double
        Dim bxMinX As Double
        Dim bxMinY As Double

        Dim defaultDisplacement As Double = 0.4

        ' The margin is 0.4 drawing units, or 0.4/25.4 (about 0.0157) when DrawingUnit is 1.
        If (oUtility.DrawingUnit = 1) Then defaultDisplacement /= 25.4

        bxMaxX = bref.GeometryExtentsBestFit.MaxPoint.X + defaultDisplacement
        bxMaxY = bref.GeometryExtentsBestFit.MaxPoint.Y + defaultDisplacement
        bxMinX = bref.GeometryExtentsBestFit.MinPoint.X - defaultDisplacement
        bxMinY = bref.GeometryExtentsBestFit.MinPoint.Y - defaultDisplacement

        attMaxpoint = attextents.MaxPoint()
        attMinpoint = attextents.MinPoint()

        ' Block extents from (0,0) to (10,10) give bounds of -0.4 to 10.4, so an attribute from
        ' (9,9) to (10.3,10.3) is inside, but one reaching 10.5 is not.
        If (bxMinX < attMinpoint.X And attMinpoint.X < bxMaxX) And
            (bxMinY < attMinpoint.Y And attMinpoint.Y < bxMaxY) And
            (bxMinX < attMaxpoint.X And attMaxpoint.X < bxMaxX) And
            (bxMinY < attMaxpoint.Y And attMaxpoint.Y < bxMaxY) Then
            Return True
        Else
            Return False
        End If
    End Function

#Region "BOM Rotation"
    ''' <summary>
    ''' Fills InsideText with one entry for each non-erased attribute that has text, set to True
    ''' when the attribute should be treated as part of the symbol body. The dictionary must start
    ''' empty for this reference, because Add throws on a repeated id.
    ''' </summary>
    Private Sub DisplayTextRotation(ByVal blkref As BlockReference, ByVal acTrans As Transaction, ByRef InsideText As Dictionary(Of ObjectId, Boolean), ByRef ItemIDPresent As Boolean)
        Dim attcollection As AttributeCollection
        Dim attid As ObjectId
        Dim attref As AttributeReference
        Dim domovetext As Boolean
        attcollection = blkref.AttributeCollection
        domovetext = False
        For Each attid In attcollection
            If Not attid.IsErased Then
                attref = CType(acTrans.GetObject(attid, OpenMode.ForWrite), AttributeReference)

                ' An empty ITEM# tag (in any case) is reported through ItemIDPresent and filled
                ' with "1", so the attribute has text and is classified below.
                If attref.Tag.ToUpperInvariant().Equals("ITEM#") Then
                    If attref.TextString.Trim() = String.Empty Then
                        ItemIDPresent = False : attref.TextString = "1"    ' Added this to access the properties panel.

                    End If
                End If

                If Not attref.TextString.Trim() = String.Empty Then

                    '###################################################################
                    '### We checking here if rotation xdata is registered or not     ###
                    '### If not registered then we are registering the xdata with    ###
                    '### the current rotation value                                  ###
                    '###################################################################

                    Dim DPresultbuffer As ResultBuffer = attref.GetXDataForApplication(attref.Handle.Value)
                    ' The application name is the attribute's own handle, so each attribute keeps
                    ' a separate record. The record is written only when missing, so the stored
                    ' angle is the rotation at the first call, in degrees (a rotation of pi/2
                    ' stores 90).
                    If DPresultbuffer Is Nothing Then

                        updatedisplayPropertyXdata(180 / Math.PI * attref.Rotation, acTrans, attref, attref.Handle.Value, domovetext)
                        DPresultbuffer = attref.GetXDataForApplication(attref.Handle.Value)

                    End If

                    ' Index 1 is the real value that follows the application name entry.
                    Dim propertyValue = DPresultbuffer.AsArray()(1).Value
                    DPresultbuffer.Dispose()
                    ' VB evaluates And before Or and does not short-circuit here. The test
                    ' therefore reads: inside the extents, or the tag contains Function, or the
                    ' tag contains both Solenoid and ID, or the stored angle is not zero. An
                    ' attribute first recorded at 90 degrees counts as inside even when it sits
                    ' outside the box.
                    If AttRefInorOut(blkref, attref.GeometricExtents, acTrans) Or attref.Tag.Contains("Function") Or attref.Tag.Contains("Solenoid") And attref.Tag.Contains("ID") Or propertyValue <> 0.0 Then
                        InsideText.Add(attid, True)
                    Else
                        InsideText.Add(attid, False)
                    End If

                End If
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Walks the definition of the given reference. For each nested valid symbol that carries
    ''' ComponentHandleStr XData, it clears that data and lets AddXDataToChildComponent write it
    ''' again. Each entity gets its own document lock and its own Try, so a failure skips only that
    ''' entity.
    ''' </summary>
    Private Sub UpdateChildEntityXData(ByVal acDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal blkEntity As Entity)

        Dim blkref As BlockReference = CType(blkEntity, BlockReference)

        Dim btr As BlockTableRecord = CType(acTrans.GetObject(blkref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

        Dim ObjectEnumerator As BlockTableRecordEnumerator = btr.GetEnumerator

        While ObjectEnumerator.MoveNext
            Using acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try

                    Dim entity As Entity = CType(acTrans.GetObject(ObjectEnumerator.Current, OpenMode.ForWrite), Entity)

                    If oSymbolProperty.IsValidSymbol(entity) Then
                        Dim ResultBuffer As ResultBuffer = entity.GetXDataForApplication("ComponentHandleStr")
                        Dim Handle As String = entity.Handle.Value


                        If Not (ResultBuffer Is Nothing) Then
                            ' Assigning a buffer that holds only the application name removes that
                            ' application's existing XData from the entity.
                            entity.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "ComponentHandleStr"))
                            ResultBuffer.Dispose()
                            oSymbolProperty.AddXDataToChildComponent(entity)
                            entity.DowngradeOpen()
                        End If
                    End If
                Catch ex As Exception

                End Try
            End Using
        End While

    End Sub

#End Region

End Class
