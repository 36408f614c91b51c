' Tests the data-interface classes against service hosts that DataServiceFixture starts once for
' the whole test class and closes when the class is done. Every test shares one temporary copy of
' the library, so a test that adds a record deletes it again. Each test runs in a new instance
' whose constructor opens a new drawing. A test either calls the data classes directly or drives
' their modal dialogs through Answer, which polls the open forms on a timer while the blocking
' call runs. Find, Click and PumpToSelect look up controls, simulate grid clicks and build the
' component that the selection dialog searches for.
Imports System.IO
Imports System.Reflection
Imports HyDrawCAD_DataInterface
Imports HyDrawSystem
Imports UnitType = HyDrawSystem.Utilities.EnumUnitType

''' <summary>
''' Starts the data services' stand-in once, in this process, at the addresses of
''' HyDrawCAD DataInterface.dll.config, over a fresh copy of its library. Dialogs get no
''' synchronization context, as in the host.
''' </summary>
Public Class DataServiceFixture
    Implements IDisposable

    ''' <summary>
    ''' These are the hosts returned by Start, kept so that Dispose can close every one of them.
    ''' </summary>
    Private ReadOnly hosts() As System.ServiceModel.ServiceHost

    Public Sub New()
        ' This must be set before any form or control is created on this thread, because the
        ' setting is read when a control is first made.
        WindowsFormsSynchronizationContext.AutoInstall = False
        ' The config file and the shipped DataService.xml are both expected in the folder of the
        ' assembly that holds ComponentData.
        Dim folder As String = Path.GetDirectoryName(GetType(ComponentData).Assembly.Location)
        ' The "N" GUID format gives 32 hex digits without dashes, so each fixture gets a new file
        ' name and the shipped library is only ever read.
        Dim library As String = Path.Combine(Path.GetTempPath(), "HyDrawDataService" & Guid.NewGuid().ToString("N") & ".xml")
        File.Copy(Path.Combine(folder, "DataService.xml"), library)
        ' Start gets the config path and the path of the copy, and returns the hosts it opened.
        hosts = HyDrawDataServiceStandIn.Program.Start(Path.Combine(folder, "HyDrawCAD DataInterface.dll.config"), library)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each host As System.ServiceModel.ServiceHost In hosts
            host.Close()
        Next
    End Sub
End Class

Public Class P009_HyDrawCADDataInterface
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' The fixture parameter is not stored; asking for it makes xUnit start the services before the
    ''' first test in the class.
    ''' </summary>
    Public Sub New(ByVal fixture As DataServiceFixture)
        NewDrawing()
    End Sub

    <Fact>
    Public Sub ComponentDataFindsAModelByItsCodeAndUpdatesItsProperty()
        Using data As New ComponentData()
            Dim id As Integer = data.getModelCodeIDbyModelCode("CYL-50-30-200")
            ' The code lookup returns the model's row ID in the library copy, and the update below
            ' uses that ID.
            Assert.Equal(4, id)
            Dim changes As New Properties()
            ' A length typed in a metric drawing is already in the library's unit (millimetres).
            changes.AddProperty(New PropertySpec("Stroke", "Stroke", "250") With {.Datatype = PropertySpec.EnumDataType.Numerical, .UnitCategory = 1})
            Dim message As String = ""
            ' The message variable is passed so that any text the call leaves in it becomes the
            ' assertion's failure message.
            Assert.True(data.UpdateComponentData(changes, id, message, UnitType.Metric), message)
            Dim stroke As PropertySpec = data.GetModelProperties("CYL-50-30-200", UnitType.Metric).GetPropertyByInternalName("Stroke")
            ' StartsWith still accepts the value if it comes back formatted with decimals after
            ' 250.
            Assert.StartsWith("250", stroke.Value)
            ' The same model in inches: the service converts from the library's millimetres.
            Assert.Equal("50", data.GetModelData(0, "CYL-50-30-200", UnitType.Metric).Rows(0)("Bore"))
            ' The library stores 50 mm, and 50 / 25.4 = 1.9685, which shows as 1.97 with two
            ' decimals.
            Assert.Equal("1.97", data.GetModelData(0, "CYL-50-30-200", UnitType.Imperial).Rows(0)("Bore"))
            ' An unknown model code gives 0 rather than an exception, and the subsystem test below
            ' uses the same convention for an absent record.
            Assert.Equal(0, data.getModelCodeIDbyModelCode("NO-SUCH-MODEL"))
        End Using
    End Sub

    <Fact>
    Public Sub ModelsFoundForAnImperialDrawingShowImperialValues()
        Using data As New ComponentData()
            ' The fifteen blank criterion values and the three blank strings leave only the
            ' manufacturer and the model-code text as filters.
            Dim found As DataTable = data.GetLinkedCompData("1", {"Northwind Hydraulics"}, "NWP-25", "", 0, Enumerable.Repeat("", 15).ToArray(), {"", "", ""}, UnitType.Imperial)
            ' 250 bar × 14.5038 ≈ 3626 psi, 25 L/min / 3.785 ≈ 6.6 US gal/min, and 80 °C × 9/5 +
            ' 32 = 176 °F.
            Assert.Equal("3626", found.Rows(0)("Pressure"))
            Assert.Equal("6.6", found.Rows(0)("Flow"))
            Assert.Equal("176", found.Rows(0)("Temperature"))
            Dim stroke As PropertySpec = data.GetModelProperties("CYL-63-36-300", UnitType.Imperial).GetPropertyByInternalName("Stroke")
            ' In an imperial drawing the display name gets the unit in braces, and 11.8 in is
            ' about 300 mm (300 / 25.4 = 11.81).
            Assert.Equal("Stroke {in}", stroke.Name)
            Assert.Equal("11.8", stroke.Value)
        End Using
    End Sub

    ''' <summary>
    ''' On a system whose decimal separator is a comma, a value typed as "25,4" mm (a search criterion) is
    ''' converted as 25.4 mm: 1 in, not 10.
    ''' </summary>
    <Fact>
    Public Sub AValueWithADecimalCommaIsConvertedAsThatNumber()
        ' The thread culture is saved so that Finally can restore it; later tests on this thread
        ' parse numbers with whatever culture is left.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' In de-DE the comma is the decimal separator and the period groups thousands.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Using data As New HyDrawGenData()
                Assert.Equal("1", data.GetConvertedValue("25,4", 1, 2))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub GenDataConvertsBetweenUnitsAndFindsLibraries()
        Using data As New HyDrawGenData()
            ' 100 × 9/5 + 32 = 212. Converting to the same unit returns the text unchanged, 2 ×
            ' 25.4 = 50.8, and an empty value stays empty.
            Assert.Equal("212", data.GetConvertedValue("100", "°C", "°F"))
            Assert.Equal("80", data.GetConvertedValue("80", "°C", "°C"))
            Assert.Equal("50.8", data.GetConvertedValue("2", "in", "mm"))
            Assert.Equal("", data.GetConvertedValue("", "in", "mm"))
            ' This round trip, from name to ID and back to a detail row or name, checks that both
            ' lookups agree on the same record.
            Assert.Equal("Hydraulic Symbols", data.GetLibraryDetail(data.GetLibraryID("Hydraulic Symbols")).Rows(0)("SymbolLibraryPath"))
            Assert.Equal("Hydraulic", data.GetApplicationName(data.GetApplicationID("Hydraulic")))
        End Using
    End Sub

    <Fact>
    Public Sub SubsystemSavedIsFoundBySearchAndDeleted()
        Using subsystems As New Subsystems()
            Dim props As New Properties()
            props.AddProperty(New PropertySpec("ModelCode", "Model Code", "PU-TEST-07"))
            props.AddProperty(New PropertySpec("Manufacturer", "Manufacturer", "Contoso Fluid Power"))
            props.AddProperty(New PropertySpec("Pressure", "Pressure", "160"))
            ' The first save under model code PU-TEST-07 succeeds; the next line repeats it with a
            ' different drawing.
            Assert.True(subsystems.AddSubSystem(props, "PowerUnit07.dwg", "Hydraulic", "Power Units", UnitType.Metric))
            ' A second subsystem under the same model code is refused.
            Assert.False(subsystems.AddSubSystem(props, "PowerUnit08.dwg", "Hydraulic", "Power Units", UnitType.Metric))
            ' The partial text "PU-TEST" still finds PU-TEST-07, and the trailing empty strings
            ' leave every other criterion open.
            Dim found As DataTable = subsystems.SearchSubSystems("Power Units", "Contoso Fluid Power", "PU-TEST", 0, UnitType.Metric, "", "", "", "", "", "", "", "", "")
            Assert.Equal(1, found.Rows.Count)
            Assert.Equal("PowerUnit07.dwg", found.Rows(0)("DrawingName"))
            ' A category is used when a subsystem is in it; a failed call shows a message, closed here.
            Dim used As Boolean
            ' Both category checks run inside Answer because a failing call opens a message box
            ' that would otherwise block the test.
            Answer(Sub() used = subsystems.IsCategoryUsed("Power Units") AndAlso Not subsystems.IsCategoryUsed("Valves"), Sub(f) f.Close())
            Assert.True(used)
            Dim id As Integer = subsystems.GetSubsystemID("PU-TEST-07")
            ' Deleting the subsystem returns the shared library copy to its earlier state for the
            ' other tests in this class.
            Assert.True(subsystems.DeleteSubSystem(id))
            ' After deletion the lookup gives 0, the same result as for a model code that never
            ' existed.
            Assert.Equal(0, subsystems.GetSubsystemID("PU-TEST-07"))
        End Using
    End Sub

    <Fact>
    Public Sub PipeOrTubeChosenByInsideDiameterAndPressure()
        Using lines As New ConnectionLineData()
            ' Tubes of steel are searched with an inside diameter of 8.5 and a pressure of 200 in
            ' metric units; the expected part numbers must come back in this order.
            Dim tubes As DataTable = lines.SelectPipeOrTubeByPressureAndID("Tube", "Steel", 8.5, 200, UnitType.Metric)
            Assert.Equal({"PT-12", "PT-16"}, tubes.Rows.Cast(Of DataRow)().Select(Function(r) r("PartNumber").ToString()).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PortSizesOfAPortTypeAndGeometryCategories()
        Using ports As New ExternalPortData()
            ' The BSPP port type is expected to list exactly three sizes in the library copy.
            Assert.Equal(3, ports.GetPortSizeForPortType("BSPP", UnitType.Metric).Rows.Count)
        End Using
        Using geometry As New GeometryData()
            Assert.Equal("Mounting", geometry.GetCategories().Rows(0)("Category"))
        End Using
    End Sub

    <Fact>
    Public Sub SymbolLibraryMenuItemAddedOnce()
        ' The temp folder is passed as the folder the symbol library data works in.
        Using library As New SymbolLibraryData(Path.GetTempPath())
            ' The test relies on the fresh library copy having no "Filters" item under menu 1.
            Assert.False(library.IsMenuItemExist(1, "Filters"))
            Assert.True(library.AddMenuItem(1, "Filters"))
            Assert.True(library.IsMenuItemExist(1, "Filters"))
            ' A second add of the same item is refused rather than stored twice.
            Assert.False(library.AddMenuItem(1, "Filters"))
        End Using
    End Sub

    <Fact>
    Public Sub OnlineServiceGrantsNoSubscription()
        Dim expired As Boolean, failed As Boolean, started As Date, ends As Date
        ' The outcome is reported as an expired subscription, not as a failed call: expired is set
        ' and failed is not.
        Assert.False(New HyDrawComponentDataService().ValidateSerialNo("HD-0001", expired, failed, started, ends))
        Assert.True(expired)
        Assert.False(failed)
    End Sub

    <Fact>
    Public Sub MissingConfigurationGivesNoClientAndTheMessage()
        Dim config As String = GetType(ComponentData).Assembly.Location & ".config"
        ' This private static flag caches whether the config was read; clearing it below forces
        ' the configurator to read the file again.
        Dim flag As FieldInfo = GetType(HyDrawDataServiceClientConfigurator).GetField("configurationFileRead", BindingFlags.NonPublic Or BindingFlags.Static)
        ' The config is moved aside so that it is missing for the call, and Finally moves it back
        ' for the later tests.
        File.Move(config, config & ".away")
        Dim captions As New List(Of String)
        Try
            flag.SetValue(Nothing, False)
            Dim client As Object = Nothing
            ' With no config the call shows a message box; the callback records its caption and
            ' closes it so the call can return.
            Answer(Sub() client = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService(),
                   Sub(f)
                       captions.Add(f.Text)
                       f.Close()
                   End Sub)
            Assert.Null(client)
            ' Exactly one message box appears, with the data service caption.
            Assert.Equal({"CydeVik.com Data Service"}, captions.ToArray())
        Finally
            File.Move(config & ".away", config)
        End Try
        ' With the file back, the same call gives a client, so the failed attempt did not leave a
        ' cached failure.
        Assert.NotNull(HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService())
    End Sub

    <Fact>
    Public Sub ComponentSelectSearchesAndPicksAModel()
        Dim picked As ModelData = Nothing
        Dim includeAcc, addAcc, online As Boolean, sheet As LinkedDocument = Nothing
        Dim pump As Component = PumpToSelect()
        ' The empty serial number keeps the search on local data, and the by-reference online flag
        ' is checked after the dialog closes.
        Answer(Sub() picked = New FComponentSelect().SelectComponent(pump, UnitType.Metric, includeAcc, addAcc, online, sheet, "", "2021", False, False),
               Sub(f)
                   ' The local data source is chosen before the search, so that the search reads
                   ' the library copy.
                   CType(Find(f, "rbLocalComponentData"), RadioButton).PerformClick()
                   Find(f, "TxtModelCode").Text = "NWP"
                   CType(Find(f, "ButtSearch"), Button).PerformClick()
                   Dim grid As DataGridView = CType(Find(f, "DGVModelProperties"), DataGridView)
                   ' The partial code "NWP" matches two models.
                   Assert.Equal(2, grid.Rows.Count)
                   ' The current cell and the simulated click both point at the second row, so the
                   ' form picks that model whichever one it reads.
                   grid.CurrentCell = grid.Rows(1).Cells(1)
                   Click(grid, 1, 1)
                   CType(Find(f, "ButtOK"), Button).PerformClick()
               End Sub)
        Assert.Equal("NWP-25-250", picked.GetPropertyByInternalName("ModelCode").Value)
        Assert.False(online)
    End Sub

    ''' <summary>
    ''' A criterion typed in the drawing's units (Pressure >= 3000 psi) is converted to the library's
    ''' bar for the search: the pump of 180 bar (2611 psi) is left out.
    ''' </summary>
    <Fact>
    Public Sub SearchByACriterionValueListsOnlyTheModelsMeetingIt()
        Dim includeAcc, addAcc, online As Boolean, sheet As LinkedDocument = Nothing
        Dim found As String() = Nothing
        Dim pump As Component = PumpToSelect()
        ' Call is needed because the dialog's return value is discarded here.
        Answer(Sub() Call New FComponentSelect().SelectComponent(pump, UnitType.Imperial, includeAcc, addAcc, online, sheet, "", "2021", False, False),
               Sub(f)
                   CType(Find(f, "rbLocalComponentData"), RadioButton).PerformClick()
                   ' 3000 psi / 14.5038 ≈ 206.8 bar. The 210 and 250 bar pumps pass this limit,
                   ' and the 180 bar pump does not.
                   Find(f, "txtDesignProp1").Text = "3000"
                   CType(Find(f, "ButtSearch"), Button).PerformClick()
                   ' The model codes are read before Close, while the grid still holds the search
                   ' result.
                   found = CType(Find(f, "DGVModelProperties"), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("ModelCode").Value.ToString()).ToArray()
                   f.Close()
               End Sub)
        Assert.Equal({"NWP-16-210", "NWP-25-250"}, found)
    End Sub

    <Fact>
    Public Sub OnlineSearchAfterTheSubscriptionNoticeShowsModelsInTheDrawingUnitsToViewOnly()
        Dim notices As New List(Of String)
        Dim picked As ModelData = Nothing
        Dim includeAcc, addAcc, online As Boolean, sheet As LinkedDocument = Nothing
        Dim pump As Component = PumpToSelect()
        ' The serial number HD-0001, which the service reports as expired, makes a subscription
        ' notice appear before the selection form.
        Answer(Sub() picked = New FComponentSelect().SelectComponent(pump, UnitType.Metric, includeAcc, addAcc, online, sheet, "HD-0001", "2021", False, False),
               Sub(f)
                   ' The callback is called once per new window: first the notice, then the
                   ' selection form that follows it.
                   If TypeOf f Is SubscriptionExpired Then
                       notices.Add(f.Text)
                       CType(Find(f, "butOK"), Button).PerformClick()
                       Return
                   End If
                   CType(Find(f, "rbVESTOnlineData"), RadioButton).PerformClick()
                   Find(f, "TxtModelCode").Text = "NWP-25"
                   CType(Find(f, "ButtSearch"), Button).PerformClick()
                   Dim grid As DataGridView = CType(Find(f, "DGVModelProperties"), DataGridView)
                   Assert.Equal(1, grid.Rows.Count)
                   ' The service gives 3626 lbf/in² and 6.6 US gal/min; the drawing is metric.
                   Assert.Equal("250", grid.Rows(0).Cells("Pressure").Value)
                   Assert.Equal("25", grid.Rows(0).Cells("Flow").Value)
                   ' The first data row is clicked; models found online can be viewed but not
                   ' taken.
                   Click(grid, 1, 0)
                   ' The OK button stays disabled, so an online model cannot be returned.
                   Assert.False(CType(Find(f, "ButtOK"), Button).Enabled)
                   f.Close()
               End Sub)
        Assert.Equal({"CydeVik.com Data Service"}, notices.ToArray())
        ' The form was closed without OK, so nothing is picked.
        Assert.Null(picked)
    End Sub

    <Fact>
    Public Sub LinkedAccessoryUntickedIsRemovedFromTheSymbol()
        Dim accessories As New Accessories()
        For Each code As String In {"NWF-10", "CPG-400"}
            Dim accessory As New Accessory()
            accessory.ModelData.AddProperty(New PropertySpec("ModelCode", "Model Code", code))
            accessories.Add(accessory, False)
        Next
        Dim result As String = Nothing
        Answer(Sub() result = New FLinkedAccessories().SelectLinkedAccessories(accessories, "NWP-16-210", "Hydraulic", UnitType.Metric, False),
               Sub(f)
                   Dim grid As DataGridView = CType(Find(f, "LVComp"), DataGridView)
                   Assert.Equal({"NWF-10", "CPG-400"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("ModelCode").Value.ToString()).ToArray())
                   ' The type of the second accessory is carried in the Tag of its Description
                   ' cell.
                   Assert.Equal("Pressure Gauge", grid.Rows(1).Cells("Description").Tag)
                   ' Unticking the first row marks NWF-10 for removal when the list is saved.
                   grid.Rows(0).Cells("Included").Value = False
                   CType(Find(f, "ButSave"), Button).PerformClick()
               End Sub)
        Assert.Equal("OK", result)
        ' The accessory list passed in is changed in place: only CPG-400 is left.
        Assert.Equal({"CPG-400"}, accessories.Cast(Of Accessory)().Select(Function(a) a.ModelData.Item("ModelCode").Value).ToArray())
    End Sub

    ''' <summary>
    ''' Accessories chosen as the property palette has them chosen (SelectComponent): a gauge found by its model
    ''' code in the Accessories search and added twice is saved as two accessories of its component type.
    ''' </summary>
    <Fact>
    Public Sub AccessoriesAddedInTheSelectionKeepTheirComponentType()
        Dim accessories As New Accessories(), added As New Accessories(), saved As Boolean
        ' The resource manager is set before the form is constructed.
        FAccessory.SetResourceManager(New RenneRo.ResManager())
        Answer(Sub() saved = New FAccessory().SelectComponent(accessories, "Hydraulic", UnitType.Metric, added), AddressOf AddTwoGauges)
        Assert.True(saved)
        ' Each accessory added keeps its component type, so the gauge appears twice.
        Assert.Equal({"Pressure Gauge", "Pressure Gauge"}, accessories.Cast(Of Accessory)().Select(Function(a) a.ComponentType))
    End Sub

    ''' <summary>
    ''' An accessory searched by its second criterion alone, a range typed in the drawing's units: the gauges
    ''' of Pressure 5000-6000 psi (345-414 bar) are the one of 400 bar.
    ''' </summary>
    <Fact>
    Public Sub AccessoriesSearchedByTheSecondCriterionAloneAreFoundInTheDrawingsUnits()
        Dim found As String() = Nothing
        FAccessory.SetResourceManager(New RenneRo.ResManager())
        Answer(Sub() Call New FAccessory().SelectComponent(New Accessories(), "Hydraulic", UnitType.Imperial, New Accessories()),
               Sub(f)
                   ' Three kinds of window can appear: the property picker that the second
                   ' parameter button opens, the accessory form, and anything else, such as a
                   ' message box, whose caption is recorded.
                   If TypeOf f Is formSelectProperty Then
                       Dim list As ListBox = CType(Find(f, "ListBoxProperty"), ListBox)
                       ' Pressure is chosen as the second criterion.
                       list.SelectedIndex = list.FindString("Pressure")
                       CType(Find(f, "OK_Button"), Button).PerformClick()
                   ElseIf TypeOf f Is FAccessory Then
                       CType(Find(f, "RbtnAccessories"), RadioButton).PerformClick()
                       CType(Find(f, "ComboCompType"), ComboBox).SelectedItem = "Pressure Gauge"
                       CType(Find(f, "ButtonParameter2"), Button).PerformClick()
                       ' 5000 / 14.5038 ≈ 344.7 bar and 6000 / 14.5038 ≈ 413.7 bar, so of the
                       ' gauges only the 400 bar one falls inside the range.
                       Find(f, "TextParameter2").Text = "5000-6000"
                       CType(Find(f, "ButtSearch"), Button).PerformClick()
                       ' The guard keeps a message box caption recorded earlier, so the assertion
                       ' shows that text instead of an empty list.
                       If found Is Nothing Then found = CType(Find(f, "LVComp"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                       f.Close()
                   Else
                       found = {f.Text}
                       f.Close()
                   End If
               End Sub)
        Assert.Equal({"CPG-400"}, found)
    End Sub

    ''' <summary>FAccessory answered as a user does: the Accessories search for CPG-400, the gauge found added twice, OK.</summary>
    Friend Shared Sub AddTwoGauges(ByVal f As Form)
        CType(Find(f, "RbtnAccessories"), RadioButton).PerformClick()
        Find(f, "txtModelCode").Text = "CPG-400"
        CType(Find(f, "ButtSearch"), Button).PerformClick()
        Dim found As ListView = CType(Find(f, "LVComp"), ListView)
        ' The first search hit becomes the selected and focused item that the add button acts on.
        found.Items(0).Selected = True
        found.Items(0).Focused = True
        ' The add button is clicked twice, once for each copy of the gauge.
        For Each click As Integer In {1, 2}
            CType(Find(f, "ButAdd"), Button).PerformClick()
        Next
        CType(Find(f, "ButSave"), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' On a first start (the shipped online data settings) the list opens as it does later: "All" first,
    ''' the library's manufacturers after it, all ticked. "All" cleared and two manufacturers ticked (each
    ''' picked, then ticked, as a click does), both are kept.
    ''' </summary>
    <Fact>
    Public Sub ManufacturersChosenForOnlineDataOnAFirstStartAreKept()
        ' Deleting the saved settings makes the dialog start from the shipped settings, as on a
        ' first start.
        File.Delete(New HyDrawCAD2021_Utility.CUtility().LocalSettingsPath & "\OnlineDataAccessSettings.xml")
        Dim chosen As DialogResult
        Answer(Sub() chosen = New ManufacturerNames("HD-0001", False).ShowSettingsOption(),
               Sub(f)
                   Dim list As CheckedListBox = CType(Find(f, "chkLstBxManufacturers"), CheckedListBox)
                   Assert.Equal({"All", "Northwind Hydraulics", "Contoso Fluid Power", "Fabrikam Valves"}, list.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray())
                   Assert.Equal(4, list.CheckedItems.Count)
                   ' Only items 1 and 3 are expected afterwards, although item 2 is never touched.
                   ' The expectation therefore relies on clearing "All" clearing the others as
                   ' well.
                   For Each index As Integer In {0, 1, 3}
                       ' The item is selected before it is ticked, in the order a mouse click
                       ' produces.
                       list.SelectedIndex = index
                       list.SetItemChecked(index, index > 0)
                   Next
                   CType(Find(f, "BtnOK"), Button).PerformClick()
               End Sub)
        Assert.Equal(DialogResult.OK, chosen)
        Dim checkedAgain As String() = Nothing
        ' The dialog is opened a second time only to read what the first one saved.
        Answer(Sub() Call New ManufacturerNames("HD-0001", False).ShowSettingsOption(),
               Sub(f)
                   checkedAgain = CType(Find(f, "chkLstBxManufacturers"), CheckedListBox).CheckedItems.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
                   f.Close()
               End Sub)
        Assert.Equal({"Northwind Hydraulics", "Fabrikam Valves"}, checkedAgain)
    End Sub

    ''' <summary>
    ''' A pump symbol to find a model for, its five properties among the shipped search criteria.
    ''' </summary>
    Private Shared Function PumpToSelect() As Component
        Dim pump As New Component()
        pump.InternalProperties.AddProperty(New PropertySpec("ComponentType", "Component Type", "Pump"))
        pump.InternalProperties.AddProperty(New PropertySpec("SymbolName", "Symbol", "PUMP_FIXED"))
        pump.InternalProperties.AddProperty(New PropertySpec("LibraryName", "Library", "Hydraulic Symbols"))
        For Each name As String In {"ModelCode", "BaseModel", "Pressure", "Flow", "Displacement", "Speed", "Power"}
            ' The model properties start empty, so the dialog's criteria start blank.
            pump.ModelData.AddProperty(New PropertySpec(name, name, ""))
        Next
        ' The selection form needs its resource manager before it is built.
        FComponentSelect.SetResourceManager(New RenneRo.ResManager())
        Return pump
    End Function

    ''' <summary>
    ''' A left click on a cell of the grid, as the mouse gives it.
    ''' </summary>
    Friend Shared Sub Click(ByVal grid As DataGridView, ByVal column As Integer, ByVal row As Integer)
        ' The arguments are column, row, a local point of (1, 1) and a single left click.
        Dim args As New DataGridViewCellMouseEventArgs(column, row, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        ' OnCellMouseClick is protected, so it is called through reflection. It raises the grid's
        ' CellMouseClick handlers without a real mouse.
        GetType(DataGridView).GetMethod("OnCellMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {args})
    End Sub

    Private Shared Function Find(ByVal f As Form, ByVal name As String) As Control
        ' The search covers nested controls, and index 0 throws when the name is missing, which
        ' fails the test.
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Runs show, which opens a dialog as the code does, and hands each window that comes on top
    ''' (the dialog, a message box) once to answer, on the UI thread.
    ''' </summary>
    Friend Shared Sub Answer(ByVal show As Action, ByVal answerForm As Action(Of Form))
        ' Forms already open before show runs are marked as seen, so they are never answered.
        Dim seen As New HashSet(Of Form)(System.Windows.Forms.Application.OpenForms.Cast(Of Form))
        Dim failure As Exception = Nothing
        ' A Windows Forms timer ticks on the UI thread, and the modal dialog's message loop keeps
        ' dispatching its ticks while show blocks.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim forms = System.Windows.Forms.Application.OpenForms
                                   If forms.Count = 0 Then Return
                                   ' The most recently opened form is taken as the one on top.
                                   Dim f As Form = forms(forms.Count - 1)
                                   ' Adding to the set ensures each form is answered once.
                                   ' BeginInvoke runs the callback after the tick returns, so a
                                   ' window the callback opens is answered on a later tick.
                                   If seen.Add(f) Then f.BeginInvoke(New Action(Sub()
                                                                                    Try
                                                                                        answerForm(f)
                                                                                    Catch ex As Exception
                                                                                        failure = ex
                                                                                        ' Closing the form after a failure lets show return
                                                                                        ' instead of waiting on a dialog nobody answers.
                                                                                        f.Close()
                                                                                    End Try
                                                                                End Sub))
                               End Sub
        timer.Start()
        Try
            show()
        Finally
            timer.Stop()
        End Try
        ' Only the last failure is kept, and it is rethrown after show has returned.
        If failure IsNot Nothing Then Throw New Exception("answering a dialog", failure)
    End Sub
End Class
