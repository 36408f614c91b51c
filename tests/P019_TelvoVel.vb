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
        ' Identical items share their item ID in the shipped style, which the list groups by.
        ShippedSettings()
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
    Public Sub PartsAreListedGroupedExportedAndInsertedAsATable()
        Dim ids() As ObjectId = Nothing
        Dim list As TelvoVel.FPartsList = OpenList(ids)
        Try
            Find(Of Button)(list, "ButtNext").PerformClick()
            Dim grid As DataGridView = Find(Of DataGridView)(list, "DataGridPartsList")
            ' The three valves share item ID and model: one row of quantity 3, its symbols' keys joined.
            Assert.Equal(1, grid.RowCount)
            Assert.Equal({"1", "3", "FV-43-24DC", "Fabrikam Valves"}, {"ItemID", "Quantity", "ModelCode", "Manufacturer"}.Select(Function(c) CStr(grid.Rows(0).Cells(c).Value)))
            Assert.Equal(3, CStr(grid.Rows(0).Cells("Name").Value).Split(";"c).Length)

            Dim xlsx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
            P011_PeldeZo.AnswerSaveDialog(xlsx)
            Find(Of Button)(list, "ButtExporttoExcel").PerformClick()
            Using p As New ExcelPackage(New FileInfo(xlsx))
                Dim sheet As ExcelWorksheet = p.Workbook.Worksheets(1)
                Assert.Equal({"Item", "Qty", "Model Code"}, {sheet.Cells(1, 1).Text, sheet.Cells(1, 2).Text, sheet.Cells(1, 3).Text})
                Assert.Equal({"1", "3", "FV-43-24DC"}, {sheet.Cells(2, 1).Text, sheet.Cells(2, 2).Text, sheet.Cells(2, 3).Text})
                Assert.Equal(2, sheet.Dimension.End.Row)
            End Using
            File.Delete(xlsx)

            HostIO.In = New StringReader("100,50" & vbLf & "300,0" & vbLf)
            Find(Of Button)(list, "ButtInsert").PerformClick()
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim table As DatabaseServices.Table = CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).
                Select(Function(id) TryCast(id.GetObject(OpenMode.ForRead), DatabaseServices.Table)).Single(Function(t) t IsNot Nothing)
            Assert.Equal(New Point3d(100, 50, 0), table.Position)
            Assert.Equal({"Item", "1"}, {table.Cells(0, 0).TextString, table.Cells(1, 0).TextString})
            Assert.Equal("FV-43-24DC", table.Cells(1, 2).TextString)
            Assert.NotNull(table.GetXDataForApplication("VESTHyDrawPartsList"))
            ' The style made for this inch drawing keeps 0.04 in around each cell's text, as does its refresh below.
            Dim Margins = Function() As String()
                              Dim dwg As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dwg")
                              Run("SAVE " & dwg)
                              Dim Saved As XDocument = XDocument.Load(dwg)
                              File.Delete(dwg)
                              Return Saved.Descendants("f").Where(Function(f) f.Attribute("n").Value.Contains("|Margin")).Select(Function(f) f.Value).Distinct().ToArray()
                          End Function
            Assert.Equal({"0.04"}, Margins())
            ' A second table takes the style that the first one made.
            list = TelvoVel.FPartsList.GetInstance(New ObjectIdCollection(ids))
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
            Find(Of Button)(list, "ButtNext").PerformClick()
            HostIO.In = New StringReader("100,150" & vbLf & "300,100" & vbLf)
            Find(Of Button)(list, "ButtInsert").PerformClick()
            Assert.Equal({"HyDraw Parts List", "HyDraw Parts List"}, CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).
                Select(Function(id) TryCast(id.GetObject(OpenMode.ForRead), DatabaseServices.Table)).Where(Function(t) t IsNot Nothing).Select(Function(t) t.TableStyleName))
            Assert.Equal({"0.04"}, Margins())
        Finally
            list.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Item IDs whose number runs past ten digits (a dated part number, as a user may type one) are ordered
    ''' by that number too.
    ''' </summary>
    <Fact>
    Public Sub ItemIDsWithLongNumbersAreOrderedByTheirValue()
        ShippedSettings()
        Dim doc As Document = NewDrawing()
        Dim ids(1) As ObjectId
        For i As Integer = 0 To 1
            Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(ids(i), "", (i * 40) & ",0"))
            SymbolProperty.UpadateItemID(ids(i), {"V20261216010", "V20261216009"}(i), doc)
        Next
        TelvoVel.FPartsList.SetResourceManager(New RenneRo.ResManager)
        Dim list As TelvoVel.FPartsList = TelvoVel.FPartsList.GetInstance(New ObjectIdCollection(ids))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
        Find(Of Button)(list, "ButtNext").PerformClick()
        Dim grid As DataGridView = Find(Of DataGridView)(list, "DataGridPartsList")
        Dim listed() As String = grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("ItemID").Value)).ToArray()
        list.Close()
        Assert.Equal({"V20261216009", "V20261216010"}, listed)
    End Sub

    ''' <summary>
    ''' A parts list inserted, then a valve erased (its row's quantity marked) and a hose added: Update Parts List on
    ''' the table's right-click menu (its command stops at the licence check here) brings the table up to date, as
    ''' its command does past the check; a row whose symbols are all gone leaves the table.
    ''' </summary>
    <Fact>
    Public Sub UpdatePartsListBringsTheTableUpToDateWithTheDrawing()
        Dim ids() As ObjectId = Nothing
        Dim list As TelvoVel.FPartsList = OpenList(ids)
        Try
            Find(Of Button)(list, "ButtNext").PerformClick()
            HostIO.In = New StringReader("100,50" & vbLf & "300,0" & vbLf)
            Find(Of Button)(list, "ButtInsert").PerformClick()
        Finally
            list.Close()
        End Try
        Run("ERASE", ids(1).Handle.ToString())
        Dim hose As ObjectId = P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "80,0")
        P004_HyDrawCAD.StartAddIn()
        Host.Load(GetType(HyDrawCAD_AutoUpadatePartList.AutoUpdatePartList).Assembly.Location)
        Autodesk.AutoCAD.ApplicationServices.Application.ContextMenuItems(Autodesk.AutoCAD.Runtime.RXClass.GetClass(GetType(DatabaseServices.Table))).
            Single(Function(m) m.Text = New RenneRo.ResManager().GetString("UpdatePartsList")).PerformClick()
        Assert.DoesNotContain("Unknown command", Run(""))
        Assert.Contains("row 1: 1 | 3* | FV-43-24DC", Run("LIST"))
        HyDrawCAD_AutoUpadatePartList.AutoUpdatePartList.UpdatePartListTables()
        Dim Table As String = Run("LIST")
        Assert.Contains("row 1: 1 | 2 | FV-43-24DC | 4/3 valve | Fabrikam Valves", Table)
        Assert.Contains("row 2: 1 | 1 | HA-08-500", Table)
        Assert.DoesNotContain("row 3", Table)
        Run("ERASE", hose.Handle.ToString())
        HyDrawCAD_AutoUpadatePartList.AutoUpdatePartList.UpdatePartListTables()
        Assert.DoesNotContain("row 2", Run("LIST"))
    End Sub

    <Fact>
    Public Sub SymbolsAreInsertedFromAPartsListReadFromExcel()
        Dim doc As Document = NewDrawing()
        Dim xlsx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        Using p As New ExcelPackage(New FileInfo(xlsx))
            Dim sheet As ExcelWorksheet = p.Workbook.Worksheets.Add("Parts")
            sheet.Cells("A1:B3").Value = {{"Model Code", "Qty"}, {"FV-43-24DC", "2"}, {"NO-SUCH-MODEL", "1"}}
            p.Save()
        End Using
        ' The dialog is a Friend class of 019, opened as InsertFromPartList opens it once the licence is granted.
        Dim form As Type = GetType(TelvoVel.PartsList).Assembly.GetType("TelvoVel.fInsertfromBOM")
        form.GetMethod("SetResourceManager").Invoke(Nothing, {New RenneRo.ResManager})
        Dim dlg As Form = form.GetMethod("GetInstance").Invoke(Nothing, Nothing)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(dlg)
        Try
            P011_PeldeZo.AnswerSaveDialog(xlsx, "Open")
            Find(Of Button)(dlg, "ButtBrowse").PerformClick()
            Dim rows As ListView = Find(Of ListView)(dlg, "LVBOM")
            Assert.Equal({"FV-43-24DC", "NO-SUCH-MODEL"}, rows.Items.Cast(Of ListViewItem).Select(Function(r) r.Text))
            Assert.Equal("A", Find(Of TextBox)(dlg, "TxtModelCode").Text)
            ' The first row's quantity of 2 asks for two insertion points.
            rows.Items(0).Selected = True
            HostIO.In = New StringReader("10,10" & vbLf & "60,10" & vbLf)
            HostIO.Out = New StringWriter()
            Find(Of Button)(dlg, "ButtInsert").PerformClick()
            Assert.Equal(System.Drawing.Color.PaleGreen, rows.Items(0).BackColor)
            Dim valves As List(Of BlockReference) = CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).
                Select(Function(id) TryCast(id.GetObject(OpenMode.ForRead), BlockReference)).Where(Function(b) b IsNot Nothing).ToList()
            Assert.Equal({New Point3d(10, 10, 0), New Point3d(60, 10, 0)}, valves.Select(Function(b) b.Position))
            Assert.Equal("FV-43-24DC", New SymbolProperty(doc).ReadSymbolProperties(valves(1), "ModelData")("ModelCode").Value)
            ' A model the library does not hold is marked red and logged.
            rows.Items(0).Selected = False
            rows.Items(1).Selected = True
            Find(Of Button)(dlg, "ButtInsert").PerformClick()
            Assert.Equal(System.Drawing.Color.Red, rows.Items(1).BackColor)
            Assert.Contains("NO-SUCH-MODEL", TelvoVel.Log.LogText)
            ' A sheet browsed next, without a quantity column, inserts its row once.
            Using p As New ExcelPackage(New FileInfo(xlsx))
                p.Workbook.Worksheets(1).Cells("B1:B3").Value = {{"Description"}, {"4/3 valve"}, {""}}
                p.Save()
            End Using
            P011_PeldeZo.AnswerSaveDialog(xlsx, "Open")
            Find(Of Button)(dlg, "ButtBrowse").PerformClick()
            rows.Items(0).Selected = True
            HostIO.In = New StringReader("110,10" & vbLf)
            Find(Of Button)(dlg, "ButtInsert").PerformClick()
            Assert.Equal(System.Drawing.Color.PaleGreen, rows.Items(0).BackColor)
            ' Insert All marks a row whose quantity is no number and goes on with the next.
            Using p As New ExcelPackage(New FileInfo(xlsx))
                p.Workbook.Worksheets(1).Cells("A1:B3").Value = {{"Model Code", "Qty"}, {"FV-43-24DC", "two"}, {"FV-43-24DC", "1"}}
                p.Save()
            End Using
            P011_PeldeZo.AnswerSaveDialog(xlsx, "Open")
            Find(Of Button)(dlg, "ButtBrowse").PerformClick()
            HostIO.In = New StringReader("160,10" & vbLf)
            Find(Of Button)(dlg, "ButtInsertAll").PerformClick()
            Assert.Equal({System.Drawing.Color.Red, System.Drawing.Color.PaleGreen}, rows.Items.Cast(Of ListViewItem).Select(Function(r) r.BackColor))
            Assert.Contains("Row No. 1 :", TelvoVel.Log.LogText)
            Assert.Equal(4, CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).Count(Function(id) TypeOf id.GetObject(OpenMode.ForRead) Is BlockReference))
        Finally
            dlg.Close()
            File.Delete(xlsx)
        End Try
    End Sub

End Class
