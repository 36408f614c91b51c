Imports HyDrawCAD_Connections

Public Class Lib_HyDrawCAD_Connections
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' The library as the host loads it, with its command.
    ''' </summary>
    Public Sub New(ByVal fixture As DataServiceFixture)
        ' xUnit builds a new instance of the class for each test, so the library and its command
        ' are loaded into the host before every test, not once for the class.
        Autodesk.AutoCAD.StandIn.Host.Load(GetType(CreateConnection).Assembly.Location)
    End Sub

    ''' <summary>
    ''' Model space gets a symbol VALVE at (10,0) whose PORT "P" sits at (1,0) of the block, line
    ''' A from that port to (20,0) and line B from (15,5) down onto A.
    ''' </summary>
    Private Function DrawValveAndLines(ByVal doc As Document, ByRef ValveId As ObjectId, ByRef LineA As ObjectId, ByRef LineB As ObjectId) As Database
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
            ' The PORT definition is left empty; only its reference inside VALVE and that
            ' reference's PORT_NAME attribute matter to the connection search.
            Dim portDef As New BlockTableRecord With {.Name = "PORT"}
            Dim portDefId As ObjectId = bt.Add(portDef)
            tr.AddNewlyCreatedDBObject(portDef, True)
            Dim valveDef As New BlockTableRecord With {.Name = "VALVE"}
            bt.Add(valveDef)
            tr.AddNewlyCreatedDBObject(valveDef, True)
            ' The port sits at (1,0) inside VALVE, and VALVE is placed at (10,0), so in model
            ' space the port lies at 10+1 = 11 on the x axis, where line A starts.
            Dim port As New BlockReference(New Point3d(1, 0, 0), portDefId)
            valveDef.AppendEntity(port)
            tr.AddNewlyCreatedDBObject(port, True)
            ' The name is written as "p", yet the test expects "StartPoint@P", so the port name
            ' comes back from the connection lookup in upper case.
            Dim portName As New AttributeReference With {.Tag = "PORT_NAME", .TextString = "p"}
            port.AttributeCollection.AppendAttribute(portName)
            tr.AddNewlyCreatedDBObject(portName, True)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim valveRef As New BlockReference(New Point3d(10, 0, 0), valveDef.ObjectId)
            ' Group code 1001 names the registered application and 1000 carries a string; "Valve"
            ' under the add-in's application name is what makes this reference count as a symbol.
            valveRef.XData = New ResultBuffer(New TypedValue(1001, ConnectionProperties.XDataAppName), New TypedValue(1000, "Valve"))
            ValveId = ms.AppendEntity(valveRef)
            tr.AddNewlyCreatedDBObject(valveRef, True)
            ' A runs from the port (11,0) to (20,0), and nothing lies at (20,0). B ends at (15,0),
            ' which is partway along A rather than at one of its ends.
            LineA = AddLine(tr, ms, New Point2d(11, 0), New Point2d(20, 0))
            LineB = AddLine(tr, ms, New Point2d(15, 5), New Point2d(15, 0))
            tr.Commit()
        End Using
        Return db
    End Function

    Private Function AddLine(ByVal tr As Transaction, ByVal ms As BlockTableRecord, ByVal a As Point2d, ByVal b As Point2d) As ObjectId
        Dim line As New Polyline
        line.AddVertexAt(0, a, 0, 0, 0)
        line.AddVertexAt(1, b, 0, 0, 0)
        ' "Connection" under the same application name marks the polyline as a connection line; a
        ' polyline without it would not be in the result.
        line.XData = New ResultBuffer(New TypedValue(1001, ConnectionProperties.XDataAppName), New TypedValue(1000, "Connection"))
        Dim id As ObjectId = ms.AppendEntity(line)
        tr.AddNewlyCreatedDBObject(line, True)
        Return id
    End Function

    <Fact>
    Public Sub LineEndsMeetPortsAndOtherLines()
        Dim doc As Document = NewDrawing()
        Dim valve, lineA, lineB As ObjectId
        Dim db As Database = DrawValveAndLines(doc, valve, lineA, lineB)
        ' The drawing is committed by now, so the library reads the valve and both lines in its
        ' own transaction.
        Dim conns As Connections = ConnectionsManager.GetAllConnections(doc)
        Dim a As Connection = conns(lineA)
        Dim b As Connection = conns(lineB)
        Assert.True(a.isStartContsToSymbol)
        Assert.Equal(valve, a.StartConnectedToSymbolID)
        ' Or, not OrElse, so both flags are evaluated; A's end at (20,0) must meet neither a
        ' symbol nor a line.
        Assert.False(a.isEndContsToSymbol Or a.isEndContsToConnection)
        Assert.True(b.isEndContsToConnection)
        Assert.Equal(lineA, b.EndConnectedToConnectionID)
        ' B's end touches A, and A also records B, so the link is visible from the line that is
        ' met as well as from the line that meets it.
        Assert.True(a.ToConnectsId.Contains(lineB))
        ' The lines of a symbol are keyed by line ID; the value names the end of the line that
        ' touches the symbol, then "@" and the port name.
        Assert.Equal("StartPoint@P", conns.GetConnectedConnections(valve)(lineA))
        ' Deleting the valve's lines erases A alone.
        Dim ids As New ObjectIdCollection
        ids.Add(valve)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Only lines attached to a port of the given symbols are erased. B touches only A, so
            ' it stays even though A goes.
            ConnectionsManager.DeleteConnectionsToSymbols(doc, tr, ids)
            tr.Commit()
        End Using
        Assert.True(lineA.IsErased)
        Assert.False(lineB.IsErased)
    End Sub

    ''' <summary>
    ''' Stores the XML in the named Xrecord of the entity as the add-in writes it: the name, then
    ''' UTF-8 in chunks of 127 bytes.
    ''' </summary>
    Private Sub AddRecord(ByVal tr As Transaction, ByVal ent As Entity, ByVal name As String, ByVal xml As String)
        ' 127 is the chunk size the add-in writes. A 300-byte XML, for example, gives chunks
        ' starting at 0, 127 and 254, of 127, 127 and 46 bytes.
        Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(xml)
        Dim buffer As New ResultBuffer(New TypedValue(1001, name))
        For i As Integer = 0 To bytes.Length - 1 Step 127
            ' Group code 1004 holds binary data. Splitting bytes rather than characters can cut a
            ' two-byte UTF-8 character across two chunks, so a reader must join all chunks before
            ' decoding.
            buffer.Add(New TypedValue(1004, bytes.Skip(i).Take(127).ToArray()))
        Next
        ' The extension dictionary has to be created before ExtensionDictionary can be opened. The
        ' record is stored under the same name as the buffer's 1001 value.
        ent.CreateExtensionDictionary()
        Dim dict As DBDictionary = tr.GetObject(ent.ExtensionDictionary, OpenMode.ForWrite)
        Dim record As New Xrecord With {.Data = buffer}
        dict.SetAt(name, record)
        tr.AddNewlyCreatedDBObject(record, True)
    End Sub

    <Fact>
    Public Sub ConnectionDataIsReadFromItsRecordAndUpdated()
        Dim doc As Document = NewDrawing()
        Dim valve, lineA, lineB As ObjectId
        Dim db As Database = DrawValveAndLines(doc, valve, lineA, lineB)
        ' A value long enough to span chunks, with a character of two UTF-8 bytes.
        Dim size As String = "Ø 12 " & New String("x"c, 200)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim line As Entity = tr.GetObject(lineA, OpenMode.ForWrite)
            AddRecord(tr, line, "VESTHyDraw", "<HyDrawConnection><InternalProperties>" &
                "<Property InternalName=""ItemID"" DisplayName=""Item ID"" Value=""L1"" />" &
                "<Property InternalName=""ConnectionType"" DisplayName=""Connection Type"" Value=""Hose"" /></InternalProperties>" &
                "<ModelData><Property InternalName=""Size"" DisplayName=""Size"" Value=""" & size & """ DataType=""2"" DisplayInDrawing=""True"" /></ModelData></HyDrawConnection>")
            AddRecord(tr, line, "DisplayProperty", "<DisplayProperties><DisplayProperty InternalName=""Size"" DisplayName=""Size"" Visible=""True"" /></DisplayProperties>")
            tr.Commit()
        End Using
        Dim props As New ConnectionProperties(doc)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim line As Entity = tr.GetObject(lineA, OpenMode.ForRead)
            ' Declared as Object so that Symbol, ModelData and their members are reached late
            ' bound.
            Dim conn As Object = New HyDrawSystem.Connection
            props.ReadData(line, conn)
            ' ShapeID is expected to be the line's handle value written as a decimal string.
            Assert.Equal(line.Handle.Value.ToString(), conn.Symbol.ShapeID)
            Assert.Equal("L1", conn.Symbol.ItemID.Value)
            Assert.Equal("Hose", conn.Symbol.PhysicalConnection.Value)
            Assert.Equal(size, conn.ModelData("Size").Value)
            ' The record's DataType="2" is expected to come back as Numerical.
            Assert.Equal(HyDrawSystem.PropertySpec.EnumDataType.Numerical, conn.ModelData("Size").Datatype)
            ' Visibility comes from the separate DisplayProperty record, not from DisplayInDrawing
            ' in the model data.
            Assert.True(conn.Symbol.DisplayProperties.PropertyVisible("Size"))
            ' The spec's display name "Label" differs from the stored "Item ID"; only the value is
            ' checked afterwards. ConnectionType keeping "Hose" shows that only the named property
            ' is rewritten.
            props.UpadateInternalPropertyValue(line, New HyDrawSystem.PropertySpec("ItemID", "Label", "L2"))
            Assert.Equal("L2", props.GetPropValue(tr, line, "ItemID", "InternalProperties"))
            Assert.Equal("Hose", props.GetPropValue(tr, line, "ConnectionType", "InternalProperties"))
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The layer, colour, linetype and lineweight of a line.
    ''' </summary>
    Private Shared Function Look(ByVal Line As ObjectId) As String
        ' Runs its own transaction so it can be called from outside any other. Color prints as
        ' "RGB:r,g,b", and lineweight prints as its enum name.
        Using tr As Transaction = Line.Database.TransactionManager.StartTransaction()
            Dim l As Entity = tr.GetObject(Line, OpenMode.ForRead)
            Return String.Join(" ", l.Layer, l.Color, l.Linetype, l.LineWeight)
        End Using
    End Function

    ''' <summary>
    ''' A line drawn from the ribbon's connection menu (004 hands the chosen type on as it starts the
    ''' command) lies on that type's layer, made for it, with the type's colour, linetype and
    ''' lineweight; Connection > type on its right-click menu gives it another type's, and the type.
    ''' </summary>
    <Fact>
    Public Sub ALineTakesTheLookOfTheTypeChosenOnTheRibbonAndThenOnItsMenu()
        ' Removes settings other tests saved, so the colours and linetypes expected here are the
        ' shipped ones.
        ShippedSettings()
        Dim doc As Document = NewDrawing()
        ' The add-in is started before the ribbon handler is used, as the host does when it loads.
        P004_HyDrawCAD.StartAddIn()
        ' The item's Id "Pilot" is the chosen connection type. The command parameter starts
        ' CustomLine, and its trailing space ends the command name.
        Call New HyDrawCAD.AdskCommandHandlerArx().Execute(New Autodesk.Windows.RibbonMenuItem With {.Id = "Pilot", .CommandParameter = "CustomLine "})
        ' The empty command lets the queued CustomLine run. It reads the two points, and the empty
        ' answer ends the line.
        Run("", "0,0", "10,0", "")
        ' The newest entity in the current space is the line just drawn.
        Dim Line As ObjectId = CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).Last()
        Assert.Equal("HYD_PILOT RGB:255,128,0 DASHED LineWeight025", Look(Line))
        ' The implied selection is what the menu item acts on, as if the user had picked the line
        ' before right-clicking.
        doc.Editor.SetImpliedSelection({Line})
        ' The menu is found by its text from the resource manager, so the search follows the
        ' language of the resources.
        Dim Connection As Autodesk.AutoCAD.Windows.MenuItem = Autodesk.AutoCAD.ApplicationServices.Application.ContextMenuItems(Autodesk.AutoCAD.Runtime.RXClass.GetClass(GetType(Polyline))).Single(Function(m) m.Text = New RenneRo.ResManager().GetString("Connection"))
        Connection.MenuItems.Single(Function(m) m.Text = "Tank").PerformClick()
        Assert.Equal("HYD_TANK RGB:0,0,255 Continuous LineWeight035", Look(Line))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            ' The type is stored under the internal name "Connection" in the line's internal
            ' properties.
            Assert.Equal("Tank", New ConnectionProperties(doc).GetPropValue(tr, tr.GetObject(Line, OpenMode.ForRead), "Connection", "InternalProperties"))
        End Using
    End Sub

End Class
