' Collects the manifold-mounted items from the symbols the user selected and reports any symbols
' whose cavity name is empty. ReadDrawing walks SelectedsymolId in one transaction and sorts each
' connected HyDraw symbol into hydSysPort, hydSysOrifice or hydSysComp. For each item it fills six
' internal properties through AddAdditionalProperties, IsFootPrintSymbol, GetNetInfo and the flow
' helpers. IsFootPrintSymbol scans the nested PORT blocks of a symbol's definition, reads each
' label through GetPortNameOfShape and adds unconnected ports to the shared FreePortColl.
' Unconnected symbols are gathered in UnconnectedsymolId, and missing cavity names are joined into
' one message built with ReplaceLastCommaWithAnd.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Xml.Linq
Imports System.Text
Partial Public Class ManifoldInterface
    ''' <summary>
    ''' Registered application name of the extended data that GetNetInfo reads from each symbol's
    ''' block reference.
    ''' </summary>
    Private Const AppName As String = "HyDrawNetInfo"
    ''' <summary>
    ''' Name of the nested block that marks a port inside a symbol definition, compared in upper
    ''' case; for a dynamic block the name of its dynamic definition is compared.
    ''' </summary>
    Private Const SymbolPortBlockName As String = "PORT"
    ''' <summary>
    ''' Attribute tag, compared in upper case, that holds the port label inside a PORT block.
    ''' </summary>
    Private Const SymbolPortNameTag As String = "PORT_NAME"

    ''' <summary>
    ''' Returns True only when no connected symbol has an empty cavity name and the three item
    ''' collections hold at least one item; otherwise it shows a message box and returns False.
    ''' </summary>
    Private Function ReadDrawing() As Boolean
        ' The three flags, with their counters and comma-joined lists, track symbols whose
        ' CavityName exists but is empty: NoFootPrintSymbolFound for orifices, NoFirstOutSidePort
        ' for other components and PortNameMission for ports.
        Dim NoFootPrintSymbolFound As Boolean = False
        Dim NoFirstOutSidePort As Boolean = False
        Dim PortNameMission As Boolean = False
        Dim OrificeCounter As Integer = 0
        Dim PortCounter As Integer = 0
        Dim MissingSymbolCounter = 0
        Dim OrficeList As String = String.Empty
        Dim PortList As String = String.Empty
        Dim MissingSymbolList As String = String.Empty
        Dim IsConnected As Boolean = False
        Dim PortConnected As Boolean = True
        Dim CounterPort As Integer = 0
        ' Reset on every call so it holds only the symbols from this pass that oNet reports as not
        ' connected.
        UnconnectedsymolId = New ObjectIdCollection
        If SelectedsymolId.Count > 0 Then
            ' Each array has Count + 1 slots and each counter rises at most once per symbol, so
            ' the counters used as indexes stay inside the bounds.
            Dim SymbolName(SelectedsymolId.Count) As String
            Dim VlvSymbolName(SelectedsymolId.Count) As String
            Dim MissSymbName(SelectedsymolId.Count) As String
            ' The symbols and their nested definitions are all read in this one transaction, which
            ' is passed to the helpers so their GetObject calls share it.
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    For Each oSymbolId As ObjectId In SelectedsymolId
                        Dim sht As Autodesk.AutoCAD.DatabaseServices.Entity = CType(acTrans.GetObject(oSymbolId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                        ' Only block references that are valid HyDraw symbols, are not connectors
                        ' and are not envelopes are considered; every other entity is skipped
                        ' without a report.
                        If TypeOf (sht) Is BlockReference Then
                            Dim blkRef As BlockReference = CType(sht, BlockReference)
                            If HyDrawInsertSymb.IsValidSymbol(blkRef) Then
                                If Not HyDrawInsertSymb.IsHyDrawConnector(blkRef) Then
                                    If HyDrawInsertSymb.IsEnvelope(blkRef) = False Then
                                        ' Connected symbols are classified into items; unconnected
                                        ' ones go to UnconnectedsymolId and produce no item.
                                        If oNet.IsSymbolConnected(sht.ObjectId) Then
                                            IsConnected = True
                                            ' Port symbols become Port objects; orifice-group
                                            ' symbols and all other components become Component
                                            ' objects, which are routed to separate collections.
                                            If HyDrawInsertSymb.IsPortSymbol(blkRef) Then
                                                Dim ManifoldPort As New HyDrawSystem.Port
                                                HyDrawInsertSymb.ReadData(blkRef, ManifoldPort)
                                                ' A symbol whose model data lacks CavityName is
                                                ' dropped without being reported; only a CavityName
                                                ' that exists but is empty is listed in the message.
                                                If ManifoldPort.ModelData.PropertyExists("CavityName") Then
                                                    If ManifoldPort.ModelData.Item("CavityName").InitalValue <> String.Empty Then
                                                        ' Must run before the Item assignments below,
                                                        ' because it creates the six internal properties
                                                        ' that they write to.
                                                        AddAdditionalProperties(blkRef, ManifoldPort.InternalProperties)
                                                        Dim FootprintSym As String = String.Empty
                                                        Dim FootprintInternalSym As String = String.Empty
                                                        ' True is passed as IsPortSymbol, so
                                                        ' IsFootPrintSymbol adds this port's id to
                                                        ' FreePortColl only when exactly two of its ports
                                                        ' are free; it also fills FootprintSym and
                                                        ' FootprintInternalSym with '|'-joined names.
                                                        ManifoldPort.InternalProperties.Item("IsFootPrint").Value = IsFootPrintSymbol(acTrans, blkRef, FootprintSym, FootprintInternalSym, True)
                                                        ManifoldPort.InternalProperties.Item("PortNames").Value = FootprintSym
                                                        ManifoldPort.InternalProperties.Item("PortInternalNames").Value = FootprintInternalSym
                                                        ManifoldPort.InternalProperties.Item("NetInfo").Value = GetNetInfo(acTrans, blkRef)
                                                        ' Port symbols take their flow from design data,
                                                        ' while orifices and components use
                                                        ' GetValvePortFlowInfo.
                                                        ManifoldPort.InternalProperties.Item("PortFlow").Value = GetExtPortFlowInfo(acTrans, blkRef, ManifoldPort)
                                                        ManifoldPort.InternalProperties.Item("IsOrifice").Value = False.ToString
                                                        hydSysPort.Add(ManifoldPort)
                                                    Else
                                                        ' The item id is kept so that the port can be named
                                                        ' in the missing-name message.
                                                        VlvSymbolName(PortCounter) = ManifoldPort.Symbol.ItemID.Value
                                                        PortNameMission = True
                                                        If PortList = String.Empty Then
                                                            PortList = VlvSymbolName(PortCounter)
                                                        Else
                                                            PortList = PortList & "," & VlvSymbolName(PortCounter)
                                                        End If
                                                        PortCounter = PortCounter + 1
                                                    End If
                                                End If
                                                ManifoldPort = Nothing
                                            Else
                                                Dim ComponentGroup As String = HyDrawInsertSymb.GetComponentTypeGroup(blkRef)
                                                ' The group is compared after upper-casing under the
                                                ' resource manager's culture, so "Orifice" and
                                                ' "ORIFICE" both select this branch.
                                                If ComponentGroup.ToUpper(oResManager.GetEnCurrentCulture) = "ORIFICE" Then
                                                    Dim Oreifice As New HyDrawSystem.Component
                                                    HyDrawInsertSymb.ReadData(blkRef, Oreifice)
                                                    If Oreifice.ModelData.PropertyExists("CavityName") Then
                                                        If Oreifice.ModelData.Item("CavityName").InitalValue <> String.Empty Then
                                                            AddAdditionalProperties(blkRef, Oreifice.InternalProperties)
                                                            Dim FootprintSym As String = String.Empty
                                                            Dim FootprintInternalSym As String = String.Empty
                                                            Oreifice.InternalProperties.Item("IsFootPrint").Value = IsFootPrintSymbol(acTrans, blkRef, FootprintSym, FootprintInternalSym, False)
                                                            Oreifice.InternalProperties.Item("PortNames").Value = FootprintSym
                                                            Oreifice.InternalProperties.Item("PortInternalNames").Value = FootprintInternalSym
                                                            Oreifice.InternalProperties.Item("NetInfo").Value = GetNetInfo(acTrans, blkRef)
                                                            Oreifice.InternalProperties.Item("PortFlow").Value = GetValvePortFlowInfo(acTrans, blkRef, Oreifice)
                                                            ' IsOrifice is stored as the text of a Boolean, so
                                                            ' readers see "True" here and "False" for ports and
                                                            ' components.
                                                            Oreifice.InternalProperties.Item("IsOrifice").Value = True.ToString
                                                            hydSysOrifice.Add(Oreifice)
                                                        Else
                                                            SymbolName(OrificeCounter) = Oreifice.Symbol.ItemID.Value
                                                            NoFootPrintSymbolFound = True
                                                            If OrficeList = String.Empty Then
                                                                OrficeList = SymbolName(OrificeCounter)
                                                            Else
                                                                OrficeList = OrficeList & "," & SymbolName(OrificeCounter)
                                                            End If
                                                            OrificeCounter = OrificeCounter + 1
                                                        End If
                                                    End If
                                                    Oreifice = Nothing
                                                Else
                                                    Dim Comp As New HyDrawSystem.Component
                                                    HyDrawInsertSymb.ReadData(blkRef, Comp)
                                                    If Comp.ModelData.PropertyExists("CavityName") Then
                                                        If Comp.ModelData.Item("CavityName").InitalValue <> String.Empty Then
                                                            AddAdditionalProperties(blkRef, Comp.InternalProperties)
                                                            Dim FootprintSym As String = String.Empty
                                                            Dim FootprintInternalSym As String = String.Empty
                                                            Comp.InternalProperties.Item("IsFootPrint").Value = IsFootPrintSymbol(acTrans, blkRef, FootprintSym, FootprintInternalSym, False)
                                                            Comp.InternalProperties.Item("PortNames").Value = FootprintSym
                                                            Comp.InternalProperties.Item("PortInternalNames").Value = FootprintInternalSym
                                                            Comp.InternalProperties.Item("NetInfo").Value = GetNetInfo(acTrans, blkRef)
                                                            Comp.InternalProperties.Item("PortFlow").Value = GetValvePortFlowInfo(acTrans, blkRef, Comp)
                                                            Comp.InternalProperties.Item("IsOrifice").Value = False.ToString
                                                            hydSysComp.Add(Comp)
                                                        Else
                                                            ' Components with an empty cavity name are listed
                                                            ' under the Components section of the message.
                                                            MissSymbName(MissingSymbolCounter) = Comp.Symbol.ItemID.Value
                                                            NoFirstOutSidePort = True
                                                            If MissingSymbolList = String.Empty Then
                                                                MissingSymbolList = MissSymbName(MissingSymbolCounter)
                                                            Else
                                                                MissingSymbolList = MissingSymbolList & "," & MissSymbName(MissingSymbolCounter)
                                                            End If
                                                            MissingSymbolCounter = MissingSymbolCounter + 1
                                                        End If
                                                    End If
                                                    Comp = Nothing
                                                End If
                                            End If
                                        Else
                                            UnconnectedsymolId.Add(blkRef.ObjectId)
                                            IsConnected = False
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' On an AutoCAD runtime exception the transaction is aborted and the method
                    ' goes on to the message checks with whatever was collected before the
                    ' failure.
                    acTrans.Abort()
                End Try
            End Using
        End If
        Dim bMessage As Boolean = False
        ' The heading is always the cavity-footprint text. A section line is appended for each
        ' kind that had missing names, and the box is shown only if at least one section was
        ' appended.
        Dim TitleMess As String = oResManager.GetString("CavityFootprintNameMissingIn")
        If NoFirstOutSidePort Then
            ' A single name is shown as it is; with two or more, the last comma becomes " and ",
            ' so "V1,V2,V3" is shown as "V1,V2 and V3".
            If MissingSymbolCounter = 1 Then
                TitleMess = TitleMess & Environment.NewLine & oResManager.GetString("ComponentsColon") & " " & MissingSymbolList & "."
                bMessage = True
            ElseIf MissingSymbolCounter > 1 Then
                Dim NewString As String = ""
                NewString = ReplaceLastCommaWithAnd(MissingSymbolList)
                TitleMess = TitleMess & Environment.NewLine & oResManager.GetString("ComponentsColon") & " " & NewString & "."
                bMessage = True
            End If
        End If
        ' Sections are appended in a fixed order: components, then ports, then orifices.
        If PortNameMission Then
            If PortCounter = 1 Then
                TitleMess = TitleMess & Environment.NewLine & oResManager.GetString("PortsColon") & " " & PortList & "."
                bMessage = True
            ElseIf PortCounter > 1 Then
                Dim NewString As String = ""
                NewString = ReplaceLastCommaWithAnd(PortList)
                TitleMess = TitleMess & Environment.NewLine & oResManager.GetString("PortsColon") & " " & NewString & "."
                bMessage = True
            End If
        End If
        If NoFootPrintSymbolFound Then
            If OrificeCounter = 1 Then
                TitleMess = TitleMess & Environment.NewLine & oResManager.GetString("OrificeColon") & " " & OrficeList & "."
                bMessage = True
            ElseIf OrificeCounter > 1 Then
                Dim NewString As String = ""
                NewString = ReplaceLastCommaWithAnd(OrficeList)
                TitleMess = TitleMess & Environment.NewLine & oResManager.GetString("OrificeColon") & " " & NewString & "."
                bMessage = True
            End If
        End If
        ' Missing names take precedence, so the empty-result check below is not reached when this
        ' box is shown.
        If bMessage Then
            MsgBox(TitleMess, MsgBoxStyle.OkOnly, msgBoxCaption)
            Return False
        End If
        ' The collections are not cleared in this method, so this check counts whatever they
        ' already held plus the items added in this pass.
        If hydSysComp.Count = 0 And hydSysOrifice.Count = 0 And hydSysPort.Count = 0 Then
            MsgBox(oResManager.GetString("ThereIsNoManifoldMountedItemInTheSelectedCircuit"), MsgBoxStyle.OkOnly, msgBoxCaption)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Adds six value-less properties, IsFootPrint, PortNames, PortInternalNames, NetInfo, PortFlow
    ''' and IsOrifice, each with the same internal and display name. A fresh PropertySpec is created
    ''' for each one, so the set never holds the same instance twice.
    ''' </summary>
    Private Sub AddAdditionalProperties(ByVal visShape As BlockReference, ByRef intProperty As HyDrawSystem.InternalProps)
        Dim oproperty As New HyDrawSystem.PropertySpec
        oproperty.InternalName = "IsFootPrint"
        oproperty.Name = "IsFootPrint"
        intProperty.AddProperty(oproperty)
        oproperty = Nothing

        oproperty = New HyDrawSystem.PropertySpec
        oproperty.InternalName = "PortNames"
        oproperty.Name = "PortNames"
        intProperty.AddProperty(oproperty)
        oproperty = Nothing

        oproperty = New HyDrawSystem.PropertySpec
        oproperty.InternalName = "PortInternalNames"
        oproperty.Name = "PortInternalNames"
        intProperty.AddProperty(oproperty)
        oproperty = Nothing

        oproperty = New HyDrawSystem.PropertySpec
        oproperty.InternalName = "NetInfo"
        oproperty.Name = "NetInfo"
        intProperty.AddProperty(oproperty)

        oproperty = New HyDrawSystem.PropertySpec
        oproperty.InternalName = "PortFlow"
        oproperty.Name = "PortFlow"
        intProperty.AddProperty(oproperty)

        oproperty = New HyDrawSystem.PropertySpec
        oproperty.InternalName = "IsOrifice"
        oproperty.Name = "IsOrifice"
        intProperty.AddProperty(oproperty)
    End Sub
    ''' <summary>
    ''' Returns the result of HyDrawInsertSymb.IsHyDrawConnector for the block reference.
    ''' </summary>
    Private Function IsDynamicConnector(ByVal oBlkRef As BlockReference) As Boolean
        If HyDrawInsertSymb.IsHyDrawConnector(oBlkRef) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Replaces the final comma of a comma-joined list with " and ". For "V1,V2,V3", LastIndexOf
    ''' gives 5, the head is "V1,V2" and the tail is "V3", so the result is "V1,V2 and V3". Callers
    ''' use it only when their counter is above 1, so the list contains a comma.
    ''' </summary>
    Private Function ReplaceLastCommaWithAnd(ByVal IdComp As String) As String

        Dim COmma As Integer = IdComp.LastIndexOf(",")
        Dim ortString As String = IdComp.Substring(0, COmma)
        Dim PortName As String = IdComp.Substring(COmma + 1, IdComp.Length - (COmma + 1))

        Return ortString & " and " & PortName

    End Function
    ''' <summary>
    ''' Appends each nested port's label and internal name to PortNames and PortInternalNames,
    ''' joined by '|', and records unconnected ports in FreePortColl. Returns True when more than
    ''' one port has a non-numeric internal name or when every port does, including a symbol with no
    ''' ports. Internal names "P" and "T" give 2 &gt; 1, so True; "1" and "2" give 0 against 2
    ''' ports, so False.
    ''' </summary>
    Public Function IsFootPrintSymbol(ByVal acTrans As Transaction, _
                                      ByVal blkRef As BlockReference, _
                                      ByRef PortNames As String, _
                                      ByRef PortInternalNames As String, _
                                      ByVal IsPortSymbol As Boolean) As Boolean
        Dim fountFootPrint As Boolean = False
        Dim id As String
        Dim acAttRef As AttributeReference
        Dim PortCounter As Integer = 0
        Dim PortWithNoNumCounter As Integer = 0
        Dim acAttColl As AttributeCollection
        Dim oBlkRecord As BlockTableRecord
        Dim oBlkRecEnum As BlockTableRecordEnumerator

        oBlkRecord = CType(acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
        oBlkRecEnum = oBlkRecord.GetEnumerator()
        acAttColl = blkRef.AttributeCollection
        ' The symbol's id is the text of its first attribute, so blkRef must carry at least one
        ' attribute; the id prefixes free-port keys as "id-label".
        acAttRef = CType(acTrans.GetObject(acAttColl.Item(0), OpenMode.ForRead), AttributeReference)
        id = acAttRef.TextString
        Dim btName As String
        Dim bInternalName As String
        btName = String.Empty
        bInternalName = String.Empty
        ' Holds the free-port keys found in this call, kept apart so that a port symbol can be
        ' judged by their count before anything is added to FreePortColl.
        Dim PortColl As New Collection

        ' Walks every entity of the block definition rather than of the reference, so nested PORT
        ' references are found where the definition places them.
        Do While oBlkRecEnum.MoveNext
            Dim dbObj As DBObject = acTrans.GetObject(oBlkRecEnum.Current, OpenMode.ForRead)
            If TypeOf (dbObj) Is BlockReference Then
                Dim symRef As BlockReference = CType(dbObj, BlockReference)
                Dim symbolName As String = ""
                If symRef.IsDynamicBlock Then
                    Dim btr2 As BlockTableRecord = CType(acTrans.GetObject(symRef.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    symbolName = btr2.Name
                Else
                    symbolName = symRef.Name
                End If
                If symbolName.ToUpperInvariant = SymbolPortBlockName Then
                    Dim Port As New Collection
                    Dim acAttColl2 As AttributeCollection = symRef.AttributeCollection
                    For Each acObjId As ObjectId In acAttColl2
                        Dim acAttRef2 As AttributeReference = CType(acTrans.GetObject(acObjId, OpenMode.ForRead), AttributeReference)
                        If acAttRef2.Tag.ToUpperInvariant = SymbolPortNameTag Then
                            PortCounter = PortCounter + 1
                            ' btName and bInternalName are declared outside the loop, so they keep
                            ' the values that GetPortNameOfShape last wrote.
                            Call GetPortNameOfShape(acTrans, acAttRef2, btName, bInternalName)
                            If btName <> String.Empty Then
                                ' A port counts as free only when its label is not empty and oNet
                                ' reports it unconnected for this symbol; keys already in
                                ' FreePortColl are not collected again.
                                If Not oNet.IsSymbolPortConnected(blkRef, symRef) Then
                                    If Not FreePortColl.Contains(id & "-" & btName) Then
                                        PortColl.Add(id & "-" & btName)
                                    End If
                                End If
                            End If
                            ' Joined with '|', so ports "A" and "B" give "A|B"; an empty label
                            ' that follows a non-empty one still adds a separator.
                            If PortNames = String.Empty Then
                                PortNames = btName
                            Else
                                PortNames = PortNames & "|" & btName
                            End If
                            If PortInternalNames = String.Empty Then
                                PortInternalNames = bInternalName
                            Else
                                PortInternalNames = PortInternalNames & "|" & bInternalName
                            End If

                            ' Non-numeric internal names are counted only once the joined string
                            ' is non-empty; IsNumeric decides, so "12" counts as numeric and "P"
                            ' does not.
                            If PortInternalNames <> String.Empty Then
                                If Not IsNumeric(bInternalName) Then
                                    PortWithNoNumCounter = PortWithNoNumCounter + 1
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Loop
        If PortColl.Count > 0 Then
            ' For components, each free key is added to FreePortColl; for a port symbol, only its
            ' bare id is added, and only when exactly two of its ports are free.
            If Not IsPortSymbol Then
                For Each Port As String In PortColl
                    FreePortColl.Add(Port)
                Next
            Else
                If PortColl.Count = 2 Then
                    FreePortColl.Add(id)
                End If
            End If
        End If
        If PortWithNoNumCounter > 1 Or PortWithNoNumCounter = PortCounter Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the label and internal name of a PORT_NAME attribute; both are the attribute text
    ''' unless DualPortName extended data changes the internal name.
    ''' </summary>
    Private Sub GetPortNameOfShape(ByVal oTrans As Transaction, ByVal oattref As AttributeReference, _
                                       ByRef oPortName As String, ByRef oPortInternalName As String)
        Dim PortName As Double
        ' An AutoCAD runtime exception leaves oPortName and oPortInternalName as they were, so the
        ' caller keeps their earlier values.
        Try
            Dim TagID As String = CType(oattref, DBText).TextString
            Dim OldID As String
            ' Opened for write even on a locked layer, so a locked port label is still read.
            oTrans.GetObject(oattref.ObjectId, OpenMode.ForWrite, False, True)
            Dim rbOldPageIdText As ResultBuffer = oattref.GetXDataForApplication("DualPortName")

            If rbOldPageIdText IsNot Nothing Then
                OldID = ""
                Dim PortID As String = ""
                Dim i As Integer = 0
                ' The first value is the application name and is skipped. The second is read as an
                ' alternative id, the third into OldID, and the fourth is parsed as an integer.
                For Each oTypedVal As TypedValue In rbOldPageIdText
                    If i = 1 Then
                        PortID = oTypedVal.Value.ToString
                    ElseIf i = 2 Then
                        OldID = oTypedVal.Value.ToString
                    ElseIf i = 3 Then
                        PortName = Integer.Parse(oTypedVal.Value.ToString)
                    End If
                    i = i + 1
                Next
                oPortName = TagID
                oPortInternalName = TagID
                ' The internal name switches to the alternative id only when the fourth value
                ' equals 3; the visible label always stays the attribute text.
                If PortName = 3 Then
                    oPortInternalName = PortID
                End If
            Else
                oPortName = TagID
                oPortInternalName = TagID
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the network description stored on the block as extended data under AppName. Binary
    ''' chunks are converted with ByteArrayToStr and joined in order, then parsed as XML and
    ''' returned re-serialised. Returns an empty string when the block has no such data or the
    ''' joined text is not valid XML.
    ''' </summary>
    Public Function GetNetInfo(ByVal acTrans As Transaction, ByVal blkRef As BlockReference) As String
        Dim rb As ResultBuffer = blkRef.GetXDataForApplication(AppName)
        If rb Is Nothing Then
            Return String.Empty
        Else
            Dim NetSt As String = String.Empty
            For Each tv As TypedValue In rb
                ' Only binary chunks carry the XML; other typed values, such as the application
                ' name entry, are ignored.
                If tv.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    NetSt = NetSt & ByteArrayToStr(CType(tv.Value, Byte()))
                End If
            Next
            Try
                ' Parsing both checks and normalises the text; XDocument.ToString leaves out any
                ' XML declaration.
                Dim XMLDoc As XDocument = XDocument.Parse(NetSt)
                Return XMLDoc.ToString
            Catch ex As System.Exception
                Return String.Empty
            End Try
        End If
    End Function
    ''' <summary>
    ''' Returns the DesignFlow value of the port's design data, or an empty string when that
    ''' property is absent.
    ''' </summary>
    Public Function GetExtPortFlowInfo(ByVal acTrans As Transaction, ByVal blkRef As BlockReference, ByVal Port As HyDrawSystem.Port) As String
        Dim PortFlow As String = String.Empty
        If Port.DesignData.PropertyExists("DesignFlow") Then
            PortFlow = Port.DesignData.Item("DesignFlow").Value
        End If
        Return PortFlow
    End Function
End Class
