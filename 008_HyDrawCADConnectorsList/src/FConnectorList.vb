' Builds a list of pipe/tube or hose connectors from a given set of drawing symbols and previews
' it in an editable grid. From there the user can draw it as AutoCAD tables, export it to Excel,
' write edited values back to the drawing, or reverse line direction. Load and the radio buttons
' read the saved list formats. Next builds ConnectorListTable from the chosen format and the
' drawing, rejects duplicate line IDs, then copies formatted, sorted rows into the grid. A hidden
' last grid column carries "Key" plus each entity's handle, tying every row back to its drawing
' object.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Microsoft.Office.Interop

Public Class FConnectorList

    ''' <summary>
    ''' Rows read from the drawing. Its columns are the format's internal names in upper case,
    ''' followed by a final "Name" column that holds "Key" plus the entity handle.
    ''' ReadConnectorListSettings replaces it with a new table on every Next, so rows from an
    ''' earlier run are discarded.
    ''' </summary>
    Dim ConnectorListTable As DataTable
    ''' <summary>
    ''' Column definitions of the format matched in ReadConnectorListSettings. Their count sizes
    ''' oArrayofWidth, and their internal names become the table's column names.
    ''' </summary>
    Dim selectedColumns() As Columns = Nothing
    Dim oUtility As New HyDrawCAD2021_Utility.CUtility
    ''' <summary>
    ''' Maps "Key" plus an upper-cased column name to the format's integer alignment (0 left, 1
    ''' centre, 2 right). DrawConnectorList and SetAllignmentForCell read it, and both fall back to
    ''' left when a key is missing.
    ''' </summary>
    Dim AlignmentHashTable As Hashtable
    ''' <summary>
    ''' Created in Load for the active document. ReadConnectorProperties and UpdateDrawing use it to
    ''' fill a Connection object from a symbol entity.
    ''' </summary>
    Dim oConProperty As HyDrawCAD_Connections.ConnectionProperties
    ''' <summary>
    ''' Counts grid rows already placed into drawn tables. ButtInsert_Click resets it to 0, and each
    ''' DrawConnectorList call starts at this row and advances it by the number of data rows it
    ''' drew.
    ''' </summary>
    Dim noOfRowsCreated As Short = 1 'As its start from 0 as zeroth row is the heading
    Dim numberingOptions As HyDrawCAD2021_Utility.Settings.EnumNamingStyle
    ''' <summary>
    ''' The one open form. GetInstance refuses to create a second form while this is set, and the
    ''' Disposed handler clears it.
    ''' </summary>
    Private Shared myInstance As FConnectorList
    ''' <summary>
    ''' Must be set through SetResourceManager before the form is constructed, because the
    ''' constructor and every message box read translated strings from it.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager
    ''' <summary>
    ''' Load sets this from the general list text size. DrawConnectorList overwrites it with the
    ''' current format's text size before the table style and the table cells use it.
    ''' </summary>
    Private textHeight As Double
    ''' <summary>
    ''' Column widths in drawing units, indexed by table column position. DrawConnectorList reads
    ''' entry i for grid column i, which works because the grid columns are created in the same
    ''' order as the table columns.
    ''' </summary>
    Dim oArrayofWidth() As Double
    Dim oConnectorList As ListSettings
    ''' <summary>
    ''' Inch or millimetre. The table-style methods choose a cell margin of 0.04 for inch drawings
    ''' and 1 for millimetre drawings from this value.
    ''' </summary>
    Dim DrawingUnit As HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit
    Dim HeaderHeight As Double
    ''' <summary>
    ''' Symbol ids passed in at construction. ReadConnectors visits them in this order, so rows
    ''' enter ConnectorListTable in selection order before the grid sort.
    ''' </summary>
    Private SelectedSymbolsId As ObjectIdCollection
    ''' <summary>
    ''' The format in use. It decides heading position (Above, Below or none), upper casing, whether
    ''' units go in headers or in cells, sort direction and table text size.
    ''' </summary>
    Private CurrentFormat As Formats = Nothing
    Dim AssemblyIDSeparator As String = "."
    ''' <summary>
    ''' These three counters are reset in ReadConnectors. ButtNext_Click compares them to pick a
    ''' message when no row qualifies.
    ''' </summary>
    Dim WithoutLabelConCount As Integer
    Dim TotalPipeTubeConCount As Integer
    Dim TotalHoseConCount As Integer
    ''' <summary>
    ''' Default message-box title; the constructor replaces it with the translated caption.
    ''' </summary>
    Private oCaption As String = "HyDrawCAD Connectors List"

    ''' <summary>
    ''' Shared setter; call it once before GetInstance, because New uses resManager straight away.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

    Sub New(ByVal SymbolsId As ObjectIdCollection)
        ' This call is required by the designer.
        InitializeComponent()
        ' Keeps the caller's selection, then translates control texts and sets the update tooltip,
        ' the caption and the pipe/tube radio label from the resource manager.
        SelectedSymbolsId = SymbolsId
        'Get the translated values from the resource file
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ToolTip1.SetToolTip(BtnUpdate, resManager.GetString("UpdateThePropertiesValuesInToTheSymbol"))
        oCaption = resManager.GetString("ConnectorsList")
        Me.RbtnPipeTube.Text = resManager.GetString("PipeAndTube")
    End Sub

    ''' <summary>
    ''' Clearing myInstance lets GetInstance build a fresh form next time. ButtCancel_Click reaches
    ''' this handler by calling Dispose directly.
    ''' </summary>
    Private Sub FConnectorList_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        myInstance = Nothing
        ConnectorListTable = Nothing
        selectedColumns = Nothing
        oUtility = Nothing
        oConProperty = Nothing
    End Sub

    ''' <summary>
    ''' Starts in the first step: only the format-choice panel is shown and the fixed dialog is
    ''' sized around it. The method then picks text height and unit from the drawing settings and
    ''' fills the format combo.
    ''' </summary>
    Private Sub FConnectorList_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        oConProperty = New HyDrawCAD_Connections.ConnectionProperties(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
        PanelTop.Visible = True
        PanelMain.Visible = False
        PanelMain.Dock = DockStyle.None
        ' Pads the panel size with DPI-scaled margins. At 144 DPI the factor is 1.5, so the
        ' 30-pixel height allowance becomes 45.
        MinimumSize = New System.Drawing.Size((PanelTop.Width) + ChangeDimValueAccordingToDPI(5, Me), (PanelTop.Height) + ChangeDimValueAccordingToDPI(30, Me))
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Dim oGraphics As Graphics = Me.CreateGraphics()
        ' At 120 DPI the height allowance is 40 instead of 30 before scaling, giving 50 pixels
        ' rather than 37.5.
        If oGraphics.DpiX = 120.0 Then
            Me.Width = PanelTop.Width + ChangeDimValueAccordingToDPI(5, Me)
            Me.Height = (PanelTop.Height) + ChangeDimValueAccordingToDPI(40, Me)
        Else
            Me.Width = PanelTop.Width + ChangeDimValueAccordingToDPI(5, Me)
            Me.Height = (PanelTop.Height) + ChangeDimValueAccordingToDPI(30, Me)
        End If
        oGraphics.Dispose()
        PanelTop.Dock = DockStyle.Top
        Dim oSettings As New HyDrawCAD2021_Utility.Settings
        ' ReadData returns the settings stored for the active document, replacing the empty
        ' Settings object created on the line above.
        oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
        If oSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
            textHeight = oSettings.ListTextSizeIN
            DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kInch
        Else
            textHeight = oSettings.ListTextSizeMM
            DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kMm
        End If
        ' LoadFormats reads the radio state, so the combo first shows the list type whose radio is
        ' checked at load.
        LoadFormats()
        ToolTip1.SetToolTip(Me.ButtDelete, resManager.GetString("Delete"))
        ToolTip1.SetToolTip(Me.ButtUp, resManager.GetString("MoveUp"))
        ToolTip1.SetToolTip(Me.ButtDown, resManager.GetString("MoveDown"))
    End Sub


    ''' <summary>
    ''' Runs the two steps of building the list. ReadConnectorListSettings first defines the table's
    ''' columns from the chosen format, then ReadConnectors adds one row per qualifying connector;
    ''' the order matters because rows need the columns to exist.
    ''' </summary>
    Private Sub CreateConnectorList()
        Dim oSettings As New HyDrawCAD2021_Utility.Settings
        oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
        ReadConnectorListSettings(oSettings)
        ReadConnectors()
        lblStatus.Visible = True
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads each selected symbol inside one transaction. It asks the connections manager for
    ''' To/From and hose-assembly information for the whole selection at once, then hands each
    ''' entity and its info collection to ReadConnectorProperties.
    ''' </summary>
    Private Sub ReadConnectors()
        Dim oAcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = oAcadDoc.Database
        Dim trans As Transaction = db.TransactionManager.StartTransaction
        ' Symbols that are absent from this dictionary are skipped below, so only connection
        ' symbols produce rows.
        Dim ConnectionInfoDic As Dictionary(Of ObjectId, Collection) = HyDrawCAD_Connections.ConnectionsManager.GetConnectionInfoForList(oAcadDoc, SelectedSymbolsId)
        ' The counters start from zero on every Next, so repeated runs do not add up.
        WithoutLabelConCount = 0
        TotalHoseConCount = 0
        TotalPipeTubeConCount = 0
        Using trans
            Try
                Dim Symbol As Entity
                For Each ConID In SelectedSymbolsId
                    If ConnectionInfoDic.ContainsKey(ConID) Then
                        Symbol = trans.GetObject(ConID, OpenMode.ForRead)
                        ReadConnectorProperties(Symbol, ConnectionInfoDic(ConID))
                    End If
                Next
                ' The transaction only reads, and committing ends it. An AutoCAD runtime exception
                ' aborts it; other exceptions per connector are swallowed inside
                ' ReadConnectorProperties.
                trans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                trans.Abort()
            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Finds the chosen format by name and builds the empty ConnectorListTable schema from it. The
    ''' list key is "HoseConnectorList" when the hose radio is checked, otherwise "PipeAndTubeList".
    ''' </summary>
    Private Sub ReadConnectorListSettings(ByVal oSettings As HyDrawCAD2021_Utility.Settings)
        Dim Str As String = "PipeAndTubeList"
        If RbtnHose.Checked Then
            Str = "HoseConnectorList"
        End If
        Dim selFormat As String = cmbFormats.Text
        Dim oFormatTemp As Formats() = oConnectorList.Lists(Str).Format
        Dim oColumnsTemp As Columns() = Nothing
        For i As Integer = 0 To oFormatTemp.Length - 1
            ' Both names are trimmed before comparing, so a combo entry of "Std " matches a stored
            ' name of "Std".
            If oFormatTemp(i).Name.Trim = selFormat.Trim Then
                selectedColumns = oFormatTemp(i).Columns
                CurrentFormat = oFormatTemp(i)
                Exit For
            End If
        Next
        ' Falls back to the first format's columns only while selectedColumns is still Nothing.
        If selectedColumns Is Nothing Then
            selectedColumns = oFormatTemp(0).Columns
        End If
        Dim HeaderRowCol As DataRow
        ConnectorListTable = New DataTable
        Dim col As DataColumn = Nothing
        AlignmentHashTable = New Hashtable
        'create column for this table at row 0
        ReDim oArrayofWidth(selectedColumns.Length - 1)

        ' ReDim gives one width slot per format column. Slots beyond the number of columns
        ' actually added stay 0.
        For i As Integer = 0 To selectedColumns.Length - 1
            ' A format column with an empty InternalName gets no table column. oArrayofWidth is
            ' indexed by the table column's position, which matches the grid column.
            If selectedColumns(i).InternalName <> String.Empty Then
                col = ConnectorListTable.Columns.Add(selectedColumns(i).InternalName.ToUpperInvariant)
                col.Caption = selectedColumns(i).Name
                ' For an internal name of "Size" the column is "SIZE" and the alignment key is
                ' "KeySIZE"; DrawConnectorList rebuilds the same key from the grid column name.
                AlignmentHashTable.Add("Key" & col.ColumnName.ToUpperInvariant, selectedColumns(i).IntColAlignment)
                ' The width is converted to the settings' length unit and stored at the column's
                ' ordinal, so it stays aligned with the grid column.
                oArrayofWidth(col.Ordinal) = selectedColumns(i).GetWidthinCurrentUnit(oSettings.DrawingUnit)
                If DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kMm Then
                    oArrayofWidth(i) = oArrayofWidth(i)
                End If

            End If
            col = Nothing
        Next
        col = Nothing
        ' Added last, so "Name" is always the final column. The grid hides its last column, and
        ' the drawing, export and update loops stop at Count - 2 to leave it out.
        col = ConnectorListTable.Columns.Add("Name")
        col.Caption = resManager.GetString("Name")
        oSettings = Nothing
    End Sub

    ''' <summary>
    ''' Reads the list settings XML from the utility's settings file on every call and refills the
    ''' format combo for the current list type. The entry matching the list's DefaultFormat is
    ''' selected.
    ''' </summary>
    Private Sub LoadFormats()
        cmbFormats.Items.Clear()
        Dim DefaultFormat As String
        Dim SelectedIndex As Integer
        Dim Str As String = "PipeAndTubeList"
        If RbtnHose.Checked Then
            Str = "HoseConnectorList"
        End If
        Dim SerializerFormatRead As New Xml.Serialization.XmlSerializer(GetType(ListSettings))
        Dim strSettingsFile As String = ""
        strSettingsFile = oUtility.ListsSettingsFile
        Dim txrFormatRead As IO.StreamReader = Nothing
        ' Any failure opening or deserializing the file shows the "no format" message and leaves
        ' the combo empty; ButtNext_Click then stops on the empty combo text.
        Try
            txrFormatRead = New IO.StreamReader(strSettingsFile)
            oConnectorList = CType(SerializerFormatRead.Deserialize(txrFormatRead), ListSettings)

        Catch ex As Exception
            MsgBox(resManager.GetString("NoConnectorListFormatExistsCreateAFormatBeforeRunningThisCommand"), MsgBoxStyle.OkOnly, oCaption)
            Return
        Finally
            ' The reader is closed whether deserialization succeeded or failed.
            If txrFormatRead IsNot Nothing Then txrFormatRead.Close()
        End Try

        ' The file may hold one list type and not the other; switching radios can therefore empty
        ' the combo with this message.
        If oConnectorList.Lists(Str) Is Nothing Then
            MsgBox(resManager.GetString("NoConnectorListFormatExistsCreateAFormatBeforeRunningThisCommand"), MsgBoxStyle.OkOnly, oCaption)
            Exit Sub
        End If
        DefaultFormat = oConnectorList.Lists(Str).DefaultFormat
        Dim oFormat As Formats() = oConnectorList.Lists(Str).Format
        ' Each format name is listed. SelectedIndex keeps its default 0 when no name matches
        ' DefaultFormat, so the first entry is selected.
        For i As Integer = 0 To oFormat.Length - 1
            cmbFormats.Items.Add(oFormat(i).Name)
            If oFormat(i).Name.Trim = DefaultFormat.Trim Then
                SelectedIndex = i
                CurrentFormat = oFormat(i)
            End If
        Next
        If CurrentFormat Is Nothing Then
            CurrentFormat = oFormat(0)
        End If
        cmbFormats.SelectedIndex = SelectedIndex
    End Sub


    ''' <summary>
    ''' Adds one row to ConnectorListTable for a connector that matches the chosen kind. Type names
    ''' are compared with translated "Pipe", "Tube" and "Hose" strings. Hoses that belong to a hose
    ''' assembly are left out, and so is any connector without a line ID. Values come from the
    ''' symbol's ItemID, from the To/From info, or otherwise from ModelData before DesignData.
    ''' </summary>
    Private Sub ReadConnectorProperties(ByVal Symbol As Entity, ByVal InfoCol As Collection)
        Try

            Dim oConnection As HyDrawSystem.Connection = New HyDrawSystem.Connection
            oConProperty.ReadData(Symbol, oConnection)
            Dim ConType = oConnection.InternalProperties.Item("ConnectionType").Value
            If RbtnPipeTube.Checked Then
                ' Pipe/tube connectors are counted here, before the line-ID check. An unlabeled
                ' connector therefore raises both this total and WithoutLabelConCount, which is
                ' how ButtNext_Click recognises that every match was unlabeled.
                If Not (ConType.Equals(resManager.GetString("Pipe"))) AndAlso Not (ConType.Equals(resManager.GetString("Tube"))) Then
                    Exit Sub
                Else
                    TotalPipeTubeConCount += 1
                End If
            ElseIf RbtnHose.Checked Then
                If Not ConType.Equals(resManager.GetString("Hose")) Then
                    Exit Sub
                Else
                    ' Hoses inside an assembly are skipped without being counted at all.
                    If InfoCol("IsConnectedToHoseAssembly") = True Then
                        Exit Sub
                    Else
                        TotalHoseConCount += 1
                    End If
                End If
            End If

            If Not (ConnectorListTable Is Nothing) Then
                Dim DataRow As DataRow = ConnectorListTable.NewRow()
                For i As Integer = 0 To ConnectorListTable.Columns.Count - 1
                    ' A missing or empty line ID ends the method before Rows.Add, so the
                    ' half-filled row is dropped and only WithoutLabelConCount changes.
                    If ConnectorListTable.Columns(i).ColumnName.ToUpperInvariant = "LINEID" Then
                        If oConnection.Symbol.ItemID.Value Is Nothing OrElse oConnection.Symbol.ItemID.Value = "" Then
                            WithoutLabelConCount += 1
                            Exit Sub
                        Else
                            DataRow(i) = oConnection.Symbol.ItemID.Value

                        End If
                    ElseIf ConnectorListTable.Columns(i).ColumnName.ToUpperInvariant = "TO" Then

                        DataRow(i) = InfoCol("To")
                    ElseIf ConnectorListTable.Columns(i).ColumnName.ToUpperInvariant = "FROM" Then
                        DataRow(i) = InfoCol("From")
                    Else
                        ' ModelData wins when a property exists in both sets. A property found in
                        ' neither leaves the cell DBNull, which later shows as blank and editable.
                        If oConnection.ModelData.PropertyExists(ConnectorListTable.Columns(i).ColumnName) Then
                            Try
                                DataRow(i) = oConnection.ModelData.Item(ConnectorListTable.Columns(i).ColumnName).Value
                            Catch ex As System.NullReferenceException
                                DataRow(i) = String.Empty
                            End Try

                        ElseIf oConnection.DesignData.PropertyExists(ConnectorListTable.Columns(i).ColumnName) Then
                            Try
                                DataRow(i) = oConnection.DesignData.Item(ConnectorListTable.Columns(i).ColumnName).Value
                            Catch ex As System.NullReferenceException
                                DataRow(i) = String.Empty
                            End Try

                        End If

                    End If
                Next
                ' The loop above also visits the Name column, but this line sets it to "Key" plus
                ' the handle in decimal; for example, handle value 675 gives "Key675".
                ' GetObjectIDFromHandle later parses that decimal text back.
                DataRow("Name") = "Key" & Symbol.ObjectId.Handle.Value.ToString
                ConnectorListTable.Rows.Add(DataRow)
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Scans rows after the given position and compares first-column text with value. With lessthan
    ''' it returns the index after the first smaller row, otherwise the index before the first
    ''' larger row; it returns 1 when nothing qualifies. Rows holding "A","C","B" with value "B",
    ''' lessthan False and position 0 return 0, because row 1 holds "C".
    ''' </summary>
    Private Function FindPosition(ByVal value As String, ByVal lessthan As Boolean, ByVal position As Integer) As Integer
        For i As Integer = position + 1 To ConnectorListTable.Rows.Count - 1
            If lessthan Then
                If ConnectorListTable.Rows(i).Item(0).ToString < value Then
                    Return i + 1
                End If
            Else
                If ConnectorListTable.Rows(i).Item(0).ToString > value Then
                    Return i - 1
                End If
            End If
        Next
        Return 1
    End Function

    ''' <summary>
    ''' Second step of the dialog: it builds the list, validates it, formats the grid and switches
    ''' to the main panel. Every early exit re-enables Next and Cancel so the user can change the
    ''' format and try again.
    ''' </summary>
    Private Sub ButtNext_Click(sender As Object, e As EventArgs) Handles ButtNext.Click
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Exit Sub
        End If
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count = 0 Then
            Exit Sub
        End If
        If cmbFormats.Text = String.Empty Then
            MsgBox(resManager.GetString("SelectConnectorListFormat"), vbOKOnly, oCaption)
            Exit Sub
        End If
        ' Disabling the buttons and pumping messages lets the form repaint before the drawing is
        ' read.
        ButtNext.Enabled = False
        ButtTopCancel.Enabled = False
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        CreateConnectorList()
        If ConnectorListTable Is Nothing Then
            ButtNext.Enabled = True
            lblStatus.Visible = False
            ButtTopCancel.Enabled = True
            Exit Sub
        End If

        ' No rows: the message tells whether no connector of the chosen kind was in the selection,
        ' or whether every one of them lacked a line ID. Any other mix shows no message.
        If ConnectorListTable.Rows.Count = 0 Then
            If RbtnPipeTube.Checked Then
                If TotalPipeTubeConCount = 0 Then
                    MsgBox(resManager.GetString("ThereIsNoPipeOrTubeConnectorInTheSpecifiedSelection"), vbOKOnly, oCaption)
                ElseIf TotalPipeTubeConCount = WithoutLabelConCount Then
                    MsgBox(resManager.GetString("LineIdIsNotSpecifiedForTheSelectedConnectors"), vbOKOnly, oCaption)
                End If

            Else
                If TotalHoseConCount = 0 Then
                    MsgBox(resManager.GetString("ThereIsNoHoseConnectorInTheSpecifiedSelection"), vbOKOnly, oCaption)
                ElseIf TotalHoseConCount = WithoutLabelConCount Then
                    MsgBox(resManager.GetString("LineIdIsNotSpecifiedForTheSelectedConnectors"), vbOKOnly, oCaption)

                End If
            End If
            ButtNext.Enabled = True
            lblStatus.Visible = False
            ButtTopCancel.Enabled = True
            Exit Sub
        End If
        ' CheckDuplicateLineID shows its own message and restores the buttons when it returns
        ' False.
        If CheckDuplicateLineID() = False Then
            Exit Sub
        End If
        ' Supplies each property's unit category and data type. It is disposed after the header
        ' loop.
        Dim oHyDrawConInfo As New HyDrawCAD_DataInterface.ConnectionLineData
        DataGridConnectorList.Columns.Clear()
        Dim oSettings As New HyDrawCAD2021_Utility.Settings
        oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
        Dim oUnits As New HyDrawCAD2021_Utility.HyDrawUnits(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument, False)
        Dim Category As HyDrawCAD2021_Utility.HyDrawUnits.Units = oUnits.Categories
        ' For each column, finds the property's unit category (design or model). It takes the
        ' primary imperial or metric unit, per the drawing setting, and resolves that unit's
        ' display name. Any lookup failure leaves oCurrentValue empty, so the column gets no unit.
        For i As Integer = 0 To ConnectorListTable.Columns.Count - 1
            Dim oCurrentValue As String = String.Empty
            Dim oUnit As String = String.Empty
            Dim UnitID As Integer
            If oHyDrawConInfo.isDesignProperty(ConnectorListTable.Columns(i).ColumnName) = False Then
                UnitID = oHyDrawConInfo.GetPropertyUnitCategoryID(ConnectorListTable.Columns(i).ColumnName)
            Else
                UnitID = oHyDrawConInfo.GetDesignPropertyUnitCategoryID(ConnectorListTable.Columns(i).ColumnName)
            End If
            If UnitID > 0 Then
                If oUnits.Categories.UnitCategoryExistByID(UnitID) Then
                    If (oSettings.DrawingUnit = (HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial)) Then
                        oUnit = Category.UnitCategory(UnitID).PrimaryUnitImperial
                    Else
                        oUnit = Category.UnitCategory(UnitID).PrimaryUnitMetric
                    End If
                End If
            End If
            If oUnit <> String.Empty Then
                Try
                    oCurrentValue = Category.UnitCategory(UnitID).UnitByInternalName(oUnit).DisplayName
                Catch
                End Try
            End If
            ' Because the grid's columns were cleared above, every column is added here, named
            ' after the table column and titled with its caption.
            If Me.DataGridConnectorList.Columns.Count < i + 1 Then
                Me.DataGridConnectorList.Columns.Add(ConnectorListTable.Columns(i).ColumnName, ConnectorListTable.Columns(i).Caption)
            Else
                Me.DataGridConnectorList.Columns(i).HeaderText = ConnectorListTable.Columns(i).Caption
            End If
            ' To and From columns are fixed at 60 pixels (DPI-scaled); every other column keeps at
            ' least 100.
            If Me.DataGridConnectorList.Columns(i).Name.ToUpperInvariant = "TO" Or Me.DataGridConnectorList.Columns(i).Name.ToUpperInvariant = "FROM" Then
                Me.DataGridConnectorList.Columns(i).MinimumWidth = ChangeDimValueAccordingToDPI(60, Me)
                Me.DataGridConnectorList.Columns(i).Width = ChangeDimValueAccordingToDPI(60, Me)
            Else
                Me.DataGridConnectorList.Columns(i).MinimumWidth = ChangeDimValueAccordingToDPI(100, Me)
            End If

            'Setting Allignment of the cells according to the settings of the current format
            Dim oColumnsTemp As Columns() = CurrentFormat.Columns
            ' Alignment code 0 gives left, 1 gives centre, and any other value gives right for
            ' both cells and header.
            For r As Integer = 0 To oColumnsTemp.Length - 1
                'NO need to check for Name as its already Ok with the InternalName
                If oColumnsTemp(r).InternalName = DataGridConnectorList.Columns(i).Name Then
                    If oColumnsTemp(r).IntColAlignment = 0 Then
                        DataGridConnectorList.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        DataGridConnectorList.Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                    ElseIf oColumnsTemp(r).IntColAlignment = 1 Then
                        DataGridConnectorList.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGridConnectorList.Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Else
                        DataGridConnectorList.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        DataGridConnectorList.Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If
                End If
            Next
            ' With header units, the unit is appended to the header, for example "Length(mm)", and
            ' Tag is set to "1". Otherwise Tag holds the unit text, and each non-empty cell below
            ' gets a suffix such as "12 (mm)".
            If oCurrentValue <> String.Empty Then
                If CurrentFormat.HeaderUnit Then
                    DataGridConnectorList.Columns(i).HeaderText = DataGridConnectorList.Columns(i).HeaderText & "(" & oCurrentValue.Trim & ")"
                    Me.DataGridConnectorList.Columns(i).Tag = "1"
                Else
                    Me.DataGridConnectorList.Columns(i).Tag = oCurrentValue.Trim
                End If

            End If
            ' Upper casing is applied after the unit is appended, so the header unit is
            ' upper-cased too.
            If CurrentFormat.UpperCase Then

                Me.DataGridConnectorList.Columns(i).HeaderText = Me.DataGridConnectorList.Columns(i).HeaderText.ToUpperInvariant
            End If
            ' Clicking a header never re-sorts; row order comes only from the custom sorts and the
            ' Up/Down buttons.
            Me.DataGridConnectorList.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        oHyDrawConInfo.Dispose()
        oHyDrawConInfo = Nothing
        oUnits = Nothing
        Category = Nothing

        ' Cells whose table value is empty or DBNull are left Nothing. CheckReadOnlyProperty
        ' treats them as editable.
        DataGridConnectorList.Rows.Clear()
        For i As Integer = 0 To ConnectorListTable.Rows.Count - 1
            DataGridConnectorList.Rows.Add()
            For j As Integer = 0 To ConnectorListTable.Columns.Count - 1
                If ConnectorListTable.Rows(i).Item(j).ToString <> String.Empty Then
                    If CurrentFormat.UpperCase Then
                        ' Applies only when units go in cells and the column's Tag holds a unit.
                        ' Table value "12" with unit "mm" becomes "12 (MM)" here, or "12 (mm)" in
                        ' the branch below.
                        If Not CurrentFormat.HeaderUnit And (Me.DataGridConnectorList.Columns(j).Tag <> Nothing Or Me.DataGridConnectorList.Columns(j).Tag <> String.Empty) Then
                            DataGridConnectorList.Rows(i).Cells(j).Value = ConnectorListTable.Rows(i).Item(j).ToString.ToUpperInvariant & " (" & Me.DataGridConnectorList.Columns(j).Tag.ToString.ToUpperInvariant & ")"
                        Else
                            DataGridConnectorList.Rows(i).Cells(j).Value = ConnectorListTable.Rows(i).Item(j).ToString.ToUpperInvariant
                        End If
                    Else
                        If Not CurrentFormat.HeaderUnit And (Me.DataGridConnectorList.Columns(j).Tag <> Nothing Or Me.DataGridConnectorList.Columns(j).Tag <> String.Empty) Then
                            DataGridConnectorList.Rows(i).Cells(j).Value = ConnectorListTable.Rows(i).Item(j).ToString & " (" & Me.DataGridConnectorList.Columns(j).Tag & ")"
                        Else
                            DataGridConnectorList.Rows(i).Cells(j).Value = ConnectorListTable.Rows(i).Item(j).ToString
                        End If
                    End If

                End If
            Next
        Next
        ' The second-to-last column fills the remaining width. The last column, the "Key" plus
        ' handle link, stays in the grid for Reverse and Update but is hidden.
        Me.DataGridConnectorList.Columns(Me.DataGridConnectorList.Columns.Count - 2).AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridConnectorList.Columns(Me.DataGridConnectorList.Columns.Count - 1).Visible = False
        If DataGridConnectorList.RowCount > 0 Then
            ButtInsert.Enabled = True
            ButtExporttoExcel.Enabled = True
        End If
        Try
            DataGridConnectorList.Rows(0).Selected = False
        Catch ex As Exception
        End Try

        ' Sorts by the first column using the natural-order rules of IsGreaterInPosition.
        If CurrentFormat.Ascending Then
            SortRowsConnectorIDAscending()
        Else
            SortRowsConnectorIDDescending()
        End If

        ' Only blank cells stay editable after this call, apart from To and From, which are always
        ' locked.
        CheckReadOnlyProperty()
        ' Selecting the first row fires SelectionChanged, which sets the Up, Down, Delete and
        ' Reverse buttons.
        DataGridConnectorList.Rows(0).Selected = True
        PanelTop.Visible = False
        PanelMain.Visible = True
        PanelTop.Dock = DockStyle.None
        ' The main panel becomes resizable with a DPI-scaled minimum width of 580, and Insert and
        ' Cancel become the form's Enter and Escape buttons.
        MinimumSize = New System.Drawing.Size(ChangeDimValueAccordingToDPI(580, Me), (PanelMain.Height) + ChangeDimValueAccordingToDPI(30, Me))
        FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        Me.Width = ChangeDimValueAccordingToDPI(530, Me)
        Me.Height = (PanelMain.Height) + ChangeDimValueAccordingToDPI(30, Me)
        PanelMain.Dock = DockStyle.Fill
        AcceptButton = ButtInsert
        CancelButton = ButtCancel
        lblStatus.Visible = False
    End Sub

    ''' <summary>
    ''' Returns False and reports every line ID held by more than one row. IDs are compared in upper
    ''' case, so "a1" and "A1" clash. The format must include a LINEID column, since every row is
    ''' read through it.
    ''' </summary>
    Private Function CheckDuplicateLineID() As Boolean
        Dim dictNew As New Dictionary(Of Integer, String)
        For i As Integer = 0 To ConnectorListTable.Rows.Count - 1
            dictNew.Add(i, ConnectorListTable.Rows(i)("LINEID").ToString.ToUpperInvariant)
        Next
        Dim x = dictNew.GroupBy(Function(kvp) kvp.Value).Where(Function(kvpGroup) kvpGroup.Count > 1)

        ' x holds one group per duplicated ID. With three duplicated IDs A1, B2 and C3, the loop
        ' below builds "A1,B2 And C3", with "And" translated.
        If x.Count > 0 Then
            Dim oMessage As String
            If x.Count > 1 Then
                Dim oNameStr As String = String.Empty
                For i As Integer = 0 To x.Count - 1
                    If i = 0 Then
                        oNameStr = x(i).Key
                    Else
                        If i = x.Count - 1 Then
                            oNameStr += " " & resManager.GetString("And") & " " & x(i).Key
                        Else
                            oNameStr += "," & x(i).Key
                        End If

                    End If
                Next
                oMessage = resManager.GetString("TwoOrMoreConnectorsHaveSameLineID") & vbCrLf & oNameStr & "."
                MsgBox(oMessage, vbOKOnly, oCaption)
                ButtNext.Enabled = True
                lblStatus.Visible = False
                ButtTopCancel.Enabled = True
                Return False
            Else
                oMessage = resManager.GetString("TwoOrMoreConnectorsHaveSameLineID") & vbCrLf & x(0).Key & "."
                MsgBox(oMessage, vbOKOnly, oCaption)
                ButtNext.Enabled = True
                lblStatus.Visible = False
                ButtTopCancel.Enabled = True
                Return False
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' Scales a pixel value by the control's horizontal DPI relative to 96; 100 at 120 DPI becomes
    ''' 125. It returns the value unchanged when no control is given, and creates and disposes a
    ''' Graphics object on each call.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal oControl As System.Windows.Forms.Control) As Double
        Try

            If Not (oControl Is Nothing) Then
                Dim ogr As Graphics = oControl.CreateGraphics()
                Dim resolution As Double = ogr.DpiX() / 96
                ChangeDimValueAccordingToDPI = Value * resolution
                ogr.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Function


    ''' <summary>
    ''' Locks every cell that already has text, plus all To and From cells, so users may only fill
    ''' blanks. When any blank editable cell exists, LblMsg is shown to explain this.
    ''' </summary>
    Private Sub CheckReadOnlyProperty()
        Dim str As String = String.Empty
        For i As Integer = 0 To DataGridConnectorList.Rows.Count - 1
            For j As Integer = 0 To DataGridConnectorList.Columns.Count - 1
                str = DataGridConnectorList.Rows(i).Cells(j).OwningColumn.Name
                If str.Trim.ToUpperInvariant.Equals("TO") Or str.Trim.ToUpperInvariant.Equals("FROM") Then
                    DataGridConnectorList.Rows(i).Cells(j).ReadOnly = True
                Else
                    If DataGridConnectorList.Rows(i).Cells(j).Value IsNot Nothing Then
                        If DataGridConnectorList.Rows(i).Cells(j).Value.ToString <> String.Empty Then
                            DataGridConnectorList.Rows(i).Cells(j).ReadOnly = True
                        Else
                            LblMsg.Visible = True
                            DataGridConnectorList.Rows(i).Cells(j).ReadOnly = False
                        End If
                    Else
                        LblMsg.Visible = True
                        DataGridConnectorList.Rows(i).Cells(j).ReadOnly = False
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Hides the VB IsNumeric within this class. It parses with Double.TryParse under the current
    ''' culture and hands the parsed number back through rslt; "" and "12A" both give False.
    ''' </summary>
    Private Function IsNumeric(ByVal Val As String, Optional ByRef rslt As Double = 0) As Boolean
        Try
            If (Double.TryParse(Val, rslt)) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Exchange sort over the grid by first-column text: rows i and col swap whenever
    ''' IsGreaterInPosition says row i comes later. All cells are swapped, including the hidden
    ''' handle column, so each row keeps its link to its entity. A Nothing cell becomes an empty
    ''' string after a swap.
    ''' </summary>
    Public Sub SortRowsConnectorIDAscending()
        Dim rowCount As Integer = DataGridConnectorList.RowCount
        Dim Str1 As String
        Dim Str2 As String
        For i As Integer = 0 To rowCount - 1
            For col As Integer = i + 1 To rowCount - 1
                Try
                    Str1 = DataGridConnectorList.Rows(i).Cells(0).Value.ToString
                Catch ex As System.NullReferenceException
                    Str1 = String.Empty
                End Try
                Try
                    Str2 = DataGridConnectorList.Rows(col).Cells(0).Value.ToString
                Catch ex As System.NullReferenceException
                    Str2 = String.Empty
                End Try
                ' Ascending: "L9" vs "L10" gives False, so "L9" stays above "L10" rather than
                ' following plain text order.
                If IsGreaterInPosition(Str1, Str2) Then
                    Dim TempVariable As String = String.Empty
                    For j As Integer = 0 To DataGridConnectorList.Columns.Count - 1
                        If DataGridConnectorList.Rows(i).Cells(j).Value IsNot Nothing Then
                            TempVariable = DataGridConnectorList.Rows(i).Cells(j).Value.ToString
                        Else
                            TempVariable = String.Empty
                        End If
                        DataGridConnectorList.Rows(i).Cells(j).Value = DataGridConnectorList.Rows(col).Cells(j).Value
                        DataGridConnectorList.Rows(col).Cells(j).Value = TempVariable
                    Next
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Mirror of the ascending sort: rows swap whenever the earlier row is not greater, and that
    ''' includes equal first-column values.
    ''' </summary>
    Public Sub SortRowsConnectorIDDescending()
        Dim rowCount As Integer = DataGridConnectorList.RowCount
        Dim Str1 As String
        Dim Str2 As String
        For i As Integer = 0 To rowCount - 1
            For col As Integer = i + 1 To rowCount - 1
                Try
                    Str1 = DataGridConnectorList.Rows(i).Cells(0).Value.ToString
                Catch ex As System.NullReferenceException
                    Str1 = String.Empty
                End Try
                Try
                    Str2 = DataGridConnectorList.Rows(col).Cells(0).Value.ToString
                Catch ex As System.NullReferenceException
                    Str2 = String.Empty
                End Try
                If IsGreaterInPosition(Str1, Str2) = False Then
                    Dim TempVariable As String = String.Empty
                    For j As Integer = 0 To DataGridConnectorList.Columns.Count - 1
                        If DataGridConnectorList.Rows(i).Cells(j).Value IsNot Nothing Then
                            TempVariable = DataGridConnectorList.Rows(i).Cells(j).Value.ToString
                        Else
                            TempVariable = String.Empty
                        End If
                        DataGridConnectorList.Rows(i).Cells(j).Value = DataGridConnectorList.Rows(col).Cells(j).Value
                        DataGridConnectorList.Rows(col).Cells(j).Value = TempVariable
                    Next
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Walks rows from the bottom so RemoveAt never shifts an index still to be visited. blankRow
    ''' ends True only when the inner loop passes every cell without finding a non-empty one; the
    ''' first non-empty cell exits with it False.
    ''' </summary>
    Private Sub RemoveBlankRow()
        Dim blankRow = False
        For i As Integer = DataGridConnectorList.RowCount - 1 To 0 Step -1
            For j As Integer = 0 To DataGridConnectorList.Columns.Count - 1
                blankRow = False
                If DataGridConnectorList.Rows(i).Cells(j).Value IsNot Nothing AndAlso DataGridConnectorList.Rows(i).Cells(j).Value <> "" Then
                    Exit For
                End If
                blankRow = True
            Next
            If blankRow Then
                DataGridConnectorList.Rows.RemoveAt(i)

            End If

        Next
    End Sub
    ''' <summary>
    ''' Returns to the format-choice panel and restores Next and Cancel as the Enter and Escape
    ''' buttons. The grid keeps its rows until the next Next rebuilds them.
    ''' </summary>
    Private Sub ButtBack_Click(sender As Object, e As EventArgs) Handles ButtBack.Click
        PanelMain.Visible = False
        PanelMain.Dock = DockStyle.None
        PanelTop.Visible = True
        LblMsg.Visible = False
        MinimumSize = New System.Drawing.Size(ChangeDimValueAccordingToDPI(PanelTop.Width + 5, Me), ChangeDimValueAccordingToDPI(PanelTop.Height + 30, Me))
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.Width = ChangeDimValueAccordingToDPI(PanelTop.Width + 15, Me)
        Me.Height = ChangeDimValueAccordingToDPI(PanelTop.Height + 30, Me)
        PanelTop.Dock = DockStyle.Top

        ButtNext.Enabled = True
        ButtTopCancel.Enabled = True
        AcceptButton = ButtNext
        CancelButton = ButtTopCancel
        lblStatus.Visible = False
    End Sub

    ''' <summary>
    ''' Disposing, rather than closing, runs the Disposed handler that clears the single-instance
    ''' field.
    ''' </summary>
    Private Sub ButtCancel_Click(sender As Object, e As EventArgs) Handles ButtCancel.Click, buttCancelCreate.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Hides the form so the user can pick points in the drawing, then calls DrawConnectorList
    ''' until every grid row is placed or a prompt is cancelled or fails. With 25 rows and a first
    ''' rectangle holding 10, the next table starts at row 10.
    ''' </summary>
    Private Sub ButtInsert_Click(sender As Object, e As EventArgs) Handles ButtInsert.Click
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count = 0 Then
            Exit Sub
        End If
        PanelMain.Visible = False
        Me.Hide()
        noOfRowsCreated = 0

        Dim diallogBoxOk As Boolean = False
        While noOfRowsCreated < DataGridConnectorList.RowCount And diallogBoxOk = False
            DrawConnectorList(diallogBoxOk)
        End While

        Me.Close()

    End Sub


    ''' <summary>
    ''' Returns a new form only when none exists. While one is open it returns Nothing, so callers
    ''' must check for it.
    ''' </summary>
    Public Shared Function GetInstance(ByVal SymbolsId As ObjectIdCollection) As FConnectorList
        If myInstance Is Nothing Then
            myInstance = New FConnectorList(SymbolsId)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Removes only the first selected row after confirmation. When the grid becomes empty, every
    ''' button that acts on rows is disabled.
    ''' </summary>
    Private Sub ButtDelete_Click(sender As Object, e As EventArgs) Handles ButtDelete.Click
        If DataGridConnectorList.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        If MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedItem"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, oCaption) = MsgBoxResult.Yes Then
            DataGridConnectorList.Rows.RemoveAt(DataGridConnectorList.SelectedRows(0).Index)
        End If
        If DataGridConnectorList.RowCount = 0 Then
            ButtInsert.Enabled = False
            ButtDelete.Enabled = False
            ButtExporttoExcel.Enabled = False
            ButtReverse.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Swaps each cell's value with the row above, including the hidden handle column, then moves
    ''' the selection up. The button is enabled only when the selected row is not the first, which
    ''' keeps rowIndex - 1 valid.
    ''' </summary>
    Private Sub ButtUp_Click(sender As Object, e As EventArgs) Handles ButtUp.Click
        If DataGridConnectorList.SelectedRows.Count = 0 Then
            DataGridConnectorList.CurrentRow.Selected = True
        End If
        Dim rowIndex As Integer = DataGridConnectorList.SelectedRows(0).Index
        Dim str As String
        For i As Integer = 0 To DataGridConnectorList.Columns.Count - 1
            str = CType(DataGridConnectorList.Rows(rowIndex).Cells(i).Value, String)
            DataGridConnectorList.Rows(rowIndex).Cells(i).Value = DataGridConnectorList.Rows(rowIndex - 1).Cells(i).Value
            DataGridConnectorList.Rows(rowIndex - 1).Cells(i).Value = str
        Next
        DataGridConnectorList.Rows(rowIndex).Selected = False
        DataGridConnectorList.Rows(rowIndex - 1).Selected = True

    End Sub

    Private Sub ButtDown_Click(sender As Object, e As EventArgs) Handles ButtDown.Click
        If DataGridConnectorList.SelectedRows.Count = 0 Then
            DataGridConnectorList.CurrentRow.Selected = True
        End If
        Dim rowIndex As Integer = DataGridConnectorList.SelectedRows(0).Index
        ' The last row has nowhere to move, so nothing happens.
        If rowIndex >= DataGridConnectorList.Rows.Count - 1 Then
            Exit Sub
        End If
        Dim str As String
        For i As Integer = 0 To DataGridConnectorList.Columns.Count - 1
            str = CType(DataGridConnectorList.Rows(rowIndex).Cells(i).Value, String)
            DataGridConnectorList.Rows(rowIndex).Cells(i).Value = DataGridConnectorList.Rows(rowIndex + 1).Cells(i).Value
            DataGridConnectorList.Rows(rowIndex + 1).Cells(i).Value = str
        Next
        DataGridConnectorList.Rows(rowIndex).Selected = False
        DataGridConnectorList.Rows(rowIndex + 1).Selected = True

    End Sub

    Private Sub buttCancelTop_Click(sender As Object, e As EventArgs) Handles ButtTopCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Up is enabled only above the first row, Down only before the last row, and Delete only for a
    ''' single selection. Reverse stays enabled for any non-empty selection.
    ''' </summary>
    Private Sub DataGridHoseList_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridConnectorList.SelectionChanged
        If DataGridConnectorList.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        If DataGridConnectorList.SelectedRows.Count = 1 Then
            If DataGridConnectorList.SelectedRows(0).Index > 0 Then
                ButtUp.Enabled = True
            Else
                ButtUp.Enabled = False
            End If
            If DataGridConnectorList.SelectedRows(0).Index < DataGridConnectorList.RowCount - 1 Then
                ButtDown.Enabled = True
            Else
                ButtDown.Enabled = False
            End If
            ButtDelete.Enabled = True
            ButtReverse.Enabled = True
        Else
            ButtUp.Enabled = False
            ButtDown.Enabled = False
            ButtDelete.Enabled = False
            ButtReverse.Enabled = True
        End If
    End Sub

    Private Sub SetTableTextStyle(ByVal acDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal acTrans As Transaction, ByVal acTableStyle As TableStyle)
        ' Open the Text style table for read
        Dim acTextStyleTbl As TextStyleTable
        ' Gives the data, title and header cells of the style the drawing's "Standard" text style.
        acTextStyleTbl = acTrans.GetObject(acDoc.Database.TextStyleTableId, OpenMode.ForRead)

        ' Use the Standard text style as an override in the title, header and data cells
        Dim acTextStyleId As ObjectId
        acTextStyleId = acTextStyleTbl.Item("Standard")

        acTableStyle.SetTextStyle(acTextStyleId, "_DATA")
        acTableStyle.SetTextStyle(acTextStyleId, "_TITLE")
        acTableStyle.SetTextStyle(acTextStyleId, "_HEADER")
    End Sub

    ''' <summary>
    ''' Draws one AutoCAD table from noOfRowsCreated onward, within a rectangle the user picks. Rows
    ''' are added until the table reaches the rectangle's height, and noOfRowsCreated is advanced.
    ''' UserCancelled is set when a prompt is cancelled or the drawing step fails, which stops the
    ''' loop in ButtInsert_Click.
    ''' </summary>
    Private Sub DrawConnectorList(ByRef UserCancelled As Boolean)

        Dim oSettings As New HyDrawCAD2021_Utility.Settings
        oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
        If oSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
            textHeight = CurrentFormat.TextSizeInch
            DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kInch
        Else
            textHeight = CurrentFormat.TextSizeMM
            DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kMm
        End If

        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim acDocEditor As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor
        Dim PromptOptions As Autodesk.AutoCAD.EditorInput.PromptPointOptions
        Dim PromptResults As Autodesk.AutoCAD.EditorInput.PromptPointResult
        PromptOptions = _
            New Autodesk.AutoCAD.EditorInput.PromptPointOptions( _
                vbLf & resManager.GetString("SelectAreaToCreateConnectorListSpecifyFirstCorner"))
        ' The two corner prompts only set the available height and the insertion point; the
        ' rectangle's width is not used.
        PromptResults = acDocEditor.GetPoint(PromptOptions)
        If PromptResults.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            UserCancelled = True
            acDoc.Editor.PostCommandPrompt()
            Exit Sub
        End If
        Dim FirstPoint As Autodesk.AutoCAD.Geometry.Point3d = PromptResults.Value
        Dim PromptCornerOptions As Autodesk.AutoCAD.EditorInput.PromptCornerOptions
        Dim Height As Double
        PromptCornerOptions = _
            New Autodesk.AutoCAD.EditorInput.PromptCornerOptions( _
                vbLf & resManager.GetString("SpecifyOppositeCorner"), FirstPoint)
        PromptResults = acDocEditor.GetCorner(PromptCornerOptions)

        If PromptResults.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            UserCancelled = True
            acDoc.Editor.PostCommandPrompt()
            Exit Sub
        End If
        acDoc.Editor.PostCommandPrompt()
        ' The higher of the two picked points becomes the table position, along with that point's
        ' X. Picks (0,0) then (100,50) give height 50 and position (100,50).
        Height = Math.Abs(FirstPoint.Y - PromptResults.Value.Y)
        If FirstPoint.Y < PromptResults.Value.Y Then
            FirstPoint = PromptResults.Value
        End If
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' The form is modeless, so the document is locked before anything is written.
            Dim acLck As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWriteInBackground, Nothing, Nothing, False)
            Using acLck
                Try

                    ' Open the block table for write
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite)

                    ' Open the Table style dictionary for read
                    Dim acTableDic As DBDictionary
                    acTableDic = acTrans.GetObject(acDoc.Database.TableStyleDictionaryId, OpenMode.ForRead)

                    ' Check the tablestyle dictionary for the custom table 
                    ' style. Add it if it doesn't exist.
                    Dim acTableStyleID As ObjectId
                    Try
                        ' GetAt throws a runtime exception when the style is missing; the Catch
                        ' below then creates it. An existing style gets its text heights and
                        ' margins refreshed to the current unit.
                        acTableStyleID = acTableDic.GetAt("HyDraw Connector List")

                        ' Open the table style for write
                        Dim acTableStyle As TableStyle
                        acTableStyle = acTrans.GetObject(acTableStyleID, _
                                                            OpenMode.ForWrite)

                        ' Update the table style properties
                        UpdateTableStyleProperties(acTableStyle)

                        ' Set the text style property 
                        SetTableTextStyle(acDoc, acTrans, acTableStyle)

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                        ' If the style does not exist, upgrade the opened
                        ' dictionary to write mode
                        acTableDic.UpgradeOpen()
                        ' A new style is added to the style dictionary and the transaction before
                        ' any table uses it.
                        Dim acTableStyle As New TableStyle

                        ' Add the new table style to the dictionary
                        acTableStyleID = acTableDic.SetAt("HyDraw Connector List", acTableStyle)

                        ' Set the properties of the table style
                        SetTableStyleProperties(acTableStyle)

                        ' Set the text style property 
                        SetTableTextStyle(acDoc, acTrans, acTableStyle)

                        ' Add the table style object to the transaction
                        acTrans.AddNewlyCreatedDBObject(acTableStyle, True)

                    End Try

                    ' Open the Block table record Model space for write
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), _
                                                    OpenMode.ForWrite)
                    ' Create a table object
                    Dim acTable As New Table

                    ' Set the style and location property
                    acTable.TableStyle = acTableStyleID
                    ' The code treats a new table as having one row and one column. Row 0 receives
                    ' the headings, or the first data row when there is no heading.
                    acTable.Position = FirstPoint

                    acTable.Cells(0, -1).Style = "_HEADER"

                    ' Above: row 0 holds the headers and each data row is inserted after it. The
                    ' layout is regenerated before each row, and filling stops once the table is
                    ' at least the picked height. One row is always placed, so the last row can
                    ' push past the height: picked 20, header plus two rows at 18, a third row
                    ' gives 27, then the loop stops.
                    If CurrentFormat.Heading = "Above" Then
                        ' Stops at ColumnCount - 2 so the hidden handle column is never drawn.
                        For i As Integer = 0 To DataGridConnectorList.ColumnCount - 2
                            If i = 0 Then
                                acTable.Columns(i).Width = oArrayofWidth(i)
                                acTable.Cells(0, i).TextString = DataGridConnectorList.Columns(i).HeaderText
                            Else
                                acTable.InsertColumns(i, oArrayofWidth(i), 1)
                                acTable.Cells(0, i).TextString = DataGridConnectorList.Columns(i).HeaderText
                            End If
                        Next

                        CellRange.Create(acTable, 0, 0, _
                              acTable.Rows.Count - 1, _
                              acTable.Columns.Count - 1)
                        Dim count As Integer = 1
                        For i As Integer = noOfRowsCreated To DataGridConnectorList.RowCount - 1
                            acTable.GenerateLayout()
                            If Height <= acTable.Height And i > noOfRowsCreated Then
                                Exit For
                            End If
                            acTable.InsertRows(count, 0.25, 1)
                            For j As Integer = 0 To DataGridConnectorList.ColumnCount - 2
                                If Not DataGridConnectorList.Rows(i).Cells(j).Value Is Nothing Then
                                    acTable.Cells(count, j).TextString = DataGridConnectorList.Rows(i).Cells(j).Value.ToString
                                End If
                            Next
                            count = count + 1
                        Next
                    ElseIf CurrentFormat.Heading = "Below" Then
                        For i As Integer = 0 To DataGridConnectorList.ColumnCount - 2
                            If i = 0 Then
                                acTable.Columns(i).Width = oArrayofWidth(i)
                            Else
                                acTable.InsertColumns(i, oArrayofWidth(i), 1)
                            End If
                        Next
                        CellRange.Create(acTable, 0, 0, _
                            acTable.Rows.Count - 1, _
                            acTable.Columns.Count - 1)
                        ' Below: each pass inserts a row and fills the row before it, so an empty
                        ' last row is always left over. The loop after it writes the headers into
                        ' that row.
                        Dim count As Integer = 1
                        For i As Integer = noOfRowsCreated To DataGridConnectorList.RowCount - 1
                            acTable.GenerateLayout()
                            If Height <= acTable.Height And i > noOfRowsCreated Then
                                Exit For
                            End If
                            acTable.InsertRows(count, 0.25, 1)
                            For j As Integer = 0 To DataGridConnectorList.ColumnCount - 2
                                If Not DataGridConnectorList.Rows(i).Cells(j).Value Is Nothing Then
                                    acTable.Cells(count - 1, j).TextString = DataGridConnectorList.Rows(i).Cells(j).Value.ToString
                                End If
                            Next
                            count = count + 1
                        Next
                        For j As Integer = 0 To DataGridConnectorList.ColumnCount - 2
                            acTable.Cells(acTable.Rows.Count - 1, j).TextString = DataGridConnectorList.Columns(j).HeaderText
                        Next
                    Else
                        For i As Integer = 0 To DataGridConnectorList.ColumnCount - 2
                            If i = 0 Then
                                acTable.Columns(i).Width = oArrayofWidth(i)
                            Else
                                acTable.InsertColumns(i, oArrayofWidth(i), 1)
                            End If
                        Next
                        CellRange.Create(acTable, 0, 0, _
                            acTable.Rows.Count - 1, _
                            acTable.Columns.Count - 1)
                        ' No heading: the first data row fills the existing row 0, and rows are
                        ' inserted only from the second data row on.
                        Dim count As Integer = 0
                        For i As Integer = noOfRowsCreated To DataGridConnectorList.RowCount - 1
                            acTable.GenerateLayout()
                            If Height <= acTable.Height And i > noOfRowsCreated Then
                                Exit For
                            End If
                            If count > 0 Then
                                acTable.InsertRows(count, 0.25, 1)
                            End If
                            For j As Integer = 0 To DataGridConnectorList.ColumnCount - 2
                                If Not DataGridConnectorList.Rows(i).Cells(j).Value Is Nothing Then
                                    acTable.Cells(count, j).TextString = DataGridConnectorList.Rows(i).Cells(j).Value.ToString
                                End If
                            Next
                            count = count + 1
                        Next

                    End If
                    ' Column alignment comes from the format through AlignmentHashTable, with left
                    ' as the default when a column has no entry.
                    For j As Integer = 0 To DataGridConnectorList.ColumnCount - 2
                        Dim alignment As Integer = 0

                        If AlignmentHashTable.Contains("Key" & DataGridConnectorList.Columns(j).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                            alignment = CType(AlignmentHashTable("Key" & DataGridConnectorList.Columns(j).Name.ToUpper(resManager.GetEnCurrentCulture)), Integer)
                        End If
                        Select Case alignment
                            Case 0
                                acTable.Columns(j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                            Case 1
                                acTable.Columns(j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                            Case 2
                                acTable.Columns(j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight

                            Case Else
                                acTable.Columns(j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                        End Select
                    Next
                    ' Subtracts the heading row, so noOfRowsCreated counts grid rows only. Above
                    ' with a header plus 8 data rows moves it forward by 8.
                    If CurrentFormat.Heading = "Above" Or CurrentFormat.Heading = "Below" Then
                        noOfRowsCreated = noOfRowsCreated + acTable.Rows.Count - 1
                    Else
                        noOfRowsCreated = noOfRowsCreated + acTable.Rows.Count
                    End If

                    SetAllignmentForCell(acTable, CurrentFormat.Heading)
                    ' The format's text height is applied to every cell, overriding the style's
                    ' text height.
                    CellRange.Create(acTable, 0, 0, _
                              acTable.Rows.Count - 1, _
                              acTable.Columns.Count - 1).TextHeight = textHeight
                    acTable.GenerateLayout()
                    ' The table goes into model space and the transaction commits. Any AutoCAD
                    ' runtime exception aborts the transaction, sets UserCancelled and shows the
                    ' message.
                    acBlkTblRec.AppendEntity(acTable)
                    acTrans.AddNewlyCreatedDBObject(acTable, True)
                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                    acTrans.Abort()
                    UserCancelled = True
                    MsgBox(ex.Message, vbOKOnly, oCaption)
                End Try
            End Using
        End Using


    End Sub

    ''' <summary>
    ''' Sets row styles for the chosen heading position and reapplies column alignment to the data
    ''' rows next to the header. Above uses row 1. Below uses row 0 and the row just above the
    ''' header. Both cases need at least two rows, which DrawConnectorList always produces.
    ''' </summary>
    Private Sub SetAllignmentForCell(ByRef ConnectorTable As Table, ByVal HeadingStyle As String)
        Try
            Dim alignment As Integer
            If HeadingStyle = "Above" Then
                ConnectorTable.Rows(0).Style = "_HEADER"
                ConnectorTable.Rows(1).Style = "_DATA"
                For i As Integer = 0 To DataGridConnectorList.ColumnCount - 2
                    alignment = 0

                    If AlignmentHashTable.Contains("Key" & DataGridConnectorList.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                        alignment = CType(AlignmentHashTable("Key" & DataGridConnectorList.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture)), Integer)
                    End If
                    Select Case alignment
                        Case 0
                            ConnectorTable.Cells(1, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                        Case 1
                            ConnectorTable.Cells(1, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                        Case 2
                            ConnectorTable.Cells(1, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight

                        Case Else
                            ConnectorTable.Cells(1, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                    End Select
                Next
            ElseIf HeadingStyle = "Below" Then
                ' The last row holds the headers; the first data row and the row above the header
                ' are explicitly set to data style.
                ConnectorTable.Rows(ConnectorTable.Rows.Count - 1).Style = "_HEADER"
                ConnectorTable.Rows(ConnectorTable.Rows.Count - 2).Style = "_DATA"
                ConnectorTable.Rows(0).Style = "_DATA"
                For i As Integer = 0 To DataGridConnectorList.ColumnCount - 2
                    alignment = 0

                    If AlignmentHashTable.Contains("Key" & DataGridConnectorList.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                        alignment = CType(AlignmentHashTable("Key" & DataGridConnectorList.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture)), Integer)
                    End If
                    Select Case alignment
                        Case 0
                            ConnectorTable.Cells(0, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                            ConnectorTable.Cells(ConnectorTable.Rows.Count - 2, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                        Case 1
                            ConnectorTable.Cells(0, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                            ConnectorTable.Cells(ConnectorTable.Rows.Count - 2, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                        Case 2
                            ConnectorTable.Cells(0, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight
                            ConnectorTable.Cells(ConnectorTable.Rows.Count - 2, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight

                        Case Else
                            ConnectorTable.Cells(0, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                            ConnectorTable.Cells(ConnectorTable.Rows.Count - 2, i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                    End Select
                Next
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, vbOKOnly, oCaption)
        End Try
    End Sub

    ''' <summary>
    ''' Used when the style already exists: only text heights and margins are reset, using the
    ''' current textHeight and DrawingUnit.
    ''' </summary>
    Private Sub UpdateTableStyleProperties(ByRef acTableStyle As TableStyle)
        ' Set the text height for all row types
        acTableStyle.SetTextHeight(textHeight, RowType.DataRow)
        ' Margins are 0.04 in inch drawings and 1 in millimetre drawings, the same for every cell
        ' type and side.
        acTableStyle.SetTextHeight(textHeight, RowType.TitleRow)
        acTableStyle.SetTextHeight(textHeight, RowType.HeaderRow)

        ' Set the margins for all cell types and all margin channels
        Dim Margins As Double = 1
        If DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kInch Then
            Margins = 0.04
        End If
        acTableStyle.SetMargin(CellMargins.Top, Margins, "_DATA")
        acTableStyle.SetMargin(CellMargins.Bottom, Margins, "_DATA")
        acTableStyle.SetMargin(CellMargins.Left, Margins, "_DATA")
        acTableStyle.SetMargin(CellMargins.Right, Margins, "_DATA")
        acTableStyle.SetMargin(CellMargins.Top, Margins, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Bottom, Margins, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Left, Margins, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Right, Margins, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Top, Margins, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Bottom, Margins, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Left, Margins, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Right, Margins, "_HEADER")
    End Sub

    ''' <summary>
    ''' Used only for a newly created style. Besides text heights and margins it sets a translated
    ''' description and suppresses the title row, so tables start with the header or data rows.
    ''' </summary>
    Private Sub SetTableStyleProperties(ByVal acTableStyle As TableStyle)
        ' Set the table style name to a description
        acTableStyle.Description = resManager.GetString("StyleForHydrawConnectorList")

        ' Make the Title suppressed
        acTableStyle.IsTitleSuppressed = True

        ' Set the text height for all row types
        acTableStyle.SetTextHeight(textHeight, RowType.DataRow)
        acTableStyle.SetTextHeight(textHeight, RowType.TitleRow)
        acTableStyle.SetTextHeight(textHeight, RowType.HeaderRow)

        ' Set the margins for all cell types and all margin channels
        Dim Margins As Double = 1
        If DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kInch Then
            Margins = 0.04
        End If
        acTableStyle.SetMargin(CellMargins.Top, Margins, "_DATA")
        acTableStyle.SetMargin(CellMargins.Bottom, Margins, "_DATA")
        acTableStyle.SetMargin(CellMargins.Left, Margins, "_DATA")
        acTableStyle.SetMargin(CellMargins.Right, Margins, "_DATA")
        acTableStyle.SetMargin(CellMargins.Top, Margins, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Bottom, Margins, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Left, Margins, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Right, Margins, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Top, Margins, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Bottom, Margins, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Left, Margins, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Right, Margins, "_HEADER")

    End Sub

    ''' <summary>
    ''' Any exception that ExporttoExcelFile does not handle itself, including failure to start
    ''' Excel, ends here with one translated message.
    ''' </summary>
    Private Sub ButtExporttoExcel_Click(sender As Object, e As EventArgs) Handles ButtExporttoExcel.Click
        Try
            ExporttoExcelFile()
        Catch ex As Exception
            MsgBox(resManager.GetString("ErrorOccurredWhileExportingConnectorListToExcel"), vbOKOnly, oCaption)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the visible grid columns to the first sheet of a hidden Excel instance, then saves it
    ''' through a dialog. Headers go above or below the data, or are left out, following the format.
    ''' Excel is quit in Finally whether or not saving succeeded.
    ''' </summary>
    Public Sub ExporttoExcelFile()
        Dim ExcelApp As Object
        Dim ExcelWorkbook As Excel.Workbook

        Dim clsID As System.Guid = New System.Guid("00024500-0000-0000-C000-000000000046")
        Try
            ' Late-bound start of Excel. Only AutoCAD runtime exceptions are handled here; other
            ' failures reach the caller's Catch.
            ExcelApp = CType(CreateObject("Excel.Application"), Excel.Application)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, vbOKOnly, Me.Text)
            Exit Sub
        End Try
        Dim m_xlSheet As Excel.Worksheet
        Dim ExcelApprange As Excel.Range
        Try
        ' Excel is kept hidden and prompts are turned off, so the export needs no user action
        ' inside Excel.
        ExcelApp.Visible = False
        Try
            ExcelApp.DisplayAlerts = False
        Catch
        End Try
        If ExcelApp.ActiveWorkbook Is Nothing Then
            ExcelApp.Workbooks.Add()
        End If

        ' Are any sheets open?
        ' if not, start a new worksheet
        If ExcelApp.ActiveWorkbook.Sheets.Count = 0 Then
            ExcelApp.ActiveWorkbook.Sheets.Add()
        End If

        ' Activate the first worksheet
        m_xlSheet = ExcelApp.ActiveWorkbook.Sheets(1)

        'Clear worksheet
        m_xlSheet.Range("A1:Z1000").Clear()

        'Getting the list of columns(HeaderText)
        ExcelApprange = m_xlSheet.Cells
        ' Above puts headers in row 1 and data from row 2. Below puts data from row 1 and headers
        ' after it; 5 rows give a header in row 6. NoHeader writes data from row 1 with no header
        ' row.
        Dim FirstRow As Integer = 1
        Dim HeaderRow As Integer
        Dim RowStart = FirstRow
        Dim GetHeading As Boolean = True
        If CurrentFormat.Heading = "Above" Then
            HeaderRow = FirstRow
            RowStart += 1
        ElseIf CurrentFormat.Heading = "Below" Then
            HeaderRow = FirstRow + DataGridConnectorList.Rows.Count
            RowStart = FirstRow
        ElseIf CurrentFormat.Heading = "NoHeader" Then
            GetHeading = False
        End If
        For i As Integer = 0 To DataGridConnectorList.Columns.Count - 2
            If GetHeading Then
                ExcelApprange(HeaderRow, 1 + i) = DataGridConnectorList.Columns(i).HeaderText
                ExcelApprange(HeaderRow, 1 + i).Font.FontStyle = "Bold"
                ExcelApprange(HeaderRow, 1 + i).Font.Size = 10
            End If
        Next

        ' Columns A to Z are formatted as text before writing, so values such as "007" keep their
        ' leading zeros.
        m_xlSheet.Range("A:Z").NumberFormat = "@"
        For i As Integer = 0 To DataGridConnectorList.RowCount - 1
            For j As Integer = 0 To DataGridConnectorList.Columns.Count - 2
                If DataGridConnectorList.Rows(i).Cells(j).Value IsNot Nothing Then
                    ExcelApprange(RowStart + i, 1 + j) = DataGridConnectorList.Rows(i).Cells(j).Value.ToString()
                End If
            Next
        Next
        ' Autofits columns A to Z over the first as many rows as the grid holds.
        m_xlSheet.Range("A1:Z" & DataGridConnectorList.Rows.Count).Columns.AutoFit()

        SaveFileDialog1.DefaultExt = ".xls;.xlsx"

        SaveFileDialog1.FileName = resManager.GetString("ConnectorList")
        SaveFileDialog1.Title = resManager.GetString("SaveConnectorList")
        SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.Filter = "Excel Workbook (.xlsx)|*.xlsx|Excel 97-2003 Workbook (.xls)|*.xls|Excel Macro Enabled Workbook (*.xlsm)|*.xlsm"
        Try
            ' The chosen extension picks the file format: .xlsx default workbook, .xlsm
            ' macro-enabled, and .xls or anything else the 97-2003 format. A save error shows a
            ' message that also says the file may be open elsewhere.
            If SaveFileDialog1.ShowDialog(Me) = DialogResult.OK Then
                Dim format As Long
                Dim strFileExt As String = System.IO.Path.GetExtension(SaveFileDialog1.FileName).ToLowerInvariant

                If strFileExt = ".xls" Then
                    format = Excel.XlFileFormat.xlExcel8
                ElseIf strFileExt = ".xlsx" Then
                    format = Excel.XlFileFormat.xlWorkbookDefault
                ElseIf strFileExt = ".xlsm" Then
                    format = Excel.XlFileFormat.xlOpenXMLWorkbookMacroEnabled
                Else
                    format = Excel.XlFileFormat.xlExcel8
                End If

                m_xlSheet.SaveAs(SaveFileDialog1.FileName, format)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & System.Environment.NewLine & resManager.GetString("ItMayBeOpenInAnotherApplication"), MsgBoxStyle.OkOnly, oCaption)
        End Try

        Finally
            ExcelApp.Quit()
        End Try

        ' References are dropped and a collection is forced so the Excel COM objects can be
        ' released after Quit.
        ExcelApp = Nothing
        ExcelWorkbook = Nothing
        m_xlSheet = Nothing
        ExcelApprange = Nothing

        GC.Collect()
    End Sub

    ''' <summary>
    ''' Positions the form on screen with the shared utility once it is first shown.
    ''' </summary>
    Private Sub FHoseList_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub


    ''' <summary>
    ''' Comparator for the first column. It returns 1 when the first value sorts after the second,
    ''' -1 when the reverse holds, and 0 when neither does; other columns keep the grid's own
    ''' comparison.
    ''' </summary>
    Private Sub DataGridHoseList_Sorted(sender As Object, e As DataGridViewSortCompareEventArgs) Handles DataGridConnectorList.Sorted
        If e.Column.Index = 0 Then
            If IsGreaterInPosition(e.CellValue1.ToString, e.CellValue2.ToString) Then
                e.SortResult = 1
            Else
                If IsGreaterInPosition(e.CellValue2.ToString, e.CellValue1.ToString) Then
                    e.SortResult = -1
                Else
                    e.SortResult = 0
                End If
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Natural-order test: True when the first string should come after the second. Each string is
    ''' split into a text part and a leading or trailing number. Numbers compare by value, text
    ''' compares upper-cased, and a leading '.' on the second part is dropped. A string that starts
    ''' with a number compared with one that does not falls back to a whole-string upper-case
    ''' comparison.
    ''' </summary>
    Private Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim F1 As String = String.Empty
        Dim F2 As String = String.Empty
        Dim S1 As String = String.Empty
        Dim S2 As String = String.Empty
        SplitToTextAndNumberPart(StringToComapre, F1, F2)
        SplitToTextAndNumberPart(StringComapreWith, S1, S2)
        'check for  '.' Removing sign '.' sign from the beginning if
        If F2 <> "" Then
            ' "P.12" splits into "P" and ".12", and this turns ".12" into "12". "P.9" then sorts
            ' before "P.12" instead of comparing 0.9 with 0.12.
            If F2.Trim()(0) = "."c Then
                F2 = F2.Substring(1)
            End If
        End If
        If S2 <> "" Then
            If S2.Trim()(0) = "."c Then
                S2 = S2.Substring(1)
            End If
        End If
        If IsNumeric(F1) And IsNumeric(S1) Then ' If both parts are number
            'First parts
            If CDbl(F1) > CDbl(S1) Then
                ' Number-first strings: "12A" vs "3B" compares 12 with 3 and returns True.
                Return True
            ElseIf CDbl(F1) < CDbl(S1) Then
                Return False
            ElseIf CDbl(F1) = CDbl(S1) Then
                'First part match. check for second part
                If IsNumeric(F2) And IsNumeric(S2) Then ''no need to check F2 = "" Or S2 = "". As IsNumber("")= false
                    ' Absolute values make a '-' before a trailing number act as a separator:
                    ' "A-10" vs "A-9" compares 10 with 9.
                    If Math.Abs(CDbl(F2)) > Math.Abs(CDbl(S2)) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    'both have text part
                    If UCase(F2) > UCase(S2) Then
                        ' Reached when either second part is not a number, including an empty one;
                        ' the parts are compared as upper-case text.
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Else
            'Same as sorting text
            'Checks  one if any one is number
            If Not IsNumeric(F1) And Not IsNumeric(S1) Then
                ' Text-first strings compare their text parts first: "L9" vs "M1" returns False on
                ' "L" vs "M" alone.
                If UCase(F1) > UCase(S1) Then
                    Return True
                ElseIf UCase(F1) < UCase(S1) Then
                    Return False
                ElseIf UCase(F1) = UCase(S1) Then
                    'First part match. check for second part
                    If IsNumeric(F2) And IsNumeric(S2) Then ''no need to check here F2 = "" Or S2 = "". As IsNumber("")= false
                        If Math.Abs(CDbl(F2)) > Math.Abs(CDbl(S2)) Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        'both have text part
                        If UCase(F2) > UCase(S2) Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Else
                ' One string starts with a number and the other does not, so the whole strings are
                ' compared as upper-case text.
                If UCase(StringToComapre) > UCase(StringComapreWith) Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Splits trimmed text into a text part and a number part. An entirely numeric string goes
    ''' wholly into FirstPart. If the text starts with a digit, the longest parsable prefix becomes
    ''' FirstPart: "12A" gives "12" and "A". If it ends with a digit, the longest parsable suffix
    ''' becomes SecondPart: "L10" gives "L" and "10". Anything else, including "", goes wholly into
    ''' FirstPart.
    ''' </summary>
    Public Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        FirstPart = ""
        SecondPart = ""
        TextToSplit = Trim(TextToSplit)
        Dim TotalTextLen As Integer = Len(TextToSplit)
        Dim SplitPoint As Integer

        If IsNumeric(TextToSplit) Then
            FirstPart = TextToSplit
        Else
            If IsNumeric(Strings.Left(TextToSplit, 1)) = True Then
                ' Every prefix that parses overwrites the previous result, so the last, longest
                ' one tested wins: "1", then "12"; "12A" fails and leaves "12".
                For SplitPoint = 1 To TotalTextLen
                    If IsNumeric(Strings.Left(TextToSplit, SplitPoint)) = True Then
                        FirstPart = Strings.Left(TextToSplit, SplitPoint)
                        SecondPart = Strings.Right(TextToSplit, TotalTextLen - SplitPoint)
                    End If
                Next SplitPoint
            Else
                If IsNumeric(Strings.Right(TextToSplit, 1)) = True Then
                    For SplitPoint = 1 To TotalTextLen
                        If IsNumeric(Strings.Right(TextToSplit, SplitPoint)) Then
                            SecondPart = Strings.Right(TextToSplit, SplitPoint)
                            FirstPart = Strings.Left(TextToSplit, TotalTextLen - SplitPoint)
                        End If
                    Next SplitPoint
                Else
                    FirstPart = TextToSplit
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' For each selected row, finds the connection line through its hidden "Key" plus handle value,
    ''' treats it as a polyline and reverses its vertex order. After commit, the row's To and From
    ''' cells are swapped. The grid changes only once the drawing change has committed.
    ''' </summary>
    Private Sub ButtReverse_Click(sender As Object, e As EventArgs) Handles ButtReverse.Click
        If DataGridConnectorList.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim acTrans As OpenCloseTransaction = acDoc.TransactionManager.StartOpenCloseTransaction
        ' The form is modeless, so the document is locked for the write.
        Dim acLck As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWriteInBackground, Nothing, Nothing, False)
        Using acLck
            Using acTrans

                Try

                    Dim ObjectHandle As String
                    Dim ObjectID As ObjectId
                    Dim ConLine As Polyline
                    For i As Integer = 0 To DataGridConnectorList.SelectedRows.Count - 1
                        ObjectHandle = CStr(DataGridConnectorList.SelectedRows(i).Cells("Name").Value)
                        ' "Key675" becomes "675" after upper-casing, the decimal text
                        ' GetObjectIDFromHandle expects.
                        ObjectHandle = ObjectHandle.ToUpperInvariant.Replace("KEY", "")
                        ObjectID = GetObjectIDFromHandle(ObjectHandle)
                        ConLine = acTrans.GetObject(ObjectID, OpenMode.ForWrite)
                        ReverseConnectionLine(ConLine)

                    Next
                    acTrans.Commit()
                    For i As Integer = 0 To DataGridConnectorList.SelectedRows.Count - 1
                        Dim TempStr As String = CStr(DataGridConnectorList.SelectedRows(i).Cells("To").Value)
                        DataGridConnectorList.SelectedRows(i).Cells("To").Value = DataGridConnectorList.SelectedRows(i).Cells("From").Value
                        DataGridConnectorList.SelectedRows(i).Cells("From").Value = TempStr
                    Next
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                    MsgBox(ex.Message, vbOKOnly, oCaption)

                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Turns the decimal handle text stored in the Name column back into an ObjectId for the active
    ''' database. Blank text, or an AutoCAD runtime exception during lookup, gives a null ObjectId.
    ''' </summary>
    Private Function GetObjectIDFromHandle(ByVal ObjectHandle As String) As ObjectId
        Dim ID As ObjectId
        If ObjectHandle.Trim = String.Empty Then
            Return ID
        End If
        Try
            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Dim Hnd As System.Int64 = CLng(ObjectHandle)

            Dim Handle As New Handle(Hnd)
            ' Passing False means only an existing object is looked up; no id is created for an
            ' unknown handle.
            ID = db.GetObjectId(False, Handle, 0)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return ID
        End Try
        Return ID
    End Function

    ''' <summary>
    ''' Two-ended swap: i moves up from the first vertex while NumberOFVertex moves down from the
    ''' last. With 5 vertices, 0 swaps with 4 and 1 with 3, and at i = 2 the guard stops further
    ''' swaps; the For limit was fixed at 4 when the loop began. Only 2D vertex positions are
    ''' exchanged.
    ''' </summary>
    Private Sub ReverseConnectionLine(ByVal ConLine As Polyline)
        Dim NumberOFVertex As Integer = ConLine.NumberOfVertices - 1
        Dim pt As New Autodesk.AutoCAD.Geometry.Point2d
        For i As Integer = 0 To NumberOFVertex
            If i < NumberOFVertex Then
                pt = ConLine.GetPoint2dAt(i)
                ConLine.SetPointAt(i, ConLine.GetPoint2dAt(NumberOFVertex))
                ConLine.SetPointAt(NumberOFVertex, pt)
                NumberOFVertex = NumberOFVertex - 1
            End If
        Next


    End Sub

    ''' <summary>
    ''' Unchecking the other radio fires its handler too, so LoadFormats runs twice per switch. It
    ''' clears the combo first, so entries never duplicate.
    ''' </summary>
    Private Sub RbtnHose_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnHose.CheckedChanged
        If RbtnHose.Checked Then
            RbtnPipeTube.Checked = False
        End If
        LoadFormats()
    End Sub

    Private Sub RbtnPipeTube_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnPipeTube.CheckedChanged
        If RbtnPipeTube.Checked Then
            RbtnHose.Checked = False
        End If
        LoadFormats()
    End Sub

    ''' <summary>
    ''' Writes every edited cell back to the drawing, but only after the user confirms.
    ''' </summary>
    Private Sub BtnUpdate_Click(sender As Object, e As EventArgs) Handles BtnUpdate.Click
        If MsgBox(resManager.GetString("AreYouSureYouWantToUpdateTheChangesInTheDrawing"), vbYesNo + vbQuestion, oCaption) = vbYes Then
            UpdateDrawing()
        End If

    End Sub

    ''' <summary>
    ''' Marks the row and the cell with Tag 1 so UpdateDrawing knows what changed, and colours the
    ''' edited text. When units are shown in cells, the unit suffix is removed so only the number is
    ''' edited: "12 (mm)" becomes "12".
    ''' </summary>
    Private Sub DataGridPartsList_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridConnectorList.CellBeginEdit
        BtnUpdate.Enabled = True
        DataGridConnectorList.Rows(e.RowIndex).Tag = 1
        DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag = 1
        DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.BlueViolet
        If DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value <> Nothing Then

            If PropDataType(DataGridConnectorList.Columns(e.ColumnIndex).Name) = 2 Then 'If it is a numeric field
                ' Remove the unit value if any
                If Not CurrentFormat.HeaderUnit Then
                    Dim param() As String = DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString.Split(" "c)
                    DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = param(0)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes edited grid values back to their connectors in one transaction under a document lock.
    ''' Only rows and cells tagged 1 by CellBeginEdit are processed, and the hidden handle column
    ''' and any ITEMID column are skipped. Blank values are not written. The changed connector ids
    ''' then go to the objects manager before commit, and edit tags are cleared afterwards.
    ''' </summary>
    Private Sub UpdateDrawing()
        ' Get the current document and database
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim acLck As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWriteInBackground, Nothing, Nothing, False)
        Using acLck

            ' Start a transaction
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

                Try
                    ' Create ObjectIdcollection for Connection line objects
                    Dim conColl As New ObjectIdCollection
                    ' Holds one row/column pair per processed row: the row and the last tagged
                    ' column in it, whose tags are reset after commit.
                    Dim clearedCells As New List(Of Integer())
                    ' Create Instance of SymbolProperty class from InsertSymbol
                    Dim oSymbolProperty As New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)
                    ' Refreshes a connector's displayed texts after its property values change.
                    Dim oConnectionProperty As New HyDrawCAD_Connections.ConnectionProperties(acDoc)
                    For i As Integer = 0 To DataGridConnectorList.Rows.Count - 1
                        If DataGridConnectorList.Rows(i).Tag = 1 Then

                            Dim oConnectorName As String = CStr(DataGridConnectorList.Rows(i).Cells("Name").Value)
                            oConnectorName = oConnectorName.ToUpperInvariant.Replace("KEY", "")
                            Dim ID As ObjectId = GetObjectIDFromHandle(oConnectorName)
                            Dim ent As Entity = DirectCast(acTrans.GetObject(ID, OpenMode.ForRead), Entity)
                            Dim oConnection As HyDrawSystem.Connection = New HyDrawSystem.Connection()
                            oConProperty.ReadData(ent, oConnection)
                            Dim CellIndex As Integer

                            For j As Integer = 0 To DataGridConnectorList.Columns.Count - 2
                                If DataGridConnectorList.Columns(j).Name.ToUpperInvariant <> "ITEMID" Then
                                    If DataGridConnectorList.Rows(i).Cells(j).Tag = 1 Then

                                        CellIndex = j
                                        ' Assign the cell value next to the property

                                        Dim PropValue As String

                                        ' When units are in cells, numeric values drop everything
                                        ' after the first space, so "12 (mm)" is stored as "12".
                                        If DataGridConnectorList.Rows(i).Cells(j).Value IsNot Nothing Then
                                            If Not CurrentFormat.HeaderUnit Then
                                                If PropDataType(DataGridConnectorList.Columns(j).Name) = 2 Then
                                                    Dim oValue As String = DataGridConnectorList.Rows(i).Cells(j).Value.ToString
                                                    PropValue = oValue.Split(" "c)(0)
                                                Else
                                                    PropValue = CStr(DataGridConnectorList.Rows(i).Cells(j).Value)
                                                End If
                                            Else
                                                PropValue = CStr(DataGridConnectorList.Rows(i).Cells(j).Value)
                                            End If
                                            If PropValue.Trim <> "" Then
                                                Dim mProp As New HyDrawSystem.PropertySpec
                                                ' The grid's LINEID column maps to the internal
                                                ' ItemID property with the name "Label". It is
                                                ' written as an internal property, and its display
                                                ' text is shown.
                                                If DataGridConnectorList.Columns(j).Name.ToUpperInvariant.Equals("LINEID") Then
                                                    mProp.InternalName = "ItemID"
                                                    mProp.Name = "Label"
                                                Else
                                                    mProp.InternalName = DataGridConnectorList.Columns(j).Name
                                                    mProp.Name = DataGridConnectorList.Columns(j).HeaderText.ToString
                                                End If

                                                mProp.Value = PropValue
                                                ' A property found in DesignData is updated there;
                                                ' every other property, except ItemID, is updated in
                                                ' ModelData. Either way the line's display text is
                                                ' refreshed.
                                                If oConnection.DesignData.PropertyExists(mProp.InternalName) Then
                                                    mProp.DesignProperty = True
                                                End If
                                                If mProp.DesignProperty Then
                                                    oSymbolProperty.UpadatePropertyValueByInternalName(ent, mProp, "DesignData")
                                                    oConnectionProperty.UpdateDisplayText(CType(ent, Polyline), mProp.InternalName, mProp.Value)
                                                Else
                                                    If mProp.InternalName.ToUpperInvariant.Equals("ITEMID") Then
                                                        oSymbolProperty.UpadateInternalPropertyValue(ent, mProp)
                                                        oConnectionProperty.ShowHideDisplayText(CType(ent, Polyline), mProp, True)
                                                    Else
                                                        oSymbolProperty.UpadatePropertyValueByInternalName(ent, mProp, "ModelData")
                                                        oConnectionProperty.UpdateDisplayText(CType(ent, Polyline), mProp.InternalName, mProp.Value)
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next


                            ' Each connector id is collected once even when several of its cells
                            ' changed.
                            If Not (ID.IsNull) Then
                                If Not conColl.Contains(ID) Then
                                    conColl.Add(ID)
                                End If

                            End If
                            clearedCells.Add(New Integer() {i, CellIndex})
                        End If
                    Next

                    HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(conColl, True)
                    acTrans.Commit()
                    ' Tags are reset only after a successful commit. An aborted update leaves the
                    ' edits marked, so pressing Update again retries them.
                    For Each oCell As Integer() In clearedCells
                        DataGridConnectorList.Rows(oCell(0)).Cells(oCell(1)).Tag = 0
                        DataGridConnectorList.Rows(oCell(0)).Tag = 0
                    Next
                    BtnUpdate.Enabled = False
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                    MsgBox(ex.Message, vbOKOnly, oCaption)
                End Try
            End Using

        End Using
    End Sub


    ''' <summary>
    ''' Looks up a property's data type ID, from the design-property table or the model-property
    ''' table. Callers treat 2 as numeric and 4 as yes/no. A new ConnectionLineData is created and
    ''' disposed on every call.
    ''' </summary>
    Private Function PropDataType(ByVal oHeaderText As String) As Integer
        Dim oHyDrawConInfo As New HyDrawCAD_DataInterface.ConnectionLineData
        Dim pDType As Integer = 0

        If oHyDrawConInfo.isDesignProperty(oHeaderText) = False Then
            pDType = oHyDrawConInfo.GetPropertyDataTypeID(oHeaderText)
        Else
            pDType = oHyDrawConInfo.GetDesignPropertyDataTypeID(oHeaderText)

        End If
        oHyDrawConInfo.Dispose()
        oHyDrawConInfo = Nothing
        Return pDType
    End Function


    ''' <summary>
    ''' Re-adds the column's unit to a cell after a valid numeric edit when units are shown in
    ''' cells: "12" becomes "12 (mm)", or "12 (MM)" in upper-case formats. Otherwise the value is
    ''' only trimmed. The cell value must not be Nothing.
    ''' </summary>
    Public Sub AppendUnit(ByVal columnIndex As Integer, ByVal rowIndex As Integer)
        If Not CurrentFormat.HeaderUnit And (Me.DataGridConnectorList.Columns(columnIndex).Tag <> Nothing Or Me.DataGridConnectorList.Columns(columnIndex).Tag <> String.Empty) Then
            If CurrentFormat.UpperCase Then
                DataGridConnectorList.Rows(rowIndex).Cells(columnIndex).Value = DataGridConnectorList.Rows(rowIndex).Cells(columnIndex).Value.ToString.Trim & " (" & Me.DataGridConnectorList.Columns(columnIndex).Tag.ToString.ToUpperInvariant & ")"
            Else
                DataGridConnectorList.Rows(rowIndex).Cells(columnIndex).Value = DataGridConnectorList.Rows(rowIndex).Cells(columnIndex).Value.ToString.Trim & " (" & Me.DataGridConnectorList.Columns(columnIndex).Tag & ")"
            End If
        Else
            DataGridConnectorList.Rows(rowIndex).Cells(columnIndex).Value = DataGridConnectorList.Rows(rowIndex).Cells(columnIndex).Value.ToString.Trim
        End If
    End Sub

    ''' <summary>
    ''' Checks an edited, non-blank cell by its property's data type. Numbers must parse and be
    ''' greater than zero, and yes/no fields must read Yes or No. An invalid entry is reported and
    ''' cleared to "", and UpdateDrawing later skips it as blank.
    ''' </summary>
    Private Sub DataGridConnectorList_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridConnectorList.CellEndEdit
        Dim oPropName As String
        oPropName = DataGridConnectorList.Columns(e.ColumnIndex).Name
        Dim rslt As Double
        If DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing Then
            If DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString.Trim <> String.Empty Then
                If PropDataType(oPropName) = 2 Then 'If it is a numeric field
                    If Not IsNumeric(CStr(DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value), rslt) Then
                        MsgBox(resManager.GetString("EnterNumericValue"), vbOKOnly, oCaption)
                        Me.DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
                    Else
                        ' Zero and negative numbers are rejected; a valid number gets its unit
                        ' suffix back through AppendUnit.
                        If rslt > 0 Then
                            AppendUnit(e.ColumnIndex, e.RowIndex)
                        Else
                            MsgBox(resManager.GetString("ValueShouldBeGreaterThanZero"), vbOKOnly, oCaption)
                            Me.DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
                        End If
                    End If
                ElseIf PropDataType(oPropName) = 4 Then 'If it is a yes/no field
                    If Not IsBoolean(CStr(DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)) Then
                        MsgBox(resManager.GetString("EnterBooleanValue"), vbOKOnly, oCaption)
                        Me.DataGridConnectorList.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
                    End If

                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts "yes" or "no" in any case and with surrounding spaces; Nothing or "" returns False.
    ''' </summary>
    Private Function IsBoolean(ByVal value As String) As Boolean
        If value = Nothing Then Return False
        Return (value.Trim.ToUpperInvariant = "YES" Or value.Trim.ToUpperInvariant = "NO")
    End Function
End Class
