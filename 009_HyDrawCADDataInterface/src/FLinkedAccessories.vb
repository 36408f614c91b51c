' Lets the user choose which accessories linked to a symbol's model code stay attached to it, then
' applies that choice to the caller's Accessories list. SelectLinkedAccessories builds a second
' instance of the form, gives it the linked accessory rows from ComponentData, shows it modally in
' AutoCAD and, once it closes, merges that instance's results back. PopulateCompList fills the
' grid and records in CheckedRowIndex which rows start ticked. SaveSymbolAccessoryXML compares the
' final ticks with that record: it builds new Accessory objects for newly ticked rows and collects
' the model codes of rows that were unticked. The oFetchAccessory flag changes how rows are
' pre-ticked and which dialog outcomes alter the list.
Imports HyDrawSystem
Imports HyDrawSystem.Properties
Imports HyDrawSystem.PropertySpec
Imports HyDrawSystem.Symbol
Imports HyDrawSystem.Accessories
Imports HyDrawSystem.Accessory
Imports HyDrawSystem.DrawingObjects
Imports HyDrawSystem.ModelData
Imports HyDrawSystem.LinkedData
Imports HyDrawSystem.SymbolData
Imports HyDrawSystem.Utilities
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.EditorInput.Editor
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawDataManagerForApp
Imports RenneRo
Imports HyDrawCAD2021_Utility
Public Class FLinkedAccessories
    Dim dataComponent As ComponentData
    Dim appID As Integer
    Dim strApplication As String
    Dim accessoriesData As HyDrawSystem.Accessories
    ''' <summary>
    ''' Model codes of rows that were ticked when the grid loaded and are unticked on save. Each
    ''' entry uses its model code as its key as well.
    ''' </summary>
    Dim oDeletedAccessory As Collection
    Public drawingCalled As Boolean = False
    Dim oldAccessories As HyDrawSystem.Accessories
    Dim SymbolModelCode As String = String.Empty
    Dim acceHash As Hashtable
    Private oAccessoryTable As DataTable
    Private CurntUnitType As HyDrawSystem.Utilities.EnumUnitType
    Private oNewAccessory As HyDrawSystem.Accessories
    Private resManager As New ResManager()
    ''' <summary>
    ''' Mode flag. When True, rows are ticked only if enough matching accessories already exist, and
    ''' the Add New button is shown. When False, every row starts ticked.
    ''' </summary>
    Private oFetchAccessory As Boolean = False
    Public Sub New()


        ' Resources are applied after InitializeComponent so that the designer-created controls
        ' exist to receive their localized text.
        Me.InitializeComponent()
        'This method is added to add localize string
        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub

    ''' <summary>
    ''' Returns "AddNew" without showing the form when the model code has no linked accessories, and
    ''' "Cancel" when the lookup throws. Otherwise it returns "OK", "AddNew" or "Cancel" according
    ''' to how the form closed. Accesories is edited in place: accessories whose model code was
    ''' unticked are removed and newly built ones are appended.
    ''' </summary>
    Function SelectLinkedAccessories(ByRef Accesories As HyDrawSystem.Accessories, ByVal ModelCode As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal oFetchAccessory As Boolean) As String
        Using f As New FLinkedAccessories()
        f.drawingCalled = True
        Dim DataGen As New HyDrawGenData()
        f.appID = DataGen.GetApplicationID(applicationType)
        f.CurntUnitType = UnitType
        ' The same ComponentData object is stored both on this instance and on the dialog instance
        ' f.
        dataComponent = New ComponentData()
        f.dataComponent = dataComponent

        f.strApplication = applicationType
        f.SymbolModelCode = ModelCode
        f.oldAccessories = Accesories
        f.oFetchAccessory = oFetchAccessory
        DataGen.Dispose()
        DataGen = Nothing
        Dim dlg As DialogResult
        Try
            Dim oModelCodeID As Integer = dataComponent.getModelCodeIDbyModelCode(ModelCode)
            Dim rstLinkedAccessories As DataTable = dataComponent.GetLinkedAccessoryofSameComponentType(oModelCodeID)
            If Not rstLinkedAccessories Is Nothing Then
                If rstLinkedAccessories.Rows.Count > 0 Then
                    ' The table is only stored here; the grid is built from it in the form's Load
                    ' handler.
                    f.oAccessoryTable = rstLinkedAccessories

                Else
                    Return "AddNew"
                End If
            Else
                Return "AddNew"
            End If

        Catch ex As Exception
            MsgBox(ex.Message, , resManager.GetString("LinkedAceessory"))
            Return "Cancel"
        End Try

        ' AutoCAD's ShowModalDialog blocks until the form closes, and the buttons and FormClosing
        ' set the DialogResult tested below.
        dlg = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
        If dlg = DialogResult.OK Then
            ' In non-fetch mode every row starts ticked and is recorded in CheckedRowIndex, so no
            ' row can count as newly ticked. That is why OK in that mode only removes accessories.
            If oFetchAccessory = True Then
                If Not f.oDeletedAccessory Is Nothing Then
                    ' The loop walks backwards so that removing an item does not shift the indexes
                    ' still to be visited.
                    For j As Integer = Accesories.Count - 1 To 0 Step -1
                        ' Every accessory with a deleted model code is removed, however many
                        ' copies exist. For example, a row with quantity 2 removes both of its
                        ' accessories.
                        If f.oDeletedAccessory.Contains(Accesories(j).ModelData.Item("ModelCode").Value.ToString) Then
                            Accesories.RemoveItem(Accesories(j))
                        End If

                    Next
                End If
                For Each cmpdata As HyDrawSystem.Accessory In f.accessoriesData
                    ' The NameID is taken from the count before each Add. If the list holds 3
                    ' items, the new ones become AccessoryID3, AccessoryID4 and so on.
                    cmpdata.NameID = "AccessoryID" & CStr(Accesories.Count)
                    Accesories.Add(cmpdata, False)
                    Dim j As Integer = 0
                    j += 1
                Next
                ' The appended set is kept on this instance, not on f, for GetAddedAccessory.
                oNewAccessory = f.accessoriesData
            Else
                If Not f.oDeletedAccessory Is Nothing Then
                    For j As Integer = Accesories.Count - 1 To 0 Step -1
                        If f.oDeletedAccessory.Contains(Accesories(j).ModelData.Item("ModelCode").Value.ToString) Then
                            Accesories.RemoveItem(Accesories(j))
                        End If

                    Next
                End If

            End If
            Return "OK"
        ElseIf dlg = DialogResult.Ignore Then

            ' Ignore comes only from the Add New button, which is visible only in fetch mode. The
            ' list is updated as for OK, but the caller is told to go on and add a new accessory.
            If Not f.oDeletedAccessory Is Nothing Then
                For j As Integer = Accesories.Count - 1 To 0 Step -1
                    If f.oDeletedAccessory.Contains(Accesories(j).ModelData.Item("ModelCode").Value.ToString) Then
                        Accesories.RemoveItem(Accesories(j))
                    End If

                Next
            End If
            For Each cmpdata As HyDrawSystem.Accessory In f.accessoriesData
                cmpdata.NameID = "AccessoryID" & CStr(Accesories.Count)
                Accesories.Add(cmpdata, False)
                Dim j As Integer = 0
                j += 1
            Next
            oNewAccessory = f.accessoriesData
            Return "AddNew"
        Else
            ' On Cancel or the window close button, only non-fetch mode changes the list.
            ' FormClosing has unticked every row and re-run SaveSymbolAccessoryXML, so every row
            ' shown as attached is in the deleted set and is removed here.
            If oFetchAccessory = False Then
                If Not f.oDeletedAccessory Is Nothing Then
                    For j As Integer = Accesories.Count - 1 To 0 Step -1
                        If f.oDeletedAccessory.Contains(Accesories(j).ModelData.Item("ModelCode").Value.ToString) Then
                            Accesories.RemoveItem(Accesories(j))
                        End If

                    Next
                End If

                If Not f.accessoriesData Is Nothing Then
                    For Each cmpdata As HyDrawSystem.Accessory In f.accessoriesData
                        cmpdata.NameID = "AccessoryID" & CStr(Accesories.Count)
                        Accesories.Add(cmpdata, False)
                        Dim j As Integer = 0
                        j += 1
                    Next
                End If
                oNewAccessory = f.accessoriesData

            End If

            Return "Cancel"
        End If
        End Using

    End Function
    ''' <summary>
    ''' Turns the grid's ticks into accessoriesData and oDeletedAccessory. Rows whose tick matches
    ''' their state at load produce nothing, so only changes are reported.
    ''' </summary>
    Private Sub SaveSymbolAccessoryXML()
        Dim newAccessories As New HyDrawSystem.Accessories()
        Dim newAcc As HyDrawSystem.Accessory, index As Integer, compID As Integer
        Dim modData As ModelData, ModCode As String, propers As HyDrawSystem.Properties
        Dim pSpec As PropertySpec

        Dim rowindx As Integer = 0
        For rowindx = 0 To LVComp.Rows.Count - 1
            ' Only rows that are ticked now but were not ticked at load produce new accessories.
            If LVComp.Rows(rowindx).Cells("Included").Value = True Then
                If Not CheckedRowIndex.Contains(rowindx) Then
                    ' One Accessory is built per unit of quantity. A Quantity of 3 builds three
                    ' objects, and a Quantity of 0 builds none.
                    For i As Integer = 0 To LVComp.Rows(rowindx).Cells("Quantity").Value - 1
                        newAcc = New HyDrawSystem.Accessory()
                        index += 1

                        ModCode = LVComp.Rows(rowindx).Cells("ModelCode").Value
                        newAcc.ComponentType = LVComp.Rows(rowindx).Cells("Description").Tag
                        newAcc.Application = strApplication
                        ' The component type comes from the Description cell's Tag, which
                        ' PopulateCompList sets for every row.
                        compID = dataComponent.GetCompTypeIDFromCompType(LVComp.Rows(rowindx).Cells("Description").Tag, appID)
                        propers = dataComponent.GetModelProperties(ModCode, CurntUnitType)
                        modData = New ModelData
                        Dim j As Integer
                        For j = 0 To propers.Count - 1
                            pSpec = propers.Item(j)
                            ' Properties of type PTPipeDataExt are flagged to show their list
                            ' before they are added to the model data.
                            If pSpec.Datatype = EnumDataType.PTPipeDataExt Then
                                pSpec.ShowList = True
                            End If
                            modData.AddProperty(pSpec)
                        Next

                        newAcc.ModelData = modData
                        newAcc.LinkedData = GetDataLinkedToModel(modData.Item("ModelCode").Value)

                        ' The index runs across all rows. For example, a row of quantity 2
                        ' followed by a row of quantity 1 gives AccessoryID0, AccessoryID1 and
                        ' AccessoryID2. SelectLinkedAccessories later overwrites these names when
                        ' it appends.
                        newAcc.NameID = "AccessoryID" & (index - 1)
                        ' Each copy carries the row's full quantity, not 1.
                        newAcc.Quantity.Value = LVComp.Rows(rowindx).Cells("Quantity").Value
                        newAccessories.Add(newAcc, False)
                    Next
                End If

            Else
                ' A row unticked now that was ticked at load marks its model code for removal.
                If CheckedRowIndex.Contains(rowindx) = True Then

                    If oDeletedAccessory Is Nothing Then
                        oDeletedAccessory = New Collection()
                    End If

                    oDeletedAccessory.Add(LVComp.Rows(rowindx).Cells("ModelCode").Value.ToString, LVComp.Rows(rowindx).Cells("ModelCode").Value.ToString)
                End If


            End If
        Next
        ' Sorting happens once, after all rows are processed, so the result does not follow grid
        ' order.
        newAccessories.Sort(False)
        accessoriesData = newAccessories
    End Sub
    Private Sub ButSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSave.Click
        SaveSymbolAccessoryXML()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Collects linked documents and linked geometries for a model code into one LinkedData. It
    ''' returns Nothing only when no ComponentData is set.
    ''' </summary>
    Private Function GetDataLinkedToModel(ByVal ModelCode As String) As HyDrawSystem.LinkedData
        Dim linkeddata As New HyDrawSystem.LinkedData()
        If dataComponent Is Nothing Then
            Return Nothing
        End If
        Dim compid As Integer = dataComponent.getModelCodeIDbyModelCode(ModelCode)
        Dim dtable As DataTable = dataComponent.GetLinkDocs(compid)
        If Not dtable Is Nothing Then
            If dtable.Rows.Count > 0 Then
                Dim lnkDocs As HyDrawSystem.LinkedDocuments = New HyDrawSystem.LinkedDocuments()
                Dim doc As HyDrawSystem.LinkedDocument
                Dim filename, path As String
                For j = 0 To dtable.Rows.Count - 1
                    doc = New HyDrawSystem.LinkedDocument()
                    ' Columns are read by position: 1 is the file name, 2 the description, 3 and 4
                    ' the file and folder joined into FolderPath.
                    doc.FileName = dtable.Rows(j)(1)
                    doc.Description = dtable.Rows(j)(2)
                    filename = dtable.Rows(j)(3)
                    path = dtable.Rows(j)(4)

                    ' FolderPath is built as folder, backslash, file, for example "C:\Docs" and
                    ' "a.pdf" give "C:\Docs\a.pdf".
                    doc.FolderPath = path & "\" & filename
                    lnkDocs.Add(doc)
                    linkeddata.LinkedDocuments = lnkDocs
                Next


            End If
        End If

        ' Geometry links use the same column layout but come from GeometryData and fill
        ' LinkedGeometries.
        Dim compgeom As New GeometryData()
        dtable = compgeom.GetLinkDataByModelCodeID(compid)
        If Not dtable Is Nothing Then
            If dtable.Rows.Count > 0 Then
                Dim lnkDocs As HyDrawSystem.LinkedDocuments = New HyDrawSystem.LinkedDocuments()
                Dim doc As HyDrawSystem.LinkedDocument
                Dim filename, path As String
                For j = 0 To dtable.Rows.Count - 1
                    doc = New HyDrawSystem.LinkedDocument()
                    doc.FileName = dtable.Rows(j)(1)
                    doc.Description = dtable.Rows(j)(2)
                    filename = dtable.Rows(j)(3)
                    path = dtable.Rows(j)(4)

                    doc.FolderPath = path & "\" & filename
                    lnkDocs.Add(doc)
                    linkeddata.LinkedGeometries = lnkDocs
                Next


            End If
        End If
        compgeom.Dispose()
        compgeom = Nothing
        ' The object is returned even when both tables are empty; its document and geometry
        ' properties are then left unset.
        Return linkeddata

    End Function

    Private Sub LVComp_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVComp.SelectionChanged

    End Sub
    ''' <summary>
    ''' Holds the model codes of rows ticked at load, keyed by the row number as a string. This lets
    ''' Contains(rowindx) in SaveSymbolAccessoryXML test rows by position.
    ''' </summary>
    Private CheckedRowIndex As Collection

    ''' <summary>
    ''' Builds the columns from the accessories' common properties and one row per linked accessory.
    ''' It then records the pre-ticked rows. The grid must end up with ModelCode and Description
    ''' columns, because later steps look them up by name.
    ''' </summary>
    Private Sub PopulateCompList(ByVal tempTable As DataTable)
        LVComp.Columns.Clear()
        LVComp.ColumnHeadersVisible = True
        Dim dt As System.Data.DataTable
        dt = dataComponent.GetAccesCommonProperties(tempTable)

        Dim headername As String = ""

        Dim chkBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn()

        With chkBoxColumn
            .HeaderText = resManager.GetString("Included")
            .Name = "Included"
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            .FlatStyle = FlatStyle.Standard
            .CellTemplate = New System.Windows.Forms.DataGridViewCheckBoxCell()
            .ReadOnly = False
        End With
        LVComp.Columns.Add(chkBoxColumn)
        LVComp.Columns("Included").MinimumWidth = 2
        LVComp.Columns("Included").Width = 60

        LVComp.Columns("Included").DisplayIndex = 0


        ' j holds the index of the last column added and is reused for the property columns below.
        Dim j As Integer = LVComp.Columns.Add("Quantity", resManager.GetString("Quantity"))
        LVComp.Columns("Quantity").ReadOnly = True
        LVComp.Columns("Quantity").MinimumWidth = 2
        LVComp.Columns("Quantity").Width = 60
        LVComp.Columns("Quantity").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        For i = 0 To dt.Rows.Count - 1
            If (LVComp.Columns.Contains(dt.Rows(i)("InternalName")) = False) Then
                j = LVComp.Columns.Add(dt.Rows(i)("InternalName"), dt.Rows(i)("DisplayName"))

                If (dataComponent.IsNumericProperty(dt.Rows(i)("InternalName")) = True) Then
                    LVComp.Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Else
                    LVComp.Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End If


            End If

            LVComp.Columns(j).ReadOnly = True
            LVComp.Columns(j).MinimumWidth = 2

            If (dt.Rows(i)("InternalName") = "ModelCode") Then
                LVComp.Columns(j).Width = 100
            ElseIf (dt.Rows(i)("InternalName") = "Description") Then
                LVComp.Columns(j).Width = 100
            Else
                If dt.Rows(i)("InternalName") = "Manufacturer" Then
                    LVComp.Columns(j).DisplayIndex = 4
                    LVComp.Columns(j).Width = 100
                Else
                    LVComp.Columns(j).Width = 90
                End If

            End If

        Next

        ' Display order is fixed after the loop. The first three visible columns become tick box,
        ' model code and quantity, and freezing keeps them visible while scrolling sideways.
        LVComp.Columns("Included").DisplayIndex = 0
        LVComp.Columns("ModelCode").DisplayIndex = 1
        LVComp.Columns("Quantity").DisplayIndex = 2

        LVComp.Columns("Quantity").Frozen = True
        LVComp.Columns("Included").Frozen = True
        LVComp.Columns("ModelCode").Frozen = True
        CheckedRowIndex = New Collection()
        Dim Row As Integer

        LVComp.Rows.Clear()
        For i = 0 To tempTable.Rows.Count - 1
            ' In fetch mode, cell values come from the database model data.
            If (oFetchAccessory = True) Then

                Dim pTable = dataComponent.GetModelData(tempTable.Rows(i)("ComponentTypeID").ToString, tempTable.Rows(i)("ModelCode").ToString, CurntUnitType, False)
                Row = LVComp.Rows.Add
                LVComp.Rows(Row).Cells("Quantity").Value = tempTable.Rows(i)("Qty").ToString
                For j = 0 To LVComp.Columns.Count - 1
                    If (LVComp.Columns(j).Name = "Quantity" Or LVComp.Columns(j).Name = "Included") Then
                        Continue For
                    End If
                    If (pTable.Columns.Contains(LVComp.Columns(j).Name)) Then
                        LVComp.Rows(Row).Cells(LVComp.Columns(j).Name).Value = pTable.Rows(0)(LVComp.Columns(j).Name).ToString
                    End If
                Next
                Dim propPresent As Integer = 0
                ' A row is pre-ticked only if the existing list holds at least Qty accessories of
                ' that model code. With Qty 2, one existing copy leaves it unticked, while two
                ' copies tick it.
                For Each existingAccessory As Accessory In oldAccessories
                    If (existingAccessory.ModelData.Item("ModelCode").Value = tempTable.Rows(i)("ModelCode").ToString()) Then

                        propPresent = propPresent + 1
                    End If
                Next
                If propPresent <> 0 And propPresent >= CDbl(tempTable.Rows(i)("Qty").ToString()) Then
                    LVComp.Rows(Row).Cells("Included").Value = True
                    CheckedRowIndex.Add(tempTable.Rows(i)("ModelCode").ToString(), CStr(Row))

                Else
                    LVComp.Rows(Row).Cells("Included").Value = False

                End If

            Else
                ' In non-fetch mode, values come from the first existing accessory with the same
                ' model code. If none matches, a blank Accessory is used. Every row is then ticked
                ' and recorded.
                Dim accessoriesData As Accessory = New Accessory()
                For Each existingAccessory As Accessory In oldAccessories
                    If (existingAccessory.ModelData.Item("ModelCode").Value.ToString() = tempTable.Rows(i)("ModelCode").ToString()) Then
                        accessoriesData = existingAccessory
                        Exit For
                    End If
                Next
                Row = LVComp.Rows.Add
                LVComp.Rows(Row).Cells("Quantity").Value = tempTable.Rows(i)("Qty").ToString
                For j = 0 To LVComp.Columns.Count - 1
                    If (LVComp.Columns(j).Name = "Quantity" Or LVComp.Columns(j).Name = "Included") Then
                        Continue For
                    End If
                    If (accessoriesData.ModelData.PropertyExists(LVComp.Columns(j).Name)) Then
                        LVComp.Rows(Row).Cells(LVComp.Columns(j).Name).Value = accessoriesData.ModelData.Item(LVComp.Columns(j).Name).Value.ToString()
                    End If
                Next
                LVComp.Rows(Row).Cells("Included").Value = True
                CheckedRowIndex.Add(tempTable.Rows(i)("ModelCode").ToString(), CStr(Row))
            End If
            LVComp.Rows(Row).Selected = False
            ' Indexing by i works because the rows were cleared and one row is added per table
            ' row, so i equals Row.
            LVComp.Rows(i).Cells("Description").Tag = dataComponent.GetCompTypeFromCompTypeID(tempTable.Rows(i)("ComponentTypeID").ToString)

        Next

    End Sub

    ''' <summary>
    ''' Add New saves like Save but closes with Ignore, which SelectLinkedAccessories maps to
    ''' "AddNew".
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddNew.Click
        SaveSymbolAccessoryXML()
        Me.DialogResult = DialogResult.Ignore
        Me.Close()
    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Function GetAddedAccessory() As Accessories
        Return oNewAccessory
    End Function
    ''' <summary>
    ''' This returns the field of this instance. SaveSymbolAccessoryXML fills the field on the
    ''' dialog instance it runs on.
    ''' </summary>
    Function GetDeletedAccessories() As Collection
        Return oDeletedAccessory
    End Function

    Private Sub FLinkedAccessories_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' OK and Ignore have already saved through their buttons. Any other close in non-fetch
        ' mode unticks every row before saving, so every pre-ticked row is reported as deleted.
        If (DialogResult = Windows.Forms.DialogResult.OK) Then

        ElseIf (DialogResult = Windows.Forms.DialogResult.Ignore) Then
        Else
            If (oFetchAccessory = False) Then
                For index As Integer = 0 To LVComp.Rows.Count - 1
                    LVComp.Rows(index).Cells("Included").Value = False
                Next
                SaveSymbolAccessoryXML()
            End If
        End If

    End Sub

    Private Sub FLinkedAccessories_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Add New is only offered in fetch mode.
        BtnAddNew.Visible = oFetchAccessory
        If Not oAccessoryTable Is Nothing Then
            PopulateCompList(oAccessoryTable)
        End If

        Dim bIsAllPropertyBlank As Boolean = True
        ' Columns from the last down to index 3 are hidden when every cell is empty or Nothing.
        ' Collection positions 0 to 2 always stay visible.
        For Col As Integer = LVComp.Columns.Count - 1 To 3 Step -1
            bIsAllPropertyBlank = True
            For Row As Integer = 0 To LVComp.Rows.Count - 1
                If ((Not LVComp.Rows(Row).Cells(Col).Value Is Nothing) AndAlso (Not LVComp.Rows(Row).Cells(Col).Value.ToString() = String.Empty)) Then
                    bIsAllPropertyBlank = False
                    Exit For
                End If
            Next
            If (bIsAllPropertyBlank = True) Then
                LVComp.Columns(Col).Visible = False
            End If
        Next
    End Sub

    Private Sub FLinkedAccessories_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed


    End Sub

    ''' <summary>
    ''' Runs when the form is first displayed, after Load has filled the grid and hidden empty
    ''' columns.
    ''' </summary>
    Private Sub FLinkedAccessories_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
