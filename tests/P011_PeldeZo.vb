' Tests the design note list form by driving its controls directly. OpenList builds three tagged
' symbols, gives two of them notes and shows the list modelessly, so the test keeps running while
' the form stays open. Find looks controls up by name. AnswerSaveDialog arms a polling timer that
' fills in and confirms the file dialog, so it must be called before the click that opens that
' dialog. The tests that rewrite the shared lists settings file restore it in Finally, while
' P017's CloseMessages collects any message boxes shown.
Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol
Imports OfficeOpenXml
Imports DatabaseServices = Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' The design note list (011): started as 004's DesignNoteList command starts it (behind its licence
''' check, which refuses here), the notes of the selected symbols listed, exported to Excel and inserted
''' as a table.
''' </summary>
Public Class P011_PeldeZo

    ''' <summary>
    ''' Three symbols, two with notes; the list of all three opened as DesignNoteList opens it once the
    ''' licence is granted.
    ''' </summary>
    Private Shared Function OpenList(ByVal doc As Document) As PeldeZo.FDesignNoteList
        ' Item IDs are created out of order (V10 first) so the list's ordering can be told apart
        ' from creation order.
        Dim ids() As ObjectId = P010_ValnoNex.NewSymbols(doc, "V10", "V2", "V3")
        Dim svc As New SymbolProperty(doc)
        ' Only ids(0) (V10) and ids(1) (V2) get notes; V3 has none, and the tests expect only two
        ' rows.
        svc.SaveDesignNote(ids(0), "Check pressure")
        svc.SaveDesignNote(ids(1), "Bleed air")
        PeldeZo.FDesignNoteList.SetResourceManager(New RenneRo.ResManager)
        Dim list As PeldeZo.FDesignNoteList = PeldeZo.FDesignNoteList.GetInstance(New ObjectIdCollection(ids))
        ' Modeless, so this call returns with the form still open and its buttons can be clicked
        ' from the test.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(list)
        Return list
    End Function

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal Name As String) As T
        ' The search covers nested containers, and the first match is taken. No match throws on
        ' index 0, and a control of another type fails the cast.
        Return CType(parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>Answers the save (or open) dialog when it opens: the file name typed, Save (or Open) clicked.</summary>
    Friend Shared Sub AnswerSaveDialog(ByVal FileName As String, Optional ByVal Caption As String = "Save")
        ' A Forms timer ticks on the UI thread, so it keeps firing inside the modal loop of the
        ' dialog that a PerformClick blocks on.
        Dim tm As New Timer() With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In System.Windows.Forms.Application.OpenForms
                                    ' The dialog is recognised only by its type name and
                                    ' visibility. The timer stops before anything else so that a
                                    ' later tick cannot answer twice.
                                    If f.GetType().Name = "DialogForm" AndAlso f.Visible Then
                                        tm.Stop()
                                        Dim all As New List(Of Control)
                                        ' Collects every control depth-first, each parent before
                                        ' its children.
                                        Dim walk As Action(Of Control) = Sub(c)
                                                                             all.Add(c)
                                                                             For Each child As Control In c.Controls
                                                                                 walk(child)
                                                                             Next
                                                                         End Sub
                                        walk(f)
                                        ' The exact ComboBox type with an editable drop-down is
                                        ' taken as the file name box. First throws if none exists.
                                        all.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
                                        ' Mnemonic ampersands are stripped, so a caption of
                                        ' "&Save" matches "Save".
                                        all.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = Caption).PerformClick()
                                        Return
                                    End If
                                Next
                            End Sub
        ' There is no timeout. The timer keeps polling until a matching dialog is visible.
        tm.Start()
    End Sub

    <Fact>
    Public Sub ListCommandIsRefusedWithoutALicence()
        P010_ValnoNex.NewSymbols(NewDrawing(), "V1")
        Call New PeldeZo.DesignNoteList().DesignNoteList()
        ' The refused command must leave no list form open.
        Assert.Empty(System.Windows.Forms.Application.OpenForms.OfType(Of PeldeZo.FDesignNoteList))
    End Sub

    <Fact>
    Public Sub NotesAreListedByItemIDAndExportedWithTheirHeader()
        Dim list As PeldeZo.FDesignNoteList = OpenList(NewDrawing())
        Dim grid As DataGridView = Find(Of DataGridView)(list, "DesinNoteDataGridView")
        ' V3 has no note; V2 sorts before V10.
        Assert.Equal(2, grid.RowCount)
        Assert.Equal("V2", grid.Rows(0).Cells(0).Value)
        ' Row 1 is V10, whose note is "Check pressure". The cell is read by column name.
        Assert.Equal("Check pressure", grid.Rows(1).Cells("DesignNote").Value)

        ' A GUID in "N" format gives a unique temp file name with no hyphens.
        Dim xlsx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        AnswerSaveDialog(xlsx)
        Find(Of Button)(list, "cmdExport").PerformClick()
        list.Close()
        Using p As New ExcelPackage(New FileInfo(xlsx))
            Dim sheet As ExcelWorksheet = p.Workbook.Worksheets(1)
            Assert.Equal({"Item", "Note"}, {sheet.Cells(1, 1).Text, sheet.Cells(1, 2).Text})
            Assert.True(sheet.Cells(1, 1).Style.Font.Bold)
            Assert.Equal({"V2", "Bleed air", "V10", "Check pressure"}, {sheet.Cells(2, 1).Text, sheet.Cells(2, 2).Text, sheet.Cells(3, 1).Text, sheet.Cells(3, 2).Text})
            ' The last row is 3: the header plus two notes, with no row for V3.
            Assert.Equal(3, sheet.Dimension.End.Row)
        End Using
        File.Delete(xlsx)
    End Sub

    ''' <summary>
    ''' A format of the user's with a column that no note fills: a note is moved down and the list exported,
    ''' that column left empty.
    ''' </summary>
    <Fact>
    Public Sub AColumnThatNoNoteFillsIsMovedAndExportedEmpty()
        Dim Lists As String = New HyDrawCAD2021_Utility.CUtility().ListsSettingsFile
        Dim Saved As String = File.ReadAllText(Lists)
        ' $0 keeps the matched DesignNote column, and the new Model column (ModelCode) is appended
        ' right after it.
        File.WriteAllText(Lists, Text.RegularExpressions.Regex.Replace(Saved, "<Column [^>]*InternalName=""DesignNote""[^>]*/>", "$0<Column Name=""Model"" InternalName=""ModelCode"" ColAlignment=""Left"" ColWidthIN=""1"" ColWidthMM=""25"" />"))
        Dim messages As New List(Of String)
        Dim closer As Timer = P017_SelsaRen.CloseMessages(messages)
        Dim xlsx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        Dim list As PeldeZo.FDesignNoteList = OpenList(NewDrawing())
        Try
            Find(Of DataGridView)(list, "DesinNoteDataGridView").Rows(0).Selected = True
            Find(Of Button)(list, "ButtDown").PerformClick()
            AnswerSaveDialog(xlsx)
            Find(Of Button)(list, "cmdExport").PerformClick()
        Finally
            list.Close()
            closer.Stop()
            File.WriteAllText(Lists, Saved)
        End Try
        ' No message box may appear during the move or the export.
        Assert.Empty(messages)
        Using p As New ExcelPackage(New FileInfo(xlsx))
            Dim sheet As ExcelWorksheet = p.Workbook.Worksheets(1)
            ' The header of the added third column is present, but its cell on the data row stays
            ' empty.
            Assert.Equal({"Model", "V10", "Check pressure", ""}, {sheet.Cells(1, 3).Text, sheet.Cells(2, 1).Text, sheet.Cells(2, 2).Text, sheet.Cells(2, 3).Text})
        End Using
        File.Delete(xlsx)
    End Sub

    ''' <summary>Up clicked as the list opens, before a row is picked, moves nothing.</summary>
    <Fact>
    Public Sub UpBeforeARowIsPickedMovesNothing()
        Dim list As PeldeZo.FDesignNoteList = OpenList(NewDrawing())
        Dim grid As DataGridView = Find(Of DataGridView)(list, "DesinNoteDataGridView")
        ' Clicked before any row is selected, Up must leave V2 above V10.
        Find(Of Button)(list, "ButtUp").PerformClick()
        Assert.Equal({"V2", "V10"}, {grid.Rows(0).Cells(0).Value, grid.Rows(1).Cells(0).Value})
        list.Close()
    End Sub

    <Fact>
    Public Sub InsertPlacesTheListAsATableAtThePickedCorner()
        Dim doc As Document = NewDrawing()
        Dim list As PeldeZo.FDesignNoteList = OpenList(doc)
        ' Each line answers one prompt in turn. The first point becomes the table's position.
        HostIO.In = New StringReader("100,50" & vbLf & "160,0" & vbLf)
        Find(Of Button)(list, "ButtInsert").PerformClick()
        Dim tables As List(Of DatabaseServices.Table) = CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).
            Select(Function(id) TryCast(id.GetObject(OpenMode.ForRead), DatabaseServices.Table)).Where(Function(t) t IsNot Nothing).ToList()
        Assert.Single(tables)
        Assert.Equal(New Point3d(100, 50, 0), tables(0).Position)
        ' Row 0 holds the heading "Item", followed by the notes in list order.
        Assert.Equal({"Item", "V2", "V10"}, Enumerable.Range(0, 3).Select(Function(r) tables(0).Cells(r, 0).TextString))
        Assert.Equal("Bleed air", tables(0).Cells(1, 1).TextString)
    End Sub

    ''' <summary>A lists settings file with no design note list: the list shows its message and stops there.</summary>
    <Fact>
    Public Sub ASettingsFileWithNoDesignNoteListIsTold()
        Dim Lists As String = New HyDrawCAD2021_Utility.CUtility().ListsSettingsFile
        Dim Saved As String = File.ReadAllText(Lists)
        ' Singleline lets .*? cross line breaks. Being lazy, it removes only up to the first
        ' closing </List>.
        File.WriteAllText(Lists, Text.RegularExpressions.Regex.Replace(Saved, "<List ListName=""DesignNote"".*?</List>", "", Text.RegularExpressions.RegexOptions.Singleline))
        Dim messages As New List(Of String)
        Dim closer As Timer = P017_SelsaRen.CloseMessages(messages)
        Try
            ' Disposing the form here stands in for closing it. Only the message matters.
            OpenList(NewDrawing()).Dispose()
        Finally
            closer.Stop()
            File.WriteAllText(Lists, Saved)
        End Try
        ' Exactly one message, the notice of the missing list, is expected.
        Assert.Single(messages)
    End Sub

End Class
