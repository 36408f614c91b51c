''' <summary>
''' What the symbol insert (015) asks of connection lines and their label texts when a drawing is
''' copied in: telling the texts apart and pointing the copied lines and texts at each other.
''' </summary>
Partial Public Class ConnectionProperties

    Public Function IsValidConnectionDisplayText(ByVal oEntity As Entity) As Boolean
        Return oEntity.GetXDataForApplication(TextApp) IsNot Nothing
    End Function

    ''' <summary>
    ''' Adds the text's handle (decimal text) to the texts the line lists.
    ''' </summary>
    Public Sub AddDisplayTextHandleinConLine(ByVal oLine As Polyline, ByVal TextHandle As String)
        Dim rb As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, TextHandlesApp))
        For Each h As String In GetConnectionDisplayTextHandles(oLine)
            If h <> TextHandle Then rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, h))
        Next
        rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, TextHandle))
        SetXData(oLine, rb)
    End Sub

    ''' <summary>
    ''' Makes the text name the line as the line it labels.
    ''' </summary>
    Public Sub AddConXdataToDisplayText(ByVal acTrans As Transaction, ByVal oText As MText, ByVal oLine As Entity)
        SetXData(oText, New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, TextApp),
                                         New TypedValue(DxfCode.ExtendedDataAsciiString, oLine.Handle.Value.ToString())))
    End Sub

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
                Dim rb As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, TextHandlesApp))
                For Each h As String In GetConnectionDisplayTextHandles(oLine)
                    rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, If(NewTexts.ContainsKey(h), NewTexts(h).Handle.Value.ToString(), h)))
                Next
                SetXData(oLine, rb)
            Next
            For Each TextID As ObjectId In NewTexts.Values
                Dim oText As Entity = tr.GetObject(TextID, OpenMode.ForWrite)
                Dim h As String = GetLineHandleOfDispText(oText)
                If NewLines.ContainsKey(h) Then
                    SetXData(oText, New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, TextApp),
                                                     New TypedValue(DxfCode.ExtendedDataAsciiString, NewLines(h).Handle.Value.ToString())))
                End If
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
