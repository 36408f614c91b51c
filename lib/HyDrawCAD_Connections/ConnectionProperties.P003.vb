Imports HyDrawSystem

''' <summary>
''' What the display formats (003) ask of a connection line: its model properties, and a text that
''' shows a display format beside it.
''' </summary>
Partial Public Class ConnectionProperties

    Public Sub ReadConnectionModelProperties(ByVal acTrans As Transaction, ByVal oEntity As Entity, ByVal oConnection As HyDrawSystem.Connection)
        ReadData(oEntity, oConnection)
    End Sub

    ''' <summary>
    ''' Adds an MText (of the drawing's text size) showing the property's value above the middle of
    ''' the line, above its other texts, and lists it as one of the line's display texts.
    ''' </summary>
    Public Sub AddOtherDisplayText(ByVal acTrans As Transaction, ByVal oLine As Entity, ByVal oProp As PropertySpec)
        Dim oPolyline As Polyline = oLine
        Dim Height As Double = acDoc.Database.Textsize
        Dim Middle As Point3d = oPolyline.GetPointAtDist(oPolyline.Length / 2)
        Dim oText As New MText
        oText.SetDatabaseDefaults(acDoc.Database)
        oText.TextHeight = Height
        oText.Contents = If(oProp.Value, "")
        oText.Location = Middle + New Vector3d(0, (GetConnectionDisplayTextHandles(oLine).Count + 1) * Height * 1.5, 0)
        oText.Layer = oLine.Layer
        CType(acTrans.GetObject(oLine.OwnerId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(oText)
        acTrans.AddNewlyCreatedDBObject(oText, True)
        AddConXdataToDisplayText(acTrans, oText, oLine)
        AddDisplayTextHandleinConLine(oPolyline, oText.Handle.Value.ToString())
    End Sub

End Class
