' Moves a symbol's attribute display properties after the symbol is rotated, in two passes.
' Attributes inside the symbol get the same rotation matrix, and their text is then turned back to
' a readable angle. Attributes outside the symbol are handled as groups, and each group only
' slides by one displacement so it keeps its layout. Blank attributes are erased unless their tag
' contains SOLENOID, and ITEM# text is cleared when ItemIDPresent is False. The rotation matrix,
' direction and symbol center are fixed at construction and shared by both passes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol.DictionaryRead
Imports HyDrawCAD2021_Utility.HydrawCADDocLockUtility
''' <summary>
''' Corner order matches the bounding-box array built in GetDispMatrixForOutsideDP: indexes 0 to 3
''' run clockwise from top left.
''' </summary>
Public Enum Vertex
    topLeft
    topRight
    bottomRight
    bottomLeft
End Enum
Public Class RelocateDisplayPropertiesAfterRotation
    ''' <summary>
    ''' When False, every surviving ITEM# attribute handled by TransformDP has its text cleared.
    ''' </summary>
    Public ItemIDPresent As Boolean = True

    Private ReadOnly rotateleft As Boolean
    Private ReadOnly rotationMatrix As Matrix3d
    Private ReadOnly symCenterPoint As Point3d
    ''' <summary>
    ''' Captured when the instance is created; its database is used for every AdjustAlignment call.
    ''' </summary>
    Private acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

    Sub New(rotateleft As Boolean, rotationMatrix As Matrix3d, symCenterPoint As Point3d)
        Me.rotateleft = rotateleft
        Me.rotationMatrix = rotationMatrix
        Me.symCenterPoint = symCenterPoint
    End Sub

    Public Sub RelocateDisplayProperties(textInside As Dictionary(Of ObjectId, Boolean),
                                        acTrans As Transaction, GroupedDP As Dictionary(Of ObjectId, HashSet(Of ObjectId)))
        ' The inside attributes are handled first, then the outside groups.
        RelocateDPInsideSymbol(acTrans, textInside)
        RelocateDPOutsideSymbol(acTrans, GroupedDP)
    End Sub

    Private Sub RelocateDPOutsideSymbol(acTrans As Transaction, GroupedDP As Dictionary(Of ObjectId, HashSet(Of ObjectId)))
        For Each partialDispProperty In GroupedDP
            Dim _partialOut = partialDispProperty.Value
            RelocateEachOutsideGroup(acTrans, New List(Of ObjectId)(_partialOut))
        Next
    End Sub

    Private Sub RelocateDPInsideSymbol(acTrans As Transaction, textInside As Dictionary(Of ObjectId, Boolean))
        For Each kvp In textInside
            ' Keys erased earlier are skipped; entries whose value is False are left untouched.
            If kvp.Key.IsErased = True Then Continue For
            Dim textIsInside As Boolean = textInside(kvp.Key)
            If textIsInside Then
                Dim attRef As New AttributeReference
                TransformDP(attRef, acTrans, kvp.Key, rotationMatrix)
                'Relocate Display Property such that the display Property retains its orientation
                Try
                    Dim gextents As Extents3d = (TryCast(attRef, Entity)).GeometricExtents
                    SetOrientation(gextents, attRef)
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub

    Private Sub SetOrientation(gextents As Extents3d, attRef As AttributeReference)
        'Relocate Display Property such that the display Property retains its orientation
        If attRef.Tag.ToUpperInvariant = "ITEM#" Then
            CType(attRef, DBText).Rotation = 0
        ElseIf Math.Abs(CType(attRef, DBText).Rotation - Math.PI) <= Tolerance.Global.EqualPoint Then
            SetAttributeRotation(0, attRef, gextents)
        ElseIf Math.Abs(CType(attRef, DBText).Rotation - (1.5 * Math.PI)) <= Tolerance.Global.EqualPoint Then
            SetAttributeRotation(Math.PI / 2, attRef, gextents)
        End If
    End Sub

    Private Sub SetAttributeRotation(rotation As Double, attRef As AttributeReference, gextents As Extents3d)
        ' The extents taken before this change are passed on, with the new alignment point and
        ' extents, so the text can be put back where it was.
        CType(attRef, DBText).Rotation = rotation
        UpdateMtextAttribute(attRef)
        CType(attRef, DBText).AdjustAlignment(acDoc.Database)
        AfterChangingRotationDegreeRelocateAttToOriginalPosition(CType(attRef, DBText).AlignmentPoint, gextents, CType(attRef, Entity).GeometricExtents, attRef)
    End Sub

    Private Sub RelocateEachOutsideGroup(acTrans As Transaction, group As List(Of ObjectId))
        Dim dispMatrix = GetDispMatrixForOutsideDP(group, acTrans)
        RelocateDP(group, acTrans, dispMatrix)
    End Sub

    Private Function GetDispMatrixForOutsideDP(_partialInOut As List(Of ObjectId),
                                               acTrans As Transaction) As Matrix3d
        Dim bbpoints() As Point3d
        Dim ClosestVertex As Integer
        ' Corners are listed as top left, top right (MaxPoint), bottom right and bottom left
        ' (MinPoint), which is indexes 0 to 3.
        Dim gextents As Extents3d = ExtentsofGroupedDP(_partialInOut, acTrans)
        bbpoints =
        {GetTopLeftCornerPointOfBoundingBox(gextents), gextents.MaxPoint,
         GetBottomRightCornerPointOfBoundingBox(gextents), gextents.MinPoint}
        Dim pointClosestsymCenter = GetPointClosestToSymbolCenter(bbpoints, ClosestVertex)
        Dim fromPoint As Point3d = pointClosestsymCenter
        Dim toPoint As Point3d = fromPoint.TransformBy(rotationMatrix)
        Dim translationVertex = New Point3d
        'If the rotation is leftward then
        If rotateleft Then
            ' The target corner is the rotated position of the corner nearest the center. For
            ' example, with nearest corner 3 (bottom left), a right rotation moves corner 0 there
            ' and a left rotation moves corner 2 there.
            translationVertex = bbpoints(GetTranslationVertexWhenRotatedLeft(ClosestVertex))
        Else ' If the rotation is rightward then
            translationVertex = bbpoints(GetTranslationVertexWhenRotatedRight(ClosestVertex))
        End If
        'Translation of Display Properties is calculated and is added to matrix
        Return Matrix3d.Displacement(translationVertex.GetVectorTo(toPoint))
    End Function

    ''' <summary>
    ''' On a tie the lower index wins. If corner 0 is nearest, ClosestVertex keeps the value the
    ''' caller passed in. The Point3d is returned boxed as Object.
    ''' </summary>
    Private Function GetPointClosestToSymbolCenter(bbpoints() As Point3d, Optional ByRef ClosestVertex As Integer = 0) As Object
        Dim closestPoint As Point3d = bbpoints(0)
        Dim distancebetCenterandVertex As Double = symCenterPoint.GetVectorTo(bbpoints(0)).Length
        For i = 1 To bbpoints.Length - 1
            Dim dist As Double = symCenterPoint.GetVectorTo(bbpoints(i)).Length
            If dist < distancebetCenterandVertex Then
                distancebetCenterandVertex = dist
                closestPoint = bbpoints(i)
                ClosestVertex = i
            End If
        Next
        Return closestPoint
    End Function

    ''' <summary>
    ''' Steps one corner forward: 0→1→2→3→0. Any value outside 0 to 3 returns 0.
    ''' </summary>
    Private Function GetTranslationVertexWhenRotatedRight(closestVertex As Integer) As Integer
        Dim vertex As Integer
        If closestVertex = 0 Then
            vertex = 1
        ElseIf closestVertex = 1 Then
            vertex = 2
        ElseIf closestVertex = 2 Then
            vertex = 3
        ElseIf closestVertex = 3 Then
            vertex = 0
        End If
        Return vertex
    End Function

    ''' <summary>
    ''' Steps one corner backward: 0→3, 1→0, 2→1, 3→2. Any value outside 0 to 3 returns 0.
    ''' </summary>
    Private Function GetTranslationVertexWhenRotatedLeft(closestVertex As Integer) As Byte
        Dim vertex As Byte
        If closestVertex = 0 Then
            vertex = 3
        ElseIf closestVertex = 1 Then
            vertex = 0
        ElseIf closestVertex = 3 Then
            vertex = 2
        ElseIf closestVertex = 2 Then
            vertex = 1
        End If
        Return vertex
    End Function

    Private Sub TransformDP(ByRef attRef As AttributeReference, acTrans As Transaction,
                            attid As ObjectId, transformMatrix As Matrix3d)
        ' The caller's placeholder AttributeReference is replaced with the opened object, which is
        ' why attRef is passed ByRef.
        attRef = acTrans.GetObject(attid, OpenMode.ForWrite)
        ' Only attributes with non-blank text are moved. Blank SOLENOID attributes are kept but
        ' left in place.
        If attRef.TextString.Trim <> String.Empty Then
            attRef.TransformBy(transformMatrix)
            attRef.AdjustAlignment(acDoc.Database)
            UpdateMtextAttribute(attRef)
        ElseIf Not attRef.Tag.ToUpperInvariant.Contains("SOLENOID") Then ' solenoid attributes even when empty should not be erased
            attRef.Erase()
        End If
        If Not ItemIDPresent AndAlso Not attRef.IsErased Then
            If attRef.Tag.ToUpperInvariant.Equals("ITEM#") Then
                attRef.TextString = ""
            End If
        End If
    End Sub

    Private Sub UpdateMtextAttribute(attRef As AttributeReference)
        ' MText attributes are regenerated and then re-aligned. Single-line attributes are left
        ' alone.
        If attRef.IsMTextAttribute Then
            attRef.UpdateMTextAttribute()
            attRef.AdjustAlignment(acDoc.Database)
        End If
    End Sub

    ''' <summary>
    ''' Every member of the group gets the same displacement, so their positions relative to each
    ''' other are kept.
    ''' </summary>
    Private Sub RelocateDP(group As List(Of ObjectId), acTrans As Transaction, dispMatrix As Matrix3d)
        For Each dp In group
            Dim Attref As New AttributeReference
            TransformDP(Attref, acTrans, dp, dispMatrix)
        Next
    End Sub

End Class
