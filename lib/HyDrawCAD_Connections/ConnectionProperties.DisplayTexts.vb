''' <summary>
''' The display texts of a connection line as the common commands (007) keep them: the XML of the
''' line's "VESTHyDraw" XData has a DisplayText element whose attributes hold the handles (decimal
''' text) of its texts, and each text's "HyDrawConText" XData holds a DisplayText element whose
''' LineHandle attribute names its line, the XML written as UTF-8 in binary chunks (as the
''' envelopes' display texts are kept by SymbolProperty).
''' </summary>
Partial Public Class ConnectionProperties

    Public Function ConvertHandleToObjectID(ByVal Handle As String) As ObjectId
        Return IdOf(Handle)
    End Function

    ''' <summary>
    ''' The line's display texts that are in the drawing.
    ''' </summary>
    Private Function DisplayTextIDs(ByVal oLine As Entity) As List(Of ObjectId)
        Dim ids As New List(Of ObjectId)
        Dim oXml As XElement = XmlOf(oLine.GetXDataForApplication(XDataAppName))
        Dim oDisplayText As XElement = If(oXml Is Nothing, Nothing, oXml.DescendantsAndSelf("DisplayText").FirstOrDefault())
        If oDisplayText Is Nothing Then Return ids
        For Each oHandle As XAttribute In oDisplayText.Attributes
            Dim id As ObjectId = IdOf(oHandle.Value)
            If Not id.IsNull AndAlso Not id.IsErased Then ids.Add(id)
        Next
        Return ids
    End Function

    Friend Shared Function XmlOf(ByVal rb As ResultBuffer) As XElement
        If rb Is Nothing Then Return Nothing
        Dim oBytes As New List(Of Byte)
        For Each tv As TypedValue In rb
            If tv.TypeCode = DxfCode.ExtendedDataBinaryChunk Then oBytes.AddRange(CType(tv.Value, Byte()))
        Next
        Try
            Return XElement.Parse(System.Text.Encoding.UTF8.GetString(oBytes.ToArray()))
        Catch ex As System.Xml.XmlException
            Return Nothing
        End Try
    End Function

    Private Shared Function TextPosition(ByVal oText As Entity) As Point3d
        If TypeOf oText Is MText Then Return CType(oText, MText).Location
        Return CType(oText, DBText).Position
    End Function

    ''' <summary>
    ''' Whether the line's first shown display text lies nearer its start than its end; left as
    ''' passed when it has none.
    ''' </summary>
    Public Sub GetDistanceFromDispProp(ByVal acTrans As Transaction, ByRef NearToStartPt As Boolean, ByVal oLine As Polyline)
        For Each id As ObjectId In DisplayTextIDs(oLine)
            Dim oText As Entity = acTrans.GetObject(id, OpenMode.ForRead)
            If oText.Visible Then
                Dim p As Point3d = TextPosition(oText)
                NearToStartPt = p.DistanceTo(oLine.StartPoint) <= p.DistanceTo(oLine.EndPoint)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Another display text of the same line as this one, or empty.
    ''' </summary>
    Public Function GetOtherSideDisplayTextHandle(ByVal TextID As ObjectId) As String
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oText As Entity = acTrans.GetObject(TextID, OpenMode.ForRead)
            Dim oXml As XElement = XmlOf(oText.GetXDataForApplication("HyDrawConText"))
            Dim oDisplayText As XElement = If(oXml Is Nothing, Nothing, oXml.DescendantsAndSelf("DisplayText").FirstOrDefault())
            If oDisplayText Is Nothing OrElse oDisplayText.Attribute("LineHandle") Is Nothing Then Return String.Empty
            Dim LineID As ObjectId = IdOf(oDisplayText.Attribute("LineHandle").Value)
            If LineID.IsNull OrElse LineID.IsErased Then Return String.Empty
            Dim Other As ObjectId = DisplayTextIDs(acTrans.GetObject(LineID, OpenMode.ForRead)).FirstOrDefault(Function(id) id <> TextID)
            Return If(Other.IsNull, String.Empty, Other.Handle.Value.ToString)
        End Using
    End Function

    ''' <summary>
    ''' The line's display-property list (its "DisplayProperty" Xrecord) as stored.
    ''' </summary>
    Public Function ReadDisplayPropertiesAsResultBuffer(ByVal oEntity As Entity) As ResultBuffer
        If oEntity.ExtensionDictionary.IsNull Then Return Nothing
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oDict As DBDictionary = acTrans.GetObject(oEntity.ExtensionDictionary, OpenMode.ForRead)
            If Not oDict.Contains(DisplayRecordName) Then Return Nothing
            Return CType(acTrans.GetObject(oDict.GetAt(DisplayRecordName), OpenMode.ForRead), Xrecord).Data
        End Using
    End Function

    Public Sub SaveDisplayProperties(ByVal oEntity As Entity, ByVal rb As ResultBuffer)
        If rb Is Nothing Then Exit Sub
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            If oEntity.ExtensionDictionary.IsNull Then oEntity.UpgradeOpen() : oEntity.CreateExtensionDictionary()
            Dim oDict As DBDictionary = acTrans.GetObject(oEntity.ExtensionDictionary, OpenMode.ForWrite)
            If oDict.Contains(DisplayRecordName) Then
                CType(acTrans.GetObject(oDict.GetAt(DisplayRecordName), OpenMode.ForWrite), Xrecord).Data = rb
            Else
                Dim oRecord As New Xrecord With {.Data = rb}
                oDict.SetAt(DisplayRecordName, oRecord)
                acTrans.AddNewlyCreatedDBObject(oRecord, True)
            End If
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Shows or hides the line's display texts (all of them when InternalName is empty).
    ''' </summary>
    Public Sub ShowHideDisplayText(ByVal oLine As Entity, ByVal InternalName As String, ByVal Show As Boolean)
        Dim oXml As XElement = XmlOf(oLine.GetXDataForApplication(XDataAppName))
        Dim oDisplayText As XElement = If(oXml Is Nothing, Nothing, oXml.DescendantsAndSelf("DisplayText").FirstOrDefault())
        If oDisplayText Is Nothing Then Exit Sub
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            For Each oHandle As XAttribute In oDisplayText.Attributes
                Dim id As ObjectId = IdOf(oHandle.Value)
                If (InternalName = "" OrElse oHandle.Name.LocalName = InternalName) AndAlso Not id.IsNull AndAlso Not id.IsErased Then
                    CType(acTrans.GetObject(id, OpenMode.ForWrite), Entity).Visible = Show
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Puts the line's display texts above the middle of its longest segment, one under the other.
    ''' </summary>
    Public Sub UpdateLocationDisplayText(ByVal oLine As Entity, ByVal acTrans As Transaction)
        Dim oPolyline As Polyline = TryCast(oLine, Polyline)
        If oPolyline Is Nothing OrElse oPolyline.NumberOfVertices < 2 Then Exit Sub
        Dim iLongest As Integer = 0
        For i As Integer = 1 To oPolyline.NumberOfVertices - 2
            If oPolyline.GetPoint3dAt(i).DistanceTo(oPolyline.GetPoint3dAt(i + 1)) > oPolyline.GetPoint3dAt(iLongest).DistanceTo(oPolyline.GetPoint3dAt(iLongest + 1)) Then iLongest = i
        Next
        Dim Middle As Point3d = oPolyline.GetPoint3dAt(iLongest) + (oPolyline.GetPoint3dAt(iLongest + 1) - oPolyline.GetPoint3dAt(iLongest)) / 2
        Dim Offset As Double = 0
        For Each id As ObjectId In DisplayTextIDs(oLine)
            Dim oText As Entity = acTrans.GetObject(id, OpenMode.ForWrite)
            Dim Height As Double = If(TypeOf oText Is MText, CType(oText, MText).TextHeight, CType(oText, DBText).Height)
            Offset += Height * 1.5
            oText.TransformBy(Matrix3d.Displacement(TextPosition(oText).GetVectorTo(Middle + New Vector3d(0, Offset, 0))))
        Next
    End Sub

    Public Sub UpdateLocationDisplayText(ByVal oLine As Entity, ByVal acTrans As Transaction, ByVal Transform As Matrix3d, ByVal IsMoved As Boolean, ByVal IsNewLine As Boolean, ByVal OldLine As Entity)
        UpdateLocationDisplayText(oLine, acTrans)
    End Sub

    Public Sub UpdateLocationOfOtherDisplayTextAfterTrim(ByVal oLine As Entity, ByVal acTrans As Transaction)
        UpdateLocationDisplayText(oLine, acTrans)
    End Sub

End Class
