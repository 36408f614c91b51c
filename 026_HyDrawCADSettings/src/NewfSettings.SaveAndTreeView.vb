' Copies the values shown on the settings form's tab controls into the shared settings objects,
' and builds the two navigation trees that choose which tab control is displayed. Each Save
' routine reads one user control and assigns its values to oConfig, oUtility, dispSettings or a
' writer supplied by the control. Combo-box text is matched against localized resManager strings
' to choose enum values. Each routine wraps its body in a Try whose Catch does nothing, so an
' exception ends the routine quietly: earlier assignments stay and later ones are skipped.
' PopulateTreeView gives every node a Tag equal to its key, and the AfterSelect handlers pass that
' Tag to DisplaySelectedControl.
Imports HyDrawCAD2021_Utility
Imports HyDrawSystem
Imports RenneRen

Partial Public Class NewfSettings
    Inherits System.Windows.Forms.Form

#Region "ItemID"
    ''' <summary>
    ''' Saves the item id settings.
    ''' </summary>
    Private Sub SaveItemIDTabSettings()
        ' An exception anywhere below ends the routine with no message, so every setting after the
        ' failing line keeps its previous value.
        Try
            ' The naming preference is fixed to left-to-right on every save, whatever the tab
            ' shows.
            oConfig.NamingPreference = Settings.EnumNamingPreference.kLeftToRight
            ' The two grouping flags cleared in this branch are assigned again from their check
            ' boxes just after the If block, whichever naming style is chosen.
            If ItemIDCtl1.OptionNameStyleISO.Checked = True Then
                oConfig.NamingStyle = Settings.EnumNamingStyle.kISOStyle
                oConfig.CompGroupIdenticalItems = False
                oConfig.GroupByComponentCode = False
            ElseIf ItemIDCtl1.OptionNameStyleSequential.Checked = True Then
                ' The Tag string on the sequential radio button selects one of the five sequential
                ' styles. A Tag matching none of them, or neither radio button being checked,
                ' leaves NamingStyle at its earlier value.
                If ItemIDCtl1.OptionNameStyleSequential.Tag = "kOption0" Then '17-0923 for tag SequetialEach Component Type
                    oConfig.NamingStyle = Settings.EnumNamingStyle.kOption0
                ElseIf ItemIDCtl1.OptionNameStyleSequential.Tag = "kOption1" Then '17-0923 for tag SequetialCommonforAllComponent
                    oConfig.NamingStyle = Settings.EnumNamingStyle.kOption1
                ElseIf ItemIDCtl1.OptionNameStyleSequential.Tag = "kOption2" Then 'aded for tag SequetialComponentGroup
                    oConfig.NamingStyle = Settings.EnumNamingStyle.kOption2
                ElseIf ItemIDCtl1.OptionNameStyleSequential.Tag = "kOption3" Then 'aded for tag SequetialCustomGroup
                    oConfig.NamingStyle = Settings.EnumNamingStyle.kOption3
                ElseIf ItemIDCtl1.OptionNameStyleSequential.Tag = "kOptionSequential" Then 'aded for tag Sequetial
                    oConfig.NamingStyle = Settings.EnumNamingStyle.kOptionSequential
                End If
            End If
            ' These two flags always come from the check boxes, so for ISO style they end up as
            ' the boxes show, not False.
            oConfig.CompGroupIdenticalItems = ItemIDCtl1.chkCompIdenticalGrouping.Checked
            oConfig.GroupByComponentCode = ItemIDCtl1.ChkComponentCode.Checked
            ' The start text is stored exactly as typed, with no trimming or numeric check.
            oConfig.CompItemIDStartWith = ItemIDCtl1.TxtCompItemID.Text
            ' Only two stacking directions exist, so anything other than a checked horizontal
            ' radio button, including neither being checked, saves as vertical.
            If ItemIDCtl1.RadAccIDH.Checked = True Then
                oConfig.AutoStackAccID = Settings.EnumAutoStackAccessoryID.kHorizontal
            Else
                oConfig.AutoStackAccID = Settings.EnumAutoStackAccessoryID.kVertical
            End If
            ' The separator text is compared with the localized resource strings, so the match
            ' works in the current UI language. Any other text, including an empty combo, falls
            ' through to kNone. For example, text equal to resManager's "Dot" string gives kDot.
            If ItemIDCtl1.CmbComponentSeparator.Text = resManager.GetString("Dash") Then
                oConfig.ComponentItemIDSeparator = Settings.EnumItemIDSeparator.kDash
            ElseIf ItemIDCtl1.CmbComponentSeparator.Text = resManager.GetString("Dot") Then
                oConfig.ComponentItemIDSeparator = Settings.EnumItemIDSeparator.kDot
            Else
                oConfig.ComponentItemIDSeparator = Settings.EnumItemIDSeparator.kNone
            End If
            ' Count mode follows the same rule: Alphabetic or Numeric resource text picks those
            ' values, and anything else becomes kNone.
            If ItemIDCtl1.CmbComponentCount.Text = resManager.GetString("Alphabetic") Then
                oConfig.ComponentItemIDCount = Settings.EnumItemIDCount.kAlphabetic
            ElseIf ItemIDCtl1.CmbComponentCount.Text = resManager.GetString("Numeric") Then
                oConfig.ComponentItemIDCount = Settings.EnumItemIDCount.kNumeric
            Else
                oConfig.ComponentItemIDCount = Settings.EnumItemIDCount.kNone
            End If
            oConfig.DisplayAssemblyID = ItemIDCtl1.ChkDispAssemblyID.Checked
            ' The hose item ID fields below copy the component pattern: start text as typed, a
            ' grouping flag, and separator and count chosen by resource-string matching.
            oConfig.HoseItemIDSameAsComponent = ItemIDCtl1.ChkHoseIDSameAsComp.Checked
            oConfig.HoseItemIDStartWith = ItemIDCtl1.TxtHoseID.Text
            oConfig.HoseGroupIdenticalItems = ItemIDCtl1.chkHoseIdenticalGrouping.Checked
            ' Hose separator mapping: Dash or Dot resource text, otherwise kNone.
            If ItemIDCtl1.CmbHoseSeparator.Text = resManager.GetString("Dash") Then
                oConfig.HoseItemIDSeparator = Settings.EnumItemIDSeparator.kDash
            ElseIf ItemIDCtl1.CmbHoseSeparator.Text = resManager.GetString("Dot") Then
                oConfig.HoseItemIDSeparator = Settings.EnumItemIDSeparator.kDot
            Else
                oConfig.HoseItemIDSeparator = Settings.EnumItemIDSeparator.kNone
            End If
            ' Hose count mapping: Alphabetic or Numeric resource text, otherwise kNone.
            If ItemIDCtl1.cmbHoseCount.Text = resManager.GetString("Alphabetic") Then
                oConfig.HoseItemIDCount = Settings.EnumItemIDCount.kAlphabetic
            ElseIf ItemIDCtl1.cmbHoseCount.Text = resManager.GetString("Numeric") Then
                oConfig.HoseItemIDCount = Settings.EnumItemIDCount.kNumeric
            Else
                oConfig.HoseItemIDCount = Settings.EnumItemIDCount.kNone
            End If
            ' The If/Else blocks from here on each store a check box's state directly as a
            ' Boolean.
            If ItemIDCtl1.chkDiaplyAccryID.Checked = False Then
                oConfig.DisplayAccessoryItemID = False
            Else
                oConfig.DisplayAccessoryItemID = True
            End If
            If ItemIDCtl1.ChkAccessoryIdAsComp.Checked = True Then
                oConfig.DisplayAccessoryItemIDAsPerComponent = True
            Else
                oConfig.DisplayAccessoryItemIDAsPerComponent = False
            End If
            If ItemIDCtl1.ChkCompItemNo1.Checked = True Then
                oConfig.DisplayItemIDAsNo1 = True
            Else
                oConfig.DisplayItemIDAsNo1 = False
            End If
            ' The accessory count uses the same resource-string mapping, with kNone as the
            ' fallback.
            If ItemIDCtl1.cmbAccessoryID.Text = resManager.GetString("Alphabetic") Then
                oConfig.AccessoryItemIDCount = Settings.EnumItemIDCount.kAlphabetic
            ElseIf ItemIDCtl1.cmbAccessoryID.Text = resManager.GetString("Numeric") Then
                oConfig.AccessoryItemIDCount = Settings.EnumItemIDCount.kNumeric
            Else
                oConfig.AccessoryItemIDCount = Settings.EnumItemIDCount.kNone
            End If
            ' This is the general item ID separator, kept apart from the component and hose
            ' separators above.
            If ItemIDCtl1.CmbItemIDSeparator.Text = resManager.GetString("Dash") Then
                oConfig.ItemIDSeparator = Settings.EnumItemIDSeparator.kDash
            ElseIf ItemIDCtl1.CmbItemIDSeparator.Text = resManager.GetString("Dot") Then
                oConfig.ItemIDSeparator = Settings.EnumItemIDSeparator.kDot
            Else
                oConfig.ItemIDSeparator = Settings.EnumItemIDSeparator.kNone
            End If
            ' AutomaticNumbering mirrors its check box.
            If ItemIDCtl1.ChkAutoNumbering.Checked = True Then
                oConfig.AutomaticNumbering = True
            Else
                oConfig.AutomaticNumbering = False
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Connections"
    ''' <summary>
    ''' Saves the connection line data.
    ''' </summary>
    Private Sub SaveConnectionLineData()
        ' As in the other Save routines, a conversion failure below ends the routine quietly,
        ' except for the velocities, which have their own handler.
        Try
            ' A fresh ConnectionConfig supplies a Connections object that ConnectionAppCtl1 fills
            ' from its grid. The object is then assigned back through the ConnectionLines property
            ' before the local reference is cleared.
            Dim oConfigXML As New ConnectionConfig
            Dim oConfigTypes As ConnectionConfig.Connections = oConfigXML.ConnectionLines
            ConnectionAppCtl1.SaveConnectionLines(oConfigTypes)
            ' CInt throws on blank or non-numeric text. The user is then shown the message, the
            ' velocities not yet assigned keep their old values, and the settings below are still
            ' saved.
            Try
                oConfig.PressureLineVelocity = CInt(ConnectionDocCtl1.TxtPressureLineVelocity.Text.Trim)
                oConfig.ReturnLineVelocity = CInt(ConnectionDocCtl1.TxtReturnLineVelocity.Text.Trim)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            ' The assignment back happens after the velocity Try, so the connection lines are
            ' still set even if a velocity failed to convert.
            oConfigXML.ConnectionLines = oConfigTypes
            oConfigXML = Nothing
            ' The units radio button decides which field set receives the lengths: the IN fields
            ' when Imperial is checked, the MM fields otherwise. The other unit's stored values
            ' are left as they were.
            If UnitsCtl1.RadImperial.Checked = True Then
                oConfig.JumperRadiusIN = Convert.ToDouble(ConnectionDocCtl1.TxtJumperSize.Text)
                oConfig.ConnectorSizeIN = Convert.ToDouble(ConnectionDocCtl1.TxtDotSize.Text)
                ' Distancebwlines is read through its Value property rather than Text, unlike the
                ' other three length fields.
                oConfig.DistanceBwLinesIN = Convert.ToDouble(ConnectionDocCtl1.Distancebwlines.Value)
                oConfig.ConnectionLengthDispTextIN = Convert.ToDouble(ConnectionDocCtl1.TxtMinLength.Text)

            Else
                oConfig.JumperRadiusMM = Convert.ToDouble(ConnectionDocCtl1.TxtJumperSize.Text)
                oConfig.ConnectorSizeMM = Convert.ToDouble(ConnectionDocCtl1.TxtDotSize.Text)
                oConfig.DistanceBwLinesMM = Convert.ToDouble(ConnectionDocCtl1.Distancebwlines.Value)
                oConfig.ConnectionLengthDispTextMM = Convert.ToDouble(ConnectionDocCtl1.TxtMinLength.Text)
            End If
            ' The check box is phrased negatively, so JumperOnIntersection is saved as its
            ' inverse.
            If ConnectionDocCtl1.ChkNoJumper.Checked = True Then
                oConfig.JumperOnIntersection = False
            Else
                oConfig.JumperOnIntersection = True
            End If
            ' These four options are copied directly from their check boxes.
            oConfig.CircuitType = ConnectionDocCtl1.chkCircuitType.Checked
            oConfig.GridSquare = ConnectionDocCtl1.chkGridSquare.Checked
            oConfig.AutoInsert = ConnectionDocCtl1.chkAutoInsert.Checked
            oConfig.DisplayTextBothSide = ConnectionDocCtl1.chkDoubleSideText.Checked
        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "Port settings"
    ''' <summary>
    ''' Saves the portsettings.
    ''' </summary>
    Private Sub SavePortsettings()
        ' The checked shapes are joined in a fixed order (Circle, Oval, Rectangle, Square,
        ' DoubleLine, Custom) into one semicolon-separated string.
        Try
            ' An empty start value means that when no shape is checked, PortSymbol is saved as an
            ' empty string.
            Dim symbolshape As String = ""
            Dim strDefaultPortShape As String
            ' The delimiter goes between names only, never before the first or after the last. For
            ' example, Circle and Square checked gives "Circle;Square".
            Const strDelimiter As String = ";"
            If ExtrnalPortCtl1.chkCircle.Checked = True Then
                symbolshape = "Circle"
            End If
            If ExtrnalPortCtl1.chkOval.Checked = True Then
                ' The delimiter is added only when a name is already present, which keeps a
                ' leading separator out of the list.
                If symbolshape <> "" Then
                    symbolshape = symbolshape + strDelimiter + "Oval"
                Else
                    symbolshape = "Oval"
                End If
            End If
            If ExtrnalPortCtl1.ChkRectangle.Checked = True Then
                If symbolshape <> "" Then
                    symbolshape = symbolshape + strDelimiter + "Rectangle"
                Else
                    symbolshape = "Rectangle"
                End If
            End If
            If ExtrnalPortCtl1.ChkSquare.Checked = True Then
                If symbolshape <> "" Then
                    symbolshape = symbolshape + strDelimiter + "Square"
                Else
                    symbolshape = "Square"
                End If
            End If
            If ExtrnalPortCtl1.ChkDline.Checked = True Then
                If symbolshape <> "" Then
                    symbolshape = symbolshape + strDelimiter + "DoubleLine"
                Else
                    symbolshape = "DoubleLine"
                End If
            End If

            ' Custom is handled like the other shapes and always comes last in the list.
            If (ExtrnalPortCtl1.ChkCustom.Checked = True) Then
                If symbolshape <> "" Then
                    symbolshape = symbolshape + strDelimiter + "Custom"
                Else
                    symbolshape = "Custom"
                End If

            End If

            ' PortSymbol is assigned before the default-shape lookup, so it is kept even if
            ' reading the button Tag below throws.
            oConfig.PortSymbol = symbolshape
            ' The default shape comes from the heading button's Tag.
            strDefaultPortShape = ExtrnalPortCtl1.ExternalPortUserControl.BtnHeading.Tag
            ' A Tag naming a .gif file is cut down to its bare file name, so "shapes\Round.gif"
            ' becomes "Round". Any other Tag is stored unchanged.
            If ExtrnalPortCtl1.ExternalPortUserControl.BtnHeading.Tag.ToString.Contains(".gif") = True Then
                strDefaultPortShape = IO.Path.GetFileNameWithoutExtension(strDefaultPortShape)
            End If
            oConfig.DefaultPortShapeName = strDefaultPortShape
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "SavedataPath"
    ''' <summary>
    ''' Saves the data path.
    ''' </summary>
    Private Sub SaveDataPath()
        ' The SQL-library flag decides which set of path properties the text boxes fill.
        Try
            ' In SQL mode the component path box holds the server name, and the library and stack
            ' boxes feed both the SQL properties and the path properties. The corporate boxes and
            ' the permission check boxes are not read.
            If oUtility.UseSQLLibrary Then
                oUtility.SQLServerName = DataPathCtl1.TextCompDataPath.Text.Trim
                oUtility.SQLSymbolLibrary = DataPathCtl1.TextLibraryDataPath.Text.Trim
                oUtility.SQLSubSystemLibrary = DataPathCtl1.TextStackDataPath.Text.Trim
                oUtility.SymbolLibraryPath = DataPathCtl1.TextLibraryDataPath.Text.Trim
                oUtility.SubSystemDataPath = DataPathCtl1.TextStackDataPath.Text.Trim
            Else
                ' In local mode all six path boxes are copied, each trimmed of surrounding spaces.
                oUtility.LocalDataPath = DataPathCtl1.TextCompDataPath.Text.Trim
                oUtility.LocalSymbolLibraryPath = DataPathCtl1.TextLibraryDataPath.Text.Trim
                oUtility.LocalSubSystemDataPath = DataPathCtl1.TextStackDataPath.Text.Trim
                oUtility.CorporateDataPath = DataPathCtl1.TextCorporateDataPath.Text.Trim
                oUtility.CorporateSymbolLibraryPath = DataPathCtl1.TextCorporateSymLibPath.Text.Trim
                oUtility.CorporateSubSystemDataPath = DataPathCtl1.TextCorporateSubSysPath.Text.Trim

                ' The update routine runs only after the data-path control reports a change, and
                ' gets the newly saved local paths. Clearing the flag afterward keeps a second
                ' save from running it again.
                If DataPathCtl1.DataChanged Then
                    CommonFunc.UpdatesForCAD2018(oUtility.LocalDataPath, oUtility.LocalSubSystemDataPath)
                    DataPathCtl1.DataChanged = False
                End If
                ' Setting Data base for Local\Corporate Data
                If DataPathCtl1.RBtnLocalLibrary.Checked Then
                    ' IsLocalData is True only when the local-library radio button is checked;
                    ' otherwise corporate data is used.
                    oUtility.IsLocalData = True
                Else
                    oUtility.IsLocalData = False
                End If

                ' The two access permissions are stored separately from the local/corporate
                ' choice.
                oUtility.IsLocalDataPermission = DataPathCtl1.ChkIsLocalDataAccess.Checked
                oUtility.IsCorporateDataPermission = DataPathCtl1.ChkIsCorporateDataAccess.Checked

            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "PROPERTY DISPLAY"

    ''' <summary>
    ''' Saves the display settings.
    ''' </summary>
    Private Sub SaveDisplaySettings()
        ' A failure in any grid ends the routine before WriteDisplaySetttings is called, so
        ' nothing from that save is written.
        Try
            ' dispSettings is replaced on each save, so it holds exactly the three collections
            ' added below, in the order Component, ExternalPort, Connection.
            dispSettings = New DisplaySettings

            Dim oPropCollection_Comp As New Properties
            ''*****************COMPONENTS TAB*******************
            If Not PropertyDisplayCtl1.CompDataGridView Is Nothing Then
                ' For each row, column 0 gives the display name from its Value and the internal
                ' name from its Tag. Column 1 counts as checked when its value equals 1 or True.
                For iCount As Integer = 0 To PropertyDisplayCtl1.CompDataGridView.RowCount - 1
                    Dim oProperty_C As New oProperty

                    oProperty_C.DisplayName = PropertyDisplayCtl1.CompDataGridView.Rows(iCount).Cells(0).Value
                    oProperty_C.InternalName = PropertyDisplayCtl1.CompDataGridView.Rows(iCount).Cells(0).Tag

                    ' Both comparisons are evaluated, since Or does not short-circuit, and any
                    ' other cell value gives False.
                    If PropertyDisplayCtl1.CompDataGridView.Rows(iCount).Cells(1).Value = 1 _
                    Or PropertyDisplayCtl1.CompDataGridView.Rows(iCount).Cells(1).Value = True Then
                        oProperty_C.CheckStatus = True
                    Else
                        oProperty_C.CheckStatus = False
                    End If
                    oPropCollection_Comp.AddProperty(oProperty_C)

                    ' The name is set inside the loop, so a grid with no rows still adds a
                    ' collection, but that collection has no name.
                    oPropCollection_Comp.Name = "Component"
                Next
            End If
            ' A grid that is Nothing still adds an empty collection, which keeps the three
            ' collections in the same positions.
            dispSettings.AddSettings(oPropCollection_Comp)
            ''*****************PORTS TAB*******************
            oPropCollection_Comp = New Properties
            If Not PropertyDisplayCtl1.PortDataGridView Is Nothing Then
                For iCount As Integer = 0 To PropertyDisplayCtl1.PortDataGridView.RowCount - 1
                    ' Port rows follow the same column rules as component rows.
                    Dim oProperty_P As New oProperty
                    oProperty_P.DisplayName = PropertyDisplayCtl1.PortDataGridView.Rows(iCount).Cells(0).Value

                    oProperty_P.InternalName = PropertyDisplayCtl1.PortDataGridView.Rows(iCount).Cells(0).Tag

                    If PropertyDisplayCtl1.PortDataGridView.Rows(iCount).Cells(1).Value = 1 _
                    Or PropertyDisplayCtl1.PortDataGridView.Rows(iCount).Cells(1).Value = True Then
                        oProperty_P.CheckStatus = True
                    Else
                        oProperty_P.CheckStatus = False
                    End If
                    oPropCollection_Comp.AddProperty(oProperty_P)
                    ' The collection name is set on each pass, as for components.
                    oPropCollection_Comp.Name = "ExternalPort"
                Next
            End If
            ' The port collection is added second.
            dispSettings.AddSettings(oPropCollection_Comp)
            ''*****************Conn TAB*******************
            oPropCollection_Comp = New Properties
            If Not PropertyDisplayCtl1.ConnDataGridView Is Nothing Then
                For iCount As Integer = 0 To PropertyDisplayCtl1.ConnDataGridView.RowCount - 1
                    ' Connection rows also read their names from column 0 and their check state
                    ' from column 1.
                    Dim oProperty_P As New oProperty
                    oProperty_P.DisplayName = PropertyDisplayCtl1.ConnDataGridView.Rows(iCount).Cells(0).Value
                    oProperty_P.InternalName = PropertyDisplayCtl1.ConnDataGridView.Rows(iCount).Cells(0).Tag
                    If PropertyDisplayCtl1.ConnDataGridView.Rows(iCount).Cells(1).Value = 1 _
                    Or PropertyDisplayCtl1.ConnDataGridView.Rows(iCount).Cells(1).Value = True Then
                        oProperty_P.CheckStatus = True
                    Else
                        oProperty_P.CheckStatus = False
                    End If
                    oPropCollection_Comp.AddProperty(oProperty_P)
                    ' The collection name is set on each pass, as for the other two grids.
                    oPropCollection_Comp.Name = "Connection"
                Next
            End If
            ' The connection collection is added third.
            dispSettings.AddSettings(oPropCollection_Comp)
            ' Writing happens only after all three collections are in dispSettings.
            PropertyDisplayCtl1.WriteDisplaySetttings()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Search Criteria"
    ''' <summary>
    ''' Saves the search criteria settings.
    ''' </summary>
    Private Sub SaveSearchCriteriaSettings()
        ''*******for searching part****************
        Try
            ' The criteria are built fresh from the grid, one property per row, and passed to the
            ' control's writer at the end.
            Dim SrchCriteria As New SearchCriteria
            If SearchCriteriaCtl1.SearchCriteriaDataGridColumnView.Rows.Count > 0 Then
                For Each row As DataGridViewRow In SearchCriteriaCtl1.SearchCriteriaDataGridColumnView.Rows
                    Dim oProperty As New oPropertyy
                    ' Cells are read by column name, so renaming a grid column breaks this
                    ' mapping.
                    oProperty.DisplayName = row.Cells("Col_PropertyName").Value
                    oProperty.InternalName = row.Cells("Col_PropertyName").Tag  'IMPORTANT for SQL QUERY formation...or findrows in table.
                    ' The chosen operator and the range value are copied from the row as they are.
                    oProperty.Condition = row.Cells("oOpertor_Combobox").Value

                    oProperty.Range = row.Cells("oRange").Value
                    ' The model property row is found by internal name, with single quotes doubled
                    ' so the filter expression stays valid. For example, O'Ring becomes 'O''Ring'.
                    ' If no row matches, dr(0) throws and the routine ends without writing any
                    ' criteria.
                    Dim dr As DataRow() = SearchCriteriaCtl1.ModelProps.Select("InternalName ='" & Replace(oProperty.InternalName, "'", "''") & "'")
                    ' The master-list flag, table name and data type come from the model property
                    ' table, not from the grid.
                    oProperty.UseMaster = dr(0)("UseMasterList")
                    oProperty.TableName = dr(0)("TableName")
                    oProperty.DataType = dr(0)("PropertyDataType")
                    SrchCriteria.AddProperty(oProperty)
                Next
            End If
            ' SearchUsing is assigned only for these two radio buttons. If neither is checked, it
            ' keeps whatever value a new SearchCriteria starts with.
            If SearchCriteriaCtl1.RadModelCode.Checked = True Then
                SrchCriteria.SearchUsing = "MODELCODE"
            ElseIf SearchCriteriaCtl1.RadPartNo.Checked = True Then
                SrchCriteria.SearchUsing = "PARTNUMBER"
            End If
            ' The writer receives the criteria even when the grid had no rows.
            SearchCriteriaCtl1.WriteSearchCriteriaSetttings(SrchCriteria)
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "MDTool"

    ''' <summary>
    ''' Saves the mdtool path.
    ''' </summary>
    Private Sub SaveMDToolPath()
        Try
            ' The library path is saved only when MD tools are not using the SQL library.
            ' Otherwise the text box is ignored.
            If oUtility.UseMDToolsSQLLibrary = False Then
                oUtility.MDToolLibraryPath = MdToolsLibraryCtl1.TextMDToolPath.Text.Trim
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Populates the tree view.
    ''' </summary>
    Private Sub PopulateTreeView()
        '1. Clear all nodes
        TreeDocSettings.Nodes.Clear()
        ' Clearing both trees first means a repeat call rebuilds them without duplicate nodes.
        TreeAppSetting.Nodes.Clear()

        '2. Add parent nodes
        TreeDocSettings.Nodes.Add("Application", resManager.GetString("Application"))
        ' Each Add takes a key for lookup and localized display text. The order of the calls is
        ' the order the nodes appear in.
        TreeDocSettings.Nodes.Add("Units", resManager.GetString("Units"))
        TreeDocSettings.Nodes.Add("Connections", resManager.GetString("Connection"))
        TreeDocSettings.Nodes.Add("ItemId", resManager.GetString("ItemID"))
        TreeDocSettings.Nodes.Add("Balloon", resManager.GetString("Balloon"))
        TreeDocSettings.Nodes.Add("Misc", resManager.GetString("Miscellaneous"))

        ' Each Tag repeats its node key, and the AfterSelect handlers pass the Tag on to
        ' DisplaySelectedControl. Both trees use the keys Connections and Misc, and the "Document"
        ' or "Application" argument tells them apart.
        TreeDocSettings.Nodes.Item("Application").Tag = "Application"
        TreeDocSettings.Nodes.Item("ItemId").Tag = "ItemId"
        TreeDocSettings.Nodes.Item("Units").Tag = "Units"
        TreeDocSettings.Nodes.Item("Balloon").Tag = "Balloon"
        TreeDocSettings.Nodes.Item("Misc").Tag = "Misc"
        TreeDocSettings.Nodes.Item("Connections").Tag = "Connections"

        ' The application tree is built the same way, with its own key, text and Tag for each
        ' node.
        TreeAppSetting.Nodes.Add("LibraryPath", resManager.GetString("LibraryPath"))
        TreeAppSetting.Nodes.Add("SearchCriteria", resManager.GetString("SearchCriteria"))
        TreeAppSetting.Nodes.Add("PropertyDisplay", resManager.GetString("DisplayFormat"))
        TreeAppSetting.Nodes.Add("Connections", resManager.GetString("ConnectionPropertiesInSettings"))
        TreeAppSetting.Nodes.Add("ExternalPort", resManager.GetString("ExternalPort"))
        TreeAppSetting.Nodes.Add("GaugePort", resManager.GetString("GaugePort"))
        TreeAppSetting.Nodes.Add("ListsANDCharts", resManager.GetString("ListsANDCharts"))
        TreeAppSetting.Nodes.Add("UpdateFromExcel", resManager.GetString("UpdateFromExcel"))
        TreeAppSetting.Nodes.Add("DrawingTemplate", resManager.GetString("DrawingTemplate"))
        TreeAppSetting.Nodes.Add("Misc", resManager.GetString("Miscellaneous"))
        TreeAppSetting.Nodes.Add("MdtoolsLibrary", resManager.GetString("MdtoolsLibrary"))
        TreeAppSetting.Nodes.Add("InternetSettings", resManager.GetString("InternetSettings"))

        ' Every application node gets a Tag equal to its key, as in the document tree.
        TreeAppSetting.Nodes.Item("Connections").Tag = "Connections"
        TreeAppSetting.Nodes.Item("ExternalPort").Tag = "ExternalPort"
        TreeAppSetting.Nodes.Item("LibraryPath").Tag = "LibraryPath"
        TreeAppSetting.Nodes.Item("Misc").Tag = "Misc"
        TreeAppSetting.Nodes.Item("InternetSettings").Tag = "InternetSettings"
        TreeAppSetting.Nodes.Item("UpdateFromExcel").Tag = "UpdateFromExcel"
        TreeAppSetting.Nodes.Item("GaugePort").Tag = "GaugePort"
        TreeAppSetting.Nodes.Item("ListsANDCharts").Tag = "ListsANDCharts"
        TreeAppSetting.Nodes.Item("PropertyDisplay").Tag = "PropertyDisplay"
        TreeAppSetting.Nodes.Item("DrawingTemplate").Tag = "DrawingTemplate"
        TreeAppSetting.Nodes.Item("SearchCriteria").Tag = "SearchCriteria"
        TreeAppSetting.Nodes.Item("MdtoolsLibrary").Tag = "MdtoolsLibrary"
    End Sub
        ''' <summary>
        ''' Treees the application setting_ after select.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="TreeViewEventArgs" /> instance containing the event data.</param>
    Private Sub TreeAppSetting_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeAppSetting.AfterSelect
        ' Moving to any node other than InternetSettings first requires ValidateProxyData to pass.
        ' On failure, selection is sent back to InternetSettings. That selection raises
        ' AfterSelect again, takes the other branch, and shows the internet settings control.
        If e.Node.Tag.Equals("InternetSettings") = False Then
            If Not ValidateProxyData() Then
                TreeAppSetting.SelectedNode = TreeAppSetting.Nodes.Item("InternetSettings")
            Else
                DisplaySelectedControl(e.Node.Tag, "Application")
            End If
        Else
            DisplaySelectedControl(e.Node.Tag, "Application")
        End If

    End Sub
        ''' <summary>
        ''' Treees the document settings_ after select.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="TreeViewEventArgs" /> instance containing the event data.</param>
    Private Sub TreeDocSettings_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeDocSettings.AfterSelect
        ' Document-tree selections have no validation step and go straight to
        ' DisplaySelectedControl.
        DisplaySelectedControl(e.Node.Tag, "Document")
    End Sub
End Class
