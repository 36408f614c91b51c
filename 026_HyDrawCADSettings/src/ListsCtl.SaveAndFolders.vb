' Lets the user delete and rename the formats of eight kinds of list, and saves every list's
' settings to an XML file. TreeViewListsNode has one parent node per list key, with one child node
' per format in ListSettings.Lists(key).Format; PipeAndTubeList and HoseConnectorList sit one
' level lower, under a "ConnectorList" node. The code uses a child node's Index as the index into
' the Format array, so the tree must be rebuilt through PopulateFormatsSettingsValue after each
' change to an array. The heading controls' Leave handlers write headings into the formats as the
' user edits. SaveListsSettings then takes the checked child of each list as its default format
' and serializes the whole ListSettings object.
Imports System.IO
Imports System.Xml.Serialization
Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl
#Region "Button Click Event"
    ''' <summary>
    ''' Removes the format described by TxtFormat from its list's Format array. It then rebuilds
    ''' that list's tree nodes and makes sure one node stays checked. The menu's
    ''' tsmDeleteFolder_Click does the same work.
    ''' </summary>
    Private Sub BtnDeleteFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDeleteFormat.Click


        Dim FullFormatName As String
        Dim NodeType As String = String.Empty

        ' An empty TxtFormat means no format is shown, so the handler leaves before the
        ' confirmation prompt.
        If TxtFormat.Text.Trim() = String.Empty Then
            Exit Sub
        End If

        'Confirmation
        If MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedFormat"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, msgCaption) = MsgBoxResult.No Then
            Exit Sub
        End If

        'Get Seleted format
        FullFormatName = TxtFormat.Tag
        Dim arrFormat() As String
        If FullFormatName.Contains(";") Then
            arrFormat = New String(2) {}
            arrFormat = FullFormatName.Split(CChar(";"))
            FullFormatName = arrFormat(1)
            NodeType = arrFormat(0)
        End If

        'Formats
        Dim oFormats() As Formats = Nothing


        Dim nSelectedFormatIndex As Integer

        ' oFormats refers to the array held in ListSettings, so the shift below changes the stored
        ' array until ReDim replaces it.
        oFormats = Me.ListSettings.Lists(FullFormatName).Format
        ' The two connector lists are looked up under the "ConnectorList" node, but their formats
        ' are stored under their own keys in Lists.
        If FullFormatName = "PipeAndTubeList" Or FullFormatName = "HoseConnectorList" Then
            nSelectedFormatIndex = TreeViewListsNode.Nodes("ConnectorList").Nodes(FullFormatName).Nodes(NodeType).Index
        Else
            nSelectedFormatIndex = TreeViewListsNode.Nodes(FullFormatName).Nodes(NodeType).Index
        End If

        ' Shifts later entries left over the deleted slot. With 4 formats and index 1, k runs from
        ' 1 to 2: slot 1 takes slot 2 and slot 2 takes slot 3. ReDim then drops the now-duplicated
        ' slot 3. For the last index, the slot is cleared and then dropped.
        If (nSelectedFormatIndex < oFormats.Length - 1) Then
            For k As Integer = nSelectedFormatIndex To oFormats.Length - 2
                oFormats(k) = oFormats(k + 1)
            Next
        Else
            If nSelectedFormatIndex = oFormats.Length - 1 Then
                oFormats(nSelectedFormatIndex) = Nothing
            End If
        End If
        ' The new upper bound is Length - 2, so the array ends up one element shorter. A
        ' one-element array becomes empty (upper bound -1).
        ReDim Preserve oFormats(oFormats.Length - 2)

        ' ReDim Preserve makes a new array, so it must be stored back or the deletion would be
        ' lost.
        Me.ListSettings.Lists(FullFormatName).Format = oFormats
        TxtFormat.Text = String.Empty
        ' The list's child nodes are rebuilt so that node indexes match the shortened array again.
        PopulateFormatsSettingsValue(FullFormatName)
        If FullFormatName = "PipeAndTubeList" Or FullFormatName = "HoseConnectorList" Then
            ' When only one format is left it is checked, because SaveListsSettings makes the
            ' checked node the list's default.
            If TreeViewListsNode.Nodes("ConnectorList").Nodes(FullFormatName).Nodes.Count = 1 Then
                TreeViewListsNode.Nodes("ConnectorList").Nodes(FullFormatName).Nodes(0).Checked = True
            End If
            TreeViewListsNode.Nodes("ConnectorList").Nodes(FullFormatName).Expand()
        Else
            If TreeViewListsNode.Nodes(FullFormatName).Nodes.Count = 1 Then
                TreeViewListsNode.Nodes(FullFormatName).Nodes(0).Checked = True
            End If

            TreeViewListsNode.Nodes(FullFormatName).Expand()
        End If
        TxtFormat.Text = String.Empty
    End Sub
#End Region 'Button Click Event


    ''' <summary>
    ''' Rebuilds the child nodes of one list when given its key, or of all eight lists when called
    ''' with no argument. A key not in the chain does nothing. The full rebuild is skipped while
    ''' ListSettings is Nothing.
    ''' </summary>
    Public Sub PopulateFormatsSettingsValue(Optional ByVal oParentNode As String = "")
        If Not oParentNode = "" Then

            If oParentNode = "PartsList" Then
                PopulatePartListTreeNodes()
            ElseIf oParentNode = "PortsList" Then
                PopulatePortListTreeNodes()
            ElseIf oParentNode = "HoseAssemblyList" Then
                PopulateHoseAssemblyListTreeNodes()
            ElseIf oParentNode = "NetsList" Then
                PopulateNetListTreeNodes()
            ElseIf oParentNode = "ActuationList" Then
                PopulateActuationListTreeNodes()
            ElseIf oParentNode = "DesignNote" Then
                PopulateDesignNoteTreeNodes()
            ElseIf oParentNode = "PipeAndTubeList" Then
                PopulatePipe_TubeListTreeNodes()
            ElseIf oParentNode = "HoseConnectorList" Then
                PopulateHoseConnectorListTreeNodes()
            End If
        Else
            If Not Me.ListSettings Is Nothing Then
                PopulatePartListTreeNodes()
                PopulatePortListTreeNodes()
                PopulateHoseAssemblyListTreeNodes()
                PopulateNetListTreeNodes()
                PopulateActuationListTreeNodes()
                PopulateDesignNoteTreeNodes()
                PopulatePipe_TubeListTreeNodes()
                PopulateHoseConnectorListTreeNodes()
            End If
        End If


    End Sub

#Region "Private Function"
    ''' <summary>
    '''  Set tootip text
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetToolTip()
        ' for Format tab
        ToolTipSettings.SetToolTip(ButtAddFormat, resManager.GetString("AddNew"))
        ToolTipSettings.SetToolTip(ButtModifyFormat, resManager.GetString("Rename"))
        ToolTipSettings.SetToolTip(BtnDeleteFormat, resManager.GetString("Delete"))

        ' for format properties tab
        ToolTipSettings.SetToolTip(PartListAddNewBtn, resManager.GetString("Add"))
        ToolTipSettings.SetToolTip(PartListDeleteColumnBtn, resManager.GetString("Delete"))
        ToolTipSettings.SetToolTip(PartListMoveUpBtn, resManager.GetString("MoveUp"))
        ToolTipSettings.SetToolTip(PartListMoveDownBtn, resManager.GetString("MoveDown"))

        ToolTipSettings.SetToolTip(PortListAddNewBtn, resManager.GetString("Add"))
        ToolTipSettings.SetToolTip(PortListDeleteColumnBtn, resManager.GetString("Delete"))
        ToolTipSettings.SetToolTip(PortListMoveUpBtn, resManager.GetString("MoveUp"))
        ToolTipSettings.SetToolTip(PortListMoveDownBtn, resManager.GetString("MoveDown"))


        ToolTipSettings.SetToolTip(HoseAssemblyListAddNewBtn, resManager.GetString("Add"))
        ToolTipSettings.SetToolTip(HoseAssemblyListDeleteColumnBtn, resManager.GetString("Delete"))
        ToolTipSettings.SetToolTip(HoseAssemblyListMoveUpBtn, resManager.GetString("MoveUp"))
        ToolTipSettings.SetToolTip(HoseAssemblyListMoveDownBtn, resManager.GetString("MoveDown"))

        ' The net, actuation and design note grids get only move up and move down tooltips. The
        ' other five lists also get add and delete tooltips.
        ToolTipSettings.SetToolTip(NetListMoveUpBtn, resManager.GetString("MoveUp"))
        ToolTipSettings.SetToolTip(NetListMoveDownBtn, resManager.GetString("MoveDown"))

        ToolTipSettings.SetToolTip(ActuationListMoveUpBtn, resManager.GetString("MoveUp"))
        ToolTipSettings.SetToolTip(ActuationListMoveDownBtn, resManager.GetString("MoveDown"))

        ToolTipSettings.SetToolTip(DesignNoteMoveUpBtn, resManager.GetString("MoveUp"))
        ToolTipSettings.SetToolTip(DesignNoteMoveDownBtn, resManager.GetString("MoveDown"))

        ToolTipSettings.SetToolTip(Pipe_TubeAddNewBtn, resManager.GetString("Add"))
        ToolTipSettings.SetToolTip(Pipe_TubeDeleteColumnBtn, resManager.GetString("Delete"))
        ToolTipSettings.SetToolTip(Pipe_TubeMoveUpBtn, resManager.GetString("MoveUp"))
        ToolTipSettings.SetToolTip(Pipe_TubeMoveDownBtn, resManager.GetString("MoveDown"))


        ToolTipSettings.SetToolTip(HoseConnectorAddNewBtn, resManager.GetString("Add"))
        ToolTipSettings.SetToolTip(HoseConnectorDeleteColumnBtn, resManager.GetString("Delete"))
        ToolTipSettings.SetToolTip(HoseConnectorMoveUpBtn, resManager.GetString("MoveUp"))
        ToolTipSettings.SetToolTip(HoseConnectorMoveDownBtn, resManager.GetString("MoveDown"))


    End Sub
#End Region 'Private Function
    ''' <summary>
    ''' For each list, finds the first checked child node. It copies that list's heading control's
    ''' BtnHeading.Tag into the format at the same index and makes that format's Name the
    ''' DefaultFormat. A list with no checked node keeps its stored default. The whole ListSettings
    ''' object is written to the file only after all eight lists are handled.
    ''' </summary>
    Public Sub SaveListsSettings()
        ' Any exception here, including one from writing the file, is caught and shown to the user, and
        ' the save stops at that point.
        Try

            ' Format(i) depends on the i-th child node matching the i-th array entry, which holds
            ' while the tree was built from the current array.
            For i As Integer = 0 To TreeViewListsNode.Nodes("PartsList").Nodes.Count - 1
                If TreeViewListsNode.Nodes("PartsList").Nodes(i).Checked = True Then
                    Me.ListSettings.Lists("PartsList").Format(i).Heading = CStr(HeadingCtlPart.BtnHeading.Tag)
                    Me.ListSettings.Lists("PartsList").DefaultFormat = Me.ListSettings.Lists("PartsList").Format(i).Name
                    Exit For
                End If
            Next
            '*********************************************************

            For i As Integer = 0 To TreeViewListsNode.Nodes("PortsList").Nodes.Count - 1
                If TreeViewListsNode.Nodes("PortsList").Nodes(i).Checked = True Then
                    Me.ListSettings.Lists("PortsList").Format(i).Heading = CStr(HeadingCtlPort.BtnHeading.Tag)
                    Me.ListSettings.Lists("PortsList").DefaultFormat = Me.ListSettings.Lists("PortsList").Format(i).Name
                    Exit For
                End If
            Next
            '*****************************************************************

            For i As Integer = 0 To TreeViewListsNode.Nodes("HoseAssemblyList").Nodes.Count() - 1
                If TreeViewListsNode.Nodes("HoseAssemblyList").Nodes(i).Checked = True Then
                    Me.ListSettings.Lists("HoseAssemblyList").Format(i).Heading = CStr(HeadingCtlHose.BtnHeading.Tag)
                    Me.ListSettings.Lists("HoseAssemblyList").DefaultFormat = Me.ListSettings.Lists("HoseAssemblyList").Format(i).Name
                    Exit For
                End If
            Next
            '*********************************************************
            For i As Integer = 0 To TreeViewListsNode.Nodes("NetsList").Nodes.Count() - 1
                If TreeViewListsNode.Nodes("NetsList").Nodes(i).Checked = True Then
                    Me.ListSettings.Lists("NetsList").Format(i).Heading = CStr(HeadingCtlNet.BtnHeading.Tag)
                    Me.ListSettings.Lists("NetsList").DefaultFormat = Me.ListSettings.Lists("NetsList").Format(i).Name
                    Exit For
                End If
            Next
            '*********************************************************
            For i As Integer = 0 To TreeViewListsNode.Nodes("ActuationList").Nodes.Count() - 1
                If TreeViewListsNode.Nodes("ActuationList").Nodes(i).Checked = True Then
                    Me.ListSettings.Lists("ActuationList").Format(i).Heading = CStr(HeadingCtlActuation.BtnHeading.Tag)
                    Me.ListSettings.Lists("ActuationList").DefaultFormat = Me.ListSettings.Lists("ActuationList").Format(i).Name
                    Exit For
                End If
            Next
            '*********************************************************
            For i As Integer = 0 To TreeViewListsNode.Nodes("DesignNote").Nodes.Count() - 1
                If TreeViewListsNode.Nodes("DesignNote").Nodes(i).Checked = True Then
                    Me.ListSettings.Lists("DesignNote").Format(i).Heading = CStr(HeadingCtlDesign.BtnHeading.Tag)
                    Me.ListSettings.Lists("DesignNote").DefaultFormat = Me.ListSettings.Lists("DesignNote").Format(i).Name
                    Exit For
                End If
            Next
            '*********************************************************
            For i As Integer = 0 To TreeViewListsNode.Nodes("ConnectorList").Nodes("PipeAndTubeList").Nodes.Count() - 1
                If TreeViewListsNode.Nodes("ConnectorList").Nodes("PipeAndTubeList").Nodes(i).Checked = True Then
                    Me.ListSettings.Lists("PipeAndTubeList").Format(i).Heading = CStr(HeadingCtlPipe_Tube.BtnHeading.Tag)
                    Me.ListSettings.Lists("PipeAndTubeList").DefaultFormat = Me.ListSettings.Lists("PipeAndTubeList").Format(i).Name
                    Exit For
                End If
            Next
            '*********************************************************
            For i As Integer = 0 To TreeViewListsNode.Nodes("ConnectorList").Nodes("HoseConnectorList").Nodes.Count() - 1
                If TreeViewListsNode.Nodes("ConnectorList").Nodes("HoseConnectorList").Nodes(i).Checked = True Then
                    Me.ListSettings.Lists("HoseConnectorList").Format(i).Heading = CStr(HeadingCtlHoseConnector.BtnHeading.Tag)
                    Me.ListSettings.Lists("HoseConnectorList").DefaultFormat = Me.ListSettings.Lists("HoseConnectorList").Format(i).Name
                    Exit For
                End If
            Next
            '*********************************************************

            WriteListsSetttings()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, msgCaption)
        End Try
    End Sub
    ''' <summary>
    ''' Serializes the whole ListSettings object as XML to oUtility.ListsSettingsFile. A
    ''' StreamWriter opened on a path replaces any existing content, and the Using block disposes it
    ''' even when Serialize throws.
    ''' </summary>
    Private Sub WriteListsSetttings()
        Dim xs As New XmlSerializer(GetType(ListSettings))
        Using objStreamWriter As New System.IO.StreamWriter(oUtility.ListsSettingsFile)
            xs.Serialize(objStreamWriter, Me.ListSettings)
            objStreamWriter.Close()
        End Using
    End Sub
    ''' <summary>
    ''' A right-click selects the node under the pointer, so the menu handlers can read it from
    ''' SelectedNode. They then show the context menu with items enabled to suit that node.
    ''' Right-clicking empty space or the "ConnectorList" node shows no menu.
    ''' </summary>
    Private Sub TreeViewHyDwExplorer_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeViewListsNode.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim selectedNode As TreeNode = TreeViewListsNode.GetNodeAt(e.X, e.Y)
            TreeViewListsNode.SelectedNode = selectedNode
            If Not selectedNode Is Nothing AndAlso Not selectedNode.Name.Equals("ConnectorList") Then

                ' List nodes can only receive a new format. Renaming or deleting applies to format
                ' nodes, which are every other node reached here.
                If selectedNode.Name = "PartsList" Or selectedNode.Name = "PortsList" Or selectedNode.Name = "HoseAssemblyList" Or selectedNode.Name = "NetsList" _
                Or selectedNode.Name = "ActuationList" Or selectedNode.Name = "DesignNote" Or selectedNode.Name = "PipeAndTubeList" Or selectedNode.Name = "HoseConnectorList" Then
                    tsmDeleteFolder.Enabled = False
                    tsmRenameFolder.Enabled = False
                    tsmAddNewFolder.Enabled = True
                Else
                    ' A list's only format cannot be deleted, so each list keeps at least one
                    ' format for the default.
                    If selectedNode.Parent.Nodes.Count = 1 Then
                        tsmDeleteFolder.Enabled = False
                        tsmRenameFolder.Enabled = True
                        tsmAddNewFolder.Enabled = False
                    Else
                        tsmDeleteFolder.Enabled = True
                        tsmRenameFolder.Enabled = True
                        tsmAddNewFolder.Enabled = False
                    End If
                End If
                ContextMenuFolder.Show(TreeViewListsNode, New Point(e.X, e.Y))
            End If
        End If
    End Sub

#Region "Format Menu"
    ''' <summary>
    ''' The menu offers Add only on list nodes, so SelectedNode.Name here is the key of the list
    ''' that gets the new format. The dialog's resource manager is set on the type before the
    ''' instance is created. An empty name or a cancelled dialog adds nothing.
    ''' </summary>
    Private Sub tsmAddNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmAddNewFolder.Click
        Dim sParentNodeKey As String = TreeViewListsNode.SelectedNode.Name
        Dim oFAddNewSymbolFolder As FAddNewListFormat
        FAddNewListFormat.SetResourceManager(resManager)

        oFAddNewSymbolFolder = New FAddNewListFormat

        If (oFAddNewSymbolFolder.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            If Not oFAddNewSymbolFolder.FormatName = String.Empty Then
                AddNewFormat(sParentNodeKey, oFAddNewSymbolFolder.FormatName.Trim())
            End If
        End If
        oFAddNewSymbolFolder = Nothing
        TxtFormat.Text = String.Empty
    End Sub
    ''' <summary>
    ''' Renames the selected format node. Its parent's Name gives the list key and its own Name
    ''' finds the matching array index. Any exception, including one from an unexpected tree shape,
    ''' is shown to the user instead of being raised.
    ''' </summary>
    Private Sub tsmRenameFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmRenameFolder.Click
        Try

            Dim sParentNodeKey As String = TreeViewListsNode.SelectedNode.Parent.Name
            Dim sChildNodeKey As String = TreeViewListsNode.SelectedNode.Name

            Dim oFEditSymbolFolder As FEditListFormatName
            FEditListFormatName.SetResourceManager(resManager)
            oFEditSymbolFolder = New FEditListFormatName(TreeViewListsNode.SelectedNode.Text)

            If (oFEditSymbolFolder.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                If Not oFEditSymbolFolder.FormatName = String.Empty Then
                    ' nIndex stays empty unless a sibling's Name matches the selected node. The
                    ' index is kept as text, and empty means no match was found.
                    Dim nIndex As String = String.Empty
                    If sParentNodeKey = "PipeAndTubeList" Or sParentNodeKey = "HoseConnectorList" Then
                        Dim i As Integer
                        ' The duplicate check compares the new name, ignoring case, with every
                        ' sibling's Text, including the node being renamed. So renaming a format
                        ' to its own text with different casing is also rejected.
                        For i = 0 To TreeViewListsNode.Nodes("ConnectorList").Nodes(sParentNodeKey).Nodes.Count - 1
                            If (TreeViewListsNode.Nodes("ConnectorList").Nodes(sParentNodeKey).Nodes(i).Text.ToUpperInvariant() = oFEditSymbolFolder.FormatName.ToUpperInvariant()) Then
                                MsgBox(resManager.GetString("FormatNameAlreadyExistsEnterADifferentName"), MsgBoxStyle.OkOnly, msgCaption)
                                Exit Sub
                            End If
                            If TreeViewListsNode.Nodes("ConnectorList").Nodes(sParentNodeKey).Nodes(i).Name.ToUpperInvariant() = sChildNodeKey.ToUpperInvariant() Then
                                nIndex = CStr(i)
                            End If
                        Next
                        If Not nIndex = String.Empty Then
                            Me.ListSettings.Lists(sParentNodeKey).Format(CInt(nIndex)).Name = oFEditSymbolFolder.FormatName
                            ' DefaultFormat is compared with the node's Name, not its Text. The
                            ' default follows the rename only when it equals that node key.
                            If Me.ListSettings.Lists(sParentNodeKey).DefaultFormat.ToUpperInvariant() = sChildNodeKey.ToUpperInvariant() Then
                                Me.ListSettings.Lists(sParentNodeKey).DefaultFormat = oFEditSymbolFolder.FormatName
                            End If
                            ' The rebuild shows the new name in the tree and gives the nodes keys
                            ' taken from the updated formats.
                            PopulateFormatsSettingsValue(sParentNodeKey)
                        End If
                        If TreeViewListsNode.Nodes("ConnectorList").Nodes(sParentNodeKey).Nodes.Count = 1 Then
                            TreeViewListsNode.Nodes("ConnectorList").Nodes(sParentNodeKey).Nodes(0).Checked = True
                        End If

                        TreeViewListsNode.Nodes("ConnectorList").Nodes(sParentNodeKey).Expand()


                    Else
                        ' Same steps as the connector branch, but the list node is found directly
                        ' under the tree's root.
                        Dim i As Integer
                        For i = 0 To TreeViewListsNode.Nodes(sParentNodeKey).Nodes.Count - 1
                            If (TreeViewListsNode.Nodes(sParentNodeKey).Nodes(i).Text.ToUpperInvariant() = oFEditSymbolFolder.FormatName.ToUpperInvariant()) Then
                                MsgBox(resManager.GetString("FormatNameAlreadyExistsEnterADifferentName"), MsgBoxStyle.OkOnly, msgCaption)
                                Exit Sub
                            End If
                            If (TreeViewListsNode.Nodes(sParentNodeKey).Nodes(i).Name.ToUpperInvariant() = sChildNodeKey.ToUpperInvariant()) Then
                                nIndex = CStr(i)
                            End If
                        Next
                        If Not nIndex = String.Empty Then
                            Me.ListSettings.Lists(sParentNodeKey).Format(CInt(nIndex)).Name = oFEditSymbolFolder.FormatName
                            If Me.ListSettings.Lists(sParentNodeKey).DefaultFormat.ToUpperInvariant() = sChildNodeKey.ToUpperInvariant() Then
                                Me.ListSettings.Lists(sParentNodeKey).DefaultFormat = oFEditSymbolFolder.FormatName
                            End If
                            PopulateFormatsSettingsValue(sParentNodeKey)
                        End If
                        If TreeViewListsNode.Nodes(sParentNodeKey).Nodes.Count = 1 Then
                            TreeViewListsNode.Nodes(sParentNodeKey).Nodes(0).Checked = True
                        End If

                        TreeViewListsNode.Nodes(sParentNodeKey).Expand()
                    End If

                End If
            End If

            ' Clearing TxtFormat means a later delete needs a fresh selection rather than acting
            ' on an outdated tag.
            TxtFormat.Text = String.Empty

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, msgCaption)
        End Try
    End Sub
    ''' <summary>
    ''' The menu's delete works like BtnDeleteFormat_Click. It acts on the format in TxtFormat.Tag,
    ''' not on the tree's SelectedNode, and exits when TxtFormat is empty.
    ''' </summary>
    Private Sub tsmDeleteFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmDeleteFolder.Click

        Dim FullFormatName As String
        Dim NodeType As String = String.Empty

        If TxtFormat.Text.Trim() = String.Empty Then
            Exit Sub
        End If

        'Confirmation
        If MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedFormat"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, msgCaption) = MsgBoxResult.No Then
            Exit Sub
        End If

        'Get Seleted format
        FullFormatName = TxtFormat.Tag
        Dim arrFormat() As String
        ' As in the button handler, the tag's part before ";" is the format node key and the part
        ' after it is the list key.
        If FullFormatName.Contains(";") Then
            arrFormat = New String(2) {}
            arrFormat = FullFormatName.Split(CChar(";"))
            FullFormatName = arrFormat(1)
            NodeType = arrFormat(0)
        End If

        'Formats
        Dim oFormats() As Formats = Nothing


        Dim nSelectedFormatIndex As Integer

        oFormats = Me.ListSettings.Lists(FullFormatName).Format
        If FullFormatName = "PipeAndTubeList" Or FullFormatName = "HoseConnectorList" Then
            nSelectedFormatIndex = TreeViewListsNode.Nodes("ConnectorList").Nodes(FullFormatName).Nodes(NodeType).Index
        Else
            nSelectedFormatIndex = TreeViewListsNode.Nodes(FullFormatName).Nodes(NodeType).Index
        End If

        ' The same left shift as the button handler. With 3 formats and index 2 (the last), the
        ' slot is cleared and ReDim to upper bound 1 removes it.
        If (nSelectedFormatIndex < oFormats.Length - 1) Then
            For k As Integer = nSelectedFormatIndex To oFormats.Length - 2
                oFormats(k) = oFormats(k + 1)
            Next
        Else
            If nSelectedFormatIndex = oFormats.Length - 1 Then
                oFormats(nSelectedFormatIndex) = Nothing
            End If
        End If
        ReDim Preserve oFormats(oFormats.Length - 2)

        ' The shortened array from ReDim Preserve has to be stored back into the list's settings.
        Me.ListSettings.Lists(FullFormatName).Format = oFormats
        TxtFormat.Text = String.Empty
        PopulateFormatsSettingsValue(FullFormatName)
        If FullFormatName = "PipeAndTubeList" Or FullFormatName = "HoseConnectorList" Then
            If TreeViewListsNode.Nodes("ConnectorList").Nodes(FullFormatName).Nodes.Count = 1 Then
                TreeViewListsNode.Nodes("ConnectorList").Nodes(FullFormatName).Nodes(0).Checked = True
            End If
            TreeViewListsNode.Nodes("ConnectorList").Nodes(FullFormatName).Expand()
        Else
            If TreeViewListsNode.Nodes(FullFormatName).Nodes.Count = 1 Then
                TreeViewListsNode.Nodes(FullFormatName).Nodes(0).Checked = True
            End If

            TreeViewListsNode.Nodes(FullFormatName).Expand()
        End If
        TxtFormat.Text = String.Empty
    End Sub
#End Region

#Region "ListProperties New"
    ''' <summary>
    ''' Despite its name, this handler runs when focus leaves the heading control. It stores the
    ''' chosen heading in the format whose index is kept in the grid's Tag. A Tag of Nothing
    ''' converts to 0, so the first format would receive the heading.
    ''' </summary>
    Private Sub HeadingCtlHose_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeadingCtlHose.Leave
        Dim DataGridTag As Integer = HoseAssemblyListDataGridView.Tag
        Me.ListSettings.Lists("HoseAssemblyList").Format(DataGridTag).Heading = CStr(HeadingCtlHose.BtnHeading.Tag)
    End Sub
    ''' <summary>
    ''' The part list grid's Tag holds the index of the format whose heading is being edited.
    ''' </summary>
    Private Sub HeadingCtlPart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeadingCtlPart.Leave
        Dim DataGridTag As Integer = PartListDataGridColumnView.Tag
        Me.ListSettings.Lists("PartsList").Format(DataGridTag).Heading = CStr(HeadingCtlPart.BtnHeading.Tag)
    End Sub
    ''' <summary>
    ''' Same pattern for ports: the heading goes into the format at the index held in
    ''' PortListDataGridView.Tag.
    ''' </summary>
    Private Sub HeadingCtlPort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeadingCtlPort.Leave
        Dim DataGridTag As Integer = PortListDataGridView.Tag
        Me.ListSettings.Lists("PortsList").Format(DataGridTag).Heading = CStr(HeadingCtlPort.BtnHeading.Tag)
    End Sub
    ''' <summary>
    ''' Same pattern for actuation, indexed by ActuationDataGridView.Tag.
    ''' </summary>
    Private Sub HeadingCtlActuation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeadingCtlActuation.Leave
        Dim DataGridTag As Integer = ActuationDataGridView.Tag
        Me.ListSettings.Lists("ActuationList").Format(DataGridTag).Heading = CStr(HeadingCtlActuation.BtnHeading.Tag)
    End Sub
    ''' <summary>
    ''' Same pattern for nets, indexed by NetListDataGridView.Tag.
    ''' </summary>
    Private Sub HeadingCtlNet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeadingCtlNet.Leave
        Dim DataGridTag As Integer = NetListDataGridView.Tag
        Me.ListSettings.Lists("NetsList").Format(DataGridTag).Heading = CStr(HeadingCtlNet.BtnHeading.Tag)
    End Sub
    ''' <summary>
    ''' Same pattern for design notes, indexed by DesignListDataGridView.Tag. SaveListsSettings
    ''' later writes the checked format's heading again from the same control.
    ''' </summary>
    Private Sub HeadingCtlDesign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeadingCtlDesign.Leave
        Dim DataGridTag As Integer = DesignListDataGridView.Tag
        Me.ListSettings.Lists("DesignNote").Format(DataGridTag).Heading = CStr(HeadingCtlDesign.BtnHeading.Tag)
    End Sub

#End Region

End Class
