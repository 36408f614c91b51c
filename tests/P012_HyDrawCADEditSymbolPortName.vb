Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol

''' <summary>
''' The port names of a symbol (012): HyDrawEditPortName refused behind the licence check, and its
''' dialog as EditPortName(SymbolID) (004's EditPortName) opens it past the check: the names of the
''' PORT blocks in the symbol's block listed, edited and shown as the boxes ask.
''' </summary>
Public Class P012_HyDrawCADEditSymbolPortName
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>The objects manager, which numbers an inserted symbol, as the host loads it.</summary>
    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
    End Sub

    ''' <summary>
    ''' Two symbols V1 and V2 of the block VALVE, which holds PORT blocks named as given (PORT_NAME).
    ''' </summary>
    Private Shared Function NewSymbols(ParamArray PortNames() As String) As ObjectId()
        Dim doc As Document = NewDrawing()
        Dim db As Database = doc.Database
        Dim ids(1) As ObjectId
        Using t As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = t.GetObject(db.BlockTableId, OpenMode.ForWrite)
            Dim port As New BlockTableRecord() With {.Name = "PORT"}
            bt.Add(port)
            t.AddNewlyCreatedDBObject(port, True)
            Dim valve As New BlockTableRecord() With {.Name = "VALVE"}
            bt.Add(valve)
            t.AddNewlyCreatedDBObject(valve, True)
            For i As Integer = 0 To PortNames.Length - 1
                Dim br As New BlockReference(New Point3d(i * 10, 0, 0), port.ObjectId)
                valve.AppendEntity(br)
                t.AddNewlyCreatedDBObject(br, True)
                Dim att As New AttributeReference(br.Position, PortNames(i), "PORT_NAME", db.Textstyle)
                br.AttributeCollection.AppendAttribute(att)
                t.AddNewlyCreatedDBObject(att, True)
            Next
            Dim ms As BlockTableRecord = t.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            For i As Integer = 0 To 1
                Dim sym As New BlockReference(New Point3d(i * 50, 0, 0), valve.ObjectId)
                ids(i) = ms.AppendEntity(sym)
                t.AddNewlyCreatedDBObject(sym, True)
                SymbolProperty.AddXDataToEntity(doc, t, sym, SymbolProperty.GetBufferFromString("<SymbolProperties><Property InternalName=""ComponentType"" Value=""Valve""/></SymbolProperties>", "VESTHyDraw"), "VESTHyDraw")
            Next
            t.Commit()
        End Using
        Return ids
    End Function

    ''' <summary>
    ''' Opens the dialog as EditPortName(SymbolID) does past its check, runs the step on it through
    ''' P003's Drive and returns the grid as it was shown: each row's name and other name.
    ''' </summary>
    Private Shared Function EditPorts(ByVal SymbolID As ObjectId, ByVal EditStep As Action(Of Form)) As List(Of String())
        Dim shown As New List(Of String())
        Dim tm As Timer = P003_HyDrawAddNewDisplayFormat.Drive(
            P003_HyDrawAddNewDisplayFormat.Stepping("frmEditPortName", Sub(f)
                                                                          For Each row As DataGridViewRow In CType(f.Controls.Find("DataGridViewPorts", True)(0), DataGridView).Rows
                                                                              shown.Add({CStr(row.Cells(1).Value), CStr(row.Cells(2).Value)})
                                                                          Next
                                                                          EditStep(f)
                                                                      End Sub))
        HyDrawCAD_EditSymbolPortName.frmEditPortName.SetResourceManager(New RenneRo.ResManager)
        Dim dialog As New HyDrawCAD_EditSymbolPortName.frmEditPortName(SymbolID)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dialog)
        tm.Stop()
        Return shown
    End Function

    Private Shared Function Named(ByVal NameShown As Boolean, ByVal OtherShown As Boolean, ParamArray OtherNames() As String) As Action(Of Form)
        Return Sub(f)
                   CType(f.Controls.Find("chkName", True)(0), CheckBox).Checked = NameShown
                   CType(f.Controls.Find("ChkOtherName", True)(0), CheckBox).Checked = OtherShown
                   Dim grid As DataGridView = f.Controls.Find("DataGridViewPorts", True)(0)
                   For i As Integer = 0 To OtherNames.Length - 1
                       grid.Rows(i).Cells(2).Value = OtherNames(i)
                   Next
                   CType(f.Controls.Find("OK_Button", True)(0), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>The port names of the symbol's block, each shown or not.</summary>
    Private Shared Function PortTexts(ByVal SymbolID As ObjectId) As List(Of String)
        Dim texts As New List(Of String)
        For Each id As ObjectId In CType(CType(SymbolID.GetObject(OpenMode.ForRead), BlockReference).BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)
            Dim port As BlockReference = TryCast(id.GetObject(OpenMode.ForRead), BlockReference)
            If port Is Nothing Then Continue For
            For Each a As ObjectId In port.AttributeCollection
                Dim att As AttributeReference = a.GetObject(OpenMode.ForRead)
                If att.Tag = "PORT_NAME" Then texts.Add(If(att.Visible, att.TextString, "(hidden)"))
            Next
        Next
        Return texts
    End Function

    ''' <summary>Puts the grid's cell into editing, as a click on it does, and types the text into its editor.</summary>
    Friend Shared Sub TypeInto(ByVal grid As DataGridView, ByVal row As Integer, ByVal column As Integer, ByVal text As String)
        grid.Focus()
        grid.CurrentCell = grid.Rows(row).Cells(column)
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
    End Sub

    <Fact>
    Public Sub TwoPortsOfAValveTypedIntoTheGridAreRenamedAndTheOthersKept()
        NewDrawing()
        Dim SymbolID As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(SymbolID, "", "100,50"))
        Dim shown As List(Of String()) = EditPorts(SymbolID, Sub(f)
                                                                 Dim grid As DataGridView = f.Controls.Find("DataGridViewPorts", True)(0)
                                                                 TypeInto(grid, 0, 1, "A1")
                                                                 TypeInto(grid, 2, 1, "P1")
                                                                 Dim ok As Button = f.Controls.Find("OK_Button", True)(0)
                                                                 ok.Select()
                                                                 ok.PerformClick()
                                                             End Sub)
        Assert.Equal({"A", "B", "P", "T"}, shown.Select(Function(r) r(0)))
        Assert.Equal({"P1", "T", "A1", "B"}, PortTexts(SymbolID))
    End Sub

    <Fact>
    Public Sub EditPortNameIsRefusedWithoutALicence()
        Dim ids() As ObjectId = NewSymbols("P", "T")
        Host.Load(GetType(HyDrawCAD_EditSymbolPortName.EditSymbolPort).Assembly.Location)
        Run("HyDrawEditPortName", ids(0).Handle.ToString())
        Assert.Empty(System.Windows.Forms.Application.OpenForms.OfType(Of HyDrawCAD_EditSymbolPortName.frmEditPortName))
        Assert.Equal({"P", "T"}, PortTexts(ids(0)))
    End Sub

    <Fact>
    Public Sub OkShowsNameAndOtherNameInTheSymbolsOwnBlock()
        Dim ids() As ObjectId = NewSymbols("T", "P")
        ' Rows are sorted by name.
        Dim shown As List(Of String()) = EditPorts(ids(0), Named(True, True, "A", ""))
        Assert.Equal({New String() {"P", ""}, New String() {"T", ""}}, shown)
        Assert.Equal({"T", "P(A)"}, PortTexts(ids(0)))
        ' V2 shared the block: it keeps its names in a copy of it.
        Assert.Equal({"T", "P"}, PortTexts(ids(1)))
        ' The names are kept apart, so the dialog shows them again as they were typed.
        Assert.Equal({New String() {"P", "A"}, New String() {"T", ""}}, EditPorts(ids(0), Sub(f) f.Close()))
    End Sub

    <Fact>
    Public Sub OtherNameAloneOrNoneAsTheBoxesAsk()
        Dim ids() As ObjectId = NewSymbols("P", "T")
        EditPorts(ids(0), Named(False, True, "A", "B"))
        Assert.Equal({"A", "B"}, PortTexts(ids(0)))
        EditPorts(ids(0), Named(False, False))
        Assert.Equal({"(hidden)", "(hidden)"}, PortTexts(ids(0)))
        ' Opened again and cancelled, the dialog leaves them hidden.
        EditPorts(ids(0), Sub(f) f.Close())
        Assert.Equal({"(hidden)", "(hidden)"}, PortTexts(ids(0)))
    End Sub

    <Fact>
    Public Sub SymbolWithoutPortsIsToldSoAndTheDialogCloses()
        Dim ids() As ObjectId = NewSymbols()
        Assert.Empty(EditPorts(ids(0), Sub(f) f.Close()))
        Assert.Equal({"There is no port in selected symbol"}, P003_HyDrawAddNewDisplayFormat.Messages)
    End Sub

End Class
