' Provides AutoCAD helpers for bounding boxes, and a way to group attribute references that sit
' outside the drawing. The module computes corner and center points of an Extents3d, merges the
' extents of a list of attribute references, and moves a rotated attribute back onto its earlier
' center. GroupProperties starts from a map of attribute ids to an inside-drawing flag.
' GetGroupedDisplayProperties builds a group for each outside text by a recursive neighbour
' search, drops groups contained in others, then adds the accessory attributes to the group that
' holds the item tag. Every lookup goes through the caller's transaction, which must stay open for
' the whole call.
Imports HyDrawCAD_CommonFunction
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Global.HyDrawCAD_CommonFunction
Public Module CommonFunction

    '参数存储控件中事项关联标识
    Public Const ItemIDTag As String = "ITEM#"

    '获取包络框的右下角点
    Public Function GetBottomRightCornerPointOfBoundingBox(ByVal gextents As Extents3d) As Point3d
        ' MinPoint.X plus the width equals MaxPoint.X, so extents (2,1)-(8,5) give X = 8 and the
        ' point (8,1,0); Z is always set to 0.
        Dim dX As Double = gextents.MinPoint.X + (gextents.MaxPoint.X - gextents.MinPoint.X)
        Return New Point3d(dX, gextents.MinPoint.Y, 0)
    End Function

    '获取包络框的左上角点
    Public Function GetTopLeftCornerPointOfBoundingBox(ByVal gextents As Extents3d) As Point3d
        ' The Y sum reduces to MaxPoint.Y in the same way, so extents (2,1)-(8,5) give (2,5,0).
        Return New Point3d(gextents.MinPoint.X, gextents.MinPoint.Y + (gextents.MaxPoint.Y - gextents.MinPoint.Y), 0)
    End Function

    '获取包络框的中心点
    Public Function GetCenterPointOfBoundingBox(ByVal gextents As Extents3d) As Point3d
        ' Takes the midpoint of each axis: extents (2,1)-(8,5) give (5,3,0), and the input's Z is
        ' dropped.
        Return New Point3d(gextents.MinPoint.X + (gextents.MaxPoint.X - gextents.MinPoint.X) / 2, gextents.MinPoint.Y + (gextents.MaxPoint.Y - gextents.MinPoint.Y) / 2, 0)
    End Function

    '获取已组内DP包络框
    Public Function ExtentsofGroupedDP(ByVal Groups As List(Of ObjectId), ByVal actrans As Transaction) As Extents3d
        ' Keeps a running min/max of X and Y; bfirst lets the first extents seed both corners, so
        ' no sentinel values are needed. With an empty list the arrays keep their default zeros
        ' and the result is a zero-size box at the origin.
        Dim mincornerarr(1) As Double, maxcornerarr(1) As Double, bfirst As Boolean = True, attref As AttributeReference
        Dim gextents As Extents3d

        For Each grp As ObjectId In Groups
            ' Each id is cast to AttributeReference, so every id in the list must refer to one; it
            ' is opened read-only in the caller's transaction.
            attref = actrans.GetObject(grp, OpenMode.ForRead)
            gextents = attref.GeometricExtents
            If bfirst Then
                mincornerarr(0) = gextents.MinPoint.X
                mincornerarr(1) = gextents.MinPoint.Y
                maxcornerarr(0) = gextents.MaxPoint.X
                maxcornerarr(1) = gextents.MaxPoint.Y
                bfirst = False
            Else
                If gextents.MinPoint.X <= mincornerarr(0) Then
                    mincornerarr(0) = gextents.MinPoint.X
                End If
                If gextents.MinPoint.Y <= mincornerarr(1) Then
                    mincornerarr(1) = gextents.MinPoint.Y
                End If
                If gextents.MaxPoint.X >= maxcornerarr(0) Then
                    maxcornerarr(0) = gextents.MaxPoint.X
                End If
                If gextents.MaxPoint.Y >= maxcornerarr(1) Then
                    maxcornerarr(1) = gextents.MaxPoint.Y
                End If
            End If
        Next

        ' Both corners get Z = 0, so the result is a flat box whatever the attributes' elevation.
        Dim extentsatt As New Extents3d(New Point3d(mincornerarr(0), mincornerarr(1), 0), _
                                        New Point3d(maxcornerarr(0), maxcornerarr(1), 0))

        Return extentsatt '组内DP包络框
    End Function

    '修改旋转角度后将属性块的包络框重定位到原来位置, 非常准确的定位
    Public Function AfterChangingRotationDegreeRelocateAttToOriginalPosition(ByVal LocationPoint As Point3d, ByVal ExtentsBefore As Extents3d, _
                                                          ByVal ExtentsAfter As Extents3d, _
                                                          ByVal attref As AttributeReference) As Point3d
        ' Matching centers rather than corners makes the placement independent of how the rotation
        ' changed the box's size.
        Dim OriginalCtrPt As Point3d = GetCenterPointOfBoundingBox(ExtentsBefore)
        Dim BWCtrPt As Point3d = GetCenterPointOfBoundingBox(ExtentsAfter)

        ' Displacement runs from the new center to the old one: a center of (10,5) before and
        ' (12,4) after gives the vector (-2,1).
        Dim matrow As Matrix3d = Matrix3d.Displacement(BWCtrPt.GetVectorTo(OriginalCtrPt))
        ' The attribute must be open for write in the caller's transaction for TransformBy to
        ' succeed.
        attref.TransformBy(matrow)
        ' The same displacement is applied to the given point, so the caller's anchor stays in
        ' step with the moved attribute.
        Return LocationPoint.TransformBy(matrow)
    End Function

End Module

Public Class GroupProperties
    ''' <summary>
    ''' Keyed by attribute reference id. A value of False marks a text outside the drawing, and
    ''' those are the only entries the grouping methods look at.
    ''' </summary>
    Private ReadOnly textInside As Dictionary(Of ObjectId, Boolean)


    Public Sub New(ByVal textInside As Dictionary(Of ObjectId, Boolean))
        Me.textInside = textInside
    End Sub

    ' to check if boundingbox of att1 is tangent to att2 or inside
    Private Function CanBeGrouped(ByVal attOneExtent As Extents3d, ByVal attSecondExtent As Extents3d) As Boolean
        ' si att one est elargi et que att two est situe a l interieur de att one
        If (attOneExtent.MinPoint.X <= attSecondExtent.MinPoint.X And attOneExtent.MaxPoint.X >= attSecondExtent.MinPoint.X) _
            Then
            ' True when the second box's left edge lies inside the first box's X range.
            Return True
        ElseIf attOneExtent.MinPoint.X <= attSecondExtent.MaxPoint.X And attOneExtent.MaxPoint.X >= attSecondExtent.MaxPoint.X _
            Then
            ' True when the second box's right edge lies inside the first box's X range; Y is not
            ' compared here, because the caller tests the vertical gap.
            Return True
        End If
        Return False

    End Function

    Public Sub GroupDisplayProperties(ByVal actrans As Transaction, ByVal Attref As AttributeReference, ByRef propertiesGrouped As HashSet(Of ObjectId))
        Const space As Double = 3
        Dim dictGroupedProperties As New Dictionary(Of ObjectId, HashSet(Of ObjectId))
        ' With a text height of 2.5 the allowed vertical gap is 7.5 drawing units.
        Dim spaceMaxDistance As Double = space * Attref.Height ' will be checking for gap of 3 x text height

        ' Works as a flood fill: each neighbour found is added to the shared set and searched from
        ' in turn. The Contains check before recursing stops cycles and limits the depth to the
        ' number of outside texts.
        For Each item As KeyValuePair(Of ObjectId, Boolean) In textInside  'gives text outside drawing 
            If Not item.Value Then
                If Attref.ObjectId <> item.Key Then
                    'we can group it if one of the line of boundising box that contains the text encompasses the other text entirely
                    Dim TextAtt As AttributeReference = actrans.GetObject(item.Key, OpenMode.ForRead)
                    ' Accessory attributes are left out here; AddAccessoryInItemIDGroup attaches
                    ' them later.
                    If Not TextAtt.Tag.Contains("AccessoryID") Then
                        ' Both argument orders are tested, so an edge of either box falling inside
                        ' the other's X range counts as overlap.
                        If CanBeGrouped(Attref.GeometricExtents, TextAtt.GeometricExtents) Or CanBeGrouped(TextAtt.GeometricExtents, Attref.GeometricExtents) Then
                            ' A text above is measured from this attribute's top edge, and a text
                            ' below from its bottom edge.
                            If Attref.Position.Y < TextAtt.Position.Y Then
                                ' For example, with a top edge at 10 and a gap of 7.5, a text
                                ' whose bottom is at 17.5 or lower is joined.
                                If Attref.GeometricExtents.MaxPoint.Y + spaceMaxDistance >= TextAtt.GeometricExtents.MinPoint.Y Then
                                    If propertiesGrouped.Contains(item.Key) = False Then
                                        propertiesGrouped.Add(item.Key)
                                        GroupDisplayProperties(actrans, TextAtt, propertiesGrouped)
                                    End If
                                End If
                            Else
                                If Attref.GeometricExtents.MinPoint.Y - spaceMaxDistance <= TextAtt.GeometricExtents.MaxPoint.Y Then
                                    If propertiesGrouped.Contains(item.Key) = False Then
                                        propertiesGrouped.Add(item.Key)
                                        GroupDisplayProperties(actrans, TextAtt, propertiesGrouped)
                                    End If
                                End If

                            End If
                        End If
                    End If
                Else
                    ' Every attribute searched from is itself a False entry of textInside, so
                    ' reaching its own entry adds it to the set; a text with no neighbours still
                    ' yields a one-member group.
                    If Not propertiesGrouped.Contains(Attref.ObjectId) Then
                        propertiesGrouped.Add(Attref.ObjectId)
                    End If
                End If
            End If
        Next

    End Sub

    Public Function GetGroupedDisplayProperties(ByVal actrans As Transaction) As Dictionary(Of ObjectId, HashSet(Of ObjectId))
        Dim accessoryObjectIDColl As New ObjectIdCollection
        ' Accessory ids are gathered into this collection as a side effect of building the groups
        ' for each text.
        Dim dicContainsGroupOfEachDP As Dictionary(Of ObjectId, HashSet(Of ObjectId)) = GetGroupsOfEachDP(actrans, accessoryObjectIDColl)
        ' Groups contained in another group are dropped before accessories are attached, so the
        ' accessories always land in a surviving group.
        Dim finalGp As Dictionary(Of ObjectId, HashSet(Of ObjectId)) = ExtractSuperSet(dicContainsGroupOfEachDP)
        If accessoryObjectIDColl.Count > 0 Then
            AddAccessoryInItemIDGroup(accessoryObjectIDColl, actrans, finalGp)
        End If
        Return finalGp
    End Function


    '    ' Cette methode retourne un dictionnaire contenant chaque objectid d un attributeblocreference
    '    'et le groupe auquel il appartient
    Private Function GetGroupsOfEachDP(ByVal acTrans As Transaction, ByRef accessoryObjectIDColl As ObjectIdCollection) As Dictionary(Of ObjectId, HashSet(Of ObjectId))

        Dim dicContainsGroupOfEachDP As New Dictionary(Of ObjectId, HashSet(Of ObjectId))
        Dim hsIDGroupedOfEach As New HashSet(Of ObjectId)

        For Each item As KeyValuePair(Of ObjectId, Boolean) In textInside  'gives text outside drawing

            If item.Value = False Then
                Dim TextAtt As AttributeReference = acTrans.GetObject(item.Key, OpenMode.ForRead)
                If Not TextAtt.Tag.Contains("AccessoryID") Then
                    GroupDisplayProperties(acTrans, TextAtt, hsIDGroupedOfEach)
                    ' The set is stored by reference, so it has to be replaced on the next line;
                    ' reusing it would make every key share one growing set.
                    dicContainsGroupOfEachDP.Add(item.Key, hsIDGroupedOfEach)
                    hsIDGroupedOfEach = New HashSet(Of ObjectId) ' reinstancier le hashID pour avoir un nouveau pour le prochain accessory()
                Else
                    accessoryObjectIDColl.Add(item.Key)
                End If

            End If
        Next

        Return dicContainsGroupOfEachDP
    End Function

    ' cette fonction va etendre les groupes si union et exclure ceux ci de la cle
    Private Function ExtractSuperSet(dictContainsGroupOfEachDP As Dictionary(Of ObjectId, HashSet(Of ObjectId))) As Dictionary(Of ObjectId, HashSet(Of ObjectId))
        ' A new dictionary whose values are the same HashSet objects, so removing keys from the
        ' copy leaves the input dictionary intact.
        Dim copyDict As Dictionary(Of ObjectId, HashSet(Of ObjectId)) = dictContainsGroupOfEachDP.Select(Function(x) x).ToDictionary(Function(x) x.Key, _
                                                                    Function(x) x.Value)


        For Each paire As KeyValuePair(Of ObjectId, HashSet(Of ObjectId)) In dictContainsGroupOfEachDP

            ' Keys already removed are skipped. Of two identical groups A and B, processing A
            ' removes B, and B never gets the chance to remove A, so one copy survives.
            If copyDict.ContainsKey(paire.Key) Then
                Dim hsID As New HashSet(Of ObjectId)
                hsID = paire.Value
                For Each value As KeyValuePair(Of ObjectId, HashSet(Of ObjectId)) In dictContainsGroupOfEachDP
                    If value.Key <> paire.Key Then
                        Dim hsIDOther As New HashSet(Of ObjectId)
                        hsIDOther = value.Value

                        ' IsSupersetOf is also true for equal sets, and that is what removes
                        ' duplicate groups.
                        Dim bContains As Boolean = hsID.IsSupersetOf(hsIDOther)

                        If bContains Then
                            If copyDict.ContainsKey(value.Key) Then
                                copyDict.Remove(value.Key)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        Return copyDict
    End Function

    Private Sub AddAccessoryInItemIDGroup(ByVal accessoryObjectIDColl As ObjectIdCollection, ByVal actrans As Transaction, _
                                          ByRef finalGp As Dictionary(Of ObjectId, HashSet(Of ObjectId)))

        ' Only the first group found with a tag equal to ItemIDTag receives the accessories.
        For Each item As KeyValuePair(Of ObjectId, HashSet(Of ObjectId)) In finalGp
            For Each id As ObjectId In item.Value
                Dim AttRef As AttributeReference = actrans.GetObject(id, OpenMode.ForRead)
                If AttRef.Tag = CommonFunction.ItemIDTag Then
                    AddingAccessoryID(accessoryObjectIDColl, item.Value)
                    ' Leaving straight after the add matters: the set being enumerated has just
                    ' changed, and moving its enumerator forward would throw.
                    Exit Sub
                End If
            Next
        Next
    End Sub

    Private Sub AddingAccessoryID(ByVal accessoryObjectIDColl As ObjectIdCollection, ByVal value As HashSet(Of ObjectId))
        For Each AccessoryID As Object In accessoryObjectIDColl
            ' HashSet.Add ignores ids that are already present, and because this is the set stored
            ' in finalGp, the change appears in the returned dictionary.
            value.Add(AccessoryID)
        Next
    End Sub

End Class

Public Class MiscMethods
    Public Shared Sub acedPostCommandPrompt()
    End Sub

    ''' <summary>
    ''' Makes sure the named linetype exists in the document's linetype table, loading it from a
    ''' .lin file only when it is missing.
    ''' </summary>
    Public Shared Sub LoadLinetype(ByVal acDoc As Document, ByVal sLineTypName As String, ByVal acTrans As Transaction)
        Try
            Dim acLinTypTbl As LinetypeTable
            acLinTypTbl = acTrans.GetObject(acDoc.Database.LinetypeTableId, OpenMode.ForRead)

            'the LoadLineTypeFile is unfortunately case sensitive, so for continuous , it must be upper case
            If acLinTypTbl.Has(sLineTypName) = False Then
                Try
                    acDoc.Database.LoadLineTypeFile(sLineTypName.ToUpperInvariant, "HyDrawiso.lin") 'This loads the linetype into the database
                Catch
                    ' If the first file cannot supply the linetype, the second file is tried. A
                    ' failure there reaches the outer handler, which swallows AutoCAD runtime
                    ' exceptions, so the caller sees no error.
                    acDoc.Database.LoadLineTypeFile(sLineTypName.ToUpperInvariant, "JalnoVik.lin") 'This loads the linetype into the database
                End Try
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            sLineTypName = "Continuous"
        End Try
    End Sub

    Private oResManager As New RenneRo.ResManager

End Class
End Namespace
