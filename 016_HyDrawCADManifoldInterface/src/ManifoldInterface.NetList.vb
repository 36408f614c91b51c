' Reads drawing blocks and XML net data to give a manifold object its cavities, port nets and
' nets, and builds, checks and renumbers the shared NetLists field. IsCreateNetList loads stored
' nets through a fresh oNet, and CreateNetListifNot rebuilds and saves them after asking the user
' when any net is flagged in error. SetNet then copies each NetList into ObjManifold, and
' RenameNetsSeriallyAscending sorts the list with IsGreaterInPosition before renumbering it.
' addChildCavities splits a cavity's pipe-separated port names, and each port's net is resolved
' through ReadPortNetName, which opens a transaction for every XML node through GetPortName.
' CheckForItemID works on SelectedsymolId and rejects a selection in which one item ID is used by
' more than one symbol.
Imports SelsaRen
Imports System.Xml
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_InsertSymbol
Imports VESTManifoldObject
Imports RenneRo
Imports HyDrawSystem
Partial Public Class ManifoldInterface


    ''' <summary>
    ''' Searches the definition of oEntity for a nested port block whose first attribute text equals
    ''' PortName, case-sensitively. The nested position is in block-definition coordinates, so it is
    ''' mapped through the insertion's BlockTransform into the space that holds oEntity.
    ''' </summary>
    Private Function GetPortPositionOLD(ByVal acTrans As Transaction, ByVal PortName As String, _
                ByVal oEntity As BlockReference) As Point3d
        Dim oBlckTbRec As BlockTableRecord
        oBlckTbRec = acTrans.GetObject(oEntity.BlockTableRecord, OpenMode.ForRead)

        Dim oBlckTrec As BlockTableRecordEnumerator
        oBlckTrec = oBlckTbRec.GetEnumerator()
        Do While oBlckTrec.MoveNext()
            Dim obj As DBObject
            obj = acTrans.GetObject(oBlckTrec.Current, OpenMode.ForRead)

            If TypeOf obj Is BlockReference Then
                Dim blk As BlockReference = CType(obj, BlockReference)
                Dim strBlkname As String
                strBlkname = ""
                ' A dynamic block reference can carry an anonymous name, so the name of its
                ' dynamic definition record is used for the match.
                If blk.IsDynamicBlock Then
                    Dim dynBlockRecord As BlockTableRecord = acTrans.GetObject(blk.DynamicBlockTableRecord, OpenMode.ForRead)
                    strBlkname = dynBlockRecord.Name
                Else
                    strBlkname = blk.Name
                End If
                'Checking for Port Block Name
                If strBlkname.ToUpperInvariant = SymbolPortBlockName Then
                    Dim attCol As AttributeCollection = blk.AttributeCollection
                    Dim attRef As AttributeReference
                    ' Only attribute index 0 is read here, so the port name must be the first
                    ' attribute of the port block.
                    attRef = acTrans.GetObject(attCol.Item(0), OpenMode.ForRead)
                    'if port name is the name which is send to function then return the position
                    If attRef.TextString = PortName Then
                        Dim Position As Point3d = blk.Position
                        Return Position.TransformBy(oEntity.BlockTransform)
                    End If
                End If
            End If
        Loop
    End Function

    ''' <summary>
    ''' PortNames is pipe-separated, for example "P|T". The first port fills port 1 of ParentCavity.
    ''' Each later port becomes a new "DH" footprint cavity in ObjManifold with the parent's
    ''' component, cavity name and footprint IDs and a fresh GUID. Returns False only when PortNames
    ''' is empty.
    ''' </summary>
    Private Function addChildCavities(ByVal oEntity As Entity, IntProps As Properties, ByRef ParentCavity As Cavity) As Boolean
        Dim oCavity As Cavity
        Dim PortFlowInfo As String
        Dim PortNames As String = IntProps.Item("PortNames").Value
        PortFlowInfo = IntProps.Item("PortFLow").Value
        ' Break the Text in Two
        If PortNames = String.Empty Then
            ParentCavity.SetPortNetName(1, String.Empty)
            ParentCavity.PortApplicationName = "DH"
            Return False
        End If
        Dim arrPorts() As String = PortNames.Split("|")
        Dim NetInfo As String
        NetInfo = IntProps.Item("NetInfo").Value
        ' A leading "B" (any case) trades places with the second port, so "B|P|T" becomes "P|B|T"
        ' and "P" goes to the parent. A lone "B" stays.
        If arrPorts(0).ToUpperInvariant.Equals("B") AndAlso arrPorts.Count > 1 Then
            arrPorts(0) = arrPorts(1)
            arrPorts(1) = "B"
        End If
        'Set ParentCavity port details
        Dim strPortName As String
        ' The same internal name is used for the net lookup, the flow lookup and the application
        ' name, so all three stay consistent.
        strPortName = GetPortInternalName(IntProps, arrPorts(0))
        ParentCavity.SetPortNetName(1, ReadPortNetName(NetInfo, strPortName))
        ParentCavity.SetPortFlow(1, GetPortFlowFromFlowInfo(strPortName, PortFlowInfo))
        ParentCavity.PortApplicationName = strPortName
        SetIsPilotOrdrain(strPortName, oEntity, ParentCavity)
        Dim intCount As Integer
        ' Starts at index 1 because index 0 has already been applied to the parent cavity.
        For intCount = 1 To arrPorts.Length - 1
            Try
                oCavity = New Cavity()
                ' Get the Port Name
                strPortName = GetPortInternalName(IntProps, arrPorts(intCount))
                oCavity.ComponentID = ParentCavity.ComponentID
                oCavity.CavityName = ParentCavity.CavityName
                oCavity.CavityID = Guid.NewGuid.ToString
                oCavity.FootPrintID = ParentCavity.FootPrintID
                oCavity.IsFootPrint = True
                oCavity.CavityType = "DH"
                ' A port whose internal name comes back empty produces no cavity. It is dropped
                ' without any message.
                If strPortName <> String.Empty Then
                    oCavity.SetPortNetName(1, ReadPortNetName(NetInfo, strPortName))
                    SetIsPilotOrdrain(strPortName, oEntity, oCavity)
                    oCavity.SetPortFlow(1, GetPortFlowFromFlowInfo(strPortName, PortFlowInfo))
                    oCavity.PortApplicationName = strPortName
                    ObjManifold.AddCavity(oCavity)
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        Next
        Return True
    End Function

    ''' <summary>
    ''' NetInfo holds pairs such as "P-N1;T-N2". The port match ignores case, so "t" returns "N2".
    ''' Only the text between the first and second dash is returned, and no match gives an empty
    ''' string.
    ''' </summary>
    Private Function GetPortNetName(ByVal NetInfo As String, ByVal PortName As String) As String
        Dim NetDetails() As String = NetInfo.Split(";")
        Dim NetInfoArr() As String
        Dim strPortName As String
        If NetDetails.Length > 0 Then
            For Each NetDetail As String In NetDetails
                NetInfoArr = NetDetail.Split("-")
                If NetInfoArr.Length > 0 Then
                    strPortName = NetInfoArr(0)
                    If strPortName.ToUpperInvariant = PortName.ToUpperInvariant Then
                        Return NetInfoArr(1)
                    End If
                End If
            Next
            Return String.Empty
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' The handle text is parsed with CLng as a decimal number. GetObjectId is called with
    ''' createIfNotFound False, and an AutoCAD error while opening the object yields Nothing.
    ''' </summary>
    Private Function GetEntityFromHandle(ByVal EntityHandleValue As String, ByVal acTrans As Transaction) As BlockReference
        Dim db As Database = acDoc.Database
        Dim objID As ObjectId = db.GetObjectId(False, New Handle(CLng(EntityHandleValue)), 0)
        Dim oBR As BlockReference
        Try
            oBR = acTrans.GetObject(objID, OpenMode.ForRead)
            Return oBR
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The node's "ID" attribute is an entity handle. For a port block, the attribute tagged
    ''' SymbolPortNameTag is passed on with strPortName to GetPortNameOfShape. If that leaves the
    ''' name empty, the node's "PortInternalName" attribute is used, then "PortName".
    ''' </summary>
    Private Function GetPortName(ByVal oNode As XmlNode) As String
        'Read The port Name
        Dim acTrans As Transaction
        Dim acBlkRef As BlockReference
        Dim strPortName As String = ""
        Dim objAtrCol As AttributeCollection
        Dim intCount As Integer
        acTrans = acDoc.TransactionManager.StartTransaction()
        Try
            acBlkRef = GetEntityFromHandle(oNode.Attributes.GetNamedItem("ID").InnerText, acTrans)
            If Not acBlkRef Is Nothing Then
                Dim strBlkName As String = acBlkRef.Name
                If acBlkRef.IsDynamicBlock Then
                    strBlkName = CType(acTrans.GetObject(acBlkRef.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord).Name
                End If
                If strBlkName.ToUpperInvariant = SymbolPortBlockName Then
                    objAtrCol = acBlkRef.AttributeCollection
                    For intCount = 0 To objAtrCol.Count - 1
                        Dim objAttRef As AttributeReference = acTrans.GetObject(objAtrCol.Item(intCount), OpenMode.ForRead)
                        If objAttRef.Tag = SymbolPortNameTag Then
                            GetPortNameOfShape(acTrans, objAttRef, "", strPortName)
                            Exit For
                        End If
                    Next
                End If
            End If
            ' The transaction only reads objects, but it is committed on success, aborted on any
            ' exception and always disposed.
            acTrans.Commit()
        Catch ex As Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        ' GetNamedItem returns Nothing for a missing attribute, so reading InnerText throws there,
        ' and the Catch falls back to the "PortName" attribute.
        If strPortName = "" Then
            Try
                strPortName = oNode.Attributes.GetNamedItem("PortInternalName").InnerText
            Catch
                strPortName = oNode.Attributes.GetNamedItem("PortName").InnerText
            End Try
        End If
        Return strPortName
    End Function

    ''' <summary>
    ''' Example: with nodes (PORT2→N5) and (A→N7), asking for "B" returns N5 from the fallback.
    ''' Asking for "A" returns N7, because an exact match, which is case-sensitive, wins wherever it
    ''' appears.
    ''' </summary>
    Private Function ReadPortNetName(ByVal xmlNetName As String, ByVal PortName As String) As String
        Dim intMax As Integer
        Dim strNetName As String
        Dim CurrPortName As String
        Dim strFallbackNet As String = Nothing
        Dim xmlDoc As New XmlDocument
        If xmlNetName Is String.Empty Then
            Return String.Empty
        End If
        xmlDoc.LoadXml(xmlNetName)
        ' Only the child nodes of the document's first node are examined. Each one is one
        ' connection carrying ID, NetName and port attributes.
        intMax = (xmlDoc.ChildNodes.Item(0).ChildNodes.Count)
        If intMax > 0 Then
            Dim intCount As Integer
            Dim oNode As XmlNode
            For intCount = 0 To intMax - 1
                oNode = xmlDoc.ChildNodes.Item(0).ChildNodes.Item(intCount)
                ' Nodes without attributes are skipped. A node that yields a blank port name is
                ' treated as "PORT1", so it can supply the fallback net.
                If oNode.Attributes.Count > 0 Then
                    CurrPortName = GetPortName(oNode)
                    If CurrPortName.Trim.Equals("") Then
                        CurrPortName = "PORT1"
                    End If
                    strNetName = oNode.Attributes.GetNamedItem("NetName").InnerText
                    ' A node whose port is PORT1 or PORT2 supplies the net when no node matches
                    ' PortName, so for generic ports the first such node decides.
                    If PortName = CurrPortName Then
                        Return strNetName
                    ElseIf CurrPortName = "PORT1" Or CurrPortName = "PORT2" Then
                        If strFallbackNet Is Nothing Then strFallbackNet = strNetName
                    End If
                End If
            Next
            If strFallbackNet IsNot Nothing Then Return strFallbackNet
            Return String.Empty
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Returns False and shows a message when two or more selected valid symbols share an item ID.
    ''' Otherwise it returns True. Symbols with an empty item ID are never reported.
    ''' </summary>
    Private Function CheckForItemID() As Boolean
        Dim acTrans As Transaction
        Dim acEntity As Entity
        Dim acId As ObjectId
        Dim ItemID As String
        Dim Icount As Integer
        Dim intSymCount As Integer
        Dim iColl As New Collection
        Dim iCollUniqueId As New Collection
        Dim IsMultipleSymbols As Boolean
        acTrans = acDoc.Database.TransactionManager.StartTransaction
        Try
            For Each acId In SelectedsymolId
                acEntity = acTrans.GetObject(acId, OpenMode.ForRead)
                If Not (TypeOf acEntity Is Line) And (TypeOf acEntity Is BlockReference) Then
                    If HyDrawInsertSymb.IsValidSymbol(acEntity) Then
                        ItemID = HyDrawInsertSymb.GetItemID(acEntity.ObjectId)
                        If ItemID = String.Empty Then
                            Icount = Icount + 1
                        Else
                            iColl.Add(ItemID)
                            intSymCount = 0
                            ' After each add, the whole 1-based collection is recounted. An ID
                            ' reaching a count of 2 is recorded once in iCollUniqueId, keyed by
                            ' the ID itself.
                            For intLoop = 1 To iColl.Count
                                If iColl.Item(intLoop) = ItemID Then
                                    Try
                                        intSymCount = intSymCount + 1
                                        If intSymCount > 1 Then
                                            ' Contains checks keys, and each entry is added with
                                            ' the ID as its own key, so a repeat such as a third
                                            ' copy adds nothing.
                                            If Not iCollUniqueId.Contains(ItemID) Then
                                                iCollUniqueId.Add(ItemID, ItemID)
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        If iCollUniqueId.Count > 0 Then
            Dim strMsg As String
            strMsg = String.Empty
            ' Joins the duplicates as a list. For A1, B2 and C3 the text is "A1, B2 <And> C3",
            ' where <And> is the resource string, and one ID appears alone.
            For intLoop = 1 To iCollUniqueId.Count
                If intLoop = 1 Then
                    strMsg = iCollUniqueId.Item(intLoop)
                ElseIf intLoop = iCollUniqueId.Count Then
                    strMsg = strMsg + " " + oResManager.GetString("And") + " " & iCollUniqueId.Item(intLoop)
                Else
                    strMsg = strMsg + ", " & iCollUniqueId.Item(intLoop)
                End If
            Next
            MsgBox(oResManager.GetString("ItemID") + " " + strMsg + " " + oResManager.GetString("IsUsedForMultipleSymbols"), _
                   MsgBoxStyle.OkOnly, oResManager.GetString("NetList"))
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns the trimmed text of the first attribute whose tag equals SymbolPortNameTag
    ''' (case-sensitive), or an empty string when there is none.
    ''' </summary>
    Private Function GetPortName(ByVal oAttCol As AttributeCollection, ByVal acTrans As Transaction) As String
        Dim objId As ObjectId
        For Each objId In oAttCol
            Dim oAttDef As AttributeReference = acTrans.GetObject(objId, OpenMode.ForRead)
            If oAttDef.Tag = SymbolPortNameTag Then
                Return (DirectCast(oAttDef, DBText).TextString).Trim
            End If
        Next
        Return String.Empty
    End Function


    ''' <summary>
    ''' Hands back the shared NetLists field, which is Nothing until IsCreateNetList has loaded or
    ''' built it.
    ''' </summary>
    Function GetNetInfo() As NetLists
        If Not NetLists Is Nothing Then
            Return NetLists
        End If
        Return Nothing

    End Function
    ''' <summary>
    ''' If no nets are stored, builds them from the selection, saves them and returns True, and
    ''' NetCreated is not set on that path. Otherwise CreateNetListifNot decides. On False, a
    ''' non-blank Msg is returned as is, and an errored net gives a generic message.
    ''' </summary>
    Private Function IsCreateNetList(ByVal objectIdColl As ObjectIdCollection, ByRef Msg As String) As Boolean
        Dim CreateNetError As Boolean = False
        ' A new oNet is made on every call, so state from an earlier read never carries over.
        oNet = New CNetList
        Try
            NetLists = oNet.ReadNetList(objectIdColl)
        Catch ex As CreateNetException
            Msg = ex.Message
            Return False
        End Try
        If NetLists.NetCount = 0 Then
            NetLists = oNet.CreateNetList(objectIdColl)
            oNet.SaveNetInfoInDrawing()
            Return True
        End If
        If CreateNetListifNot(objectIdColl, Msg) Then
            NetCreated = True
            Return True
        Else
            If Msg.Trim <> String.Empty Then
                Return False
            End If
            For Each NetList In NetLists
                If NetList.ErrorInNet Then
                    Msg = oResManager.GetString("ErrorInNetListOrAllComponentsAndConnectionsInTheNetAreNotSelected")
                    Return False
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns True at once when no stored net has ErrorInNet. When one does, the user is asked
    ''' first, and a "No" returns False with Msg untouched.
    ''' </summary>
    Private Function CreateNetListifNot(ByVal objectIdColl As ObjectIdCollection, ByRef Msg As String) As Boolean
        Dim CreateNetError As Boolean = False
        For Each NetList In NetLists
            If NetList.ErrorInNet Then
                CreateNetError = True
                Exit For
            End If
        Next
        If CreateNetError Then
            If MsgBox(oResManager.GetString("NetListNeedToBeCreatedDoYouWantToContinue"), _
                      MsgBoxStyle.YesNo, msgBoxCaption) = MsgBoxResult.Yes Then
                Try
                    ' The rebuilt nets replace NetLists and are saved before the connectivity
                    ' check, so they stay saved even when False is returned for unconnected items.
                    NetLists = oNet.CreateNetList(objectIdColl)
                    oNet.SaveNetInfoInDrawing()
                    Dim colUnconnectedNets As Collection = oNet.CheckforUnconnectedNetList()
                    If Not colUnconnectedNets Is Nothing Then
                        If colUnconnectedNets.Count > 0 Then
                            Dim strMsg As String = String.Empty
                            For intLoop = 1 To colUnconnectedNets.Count
                                If intLoop = 1 Then
                                    strMsg = colUnconnectedNets.Item(intLoop)
                                ElseIf intLoop = colUnconnectedNets.Count Then
                                    strMsg = strMsg + " " + oResManager.GetString("And") + " " & colUnconnectedNets.Item(intLoop)
                                Else
                                    strMsg = strMsg + ", " & colUnconnectedNets.Item(intLoop)
                                End If
                            Next
                            ' A single item uses this fixed English text and not a resource.
                            ' Several items are joined the same way as in CheckForItemID.
                            If colUnconnectedNets.Count = 1 Then
                                Msg = "Items " & colUnconnectedNets.Item(1) & " is unconnected."
                            Else
                                Msg = oResManager.GetString("FollowingItemsAreNotConnected") + Environment.NewLine + strMsg
                            End If
                            Return False
                        End If
                    End If
                    ' Saves again after a clean connectivity check, then falls through to return
                    ' True.
                    oNet.SaveNetInfoInDrawing()
                Catch ex As CreateNetException
                    Msg = ex.Message
                    Return False
                End Try
            Else
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Adds one manifold net per NetList in the current list order. A pressure that is Nothing or
    ''' blank is stored as "0". Always returns True.
    ''' </summary>
    Private Function SetNet() As Boolean
        For Each NetList In NetLists
            Dim oVestNet As New VESTManifoldObject.Net
            oVestNet.NetName = NetList.NetName
            If NetList.NetPressure Is Nothing Then
                oVestNet.Pressure = "0"
            Else
                If NetList.NetPressure.Trim <> "" Then
                    oVestNet.Pressure = NetList.NetPressure
                Else
                    oVestNet.Pressure = "0"
                End If
            End If
            ObjManifold.AddNet(oVestNet)
            oVestNet = Nothing
        Next
        Return True
    End Function
    ''' <summary>
    ''' Sorts first, then renames only nets whose name contains "NET-" anywhere, numbering them in
    ''' sorted order. For example, NET-3, NET-7, PUMP become NET-1 (OldName NET-3), NET-2 (OldName
    ''' NET-7), PUMP. Other names keep their name and OldName and use up no number.
    ''' </summary>
    Private Sub RenameNetsSeriallyAscending()
        SortRowsNetNameAscending()
        Dim initVal As Integer = 1
        Dim OldNetName As String
        Dim NewNetName As String
        For intLoop As Integer = 0 To NetLists.Count - 1
            OldNetName = ""
            Dim oNetList As NetList = NetLists(intLoop)
            NewNetName = "NET-" + initVal.ToString
            If oNetList.NetName.Contains("NET-") Then
                If oNetList.NetName <> NewNetName Then
                    OldNetName = oNetList.NetName
                    oNetList.NetName = NewNetName
                    oNetList.OldName = OldNetName
                Else
                    ' A name already in place still gets OldName set to itself, so every
                    ' renumbered net has an OldName after this runs.
                    oNetList.OldName = oNetList.NetName
                End If
                initVal += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' In-place exchange sort. Each outer slot is swapped with any later entry that
    ''' IsGreaterInPosition finds smaller, so each pass leaves the smallest remaining name at
    ''' outerLoopIndex. The work is quadratic and equal names may change order.
    ''' </summary>
    Sub SortRowsNetNameAscending()
        Dim strFromTheArrayInOuterLoop As String = String.Empty
        Dim strFromTheArrayInInnerLoop As String = String.Empty
        For outerLoopIndex = 0 To NetLists.Count - 1
            For innerLoopIndex = outerLoopIndex + 1 To NetLists.Count - 1
                strFromTheArrayInOuterLoop = NetLists(outerLoopIndex).NetName
                strFromTheArrayInInnerLoop = NetLists(innerLoopIndex).NetName
                If IsGreaterInPosition(strFromTheArrayInOuterLoop, strFromTheArrayInInnerLoop) Then
                    Dim tempObj As NetList = NetLists(outerLoopIndex)
                    'Swap the two objects
                    NetLists(outerLoopIndex) = NetLists(innerLoopIndex)
                    NetLists(innerLoopIndex) = tempObj
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns True only when the first name orders strictly after the second. Both names are split
    ''' by SplitToTextAndNumberPart and compared part by part, and a mix of numeric and non-numeric
    ''' first parts falls back to comparing the whole uppercased strings.
    ''' </summary>
    Private Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        'Split String to Alphabet Part and Number part
        Dim StrToCmp_AlphaNumericPart As String = String.Empty
        Dim StrToCmp_NumberPart As String = String.Empty
        Dim StrCmpWith_AlphaNumericPart As String = String.Empty
        Dim StrCmpWith_NumberPart As String = String.Empty
        SplitToTextAndNumberPart(StringToComapre, StrToCmp_AlphaNumericPart, StrToCmp_NumberPart)
        SplitToTextAndNumberPart(StringComapreWith, StrCmpWith_AlphaNumericPart, StrCmpWith_NumberPart)
        ' Numeric first parts are compared as numbers. On a tie, the second parts are compared as
        ' uppercased strings, not as numbers.
        If IsNumeric(StrToCmp_AlphaNumericPart) And IsNumeric(StrCmpWith_AlphaNumericPart) Then
            If CDbl(StrToCmp_AlphaNumericPart) > CDbl(StrCmpWith_AlphaNumericPart) Then
                Return True
            ElseIf CDbl(StrToCmp_AlphaNumericPart) < CDbl(StrCmpWith_AlphaNumericPart) Then
                Return False
            Else
                'Check Number Part 
                If CDbl(StrToCmp_AlphaNumericPart) = CDbl(StrCmpWith_AlphaNumericPart) Then
                    If UCase(StrToCmp_NumberPart) > UCase(StrCmpWith_NumberPart) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                End If
            End If
        ElseIf Not IsNumeric(StrToCmp_AlphaNumericPart) And Not IsNumeric(StrCmpWith_AlphaNumericPart) Then
            If UCase(StrToCmp_AlphaNumericPart) > UCase(StrCmpWith_AlphaNumericPart) Then
                Return True
            ElseIf UCase(StrToCmp_AlphaNumericPart) < UCase(StrCmpWith_AlphaNumericPart) Then
                Return False
            Else
                ' Check Number Part 
                If UCase(StrToCmp_AlphaNumericPart) = UCase(StrCmpWith_AlphaNumericPart) Then
                    If IsNumeric(StrToCmp_NumberPart) And IsNumeric(StrCmpWith_NumberPart) Then
                        ' Equal text parts with numeric number parts compare by absolute value. So
                        ' 10 beats 9, where a string compare would put "10" first, and "-3"
                        ' against "3" gives False both ways.
                        If System.Math.Abs(CDbl(StrToCmp_NumberPart)) > System.Math.Abs(CDbl(StrCmpWith_NumberPart)) Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        If UCase(StrToCmp_NumberPart) > UCase(StrCmpWith_NumberPart) Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Else
                End If
            End If
        Else
            ' Example: if one first part is numeric and the other is not, the two whole names are
            ' compared as uppercased strings.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
End Class
