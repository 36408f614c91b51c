' Loads the document and application settings from configuration into this options form's child
' controls, and writes the units page back. The constructor localizes captions through the shared
' resource manager, which SetResourceManager must supply beforehand. Load creates the shared
' CUtility and runs LoadAppandDocSettings. That method reads configuration twice, once without a
' document and then for the active document, fills every child control, builds the trees and opens
' the requested page. SaveUnits copies the unit choices into the shared CommonFunc.oConfig, merges
' the grid rows into unit categories through SaveUnitInXML, and optionally rewrites precisions
' with ResetPrecision.
Imports HyDrawCAD2021_Utility

Partial Public Class NewfSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must run before any instance is constructed, because the constructor reads
    ''' CommonFunc.resManager straight away.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        CommonFunc.resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' SelectedTabID is the tab index later handed to OpenSettings, where 0 means the document tab
    ''' and any other value the application tab; SettingName is the tree node key to open.
    ''' </summary>
    Public Sub New(ByVal SelectedTabID As Integer, SettingName As String)

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'isInitialise variable added to handle format based event calls on form initialise
        isInitialise = True

        ' Both values are only stored here, because the trees are not populated until Load runs
        ' PopulateTreeView.
        selectedTabIndex = SelectedTabID
        _SettingName = SettingName
        ' Generic resource text is applied to all controls first, so the specific captions set
        ' below overwrite whatever it assigned to those controls.
        CommonFunc.resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        CommonFunc.resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTipSettings)
        CommonFunc.msgCaption = CommonFunc.resManager.GetString("HyDrawOptions")
        Me.Text = CommonFunc.resManager.GetString("HyDrawOptions")
        ' Tab 1 is the application tab and tab 0 the document tab, matching the index test in
        ' OpenSettings.
        TabHyDrawOption.TabPages.Item(1).Text = CommonFunc.resManager.GetString("ApplicationSettings")
        TabHyDrawOption.TabPages.Item(0).Text = CommonFunc.resManager.GetString("DocumentSettings")
        ConnectionDocCtl1.GroupLine16.Caption = CommonFunc.resManager.GetString("DotConn")
        BtnHelp.Text = CommonFunc.resManager.GetString("HelpOptions")

    End Sub

    Private Sub NewfSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A new CUtility is created on every load, and ResetPrecision later takes
        ' LocalSettingsPath from this shared instance.
        CommonFunc.oUtility = New CUtility()
        LoadAppandDocSettings()
    End Sub

    Private Sub LoadAppandDocSettings()
        ' The form's base size of 815 by 566 and the minimum splitter panel widths of 140 are
        ' converted for the current DPI before anything is loaded.
        Me.Size = New System.Drawing.Size(CInt(CommonFunc.ChangeDimValueAccordingToDPI(815, Me)), CInt(CommonFunc.ChangeDimValueAccordingToDPI(566, Me)))
        SplitContAppSetting.Panel1MinSize = CInt(CommonFunc.ChangeDimValueAccordingToDPI(140, Me))
        SplitContDocSetting.Panel1MinSize = CInt(CommonFunc.ChangeDimValueAccordingToDPI(140, Me))
        ListsCtl1.SplitContainer1.Panel1MinSize = CInt(CommonFunc.ChangeDimValueAccordingToDPI(140, Me))

        ' The active document is kept in shared state because ReadData and HyDrawUnits later take
        ' it as an argument.
        CommonFunc.acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        CommonFunc.oConfig = CUtility.ReadData(Nothing)
        AppUnitType = CommonFunc.oConfig.DrawingUnit
        ' An exception in any loader silently skips every loader after it, but the Finally block
        ' still builds the trees and selects pages.
        Try
            ' This call runs while oConfig still holds the read made without a document; every
            ' loader after the next line sees the document's configuration.
            MiscAppCtl1.MiscellaneousAppSettings()
            CommonFunc.oConfig = CUtility.ReadData(CommonFunc.acDoc)
            DataPathCtl1.LoadDataPath()
            LoadISOLayers()
            ErpSettingsCtl1.LoadERPSettings()
            PopulateLayerAndLineType()
            ' Any unit other than kImperial counts as metric for the connection control.
            If (CommonFunc.oConfig.DrawingUnit = Settings.EnumUnitType.kImperial) Then
                ConnectionAppCtl1.ImperialUnit = True
            Else
                ConnectionAppCtl1.ImperialUnit = False
            End If

            ExtrnalPortCtl1.LoadPortSettings()

            ItemIDCtl1.LoadItemIDTabSettings()
            BallloonCtl1.LoadBalloonTabSettings()
            ListsCtl1.LoadListsTab()
            LoadUnits()
            SetLineWeightDropdownlist()
            LoadConnectionLineData()
            ConnectionDocCtl1.LoadConnectionDocData()
            MiscDocClt1.LoadMiscellaneousSettings()
            ReadConnectionSettings()
            GaugePortCtl1.LoadGaugePortSettings(GetCheckedPortTypes(), True)
            DrawingTemplateCtl1.LoadTitleBlock()
            MdToolsLibraryCtl1.LoadMDToolPath()
            PropertyDisplayCtl1.LoadDisplaySettings()
            SearchCriteriaCtl1.LoadSearchCriteriaSettings()
        Catch ex As Exception
        Finally

            ' The default nodes are selected first, and OpenSettings then overrides them only when
            ' a setting name was passed to the constructor.
            PopulateTreeView()
            TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
            TreeDocSettings.SelectedNode = TreeDocSettings.Nodes("Application")
            If (_SettingName <> "") Then
                OpenSettings(selectedTabIndex, _SettingName)
            End If
        End Try
        ' Set last, after LoadUnits has filled the unit controls and the trees exist.
        UnitsCtl1.IsCompledLoaded = True
    End Sub

    ''' <summary>
    ''' TreeNodeCollection returns Nothing for an unknown key, so an unmatched SettingName clears
    ''' the selection on the chosen tree.
    ''' </summary>
    Private Sub OpenSettings(ByVal TabIndex As Integer, Optional ByVal SettingName As String = "")

        TabHyDrawOption.SelectedIndex = TabIndex
        If (TabIndex = 0) Then
            TreeDocSettings.SelectedNode = TreeDocSettings.Nodes(SettingName)
        Else
            TreeAppSetting.SelectedNode = TreeAppSetting.Nodes(SettingName)
        End If

    End Sub

    '------------------------------------------------------------------------------
    '   Function Name: LoadUnits
    '   Description:  Load Units from XML
    '------------------------------------------------------------------------------
    Private Sub LoadUnits()

        Try
            ' This is a substring test checked in order, so a value containing both "Hydraulic"
            ' and "Pneumatic" selects Hydraulic. Unknown or empty values also fall back to
            ' Hydraulic, the same default that SaveUnits writes.
            If CommonFunc.oConfig.Application.Contains("Hydraulic") Then
                ApplicationCtl1.RadHydraulic.Checked = True
            ElseIf CommonFunc.oConfig.Application.Contains("Pneumatic") Then
                ApplicationCtl1.RadPneumatic.Checked = True
            ElseIf CommonFunc.oConfig.Application.Contains("Electrical") Then
                ApplicationCtl1.RadElectrical.Checked = True
            Else
                ApplicationCtl1.RadHydraulic.Checked = True
            End If
            If CommonFunc.oConfig.DrawingUnit = Settings.EnumUnitType.kImperial Then
                UnitsCtl1.RadImperial.Checked = True
            Else
                UnitsCtl1.RadMetric.Checked = True
            End If
            ' Column 2 of the grid holds the alternate unit that SaveUnitInXML reads, so it is
            ' shown only while dual units are on.
            If CommonFunc.oConfig.DisplayDualUnit = True Then
                UnitsCtl1.ChkDualUnit.Checked = True
                UnitsCtl1.DataGridViewUnit.Columns.Item(2).Visible = True
            Else
                UnitsCtl1.ChkDualUnit.Checked = False
                UnitsCtl1.DataGridViewUnit.Columns.Item(2).Visible = False
            End If
            ' The advanced unit box is always unchecked on load. Its handler is then called
            ' directly because CheckedChanged does not fire when the box is already unchecked.
            UnitsCtl1.ChkAdvancedUnit.Checked = False
            UnitsCtl1.ChkAdvancedUnit_CheckedChanged(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    '------------------------------------------------------------------------------
    '   Function Name: SaveUnits
    '   Description:  Save Units in XML
    '------------------------------------------------------------------------------
    Public Sub SaveUnits()
        ' The exception is swallowed, so after a failure oReset stays True and My.Settings may be
        ' left unsaved.
        Try
            'Selected application
            If (ApplicationCtl1.RadHydraulic.Checked = True) Then
                CommonFunc.oConfig.Application = "Hydraulic"
            ElseIf (ApplicationCtl1.RadPneumatic.Checked = True) Then
                CommonFunc.oConfig.Application = "Pneumatic"
            ElseIf (ApplicationCtl1.RadElectrical.Checked = True) Then
                CommonFunc.oConfig.Application = "Electrical"
            Else
                CommonFunc.oConfig.Application = "Hydraulic"
            End If

            'Check whether IU or SI units are selected
            If (UnitsCtl1.RadImperial.Checked = True) Then
                CommonFunc.oConfig.DrawingUnit = Settings.EnumUnitType.kImperial

            Else
                CommonFunc.oConfig.DrawingUnit = Settings.EnumUnitType.kMetric

            End If

            'Check whether the DualUnit is tobe displayed or not
            If (UnitsCtl1.ChkDualUnit.Checked = True) Then
                CommonFunc.oConfig.DisplayDualUnit = True

            Else
                CommonFunc.oConfig.DisplayDualUnit = False
            End If

            ' Runs after oConfig is updated. SaveUnitInXML reads the imperial radio, the dual unit
            ' box and oReset straight from UnitsCtl1, not from oConfig.
            SaveUnitInXML()

            ' Precisions are rewritten only after a reset, and only after the categories have been
            ' saved.
            If (UnitsCtl1.oReset = True) Then
                ResetPrecision()
            End If

            If (UnitsCtl1.ChkAdvancedUnit.Checked = True) Then
                ' The advanced unit choice goes to My.Settings rather than oConfig, although
                ' LoadUnits always unchecks the box again.
                My.Settings.ShowUnit = True
            Else
                My.Settings.ShowUnit = False
            End If
            My.Settings.Save()

            ' Cleared only when every step above completed without an exception.
            UnitsCtl1.oReset = False

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Declared without a return type and with no Return, so callers get Nothing; SaveUnits ignores
    ''' the result.
    ''' </summary>
    Public Function ResetPrecision()
        Dim dtAllUnits As DataTable = New DataTable
        Dim xmlDoc As XElement
        ' The unit table is fetched outside the Try, so a failure here reaches the caller, where
        ' SaveUnits swallows it.
        dtAllUnits = CommonFunc.GetHyDrawGenData.GetAllUnits
        Try
            xmlDoc = XElement.Load(CommonFunc.oUtility.LocalSettingsPath & "\Units.xml")

            ' Column 3 holds the unit internal name and column 2 its precision. Rows without an
            ' internal name are skipped, and only the Precision of the first Units element with that
            ' InternalName is changed.
            For iUnit As Integer = 0 To dtAllUnits.Rows.Count - 1
                If Not IsDBNull(dtAllUnits.Rows(iUnit).Item(3)) Then
                    Dim strInternalName As String
                    strInternalName = CType(dtAllUnits.Rows(iUnit).Item(3), String)
                    Dim dPrecision As Double = CType(dtAllUnits.Rows(iUnit).Item(2), Double)
                    Dim UnitNode As XElement = (From XE In xmlDoc.Elements("Units") Where XE.Element("InternalName").Value = strInternalName Select XE).FirstOrDefault()
                    If (UnitNode IsNot Nothing) Then
                        ' SetElementValue creates the Precision child if it is missing; a table
                        ' precision of 2 gives <Precision>2</Precision>.
                        UnitNode.SetElementValue("Precision", dPrecision)
                    End If
                End If
            Next
            ' The file is written once after all rows, so an exception in any row leaves Units.xml
            ' unchanged.
            xmlDoc.Save(CommonFunc.oUtility.LocalSettingsPath & "\Units.xml")

        Catch ex As Exception
        Finally
            xmlDoc = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Each grid row's Tag holds a category internal name. A row whose category is unknown becomes
    ''' a new category, using every combo item of the row as a unit. A known category gets its
    ''' primary and alternate unit updated for the selected unit system, and its unit list is
    ''' rebuilt only on reset.
    ''' </summary>
    Private Sub SaveUnitInXML()
        Try
            ' The per-row values are blanked at the top of each row so a previous row's alternate
            ' unit never carries over when dual units are off or the cell is empty.
            Dim strAlternateUnitInternalName As String = String.Empty
            Dim strPrimaryUnitInternalName As String = String.Empty
            Dim strAlternateUnit As String
            Dim strPrimaryUnit As String
            Dim oReadHyDrUnits As HyDrawUnits
            Dim oHyDrUnitsCat As HyDrawUnits.Units
            ' oReset is passed to HyDrawUnits together with the active document captured during
            ' load.
            oReadHyDrUnits = New HyDrawUnits(CommonFunc.acDoc, UnitsCtl1.oReset)
            oHyDrUnitsCat = oReadHyDrUnits.Categories

            Dim oCollection As New Collection
            ' An exception here stops the remaining rows, but the categories changed so far are
            ' still handed back below.
            Try
                For iLoop As Integer = 0 To UnitsCtl1.DataGridViewUnit.RowCount - 1
                    strPrimaryUnitInternalName = String.Empty
                    strAlternateUnitInternalName = String.Empty
                    strPrimaryUnit = String.Empty
                    strAlternateUnit = String.Empty
                    ' The Tag serves as both value and key, and repeated tags are skipped because
                    ' Collection.Add throws on a duplicate key.
                    If Not (oCollection.Contains(UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Tag.ToString())) Then
                        oCollection.Add(UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Tag().ToString(), UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Tag().ToString())
                    End If

                    If Not oHyDrUnitsCat.UnitCategoryExist(UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Tag.ToString()) Then

                        Dim oUnitCmb As New DataGridViewComboBoxCell
                        oUnitCmb = DirectCast(UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Cells(1), DataGridViewComboBoxCell)
                        Dim oNewCat As New HyDrawUnits.UnitCategory
                        oNewCat.Name = UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Cells(0).Value
                        oNewCat.InternalName = UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Tag.ToString()
                        ' A new category's ID comes from the general data lookup by internal name.
                        oNewCat.ID = CommonFunc.GetHyDrawGenData.GetCategoryIDByInternalName(UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Tag.ToString())

                        strPrimaryUnit = UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Cells(1).Value
                        Dim newUnits() As HyDrawUnits.Unit
                        ' ReDim Preserve on the unallocated array just sizes it; three combo items
                        ' give indices 0 to 2.
                        ReDim Preserve newUnits(oUnitCmb.Items.Count - 1)

                        For iUnits As Integer = 0 To oUnitCmb.Items.Count - 1

                            Dim oNewUnit As New HyDrawUnits.Unit
                            oNewUnit.DisplayName = oUnitCmb.Items(iUnits).ToString.Trim()
                            ' New categories resolve unit internal names through the general data,
                            ' whereas existing categories resolve them within the category by
                            ' display name.
                            oNewUnit.InternalName = CommonFunc.GetHyDrawGenData.GetUnitInternalName(oUnitCmb.Items(iUnits).ToString.Trim())
                            newUnits(iUnits) = oNewUnit

                        Next
                        oNewCat.Units = newUnits

                        If (UnitsCtl1.ChkDualUnit.Checked = True) Then
                            If (UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Cells(2).Value <> "") Then
                                strAlternateUnit = UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Cells(2).Value
                                strAlternateUnitInternalName = CommonFunc.GetHyDrawGenData.GetUnitInternalName(strAlternateUnit.Trim)
                            End If
                        End If
                        strPrimaryUnitInternalName = CommonFunc.GetHyDrawGenData.GetUnitInternalName(strPrimaryUnit.Trim)

                        ' Only the fields of the selected unit system are set; the other system's
                        ' primary and alternate units are left as they are.
                        If (UnitsCtl1.RadImperial.Checked = True) Then
                            oNewCat.PrimaryUnitImperial = strPrimaryUnitInternalName
                            If (UnitsCtl1.ChkDualUnit.Checked = True) Then
                                oNewCat.AlternateUnitImperial = strAlternateUnitInternalName
                            End If
                        Else
                            oNewCat.PrimaryUnitMetric = strPrimaryUnitInternalName
                            If (UnitsCtl1.ChkDualUnit.Checked = True) Then
                                oNewCat.AlternateUnitMetric = strAlternateUnitInternalName
                            End If
                        End If


                        oHyDrUnitsCat.AddCaterory(oNewCat)

                    Else
                        ' The search is linear over the existing categories, and Exit For stops it
                        ' at the first internal name match.
                        For iCat As Integer = 0 To oHyDrUnitsCat.UnitCategories.Length - 1
                            If (oHyDrUnitsCat.UnitCategories(iCat).InternalName = UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Tag().ToString()) Then
                                ' Any failure while updating this category is swallowed, and the
                                ' loop moves on to the next grid row.
                                Try
                                    strPrimaryUnit = UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Cells(1).Value

                                    ' Only a reset refreshes the name, ID and unit list from the
                                    ' grid; otherwise the stored units are kept, and the display
                                    ' names are looked up in them.
                                    If UnitsCtl1.oReset = True Then
                                        oHyDrUnitsCat.UnitCategories(iCat).Name = UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Cells(0).Value
                                        oHyDrUnitsCat.UnitCategories(iCat).ID = CommonFunc.GetHyDrawGenData.GetCategoryIDByInternalName(oHyDrUnitsCat.UnitCategories(iCat).InternalName)

                                        Dim oUnitCmb As New DataGridViewComboBoxCell
                                        oUnitCmb = DirectCast(UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Cells(1), DataGridViewComboBoxCell)

                                        Dim newUnits() As HyDrawUnits.Unit
                                        ReDim Preserve newUnits(oUnitCmb.Items.Count - 1)

                                        For iUnits As Integer = 0 To oUnitCmb.Items.Count - 1

                                            Dim oNewUnit As New HyDrawUnits.Unit
                                            oNewUnit.DisplayName = oUnitCmb.Items(iUnits).ToString.Trim()
                                            oNewUnit.InternalName = CommonFunc.GetHyDrawGenData.GetUnitInternalName(oUnitCmb.Items(iUnits).ToString.Trim())
                                            newUnits(iUnits) = oNewUnit

                                        Next
                                        oHyDrUnitsCat.UnitCategories(iCat).Units = newUnits
                                    End If

                                    If (UnitsCtl1.ChkDualUnit.Checked = True) Then
                                        If (UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Cells(2).Value <> "") Then
                                            strAlternateUnit = UnitsCtl1.DataGridViewUnit.Rows.Item(iLoop).Cells(2).Value
                                            strAlternateUnitInternalName = (oHyDrUnitsCat.UnitCategories(iCat).UnitByDisplayName(strAlternateUnit)).InternalName
                                        End If
                                    End If
                                    strPrimaryUnitInternalName = (oHyDrUnitsCat.UnitCategories(iCat).UnitByDisplayName(strPrimaryUnit.Trim)).InternalName

                                    If (UnitsCtl1.RadImperial.Checked = True) Then
                                        oHyDrUnitsCat.UnitCategories(iCat).PrimaryUnitImperial = strPrimaryUnitInternalName
                                        If (UnitsCtl1.ChkDualUnit.Checked = True) Then
                                            oHyDrUnitsCat.UnitCategories(iCat).AlternateUnitImperial = strAlternateUnitInternalName
                                        End If
                                    Else
                                        oHyDrUnitsCat.UnitCategories(iCat).PrimaryUnitMetric = strPrimaryUnitInternalName
                                        If (UnitsCtl1.ChkDualUnit.Checked = True) Then
                                            oHyDrUnitsCat.UnitCategories(iCat).AlternateUnitMetric = strAlternateUnitInternalName
                                        End If
                                    End If

                                Catch ex As Exception

                                End Try
                                Exit For
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception

            End Try

            ' UnusedUnitCategory receives the merged categories and the tags seen in the grid. Its
            ' result replaces them unless it has no category array.
            Dim unUsedUnitCats As HyDrawUnits.Units = UnitsCtl1.UnusedUnitCategory(oHyDrUnitsCat, oCollection)
            If (unUsedUnitCats.UnitCategories Is Nothing) Then
                ' Assigning Categories is the only point where the edited categories are handed
                ' back to HyDrawUnits.
                oReadHyDrUnits.Categories = oHyDrUnitsCat
            Else
                oReadHyDrUnits.Categories = unUsedUnitCats

            End If
            oReadHyDrUnits = Nothing
        Catch ex As Exception
            ' This is the only catch in the form that reports the error to the user, using the
            ' form's caption as the title.
            MsgBox(ex.Message, , Me.Text)
        End Try
    End Sub

End Class
