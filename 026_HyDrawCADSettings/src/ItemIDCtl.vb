' A user control for item ID numbering settings: components, hoses, and accessories in an AutoCAD
' add-in, backed by a shared HyDrawCAD2021_Utility.Settings object. LoadItemIDTabSettings is the
' entry point: it first calls FillSeparatorComboBox, which stores the settings object and fills
' the separator lists, and then sets every control from CommonFunc.oConfig. Each of those
' assignments raises change handlers, which enable or disable dependent controls, rebuild combo
' lists and redraw the preview labels through CreateCompNumberingOptionExample and
' CreateHoseNumberingOptionExample. ShowSubItemOptionAsPerNumberingScheme,
' ShowSelectedItemIDSeparator and ShowSelectedAccessoryID run as a chain that narrows the item-ID
' separator and accessory count choices. Combo entries are localized strings from ResManager, so
' all tests compare against resManager.GetString results.
Imports Autodesk.AutoCAD.ApplicationServices
Imports RenneRo
Imports Autodesk.AutoCAD.DatabaseServices
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.EditorInput

Public Class ItemIDCtl
    ''' <summary>
    ''' Supplies the localized combo entries and the strings they are compared against, so a list
    ''' item and a test only match when both come from the same lookup.
    ''' </summary>
    Dim resManager As ResManager
    ''' <summary>
    ''' Assigned in FillSeparatorComboBox; until then it is Nothing, and the methods that read it
    ''' fall into their Catch blocks. CreateHoseNumberingOptionExample also writes the derived hose
    ''' prefix into it.
    ''' </summary>
    Dim oUtil As HyDrawCAD2021_Utility.Settings
    ''' <summary>
    ''' Holds the AutoCAD document that was active when FillSeparatorComboBox ran.
    ''' </summary>
    Dim oDoc As Document
    Friend Const SelectedBackColor As Int32 = &H69D5F9

    ''' <summary>
    ''' Unchecking also clears ChkCompItemNo1, so the "No. 1" option cannot stay set once accessory
    ''' IDs stop following components; LoadItemIDTabSettings keeps the same rule by requiring both
    ''' flags.
    ''' </summary>
    Private Sub ChkAccessoryIdAsComp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAccessoryIdAsComp.CheckedChanged
        If ChkAccessoryIdAsComp.Checked = True Then
            PanelAccessoryAsPerComponent.Enabled = True
        Else
            PanelAccessoryAsPerComponent.Enabled = False
            ChkCompItemNo1.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first, because the resource manager localizes captions and
    ''' tooltips by walking the child controls it creates.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        resManager = New ResManager

        ' Localizes child control captions, then their tooltips.
        resManager.UpdateFromResourceFile(Me.Controls, Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTipSettings)
    End Sub

    ''' <summary>
    ''' While hose IDs follow components, the hose grouping is copied from the component grouping
    ''' and Panel3 is locked. chkCompIdenticalGrouping_CheckedChanged keeps the two in sync after
    ''' that.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkHoseIDSameAsComp.CheckedChanged
        If ChkHoseIDSameAsComp.Checked Then
            chkHoseIdenticalGrouping.Checked = chkCompIdenticalGrouping.Checked
            Panel3.Enabled = False
        Else
            Panel3.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' ISO style turns off and locks component code, identical grouping and assembly ID display.
    ''' Unchecking the grouping box raises its own handler, which redraws the example. Switching
    ''' back to sequential re-enables these boxes but does not restore their earlier checked states.
    ''' </summary>
    Private Sub OptionNameStyleISO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionNameStyleISO.CheckedChanged
        If OptionNameStyleISO.Checked = True Then
            Panel1.Enabled = False
            ChkComponentCode.Enabled = False
            chkCompIdenticalGrouping.Enabled = False
            ChkComponentCode.Checked = False
            chkCompIdenticalGrouping.Checked = False
            If ChkAccessoryIdAsComp.Checked = True Then
                ChkCompItemNo1.Enabled = True
            End If
            ChkDispAssemblyID.Checked = False
            ChkDispAssemblyID.Enabled = False

        Else
            Panel1.Enabled = True
            ChkComponentCode.Enabled = True
            chkCompIdenticalGrouping.Enabled = True
            ChkDispAssemblyID.Enabled = True

            ' The same rule as the grouping handler: while grouping is on, the "No. 1" option is
            ' cleared and locked.
            If chkCompIdenticalGrouping.Checked = True Then
                ChkCompItemNo1.Checked = False
                ChkCompItemNo1.Enabled = False
            End If
        End If
        ' Both branches end by rebuilding the separator and accessory choices for the new style.
        ShowSubItemOptionAsPerNumberingScheme()
    End Sub
    ''' <summary>
    ''' Rebuilds the item-ID separator list from the naming style and the component grouping scheme.
    ''' Sequential without grouping offers None, Dash and Dot. With grouping, the list depends on
    ''' the component separator and count. For example, component Dash with Numeric yields Dot and
    ''' None, so the item-ID separator can never also be Dash. A non-None component separator always
    ''' forces a Numeric count, so the four branches cover the combinations the combos can produce.
    ''' </summary>
    Private Sub ShowSubItemOptionAsPerNumberingScheme()
        If OptionNameStyleSequential.Checked Then
            If Not chkCompIdenticalGrouping.Checked Then
                ' Accessory-as-component stays disabled while component code is on, matching
                ' ChkComponentCode_CheckedChanged.
                If Not ChkComponentCode.Checked Then
                    ChkAccessoryIdAsComp.Enabled = True
                End If
                ' Clearing the items drops the current selection, so one is chosen again below.
                CmbItemIDSeparator.Items.Clear()
                CmbItemIDSeparator.Items.Add(resManager.GetString("None"))
                CmbItemIDSeparator.Items.Add(resManager.GetString("Dash"))
                CmbItemIDSeparator.Items.Add(resManager.GetString("Dot"))
            Else
                If CmbComponentSeparator.Text = resManager.GetString("None") And CmbComponentCount.Text = resManager.GetString("Alphabetic") Then
                    CmbItemIDSeparator.Items.Clear()
                    CmbItemIDSeparator.Items.Add(resManager.GetString("Dash"))
                    CmbItemIDSeparator.Items.Add(resManager.GetString("Dot"))
                ElseIf CmbComponentSeparator.Text = resManager.GetString("None") And CmbComponentCount.Text = resManager.GetString("None") Then
                    CmbItemIDSeparator.Items.Clear()
                    CmbItemIDSeparator.Items.Add(resManager.GetString("Dash"))
                    CmbItemIDSeparator.Items.Add(resManager.GetString("Dot"))
                    CmbItemIDSeparator.Items.Add(resManager.GetString("None"))
                ElseIf CmbComponentSeparator.Text = resManager.GetString("Dash") And CmbComponentCount.Text = resManager.GetString("Numeric") Then
                    CmbItemIDSeparator.Items.Clear()
                    CmbItemIDSeparator.Items.Add(resManager.GetString("Dot"))
                    CmbItemIDSeparator.Items.Add(resManager.GetString("None"))
                ElseIf CmbComponentSeparator.Text = resManager.GetString("Dot") And CmbComponentCount.Text = resManager.GetString("Numeric") Then
                    CmbItemIDSeparator.Items.Clear()
                    CmbItemIDSeparator.Items.Add(resManager.GetString("Dash"))
                    CmbItemIDSeparator.Items.Add(resManager.GetString("None"))
                End If
            End If
            ' Tries to select the stored component separator. When nothing matches, SelectedItem
            ' stays Nothing and the first entry is taken. The Catch covers oUtil being Nothing or
            ' the list being empty.
            Try
                CmbItemIDSeparator.SelectedItem = oUtil.ComponentItemIDSeparator
                If CmbItemIDSeparator.SelectedItem Is Nothing Then
                    CmbItemIDSeparator.SelectedIndex = 0
                End If
            Catch
            End Try
        ElseIf OptionNameStyleISO.Checked Then
            ' ISO forces accessory IDs to follow components and leaves Dot as the only item-ID
            ' separator.
            ChkAccessoryIdAsComp.Checked = True
            ChkAccessoryIdAsComp.Enabled = True
            CmbItemIDSeparator.Items.Clear()
            CmbItemIDSeparator.Items.Add(resManager.GetString("Dot"))
        End If
        ' The stored ItemIDSeparator is applied afterwards and replaces whatever was selected
        ' above.
        ShowSelectedItemIDSeparator()
    End Sub
    ''' <summary>
    ''' Maps the stored ItemIDSeparator enum to its localized entry. Dash and Dot are selected only
    ''' when the narrowed list still contains them; otherwise the first entry is taken. Example:
    ''' stored kDash with component grouping Dash/Numeric gives the list Dot, None, so Dot is
    ''' selected. Any exception, such as oUtil being Nothing, also falls back to index 0.
    ''' </summary>
    Private Sub ShowSelectedItemIDSeparator()
        Try
            If oUtil.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                If CmbItemIDSeparator.Items.Contains(resManager.GetString("Dash")) Then
                    CmbItemIDSeparator.SelectedItem = resManager.GetString("Dash")
                Else
                    CmbItemIDSeparator.SelectedIndex = 0
                End If
            ElseIf oUtil.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                If CmbItemIDSeparator.Items.Contains(resManager.GetString("Dot")) Then
                    CmbItemIDSeparator.SelectedItem = resManager.GetString("Dot")
                Else
                    CmbItemIDSeparator.SelectedIndex = 0
                End If
            ElseIf oUtil.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kNone Then
                CmbItemIDSeparator.SelectedItem = resManager.GetString("None")
            Else
                CmbItemIDSeparator.SelectedIndex = 0
            End If
        Catch ex As Exception
            CmbItemIDSeparator.SelectedIndex = 0
        End Try
        ' A selection change already triggers ShowSelectedAccessoryID through
        ' CmbItemIDSeparator_SelectedIndexChanged. This call makes it run even when the selection
        ' did not change.
        ShowSelectedAccessoryID()
    End Sub
    ''' <summary>
    ''' Decides the accessory counting style. The branches are tested in order and the first match
    ''' wins: ISO locks Numeric; several None-separator cases lock Alphabetic; grouping with an
    ''' Alphabetic component count locks Numeric. Only a Dash or Dot item-ID separator offers both
    ''' choices and leaves the combo enabled. Example: grouping on, component count Numeric, item
    ''' separator None matches the third branch, which locks Alphabetic.
    ''' </summary>
    Private Sub ShowSelectedAccessoryID()
        Try

            If OptionNameStyleISO.Checked Then


                cmbAccessoryID.Items.Clear()
                cmbAccessoryID.Items.Add(resManager.GetString("Numeric"))
                cmbAccessoryID.SelectedItem = resManager.GetString("Numeric")
                cmbAccessoryID.Enabled = False
            ElseIf Not chkCompIdenticalGrouping.Checked And CmbItemIDSeparator.SelectedItem = resManager.GetString("None") Then
                cmbAccessoryID.Items.Clear()
                cmbAccessoryID.Items.Add(resManager.GetString("Alphabetic"))
                cmbAccessoryID.SelectedItem = resManager.GetString("Alphabetic")
                cmbAccessoryID.Enabled = False
            ElseIf CmbComponentCount.SelectedItem = resManager.GetString("Numeric") And CmbItemIDSeparator.SelectedItem = resManager.GetString("None") Then
                cmbAccessoryID.Items.Clear()
                cmbAccessoryID.Items.Add(resManager.GetString("Alphabetic"))
                cmbAccessoryID.SelectedItem = resManager.GetString("Alphabetic")
                cmbAccessoryID.Enabled = False
            ElseIf chkCompIdenticalGrouping.Checked And CmbComponentCount.SelectedItem = resManager.GetString("Alphabetic") Then
                cmbAccessoryID.Items.Clear()
                cmbAccessoryID.Items.Add(resManager.GetString("Numeric"))
                cmbAccessoryID.SelectedItem = resManager.GetString("Numeric")
                cmbAccessoryID.Enabled = False
            ElseIf CmbComponentCount.SelectedItem = resManager.GetString("None") And CmbItemIDSeparator.SelectedItem = resManager.GetString("None") Then
                cmbAccessoryID.Items.Clear()
                cmbAccessoryID.Items.Add(resManager.GetString("Alphabetic"))
                cmbAccessoryID.SelectedItem = resManager.GetString("Alphabetic")
                cmbAccessoryID.Enabled = False

            ElseIf CmbItemIDSeparator.SelectedItem = resManager.GetString("Dash") Or CmbItemIDSeparator.SelectedItem = resManager.GetString("Dot") Then
                cmbAccessoryID.Items.Clear()
                cmbAccessoryID.Items.Add(resManager.GetString("Alphabetic"))
                cmbAccessoryID.Items.Add(resManager.GetString("Numeric"))
                cmbAccessoryID.Enabled = True
            End If

            ' The stored AccessoryItemIDCount is applied only when the user may choose. Locked
            ' lists keep their forced single value.
            If cmbAccessoryID.Enabled Then
                If oUtil.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                    cmbAccessoryID.SelectedItem = resManager.GetString("Alphabetic")
                ElseIf oUtil.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
                    cmbAccessoryID.SelectedItem = resManager.GetString("Numeric")
                Else
                    cmbAccessoryID.SelectedIndex = 0
                End If

            End If

            ' Covers the case where no branch matched, or the stored value was not in the list.
            If cmbAccessoryID.SelectedItem Is Nothing Then
                cmbAccessoryID.SelectedIndex = 0
            End If

        Catch ex As Exception
            cmbAccessoryID.SelectedIndex = 0
        End Try
    End Sub


    ''' <summary>
    ''' A None component separator allows an Alphabetic or None count and keeps the previous count
    ''' if it is still offered. Dash or Dot forces a single locked Numeric count. Example: switching
    ''' from Dash to None finds "Numeric" missing from the new list, so Alphabetic is selected.
    ''' </summary>
    Private Sub CmbSequentialSeparator_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbComponentSeparator.SelectedIndexChanged
        Dim tempItemCount As String
        If CmbComponentSeparator.Text = resManager.GetString("None") Then

            ' Saved before Clear, because clearing the items resets the combo's text.
            tempItemCount = CmbComponentCount.Text
            CmbComponentCount.Items.Clear()
            CmbComponentCount.Items.Add(resManager.GetString("Alphabetic"))
            CmbComponentCount.Items.Add(resManager.GetString("None"))
            If CmbComponentCount.Items.Contains(tempItemCount) Then
                CmbComponentCount.SelectedItem = tempItemCount
            Else
                CmbComponentCount.SelectedIndex = 0
            End If
            CmbComponentCount.Enabled = True
        Else
            CmbComponentCount.Items.Clear()
            CmbComponentCount.Items.Add(resManager.GetString("Numeric"))
            CmbComponentCount.SelectedIndex = 0
            CmbComponentCount.Enabled = False
        End If
        ' Rebuilding the count list raises CmbComponentCount_SelectedIndexChanged, which also
        ' refreshes the item-ID separator options.
        CreateCompNumberingOptionExample()
    End Sub

    Private Sub CmbComponentCount_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbComponentCount.SelectedIndexChanged
        CreateCompNumberingOptionExample()
        ' The count affects which item-ID separators are allowed, so the sub-item options are
        ' rebuilt after the preview.
        ShowSubItemOptionAsPerNumberingScheme()
    End Sub

    ''' <summary>
    ''' Grouping enables its panel and the separator and count combos, and clears and locks "No. 1".
    ''' ChkComponentCode_CheckedChanged also calls this handler directly with Nothing arguments,
    ''' which is harmless because the body does not use sender or e.
    ''' </summary>
    Private Sub chkCompIdenticalGrouping_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCompIdenticalGrouping.CheckedChanged
        If chkCompIdenticalGrouping.Checked = True Then
            PanelGroupIdenticalItems.Enabled = True
            ChkCompItemNo1.Checked = False
            ChkCompItemNo1.Enabled = False
            CmbComponentSeparator.Enabled = True
            CmbComponentCount.Enabled = True
        Else
            PanelGroupIdenticalItems.Enabled = False
            ChkCompItemNo1.Enabled = True
            CmbComponentSeparator.Enabled = False
            CmbComponentCount.Enabled = False
        End If
        ' Keeps hose grouping mirrored while hose IDs follow components.
        If ChkHoseIDSameAsComp.Checked Then
            chkHoseIdenticalGrouping.Checked = chkCompIdenticalGrouping.Checked
        End If
        CreateCompNumberingOptionExample()
        ShowSubItemOptionAsPerNumberingScheme()
    End Sub
    ''' <summary>
    ''' Same list rules as the component separator handler, but it only redraws the hose preview.
    ''' </summary>
    Private Sub CmbHoseSeparator_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbHoseSeparator.SelectedIndexChanged
        If CmbHoseSeparator.Text = resManager.GetString("None") Then
            Dim tempItemCount As String
            tempItemCount = cmbHoseCount.Text
            cmbHoseCount.Items.Clear()
            cmbHoseCount.Items.Add(resManager.GetString("Alphabetic"))
            cmbHoseCount.Items.Add(resManager.GetString("None"))
            If cmbHoseCount.Items.Contains(tempItemCount) Then
                cmbHoseCount.SelectedItem = tempItemCount
            Else
                cmbHoseCount.SelectedIndex = 0
            End If
            cmbHoseCount.Enabled = True
        Else

            cmbHoseCount.Items.Clear()

            cmbHoseCount.Items.Add(resManager.GetString("Numeric"))

            cmbHoseCount.SelectedIndex = 0
            cmbHoseCount.Enabled = False
        End If
        CreateHoseNumberingOptionExample()
    End Sub
    ''' <summary>
    ''' Must run before the handlers that read oUtil. The parameter is not reassigned, so the
    ''' control works on the caller's settings object, and writes such as HoseItemIDPrefix reach it.
    ''' It refills all three separator lists in Dash, Dot, None order, which replaces any narrowed
    ''' item-ID list until ShowSubItemOptionAsPerNumberingScheme runs again.
    ''' </summary>
    Public Sub FillSeparatorComboBox(ByRef oConfi As HyDrawCAD2021_Utility.Settings)
        oUtil = oConfi
        oDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        CmbComponentSeparator.Items.Clear()
        CmbComponentSeparator.Items.Add(resManager.GetString("Dash"))
        CmbComponentSeparator.Items.Add(resManager.GetString("Dot"))
        CmbComponentSeparator.Items.Add(resManager.GetString("None"))
        CmbHoseSeparator.Items.Clear()
        CmbHoseSeparator.Items.Add(resManager.GetString("Dash"))
        CmbHoseSeparator.Items.Add(resManager.GetString("Dot"))
        CmbHoseSeparator.Items.Add(resManager.GetString("None"))
        CmbItemIDSeparator.Items.Clear()
        CmbItemIDSeparator.Items.Add(resManager.GetString("Dash"))
        CmbItemIDSeparator.Items.Add(resManager.GetString("Dot"))
        CmbItemIDSeparator.Items.Add(resManager.GetString("None"))

    End Sub
    ''' <summary>
    ''' Builds the component preview and records the chosen scheme in OptionNameStyleSequential.Tag.
    ''' The tag values (kOptionSequential, kOption0 to kOption3) match the EnumNamingStyle members
    ''' read in LoadItemIDTabSettings. "CV" and "RV" are sample component codes that show how
    ''' numbering restarts for each code.
    ''' </summary>
    Private Sub CreateCompNumberingOptionExample()
        Dim FirstNumberExample As String
        Dim secNumberExample As String
        Dim insertID As String
        ' Non-numeric starts, such as letters, are advanced twice with GetNewItemID to show three
        ' consecutive IDs.
        If Not IsNumeric(TxtCompItemID.Text) Then
            OptionNameStyleSequential.Tag = "kOptionSequential"
            insertID = TxtCompItemID.Text
            FirstNumberExample = HyDrawCAD2021_Utility.CUtility.GetNewItemID(insertID)
            secNumberExample = HyDrawCAD2021_Utility.CUtility.GetNewItemID(FirstNumberExample)
            lblCompIDExample.Text = insertID & ", " & FirstNumberExample & ", " & secNumberExample & " ..."
        Else

            Dim i As Integer
            ' The text passed IsNumeric, so it converts implicitly to Integer.
            i = TxtCompItemID.Text
            If Not chkCompIdenticalGrouping.Checked Then
                OptionNameStyleSequential.Tag = "kOptionSequential"
                If ChkComponentCode.Checked Then
                    ' With start 5 and code on: "CV5, CV6, CV7, RV5, RV6 ...". Each code counts
                    ' from the start value.
                    lblCompIDExample.Text = "CV" & i & ", " & "CV" & i + 1 & ", " & "CV" & i + 2 & ", " & "RV" & i & ", " & "RV" & i + 1 & " ..."
                Else
                    lblCompIDExample.Text = i & ", " & i + 1 & ", " & i + 2 & ", " & i + 3 & " ..."
                End If
            ElseIf CmbComponentSeparator.Text = resManager.GetString("Dash") Then
                ' Dash grouping with start 5: "5-1, 5-2, 6-1, 6-2 ...". Identical items share a
                ' number and get a numeric suffix.
                OptionNameStyleSequential.Tag = "kOption3"
                If ChkComponentCode.Checked Then
                    lblCompIDExample.Text = "CV" & i & "-1, " & "CV" & i & "-2, " & "CV" & i + 1 & "-1, " & "CV" & i + 1 & "-2, " & "RV" & i & "-1, " & "RV" & i & "-2 ..."
                Else
                    lblCompIDExample.Text = i & "-1, " & i & "-2, " & i + 1 & "-1, " & i + 1 & "-2 ..."
                End If
            ElseIf CmbComponentSeparator.Text = resManager.GetString("Dot") Then
                ' Dot grouping is the same as Dash with "." as the separator, for example "5.1,
                ' 5.2, 6.1 ...", tagged kOption2.
                OptionNameStyleSequential.Tag = "kOption2"
                If ChkComponentCode.Checked Then
                    lblCompIDExample.Text = "CV" & i & ".1, " & "CV" & i & ".2, " & "CV" & i + 1 & ".1, " & "CV" & i + 1 & ".2, " & "RV" & i & ".1, " & "RV" & i & ".2 ..."
                Else
                    lblCompIDExample.Text = i & ".1, " & i & ".2, " & i + 1 & ".1, " & i + 1 & ".2 ..."
                End If
            ElseIf CmbComponentSeparator.Text = resManager.GetString("None") And CmbComponentCount.Text = resManager.GetString("Alphabetic") Then
                ' No separator with an alphabetic count appends a letter: "5A, 5B, 6A, 6B ...".
                OptionNameStyleSequential.Tag = "kOption1"
                If ChkComponentCode.Checked Then
                    lblCompIDExample.Text = "CV" & i & "A, " & "CV" & i & "B, " & "CV" & i + 1 & "A, " & "CV" & i + 1 & "B, " & "RV" & i & "A, " & "RV" & i & "B ..."
                Else
                    lblCompIDExample.Text = i & "A, " & i & "B, " & i + 1 & "A, " & i + 1 & "B ..."
                End If
            ElseIf CmbComponentSeparator.Text = resManager.GetString("None") And CmbComponentCount.Text = resManager.GetString("None") Then
                ' No separator and no count: identical items repeat the same number, for example
                ' "5, 5, 6, 6 ...".
                OptionNameStyleSequential.Tag = "kOption0"
                If ChkComponentCode.Checked Then
                    lblCompIDExample.Text = "CV" & i & ", " & "CV" & i & ", " & "CV" & i + 1 & ", " & "CV" & i + 1 & ", " & "RV" & i & ", " & "RV" & i & " ..."
                Else
                    lblCompIDExample.Text = i & ", " & i & ", " & i + 1 & ", " & i + 1 & " ..."
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the hose preview by splitting the start text into a leading text prefix and a numeric
    ''' part. The prefix is stored in oUtil.HoseItemIDPrefix, or cleared when the whole text is
    ''' numeric. Exceptions are swallowed, so input that cannot be parsed leaves the label as it
    ''' was.
    ''' </summary>
    Private Sub CreateHoseNumberingOptionExample()
        Dim firstNumberExample As String
        Dim insertID As String
        Dim addAphabet As String
        Dim i As Integer
        Try
            ' Clears the label but does not return; the code below still runs.
            If TxtHoseID.Text = String.Empty Then
                lblHoseIDExample.Text = String.Empty
            End If
            firstNumberExample = TxtHoseID.Text
            ' firstNumberExample is a String, and adding an Integer converts it to a number. "7"
            ' gives "7, 8, 9, 10....." without grouping.
            If (IsNumeric(firstNumberExample)) Then

                If Not chkHoseIdenticalGrouping.Checked Then
                    lblHoseIDExample.Text = firstNumberExample & ", " & firstNumberExample + 1 & ", " & firstNumberExample + 2 & ", " & firstNumberExample + 3 & "....."

                ElseIf CmbHoseSeparator.Text = resManager.GetString("Dash") Then
                    lblHoseIDExample.Text = firstNumberExample & "-1, " & firstNumberExample & "-2, " & firstNumberExample + 1 & "-1, " & firstNumberExample + 1 & "-2....."

                ElseIf CmbHoseSeparator.Text = resManager.GetString("Dot") Then
                    lblHoseIDExample.Text = firstNumberExample & ".1, " & firstNumberExample & ".2, " & firstNumberExample + 1 & ".1, " & firstNumberExample + 1 & ".2....."

                ElseIf CmbHoseSeparator.Text = resManager.GetString("None") And cmbHoseCount.Text = resManager.GetString("Alphabetic") Then
                    lblHoseIDExample.Text = firstNumberExample & "A, " & firstNumberExample & "B, " & firstNumberExample + 1 & "A, " & firstNumberExample + 1 & "B....."

                ElseIf CmbHoseSeparator.Text = resManager.GetString("None") And cmbHoseCount.Text = resManager.GetString("None") Then
                    lblHoseIDExample.Text = firstNumberExample & ", " & firstNumberExample & ", " & firstNumberExample + 1 & ", " & firstNumberExample + 1 & "....."

                End If
                oUtil.HoseItemIDPrefix = String.Empty
            Else

                addAphabet = String.Empty
                insertID = String.Empty
                Dim numberStartId As String = String.Empty

                ' Finds the first digit. Its index is kept as a String, and an empty value means
                ' the text has no digit. Example: "HS12" gives index 2, so the prefix is "HS" and
                ' the number is "12".
                For i = 0 To firstNumberExample.Length - 1
                    If (IsNumeric(firstNumberExample(i))) Then
                        numberStartId = i
                        Exit For
                    End If
                Next
                If Not numberStartId = String.Empty Then

                    addAphabet = firstNumberExample.Substring(0, CInt(numberStartId))
                    ' The length minus the index gives the rest of the text after the prefix.
                    insertID = firstNumberExample.Substring(CInt(numberStartId), CInt(firstNumberExample.Length - numberStartId))

                Else
                    addAphabet = firstNumberExample
                    ' Text with no digit, such as "HS", keeps the whole text as the prefix and
                    ' counts from 1: "HS1, HS2, HS3, HS4.....".
                    insertID = 1
                End If
                ' The remainder can still be non-numeric when letters follow the digits, for
                ' example "H1A" gives "1A".
                If (IsNumeric(insertID)) Then
                    If Not chkHoseIdenticalGrouping.Checked Then
                        lblHoseIDExample.Text = addAphabet & insertID & ", " & addAphabet & CDbl(insertID + 1) & ", " _
                                             & addAphabet & CDbl(insertID + 2) & ", " & addAphabet & CDbl(insertID + 3) & "....."

                    ElseIf CmbHoseSeparator.Text = resManager.GetString("Dash") Then
                        lblHoseIDExample.Text = addAphabet & insertID & "-1, " & addAphabet & insertID & "-2, " _
                                             & addAphabet & CDbl(insertID + 1) & "-1, " & addAphabet & CDbl(insertID + 1) & "-2....."

                    ElseIf CmbHoseSeparator.Text = resManager.GetString("Dot") Then
                        lblHoseIDExample.Text = addAphabet & insertID & ".1, " & addAphabet & insertID & ".2, " _
                                             & addAphabet & CDbl(insertID + 1) & ".1, " & addAphabet & CDbl(insertID + 1) & ".2....."

                    ElseIf CmbHoseSeparator.Text = resManager.GetString("None") And cmbHoseCount.Text = resManager.GetString("Alphabetic") Then
                        lblHoseIDExample.Text = addAphabet & insertID & "A, " & addAphabet & insertID & "B, " _
                                             & addAphabet & CDbl(insertID + 1) & "A, " & addAphabet & CDbl(insertID + 1) & "B....."

                    ElseIf CmbHoseSeparator.Text = resManager.GetString("None") And cmbHoseCount.Text = resManager.GetString("None") Then
                        lblHoseIDExample.Text = addAphabet & insertID & ", " & addAphabet & insertID & ", " _
                                             & addAphabet & CDbl(insertID + 1) & ", " & addAphabet & CDbl(insertID + 1) & "....."

                    End If

                Else
                    ' Fallback: uses the last two, then the last one, trailing characters as the
                    ' number. "H1A" matches neither, so the prefix becomes "H1A" and counting
                    ' starts at 1.
                    If IsNumeric(TxtHoseID.Text.Substring(TxtHoseID.Text.Length - 2, 2)) Then
                        addAphabet = TxtHoseID.Text.Substring(0, TxtHoseID.Text.Length - 2)
                        insertID = TxtHoseID.Text.Substring(TxtHoseID.Text.Length - 2, 2)
                    ElseIf IsNumeric(TxtHoseID.Text.Substring(TxtHoseID.Text.Length - 1, 1)) Then
                        addAphabet = TxtHoseID.Text.Substring(0, TxtHoseID.Text.Length - 1)
                        insertID = TxtHoseID.Text.Substring(TxtHoseID.Text.Length - 1, 1)
                    Else
                        addAphabet = TxtHoseID.Text
                        insertID = 1
                    End If

                    If Not chkHoseIdenticalGrouping.Checked Then
                        lblHoseIDExample.Text = addAphabet & insertID & ", " & addAphabet & CDbl(insertID + 1) & ", " _
                                            & addAphabet & CDbl(insertID + 2) & ", " & addAphabet & CDbl(insertID + 3) & "....."

                    ElseIf CmbHoseSeparator.Text = resManager.GetString("Dash") Then
                        lblHoseIDExample.Text = addAphabet & insertID & "-1, " & addAphabet & insertID & "-2, " _
                                             & addAphabet & CDbl(insertID + 1) & "-1, " & addAphabet & CDbl(insertID + 1) & "-2....."

                    ElseIf CmbHoseSeparator.Text = resManager.GetString("Dot") Then
                        lblHoseIDExample.Text = addAphabet & insertID & ".1, " & addAphabet & insertID & ".2, " _
                                             & addAphabet & CDbl(insertID + 1) & ".1, " & addAphabet & CDbl(insertID + 1) & ".2....."

                    ElseIf CmbHoseSeparator.Text = resManager.GetString("None") And cmbHoseCount.Text = resManager.GetString("Alphabetic") Then
                        lblHoseIDExample.Text = addAphabet & insertID & "A, " & addAphabet & insertID & "B, " _
                                             & addAphabet & CDbl(insertID + 1) & "A, " & addAphabet & CDbl(insertID + 1) & "B....."

                    ElseIf CmbHoseSeparator.Text = resManager.GetString("None") And cmbHoseCount.Text = resManager.GetString("None") Then
                        lblHoseIDExample.Text = addAphabet & insertID & ", " & addAphabet & insertID & ", " _
                                             & addAphabet & CDbl(insertID + 1) & ", " & addAphabet & CDbl(insertID + 1) & "....."

                    End If
                End If
                ' Only the textual prefix is persisted here. The numeric start lives in the text
                ' box itself.
                oUtil.HoseItemIDPrefix = addAphabet
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Returns True only when every character is a letter. The return type is undeclared, so the
    ''' result is a boxed Boolean.
    ''' </summary>
    Public Function IsAlphabetic(ByVal StringToCheck As String)

        Dim i As Int32
        Dim StartLen As Int32 = StringToCheck.Length - 1

        For i = 0 To StartLen
            If Char.IsLetter(StringToCheck(i)) = False Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' A numeric start allows component code and grouping; an all-letter start clears and locks
    ''' both. Any other text shows a message and removes the last character. Assigning Text raises
    ''' this handler again on the shorter text, so "A1" becomes "A" and is then accepted as
    ''' alphabetic.
    ''' </summary>
    Private Sub TxtCompItemID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtCompItemID.TextChanged
        ' Empty text skips the checks and the preview, so the label keeps its last example.
        If Not TxtCompItemID.Text = String.Empty Then
            If IsNumeric(TxtCompItemID.Text) Then
                ChkComponentCode.Enabled = True ''component code 
                chkCompIdenticalGrouping.Enabled = True
            ElseIf IsAlphabetic(TxtCompItemID.Text) = True Then
                ChkComponentCode.Checked = False
                ChkComponentCode.Enabled = False
                chkCompIdenticalGrouping.Checked = False
                chkCompIdenticalGrouping.Enabled = False
            Else
                ' The message box caption is the parent's title, so this assumes the control is
                ' hosted in a parent.
                MsgBox(resManager.GetString("ItemIdShouldBeEitherNumericOrAlphabetic"), MsgBoxStyle.OkOnly, Me.Parent.Text)
                TxtCompItemID.Text = TxtCompItemID.Text.Remove(TxtCompItemID.Text.Length - 1)
                TxtCompItemID.SelectAll()
                TxtCompItemID.Focus()
            End If
            CreateCompNumberingOptionExample()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the hose grouping panel and redraws the hose preview, whose format depends on this
    ''' box.
    ''' </summary>
    Private Sub chkHoseIdenticalGrouping_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHoseIdenticalGrouping.CheckedChanged
        If chkHoseIdenticalGrouping.Checked = True Then
            PanelHoseIdentical.Enabled = True
        Else
            PanelHoseIdentical.Enabled = False
        End If
        CreateHoseNumberingOptionExample()
    End Sub

    ''' <summary>
    ''' Runs for user changes and also while ShowSubItemOptionAsPerNumberingScheme clears and
    ''' reselects the list.
    ''' </summary>
    Private Sub CmbItemIDSeparator_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbItemIDSeparator.SelectedIndexChanged
        ShowSelectedAccessoryID()
    End Sub

    Private Sub TxtHoseID_TextChanged(sender As Object, e As EventArgs) Handles TxtHoseID.TextChanged
        CreateHoseNumberingOptionExample()
    End Sub

    Private Sub cmbHoseCount_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmbHoseCount.SelectedIndexChanged
        CreateHoseNumberingOptionExample()
    End Sub

    ''' <summary>
    ''' Component code and accessory-as-component exclude each other. Unchecking the accessory box
    ''' also clears "No. 1" through its handler. The grouping handler is re-run to restore the combo
    ''' enable states, then the preview and sub-item options are refreshed.
    ''' </summary>
    Private Sub ChkComponentCode_CheckedChanged(sender As Object, e As EventArgs) Handles ChkComponentCode.CheckedChanged
        If ChkComponentCode.Checked = True Then
            ChkAccessoryIdAsComp.Checked = False
            ChkAccessoryIdAsComp.Enabled = False
        Else
            ChkAccessoryIdAsComp.Enabled = True
        End If
        chkCompIdenticalGrouping_CheckedChanged(Nothing, Nothing)
        CreateCompNumberingOptionExample()
        ShowSubItemOptionAsPerNumberingScheme()
    End Sub

    Private Sub chkDiaplyAccryID_CheckedChanged(sender As Object, e As EventArgs) Handles chkDiaplyAccryID.CheckedChanged
        If chkDiaplyAccryID.Checked = True Then
            PanelAccIDStack.Enabled = True
        Else
            PanelAccIDStack.Enabled = False
        End If
    End Sub

    Private Sub GroupLine4_Load(sender As Object, e As EventArgs) Handles GroupLine4.Load

    End Sub

    ''' <summary>
    ''' Populates the tab from CommonFunc.oConfig. The order matters: lists are filled first so that
    ''' SelectedItem can find entries; then the naming style, start text, grouping, hose and
    ''' accessory settings follow. Each assignment fires handlers, so later lines override cascaded
    ''' values. All exceptions are swallowed, and a failure leaves the remaining controls unset.
    ''' </summary>
    Public Sub LoadItemIDTabSettings()
        Try
            FillSeparatorComboBox(CommonFunc.oConfig)
            'Load Component Tab settings
            Dim NamingStyle As HyDrawCAD2021_Utility.Settings.EnumNamingStyle = CommonFunc.oConfig.NamingStyle
            ' ISO restores the component separator and count even though their combos stay locked.
            If NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kISOStyle Then
                OptionNameStyleISO.Checked = True
                ChkComponentCode.Enabled = False
                chkCompIdenticalGrouping.Enabled = False
                CmbComponentSeparator.Enabled = False
                CmbComponentCount.Enabled = False
                Try

                    If CommonFunc.oConfig.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                        CmbComponentSeparator.SelectedItem = resManager.GetString("Dash")
                    ElseIf CommonFunc.oConfig.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                        CmbComponentSeparator.SelectedItem = resManager.GetString("Dot")
                    Else
                        CmbComponentSeparator.SelectedItem = resManager.GetString("None")
                    End If

                    If CommonFunc.oConfig.ComponentItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                        CmbComponentCount.SelectedItem = resManager.GetString("Alphabetic")
                    ElseIf CommonFunc.oConfig.ComponentItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
                        CmbComponentCount.SelectedItem = resManager.GetString("Numeric")
                    Else
                        CmbComponentCount.SelectedItem = resManager.GetString("None")
                    End If
                Catch
                End Try
            ElseIf NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption0 Then
                ' kOption0 to kOption3 all imply grouping. The separator is set before the count
                ' so the separator handler has already built a count list that contains the wanted
                ' entry. For example, kOption2 picks Dot, which leaves Numeric as the only count.
                ChkComponentCode.Checked = CommonFunc.oConfig.GroupByComponentCode
                chkCompIdenticalGrouping.Checked = True
                CmbComponentSeparator.Enabled = True
                CmbComponentCount.Enabled = True
                OptionNameStyleSequential.Checked = True
                CmbComponentSeparator.SelectedItem = resManager.GetString("None")
                CmbComponentCount.SelectedItem = resManager.GetString("None")

            ElseIf NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption1 Then
                ChkComponentCode.Checked = CommonFunc.oConfig.GroupByComponentCode
                chkCompIdenticalGrouping.Checked = True
                CmbComponentSeparator.Enabled = True
                CmbComponentCount.Enabled = True
                OptionNameStyleSequential.Checked = True
                CmbComponentSeparator.SelectedItem = resManager.GetString("None")
                CmbComponentCount.SelectedItem = resManager.GetString("Alphabetic")

            ElseIf NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption2 Then
                ChkComponentCode.Checked = CommonFunc.oConfig.GroupByComponentCode
                chkCompIdenticalGrouping.Checked = True
                CmbComponentSeparator.Enabled = True
                CmbComponentCount.Enabled = True
                OptionNameStyleSequential.Checked = True
                CmbComponentSeparator.SelectedItem = resManager.GetString("Dot")
                CmbComponentCount.SelectedItem = resManager.GetString("Numeric")

            ElseIf NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption3 Then
                ChkComponentCode.Checked = CommonFunc.oConfig.GroupByComponentCode
                chkCompIdenticalGrouping.Checked = True
                CmbComponentSeparator.Enabled = True
                CmbComponentCount.Enabled = True
                OptionNameStyleSequential.Checked = True
                CmbComponentSeparator.SelectedItem = resManager.GetString("Dash")
                CmbComponentCount.SelectedItem = resManager.GetString("Numeric")

            ElseIf NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOptionSequential Then
                ' Plain sequential still restores the separator and count into the disabled
                ' combos, so they are ready if grouping is turned on later. Component code is
                ' allowed only for a numeric start value.
                OptionNameStyleSequential.Checked = True
                chkCompIdenticalGrouping.Checked = False
                chkCompIdenticalGrouping.Enabled = True
                CmbComponentSeparator.Enabled = False
                CmbComponentCount.Enabled = False
                If CommonFunc.oConfig.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                    CmbComponentSeparator.SelectedItem = resManager.GetString("Dash")
                ElseIf CommonFunc.oConfig.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                    CmbComponentSeparator.SelectedItem = resManager.GetString("Dot")
                Else
                    CmbComponentSeparator.SelectedItem = resManager.GetString("None")
                End If

                If CommonFunc.oConfig.ComponentItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                    CmbComponentCount.SelectedItem = resManager.GetString("Alphabetic")
                ElseIf CommonFunc.oConfig.ComponentItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
                    CmbComponentCount.SelectedItem = resManager.GetString("Numeric")
                Else
                    CmbComponentCount.SelectedItem = resManager.GetString("None")
                End If
                If IsNumeric(CommonFunc.oConfig.CompItemIDStartWith) Then
                    ChkComponentCode.Enabled = True
                    ChkComponentCode.Checked = CommonFunc.oConfig.GroupByComponentCode
                Else
                    ChkComponentCode.Enabled = False
                    ChkComponentCode.Checked = False
                End If
            End If
            ' Setting the text raises TxtCompItemID_TextChanged, which may change code and
            ' grouping again and redraws the preview.
            TxtCompItemID.Text = CommonFunc.oConfig.CompItemIDStartWith
            ' CompGroupIdenticalItems has the final say over the grouping set by the naming-style
            ' branch.
            If CommonFunc.oConfig.CompGroupIdenticalItems Then
                chkCompIdenticalGrouping.Checked = True
                CmbComponentSeparator.Enabled = True
                CmbComponentCount.Enabled = True
            Else
                chkCompIdenticalGrouping.Checked = False
                CmbComponentSeparator.Enabled = False
                CmbComponentCount.Enabled = False
            End If
            If CommonFunc.oConfig.HoseGroupIdenticalItems Then
                chkHoseIdenticalGrouping.Checked = True
            Else
                chkHoseIdenticalGrouping.Checked = False
            End If

            ' Set after hose grouping. When checked, its handler copies the component grouping
            ' over the value from HoseGroupIdenticalItems.
            If CommonFunc.oConfig.HoseItemIDSameAsComponent Then
                ChkHoseIDSameAsComp.Checked = True
            Else
                ChkHoseIDSameAsComp.Checked = False
            End If
            'Load Hose Tab settings
            TxtHoseID.Text = CommonFunc.oConfig.HoseItemIDStartWith
            If CommonFunc.oConfig.HoseItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                CmbHoseSeparator.SelectedItem = resManager.GetString("Dash")
            ElseIf CommonFunc.oConfig.HoseItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                CmbHoseSeparator.SelectedItem = resManager.GetString("Dot")
            Else
                CmbHoseSeparator.SelectedItem = resManager.GetString("None")
            End If
            If CommonFunc.oConfig.HoseItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                cmbHoseCount.SelectedItem = resManager.GetString("Alphabetic")
            ElseIf CommonFunc.oConfig.HoseItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
                cmbHoseCount.SelectedItem = resManager.GetString("Numeric")
            Else
                cmbHoseCount.SelectedItem = resManager.GetString("None")
            End If
            ' Sets only the tooltip title; the tooltip texts were localized in the constructor.
            ToolTipSettings.ToolTipTitle = resManager.GetString("ComponentGroupTooltip")
            If CommonFunc.oConfig.DisplayAccessoryItemID Then
                chkDiaplyAccryID.Checked = True
            Else
                chkDiaplyAccryID.Checked = False
            End If
            If CommonFunc.oConfig.DisplayAssemblyID Then
                ChkDispAssemblyID.Checked = True
            Else
                ChkDispAssemblyID.Checked = False
            End If
            If CommonFunc.oConfig.DisplayAccessoryItemIDAsPerComponent Then
                ChkAccessoryIdAsComp.Checked = True
            Else
                ChkAccessoryIdAsComp.Checked = False
            End If
            ' "No. 1" is restored only together with accessory-as-component, matching the rule in
            ' ChkAccessoryIdAsComp_CheckedChanged.
            If CommonFunc.oConfig.DisplayItemIDAsNo1 And CommonFunc.oConfig.DisplayAccessoryItemIDAsPerComponent Then
                ChkCompItemNo1.Checked = True

            Else
                ChkCompItemNo1.Checked = False
            End If
            ' Applied after the cascade has narrowed the list. An entry that is not in the list
            ' leaves the earlier selection unchanged.
            If CommonFunc.oConfig.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                CmbItemIDSeparator.SelectedItem = resManager.GetString("Dash")
            ElseIf CommonFunc.oConfig.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                CmbItemIDSeparator.SelectedItem = resManager.GetString("Dot")
            Else
                CmbItemIDSeparator.SelectedItem = resManager.GetString("None")
            End If
            If CommonFunc.oConfig.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                cmbAccessoryID.SelectedItem = resManager.GetString("Alphabetic")
            ElseIf CommonFunc.oConfig.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
                cmbAccessoryID.SelectedItem = resManager.GetString("Numeric")
            Else
                cmbAccessoryID.SelectedItem = resManager.GetString("None")
            End If
            ' Any value other than horizontal selects the vertical option.
            If CommonFunc.oConfig.AutoStackAccID = HyDrawCAD2021_Utility.Settings.EnumAutoStackAccessoryID.kHorizontal Then
                RadAccIDH.Checked = True
            Else
                RadAccIDV.Checked = True
            End If
            If CommonFunc.oConfig.AutomaticNumbering Then
                ChkAutoNumbering.Checked = True
            Else
                ChkAutoNumbering.Checked = False
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
