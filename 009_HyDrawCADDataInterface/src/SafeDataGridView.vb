''' <summary>
''' The grid of the search results. A row that changes while the grid paints (the data source is
''' replaced under it) ends that paint; the grid paints again on the next refresh instead of failing.
''' </summary>
Public Class SafeDataGridView
    Inherits DataGridView

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Try
            MyBase.OnPaint(e)
        Catch ex As InvalidOperationException
            Invalidate()
        Catch ex As IndexOutOfRangeException
            Invalidate()
        End Try
    End Sub
End Class
