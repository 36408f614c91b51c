Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol
Imports WelveRex

''' <summary>
''' The schematic check (025), started as 004's HyDrawSchematicCheck command starts it: its window
''' checks the drawing's components, connection lines, port symbols and envelopes, lists each
''' fault found by item, flags free ports and line ends with error dots, and zooms to an item picked
''' in the report; what it checks is the user's choice, kept when the window is closed.
''' </summary>
Public Class P025_WelveRex
    Implements IDisposable

    Private ReadOnly messages As New List(Of String)
    Private ReadOnly closer As Timer

    ''' <summary>
    ''' The plug-ins as the host loads them: the objects manager keeps each drawing's system.
    ''' </summary>
    Public Sub New()
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        closer = P017_SelsaRen.CloseMessages(messages)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Stop()
        For Each f As SchematicCheck In System.Windows.Forms.Application.OpenForms.OfType(Of SchematicCheck).ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>
    ''' What 004's HyDrawSchematicCheck does: the window opened (the one already open, if any).
    ''' </summary>
    Private Shared Function Open() As SchematicCheck
        ' As in the host, whose command thread has no synchronization context: the flashing of Clear
        ' Flags runs on by itself.
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim oSchematicCheck As New ClsSchematicsCheck
        oSchematicCheck.ClsHyDrawSchematicsCheck()
        Return System.Windows.Forms.Application.OpenForms.OfType(Of SchematicCheck).Single()
    End Function

    Private Shared Function Find(Of T As Control)(ByVal f As Control, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function

    Private Shared Function Grid(ByVal f As Form, ByVal Section As String) As DataGridView
        Return Find(Of DataGridView)(Find(Of Control)(f, Section), "ShowReportDatagrid")
    End Function

    ''' <summary>
    ''' The rows of a section of the report: item, errors and the handle of the entity reported.
    ''' </summary>
    Private Shared Function Report(ByVal f As Form, ByVal Section As String) As List(Of String)
        Return Grid(f, Section).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value) & ": " & CStr(r.Cells(1).Value) & " @" & CType(r.Tag, ObjectId).Handle.ToString()).ToList()
    End Function

    ''' <summary>
    ''' The window opened and Check clicked, with everything ticked to be checked.
    ''' </summary>
    Private Shared Function Check() As SchematicCheck
        Dim f As SchematicCheck = Open()
        For Each box As String In {"ChkComponents", "ChkConnections", "ChkPorts", "ChkEnvelope"}
            Find(Of CheckBox)(f, box).Checked = True
        Next
        Find(Of Button)(f, "BtnRun").PerformClick()
        Return f
    End Function

    Private Shared Function ErrorDots() As List(Of String)
        Return Run("LIST").Split(CChar(vbLf)).Where(Function(l) l.Contains("block ""SchematicCheckErrorDot""")).Select(Function(l) l.Substring(l.IndexOf(" at ") + 4, l.IndexOf(" rotation") - l.IndexOf(" at ") - 4)).ToList()
    End Function

    ''' <summary>
    ''' A connection line of a type of the connection settings (its internal name) through the points.
    ''' </summary>
    Private Shared Function AddLine(ByVal doc As Document, ByVal InternalName As String, ParamArray Points() As Point2d) As ObjectId
        Dim id As ObjectId = P017_SelsaRen.AddLine(doc, Points(0), Points(1))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim line As Polyline = tr.GetObject(id, OpenMode.ForWrite)
            For i As Integer = 2 To Points.Length - 1
                line.AddVertexAt(i, Points(i), 0, 0, 0)
            Next
            Dim oConnProps As New HyDrawCAD_Connections.ConnectionProperties(doc)
            oConnProps.UpadateInternalPropertyValue(line, New HyDrawSystem.PropertySpec("InternalName", "InternalName", InternalName))
            tr.Commit()
        End Using
        Return id
    End Function

    ''' <summary>
    ''' A 20 x 20 envelope at X as the envelope command draws one: its item ID text, named in its
    ''' XData, and its component XML (parts-list flag, model code).
    ''' </summary>
    Private Shared Function AddEnvelope(ByVal doc As Document, ByVal X As Double, ByVal ItemID As String, ByVal ModelCode As String, Optional ByVal InPartsList As String = "True") As ObjectId
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite)
            Dim text As New DBText With {.Position = New Point3d(X, 25, 0), .TextString = ItemID}
            ms.AppendEntity(text)
            tr.AddNewlyCreatedDBObject(text, True)
            Dim env As New Polyline
            For Each p As Point2d In {New Point2d(X, 0), New Point2d(X + 20, 0), New Point2d(X + 20, 20), New Point2d(X, 20)}
                env.AddVertexAt(env.NumberOfVertices, p, 0, 0, 0)
            Next
            env.Closed = True
            ms.AppendEntity(env)
            tr.AddNewlyCreatedDBObject(env, True)
            SymbolProperty.AddXDataToEntity(doc, tr, env, SymbolProperty.GetBufferFromString("<Envelope><DisplayText ItemID=""" & text.Handle.Value & """/></Envelope>", "VESTHyDrawEnv"), "VESTHyDrawEnv")
            SymbolProperty.AddXRecordData(tr, env, SymbolProperty.GetBufferFromString("<Envelope><InternalProperties>" & P017_SelsaRen.Prop("IncludedinPartsList", InPartsList) &
                                          "</InternalProperties><ModelData>" & P017_SelsaRen.Prop("ModelCode", ModelCode) & "</ModelData></Envelope>", "VESTHyDrawEnv"))
            tr.Commit()
            Return env.ObjectId
        End Using
    End Function

    Private Shared Function Handle(ByVal id As ObjectId) As String
        Return " @" & id.Handle.ToString()
    End Function

    <Fact>
    Public Sub TheCheckStartedAs004DoesListsEachComponentFaultAndFlagsTheFreePorts()
        Dim doc As Document = NewDrawing()
        Dim pump As ObjectId = P017_SelsaRen.AddSymbol(doc, 0, 0, "P1", "Pump", "Pumps", P017_SelsaRen.Prop("ModelCode", "M1"))
        Dim valve As ObjectId = P017_SelsaRen.AddSymbol(doc, 30, 0, "P1", "Valve", "Valves", P017_SelsaRen.Prop("ModelCode", ""), "False")
        Dim unnamed As ObjectId = P017_SelsaRen.AddSymbol(doc, 60, 0, "", "Valve", "Valves", P017_SelsaRen.Prop("ModelCode", "M2"))
        P017_SelsaRen.AddLine(doc, New Point2d(10, 5), New Point2d(30, 5))
        Dim f As SchematicCheck = Check()
        Assert.Equal({"P1: Duplicate itemid,Model code missing,Item not included in parts list,B Is not connected" & Handle(valve),
                      "Component [1]: Itemid missing,A Is not connected,B Is not connected" & Handle(unnamed),
                      "P1: A Is not connected" & Handle(pump)}, Report(f, "ComponentsUC"))
        Assert.Empty(Report(f, "ConUC"))
        Assert.True(Find(Of Label)(Find(Of Control)(f, "ConUC"), "lblnoissuesfound").Visible)
        Assert.Equal({"(0,5,0)", "(40,5,0)", "(60,5,0)", "(70,5,0)"}, ErrorDots())
        Assert.Equal("Close", Find(Of Button)(f, "CommandCancel").Text)
        Find(Of Button)(f, "Btn_ClearDots").PerformClick()
        Assert.Empty(ErrorDots())
        Assert.False(Find(Of Button)(f, "Btn_ClearDots").Enabled)
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub EachConnectionFaultIsListedWithItsLineAndEachFreeLineEndFlagged()
        Dim doc As Document = NewDrawing()
        Dim md As String = P017_SelsaRen.Prop("ModelCode", "M1")
        P017_SelsaRen.AddSymbol(doc, 0, 0, "P1", "Pump", "Pumps", md)
        P017_SelsaRen.AddSymbol(doc, 30, 0, "V1", "Valve", "Valves", md)
        AddLine(doc, "Pressure", New Point2d(10, 5), New Point2d(30, 5))
        Dim drain As ObjectId = AddLine(doc, "Drain", New Point2d(40, 5), New Point2d(50, 5), New Point2d(50, 20))
        ' A pilot line may tap a pressure line, not a drain line.
        Dim pilotOnDrain As ObjectId = AddLine(doc, "Pilot", New Point2d(50, 10), New Point2d(60, 10))
        Dim pilot As ObjectId = AddLine(doc, "Pilot", New Point2d(20, 5), New Point2d(20, 0))
        ' Two lines from the pump's port A, the second crossing itself.
        Dim first As ObjectId = AddLine(doc, "Pressure", New Point2d(0, 5), New Point2d(-10, 5))
        Dim crossing As ObjectId = AddLine(doc, "Pressure", New Point2d(0, 5), New Point2d(0, 30), New Point2d(10, 20), New Point2d(-10, 20))
        ' Two lines on top of each other for a stretch.
        Dim tank1 As ObjectId = AddLine(doc, "Tank", New Point2d(100, 20), New Point2d(120, 20))
        Dim tank2 As ObjectId = AddLine(doc, "Tank", New Point2d(110, 20), New Point2d(130, 20))
        Dim f As SchematicCheck = Check()
        Assert.Equal({"Connection 1: Hanging connection" & Handle(drain),
                      "Connection 2: Hanging connection,Pilot And Drain Is connected." & Handle(pilotOnDrain),
                      "Connection 3: Hanging connection" & Handle(pilot),
                      "Connection 4: Hanging connection,Multiple connection from single port" & Handle(first),
                      "Connection 5: Hanging connection,Self crossing connection,Multiple connection from single port" & Handle(crossing),
                      "Connection 6: Hanging connection,Overlapping connection" & Handle(tank1),
                      "Connection 7: Hanging connection,Overlapping connection" & Handle(tank2)}, Report(f, "ConUC"))
        Assert.Equal({"(50,20,0)", "(60,10,0)", "(20,0,0)", "(-10,5,0)", "(-10,20,0)", "(100,20,0)", "(130,20,0)"}, ErrorDots())
        Assert.Empty(Report(f, "ComponentsUC"))
    End Sub

    ''' <summary>
    ''' A line within a longer one, or drawn back over another, overlaps it; a line whose segments'
    ''' lines meet beyond the end of a vertical segment, or at the mirror image of an end, does not
    ''' cross itself.
    ''' </summary>
    <Fact>
    Public Sub OnlyLinesThatReallyMeetAreListedAsOverlappingOrSelfCrossing()
        Dim doc As Document = NewDrawing()
        Dim outer As ObjectId = AddLine(doc, "Tank", New Point2d(100, 20), New Point2d(130, 20))
        Dim inner As ObjectId = AddLine(doc, "Tank", New Point2d(110, 20), New Point2d(120, 20))
        Dim there As ObjectId = AddLine(doc, "Tank", New Point2d(100, 60), New Point2d(100, 90))
        Dim back As ObjectId = AddLine(doc, "Tank", New Point2d(100, 90), New Point2d(100, 60))
        Dim bent As ObjectId = AddLine(doc, "Pressure", New Point2d(50, 0), New Point2d(50, 10), New Point2d(55, 5), New Point2d(45, 20))
        Dim zigzag As ObjectId = AddLine(doc, "Pressure", New Point2d(-10, -5), New Point2d(6, 11), New Point2d(10, 0), New Point2d(5, 0))
        Dim f As SchematicCheck = Check()
        Assert.Equal({"Connection 1: Hanging connection,Overlapping connection" & Handle(outer),
                      "Connection 2: Hanging connection" & Handle(bent),
                      "Connection 3: Hanging connection" & Handle(zigzag),
                      "Connection 4: Overlapping connection" & Handle(inner),
                      "Connection 5: Overlapping connection" & Handle(there),
                      "Connection 6: Overlapping connection" & Handle(back)}, Report(f, "ConUC"))
    End Sub

    <Fact>
    Public Sub PortSymbolsAndEnvelopesAreCheckedForTheirNamesSizesAndData()
        Dim doc As Document = NewDrawing()
        Dim size As String = P017_SelsaRen.Prop("PortSize", "1/2")
        P017_SelsaRen.AddSymbol(doc, 0, 40, "X1", "Port", "Ports", size)
        Dim sameName As ObjectId = P017_SelsaRen.AddSymbol(doc, 30, 40, "X1", "Port", "Ports", P017_SelsaRen.Prop("PortSize", ""))
        Dim unnamed As ObjectId = P017_SelsaRen.AddSymbol(doc, 60, 40, "", "Port", "Ports", size)
        ' X1's port B is connected, so its free port A is no fault.
        P017_SelsaRen.AddLine(doc, New Point2d(10, 45), New Point2d(20, 45))
        AddEnvelope(doc, 200, "E1", "M9")
        Dim sameID As ObjectId = AddEnvelope(doc, 230, "E1", "", "False")
        Dim noID As ObjectId = AddEnvelope(doc, 260, "", "M9")
        Dim f As SchematicCheck = Check()
        Assert.Equal({"X1: Port size missing,Duplicate port name, Unconnected Port" & Handle(sameName),
                      "Port [1]: Port name missing, Unconnected Port" & Handle(unnamed)}, Report(f, "PortsUC"))
        Assert.Equal({"E1: Duplicate itemid,Model code missing,Item not included in parts list" & Handle(sameID),
                      "Envelope [1]: Itemid missing" & Handle(noID)}, Report(f, "EnvelopesUC"))
        ' A port symbol's second free port is flagged, not its first.
        Assert.Equal({"(40,45,0)", "(70,45,0)", "(20,45,0)"}, ErrorDots())
    End Sub

    ''' <summary>
    ''' A row of a section of the report picked by the user.
    ''' </summary>
    Private Shared Sub Pick(ByVal f As Form, ByVal Section As String, ByVal Row As Integer)
        Grid(f, Section).CurrentCell = Nothing
        Grid(f, Section).CurrentCell = Grid(f, Section).Rows(Row).Cells(0)
    End Sub

    Private Shared Function Weight(ByVal Line As ObjectId) As LineWeight
        Return CType(Line.GetObject(OpenMode.ForRead), Entity).LineWeight
    End Function

    <Fact>
    Public Sub PickingAnItemWithZoomOnSelectsItsSymbolOrThickensItsLine()
        Dim doc As Document = NewDrawing()
        P017_SelsaRen.AddSymbol(doc, 0, 0, "P1", "Pump", "Pumps", P017_SelsaRen.Prop("ModelCode", "M1"))
        Dim valve As ObjectId = P017_SelsaRen.AddSymbol(doc, 30, 0, "V1", "Valve", "Valves", P017_SelsaRen.Prop("ModelCode", "M1"))
        Dim line1 As ObjectId = P017_SelsaRen.AddLine(doc, New Point2d(10, 5), New Point2d(20, 5))
        Dim line2 As ObjectId = P017_SelsaRen.AddLine(doc, New Point2d(0, 5), New Point2d(-10, 5))
        Dim f As SchematicCheck = Check()
        Find(Of CheckBox)(f, "chkZoom").Checked = False
        Pick(f, "ComponentsUC", 0)
        Assert.Equal(Autodesk.AutoCAD.EditorInput.PromptStatus.Error, doc.Editor.SelectImplied().Status)
        Find(Of CheckBox)(f, "chkZoom").Checked = True
        Pick(f, "ComponentsUC", 0)
        Assert.Equal({valve}, doc.Editor.SelectImplied().Value.GetObjectIds())
        Pick(f, "ConUC", 0)
        Assert.Equal(LineWeight.LineWeight050, Weight(line1))
        Pick(f, "ConUC", 1)
        Assert.Equal({LineWeight.ByLayer, LineWeight.LineWeight050}, {Weight(line1), Weight(line2)})
        Find(Of CheckBox)(f, "chkZoom").Checked = False
    End Sub

    <Fact>
    Public Sub WhatIsLeftUntickedIsNotCheckedAndTheChoiceIsKeptForTheNextWindow()
        Dim doc As Document = NewDrawing()
        P017_SelsaRen.AddSymbol(doc, 0, 0, "", "Pump", "Pumps", P017_SelsaRen.Prop("ModelCode", "M1"))
        P017_SelsaRen.AddLine(doc, New Point2d(10, 5), New Point2d(20, 5))
        Dim f As SchematicCheck = Open()
        Find(Of CheckBox)(f, "ChkComponents").Checked = False
        Find(Of CheckBox)(f, "ChkConnections").Checked = False
        Find(Of Button)(f, "BtnRun").PerformClick()
        Assert.Empty(Report(f, "ComponentsUC"))
        Assert.Empty(Report(f, "ConUC"))
        Assert.Empty(ErrorDots())
        ' While the window is open, the command opens no second one.
        Assert.Same(f, Open())
        Find(Of Button)(f, "CommandCancel").PerformClick()
        f = Open()
        Assert.Equal({False, False, True, True}, {"ChkComponents", "ChkConnections", "ChkPorts", "ChkEnvelope"}.Select(Function(box) Find(Of CheckBox)(f, box).Checked))
    End Sub

End Class
