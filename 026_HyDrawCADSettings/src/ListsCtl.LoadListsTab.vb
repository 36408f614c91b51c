' Builds the Lists tab of the settings control: it localizes the tree of list types, puts an
' alignment combo column into each column grid, reads the list settings from an XML file and fills
' the tree with each list's formats. LoadListsTab fixes the order of these steps. The alignment
' columns must exist before their minimum widths are set, and the tree must be filled before a
' default format node can be selected. Clicking a tree node shows the group box for that list type
' and enables format editing only below the root level. When the settings lack the pipe/tube or
' hose connector list, a four-column default format is built for it in code.
Imports HyDrawCAD2021_Utility
Imports RenneRo
Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Shared, so every instance of the control uses the same resource manager; if it is Nothing,
    ''' the first call in LoadListsTab throws and the whole tab load ends in the message box.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager

    ''' <summary>
    ''' Any exception aborts the remaining steps and is shown in a message box. An early failure can therefore
    ''' leave the grids without their alignment combo or minimum widths.
    ''' </summary>
    Public Sub LoadListsTab()
        Try
            resManager.UpdateContexControls(ContextMenuFolder)
            ' Most nodes use their own Name as the resource key. NetsList, ActuationList and the
            ' two connector children use other keys, so renaming a node means checking which key
            ' it is looked up by.
            TreeViewListsNode.Nodes.Item("PartsList").Text = resManager.GetString(TreeViewListsNode.Nodes("PartsList").Name)
            TreeViewListsNode.Nodes.Item("PortsList").Text = resManager.GetString(TreeViewListsNode.Nodes("PortsList").Name)
            TreeViewListsNode.Nodes.Item("HoseAssemblyList").Text = resManager.GetString(TreeViewListsNode.Nodes("HoseAssemblyList").Name)
            TreeViewListsNode.Nodes.Item("NetsList").Text = resManager.GetString("NetList")
            TreeViewListsNode.Nodes.Item("ActuationList").Text = resManager.GetString("ActuationChart")
            TreeViewListsNode.Nodes.Item("DesignNote").Text = resManager.GetString(TreeViewListsNode.Nodes("DesignNote").Name)
            TreeViewListsNode.Nodes.Item("ConnectorList").Text = resManager.GetString(TreeViewListsNode.Nodes("ConnectorList").Name)
            TreeViewListsNode.Nodes.Item("ConnectorList").Nodes.Item("PipeAndTubeList").Text = resManager.GetString("PipeANDTubeNodeText")
            TreeViewListsNode.Nodes.Item("ConnectorList").Nodes.Item("HoseConnectorList").Text = resManager.GetString("HoseConnector")
            SetToolTip()
            ' The order matters: the alignment columns replace column 2 of each grid before the
            ' minimum widths below are set, and the settings must be read before the default
            ' format node can be selected.
            LoadListAlignMentData()
            ReadListSettingsFile()
            TreeViewListsNode.Nodes("PartsList").Expand()
            HoseConnectorListGroup.Visible = False
            ' Needs ListSettings to hold a PartsList entry, or this throws into the Catch below.
            ' If no child node has the DefaultFormat name, the key lookup gives Nothing and the
            ' tree is left with no selection.
            TreeViewListsNode.SelectedNode = TreeViewListsNode.Nodes("PartsList").Nodes(ListSettings.Lists("PartsList").DefaultFormat)
            ' Column 2 is the combo column just inserted by LoadListAlignMentData, so these widths
            ' must be set after it; setting them earlier would be lost with the removed column.
            ' The pipe/tube and hose connector grids keep the new column's default minimum.
            PartListDataGridColumnView.Columns(2).MinimumWidth = 40
            HoseAssemblyListDataGridView.Columns(2).MinimumWidth = 40
            NetListDataGridView.Columns(2).MinimumWidth = 40
            ActuationDataGridView.Columns(2).MinimumWidth = 40
            PortListDataGridView.Columns(2).MinimumWidth = 40
            DesignListDataGridView.Columns(2).MinimumWidth = 40
            HeadingCtlPipe_Tube.ScaleControls()
            HeadingCtlActuation.ScaleControls()
            HeadingCtlDesign.ScaleControls()
            HeadingCtlHose.ScaleControls()
            HeadingCtlNet.ScaleControls()
            HeadingCtlPart.ScaleControls()
            HeadingCtlPort.ScaleControls()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows exactly one list group, filling the panel, for the clicked node, picked by the node's
    ''' own name at the root and by its parent's name below it.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewListsNode.NodeMouseClick
        ' Root nodes switch the visible group and disable TxtFormat. Child nodes also enable TxtFormat, so the
        ' format text can be edited only once a format or sub-list is chosen.
        Select Case e.Node.Parent Is Nothing
            ' A root name that matches no case leaves the visible group unchanged, with only
            ' TxtFormat disabled.
            Case True
                TxtFormat.Enabled = False
                Select Case e.Node.Name
                    Case "PartsList"
                        PartListGroup.Visible = True
                        PartListGroup.Dock = DockStyle.Fill
                        HoseAssemblyListGroup.Visible = False
                        PortListGroup.Visible = False
                        NetListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        DesignListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                    Case "PortsList"
                        PortListGroup.Visible = True
                        PortListGroup.Dock = DockStyle.Fill
                        PartListGroup.Visible = False
                        HoseAssemblyListGroup.Visible = False
                        NetListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        DesignListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                    Case "HoseAssemblyList"
                        HoseAssemblyListGroup.Visible = True
                        HoseAssemblyListGroup.Dock = DockStyle.Fill
                        PartListGroup.Visible = False
                        PortListGroup.Visible = False
                        NetListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        DesignListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                    Case "ActuationList"
                        ActuationListGroup.Visible = True
                        ActuationListGroup.Dock = DockStyle.Fill
                        PartListGroup.Visible = False
                        HoseAssemblyListGroup.Visible = False
                        PortListGroup.Visible = False
                        NetListGroup.Visible = False
                        DesignListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                    Case "NetsList"
                        NetListGroup.Visible = True
                        NetListGroup.Dock = DockStyle.Fill
                        PartListGroup.Visible = False
                        HoseAssemblyListGroup.Visible = False
                        PortListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        DesignListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                    Case "DesignNote"
                        DesignListGroup.Visible = True
                        DesignListGroup.Dock = DockStyle.Fill
                        PartListGroup.Visible = False
                        HoseAssemblyListGroup.Visible = False
                        PortListGroup.Visible = False
                        NetListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                    ' The connector root has no group of its own and shows the pipe/tube group.
                    Case "ConnectorList"
                        Pipe_TubeListGroup.Visible = True
                        Pipe_TubeListGroup.Dock = DockStyle.Fill
                        DesignListGroup.Visible = False
                        PartListGroup.Visible = False
                        HoseAssemblyListGroup.Visible = False
                        PortListGroup.Visible = False
                        NetListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                End Select
            Case Else
                ' A format node lies directly under its list root, so its parent's name picks the
                ' group, just as the root name does above.
                Select Case e.Node.Parent.Name
                    Case "PartsList"
                        PartListGroup.Visible = True
                        PartListGroup.Dock = DockStyle.Fill
                        HoseAssemblyListGroup.Visible = False
                        PortListGroup.Visible = False
                        NetListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        DesignListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                        TxtFormat.Enabled = True
                    Case "PortsList"
                        PortListGroup.Visible = True
                        PortListGroup.Dock = DockStyle.Fill
                        PartListGroup.Visible = False
                        HoseAssemblyListGroup.Visible = False
                        NetListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        DesignListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                        TxtFormat.Enabled = True
                    Case "HoseAssemblyList"
                        HoseAssemblyListGroup.Visible = True
                        HoseAssemblyListGroup.Dock = DockStyle.Fill
                        PartListGroup.Visible = False
                        PortListGroup.Visible = False
                        NetListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        DesignListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                        TxtFormat.Enabled = True
                    Case "ActuationList"
                        ActuationListGroup.Visible = True
                        ActuationListGroup.Dock = DockStyle.Fill
                        PartListGroup.Visible = False
                        HoseAssemblyListGroup.Visible = False
                        PortListGroup.Visible = False
                        NetListGroup.Visible = False
                        DesignListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                        TxtFormat.Enabled = True
                    Case "NetsList"
                        NetListGroup.Visible = True
                        NetListGroup.Dock = DockStyle.Fill
                        PartListGroup.Visible = False
                        HoseAssemblyListGroup.Visible = False
                        PortListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        DesignListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                        TxtFormat.Enabled = True
                    Case "DesignNote"
                        DesignListGroup.Visible = True
                        DesignListGroup.Dock = DockStyle.Fill
                        PartListGroup.Visible = False
                        HoseAssemblyListGroup.Visible = False
                        PortListGroup.Visible = False
                        NetListGroup.Visible = False
                        ActuationListGroup.Visible = False
                        Pipe_TubeListGroup.Visible = False
                        HoseConnectorListGroup.Visible = False
                        TxtFormat.Enabled = True
                    ' Under ConnectorList the tree is one level deeper. Clicking PipeAndTubeList
                    ' itself matches by the node name (its parent is ConnectorList). Clicking a
                    ' format under it matches by the parent name. Parent is never Nothing in this
                    ' branch, so evaluating both sides of Or cannot fail.
                    Case Else
                        If e.Node.Name = "PipeAndTubeList" Or e.Node.Parent.Name = "PipeAndTubeList" Then
                            Pipe_TubeListGroup.Visible = True
                            Pipe_TubeListGroup.Dock = DockStyle.Fill
                            DesignListGroup.Visible = False
                            PartListGroup.Visible = False
                            HoseAssemblyListGroup.Visible = False
                            PortListGroup.Visible = False
                            NetListGroup.Visible = False
                            ActuationListGroup.Visible = False
                            HoseConnectorListGroup.Visible = False
                            TxtFormat.Enabled = True
                        ElseIf e.Node.Name = "HoseConnectorList" Or e.Node.Parent.Name = "HoseConnectorList" Then
                            HoseConnectorListGroup.Visible = True
                            HoseConnectorListGroup.Dock = DockStyle.Fill
                            PartListGroup.Visible = False
                            HoseAssemblyListGroup.Visible = False
                            PortListGroup.Visible = False
                            NetListGroup.Visible = False
                            ActuationListGroup.Visible = False
                            Pipe_TubeListGroup.Visible = False
                            DesignListGroup.Visible = False
                            TxtFormat.Enabled = True
                        Else
                            ' Any other deeper node disables editing but leaves the currently
                            ' visible group as it was.
                            TxtFormat.Enabled = False
                        End If
                End Select
        End Select
        ' Selection is set here so that a right-click, which the TreeView does not select on its
        ' own, also makes the clicked node the selected one.
        TreeViewListsNode.SelectedNode = e.Node
    End Sub

    ''' <summary>
    ''' Write-only: it only stores the flag in oMetric, and nothing in this code reads it back.
    ''' </summary>
    Public WriteOnly Property IsMetricUnitType() As Boolean
        Set(ByVal value As Boolean)
            oMetric = value
        End Set
    End Property

    ''' <summary>
    ''' For each of the eight list grids, builds a new combo column and swaps it in for column 2. A
    ''' new column is built each time because one column object cannot belong to two DataGridViews.
    ''' The items are the localized Left, Right and Center, in that order. A cell value that is not
    ''' one of these strings makes the grid raise its DataError event. The defaults built in code
    ''' below store resManager.GetString("Left"), which matches the first item.
    ''' </summary>
    Private Sub LoadListAlignMentData()
        Dim Column As New DataGridViewComboBoxColumn
        With Column
            .HeaderText = resManager.GetString("Alignment")
            ' With DisplayStyle Nothing the cell looks like plain text until it is edited, and
            ' shows no drop-down button.
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            .Items.Add(resManager.GetString("Left"))
            .Items.Add(resManager.GetString("Right"))
            .Items.Add(resManager.GetString("Center"))
        End With
        ' Needs at least three columns. A grid with fewer throws ArgumentOutOfRangeException,
        ' which skips every later grid and is reported by LoadListsTab.
        PartListDataGridColumnView.Columns.RemoveAt(2)
        PartListDataGridColumnView.Columns.Insert(2, Column)

        Column = New DataGridViewComboBoxColumn
        With Column
            .HeaderText = resManager.GetString("Alignment")
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            .Items.Add(resManager.GetString("Left"))
            .Items.Add(resManager.GetString("Right"))
            .Items.Add(resManager.GetString("Center"))
        End With
        PortListDataGridView.Columns.RemoveAt(2)
        PortListDataGridView.Columns.Insert(2, Column)

        Column = New DataGridViewComboBoxColumn
        With Column
            .HeaderText = resManager.GetString("Alignment")
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            .Items.Add(resManager.GetString("Left"))
            .Items.Add(resManager.GetString("Right"))
            .Items.Add(resManager.GetString("Center"))
        End With
        HoseAssemblyListDataGridView.Columns.RemoveAt(2)
        HoseAssemblyListDataGridView.Columns.Insert(2, Column)

        Column = New DataGridViewComboBoxColumn
        With Column
            .HeaderText = resManager.GetString("Alignment")
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            .Items.Add(resManager.GetString("Left"))
            .Items.Add(resManager.GetString("Right"))
            .Items.Add(resManager.GetString("Center"))
        End With
        NetListDataGridView.Columns.RemoveAt(2)
        NetListDataGridView.Columns.Insert(2, Column)

        Column = New DataGridViewComboBoxColumn
        With Column
            .HeaderText = resManager.GetString("Alignment")
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            .Items.Add(resManager.GetString("Left"))
            .Items.Add(resManager.GetString("Right"))
            .Items.Add(resManager.GetString("Center"))
        End With
        ActuationDataGridView.Columns.RemoveAt(2)
        ActuationDataGridView.Columns.Insert(2, Column)

        Column = New DataGridViewComboBoxColumn
        With Column
            .HeaderText = resManager.GetString("Alignment")
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            .Items.Add(resManager.GetString("Left"))
            .Items.Add(resManager.GetString("Right"))
            .Items.Add(resManager.GetString("Center"))
        End With
        DesignListDataGridView.Columns.RemoveAt(2)
        DesignListDataGridView.Columns.Insert(2, Column)

        '-------------------Connector --------------
        Column = New DataGridViewComboBoxColumn
        With Column
            .HeaderText = resManager.GetString("Alignment")
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            .Items.Add(resManager.GetString("Left"))
            .Items.Add(resManager.GetString("Right"))
            .Items.Add(resManager.GetString("Center"))
        End With
        Pipe_TubeDataGridColumnView.Columns.RemoveAt(2)
        Pipe_TubeDataGridColumnView.Columns.Insert(2, Column)

        Column = New DataGridViewComboBoxColumn
        With Column
            .HeaderText = resManager.GetString("Alignment")
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            .Items.Add(resManager.GetString("Left"))
            .Items.Add(resManager.GetString("Right"))
            .Items.Add(resManager.GetString("Center"))
        End With
        ' Last grid; like the pipe/tube grid above, it gets no minimum width in LoadListsTab.
        HoseConnectorDataGridColumnView.Columns.RemoveAt(2)
        HoseConnectorDataGridColumnView.Columns.Insert(2, Column)
    End Sub

    ''' <summary>
    ''' Loads ListSettings from the XML file and adds tree nodes for each list that has formats. A
    ''' read or parse failure falls back to the built-in defaults. Any later failure is swallowed by
    ''' the outer Catch, which silently skips the remaining lists.
    ''' </summary>
    Private Sub ReadListSettingsFile()

        Try
            Dim ser As New System.Xml.Serialization.XmlSerializer(GetType(ListSettings))

            Dim FilePath As String = oUtility.ListsSettingsFile
            Dim oStreamReader As IO.StreamReader = Nothing
            Try
                oStreamReader = New IO.StreamReader(FilePath)
                ' The cast needs the file's root to deserialize as ListSettings; a mismatch throws
                ' and takes the default path below.
                ListSettings = CType(ser.Deserialize(oStreamReader), ListSettings)
                ' A file with no HoseAssemblyList entry but a HosesList entry gets that entry's
                ' ListName set to HoseAssemblyList, so older files keep their hose list under the
                ' current name.
                If ListSettings.Lists("HoseAssemblyList") Is Nothing Then
                    If Not ListSettings.Lists("HosesList") Is Nothing Then
                        ListSettings.Lists("HosesList").ListName = "HoseAssemblyList"
                    End If
                End If
                oStreamReader.Close()
            Catch ex As Exception
                ' A missing file, a file that cannot be opened or invalid XML all end here,
                ' replacing whatever ListSettings held with a fresh object filled by
                ' CreateHyDrawDefaultListSettings.
                ListSettings = New ListSettings
                CreateHyDrawDefaultListSettings()
            Finally
                ' Covers the case where Deserialize throws before the Close above runs. After a
                ' normal read Close runs a second time, which a StreamReader tolerates.
                If Not oStreamReader Is Nothing Then oStreamReader.Close()
            End Try

            ' These six lookups expect the entry itself to exist. A missing entry throws
            ' NullReferenceException into the silent outer Catch, so none of the later lists are
            ' filled.
            If Not ListSettings.Lists("PartsList").Format Is Nothing Then
                PopulatePartListTreeNodes()
            End If

            If Not ListSettings.Lists("PortsList").Format Is Nothing Then
                PopulatePortListTreeNodes()
            End If

            If Not ListSettings.Lists("HoseAssemblyList").Format Is Nothing Then
                PopulateHoseAssemblyListTreeNodes()
            End If

            If Not ListSettings.Lists("NetsList").Format Is Nothing Then
                PopulateNetListTreeNodes()
            End If

            If Not ListSettings.Lists("ActuationList").Format Is Nothing Then
                PopulateActuationListTreeNodes()
            End If

            If Not ListSettings.Lists("DesignNote").Format Is Nothing Then
                PopulateDesignNoteTreeNodes()
            End If

            ' Unlike the lists above, a missing pipe/tube or hose connector entry is treated as
            ' normal. A four-column default is added and then shown. An entry that exists but has
            ' Format Nothing is left with no nodes.
            If Not ListSettings.Lists("PipeAndTubeList") Is Nothing Then
                If Not ListSettings.Lists("PipeAndTubeList").Format Is Nothing Then
                    PopulatePipe_TubeListTreeNodes()
                End If
            Else
                CreatePipe_TubeHyDrawDefault()
                PopulatePipe_TubeListTreeNodes()
            End If

            If Not ListSettings.Lists("HoseConnectorList") Is Nothing Then
                If Not ListSettings.Lists("HoseConnectorList").Format Is Nothing Then
                    PopulateHoseConnectorListTreeNodes()
                End If
            Else
                CreateHoseConnectorHyDrawDefault()
                PopulateHoseConnectorListTreeNodes()
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds a pipe/tube list to ListSettings with one format of four columns: LineID, NominalSize,
    ''' From and To. Each column is left-aligned, is not a design property and has a width for each
    ''' unit system. The format is also named as the list's default.
    ''' </summary>
    Private Sub CreatePipe_TubeHyDrawDefault()
        Dim Format As New Formats
        Dim FormatIsOne As New ListFormats
        Dim hcol As New Columns
        ' Upper bound 3 gives four slots, indexes 0 to 3, one per column below.
        Dim hcolsArray(3) As Columns

        hcol = New Columns
        hcol.InternalName = "LineID"
        hcol.Name = resManager.GetString("LineID")
        hcol.ColAlignment = resManager.GetString("Left")
        hcol.IsDesignProperty = False
        ' Widths are rounded per unit rather than converted exactly: 1 in is 25.4 mm and is stored
        ' as 25, and 1.25 in is 31.75 mm and is stored as 30.
        hcol.ColWidthIN = 1
        hcol.ColWidthMM = 25
        hcolsArray(0) = hcol
        hcol = Nothing

        hcol = New Columns
        hcol.InternalName = "NominalSize"
        hcol.Name = resManager.GetString("NominalSize")
        hcol.ColAlignment = resManager.GetString("Left")
        hcol.IsDesignProperty = False
        hcol.ColWidthIN = 1.25
        hcol.ColWidthMM = 30
        hcolsArray(1) = hcol
        hcol = Nothing

        hcol = New Columns
        hcol.InternalName = "From"
        hcol.Name = resManager.GetString("From")
        hcol.ColAlignment = resManager.GetString("Left")
        hcol.IsDesignProperty = False
        hcol.ColWidthIN = 1.25
        hcol.ColWidthMM = 30
        hcolsArray(2) = hcol
        hcol = Nothing

        hcol = New Columns
        hcol.InternalName = "To"
        hcol.Name = resManager.GetString("To")
        hcol.ColAlignment = resManager.GetString("Left")
        hcol.IsDesignProperty = False
        hcol.ColWidthIN = 1.25
        hcol.ColWidthMM = 30
        hcolsArray(3) = hcol
        hcol = Nothing

        ' DefaultFormat refers to a format by its Name, so the two strings set here must stay
        ' identical.
        Format.Name = "HyDraw default"
        Format.Columns = hcolsArray
        FormatIsOne.AddFormat(Format)
        FormatIsOne.DefaultFormat = "HyDraw default"
        Format.HeaderUnit = True
        Format.UpperCase = True
        ' The two text sizes are rounded pairs as well: 0.1 in is 2.54 mm, stored as 2.5.
        Format.TextSizeInch = 0.1
        Format.TextSizeMM = 2.5
        Format.Heading = "Above"
        Format.Ascending = True
        Format.TemplatePath = ""
        ' StartRow and StartColumn are strings here, not numbers, both "1".
        Format.StartRow = "1"
        Format.StartColumn = "1"

        ' This ListName is the key the "PipeAndTubeList" lookups in ReadListSettingsFile and the
        ' tree click handler expect.
        FormatIsOne.ListName = "PipeAndTubeList"
        ListSettings.Lists.AddFormats(FormatIsOne)
        hcolsArray = Nothing
    End Sub

    ''' <summary>
    ''' Builds the same default as CreatePipe_TubeHyDrawDefault, with the same widths, text sizes
    ''' and default name. Only two things differ: the second column is CutLength instead of
    ''' NominalSize, and the list is filed as HoseConnectorList.
    ''' </summary>
    Private Sub CreateHoseConnectorHyDrawDefault()

        Dim Format As New Formats
        Dim FormatIsOne As New ListFormats
        Dim hcol As New Columns
        ' Four slots, indexes 0 to 3, filled in order below.
        Dim hcolsArray(3) As Columns

        hcol = New Columns
        hcol.InternalName = "LineID"
        hcol.Name = resManager.GetString("LineID")
        hcol.ColAlignment = resManager.GetString("Left")
        hcol.IsDesignProperty = False
        hcol.ColWidthIN = 1
        hcol.ColWidthMM = 25
        hcolsArray(0) = hcol
        hcol = Nothing

        hcol = New Columns
        ' CutLength uses the same 1.25 in / 30 mm width as the NominalSize column it replaces.
        hcol.InternalName = "CutLength"
        hcol.Name = resManager.GetString("CutLength")
        hcol.ColAlignment = resManager.GetString("Left")
        hcol.IsDesignProperty = False
        hcol.ColWidthIN = 1.25
        hcol.ColWidthMM = 30
        hcolsArray(1) = hcol
        hcol = Nothing

        hcol = New Columns
        hcol.InternalName = "From"
        hcol.Name = resManager.GetString("From")
        hcol.ColAlignment = resManager.GetString("Left")
        hcol.IsDesignProperty = False
        hcol.ColWidthIN = 1.25
        hcol.ColWidthMM = 30
        hcolsArray(2) = hcol
        hcol = Nothing

        hcol = New Columns
        hcol.InternalName = "To"
        hcol.Name = resManager.GetString("To")
        hcol.ColAlignment = resManager.GetString("Left")
        hcol.IsDesignProperty = False
        hcol.ColWidthIN = 1.25
        hcol.ColWidthMM = 30
        hcolsArray(3) = hcol
        hcol = Nothing

        Format.Name = "HyDraw default"
        Format.Columns = hcolsArray
        FormatIsOne.AddFormat(Format)
        FormatIsOne.DefaultFormat = "HyDraw default"
        Format.HeaderUnit = True
        Format.UpperCase = True
        Format.TextSizeInch = 0.1
        Format.TextSizeMM = 2.5
        Format.Heading = "Above"
        Format.Ascending = True
        Format.TemplatePath = ""
        Format.StartRow = "1"
        Format.StartColumn = "1"

        ' Must match the "HoseConnectorList" name that ReadListSettingsFile checks for and the
        ' click handler shows the group for.
        FormatIsOne.ListName = "HoseConnectorList"
        ListSettings.Lists.AddFormats(FormatIsOne)
        hcolsArray = Nothing
    End Sub

End Class
