' Builds item IDs for every accessory whose component ID or prefix equals the given prefix, and
' writes them back to the drawing. AssignAccessoryID first collects the matching accessories in
' their stored order and builds one ID string per entry, tracking runs of identical model codes.
' It then visits each symbol once, stores the IDs in the symbol's accessory collection, and
' refreshes or creates the ID text and balloons. Envelope polylines are updated inside their own
' transaction and document lock, while other symbols go through the shared symbol-property object.
' SplitAcc reads the numeric tail of an accessory ID, and IncrementItemIDLastDegit replaces a
' prefix's final character.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports EventHandlers.Global_Variables
Imports Variables = ZalviNex2021_Utility.GlobalVariables
Imports JalnoVikSystem
Imports ZalviNex2021_Utility
Imports ExecutionCheck

Partial Public Class FGenerateItem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ItemIDSeparator joins prefix and number, and IsAccerySubIDNumeric chooses decimal numbers
    ''' over GetSuffixChar output. InputPrifix selects the accessories and also starts every ID. The
    ''' naming-style field, the settings object, the form's check boxes and the assembly ID text box
    ''' are all read along the way.
    ''' </summary>
    Private Sub AssignAccessoryID(ItemIDSeparator As String, IsAccerySubIDNumeric As Boolean, InputPrifix As String)
        ' nCount is never assigned before its first use, so it starts at the Short default of 0
        ' and counts the matched accessories.
        Dim nCount As Short
        Dim strAssemblyID As String
        Dim strSeparator As String
        Dim arrItemIDs() As String
        Dim arrAccessories() As ModelInfo
        Dim nSuffix As Short
        Dim isSubSystem As Boolean
        Dim oAccessories As Accessories
        Dim nItemNo As Integer
        Dim strSuffix As String
        Dim symbolObjID As ObjectId
        Dim arrTemp() As ModelInfo
        Dim iComp As Integer
        Dim iPrefix As Integer
        Dim iItem As Integer
        Dim iOuter As Integer
        Dim iInner As Integer
        Dim nNextID As Integer
        Dim nPrevID As Integer
        Dim isDuplicate As Boolean
        Dim iAcc As Integer
        Dim iPrev As Integer
        Dim isVisible As Boolean
        Dim dTextSize As Double
        Dim oCompObject As Object
        Dim iAccessory As Integer
        Dim iModel As Integer
        Dim strItemID As String
        Dim acTrans As Transaction
        Dim acLock As DocumentLock
        Dim acPoly As Polyline
        Dim iEnv As Integer
        Dim strTextID As String
        Dim iDisp As Integer

        ' The outer Catch reports any exception in a message; a failure partway through leaves
        ' earlier symbols updated and later ones untouched.
        Try
            ' nItemNo counts groups of accessories and nSuffix counts positions inside a run of
            ' identical model codes. strSuffix keeps its value from one item to the next unless a
            ' branch below resets it.
            nSuffix = 0
            strSuffix = String.Empty
            nItemNo = 0
            arrAccessories = Nothing
            isSubSystem = False

            ' Sequential and ISO naming match accessories on CompID, and every other style matches
            ' on Prefix. Entries whose key is Nothing are skipped, and matches keep the order of
            ' ArrComponentAccessories.
            If OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOptionSequential Or OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kISOStyle Then
                For iComp = 0 To ArrComponentAccessories.Length - 1
                    If ArrComponentAccessories(iComp).CompID IsNot Nothing Then
                        If ArrComponentAccessories(iComp).CompID = InputPrifix Then
                            ' The array grows by one slot for each match, so existing entries are
                            ' copied on every hit.
                            ReDim Preserve arrAccessories(nCount)
                            arrAccessories(nCount) = ArrComponentAccessories(iComp)
                            nCount += 1
                        End If
                    End If
                Next
            Else
                For iPrefix = 0 To ArrComponentAccessories.Length - 1
                    If ArrComponentAccessories(iPrefix).Prefix IsNot Nothing Then
                        If ArrComponentAccessories(iPrefix).Prefix = InputPrifix Then
                            ReDim Preserve arrAccessories(nCount)
                            arrAccessories(nCount) = ArrComponentAccessories(iPrefix)
                            nCount += 1
                        End If
                    End If
                Next
            End If

            ' A VB array size gives the upper bound, so this has one slot more than there are
            ' accessories. Only indices 0 to Length-1 are filled.
            arrItemIDs = New String(arrAccessories.Length) {}
            ' Each ID depends on whether the item's ModelCode equals, ignoring case, that of its
            ' previous and next neighbour. An empty ModelCode never joins a run. With codes A, A,
            ' B and kOption2, the trace gives: item 0 gets nItemNo 1 and ".1", item 1 gets nSuffix
            ' 2 and ".2", and item 2 differs from A and gets nItemNo 2 with no suffix.
            For iItem = 0 To arrAccessories.Length - 1
                If iItem = 0 Then
                    ' A lone accessory always gets number 1 and no suffix.
                    If arrAccessories.Length = 1 Then
                        strSuffix = String.Empty
                        nItemNo += 1
                    Else
                        ' The first item always opens group 1. It only receives a suffix when the
                        ' next item continues the run, otherwise strSuffix stays at its initial
                        ' empty value.
                        nItemNo += 1
                        nSuffix = 1
                        If UCase(arrAccessories(iItem).ModelCode) = UCase(arrAccessories(iItem + 1).ModelCode) And arrAccessories(iItem).ModelCode <> "" And arrAccessories(iItem + 1).ModelCode <> "" Then
                            ' Option 1 uses GetSuffixChar, option 2 uses a dot, and option 3 uses
                            ' a dash before the position number. Option 0 adds a suffix only when
                            ' identical items are grouped.
                            If OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                                strSuffix = GetSuffixChar(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption2 Then
                                strSuffix = "." & CStr(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption3 Then
                                strSuffix = "-" & CStr(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption0 And oHyDwSetting.CompGroupIdenticalItems Then
                                ' Under option 0, an alphabetic count takes priority over the
                                ' separator setting.
                                If oHyDwSetting.ComponentItemIDCount = ZalviNex2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                                    strSuffix = GetSuffixChar(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                                    strSuffix = "." & CStr(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                                    strSuffix = "-" & CStr(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kNone And oHyDwSetting.ComponentItemIDCount = ZalviNex2021_Utility.Settings.EnumItemIDCount.kNone Then
                                    strSuffix = String.Empty
                                End If
                            End If
                        End If
                    End If
                ElseIf iItem <> arrAccessories.Length - 1 Then
                    ' Middle items check both neighbours: a match on both sides continues a run, a
                    ' match only with the next item starts a run, and a match only with the
                    ' previous item closes one.
                    If UCase(arrAccessories(iItem).ModelCode) = UCase(arrAccessories(iItem + 1).ModelCode) And arrAccessories(iItem).ModelCode <> "" And arrAccessories(iItem + 1).ModelCode <> "" Then
                        If UCase(arrAccessories(iItem).ModelCode) = UCase(arrAccessories(iItem - 1).ModelCode) And arrAccessories(iItem).ModelCode <> "" And arrAccessories(iItem - 1).ModelCode <> "" Then
                            nSuffix += 1
                            If OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                                strSuffix = GetSuffixChar(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption2 Then
                                strSuffix = "." & CStr(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption3 Then
                                strSuffix = "-" & CStr(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption0 And oHyDwSetting.CompGroupIdenticalItems Then
                                If oHyDwSetting.ComponentItemIDCount = ZalviNex2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                                    strSuffix = GetSuffixChar(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                                    strSuffix = "." & CStr(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                                    strSuffix = "-" & CStr(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kNone And oHyDwSetting.ComponentItemIDCount = ZalviNex2021_Utility.Settings.EnumItemIDCount.kNone Then
                                    strSuffix = String.Empty
                                End If
                            Else
                                ' Styles outside the listed ones number identical items one after
                                ' another instead of adding a suffix. For codes A, A, A this gives
                                ' numbers 1, 2 and 3 with empty suffixes.
                                nItemNo += 1
                            End If
                        Else
                            ' This item differs from the previous one but starts a new run, so the
                            ' position resets to 1 and a new group number is taken.
                            nSuffix = 1
                            nItemNo += 1
                            If OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                                strSuffix = GetSuffixChar(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption2 Then
                                strSuffix = "." & CStr(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption3 Then
                                strSuffix = "-" & CStr(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption0 And oHyDwSetting.CompGroupIdenticalItems Then
                                If oHyDwSetting.ComponentItemIDCount = ZalviNex2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                                    strSuffix = GetSuffixChar(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                                    strSuffix = "." & CStr(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                                    strSuffix = "-" & CStr(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kNone And oHyDwSetting.ComponentItemIDCount = ZalviNex2021_Utility.Settings.EnumItemIDCount.kNone Then
                                    strSuffix = String.Empty
                                End If
                            End If
                        End If
                    Else
                        If UCase(arrAccessories(iItem).ModelCode) = UCase(arrAccessories(iItem - 1).ModelCode) And arrAccessories(iItem).ModelCode <> "" And arrAccessories(iItem - 1).ModelCode <> "" Then
                            nSuffix += 1
                            If OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                                strSuffix = GetSuffixChar(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption2 Then
                                strSuffix = "." & CStr(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption3 Then
                                strSuffix = "-" & CStr(nSuffix)
                            ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption0 And oHyDwSetting.CompGroupIdenticalItems Then
                                If oHyDwSetting.ComponentItemIDCount = ZalviNex2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                                    strSuffix = GetSuffixChar(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                                    strSuffix = "." & CStr(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                                    strSuffix = "-" & CStr(nSuffix)
                                ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kNone And oHyDwSetting.ComponentItemIDCount = ZalviNex2021_Utility.Settings.EnumItemIDCount.kNone Then
                                    strSuffix = String.Empty
                                End If
                            Else
                                nItemNo += 1
                            End If
                        Else
                            ' An item unlike both neighbours gets a new number and no suffix.
                            strSuffix = String.Empty
                            nItemNo += 1
                        End If
                    End If
                Else
                    ' The last item can only close a run or stand alone, because no next item
                    ' exists.
                    If UCase(arrAccessories(iItem).ModelCode) = UCase(arrAccessories(iItem - 1).ModelCode) And arrAccessories(iItem).ModelCode <> "" And arrAccessories(iItem - 1).ModelCode <> "" Then
                        nSuffix += 1
                        If OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                            strSuffix = GetSuffixChar(nSuffix)
                        ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption2 Then
                            strSuffix = "." & CStr(nSuffix)
                        ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption3 Then
                            strSuffix = "-" & CStr(nSuffix)
                        ElseIf OnamingStyle = ZalviNex2021_Utility.Settings.EnumNamingStyle.kOption0 And oHyDwSetting.CompGroupIdenticalItems Then
                            If oHyDwSetting.ComponentItemIDCount = ZalviNex2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                                strSuffix = GetSuffixChar(nSuffix)
                            ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                                strSuffix = "." & CStr(nSuffix)
                            ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                                strSuffix = "-" & CStr(nSuffix)
                            ElseIf oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kNone And oHyDwSetting.ComponentItemIDCount = ZalviNex2021_Utility.Settings.EnumItemIDCount.kNone Then
                                strSuffix = String.Empty
                            End If
                        Else
                            nItemNo += 1
                        End If
                    Else
                        strSuffix = String.Empty
                        nItemNo += 1
                    End If
                End If

                ' With DisplayItemIDAsNo1, the prefix's last character is replaced instead of
                ' appending a separator. For prefix "K1", nItemNo 1 and numeric IDs, the call
                ' returns "K" & "2", giving "K2" plus the suffix.
                If Not IsAccerySubIDNumeric Then
                    If oHyDwSetting.DisplayItemIDAsNo1 Then
                        arrItemIDs(iItem) = IncrementItemIDLastDegit(InputPrifix, GetSuffixChar(nItemNo + 1)) & strSuffix
                    Else
                        ' Example: prefix "P", separator "-", nItemNo 2 and suffix ".1" give "P-"
                        ' & GetSuffixChar(2) & ".1".
                        arrItemIDs(iItem) = InputPrifix & ItemIDSeparator & GetSuffixChar(nItemNo) & strSuffix
                    End If
                Else
                    If oHyDwSetting.DisplayItemIDAsNo1 Then
                        arrItemIDs(iItem) = IncrementItemIDLastDegit(InputPrifix, CStr(nItemNo + 1)) & strSuffix
                    Else
                        ' Example: prefix "P", separator "-", nItemNo 1 and suffix ".2" give
                        ' "P-1.2".
                        arrItemIDs(iItem) = InputPrifix & ItemIDSeparator & CStr(nItemNo) & strSuffix
                    End If
                End If
            Next

            ' Only index 1 of arrTemp is used, as the holder for an exchange of two entries.
            ReDim arrTemp(1)
            For iOuter = 0 To arrAccessories.Length - 1
                For iInner = iOuter + 1 To arrAccessories.Length - 1
                    nPrevID = 0
                    nNextID = 0
                    ' SplitAcc is called for every pair of accessories. A malformed AccessoryID
                    ' therefore raises an exception here, which the outer Catch reports before any
                    ' symbol is written.
                    SplitAcc(nPrevID, nNextID, arrAccessories(iOuter).AccessoryID, arrAccessories(iInner).AccessoryID)
                    If nPrevID > nPrevID Then
                        arrTemp(1) = arrAccessories(iOuter)
                        arrAccessories(iOuter) = arrAccessories(iInner)
                        arrAccessories(iInner) = arrTemp(1)
                    End If
                Next
            Next

            ' Only a dash setting switches the assembly separator to "-". Every other setting,
            ' including kNone, keeps ".".
            strSeparator = "."
            If oHyDwSetting.ComponentItemIDSeparator = ZalviNex2021_Utility.Settings.EnumItemIDSeparator.kDash Then strSeparator = "-"
            ' The assembly ID is read once here and is prefixed to displayed text only when
            ' DisplayAssemblyID is on and this text is non-empty.
            strAssemblyID = txtAssemblyID.Text

            ' Several entries can share one symbol. The duplicate scan makes only the first entry
            ' for each SymbolObjID write to that symbol, and that pass covers all of its
            ' accessories.
            For iAcc = 0 To arrAccessories.Length - 1
                isDuplicate = False
                If iAcc > 0 Then
                    For iPrev = 0 To iAcc - 1
                        If arrAccessories(iAcc).SymbolObjID = arrAccessories(iPrev).SymbolObjID Then
                            isDuplicate = True
                            Exit For
                        End If
                    Next
                End If

                If Not isDuplicate Then
                    symbolObjID = arrAccessories(iAcc).SymbolObjID
                    isSubSystem = arrAccessories(iAcc).IsSubSystem
                    oCompObject = GetCompObject(symbolObjID)
                    oAccessories = New Accessories()
                    ' The component object is late bound. When it has no accessory collection, the
                    ' accessories are read from the symbol in the drawing instead.
                    oAccessories = oCompObject.Accessories
                    If oAccessories Is Nothing Then oAccessories = FunctionsAndVariables.ReadSymbolAccessories(oSymbolProperty, symbolObjID, acDoc)
                    dTextSize = oHyDwSetting.ItemIDTextSize

                    ' Each accessory of the symbol is paired with the arrAccessories entry on the
                    ' same symbol whose AccessoryID equals its NameID. Accessories with no such
                    ' entry keep their current ItemID.
                    For iAccessory = 0 To oAccessories.Count - 1
                        For iModel = 0 To arrAccessories.Length - 1
                            If arrAccessories(iAcc).SymbolObjID = arrAccessories(iModel).SymbolObjID And oAccessories(iAccessory).NameID = arrAccessories(iModel).AccessoryID Then
                                ' When the assembly-ID box is checked, no IDs are changed, but the
                                ' display text below is still refreshed from the existing values.
                                If Not ChkAssmblyID.Checked Then
                                    ' IDs are paired with accessories purely by index, so
                                    ' arrItemIDs(iModel) belongs to arrAccessories(iModel).
                                    ' Reordering one array without the other would give
                                    ' accessories the wrong IDs.
                                    strItemID = arrItemIDs(iModel)
                                    oAccessories(iAccessory).ItemID.Value = strItemID
                                    If oCompObject IsNot Nothing Then
                                        ' The same value is also written through the component
                                        ' object's own collection, keyed by NameID.
                                        oCompObject.Accessories(oAccessories(iAccessory).NameID).ItemID.Value = strItemID
                                    End If
                                End If
                                ' Only the first matching entry is used for each accessory.
                                Exit For
                            End If
                        Next
                    Next

                    ' Envelope symbols are polylines that are changed directly in the database, so
                    ' they need a transaction and a write lock on the document.
                    If arrAccessories(iAcc).IsEnvelope Then
                        acTrans = acDoc.Database.TransactionManager.StartTransaction()
                        acLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                        Try
                            acPoly = CType(acTrans.GetObject(symbolObjID, OpenMode.ForWrite), Polyline)
                            oSymbolProperty.SaveEnvelopeAccessories(acPoly, oAccessories)
                            ' The visibility of the first accessory ID property decides whether
                            ' text and balloons are shown for every accessory on this envelope.
                            isVisible = oSymbolProperty.IsEnvelopePropertyVisible(acPoly, "AccessoryID0")
                            For iEnv = 0 To oAccessories.Count - 1
                                ' Existing text is updated and missing text is created. The text
                                ' is the assembly ID, then the separator, then the item ID when
                                ' assembly display applies, for example "A10" & "-" & "P-2".
                                ' Otherwise it is the item ID alone.
                                If oSymbolProperty.EnvelopeDisplayTextExist(symbolObjID, oAccessories(iEnv).NameID) Then
                                    If oHyDwSetting.DisplayAssemblyID And strAssemblyID <> String.Empty Then
                                        oSymbolProperty.UpdateEnvelopeDisplayText(symbolObjID, oAccessories(iEnv).NameID, strAssemblyID & strSeparator & oAccessories(iEnv).ItemID.Value)
                                    Else
                                        oSymbolProperty.UpdateEnvelopeDisplayText(symbolObjID, oAccessories(iEnv).NameID, oAccessories(iEnv).ItemID.Value)
                                    End If
                                    oSymbolProperty.ShowHideEnvelopeDisplayText(symbolObjID, oAccessories(iEnv), isVisible)
                                Else
                                    strTextID = String.Empty
                                    ' Subsystem envelopes use the child variant of the text call
                                    ' and pass the current transaction and polyline.
                                    If arrAccessories(iAcc).IsSubSystem Then
                                        If oHyDwSetting.DisplayAssemblyID And strAssemblyID <> String.Empty Then
                                            strTextID = oSymbolProperty.AddEnvelopeAccessoryItemIDTextForChild(acTrans, acPoly, iEnv, strAssemblyID & strSeparator & oAccessories(iEnv).ItemID.Value, dTextSize, isVisible)
                                        Else
                                            strTextID = oSymbolProperty.AddEnvelopeAccessoryItemIDTextForChild(acTrans, acPoly, iEnv, oAccessories(iEnv).ItemID.Value, dTextSize, isVisible)
                                        End If
                                    Else
                                        If oHyDwSetting.DisplayAssemblyID And strAssemblyID <> String.Empty Then
                                            strTextID = oSymbolProperty.AddEnvelopeAccessoryItemIDText(acTrans, acPoly, iEnv, strAssemblyID & strSeparator & oAccessories(iEnv).ItemID.Value, dTextSize, isVisible)
                                        Else
                                            strTextID = oSymbolProperty.AddEnvelopeAccessoryItemIDText(acTrans, acPoly, iEnv, oAccessories(iEnv).ItemID.Value, dTextSize, isVisible)
                                        End If
                                    End If
                                End If

                                ' Balloons are drawn only for visible IDs, and each is named
                                ' "AccessoryID" plus the accessory's position. When the box is
                                ' checked, the symbol's current balloon type is used, otherwise
                                ' AccessoryBalloonStyle.
                                If isVisible Then
                                    If ChkUseCurntBalloonType.Checked Then
                                        If isSubSystem Then
                                            oSymbolProperty.DrawEnvelopeAccssryBalloonForChild(symbolObjID, "AccessoryID" & CStr(iEnv))
                                        Else
                                            oSymbolProperty.DrawEnvelopeAccssryBalloon(acTrans, acPoly, "AccessoryID" & CStr(iEnv), oSymbolProperty.GetBalloonType(symbolObjID, True, False))
                                        End If
                                    Else
                                        If isSubSystem Then
                                            oSymbolProperty.DrawEnvelopeAccssryBalloonForChild(symbolObjID, "AccessoryID" & CStr(iEnv), AccessoryBalloonStyle)
                                        Else
                                            oSymbolProperty.DrawEnvelopeAccssryBalloon(acTrans, acPoly, "AccessoryID" & CStr(iEnv), AccessoryBalloonStyle)
                                        End If
                                    End If
                                End If
                            Next
                            ' The commit makes the saved accessories, text and balloons permanent
                            ' as one unit for this envelope.
                            acTrans.Commit()
                        Catch ex As Exception
                            ' A failure here rolls back only this envelope and shows the message,
                            ' and the loop then moves on to the next symbol.
                            acTrans.Abort()
                            MessageBox.Show(ex.Message)
                        Finally
                            ' The lock and transaction are released whether the block committed or
                            ' failed.
                            acLock.Dispose()
                            acTrans.Dispose()
                        End Try
                    Else
                        ' Non-envelope symbols store their accessories through
                        ' SaveSymbolAccessoriesData and read one visibility flag for all of their
                        ' ID texts.
                        SaveSymbolAccessoriesData(symbolObjID, oAccessories)
                        isVisible = oSymbolProperty.IsAccessoryIDVisible(symbolObjID)
                        For iDisp = 0 To oAccessories.Count - 1
                            ' As with envelopes, existing text is updated and its visibility
                            ' reapplied, and missing text is added at the accessory's index.
                            If oSymbolProperty.DisplayTextExist(symbolObjID, oAccessories(iDisp).NameID) Then
                                If oHyDwSetting.DisplayAssemblyID And strAssemblyID <> String.Empty Then
                                    oSymbolProperty.UpdateAccessoryItemID(symbolObjID, oAccessories(iDisp).NameID, strAssemblyID & strSeparator & oAccessories(iDisp).ItemID.Value)
                                Else
                                    oSymbolProperty.UpdateAccessoryItemID(symbolObjID, oAccessories(iDisp).NameID, oAccessories(iDisp).ItemID.Value)
                                End If
                                oSymbolProperty.ShowHideDisplayText(symbolObjID, oAccessories(iDisp).NameID, isVisible)
                            Else
                                If oHyDwSetting.DisplayAssemblyID And strAssemblyID <> String.Empty Then
                                    oSymbolProperty.AddAccessoryItemIDText(symbolObjID, iDisp, strAssemblyID & strSeparator & oAccessories(iDisp).ItemID.Value, dTextSize, isVisible)
                                Else
                                    oSymbolProperty.AddAccessoryItemIDText(symbolObjID, iDisp, oAccessories(iDisp).ItemID.Value, dTextSize, isVisible)
                                End If
                            End If

                            ' Subsystem children use their own balloon call. Otherwise isSubSystem
                            ' is still passed to the general call.
                            If isVisible Then
                                If ChkUseCurntBalloonType.Checked Then
                                    If isSubSystem Then
                                        oSymbolProperty.DrawAccssryBalloonForSubsystemChild(symbolObjID, "AccessoryID" & CStr(iDisp))
                                    Else
                                        oSymbolProperty.DrawAccssryBalloon(symbolObjID, True, "AccessoryID" & CStr(iDisp), isSubSystem)
                                    End If
                                Else
                                    If isSubSystem Then
                                        oSymbolProperty.DrawAccssryBalloonForSubsystemChild(symbolObjID, "AccessoryID" & CStr(iDisp), AccessoryBalloonStyle)
                                    Else
                                        oSymbolProperty.DrawAccssryBalloon(symbolObjID, "AccessoryID" & CStr(iDisp), AccessoryBalloonStyle, isSubSystem)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception outside the envelope block ends the whole pass. Symbols already
            ' handled keep their new IDs.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Results come back through the ByRef integers, and the two string parameters are changed only
    ''' locally.
    ''' </summary>
    Private Sub SplitAcc(ByRef prevID As Integer, ByRef NextID As Integer, PrevAccID As String, NextAccID As String)
        ' The first 11 characters of each ID are dropped, so an ID shorter than that raises an
        ' exception.
        PrevAccID = PrevAccID.Remove(0, 11)
        NextAccID = NextAccID.Remove(0, 11)
        ' The remainder must be a whole number. It is parsed as a 64-bit value and then narrowed
        ' with CInt, which raises an exception if it exceeds the Integer range.
        prevID = CInt(Convert.ToInt64(PrevAccID))
        NextID = CInt(Convert.ToInt64(NextAccID))
    End Sub

    Private Function IncrementItemIDLastDegit(StrItemID As String, ReplaceStr As String) As String
        ' The final character is dropped and ReplaceStr appended, so "K1" with "2" gives "K2". An
        ' empty StrItemID makes Remove raise an exception.
        Dim strResult As String = StrItemID.Remove(StrItemID.Length - 1, 1)
        strResult &= ReplaceStr
        Return strResult
    End Function

End Class
