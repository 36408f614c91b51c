' Reconciles a connection line's display-property list with a library table and rewrites the texts
' that show those properties. RefreshDisplayProperty reads the "DisplayProperty" Xrecord as XML,
' or starts an empty DisplayProperties root, lets DisplayPropertyXml change it, and stores it
' back. UpdateAllDisplayPropertyValue pairs the line's texts with the list's DisplayProperty
' elements by index. GetDisplayPropLinkedProps passes the parsed list, or Nothing, to
' DisplayPropertyXml.
Imports HyDrawSystem

''' <summary>
''' What the property update (024) asks of a connection line: its display-property list brought in
''' line with the library's and the texts of its display properties written again. The line's
''' display texts stand in the order of its display-property list.
''' </summary>
Partial Public Class ConnectionProperties

    Public Sub RefreshDisplayProperty(ByVal LineID As ObjectId, ByVal LibraryDisplayProperties As DataTable, ByVal AddNew As Boolean, ByVal UpdateDefinition As Boolean, ByVal DeleteUnused As Boolean)
        Dim oLine As Entity = LineID.GetObject(OpenMode.ForRead)
        Dim xmlDoc As System.Xml.XmlDocument = ReadRecordXml(oLine, DisplayRecordName)
        Dim Root As XElement = If(xmlDoc Is Nothing, New XElement("DisplayProperties"), XElement.Parse(xmlDoc.OuterXml))
        DisplayPropertyXml.RefreshFromLibrary(Root, LibraryDisplayProperties, AddNew, UpdateDefinition, DeleteUnused)
        ' ReadRecordXml reads back only the binary chunks, so this leading name value is skipped
        ' on reading.
        Dim rb As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, DisplayRecordName))
        Dim oBytes() As Byte = New System.Text.UTF8Encoding().GetBytes(Root.ToString(SaveOptions.DisableFormatting))
        ' A 300-byte XML is stored as chunks of 127, 127 and 46 bytes.
        For iPos As Integer = 0 To oBytes.Length - 1 Step 127
            rb.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, oBytes.Skip(iPos).Take(127).ToArray()))
        Next
        SaveDisplayProperties(oLine, rb)
    End Sub

    Public Sub UpdateAllDisplayPropertyValue(ByVal oConnection As HyDrawSystem.Connection, ByVal LineID As ObjectId)
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oLine As Entity = acTrans.GetObject(LineID, OpenMode.ForRead)
            Dim xmlDoc As System.Xml.XmlDocument = ReadRecordXml(oLine, DisplayRecordName)
            If xmlDoc Is Nothing Then Exit Sub
            ' Handles that fail to parse or name erased objects are dropped before pairing, so any
            ' later text moves up one index.
            Dim Texts As List(Of ObjectId) = GetConnectionDisplayTextHandles(oLine).Cast(Of String).Select(Function(h) ConvertHandleToObjectID(h)).Where(Function(id) Not id.IsNull AndAlso Not id.IsErased).ToList()
            Dim Props As List(Of XElement) = XElement.Parse(xmlDoc.OuterXml).Elements("DisplayProperty").ToList()
            ' Only the shorter list's count is paired: with 3 texts and 2 properties, only indices
            ' 0 and 1 are written.
            For i As Integer = 0 To Math.Min(Texts.Count, Props.Count) - 1
                Dim oText As Entity = acTrans.GetObject(Texts(i), OpenMode.ForWrite)
                Dim Text As String = DisplayPropertyXml.DisplayText(Props(i), oConnection)
                ' Texts that are neither MText nor DBText keep their contents.
                If TypeOf oText Is MText Then CType(oText, MText).Contents = Text Else If TypeOf oText Is DBText Then CType(oText, DBText).TextString = Text
            Next
            acTrans.Commit()
        End Using
    End Sub

    Public Function GetDisplayPropLinkedProps(ByVal oLine As Entity) As Collection
        Dim xmlDoc As System.Xml.XmlDocument = ReadRecordXml(oLine, DisplayRecordName)
        Return DisplayPropertyXml.LinkedProperties(If(xmlDoc Is Nothing, Nothing, XElement.Parse(xmlDoc.OuterXml)))
    End Function

End Class
