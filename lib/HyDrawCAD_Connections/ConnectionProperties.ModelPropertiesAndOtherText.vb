Imports HyDrawSystem

''' <summary>
''' What the display formats (003) ask of a connection line: its model properties, and a text that
''' shows a display format beside it, listed by the format's internal name in the DisplayText
''' element of the line's XData (as the common commands keep the line's texts).
''' </summary>
Partial Public Class ConnectionProperties

    Public Sub ReadConnectionModelProperties(ByVal acTrans As Transaction, ByVal oEntity As Entity, ByVal oConnection As HyDrawSystem.Connection)
        ReadData(oEntity, oConnection)
    End Sub

    ''' <summary>
    ''' Adds an MText (of the drawing's text size) showing the property's value above the middle of
    ''' the line, above its other texts.
    ''' </summary>
    Public Sub AddOtherDisplayText(ByVal acTrans As Transaction, ByVal oLine As Entity, ByVal oProp As PropertySpec)
        Dim oPolyline As Polyline = oLine
        Dim Height As Double = acDoc.Database.Textsize
        Dim oXml As XElement = If(XmlOf(oLine.GetXDataForApplication(XDataAppName)), New XElement("HyDrawConnection"))
        If oXml.DescendantsAndSelf("DisplayText").FirstOrDefault() Is Nothing Then oXml.Add(New XElement("DisplayText"))
        Dim oDisplayText As XElement = oXml.DescendantsAndSelf("DisplayText").First()
        Dim oText As New MText
        oText.SetDatabaseDefaults(acDoc.Database)
        oText.TextHeight = Height
        oText.Contents = If(oProp.Value, "")
        oText.Location = oPolyline.GetPointAtDist(oPolyline.Length / 2) + New Vector3d(0, (oDisplayText.Attributes.Count + 1) * Height * 1.5, 0)
        oText.Layer = oLine.Layer
        CType(acTrans.GetObject(oLine.OwnerId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(oText)
        acTrans.AddNewlyCreatedDBObject(oText, True)
        AddConXdataToDisplayText(acTrans, oText, oLine)
        oDisplayText.SetAttributeValue(oProp.InternalName, oText.Handle.Value.ToString())
        Dim oBuffer As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, XDataAppName))
        Dim oBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(oXml.ToString(SaveOptions.DisableFormatting))
        For iPos As Integer = 0 To oBytes.Length - 1 Step 127
            oBuffer.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, oBytes.Skip(iPos).Take(127).ToArray()))
        Next
        oLine.UpgradeOpen()
        oLine.XData = oBuffer
    End Sub

End Class
