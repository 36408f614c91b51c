Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports OfficeOpenXml
Imports DatabaseServices = Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' The external ports list (020), started as 004's PortsList command starts it (behind the licence
''' check, which refuses here): the ports among the selected symbols listed, identical ones joined,
''' inserted as a table and exported to Excel.
''' </summary>
Public Class P020_HyDrawCADPortList
    Implements IClassFixture(Of DataServiceFixture)

    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
    End Sub

    ''' <summary>
    ''' Ports of the library (the envelope port that 007 puts on an envelope, inserted as it inserts one) with
    ''' these item IDs, their type, size and flow as a user types them into their properties, and the
    ''' library's valve, listed as PortList lists them once the licence is granted: the dialog opened, its
    ''' first page passed with identical ports joined or not.
    ''' </summary>
    Private Shared Function OpenList(ByVal doc As Document, ByVal Group As Boolean, ByVal ParamArray Ports()() As String) As HyDrawCAD_PortList.FPortList
        Dim ids As New List(Of ObjectId)
        P015_HyDrawCADInsertSymbol.WithoutNumbering(doc, Sub()
                                                             For i As Integer = 0 To Ports.Length - 1
                                                                 Dim PortID As ObjectId
                                                                 Assert.True(P015_HyDrawCADInsertSymbol.Insert(PortID, "Miscellaneous Symbols\dwg", "00148Circle.dwg", "Port", "", Ports(i)(0), (i * 20) & ",0"))
                                                                 ids.Add(PortID)
                                                             Next
                                                             Dim ValveID As ObjectId
                                                             Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(ValveID, "V1", "0,40"))
                                                             ids.Add(ValveID)
                                                         End Sub)
        Dim oSymbolProperty As New HyDrawCAD_InsertSymbol.SymbolProperty(doc)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            For i As Integer = 0 To Ports.Length - 1
                Dim Port As Entity = tr.GetObject(ids(i), OpenMode.ForWrite)
                Dim oModelData As HyDrawSystem.Properties = oSymbolProperty.ReadModelProperties(Port)
                oModelData("PortType").Value = Ports(i)(1)
                oModelData("NominalSize").Value = Ports(i)(2)
                oModelData("PortFlow").Value = Ports(i)(3)
                oSymbolProperty.SaveModelProperties(Port, oModelData)
            Next
            tr.Commit()
        End Using
        Return ListPorts(ids, Group)
    End Function

    ''' <summary>
    ''' The symbols' ports listed as PortList lists them once the licence is granted.
    ''' </summary>
    Friend Shared Function ListPorts(ByVal ids As List(Of ObjectId), ByVal Group As Boolean) As HyDrawCAD_PortList.FPortList
        HyDrawCAD_PortList.FPortList.SetResourceManager(New RenneRo.ResManager)
        Dim list As HyDrawCAD_PortList.FPortList = HyDrawCAD_PortList.FPortList.GetInstance(New ObjectIdCollection(ids.ToArray()))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
        P014_HyDrawCADHoseList.Find(Of CheckBox)(list, "ChkQuantity").Checked = Group
        P014_HyDrawCADHoseList.Find(Of Button)(list, "ButtNext").PerformClick()
        Return list
    End Function

    Friend Shared Function Rows(ByVal list As HyDrawCAD_PortList.FPortList) As String()
        Dim grid As DataGridView = P014_HyDrawCADHoseList.Find(Of DataGridView)(list, "DataGridPortList")
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", Enumerable.Range(0, grid.ColumnCount - 1).Select(Function(c) r.Cells(c).Value))).ToArray()
    End Function

    <Fact>
    Public Sub PortsListIsRefusedWithoutALicence()
        Dim doc As Document = NewDrawing()
        Dim PortID As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.Insert(PortID, "Miscellaneous Symbols\dwg", "00148Circle.dwg", "Port", "", "?", "0,0"))
        Call New HyDrawCAD_PortList.PortList().CreatePortList()
        Assert.Empty(System.Windows.Forms.Application.OpenForms.OfType(Of HyDrawCAD_PortList.FPortList))
    End Sub

    ''' <summary>
    ''' Only the ports are listed, by item ID as numbers count; ports equal in every column make one row
    ''' when identical ones are joined, but not where a column is blank in both.
    ''' </summary>
    <Fact>
    Public Sub PortsAreListedByItemIDAndIdenticalOnesJoined()
        Dim list As HyDrawCAD_PortList.FPortList = OpenList(NewDrawing(), False, {"P10", "SAE", "1/2", "20"}, {"P2", "BSPP", "3/8", "10"}, {"P3", "SAE", "1/2", "20"})
        Dim listed() As String = Rows(list)
        list.Close()
        Assert.Equal({"P2|BSPP|3/8|10", "P3|SAE|1/2|20", "P10|SAE|1/2|20"}, listed)
        list = OpenList(NewDrawing(), True, {"P10", "SAE", "1/2", "20"}, {"P2", "BSPP", "3/8", "10"}, {"P3", "SAE", "1/2", "20"}, {"P4", "BSPP", "3/8", ""}, {"P5", "BSPP", "3/8", ""})
        listed = Rows(list)
        list.Close()
        Assert.Equal({"P2|BSPP|3/8|10", "P4|BSPP|3/8|", "P5|BSPP|3/8|", "P10, P3|SAE|1/2|20"}, listed)
    End Sub

    ''' <summary>
    ''' A second format of the user's, in capitals, picked after going back from the list made in the default
    ''' one: the list takes its headings from the format picked.
    ''' </summary>
    <Fact>
    Public Sub TheFormatPickedGivesTheHeadings()
        Dim Lists As String = New HyDrawCAD2021_Utility.CUtility().ListsSettingsFile
        Dim Saved As String = File.ReadAllText(Lists)
        Dim Standard As String = Text.RegularExpressions.Regex.Match(Saved, "<List ListName=""PortsList"".*?(<Format .*?</Format>)", Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value
        File.WriteAllText(Lists, Saved.Replace(Standard, Standard & Text.RegularExpressions.Regex.Replace(Standard, " UpperCase=""\w+""", "").Replace("Name=""Standard""", "Name=""Capitals"" UpperCase=""true""")))
        Try
            Dim list As HyDrawCAD_PortList.FPortList = OpenList(NewDrawing(), False, {"P1", "SAE", "1/2", "20"})
            Dim grid As DataGridView = P014_HyDrawCADHoseList.Find(Of DataGridView)(list, "DataGridPortList")
            Assert.Equal("Port Type", grid.Columns(1).HeaderText)
            P014_HyDrawCADHoseList.Find(Of Button)(list, "ButtBack").PerformClick()
            P014_HyDrawCADHoseList.Find(Of ComboBox)(list, "cmbFormats").SelectedItem = "Capitals"
            P014_HyDrawCADHoseList.Find(Of Button)(list, "ButtNext").PerformClick()
            Dim Headings() As String = grid.Columns.Cast(Of DataGridViewColumn).Take(4).Select(Function(c) c.HeaderText).ToArray()
            list.Close()
            Assert.Equal({"ITEM", "PORT TYPE", "SIZE", "FLOW(GPM)"}, Headings)
        Finally
            File.WriteAllText(Lists, Saved)
        End Try
    End Sub

    <Fact>
    Public Sub ListIsInsertedAsATableAtThePickedCorner()
        Dim doc As Document = NewDrawing()
        Dim list As HyDrawCAD_PortList.FPortList = OpenList(doc, False, {"P1", "SAE", "1/2", "20"}, {"P2", "BSPP", "3/8", "10"})
        HostIO.In = New StringReader("100,50" & vbLf & "300,0" & vbLf)
        P014_HyDrawCADHoseList.Find(Of Button)(list, "ButtInsert").PerformClick()
        Dim table As DatabaseServices.Table = Assert.Single(P014_HyDrawCADHoseList.Tables(doc))
        Assert.Equal(New Point3d(100, 50, 0), table.Position)
        Assert.Equal({"Item", "Port Type", "Size", "Flow(gpm)"}, Enumerable.Range(0, 4).Select(Function(c) table.Cells(0, c).TextString))
        Assert.Equal({"P1", "SAE", "1/2", "20"}, Enumerable.Range(0, 4).Select(Function(c) table.Cells(1, c).TextString))
        Assert.Equal("P2", table.Cells(2, 0).TextString)
    End Sub

    <Fact>
    Public Sub ListIsExportedToExcelWithItsHeading()
        Dim list As HyDrawCAD_PortList.FPortList = OpenList(NewDrawing(), False, {"P1", "SAE", "1/2", "20"})
        Dim xlsx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        P011_PeldeZo.AnswerSaveDialog(xlsx)
        P014_HyDrawCADHoseList.Find(Of Button)(list, "ButtExporttoExcel").PerformClick()
        list.Close()
        Using p As New ExcelPackage(New FileInfo(xlsx))
            Dim sheet As ExcelWorksheet = p.Workbook.Worksheets(1)
            Assert.Equal({"Item", "Port Type", "Size", "Flow(gpm)"}, Enumerable.Range(1, 4).Select(Function(c) sheet.Cells(1, c).Text))
            Assert.True(sheet.Cells(1, 1).Style.Font.Bold)
            Assert.Equal({"P1", "SAE", "1/2", "20"}, Enumerable.Range(1, 4).Select(Function(c) sheet.Cells(2, c).Text))
            Assert.Equal(2, sheet.Dimension.End.Row)
        End Using
        File.Delete(xlsx)
    End Sub

End Class
