Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_Connections

Friend Class ItemIDUtility

    ''' <summary>
    ''' Document used to turn handle text into ObjectIds, to open the transaction that saves
    ''' relabelled accessories, and to read and save custom IDs through CUtility; each
    ''' SymbolProperty is built on it as well.
    ''' </summary>
    Dim acDocument As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' Model whose components, envelopes, system accessories, ports and connections are scanned for
    ''' IDs in use, and whose entries receive the new and relabelled IDs.
    ''' </summary>
    Dim oHydrawSystem As HyDrawSystem.HyDSystem
    ''' <summary>
    ''' Handed to the SymbolProperty that AssignNewItemIDToAccessories creates; nothing else in this
    ''' class reads it.
    ''' </summary>
    Public CommandInProgress As String = ""
    ''' <summary>
    ''' When True, the per-component accessory scan in
    ''' GetNewItemIDSeqNumAndCountForCompSubItemAccessory skips every existing accessory, so the
    ''' number comes from the exclusion list alone, or is 1 when that list is empty.
    ''' </summary>
    Public IsReplaceAccessories As Boolean = False

    ''' <summary>
    ''' Both references are stored as given for the later calls to use; neither is checked for
    ''' Nothing here.
    ''' </summary>
    Public Sub New(ByRef ActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document,
                   ByRef ActiveHyDrawSystem As HyDrawSystem.HyDSystem)
        acDocument = ActiveDocument
        oHydrawSystem = ActiveHyDrawSystem
    End Sub

    ''' <summary>
    ''' Returns the new ID for CompBase without writing it to CompBase or its symbol, so the caller
    ''' must store it; SymbolID is not read. With UpdateEquivalentCompItemID set, an existing item
    ''' with the same model code and no count, found by the scan, has its label and model entry
    ''' changed to its first-count ID here. CompItemIDSeqNum receives the chosen sequence number,
    ''' and CompCodeISOPrefix may gain a trailing dot.
    ''' </summary>
    Public Function GetNewItemIDForComponent(ByRef CompBase As HyDrawSystem.ComponentBase,
                             isEnvelope As Boolean, UpdateEquivalentCompItemID As Boolean,
                             ByRef CompCodeISOPrefix As String,
                             drgSetting As HyDrawCAD2021_Utility.Settings,
                             SymbolID As ObjectId, Optional ByRef CompItemIDSeqNum As Integer = 0) As String
        Dim Result As String = String.Empty
        ' Custom style takes the next ID from CUtility.GetNewItemID and does not save it as last
        ' used here; the Assign methods below do that.
        If drgSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kCustomStyle Then
            Result = HyDrawCAD2021_Utility.CUtility.GetNewItemID(acDocument)
        Else
            If drgSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kISOStyle Then
                ' Under ISO style a non-empty prefix is made to end in a dot, so "P" becomes "P."
                ' and the IDs built from it read "P.12". Because the parameter is ByRef, the
                ' caller's prefix changes as well. An empty prefix is left empty.
                If Not CompCodeISOPrefix.EndsWith(".") And CompCodeISOPrefix <> String.Empty Then CompCodeISOPrefix += "."
            End If
            Dim itemIDObj As New ItemIDObjectDetails

            ' An empty exclusion list means no sequence number is held back beyond those the scan
            ' finds in the model.
            Dim CompItemIDSortedList As SortedList = New SortedList
            Dim countList As SortedList
            Dim identicalItemCount As String

            ' ForAccessory is False, so accessory IDs still feed the used-number list, but only
            ' components and envelopes can come back as the identical item. countList and
            ' identicalItemCount are filled as by-products and not read afterwards.
            Result = GetItemIDForNewItem(CompBase.ModelData("ModelCode").Value, drgSetting, CompCodeISOPrefix,
                                         False, False, "", itemIDObj, countList, CompItemIDSeqNum, identicalItemCount, CompItemIDSortedList)

            ' A non-null ObjectID means the scan found an existing item with the new item's model
            ' code whose ID had no count. itemIDObj.ItemID already holds its relabelled ID: for
            ' example "P5-1" while the new item gets "P5-2", under kOption2 or kOption3 with a
            ' dash separator.
            If Not itemIDObj.ObjectID.IsNull And UpdateEquivalentCompItemID Then
                Dim newSymbolProp As New HyDrawCAD_InsertSymbol.SymbolProperty(acDocument)
                If isEnvelope Then
                    newSymbolProp.UpdateEnvelopeDisplayText(itemIDObj.ObjectID, "ItemID", itemIDObj.ItemID)
                    ' The model entry is found by itemIDObj.Handle, which the scan filled from
                    ' that item's Symbol.ShapeID.
                    oHydrawSystem.Envelopes.ItembyNameID(itemIDObj.Handle).Symbol.ItemID.Value = itemIDObj.ItemID
                Else
                    newSymbolProp.UpadateItemID(itemIDObj.ObjectID, itemIDObj.ItemID)

                    oHydrawSystem.Components.ItembyNameID(itemIDObj.Handle).Symbol.ItemID.Value = itemIDObj.ItemID
                End If
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Numbers a hose with the hose settings: its own prefix, start value, separator, count style
    ''' and grouping flag, with the scan limited to hose-type components. The new ID is written to
    ''' the symbol SymbolID and to oComp. An existing identical hose without a count is relabelled
    ''' with the first count.
    ''' </summary>
    Public Sub AssignNewItemIDToHose(ByRef oComp As HyDrawSystem.Component,
                             drgSetting As HyDrawCAD2021_Utility.Settings,
                             SymbolID As ObjectId)
        Dim newSymbolProp As New HyDrawCAD_InsertSymbol.SymbolProperty(acDocument)
        Dim HOSEIDPrefix As String = drgSetting.HoseItemIDPrefix

        Dim ItemID As String = String.Empty
        Dim itemIDObj As New ItemIDObjectDetails
        Dim ItemCountList As SortedList
        Dim ItemIDCount As String
        ' SeqNumToExclude stays 0, so no number is held back ahead of the scan.
        Dim CompItemIDSeqNum, SeqNumToExclude As Integer

        ' Example: prefix "H", hoses "H1" and "H3" in the model and no identical match give the
        ' used list {1, 3}. Since 3 is not 1 + 1, the search looks for the gap, finds 2, and the
        ' hose becomes "H2".
        ItemID = GetItemIDForNewHose(oComp.ModelData("ModelCode").Value, drgSetting, HOSEIDPrefix, itemIDObj, ItemCountList, CompItemIDSeqNum, ItemIDCount, SeqNumToExclude)

        newSymbolProp.UpadateItemID(SymbolID, ItemID)
        oComp.Symbol.ItemID.Value = ItemID
        ' Set when a hose with the same model code had no count yet. With alphabetic hose counts
        ' and no hose separator, "H5" is relabelled "H5A" here while the new hose is "H5B".
        If Not itemIDObj.ObjectID.IsNull Then
            newSymbolProp.UpadateItemID(itemIDObj.ObjectID, itemIDObj.ItemID)
            oHydrawSystem.Components.ItembyNameID(itemIDObj.Handle).Symbol.ItemID.Value = itemIDObj.ItemID
        End If
    End Sub

    ''' <summary>
    ''' Numbers an accessory held directly in oHydrawSystem.Accessories rather than on a symbol, so
    ''' no drawing text is written here. The ID goes to SysAcc and to the model entry with its
    ''' NameID. An identical system accessory is looked up by NameID in SystemAccessories and
    ''' relabelled in both places. CompItemIDSeqNum receives the chosen sequence number.
    ''' </summary>
    Public Sub AssignNewItemIDToSystemAccessory(ByRef SysAcc As HyDrawSystem.Accessory,
                         ByRef CompCodeISOPrefix As String,
                         drgSetting As HyDrawCAD2021_Utility.Settings,
                         ByRef CompItemIDSeqNum As Integer,
                         ByRef SystemAccessories As HyDrawSystem.Accessories)
        Dim newSymbolProp As New HyDrawCAD_InsertSymbol.SymbolProperty(acDocument)
        Dim NewItemID As String = String.Empty
        If drgSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kCustomStyle Then
            ' The custom ID is saved as last used straight after it is assigned.
            NewItemID = HyDrawCAD2021_Utility.CUtility.GetNewItemID(acDocument)
            SysAcc.ItemID.Value = NewItemID
            HyDrawCAD2021_Utility.CUtility.SaveLastItemIDUsed(NewItemID, acDocument)
        Else
            If drgSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kISOStyle Then
                If Not CompCodeISOPrefix.EndsWith(".") And CompCodeISOPrefix <> String.Empty Then CompCodeISOPrefix += "."
            End If
            Dim itemIDObj As New ItemIDObjectDetails

            Dim CompItemIDSortedList As SortedList = New SortedList
            Dim countList As SortedList
            Dim identicalItemCount As String

            ' The empty list means nothing is held back beyond the numbers already used by system
            ' accessories, the only items this scan reads.
            NewItemID = GetItemIDForNewSystemAccessory(SysAcc.ModelData("ModelCode").Value, drgSetting, CompCodeISOPrefix,
                                                       itemIDObj, countList, CompItemIDSeqNum, identicalItemCount, CompItemIDSortedList)
            SysAcc.ItemID.Value = NewItemID
            oHydrawSystem.Accessories(SysAcc.NameID).ItemID.Value = NewItemID
            ' For system accessories the scan stores the identical item's NameID in Handle and
            ' sets no ObjectID. The test is therefore on Handle, and a non-empty Handle is a
            ' NameID to look up.
            If itemIDObj.Handle IsNot Nothing Then
                If itemIDObj.Handle <> String.Empty Then
                    Dim NewSysAcc As HyDrawSystem.Accessory = GetSystemAccessoryFromNameID(itemIDObj.Handle, SystemAccessories)
                    NewSysAcc.ItemID.Value = itemIDObj.ItemID
                    oHydrawSystem.Accessories(itemIDObj.Handle).ItemID.Value = itemIDObj.ItemID
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear search of SystemAccessories that returns the first accessory whose NameID equals the
    ''' text exactly, or Nothing when none matches.
    ''' </summary>
    Private Function GetSystemAccessoryFromNameID(NameID As String, SystemAccessories As HyDrawSystem.Accessories) As HyDrawSystem.Accessory
        For Each SysAcc As HyDrawSystem.Accessory In SystemAccessories
            If SysAcc.NameID = NameID Then
                Return SysAcc
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the ID in stages: the sequence ID, then the No1 suffix, then the choice between it
    ''' and ReplacedItemID. The assembly ID is put in front of the drawing text but not stored in
    ''' CompBase.Symbol.ItemID. An existing identical item found by the scan is relabelled the same
    ''' way. CompItemIDSeqNum receives the sequence number, and CompCodeISOPrefix may gain a
    ''' trailing dot.
    ''' </summary>
    Public Sub AssignNewItemIDToComponent(ByRef CompBase As HyDrawSystem.ComponentBase,
                                          isEnvelope As Boolean,
                                          ByRef CompCodeISOPrefix As String,
                                          drgSetting As HyDrawCAD2021_Utility.Settings,
                                          SymbolID As ObjectId,
                                          ByRef CompItemIDSeqNum As Integer, Optional ByVal ReplacedItemID As String = "")
        Dim newSymbolProp As New HyDrawCAD_InsertSymbol.SymbolProperty(acDocument)
        Dim CompID As String = String.Empty

        If drgSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kCustomStyle Then
            ' Custom style writes the next ID to the symbol and to CompBase and saves it as last
            ' used. The assembly ID, the No1 suffix and ReplacedItemID play no part on this path.
            CompID = HyDrawCAD2021_Utility.CUtility.GetNewItemID(acDocument)
            If isEnvelope Then
                newSymbolProp.UpdateEnvelopeDisplayText(SymbolID, "ItemID", CompID)
            Else
                newSymbolProp.UpadateItemID(SymbolID, CompID)
            End If
            CompBase.Symbol.ItemID.Value = CompID
            HyDrawCAD2021_Utility.CUtility.SaveLastItemIDUsed(CompID, acDocument)
        Else
            If drgSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kISOStyle Then
                If Not CompCodeISOPrefix.EndsWith(".") And CompCodeISOPrefix <> String.Empty Then CompCodeISOPrefix += "."
            End If
            Dim itemIDObj As New ItemIDObjectDetails

            Dim CompItemIDSortedList As SortedList = New SortedList
            Dim countList As SortedList
            Dim identicalItemCount As String

            ' The empty exclusion list leaves the model scan alone to decide which numbers are
            ' taken.
            CompID = GetItemIDForNewItem(CompBase.ModelData("ModelCode").Value, drgSetting, CompCodeISOPrefix,
                                         False, False, "", itemIDObj, countList, CompItemIDSeqNum, identicalItemCount, CompItemIDSortedList)
            'Display Accessory ID As No1 for Device type of component
            If drgSetting.DisplayItemIDAsNo1 = True And CompBase.Accessories.Count > 0 Then
                ' A component with accessories gets a first-item suffix: ID "12" becomes "12-A",
                ' "12.A" or "12A" with alphabetic accessory counts, or "12-1", "12.1" or "121"
                ' with numeric ones. GetCompIDforAccessoryFromCompITemID strips the dash, dot and
                ' letter forms again to get the base for accessory IDs.
                If drgSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then 'Alphabetic count
                    If drgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then 'Separator
                        CompID += "-A"
                    ElseIf drgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then 'Separator
                        CompID += ".A"
                    Else 'Separator
                        CompID += "A"
                    End If
                Else 'Numeric Count
                    If drgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then 'Separator
                        CompID += "-1"
                    ElseIf drgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then 'Separator
                        CompID += ".1"
                    Else 'Separator
                        CompID += "1"
                    End If
                End If
            End If
            ' The replaced ID can win: under kOption3, replacing "5-1" when the new ID is "5-3"
            ' keeps "5-1", because both parse to number 5.
            If ReplacedItemID <> String.Empty Then
                CompID = GetNewIDForReplacedItem(drgSetting, CompID, ReplacedItemID)
            End If
            Dim AssemblyID As String = String.Empty
            ' A symbol without an AssemblyID property is treated as having an empty assembly ID,
            ' so no prefix is shown.
            If CompBase.Symbol.AssemblyID IsNot Nothing Then
                AssemblyID = CompBase.Symbol.AssemblyID.Value
            End If

            Dim CompItemIDText As String
            ' The prefix is display text only. Assembly "A1" and ID "12" show as "A1-12" with the
            ' dot separator and as "A1.12" otherwise, while CompBase.Symbol.ItemID keeps "12".
            If drgSetting.DisplayAssemblyID And AssemblyID <> String.Empty Then
                If drgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                    CompItemIDText = AssemblyID + "-" + CompID
                Else
                    CompItemIDText = AssemblyID + "." + CompID
                End If
                If isEnvelope Then
                    newSymbolProp.UpdateEnvelopeDisplayText(SymbolID, "ItemID", CompItemIDText)
                Else
                    newSymbolProp.UpadateItemID(SymbolID, CompItemIDText)
                End If
                CompBase.Symbol.AssemblyID.Value = AssemblyID
            Else
                If isEnvelope Then
                    newSymbolProp.UpdateEnvelopeDisplayText(SymbolID, "ItemID", CompID)
                Else
                    newSymbolProp.UpadateItemID(SymbolID, CompID)
                End If
            End If
            CompBase.Symbol.ItemID.Value = CompID

            ' The identical item is relabelled with its own assembly ID, read from its envelope or
            ' component entry, not with the new item's.
            If Not itemIDObj.ObjectID.IsNull Then
                If isEnvelope Then
                    If oHydrawSystem.Envelopes.ItembyNameID(itemIDObj.Handle).Symbol.AssemblyID IsNot Nothing Then
                        AssemblyID = oHydrawSystem.Envelopes.ItembyNameID(itemIDObj.Handle).Symbol.AssemblyID.Value
                    Else
                        AssemblyID = String.Empty
                    End If
                    newSymbolProp.UpdateEnvelopeDisplayText(itemIDObj.ObjectID, "ItemID", itemIDObj.ItemID)
                Else
                    If oHydrawSystem.Components.ItembyNameID(itemIDObj.Handle).Symbol.AssemblyID IsNot Nothing Then
                        AssemblyID = oHydrawSystem.Components.ItembyNameID(itemIDObj.Handle).Symbol.AssemblyID.Value
                    Else
                        AssemblyID = String.Empty
                    End If
                    newSymbolProp.UpadateItemID(itemIDObj.ObjectID, itemIDObj.ItemID)
                End If
                ' Its display text gets its own assembly prefix, joined as for the new item, while
                ' its model entry keeps the bare relabelled ID.
                If drgSetting.DisplayAssemblyID And AssemblyID <> String.Empty Then
                    If drgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                        CompItemIDText = AssemblyID + "-" + itemIDObj.ItemID
                    Else
                        CompItemIDText = AssemblyID + "." + itemIDObj.ItemID
                    End If
                    If isEnvelope Then
                        newSymbolProp.UpdateEnvelopeDisplayText(itemIDObj.ObjectID, "ItemID", CompItemIDText)
                        oHydrawSystem.Envelopes.ItembyNameID(itemIDObj.Handle).Symbol.ItemID.Value = itemIDObj.ItemID
                        If oHydrawSystem.Envelopes.ItembyNameID(itemIDObj.Handle).Symbol.AssemblyID IsNot Nothing Then
                            AssemblyID = oHydrawSystem.Envelopes.ItembyNameID(itemIDObj.Handle).Symbol.AssemblyID.Value
                        Else
                            AssemblyID = String.Empty
                        End If
                    Else
                        newSymbolProp.UpadateItemID(itemIDObj.ObjectID, CompItemIDText)
                        oHydrawSystem.Components.ItembyNameID(itemIDObj.Handle).Symbol.ItemID.Value = itemIDObj.ItemID
                        If oHydrawSystem.Components.ItembyNameID(itemIDObj.Handle).Symbol.AssemblyID IsNot Nothing Then
                            oHydrawSystem.Components.ItembyNameID(itemIDObj.Handle).Symbol.AssemblyID.Value = AssemblyID
                        End If
                    End If

                Else
                    If isEnvelope Then
                        newSymbolProp.UpdateEnvelopeDisplayText(itemIDObj.ObjectID, "ItemID", itemIDObj.ItemID)
                        oHydrawSystem.Envelopes.ItembyNameID(itemIDObj.Handle).Symbol.ItemID.Value = itemIDObj.ItemID
                    Else
                        newSymbolProp.UpadateItemID(itemIDObj.ObjectID, itemIDObj.ItemID)
                        oHydrawSystem.Components.ItembyNameID(itemIDObj.Handle).Symbol.ItemID.Value = itemIDObj.ItemID
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Letter suffix for a 1-based position: 1 gives "A", 26 gives "Z", 27 gives "A" + "A" = "AA"
    ''' and 28 gives "AB". Above 26, each further 26 adds one more leading "A" instead of carrying,
    ''' so 53 gives "AAA".
    ''' </summary>
    Private Function GetSuffixChar(ByVal Index As Integer) As String
        If Index <= 26 Then
            Return Chr(64 + Index).ToString
        Else
            Return "A" + GetSuffixChar(Index - 26)
        End If
    End Function

    ''' <summary>
    ''' Numbers the accessories of the symbol SymbolID in the order of HydAccessories. Each ID is
    ''' written to the list and to the symbol text, and a balloon is drawn where the branch does so.
    ''' CompItemID is the owning component's ID, used when accessories are numbered per component;
    ''' CompItemIDSeqNum is the owner's sequence number, held back from accessories otherwise. With
    ''' ItemWithQMarkOnly set, only accessories whose ID is "?" or empty are renumbered, except in
    ''' the per-component custom branch.
    ''' </summary>
    Public Sub AssignNewItemIDToAccessories(ByRef HydAccessories As HyDrawSystem.Accessories,
                                            ByRef CompCodeISOPrefix As String,
                                            isComponentAccessory As Boolean, ComponentModelCode As String, CompItemIDSeqNum As Integer, CompItemID As String,
                                            DRGSetting As HyDrawCAD2021_Utility.Settings, SymbolID As ObjectId, Optional ByVal ItemWithQMarkOnly As Boolean = False)
        Dim newSymbolProp As New HyDrawCAD_InsertSymbol.SymbolProperty(acDocument)
        newSymbolProp.CommandInProgress = CommandInProgress
        Dim isEnvelope As Boolean = False
        ' The symbol kind decides which SymbolProperty calls write the labels and balloons for the
        ' rest of the method.
        If newSymbolProp.IsEnvelope(SymbolID) Then
            isEnvelope = True
        End If
        ' The model object for this symbol, found by its handle value. The per-component scan uses
        ' it so the owner's accessories count even when its model code or base ID differ from
        ' those passed in.
        Dim SymbolEntity = oHydrawSystem.GetItembyID(SymbolID.Handle.Value)

        'This symbol is the accessory Symbol or Parent Symbol
        Dim CompID As String = ""
        Dim delimiter As String = "."
        ' Here CompID holds the symbol's assembly ID, used as a display prefix. The delimiter is
        ' "-" under the dot separator and "." otherwise, so assembly "A1" and accessory ID "5"
        ' show as "A1-5" or "A1.5". The stored accessory ID stays "5".
        If DRGSetting.DisplayAssemblyID Then
            CompID = newSymbolProp.GetAssemblyID(SymbolID)
            If DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                delimiter = "-"
            End If
        End If
        ' IsChild chooses the balloon routine meant for child entities.
        Dim IsChild As Boolean = newSymbolProp.IsChildEntity(SymbolID)
        Dim DisplayAccryID As Boolean = DRGSetting.DisplayAccessoryItemID

        ' Custom branch: custom style, or automatic numbering turned off while
        ' HyDrawObjectsManager.FetchFromAccessory is set. All other cases go to the sequence
        ' branch further down.
        If DRGSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kCustomStyle Or (Not DRGSetting.AutomaticNumbering And HyDrawObjectsManager.FetchFromAccessory) Then
            ' Each selected accessory gets the next custom ID, which is saved as last used before
            ' the loop moves on. The assembly prefix is added to the label text when both it and
            ' the new ID are non-empty.
            If Not DRGSetting.DisplayAccessoryItemIDAsPerComponent Then
                For I As Integer = 0 To HydAccessories.Count - 1
                    Dim accessory = HydAccessories(I)
                    ' ItemWithQMarkOnly limits renumbering to accessories showing "?" or an empty
                    ' ID; without it every accessory here is renumbered.
                    If (Not ItemWithQMarkOnly) Or (accessory.ItemID.Value.ToString = "?") Or (accessory.ItemID.Value.ToString = "") Then
                        Dim NewItemID As String = HyDrawCAD2021_Utility.CUtility.GetNewItemID(acDocument)
                        If isEnvelope Then
                            If CompID <> "" And NewItemID <> "" Then
                                newSymbolProp.UpdateEnvelopeAccessoryID(SymbolID, accessory.NameID, CompID + delimiter + NewItemID, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                            Else
                                newSymbolProp.UpdateEnvelopeAccessoryID(SymbolID, accessory.NameID, NewItemID, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                            End If
                            If DisplayAccryID Then
                                If IsChild Then
                                    newSymbolProp.DrawEnvelopeAccssryBalloonForChild(SymbolID, accessory.NameID, DRGSetting.AccessoryBalloonType)
                                Else
                                    newSymbolProp.DrawEnvelopeAccssryBalloon(SymbolID, accessory.NameID, DRGSetting.AccessoryBalloonType)
                                End If
                            End If
                        Else
                            If CompID <> "" And NewItemID <> "" Then
                                newSymbolProp.UpdateAccessoryItemID(SymbolID, accessory.NameID, CompID + delimiter + NewItemID,
                                                            DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                            Else
                                newSymbolProp.UpdateAccessoryItemID(SymbolID, accessory.NameID, NewItemID, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                            End If
                            If DisplayAccryID Then
                                If IsChild Then
                                    newSymbolProp.DrawAccssryBalloonForSubsystemChild(SymbolID, accessory.NameID, DRGSetting.AccessoryBalloonType)
                                Else
                                    newSymbolProp.DrawAccssryBalloon(SymbolID, accessory.NameID, DRGSetting.AccessoryBalloonType, False)
                                End If
                            End If
                        End If
                        accessory.ItemID.Value = NewItemID
                        HydAccessories.Item(I).ItemID.Value = NewItemID
                        HyDrawCAD2021_Utility.CUtility.SaveLastItemIDUsed(NewItemID, acDocument)
                    End If
                Next
            Else
                ' The parent's ID is read back from the symbol itself, as an envelope or a
                ' component, not taken from CompItemID.
                Dim ParentItemID As String = String.Empty
                If isEnvelope Then
                    ParentItemID = newSymbolProp.GetEnvelopeItemID(SymbolID)
                Else
                    ParentItemID = newSymbolProp.GetItemID(SymbolID)
                End If
                ' Per-component IDs are the parent ID plus the accessory's position. Numeric
                ' counts give "12-1" and "12-2", or "121" with no separator, letters give "12-A"
                ' or "12A", and Same gives "12" to every accessory. Every accessory is renumbered
                ' here, whatever ItemWithQMarkOnly is.
                For i As Integer = 0 To HydAccessories.Count - 1
                    Dim AccryID As String = String.Empty
                    If DRGSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
                        If DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                            AccryID = ParentItemID + "-" + (i + 1).ToString
                        ElseIf DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                            AccryID = ParentItemID + "." + (i + 1).ToString
                        Else
                            AccryID = ParentItemID + (i + 1).ToString
                        End If
                    Else
                        If DRGSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                            If DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                                AccryID = ParentItemID + "-" + GetSuffixChar(i + 1)
                            ElseIf DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                                AccryID = ParentItemID + "." + GetSuffixChar(i + 1)
                            Else
                                AccryID = ParentItemID + GetSuffixChar(i + 1)
                            End If
                        ElseIf DRGSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNone Then
                            AccryID = ParentItemID
                        End If
                    End If
                    ' Trimmed so spaces around the parent ID are not carried into the accessory
                    ' ID.
                    HydAccessories(i).ItemID.Value = AccryID.Trim
                    ' Text is added for the accessory by its index and no balloon is drawn here.
                    ' The parent's ID, not the accessory's, is saved as last used.
                    If DRGSetting.DisplayAccessoryItemID Then
                        newSymbolProp.AddAccessoryItemIDText(SymbolID, i, AccryID.Trim, DRGSetting.ItemIDTextSize, True)
                        HyDrawCAD2021_Utility.CUtility.SaveLastItemIDUsed(ParentItemID, acDocument)
                    End If
                Next
            End If
        Else
            ' Sequence branch: each accessory's number comes from a scan of the model, with the
            ' numbers given out in this call held back in CompItemIDSeqSortedList.
            If DRGSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kISOStyle Then
                If Not CompCodeISOPrefix.EndsWith(".") And CompCodeISOPrefix <> String.Empty Then CompCodeISOPrefix += "."
            End If
            Dim ModelCode As String
            Dim CompItemIDText As String
            Dim itemIDObj As ItemIDObjectDetails

            ' countList maps a component code to the list of numbers used under that code during
            ' this call, so grouping by code keeps a separate sequence for each code.
            Dim countList As Collection
            Dim TypicalItemID As String
            Dim AccItemIDSeqNum As Integer

            ' Model codes already numbered as an identical group within this symbol. An accessory
            ' whose code is listed was given its ID by the inner loop and is passed over.
            Dim CompModelCodeList As New Collection
            Dim identicalItemCount As String = String.Empty
            Dim Accessory As HyDrawSystem.Accessory
            Dim CompItemIDSeqSortedList As New SortedList
            Dim ItemIDCountList As SortedList

            ' Numbers held back from accessories: with the owner at 4 and accessories not numbered
            ' per component, no accessory here can take 4.
            If CompItemIDSeqNum > 0 And DRGSetting.DisplayAccessoryItemIDAsPerComponent = False Then
                CompItemIDSeqSortedList.Add(CompItemIDSeqNum, CompItemIDSeqNum)
            End If

            ' Under DisplayItemIDAsNo1, number 1 is held back as well.
            If DRGSetting.DisplayItemIDAsNo1 And Not CompItemIDSeqSortedList.ContainsKey(1) Then
                CompItemIDSeqSortedList.Add(1, 1)
            End If
            countList = New Collection
            ' The starting list is filed under the incoming prefix, so an accessory with that
            ' component code continues it.
            If DRGSetting.GroupByComponentCode Then
                countList.Add(CompItemIDSeqSortedList, CompCodeISOPrefix)
            End If
            For I As Integer = 0 To HydAccessories.Count - 1
                Accessory = HydAccessories.Item(I)
                If (Not ItemWithQMarkOnly) Or (Accessory.ItemID.Value.ToString = "?") Or (Accessory.ItemID.Value.ToString = "") Then
                    itemIDObj = New ItemIDObjectDetails
                    ModelCode = Accessory.ModelData("ModelCode").Value
                    ' A code numbered earlier by the inner loop is skipped here. Without
                    ' CompGroupIdenticalItems the list stays empty and each selected accessory is
                    ' numbered at this point.
                    If Not CompModelCodeList.Contains(ModelCode) Then
                        ' Grouping by code switches the prefix to the accessory's own component
                        ' code and takes up the list kept for that code, or a new one. Codes then
                        ' number independently, for example "V1" and "V2" beside "F1".
                        If DRGSetting.GroupByComponentCode Then
                            CompCodeISOPrefix = Accessory.ComponentCode
                            If countList.Contains(CompCodeISOPrefix) Then
                                CompItemIDSeqSortedList = countList.Item(CompCodeISOPrefix)
                            Else
                                CompItemIDSeqSortedList = New SortedList
                            End If
                        End If
                        ' Outside per-component mode the scan covers the whole model. In that mode
                        ' it covers the owner's accessories, and the ID is prefixed with the
                        ' owner's base ID as GetItemIDForNewCompSubItemAccessory builds it.
                        If DRGSetting.DisplayAccessoryItemIDAsPerComponent = False Then
                            TypicalItemID = GetItemIDForNewItem(ModelCode, DRGSetting, CompCodeISOPrefix, True, isComponentAccessory, ComponentModelCode, itemIDObj, ItemIDCountList, AccItemIDSeqNum, identicalItemCount, CompItemIDSeqSortedList)
                        Else
                            ' The owner's ID without its No1 suffix; for example "12-1" becomes
                            ' "12" under the dash separator.
                            Dim AccessoryCompItemID As String = GetCompIDforAccessoryFromCompITemID(DRGSetting, CompItemID)
                            TypicalItemID = GetItemIDForNewCompSubItemAccessory(ModelCode, AccessoryCompItemID, DRGSetting, CompCodeISOPrefix, True, isComponentAccessory, SymbolEntity, ComponentModelCode, itemIDObj, ItemIDCountList, AccItemIDSeqNum, identicalItemCount, CompItemIDSeqSortedList)
                        End If
                        ' The number just taken is held back for the later accessories in this
                        ' loop.
                        If Not CompItemIDSeqSortedList.ContainsKey(AccItemIDSeqNum) Then
                            CompItemIDSeqSortedList.Add(AccItemIDSeqNum, AccItemIDSeqNum)
                        End If
                        ' A new list for a new code is filed so the next accessory with that code
                        ' continues it.
                        If DRGSetting.GroupByComponentCode And countList.Contains(CompCodeISOPrefix) = False Then
                            countList.Add(CompItemIDSeqSortedList, CompCodeISOPrefix)
                        End If

                        ' The label shows the assembly prefix when both it and the ID are
                        ' non-empty. The balloon routine follows the symbol kind and IsChild.
                        If isEnvelope Then
                            If CompID <> "" And TypicalItemID <> "" Then
                                newSymbolProp.UpdateEnvelopeAccessoryID(SymbolID, Accessory.NameID, CompID + delimiter + TypicalItemID,
                                                 DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                            Else
                                newSymbolProp.UpdateEnvelopeAccessoryID(SymbolID, Accessory.NameID, TypicalItemID, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                            End If
                            If DisplayAccryID Then
                                If IsChild Then
                                    newSymbolProp.DrawEnvelopeAccssryBalloonForChild(SymbolID, Accessory.NameID, DRGSetting.AccessoryBalloonType)
                                Else
                                    newSymbolProp.DrawEnvelopeAccssryBalloon(SymbolID, Accessory.NameID, DRGSetting.AccessoryBalloonType)
                                End If
                            End If
                        Else
                            If CompID <> "" And TypicalItemID <> "" Then
                                newSymbolProp.UpdateAccessoryItemID(SymbolID, Accessory.NameID, CompID + delimiter + TypicalItemID,
                                                 DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                            Else
                                newSymbolProp.UpdateAccessoryItemID(SymbolID, Accessory.NameID, TypicalItemID, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                            End If
                            If DisplayAccryID Then
                                If IsChild Then
                                    newSymbolProp.DrawAccssryBalloonForSubsystemChild(SymbolID, Accessory.NameID, DRGSetting.AccessoryBalloonType)
                                Else
                                    newSymbolProp.DrawAccssryBalloon(SymbolID, Accessory.NameID, DRGSetting.AccessoryBalloonType, False)
                                End If
                            End If
                        End If
                        ' The local reference and the list entry receive the bare ID, without the
                        ' assembly prefix.
                        Accessory.ItemID.Value = TypicalItemID
                        HydAccessories(I).ItemID.Value = TypicalItemID
                        ' The scan found an existing accessory with this model code and no count.
                        ' It is relabelled with its first-count ID on its own symbol, which may be
                        ' a different symbol, and its model entry is updated. When that symbol is
                        ' this one, the list entry with its NameID is updated too.
                        If itemIDObj.ObjectID.IsNull = False Then
                            ' IsChild is recomputed for the identical accessory's symbol before
                            ' its balloon is chosen.
                            IsChild = newSymbolProp.IsChildEntity(itemIDObj.ObjectID)
                            If isEnvelope Then
                                If CompID <> "" And itemIDObj.ItemID <> "" Then
                                    newSymbolProp.UpdateEnvelopeAccessoryID(itemIDObj.ObjectID, itemIDObj.AccessoryID, CompID + delimiter + itemIDObj.ItemID, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                                Else
                                    newSymbolProp.UpdateEnvelopeAccessoryID(itemIDObj.ObjectID, itemIDObj.AccessoryID, itemIDObj.ItemID, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                                End If
                                If DisplayAccryID Then
                                    If IsChild Then
                                        newSymbolProp.DrawEnvelopeAccssryBalloonForChild(itemIDObj.ObjectID, itemIDObj.AccessoryID, DRGSetting.AccessoryBalloonType)
                                    Else
                                        newSymbolProp.DrawEnvelopeAccssryBalloon(itemIDObj.ObjectID, itemIDObj.AccessoryID, DRGSetting.AccessoryBalloonType)
                                    End If
                                End If
                            Else
                                If CompID <> "" And itemIDObj.ItemID <> "" Then
                                    newSymbolProp.UpdateAccessoryItemID(itemIDObj.ObjectID, itemIDObj.AccessoryID, CompID + delimiter + itemIDObj.ItemID, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                                Else
                                    newSymbolProp.UpdateAccessoryItemID(itemIDObj.ObjectID, itemIDObj.AccessoryID, itemIDObj.ItemID, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                                End If
                                If DisplayAccryID Then
                                    If IsChild Then
                                        newSymbolProp.DrawAccssryBalloonForSubsystemChild(itemIDObj.ObjectID, itemIDObj.AccessoryID, DRGSetting.AccessoryBalloonType)
                                    Else
                                        newSymbolProp.DrawAccssryBalloon(itemIDObj.ObjectID, itemIDObj.AccessoryID, DRGSetting.AccessoryBalloonType, False)
                                    End If
                                End If
                            End If

                            ' The model accessory is found by the owner's handle and the
                            ' accessory's NameID, among envelopes or components to match this
                            ' symbol's kind.
                            Dim acce As New HyDrawSystem.Accessory
                            If isEnvelope Then
                                acce = oHydrawSystem.Envelopes.ItembyNameID(itemIDObj.Handle).Accessories.Item(itemIDObj.AccessoryID)
                            Else
                                acce = oHydrawSystem.Components.ItembyNameID(itemIDObj.Handle).Accessories.Item(itemIDObj.AccessoryID)
                            End If
                            acce.ItemID.Value = itemIDObj.ItemID
                            If itemIDObj.Handle = SymbolID.Handle.Value Then
                                HydAccessories(itemIDObj.AccessoryID).ItemID.Value = itemIDObj.ItemID
                            End If
                            ' The owner's entity is opened and its accessory collection saved so
                            ' the relabelled ID is stored with it. Any exception aborts the
                            ' transaction, and the transaction is disposed in every case.
                            Dim t As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                            Try
                                Dim oEntity As Entity = t.GetObject(itemIDObj.ObjectID, OpenMode.ForRead)
                                If isEnvelope Then
                                    newSymbolProp.SaveEnvelopeAccessories(oEntity, oHydrawSystem.Envelopes.ItembyNameID(itemIDObj.Handle).Accessories)
                                Else
                                    newSymbolProp.SaveAccessories(oEntity, oHydrawSystem.Components.ItembyNameID(itemIDObj.Handle).Accessories)
                                End If
                                t.Commit()
                            Catch ex As Exception
                                t.Abort()
                            Finally
                                t.Dispose()
                            End Try
                        End If

                        ' Later accessories of this symbol with the same non-empty model code are
                        ' numbered here with the same sequence number and the following counts.
                        ' The code is listed so the outer loop passes them over.
                        If DRGSetting.CompGroupIdenticalItems Then
                            If ModelCode <> String.Empty Then
                                CompModelCodeList.Add(ModelCode, ModelCode)
                            End If
                            For j As Integer = I + 1 To HydAccessories.Count - 1
                                If HydAccessories.Item(j).ModelData("ModelCode").Value = ModelCode And ModelCode <> String.Empty Then
                                    ' Counts already exist, so the current count is marked used
                                    ' and the next free one is taken. With {1, 2} used the next is
                                    ' 3, shown as "C" under kOption1.
                                    If ItemIDCountList.Count > 0 Then
                                        'Map the identical item count
                                        If DRGSetting.CompGroupIdenticalItems And DRGSetting.ComponentItemIDCount <> HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNone Then
                                            AddToCountList(ItemIDCountList, identicalItemCount)
                                            identicalItemCount = GetCountFromItemCountList(ItemIDCountList, DRGSetting, False)
                                        End If
                                        ' Under per-component alphabetic counting the number
                                        ' becomes a letter, 3 giving "C".
                                        Dim SeqNum As String = AccItemIDSeqNum
                                        If DRGSetting.DisplayAccessoryItemIDAsPerComponent And DRGSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                                            SeqNum = Chr(SeqNum + 64)
                                        End If
                                        ' For example, prefix "V", number "7" and count "3" with
                                        ' the dash separator give "V7-3". In per-component mode
                                        ' this is then prefixed with the owner's base ID.
                                        CompItemIDText = GetItemIDValue(CompCodeISOPrefix, SeqNum, identicalItemCount, DRGSetting.ComponentItemIDSeparator, DRGSetting.CompGroupIdenticalItems)
                                        If DRGSetting.DisplayAccessoryItemIDAsPerComponent Then
                                            CompItemIDText = GetAccessoryIDAsSubItemOfComponent(DRGSetting, CompItemID, CompItemIDText)
                                        End If
                                        HydAccessories(j).ItemID.Value = CompItemIDText
                                        If isEnvelope Then
                                            If CompID <> "" And CompItemIDText <> "" Then
                                                newSymbolProp.UpdateEnvelopeAccessoryID(SymbolID, HydAccessories(j).NameID, CompID + delimiter + CompItemIDText,
                                                     DRGSetting.ItemIDTextSize, DisplayAccryID, j)
                                            Else
                                                newSymbolProp.UpdateEnvelopeAccessoryID(SymbolID, HydAccessories(j).NameID, CompItemIDText, DRGSetting.ItemIDTextSize, DisplayAccryID, j)
                                            End If
                                            If DisplayAccryID Then
                                                If IsChild Then
                                                    newSymbolProp.DrawEnvelopeAccssryBalloonForChild(SymbolID, HydAccessories(j).NameID, DRGSetting.AccessoryBalloonType)
                                                Else
                                                    newSymbolProp.DrawEnvelopeAccssryBalloon(SymbolID, HydAccessories(j).NameID, DRGSetting.AccessoryBalloonType)
                                                End If
                                            End If
                                        Else
                                            If CompID <> "" And CompItemIDText <> "" Then
                                                newSymbolProp.UpdateAccessoryItemID(SymbolID, HydAccessories(j).NameID, CompID + delimiter + CompItemIDText,
                                                     DRGSetting.ItemIDTextSize, DisplayAccryID, j)
                                            Else
                                                newSymbolProp.UpdateAccessoryItemID(SymbolID, HydAccessories(j).NameID, CompItemIDText, DRGSetting.ItemIDTextSize, DisplayAccryID, j)
                                            End If
                                            If DisplayAccryID Then
                                                If IsChild Then
                                                    newSymbolProp.DrawAccssryBalloonForSubsystemChild(SymbolID, HydAccessories(j).NameID, DRGSetting.AccessoryBalloonType)
                                                Else
                                                    newSymbolProp.DrawAccssryBalloon(SymbolID, HydAccessories(j).NameID, DRGSetting.AccessoryBalloonType, False)
                                                End If
                                            End If
                                        End If
                                        ' Marks this duplicate's count as used before the next j
                                        ' is looked at.
                                        AddToCountList(ItemIDCountList, identicalItemCount)
                                    Else
                                        ' First duplicate: the current accessory takes the first
                                        ' count and the duplicate the second. That gives "7A" and
                                        ' "7B" under kOption1 with no separator, or "7-1" and
                                        ' "7-2" under kOption2 or kOption3 with the dash. Other
                                        ' styles leave the first count empty, so the current
                                        ' accessory keeps the bare number.
                                        Dim StartWith1 As String
                                        StartWith1 = String.Empty
                                        If DRGSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                                            StartWith1 = "A"
                                            identicalItemCount = "B"
                                        ElseIf DRGSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption2 Or DRGSetting.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption3 Then
                                            StartWith1 = "1"
                                            identicalItemCount = "2"
                                        End If
                                        Dim SeqNum As String = AccItemIDSeqNum
                                        If DRGSetting.DisplayAccessoryItemIDAsPerComponent And DRGSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                                            SeqNum = Chr(SeqNum + 64)
                                        End If
                                        CompItemIDText = GetItemIDValue(CompCodeISOPrefix, SeqNum, StartWith1, DRGSetting.ComponentItemIDSeparator, DRGSetting.CompGroupIdenticalItems)
                                        If DRGSetting.DisplayAccessoryItemIDAsPerComponent Then
                                            CompItemIDText = GetAccessoryIDAsSubItemOfComponent(DRGSetting, CompItemID, CompItemIDText)
                                        End If
                                        Accessory.ItemID.Value = CompItemIDText
                                        HydAccessories(I).ItemID.Value = CompItemIDText

                                        If isEnvelope Then
                                            If CompID <> "" And CompItemIDText <> "" Then
                                                newSymbolProp.UpdateEnvelopeAccessoryID(SymbolID, Accessory.NameID, CompID + delimiter + CompItemIDText, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                                            Else
                                                newSymbolProp.UpdateEnvelopeAccessoryID(SymbolID, Accessory.NameID, CompItemIDText, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                                            End If
                                            If DisplayAccryID Then
                                                If IsChild Then
                                                    newSymbolProp.DrawEnvelopeAccssryBalloonForChild(SymbolID, Accessory.NameID, DRGSetting.AccessoryBalloonType)
                                                Else
                                                    newSymbolProp.DrawEnvelopeAccssryBalloon(SymbolID, Accessory.NameID, DRGSetting.AccessoryBalloonType)
                                                End If
                                            End If
                                        Else
                                            If CompID <> "" And CompItemIDText <> "" Then
                                                newSymbolProp.UpdateAccessoryItemID(SymbolID, Accessory.NameID, CompID + delimiter + CompItemIDText,
                                                             DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                                            Else
                                                newSymbolProp.UpdateAccessoryItemID(SymbolID, Accessory.NameID, CompItemIDText, DRGSetting.ItemIDTextSize, DisplayAccryID, I)
                                            End If
                                            If DisplayAccryID Then
                                                If IsChild Then
                                                    newSymbolProp.DrawAccssryBalloonForSubsystemChild(SymbolID, Accessory.NameID, DRGSetting.AccessoryBalloonType)
                                                Else
                                                    newSymbolProp.DrawAccssryBalloon(SymbolID, Accessory.NameID, DRGSetting.AccessoryBalloonType, False)
                                                End If
                                            End If
                                        End If
                                        CompItemIDText = GetItemIDValue(CompCodeISOPrefix, SeqNum, identicalItemCount, DRGSetting.ComponentItemIDSeparator, DRGSetting.CompGroupIdenticalItems)
                                        If DRGSetting.DisplayAccessoryItemIDAsPerComponent Then
                                            CompItemIDText = GetAccessoryIDAsSubItemOfComponent(DRGSetting, CompItemID, CompItemIDText)
                                        End If
                                        HydAccessories.Item(j).ItemID.Value = CompItemIDText
                                        If isEnvelope Then
                                            If CompID <> "" And CompItemIDText <> "" Then
                                                newSymbolProp.UpdateEnvelopeAccessoryID(SymbolID, HydAccessories.Item(j).NameID, CompID + delimiter + CompItemIDText,
                                                        DRGSetting.ItemIDTextSize, DisplayAccryID, j)
                                            Else
                                                newSymbolProp.UpdateEnvelopeAccessoryID(SymbolID, HydAccessories.Item(j).NameID, CompItemIDText, DRGSetting.ItemIDTextSize, DisplayAccryID, j)
                                            End If
                                            If DisplayAccryID Then
                                                If IsChild Then
                                                    newSymbolProp.DrawEnvelopeAccssryBalloonForChild(SymbolID, HydAccessories(j).NameID, DRGSetting.AccessoryBalloonType)
                                                Else
                                                    newSymbolProp.DrawEnvelopeAccssryBalloon(SymbolID, HydAccessories(j).NameID, DRGSetting.AccessoryBalloonType)
                                                End If
                                            End If
                                        Else
                                            If CompID <> "" And CompItemIDText <> "" Then
                                                newSymbolProp.UpdateAccessoryItemID(SymbolID, HydAccessories.Item(j).NameID, CompID + delimiter + CompItemIDText, DRGSetting.ItemIDTextSize, DisplayAccryID, j)
                                            Else
                                                newSymbolProp.UpdateAccessoryItemID(SymbolID, HydAccessories.Item(j).NameID, CompItemIDText, DRGSetting.ItemIDTextSize, DisplayAccryID, j)
                                            End If
                                            If DisplayAccryID Then
                                                If IsChild Then
                                                    newSymbolProp.DrawAccssryBalloonForSubsystemChild(SymbolID, HydAccessories.Item(j).NameID, DRGSetting.AccessoryBalloonType)
                                                Else
                                                    newSymbolProp.DrawAccssryBalloon(SymbolID, HydAccessories.Item(j).NameID, DRGSetting.AccessoryBalloonType, False)
                                                End If
                                            End If
                                        End If

                                        ' Counts 1 and 2 are marked used, so a third duplicate
                                        ' gets 3.
                                        ItemIDCountList.Add(1, 1)
                                        ItemIDCountList.Add(2, 2)
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else
                    ' An accessory that keeps its ID still holds its number. In per-component mode
                    ' that number is read back from its ID and held back, so an existing "12-2"
                    ' keeps 2 and new accessories take 1 or 3.
                    If DRGSetting.DisplayAccessoryItemIDAsPerComponent Then
                        Dim AccCompID As String = GetCompIDforAccessoryFromCompITemID(DRGSetting, CompItemID)
                        Dim AccItemID As String = RemoveCompIDFromAccessoryItemID(Accessory.ItemID.Value.ToString, AccCompID, DRGSetting)
                        Dim AccItemIDCount As Integer = GetSequenceNoFromItemID(DRGSetting, AccItemID, 0)
                        If Not CompItemIDSeqSortedList.ContainsKey(AccItemIDCount) Then
                            CompItemIDSeqSortedList.Add(AccItemIDCount, AccItemIDCount)
                        End If

                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Puts the owner's ID, with its identical count removed, in front of an accessory ID. Owner
    ''' "12-2" with a dash count separator and the dot item separator, plus accessory "3", gives
    ''' "12.3". An empty owner ID returns the accessory ID unchanged.
    ''' </summary>
    Private Function GetAccessoryIDAsSubItemOfComponent(DRGSetting As HyDrawCAD2021_Utility.Settings,
                      CompItemID As String, AccryItemID As String) As String
        If CompItemID <> String.Empty Then
            Dim CompItemIDwithoutCount As String = RemoveCountFromCompItemID(CompItemID, DRGSetting)
            If DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                AccryItemID = CompItemIDwithoutCount & "-" & AccryItemID
            ElseIf DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                AccryItemID = CompItemIDwithoutCount & "." & AccryItemID
            Else
                AccryItemID = CompItemIDwithoutCount & AccryItemID
            End If
        End If
        Return AccryItemID
    End Function

    ''' <summary>
    ''' Marks a count as used: "3" adds 3, and a letter count is converted first, so "C" adds 3 and
    ''' "AB" adds 28. Empty text and counts already present are ignored.
    ''' </summary>
    Private Sub AddToCountList(ByRef ItemCountList As SortedList, ItemIDCount As String)
        If ItemIDCount <> String.Empty Then
            Dim countNum, countChar As Integer
            If IsNumeric(ItemIDCount) Then
                countNum = ItemIDCount
                If ItemCountList.Contains(countNum) = False Then
                    ItemCountList.Add(countNum, countNum)
                End If
            Else
                countChar = ConvertIDTextSeqNumber(ItemIDCount)
                If ItemCountList.Contains(countChar) = False Then
                    ItemCountList.Add(countChar, countChar)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Strips the first-item suffix that AssignNewItemIDToComponent adds under DisplayItemIDAsNo1.
    ''' "12-1" gives "12" with the dash separator and "12.1" gives "12" with the dot separator. With
    ''' no separator a trailing letter is dropped, so "12A" gives "12" while "121" is returned
    ''' whole. Blank input, No1 turned off and any exception return the input.
    ''' </summary>
    Public Shared Function GetCompIDforAccessoryFromCompITemID(ByVal DRGSetting As HyDrawCAD2021_Utility.Settings, ByVal CompItemID As String) As String
        Try
            If CompItemID.Trim = String.Empty Then
                Return CompItemID
            End If
            If DRGSetting.DisplayItemIDAsNo1 Then
                Dim fstIndex As Integer
                Dim seconIndex As Integer
                If DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kNone Then
                    If Not IsNumeric(CompItemID.Last) Then
                        Return CompItemID.Substring(0, CompItemID.Length - 1)
                    Else
                        Return CompItemID
                    End If
                ElseIf DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                    If CompItemID.Contains(".") Then
                        fstIndex = CompItemID.LastIndexOf(".")
                        Return CompItemID.Substring(0, fstIndex)
                    Else
                        Return CompItemID
                    End If
                ElseIf DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                    If CompItemID.Contains("-") Then
                        seconIndex = CompItemID.LastIndexOf("-")
                        Return CompItemID.Substring(0, seconIndex)
                    Else
                        Return CompItemID
                    End If
                End If
            Else
                Return CompItemID
            End If
        Catch ex As Exception

        End Try
        Return CompItemID
    End Function

    ''' <summary>
    ''' Returns the longest numeric tail of an ID: "P12" and "AB12" both give "12", and text with no
    ''' numeric tail gives an empty string. Numeric input is returned as it is.
    ''' </summary>
    Private Shared Function RemoveNonNumericCompCode(itemID As String) As String
        If IsNumeric(itemID) Then
            Return itemID
        End If
        For i As Integer = 1 To itemID.Length - 1
            Dim subStr As String = itemID.Substring(i, itemID.Length - i)
            If IsNumeric(subStr) Then
                Return subStr
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Splits an ID whose count is trailing letters into the text before them, which is returned,
    ''' and the count, set through the ByRef argument. "12C" gives "12" with count 3. Numeric input
    ''' is returned whole with count 0. An ID ending in a digit, such as "P12", or made of letters
    ''' alone, returns an empty string with count 0.
    ''' </summary>
    Private Shared Function GetIDandCountForAlphabeticCountOption(ItemID As String, ByRef count As Integer) As String
        Dim IDPrefixLength As Integer = 0
        count = 0
        'Item ID can contain Alphabetic at first location so it cannot be numeric
        If IsNumeric(ItemID) Then
            Return ItemID
        Else
            'ignore Suffix alphabets by checking from last character of item ID
            Dim CountValue As String = String.Empty
            Dim CharStr As String
            For i As Integer = ItemID.Length - 1 To 0 Step -1
                CharStr = ItemID.Substring(i, 1)
                If Not IsNumeric(ItemID.Chars(i)) And (Asc(CharStr) >= 65 And Asc(CharStr) <= 122) Then
                    CountValue = CharStr + CountValue
                ElseIf CountValue <> String.Empty Then
                    ' Two letters: the first letter's position, Asc mod 64, times 26, plus the
                    ' last letter's position. "AB" gives 1 × 26 + 2 = 28, the same value
                    ' ConvertIDTextSeqNumber gives.
                    If CountValue.Length = 2 Then
                        Dim fstCount As Integer = Asc(CountValue.Substring(0, 1))
                        Dim fstByte As Integer = fstCount Mod 64
                        count = Asc(CountValue.Substring(CountValue.Length - 1, 1))
                        count -= 64
                        count = (CountValue.Length - 1) * 26 * (fstByte) + count
                    ElseIf CountValue.Length >= 3 Then
                        Dim secCount As Integer = Asc(CountValue.Substring(1, 1))
                        Dim secByte As Integer = secCount Mod 64
                        count = Asc(CountValue.Substring(CountValue.Length - 1, 1))
                        count -= 64
                        count = (CountValue.Length - 2) * 26 * (secByte) + count + 676
                    Else
                        count = Asc(CountValue)
                        count -= 64
                    End If
                    Return ItemID.Substring(0, i + 1)
                Else
                    Return String.Empty
                End If
            Next
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Reads a hose ID's sequence number and returns its count through the ByRef argument.
    ''' Alphabetic counts are split off as letters. Numeric counts follow the last hose separator,
    ''' so "12.3" under the dot separator gives 12 with count 3. A separator that is absent or at
    ''' position 0 leaves count 0. The result is -1 when no number can be read.
    ''' </summary>
    Private Shared Function GetSequenceNoFromHoseItemID(DRGSettings As HyDrawCAD2021_Utility.Settings, itemID As String, ByRef count As Integer) As Integer
        Dim itemIDtocheck As String = itemID
        If DRGSettings.HoseItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
            'Converting Alphabetic Count in decimal order
            itemIDtocheck = GetIDandCountForAlphabeticCountOption(itemID, count)
        ElseIf DRGSettings.HoseItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
            If DRGSettings.HoseItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                Dim PrevSeqIndex As Integer = itemID.LastIndexOf(".")
                If PrevSeqIndex > 0 Then
                    ' The text after the separator is converted to Integer implicitly.
                    count = itemID.Substring(PrevSeqIndex + 1, itemID.Length - (PrevSeqIndex + 1))
                    itemIDtocheck = itemID.Substring(0, PrevSeqIndex)
                Else
                    count = 0
                End If
            ElseIf DRGSettings.HoseItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                Dim PrevSeqIndex As Integer = itemID.LastIndexOf("-")
                If PrevSeqIndex > 0 Then
                    count = itemID.Substring(PrevSeqIndex + 1, itemID.Length - (PrevSeqIndex + 1))
                    itemIDtocheck = itemID.Substring(0, PrevSeqIndex)
                Else
                    count = 0
                End If
            End If
        End If
        ' A leading code is dropped, so "H12" is read as 12.
        If Not IsNumeric(itemIDtocheck) Then
            itemIDtocheck = RemoveNonNumericCompCode(itemIDtocheck)
        End If
        If IsNumeric(itemIDtocheck) Then
            ' A numeric text with a dot, such as "12.5", is counted by the part before the last
            ' dot.
            If itemIDtocheck.Contains(".") = False Then
                Return CInt(itemIDtocheck)
            Else
                Dim Index As Integer = itemIDtocheck.LastIndexOf(".")
                Return CInt(itemIDtocheck.Substring(0, Index))
            End If
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Reads the sequence number of a stored item ID under the current naming style and returns the
    ''' identical-item count through the ByRef argument. The scan callers keep only numbers above 0.
    ''' kOption1 counts by trailing letters, kOption2 by the text after the last dot and kOption3 by
    ''' the text after the last dash; ISO style reads the number after the last dot.
    ''' </summary>
    Private Shared Function GetSequenceNoFromItemID(DRGSetting As HyDrawCAD2021_Utility.Settings, itemID As String, ByRef count As Integer) As Integer
        Try
            Dim itemIDtocheck As String = itemID
            Select Case DRGSetting.NamingStyle
                Case HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption1
                    'Converting Alphabetic Count in decimal order
                    itemIDtocheck = GetIDandCountForAlphabeticCountOption(itemID, count)
                Case HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption2
                    Dim PrevSeqIndex As Integer = itemID.LastIndexOf(".")
                    ' Example: "5.2" gives count 2 and number 5. "5" has no dot, so the count is 0
                    ' and the whole text is read.
                    If PrevSeqIndex > 0 Then
                        count = itemID.Substring(PrevSeqIndex + 1, itemID.Length - (PrevSeqIndex + 1))
                        itemIDtocheck = itemID.Substring(0, PrevSeqIndex)
                    Else
                        count = 0
                    End If
                Case HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption3
                    Dim PrevSeqIndex As Integer = itemID.LastIndexOf("-")
                    If PrevSeqIndex > 0 Then
                        count = itemID.Substring(PrevSeqIndex + 1, itemID.Length - (PrevSeqIndex + 1))
                        itemIDtocheck = itemID.Substring(0, PrevSeqIndex)
                    Else
                        count = 0
                    End If
                ' ISO: "P.12" gives 12 with count 0. A non-numeric part after the dot, or a
                ' non-numeric ID without a dot, is cleared and later yields a number of 0 or less,
                ' which the scan ignores.
                Case HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kISOStyle
                    count = 0
                    Dim PrevSeqIndex As Integer = itemID.LastIndexOf(".")
                    If PrevSeqIndex > 0 Then
                        itemIDtocheck = itemID.Substring(PrevSeqIndex + 1, itemID.Length - (PrevSeqIndex + 1))
                        If Not IsNumeric(itemIDtocheck) Then
                            itemIDtocheck = String.Empty
                        End If
                    Else
                        If Not IsNumeric(itemIDtocheck) Then
                            itemIDtocheck = String.Empty
                        End If
                    End If
                ' Sequential style with per-component accessories and No1: the number is the text
                ' before the first separator, so "5-2" gives 5. With no separator the number runs
                ' up to the first non-digit after the first character, so "12A" gives 12.
                Case HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOptionSequential
                    If DRGSetting.DisplayAccessoryItemIDAsPerComponent And DRGSetting.DisplayItemIDAsNo1 Then
                        Dim separator As String = String.Empty
                        If DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                            separator = "-"
                        ElseIf DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                            separator = "."
                        End If
                        If DRGSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kNone Then
                            For I As Integer = 1 To itemIDtocheck.Length - 1
                                If Not IsNumeric(itemIDtocheck.Substring(I, 1)) Then
                                    itemIDtocheck = itemIDtocheck.Substring(0, I)
                                    Exit For
                                End If
                            Next
                        Else
                            If itemIDtocheck.Contains(separator) Then
                                Dim SeqIndex As Integer = itemIDtocheck.IndexOf(separator)
                                itemIDtocheck = itemIDtocheck.Substring(0, SeqIndex)
                            End If
                        End If
                    End If
            End Select
            ' If the text is still not numeric: with grouping by code the numeric tail is kept,
            ' "V12" giving 12. Otherwise, when IDs start from letters, the letters are converted,
            ' "C" giving 3.
            If Not IsNumeric(itemIDtocheck) Then
                If DRGSetting.GroupByComponentCode Then
                    itemIDtocheck = RemoveNonNumericCompCode(itemIDtocheck)
                Else
                    If Not IsNumeric(DRGSetting.CompItemIDStartWith) Then
                        itemIDtocheck = ConvertIDTextSeqNumber(itemIDtocheck)
                    End If
                End If
            End If
            If IsNumeric(itemIDtocheck) Then
                ' A numeric text that contains a dot is counted by the part before its last dot,
                ' or by the part after it when the dot comes first.
                If itemIDtocheck.Contains(".") = False Then
                    Return CInt(itemIDtocheck)
                Else
                    Dim Index As Integer = itemIDtocheck.LastIndexOf(".")
                    If Index > 0 Then
                        Return CInt(itemIDtocheck.Substring(0, Index))
                    End If
                    Return CInt(itemIDtocheck.Substring(Index + 1, itemIDtocheck.Length - 1 - Index))
                End If
            Else
                ' Anything else is read by GetSequenceFromNonNumericItemID.
                Return GetSequenceFromNonNumericItemID(itemIDtocheck)
            End If
        Catch ex As Exception
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Reads a number from text that is not numeric. With no separator, a leading capital gives its
    ''' position, "C" giving 3. With a separator, the part after the last one is read by
    ''' GetSequence, so "5-C" gives 3 and "X-4" gives 4. Empty text, or text without a separator
    ''' whose first character is not a capital, gives -1. The result is text, converted by the
    ''' caller.
    ''' </summary>
    Private Shared Function GetSequenceFromNonNumericItemID(item As String) As String
        If item <> "" Then
            If Not item.Contains(".") Then
                If item.Contains("-") Then
                    Return GetSequence(item, "-")
                Else
                    'Seq No. 1 will be 65 for alphabetic count
                    If Asc(item) >= 65 And Asc(item) <= 90 Then
                        Return Asc(item) - 64
                    Else
                        Return -1
                    End If
                End If
            Else
                ' With both separators present, the later one decides: "1.2-C" reads "C" as 3,
                ' while "1-2.3" reads the 3 after the dot.
                If item.LastIndexOf("-") > item.LastIndexOf(".") Then
                    If item.Contains("-") Then
                        Return GetSequence(item, "-")
                    Else
                        Return GetSequence(item, ".")
                    End If
                Else
                    Return GetSequence(item, ".")
                End If
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns the part after the last separator. A capital letter gives its position, "B" giving
    ''' 2. Anything else is returned as text and converted to Integer on return, which throws when
    ''' it is not a number.
    ''' </summary>
    Private Shared Function GetSequence(item As String, Seperator As String) As Integer
        Dim Index As Integer = item.LastIndexOf(Seperator)
        Dim seq As String = item.Substring(Index + 1, item.Length - 1 - Index)
        If Asc(seq) >= 65 And Asc(seq) <= 90 Then
            Return Asc(seq) - 64
        Else
            Return seq
        End If
    End Function

    ''' <summary>
    ''' Formats prefix, sequence number and count. With a count and grouping, "P" + "5" + "-" + "2"
    ''' gives "P5-2". Without a count, ISO style with a non-empty prefix puts a dot between them,
    ''' "P" and 5 giving "P.5", and other styles join them directly.
    ''' </summary>
    Private Function GetNewItemIDForCompAndAccessory(ModelCode As String, CompCodeOrISOPrefix As String,
                                                     ByRef IdenticalItemDetails As ItemIDObjectDetails,
                                                     DrgSettings As HyDrawCAD2021_Utility.Settings,
                                                     ForAccessory As Boolean,
                                                     isComponentAccessory As Boolean, CompModelCode As String) As String
        Dim CompItemIDSegNum As String = String.Empty
        Dim IdenticalItemCount As String = String.Empty 'Identical Component Count in Numeric, Char or alphanumeric
        Dim Separator As String = String.Empty
        If DrgSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
            Separator = "-"
        ElseIf DrgSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
            Separator = "."
        End If
        Dim CompItemIDSeqList As New SortedList
        GetNewItemIDSeqNumAndCount(DrgSettings, ModelCode, CompCodeOrISOPrefix, IdenticalItemDetails, CompItemIDSegNum, IdenticalItemCount, CompItemIDSeqList, Nothing)
        If IdenticalItemCount <> String.Empty And DrgSettings.CompGroupIdenticalItems Then
            Return CompCodeOrISOPrefix + CompItemIDSegNum + Separator + IdenticalItemCount
        Else
            If CompCodeOrISOPrefix <> String.Empty And DrgSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kISOStyle Then
                Return CompCodeOrISOPrefix + "." + CompItemIDSegNum 'No Tag No, Only Item ID for the component
            Else
                Return CompCodeOrISOPrefix + CompItemIDSegNum
            End If
        End If
    End Function

#Region "Get new item sequence number and count"

    '*****************Hose Item ID *********************
    Private Sub GetNewItemIDSeqNumAndCountForHose(DRGSettings As HyDrawCAD2021_Utility.Settings,
                                                  ModelCode As String,
                                                  ByRef HoseIDPrefix As String,
                                                  ByRef IdenticalItemDetails As ItemIDObjectDetails,
                                                  ByRef ItemIDSeqNum As String,
                                                  ByRef ItemIDCount As String,
                                                  ByRef ItemCountList As SortedList,
                                                  SeqNumToExclude As Integer)
        ' Chooses the next hose number and count. The used numbers of each hose-type component
        ' whose ID starts with the prefix are gathered. The start value from the hose settings
        ' decides where the search for a free number begins. With grouping, an identical hose
        ' without a count is relabelled with the first count and the new hose gets the second;
        ' existing counts lead to the next free count instead.
        Dim IdenticalItemSeqNum As Integer
        Dim ItemSeqNumberSortedList As New SortedList
        Dim CompItemID As String
        ' A positive SeqNumToExclude is held back as if a hose already used it.
        If SeqNumToExclude > 0 Then
            ItemSeqNumberSortedList.Add(SeqNumToExclude, SeqNumToExclude)
        End If
        CompItemID = String.Empty
        Dim oComp As HyDrawSystem.Component
        For Each oComp In oHydrawSystem.Components
            If CommonFunctions.IsHoseTypeComponent(oComp) Then
                GetItemIDDetailsOfHose(oComp, HoseIDPrefix, ItemSeqNumberSortedList, ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
            End If
        Next
        ' The start value drops the prefix, so "H10" with prefix "H" starts at 10. A start value
        ' that is still not a number after that starts at 1.
        Dim StartWith As Integer = 1
        If HoseIDPrefix <> String.Empty Then
            If IsNumeric(DRGSettings.HoseItemIDStartWith.Replace(HoseIDPrefix, "")) Then StartWith = DRGSettings.HoseItemIDStartWith.Replace(DRGSettings.HoseItemIDPrefix, "")
        ElseIf IsNumeric(DRGSettings.HoseItemIDStartWith) Then
            StartWith = DRGSettings.HoseItemIDStartWith
        End If
        ItemIDSeqNum = GetItemIDSeqNumFromItemSeqList(IdenticalItemSeqNum, ItemSeqNumberSortedList, DRGSettings.HoseGroupIdenticalItems, ModelCode, StartWith)
        If DRGSettings.HoseGroupIdenticalItems Then
            ItemIDCount = GetCountFromItemCountList(ItemCountList, DRGSettings, True)
            ' A hose with this model code and no count was found, and no counts are in use. It
            ' takes the first count, "A" or "1", the new hose the second, and 1 and 2 are marked
            ' used.
            If IdenticalItemDetails.ObjectID <> ObjectId.Null And ItemCountList.Count = 0 Then
                Dim separator As String = String.Empty
                If DRGSettings.HoseItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                    separator = "-"
                ElseIf DRGSettings.HoseItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                    separator = "."
                End If
                If DRGSettings.HoseItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                    ItemIDCount = "B"
                    IdenticalItemDetails.ItemID = HoseIDPrefix + ItemIDSeqNum + "A"
                ElseIf DRGSettings.HoseItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
                    ItemIDCount = "2"
                    ' With numeric hose counts and the dash separator, "H5" becomes "H5-1" and the
                    ' new hose "H5-2".
                    IdenticalItemDetails.ItemID = HoseIDPrefix + ItemIDSeqNum + separator + "1"
                End If
                ItemCountList.Add(1, 1)
                ItemCountList.Add(2, 2)
            End If
        End If
    End Sub

    '*****************System Accessory*********************
    Private Sub GetNewItemIDSeqNumAndCountForSystemAccessory(DRGSettings As HyDrawCAD2021_Utility.Settings,
                                                  ModelCode As String,
                                                  ByRef CompCodeOrISOPrefix As String,
                                                  ByRef IdenticalItemDetails As ItemIDObjectDetails,
                                                  ByRef ItemIDSeqNum As String,
                                                  ByRef ItemIDCount As String,
                                                  ByRef ItemCountList As SortedList,
                                                  SeqNumToExclude As SortedList)
        ' Same selection as for hoses, over oHydrawSystem.Accessories alone. With grouping by
        ' code, only accessories with the matching ComponentCode count. The identical accessory is
        ' reported by its NameID rather than an ObjectID.
        Dim IdenticalItemSeqNum As Integer
        Dim ItemSeqNumberSortedList As New SortedList
        Dim CompItemID As String
        ' Exclusions are copied into a new working list, so the caller's list is not changed.
        If SeqNumToExclude.Count > 0 Then
            For i As Integer = 0 To SeqNumToExclude.Count - 1
                ItemSeqNumberSortedList.Add(SeqNumToExclude.GetByIndex(i), SeqNumToExclude.GetByIndex(i))
            Next
        End If
        CompItemID = String.Empty
        Dim CompItemIDwithoutCount As String = String.Empty
        Dim oSysAcc As HyDrawSystem.Accessory
        For Each oSysAcc In oHydrawSystem.Accessories
            CompItemID = oSysAcc.ItemID.Value.ToString
            If Not DRGSettings.GroupByComponentCode Then
                GetItemIDDetailsOfSystemAccessory(CompItemID, oSysAcc, CompCodeOrISOPrefix, ItemSeqNumberSortedList, ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
            ElseIf CompCodeOrISOPrefix = oSysAcc.ComponentCode Then
                GetItemIDDetailsOfSystemAccessory(CompItemID, oSysAcc, CompCodeOrISOPrefix, ItemSeqNumberSortedList, ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
            End If
        Next
        ' The start number is read from the text that CUtility.GetNewItemID returns for the
        ' document, "P12" giving 12, not from CompItemIDStartWith.
        Dim ItemIDStartsWith As Integer = GetItemIDStartingNumber(HyDrawCAD2021_Utility.CUtility.GetNewItemID(acDocument))
        ItemIDSeqNum = GetItemIDSeqNumFromItemSeqList(IdenticalItemSeqNum, ItemSeqNumberSortedList, DRGSettings.CompGroupIdenticalItems, ModelCode, ItemIDStartsWith)
        If DRGSettings.CompGroupIdenticalItems Then
            ItemIDCount = GetCountFromItemCountList(ItemCountList, DRGSettings, False)
            ' Handle, not ObjectID, marks the identical accessory, because the system accessory
            ' scan sets no ObjectID.
            If Not IdenticalItemDetails.Handle = Nothing Then
                If Not IdenticalItemDetails.Handle = String.Empty And ItemCountList.Count = 0 Then
                    Dim separator As String = String.Empty
                    If DRGSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                        separator = "-"
                    ElseIf DRGSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                        separator = "."
                    End If
                    ' JIGvarnished renames "P5" to "P5A" and gives the new item count "B". The NUM
                    ' styles use "1" and "2" with the separator, giving "P5-1" and "P5-2". kOption0
                    ' counts nothing: the existing item keeps the number it shares ("P5, P5").
                    If DRGSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                        ItemIDCount = "B"
                        IdenticalItemDetails.ItemID = CompCodeOrISOPrefix + ItemIDSeqNum + "A"
                    ElseIf DRGSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption2 Or DRGSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption3 Then
                        ItemIDCount = "2"
                        IdenticalItemDetails.ItemID = CompCodeOrISOPrefix + ItemIDSeqNum + separator + "1"
                    Else
                        IdenticalItemDetails.ItemID = CompCodeOrISOPrefix + ItemIDSeqNum
                    End If
                    ' Counts 1 and 2 are marked used for the two items that now share the number.
                    ItemCountList.Add(1, 1)
                    ItemCountList.Add(2, 2)
                End If
            End If
        End If
    End Sub

    '*****************Other item types*********************
    Private Sub GetNewItemIDSeqNumAndCount(DRGSettings As HyDrawCAD2021_Utility.Settings,
                                           ModelCode As String,
                                           ByRef CompCodeOrISOPrefix As String,
                                           ByRef IdenticalItemDetails As ItemIDObjectDetails,
                                           ByRef ItemIDSeqNum As String,
                                           ByRef ItemIDCount As String,
                                           ByRef ItemCountList As SortedList,
                                           SeqNumToExclude As SortedList,
                                           Optional ForAccessory As Boolean = False,
                                           Optional isComponentAccessory As Boolean = False, Optional CompModelCode As String = "")
        ' Main scan for components, envelopes and accessories. Each item whose ID starts with the
        ' prefix adds its number to the used list, and an item with the new item's model code can
        ' become the identical item. ForAccessory decides whether accessories or components can be
        ' that identical item, and which accessories are scanned. The start value then sets where
        ' the search for a free number begins, and grouping settles the count.
        Dim IdenticalItemSeqNum As Integer
        Dim ItemSeqNumberSortedList As New SortedList
        Dim CompItemID As String
        ' The caller's exclusions are copied into the working list first.
        If SeqNumToExclude.Count > 0 Then
            For i As Integer = 0 To SeqNumToExclude.Count - 1
                ItemSeqNumberSortedList.Add(SeqNumToExclude.GetByIndex(i), SeqNumToExclude.GetByIndex(i))
            Next
        End If
        CompItemID = String.Empty
        Dim CompItemIDwithoutCount As String = String.Empty

        For Each oComp As HyDrawSystem.Component In oHydrawSystem.Components
            ' Hose-type components are skipped unless hoses share component numbering.
            If DRGSettings.HoseItemIDSameAsComponent Or Not CommonFunctions.IsHoseTypeComponent(oComp) Then
                'Getting details of components and its Accessories
                GetItemIDDetailsOfComponent(oComp, CompCodeOrISOPrefix, ForAccessory,
                                            ItemSeqNumberSortedList, ItemCountList,
                                            DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
            End If
            ' When numbering an accessory, the accessories of every component feed the list,
            ' filtered by component code when grouping by code, and one of them can be returned as
            ' the identical item.
            If ForAccessory Then
                If oComp.Accessories.Count > 0 Then
                    For Each acce As HyDrawSystem.Accessory In oComp.Accessories
                        CompItemID = acce.ItemID.Value.ToString
                        If Not DRGSettings.GroupByComponentCode Then
                            GetItemIDDetailsOfAccessory(CompItemID, acce, oComp.Symbol.ShapeID, CompCodeOrISOPrefix, ForAccessory, ItemSeqNumberSortedList, ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                        ElseIf CompCodeOrISOPrefix = acce.ComponentCode Then
                            GetItemIDDetailsOfAccessory(CompItemID, acce, oComp.Symbol.ShapeID, CompCodeOrISOPrefix, ForAccessory, ItemSeqNumberSortedList, ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                        End If
                    Next
                End If
            ElseIf Not DRGSettings.DisplayAccessoryItemIDAsPerComponent Or Not CBool(oComp.InternalProperties("IncludedinPartsList").Value) Then

                ' When numbering a component, accessory numbers take component numbers out of use
                ' unless accessories are numbered per component and the component is in the parts
                ' list. No component-code filter applies on this path.
                If oComp.Accessories.Count > 0 Then
                    For Each acce As HyDrawSystem.Accessory In oComp.Accessories
                        CompItemID = acce.ItemID.Value.ToString
                        GetItemIDDetailsOfAccessory(CompItemID, acce, oComp.Symbol.ShapeID,
                                                    CompCodeOrISOPrefix, ForAccessory, ItemSeqNumberSortedList,
                                                    ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                    Next
                End If
            End If
        Next

        ' get the accesory ID details ( sequence number with same Char, count with same char)
        'Getting details of collective envelope and its Accessories
        For Each oEnv As HyDrawSystem.Envelope In oHydrawSystem.Envelopes
            ' Envelopes are scanned like components. Their accessories follow the same rules,
            ' except that the per-component case keeps only envelopes with the owner's model code.
            GetItemIDDetailsOfComponent(oEnv, CompCodeOrISOPrefix, ForAccessory, ItemSeqNumberSortedList, ItemCountList,
                         DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
            If ForAccessory Then
                If Not DRGSettings.DisplayAccessoryItemIDAsPerComponent Or IsSameValue(oEnv.ModelData("ModelCode").Value, CompModelCode) Then
                    If oEnv.Accessories.Count > 0 Then
                        For Each acce As HyDrawSystem.Accessory In oEnv.Accessories
                            CompItemID = acce.ItemID.Value.ToString
                            If Not DRGSettings.GroupByComponentCode Then
                                GetItemIDDetailsOfAccessory(CompItemID, acce, oEnv.Symbol.ShapeID, CompCodeOrISOPrefix,
                                                       ForAccessory, ItemSeqNumberSortedList,
                                                       ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                            ElseIf CompCodeOrISOPrefix = acce.ComponentCode Then
                                GetItemIDDetailsOfAccessory(CompItemID, acce, oEnv.Symbol.ShapeID, CompCodeOrISOPrefix,
                                                  ForAccessory, ItemSeqNumberSortedList, ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                            End If
                        Next
                    End If
                End If
            Else
                ' When numbering a component, an envelope's accessories count on the same terms as
                ' a component's, but here they are filtered by component code when grouping.
                If Not DRGSettings.DisplayAccessoryItemIDAsPerComponent Or Not CBool(oEnv.InternalProperties("IncludedinPartsList").Value) Then
                    If oEnv.Accessories.Count > 0 Then
                        For Each acce As HyDrawSystem.Accessory In oEnv.Accessories
                            CompItemID = acce.ItemID.Value.ToString
                            If Not DRGSettings.GroupByComponentCode Then
                                GetItemIDDetailsOfAccessory(CompItemID, acce, oEnv.Symbol.ShapeID, CompCodeOrISOPrefix,
                                                  ForAccessory, ItemSeqNumberSortedList,
                                                  ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                            ElseIf CompCodeOrISOPrefix = acce.ComponentCode Then
                                GetItemIDDetailsOfAccessory(CompItemID, acce, oEnv.Symbol.ShapeID, CompCodeOrISOPrefix,
                                                  ForAccessory, ItemSeqNumberSortedList,
                                                  ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                            End If
                        Next
                    End If
                End If
            End If
        Next
        ' System accessories count unless accessories are numbered per component; even then they
        ' count when the accessory being numbered is not a component accessory.
        For Each acce As HyDrawSystem.Accessory In oHydrawSystem.Accessories
            CompItemID = acce.ItemID.Value.ToString
            If Not DRGSettings.DisplayAccessoryItemIDAsPerComponent Or (ForAccessory And Not isComponentAccessory) Then
                If Not DRGSettings.GroupByComponentCode Then
                    GetItemIDDetailsOfAccessory(CompItemID, acce, String.Empty, CompCodeOrISOPrefix,
                                               ForAccessory, ItemSeqNumberSortedList,
                                               ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                ElseIf CompCodeOrISOPrefix = acce.ComponentCode Then
                    GetItemIDDetailsOfAccessory(CompItemID, acce, String.Empty, CompCodeOrISOPrefix,
                                                  ForAccessory, ItemSeqNumberSortedList,
                                                  ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                End If
            End If
        Next
        ' Port accessories follow the same rule; the owner handle passed for them is empty.
        For Each REI As HyDrawSystem.Port In oHydrawSystem.Ports
            If Not DRGSettings.DisplayAccessoryItemIDAsPerComponent Or (ForAccessory And Not isComponentAccessory) Then
                If REI.Accessories.Count > 0 Then
                    For Each acce As HyDrawSystem.Accessory In REI.Accessories
                        CompItemID = acce.ItemID.Value.ToString
                        If Not DRGSettings.GroupByComponentCode Then
                            GetItemIDDetailsOfAccessory(CompItemID, acce, String.Empty, CompCodeOrISOPrefix,
                                                       ForAccessory, ItemSeqNumberSortedList,
                                                       ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                        ElseIf CompCodeOrISOPrefix = acce.ComponentCode Then
                            GetItemIDDetailsOfAccessory(CompItemID, acce, String.Empty, CompCodeOrISOPrefix,
                                                          ForAccessory, ItemSeqNumberSortedList,
                                                          ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                        End If
                    Next
                End If
            End If
        Next
        ' Connection accessories follow the same rule, again with an empty owner handle.
        For Each wirecableCompSym As HyDrawSystem.Connection In oHydrawSystem.Connections
            If Not DRGSettings.DisplayAccessoryItemIDAsPerComponent Or (ForAccessory And Not isComponentAccessory) Then
                If wirecableCompSym.Accessories.Count > 0 Then
                    For Each acce As HyDrawSystem.Accessory In wirecableCompSym.Accessories
                        CompItemID = acce.ItemID.Value.ToString
                        If Not DRGSettings.GroupByComponentCode Then
                            GetItemIDDetailsOfAccessory(CompItemID, acce, String.Empty, CompCodeOrISOPrefix,
                                                       ForAccessory, ItemSeqNumberSortedList,
                                                       ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                        ElseIf CompCodeOrISOPrefix = acce.ComponentCode Then
                            GetItemIDDetailsOfAccessory(CompItemID, acce, String.Empty, CompCodeOrISOPrefix,
                                                          ForAccessory, ItemSeqNumberSortedList,
                                                          ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                        End If
                    Next
                End If
            End If
        Next
        ' The start value comes from CompItemIDStartWith: "5" starts at 5, and "C" at 3.
        Dim ItemIDStartsWith As Integer = GetItemIDStartingNumber(DRGSettings.CompItemIDStartWith)
        ' Per-component accessory numbers restart at 1 under each component.
        If ForAccessory And DRGSettings.DisplayAccessoryItemIDAsPerComponent Then
            ItemIDStartsWith = 1
        End If
        ' An empty used list returns the start value as it is, for example 5 for the first item.
        ItemIDSeqNum = GetItemIDSeqNumFromItemSeqList(IdenticalItemSeqNum,
                                                      ItemSeqNumberSortedList,
                                                      DRGSettings.CompGroupIdenticalItems, ModelCode,
                                                      ItemIDStartsWith)
        If DRGSettings.CompGroupIdenticalItems Then
            ItemIDCount = GetCountFromItemCountList(ItemCountList, DRGSettings, False)
            ' The identical item had no count and no counts are in use. It takes the first count,
            ' "A" under kOption1 or "1" under kOption2 and kOption3, and the new item takes the
            ' second.
            If IdenticalItemDetails.ObjectID <> ObjectId.Null And ItemCountList.Count = 0 Then
                Dim separator As String = String.Empty
                If DRGSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                    separator = "-"
                ElseIf DRGSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                    separator = "."
                End If
                If DRGSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                    ItemIDCount = "B"
                    IdenticalItemDetails.ItemID = CompCodeOrISOPrefix + ItemIDSeqNum + "A"
                ElseIf DRGSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption2 Or DRGSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption3 Then
                    ItemIDCount = "2"
                    IdenticalItemDetails.ItemID = CompCodeOrISOPrefix + ItemIDSeqNum + separator + "1"
                Else
                    ' kOption0 counts nothing: the existing item keeps the number it shares with
                    ' the new one ("5, 5"), as identical accessories do.
                    IdenticalItemDetails.ItemID = CompCodeOrISOPrefix + ItemIDSeqNum
                End If
                ItemCountList.Add(1, 1)
                ItemCountList.Add(2, 2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scan for an accessory numbered per component. An accessory counts when it sits on a
    ''' component or envelope whose model code matches CompModelCode and whose ID without count
    ''' equals CompIDForAccry, or whose ShapeID equals that of oModifiedComp. The owner's ID is
    ''' removed from each accessory ID before it is read. Numbering starts at 1, and the identical
    ''' accessory's new ID is built with the owner's ID in front.
    ''' </summary>
    Private Sub GetNewItemIDSeqNumAndCountForCompSubItemAccessory(DRGSettings As HyDrawCAD2021_Utility.Settings,
                                               ModelCode As String,
                                               CompIDForAccry As String,
                                               ByRef CompCodeOrISOPrefix As String,
                                               ByRef IdenticalItemDetails As ItemIDObjectDetails,
                                               ByRef ItemIDSeqNum As String,
                                               ByRef ItemIDCount As String,
                                               ByRef ItemCountList As SortedList,
                                               SeqNumToExclude As SortedList,
                                               oModifiedComp As Object, CompModelCode As String,
                                               Optional ForAccessory As Boolean = False,
                                               Optional isComponentAccessory As Boolean = False)
        Try
            Dim IdenticalItemSeqNum As Integer
            Dim ItemSeqNumberSortedList As New SortedList
            Dim CompItemID As String
            If SeqNumToExclude.Count > 0 Then
                For i As Integer = 0 To SeqNumToExclude.Count - 1
                    ItemSeqNumberSortedList.Add(SeqNumToExclude.GetByIndex(i), SeqNumToExclude.GetByIndex(i))
                Next
            End If
            Dim MatchModelCode As Boolean = False
            CompItemID = String.Empty
            Dim CompItemIDwithoutCount As String = String.Empty
            ' While accessories are being replaced, no existing accessory is scanned and the
            ' number comes from the exclusion list.
            If Not IsReplaceAccessories Then
                For Each oComp As HyDrawSystem.Component In oHydrawSystem.Components
                    MatchModelCode = False
                    ' The owner being edited matches by ShapeID even when its model code or ID no
                    ' longer agree with the arguments.
                    If oModifiedComp IsNot Nothing Then
                        If oComp.Symbol.ShapeID.Equals(oModifiedComp.Symbol.ShapeID) Then
                            MatchModelCode = True
                        End If
                    End If
                    ' The component's ID is compared without its identical count, so "12-2"
                    ' matches base "12".
                    CompItemIDwithoutCount = RemoveCountFromCompItemID(oComp.Symbol.ItemID.Value.ToString, DRGSettings)

                    If (IsSameValue(oComp.ModelData("ModelCode").Value, CompModelCode) And CompItemIDwithoutCount = CompIDForAccry) Or MatchModelCode Then
                        If oComp.Accessories.Count > 0 Then
                            For Each acce As HyDrawSystem.Accessory In oComp.Accessories
                                CompItemID = acce.ItemID.Value.ToString
                                If CompItemID <> String.Empty Then
                                    ' The owner's ID is stripped first, so "12-3" is read as
                                    ' accessory number 3 rather than 12.
                                    CompItemID = RemoveCompIDFromAccessoryItemID(CompItemID, CompItemIDwithoutCount, DRGSettings)
                                    ' Under alphabetic per-component counts, a sequence part that
                                    ' starts with a digit is skipped, so "C" is read and "3" is
                                    ' not. Other count styles read every accessory that has an ID.
                                    If DRGSettings.AccessoryItemIDCount <> HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Or Not IsNumeric(CompItemID.Substring(0, 1)) Then
                                        If Not DRGSettings.GroupByComponentCode Then
                                            GetItemIDDetailsOfAccessory(CompItemID, acce, oComp.Symbol.ShapeID, CompCodeOrISOPrefix,
                                                                       ForAccessory, ItemSeqNumberSortedList,
                                                                       ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                                        ElseIf CompCodeOrISOPrefix = acce.ComponentCode Then
                                            GetItemIDDetailsOfAccessory(CompItemID, acce, oComp.Symbol.ShapeID, CompCodeOrISOPrefix,
                                                                         ForAccessory, ItemSeqNumberSortedList,
                                                                         ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

                For Each oEnv As HyDrawSystem.Envelope In oHydrawSystem.Envelopes
                    CompItemIDwithoutCount = RemoveCountFromCompItemID(oEnv.Symbol.ItemID.Value.ToString, DRGSettings)
                    MatchModelCode = False
                    If oModifiedComp IsNot Nothing Then
                        If oEnv.Symbol.ShapeID.Equals(oModifiedComp.Symbol.ShapeID) Then
                            MatchModelCode = True
                        End If
                    End If
                    If (IsSameValue(oEnv.ModelData("ModelCode").Value, CompModelCode) And CompItemIDwithoutCount = CompIDForAccry) Or MatchModelCode Then
                        If oEnv.Accessories.Count > 0 Then
                            For Each acce As HyDrawSystem.Accessory In oEnv.Accessories
                                CompItemID = acce.ItemID.Value.ToString
                                If CompItemID <> String.Empty Then
                                    ' Envelope accessories get the same owner-ID removal and
                                    ' filtering as the component accessories above.
                                    CompItemID = RemoveCompIDFromAccessoryItemID(CompItemID, CompItemIDwithoutCount, DRGSettings)
                                    If DRGSettings.AccessoryItemIDCount <> HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Or Not IsNumeric(CompItemID.Substring(0, 1)) Then
                                        If Not DRGSettings.GroupByComponentCode Then
                                            GetItemIDDetailsOfAccessory(CompItemID, acce, oEnv.Symbol.ShapeID, CompCodeOrISOPrefix,
                                                                       ForAccessory, ItemSeqNumberSortedList,
                                                                       ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails, IdenticalItemSeqNum)
                                        ElseIf CompCodeOrISOPrefix = acce.ComponentCode Then
                                            GetItemIDDetailsOfAccessory(CompItemID, acce, oEnv.Symbol.ShapeID, CompCodeOrISOPrefix,
                                                                         ForAccessory, ItemSeqNumberSortedList,
                                                                         ItemCountList, DRGSettings, ModelCode, IdenticalItemDetails,
                                                                         IdenticalItemSeqNum)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

            End If
            ' Per-component numbering starts at 1.
            Dim ItemIDStartsWith As Integer = 1
            ItemIDSeqNum = GetItemIDSeqNumFromItemSeqList(IdenticalItemSeqNum,
                                                          ItemSeqNumberSortedList,
                                                          DRGSettings.CompGroupIdenticalItems, ModelCode, ItemIDStartsWith)
            If DRGSettings.CompGroupIdenticalItems Then
                ItemIDCount = GetCountFromItemCountList(ItemCountList, DRGSettings, False)
                If IdenticalItemDetails.ObjectID <> ObjectId.Null And ItemCountList.Count = 0 Then
                    Dim separator As String = String.Empty
                    If DRGSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                        separator = "-"
                    ElseIf DRGSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                        separator = "."
                    End If
                    If DRGSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                        ItemIDCount = "B"
                        IdenticalItemDetails.ItemID = CompCodeOrISOPrefix + ItemIDSeqNum + "A"
                    ElseIf Not DRGSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOptionSequential Then
                        ItemIDCount = "2"
                        If DRGSettings.DisplayAccessoryItemIDAsPerComponent And DRGSettings.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                            IdenticalItemDetails.ItemID = CompCodeOrISOPrefix + Chr(ItemIDSeqNum + 64) + separator + "1"
                        Else
                            IdenticalItemDetails.ItemID = CompCodeOrISOPrefix + ItemIDSeqNum + separator + "1"
                        End If
                    End If
                    ' In per-component mode the owner's base ID goes in front, joined with the
                    ' item separator: "12" and "C-1" give "12-C-1" with the dash. An empty owner
                    ' ID leaves the ID as it is.
                    If DRGSettings.DisplayAccessoryItemIDAsPerComponent Then
                        If DRGSettings.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                            If CompIDForAccry <> String.Empty Then
                                IdenticalItemDetails.ItemID = CompIDForAccry & "-" & IdenticalItemDetails.ItemID
                            Else
                                IdenticalItemDetails.ItemID = IdenticalItemDetails.ItemID
                            End If
                        ElseIf DRGSettings.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                            If CompIDForAccry <> String.Empty Then
                                IdenticalItemDetails.ItemID = CompIDForAccry & "." & IdenticalItemDetails.ItemID
                            Else
                                IdenticalItemDetails.ItemID = IdenticalItemDetails.ItemID
                            End If
                        Else 'Separator
                            IdenticalItemDetails.ItemID = CompIDForAccry & IdenticalItemDetails.ItemID
                        End If

                    Else
                        ' Outside per-component mode the owner ID is joined on directly.
                        IdenticalItemDetails.ItemID = CompIDForAccry + IdenticalItemDetails.ItemID
                    End If
                    ItemCountList.Add(1, 1)
                    ItemCountList.Add(2, 2)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Turns handle text into an ObjectId. CLng reads the text as a decimal number, and GetObjectId
    ''' is told not to create a missing handle.
    ''' </summary>
    Private Function GetObjectIDFromHandle(EntityHandleValue As String, oDocument As Autodesk.AutoCAD.ApplicationServices.Document) As ObjectId
        Return oDocument.Database.GetObjectId(False, New Handle(CLng(EntityHandleValue)), 0)
    End Function

    ''' <summary>
    ''' Removes CompID from Accessory ID and returns a string value of Accessory Sequence Number
    ''' </summary>
    ''' <param name="AccessoryItemID"></param>
    ''' <param name="CompID"></param>
    ''' <param name="DrgSetting"></param>
    ''' <returns></returns>
    Private Shared Function RemoveCompIDFromAccessoryItemID(AccessoryItemID As String,
                                                            CompID As String,
                                                            DrgSetting As HyDrawCAD2021_Utility.Settings) As String
        ' Returns the accessory's own sequence part when accessories are numbered per component.
        ' With the dash separator, "12-3" and owner "12" give "3"; with no separator and
        ' alphabetic counts, "12C" gives "C". IDs that don't start with the owner's ID go to
        ' CheckAccIDStartsWithCompIDRemoveGrpID. Numeric counts without a separator, and other
        ' settings, return the ID whole. AutoCAD runtime exceptions are the only ones caught here.
        Try
            If DrgSetting.DisplayAccessoryItemIDAsPerComponent Then ' If Accessory ItemID contains one based sequence value ( Typical ItemID 1A, 1B, 1C)
                'ItemID separator
                Dim itemSeparator As String = String.Empty
                If DrgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                    itemSeparator = "-"
                ElseIf DrgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                    itemSeparator = "."
                ElseIf DrgSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                    If AccessoryItemID.StartsWith(CompID) Then
                        Return AccessoryItemID.Remove(0, CompID.Length)
                    Else
                        Return CheckAccIDStartsWithCompIDRemoveGrpID(DrgSetting, AccessoryItemID, CompID, itemSeparator)
                    End If
                Else
                    Return AccessoryItemID
                End If
                ' The last separator is used, so "12-2-3" with owner "12" gives "3".
                If AccessoryItemID.StartsWith(CompID & itemSeparator) Then
                    Dim index As Integer = AccessoryItemID.LastIndexOf(itemSeparator)
                    Return AccessoryItemID.Substring(index + 1, AccessoryItemID.Length - (index + 1)) '---2 '  Returning value 2 - Count value, the result is in string
                Else
                    Return CheckAccIDStartsWithCompIDRemoveGrpID(DrgSetting, AccessoryItemID, CompID, itemSeparator)
                End If
            Else
                Return AccessoryItemID
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return AccessoryItemID
    End Function

    ''' <summary>
    ''' Retries the match with identical counts stripped. Under the dot component separator, owner
    ''' "12.2" becomes "12" and accessory "12-3.1" becomes "12-3", which starts with "12-" and gives
    ''' "3". With no component separator, the owner's trailing letters are removed, "12B" becoming
    ''' "12", and an accessory such as "12C" yields its letter count as a number, 3. If nothing
    ''' matches, the accessory ID is returned after any stripping.
    ''' </summary>
    Private Shared Function CheckAccIDStartsWithCompIDRemoveGrpID(DrgSetting As HyDrawCAD2021_Utility.Settings,
                                                                  AccessoryItemID As String,
                                                                  CompID As String,
                                                                  AccSeparator As String) As String
        Try
            Dim CompItemSeparator As String = String.Empty
            Dim Cnt As Integer = 0
            Dim CompID_WithoutGrpID As String = String.Empty
            If DrgSetting.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                CompItemSeparator = "-"
            ElseIf DrgSetting.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                CompItemSeparator = "."
            Else
                CompID_WithoutGrpID = GetIDandCountForAlphabeticCountOption(CompID, 0)
            End If
            If CompItemSeparator <> "" Then
                If CompID.Contains(CompItemSeparator) Then
                    Cnt = CompID.LastIndexOf(CompItemSeparator)
                    CompID_WithoutGrpID = CompID.Remove(Cnt)
                End If
                If AccessoryItemID.Contains(CompItemSeparator) Then
                    Cnt = AccessoryItemID.LastIndexOf(CompItemSeparator)
                    AccessoryItemID = AccessoryItemID.Remove(Cnt)
                End If
            End If

            If AccessoryItemID.StartsWith(CompID_WithoutGrpID & AccSeparator) Then
                If AccSeparator <> "" Then
                    Dim Index As Integer = AccessoryItemID.LastIndexOf(AccSeparator)
                    Return AccessoryItemID.Substring(Index + 1, AccessoryItemID.Length - (Index + 1)) '---2 '  Returning value 2 - Count value, the result is in string
                Else
                    Dim count As Integer = 0

                    GetIDandCountForAlphabeticCountOption(AccessoryItemID, count)
                    Return count
                End If
            End If
            Return AccessoryItemID
        Catch ex As Exception
        End Try
        Return AccessoryItemID
    End Function

    ''' <summary>
    ''' Removes the identical item count from a component item ID
    ''' </summary>
    ''' <param name="ItemID"></param>
    ''' <param name="DrgSetting"></param>
    ''' <returns></returns>
    Private Shared Function RemoveCountFromCompItemID(ItemID As String,
                                                      DrgSetting As HyDrawCAD2021_Utility.Settings) As String
        ' Removes an identical count from a component ID when grouping is on. With the dash
        ' separator "P5-2" gives "P5". With alphabetic counts and no separator, "P5B" gives "P5"
        ' by cutting after the last digit. A separator that is absent or at position 0, an ID
        ' without digits, and other settings return the ID whole.
        If DrgSetting.CompGroupIdenticalItems Then
            'ItemID separator
            Dim itemSeparator As String = String.Empty
            If DrgSetting.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                itemSeparator = "-"
            ElseIf DrgSetting.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                itemSeparator = "."
            End If
            If itemSeparator <> String.Empty Then
                Dim index As Integer = ItemID.LastIndexOf(itemSeparator)
                If index > 0 Then
                    Return ItemID.Substring(0, index)
                Else
                    Return ItemID
                End If
            ElseIf DrgSetting.ComponentItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                Dim LastDigitFromRight As Integer = ItemID.Length()
                For Pos As Integer = LastDigitFromRight To 1 Step -1
                    If IsNumeric(ItemID.Substring(Pos - 1, 1)) Then
                        Return ItemID.Substring(0, Pos)
                    End If
                Next
                Return ItemID
            Else
                Return ItemID
            End If
        Else
            Return ItemID
        End If
    End Function

    ''' <summary>
    ''' Reads one hose's number. Hoses whose ID starts with the prefix are parsed with the hose
    ''' rules after the prefix is removed. When the hose is the identical one without a count, its
    ''' handle and ObjectId are stored.
    ''' </summary>
    Private Sub GetItemIDDetailsOfHose(oComp As HyDrawSystem.Component,
                                        HosePrefix As String,
                               ByRef ItemSeqNumberSortedList As SortedList,
                               ByRef ItemCountList As SortedList,
                               oSettings As HyDrawCAD2021_Utility.Settings,
                               ModelCode As String,
                               ByRef IdenticalItemDetails As ItemIDObjectDetails,
                               ByRef IdenticalItemSeqNum As Integer)
        If (oComp.Symbol.ItemID.Value.ToString.StartsWith(HosePrefix)) Then
            Dim itemIDForSorting As String = String.Empty
            Dim itemID As String = oComp.Symbol.ItemID.Value
            ' Replace removes the prefix wherever it occurs in the ID, not just at the start.
            If HosePrefix <> String.Empty Then itemID = itemID.Replace(HosePrefix, "")
            Dim itemIDObj As New ItemIDObjectDetails(itemID, oComp.ComponentType, oComp.ModelData("ModelCode").Value, oComp.Symbol.ShapeID)
            GetItemIDSeqNumberDetails(itemIDObj, ItemSeqNumberSortedList, ItemCountList,
                                      oSettings, ModelCode, itemIDForSorting, IdenticalItemSeqNum, True)
            ' The handle text is read as a decimal number to find the existing hose's ObjectId for
            ' relabelling.
            If itemIDForSorting <> String.Empty Then
                IdenticalItemDetails.Handle = itemIDForSorting
                IdenticalItemDetails.ObjectID = acDocument.Database.GetObjectId(False, New Handle(CLng(itemIDForSorting)), 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the hose reader, for a component or envelope. The identical item is recorded only
    ''' when numbering a component, so accessory numbering does not pick a component here. An empty
    ''' prefix lets every item through.
    ''' </summary>
    Private Sub GetItemIDDetailsOfComponent(oComp As HyDrawSystem.ComponentBase,
                                           CompCodeOrISOPrefix As String,
                                           ForAccessory As Boolean,
                               ByRef ItemSeqNumberSortedList As SortedList,
                               ByRef ItemCountList As SortedList,
                               oSettings As HyDrawCAD2021_Utility.Settings,
                               ModelCode As String,
                               ByRef IdenticalItemDetails As ItemIDObjectDetails,
                               ByRef IdenticalItemSeqNum As Integer)
        If CompCodeOrISOPrefix = String.Empty Or oComp.Symbol.ItemID.Value.ToString.StartsWith(CompCodeOrISOPrefix) Then
            Dim itemIDForSorting As String = String.Empty
            Dim itemID As String = oComp.Symbol.ItemID.Value
            If CompCodeOrISOPrefix <> String.Empty Then itemID = itemID.Replace(CompCodeOrISOPrefix, "")
            Dim itemIDObj As New ItemIDObjectDetails(itemID, oComp.ComponentType, oComp.ModelData("ModelCode").Value, oComp.Symbol.ShapeID)
            GetItemIDSeqNumberDetails(itemIDObj, ItemSeqNumberSortedList, ItemCountList,
                                      oSettings, ModelCode, itemIDForSorting, IdenticalItemSeqNum, False)
            If itemIDForSorting <> String.Empty And Not ForAccessory Then
                IdenticalItemDetails.Handle = itemIDForSorting
                IdenticalItemDetails.ObjectID = acDocument.Database.GetObjectId(False, New Handle(CLng(itemIDForSorting)), 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same for a system accessory; its NameID is passed where the other readers pass a ShapeID,
    ''' and no ObjectId is resolved.
    ''' </summary>
    Private Sub GetItemIDDetailsOfSystemAccessory(ItemID As String, SysAcc As HyDrawSystem.Accessory,
                                           CompCodeOrISOPrefix As String,
                               ByRef ItemSeqNumberSortedList As SortedList,
                               ByRef ItemCountList As SortedList,
                               oSettings As HyDrawCAD2021_Utility.Settings,
                               ModelCode As String,
                               ByRef IdenticalItemDetails As ItemIDObjectDetails,
                               ByRef IdenticalItemSeqNum As Integer)
        If CompCodeOrISOPrefix = String.Empty Or ItemID.StartsWith(CompCodeOrISOPrefix) Then
            Dim itemIDForSorting As String = String.Empty
            If CompCodeOrISOPrefix <> String.Empty Then ItemID = ItemID.Replace(CompCodeOrISOPrefix, "")
            Dim itemIDObj As New ItemIDObjectDetails(ItemID, SysAcc.ComponentType, SysAcc.ModelData("ModelCode").Value, SysAcc.NameID)
            GetItemIDSeqNumberDetailsForSystemAccessory(itemIDObj, ItemSeqNumberSortedList, ItemCountList,
                                                        oSettings, ModelCode, itemIDForSorting, IdenticalItemSeqNum)
            If itemIDForSorting <> String.Empty Then
                IdenticalItemDetails.Handle = itemIDForSorting
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same for an accessory on a symbol. SymbolHandle is the owner's ShapeID, or empty for system,
    ''' port and connection accessories. The identical accessory, with its NameID, is recorded only
    ''' when numbering an accessory. Under per-component alphabetic counts the letter is turned into
    ''' a number before parsing.
    ''' </summary>
    Private Sub GetItemIDDetailsOfAccessory(ItemID As String, Accesry As HyDrawSystem.Accessory, SymbolHandle As String,
                                           CompCodeOrISOPrefix As String, ForAccessory As Boolean,
                               ByRef ItemSeqNumberSortedList As SortedList,
                               ByRef ItemCountList As SortedList,
                               oSettings As HyDrawCAD2021_Utility.Settings,
                               ModelCode As String,
                               ByRef IdenticalItemDetails As ItemIDObjectDetails,
                               ByRef IdenticalItemSeqNum As Integer)
        If CompCodeOrISOPrefix = String.Empty Or ItemID.StartsWith(CompCodeOrISOPrefix) Then
            Dim itemIDForSorting As String = String.Empty
            If CompCodeOrISOPrefix <> String.Empty Then ItemID = ItemID.Replace(CompCodeOrISOPrefix, "")
            If oSettings.DisplayAccessoryItemIDAsPerComponent And oSettings.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                Dim CompItemSeparator As String = String.Empty
                If oSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                    CompItemSeparator = "-"
                ElseIf oSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                    CompItemSeparator = "."
                End If
                ' Example: "B-2" under the dash component separator becomes "2-2", and "C" becomes
                ' "3".
                ItemID = ConvertAccessoryIDToNumeric(ItemID, CompItemSeparator)
            End If
            Dim itemIDObj As New ItemIDObjectDetails(ItemID, Accesry.ComponentType, Accesry.ModelData("ModelCode").Value, SymbolHandle)
            GetItemIDSeqNumberDetails(itemIDObj, ItemSeqNumberSortedList, ItemCountList,
                                      oSettings, ModelCode, itemIDForSorting, IdenticalItemSeqNum, False)
            If itemIDForSorting <> String.Empty And ForAccessory Then
                IdenticalItemDetails.Handle = itemIDForSorting
                IdenticalItemDetails.AccessoryID = Accesry.NameID
                IdenticalItemDetails.ObjectID = acDocument.Database.GetObjectId(False, New Handle(CLng(itemIDForSorting)), 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a leading letter into its position: "B-2" with separator "-" gives "2-2" and "C" gives
    ''' "3". "12C" gives its leading digits "12". Numeric text, or a number before the separator, is
    ''' returned as it is. Empty text gives an empty string, and an exception makes the function
    ''' return Nothing.
    ''' </summary>
    Private Function ConvertAccessoryIDToNumeric(AccessoryItemID As String, CountSeparator As String) As String
        Try
            Dim ID As String = String.Empty
            If AccessoryItemID.Equals("") Then
                Return String.Empty
            ElseIf AccessoryItemID.Contains(CountSeparator) And CountSeparator <> String.Empty Then
                Dim index As Integer = AccessoryItemID.IndexOf(CountSeparator)
                ID = AccessoryItemID.Substring(0, index)
                If Not IsNumeric(ID) Then
                    Return Asc(ID) - 64 & AccessoryItemID.Substring(index, AccessoryItemID.Length - index)
                Else
                    Return AccessoryItemID
                End If
            ElseIf Not IsNumeric(AccessoryItemID) Then
                Dim id1 As String = String.Empty
                Dim C As Char
                For Each C In AccessoryItemID
                    If IsNumeric(C) Then
                        id1 &= C
                    Else
                        Exit For
                    End If
                Next
                If id1 = "" Then
                    If AccessoryItemID <> "" Then
                        Return Asc(AccessoryItemID) - 64
                    End If
                Else
                    Return id1
                End If
            Else
                Return AccessoryItemID
            End If
            Return ""
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Return next character or number from the list
    ''' </summary>
    ''' <param name="ItemCountList"></param>
    ''' <param name="oSettings"></param>
    ''' <param name="isHose"></param>
    ''' <returns></returns>
    Private Shared Function GetCountFromItemCountList(ByRef ItemCountList As SortedList,
                                               oSettings As HyDrawCAD2021_Utility.Settings,
                                               isHose As Boolean) As String
        ' Returns the next identical-item count from the counts in use. When they run 1 to n
        ' without a gap, n + 1 is returned and added to the list; otherwise the lowest gap is
        ' returned without being added. An empty list returns an empty string. Under kOption1, or
        ' with alphabetic hose counts, the number is turned into letters.
        Dim identicalItemCount As String = String.Empty
        If ItemCountList.Count > 0 Then
            ' With positive keys, the last value equals the count when they run 1 to n: {1, 2}
            ' gives 3, while {1, 3} has a gap and gives 2.
            If ItemCountList.GetByIndex(ItemCountList.Count - 1) = ItemCountList.Count Then
                identicalItemCount = ItemCountList.GetByIndex(ItemCountList.Count - 1) + 1
                ItemCountList.Add(Integer.Parse(identicalItemCount), Integer.Parse(identicalItemCount))
            Else
                identicalItemCount = FindMissingNumInItemCountList(ItemCountList)
            End If
            If isHose = False Then
                If oSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                    ' Counts above 26 become two letters. 28 leaves 2 after removing 26s, giving
                    ' the last letter "B"; the remaining 26 gives the first letter "A", so the
                    ' result is "AB".
                    If identicalItemCount > 26 Then
                        Dim quotient As Integer = Convert.ToInt32(identicalItemCount)
                        Do While quotient > 26
                            quotient -= 26
                        Loop
                        Dim lastByte As String = Chr(quotient + 64)
                        identicalItemCount = CDbl(identicalItemCount) - quotient
                        If identicalItemCount > 676 Then
                            Dim SecQuotient As Integer = identicalItemCount
                            Do While SecQuotient > 676
                                SecQuotient -= 676
                            Loop
                            lastByte = Chr(SecQuotient / 26 + 64) & lastByte
                            identicalItemCount -= SecQuotient
                            identicalItemCount = Chr(identicalItemCount / 676 + 64) & lastByte
                        Else
                            identicalItemCount = Chr(identicalItemCount / 26 + 64) & lastByte
                        End If
                    Else
                        ' A count of 26 or less is one letter, 3 giving "C".
                        Dim count As Char = Chr(identicalItemCount + 64)
                        identicalItemCount = count.ToString
                    End If
                End If
            ElseIf oSettings.HoseItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                ' Alphabetic hose counts use the same letter conversion; numeric hose counts stay
                ' as digits.
                If identicalItemCount > 26 Then
                    Dim quotient As Integer = Convert.ToInt32(identicalItemCount)
                    Do While quotient > 26
                        quotient -= 26
                    Loop
                    Dim lastByte As String = Chr(quotient + 64)
                    identicalItemCount = CDbl(identicalItemCount) - quotient
                    If identicalItemCount > 676 Then
                        Dim SecQuotient As Integer = identicalItemCount
                        Do While SecQuotient > 676
                            SecQuotient -= 676
                        Loop
                        lastByte = Chr(SecQuotient / 26 + 64) & lastByte
                        identicalItemCount -= SecQuotient
                        identicalItemCount = Chr(identicalItemCount / 676 + 64) & lastByte
                    Else
                        identicalItemCount = Chr(identicalItemCount / 26 + 64) & lastByte
                    End If
                Else
                    identicalItemCount = Chr(identicalItemCount + 64)
                End If
            End If
        End If
        Return identicalItemCount
    End Function

    ''' <summary>
    ''' Picks the sequence number. With grouping, a known model code and an identical item found,
    ''' that item's number is reused; otherwise the lowest free number from the start value is
    ''' taken. An empty used list, or no free number at or above the start, returns the start value;
    ''' for example used {1, 2} with start 10 gives 10.
    ''' </summary>
    Private Shared Function GetItemIDSeqNumFromItemSeqList(IdenticalItemSeqNum As Integer,
                                                         ItemSeqNumberSortedList As SortedList,
                                                         GroupIdenticalComp As Boolean,
                                                         ModelCode As String,
                                                         ItemIDStartWith As Integer) As String
        Dim CompItemIDSegNum As String = String.Empty
        If ItemSeqNumberSortedList.Count > 0 Then
            If GroupIdenticalComp Then
                If ModelCode <> String.Empty Then
                    If IdenticalItemSeqNum = 0 Then
                        CompItemIDSegNum = FindNewItemSequenceNumber(ItemSeqNumberSortedList, ItemIDStartWith)
                    Else
                        CompItemIDSegNum = IdenticalItemSeqNum.ToString
                    End If
                Else
                    CompItemIDSegNum = FindNewItemSequenceNumber(ItemSeqNumberSortedList, ItemIDStartWith)
                End If
            Else
                CompItemIDSegNum = FindNewItemSequenceNumber(ItemSeqNumberSortedList, ItemIDStartWith)
            End If
        End If
        If CompItemIDSegNum <> String.Empty Then
            Return CompItemIDSegNum
        Else
            Return ItemIDStartWith
        End If
    End Function

    ''' <summary>
    ''' Records one system accessory in the used list and tracks the identical one, following the
    ''' same rules as GetItemIDSeqNumberDetails. The identical accessory is reported by its Handle
    ''' field, which holds the NameID.
    ''' </summary>
    Private Shared Sub GetItemIDSeqNumberDetailsForSystemAccessory(AccDetails As ItemIDObjectDetails,
                               ByRef ItemSeqNumberSortedList As SortedList,
                               ByRef ItemCountList As SortedList,
                               oSettings As HyDrawCAD2021_Utility.Settings,
                               oModelCode As String,
                               ByRef IdenticalItemHandle As String, ByRef IdenticalItemSeqNum As Integer)
        If AccDetails.ComponentType.ToUpperInvariant = "NONE" Or AccDetails.ItemID = String.Empty Then
        Else
            Dim GroupIdenticalItem As Boolean = False
            Dim ItemseqNumber As Integer
            Dim itemIDCount As Integer
            ItemseqNumber = GetSequenceNoFromItemID(oSettings, AccDetails.ItemID, itemIDCount)
            GroupIdenticalItem = oSettings.CompGroupIdenticalItems

            If ItemseqNumber > 0 Then
                If Not ItemSeqNumberSortedList.ContainsValue(ItemseqNumber) Then
                    ItemSeqNumberSortedList.Add(ItemseqNumber, ItemseqNumber)
                End If
                If GroupIdenticalItem Then
                    If AccDetails.ModelCode <> String.Empty And AccDetails.ModelCode = oModelCode Then
                        If IdenticalItemSeqNum < ItemseqNumber Then
                            IdenticalItemSeqNum = ItemseqNumber
                            ItemCountList = New SortedList
                            IdenticalItemHandle = Nothing
                            If itemIDCount > 0 Then
                                ItemCountList.Add(itemIDCount, itemIDCount)
                            Else
                                IdenticalItemHandle = AccDetails.Handle
                            End If
                        ElseIf IdenticalItemSeqNum = ItemseqNumber Then
                            IdenticalItemHandle = Nothing
                            If Not ItemCountList.ContainsKey(itemIDCount) And itemIDCount > 0 Then
                                ItemCountList.Add(itemIDCount, itemIDCount)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records one item's number in the used list and tracks the identical item. Type "NONE" or an
    ''' empty ID is ignored, and numbers of 0 or less are not recorded. Among items with the new
    ''' item's model code, the highest number wins. A higher one resets the count list and, when it
    ''' has no count, reports its handle; an equal one adds its count to the list.
    ''' </summary>
    Private Shared Sub GetItemIDSeqNumberDetails(CompDetails As ItemIDObjectDetails,
                               ByRef ItemSeqNumberSortedList As SortedList,
                               ByRef ItemCountList As SortedList,
                               oSettings As HyDrawCAD2021_Utility.Settings,
                               oModelCode As String,
                               ByRef IdenticalItemHandle As String, ByRef IdenticalItemSeqNum As Integer,
                               IsHose As Boolean)
        If CompDetails.ComponentType.ToUpperInvariant = "NONE" Or CompDetails.ItemID = String.Empty Then
        Else
            Dim GroupIdenticalItem As Boolean = False
            Dim ItemseqNumber As Integer
            Dim itemIDCount As Integer
            If Not IsHose Then
                ItemseqNumber = GetSequenceNoFromItemID(oSettings, CompDetails.ItemID, itemIDCount)
                GroupIdenticalItem = oSettings.CompGroupIdenticalItems
            Else
                ItemseqNumber = GetSequenceNoFromHoseItemID(oSettings, CompDetails.ItemID, itemIDCount)
                GroupIdenticalItem = oSettings.HoseGroupIdenticalItems
            End If

            If ItemseqNumber > 0 Then
                If Not ItemSeqNumberSortedList.ContainsValue(ItemseqNumber) Then
                    ItemSeqNumberSortedList.Add(ItemseqNumber, ItemseqNumber)
                End If
                If GroupIdenticalItem Then
                    If CompDetails.ModelCode <> String.Empty And CompDetails.ModelCode = oModelCode Then
                        ' Example: existing "P5-1" and "P5-2" with this model code. The first sets
                        ' number 5 and counts {1}, the second adds 2, so the new item becomes
                        ' "P5-3".
                        If IdenticalItemSeqNum < ItemseqNumber Then
                            IdenticalItemSeqNum = ItemseqNumber
                            ItemCountList = New SortedList
                            IdenticalItemHandle = Nothing
                            If itemIDCount > 0 Then
                                ItemCountList.Add(itemIDCount, itemIDCount)
                            Else
                                ' An identical item without a count, such as "P5", is reported by
                                ' handle so the caller can relabel it "P5-1".
                                IdenticalItemHandle = CompDetails.Handle
                            End If
                        ElseIf IdenticalItemSeqNum = ItemseqNumber Then
                            IdenticalItemHandle = Nothing
                            If Not ItemCountList.ContainsKey(itemIDCount) And itemIDCount > 0 Then
                                ItemCountList.Add(itemIDCount, itemIDCount)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Case-insensitive comparison. An empty value on either side never matches, so items without a
    ''' model code are not grouped by it.
    ''' </summary>
    Private Shared Function IsSameValue(ToComapre As String, CompareWith As String) As Boolean
        If ToComapre <> String.Empty And CompareWith <> String.Empty Then
            If ToComapre.ToLowerInvariant = CompareWith.ToLowerInvariant Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the first position whose value is not its 1-based index, so {1, 3} gives "2".
    ''' Returns empty when there is no gap.
    ''' </summary>
    Private Shared Function FindMissingNumInItemCountList(ItemIDCountList As SortedList) As String
        For i As Integer = 0 To ItemIDCountList.Count - 1
            If ItemIDCountList.GetByIndex(i) <> i + 1 Then
                Return (i + 1).ToString
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Lowest free sequence number from the start. If the used numbers run from the start without a
    ''' gap, it returns the next after the last. Otherwise it returns the first gap from the start:
    ''' {1, 3} from 1 gives 2, and {5} from 1 gives 1. When the start is above the last used number,
    ''' no gap is found and an empty string is returned.
    ''' </summary>
    Private Shared Function FindNewItemSequenceNumber(ItemSeqNumberSortedList As SortedList, ItemSeqStartNum As Integer) As String
        If ItemSeqNumberSortedList.Count = 0 Then Return String.Empty
        Dim existingNum As String = String.Empty
        If ItemSeqNumberSortedList.GetByIndex(ItemSeqNumberSortedList.Count - 1) = ItemSeqStartNum + (ItemSeqNumberSortedList.Count - 1) Then
            existingNum = ItemSeqNumberSortedList.GetByIndex(ItemSeqNumberSortedList.Count - 1) + 1
            Return existingNum
        Else
            For i As Integer = ItemSeqStartNum To CInt(ItemSeqNumberSortedList.GetByIndex(ItemSeqNumberSortedList.Count - 1))
                If Not ItemSeqNumberSortedList.ContainsKey(i) Then
                    existingNum = i
                    Return existingNum
                End If
            Next
            If ItemSeqNumberSortedList.GetByIndex(ItemSeqNumberSortedList.Count - 1) >= ItemSeqStartNum Then
                existingNum = ItemSeqNumberSortedList.GetByIndex(ItemSeqNumberSortedList.Count - 1) + 1
                Return existingNum
            Else
                Return String.Empty
            End If
        End If
    End Function

    ''' <summary>
    ''' Hose ID: the scan fills a new count list, then prefix, number and count are joined with the
    ''' hose separator. For example "H", "5", "-" and "2" give "H5-2" when hose grouping is on.
    ''' </summary>
    Private Function GetItemIDForNewHose(ModelCode As String,
                                              DrgSettings As HyDrawCAD2021_Utility.Settings,
                                              ByRef HosePrefix As String,
                                              ByRef IdenticalItemDetails As ItemIDObjectDetails,
                                              ByRef ItemCountList As SortedList,
                                              ByRef ItemIDSeqNum As String,
                                              ByRef ItemIDCount As String, SeqNumToExclude As Integer) As String
        ItemCountList = New SortedList
        GetNewItemIDSeqNumAndCountForHose(DrgSettings, ModelCode, HosePrefix, IdenticalItemDetails, ItemIDSeqNum, ItemIDCount, ItemCountList, SeqNumToExclude)
        Return GetItemIDValue(HosePrefix, ItemIDSeqNum, ItemIDCount, DrgSettings.HoseItemIDSeparator, DrgSettings.HoseGroupIdenticalItems)
    End Function

    ''' <summary>
    ''' System accessory ID, scanned as in GetNewItemIDSeqNumAndCountForSystemAccessory. Letters
    ''' replace the number when CompItemIDStartWith is not numeric, 3 giving "C". Prefix, number and
    ''' count are then joined with the component separator. A Nothing prefix is treated as empty.
    ''' </summary>
    Private Function GetItemIDForNewSystemAccessory(ModelCode As String,
                                              DrgSettings As HyDrawCAD2021_Utility.Settings,
                                              ByRef CompCodeOrISOPrefix As String,
                                              ByRef IdenticalItemDetails As ItemIDObjectDetails,
                                              ByRef ItemCountList As SortedList,
                                              ByRef ItemIDSeqNum As String,
                                              ByRef ItemIDCount As String,
                                              SeqNumToExclude As SortedList) As String
        If CompCodeOrISOPrefix Is Nothing Then CompCodeOrISOPrefix = String.Empty
        ItemCountList = New SortedList
        GetNewItemIDSeqNumAndCountForSystemAccessory(DrgSettings, ModelCode, CompCodeOrISOPrefix, IdenticalItemDetails, ItemIDSeqNum, ItemIDCount,
                                               ItemCountList, SeqNumToExclude)
        Dim NewItemID As String = ItemIDSeqNum
        If Not IsNumeric(DrgSettings.CompItemIDStartWith) Then
            NewItemID = ConvertSeqNumberToIDText(ItemIDSeqNum)
        End If
        Return GetItemIDValue(CompCodeOrISOPrefix, NewItemID, ItemIDCount, DrgSettings.ComponentItemIDSeparator, DrgSettings.CompGroupIdenticalItems)
    End Function

    ''' <summary>
    ''' Component, envelope or accessory ID from the model-wide scan, formatted the same way. Prefix
    ''' "P." and number 12 give "P.12", and with letter numbering 28 gives "AB".
    ''' </summary>
    Private Function GetItemIDForNewItem(ModelCode As String,
                                              DrgSettings As HyDrawCAD2021_Utility.Settings,
                                              ByRef CompCodeOrISOPrefix As String, ForAccessory As Boolean,
                                              isComponentAccessory As Boolean, CompModelCode As String,
                                              ByRef IdenticalItemDetails As ItemIDObjectDetails,
                                              ByRef ItemCountList As SortedList,
                                              ByRef ItemIDSeqNum As String,
                                              ByRef ItemIDCount As String,
                                              SeqNumToExclude As SortedList) As String
        If CompCodeOrISOPrefix Is Nothing Then CompCodeOrISOPrefix = String.Empty
        ItemCountList = New SortedList
        GetNewItemIDSeqNumAndCount(DrgSettings, ModelCode, CompCodeOrISOPrefix, IdenticalItemDetails, ItemIDSeqNum, ItemIDCount,
                                   ItemCountList, SeqNumToExclude, ForAccessory, isComponentAccessory, CompModelCode)
        Dim NewItemID As String = ItemIDSeqNum
        If Not IsNumeric(DrgSettings.CompItemIDStartWith) Then
            NewItemID = ConvertSeqNumberToIDText(ItemIDSeqNum)
        End If
        Return GetItemIDValue(CompCodeOrISOPrefix, NewItemID, ItemIDCount, DrgSettings.ComponentItemIDSeparator, DrgSettings.CompGroupIdenticalItems)
    End Function

    ''' <summary>
    ''' Accessory ID numbered under its owner. The owner's ID loses its count and the scan runs over
    ''' the owner's accessories. The result is the owner ID, the item separator and the accessory's
    ''' own part: owner "12", number 3 and the dash give "12-3", or "12-C" under alphabetic counts.
    ''' Under ISO style the own part is the number alone, without prefix or count.
    ''' </summary>
    Private Function GetItemIDForNewCompSubItemAccessory(ModelCode As String, CompIDForAccry As String,
                                              DrgSettings As HyDrawCAD2021_Utility.Settings,
                                              ByRef CompCodeOrISOPrefix As String, ForAccessory As Boolean,
                                              isComponentAccessory As Boolean, Comp As Object, ComponentModelCode As String,
                                              ByRef IdenticalItemDetails As ItemIDObjectDetails,
                                              ByRef ItemCountList As SortedList,
                                              ByRef ItemIDSeqNum As String,
                                              ByRef ItemIDCount As String,
                                              SeqNumToExclude As SortedList) As String
        If CompCodeOrISOPrefix Is Nothing Then CompCodeOrISOPrefix = String.Empty
        ItemCountList = New SortedList
        CompIDForAccry = RemoveCountFromCompItemID(CompIDForAccry, DrgSettings)
        GetNewItemIDSeqNumAndCountForCompSubItemAccessory(DrgSettings, ModelCode, CompIDForAccry, CompCodeOrISOPrefix, IdenticalItemDetails, ItemIDSeqNum, ItemIDCount,
                                   ItemCountList, SeqNumToExclude, Comp, ComponentModelCode, ForAccessory, isComponentAccessory)
        Dim SeqNum As String = ItemIDSeqNum

        If DrgSettings.DisplayAccessoryItemIDAsPerComponent And DrgSettings.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
            ' 3 + 64 is the code for "C".
            SeqNum = Chr(SeqNum + 64)
        End If
        Dim CompItemID As String = SeqNum
        If Not DrgSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kISOStyle Then
            CompItemID = GetItemIDValue(CompCodeOrISOPrefix, SeqNum, ItemIDCount, DrgSettings.ComponentItemIDSeparator, DrgSettings.CompGroupIdenticalItems)
        End If
        ' An empty owner ID leaves the accessory's own part without a prefix.
        If CompIDForAccry <> String.Empty Then
            If DrgSettings.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                CompItemID = CompIDForAccry & "-" & CompItemID
            ElseIf DrgSettings.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                CompItemID = CompIDForAccry & "." & CompItemID
            Else 'Separator
                CompItemID = CompIDForAccry & CompItemID
            End If
        End If
        Return CompItemID
    End Function

    ''' <summary>
    ''' Joins prefix, number and count. The count and its separator are added only when a count
    ''' exists and grouping is on: "P", "5" and "2" give "P5-2" with the dash and "P52" with no
    ''' separator, while an empty count gives "P5".
    ''' </summary>
    Private Function GetItemIDValue(CompCodeOrISOPrefix As String, ItemIDSeqNum As String,
                                    ItemIDCount As String, ItemIDSeparator As HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator,
                                    GroupIdenticalItems As Boolean) As String
        Dim separator As String = String.Empty
        If ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
            separator = "-"
        ElseIf ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
            separator = "."
        End If
        If ItemIDCount <> String.Empty And GroupIdenticalItems Then
            Return CompCodeOrISOPrefix + ItemIDSeqNum + separator + ItemIDCount
        Else
            Return CompCodeOrISOPrefix + ItemIDSeqNum
        End If
    End Function

    ''' <summary>
    ''' Decides whether a replacement keeps the replaced item's ID. The old ID is kept when both
    ''' parse to the same number or when neither has a count; otherwise the new ID is used.
    ''' Replacing "5" with new "7" keeps "5", and under kOption3 replacing "5-1" with "7" gives "7".
    ''' </summary>
    Private Function GetNewIDForReplacedItem(DrgSettings As HyDrawCAD2021_Utility.Settings,
                                             NewItemID As String, ReplacedItemID As String) As String
        Dim OldSeqNo, OldCount, newSeqNo, NewCount As Integer
        OldSeqNo = GetSequenceNoFromItemID(DrgSettings, ReplacedItemID, OldCount)
        newSeqNo = GetSequenceNoFromItemID(DrgSettings, NewItemID, NewCount)
        If newSeqNo = OldSeqNo Then
            Return ReplacedItemID
        Else
            If NewCount = 0 And OldCount = 0 Then
                Return ReplacedItemID
            Else
                Return NewItemID
            End If
        End If
    End Function

    ''' <summary>
    ''' Start number from the start-with text. "5" gives 5, and a single letter gives its position,
    ''' "C" giving 3. Text ending in a digit gives its longest numeric tail, "P12" giving 12. Text
    ''' ending in letters converts the trailing letters, "P5AB" giving 28.
    ''' </summary>
    Private Shared Function GetItemIDStartingNumber(ItemIDStratWith As String) As Integer
        If IsNumeric(ItemIDStratWith) Then
            Return CInt(ItemIDStratWith)
        ElseIf ItemIDStratWith.Length = 1 Then
            Return Asc(ItemIDStratWith) - 64
        Else
            Dim LastID As String = ItemIDStratWith.Substring(ItemIDStratWith.Length - 1, 1)
            If IsNumeric(LastID) Then
                For i As Integer = 1 To ItemIDStratWith.Length - 1
                    Dim NumericValue As String = ItemIDStratWith.Substring(i, ItemIDStratWith.Length - i)
                    If IsNumeric(NumericValue) Then
                        Return CInt(NumericValue)
                    End If
                Next

            Else
                Dim seqNum As Integer = 0
                Dim CharAsString As String = LastID
                For i As Integer = ItemIDStratWith.Length - 2 To 0 Step -1
                    Dim Val As String = ItemIDStratWith.Substring(i, 1)
                    If Not IsNumeric(Val) Then
                        CharAsString = Val + CharAsString
                    Else
                        Exit For
                    End If
                Next
                seqNum = ConvertIDTextSeqNumber(CharAsString)
                Return seqNum
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads letters as a base-26 number with A as 1: "C" gives 3, "AB" gives 1 × 26 + 2 = 28 and
    ''' "ABC" gives 676 + 52 + 3 = 731. The result is returned as text.
    ''' </summary>
    Private Shared Function ConvertIDTextSeqNumber(IDText As String) As String
        Dim seqnum As Integer
        Dim len As Integer = IDText.Length

        For i As Integer = 1 To len
            If i = 1 Then
                seqnum = Asc(IDText.Substring(len - i, 1)) - 64
            Else
                seqnum = seqnum + (Asc(IDText.Substring(len - i, 1)) - 64) * (26 ^ (i - 1))
            End If
        Next
        Return seqnum
    End Function

    ''' <summary>
    ''' Inverse for one and two letters. 3 gives "C"; 28 leaves remainder 2 for "B" and 26 for "A",
    ''' giving "AB"; 52 gives "AZ". Numbers above 702 take a third letter from what remains after
    ''' the 676s.
    ''' </summary>
    Private Shared Function ConvertSeqNumberToIDText(SeqNumber As Integer) As String
        If SeqNumber > 26 Then
            Dim val As String = String.Empty
            Dim lastByte As String = String.Empty
            Dim quotient As Integer = 0
            quotient = SeqNumber
            Do While quotient > 26
                quotient -= 26
            Loop
            lastByte = Chr(quotient + 64)
            SeqNumber -= quotient
            If SeqNumber > 676 Then
                quotient = SeqNumber
                Do While quotient > 676
                    quotient -= 676
                Loop
                lastByte = Chr(quotient / 26 + 64) & lastByte
                SeqNumber -= quotient
                Return Chr(SeqNumber / 676 + 64) & lastByte
            Else
                Return Chr(SeqNumber / 26 + 64) & lastByte
            End If
        Else
            Return Chr(SeqNumber + 64)
        End If
    End Function

End Class
