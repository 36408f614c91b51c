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

    <Fact>
    Public Sub TheSymbolsAreNumberedFromTheStartValueWithBalloons()
        Dim doc As Document = NewDrawing()
        Dim ids() As ObjectId = Valves(doc)
        ' Each symbol its own number (the other tests may change the user's settings).
        Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(doc)
        oSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOptionSequential
        oSettings.GroupByComponentCode = False
        oSettings.BalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle
        GallaNo.FGenerateItem.SetResourceManager(New RenneRo.ResManager)
        Dim dlg As New GallaNo.FGenerateItem(New ObjectIdCollection(ids), oSettings)
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive(
            P003_HyDrawAddNewDisplayFormat.Stepping("FGenerateItem", Sub(f)
                                                                        P003_HyDrawAddNewDisplayFormat.Find(Of CheckBox)(f, "ChkUseCurntBalloonType").Checked = False
                                                                        P003_HyDrawAddNewDisplayFormat.Find(Of TextBox)(f, "txtStartWith").Text = "5"
                                                                        P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "CommandGenerateItem").PerformClick()
                                                                        ' Left open (its click failed): closed, so that the test fails, not hangs.
                                                                        If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                                                    End Sub))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)
        tm.Stop()
        Dim svc As New SymbolProperty(doc)
        Assert.Equal({"5", "6", "7"}, ids.Select(Function(id) svc.GetItemID(id)))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.Equal(3, svc.GetSymbolBalloonIDs(tr, ids(0).Handle).Count + svc.GetSymbolBalloonIDs(tr, ids(1).Handle).Count + svc.GetSymbolBalloonIDs(tr, ids(2).Handle).Count)
        End Using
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
