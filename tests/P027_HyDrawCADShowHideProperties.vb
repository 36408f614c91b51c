Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol

''' <summary>
''' Showing and hiding properties (027): HyDrawShowHideProperties (004's ShowHideProps) refused behind
''' the licence check, and its dialog as the command opens it past the check: the display properties of
''' the selected components, envelopes, ports and lines listed by kind, and shown or hidden with OK.
''' </summary>
Public Class P027_HyDrawCADShowHideProperties

    Private Shared Sub AddRecord(ByVal t As Transaction, ByVal e As Entity, ByVal Name As String, ByVal Xml As String)
        If e.ExtensionDictionary.IsNull Then e.CreateExtensionDictionary()
        Dim rec As New Xrecord With {.Data = SymbolProperty.GetBufferFromString(Xml, Name)}
        CType(t.GetObject(e.ExtensionDictionary, OpenMode.ForWrite), DBDictionary).SetAt(Name, rec)
        t.AddNewlyCreatedDBObject(rec, True)
    End Sub

    ''' <summary>The display-property list: each name with True (shown) or False.</summary>
    Private Shared Function Shown(ParamArray Props() As Object) As String
        Dim xml As String = "<DisplayProperties>"
        For i As Integer = 0 To Props.Length - 1 Step 2
            xml &= String.Format("<DisplayProperty InternalName=""{0}"" DisplayName=""{0}"" Visible=""{1}""/>", Props(i), Props(i + 1))
        Next
        Return xml & "</DisplayProperties>"
    End Function

    ''' <summary>
    ''' A symbol as the insert command writes one, with its display-property list and an attribute for
    ''' each listed property but Weight (hidden where the list says so).
    ''' </summary>
    Private Shared Function AddSymbol(ByVal t As Transaction, ByVal ms As BlockTableRecord, ByVal ComponentType As String, ParamArray Props() As Object) As ObjectId
        Dim db As Database = ms.Database
        Dim bt As BlockTable = t.GetObject(db.BlockTableId, OpenMode.ForWrite)
        Dim def As New BlockTableRecord() With {.Name = "SYM" & bt.Cast(Of ObjectId).Count()}
        bt.Add(def)
        t.AddNewlyCreatedDBObject(def, True)
        Dim br As New BlockReference(Point3d.Origin, def.ObjectId)
        ms.AppendEntity(br)
        t.AddNewlyCreatedDBObject(br, True)
        SymbolProperty.AddXRecordData(t, br, SymbolProperty.GetBufferFromString("<Component><InternalProperties/><ModelData><Property InternalName=""Weight"" DisplayName=""Weight"" Value=""2.5""/></ModelData><DesignData/></Component>", "VESTHyDraw"))
        SymbolProperty.AddXDataToEntity(Nothing, t, br, SymbolProperty.GetBufferFromString("<SymbolProperties><Property InternalName=""ComponentType"" Value=""" & ComponentType & """/></SymbolProperties>", "VESTHyDraw"), "VESTHyDraw")
        AddRecord(t, br, "DisplayProperty", Shown(Props))
        For i As Integer = 0 To Props.Length - 1 Step 2
            If CStr(Props(i)) = "Weight" Then Continue For
            Dim att As New AttributeReference(br.Position, CStr(Props(i)), CStr(Props(i)), db.Textstyle) With {.Invisible = Not CBool(Props(i + 1))}
            br.AttributeCollection.AppendAttribute(att)
            t.AddNewlyCreatedDBObject(att, True)
        Next
        Return br.ObjectId
    End Function

    ''' <summary>An envelope or a connection line (by its XData) showing one property as a text.</summary>
    Private Shared Function AddLine(ByVal t As Transaction, ByVal ms As BlockTableRecord, ByVal AppName As String, ByVal Prop As String) As ObjectId
        Dim text As New DBText() With {.TextString = Prop}
        ms.AppendEntity(text)
        t.AddNewlyCreatedDBObject(text, True)
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(0, 50), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(40, 50), 0, 0, 0)
        ms.AppendEntity(pl)
        t.AddNewlyCreatedDBObject(pl, True)
        SymbolProperty.AddXDataToEntity(Nothing, t, pl, SymbolProperty.GetBufferFromString("<Line><DisplayText " & Prop & "=""" & text.Handle.Value & """/></Line>", AppName), AppName)
        AddRecord(t, pl, "DisplayProperty", Shown(Prop, True))
        Return pl.ObjectId
    End Function

    ''' <summary>
    ''' A drawing opened as a user opens one (the objects manager lists its items): V1 shows Pressure and
    ''' lists Flow hidden and Weight without a text; V2 lists both hidden; an envelope shows Voltage, a port
    ''' PortSize, a connection line Size; V3 lists only its accessory ID.
    ''' </summary>
    Private Shared Function OpenDrawing() As Dictionary(Of String, ObjectId)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Dim db As Database = NewDrawing().Database
        Dim made As New Dictionary(Of String, ObjectId)
        Using t As Transaction = db.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = t.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            made("V1") = AddSymbol(t, ms, "Valve", "Pressure", True, "Flow", False, "Weight", False)
            made("V2") = AddSymbol(t, ms, "Valve", "Pressure", False, "Flow", False)
            made("V3") = AddSymbol(t, ms, "Valve", "AccessoryID", True)
            made("Port") = AddSymbol(t, ms, "PORT", "PortSize", True)
            made("Envelope") = AddLine(t, ms, "VESTHyDrawEnv", "Voltage")
            made("Line") = AddLine(t, ms, "VESTHyDraw", "Size")
            t.Commit()
        End Using
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".dwg")
        db.SaveAs(file, DwgVersion.Current)
        Dim opened As Database = Host.Open(file).Database
        Return made.ToDictionary(Function(kv) kv.Key, Function(kv) opened.GetObjectId(False, kv.Value.Handle, 0))
    End Function

    ''' <summary>
    ''' Opens the dialog as the command does past its check; the step runs on it through P003's
    ''' Drive. Returns each grid's rows as "name=state" (state 0, 1, or "mixed").
    ''' </summary>
    Private Shared Function ShowHide(ByVal Ids As ObjectIdCollection, ByVal EditStep As Action(Of Form)) As Dictionary(Of String, String())
        Dim grids As New Dictionary(Of String, String())
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive(
            P003_HyDrawAddNewDisplayFormat.Stepping("frmPopulateProperty", Sub(f)
                                                                              For Each name As String In {"CompDataGridView", "PortDataGridView", "ConnDataGridView"}
                                                                                  Dim rows As New List(Of String)
                                                                                  For Each r As DataGridViewRow In CType(f.Controls.Find(name, True)(0), DataGridView).Rows
                                                                                      rows.Add(CStr(r.Cells(0).Value) & "=" & If(r.Cells(1).Value Is Nothing, "mixed", CStr(r.Cells(1).Value)))
                                                                                  Next
                                                                                  grids(name) = rows.ToArray()
                                                                              Next
                                                                              EditStep(f)
                                                                          End Sub))
        HyDrawCAD_ShowHideProperties.frmPopulateProperty.SetResourceManager(New RenneRo.ResManager)
        Try
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New HyDrawCAD_ShowHideProperties.frmPopulateProperty(Ids))
        Catch ex As ObjectDisposedException
            ' Mono's ShowDialog fails on a form that closed itself while loading; Windows returns.
        End Try
        tm.Stop()
        Return grids
    End Function

    ''' <summary>Sets the named rows' states ("name=0" or "name=1") in the grids and clicks OK.</summary>
    Private Shared Function Setting(ParamArray States() As String) As Action(Of Form)
        Return Sub(f)
                   For Each name As String In {"CompDataGridView", "PortDataGridView", "ConnDataGridView"}
                       For Each r As DataGridViewRow In CType(f.Controls.Find(name, True)(0), DataGridView).Rows
                           For Each s As String In States.Where(Function(x) x.StartsWith(r.Cells(0).Value & "="))
                               r.Cells(1).Value = CInt(s.Split("="c)(1))
                           Next
                       Next
                   Next
                   CType(f.Controls.Find("BtnOK", True)(0), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>Each attribute of the symbol, or the line's text, as "name" when shown, else "-name".</summary>
    Private Shared Function Texts(ByVal id As ObjectId) As String()
        Dim e As Entity = id.GetObject(OpenMode.ForRead)
        If TypeOf e Is BlockReference Then
            Return CType(e, BlockReference).AttributeCollection.Cast(Of ObjectId).Select(Function(a) CType(a.GetObject(OpenMode.ForRead), AttributeReference)).
                Select(Function(a) If(a.Invisible, "-", "") & a.Tag).ToArray()
        End If
        Dim dt As XElement = XElement.Parse(SymbolProperty.GetStrFromBuffer(e.GetXDataForApplication(e.XData.AsArray()(0).Value))).Element("DisplayText")
        Dim text As DBText = id.Database.GetObjectId(False, New Handle(CLng(dt.Attributes.First().Value)), 0).GetObject(OpenMode.ForRead)
        Return {If(text.Visible, "", "-") & text.TextString}
    End Function

    <Fact>
    Public Sub ShowHidePropertiesIsRefusedWithoutALicence()
        Dim ids As Dictionary(Of String, ObjectId) = OpenDrawing()
        Host.Load(GetType(HyDrawCAD_ShowHideProperties.ShowProproperty).Assembly.Location)
        Run("HyDrawShowHideProperties", ids("V1").Handle.ToString())
        Assert.Empty(System.Windows.Forms.Application.OpenForms.OfType(Of HyDrawCAD_ShowHideProperties.frmPopulateProperty))
        Assert.Equal({"Pressure", "-Flow"}, Texts(ids("V1")))
    End Sub

    <Fact>
    Public Sub OkShowsAndHidesTheTickedPropertiesOfEachKindAndKeepsMixedOnes()
        Dim ids As Dictionary(Of String, ObjectId) = OpenDrawing()
        Dim grids As Dictionary(Of String, String()) = ShowHide(New ObjectIdCollection({ids("V1"), ids("V2"), ids("Envelope"), ids("Port"), ids("Line")}),
                                                                Setting("Flow=1", "Weight=1", "Voltage=0", "PortSize=0", "Size=0"))
        Assert.Equal({"Pressure=mixed", "Flow=0", "Weight=0", "Voltage=1"}, grids("CompDataGridView"))
        Assert.Equal({"PortSize=1"}, grids("PortDataGridView"))
        Assert.Equal({"Size=1"}, grids("ConnDataGridView"))
        ' V1's Weight had no text: it is added with its value.
        Assert.Equal({"Pressure", "Flow", "Weight"}, Texts(ids("V1")))
        Assert.Equal({"-Pressure", "Flow"}, Texts(ids("V2")))
        Assert.Equal({"-Voltage"}, Texts(ids("Envelope")))
        Assert.Equal({"-PortSize"}, Texts(ids("Port")))
        Assert.Equal({"-Size"}, Texts(ids("Line")))
        ' The states are kept in the drawing and in the objects manager's system.
        Dim svc As New SymbolProperty(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Assert.Equal(HyDrawSystem.DisplayState.Visible, svc.ReadDisplayProperties(ids("V1"))("Weight").Visible)
        Assert.Equal(HyDrawSystem.DisplayState.Hidden, svc.ReadDisplayProperties(ids("Envelope"))("Voltage").Visible)
        Dim v2 As HyDrawSystem.Component = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(ids("V2").Handle.Value.ToString())
        Assert.Equal(HyDrawSystem.DisplayState.Visible, v2.Symbol.DisplayProperties("Flow").Visible)
    End Sub

    <Fact>
    Public Sub ASelectionWithOnlyAccessoryIDsIsToldSoAndTheDialogCloses()
        Dim ids As Dictionary(Of String, ObjectId) = OpenDrawing()
        ShowHide(New ObjectIdCollection({ids("V3")}), Sub(f) f.Close())
        Assert.Equal({"There is no displayable property"}, P003_HyDrawAddNewDisplayFormat.Messages)
    End Sub

End Class
