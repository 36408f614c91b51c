' Given a set of new entity ids, relinks the children in that set to the current handles of their
' parent symbols and connector lines in the same set. A single transaction walks model space. For
' each new block reference or polyline that is a symbol, it reads the SymbolID stored in the
' entity's ComponentHandleStr xdata. It then rescans model space for new balloons, envelope
' display texts and port symbols whose stored parent reference equals that id, and rewrites their
' xdata to name the parent's handle. For connector lines it gathers the new MTexts, brackets the
' relinking between ProcessOtherSideDisplayText calls with True and then False, and links matching
' display texts to the line.
Imports System.Xml.Serialization
Imports System.Drawing.Design
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD2021_Utility.Settings


Partial Public Class CInsertSymbol

    ''' <summary>
    ''' Only entities whose ObjectId is in NewEntitiesIDColl are ever read as parents or children,
    ''' so everything else in model space is left untouched. The entities must already be in model
    ''' space, because they are found by enumerating it.
    ''' </summary>
    Public Sub UpdateExplodedChildEntitiesNewHAndle(ByVal NewEntitiesIDColl As ObjectIdCollection)
        ' One transaction covers every read and write below, and the xdata changes take effect
        ' only at Commit.
        Using ThisTransaction As Transaction = oDocument.Database.TransactionManager.StartTransaction
            Try
                Dim blkTable As BlockTable
                Dim ModelSpaceBlock As BlockTableRecord
                blkTable = ThisTransaction.GetObject(oDocument.Database.BlockTableId, OpenMode.ForRead)
                ' Model space is opened only for reading; it is enumerated and never modified.
                ModelSpaceBlock = ThisTransaction.GetObject(blkTable(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                Dim myEnum As BlockTableRecordEnumerator = ModelSpaceBlock.GetEnumerator
                ' myEnum walks the parents, and myEnum1 is reassigned before each inner scan so
                ' that every scan starts again from the first entity.
                Dim myEnum1 As BlockTableRecordEnumerator = ModelSpaceBlock.GetEnumerator
                ' SymbolProperty supplies the symbol-side xdata readers and writers, and
                ' ConnectionProperties supplies the connector-side ones; both are built for the
                ' current document.
                Dim symbolProp As New SymbolProperty(oDocument)
                Dim lineProp As New HyDrawCAD_Connections.ConnectionProperties(oDocument)

                Do While myEnum.MoveNext
                    Dim ThisEntity As Entity = CType(ThisTransaction.GetObject(myEnum.Current, OpenMode.ForRead), Entity)
                    If TypeOf ThisEntity Is BlockReference Or TypeOf ThisEntity Is Polyline Then
                        If NewEntitiesIDColl.Contains(ThisEntity.ObjectId) Then
                            ' Symbols take this branch, and connectors are tested only when
                            ' IsValidSymbol returns False.
                            If symbolProp.IsValidSymbol(ThisEntity) Then
                                ' The match key is the parent's SymbolID, carried in an XML
                                ' document stored as a binary chunk in the ComponentHandleStr
                                ' xdata; children store the same value to name their parent.
                                Dim resultBuffer As ResultBuffer = ThisEntity.GetXDataForApplication("ComponentHandleStr")
                                Dim strSymbolName As String
                                Dim EnvHandle As Handle
                                Dim EnvHandlestr As String
                                If resultBuffer IsNot Nothing Then
                                    For Each tyVal In resultBuffer
                                        ' A chunk that fails to decode or parse, or that lacks a
                                        ' SymbolID element, is skipped silently and the next item
                                        ' is tried.
                                        Try
                                            If tyVal.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                                                Dim value As String = ByteArrayToStr(tyVal.Value)
                                                Dim xdoc = XDocument.Parse(value)
                                                strSymbolName = xdoc.Descendants("SymbolID")(0).Value
                                                ' Only the first chunk that parses is used.
                                                Exit For
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Next
                                    ' EnvHandle is set only for envelope symbols, and the code
                                    ' that reads it below is guarded by the same IsEnvelope test.
                                    If symbolProp.IsEnvelope(ThisEntity) Then
                                        EnvHandle = ThisEntity.Handle
                                        EnvHandlestr = ThisEntity.Handle.Value
                                    End If

                                    ' This inner scan checks every new entity against the current
                                    ' parent, so each parent costs one full pass over model space.
                                    myEnum1 = ModelSpaceBlock.GetEnumerator
                                    Do While myEnum1.MoveNext
                                        Dim enumEntity As Entity
                                        If NewEntitiesIDColl.Contains(myEnum1.Current) Then
                                            enumEntity = ThisTransaction.GetObject(myEnum1.Current, OpenMode.ForRead)
                                            ' Balloons are recognized by their HyDrawBalloon
                                            ' xdata; entities without it fall through to the
                                            ' envelope-child cases in the Else branch.
                                            Dim resultEnvDisBuffer As ResultBuffer = enumEntity.GetXDataForApplication("HyDrawBalloon")
                                            If resultEnvDisBuffer IsNot Nothing Then
                                                Dim strEntityHandle As String = symbolProp.GetEntityHandleFromBalloon(enumEntity)
                                                ' For example, a balloon whose stored entity handle
                                                ' equals this symbol's SymbolID is repointed to
                                                ' ThisEntity.Handle, while balloons of other symbols
                                                ' fail the test and are left as they are.
                                                If strSymbolName = strEntityHandle Then
                                                    Dim balloonTag As String
                                                    ' Tag and BalloonType are read from the existing
                                                    ' xdata before it is cleared, because
                                                    ' UpdateHandleForBalloon needs them to write the new
                                                    ' record.
                                                    Dim xstr = GetStrFromBuffer(resultEnvDisBuffer)
                                                    Dim xdoc = XDocument.Parse(xstr)
                                                    balloonTag = xdoc.Descendants("Tag")(0).Value
                                                    Dim xballontype As XElement = xdoc.Descendants("BalloonType")(0)
                                                    ' CType converts the stored text to the enum; a
                                                    ' value that cannot be converted throws and aborts
                                                    ' the whole transaction through the outer Catch.
                                                    Dim balloonType As EnumBalloonType = CType(xballontype.Value, EnumBalloonType)
                                                    enumEntity.UpgradeOpen()
                                                    ' Assigning a buffer that holds only the application
                                                    ' name removes all HyDrawBalloon xdata from the
                                                    ' entity, which drops the stale parent handle; the
                                                    ' values still needed were captured above.
                                                    enumEntity.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawBalloon"))
                                                    resultEnvDisBuffer.Dispose()
                                                    ' Writes the balloon record again with the parent's
                                                    ' current handle and the saved type and tag;
                                                    ' UpgradeOpen and DowngradeOpen keep the entity
                                                    ' writable only for this change.
                                                    symbolProp.UpdateHandleForBalloon(enumEntity, ThisEntity.Handle, balloonType, balloonTag)
                                                    enumEntity.DowngradeOpen()
                                                End If
                                            Else
                                                ' Display texts and ports are relinked only when the
                                                ' parent is an envelope, since both rely on
                                                ' EnvHandle.
                                                If symbolProp.IsEnvelope(ThisEntity) Then
                                                    If TypeOf enumEntity Is DBText Then
                                                        'update variable handle
                                                        Dim envDbText As DBText
                                                        envDbText = CType(enumEntity, DBText)
                                                        ' Reopens the envelope from its saved handle, so
                                                        ' envEntity is the same object as ThisEntity.
                                                        Dim EnvEntityID As ObjectId = oDocument.Database.GetObjectId(False, EnvHandle, 0)
                                                        Dim envEntity As Entity = ThisTransaction.GetObject(EnvEntityID, OpenMode.ForRead)
                                                        ' The envelope lists its display texts in
                                                        ' VESTHyDrawEnv xdata as attributes of a DisplayText
                                                        ' element, with one attribute per property name.
                                                        Dim resultEnvBuffer As ResultBuffer = envEntity.GetXDataForApplication("VESTHyDrawEnv")
                                                        Dim dbtextPropertyName As String = String.Empty
                                                        If resultEnvBuffer IsNot Nothing Then
                                                            Dim strEnvDbtextHandleStr = symbolProp.GetEnvHandleOfDisplayText(envDbText)
                                                            ' Only texts that name this envelope are linked.
                                                            If strSymbolName = strEnvDbtextHandleStr Then
                                                                Dim xdoc = XDocument.Parse(GetStrFromBuffer(resultEnvBuffer))
                                                                Dim Xdis As XElement = xdoc.Descendants("DisplayText")(0)
                                                                Dim disName As String
                                                                ' The attribute whose name equals the text's
                                                                ' internal property name receives this text's handle
                                                                ' as the decimal string of Handle.Value, and Exit
                                                                ' For stops at the first match.
                                                                For Each Xattr As XAttribute In Xdis.Attributes
                                                                    disName = Xattr.Name.ToString
                                                                    ' dbtextPropertyName is assigned only here. When the
                                                                    ' envelope has no VESTHyDrawEnv xdata or the text
                                                                    ' names another envelope, it stays String.Empty for
                                                                    ' the AddEnvXdataToDisplayText call below.
                                                                    dbtextPropertyName = symbolProp.ReturnDbTextInternalName(envDbText)
                                                                    If dbtextPropertyName = disName Then
                                                                        symbolProp.AddEnvelopeDisplayTextHandle(envEntity, disName, CStr(envDbText.Handle.Value))
                                                                        Exit For
                                                                    End If
                                                                Next
                                                            End If
                                                        End If
                                                        ' Separately, the text's own HyDrawEnvText xdata
                                                        ' names its envelope; when that name matches, the
                                                        ' xdata is cleared and rewritten so the text points
                                                        ' at the envelope's current handle.
                                                        Dim dbtextExstr As ResultBuffer = enumEntity.GetXDataForApplication("HyDrawEnvText")
                                                        If dbtextExstr IsNot Nothing Then
                                                            Dim dbtextEnvHandleStr = symbolProp.GetEnvHandleOfDisplayText(envDbText)
                                                            If strSymbolName = dbtextEnvHandleStr Then
                                                                enumEntity.UpgradeOpen()
                                                                enumEntity.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawEnvText"))
                                                                dbtextExstr.Dispose()
                                                                ' Passes the envelope handle as the decimal string
                                                                ' of its value, together with the property name
                                                                ' found above.
                                                                symbolProp.AddEnvXdataToDisplayText(oDocument, ThisTransaction, envDbText, EnvHandle.Value.ToString, dbtextPropertyName)
                                                                enumEntity.DowngradeOpen()
                                                            End If
                                                        End If
                                                    ElseIf TypeOf enumEntity Is BlockReference AndAlso symbolProp.IsPortSymbol(enumEntity) Then
                                                        ' A port symbol keeps its envelope link in
                                                        ' EnvelopeData xdata: the envelope handle as an
                                                        ' ASCII string, the rotation as a real and the flip
                                                        ' flag as a distance value.
                                                        Dim resultdbtextExstr As ResultBuffer = enumEntity.GetXDataForApplication("EnvelopeData")
                                                        If resultdbtextExstr IsNot Nothing Then
                                                            Dim envHanstr As String
                                                            Dim rotation As Integer
                                                            Dim isFlip As Boolean
                                                            ' The loop never exits early, so if several items
                                                            ' share a type code, the last one wins.
                                                            For Each tyVal In resultdbtextExstr
                                                                If tyVal.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                                                    envHanstr = tyVal.Value.ToString
                                                                ElseIf tyVal.TypeCode = DxfCode.ExtendedDataReal Then
                                                                    ' CInt rounds to the nearest integer, with halves
                                                                    ' going to the even number: a stored 89.6 becomes 90
                                                                    ' and 2.5 becomes 2.
                                                                    rotation = CInt(tyVal.Value)
                                                                ElseIf tyVal.TypeCode = DxfCode.ExtendedDataDist Then
                                                                    ' CBool gives True for any non-zero value, so 1.0
                                                                    ' becomes True and 0.0 becomes False.
                                                                    isFlip = CBool(tyVal.Value)
                                                                End If
                                                            Next
                                                            If strSymbolName = envHanstr Then
                                                                enumEntity.UpgradeOpen()
                                                                ' Clearing removes the stale handle; the rotation
                                                                ' and flip saved above are written back with the new
                                                                ' parent handle by UpdatePortXDatawithEnvHandle.
                                                                enumEntity.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "EnvelopeData"))
                                                                resultdbtextExstr.Dispose()
                                                                symbolProp.UpdatePortXDatawithEnvHandle(enumEntity, ThisEntity.Handle, rotation, isFlip)
                                                                enumEntity.DowngradeOpen()
                                                            End If
                                                        End If

                                                    End If
                                                End If
                                            End If
                                        End If
                                    Loop
                                End If
                            ElseIf symbolProp.IsHyDrawConnector(ThisEntity) Then
                                ' Connector branch: the line's own SymbolID is read the same way
                                ' as for symbols and is then matched against the line id stored in
                                ' each display text.
                                Dim lineHandleStr As String = String.Empty
                                Dim resultLineBuffer As ResultBuffer = ThisEntity.GetXDataForApplication("ComponentHandleStr")
                                If resultLineBuffer IsNot Nothing Then
                                    ' otherSideDisCol holds only new MTexts and is filled again
                                    ' for each connector line.
                                    Dim otherSideDisCol As New ObjectIdCollection
                                    For Each tyVal In resultLineBuffer
                                        Try
                                            If tyVal.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                                                Dim xdoc = XDocument.Parse(ByteArrayToStr(tyVal.Value))
                                                lineHandleStr = xdoc.Descendants("SymbolID")(0).Value
                                                Exit For
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Next
                                    ' This collects only the new MTexts in model space. Display
                                    ' texts are then filtered by comparing their stored line id.
                                    myEnum1 = ModelSpaceBlock.GetEnumerator
                                    ' Every new MText is collected, whatever line it belongs to;
                                    ' the per-text line id comparison below does the filtering.
                                    Do While myEnum1.MoveNext
                                        Dim enumEntity As Entity = ThisTransaction.GetObject(myEnum1.Current, OpenMode.ForRead)
                                        If TypeOf enumEntity Is MText AndAlso NewEntitiesIDColl.Contains(enumEntity.ObjectId) Then
                                            otherSideDisCol.Add(enumEntity.ObjectId)
                                        End If
                                    Loop
                                    If otherSideDisCol.Count > 0 Then
                                        ' ProcessOtherSideDisplayText is called with True before
                                        ' the relinking loop and with False after it; the loop
                                        ' itself skips texts for which IsOtherSideDispText returns
                                        ' True.
                                        ProcessOtherSideDisplayText(otherSideDisCol, ThisTransaction, True)

                                        For Each dbId As ObjectId In otherSideDisCol
                                            Dim otherMtext As MText = CType(ThisTransaction.GetObject(dbId, OpenMode.ForRead), MText)

                                            If IsOtherSideDispText(otherMtext) = False Then
                                                ' Reopens the connector from its own handle, so
                                                ' dbtextEntity is the same object as ThisEntity.
                                                Dim dbtextEntityID As ObjectId = oDocument.Database.GetObjectId(False, ThisEntity.Handle, 0)
                                                Dim dbtextEntity As Entity = ThisTransaction.GetObject(dbtextEntityID, OpenMode.ForRead)
                                                Dim resultTextExstr As ResultBuffer = dbtextEntity.GetXDataForApplication("VESTHyDraw")
                                                Dim dbtextPropertyName As String = String.Empty
                                                If resultTextExstr IsNot Nothing Then
                                                    Dim strDbtextHandleStr = lineProp.GetLineHandleOfDispText(otherMtext)
                                                    ' For example, a text whose stored line id equals
                                                    ' this line's SymbolID has its handle added to the
                                                    ' line, while texts of other lines fail the
                                                    ' comparison.
                                                    If lineHandleStr = strDbtextHandleStr Then
                                                        ' Records the text's handle on the line as the
                                                        ' decimal string of its value.
                                                        lineProp.AddDisplayTextHandleinConLine(CType(ThisEntity, Polyline), otherMtext.Handle.Value.ToString)
                                                    End If
                                                End If
                                                ' The text's HyDrawConText xdata is cleared and
                                                ' rebuilt from the connector so that it names the
                                                ' line's current handle.
                                                Dim linedbtextExstr As ResultBuffer = otherMtext.GetXDataForApplication("HyDrawConText")
                                                If linedbtextExstr IsNot Nothing Then
                                                    Dim dbtextLineHandleStr = lineProp.GetLineHandleOfDispText(otherMtext)
                                                    If lineHandleStr = dbtextLineHandleStr Then
                                                        otherMtext.UpgradeOpen()
                                                        otherMtext.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawConText"))
                                                        linedbtextExstr.Dispose()
                                                        lineProp.AddConXdataToDisplayText(ThisTransaction, otherMtext, dbtextEntity)
                                                        otherMtext.DowngradeOpen()
                                                    End If
                                                End If
                                            End If
                                        Next
                                        ' Closing call of the bracket, made after every collected
                                        ' text of this line has been processed.
                                        ProcessOtherSideDisplayText(otherSideDisCol, ThisTransaction, False)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop
                ' Commit is reached only if no exception escaped, so the relinking is applied as a
                ' whole.
                ThisTransaction.Commit()
                symbolProp = Nothing
            Catch ex As Exception
                ' Any exception not caught by the inner handlers discards every change made in
                ' this call, including failed casts, XML parses of balloon or envelope data and
                ' enum conversions.
                ThisTransaction.Abort()
            Finally
                ThisTransaction.Dispose()
            End Try
        End Using

    End Sub


End Class
