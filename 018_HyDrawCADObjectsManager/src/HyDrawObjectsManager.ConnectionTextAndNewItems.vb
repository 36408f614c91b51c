' Keeps connection display text in step after connection lines are copied, and loads new or
' replaced drawing entities into the in-memory active system. UpdateTextOfConnection takes one of
' two routes. For envelopes it re-tags each display text found in the given id collection. For
' other connections it rebuilds the text through CopyConDisplayText and then erases copied
' entities that carry "HyDrawConText" xdata. GetInternalNameofText and GetStrFromBuffer rebuild an
' XML string from binary xdata chunks. AddNewItemsToActiveHyDrawSystem removes any item with the
' same handle, reads the entity into a typed item, optionally numbers it, adds it to the matching
' collection, and puts the removed item back if anything fails.
Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDrawCAD2021_Utility
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawSystem
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections
Imports RenneRo
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Security.Cryptography
Imports Autodesk.AutoCAD.Runtime

Partial Public Class HyDrawObjectsManager
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

#Region "Declare Module Level Variables"


#End Region

    ''' <summary>
    ''' oColl holds the ids of the entities that were just created. Only display texts whose ids are
    ''' in oColl are rebound to oConn, so texts that still belong to other lines are left alone.
    ''' </summary>
    Private Sub UpdateTextOfConnection(ByVal acTrans As Transaction, ByVal oConn As Polyline,
                                    ByVal oColl As ObjectIdCollection, ByVal oSymbolProperty As SymbolProperty,
                                    ByVal oConProp As ConnectionProperties)

        If oSymbolProperty.IsEnvelope(oConn) Then

            Dim oEnvHandleCol As Collection
            oEnvHandleCol = oSymbolProperty.GetEnvDisplayTextHandles(oConn)

            For Each TextHandle As String In oEnvHandleCol
                Dim oID As ObjectId = GetObjectIDFromHandle(TextHandle)
                If oColl.Contains(oID) Then
                    If Not oID.IsNull And Not oID.IsErased Then
                        ' Opened for write because AddEnvXdataToDisplayText writes xdata onto the
                        ' text. If the handle resolves to something other than a DBText, the
                        ' implicit conversion throws.
                        Dim oText As DBText = acTrans.GetObject(oID, OpenMode.ForWrite)
                        ' The owner is written as the decimal string of the handle value. For
                        ' example, handle hex 2A becomes "42", the same key form that
                        ' AddNewItemsToActiveHyDrawSystem uses with CStr.
                        oSymbolProperty.AddEnvXdataToDisplayText(ActiveDWGDocument, acTrans, oText, oConn.Handle.Value.ToString)
                        ' Gives the name of the first attribute on the line's DisplayText XML
                        ' element, or an empty string when there is none.
                        Dim oInternaltagName As String = GetInternalNameofText(oConn)
                        oSymbolProperty.AddEnvelopeDisplayTextHandle(oConn, oInternaltagName, TextHandle)
                        oText.Dispose()
                    End If
                End If
            Next

        Else

            ' The text is rebuilt first. The erase pass then removes every entity in oColl that
            ' carries the "HyDrawConText" xdata application, whether or not it was used here.
            Call CopyConDisplayText(oConn, acTrans)
            Call DeleteCopiedDisplayTextConLine(acTrans, oColl)

        End If

    End Sub

    ''' <summary>
    ''' Acts only on entities in model space; anything else returns without a change. oEntity must
    ''' be a Polyline at run time because it is passed to methods that take Polyline.
    ''' </summary>
    Private Sub CopyConDisplayText(ByVal oEntity As Entity, ByVal acTrans As Transaction)
        Dim oLineSpace As Double = 0.5

        If oEntity.BlockName.Equals("*Model_Space") Then

            Dim oConProp As New ConnectionProperties(ActiveDWGDocument)

            ' The connection stores the handle of its display text. A blank handle leaves the id
            ' Null, which sends the call down the old-layout path.
            Dim spaceHandleForText As String = oConProp.GetHandleOfDisplayText(oEntity)
            Dim oIdfordispText As ObjectId = ObjectId.Null
            If Not (spaceHandleForText.Trim = String.Empty) Then
                oIdfordispText = GetObjectIDFromHandle(spaceHandleForText)
            End If

            ' A Null id means there is no new-style link to a display text, so the older handle
            ' collection is used instead.
            If oIdfordispText.IsNull Then
                Call CopyOldConnectionDisplayText(oEntity, acTrans, oConProp)
            Else

                Try

                    Dim acLineIdInner As ObjectId
                    ' The display text records the line it belongs to. That line becomes the
                    ' source whose label value and visible xdata CopyDispText copies onto oEntity.
                    acLineIdInner = GetObjectIDFromHandle(oConProp.GetLineHandleOfDispText(oIdfordispText, acTrans))
                    Dim oLineCopy As Polyline = acTrans.GetObject(acLineIdInner, OpenMode.ForRead)
                    CopyDispText(oLineCopy, oEntity, acTrans, oConProp)

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try

            End If

            ' Runs on both paths, so the active system is refreshed for every model-space entity,
            ' even after a swallowed AutoCAD exception.
            UpdateActiveHyDrawSystem(oEntity.ObjectId)

        End If

    End Sub

    ''' <summary>
    ''' Each object is opened for read and upgraded to write only when it will be erased. Erased ids
    ''' are skipped because GetObject throws on an erased object unless it is asked to open erased
    ''' ones.
    ''' </summary>
    Private Sub DeleteCopiedDisplayTextConLine(ByVal acTrans As Transaction, ByVal oColl As ObjectIdCollection)

        For Each id As ObjectId In oColl
            If Not id.IsErased Then
                Dim PolyLineCopied As Entity = acTrans.GetObject(id, OpenMode.ForRead)
                Dim oBuffer As ResultBuffer = PolyLineCopied.GetXDataForApplication("HyDrawConText")
                If Not oBuffer Is Nothing Then
                    PolyLineCopied.UpgradeOpen()
                    PolyLineCopied.Erase()
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' The steps run in a fixed order. First the handles on NewLine are cleared and the ItemID
    ''' label is shown. Only then is NewLine's display text handle read, so it picks up whatever
    ''' text ShowLabelValue linked. Any exception drops the remaining steps, and the earlier ones
    ''' are not rolled back.
    ''' </summary>
    Private Sub CopyDispText(ByVal CopiedLine As Polyline, ByVal NewLine As Polyline, ByVal acTrans As Transaction, ByVal oConnection As ConnectionProperties)

        Try

            oConnection.RemoveAllDisplayTextHandlesFromLine(NewLine)

#Region "Copy Display text Value"

            ' The label value is the "ItemID" property in the "InternalProperties" group of the
            ' source line.
            Dim DispText_Value As String = oConnection.GetPropValue(acTrans, CopiedLine, "ItemID", "InternalProperties")
            oConnection.ShowLabelValue(NewLine.ObjectId, DispText_Value)

#End Region

#Region "Copy the visible XDATA"

            Dim TextHandle As String = oConnection.GetHandleOfDisplayText(CopiedLine)
            Dim TextId As ObjectId = GetObjectIDFromHandle(TextHandle)

            ' The source text is read-only here; only its "HyDrawConTextVisible" xdata is taken.
            Dim DispText As MText = acTrans.GetObject(TextId, OpenMode.ForRead)
            Dim oBuffer As ResultBuffer = DispText.GetXDataForApplication("HyDrawConTextVisible")

            ' Reused variables now point at NewLine's own text. This must come after
            ' ShowLabelValue above.
            TextHandle = oConnection.GetHandleOfDisplayText(NewLine)
            TextId = GetObjectIDFromHandle(TextHandle)

            Dim NewDispText As MText = acTrans.GetObject(TextId, OpenMode.ForWrite)
            ' Writes the source's "HyDrawConTextVisible" entries onto the new text so the new
            ' label keeps the same visibility data.
            NewDispText.XData = oBuffer

#End Region

            ' The refresh comes last so the redrawn text reflects both the new value and the
            ' copied xdata.
            oConnection.RefreshDisplayText(NewLine.ObjectId)

        Catch ex As System.Exception

        End Try


    End Sub

    ''' <summary>
    ''' Older layout. VB Collection indexes from 1, so Item(1) is the first stored text handle. That
    ''' text names its own line, and that line is refreshed after Conline. An empty collection does
    ''' nothing.
    ''' </summary>
    Private Sub CopyOldConnectionDisplayText(ByVal Conline As Polyline, ByVal acTrans As Transaction, ByVal oconProp As ConnectionProperties)

        Try

            Dim oColl As Collection = oconProp.GetDisplayTextHandlesOld(Conline)
            If oColl.Count > 0 Then
                oconProp.RefreshDisplayText(Conline.ObjectId)
                Dim oText As DBText = acTrans.GetObject(GetObjectIDFromHandle(oColl.Item(1)), OpenMode.ForRead)
                Dim oId As ObjectId = GetObjectIDFromHandle(oconProp.GetLineHandleOfDispTextOLD(oText))
                oconProp.RefreshDisplayText(oId)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reads XML from the line's "VESTHyDrawEnv" xdata and returns the name of the first attribute
    ''' of the first DisplayText element. For example, &lt;Root&gt;&lt;DisplayText
    ''' Tag1="a"/&gt;&lt;/Root&gt; gives "Tag1". Missing xdata, a missing element, an element
    ''' without attributes, or unparsable XML all give an empty string.
    ''' </summary>
    Private Function GetInternalNameofText(ByVal acEnt As Polyline) As String

        Dim oCol As New Collection

        Try

            Dim oEnvBuffer As ResultBuffer
            oEnvBuffer = acEnt.GetXDataForApplication("VESTHyDrawEnv")
            If Not oEnvBuffer Is Nothing Then
                Dim str As String
                str = GetStrFromBuffer(oEnvBuffer)
                Dim Xdoc As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Parse(str)
                Dim mainNode As System.Xml.Linq.XElement
                ' Indexing the sequence with (0) yields Nothing when no DisplayText element
                ' exists, which the next line checks.
                mainNode = Xdoc.Descendants("DisplayText")(0)

                If mainNode Is Nothing Then Return String.Empty
                If mainNode.Attributes.Count > 0 Then Return mainNode.Attributes.ElementAt(0).Name.ToString
            End If
        Catch
        End Try

        Return String.Empty

    End Function

    ''' <summary>
    ''' Joins every binary-chunk (DXF 1004) entry, in order, into one byte array and converts it
    ''' with ByteArrayToStr. Other entries are ignored. A null buffer or one with no chunks returns
    ''' an empty string.
    ''' </summary>
    Friend Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String

        If myResBuffer Is Nothing Then Return String.Empty

        Dim Asscii() As Byte
        Dim index As Integer = 1
        Dim end_index As Integer
        Dim start_index As Integer
        Dim ArrayTemp() As Byte


        Asscii = Nothing
        Dim StrText As String = String.Empty

        For Each tv As TypedValue In myResBuffer
            Try
                If tv.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    ArrayTemp = tv.Value
                    ' index only marks the first chunk. Each later chunk starts at the current
                    ' array length. For example, chunks of 3 and 2 bytes are placed at 0–2 and
                    ' then 3–4, giving a 5-byte array.
                    If (index = 1) Then
                        start_index = 0
                        index = 2
                    Else
                        start_index = Asscii.Length
                        index = index + 1
                    End If

                    end_index = start_index + ArrayTemp.Length - 1
                    ' ReDim Preserve grows the array to end_index + 1 elements and keeps the bytes
                    ' already copied.
                    ReDim Preserve Asscii(end_index)
                    ArrayTemp.CopyTo(Asscii, start_index)
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
        Next

        If Not IsNothing(Asscii) Then
            StrText = ByteArrayToStr(Asscii)
        End If

        Return StrText

    End Function

    ''' <summary>
    ''' Rebuilds the accessory list from the drawing. Clearing first means accessories that no
    ''' longer exist in the drawing do not remain in memory.
    ''' </summary>
    Public Shared Sub UpdateSystemAccessoriesInHyDrawSystemInObjectsManager()

        Dim oSymbolProp As New SymbolProperty(ActiveDWGDocument)
        ActiveHydrawSystem.Accessories.RemoveAll()
        oSymbolProp.ReadSystemAccessory(ActiveHydrawSystem)
        oSymbolProp = Nothing

    End Sub

    ''' <summary>
    ''' Called once per symbol entity. Because the old item with the same handle is removed first,
    ''' reading a symbol again replaces its entry instead of adding a duplicate.
    ''' </summary>
    Private Sub AddNewItemsToActiveHyDrawSystem(ByVal SymbolID As ObjectId, ByVal AssignITemID As Boolean,
                                                ByVal ISOPrefix As String, ByVal drgSetting As Settings,
                                                ByVal ModelCodeItemIDCol As Collection, ByVal ModelCodeItemCountListCol As Collection,
                                                ByVal SymbolProp As SymbolProperty, ByVal ConnectionProp As ConnectionProperties)

        If SymbolID.IsNull Then Exit Sub

        ' Items are keyed by the decimal string of the entity handle value.
        Dim ReplacedItem As Object = ActiveHydrawSystem.GetItembyID(CStr(SymbolID.Handle.Value))
        If ReplacedItem IsNot Nothing Then
            ActiveHydrawSystem.RemoveItembyID(CStr(SymbolID.Handle.Value))
        End If

        Dim oItemIDObjDetails As New ItemIDObjectDetails()

        Dim ISOPrefixValue As String = ISOPrefix
        Dim oCategoryValue As String = String.Empty


        ' Runs in its own transaction, which is committed only if every step succeeds. Any
        ' exception aborts it, puts back the item it replaced and is shown on the command line.
        Dim acTrans As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction

        Try

            Dim oEntity As Entity = acTrans.GetObject(SymbolID, OpenMode.ForRead)
            Dim itemidclass As New ItemIDUtility(ActiveDWGDocument, ActiveHydrawSystem)
            ' The numbering helper is told whether a command is running, the same flag this class
            ' holds.
            itemidclass.CommandInProgress = CommandInProgress

            ' For valid symbols the order of checks decides the type. None-component symbols are
            ' skipped. Then a component type of "PORT" (any case) comes before the envelope test,
            ' then connectors, and everything else is treated as a plain component.
            If SymbolProp.IsValidSymbol(oEntity) Then

                ' Set only on this branch. Entities read through the invalid-symbol branch below
                ' do not set it.
                ActiveSystemUpdated = True

                Dim ComponentType As String = SymbolProp.GetComponentType(oEntity)

                ''''''''''''''''''may be when none component is added in sketch tool -it does not
                ''''''''''''''''''come through else part so code could be added
                If Not SymbolProp.IsNoneComponentSymbol(oEntity) Then

                    If ComponentType.ToUpperInvariant = "PORT" Then

                        Dim oPort As New Port()
                        SymbolProp.ReadData(oEntity, oPort)

                        ' CompInModel is declared without a value, so it starts at 0 when passed
                        ' to the numbering call.
                        Dim SymbNum As String = oPort.Symbol.ItemID.Value
                        Dim CompInModel As Integer

                        If drgSetting.AutomaticNumbering Then
                            If AssignITemID Then
                                If oPort.Accessories.Count > 0 Then
                                    ' Ports never get an item ID of their own; only their
                                    ' accessories are numbered. The parent flag is False and the
                                    ' model code is empty.
                                    itemidclass.AssignNewItemIDToAccessories(oPort.Accessories, ISOPrefixValue, False, String.Empty, CompInModel, SymbNum, drgSetting, SymbolID, False)
                                End If
                            End If
                        End If

                        ActiveHydrawSystem.Ports.Add(oPort)

                    ElseIf SymbolProp.IsEnvelope(oEntity) Then

                        Dim oEnvelope As New Envelope()
                        SymbolProp.ReadData(oEntity, oEnvelope)

                        Dim SymbNum As String
                        Dim CompInModel As Integer

                        If drgSetting.AutomaticNumbering Then
                            If AssignITemID Then

                                '''''''''''Add Component Item ID
                                Dim Process As Boolean = False
                                ' The component ID is assigned only when the envelope is in the
                                ' parts list. With GroupByComponentCode, the prefix becomes the
                                ' component code. Because ISOPrefixValue is a local, that prefix
                                ' is also used for the accessories below.
                                If CType(oEnvelope.InternalProperties.Item("IncludedinPartsList").Value, Boolean) Then
                                    If drgSetting.GroupByComponentCode Then
                                        ISOPrefixValue = oEnvelope.InternalProperties.Item("ComponentCode").Value
                                    End If
                                    itemidclass.AssignNewItemIDToComponent(oEnvelope, True, ISOPrefixValue, drgSetting, SymbolID, CompInModel, String.Empty)
                                    SymbNum = oEnvelope.Symbol.ItemID.Value.ToString()
                                    ' Process tells accessory numbering that the parent was
                                    ' numbered in this same pass.
                                    Process = True
                                End If

                                '''''''''''Add Accessories Item ID
                                If oEnvelope.Accessories.Count > 0 Then
                                    ' Read after the component assignment, so accessories receive
                                    ' the number just given to the envelope.
                                    SymbNum = oEnvelope.Symbol.ItemID.Value.ToString()
                                    ' If the flag property is absent, the accessories are numbered
                                    ' anyway. If it is present and False, they are skipped.
                                    If oEnvelope.InternalProperties.PropertyExists("IncludedAccessoriesinPartsList") Then
                                        If CType(oEnvelope.InternalProperties.Item("IncludedAccessoriesinPartsList").Value, Boolean) Then
                                            itemidclass.AssignNewItemIDToAccessories(oEnvelope.Accessories, ISOPrefixValue, Process,
                                                                                     oEnvelope.ModelData.Item("ModelCode").Value, CompInModel, SymbNum, drgSetting, SymbolID, False)
                                        End If
                                    Else
                                        itemidclass.AssignNewItemIDToAccessories(oEnvelope.Accessories, ISOPrefixValue, Process,
                                                                                 oEnvelope.ModelData.Item("ModelCode").Value, CompInModel, SymbNum, drgSetting, SymbolID, False)
                                    End If
                                End If
                                ' The envelope is added on every path, numbered or not.
                                ActiveHydrawSystem.Envelopes.Add(oEnvelope)
                            Else
                                ActiveHydrawSystem.Envelopes.Add(oEnvelope)
                            End If
                        Else
                            ActiveHydrawSystem.Envelopes.Add(oEnvelope)
                        End If

                    ElseIf SymbolProp.IsHyDrawConnector(oEntity) Then

                        Dim oConn As New HyDrawSystem.Connection()
                        ConnectionProp.ReadData(CType(oEntity, Polyline), oConn)
                        Dim CompInModel As Integer

                        If drgSetting.AutomaticNumbering Then
                            If AssignITemID Then
                                If oConn.Accessories.Count > 0 Then
                                    ' Connections have no item ID of their own. Only accessories
                                    ' are numbered, with an empty symbol number and no parent
                                    ' flag.
                                    itemidclass.AssignNewItemIDToAccessories(oConn.Accessories, ISOPrefixValue, False, String.Empty, CompInModel, "", drgSetting, SymbolID, False)
                                End If
                            End If
                        End If
                        ActiveHydrawSystem.Connections.Add(oConn)

                    Else '''''''''''''Component
                        Dim oComponent As New Component()
                        SymbolProp.ReadData(oEntity, oComponent)

                        Dim SymbNum As String
                        Dim CompInModel As Integer

                        If drgSetting.AutomaticNumbering Then
                            If AssignITemID Then

                                '''''''''''''Assign NewItemid for hose component
                                Dim Process As Boolean = False
                                If CType(oComponent.InternalProperties.Item("IncludedinPartsList").Value, Boolean) Then
                                    ' A hose gets a hose-specific ID unless the settings say it
                                    ' should share the component's ID. Either way Process becomes
                                    ' True for the accessories.
                                    If CommonFunctions.IsHoseTypeComponent(oComponent) And drgSetting.HoseItemIDSameAsComponent = False Then
                                        itemidclass.AssignNewItemIDToHose(oComponent, drgSetting, SymbolID)
                                    Else
                                        If drgSetting.GroupByComponentCode Then
                                            ISOPrefixValue = oComponent.InternalProperties.Item("ComponentCode").Value
                                        End If
                                        itemidclass.AssignNewItemIDToComponent(oComponent, False, ISOPrefixValue, drgSetting, SymbolID, CompInModel, String.Empty)
                                    End If
                                    Process = True
                                End If

                                '''''''''''Add Accessories Item ID
                                If oComponent.Accessories.Count > 0 Then
                                    ' Read after numbering, so accessories are tied to the
                                    ' component's current ID.
                                    SymbNum = oComponent.Symbol.ItemID.Value.ToString()
                                    If oComponent.InternalProperties.PropertyExists("IncludedAccessoriesinPartsList") Then
                                        If CType(oComponent.InternalProperties.Item("IncludedAccessoriesinPartsList").Value, Boolean) Then
                                            itemidclass.AssignNewItemIDToAccessories(oComponent.Accessories, ISOPrefixValue, Process,
                                                                                     oComponent.ModelData.Item("ModelCode").Value, CompInModel, SymbNum, drgSetting, SymbolID, False)
                                        End If
                                    Else
                                        itemidclass.AssignNewItemIDToAccessories(oComponent.Accessories, ISOPrefixValue, Process,
                                                                                 oComponent.ModelData.Item("ModelCode").Value, CompInModel, SymbNum, drgSetting, SymbolID, False)
                                    End If
                                    ' Among the item types, only components write their numbered
                                    ' accessories back onto the drawing entity.
                                    SymbolProp.SaveAccessories(oEntity, oComponent.Accessories)
                                End If
                            End If
                        End If
                        ActiveHydrawSystem.Components.Add(oComponent)
                    End If
                End If

            Else

                '''''''''''''if connector is not added in sketch tool - it update grid and cannot
                '''''''''''''read current object


                If SymbolProp.IsHyDrawConnector(oEntity) Then

                    Dim oConn As New HyDrawSystem.Connection()
                    ConnectionProp.ReadData(CType(oEntity, Polyline), oConn)
                    Dim CompInModel As Integer

                    If drgSetting.AutomaticNumbering Then
                        If AssignITemID Then
                            If oConn.Accessories.Count > 0 Then
                                itemidclass.AssignNewItemIDToAccessories(oConn.Accessories, ISOPrefixValue, False, String.Empty, CompInModel, "", drgSetting, SymbolID, False)
                            End If
                        End If
                    End If
                    ActiveHydrawSystem.Connections.Add(oConn)

                ElseIf SymbolProp.IsEnvelope(oEntity) Then

                    Dim oEnvelope As New Envelope()
                    SymbolProp.ReadData(oEntity, oEnvelope)

                    Dim SymbNum As String
                    Dim CompInModel As Integer

                    If drgSetting.AutomaticNumbering Then
                        If AssignITemID Then

                            '''''''''''Add Component Item ID
                            Dim Process As Boolean = False
                            If CType(oEnvelope.InternalProperties.Item("IncludedinPartsList").Value, Boolean) Then
                                If drgSetting.GroupByComponentCode Then
                                    ISOPrefixValue = oEnvelope.InternalProperties.Item("ComponentCode").Value
                                End If
                                itemidclass.AssignNewItemIDToComponent(oEnvelope, True, ISOPrefixValue, drgSetting, SymbolID, CompInModel, String.Empty)
                                Process = True
                            End If

                            '''''''''''Add Accessories Item ID
                            If oEnvelope.Accessories.Count > 0 Then
                                ' Unlike the valid-symbol branch, SymbNum is set only here, so it
                                ' is always read after any component numbering above.
                                SymbNum = oEnvelope.Symbol.ItemID.Value.ToString()
                                If oEnvelope.InternalProperties.PropertyExists("IncludedAccessoriesinPartsList") Then
                                    If CType(oEnvelope.InternalProperties.Item("IncludedAccessoriesinPartsList").Value, Boolean) Then
                                        itemidclass.AssignNewItemIDToAccessories(oEnvelope.Accessories, ISOPrefixValue, Process,
                                                                                 oEnvelope.ModelData.Item("ModelCode").Value, CompInModel, SymbNum, drgSetting, SymbolID, False)
                                    End If
                                Else
                                    itemidclass.AssignNewItemIDToAccessories(oEnvelope.Accessories, ISOPrefixValue, Process,
                                                                                     oEnvelope.ModelData.Item("ModelCode").Value, CompInModel, SymbNum, drgSetting, SymbolID, False)
                                End If
                            End If
                        End If
                    End If
                    ActiveHydrawSystem.Envelopes.Add(oEnvelope)

                End If

            End If

            ' The commit is reached only after the item has been added to its collection.
            acTrans.Commit()

        Catch ex As System.Exception
            ' The replaced item is returned to the collection that matches its runtime type.
            ' Components are the fallback for any other non-null item, which mirrors the type
            ' dispatch above.
            acTrans.Abort()
            If TypeOf ReplacedItem Is Port Then
                ActiveHydrawSystem.Ports.Add(ReplacedItem)
            ElseIf TypeOf ReplacedItem Is Envelope Then
                ActiveHydrawSystem.Envelopes.Add(ReplacedItem)
            ElseIf TypeOf ReplacedItem Is HyDrawSystem.Connection Then
                ActiveHydrawSystem.Connections.Add(ReplacedItem)
            ElseIf ReplacedItem IsNot Nothing Then
                ActiveHydrawSystem.Components.Add(ReplacedItem)
            End If
            ' The line feed keeps the message from running onto the current command-line text.
            ActiveDWGDocument.Editor.WriteMessage(vbLf & ex.Message)
        Finally
            ' Disposed after either commit or abort, so the transaction is always ended.
            acTrans.Dispose()
        End Try

    End Sub

End Class
