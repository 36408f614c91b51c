' Builds a solenoid actuation chart from the selected drawing symbols, then draws it into model
' space as AutoCAD tables or saves it as an Excel workbook. On load, the default ActuationList
' format from the XML list settings supplies the columns, widths, alignments, sort direction and
' text size. The selected block references are then read for solenoid ID attributes and function
' lists kept in attribute XData, which fill a grid with one row per function and one checkbox
' column per solenoid. The user may reorder, delete or rename rows before inserting. Each
' insertion prompts for a rectangle and draws as many rows as fit, advancing noOfRowsCreated until
' every grid row is placed.
Option Explicit On 
Option Strict Off

Imports System.Globalization
Imports HyDrawCAD_SolenoidInfo.SolenoidInfo
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_InsertSymbol.SymbolProperty
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD2021_Utility.Settings
Imports System.IO
Imports System.Xml.Serialization
Imports HyDrawCAD2021_Utility
Imports System.Drawing.Printing
Imports HyDrawCAD_CommonFunction
Imports RenneRo
Imports HyDrawCAD2021_Utility.Settings.Formats
Imports HyDrawCAD2021_Utility.ListSettings



Public Class FActuationChart
    Private selType As SelectionType
    ''' <summary>
    ''' Holds the one open form. GetInstance creates a form only while this is Nothing, and the
    ''' Disposed handler clears it again.
    ''' </summary>
    Private Shared myInstance As FActuationChart
    Private oSymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty
    Public Enum SelectionType As Integer
        AllPages = 1
        ActivePage = 2
        ActiveSelection = 3
    End Enum
    ''' <summary>
    ''' Index of the first grid row not yet drawn. ButtInsert_Click resets it to 0, and each
    ''' DrawActuationChart call adds the number of data rows its table received.
    ''' </summary>
    Private noOfRowsCreated As Short = 1
    Private x1Coord, y1Coord, x2Coord, y2Coord As Double
    ''' <summary>
    ''' Of these, only textHeight is read here. Load sets it from the format's inch or millimetre
    ''' text size, and it drives the table style heights, the cell text height and GetColWidth.
    ''' </summary>
    Private XWidth, YHeight, HeaderHeight, textHeight As Double
    ''' <summary>
    ''' Keyed by function InternalName. Each SolenoidFunction also gathers the symbols that use it.
    ''' Grid row Tags hold the same keys, which is how BtnUpdateFunction_Click maps rows back to
    ''' edited functions.
    ''' </summary>
    Private FunctionsList As Collection
    ''' <summary>
    ''' Block references chosen by the caller; ReadActuationChart walks them in this order.
    ''' </summary>
    Private SelectedSymbolsId As ObjectIdCollection
    ''' <summary>
    ''' When set, solenoid IDs are prefixed with the owning symbol's item ID, so equal IDs on
    ''' different symbols become separate columns.
    ''' </summary>
    Private UseItemIDGrouping As Boolean
    Dim acDoc As Document
    Dim oActuationListSetting As ListSettings
    Dim selectedColumns() As Columns = Nothing
    Dim CurrentFormat As Formats = Nothing
    ''' <summary>
    ''' Maps "Key" plus a column name to the format's alignment code. DrawActuationChart applies 0
    ''' as left, 1 as centre and 2 as right. It is rebuilt on every ReadActuationChartSettings call.
    ''' </summary>
    Dim AlignmentHashTable As Hashtable
    ''' <summary>
    ''' Column widths in drawing units, keyed by upper-case InternalName. DrawActuationChart reads
    ''' only the FUNCTION and SOLENOIDID entries, so every solenoid column gets the same width.
    ''' </summary>
    Dim DictioanryWidth As New Generic.Dictionary(Of String, Double)
    Dim DrawingUnit As HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit
    ''' <summary>
    ''' Scale given to the marker blocks placed in solenoid cells. Load lowers it for imperial
    ''' drawings; otherwise it stays 1.
    ''' </summary>
    Dim insScale As Double = 1
    Private Shared resManager As RenneRo.ResManager
    Private showWarningMsg As Boolean = True
    ''' <summary>
    ''' Cleared when ReadActuationChart meets a solenoid column that already exists. Load then
    ''' closes the form without showing the chart.
    ''' </summary>
    Private showActuationChart As Boolean = True
    ''' <summary>
    ''' Must be called before the constructor, which hands the form's controls to this shared
    ''' manager for localisation. Every message and tooltip in the class reads from it.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' While a form already exists, this returns Nothing rather than that form, so callers have to
    ''' test the result before showing it.
    ''' </summary>
    Public Shared Function GetInstance(ByVal SymbolsId As ObjectIdCollection, ByVal UseItemID As Boolean) As FActuationChart
        If myInstance Is Nothing Then
            myInstance = New FActuationChart(SymbolsId, UseItemID)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Clearing the singleton lets GetInstance build a fresh form next time. Cancel paths that call
    ''' Dispose or Close both end up here.
    ''' </summary>
    Private Sub FActuationChart_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        myInstance = Nothing
        GC.WaitForPendingFinalizers()
        GC.Collect()
        oSymbolProperty = Nothing
    End Sub
    ''' <summary>
    ''' The order is significant: formats load before ReadActuationChartSettings picks
    ''' CurrentFormat, the drawing unit is known before textHeight is chosen, and oSymbolProperty
    ''' exists before ReadActuationChart queries the symbols.
    ''' </summary>
    Private Sub FActuationChart_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        LoadActuationlistFormats()
        ' LoadActuationlistFormats leaves the settings Nothing only when the XML file cannot be
        ' read or parsed, and it has already shown a message by then.
        If oActuationListSetting Is Nothing Then
            Me.Close()
            Exit Sub
        End If
        ReadActuationChartSettings()
        acDoc = Core.Application.DocumentManager.MdiActiveDocument
        Dim DrawingInfo As New HyDrawCAD2021_Utility.Settings()
        ' ReadData returns the drawing's stored settings, replacing the empty instance created on
        ' the line above.
        DrawingInfo = HyDrawCAD2021_Utility.CUtility.ReadData(Core.Application.DocumentManager.MdiActiveDocument)
        ' Imperial drawings take the inch text size and a reduced marker scale. Every other unit
        ' type falls to millimetres with scale 1.
        If DrawingInfo.DrawingUnit = EnumUnitType.kImperial Then
            textHeight = CurrentFormat.TextSizeInch
            insScale = 0.03937007874015748
            DrawingUnit = EnumDrawingLengthUnit.kInch
        Else
            textHeight = CurrentFormat.TextSizeMM
            DrawingUnit = EnumDrawingLengthUnit.kMm
        End If
        oSymbolProperty = New SymbolProperty(Core.Application.DocumentManager.MdiActiveDocument)
        ' Fills the grid and FunctionsList, and may clear showActuationChart when a duplicate
        ' solenoid column appears.
        ReadActuationChart()
        If showActuationChart = False Then
            PanelActuationChart.Enabled = True
            Me.Close()
            Exit Sub
        End If
        ' No function rows means none of the selected symbols carried usable solenoid data, so the
        ' form closes after the message.
        If DataGridSolenoidList.RowCount = 0 Then
            MsgBox(resManager.GetString("SolenoidInformationDoesNotExistForTheSelectedSymbols"), MsgBoxStyle.OkOnly, Me.Text)
            PanelActuationChart.Enabled = True
            Me.Close()
            Exit Sub
        End If
        ' ReadActuationChart already sorted the grid by plain text. These passes re-sort using
        ' IsGreaterInPosition, which compares number and text parts separately, so "Y2" ends up
        ' before "Y10".
        If CurrentFormat.Ascending Then
            SortRowsINAscending()
        Else
            SortRowsINDescending()
        End If
        ' Converts every non-empty cell to upper-case text. Ticked checkbox cells become the
        ' string "TRUE", which still counts as ticked because later code tests only whether a
        ' value is Nothing.
        If CurrentFormat.UpperCase Then
            Dim i As Integer
            Dim j As Integer
            For j = 0 To DataGridSolenoidList.ColumnCount - 1
                For i = 0 To DataGridSolenoidList.Rows.Count - 1
                    If DataGridSolenoidList.Rows(i).Cells(j).Value IsNot Nothing Then
                        DataGridSolenoidList.Rows(i).Cells(j).Value = DataGridSolenoidList.Rows(i).Cells(j).Value.ToString().ToUpperInvariant
                    End If
                Next
            Next
        End If
        PanelActuationChart.Visible = True
        SetToolTip()
        PanelActuationChart.Enabled = True
        ' The form is sized to the panel, plus a DPI-scaled 30 pixels of height, before the panel
        ' docks to fill it.
        Me.Width = PanelActuationChart.Width
        Me.Height = CInt(PanelActuationChart.Height + CUtility.ChangeDimValueAccordingToDPI(30, Me))
        PanelActuationChart.Dock = DockStyle.Fill
        ' Enter inserts the chart and Escape cancels.
        AcceptButton = ButtInsert
        CancelButton = BtnCancel
    End Sub
    ''' <summary>
    ''' Only strings that Integer.TryParse accepts count as numeric here: "12", "-3" and " 7 " pass,
    ''' while "1.5", "", a lone "-" and values beyond Integer range fail. Inside this class this
    ''' function shadows the Visual Basic IsNumeric for every call.
    ''' </summary>
    Private Function IsNumeric(ByVal Val As String) As Boolean
        Try
            Dim retVal As Integer
            If Integer.TryParse(Val, retVal) Then
                Return True
            Else
                Return False
            End If
        Catch ax As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Function

    ''' <summary>
    ''' Exchange sort over the Function column. Each position is compared with every later row, and
    ''' whole rows are swapped when the earlier one is greater, which costs O(n²) comparisons. Rows
    ''' are swapped by copying cell values and Tags, so the row objects stay in place.
    ''' </summary>
    Public Sub SortRowsINAscending()
        Dim rowCnt As Integer = DataGridSolenoidList.RowCount
        Dim rowIndex As Integer
        Dim toCompare As String
        Dim i As Integer
        Dim strToaCompare As String
        For rowIndex = 0 To rowCnt - 1
            For i = rowIndex + 1 To rowCnt - 1
                ' A cell with no value makes ToString throw; the bare Catch turns that into an
                ' empty string, which then sorts as text.
                Try
                    toCompare = DataGridSolenoidList.Rows(rowIndex).Cells(0).Value.ToString()
                Catch
                    toCompare = String.Empty
                End Try


                Try
                    strToaCompare = DataGridSolenoidList.Rows(i).Cells(0).Value.ToString()
                Catch
                    strToaCompare = String.Empty
                End Try
                ' True when the row at rowIndex belongs after row i. For example, "Y10" against
                ' "Y2" returns True, so the two rows trade places.
                If IsGreaterInPosition(toCompare, strToaCompare) Then
                    Dim columnIndex As Integer

                    ' Every column is swapped, so each row's solenoid ticks stay with its function
                    ' name.
                    For columnIndex = 0 To DataGridSolenoidList.Columns.Count - 1
                        Dim temp As Object = DataGridSolenoidList.Rows(rowIndex).Cells(columnIndex).Value
                        DataGridSolenoidList.Rows(rowIndex).Cells(columnIndex).Value = DataGridSolenoidList.Rows(i).Cells(columnIndex).Value
                        DataGridSolenoidList.Rows(i).Cells(columnIndex).Value = temp
                    Next
                    ' The Tag holds the function's InternalName and must travel with the row, or
                    ' BtnUpdateFunction_Click would rename the wrong row.
                    Dim tempTag As Object = DataGridSolenoidList.Rows(rowIndex).Tag
                    DataGridSolenoidList.Rows(rowIndex).Tag = DataGridSolenoidList.Rows(i).Tag
                    DataGridSolenoidList.Rows(i).Tag = tempTag

                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Mirror of SortRowsINAscending. Because the test is "not greater", rows with equal keys are
    ''' swapped as well, which leaves the key column in the same order.
    ''' </summary>
    Public Sub SortRowsINDescending()
        Dim rowCnt As Integer = DataGridSolenoidList.RowCount
        Dim rowIndex As Integer
        Dim toCompare As String
        Dim i As Integer
        Dim strToaCompare As String
        For rowIndex = 0 To rowCnt - 1
            For i = rowIndex + 1 To rowCnt - 1
                Try
                    toCompare = DataGridSolenoidList.Rows(rowIndex).Cells(0).Value.ToString()
                Catch
                    toCompare = String.Empty
                End Try


                Try
                    strToaCompare = DataGridSolenoidList.Rows(i).Cells(0).Value.ToString()
                Catch
                    strToaCompare = String.Empty
                End Try
                If Not IsGreaterInPosition(toCompare, strToaCompare) Then
                    Dim columnIndex As Integer

                    For columnIndex = 0 To DataGridSolenoidList.Columns.Count - 1
                        Dim temp As Object = DataGridSolenoidList.Rows(rowIndex).Cells(columnIndex).Value
                        DataGridSolenoidList.Rows(rowIndex).Cells(columnIndex).Value = DataGridSolenoidList.Rows(i).Cells(columnIndex).Value
                        DataGridSolenoidList.Rows(i).Cells(columnIndex).Value = temp
                    Next
                    Dim tempTag As Object = DataGridSolenoidList.Rows(rowIndex).Tag
                    DataGridSolenoidList.Rows(rowIndex).Tag = DataGridSolenoidList.Rows(i).Tag
                    DataGridSolenoidList.Rows(i).Tag = tempTag

                End If
            Next
        Next
    End Sub
    Private Sub SetToolTip()
        ToolTip1.SetToolTip(Me.BtnUpdateFunction, resManager.GetString("EditSolenoidFunction"))
        ToolTip1.SetToolTip(Me.ButnDelete, resManager.GetString("DeleteFunction"))
        ToolTip1.SetToolTip(Me.ButnMoveUp, resManager.GetString("MoveUp"))
        ToolTip1.SetToolTip(Me.ButnMoveDown, resManager.GetString("MoveDown"))

    End Sub

    ''' <summary>
    ''' Dispose raises the Disposed handler directly, which frees the singleton slot.
    ''' </summary>
    Private Sub buttCancelCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttCancelCreate.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' True only for a valid symbol that is not a connector, port symbol or envelope. The
    ''' non-short-circuit And evaluates all four property calls.
    ''' </summary>
    Private Function IsValidComponentSymbol(ByVal oShape As Autodesk.AutoCAD.DatabaseServices.Entity) As Boolean
        If oSymbolProperty.IsValidSymbol(oShape) And Not oSymbolProperty.IsHyDrawConnector(oShape) And _
            Not oSymbolProperty.IsPortSymbol(oShape) And Not oSymbolProperty.IsEnvelope(oShape) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds the same grid as ReadActuationChart, but walks solenoidData two entries at a time.
    ''' Each solenoid is taken to contribute an ID entry followed by one other entry, and the
    ''' solenoid ID is read from the first entry of each pair.
    ''' </summary>
    Private Sub ReadActuationChart_Old()
        Dim SolenoidIDColIndex As Integer
        FunctionsList = New Collection
        Dim columnFunctionName As DataGridViewTextBoxColumn
        Dim ItemIDPrefix As String = String.Empty
        DataGridSolenoidList.Columns.Clear()
        columnFunctionName = New DataGridViewTextBoxColumn
        columnFunctionName.Name = "Function"
        Dim index As Integer

        ' Takes the Function header text and its alignment, and remembers which format column
        ' supplies the alignment used for every solenoid column.
        For index = 0 To selectedColumns.Length - 1
            If selectedColumns(index).InternalName = "Function" Then
                If CurrentFormat.UpperCase Then
                    columnFunctionName.HeaderText = selectedColumns(index).Name.ToUpperInvariant
                Else
                    columnFunctionName.HeaderText = selectedColumns(index).Name
                End If
                ' The key is "KeyFUNCTION", matching the upper-cased name lookup in
                ' DrawActuationChart.
                AlignmentHashTable.Add("Key" & selectedColumns(index).InternalName.ToUpper(resManager.GetEnCurrentCulture), selectedColumns(index).IntColAlignment)
            ElseIf selectedColumns(index).InternalName = "SolenoidID" Then
                SolenoidIDColIndex = index
            End If
        Next
        columnFunctionName.MinimumWidth = CInt(CUtility.ChangeDimValueAccordingToDPI(150, Me))
        columnFunctionName.Width = CInt(CUtility.ChangeDimValueAccordingToDPI(150, Me))
        columnFunctionName.ReadOnly = True
        columnFunctionName.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DataGridSolenoidList.Columns.Add(columnFunctionName)
        columnFunctionName = Nothing
        Dim oFunctionData As Collection
        oFunctionData = New Collection
        Dim TagName As String = String.Empty
        Dim oSolenoidInfo As HyDrawCAD_SolenoidInfo.SolenoidInfo
        oSolenoidInfo = New HyDrawCAD_SolenoidInfo.SolenoidInfo
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try


            Dim BlkTable As BlockTable = DirectCast(acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ModelSpace As BlockTableRecord = DirectCast(acTrans.GetObject(BlkTable(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)

            For Each ObjectID As ObjectId In SelectedSymbolsId
                Dim oSymbol As Entity = DirectCast(acTrans.GetObject(ObjectID, OpenMode.ForRead), Entity)
                Dim ItemID As String = String.Empty
                ItemID = oSymbolProperty.GetItemID(ObjectID)
                Dim isSubsystem As Boolean = False
                ' The prefix is set only when the symbol has an item ID and grouping is on;
                ' otherwise the value from the previous symbol stays in place.
                If Not (ItemID = String.Empty) And UseItemIDGrouping Then
                    If oSymbolProperty.IsValidSubSystem(oSymbol) Then
                        isSubsystem = True
                        ItemIDPrefix = ItemID & ":"
                    Else
                        ItemIDPrefix = ItemID & "-"
                    End If
                End If
                Dim solenoidData As New Generic.Dictionary(Of String, Collection)
                solenoidData = ReadSolenoidIDs(acDoc, oSymbol, ItemIDPrefix)
                If showActuationChart = False Then
                    Exit Sub
                End If
                Dim x As Integer = 0
                Dim i As Integer
                Dim solID As String
                Dim SolfunID As String
                ' The keys are read at even positions: with 6 entries, i runs from 0 to 2 and x
                ' visits keys 0, 2 and 4.
                For i = 0 To CInt((solenoidData.Count / 2) - 1)
                    solID = CStr(solenoidData.Item(solenoidData.Keys(x))(1))
                    x += 2
                    Dim SolColName As String = "Solenoid" & solID & "ID"
                    Dim SolFunColName As String = "Solenoid" & solID & "Function"
                    If Not (ItemIDPrefix = String.Empty) Then
                        SolFunColName = SolFunColName.Replace(ItemIDPrefix, "")
                    End If
                    Dim acTransaction As Transaction
                    Dim SolIDColIndex As Integer
                    'Adding a new column in data grid with solenoid ID
                    If solenoidData.ContainsKey(SolColName) Then
                        TagName = CStr(solenoidData.Item(SolColName)(1))
                        Dim ColumnName As String = TagName.Replace(" ", String.Empty)

                        ' A column name that already exists means two solenoids share an ID.
                        ' ShowWarning then stops the whole read.
                        If Not DataGridSolenoidList.Columns.Contains(ColumnName) Then
                            Dim SolIDColumn As New DataGridViewCheckBoxColumn
                            SolIDColumn.ReadOnly = True
                            SolIDColumn.Name = ColumnName
                            If CurrentFormat.UpperCase Then
                                SolIDColumn.HeaderText = TagName.ToUpperInvariant
                            Else
                                SolIDColumn.HeaderText = TagName
                            End If
                            ' A fixed 60 pixels here, while ReadActuationChart scales this width
                            ' for DPI.
                            SolIDColumn.Width = 60
                            AlignmentHashTable.Add("Key" & ColumnName, selectedColumns(SolenoidIDColIndex).IntColAlignment)
                            SolIDColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            DataGridSolenoidList.Columns.Insert(GetIndexForNewColumn(ColumnName), SolIDColumn)
                            SolIDColIndex = DataGridSolenoidList.Columns(ColumnName).Index
                        Else
                            If Not ShowWarning() Then
                                showActuationChart = False
                                Exit Sub
                            End If
                            SolIDColIndex = DataGridSolenoidList.Columns(ColumnName).Index
                        End If
                    End If
                    If selectedColumns(SolenoidIDColIndex).IntColAlignment = 0 Then
                        DataGridSolenoidList.Columns(SolIDColIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    ElseIf selectedColumns(SolenoidIDColIndex).IntColAlignment = 1 Then
                        DataGridSolenoidList.Columns(SolIDColIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Else
                        DataGridSolenoidList.Columns(SolIDColIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If

                    ' Reading Solenoid FunctionDescriptions
                    Dim SolData As Collection = Nothing
                    Dim oblkRef As BlockReference = DirectCast(oSymbol, BlockReference)
                    'Add information about solenoid functions in the data grid
                    If solenoidData.ContainsKey(SolFunColName) Then
                        SolData = solenoidData.Item(SolFunColName)
                        ' Each function found on this solenoid gets, or reuses, one grid row and a
                        ' tick in the solenoid's column.
                        For Each solFunction As HyDrawCAD_SolenoidInfo.SolenoidInfo.SolenoidFunction In SolData
                            'Check wether solenoid function name already exists as a row in the datagrid
                            Dim rowIndex As Integer = -1
                            If Not oFunctionData.Contains(solFunction.InternalName) Then
                                rowIndex = DataGridSolenoidList.Rows.Add()
                                oFunctionData.Add(item:=rowIndex, key:=solFunction.InternalName)
                                DataGridSolenoidList.Rows(rowIndex).Cells(0).Value = solFunction.Name
                                DataGridSolenoidList.Rows(rowIndex).Tag = solFunction.InternalName
                            Else
                                rowIndex = CInt(oFunctionData.Item(solFunction.InternalName))
                            End If
                            DataGridSolenoidList.Rows(rowIndex).Cells(SolIDColIndex).Value = True
                            If Not FunctionsList.Contains(solFunction.InternalName) Then
                                FunctionsList.Add(solFunction, solFunction.InternalName)
                            End If
                            FunctionsList.Item(solFunction.InternalName).Addsymbol(oSymbol)
                        Next
                    End If

                Next

            Next
            ' NotSortable stops header clicks from re-sorting. The programmatic Sort below still
            ' applies, and Load re-sorts afterwards anyway.
            DataGridSolenoidList.Columns("Function").SortMode = DataGridViewColumnSortMode.NotSortable
            If CurrentFormat.Ascending Then
                DataGridSolenoidList.Sort(DataGridSolenoidList.Columns("Function"), System.ComponentModel.ListSortDirection.Ascending)
            Else
                DataGridSolenoidList.Sort(DataGridSolenoidList.Columns("Function"), System.ComponentModel.ListSortDirection.Descending)
            End If
            acTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        DataGridSolenoidList.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the selected symbols. Column 0 holds function names, and one checkbox
    ''' column per distinct solenoid ID is inserted after it in IsGreaterInPosition order. Each
    ''' distinct function becomes one row, with a tick in every solenoid that drives it.
    ''' FunctionsList collects the SolenoidFunction objects and the symbols using them.
    ''' </summary>
    Private Sub ReadActuationChart()
        Dim SolenoidIDColIndex As Integer
        FunctionsList = New Collection
        Dim columnFunctionName As DataGridViewTextBoxColumn
        Dim ItemIDPrefix As String = String.Empty
        ' Clearing the columns also discards all rows, so a repeated call starts from an empty
        ' grid.
        DataGridSolenoidList.Columns.Clear()
        columnFunctionName = New DataGridViewTextBoxColumn
        columnFunctionName.Name = "Function"
        Dim index As Integer

        ' Scans the format's columns: the Function entry gives the header and alignment, and the
        ' SolenoidID entry's position is kept for the alignment of every solenoid column. If the
        ' format has no SolenoidID entry, that index stays 0.
        For index = 0 To selectedColumns.Length - 1
            If selectedColumns(index).InternalName = "Function" Then
                If CurrentFormat.UpperCase Then
                    columnFunctionName.HeaderText = selectedColumns(index).Name.ToUpperInvariant
                Else
                    columnFunctionName.HeaderText = selectedColumns(index).Name
                End If
                ' Hashtable.Add raises on an existing key. This works because
                ' ReadActuationChartSettings builds a fresh table just before each load.
                AlignmentHashTable.Add("Key" & selectedColumns(index).InternalName.ToUpper(resManager.GetEnCurrentCulture), selectedColumns(index).IntColAlignment)
            ElseIf selectedColumns(index).InternalName = "SolenoidID" Then
                SolenoidIDColIndex = index
            End If
        Next
        ' The Function column uses Fill mode, so it takes whatever width the solenoid columns
        ' leave, down to this minimum.
        columnFunctionName.MinimumWidth = 150
        columnFunctionName.Width = 150
        columnFunctionName.ReadOnly = True
        columnFunctionName.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DataGridSolenoidList.Columns.Add(columnFunctionName)
        columnFunctionName = Nothing
        ' Maps a function InternalName to its grid row index, so a function shared by several
        ' solenoids or symbols appears as one row.
        Dim oFunctionData As Collection
        oFunctionData = New Collection
        Dim TagName As String = String.Empty
        Dim oSolenoidInfo As HyDrawCAD_SolenoidInfo.SolenoidInfo
        oSolenoidInfo = New HyDrawCAD_SolenoidInfo.SolenoidInfo
        ' The outer transaction only reads. ReadSolenoidIDs opens its own transactions and commits
        ' tag changes separately.
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try


            Dim BlkTable As BlockTable = DirectCast(acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ModelSpace As BlockTableRecord = DirectCast(acTrans.GetObject(BlkTable(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)

            For Each ObjectID As ObjectId In SelectedSymbolsId
                Dim oSymbol As Entity = DirectCast(acTrans.GetObject(ObjectID, OpenMode.ForRead), Entity)
                Dim ItemID As String = String.Empty
                ItemID = oSymbolProperty.GetItemID(ObjectID)
                Dim isSubsystem As Boolean = False
                ' An item ID of "V1" gives the prefix "V1-" for an ordinary symbol and "V1:" for a
                ' subsystem. A symbol without an item ID keeps the prefix left by the symbol
                ' before it.
                If Not (ItemID = String.Empty) And UseItemIDGrouping Then
                    If oSymbolProperty.IsValidSubSystem(oSymbol) Then
                        isSubsystem = True
                        ItemIDPrefix = ItemID & ":"
                    Else
                        ItemIDPrefix = ItemID & "-"
                    End If
                End If
                Dim solenoidData As New Generic.Dictionary(Of String, Collection)
                ' Keys are attribute-derived names such as "SolenoidV1-3ID" or
                ' "Solenoid3Function"; values are one-item collections for IDs or SolenoidFunction
                ' collections for functions.
                solenoidData = ReadSolenoidIDs(acDoc, oSymbol, ItemIDPrefix)
                ' ShowWarning always returns False, so once a duplicate column is found the read
                ' ends here, or at the Exit Sub further down, without sorting or committing.
                If showActuationChart = False Then
                    Exit Sub
                End If
                Dim x As Integer = 0
                Dim i As Integer

                ' Only ID entries hold a String as their first item; Visual Basic collections
                ' start at index 1. Function entries hold SolenoidFunction objects, so they are
                ' skipped here and reached through SolFunColName instead.
                For i = 0 To solenoidData.Count - 1
                    If TypeOf (solenoidData.Item(solenoidData.Keys(i))(1)) Is String Then
                        Dim solID As String
                        Dim SolfunID As String
                        solID = CStr(solenoidData.Item(solenoidData.Keys(i))(1))

                        ' With grouping on, the ID "V1-3" gives "SolenoidV1-3ID" and
                        ' "SolenoidV1-3Function". Removing the prefix "V1-" turns the second into
                        ' "Solenoid3Function", which matches the function attribute's tag stored
                        ' by ReadSolenoidIDs.
                        Dim SolColName As String = "Solenoid" & solID & "ID"
                        Dim SolFunColName As String = "Solenoid" & solID & "Function"
                        ' For a subsystem child the ID "S1:V2-a" loses "S1:", giving
                        ' "SolenoidV2-aFunction", which matches the tag ChangeTagString wrote on
                        ' the child.
                        If Not (ItemIDPrefix = String.Empty) Then
                            SolFunColName = SolFunColName.Replace(ItemIDPrefix, "")
                        End If
                        Dim acTransaction As Transaction
                        Dim SolIDColIndex As Integer
                        'Adding a new column in data grid with solenoid ID
                        If solenoidData.ContainsKey(SolColName) Then
                            ' The column name is the prefixed solenoid ID with its spaces removed.
                            ' The header keeps the spaces, upper-cased if the format says so.
                            TagName = CStr(solenoidData.Item(SolColName)(1))
                            Dim ColumnName As String = TagName.Replace(" ", String.Empty)

                            ' Every solenoid ID must be unique across the selection. A second
                            ' occurrence shows the warning and ends the chart.
                            If Not DataGridSolenoidList.Columns.Contains(ColumnName) Then
                                Dim SolIDColumn As New DataGridViewCheckBoxColumn
                                SolIDColumn.ReadOnly = True
                                SolIDColumn.Name = ColumnName
                                If CurrentFormat.UpperCase Then
                                    SolIDColumn.HeaderText = TagName.ToUpperInvariant
                                Else
                                    SolIDColumn.HeaderText = TagName
                                End If
                                ' 60 pixels, scaled for the screen DPI.
                                SolIDColumn.Width = CInt(CUtility.ChangeDimValueAccordingToDPI(60, Me))
                                AlignmentHashTable.Add("Key" & ColumnName, selectedColumns(SolenoidIDColIndex).IntColAlignment)
                                SolIDColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                ' GetIndexForNewColumn keeps the solenoid columns ordered as they
                                ' are added. For example, "V1-2" lands between "V1-1" and "V1-3".
                                DataGridSolenoidList.Columns.Insert(GetIndexForNewColumn(ColumnName), SolIDColumn)
                                SolIDColIndex = DataGridSolenoidList.Columns(ColumnName).Index
                            Else
                                If Not ShowWarning() Then
                                    showActuationChart = False
                                    Exit Sub
                                End If
                                SolIDColIndex = DataGridSolenoidList.Columns(ColumnName).Index
                            End If
                        End If
                        ' The SolenoidID format column's alignment code (0, 1 or anything else)
                        ' becomes left, centre or right in the grid.
                        If selectedColumns(SolenoidIDColIndex).IntColAlignment = 0 Then
                            DataGridSolenoidList.Columns(SolIDColIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        ElseIf selectedColumns(SolenoidIDColIndex).IntColAlignment = 1 Then
                            DataGridSolenoidList.Columns(SolIDColIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Else
                            DataGridSolenoidList.Columns(SolIDColIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        End If

                        ' Reading Solenoid FunctionDescriptions
                        Dim SolData As Collection = Nothing
                        Dim oblkRef As BlockReference = DirectCast(oSymbol, BlockReference)
                        'Add information about solenoid functions in the data grid
                        If solenoidData.ContainsKey(SolFunColName) Then
                            SolData = solenoidData.Item(SolFunColName)
                            For Each solFunction As HyDrawCAD_SolenoidInfo.SolenoidInfo.SolenoidFunction In SolData
                                'Check wether solenoid function name already exists as a row in the datagrid
                                Dim rowIndex As Integer = -1
                                ' First sighting of a function adds its row, storing the display
                                ' name in cell 0 and the InternalName as Tag. Later sightings
                                ' reuse that row.
                                If Not oFunctionData.Contains(solFunction.InternalName) Then
                                    rowIndex = DataGridSolenoidList.Rows.Add()
                                    oFunctionData.Add(item:=rowIndex, key:=solFunction.InternalName)
                                    DataGridSolenoidList.Rows(rowIndex).Cells(0).Value = solFunction.Name
                                    DataGridSolenoidList.Rows(rowIndex).Tag = solFunction.InternalName
                                Else
                                    rowIndex = CInt(oFunctionData.Item(solFunction.InternalName))
                                End If
                                ' The tick marks that this solenoid drives the function. Later,
                                ' only whether the value is Nothing decides between the filled and
                                ' the empty marker.
                                DataGridSolenoidList.Rows(rowIndex).Cells(SolIDColIndex).Value = True
                                ' Only the first SolenoidFunction object for a key is kept. Later
                                ' objects with the same key only add their symbol to it.
                                If Not FunctionsList.Contains(solFunction.InternalName) Then
                                    FunctionsList.Add(solFunction, solFunction.InternalName)
                                End If
                                FunctionsList.Item(solFunction.InternalName).Addsymbol(oSymbol)
                            Next
                        End If

                    End If
                Next
            Next
            ' Header clicks cannot re-sort; this programmatic sort uses the grid's own text
            ' comparison before Load applies its number-aware pass.
            DataGridSolenoidList.Columns("Function").SortMode = DataGridViewColumnSortMode.NotSortable
            If CurrentFormat.Ascending Then
                DataGridSolenoidList.Sort(DataGridSolenoidList.Columns("Function"), System.ComponentModel.ListSortDirection.Ascending)
            Else
                DataGridSolenoidList.Sort(DataGridSolenoidList.Columns("Function"), System.ComponentModel.ListSortDirection.Descending)
            End If
            acTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are caught here; any other exception leaves the
            ' method and reaches Load.
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        DataGridSolenoidList.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub

    ''' <summary>
    ''' Renames solenoid attribute tags in a single pass. ID tags become "Solenoid" plus their text
    ''' plus "ID". Each function tag is named after the last ID seen before it, so a function
    ''' attribute has to come after its ID attribute in the collection.
    ''' </summary>
    Private Sub ChangeTagString_old(ByVal acTrans As Transaction, ByVal oAttCol As AttributeCollection, ByVal isSubsystem As Boolean)
        Dim ItemNo As String = ""
        Dim solID As String = String.Empty
        For Each AttId As ObjectId In oAttCol
            Dim oAtt As AttributeReference
            oAtt = DirectCast(acTrans.GetObject(AttId, OpenMode.ForRead), AttributeReference)
            If (oAtt.Tag.ToUpperInvariant.Equals("ITEM#")) Then
                ItemNo = oAtt.TextString
            ElseIf (oAtt.Tag.ToUpperInvariant.Contains("SOLENOID")) Then
                ' Text of an ID attribute such as "3" renames its tag to "Solenoid3ID".
                If Not oAtt.Tag.ToUpperInvariant.Contains("FUNCTION") Then
                    solID = oAtt.TextString
                    If Not oAtt.Tag.Equals("Solenoid" & solID & "ID") Then
                        oAtt.UpgradeOpen()
                        oAtt.Tag = "Solenoid" & solID & "ID"
                        oAtt.DowngradeOpen()
                    End If
                Else
                    ' For subsystem children the item number joins the ID, as in "V2-3". ITEM# has
                    ' to appear earlier in the collection to be included.
                    If isSubsystem Then
                        solID = ItemNo & "-" & solID
                    End If
                    If Not oAtt.Tag.Equals("Solenoid" & solID & "Function") Then
                        Dim OldData As ResultBuffer = oAtt.GetXDataForApplication(oAtt.Tag)
                        Dim SolFunVal As String = String.Empty
                        If Not (OldData Is Nothing) Then
                            For Each oValue As TypedValue In OldData
                                If oValue.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                    SolFunVal = CStr(oValue.Value)
                                End If
                            Next
                        End If
                        Dim NewData As New ResultBuffer()
                        oAtt.UpgradeOpen()
                        oAtt.Tag = "Solenoid" & solID & "Function"
                        NewData.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, oAtt.Tag))
                        NewData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SolFunVal))
                        RegisterXDataApp(acTrans, oAtt.Tag)
                        ' Writing a buffer with only the application name first clears any data
                        ' stored for that name, then the full buffer is written.
                        oAtt.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, oAtt.Tag))
                        oAtt.XData = NewData
                        oAtt.DowngradeOpen()
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Normalises a symbol's solenoid tags in two passes: the first renames ID attributes from
    ''' their own text and collects the IDs, and the second gives the n-th function attribute the
    ''' name of the n-th ID. Tag changes are written through the caller's transaction, so they
    ''' persist when that transaction commits.
    ''' </summary>
    Private Sub ChangeTagString(ByVal acTrans As Transaction, ByVal oAttCol As AttributeCollection, ByVal isSubsystem As Boolean)
        Dim ItemNo As String = ""
        Dim solID As New List(Of String)
        Dim solId1 As String = String.Empty
        Dim iCnt As Integer
        For Each AttId As ObjectId In oAttCol
            Dim oAtt As AttributeReference
            oAtt = DirectCast(acTrans.GetObject(AttId, OpenMode.ForRead), AttributeReference)
            ' ITEM# is only known once it has been passed, so a subsystem child's ITEM# must
            ' precede its solenoid attributes to be part of the collected IDs.
            If (oAtt.Tag.ToUpperInvariant.Equals("ITEM#")) Then
                ItemNo = oAtt.TextString
            ElseIf (oAtt.Tag.ToUpperInvariant.Contains("SOLENOID") AndAlso Not oAtt.Tag.ToUpperInvariant.Contains("FUNCTION")) Then
                solId1 = oAtt.TextString
                ' An ID attribute with text "3" gets the tag "Solenoid3ID". The item number is not
                ' added to ID tags, only to the collected list used for the function tags.
                If Not oAtt.Tag.Equals("Solenoid" & solId1 & "ID") Then
                    oAtt.UpgradeOpen()
                    oAtt.Tag = "Solenoid" & solId1 & "ID"
                    oAtt.DowngradeOpen()
                End If
                ' For subsystem children with ITEM# "V2", the collected ID becomes "V2-3".
                If isSubsystem Then
                    solId1 = ItemNo & "-" & solId1
                End If
                solID.Add(solId1)
            End If

        Next
        iCnt = 0
        ' Without any ID attribute the function tags are left exactly as they are.
        If solID.Count = 0 Then
            Exit Sub
        End If
        For Each AttId As ObjectId In oAttCol
            Dim oAtt As AttributeReference
            oAtt = DirectCast(acTrans.GetObject(AttId, OpenMode.ForRead), AttributeReference)
            ' The non-short-circuit And evaluates both Contains calls for every attribute.
            If (oAtt.Tag.ToUpperInvariant.Contains("SOLENOID") And oAtt.Tag.ToUpperInvariant.Contains("FUNCTION")) Then
                ' Pairing is positional: with IDs "1" and "2", the first function attribute
                ' becomes "Solenoid1Function" and the second "Solenoid2Function", whatever they
                ' were called before.
                If Not oAtt.Tag.Equals("Solenoid" & solID(iCnt) & "Function") Then
                    ' The function list is stored as XData under an application named after the
                    ' old tag. When several ASCII strings are present, the last one wins.
                    Dim OldData As ResultBuffer = oAtt.GetXDataForApplication(oAtt.Tag)
                    Dim SolFunVal As String = String.Empty
                    If Not (OldData Is Nothing) Then
                        For Each oValue As TypedValue In OldData
                            If oValue.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                SolFunVal = CStr(oValue.Value)
                            End If
                        Next
                    End If
                    Dim NewData As New ResultBuffer()
                    oAtt.UpgradeOpen()
                    oAtt.Tag = "Solenoid" & solID(iCnt) & "Function"
                    NewData.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, oAtt.Tag))
                    NewData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SolFunVal))
                    ' The new tag must be registered as an application name before XData can be
                    ' attached under it.
                    RegisterXDataApp(acTrans, oAtt.Tag)
                    ' Writing a buffer with only the application name first clears any data held
                    ' for that name, then the full buffer carries the function list.
                    oAtt.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, oAtt.Tag))
                    oAtt.XData = NewData
                    oAtt.DowngradeOpen()
                End If
                ' The counter moves only on function attributes. Once every ID is paired the loop
                ' stops, and any further function attributes keep their tags.
                iCnt = iCnt + 1
                If iCnt = solID.Count Then
                    Exit For
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Adds a RegAppTable record for AppName when it is missing, so XData under that name can be
    ''' stored.
    ''' </summary>
    Private Sub RegisterXDataApp(ByVal oTrans As Transaction, ByVal AppName As String)

        ' GetObject on the ObjectId opens the table through the document's current top
        ' transaction, which must already be running.
        Dim RegTable As RegAppTable = DirectCast(acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite), RegAppTable)

        If Not RegTable.Has(AppName) Then
            Dim RegTableRecord As New RegAppTableRecord
            RegTableRecord.Name = AppName
            RegTable.Add(RegTableRecord)
            ' The new record joins the caller's transaction, so it is kept or dropped together
            ' with the caller's other changes.
            oTrans.AddNewlyCreatedDBObject(RegTableRecord, True)
        End If

    End Sub
    ''' <summary>
    ''' Reads the function collection of each valid, non-envelope child block reference in BlkRef's
    ''' definition. Each result is assigned to SolData, replacing the previous assignment.
    ''' </summary>
    Public Sub ReadChildSolenoidFunctions(ByVal acTrans As Transaction, ByVal BlkRef As BlockReference, ByVal SolData As Collection)
        Dim BlkDef As BlockTableRecord = DirectCast(acTrans.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
        Dim blockIterator As BlockTableRecordEnumerator = BlkDef.GetEnumerator()
        Dim oBlkRefChild As BlockReference = Nothing
        While blockIterator.MoveNext
            Dim oDBObject As DBObject = acTrans.GetObject(blockIterator.Current, OpenMode.ForRead)
            If TypeOf oDBObject Is BlockReference Then
                oBlkRefChild = DirectCast(oDBObject, BlockReference)
                If oSymbolProperty.IsValidSymbol(oBlkRefChild) And Not oSymbolProperty.IsEnvelope(oBlkRefChild) Then
                    SolData = ReadSolenoidFunctions(acDoc, oBlkRefChild)
                End If
            End If
        End While
    End Sub

    ''' <summary>
    ''' Returns a dictionary whose keys ignore letter case. ID tag keys map to a one-item collection
    ''' holding the prefixed ID, and function tag keys map to SolenoidFunction collections. A
    ''' subsystem block is handled through its child references; any other block reference supplies
    ''' its own attributes. An entity that is not a block reference yields an empty dictionary.
    ''' </summary>
    Public Function ReadSolenoidIDs(ByVal acDoc As Document, ByVal oEntity As Entity, ByVal prefix As String) As Generic.Dictionary(Of String, Collection)
        Dim oObjid As ObjectId
        'this variable stores Reference of the block
        Dim acEnt As Entity = Nothing
        Dim acBlkRef As BlockReference = Nothing

        Dim solData As New Generic.Dictionary(Of String, Collection)(StringComparer.OrdinalIgnoreCase)
        ' ProtectedAutoWrite is needed because ChangeTagString may rename attribute tags and
        ' rewrite XData while the data is being read.
        Using acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                If TypeOf oEntity Is BlockReference Then
                    Dim acObjectMaster As BlockReference = DirectCast(acTrans.GetObject(oEntity.ObjectId, OpenMode.ForRead), BlockReference)
                    ' For a subsystem, each valid, non-envelope block reference inside its
                    ' definition adds its own entries to the shared dictionary.
                    If oSymbolProperty.IsValidSubSystem(acObjectMaster) Then
                        Dim blkDefin As BlockTableRecord = DirectCast(acTrans.GetObject(acObjectMaster.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

                        Dim blockIterator As BlockTableRecordEnumerator = blkDefin.GetEnumerator()
                        While blockIterator.MoveNext
                            Dim oDBObject As DBObject = acTrans.GetObject(blockIterator.Current, OpenMode.ForRead)
                            If TypeOf oDBObject Is BlockReference Then
                                acBlkRef = DirectCast(oDBObject, BlockReference)
                                If oSymbolProperty.IsValidSymbol(acBlkRef) And Not oSymbolProperty.IsEnvelope(acBlkRef) Then
                                    ' All children share this dictionary and transaction, so the
                                    ' first child to produce a given key wins.
                                    ReadChildSolenoidIDs(acDoc, acBlkRef, solData, acTrans, prefix)
                                End If
                            End If
                        End While
                    Else
                        Dim ItemType As String = String.Empty
                        Dim tagString As String = String.Empty
                        Dim oAtt As AttributeReference
                        Dim CollSolenoidInfo As New Collection
                        Dim acAttColl As AttributeCollection = acObjectMaster.AttributeCollection
                        ' Tags are normalised before they are read, so the names built below match
                        ' the attribute tags. The commit further down makes those renames part of
                        ' the drawing.
                        ChangeTagString(acTrans, acAttColl, False)
                        For Each acAttId As ObjectId In acAttColl
                            oAtt = DirectCast(acTrans.GetObject(acAttId, OpenMode.ForRead), AttributeReference)
                            If oAtt.Tag.ToUpperInvariant.Contains("SOLENOID") Then
                                tagString = oAtt.Tag
                                ' With grouping, an ID attribute "3" under prefix "V1-" is stored
                                ' under the key "SolenoidV1-3ID". Without grouping the key is the
                                ' renamed tag itself, such as "Solenoid3ID".
                                If UseItemIDGrouping Then
                                    If Not oAtt.Tag.ToUpperInvariant.Contains("FUNCTION") Then
                                        If Not (oAtt.TextString = String.Empty) Then
                                            Dim SolID As String = oAtt.TextString
                                            Dim NewSolID As String = prefix & SolID
                                            tagString = "Solenoid" & NewSolID & "ID"
                                        End If
                                    End If
                                End If
                                ' A function attribute is looked up by its own tag, and the result
                                ' is its parsed function list.
                                If oAtt.Tag.ToUpperInvariant.Contains("FUNCTION") Then
                                    CollSolenoidInfo = ReadSolenoidFunctionsFromEntity(acDoc, acObjectMaster, tagString)
                                Else
                                    CollSolenoidInfo = New Collection
                                    ' The item is the prefixed ID, for example "V1-3", which
                                    ' ReadActuationChart turns into the column name.
                                    CollSolenoidInfo.Add(item:=prefix & oAtt.TextString, key:=prefix & oAtt.TextString)
                                End If

                                ' Empty function lists are dropped. The first entry for a key is
                                ' kept and later duplicates are ignored.
                                If CollSolenoidInfo.Count <> 0 Then
                                    If Not solData.ContainsKey(tagString) Then
                                        solData.Add(key:=tagString, value:=CollSolenoidInfo)
                                    End If
                                End If
                                CollSolenoidInfo = Nothing
                            End If

                        Next

                    End If
                    ' The commit is inside the BlockReference test; for any other entity the
                    ' transaction is disposed without committing.
                    acTrans.Commit()
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            Finally
                acTrans.Dispose()
            End Try
        End Using
        Return solData

    End Function


    ''' <summary>
    ''' Reads a subsystem child's attributes into the caller's dictionary, using the caller's
    ''' transaction. Tags are first normalised with the subsystem rule, so function tags carry the
    ''' child's item number. Returns the same dictionary object it was given.
    ''' </summary>
    Public Function ReadChildSolenoidIDs(ByVal acDoc As Document, ByVal blkRef As BlockReference, _
                        ByRef oDict As Generic.Dictionary(Of String, Collection), ByVal acTrans As Transaction, ByVal ParentPrefix As String) As Generic.Dictionary(Of String, Collection)
        Dim oObjid As ObjectId
        'this variable stores Reference of the block
        Dim acEnt As Entity = Nothing
        Dim acBlkRef As BlockReference = Nothing
        Dim oItem As String = String.Empty
        Dim prefix As String = String.Empty
        Dim oTagString As String = String.Empty
        Dim CollSolInfoAllFunctions As Collection = Nothing
        Dim preFixPreviousLevel As String = String.Empty
        ' The lock nests inside the caller's lock on the same document.
        Using acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try

                Dim oAtt As AttributeReference
                Dim acAttColl As AttributeCollection = blkRef.AttributeCollection
                ChangeTagString(acTrans, acAttColl, True)

                For Each acAttId As ObjectId In acAttColl
                    oAtt = DirectCast(acTrans.GetObject(acAttId, OpenMode.ForRead), AttributeReference)
                    ' ITEM# must come before the solenoid attributes; otherwise oItem is still
                    ' empty and an ID "3" would give the key "Solenoid-3ID".
                    If oAtt.Tag.ToUpperInvariant = "ITEM#" Then
                        oItem = oAtt.TextString.Trim()
                    ElseIf (oAtt.Tag.ToUpperInvariant.Contains("SOLENOID")) Then
                        oTagString = oAtt.Tag
                        If UseItemIDGrouping Then
                            If Not oAtt.Tag.ToUpperInvariant.Contains("FUNCTION") Then
                                If Not (oAtt.TextString = String.Empty) Then
                                    Dim SolID As String = oAtt.TextString
                                    ' With grouping, parent prefix "S1:", child item "V2" and ID
                                    ' "a" give the key "SolenoidS1:V2-aID" and the item "S1:V2-a".
                                    Dim NewSolID As String = ParentPrefix & oItem & "-" & oAtt.TextString
                                    oTagString = "Solenoid" & NewSolID & "ID"
                                End If
                            End If
                        Else
                            ' Without grouping the child's item number still qualifies the ID,
                            ' giving "SolenoidV2-aID".
                            If Not oAtt.Tag.ToUpperInvariant.Contains("FUNCTION") Then
                                If Not (oAtt.TextString = String.Empty) Then
                                    Dim SolID As String = oAtt.TextString
                                    Dim NewSolID As String = oItem & "-" & oAtt.TextString
                                    oTagString = "Solenoid" & NewSolID & "ID"
                                End If
                            End If
                        End If

                        ' ID attributes store their qualified ID; function attributes store the
                        ' parsed list found under their own tag.
                        If Not oAtt.Tag.ToUpperInvariant.Contains("FUNCTION") Then
                            CollSolInfoAllFunctions = New Collection
                            If UseItemIDGrouping Then
                                CollSolInfoAllFunctions.Add(item:=ParentPrefix & oItem & "-" & oAtt.TextString, key:=ParentPrefix & oItem & "-" & oAtt.TextString)
                            Else
                                CollSolInfoAllFunctions.Add(item:=oItem & "-" & oAtt.TextString, key:=oItem & "-" & oAtt.TextString)
                            End If

                        Else
                            CollSolInfoAllFunctions = ReadSolenoidFunctionsFromEntity(acDoc, blkRef, oTagString)
                        End If

                        ' Empty collections are skipped, and an existing key keeps its first
                        ' value.
                        If CollSolInfoAllFunctions.Count <> 0 Then
                            If Not oDict.ContainsKey(oTagString) Then
                                oDict.Add(key:=oTagString, value:=CollSolInfoAllFunctions)
                            End If
                        End If
                        CollSolInfoAllFunctions = Nothing
                    End If
                Next

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        End Using
        Return oDict
    End Function


    ''' <summary>
    ''' Shows the duplicate-ID message and returns False every time, so callers treat any duplicate
    ''' as a reason to stop.
    ''' </summary>
    Private Function ShowWarning() As Boolean
        Dim result As MsgBoxResult
        result = MsgBox(resManager.GetString("OneOrMoreSolenoidIdIsNotUnique"), MsgBoxStyle.OkOnly, Me.Text)
        Return False
    End Function

    ''' <summary>
    ''' Gathers into one collection the functions of every attribute whose tag starts with SOLENOID
    ''' and ends with FUNCTION, in any letter case. The stored list comes from the ASCII XData under
    ''' an application named after the tag, falling back to the attribute text.
    ''' </summary>
    Public Function ReadSolenoidFunctions(ByVal acDoc As Document, ByVal oEntity As Entity) As Collection
        'this variable stores Reference of the block
        Dim acEnt As Entity = Nothing
        Dim oTagValue As String
        Dim oStoredValue As String = String.Empty
        oTagValue = String.Empty
        Dim solData As New Collection
        ' The lock is taken in ProtectedAutoWrite mode, like the other readers here, even though
        ' this method opens everything for read.
        Using acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                Dim acObjectMaster As BlockReference = DirectCast(acTrans.GetObject(oEntity.ObjectId, OpenMode.ForRead), BlockReference)
                Dim colAttributes As AttributeCollection = acObjectMaster.AttributeCollection
                For Each oAttId As ObjectId In colAttributes
                    Dim oAttRef As AttributeReference = DirectCast(acTrans.GetObject(oAttId, OpenMode.ForRead), AttributeReference)
                    If oAttRef.Tag.ToUpperInvariant.StartsWith("SOLENOID") And oAttRef.Tag.ToUpperInvariant.EndsWith("FUNCTION") Then
                        ' The tag doubles as the XData application name, the same pairing
                        ' ChangeTagString keeps.
                        Dim SolXData As ResultBuffer = oAttRef.GetXDataForApplication(oAttRef.Tag)
                        If Not (SolXData Is Nothing) Then
                            For Each oValue As TypedValue In SolXData
                                If oValue.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                    oStoredValue = CStr(oValue.Value)
                                End If
                            Next
                        Else
                            ' Without XData, the visible attribute text is both the stored list
                            ' and the list to show.
                            oStoredValue = oAttRef.TextString
                        End If
                        ' oStoredValue and oTagValue persist across attributes, so an attribute
                        ' with blank text is compared against the previous attribute's text.
                        If Not (oAttRef.TextString.Trim() = String.Empty) Then
                            oTagValue = oAttRef.TextString
                        End If
                        ' Functions already present by InternalName are not added again, so the
                        ' first attribute to list a function wins.
                        GetSolCollectionFromXdata(oStoredValue, oTagValue, solData)
                    End If
                Next
                acTrans.Commit()
            Catch oEx As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            Finally
                acTrans.Dispose()
            End Try
        End Using
        Return solData
    End Function

    ''' <summary>
    ''' Parses the function list of the single attribute whose tag equals ShapeName exactly. If no
    ''' attribute matches, both strings stay empty and an empty collection is returned. If several
    ''' match, the last one decides.
    ''' </summary>
    Public Function ReadSolenoidFunctionsFromEntity(ByVal acDoc As Document, ByVal oEntity As Entity, ByVal ShapeName As String) As Collection
        Dim acEnt As Entity = Nothing
        Dim oTagValue, oStoredValue As String
        oStoredValue = String.Empty
        oTagValue = String.Empty
        Using acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                Dim acObjectMaster As BlockReference = DirectCast(acTrans.GetObject(oEntity.ObjectId, OpenMode.ForRead), BlockReference)
                Dim colAttributes As AttributeCollection = acObjectMaster.AttributeCollection
                For Each oAttId As ObjectId In colAttributes
                    Dim oAttRef As AttributeReference = DirectCast(acTrans.GetObject(oAttId, OpenMode.ForRead), AttributeReference)
                    If oAttRef.Tag = ShapeName Then
                        ' XData is looked up under the tag name, which ChangeTagString set up as
                        ' the application name.
                        Dim SolData As ResultBuffer = oAttRef.GetXDataForApplication(ShapeName)
                        If Not (SolData Is Nothing) Then
                            For Each oValue As TypedValue In SolData
                                If oValue.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                    oStoredValue = CStr(oValue.Value)
                                End If
                            Next
                        Else
                            ' With no XData, the attribute text itself is parsed as the full list.
                            oStoredValue = oAttRef.TextString
                        End If
                        If Not (oAttRef.TextString.Trim() = String.Empty) Then
                            oTagValue = oAttRef.TextString
                        End If
                    End If
                Next
                acTrans.Commit()
            Catch oEx As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            Finally
                acTrans.Dispose()
            End Try
        End Using
        ' The parsing runs after the transaction ends, because it needs only the two strings.
        Return GetSolCollectionFromXdataForEntity(oStoredValue, oTagValue)
    End Function
    ''' <summary>
    ''' Turns a stored newline-separated list into SolenoidFunction objects keyed by InternalName.
    ''' Show is set when the attribute's visible text contains that function's name. An empty stored
    ''' value gives an empty collection.
    ''' </summary>
    Public Function GetSolCollectionFromXdataForEntity(ByVal oStoredValue As String, ByVal oDrawingValue As String) As Collection
        Dim SolDataCollection As New Collection
        If Not (oStoredValue = String.Empty) Then
            ' CChar keeps only the first character of NewLine, a carriage return, so any line feed
            ' stays at the start of the next piece until Trim removes it. For example,
            ' "Raise\r\nLower" yields "Raise" and "Lower".
            Dim SolData As String() = oStoredValue.Split(CChar(System.Environment.NewLine))
            Dim index As Integer
            For index = 0 To SolData.Length - 1
                Dim oSolFun As New HyDrawCAD_SolenoidInfo.SolenoidInfo.SolenoidFunction("")
                oSolFun.Name = SolData(index).Trim()
                ' InternalName is the name with its spaces removed, so "Raise Boom" and
                ' "RaiseBoom" share one key.
                oSolFun.InternalName = oSolFun.Name.Replace(" ", String.Empty)
                ' The test is a substring match: a drawing text of "Lower Fast" also marks a
                ' function named "Lower" as shown.
                If oDrawingValue.Trim().Contains(SolData(index).Trim()) Then
                    oSolFun.Show = True
                Else
                    oSolFun.Show = False
                End If
                ' Visual Basic collection keys ignore letter case, so "raise" after "Raise" is
                ' skipped.
                If Not SolDataCollection.Contains(oSolFun.InternalName) Then
                    SolDataCollection.Add(oSolFun, oSolFun.InternalName)
                End If
                oSolFun = Nothing
            Next
        End If
        Return SolDataCollection
    End Function

    ''' <summary>
    ''' Same parsing as GetSolCollectionFromXdataForEntity, but it appends to the caller's
    ''' collection, so several attributes can accumulate into one list.
    ''' </summary>
    Private Sub GetSolCollectionFromXdata(ByVal oStoredValue As String, ByVal oDrawingValue As String, ByRef SolDataCollection As Collection)
        If Not (oStoredValue = String.Empty) Then
            Dim SolData As String() = oStoredValue.Split(CChar(System.Environment.NewLine))
            Dim index As Integer
            For index = 0 To SolData.Length - 1
                Dim oSolFun As New HyDrawCAD_SolenoidInfo.SolenoidInfo.SolenoidFunction("")
                oSolFun.Name = SolData(index).Trim()
                oSolFun.InternalName = oSolFun.Name.Replace(" ", String.Empty)
                If oDrawingValue.Trim().Contains(SolData(index).Trim()) Then
                    oSolFun.Show = True
                Else
                    oSolFun.Show = False
                End If
                If Not SolDataCollection.Contains(oSolFun.InternalName) Then
                    SolDataCollection.Add(oSolFun, oSolFun.InternalName)
                End If
                oSolFun = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the first string orders after the second. Both strings are split into a
    ''' text part and a digit run: digit runs compare as numbers, and text compares in upper case.
    ''' If one leading part is numeric and the other is not, the whole strings compare as upper-case
    ''' text. Equal strings give False.
    ''' </summary>
    Private Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean 'true comapre in  greater in position
        Dim first_part As String = String.Empty
        Dim first_partWOZ As String = String.Empty
        Dim Sec_part As String = String.Empty
        Dim Sec_partWOZ As String = String.Empty
        SplitToTextAndNumberPart(StringToComapre, first_part, first_partWOZ)
        SplitToTextAndNumberPart(StringComapreWith, Sec_part, Sec_partWOZ)
        ' Both start with digits: "12B" against "9A" compares 12 with 9 and returns True.
        If IsNumeric(first_part) And IsNumeric(Sec_part) Then
            If CDbl(first_part) > CDbl(Sec_part) Then
                Return True
            ElseIf CDbl(first_part) < CDbl(Sec_part) Then
                Return False
            ElseIf CDbl(first_part) = CDbl(Sec_part) Then
                ' Equal numbers fall to the remainders: "2B" against "2A" compares "B" with "A"
                ' and returns True. "3" against "3" compares two empty strings and returns False.
                If IsNumeric(first_partWOZ) And IsNumeric(Sec_partWOZ) Then
                    Return Math.Abs(CDbl(first_partWOZ)) > Math.Abs(CDbl(Sec_partWOZ))
                ElseIf UCase(first_partWOZ) > UCase(Sec_partWOZ) Then
                    Return True
                Else
                    Return False
                End If

            End If
        ElseIf Not IsNumeric(first_part) And Not IsNumeric(Sec_part) Then
            ' Both start with text: "Y10" against "Y2" has equal text, so the digit runs 10 and 2
            ' decide and the result is True.
            If UCase(first_part) > UCase(Sec_part) Then
                Return True
            ElseIf UCase(first_part) < UCase(Sec_part) Then
                Return False
            ElseIf UCase(first_part) = UCase(Sec_part) Then
                If IsNumeric(first_partWOZ) And IsNumeric(Sec_partWOZ) Then
                    If Math.Abs(CDbl(first_partWOZ)) > Math.Abs(CDbl(Sec_partWOZ)) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    If UCase(first_partWOZ) > UCase(Sec_partWOZ) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Else
            ' Mixed case, for example "A" against "10": the whole strings compare as upper-case
            ' text.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Splits off a leading or a trailing run of digits. Example: "12AB" gives ("12","AB") and
    ''' "Y10" gives ("Y","10"). A wholly numeric string goes entirely into FirstPart. A text that is
    ''' empty after trimming leaves both parts empty.
    ''' </summary>
    Private Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        FirstPart = String.Empty
        SecondPart = String.Empty
        ' Trimming first means " 12AB " splits the same way as "12AB".
        TextToSplit = TextToSplit.Trim()
        Dim i As Integer
        Dim Length As Integer = TextToSplit.Length
        If Length = 0 Then
            Exit Sub
        End If
        ' Leading signs pass the Integer test, so "-12" counts as wholly numeric and goes to
        ' FirstPart.
        If IsNumeric(TextToSplit) Then
            FirstPart = TextToSplit
        ElseIf IsNumeric(TextToSplit.Substring(0, 1)) Then
            ' Each pass extends the digit run by one character until a non-digit ends the loop.
            For i = 1 To Length
                If Not IsNumeric(TextToSplit.Substring(i - 1, 1)) Then
                    Exit For
                Else
                    FirstPart = TextToSplit.Substring(0, i)
                    SecondPart = TextToSplit.Substring(i)
                End If
            Next
        ElseIf IsNumeric(TextToSplit.Substring(Length - 1)) Then
            ' Scans backwards from the end. "AB-12" gives ("AB-","12"), because the single
            ' character "-" fails the Integer test.
            For i = 1 To Length
                If Not IsNumeric(TextToSplit.Substring(Length - i, 1)) Then
                    Exit For
                Else
                    SecondPart = TextToSplit.Substring(Length - i)
                    FirstPart = TextToSplit.Substring(0, Length - i)
                End If
            Next
        Else
            ' No digit at either end, so the whole text is the first part and the second stays
            ' empty.
            FirstPart = TextToSplit
        End If
    End Sub

    ''' <summary>
    ''' Returns the position of the first solenoid column, starting at 1 to skip the Function
    ''' column, whose name orders after ColumnName; otherwise it returns the end. For example, with
    ''' Function, "V1-1" and "V1-3" present, "V1-2" gets index 2.
    ''' </summary>
    Public Function GetIndexForNewColumn(ByVal ColumnName As String) As Integer
        Dim Index As Integer
        For Index = 1 To DataGridSolenoidList.ColumnCount - 1
            If IsGreaterInPosition(DataGridSolenoidList.Columns(Index).Name, ColumnName) Then
                Return Index
            End If
        Next
        Return DataGridSolenoidList.ColumnCount
    End Function
    ''' <summary>
    ''' Exact, case-sensitive name match over all columns.
    ''' </summary>
    Private Function IsColumnExits(ByVal oColumnName As String) As Boolean
        Dim index As Integer
        For index = 0 To DataGridSolenoidList.ColumnCount - 1
            If DataGridSolenoidList.Columns(index).Name = oColumnName Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Compares cell 0 text exactly. On a match the row index is returned through oIndex; otherwise
    ''' oIndex keeps its value.
    ''' </summary>
    Private Function IsFunctionRowExits(ByVal oFunctionName As String, ByRef oIndex As Integer) As Boolean
        Dim index As Integer
        For index = 0 To DataGridSolenoidList.RowCount - 1
            If DataGridSolenoidList.Rows(index).Cells(0).Value.ToString() = oFunctionName Then
                oIndex = index
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Measures a column's width in drawing units: a DBText at textHeight is given the upper-case
    ''' header text, and for column 0 the row text with the most characters instead when it is
    ''' longer. The width is the text extent plus two text heights of padding, so text 30 wide at
    ''' height 2.5 gives 35.
    ''' </summary>
    Private Function GetColWidth(ByVal ColIndex As Integer) As Double
        Dim ColWidth As Double
        Dim txtDBText As New DBText()
        txtDBText.Height = textHeight
        txtDBText.SetDatabaseDefaults()
        txtDBText.TextString = DataGridSolenoidList.Columns(ColIndex).HeaderText.ToUpperInvariant()
        If ColIndex = 0 Then
            Dim Rowindex As Integer
            For Rowindex = 0 To DataGridSolenoidList.RowCount - 1
                Dim strCompare As String = DataGridSolenoidList.Rows(Rowindex).Cells(ColIndex).Value.ToString()
                ' The text is chosen by character count, not by drawn width, so a shorter string
                ' of wide letters may lose to a longer narrow one.
                If strCompare.Length > txtDBText.TextString.Length Then
                    txtDBText.TextString = strCompare
                End If
            Next
        End If
        Dim ptMin As Point3d
        Dim ptMax As Point3d
        Dim getExtents As Extents3d = txtDBText.GeometricExtents
        ptMax = getExtents.MaxPoint
        ColWidth = ptMax.X - txtDBText.GeometricExtents.MinPoint.X + (textHeight * 2)
        Return ColWidth
    End Function
    ''' <summary>
    ''' The form hides so the user can pick points in the drawing. Each DrawActuationChart call
    ''' draws one table, and the loop repeats until every grid row is placed or a prompt is
    ''' cancelled.
    ''' </summary>
    Private Sub ButtInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtInsert.Click
        Me.Hide()
        noOfRowsCreated = 0
        Dim ObjID As ObjectId
        Dim UserCancelled As Boolean = False
        ' The loop test uses the non-short-circuit And; it ends once noOfRowsCreated reaches
        ' RowCount or UserCancelled is set.
        Do While noOfRowsCreated < DataGridSolenoidList.RowCount And UserCancelled = False
            ObjID = DrawActuationChart(UserCancelled)
        Loop
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens every block table record for write and, in each table whose style name equals the
    ''' localised style name, sets the block attribute identified by CircleObjID to "1" in cell
    ''' (1,1).
    ''' </summary>
    Private Sub UpdateTable(ByVal CircleObjID As ObjectId)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try


            Dim acBlkTbl As BlockTable = DirectCast(acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)

            ' Loop through the entire symbol table
            For Each btrId As ObjectId In acBlkTbl

                ' Open the current block table record for write
                Dim acBlkTblRec As BlockTableRecord = DirectCast(acTrans.GetObject(btrId, _
                    OpenMode.ForWrite), BlockTableRecord)

                Dim pIdss As ObjectIdCollection = acBlkTblRec.GetBlockReferenceIds(True, True)


                Dim blkRecID As ObjectId

                ' Loop through all of the Object Ids returned
                For Each blkRecID In acBlkTblRec
                    ' The DXF class name identifies tables without opening every entity.
                    If blkRecID.ObjectClass.DxfName.ToUpperInvariant = "ACAD_TABLE" Then

                        ' Open the current table for write
                        Dim oTable As Table = DirectCast(blkRecID.GetObject(OpenMode.ForWrite, True, True), Table)

                        ' The style name compared is the localised resource string, while
                        ' DrawActuationChart names its style "HyDraw Actuation List" directly.
                        If oTable.TableStyleName = resManager.GetString("HydrawAtuationList") Then
                            oTable.Cells.Item(1, 1).SetBlockAttributeValue(CircleObjID, "1")
                        End If
                    End If
                Next
            Next
            acTrans.Commit()
        Catch oEx As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Sub
    Private Sub SetTableTextStyle(ByVal acDoc As Document, ByVal acTrans As Transaction, _
                                      ByVal acTableStyle As TableStyle)
        Dim acTStyleID As ObjectId

        ' Get the text style table
        Dim acTextStyleTable As TextStyleTable = _
            DirectCast(acTrans.GetObject(acDoc.Database.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
        ' The "Standard" text style is looked up by name and then applied to the data, title and
        ' header cell styles.
        acTStyleID = acTextStyleTable("Standard")

        ' Set the text style for Data, Title and Header 
        acTableStyle.SetTextStyle(acTStyleID, "_DATA")
        acTableStyle.SetTextStyle(acTStyleID, "_TITLE")
        acTableStyle.SetTextStyle(acTStyleID, "_HEADER")
    End Sub
    ''' <summary>
    ''' Prompts for a rectangle and builds one table in model space. Starting at noOfRowsCreated, it
    ''' adds grid rows until the table grows as tall as the picked height, then places a filled or
    ''' empty marker block in each solenoid cell. Returns the block record ID of the last marker
    ''' used, or Nothing when a prompt is cancelled.
    ''' </summary>
    Private Function DrawActuationChart(ByRef UserCancelled As Boolean) As ObjectId
        Dim InsertId As ObjectId
        Dim acDoc As Document
        ' The starting grid row is kept before noOfRowsCreated advances, so table rows can be
        ' mapped back to grid rows when the markers are placed.
        Dim index As Integer = noOfRowsCreated
        acDoc = Core.Application.DocumentManager.MdiActiveDocument
        ' This local acDoc shadows the field; InsertCircle and the other helpers use the field
        ' that Load set.
        Dim acEd As Editor = acDoc.Editor
        Dim PPtrOptions As New PromptPointOptions(vbLf & resManager.GetString("SelectAreaToCreateActuationListSpecifyFirstCorner"))
        Dim PPtRes As PromptPointResult
        PPtRes = acEd.GetPoint(PPtrOptions)
        ' Any status other than OK, including a typed keyword or Escape, counts as a cancel and
        ' stops ButtInsert_Click's loop.
        If PPtRes.Status <> PromptStatus.OK Then
            UserCancelled = True
            Return Nothing
        End If
        Dim PtStart As Point3d = PPtRes.Value
        Dim PCornerOptions As New PromptCornerOptions(vbLf & resManager.GetString("SpecifyOppositeCorner"), PtStart)
        PPtRes = acEd.GetCorner(PCornerOptions)

        If PPtRes.Status <> PromptStatus.OK Then
            UserCancelled = True
            MiscMethods.acedPostCommandPrompt()
            Return Nothing
        End If
        MiscMethods.acedPostCommandPrompt()
        ' Only the vertical extent limits the table: picking (0,0) and then (50,100) gives a
        ' height of 100.
        Dim BtmY As Double = PtStart.Y
        Dim SelectionHeight As Double = Math.Abs(BtmY - PPtRes.Value.Y)
        ' The table starts at the higher corner, X included. In that example the table is placed
        ' at (50,100).
        If PtStart.Y < PPtRes.Value.Y Then
            PtStart = PPtRes.Value
        End If
        Dim acCurDb As Database = acDoc.Database
        Dim acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
        Dim acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try


            Dim acBlkTbl As BlockTable
            acBlkTbl = DirectCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim tableID As ObjectId
            Dim acTblDict As DBDictionary = DirectCast(acTrans.GetObject(acDoc.Database.TableStyleDictionaryId, OpenMode.ForRead), DBDictionary)
            Dim acStdTableStyle As TableStyle
            Try
                ' GetAt raises when the style is missing, and the Catch below then creates it. An
                ' existing style gets the current text height and margins again on every call.
                tableID = acTblDict.GetAt("HyDraw Actuation List")
                acStdTableStyle = DirectCast(acTrans.GetObject(tableID, OpenMode.ForWrite), TableStyle)
                UpdateTableStyleProperties(acStdTableStyle)
                SetTableTextStyle(acDoc, acTrans, acStdTableStyle)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Create the table style if it does not exists 
                acTblDict.UpgradeOpen()
                Dim acTableStyle As New TableStyle
                tableID = acTblDict.SetAt("HyDraw Actuation List", acTableStyle)

                ' Add table style related properties
                SetTableStyleProperties(acTableStyle)
                SetTableTextStyle(acDoc, acTrans, acTableStyle)
                ' Add table style to the TableStyle dictionary and the transaction
                acTrans.AddNewlyCreatedDBObject(acTableStyle, True)
            End Try
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = DirectCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), _
                OpenMode.ForWrite), BlockTableRecord)
            ' The code treats a new table as having one row and one column: column 0 is sized
            ' rather than inserted, and in the no-header layout the first data row goes into row
            ' 0.
            Dim Acttable As New Table
            Acttable.TableStyle = tableID

            Acttable.Position = PtStart
            Dim ColIndex As Integer
            Try
                ' Column index -1 addresses all of row 0, giving it the header cell style. A
                ' failure here only shows the message, and drawing continues.
                Acttable.Cells(0, -1).Style = "_HEADER"
            Catch exx As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(exx.Message)
            End Try
            Dim RowIndex As Integer
            Dim ChildRowIndex As Integer
            Dim ColWidth As Double
            Dim iActCell As Integer
            ' Heading "Above": row 0 holds the headers and data rows are inserted beneath it.
            ' "Below" puts the headers in a final row, and any other value draws no header row.
            If CurrentFormat.Heading = "Above" Then
                For ChildColIndex = 0 To DataGridSolenoidList.ColumnCount - 1
                    ' Widths come only from the FUNCTION and SOLENOIDID entries, so the format
                    ' must define both.
                    If DataGridSolenoidList.Columns(ChildColIndex).Name.ToUpperInvariant = "FUNCTION" Then
                        ColWidth = DictioanryWidth.Item("FUNCTION")
                    Else
                        ColWidth = DictioanryWidth.Item("SOLENOIDID")
                    End If
                    ' Column 0 already exists and is only sized; every further column is inserted
                    ' at its own index.
                    If ChildColIndex = 0 Then
                        Acttable.Cells(0, ChildColIndex).TextString = DataGridSolenoidList.Columns(ChildColIndex).HeaderText
                        Acttable.Columns(ChildColIndex).Width = ColWidth
                    Else
                        Acttable.InsertColumns(ChildColIndex, ColWidth, 1)
                        Acttable.Cells(0, ChildColIndex).TextString = DataGridSolenoidList.Columns(ChildColIndex).HeaderText
                    End If
                Next
                iActCell = 1
                For ChildRowIndex = noOfRowsCreated To DataGridSolenoidList.RowCount - 1
                    ' The layout is regenerated so that Height reflects the rows added so far
                    ' before it is compared.
                    Acttable.GenerateLayout()
                    ' At least one data row is always drawn. With a 20-tall selection and 6-tall
                    ' rows the check sees heights 6, 12 and 18, so the finished table is 24 tall.
                    If SelectionHeight <= Acttable.Height And ChildRowIndex > noOfRowsCreated Then
                        Exit For
                    End If
                    ' Each new row goes directly below the rows already written; its text height
                    ' then sets its real height.
                    Acttable.InsertRows(iActCell, 0.25, 1)
                    Acttable.Cells(iActCell, 0).TextString = DataGridSolenoidList.Rows(ChildRowIndex).Cells(0).Value.ToString()
                    iActCell = iActCell + 1
                Next
            ElseIf CurrentFormat.Heading = "Below" Then
                ' Column 0 is taken to be the Function column here, since its width is set
                ' directly on column 0.
                For ChildColIndex = 0 To DataGridSolenoidList.ColumnCount - 1
                    If DataGridSolenoidList.Columns(ChildColIndex).Name.ToUpperInvariant = "FUNCTION" Then
                        Acttable.Columns(ChildColIndex).Width = DictioanryWidth.Item("FUNCTION")
                    Else
                        ColWidth = DictioanryWidth.Item("SOLENOIDID")
                        Acttable.InsertColumns(ChildColIndex, ColWidth, 1)
                    End If
                Next
                iActCell = 1
                For ChildRowIndex = noOfRowsCreated To DataGridSolenoidList.RowCount - 1
                    Acttable.GenerateLayout()
                    If SelectionHeight <= Acttable.Height And ChildRowIndex > noOfRowsCreated Then
                        Exit For
                    End If
                    Acttable.InsertRows(iActCell, 0.25, 1)
                    ' The first data row goes into the table's existing row 0. Each inserted row
                    ' then sits below it, which leaves the final row empty for the headers.
                    Acttable.Cells(iActCell - 1, 0).TextString = DataGridSolenoidList.Rows(ChildRowIndex).Cells(0).Value.ToString()
                    iActCell = iActCell + 1
                Next
                'add row for datagrid column name
                For ChildColIndex = 0 To DataGridSolenoidList.ColumnCount - 1
                    ' The headers fill that last row, under the data.
                    Acttable.Cells(Acttable.Rows.Count - 1, ChildColIndex).TextString = DataGridSolenoidList.Columns(ChildColIndex).HeaderText
                Next
            Else
                For ChildColIndex = 0 To DataGridSolenoidList.ColumnCount - 1
                    If DataGridSolenoidList.Columns(ChildColIndex).Name.ToUpperInvariant = "FUNCTION" Then
                        Acttable.Columns(ChildColIndex).Width = DictioanryWidth.Item("FUNCTION")
                    Else
                        ColWidth = DictioanryWidth.Item("SOLENOIDID")
                        Acttable.InsertColumns(ChildColIndex, ColWidth, 1)
                    End If
                Next

                ' Without headers, the existing row 0 takes the first data row, and later rows are
                ' inserted below it.
                iActCell = 0
                For ChildRowIndex = noOfRowsCreated To DataGridSolenoidList.RowCount - 1
                    Acttable.GenerateLayout()
                    If SelectionHeight <= Acttable.Height And ChildRowIndex > noOfRowsCreated Then
                        Exit For
                    End If
                    'For inserting row at ist postion
                    If iActCell > 0 Then
                        Acttable.InsertRows(iActCell, 0.25, 1)
                    End If
                    Acttable.Cells(iActCell, 0).TextString = DataGridSolenoidList.Rows(ChildRowIndex).Cells(0).Value.ToString()

                    iActCell = iActCell + 1
                Next

            End If
            ' Now set alignment
            Dim iAlign As Integer
            ' Lookup uses the upper-cased column name. A missing key leaves iAlign at 0, meaning
            ' left alignment; the marker cells are centred individually later anyway.
            For ChildColIndex = 0 To DataGridSolenoidList.ColumnCount - 1
                iAlign = 0
                If AlignmentHashTable.Contains("Key" & DataGridSolenoidList.Columns(ChildColIndex).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                    iAlign = CInt(AlignmentHashTable("Key" & DataGridSolenoidList.Columns(ChildColIndex).Name.ToUpper(resManager.GetEnCurrentCulture)))
                End If
                Select Case iAlign
                    Case 0
                        Acttable.Columns(ChildColIndex).Alignment = CellAlignment.MiddleLeft
                    Case 1
                        Acttable.Columns(ChildColIndex).Alignment = CellAlignment.MiddleCenter
                    Case 2
                        Acttable.Columns(ChildColIndex).Alignment = CellAlignment.MiddleRight
                    Case Else
                        Acttable.Columns(ChildColIndex).Alignment = CellAlignment.MiddleCenter
                End Select

            Next
            ' To increase NoOfRowsCreated
            If CurrentFormat.Heading = "Above" Or CurrentFormat.Heading = "Below" Then
                ' The header row is not counted, so a four-row "Above" table started at row 0
                ' moves the next start to row 3.
                noOfRowsCreated = CShort(noOfRowsCreated + Acttable.Rows.Count - 1)
            Else
                noOfRowsCreated = CShort(noOfRowsCreated + Acttable.Rows.Count)
            End If
            ' One text height is applied to every cell, header included.
            CellRange.Create(Acttable, 0, 0, Acttable.Rows.Count - 1, Acttable.Columns.Count - 1).TextHeight = textHeight
            Dim RowHeight As Double
            Dim ColWidthMacro As Double
            Dim ObjIDFill As ObjectId
            Dim ObjIDNoFill As ObjectId
            Dim ObjID As ObjectId
            RowHeight = Acttable.Rows(0).Height
            ' Both marker definitions are loaded, or reused if already present, and their block
            ' record IDs are placed into cells below.
            ObjIDFill = InsertCircle(0, 0, "Fill", 0)
            ObjIDNoFill = InsertCircle(0, 0, "NotFill")
            If CurrentFormat.Heading = "Above" Then
                ' Table row r+1 shows grid row index+r; the bound check stops at the last row this
                ' table holds.
                For ChildRowIndex = 0 To DataGridSolenoidList.Rows.Count - 1
                    If ChildRowIndex + 1 <= Acttable.Rows.Count - 1 Then
                        RowHeight = RowHeight + Acttable.Rows(ChildRowIndex).Height
                        ColWidthMacro = 0
                        For ChildColIndex = 0 To DataGridSolenoidList.ColumnCount - 1
                            ColWidthMacro = ColWidthMacro + Acttable.Columns(ChildColIndex).Width
                            If ChildColIndex > 0 Then
                                'Checking is On Fill or Not Fill
                                If Not DataGridSolenoidList.Rows(index + ChildRowIndex).Cells(ChildColIndex).Value Is Nothing Then
                                    ' Any non-empty grid value selects the filled marker, whether
                                    ' it is the ticked Boolean or the "TRUE" text left by
                                    ' upper-casing.
                                    ObjID = ObjIDFill
                                Else
                                    ObjID = ObjIDNoFill
                                End If
                                Acttable.Cells(ChildRowIndex + 1, ChildColIndex).Contents(0).BlockTableRecordId = ObjID
                                ' A fixed scale with auto-scale off keeps the markers the same
                                ' size instead of fitting each one to its cell.
                                Acttable.Cells(ChildRowIndex + 1, ChildColIndex).Contents(0).Scale = insScale
                                Acttable.Cells(ChildRowIndex + 1, ChildColIndex).Contents(0).IsAutoScale = False
                                Acttable.Cells(ChildRowIndex + 1, ChildColIndex).Contents(0).SetBlockAttributeValue(ObjID, "")
                                Acttable.Cells(ChildRowIndex + 1, ChildColIndex).Alignment = CellAlignment.MiddleCenter
                            End If
                        Next
                    End If
                Next

            ElseIf CurrentFormat.Heading = "Below" Then
                ' In the "Below" layout, table row r maps to grid row index+r. The header row at
                ' the bottom is excluded by the bound check.
                For ChildRowIndex = 0 To DataGridSolenoidList.Rows.Count - 1
                    If ChildRowIndex + 1 <= Acttable.Rows.Count - 1 Then
                        RowHeight = RowHeight + Acttable.Rows(ChildRowIndex).Height
                        ColWidthMacro = 0
                        For ChildColIndex = 0 To DataGridSolenoidList.ColumnCount - 1
                            ColWidthMacro = ColWidthMacro + Acttable.Columns(ChildColIndex).Width
                            If ChildColIndex > 0 Then
                                'Checking is On Fill or Not Fill
                                If Not DataGridSolenoidList.Rows(index + ChildRowIndex).Cells(ChildColIndex).Value Is Nothing Then
                                    ObjID = ObjIDFill
                                Else
                                    ObjID = ObjIDNoFill
                                End If
                                Acttable.Cells(ChildRowIndex, ChildColIndex).Contents(0).BlockTableRecordId = ObjID
                                Acttable.Cells(ChildRowIndex, ChildColIndex).Contents(0).Scale = insScale
                                Acttable.Cells(ChildRowIndex, ChildColIndex).Contents(0).IsAutoScale = False
                                Acttable.Cells(ChildRowIndex, ChildColIndex).Contents(0).SetBlockAttributeValue(ObjID, "")
                                Acttable.Cells(ChildRowIndex, ChildColIndex).Alignment = CellAlignment.MiddleCenter
                            End If
                        Next
                    End If
                Next
            Else
                ' Without headers, every table row holds data, so the bound check covers all of
                ' them.
                For ChildRowIndex = 0 To DataGridSolenoidList.Rows.Count - 1
                    If ChildRowIndex <= Acttable.Rows.Count - 1 Then
                        RowHeight = RowHeight + Acttable.Rows(ChildRowIndex).Height
                        ColWidthMacro = 0
                        For ChildColIndex = 0 To DataGridSolenoidList.ColumnCount - 1
                            ColWidthMacro = ColWidthMacro + Acttable.Columns(ChildColIndex).Width
                            If ChildColIndex > 0 Then
                                'Checking is On Fill or Not Fill
                                If Not DataGridSolenoidList.Rows(index + ChildRowIndex).Cells(ChildColIndex).Value Is Nothing Then
                                    ObjID = ObjIDFill
                                Else
                                    ObjID = ObjIDNoFill
                                End If
                                Acttable.Cells(ChildRowIndex, ChildColIndex).Contents(0).BlockTableRecordId = ObjID
                                Acttable.Cells(ChildRowIndex, ChildColIndex).Contents(0).Scale = insScale
                                Acttable.Cells(ChildRowIndex, ChildColIndex).Contents(0).IsAutoScale = False
                                Acttable.Cells(ChildRowIndex, ChildColIndex).Contents(0).SetBlockAttributeValue(ObjID, "")
                                Acttable.Cells(ChildRowIndex, ChildColIndex).Alignment = CellAlignment.MiddleCenter
                            End If
                        Next
                    End If
                Next
            End If
            ' The layout is regenerated after all contents are set, and only then is the table
            ' appended to model space and the transaction.
            Acttable.GenerateLayout()
            acBlkTblRec.AppendEntity(Acttable)
            acTrans.AddNewlyCreatedDBObject(Acttable, True)

            acTrans.Commit()
            ' The returned ID belongs to the last marker block assigned, not to the table.
            InsertId = ObjID
            DrawActuationChart = InsertId
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acDocLock.Dispose()
            acTrans.Dispose()
        End Try
        Return InsertId

    End Function
    ''' <summary>
    ''' Finds a point from the table's extents. X adds the widths of the columns from ColumnIndex to
    ''' the last onto the left edge, and Y subtracts the heights of the rows from RowIndex to the
    ''' last from the top edge. With column widths 40, 10 and 10 and ColumnIndex 1, X is the left
    ''' edge plus 20.
    ''' </summary>
    Private Sub CalculateInsertionPt(ByVal ActuationTable As Table, ByRef X As Double, ByRef Y As Double, ByVal RowIndex As Integer, ByVal ColumnIndex As Integer)

        Dim i As Integer
        Dim ColWidth As Double
        Dim RowHeight As Double
        For i = ActuationTable.Columns.Count - 1 To ColumnIndex Step -1
            ColWidth = ColWidth + ActuationTable.Columns(i).Width
        Next
        For i = ActuationTable.Rows.Count - 1 To RowIndex Step -1
            RowHeight = RowHeight + ActuationTable.Rows(i).Height
        Next

        X = ActuationTable.GeometricExtents.MinPoint.X + ColWidth
        Y = ActuationTable.GeometricExtents.MaxPoint.Y - RowHeight

    End Sub
    ''' <summary>
    ''' Returns the block record for the filled or empty marker, loading it from a DWG file beside
    ''' the application when the drawing lacks it. The result is a null ObjectId when the file is
    ''' missing or an AutoCAD error occurs. X, Y and TextStartPosion do not affect the result.
    ''' </summary>
    Private Function InsertCircle(ByVal X As Double, ByVal Y As Double, ByVal Str As String, Optional ByVal TextStartPosion As Double = 0) As ObjectId
        Dim acDocLock As DocumentLock
        Dim acTrans As Transaction
        Dim BlockName = "SolEnergized"
        Dim filepath As String
        filepath = My.Application.Info.DirectoryPath
        ' NOTFILL has to be tested first, because that text also contains FILL.
        If Str.ToUpperInvariant.Contains("NOTFILL") Then
            filepath = filepath & "\NotFill.dwg"
            BlockName = "SolDeEnergized"
        ElseIf Str.ToUpperInvariant.Contains("FILL") Then
            filepath = filepath & "\Fill.dwg"
        End If
        ' The file is checked even when the block is already defined in the drawing, so a missing
        ' file always stops the insert.
        If Not File.Exists(filepath) Then
            MsgBox(resManager.GetString("SolenoidOnOffSymbolDoesNotExist"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Function
        End If
        acTrans = acDoc.Database.TransactionManager.StartTransaction()
        acDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try


            Dim acBlkTbl As BlockTable = DirectCast(acTrans.GetObject(acDoc.Database.BlockTableId, _
                OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = DirectCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), _
                OpenMode.ForWrite), BlockTableRecord)
            Dim id As ObjectId
            ' An existing definition is reused, so repeated tables do not reload the file.
            If acBlkTbl.Has(BlockName) Then
                Dim B As BlockTableRecord = DirectCast(acTrans.GetObject(acBlkTbl(BlockName), OpenMode.ForRead), BlockTableRecord)
                id = B.Id
            Else
                Using sourceDb As New Database(False, True)
                    ' The source is read with shared read access and an empty password.
                    sourceDb.ReadDwgFile(filepath, FileShare.Read, True, "")
                    ' The whole source drawing is inserted as one new block definition, whose ID
                    ' is returned.
                    id = acDoc.Database.Insert(String.Empty, sourceDb, True)
                End Using
                Dim TempBTr As BlockTableRecord = DirectCast(acTrans.GetObject(id, OpenMode.ForWrite), BlockTableRecord)
                ' Renaming it to the fixed block name lets the Has check find it on the next call.
                TempBTr.Name = BlockName
                TempBTr.Dispose()
            End If
            acTrans.Commit()
            ' The regen refreshes the display after the new definition is added.
            acDoc.Editor.Regen()
            Return id
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally

            acDocLock.Dispose()
            acTrans.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Reapplies the current text height and margins to an existing style, so a style created under
    ''' other units or text sizes follows the current format.
    ''' </summary>
    Private Sub UpdateTableStyleProperties(ByRef acTableStyle As TableStyle)


        ' Row types 1, 2 and 4 are the data, title and header rows.
        acTableStyle.SetTextHeight(textHeight, 1)
        acTableStyle.SetTextHeight(textHeight, 2)
        acTableStyle.SetTextHeight(textHeight, 4)
        ' The margin is 1 drawing unit, reduced to 0.04 in inch drawings, and the same value goes
        ' on all four sides of every cell style.
        Dim Margin As Double = 1
        If DrawingUnit = EnumDrawingLengthUnit.kInch Then
            Margin = 0.04
        End If
        acTableStyle.SetMargin(CellMargins.Top, Margin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Bottom, Margin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Left, Margin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Right, Margin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Top, Margin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Bottom, Margin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Left, Margin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Right, Margin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Top, Margin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Bottom, Margin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Left, Margin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Right, Margin, "_HEADER")

    End Sub
    ''' <summary>
    ''' Sets up a newly created style: it adds a description and hides the title row, then applies
    ''' the same heights and margins as UpdateTableStyleProperties.
    ''' </summary>
    Private Sub SetTableStyleProperties(ByVal acTableStyle As TableStyle)
        ' Set table style related properties
        acTableStyle.Description = resManager.GetString("StyleForHydrawActuationList")
        acTableStyle.IsTitleSuppressed = True


        ' Set the text height for Data, Title and Header rows
        acTableStyle.SetTextHeight(textHeight, 1)
        acTableStyle.SetTextHeight(textHeight, 2)
        acTableStyle.SetTextHeight(textHeight, 4)
        Dim Margin As Double = 1
        If DrawingUnit = EnumDrawingLengthUnit.kInch Then
            Margin = 0.04
        End If
        acTableStyle.SetMargin(CellMargins.Top, Margin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Bottom, Margin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Left, Margin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Right, Margin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Top, Margin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Bottom, Margin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Left, Margin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Right, Margin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Top, Margin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Bottom, Margin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Left, Margin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Right, Margin, "_HEADER")
    End Sub


    ''' <summary>
    ''' Builds a width expression from a ratio: a sheet width of 200 and an X of 50 give "Width
    ''' *0.25". A new NumberFormatInfo formats with "." whatever the current culture.
    ''' </summary>
    Private Function GetWidthFormula(ByRef GroupSheetwidth As Double, ByVal ControlXPosition As Double) As String
        'Width*(X/Width)
        Return "Width *" & ((ControlXPosition / GroupSheetwidth)).ToString(New System.Globalization.NumberFormatInfo())
    End Function
    ''' <summary>
    ''' Measures from the top: a height of 200 and a Y of 50 give "Height *0.75".
    ''' </summary>
    Private Function GetHeightFormula(ByRef GroupSheetHeight As Double, ByVal ControlYPosition As Double) As String
        'Height*(Height-Y)/Height
        Return "Height *" & ((GroupSheetHeight - ControlYPosition) / GroupSheetHeight).ToString(New System.Globalization.NumberFormatInfo())
    End Function

    ''' <summary>
    ''' Move Up is enabled except on the first row and Move Down except on the last; Delete is
    ''' enabled for any selection.
    ''' </summary>
    Private Sub DataGridSolenoidList_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DataGridSolenoidList.SelectionChanged
        If DataGridSolenoidList.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        If DataGridSolenoidList.SelectedRows(0).Index > 0 Then
            ButnMoveUp.Enabled = True
        Else
            ButnMoveUp.Enabled = False
        End If
        If DataGridSolenoidList.SelectedRows(0).Index < DataGridSolenoidList.RowCount - 1 Then
            ButnMoveDown.Enabled = True
        Else
            ButnMoveDown.Enabled = False
        End If
        ButnDelete.Enabled = True

    End Sub

    Private Sub ButnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButnDelete.Click
        Dim Answer As MsgBoxResult
        ' The row is removed only when the user answers Yes, while the reselection below runs
        ' either way.
        Answer = MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedItem"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text)
        If Answer = MsgBoxResult.Yes Then
            ' Delete selected row
            DataGridSolenoidList.Rows.RemoveAt(DataGridSolenoidList.SelectedRows(0).Index)
        End If

        ' Set selection of row on upper side
        If DataGridSolenoidList.RowCount = 0 Then 'If there is no rows to select then exit sub
            Exit Sub
        Else
            ' When nothing is left selected, the current row takes the selection so the index
            ' below can be read.
            If DataGridSolenoidList.SelectedRows.Count = 0 Then
                DataGridSolenoidList.CurrentRow.Selected = True
            End If

            Dim RowIndex As Integer = DataGridSolenoidList.SelectedRows(0).Index 'Holds highlighted row index
            If RowIndex < DataGridSolenoidList.RowCount Then
                ' Clearing row 0 before selecting RowIndex moves the highlight to that row.
                DataGridSolenoidList.Rows(0).Selected = False
                DataGridSolenoidList.Rows(RowIndex).Selected = True
            End If

            ' Delete is disabled once one row remains, and SelectionChanged enables it again on
            ' the next selection change.
            If DataGridSolenoidList.RowCount = 1 Then
                ButnDelete.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Swaps the selected row's cell values and Tag with the row above, then moves the highlight
    ''' with them. Row objects stay where they are.
    ''' </summary>
    Private Sub ButnMoveUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButnMoveUp.Click
        If DataGridSolenoidList.SelectedRows.Count = 0 Then
            DataGridSolenoidList.CurrentRow.Selected = True
        End If

        Dim RowIndex As Integer = DataGridSolenoidList.SelectedRows(0).Index 'Holds highlighted row index
        If RowIndex > 0 Then
            Dim j As Integer
            For j = 0 To DataGridSolenoidList.Columns.Count - 1
                Dim temp As Object = DataGridSolenoidList.Rows(RowIndex).Cells(j).Value
                DataGridSolenoidList.Rows(RowIndex).Cells(j).Value = DataGridSolenoidList.Rows(RowIndex - 1).Cells(j).Value
                DataGridSolenoidList.Rows(RowIndex - 1).Cells(j).Value = temp
            Next
            ' The Tag must follow the function name, or renaming through BtnUpdateFunction_Click
            ' would update the wrong row.
            Dim tempTag As Object = DataGridSolenoidList.Rows(RowIndex).Tag
            DataGridSolenoidList.Rows(RowIndex).Tag = DataGridSolenoidList.Rows(RowIndex - 1).Tag
            DataGridSolenoidList.Rows(RowIndex - 1).Tag = tempTag
            DataGridSolenoidList.Rows(0).Selected = False
            DataGridSolenoidList.Rows(RowIndex - 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Mirror of ButnMoveUp_Click, swapping the selected row with the one below.
    ''' </summary>
    Private Sub ButnMoveDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButnMoveDown.Click
        If DataGridSolenoidList.SelectedRows.Count = 0 Then
            DataGridSolenoidList.CurrentRow.Selected = True
        End If

        Dim RowIndex As Integer = DataGridSolenoidList.SelectedRows(0).Index 'Holds highlighted row index
        If RowIndex < DataGridSolenoidList.Rows.Count - 1 Then
            Dim j As Integer
            For j = 0 To DataGridSolenoidList.Columns.Count - 1
                Dim temp As Object = DataGridSolenoidList.Rows(RowIndex).Cells(j).Value
                DataGridSolenoidList.Rows(RowIndex).Cells(j).Value = DataGridSolenoidList.Rows(RowIndex + 1).Cells(j).Value
                DataGridSolenoidList.Rows(RowIndex + 1).Cells(j).Value = temp
            Next
            Dim tempTag As Object = DataGridSolenoidList.Rows(RowIndex).Tag
            DataGridSolenoidList.Rows(RowIndex).Tag = DataGridSolenoidList.Rows(RowIndex + 1).Tag
            DataGridSolenoidList.Rows(RowIndex + 1).Tag = tempTag
            DataGridSolenoidList.Rows(0).Selected = False
            DataGridSolenoidList.Rows(RowIndex + 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Only AutoCAD runtime exceptions become a message here; anything else from the export
    ''' propagates.
    ''' </summary>
    Private Sub ButtExporttoExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtExporttoExcel.Click
        Try
            ExporttoExcelFile()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        End Try


    End Sub
    ''' <summary>
    ''' Writes the grid to the first sheet of a hidden Excel instance through late binding. The
    ''' function names go in column A and the solenoid states appear as the localised ON and OFF
    ''' words. The header sits above or below the data, or is left out, as the format says, and the
    ''' sheet is saved to a file the user picks.
    ''' </summary>
    Public Sub ExporttoExcelFile()
        Dim xlApp As Object
        Dim xlWorkBook As Microsoft.Office.Interop.Excel.Workbook
        Dim rng As Microsoft.Office.Interop.Excel.Range
        Dim xlWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim iStartRowNo As Integer
        Dim ColIndex As Integer
        Dim RowIndex As Integer
        Dim NoOfRows As Integer
        Dim bHeader As Boolean
        Try
            ' Creating the Excel application fails when Excel is not installed or cannot start;
            ' the export then stops with a message.
            xlApp = New Microsoft.Office.Interop.Excel.Application()
        Catch oEx As System.Exception
            MsgBox(resManager.GetString("ErrorOcurredWhileExportingSolenoidActuationChartToExcel"), MsgBoxStyle.OkOnly, MyBase.Text)
            Exit Sub
        End Try
        ' Hidden, with alerts off, so no Excel window or prompt interrupts the export.
        xlApp.Visible = False
        xlApp.DisplayAlerts = False
        If (xlApp.ActiveWorkbook Is Nothing) Then
            xlApp.Workbooks.Add()
        End If
        If (xlApp.ActiveWorkbook.Sheets.Count = 0) Then
            xlApp.ActiveWorkbook.Sheets.Add()
        End If
        xlWorkSheet = DirectCast(xlApp.ActiveWorkbook.Sheets(1), Microsoft.Office.Interop.Excel.Worksheet)


        ' Only A1:Z1000 is cleared, so earlier content beyond that range stays.
        xlWorkSheet.Range("A1:Z1000").Clear()
        rng = xlWorkSheet.Cells

        iStartRowNo = 1
        NoOfRows = iStartRowNo
        bHeader = True
        ' For "Above", the headers go in row 1 and the data starts in row 2; for "Below", the data
        ' starts in row 1 and the headers follow it; for "NoHeader", the data starts in row 1.
        If CurrentFormat.Heading = "Above" Then 'Above
            RowIndex = iStartRowNo
            NoOfRows = iStartRowNo + 1
        ElseIf CurrentFormat.Heading = "Below" Then
            RowIndex = iStartRowNo + DataGridSolenoidList.Rows.Count
            NoOfRows = iStartRowNo
        ElseIf CurrentFormat.Heading = "NoHeader" Then
            bHeader = False
        End If


        For ColIndex = 0 To DataGridSolenoidList.Columns.Count - 1
            If bHeader Then
                rng(RowIndex, 1 + ColIndex) = DataGridSolenoidList.Columns(ColIndex).HeaderText
                rng(RowIndex, 1 + ColIndex).Font.FontStyle = "Bold"
                rng(RowIndex, 1 + ColIndex).Font.Size = 10
            End If
        Next
        ' Text format keeps values such as "01" from being turned into numbers.
        xlWorkSheet.Range("A:Z").NumberFormat = "@"
        For RowIndex = 0 To DataGridSolenoidList.Rows.Count - 1
            For ChildColIndex = 0 To DataGridSolenoidList.Columns.Count - 1
                ' Column 0 holds the function name; every other column becomes ON for a non-empty
                ' value and OFF for an empty one.
                If ChildColIndex = 0 Then
                    rng(NoOfRows + RowIndex, ChildColIndex + 1) = DataGridSolenoidList.Rows(RowIndex).Cells(ChildColIndex).Value.ToString()
                Else
                    If DataGridSolenoidList.Rows(RowIndex).Cells(ChildColIndex).Value Is Nothing Then
                        rng(NoOfRows + RowIndex, ChildColIndex + 1) = resManager.GetString("OFF")
                    Else
                        rng(NoOfRows + RowIndex, ChildColIndex + 1) = resManager.GetString("ON")
                    End If
                End If
            Next
        Next
        ' Autofit covers rows 1 to RowCount, which for "Above" leaves out the last data row.
        xlWorkSheet.Range("A1:Z" & DataGridSolenoidList.Rows.Count).Columns.AutoFit()
        SaveFileDialog1.DefaultExt = ".xls;.xlsx"
        SaveFileDialog1.FileName = resManager.GetString("ActuationChart")
        SaveFileDialog1.Title = resManager.GetString("SaveActuationChart")
        SaveFileDialog1.AddExtension = True
        ' The filter order is .xlsx, .xls and .xlsm.
        SaveFileDialog1.Filter = "Excel Workbook (.xlsx)|*.xlsx|Excel 97-2003 Workbook (.xls)|*.xls|Excel Macro Enabled Workbook (*.xlsm)|*.xlsm"
        Dim Format As Long
        Try
            If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim ext As String = Path.GetExtension(SaveFileDialog1.FileName).ToLowerInvariant
                ' The file-format code follows the chosen extension, and any unknown extension
                ' uses the same code as .xls.
                If ext = ".xls" Then
                    Format = 56
                ElseIf ext = ".xlsx" Then
                    Format = 51
                ElseIf ext = ".xlsm" Then
                    Format = 52
                Else
                    Format = 56
                End If
                ' The save goes through the worksheet with the code chosen above. A failure, for
                ' example a file held open elsewhere, shows the message and still reaches the
                ' cleanup.
                xlWorkSheet.SaveAs(SaveFileDialog1.FileName, Format)
            End If
        Catch oEx As System.Exception
            MsgBox(oEx.Message & System.Environment.NewLine & resManager.GetString("ItMayBeOpenInAnotherApplication"), MsgBoxStyle.OkOnly, MyBase.Text)
        End Try
        ' With alerts off, Quit closes Excel without a prompt, discarding the workbook if the user
        ' cancelled the dialog. The references are then dropped before a collection.
        xlApp.Quit()
        xlApp = Nothing
        xlWorkBook = Nothing
        xlWorkSheet = Nothing
        rng = Nothing
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Opens the UpdateFunctions dialog on FunctionsList. On OK, that list is replaced and each
    ''' grid row takes its function's new display name, found through the row Tag.
    ''' </summary>
    Private Sub BtnUpdateFunction_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnUpdateFunction.Click
        ' The dialog gets its own new resource manager rather than this form's shared one.
        Dim resman As New RenneRo.ResManager
        UpdateFunctions.SetResourceManager(resman)
        Dim oFunctionsForm As New UpdateFunctions(FunctionsList)
        Dim rowIndex As Integer
        If oFunctionsForm.ShowDialog() = DialogResult.OK Then
            FunctionsList = oFunctionsForm.MasterFuntions
            For rowIndex = 0 To DataGridSolenoidList.RowCount - 1
                Dim oSolFun As HyDrawCAD_SolenoidInfo.SolenoidInfo.SolenoidFunction = CType(FunctionsList.Item(DataGridSolenoidList.Rows(rowIndex).Tag), HyDrawCAD_SolenoidInfo.SolenoidInfo.SolenoidFunction)
                ' A name still equal to the InternalName apart from spaces and letter case is left
                ' as shown. For example, "RaiseBoom" renamed to "Lift Boom" updates the cell,
                ' while "raise boom" does not.
                If Not oSolFun.InternalName.ToUpperInvariant = oSolFun.Name.Replace(" ", String.Empty).ToUpperInvariant Then
                    DataGridSolenoidList.Rows(rowIndex).Cells(0).Value = oSolFun.Name
                End If
            Next
        End If
        oFunctionsForm = Nothing
        acDoc.Editor.UpdateScreen()
    End Sub

    ''' <summary>
    ''' Stores the selection and grouping flag for ReadActuationChart. resManager must already be
    ''' set, since the designer controls are localised here.
    ''' </summary>
    Public Sub New(ByVal SymbolsId As ObjectIdCollection, ByVal UseItemID As Boolean)

        ' This call is required by the designer.
        InitializeComponent()
        SelectedSymbolsId = SymbolsId
        UseItemIDGrouping = UseItemID
        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Text)
    End Sub

    ''' <summary>
    ''' Places the form relative to the screen once it is visible.
    ''' </summary>
    Private Sub FActuationChart_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
    ''' <summary>
    ''' Deserialises the list settings from the path CUtility gives. On any read or parse failure it
    ''' shows a message and leaves oActuationListSetting Nothing, which makes Load close the form.
    ''' </summary>
    Private Sub LoadActuationlistFormats()
        Dim CUtil As New CUtility()
        Dim oSerializer As New XmlSerializer(GetType(ListSettings))
        Dim Settingspath As String = CUtil.ListsSettingsFile
        Dim sReader As StreamReader = Nothing
        ' The Finally closes the reader on every path, including the early exit from the Catch.
        Try
            sReader = New StreamReader(Settingspath)
            oActuationListSetting = DirectCast(oSerializer.Deserialize(sReader), ListSettings)
            sReader.Close()
        Catch ex As System.Exception
            MsgBox(resManager.GetString("NoActuationListFormatExistsCreateAPartsListFormatAndTryAgain"))
            Exit Sub
        Finally
            If sReader IsNot Nothing Then
                sReader.Close()
            End If
        End Try
        ' Here the message appears but the settings stay set, so Load carries on into
        ' ReadActuationChartSettings.
        If oActuationListSetting.Lists.Formats Is Nothing Then
            MsgBox(resManager.GetString("NoActuationListFormatExistsCreateAPartsListFormatAndTryAgain"))
            Exit Sub
        End If
        Dim index As Integer
        index = 0
        ' Finds the position of the default ActuationList format; ReadActuationChartSettings runs
        ' the same search to choose CurrentFormat.
        Dim SelectedFormatName = oActuationListSetting.Lists("ActuationList").DefaultFormat
        Dim arr As Formats() = oActuationListSetting.Lists("ActuationList").Format
        Dim i As Integer
        For i = 0 To arr.Length - 1
            If arr(i).Name.Trim = SelectedFormatName.Trim Then
                index = i
            End If

        Next
    End Sub
    ''' <summary>
    ''' Chooses the format whose trimmed name equals the default name, or the first format when none
    ''' matches. It then resets AlignmentHashTable and rebuilds DictioanryWidth from the chosen
    ''' columns, converted to the drawing's unit.
    ''' </summary>
    Private Sub ReadActuationChartSettings()
        Dim usSettingsCU As New HyDrawCAD2021_Utility.Settings
        ' The drawing unit is read again here for the width conversion.
        usSettingsCU = HyDrawCAD2021_Utility.CUtility.ReadData(Core.Application.DocumentManager.MdiActiveDocument)
        Dim DefaultFormatName = oActuationListSetting.Lists("ActuationList").DefaultFormat
        Dim arr As Formats() = oActuationListSetting.Lists("ActuationList").Format
        Dim i As Integer
        For i = 0 To arr.Length - 1 Step 1

            ' Names are compared after trimming, in exact letter case, and the first match is
            ' used.
            If arr(i).Name.Trim = DefaultFormatName.Trim Then
                selectedColumns = arr(i).Columns
                CurrentFormat = arr(i)
                Exit For
            End If

        Next
        If CurrentFormat Is Nothing Then
            CurrentFormat = arr(0)
        End If
        If selectedColumns Is Nothing Then
            selectedColumns = arr(0).Columns
        End If

        ' The alignment table starts empty and is filled by ReadActuationChart as it creates
        ' columns.
        AlignmentHashTable = New Hashtable
        Dim JJ As Integer
        DictioanryWidth = New Generic.Dictionary(Of String, Double)
        ' Columns are added from last to first. Dictionary.Add requires each non-empty
        ' InternalName to be unique in the format.
        For JJ = selectedColumns.Length - 1 To 0 Step -1
            If selectedColumns(JJ).InternalName <> String.Empty Then
                ' Each width is converted to the unit of the current drawing, so table columns
                ' match the text height chosen in Load.
                Dim Width As Double = selectedColumns(JJ).GetWidthinCurrentUnit(usSettingsCU.DrawingUnit)
                DictioanryWidth.Add(selectedColumns(JJ).InternalName.ToUpperInvariant, Width)
            End If
        Next
        usSettingsCU = Nothing
    End Sub

End Class
