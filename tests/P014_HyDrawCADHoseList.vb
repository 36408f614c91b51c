Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol
Imports OfficeOpenXml
Imports DatabaseServices = Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' The hose assembly list (014): its command behind the licence check, which refuses here; the list of
''' the selected hoses (the library's) opened as the command opens it once the licence is granted,
''' identical hoses counted, inserted as a table and exported to Excel.
''' </summary>
Public Class P014_HyDrawCADHoseList
    Implements IClassFixture(Of DataServiceFixture)

    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(GetType(HyDrawCAD_HoseList.HoseList).Assembly.Location)
    End Sub

    ''' <summary>
    ''' Symbols as the insert writes them, 20 units apart, each with its item ID: block references
    ''' carrying the given short XML in their "VESTHyDraw" XData and a component XML in their Xrecord
    ''' (included in the lists, the given model data).
    ''' </summary>
    Friend Shared Function NewSymbols(ByVal doc As Document, ByVal XData As String, ByVal ModelData() As String, ParamArray ItemIDs() As String) As ObjectId()
        Dim db As Database = doc.Database
        Dim ids(ItemIDs.Length - 1) As ObjectId
        Using t As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = t.GetObject(db.BlockTableId, OpenMode.ForWrite)
            Dim btr As New BlockTableRecord() With {.Name = "SYMBOL" & bt.Cast(Of ObjectId).Count()}
            Dim bid As ObjectId = bt.Add(btr)
            t.AddNewlyCreatedDBObject(btr, True)
            Dim ad As New AttributeDefinition() With {.Tag = "ITEM#", .Position = New Point3d(0, 5, 0)}
            btr.AppendEntity(ad)
            t.AddNewlyCreatedDBObject(ad, True)
            Dim ms As BlockTableRecord = t.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For i As Integer = 0 To ItemIDs.Length - 1
                Dim br As New BlockReference(New Point3d(i * 20, 0, 0), bid)
                ids(i) = ms.AppendEntity(br)
                t.AddNewlyCreatedDBObject(br, True)
                Dim ar As New AttributeReference()
                ar.SetAttributeFromBlock(ad, br.BlockTransform)
                ar.TextString = ItemIDs(i)
                br.AttributeCollection.AppendAttribute(ar)
                t.AddNewlyCreatedDBObject(ar, True)
                SymbolProperty.AddXRecordData(t, br, SymbolProperty.GetBufferFromString("<Component><InternalProperties><Property InternalName=""IncludedinPartsList"" Value=""True""/></InternalProperties><ModelData>" & ModelData(i) & "</ModelData><DesignData/></Component>", "VESTHyDraw"))
                SymbolProperty.AddXDataToEntity(doc, t, br, SymbolProperty.GetBufferFromString(XData, "VESTHyDraw"), "VESTHyDraw")
            Next
            t.Commit()
        End Using
        Return ids
    End Function

    Friend Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal Name As String) As T
        Return CType(parent.Controls.Find(Name, True)(0), T)
    End Function

    Friend Shared Function Tables(ByVal doc As Document) As List(Of DatabaseServices.Table)
        Return CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).
            Select(Function(id) TryCast(id.GetObject(OpenMode.ForRead), DatabaseServices.Table)).Where(Function(t) t IsNot Nothing).ToList()
    End Function

    ''' <summary>
    ''' The library's hoses of these models, inserted 40 units apart as the insert's callers insert them and
    ''' numbered by HyDrawAssignHoseID from the start number, listed as HoseList lists them once the licence
    ''' is granted: the dialog opened, its first page passed with identical hoses grouped or not.
    ''' </summary>
    Private Shared Function OpenList(ByVal doc As Document, ByVal Group As Boolean, ByVal StartWith As String, ParamArray Models() As String) As HyDrawCAD_HoseList.FHoseList
        Dim ids() As ObjectId = Models.Select(Function(m, i) P015_HyDrawCADInsertSymbol.InsertHose(m, "", (i * 40) & ",0")).ToArray()
        P022_HyDrawCADReAssignHoseID.NumberHoses(doc, StartWith, Group, ids)
        HyDrawCAD_HoseList.FHoseList.SetResourceManager(New RenneRo.ResManager)
        Dim list As HyDrawCAD_HoseList.FHoseList = HyDrawCAD_HoseList.FHoseList.GetInstance(New ObjectIdCollection(ids.Reverse().ToArray()))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
        If Find(Of CheckBox)(list, "ChkGroupIdentical").Enabled Then Find(Of CheckBox)(list, "ChkGroupIdentical").Checked = Group
        Find(Of Button)(list, "ButtNext").PerformClick()
        Return list
    End Function

    Private Shared Function Rows(ByVal list As HyDrawCAD_HoseList.FHoseList) As String()
        Dim grid As DataGridView = Find(Of DataGridView)(list, "DataGridHoseList")
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", Enumerable.Range(0, grid.ColumnCount - 2).Select(Function(c) r.Cells(c).Value))).ToArray()
    End Function

    <Fact>
    Public Sub CommandIsRefusedWithoutALicence()
        Dim doc As Document = NewDrawing()
        Run("HyDrawHoseList")
        Assert.Empty(System.Windows.Forms.Application.OpenForms.OfType(Of HyDrawCAD_HoseList.FHoseList))
    End Sub

    ''' <summary>
    ''' Two identical hoses (the same model, equal in every column of the format), numbered with the dash as
    ''' grouped hoses are, make one row that counts them under their common ID; the cut length is shown in
    ''' the drawing's unit (inches).
    ''' </summary>
    <Fact>
    Public Sub IdenticalHosesAreCountedUnderTheirCommonID()
        Dim list As HyDrawCAD_HoseList.FHoseList = OpenList(NewDrawing(), True, "1", "HA-08-500", "HA-12-800", "HA-08-500")
        Dim listed() As String = Rows(list)
        list.Close()
        Assert.Equal({"H1|2|Hose 1/2in|19.7", "H2|1|Hose 3/4in|31.5"}, listed)
    End Sub

    ''' <summary>
    ''' On the shipped settings (hose IDs as the components', whose identical items are grouped, as the
    ''' Options page shows them) two identical hoses, as inserted, are one row of the list.
    ''' </summary>
    <Fact>
    Public Sub IdenticalHosesAreOneRowOnTheShippedSettings()
        ShippedSettings()
        NewDrawing()
        Dim ids() As ObjectId = {P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "0,0"), P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "40,0")}
        HyDrawCAD_HoseList.FHoseList.SetResourceManager(New RenneRo.ResManager)
        Dim list As HyDrawCAD_HoseList.FHoseList = HyDrawCAD_HoseList.FHoseList.GetInstance(New ObjectIdCollection(ids))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
        Find(Of Button)(list, "ButtNext").PerformClick()
        Dim listed() As String = Rows(list)
        list.Close()
        Assert.Equal({"1|2|Hose 1/2in|19.7"}, listed)
    End Sub

    ''' <summary>
    ''' The list, ordered by hose ID as numbers count (H9 before H10), drawn as a table from the corner
    ''' picked at the prompt, its heading above (with the unit of a column that has one).
    ''' </summary>
    <Fact>
    Public Sub ListIsInsertedAsATableAtThePickedCorner()
        Dim doc As Document = NewDrawing()
        Dim list As HyDrawCAD_HoseList.FHoseList = OpenList(doc, False, "9", "HA-08-500", "HA-12-800")
        HostIO.In = New StringReader("100,50" & vbLf & "300,0" & vbLf)
        Find(Of Button)(list, "ButtInsert").PerformClick()
        Dim table As DatabaseServices.Table = Assert.Single(Tables(doc))
        Assert.Equal(New Point3d(100, 50, 0), table.Position)
        Assert.Equal({"Hose", "Qty", "Description", "Cut Length(in)"}, Enumerable.Range(0, 4).Select(Function(c) table.Cells(0, c).TextString))
        Assert.Equal({"H9", "H10"}, {table.Cells(1, 0).TextString, table.Cells(2, 0).TextString})
        Assert.Equal("Hose 3/4in", table.Cells(2, 2).TextString)
    End Sub

    ''' <summary>
    ''' Hose IDs whose number runs past ten digits (a dated part number, as a user may type one) are ordered
    ''' by that number too.
    ''' </summary>
    <Fact>
    Public Sub HoseIDsWithLongNumbersAreOrderedByTheirValue()
        ShippedSettings()
        Dim doc As Document = NewDrawing()
        Dim ids() As ObjectId = {P015_HyDrawCADInsertSymbol.InsertHose("HA-08-500", "", "0,0"), P015_HyDrawCADInsertSymbol.InsertHose("HA-12-800", "", "40,0")}
        SymbolProperty.UpadateItemID(ids(0), "H20261216010", doc)
        SymbolProperty.UpadateItemID(ids(1), "H20261216009", doc)
        HyDrawCAD_HoseList.FHoseList.SetResourceManager(New RenneRo.ResManager)
        Dim list As HyDrawCAD_HoseList.FHoseList = HyDrawCAD_HoseList.FHoseList.GetInstance(New ObjectIdCollection(ids))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
        Find(Of Button)(list, "ButtNext").PerformClick()
        Dim listed() As String = Rows(list)
        list.Close()
        Assert.Equal({"H20261216009|1|Hose 3/4in|31.5", "H20261216010|1|Hose 1/2in|19.7"}, listed)
    End Sub

    <Fact>
    Public Sub ListIsExportedToExcelWithItsHeading()
        Dim list As HyDrawCAD_HoseList.FHoseList = OpenList(NewDrawing(), False, "1", "HA-08-500")
        Dim xlsx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        P011_PeldeZo.AnswerSaveDialog(xlsx)
        Find(Of Button)(list, "ButtExporttoExcel").PerformClick()
        list.Close()
        Using p As New ExcelPackage(New FileInfo(xlsx))
            Dim sheet As ExcelWorksheet = p.Workbook.Worksheets(1)
            Assert.Equal({"Hose", "Qty", "Description", "Cut Length(in)"}, Enumerable.Range(1, 4).Select(Function(c) sheet.Cells(1, c).Text))
            Assert.True(sheet.Cells(1, 1).Style.Font.Bold)
            Assert.Equal({"H1", "1", "Hose 1/2in", "19.7"}, Enumerable.Range(1, 4).Select(Function(c) sheet.Cells(2, c).Text))
            Assert.Equal(2, sheet.Dimension.End.Row)
        End Using
        File.Delete(xlsx)
    End Sub

    ''' <summary>
    ''' The list lets go of the lists settings file once its formats are read; opened while another program
    ''' holds the file, it shows its message and offers no format.
    ''' </summary>
    <Fact>
    Public Sub TheSettingsFileIsReleasedAndOneHeldElsewhereIsTold()
        Dim Lists As String = New HyDrawCAD2021_Utility.CUtility().ListsSettingsFile
        Dim Formats As New List(Of Integer)
        Dim messages As New List(Of String)
        Dim closer As Timer = P017_SelsaRen.CloseMessages(messages)
        HyDrawCAD_HoseList.FHoseList.SetResourceManager(New RenneRo.ResManager)
        Try
            For Each Held As Boolean In {False, True}
                Using Holder As FileStream = If(Held, New FileStream(Lists, FileMode.Open, FileAccess.ReadWrite, FileShare.None), Nothing)
                    Dim list As HyDrawCAD_HoseList.FHoseList = HyDrawCAD_HoseList.FHoseList.GetInstance(New ObjectIdCollection())
                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
                    Formats.Add(Find(Of ComboBox)(list, "cmbFormats").Items.Count)
                    list.Close()
                End Using
            Next
        Finally
            closer.Stop()
        End Try
        Assert.Equal(0, Formats(1))
        Assert.Single(messages)
    End Sub

End Class
