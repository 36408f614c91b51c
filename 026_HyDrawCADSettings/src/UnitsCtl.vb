' Drives a units settings page: a grid with one row per unit category, where the second column
' picks the primary unit and the third an optional alternate unit. Checking the advanced-units box
' first checks that the database has been migrated, then shows the panel and fills the grid from
' the active drawing's HyDrawUnits categories, using imperial or metric defaults according to the
' radio buttons. The reset button rebuilds the same grid from the general data tables instead.
' Each row's third cell keeps the current primary unit in its Tag, so that unit is left out of the
' alternate list. The value-changed handler swaps it back in when the primary changes, but only
' once IsCompledLoaded is True.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Imports HyDrawSystem.Utilities
Imports System.Data
Imports HyDrawCAD2021_Utility
Imports System.Text

Public Class UnitsCtl
    ''' <summary>
    ''' While False, the cell-value-changed handler does nothing, so values written while the grid
    ''' is being filled do not reshuffle the alternate lists.
    ''' </summary>
    Public IsCompledLoaded As Boolean = False
    ''' <summary>
    ''' Set True only after the reset button has fully rebuilt the grid without an exception.
    ''' </summary>
    Public oReset As Boolean = False
    '------[Unit Changed Event]------
    Public Shared Event UnitImperialChanged()
    Public Shared Event UnitMetricChanged()

    Public Sub ChkAdvancedUnit_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkAdvancedUnit.CheckedChanged

        If ChkAdvancedUnit.Checked = True Then
            ' If the database is not migrated, unchecking the box here re-enters this handler with
            ' Checked False, which hides the panel.
            If GetComponentDataObject().isDataAlreadyMigratedFor700() = False Then
                MsgBox(resManager.GetString("DataBaseIsNotMigratedMigrateYourDataBaseFromHydrawLibraryManager"), MsgBoxStyle.Critical, Me.Text)
                ChkAdvancedUnit.Checked = False
                Return
            End If
            PanelUnit.Visible = True
            DisplayUnits()
        Else
            PanelUnit.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fills the grid for the active drawing. Any exception ends the fill with no message and
    ''' leaves whatever rows were already added.
    ''' </summary>
    Public Sub DisplayUnits()
        Dim oRow As Integer
        Try
            DataGridViewUnit.Rows.Clear()
            acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

            Dim oComboBoxCell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell

            Dim oComboBoxUnits As DataGridViewComboBoxCell = New DataGridViewComboBoxCell
            Dim oHyDrawUnits As New HyDrawUnits(acDoc)
            Dim oLngUnits As HyDrawUnits.Units

            Dim oUnitCatID As String
            Dim oPrimaryUnit As String
            Dim oAlternateUnit As String
            oLngUnits = oHyDrawUnits.Categories
            If Not oLngUnits Is Nothing Then
                For i As Integer = 0 To oLngUnits.UnitCategories.Length - 1
                    oRow = DataGridViewUnit.Rows.Add
                    ' The row Tag holds the category's internal name, and cell 0 holds its display
                    ' name.
                    DataGridViewUnit.Rows(oRow).Tag = oLngUnits.UnitCategories(i).InternalName.Trim
                    DataGridViewUnit.Rows(oRow).Cells(0).Value = oLngUnits.UnitCategories(i).Name.Trim
                    oUnitCatID = CStr(oLngUnits.UnitCategories(i).ID)
                    oComboBoxCell = DataGridViewUnit.Rows(oRow).Cells(1)
                    oComboBoxCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    For j As Integer = 0 To oLngUnits.UnitCategories(i).Units.Length - 1
                        ' Display names are decoded from XML entities before being added, so later
                        ' Contains and equality tests must compare decoded text.
                        oComboBoxCell.Items.Add(ReplaceCharatersFromXmlString(oLngUnits.UnitCategories(i).Units(j).DisplayName.Trim))
                    Next

                    ' Sorting happens before any Items(0) fallback, so the fallback is the
                    ' alphabetically first unit rather than the first in the category.
                    oComboBoxCell.Sorted = True
                    If RadImperial.Checked = True Then
                        oPrimaryUnit = oLngUnits.UnitCategories(i).PrimaryUnitImperial
                        oAlternateUnit = oLngUnits.UnitCategories(i).AlternateUnitImperial
                    Else
                        oPrimaryUnit = oLngUnits.UnitCategories(i).PrimaryUnitMetric
                        oAlternateUnit = oLngUnits.UnitCategories(i).AlternateUnitMetric
                    End If

                    ' The stored primary is an internal name. It is turned into a display name
                    ' with UnitByInternalName. If it is empty, missing from the list, or the
                    ' lookup throws, the first sorted item is used.
                    If oPrimaryUnit = String.Empty Then
                        If oComboBoxCell.Items.Count > 0 Then DataGridViewUnit.Rows(oRow).Cells(1).Value = oComboBoxCell.Items(0)
                    Else
                        Try
                            If (oComboBoxCell.Items.Count > 0) And (oComboBoxCell.Items.Contains(ReplaceCharatersFromXmlString(oLngUnits.UnitCategories(i).UnitByInternalName(oPrimaryUnit).DisplayName.Trim))) Then
                                DataGridViewUnit.Rows(oRow).Cells(1).Value = ReplaceCharatersFromXmlString(oLngUnits.UnitCategories(i).UnitByInternalName(oPrimaryUnit).DisplayName.Trim)
                            Else
                                If oComboBoxCell.Items.Count > 0 Then DataGridViewUnit.Rows(oRow).Cells(1).Value = oComboBoxCell.Items(0)
                            End If
                        Catch
                            If oComboBoxCell.Items.Count > 0 Then DataGridViewUnit.Rows(oRow).Cells(1).Value = oComboBoxCell.Items(0)
                        End Try
                    End If

                    oComboBoxUnits = DataGridViewUnit.Rows(oRow).Cells(2)
                    oComboBoxUnits.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    ' The blank entry lets the user choose no alternate unit. Being empty, it
                    ' sorts first, so Items(0) of this cell is the blank.
                    oComboBoxUnits.Items.Add("")
                    For j As Integer = 0 To oLngUnits.UnitCategories(i).Units.Length - 1
                        ' The current primary unit is kept out of the alternate list and
                        ' remembered in the cell's Tag. For example, if the primary is mm, the
                        ' alternates are blank plus every other unit, and the Tag is mm.
                        If ReplaceCharatersFromXmlString(oLngUnits.UnitCategories(i).Units(j).DisplayName.Trim) <> DataGridViewUnit.Rows(oRow).Cells(1).Value Then
                            oComboBoxUnits.Items.Add(ReplaceCharatersFromXmlString(oLngUnits.UnitCategories(i).Units(j).DisplayName.Trim))
                        Else
                            DataGridViewUnit.Rows(oRow).Cells(2).Tag = ReplaceCharatersFromXmlString(oLngUnits.UnitCategories(i).Units(j).DisplayName.Trim)
                        End If
                    Next
                    oComboBoxUnits.Sorted = True
                    ' The alternate falls back to blank, not to the first unit, when it is unset,
                    ' unknown, or its lookup throws.
                    If oAlternateUnit = String.Empty Then
                        DataGridViewUnit.Rows(oRow).Cells(2).Value = ""
                    Else
                        Try
                            If (oComboBoxUnits.Items.Count > 0) And (oComboBoxUnits.Items.Contains(ReplaceCharatersFromXmlString(oLngUnits.UnitCategories(i).UnitByInternalName(oAlternateUnit).DisplayName.Trim))) Then
                                DataGridViewUnit.Rows(oRow).Cells(2).Value = ReplaceCharatersFromXmlString(oLngUnits.UnitCategories(i).UnitByInternalName(oAlternateUnit).DisplayName.Trim)
                            Else
                                DataGridViewUnit.Rows(oRow).Cells(2).Value = ""
                            End If
                        Catch
                            DataGridViewUnit.Rows(oRow).Cells(2).Value = ""
                        End Try
                    End If
                Next
            End If
            oHyDrawUnits = Nothing
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' &amp;amp; is decoded last, so a doubly encoded text is decoded once. For example,
    ''' "&amp;amp;lt;" becomes "&amp;lt;".
    ''' </summary>
    Private Function ReplaceCharatersFromXmlString(ByVal s As String) As String
        s = s.Replace("&lt;", "<")
        s = s.Replace("&gt;", ">")
        s = s.Replace("&quot;", """")
        s = s.Replace("&apos;", "'")
        s = s.Replace("&deg;", "°")
        s = s.Replace("??", "°")
        s = s.Replace("&mu;", "μ")
        s = s.Replace("&amp;", "&")
        Return s
    End Function
    ''' <summary>
    ''' After confirmation, rebuilds every row from the data tables with default units. Unlike
    ''' DisplayUnits, this sets no alternate values and does not decode display names.
    ''' </summary>
    Private Sub ButtonResetUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonResetUnit.Click
        If MsgBox(resManager.GetString("ThisWillRestoreAllTheDefaultUnits"), MsgBoxStyle.OkCancel, msgCaption) = MsgBoxResult.Ok Then
            Dim oComboBoxCell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell
            Dim oComboBoxUnits As DataGridViewComboBoxCell = New DataGridViewComboBoxCell
            Dim oDataSource As DataTable = Nothing
            Dim oRow As Integer
            Try
                oDataSource = GetHyDrawGenData().GetUnitsCategories
                If Not oDataSource Is Nothing Then
                    DataGridViewUnit.Rows.Clear()
                    For i As Integer = 0 To oDataSource.Rows.Count - 1
                        oRow = DataGridViewUnit.Rows.Add
                        ' Table columns are used by position: 2 is the internal name for the row
                        ' Tag, 1 is the shown name, and 0 is the category ID kept in cell 0's Tag
                        ' for the unit lookup below.
                        DataGridViewUnit.Rows(oRow).Tag = oDataSource.Rows(i).Item(2)
                        DataGridViewUnit.Item(0, oRow).Value = oDataSource.Rows(i).Item(1)
                        DataGridViewUnit.Item(0, oRow).Tag = oDataSource.Rows(i).Item(0)
                    Next
                End If
                Dim odt As DataTable
                For oRow = 0 To DataGridViewUnit.Rows.Count - 1
                    odt = GetHyDrawGenData().GetUnitsByCategoryID(DataGridViewUnit.Item(0, oRow).Tag)

                    oComboBoxCell = DataGridViewUnit.Rows(oRow).Cells(1)
                    oComboBoxCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    For j As Integer = 0 To odt.Rows.Count - 1
                        oComboBoxCell.Items.Add(odt.Rows(j).Item(0).ToString.Trim)
                    Next
                    oComboBoxCell.Sorted = True
                    Dim oPrimaryunit As String
                    Dim oCurrentUnitCat As String
                    If RadImperial.Checked = True Then
                        ' The default unit is looked up by the category's shown name in cell 0 and
                        ' compared directly with the unit names, since no decoding is applied on
                        ' this path.
                        oPrimaryunit = GetHyDrawGenData().GetDefaultUnit(DataGridViewUnit.Rows(oRow).Cells(0).Value, EnumUnitType.Imperial)
                        oCurrentUnitCat = ""
                    Else
                        oPrimaryunit = GetHyDrawGenData().GetDefaultUnit(DataGridViewUnit.Rows(oRow).Cells(0).Value, EnumUnitType.Metric)
                        oCurrentUnitCat = ""
                    End If
                    If oPrimaryunit.Trim = String.Empty Then
                        If oComboBoxCell.Items.Count > 0 Then DataGridViewUnit.Rows(oRow).Cells(1).Value = oComboBoxCell.Items(0)
                    Else
                        Try
                            If (oComboBoxCell.Items.Count > 0) And (oComboBoxCell.Items.Contains(oPrimaryunit.Trim)) Then
                                DataGridViewUnit.Rows(oRow).Cells(1).Value = oPrimaryunit.Trim

                            Else
                                If oComboBoxCell.Items.Count > 0 Then DataGridViewUnit.Rows(oRow).Cells(1).Value = oComboBoxCell.Items(0)
                            End If
                        Catch
                            If oComboBoxCell.Items.Count > 0 Then DataGridViewUnit.Rows(oRow).Cells(1).Value = oComboBoxCell.Items(0)
                        End Try
                    End If

                    oComboBoxUnits = DataGridViewUnit.Rows(oRow).Cells(2)
                    oComboBoxUnits.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    ' The alternate list follows the same rule as in DisplayUnits: a leading
                    ' blank, every unit except the primary, and the primary stored in the Tag.
                    oComboBoxUnits.Items.Add("")
                    For j As Integer = 0 To odt.Rows.Count - 1
                        If odt.Rows(j).Item(0).ToString.Trim <> DataGridViewUnit.Rows(oRow).Cells(1).Value.Trim Then
                            oComboBoxUnits.Items.Add(odt.Rows(j).Item(0).ToString.Trim)
                        Else
                            DataGridViewUnit.Rows(oRow).Cells(2).Tag = odt.Rows(j).Item(0).ToString.Trim
                        End If
                    Next
                    oComboBoxUnits.Sorted = True
                Next
                oReset = True
            Catch ex As Exception
                ' Any failure while rebuilding is shown to the user, and oReset stays unchanged.
                MsgBox(ex.Message, MsgBoxStyle.Critical, msgCaption)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Column 2 holds the alternate units, so unchecking only hides it; its values stay in the
    ''' grid.
    ''' </summary>
    Private Sub ChkDuaUnit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkDualUnit.CheckedChanged
        If ChkDualUnit.Checked = True Then
            DataGridViewUnit.Columns(2).Visible = True
        Else
            DataGridViewUnit.Columns(2).Visible = False
        End If
    End Sub
    Private Sub DataGridViewUnit_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewUnit.CellMouseClick
        If e.RowIndex >= 0 Then

            ' Enters edit mode on the first click of any data row, so a combo cell opens without
            ' the usual extra click.
            DataGridViewUnit.BeginEdit(True)
        End If
    End Sub
    ''' <summary>
    ''' Keeps each row's alternate list free of its primary unit. For example, if the primary
    ''' changes from mm to cm, mm from the Tag is added back, cm is removed, and cm becomes the Tag.
    ''' If cm was also the chosen alternate, it becomes Items(0), which after sorting is the blank
    ''' entry.
    ''' </summary>
    Private Sub DataGridViewUnit_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewUnit.CellValueChanged
        If IsCompledLoaded = True Then
            Dim oself As String
            Dim oComboBoxUnits As DataGridViewComboBoxCell
            oself = DataGridViewUnit.Rows(e.RowIndex).Cells(1).Value
            If e.ColumnIndex = 1 Then
                oComboBoxUnits = DataGridViewUnit.Rows(e.RowIndex).Cells(2)
                ' An empty Tag means no unit was being held back, so nothing is restored.
                If DataGridViewUnit.Rows(e.RowIndex).Cells(2).Tag <> "" Then
                    oComboBoxUnits.Items.Add(DataGridViewUnit.Rows(e.RowIndex).Cells(2).Tag)
                End If
                oComboBoxUnits.Items.Remove(oself)
                DataGridViewUnit.Rows(e.RowIndex).Cells(2).Tag = oself
                oComboBoxUnits.Sorted = True
                If DataGridViewUnit.Rows(e.RowIndex).Cells(2).Value = oself Then
                    DataGridViewUnit.Rows(e.RowIndex).Cells(2).Value = oComboBoxUnits.Items(0)
                End If
                DataGridViewUnit.UpdateCellValue(e.ColumnIndex, e.RowIndex)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps only categories whose internal name is a key in the collection, since
    ''' Collection.Contains tests keys. An empty collection returns an empty Units object without
    ''' looking at the categories.
    ''' </summary>
    Public Function UnusedUnitCategory(ByVal oUnitCategories As HyDrawUnits.Units, ByVal oCurrentUnitCat As Collection) As HyDrawUnits.Units
        Dim oNewUnitCat As New HyDrawUnits.Units

        If oCurrentUnitCat.Count > 0 Then
            For i As Integer = 0 To oUnitCategories.UnitCategories.Count - 1
                If oCurrentUnitCat.Contains(oUnitCategories.UnitCategories(i).InternalName) = False Then
                Else
                    oNewUnitCat.AddCaterory(oUnitCategories.UnitCategories(i))
                End If
            Next
        End If
        Return oNewUnitCat
    End Function
    Private Sub RadImperial_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadImperial.CheckedChanged
        ' CheckedChanged fires when the button is unchecked as well as when it is checked, so this
        ' event is raised on both changes.
        RaiseEvent UnitImperialChanged()
    End Sub
    Private Sub RadMetric_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadMetric.CheckedChanged
        RaiseEvent UnitMetricChanged()
    End Sub
End Class
