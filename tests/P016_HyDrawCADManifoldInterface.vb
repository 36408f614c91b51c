Imports System.IO
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_ManifoldInterface

''' <summary>
''' The manifold export (016): its EXpManifold command run from the host on a manifold's envelope,
''' the cavities of its components with the nets of their ports written to the XML file chosen in
''' the save dialog; the checks that stop an export.
''' </summary>
Public Class P016_HyDrawCADManifoldInterface
    Implements IDisposable, IClassFixture(Of DataServiceFixture)

    Private ReadOnly messages As New List(Of String)
    Private ReadOnly closer As Timer

    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(GetType(ManifoldInterface).Assembly.Location)
        closer = P017_SelsaRen.CloseMessages(messages)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Stop()
    End Sub

    ''' <summary>
    ''' Two of the library's 4/3 valves (model FV-43-24DC, whose cavity is D03), V1 at (0,0) and V2 at
    ''' (3,0), inserted as the insert's callers insert them (V2 of the model given); lines from V1's A to
    ''' V2's P, V2's A to V1's P, V1's B to V2's T and V2's B to V1's T; an envelope round them.
    ''' </summary>
    Friend Shared Function Manifold(ByVal doc As Document, Optional ByVal SecondModel As String = "FV-43-24DC") As ObjectId
        Dim V1, V2 As ObjectId
        P015_HyDrawCADInsertSymbol.WithoutNumbering(doc, Sub()
                                                             Assert.True(P015_HyDrawCADInsertSymbol.Insert(V1, Valves, "VALVE_43.dwg", "Directional Valve", "FV-43-24DC", "V1", "0,0"))
                                                             Assert.True(P015_HyDrawCADInsertSymbol.Insert(V2, Valves, "VALVE_43.dwg", "Directional Valve", SecondModel, "V2", "3,0"))
                                                         End Sub)
        Dim Ports As New Dictionary(Of String, Point2d)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            For Each Port As String In {"V1 A", "V1 B", "V1 P", "V1 T", "V2 A", "V2 B", "V2 P", "V2 T"}
                Ports(Port) = P015_HyDrawCADInsertSymbol.PortPosition(tr, tr.GetObject(If(Port.StartsWith("V1"), V1, V2), OpenMode.ForRead), Port.Substring(3)).Convert2d(New Plane())
            Next
        End Using
        P017_SelsaRen.AddLine(doc, Ports("V1 A"), Ports("V2 P"))
        P017_SelsaRen.AddLine(doc, Ports("V2 A"), Ports("V1 P"))
        P017_SelsaRen.AddLine(doc, Ports("V1 B"), Ports("V2 T"))
        P017_SelsaRen.AddLine(doc, Ports("V2 B"), Ports("V1 T"))
        Return P017_SelsaRen.AddEnvelope(doc, -1, -1, 5, 2)
    End Function

    Private Const Valves As String = "Hydraulic Symbols\Symbols\Valves\Valvesdwg"

    ''' <summary>
    ''' Each cavity of the file: component, cavity name, port application name, the net of its port 1
    ''' and whether it heads its footprint.
    ''' </summary>
    Private Shared Function Cavities(ByVal FileName As String) As List(Of String)
        Return XElement.Load(FileName).Element("Cavities").Elements().Select(Function(c) String.Join(" ", {"ComponentID", "CavityName", "PortApplicationName"}.Select(Function(n) c.Element(n).Value)) & " " &
            c.Element("Ports").Elements().Single(Function(p) p.Attribute("Key").Value = "1").Element("NetName").Value & If(c.Element("CavityID").Value = c.Element("FootPrintID").Value, " head", "")).ToList()
    End Function

    <Fact>
    Public Sub ExportWritesACavityForEachPortOfAComponentWithItsNet()
        Dim doc As Document = NewDrawing()
        Dim env As ObjectId = Manifold(doc)
        Dim xml As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        P011_PeldeZo.AnswerSaveDialog(xml)
        Run("EXpManifold", env.Handle.ToString())
        Assert.Empty(messages)
        Assert.Equal({"V1 D03 T NET-4", "V1 D03 A NET-1", "V1 D03 B NET-3", "V1 D03 P NET-2 head",
                      "V2 D03 T NET-3", "V2 D03 A NET-2", "V2 D03 B NET-4", "V2 D03 P NET-1 head"}, Cavities(xml))
        Dim root As XElement = XElement.Load(xml)
        Assert.Equal({"NET-1", "NET-2", "NET-3", "NET-4"}, root.Element("Nets").Elements().Select(Function(n) n.Element("NetName").Value))
        Assert.Equal("Inch", root.Element("LengthUnit").Value)
        File.Delete(xml)
    End Sub

    ''' <summary>
    ''' An accessory's rated flow and pressure, in GPM and PSI as a component's, are exported in LPM
    ''' and BAR converted.
    ''' </summary>
    <Fact>
    Public Sub AnAccessorysRatedFlowAndPressureAreExportedInBothUnits()
        Dim doc As Document = NewDrawing()
        Dim env As ObjectId = Manifold(doc)
        Dim acc As New HyDrawSystem.Accessory With {.NameID = "C1", .ComponentType = "Coil", .ModelData = New HyDrawSystem.ModelData}
        acc.ModelData.AddProperty(New HyDrawSystem.PropertySpec("RatedFlow", "Rated Flow", "10"))
        acc.ModelData.AddProperty(New HyDrawSystem.PropertySpec("RatedPressure", "Rated Pressure", "145.037738"))
        Dim accs As New HyDrawSystem.Accessories
        accs.Add(acc)
        Dim oSymbolProperty As New HyDrawCAD_InsertSymbol.SymbolProperty(doc)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            For Each id As ObjectId In CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                If TypeOf tr.GetObject(id, OpenMode.ForRead) Is BlockReference AndAlso oSymbolProperty.GetItemID(id) = "V1" Then oSymbolProperty.SaveAccessories(tr.GetObject(id, OpenMode.ForWrite), accs)
            Next
            tr.Commit()
        End Using
        Dim xml As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        P011_PeldeZo.AnswerSaveDialog(xml)
        Run("EXpManifold", env.Handle.ToString())
        Dim Values = Function(Name As String) XElement.Load(xml).Descendants(Name).Select(Function(e) e.Value).Where(Function(v) v <> "").Distinct().Select(Function(v) Math.Round(CDbl(v), 3))
        Assert.Equal({10.0}, Values("MaximumFlowGPM"))
        Assert.Equal({37.854}, Values("MaximumFlowLPM"))
        Assert.Equal({145.038}, Values("MaximumPressurePSI"))
        Assert.Equal({10.0}, Values("MaximumPressureBAR"))
        File.Delete(xml)
    End Sub

    <Fact>
    Public Sub AComponentWithoutACavityNameStopsTheExportWithItsMessage()
        Dim env As ObjectId = Manifold(NewDrawing(), "")
        Run("EXpManifold", env.Handle.ToString())
        Assert.Equal({"Cavity footprint name missing in" & Environment.NewLine & "Components colon V2."}, messages)
    End Sub

End Class
