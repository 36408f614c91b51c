''' <summary>
''' What the text height change (006) asks of a connection line: the height of its display text
''' for a property (the DisplayText attribute of that name in the line's XML holds its handle).
''' </summary>
Partial Public Class ConnectionProperties

    Public Sub UpdateDisplayTextHeight(ByVal oLine As Entity, ByVal InternalName As String, ByVal TextHeight As Double)
        Dim oXml As XElement = XmlOf(oLine.GetXDataForApplication(XDataAppName))
        Dim oDisplayText As XElement = If(oXml Is Nothing, Nothing, oXml.DescendantsAndSelf("DisplayText").FirstOrDefault())
        If oDisplayText Is Nothing OrElse oDisplayText.Attribute(InternalName) Is Nothing Then Exit Sub
        Dim id As ObjectId = IdOf(oDisplayText.Attribute(InternalName).Value)
        If id.IsNull OrElse id.IsErased Then Exit Sub
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oText As Entity = acTrans.GetObject(id, OpenMode.ForWrite)
            If TypeOf oText Is MText Then CType(oText, MText).TextHeight = TextHeight Else CType(oText, DBText).Height = TextHeight
            acTrans.Commit()
        End Using
    End Sub

End Class
