' Drives the HyDraw Options dialog through its pages and checks what it saves. Each test builds a
' sequence of steps keyed by form name and hands them to Options. Options starts P003's timer,
' shows the dialog modally, and stops the timer once the dialog closes. Steps reach controls by
' name through Find, or by reflection through Member when a control is a member of a page's user
' control. After OK, results are read back with CUtility.ReadData from the drawing, or
' deserialized from the lists settings file.
Imports System.IO
Imports System.Reflection
Imports HyDrawCAD_Settings
Imports HyDrawCAD2021_Utility

''' <summary>
''' The Options dialog (026) as CSettings.showOptions opens it once the licence check has passed (here that
''' check always refuses, so the tests begin behind it): its pages are driven as a user would, through a
''' WinForms timer, and what OK saves is read back from the drawing and the settings files.
''' </summary>
Public Class P026_HyDrawCADSettings
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' The drawing each test works on; ReadData and SaveData are called on it.
    ''' </summary>
    Private ReadOnly doc As Document

    Public Sub New(ByVal fixture As DataServiceFixture)
        ' xUnit builds a new instance of the class for each test, so each test gets its own new
        ' drawing, while the fixture is shared across the class.
        doc = NewDrawing()
    End Sub

    Private Shared Function Member(ByVal owner As Object, ByVal name As String) As Object
        ' GetProperty is used rather than GetField, so the member must be a property, as VB makes
        ' a WithEvents control. A wrong name makes GetProperty return Nothing, and GetValue then
        ' throws instead of quietly returning a value.
        Return owner.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(owner)
    End Function

    Private Shared Function Find(Of T As Control)(ByVal form As Control, ByVal name As String) As T
        ' The search goes through all nested children, and the first match is taken. A name that
        ' matches nothing throws on the (0) index, so a renamed control fails the test at once.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Opens the dialog on a page and runs each step on the form it names when that form is showing (the
    ''' dialog, or one that it opens). P003's Drive runs them. Returns the dialog's result.
    ''' </summary>
    Private Function Options(ByVal tab As Integer, ByVal page As String, ParamArray steps() As KeyValuePair(Of String, Action(Of Form))) As DialogResult
        ' The timer is started before the modal call because ShowModalDialog blocks. The steps can
        ' only run from timer ticks inside the dialog's message loop.
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive(steps)
        ' This is a shared setting, so it is put in place before the dialog instance is
        ' constructed.
        NewfSettings.SetResourceManager(New RenneRo.ResManager)
        Dim dlg As New NewfSettings(tab, page)
        dlg.ShowInTaskbar = False
        ' The result is whatever the last step's button click set, such as OK or Cancel.
        Dim result As DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)
        ' Stopping the timer keeps leftover steps from firing into the next test's dialog.
        tm.Stop()
        Return result
    End Function

    Private Shared Function Stepping(ByVal formName As String, ByVal action As Action(Of Form)) As KeyValuePair(Of String, Action(Of Form))
        Return New KeyValuePair(Of String, Action(Of Form))(formName, action)
    End Function

    Private Shared Sub Click(ByVal form As Form, ByVal button As String)
        Find(Of Button)(form, button).PerformClick()
    End Sub

    <Fact>
    Public Sub TheOpCommandIsRefusedByTheLicenceCheck()
        ' Loading the assembly and running "op" sends the command through the host. The direct
        ' showOptions call then returns Cancel without any dialog, so no steps are queued here.
        Autodesk.AutoCAD.StandIn.Host.Load(GetType(CSettings).Assembly.Location)
        Run("op")
        Assert.Equal(DialogResult.Cancel, New CSettings().showOptions(0, "Balloon"))
    End Sub

    <Fact>
    Public Sub ABalloonShapeChosenAndSavedWithOKReadsBackFromTheDrawing()
        Dim result As DialogResult = Options(0, "Balloon",
            Stepping("NewfSettings", Sub(f)
                                         Dim shapes As Control = Find(Of Control)(f, "CompBalloonCtrl")
                                         ' The hexagon button is reached through the balloon
                                         ' control's own property, not by a name search of the
                                         ' form.
                                         CType(Member(shapes, "RbtnHexagon"), RadioButton).Checked = True
                                         Click(f, "BtnOK")
                                     End Sub))
        Assert.Equal(DialogResult.OK, result)
        Assert.Empty(P003_HyDrawAddNewDisplayFormat.Messages)
        ' The value is read from the same drawing the dialog saved to, so the kHexagon value can
        ' only come from OK.
        Assert.Equal(Settings.EnumBalloonType.kHexagon, CUtility.ReadData(doc).BalloonType)
    End Sub

    <Fact>
    Public Sub CancelKeepsTheDrawingsSettings()
        ' The value before the dialog is captured so the test holds whatever default the new
        ' drawing starts with.
        Dim before As Settings.EnumBalloonType = CUtility.ReadData(doc).BalloonType
        Dim result As DialogResult = Options(0, "Balloon",
            Stepping("NewfSettings", Sub(f)
                                         Dim shapes As Control = Find(Of Control)(f, "CompBalloonCtrl")
                                         CType(Member(shapes, "RbtnOval"), RadioButton).Checked = True
                                         Click(f, "BtnCancel")
                                     End Sub))
        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal(before, CUtility.ReadData(doc).BalloonType)
    End Sub

    <Fact>
    Public Sub SwitchingToImperialShowsTheInchValuesAndOKSavesTheUnit()
        Dim shown As Decimal
        Dim unit As String = Nothing
        Dim result As DialogResult = Options(0, "Units",
            Stepping("NewfSettings", Sub(f)
                                         ' Metric is ticked first so that ticking Imperial is a
                                         ' real change. A radio button raises CheckedChanged only
                                         ' when its state changes, so if the drawing were already
                                         ' imperial, no switch would run.
                                         Find(Of RadioButton)(f, "RadMetric").Checked = True
                                         Find(Of RadioButton)(f, "RadImperial").Checked = True
                                         shown = Find(Of NumericUpDown)(f, "NumericItemID").Value
                                         unit = Find(Of Label)(f, "LblUnitCaption1").Text
                                         Click(f, "BtnOK")
                                     End Sub))
        Assert.Equal(DialogResult.OK, result)
        Dim saved As Settings = CUtility.ReadData(doc)
        Assert.Equal(Settings.EnumUnitType.kImperial, saved.DrawingUnit)
        ' The value shown after the switch must be the inch field ItemNoTextSizeIN of the saved
        ' settings. CDec matches the NumericUpDown's Decimal type.
        Assert.Equal(CDec(saved.ItemNoTextSizeIN), shown)
        Assert.Equal("inch", unit)
    End Sub

    ''' <summary>
    ''' The drawing template page lists the templates installed in the settings' template folder, the sheet
    ''' size's template chosen as the settings name it; OK keeps it.
    ''' </summary>
    <Fact>
    Public Sub TheDrawingTemplatePageListsTheInstalledTemplates()
        Dim listed As String() = Nothing
        Dim result As DialogResult = Options(1, "DrawingTemplate",
            Stepping("NewfSettings", Sub(f)
                                         Dim page As Control = Find(Of Control)(f, "DrawingTemplateCtl1")
                                         ' The file-name column's combo items are the choices
                                         ' offered in the grid, captured before OK closes the
                                         ' dialog.
                                         listed = CType(Member(page, "ColumnFileName"), DataGridViewComboBoxColumn).Items.Cast(Of String).ToArray()
                                         Click(f, "BtnOK")
                                     End Sub))
        Assert.Equal(DialogResult.OK, result)
        Assert.Empty(P003_HyDrawAddNewDisplayFormat.Messages)
        ' Sorting makes the check independent of the order in which the folder is listed.
        Assert.Equal({"HyDraw Imperial.dwt", "HyDraw Metric.dwt", "HyDraw Title Block A.dwt"}, listed.OrderBy(Function(n) n).ToArray())
        ' The saved value is the sheet size, then "@", then the template file. Here that is sheet
        ' A with "HyDraw Title Block A.dwt".
        Assert.Equal("A@HyDraw Title Block A.dwt", CUtility.ReadData(doc).TitleInchSize)
    End Sub

    ''' <summary>
    ''' The Item ID page shows the shipped style by its example (identical items share their number); a
    ''' separator chosen for identical items shows its style's example, and OK saves that style.
    ''' </summary>
    <Fact>
    Public Sub TheItemIDPageSavesTheStyleThatItsExampleShows()
        ' The shipped settings are restored first, and then a fresh drawing is made. The
        ' constructor's doc was created before the reset, so only the new drawing is sure to start
        ' from the shipped style.
        ShippedSettings()
        Dim drawing As Document = NewDrawing()
        Dim shown As New List(Of String)
        Dim result As DialogResult = Options(0, "ItemId",
            Stepping("NewfSettings", Sub(f)
                                         shown.Add(Find(Of Label)(f, "lblCompIDExample").Text)
                                         Find(Of ComboBox)(f, "CmbComponentSeparator").SelectedItem = "Dash"
                                         shown.Add(Find(Of Label)(f, "lblCompIDExample").Text)
                                         Click(f, "BtnOK")
                                     End Sub))
        Assert.Equal(DialogResult.OK, result)
        ' The first text is the shipped style's example. The second text appears after Dash is
        ' chosen, with identical items still grouped.
        Assert.Equal({"1, 1, 2, 2 ...", "1-1, 1-2, 2-1, 2-2 ..."}, shown)
        Dim saved As Settings = CUtility.ReadData(drawing)
        ' The Dash-with-grouping choice is stored as kOption3, together with its separator and
        ' numeric count.
        Assert.Equal(Settings.EnumNamingStyle.kOption3, saved.NamingStyle)
        Assert.True(saved.CompGroupIdenticalItems)
        Assert.Equal(Settings.EnumItemIDSeparator.kDash, saved.ComponentItemIDSeparator)
        Assert.Equal(Settings.EnumItemIDCount.kNumeric, saved.ComponentItemIDCount)
    End Sub

    <Fact>
    Public Sub AColourPickedForAConnectionTypeIsSavedAndShownOnReopening()
        ' The Pressure row is looked up by its InternalName cell each time it is needed. Single
        ' throws if there is no such row, or more than one.
        Dim Pressure As Func(Of Form, DataGridViewRow) = Function(f) Find(Of DataGridView)(f, "DGVConnections").Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("InternalName").Value) = "Pressure")
        Dim result As DialogResult = Options(1, "Connections",
            Stepping("NewfSettings", Sub(f)
                                         ' The ISO box is cleared, which unlocks the row; a click on its colour cell opens
                                         ' the colour picker, where Blue is chosen.
                                         Dim grid As DataGridView = Find(Of DataGridView)(f, "DGVConnections")
                                         ' Clearing ISO comes first because, as the step's comment
                                         ' says, the row stays locked until then.
                                         Pressure(f).Cells("ISO").Value = False
                                         grid.Focus()
                                         grid.CurrentCell = Pressure(f).Cells("Color")
                                         ' BeginEdit(True) on the current colour cell creates the
                                         ' grid's editing ComboBox. That ComboBox is where the
                                         ' colour is actually chosen.
                                         grid.BeginEdit(True)
                                         Dim picker As ComboBox = CType(grid.EditingControl, ComboBox)
                                         picker.SelectedIndex = picker.Items.IndexOf("Blue")
                                         ' Moving focus to OK takes it off the grid, so the grid
                                         ' can end the cell edit before the click reads the
                                         ' values.
                                         Find(Of Button)(f, "BtnOK").Select()
                                         Click(f, "BtnOK")
                                     End Sub))
        Assert.Equal(DialogResult.OK, result)
        Assert.Empty(P003_HyDrawAddNewDisplayFormat.Messages)
        Dim shown As Object = Nothing
        Options(1, "Connections", Stepping("NewfSettings", Sub(f)
                                                               shown = Pressure(f).Cells("Color").Value
                                                               Click(f, "BtnCancel")
                                                           End Sub))
        ' The colours are compared by ARGB because Color equality also compares names. A named
        ' Blue would not equal the same colour built from numbers.
        Assert.Equal(Color.Blue.ToArgb(), CType(shown, Color).ToArgb())
    End Sub

    ''' <summary>
    ''' A line type that the drawing holds with no description is listed by its name, and Others stays last.
    ''' </summary>
    <Fact>
    Public Sub ALineTypeWithoutADescriptionIsListedBeforeOthers()
        ' The linetype is committed to the drawing before the dialog opens, so the Connections
        ' page finds it when it fills its list.
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim table As LinetypeTable = CType(tr.GetObject(doc.Database.LinetypeTableId, OpenMode.ForWrite), LinetypeTable)
            Dim plain As New LinetypeTableRecord With {.Name = "PLAIN"}
            table.Add(plain)
            tr.AddNewlyCreatedDBObject(plain, True)
            tr.Commit()
        End Using
        Dim listed As String() = Nothing
        Options(1, "Connections", Stepping("NewfSettings", Sub(f)
                                                               Dim column As DataGridViewColumn = Find(Of DataGridView)(f, "DGVConnections").Columns("ConnectionLineType")
                                                               listed = CType(column, DataGridViewComboBoxColumn).Items.Cast(Of String).ToArray()
                                                               Click(f, "BtnCancel")
                                                           End Sub))
        ' The entry is listed with two leading spaces before the name.
        Assert.Contains("  PLAIN", listed)
        Assert.Equal("Others", listed.Last())
    End Sub

    <Fact>
    Public Sub AListFormatIsAddedRenamedAndGivenItsColumns()
        Dim lists As Object = Nothing
        ' keyRowMoves starts True, so the final Assert.False also proves the last step actually
        ' ran.
        Dim keyRowMoves As Boolean = True
        Dim result As DialogResult = Options(1, "ListsANDCharts",
            Stepping("NewfSettings", Sub(f)
                                         ' This is captured in the first step and reused later,
                                         ' because the menu items are reached as properties of
                                         ' this control.
                                         lists = Find(Of Control)(f, "ListsCtl1")
                                         Dim tree As TreeView = Find(Of TreeView)(f, "TreeViewListsNode")
                                         ' PartsList is selected first so the new folder is added
                                         ' under it.
                                         tree.SelectedNode = tree.Nodes("PartsList")
                                         CType(Member(lists, "tsmAddNewFolder"), ToolStripMenuItem).PerformClick()
                                     End Sub),
            Stepping("FAddNewListFormat", Sub(f)
                                              Find(Of TextBox)(f, "TextBoxNodeName").Text = "Pumps"
                                              Click(f, "ButtonOK")
                                          End Sub),
            Stepping("NewfSettings", Sub(f)
                                         Dim tree As TreeView = Find(Of TreeView)(f, "TreeViewListsNode")
                                         tree.SelectedNode = tree.Nodes("PartsList").Nodes("Pumps")
                                         CType(Member(lists, "tsmRenameFolder"), ToolStripMenuItem).PerformClick()
                                     End Sub),
            Stepping("FEditListFormatName", Sub(f)
                                                Find(Of TextBox)(f, "TextBoxName").Text = "Pump List"
                                                Click(f, "ButtonOK")
                                            End Sub),
            Stepping("NewfSettings", Sub(f)
                                         Dim tree As TreeView = Find(Of TreeView)(f, "TreeViewListsNode")
                                         ' The renamed node is found by the key "PumpList", while
                                         ' its saved name is "Pump List". Picking the wrong node
                                         ' would add the columns elsewhere.
                                         tree.SelectedNode = tree.Nodes("PartsList").Nodes("PumpList")
                                         Click(f, "PartListAddNewBtn")
                                     End Sub),
            Stepping("DSelectPartColumns", Sub(f)
                                               Dim props As CheckedListBox = Find(Of CheckedListBox)(f, "CheckedListBox1")
                                               For i As Integer = 0 To props.Items.Count - 1
                                                   ' Every item is set, so only Pressure ends up
                                                   ' checked and all other columns are cleared.
                                                   props.SetItemChecked(i, CStr(CType(props.Items(i), DataRowView)("InternalName")) = "Pressure")
                                               Next
                                               Click(f, "OK_Button")
                                           End Sub),
            Stepping("NewfSettings", Sub(f)
                                         ' The row below the nets list's key row NetName cannot move up.
                                         Dim tree As TreeView = Find(Of TreeView)(f, "TreeViewListsNode")
                                         ' The first format of the nets list is selected, and row
                                         ' 1, just below the key row, is picked.
                                         tree.SelectedNode = tree.Nodes("NetsList").Nodes(0)
                                         Dim nets As DataGridView = Find(Of DataGridView)(f, "NetListDataGridView")
                                         nets.ClearSelection()
                                         nets.Rows(1).Selected = True
                                         keyRowMoves = Find(Of Button)(f, "NetListMoveUpBtn").Enabled
                                         Click(f, "BtnOK")
                                     End Sub))
        Assert.Equal(DialogResult.OK, result)
        Assert.Empty(P003_HyDrawAddNewDisplayFormat.Messages)
        Assert.False(keyRowMoves)
        Dim saved As ListSettings
        ' The lists settings are read straight from their XML file, because OK writes list formats
        ' there rather than into the drawing.
        Using reader As New StreamReader(New CUtility().ListsSettingsFile)
            saved = CType(New Xml.Serialization.XmlSerializer(GetType(ListSettings)).Deserialize(reader), ListSettings)
        End Using
        Dim pumps As Formats = saved.Lists("PartsList").Format.Single(Function(x) x.Name = "Pump List")
        Assert.Contains("Pressure", pumps.Columns.Select(Function(c) c.InternalName))
        ' The existing first format must not gain the column, which shows that it was added only
        ' to Pump List.
        Assert.DoesNotContain("Pressure", saved.Lists("PartsList").Format(0).Columns.Select(Function(c) c.InternalName))
    End Sub

    ''' <summary>
    ''' OK refuses, with a message, a start row too large for a number, and from the document tab a symbol
    ''' library without its symbols folder, whose page it then shows. Then a velocity or gauge port distance
    ''' left blank is reported on OK, and the settings saved after it are still saved.
    ''' </summary>
    <Fact>
    Public Sub OKRefusesWhatItCannotSaveAndReportsABlankVelocityOrPortDistance()
        ' This is a fresh, empty temporary folder, so it has no symbols folder for OK to find.
        Dim library As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim installed As String = Nothing
        Dim shown As Boolean
        Dim grid As Boolean = CUtility.ReadData(doc).GridSquare
        Dim result As DialogResult = Options(1, "ListsANDCharts",
            Stepping("NewfSettings", Sub(f)
                                         ' Eleven digits exceed Integer's 2147483647. OK refuses
                                         ' and the dialog stays open, so the next NewfSettings
                                         ' step runs on the same dialog.
                                         Find(Of TextBox)(f, "PartListStartRowTxt").Text = "99999999999"
                                         Click(f, "BtnOK")
                                     End Sub),
            Stepping("NewfSettings", Sub(f)
                                         Find(Of TextBox)(f, "PartListStartRowTxt").Text = "1"
                                         installed = Find(Of TextBox)(f, "TextLibraryDataPath").Text
                                         Find(Of TextBox)(f, "TextLibraryDataPath").Text = library
                                         ' Tab 0 is chosen before OK so the library check fails
                                         ' from another tab, and the dialog has to bring the
                                         ' library page back into view.
                                         Find(Of TabControl)(f, "TabHyDrawOption").SelectedIndex = 0
                                         Click(f, "BtnOK")
                                     End Sub),
            Stepping("NewfSettings", Sub(f)
                                         ' The box is visible only if OK switched back to the
                                         ' library's page.
                                         shown = Find(Of TextBox)(f, "TextLibraryDataPath").Visible
                                         ' The installed path is put back so this OK gets past the
                                         ' library check.
                                         Find(Of TextBox)(f, "TextLibraryDataPath").Text = installed
                                         ' The blank velocity and port distance fields are placed
                                         ' among other changes. The asserts then show that the
                                         ' grid and prefix changes are still saved.
                                         Find(Of TextBox)(f, "TxtPressureLineVelocity").Text = ""
                                         Find(Of CheckBox)(f, "chkGridSquare").Checked = Not grid
                                         Find(Of TextBox)(f, "TxtDstfrmPort").Text = ""
                                         Find(Of TextBox)(f, "TxtGaugePrefix").Text = "GP"
                                         Click(f, "BtnOK")
                                     End Sub))
        Assert.Equal(DialogResult.OK, result)
        ' The four messages are the start row, the library folder, the blank velocity and the
        ' blank port distance.
        Assert.Equal(4, P003_HyDrawAddNewDisplayFormat.Messages.Count)
        Assert.True(shown)
        Dim saved As Settings = CUtility.ReadData(doc)
        Assert.Equal(Not grid, saved.GridSquare)
        Assert.Equal("GP", saved.GaugePortPrefix)
    End Sub

    ''' <summary>
    ''' The envelope layer that the drawing's settings name is made when the dialog opens, also when the
    ''' stored colour is an OLE system colour, as the colour button's default background is saved.
    ''' </summary>
    <Fact>
    Public Sub TheEnvelopeLayerIsMadeWhenItsColourIsASystemColour()
        Dim config As Settings = CUtility.ReadData(doc)
        config.EnvelopeLineLayer = "ENVELOPE"
        ' The settings are written straight into the drawing before the dialog opens, so only the
        ' dialog's opening can create the layer.
        config.EnvelopeLineColor = &H80000009
        CUtility.SaveData(config, doc)
        ' The dialog is cancelled at once, so nothing is saved by OK. Any layer found afterwards
        ' was made when the dialog opened.
        Options(0, "Misc", Stepping("NewfSettings", Sub(f) Click(f, "BtnCancel")))
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Assert.True(CType(tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead), LayerTable).Has("ENVELOPE"))
        End Using
    End Sub

End Class
