' Shows and edits a drawing's connection line settings in a grid, with one row per connection type
' and cells for name, type, layer, line type, color, line weight, scale and an ISO flag.
' LoadConnectionLines reads the drawing's layer and line type tables into the combo lists, adds
' the columns built in code and copies each ConnectionType into a row. SaveConnectionLines writes
' the rows back into the Connections object. It first deletes entries whose rows are gone, but
' only after a complete load. Line types appear as a text preview followed by the uppercase name,
' and LineTypDict maps each name to that text so a choice can be turned back into a name.
' ImperialUnit has to be set before loading, because it picks which of the parallel weight tables
' is shown and parsed; the reset button then reapplies library defaults to the rows.
Imports HyDrawCAD2021_Utility.ConnectionConfig
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Colors
Imports HyDrawSystem.Utilities

Public Class ConnectionAppCtl
    ''' <summary>
    ''' Maps each uppercase line type name to the exact text of its item in the ConnectionLineType
    ''' list: preview, two spaces, then the name. Load and reset use it to go from name to text.
    ''' SaveConnectionLines scans its values to go from the chosen text back to the name. Entries
    ''' are only ever added, so adding a name that is already present makes Add throw.
    ''' </summary>
    Dim LineTypDict As New Dictionary(Of String, String)
    ''' <summary>
    ''' Line type column built in code. AddColorColumn inserts it at grid index 2, and
    ''' DGVConnections_EditingControlShowing tests for that index. After PopulateLayerAndLineType
    ''' its list ends with the Others entry, so every later insert goes at Count - 1.
    ''' </summary>
    Public WithEvents ConnectionLineType As New DataGridViewComboBoxColumn
    ''' <summary>
    ''' Both fields are reused by AddLinePattern and the line type loops, each inside its own
    ''' transaction, so their values mean nothing once that transaction has ended.
    ''' </summary>
    Public acLineTypeTbl As LinetypeTable
    Public acLineTypeTblRec As LinetypeTableRecord
    ''' <summary>
    ''' Set only through ImperialUnit. True selects the inch weight list and the imperial library
    ''' data; False selects the millimetre ones.
    ''' </summary>
    Dim oImperial As Boolean
    Private oUnit As String = "inch"

    ''' <summary>
    ''' True only after LoadConnectionLines has added every connection without a failed row, or
    ''' after a reset has aligned the grid with the library. SaveConnectionLines deletes connections
    ''' that have no row only while this is True, so a partly loaded grid never causes the
    ''' connections it failed to show to be deleted.
    ''' </summary>
    Private Isloadcomplete As Boolean = False
    ''' <summary>
    ''' The four weight tables are parallel, with 25 entries each. Index 0 is BYLAYER, and every
    ''' later index holds the same weight in each table, so a weight changes unit or display form by
    ''' keeping its index. Example: index 8 is "0.25", "0.010", "0.25 mm" and "0.010 inch".
    ''' </summary>
    Dim LineWeightMetric() As String = {"BYLAYER", "0.00", "0.05", "0.09", "0.13", "0.15", "0.18", "0.20", "0.25", "0.30", "0.35", "0.40", "0.50", "0.53", "0.60", "0.70", "0.80", "0.90", "1.00", "1.06", "1.20", "1.40", "1.58", "2.00", "2.11"}

    Dim LineWeightImperial() As String = {"BYLAYER", "0.00", "0.002", "0.004", "0.005", "0.006", "0.007", "0.008", "0.010", "0.012", "0.014", "0.016", "0.020", "0.021", "0.024", "0.028", "0.031", "0.035", "0.039", "0.042", "0.047", "0.055", "0.062", "0.079", "0.083"}
    Dim LineWeightMetricWithMM() As String = {"BYLAYER", "0.00 mm", "0.05 mm", "0.09 mm", "0.13 mm", "0.15 mm", "0.18 mm", "0.20 mm", "0.25 mm", "0.30 mm", "0.35 mm", "0.40 mm", "0.50 mm", "0.53 mm", "0.60 mm", "0.70 mm", "0.80 mm", "0.90 mm", "1.00 mm", "1.06 mm", "1.20 mm", "1.40 mm", "1.58 mm", "2.00 mm", "2.11 mm"}
    Dim LineWeightImperialwithINCH() As String = {"BYLAYER", "0.00 inch", "0.002 inch", "0.004 inch", "0.005 inch", "0.006 inch", "0.007 inch", "0.008 inch", "0.010 inch", "0.012 inch", "0.014 inch", "0.016 inch", "0.020 inch", "0.021 inch", "0.024 inch", "0.028 inch", "0.031 inch", "0.035 inch", "0.039 inch", "0.042 inch", "0.047 inch", "0.055 inch", "0.062 inch", "0.079 inch", "0.083 inch"}

    ''' <summary>
    ''' Supplies localized text for control captions, tooltips, combo items and messages. Cell text
    ''' is compared with these strings, for example the Others item and the type names, so matching
    ''' depends on the loaded resources.
    ''' </summary>
    Dim resManager As RenneRo.ResManager
    Private msgCaption As String
    Dim ColColorPick As New ColorPickerCombo.ColorPickerColumn
    ''' <summary>
    ''' Rebuilt on each load and keyed by internal name.
    ''' </summary>
    Private TempConnectionColl As Dictionary(Of String, ConnectionType)
    Dim outil As New HyDrawCAD2021_Utility.Settings
#Region "Construction and initialization"

    ''' <summary>
    ''' Captions and tooltips are localized after InitializeComponent has created the controls they
    ''' are applied to. msgCaption is kept as the title of the reset confirmation box.
    ''' </summary>
    Sub New()
        InitializeComponent()

        'Init resources
        resManager = New RenneRo.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTipSettings)

        msgCaption = resManager.GetString("HyDrawOptions")

    End Sub

#End Region

#Region "Connection Lines"

    ''' <summary>
    ''' Replaces the line weight column items with the suffixed table for the unit. It must run
    ''' before GetLineWeightIndex hands out list items by position, which is why LoadConnectionLines
    ''' and UpdateConnectionLines both call it first. The parameter hides the field of the same
    ''' name.
    ''' </summary>
    Public Sub SetLineWeightDropdownlist(ByVal oImperial As Boolean)
        ConnectionLineWeight.Items.Clear()
        If oImperial = True Then
            ConnectionLineWeight.Items.AddRange(LineWeightImperialwithINCH)
        Else
            ConnectionLineWeight.Items.AddRange(LineWeightMetricWithMM)
        End If
    End Sub

    ''' <summary>
    ''' Reads the drawing's layer and line type tables in one read-only transaction and refills the
    ''' layer and line type columns from them. Any exception aborts the transaction and leaves
    ''' whatever was added before it. The measuring font is disposed after the Using block in both
    ''' cases.
    ''' </summary>
    Private Sub PopulateLayerAndLineType(ByVal acDoc As Document)
        Dim acCurDb As Database
        acCurDb = acDoc.Database
        Dim fnt As New Font("Microsoft Sans Serif", 8.25F)

        ' The preview target is the pixel width of seven underscores in the grid font. Each
        ' preview grows one character at a time until it is wider than this, so all previews come
        ' out about the same width.
        Dim Line As String = "_______"
        Dim FontWidth As Size = TextRenderer.MeasureText(Line, fnt)
        Dim txtWidth As New Size

        ConnectionLineType.Items.Clear()
        ConnectionLayer.Items.Clear()

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Open the Layer table for read
            Try

                ' Layers left out of the list. The name is uppercased before the compare, so
                ' lowercase spellings are excluded as well. DEFPOINTS is dropped by its own check
                ' below.
                Dim exclude() As String = New String() {"ISO_TEX_DES_EU", "ISO_TEX_DES_US", "ISO_LIN_ASS", "ISO_TEX_IDE", "PORT_SYM"}

                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)

                Dim acLineTypeTbl As LinetypeTable
                acLineTypeTbl = acTrans.GetObject(acCurDb.LinetypeTableId, OpenMode.ForRead)

                For Each acObjId As ObjectId In acLyrTbl

                    Dim acLyrTblRec As LayerTableRecord
                    acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
                    ' Hidden layers are not listed. A connection that uses one still gets its
                    ' layer added later by LoadConnectionLines.
                    If acLyrTblRec.IsHidden = False Then


                        If Not exclude.Contains(acLyrTblRec.Name.ToUpperInvariant()) Then

                            If Not acLyrTblRec.Name.ToLowerInvariant() = "defpoints" Then
                                ConnectionLayer.Items.Add(acLyrTblRec.Name)
                            End If
                        End If
                    End If

                Next


                ' Each record is read through the shared acLineTypeTblRec field; only its name and
                ' description are used.
                For Each acObjId As ObjectId In acLineTypeTbl


                    ' acLineTypeTblRec is a Global variable
                    acLineTypeTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)

                    ' ByBlock gets no item. ComboBox_SelectionChangeCommitted maps a ByBlock
                    ' choice to the first item instead.
                    If acLineTypeTblRec.Name.ToUpperInvariant() <> "ByBlock".ToUpperInvariant Then
                        If Not ConnectionLineType.Items.Contains(acLineTypeTblRec.Name.ToUpperInvariant) Then

                            ' BYLAYER and CONTINUOUS get a plain run of underscores as their
                            ' preview. Example: if seven underscores measure 42 pixels,
                            ' underscores are added until the text is wider than 42, and the item
                            ' becomes that run followed by "  BYLAYER".
                            If acLineTypeTblRec.Name.ToUpperInvariant = "BYLAYER" Then

                                txtWidth.Width = 0
                                Dim txt As String = String.Empty
                                While txtWidth.Width <= FontWidth.Width
                                    txt &= "_"
                                    txtWidth = TextRenderer.MeasureText(txt, fnt)

                                End While
                                ConnectionLineType.Items.Add(txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant())
                                LineTypDict.Add(acLineTypeTblRec.Name.ToUpperInvariant(), txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant())


                            ElseIf acLineTypeTblRec.Name.ToUpperInvariant = "Continuous".ToUpperInvariant Then

                                txtWidth.Width = 0
                                Dim txt As String = String.Empty
                                While txtWidth.Width <= FontWidth.Width
                                    txt &= "_"
                                    txtWidth = TextRenderer.MeasureText(txt, fnt)

                                End While
                                ConnectionLineType.Items.Add(txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant())
                                LineTypDict.Add(acLineTypeTblRec.Name.ToUpperInvariant(), txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant())


                            ElseIf acLineTypeTblRec.Name.ToUpperInvariant = "DASHED" Then

                                ' DASHED uses underscores with a space at each fourth position.
                                ' Because i counts from 1, the text runs "___ ___ ..." until it is
                                ' wider than the target.
                                Dim i As Integer = 1
                                txtWidth.Width = 0
                                Dim txt As String = String.Empty
                                While txtWidth.Width <= FontWidth.Width


                                    If i Mod 4 = 0 Then
                                        txt &= " "
                                    Else
                                        txt &= "_"
                                    End If
                                    txtWidth = TextRenderer.MeasureText(txt, fnt)


                                    i += 1
                                End While
                                ConnectionLineType.Items.Add(txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant)
                                LineTypDict.Add(acLineTypeTblRec.Name.ToUpperInvariant(), txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant())


                            Else

                                ' Other line types use the tail of their description, read
                                ' backwards until it is wide enough. If the description is shorter
                                ' than that, the whole description is used.
                                Dim i As Integer = acLineTypeTblRec.Comments.Length - 1
                                Dim txt As String = String.Empty

                                txtWidth.Width = 0
                                ' Example: for a description ending in "ABC" the loop builds "C",
                                ' then "BC", then "ABC", and stops as soon as the text is wider
                                ' than the target. An empty description gives an empty preview,
                                ' leaving two spaces before the name.
                                While txtWidth.Width <= FontWidth.Width AndAlso i >= 0

                                    txt = CStr(acLineTypeTblRec.Comments.Chars(i)) & txt
                                    i = i - 1
                                    txtWidth = TextRenderer.MeasureText(txt, fnt)

                                End While

                                ConnectionLineType.Items.Add(txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant)
                                LineTypDict.Add(acLineTypeTblRec.Name.ToUpperInvariant(), txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant())

                            End If

                        End If
                    End If


                Next
                ' Others is appended after all the drawing's line types and must stay last.
                ' AddLinePattern, the reset and the combo handler insert at Count - 1 to keep it
                ' there, and choosing it opens the line type dialog.
                ConnectionLineType.Items.Add(resManager.GetString("Others"))
                ' Commit is reached only when both tables were read without an exception.
                acTrans.Commit()
            Catch ex As Exception

                acTrans.Abort()

            End Try
        End Using
        fnt.Dispose()
    End Sub

    ''' <summary>
    ''' Scales a width given for 96 DPI to the control's horizontal DPI. Example: at 144 DPI the
    ''' factor is 1.5, so 90 becomes 135; at 96 DPI the value is returned unchanged. The Graphics
    ''' object exists only to read DpiX and is disposed straight away.
    ''' </summary>
    Private Function ChangeDimValueAccordingToDPI(ByVal Value As Double) As Double
        Dim grap As Graphics
        grap = Me.CreateGraphics
        Dim ExactDpiFactor As Double = grap.DpiX / 96.0F
        grap.Dispose()
        Return Value * ExactDpiFactor

    End Function

    ''' <summary>
    ''' Adds the color, ISO and line type columns, each only if absent, so a repeated load leaves
    ''' existing columns untouched. Color and ISO are appended. The line type column is inserted at
    ''' index 2, the index DGVConnections_EditingControlShowing checks. All widths go through
    ''' ChangeDimValueAccordingToDPI.
    ''' </summary>
    Private Sub AddColorColumn()

        If Not DGVConnections.Columns.Contains("Color") Then
            ColColorPick.Name = "Color"
            ColColorPick.HeaderText = resManager.GetString("Color")

            ' Layout is suspended around the add so the width and fill settings take effect in one
            ' layout pass.
            DGVConnections.SuspendLayout()
            DGVConnections.Columns.Add(ColColorPick)
            DGVConnections.Columns("Color").Width = ChangeDimValueAccordingToDPI(90)
            DGVConnections.Columns("Color").MinimumWidth = ChangeDimValueAccordingToDPI(90)
            DGVConnections.Columns("Color").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            DGVConnections.ResumeLayout()
        End If



        If Not DGVConnections.Columns.Contains("ISO") Then
            Dim col As New DataGridViewCheckBoxColumn
            col.Name = "ISO"

            DGVConnections.Columns.Add(col)
            DGVConnections.Columns("ISO").Selected = False

            DGVConnections.Columns("ISO").Width = ChangeDimValueAccordingToDPI(32)
            DGVConnections.Columns("ISO").MinimumWidth = ChangeDimValueAccordingToDPI(25)
        End If

        ' The column object is created once as a field and reused, so its item list survives
        ' between loads.
        If Not DGVConnections.Columns.Contains("ConnectionLineType") Then

            ConnectionLineType.Name = "ConnectionLineType"
            DGVConnections.Columns.Insert(2, ConnectionLineType)
            DGVConnections.Columns("ConnectionLineType").HeaderText = resManager.GetString("LineType")
            DGVConnections.Columns("ConnectionLineType").Selected = False
            DGVConnections.Columns("ConnectionLineType").MinimumWidth = ChangeDimValueAccordingToDPI(120)
            DGVConnections.Columns("ConnectionLineType").Width = ChangeDimValueAccordingToDPI(120)


            ConnectionLineType.MinimumWidth = ChangeDimValueAccordingToDPI(120)
            ConnectionLineType.Width = ChangeDimValueAccordingToDPI(120)
            ConnectionLineType.FlatStyle = FlatStyle.Flat
            ConnectionLineType.DropDownWidth = ChangeDimValueAccordingToDPI(130)

            ' Line type cells start without a drop-down button. DGVConnections_SelectionChanged
            ' shows the button on the current row only.
            ConnectionLineType.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

        End If
    End Sub

    ''' <summary>
    ''' Fills the layer and line type lists from the drawing, adds the code-built columns, then adds
    ''' one row per connection. A row that fails is dropped and the load goes on; any other
    ''' exception is absorbed, leaving only the rows loaded so far.
    ''' </summary>
    Public Sub LoadConnectionLines(ByVal oConnData As Connections, ByVal acDoc As Document)
        Try

            ' Units and lists are prepared before any row is added, because the weight, layer and
            ' line type cells below are given values that must be among these lists' items.
            If oImperial = False Then oUnit = "mm"

            SetLineWeightDropdownlist(oImperial)
            PopulateLayerAndLineType(acDoc)

            AddColorColumn()
            Dim loadFailed As Boolean = False


            If Not oConnData Is Nothing Then
                Dim index As Integer
                Dim TempConnection As ConnectionType
                TempConnectionColl = New Dictionary(Of String, ConnectionType)

                For Each tempConnection In oConnData.ConnectionTypes
                    ' index stays -1 until the row exists, so the catch below removes a row only
                    ' if one was actually added.
                    index = -1
                    Try
                    index = DGVConnections.Rows.Add

                    DGVConnections.Rows(index).Cells("InternalName").Value = tempConnection.InternalName
                    DGVConnections.Rows(index).Cells("ConnectionName").Value = tempConnection.ConnectionTypeName
                    Try
                        ' Older type names are renamed before display: Tank becomes Reservoir and
                        ' Pilot becomes Control.
                        If tempConnection.ConnectionType = "Tank" Then
                            tempConnection.ConnectionType = "Reservoir"
                        ElseIf tempConnection.ConnectionType = "Pilot" Then
                            tempConnection.ConnectionType = "Control"

                        End If


                        ' A missing type shows Pressure. ApplicationID 3 gives a text cell showing
                        ' Electrical, tagged Electrical. ID 1 and every other ID keep the combo,
                        ' refill the Type items and show the stored type, tagged Hydraulic.
                        ' DGVConnections_SelectionChanged reads this tag to decide how to cast the
                        ' cell.
                        If tempConnection.ConnectionType Is Nothing Then
                            DGVConnections.Rows(index).Cells("Type").Value = resManager.GetString("Pressure")
                        Else
                            If tempConnection.ApplicationID = 1 Then
                                AddConnectionTypeDGV()
                                DGVConnections.Rows(index).Cells("Type").Value = tempConnection.ConnectionType
                                DGVConnections.Rows(index).Cells("Type").Tag = "Hydraulic"
                            ElseIf tempConnection.ApplicationID = 3 Then
                                ' Replacing the cell changes the cell kind for this row only;
                                ' other rows keep the column's combo cell.
                                DGVConnections.Rows(index).Cells("Type") = New DataGridViewTextBoxCell
                                DGVConnections.Rows(index).Cells("Type").Value = resManager.GetString("Electrical")
                                DGVConnections.Rows(index).Cells("Type").Tag = "Electrical"
                            Else
                                AddConnectionTypeDGV()
                                DGVConnections.Rows(index).Cells("Type").Value = tempConnection.ConnectionType
                                DGVConnections.Rows(index).Cells("Type").Tag = "Hydraulic"
                            End If
                        End If
                    Catch ex As Exception
                        ' A failure in the type step falls back to Pressure and does not drop the
                        ' row.
                        DGVConnections.Rows(index).Cells("Type").Value = resManager.GetString("Pressure")
                    End Try



                    ' CheckLayer creates the layer in the drawing when it is missing. In both
                    ' outcomes the name is added to the layer list if absent, so the value set
                    ' below is an item of the combo.
                    If Not CheckLayer(acDoc, tempConnection.Layer.ToString, tempConnection.ConnectionLineColor.ToString, tempConnection.LineWeight) Then


                        If Not ConnectionLayer.Items.Contains(tempConnection.Layer) Then
                            ConnectionLayer.Items.Add(tempConnection.Layer)
                        End If

                    Else
                        If Not ConnectionLayer.Items.Contains(tempConnection.Layer) Then
                            ConnectionLayer.Items.Add(tempConnection.Layer)
                        End If
                    End If
                    ' Ensures the pattern is in the drawing, loading it from the line type files
                    ' if needed, before it is looked up for display.
                    LoadLineType(tempConnection.LinePattern, acDoc)

                    DGVConnections.Rows(index).Cells("ConnectionLayer").Value = tempConnection.Layer

                    Dim Actualcolor As System.Drawing.Color
                    Dim strcolor As String
                    ' The stored color is either the text BYLAYER or an OLE color integer, which
                    ' is turned into a Color for the picker cell. A value that is neither makes
                    ' Integer.Parse throw, and the whole row is dropped.
                    If tempConnection.ConnectionLineColor.ToString.ToUpperInvariant = "BYLAYER" Then
                        DGVConnections.Rows(index).Cells("Color").Value = tempConnection.ConnectionLineColor.ToString.ToUpperInvariant

                    Else
                        DGVConnections.Rows(index).Cells("Color").Value = ColorTranslator.FromOle(Integer.Parse(tempConnection.ConnectionLineColor))
                        Actualcolor = ColorTranslator.FromOle(Integer.Parse(tempConnection.ConnectionLineColor))
                        strcolor = Actualcolor.R & "," & Actualcolor.G & "," & Actualcolor.B


                    End If


                    DGVConnections.Rows(index).Cells("ConnectionScale").Value = tempConnection.LineTypeScale

                    ' A numeric weight is shown as the list item at the position of its number in
                    ' LineWeightMetric. Example: 0.25 is index 8, shown as "0.25 mm" or "0.010
                    ' inch" depending on the current list. A number not in the table shows the
                    ' 0.00 item.
                    If tempConnection.LineWeight.ToString.ToUpperInvariant = "BYLAYER" Then
                        DGVConnections.Rows(index).Cells("ConnectionLineWeight").Value = "BYLAYER"
                    Else
                        DGVConnections.Rows(index).Cells("ConnectionLineWeight").Value = GetLineWeightIndex(tempConnection.LineWeight)
                    End If
                    ' The weight cell's Tag carries the ApplicationID. SaveConnectionLines reads
                    ' it back from here, and the reset overwrites it.
                    DGVConnections.Rows(index).Cells("ConnectionLineWeight").Tag = tempConnection.ApplicationID

                    ' A pattern just loaded into the drawing is not yet in LineTypDict, so
                    ' AddLinePattern adds it here. A pattern that is still missing gets the first
                    ' line type.
                    If Not LineTypDict.ContainsKey(tempConnection.LinePattern.ToUpperInvariant()) Then
                        LoadLineType(tempConnection.LinePattern.ToUpperInvariant(), acDoc)
                        AddLinePattern(tempConnection)

                    End If

                    ' The cell gets only text that is really in the list; otherwise it falls back
                    ' to the first line type item.
                    If LineTypDict.ContainsKey(tempConnection.LinePattern.ToUpperInvariant()) AndAlso ConnectionLineType.Items.Contains(LineTypDict(tempConnection.LinePattern.ToUpperInvariant())) Then

                        DGVConnections.Rows(index).Cells("ConnectionLineType").Value = LineTypDict(tempConnection.LinePattern.ToUpperInvariant())
                    Else
                        DGVConnections.Rows(index).Cells("ConnectionLineType").Value = ConnectionLineType.Items(0)
                    End If

                    ' Keys are internal names, so two connections with the same internal name make
                    ' Add throw, and the second row is dropped.
                    TempConnectionColl.Add(tempConnection.InternalName, tempConnection)

                    ' Only these six internal names get a working ISO check box. When checked,
                    ' every property cell is locked, as DGVConnections_CellValueChanged does. The
                    ' type cell is locked for all six and shows the connection name if it is one
                    ' of the Type items, else the first item.
                    If tempConnection.InternalName.ToUpperInvariant = "PRESSURE" Or tempConnection.InternalName.ToUpperInvariant = "DRAIN" Or tempConnection.InternalName.ToUpperInvariant = "TANK" Or tempConnection.InternalName.ToUpperInvariant = "PILOT" Or tempConnection.InternalName.ToUpperInvariant = "SUCTION" Or tempConnection.InternalName.ToUpperInvariant = "WORKING" Then

                        DGVConnections.Rows(index).Cells("ISO").Value = tempConnection.IsISOChecked
                        If (tempConnection.IsISOChecked = True) Then
                            DGVConnections.Rows(index).Cells("ConnectionName").ReadOnly = True
                            DGVConnections.Rows(index).Cells("ConnectionLineType").ReadOnly = True
                            DGVConnections.Rows(index).Cells("ConnectionLineWeight").ReadOnly = True
                            DGVConnections.Rows(index).Cells("ConnectionScale").ReadOnly = True
                            DGVConnections.Rows(index).Cells("Color").ReadOnly = True
                            DGVConnections.Rows(index).Cells("ConnectionLayer").ReadOnly = True

                        End If

                        DGVConnections.Rows(index).Cells("Type").ReadOnly = True
                        If Type.Items.Contains(tempConnection.ConnectionTypeName) Then
                            DGVConnections.Rows(index).Cells("Type").Value = tempConnection.ConnectionTypeName
                        Else
                            DGVConnections.Rows(index).Cells("Type").Value = Type.Items(0)
                        End If
                    Else
                        ' Every other connection gets an empty read-only text cell in place of the
                        ' check box, so no ISO value can be set for it.
                        Dim txt As New DataGridViewTextBoxCell
                        txt.Value = ""
                        DGVConnections.Rows(index).Cells("ISO") = txt
                        DGVConnections.Rows(index).Cells("ISO").ReadOnly = True

                    End If
                    Catch ex As Exception
                        ' A row that fails to load is dropped, and the load goes on with the
                        ' next connection.
                        loadFailed = True
                        If index >= 0 Then DGVConnections.Rows.RemoveAt(index)
                    End Try
                Next

            End If
            ' One failed row leaves the flag False, which stops SaveConnectionLines from deleting
            ' anything. An exception outside the row loop skips this line and leaves the flag as
            ' it was.
            Isloadcomplete = Not loadFailed
            ' No row starts selected, so no row shows drop-down buttons until the user picks one.
            DGVConnections.ClearSelection()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds the line type named by the connection's pattern, looked up in the active document, to
    ''' the line type list. Its preview is the tail of its description, built as in
    ''' PopulateLayerAndLineType, and it is inserted before Others. If no record has that name,
    ''' nothing is added and LoadConnectionLines falls back to the first item. LineTypDict.Add
    ''' throws on a name already present, which aborts the transaction; the caller only passes names
    ''' missing from it.
    ''' </summary>
    Private Sub AddLinePattern(ByVal oconn As ConnectionType)
        Dim fnt As New Font("Microsoft Sans Serif", 8.25F)
        Dim Line As String = "_______"
        Dim FontWidth As Size = TextRenderer.MeasureText(Line, fnt)
        Dim txtWidth As New Size

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try

                acLineTypeTbl = acTrans.GetObject(acCurDb.LinetypeTableId, OpenMode.ForRead)

                For Each acObjId As ObjectId In acLineTypeTbl


                    ' acLineTypeTblRec is a Global variable
                    acLineTypeTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)

                    ' The name compare ignores case, and the loop stops at the first match.
                    If acLineTypeTblRec.Name.ToUpperInvariant() = oconn.LinePattern.ToUpperInvariant Then

                        Dim i As Integer = acLineTypeTblRec.Comments.Length - 1
                        Dim txt As String = String.Empty

                        While txtWidth.Width <= FontWidth.Width AndAlso i >= 0

                            txt = CStr(acLineTypeTblRec.Comments.Chars(i)) & txt
                            i = i - 1
                            txtWidth = TextRenderer.MeasureText(txt, fnt)

                        End While
                        ' Inserting at Count - 1 keeps Others last.
                        ConnectionLineType.Items.Insert(ConnectionLineType.Items.Count - 1, txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant)
                        LineTypDict.Add(acLineTypeTblRec.Name.ToUpperInvariant(), txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant())
                        Exit For
                    End If


                Next
                acTrans.Commit()
            Catch ex As Exception

                acTrans.Abort()

            End Try
        End Using
        fnt.Dispose()
    End Sub

    ''' <summary>
    ''' Refills the Type column items with the five hydraulic type texts from resources. Clearing
    ''' first means repeated calls, one per row, keep a single copy of each. A cell value that is
    ''' not one of these texts raises DataError, which DGVConnections_DataError absorbs.
    ''' </summary>
    Private Sub AddConnectionTypeDGV()
        Type.Items.Clear()
        Type.Items.Add(resManager.GetString("Pressure"))
        Type.Items.Add(resManager.GetString("Tank"))
        Type.Items.Add(resManager.GetString("Pilot"))
        Type.Items.Add(resManager.GetString("Drain"))
        Type.Items.Add(resManager.GetString("Suction"))
    End Sub

    ''' <summary>
    ''' Converts every weight cell to the new unit by position. The old text's index in the fromUnit
    ''' table picks the text at the same index in the ToUnit table. Example: "0.25 mm" from "mm" is
    ''' index 8 and becomes "0.010 inch". BYLAYER and unknown text give index 0, so both become
    ''' BYLAYER. The list is rebuilt from oImperial first, so ImperialUnit must already hold the new
    ''' unit.
    ''' </summary>
    Public Sub UpdateConnectionLines(ByVal ToUnit As String, fromUnit As String)

        SetLineWeightDropdownlist(oImperial)
        For i = 0 To DGVConnections.RowCount - 1
            Dim lineweightIndex As Integer = GetLineWeightIndex(CStr(DGVConnections.Rows(i).Cells("ConnectionLineWeight").Value), fromUnit)

            DGVConnections.Rows(i).Cells("ConnectionLineWeight").Value = GetLineWeightByIndex(lineweightIndex, ToUnit)
        Next
    End Sub

    ''' <summary>
    ''' Finds the first row whose internal name matches, ignoring case, and passes its index out
    ''' through oindex. oindex is 0 when nothing matches, so callers must check the return value
    ''' before using it.
    ''' </summary>
    Private Function ExitsInDataGrid(ByVal InternalName As String, ByRef oindex As Integer) As Boolean

        oindex = 0

        For i = 0 To DGVConnections.RowCount - 1

            If DGVConnections.Rows(i).Cells("InternalName").Value.ToString.ToUpperInvariant = InternalName.ToUpperInvariant Then

                oindex = i

                Return True

            End If

        Next
        Return False

    End Function

    ''' <summary>
    ''' Column 8 of the library table holds the internal name, compared ignoring case.
    ''' </summary>
    Private Function ExitsinDataTable(ByVal otemptable As DataTable, ByVal InternalName As String) As Boolean
        For i = 0 To otemptable.Rows.Count - 1

            If otemptable.Rows(i)(8).ToString.ToUpperInvariant = InternalName.ToUpperInvariant Then

                Return True

            End If

        Next
        Return False
    End Function

    ''' <summary>
    ''' Removes from the Connections object every connection whose internal name has no grid row. It
    ''' walks backwards so that each deletion shifts only entries already visited.
    ''' </summary>
    Private Sub DeleteConnectionLines(ByRef oConnData As Connections)

        Dim index As Integer

        For i = oConnData.ConnectionTypes.Count - 1 To 0 Step -1

            If Not ExitsInDataGrid(oConnData.ConnectionTypes(i).InternalName, index) Then

                oConnData.DeleteConnectionType(oConnData.ConnectionTypes(i).InternalName)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Removes grid rows whose internal name is missing from the library table. It walks backwards
    ''' for the same reason as the overload above.
    ''' </summary>
    Private Sub DeleteConnectionLines(ByVal tempData As DataTable)


        For i = DGVConnections.RowCount - 1 To 0 Step -1

            If Not ExitsinDataTable(tempData, DGVConnections.Rows(i).Cells("InternalName").Value) Then
                DGVConnections.Rows.RemoveAt(i)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Writes each grid row into oConnData. A row whose internal name already exists updates that
    ''' entry; any other row becomes a new ConnectionType appended to it. Every exception is
    ''' absorbed, so a failure leaves earlier rows saved and later ones not.
    ''' </summary>
    Public Sub SaveConnectionLines(ByRef oConnData As Connections)
        Try
            If Not oConnData Is Nothing Then
                Dim tempColor As Drawing.Color
                Dim tempConnection As ConnectionType


                ' Runs first, so deleted rows no longer exist when rows are matched below. It is
                ' skipped when the last load did not complete, so entries not loaded are kept.
                If Isloadcomplete Then DeleteConnectionLines(oConnData)

                For i = 0 To DGVConnections.RowCount - 1

                    ' ConnectionExists decides the branch. The inner loop then finds the entry
                    ' with an exact, case-sensitive compare and stops at the first match.
                    If oConnData.ConnectionExists(DGVConnections.Rows(i).Cells("InternalName").Value) = True Then

                        For j As Integer = 0 To oConnData.ConnectionTypes.Count - 1
                            If oConnData.ConnectionTypes(j).InternalName = DGVConnections.Rows(i).Cells("InternalName").Value Then
                                oConnData.ConnectionTypes(j).ConnectionTypeName = DGVConnections.Rows(i).Cells("ConnectionName").Value
                                ' Type, layer, scale and name are copied back as shown. The Tank
                                ' and Pilot renames made at load are kept.
                                oConnData.ConnectionTypes(j).ConnectionType = DGVConnections.Rows(i).Cells("Type").Value
                                oConnData.ConnectionTypes(j).InternalName = DGVConnections.Rows(i).Cells("InternalName").Value
                                Try

                                    ' A Color whose Name is "0" is also saved as BYLAYER. Any
                                    ' other Color is stored as its OLE integer, the form
                                    ' LoadConnectionLines parses. A failure here keeps the entry's
                                    ' previous color, and the rest of the row is still saved.
                                    If DGVConnections.Rows(i).Cells("Color").Value.ToString = "BYLAYER" Then
                                        oConnData.ConnectionTypes(j).ConnectionLineColor = "BYLAYER"
                                    Else
                                        If DGVConnections.Rows(i).Cells("Color").Value.Name = "0" Then

                                            oConnData.ConnectionTypes(j).ConnectionLineColor = "BYLAYER"

                                        Else
                                            tempColor = DGVConnections.Rows(i).Cells("Color").Value
                                            oConnData.ConnectionTypes(j).ConnectionLineColor = ColorTranslator.ToOle(tempColor)
                                        End If
                                    End If

                                Catch ex As Exception
                                End Try

                                Dim item As KeyValuePair(Of String, String)
                                ' Reverse lookup: the entry whose display text equals the cell
                                ' text gives the name. If none matches, LinePattern keeps its old
                                ' value.
                                For Each item In Me.LineTypDict
                                    If item.Value = DGVConnections.Rows(i).Cells("ConnectionLineType").Value Then
                                        oConnData.ConnectionTypes(j).LinePattern = item.Key
                                        Exit For
                                    End If
                                Next

                                ' Weights are saved as numbers through GetLineWeightFromDrpdown.
                                ' Example: "0.010 inch" and "0.25 mm" are both index 8, and both
                                ' save 0.25, because that function returns the LineWeightMetric
                                ' number for either unit.
                                If DGVConnections.Rows(i).Cells("ConnectionLineWeight").Value.ToString = "BYLAYER" Then
                                    oConnData.ConnectionTypes(j).LineWeight = "BYLAYER"
                                Else
                                    oConnData.ConnectionTypes(j).LineWeight = GetLineWeightFromDrpdown(DGVConnections.Rows(i).Cells("ConnectionLineWeight").Value)
                                End If


                                ' ApplicationID comes from the weight cell's Tag, where load and
                                ' reset keep it.
                                oConnData.ConnectionTypes(j).ApplicationID = DGVConnections.Rows(i).Cells("ConnectionLineWeight").Tag
                                oConnData.ConnectionTypes(j).Layer = DGVConnections.Rows(i).Cells("ConnectionLayer").Value
                                oConnData.ConnectionTypes(j).LineTypeScale = DGVConnections.Rows(i).Cells("ConnectionScale").Value

                                Dim n As String = DGVConnections.Rows(i).Cells("InternalName").Value

                                ' Only the six ISO-capable names save the check box value; all
                                ' others save False.
                                If n.ToUpperInvariant = "PRESSURE" Or n.ToUpperInvariant = "DRAIN" Or n.ToUpperInvariant = "TANK" Or n.ToUpperInvariant = "PILOT" Or n.ToUpperInvariant = "SUCTION" Or n.ToUpperInvariant = "WORKING" Then

                                    oConnData.ConnectionTypes(j).IsISOChecked = DGVConnections.Rows(i).Cells("ISO").Value
                                Else
                                    oConnData.ConnectionTypes(j).IsISOChecked = False
                                End If

                                Exit For
                            End If

                        Next

                    Else
                        ' New row: the same fields are copied into a fresh ConnectionType, and ISO
                        ' starts unchecked.
                        tempConnection = New ConnectionType

                        tempConnection.InternalName = DGVConnections.Rows(i).Cells("InternalName").Value
                        tempConnection.ConnectionTypeName = DGVConnections.Rows(i).Cells("ConnectionName").Value
                        tempConnection.ConnectionType = DGVConnections.Rows(i).Cells("Type").Value
                        tempConnection.Layer = DGVConnections.Rows(i).Cells("ConnectionLayer").Value

                        If DGVConnections.Rows(i).Cells("Color").Value.ToString = "BYLAYER" Then
                            tempConnection.ConnectionLineColor = "BYLAYER"
                        Else
                            tempColor = DGVConnections.Rows(i).Cells("Color").Value
                            tempConnection.ConnectionLineColor = ColorTranslator.ToOle(tempColor)
                        End If


                        Dim found As Boolean = False
                        Dim item As KeyValuePair(Of String, String)
                        For Each item In Me.LineTypDict
                            If item.Value = DGVConnections.Rows(i).Cells("ConnectionLineType").Value Then
                                tempConnection.LinePattern = item.Key
                                found = True
                                Exit For
                            End If
                        Next

                        ' Without a dictionary entry, the name is taken from the item text after
                        ' its last space. Example: "____  DASHED" gives "DASHED".
                        If Not found Then
                            tempConnection.LinePattern = (DGVConnections.Rows(i).Cells("ConnectionLineType").Value.ToString.Substring(DGVConnections.Rows(i).Cells("ConnectionLineType").Value.ToString.LastIndexOf(" ") + 1))
                        End If

                        If DGVConnections.Rows(i).Cells("ConnectionLineWeight").Value = "BYLAYER" Then
                            tempConnection.LineWeight = "ByLAYER"
                        Else
                            tempConnection.LineWeight = GetLineWeightFromDrpdown(DGVConnections.Rows(i).Cells("ConnectionLineWeight").Value)
                        End If

                        tempConnection.ApplicationID = DGVConnections.Rows(i).Cells("ConnectionLineWeight").Tag
                        ' The scale cell value is copied as it stands, with no range check.
                        tempConnection.LineTypeScale = DGVConnections.Rows(i).Cells("ConnectionScale").Value

                        tempConnection.IsISOChecked = False

                        oConnData.AddConnectionType(tempConnection)
                    End If

                Next


            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Check a layer and add it if not exist
    ''' </summary>
    Public Shared Function CheckLayer(ByVal acDoc As Document, ByVal LayerName As String, ByVal LayerColor As String, ByVal LayerWeight As String) As Boolean

        Dim LayerExists As Boolean = False


        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try

                ' PORT_SYM and DEFPOINTS are never created. Exit Function leaves before Commit, so
                ' the transaction ends uncommitted, and the function returns False because its
                ' return value was never set.
                If LayerName.ToUpperInvariant = "PORT_SYM" Or LayerName.ToUpperInvariant = "DEFPOINTS" Then
                    Exit Function
                End If


                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

                For Each acObjId As ObjectId In acLyrTbl

                    Dim acLyrTblRec As LayerTableRecord
                    acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
                    ' This name compare is exact, unlike the case-insensitive compares used
                    ' elsewhere in the class.
                    If acLyrTblRec.Name = LayerName Then


                        LayerExists = True
                        Exit For
                    End If

                Next

                'If Connection layers not exist then add it
                If LayerExists = False Then

                    ' The table is opened for write only when a layer has to be added.
                    acLyrTbl.UpgradeOpen()
                    Dim acLyrTblRec As LayerTableRecord
                    acLyrTblRec = New LayerTableRecord
                    acLyrTblRec.Name = LayerName

                    Dim acLyrColor As Color
                    ' A color other than BYLAYER is split into three bytes by GetRGB and set as a
                    ' true color. BYLAYER becomes a by-layer color.
                    If LayerColor.ToUpperInvariant <> "BYLAYER" Then

                        acLyrColor = Color.FromRgb(GetRGB(LayerColor, 1), GetRGB(LayerColor, 2), GetRGB(LayerColor, 3))
                    Else
                        'byLayer
                        acLyrColor = Color.FromColorIndex(ColorMethod.ByLayer, 255)

                    End If
                    acLyrTblRec.Color = acLyrColor


                    ' The weight text "9999" sets the layer to ByLayer. Any other value gives the
                    ' default line weight, not the stored number.
                    If LayerWeight.ToUpperInvariant <> "9999" Then
                        acLyrTblRec.LineWeight = LineWeight.ByLineWeightDefault
                    Else
                        acLyrTblRec.LineWeight = LineWeight.ByLayer
                    End If

                    ' The new record must be added to the table and registered with the
                    ' transaction before Commit, or it is not kept in the drawing.
                    acLyrTbl.Add(acLyrTblRec)
                    acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)
                End If
                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            End Try

        End Using

        ' True means the layer was already there. False means it was created now, was skipped, or
        ' creation failed.
        Return LayerExists
    End Function

    ''' <summary>
    ''' Returns byte Num of a color integer, where Num 1 is the lowest byte; Color.FromRgb takes
    ''' them as red, green and blue. Example: 16711680 gives 0, 0 and 255 for Num 1, 2 and 3, since
    ''' 16711680 \ 65536 is 255. Values of 16777216 or more are reduced by 16777216 until they fit.
    ''' The caller passes the color as a String, which is converted to Integer on the way in.
    ''' </summary>
    Private Shared Function GetRGB(ByRef RGBVal As Integer, ByRef Num As Short) As Integer
        If (Num > 0 And Num < 4 And RGBVal > -1 And RGBVal < (256 ^ 3)) Then
            Return (RGBVal \ (256 ^ (Num - 1))) And 255
        Else
            Return GetRGB(RGBVal - 16777216, Num)
        End If
    End Function

    ''' <summary>
    ''' Returns True when the drawing already has the line type or it was loaded now; only names
    ''' missing from the table are loaded. HyDrawiso.lin is tried first, and HyDraw.lin only if that
    ''' throws. If both fail, the exception reaches the outer handler and the result is False, which
    ''' callers treat as a missing pattern.
    ''' </summary>
    Private Function LoadLineType(ByVal LineTypeName As String, ByVal acDoc As Document) As Boolean

        ' Start a transaction and loads necessary LineType 
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try

                Dim acLineTypeTbl As LinetypeTable
                acLineTypeTbl = acTrans.GetObject(acDoc.Database.LinetypeTableId, OpenMode.ForRead)

                If Not acLineTypeTbl.Has(LineTypeName.ToUpperInvariant()) Then

                    Try
                        acDoc.Database.LoadLineTypeFile(LineTypeName.ToUpperInvariant(), "HyDrawiso.lin")
                    Catch
                        acDoc.Database.LoadLineTypeFile(LineTypeName.ToUpperInvariant(), "HyDraw.lin")
                    End Try

                End If

                acTrans.Commit()
                Return True
            Catch ex As System.Exception
                acTrans.Abort()
                Return False
            End Try
        End Using
    End Function

#Region "Reset connections lines"

    ''' <summary>
    ''' After confirmation, restores default line properties from the library data for the current
    ''' unit. UpdateConnectionLineAsperISO runs first, then GetConnectionTypes reads the rows. If
    ''' that read fails, otempdata stays Nothing and the grid is left unchanged.
    ''' </summary>
    Private Sub BtnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReset.Click

        If MsgBox(resManager.GetString("ThisWillRestoreAllTheDefaultLineProperties"), MsgBoxStyle.OkCancel, msgCaption) = MsgBoxResult.Ok Then

            Try

                Dim ogendata As New HyDrawCAD_DataInterface.HyDrawGenData

                ogendata.UpdateConnectionLineAsperISO()
                ogendata.Dispose()
                ogendata = Nothing

                Dim otempdata As DataTable = Nothing


                Dim ocondata As New HyDrawCAD_DataInterface.ConnectionLineData
                Try
                    ' Library table columns used below: 1 name, 2 layer, 3 color, 4 line pattern,
                    ' 5 weight, 6 ApplicationID, 7 whether the name is reset, 8 internal name.
                    If oImperial = True Then
                        otempdata = ocondata.GetConnectionTypes(EnumUnitType.Imperial)
                    Else
                        otempdata = ocondata.GetConnectionTypes(EnumUnitType.Metric)
                    End If

                Catch ex As Exception

                End Try
                ocondata.Dispose()
                ocondata = Nothing

                DGVConnections.ClearSelection()

                ' Collects connections whose pattern could not be loaded, keyed by connection name
                ' with the pattern as value, for the closing message. Add throws on a repeated
                ' name, and the outer handler then ends the reset at that row.
                Dim oLineTypedict As New Dictionary(Of String, String)

                Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument


                If Not otempdata Is Nothing Then

                    ' Runs before the loop, so the row indexes found by ExitsInDataGrid stay
                    ' valid. The grid then follows the library, so Save deletes again.
                    DeleteConnectionLines(otempdata)
                    Isloadcomplete = True


                    For i = 0 To otempdata.Rows.Count - 1
                        Dim k As Integer
                        ' A matched row is updated in place at index k. A library row with no grid
                        ' row is added as a new row in the Else branch.
                        If ExitsInDataGrid(otempdata.Rows(i)(8).ToString, k) Then
                            Dim n As String = otempdata.Rows(i)(8).ToString
                            If n.ToUpperInvariant = "PRESSURE" Or n.ToUpperInvariant = "DRAIN" Or n.ToUpperInvariant = "TANK" Or n.ToUpperInvariant = "PILOT" Or n.ToUpperInvariant = "SUCTION" Or n.ToUpperInvariant = "WORKING" Then
                                ' A checked ISO row keeps its ISO settings. Only the ApplicationID
                                ' and, when column 7 is True, the name are refreshed.
                                If DGVConnections.Rows(k).Cells("ISO").Value = True Then


                                    DGVConnections.Rows(k).Cells("ConnectionLineWeight").Tag = otempdata.Rows(i)(6)
                                    If otempdata.Rows(i)(7) = True Then

                                        DGVConnections.Rows(k).Cells("ConnectionName").Value = otempdata.Rows(i)(1)
                                    End If


                                Else

                                    ' A DBNull layer leaves the layer cell untouched. Otherwise
                                    ' the layer is created if missing and added to the list before
                                    ' it is set as the cell value.
                                    If Not IsDBNull(otempdata.Rows(i)(2)) Then

                                        If Not CheckLayer(acDoc, otempdata.Rows(i)(2), otempdata.Rows(i)(3), otempdata.Rows(i)(5)) Then


                                            If Not ConnectionLayer.Items.Contains(otempdata.Rows(i)(2)) Then
                                                ConnectionLayer.Items.Add(otempdata.Rows(i)(2))
                                            End If
                                        Else
                                            If Not ConnectionLayer.Items.Contains(otempdata.Rows(i)(2)) Then
                                                ConnectionLayer.Items.Add(otempdata.Rows(i)(2))
                                            End If
                                        End If

                                        DGVConnections.Rows(k).Cells("ConnectionLayer").Value = otempdata.Rows(i)(2)
                                    End If

                                    ' 9999 in the weight column shows BYLAYER. Other numbers are
                                    ' matched in the table for the current unit: metric when
                                    ' oImperial is False, imperial otherwise.
                                    If otempdata.Rows(i)(5) = 9999 Then
                                        DGVConnections.Rows(k).Cells("ConnectionLineWeight").Value = "BYLAYER"
                                    Else
                                        DGVConnections.Rows(k).Cells("ConnectionLineWeight").Value = GetLineWeightIndex(CStr(otempdata.Rows(i)(5)), Not oImperial)
                                    End If


                                    DGVConnections.Rows(k).Cells("ConnectionLineWeight").Tag = otempdata.Rows(i)(6)


                                    ' The Type cell is replaced with a fresh cell of the right
                                    ' kind. ID 3 gets a read-only Electrical text cell; any other
                                    ' ID gets a buttonless combo reset to Pressure. Cell kind and
                                    ' Tag are changed together, because
                                    ' DGVConnections_SelectionChanged casts the cell based on its
                                    ' Tag.
                                    If otempdata.Rows(i)(6) = 1 Then

                                        DGVConnections.Rows(k).Cells("Type") = New DataGridViewComboBoxCell

                                        Dim CBC = CType(DGVConnections.Rows(k).Cells("Type"), DataGridViewComboBoxCell)
                                        CBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                                        AddConnectionTypeDGV()
                                        DGVConnections.Rows(k).Cells("Type").Value = resManager.GetString("Pressure")
                                        DGVConnections.Rows(k).Cells("Type").Tag = "Hydraulic"
                                        DGVConnections.Rows(k).Cells("Type").ReadOnly = False

                                    ElseIf otempdata.Rows(i)(6) = 3 Then
                                        DGVConnections.Rows(k).Cells("Type") = New DataGridViewTextBoxCell
                                        DGVConnections.Rows(k).Cells("Type").Value = resManager.GetString("Electrical")
                                        DGVConnections.Rows(k).Cells("Type").ReadOnly = True
                                        DGVConnections.Rows(k).Cells("Type").Tag = "Electrical"
                                    Else
                                        DGVConnections.Rows(k).Cells("Type") = New DataGridViewComboBoxCell

                                        Dim CBC = CType(DGVConnections.Rows(k).Cells("Type"), DataGridViewComboBoxCell)
                                        CBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing


                                        AddConnectionTypeDGV()
                                        DGVConnections.Rows(k).Cells("Type").Value = resManager.GetString("Pressure")
                                        DGVConnections.Rows(k).Cells("Type").Tag = "Hydraulic"
                                        DGVConnections.Rows(k).Cells("Type").ReadOnly = False
                                    End If

                                    ' BYBLOCK is shown as BYLAYER too. Any other value is parsed
                                    ' as an OLE color integer.
                                    If otempdata.Rows(i)(3).ToString.ToUpperInvariant = "BYLAYER" Or otempdata.Rows(i)(3) = "BYBLOCK" Then
                                        DGVConnections.Rows(k).Cells("Color").Value = "BYLAYER"
                                    Else
                                        DGVConnections.Rows(k).Cells("Color").Value = ColorTranslator.FromOle(Integer.Parse(otempdata.Rows(i)(3)))
                                    End If

                                    If otempdata.Rows(i)(7) = True Then
                                        DGVConnections.Rows(k).Cells("ConnectionName").Value = otempdata.Rows(i)(1)
                                    End If

                                    ' A pattern that loads is shown through its LineTypDict text.
                                    ' One that fails leaves the cell as it was and is recorded for
                                    ' the message.
                                    If LoadLineType(otempdata.Rows(i)(4).ToString.ToUpperInvariant(), Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument) Then

                                        If LineTypDict.ContainsKey(otempdata.Rows(i)(4).ToString.ToUpperInvariant()) Then
                                            DGVConnections.Rows(k).Cells("ConnectionLineType").Value = LineTypDict(otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                                        Else
                                            ' A loaded pattern not in LineTypDict is listed by its
                                            ' bare name and recorded in LineTypDict, so Save can map it back.
                                            LineTypDict.Add(otempdata.Rows(i)(4).ToString.ToUpperInvariant(), otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                                            ConnectionLineType.Items.Insert(ConnectionLineType.Items.Count - 1, otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                                            DGVConnections.Rows(k).Cells("ConnectionLineType").Value = otempdata.Rows(i)(4).ToString.ToUpperInvariant()
                                        End If

                                    Else
                                        oLineTypedict.Add(otempdata.Rows(i)(1), otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                                    End If

                                End If

                            Else

                                ' Rows outside the six ISO names always get the full reset, the
                                ' same as an unchecked ISO row above.
                                If Not IsDBNull(otempdata.Rows(i)(2)) Then

                                    If Not CheckLayer(acDoc, otempdata.Rows(i)(2), otempdata.Rows(i)(3), otempdata.Rows(i)(5)) Then


                                        If Not ConnectionLayer.Items.Contains(otempdata.Rows(i)(2)) Then
                                            ConnectionLayer.Items.Add(otempdata.Rows(i)(2))
                                        End If
                                    Else
                                        If Not ConnectionLayer.Items.Contains(otempdata.Rows(i)(2)) Then
                                            ConnectionLayer.Items.Add(otempdata.Rows(i)(2))
                                        End If
                                    End If

                                    DGVConnections.Rows(k).Cells("ConnectionLayer").Value = otempdata.Rows(i)(2)
                                End If

                                If otempdata.Rows(i)(5) = 9999 Then
                                    DGVConnections.Rows(k).Cells("ConnectionLineWeight").Value = "BYLAYER"
                                Else
                                    DGVConnections.Rows(k).Cells("ConnectionLineWeight").Value = GetLineWeightIndex(CStr(otempdata.Rows(i)(5)), Not oImperial)
                                End If

                                DGVConnections.Rows(k).Cells("ConnectionLineWeight").Tag = otempdata.Rows(i)(6)


                                If otempdata.Rows(i)(6) = 1 Then


                                    DGVConnections.Rows(k).Cells("Type") = New DataGridViewComboBoxCell

                                    Dim CBC = CType(DGVConnections.Rows(k).Cells("Type"), DataGridViewComboBoxCell)
                                    CBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                                    AddConnectionTypeDGV()
                                    DGVConnections.Rows(k).Cells("Type").Value = resManager.GetString("Pressure")
                                    DGVConnections.Rows(k).Cells("Type").Tag = "Hydraulic"
                                    DGVConnections.Rows(k).Cells("Type").ReadOnly = False


                                ElseIf otempdata.Rows(i)(6) = 3 Then
                                    DGVConnections.Rows(k).Cells("Type") = New DataGridViewTextBoxCell

                                    DGVConnections.Rows(k).Cells("Type").Value = resManager.GetString("Electrical")
                                    DGVConnections.Rows(k).Cells("Type").ReadOnly = True
                                    DGVConnections.Rows(k).Cells("Type").Tag = "Electrical"
                                Else
                                    DGVConnections.Rows(k).Cells("Type") = New DataGridViewComboBoxCell

                                    Dim CBC = CType(DGVConnections.Rows(k).Cells("Type"), DataGridViewComboBoxCell)
                                    CBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                                    AddConnectionTypeDGV()
                                    DGVConnections.Rows(k).Cells("Type").Value = resManager.GetString("Pressure")
                                    DGVConnections.Rows(k).Cells("Type").Tag = "Hydraulic"
                                    DGVConnections.Rows(k).Cells("Type").ReadOnly = False
                                End If

                                If otempdata.Rows(i)(3).ToString.ToUpperInvariant = "BYLAYER" Or otempdata.Rows(i)(3) = "BYBLOCK" Then
                                    DGVConnections.Rows(k).Cells("Color").Value = "BYLAYER"
                                Else
                                    DGVConnections.Rows(k).Cells("Color").Value = ColorTranslator.FromOle(Integer.Parse(otempdata.Rows(i)(3)))
                                End If

                                If otempdata.Rows(i)(7) = True Then
                                    DGVConnections.Rows(k).Cells("ConnectionName").Value = otempdata.Rows(i)(1)
                                End If


                                If LoadLineType(otempdata.Rows(i)(4).ToString.ToUpperInvariant(), Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument) Then

                                    If LineTypDict.ContainsKey(otempdata.Rows(i)(4).ToString.ToUpperInvariant()) Then
                                        DGVConnections.Rows(k).Cells("ConnectionLineType").Value = LineTypDict(otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                                    Else
                                        LineTypDict.Add(otempdata.Rows(i)(4).ToString.ToUpperInvariant(), otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                                        ConnectionLineType.Items.Insert(ConnectionLineType.Items.Count - 1, otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                                        DGVConnections.Rows(k).Cells("ConnectionLineType").Value = otempdata.Rows(i)(4).ToString.ToUpperInvariant()
                                    End If

                                Else
                                    oLineTypedict.Add(otempdata.Rows(i)(1), otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                                End If

                            End If

                        Else

                            ' New row for a library entry. The scale starts at 1, and a layer not
                            ' in the list falls back to the first layer item. A pattern that
                            ' cannot be loaded shows the first line type, and the ISO cell becomes
                            ' an empty read-only text cell.
                            k = DGVConnections.Rows.Add

                            DGVConnections.Rows(k).Cells("InternalName").Value = otempdata.Rows(i)(8).ToString
                            DGVConnections.Rows(k).Cells("ConnectionName").Value = otempdata.Rows(i)(1)


                            If Not IsDBNull(otempdata.Rows(i)(2)) Then


                                If Not CheckLayer(acDoc, otempdata.Rows(i)(2), otempdata.Rows(i)(3), otempdata.Rows(i)(5)) Then

                                    If Not ConnectionLayer.Items.Contains(otempdata.Rows(i)(2)) Then
                                        ConnectionLayer.Items.Add(otempdata.Rows(i)(2))
                                    End If
                                End If


                                ' When CheckLayer finds the layer already present it is not added
                                ' here, so a hidden or excluded layer falls back to the first list
                                ' item.
                                If (ConnectionLayer.Items.Contains(otempdata.Rows(i)(2))) Then
                                    DGVConnections.Rows(k).Cells("ConnectionLayer").Value = otempdata.Rows(i)(2)

                                Else
                                    DGVConnections.Rows(k).Cells("ConnectionLayer").Value = ConnectionLayer.Items(0)

                                End If
                            End If

                            If otempdata.Rows(i)(3).ToString.ToUpperInvariant = "BYLAYER" Or otempdata.Rows(i)(3) = "BYBLOCK" Then
                                DGVConnections.Rows(k).Cells("Color").Value = "BYLAYER"
                            Else
                                DGVConnections.Rows(k).Cells("Color").Value = ColorTranslator.FromOle(Integer.Parse(otempdata.Rows(i)(3)))
                            End If

                            DGVConnections.Rows(k).Cells("ConnectionScale").Value = 1

                            If otempdata.Rows(i)(5) = 9999 Then
                                DGVConnections.Rows(k).Cells("ConnectionLineWeight").Value = "BYLAYER"
                            Else
                                DGVConnections.Rows(k).Cells("ConnectionLineWeight").Value = GetLineWeightIndex(CStr(otempdata.Rows(i)(5)), Not oImperial)
                            End If

                            DGVConnections.Rows(k).Cells("ConnectionLineWeight").Tag = otempdata.Rows(i)(6)

                            If LoadLineType(otempdata.Rows(i)(4).ToString.ToUpperInvariant(), Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument) Then

                                If LineTypDict.ContainsKey(otempdata.Rows(i)(4).ToString.ToUpperInvariant()) Then
                                    DGVConnections.Rows(k).Cells("ConnectionLineType").Value = LineTypDict(otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                                Else
                                    LineTypDict.Add(otempdata.Rows(i)(4).ToString.ToUpperInvariant(), otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                                    ConnectionLineType.Items.Insert(ConnectionLineType.Items.Count - 1, otempdata.Rows(i)(4).ToString.ToUpperInvariant())

                                    DGVConnections.Rows(k).Cells("ConnectionLineType").Value = otempdata.Rows(i)(4).ToString.ToUpperInvariant()
                                End If

                            Else
                                DGVConnections.Rows(k).Cells("ConnectionLineType").Value = ConnectionLineType.Items(0)

                                oLineTypedict.Add(otempdata.Rows(i)(1).ToString, otempdata.Rows(i)(4).ToString.ToUpperInvariant())
                            End If

                            If otempdata.Rows(i)(6) = 1 Then

                                DGVConnections.Rows(k).Cells("Type") = New DataGridViewComboBoxCell

                                Dim CBC = CType(DGVConnections.Rows(k).Cells("Type"), DataGridViewComboBoxCell)
                                CBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                                AddConnectionTypeDGV()
                                DGVConnections.Rows(k).Cells("Type").Value = resManager.GetString("Pressure")
                                DGVConnections.Rows(k).Cells("Type").Tag = "Hydraulic"
                                DGVConnections.Rows(k).Cells("Type").ReadOnly = False


                            ElseIf otempdata.Rows(i)(6) = 3 Then
                                DGVConnections.Rows(k).Cells("Type") = New DataGridViewTextBoxCell

                                DGVConnections.Rows(k).Cells("Type").Value = resManager.GetString("Electrical")
                                DGVConnections.Rows(k).Cells("Type").ReadOnly = True
                                DGVConnections.Rows(k).Cells("Type").Tag = "Electrical"
                            Else

                                DGVConnections.Rows(k).Cells("Type") = New DataGridViewComboBoxCell

                                Dim CBC = CType(DGVConnections.Rows(k).Cells("Type"), DataGridViewComboBoxCell)
                                CBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                                AddConnectionTypeDGV()
                                DGVConnections.Rows(k).Cells("Type").Value = resManager.GetString("Pressure")
                                DGVConnections.Rows(k).Cells("Type").Tag = "Hydraulic"
                                DGVConnections.Rows(k).Cells("Type").ReadOnly = False
                            End If


                            Dim txt As New DataGridViewTextBoxCell
                            txt.Value = ""
                            DGVConnections.Rows(k).Cells("ISO") = txt
                            DGVConnections.Rows(k).Cells("ISO").ReadOnly = True

                        End If

                    Next
                End If

                ' The message lists each missing pattern once, then the connection names, with the
                ' resource And text before the last name. Example: names Pressure, Drain and Pilot
                ' give "'Pressure,Drain", then a space, the And text and "Pilot", then a closing
                ' quote.
                If oLineTypedict.Count > 0 Then

                    Dim msg As String = resManager.GetString("FollowingLineTypesAreNotExist")
                    Dim lnn As String


                    For Each item As String In oLineTypedict.Values.Distinct
                        ' lnn starts as Nothing, which VB treats as equal to String.Empty, so the
                        ' first pattern opens the quote.
                        If lnn = String.Empty Then

                            lnn = "'" & item

                        Else
                            lnn = lnn & "," & item
                        End If

                    Next
                    lnn = lnn & "'"

                    Dim lty As String

                    For i As Integer = 0 To oLineTypedict.Keys.Count - 1


                        ' With a single name only the first branch runs, giving "'Pressure'" after
                        ' the closing quote is added.
                        If i = 0 Then
                            lty = "'" & oLineTypedict.Keys.ElementAtOrDefault(i)
                        ElseIf (i = oLineTypedict.Count - 1) Then
                            lty = lty & " " & resManager.GetString("And") & oLineTypedict.Keys.ElementAtOrDefault(i)

                        Else
                            lty = lty & "," & oLineTypedict.Keys.ElementAtOrDefault(i)

                        End If

                    Next
                    lty = lty & "'"

                    MsgBox(msg & Environment.NewLine & lnn & " " & resManager.GetString("ForConnectionLine") & Environment.NewLine & lty & ".")

                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
#End Region

    Private Function GetColorByLayer(ByVal LayerName As String) As Integer
        Dim layColor As System.Drawing.Color
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try

                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
                For Each acObjId As ObjectId In acLyrTbl
                    Dim acLyrTblRec As LayerTableRecord

                    acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
                    If acLyrTblRec.Name.ToUpperInvariant = LayerName.ToUpperInvariant Then
                        layColor = acLyrTblRec.Color.ColorValue
                        Exit For

                    End If
                Next
                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            End Try
        End Using
        Return ColorTranslator.ToOle(layColor)
    End Function

    ''' <summary>
    ''' Returns the position of a suffixed weight text in the table for the named unit. "MM" in any
    ''' case selects metric; any other text selects imperial. Unmatched text, including BYLAYER,
    ''' returns 0. Example: "0.005 inch" with "inch" returns 4.
    ''' </summary>
    Private Function GetLineWeightIndex(ByVal value As String, ByVal oUnitText As String) As Integer

        If oUnitText.ToUpperInvariant = "MM" Then

            For i As Integer = 0 To LineWeightMetric.Length - 1

                If value.Equals(LineWeightMetricWithMM(i)) Then
                    Return i
                End If
            Next
            Return 0
        Else

            For i As Integer = 0 To LineWeightImperial.Length - 1

                If value.Equals(LineWeightImperialwithINCH(i)) Then
                    Return i
                End If
            Next
            Return 0
        End If

    End Function

    ''' <summary>
    ''' The reverse of the overload above: returns the suffixed text at the index. The index must be
    ''' 0 to 24, or the array access throws.
    ''' </summary>
    Private Function GetLineWeightByIndex(ByVal index As Integer, ByVal oUnitText As String) As String

        If oUnitText.ToUpperInvariant = "MM" Then

            Return LineWeightMetricWithMM(index)
        Else
            Return LineWeightImperialwithINCH(index)
        End If


    End Function

    ''' <summary>
    ''' Returns list item text, not a number. The stored value is parsed and compared as a Double
    ''' with each table entry from index 1 on; BYLAYER is skipped because it would not parse.
    ''' Example: "0.2" equals 0.20 at index 7 and returns item 7 of the current list. Unmatched
    ''' numbers return item 1, the 0.00 entry. The list must already be filled.
    ''' </summary>
    Private Function GetLineWeightIndex(ByVal value As String, Optional ByVal isMetric As Boolean = True) As String
        If isMetric Then
            For i As Integer = 1 To LineWeightMetric.Length - 1

                If (CDbl(value)).Equals(CDbl(LineWeightMetric(i))) Then
                    Return ConnectionLineWeight.Items(i)
                End If

            Next
            Return ConnectionLineWeight.Items(1)
        Else

            For i As Integer = 1 To LineWeightImperial.Length - 1

                If (CDbl(value)).Equals(CDbl(LineWeightImperial(i))) Then
                    Return ConnectionLineWeight.Items(i)
                End If
            Next
            Return ConnectionLineWeight.Items(1)
        End If
    End Function
    Private Function GetLineWeight(ByVal value As Double) As String
        value = Math.Round(value, 3)

        Dim index As Integer = 0

        If oImperial = False Then
            For i As Integer = 1 To LineWeightMetric.Length - 1

                If CDbl(value).Equals(CDbl(LineWeightMetric(i))) Then
                    index = i
                    Return ConnectionLineWeight.Items(index)
                End If
            Next
        Else
            For i As Integer = 1 To LineWeightImperial.Length - 1

                If CDbl(value).Equals(CDbl(LineWeightImperial(i))) Then
                    index = i
                    Return ConnectionLineWeight.Items(index)

                End If
            Next

        End If

        Return ConnectionLineWeight.Items(index)
    End Function

    ''' <summary>
    ''' Turns the shown weight text back into the saved number. The text's index in the current
    ''' unit's suffixed table picks the LineWeightMetric entry at that index. Unmatched text returns
    ''' 0.00. Callers handle BYLAYER first, because index 0 would not parse as a number.
    ''' </summary>
    Private Function GetLineWeightFromDrpdown(ByVal value As String) As Double

        If oImperial = False Then
            For i As Integer = 0 To LineWeightMetricWithMM.Length - 1

                If value.Equals(LineWeightMetricWithMM(i)) Then
                    Return CDbl(LineWeightMetric(i))
                End If
            Next
            Return CDbl(LineWeightMetric(1))
        Else
            For i As Integer = 0 To LineWeightImperialwithINCH.Length - 1

                If value.Equals(LineWeightImperialwithINCH(i)) Then
                    Return CDbl(LineWeightMetric(i))
                End If
            Next
            Return CDbl(LineWeightMetric(1))
        End If
    End Function

    ''' <summary>
    ''' Sets the Unit Type Metric or Imperial
    ''' </summary>
    ''' <value>True Or False</value> 
    Public WriteOnly Property ImperialUnit() As Boolean
        Set(ByVal value As Boolean)
            ' Sets only the unit fields. The grid changes when LoadConnectionLines or
            ' UpdateConnectionLines runs afterwards.
            oImperial = value
            If oImperial = False Then
                oUnit = "mm"
            Else
                oUnit = "inch"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Handles value changes in grid column 8, read here as the ISO check box. Checking it for one
    ''' of the six ISO names sets that name's ISO layer, sets line type, color and weight to
    ''' BYLAYER, and locks the row. Unchecking unlocks the property cells but keeps name and type
    ''' locked. Errors, such as a row whose ISO cell is a text cell, are absorbed.
    ''' </summary>
    Private Sub DGVConnections_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVConnections.CellValueChanged
        Try
            If DGVConnections.Rows.Count > 0 Then

                ' RowIndex is -1 for a header change, which is skipped.
                If e.ColumnIndex = 8 And e.RowIndex <> -1 Then

                    Dim ocell As DataGridViewCheckBoxCell = DGVConnections.Rows(e.RowIndex).Cells("ISO")

                    Dim isCheckiso As Boolean = ocell.Value


                    If isCheckiso Then

                        Dim internalName As String = DGVConnections.Rows(e.RowIndex).Cells("InternalName").Value

                        If internalName.ToUpperInvariant = "PRESSURE" Or internalName.ToUpperInvariant = "DRAIN" Or internalName.ToUpperInvariant = "TANK" Or internalName.ToUpperInvariant = "PILOT" Or internalName.ToUpperInvariant = "SUCTION" Or internalName.ToUpperInvariant = "WORKING" Then
                            If internalName.ToUpperInvariant = "PRESSURE" Then
                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionLayer").Value = "ISO_LIN_PRE"
                            ElseIf internalName.ToUpperInvariant = "DRAIN" Then
                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionLayer").Value = "ISO_LIN_DRA"

                            ElseIf internalName.ToUpperInvariant = "TANK" Then
                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionLayer").Value = "ISO_LIN_RES"

                            ElseIf internalName.ToUpperInvariant = "PILOT" Then
                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionLayer").Value = "ISO_LIN_CON"

                            ElseIf internalName.ToUpperInvariant = "SUCTION" Then
                                ' TANK and SUCTION both get ISO_LIN_RES.
                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionLayer").Value = "ISO_LIN_RES"
                            ElseIf internalName.ToUpperInvariant = "WORKING" Then
                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionLayer").Value = "ISO_LIN_WOR"

                            End If

                            ' Uses the BYLAYER display text, which PopulateLayerAndLineType puts
                            ' in LineTypDict when the drawing has that line type. If it is absent,
                            ' the lookup throws and the handler absorbs it.
                            DGVConnections.Rows(e.RowIndex).Cells("ConnectionLineType").Value = LineTypDict("BYLAYER")
                            DGVConnections.Rows(e.RowIndex).Cells("Color").Value = "BYLAYER"
                            DGVConnections.Rows(e.RowIndex).Cells("ConnectionLineWeight").Value = "BYLAYER"


                            DGVConnections.Rows(e.RowIndex).Cells("ConnectionName").ReadOnly = True
                            DGVConnections.Rows(e.RowIndex).Cells("ConnectionLineType").ReadOnly = True
                            DGVConnections.Rows(e.RowIndex).Cells("ConnectionLineWeight").ReadOnly = True
                            DGVConnections.Rows(e.RowIndex).Cells("ConnectionScale").ReadOnly = True
                            DGVConnections.Rows(e.RowIndex).Cells("Color").ReadOnly = True
                            DGVConnections.Rows(e.RowIndex).Cells("ConnectionLayer").ReadOnly = True

                            DGVConnections.Rows(e.RowIndex).Cells("Type").ReadOnly = True
                        End If
                    Else

                        If Not isCheckiso Then
                            Dim internalName As String = DGVConnections.Rows(e.RowIndex).Cells("InternalName").Value


                            If internalName.ToUpperInvariant = "PRESSURE" Or internalName.ToUpperInvariant = "DRAIN" Or internalName.ToUpperInvariant = "TANK" Or internalName.ToUpperInvariant = "PILOT" Or internalName.ToUpperInvariant = "SUCTION" Or internalName.ToUpperInvariant = "WORKING" Then
                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionName").ReadOnly = True
                                DGVConnections.Rows(e.RowIndex).Cells("Type").ReadOnly = True

                                ' Only the property cells are unlocked; the values set while
                                ' checked stay until the user edits them.
                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionLineType").ReadOnly = False

                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionLineWeight").ReadOnly = False
                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionScale").ReadOnly = False
                                DGVConnections.Rows(e.RowIndex).Cells("Color").ReadOnly = False
                                DGVConnections.Rows(e.RowIndex).Cells("ConnectionLayer").ReadOnly = False

                            End If
                        End If

                    End If
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows drop-down buttons on the current row's combo cells and hides them on every other row.
    ''' The Type cell is cast according to its Tag: Electrical means a text cell, which is kept
    ''' read-only; any other tag is treated as a combo cell.
    ''' </summary>
    Private Sub DGVConnections_SelectionChanged(sender As Object, e As System.EventArgs) Handles DGVConnections.SelectionChanged
        If DGVConnections.RowCount > 0 Then
            Dim myRow As DataGridViewRow
            myRow = DGVConnections.CurrentRow
            For Each row As DataGridViewRow In DGVConnections.Rows
                If (row.Index = (DGVConnections.CurrentRow.Index)) Then
                    Dim eCBC = CType(row.Cells("ConnectionLineWeight"), DataGridViewComboBoxCell)
                    eCBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton

                    eCBC = CType(row.Cells("ConnectionLayer"), DataGridViewComboBoxCell)
                    eCBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton

                    eCBC = CType(row.Cells("ConnectionLineType"), DataGridViewComboBoxCell)
                    eCBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton

                    If row.Cells("Type").Tag = "Electrical" Then
                        Dim txt As DataGridViewTextBoxCell = CType(row.Cells("Type"), DataGridViewTextBoxCell)
                        txt.ReadOnly = True
                    Else
                        eCBC = CType(row.Cells("Type"), DataGridViewComboBoxCell)
                        eCBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                    End If
                Else

                    Dim eCBC = CType(row.Cells("ConnectionLineWeight"), DataGridViewComboBoxCell)
                    eCBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                    eCBC = CType(row.Cells("ConnectionLayer"), DataGridViewComboBoxCell)
                    eCBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                    eCBC = CType(row.Cells("ConnectionLineType"), DataGridViewComboBoxCell)
                    eCBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                    If row.Cells("Type").Tag = "Electrical" Then
                        Dim txt As DataGridViewTextBoxCell = CType(row.Cells("Type"), DataGridViewTextBoxCell)
                        txt.ReadOnly = True
                    Else
                        eCBC = CType(row.Cells("Type"), DataGridViewComboBoxCell)
                        eCBC.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    End If
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' DropDownList stops free text in combo editors, so a cell can only take an item from its
    ''' list. Column index 2 is the line type column that AddColorColumn inserted.
    ''' </summary>
    Private Sub DGVConnections_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DGVConnections.EditingControlShowing
        If TypeOf e.Control Is ComboBox Then
            Dim ocombo As ComboBox = CType(e.Control, ComboBox)
            ocombo.DropDownStyle = ComboBoxStyle.DropDownList
            If DGVConnections.CurrentCell.ColumnIndex = 2 Then
                Dim lineTypeCombo As ComboBox = CType(e.Control, ComboBox)
                ' The grid reuses its editing control, so the handler is removed before it is
                ' added, which keeps it attached only once.
                RemoveHandler lineTypeCombo.SelectionChangeCommitted, AddressOf ComboBox_SelectionChangeCommitted
                AddHandler lineTypeCombo.SelectionChangeCommitted, AddressOf ComboBox_SelectionChangeCommitted
                ocombo.ItemHeight *= 2
            End If

            ocombo = Nothing

        End If


    End Sub

    ''' <summary>
    ''' Acts on a committed choice in the line type editor, but only when it is the Others item.
    ''' That opens the line type dialog, and on OK the chosen line type is shown in the combo. A
    ''' known name selects its existing item and ByBlock selects the first item. Any other name gets
    ''' a preview, is added to the column list, the open editor and LineTypDict, and is selected.
    ''' Cancel leaves the combo on Others.
    ''' </summary>
    Private Sub ComboBox_SelectionChangeCommitted(sender As Object, e As System.EventArgs)

        Dim fnt As New Font("Microsoft Sans Serif", 8.25F)
        Dim Line As String = "_______"
        Dim FontWidth As Size = TextRenderer.MeasureText(Line, fnt)
        Dim txtWidth As New Size

        Dim combo As ComboBox
        combo = CType(sender, ComboBox)

        If combo.SelectedItem.ToString = resManager.GetString("Others") Then

            Dim oLinedia As New Autodesk.AutoCAD.Windows.LinetypeDialog
            Dim result As DialogResult = oLinedia.ShowDialog
            If result = System.Windows.Forms.DialogResult.OK Then

                Dim selectedLinePattern = oLinedia.Linetype

                Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim acCurDb As Database = acDoc.Database

                ' Start a transaction
                Using acTrans As OpenCloseTransaction = acCurDb.TransactionManager.StartOpenCloseTransaction()
                    Try

                        acLineTypeTblRec = acTrans.GetObject(selectedLinePattern, OpenMode.ForRead)

                        If LineTypDict.ContainsKey(acLineTypeTblRec.Name.ToUpperInvariant()) Then

                            combo.SelectedItem = LineTypDict(acLineTypeTblRec.Name.ToUpperInvariant())

                        ElseIf acLineTypeTblRec.Name.ToUpperInvariant = "BYBLOCK" Then

                            combo.SelectedIndex = 0

                        Else

                            Dim i As Integer = acLineTypeTblRec.Comments.Length - 1
                            Dim txt As String = String.Empty

                            While txtWidth.Width <= FontWidth.Width AndAlso i >= 0

                                txt = CStr(acLineTypeTblRec.Comments.Chars(i)) & txt
                                i = i - 1
                                txtWidth = TextRenderer.MeasureText(txt, fnt)

                            End While

                            ConnectionLineType.Items.Insert(ConnectionLineType.Items.Count - 1, txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant)
                            ' After the column insert its count is one higher, so Count - 2 is the
                            ' slot just before Others. The same index is used for the editor's own
                            ' list and for the selection.
                            combo.Items.Insert(ConnectionLineType.Items.Count - 2, txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant)
                            LineTypDict.Add(acLineTypeTblRec.Name.ToUpperInvariant(), txt & "  " & acLineTypeTblRec.Name.ToUpperInvariant())
                            combo.SelectedIndex = ConnectionLineType.Items.Count - 2
                        End If

                        acTrans.Commit()
                    Catch ex As Exception

                        acTrans.Abort()

                    End Try
                End Using


            ElseIf result = System.Windows.Forms.DialogResult.Cancel Then


            End If
        End If
        fnt.Dispose()

    End Sub

    ''' <summary>
    ''' Handling the event and setting Cancel stops the grid from showing its default error dialog.
    ''' This happens, for example, when a cell value is not among its combo items, such as a type
    ''' text missing from the Type list.
    ''' </summary>
    Private Sub DGVConnections_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGVConnections.DataError

        e.Cancel = True
    End Sub

#End Region

End Class
