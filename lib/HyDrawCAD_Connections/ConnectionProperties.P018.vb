''' <summary>
''' The texts that show a connection line's label. A line lists the handles (decimal text) of its
''' texts as 1000 strings of its "HyDrawConTextHandles" XData; each text, an MText, names its line's
''' handle as the 1000 string of its "HyDrawConText" XData. Texts of the older format are DBTexts,
''' listed under "HyDrawConTextHandlesOld" and naming their line under "HyDrawConTextOld".
''' </summary>
Partial Public Class ConnectionProperties

    Private Const TextHandlesApp As String = "HyDrawConTextHandles"
    Private Const TextApp As String = "HyDrawConText"

    Public Function GetConnectionDisplayTextHandles(ByVal oEntity As Entity) As Collection
        Return StringsOf(oEntity, TextHandlesApp)
    End Function

    Public Function GetDisplayTextHandlesOld(ByVal oEntity As Entity) As Collection
        Return StringsOf(oEntity, TextHandlesApp & "Old")
    End Function

    ''' <summary>
    ''' The label text of the line (its first display text), or empty.
    ''' </summary>
    Public Function GetHandleOfDisplayText(ByVal oEntity As Entity) As String
        Dim col As Collection = GetConnectionDisplayTextHandles(oEntity)
        Return If(col.Count > 0, CStr(col(1)), String.Empty)
    End Function

    Public Function GetLineHandleOfDispText(ByVal oText As Entity) As String
        Dim col As Collection = StringsOf(oText, TextApp)
        Return If(col.Count > 0, CStr(col(1)), String.Empty)
    End Function

    Public Function GetLineHandleOfDispText(ByVal TextID As ObjectId, ByVal acTrans As Transaction) As String
        Return GetLineHandleOfDispText(CType(acTrans.GetObject(TextID, OpenMode.ForRead), Entity))
    End Function

    Public Function GetLineHandleOfDispTextOLD(ByVal oText As DBText) As String
        Dim col As Collection = StringsOf(oText, TextApp & "Old")
        Return If(col.Count > 0, CStr(col(1)), String.Empty)
    End Function

    Public Sub RemoveAllDisplayTextHandlesFromLine(ByVal oEntity As Entity)
        oEntity.UpgradeOpen()
        oEntity.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, TextHandlesApp))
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

    Private Shared Function StringsOf(ByVal oEntity As Entity, ByVal AppName As String) As Collection
        Dim col As New Collection
        Dim rb As ResultBuffer = oEntity.GetXDataForApplication(AppName)
        If rb IsNot Nothing Then
            For Each tv As TypedValue In rb
                If tv.TypeCode = DxfCode.ExtendedDataAsciiString Then col.Add(CStr(tv.Value))
            Next
        End If
        Return col
    End Function

End Class
