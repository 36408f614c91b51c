' Assigns, strips and clears item IDs on drawn symbols and their accessories, guided by the
' drawing's Settings for naming style, separator, numbering mode and balloons. Both AssignItemID
' overloads follow one path: read the settings, choose a prefix (the ISO prefix, or the component
' code when grouping by code), open a transaction, number the component through ItemIDUtility,
' then number its accessories with the component's resulting ID as their assembly ID. The first
' overload reads component data from the block entity and also sets text height and balloons,
' while the second works on a component object the caller passes in. AssignItemIDToCompAccessory
' either renumbers or clears accessory IDs, and the two sub-ID routines add or remove the first
' accessory suffix on a component's own ID. Every routine works through the shared
' ActiveDWGDocument and ActiveHydrawSystem members.
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_InsertSymbol
Imports HyDrawSystem
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Partial Public Class HyDrawObjectsManager
    Implements IExtensionApplication



    ''' <summary>
    ''' Call from CAD to Assign ItemID for symbol entity ID
    ''' </summary>
    ''' <param name="SymbolID"></param>
    ''' <param name="RepalcedItemID"></param>
    ''' <remarks></remarks>
    Public Shared Sub AssignItemID(ByVal SymbolID As ObjectId, Optional ByVal RepalcedItemID As String = "", Optional ByVal ReplacedSymbolHandle As String = "")
        ' A null ObjectId ends the call before any settings are read or any transaction is opened.
        If SymbolID.IsNull Then
            Exit Sub
        End If
        ' Starts at zero and is passed first to the component numbering call and then to the
        ' accessory numbering call, so both work with the same variable.
        Dim NewItemInt As Int32

        ' The drawing settings are read once here and drive every later branch: naming style,
        ' grouping, hose handling, automatic numbering and balloon types.
        Dim DRGSetting As Settings = CUtility.ReadData(ActiveDWGDocument)

        ' A replaced ID has the symbol's assembly ID cut out, along with one leading and one
        ' trailing "." or "-". For example, "12.3" with assembly "12" becomes ".3" and then "3",
        ' and "3-12" becomes "3". Only one occurrence is removed: a leading one, else a trailing
        ' one, else the first. In this
        ' overload the stripping happens only when DisplayAssemblyID is on.
        If Not RepalcedItemID = "" Then
            Dim SymProp As New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)
            If DRGSetting.DisplayAssemblyID Then
                Dim AssemblyID As String = SymProp.GetAssemblyID(SymbolID)
                If Not AssemblyID = "" Then
                    If RepalcedItemID.Contains(AssemblyID) Then
                        RepalcedItemID = RemoveAssemblyID(RepalcedItemID, AssemblyID)
                        If RepalcedItemID.StartsWith(".") Or RepalcedItemID.StartsWith("-") Then
                            RepalcedItemID = RepalcedItemID.Remove(0, 1)
                        End If
                        If RepalcedItemID.EndsWith(".") Or RepalcedItemID.EndsWith("-") Then
                            RepalcedItemID = RepalcedItemID.Remove(RepalcedItemID.Length - 1, 1)
                        End If
                    End If
                End If
            End If
        End If
        Dim strISO As String = String.Empty

        If DRGSetting.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then

            ' The ISO prefix is fetched only for ISO naming, and otherwise the prefix stays empty.
            ' It can still be replaced further down by a component code when GroupByComponentCode
            ' is on.
            strISO = CUtility.GetISOPrefix(ActiveDWGDocument)

        End If
        Dim SymProp2 As New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)


        Dim ItemIDOBJ As New ItemIDObjectDetails
        Dim Seperator As String = String.Empty
        Dim AssyId As String = String.Empty
        Dim objTran As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction()
        Try
            ' Before anything is numbered, the replaced symbol's entry is removed from the active
            ' system, but only when a handle was given and the system actually holds an item under
            ' it.
            If ReplacedSymbolHandle <> String.Empty Then
                If Not ActiveHydrawSystem.GetItembyID(ReplacedSymbolHandle) Is Nothing Then
                    ActiveHydrawSystem.RemoveItembyID(ReplacedSymbolHandle)
                End If
            End If

            ' The entity is only opened for reading here. All changes go through SymbolProperty
            ' calls made while this transaction is open.
            Dim BR As Entity = objTran.GetObject(SymbolID, OpenMode.ForRead)
            Dim utility As New ItemIDUtility(ActiveDWGDocument, ActiveHydrawSystem)
            ' A block that is not a valid symbol gets no changes, but the empty transaction is
            ' still committed.
            If SymProp2.IsValidSymbol(BR) Then
                Dim ComponentType As String = SymProp2.GetComponentType(BR)
                Dim bIncludedinPartsList As Boolean = False
                ' Regular component symbols take this branch. Symbols flagged as none-component
                ' are handled further down, where envelopes are still numbered and everything else
                ' has its ID cleared.
                If Not SymProp2.IsNoneComponentSymbol(BR) Then
                    If SymProp2.IsEnvelope(BR) Then
                        Dim EnvlpComp As New Envelope
                        SymProp2.ReadData(BR, EnvlpComp)
                        bIncludedinPartsList = False
                        ' Envelopes are numbered with the envelope flag set to True and with no
                        ' replaced ID, so an ID passed in for replacement is never reused for an
                        ' envelope.
                        If EnvlpComp.InternalProperties("IncludedinPartsList").Value Then
                            If DRGSetting.GroupByComponentCode Then
                                ' The component code replaces the prefix for the rest of the call,
                                ' so the accessories numbered below are grouped under the same
                                ' code.
                                strISO = EnvlpComp.InternalProperties("ComponentCode").Value
                            End If
                            utility.AssignNewItemIDToComponent(EnvlpComp, True, strISO, DRGSetting, SymbolID, NewItemInt, "")
                            bIncludedinPartsList = True
                        End If
                        If EnvlpComp.Accessories.Count > 0 Then
                            ' Read after the component call, so the accessories take whatever ID
                            ' that call left on the envelope symbol as their assembly ID.
                            AssyId = EnvlpComp.Symbol.ItemID.Value.ToString.ToString
                            ' The parts-list flag tells the accessory numbering whether the owning
                            ' envelope is itself listed. With no accessories, no save happens.
                            utility.AssignNewItemIDToAccessories(EnvlpComp.Accessories, strISO, bIncludedinPartsList, EnvlpComp.ModelData("ModelCode").Value, NewItemInt, AssyId, DRGSetting, SymbolID)
                            SymProp2.SaveEnvelopeAccessories(BR, EnvlpComp.Accessories)
                        End If
                    Else
                        Dim HydrwComp As New Component
                        SymProp2.ReadData(BR, HydrwComp)
                        Dim IsIncludedinPartsList As Boolean = False

                        If HydrwComp.InternalProperties("IncludedinPartsList").Value Then
                            ' Hoses get their own numbering unless the settings say hoses share
                            ' the component sequence. In that case they fall through to the
                            ' ordinary component branch below.
                            If IsHoseTypeComponent(HydrwComp) And Not DRGSetting.HoseItemIDSameAsComponent Then
                                ' In manual mode, the next free hose ID is taken from the drawing
                                ' and written directly. In automatic mode, ItemIDUtility decides
                                ' the ID.
                                If Not DRGSetting.AutomaticNumbering Then
                                    Dim newHoseID As String = CUtility.GetNewHoseID(ActiveDWGDocument)
                                    SymProp2.UpadateItemID(BR, newHoseID)
                                Else
                                    utility.AssignNewItemIDToHose(HydrwComp, DRGSetting, SymbolID)
                                End If
                                ' Text height and the hose balloon are applied in both numbering
                                ' modes, after the ID text has been written.
                                SymProp2.ChangeItemIDTextHeight(SymbolID, DRGSetting.ItemIDTextSize)
                                SymProp2.DrawBalloon(SymbolID, DRGSetting.HoseBalloonType)
                            Else
                                If Not DRGSetting.AutomaticNumbering Then
                                    ' Manual numbering takes the next ID from the drawing and
                                    ' writes it directly, so the prefix, replaced ID and
                                    ' NewItemInt play no part on this path.
                                    Dim newItemID As String = CUtility.GetNewItemID(ActiveDWGDocument)
                                    SymProp2.UpadateItemID(BR, newItemID)
                                Else
                                    If DRGSetting.GroupByComponentCode Then
                                        strISO = HydrwComp.InternalProperties("ComponentCode").Value
                                    End If
                                    ' This is the only call in this overload that receives the
                                    ' stripped replaced ID, so replacement reuse applies only to
                                    ' ordinary components in automatic mode.
                                    utility.AssignNewItemIDToComponent(HydrwComp, False, strISO, DRGSetting, SymbolID, NewItemInt, RepalcedItemID)
                                End If

                                SymProp2.ChangeItemIDTextHeight(SymbolID, DRGSetting.ItemIDTextSize)
                                ' The balloon style is chosen in a fixed order: subsystem first,
                                ' then hose, then envelope, then the default BalloonType.
                                If SymProp2.IsValidSubSystem(SymbolID) Then
                                    SymProp2.DrawBalloon(SymbolID, DRGSetting.SubSystemBalloonType)
                                ElseIf IsHoseTypeComponent(HydrwComp) Then
                                    SymProp2.DrawBalloon(SymbolID, DRGSetting.HoseBalloonType)
                                Else
                                    If SymProp2.IsEnvelope(SymbolID) Then
                                        SymProp2.DrawEnvelopeBalloon(SymbolID, DRGSetting.BalloonType)
                                    Else
                                        SymProp2.DrawBalloon(SymbolID, DRGSetting.BalloonType)
                                    End If

                                End If
                            End If
                            IsIncludedinPartsList = True
                        End If


                        ' Accessories are numbered even when the component is left out of the
                        ' parts list. The flag passed in tells the utility which case applies.
                        If HydrwComp.Accessories.Count > 0 Then
                            ' Taken after numbering, so the accessories nest under the component's
                            ' new ID, not its old one.
                            AssyId = HydrwComp.Symbol.ItemID.Value.ToString
                            utility.AssignNewItemIDToAccessories(HydrwComp.Accessories, strISO, IsIncludedinPartsList, HydrwComp.ModelData("ModelCode").Value, NewItemInt, AssyId, DRGSetting, SymbolID)
                            ' The accessory list changed in memory is written back onto the block
                            ' so it lasts beyond this call.
                            SymProp2.SaveAccessories(BR, HydrwComp.Accessories)
                        End If
                    End If

                Else
                    If SymProp2.IsEnvelope(BR) Then
                        Dim EnvlpComp As New Envelope
                        SymProp2.ReadData(BR, EnvlpComp)
                        Dim IsIncludedinPartsList As Boolean = False
                        If EnvlpComp.InternalProperties("IncludedinPartsList").Value Then
                            If DRGSetting.GroupByComponentCode Then
                                strISO = EnvlpComp.InternalProperties("ComponentCode").Value
                            End If
                            utility.AssignNewItemIDToComponent(EnvlpComp, True, strISO, DRGSetting, SymbolID, NewItemInt, "")
                            IsIncludedinPartsList = True
                        End If
                        If EnvlpComp.Accessories.Count > 0 Then
                            AssyId = EnvlpComp.Symbol.ItemID.Value.ToString
                            utility.AssignNewItemIDToAccessories(EnvlpComp.Accessories, strISO, IsIncludedinPartsList, EnvlpComp.ModelData("ModelCode").Value, NewItemInt, AssyId, DRGSetting, SymbolID)
                            SymProp2.SaveEnvelopeAccessories(BR, EnvlpComp.Accessories)
                        End If
                    Else
                        ' A none-component symbol that is not an envelope keeps no item ID: its ID
                        ' text is set to an empty string.
                        SymProp2.UpadateItemID(BR.ObjectId, String.Empty)
                    End If

                End If

            End If
            ' Any exception aborts the whole transaction and is reported on the command line.
            objTran.Commit()
        Catch ex As System.Exception
            objTran.Abort()
            ActiveDWGDocument.Editor.WriteMessage(vbLf & ex.Message)
        Finally
            objTran.Dispose()
        End Try
        ' Releases the SymbolProperty reference once the transaction has been disposed.
        SymProp2 = Nothing
    End Sub

    ''' <summary>
    ''' The item ID with one occurrence of the assembly ID cut out: a leading one, else a trailing
    ''' one, else the first.
    ''' </summary>
    Private Shared Function RemoveAssemblyID(ByVal ItemID As String, ByVal AssemblyID As String) As String
        ' Callers check Contains first, so IndexOf below always finds a match. A middle match such
        ' as "12" in "1.12.3" gives "1..3", and the callers then trim only the outer separators.
        If ItemID.StartsWith(AssemblyID) Then
            Return ItemID.Substring(AssemblyID.Length)
        ElseIf ItemID.EndsWith(AssemblyID) Then
            ' An ID such as "3-12" with assembly "12" becomes "3-" here, and the caller then drops
            ' the trailing "-".
            Return ItemID.Remove(ItemID.Length - AssemblyID.Length)
        End If
        Return ItemID.Remove(ItemID.IndexOf(AssemblyID), AssemblyID.Length)
    End Function


    ''' <summary>
    ''' Works on a component object the caller supplies rather than one read from the entity. It
    ''' also skips the symbol-validity and envelope checks made by the first overload.
    ''' </summary>
    Public Shared Sub AssignItemID(ByVal SymbolID As ObjectId, ByVal HydrwComp As HyDrawSystem.ComponentBase, Optional ByVal RepalcedItemID As String = "", Optional ByVal ReplacedSymbolHandle As String = "")
        If SymbolID.IsNull Or HydrwComp Is Nothing Then
            Exit Sub
        End If

        Dim NewItemInt As Int32

        ' When a replaced ID is given, no numbering happens at all. The stripped ID is written to
        ' both the entity text and the component, and ReplacedSymbolHandle is ignored.
        If Not RepalcedItemID = "" Then
            Dim SymProp As New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)
            ' Unlike the first overload, the assembly ID is stripped whatever DisplayAssemblyID is
            ' set to.
            Dim AssemblyID As String = SymProp.GetAssemblyID(SymbolID)
            If Not AssemblyID = "" Then
                If RepalcedItemID.Contains(AssemblyID) Then
                    RepalcedItemID = RemoveAssemblyID(RepalcedItemID, AssemblyID)
                    If RepalcedItemID.StartsWith(".") Or RepalcedItemID.StartsWith("-") Then
                        RepalcedItemID = RepalcedItemID.Remove(0, 1)
                    End If
                    If RepalcedItemID.EndsWith(".") Or RepalcedItemID.EndsWith("-") Then
                        RepalcedItemID = RepalcedItemID.Remove(RepalcedItemID.Length - 1, 1)
                    End If
                End If
            End If
            ' The ID is written even when no assembly ID was found, in which case the replaced ID
            ' goes through unchanged.
            SymProp.UpadateItemID(SymbolID, RepalcedItemID)
            HydrwComp.Symbol.ItemID.Value = RepalcedItemID
        Else
            Dim DRGSetting As Settings = CUtility.ReadData(ActiveDWGDocument)
            Dim strISO As String = String.Empty
            If DRGSetting.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
                strISO = CUtility.GetISOPrefix(ActiveDWGDocument)
            End If

            ' The transaction is opened only on the numbering path. The replaced-ID path above
            ' writes through SymbolProperty without one.
            Dim objTran As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction()
            Try
                If ReplacedSymbolHandle <> String.Empty Then
                    If Not ActiveHydrawSystem.GetItembyID(ReplacedSymbolHandle) Is Nothing Then
                        ActiveHydrawSystem.RemoveItembyID(ReplacedSymbolHandle)
                    End If
                End If
                Dim BR As Entity = objTran.GetObject(SymbolID, OpenMode.ForRead)
                Dim utility As New ItemIDUtility(ActiveDWGDocument, ActiveHydrawSystem)
                Dim ComponentType As String = HydrwComp.ComponentType
                Dim bIncludedinPartsList As Boolean = False
                If HydrwComp.InternalProperties("IncludedinPartsList").Value Then
                    ' Hoses with their own sequence always go through ItemIDUtility here, since
                    ' this overload has no manual-numbering branch and sets no text height or
                    ' balloons.
                    If IsHoseTypeComponent(HydrwComp) And Not DRGSetting.HoseItemIDSameAsComponent Then
                        utility.AssignNewItemIDToHose(HydrwComp, DRGSetting, SymbolID)
                    Else
                        If DRGSetting.GroupByComponentCode Then
                            strISO = HydrwComp.InternalProperties("ComponentCode").Value
                        End If
                        utility.AssignNewItemIDToComponent(HydrwComp, False, strISO, DRGSetting, SymbolID, NewItemInt, RepalcedItemID)
                    End If
                    bIncludedinPartsList = True
                End If
                ' Accessories are numbered on the passed object only. Unlike the first overload,
                ' nothing here saves them back onto the block.
                If HydrwComp.Accessories.Count > 0 Then
                    Dim AssyId As String = HydrwComp.Symbol.ItemID.Value.ToString
                    utility.AssignNewItemIDToAccessories(HydrwComp.Accessories, strISO, bIncludedinPartsList, HydrwComp.ModelData("ModelCode").Value, NewItemInt, AssyId, DRGSetting, SymbolID)
                End If
                objTran.Commit()
            Catch
                objTran.Abort()
                ' Unlike the first overload, the failure goes back to the caller after the abort,
                ' rather than being printed on the command line.
                Throw
            Finally
                objTran.Dispose()
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Allow you to assign/remove item id to comp accesories manually. It asigns id from accesory if exists.
    ''' </summary>
    ''' <param name="SymbolID">symbol id for the comp</param>
    ''' <param name="HydrwComp"></param>
    ''' <param name="ItemWithQMarkOnly">assign to only those accesories which has '?' mark</param>
    ''' <param name="FetchFromAcc">assign only if accesory has item code. Remove it if accessory dosent have itemcode</param>
    ''' <remarks></remarks>
    Public Shared Sub AssignItemIDToCompAccessory(ByVal SymbolID As ObjectId, ByVal HydrwComp As HyDrawSystem.ComponentBase, Optional ByVal ItemWithQMarkOnly As Boolean = True, Optional ByVal FetchFromAcc As Boolean = False, Optional IsReplaceAccessory As Boolean = False)
        ' Nothing is done for a null symbol or a missing component.
        If SymbolID.IsNull Or HydrwComp Is Nothing Then
            Exit Sub
        End If
        Dim DRGSetting As Settings = CUtility.ReadData(ActiveDWGDocument)
        ' Stores the flag in the class-level FetchFromAccessory before numbering runs. Nothing
        ' resets it afterwards, so it stays set after this call.
        FetchFromAccessory = FetchFromAcc
        Dim ComponentType As String = HydrwComp.ComponentType
        Dim bIncludedinPartsList As Boolean = False
        ' Ports always count as included, whatever their IncludedinPartsList property says.
        If ComponentType.ToUpperInvariant = "PORT" Then
            bIncludedinPartsList = True
        ElseIf HydrwComp.InternalProperties("IncludedinPartsList").Value Or (Not HydrwComp.InternalProperties("IncludedinPartsList").Value And Not DRGSetting.ExcludeAccessories) Then
            bIncludedinPartsList = True
        End If
        If bIncludedinPartsList Then


            Dim strISO As String = String.Empty
            If DRGSetting.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
                strISO = CUtility.GetISOPrefix(ActiveDWGDocument)
            End If
            ' Exceptions from numbering are reported on the command line. No transaction is opened on this path.
            Try
                Dim utility As New ItemIDUtility(ActiveDWGDocument, ActiveHydrawSystem)
                ' Passes the replace option to the utility before it numbers the accessories.
                utility.IsReplaceAccessories = IsReplaceAccessory
                If HydrwComp.Accessories.Count > 0 Then
                    Dim AssyId As String = HydrwComp.Symbol.ItemID.Value.ToString
                    Dim ModelCode As String = String.Empty
                    ' ModelCode stays empty when the model data has no such property, so a
                    ' component without one can still be numbered.
                    If HydrwComp.ModelData.PropertyExists("ModelCode") Then
                        ModelCode = HydrwComp.ModelData("ModelCode").Value
                    End If
                    Dim IncludeinPartsList As Boolean = False
                    ' This flag reflects only the component's own parts-list state. It can be
                    ' False even though the outer check let numbering go ahead because accessories
                    ' are not excluded.
                    If ComponentType.ToUpperInvariant = "PORT" Then
                        IncludeinPartsList = True
                    ElseIf HydrwComp.InternalProperties("IncludedinPartsList").Value Then
                        IncludeinPartsList = True
                    End If
                    ' A fresh counter starting at zero for each call, kept apart from the counters
                    ' used by AssignItemID.
                    Dim Item As Int32
                    ' ItemWithQMarkOnly is passed through, so by default only accessories marked
                    ' with '?' are given new IDs.
                    utility.AssignNewItemIDToAccessories(HydrwComp.Accessories, strISO, IncludeinPartsList, ModelCode, Item, AssyId, DRGSetting, SymbolID, ItemWithQMarkOnly)
                End If
            Catch ex As System.Exception
                ActiveDWGDocument.Editor.WriteMessage(vbLf & ex.Message)
            End Try
        Else
            Dim SymProp2 As New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)
            ' Checked once, because envelopes use separate routines both to update accessory text
            ' and to save accessories.
            Dim IsEvlope As Boolean = SymProp2.IsEnvelope(SymbolID)
            For i As Int32 = 0 To HydrwComp.Accessories.Count - 1
                Dim SysAcc As HyDrawSystem.Accessory = HydrwComp.Accessories(i)
                ' Each accessory's ID is emptied and made read-only. The index i is passed on so
                ' the display update finds the matching accessory on the symbol.
                HydrwComp.Accessories(i).ItemID.Value = String.Empty
                HydrwComp.Accessories(i).ItemID.IsReadonly = True
                If IsEvlope Then
                    SymProp2.UpdateEnvelopeAccessoryID(SymbolID, SysAcc.NameID, String.Empty, DRGSetting.ItemIDTextSize, False, i)
                Else
                    SymProp2.UpdateAccessoryItemID(SymbolID, SysAcc.NameID, String.Empty, DRGSetting.ItemIDTextSize, False, i)
                End If
            Next
            ' Saving is skipped when there are no accessories, so no transaction is opened for an
            ' empty list.
            If HydrwComp.Accessories.Count > 0 Then
                Dim objTran As Transaction = ActiveDWGDocument.TransactionManager.StartTransaction()
                Try
                    Dim BR As Entity = objTran.GetObject(SymbolID, OpenMode.ForRead)
                    If IsEvlope Then
                        SymProp2.SaveEnvelopeAccessories(BR, HydrwComp.Accessories)
                    Else
                        SymProp2.SaveAccessories(BR, HydrwComp.Accessories)
                    End If
                    objTran.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    objTran.Abort()
                Finally
                    objTran.Dispose()
                End Try
            End If
            SymProp2 = Nothing
        End If

    End Sub

    Public Shared Sub AddSubItemIDToCompID(ByVal oEntity As Entity, ByVal HydrwComp As HyDrawSystem.ComponentBase, DRGSetting As Settings, SymProp As HyDrawCAD_InsertSymbol.SymbolProperty)
        Dim itemid As String = HydrwComp.Symbol.ItemID.Value
        ' A suffix is added only when the first-accessory display option is on and the component
        ' has at least one accessory. Otherwise neither the entity nor the component is touched.
        If DRGSetting.DisplayItemIDAsNo1 And HydrwComp.Accessories.Count > 0 Then

            ' The suffix is built from the settings. For ID "5", alphabetic with dash gives "5-A",
            ' numeric with dot gives "5.1", and numeric with no separator gives "51".
            If DRGSetting.AccessoryItemIDCount = Settings.EnumItemIDCount.kAlphabetic Then

                If DRGSetting.ItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then
                    itemid = itemid + "-" + "A"
                ElseIf DRGSetting.ItemIDSeparator = Settings.EnumItemIDSeparator.kDot Then
                    itemid = itemid + "." + "A"
                Else
                    itemid = itemid + "A"
                End If
            Else
                If DRGSetting.ItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then
                    itemid = itemid + "-" + "1"
                ElseIf DRGSetting.ItemIDSeparator = Settings.EnumItemIDSeparator.kDot Then
                    itemid = itemid + "." + "1"
                Else
                    itemid = itemid + "1"
                End If
            End If

            ' The entity text is updated only for component symbols, and envelopes use their own
            ' display-text call. The component object and balloons are updated in every case.
            If Not SymProp.IsNoneComponentSymbol(oEntity) Then
                If SymProp.IsEnvelope(oEntity) Then
                    SymProp.UpdateEnvelopeDisplayText(oEntity.ObjectId, "ItemID", itemid)
                Else
                    SymProp.UpadateItemID(oEntity.ObjectId, itemid)
                End If
            End If

            HydrwComp.Symbol.ItemID.Value = itemid
            ' Balloons are redrawn after the ID text changes so they match the new ID.
            SymProp.ReDrawSymbolsBalloons(oEntity.ObjectId)
        End If
    End Sub


    ''' <summary>RemoveSubItemIDFromCompID</summary>
    ''' <param name="oEntity"></param>
    ''' <param name="HydrwComp"></param>
    ''' <param name="DRGSetting"></param>
    ''' <param name="SymProp"></param>
    ''' <remarks></remarks>
    Public Shared Sub RemoveSubItemIdFromCompId(ByVal oEntity As Entity, ByVal HydrwComp As HyDrawSystem.ComponentBase, DRGSetting As Settings, SymProp As HyDrawCAD_InsertSymbol.SymbolProperty)
        ' The component part of the current ID is worked out by ItemIDUtility from the separator
        ' settings. It is written back the same way AddSubItemIDToCompID writes, but with no check
        ' of the display option or the accessory count.
        Dim itemid As String = ItemIDUtility.GetCompIDforAccessoryFromCompITemID(DRGSetting, HydrwComp.Symbol.ItemID.Value)
        If Not SymProp.IsNoneComponentSymbol(oEntity) Then
            If SymProp.IsEnvelope(oEntity) Then
                SymProp.UpdateEnvelopeDisplayText(oEntity.ObjectId, "ItemID", itemid)
            Else
                SymProp.UpadateItemID(oEntity.ObjectId, itemid)
            End If
        End If

        HydrwComp.Symbol.ItemID.Value = itemid
        SymProp.ReDrawSymbolsBalloons(oEntity.ObjectId)

    End Sub
    ''' <summary>
    ''' Both arguments are passed by reference, so ItemIDUtility can change the accessory and the
    ''' system accessory list the caller holds.
    ''' </summary>
    Public Shared Sub AssignItemIDToSystemAccessory(ByRef SysAcc As Accessory, ByRef SystemAccessories As Accessories)

        Dim DRGSetting As Settings = CUtility.ReadData(ActiveDWGDocument)
        Dim strISO As String = String.Empty
        ' The prefix rule matches the other routines: ISO naming uses the drawing's ISO prefix,
        ' and any other style leaves it empty.
        If DRGSetting.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
            strISO = CUtility.GetISOPrefix(ActiveDWGDocument)
        End If
        Dim objTran As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction()
        Try
            Dim ItemID As String = CUtility.GetNewItemID(ActiveDWGDocument)
            Dim NewItemInt As Int32
            Dim utility As New ItemIDUtility(ActiveDWGDocument, ActiveHydrawSystem)
            ' NewItemInt starts at zero for each call, and SystemAccessories is passed so the
            ' utility can see the existing system accessories.
            utility.AssignNewItemIDToSystemAccessory(SysAcc, strISO, DRGSetting, NewItemInt, SystemAccessories)
            objTran.Commit()
        Catch
            ' A failure is swallowed after the abort, so the caller gets no error and the
            ' accessory may keep its earlier ID.
            objTran.Abort()
        Finally
            objTran.Dispose()
        End Try
    End Sub



End Class
