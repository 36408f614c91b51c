Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol
Imports OfficeOpenXml
Imports SelsaRen
Imports DatabaseServices = Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' The net list (017): its NetList command behind the licence check, which refuses here; past it,
''' the nets of a manifold made from its lines and ports, shown, renamed, given a pressure, saved
''' with OK, read back, exported to Excel and inserted as a table; the checks that stop a list.
''' </summary>
Public Class P017_SelsaRen
    Implements IDisposable, IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' A symbol as the insert writes one: a 10 x 10 block with PORT blocks "A" at (0,5) and "B" at
    ''' (10,5), placed at X,Y, its short XML in "VESTHyDraw" XData, its component XML (internal
    ''' properties, ModelData) in its Xrecord and its ITEM# attribute. Its texts are hidden, so that
    ''' its extents, about whose centre it turns and flips, are the outline's.
    ''' </summary>
    Friend Shared Function AddSymbol(ByVal doc As Document, ByVal X As Double, ByVal Y As Double, ByVal ItemID As String,
                                     Optional ByVal ComponentType As String = "Valve", Optional ByVal Group As String = "Valves",
                                     Optional ByVal ModelData As String = "", Optional ByVal IncludedinPartsList As String = "True") As ObjectId
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite)
            If Not bt.Has("PORT") Then
                Dim port As New BlockTableRecord With {.Name = "PORT"}
                bt.Add(port)
                tr.AddNewlyCreatedDBObject(port, True)
                For Each e As Entity In New Entity() {New Circle(Point3d.Origin, Vector3d.ZAxis, 0.5), New AttributeDefinition With {.Tag = "PORT_NAME"}}
                    port.AppendEntity(e)
                    tr.AddNewlyCreatedDBObject(e, True)
                Next
            End If
            Dim def As New BlockTableRecord With {.Name = "SYM" & bt.Cast(Of ObjectId).Count()}
            bt.Add(def)
            tr.AddNewlyCreatedDBObject(def, True)
            Dim outline As New Polyline
            For Each p As Point2d In {New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 10), New Point2d(0, 10)}
                outline.AddVertexAt(outline.NumberOfVertices, p, 0, 0, 0)
            Next
            outline.Closed = True
            def.AppendEntity(outline)
            tr.AddNewlyCreatedDBObject(outline, True)
            For Each port As KeyValuePair(Of String, Point3d) In {New KeyValuePair(Of String, Point3d)("A", New Point3d(0, 5, 0)), New KeyValuePair(Of String, Point3d)("B", New Point3d(10, 5, 0))}
                Dim pr As New BlockReference(port.Value, bt("PORT"))
                def.AppendEntity(pr)
                tr.AddNewlyCreatedDBObject(pr, True)
                Dim name As New AttributeReference(port.Value, port.Key, "PORT_NAME", doc.Database.Textstyle) With {.Invisible = True}
                pr.AttributeCollection.AppendAttribute(name)
                tr.AddNewlyCreatedDBObject(name, True)
            Next
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim br As New BlockReference(New Point3d(X, Y, 0), def.ObjectId)
            ms.AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
            Dim xml As String = "<Component><InternalProperties>" & Prop("ComponentType", ComponentType) & Prop("ComponentGroup", Group) & Prop("IncludedinPartsList", IncludedinPartsList) &
                                "</InternalProperties><ModelData>" & ModelData & "</ModelData><DesignData>" & Prop("DesignPressure", "") & "</DesignData></Component>"
            SymbolProperty.AddXRecordData(tr, br, SymbolProperty.GetBufferFromString(xml, "VESTHyDraw"))
            Dim summary As String = "<SymbolProperties>" & Prop("ComponentType", ComponentType) & Prop("ComponentTypeGroup", Group) & Prop("IsSubSystem", "False") & "</SymbolProperties>"
            SymbolProperty.AddXDataToEntity(doc, tr, br, SymbolProperty.GetBufferFromString(summary, "VESTHyDraw"), "VESTHyDraw")
            Dim att As New AttributeReference(New Point3d(X + 11, Y + 11, 0), ItemID, "ITEM#", doc.Database.Textstyle) With {.Invisible = True}
            br.AttributeCollection.AppendAttribute(att)
            tr.AddNewlyCreatedDBObject(att, True)
            tr.Commit()
            Return br.ObjectId
        End Using
    End Function

    Friend Shared Function Prop(ByVal Name As String, ByVal Value As String) As String
        Return String.Format("<Property InternalName=""{0}"" DisplayName=""{0}"" Value=""{1}""></Property>", Name, Value)
    End Function

    ''' <summary>
    ''' A connection line as 007 draws one: a polyline with "VESTHyDraw" XData and its properties.
    ''' </summary>
    Friend Shared Function AddLine(ByVal doc As Document, ByVal a As Point2d, ByVal b As Point2d) As ObjectId
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim line As New Polyline
            line.AddVertexAt(0, a, 0, 0, 0)
            line.AddVertexAt(1, b, 0, 0, 0)
            Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite)
            ms.AppendEntity(line)
            tr.AddNewlyCreatedDBObject(line, True)
            SymbolProperty.AddXDataToEntity(doc, tr, line, New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), New TypedValue(DxfCode.ExtendedDataAsciiString, "Connection")), "VESTHyDraw")
            SymbolProperty.AddXRecordData(tr, line, SymbolProperty.GetBufferFromString("<Connection><InternalProperties>" & Prop("Connection", "Pressure") &
                                          "</InternalProperties><ModelData></ModelData><DesignData>" & Prop("DesignPressure", "") & "</DesignData></Connection>", "VESTHyDraw"))
            tr.Commit()
            Return line.ObjectId
        End Using
    End Function

    ''' <summary>
    ''' The manifold's envelope: a closed rectangle with "VESTHyDrawEnv" XData.
    ''' </summary>
    Friend Shared Function AddEnvelope(ByVal doc As Document, ByVal MinX As Double, ByVal MinY As Double, ByVal MaxX As Double, ByVal MaxY As Double) As ObjectId
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim env As New Polyline
            For Each p As Point2d In {New Point2d(MinX, MinY), New Point2d(MaxX, MinY), New Point2d(MaxX, MaxY), New Point2d(MinX, MaxY)}
                env.AddVertexAt(env.NumberOfVertices, p, 0, 0, 0)
            Next
            env.Closed = True
            Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite)
            ms.AppendEntity(env)
            tr.AddNewlyCreatedDBObject(env, True)
            SymbolProperty.AddXDataToEntity(doc, tr, env, SymbolProperty.GetBufferFromString("<Envelope></Envelope>", "VESTHyDrawEnv"), "VESTHyDrawEnv")
            tr.Commit()
            Return env.ObjectId
        End Using
    End Function

    ''' <summary>
    ''' Pump P1 at (0,0) and valve V1 at (30,0) in an envelope; line 1 from P1's B to V1's A, line 2
    ''' from V1's B on to P1's A round the bottom. Returns the envelope.
    ''' </summary>
    Friend Shared Function TwoNets(ByVal doc As Document, ByRef Line1 As ObjectId, ByRef Line2 As ObjectId, Optional ByVal ValveID As String = "V1") As ObjectId
        AddSymbol(doc, 0, 0, "P1", "Pump", "Pumps")
        AddSymbol(doc, 30, 0, ValveID)
        Line1 = AddLine(doc, New Point2d(10, 5), New Point2d(30, 5))
        Line2 = AddLine(doc, New Point2d(40, 5), New Point2d(0, 5))
        Return AddEnvelope(doc, -5, -5, 45, 15)
    End Function

    Private ReadOnly messages As New List(Of String)
    Private ReadOnly closer As Timer

    ''' <summary>
    ''' The plug-ins as the host loads them: the objects manager keeps each drawing's system.
    ''' </summary>
    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(GetType(HyDrawCAD_Connections.CreateConnection).Assembly.Location)
        Host.Load(GetType(CNetList).Assembly.Location)
        closer = CloseMessages(messages)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Stop()
    End Sub

    ''' <summary>
    ''' Notes and closes each message box that opens.
    ''' </summary>
    Friend Shared Function CloseMessages(ByVal Into As List(Of String)) As Timer
        Dim tm As New Timer() With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
                                    If f.Visible AndAlso f.GetType().Name = "MessageBoxForm" Then
                                        Into.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                                        f.Close()
                                    End If
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>
    ''' What NetList does once the licence is granted: the window prepared for the envelope picked
    ''' at the prompt and shown; Nothing when it does not open.
    ''' </summary>
    Private Function OpenNetList(ByVal Envelope As ObjectId) As FShowNetList
        FShowNetList.SetResourceManager(New RenneRo.ResManager)
        Dim fShow As New FShowNetList
        HostIO.In = New StringReader(Envelope.Handle.ToString() & vbLf)
        If Not fShow.PrepareNetInfo() Then Return Nothing
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(fShow)
        CNetList.isinitialize = True
        Return fShow
    End Function

    Private Shared Function Grid(ByVal f As Form) As DataGridView
        Return CType(f.Controls.Find("NetListDataGridView", True)(0), DataGridView)
    End Function

    Private Shared Function Rows(ByVal f As Form) As List(Of String)
        Return Grid(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("NetName").Value) & ": " & CStr(r.Cells("NetList").Value)).ToList()
    End Function

    Private Shared Sub Click(ByVal f As Form, ByVal Name As String)
        CType(f.Controls.Find(Name, True)(0), Button).PerformClick()
    End Sub

    Private Shared Function NetOfLine(ByVal Line As ObjectId) As String
        Using tr As Transaction = Line.Database.TransactionManager.StartTransaction()
            Dim rb As ResultBuffer = CType(tr.GetObject(Line, OpenMode.ForRead), Entity).GetXDataForApplication("HyDrawNetInfo")
            Return If(rb Is Nothing, "", CStr(rb.AsArray()(1).Value))
        End Using
    End Function

    Private Shared Function ErrorDots(ByVal doc As Document) As Integer
        Return Run("LIST").Split(CChar(vbLf)).Count(Function(l) l.Contains("block ""HyDrawNetListErrorDot"""))
    End Function

    <Fact>
    Public Sub TheNetListCommandIsRefusedWithoutALicence()
        Dim l1, l2 As ObjectId
        TwoNets(NewDrawing(), l1, l2)
        Dim before As Integer = System.Windows.Forms.Application.OpenForms.OfType(Of FShowNetList).Count()
        Run("NetList")
        Assert.Equal(before, System.Windows.Forms.Application.OpenForms.OfType(Of FShowNetList).Count())
        Assert.False(CNetList.isinitialize)
    End Sub

    <Fact>
    Public Sub EachRunOfJoinedLinesIsANetOfThePortsItReachesAndOKSavesIt()
        Dim doc As Document = NewDrawing()
        Dim l1, l2 As ObjectId
        Dim f As FShowNetList = OpenNetList(TwoNets(doc, l1, l2))
        Assert.Equal({"NET-1: P1-B, V1-A", "NET-2: V1-B, P1-A"}, Rows(f))
        Click(f, "cmdOK")
        Assert.False(CNetList.isinitialize)
        Assert.Equal("NET-1", NetOfLine(l1))
        Assert.Equal("NET-2", NetOfLine(l2))
        Assert.Contains("NetName = ""NET-1""", Run("LIST"))
    End Sub

    Private Shared Function Typed(ByVal Point As Point3d) As String
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:R},{1:R}", Point.X, Point.Y)
    End Function

    ''' <summary>
    ''' Lines drawn with the connection command, typed (so of the first type of the connection
    ''' settings), between ports of the library's valve and pump as the insert places them: from the
    ''' valve's P round a corner to the pump's P, and from the valve's A to a free point. They lie on the
    ''' type's layer, enter the objects manager's system and are the nets of the list; a cancelled
    ''' first point draws nothing.
    ''' </summary>
    <Fact>
    Public Sub LinesDrawnWithTheConnectionCommandFromPortToPortAreListedAsNets()
        ShippedSettings()
        Dim doc As Document = NewDrawing()
        Dim Valve As ObjectId = P023_GallaNo.Insert("Valves\Valvesdwg", "VALVE_43.dwg", "Directional Valve", "FV-43-24DC", "0,0")
        Dim Pump As ObjectId = P023_GallaNo.Insert("Pumps\Pumpsdwg", "PUMP_FIXED.dwg", "Pump", "NWP-16-210", "3,0")
        Dim ValveP, ValveA, PumpP As Point3d
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            ValveP = P015_HyDrawCADInsertSymbol.PortPosition(tr, tr.GetObject(Valve, OpenMode.ForRead), "P")
            ValveA = P015_HyDrawCADInsertSymbol.PortPosition(tr, tr.GetObject(Valve, OpenMode.ForRead), "A")
            PumpP = P015_HyDrawCADInsertSymbol.PortPosition(tr, tr.GetObject(Pump, OpenMode.ForRead), "P")
        End Using
        Dim Before As String = Run("LIST")
        Run("CustomLine", "*Cancel*")
        Assert.Equal(Before, Run("LIST"))
        Run("CustomLine", Typed(ValveP), Typed(New Point3d(PumpP.X, ValveP.Y, 0)), Typed(PumpP), "")
        Run("CustomLine", Typed(ValveA), "@0,1", "")
        Dim Lines As List(Of Polyline) = CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).
            Select(Function(id) TryCast(id.GetObject(OpenMode.ForRead), Polyline)).Where(Function(l) l IsNot Nothing).ToList()
        Assert.Equal({"HYD_PRESSURE", "HYD_PRESSURE"}, Lines.Select(Function(l) l.Layer))
        Assert.All(Lines, Sub(l) Assert.NotNull(HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(l.Handle.Value)))
        Dim f As FShowNetList = OpenNetList(AddEnvelope(doc, -2, -2, 5, 3))
        Assert.Equal({"NET-1: 1-P, 2-P", "NET-2: 1-A"}, Rows(f))
        Click(f, "ButCancel")
    End Sub

    <Fact>
    Public Sub ARenamedNetWithItsPressureIsKeptInTheDrawingAndReadBack()
        Dim doc As Document = NewDrawing()
        Dim l1, l2 As ObjectId
        Dim env As ObjectId = TwoNets(doc, l1, l2)
        Dim f As FShowNetList = OpenNetList(env)
        Grid(f).Rows(0).Cells("NetName").Value = "SUPPLY"
        Grid(f).Rows(0).Cells("NetPressure").Value = "210"
        ' A name that another net has is refused.
        Grid(f).Rows(1).Cells("NetName").Value = "supply"
        Assert.Equal("NET-2", Grid(f).Rows(1).Cells("NetName").Value)
        Assert.Equal({"supply Already exists enter a different name"}, messages)
        Click(f, "cmdOK")
        Assert.Equal("SUPPLY", NetOfLine(l1))
        Dim design As New SymbolProperty(doc)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.Equal("210", design.ReadSymbolProperties(tr.GetObject(l1, OpenMode.ForRead), "DesignData")("DesignPressure").Value)
        End Using
        f = OpenNetList(env)
        Assert.Equal({"NET-1: P1-A, V1-B", "SUPPLY: P1-B, V1-A"}, Rows(f))
        Assert.Equal("210", Grid(f).Rows(1).Cells("NetPressure").Value)
        ' A name with an ampersand is stored in the symbols' XML and read back under that name.
        Grid(f).Rows(1).Cells("NetName").Value = "P&T"
        Click(f, "cmdOK")
        f = OpenNetList(env)
        Assert.Single(messages)
        Assert.Equal({"NET-1: P1-A, V1-B", "P&T: P1-B, V1-A"}, Rows(f))
        Click(f, "ButCancel")
    End Sub

    ''' <summary>
    ''' A net list format of the user's without the pressure column: the nets are shown with their status.
    ''' </summary>
    <Fact>
    Public Sub AFormatWithoutThePressureColumnShowsTheNetsAndTheirStatus()
        Dim Lists As String = New HyDrawCAD2021_Utility.CUtility().ListsSettingsFile
        Dim Saved As String = File.ReadAllText(Lists)
        File.WriteAllText(Lists, Text.RegularExpressions.Regex.Replace(Saved, "<Column [^>]*InternalName=""NetPressure""[^>]*/>", ""))
        Try
            Dim l1, l2 As ObjectId
            Dim f As FShowNetList = OpenNetList(TwoNets(NewDrawing(), l1, l2))
            Assert.Equal({"NET-1: P1-B, V1-A", "NET-2: V1-B, P1-A"}, Rows(f))
            Assert.All(Grid(f).Rows.Cast(Of DataGridViewRow), Sub(r) Assert.IsType(Of System.Drawing.Bitmap)(r.Cells("Status").Value))
            Click(f, "ButCancel")
        Finally
            File.WriteAllText(Lists, Saved)
        End Try
    End Sub

    <Fact>
    Public Sub ALineDrawnAfterTheListWasSavedIsReportedAndRecreateTakesItIn()
        Dim doc As Document = NewDrawing()
        Dim l1, l2 As ObjectId
        Dim env As ObjectId = TwoNets(doc, l1, l2)
        Click(OpenNetList(env), "cmdOK")
        Run("ERASE", l2.Handle.ToString(), "")
        Dim l3 As ObjectId = AddLine(doc, New Point2d(40, 5), New Point2d(0, 5))
        Dim f As FShowNetList = OpenNetList(env)
        Assert.Equal(1, messages.Count)
        Assert.StartsWith("Net information has changed", messages(0))
        Click(f, "BtnRecreate")
        Assert.Equal({"NET-1: P1-B, V1-A", "NET-2: V1-B, P1-A"}, Rows(f))
        Click(f, "cmdOK")
        Assert.Equal("NET-2", NetOfLine(l3))
    End Sub

    <Fact>
    Public Sub AFreePortAndAFreeLineEndGetErrorDotsThatClearErrorFlagsErases()
        Dim doc As Document = NewDrawing()
        AddSymbol(doc, 0, 0, "P1", "Pump", "Pumps")
        AddSymbol(doc, 30, 0, "V1")
        AddLine(doc, New Point2d(10, 5), New Point2d(30, 5))
        AddLine(doc, New Point2d(40, 5), New Point2d(50, 5))
        Dim f As FShowNetList = OpenNetList(AddEnvelope(doc, -5, -5, 55, 15))
        ' P1's port A is free, and so is the end of the second line.
        Assert.Equal(2, ErrorDots(doc))
        Assert.Equal({"NET-1: P1-B, V1-A", "NET-2: V1-B"}, Rows(f))
        ' Recreating the list replaces the dots instead of adding to them.
        Click(f, "BtnRecreate")
        Assert.Equal(2, ErrorDots(doc))
        Click(f, "cmdClearDots")
        Assert.Equal(0, ErrorDots(doc))
        Click(f, "ButCancel")
    End Sub

    <Fact>
    Public Sub ARepeatedItemIDStopsTheListWithItsMessage()
        Dim doc As Document = NewDrawing()
        Dim l1, l2 As ObjectId
        Assert.Null(OpenNetList(TwoNets(doc, l1, l2, "P1")))
        Assert.Equal({"Item ID P1 Is used for multiple symbols"}, messages.Select(Function(m) m.Trim()))
    End Sub

    <Fact>
    Public Sub ExportWritesTheNetsToAWorkbookAndInsertPlacesThemAsATable()
        Dim doc As Document = NewDrawing()
        Dim l1, l2 As ObjectId
        Dim f As FShowNetList = OpenNetList(TwoNets(doc, l1, l2))
        Dim xlsx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        P011_PeldeZo.AnswerSaveDialog(xlsx)
        Click(f, "cmdExport")
        Using p As New ExcelPackage(New FileInfo(xlsx))
            Dim sheet As ExcelWorksheet = p.Workbook.Worksheets(1)
            Assert.Equal({"Net", "NET-1", "P1-B, V1-A", "NET-2"}, {sheet.Cells(1, 1).Text, sheet.Cells(2, 1).Text, sheet.Cells(2, 3).Text, sheet.Cells(3, 1).Text})
        End Using
        File.Delete(xlsx)
        HostIO.In = New StringReader("100,50" & vbLf & "200,0" & vbLf)
        Click(f, "ButtInsert")
        Dim table As DatabaseServices.Table = CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).
            Select(Function(id) TryCast(id.GetObject(OpenMode.ForRead), DatabaseServices.Table)).Single(Function(t) t IsNot Nothing)
        Assert.Equal(New Point3d(100, 50, 0), table.Position)
        Assert.Equal({"Net", "NET-1", "NET-2"}, Enumerable.Range(0, 3).Select(Function(r) table.Cells(r, 0).TextString))
        Assert.Equal("V1-B, P1-A", table.Cells(2, 2).TextString)
        Click(f, "ButCancel")
    End Sub

End Class
