Imports System.IO
Imports Autodesk.AutoCAD.StandIn

''' <summary>
''' Hose IDs assigned anew (022): the HyDrawAssignHoseID command (and 004's AssignHoseID, which calls it)
''' is refused by the licence check here; past it, its dialog FHoseID numbers the selected hoses (prefix "H") from the
''' start number given.
''' </summary>
Public Class P022_HyDrawCADReAssignHoseID
    Implements IClassFixture(Of DataServiceFixture)

    Private Shared ReadOnly Part As Reflection.Assembly = GetType(HyDrawCAD_ReAssignHoseID.AutoRename).Assembly

    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(Part.Location)
    End Sub

    Friend Shared Function ItemID(ByVal doc As Document, ByVal SymbolID As ObjectId) As String
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(SymbolID, OpenMode.ForRead), BlockReference).AttributeCollection.Cast(Of ObjectId).
                Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)).First(Function(a) a.Tag = "ITEM#").TextString
        End Using
    End Function

    ''' <summary>
    ''' The hoses numbered as HyDrawAssignHoseID numbers them once the licence is granted: its dialog opened on
    ''' them and run from the start number, in sequence after the prefix "H", identical hoses grouped or not
    ''' (the other tests may change the user's settings).
    ''' </summary>
    Friend Shared Sub NumberHoses(ByVal doc As Document, ByVal StartWith As String, ByVal Group As Boolean, ParamArray Hoses() As ObjectId)
        Dim form As Type = Part.GetType("HyDrawCAD_ReAssignHoseID.FHoseID")
        form.GetMethod("SetResourceManager").Invoke(Nothing, {New RenneRo.ResManager})
        Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(doc)
        oSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption0
        oSettings.HoseItemIDSameAsComponent = False
        oSettings.GroupByComponentCode = False
        oSettings.HoseGroupIdenticalItems = Group
        oSettings.HoseItemIDPrefix = "H"
        oSettings.HoseItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric
        oSettings.HoseItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash
        HyDrawCAD2021_Utility.CUtility.SaveData(oSettings, doc)
        Dim dlg As Form = Activator.CreateInstance(form, New ObjectIdCollection(Hoses), oSettings)
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive(
            P003_HyDrawAddNewDisplayFormat.Stepping("FHoseID", Sub(f)
                                                                  P003_HyDrawAddNewDisplayFormat.Find(Of TextBox)(f, "txtStartWith").Text = StartWith
                                                                  P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "CommandGenerateItem").PerformClick()
                                                              End Sub))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)
        tm.Stop()
    End Sub

    <Fact>
    Public Sub TheCommandIsRefusedWithoutALicence()
        Dim doc As Document = NewDrawing()
        Dim hose As ObjectId = P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "0,0")
        Dim Before As String = ItemID(doc, hose)
        Run("HyDrawAssignHoseID", hose.Handle.ToString(), "")
        Assert.Empty(System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) f.Name = "FHoseID" AndAlso Not f.IsDisposed))
        Assert.Equal(Before, ItemID(doc, hose))
    End Sub

    ''' <summary>
    ''' The library's hoses numbered left to right from the start number, two identical hoses (the same
    ''' model) one after the other; they share their number when identical ones are grouped.
    ''' </summary>
    <Fact>
    Public Sub TheHosesAreNumberedFromTheStartNumberLeftToRight()
        Dim doc As Document = NewDrawing()
        Dim right As ObjectId = P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "80,0")
        Dim left As ObjectId = P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "0,0")
        Dim other As ObjectId = P015_HyDrawCADInsertSymbol.InsertHose("HA-12-800", "", "40,0")
        NumberHoses(doc, "80", False, right, left, other)
        Assert.Equal({"H80", "H81", "H82"}, {ItemID(doc, left), ItemID(doc, right), ItemID(doc, other)})
        NumberHoses(doc, "80", True, right, left, other)
        Assert.Equal({"H80-1", "H80-2", "H81"}, {ItemID(doc, left), ItemID(doc, right), ItemID(doc, other)})
    End Sub

    ''' <summary>
    ''' With the shipped settings (hose IDs as the components', the default style, whose identical items
    ''' share their number) the two identical hoses take one number, the other hose the next.
    ''' </summary>
    <Fact>
    Public Sub IdenticalHosesShareTheirNumberInTheShippedStyle()
        ShippedSettings()
        Dim doc As Document = NewDrawing()
        Dim hoses() As ObjectId = {P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "0,0"), P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "40,0"),
                                   P015_HyDrawCADInsertSymbol.InsertHose("HA-12-800", "", "80,0")}
        NumberFrom80(doc, hoses)
        Assert.Equal({"H80", "H80", "H81"}, hoses.Select(Function(h) ItemID(doc, h)))
    End Sub

    ''' <summary>
    ''' The first hose given a new accessory of the library's type in the palette (009's dialog, as 021 opens it):
    ''' the accessory takes the properties that every model has, its model code among them, so the hoses after it
    ''' are numbered too, the identical one sharing the first's number.
    ''' </summary>
    <Fact>
    Public Sub AHoseGivenANewAccessoryInThePaletteIsNumberedWithTheOthers()
        Host.Load(GetType(GartaLix.PropertyPaletteClass).Assembly.Location)
        ShippedSettings()
        Dim doc As Document = NewDrawing()
        Dim hoses() As ObjectId = {P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "0,0"), P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "40,0"),
                                   P015_HyDrawCADInsertSymbol.InsertHose("HA-12-800", "", "80,0")}
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(hoses(0))
        Run("PROPERTYMANAGER")
        Run("CLICK " & hoses(0).Handle.ToString())
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive(
            P003_HyDrawAddNewDisplayFormat.Stepping("SelectNewAccessory", Sub(f)
                                                                              P003_HyDrawAddNewDisplayFormat.Find(Of RadioButton)(f, "RbtnAccessory").Checked = True
                                                                              P003_HyDrawAddNewDisplayFormat.Find(Of ListBox)(f, "LSAccCompType").SelectedItem = "Filter"
                                                                              P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "ButOk").PerformClick()
                                                                          End Sub))
        Dim Palette As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).Single(Function(f) f.Controls.Find("HyDrawPropertyGrid", True).Any())
        P003_HyDrawAddNewDisplayFormat.Find(Of Button)(Palette, "AccessoryNew").PerformClick()
        tm.Stop()
        NumberFrom80(doc, hoses)
        Assert.Equal({"H80", "H80", "H81"}, hoses.Select(Function(h) ItemID(doc, h)))
    End Sub

    ''' <summary>
    ''' Grouped by component code, identical hoses of one type are numbered on, the third as the second.
    ''' </summary>
    <Fact>
    Public Sub IdenticalHosesGroupedByComponentCodeAreNumberedOn()
        ShippedSettings()
        Dim doc As Document = NewDrawing()
        Dim hoses() As ObjectId = {P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "0,0"), P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "40,0"),
                                   P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "80,0")}
        Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(doc)
        oSettings.HoseItemIDSameAsComponent = False
        oSettings.GroupByComponentCode = True
        oSettings.HoseGroupIdenticalItems = True
        HyDrawCAD2021_Utility.CUtility.SaveData(oSettings, doc)
        NumberFrom80(doc, hoses)
        Assert.Equal({"80", "81", "82"}, hoses.Select(Function(h) ItemID(doc, h)))
    End Sub

    ''' <summary>The hoses numbered from 80 in FHoseID, as the command opens it.</summary>
    Friend Shared Sub NumberFrom80(ByVal doc As Document, ByVal hoses() As ObjectId)
        Dim form As Type = Part.GetType("HyDrawCAD_ReAssignHoseID.FHoseID")
        form.GetMethod("SetResourceManager").Invoke(Nothing, {New RenneRo.ResManager})
        Dim dlg As Form = Activator.CreateInstance(form, New ObjectIdCollection(hoses), HyDrawCAD2021_Utility.CUtility.ReadData(doc))
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive(
            P003_HyDrawAddNewDisplayFormat.Stepping("FHoseID", Sub(f)
                                                                  P003_HyDrawAddNewDisplayFormat.Find(Of TextBox)(f, "txtStartWith").Text = "80"
                                                                  P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "CommandGenerateItem").PerformClick()
                                                              End Sub))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)
        tm.Stop()
    End Sub

End Class
