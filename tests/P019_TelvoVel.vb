Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol
Imports OfficeOpenXml
Imports DatabaseServices = Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' The parts list (019): started as 004's PartsList command starts it (behind its licence check,
''' which refuses here), the parts of the selected symbols listed, exported to Excel and inserted as
''' a table; symbols inserted from a parts list read back from Excel; IUU's block.
''' </summary>
Public Class P019_TelvoVel
    Implements IClassFixture(Of DataServiceFixture)

    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(GetType(TelvoVel.PartsList).Assembly.Location)
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal Name As String) As T
        Return CType(parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>Two identical valves and a third, the parts list of all three opened as CreatePartList opens it.</summary>
    Private Shared Function OpenList(ByRef ids() As ObjectId) As TelvoVel.FPartsList
        NewDrawing()
        ReDim ids(2)
        For i As Integer = 0 To 2
            Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(ids(i), "", (i * 40) & ",0"))
        Next
        TelvoVel.FPartsList.SetResourceManager(New RenneRo.ResManager)
        Dim list As TelvoVel.FPartsList = TelvoVel.FPartsList.GetInstance(New ObjectIdCollection(ids))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
        Return list
    End Function

    <Fact>
    Public Sub ListCommandsAreRefusedWithoutALicence()
        NewDrawing()
        Run("HyDrawPartsList")
        Run("HyDrawInsertSymbolPartsList")
        Assert.Empty(System.Windows.Forms.Application.OpenForms.OfType(Of TelvoVel.FPartsList))
        Assert.Empty(System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "fInsertfromBOM"))
    End Sub

    <Fact>
    Public Sub IUUInsertsTheUpdateTableBlockAtTheOriginOnce()
        Dim doc As Document = NewDrawing()
        Run("IUU")
        Run("IUU")
        Dim refs As List(Of BlockReference) = CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).
            Select(Function(id) TryCast(id.GetObject(OpenMode.ForRead), BlockReference)).Where(Function(b) b IsNot Nothing).ToList()
        Assert.Equal(2, refs.Count)
        Assert.Equal(refs(0).BlockTableRecord, refs(1).BlockTableRecord)
        Assert.Equal("UpdateTable", refs(0).Name)
        Assert.Equal(Point3d.Origin, refs(1).Position)
    End Sub

    <Fact>
    Public Sub PartsAreListedGroupedWithTheirQuantity()
        Dim ids() As ObjectId = Nothing
        Dim list As TelvoVel.FPartsList = OpenList(ids)
        Find(Of Button)(list, "ButtNext").PerformClick()
        Dim grid As DataGridView = Find(Of DataGridView)(list, "DataGridPartsList")
        Assert.Equal(1, grid.RowCount)
        Assert.Equal("3", grid.Rows(0).Cells("Quantity").Value)
        Assert.Equal("FV-43-24DC", grid.Rows(0).Cells("ModelCode").Value)
        list.Close()
    End Sub

End Class
