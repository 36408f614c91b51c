' Drives the symbol-library editing dialogs and commands of the ZalbeVan assembly against copies
' of shipped library drawings and scratch drawings, then checks the drawings, attributes and
' library records they write. OpenValve and UseLibraryCopy copy shipped files to fresh temporary
' paths, so every write lands in a copy. NewDialog builds the internal forms by reflection after
' installing a resource manager. WhenShown polls the open forms on a timer, so a modal dialog can
' be filled in and closed from inside its own message loop. Prompt answers are queued in HostIO.In
' before a command runs, and results are read back either from the open document (PortNames) or by
' loading the written file into a separate database (Entities).
Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode

''' <summary>
''' The symbol library's editing side (005): symbols and ports added to the library from a selection,
''' a library symbol's ports renamed. The library explorer (outside these parts) and 004's
''' HyDrawLibraryEditSymbolPort start these through CAddSymbol, behind the licence check, which refuses
''' here; the tests start the dialogs as CAddSymbol does once the licence is granted.
''' </summary>
Public Class P005_ZalbeVan
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' xUnit hands in the shared DataServiceFixture; asking for it is enough to have the fixture
    ''' built before these tests run, so nothing is kept from it.
    ''' </summary>
    Public Sub New(ByVal fixture As DataServiceFixture)
    End Sub

    ''' <summary>
    ''' Every copy is taken from this folder beside the test assembly, and UseLibraryCopy cuts this
    ''' exact prefix off each file path to get the part below it.
    ''' </summary>
    Private Shared ReadOnly SymbolLibrary As String = Path.Combine(Path.GetDirectoryName(GetType(P005_ZalbeVan).Assembly.Location), "Symbol Library")

    ''' <summary>A copy of the library's 4/3 valve opened as the drawing being edited.</summary>
    Private Shared Function OpenValve() As Document
        ' A GUID name in the "N" format (32 hex digits, no dashes) gives each call its own file,
        ' so tests and repeated runs never meet; File.Copy would throw if the target already
        ' existed.
        Dim copy As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dwg")
        ' The relative path is written with backslashes and then switched to the platform's
        ' separator, so the same literal resolves where the separator is '/'; on Windows the
        ' Replace changes nothing.
        File.Copy(Path.Combine(SymbolLibrary, "Hydraulic Symbols\Symbols\Valves\Valvesdwg\VALVE_43.dwg".Replace("\", Path.DirectorySeparatorChar)), copy)
        ' The document is returned so the caller can read its model space with PortNames once a
        ' dialog has edited it.
        Return Host.Open(copy)
    End Function

    ''' <summary>The attributes of each PORT reference of model space, by their port name.</summary>
    Private Shared Function PortNames(ByVal doc As Document) As Dictionary(Of String, AttributeReference)
        Dim result As New Dictionary(Of String, AttributeReference)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            ' Walks every entity of the current space; only references to a block named PORT, in
            ' any letter case because of ToUpper, are looked at.
            For Each id As ObjectId In CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                Dim br As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If br IsNot Nothing AndAlso br.Name.ToUpper = "PORT" Then
                    For Each aid As ObjectId In br.AttributeCollection
                        Dim ar As AttributeReference = tr.GetObject(aid, OpenMode.ForRead)
                        ' Keyed by the attribute's text, so a later port with the same name
                        ' replaces an earlier one in the result, and a PORT reference without a
                        ' PORT_NAME attribute adds nothing.
                        If ar.Tag = "PORT_NAME" Then result(ar.TextString) = ar
                    Next
                End If
            Next
            tr.Commit()
        End Using
        Return result
    End Function

    ''' <summary>Runs the action on the dialog of this name once it shows.</summary>
    Private Shared Sub WhenShown(ByVal FormName As String, ByVal Action As Action(Of Form))
        ' A WinForms timer ticks through the UI thread's message loop, so it keeps firing while
        ' ShowModalDialog runs the dialog's own loop; that is how the action reaches a dialog that
        ' blocks the test until it closes. It polls every 100 ms.
        Dim tm As New Timer() With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In System.Windows.Forms.Application.OpenForms
                                    ' A form matches by its Name or by its type's name, so either
                                    ' one can be passed; only a visible form counts, so the action
                                    ' never runs on one still being set up.
                                    If (f.Name = FormName OrElse f.GetType().Name = FormName) AndAlso f.Visible Then
                                        ' Stopped before the action runs, so the action runs at
                                        ' most once even if it closes the dialog or opens another
                                        ' form.
                                        tm.Stop()
                                        Action(f)
                                        Return
                                    End If
                                Next
                            End Sub
        ' Must be started before the caller shows the dialog, because ShowModalDialog does not
        ' return until the dialog has closed.
        tm.Start()
    End Sub

    ''' <summary>Points the settings' symbol library at a copy of the library shipped with the add-in.</summary>
    Private Shared Function UseLibraryCopy() As String
        ' Each call gets its own folder, so a test that writes into the library never changes the
        ' shipped files or another test's copy.
        Dim copy As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        For Each f As String In Directory.GetFiles(SymbolLibrary, "*", SearchOption.AllDirectories)
            ' The remainder after the prefix keeps its leading separator, so for example
            ' "<SymbolLibrary>\Hydraulic Symbols\a.dwg" becomes "<copy>\Hydraulic Symbols\a.dwg".
            ' Only files are enumerated, so empty folders are not recreated.
            Dim target As String = copy & f.Substring(SymbolLibrary.Length)
            ' CreateDirectory builds any missing parent folders and does nothing when the folder
            ' already exists.
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        ' The CUtility instance is dropped at once, so the tests rely on this setter keeping the
        ' path where later library code reads it; the asserts that follow look for written files
        ' under the returned folder.
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        oUtility.SymbolLibraryPath = copy
        Return copy
    End Function

    ''' <summary>A dialog of 005 that only CAddSymbol creates (once the licence is granted), created as it does.</summary>
    Private Shared Function NewDialog(ByVal TypeName As String, ParamArray Arguments() As Object) As Form
        ' The dialog types are looked up by name in the assembly that holds CAddSymbol; a wrong
        ' name gives Nothing here and the next line fails.
        Dim t As Type = GetType(ZalbeVan.CAddSymbol).Assembly.GetType("ZalbeVan." & TypeName)
        ' SetResourceManager is shared (invoked with no target) and is called before the
        ' constructor, the same order every dialog in these tests follows.
        t.GetMethod("SetResourceManager").Invoke(Nothing, {New RenneRo.ResManager})
        ' Activator picks the constructor that matches the argument types: FAddSymbol is built
        ' with ("", False), and the editors with no arguments.
        Return CType(Activator.CreateInstance(t, Arguments), Form)
    End Function

    ''' <summary>
    ''' Reads a written drawing into a separate Database that never becomes a document, so the
    ''' active document stays what the test opened; the entities of its current space are returned
    ''' only for the asserts to read.
    ''' </summary>
    Private Shared Function Entities(ByVal FileName As String) As List(Of Entity)
        Dim db As New Database(False, True)
        ' Opened with shared access, with code-page conversion allowed and an empty password.
        db.ReadDwgFile(FileName, FileOpenMode.OpenForReadAndAllShare, True, "")
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
        End Using
    End Function

    ''' <summary>A line from (10,10) to (20,10) and a circle about (15,15).</summary>
    Private Shared Sub AddGeometry(ByVal doc As Document)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite)
            ' The line runs from (10,10) to (20,10) and the circle has radius 2 about (15,15).
            ' Picked with base point 15,10, the port drawing expects the line to start at (-5,0)
            ' and the circle's centre at (0,5), both moved by minus the picked point; with base
            ' point 10,10 the library symbol's line starts at (0,0).
            Dim ln As New Line(New Point3d(10, 10, 0), New Point3d(20, 10, 0))
            ms.AppendEntity(ln)
            tr.AddNewlyCreatedDBObject(ln, True)
            Dim c As New Circle(New Point3d(15, 15, 0), Vector3d.ZAxis, 2)
            ms.AppendEntity(c)
            tr.AddNewlyCreatedDBObject(c, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>A port block named PORT with its name "P", inserted at (10,10) at the given scale.</summary>
    Private Shared Sub AddPort(ByVal doc As Document, ByVal Scale As Double)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            ' BlockTable.Add throws if a PORT block already exists, so AddPort is called at most
            ' once per drawing.
            Dim port As New BlockTableRecord() With {.Name = "PORT"}
            Dim portID As ObjectId = CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable).Add(port)
            tr.AddNewlyCreatedDBObject(port, True)
            ' Inside the block, the PORT_NAME definition sits one unit above the block's origin
            ' and is one unit high.
            Dim ad As New AttributeDefinition() With {.Tag = "PORT_NAME", .Position = New Point3d(0, 1, 0), .Height = 1}
            port.AppendEntity(ad)
            tr.AddNewlyCreatedDBObject(ad, True)
            ' A uniform scale; APortSymbolDrawnAtAScaleIsStoredAtFullSize passes 4, and the others
            ' pass 1.
            Dim br As New BlockReference(New Point3d(10, 10, 0), portID) With {.ScaleFactors = New Scale3d(Scale)}
            CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
            Dim ar As New AttributeReference()
            ' Copies the definition's properties through the reference's BlockTransform. At scale
            ' 4 the definition's (0,1) lands at 10+0, 10+4 = (10,14), and its height becomes 4.
            ar.SetAttributeFromBlock(ad, br.BlockTransform)
            ar.TextString = "P"
            ' The attribute is appended only after the reference has been added to model space,
            ' the order the API expects.
            br.AttributeCollection.AppendAttribute(ar)
            tr.AddNewlyCreatedDBObject(ar, True)
            tr.Commit()
        End Using
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal Name As String) As T
        ' Controls.Find with True searches every nested control. Index 0 throws when nothing
        ' matches, so a renamed control fails the test right here; CType throws if the control is
        ' of another type.
        Return CType(parent.Controls.Find(Name, True)(0), T)
    End Function

    <Fact>
    Public Sub TheLibraryCommandsAreRefusedWithoutALicence()
        Dim doc As Document = NewDrawing()
        ' Empty input, so any prompt a refused command might still issue ends at once instead of
        ' waiting.
        HostIO.In = New StringReader("")
        Dim output As New StringWriter()
        HostIO.Out = output
        Dim oAddSymbol As New ZalbeVan.CAddSymbol()
        ' As 004's HyDrawLibraryEditSymbolPort and the library explorer start them.
        oAddSymbol.EditLibraryPort(False)
        oAddSymbol.AddSymbol("", False)
        oAddSymbol.EditSymbol("VALVE_43.gif", "VALVE_43.dwg")
        oAddSymbol.EditSubSystem("Unit.gif", "Unit.dwg")
        Call New ZalbeVan.ExternalPort().EditPortSymbol("Port.gif", "Port.dwg")
        ' None of the forms that are open comes from the ZalbeVan assembly: no dialog was started.
        Assert.Empty(System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Assembly Is GetType(ZalbeVan.CAddSymbol).Assembly))
        ' No "Select" prompt reached the output, so no selection was asked for.
        Assert.DoesNotContain("Select", output.ToString())
        ' The active document is the same one, so no symbol drawing was opened.
        Assert.Same(doc, Core.Application.DocumentManager.MdiActiveDocument)
    End Sub

    <Fact>
    Public Sub PortsOfTheSymbolBeingEditedAreRenamedWithTheirOtherNames()
        Dim doc As Document = OpenValve()
        Dim shown As New List(Of String)
        ' Registered before ShowModalDialog, which blocks until the dialog closes.
        WhenShown("LibraryEditPort", Sub(f)
                                         Dim grid As DataGridView = Find(Of DataGridView)(f, "DGVPorts")
                                         ' Column 1 holds each port's name, captured before
                                         ' anything is typed.
                                         shown.AddRange(grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)))
                                         ' Ticked before the other-name cells in column 2 are
                                         ' typed into.
                                         Find(Of CheckBox)(f, "ChkOtherName").Checked = True
                                         ' Rows by name: A, B, P, T.
                                         P012_HyDrawCADEditSymbolPortName.TypeInto(grid, 2, 1, "P1")
                                         ' Row 2 is P: column 1 renames it to P1 and column 2
                                         ' gives it the other name PUMP, expected back as the key
                                         ' "P1(PUMP)"; row 0 (A) only gets the other name WORK,
                                         ' giving "A(WORK)".
                                         P012_HyDrawCADEditSymbolPortName.TypeInto(grid, 2, 2, "PUMP")
                                         P012_HyDrawCADEditSymbolPortName.TypeInto(grid, 0, 2, "WORK")
                                         ' Focus moves to the button before the click, so the grid
                                         ' leaves the cell last typed before Save reads the grid.
                                         Find(Of Button)(f, "cmdSave").Select()
                                         Find(Of Button)(f, "cmdSave").PerformClick()
                                     End Sub)
        ZalbeVan.LibraryEditPort.SetResourceManager(New RenneRo.ResManager)
        ' With True and an empty collection, the dialog lists every port of the open valve: all
        ' four names come back at 162. TwoPickedPortBlocksAreSavedAsTyped passes False and the
        ' picked references instead.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ZalbeVan.LibraryEditPort(True, New Collection))
        Assert.Equal({"A", "B", "P", "T"}, shown)
        Dim names As Dictionary(Of String, AttributeReference) = PortNames(doc)
        Assert.Equal({"A(WORK)", "B", "P1(PUMP)", "T"}, names.Keys.OrderBy(Function(n) n))
        ' The renamed port keeps its two names as XData of the DualPortName application: the 1000
        ' (string) values must be "P1" then "PUMP", and the first 1040 (real) value must be 2.0.
        Dim xdata As TypedValue() = names("P1(PUMP)").GetXDataForApplication("DualPortName").AsArray()
        Assert.Equal({"P1", "PUMP"}, xdata.Where(Function(v) v.TypeCode = 1000).Select(Function(v) CStr(v.Value)))
        Assert.Equal(2.0, xdata.First(Function(v) v.TypeCode = 1040).Value)
    End Sub

    ''' <summary>
    ''' The sub-system editor as EditSubSystem opens it past its check, for the library explorer's pick of
    ''' the sub-systems' library (2, its Power Units folder 6): the power unit's drawing (a copy, in the
    ''' sub-system data folder's layout) opened, its external ports listed, the display properties of its
    ''' symbol record's component type offered (each port's name as read is kept in its cell's tag).
    ''' </summary>
    <Fact>
    Public Sub TheSubSystemEditorOpensOnTheLibrarysSubSystem()
        ' A blank drawing is active first, so 195 shows that the editor opened the copy.
        NewDrawing()
        Dim Shipped As String = Path.Combine(New HyDrawCAD2021_Utility.CUtility().SubSystemDataPath, "Symbols", "001", "001dwg", "PowerUnit01.dwg")
        ' The copy keeps the shipped file name in a fresh folder of its own, so the preview
        ' expected at 200 and the search at 201 are tied to this test alone.
        Dim Copy As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName, "PowerUnit01.dwg")
        File.Copy(Shipped, Copy)
        ' Built only for what its constructor records about the picked library and folder; the
        ' object is not used again.
        Dim Pick As New ZalbeVan.CAddSymbol(2, 6)
        Dim Selection As Type = GetType(ZalbeVan.CAddSymbol).Assembly.GetType("ZalbeVan.MModifySymbol")
        ' MModifySymbol's shared fields name the drawing and the symbol; they are set before the
        ' editor is created.
        Selection.GetField("mvrDwgPath").SetValue(Nothing, Copy)
        Selection.GetField("strSymbolName").SetValue(Nothing, "PowerUnit01")
        ' Its preview named as the library explorer names it, with the Windows separator.
        Selection.GetField("mvrrGIFPath").SetValue(Nothing, Path.GetDirectoryName(Copy) & "\PowerUnit01.gif")
        Dim Editor As Form = NewDialog("FModifyMasterSubSys")
        ' Mono's grid, editing the first cell on entry, may empty it and say so: that message is answered.
        Dim Closer As Timer = P017_SelsaRen.CloseMessages(New List(Of String))
        ' Modeless, so the call returns once the editor is shown; the message closer is needed
        ' only while it opens.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Editor)
        Closer.Stop()
        Try
            Assert.True(Editor.Visible)
            Assert.Equal(Copy, Core.Application.DocumentManager.MdiActiveDocument.Name)
            ' The Tag, not the Value, is read, since the value may have been emptied by editing on
            ' entry.
            Assert.Equal({"P", "T"}, Find(Of DataGridView)(Editor, "DataGridViewPorts").Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Tag)))
            Assert.Equal({"Model Code", "Manufacturer", "Description"}, Find(Of ListBox)(Editor, "listProps").Items.Cast(Of Object).Select(Function(o) CStr(o)))
            ' Saved, its preview lies beside its drawing, and no file is named by the Windows path.
            Find(Of Button)(Editor, "cmdSave").PerformClick()
            Assert.True(File.Exists(Path.ChangeExtension(Copy, ".gif")))
            ' Where '\' is not a separator, a name built with the Windows path would create a file
            ' directly in the temporary folder whose name contains "<folder>\", for example
            ' "<guid>\PowerUnit01.gif"; none may exist.
            Assert.Empty(Directory.GetFiles(Path.GetTempPath()).Where(Function(f) f.Contains(Path.GetFileName(Path.GetDirectoryName(Copy)) & "\")))
        Finally
            ' Closed in Finally, so a failed assert does not leave the editor open for the next
            ' test.
            If Not Editor.IsDisposed Then Editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TwoPickedPortBlocksAreSavedAsTyped()
        Dim doc As Document = OpenValve()
        ' The PORT blocks picked at CAddSymbol's prompt, as it hands them on.
        Dim picked As New Collection
        ' T is picked before P; the dialog still lists them as P, T (227), so the row indexes
        ' below are 0 for P and 1 for T.
        For Each name As String In {"T", "P"}
            ' OwnerId of the PORT_NAME attribute is the PORT reference itself, which is what the
            ' collection must hold.
            picked.Add(PortNames(doc)(name).OwnerId.GetObject(OpenMode.ForRead))
        Next
        Dim shown As New List(Of String)
        WhenShown("LibraryEditPort", Sub(f)
                                         Dim grid As DataGridView = Find(Of DataGridView)(f, "DGVPorts")
                                         shown.AddRange(grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)))
                                         Find(Of CheckBox)(f, "ChkOtherName").Checked = True
                                         ' P is renamed P2 with no other name, and T only gets the
                                         ' other name TANK, so it comes back as "T(TANK)".
                                         P012_HyDrawCADEditSymbolPortName.TypeInto(grid, 0, 1, "P2")
                                         P012_HyDrawCADEditSymbolPortName.TypeInto(grid, 1, 2, "TANK")
                                         Find(Of Button)(f, "cmdSave").Select()
                                         Find(Of Button)(f, "cmdSave").PerformClick()
                                     End Sub)
        ZalbeVan.LibraryEditPort.SetResourceManager(New RenneRo.ResManager)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ZalbeVan.LibraryEditPort(False, picked))
        Assert.Equal({"P", "T"}, shown)
        ' A and B were not picked and keep their names.
        Assert.Equal({"A", "B", "P2", "T(TANK)"}, PortNames(doc).Keys.OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub TheSymbolEditorListsTheValvesPortsAndKeepsTheirNames()
        NewDrawing()
        Dim valve As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dwg")
        File.Copy(Path.Combine(SymbolLibrary, "Hydraulic Symbols", "Symbols", "Valves", "Valvesdwg", "VALVE_43.dwg"), valve)
        ' The library explorer names the library (1, its hydraulic symbols); CAddSymbol.EditSymbol
        ' sets the drawing and symbol name past its check.
        Dim oLibraryFolder As New ZalbeVan.CAddSymbol(1, 4)
        Dim m As Type = GetType(ZalbeVan.CAddSymbol).Assembly.GetType("ZalbeVan.MModifySymbol")
        m.GetField("mvrDwgPath").SetValue(Nothing, valve)
        m.GetField("strSymbolName").SetValue(Nothing, "VALVE_43")
        ' Drive's timer runs while the editor opens and is stopped once it is shown; its Messages
        ' must stay empty (249).
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive()
        Dim editor As Form = NewDialog("FModifyMaster")
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(editor)
        tm.Stop()
        ' Read before Close, while the symbol's drawing is still the active document.
        Dim shown As String() = Find(Of DataGridView)(editor, "DataGridViewPorts").Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
        Dim kept As String() = PortNames(Core.Application.DocumentManager.MdiActiveDocument).Keys.OrderBy(Function(n) n).ToArray()
        editor.Close()
        Assert.Empty(P003_HyDrawAddNewDisplayFormat.Messages)
        Assert.Equal({"A", "B", "P", "T"}, shown)
        Assert.Equal({"A", "B", "P", "T"}, kept)
    End Sub

    ''' <summary>The symbol editor opened on a copy of the library's 4/3 valve, as CAddSymbol.EditSymbol opens it.</summary>
    Private Shared Function OpenSymbolEditor() As Form
        ' Same setup as TheSymbolEditorListsTheValvesPortsAndKeepsTheirNames without Drive's
        ' timer; callers start that timer themselves before calling.
        Dim valve As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dwg")
        File.Copy(Path.Combine(SymbolLibrary, "Hydraulic Symbols", "Symbols", "Valves", "Valvesdwg", "VALVE_43.dwg"), valve)
        Dim oLibraryFolder As New ZalbeVan.CAddSymbol(1, 4)
        Dim m As Type = GetType(ZalbeVan.CAddSymbol).Assembly.GetType("ZalbeVan.MModifySymbol")
        m.GetField("mvrDwgPath").SetValue(Nothing, valve)
        m.GetField("strSymbolName").SetValue(Nothing, "VALVE_43")
        Dim editor As Form = NewDialog("FModifyMaster")
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(editor)
        Return editor
    End Function

    ''' <summary>
    ''' The symbol editor's solenoids: two added to the valve's Y1 and Y2, the first of them deleted,
    ''' and one more added takes a number that no row holds, in the grid and in the drawing's texts.
    ''' </summary>
    <Fact>
    Public Sub ASolenoidAddedAfterADeleteTakesANumberOfItsOwn()
        NewDrawing()
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive()
        Dim editor As Form = OpenSymbolEditor()
        Dim grid As DataGridView = Find(Of DataGridView)(editor, "DataGridViewSolenoid")
        ' The solenoids are on the panel that >> shows.
        Dim expand As Button = Find(Of Button)(editor, "butMax")
        ' Expanded only if collapsed, and put back in Finally, so the editor is left as it was
        ' found.
        Dim collapsed As Boolean = expand.Text = ">>"
        If collapsed Then expand.PerformClick()
        Dim ids, texts As String()
        Try
            Find(Of Button)(editor, "BtnAddSol").PerformClick()
            Find(Of Button)(editor, "BtnAddSol").PerformClick()
            grid.ClearSelection()
            ' Rows 0 and 1 are the valve's Y1 and Y2, so row 2 is the first added solenoid. After
            ' the delete, three rows remain (Y1, Y2, S4); numbering the next row from the row
            ' count would repeat S4, and S5 is expected instead.
            grid.Rows(2).Selected = True
            Find(Of Button)(editor, "butDeleteSol").PerformClick()
            Find(Of Button)(editor, "BtnAddSol").PerformClick()
            ids = grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
            ' Writes the grid's solenoids into the drawing as texts, read back below.
            Find(Of Button)(editor, "butAddUpdateSolInfo").PerformClick()
            Dim symbol As Document = Core.Application.DocumentManager.MdiActiveDocument
            Using tr As Transaction = symbol.TransactionManager.StartTransaction()
                ' A text counts as a solenoid text if it carries XData of any of the applications
                ' Solenoid1ID to Solenoid5ID; the texts are sorted, so 301 does not depend on
                ' drawing order.
                texts = CType(tr.GetObject(symbol.Database.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), DBText)).Where(Function(t) t IsNot Nothing AndAlso Enumerable.Range(1, 5).Any(Function(k) t.GetXDataForApplication("Solenoid" & k & "ID") IsNot Nothing)).Select(Function(t) t.TextString).OrderBy(Function(s) s).ToArray()
            End Using
        Finally
            If collapsed Then expand.PerformClick()
            tm.Stop()
            editor.Close()
        End Try
        Assert.Equal({"Y1", "Y2", "S4", "S5"}, ids)
        Assert.Equal({"S4", "S5", "Y1", "Y2"}, texts)
    End Sub

    <Fact>
    Public Sub SavingAnEditedSymbolLeavesTheUsersDrawingOpen()
        Dim doc As Document = NewDrawing()
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive()
        Dim editor As Form = OpenSymbolEditor()
        ' Save closes the editor (311), and the user's drawing must still be among the open
        ' documents.
        Find(Of Button)(editor, "cmdSave").PerformClick()
        tm.Stop()
        Assert.True(editor.IsDisposed)
        Assert.Contains(doc, Core.Application.DocumentManager.Cast(Of Document))
    End Sub

    <Fact>
    Public Sub ASelectionIsWrittenAsAPortDrawingAroundThePickedPoint()
        Dim doc As Document = NewDrawing()
        AddGeometry(doc)
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' "all" selects both entities, and 15,10 is the base point that becomes the port drawing's
        ' origin.
        HostIO.In = New StringReader("all" & vbLf & "15,10" & vbLf)
        HostIO.Out = New StringWriter()
        ' The target folder does not exist beforehand; the command writes MyPort.dwg into it.
        Call New ZalbeVan.CAddSymbol().AddPORTDWGSymbol(folder, "MyPort.dwg")
        Assert.Same(doc, Core.Application.DocumentManager.MdiActiveDocument)
        Dim ents As List(Of Entity) = Entities(Path.Combine(folder, "MyPort.dwg"))
        ' Only the line and the circle are written, with nothing added.
        Assert.Equal(2, ents.Count)
        Assert.Equal(New Point3d(-5, 0, 0), ents.OfType(Of Line).Single().StartPoint)
        Assert.Equal(New Point3d(0, 5, 0), ents.OfType(Of Circle).Single().Center)
    End Sub

    <Fact>
    Public Sub ASelectionIsAddedToTheLibraryFolderAsASymbolOfTheChosenType()
        Dim doc As Document = NewDrawing()
        AddGeometry(doc)
        ' The library copy is set before the dialog runs, so FAddSymbol writes into it.
        Dim library As String = UseLibraryCopy()
        ' The library explorer names the library (1, its hydraulic symbols) and the folder (4, Valves).
        Dim oLibraryFolder As New ZalbeVan.CAddSymbol(1, 4)
        ' Selects everything and takes 10,10 (the line's start) as the base point, so the line
        ' starts at (0,0) in the written symbol.
        HostIO.In = New StringReader("all" & vbLf & "10,10" & vbLf)
        HostIO.Out = New StringWriter()
        Dim applications As New List(Of String)
        WhenShown("FAddSymbol", Sub(f)
                                    ' The application list is captured before OK closes the
                                    ' dialog.
                                    applications.AddRange(Find(Of ComboBox)(f, "ComboSymbolType").Items.Cast(Of Object).Select(Function(o) CStr(o)))
                                    Find(Of ComboBox)(f, "ComboCompType").Text = "Directional Valve"
                                    Find(Of Button)(f, "cmdOk").PerformClick()
                                End Sub)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(NewDialog("FAddSymbol", "", False))
        Assert.Equal({"Hydraulic", "Pneumatic"}, applications)
        Assert.Same(doc, Core.Application.DocumentManager.MdiActiveDocument)
        ' Exactly one drawing is written into the copy's 001dwg folder.
        Dim written() As String = Directory.GetFiles(Path.Combine(library, "Hydraulic Symbols", "Symbols", "001", "001dwg"))
        Assert.Single(written)
        Dim ents As List(Of Entity) = Entities(written(0))
        Assert.Equal(New Point3d(0, 0, 0), ents.OfType(Of Line).Single().StartPoint)
        ' The library's item ID, put at the symbol's bottom right corner.
        Assert.Equal("ITEM#", ents.OfType(Of AttributeDefinition).Single().Tag)
        Dim record As DataRow = HyDrawDataServiceStandIn.Library.Rows("Symbols", "DrawingName", Path.GetFileNameWithoutExtension(written(0))).Single()
        Assert.Equal({"4", "3", "1"}, {CStr(record("NodeID")), CStr(record("ComponentTypeID")), CStr(record("ApplicationID"))})
        ' Its preview (blank: the stand-in renders nothing) in the folder's images, and no file named by the Windows path.
        Dim previews() As String = Directory.GetFiles(Path.Combine(library, "Hydraulic Symbols", "Symbols", "001", "001gif"))
        Assert.Equal(Path.GetFileNameWithoutExtension(written(0)) & ".gif", Path.GetFileName(previews.Single()))
        Assert.Empty(Directory.GetFiles(Path.GetTempPath()).Where(Function(f) f.Contains(Path.GetFileName(library) & "\")))
    End Sub

    <Fact>
    Public Sub ALibraryValveIsAddedAsASymbolWithoutItsAttributeValues()
        ' The objects manager is loaded before the drawing is made, as InsertValve needs it.
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        NewDrawing()
        Dim Valve As ObjectId
        ' InsertValve fills Valve with the inserted reference and places it at 100,50.
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(Valve, "", "100,50"))
        Dim library As String = UseLibraryCopy()
        Dim oLibraryFolder As New ZalbeVan.CAddSymbol(1, 4)
        ' The valve is picked by its handle, and its insertion point 100,50 is the base point, so
        ' it lands at the origin of the written symbol.
        HostIO.In = New StringReader(Valve.Handle.ToString() & vbLf & "100,50" & vbLf)
        HostIO.Out = New StringWriter()
        WhenShown("FAddSymbol", Sub(f)
                                    Find(Of ComboBox)(f, "ComboCompType").Text = "Directional Valve"
                                    Find(Of Button)(f, "cmdOk").PerformClick()
                                End Sub)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(NewDialog("FAddSymbol", "", False))
        ' The valve is exploded: its item ID, model code and solenoid attributes do not become texts; the solenoid texts are written from their values.
        Dim ents As List(Of Entity) = Entities(Directory.GetFiles(Path.Combine(library, "Hydraulic Symbols", "Symbols", "001", "001dwg")).Single())
        ' Only plain DBText is counted: e.GetType() Is DBText excludes AttributeDefinition, which
        ' derives from DBText.
        Assert.Equal({"Solenoid1Function", "Solenoid2Function", "Y1", "Y2"}, ents.Where(Function(e) e.GetType() Is GetType(DBText)).Select(Function(t) CType(t, DBText).TextString).OrderBy(Function(t) t))
    End Sub

    <Fact>
    Public Sub APortSymbolIsAddedToTheLibrarysCustomPortsAsPlugged()
        Dim doc As Document = NewDrawing()
        AddGeometry(doc)
        AddPort(doc, 1)
        Dim library As String = UseLibraryCopy()
        ' Selects everything, takes 10,10 as the base point and answers "Plugged" to the third
        ' prompt.
        HostIO.In = New StringReader("all" & vbLf & "10,10" & vbLf & "Plugged" & vbLf)
        HostIO.Out = New StringWriter()
        ' True means the port symbol was written.
        Assert.True(New ZalbeVan.ExternalPort().CreatExternalPort())
        Assert.Same(doc, Core.Application.DocumentManager.MdiActiveDocument)
        Dim written As String = Directory.GetFiles(Path.Combine(library, "Miscellaneous Symbols", "custom", "dwg")).Single()
        ' The file is named Custom_, then hex digits and dashes, then _Plugged1.dwg.
        Assert.Matches("Custom_[0-9A-F-]+_Plugged1\.dwg$", written)
        Dim ents As List(Of Entity) = Entities(written)
        Assert.Equal(New Point3d(0, 0, 0), ents.OfType(Of Line).Single().StartPoint)
        ' The PORT reference stays a block reference in the written drawing rather than being
        ' exploded.
        Assert.Equal("PORT", ents.OfType(Of BlockReference).Single().Name)
        Assert.Equal("ITEM#", ents.OfType(Of AttributeDefinition).Single().Tag)
    End Sub

    ''' <summary>A port drawn at scale 4 is stored at full size: the drawing is scaled by a quarter.</summary>
    <Fact>
    Public Sub APortSymbolDrawnAtAScaleIsStoredAtFullSize()
        Dim doc As Document = NewDrawing()
        AddGeometry(doc)
        AddPort(doc, 4)
        Dim library As String = UseLibraryCopy()
        ' The final empty line answers the third prompt with its default.
        HostIO.In = New StringReader("all" & vbLf & "10,10" & vbLf & vbLf)
        HostIO.Out = New StringWriter()
        Assert.True(New ZalbeVan.ExternalPort().CreatExternalPort())
        Dim ln As Line = Entities(Directory.GetFiles(Path.Combine(library, "Miscellaneous Symbols", "custom", "dwg")).Single()).OfType(Of Line).Single()
        ' The line is 10 long as drawn at scale 4, so stored at full size it is 10 / 4 = 2.5,
        ' compared to six decimal places.
        Assert.Equal(2.5, ln.Length, 6)
    End Sub

    <Fact>
    Public Sub APortSymbolNeedsAPortInTheSelection()
        Dim doc As Document = NewDrawing()
        AddGeometry(doc)
        Dim library As String = UseLibraryCopy()
        HostIO.In = New StringReader("all" & vbLf & "10,10" & vbLf & vbLf)
        HostIO.Out = New StringWriter()
        ' The message box shown when no port is selected is closed as soon as it appears.
        WhenShown("MessageBoxForm", Sub(f) f.Close())
        Assert.False(New ZalbeVan.ExternalPort().CreatExternalPort())
        ' Nothing was written: the custom folder was never created in the copy.
        Assert.False(Directory.Exists(Path.Combine(library, "Miscellaneous Symbols", "custom")))
    End Sub

End Class
