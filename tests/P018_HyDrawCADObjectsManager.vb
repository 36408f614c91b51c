Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports AcColor = Autodesk.AutoCAD.Colors.Color

Public Class P018_HyDrawCADObjectsManager
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' The plug-in as the host loads it (once a run): its Initialize hooks the drawings' events.
    ''' </summary>
    Private Shared Sub LoadPlugIn()
        Host.Load(GetType(HyDrawObjectsManager).Assembly.Location)
    End Sub

    ''' <summary>
    ''' Inserts a symbol the way the insert command writes one: a block reference with the full
    ''' component XML in its Xrecord, the short XML in its "VESTHyDraw" XData and an ITEM# attribute.
    ''' </summary>
    Friend Shared Function AddSymbol(ByVal doc As Document, ByVal ComponentType As String, ByVal ModelCode As String,
                                      ByVal ItemID As String, ByVal X As Double, Optional ByVal Group As String = "Valves") As ObjectId
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite)
            Dim def As BlockTableRecord
            If bt.Has(ComponentType) Then
                def = tr.GetObject(bt(ComponentType), OpenMode.ForRead)
            Else
                def = New BlockTableRecord With {.Name = ComponentType}
                bt.Add(def)
                tr.AddNewlyCreatedDBObject(def, True)
                Dim c As New Circle(Point3d.Origin, Vector3d.ZAxis, 5)
                def.AppendEntity(c)
                tr.AddNewlyCreatedDBObject(c, True)
            End If
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim br As New BlockReference(New Point3d(X, 0, 0), def.ObjectId)
            ms.AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
            Dim internal As String = Prop("ComponentType", ComponentType) & Prop("ComponentGroup", Group) & Prop("ComponentCode", "CV") & Prop("IsSubSystem", "False")
            If ComponentType <> "PORT" Then internal &= Prop("AssemblyID", "") & Prop("IncludedinPartsList", "True") & Prop("IncludedAccessoriesinPartsList", "True")
            Dim xml As String = "<Component><InternalProperties>" & internal & "</InternalProperties><ModelData>" & Prop("ModelCode", ModelCode) &
                                Prop("Weight", "2.5", 2) & "</ModelData><DesignData></DesignData></Component>"
            Dim rb As ResultBuffer = SymbolProperty.GetBufferFromString(xml, "VESTHyDraw")
            SymbolProperty.AddXRecordData(tr, br, rb)
            Dim summary As String = "<SymbolProperties>" & Prop("ComponentType", ComponentType) & Prop("ComponentTypeGroup", Group) & Prop("IsSubSystem", "False") & Prop("SymbolType", "Hydraulics") & "</SymbolProperties>"
            SymbolProperty.AddXDataToEntity(doc, tr, br, SymbolProperty.GetBufferFromString(summary, "VESTHyDraw"), "VESTHyDraw")
            If ItemID IsNot Nothing Then
                Dim att As New AttributeReference(New Point3d(X + 5.5, 0.5, 0), ItemID, "ITEM#", doc.Database.Textstyle)
                br.AttributeCollection.AppendAttribute(att)
                tr.AddNewlyCreatedDBObject(att, True)
            End If
            tr.Commit()
            Return br.ObjectId
        End Using
    End Function

    Private Shared Function Prop(ByVal Name As String, ByVal Value As String, Optional ByVal DataType As Integer = 1) As String
        Return String.Format("<Property InternalName = ""{0}"" DisplayName = ""{0}"" Value = ""{1}"" SortKey = """" DataType = ""{2}""></Property>", Name, Value, DataType)
    End Function

    ''' <summary>
    ''' A parts-list table as the parts-list command writes one: a header row, then one row per item
    ''' whose "Handle" custom data keys it to its symbols ("Key" & handle & "_Comp", joined by ";"),
    ''' columns named by their "ColumnName" data, and the table tagged with "VESTHyDrawPartsList".
    ''' </summary>
    Private Shared Function AddPartsList(ByVal doc As Document, ParamArray rows()() As String) As ObjectId
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite)
            Dim t As New Table()
            Dim names As String() = {"ItemID", "Quantity", "Weight"}
            For i As Integer = 0 To names.Length - 1
                If i > 0 Then t.InsertColumns(i, 1, 1)
                t.Cells(0, i).TextString = names(i)
                CType(t.Columns(i), CellRange).SetCustomData("ColumnName", names(i))
            Next
            For r As Integer = 1 To rows.Length
                t.InsertRows(r, 0.25, 1)
                For k As Integer = 0 To names.Length - 1
                    t.Cells(r, k).TextString = rows(r - 1)(k + 1)
                    CType(t.Cells(r, k), CellRange).SetCustomData("CellColor", CType(t.Cells(r, k), CellRange).ContentColor.ColorIndex)
                Next
                CType(t.Rows(r), CellRange).SetCustomData("Handle", rows(r - 1)(0))
                CType(t.Rows(r), CellRange).SetCustomData("IsChanged", "False")
            Next
            ms.AppendEntity(t)
            tr.AddNewlyCreatedDBObject(t, True)
            Dim rat As RegAppTable = tr.GetObject(doc.Database.RegAppTableId, OpenMode.ForWrite)
            If Not rat.Has("VESTHyDrawPartsList") Then
                Dim app As New RegAppTableRecord With {.Name = "VESTHyDrawPartsList"}
                rat.Add(app)
                tr.AddNewlyCreatedDBObject(app, True)
            End If
            t.XData = New ResultBuffer(New TypedValue(1001, "VESTHyDrawPartsList"), New TypedValue(1040, True))
            tr.Commit()
            Return t.ObjectId
        End Using
    End Function

    Private Shared Function KeyOf(ByVal id As ObjectId) As String
        Return "Key" & id.Handle.Value & "_Comp"
    End Function

    ''' <summary>
    ''' A drawing holding symbols, saved and opened again as a user opens a drawing.
    ''' </summary>
    Private Shared Function OpenDrawing(ByVal build As Action(Of Document)) As Document
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        build(doc)
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".dwg")
        doc.Database.SaveAs(file, DwgVersion.Current)
        Return Host.Open(file)
    End Function

    <Fact>
    Public Sub OpeningADrawingListsItsComponentsAndPorts()
        Dim ids As New List(Of ObjectId)
        Dim doc As Document = OpenDrawing(Sub(d)
                                              ids.Add(AddSymbol(d, "CheckValve", "CV-10", "1", 0))
                                              ids.Add(AddSymbol(d, "ReliefValve", "RV-20", "2", 20))
                                              ids.Add(AddSymbol(d, "PORT", "P", Nothing, 40, "Ports"))
                                          End Sub)
        Dim sys As HyDrawSystem.HyDSystem = HyDrawObjectsManager.ActiveHydrawSystem
        Assert.Same(sys, HyDrawObjectsManager.GetUpdatedHyDrwSystemFromObjectsManager(doc))
        Assert.Equal(2, sys.Components.Count)
        Assert.Equal(1, sys.Ports.Count)
        Dim relief As HyDrawSystem.Component = sys.GetItembyID(ids(1).Handle.Value.ToString)
        Assert.Equal("ReliefValve", relief.ComponentType)
        Assert.Equal("RV-20", relief.ModelData("ModelCode").Value)
        Assert.Equal("2", relief.Symbol.ItemID.Value)
    End Sub

    <Fact>
    Public Sub NewItemIDsFollowTheNamingSettings()
        Dim doc As Document = OpenDrawing(Sub(d)
                                              AddSymbol(d, "CheckValve", "CV-10", "1", 0)
                                              AddSymbol(d, "ReliefValve", "RV-20", "2", 20)
                                          End Sub)
        Dim settings As Settings = CUtility.ReadData(doc)
        settings.CompGroupIdenticalItems = False
        CUtility.SaveData(settings, doc)
        ' A new symbol takes the next free number, shown as its ITEM# attribute and kept in the system.
        Dim fresh As ObjectId = AddSymbol(doc, "FlowValve", "FV-30", "", 40)
        HyDrawObjectsManager.UpdateActiveHyDrawSystem(fresh)
        HyDrawObjectsManager.AssignItemID(fresh)
        Assert.Equal("3", New SymbolProperty(doc).GetItemID(fresh))
        ' The ISO style puts the drawing's prefix and a dot before the number.
        settings.NamingStyle = Settings.EnumNamingStyle.kISOStyle
        CUtility.SaveData(settings, doc)
        CUtility.SaveISOPrefix("P", doc)
        Dim iso As ObjectId = AddSymbol(doc, "Filter", "F-1", "", 60)
        HyDrawObjectsManager.UpdateActiveHyDrawSystem(iso)
        HyDrawObjectsManager.AssignItemID(iso)
        Assert.Equal("P.1", New SymbolProperty(doc).GetItemID(iso))
    End Sub

    <Fact>
    Public Sub IdenticalItemsAreCountedWithTheSeparatorAndCountStyle()
        Dim first As ObjectId
        Dim doc As Document = OpenDrawing(Sub(d) first = AddSymbol(d, "CheckValve", "CV-10", "1", 0))
        Dim settings As Settings = CUtility.ReadData(doc)
        settings.CompGroupIdenticalItems = True
        settings.ComponentItemIDSeparator = Settings.EnumItemIDSeparator.kDot
        settings.NamingStyle = Settings.EnumNamingStyle.kOption2
        CUtility.SaveData(settings, doc)
        ' A second symbol of the same model gets the first one's number with a count; the first is
        ' renumbered to count 1.
        Dim twin As ObjectId = AddSymbol(doc, "CheckValve", "CV-10", "", 20)
        HyDrawObjectsManager.UpdateActiveHyDrawSystem(twin)
        HyDrawObjectsManager.AssignItemID(twin)
        Dim sp As New SymbolProperty(doc)
        Assert.Equal("1.2", sp.GetItemID(twin))
        Assert.Equal("1.1", sp.GetItemID(doc.Database.GetObjectId(False, first.Handle, 0)))
    End Sub

    ''' <summary>
    ''' In the custom style, accessories counted as per their component with numbers and no separator
    ''' take the component's number followed by their position.
    ''' </summary>
    <Fact>
    Public Sub AccessoriesCountedAsPerTheirComponentWithNoSeparator()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        Dim Valve As ObjectId = AddSymbol(doc, "CheckValve", "CV-10", "", 0)
        Dim settings As Settings = CUtility.ReadData(doc)
        settings.NamingStyle = Settings.EnumNamingStyle.kCustomStyle
        settings.DisplayAccessoryItemIDAsPerComponent = True
        settings.AccessoryItemIDCount = Settings.EnumItemIDCount.kNumeric
        settings.ItemIDSeparator = Settings.EnumItemIDSeparator.kNone
        CUtility.SaveData(settings, doc)
        Dim sp As New SymbolProperty(doc)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim oAccessories As New HyDrawSystem.Accessories
            oAccessories.Add(New HyDrawSystem.Accessory With {.NameID = "AccessoryID0", .ComponentType = "Filter"})
            oAccessories.Add(New HyDrawSystem.Accessory With {.NameID = "AccessoryID1", .ComponentType = "Filter"})
            sp.SaveAccessories(tr.GetObject(Valve, OpenMode.ForWrite), oAccessories)
            tr.Commit()
        End Using
        HyDrawObjectsManager.UpdateActiveHyDrawSystem(Valve)
        HyDrawObjectsManager.AssignItemID(Valve)
        Dim Parent As String = sp.GetItemID(Valve)
        Assert.NotEmpty(Parent)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.Equal({Parent & "1", Parent & "2"}, sp.ReadAccessory(tr.GetObject(Valve, OpenMode.ForRead)).Cast(Of HyDrawSystem.Accessory).Select(Function(a) a.ItemID.Value))
        End Using
        ShippedSettings()
    End Sub

    ''' <summary>
    ''' A new symbol never takes a number in use: with start-with 5 and 1, 2, 6, 7 used it gets 5, and a
    ''' component shown with the No1 suffix ("3.1") holds number 3.
    ''' </summary>
    <Fact>
    Public Sub NewItemIDsSkipNumbersInUse()
        ShippedSettings()
        Dim Used() As String = {"1", "2", "6", "7"}
        Dim doc As Document = OpenDrawing(Sub(d) Array.ForEach(Used, Sub(u) AddSymbol(d, "Valve" & u, "V-" & u, u, 20 * CInt(u))))
        Dim settings As Settings = CUtility.ReadData(doc)
        settings.CompGroupIdenticalItems = False
        settings.CompItemIDStartWith = "5"
        CUtility.SaveData(settings, doc)
        Dim fresh As ObjectId = AddSymbol(doc, "Pump", "P-1", "", 200)
        HyDrawObjectsManager.UpdateActiveHyDrawSystem(fresh)
        HyDrawObjectsManager.AssignItemID(fresh)
        Assert.Equal("5", New SymbolProperty(doc).GetItemID(fresh))
        doc = OpenDrawing(Sub(d) Array.ForEach({"1", "2", "3.1"}, Sub(u) AddSymbol(d, "Valve" & u, "V-" & u, u, 20 * CDbl(u))))
        settings.CompItemIDStartWith = "1"
        settings.DisplayItemIDAsNo1 = True
        settings.ItemIDSeparator = Settings.EnumItemIDSeparator.kDot
        CUtility.SaveData(settings, doc)
        fresh = AddSymbol(doc, "Pump", "P-1", "", 200)
        HyDrawObjectsManager.UpdateActiveHyDrawSystem(fresh)
        HyDrawObjectsManager.AssignItemID(fresh)
        Assert.Equal("4", New SymbolProperty(doc).GetItemID(fresh))
        ShippedSettings()
    End Sub

    <Fact>
    Public Sub ErasingASymbolMarksItsPartsListRow()
        Dim ids As New List(Of ObjectId)
        Dim doc As Document = OpenDrawing(Sub(d)
                                              ids.Add(AddSymbol(d, "CheckValve", "CV-10", "1", 0))
                                              ids.Add(AddSymbol(d, "CheckValve", "CV-10", "1", 20))
                                              ids.Add(AddSymbol(d, "ReliefValve", "RV-20", "2", 40))
                                          End Sub)
        Dim tableId As ObjectId = AddPartsList(doc, {KeyOf(ids(0)) & ";" & KeyOf(ids(1)), "1", "2", "5"}, {KeyOf(ids(2)), "2", "1", "2.5"})
        Assert.True(HyDrawObjectsManager.IspartListTableAvailable())
        ' The user erases one of the two check valves, then the relief valve.
        Dim out As String = Run("ERASE", ids(1).Handle.ToString())
        Assert.Contains("1 erased", out)
        Assert.Null(HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(ids(1).Handle.Value.ToString))
        Run("ERASE", ids(2).Handle.ToString())
        Dim red As AcColor = AcColor.FromColor(System.Drawing.Color.Red)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim t As Table = tr.GetObject(tableId, OpenMode.ForRead)
            ' Only part of row 1 is gone: its quantity cell turns red. All of row 2 is gone.
            Assert.Equal("True", t.Rows(1).GetCustomData("IsErased"))
            Assert.Equal(red, t.Cells(1, 1).ContentColor)
            Assert.NotEqual(red, t.Cells(1, 0).ContentColor)
            Assert.Equal(red, t.Cells(2, 0).ContentColor)
            Assert.Equal(red, t.Cells(2, 2).ContentColor)
            Assert.NotEqual(red, t.Cells(0, 0).ContentColor)
        End Using
        ' A batch update that holds an erased symbol still reads the symbols after it.
        Dim fresh As ObjectId = AddSymbol(doc, "FlowValve", "FV-30", "3", 60)
        HyDrawObjectsManager.UpdateActiveHyDrawSystem(New ObjectIdCollection({doc.Database.GetObjectId(False, ids(2).Handle, 0), fresh}), False)
        Assert.NotNull(HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(fresh.Handle.Value.ToString))
    End Sub

    <Fact>
    Public Sub AChangedPropertyUpdatesItsPartsListCell()
        Dim ids As New List(Of ObjectId)
        Dim doc As Document = OpenDrawing(Sub(d) ids.Add(AddSymbol(d, "ReliefValve", "RV-20", "2", 0)))
        Dim tableId As ObjectId = AddPartsList(doc, {KeyOf(ids(0)), "2", "2", "5"})
        ' Weight is a decimal: the cell shows it times the quantity, so 5 matches 2.5 and stays.
        HyDrawObjectsManager.UpdatePartListTableforActiveSystem(New ObjectIdCollection({ids(0)}), False)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.Equal("5", CType(tr.GetObject(tableId, OpenMode.ForRead), Table).Cells(1, 2).Value)
        End Using
        Dim relief As HyDrawSystem.Component = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(ids(0).Handle.Value.ToString)
        relief.ModelData("Weight").Value = "3"
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim t As Table = tr.GetObject(tableId, OpenMode.ForRead)
            Assert.Equal("3", t.Cells(1, 2).GetCustomData("WEIGHT"))
            Assert.Equal(AcColor.FromColor(System.Drawing.Color.Red), t.Cells(1, 2).ContentColor)
            Assert.Equal("True", t.Rows(1).GetCustomData("IsChanged"))
        End Using
        ' A second change keeps the cell's saved colour, not the red it now shows.
        relief.ModelData("Weight").Value = "4"
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.Equal(0, CInt(CType(tr.GetObject(tableId, OpenMode.ForRead), Table).Cells(1, 2).GetCustomData("CellColor")))
        End Using
    End Sub

    ''' <summary>
    ''' Three library hoses, the last with an accessory, in the parts list that 019 inserts (each row keyed as 019
    ''' keys it); their IDs given anew by 022's dialog in the shipped style mark each row, the pending ID in its
    ''' item cell, and Update Parts List then writes the new IDs.
    ''' </summary>
    <Fact>
    Public Sub HoseIDsGivenAnewMarkTheirPartsListRowsUntilTheListIsUpdated()
        LoadPlugIn()
        ShippedSettings()
        Dim doc As Document = NewDrawing()
        Dim hoses() As ObjectId = {P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "0,0"), P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "40,0"),
                                   P015_HyDrawCADInsertSymbol.InsertHose("HA-12-800", "", "80,0")}
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim oAccessories As New HyDrawSystem.Accessories
            oAccessories.Add(New HyDrawSystem.Accessory With {.NameID = "AccessoryID0", .ComponentType = "Filter"})
            oAccessories(0).ItemID.Value = "5"
            Call New SymbolProperty(doc).SaveAccessories(tr.GetObject(hoses(2), OpenMode.ForWrite), oAccessories)
            tr.Commit()
        End Using
        HyDrawObjectsManager.UpdateActiveHyDrawSystem(hoses(2))
        TelvoVel.FPartsList.SetResourceManager(New RenneRo.ResManager)
        Dim list As TelvoVel.FPartsList = TelvoVel.FPartsList.GetInstance(New ObjectIdCollection(hoses))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
        Try
            P003_HyDrawAddNewDisplayFormat.Find(Of CheckBox)(list, "ChkHoses").Checked = True
            P003_HyDrawAddNewDisplayFormat.Find(Of Button)(list, "ButtNext").PerformClick()
            HostIO.In = New StringReader("100,50" & vbLf & "300,0" & vbLf)
            P003_HyDrawAddNewDisplayFormat.Find(Of Button)(list, "ButtInsert").PerformClick()
        Finally
            list.Close()
        End Try
        P022_HyDrawCADReAssignHoseID.NumberFrom80(doc, hoses)
        Dim Listed As String = Run("LIST")
        Assert.Contains("row 1: 1* | 2 | HA-08-500", Listed)
        Assert.Contains("row 2: 1* | 1 | HA-12-800", Listed)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim t As Table = CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).
                Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), Table)).Single(Function(x) x IsNot Nothing)
            Assert.Equal("H80", t.Cells(1, 0).GetCustomData("ITEMID"))
            ' The accessory's row, keyed "Key<handle>_AccessoryID0", is marked too.
            Assert.Equal({"True", "True", "True"}, {1, 2, 3}.Select(Function(r) CStr(t.Rows(r).GetCustomData("IsChanged"))))
        End Using
        HyDrawCAD_AutoUpadatePartList.AutoUpdatePartList.UpdatePartListTables()
        Listed = Run("LIST")
        Assert.Contains("row 1: H80 | 2 | HA-08-500", Listed)
        Assert.Contains("row 2: H81 | 1 | HA-12-800", Listed)
    End Sub

    ''' <summary>
    ''' In the shipped style (kOption0) a system accessory added in quantity on the property palette's System tab
    ''' (its Accessory button, two CPG-400 gauges) saves both, numbered alike: the first keeps the number it shares.
    ''' </summary>
    <Fact>
    Public Sub SystemAccessoriesAddedInQuantityAreSavedWithTheirItemIDs()
        LoadPlugIn()
        ShippedSettings()
        Dim doc As Document = NewDrawing()
        Host.Load(GetType(GartaLix.PropertyPaletteClass).Assembly.Location)
        Run("PROPERTYMANAGER")
        Dim Palette As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).Single(Function(f) f.Controls.Find("HyDrawPropertyGridSystem", True).Any())
        Dim Tabs As TabControl = P003_HyDrawAddNewDisplayFormat.Find(Of TabControl)(Palette, "TabControl1")
        Tabs.SelectedIndex = 1
        Dim SystemGrid As Control = P003_HyDrawAddNewDisplayFormat.Find(Of Control)(Palette, "HyDrawPropertyGridSystem")
        P009_HyDrawCADDataInterface.Answer(Sub() P003_HyDrawAddNewDisplayFormat.Find(Of Button)(SystemGrid, "AccessoryFetch").PerformClick(),
                                           AddressOf P009_HyDrawCADDataInterface.AddTwoGauges)
        Tabs.SelectedIndex = 0   ' the palette, which later tests share, is left on its Selected item tab
        Dim Saved As New HyDrawSystem.HyDSystem
        Call New SymbolProperty(doc).ReadSystemAccessory(Saved)
        Assert.Equal({"1", "1"}, Saved.Accessories.Cast(Of HyDrawSystem.Accessory).Select(Function(a) a.ItemID.Value))
    End Sub

End Class
