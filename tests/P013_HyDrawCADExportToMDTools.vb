Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_ExportToMDTools

''' <summary>
''' The export to the manifold design program (013) as 004's ExportToMDTools command starts it: the
''' manifold picked is read into the cavity browser, shown in its palette.
''' </summary>
Public Class P013_HyDrawCADExportToMDTools
    Implements IClassFixture(Of DataServiceFixture)

    Public Sub New(ByVal fixture As DataServiceFixture)
    End Sub

    <Fact>
    Public Sub ThePickedManifoldIsShownInTheCavityBrowsersPalette()
        Dim messages As New List(Of String)
        Dim closer As Timer = P017_SelsaRen.CloseMessages(messages)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Dim env As ObjectId = P016_HyDrawCADManifoldInterface.Manifold(NewDrawing())
        HostIO.In = New StringReader(env.Handle.ToString() & vbLf)
        HostIO.Out = New StringWriter()
        Call New ClsExportToMDTools().LoadExportTOMDTools()
        closer.Stop()
        Dim browser As CavityBrowser = System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).
            SelectMany(Function(f) f.Controls.OfType(Of CavityBrowser)).Single()
        Dim tree As TreeView = CType(browser.Controls.Find("ManifoldBrowserHI", True)(0), TreeView)
        Dim nodes As New List(Of String)
        Dim walk As Action(Of TreeNodeCollection) = Sub(c)
                                                        For Each n As TreeNode In c
                                                            nodes.Add(n.Text)
                                                            walk(n.Nodes)
                                                        Next
                                                    End Sub
        walk(tree.Nodes)
        Assert.Empty(messages)
        ' The manifold's valves with their cavities' ports; it has no external ports.
        Assert.Equal({"Components", "V1", "A", "B", "P", "T", "V2", "A", "B", "P", "T", "Ports"}, nodes.Select(Function(n) n.Trim()))
    End Sub

End Class
