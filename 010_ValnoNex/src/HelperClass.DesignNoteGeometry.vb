Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class HelperClass

    ''' <summary>
    ''' The point a design note is placed at: the position of the symbol's attribute with that tag, or
    ''' for a polyline the centre of its item ID text. It stays at the origin when neither is found.
    ''' </summary>
    Private Shared Sub GetDesignNoteGeometryData(ByRef ptItem As Point3d, ByVal TagName As String, ByVal oEntity As Entity, acTrans As Transaction)
        ptItem = Point3d.Origin
        If TypeOf oEntity Is Polyline Then
            ptItem = GetTextObjectCenterPoint(oEntity, acTrans)
        ElseIf TypeOf oEntity Is BlockReference Then
            For Each attID As ObjectId In CType(oEntity, BlockReference).AttributeCollection
                Dim oAttribute As AttributeReference = acTrans.GetObject(attID, OpenMode.ForRead)
                If oAttribute.Tag.ToUpperInvariant = TagName.ToUpperInvariant Then
                    ptItem = oAttribute.Position
                    Exit For
                End If
            Next
        End If
    End Sub
End Class
