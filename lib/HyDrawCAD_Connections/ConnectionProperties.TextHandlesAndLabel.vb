''' <summary>
''' The texts that show a connection line's properties, kept as the common commands (007) keep
''' them: the DisplayText element of the XML in the line's "VESTHyDraw" XData lists their handles
''' (decimal text), one attribute a text, the label under "Text"; each text names its line in the
''' LineHandle attribute of the DisplayText element in its "HyDrawConText" XData. Texts of the older
''' format are DBTexts, the others MTexts.
''' </summary>
Partial Public Class ConnectionProperties

    Private Const TextApp As String = "HyDrawConText"
    Private Const LabelName As String = "Text"

    Public Function GetConnectionDisplayTextHandles(ByVal oEntity As Entity) As Collection
        Dim col As New Collection
        For Each a As XAttribute In DisplayTextElement(oEntity).Attributes
            col.Add(a.Value)
        Next
        Return col
    End Function

    ''' <summary>
    ''' The handles of the line's display texts of the older format (DBTexts).
    ''' </summary>
    Public Function GetDisplayTextHandlesOld(ByVal oEntity As Entity) As Collection
        Dim col As New Collection
        For Each id As ObjectId In DisplayTextIDs(oEntity)
            If TypeOf id.GetObject(OpenMode.ForRead) Is DBText Then col.Add(id.Handle.Value.ToString())
        Next
        Return col
    End Function

    ''' <summary>
    ''' The handle of the line's label text, or empty.
    ''' </summary>
    Public Function GetHandleOfDisplayText(ByVal oEntity As Entity) As String
        Dim a As XAttribute = DisplayTextElement(oEntity).Attribute(LabelName)
        Return If(a Is Nothing, String.Empty, a.Value)
    End Function

    Public Function GetLineHandleOfDispText(ByVal oText As Entity) As String
        Dim oXml As XElement = XmlOf(oText.GetXDataForApplication(TextApp))
        Dim oDisplayText As XElement = If(oXml Is Nothing, Nothing, oXml.DescendantsAndSelf("DisplayText").FirstOrDefault())
        If oDisplayText Is Nothing OrElse oDisplayText.Attribute("LineHandle") Is Nothing Then Return String.Empty
        Return oDisplayText.Attribute("LineHandle").Value
    End Function

    Public Function GetLineHandleOfDispText(ByVal TextID As ObjectId, ByVal acTrans As Transaction) As String
        Return GetLineHandleOfDispText(CType(acTrans.GetObject(TextID, OpenMode.ForRead), Entity))
    End Function

    Public Function GetLineHandleOfDispTextOLD(ByVal oText As DBText) As String
        Return GetLineHandleOfDispText(oText)
    End Function

    Public Sub RemoveAllDisplayTextHandlesFromLine(ByVal oEntity As Entity)
        Dim oXml As XElement = LineXml(oEntity)
        oXml.DescendantsAndSelf("DisplayText").Remove()
        oXml.Add(New XElement("DisplayText"))
        SetXData(oEntity, BufferOf(oXml, XDataAppName))
    End Sub

    ''' <summary>
    ''' Shows the value as the line's label text.
    ''' </summary>
    Public Sub ShowLabelValue(ByVal LineID As ObjectId, ByVal Value As String)
        Using tr As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim id As ObjectId = IdOf(GetHandleOfDisplayText(tr.GetObject(LineID, OpenMode.ForRead)))
            If Not id.IsNull AndAlso Not id.IsErased Then CType(tr.GetObject(id, OpenMode.ForWrite), MText).Contents = Value
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Shows the line's item ID again in its label text.
    ''' </summary>
    Public Sub RefreshDisplayText(ByVal LineID As ObjectId)
        If LineID.IsNull Then Exit Sub
        Dim Value As String
        Using tr As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Value = GetPropValue(tr, tr.GetObject(LineID, OpenMode.ForRead), "ItemID", "InternalProperties")
            tr.Commit()
        End Using
        ShowLabelValue(LineID, Value)
    End Sub

    Private Function IdOf(ByVal Handle As String) As ObjectId
        Dim n As Long
        If Not Long.TryParse(Handle, n) Then Return ObjectId.Null
        Return acDoc.Database.GetObjectId(False, New Handle(n), 0)
    End Function

    ''' <summary>
    ''' The XML of the line's XData, a new HyDrawConnection element where it holds none.
    ''' </summary>
    Private Shared Function LineXml(ByVal oLine As Entity) As XElement
        Return If(XmlOf(oLine.GetXDataForApplication(XDataAppName)), New XElement("HyDrawConnection"))
    End Function

    Private Shared Function DisplayTextElement(ByVal oLine As Entity) As XElement
        Return If(LineXml(oLine).DescendantsAndSelf("DisplayText").FirstOrDefault(), New XElement("DisplayText"))
    End Function

    ''' <summary>
    ''' The XML as XData of the application: its name, then UTF-8 in binary chunks of 127 bytes.
    ''' </summary>
    Private Shared Function BufferOf(ByVal oXml As XElement, ByVal AppName As String) As ResultBuffer
        Dim rb As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))
        Dim oBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(oXml.ToString(SaveOptions.DisableFormatting))
        For iPos As Integer = 0 To oBytes.Length - 1 Step 127
            rb.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, oBytes.Skip(iPos).Take(127).ToArray()))
        Next
        Return rb
    End Function

End Class
