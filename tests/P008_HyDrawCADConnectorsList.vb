Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_ConnectorsList
Imports HyDrawCAD_InsertSymbol
Imports OfficeOpenXml

''' <summary>
''' The connector list (008), started as 004's ConnectorList command starts it (behind its licence check,
''' which refuses here): the selected pipe and tube lines listed from port to port, edited and written back,
''' exported to Excel and inserted as a table.
''' </summary>
Public Class P008_HyDrawCADConnectorsList
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>The objects manager, which keeps the drawing's system up to date, as the host loads it.</summary>
    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
    End Sub

    ''' <summary>
    ''' A connection line along the points as the connection code keeps one: its XData and its component
    ''' XML with the connection type, the line ID (ItemID) and no nominal size yet.
    ''' </summary>
    Private Shared Function AddLine(ByVal doc As Document, ByVal ConnectionType As String, ByVal LineID As String, ParamArray Points() As Point2d) As ObjectId
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim line As New Polyline
            For Each p As Point2d In Points
                line.AddVertexAt(line.NumberOfVertices, p, 0, 0, 0)
            Next
            CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(line)
            tr.AddNewlyCreatedDBObject(line, True)
            SymbolProperty.AddXDataToEntity(doc, tr, line, SymbolProperty.GetBufferFromString("<HyDrawConnection/>", "VESTHyDraw"), "VESTHyDraw")
            Dim xml As String = String.Format("<Component><InternalProperties><Property InternalName=""ConnectionType"" Value=""{0}""/><Property InternalName=""ItemID"" Value=""{1}""/></InternalProperties>" &
                                              "<ModelData><Property InternalName=""NominalSize"" DisplayName=""Nominal Size"" Value="""" DataType=""1""/></ModelData><DesignData/></Component>", ConnectionType, LineID)
            SymbolProperty.AddXRecordData(tr, line, SymbolProperty.GetBufferFromString(xml, "VESTHyDraw"))
            tr.Commit()
            Return line.ObjectId
        End Using
    End Function

    ''' <summary>Two valves V1 and V2 (ports A and B) and a pipe L1 from V1's B to V2's A, dog-legged.</summary>
    Private Shared Function Drawing(ByRef doc As Document) As ObjectId
        doc = NewDrawing()
        P007_HyDrawCADCommonFunction.AddSymbol(doc, 0, 0, "Valve", "V1")
        P007_HyDrawCADCommonFunction.AddSymbol(doc, 30, 20, "Valve", "V2")
        Return AddLine(doc, "Pipe", "L1", New Point2d(10, 5), New Point2d(20, 5), New Point2d(20, 25), New Point2d(30, 25))
    End Function

    Private Shared Function OpenList(ByVal ParamArray Lines() As ObjectId) As FConnectorList
        FConnectorList.SetResourceManager(New RenneRo.ResManager)
        Dim list As FConnectorList = FConnectorList.GetInstance(New ObjectIdCollection(Lines))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
        Return list
    End Function

    Private Shared Function Cells(ByVal grid As DataGridView) As String()
        Return grid.Rows(0).Cells.Cast(Of DataGridViewCell).Take(grid.ColumnCount - 1).Select(Function(c) If(CStr(c.Value), "")).ToArray()
    End Function

    <Fact>
    Public Sub TheCommandIsRefusedWithoutALicence()
        Dim doc As Document = Nothing
        Dim LineID As ObjectId = Drawing(doc)
        HostIO.In = New StringReader(LineID.Handle.ToString() & vbLf)
        Call New ConnectorList().CreateConnectorList()
        Assert.Empty(System.Windows.Forms.Application.OpenForms.OfType(Of FConnectorList).Where(Function(f) Not f.IsDisposed))
    End Sub

    <Fact>
    Public Sub PipesAreListedFromPortToPortReversedUpdatedExportedAndInserted()
        Dim doc As Document = Nothing
        Dim LineID As ObjectId = Drawing(doc)
        Dim list As FConnectorList = OpenList(LineID)
        Try
            P003_HyDrawAddNewDisplayFormat.Find(Of Button)(list, "ButtNext").PerformClick()
            Dim grid As DataGridView = P003_HyDrawAddNewDisplayFormat.Find(Of DataGridView)(list, "DataGridConnectorList")
            Assert.Equal({"L1", "V1-B", "V2-A", ""}, Cells(grid))

            ' Reversed: the line runs the other way and its ends swap.
            grid.Rows(0).Selected = True
            P003_HyDrawAddNewDisplayFormat.Find(Of Button)(list, "ButtReverse").PerformClick()
            Assert.Equal({"L1", "V2-A", "V1-B", ""}, Cells(grid))
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Assert.Equal(New Point3d(30, 25, 0), CType(tr.GetObject(LineID, OpenMode.ForRead), Polyline).StartPoint)
            End Using

            ' A size typed into its blank cell is written back to the line once confirmed.
            grid.CurrentCell = grid.Rows(0).Cells(3)
            grid.BeginEdit(True)
            grid.EditingControl.Text = "DN16"
            grid.EndEdit()
            Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive()
            P003_HyDrawAddNewDisplayFormat.Find(Of Button)(list, "BtnUpdate").PerformClick()
            tm.Stop()
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Assert.Equal("DN16", New SymbolProperty(doc).ReadModelProperties(tr.GetObject(LineID, OpenMode.ForRead))("NominalSize").Value)
            End Using

            Dim xlsx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
            P011_PeldeZo.AnswerSaveDialog(xlsx)
            P003_HyDrawAddNewDisplayFormat.Find(Of Button)(list, "ButtExporttoExcel").PerformClick()
            Using p As New ExcelPackage(New FileInfo(xlsx))
                Dim sheet As ExcelWorksheet = p.Workbook.Worksheets(1)
                Assert.Equal({"LINE", "FROM", "TO", "SIZE", "L1", "V2-A", "V1-B", "DN16"}, {1, 2}.SelectMany(Function(r) {1, 2, 3, 4}.Select(Function(c) sheet.Cells(r, c).Text.ToUpperInvariant())))
            End Using

            HostIO.In = New StringReader("100,100" & vbLf & "200,50" & vbLf)
            HostIO.Out = New StringWriter()
            P003_HyDrawAddNewDisplayFormat.Find(Of Button)(list, "ButtInsert").PerformClick()
            Dim drawn As String = Run("LIST")
            Assert.Contains("ACAD_TABLE", drawn)
            Assert.Contains("V2-A", drawn)
        Finally
            If Not list.IsDisposed Then list.Close()
        End Try
    End Sub

    ''' <summary>The Hose option lists the hose lines, by the shipped hose format, and leaves the pipes out.</summary>
    <Fact>
    Public Sub HoseLinesAreListedByTheHoseFormat()
        Dim doc As Document = Nothing
        Dim PipeID As ObjectId = Drawing(doc)
        Dim HoseID As ObjectId = AddLine(doc, "Hose", "H1", New Point2d(10, 5), New Point2d(30, 25))
        Dim list As FConnectorList = OpenList(PipeID, HoseID)
        Try
            P003_HyDrawAddNewDisplayFormat.Find(Of RadioButton)(list, "RbtnHose").Checked = True
            P003_HyDrawAddNewDisplayFormat.Find(Of Button)(list, "ButtNext").PerformClick()
            Dim grid As DataGridView = P003_HyDrawAddNewDisplayFormat.Find(Of DataGridView)(list, "DataGridConnectorList")
            Assert.Equal(1, grid.RowCount)
            Assert.Equal({"H1", "V1-B", "V2-A"}, Cells(grid).Take(3))
        Finally
            If Not list.IsDisposed Then list.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PipesWithoutALineIDAreNamedAndNotListed()
        Dim doc As Document = NewDrawing()
        Dim LineID As ObjectId = AddLine(doc, "Pipe", "", New Point2d(0, 0), New Point2d(10, 0))
        Dim list As FConnectorList = OpenList(LineID)
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive()
        P003_HyDrawAddNewDisplayFormat.Find(Of Button)(list, "ButtNext").PerformClick()
        tm.Stop()
        Assert.Equal({"Line ID is not specified for the selected connectors"}, P003_HyDrawAddNewDisplayFormat.Messages)
        list.Close()
    End Sub

End Class
