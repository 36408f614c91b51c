' A report section control that shows a title, an eight-column grid of findings and a "no issues"
' label. Callers add rows through PopulateGrid, set IssuesFound (and optionally IsSubSection,
' which decide which of grid or label is shown and the title colour), then call SetPreferredHeight
' so the control shrinks to fit. Sorting the first column goes through SortCompare, which ranks
' values by splitting them into a numeric and a text part. CellPainting redraws some first-column
' cells so that a value repeated from the row above is left blank.
#Region "Imports"

Imports HyDrawCADLib.PublicFunctions
Imports HyDrawCADLib.UtilityProject

#End Region

Public Class ShowReportUserControl

#Region "Variabel"
    ''' <summary>
    ''' Backing field for IssuesFound; IsSubSection's setter also reads it to decide whether to
    ''' recolour the title.
    ''' </summary>
    Private _IssuesFound As Boolean = False
    ''' <summary>
    ''' Backing field for IsSubSection; IssuesFound's setter reads it to choose between black and
    ''' navy.
    ''' </summary>
    Private _IsSubSection As Boolean = False
#End Region

#Region "Properties"
    Public Property ControlHeaderText As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property
#End Region

#Region "Methods"
    Sub PopulateGrid(ByVal Coll1Value As String, ByVal Coll2Value As String, ByVal Coll3Value As String, ByVal Coll4Value As String, ByVal Coll5Value As String, _
                     ByVal Coll6Value As String, ByVal Coll7Value As String, ByVal Coll8Value As String)
        ' Each value is stored with a leading space; SplitToTextAndNumberPart trims before
        ' splitting, so the space does not change sort order.
        Dim rowindex As Integer = ShowReportDatagrid.Rows.Add()
        ShowReportDatagrid.Rows.Item(rowindex).Cells(0).Value = " " + Coll1Value
        ShowReportDatagrid.Rows.Item(rowindex).Cells(1).Value = " " + Coll2Value
        ShowReportDatagrid.Rows.Item(rowindex).Cells(2).Value = " " + Coll3Value
        ShowReportDatagrid.Rows.Item(rowindex).Cells(3).Value = " " + Coll4Value
        ShowReportDatagrid.Rows.Item(rowindex).Cells(4).Value = " " + Coll5Value
        ShowReportDatagrid.Rows.Item(rowindex).Cells(5).Value = " " + Coll6Value
        ShowReportDatagrid.Rows.Item(rowindex).Cells(6).Value = " " + Coll7Value
        ShowReportDatagrid.Rows.Item(rowindex).Cells(7).Value = " " + Coll8Value
        ' Enabling automatic sort on column 0 lets a header click raise SortCompare, where the
        ' custom ordering is applied.
        ShowReportDatagrid.Columns(0).SortMode = DataGridViewColumnSortMode.Automatic
    End Sub

    ReadOnly Property GridCount
        Get
            Return ShowReportDatagrid.RowCount
        End Get
    End Property

    ''' <summary>
    ''' Call after rows are added and IssuesFound is set, since both feed the height chosen here.
    ''' </summary>
    Sub SetPreferredHeight()
        If IssuesFound = True Then
            If ShowReportDatagrid.RowCount < 1 Then
                Me.Height = 23
            Else
                ' Example: grid Top 20, preferred height 100, headers visible gives 20 + 100 - 16
                ' + 0 = 104; with headers hidden it gives 105.
                Me.Height = ShowReportDatagrid.Top + ShowReportDatagrid.PreferredSize.Height - 16 + IIf(ColumnHeaderVisible, 0, 1)
            End If
        Else
            Me.Height = 43
        End If
    End Sub

    Public Property ColumnHeaderVisible() As Boolean
        Get
            Return ShowReportDatagrid.ColumnHeadersVisible
        End Get
        Set(ByVal value As Boolean)
            ShowReportDatagrid.ColumnHeadersVisible = value
        End Set
    End Property

    Property IssuesFound() As Boolean
        Get
            Return _IssuesFound
        End Get
        Set(ByVal value As Boolean)
            ' Grid and the no-issues label are made mutually exclusive; the title turns gray when
            ' nothing was found.
            _IssuesFound = value
            ShowReportDatagrid.Visible = _IssuesFound
            lblnoissuesfound.Visible = Not _IssuesFound
            If _IssuesFound Then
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

    Property IsSubSection() As Boolean
        Get
            Return _IsSubSection
        End Get
        Set(ByVal value As Boolean)
            _IsSubSection = value
            ' With no issues the title stays gray, so only the issues-found case is recoloured
            ' here.
            If _IssuesFound Then
                If _IsSubSection Then
                    lblTitle.ForeColor = Color.Black
                Else
                    lblTitle.ForeColor = Color.Navy
                End If
            End If
        End Set
    End Property

    Private Sub ShowReportDatagrid_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles ShowReportDatagrid.SortCompare
        ' Only column 0 gets custom ordering; other columns fall through to the grid's default
        ' comparison. Two one-way tests are used, so values neither greater than the other compare
        ' equal.
        If e.Column.Index = 0 Then
            If IsGreaterInPosition(e.CellValue1.ToString(), e.CellValue2.ToString()) Then
                e.SortResult = 1
            ElseIf IsGreaterInPosition(e.CellValue2.ToString(), e.CellValue1.ToString()) Then
                e.SortResult = -1
            Else
                e.SortResult = 0
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the first string ranks strictly after the second. Both are split into
    ''' a leading part and a trailing part; if both leading parts are numeric they compare as
    ''' numbers, if neither is they compare upper-cased as text, and ties fall to the trailing
    ''' parts, numerically when both are numeric. A mixed pair compares the whole strings as
    ''' upper-cased text. Example: "A10" and "A9" split to "A"/"10" and "A"/"9", the leading parts
    ''' tie, and 10 &gt; 9 puts A10 after A9.
    ''' </summary>
    Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        IsGreaterInPosition = False
        Dim ValueToCompare = String.Empty
        Dim DescriptionToCompare = String.Empty
        Dim ValueComaparedWith = String.Empty
        Dim DescriptionComaparedWith = String.Empty
        SplitToTextAndNumberPart(StringToComapre, ValueToCompare, DescriptionToCompare)
        SplitToTextAndNumberPart(StringComapreWith, ValueComaparedWith, DescriptionComaparedWith)
        If IsNumeric(ValueToCompare) And IsNumeric(ValueComaparedWith) Then
            ' Example: "12B" vs "3A" split to 12/"B" and 3/"A", and 12 > 3 gives True.
            If CDbl(ValueToCompare) > CDbl(ValueComaparedWith) Then
                IsGreaterInPosition = True
            ElseIf CDbl(ValueToCompare) < CDbl(ValueComaparedWith) Then
                IsGreaterInPosition = False
            ElseIf CDbl(ValueToCompare) = CDbl(ValueComaparedWith) Then
                If IsNumeric(DescriptionToCompare) And IsNumeric(DescriptionComaparedWith) Then
                    IsGreaterInPosition = Math.Abs(CDbl(DescriptionToCompare)) > Math.Abs(CDbl(DescriptionComaparedWith))
                ElseIf UCase(DescriptionToCompare) > UCase(DescriptionComaparedWith) Then
                    IsGreaterInPosition = True
                Else
                    IsGreaterInPosition = False
                End If
            Else
            End If
        ElseIf Not (IsNumeric(ValueToCompare)) And Not (IsNumeric(ValueComaparedWith)) Then
            If UCase(ValueToCompare) > UCase(ValueComaparedWith) Then
                IsGreaterInPosition = True
            ElseIf UCase(ValueToCompare) < UCase(ValueComaparedWith) Then
                IsGreaterInPosition = False
            ElseIf UCase(ValueToCompare) = UCase(ValueComaparedWith) Then
                If IsNumeric(DescriptionToCompare) And IsNumeric(DescriptionComaparedWith) Then 'if values are like 1-1,1-2, as text comaprision 1-11 is greater than 1-2
                    If Math.Abs(CDbl(DescriptionToCompare)) > Math.Abs(CDbl(DescriptionComaparedWith)) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                Else
                    If UCase(DescriptionToCompare) > UCase(DescriptionComaparedWith) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                End If
            Else
            End If
        Else
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                IsGreaterInPosition = True
            Else
                IsGreaterInPosition = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Inputs containing "/" or that are numeric go to EvaluateToDouble; anything else yields 0.
    ''' </summary>
    Function TempCDouble(ByVal input As String) As Double
        If input.Contains("/") Or IsNumeric(input) Then
            Return PublicFunctions.EvaluateToDouble(input)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Fills FirstPart and SecondPart from the trimmed text; both start empty, so an empty string
    ''' yields two empty parts.
    ''' </summary>
    Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        FirstPart = ""
        SecondPart = ""
        TextToSplit = Trim(TextToSplit)
        Dim Length As Integer = Len(TextToSplit)
        Dim K As Integer
        If IsNumeric(TextToSplit) Then     'The string contains only numbers
            FirstPart = TextToSplit
        ElseIf IsNumeric(Microsoft.VisualBasic.Left(TextToSplit, 1)) Then    'The 1st character is numeric
            ' Every K whose prefix is numeric overwrites the result, so the last such K wins.
            ' Example: "12B" keeps "12" and "B".
            For K = 1 To Length
                If IsNumeric(Microsoft.VisualBasic.Left(TextToSplit, K)) Then
                    FirstPart = Microsoft.VisualBasic.Left(TextToSplit, K)
                    SecondPart = Microsoft.VisualBasic.Right(TextToSplit, Length - K)
                End If
            Next
        ElseIf IsNumeric(Microsoft.VisualBasic.Right(TextToSplit, 1)) Then     'The last character is numeric
            ' Same scan from the right end. Example: "A10" gives SecondPart "10" and FirstPart
            ' "A".
            For K = 1 To Length
                If IsNumeric(Microsoft.VisualBasic.Right(TextToSplit, K)) Then
                    SecondPart = Microsoft.VisualBasic.Right(TextToSplit, K)
                    FirstPart = Microsoft.VisualBasic.Left(TextToSplit, Length - K)
                End If
            Next
        Else
            FirstPart = TextToSplit  'The string does not contain numbers
        End If
    End Sub
#End Region

#Region "Events"
    Private Sub ShowReportDatagrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles ShowReportDatagrid.CellPainting
        ' Applies only to column 0 in row 0 or every third row, and only when the Tag of the row
        ' above (row 0's own Tag for row 0) evaluates to True.
        If e.ColumnIndex = 0 And (e.RowIndex = 0 Or (e.RowIndex Mod 3 = 0)) Then
            If e.RowIndex > 0 Then
                If Not ShowReportDatagrid.Rows(e.RowIndex - 1).Tag Then Exit Sub
            Else
                If Not ShowReportDatagrid.Rows(0).Tag Then Exit Sub
            End If

            Using gridBrush As Brush = New SolidBrush(ShowReportDatagrid.GridColor), _
                backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                Using gridLinePen As Pen = New Pen(gridBrush)
                    ' Only the background and the bottom grid line are drawn, so the cell's other
                    ' borders are not painted here.
                    e.Graphics.FillRectangle(backColorBrush, e.CellBounds)
                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                    If Not e.Value Is Nothing Then
                        ' A value equal to the previous row's first-column value is not drawn,
                        ' leaving the cell blank.
                        If e.RowIndex > 0 AndAlso ShowReportDatagrid.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() = e.Value.ToString() Then
                        Else
                            e.Graphics.DrawString(e.Value, _
                                e.CellStyle.Font,
                                Brushes.Black, e.CellBounds.X + 2, _
                                e.CellBounds.Y + 5, StringFormat.GenericDefault)
                        End If
                    End If
                    ' Marking the event handled stops the grid from painting the cell again over
                    ' this drawing.
                    e.Handled = True
                End Using
            End Using
        End If
    End Sub
#End Region

End Class
