' Assigns item IDs to the system accessories and handles several controls on the item-generation
' form. It also reads and writes accessory and component data on drawing entities in the active
' document. AssignSystemAccessoriesID reads the accessories through oSymbolProperty and groups
' equal model codes. It numbers them according to OnamingStyle and saves them back. Along the way
' it uses and advances the form fields NumberStartAt and ItemIdStartAt, so a later numbering pass
' continues after the last value used here. The entity helpers each open a transaction and a
' ProtectedAutoWrite document lock, and release both in Finally.
Imports Autodesk.AutoCAD.EditorInput
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD2021_Utility.CUtility
Imports HyDrawSystem
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_InsertSymbol.CCreateDatabase.HyDrawBubbleNoWithDrawLine
Imports HyDrawCAD2021_Utility.Settings
Partial Public Class FGenerateItem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a 1-based array of model codes, moves equal codes next to each other, and computes a
    ''' number, suffix or string ID for each slot. It then gives each accessory the ID of the first
    ''' unused slot with its model code. Index 0 of every array is never used.
    ''' </summary>
    Private Sub AssignSystemAccessoriesID()
        'Here I have to do Check the System Accessories having the equal name and ID then the second onwards the ID to be incremented
        Dim ModelCodesArray() As String
        ' The per-slot number, suffix and string ID are kept in parallel arrays with the same
        ' 1-based indexing as ModelCodesArray.
        Dim NumberIDArray() As Short
        Dim SuffixArray() As Short
        Dim IDArray() As String
        Dim CompareItemID As String
        Dim IdcmpCount As Short
        Dim SortIerCnt As Short
        Dim oHydAccessries As New Accessories
        ' The collection is filled from the stored system accessories, and the same collection
        ' object is saved back at the end.
        oSymbolProperty.ReadSystemAccessory(oHydAccessries)
        If oHydAccessries.Count = 0 Then Exit Sub
        ' SystemAccryCount ends equal to oHydAccessries.Count, and it is the upper index of every
        ' array in this routine.
        SystemAccryCount = 0
        For cntrl As Short = 0 To oHydAccessries.Count - 1
            With oHydAccessries(cntrl)
                SystemAccryCount = SystemAccryCount + 1
                ReDim Preserve ModelCodesArray(SystemAccryCount)
                ModelCodesArray(SystemAccryCount) = .ModelData("ModelCode").Value
            End With
        Next
        ' Moves the first later duplicate of each entry to the slot just after it, shifting the
        ' entries in between up by one. Example: A,B,A becomes A,A,B, and A,B,A,A becomes A,A,A,B
        ' after the second pass.
        For Cntrl As Short = 1 To SystemAccryCount
            For SortIerCnt = Cntrl + 1 To SystemAccryCount
                If ModelCodesArray(Cntrl) = ModelCodesArray(SortIerCnt) Then
                    CompareItemID = ModelCodesArray(SortIerCnt)
                    ' The shift runs from the top down so that no entry is overwritten before it
                    ' is copied; the matched slot at SortIerCnt is overwritten first, which is why
                    ' its value was saved in CompareItemID.
                    For ItmIdCnt As Short = SortIerCnt - 1 To Cntrl + 1 Step -1
                        ModelCodesArray(ItmIdCnt + 1) = ModelCodesArray(ItmIdCnt)
                    Next ItmIdCnt
                    ModelCodesArray(Cntrl + 1) = CompareItemID
                    Exit For
                End If
            Next SortIerCnt
        Next
        ' ReDim Preserve on arrays that are still Nothing simply creates them with
        ' SystemAccryCount + 1 elements.
        ReDim Preserve NumberIDArray(SystemAccryCount)
        ReDim Preserve SuffixArray(SystemAccryCount)
        ReDim Preserve IDArray(SystemAccryCount)
        ' Each pass fills slot cntrl + 1 from slot cntrl, and the first pass also fills slot 1, so
        ' the loop stops one short of the last slot.
        If SystemAccryCount > 1 Then
            For cntrl As Short = 1 To SystemAccryCount - 1
                If cntrl = 1 Then
                    ' A non-empty ItemIdStartAt gives slot 1 a string ID; otherwise slot 1 takes
                    ' the number NumberStartAt.
                    If ItemIdStartAt <> String.Empty Then
                        IDArray(Cntrl) = ItemIdStartAt
                        NumberIDArray(cntrl) = 0
                        SuffixArray(cntrl) = 0
                    Else
                        NumberIDArray(cntrl) = NumberStartAt
                        SuffixArray(cntrl) = 0
                    End If
                    ' Sequential style gives every slot a fresh value with no suffixes: the next
                    ' ID from GetNewItemID, or NumberStartAt + 1.
                    If OnamingStyle = EnumNamingStyle.kOptionSequential Then
                        If ItemIdStartAt <> String.Empty Then
                            ItemIdStartAt = CUtility.GetNewItemID(ItemIdStartAt)
                            IDArray(Cntrl + 1) = ItemIdStartAt
                            NumberIDArray(Cntrl + 1) = 0
                            SuffixArray(Cntrl + 1) = 0
                        Else
                            NumberStartAt = NumberStartAt + 1
                            NumberIDArray(Cntrl + 1) = NumberStartAt
                            SuffixArray(Cntrl + 1) = 0
                        End If
                    ElseIf OnamingStyle = EnumNamingStyle.kISOStyle Then
                        ' ISO style always counts with numbers, even when ItemIdStartAt is set,
                        ' because its IDs are built from NumberIDArray only.
                        NumberStartAt = NumberStartAt + 1
                        NumberIDArray(Cntrl + 1) = NumberStartAt
                        SuffixArray(Cntrl + 1) = 0
                    Else
                        'Here the First and second ID are same then the second has to be incremented with the serial ID
                        NumberIDArray(Cntrl) = NumberStartAt
                        SuffixArray(Cntrl) = 0
                        ' The match ignores case, and empty model codes never share a number.
                        If UCase(ModelCodesArray(Cntrl)) = UCase(ModelCodesArray(Cntrl + 1)) And ModelCodesArray(Cntrl) <> "" And ModelCodesArray(Cntrl + 1) <> "" Then
                            SuffixArray(Cntrl) = SuffixArray(Cntrl) + 1
                            NumberIDArray(Cntrl + 1) = NumberIDArray(Cntrl)
                            SuffixArray(Cntrl + 1) = SuffixArray(Cntrl) + 1
                        Else
                            NumberStartAt = NumberStartAt + 1
                            NumberIDArray(Cntrl + 1) = NumberStartAt
                            SuffixArray(Cntrl + 1) = 0
                        End If
                    End If
                Else
                    If OnamingStyle = EnumNamingStyle.kOptionSequential Then
                        If ItemIdStartAt <> String.Empty Then
                            ItemIdStartAt = CUtility.GetNewItemID(ItemIdStartAt)
                            IDArray(Cntrl + 1) = ItemIdStartAt
                            NumberIDArray(Cntrl + 1) = 0
                            SuffixArray(Cntrl + 1) = 0
                        Else
                            NumberStartAt = NumberStartAt + 1
                            NumberIDArray(Cntrl + 1) = NumberStartAt
                            SuffixArray(Cntrl + 1) = 0
                        End If
                    ElseIf OnamingStyle = EnumNamingStyle.kISOStyle Then
                        NumberStartAt = NumberStartAt + 1
                        NumberIDArray(Cntrl + 1) = NumberStartAt
                        SuffixArray(Cntrl + 1) = 0
                    Else
                        ' Example with A,A,A,B and NumberStartAt 1: slots 1 to 3 get number 1 with
                        ' suffixes 1, 2 and 3, and slot 4 gets number 2 with suffix 0.
                        If UCase(ModelCodesArray(Cntrl)) = UCase(ModelCodesArray(Cntrl + 1)) And ModelCodesArray(Cntrl) <> "" And ModelCodesArray(Cntrl + 1) <> "" Then
                            ' When the previous slot has the same code, slot cntrl already
                            ' received its suffix in the last pass; only the first slot of a group
                            ' moves from suffix 0 to 1.
                            If UCase(ModelCodesArray(Cntrl - 1)) = UCase(ModelCodesArray(Cntrl)) Then
                            Else
                                SuffixArray(Cntrl) = SuffixArray(Cntrl) + 1
                            End If

                            NumberIDArray(Cntrl + 1) = NumberIDArray(Cntrl)
                            SuffixArray(Cntrl + 1) = SuffixArray(Cntrl) + 1
                        Else
                            NumberStartAt = NumberStartAt + 1
                            NumberIDArray(Cntrl + 1) = NumberStartAt
                            SuffixArray(Cntrl + 1) = 0
                        End If
                    End If
                End If
            Next
        ElseIf SystemAccryCount = 1 Then
            ' With a single accessory, no grouping is possible, so it just takes the start ID or
            ' the start number.
            If ItemIdStartAt <> String.Empty Then
                IDArray(1) = ItemIdStartAt
                NumberIDArray(1) = 0
                SuffixArray(1) = 0
            Else
                NumberIDArray(1) = NumberStartAt
                SuffixArray(1) = 0
            End If
        Else
            Exit Sub
        End If
        'Assigning ItemIDs Array with the available Itemids
        For cntrl As Short = 0 To oHydAccessries.Count - 1
            ' Accessories are handled in their original order, each one taking the first
            ' unconsumed slot whose code matches exactly.
            For IdcmpCount = 1 To SystemAccryCount
                If ((oHydAccessries(cntrl).ModelData("ModelCode").Value)) = ModelCodesArray(IdcmpCount) Then
                    CompareItemID = String.Empty
                    ' Example: installationNumber "1", MediumCode "H", circuitNumber "2" and
                    ' number 5 give "1-H2.5"; an empty installation number or medium code drops
                    ' that part and its hyphen.
                    If OnamingStyle = EnumNamingStyle.kISOStyle Then 'Serial Code Numbeing
                        If installationNumber <> "" Then CompareItemID = CompareItemID & installationNumber & "-"
                        If MediumCode.Trim <> "" Then CompareItemID = CompareItemID & MediumCode.Trim
                        CompareItemID = CompareItemID & circuitNumber & "." & NumberIDArray(IdcmpCount)
                    Else
                        ' Only grouped slots have a non-zero suffix. With number 3 and suffix 2,
                        ' the dot style gives "3.2" and the hyphen style "3-2", while kOption0
                        ' gives "3" to the whole group.
                        If SuffixArray(IdcmpCount) <> 0 Then
                            If OnamingStyle = EnumNamingStyle.kOption1 Then 'Numbering with alphabetical
                                CompareItemID = NumberIDArray(IdcmpCount) & GetSuffixChar(SuffixArray(IdcmpCount))
                            ElseIf OnamingStyle = EnumNamingStyle.kOption2 Then 'Numbering with dot
                                CompareItemID = NumberIDArray(IdcmpCount) & "." & SuffixArray(IdcmpCount)
                            ElseIf OnamingStyle = EnumNamingStyle.kOption3 Then  'Numbering with hyphen
                                CompareItemID = NumberIDArray(IdcmpCount) & "-" & SuffixArray(IdcmpCount)
                            ElseIf OnamingStyle = EnumNamingStyle.kOption0 Then  'Numbering Without Alphabet
                                CompareItemID = NumberIDArray(IdcmpCount)
                            End If
                        Else
                            ' Suffix-free slots use the string ID whenever a start ID was given,
                            ' and the number otherwise.
                            If ItemIdStartAt <> String.Empty Then
                                CompareItemID = IDArray(IdcmpCount)
                            Else
                                CompareItemID = NumberIDArray(IdcmpCount)
                            End If
                        End If
                    End If
                    oHydAccessries(cntrl).ItemID.Value = CompareItemID.Trim
                    ' Marks the slot as used so the next accessory with the same model code lands
                    ' on the following slot of its group. Example: accessories A,B,A sorted as
                    ' A,A,B take slots 1, 3 and 2.
                    ModelCodesArray(IdcmpCount) = "HyDraw"
                    Exit For
                End If
            Next
            ' DoEvents lets the label repaint during the loop; the lower-case cntrl and Cntrl name
            ' the same loop variable.
            lblStatus.Text = resManager.GetString("UpdatingSystemAccessories") & Cntrl + 1 & resManager.GetString("Of") & oHydAccessries.Count
            System.Windows.Forms.Application.DoEvents()
        Next
        oSymbolProperty.SaveSystemAccessory(oHydAccessries)
        ' Moves the shared start value one step past the last ID handed out, so numbering
        ' continues from there rather than repeating that ID.
        If ItemIdStartAt <> String.Empty Then
            ItemIdStartAt = CUtility.GetNewItemID(ItemIdStartAt)
        Else
            NumberStartAt = NumberStartAt + 1
        End If
    End Sub

    ''' <summary>
    ''' Resolves the application name to its ID, then uses that ID and the component type to find
    ''' the type ID, and returns the component code stored for that type ID.
    ''' </summary>
    Private Function GetComponentCode(ByVal compType As String, ByVal HyDrawApplication As String) As String
        Dim oCompData As New ComponentData
        Dim oHydGenData As New HyDrawGenData
        Dim oCompCode As String

        oCompCode = oCompData.GetComponentCode(oCompData.GetCompTypeIDFromCompType(compType, oHydGenData.GetApplicationID(HyDrawApplication)))
        oCompData.Dispose()
        oCompData = Nothing
        oHydGenData.Dispose()
        oHydGenData = Nothing
        Return oCompCode
    End Function

    ''' <summary>
    ''' Returns True only when every character is a letter, so an empty string also gives True.
    ''' </summary>
    Public Function IsAlphabetic(ByVal StringToCheck As String)
        For i As Integer = 0 To StringToCheck.Length - 1
            If Not Char.IsLetter(StringToCheck.Chars(i)) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Also runs when txtAssemblyID changes, but it only checks txtStartWith.
    ''' </summary>
    Private Sub txtStartWith_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartWith.TextChanged, txtAssemblyID.TextChanged
        If txtStartWith.Text <> String.Empty Then
            ' Text that is neither numeric nor all letters, such as "12A", loses its last
            ' character. Setting Text raises this handler again, so the check repeats until the
            ' text passes or is empty.
            If Not IsNumeric(txtStartWith.Text) And Not IsAlphabetic(txtStartWith.Text) = True Then
                MsgBox(resManager.GetString("ItemIdShouldBeEitherNumericOrAlphabetic"), MsgBoxStyle.OkOnly, Text)
                txtStartWith.Text = txtStartWith.Text.Remove(txtStartWith.Text.Length - 1)
                txtStartWith.SelectAll()
                txtStartWith.Focus()
            ElseIf IsNumeric(txtStartWith.Text) Then
                ' IsNumeric also accepts values such as "1.5" or text too large for an Integer;
                ' TryParse rejects these, and the failed parse leaves NumberStartAt at 0.
                If Not Integer.TryParse(txtStartWith.Text, NumberStartAt) Then
                    MsgBox(resManager.GetString("TheNumberIsInvalidOrTooLarge"), MsgBoxStyle.OkOnly, Text)
                    txtStartWith.SelectAll()
                    txtStartWith.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking the box clears every shape button in all three balloon groups; unchecking it
    ''' restores a shape from the settings only for a group that has nothing selected.
    ''' </summary>
    Private Sub ChkUseCurntBalloonType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkUseCurntBalloonType.CheckedChanged
        If ChkUseCurntBalloonType.Checked Then
            CompBalloonCtrl.RbtnCircle.Checked = False
            CompBalloonCtrl.RbtnOval.Checked = False
            CompBalloonCtrl.RbtnRectangle.Checked = False
            CompBalloonCtrl.RbtnRoundedRectangle.Checked = False
            CompBalloonCtrl.RbtnHexagon.Checked = False
            CompBalloonCtrl.RbtnNone.Checked = False
            SubSystemBalloonCtrl.RbtnCircle.Checked = False
            SubSystemBalloonCtrl.RbtnOval.Checked = False
            SubSystemBalloonCtrl.RbtnRectangle.Checked = False
            SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked = False
            SubSystemBalloonCtrl.RbtnHexagon.Checked = False
            SubSystemBalloonCtrl.RbtnNone.Checked = False
            AccessoryBalloonCtrl.RbtnCircle.Checked = False
            AccessoryBalloonCtrl.RbtnOval.Checked = False
            AccessoryBalloonCtrl.RbtnRectangle.Checked = False
            AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked = False
            AccessoryBalloonCtrl.RbtnHexagon.Checked = False
            AccessoryBalloonCtrl.RbtnNone.Checked = False
        Else
            If Not CompBalloonCtrl.RbtnCircle.Checked And Not CompBalloonCtrl.RbtnOval.Checked And Not CompBalloonCtrl.RbtnRectangle.Checked And Not CompBalloonCtrl.RbtnRoundedRectangle.Checked And Not CompBalloonCtrl.RbtnHexagon.Checked And Not CompBalloonCtrl.RbtnNone.Checked Then
                Select Case oHyDwSetting.BalloonType
                    Case EnumBalloonType.kCircle
                        CompBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.kOval
                        CompBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.kRectangle
                        CompBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.kRoundedRectangle
                        CompBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.kHexagon
                        CompBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.kNone
                        CompBalloonCtrl.RbtnNone.Checked = True
                    ' A balloon type that matches none of the listed cases falls back to a circle.
                    Case Else
                        CompBalloonCtrl.RbtnCircle.Checked = True
                End Select
            End If
            If Not SubSystemBalloonCtrl.RbtnCircle.Checked And Not SubSystemBalloonCtrl.RbtnOval.Checked And Not SubSystemBalloonCtrl.RbtnRectangle.Checked And Not SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked And Not SubSystemBalloonCtrl.RbtnHexagon.Checked And Not SubSystemBalloonCtrl.RbtnNone.Checked Then
                Select Case oHyDwSetting.SubSystemBalloonType
                    Case EnumBalloonType.kCircle
                        SubSystemBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.kOval
                        SubSystemBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.kRectangle
                        SubSystemBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.kRoundedRectangle
                        SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.kHexagon
                        SubSystemBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.kNone
                        SubSystemBalloonCtrl.RbtnNone.Checked = True
                    Case Else
                        SubSystemBalloonCtrl.RbtnCircle.Checked = True
                End Select
            End If
            If Not AccessoryBalloonCtrl.RbtnCircle.Checked And Not AccessoryBalloonCtrl.RbtnOval.Checked And Not AccessoryBalloonCtrl.RbtnRectangle.Checked And Not AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked And Not AccessoryBalloonCtrl.RbtnHexagon.Checked And Not AccessoryBalloonCtrl.RbtnNone.Checked Then
                Select Case oHyDwSetting.AccessoryBalloonType
                    Case EnumBalloonType.kCircle
                        AccessoryBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.kOval
                        AccessoryBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.kRectangle
                        AccessoryBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.kRoundedRectangle
                        AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.kHexagon
                        AccessoryBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.kNone
                        AccessoryBalloonCtrl.RbtnNone.Checked = True
                    Case Else
                        AccessoryBalloonCtrl.RbtnCircle.Checked = True
                End Select
            End If
        End If
    End Sub

    Private Sub chkComponents_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkComponents.CheckedChanged
        ' The settings are read from the document only on first use here, and the cached object is
        ' kept afterwards.
        If oHyDwSetting Is Nothing Then oHyDwSetting = CUtility.ReadData(acDoc)
        ' With this setting on, the component-accessories box follows the components box in both
        ' directions.
        If oHyDwSetting.DisplayAccessoryItemIDAsPerComponent Then
            If chkComponents.Checked Then
                chkCompAccessories.Checked = True
            Else
                chkCompAccessories.Checked = False
            End If
        End If
        ' Hoses can only be chosen together with components, so clearing components also clears
        ' and disables hoses.
        If chkComponents.Checked Then
            ChkHoses.Enabled = True
        Else
            ChkHoses.Checked = False
            ChkHoses.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Writes the accessories to a block reference, or to a polyline that is an envelope; any other
    ''' entity is left unchanged. Any exception aborts the transaction and is not reported to the
    ''' caller.
    ''' </summary>
    Private Sub SaveSymbolAccessoriesData(ByVal SymbolId As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                ByVal oHydAccessries As HyDrawSystem.Accessories)
        Dim oCurTransaction As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim acLckDb As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim oSymbolEnt As Entity
            oSymbolEnt = oCurTransaction.GetObject(SymbolId, OpenMode.ForWrite)
            If TypeOf oSymbolEnt Is BlockReference Then
                ' Block references take the accessories directly.
                oSymbolProperty.SaveAccessories(oSymbolEnt, oHydAccessries)
            ElseIf TypeOf oSymbolEnt Is Polyline Then
                If oSymbolProperty.IsEnvelope(oSymbolEnt) Then
                    ' Envelopes also need their display text refreshed, one update for each
                    ' accessory, matched by NameID and showing its ItemID.
                    oSymbolProperty.SaveEnvelopeAccessories(oSymbolEnt, oHydAccessries)
                    Dim oAccessory As HyDrawSystem.Accessory
                    For Each oAccessory In oHydAccessries
                        oSymbolProperty.UpdateEnvelopeDisplayText(oSymbolEnt.Id, oAccessory.NameID, oAccessory.ItemID.Value)
                    Next
                End If
            End If
            ' The commit also runs when the entity was neither type, in which case it writes
            ' nothing.
            oCurTransaction.Commit()
        Catch ex As Exception
            oCurTransaction.Abort()
        Finally
            ' The document lock is released before the transaction is disposed.
            acLckDb.Dispose()
            oCurTransaction.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns String.Empty if the entity cannot be read, including when it is not a block
    ''' reference and the assignment below fails its cast.
    ''' </summary>
    Private Function GetComponentType(ByVal SymbolId As Autodesk.AutoCAD.DatabaseServices.ObjectId) As String
        Dim oModelComponent As BlockReference
        Dim oCurTransaction As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim acLckDb As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim CompType As String = String.Empty
        Try
            oModelComponent = oCurTransaction.GetObject(SymbolId, OpenMode.ForRead)
            CompType = oSymbolProperty.GetComponentType(oModelComponent)
            oCurTransaction.Commit()
        Catch ex As Exception
            oCurTransaction.Abort()
        Finally
            acLckDb.Dispose()
            oCurTransaction.Dispose()
        End Try
        Return CompType
    End Function

    Private Sub FGenerateItem_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Positions the form when it is first displayed.
        GetFormLocationAsPerScreen(Me)
    End Sub

    Private Sub FillMediumCodeCombo()
        ' Each item text starts with a one-letter medium code, followed by " - " and the localized
        ' medium name.
        CmbMediumCode.Items.Add("H" & " - " & resManager.GetString("Hydraulics"))
        CmbMediumCode.Items.Add("P" & " - " & resManager.GetString("Pneumatics"))
        CmbMediumCode.Items.Add("C" & " - " & resManager.GetString("Cooling"))
        CmbMediumCode.Items.Add("K" & " - " & resManager.GetString("CoolingLubricant"))
        CmbMediumCode.Items.Add("L" & " - " & resManager.GetString("Lubricant"))
        CmbMediumCode.Items.Add("G" & " - " & resManager.GetString("GasEngineering"))
    End Sub
    Private Sub ChkAssmblyID_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAssmblyID.CheckedChanged
        ' Checking the assembly-ID box turns off the start value and system-accessory numbering;
        ' unchecking it re-enables both boxes but does not re-check system accessories.
        If ChkAssmblyID.Checked Then
            txtStartWith.Enabled = False
            chkSystemAccessories.Checked = False
            chkSystemAccessories.Enabled = False
        Else
            txtStartWith.Enabled = True
            chkSystemAccessories.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Per-symbol record of model, position, ID and classification values; as a structure it is
    ''' copied field by field on assignment.
    ''' </summary>
    Public Structure ModelInfo
        Public ModelCode As String
        Public SymbolObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Public PinX As Double
        Public PinY As Double
        Public CompID As String
        Public Prefix As String
        Public AccessoryID As String
        Public ComponentType As String
        Public ComponentTypeGroup As String
        Public IsEnvelope As Boolean
        Public IsSubSystem As Boolean
        Public ComponentCode As String
    End Structure
End Class
