' Runs a modal Windows Forms dialog that searches a component database by component type,
' manufacturer, model code and up to three property conditions, and builds a list of chosen parts
' with quantities. A search flows from ButtSearch_Click through SerachResult, which has
' ValidateSearchParameters fill a fifteen-slot criteria array, converts numeric values with
' GetConvertedValue, queries either accessories or components, and hands the table to
' PopulateCompList for the LVComp results list. ButAdd and ButRemove move rows into LVSelComp,
' where sub-item 3 carries the quantity. When drawingCalled is True, SelectComponent opens a fresh
' dialog and ButSave turns the selection into an Accessories collection that the caller appends.
' Otherwise a nonzero IDmodelCode loads the model's existing links, and closing raises
' SelectedAccessory. The shared resource manager must be set through SetResourceManager before any
' instance is constructed, because the constructor and most handlers read it.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Object
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Resources
Imports RenneRo.ResManager

Public Class FAccessory
    ''' <summary>
    ''' Raised from FormClosed on every close, OK or Cancel. It carries AccessoryHash when
    ''' IDmodelCode is nonzero and Nothing otherwise, so a handler must accept a null table.
    ''' </summary>
    Public Event SelectedAccessory(ByVal AccTable As Hashtable)
    ''' <summary>
    ''' Stores the manager in a shared field, so one call serves every instance. It must come before
    ''' New, whose UpdateFromResourceFile call reads this field. The ButtonParameter handlers
    ''' forward the same manager to formSelectProperty.
    ''' </summary>
    Public Shared Sub SetResourceManager(oResourceManager As RenneRo.ResManager)              '''Setting resource manger type
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' Zero means no model is linked. Load then skips PopulateExistingAccessory, and FormClosed
    ''' raises SelectedAccessory with Nothing instead of AccessoryHash.
    ''' </summary>
    Private IDmodelCode As Integer = 0
    ''' <summary>
    ''' Data access object that nearly every query here goes through. SelectComponent creates it
    ''' before the dialog is shown and FormClosed disposes it, so it is usable only between Load and
    ''' close.
    ''' </summary>
    Private dataComponent As ComponentData
    ''' <summary>
    ''' Rows of links already stored for IDmodelCode. Column 3 is the key copied into each list
    ''' item's Tag and later compared in SaveAccessoriesData.
    ''' </summary>
    Private ExistingAccessory As DataTable
    ''' <summary>
    ''' Change set keyed by item Tag. True marks a selected item that was not linked before, and
    ''' False marks a previously linked item that is no longer selected.
    ''' </summary>
    Private AccessoryHash As Hashtable
    ''' <summary>
    ''' True selects the accessory-collection mode used by SelectComponent, in which Load reads
    ''' accessoriesData. False selects the database-link mode driven by IDmodelCode.
    ''' </summary>
    Public drawingCalled As Boolean = False
    Private dataCom As New HyDrawSystem.Properties
    ''' <summary>
    ''' Touched only by ButRemove, which drops the focused item's Tag key in accessory-collection
    ''' mode when that Tag contains the text Accessory.
    ''' </summary>
    Private acceHash As Hashtable
    Private isPage As Boolean = False
    ''' <summary>
    ''' Application ID that SelectComponent resolves from the application type name. Every component
    ''' type, accessory and property query is scoped by it.
    ''' </summary>
    Private appID As Integer
    Private strApplication As String
    ''' <summary>
    ''' Read by ReadSymbolAccessoryXML to prefill the selection and replaced by
    ''' SaveSymbolAccessoryXML. SelectComponent reads it from the dialog instance after OK. While it
    ''' is Nothing, ReadSymbolAccessoryXML adds no rows.
    ''' </summary>
    Private accessoriesData As HyDrawSystem.Accessories
    ''' <summary>
    ''' Unit system passed to the property and list queries and to the table conversion after a
    ''' search. GetConvertedValue also uses it to choose the imperial or metric primary unit.
    ''' </summary>
    Private CurntUnitType As HyDrawSystem.Utilities.EnumUnitType
    Private Shared resManager As RenneRo.ResManager
    ''' <summary>
    ''' Columns appended to LVComp for the search properties named in slots 0, 3 and 6 of the
    ''' criteria array. PopulateCompList creates new ones for each search after DeleteExtraColumn
    ''' has removed the previous ones by their text.
    ''' </summary>
    Public header1 As ColumnHeader
    Public header2 As ColumnHeader
    Public header3 As ColumnHeader
    ''' <summary>
    ''' The accessory collection must be built before Close. Close raises FormClosed, which disposes
    ''' dataComponent, and SaveSymbolAccessoryXML queries that object for types, codes, properties
    ''' and links.
    ''' </summary>
    Private Sub ButSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSave.Click
        SaveSymbolAccessoryXML()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Set on the instance whose SelectComponent was called, not on the dialog instance it creates,
    ''' and returned by GetAddedAccessory. It holds only the accessories added by the last confirmed
    ''' dialog.
    ''' </summary>
    Private oNewAccessory As HyDrawSystem.Accessories
    Public Function GetAddedAccessory() As HyDrawSystem.Accessories
        Return oNewAccessory
    End Function
    ''' <summary>
    ''' Builds AccessoryHash as the difference between the current selection and ExistingAccessory.
    ''' For example, selected Tags A and B against existing Tags B and C give A=True and C=False,
    ''' and B is removed because it is unchanged. Hashtable.Add throws on a repeated key, so each
    ''' selected item's Tag must be distinct, and so must each existing row's column 3 that is not
    ''' selected.
    ''' </summary>
    Private Sub SaveAccessoriesData()

        If (Not AccessoryHash Is Nothing) Then
            AccessoryHash = Nothing
        End If
        AccessoryHash = New Hashtable

        For i As Integer = 0 To LVSelComp.Items.Count - 1
            AccessoryHash.Add(LVSelComp.Items(i).Tag.ToString, True)
        Next

        ' With no existing links loaded, every selected item stays marked True.
        If (ExistingAccessory Is Nothing) Then
            Exit Sub

        End If
        For i As Integer = 0 To ExistingAccessory.Rows.Count - 1
            If (AccessoryHash.Contains(ExistingAccessory.Rows(i).Item(3).ToString)) Then
                AccessoryHash.Remove(ExistingAccessory.Rows(i).Item(3).ToString)
            Else
                AccessoryHash.Add(ExistingAccessory.Rows(i).Item(3).ToString, False)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs for OK and Cancel alike, so listeners receive the change set even after a cancel. The
    ''' data object is released here, and no query can run on this form afterwards.
    ''' </summary>
    Private Sub FAcceessory_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If IDmodelCode <> 0 Then
            RaiseEvent SelectedAccessory(AccessoryHash)
        Else
            RaiseEvent SelectedAccessory(Nothing)
        End If

        If (Not dataComponent Is Nothing) Then
            dataComponent.Dispose()
            dataComponent = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Fills the manufacturer filter with an all-manufacturers entry at index 0, followed by one
    ''' entry per row, and SerachResult treats index 0 as no filter. When the table is empty no
    ''' entry is added: setting SelectedIndex to 0 then throws, and the empty Catch leaves the combo
    ''' empty.
    ''' </summary>
    Private Sub PopulateManufacturer()
        '''''calling function from datacomponent class return manufaturer table''''''
        CombManufacturer.Items.Clear()
        Dim tblManufacturer As DataTable = dataComponent.GetManufacturers()
        Try
            If tblManufacturer.Rows.Count > 0 Then
                CombManufacturer.Items.Add(resManager.GetString("AllManufacturers"))
            End If
            For i As Integer = 0 To tblManufacturer.Rows.Count - 1
                CombManufacturer.Items.Add(tblManufacturer.Rows(i).Item("Manufacturer").ToString)
            Next
            CombManufacturer.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Checking a radio button fires its CheckedChanged handler, which fills ComboCompType and
    ''' resets the parameter slots, so this must happen before any search. The selection is then
    ''' prefilled from the database links or from accessoriesData, depending on drawingCalled.
    ''' Column captions are localized last.
    ''' </summary>
    Private Sub FAcceessory_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '''''''For accessories as default''''''''''''
        If My.Settings.SearchAccessories = True Then
            RbtnAccessories.Checked = True
        Else
            RBtnComponents.Checked = True

        End If

        '''''calling function to populate manufacturer''''''''''''
        Call PopulateManufacturer()
        '''''''''''Call populate existing accessory for traditional CAD buttons'''''''Call populate xml saved values for xml method buttons''''
        If drawingCalled = False Then
            If Not IDmodelCode = 0 Then
                PopulateExistingAccessory(IDmodelCode)
            End If
        Else
            ReadSymbolAccessoryXML()
        End If

        '''''''' This method is called to change the text of columns as per the user changes in resource file ''''''''''
        PopulateListView()

    End Sub
    ''' <summary>
    ''' Relies on the designer having created at least three columns in LVComp and four in
    ''' LVSelComp. Index 3 of LVSelComp is the quantity column read everywhere else.
    ''' </summary>
    Private Sub PopulateListView()

        ''''non existing accessories listview
        LVComp.Columns.Item(0).Text = resManager.GetString("ModelCode")
        LVComp.Columns.Item(1).Text = resManager.GetString("Manufacturer")
        LVComp.Columns.Item(2).Text = resManager.GetString("Description")
        LVSelComp.Columns.Item(0).Text = resManager.GetString("ModelCode")
        LVSelComp.Columns.Item(1).Text = resManager.GetString("Manufacturer")
        LVSelComp.Columns.Item(2).Text = resManager.GetString("Description")
        LVSelComp.Columns.Item(3).Text = resManager.GetString("Quantity")

    End Sub

    ''' <summary>
    ''' Adds one row per stored link with quantity 1. The text comes from column 0, the sub-items
    ''' from columns 2 and 1 under the Manufacturer and Description captions, and the Tag from
    ''' column 3, the key that SaveAccessoriesData matches on.
    ''' </summary>
    Private Sub PopulateExistingAccessory(ByVal modelCodeID As Integer)
        ' called to populate existing accessory 
        ExistingAccessory = dataComponent.GetLinkAccessoryData(modelCodeID)
        For i As Integer = 0 To ExistingAccessory.Rows.Count - 1
            Dim lvItem As New ListViewItem(ExistingAccessory.Rows(i).Item(0).ToString)
            lvItem.Tag = ExistingAccessory.Rows(i).Item(3).ToString
            lvItem.SubItems.Add(ExistingAccessory.Rows(i).Item(2).ToString)
            lvItem.SubItems.Add(ExistingAccessory.Rows(i).Item(1).ToString)
            lvItem.SubItems.Add("1") 'Quantity
            LVSelComp.Items.Add(lvItem)

        Next
    End Sub
    Private Sub LSCompType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ComboCompType.Items.Count = 0 Then
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Removes the extra property columns of the previous search. It finds the first column whose
    ''' caption, compared case-insensitively, is none of the three fixed captions. It then removes
    ''' header1, header2 and header3 in turn if the column now at that index carries their text, and
    ''' stops. Example: columns ModelCode, Manufacturer, Description, Dia, Len with header1 Dia and
    ''' header2 Len. Dia at index 3 is removed, Len slides to index 3 and is removed, and the
    ''' remaining count of 3 stops the header3 check.
    ''' </summary>
    Private Sub DeleteExtraColumn()
        For i = 0 To LVComp.Columns.Count - 1
            If Not LVComp.Columns(i).Text.ToUpper = resManager.GetString("ModelCode").ToUpper And Not LVComp.Columns(i).Text.ToUpper = resManager.GetString("Manufacturer").ToUpper And Not LVComp.Columns(i).Text.ToUpper = resManager.GetString("Description").ToUpper Then
                ' This test means that i is still a valid index after earlier removals have shrunk
                ' the column list.
                If LVComp.Columns.Count - 1 > i Or LVComp.Columns.Count - 1 = i Then
                    If LVComp.Columns(i).Text = header1.Text Then
                        LVComp.Columns.Remove(header1)
                    End If
                End If

                If LVComp.Columns.Count - 1 > i Or LVComp.Columns.Count - 1 = i Then
                    If LVComp.Columns(i).Text = header2.Text Then
                        LVComp.Columns.Remove(header2)
                    End If
                End If
                If LVComp.Columns.Count - 1 > i Or LVComp.Columns.Count - 1 = i Then
                    If LVComp.Columns(i).Text = header3.Text Then
                        LVComp.Columns.Remove(header3)
                    End If
                End If
                Exit Sub
            End If
        Next

    End Sub
    ''' <summary>
    ''' Fills LVComp from a search table. Every result row needs ModelCode, Manufacturer,
    ''' ComponentTypeID and Description columns, plus a column for each property named in slots 0, 3
    ''' and 6 of SearchCriteria. An empty table only shows the no-results message, after the old
    ''' items have been cleared.
    ''' </summary>
    Private Sub PopulateCompList(ByVal compType As String, ByVal ModelCode As String, ByVal tempTable As DataTable, ByVal SearchCriteria() As String)
        Dim IsFirstTimeColumnAdd As Boolean = False
        LVComp.View = View.Details
        LVComp.Items.Clear()
        If tempTable.Rows.Count = 0 Then
            MsgBox(resManager.GetString("SearchIsCompleteNoResultToDisplay") & Environment.NewLine & _
            resManager.GetString("ChangeTheSearchCriteriaAndTryAgain"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        ''''''''''''''''''''code to check that searching column exists in the table or not ''''''''''''''''''
        IsFirstTimeColumnAdd = False
        ' With the fifteen-slot array from SerachResult, Length minus 7 is 8, so i visits 0, 3 and
        ' 6, the slots that hold property internal names. A named property missing from the result
        ' columns stops the method with the no-results message before any row is added.
        For i As Integer = 0 To SearchCriteria.Length - 7 Step 3
            If Not SearchCriteria(i) Is Nothing Then
                If Not SearchCriteria(i).Trim().ToString = "" Then
                    For Each col As DataColumn In tempTable.Columns()
                        If col.ColumnName = SearchCriteria(i).Trim().ToString Then
                            IsFirstTimeColumnAdd = True

                            Exit For
                        End If
                    Next
                    If IsFirstTimeColumnAdd = False Then
                        MsgBox(resManager.GetString("SearchIsCompleteNoResultToDisplay") & Environment.NewLine & _
                        resManager.GetString("ChangeTheSearchCriteriaAndTryAgain"), MsgBoxStyle.OkOnly, Me.Text)
                        Exit Sub
                    End If
                End If
            End If
            IsFirstTimeColumnAdd = False
        Next

        ' Old extra columns are removed first, then fresh headers with empty text are created. The
        ' text comparisons below therefore add each extra column once, on the first row, and reuse
        ' it for the remaining rows.
        DeleteExtraColumn()
        header1 = New ColumnHeader
        header2 = New ColumnHeader
        header3 = New ColumnHeader


        For i As Integer = 0 To tempTable.Rows.Count - 1
            ' The item Tag holds the manufacturer, and the manufacturer sub-item's Tag holds the
            ' component type ID. ButAdd copies that ID across, and SaveSymbolAccessoryXML converts
            ' it with CInt.
            Dim lvItem As New ListViewItem(tempTable.Rows(i).Item("ModelCode").ToString)
            lvItem.Tag = tempTable.Rows(i).Item("Manufacturer").ToString
            Dim logicalComp As ListViewItem.ListViewSubItem
            logicalComp = lvItem.SubItems.Add(tempTable.Rows(i).Item("Manufacturer").ToString)
            logicalComp.Tag = tempTable.Rows(i).Item("ComponentTypeID").ToString
            lvItem.SubItems.Add(tempTable.Rows(i).Item("Description").ToString)
            If Not SearchCriteria(0) Is Nothing Then
                ' Description is skipped because it is already a fixed column. Each property value
                ' is appended as the next sub-item, so the sub-items line up with the columns in
                ' the order slot 0, slot 3, slot 6.
                If Not SearchCriteria(0).ToString.Trim = "" And Not SearchCriteria(0).ToString.Trim = "Description" Then
                    If Not header1.Text = SearchCriteria(0).ToString Then
                        header1.Text = SearchCriteria(0).ToString
                        header1.Width = CInt(ChangeDimValueAccordingToDPI(100, Me))
                        header1.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                        LVComp.Columns.Add(header1)
                    End If
                    lvItem.SubItems.Add(tempTable.Rows(i).Item(SearchCriteria(0).ToString).ToString)
                End If

            End If
            If Not SearchCriteria(3) Is Nothing Then
                If Not SearchCriteria(3).ToString.Trim = "" And Not SearchCriteria(3).ToString.Trim = "Description" Then

                    If Not header2.Text = SearchCriteria(3).ToString Then
                        header2.Text = SearchCriteria(3).ToString
                        header2.Width = CInt(ChangeDimValueAccordingToDPI(100, Me))
                        header2.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                        LVComp.Columns.Add(header2)
                    End If
                    lvItem.SubItems.Add(tempTable.Rows(i).Item(SearchCriteria(3).ToString).ToString)
                End If
            End If
            If Not SearchCriteria(6) Is Nothing Then
                If Not SearchCriteria(6).ToString = "" And Not SearchCriteria(6).ToString.Trim = "Description" Then
                    If Not header3.Text = SearchCriteria(6).ToString Then
                        header3.Text = SearchCriteria(6).ToString
                        header3.Width = CInt(ChangeDimValueAccordingToDPI(100, Me))
                        header3.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                        LVComp.Columns.Add(header3)
                    End If
                    lvItem.SubItems.Add(tempTable.Rows(i).Item(SearchCriteria(6).ToString).ToString)

                End If
            End If
            LVComp.Items.Add(lvItem)
        Next
        ' Only the three fixed columns are fitted to their captions. The extra property columns
        ' keep the DPI-scaled width of 100 they were given when added.
        LVComp.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.HeaderSize)
        LVComp.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.HeaderSize)
        LVComp.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.HeaderSize)

        ' Ascending sort orders the results by item text, which is the model code.
        LVComp.Sorting = Windows.Forms.SortOrder.Ascending

    End Sub
    ''' <summary>
    ''' Scales a pixel size from the 96 DPI baseline to the form's horizontal DPI: at 144 DPI the
    ''' factor is 1.5, so 100 becomes 150. A Nothing form returns the value unchanged. If creating
    ''' the Graphics fails, the empty Catch makes the function return the Double default of 0.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As System.Windows.Forms.Form) As Double

        Try
            If CurrentForm IsNot Nothing Then
                Dim g As Graphics = CurrentForm.CreateGraphics
                Dim systemDPIFaktor As Double = g.DpiX / 96
                ChangeDimValueAccordingToDPI = Value * systemDPIFaktor
                g.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If

        Catch ex As Exception

        End Try

    End Function

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Copies the focused result row into the selection or raises its quantity. Rows are matched by
    ''' text only, so adding the same model code a second time increments sub-item 3, for example
    ''' from 2 to 3, instead of adding a row.
    ''' </summary>
    Private Sub ButAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAdd.Click
        If LVComp.FocusedItem Is Nothing Then
            Exit Sub
        End If

        ' A clone is added rather than the focused item itself, because a ListViewItem can belong
        ' to only one ListView.
        Dim existingLVItem As ListViewItem = CType(LVComp.FocusedItem.Clone, ListViewItem)
        ' The component type ID is kept in the sub-item's Tag, which Mono's Clone leaves behind.
        existingLVItem.SubItems(1).Tag = LVComp.FocusedItem.SubItems(1).Tag
        Dim exist As Boolean
        For i As Integer = 0 To LVSelComp.Items.Count - 1
            If LVSelComp.Items(i).Text = existingLVItem.Text Then
                Dim count As Integer = CType(LVSelComp.Items(i).SubItems(3).Text, Integer)
                LVSelComp.Items(i).SubItems(3).Text = count + 1
                exist = True
                Exit For
            End If
        Next
        If Not exist Then
            Dim itm As ListViewItem
            itm = LVSelComp.Items.Add(existingLVItem)
            ' A clone carries the search's extra property values after Description, so sub-item 3
            ' may hold a property value, which is overwritten with 1 to serve as the quantity.
            ' Example: code, manufacturer, description, Dia gives Dia replaced by 1, and another 1
            ' is then appended. Without extra columns, the appended 1 itself lands at index 3.
            If itm.SubItems.Count > 3 Then
                itm.SubItems(3).Text = 1
            End If
            itm.SubItems.Add(1)

        End If

        EnableControls()
    End Sub
    Private Sub LVComp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LVComp.SelectedIndexChanged
        EnableControls()

    End Sub
    Private Sub LVSelComp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LVSelComp.SelectedIndexChanged
        EnableControls()

    End Sub
    ''' <summary>
    ''' Removes the whole focused row, whatever its quantity. In accessory-collection mode, a Tag
    ''' containing the text Accessory is also dropped from acceHash.
    ''' </summary>
    Private Sub ButRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButRemove.Click
        If drawingCalled = True AndAlso acceHash IsNot Nothing AndAlso LVSelComp.FocusedItem.Tag IsNot Nothing AndAlso LVSelComp.FocusedItem.Tag.ToString.Contains("Accessory") Then
            acceHash.Remove(LVSelComp.FocusedItem.Tag.ToString)
        End If
        Dim itm As ListViewItem
        itm = LVSelComp.FocusedItem
        LVSelComp.Items.Remove(itm)
        EnableControls()
    End Sub
    ''' <summary>
    ''' Add needs a selected result, Save needs at least one chosen row, and Remove needs a selected
    ''' chosen row.
    ''' </summary>
    Private Sub EnableControls()
        If LVComp.SelectedItems.Count = 0 Then
            ButAdd.Enabled = False
        Else
            ButAdd.Enabled = True
        End If

        If LVSelComp.Items.Count = 0 Then
            ButSave.Enabled = False
        Else
            ButSave.Enabled = True
        End If

        If LVSelComp.SelectedItems.Count = 0 Then
            ButRemove.Enabled = False
        Else
            ButRemove.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Turns accessoriesData back into selection rows, one per model code, each with a count.
    ''' Example: accessories with model codes X, X and Y give row X with quantity 2 and row Y with
    ''' quantity 1. New rows take ModelCode, Manufacturer and Description from each accessory's
    ''' ModelData and store its ComponentType in the manufacturer sub-item's Tag.
    ''' </summary>
    Public Sub ReadSymbolAccessoryXML()

        If accessoriesData Is Nothing Then
            Exit Sub
        End If

        Dim itm As ListViewItem
        For i As Integer = 0 To accessoriesData.Count - 1
            With accessoriesData.Item(i)
                Dim exist As Boolean = False
                For j As Integer = 0 To LVSelComp.Items.Count - 1
                    If LVSelComp.Items(j).Text = .ModelData.Item("ModelCode").Value Then
                        LVSelComp.Items(j).SubItems(3).Text = CType(LVSelComp.Items(j).SubItems(3).Text, Integer) + 1
                        exist = True
                        Exit For
                    End If
                Next
                If Not exist Then
                    itm = New ListViewItem(CStr(.ModelData.Item("ModelCode").Value))
                    itm.SubItems.Add(.ModelData.Item("Manufacturer").Value)
                    itm.SubItems.Add(.ModelData.Item("Description").Value)
                    itm.SubItems.Add(1) 'Quantity
                    itm.SubItems(1).Tag = .ComponentType
                    LVSelComp.Items.Add(itm)
                End If
            End With
        Next
        itm = Nothing
    End Sub
    ''' <summary>
    ''' Expands each selected row into as many Accessory objects as its quantity, and each object
    ''' also carries the full quantity. Example: X with 2 and Y with 1 give AccessoryID0 and
    ''' AccessoryID1 for X, both with Quantity 2, and AccessoryID2 for Y with Quantity 1. Type,
    ''' code, properties and linked documents are looked up through dataComponent, so it must still
    ''' be open.
    ''' </summary>
    Private Sub SaveSymbolAccessoryXML()
        Dim accessories As New HyDrawSystem.Accessories
        Dim count As Integer = 0
        For i As Integer = 0 To LVSelComp.Items.Count - 1
            For j As Integer = 0 To CType(LVSelComp.Items(i).SubItems(3).Text, Integer) - 1
                Dim accessory As New HyDrawSystem.Accessory
                count += 1

                Dim strModelCode As String = LVSelComp.Items(i).Text

                accessory.Application = strApplication
                ' The manufacturer sub-item's Tag must hold a numeric component type ID, as it
                ' does when ButAdd copies it from the search results.
                accessory.ComponentType = dataComponent.GetCompTypeFromCompTypeID(CInt(LVSelComp.Items(i).SubItems(1).Tag))
                accessory.ComponentCode = dataComponent.GetComponentCodeFromComponentType(accessory.ComponentType)
                Dim modelProperty As HyDrawSystem.Properties = dataComponent.GetModelProperties(strModelCode, CurntUnitType)
                Dim modelData As New HyDrawSystem.ModelData
                Dim singleProperty As HyDrawSystem.PropertySpec
                For p As Integer = 0 To modelProperty.Count - 1
                    singleProperty = modelProperty.Item(p)
                    ' Properties of data type 4 are flagged to show as a list before they are
                    ' added to the model data.
                    If singleProperty.Datatype = 4 Then
                        singleProperty.ShowList = True
                    End If
                    modelData.AddProperty(singleProperty)
                Next
                accessory.ModelData = modelData

                accessory.LinkedData = GetDataLinkedToModel(CStr(IIf(Not modelData.Item("ModelCode") Is Nothing, modelData.Item("ModelCode").Value, "")))
                ' NameID counts across all rows, starting at 0. SelectComponent later renumbers it
                ' against the caller's collection.
                accessory.NameID = "AccessoryID" & CType(count - 1, String)

                accessory.Quantity.Value = CType(LVSelComp.Items(i).SubItems(3).Text, Integer)

                accessories.Add(accessory, False)
            Next

        Next
        ' The collection is sorted before it replaces accessoriesData, which SelectComponent
        ' iterates after OK.
        accessories.Sort(False)
        accessoriesData = accessories
    End Sub
    ''' <summary>
    ''' Collects the documents and geometries linked to a model code into one LinkedData. Both
    ''' tables use column 1 for the file name and column 2 for the description, and join column 4
    ''' then column 3 with a backslash for the path, so folder Docs and file a.pdf give Docs\a.pdf.
    ''' A table that is Nothing or empty leaves its property unset. Nothing is returned only when
    ''' there is no data object.
    ''' </summary>
    Private Function GetDataLinkedToModel(ByVal ModelCode As String) As HyDrawSystem.LinkedData
        Dim linkedData As New HyDrawSystem.LinkedData
        If dataComponent Is Nothing Then
            Return Nothing
        End If
        Dim ModelCodeID As Integer = dataComponent.getModelCodeIDbyModelCode(ModelCode)
        Dim tblLinks As DataTable = dataComponent.GetLinkDocs(ModelCodeID)
        If (Not tblLinks Is Nothing) Then
            If tblLinks.Rows.Count > 0 Then
                Dim linkdDocs As HyDrawSystem.LinkedDocuments
                Dim linkDoc As HyDrawSystem.LinkedDocument
                linkdDocs = New HyDrawSystem.LinkedDocuments
                For i As Integer = 0 To tblLinks.Rows.Count - 1
                    linkDoc = New HyDrawSystem.LinkedDocument
                    linkDoc.FileName = CType(tblLinks.Rows(i).Item(1), String)
                    linkDoc.Description = CType(tblLinks.Rows(i).Item(2), String)
                    Dim fileName As String = CType(tblLinks.Rows(i).Item(3), String)
                    Dim foldername As String = CType(tblLinks.Rows(i).Item(4), String)
                    linkDoc.FolderPath = foldername + "\" + fileName
                    linkdDocs.Add(linkDoc)
                    linkedData.LinkedDocuments = linkdDocs

                Next
            End If
        End If
        ' Geometry links come from a separate GeometryData object, which is disposed before
        ' returning.
        Dim geoData As New GeometryData

        tblLinks = geoData.GetLinkDataByModelCodeID(ModelCodeID)
        If Not tblLinks Is Nothing Then
            If tblLinks.Rows.Count > 0 Then
                Dim linkdDocs As HyDrawSystem.LinkedDocuments
                Dim linkDoc As HyDrawSystem.LinkedDocument
                linkdDocs = New HyDrawSystem.LinkedDocuments
                For i As Integer = 0 To tblLinks.Rows.Count - 1
                    linkDoc = New HyDrawSystem.LinkedDocument
                    linkDoc.FileName = CType(tblLinks.Rows(i).Item(1), String)
                    linkDoc.Description = CType(tblLinks.Rows(i).Item(2), String)
                    Dim fileName As String = CType(tblLinks.Rows(i).Item(3), String)
                    Dim foldername As String = CType(tblLinks.Rows(i).Item(4), String)
                    linkDoc.FolderPath = foldername + "\" + fileName
                    linkdDocs.Add(linkDoc)
                    linkedData.LinkedGeometries = linkdDocs

                Next
            End If
        End If
        geoData.Dispose()
        geoData = Nothing
        Return linkedData

    End Function

    ''' <summary>
    ''' Changing the component type invalidates any chosen properties. All three slots go back to
    ''' None with Tag 0, their values and conditions are cleared, and propertyTable is dropped so
    ''' ReadPropertyTable reloads it for the new type. Setting each label's text also fires its
    ''' TextChanged handler. The parameter buttons stay disabled while the all-component-types entry
    ''' is selected.
    ''' </summary>
    Private Sub ComboCompType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCompType.SelectedIndexChanged
        If ComboCompType.Items.Count = 0 Then
            Exit Sub
        Else
            If ComboCompType.Text = resManager.GetString("AllComponentTypes") Then
                ButtonParameter1.Enabled = False
                ButtonParameter2.Enabled = False
                ButtonParameter3.Enabled = False
            Else
                ButtonParameter1.Enabled = True
                ButtonParameter2.Enabled = True
                ButtonParameter3.Enabled = True
            End If

            LblParameter1.Text = resManager.GetString("None")
            LblParameter1.Tag = 0
            TextParameter1.Enabled = False
            TextParameter1.Text = String.Empty
            combDesignProp1Cond.SelectedIndex = -1

            LblParameter2.Text = resManager.GetString("None")
            LblParameter2.Tag = 0
            TextParameter2.Enabled = False
            TextParameter2.Text = String.Empty
            combDesignProp2Cond.SelectedIndex = -1

            LblParameter3.Text = resManager.GetString("None")
            LblParameter3.Tag = 0
            TextParameter3.Enabled = False
            TextParameter3.Text = String.Empty
            combDesignProp3Cond.SelectedIndex = -1

            propertyTable = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Opens a fresh dialog in accessory-collection mode, resolves the application ID, gives the
    ''' dialog its own data object, and shows it through AutoCAD's modal dialog call. On OK, each
    ''' new accessory is renamed from the caller's current count before it is added, so with two
    ''' existing accessories the new ones become AccessoryID2 and AccessoryID3, and True is
    ''' returned. The dialog is disposed on both paths.
    ''' </summary>
    Public Function SelectComponent(ByRef Accesories As HyDrawSystem.Accessories, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByRef NewAccessories As HyDrawSystem.Accessories) As Boolean
        Dim oFAccesory As New FAccessory
        oFAccesory.drawingCalled = True
        Dim hyDrawObj As New HyDrawGenData
        With oFAccesory
            .appID = hyDrawObj.GetApplicationID(applicationType)
            .CurntUnitType = UnitType
            .dataComponent = New ComponentData
            .strApplication = applicationType
        End With
        hyDrawObj.Dispose()
        hyDrawObj = Nothing
        If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(oFAccesory) = System.Windows.Forms.DialogResult.OK Then
            For Each accessory As HyDrawSystem.Accessory In oFAccesory.accessoriesData
                accessory.NameID = "AccessoryID" & Accesories.Count
                Accesories.Add(accessory, False)
            Next
            oNewAccessory = oFAccesory.accessoriesData
            oFAccesory.Dispose()
            Return True
        Else
            oFAccesory.Dispose()
            Return False
        End If

    End Function

    Private Sub ButtSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtSearch.Click

        SerachResult()

    End Sub
    ''' <summary>
    ''' Collects the filters, validates and converts them, runs the query and shows the results.
    ''' SearchCriteria slots 0, 3 and 6 hold property internal names, slots 1, 4 and 7 the value or
    ''' lower bound, and slots 2, 5 and 8 the upper bound. selCondition holds one operator per
    ''' property. Any exception is shown in a message box instead of propagating.
    ''' </summary>
    Private Sub SerachResult()
        Dim selComponentType As String
        Dim seleModelCode As String
        Dim selManufacturer As String = String.Empty
        Dim tempTable As DataTable
        Dim selModelCode As String = String.Empty
        Dim SearchCriteria(14) As String
        Dim selCondition(2) As String
        ' Each condition defaults to equals and takes the combo's operator only while that combo
        ' is enabled. The ButtonParameter handlers enable it for data types other than 1 and 4.
        selCondition(0) = "="
        selCondition(1) = "="
        selCondition(2) = "="
        If combDesignProp1Cond.Enabled Then
            selCondition(0) = combDesignProp1Cond.Text
        End If
        If combDesignProp2Cond.Enabled Then
            selCondition(1) = combDesignProp2Cond.Text
        End If
        If combDesignProp3Cond.Enabled Then
            selCondition(2) = combDesignProp3Cond.Text
        End If
        seleModelCode = txtModelCode.Text
        selComponentType = CType(ComboCompType.SelectedItem, String)
        Try
            'first call to validate all fields
            If ValidateSearchParameters(seleModelCode, selModelCode, SearchCriteria, dataComponent) = False Then
                Exit Sub
            End If
            ' Index 0 is the all-manufacturers entry, so selManufacturer stays empty and no
            ' manufacturer filter applies. Any later entry passes its name.
            If CombManufacturer.SelectedItem <> String.Empty Or CombManufacturer.SelectedIndex = 0 Then
                If CombManufacturer.SelectedIndex > 0 Then
                    selManufacturer = CType(CombManufacturer.SelectedItem, String)
                End If
            End If
            ' The selected type text, including the all-types entry, is resolved to an ID scoped
            ' by appID.
            Dim intComType As Integer = dataComponent.GetCompTypeIDFromCompType(selComponentType, appID)
            If Not SearchCriteria Is Nothing Then
                ' Lower values and upper bounds are converted in two separate calls, each made
                ' only when at least one of its three slots holds text. Both calls take the
                ' property names from slots 0, 3 and 6.
                If Not (SearchCriteria(1) Is Nothing And SearchCriteria(4) Is Nothing And SearchCriteria(7) Is Nothing) Then
                    If Not (SearchCriteria(1) & SearchCriteria(4) & SearchCriteria(7)).Trim() = "" Then
                        GetConvertedValue(dataComponent, SearchCriteria(1), SearchCriteria(4), SearchCriteria(7), SearchCriteria(0), SearchCriteria(3), SearchCriteria(6))
                    End If
                End If

                If Not (SearchCriteria(2) Is Nothing And SearchCriteria(5) Is Nothing And SearchCriteria(8) Is Nothing) Then
                    If Not (SearchCriteria(2) & SearchCriteria(5) & SearchCriteria(8)).Trim() = "" Then
                        GetConvertedValue(dataComponent, SearchCriteria(2), SearchCriteria(5), SearchCriteria(8), SearchCriteria(0), SearchCriteria(3), SearchCriteria(6))

                    End If
                End If
            End If


            ' The accessory search receives the raw model code text. The component search receives
            ' selModelCode, which ValidateSearchParameters sets only when that text is non-empty.
            If RbtnAccessories.Checked Then
                tempTable = dataComponent.GetAcessoryList(appID, intComType, seleModelCode, selManufacturer, False, SearchCriteria, CurntUnitType, selCondition)
            Else
                tempTable = dataComponent.GetComponentListAsAccessory(intComType, selManufacturer, selModelCode, SearchCriteria, appID, CurntUnitType, selCondition)
            End If
            If (Not tempTable Is Nothing) Then
                ' Result values are converted to the current unit system before display.
                MDataInterface.ChangeTableValuesToCurrentUnit(tempTable, CurntUnitType)
            End If
            PopulateCompList(selComponentType, seleModelCode, tempTable, SearchCriteria)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        End Try

    End Sub
    ''' <summary>
    ''' Converts up to three entered values in place for their properties. A value is converted only
    ''' when it is non-empty and its property has a unit category above 0. The category's primary
    ''' internal unit, imperial or metric according to CurntUnitType, comes from the active
    ''' document's units. The property's own unit is looked up for the data unit type reported by
    ''' the general data object, and the value is passed with both unit IDs to the conversion. An
    ''' empty value, or a category of 0 or less, leaves the value unchanged. DataObject is late
    ''' bound, and an active drawing document must exist.
    ''' </summary>
    Private Sub GetConvertedValue(ByVal DataObject As Object, ByRef Ovalue1 As String, ByRef Ovalue2 As String, ByRef Ovalue3 As String, ByVal Prop1 As String, ByVal Prop2 As String, ByVal Prop3 As String)
        Dim hyDrawObj As New HyDrawGenData
        Dim mDocument As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
        Dim mDataUnits As New HyDrawCAD2021_Utility.HyDrawUnits(mDocument, False)
        Dim CurntUnit As HyDrawSystem.Utilities.EnumUnitType = hyDrawObj.GetCurrentDataUnitType()


        If Not Ovalue1 = "" Then
            Dim strUnitInternalName As String = String.Empty
            Dim Prop1UnitCategoryID As Integer = DataObject.GetPropertyUnitCategoryID(Prop1)

            If Prop1UnitCategoryID > 0 Then
                If CurntUnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                    strUnitInternalName = mDataUnits.Categories.UnitCategory(Prop1UnitCategoryID).PrimaryUnitImperial
                Else
                    strUnitInternalName = mDataUnits.Categories.UnitCategory(Prop1UnitCategoryID).PrimaryUnitMetric
                End If
                Dim Prop1UnitInternalUnitID As Integer = hyDrawObj.GetUnitIDByInternalName(strUnitInternalName)
                Dim strSelectedunit As String = DataObject.GetPropertyUnits(Prop1, CurntUnit)
                Dim intSelectedunit As Integer = hyDrawObj.GetUnitID(strSelectedunit)
                Dim Result1 As String = hyDrawObj.GetConvertedValue(Ovalue1, Prop1UnitInternalUnitID, intSelectedunit)
                Ovalue1 = Result1
            End If
        End If
        If Not Ovalue2 = "" Then
            Dim strUnitInternalName1 As String = String.Empty
            Dim Prop2UnitCategoryID As Integer = DataObject.GetPropertyUnitCategoryID(Prop2)
            If Prop2UnitCategoryID > 0 Then
                If CurntUnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                    strUnitInternalName1 = mDataUnits.Categories.UnitCategory(Prop2UnitCategoryID).PrimaryUnitImperial
                Else
                    strUnitInternalName1 = mDataUnits.Categories.UnitCategory(Prop2UnitCategoryID).PrimaryUnitMetric
                End If
                Dim Prop2UnitInternalUnitID As Integer = hyDrawObj.GetUnitIDByInternalName(strUnitInternalName1)
                Dim strSelectedunit As String = DataObject.GetPropertyUnits(Prop2, CurntUnit)
                Dim intSelectedunit As Integer = hyDrawObj.GetUnitID(strSelectedunit)
                Dim Result1 As String = hyDrawObj.GetConvertedValue(Ovalue2, Prop2UnitInternalUnitID, intSelectedunit)
                Ovalue2 = Result1
            End If
        End If
        If Not Ovalue3 = "" Then
            Dim strUnitInternalName3 As String = String.Empty
            Dim Prop3UnitCategoryID As Integer = DataObject.GetPropertyUnitCategoryID(Prop3)
            If Prop3UnitCategoryID > 0 Then
                If CurntUnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                    strUnitInternalName3 = mDataUnits.Categories.UnitCategory(Prop3UnitCategoryID).PrimaryUnitImperial
                Else
                    strUnitInternalName3 = mDataUnits.Categories.UnitCategory(Prop3UnitCategoryID).PrimaryUnitMetric
                End If
                Dim Prop3UnitInternalUnitID As Integer = hyDrawObj.GetUnitIDByInternalName(strUnitInternalName3)
                Dim strSelectedunit As String = DataObject.GetPropertyUnits(Prop3, CurntUnit)
                Dim intSelectedunit As Integer = hyDrawObj.GetUnitID(strSelectedunit)
                Dim Result1 As String = hyDrawObj.GetConvertedValue(Ovalue3, Prop3UnitInternalUnitID, intSelectedunit)
                Ovalue3 = Result1
            End If
        End If
        hyDrawObj.Dispose()
        hyDrawObj = Nothing
        mDataUnits = Nothing

    End Sub
    ''' <summary>
    ''' Turns the three parameter slots into SearchCriteria. A slot whose label contains the None
    ''' text is skipped. Otherwise the property row is found by the ID in the label's Tag, and its
    ''' internal name goes to slot 0, 3 or 6. A numeric property's text must be a single number or a
    ''' range split on the hyphen, while a non-numeric property passes its text unchanged. Any
    ''' failure shows a message and returns False, so SerachResult stops.
    ''' </summary>
    Private Function ValidateSearchParameters(ByVal modelcode As String, ByRef selModelCode As String, ByRef SearchCriteria() As String, ByVal dataComponent As ComponentData) As Boolean
        Dim rowProp() As DataRow
        Dim rowIndex As Integer
        Dim SearchItems() As String
        Dim dataType As Integer
        Dim sDisplayname As String
        If Not modelcode = String.Empty Then
            selModelCode = modelcode
        End If
        ' The property table must be loaded before the IDs in the label Tags can be looked up.
        Call ReadPropertyTable()
        If Not LblParameter1.Text.Contains(resManager.GetString("None")) Then
            rowIndex = CInt(LblParameter1.Tag)
            ReDim SearchItems(2)
            rowProp = propertyTable.Select("PropertyID='" & rowIndex & "'")
            If rowProp.Length = 1 Then
                dataType = CType(rowProp(0).Item("PropertyDataType"), Integer)
            End If

            SearchCriteria(0) = rowProp(0).Item("InternalName")
            If dataComponent.IsNumericPropertyByDataType(dataType) Then
                ' A range such as 10-20 puts 10 in the lower slot and 20 in the upper slot.
                ' Splitting on every hyphen means that -5 gives an empty lower part and fails the
                ' numeric check, and 1-2-3 keeps only 1 and 2.
                If TextParameter1.Text.Contains("-") Then
                    SearchItems = TextParameter1.Text.Split("-"c)
                    SearchCriteria(1) = SearchItems(0)
                    SearchCriteria(2) = SearchItems(1)
                    '''''''''checking  range validaty that value must be numeric '''''''
                    If Not IsNumeric(SearchCriteria(1)) Then
                        MsgBox(resManager.GetString("InvalidRangeRangeShouldBeNumeric"), MsgBoxStyle.OkOnly, Me.Text)
                        Return False
                    End If
                    If Not IsNumeric(SearchCriteria(2)) Then
                        MsgBox(resManager.GetString("InvalidRangeRangeShouldBeNumeric"), MsgBoxStyle.OkOnly, Me.Text)
                        Return False
                    End If
                Else
                    ' An empty single value is allowed and is stored as empty text.
                    If Not TextParameter1.Text.Trim() = String.Empty Then
                        If Not IsNumeric(TextParameter1.Text) Then
                            sDisplayname = rowProp(0).Item("DisplayName")
                            MsgBox(resManager.GetString("Invalid") & " " & sDisplayname & " " & resManager.GetString("ValueShouldBeNumeric"), MsgBoxStyle.OkOnly, Me.Text)
                            TextParameter1.Focus()
                            Return False
                        End If
                    End If
                    SearchCriteria(1) = TextParameter1.Text
                End If
            Else
                ' A non-numeric property keeps its raw text as the search value, with no
                ' validation.
                SearchCriteria(1) = TextParameter1.Text
            End If
        End If
        ' Same rules as the first slot, writing to slots 3, 4 and 5.
        If Not LblParameter2.Text.Contains(resManager.GetString("None")) Then
            ReDim SearchItems(2)
            rowIndex = CInt(LblParameter2.Tag)
            Dim row2() As DataRow = propertyTable.Select("PropertyID='" & rowIndex & "'")
            Dim dataType2 As Integer
            If row2.Length = 1 Then
                dataType2 = CType(row2(0).Item("PropertyDataType"), Integer)
            End If

            SearchCriteria(3) = row2(0).Item("InternalName")
            If dataComponent.IsNumericPropertyByDataType(dataType2) Then
                If TextParameter2.Text.Contains("-") Then
                    SearchItems = TextParameter2.Text.Split("-"c)
                    SearchCriteria(4) = SearchItems(0)
                    SearchCriteria(5) = SearchItems(1)
                    '''''''''checking  range validaty that value must be numeric '''''''
                    If Not IsNumeric(SearchCriteria(4)) Then
                        MsgBox(resManager.GetString("InvalidRangeRangeShouldBeNumeric"), MsgBoxStyle.OkOnly, Me.Text)
                        Return False
                    End If
                    If Not IsNumeric(SearchCriteria(5)) Then
                        MsgBox(resManager.GetString("InvalidRangeRangeShouldBeNumeric"), MsgBoxStyle.OkOnly, Me.Text)
                        Return False
                    End If
                Else
                    If Not TextParameter2.Text.Trim() = String.Empty Then
                        If Not IsNumeric(TextParameter2.Text) Then
                            sDisplayname = row2(0).Item("DisplayName")
                            MsgBox(resManager.GetString("Invalid") & " " & sDisplayname & " " & resManager.GetString("ValueShouldBeNumeric"), MsgBoxStyle.OkOnly, Me.Text)
                            TextParameter2.Focus()
                            Return False
                        End If
                    End If
                    SearchCriteria(4) = TextParameter2.Text
                End If

            Else
                SearchCriteria(4) = TextParameter2.Text

            End If

        End If
        ' Same rules as the first slot, writing to slots 6, 7 and 8.
        If Not LblParameter3.Text.Contains(resManager.GetString("None")) Then
            ReDim SearchItems(2)
            rowIndex = CInt(LblParameter3.Tag)
            Dim row3() As DataRow = propertyTable.Select("PropertyID='" & rowIndex & "'")
            Dim dataType3 As Integer
            If row3.Length = 1 Then
                dataType3 = CType(row3(0).Item("PropertyDataType"), Integer)
            End If

            SearchCriteria(6) = row3(0).Item("InternalName")
            If dataComponent.IsNumericPropertyByDataType(dataType3) Then
                If TextParameter3.Text.Contains("-") Then
                    SearchItems = TextParameter3.Text.Split("-"c)
                    SearchCriteria(7) = SearchItems(0)
                    SearchCriteria(8) = SearchItems(1)
                    '''''''''checking  range validaty that value must be numeric '''''''
                    If Not IsNumeric(SearchCriteria(7)) Then
                        MsgBox(resManager.GetString("InvalidRangeRangeShouldBeNumeric"), MsgBoxStyle.OkOnly, Me.Text)
                        Return False
                    End If
                    If Not IsNumeric(SearchCriteria(8)) Then
                        MsgBox(resManager.GetString("InvalidRangeRangeShouldBeNumeric"), MsgBoxStyle.OkOnly, Me.Text)
                        Return False
                    End If
                Else
                    If Not TextParameter3.Text.Trim() = String.Empty Then
                        If Not IsNumeric(TextParameter3.Text) Then
                            sDisplayname = row3(0).Item("DisplayName")
                            MsgBox(resManager.GetString("Invalid") & " " & sDisplayname & " " & resManager.GetString("ValueShouldBeNumeric"), MsgBoxStyle.OkOnly, Me.Text)
                            TextParameter3.Focus()
                            Return False
                        End If
                    End If
                    SearchCriteria(7) = TextParameter3.Text
                End If

            Else
                SearchCriteria(7) = TextParameter3.Text
            End If
        End If
        Return True
    End Function
    
    Private Sub txtModelCode_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        txtModelCode.SelectAll()
    End Sub

    ''' <summary>
    ''' SetResourceManager must have been called first, because the localized control texts are
    ''' applied right after the designer builds the controls.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub
    ''' <summary>
    ''' Property list for the current component type, cached until
    ''' ComboCompType_SelectedIndexChanged clears it.
    ''' </summary>
    Private propertyTable As System.Data.DataTable
    ''' <summary>
    ''' Loads the cache only when it is empty and a type is shown. The all-types entry loads the
    ''' properties common to components and accessories. Any other type is resolved to its ID and
    ''' loads that type's custom properties. With empty type text the cache stays Nothing.
    ''' </summary>
    Private Sub ReadPropertyTable()
        If propertyTable Is Nothing Then
            Dim compTypeID As Integer = 0
            If ComboCompType.Text <> String.Empty Then
                If ComboCompType.Text = resManager.GetString("AllComponentTypes") Then
                    propertyTable = dataComponent.GetCompAccesCommonProperty(appID, CurntUnitType)
                Else
                    compTypeID = dataComponent.GetCompTypeIDFromCompType(ComboCompType.Text, appID)
                    propertyTable = dataComponent.GetCompCustProperty(compTypeID, CurntUnitType)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user choose the first search property from propertyTable, passing the IDs held in
    ''' the other two slots' Tags to the chooser. An ID of 0 resets the slot to None. The chosen ID
    ''' is kept in the label's Tag and copied to the Parameter1 setting.
    ''' </summary>
    Private Sub ButtonParameter1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonParameter1.Click
        Call ReadPropertyTable()
        formSelectProperty.SetResourceManager(resManager)
        Dim frmSelectPropertyObj As New formSelectProperty(propertyTable, CInt(LblParameter2.Tag), _
                                    CInt(LblParameter3.Tag), appID, CurntUnitType)
        If frmSelectPropertyObj.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim rowIndex As Integer = Integer.Parse(CType(frmSelectPropertyObj.ListBoxProperty.SelectedValue, String))
            LblParameter1.Tag = rowIndex
            My.Settings.Parameter1 = LblParameter1.Tag
            If LblParameter1.Tag = 0 Then
                LblParameter1.Text = resManager.GetString("None")
            Else
                Dim rows() As DataRow = propertyTable.Select("PropertyID='" & rowIndex & "'")
                If rows.Length = 1 Then
                    ' Setting the label text fires LblParameter1_TextChanged, which enables the
                    ' condition combo. The data-type check must therefore come after it, to
                    ' disable the combo again for types 1 and 4. Other types get the combo enabled
                    ' at its second entry. If the text does not change, the handler does not run
                    ' and the entered value is kept.
                    LblParameter1.Text = CType(rows(0).Item("DisplayName"), String)
                    Dim dataType As Integer = CType(rows(0).Item("PropertyDataType"), Integer)

                    If dataType = 1 Or dataType = 4 Then
                        combDesignProp1Cond.Enabled = False
                        combDesignProp1Cond.SelectedIndex = -1
                    Else
                        combDesignProp1Cond.Enabled = True
                        combDesignProp1Cond.SelectedIndex = 1
                    End If
                End If
            End If
        End If
        frmSelectPropertyObj.Dispose()
    End Sub

    ''' <summary>
    ''' Same flow as the first parameter button, for the second slot. The first and third slots' IDs
    ''' are passed to the chooser, and the choice is stored in Parameter2.
    ''' </summary>
    Private Sub ButtonParameter2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonParameter2.Click
        Call ReadPropertyTable()
        formSelectProperty.SetResourceManager(resManager)
        Dim frmSelectPropertyObj As New formSelectProperty(propertyTable, CInt(LblParameter1.Tag), _
                            CInt(LblParameter3.Tag), appID, CurntUnitType)
        If frmSelectPropertyObj.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim rowIndex As Integer = Integer.Parse(CType(frmSelectPropertyObj.ListBoxProperty.SelectedValue, String))
            LblParameter2.Tag = rowIndex

            My.Settings.Parameter2 = LblParameter2.Tag
            If LblParameter2.Tag = 0 Then
                LblParameter2.Text = resManager.GetString("None")
            Else
                Dim rows() As DataRow = propertyTable.Select("PropertyID=" & rowIndex)
                If rows.Length = 1 Then
                    LblParameter2.Text = CType(rows(0).Item("DisplayName"), String)
                    Dim dataType As Integer = CType(rows(0).Item("PropertyDataType"), Integer)

                    If dataType = 1 Or dataType = 4 Then
                        combDesignProp2Cond.Enabled = False
                        combDesignProp2Cond.SelectedIndex = -1
                    Else
                        combDesignProp2Cond.Enabled = True
                        combDesignProp2Cond.SelectedIndex = 1
                    End If
                End If
            End If
        End If
        frmSelectPropertyObj.Dispose()
    End Sub

    ''' <summary>
    ''' Same flow as the first parameter button, for the third slot. The first and second slots' IDs
    ''' are passed to the chooser, and the choice is stored in Parameter3.
    ''' </summary>
    Private Sub ButtonParameter3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonParameter3.Click
        Call ReadPropertyTable()
        formSelectProperty.SetResourceManager(resManager)
        Dim frmSelectPropertyObj As New formSelectProperty(propertyTable, CInt(LblParameter1.Tag), _
                                    CInt(LblParameter2.Tag), appID, CurntUnitType)
        If frmSelectPropertyObj.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim rowIndex As Integer = Integer.Parse(CType(frmSelectPropertyObj.ListBoxProperty.SelectedValue, String))
            LblParameter3.Tag = rowIndex

            My.Settings.Parameter3 = LblParameter3.Tag
            If LblParameter3.Tag = 0 Then
                LblParameter3.Text = resManager.GetString("None")
            Else
                Dim rows() As DataRow = propertyTable.Select("PropertyID=" & rowIndex)
                If rows.Length = 1 Then
                    LblParameter3.Text = CType(rows(0).Item("DisplayName"), String)
                    Dim dataType As Integer = CType(rows(0).Item("PropertyDataType"), Integer)

                    If dataType = 1 Or dataType = 4 Then
                        combDesignProp3Cond.Enabled = False
                        combDesignProp3Cond.SelectedIndex = -1
                    Else
                        combDesignProp3Cond.Enabled = True
                        combDesignProp3Cond.SelectedIndex = 1
                    End If
                End If
            End If
        End If
        frmSelectPropertyObj.Dispose()
    End Sub

    ''' <summary>
    ''' Any change to the label clears the entered value. The None text disables both the value box
    ''' and its condition combo.
    ''' </summary>
    Private Sub LblParameter1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblParameter1.TextChanged
        If LblParameter1.Text = resManager.GetString("None") Then
            combDesignProp1Cond.Enabled = False
            TextParameter1.Enabled = False
            TextParameter1.Text = String.Empty
        Else
            combDesignProp1Cond.Enabled = True
            TextParameter1.Enabled = True
            TextParameter1.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the first slot, applied to the third slot's value box and condition combo.
    ''' </summary>
    Private Sub LblParameter3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblParameter3.TextChanged
        If LblParameter3.Text = resManager.GetString("None") Then
            combDesignProp3Cond.Enabled = False
            TextParameter3.Enabled = False
            TextParameter3.Text = String.Empty
        Else
            combDesignProp3Cond.Enabled = True
            TextParameter3.Enabled = True
            TextParameter3.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the first slot, applied to the second slot's value box and condition combo.
    ''' </summary>
    Private Sub LblParameter2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblParameter2.TextChanged
        If LblParameter2.Text = resManager.GetString("None") Then
            combDesignProp2Cond.Enabled = False
            TextParameter2.Enabled = False
            TextParameter2.Text = String.Empty
        Else
            combDesignProp2Cond.Enabled = True
            TextParameter2.Enabled = True
            TextParameter2.Text = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Positions the form on a screen once it is first displayed.
    ''' </summary>
    Private Sub FAccessory_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    ''' <summary>
    ''' Fills the type list with accessory types after the all-types entry and selects that entry.
    ''' Items.Clear resets the selection, so setting index 0 fires
    ''' ComboCompType_SelectedIndexChanged, which resets the parameter slots. The choice is saved at
    ''' once, so Load restores it next time.
    ''' </summary>
    Private Sub RbtnAccessories_CheckedChanged(sender As Object, e As System.EventArgs) Handles RbtnAccessories.CheckedChanged
        If RbtnAccessories.Checked = True Then
            ComboCompType.Items.Clear()
            Dim tblCompTypes As DataTable = dataComponent.GetComponentTypeAcce(appID)
            ComboCompType.Items.Add(resManager.GetString("AllComponentTypes"))
            For i As Integer = 0 To tblCompTypes.Rows.Count - 1
                ComboCompType.Items.Add(tblCompTypes.Rows(i).Item("ComponentType"))
            Next
            ComboCompType.SelectedIndex = 0

            tblCompTypes.Dispose()
            tblCompTypes = Nothing

            My.Settings.SearchAccessories = True
            My.Settings.Save()

        End If
    End Sub

    ''' <summary>
    ''' Same as the accessory branch, but lists the component types from GetComponentTypesWithSymbol
    ''' and saves the component choice.
    ''' </summary>
    Private Sub RBtnComponents_CheckedChanged(sender As Object, e As System.EventArgs) Handles RBtnComponents.CheckedChanged
        If RBtnComponents.Checked = True Then
            ComboCompType.Items.Clear()
            Dim tblCompTypes As DataTable = dataComponent.GetComponentTypesWithSymbol(appID, False)
            ComboCompType.Items.Add(resManager.GetString("AllComponentTypes"))
            For i As Integer = 0 To tblCompTypes.Rows.Count - 1
                ComboCompType.Items.Add(tblCompTypes.Rows(i).Item("ComponentType"))
            Next
            ComboCompType.SelectedIndex = 0

            tblCompTypes.Dispose()
            tblCompTypes = Nothing

            My.Settings.SearchAccessories = False
            My.Settings.Save()

        End If
    End Sub
End Class
