' A WinForms user control that puts a PropertyGrid above a list of accessories and a list of
' linked documents, with a strip of buttons and check boxes across the top. Setting SelectedObject
' wraps the object in an ObjectView, a custom type descriptor that builds one Row for each
' PropertySpec or for each member of a system. An edit in the grid goes through Row.SetValue into
' that spec's Value. Clicks are not handled here: they are raised as events, with the list's
' selected item where one is needed. The visibility properties find buttons by the Name given in
' New, so those names must match.
Imports System.ComponentModel

''' <summary>
''' The property grid of the property palette (021). For a component, port, envelope or connection:
''' its item ID, model and design data as rows of a WinForms PropertyGrid, each row setting the
''' value of its PropertySpec (the object's system is told, and the palette writes the change to
''' the drawing); below them its accessories and linked files; above them the buttons whose clicks
''' the palette handles. For a HyDSystem: its objects by item ID (the row's value is the object)
''' and its system accessories.
''' </summary>
Public Class HyDrawPropertyGrid
    Inherits UserControl

    ''' <summary>
    ''' PropGridEnter passes the grid's selected row, which is Nothing when no row is selected yet.
    ''' </summary>
    Public Event PropGridEnter(ByVal sender As Object, ByVal e As GridItem)
    Public Event PropGridMouseClick(ByVal sender As Object, ByVal e As GridItem)
    Public Event SelectedGridItemChanged(ByVal sender As Object, ByVal e As SelectedGridItemChangedEventArgs)
    Public Event ModelDataFetchButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ModelDataSaveButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ModelDataConfigureCartridge(ByVal sender As Object, ByVal e As EventArgs)
    Public Event NoteButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ConnectionLineSize(ByVal sender As Object, ByVal e As EventArgs)
    Public Event EditPortConnectionData(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AccessoryFetchButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AccessoryNewButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' The Save and Delete events carry the list's SelectedItem, which is Nothing when nothing in
    ''' the list is selected.
    ''' </summary>
    Public Event AccessorySaveButtonClick(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Public Event AccessoryDeleteButtonClick(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Public Event SystemAccessoryFetchButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SystemAccessoryNewFetchButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SystemAccessorySaveButtonClick(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Public Event SystemAccessoryDeleteButtonClick(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Public Event DocumentFetchButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DocumentDeleteButtonClick(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Public Event CADFilesFetchButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CADFilesDeleteButtonClick(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Public Event IncludeInPartListClick(ByVal checkedstatus As Boolean)
    Public Event PluggedPortClick(ByVal checkedstatus As Boolean)

    ''' <summary>
    ''' With categorized sorting, rows are grouped under the CategoryAttribute that each Row gets,
    ''' such as "Symbol", "Model Data" or "Design Data".
    ''' </summary>
    Friend WithEvents Grid As New PropertyGrid With {.Name = "Grid", .Dock = DockStyle.Fill, .ToolbarVisible = False, .PropertySort = PropertySort.Categorized}
    ''' <summary>
    ''' A horizontal split puts Panel1 (the grid) above Panel2 (the two lists).
    ''' </summary>
    Friend WithEvents Split As New SplitContainer With {.Name = "Split", .Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
    Friend WithEvents AccessoryList As New ListBox With {.Name = "AccessoryList", .Dock = DockStyle.Fill}
    ''' <summary>
    ''' Docked at the bottom of Panel2, this list leaves the rest of the panel to AccessoryList,
    ''' which fills it.
    ''' </summary>
    Friend WithEvents DocumentList As New ListBox With {.Name = "DocumentList", .Dock = DockStyle.Bottom, .Height = 60}
    Private ReadOnly Buttons As New FlowLayoutPanel With {.Name = "Buttons", .Dock = DockStyle.Top, .AutoSize = True}
    Private ReadOnly ToolTips As New ToolTip
    ''' <summary>
    ''' Only one of these two holds a selection at a time: each setter clears the other, so IsSystem
    ''' is False while several objects are shown.
    ''' </summary>
    Private mvarSelectedObject As Object
    Private mvarSelectedObjects As Object()

    Public Sub New()
        Split.Panel1.Controls.Add(Grid)
        Split.Panel2.Controls.Add(AccessoryList)
        Split.Panel2.Controls.Add(DocumentList)
        ' WinForms docks the last-added control first, so Buttons takes the top strip and Split
        ' fills the space below it.
        Controls.Add(Split)
        Controls.Add(Buttons)
        ' The tool tips (SetToolTips) are given to the first ten buttons in this order.
        AddButton("ModelFetch", "Fetch", Sub() RaiseEvent ModelDataFetchButtonClick(Me, EventArgs.Empty))
        AddButton("ModelSave", "Save", Sub() RaiseEvent ModelDataSaveButtonClick(Me, EventArgs.Empty))
        AddButton("Note", "Note", Sub() RaiseEvent NoteButtonClick(Me, EventArgs.Empty))
        ' IsSystem is checked at click time, so the same button raises the system event or the
        ' object event depending on what is shown when it is clicked.
        AddButton("AccessoryNew", "New", Sub() If IsSystem Then RaiseEvent SystemAccessoryNewFetchButtonClick(Me, EventArgs.Empty) Else RaiseEvent AccessoryNewButtonClick(Me, EventArgs.Empty))
        AddButton("AccessoryDelete", "Delete", Sub() If IsSystem Then RaiseEvent SystemAccessoryDeleteButtonClick(Me, EventArgs.Empty, AccessoryList.SelectedItem) Else RaiseEvent AccessoryDeleteButtonClick(Me, EventArgs.Empty, AccessoryList.SelectedItem))
        ' The check box sits in the same panel as the buttons, so ButtonShown finds it by name and
        ' SetToolTips counts it by position.
        Dim Include As New CheckBox With {.Name = "IncludeInPartList", .Text = "In parts list", .AutoSize = True, .Checked = True}
        ' 021 reads True as the item taken out of the parts list.
        AddHandler Include.Click, Sub() RaiseEvent IncludeInPartListClick(Not Include.Checked)
        Buttons.Controls.Add(Include)
        ' This button and CompleteCartrigeInfo both raise ModelDataConfigureCartridge.
        AddButton("ConfigureCartridge", "Configure", Sub() RaiseEvent ModelDataConfigureCartridge(Me, EventArgs.Empty))
        AddButton("CompleteCartrigeInfo", "Cartridge", Sub() RaiseEvent ModelDataConfigureCartridge(Me, EventArgs.Empty))
        AddButton("LineSize", "Line size", Sub() RaiseEvent ConnectionLineSize(Me, EventArgs.Empty))
        AddButton("EditPortData", "Port data", Sub() RaiseEvent EditPortConnectionData(Me, EventArgs.Empty))
        AddButton("AccessoryFetch", "Accessory", Sub() If IsSystem Then RaiseEvent SystemAccessoryFetchButtonClick(Me, EventArgs.Empty) Else RaiseEvent AccessoryFetchButtonClick(Me, EventArgs.Empty))
        AddButton("AccessorySave", "Save accessory", Sub() If IsSystem Then RaiseEvent SystemAccessorySaveButtonClick(Me, EventArgs.Empty, AccessoryList.SelectedItem) Else RaiseEvent AccessorySaveButtonClick(Me, EventArgs.Empty, AccessoryList.SelectedItem))
        AddButton("DocumentFetch", "Document", Sub() RaiseEvent DocumentFetchButtonClick(Me, EventArgs.Empty))
        AddButton("DocumentDelete", "Delete document", Sub() RaiseEvent DocumentDeleteButtonClick(Me, EventArgs.Empty, DocumentList.SelectedItem))
        AddButton("CADFilesFetch", "CAD file", Sub() RaiseEvent CADFilesFetchButtonClick(Me, EventArgs.Empty))
        AddButton("CADFilesDelete", "Delete CAD file", Sub() RaiseEvent CADFilesDeleteButtonClick(Me, EventArgs.Empty, DocumentList.SelectedItem))
        Dim Plugged As New CheckBox With {.Name = "PluggedPort", .Text = "Plugged", .AutoSize = True}
        ' A check box toggles Checked before it raises Click, so the handler reads the new state
        ' and passes it on as is.
        AddHandler Plugged.Click, Sub() RaiseEvent PluggedPortClick(Plugged.Checked)
        Buttons.Controls.Add(Plugged)
    End Sub

    ''' <summary>
    ''' The button's Name is the key that ButtonShown and ModelSaveButtonEnabled use to look it up.
    ''' </summary>
    Private Sub AddButton(ByVal Name As String, ByVal Text As String, ByVal OnClick As Action)
        Dim b As New Button With {.Name = Name, .Text = Text, .AutoSize = True}
        AddHandler b.Click, Sub() OnClick()
        Buttons.Controls.Add(b)
    End Sub

    ''' <summary>
    ''' Also False when SelectedObjects was set, because that setter clears mvarSelectedObject.
    ''' </summary>
    Private ReadOnly Property IsSystem As Boolean
        Get
            Return TypeOf mvarSelectedObject Is HyDSystem
        End Get
    End Property

    Private Property ButtonShown(ByVal Name As String) As Boolean
        Get
            ' The string indexer of Controls returns Nothing for a name that is not in the panel,
            ' so an unknown name makes this throw.
            Return Buttons.Controls(Name).Visible
        End Get
        Set(ByVal value As Boolean)
            Buttons.Controls(Name).Visible = value
        End Set
    End Property

    Public Property SymbolLibraryPathString As String = String.Empty

    ''' <summary>
    ''' The object shown: a component, port, envelope, connection or a HyDSystem; Nothing empties
    ''' the grid.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelectedObject As Object
        Get
            Return mvarSelectedObject
        End Get
        Set(ByVal value As Object)
            mvarSelectedObject = value
            mvarSelectedObjects = Nothing
            ' Each assignment builds a new ObjectView, so the rows are read afresh from the
            ' object's property sets.
            Grid.SelectedObject = If(value Is Nothing, Nothing, New ObjectView(value))
            AccessoryList.Items.Clear()
            DocumentList.Items.Clear()
            ' A system shows its system accessories and any other ComponentBase shows its own; an
            ' object of any other type leaves both lists empty.
            Dim Accs As Accessories = If(TryCast(value, HyDSystem)?.Accessories, TryCast(value, ComponentBase)?.Accessories)
            If Accs IsNot Nothing Then
                For Each a As Accessory In Accs
                    AccessoryList.Items.Add(a)
                Next
            End If
            Dim Linked As LinkedData = TryCast(value, ComponentBase)?.LinkedData
            If Linked IsNot Nothing Then
                ' Documents come first, then geometries, in one list; a missing collection counts
                ' as empty.
                For Each d As LinkedDocument In If(Linked.LinkedDocuments, New LinkedDocuments).Concat(If(Linked.LinkedGeometries, New LinkedDocuments))
                    DocumentList.Items.Add(d)
                Next
            End If
            ' The lists show each accessory's NameID and each document's FileName.
            AccessoryList.DisplayMember = "NameID"
            DocumentList.DisplayMember = "FileName"
        End Set
    End Property

    ''' <summary>
    ''' Several objects shown at once: the rows they share, a value set in all of them.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelectedObjects As Object()
        Get
            Return mvarSelectedObjects
        End Get
        Set(ByVal value As Object())
            mvarSelectedObjects = value
            ' Nothing clears only the array and leaves the grid and the single selection as they
            ' were.
            If value Is Nothing Then Exit Property
            mvarSelectedObject = Nothing
            ' Each object gets its own view, and the PropertyGrid shows only the rows whose names
            ' match in every one; a row's name is its category and key, such as "Model
            ' Data.Pressure".
            Grid.SelectedObjects = value.Select(Function(o) CObj(New ObjectView(o))).ToArray()
        End Set
    End Property

    Public Property ModelFetchButtonVisible As Boolean
        Get
            Return ButtonShown("ModelFetch")
        End Get
        Set(ByVal value As Boolean)
            ButtonShown("ModelFetch") = value
        End Set
    End Property

    Public Property ModelSaveButtonVisible As Boolean
        Get
            Return ButtonShown("ModelSave")
        End Get
        Set(ByVal value As Boolean)
            ButtonShown("ModelSave") = value
        End Set
    End Property

    ''' <summary>
    ''' This works on the button directly rather than through ButtonShown, because it sets Enabled,
    ''' not Visible.
    ''' </summary>
    Public Property ModelSaveButtonEnabled As Boolean
        Get
            Return Buttons.Controls("ModelSave").Enabled
        End Get
        Set(ByVal value As Boolean)
            Buttons.Controls("ModelSave").Enabled = value
        End Set
    End Property

    Public Property CompleteCartrigeInfoVisible As Boolean
        Get
            Return ButtonShown("CompleteCartrigeInfo")
        End Get
        Set(ByVal value As Boolean)
            ButtonShown("CompleteCartrigeInfo") = value
        End Set
    End Property

    Public Property IncludeinPartListVisible As Boolean
        Get
            Return ButtonShown("IncludeInPartList")
        End Get
        Set(ByVal value As Boolean)
            ButtonShown("IncludeInPartList") = value
        End Set
    End Property

    Public Property AcessoryGridVisible As Boolean
        Get
            Return Not Split.Panel2Collapsed
        End Get
        Set(ByVal value As Boolean)
            ' Collapsing Panel2 hides both the accessory list and the document list, and the grid
            ' takes the whole height.
            Split.Panel2Collapsed = Not value
        End Set
    End Property

    ''' <summary>
    ''' Whether an envelope's rows are shown; they are rows of the same grid.
    ''' </summary>
    Public Property EnvelopeGridVisible As Boolean = True

    Public Sub SetSpliterDistance(ByVal Distance As Integer)
        ' A distance outside the allowed range is ignored instead of being passed on. For example,
        ' with Height 300 and both minimum sizes 25, only 26 to 274 is applied.
        If Distance > Split.Panel1MinSize AndAlso Distance < Split.Height - Split.Panel2MinSize Then Split.SplitterDistance = Distance
    End Sub

    Public Sub SetToolTips(ByVal Tips() As String)
        ' Tips go by position over every control in the panel, check boxes included, so Tips(5)
        ' goes to the IncludeInPartList check box. Extra tips, or controls beyond the last tip,
        ' are skipped.
        For i As Integer = 0 To Math.Min(Tips.Length, Buttons.Controls.Count) - 1
            ToolTips.SetToolTip(Buttons.Controls(i), Tips(i))
        Next
    End Sub

    ''' <summary>
    ''' Selects the row of the system's object with this item ID.
    ''' </summary>
    Public Sub HighLightItem(ByVal ItemID As String)
        ' The search starts from the current selection and climbs to the root, so with no row
        ' selected it does nothing.
        Dim Root As GridItem = Grid.SelectedGridItem
        If Root Is Nothing Then Exit Sub
        While Root.Parent IsNot Nothing
            Root = Root.Parent
        End While
        ' Only two levels are searched, categories and then their rows, and the match on the row's
        ' label is exact; for a system the label is the item ID value.
        For Each Category As GridItem In Root.GridItems
            For Each Row As GridItem In Category.GridItems
                If Row.Label = ItemID Then Row.Select() : Exit Sub
            Next
        Next
    End Sub

    Private Sub Grid_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Grid.Enter
        RaiseEvent PropGridEnter(Me, Grid.SelectedGridItem)
    End Sub

    Private Sub Grid_SelectedGridItemChanged(ByVal sender As Object, ByVal e As SelectedGridItemChangedEventArgs) Handles Grid.SelectedGridItemChanged
        RaiseEvent SelectedGridItemChanged(Me, e)
        ' Any selection of a property row raises this, whether it came from the keyboard or the
        ' mouse.
        If e.NewSelection IsNot Nothing AndAlso e.NewSelection.GridItemType = GridItemType.Property Then RaiseEvent PropGridMouseClick(Me, e.NewSelection)
    End Sub

    ''' <summary>
    ''' The rows of an object as the grid shows them.
    ''' </summary>
    Private Class ObjectView
        Inherits CustomTypeDescriptor

        ''' <summary>
        ''' Built once in the constructor; both GetProperties overloads return it and ignore the
        ''' attribute filter.
        ''' </summary>
        Private ReadOnly Rows As New PropertyDescriptorCollection(Nothing)

        Public Sub New(ByVal Obj As Object)
            Dim Sys As HyDSystem = TryCast(Obj, HyDSystem)
            If Sys IsNot Nothing Then
                For Each Kind As KeyValuePair(Of String, IEnumerable) In {New KeyValuePair(Of String, IEnumerable)("Components", Sys.Components), New KeyValuePair(Of String, IEnumerable)("Ports", Sys.Ports),
                                                                          New KeyValuePair(Of String, IEnumerable)("Envelopes", Sys.Envelopes), New KeyValuePair(Of String, IEnumerable)("Connections", Sys.Connections)}
                    For Each Item As ComponentBase In Kind.Value
                        ' ShapeID keeps the row names unique, and the label is the item ID value,
                        ' or "" when the symbol has none. The target is the object itself, which
                        ' makes the row read-only and shown through ItemConverter.
                        Rows.Add(New Row(Kind.Key, Item.Symbol.ShapeID, If(Item.Symbol.ItemID?.Value, ""), Item))
                    Next
                Next
            End If
            Dim Comp As ComponentBase = TryCast(Obj, ComponentBase)
            ' A HyDSystem is not a ComponentBase, so its view ends here with only the object rows.
            If Comp Is Nothing Then Exit Sub
            If Comp.Symbol.ItemID IsNot Nothing Then Rows.Add(New Row("Symbol", "ItemID", Comp.Symbol.ItemID.Name, Comp.Symbol.ItemID))
            For Each Kind As KeyValuePair(Of String, Properties) In {New KeyValuePair(Of String, Properties)("Model Data", Comp.ModelData), New KeyValuePair(Of String, Properties)("Design Data", Comp.DesignData)}
                For Each p As PropertySpec In Kind.Value
                    ' The category prefix keeps "Model Data.X" and "Design Data.X" apart even when
                    ' both sets hold a property X.
                    Rows.Add(New Row(Kind.Key, p.InternalName, p.Name, p))
                Next
            Next
        End Sub

        Public Overrides Function GetProperties() As PropertyDescriptorCollection
            Return Rows
        End Function

        Public Overrides Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection
            Return Rows
        End Function

        Public Overrides Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object
            ' The view is the component handed to the Row methods, which ignore it and work on
            ' their own Target.
            Return Me
        End Function

    End Class

    ''' <summary>
    ''' One row: a PropertySpec, whose value it shows and sets, or an object of a system, shown by
    ''' its component type.
    ''' </summary>
    Private Class Row
        Inherits PropertyDescriptor

        Private ReadOnly Target As Object
        Private ReadOnly Label As String

        Public Sub New(ByVal Category As String, ByVal Key As String, ByVal Label As String, ByVal Target As Object)
            ' The name given here is what the grid matches on when several objects are shown
            ' together.
            MyBase.New(Category & "." & Key, {New CategoryAttribute(Category)})
            Me.Label = Label
            Me.Target = Target
        End Sub

        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return Label
            End Get
        End Property

        Public Overrides ReadOnly Property Description As String
            Get
                Return Label
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(ObjectView)
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                ' Only a PropertySpec row that is not IsReadonly can be edited; object rows are
                ' always read-only.
                Return Not TypeOf Target Is PropertySpec OrElse CType(Target, PropertySpec).IsReadonly
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                ' Spec rows are typed as String so the grid edits them as plain text.
                Return If(TypeOf Target Is PropertySpec, GetType(String), Target.GetType())
            End Get
        End Property

        Public Overrides ReadOnly Property Converter As TypeConverter
            Get
                ' Object rows use ItemConverter so the cell shows the object's component type
                ' instead of its type name.
                Return If(TypeOf Target Is PropertySpec, MyBase.Converter, New ItemConverter)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return If(TypeOf Target Is PropertySpec, CType(Target, PropertySpec).Value, Target)
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Only PropertySpec rows are writable, so this cast holds whenever the grid calls
            ' SetValue.
            CType(Target, PropertySpec).Value = CStr(value)
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            ' Returning False means the grid never shows a value in bold as changed from its
            ' default.
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Shows an object of a system by its component type.
    ''' </summary>
    Private Class ItemConverter
        Inherits TypeConverter

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            ' The destination type is ignored; a value that is not a ComponentBase, or that has no
            ' ComponentType, shows as empty text.
            Return If(TryCast(value, ComponentBase)?.ComponentType, "")
        End Function

    End Class

End Class
