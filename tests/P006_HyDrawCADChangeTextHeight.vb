' Builds a drawing with symbols, a nested sub-system, an envelope and a connection line whose
' labels are 2.5 high, saves it and reopens it, then drives the text-height dialog and applies the
' command's private change step through reflection. ChangeHeights reads the starting height with
' GetTextHeight and shows FChangeTextHeight modally. Meanwhile a timer closes message boxes,
' recording their text in the shared messages list, and runs the given steps one per tick. On OK
' it passes the dialog's checkboxes and typed height to ChangeSymbolTextHeight. Heights and
' LabelHeight read the results back, and messages is cleared at each ChangeHeights call, so a test
' reads it only after its own call.
Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol

''' <summary>
''' The text height change (006): HyDrawChangeTextHeight (004's ChangeTextHeight) refused behind the
''' licence check, and past it, as the command goes on with the settings' dialog, the heights of the
''' item IDs, accessory IDs, property, solenoid and port texts of symbols, sub-systems' children,
''' envelopes and connection lines.
''' </summary>
Public Class P006_HyDrawCADChangeTextHeight

    Private Shared ReadOnly Part As Assembly = GetType(HyDrawCAD_ChangeTextHeight.ChangeTextHeight).Assembly
    ''' <summary>
    ''' Shared by every test and cleared at the start of ChangeHeights; it holds the texts of the
    ''' message boxes closed during the last call.
    ''' </summary>
    Private Shared messages As New List(Of String)

    Private Shared Function Prop(ByVal Name As String, ByVal Value As String) As String
        ' For example, Prop("Pressure", "200") gives an element with InternalName and DisplayName
        ' both "Pressure" and Value "200".
        Return String.Format("<Property InternalName=""{0}"" DisplayName=""{0}"" Value=""{1}""/>", Name, Value)
    End Function

    ''' <summary>
    ''' Adds a new block definition holding the given entities; a BlockReference passed in becomes a
    ''' nested reference. BlockTable.Add throws on a name already in use, so each name is made once.
    ''' </summary>
    Private Shared Function NewBlock(ByVal t As Transaction, ByVal db As Database, ByVal Name As String, ParamArray Entities() As Entity) As BlockTableRecord
        Dim bt As BlockTable = t.GetObject(db.BlockTableId, OpenMode.ForWrite)
        Dim def As New BlockTableRecord() With {.Name = Name}
        bt.Add(def)
        t.AddNewlyCreatedDBObject(def, True)
        For Each e As Entity In Entities
            def.AppendEntity(e)
            t.AddNewlyCreatedDBObject(e, True)
        Next
        Return def
    End Function

    Private Shared Sub AddText(ByVal t As Transaction, ByVal br As BlockReference, ByVal Tag As String, ByVal Text As String, ByVal Height As Double)
        ' Placed at the reference's insertion point in the database's current text style; only the
        ' height is compared later.
        Dim att As New AttributeReference(br.Position, Text, Tag, br.Database.Textstyle) With {.Height = Height}
        br.AttributeCollection.AppendAttribute(att)
        t.AddNewlyCreatedDBObject(att, True)
    End Sub

    ''' <summary>
    ''' A symbol as the insert command writes one: a block reference with its component XML (one
    ''' accessory), its XData, its display-property list (Pressure shown) and its texts, 2.5 high.
    ''' </summary>
    Private Shared Function AddSymbol(ByVal t As Transaction, ByVal Owner As BlockTableRecord, ByVal Def As BlockTableRecord, ByVal Scale As Double, ByVal IsSubSystem As Boolean) As BlockReference
        Dim br As New BlockReference(Point3d.Origin, Def.ObjectId) With {.ScaleFactors = New Scale3d(Scale)}
        Owner.AppendEntity(br)
        t.AddNewlyCreatedDBObject(br, True)
        ' The component record names one accessory whose NameID is AccessoryID0, the same tag as
        ' one of the texts added at 482.
        SymbolProperty.AddXRecordData(t, br, SymbolProperty.GetBufferFromString("<Component><InternalProperties/><ModelData>" & Prop("Pressure", "200") &
            "</ModelData><DesignData/><Accessories><Accessory NameID=""AccessoryID0"" ComponentType=""Filter"" ItemID=""F1""><ModelData/></Accessory></Accessories></Component>", "VESTHyDraw"))
        ' IsSubSystem is written as "True" or "False" by Boolean.ToString; only S is made with
        ' True.
        SymbolProperty.AddXDataToEntity(Nothing, t, br, SymbolProperty.GetBufferFromString("<SymbolProperties>" & Prop("ComponentType", "Valve") &
            Prop("ComponentTypeGroup", "Valves") & Prop("IsSubSystem", IsSubSystem.ToString()) & "</SymbolProperties>", "VESTHyDraw"), "VESTHyDraw")
        Dim dict As DBDictionary = t.GetObject(br.ExtensionDictionary, OpenMode.ForWrite)
        ' Pressure is listed as visible; in OnlyTheTickedKindsOfLabelChange, Pressure is the text
        ' that still changes with only ChkDisplay and ChkHoseID left ticked.
        Dim rec As New Xrecord With {.Data = SymbolProperty.GetBufferFromString("<DisplayProperties><DisplayProperty InternalName=""Pressure"" DisplayName=""Pressure"" Visible=""True""/></DisplayProperties>", "DisplayProperty")}
        dict.SetAt("DisplayProperty", rec)
        t.AddNewlyCreatedDBObject(rec, True)
        ' Each text's tag and value are the same, so results can be looked up by tag.
        For Each tag As String In {"ITEM#", "AccessoryID0", "SOL_ID", "Pressure"}
            AddText(t, br, tag, tag, 2.5)
        Next
        Return br
    End Function

    ''' <summary>A polyline whose XData (of this application) lists its ItemID text.</summary>
    Private Shared Function AddLabelledLine(ByVal t As Transaction, ByVal ms As BlockTableRecord, ByVal AppName As String, ByVal Text As Entity) As Polyline
        ' The text is appended first, so it has the handle that the XData below refers to.
        ms.AppendEntity(Text)
        t.AddNewlyCreatedDBObject(Text, True)
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(0, 50), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(40, 50), 0, 0, 0)
        ms.AppendEntity(pl)
        t.AddNewlyCreatedDBObject(pl, True)
        ' Handle.Value is a Long, so ItemID holds the handle in decimal; LabelHeight reads it back
        ' with CLng.
        SymbolProperty.AddXDataToEntity(Nothing, t, pl, SymbolProperty.GetBufferFromString("<Line><DisplayText ItemID=""" & Text.Handle.Value & """/></Line>", AppName), AppName)
        Return pl
    End Function

    ''' <summary>
    ''' A drawing opened as a user opens one (the objects manager lists its symbols): V1 (scaled 2) and
    ''' V2 share the block VALVE holding a "Port" block named "A", 1 high; a sub-system S holds a child
    ''' symbol; an envelope and a connection line each show an item ID. Returns V1, V2, S, envelope, line.
    ''' </summary>
    Private Shared Function OpenDrawing() As Dictionary(Of String, ObjectId)
        ' Loaded before the drawing is opened, so the objects manager is there to list its
        ' symbols.
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Dim doc As Document = NewDrawing()
        Dim db As Database = doc.Database
        ' Handles are kept rather than ObjectIds, because the ObjectIds belong to this database
        ' while the tests use the reopened one; handles survive the save.
        Dim made As New Dictionary(Of String, Long)
        Using t As Transaction = db.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = t.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            ' The port reference is made before VALVE, so it can be passed to NewBlock as one of
            ' VALVE's entities.
            Dim port As New BlockReference(Point3d.Origin, NewBlock(t, db, "Port", New Circle(Point3d.Origin, Vector3d.ZAxis, 1)).ObjectId)
            Dim valve As BlockTableRecord = NewBlock(t, db, "VALVE", New Circle(Point3d.Origin, Vector3d.ZAxis, 5), port)
            ' Its PORTNAME attribute is added only once the reference belongs to VALVE; V1 and V2
            ' then share that one reference through the block.
            AddText(t, port, "PORTNAME", "A", 1)
            made("V1") = AddSymbol(t, ms, valve, 2, False).Handle.Value
            made("V2") = AddSymbol(t, ms, valve, 1, False).Handle.Value
            Dim subDef As BlockTableRecord = NewBlock(t, db, "SUB")
            ' SUB holds a CHILD symbol of its own, which the child-items checkbox covers.
            AddSymbol(t, subDef, NewBlock(t, db, "CHILD", New Circle(Point3d.Origin, Vector3d.ZAxis, 2)), 1, False)
            made("S") = AddSymbol(t, ms, subDef, 1, True).Handle.Value
            Dim envText As New DBText() With {.TextString = "E1", .Height = 2.5}
            ' The envelope's label is DBText under VESTHyDrawEnv, and the connection line's is
            ' MText under VESTHyDraw, so LabelHeight is tried on both kinds.
            made("Envelope") = AddLabelledLine(t, ms, "VESTHyDrawEnv", envText).Handle.Value
            Dim conText As New MText() With {.Contents = "L1", .TextHeight = 2.5}
            made("Line") = AddLabelledLine(t, ms, "VESTHyDraw", conText).Handle.Value
            t.Commit()
        End Using
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".dwg")
        db.SaveAs(file, DwgVersion.Current)
        Dim opened As Database = Host.Open(file).Database
        ' Each saved handle is mapped to its ObjectId in the reopened database.
        Return made.ToDictionary(Function(kv) kv.Key, Function(kv) opened.GetObjectId(False, New Handle(kv.Value), 0))
    End Function

    ''' <summary>
    ''' The command past its licence check, with the settings' dialog: the dialog opens with the first
    ''' item's item ID height, each step runs on it in turn (a message box is noted and closed), and OK
    ''' changes the heights as the command does.
    ''' </summary>
    Private Shared Function ChangeHeights(ByVal Ids As ObjectIdCollection, ParamArray Steps() As Action(Of Form)) As DialogResult
        Dim cmd As New HyDrawCAD_ChangeTextHeight.ChangeTextHeight
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        ' Invoked on the first id only; the string it returns is what the dialog starts with
        ' ("2.5" for V1 in DialogRefusesAnEmptyOrNonNumericHeightAndNeedsAKindOfLabel).
        Dim height As String = cmd.GetType().GetMethod("GetTextHeight", flags).Invoke(cmd, {Ids(0)})
        Dim stepIndex As Integer = 0, busy As Boolean = False
        messages.Clear()
        Dim tm As New Timer() With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                ' Copied with ToList, because closing a form changes OpenForms
                                ' while it is being looped over; only one box is closed per tick.
                                For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
                                    If f.Visible AndAlso f.GetType().Name = "MessageBoxForm" Then
                                        ' The message text is read from the box's private
                                        ' msgbox_text field before it is closed.
                                        messages.Add(CStr(f.GetType().GetField("msgbox_text", flags).GetValue(f)))
                                        f.Close()
                                        Return
                                    End If
                                Next
                                Dim dialog As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "FChangeTextHeight" AndAlso f.Visible)
                                ' Once every step has run, ticks only close message boxes. busy
                                ' keeps a second step from being queued before the posted one
                                ' starts.
                                If busy OrElse dialog Is Nothing OrElse stepIndex >= Steps.Length Then Return
                                busy = True
                                Dim run As Action(Of Form) = Steps(stepIndex)
                                stepIndex += 1
                                ' The step is posted rather than run inside the tick, so the tick
                                ' handler returns first. busy is cleared as the step begins, so
                                ' later ticks can still close a message box the step opens.
                                dialog.BeginInvoke(New Action(Sub()
                                                                  busy = False
                                                                  run(dialog)
                                                              End Sub))
                            End Sub
        tm.Start()
        Dim form As Type = Part.GetType("HyDrawCAD_ChangeTextHeight.FChangeTextHeight")
        form.GetMethod("SetResourceManager").Invoke(Nothing, {New RenneRo.ResManager})
        ' The dialog's constructor takes the starting height as text.
        Dim frm As Form = Activator.CreateInstance(form, {height})
        ' Returns OK through butOK, or Cancel when the tests click cmdClose.
        Dim result As DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        tm.Stop()
        ' The heights change only on OK; a cancelled dialog leaves the drawing untouched, which
        ' the refusal tests check.
        If result = DialogResult.OK Then
            Dim c As Func(Of String, Boolean) = Function(name) CType(frm.Controls.Find(name, True)(0), CheckBox).Checked
            ' Arguments in the method's order: document, ids, then item ID, display, solenoid and
            ' hose ID boxes, the height exactly as typed (unparsed), then child items and port
            ' name.
            cmd.GetType().GetMethod("ChangeSymbolTextHeight", flags).Invoke(cmd, {Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, Ids,
                c("chkItemID"), c("ChkDisplay"), c("chkSolenoidText"), c("ChkHoseID"), frm.Controls.Find("TxtHeight", True)(0).Text, c("chkChildItems"), c("ChkPortName")})
        End If
        Return result
    End Function

    ''' <summary>
    ''' Unticks the named kinds, types the height and clicks OK; the same step can be run more than
    ''' once, one tick apart.
    ''' </summary>
    Private Shared Function Typed(ByVal Height As String, ParamArray Unticked() As String) As Action(Of Form)
        Return Sub(f)
                   For Each name As String In Unticked
                       CType(f.Controls.Find(name, True)(0), CheckBox).Checked = False
                   Next
                   f.Controls.Find("TxtHeight", True)(0).Text = Height
                   CType(f.Controls.Find("butOK", True)(0), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>The heights of the reference's texts by tag, and of the "Port" texts in its block.</summary>
    Private Shared Function Heights(ByVal id As ObjectId) As Dictionary(Of String, Double)
        Dim br As BlockReference = id.GetObject(OpenMode.ForRead)
        ' ToDictionary throws on a repeated tag, so each reference's tags must be unique.
        Dim h As Dictionary(Of String, Double) = br.AttributeCollection.Cast(Of ObjectId).Select(Function(a) CType(a.GetObject(OpenMode.ForRead), AttributeReference)).ToDictionary(Function(a) a.Tag, Function(a) a.Height)
        ' Reads through the block the reference points to now, so a change that gives V1 a block
        ' of its own is followed.
        For Each child As ObjectId In CType(br.BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)
            Dim port As BlockReference = TryCast(child.GetObject(OpenMode.ForRead), BlockReference)
            ' The nested Port reference's own PORTNAME is read recursively; the name is compared
            ' case-sensitively.
            If port IsNot Nothing AndAlso port.Name = "Port" Then h("PORTNAME") = Heights(child)("PORTNAME")
        Next
        Return h
    End Function

    Private Shared Function LabelHeight(ByVal Line As ObjectId, ByVal AppName As String) As Double
        ' Parses the line's XData as XML and takes DisplayText's ItemID, the decimal handle
        ' written by AddLabelledLine.
        Dim handle As String = XElement.Parse(SymbolProperty.GetStrFromBuffer(CType(Line.GetObject(OpenMode.ForRead), Entity).GetXDataForApplication(AppName))).Element("DisplayText").@ItemID
        Dim text As Entity = Line.Database.GetObjectId(False, New Handle(CLng(handle)), 0).GetObject(OpenMode.ForRead)
        ' The envelope's label is DBText and the connection line's is MText, and each keeps its
        ' height in a different property.
        Return If(TypeOf text Is MText, CType(text, MText).TextHeight, CType(text, DBText).Height)
    End Function

    <Fact>
    Public Sub ChangeTextHeightIsRefusedWithoutALicence()
        Dim ids As Dictionary(Of String, ObjectId) = OpenDrawing()
        Host.Load(Part.Location)
        ' Picks V1 by its handle, then answers "" and "4"; past the refusal, ITEM# keeps 2.5.
        Run("HyDrawChangeTextHeight", ids("V1").Handle.ToString(), "", "4")
        Assert.Equal(2.5, Heights(ids("V1"))("ITEM#"))
    End Sub

    <Fact>
    Public Sub OkGivesEveryLabelOfTheSelectionTheTypedHeight()
        Dim ids As Dictionary(Of String, ObjectId) = OpenDrawing()
        ' V2 is left out of the selection, while S brings in its child.
        Assert.Equal(DialogResult.OK, ChangeHeights(New ObjectIdCollection({ids("V1"), ids("S"), ids("Envelope"), ids("Line")}), Typed("4")))
        Dim v1 As Dictionary(Of String, Double) = Heights(ids("V1"))
        Assert.Equal({4.0, 4, 4, 4}, {v1("ITEM#"), v1("AccessoryID0"), v1("SOL_ID"), v1("Pressure")})
        ' V1's port name is 4 seen at its scale 2, in a block of its own: V2's keeps its height.
        Assert.Equal(2.0, v1("PORTNAME"))
        Assert.Equal(1.0, Heights(ids("V2"))("PORTNAME"))
        Assert.Equal(2.5, Heights(ids("V2"))("ITEM#"))
        Dim subDef As BlockTableRecord = CType(ids("S").GetObject(OpenMode.ForRead), BlockReference).BlockTableRecord.GetObject(OpenMode.ForRead)
        ' The child symbol inside SUB also gets 4, since chkChildItems is left ticked.
        Assert.Equal(4.0, Heights(subDef.Cast(Of ObjectId).First(Function(c) TypeOf c.GetObject(OpenMode.ForRead) Is BlockReference))("ITEM#"))
        Assert.Equal(4.0, LabelHeight(ids("Envelope"), "VESTHyDrawEnv"))
        Assert.Equal(4.0, LabelHeight(ids("Line"), "VESTHyDraw"))
    End Sub

    <Fact>
    Public Sub OnlyTheTickedKindsOfLabelChange()
        Dim ids As Dictionary(Of String, ObjectId) = OpenDrawing()
        ChangeHeights(New ObjectIdCollection({ids("V1"), ids("S")}), Typed("4", "chkItemID", "chkSolenoidText", "ChkPortName", "chkChildItems"))
        Dim v1 As Dictionary(Of String, Double) = Heights(ids("V1"))
        ' With item ID, solenoid, port and child items unticked, only Pressure goes to 4, and
        ' PORTNAME keeps its 1.
        Assert.Equal({2.5, 2.5, 2.5, 4, 1}, {v1("ITEM#"), v1("AccessoryID0"), v1("SOL_ID"), v1("Pressure"), v1("PORTNAME")})
        Dim subDef As BlockTableRecord = CType(ids("S").GetObject(OpenMode.ForRead), BlockReference).BlockTableRecord.GetObject(OpenMode.ForRead)
        ' The child keeps 2.5 even for Pressure, because child items are unticked.
        Assert.Equal(2.5, Heights(subDef.Cast(Of ObjectId).First(Function(c) TypeOf c.GetObject(OpenMode.ForRead) Is BlockReference))("Pressure"))
    End Sub

    <Fact>
    Public Sub DialogRefusesAnEmptyOrNonNumericHeightAndNeedsAKindOfLabel()
        Dim ids As Dictionary(Of String, ObjectId) = OpenDrawing()
        Dim okEnabled As Boolean = True
        Dim result As DialogResult = ChangeHeights(New ObjectIdCollection({ids("V1")}),
            Sub(f) Assert.Equal("2.5", f.Controls.Find("TxtHeight", True)(0).Text),
            Typed(" "), Typed("abc"),
            Sub(f)
                ' All five kinds but chkChildItems are unticked, which is enough to disable OK, so
                ' this step closes the dialog with cmdClose.
                Typed("abc", "chkItemID", "ChkDisplay", "ChkHoseID", "chkSolenoidText", "ChkPortName")(f)
                okEnabled = f.Controls.Find("butOK", True)(0).Enabled
                CType(f.Controls.Find("cmdClose", True)(0), Button).PerformClick()
            End Sub)
        Assert.Equal(DialogResult.Cancel, result)
        ' Exactly two boxes, in order: " " gives the first message and "abc" the second.
        Assert.Equal({"Enter text height", "Enter numeric value"}, messages)
        Assert.False(okEnabled)
        Assert.Equal(2.5, Heights(ids("V1"))("ITEM#"))
    End Sub

    <Fact>
    Public Sub DialogRefusesAHeightOfZeroOrLess()
        Dim ids As Dictionary(Of String, ObjectId) = OpenDrawing()
        ' "-2" is numeric but below zero; its box is closed, and the next step cancels the dialog.
        Dim result As DialogResult = ChangeHeights(New ObjectIdCollection({ids("V1")}), Typed("-2"),
            Sub(f) CType(f.Controls.Find("cmdClose", True)(0), Button).PerformClick())
        Assert.Equal(DialogResult.Cancel, result)
        ' The single message is the same one given for zero.
        Assert.Equal({"Text size should not be zero"}, messages)
        Assert.Equal(2.5, Heights(ids("V1"))("ITEM#"))
    End Sub

End Class
