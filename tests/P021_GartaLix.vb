Imports Autodesk.AutoCAD.StandIn
Imports GartaLix
Imports HyDrawCAD_InsertSymbol
Imports HyDrawSystem

''' <summary>
''' The property palette (021), opened by its PropertyManager command as 004 starts it: the symbol,
''' port, line or envelope that the user picks (or that a command shows) is shown with its properties,
''' accessories and linked files, and a value edited in its grid is written back to the drawing.
''' </summary>
Public Class P021_GartaLix
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' The objects manager, which keeps each drawing's system, the palette and the connection command, as the host loads them.
    ''' </summary>
    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(GetType(PropertyPaletteClass).Assembly.Location)
        Host.Load(GetType(HyDrawCAD_Connections.CreateConnection).Assembly.Location)
    End Sub

    ''' <summary>
    ''' The palette's grid of the selected item, once the PropertyManager command has shown it.
    ''' </summary>
    Private Shared Function SelectedItemGrid() As HyDrawPropertyGrid
        Dim Palette As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).Single(Function(f) f.Controls.Find("HyDrawPropertyGrid", True).Any())
        Assert.True(Palette.Visible)
        Return P003_HyDrawAddNewDisplayFormat.Find(Of HyDrawPropertyGrid)(Palette, "HyDrawPropertyGrid")
    End Function

    ''' <summary>
    ''' The library's 4/3 valve inserted as P015 inserts it, given an accessory and a linked data sheet
    ''' as the insert keeps them.
    ''' </summary>
    Private Shared Function AddValve(ByVal doc As Document) As ObjectId
        Dim SymbolID As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(SymbolID, "", "100,50"))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim br As BlockReference = tr.GetObject(SymbolID, OpenMode.ForWrite)
            Dim oAccessory As New Accessory With {.NameID = "AccessoryID0", .ComponentType = "Filter"}
            oAccessory.ItemID.Value = "1.1"
            Dim oAccessories As New Accessories
            oAccessories.Add(oAccessory)
            Dim oLinked As New LinkedData
            oLinked.LinkedDocuments.Add(New LinkedDocument With {.FileName = "FV-43.pdf", .Description = "DataSheet", .FolderPath = "docs"})
            Dim oSymbolProperty As New SymbolProperty(doc)
            oSymbolProperty.SaveAccessories(br, oAccessories)
            oSymbolProperty.SavelinkedData(br, oLinked)
            tr.Commit()
        End Using
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(SymbolID)
        Return SymbolID
    End Function

    <Fact>
    Public Sub TheSelectedSymbolIsShownWithItsPropertiesAccessoriesAndLinkedFiles()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = AddValve(doc)
        ' Opened as 004 opens it when a drawing opens, past its licence check: the command line it sends runs
        ' once the host is idle.
        HyDrawPropertyManager.PalleteHide()
        doc.SendStringToExecute(ChrW(3) & ChrW(3) & "_PropertyManager ", True, False, False)
        Run("")
        Assert.NotNull(SelectedItemGrid())
        HyDrawPropertyManager.ShowSymbolProperty(SymbolID)
        Dim Grid As HyDrawPropertyGrid = SelectedItemGrid()
        Dim Shown As Component = Assert.IsType(Of Component)(Grid.SelectedObject)
        Assert.Equal("FV-43-24DC", Shown.ModelData("ModelCode").Value)
        Assert.Equal(New SymbolProperty(doc).GetItemID(SymbolID), Shown.Symbol.ItemID.Value)
        Assert.Equal({"1.1"}, P003_HyDrawAddNewDisplayFormat.Find(Of ListBox)(Grid, "AccessoryList").Items.Cast(Of Accessory).Select(Function(a) a.ItemID.Value))
        Assert.Equal({"FV-43.pdf"}, P003_HyDrawAddNewDisplayFormat.Find(Of ListBox)(Grid, "DocumentList").Items.Cast(Of LinkedDocument).Select(Function(d) d.FileName))
    End Sub

    ''' <summary>
    ''' A valve that the user picks (the host's CLICK, no command running) is shown in the grid; once
    ''' Esc has emptied the selection, a connection line picked next is shown in its place.
    ''' </summary>
    <Fact>
    Public Sub AValvePickedByTheUserIsShownInTheGrid()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = AddValve(doc)
        Run("PROPERTYMANAGER")
        Run("CLICK " & SymbolID.Handle.ToString())
        Assert.Equal("FV-43-24DC", Assert.IsType(Of Component)(SelectedItemGrid().SelectedObject).ModelData("ModelCode").Value)
        Run("CustomLine", "0,0", "10,0", "")
        Threading.Thread.Sleep(600)   ' a user's pause: the palette takes no quiescent state within half a second of its last refresh
        Run("*Cancel*")
        Run("CLICK " & CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).Last().Handle.ToString())
        Assert.IsType(Of Connection)(SelectedItemGrid().SelectedObject)
    End Sub

    <Fact>
    Public Sub AValueEditedInTheGridIsSavedToTheSymbolAndShownInItsText()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = AddValve(doc)
        Run("PROPERTYMANAGER")
        HyDrawPropertyManager.ShowSymbolProperty(SymbolID)
        Dim Rows As PropertyGrid = P003_HyDrawAddNewDisplayFormat.Find(Of PropertyGrid)(SelectedItemGrid(), "Grid")
        System.ComponentModel.TypeDescriptor.GetProperties(Rows.SelectedObject)("Model Data.Description").SetValue(Rows.SelectedObject, "4/3 valve, closed centre")
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.Equal("4/3 valve, closed centre", New SymbolProperty(doc).ReadModelProperties(tr.GetObject(SymbolID, OpenMode.ForRead))("Description").Value)
        End Using
        Assert.Contains("attribute Description = ""4/3 valve, closed centre""", Run("LIST"))
    End Sub

    ''' <summary>
    ''' A library port's size and flow typed into the palette's model data rows are kept with the
    ''' port, as the port list (020) shows them; the flow typed a second time is shown in its text,
    ''' made at the first.
    ''' </summary>
    <Fact>
    Public Sub APortsSizeAndFlowTypedInTheGridShowInThePortList()
        Dim doc As Document = NewDrawing()
        Dim PortID As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.Insert(PortID, "Miscellaneous Symbols\dwg", "00148Circle.dwg", "Port", "", "P1", "0,0"))
        Run("PROPERTYMANAGER")
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(PortID)
        HyDrawPropertyManager.ShowSymbolProperty(PortID)
        Dim Rows As PropertyGrid = P003_HyDrawAddNewDisplayFormat.Find(Of PropertyGrid)(SelectedItemGrid(), "Grid")
        For Each Typed As String() In {({"PortType", "SAE"}), ({"NominalSize", "1/2"}), ({"PortFlow", "20"}), ({"PortFlow", "25"})}
            System.ComponentModel.TypeDescriptor.GetProperties(Rows.SelectedObject)("Model Data." & Typed(0)).SetValue(Rows.SelectedObject, Typed(1))
        Next
        Dim list As HyDrawCAD_PortList.FPortList = P020_HyDrawCADPortList.ListPorts(New List(Of ObjectId) From {PortID}, False)
        Dim Listed As String() = P020_HyDrawCADPortList.Rows(list)
        list.Close()
        Assert.Equal({"P1|SAE|1/2|25"}, Listed)
        Assert.Contains("attribute PortFlow = ""25""", Run("LIST"))
    End Sub

    ''' <summary>
    ''' EDITCONPROP (its command object made once the palette has loaded, as at start-up) opens the
    ''' library's model selection for the selected symbol; the model chosen there gives the symbol
    ''' its values again.
    ''' </summary>
    <Fact>
    Public Sub EditConPropFetchesTheModelChosenInTheLibraryIntoTheSymbol()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = AddValve(doc)
        Run("PROPERTYMANAGER")
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim oModelData As Properties = New SymbolProperty(doc).ReadModelProperties(tr.GetObject(SymbolID, OpenMode.ForRead))
            oModelData("Description").Value = "changed"
            Call New SymbolProperty(doc).SaveModelProperties(tr.GetObject(SymbolID, OpenMode.ForWrite), oModelData)
            tr.Commit()
        End Using
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(SymbolID)
        P009_HyDrawCADDataInterface.Answer(Sub() Run("EDITCONPROP", SymbolID.Handle.ToString()),
               Sub(f)
                   PickLocalModel(f, "FV")
               End Sub)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.Equal("4/3 valve", New SymbolProperty(doc).ReadModelProperties(tr.GetObject(SymbolID, OpenMode.ForRead))("Description").Value)
        End Using
    End Sub

    ''' <summary>
    ''' A pump given its model by EDITCONPROP with the model's accessories (the selection's default):
    ''' the accessories are numbered (the parts-list flag tested as the Boolean it is) and the model's
    ''' linked data sheet is saved.
    ''' </summary>
    <Fact>
    Public Sub EditConPropAppliesAModelWithItsAccessoriesAndLinkedData()
        Dim doc As Document = NewDrawing()
        Dim Pump As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.Insert(Pump, "Hydraulic Symbols\Symbols\Pumps\Pumpsdwg", "PUMP_FIXED.dwg", "Pump", "", "", "0,0"))
        Run("PROPERTYMANAGER")
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(Pump)
        Dim Output As String = ""
        P009_HyDrawCADDataInterface.Answer(Sub() Output = Run("EDITCONPROP", Pump.Handle.ToString()),
               Sub(f)
                   If f.Name = "FLinkedAccessories" Then P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "ButSave").PerformClick() : Return
                   PickLocalModel(f, "NWP-16")
               End Sub)
        Assert.False(Output.Contains("Exception"), Output)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim br As Entity = tr.GetObject(Pump, OpenMode.ForRead)
            Assert.Equal({"NWF-10 numbered", "CPG-400 numbered", "CPG-400 numbered"}, New SymbolProperty(doc).ReadAccessory(br).Cast(Of Accessory).Select(Function(a) a.ModelData("ModelCode").Value & If(a.ItemID.Value <> "", " numbered", "")))
            Assert.Equal({"NWP-16.pdf"}, New SymbolProperty(doc).ReadLinkedData(br).LinkedDocuments.Cast(Of LinkedDocument).Select(Function(d) d.FileName))
        End Using
    End Sub

    ''' <summary>
    ''' Fetch on a motor-pump adaptor between a pump and a motor opens the adaptor dialog with the pump mount
    ''' and frame size read from them; a shaft length typed as text that is no number counts as 0.
    ''' </summary>
    <Fact>
    Public Sub FetchOnAnAdaptorReadsThePumpAndMotorShaftLengths()
        Dim doc As Document = NewDrawing()
        Dim Adaptor As ObjectId = P018_HyDrawCADObjectsManager.AddSymbol(doc, "Adaptor", "AD-1", "1", 0, "MotorPumpAdapter")
        For Each Made As String() In {({"Pump", "8", "PumpMount", "SAE-A", "abc"}), ({"Motor", "-8", "FrameSize", "100", ""})}
            Dim Symbol As ObjectId = P018_HyDrawCADObjectsManager.AddSymbol(doc, Made(0), Made(0) & "-1", "", CDbl(Made(1)), Made(0) & "s")
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Dim Values As Properties = New SymbolProperty(doc).ReadModelProperties(tr.GetObject(Symbol, OpenMode.ForRead))
                Values.AddProperty(New PropertySpec(Made(2), Made(2), Made(3)))
                Values.AddProperty(New PropertySpec("ShaftLength", "ShaftLength", Made(4)))
                Call New SymbolProperty(doc).SaveModelProperties(tr.GetObject(Symbol, OpenMode.ForWrite), Values)
                tr.Commit()
            End Using
        Next
        Run("PROPERTYMANAGER")
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(Adaptor)
        HyDrawPropertyManager.ShowSymbolProperty(Adaptor)
        Dim Shown As String = ""
        P009_HyDrawCADDataInterface.Answer(Sub() P003_HyDrawAddNewDisplayFormat.Find(Of Button)(SelectedItemGrid(), "ModelFetch").PerformClick(),
               Sub(f)
                   If f.Name <> "PumpMotorAdaptor" Then f.Close() : Return
                   Shown = String.Join("|", {"TxtPumpMount", "TxtFrameSize", "TxtPumpShaftLength", "TxtMotorShaftLength"}.Select(Function(n) P003_HyDrawAddNewDisplayFormat.Find(Of TextBox)(f, n).Text))
                   P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "Cancel_Button").PerformClick()
               End Sub)
        Assert.Equal("SAE-A|100|0|0", Shown)
    End Sub

    ''' <summary>The model selection answered as a user does: the first local model found by its code, OK.</summary>
    Private Shared Sub PickLocalModel(ByVal f As Form, ByVal ModelCode As String)
        P003_HyDrawAddNewDisplayFormat.Find(Of RadioButton)(f, "rbLocalComponentData").PerformClick()
        P003_HyDrawAddNewDisplayFormat.Find(Of TextBox)(f, "TxtModelCode").Text = ModelCode
        P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "ButtSearch").PerformClick()
        Dim grid As DataGridView = P003_HyDrawAddNewDisplayFormat.Find(Of DataGridView)(f, "DGVModelProperties")
        grid.CurrentCell = grid.Rows(0).Cells(1)
        P009_HyDrawCADDataInterface.Click(grid, 1, 0)
        P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "ButtOK").PerformClick()
    End Sub

End Class
