' Shows one report section as a titled grid of three text columns, or a no-issues label when the
' section has nothing to list. Callers add rows with PopulateGrid, set IssuesFound and
' IsSubSection to choose which control shows and the title colour, then call SetPreferredHeight to
' size the control. Each added row re-sorts the grid on its first column. That sort runs through
' SortCompare, IsGreaterInPosition and SplitToTextAndNumberPart, so labels with numbers in them
' order by number rather than character by character.
Imports System.Windows.Forms

Public Class ShowReportUserControl1
    Private _IssuesFound As Boolean = False
    Private _IsSubSection As Boolean = False
    Public Property ControlHeaderText() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal Value As String)
            lblTitle.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' The size depends on the rows and the header setting, so call this after rows are added and
    ''' IssuesFound is set. With issues but no rows, the control shrinks to a fixed height. With
    ''' rows, it stretches to the grid's bottom, plus one pixel when headers are hidden. With no
    ''' issues, it takes a fixed height for the label.
    ''' </summary>
    Public Sub SetPreferredHeight()
        If IssuesFound Then
            If ShowReportDatagrid.RowCount < 1 Then
                Me.Height = 23
            Else
                Me.Height = ShowReportDatagrid.Top + ShowReportDatagrid.PreferredSize.Height + IIf(ColumnHeaderVisible, 0, 1)
            End If
        Else
            Me.Height = 43
        End If
    End Sub
    Public Property ColumnHeaderVisible() As Boolean
        Get
            Return ShowReportDatagrid.ColumnHeadersVisible
        End Get
        Set(ByVal Value As Boolean)
            ShowReportDatagrid.ColumnHeadersVisible = Value
        End Set
    End Property
    ''' <summary>
    ''' The grid and the no-issues label are shown in turn. The title is black for a subsection and
    ''' navy for a top-level section when there are issues, and gray otherwise.
    ''' </summary>
    Public Property IssuesFound() As Boolean
        Get
            Return _IssuesFound
        End Get
        Set(value As Boolean)
            _IssuesFound = value
            ShowReportDatagrid.Visible = _IssuesFound
            lblnoissuesfound.Visible = Not _IssuesFound
            If _IssuesFound = True Then
                If _IsSubSection Then
                    lblTitle.ForeColor = Color.Black
                Else
                    lblTitle.ForeColor = Color.Navy
                End If
            Else
                lblTitle.ForeColor = Color.Gray

            End If

        End Set
    End Property
    Public Property IsSubSection() As Boolean
        Get
            Return _IsSubSection
        End Get
        Set(value As Boolean)
            _IsSubSection = value
            If _IssuesFound = True Then
                If _IsSubSection Then
                    lblTitle.ForeColor = Color.Black
                Else
                    lblTitle.ForeColor = Color.Navy
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Each value is stored with a leading space. The grid needs at least three columns. Because
    ''' the whole grid is re-sorted on every call, rows stay in ascending column-0 order whatever
    ''' order they are added in.
    ''' </summary>
    Public Sub PopulateGrid(ByVal Coll1Value As String, ByVal Coll2Value As String, ByVal Coll3Value As String)
        Dim intRow As Integer
        intRow = ShowReportDatagrid.Rows.Add
        ShowReportDatagrid.Rows(intRow).Cells(0).Value = " " + Coll1Value
        ShowReportDatagrid.Rows(intRow).Cells(1).Value = " " + Coll2Value
        ShowReportDatagrid.Rows(intRow).Cells(2).Value = " " + Coll3Value
        ShowReportDatagrid.Columns(0).SortMode = DataGridViewColumnSortMode.Automatic
        Dim sortColumn As New DataGridViewColumn
        'sort by ascending order
        sortColumn = ShowReportDatagrid.Columns(0)
        Dim sortDirec As System.ComponentModel.ListSortDirection
        sortDirec = System.ComponentModel.ListSortDirection.Ascending
        ShowReportDatagrid.Sort(sortColumn, sortDirec)
    End Sub
    Public ReadOnly Property GridCount() As Object
        Get
            Return ShowReportDatagrid.RowCount
        End Get
    End Property
    ''' <summary>
    ''' Only column 0 gets the custom order; other columns keep the grid's default comparison. Each
    ''' pair is checked both ways, so SortResult is 1 when the first value ranks higher, -1 when the
    ''' second does, and 0 when neither does.
    ''' </summary>
    Private Sub ShowReportDatagrid_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles ShowReportDatagrid.SortCompare
        If e.Column.Index = 0 Then
            If IsGreaterInPosition(e.CellValue1.ToString, e.CellValue2.ToString) = True Then
                e.SortResult = 1
            Else
                If IsGreaterInPosition(e.CellValue2.ToString, e.CellValue1.ToString) = True Then
                    e.SortResult = -1
                Else
                    e.SortResult = 0
                End If
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the first string ranks strictly above the second. If both leading
    ''' parts are numbers, they are compared as numbers. If neither is, they are compared as
    ''' case-insensitive text. On a tie, the trailing parts decide: by absolute value when both are
    ''' numeric, otherwise as uppercase text. Example: "Pump2" vs "Pump10" splits to PUMP/2 and
    ''' PUMP/10, so 10 is greater and Pump2 sorts first.
    ''' </summary>
    Public Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim StringBeingComapre1 As String = String.Empty
        Dim StringBeingComapre2 As String = String.Empty
        Dim StringComapreWith1 As String = String.Empty
        Dim StringComapreWith2 As String = String.Empty
        IsGreaterInPosition = False
        SplitToTextAndNumberPart(StringToComapre, StringBeingComapre1, StringBeingComapre2)
        SplitToTextAndNumberPart(StringComapreWith, StringComapreWith1, StringComapreWith2)
        If IsNumeric(StringBeingComapre1) And IsNumeric(StringComapreWith1) Then
            If CDbl(StringBeingComapre1) > CDbl(StringComapreWith1) Then
                IsGreaterInPosition = True
            ElseIf CDbl(StringBeingComapre1) < CDbl(StringComapreWith1) Then
                IsGreaterInPosition = False
            ElseIf CDbl(StringBeingComapre1) = CDbl(StringComapreWith1) Then
                If IsNumeric(StringBeingComapre2) And IsNumeric(StringComapreWith2) Then
                    IsGreaterInPosition = Math.Abs(CDbl(StringBeingComapre2)) > Math.Abs(CDbl(StringComapreWith2))
                ElseIf UCase(StringBeingComapre2) > UCase(StringComapreWith2) Then
                    IsGreaterInPosition = True
                Else
                    IsGreaterInPosition = False
                End If
            Else
            End If
        ElseIf Not IsNumeric(StringBeingComapre1) And Not IsNumeric(StringComapreWith1) Then
            If UCase(StringBeingComapre1) > UCase(StringComapreWith1) Then
                IsGreaterInPosition = True
            ElseIf UCase(StringBeingComapre1) < UCase(StringComapreWith1) Then
                IsGreaterInPosition = False
            ElseIf UCase(StringBeingComapre1) = UCase(StringComapreWith1) Then
                If IsNumeric(StringBeingComapre2) And IsNumeric(StringComapreWith2) Then
                    If Math.Abs(CDbl(StringBeingComapre2)) > Math.Abs(CDbl(StringComapreWith2)) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                Else
                    If UCase(StringBeingComapre2) > UCase(StringComapreWith2) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False

                    End If
                End If
            Else
            End If
        Else
            ' When one leading part is a number and the other is text, the whole strings are
            ' compared as uppercase text.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                IsGreaterInPosition = True
            Else
                IsGreaterInPosition = False
            End If
        End If
    End Function
    Private Function TempCDouble(ByVal input As String) As Double
        If input.Contains("/") Or IsNumeric(input) Then
            Return PublicFunctions.EvaluateToDouble(input)
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' Trims the input, then splits off a numeric prefix or suffix. A fully numeric string, or one
    ''' with no digit at either end, goes entirely into FirstPart.
    ''' </summary>
    Public Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)

        FirstPart = ""
        SecondPart = ""
        TextToSplit = Trim(TextToSplit)
        Dim TextLen As Integer = Len(TextToSplit)
        Dim NextSpaceLoc As Integer
        If IsNumeric(TextToSplit) Then
            FirstPart = TextToSplit
        ElseIf IsNumeric(Strings.Left(TextToSplit, 1)) Then

            ' Every numeric prefix overwrites the previous one, so the longest wins. For example,
            ' "12A" becomes "12" and "A".
            For NextSpaceLoc = 1 To TextLen
                If IsNumeric(Strings.Left(TextToSplit, NextSpaceLoc)) Then
                    FirstPart = Strings.Left(TextToSplit, NextSpaceLoc)
                    SecondPart = Strings.Right(TextToSplit, TextLen - NextSpaceLoc)
                End If

            Next
        ElseIf IsNumeric(Strings.Right(TextToSplit, 1)) Then
            ' The longest numeric suffix likewise wins. For example, "Pump10" becomes "Pump" and
            ' "10".
            For NextSpaceLoc = 1 To TextLen
                If IsNumeric(Strings.Right(TextToSplit, NextSpaceLoc)) Then
                    SecondPart = Strings.Right(TextToSplit, NextSpaceLoc)
                    FirstPart = Strings.Left(TextToSplit, TextLen - NextSpaceLoc)
                End If

            Next
        Else
            FirstPart = TextToSplit
        End If
    End Sub
End Class
