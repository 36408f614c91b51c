' Assigns item identifiers to the components in ArrComponents and writes them into the drawing. A
' first pass walks the list in order and compares each component with the next one. From that it
' fills three parallel arrays: a code prefix, a number, and a count that marks runs of identical
' neighbours. The naming style, the grouping setting and the shared start values NumberStartAt and
' ItemIdStartAt decide which rule applies. A second pass turns each slot into an ID string, stores
' it and the assembly ID on the symbol, refreshes the displayed text and redraws the balloon, then
' advances the start values so a later call continues the sequence.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports RenneRo

Imports HyDrawCAD2021_Utility
Imports HyDrawCAD2021_Utility.Settings
Imports HyDrawCAD_CommonFunction

Partial Public Class FGenerateItem
    Inherits System.Windows.Forms.Form

#Region " Variables Declaration "
#End Region

    ''' <summary>
    ''' Expects ArrComponents to hold the components at indices 1 to totalSymbol in the order they
    ''' should be numbered, because grouping only ever joins adjacent entries. It changes
    ''' NumberStartAt and ItemIdStartAt as a side effect, so a second call numbers its items after
    ''' those of the first.
    ''' </summary>
    Public Sub AssignComponentID()
        ' Each array runs from 0 to totalSymbol and slot 0 is never used, so slot k belongs to
        ' ArrComponents(k). Countnumber stays 0 for an item with no identical neighbour and runs
        ' 1, 2, 3 within a run of identical items.
        Dim ComponentNumber(totalSymbol) As Integer
        Dim Countnumber(totalSymbol) As Integer
        Dim ComponentCode(totalSymbol) As String
        Dim GlobComponentNumber As String = ""
        Dim i As Short = 0

        ' Each loop step fills slot i+1 from a comparison of items i and i+1. Slot 1 is set only
        ' in the i = 1 branch, and the last step fills slot totalSymbol.
        If totalSymbol > 1 Then
            For i = 1 To totalSymbol - 1
                If i = 1 Then
                    ' A non-empty ItemIdStartAt replaces the code-and-number scheme: the code slot
                    ' carries the whole ID and the number is 0.
                    If ItemIdStartAt <> String.Empty Then
                        ComponentCode(i) = ItemIdStartAt
                        ComponentNumber(i) = 0
                        Countnumber(i) = 0

                    Else
                        ' Without a start ID, the first item numbers from NumberStartAt. When
                        ' grouping by component code, its code comes from the ComponentCode
                        ' property stored on the symbol.
                        If oHyDwSetting.GroupByComponentCode = True Then
                            ComponentCode(i) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(i).SymbolObjID, "ComponentCode")
                        End If

                        ComponentNumber(i) = NumberStartAt
                        Countnumber(i) = 0
                    End If

                    ' Sequential style never groups identical items. With grouping, consecutive
                    ' items of the same non-blank component type (case-insensitive) share the code
                    ' and count up, while a type change fetches a new code and restarts at
                    ' NumberStartAt; types A, A, B starting from 1 give 1, 2, 1. Without grouping,
                    ' every item takes the next number.
                    If OnamingStyle = EnumNamingStyle.kOptionSequential Then

                        If ItemIdStartAt <> String.Empty Then
                            ItemIdStartAt = CUtility.GetNewItemID(ItemIdStartAt)
                            ComponentCode(i + 1) = ItemIdStartAt
                            ComponentNumber(i + 1) = 0
                            Countnumber(i + 1) = 0

                        ElseIf oHyDwSetting.GroupByComponentCode = True Then
                            If UCase(ArrComponents(i).ComponentType) = UCase(ArrComponents(i + 1).ComponentType) And ArrComponents(i).ComponentType.Trim <> "" And ArrComponents(i + 1).ComponentType.Trim <> "" Then
                                ComponentCode(i + 1) = ComponentCode(i)
                                ComponentNumber(i + 1) = ComponentNumber(i) + 1
                                Countnumber(i + 1) = 0
                            Else
                                ComponentCode(i + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(i + 1).SymbolObjID, "ComponentCode")
                                ComponentNumber(i + 1) = NumberStartAt
                                Countnumber(i + 1) = 0
                            End If
                        Else
                            ' NumberStartAt itself moves here, so after the loop it holds the last
                            ' number handed out.
                            NumberStartAt = NumberStartAt + 1
                            ComponentNumber(i + 1) = NumberStartAt
                            Countnumber(i + 1) = 0
                        End If
                    ElseIf OnamingStyle = EnumNamingStyle.kISOStyle Then
                        ' ISO numbering of a list with several items restarts at 1 whatever the
                        ' incoming NumberStartAt is. The first two items get 1 and 2, and later
                        ' steps continue from there.
                        NumberStartAt = 1
                        ComponentNumber(i) = NumberStartAt
                        NumberStartAt = NumberStartAt + 1
                        ComponentNumber(i + 1) = NumberStartAt
                        Countnumber(i + 1) = 0
                    Else
                        ' The remaining styles group identical neighbours: same non-blank model
                        ' code ignoring case, and same subsystem flag. Such neighbours share one
                        ' number and get counts 1, 2, and so on. For example, models X, X, Y from
                        ' 5 without code grouping give number 5 count 1, number 5 count 2, then
                        ' number 6 count 0.
                        If UCase(ArrComponents(i).ModelCode) = UCase(ArrComponents(i + 1).ModelCode) And ArrComponents(i).ModelCode.Trim <> "" And ArrComponents(i + 1).ModelCode.Trim <> "" And ArrComponents(i).IsSubSystem = ArrComponents(i + 1).IsSubSystem Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                If UCase(ArrComponents(i).ComponentType) = UCase(ArrComponents(i + 1).ComponentType) And ArrComponents(i).ComponentType.Trim <> "" And ArrComponents(i + 1).ComponentType.Trim <> "" Then
                                    ComponentCode(i + 1) = ComponentCode(i)
                                Else
                                    ComponentCode(i + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(i + 1).SymbolObjID, "ComponentCode")
                                End If
                            End If

                            ' Marks the first item as the start of a run by moving its count from
                            ' 0 to 1, so that the next item gets 2.
                            Countnumber(i) += 1
                            ComponentNumber(i + 1) = ComponentNumber(i)
                            Countnumber(i + 1) = Countnumber(i) + 1
                        Else
                            ' The run is broken, so numbering follows the sequential rules. With
                            ' grouping, the number continues within a component type and restarts
                            ' at NumberStartAt on a type change.
                            If oHyDwSetting.GroupByComponentCode = True Then
                                If UCase(ArrComponents(i).ComponentType) = UCase(ArrComponents(i + 1).ComponentType) And ArrComponents(i).ComponentType.Trim <> "" And ArrComponents(i + 1).ComponentType.Trim <> "" Then
                                    ComponentCode(i + 1) = ComponentCode(i)
                                    ComponentNumber(i + 1) = ComponentNumber(i) + 1
                                    Countnumber(i + 1) = 0
                                Else
                                    ComponentCode(i + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(i + 1).SymbolObjID, "ComponentCode")
                                    ComponentNumber(i + 1) = NumberStartAt
                                    Countnumber(i + 1) = 0
                                End If
                            Else
                                NumberStartAt = NumberStartAt + 1
                                ComponentNumber(i + 1) = NumberStartAt
                                Countnumber(i + 1) = 0
                            End If
                        End If
                    End If

                    'i =1

                Else
                    ' From the second step on, the same per-style rules fill slot i+1, because
                    ' slot i is already set.
                    If OnamingStyle = EnumNamingStyle.kOptionSequential Then

                        If ItemIdStartAt IsNot String.Empty Then
                            ItemIdStartAt = CUtility.GetNewItemID(ItemIdStartAt)
                            ComponentCode(i + 1) = ItemIdStartAt
                            ComponentNumber(i + 1) = 0
                            Countnumber(i + 1) = 0

                        ElseIf oHyDwSetting.GroupByComponentCode = True Then
                            If UCase(ArrComponents(i).ComponentType) = UCase(ArrComponents(i + 1).ComponentType) And ArrComponents(i).ComponentType.Trim <> "" And ArrComponents(i + 1).ComponentType.Trim <> "" Then
                                ComponentCode(i + 1) = ComponentCode(i)
                                ComponentNumber(i + 1) = ComponentNumber(i) + 1
                                Countnumber(i + 1) = 0
                            Else
                                ComponentCode(i + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(i + 1).SymbolObjID, "ComponentCode")
                                ComponentNumber(i + 1) = NumberStartAt
                                Countnumber(i + 1) = 0
                            End If
                        Else
                            NumberStartAt = NumberStartAt + 1
                            ComponentNumber(i + 1) = NumberStartAt
                            Countnumber(i + 1) = 0
                        End If
                    ElseIf OnamingStyle = EnumNamingStyle.kISOStyle Then
                        ' ISO keeps counting from the value set in the first step, one number per
                        ' item.
                        NumberStartAt = NumberStartAt + 1
                        ComponentNumber(i + 1) = NumberStartAt
                        Countnumber(i + 1) = 0
                    Else

                        If UCase(ArrComponents(i).ModelCode) = UCase(ArrComponents(i + 1).ModelCode) And ArrComponents(i).ModelCode.Trim <> "" And ArrComponents(i + 1).ModelCode.Trim <> "" And ArrComponents(i).IsSubSystem = ArrComponents(i + 1).IsSubSystem Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                If UCase(ArrComponents(i).ComponentType) = UCase(ArrComponents(i + 1).ComponentType) And ArrComponents(i).ComponentType.Trim <> "" And ArrComponents(i + 1).ComponentType.Trim <> "" Then
                                    ComponentCode(i + 1) = ComponentCode(i)
                                Else
                                    ComponentCode(i + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(i + 1).SymbolObjID, "ComponentCode")
                                End If
                            End If

                            ' Item i starts a new run only if it differs from item i-1. In that
                            ' case its count is still 0 and becomes 1. Inside a run, its count was
                            ' already set by the previous step and must not be raised again.
                            If UCase(ArrComponents(i - 1).ModelCode) = UCase(ArrComponents(i).ModelCode) And ArrComponents(i - 1).IsSubSystem = ArrComponents(i).IsSubSystem Then
                            Else
                                Countnumber(i) += 1
                            End If

                            ' The next item shares the number and continues the count, giving
                            ' counts 1, 2, 3 across three identical items.
                            ComponentNumber(i + 1) = ComponentNumber(i)
                            Countnumber(i + 1) = Countnumber(i) + 1
                        Else
                            ' The run is broken, so numbering is handled as in the first step.
                            If oHyDwSetting.GroupByComponentCode = True Then
                                If UCase(ArrComponents(i).ComponentType) = UCase(ArrComponents(i + 1).ComponentType) And ArrComponents(i).ComponentType.Trim <> "" And ArrComponents(i + 1).ComponentType.Trim <> "" Then
                                    ComponentCode(i + 1) = ComponentCode(i)
                                    ComponentNumber(i + 1) = ComponentNumber(i) + 1
                                    Countnumber(i + 1) = 0
                                Else
                                    ComponentCode(i + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(i + 1).SymbolObjID, "ComponentCode")
                                    ComponentNumber(i + 1) = NumberStartAt
                                    Countnumber(i + 1) = 0
                                End If
                            Else
                                NumberStartAt = NumberStartAt + 1
                                ComponentNumber(i + 1) = NumberStartAt
                                Countnumber(i + 1) = 0
                            End If
                        End If
                    End If
                End If
            Next

        ElseIf totalSymbol = 1 Then

            ' A single item: i is still 0 here, so slot i+1 is slot 1. Unlike the case with
            ' several items, ISO style takes NumberStartAt + 1 and advances the shared value, so 4
            ' gives item number 5.
            If OnamingStyle = EnumNamingStyle.kISOStyle Then
                ComponentNumber(i + 1) = NumberStartAt + 1
                NumberStartAt = NumberStartAt + 1
                Countnumber(i + 1) = 0

            Else
                If ItemIdStartAt <> String.Empty Then
                    ComponentCode(i + 1) = ItemIdStartAt
                    ComponentNumber(i + 1) = 0
                    Countnumber(i + 1) = 0

                Else

                    If oHyDwSetting.GroupByComponentCode = True Then
                        ComponentCode(i + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(i + 1).SymbolObjID, "ComponentCode")
                    End If

                    ComponentNumber(i + 1) = NumberStartAt
                    Countnumber(i + 1) = 0
                End If
            End If

        Else
            ' With no items nothing is written, the start values stay unchanged and the screen is
            ' not refreshed.
            Exit Sub
        End If

        ' Any exception ends the loop and is shown in a message. Later items keep their earlier
        ' identifiers, and the start values below still advance.
        Try

            Dim oStr As String = String.Empty

            For i = 1 To totalSymbol
                Dim sym_id As Autodesk.AutoCAD.DatabaseServices.ObjectId = ArrComponents(i).SymbolObjID
                ' sym_data is late-bound and may be Nothing, so every write through it is guarded.
                Dim sym_data As Object = GetCompObject(sym_id)

                oStr = String.Empty

                ' ISO IDs are built from installation number, medium code, circuit number and item
                ' number. For example, installation 2, medium W, circuit 3 and number 4 give
                ' 2-W3.4. The separator and 1 are appended when DisplayItemIDAsNo1 is set and an
                ' accessory is present.
                If OnamingStyle = EnumNamingStyle.kISOStyle Then

                    If installationNumber <> "" Then
                        oStr &= installationNumber & "-"
                    End If
                    If MediumCode.Trim <> "" Then
                        oStr &= MediumCode.Trim
                    End If

                    If oHyDwSetting.DisplayItemIDAsNo1 And IsAccessoryPresent(sym_id) Then
                        Dim suffix = "1"
                        oStr &= circuitNumber & "." & ComponentNumber(i) & ItemIdSeparator & suffix
                    Else
                        oStr &= circuitNumber & "." & ComponentNumber(i)
                    End If
                    Dim oNewPrefix As String = String.Empty
                    Dim sPrefix = CUtility.GetISOPrefix(acDoc)
                    ' The part before the last dot is the ISO prefix, 2-W3 in that example, and it
                    ' is stored in the document only when it differs from the one already saved.
                    ' With no dot, or a dot at position 0, the prefix is empty.
                    Dim nIndex As Integer = oStr.LastIndexOf(".")

                    If nIndex > 0 Then oNewPrefix = oStr.Substring(0, nIndex)

                    If oNewPrefix <> sPrefix Then
                        CUtility.SaveISOPrefix(oNewPrefix, acDoc)
                    End If
                Else
                    ' A non-zero count exists only for items in a run of identical neighbours, set
                    ' by the last naming branch. The style decides how the count is joined to the
                    ' shared number.
                    If Countnumber(i) <> 0 Then
                        If OnamingStyle = EnumNamingStyle.kOption1 Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                oStr = ComponentCode(i)
                            End If

                            ' The accessory suffix is 1, or whatever GetSuffixChar returns for 1
                            ' when IsAccerySubIDNumeric is False, and it is joined with
                            ' ItemIdSeparator.
                            If oHyDwSetting.DisplayItemIDAsNo1 And IsAccessoryPresent(sym_id) Then
                                Dim suffix = "1"
                                If IsAccerySubIDNumeric = False Then
                                    suffix = GetSuffixChar(CInt(suffix))
                                End If
                                ' Option 1 appends GetSuffixChar of the count directly to the
                                ' number. Options 2 and 3 join the count with a dot or a dash
                                ' instead, giving 5.2 or 5-2.
                                oStr &= ComponentNumber(i) & GetSuffixChar(Countnumber(i)) & ItemIdSeparator & suffix
                            Else
                                oStr &= ComponentNumber(i) & GetSuffixChar(Countnumber(i))
                            End If

                        ElseIf OnamingStyle = EnumNamingStyle.kOption2 Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                oStr = ComponentCode(i)
                            End If

                            If oHyDwSetting.DisplayItemIDAsNo1 And IsAccessoryPresent(sym_id) Then
                                Dim suffix = "1"
                                If IsAccerySubIDNumeric = False Then
                                    suffix = GetSuffixChar(CInt(suffix))
                                End If
                                oStr &= ComponentNumber(i) & "." & Countnumber(i) & ItemIdSeparator & suffix
                            Else
                                oStr &= ComponentNumber(i) & "." & Countnumber(i)
                            End If


                        ElseIf OnamingStyle = EnumNamingStyle.kOption3 Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                oStr = ComponentCode(i)
                            End If

                            If oHyDwSetting.DisplayItemIDAsNo1 And IsAccessoryPresent(sym_id) Then
                                Dim suffix = "1"
                                If IsAccerySubIDNumeric = False Then
                                    suffix = GetSuffixChar(CInt(suffix))
                                End If
                                oStr &= ComponentNumber(i) & "-" & Countnumber(i) & ItemIdSeparator & suffix
                            Else
                                oStr &= ComponentNumber(i) & "-" & Countnumber(i)
                            End If


                        ElseIf OnamingStyle = EnumNamingStyle.kOption0 Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                oStr = ComponentCode(i)
                            End If

                            ' Option 0 adds the number only when identical items are grouped and
                            ' no item count is shown. Otherwise the ID is just the component code,
                            ' or empty without code grouping.
                            If oHyDwSetting.CompGroupIdenticalItems = True And oHyDwSetting.ComponentItemIDCount = EnumItemIDCount.kNone Then
                                If oHyDwSetting.DisplayItemIDAsNo1 And IsAccessoryPresent(sym_id) Then
                                    Dim suffix = "1"
                                    If IsAccerySubIDNumeric = False Then
                                        suffix = GetSuffixChar(CInt(suffix))
                                    End If
                                    oStr &= ComponentNumber(i) & ItemIdSeparator & suffix
                                Else
                                    oStr &= ComponentNumber(i)
                                End If
                            End If
                        End If

                    Else
                        ' For items outside a run with a start ID set, the code slot already holds
                        ' the full ID from the first pass. Otherwise the ID is the optional code
                        ' followed by the number.
                        If ItemIdStartAt <> String.Empty Then
                            oStr = ComponentCode(i)
                        Else
                            If oHyDwSetting.GroupByComponentCode = True Then
                                oStr = ComponentCode(i)
                            End If

                            If oHyDwSetting.DisplayItemIDAsNo1 And IsAccessoryPresent(sym_id) Then
                                Dim suffix = "1"
                                If IsAccerySubIDNumeric = False Then
                                    suffix = GetSuffixChar(CInt(suffix))
                                End If
                                oStr &= ComponentNumber(i) & ItemIdSeparator & suffix
                            Else
                                oStr &= ComponentNumber(i)
                            End If
                        End If
                    End If
                End If

                Dim strTemp As String = "."
                If oHyDwSetting.ComponentItemIDSeparator = EnumItemIDSeparator.kDash Then strTemp = "-"

                AddPrefix(sym_id, oStr, ComponentNumber(i), ItemIdSeparator, oHyDwSetting.DisplayItemIDAsNo1, ComponentCode(i))


                ' This is read before the update below, so it holds the previous assembly ID. The
                ' ChkAssmblyID branch uses it to strip the old prefix from the stored item ID.
                Dim oAssemblyID = oSymbolProperty.GetAssemblyID(sym_id)

                If ArrComponents(i).IsEnvelope Then
                    ' Every item receives the trimmed assembly ID from the text box, even when it
                    ' is empty.
                    oSymbolProperty.UpadateEnvelopeAssemblyID(sym_id, txtAssemblyID.Text.Trim)
                Else
                    oSymbolProperty.UpadateAssemblyID(sym_id, txtAssemblyID.Text.Trim)
                End If

                If Not sym_data Is Nothing Then
                    sym_data.Symbol.AssemblyID.Value = txtAssemblyID.Text.Trim
                End If

                Dim strFullItemID = String.Empty
                ' When checked, the ID built above is dropped and the stored item ID is kept, so
                ' only the assembly part changes. For example, old A1, stored A1-5.2, new B2 and
                ' separator . give B2-5.2. Nothing is written back to the item ID property in this
                ' branch.
                If ChkAssmblyID.Checked Then
                    If ArrComponents(i).IsEnvelope Then
                        oStr = oSymbolProperty.GetEnvelopeItemID(sym_id)
                    Else
                        oStr = oSymbolProperty.GetItemID(sym_id)
                    End If

                    If txtAssemblyID.Text.Trim <> "" Then
                        ' The assembly ID is joined with a dash when item IDs use a dot as
                        ' separator, and with a dot otherwise.
                        If ItemIdSeparator = "." Then
                            If oStr.StartsWith(String.Concat(oAssemblyID.ToString, "-")) Then
                                strFullItemID = String.Concat(txtAssemblyID.Text.Trim, "-", oStr.Replace(oAssemblyID & "-", ""))
                            Else
                                strFullItemID = String.Concat(txtAssemblyID.Text.Trim, "-", oStr)
                            End If
                        Else
                            If oStr.StartsWith(String.Concat(oAssemblyID.ToString, ".")) Then
                                strFullItemID = String.Concat(txtAssemblyID.Text.Trim, ".", oStr.Replace(oAssemblyID & ".", ""))
                            Else
                                strFullItemID = String.Concat(txtAssemblyID.Text.Trim, ".", oStr)
                            End If
                        End If
                    End If
                Else
                    ' An empty assembly ID leaves strFullItemID empty, and the display below then
                    ' falls back to the plain item ID.
                    If txtAssemblyID.Text.Trim <> "" Then
                        If ItemIdSeparator = "." Then
                            strFullItemID = String.Concat(txtAssemblyID.Text.Trim, "-", oStr)
                        Else
                            strFullItemID = String.Concat(txtAssemblyID.Text.Trim, ".", oStr)
                        End If
                    End If

                    ' Envelopes store the ID through their own update; other symbols use the
                    ' shared SymbolProperty call with the active document.
                    If ArrComponents(i).IsEnvelope Then
                        oSymbolProperty.UpdateEnvelopeItemID(sym_id, Trim(oStr))
                    Else
                        HyDrawCAD_InsertSymbol.SymbolProperty.UpadateItemID(sym_id, Trim(oStr), acDoc)
                    End If
                End If


                If Not sym_data Is Nothing Then
                    sym_data.Symbol.ItemID.Value = Trim(oStr)
                End If

                ' The displayed text shows the assembly-qualified ID only when DisplayAssemblyID
                ' is set and such an ID was built. Envelopes that are subsystem children use their
                ' own display update.
                If oHyDwSetting.DisplayAssemblyID And strFullItemID <> String.Empty Then
                    If ArrComponents(i).IsEnvelope Then
                        If ArrComponents(i).IsSubSystem Then
                            oSymbolProperty.UpdateEnvelopeDisplayTextForSubSystemChild(sym_id, "ItemID", Trim(strFullItemID))
                        Else
                            oSymbolProperty.UpdateEnvelopeDisplayText(sym_id, "ItemID", Trim(strFullItemID))
                        End If
                    Else
                        ChangeItemIdDispType(sym_id, strFullItemID)
                    End If
                Else
                    If ArrComponents(i).IsEnvelope Then
                        If ArrComponents(i).IsSubSystem Then
                            oSymbolProperty.UpdateEnvelopeDisplayTextForSubSystemChild(sym_id, "ItemID", Trim(oStr))
                        Else
                            oSymbolProperty.UpdateEnvelopeDisplayText(sym_id, "ItemID", Trim(oStr))
                        End If
                    Else
                        ChangeItemIdDispType(sym_id, oStr)
                    End If
                End If

                'Draw Balloon 
                If ArrComponents(i).IsSubSystem Then
                    If ArrComponents(i).IsEnvelope Then
                        ' When ChkUseCurntBalloonType is checked, the overloads without a style
                        ' are used and the balloon type of the active system is left unchanged.
                        ' Otherwise the chosen style is drawn and recorded.
                        If Not ChkUseCurntBalloonType.Checked Then
                            oSymbolProperty.DrawEnvelopeBalloonForChild(sym_id, BalloonStyle)
                            UpdateBalloonTypeInActiveSystem(sym_data, BalloonStyle)
                        Else
                            oSymbolProperty.DrawEnvelopeBalloonForChild(sym_id)
                        End If
                    Else
                        If Not ChkUseCurntBalloonType.Checked Then
                            oSymbolProperty.DrawBalloonForSubsystemChild(sym_id, BalloonStyle)
                            UpdateBalloonTypeInActiveSystem(sym_data, BalloonStyle)
                        Else
                            oSymbolProperty.DrawBalloonForSubsystemChild(sym_id)
                        End If
                    End If
                Else
                    If Not ChkUseCurntBalloonType.Checked Then
                        ' Top-level items pick a style by kind. A valid subsystem first has its
                        ' unused balloons removed and uses the subsystem style, a hose uses the
                        ' hose style, and anything else uses the general style.
                        If oSymbolProperty.IsValidSubSystem(sym_id) Then
                            oSymbolProperty.DeleteAllUnUsedBalloonsforSubSystem(sym_id)
                            oSymbolProperty.DrawBalloon(sym_id, SubsystemBalloonStyle, False)
                            UpdateBalloonTypeInActiveSystem(sym_data, SubsystemBalloonStyle)
                        ElseIf oSymbolProperty.IsHose(sym_id) Then
                            oSymbolProperty.DrawBalloon(sym_id, HoseBalloonStyle, False)
                            UpdateBalloonTypeInActiveSystem(sym_data, HoseBalloonStyle)
                        Else
                            oSymbolProperty.DrawBalloon(sym_id, BalloonStyle, False)
                            UpdateBalloonTypeInActiveSystem(sym_data, BalloonStyle)
                        End If
                    Else
                        oSymbolProperty.DrawBalloon(sym_id, False)
                    End If
                End If

                ' With code grouping, the last code and number used for this component type are
                ' saved in the document.
                If oHyDwSetting.GroupByComponentCode = True Then
                    CUtility.SaveLastComponentCodeItemIDUsed(acDoc, ArrComponents(i).ComponentType, ComponentCode(i), CStr(ComponentNumber(i)))
                End If

                ' DoEvents lets the form repaint the progress text while a long list is processed.
                lblStatus.Text = resManager.GetString("UpdatingComponents") & i & " " & resManager.GetString("Of") & " " & totalSymbol
                System.Windows.Forms.Application.DoEvents()
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

        ' Without code grouping, the start values move one past the last ID used so the next call
        ' continues the sequence. For example, three sequential items from 1 leave NumberStartAt
        ' at 3 after the loop and at 4 here. With grouping they stay as they are, because
        ' numbering restarts per component type.
        If oHyDwSetting.GroupByComponentCode = False Then
            If ItemIdStartAt <> String.Empty Then
                ItemIdStartAt = CUtility.GetNewItemID(ItemIdStartAt)
            Else
                NumberStartAt = NumberStartAt + 1
            End If
        End If
        ' Redraws the screen so the new IDs and balloons become visible.
        acDoc.Editor.UpdateScreen()
    End Sub

End Class
