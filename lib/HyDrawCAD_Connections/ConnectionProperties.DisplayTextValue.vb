''' <summary>
''' What the connector list (008) asks of a connection line: a display text set to a new value, and
''' shown or hidden by its property.
''' </summary>
Partial Public Class ConnectionProperties

    ''' <summary>
    ''' Shows the value in the line's display text for that property, where it has one.
    ''' </summary>
    Public Sub UpdateDisplayText(ByVal oLine As Polyline, ByVal InternalName As String, ByVal Value As String)
        Dim oXml As XElement = XmlOf(oLine.GetXDataForApplication(XDataAppName))
        Dim oHandle As XAttribute = If(oXml Is Nothing, Nothing, oXml.DescendantsAndSelf("DisplayText").Attributes(InternalName).FirstOrDefault())
        If oHandle Is Nothing OrElse IdOf(oHandle.Value).IsNull OrElse IdOf(oHandle.Value).IsErased Then Exit Sub
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oText As Entity = acTrans.GetObject(IdOf(oHandle.Value), OpenMode.ForWrite)
            If TypeOf oText Is MText Then CType(oText, MText).Contents = Value Else CType(oText, DBText).TextString = Value
            acTrans.Commit()
        End Using
    End Sub

    Public Sub ShowHideDisplayText(ByVal oLine As Entity, ByVal Prop As HyDrawSystem.PropertySpec, ByVal Show As Boolean)
        ShowHideDisplayText(oLine, Prop.InternalName, Show)
    End Sub

End Class
