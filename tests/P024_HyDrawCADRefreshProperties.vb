' Tests the property refresh, purge and update on valves and a pump by editing the symbols'
' ModelData property set, then running the command or opening its dialog and reading the set back.
' Each dialog is opened modally while a timer started just before it steps through its pages by
' form name. The timer is stopped once the dialog returns. A form left open after its OK is
' closed, so a broken step fails the test instead of blocking the modal loop.
Imports System.Reflection
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_RefreshProperties
Imports Stepping = Tests.P003_HyDrawAddNewDisplayFormat

''' <summary>
''' The property refresh, purge and update (024): UpdateProperties typed at the host (it has no
''' licence check), HyDrawRefreshProperties and HyDrawPurgeProperties refused by theirs, and their
''' dialogs' work as the commands start them once the licence is granted. Dialogs are driven through
''' a WinForms timer.
''' </summary>
Public Class P024_HyDrawCADRefreshProperties
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' Both assemblies are loaded into the host for each test instance, the objects manager before
    ''' the assembly holding clsRefreshProperties.
    ''' </summary>
    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(GetType(clsRefreshProperties).Assembly.Location)
    End Sub

    ''' <summary>
    ''' Each call inserts one more valve at the same point, so tests that need two valves call this
    ''' twice.
    ''' </summary>
    Private Shared Function Valve(ByVal doc As Document) As ObjectId
        Dim SymbolID As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(SymbolID, "", "100,50"))
        Return SymbolID
    End Function

    ''' <summary>
    ''' The returned set is read inside a transaction that is never committed, so the set is only
    ''' inspected here, never written back.
    ''' </summary>
    Private Shared Function ModelData(ByVal doc As Document, ByVal SymbolID As ObjectId) As HyDrawSystem.Properties
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Return New SymbolProperty(doc).ReadSymbolProperties(tr.GetObject(SymbolID, OpenMode.ForRead), "ModelData")
        End Using
    End Function

    ''' <summary>
    ''' The change runs on the set read from the symbol opened for write, and only the Commit keeps
    ''' it; a transaction disposed without committing would drop the saved properties.
    ''' </summary>
    Private Shared Sub SaveModelData(ByVal doc As Document, ByVal SymbolID As ObjectId, ByVal Change As Action(Of HyDrawSystem.Properties))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim br As Entity = tr.GetObject(SymbolID, OpenMode.ForWrite)
            Dim md As HyDrawSystem.Properties = New SymbolProperty(doc).ReadSymbolProperties(br, "ModelData")
            Change(md)
            Call New SymbolProperty(doc).SaveModelProperties(br, md)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>Checks the property that the dialog's checked list shows by this name, and clicks OK.</summary>
    Private Shared Function CheckAndOK(ByVal FormName As String, ByVal ListName As String, ByVal Name As String) As KeyValuePair(Of String, Action(Of Form))
        ' Items are matched by their displayed text, which carries the unit in braces, such as
        ' "Pressure {psi}". Every item with that text is checked; if none matches, OK is still
        ' clicked with nothing checked.
        Return Stepping.Stepping(FormName, Sub(f)
                                               Dim list As CheckedListBox = Stepping.Find(Of CheckedListBox)(f, ListName)
                                               For i As Integer = 0 To list.Items.Count - 1
                                                   If list.GetItemText(list.Items(i)) = Name Then list.SetItemChecked(i, True)
                                               Next
                                               Stepping.Find(Of Button)(f, "ButtOK").PerformClick()
                                               ' Left open (nothing was checked): closed, so that the test fails, not hangs.
                                               If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                           End Sub)
    End Function

    ''' <summary>
    ''' ButtSelectNext moves the dialog from its selection page to the page with the property list,
    ''' so this step comes before CheckAndOK in each step list.
    ''' </summary>
    Private Shared Function ClickNext(ByVal FormName As String) As KeyValuePair(Of String, Action(Of Form))
        Return Stepping.Stepping(FormName, Sub(f) Stepping.Find(Of Button)(f, "ButtSelectNext").PerformClick())
    End Function

    <Fact>
    Public Sub UpdatePropertiesAddsTheLibrarysNewPropertiesAndDropsEmptyUnusedOnes()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = Valve(doc)
        ' Voltage is removed so the update must add it back from the library. Obsolete, unlisted
        ' and empty, should be dropped, and Kept, unlisted but set to 7, should stay.
        SaveModelData(doc, SymbolID, Sub(md)
                                         md.RemoveProperty("Voltage")
                                         md.AddProperty(New HyDrawSystem.PropertySpec("Obsolete", "Obsolete", ""))
                                         md.AddProperty(New HyDrawSystem.PropertySpec("Kept", "Kept", "7"))
                                     End Sub)
        Dim Other As ObjectId = Valve(doc)
        ' The second valve holds Kept with no value, so the same unlisted property is dropped
        ' there while it stays on the first.
        SaveModelData(doc, Other, Sub(md) md.AddProperty(New HyDrawSystem.PropertySpec("Kept", "Kept", "")))
        ' The two steps are given in the order the pages appear: Next first, then ButtUpdate on
        ' the following page.
        Dim tm As Timer = Stepping.Drive(ClickNext("frmUpdateProperties"),
                                         Stepping.Stepping("frmUpdateProperties", Sub(f) Stepping.Find(Of Button)(f, "ButtUpdate").PerformClick()))
        ' Both handles are passed, the second valve first, so it is updated before the valve that
        ' keeps its Kept value.
        Run("UpdateProperties", Other.Handle.ToString() & " " & SymbolID.Handle.ToString())
        tm.Stop()
        Dim md2 As HyDrawSystem.Properties = ModelData(doc, SymbolID)
        Assert.True(md2.PropertyExists("Voltage"))
        Assert.False(md2.PropertyExists("Obsolete"))
        ' A property the library does not list stays while it has a value, though the item updated
        ' before it lost its empty one.
        Assert.Equal("7", md2("Kept").Value)
        Assert.False(ModelData(doc, Other).PropertyExists("Kept"))
    End Sub

    <Fact>
    Public Sub RefreshAndPurgeAreRefusedWithoutALicence()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = Valve(doc)
        ' Pressure is set to 1 so that any change by either command would show.
        SaveModelData(doc, SymbolID, Sub(md) md("Pressure").Value = "1")
        For Each Command As String In {"HyDrawRefreshProperties", "HyDrawPurgeProperties"}
            Run(Command, SymbolID.Handle.ToString())
            Assert.Equal("1", ModelData(doc, SymbolID)("Pressure").Value)
        Next
    End Sub

    <Fact>
    Public Sub RefreshSetsTheCheckedPropertiesToTheLibrarysValuesOfTheModel()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = Valve(doc)
        SaveModelData(doc, SymbolID, Sub(md)
                                         md("Pressure").Value = "1"
                                         md("Flow").Value = "2"
                                     End Sub)
        Dim tm As Timer = Stepping.Drive(ClickNext("frmRereshProperties"), CheckAndOK("frmRereshProperties", "ChkProperties", "Pressure {psi}"))
        ' The resource manager is set on the form type before the dialog is constructed, as in
        ' every dialog test here.
        frmRereshProperties.SetResourceManager(New RenneRo.ResManager)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New frmRereshProperties(False, New ObjectIdCollection({SymbolID})))
        tm.Stop()
        Dim Refreshed As HyDrawSystem.Properties = ModelData(doc, SymbolID)
        ' The library's value for the valve's model replaces the 1 saved earlier, while Flow, left
        ' unchecked, keeps its 2.
        Assert.Equal("4569", Refreshed("Pressure").Value)
        Assert.Equal("2", Refreshed("Flow").Value)
    End Sub

    <Fact>
    Public Sub PurgeEmptiesTheCheckedPropertiesOnceConfirmed()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = Valve(doc)
        ' The dialog's pages as the user goes through them, and its warning answered OK.
        Dim Pages As New Queue(Of KeyValuePair(Of String, Action(Of Form)))({ClickNext("frmPurgeProperties"), CheckAndOK("frmPurgeProperties", "ChkBoxModelData", "Flow {gpm}")})
        ' A timer is built here because the purge shows a warning message box between its pages,
        ' which the step lists given to Drive do not answer.
        Dim tm As New Timer() With {.Interval = 150}
        AddHandler tm.Tick, Sub()
                                ' The last visible open form is taken as the one on top; when no
                                ' form is visible, the tick waits for the next one.
                                Dim top As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible)
                                If top Is Nothing Then Return
                                ' The warning is answered by clicking its OK button, whichever
                                ' page is still queued.
                                If top.GetType().Name = "MessageBoxForm" Then
                                    top.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                ElseIf Pages.Count > 0 AndAlso top.Name = Pages.Peek().Key Then
                                    Dim Page As Action(Of Form) = Pages.Dequeue().Value
                                    ' BeginInvoke runs the step after this tick returns, so clicks
                                    ' that open the warning do not block inside the timer's
                                    ' handler.
                                    top.BeginInvoke(New Action(Sub() Page(top)))
                                End If
                            End Sub
        tm.Start()
        frmPurgeProperties.SetResourceManager(New RenneRo.ResManager)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New frmPurgeProperties(New ObjectIdCollection({SymbolID})))
        tm.Stop()
        Dim md As HyDrawSystem.Properties = ModelData(doc, SymbolID)
        Assert.Equal("", md("Flow").Value)
        ' Only the checked Flow is emptied; Pressure keeps the library's value set on insert.
        Assert.Equal("4569", md("Pressure").Value)
    End Sub

    ''' <summary>
    ''' A pump inserted with its model's linked accessories: the purge list of its accessories names
    ''' each model property once, with its unit once.
    ''' </summary>
    <Fact>
    Public Sub ThePurgeListOfAPumpWithAccessoriesNamesEachPropertyOnce()
        NewDrawing()
        Dim Pump As ObjectId
        ' The dialog shown during insertion is answered with ButSave, which keeps the pump model's
        ' linked accessories.
        P009_HyDrawCADDataInterface.Answer(Sub() Assert.True(P015_HyDrawCADInsertSymbol.Insert(Pump, "Hydraulic Symbols\Symbols\Pumps\Pumpsdwg", "PUMP_FIXED.dwg", "Pump", "NWP-16-210", "", "0,0")),
                                           Sub(f) Stepping.Find(Of Button)(f, "ButSave").PerformClick())
        Dim Names As String() = Nothing
        ' The first page unchecks components and subsystems, so only the accessories' properties
        ' are listed; the second page captures the list's text and closes without purging.
        Dim tm As Timer = Stepping.Drive(Stepping.Stepping("frmPurgeProperties", Sub(f)
                                                                                     Stepping.Find(Of CheckBox)(f, "chkComponents").Checked = False
                                                                                     Stepping.Find(Of CheckBox)(f, "chkSubSystems").Checked = False
                                                                                     Stepping.Find(Of Button)(f, "ButtSelectNext").PerformClick()
                                                                                 End Sub),
                                         Stepping.Stepping("frmPurgeProperties", Sub(f)
                                                                                     Dim list As CheckedListBox = Stepping.Find(Of CheckedListBox)(f, "ChkBoxModelData")
                                                                                     Names = list.Items.Cast(Of Object).Select(Function(i) list.GetItemText(i)).ToArray()
                                                                                     f.Close()
                                                                                 End Sub))
        frmPurgeProperties.SetResourceManager(New RenneRo.ResManager)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New frmPurgeProperties(New ObjectIdCollection({Pump})))
        tm.Stop()
        ' Seven names are expected in this order, each once, and only Pressure and Flow carry a
        ' unit.
        Assert.Equal({"Base Model", "Part Number", "Manufacturer", "Pressure {psi}", "Flow {gpm}", "Port Size", "Description"}, Names)
    End Sub

End Class
