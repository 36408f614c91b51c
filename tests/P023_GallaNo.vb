Imports System.Reflection
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol

''' <summary>
''' Item IDs and balloons (023): the HyDrawAssignItemID and HyDrawUpdateBalloon commands (and 004's
''' AssignItemID and UpdateBalloon, which call them) are refused by the licence check here; past it, the
''' item ID dialog numbers the selected symbols from the start value and draws their balloons, and the
''' balloon dialog's shapes redraw the selected symbols' balloons (and the system model's balloon type).
''' </summary>
Public Class P023_GallaNo
    Implements IClassFixture(Of DataServiceFixture)

    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(GetType(GallaNo.AutoRename).Assembly.Location)
        Host.Load(GetType(TelvoVel.PartsList).Assembly.Location)
    End Sub

    Private Shared Function Valves(ByVal doc As Document) As ObjectId()
        Dim ids(2) As ObjectId
        For i As Integer = 0 To 2
            Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(ids(i), "", (i * 40) & ",0"))
        Next
        Return ids
    End Function

    <Fact>
    Public Sub TheCommandsAreRefusedWithoutALicence()
        Dim doc As Document = NewDrawing()
        Dim ids() As ObjectId = Valves(doc)
        Dim Before As String = New SymbolProperty(doc).GetItemID(ids(0))
        Run("HyDrawAssignItemID", ids(0).Handle.ToString(), "")
        Run("HyDrawUpdateBalloon", ids(0).Handle.ToString(), "")
        Assert.Empty(System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) (f.Name = "FGenerateItem" OrElse f.Name = "UpdateBalloon") AndAlso Not f.IsDisposed))
        Assert.Equal(Before, New SymbolProperty(doc).GetItemID(ids(0)))
    End Sub

    ''' <summary>
    ''' A library symbol inserted as the library's callers insert one (019's insert from a parts list): at
    ''' the point answered, the linked accessories that the library offers kept, then read into the
    ''' objects manager's system.
    ''' </summary>
    Friend Shared Function Insert(ByVal Folder As String, ByVal DrawingName As String, ByVal ComponentType As String, ByVal ModelCode As String, ByVal At As String) As ObjectId
        Dim SymbolID As ObjectId
        Dim Inserted As Boolean
        P009_HyDrawCADDataInterface.Answer(Sub() Inserted = P015_HyDrawCADInsertSymbol.Insert(SymbolID, "Hydraulic Symbols\Symbols\" & Folder, DrawingName, ComponentType, ModelCode, "", At),
                                           Sub(f) P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "ButSave").PerformClick())
        Assert.True(Inserted)
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(SymbolID)
        Return SymbolID
    End Function

    ''' <summary>Each symbol's item ID, a component's accessories' IDs after it in brackets.</summary>
    Private Shared Function ItemIDs(ByVal doc As Document, ByVal ids() As ObjectId) As String
        Dim svc As New SymbolProperty(doc)
        Return String.Join(" ", ids.Select(Function(id)
                                               Dim item As Object = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(id.Handle.Value.ToString)
                                               Dim acc As IEnumerable(Of String) = CType(item.Accessories, HyDrawSystem.Accessories).Cast(Of HyDrawSystem.Accessory).Select(Function(a) CStr(a.ItemID.Value))
                                               Return svc.GetItemID(id) & If(acc.Any(), "(" & String.Join(" ", acc) & ")", "")
                                           End Function))
    End Function

    ''' <summary>
    ''' Two identical valves, a pump (its filter and two identical gauges) and two identical hoses inserted
    ''' in the shipped style ("") or in a style of the Item ID page, with the separator and count that the
    ''' page gives it: numbered on insert in the form that the page shows for the style, renumbered from 5
    ''' (ISO: circuit 3) by the item ID dialog with their balloons, and the identical valves listed by
    ''' the parts list in one row where the style groups identical items.
    ''' </summary>
    <Theory>
    <InlineData("", "1 1 2(3 4 4) 5 5", "5 5 6(9 8 8) 7 7", "5 2")>
    <InlineData("kOptionSequential", "1 2 3(4 5 6) 7 8", "5 6 7(12 10 11) 8 9", "5 1")>
    <InlineData("kOption1", "1A 1B 2(3 4A 4B) 5A 5B", "5A 5B 6(9 8A 8B) 7A 7B", "5 2")>
    <InlineData("kOption2", "1.1 1.2 2(3 4.1 4.2) 5.1 5.2", "5.1 5.2 6(9 8.1 8.2) 7.1 7.2", "5 2")>
    <InlineData("kOption3", "1-1 1-2 2(3 4-1 4-2) 5-1 5-2", "5-1 5-2 6(9 8-1 8-2) 7-1 7-2", "5 2")>
    <InlineData("kISOStyle", "1 2 3(3.1 3.2 3.3) 4 5", "3.1 3.2 3.3(3.3.1 3.3.2 3.3.3) 3.4 3.5", "3.1 1")>
    Public Sub TheSymbolsAreNumberedInTheirStyleOnInsertAndFromTheStartValueWithBalloons(ByVal Style As String, ByVal Inserted As String, ByVal Assigned As String, ByVal ValveRow As String)
        ShippedSettings()
        Dim doc As Document = NewDrawing()
        Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(doc)
        If Style <> "" Then
            ' What the Item ID page saves for the style: the sequential and ISO styles group nothing, ISO
            ' numbers accessories as dotted sub-items of their component.
            oSettings.NamingStyle = [Enum].Parse(GetType(HyDrawCAD2021_Utility.Settings.EnumNamingStyle), Style)
            oSettings.CompGroupIdenticalItems = Style.StartsWith("kOption") AndAlso Style <> "kOptionSequential"
            oSettings.ComponentItemIDSeparator = If(Style = "kOption2", HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot, If(Style = "kOption3", HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash, HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kNone))
            oSettings.ComponentItemIDCount = If(Style = "kOption1", HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic, If(Style = "kOption2" Or Style = "kOption3", HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric, HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNone))
            oSettings.DisplayAccessoryItemIDAsPerComponent = Style = "kISOStyle"
            If Style = "kISOStyle" Then oSettings.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot
            HyDrawCAD2021_Utility.CUtility.SaveData(oSettings, doc)
        End If
        Dim ids() As ObjectId = {Insert("Valves\Valvesdwg", "VALVE_43.dwg", "Directional Valve", "FV-43-24DC", "0,0"), Insert("Valves\Valvesdwg", "VALVE_43.dwg", "Directional Valve", "FV-43-24DC", "40,0"),
                                 Insert("Pumps\Pumpsdwg", "PUMP_FIXED.dwg", "Pump", "NWP-16-210", "80,0"),
                                 Insert("Hoses\Hosesdwg", "HOSE.dwg", "Hose", "HA-08-500", "120,0"), Insert("Hoses\Hosesdwg", "HOSE.dwg", "Hose", "HA-08-500", "160,0")}
        Assert.Equal(Inserted, ItemIDs(doc, ids))

        GallaNo.FGenerateItem.SetResourceManager(New RenneRo.ResManager)
        Dim dlg As New GallaNo.FGenerateItem(New ObjectIdCollection(ids), HyDrawCAD2021_Utility.CUtility.ReadData(doc))
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive(
            P003_HyDrawAddNewDisplayFormat.Stepping("FGenerateItem", Sub(f)
                                                                        P003_HyDrawAddNewDisplayFormat.Find(Of CheckBox)(f, "ChkHoses").Checked = True
                                                                        P003_HyDrawAddNewDisplayFormat.Find(Of TextBox)(f, If(Style = "kISOStyle", "TxtCircuit", "txtStartWith")).Text = If(Style = "kISOStyle", "3", "5")
                                                                        P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "CommandGenerateItem").PerformClick()
                                                                        ' Left open (its click failed): closed, so that the test fails, not hangs.
                                                                        If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                                                    End Sub))
        ' The dialog runs inside 004's AssignItemID command, which the property manager (021) leaves to it.
        Dim Command As PropertyInfo = GetType(Document).GetProperty("CommandInProgress")
        Command.SetValue(doc, "AssignItemID")
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)
        Command.SetValue(doc, "")
        tm.Stop()
        Assert.Equal(Assigned, ItemIDs(doc, ids))
        Dim svc As New SymbolProperty(doc)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.All(ids, Sub(id) Assert.NotEmpty(svc.GetSymbolBalloonIDs(tr, id.Handle)))
        End Using

        TelvoVel.FPartsList.SetResourceManager(New RenneRo.ResManager)
        Dim list As TelvoVel.FPartsList = TelvoVel.FPartsList.GetInstance(New ObjectIdCollection(ids))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
        Try
            P003_HyDrawAddNewDisplayFormat.Find(Of Button)(list, "ButtNext").PerformClick()
            Dim row As DataGridViewRow = P003_HyDrawAddNewDisplayFormat.Find(Of DataGridView)(list, "DataGridPartsList").Rows(0)
            Assert.Equal(ValveRow, CStr(row.Cells("ItemID").Value) & " " & CStr(row.Cells("Quantity").Value))
        Finally
            list.Close()
        End Try
    End Sub

    ''' <summary>The shape picked in one of the dialog's balloon pickers, as the command reads it.</summary>
    Private Shared Function Picked(ByVal dlg As Form, ByVal Picker As String) As HyDrawCAD2021_Utility.Settings.EnumBalloonType
        Dim ctrl As Control = P003_HyDrawAddNewDisplayFormat.Find(Of Control)(dlg, Picker)
        For Each kv In {"Circle", "Oval", "Rectangle", "RoundedRectangle", "Hexagon", "None"}
            If P003_HyDrawAddNewDisplayFormat.Find(Of RadioButton)(ctrl, "Rbtn" & kv).Checked Then Return [Enum].Parse(GetType(HyDrawCAD2021_Utility.Settings.EnumBalloonType), "k" & kv)
        Next
        Return HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument).BalloonType
    End Function

    ''' <summary>
    ''' HyDrawUpdateBalloon past its licence check, with the dialog (UseCommandLine off): the shape picked
    ''' for components redraws the balloons of the selected symbols in that shape, and the system model
    ''' (the object manager's) gives the symbols that shape.
    ''' </summary>
    <Fact>
    Public Sub TheBalloonsAreRedrawnInTheShapePicked()
        Dim doc As Document = NewDrawing()
        Dim ids() As ObjectId = Valves(doc)
        Dim svc As New SymbolProperty(doc)
        For i As Integer = 0 To 2
            SymbolProperty.UpadateItemID(ids(i), CStr(i + 1), doc)
            svc.DrawBalloon(ids(i), HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle)
            Assert.Equal(HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle, svc.GetBalloonType(ids(i), False, False))
        Next
        Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(doc)
        GallaNo.UpdateBalloon.SetResourceManager(New RenneRo.ResManager)
        Dim dlg As New GallaNo.UpdateBalloon(oSettings)
        Dim Shapes As New Dictionary(Of String, HyDrawCAD2021_Utility.Settings.EnumBalloonType)
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive(
            P003_HyDrawAddNewDisplayFormat.Stepping("UpdateBalloon", Sub(f)
                                                                         P003_HyDrawAddNewDisplayFormat.Find(Of CheckBox)(f, "ChkUseCurntBalloonType").Checked = False
                                                                         P003_HyDrawAddNewDisplayFormat.Find(Of RadioButton)(P003_HyDrawAddNewDisplayFormat.Find(Of Control)(f, "CompBalloonCtrl"), "RbtnHexagon").Checked = True
                                                                         ' The command reads the pickers once the dialog is closed (and disposed).
                                                                         For Each Picker As String In {"CompBalloonCtrl", "SubSystemBalloonCtrl", "AccessoryBalloonCtrl", "HoseBalloonCtrl"}
                                                                             Shapes(Picker) = Picked(f, Picker)
                                                                         Next
                                                                         P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "butOk").PerformClick()
                                                                         If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                                                     End Sub))
        Dim result As DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)
        tm.Stop()
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(HyDrawCAD2021_Utility.Settings.EnumBalloonType.kHexagon, Shapes("CompBalloonCtrl"))

        ' The rest of UpdateItemIDBalloon, as it runs on OK.
        Dim cmd As New GallaNo.AutoRename
        Dim sel As New ObjectIdCollection(ids)
        cmd.GetType().GetMethod("ModifyBalloons", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(cmd, {doc, sel,
            Shapes("CompBalloonCtrl"), Shapes("SubSystemBalloonCtrl"), Shapes("AccessoryBalloonCtrl"), Shapes("HoseBalloonCtrl"), False, svc, False})
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystemIgnorePartsList(sel)

        For i As Integer = 0 To 2
            Assert.Equal(HyDrawCAD2021_Utility.Settings.EnumBalloonType.kHexagon, svc.GetBalloonType(ids(i), False, False))
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Assert.Equal(1, svc.GetSymbolBalloonIDs(tr, ids(i).Handle).Count)
            End Using
            Dim item As Object = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(ids(i).Handle.Value.ToString)
            Assert.NotNull(item)
            Assert.Equal("Hexagon", CStr(item.Symbol.BalloonType.Value))
            Assert.Equal(CStr(i + 1), CStr(item.Symbol.ItemID.Value))
        Next
    End Sub

End Class
