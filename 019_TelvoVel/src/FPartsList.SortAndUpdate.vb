' This partial form sorts the parts-list grid by item ID, checks cell edits and writes edited
' values back to drawing entities. Editing runs in three steps. CellBeginEdit sets a Tag of 1 on
' the row and the cell. CellEndEdit checks the value and adds the unit back. UpdateDrawing, run
' after the user confirms through BtnUpdate, reads only the tagged rows and cells and pushes them
' through oSymbolProperty. Sorting swaps cell values pairwise, using the item-ID comparer. The
' checkbox, radio and combo handlers enable controls and pick the column set held in the shared
' field selectedColumns.
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_ObjectsManager.HyDrawObjectsManager
Imports HyDrawSystem
Imports HyDrawCAD_InsertSymbol.SymbolProperty

Partial Public Class FPartsList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Splits each ID into a leading and a trailing part and compares the leading parts first.
    ''' Example: "12A" against "10B" gives "12" against "10", so the result is True. "A5" against
    ''' "A12" has equal text parts, so the trailing 5 and 12 are compared as numbers and the result
    ''' is False. A string comparison would have ranked "5" above "12".
    ''' </summary>
    Private Function IsGreaterInPositionBackup(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim Num1Part1 As String = String.Empty
        Dim Num1Part2 As String = String.Empty
        Dim Num2Part1 As String = String.Empty
        Dim Num2Part2 As String = String.Empty
        SplitToTextAndNumberPart(StringToComapre, Num1Part1, Num1Part2)
        SplitToTextAndNumberPart(StringComapreWith, Num2Part1, Num2Part2)

        ' This branch runs only when both leading parts parse as Double; a tie on them falls
        ' through to the trailing parts.
        If IsNumeric(Num1Part1) And IsNumeric(Num2Part1) Then     'Both are numeric
            If CDbl(Num1Part1) > CDbl(Num2Part1) Then 'number like 12>10
                Return True
            ElseIf CDbl(Num1Part1) < CDbl(Num2Part1) Then '10<12
                Return False
            ElseIf CDbl(Num1Part1) = CDbl(Num2Part1) Then
                If IsNumeric(Num1Part2) And IsNumeric(Num2Part2) Then
                    ' Math.Abs is used because a trailing part can keep a sign. For "12-3" against
                    ' "12-10" the trailing parts are "-3" and "-10", which compare as 3 against 10
                    ' and give False.
                    Return Math.Abs(CDbl(Num1Part2)) > Math.Abs(CDbl(Num2Part2))
                ElseIf UCase(Num1Part2) > UCase(Num2Part2) Then
                    Return True
                Else
                    Return False
                End If
            End If

        ElseIf Not IsNumeric(Num1Part1) And Not IsNumeric(Num2Part1) Then 'Both Text and Number
            If UCase(Num1Part1) > UCase(Num2Part1) Then
                Return True
            ElseIf UCase(Num1Part1) < UCase(Num2Part1) Then
                Return False
            ElseIf UCase(Num1Part1) = UCase(Num2Part1) Then
                If IsNumeric(Num1Part2) And IsNumeric(Num2Part2) Then
                    If Math.Abs(CDbl(Num1Part2)) > Math.Abs(CDbl(Num2Part2)) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    If UCase(Num1Part2) > UCase(Num2Part2) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Else ' Strin with Only letters without numbers
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Splits a trimmed ID into FirstPart and SecondPart in one of four ways. A fully numeric ID
    ''' goes entirely into FirstPart. "12AB" becomes "12" and "AB". "AB12" becomes "AB" and "12".
    ''' Any other text keeps only its first two characters, so "ABC" becomes "A" and "B". An empty
    ''' input leaves both parts empty.
    ''' </summary>
    Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        FirstPart = ""
        SecondPart = ""
        ' Trimming comes before Len, Left and Right, so edge spaces do not shift the character
        ' positions used for splitting.
        TextToSplit = Trim(TextToSplit)
        Dim pos, SectionLen As Integer
        SectionLen = Len(TextToSplit)
        If IsNumeric(TextToSplit) Then
            FirstPart = TextToSplit
        ElseIf IsNumeric(Strings.Left(TextToSplit, 1)) Then
            ' The loop does not stop at the first non-numeric prefix. It keeps the last prefix
            ' length that still parses, so that length wins.
            For pos = 1 To SectionLen
                If IsNumeric(Strings.Left(TextToSplit, pos)) Then
                    FirstPart = Strings.Left(TextToSplit, pos)
                    SecondPart = Strings.Right(TextToSplit, SectionLen - pos)
                End If
            Next
        ElseIf IsNumeric(Strings.Right(TextToSplit, 1)) Then
            ' Does the same as the prefix loop but grows from the right, keeping the last suffix
            ' that parses as the number part.
            For pos = 1 To SectionLen

                If IsNumeric(Strings.Right(TextToSplit, pos)) Then
                    SecondPart = Strings.Right(TextToSplit, pos)
                    FirstPart = Strings.Left(TextToSplit, SectionLen - pos)
                End If
            Next
        Else
            Dim chars() As Char = TextToSplit.ToCharArray()
            FirstPart = Strings.Left(TextToSplit, 1)
            ' Only the second character is kept; any characters after it take no part in the
            ' comparison.
            If SectionLen > 1 Then SecondPart = chars(1)
        End If

    End Sub
    ''' <summary>
    ''' Because this method is declared in the class, unqualified IsNumeric calls in this form
    ''' resolve to it. It uses Double.TryParse with the current culture and returns the parsed
    ''' number through rslt. CellEndEdit relies on that to check that the value is positive.
    ''' </summary>
    Private Function IsNumeric(ByVal Val As String, Optional ByRef rslt As Double = 0) As Boolean
        Try
            If Double.TryParse(Val, rslt) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function
    ''' <summary>
    ''' Orders rows as a selection-style exchange sort. Each row is compared with every later row,
    ''' and all cell values are swapped when Row1's ID is greater, so Row1 ends up holding the
    ''' smallest remaining ID. Only Value moves; row and cell Tags and styles stay at their row
    ''' index.
    ''' </summary>
    Sub SortRowsItemIDAscending()
        Dim RowCount As Integer = DataGridPartsList.RowCount
        Dim ItemID1, ItemID2 As String
        ' Both IDs are re-read on every inner pass because an earlier swap may already have
        ' changed Row1's contents.
        For Row1 As Integer = 0 To RowCount - 1
            For Row2 As Integer = Row1 + 1 To RowCount - 1
                Try
                    ' Column 0 holds the item ID; a Nothing value throws here and is treated as an
                    ' empty ID.
                    ItemID1 = DataGridPartsList.Rows(Row1).Cells(0).Value.ToString()
                Catch
                    ItemID1 = String.Empty
                End Try
                Try
                    ItemID2 = DataGridPartsList.Rows(Row2).Cells(0).Value.ToString()

                Catch
                    ItemID2 = String.Empty
                End Try
                If IsItemIDGreaterInPosition(ItemID1, ItemID2) Then
                    Dim sValueHolder As String = String.Empty
                    Dim ReadOnlyHolder As Boolean = False
                    Dim cellIndex As Integer

                    For cellIndex = 0 To DataGridPartsList.Columns.Count - 1
                        ' A Nothing value is stored as an empty string, so after a swap the other
                        ' row gets "" instead of Nothing.
                        If Not DataGridPartsList.Rows(Row1).Cells(cellIndex).Value Is Nothing Then
                            sValueHolder = DataGridPartsList.Rows(Row1).Cells(cellIndex).Value.ToString()
                            ReadOnlyHolder = DataGridPartsList.Rows(Row1).Cells(cellIndex).ReadOnly
                        Else
                            sValueHolder = String.Empty
                            ReadOnlyHolder = True
                        End If
                        DataGridPartsList.Rows(Row1).Cells(cellIndex).Value = DataGridPartsList.Rows(Row2).Cells(cellIndex).Value
                        DataGridPartsList.Rows(Row2).Cells(cellIndex).Value = sValueHolder
                    Next
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' When assembly IDs are displayed and one is given, the assembly ID is removed from both
    ''' strings before they are compared. Replace removes every occurrence, not just the prefix. For
    ''' example, with AssemblyID "A1", "A1.5" becomes ".5".
    ''' </summary>
    Private Sub IsAssemblyIDUsed(ByVal AssemblyID As String, ByRef StringToComapre As String, ByRef StringComapreWith As String)
        If oSettings.DisplayAssemblyID And Not AssemblyID = String.Empty Then
            Dim sSeperator As String = "."
            If oSettings.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                sSeperator = "-"
            End If
            If StringToComapre.StartsWith(AssemblyID) Then
                StringToComapre = StringToComapre.Replace(AssemblyID, "")
            End If
            If StringComapreWith.StartsWith(AssemblyID) Then
                StringComapreWith = StringComapreWith.Replace(AssemblyID, "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the ascending sort with the test reversed. The swap happens whenever Row1 is not
    ''' greater, and that includes equal IDs.
    ''' </summary>
    Sub SortRowsItemIDDescending()
        Dim RowCount As Integer = DataGridPartsList.RowCount
        Dim ItemID1, ItemID2 As String
        Dim sValueHolder As String
        For Row1 As Integer = 0 To RowCount - 1
            For Row2 As Integer = Row1 + 1 To RowCount - 1
                Try
                    ItemID1 = DataGridPartsList.Rows(Row1).Cells(0).Value.ToString()
                Catch
                    ItemID1 = String.Empty
                End Try
                Try
                    ItemID2 = DataGridPartsList.Rows(Row2).Cells(0).Value.ToString()
                Catch
                    ItemID2 = String.Empty
                End Try

                If Not IsItemIDGreaterInPosition(ItemID1, ItemID2) Then
                    sValueHolder = String.Empty
                    For cellIndex As Integer = 0 To DataGridPartsList.Columns.Count - 1
                        If Not DataGridPartsList.Rows(Row1).Cells(cellIndex).Value Is Nothing Then
                            sValueHolder = DataGridPartsList.Rows(Row1).Cells(cellIndex).Value.ToString()
                        Else
                            sValueHolder = String.Empty
                        End If
                        DataGridPartsList.Rows(Row1).Cells(cellIndex).Value = DataGridPartsList.Rows(Row2).Cells(cellIndex).Value
                        DataGridPartsList.Rows(Row2).Cells(cellIndex).Value = sValueHolder
                    Next
                End If
            Next
        Next
    End Sub
    Private Sub DataGridPartsList_Sorted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridPartsList.Sorted

    End Sub
    ''' <summary>
    ''' Disposing closes the form at once and drops any unsaved grid edits without asking.
    ''' </summary>
    Private Sub buttCancelCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttCancelCreate.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' One handler serves all four checkboxes. Next is enabled when Components, component
    ''' accessories or system accessories is checked. Hoses is available only together with
    ''' Components.
    ''' </summary>
    Private Sub chkCompAccessories_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSystemAccessories.CheckedChanged, chkComponents.CheckedChanged, chkCompAccessories.CheckedChanged, ChkHoses.CheckedChanged
        ' Next starts disabled and each checked box can turn it back on, so clearing all three
        ' leaves it off.
        ButtNext.Enabled = False
        If chkCompAccessories.Checked = True Then ButtNext.Enabled = True
        If chkComponents.Checked = True Then
            ButtNext.Enabled = True
            ChkHoses.Enabled = True
        Else
            ' Unchecking Hoses raises this handler again, which works out the same state.
            ChkHoses.Checked = False
            ChkHoses.Enabled = False
        End If
        If chkSystemAccessories.Checked = True Then ButtNext.Enabled = True
    End Sub

    Private Sub RadSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadSelect.CheckedChanged
        If RadSelect.Checked = True Then
            ' The checked radio button gets a fixed highlight colour; unchecking it restores the
            ' default system appearance.
            RadSelect.BackColor = System.Drawing.ColorTranslator.FromOle(6936057)
        Else
            RadSelect.BackColor = System.Drawing.SystemColors.Control
            RadSelect.UseVisualStyleBackColor = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same highlight and restore logic as RadSelect, applied to the active-page option.
    ''' </summary>
    Private Sub RadActivePage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadActivePage.CheckedChanged
        If RadActivePage.Checked = True Then
            RadActivePage.BackColor = System.Drawing.ColorTranslator.FromOle(6936057)
        Else
            RadActivePage.BackColor = System.Drawing.SystemColors.Control
            RadActivePage.UseVisualStyleBackColor = True
        End If
    End Sub
    Private Sub FPartsList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
    ''' <summary>
    ''' Finds the format whose trimmed name matches the combo text and stores its columns in
    ''' selectedColumns. Because the field is not cleared first, an unmatched name keeps the
    ''' previous columns. The first format is used only when no columns have been set yet.
    ''' </summary>
    Private Sub cmbFormats_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFormats.SelectedIndexChanged
        Dim selectedFormat As String = cmbFormats.Text
        Dim oFormats() As Formats = oPartsList.Lists("PartsList").Format

        For i As Integer = 0 To oFormats.Length - 1
            If oFormats(i).Name.Trim = selectedFormat.Trim Then
                selectedColumns = oFormats(i).Columns
                Exit For
            End If
        Next
        If selectedColumns Is Nothing Then selectedColumns = oFormats(0).Columns
        Dim IsQuantityPropExists As Boolean = False
        For i As Integer = 0 To selectedColumns.Length - 1
            ' VB string equality treats Nothing as equal to String.Empty, so a missing
            ' InternalName is skipped too.
            If Not selectedColumns(i).InternalName = String.Empty Then
                If selectedColumns(i).InternalName.ToUpperInvariant = "QUANTITY" Then
                    IsQuantityPropExists = True
                End If
            End If
        Next
        ' Grouping identical parts is offered, and turned on, only when the format has a QUANTITY
        ' column; otherwise it is forced off.
        If IsQuantityPropExists Then
            ChkGroupIdentical.Checked = True
            ChkGroupIdentical.Enabled = True
        Else
            ChkGroupIdentical.Checked = False
            ChkGroupIdentical.Enabled = False
        End If
    End Sub

    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click
        ' UpdateDrawing runs only when the user answers Yes; No leaves the tagged edits pending.
        If MsgBox(resManager.GetString("AreYouSureYouWantToUpdateTheChangesInTheDrawing"), vbYesNo + MsgBoxStyle.Question, Text) = MsgBoxResult.Yes Then UpdateDrawing()
    End Sub
    ''' <summary>
    ''' Marks the row and cell with Tag 1 so UpdateDrawing picks them up, and colours the cell to
    ''' show it was edited.
    ''' </summary>
    Private Sub DataGridPartsList_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridPartsList.CellBeginEdit
        BtnUpdate.Enabled = True
        DataGridPartsList.Rows(e.RowIndex).Tag = 1
        DataGridPartsList.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag = 1
        DataGridPartsList.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = System.Drawing.Color.BlueViolet
        If DataGridPartsList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value <> Nothing Then
            ' For numeric properties (type 2) without header units, the " (unit)" suffix that
            ' AppendUnit added is stripped so that only the number is edited. For example, "25
            ' (in)" becomes "25".
            If PropDataType(DataGridPartsList.Columns(e.ColumnIndex).Name) = 2 Then
                If CurrentFormat.HeaderUnit = False Then
                    Dim cellvals() As String = DataGridPartsList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString().Split(" ")
                    DataGridPartsList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = cellvals(0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs under a document lock and a single transaction. Each row with Tag 1 has a Name cell
    ''' holding ";"-separated keys. After upper-casing and removing "KEY", a key such as "2A5_COMP"
    ''' gives a handle and a component type. Each tagged cell is then written to that entity, to an
    ''' accessory or to a system accessory. The system and parts table are refreshed for the
    ''' affected entities before the commit.
    ''' </summary>
    Private Sub UpdateDrawing()
        Dim IndexOfEditedColumn As Integer
        Dim oDocument As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using docLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using tr As Transaction = oDocument.Database.TransactionManager.StartTransaction()

                Try
                    Dim ObjIDList As New ObjectIdCollection()
                    Dim UpdatedRows As New System.Collections.Generic.List(Of Integer)

                    For r As Integer = 0 To DataGridPartsList.Rows.Count - 1
                        If DataGridPartsList.Rows(r).Tag = 1 Then
                            ' Upper-casing comes before the "KEY" removal, so keys in any letter
                            ' case are matched.
                            Dim sAllComponenet As String() = DataGridPartsList.Rows(r).Cells("Name").Value.ToString.ToUpperInvariant.Split(";")
                            Dim sComponenet As String
                            Dim sHandle As String
                            Dim sParts() As String
                            Dim sComponentType As String
                            For i As Integer = 0 To sAllComponenet.Length - 1
                                sComponenet = sAllComponenet(i).Replace("KEY", "")
                                sParts = sComponenet.Split("_")
                                sHandle = sParts(0)
                                sComponentType = sParts(1)
                                Dim oEntID As ObjectId = ObjectId.Null
                                Dim ent3d As Entity = Nothing
                                If Not sHandle.Trim = "" Then
                                    ' Turns the handle text into an ObjectId without creating a
                                    ' new one; the entity is opened only when the id is not null.
                                    oEntID = oDocument.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(sHandle), 0)

                                    If Not oEntID.IsNull Then
                                        ent3d = tr.GetObject(oEntID, OpenMode.ForRead)
                                    End If
                                End If
                                ' The last two grid columns are never written back to the drawing.
                                For j As Integer = 0 To DataGridPartsList.Columns.Count - 3
                                    ' ITEMID and QUANTITY are grid-derived columns and are never
                                    ' written as properties.
                                    If Not DataGridPartsList.Columns(j).Name.ToUpperInvariant = "ITEMID" And Not DataGridPartsList.Columns(j).Name.ToUpperInvariant = "QUANTITY" Then
                                        ' Only cells tagged by CellBeginEdit are written;
                                        ' untouched cells in the same row are left alone.
                                        If DataGridPartsList.Rows(r).Cells(j).Tag = 1 Then
                                            IndexOfEditedColumn = j
                                            If Not DataGridPartsList.Rows(r).Cells(j).Value Is Nothing Then
                                                Dim sValuewithUnit As String
                                                ' Without header units a numeric cell reads like "25
                                                ' (in)", so only the text before the first space is
                                                ' sent.
                                                If CurrentFormat.HeaderUnit = False Then
                                                    If PropDataType(DataGridPartsList.Columns(j).Name) = 2 Then
                                                        sValuewithUnit = DataGridPartsList.Rows(r).Cells(j).Value.ToString().Split(" ")(0)
                                                    Else
                                                        sValuewithUnit = DataGridPartsList.Rows(r).Cells(j).Value
                                                    End If
                                                Else
                                                    sValuewithUnit = DataGridPartsList.Rows(r).Cells(j).Value
                                                End If
                                                ' Blank values are skipped, so clearing a cell in
                                                ' the grid never clears the drawing property.
                                                If Not sValuewithUnit.Trim = "" Then
                                                    Dim oPropertySpec As New PropertySpec()
                                                    oPropertySpec.InternalName = DataGridPartsList.Columns(j).Name
                                                    oPropertySpec.Name = DataGridPartsList.Columns(j).HeaderText.ToString
                                                    oPropertySpec.Value = sValuewithUnit
                                                    ' Chooses the update by component type.
                                                    ' SYSACCESSORYID must be tested before ACCESSORYID
                                                    ' because the second is a substring of the first.
                                                    If sComponentType.ToUpperInvariant.Contains("COMP") Then
                                                        If Not ent3d Is Nothing Then
                                                            If oSymbolProperty.IsEnvelope(ent3d) Then
                                                                If oPropertySpec.DesignProperty Then
                                                                    oSymbolProperty.UpadateDesignPropertyValue(ent3d, oPropertySpec)
                                                                Else
                                                                    oSymbolProperty.UpadateModelPropertyValue(ent3d, oPropertySpec)
                                                                End If
                                                            Else
                                                                If oPropertySpec.DesignProperty Then
                                                                    oSymbolProperty.UpadatePropertyValueByInternalName(ent3d, oPropertySpec, "DesignData")
                                                                Else
                                                                    oSymbolProperty.UpadatePropertyValueByInternalName(ent3d, oPropertySpec, "ModelData")
                                                                End If
                                                            End If
                                                        End If
                                                    ElseIf sComponentType.ToUpperInvariant.Contains("SYSACCESSORYID") Then
                                                        ' For example, "SYSACCESSORYID" becomes
                                                        ' "ACCESSORYID"; system accessories are saved
                                                        ' without an entity.
                                                        sComponentType = sComponentType.Replace("SYS", "")
                                                        oSymbolProperty.SaveSystemAccessory(sComponentType, oPropertySpec)

                                                    ElseIf sComponentType.ToUpperInvariant.Contains("ACCESSORYID") Then
                                                        If Not ent3d Is Nothing Then
                                                            oSymbolProperty.SaveAccessoryProperty(ent3d, sComponentType, oPropertySpec)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                ' Each entity id is collected once so the refresh calls below
                                ' handle each entity a single time.
                                If Not oEntID.IsNull Then
                                    If Not ObjIDList.Contains(oEntID) Then
                                        ObjIDList.Add(oEntID)
                                    End If
                                End If
                            Next
                            UpdatedRows.Add(r)
                        End If
                    Next
                    ' Both refreshes run inside the same transaction, so they commit or abort
                    ' together with the property writes.
                    UpdateActiveHyDrawSystem(ObjIDList, True)
                    UpdatePartListTableforActiveSystem(ObjIDList, True)
                    tr.Commit()
                    ' Tags are cleared only after a successful commit, so on failure the rows stay
                    ' marked for another try. The edit colour is not reset.
                    For Each ur As Integer In UpdatedRows
                        For c As Integer = 0 To DataGridPartsList.Columns.Count - 1
                            DataGridPartsList.Rows(ur).Cells(c).Tag = 0
                        Next
                        DataGridPartsList.Rows(ur).Tag = 0
                    Next
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    tr.Abort()
                    MsgBox(ex.Message, vbOKOnly, Text)
                End Try
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Returns the data-type code for a property, using the design-property lookup when the name is
    ''' a design property. In this form 2 means numeric and 4 means yes/no. A new ComponentData is
    ''' created and disposed on every call.
    ''' </summary>
    Private Function PropDataType(ByVal oHeaderText As String) As Integer
        Dim oCompData As New HyDrawCAD_DataInterface.ComponentData()
        Dim DataType As Integer = 0
        If oCompData.IsDesignProperty(oHeaderText) = False Then
            DataType = oCompData.GetPropertyDataTypeID(oHeaderText)
        Else
            DataType = oCompData.GetDesignPropertyDataTypeID(oHeaderText)
        End If
        oCompData.Dispose()
        oCompData = Nothing
        Return DataType
    End Function
    ''' <summary>
    ''' Explicit values 1 to 3 give each selection scope a fixed integer code.
    ''' </summary>
    Enum SelectionType
        AllPages = 1
        ActivePage = 2
        ActiveSelection = 3
    End Enum
    ''' <summary>
    ''' Adds the column's unit, stored in the column Tag, in parentheses when header units are off.
    ''' It is upper-cased when the format asks for it. For example, " 25 " with Tag "in" becomes "25
    ''' (in)" or "25 (IN)". Otherwise the value is only trimmed.
    ''' </summary>
    Public Sub AppendUnit(ByVal columnIndex As Integer, ByVal rowIndex As Integer)
        If (CurrentFormat.HeaderUnit = False) And (DataGridPartsList.Columns(columnIndex).Tag <> Nothing Or DataGridPartsList.Columns(columnIndex).Tag <> String.Empty) Then
            If CurrentFormat.UpperCase = True Then
                DataGridPartsList.Rows(rowIndex).Cells(columnIndex).Value = DataGridPartsList.Rows(rowIndex).Cells(columnIndex).Value.ToString.Trim & " (" & DataGridPartsList.Columns(columnIndex).Tag.ToString.ToUpperInvariant & ")"
            Else
                DataGridPartsList.Rows(rowIndex).Cells(columnIndex).Value = DataGridPartsList.Rows(rowIndex).Cells(columnIndex).Value.ToString.Trim & " (" & DataGridPartsList.Columns(columnIndex).Tag & ")"
            End If

        Else
            DataGridPartsList.Rows(rowIndex).Cells(columnIndex).Value = DataGridPartsList.Rows(rowIndex).Cells(columnIndex).Value.ToString.Trim
        End If
    End Sub
    ''' <summary>
    ''' Checks the value after editing. A numeric (type 2) value must parse and be greater than zero
    ''' before its unit is added back. A yes/no (type 4) value must be YES or NO. Any other type is
    ''' accepted as typed.
    ''' </summary>
    Private Sub DataGridPartsList_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridPartsList.CellEndEdit
        Dim PropertyName As String = DataGridPartsList.Columns(e.ColumnIndex).Name
        Dim value As Double
        If PropDataType(PropertyName) = 2 Then
            If Not IsNumeric(DataGridPartsList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, value) Then
                MsgBox(resManager.GetString("EnterNumericValue"), vbOKOnly, Text)
                ' A rejected value is set to an empty string. The cell stays tagged, but
                ' UpdateDrawing skips it because it is blank.
                DataGridPartsList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
            Else
                If value > 0 Then
                    AppendUnit(e.ColumnIndex, e.RowIndex)
                Else
                    MsgBox(resManager.GetString("ValueShouldBeGreaterThanZero"))
                    DataGridPartsList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
                End If
            End If
        ElseIf PropDataType(PropertyName) = 4 Then
            If Not IsBoolean(DataGridPartsList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
                MsgBox(resManager.GetString("EnterBooleanValue"), vbOKOnly, Text)
                DataGridPartsList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Accepts only YES or NO, trimmed and in any case. "true" and "1" are rejected. Nothing, which
    ''' VB also treats as equal to an empty string, returns False.
    ''' </summary>
    Private Function IsBoolean(ByVal value As String) As Boolean
        If value = Nothing Then
            Return False
        ElseIf value.Trim.ToUpperInvariant = "YES" Or value.Trim.ToUpperInvariant = "NO" Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
