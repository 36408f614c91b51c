' Tests that load the plug-in into the host, build drawings and drive the common commands, then
' read the result back in read-only transactions. Commands run either by name through Run, with
' their prompt answers as arguments, or by direct calls on CCommand, with HostIO.In giving the
' typed lines. Each test calls LoadPlugIn and NewDrawing before anything else, because the
' commands and the symbols they act on exist only after that. AddSymbol and AddConnectionLine lay
' out the fixtures. PortPosition and PortPick find a port through the attribute text on a block
' nested in the symbol's definition.
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_InsertSymbol
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode

''' <summary>
''' The common commands (007) through the host: symbols moved, rotated, flipped, deleted and given
''' terminators; the selection that every command starts with.
''' </summary>
Public Class P007_HyDrawCADCommonFunction
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' Loads the assembly that defines CCommand into the host, so that Run can find the commands by
    ''' name; every test starts with this call.
    ''' </summary>
    Private Shared Sub LoadPlugIn()
        Host.Load(GetType(CCommand).Assembly.Location)
    End Sub

    ''' <summary>
    ''' A symbol as the insert writes one: a block (an outline 10 x 10 and two PORT blocks, "A" at
    ''' (0,5) and "B" at (10,5)) placed at X,Y, with its short XML in "VESTHyDraw" XData, its
    ''' component XML in its Xrecord and an ITEM# attribute. Its texts are hidden, so that its
    ''' extents, about whose centre it turns and flips, are the outline's.
    ''' </summary>
    Friend Shared Function AddSymbol(ByVal doc As Document, ByVal X As Double, ByVal Y As Double, Optional ByVal ComponentType As String = "Valve", Optional ByVal ItemID As String = "V1", Optional ByVal Group As String = "Valves") As ObjectId
        ' Passes ItemID before ComponentType, which is the order P017_SelsaRen.AddSymbol takes
        ' them, so the two must not be swapped when calling through.
        Return P017_SelsaRen.AddSymbol(doc, X, Y, ItemID, ComponentType, Group)
    End Function

    ''' <summary>
    ''' Where the symbol's port with this name now lies in the drawing.
    ''' </summary>
    Private Shared Function PortPosition(ByVal SymbolID As ObjectId, ByVal Name As String) As Point3d
        ' The transaction is never committed, so disposing it only ends the read. Each nested
        ' BlockReference in the symbol's definition is a candidate port; its position is in block
        ' coordinates and BlockTransform carries it into the drawing. For example, port A at (0,5)
        ' of a symbol moved by (5,3) comes out at (5,8).
        Using tr As Transaction = SymbolID.Database.TransactionManager.StartTransaction()
            Dim br As BlockReference = tr.GetObject(SymbolID, OpenMode.ForRead)
            For Each id As ObjectId In CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim port As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If port Is Nothing Then Continue For
                For Each aid As ObjectId In port.AttributeCollection
                    If CType(tr.GetObject(aid, OpenMode.ForRead), AttributeReference).TextString = Name Then Return port.Position.TransformBy(br.BlockTransform)
                Next
            Next
        End Using
        ' Reached only when no nested block has an attribute with that text; throwing makes a
        ' wrong port name fail the test by name instead of yielding a point.
        Throw New InvalidOperationException("no port " & Name)
    End Function

    ''' <summary>
    ''' The pick of a symbol's port as a user makes it: the symbol, then the port's name in it.
    ''' </summary>
    Private Shared Function PortPick(ByVal SymbolID As ObjectId, ByVal Name As String) As String
        ' Walks the definition as PortPosition does, but returns the symbol's handle and the port
        ' attribute's handle joined by "/", which is the text a port pick takes as a prompt
        ' answer.
        Using tr As Transaction = SymbolID.Database.TransactionManager.StartTransaction()
            Dim br As BlockReference = tr.GetObject(SymbolID, OpenMode.ForRead)
            For Each id As ObjectId In CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim port As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If port Is Nothing Then Continue For
                For Each aid As ObjectId In port.AttributeCollection
                    If CType(tr.GetObject(aid, OpenMode.ForRead), AttributeReference).TextString = Name Then Return SymbolID.Handle.ToString() & "/" & aid.Handle.ToString()
                Next
            Next
        End Using
        ' With no matching port the empty string is returned and handed to the command as is.
        Return ""
    End Function

    Private Shared Sub AssertNear(ByVal Expected As Point3d, ByVal Actual As Point3d)
        ' Absolute distance below 1e-6 drawing units, so exact arithmetic is expected; the message
        ' shows both points in full when it fails.
        Assert.True(Expected.DistanceTo(Actual) < 0.000001, "expected " & Expected.ToString() & ", got " & Actual.ToString())
    End Sub

    <Fact>
    Public Sub MoveTakesTheSymbolFromTheBasePointToTheSecondPoint()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        Dim sym As ObjectId = AddSymbol(doc, 0, 0)
        ' A connection line a drawing unit (an inch) above where the ports land runs past them: the symbol is not put on it.
        AddConnectionLine(doc, New Point3d(-20, 9, 0), New Point3d(40, 9, 0))
        ' The base point (2,2) and second point (7,5) give a displacement of (5,3), so the symbol
        ' inserted at the origin must end at (5,3).
        Run("HyDrawMove", sym.Handle.ToString(), "2,2", "7,5")
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            AssertNear(New Point3d(5, 3, 0), CType(tr.GetObject(sym, OpenMode.ForRead), BlockReference).Position)
        End Using
        ' Port A, at (0,5) in the block, moves by the same (5,3) to (5,8), one unit below the line
        ' at Y 9.
        AssertNear(New Point3d(5, 8, 0), PortPosition(sym, "A"))
    End Sub

    ''' <summary>
    ''' A drawing not started from the add-in's template lacks the envelope layer: EnvelopeLine then
    ''' draws nothing and leaves the current linetype as it was.
    ''' </summary>
    <Fact>
    Public Sub EnvelopeLineInADrawingWithoutItsLayerLeavesTheLinetypeAsItWas()
        LoadPlugIn()
        NewDrawing()
        ' A second, empty document is added and becomes the one the command works in, so the
        ' envelope layer that NewDrawing's drawing has is absent.
        Core.Application.DocumentManager.Add("")
        ' Read before the command so that any change the command makes to the current linetype is
        ' seen.
        Dim Before As Object = Core.Application.GetSystemVariable("CELTYPE")
        Try
            CCommand.DrawEnvelopeLine()
            Assert.Equal(Before, Core.Application.GetSystemVariable("CELTYPE"))
        Finally
            ' Restored in Finally, so a failed assertion does not leave a changed linetype for the
            ' tests that follow in the same host.
            Core.Application.SetSystemVariable("CELTYPE", Before)
        End Try
    End Sub

    ''' <summary>
    ''' InsPoint under a user coordinate system 10 along X: the point typed in it, (1,1), is (11,1) of
    ''' the drawing, where the marker goes.
    ''' </summary>
    <Fact>
    Public Sub InsPointMarksThePointTypedInTheUserCoordinateSystem()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        ' The user coordinate system is shifted by (10,0,0), so a typed point (1,1) lies at world
        ' (11,1).
        doc.Editor.CurrentUserCoordinateSystem = Matrix3d.Displacement(New Vector3d(10, 0, 0))
        ' The single line answers the command's point prompt.
        HostIO.In = New IO.StringReader("1,1" & vbLf)
        CCommand.ChangeInsertionPoint()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            ' Single requires exactly one DBPoint in model space, so the command must add one
            ' marker and no more.
            AssertNear(New Point3d(11, 1, 0), ms.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of DBPoint).Single().Position)
        End Using
    End Sub

    <Fact>
    Public Sub RotateLeftTurnsThePortsAQuarterCounterclockwiseAboutTheSymbolsCentre()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        Dim sym As ObjectId = AddSymbol(doc, 0, 0)
        ' The outline is 10 x 10 at the origin, so its centre is (5,5). Port A at (0,5) is (-5,0)
        ' from the centre; a quarter turn counterclockwise makes that (0,-5), which puts A at
        ' (5,0). Port B, (5,0) from the centre, goes to (0,5) from it and lands at (5,10).
        Run("RotateLeft", sym.Handle.ToString())
        AssertNear(New Point3d(5, 0, 0), PortPosition(sym, "A"))
        AssertNear(New Point3d(5, 10, 0), PortPosition(sym, "B"))
    End Sub

    <Fact>
    Public Sub FlipHorizontalSwapsLeftAndRightAndVerticalSwapsTopAndBottom()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        Dim sym As ObjectId = AddSymbol(doc, 0, 0)
        Dim cmd As New CCommand(doc)
        ' True is the horizontal flip. Port B at (10,5) is expected at (-10,5), its mirror across
        ' the line X 0 through the insertion point, while port A at (0,5) stays put.
        cmd.MirrorSymbols(New ObjectIdCollection({sym}), True)
        AssertNear(New Point3d(-10, 5, 0), PortPosition(sym, "B"))
        ' The vertical flip then takes A from (0,5) to (0,-5), its mirror across Y 0.
        cmd.MirrorSymbols(New ObjectIdCollection({sym}), False)
        AssertNear(New Point3d(0, -5, 0), PortPosition(sym, "A"))
    End Sub

    ''' <summary>
    ''' The library's valve at (100,50), flipped both ways: its texts and balloon stay beside it, and
    ''' turned afterwards it stays in place.
    ''' </summary>
    <Fact>
    Public Sub AFlippedValveKeepsItsTextsAndBalloonBesideItAndTurnsInPlace()
        LoadPlugIn()
        ' Loads the objects manager as well, since the library valve and its balloon are inserted
        ' through it.
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Dim doc As Document = NewDrawing()
        Dim sym As ObjectId
        ' sym is passed by reference and filled by InsertValve; the point string answers the
        ' insertion prompt.
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(sym, "", "100,50"))
        Dim cmd As New CCommand(doc)
        cmd.MirrorSymbols(New ObjectIdCollection({sym}), True)
        cmd.MirrorSymbols(New ObjectIdCollection({sym}), False)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim br As BlockReference = tr.GetObject(sym, OpenMode.ForRead)
            Dim Texts As List(Of Entity) = br.AttributeCollection.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
            Texts.AddRange(New SymbolProperty(doc).GetSymbolBalloonIDs(tr, sym.Handle).Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)))
            ' More than three entities are required, so that the check below covers attributes and
            ' balloon items and not just one or two.
            Assert.True(Texts.Count > 3)
            For Each Text As Entity In Texts
                ' Every text and balloon entity must keep the lower-left corner of its extents
                ' within 5 units of (100,50), whatever the two flips did to it.
                Assert.True(Text.GeometricExtents.MinPoint.DistanceTo(New Point3d(100, 50, 0)) < 5, Text.GeometricExtents.MinPoint.ToString())
            Next
        End Using
        Run("RotateLeft", sym.Handle.ToString())
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            ' After the turn the same ObjectId must still be live, and its position must stay
            ' within 5 units of the insertion point.
            Assert.False(sym.IsErased)
            Assert.True(CType(tr.GetObject(sym, OpenMode.ForRead), BlockReference).Position.DistanceTo(New Point3d(100, 50, 0)) < 5)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteSymbolErasesTheSymbolAndItsTerminator()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        Dim sym As ObjectId = AddSymbol(doc, 0, 0)
        ' The pick of port B places the terminator, and "*Cancel*" answers the command's next
        ' prompt so that it ends.
        Run("Ter", PortPick(sym, "B"), "*Cancel*")
        Run("DeleteSymbol", sym.Handle.ToString())
        Assert.True(sym.IsErased)
        ' The LIST output no longer names the terminator's block, which shows that it was erased
        ' together with the symbol.
        Assert.DoesNotContain("PortTerminator", Run("LIST"))
    End Sub

    <Fact>
    Public Sub TerPutsATerminatorOnThePortThatFollowsTheSymbol()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        Dim sym As ObjectId = AddSymbol(doc, 0, 0)
        ' Port B lies at (10,5), so the terminator is expected there before the move.
        Run("Ter", PortPick(sym, "B"), "*Cancel*")
        Dim list As String = Run("LIST")
        Assert.Contains("PortTerminator", list)
        Assert.Contains("HyDrawTerminator", list)
        ' A move by (0,20) takes port B to (10,25).
        Run("HyDrawMove", sym.Handle.ToString(), "0,0", "0,20")
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim ter As BlockReference = ms.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of BlockReference).Single(Function(b) b.Name = "PortTerminator")
            ' Single by block name requires exactly one terminator, and it must have followed the
            ' port to (10,25).
            AssertNear(New Point3d(10, 25, 0), ter.Position)
        End Using
    End Sub

    <Fact>
    Public Sub FluidLineDrawsALineOnTheFluidLayerFromPortToPort()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        ' The first symbol's port B lies at (10,5) and the second, at X 30, has port A at (30,5);
        ' the typed points match these.
        Dim pump As ObjectId = AddSymbol(doc, 0, 0)
        Dim valve As ObjectId = AddSymbol(doc, 30, 0)
        Dim from As Point3d = PortPosition(pump, "B"), [to] As Point3d = PortPosition(valve, "A")
        ' Two points, then an empty line that ends the point prompts.
        HostIO.In = New IO.StringReader(String.Join(vbLf, "10,5", "30,5", "") & vbLf)
        CCommand.DrawFluidLine(False)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            ' Single means the command drew one Line entity and nothing else of that type.
            Dim line As Line = ms.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Line).Single()
            Assert.Equal("ISO_LIN_FLU", line.Layer)
            AssertNear(from, line.StartPoint)
            AssertNear([to], line.EndPoint)
            ' The current layer is "0" again after drawing, although the line itself went on the
            ' fluid layer.
            Assert.Equal("0", CType(tr.GetObject(doc.Database.Clayer, OpenMode.ForRead), LayerTableRecord).Name)
        End Using
    End Sub

    <Fact>
    Public Sub EnvelopeLineDrawsAClosedRectangleAndHyDrawTextATextEachOnItsLayer()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        ' The first two points are the envelope's corners; 1,1, two empty lines and P1 answer
        ' DrawText's prompts in turn.
        HostIO.In = New IO.StringReader(String.Join(vbLf, "0,0", "10,5", "1,1", "", "", "P1") & vbLf)
        CCommand.DrawEnvelopeLine()
        CCommand.DrawText()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim Entities As List(Of Entity) = ms.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
            Dim Rectangle As Polyline = Entities.OfType(Of Polyline).Single()
            Assert.Equal("ISO_LIN_ASS", Rectangle.Layer)
            Assert.True(Rectangle.Closed)
            ' The corners must come in this order, starting at the first point picked and going
            ' counterclockwise.
            Assert.Equal({"(0,0)", "(10,0)", "(10,5)", "(0,5)"}, Enumerable.Range(0, Rectangle.NumberOfVertices).Select(Function(i) Rectangle.GetPoint2dAt(i).ToString()))
            Dim Text As DBText = Entities.OfType(Of DBText).Single()
            Assert.Equal("ISO_TEX_DES", Text.Layer)
            Assert.Equal("P1", Text.TextString)
            AssertNear(New Point3d(1, 1, 0), Text.Position)
            ' As with the fluid line, the current layer is "0" once both commands are done.
            Assert.Equal("0", CType(tr.GetObject(doc.Database.Clayer, OpenMode.ForRead), LayerTableRecord).Name)
        End Using
    End Sub

    ''' <summary>
    ''' A connection line as the connection command draws one: a polyline from point to point marked
    ''' by "VESTHyDraw" XData, its properties in the Xrecord of that name.
    ''' </summary>
    Private Shared Function AddConnectionLine(ByVal doc As Document, ByVal From As Point3d, ByVal [To] As Point3d) As ObjectId
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim line As New Polyline
            ' Only X and Y are kept, with zero bulge and width, so Z values given in From and To
            ' are dropped.
            line.AddVertexAt(0, New Point2d(From.X, From.Y), 0, 0, 0)
            line.AddVertexAt(1, New Point2d([To].X, [To].Y), 0, 0, 0)
            ms.AppendEntity(line)
            tr.AddNewlyCreatedDBObject(line, True)
            ' The XData marks the polyline as a connection; the Xrecord below holds its properties
            ' as XML under the same application name.
            SymbolProperty.AddXDataToEntity(doc, tr, line, SymbolProperty.GetBufferFromString("<HyDrawConnection><DisplayText /></HyDrawConnection>", "VESTHyDraw"), "VESTHyDraw")
            SymbolProperty.AddXRecordData(tr, line, SymbolProperty.GetBufferFromString("<HyDrawConnection><InternalProperties>" & P017_SelsaRen.Prop("ItemID", "L1") & P017_SelsaRen.Prop("Connection", "Pressure Line") &
                                                                                      P017_SelsaRen.Prop("ConnectionType", "Hose") & "</InternalProperties><ModelData></ModelData><DesignData></DesignData></HyDrawConnection>", "VESTHyDraw"))
            ' Committed, so that the commands run afterwards in their own transactions find the
            ' line.
            tr.Commit()
            Return line.ObjectId
        End Using
    End Function

    ''' <summary>
    ''' Env draws the envelope also when the drawing's envelope colour is stored as an OLE system colour,
    ''' as the settings dialog's colour button saves its default background.
    ''' </summary>
    <Fact>
    Public Sub EnvDrawsTheEnvelopeWhenItsColourIsASystemColour()
        LoadPlugIn()
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Dim doc As Document = NewDrawing()
        Dim config As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(doc)
        ' The colour is saved into the drawing's settings before Env runs, so Env reads it from
        ' there.
        config.EnvelopeLineColor = &H80000009
        HyDrawCAD2021_Utility.CUtility.SaveData(config, doc)
        Run("Env", "0,0", "10,5")
        Dim Envelope As ObjectId
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            ' Assert.Single requires exactly one polyline carrying the envelope's XData.
            Envelope = Assert.Single(ms.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Polyline).Where(Function(p) p.GetXDataForApplication("VESTHyDrawEnv") IsNot Nothing)).ObjectId
        End Using
        ' The drawing's symbols hold the envelope and a connection line once each, a plain rectangle not at all.
        Dim Line As ObjectId = AddConnectionLine(doc, New Point3d(20, 0, 0), New Point3d(30, 0, 0))
        ' RECTANG draws a polyline that has neither the envelope's XData nor a connection's.
        Run("RECTANG", "40,0", "50,5")
        ' Array equality also checks the order: the envelope first, then the line, and the
        ' rectangle not at all.
        Assert.Equal({Envelope, Line}, CCommand.SelectAllSymbols(doc).Cast(Of ObjectId).ToArray())
    End Sub

    <Fact>
    Public Sub EnvPutsAPortWhereALineCrossesTheEnvelopeAndJoinsTheLineToItsPorts()
        LoadPlugIn()
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Dim doc As Document = NewDrawing()
        Dim Inside, Outside As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(Inside, "", "100,50"))
        ' The outside valve sits at (104,60); the line from its port P to the inside valve's port
        ' A crosses the envelope drawn next.
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(Outside, "", "104,60"))
        Dim Line As ObjectId = AddConnectionLine(doc, PortPosition(Outside, "P"), PortPosition(Inside, "A"))
        ' The envelope spans X 98 to 103 and Y 48 to 52 and so encloses the valve at (100,50).
        Run("Env", "98,48", "103,52")
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim Entities As List(Of Entity) = ms.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
            Dim Envelope As Polyline = Entities.OfType(Of Polyline).Single(Function(p) p.GetXDataForApplication("VESTHyDrawEnv") IsNot Nothing)
            ' The first envelope in the drawing gets item ID "1".
            Assert.Equal("1", New SymbolProperty(doc).GetItemID(Envelope.ObjectId))
            ' The envelope's port sits on its top edge: its outer port above the edge, its inner one below.
            Dim Port As BlockReference = Entities.OfType(Of BlockReference).Single(Function(b) b.GetXDataForApplication("EnvelopeData") IsNot Nothing)
            Dim PortEnds As New Dictionary(Of String, Point3d)
            For Each id As ObjectId In CType(tr.GetObject(Port.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim p As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If p Is Nothing Then Continue For
                ' Each nested port must carry exactly one PORT_TYPE attribute; its text, EXT or
                ' INT, keys the dictionary.
                Dim PortType As AttributeReference = p.AttributeCollection.Cast(Of ObjectId).Select(Function(a) CType(tr.GetObject(a, OpenMode.ForRead), AttributeReference)).Single(Function(a) a.Tag = "PORT_TYPE")
                PortEnds(PortType.TextString) = p.Position.TransformBy(Port.BlockTransform)
            Next
            ' 52 is the envelope's top edge, Y of its second corner.
            Assert.True(PortEnds("EXT").Y > 52 AndAlso PortEnds("INT").Y < 52)
            ' The line runs from the outside valve to the outer port, a new line from the inner port on.
            Dim Lines As List(Of Polyline) = Entities.OfType(Of Polyline).Where(Function(p) p.GetXDataForApplication("VESTHyDraw") IsNot Nothing).ToList()
            ' Exactly two connection polylines: the original, cut at the envelope, and the one
            ' newly drawn inside it.
            Assert.Equal(2, Lines.Count)
            ' The original keeps its ObjectId and now ends at the outer port.
            Dim OutsideLine As Polyline = tr.GetObject(Line, OpenMode.ForRead)
            AssertNear(PortPosition(Outside, "P"), OutsideLine.StartPoint)
            AssertNear(PortEnds("EXT"), OutsideLine.EndPoint)
            Dim InsideLine As Polyline = Lines.Single(Function(p) p.ObjectId <> Line)
            AssertNear(PortEnds("INT"), InsideLine.StartPoint)
            AssertNear(PortPosition(Inside, "A"), InsideLine.EndPoint)
        End Using
        ' A second envelope, across the part of the line that the first one left, puts its port on that part too.
        Run("Env", "102,58", "107,62")
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim Entities As List(Of Entity) = ms.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
            Assert.Equal(2, Entities.OfType(Of BlockReference).Count(Function(b) b.GetXDataForApplication("EnvelopeData") IsNot Nothing))
            Assert.Equal(3, Entities.OfType(Of Polyline).Count(Function(p) p.GetXDataForApplication("VESTHyDraw") IsNot Nothing))
            ' The original line still starts at the outside valve's port P after the second cut.
            AssertNear(PortPosition(Outside, "P"), CType(tr.GetObject(Line, OpenMode.ForRead), Polyline).StartPoint)
        End Using
    End Sub

    <Fact>
    Public Sub SelectionUsesTheActiveSelectionFirstAndACancelledPromptGivesNothing()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        Dim sym As ObjectId = AddSymbol(doc, 0, 0)
        Dim other As ObjectId = AddSymbol(doc, 30, 0)
        doc.Editor.SetImpliedSelection({other})
        ' The typed handle names sym, but the active selection holds other.
        HostIO.In = New IO.StringReader(sym.Handle.ToString() & vbLf)
        Dim ids As ObjectIdCollection = CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(doc, True)
        ' Only other is returned, so the active selection is used and the typed answer is not.
        Assert.Equal({other}, ids.Cast(Of ObjectId).ToArray())
        doc.Editor.SetImpliedSelection(New ObjectId() {})
        HostIO.In = New IO.StringReader("*Cancel*" & vbLf)
        ' With no active selection and a cancelled prompt the call returns Nothing rather than an
        ' empty collection.
        Assert.Null(CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(doc, True))
    End Sub

    ''' <summary>
    ''' Two symbols stacked side by side left of the origin (their "StackData" XData names both and
    ''' the side, 4), flipped: each turns over about the stack's own centre, X -27.5.
    ''' </summary>
    <Fact>
    Public Sub AStackLeftOfTheOriginFlipsAboutItsOwnCentre()
        LoadPlugIn()
        Dim doc As Document = NewDrawing()
        Dim Left As ObjectId = AddSymbol(doc, -40, 0, ItemID:="V1")
        Dim Right As ObjectId = AddSymbol(doc, -25, 0, ItemID:="V2")
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            For Each id As ObjectId In {Left, Right}
                ' Code 1001 names the application, the 1070 short is the side (4) and the two 1000
                ' strings are the handles' numeric values as text, left symbol first; both symbols
                ' get the same buffer.
                SymbolProperty.AddXDataToEntity(doc, tr, tr.GetObject(id, OpenMode.ForWrite), New ResultBuffer(New TypedValue(1001, "StackData"), New TypedValue(1070, CShort(4)),
                    New TypedValue(1000, Left.Handle.Value.ToString()), New TypedValue(1000, Right.Handle.Value.ToString())), "StackData")
            Next
            ' Committed so that MirrorSymbols, working in its own transaction, sees the stack
            ' data.
            tr.Commit()
        End Using
        Dim cmd As New CCommand(doc)
        ' Only Left is passed in; Right is flipped as well through the stack data.
        cmd.MirrorSymbols(New ObjectIdCollection({Left}), True)
        ' The stack spans X -40 to -15, so its centre is -27.5. Left's port A at -40 mirrors to
        ' -27.5 + 12.5 = -15.
        AssertNear(New Point3d(-15, 5, 0), PortPosition(Left, "A"))
        ' Right's port A at -25 mirrors to -27.5 - 2.5 = -30.
        AssertNear(New Point3d(-30, 5, 0), PortPosition(Right, "A"))
    End Sub

End Class
