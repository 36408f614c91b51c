' Builds the factory-default list formats and drives the part-list page of the lists settings
' control. CreateHyDrawDefaultListSettings fills one "HyDraw default" format each for the parts,
' ports, hose assembly, nets, actuation and design note lists and registers them in
' ListSettings.Lists. It then hands off to separate builders for the pipe/tube and hose connector
' lists. PopulatePartListTreeNodes shows the stored part-list formats as tree nodes and checks the
' default one. The AfterCheck handler keeps one checked format per list, refills the grid and
' records the default, while PopulatePartsListSettingsValues copies a format's columns and options
' into the grid and option controls.
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports HyDrawControls
Imports RenneRo

Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Creates the default format for six lists by the same pattern: fill a Columns array, set the
    ''' display options on a Formats object, add it to a ListFormats whose ListName is the key later
    ''' passed to ListSettings.Lists(...), and register that with AddFormats.
    ''' </summary>
    Private Sub CreateHyDrawDefaultListSettings()
        Dim columnSetting As Columns
        Dim colSettings As Columns()
        Dim oListFormats As ListFormats = New ListFormats
        Dim oFormat As Formats = New Formats


        'Part List
        ReDim colSettings(4)
        ' A fresh Columns object is created before each column is filled, so every array slot
        ' holds its own object even though one variable is reused.
        columnSetting = New Columns
        columnSetting.InternalName = "ItemID"
        columnSetting.Name = resManager.GetString("ItemID")
        ' The stored alignment is the localized text for the "Left" resource, and the grid later
        ' passes that same text back to resManager as a key.
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        ' Each column keeps a width per unit system, set independently rather than converted: 1
        ' inch here pairs with 25 mm, not 25.4.
        columnSetting.ColWidthIN = 1
        columnSetting.ColWidthMM = 25
        colSettings(0) = columnSetting
        columnSetting = Nothing
        columnSetting = New Columns
        columnSetting.InternalName = "Quantity"
        columnSetting.Name = resManager.GetString("Quantity")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 0.75
        columnSetting.ColWidthMM = 20
        colSettings(1) = columnSetting
        columnSetting = Nothing
        columnSetting = New Columns
        columnSetting.InternalName = "ModelCode"
        columnSetting.Name = resManager.GetString("ModelCode")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1.5
        columnSetting.ColWidthMM = 40
        colSettings(2) = columnSetting
        columnSetting = Nothing
        columnSetting = New Columns
        columnSetting.InternalName = "Description"
        columnSetting.Name = resManager.GetString("Description")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 2
        columnSetting.ColWidthMM = 50
        colSettings(3) = columnSetting
        columnSetting = Nothing
        columnSetting = New Columns
        columnSetting.InternalName = "Manufacturer"
        columnSetting.Name = resManager.GetString("Manufacturer")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 2
        columnSetting.ColWidthMM = 45
        colSettings(4) = columnSetting
        columnSetting = Nothing
        ' Assign Formats
        oFormat.Name = "HyDraw default" 'Do not need to localize this
        oFormat.HeaderUnit = True
        oFormat.UpperCase = True
        ' Text height is also kept per unit, 0.1 inch and 2.5 mm, and the grid page picks one by
        ' the current unit setting.
        oFormat.TextSizeInch = 0.1
        oFormat.TextSizeMM = 2.5
        oFormat.Heading = "Above"
        oFormat.Ascending = True
        oFormat.TemplatePath = ""
        ' Start row and column are held as strings, not numbers.
        oFormat.StartRow = "1"
        oFormat.StartColumn = "1"

        ' The columns array becomes part of the format before the format is added to its list.
        oFormat.Columns = colSettings
        oListFormats.AddFormat(oFormat)
        oListFormats.DefaultFormat = "HyDraw default" 'Do not need to localize this
        oListFormats.ListName = "PartsList"
        ' Registration is keyed by ListName, so "PartsList" is the exact key read back by
        ' ListSettings.Lists("PartsList") in the tree and grid code.
        ListSettings.Lists.AddFormats(oListFormats)

        colSettings = Nothing

        ' end part list


        'ports list
        Dim colSettings1(3) As Columns
        ' New ListFormats and Formats objects are created per list so the ports defaults don't
        ' touch the parts list objects already registered.
        oListFormats = New ListFormats
        oFormat = New Formats

        columnSetting = New Columns
        columnSetting.InternalName = "ItemID"
        columnSetting.Name = resManager.GetString("ItemID")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1
        columnSetting.ColWidthMM = 25
        colSettings1(0) = columnSetting
        columnSetting = Nothing
        columnSetting = New Columns
        columnSetting.InternalName = "PortType"
        columnSetting.Name = resManager.GetString("PortType")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1.25
        columnSetting.ColWidthMM = 30
        colSettings1(1) = columnSetting
        columnSetting = Nothing

        columnSetting = New Columns
        columnSetting.InternalName = "Description"
        columnSetting.Name = resManager.GetString("Description")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 2
        columnSetting.ColWidthMM = 50
        colSettings1(2) = columnSetting
        columnSetting = Nothing

        columnSetting = New Columns
        columnSetting.InternalName = "PortSize"
        columnSetting.Name = resManager.GetString("PortSize")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1.25
        columnSetting.ColWidthMM = 30
        colSettings1(3) = columnSetting
        columnSetting = Nothing


        ' Assign Formats
        oFormat.Name = "HyDraw default" 'Do not need to localize this
        oFormat.HeaderUnit = True
        oFormat.UpperCase = True
        oFormat.TextSizeInch = 0.1
        oFormat.TextSizeMM = 2.5
        oFormat.Heading = "Above"
        oFormat.Ascending = True
        oFormat.TemplatePath = ""
        oFormat.StartRow = "1"
        oFormat.StartColumn = "1"
        oFormat.Columns = colSettings1
        oListFormats.AddFormat(oFormat)
        oListFormats.DefaultFormat = "HyDraw default" 'Do not need to localize this
        oListFormats.ListName = "PortsList"
        ListSettings.Lists.AddFormats(oListFormats)

        colSettings1 = Nothing

        'end ports list

        ' Hose Assembly List
        oListFormats = New ListFormats
        oFormat = New Formats


        ' Upper bound 2 gives the hose assembly list three columns: hose ID, quantity and
        ' description.
        Dim colSettings2(2) As Columns


        columnSetting = New Columns
        columnSetting.InternalName = "HoseID"
        columnSetting.Name = resManager.GetString("HoseID")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1
        columnSetting.ColWidthMM = 25
        colSettings2(0) = columnSetting
        columnSetting = Nothing
        columnSetting = New Columns
        columnSetting.InternalName = "Quantity"
        columnSetting.Name = resManager.GetString("Quantity")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 0.75

        columnSetting.ColWidthMM = 20
        colSettings2(1) = columnSetting
        columnSetting = Nothing

        columnSetting = New Columns
        columnSetting.InternalName = "Description"
        columnSetting.Name = resManager.GetString("Description")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 2
        columnSetting.ColWidthMM = 50
        colSettings2(2) = columnSetting
        columnSetting = Nothing

        ' Assign Formats
        oFormat.Name = "HyDraw default" 'Do not need to localize this
        oFormat.HeaderUnit = True
        oFormat.UpperCase = True
        oFormat.TextSizeInch = 0.1
        oFormat.TextSizeMM = 2.5
        oFormat.Heading = "Above"
        oFormat.Ascending = True
        oFormat.TemplatePath = ""
        ' Unlike the other lists built here, the hose assembly default leaves start row and start
        ' column empty.
        oFormat.StartRow = ""
        oFormat.StartColumn = ""
        oFormat.Columns = colSettings2
        oListFormats.AddFormat(oFormat)
        oListFormats.DefaultFormat = "HyDraw default" 'Do not need to localize this
        oListFormats.ListName = "HoseAssemblyList"
        ListSettings.Lists.AddFormats(oListFormats)

        colSettings2 = Nothing

        'end hoseassemblylist


        ' NetsList
        oListFormats = New ListFormats
        oFormat = New Formats


        ' Three columns for the nets list: name, list and pressure.
        Dim colSettings3(2) As Columns


        columnSetting = New Columns
        columnSetting.InternalName = "NetName"
        columnSetting.Name = resManager.GetString("NetName")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1
        columnSetting.ColWidthMM = 25
        colSettings3(0) = columnSetting
        columnSetting = Nothing
        columnSetting = New Columns
        columnSetting.InternalName = "NetList"
        columnSetting.Name = resManager.GetString("NetList")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 2
        columnSetting.ColWidthMM = 50
        colSettings3(1) = columnSetting
        columnSetting = Nothing

        columnSetting = New Columns
        columnSetting.InternalName = "NetPressure"
        columnSetting.Name = resManager.GetString("NetPressure")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1.6
        columnSetting.ColWidthMM = 40
        colSettings3(2) = columnSetting
        columnSetting = Nothing

        ' Assign Formats
        oFormat.Name = "HyDraw default" 'Do not need to localize this
        oFormat.HeaderUnit = True
        oFormat.UpperCase = True
        oFormat.TextSizeInch = 0.1
        oFormat.TextSizeMM = 2.5
        oFormat.Heading = "Above"
        oFormat.Ascending = True
        oFormat.TemplatePath = ""
        oFormat.StartRow = "1"
        oFormat.StartColumn = "1"
        oFormat.Columns = colSettings3
        oListFormats.AddFormat(oFormat)
        oListFormats.DefaultFormat = "HyDraw default" 'Do not need to localize this
        oListFormats.ListName = "NetsList"
        ListSettings.Lists.AddFormats(oListFormats)

        colSettings3 = Nothing

        'end NetsList


        ' Actuation List
        oListFormats = New ListFormats
        oFormat = New Formats

        ' Upper bound 1 gives the actuation list two columns.
        Dim colSettings4(1) As Columns


        columnSetting = New Columns
        columnSetting.InternalName = "SolenoidID"
        columnSetting.Name = resManager.GetString("SolenoidID")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1
        columnSetting.ColWidthMM = 25
        colSettings4(0) = columnSetting
        columnSetting = Nothing

        columnSetting = New Columns
        columnSetting.InternalName = "Function"
        columnSetting.Name = resManager.GetString("Function")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1.25
        columnSetting.ColWidthMM = 30
        colSettings4(1) = columnSetting
        columnSetting = Nothing

        ' Assign Formats
        oFormat.Name = "HyDraw default" 'Do not need to localize this
        oFormat.HeaderUnit = True
        oFormat.UpperCase = True
        oFormat.TextSizeInch = 0.1
        oFormat.TextSizeMM = 2.5
        oFormat.Heading = "Above"
        oFormat.Ascending = True
        oFormat.TemplatePath = ""
        oFormat.StartRow = "1"
        oFormat.StartColumn = "1"

        oFormat.Columns = colSettings4
        oListFormats.AddFormat(oFormat)
        oListFormats.DefaultFormat = "HyDraw default" 'Do not need to localize this
        oListFormats.ListName = "ActuationList"
        ListSettings.Lists.AddFormats(oListFormats)

        colSettings4 = Nothing
        'end Actuation

        ' DesignList
        oListFormats = New ListFormats
        oFormat = New Formats

        ' Two columns for the design note list: item ID and note.
        Dim colSettings5(1) As Columns


        columnSetting = New Columns
        columnSetting.InternalName = "ItemID"
        columnSetting.Name = resManager.GetString("ItemID")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1
        columnSetting.ColWidthMM = 25
        colSettings5(0) = columnSetting
        columnSetting = Nothing

        columnSetting = New Columns
        columnSetting.InternalName = "DesignNote"
        columnSetting.Name = resManager.GetString("DesignNote")
        columnSetting.ColAlignment = resManager.GetString("Left")
        columnSetting.IsDesignProperty = False
        columnSetting.ColWidthIN = 1.25
        columnSetting.ColWidthMM = 30
        colSettings5(1) = columnSetting
        columnSetting = Nothing

        ' Assign Formats
        oFormat.Name = "HyDraw default"
        ' In this block the columns, AddFormat call and DefaultFormat come before the display
        ' options, which are then set on the same oFormat object.
        oFormat.Columns = colSettings5
        oListFormats.AddFormat(oFormat)
        oListFormats.DefaultFormat = "HyDraw default"

        oFormat.HeaderUnit = True

        oFormat.UpperCase = True
        oFormat.TextSizeInch = 0.1
        oFormat.TextSizeMM = 2.5
        oFormat.Heading = "Above"
        oFormat.Ascending = True
        oFormat.TemplatePath = ""

        oFormat.StartRow = "1"
        oFormat.StartColumn = "1"
        ' The list is registered as "DesignNote", the same key the tree handler uses for its
        ' Select Case branch and for ListSettings.Lists lookups.
        oListFormats.ListName = "DesignNote" 'Do not need to localize this

        ListSettings.Lists.AddFormats(oListFormats)
        colSettings5 = Nothing

        ' we need to create default for pipe and tube list settings and hose connector list settings
        CreatePipe_TubeHyDrawDefault()
        CreateHoseConnectorHyDrawDefault()
    End Sub


    ''' <summary>
    ''' Makes the format nodes under each list behave like radio buttons: checking one unchecks its
    ''' siblings, refreshes the settings page for that format and stores its name as the list's
    ''' default.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) _
        Handles TreeViewListsNode.AfterCheck
        ' Unchecking siblings below raises AfterCheck again with Checked False; this test makes
        ' those nested events do nothing, so only the user's own check runs the branch.
        If e.Node.Checked Then
            ' The branch is chosen by the immediate parent's name; pipe/tube and hose connector
            ' formats sit one level deeper under "ConnectorList", yet their parents are still
            ' named "PipeAndTubeList" and "HoseConnectorList".
            Select Case e.Node.Parent.Name
                Case "PartsList"
                    ' Every sibling except the node just checked is cleared, comparing by node
                    ' Name, which is the format name with spaces removed.
                    For index = 0 To TreeViewListsNode.Nodes("PartsList").Nodes.Count - 1

                        If e.Node.Checked Then

                            If TreeViewListsNode.Nodes("PartsList").Nodes(index).Name <> e.Node.Name Then

                                TreeViewListsNode.Nodes("PartsList").Nodes(index).Checked = False
                            End If
                        End If
                    Next
                    ' The node's index doubles as the index into the list's Format array, so the
                    ' grid is filled from the matching format.
                    PopulatePartsListSettingsValues(e.Node.Index)

                    ' After the siblings are cleared only one node is still checked; its index
                    ' picks the format whose name becomes DefaultFormat. This relies on tree order
                    ' matching Format array order, which PopulatePartListTreeNodes keeps by adding
                    ' nodes in array order.
                    For index = 0 To TreeViewListsNode.Nodes("PartsList").Nodes.Count - 1
                        If TreeViewListsNode.Nodes("PartsList").Nodes(index).Checked Then _
                            ListSettings.Lists("PartsList").DefaultFormat = ListSettings.Lists("PartsList").Format(
                                index).Name
                    Next
                Case "PortsList"
                    For index = 0 To TreeViewListsNode.Nodes("PortsList").Nodes.Count - 1

                        If e.Node.Checked Then

                            If TreeViewListsNode.Nodes("PortsList").Nodes(index).Name <> e.Node.Name Then

                                TreeViewListsNode.Nodes("PortsList").Nodes(index).Checked = False
                            End If
                        End If
                    Next
                    PopulatePortsListSettingsValues(e.Node.Index)

                    For index = 0 To TreeViewListsNode.Nodes("PortsList").Nodes.Count - 1
                        If TreeViewListsNode.Nodes("PortsList").Nodes(index).Checked Then _
                            ListSettings.Lists("PortsList").DefaultFormat = ListSettings.Lists("PortsList").Format(
                                index).Name
                    Next
                Case "HoseAssemblyList"
                    For index = 0 To TreeViewListsNode.Nodes("HoseAssemblyList").Nodes.Count - 1

                        If e.Node.Checked Then

                            If TreeViewListsNode.Nodes("HoseAssemblyList").Nodes(index).Name <> e.Node.Name Then

                                TreeViewListsNode.Nodes("HoseAssemblyList").Nodes(index).Checked = False
                            End If
                        End If
                    Next
                    PopulateHoseAssemblyListSettingsValues(e.Node.Index)

                    For index = 0 To TreeViewListsNode.Nodes("HoseAssemblyList").Nodes.Count - 1
                        If TreeViewListsNode.Nodes("HoseAssemblyList").Nodes(index).Checked Then _
                            ListSettings.Lists("HoseAssemblyList").DefaultFormat = ListSettings.Lists("HoseAssemblyList") _
                                .Format(index).Name
                    Next
                Case "NetsList"
                    For index = 0 To TreeViewListsNode.Nodes("NetsList").Nodes.Count - 1

                        If e.Node.Checked Then

                            If TreeViewListsNode.Nodes("NetsList").Nodes(index).Name <> e.Node.Name Then

                                TreeViewListsNode.Nodes("NetsList").Nodes(index).Checked = False
                            End If
                        End If
                    Next
                    PopulateNetsListSettingsValues(e.Node.Index)

                    For index = 0 To TreeViewListsNode.Nodes("NetsList").Nodes.Count - 1
                        If TreeViewListsNode.Nodes("NetsList").Nodes(index).Checked Then _
                            ListSettings.Lists("NetsList").DefaultFormat = ListSettings.Lists("NetsList").Format(
                                index).Name
                    Next

                Case "ActuationList"
                    For index = 0 To TreeViewListsNode.Nodes("ActuationList").Nodes.Count - 1

                        If e.Node.Checked Then

                            If TreeViewListsNode.Nodes("ActuationList").Nodes(index).Name <> e.Node.Name Then

                                TreeViewListsNode.Nodes("ActuationList").Nodes(index).Checked = False
                            End If
                        End If
                    Next
                    PopulateActuationListSettingsValues(e.Node.Index)

                    For index = 0 To TreeViewListsNode.Nodes("ActuationList").Nodes.Count - 1
                        If TreeViewListsNode.Nodes("ActuationList").Nodes(index).Checked Then _
                            ListSettings.Lists("ActuationList").DefaultFormat = ListSettings.Lists("ActuationList").Format(
                                index).Name
                    Next
                Case "DesignNote"
                    For index = 0 To TreeViewListsNode.Nodes("DesignNote").Nodes.Count - 1

                        If e.Node.Checked Then

                            If TreeViewListsNode.Nodes("DesignNote").Nodes(index).Name <> e.Node.Name Then

                                TreeViewListsNode.Nodes("DesignNote").Nodes(index).Checked = False
                            End If
                        End If
                    Next
                    PopulateDesignsListSettingsValues(e.Node.Index)

                    For index = 0 To TreeViewListsNode.Nodes("DesignNote").Nodes.Count - 1
                        If TreeViewListsNode.Nodes("DesignNote").Nodes(index).Checked Then _
                            ListSettings.Lists("DesignNote").DefaultFormat = ListSettings.Lists("DesignNote").Format(index).
                                Name
                    Next
                Case "PipeAndTubeList"
                    ' Connector lists are reached through the "ConnectorList" node first, since
                    ' their format nodes are two levels below the tree root.
                    For index = 0 To TreeViewListsNode.Nodes("ConnectorList").Nodes("PipeAndTubeList").Nodes.Count - 1

                        If e.Node.Checked Then

                            If TreeViewListsNode.Nodes("ConnectorList").Nodes("PipeAndTubeList").Nodes(index).Name <> _
                                e.Node.Name Then

                                TreeViewListsNode.Nodes("ConnectorList").Nodes("PipeAndTubeList").Nodes(index).Checked = False
                            End If
                        End If
                    Next
                    PopulatePipe_TubeListSettingsValues(e.Node.Index)

                    For index = 0 To TreeViewListsNode.Nodes("ConnectorList").Nodes("PipeAndTubeList").Nodes.Count - 1
                        ' Same default-format step as the other lists, reading the nested node
                        ' collection and the "PipeAndTubeList" entry in ListSettings.
                        If TreeViewListsNode.Nodes("ConnectorList").Nodes("PipeAndTubeList").Nodes(index).Checked Then _
                            ListSettings.Lists("PipeAndTubeList").DefaultFormat = _
                                ListSettings.Lists("PipeAndTubeList").Format(
                                    index).
                                Name
                    Next

                Case "HoseConnectorList"
                    For index = 0 To TreeViewListsNode.Nodes("ConnectorList").Nodes("HoseConnectorList").Nodes.Count - 1

                        If e.Node.Checked Then

                            If TreeViewListsNode.Nodes("ConnectorList").Nodes("HoseConnectorList").Nodes(index).Name <> _
                                e.Node.Name Then

                                TreeViewListsNode.Nodes("ConnectorList").Nodes("HoseConnectorList").Nodes(index).Checked = False
                            End If
                        End If
                    Next
                    PopulateHoseConnectorListSettingsValues(e.Node.Index)

                    For index = 0 To TreeViewListsNode.Nodes("ConnectorList").Nodes("HoseConnectorList").Nodes.Count - 1
                        If TreeViewListsNode.Nodes("ConnectorList").Nodes("HoseConnectorList").Nodes(index).Checked Then _
                            ListSettings.Lists("HoseConnectorList").DefaultFormat = _
                                ListSettings.Lists("HoseConnectorList").Format(
                                    index).
                                Name
                    Next
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Loads one part-list format, chosen by its position in the Format array, into the grid and
    ''' the option controls; nothing happens when that slot holds Nothing.
    ''' </summary>
    Private Sub PopulatePartsListSettingsValues(oNodeIndex As Integer)
        Dim unit As HyDrawCAD2021_Utility.Settings.EnumUnitType
        ' The unit flag decides which stored width and text size are shown: imperial reads the
        ' inch values, metric the millimetre ones.
        If Not oMetric Then
            unit = Settings.EnumUnitType.kImperial
        Else
            unit = Settings.EnumUnitType.kMetric
        End If
        Dim oFormat As Formats = ListSettings.Lists("PartsList").Format(oNodeIndex)
        If Not oFormat Is Nothing Then
            ' The grid's Tag keeps the format index, so other code on this page can tell which
            ' format the grid shows.
            PartListDataGridColumnView.Tag = oNodeIndex
            PartListGroup.Text = resManager.GetString("PartsList") & " : " & oFormat.Name
            Dim colSetting As Columns() = oFormat.Columns
            ' Rows are cleared first so a format with fewer columns doesn't leave rows from the
            ' previous one.
            PartListDataGridColumnView.Rows.Clear()
            Dim index As Integer
            Dim rowIndex As Integer
            For index = 0 To colSetting.Length - 1
                Dim propertyDisplayName As String = String.Empty
                ' Columns with an empty internal name get no row, so the row count can be lower
                ' than the array length.
                If Not colSetting(index).InternalName = String.Empty Then
                    ' A grid column is added only when the grid has none; once the grid has
                    ' columns, this code adds no more.
                    If PartListDataGridColumnView.Columns.Count = 0 Then
                        PartListDataGridColumnView.Columns.Add(colSetting(index).InternalName.ToString(),
                                                               colSetting(index).Name)
                    End If
                    ' Rows.Add returns the new row's index, which the cell writes below use.
                    rowIndex = PartListDataGridColumnView.Rows.Add()
                    ' The display name comes from the component data object, through a
                    ' design-property lookup when the column is flagged as one and a plain
                    ' property lookup otherwise.
                    If colSetting(index).IsDesignProperty = False Then
                        propertyDisplayName =
                            CommonFunc.GetComponentDataObject().
                                GetPropertyDisplayname(colSetting(index).InternalName)
                    Else
                        propertyDisplayName =
                            CommonFunc.GetComponentDataObject().
                                GetDesignPropertyDisplayName(colSetting(index).InternalName)

                    End If
                    ' In Visual Basic a Nothing string equals String.Empty, so a missing display
                    ' name falls back to the internal name; either way the cell Tag keeps the
                    ' internal name for later use.
                    If propertyDisplayName = String.Empty Then
                        PartListDataGridColumnView.Rows(rowIndex).Cells(0).Tag = colSetting(index).InternalName
                        PartListDataGridColumnView.Rows(rowIndex).Cells(0).Value = colSetting(index).InternalName
                    Else
                        PartListDataGridColumnView.Rows(rowIndex).Cells(0).Tag = colSetting(index).InternalName
                        PartListDataGridColumnView.Rows(rowIndex).Cells(0).Value = propertyDisplayName
                    End If
                    ' The heading cell shows the column's stored header name in both branches.
                    If propertyDisplayName = String.Empty Then
                        PartListDataGridColumnView.Rows(rowIndex).Cells(1).Tag = colSetting(index).Name
                        PartListDataGridColumnView.Rows(rowIndex).Cells(1).Value = colSetting(index).Name
                    Else
                        PartListDataGridColumnView.Rows(rowIndex).Cells(1).Tag = colSetting(index).Name
                        PartListDataGridColumnView.Rows(rowIndex).Cells(1).Value = colSetting(index).Name
                    End If
                    ' The alignment text is looked up again as a resource key; when resManager has
                    ' no entry the lookup returns Nothing, which counts as empty, and the raw
                    ' stored text is shown instead.
                    If Not resManager.GetString(colSetting(index).ColAlignment) = String.Empty Then
                        PartListDataGridColumnView.Rows(rowIndex).Cells(2).Value =
                            resManager.GetString(colSetting(index).ColAlignment)
                    Else
                        PartListDataGridColumnView.Rows(rowIndex).Cells(2).Value = colSetting(index).ColAlignment
                    End If
                    ' Width is read in the unit chosen above, so with imperial units the ItemID
                    ' default shows 1, and with metric it shows 25.
                    PartListDataGridColumnView.Rows(rowIndex).Cells(3).Value = colSetting(index).GetWidthinCurrentUnit(
                        unit)
                    ' The displayed width is also copied into the cell's Tag, keeping the value as
                    ' it was when the format was loaded.
                    PartListDataGridColumnView.Rows(rowIndex).Cells(3).Tag =
                        PartListDataGridColumnView.Rows(rowIndex).Cells(
                            3).Value

                End If
            Next
            ' Adding a column is allowed once a format is loaded.
            PartListAddNewBtn.Enabled = True

            ' The selection handler is run directly with Nothing for both arguments, so it must
            ' not use sender or e.
            PartListDataGridColumnView_SelectionChanged(Nothing, Nothing)

            ' Header unit and property unit are two radio buttons, so setting one checked clears
            ' the other.
            If oFormat.HeaderUnit = True Then
                rBtnPartListHeaderUnit.Checked = True
            Else
                rBtnPartListPropertyUnit.Checked = True
            End If
            If oFormat.UpperCase = True Then
                PartListChkUpperCase.Checked = True
            Else
                PartListChkUpperCase.Checked = False
            End If
            ' Text size follows the same unit choice as the widths: 0.1 for imperial or 2.5 for
            ' metric with the defaults.
            If unit = Settings.EnumUnitType.kImperial Then
                PartListTextSize.Value = oFormat.TextSizeInch
            Else
                PartListTextSize.Value = oFormat.TextSizeMM
            End If
            ' "Above" and "Below" get matching tags and images; any other value, including empty,
            ' is shown as "NoHeader".
            If oFormat.Heading = "Above" Then
                HeadingCtlPart.BtnHeading.Tag = "Above"
                HeadingCtlPart.BtnHeading.Image = My.Resources.HeaderUp
            ElseIf oFormat.Heading = "Below" Then
                HeadingCtlPart.BtnHeading.Tag = "Below"
                HeadingCtlPart.BtnHeading.Image = My.Resources.HeaderDown
            Else
                HeadingCtlPart.BtnHeading.Tag = "NoHeader"
                HeadingCtlPart.BtnHeading.Image = My.Resources.NoHeader
            End If

            If oFormat.Ascending = True Then
                rBtnPartListAscending.Checked = True
            Else
                rbtnPartListDescending.Checked = True
            End If
            ' The delete button is enabled only when a template path is stored; an empty path
            ' clears the text box and disables it.
            If Not oFormat.TemplatePath = "" Then
                PartListExcelPathTxt.Text = oFormat.TemplatePath

                BtnDeletePath.Enabled = True
            Else
                PartListExcelPathTxt.Text = ""
                BtnDeletePath.Enabled = False
            End If

            ' Start row and column are shown as stored, so an empty string gives an empty box.
            PartListStartRowTxt.Text = oFormat.StartRow
            PartListStartColTxt.Text = oFormat.StartColumn

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the part-list format nodes from ListSettings and checks the one named as default,
    ''' resetting the grid first.
    ''' </summary>
    Public Sub PopulatePartListTreeNodes()
        TreeViewListsNode.Nodes("PartsList").Nodes.Clear()
        PartListDataGridColumnView.Rows.Clear()
        PartListDataGridColumnView.Enabled = True
        Dim defaultFormat As String = ListSettings.Lists("PartsList").DefaultFormat
        ' Nodes are added in Format array order, so node i matches Format(i), which the AfterCheck
        ' handler and PopulatePartsListSettingsValues depend on.
        Dim vFormats As Formats() = ListSettings.Lists("PartsList").Format
        For i = 0 To vFormats.Length - 1
            ' The node key is the format name without spaces and the text is the full name:
            ' "HyDraw default" gets key "HyDrawdefault" and shows as "HyDraw default".
            TreeViewListsNode.Nodes("PartsList").Nodes.Add(vFormats(i).Name.Replace(" ", ""), vFormats(i).Name)
            ' Matching ignores case, so a default stored as "hydraw default" still checks the
            ' "HyDraw default" node; setting Checked raises AfterCheck, which fills the grid for
            ' that format.
            If defaultFormat.ToUpperInvariant = vFormats(i).Name.ToUpperInvariant Then
                TreeViewListsNode.Nodes("PartsList").Nodes(i).Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Starts editing the clicked cell at once with its contents selected, so a single click is
    ''' enough to edit.
    ''' </summary>
    Private Sub PartListDataGridColumnView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) _
        Handles PartListDataGridColumnView.CellMouseClick
        ' Clicks on the column header carry a row index of -1 and are ignored.
        If Not e.RowIndex < 0 Then

            PartListDataGridColumnView.BeginEdit(True)
        End If
    End Sub
End Class
