' Gathers HyDraw drawing objects for commands, either from the pickfirst selection the user made
' before starting a command or by prompting for a single entity until a suitable one is picked or
' the prompt is cancelled. Every test of what an object is goes through a SymbolProperty instance
' bound to the document. Every transaction started here is committed, or aborted on an AutoCAD
' exception, and disposed in a Finally block. The pickfirst readers reset the implied selection
' once they have copied its ids, so the first reader consumes it. The file also erases terminators
' whose referenced symbol no longer exists, and reads port names and design note ids from extended
' data.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry

Imports HyDrawSystem
Imports HyDraw2021Utility
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_DataInterface

Imports RenneRo
Imports System.Text
Imports System.Net.Mail
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.GraphicsInterface
Imports acApp = Autodesk.AutoCAD.Internal.Utils

Partial Public Class CCommand

    ''' <summary>
    ''' Loops on a single-entity prompt until the picked entity is a valid symbol that is not a
    ''' HyDraw connector and, when IncludeExternalPort is False, not a port symbol. Only such a pick
    ''' returns True. A cancel or any other non-OK prompt status ends the loop with False.
    ''' SymbolObjID then keeps the id of the last pick, even a rejected one, or the caller's value
    ''' if nothing was picked.
    ''' </summary>
    Private Shared Function SelectAValidSymbol(ByVal acDoc As Document, ByRef SymbolObjID As ObjectId, ByVal propmpt As String, ByVal IncludeExternalPort As Boolean, ByVal IncludeEnvelope As Boolean) As Boolean
        SelectAValidSymbol = False
        Dim bCancel As Boolean = False

        Dim objManager As New ResManager

        While Not SelectAValidSymbol And Not bCancel
            Dim sPrompt As PromptEntityResult
            Dim filter As SelectionFilter

            Dim acTrans As Transaction
            Dim acTypValAr(1) As TypedValue
            acTypValAr.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
            acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 1)
            filter = New SelectionFilter(acTypValAr)

            Dim peOpts As PromptEntityOptions

            peOpts = New PromptEntityOptions(vbCrLf & propmpt)
            peOpts.SetRejectMessage(objManager.GetString("InvalidSelection"))
            ' The prompt accepts only block references and polylines, matched exactly rather than
            ' by subclass. Other entity types get the reject message and are asked for again
            ' inside GetEntity.
            peOpts.AddAllowedClass(GetType(BlockReference), True)
            peOpts.AddAllowedClass(GetType(Polyline), True)

            sPrompt = acDoc.Editor.GetEntity(peOpts)
            ' The transaction is started only after GetEntity returns, so none is open while the
            ' user is picking.
            acTrans = acDoc.Database.TransactionManager.StartTransaction

            Dim oSymbolProperty As New SymbolProperty(acDoc)
            Try
                If sPrompt.Status = PromptStatus.OK Then
                    SymbolObjID = sPrompt.ObjectId
                    Dim oEntity As Entity =
                       acTrans.GetObject(SymbolObjID, OpenMode.ForRead)
                    ' The later checks can only turn True into False, so a connector or an
                    ' excluded port is rejected even when IsValidSymbol accepts it.
                    SelectAValidSymbol = oSymbolProperty.IsValidSymbol(oEntity)
                    If oSymbolProperty.IsHyDrawConnector(oEntity) Then
                        SelectAValidSymbol = False
                    End If
                    If (Not IncludeExternalPort) Then
                        If (oSymbolProperty.IsPortSymbol(oEntity)) Then
                            SelectAValidSymbol = False
                        End If
                    End If
                Else
                    bCancel = True
                End If
                ' Feedback is keyed on SymbolObjID rather than on the prompt status, so a message
                ' is written whenever the ByRef id holds an entity, including one left from an
                ' earlier pick.
                If SymbolObjID <> Nothing Then
                    If Not SelectAValidSymbol Then
                        acDoc.Editor.WriteMessage(objManager.GetString("InvalidSelection") + vbCrLf)
                    Else
                        acDoc.Editor.WriteMessage(vbCrLf)
                    End If
                End If

                acTrans.Commit()
                oSymbolProperty = Nothing
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()

            Finally
                acTrans.Dispose()
            End Try
        End While

        ' Runs once the loop ends, whether a symbol was chosen or the prompt was cancelled.
        Call MiscMethods.acedPostCommandPrompt()
    End Function

    ''' <summary>
    ''' Adds to objIdCol the pickfirst entities that are block references recognised as valid
    ''' symbols and as hoses, using the active document when acDoc is Nothing. True means objIdCol
    ''' is non-empty after the scan, so entries the caller put in beforehand count too. With no
    ''' implied selection it returns False without touching objIdCol. On an AutoCAD exception it
    ''' returns False, but ids already added stay in the collection.
    ''' </summary>
    Public Shared Function getActiveSelectionHoses(acDoc As Document, objIdCol As ObjectIdCollection) As Boolean
        Dim selAr As ObjectId()
        If acDoc Is Nothing Then
            acDoc = Application.DocumentManager.MdiActiveDocument
        End If

        Dim selectres As PromptSelectionResult = acDoc.Editor.SelectImplied()
        If selectres.Status = PromptStatus.OK Then
            selAr = selectres.Value.GetObjectIds
            Dim selAr2 As ObjectId() = Nothing
            ' The implied selection is reset only after its ids have been copied into selAr.
            acDoc.Editor.SetImpliedSelection(selAr2)
        Else
            Return False
        End If

        If Not selAr Is Nothing Then
            Dim oSymbolProperty As New SymbolProperty(acDoc)
            Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                For Each objId As ObjectId In selAr
                    Dim oEntity As Entity = oTrans.GetObject(objId, OpenMode.ForRead)
                    If TypeOf oEntity Is BlockReference Then
                        ' IsValidSymbol is asked before IsHose, so only valid symbols are tested
                        ' as hoses.
                        If oSymbolProperty.IsValidSymbol(oEntity) Then
                            If oSymbolProperty.IsHose(oEntity) Then
                                objIdCol.Add(oEntity.ObjectId)
                            End If
                        End If
                    End If
                Next
                oSymbolProperty = Nothing
                oTrans.Commit()
                If objIdCol.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                oTrans.Abort()
                Return False
            Finally
                oTrans.Dispose()
            End Try
        End If
        Return False

    End Function

    ''' <summary>
    ''' Adds every pickfirst polyline that SymbolProperty does not class as an envelope. Unlike
    ''' getActiveSelection, it does not ask IsHyDrawConnector, so any other polyline counts. The
    ''' return rules match getActiveSelectionHoses: True only when objIdCol is non-empty afterwards,
    ''' and False when there is no implied selection or an AutoCAD exception occurs.
    ''' </summary>
    Public Shared Function getActiveSelectionConnections(acDoc As Document, objIdCol As ObjectIdCollection) As Boolean
        Dim selAr As ObjectId()
        If acDoc Is Nothing Then
            acDoc = Application.DocumentManager.MdiActiveDocument
        End If

        Dim selectres As PromptSelectionResult = acDoc.Editor.SelectImplied()
        If selectres.Status = PromptStatus.OK Then
            selAr = selectres.Value.GetObjectIds
            Dim selAr2 As ObjectId() = Nothing
            acDoc.Editor.SetImpliedSelection(selAr2)
        Else
            Return False
        End If

        If Not selAr Is Nothing Then
            Dim oSymbolProperty As New SymbolProperty(acDoc)
            Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                For Each objId As ObjectId In selAr
                    Dim oEntity As Entity = oTrans.GetObject(objId, OpenMode.ForRead)
                    If TypeOf oEntity Is Polyline Then

                        If Not oSymbolProperty.IsEnvelope(oEntity) Then
                            objIdCol.Add(oEntity.ObjectId)
                        End If
                    End If
                Next
                oSymbolProperty = Nothing
                oTrans.Commit()
                If objIdCol.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                oTrans.Abort()
                Return False
            Finally
                oTrans.Dispose()
            End Try
        End If
        Return False

    End Function

    ''' <summary>
    ''' Filters the pickfirst set by category flags into a new collection, which is empty when there
    ''' is no implied selection. Valid symbol block references go in when they are ports and
    ''' includePorts is set, or when they are not ports and IncludeComponent is set. Polylines go in
    ''' as connectors under includeCon or as envelopes under IncludeEnvelope. Arcs go in under
    ''' includeCon with no further test. Example: flags True, False, True, False keep only valid
    ''' symbol block references, ports and components alike.
    ''' </summary>
    Public Shared Function getActiveSelection(ByVal includePorts As Boolean, ByVal includeCon As Boolean, ByVal IncludeComponent As Boolean, ByVal IncludeEnvelope As Boolean, ByVal acDoc As Document, ByVal oSymbolProperty As SymbolProperty) As ObjectIdCollection
        Dim selAr As ObjectId()
        Dim selConCollection As New ObjectIdCollection()
        If acDoc Is Nothing Then
            acDoc = Application.DocumentManager.MdiActiveDocument
        End If

        Dim selectres As PromptSelectionResult = acDoc.Editor.SelectImplied()
        If selectres.Status = PromptStatus.OK Then
            selAr = selectres.Value.GetObjectIds
            Dim selAr2 As ObjectId() = Nothing
            acDoc.Editor.SetImpliedSelection(selAr2)
        End If

        If Not selAr Is Nothing Then
            ' A caller may pass its own SymbolProperty for reuse. Setting it to Nothing at the end
            ' only clears this ByVal copy, so the caller's reference stays usable, as
            ' SelectASymbolForOrificeDisc uses it afterwards.
            If oSymbolProperty Is Nothing Then
                oSymbolProperty = New SymbolProperty(acDoc)
            End If

            Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                For Each objId As ObjectId In selAr
                    Dim oEntity As Entity = oTrans.GetObject(objId, OpenMode.ForRead)
                    If TypeOf oEntity Is BlockReference Then
                        If oSymbolProperty.IsValidSymbol(oEntity) Then
                            Dim bCon As Boolean = oSymbolProperty.IsPortSymbol(oEntity)
                            If bCon Then
                                If includePorts Then
                                    selConCollection.Add(oEntity.ObjectId)
                                End If
                            Else
                                If IncludeComponent Then
                                    selConCollection.Add(oEntity.ObjectId)
                                End If
                            End If
                        End If
                    ElseIf TypeOf oEntity Is Polyline Then
                        If includeCon Then
                            Dim bCon As Boolean = oSymbolProperty.IsHyDrawConnector(oEntity)
                            If bCon Then
                                selConCollection.Add(objId)
                            End If
                        End If
                        If IncludeEnvelope Then
                            Dim bEnv As Boolean = oSymbolProperty.IsEnvelope(oEntity)
                            If bEnv Then
                                selConCollection.Add(objId)
                            End If
                        End If
                    ElseIf TypeOf oEntity Is Arc Then
                        If includeCon Then
                            selConCollection.Add(oEntity.ObjectId)
                        End If
                    End If
                Next
                oSymbolProperty = Nothing
                ' If an AutoCAD exception interrupts the loop, the ids added so far are still
                ' returned.
                oTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                oTrans.Abort()

            Finally
                oTrans.Dispose()
            End Try
        End If
        selAr = Nothing
        Dim selAr3 As ObjectId() = Nothing
        ' The implied selection is reset again on every path, including when none existed.
        acDoc.Editor.SetImpliedSelection(selAr3)
        Return selConCollection
    End Function


    ''' <summary>
    ''' Chooses a symbol for an orifice disc; a symbol qualifies when it is a port symbol or
    ''' IsCartridgeSymbol accepts it. The first pickfirst entry is tried first, and if it qualifies
    ''' its id is returned with True and no prompt appears. Otherwise the user is prompted until a
    ''' qualifying block reference is picked. A cancel also returns True, leaving SymbolObjID at
    ''' ObjectId.Null after a rejected pick, or at the caller's value if nothing was picked.
    ''' </summary>
    Public Shared Function SelectASymbolForOrificeDisc(ByVal acDoc As Document, ByRef SymbolObjID As ObjectId) As Boolean

        SelectASymbolForOrificeDisc = False

        Dim oSymbolProperty As New SymbolProperty(acDoc)

        ' With these flags only valid symbol block references come back, so the first entry can be
        ' handed to IsCartridgeSymbol, which takes a BlockReference. The other entries are
        ' ignored.
        Dim oSelectionCol As ObjectIdCollection = getActiveSelection(True, False, True, False, acDoc, oSymbolProperty)

        If Not oSelectionCol Is Nothing Then
            If (oSelectionCol.Count >= 1) Then
                Dim oTrans = acDoc.Database.TransactionManager.StartTransaction
                Dim oEntity As Entity
                Try
                    oEntity = oTrans.GetObject(oSelectionCol(0), OpenMode.ForRead)
                    ' VB And evaluates both sides, so IsCartridgeSymbol runs even for a port
                    ' symbol. The test passes when either kind matches.
                    If (Not oSymbolProperty.IsPortSymbol(oEntity)) And (Not IsCartridgeSymbol(oTrans, oEntity)) Then
                        SelectASymbolForOrificeDisc = False
                    Else
                        SelectASymbolForOrificeDisc = True
                    End If
                    oTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    SelectASymbolForOrificeDisc = False
                    oTrans.Abort()
                Finally
                    oTrans.Dispose()
                End Try

                If SelectASymbolForOrificeDisc Then
                    SymbolObjID = oSelectionCol(0)
                    Return SelectASymbolForOrificeDisc
                End If
            End If
        End If

        Dim bCancel As Boolean = False
        Dim objManager As New ResManager

        While Not SelectASymbolForOrificeDisc And Not bCancel
            Dim sPrompt As PromptEntityResult
            Dim filter As SelectionFilter

            Dim acTrans As Transaction
            Dim acTypValAr(1) As TypedValue
            acTypValAr.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
            acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 1)
            filter = New SelectionFilter(acTypValAr)

            Dim peOpts As PromptEntityOptions

            peOpts = New PromptEntityOptions(vbCrLf & objManager.GetString("SelectASymbol"))
            peOpts.SetRejectMessage(objManager.GetString("InvalidSelection"))
            ' Unlike SelectAValidSymbol, this prompt allows block references only.
            peOpts.AddAllowedClass(GetType(BlockReference), True)
            sPrompt = acDoc.Editor.GetEntity(peOpts)

            If sPrompt.Status = PromptStatus.OK Then
                acTrans = acDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim oEntity As Entity = acTrans.GetObject(sPrompt.ObjectId, OpenMode.ForRead)
                    ' Prompt picks are not prefiltered the way pickfirst entries are, so
                    ' IsValidSymbol is required here as well as the port or cartridge test.
                    SelectASymbolForOrificeDisc = oSymbolProperty.IsValidSymbol(oEntity)
                    If (Not oSymbolProperty.IsPortSymbol(oEntity)) And (Not IsCartridgeSymbol(acTrans, oEntity)) Then
                        SelectASymbolForOrificeDisc = False
                    End If
                    ' The id is recorded before the outcome is known and is reset to ObjectId.Null
                    ' below when the pick is rejected.
                    SymbolObjID = oEntity.ObjectId
                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                Finally
                    acTrans.Dispose()
                End Try
            Else
                bCancel = True
                ' Setting the result to True on cancel leaves the loop and writes a plain line
                ' break instead of the rejection message.
                SelectASymbolForOrificeDisc = True
            End If
            If Not SelectASymbolForOrificeDisc Then
                acDoc.Editor.WriteMessage(objManager.GetString("InvalidSelection") + vbCrLf)
                SymbolObjID = ObjectId.Null
            Else
                acDoc.Editor.WriteMessage(vbCrLf)
            End If

        End While

        oSymbolProperty = Nothing
        Call MiscMethods.acedPostCommandPrompt()
    End Function

    ''' <summary>
    ''' Public entry for the interactive pick; the result and SymbolObjID follow
    ''' SelectAValidSymbol's rules, with IncludeExternalPort deciding whether port symbols are
    ''' accepted.
    ''' </summary>
    Public Shared Function SelectASymbol(ByVal acDoc As Document, ByRef SymbolObjID As ObjectId, ByVal propmpt As String, ByVal IncludeExternalPort As Boolean) As Boolean

        Return SelectAValidSymbol(acDoc, SymbolObjID, propmpt, IncludeExternalPort, IncludeExternalPort)
    End Function

    ''' <summary>
    ''' Judges the block definition of blkRef, not the reference itself. It walks the definition's
    ''' entities, finds nested port blocks, and counts their port name attributes whose internal
    ''' name is numeric; two or more make a cartridge. Example: nested ports with internal names 1,
    ''' 2 and T give a count of 2, so True, while names A and B give 0, so False. Only blocks nested
    ''' one level deep are visited.
    ''' </summary>
    Private Shared Function IsCartridgeSymbol(ByVal acTrans As Transaction, ByVal blkRef As BlockReference) As Boolean
        Dim objAttributeREF As AttributeReference
        Dim attrCol As AttributeCollection
        Dim iCount As Integer = 0
        Dim iPortCount As Integer = 0

        Dim oBlockRecord As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        Dim blkRecEnum As BlockTableRecordEnumerator = oBlockRecord.GetEnumerator
        attrCol = blkRef.AttributeCollection
        ' The first attribute is read only when the symbol reference carries one. The attribute
        ' read here is replaced before any use.
        If attrCol.Count > 0 Then
            objAttributeREF = acTrans.GetObject(attrCol.Item(0) _
                                                    , OpenMode.ForRead)
        End If
        Dim btrName As String = String.Empty
        Dim objBR As String = ""

        While blkRecEnum.MoveNext
            Dim obj As DBObject = acTrans.GetObject(blkRecEnum.Current, OpenMode.ForRead)
            If TypeOf (obj) Is BlockReference Then
                Dim blkRefObj As BlockReference = obj
                ' A dynamic block reference may point at an anonymous copy of its definition, so
                ' the name of the dynamic definition is used for the comparison.
                If blkRefObj.IsDynamicBlock Then
                    Dim dynBtr As BlockTableRecord = acTrans.GetObject(blkRefObj.DynamicBlockTableRecord, OpenMode.ForRead)
                    objBR = dynBtr.Name
                Else
                    objBR = blkRefObj.Name
                End If
                ' Only the block name is upper-cased; SymbolPortBlockName is compared as it
                ' stands, and the same holds for SymbolPortNameTag below.
                If objBR.ToUpperInvariant = SymbolPortBlockName Then
                    Dim ActualPoints As New Collection()

                    attrCol = blkRefObj.AttributeCollection

                    For Each objID As ObjectId In attrCol

                        objAttributeREF = acTrans.GetObject(objID, _
                                                            OpenMode.ForRead)
                        If (objAttributeREF.Tag.ToUpperInvariant = SymbolPortNameTag) Then
                            iPortCount = 1
                            Dim PortInternalName As String = String.Empty
                            Dim PortName As String = String.Empty
                            ' GetPortNameOfShape opens the attribute for write within acTrans, so
                            ' that transaction must still be active here.
                            GetPortNameOfShape(acTrans, objAttributeREF, PortName, PortInternalName)
                            ' Empty internal names are skipped. IsNumeric then accepts text such
                            ' as 1 or 2.5.
                            If (PortInternalName <> String.Empty) Then

                                If IsNumeric(PortInternalName) Then
                                    ' The count runs over all nested port blocks together, so one
                                    ' nested block holding two numeric port-name attributes also
                                    ' reaches 2.
                                    iCount += 1

                                End If

                            End If
                        End If
                    Next
                End If
            End If
        End While
        If (iCount >= 2) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads a port's display name and internal name from the DualPortName extended data on the
    ''' attribute, and uses the attribute text for both when that data is absent. The first ASCII
    ''' string is the internal name and the last later one is the second name. The real value picks
    ''' the display format: 2 gives internal(second), 0 the internal name, 1 the second name, and
    ''' any other value leaves oPortName unchanged. Example: P1, Pump and 2 give P1(Pump), with
    ''' internal P1. AutoCAD exceptions are swallowed, and the outputs keep whatever was set before
    ''' the throw.
    ''' </summary>
    Private Shared Sub GetPortNameOfShape(ByVal oTrans As Transaction, ByVal oattref As AttributeReference, ByRef oPortName As String, ByRef oPortInternalName As String)
        Dim oData As ResultBuffer
        Dim iIndex As Integer
        Dim strData, InternalData As String
        Dim dvalue As Double
        Try
            ' UpgradeOpen needs the attribute to have been opened through a transaction; write
            ' access lasts until that transaction ends.
            oattref.UpgradeOpen()
            oData = oattref.GetXDataForApplication("DualPortName")
            If (Not oData Is Nothing) Then
                iIndex = 0
                For Each tpvalue As TypedValue In oData
                    If (tpvalue.TypeCode = DxfCode.ExtendedDataAsciiString) Then
                        If (iIndex = 0) Then
                            InternalData = tpvalue.Value
                        Else
                            strData = tpvalue.Value
                        End If
                        iIndex += 1
                    End If
                    If (tpvalue.TypeCode = DxfCode.ExtendedDataReal) Then
                        dvalue = tpvalue.Value
                    End If
                Next

                ' When no real entry exists, dvalue stays 0, so the internal name alone is used.
                If (dvalue = 2) Then
                    oPortName = InternalData + "(" + strData + ")"
                ElseIf dvalue = 0 Then
                    oPortName = InternalData
                ElseIf dvalue = 1 Then
                    oPortName = strData
                End If

                oPortInternalName = InternalData
            Else
                oPortName = oattref.TextString
                oPortInternalName = oattref.TextString
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Erases each terminator, meaning an entity carrying TerminatorXdataAppName extended data,
    ''' whose stored symbol id no longer resolves to a live object. It works in the caller's
    ''' transaction, which the caller must commit for the erasures to persist. Terminators with an
    ''' empty symbol id are kept. Any System.Exception ends the sweep silently, and terminators
    ''' already erased stay erased within the transaction.
    ''' </summary>
    Public Shared Sub DeleteAllUnUsedTerminators(ByVal acDocument As Document, ByVal acTrans As Transaction)
        Try
            Dim acTypValAr(0) As TypedValue
            acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, TerminatorXdataAppName), 0)
            Dim selectFilter As SelectionFilter
            selectFilter = New SelectionFilter(acTypValAr)


            Dim res As PromptSelectionResult
            Dim ss As SelectionSet
            Dim idCol() As ObjectId
            ' SelectAll scans the whole drawing regardless of the user's selection, filtered only
            ' by the application name.
            res = acDocument.Editor.SelectAll(selectFilter)
            ss = res.Value

            If res.Status = PromptStatus.OK Then
                ss = res.Value
                If Not ss Is Nothing Then

                    idCol = ss.GetObjectIds
                    For Each oid As ObjectId In idCol
                        Dim oTerminator As Entity = acTrans.GetObject(oid, OpenMode.ForRead)
                        Dim pResBuf As ResultBuffer = oTerminator.GetXDataForApplication(TerminatorXdataAppName)
                        Dim SymbolID As String
                        SymbolID = GetTerminatorSymbolID(pResBuf)
                        If Not SymbolID = String.Empty Then
                            ' The symbol id must be a handle value that CLng can convert. Other
                            ' text throws, and the System.Exception catch then ends the whole
                            ' sweep. A handle unknown to the database is treated as a null
                            ' id.
                            Dim oObjectID As ObjectId = ObjectId.Null
                            Try
                                oObjectID = acDocument.Database.GetObjectId(False, New Handle(CLng(SymbolID)), 0)
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                oObjectID = ObjectId.Null
                            End Try
                            ' A null id covers a handle the database does not know, and IsErased
                            ' covers a symbol that was deleted.
                            If oObjectID.IsNull Or oObjectID.IsErased Then
                                oTerminator.UpgradeOpen()
                                oTerminator.Erase()
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Decodes each binary chunk of the extended data to text, parses it as XML and takes the value
    ''' of the first SymbolID element at any depth. With several chunks the last one parsed wins. A
    ''' null buffer, or one without binary chunks, gives an empty string.
    ''' </summary>
    Private Shared Function GetDesignNoteSymbolID(ByVal xDataResBuffer As ResultBuffer) As String
        If (xDataResBuffer Is Nothing) Then
            Return String.Empty
        End If
        GetDesignNoteSymbolID = String.Empty
        For Each rb As TypedValue In xDataResBuffer
            Try
                If rb.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    Dim sContent As String = ByteArrayToStr(rb.Value)
                    Dim xDoc As XDocument = XDocument.Parse(sContent)
                    GetDesignNoteSymbolID = xDoc.Descendants("SymbolID").ElementAtOrDefault(0).Value
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        Next
    End Function

End Class
