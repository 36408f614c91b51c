Namespace Global.VESTDataGridViewAutoFilter

    ''' <summary>
    ''' A column header that filters the grid's rows on one of the column's values. The grid must be
    ''' bound to a BindingSource over a DataTable; the filter is set on that BindingSource.
    ''' </summary>
    Public Class DataGridViewAutoFilterColumnHeaderCell
        Inherits DataGridViewColumnHeaderCell

        Private Const AllValues As String = "(All)"
        Private ReadOnly filterList As New ListBox()
        Private ReadOnly dropDownList As New ToolStripDropDown()
        Private columnFilter As String = String.Empty

        ''' <summary>
        ''' Takes over the text, style and tool tip of the header cell it replaces.
        ''' </summary>
        Public Sub New(ByVal oldHeaderCell As DataGridViewColumnHeaderCell)
            MyBase.New()
            Me.Value = oldHeaderCell.Value
            Me.Style = oldHeaderCell.Style
            Me.ToolTipText = oldHeaderCell.ToolTipText
            Dim host As New ToolStripControlHost(filterList)
            host.AutoSize = False
            dropDownList.Items.Add(host)
            AddHandler filterList.Click, AddressOf FilterList_Click
        End Sub

        Public Sub New()
            Me.New(New DataGridViewColumnHeaderCell())
        End Sub

        Public Overrides Function Clone() As Object
            Return New DataGridViewAutoFilterColumnHeaderCell(Me)
        End Function

        Private ReadOnly Property Source As BindingSource
            Get
                If DataGridView Is Nothing Then Return Nothing
                Return TryCast(DataGridView.DataSource, BindingSource)
            End Get
        End Property

        ''' <summary>
        ''' Lists the column's distinct values, and "(All)" first, under the header.
        ''' </summary>
        Public Sub ShowDropDownList()
            Dim bs As BindingSource = Source
            If bs Is Nothing OrElse OwningColumn Is Nothing Then Return
            Dim table As DataTable = TryCast(bs.DataSource, DataTable)
            If table Is Nothing OrElse Not table.Columns.Contains(OwningColumn.DataPropertyName) Then Return
            Dim values As New SortedSet(Of String)
            For Each row As DataRow In table.Rows
                values.Add(row(OwningColumn.DataPropertyName).ToString())
            Next
            filterList.Items.Clear()
            filterList.Items.Add(AllValues)
            For Each value As String In values
                filterList.Items.Add(value)
            Next
            filterList.Size = New Size(Math.Max(OwningColumn.Width, 120), Math.Min(filterList.Items.Count, 12) * filterList.ItemHeight + 4)
            dropDownList.Items(0).Size = filterList.Size
            Dim bounds As Rectangle = DataGridView.GetCellDisplayRectangle(ColumnIndex, -1, False)
            dropDownList.Show(DataGridView, New Point(bounds.Left, bounds.Bottom))
        End Sub

        Private Sub FilterList_Click(ByVal sender As Object, ByVal e As EventArgs)
            If filterList.SelectedItem Is Nothing Then Return
            ApplyFilter(filterList.SelectedItem.ToString())
            dropDownList.Close()
        End Sub

        ''' <summary>
        ''' Keeps the rows whose value in this column is Value ("(All)" keeps every row); the
        ''' filters of the other columns stay.
        ''' </summary>
        Public Sub ApplyFilter(ByVal Value As String)
            Dim bs As BindingSource = Source
            If bs Is Nothing Then Return
            Dim columnName As String = OwningColumn.DataPropertyName.Replace("]", "\]")
            Dim newFilter As String = If(Value = AllValues, String.Empty,
                String.Format("Convert([{0}], 'System.String') = '{1}'", columnName, Value.Replace("'", "''")))
            Dim filters As New List(Of String)
            For Each part As String In If(bs.Filter, String.Empty).Split(New String() {" AND "}, StringSplitOptions.RemoveEmptyEntries)
                If part <> "(" & columnFilter & ")" Then filters.Add(part)
            Next
            If newFilter <> String.Empty Then filters.Add("(" & newFilter & ")")
            columnFilter = newFilter
            bs.Filter = String.Join(" AND ", filters)
        End Sub

        ''' <summary>
        ''' "n of m records found" while a filter is set on the grid's rows, else "".
        ''' </summary>
        Public Shared Function GetFilterStatus(ByVal dataGridView As DataGridView) As String
            If dataGridView Is Nothing Then Return String.Empty
            Dim bs As BindingSource = TryCast(dataGridView.DataSource, BindingSource)
            If bs Is Nothing OrElse String.IsNullOrEmpty(bs.Filter) Then Return String.Empty
            Dim table As DataTable = TryCast(bs.DataSource, DataTable)
            If table Is Nothing Then Return String.Empty
            Return String.Format("{0} of {1} records found", bs.Count, table.Rows.Count)
        End Function
    End Class
End Namespace
