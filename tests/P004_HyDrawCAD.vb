' Tests for the add-in that the host loads: each test works on a drawing from NewDrawing, places
' symbols through the helpers below, then either drives commands through Run or calls the command
' modules' classes directly. Results are read back as positions, attribute texts and XData through
' small helpers, each of which opens its own read-only transaction. Forms timers close or read the
' message boxes and windows a command opens, since a modal window's message loop keeps the timer
' ticking while Run or PerformClick waits. StartAddIn is shared: P003's EditSymbol calls it to get
' the ribbon this class checks. The host, the current document, the ribbon and the objects
' manager's active system are shared state across tests.
Imports System.IO
Imports Autodesk.AutoCAD.Customization
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol

''' <summary>
''' The add-in that AutoCAD loads (004): started by the host once its menu customization lies beside
''' the main one (as the installer puts it), with its commands, double-click action and right-click
''' menus; its commands refused by the licence check (which refuses here), others run; the command
''' modules' work started past the check where each module's command hands it on.
''' </summary>
Public Class P004_HyDrawCAD
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test here starts on a fresh drawing with
    ''' the add-in loaded; tests that need a drawing handle of their own still call NewDrawing
    ''' again.
    ''' </summary>
    Public Sub New(ByVal fixture As DataServiceFixture)
        NewDrawing()
        StartAddIn()
    End Sub

    ''' <summary>The add-in loaded as the host loads it, its menu customization beside the main one.</summary>
    Friend Shared Sub StartAddIn()
        ' Both assemblies are loaded from the files their types came from, the objects manager's
        ' first and then the commands' one; P003's constructor loads only the first.
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(GetType(HyDrawCAD.HyDrawCommands).Assembly.Location)
    End Sub

    Private Shared Function Symbol(ByVal doc As Document, ByVal X As Double, ByVal Y As Double, Optional ByVal ComponentType As String = "Valve") As ObjectId
        ' Places a symbol with its insertion point at (X, Y), a Valve unless another component
        ' type is named, as the Port and Pump cases below do.
        Return P007_HyDrawCADCommonFunction.AddSymbol(doc, X, Y, ComponentType)
    End Function

    Private Shared Function Position(ByVal doc As Document, ByVal id As ObjectId) As Point3d
        ' The transaction is only read through and is disposed without Commit, so it aborts and
        ' nothing is written.
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(id, OpenMode.ForRead), BlockReference).Position
        End Using
    End Function

    Private Shared Function Texts(ByVal doc As Document, ByVal id As ObjectId) As Dictionary(Of String, AttributeReference)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            ' Keys are the upper-cased tags, so lookups such as "ITEM#" or "MODELCODE" match
            ' whatever case the block uses; two tags equal up to case would make ToDictionary
            ' throw.
            Return CType(tr.GetObject(id, OpenMode.ForRead), BlockReference).AttributeCollection.Cast(Of ObjectId).
                Select(Function(a) CType(tr.GetObject(a, OpenMode.ForRead), AttributeReference)).ToDictionary(Function(a) a.Tag.ToUpperInvariant)
        End Using
    End Function

    Private Shared Function XData(ByVal doc As Document, ByVal id As ObjectId, ByVal AppName As String) As Object()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim rb As ResultBuffer = CType(tr.GetObject(id, OpenMode.ForRead), Entity).GetXDataForApplication(AppName)
            ' Skip(1) drops the leading application name, so index 0 is the first datum; an entity
            ' without that application's XData gives an empty array, which is what Assert.Empty
            ' checks for.
            Return If(rb Is Nothing, New Object() {}, rb.AsArray.Skip(1).Select(Function(v) v.Value).ToArray())
        End Using
    End Function

    Private Shared Sub AssertNear(ByVal Expected As Point3d, ByVal Actual As Point3d)
        ' Points count as equal within 0.0001 drawing units of 3D distance; the message shows both
        ' points when it fails.
        Assert.True(Expected.DistanceTo(Actual) < 0.0001, "expected " & Expected.ToString() & ", got " & Actual.ToString())
    End Sub

    <Fact>
    Public Sub TheAddInStartsWithItsCommandsDoubleClickActionAndRightClickMenus()
        For Each Name As String In {"HyDrawEditDialog", "HyDrawInsertJumpingReference", "CreateStack", "HyDrawUnStack", "AlignSymbols", "AlignSymPorts",
                                    "AlignExtPortNames", "RotatePropText", "HyDrawInsertOrificeDisc", "InsertGaugePort", "CopyProps", "HyDrawUnit", "LicenseInfo"}
            Assert.True(Host.HasCommand(Name), Name)
        Next
        ' The main customization file is the one MENUNAME names plus ".cuix"; the add-in's file
        ' must be listed among its partial files, and its double-click action on block references
        ' must run the ID_HyDrawEditDialog macro.
        Dim Menu As New CustomizationSection(Core.Application.GetSystemVariable("MENUNAME") & ".cuix")
        Assert.Contains(Menu.PartialCuiFiles.Cast(Of String), Function(f) Path.GetFileName(f) = "HyDrawCAD.cuix")
        Assert.Contains(Menu.MenuGroup.DoubleClickActions.Cast(Of DoubleClickAction), Function(a) a.Name = "EditFormClick1" AndAlso a.DxfName = "BLOCKREF" AndAlso a.DoubleClickCmd.MacroID = "ID_HyDrawEditDialog")
        ' Menu texts are looked up through the resource manager, so the test follows the resource
        ' strings instead of fixed words.
        Dim res As New RenneRo.ResManager
        Dim BlockMenu As List(Of String) = Autodesk.AutoCAD.ApplicationServices.Application.ContextMenuItems(RXClass.GetClass(GetType(BlockReference))).Select(Function(m) m.Text).ToList()
        Assert.Contains(res.GetString("RotateLeft"), BlockMenu)
        Assert.Contains(res.GetString("Unstack"), BlockMenu)
        Assert.Contains(res.GetString("Connection"), Autodesk.AutoCAD.ApplicationServices.Application.ContextMenuItems(RXClass.GetClass(GetType(Polyline))).Select(Function(m) m.Text))
        ' After start the folder named by the ACTRECPATH system variable must exist.
        Assert.True(Directory.Exists(CStr(Core.Application.GetSystemVariable("ACTRECPATH"))))
    End Sub

    <Fact>
    Public Sub TheModulesCommandsAreRefusedWithTheLicencesMessage()
        Dim doc As Document = NewDrawing()
        Dim a As ObjectId = Symbol(doc, 0, 0)
        Dim b As ObjectId = Symbol(doc, 30, 40)
        Dim Refused As String = New RenneRo.ResManager().GetString("LicenseCheckoutFailed")
        For Each Command As String In {"CreateStack", "AlignSymbols", "AlignSymPorts", "AlignExtPortNames", "RotatePropText", "HyDrawInsertOrificeDisc",
                                       "InsertGaugePort", "CopyProps", "HyDrawInsertJumpingReference", "HyDrawFindMatchingReference"}
            ' "all" and "Vertical" answer the prompts a command would give if it got past the
            ' check; the refusal text must show for each of the ten commands.
            Assert.Contains(Refused, Run(Command, "all", "Vertical"))
        Next
        ' The second symbol still at (30, 40) with no StacKData shows that no refused command
        ' moved or stacked anything.
        AssertNear(New Point3d(30, 40, 0), Position(doc, b))
        Assert.Empty(XData(doc, b, "StacKData"))
    End Sub

    ''' <summary>LicenseInfo as a user starts it: the failed licence start's message is closed, then the one details window shows.</summary>
    Private Shared Function ShowLicenceDetails() As System.Windows.Forms.Form
        Dim tm As New System.Windows.Forms.Timer() With {.Interval = 100}
        ' The handler stops the timer at the first message box it sees, so only one box per call
        ' is closed; a second box would be left open.
        AddHandler tm.Tick, Sub()
                                Dim box As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).
                                    FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                                If box IsNot Nothing Then tm.Stop() : box.Close()
                            End Sub
        tm.Start()
        Run("LicenseInfo")
        ' Stopped again after Run for the case where no message box showed and the handler never
        ' stopped it.
        tm.Stop()
        ' Single fails if two details windows are open, which is how the test below proves a
        ' second start reuses the window.
        Return System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).Single(Function(f) f.Name = "FLicenseDetails")
    End Function

    <Fact>
    Public Sub TheLicenceDetailsOpenOnceAndOKClosesThem()
        NewDrawing()
        Dim details As System.Windows.Forms.Form = ShowLicenceDetails()
        Assert.True(details.Visible)
        ' A second start while the window shows returns the same form; once OK has disposed it, a
        ' third start makes a new one.
        Assert.Same(details, ShowLicenceDetails())
        CType(details.Controls.Find("ButtonOk", True)(0), System.Windows.Forms.Button).PerformClick()
        Assert.True(details.IsDisposed)
        Dim fresh As System.Windows.Forms.Form = ShowLicenceDetails()
        Assert.NotSame(details, fresh)
        fresh.Close()
    End Sub

    <Fact>
    Public Sub TheLicenceDetailsShowTheProductFromTheDataInterfacesConfigAndTheAgreement()
        NewDrawing()
        Dim details As System.Windows.Forms.Form = ShowLicenceDetails()
        ' The expected bitness follows the operating system, not the test process.
        Assert.Equal("HyDraw CAD 2021 " & If(Environment.Is64BitOperatingSystem, "64-bit", "32-bit"), details.Controls.Find("TxtProductName", True)(0).Text)
        Assert.Equal("2021.0.0.1", details.Controls.Find("TxtProductVersion", True)(0).Text)
        Assert.Equal("2020 Fluidco, Inc.", details.Controls.Find("Label2", True)(0).Text)
        Dim Agreement As String = Nothing
        Dim tm As New System.Windows.Forms.Timer() With {.Interval = 100}
        ' If the agreement window is modal, PerformClick returns only after this handler has read
        ' TxtAgreement and closed it; Agreement stays Nothing if no such window shows, and
        ' StartsWith then fails.
        AddHandler tm.Tick, Sub()
                                Dim shown As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).
                                    FirstOrDefault(Function(f) f.Visible AndAlso TypeOf f Is RenneRen.LicenseAgreement)
                                If shown Is Nothing Then Return
                                tm.Stop()
                                Agreement = shown.Controls.Find("TxtAgreement", True)(0).Text
                                shown.Close()
                            End Sub
        tm.Start()
        CType(details.Controls.Find("BtnLicenseAgreement", True)(0), System.Windows.Forms.Button).PerformClick()
        tm.Stop()
        details.Close()
        Assert.StartsWith("HyDraw CAD 2021 - End User License Agreement", Agreement)
    End Sub

    ''' <summary>
    ''' UserManual hands the manual's link, read from the data interface's config, to the system; where the system
    ''' cannot open it (no browser here) the command says so in its own message and the host goes on.
    ''' </summary>
    <Fact>
    Public Sub TheUserManualsLinkIsReadFromTheDataInterfacesConfigAndHandedOn()
        NewDrawing()
        ' Read is the argument array handed to Invoke; the method's ByRef parameter is written
        ' back into Read(0) by reflection, and the Boolean result tells whether the config held a
        ' link.
        Dim Read As Object() = {String.Empty}
        Assert.True(CBool(GetType(HyDrawCAD.HyDrawCommands).GetMethod("GetUserManualFromConfigurationFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(New HyDrawCAD.HyDrawCommands(), Read)))
        Assert.Equal("http://www.hydraulic-data.example/User-Manual.htm", Read(0))
        Dim Shown As New List(Of String)
        Dim tm As New System.Windows.Forms.Timer() With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                Dim box As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).
                                    FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                                If box Is Nothing Then Return
                                ' The box's text is read from its non-public msgbox_text field,
                                ' since the form has no public property for it.
                                Shown.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box)))
                                box.Close()
                            End Sub
        tm.Start()
        Dim Output As String = Run("UserManual")
        tm.Stop()
        Assert.DoesNotContain("error", Output)
        ' Assert.All passes on an empty list, so the test also holds where the system opens the
        ' link and no message shows.
        Assert.All(Shown, Sub(m) Assert.StartsWith(New RenneRo.ResManager().GetString("FollowingErrorInUserManual"), m))
    End Sub

    ''' <summary>
    ''' The ribbon after the add-in's start: the tabs of its menu, the settings' dialog launchers on the home and
    ''' system tabs' panels, and on the symbol editor's tab the panel where the application and component type are chosen.
    ''' </summary>
    <Fact>
    Public Sub TheRibbonHoldsTheMenusTabsAfterStart()
        Dim ribbon As Autodesk.Windows.RibbonControl = Autodesk.Windows.ComponentManager.Ribbon
        ' Only the first two tabs are checked by name, and later checks reach panels by index (0
        ' and 4 on the home tab, 1, 2, 3 and 8 on the system tab), so reordering panels breaks
        ' them.
        Assert.Equal({"HyDrawHome", "HyDrawSystem"}, ribbon.Tabs.Take(2).Select(Function(t) t.Name))
        Dim Home As Autodesk.Windows.RibbonTab = ribbon.FindTab("HYDRAWCAD.tabCircuit")
        Assert.Equal({"ConfigCon", "ConfigERP"}, {0, 4}.Select(Function(i) Home.Panels(i).Source.DialogLauncher.Id))
        Assert.Equal({"ConfigShowHide", "ConfigID", "ConfigLists", "ConfigTitle"}, {1, 2, 3, 8}.Select(Function(i) ribbon.Tabs(1).Panels(i).Source.DialogLauncher.Id))
        Dim TypePanel As Autodesk.Windows.RibbonPanel = ribbon.FindTab("HYDRAWCAD.RBNU_240_62CB5").FindPanel("ID_Type")
        ' P003's EditSymbol relies on this order, switching to Items(1) and back to Items(0) to
        ' choose Hydraulic anew.
        Assert.Equal({"Hydraulic", "Pneumatic", "Electrical"}, CType(TypePanel.FindItem("ID_Application"), Autodesk.Windows.RibbonCombo).Items.Select(Function(i) i.Text))
        Assert.IsType(Of Autodesk.Windows.RibbonCombo)(TypePanel.FindItem("ID_ComponentType"))
    End Sub

    <Fact>
    Public Sub TheUnitConverterRunsWithoutALicence()
        NewDrawing()
        ' 1 bar is about 14.5038 psi, so 10 bar prints as 145.038 psi.
        Assert.Contains("10 bar = 145.038 psi", Run("HyDrawUnit", "10", "bar", "psi"))
    End Sub

    ''' <summary>
    ''' The line commands (no licence asked) draw from point to point on the layers that a new drawing has
    ''' from the add-in's drawing template.
    ''' </summary>
    <Fact>
    Public Sub TheLineCommandsDrawOnTheLayersOfTheNewDrawing()
        NewDrawing()
        ' Each command takes two points and an empty answer that ends it; FluidLine and
        ' DashedFluidLine both draw on ISO_LIN_FLU, UniversalLine on ISO_LIN_UNI.
        Run("FluidLine", "0,0", "10,0", "")
        Run("DashedFluidLine", "0,10", "10,10", "")
        Run("UniversalLine", "0,20", "10,20", "")
        Dim List As String = Run("LIST")
        Assert.Contains("layer ""ISO_LIN_FLU"" from (0,0,0) to (10,0,0)", List)
        Assert.Contains("layer ""ISO_LIN_FLU"" from (0,10,0) to (10,10,0)", List)
        Assert.Contains("layer ""ISO_LIN_UNI"" from (0,20,0) to (10,20,0)", List)
    End Sub

    <Fact>
    Public Sub ADoubleClickedJumpingReferenceIsEditedBehindTheCheckAnyOtherBlockByAttributeEdit()
        Dim doc As Document = NewDrawing()
        Dim valve As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(valve, "", "0,0"))
        ' In the system, as when the library explorer's insert command ends.
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(valve)
        Dim line As ObjectId = P017_SelsaRen.AddLine(doc, New Point2d(10, 5), New Point2d(30, 5))
        Dim reference As ObjectId = New HyDrawCAD_JumpingReferance.ClsJumpingReferance().InsertJumpingReference(line, "A", "2", "")
        ' The menu's double-click action as the add-in's start leaves it (010's RegisterDCA, run by a user or an earlier test, puts its own in).
        HyDrawCAD.HyDrawCommands.RegisterDoubleClickActionMethodForJumpingReference()
        ' DBLCLICK with a handle picks that entity; the jumping reference's action goes through
        ' the licence check and is refused there.
        Assert.Contains(New RenneRo.ResManager().GetString("LicenseCheckoutFailed"), Run("DBLCLICK " & reference.Handle.ToString()))
        ' AutoCAD's attribute editor asks for each attribute by its tag, its value the default that an empty answer keeps.
        Assert.Contains("SOLENOID1ID <Y1>", Run("DBLCLICK " & valve.Handle.ToString(), "V7", "", "", "Open", "", ""))
        Dim List As String = Run("LIST")
        Assert.Contains("attribute ITEM# = ""V7""", List)
        Assert.Contains("attribute SOLENOID1ID = ""Y1""", List)
        Assert.Contains("attribute SOLENOID1FUNCTION = ""Open""", List)
        ' The command ends as EATTEDIT: the objects manager takes the edited item ID.
        Assert.Equal("V7", HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(valve.Handle.Value.ToString).Symbol.ItemID.Value)
        ' The add-in's own implied selection is left empty once the edit ends.
        Assert.Null(HyDrawCAD_AutoCADAddin.VariablesNFunctions.ImpliedSelectedObjIDs)
    End Sub

    <Fact>
    Public Sub JumpingReferencesArePutOnFreeLineEndsInPairsFoundAndRenamedTogether()
        Dim doc As Document = NewDrawing()
        Symbol(doc, 0, 0)
        Dim first As ObjectId = P017_SelsaRen.AddLine(doc, New Point2d(10, 5), New Point2d(30, 5))
        Dim second As ObjectId = P017_SelsaRen.AddLine(doc, New Point2d(80, 5), New Point2d(60, 5))
        Dim third As ObjectId = P017_SelsaRen.AddLine(doc, New Point2d(0, 50), New Point2d(20, 50))
        Dim jr As New HyDrawCAD_JumpingReferance.ClsJumpingReferance
        ' Each reference goes on its line's free end: (30,5) for the first, whose start meets the
        ' symbol's port B at (10,5), and (60,5), the end point, for the second.
        Dim a As ObjectId = jr.InsertJumpingReference(first, "A", "2", "C4")
        Dim b As ObjectId = jr.InsertJumpingReference(second, "A", "1", "B3")
        AssertNear(New Point3d(30, 5, 0), Position(doc, a))
        AssertNear(New Point3d(60, 5, 0), Position(doc, b))
        ' XData order is name, number, the third value given, then "Pressure"; index 5 holds the
        ' line's handle as a decimal number string.
        Assert.Equal(New Object() {"A", "2", "C4", "Pressure"}, XData(doc, a, "JumpingReference").Take(4))
        Assert.Equal(CStr(XData(doc, a, "JumpingReference")(5)), CType(first.GetObject(OpenMode.ForRead), Entity).Handle.Value.ToString())
        Assert.Equal("A", Texts(doc, a)("REFERENCE").TextString)
        Assert.True(jr.CheckValidJumpingReference(a))
        Dim connections As New HyDrawCAD_Connections.Connections(doc)
        connections.ReadConnections()
        ' After ReadConnections the first line's end is joined to the reference, so the reference
        ' acts as a symbol at that end.
        Assert.Equal(a, connections(first).EndConnectedToSymbolID)
        ' A third of the name is refused; a line with no free end gets none.
        Assert.True(jr.InsertJumpingReference(third, "A", "3", "").IsNull)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.True(jr.FindMatchingForJumpingReferance(tr, a, "", "A", False, False))
            ' A match found is left as the implied selection, here just the partner b; an unknown
            ' name such as "Z" returns False.
            Assert.Equal({b}, doc.Editor.SelectImplied().Value.GetObjectIds())
            Assert.False(jr.FindMatchingForJumpingReferance(tr, a, "", "Z", False, False))
        End Using
        ' Renaming a also renames its partner b to "B", while b keeps its own number "1" and "B3".
        Assert.True(jr.RenameJumpingReference(a, "B", "5", "D1"))
        Assert.Equal(New Object() {"B", "5", "D1"}, XData(doc, a, "JumpingReference").Take(3))
        Assert.Equal(New Object() {"B", "1", "B3"}, XData(doc, b, "JumpingReference").Take(3))
        Assert.Equal("B", Texts(doc, b)("REFERENCE").TextString)
        ' The third line gets a reference once the name is new, so its earlier refusal came from
        ' the name; renaming a to "C", the name just used there, returns False.
        Assert.False(jr.InsertJumpingReference(third, "C", "", "").IsNull)
        Assert.False(jr.RenameJumpingReference(a, "C", "", ""))
    End Sub

    <Fact>
    Public Sub SymbolsAreStackedOnTheLowestCentredAndUnstackedTogether()
        Dim doc As Document = NewDrawing()
        Dim ids As New ObjectIdCollection({Symbol(doc, 30, 40), Symbol(doc, 0, 0), Symbol(doc, 60, 15)})
        ' Stacking goes by Y: the lowest symbol at (0,0) stays, and the others follow upward in Y
        ' order, the one from y=15 then the one from y=40, 10 units apart.
        Call New HyDrawCAD_AutoStack.AutoStack().StackSymbols(ids, True)
        AssertNear(New Point3d(0, 0, 0), Position(doc, ids(1)))
        AssertNear(New Point3d(0, 10, 0), Position(doc, ids(2)))
        AssertNear(New Point3d(0, 20, 0), Position(doc, ids(0)))
        ' All symbols of one stack share the first StacKData value; the stack's direction is
        ' stored as text after it.
        Assert.Equal(XData(doc, ids(1), "StacKData")(0), XData(doc, ids(0), "StacKData")(0))
        Assert.Equal(New Object() {CShort(2), "Vertical"}, XData(doc, ids(0), "StacKData").Skip(1))
        Dim side As New ObjectIdCollection({Symbol(doc, 100, 0), Symbol(doc, 130, 7)})
        ' Side by side: 100 + 10 of width + 0.5 + 0.5 of port circles puts the second symbol at
        ' x=111, its Y taken from the first (7 becomes 0).
        Call New HyDrawCAD_AutoStack.AutoStack().StackSymbols(side, False)
        ' Side by side the port circles (radius 0.5, on the left and right edges) touch.
        AssertNear(New Point3d(111, 0, 0), Position(doc, side(1)))
        ' Clearing from any member clears the whole stack and counts its three symbols; the
        ' side-by-side stack keeps its data.
        Assert.Equal(3, New HyDrawCAD_AutoStack.AutoStack().ClearStack(ids(2)))
        Assert.Empty(XData(doc, ids(0), "StacKData"))
        Assert.NotEmpty(XData(doc, side(0), "StacKData"))
    End Sub

    <Fact>
    Public Sub SymbolsAreAlignedOnAnEdgeOrCentreAndPortsLinedUpTheShorterWay()
        Dim doc As Document = NewDrawing()
        Dim reference As ObjectId = Symbol(doc, 0, 0)
        Dim a As ObjectId = Symbol(doc, 30, 7)
        Dim b As ObjectId = Symbol(doc, 50, -20)
        Dim align As New HyDrawCAD_AlignSymbols.AlignSymbols
        ' Same-type symbols aligned on the reference's top edge all end at y=0; Vertical then
        ' gives a the X of b, 50.
        align.AlignSymbols(New ObjectIdCollection({a, b, reference}), reference, "Top")
        AssertNear(New Point3d(30, 0, 0), Position(doc, a))
        AssertNear(New Point3d(50, 0, 0), Position(doc, b))
        align.AlignSymbols(New ObjectIdCollection({a}), b, "Vertical")
        AssertNear(New Point3d(50, 0, 0), Position(doc, a))
        ' Port B of the reference at (10,5); port A of the moved symbol, at (30,13), is the nearer to its pick.
        Dim c As ObjectId = Symbol(doc, 30, 8)
        ' Port A of c at (30,13) is moved onto port B's height, y=5, so c drops 8 from y=8 to y=0;
        ' a symbol aligned to itself returns False.
        Assert.True(align.AlignPorts(reference, New Point3d(10, 5, 0), c, New Point3d(31, 13, 0)))
        AssertNear(New Point3d(30, 0, 0), Position(doc, c))
        Assert.False(align.AlignPorts(c, Point3d.Origin, c, Point3d.Origin))
    End Sub

    <Fact>
    Public Sub ExternalPortNamesAreSetUprightAboveTheirPort()
        Dim doc As Document = NewDrawing()
        Dim port As ObjectId = Symbol(doc, 0, 0, "Port")
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim name As AttributeReference = tr.GetObject(CType(tr.GetObject(port, OpenMode.ForRead), BlockReference).AttributeCollection(0), OpenMode.ForWrite)
            name.Invisible = False
            name.Rotation = Math.PI / 2
            tr.Commit()
        End Using
        ' The one name text, made visible and upright beforehand, is counted, set level, centred
        ' at x=5 and put above y=10.
        Assert.Equal(1, New HyDrawCAD_AlignSymbols.AlignSymbols().AlignPortNames(New ObjectIdCollection({port})))
        Dim text As AttributeReference = Texts(doc, port)("ITEM#")
        Assert.Equal(0.0, text.Rotation)
        Assert.Equal(5.0, text.AlignmentPoint.X, 6)
        Assert.True(text.AlignmentPoint.Y > 10)
    End Sub

    <Fact>
    Public Sub PropertyTextsTurnBetweenLevelAndUprightTheItemIDStaysLevel()
        Dim doc As Document = NewDrawing()
        Dim valve As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(valve, "", "100,50"))
        Dim rotate As New HyDrawCAD_RotateDisplayText.clsRotateDisplayText
        ' Each call toggles the property texts: the first turns MODELCODE to π/2, the second back
        ' to 0, while ITEM# stays level.
        Assert.True(rotate.RotateDisplayText(New ObjectIdCollection({valve})) > 0)
        Assert.Equal(Math.PI / 2, Texts(doc, valve)("MODELCODE").Rotation, 6)
        Assert.Equal(0.0, Texts(doc, valve)("ITEM#").Rotation, 6)
        rotate.RotateDisplayText(New ObjectIdCollection({valve}))
        Assert.Equal(0.0, Texts(doc, valve)("MODELCODE").Rotation, 6)
    End Sub

    <Fact>
    Public Sub AnOrificeDiscIsInsertedAtTheSymbolsPortAsAnOrificeComponent()
        Dim doc As Document = NewDrawing()
        Dim valve As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(valve, "", "100,50"))
        Dim Port As Point3d
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Port = HyDrawCAD_AlignSymbols.AlignSymbols.PortPositions(tr, tr.GetObject(valve, OpenMode.ForRead)).Values.First()
        End Using
        ' "0,0" answers the point prompt and the output writer keeps the command's text off the
        ' console.
        HostIO.In = New StringReader("0,0" & vbLf)
        HostIO.Out = New StringWriter()
        Dim Message As String = ""
        Dim disc As ObjectId = New HyDrawCAD_InsertOrificeGauge.InsertOrificeDisk().InsertOrificeDisk(valve, Message)
        Assert.False(disc.IsNull, Message)
        AssertNear(Port, Position(doc, disc))
        Dim oSymbolProperty As New SymbolProperty(doc)
        Assert.True(oSymbolProperty.ISOrificeDisc(disc))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.Equal("Orifice Disc", oSymbolProperty.GetComponentType(tr.GetObject(disc, OpenMode.ForRead)))
        End Using
        ' The disc stores the valve's handle as Handle.ToString gives it, unlike the jumping
        ' reference, which stores Handle.Value as a decimal string.
        Assert.Equal(valve.Handle.ToString(), CStr(XData(doc, disc, "OrificeDisk")(1)))
    End Sub

    <Fact>
    Public Sub GaugePortsArePutOutFromThePortNumberedAndRefusedWhereASymbolLies()
        Dim doc As Document = NewDrawing()
        Dim valve As ObjectId = Symbol(doc, 0, 0)
        Dim settings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(doc)
        ' d is 10 in metric drawings and 10/25.4, about 0.3937, in imperial ones, so a gauge port
        ' sits the same real distance out from its port.
        Dim d As Double = If(settings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial, 10 / 25.4, 10)
        Dim gauge As New HyDrawCAD_GaugePort.EditSymbolPort
        Dim g1 As ObjectId = gauge.InsertGaugePort(valve, "B")
        Dim g2 As ObjectId = gauge.InsertGaugePort(valve, "A")
        ' Port B at (10,5) puts its gauge to the right at (10+d,5) and port A at (0,5) puts its
        ' gauge left at (-d,5); numbers follow insertion order, so the second gets the prefix with
        ' "2".
        AssertNear(New Point3d(10 + d, 5, 0), Position(doc, g1))
        AssertNear(New Point3d(-d, 5, 0), Position(doc, g2))
        Assert.Equal(settings.GaugePortPrefix & "2", Texts(doc, g2)("ITEM#").TextString)
        Assert.Equal(New Object() {settings.GaugePortPrefix & "1", valve.Handle.ToString(), "B", settings.GaugePortType, settings.GaugePortSize}, XData(doc, g1, "HyDrawGaugePort"))
        Assert.True(New SymbolProperty(doc).IsPortSymbol(g1))
        ' A symbol where the gauge port would go leaves the port without one.
        Dim lower As ObjectId = Symbol(doc, 0, 100)
        ' This symbol at (5+d,100) lies over (10+d,105), where the lower symbol's port B gauge
        ' would go, so no gauge is made.
        Symbol(doc, 5 + d, 100)
        Assert.True(gauge.InsertGaugePort(lower, "B").IsNull)
    End Sub

    <Fact>
    Public Sub PropertiesAreCopiedToSymbolsOfTheSourcesTypeOnly()
        Dim doc As Document = NewDrawing()
        Dim source As ObjectId = Symbol(doc, 0, 0)
        Dim same As ObjectId = Symbol(doc, 30, 0)
        Dim other As ObjectId = Symbol(doc, 60, 0, "Pump")
        Dim oSymbolProperty As New SymbolProperty(doc)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim props As New HyDrawSystem.Properties
            props.AddProperty(New HyDrawSystem.PropertySpec("ModelCode", "Model Code", "FV-43-24DC"))
            oSymbolProperty.SaveModelProperties(tr.GetObject(source, OpenMode.ForWrite), props)
            tr.Commit()
        End Using
        ' Only the Valve of the source's type counts: the Pump is skipped and the source itself,
        ' also in the list, is not counted.
        Assert.Equal(1, New HyDrawCAD_CopyProperties.ClsCopyProperty().CopyProperties(source, New ObjectIdCollection({same, other, source})))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.Equal("FV-43-24DC", oSymbolProperty.ReadModelProperties(tr.GetObject(same, OpenMode.ForRead))("ModelCode").Value)
            Assert.Null(oSymbolProperty.ReadModelProperties(tr.GetObject(other, OpenMode.ForRead))("ModelCode"))
        End Using
    End Sub

    ''' <summary>
    ''' The manifold data purge, answered OK, clears the symbols' data in a drawing whose extension dictionary
    ''' holds the add-in's settings and no manifold data.
    ''' </summary>
    <Fact>
    Public Sub ManifoldDataIsPurgedFromTheSymbolsWhenTheDrawingKeepsNoneOfItsOwn()
        For Each Command As String In {"eFASTPurgeData", "QMPurgeData"}
            Dim doc As Document = NewDrawing()
            ' Reading the settings first puts the add-in's settings into the drawing before the
            ' purge runs.
            HyDrawCAD2021_Utility.CUtility.ReadData(doc)
            Dim valve As ObjectId = Symbol(doc, 0, 0)
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                ' The application name must be registered before XData may carry it; 1001 names
                ' the application and 1000 holds the string.
                Dim app As New RegAppTableRecord With {.Name = "QMProperties"}
                CType(tr.GetObject(doc.Database.RegAppTableId, OpenMode.ForWrite), RegAppTable).Add(app)
                tr.AddNewlyCreatedDBObject(app, True)
                CType(tr.GetObject(valve, OpenMode.ForWrite), Entity).XData = New ResultBuffer(New TypedValue(1001, "QMProperties"), New TypedValue(1000, "Price=120"))
                tr.Commit()
            End Using
            ' The purge asks for confirmation; Answer clicks OK on that box, and the symbol's
            ' QMProperties data must then be gone.
            P009_HyDrawCADDataInterface.Answer(Sub() Run(Command), Sub(box) box.Controls.OfType(Of System.Windows.Forms.Button).First(Function(b) b.Text = "OK").PerformClick())
            Assert.Empty(XData(doc, valve, "QMProperties"))
        Next
    End Sub

End Class
