' Numbers the accessories listed in ArrComponentAccessories and writes the resulting item IDs,
' display texts and balloons onto their symbols in the drawing; RegenSubSystems flags the entities
' in SubSystemObjIDs for redraw. AssignComponentAccessoryID works in two passes. First it walks
' neighbouring pairs to build three parallel arrays: a prefix, a number and a sub-index for each
' entry. Then it visits each distinct symbol once, matches the symbol's accessories to entries by
' model code and builds each suffix from those arrays. CompAccryCount and the 1-based
' ArrComponentAccessories must be filled before the call, and entries meant to share a number must
' sit next to each other, because each entry is compared only with its neighbour. The form fields
' NumberStartAt and ItemIdStartAt are advanced by the call, so a later call continues from where
' this one stopped.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Imports HyDrawCAD2021_Utility

Imports RenneRo

Imports HyDrawSystem

Imports HyDrawCAD_CommonFunction
Imports System.Text
Imports HyDrawcontrols

Partial Public Class FGenerateItem
    Inherits System.Windows.Forms.Form

#Region "Variables"


#End Region

#Region "Update Names"

    ''' <summary>
    ''' Builds item IDs for entries 1 to CompAccryCount. The naming style, the GroupByComponentCode
    ''' setting and the two start fields decide the IDs. It then stores them on each symbol, through
    ''' a transaction when the symbol is an envelope and through SaveSymbolAccessoriesData
    ''' otherwise. It also draws or updates the ID texts and balloons.
    ''' </summary>
    Private Sub AssignComponentAccessoryID()

        ' These are parallel to ArrComponentAccessories and use the same indexes 1 to
        ' CompAccryCount, with index 0 unused. oSymAccssryCount holds the main number,
        ' CountSubSystemAccessories holds the sub-index (0 means none), and UqAccyID holds the
        ' prefix or the explicit item ID.
        Dim oSymAccssryCount(), CountSubSystemAccessories() As Integer
        Dim UqAccyID() As String

        ReDim Preserve oSymAccssryCount(CompAccryCount)
        ReDim Preserve CountSubSystemAccessories(CompAccryCount)


        ReDim Preserve UqAccyID(CompAccryCount)

        ' i and j are Short. The loops bounded by CompAccryCount and oSubSystem.Count therefore
        ' need those counts within Short's range, or the counter overflows.
        Dim i, j As Short
        Dim k As Integer

        ' With two or more entries, each pass of the loop derives entry i + 1 from entry i. With
        ' exactly one entry, only entry 1 is seeded. With none, the method returns without
        ' touching the drawing or the start fields.
        If CompAccryCount > 1 Then
            For i = 1 To CompAccryCount - 1
                ' Only the first pass seeds entry 1 itself. Later passes find entry i already set
                ' by the pass before.
                If i = 1 Then

                    ' An explicit starting item ID makes that ID the whole prefix, with number 0.
                    ' Otherwise entry 1 starts at NumberStartAt, and it takes its component code
                    ' as the prefix when grouping by component code.
                    If ItemIdStartAt <> String.Empty Then
                        UqAccyID(i) = ItemIdStartAt
                        oSymAccssryCount(i) = 0
                        CountSubSystemAccessories(i) = 0
                    Else
                        If oHyDwSetting.GroupByComponentCode Then
                            UqAccyID(i) = ArrComponentAccessories(i).ComponentCode
                        End If
                        oSymAccssryCount(i) = NumberStartAt
                        CountSubSystemAccessories(i) = 0
                    End If

                    ' In sequential style with an explicit item ID, each following entry gets the
                    ' next ID from CUtility.GetNewItemID and number 0. Its suffix is then the ID
                    ' alone.
                    If OnamingStyle = Settings.EnumNamingStyle.kOptionSequential Then

                        If ItemIdStartAt <> String.Empty Then
                            ItemIdStartAt = CUtility.GetNewItemID(ItemIdStartAt)
                            UqAccyID(i + 1) = ItemIdStartAt
                            oSymAccssryCount(i + 1) = 0
                            CountSubSystemAccessories(i + 1) = 0
                        Else

                            ' When grouping, the number counts up within a run of neighbours that
                            ' share a non-blank component type (compared case-insensitively), and
                            ' the run keeps the first entry's prefix. A change of type takes the
                            ' new entry's component code and restarts at NumberStartAt. For
                            ' example, with types V, V, P and NumberStartAt 1 the numbers are 1,
                            ' 2, 1.
                            If oHyDwSetting.GroupByComponentCode Then
                                If UCase(ArrComponentAccessories(i).ComponentType) = UCase(ArrComponentAccessories(i + 1).ComponentType) And ArrComponentAccessories(i).ComponentType.Trim <> "" And ArrComponentAccessories(i + 1).ComponentType.Trim <> "" Then
                                    UqAccyID(i + 1) = UqAccyID(i)
                                    oSymAccssryCount(i + 1) = oSymAccssryCount(i) + 1
                                    CountSubSystemAccessories(i + 1) = 0
                                Else
                                    UqAccyID(i + 1) = ArrComponentAccessories(i + 1).ComponentCode
                                    oSymAccssryCount(i + 1) = NumberStartAt
                                    CountSubSystemAccessories(i + 1) = 0
                                End If
                            Else
                                ' Without grouping, NumberStartAt itself is the running counter,
                                ' so every entry gets the next value. For example, a start of 1
                                ' gives 1, 2, 3.
                                NumberStartAt = NumberStartAt + 1
                                oSymAccssryCount(i + 1) = NumberStartAt
                                CountSubSystemAccessories(i + 1) = 0
                            End If
                        End If

                    ElseIf OnamingStyle = Settings.EnumNamingStyle.kISOStyle Then

                        ' ISO style ignores the prefix and sub-index. It numbers every entry
                        ' consecutively from NumberStartAt, overwriting the 0 that an explicit
                        ' item ID would have set for entry 1.
                        oSymAccssryCount(i) = NumberStartAt
                        NumberStartAt = NumberStartAt + 1

                        oSymAccssryCount(i + 1) = NumberStartAt
                        CountSubSystemAccessories(i + 1) = 0
                    Else
                        ' In the remaining styles (options 0 to 3), neighbours with the same
                        ' non-empty model code share one number and are told apart by the
                        ' sub-index. The comparison ignores case.
                        If UCase(ArrComponentAccessories(i).ModelCode) = UCase(ArrComponentAccessories(i + 1).ModelCode) And ArrComponentAccessories(i).ModelCode <> "" And ArrComponentAccessories(i + 1).ModelCode <> "" Then
                            If oHyDwSetting.GroupByComponentCode Then
                                If UCase(ArrComponentAccessories(i).ComponentType) = UCase(ArrComponentAccessories(i + 1).ComponentType) And ArrComponentAccessories(i).ComponentType.Trim <> "" And ArrComponentAccessories(i + 1).ComponentType.Trim <> "" Then
                                    UqAccyID(i + 1) = UqAccyID(i)
                                Else
                                    UqAccyID(i + 1) = ArrComponentAccessories(i + 1).ComponentCode
                                End If
                            End If
                            ' Entry i becomes sub-index 1 and entry i + 1 becomes 2. With model
                            ' codes A, A, B, NumberStartAt 1, no grouping and option 2, the
                            ' suffixes come out as 1.1, 1.2 and 2, because entry 3 has sub-index 0
                            ' and so gets the bare number.
                            CountSubSystemAccessories(i) = CountSubSystemAccessories(i) + 1
                            oSymAccssryCount(i + 1) = oSymAccssryCount(i)
                            CountSubSystemAccessories(i + 1) = CountSubSystemAccessories(i) + 1
                        Else
                            If oHyDwSetting.GroupByComponentCode Then
                                If UCase(ArrComponentAccessories(i).ComponentType) = UCase(ArrComponentAccessories(i + 1).ComponentType) And ArrComponentAccessories(i).ComponentType.Trim <> "" And ArrComponentAccessories(i + 1).ComponentType.Trim <> "" Then
                                    UqAccyID(i + 1) = UqAccyID(i)
                                    oSymAccssryCount(i + 1) = oSymAccssryCount(i) + 1
                                    CountSubSystemAccessories(i + 1) = 0
                                Else
                                    UqAccyID(i + 1) = ArrComponentAccessories(i + 1).ComponentCode
                                    oSymAccssryCount(i + 1) = NumberStartAt
                                    CountSubSystemAccessories(i + 1) = 0
                                End If
                            Else
                                NumberStartAt = NumberStartAt + 1
                                oSymAccssryCount(i + 1) = NumberStartAt
                                CountSubSystemAccessories(i + 1) = 0
                            End If

                        End If
                    End If
                Else
                    If OnamingStyle = Settings.EnumNamingStyle.kOptionSequential Then

                        ' The method's own comment notes that i is above 1 on this branch. The
                        ' logic matches the first-pass sequential case except that entry i is not
                        ' seeded again.
                        If ItemIdStartAt <> String.Empty Then
                            'i always greater than 1, check for i
                            ItemIdStartAt = CUtility.GetNewItemID(ItemIdStartAt)
                            UqAccyID(i + 1) = ItemIdStartAt
                            oSymAccssryCount(i + 1) = 0
                            CountSubSystemAccessories(i + 1) = 0

                        Else

                            If oHyDwSetting.GroupByComponentCode Then
                                If UCase(ArrComponentAccessories(i).ComponentType) = UCase(ArrComponentAccessories(i + 1).ComponentType) And ArrComponentAccessories(i).ComponentType.Trim <> "" And ArrComponentAccessories(i + 1).ComponentType.Trim <> "" Then
                                    UqAccyID(i + 1) = UqAccyID(i)
                                    oSymAccssryCount(i + 1) = oSymAccssryCount(i) + 1
                                    CountSubSystemAccessories(i + 1) = 0
                                Else
                                    UqAccyID(i + 1) = ArrComponentAccessories(i + 1).ComponentCode
                                    oSymAccssryCount(i + 1) = NumberStartAt
                                    CountSubSystemAccessories(i + 1) = 0
                                End If
                            Else
                                NumberStartAt = NumberStartAt + 1
                                oSymAccssryCount(i + 1) = NumberStartAt
                                CountSubSystemAccessories(i + 1) = 0
                            End If
                        End If

                    ElseIf OnamingStyle = Settings.EnumNamingStyle.kISOStyle Then

                        ' Each later entry takes the next consecutive ISO number.
                        NumberStartAt = NumberStartAt + 1
                        oSymAccssryCount(i + 1) = NumberStartAt
                        CountSubSystemAccessories(i + 1) = 0
                    Else
                        If UCase(ArrComponentAccessories(i).ModelCode) = UCase(ArrComponentAccessories(i + 1).ModelCode) And ArrComponentAccessories(i).ModelCode <> "" And ArrComponentAccessories(i + 1).ModelCode <> "" Then

                            If oHyDwSetting.GroupByComponentCode Then
                                If UCase(ArrComponentAccessories(i).ComponentType) = UCase(ArrComponentAccessories(i + 1).ComponentType) And ArrComponentAccessories(i).ComponentType.Trim <> "" And ArrComponentAccessories(i + 1).ComponentType.Trim <> "" Then
                                    UqAccyID(i + 1) = UqAccyID(i)
                                Else
                                    UqAccyID(i + 1) = ArrComponentAccessories(i + 1).ComponentCode
                                End If
                            End If

                            ' Entry i was already given sub-index (previous + 1) when it matched
                            ' entry i - 1. Only an entry that starts a new run of equal model
                            ' codes is raised from 0 to 1 here. For example, codes A, A, A give
                            ' sub-indexes 1, 2, 3, and codes B, A, A give 0, 1, 2.
                            If UCase(ArrComponentAccessories(i - 1).ModelCode) = UCase(ArrComponentAccessories(i).ModelCode) Then
                            Else
                                CountSubSystemAccessories(i) = CountSubSystemAccessories(i) + 1
                            End If

                            ' The whole run shares entry i's number, and each next member's
                            ' sub-index is one higher than the last.
                            oSymAccssryCount(i + 1) = oSymAccssryCount(i)
                            CountSubSystemAccessories(i + 1) = CountSubSystemAccessories(i) + 1
                        Else
                            If oHyDwSetting.GroupByComponentCode Then
                                If UCase(ArrComponentAccessories(i).ComponentType) = UCase(ArrComponentAccessories(i + 1).ComponentType) And ArrComponentAccessories(i).ComponentType.Trim <> "" And ArrComponentAccessories(i + 1).ComponentType.Trim <> "" Then
                                    UqAccyID(i + 1) = UqAccyID(i)
                                    oSymAccssryCount(i + 1) = oSymAccssryCount(i) + 1
                                    CountSubSystemAccessories(i + 1) = 0
                                Else
                                    UqAccyID(i + 1) = ArrComponentAccessories(i + 1).ComponentCode
                                    oSymAccssryCount(i + 1) = NumberStartAt
                                    CountSubSystemAccessories(i + 1) = 0
                                End If
                            Else
                                NumberStartAt = NumberStartAt + 1
                                oSymAccssryCount(i + 1) = NumberStartAt
                                CountSubSystemAccessories(i + 1) = 0
                            End If

                        End If
                    End If
                End If
            Next
        Else
            ' Here i is still its default of zero, so i + 1 below addresses entry 1.
            If CompAccryCount = 1 Then
                If ItemIdStartAt IsNot String.Empty Then
                    UqAccyID(1) = ItemIdStartAt

                    oSymAccssryCount(1) = 0
                    CountSubSystemAccessories(1) = 0
                Else
                    If oHyDwSetting.GroupByComponentCode Then
                        UqAccyID(i + 1) = ArrComponentAccessories(i + 1).ComponentCode
                    End If

                    oSymAccssryCount(1) = NumberStartAt
                    CountSubSystemAccessories(1) = 0
                End If
            Else
                Exit Sub
            End If
        End If

        ' AccWithSymbol is keyed by the symbol's ObjectId text. It lets several entries that
        ' belong to the same symbol be written to the drawing only once.
        Dim AccWithSymbol As Collection = New Collection
        Dim CmdObject As CCommand = New CCommand(acDoc)
        Dim ISym As ObjectId
        Dim oResObj As Object
        Dim oSubSystem As Accessories
        Dim Suffix As String
        ' This is the second pass. Each entry's symbol gets every one of its accessories numbered
        ' and drawn at the first entry that refers to it.
        For k = 1 To CompAccryCount
            '------------------------------------------------------------------------------------------------------Symbol
            If Not AccWithSymbol.Contains(ArrComponentAccessories(k).SymbolObjID.ToString) Then
                ISym = ArrComponentAccessories(k).SymbolObjID
                oResObj = GetCompObject(ISym)
                oSubSystem = New Accessories
                oSubSystem = oResObj.Accessories
                ' When the component object carries no accessory list, the list is read from the
                ' symbol's stored properties instead.
                If oSubSystem Is Nothing Then
                    oSubSystem = FunctionsAndVariables.ReadSymbolAccessories(oSymbolProperty, ISym, acDoc)

                End If
                ' Each accessory on the symbol takes the first entry j of the same symbol with an
                ' equal model code. That comparison is case-sensitive, unlike the first pass.
                For i = 0 To oSubSystem.Count - 1
                    Suffix = String.Empty
                    For j = 1 To CompAccryCount
                        If ArrComponentAccessories(j).SymbolObjID = ArrComponentAccessories(k).SymbolObjID Then
                            If CType(oSubSystem(i).ModelData, HyDrawSystem.Properties)("ModelCode").Value = ArrComponentAccessories(j).ModelCode Then

                                Suffix = String.Empty
                                ' An ISO suffix is installation number, a dash, medium code,
                                ' circuit number, a dot and the entry's number, with the first two
                                ' parts left out when blank. For example, "1", "W", "3" and number
                                ' 5 give 1-W3.5.
                                If OnamingStyle = Settings.EnumNamingStyle.kISOStyle Then
                                    If installationNumber <> "" Then
                                        Suffix = Suffix & installationNumber & "-"
                                    End If
                                    If MediumCode.Trim <> "" Then
                                        Suffix = Suffix & MediumCode.Trim
                                    End If
                                    Suffix = Suffix & circuitNumber & "." & oSymAccssryCount(j)

                                ElseIf CountSubSystemAccessories(j) <> 0 Then
                                    ' A non-zero sub-index is rendered according to the style.
                                    ' Option 1 appends the character GetSuffixChar returns for it,
                                    ' option 2 uses "." and option 3 uses "-". Option 0 drops the
                                    ' sub-index and keeps only prefix and number.
                                    If OnamingStyle = Settings.EnumNamingStyle.kOption1 Then
                                        If oHyDwSetting.GroupByComponentCode Then
                                            Suffix = UqAccyID(j)
                                        End If
                                        ' With option 1, prefix "PV", number 4 and sub-index 2,
                                        ' the suffix is PV4 followed by GetSuffixChar(2).
                                        Suffix = Suffix & oSymAccssryCount(j) & GetSuffixChar(CountSubSystemAccessories(j))

                                    ElseIf OnamingStyle = Settings.EnumNamingStyle.kOption2 Then
                                        If oHyDwSetting.GroupByComponentCode Then
                                            Suffix = UqAccyID(j)
                                        End If
                                        Suffix = Suffix & oSymAccssryCount(j) & "." & CountSubSystemAccessories(j)

                                    ElseIf OnamingStyle = Settings.EnumNamingStyle.kOption3 Then
                                        If oHyDwSetting.GroupByComponentCode Then
                                            Suffix = UqAccyID(j)
                                        End If
                                        Suffix = Suffix & oSymAccssryCount(j) & "-" & CountSubSystemAccessories(j)

                                    ElseIf OnamingStyle = Settings.EnumNamingStyle.kOption0 Then
                                        If oHyDwSetting.GroupByComponentCode Then
                                            Suffix = UqAccyID(j)
                                        End If
                                        Suffix = Suffix & oSymAccssryCount(j)
                                    End If
                                Else
                                    ' An entry with sub-index 0 gets either its stored item ID
                                    ' alone or the optional prefix plus its number.
                                    If ItemIdStartAt IsNot String.Empty Then
                                        Suffix = UqAccyID(j)
                                    Else
                                        If oHyDwSetting.GroupByComponentCode Then
                                            Suffix = UqAccyID(j)
                                        End If
                                        Suffix = Suffix & oSymAccssryCount(j)
                                    End If
                                End If
                                ' With the assembly-ID box checked, the accessory list keeps its
                                ' old item ID. The component object's matching accessory, found by
                                ' NameID, still receives the new value.
                                If Not ChkAssmblyID.Checked Then
                                    oSubSystem(i).ItemID.Value = Suffix.Trim
                                End If
                                If Not oResObj Is Nothing Then
                                    oResObj.Accessories(oSubSystem(i).NameID).ItemID.Value = Suffix.Trim
                                End If
                                ' Changing the entry's model code after use stops the next
                                ' accessory with the same model code from matching it again, so
                                ' that accessory moves on to the following entry. The first pass
                                ' has already finished, so its comparisons are not affected.
                                ArrComponentAccessories(j).ModelCode = "HyDraw"
                                Exit For
                            End If
                        End If
                    Next
                Next

                '------------------------------------------------------------------------------------------------------Symbol
                Dim textheight As Double = oHyDwSetting.ItemIDTextSize
                Dim AsmbleIDSeperator As String = "."
                ' The separator joins the assembly ID to each accessory's item ID in the displayed
                ' text, as "." unless the dash setting is chosen. The join happens only when
                ' DisplayAssemblyID is set and the assembly-ID box is not empty.
                If oHyDwSetting.ComponentItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then
                    AsmbleIDSeperator = "-"
                End If
                Dim AssmbleID As String = txtAssemblyID.Text
                If ArrComponentAccessories(k).IsEnvelope Then

                    Dim CurTransaction As Transaction = acDoc.Database.TransactionManager.StartTransaction
                    ' The document lock and the transaction cover every write to the envelope.
                    ' Both are released in the Finally block whatever happens.
                    Dim CurrDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                    Try


                        ' The envelope symbol is opened as a Polyline for write. Any other entity
                        ' type fails the conversion and lands in the Catch below.
                        Dim s As Polyline = CurTransaction.GetObject(ISym, OpenMode.ForWrite)

                        oSymbolProperty.SaveEnvelopeAccessories(s, oSubSystem)
                        ' The visibility of the first accessory's property, AccessoryID0, decides
                        ' whether all of this envelope's accessory texts and balloons are shown.
                        Dim isPropVisible As Boolean = oSymbolProperty.IsEnvelopePropertyVisible(s, "AccessoryID0")

                        For i = 0 To oSubSystem.Count - 1
                            ' An existing display text is updated in place. A missing one is
                            ' created, and its handle is recorded under the key "AccessoryID" plus
                            ' the index, so the next run finds and updates it instead of adding a
                            ' duplicate.
                            If oSymbolProperty.EnvelopeDisplayTextExist(ISym, oSubSystem(i).NameID) Then
                                If oHyDwSetting.DisplayAssemblyID And AssmbleID <> String.Empty Then
                                    oSymbolProperty.UpdateEnvelopeDisplayText(ISym, oSubSystem(i).NameID, AssmbleID & AsmbleIDSeperator & oSubSystem(i).ItemID.Value)
                                Else
                                    oSymbolProperty.UpdateEnvelopeDisplayText(ISym, oSubSystem(i).NameID, oSubSystem(i).ItemID.Value)
                                End If
                                oSymbolProperty.ShowHideEnvelopeDisplayText(ISym, oSubSystem(i), isPropVisible)
                            Else
                                Dim TextHandle As String = String.Empty
                                ' Envelopes that are sub-systems use the child variants for both
                                ' the text and the balloon.
                                If ArrComponentAccessories(k).IsSubSystem Then
                                    If oHyDwSetting.DisplayAssemblyID And AssmbleID <> String.Empty Then
                                        TextHandle = oSymbolProperty.AddEnvelopeAccessoryItemIDTextForChild(CurTransaction, s, i, AssmbleID & AsmbleIDSeperator & oSubSystem(i).ItemID.Value, textheight, isPropVisible)
                                    Else
                                        TextHandle = oSymbolProperty.AddEnvelopeAccessoryItemIDTextForChild(CurTransaction, s, i, oSubSystem(i).ItemID.Value, textheight, isPropVisible)
                                    End If
                                Else
                                    If oHyDwSetting.DisplayAssemblyID And AssmbleID <> String.Empty Then
                                        TextHandle = oSymbolProperty.AddEnvelopeAccessoryItemIDText(CurTransaction, s, i, AssmbleID & AsmbleIDSeperator & oSubSystem(i).ItemID.Value, textheight, isPropVisible)
                                    Else
                                        TextHandle = oSymbolProperty.AddEnvelopeAccessoryItemIDText(CurTransaction, s, i, oSubSystem(i).ItemID.Value, textheight, isPropVisible)
                                    End If

                                End If
                                oSymbolProperty.AddEnvelopeDisplayTextHandle(s, "AccessoryID" & i, TextHandle)
                            End If
                            ' Balloons are drawn only while the IDs are visible. They use the
                            ' symbol's current balloon type when the matching box is checked, and
                            ' the form's AccessoryBalloonStyle otherwise.
                            If isPropVisible Then
                                If ArrComponentAccessories(k).IsSubSystem Then
                                    If ChkUseCurntBalloonType.Checked Then
                                        oSymbolProperty.DrawEnvelopeAccssryBalloonForChild(CurTransaction, s, "AccessoryID" & i, oSymbolProperty.GetBalloonType(ISym, True, False))
                                    Else
                                        oSymbolProperty.DrawEnvelopeAccssryBalloonForChild(CurTransaction, s, "AccessoryID" & i, AccessoryBalloonStyle)
                                    End If
                                Else
                                    If ChkUseCurntBalloonType.Checked Then
                                        oSymbolProperty.DrawEnvelopeAccssryBalloon(CurTransaction, s, "AccessoryID" & i, oSymbolProperty.GetBalloonType(ISym, False, False))
                                    Else
                                        oSymbolProperty.DrawEnvelopeAccssryBalloon(CurTransaction, s, "AccessoryID" & i, AccessoryBalloonStyle)
                                    End If
                                End If
                            End If
                        Next
                        CurTransaction.Commit()
                    Catch ex As Exception
                        ' Any failure discards all changes to this envelope and is shown in a
                        ' message, and the loop goes on with the next symbol.
                        CurTransaction.Abort()
                        MessageBox.Show(ex.Message)
                    Finally
                        CurrDocLock.Dispose()
                        CurTransaction.Dispose()
                    End Try
                Else
                    ' Non-envelope symbols store the accessories directly and follow the same
                    ' update-or-add and balloon steps, without an explicit transaction here.
                    SaveSymbolAccessoriesData(ISym, oSubSystem)
                    ' The symbol's own AccessoryID visibility governs every accessory text on it.
                    Dim isPropVisible As Boolean = oSymbolProperty.IsAccessoryIDVisible(ISym)

                    For i = 0 To oSubSystem.Count - 1
                        If oSymbolProperty.DisplayTextExist(ISym, oSubSystem(i).NameID) Then
                            If oHyDwSetting.DisplayAssemblyID And AssmbleID <> String.Empty Then
                                oSymbolProperty.UpdateAccessoryItemID(ISym, oSubSystem(i).NameID, AssmbleID & AsmbleIDSeperator & oSubSystem(i).ItemID.Value)
                            Else
                                oSymbolProperty.UpdateAccessoryItemID(ISym, oSubSystem(i).NameID, oSubSystem(i).ItemID.Value)
                            End If
                            oSymbolProperty.ShowHideDisplayText(ISym, oSubSystem(i).NameID, isPropVisible)
                        Else
                            If oHyDwSetting.DisplayAssemblyID And AssmbleID <> String.Empty Then
                                oSymbolProperty.AddAccessoryItemIDText(ISym, i, AssmbleID & AsmbleIDSeperator & oSubSystem(i).ItemID.Value, textheight, isPropVisible)
                            Else
                                oSymbolProperty.AddAccessoryItemIDText(ISym, i, oSubSystem(i).ItemID.Value, textheight, isPropVisible)
                            End If
                        End If
                        If isPropVisible Then
                            If ArrComponentAccessories(k).IsSubSystem Then

                                If ChkUseCurntBalloonType.Checked Then
                                    oSymbolProperty.DrawAccssryBalloonForSubsystemChild(ISym, "AccessoryID" & i)
                                Else
                                    oSymbolProperty.DrawAccssryBalloonForSubsystemChild(ISym, "AccessoryID" & i, AccessoryBalloonStyle)
                                End If
                            Else

                                If ChkUseCurntBalloonType.Checked Then
                                    oSymbolProperty.DrawAccssryBalloon(ISym, True, "AccessoryID" & i, False)
                                Else
                                    oSymbolProperty.DrawAccssryBalloon(ISym, "AccessoryID" & i, AccessoryBalloonStyle, False)
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' This Add runs even when the symbol is already in the collection. The duplicate key
            ' then raises an exception, which is deliberately ignored.
            Try
                AccWithSymbol.Add(1, ArrComponentAccessories(k).SymbolObjID.ToString)
            Catch ex As Exception

            End Try
            ' The progress text counts entries, not symbols. DoEvents lets the form repaint
            ' between entries during a long run.
            lblStatus.Text = resManager.GetString("UpdatingComponentAccessories") & k & resManager.GetString("Of") & CompAccryCount
            System.Windows.Forms.Application.DoEvents()
        Next

        CmdObject = Nothing

        ' Both start values are advanced before returning, so the next call begins its numbering
        ' after this batch. An explicit item ID moves to the next ID from CUtility.GetNewItemID.
        NumberStartAt = NumberStartAt + 1
        If ItemIdStartAt <> String.Empty Then
            ItemIdStartAt = CUtility.GetNewItemID(ItemIdStartAt)
        End If
    End Sub

    ''' <summary>
    ''' Marks each sub-system entity as graphically modified inside one transaction, so the drawing
    ''' redraws them after the IDs change.
    ''' </summary>
    Private Sub RegenSubSystems()
        Dim Tr As Transaction
        Tr = acDoc.TransactionManager.StartTransaction
        Try

            For Each subsystemID As Object In SubSystemObjIDs
                ' Each stored element must be an ObjectId. Anything else fails the conversion and
                ' aborts the whole transaction.
                Dim oSubsysObjID As ObjectId = subsystemID
                Dim oSubsys As Entity = Tr.GetObject(oSubsysObjID, OpenMode.ForWrite)
                ' Opening for write is needed to record the graphics change, and the entity is
                ' then downgraded back to read.
                oSubsys.RecordGraphicsModified(True)
                oSubsys.DowngradeOpen()
            Next
            Tr.Commit()
        Catch ex As Exception
            ' Any failure discards the marks for all sub-systems silently, without a message.
            Tr.Abort()
        Finally
            Tr.Dispose()
        End Try
    End Sub

#End Region

End Class
