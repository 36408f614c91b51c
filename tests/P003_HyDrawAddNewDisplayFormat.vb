Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol
Imports HyDraw_AddNewDisplayFormat

''' <summary>
''' Display formats (003), started as 004's commands start them: AddNewDispProps (a format of up to three
''' model properties shown on the selected symbols) and HyDrawLibraryAddDisplayFormat (a format's text put
''' into the library symbol being edited). Dialogs are driven through a WinForms timer.
''' </summary>
Public Class P003_HyDrawAddNewDisplayFormat
    Implements IClassFixture(Of DataServiceFixture)

    Friend Shared ReadOnly Messages As New List(Of String)

    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
    End Sub

    Friend Shared Function Stepping(ByVal formName As String, ByVal action As Action(Of Form)) As KeyValuePair(Of String, Action(Of Form))
        Return New KeyValuePair(Of String, Action(Of Form))(formName, action)
    End Function

    Friend Shared Function Find(Of T As Control)(ByVal form As Control, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Runs each step on the form it names once that form is the top one showing; a message box is noted
    ''' in Messages and answered Yes where it asks, else closed. Stop the returned timer when the dialog has closed.
    ''' </summary>
    Friend Shared Function Drive(ParamArray steps() As KeyValuePair(Of String, Action(Of Form))) As Timer
        Dim nextStep As Integer = 0
        Dim busy As Boolean = False
        Messages.Clear()
        Dim tm As New Timer() With {.Interval = 150}
        AddHandler tm.Tick, Sub()
                                Dim shown As List(Of Form) = System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible).ToList()
                                Dim box As Form = shown.FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm")
                                If box IsNot Nothing Then
                                    Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
                                    Dim yes As Button = box.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                    If yes IsNot Nothing Then yes.PerformClick() Else box.Close()
                                    Return
                                End If
                                If busy OrElse nextStep >= steps.Length OrElse shown.Count = 0 OrElse shown.Last().Name <> steps(nextStep).Key Then Return
                                Dim run As Action(Of Form) = steps(nextStep).Value
                                Dim top As Form = shown.Last()
                                nextStep += 1
                                busy = True
                                top.BeginInvoke(New Action(Sub()
                                                               busy = False
                                                               run(top)
                                                           End Sub))
                            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>Picks the property in the property picker and confirms it.</summary>
    Private Shared Function Pick(ByVal name As String) As KeyValuePair(Of String, Action(Of Form))
        Return Stepping("SelectPropertyToDisplay", Sub(f)
                                                       Find(Of ListBox)(f, "lstProperties").SelectedItem = name
                                                       Find(Of Button)(f, "BtnOK").PerformClick()
                                                   End Sub)
    End Function

    ''' <summary>Runs AddNewDispProps on the symbol (picked at the selection prompt) with the dialog steps.</summary>
    Private Shared Sub AddFormat(ByVal SymbolID As ObjectId, ParamArray steps() As KeyValuePair(Of String, Action(Of Form)))
        HostIO.In = New StringReader(SymbolID.Handle.ToString() & vbLf)
        HostIO.Out = New StringWriter()
        Dim tm As Timer = Drive(steps)
        Call New ClsAddProperty().AddNewDisplayFormat()
        tm.Stop()
    End Sub

    Private Shared Function Valve(ByVal doc As Document) As ObjectId
        Dim SymbolID As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(SymbolID, "", "100,50"))
        Return SymbolID
    End Function

    Private Shared Function Texts(ByVal doc As Document, ByVal SymbolID As ObjectId) As Dictionary(Of String, String)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim br As BlockReference = tr.GetObject(SymbolID, OpenMode.ForRead)
            Return br.AttributeCollection.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)).ToDictionary(Function(a) a.Tag, Function(a) a.TextString)
        End Using
    End Function

    <Fact>
    Public Sub AFormatOfTwoPropertiesIsShownOnTheSymbolAndKeptInItsDisplayProperties()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = Valve(doc)
        AddFormat(SymbolID,
                  Stepping("FDisplayFormat", Sub(f)
                                                 Find(Of TextBox)(f, "TxtDisplayName").Text = "pressure and voltage"
                                                 Find(Of Button)(f, "BtnSelProp1").PerformClick()
                                             End Sub),
                  Pick("Pressure {psi}"),
                  Stepping("FDisplayFormat", Sub(f)
                                                 Find(Of TextBox)(f, "TxtProp1Prefix").Text = "P="
                                                 Find(Of CheckBox)(f, "ChkProp1UnitDisplay").Checked = True
                                                 Find(Of TextBox)(f, "TxtProp1Suffix").Text = "; "
                                                 Find(Of Button)(f, "BtnSelProp2").PerformClick()
                                             End Sub),
                  Pick("Voltage"),
                  Stepping("FDisplayFormat", Sub(f) Find(Of Button)(f, "BtnAdd").PerformClick()))
        ' The name in proper case without spaces tags the text; the parts are joined as the dialog says.
        Assert.Equal("P=4569 psi; 24 V DC", Texts(doc, SymbolID)("PressureAndVoltage"))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim oDisplay As HyDrawSystem.DisplayPropertySpec = New SymbolProperty(doc).ReadDisplayProperties(tr.GetObject(SymbolID, OpenMode.ForRead))("PressureAndVoltage")
            Assert.Equal("pressure and voltage", oDisplay.DispalyName)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutANameNothingIsAddedAndTheUserIsTold()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = Valve(doc)
        Dim Before As Dictionary(Of String, String) = Texts(doc, SymbolID)
        AddFormat(SymbolID,
                  Stepping("FDisplayFormat", Sub(f) Find(Of Button)(f, "BtnAdd").PerformClick()),
                  Stepping("FDisplayFormat", Sub(f) Find(Of Button)(f, "BtnCancel").PerformClick()))
        Assert.Equal({"Enter display format name"}, Messages)
        Assert.Equal(Before, Texts(doc, SymbolID))
    End Sub

    ''' <summary>
    ''' A library symbol being edited, its AddEditType record as the library explorer writes it (symbol, edit mode,
    ''' library, kind), with the add-in started; on the symbol editor's tab that 004's start makes of its menu's,
    ''' the application is chosen anew, which lists its component types, and the component type is picked.
    ''' </summary>
    Private Shared Function EditSymbol(ByVal ComponentType As String) As Document
        Dim doc As Document = NewDrawing()
        P004_HyDrawCAD.StartAddIn()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim NOD As DBObject = tr.GetObject(doc.Database.NamedObjectsDictionaryId, OpenMode.ForWrite)
            NOD.CreateExtensionDictionary()
            Dim Record As New Xrecord With {.Data = New ResultBuffer(New TypedValue(DxfCode.Text, "VALVE_43"), New TypedValue(DxfCode.Int32, 3),
                                                                      New TypedValue(DxfCode.Text, ""), New TypedValue(DxfCode.Text, "COMPONENT"))}
            CType(tr.GetObject(NOD.ExtensionDictionary, OpenMode.ForWrite), DBDictionary).SetAt("AddEditType", Record)
            tr.AddNewlyCreatedDBObject(Record, True)
            tr.Commit()
        End Using
        Dim TypePanel As Autodesk.Windows.RibbonPanel = Autodesk.Windows.ComponentManager.Ribbon.FindTab("HYDRAWCAD.RBNU_240_62CB5").FindPanel("ID_Type")
        Dim Applications As Autodesk.Windows.RibbonCombo = TypePanel.FindItem("ID_Application")
        Applications.Current = Applications.Items(1)
        Applications.Current = Applications.Items(0)
        Dim Types As Autodesk.Windows.RibbonCombo = TypePanel.FindItem("ID_ComponentType")
        Types.Current = Types.Items.First(Function(i) i.Text = ComponentType)
        Return doc
    End Function

    <Fact>
    Public Sub TheLibraryFormatIsPutAtThePickedPointTurnedAsAnswered()
        Dim doc As Document = EditSymbol("Directional Valve")
        Run("HyDrawLibraryAddDisplayFormat")
        Dim dlg As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "FDisplayFormat_Library" AndAlso Not f.IsDisposed)
        Dim list As ListBox = Find(Of ListBox)(dlg, "DisplayFormatList")
        Assert.Equal({"Model Code", "Manufacturer", "Description"}, list.Items.Cast(Of String))
        list.SelectedItem = "Model Code"
        HostIO.In = New StringReader("10,20" & vbLf & "Yes" & vbLf & "Left" & vbLf)
        Find(Of Button)(dlg, "AddDisplay").PerformClick()
        Find(Of Button)(dlg, "Cancel").PerformClick()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForRead)
            Dim att As AttributeDefinition = ms.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of AttributeDefinition).Single()
            Assert.Equal("MODELCODE", att.Tag)
            Assert.Equal("<Model Code>", att.TextString)
            Assert.Equal(New Point3d(10, 20, 0), att.Position)
            Assert.Equal(90.0, att.Rotation * 180 / Math.PI, 6)
            Assert.Equal("ISO_TEX_DES", att.Layer)
        End Using
    End Sub

    ''' <summary>
    ''' Beside the symbol's item ID the format's text takes the item ID's settings; its turn, in degrees, is
    ''' kept in its XData under its own handle, where the symbol's insertion reads it.
    ''' </summary>
    <Fact>
    Public Sub ALibraryFormatBesideTheItemIDKeepsItsTurnUnderItsOwnHandle()
        Dim doc As Document = EditSymbol("Directional Valve")
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ItemID As New AttributeDefinition(New Point3d(0, 0, 0), "<Item ID>", "ITEM#", "", doc.Database.Textstyle)
            CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(ItemID)
            tr.AddNewlyCreatedDBObject(ItemID, True)
            tr.Commit()
        End Using
        Run("HyDrawLibraryAddDisplayFormat")
        Dim dlg As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "FDisplayFormat_Library" AndAlso Not f.IsDisposed)
        Find(Of ListBox)(dlg, "DisplayFormatList").SelectedItem = "Model Code"
        HostIO.In = New StringReader("10,20" & vbLf & "Yes" & vbLf & "Right" & vbLf)
        Find(Of Button)(dlg, "AddDisplay").PerformClick()
        Find(Of Button)(dlg, "Cancel").PerformClick()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForRead)
            Dim att As AttributeDefinition = ms.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of AttributeDefinition).Single(Function(a) a.Tag = "MODELCODE")
            Dim turn As ResultBuffer = att.GetXDataForApplication(att.Handle.Value.ToString())
            Assert.NotNull(turn)
            Assert.Equal(-90.0, CDbl(turn.AsArray(1).Value), 6)
        End Using
    End Sub

    ''' <summary>
    ''' The form's own command, loaded as the host loads the part: its form has no constructor without
    ''' arguments, so the command cannot start; the error is told and the next command runs.
    ''' </summary>
    <Fact>
    Public Sub AddDisplayFormat1CannotBeMadeAndTheNextCommandRuns()
        NewDrawing()
        Host.Load(GetType(FDisplayFormat).Assembly.Location)
        Assert.Contains("; error: MissingMethodException", Run("AddDisplayFormat1"))
        Assert.Contains("0 entities in model space", Run("LIST"))
    End Sub

    <Fact>
    Public Sub ATypeWithoutFormatsIsNamedAndTheDialogCloses()
        ' The editor's first entry, None, until a component type is picked.
        EditSymbol("None")
        Dim tm As Timer = Drive()
        Run("HyDrawLibraryAddDisplayFormat")
        System.Windows.Forms.Application.DoEvents()
        tm.Stop()
        Assert.Equal({"No display format found for component type None"}, Messages)
        ' Closed while loading: Mono keeps the disposed form listed.
        Assert.True(System.Windows.Forms.Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "FDisplayFormat_Library").IsDisposed)
    End Sub

End Class
