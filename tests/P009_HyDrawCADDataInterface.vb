Imports System.IO
Imports System.Reflection
Imports HyDrawCAD_DataInterface
Imports HyDrawSystem
Imports UnitType = HyDrawSystem.Utilities.EnumUnitType

''' <summary>
''' Starts the data services' stand-in once, in this process, at the addresses of
''' HyDrawCADDataInterface.dll.config, over a fresh copy of its library.
''' </summary>
Public Class DataServiceFixture
    Implements IDisposable

    Private ReadOnly hosts() As System.ServiceModel.ServiceHost

    Public Sub New()
        Dim folder As String = Path.GetDirectoryName(GetType(ComponentData).Assembly.Location)
        Dim library As String = Path.Combine(Path.GetTempPath(), "HyDrawDataService" & Guid.NewGuid().ToString("N") & ".xml")
        File.Copy(Path.Combine(folder, "DataService.xml"), library)
        hosts = HyDrawDataServiceStandIn.Program.Start(Path.Combine(folder, "HyDrawCADDataInterface.dll.config"), library)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each host As System.ServiceModel.ServiceHost In hosts
            host.Close()
        Next
    End Sub
End Class

Public Class P009_HyDrawCADDataInterface
    Implements IClassFixture(Of DataServiceFixture)

    Public Sub New(ByVal fixture As DataServiceFixture)
        NewDrawing()
    End Sub

    <Fact>
    Public Sub ComponentDataFindsAModelByItsCodeAndUpdatesItsProperty()
        Using data As New ComponentData()
            Dim id As Integer = data.getModelCodeIDbyModelCode("CYL-50-30-200")
            Assert.Equal(4, id)
            Dim changes As New Properties()
            changes.AddProperty(New PropertySpec("Stroke", "Stroke", "250"))
            Dim message As String = ""
            Assert.True(data.UpdateComponentData(changes, id, message, UnitType.Metric), message)
            Dim stroke As PropertySpec = data.GetModelProperties("CYL-50-30-200", UnitType.Metric).GetPropertyByInternalName("Stroke")
            Assert.StartsWith("250", stroke.Value)
            ' The same model in inches: the service converts from the library's millimetres.
            Assert.Equal("50", data.GetModelData(0, "CYL-50-30-200", UnitType.Metric).Rows(0)("Bore"))
            Assert.Equal("1.97", data.GetModelData(0, "CYL-50-30-200", UnitType.Imperial).Rows(0)("Bore"))
            Assert.Equal(0, data.getModelCodeIDbyModelCode("NO-SUCH-MODEL"))
        End Using
    End Sub

    <Fact(Skip:="Hangs in the service call; being debugged on branch i7c-datainterface")>
    Public Sub SubsystemSavedIsFoundBySearchAndDeleted()
        Using subsystems As New Subsystems()
            Dim props As New Properties()
            props.AddProperty(New PropertySpec("ModelCode", "Model Code", "PU-TEST-07"))
            props.AddProperty(New PropertySpec("Manufacturer", "Manufacturer", "Contoso Fluid Power"))
            props.AddProperty(New PropertySpec("Pressure", "Pressure", "160"))
            Assert.True(subsystems.AddSubSystem(props, "PowerUnit07.dwg", "Hydraulic", "Power Units", UnitType.Metric))
            ' A second subsystem under the same model code is refused.
            Assert.False(subsystems.AddSubSystem(props, "PowerUnit08.dwg", "Hydraulic", "Power Units", UnitType.Metric))
            Dim found As DataTable = subsystems.SearchSubSystems("Power Units", "Contoso Fluid Power", "PU-TEST", 0, UnitType.Metric, "", "", "", "", "", "", "", "", "")
            Assert.Equal(1, found.Rows.Count)
            Assert.Equal("PowerUnit07.dwg", found.Rows(0)("DrawingName"))
            Dim id As Integer = subsystems.GetSubsystemID("PU-TEST-07")
            Assert.True(subsystems.DeleteSubSystem(id))
            Assert.Equal(0, subsystems.GetSubsystemID("PU-TEST-07"))
        End Using
    End Sub

    <Fact>
    Public Sub PipeOrTubeChosenByInsideDiameterAndPressure()
        Using lines As New ConnectionLineData()
            Dim tubes As DataTable = lines.SelectPipeOrTubeByPressureAndID("Tube", "Steel", 8.5, 200, UnitType.Metric)
            Assert.Equal({"PT-12", "PT-16"}, tubes.Rows.Cast(Of DataRow)().Select(Function(r) r("PartNumber").ToString()).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PortSizesOfAPortTypeAndGeometryCategories()
        Using ports As New ExternalPortData()
            Assert.Equal(3, ports.GetPortSizeForPortType("BSPP", UnitType.Metric).Rows.Count)
        End Using
        Using geometry As New GeometryData()
            Assert.Equal("Mounting", geometry.GetCategories().Rows(0)("Category"))
        End Using
    End Sub

    <Fact>
    Public Sub SymbolLibraryMenuItemAddedOnce()
        Using library As New SymbolLibraryData(Path.GetTempPath())
            Assert.False(library.IsMenuItemExist(1, "Filters"))
            Assert.True(library.AddMenuItem(1, "Filters"))
            Assert.True(library.IsMenuItemExist(1, "Filters"))
            Assert.False(library.AddMenuItem(1, "Filters"))
        End Using
    End Sub

    <Fact>
    Public Sub OnlineServiceGrantsNoSubscription()
        Dim expired As Boolean, failed As Boolean, started As Date, ends As Date
        Assert.False(New HyDrawComponentDataService().ValidateSerialNo("HD-0001", expired, failed, started, ends))
        Assert.True(expired)
        Assert.False(failed)
    End Sub

    <Fact>
    Public Sub MissingConfigurationGivesNoClientAndTheMessage()
        Dim config As String = GetType(ComponentData).Assembly.Location & ".config"
        Dim flag As FieldInfo = GetType(HyDrawDataServiceClientConfigurator).GetField("configurationFileRead", BindingFlags.NonPublic Or BindingFlags.Static)
        File.Move(config, config & ".away")
        Dim captions As New List(Of String)
        Try
            flag.SetValue(Nothing, False)
            Dim client As Object = Nothing
            Answer(Sub() client = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService(),
                   Sub(f)
                       captions.Add(f.Text)
                       f.Close()
                   End Sub)
            Assert.Null(client)
            Assert.Equal({"CydeVik.com Data Service"}, captions.ToArray())
        Finally
            File.Move(config & ".away", config)
        End Try
        Assert.NotNull(HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService())
    End Sub

    <Fact(Skip:="Being finished on branch i7c-datainterface")>
    Public Sub ComponentSelectSearchesAndPicksAModel()
        ' The saved search criteria name the pump's five properties; each gets a search row.
        Dim criteria As New SearchCriteria()
        criteria.SearchUsing = "MODELCODE"
        For Each name As String In {"Pressure", "Flow", "Displacement", "Speed", "Power"}
            criteria.DisplayProperty = If(criteria.DisplayProperty, {}).Concat({New oPropertyy With {.InternalName = name, .DisplayName = name, .Condition = ">="}}).ToArray()
        Next
        Dim file As String = New HyDrawCAD2021_Utility.CUtility().SearchCriteriaSettingsFile
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using writer As New StreamWriter(file)
            Dim serializer As New Xml.Serialization.XmlSerializer(GetType(SearchCriteria))
            serializer.Serialize(writer, criteria)
        End Using
        Dim pump As New Component()
        pump.InternalProperties.AddProperty(New PropertySpec("ComponentType", "Component Type", "Pump"))
        pump.InternalProperties.AddProperty(New PropertySpec("SymbolName", "Symbol", "PUMP_FIXED"))
        pump.InternalProperties.AddProperty(New PropertySpec("LibraryName", "Library", "ISO 1219"))
        For Each name As String In {"ModelCode", "BaseModel", "Pressure", "Flow", "Displacement", "Speed", "Power"}
            pump.ModelData.AddProperty(New PropertySpec(name, name, ""))
        Next
        Dim picked As ModelData = Nothing
        Dim includeAcc, addAcc, online As Boolean, sheet As LinkedDocument = Nothing
        Answer(Sub() picked = New FComponentSelect().SelectComponent(pump, UnitType.Metric, includeAcc, addAcc, online, sheet, "", "2021", False, False),
               Sub(f)
                   Find(f, "TxtModelCode").Text = "NWP"
                   CType(Find(f, "ButtSearch"), Button).PerformClick()
                   Dim grid As DataGridView = CType(Find(f, "DGVModelProperties"), DataGridView)
                   Assert.Equal(2, grid.Rows.Count)
                   grid.CurrentCell = grid.Rows(1).Cells(1)
                   CType(Find(f, "ButtOK"), Button).PerformClick()
               End Sub)
        Assert.Equal("NWP-25-250", picked.GetPropertyByInternalName("ModelCode").Value)
        Assert.False(online)
    End Sub

    Private Shared Function Find(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Runs show, which opens a dialog as the code does, and hands each window that comes on top
    ''' (the dialog, a message box) once to answer, on the UI thread.
    ''' </summary>
    Private Shared Sub Answer(ByVal show As Action, ByVal answerForm As Action(Of Form))
        Dim seen As New HashSet(Of Form)
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim forms = System.Windows.Forms.Application.OpenForms
                                   If forms.Count = 0 Then Return
                                   Dim f As Form = forms(forms.Count - 1)
                                   If seen.Add(f) Then f.BeginInvoke(New Action(Sub()
                                                                                    Try
                                                                                        answerForm(f)
                                                                                    Catch ex As Exception
                                                                                        failure = ex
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
        If failure IsNot Nothing Then Throw New Exception("answering a dialog", failure)
    End Sub
End Class
