' Shows one section of a component report as a titled grid of nine text columns, or as a no-issues
' label when nothing was found. Callers set the title and IssuesFound, add rows with PopulateGrid,
' may set IsSubSection, then call SetPreferredHeight to size the control to its contents. Sorting
' on the first column uses a mixed text-and-number order built from SplitToTextAndNumberPart and
' IsGreaterInPosition. The painting and formatting handlers make runs of equal values in a column
' look like one merged cell by hiding repeated text and the borders between those cells.
Imports System.Data.DataTable
Imports System.Windows.Forms.DataGridViewAdvancedBorderStyle
Imports System.Windows.Forms.DataGridView
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports System.Drawing
Imports System.Math

Public Class ShowComponentReportUserControl

#Region "Data Members"
    ''' <summary>
    ''' Chooses between the grid and the no-issues label, and IsSubSection reads it to decide
    ''' whether to recolour the title.
    ''' </summary>
    Private _IssuesFound As Boolean = False
    ''' <summary>
    ''' Only stored and returned through NoOfPort; nothing in this control reads it.
    ''' </summary>
    Private _NoOfPort As Integer
    Private _IsSubSection As Boolean = False
#End Region

#Region "Properties"
    Public Property ControlHeaderText() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property

    Public Property NoOfPort() As Integer
        Get
            Return _NoOfPort
        End Get
        Set(ByVal value As Integer)
            _NoOfPort = value
        End Set
    End Property
#End Region

#Region "functions"
    ''' <summary>
    ''' Each value gets a leading space as padding, so an empty argument is stored as " ".
    ''' IsTheSameCellValue trims that to blank, so empty cells are never merged with the row above.
    ''' </summary>
    Public Sub PopulateGrid(ByVal Coll1Value As String, ByVal Coll2Value As String, ByVal Coll3Value As String, ByVal Coll4Value As String, ByVal Coll5Value As String, ByVal Coll6Value As String, ByVal Coll7Value As String, ByVal Coll8Value As String, ByVal Coll9Value As String)
        Dim index As Integer = ShowReportDatagrid.Rows.Add()
        ShowReportDatagrid.Rows(index).Cells(0).Value = " " & Coll1Value
        ShowReportDatagrid.Rows(index).Cells(1).Value = " " & Coll2Value
        ShowReportDatagrid.Rows(index).Cells(2).Value = " " & Coll3Value
        ShowReportDatagrid.Rows(index).Cells(3).Value = " " & Coll4Value
        ShowReportDatagrid.Rows(index).Cells(4).Value = " " & Coll5Value
        ShowReportDatagrid.Rows(index).Cells(5).Value = " " & Coll6Value
        ShowReportDatagrid.Rows(index).Cells(6).Value = " " & Coll7Value
        ShowReportDatagrid.Rows(index).Cells(7).Value = " " & Coll8Value
        ShowReportDatagrid.Rows(index).Cells(8).Value = " " & Coll9Value
    End Sub

    ReadOnly Property GridCount()
        Get
            GridCount = ShowReportDatagrid.RowCount
        End Get
    End Property

    ''' <summary>
    ''' Call this after rows are added and IssuesFound is set. With issues but no rows the height is
    ''' 25. With rows the control fits the grid's preferred height, plus one pixel when column
    ''' headers are hidden. Without issues it is a fixed 43.
    ''' </summary>
    Public Sub SetPreferredHeight()
        If IssuesFound Then
            If ShowReportDatagrid.RowCount < 1 Then
                Me.Height = 25
            Else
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

    Public Property IssuesFound() As Boolean
        Get
            Return _IssuesFound
        End Get
        Set(ByVal value As Boolean)
            _IssuesFound = value

            ' Setting this always resets the title to navy, so IsSubSection must be set afterwards
            ' for the black sub-section colour to stay.
            ShowReportDatagrid.Visible = _IssuesFound
            lblnoissuesfound.Visible = Not _IssuesFound
            lblTitle.ForeColor = Color.Navy
        End Set
    End Property

    Public Property IsSubSection() As Boolean
        Get
            Return _IsSubSection
        End Get
        Set(ByVal value As Boolean)
            _IsSubSection = value
            ' When no issues were found the title colour is left unchanged.
            If _IssuesFound Then
                If _IsSubSection Then
                    lblTitle.ForeColor = Color.Black
                Else
                    lblTitle.ForeColor = Color.Navy
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Only column 0 gets the custom order. For other columns Handled stays false and the grid's
    ''' default comparison applies. When neither value is greater than the other, the result is 0.
    ''' </summary>
    Private Sub ShowReportDatagrid_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles ShowReportDatagrid.SortCompare
        If e.Column.Index = 0 Then
            If IsGreaterInPosition(e.CellValue1.ToString, e.CellValue2.ToString) Then
                e.SortResult = 1
            ElseIf IsGreaterInPosition(e.CellValue2.ToString, e.CellValue1.ToString) Then
                e.SortResult = -1
            Else
                e.SortResult = 0
            End If
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Both strings are split into a leading and a trailing part, and the comparison depends on
    ''' which kind of part leads in each string. The function returns True only when the first
    ''' string should sort after the second.
    ''' </summary>
    Public Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        IsGreaterInPosition = False
        Dim FirstPart As String = String.Empty
        Dim SecondPart As String = String.Empty
        Dim FirstPartToCompare As String = String.Empty
        Dim SecondPartToCompare As String = String.Empty

        SplitToTextAndNumberPart(StringToComapre, FirstPart, SecondPart)
        SplitToTextAndNumberPart(StringComapreWith, FirstPartToCompare, SecondPartToCompare)
        ' Both strings start with a number, so the numbers are compared first. For example, "9B"
        ' against "12A" gives 9 < 12, which returns False and puts 9B first. The text suffix is
        ' compared only when the numbers are equal.
        If IsNumeric(FirstPart) And IsNumeric(FirstPartToCompare) Then
            If CDbl(FirstPart) > CDbl(FirstPartToCompare) Then
                IsGreaterInPosition = True
            ElseIf CDbl(FirstPart) < CDbl(FirstPartToCompare) Then
                IsGreaterInPosition = False
            ElseIf CDbl(FirstPart) = CDbl(FirstPartToCompare) Then
                If UCase(SecondPart) > UCase(SecondPartToCompare) Then
                    IsGreaterInPosition = True
                Else
                    IsGreaterInPosition = False
                End If
            Else
            End If
        ElseIf Not IsNumeric(FirstPart) And Not IsNumeric(FirstPartToCompare) Then

            ' Both strings start with text. For "P2" against "P10" the text "P" is equal, and 2 >
            ' 10 is false, so P2 sorts before P10. Because of Abs, the numbers in "P-3" and "P3"
            ' compare as equal.
            If UCase(FirstPart) > UCase(FirstPartToCompare) Then
                IsGreaterInPosition = True
            ElseIf UCase(FirstPart) < UCase(FirstPartToCompare) Then
                IsGreaterInPosition = False
            ElseIf UCase(FirstPart) = UCase(FirstPartToCompare) Then
                If IsNumeric(SecondPart) And IsNumeric(SecondPartToCompare) Then
                    If Abs(CDbl(SecondPart)) > Abs(CDbl(SecondPartToCompare)) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                Else
                    If UCase(SecondPart) > UCase(SecondPartToCompare) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                End If
            Else
            End If
        Else

            ' One string starts with a number and the other with text, so the whole upper-cased
            ' strings are compared.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                IsGreaterInPosition = True
            Else
                IsGreaterInPosition = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Only input containing "/" or accepted by IsNumeric is passed to EvaluateToDouble. Any other
    ''' input returns 0.0 instead of raising an error.
    ''' </summary>
    Public Function TempCDouble(ByVal input As String) As Double
        If input.Contains("/") Or (IsNumeric(input)) Then
            Return PublicFunctions.EvaluateToDouble(input)
        Else
            Return 0.0
        End If

    End Function

    ''' <summary>
    ''' After trimming, a fully numeric string goes wholly into FirstPart. Otherwise a numeric
    ''' prefix or suffix is split off, for example "12AB" gives "12" and "AB", and "P10" gives "P"
    ''' and "10". Text with no numeric end, such as "ABC", goes wholly into FirstPart.
    ''' </summary>
    Public Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        FirstPart = ""
        SecondPart = ""

        TextToSplit = Trim(TextToSplit)

        Dim TextLenth As Integer
        Dim letterCounter As Integer
        TextLenth = Len(TextToSplit)
        If IsNumeric(TextToSplit) Then
            FirstPart = TextToSplit
        ElseIf IsNumeric(Strings.Left(TextToSplit, 1)) Then
            ' The loop tries every length and never stops early, so the longest prefix that
            ' IsNumeric accepts wins.
            For letterCounter = 1 To TextLenth
                If IsNumeric(Strings.Left(TextToSplit, letterCounter)) Then
                    FirstPart = Strings.Left(TextToSplit, letterCounter)
                    SecondPart = Strings.Right(TextToSplit, (TextLenth - letterCounter))
                End If
            Next letterCounter
        ElseIf IsNumeric(Strings.Right(TextToSplit, 1)) Then
            For letterCounter = 1 To TextLenth
                ' A suffix such as "-2" also counts as numeric, which is why the caller compares
                ' suffix numbers with Abs.
                If IsNumeric(Strings.Right(TextToSplit, letterCounter)) Then
                    SecondPart = Strings.Right(TextToSplit, letterCounter)
                    FirstPart = Strings.Left(TextToSplit, (TextLenth - letterCounter))
                End If
            Next letterCounter
        Else
            FirstPart = TextToSplit
        End If
    End Sub

    ''' <summary>
    ''' Column 4 keeps its normal borders. Every other cell, header cells included, loses its bottom
    ''' border, so rows are separated only by the top border of the cell below.
    ''' </summary>
    Private Sub ShowReportDatagrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles ShowReportDatagrid.CellPainting
        If Not (e.ColumnIndex = 4) Then
            e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
            ' The header row and row 0 keep their default top border, because there is no data row
            ' above them to compare with.
            If e.RowIndex >= 1 AndAlso e.ColumnIndex >= 0 Then
            Else
                Exit Sub
            End If
            If IsTheSameCellValue(e.ColumnIndex, e.RowIndex) Then
                e.AdvancedBorderStyle.Top = DataGridViewAdvancedCellBorderStyle.None
            Else
                e.AdvancedBorderStyle.Top = ShowReportDatagrid.AdvancedCellBorderStyle.Top
            End If
        End If
    End Sub

    Private Sub ShowReportDatagrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles ShowReportDatagrid.CellFormatting
        ' Columns 3, 4 and 8 always show their text, even when it repeats.
        If e.RowIndex <= 0 Or e.ColumnIndex = 3 Or e.ColumnIndex = 4 Or e.ColumnIndex = 8 Then
            Exit Sub
        End If
        If IsTheSameCellValue(e.ColumnIndex, e.RowIndex) Then
            ' Only the displayed text is blanked and the cell's Value is kept. For three equal
            ' cells in a column, each is still compared with the raw value above it, so the text
            ' appears only in the first.
            e.Value = ""
            e.FormattingApplied = True
        End If
    End Sub

    ''' <summary>
    ''' The caller must pass a row of 1 or more, because the cell at row - 1 is read.
    ''' </summary>
    Private Function IsTheSameCellValue(ByVal column As Integer, ByVal row As Integer) As Boolean
        Dim cell1 As DataGridViewCell = ShowReportDatagrid(column, row)
        Dim cell2 As DataGridViewCell = ShowReportDatagrid(column, row - 1)
        If cell1.Value Is Nothing OrElse cell2.Value Is Nothing Then
            Return False
        End If
        ' A blank or space-only value is never treated as a repeat, so empty cells keep their
        ' borders.
        If cell1.Value.ToString().Trim() = "" Then
            Return False
        End If
        ' Values are compared as exact strings, so a difference in case counts as a different
        ' value.
        If cell1.Value.ToString() = cell2.Value.ToString() Then
            Return True
        End If
        Return False
    End Function

#End Region

End Class
