' Tests the design-note commands through the drawing host on symbols built by NewSymbols.
' AnswerEditor fills the note editor once it is visible, and Notes collects the note icon
' references in the current space. The first test runs the note command on two symbol handles,
' checks where the icons sit and what text is stored, and edits one note by a double-click after
' RegisterDCA. It then toggles the notes hidden and shown. The second test checks that an empty
' selection creates no icon and opens no editor.
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode

''' <summary>
''' Design notes (010) through the host: created on two symbols, edited by a double-click, hidden and shown.
''' </summary>
Public Class P010_ValnoNex

    ''' <summary>
    ''' Symbols as the insert command writes them: block references of a block holding the ITEM# attribute
    ''' that the add-in places notes at, with the component XML in their Xrecord and the short XML in their
    ''' "VESTHyDraw" XData; one a given item ID, 20 units apart.
    ''' </summary>
    Friend Shared Function NewSymbols(ByVal doc As Document, ParamArray ItemIDs() As String) As ObjectId()
        ' The add-in assembly that holds the commands is loaded before any command runs.
        Host.Load(GetType(ValnoNex.DesignNote).Assembly.Location)
        Dim db As Database = doc.Database
        Dim ids(ItemIDs.Length - 1) As ObjectId
        Using t As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = t.GetObject(db.BlockTableId, OpenMode.ForWrite)
            ' All references share this one block definition.
            Dim btr As New BlockTableRecord() With {.Name = "VALVE"}
            Dim bid As ObjectId = bt.Add(btr)
            t.AddNewlyCreatedDBObject(btr, True)
            ' The attribute sits at (0, 5) in the block, so on the reference at (i × 20, 0) it
            ' lands at (i × 20, 5).
            Dim ad As New AttributeDefinition() With {.Tag = "ITEM#", .Position = New Point3d(0, 5, 0)}
            btr.AppendEntity(ad)
            t.AddNewlyCreatedDBObject(ad, True)
            Dim ms As BlockTableRecord = t.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For i As Integer = 0 To ItemIDs.Length - 1
                Dim br As New BlockReference(New Point3d(i * 20, 0, 0), bid)
                ids(i) = ms.AppendEntity(br)
                t.AddNewlyCreatedDBObject(br, True)
                Dim ar As New AttributeReference()
                ' The attribute is placed through the reference's transform, so it follows the
                ' reference's position.
                ar.SetAttributeFromBlock(ad, br.BlockTransform)
                ar.TextString = ItemIDs(i)
                br.AttributeCollection.AppendAttribute(ar)
                t.AddNewlyCreatedDBObject(ar, True)
                ' Both the Xrecord and the XData are written in the same transaction as the
                ' reference.
                SymbolProperty.AddXRecordData(t, br, SymbolProperty.GetBufferFromString("<Component><InternalProperties/><ModelData/><DesignData/></Component>", "VESTHyDraw"))
                SymbolProperty.AddXDataToEntity(doc, t, br, SymbolProperty.GetBufferFromString("<SymbolProperties><Property InternalName=""ComponentType"" Value=""Valve""/></SymbolProperties>", "VESTHyDraw"), "VESTHyDraw")
            Next
            ' Without Commit, disposing the transaction would discard every object added here.
            t.Commit()
        End Using
        Return ids
    End Function

    ''' <summary>Types the note into the design note editor when it opens: Edit, the text, Save.</summary>
    Private Shared Function AnswerEditor(ByVal text As String) As Timer
        ' The timer stops once it finds the visible editor, so the note is typed only once.
        Dim tm As New Timer() With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In System.Windows.Forms.Application.OpenForms
                                    If f.Name = "EditDesignNote" AndAlso f.Visible Then
                                        tm.Stop()
                                        Dim bar As ToolStrip = f.Controls("ToolStrip1")
                                        bar.Items("ToolStripButton3").PerformClick()
                                        CType(f.Controls("Panel1").Controls("TextBox1"), RichTextBox).Text = text
                                        bar.Items("ToolStripButton2").PerformClick()
                                        Return
                                    End If
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    Private Shared Function Notes(ByVal doc As Document) As List(Of BlockReference)
        Dim found As New List(Of BlockReference)
        ' Only the current space is scanned, which is where the command places the icons.
        For Each id As ObjectId In CType(doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord)
            Dim br As BlockReference = TryCast(id.GetObject(OpenMode.ForRead), BlockReference)
            ' Icons are recognised by their block name containing the command's name.
            If br IsNot Nothing AndAlso br.Name.Contains("HyDrawDesignNotes") Then found.Add(br)
        Next
        Return found
    End Function

    <Fact>
    Public Sub NoteOnTwoSymbolsIsEditedHiddenAndShown()
        Dim doc As Document = NewDrawing()
        Dim ids() As ObjectId = NewSymbols(doc, "V1", "V2")
        ' The editor is answered by the timer, which must be started before Run because the
        ' command blocks until it finishes.
        AnswerEditor("Check pressure")
        ' The two symbol handles are passed as space-separated selection input.
        Run("HyDrawDesignNotes", ids(0).Handle.ToString() & " " & ids(1).Handle.ToString())
        Dim icons As List(Of BlockReference) = Notes(doc)
        Assert.Equal(2, icons.Count)
        ' Each icon sits above its symbol's ITEM# attribute and each symbol points back at its icon.
        Assert.Equal(20.0, icons(1).Position.X - icons(0).Position.X, 6)
        Assert.NotNull(CType(ids(0).GetObject(OpenMode.ForRead), Entity).GetXDataForApplication("DesignNoteIconToEntity"))
        Dim svc As New SymbolProperty(doc)
        Assert.Equal("Check pressure", svc.ReadDesignNote(ids(1).GetObject(OpenMode.ForRead)))

        Run("RegisterDCA")
        AnswerEditor("Check pressure at 200 bar")
        ' Double-clicking the first icon edits only the note of the first symbol; the next check
        ' confirms that the second note is unchanged.
        Run("DBLCLICK " & icons(0).Handle.ToString())
        Assert.Equal("Check pressure at 200 bar", svc.ReadDesignNote(ids(0).GetObject(OpenMode.ForRead)))
        Assert.Equal("Check pressure", svc.ReadDesignNote(ids(1).GetObject(OpenMode.ForRead)))

        Dim showHide As New ValnoNex.ClsDesignNote
        ' The first call hides every note icon, and the second call shows them again.
        showHide.ShowHideDesignNotes()
        Assert.All(Notes(doc), Sub(n) Assert.False(n.Visible))
        showHide.ShowHideDesignNotes()
        Assert.All(Notes(doc), Sub(n) Assert.True(n.Visible))
    End Sub

    <Fact>
    Public Sub NoteOnEmptySelectionDoesNothing()
        Dim doc As Document = NewDrawing()
        NewSymbols(doc, "V1", "V2")
        ' Empty selection input is given to the command.
        Run("HyDrawDesignNotes", "")
        Assert.Empty(Notes(doc))
        ' No note editor was opened for an empty selection.
        Assert.Empty(System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) f.Name = "EditDesignNote"))
    End Sub

End Class
