' The check list is a separate control hosted in a ToolStripDropDown that is shown in place of the
' combo's native list. It holds its own copy of the combo's Items. SyncItems rebuilds that copy
' before any check is read or set and on each drop-down, so an index always refers to the combo's
' current items. Text is rewritten from the check states on every ItemCheck event.
Namespace VESTCheckComboBox

    ''' <summary>
    ''' A combo box whose list has a check box on each item. Its text is the checked items joined by
    ''' ValueSeparator; the list drops down in place of the combo's own.
    ''' </summary>
    Public Class CheckedComboBox
        Inherits ComboBox

        Private ReadOnly checkedList As New CheckedListBox()
        Private ReadOnly dropDownList As New ToolStripDropDown()

        Public Property ValueSeparator As String = ", "

        Public Sub New()
            MyBase.New()
            checkedList.BorderStyle = BorderStyle.None
            checkedList.IntegralHeight = False
            ' AutoSize is off so that the size set in OnDropDown is the size the host keeps.
            Dim host As New ToolStripControlHost(checkedList)
            host.AutoSize = False
            host.Margin = Padding.Empty
            host.Padding = Padding.Empty
            dropDownList.Padding = Padding.Empty
            dropDownList.Items.Add(host)
            AddHandler checkedList.ItemCheck, AddressOf List_ItemCheck
        End Sub

        Public Property CheckOnClick As Boolean
            Get
                Return checkedList.CheckOnClick
            End Get
            Set(ByVal value As Boolean)
                checkedList.CheckOnClick = value
            End Set
        End Property

        ''' <summary>
        ''' The checked items joined by ValueSeparator.
        ''' </summary>
        Public ReadOnly Property WindowText As String
            Get
                SyncItems()
                Dim names As New List(Of String)
                For Each item As Object In checkedList.CheckedItems
                    names.Add(item.ToString())
                Next
                Return String.Join(ValueSeparator, names)
            End Get
        End Property

        Public Function GetItemChecked(ByVal index As Integer) As Boolean
            SyncItems()
            Return checkedList.GetItemChecked(index)
        End Function

        Public Sub SetItemChecked(ByVal index As Integer, ByVal value As Boolean)
            SetItemCheckState(index, If(value, CheckState.Checked, CheckState.Unchecked))
        End Sub

        Public Sub SetItemCheckState(ByVal index As Integer, ByVal value As CheckState)
            SyncItems()
            checkedList.SetItemCheckState(index, value)
        End Sub

        ''' <summary>
        ''' The check list follows the combo's items; an item keeps its check while it stays.
        ''' </summary>
        Private Sub SyncItems()
            ' Any difference in count or in an item (by Object.Equals) causes a full rebuild.
            Dim same As Boolean = checkedList.Items.Count = Items.Count
            For i As Integer = 0 To Items.Count - 1
                If Not same Then Exit For
                same = Object.Equals(checkedList.Items(i), Items(i))
            Next
            If same Then Return
            ' Checks are carried over by ToString text, so after a rebuild every item whose text
            ' matches a previously checked item is checked.
            Dim wasChecked As New HashSet(Of String)
            For Each item As Object In checkedList.CheckedItems
                wasChecked.Add(item.ToString())
            Next
            ' Detaching the handler keeps the rebuild from running List_ItemCheck and rewriting
            ' Text.
            RemoveHandler checkedList.ItemCheck, AddressOf List_ItemCheck
            checkedList.Items.Clear()
            For Each item As Object In Items
                checkedList.Items.Add(item, wasChecked.Contains(item.ToString()))
            Next
            AddHandler checkedList.ItemCheck, AddressOf List_ItemCheck
        End Sub

        Private Sub List_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
            Dim names As New List(Of String)
            For i As Integer = 0 To checkedList.Items.Count - 1
                ' ItemCheck fires before the state changes, so the item being changed is read from
                ' e.NewValue. For example, with A checked and the user checking C, names is A and
                ' C, and Text becomes "A, C".
                Dim isChecked As Boolean = If(i = e.Index, e.NewValue = CheckState.Checked, checkedList.GetItemChecked(i))
                If isChecked Then names.Add(checkedList.Items(i).ToString())
            Next
            Text = String.Join(ValueSeparator, names)
        End Sub

        Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
            MyBase.OnDropDown(e)
            SyncItems()
            ' The list is as wide as the combo and shows 1 to 12 rows. With 20 items and an
            ' ItemHeight of 15, the height is 12*15+4=184; an empty combo gets 1*15+4=19.
            checkedList.Size = New Size(Width, Math.Min(Math.Max(Items.Count, 1), 12) * checkedList.ItemHeight + 4)
            dropDownList.Items(0).Size = checkedList.Size
            dropDownList.Show(Me, New Point(0, Height))
            ' The native list is closed once the current message has been handled, so only the
            ' checked list stays open.
            BeginInvoke(New MethodInvoker(Sub() DroppedDown = False))
        End Sub
    End Class
End Namespace
