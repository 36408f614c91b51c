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

    Private Shared Function ItemID(ByVal doc As Document, ByVal SymbolID As ObjectId) As String
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(SymbolID, OpenMode.ForRead), BlockReference).AttributeCollection.Cast(Of ObjectId).
                Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)).First(Function(a) a.Tag = "ITEM#").TextString
        End Using
    End Function

    <Fact>
    Public Sub TheCommandIsRefusedWithoutALicence()
        Dim doc As Document = NewDrawing()
        Dim hose As ObjectId = P007_HyDrawCADCommonFunction.AddSymbol(doc, 0, 0, "Hose", "H1", "Hoses")
        Run("HyDrawAssignHoseID", hose.Handle.ToString(), "")
        Assert.Empty(System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) f.Name = "FHoseID" AndAlso Not f.IsDisposed))
        Assert.Equal("H1", ItemID(doc, hose))
    End Sub

    <Fact>
    Public Sub TheHosesAreNumberedFromTheStartNumberLeftToRight()
        Dim doc As Document = NewDrawing()
        Dim right As ObjectId = P007_HyDrawCADCommonFunction.AddSymbol(doc, 40, 0, "Hose", "H1", "Hoses")
        Dim left As ObjectId = P007_HyDrawCADCommonFunction.AddSymbol(doc, 0, 0, "Hose", "H2", "Hoses")
        Dim form As Type = Part.GetType("HyDrawCAD_ReAssignHoseID.FHoseID")
        form.GetMethod("SetResourceManager").Invoke(Nothing, {New RenneRo.ResManager})
        ' Numbered in sequence after a prefix, each hose on its own (the other tests may change the user's settings).
        Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(doc)
        oSettings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kOption0
        oSettings.HoseItemIDSameAsComponent = False
        oSettings.GroupByComponentCode = False
        oSettings.HoseGroupIdenticalItems = False
        oSettings.HoseItemIDPrefix = "H"
        Dim dlg As Form = Activator.CreateInstance(form, New ObjectIdCollection({right, left}), oSettings)
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive(
            P003_HyDrawAddNewDisplayFormat.Stepping("FHoseID", Sub(f)
                                                                  P003_HyDrawAddNewDisplayFormat.Find(Of TextBox)(f, "txtStartWith").Text = "80"
                                                                  P003_HyDrawAddNewDisplayFormat.Find(Of Button)(f, "CommandGenerateItem").PerformClick()
                                                              End Sub))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)
        tm.Stop()
        Assert.Equal({"H80", "H81"}, {ItemID(doc, left), ItemID(doc, right)})
    End Sub

End Class
