' Helpers for connector and symbol work in an AutoCAD drawing. They find a nested port block
' marked as external, copy a connector's stored data onto a replacement entity, and pack strings
' into and out of XData binary chunks. They also find the polyline segment under a point, collect
' where a line crosses a block's bounding box, keep a symbol scale per nesting level in document
' UserData, and prompt for hose or connector selections. UpdateConnectionData uses
' GetStrFromBuffer and GetBufferFromString as a round trip: chunked UTF-8 XData is read, parsed as
' XML, partly blanked and written back in chunks. The scale setter and getter both key off the
' NestedBlockList entry count, and they read it differently: a value set at count 0 is only
' returned once the count is 1.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Text
Imports System.Math
Imports RenneRo
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_ObjectsManager
Imports ValnoNex

Partial Public Class CCommand

    ''' <summary>
    ''' Walks the entities of the given reference's block definition and returns the first nested
    ''' reference whose upper-cased block name equals SymbolPortBlockName and which has a PORT_TYPE
    ''' attribute of EXT, compared case-insensitively. If nothing matches or an exception is
    ''' swallowed, no Return runs and the caller gets the default ObjectId, which is ObjectId.Null.
    ''' </summary>
    Private Function GetExtPortID(ByVal acTrans As Transaction, ByVal oPortRef As BlockReference) As ObjectId
        Try
            Dim blockRecord As BlockTableRecord = acTrans.GetObject(oPortRef.BlockTableRecord, OpenMode.ForRead)
            Dim blockIterator As BlockTableRecordEnumerator = blockRecord.GetEnumerator
            Dim blkName As String = ""
            While blockIterator.MoveNext
                Dim dbObj As DBObject = acTrans.GetObject(blockIterator.Current, OpenMode.ForRead)
                If TypeOf dbObj Is BlockReference Then
                    Dim oSymbolRef As BlockReference = dbObj
                    ' A dynamic block reference with changed properties points at an anonymous
                    ' block record, so its name is taken from the dynamic block definition to get
                    ' the real symbol name.
                    If oSymbolRef.IsDynamicBlock Then
                        Dim dynamicBlockTableRecord As BlockTableRecord = acTrans.GetObject(oSymbolRef.DynamicBlockTableRecord, OpenMode.ForRead)

                        blkName = dynamicBlockTableRecord.Name
                    Else
                        blkName = oSymbolRef.Name
                    End If

                    If blkName.ToUpperInvariant = SymbolPortBlockName Then
                        Dim symbolKeys As New Collection
                        Dim acAttColl As AttributeCollection = oSymbolRef.AttributeCollection
                        For Each attID As ObjectId In acAttColl
                            Dim OSymbolAtt As AttributeReference = acTrans.GetObject(attID, OpenMode.ForRead)
                            ' Both sides of the non-short-circuit And are evaluated for every
                            ' attribute, and the first attribute that matches ends the whole
                            ' search.
                            If OSymbolAtt.Tag.ToUpperInvariant = "PORT_TYPE" And OSymbolAtt.TextString.ToUpperInvariant = "EXT" Then
                                Return oSymbolRef.ObjectId
                            End If
                        Next
                    End If
                End If
            End While
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Copies the "EvvoLia" and "DisplayProperty" Xrecords and the "EvvoLia" extended data from
    ''' the old connector to the new one. The new connector must already be open for write, because
    ''' its XData is set before any upgrade. If the old connector has no extension dictionary,
    ''' nothing is copied.
    ''' </summary>
    Private Shared Sub UpdateConnectionData(ByVal acTrans As Transaction, ByRef oNewConnLine As Entity, ByRef oConnLine As Entity)
        Dim acRecBuffer As ResultBuffer
        Dim strDictionary As String = "EvvoLia"
        Dim acDicWriteTest As DBDictionary
        Dim acRecBuffer1 As ResultBuffer
        Dim acStringMapDicRead As DBDictionary
        Dim acStringMapDicWrite As DBDictionary
        Dim strSelector As String = "DisplayProperty"
        ' The display element searched for in the XML is named by the shared strDisplayText value.
        Dim strRootName As String = strDisplayText

        'extension chk starts here
        Dim oExtID As ObjectId = oConnLine.ExtensionDictionary
        If oExtID.IsNull Then
            acRecBuffer = Nothing
            acRecBuffer1 = Nothing

        Else
            'Connector's Extension Dictionary
            acStringMapDicRead = acTrans.GetObject(oConnLine.ExtensionDictionary, OpenMode.ForRead)

            ' Every read shares this one Try. A missing EvvoLia or DisplayProperty Xrecord, or XML
            ' that fails to parse, resets both buffers to Nothing. If the connector has no EvvoLia
            ' XData, GetStrFromBuffer returns an empty string, so the parse throws and the new
            ' entity gets no XData either.
            Try
                'Connector's Extension Data
                Dim DictID As ObjectId = acStringMapDicRead.GetAt(strDictionary)
                Dim acXrec As Xrecord = CType(acTrans.GetObject(DictID, OpenMode.ForRead), Xrecord)
                acRecBuffer = acXrec.Data

                Dim oBuffer As ResultBuffer = oConnLine.GetXDataForApplication(strDictionary)
                Dim strXMLData As String = GetStrFromBuffer(oBuffer)

                Dim xmlDoc As XDocument = XDocument.Parse(strXMLData)

                ' Only the first matching element is changed: each of its attribute values is set
                ' to an empty string and the structure is kept. For example, a="x" b="y" becomes
                ' a="" b="". Other elements are copied as they are.
                Dim xDisplayElement As XElement = xmlDoc.Descendants(strRootName).ElementAtOrDefault(0)
                If xDisplayElement IsNot Nothing Then
                    For Each xAttr As XAttribute In xDisplayElement.Attributes
                        xAttr.Value = String.Empty
                    Next
                    strXMLData = xmlDoc.ToString
                End If

                oBuffer = GetBufferFromString(strXMLData, strDictionary)
                ' XData is written here, before the DisplayProperty read below, so a failure at
                ' that later read still leaves the XData copied while both Xrecord buffers become
                ' Nothing.
                oNewConnLine.XData = oBuffer

                Dim acLayDictID As ObjectId = acStringMapDicRead.GetAt(strSelector)
                Dim acLayXrec As Xrecord = CType(acTrans.GetObject(acLayDictID, OpenMode.ForRead), Xrecord)
                acRecBuffer1 = acLayXrec.Data
            Catch ex As System.Exception
                acRecBuffer = Nothing
                acRecBuffer1 = Nothing
            End Try


            ' CreateExtensionDictionary needs the entity open for write. Afterwards the entity is
            ' downgraded, because the Xrecords below only need the dictionary itself open for
            ' write.
            If oNewConnLine.ExtensionDictionary.IsNull Then
                oNewConnLine.CreateExtensionDictionary()
                oNewConnLine.DowngradeOpen()
            End If

            acDicWriteTest = acTrans.GetObject(oNewConnLine.ExtensionDictionary, OpenMode.ForWrite)

            ' Both Xrecords are written even after a read failure, in which case they carry
            ' Nothing as data. SetAt puts each Xrecord under the same key as on the old connector,
            ' replacing any entry of that name, and errors here are swallowed.
            Try

                Dim acXrecTest As New Xrecord()
                acXrecTest.Data = acRecBuffer
                acDicWriteTest.SetAt(strDictionary, acXrecTest)
                acTrans.AddNewlyCreatedDBObject(acXrecTest, True)

                Dim acLayXrec1 As New Xrecord()
                acLayXrec1.Data = acRecBuffer1
                acDicWriteTest.SetAt(strSelector, acLayXrec1)
                acTrans.AddNewlyCreatedDBObject(acLayXrec1, True)
            Catch ex As System.Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds XData for AppName: one registered-application entry followed by the UTF-8 bytes of
    ''' Str, split into binary chunks of at most 127 bytes.
    ''' </summary>
    Private Shared Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As ResultBuffer
        '' Create a result buffer.
        Dim oResBuffer As New ResultBuffer
        '' The AppName is registered to remove possibility of having clashing
        '' AutoCAD variables.
        oResBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))
        '' Convert string to a byte array.
        Dim cs As New UTF8Encoding()
        Dim dataChunk(126) As Byte
        Dim ctr As Integer = 0
        '' Start copying string into result buffer, 127 bytes at a time.
        Dim RawData() As Byte = cs.GetBytes(Str)
        ' The Double bound is rounded to an Integer and always gives at least as many passes as
        ' chunks, and any extra pass does nothing. For 300 bytes, 299/127 is about 2.35, which
        ' rounds to 2: three passes give 127, 127 and 46 bytes. For 254 bytes the bound is 2 and
        ' the third pass finds ctr = 254 and skips. An empty string yields only the app-name
        ' entry.
        For j As Integer = 0 To (RawData.Length - 1) / 127
            ' The test is strict, so a last chunk of exactly 127 bytes goes through the partial
            ' branch below, with the same result.
            If ctr < (RawData.Length - 127) Then
                Array.Copy(RawData, ctr, dataChunk, 0, 127)
                oResBuffer.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, dataChunk))
                ctr += 127
            ElseIf ctr < RawData.Length Then
                '' Take care of the final partial chunk.
                Dim length As Integer = RawData.Length - ctr
                ' The final chunk gets a new array sized to the remaining bytes, so no zero
                ' padding is stored after the string.
                ReDim dataChunk(length - 1)
                Array.Copy(RawData, ctr, dataChunk, 0, length)
                oResBuffer.Add(New TypedValue(CInt(DxfCode.ExtendedDataBinaryChunk), dataChunk))
                ctr += 127
            End If
        Next
        Return oResBuffer
    End Function
    ''' <summary>
    ''' Rebuilds the byte stream by appending every binary-chunk value in order and ignoring all
    ''' other entries, such as the app name. The bytes are then turned into text by ByteArrayToStr.
    ''' The result is an empty string when the buffer is Nothing or holds no chunks.
    ''' </summary>
    Private Shared Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String
        If myResBuffer Is Nothing Then
            Return String.Empty
        End If

        ' Combine chunks.
        Dim data() As Byte
        Dim lastIndex, offset, index As Integer
        index = 1
        Dim retStr As String = String.Empty
        For Each tv As TypedValue In myResBuffer
            Try
                If tv.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    Dim chunk() As Byte = CType(tv.Value, Byte())
                    ' The array stays Nothing until the first chunk arrives, so index marks that
                    ' first pass and the offset starts at 0. After that the offset is the current
                    ' length: chunks of 127 and 46 bytes grow the array to 127 and then to 173,
                    ' with the second chunk copied at offset 127.
                    If index = 1 Then
                        offset = 0
                        index = 2
                    Else
                        offset = data.Length
                        index = index + 1
                    End If
                    lastIndex = offset + chunk.Length - 1
                    ReDim Preserve data(lastIndex)
                    chunk.CopyTo(data, offset)
                End If
            Catch ex As Exception

            End Try
        Next
        If Not IsNothing(data) Then
            retStr = ByteArrayToStr(data)
        End If

        Return retStr
    End Function
    ''' <summary>
    ''' Plain Euclidean distance: (0,0) and (3,4) give 5.
    ''' </summary>
    Private Shared Function DistanceFromPoint(ByVal Pt1 As Point2d, ByVal Pt2 As Point2d) As Double
        Return Abs(Sqrt(((Pt1.X - Pt2.X) * (Pt1.X - Pt2.X)) + ((Pt1.Y - Pt2.Y) * (Pt1.Y - Pt2.Y))))
    End Function
    ''' <summary>
    ''' Returns the index of the first horizontal or vertical segment whose interior holds Pt,
    ''' within 0.1 across the segment. Segment endpoints do not count, because the checks along the
    ''' segment are strict. A two-vertex polyline always returns 0.
    ''' </summary>
    Private Shared Function GetConnectionVertextoRemove(ByVal oConn As Polyline, ByVal Pt As Point2d) As Integer
        If oConn.NumberOfVertices = 2 Then
            Return 0
        End If
        ' If no segment matches, the last pass asks for a vertex one past the end, and the
        ' exception returns 0, the same as a match on segment 0.
        Try
            For iCount As Integer = 0 To oConn.NumberOfVertices - 1
                ' This temporary Line is never added to the database; it only carries the two
                ' segment endpoints.
                Dim oLine As Line = New Line(oConn.GetPoint3dAt(iCount), oConn.GetPoint3dAt(iCount + 1))
                ' A segment counts as horizontal when its ends differ in Y by less than 0.1.
                ' Example: for (0,5)-(10,5), Pt (4,5.05) returns this index, while Pt (10,5) does
                ' not, because it lies on an endpoint.
                If Abs(oLine.StartPoint.Y - oLine.EndPoint.Y) < 0.1 Then
                    If oLine.StartPoint.X < oLine.EndPoint.X Then
                        If oLine.StartPoint.X < Pt.X And oLine.EndPoint.X > Pt.X And Abs(oLine.StartPoint.Y - Pt.Y) < 0.1 Then
                            Return iCount
                        End If
                    Else
                        If oLine.StartPoint.X > Pt.X And oLine.EndPoint.X < Pt.X And Abs(oLine.StartPoint.Y - Pt.Y) < 0.1 Then
                            Return iCount
                        End If
                    End If
                ElseIf Abs(oLine.StartPoint.X - oLine.EndPoint.X) < 0.1 Then
                    If oLine.StartPoint.Y < oLine.EndPoint.Y Then
                        If oLine.StartPoint.Y < Pt.Y And oLine.EndPoint.Y > Pt.Y And Abs(oLine.StartPoint.X - Pt.X) < 0.1 Then
                            Return iCount
                        End If
                    Else
                        If oLine.StartPoint.Y > Pt.Y And oLine.EndPoint.Y < Pt.Y And Abs(oLine.StartPoint.X - Pt.X) < 0.1 Then
                            Return iCount
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Appends to AvailablePorts every point where acLine crosses the block's best-fit bounding
    ''' rectangle, without clearing the collection first, so results build up across calls. The
    ''' transaction opens nothing and is only committed or aborted.
    ''' </summary>
    Private Sub GetPortConnectionIntersectionPt(ByVal acLine As Polyline, ByRef AvailablePorts As Point3dCollection, ByVal oBlockRef As BlockReference)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim pc As New Point3dCollection()
        Using acTrans
            Try
                pc = New Point3dCollection()
                Dim ptMax, ptMin As Point3d
                ptMax = oBlockRef.GeometryExtentsBestFit.MaxPoint
                ptMin = oBlockRef.GeometryExtentsBestFit.MinPoint
                ' A closed five-vertex rectangle is built from the extents in memory and is never
                ' added to the drawing.
                Dim acPoly As New Polyline
                acPoly.AddVertexAt(0, New Point2d(ptMin.X, ptMin.Y), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(ptMax.X, ptMin.Y), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(ptMax.X, ptMax.Y), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(ptMin.X, ptMax.Y), 0, 0, 0)
                acPoly.AddVertexAt(4, New Point2d(ptMin.X, ptMin.Y), 0, 0, 0)

                ' OnBothOperands keeps only points that lie on both the connection polyline and
                ' the rectangle edges, not on their extensions.
                acLine.IntersectWith(acPoly, Intersect.OnBothOperands, pc, Nothing, Nothing)

                If pc.Count > 0 Then
                    For Each Pt As Point3d In pc
                        AvailablePorts.Add(Pt)
                    Next
                End If
                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Stores the scale under the parent key when there are no NestedBlockList entries, and under
    ''' the child key otherwise. UserData is a Hashtable whose Add throws on a duplicate key, so any
    ''' old value is removed first.
    ''' </summary>
    Public Shared Sub SetSymbolRefScaleForEdit(ByVal oDocument As Document, ByVal SymbolRefScale As Double)
        Dim NestedBlockCount As Integer = GetNestedBlockListCount(oDocument)
        If NestedBlockCount = 0 Then
            If oDocument.UserData.ContainsKey("EditedSymbolRefScaleParent") Then
                oDocument.UserData.Remove("EditedSymbolRefScaleParent")
            End If
            oDocument.UserData.Add("EditedSymbolRefScaleParent", SymbolRefScale)
        Else
            If oDocument.UserData.ContainsKey("EditedSymbolRefScaleChild") Then
                oDocument.UserData.Remove("EditedSymbolRefScaleChild")
            End If
            oDocument.UserData.Add("EditedSymbolRefScaleChild", SymbolRefScale)
        End If
    End Sub
    ''' <summary>
    ''' Reads the parent scale at nesting count 1 and the child scale at count 2. At any other
    ''' count, or when the key is missing, it returns 1.0. RemoveEntry makes the read consume the
    ''' stored value.
    ''' </summary>
    Public Shared Function GetSybmolRefScaleForEdit(ByVal oDocument As Document, ByVal RemoveEntry As Boolean) As Double
        Dim NestedBlockCount As Integer = GetNestedBlockListCount(oDocument)
        Dim SymbolRefScale As Double = 1.0
        If NestedBlockCount = 1 Then
            If oDocument.UserData.ContainsKey("EditedSymbolRefScaleParent") Then
                SymbolRefScale = oDocument.UserData.Item("EditedSymbolRefScaleParent")
                If RemoveEntry Then
                    oDocument.UserData.Remove("EditedSymbolRefScaleParent")
                End If
            End If
        ElseIf NestedBlockCount = 2 Then
            If oDocument.UserData.ContainsKey("EditedSymbolRefScaleChild") Then
                SymbolRefScale = oDocument.UserData.Item("EditedSymbolRefScaleChild")
                If RemoveEntry Then
                    oDocument.UserData.Remove("EditedSymbolRefScaleChild")
                End If
            End If
        End If
        GetSybmolRefScaleForEdit = SymbolRefScale
    End Function
    ''' <summary>
    ''' Counts the TypedValue entries in the NestedBlockList buffer from ReadDocumentXData and
    ''' returns 0 when there is no buffer; the document argument is not used for the lookup.
    ''' </summary>
    Private Shared Function GetNestedBlockListCount(ByVal oActiveDocument As Document) As Integer
        Dim DocExtDic As ResultBuffer = ReadDocumentXData("NestedBlockList")
        If DocExtDic IsNot Nothing Then
            Return (DocExtDic.AsArray.Count)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Uses the result of getActiveSelectionHoses when that returns True. Otherwise it prompts the
    ''' user with the localized SelectHoseSymbols text.
    ''' </summary>
    Public Shared Function SelectHoses(ByVal acDoc As Document, ByRef ObjIdCollection As ObjectIdCollection) As Boolean
        Dim resman As New ResManager
        Dim Prompt As String = resman.GetString("SelectHoseSymbols")
        resman = Nothing
        If getActiveSelectionHoses(acDoc, ObjIdCollection) = False Then
            Return SelectHoses(acDoc, ObjIdCollection, Prompt)
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' The collection is replaced at entry, so it comes back empty on cancel or failure. The result
    ''' is True only when at least one picked block reference passes IsHose; any other picked entity
    ''' is dropped without a message.
    ''' </summary>
    Public Shared Function SelectHoses(ByVal acDoc As Document, ByRef ObjIdCollection As ObjectIdCollection, ByVal Prompt As String) As Boolean
        ObjIdCollection = New ObjectIdCollection()
        Dim resman As New ResManager
        Dim filTypes(1) As TypedValue
        filTypes.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "EvvoLia"), 0)


        Dim prSelOpts As New PromptSelectionOptions()
        prSelOpts.MessageForAdding = Prompt
        prSelOpts.AllowDuplicates = False
        ' perform the selection
        Dim prSelRes As PromptSelectionResult = acDoc.Editor.GetSelection(prSelOpts)
        If prSelRes.Status = PromptStatus.OK Then
            Dim selection As ObjectId() = prSelRes.Value.GetObjectIds()
            Dim oSymbolProps As SymbolProperty = New SymbolProperty(acDoc)
            Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                For Each acObjID As ObjectId In selection
                    Dim acEnt As Entity = acTrans.GetObject(acObjID, OpenMode.ForRead)
                    If TypeOf acEnt Is BlockReference Then
                        If oSymbolProps.IsHose(acEnt) Then
                            ObjIdCollection.Add(acObjID)
                        End If
                    End If
                Next
                oSymbolProps = Nothing
                acTrans.Commit()

                ' An empty result after filtering is reported with the localized InvalidSelection
                ' message, and the method returns False.
                If ObjIdCollection.Count > 0 Then
                    Return True
                Else
                    acDoc.Editor.WriteMessage(resman.GetString("InvalidSelection") + vbCrLf)
                    Return False
                End If
            Catch ex As Exception
                acTrans.Abort()
                Return False
            Finally
                MiscMethods.acedPostCommandPrompt()
                acTrans.Dispose()
                resman = Nothing
            End Try
        End If
        MiscMethods.acedPostCommandPrompt()
        Return False
    End Function
    ''' <summary>
    ''' Uses the result of getActiveSelectionConnections when that returns True. Otherwise it
    ''' prompts the user with the localized SelectConnectors text.
    ''' </summary>
    Public Shared Function SelectConnectionLines(ByVal acDoc As Document, ByRef ObjIdCollection As ObjectIdCollection) As Boolean
        Dim resman As New ResManager
        Dim Prompt As String = resman.GetString("SelectConnectors")
        resman = Nothing
        If getActiveSelectionConnections(acDoc, ObjIdCollection) = False Then
            Return SelectConnectionLines(acDoc, ObjIdCollection, Prompt)
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Works like the hose selection, but keeps polylines that IsEnvelope rejects and drops every
    ''' other entity type.
    ''' </summary>
    Public Shared Function SelectConnectionLines(ByVal acDoc As Document, ByRef ObjIdCollection As ObjectIdCollection, ByVal Prompt As String) As Boolean
        ObjIdCollection = New ObjectIdCollection()
        Dim resman As New ResManager
        Dim filTypes(1) As TypedValue
        filTypes.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "EvvoLia"), 0)

        Dim prSelOpts As New PromptSelectionOptions()
        prSelOpts.MessageForAdding = Prompt
        prSelOpts.AllowDuplicates = False
        ' perform the selection
        Dim prSelRes As PromptSelectionResult = acDoc.Editor.GetSelection(prSelOpts)
        If prSelRes.Status = PromptStatus.OK Then
            Dim selection As ObjectId() = prSelRes.Value.GetObjectIds()
            Dim oSymbolProps As SymbolProperty = New SymbolProperty(acDoc)
            Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                For Each acObjID As ObjectId In selection
                    Dim acEnt As Entity = acTrans.GetObject(acObjID, OpenMode.ForRead)
                    If TypeOf acEnt Is Polyline Then
                        If Not oSymbolProps.IsEnvelope(acEnt) Then
                            ObjIdCollection.Add(acObjID)
                        End If
                    End If
                Next
                oSymbolProps = Nothing
                acTrans.Commit()


                If ObjIdCollection.Count > 0 Then
                    Return True
                Else
                    acDoc.Editor.WriteMessage(resman.GetString("InvalidSelection") + vbCrLf)
                    Return False
                End If
            Catch ex As Exception
                acTrans.Abort()
                Return False
            Finally
                MiscMethods.acedPostCommandPrompt()
                acTrans.Dispose()
                resman = Nothing
            End Try
        End If
        MiscMethods.acedPostCommandPrompt()
        Return False
    End Function
    ''' <summary>
    ''' Returns True when the port reference has XData registered under EnvelopeData.
    ''' GetXDataForApplication returns Nothing when it has none, which replaces the empty buffer
    ''' made on the line above.
    ''' </summary>
    Public Shared Function CheckEnvelopeDataInPort(ByVal PortblkRef As BlockReference) As Boolean
        Dim TmpResBuf As New ResultBuffer
        TmpResBuf = PortblkRef.GetXDataForApplication("EnvelopeData")
        If TmpResBuf IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
