Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol
Imports OfficeOpenXml
Imports DatabaseServices = Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' The solenoid actuation chart (028), started as 004's SolenoidList command starts it (behind the
''' licence check, which refuses here): the solenoid functions of the selected symbols as rows, their
''' solenoid IDs as on/off columns, inserted as a table, exported to Excel, a function renamed.
''' </summary>
Public Class P028_BrasaNo
    Implements IClassFixture(Of DataServiceFixture)

    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
    End Sub

    ''' <summary>
    ''' The library's 4/3 valve (solenoids Y1 and Y2, no functions) inserted with this item ID as the
    ''' insert's callers insert it, its solenoids' IDs and functions then typed as 004's SolenoidInfo
    ''' writes them past its check: an ID attribute's text, a function attribute's text and its list of
    ''' functions (one a line) in its XData. Solenoids not given keep the library's.
    ''' </summary>
    Private Shared Function NewValve(ByVal doc As Document, ByVal ItemID As String, ByVal ParamArray Solenoids()() As String) As ObjectId
        Dim id As ObjectId
        P015_HyDrawCADInsertSymbol.WithoutNumbering(doc, Sub() Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(id, ItemID, "0,0")))
        Using t As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim br As BlockReference = t.GetObject(id, OpenMode.ForRead)
            For Each aid As ObjectId In br.AttributeCollection
                Dim att As AttributeReference = t.GetObject(aid, OpenMode.ForWrite)
                For i As Integer = 1 To Solenoids.Length
                    If att.Tag.ToUpperInvariant = "SOLENOID" & i & "ID" Then att.TextString = Solenoids(i - 1)(0)
                    If att.Tag.ToUpperInvariant = "SOLENOID" & i & "FUNCTION" Then
                        att.TextString = Solenoids(i - 1)(1).Replace(vbCrLf, " ")
                        att.XData = New ResultBuffer(New TypedValue(1001, att.Tag), New TypedValue(1000, Solenoids(i - 1)(1)))
                    End If
                Next
            Next
            t.Commit()
        End Using
        Return id
    End Function

    ''' <summary>
    ''' V1 (Y1: Extend and Clamp, Y2: Retract) and V2 (Y3: Extend, Y4 with no function), or the symbols
    ''' given, charted as ActuationChart charts them once the licence is granted.
    ''' </summary>
    Private Shared Function OpenChart(ByVal doc As Document, ByVal UseItemID As Boolean, ByVal ParamArray ids() As ObjectId) As BrasaNo.FActuationChart
        If ids.Length = 0 Then ids = {NewValve(doc, "V1", {"Y1", "Extend" & vbCrLf & "Clamp"}, {"Y2", "Retract"}), NewValve(doc, "V2", {"Y3", "Extend"}, {"Y4", ""})}
        BrasaNo.FActuationChart.SetResourceManager(New RenneRo.ResManager)
        Dim chart As BrasaNo.FActuationChart = BrasaNo.FActuationChart.GetInstance(New ObjectIdCollection(ids), UseItemID)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(chart)
        Return chart
    End Function

    ''' <summary>The grid: the headings, then each row's function and on/off marks ("x" or "-").</summary>
    Private Shared Function Chart(ByVal form As BrasaNo.FActuationChart) As String()
        Dim grid As DataGridView = P014_HyDrawCADHoseList.Find(Of DataGridView)(form, "DataGridSolenoidList")
        Dim lines As New List(Of String) From {String.Join("|", grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))}
        For Each r As DataGridViewRow In grid.Rows
            lines.Add(r.Cells(0).Value & "|" & String.Join("|", r.Cells.Cast(Of DataGridViewCell).Skip(1).Select(Function(c) If(c.Value Is Nothing, "-", "x"))))
        Next
        Return lines.ToArray()
    End Function

    ''' <summary>Answers the next message box with OK, keeping its text.</summary>
    Private Shared Function AnswerMessage() As List(Of String)
        Dim seen As New List(Of String)
        Dim tm As New Timer() With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
                                    If f.GetType().Name = "MessageBoxForm" Then
                                        tm.Stop()
                                        seen.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                        f.Close()
                                    End If
                                Next
                            End Sub
        tm.Start()
        Return seen
    End Function

    ''' <summary>Renames a function in the functions dialog that the chart's Update Function button opens.</summary>
    Private Shared Sub RenameFunction(ByVal form As BrasaNo.FActuationChart, ByVal oldName As String, ByVal newName As String)
        Dim tm As New Timer() With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                Dim f As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = "UpdateFunctions" AndAlso x.Visible)
                                If f Is Nothing Then Return
                                tm.Stop()
                                Dim lb As ListBox = P014_HyDrawCADHoseList.Find(Of ListBox)(f, "LbFunctions")
                                lb.SelectedIndex = lb.Items.Cast(Of Object).ToList().FindIndex(Function(o) o.ToString() = oldName)
                                P014_HyDrawCADHoseList.Find(Of TextBox)(f, "TxtfuncName").Text = newName
                                P014_HyDrawCADHoseList.Find(Of Button)(f, "ButtModifyFunc").PerformClick()
                                P014_HyDrawCADHoseList.Find(Of Button)(f, "ButtOK").PerformClick()
                            End Sub
        tm.Start()
        P014_HyDrawCADHoseList.Find(Of Button)(form, "BtnUpdateFunction").PerformClick()
    End Sub

    <Fact>
    Public Sub SolenoidListIsRefusedWithoutALicence()
        NewValve(NewDrawing(), "V1", {"Y1", "Extend"})
        Call New BrasaNo.ActuationChart().SolenoidActuationChart()
        Assert.Empty(System.Windows.Forms.Application.OpenForms.OfType(Of BrasaNo.FActuationChart).Where(Function(f) Not f.IsDisposed))
    End Sub

    ''' <summary>
    ''' One row a function, sorted; a function of several solenoids is one row marked under each.
    ''' </summary>
    <Fact>
    Public Sub FunctionsAreChartedAgainstTheirSolenoids()
        Dim form As BrasaNo.FActuationChart = OpenChart(NewDrawing(), False)
        Dim rows() As String = Chart(form)
        form.Close()
        Assert.Equal({"Function|Y1|Y2|Y3|Y4", "Clamp|x|-|-|-", "Extend|x|-|x|-", "Retract|-|x|-|-"}, rows)
        ' A stored list that ends with a line break.
        Dim doc As Document = NewDrawing()
        form = OpenChart(doc, False, NewValve(doc, "V1", {"Y1", "Retract" & vbCrLf}, {"Y2", "Extend"}))
        rows = Chart(form)
        form.Close()
        Assert.Contains("Extend|-|x", rows)
        Assert.Contains("Retract|x|-", rows)
    End Sub

    ''' <summary>
    ''' The same solenoid ID on two symbols ends the chart with a message, unless the item IDs are put
    ''' before the solenoid IDs.
    ''' </summary>
    <Fact>
    Public Sub SameSolenoidIDOnTwoSymbolsIsRefusedUnlessItemIDsTellThemApart()
        Dim doc As Document = NewDrawing()
        Dim ids() As ObjectId = {NewValve(doc, "V1", {"Y1", "Extend"}), NewValve(doc, "V2", {"Y1", "Retract"})}
        Dim seen As List(Of String) = AnswerMessage()
        OpenChart(doc, False, ids)
        Assert.Equal({"One or more solenoid ID is not unique"}, seen)
        Assert.All(System.Windows.Forms.Application.OpenForms.OfType(Of BrasaNo.FActuationChart), Sub(f) Assert.True(f.IsDisposed))
        Dim form As BrasaNo.FActuationChart = OpenChart(doc, True, ids)
        Dim rows() As String = Chart(form)
        form.Close()
        Assert.Equal({"Function|V1-Y1|V1-Y2|V2-Y1|V2-Y2", "Extend|x|-|-|-", "Retract|-|-|x|-"}, rows)
        ' Solenoid IDs that are letters of the attribute's tag.
        form = OpenChart(doc, True, NewValve(doc, "V3", {"D", "Lift"}, {"S", "Lower"}))
        rows = Chart(form)
        form.Close()
        Assert.Equal({"Function|V3-D|V3-S", "Lift|x|-", "Lower|-|x"}, rows)
    End Sub

    ''' <summary>
    ''' The chart drawn from the picked corner: the headings, the functions, and in each solenoid's
    ''' column the on or the off mark (the blocks of Fill.dwg and NotFill.dwg).
    ''' </summary>
    <Fact>
    Public Sub ChartIsInsertedAsATableWithOnAndOffMarks()
        Dim doc As Document = NewDrawing()
        Dim form As BrasaNo.FActuationChart = OpenChart(doc, False)
        HostIO.In = New StringReader("100,50" & vbLf & "300,0" & vbLf)
        HostIO.Out = New StringWriter()
        P014_HyDrawCADHoseList.Find(Of Button)(form, "ButtInsert").PerformClick()
        Dim table As DatabaseServices.Table = Assert.Single(P014_HyDrawCADHoseList.Tables(doc))
        Assert.Equal(New Point3d(100, 50, 0), table.Position)
        Assert.Equal({"Function", "Y1", "Y2", "Y3", "Y4"}, Enumerable.Range(0, 5).Select(Function(c) table.Cells(0, c).TextString))
        Assert.Equal({"Clamp", "Extend", "Retract"}, Enumerable.Range(1, 3).Select(Function(r) table.Cells(r, 0).TextString))
        Dim mark = Function(r As Integer, c As Integer) CType(table.Cells(r, c).Contents(0).BlockTableRecordId.GetObject(OpenMode.ForRead), BlockTableRecord).Name
        Assert.Equal({"SolEnergized", "SolDeEnergized", "SolEnergized"}, {mark(2, 1), mark(2, 2), mark(2, 3)})
        Assert.False(table.Cells(2, 1).Contents(0).IsAutoScale)
    End Sub

    ''' <summary>A list settings file that cannot be read ends the chart with the message.</summary>
    <Fact>
    Public Sub UnreadableListSettingsEndTheChartWithAMessage()
        Dim Lists As String = New HyDrawCAD2021_Utility.CUtility().ListsSettingsFile
        Dim Saved As String = File.ReadAllText(Lists)
        File.WriteAllText(Lists, Saved.Substring(0, Saved.Length \ 2))
        Try
            Dim seen As List(Of String) = AnswerMessage()
            OpenChart(NewDrawing(), False)
            Assert.Equal({"No actuation list format exists create a parts list format and try again"}, seen)
            Assert.All(System.Windows.Forms.Application.OpenForms.OfType(Of BrasaNo.FActuationChart), Sub(f) Assert.True(f.IsDisposed))
        Finally
            File.WriteAllText(Lists, Saved)
        End Try
    End Sub

    <Fact>
    Public Sub ChartIsExportedToExcelAsOnAndOff()
        Dim form As BrasaNo.FActuationChart = OpenChart(NewDrawing(), False)
        Dim xlsx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        P011_PeldeZo.AnswerSaveDialog(xlsx)
        P014_HyDrawCADHoseList.Find(Of Button)(form, "ButtExporttoExcel").PerformClick()
        form.Close()
        Using p As New ExcelPackage(New FileInfo(xlsx))
            Dim sheet As ExcelWorksheet = p.Workbook.Worksheets(1)
            Assert.Equal({"Function", "Y1", "Y2", "Y3", "Y4"}, Enumerable.Range(1, 5).Select(Function(c) sheet.Cells(1, c).Text))
            Assert.True(sheet.Cells(1, 1).Style.Font.Bold)
            Assert.Equal({"Extend", "ON", "OFF", "ON", "OFF"}, Enumerable.Range(1, 5).Select(Function(c) sheet.Cells(3, c).Text))
            Assert.Equal(4, sheet.Dimension.End.Row)
        End Using
        File.Delete(xlsx)
    End Sub

    ''' <summary>
    ''' A function renamed in the functions dialog is renamed in every symbol that has it (its stored
    ''' list and its text) and in the chart.
    ''' </summary>
    <Fact>
    Public Sub RenamedFunctionIsRenamedInTheSymbolsAndTheChart()
        Dim doc As Document = NewDrawing()
        Dim v1 As ObjectId = NewValve(doc, "V1", {"Y1", "Extend" & vbCrLf & "Clamp"}, {"Y2", "Retract"})
        Dim v2 As ObjectId = NewValve(doc, "V2", {"Y3", "Extend"}, {"Y4", ""})
        Dim form As BrasaNo.FActuationChart = OpenChart(doc, False, v1, v2)
        RenameFunction(form, "Extend", "Lift Up")
        Dim rows() As String = Chart(form)
        form.Close()
        Assert.Equal("Lift Up|x|-|x|-", rows(2))
        Using t As Transaction = doc.Database.TransactionManager.StartTransaction()
            For Each v As ObjectId In {v1, v2}
                Dim func As AttributeReference = CType(t.GetObject(v, OpenMode.ForRead), BlockReference).AttributeCollection.Cast(Of ObjectId).
                    Select(Function(a) CType(t.GetObject(a, OpenMode.ForRead), AttributeReference)).First(Function(a) a.Tag.EndsWith("FUNCTION"))
                Assert.StartsWith("Lift Up", func.TextString)
                Assert.StartsWith("Lift Up", CStr(func.GetXDataForApplication(func.Tag).AsArray()(1).Value))
            Next
        End Using
        Assert.Equal("Lift Up" & vbCrLf & "Clamp", CStr(CType(v1.GetObject(OpenMode.ForRead), BlockReference).AttributeCollection.Cast(Of ObjectId).
            Select(Function(a) CType(a.GetObject(OpenMode.ForRead), AttributeReference)).First(Function(a) a.Tag = "SOLENOIDY1FUNCTION").GetXDataForApplication("SOLENOIDY1FUNCTION").AsArray()(1).Value))
    End Sub

    ''' <summary>
    ''' Rows put in natural order on load ("Step9" before "Step10") and a row moved down keep their
    ''' functions: a renamed function is renamed in its own row.
    ''' </summary>
    <Fact>
    Public Sub RenamedFunctionKeepsItsRowAfterTheSortAndAMove()
        Dim doc As Document = NewDrawing()
        Dim form As BrasaNo.FActuationChart = OpenChart(doc, False, NewValve(doc, "V1", {"Y1", "Step10" & vbCrLf & "Clamp"}, {"Y2", "Step9"}))
        Dim grid As DataGridView = P014_HyDrawCADHoseList.Find(Of DataGridView)(form, "DataGridSolenoidList")
        grid.ClearSelection()
        grid.Rows(0).Selected = True
        P014_HyDrawCADHoseList.Find(Of Button)(form, "ButnMoveDown").PerformClick()
        RenameFunction(form, "Step9", "Lift")
        Dim rows() As String = Chart(form)
        form.Close()
        Assert.Equal({"Function|Y1|Y2", "Lift|-|x", "Clamp|x|-", "Step10|x|-"}, rows)
    End Sub

End Class
