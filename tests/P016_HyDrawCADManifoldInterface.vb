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
    Implements IDisposable

    Private ReadOnly messages As New List(Of String)
    Private ReadOnly closer As Timer

    Public Sub New()
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(GetType(ManifoldInterface).Assembly.Location)
        closer = P017_SelsaRen.CloseMessages(messages)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Stop()
    End Sub

    Private Shared Function Cavity(ByVal Name As String) As String
        Return P017_SelsaRen.Prop("CavityName", Name)
    End Function

    ''' <summary>
    ''' Pump P1 (cavity "PUMP-1") and valve V1 (cavity "CV10-2") joined by two lines in an envelope.
    ''' </summary>
    Friend Shared Function Manifold(ByVal doc As Document, Optional ByVal ValveCavity As String = "CV10-2") As ObjectId
        P017_SelsaRen.AddSymbol(doc, 0, 0, "P1", "Pump", "Pumps", Cavity("PUMP-1") & P017_SelsaRen.Prop("ModelCode", "PF-10"))
        P017_SelsaRen.AddSymbol(doc, 30, 0, "V1", "Valve", "Valves", Cavity(ValveCavity) & P017_SelsaRen.Prop("ModelCode", "CV-10"))
        P017_SelsaRen.AddLine(doc, New Point2d(10, 5), New Point2d(30, 5))
        P017_SelsaRen.AddLine(doc, New Point2d(40, 5), New Point2d(0, 5))
        Return P017_SelsaRen.AddEnvelope(doc, -5, -5, 45, 15)
    End Function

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
        Assert.Equal({"P1 PUMP-1 B NET-1", "P1 PUMP-1 A NET-2 head", "V1 CV10-2 B NET-2", "V1 CV10-2 A NET-1 head"}, Cavities(xml))
        Dim root As XElement = XElement.Load(xml)
        Assert.Equal({"NET-1", "NET-2"}, root.Element("Nets").Elements().Select(Function(n) n.Element("NetName").Value))
        Assert.Equal("Inch", root.Element("LengthUnit").Value)
        File.Delete(xml)
    End Sub

    <Fact>
    Public Sub AComponentWithoutACavityNameStopsTheExportWithItsMessage()
        Dim env As ObjectId = Manifold(NewDrawing(), "")
        Run("EXpManifold", env.Handle.ToString())
        Assert.Equal({"Cavity footprint name missing in" & Environment.NewLine & "Components colon V1."}, messages)
    End Sub

End Class
