' Lets the user manage the named formats kept for each list type in ListSettings. Selecting a node
' in TreeViewListsNode sets the state that the add and rename steps read: which buttons are
' enabled, the text in TxtFormat, the previous name in lblFormattext, and TxtFormat.Tag. That Tag
' holds either a list name or "formatNodeName;listName". Adding builds a Formats object with
' default columns for that list, appends it to the list's Format array and rebuilds the tree
' through PopulateFormatsSettingsValue. Renaming finds the format by its node's position, so tree
' order must match Format array order. The DesignNote handlers write edits into the format whose
' index is stored in DesignListDataGridView.Tag.
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic
Imports HyDrawCAD2021_Utility
Imports Autodesk.AutoCAD.Interop
Imports RenneRen
Imports System.Data.OleDb
Imports System.Data.Common
Imports HyDrawCAD2021_DataInterface

Partial Public Class ListsCtl
	Inherits System.Windows.Forms.UserControl

#Region "Privat members"
#End Region


#Region "EventHandler"
    ''' <summary>
    ''' CInt of the grid's Tag chooses which DesignNote format gets the flag, so the Tag must
    ''' already hold an index within that list's Format array before this checkbox changes.
    ''' </summary>
    Private Sub DesignNoteChkUpperCase_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesignNoteChkUpperCase.CheckedChanged

        Dim lIndex As Integer = CInt(DesignListDataGridView.Tag)
        If DesignNoteChkUpperCase.Checked = True Then
            ListSettings.Lists.Item("DesignNote").Format(lIndex).UpperCase = True
        Else
            ListSettings.Lists.Item("DesignNote").Format(lIndex).UpperCase = False
        End If


    End Sub

    ''' <summary>
    ''' Only the size field for the current unit system is written. For example, with oMetric True
    ''' and a value of 3.5, TextSizeMM becomes 3.5 and TextSizeInch keeps its old value.
    ''' </summary>
    Private Sub DesignNoteTextSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesignNoteTextSize.ValueChanged

        Dim lIndex As Integer = CInt(DesignListDataGridView.Tag)
        ' No write happens while ListSettings is still Nothing.
        If ListSettings IsNot Nothing Then
            If oMetric = False Then
                ListSettings.Lists.Item("DesignNote").Format(lIndex).TextSizeInch = CDbl(DesignNoteTextSize.Value)
            Else
                ListSettings.Lists.Item("DesignNote").Format(lIndex).TextSizeMM = CDbl(DesignNoteTextSize.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking, so the Else branch stores False when
    ''' this button loses its check.
    ''' </summary>
    Private Sub rBtnDesignNoteAscending_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rBtnDesignNoteAscending.CheckedChanged

        Dim lIndex As Integer = CInt(DesignListDataGridView.Tag)
        If rBtnDesignNoteAscending.Checked = True Then
            ListSettings.Lists.Item("DesignNote").Format(lIndex).Ascending = True
        Else
            ListSettings.Lists.Item("DesignNote").Format(lIndex).Ascending = False
        End If

    End Sub
    ''' <summary>
    ''' Sorts the selected node into three kinds. The ConnectorList group node disables editing. The
    ''' eight named list nodes allow only Add and put the list name in the Tag. Every other node is
    ''' treated as a format under its list.
    ''' </summary>
    Private Sub TreeViewListsNode_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewListsNode.AfterSelect
        If (Not e.Node.Name = "ConnectorList") Then
            Me.TxtFormat.Enabled = True
            If (e.Node.Name = "PartsList" Or e.Node.Name = "PortsList" Or e.Node.Name = "HoseAssemblyList" _
                Or e.Node.Name = "NetsList" Or e.Node.Name = "ActuationList" Or e.Node.Name = "DesignNote" _
                Or e.Node.Name = "PipeAndTubeList" Or e.Node.Name = "HoseConnectorList") Then
                Me.ButtAddFormat.Enabled = True
                Me.ButtModifyFormat.Enabled = False
                Me.BtnDeleteFormat.Enabled = False
                ' Clearing lblFormattext means any typed name differs from it, which
                ' TxtFormat_TextChanged needs before it enables Add.
                TxtFormat.Text = ""
                Me.lblFormattext.Text = ""
                Me.TxtFormat.Tag = e.Node.Name
            ElseIf e.Node.Parent.Nodes.Count = 1 Then
                Me.ButtModifyFormat.Enabled = True
                Me.ButtAddFormat.Enabled = False
                Me.BtnDeleteFormat.Enabled = False
                ' lblFormattext keeps the name as it was when selected, so TextChanged and
                ' ButtModifyFormat_Click can tell whether the user changed it.
                Me.lblFormattext.Text = e.Node.Text
                Me.TxtFormat.Text = e.Node.Text
                ' For a format node named "Fmt1" under "PartsList", the Tag becomes
                ' "Fmt1;PartsList". The Add and Modify handlers split it again on ";".
                Me.TxtFormat.Tag = e.Node.Name & ";" & e.Node.Parent.Name
            Else
                Me.ButtModifyFormat.Enabled = True
                Me.ButtAddFormat.Enabled = False
                Me.BtnDeleteFormat.Enabled = True
                Me.lblFormattext.Text = e.Node.Text
                Me.TxtFormat.Text = e.Node.Text
                Me.TxtFormat.Tag = e.Node.Name & ";" & e.Node.Parent.Name
            End If
        Else
            Me.TxtFormat.Enabled = False
            Me.ButtModifyFormat.Enabled = False
            Me.ButtAddFormat.Enabled = False
            Me.BtnDeleteFormat.Enabled = False
            TxtFormat.Text = ""
            Me.TxtFormat.Tag = e.Node.Name
        End If

        ' Top-level list nodes have no parent, and list nodes under ConnectorList have the parent
        ' name "ConnectorList", which matches no branch. Only format nodes load their values here.
        If e.Node.Parent IsNot Nothing Then

            If e.Node.Parent.Name = "PartsList" Then
                ' The node's Index within its parent is passed as the position of the format in
                ' that list's Format array.
                PopulatePartsListSettingsValues(e.Node.Index)
            ElseIf e.Node.Parent.Name = "PortsList" Then
                PopulatePortsListSettingsValues(e.Node.Index)
            ElseIf e.Node.Parent.Name = "HoseAssemblyList" Then
                PopulateHoseAssemblyListSettingsValues(e.Node.Index)
            ElseIf e.Node.Parent.Name = "NetsList" Then
                PopulateNetsListSettingsValues(e.Node.Index)
            ElseIf e.Node.Parent.Name = "ActuationList" Then
                PopulateActuationListSettingsValues(e.Node.Index)
            ElseIf e.Node.Parent.Name = "DesignNote" Then
                PopulateDesignsListSettingsValues(e.Node.Index)
            ElseIf e.Node.Parent.Name = "PipeAndTubeList" Then
                PopulatePipe_TubeListSettingsValues(e.Node.Index)
            ElseIf e.Node.Parent.Name = "HoseConnectorList" Then
                PopulateHoseConnectorListSettingsValues(e.Node.Index)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Add is also reachable while a format node is selected, because TextChanged enables it. The
    ''' list name is then taken from the second part of the Tag.
    ''' </summary>
    Private Sub ButtAddFormat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtAddFormat.Click
        msgCaption = resManager.GetString("HyDrawOptions")
        ' A name made only of spaces counts as empty.
        If Me.TxtFormat.Text.Trim() = String.Empty Then
            MsgBox(resManager.GetString("EnterFormatName"), MsgBoxStyle.OkOnly, msgCaption)
        Else
            Dim Formatparent As String = TxtFormat.Tag
            ' The Tag is Nothing until a tree node has been selected.
            If Formatparent Is Nothing Then
                MsgBox(resManager.GetString("SelectAList"), MsgBoxStyle.OkOnly, msgCaption)
                Return
            End If
            If Formatparent.Contains(";") Then
                Dim nodeNames(2) As String
                ' Split replaces the declared array. For example, "Fmt1;PartsList" gives
                ' "PartsList" at index 1.
                nodeNames = Formatparent.Split(";")
                Formatparent = nodeNames(1)
            End If
            Call AddNewFormat(Formatparent, Me.TxtFormat.Text.Trim())
        End If

    End Sub
#End Region

#Region "Private Methods"
	''' <summary>
	''' The duplicate check ignores case and trims each existing node's text. The caller has already
	''' trimmed FormatName, so " fmt a " matches an existing "FMT A" and is rejected before anything
	''' is built.
	''' </summary>
	Private Sub AddNewFormat(ByVal oParentName As String, ByVal FormatName As String)
		Dim EnumUnitType As EnumUnitType

		' The PipeAndTubeList and HoseConnectorList nodes sit under the ConnectorList node, so
		' their formats must be looked up through it. All other lists are top-level nodes.
		If (oParentName = "PipeAndTubeList" Or oParentName = "HoseConnectorList") Then
			For lInt As Integer = 0 To Me.TreeViewListsNode.Nodes("ConnectorList").Nodes(oParentName).Nodes.Count - 1
				If (Me.TreeViewListsNode.Nodes("ConnectorList").Nodes(oParentName).Nodes(lInt).Text.ToUpperInvariant.Trim() = FormatName.ToUpperInvariant) Then
					MsgBox(resManager.GetString("FormatNameAlreadyExistsEnterADifferentName"), MsgBoxStyle.OkOnly, msgCaption)
					Return
				End If
			Next
		Else

			For lInt As Integer = 0 To Me.TreeViewListsNode.Nodes(oParentName).Nodes.Count - 1
				If (Me.TreeViewListsNode.Nodes(oParentName).Nodes(lInt).Text.ToUpperInvariant.Trim() = FormatName.ToUpperInvariant) Then
					MsgBox(resManager.GetString("FormatNameAlreadyExistsEnterADifferentName"), MsgBoxStyle.OkOnly, msgCaption)
					Return
				End If
			Next
		End If

		' oMetric decides which unit every column width below is given in.
		If (Me.oMetric = False) Then
			EnumUnitType = Settings.EnumUnitType.kImperial
		Else
			EnumUnitType = Settings.EnumUnitType.kMetric
		End If

		' Col is reused. After each column is stored in an array slot, it is replaced with a New
		' Columns, so each slot holds its own object.
		Dim itemFormat As New Formats()
		Dim Col As Columns = New Columns

		If (oParentName = "PartsList") Then
			Dim activeColumns As Columns()
			' ReDim with an upper bound of 1 gives two slots, 0 and 1, for the ItemID and Quantity
			' columns.
			ReDim activeColumns(1)

			Col.InternalName = "ItemID"
			Col.Name = resManager.GetString("ItemID")
			' The alignment value is the text of the "Left" resource string, not a fixed literal.
			Col.ColAlignment = resManager.GetString("Left")

			' Every default column in this method gets width 1 under imperial and 25 under metric,
			' passed together with the current unit type.
			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			' None of the default columns is marked as a design property.
			Col.IsDesignProperty = False
			activeColumns(0) = Col

			Col = New Columns
			Col.InternalName = "Quantity"
			Col.Name = resManager.GetString("Quantity")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(1) = Col

			itemFormat.Columns = activeColumns
			Col = Nothing

		ElseIf oParentName = "PortsList" Then

			Dim activeColumns As Columns()
			ReDim activeColumns(1)

			Col.InternalName = "ItemID"
			Col.Name = resManager.GetString("ItemID")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(0) = Col

			Col = New Columns
			Col.InternalName = "PortType"
			Col.Name = resManager.GetString("PortType")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(1) = Col

			itemFormat.Columns = activeColumns
			Col = Nothing

		ElseIf oParentName = "HoseAssemblyList" Then

			Dim activeColumns As Columns()
			ReDim activeColumns(1)

			Col.InternalName = "HoseID"
			Col.Name = resManager.GetString("HoseID")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If
			Col.IsDesignProperty = False
			activeColumns(0) = Col

			Col = New Columns
			Col.InternalName = "Quantity"
			Col.Name = resManager.GetString("Quantity")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(1) = Col

			itemFormat.Columns = activeColumns
			Col = Nothing

		ElseIf oParentName = "NetsList" Then

			Dim activeColumns As Columns()
			' NetsList gets three columns (upper bound 2): NetName, NetList and NetPressure.
			ReDim activeColumns(2)

			Col.InternalName = "NetName"
			Col.Name = resManager.GetString("NetName")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If
			Col.IsDesignProperty = False
			activeColumns(0) = Col

			Col = New Columns
			Col.InternalName = "NetList"
			Col.Name = resManager.GetString("NetList")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If
			Col.IsDesignProperty = False
			activeColumns(1) = Col

			Col = New Columns
			Col.InternalName = "NetPressure"
			Col.Name = resManager.GetString("NetPressure")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(2) = Col

			itemFormat.Columns = activeColumns
			Col = Nothing

		ElseIf oParentName = "DesignNote" Then

			Dim activeColumns As Columns()
			ReDim activeColumns(1)

			Col.InternalName = "ItemID"
			Col.Name = resManager.GetString("ItemID")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(0) = Col

			Col = New Columns
			Col.InternalName = "DesignNote"
			Col.Name = resManager.GetString("DesignNote")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(1) = Col

			itemFormat.Columns = activeColumns
		ElseIf oParentName = "ActuationList" Then

			Dim activeColumns As Columns()
			ReDim activeColumns(1)

			Col.InternalName = "SolenoidID"
			Col.Name = resManager.GetString("SolenoidID")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(0) = Col

			Col = New Columns
			Col.InternalName = "Function"
			Col.Name = resManager.GetString("Function")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(1) = Col

			itemFormat.Columns = activeColumns
			Col = Nothing

		ElseIf (oParentName = "PipeAndTubeList") Then

			Dim activeColumns As Columns()
			' PipeAndTubeList gets four columns (upper bound 3). Their display names come from
			' resource keys "Lineid", "FromInOptions" and "ToInOptions", which differ from the
			' internal names.
			ReDim activeColumns(3)

			Col.InternalName = "LineID"
			Col.Name = resManager.GetString("Lineid")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(0) = Col

			Col = New Columns
			Col.InternalName = "NominalSize"
			Col.Name = resManager.GetString("NominalSize")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(1) = Col

			Col = New Columns
			Col.InternalName = "From"
			Col.Name = resManager.GetString("FromInOptions")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If
			Col.IsDesignProperty = False
			activeColumns(2) = Col

			Col = New Columns
			Col.InternalName = "To"
			Col.Name = resManager.GetString("ToInOptions")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(3) = Col

			itemFormat.Columns = activeColumns
			Col = Nothing

		ElseIf (oParentName = "HoseConnectorList") Then

			Dim activeColumns As Columns()
			' HoseConnectorList matches PipeAndTubeList, except that the second column is
			' CutLength instead of NominalSize.
			ReDim activeColumns(3)

			Col.InternalName = "LineID"
			Col.Name = resManager.GetString("Lineid")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(0) = Col

			Col = New Columns
			Col.InternalName = "CutLength"
			Col.Name = resManager.GetString("CutLength")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If

			Col.IsDesignProperty = False
			activeColumns(1) = Col

			Col = New Columns
			Col.InternalName = "From"
			Col.Name = resManager.GetString("FromInOptions")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If
			Col.IsDesignProperty = False
			activeColumns(2) = Col

			Col = New Columns
			Col.InternalName = "To"
			Col.Name = resManager.GetString("ToInOptions")
			Col.ColAlignment = resManager.GetString("Left")

			If EnumUnitType = EnumUnitType.kImperial Then
				Col.SetWidthInCurrentUnit(EnumUnitType, 1)
			Else
				Col.SetWidthInCurrentUnit(EnumUnitType, 25)
			End If
			Col.IsDesignProperty = False
			activeColumns(3) = Col

			itemFormat.Columns = activeColumns
			Col = Nothing
		End If

		' Every new format starts with these defaults: upper case, 0.1 inch or 2.5 mm text,
		' heading "Above", ascending sort, and empty template and start cell.
		itemFormat.Name = FormatName
		itemFormat.HeaderUnit = True
		itemFormat.UpperCase = True
		itemFormat.TextSizeInch = 0.1
		itemFormat.TextSizeMM = 2.5
		itemFormat.Heading = "Above"
		itemFormat.Ascending = True
		itemFormat.TemplatePath = ""
		itemFormat.StartRow = ""
		itemFormat.StartColumn = ""
		Dim ListFormats() As Formats
		' Appends the new format. With two existing formats, UBound is 1, so the array grows to
		' upper bound 2 and the new format lands at index 2, which is Length - 1.
		ListFormats = ListSettings.Lists(oParentName).Format
		ReDim Preserve ListFormats(UBound(ListFormats) + 1)
		ListFormats(ListFormats.Length - 1) = itemFormat
		' ReDim Preserve creates a new array, so it must be assigned back to the list to take
		' effect.
		ListSettings.Lists(oParentName).Format = ListFormats

		' Rebuilding the tree from the settings makes the new format appear last, at the same
		' position it has in the array.
		PopulateFormatsSettingsValue(oParentName)

		If (oParentName = "PipeAndTubeList") Or (oParentName = "HoseConnectorList") Then
			TreeViewListsNode.Nodes("ConnectorList").Nodes(oParentName).Expand()
		Else
			TreeViewListsNode.Nodes(oParentName).Expand()
		End If

		' Clearing the text raises TextChanged, which disables Add again.
		TxtFormat.Text = String.Empty
	End Sub

	''' <summary>
	''' Add is disabled when the box is empty. It is enabled only when the text differs from
	''' lblFormattext; when the text equals it, the button keeps its previous state.
	''' </summary>
	Private Sub TxtFormat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFormat.TextChanged
		If TxtFormat.Text = String.Empty Then
			Me.ButtAddFormat.Enabled = False
            Return
        Else
            If TxtFormat.Text <> lblFormattext.Text Then
                Me.ButtAddFormat.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Renames the selected format. The Tag must have the form "oldNodeName;listName", and the text
    ''' must differ from the name shown when the node was selected.
    ''' </summary>
    Private Sub ButtModifyFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtModifyFormat.Click
        If TxtFormat.Text.Trim() = String.Empty Then
            Exit Sub
        End If
        If TxtFormat.Text <> lblFormattext.Text Then
            Dim nodeNames As String
            Dim FormatName As String = TxtFormat.Tag
            If FormatName Is Nothing Then
                MsgBox(resManager.GetString("SelectAList"), MsgBoxStyle.OkOnly, msgCaption)
                Return
            End If
            nodeNames = String.Empty
            ' When a list node is selected, the Tag has no ";". nodeNames then stays empty and the
            ' Tag itself is used as the list name.
            If FormatName.Contains(";") Then
                Dim nodeName(2) As String
                nodeName = FormatName.Split(";")
                FormatName = nodeName(1)
                nodeNames = nodeName(0)
            End If
            ' nodekey holds the matched node's position as text. If it stays empty, no node
            ' matched and nothing is renamed.
            Dim nodekey As String = String.Empty
            If (FormatName = "PipeAndTubeList") Or (FormatName = "HoseConnectorList") Then
                For lInt As Integer = 0 To Me.TreeViewListsNode.Nodes("ConnectorList").Nodes(FormatName).Nodes.Count - 1
                    ' The comparison ignores case and includes the node being renamed. So changing
                    ' only the letter case, for example "fmt" to "FMT", is reported as an existing
                    ' name and nothing is saved.
                    If (Me.TreeViewListsNode.Nodes("ConnectorList").Nodes(FormatName).Nodes(lInt).Text.ToUpperInvariant() = TxtFormat.Text.Trim().ToUpperInvariant) Then
                        MsgBox(resManager.GetString("FormatNameAlreadyExistsEnterADifferentName"), MsgBoxStyle.OkOnly, msgCaption)
                        Return
                    ElseIf (Me.TreeViewListsNode.Nodes("ConnectorList").Nodes(FormatName).Nodes(lInt).Name.ToUpperInvariant = nodeNames.ToUpperInvariant) Then
                        nodekey = CStr(lInt)
                    End If
                Next
                If nodekey <> String.Empty Then
                    ' The stored name is trimmed, as is the text the duplicate check above
                    ' compared.
                    ListSettings.Lists(FormatName).Format(CInt(nodekey)).Name = Me.TxtFormat.Text.Trim()
                    ' If the list's default format was the renamed one, compared ignoring case,
                    ' DefaultFormat follows the new name so it still refers to an existing format.
                    If (ListSettings.Lists(FormatName).DefaultFormat.ToUpperInvariant = nodeNames.ToUpperInvariant) Then
                        ListSettings.Lists(FormatName).DefaultFormat = Me.TxtFormat.Text.Trim()
                    End If
                    PopulateFormatsSettingsValue(FormatName)
                    ' After the rebuild, a list with a single format has that format's node
                    ' checked.
                    If Me.TreeViewListsNode.Nodes("ConnectorList").Nodes(FormatName).Nodes.Count = 1 Then
                        Me.TreeViewListsNode.Nodes("ConnectorList").Nodes(FormatName).Nodes(0).Checked = True
                    End If

                    Me.TreeViewListsNode.Nodes("ConnectorList").Nodes(FormatName).Expand()
                End If


            Else
                ' Same search, duplicate check and rename as the connector branch, but for
                ' top-level list nodes.
                For lInt As Integer = 0 To Me.TreeViewListsNode.Nodes(FormatName).Nodes.Count - 1
                    If (Me.TreeViewListsNode.Nodes(FormatName).Nodes(lInt).Text.ToUpperInvariant() = TxtFormat.Text.Trim().ToUpperInvariant) Then
                        MsgBox(resManager.GetString("FormatNameAlreadyExistsEnterADifferentName"), MsgBoxStyle.OkOnly, msgCaption)
                        Return
                    ElseIf (Me.TreeViewListsNode.Nodes(FormatName).Nodes(lInt).Name.ToUpperInvariant = nodeNames.ToUpperInvariant) Then
                        nodekey = CStr(lInt)
                    End If
                Next

                If nodekey <> String.Empty Then
                    ListSettings.Lists(FormatName).Format(CInt(nodekey)).Name = Me.TxtFormat.Text.Trim()
                    If (ListSettings.Lists(FormatName).DefaultFormat.ToUpperInvariant = nodeNames.ToUpperInvariant) Then
                        ListSettings.Lists(FormatName).DefaultFormat = Me.TxtFormat.Text.Trim()
                    End If
                    PopulateFormatsSettingsValue(FormatName)
                    If Me.TreeViewListsNode.Nodes(FormatName).Nodes.Count = 1 Then
                        Me.TreeViewListsNode.Nodes(FormatName).Nodes(0).Checked = True
                    End If
                    Me.TreeViewListsNode.Nodes(FormatName).Expand()
                End If
            End If
        End If
        ' The box is cleared only after a rename or an unchanged name. Every early Return above
        ' keeps the typed text so the user can correct it.
        TxtFormat.Text = String.Empty
	End Sub

#End Region

End Class
