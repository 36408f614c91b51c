''' <summary>
''' What the symbol insert (015) asks of connection lines and their display texts when a drawing is
''' copied in: telling the texts apart and pointing the copied lines and texts at each other.
''' </summary>
Partial Public Class ConnectionProperties

    Public Function IsValidConnectionDisplayText(ByVal oEntity As Entity) As Boolean
        Return oEntity.GetXDataForApplication(TextApp) IsNot Nothing
    End Function

    ''' <summary>
    ''' Lists the text (its handle, decimal text) among the line's display texts, in the place of a
    ''' listed text that does not name this line (one of the line it was copied from), else as its
    ''' label.
    ''' </summary>
    Public Sub AddDisplayTextHandleinConLine(ByVal oLine As Polyline, ByVal TextHandle As String)
        Dim oXml As XElement = LineXml(oLine)
        If oXml.DescendantsAndSelf("DisplayText").FirstOrDefault() Is Nothing Then oXml.Add(New XElement("DisplayText"))
        Dim oDisplayText As XElement = oXml.DescendantsAndSelf("DisplayText").First()
        If oDisplayText.Attributes.Any(Function(a) a.Value = TextHandle) Then Exit Sub
        Dim Stale As XAttribute = oDisplayText.Attributes.FirstOrDefault(Function(a) IdOf(a.Value).IsNull OrElse IdOf(a.Value).IsErased OrElse GetLineHandleOfDispText(CType(IdOf(a.Value).GetObject(OpenMode.ForRead), Entity)) <> oLine.Handle.Value.ToString())
        oDisplayText.SetAttributeValue(If(Stale Is Nothing, LabelName, Stale.Name.LocalName), TextHandle)
        SetXData(oLine, BufferOf(oXml, XDataAppName))
    End Sub

    ''' <summary>
    ''' Makes the text name the line as the line it shows.
    ''' </summary>
    Public Sub AddConXdataToDisplayText(ByVal acTrans As Transaction, ByVal oText As MText, ByVal oLine As Entity)
        SetXData(oText, TextXData(oLine.Handle))
    End Sub

    Private Shared Function TextXData(ByVal LineHandle As Handle) As ResultBuffer
        Return BufferOf(New XElement("DisplayText", New XAttribute("LineHandle", LineHandle.Value.ToString())), TextApp)
    End Function

    ''' <summary>
    ''' Copied lines and texts (each mapping from the original to its copy) still name the
    ''' originals: each copied line is given the copies of its texts and each copied text the copy
    ''' of its line.
    ''' </summary>
    Public Sub ChangeDisplayTextHandleOfConnectionLines(ByVal LineMapping As IdMapping, ByVal TextMapping As IdMapping)
        Dim Lines As New Dictionary(Of String, ObjectId)
        Dim Texts As New Dictionary(Of String, ObjectId)
        For Each p As IdPair In LineMapping
            Lines(p.Key.Handle.Value.ToString()) = p.Value
        Next
        For Each p As IdPair In TextMapping
            Texts(p.Key.Handle.Value.ToString()) = p.Value
        Next
        ChangeDisplayTextHandleOfConnectionLines_New(Lines, Texts)
    End Sub

    ''' <summary>
    ''' As ChangeDisplayTextHandleOfConnectionLines, with the copies keyed by the original's handle
    ''' (decimal text).
    ''' </summary>
    Public Sub ChangeDisplayTextHandleOfConnectionLines_New(ByVal NewLines As Dictionary(Of String, ObjectId), ByVal NewTexts As Dictionary(Of String, ObjectId))
        Using tr As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            For Each LineID As ObjectId In NewLines.Values
                Dim oLine As Entity = tr.GetObject(LineID, OpenMode.ForWrite)
                Dim oXml As XElement = LineXml(oLine)
                For Each a As XAttribute In oXml.DescendantsAndSelf("DisplayText").Attributes()
                    If NewTexts.ContainsKey(a.Value) Then a.Value = NewTexts(a.Value).Handle.Value.ToString()
                Next
                SetXData(oLine, BufferOf(oXml, XDataAppName))
            Next
            For Each TextID As ObjectId In NewTexts.Values
                Dim oText As Entity = tr.GetObject(TextID, OpenMode.ForWrite)
                Dim h As String = GetLineHandleOfDispText(oText)
                If NewLines.ContainsKey(h) Then SetXData(oText, TextXData(NewLines(h).Handle))
            Next
            tr.Commit()
        End Using
    End Sub

    Private Sub SetXData(ByVal oEntity As Entity, ByVal rb As ResultBuffer)
        Dim AppName As String = CStr(rb.AsArray()(0).Value)
        Dim rat As RegAppTable = oEntity.Database.RegAppTableId.GetObject(OpenMode.ForRead)
        If Not rat.Has(AppName) Then
            rat.UpgradeOpen()
            Dim rec As New RegAppTableRecord
            rec.Name = AppName
            rat.Add(rec)
            oEntity.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(rec, True)
        End If
        oEntity.UpgradeOpen()
        oEntity.XData = rb
    End Sub

End Class
