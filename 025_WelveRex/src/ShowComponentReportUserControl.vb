' Presents one section of a component report inside AutoCAD as a collapsible title over a
' two-column grid, with a label shown instead when there are no issues. Each grid row carries an
' entity ObjectId in its Tag. When the Zoom user setting is on, selecting a row fits the current
' view to that entity and highlights it. A polyline is drawn at a 0.50 mm lineweight, and its
' earlier lineweight is kept in EntLineweight or EnvLineweight so it can be put back later. Any
' other entity is highlighted and made the implied selection. The control's height is recalculated
' from the row count, the IssuesFound state and the expand/collapse state, and a text-then-number
' comparison helper is provided for callers that order labels.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class ShowComponentReportUserControl
    ''' <summary>
    ''' Chooses whether the grid or the "no issues" label is shown, and selects which branch
    ''' SetPreferredHeight and ExpandOrCollapse use.
    ''' </summary>
    Private _IssuesFound As Boolean = False
    Private _NoOfPort As Integer
    ''' <summary>
    ''' Height of the grid captured after each added row; ExpandOrCollapse adds 24 to it when
    ''' restoring the expanded height.
    ''' </summary>
    Private DGVHeight As Double
    Private FirstTimePopulating As Boolean = True
    Private oZoom As Boolean
    ''' <summary>
    ''' Lineweight a non-envelope polyline had before HighlightConnection thickened it. It is one
    ''' shared value, so UnhighlightAllConnections writes it to every non-envelope polyline in model
    ''' space.
    ''' </summary>
    Public EntLineweight As Double
    ''' <summary>
    ''' Same as EntLineweight but for polylines that oSymbol.IsEnvelope reports as envelopes. A
    ''' stored 0 means nothing was captured, and the unhighlight routines then leave the lineweight
    ''' alone.
    ''' </summary>
    Public EnvLineweight As Double
    ''' <summary>
    ''' Created on first use in ZoomObjects. HighlightConnection, UnhighlightConnection and
    ''' UnhighlightAllConnections dereference it, so they depend on ZoomObjects having run first.
    ''' </summary>
    Private oSymbol As ZalviNex_InsertSymbol.SymbolProperty
    Private _IsSubSection As Boolean = False
    Public Property Zoom() As Boolean
        Get
            Return oZoom
        End Get
        Set(ByVal value As Boolean)
            oZoom = value
        End Set
    End Property
    Public Property ControlHeaderText() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property
    Public Property NoOfPort() As Integer
        Get
            Return _NoOfPort
        End Get
        Set(ByVal value As Integer)
            _NoOfPort = value
        End Set
    End Property
    ''' <summary>
    ''' Appends one report row. The ObjectId goes into the row Tag so
    ''' ShowReportDatagrid_SelectionChanged can zoom to it.
    ''' </summary>
    Public Sub PopulateGrid(ByVal Coll1Value As String, ByVal Coll2Value As String, ByVal objid As ObjectId)
        Dim rowIndex As Integer = ShowReportDatagrid.Rows.Add()
        ShowReportDatagrid.Rows(rowIndex).Cells(0).Value = Coll1Value
        ShowReportDatagrid.Rows(rowIndex).Cells(1).Value = Coll2Value
        ' Adding a row can leave it selected; clearing the selection stops the new row from
        ' appearing picked.
        ShowReportDatagrid.ClearSelection()
        ' Tag is assigned only after Add and ClearSelection, so any SelectionChanged raised during
        ' Add finds Tag empty and does not zoom.
        ShowReportDatagrid.Rows(rowIndex).Tag = objid
        ' Height depends on IssuesFound, so that property should be set before rows are added.
        Call SetPreferredHeight()
        DGVHeight = ShowReportDatagrid.Height
        ShowReportDatagrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
    End Sub
    Public ReadOnly Property GridCount
        Get
            Return ShowReportDatagrid.RowCount
        End Get
    End Property
    ''' <summary>
    ''' With issues and rows, the height is the grid's top plus its preferred height, minus 16, plus
    ''' 1 when headers are hidden. For example, Top 24 and preferred height 100 with headers shown
    ''' give 108. With issues but no rows the height is 25. With no issues it is a fixed 43, sized
    ''' for the label.
    ''' </summary>
    Public Sub SetPreferredHeight()
        If IssuesFound Then
            If ShowReportDatagrid.RowCount < 1 Then
                Me.Height = 25
            Else
                Me.Height = ShowReportDatagrid.Top + ShowReportDatagrid.PreferredSize.Height - 16 + IIf(ColumnHeaderVisible, 0, 1)
            End If
        Else
            Me.Height = 43
        End If
    End Sub
    Public Property ColumnHeaderVisible() As Boolean
        Get
            Return ShowReportDatagrid.ColumnHeadersVisible
        End Get
        Set(ByVal value As Boolean)
            ShowReportDatagrid.ColumnHeadersVisible = value
        End Set
    End Property
    ''' <summary>
    ''' Toggles the grid and label as a pair and always resets the title to navy. IsSubSection must
    ''' therefore be set after this property for a black title to stick.
    ''' </summary>
    Public Property IssuesFound() As Boolean
        Get
            Return _IssuesFound
        End Get
        Set(ByVal value As Boolean)
            _IssuesFound = value
            ShowReportDatagrid.Visible = _IssuesFound
            lblnoissuesfound.Visible = Not _IssuesFound
            lblTitle.ForeColor = Color.Navy
        End Set
    End Property
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Public Property IsSubSection() As Boolean
        Get
            Return _IsSubSection
        End Get
        Set(ByVal value As Boolean)
            _IsSubSection = value
            ' The title colour changes only when issues are already flagged; otherwise it keeps
            ' the colour last set by IssuesFound.
            If _IssuesFound Then
                If _IsSubSection = True Then
                    lblTitle.ForeColor = Color.Black
                Else
                    lblTitle.ForeColor = Color.Navy
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Restores one polyline after HighlightConnection. The entity must already be open in a
    ''' caller's transaction, because UpgradeOpen only works on an opened object. A document lock is
    ''' taken for the write.
    ''' </summary>
    Private Sub UnhighlightConnection(ByVal ent As Entity, ByVal ed As Editor)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oDocLock As DocumentLock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        ent.UpgradeOpen()
        ent.Unhighlight()
        If oSymbol.IsEnvelope(ent) Then
            ' Comparing a Double with Nothing tests against 0, so an envelope's lineweight is
            ' restored only when a nonzero value was captured.
            If Not EnvLineweight = Nothing Then
                ent.LineWeight = EnvLineweight
            End If
        Else
            ent.LineWeight = EntLineweight
        End If
        ent.DowngradeOpen()
        ed.UpdateScreen()
        oDocLock.Dispose()

    End Sub
    ''' <summary>
    ''' Opens every model-space entity for write and clears its highlight. An AutoCAD exception on
    ''' any entity aborts the whole transaction, so no unhighlighting is committed.
    ''' </summary>
    Private Sub UnhighlightAllComponents()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oDocLock As DocumentLock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim tr As Transaction = doc.Database.TransactionManager.StartTransaction()
        Using tr
            Try
                Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                For Each objectid As ObjectId In btr
                    Dim ent As Entity = tr.GetObject(objectid, OpenMode.ForWrite)
                    ent.Unhighlight()
                Next
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
            End Try
        End Using
        oDocLock.Dispose()
    End Sub
    Private Sub UnhighlightAllConnections()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oDocLock As DocumentLock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim tr As Transaction = doc.Database.TransactionManager.StartTransaction()
        Using tr
            Try
                Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                ' Only polylines are reset here; other entities keep their highlight until
                ' UnhighlightAllComponents runs.
                For Each objectid As ObjectId In btr
                    Dim ent As Entity = tr.GetObject(objectid, OpenMode.ForWrite)
                    If TypeOf ent Is Polyline Then
                        If oSymbol.IsEnvelope(ent) Then
                            If Not EnvLineweight = Nothing Then
                                ent.LineWeight = EnvLineweight
                            End If
                        Else
                            If Not EntLineweight = Nothing Then
                                ent.LineWeight = EntLineweight
                            End If
                        End If
                        ent.Unhighlight()
                    End If
                Next
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
            End Try
        End Using
        oDocLock.Dispose()
    End Sub
    ''' <summary>
    ''' Saves the entity's current lineweight into the envelope or entity field, then forces
    ''' LineWeight050 so the connection stands out.
    ''' </summary>
    Private Sub HighlightConnection(ByVal ent As Entity, ByVal ed As Editor)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oDocLock As DocumentLock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        ent.UpgradeOpen()
        ent.Highlight()
        If oSymbol.IsEnvelope(ent) Then
            ' A zero lineweight is not captured, so the previously stored value survives. For
            ' example, a polyline at 25 stores 25 and becomes 50; a later unhighlight writes 25
            ' back.
            If Not ent.LineWeight = 0 Then
                EnvLineweight = ent.LineWeight
            End If
        Else
            If Not ent.LineWeight = 0 Then
                EntLineweight = ent.LineWeight
            End If
        End If
        ent.LineWeight = LineWeight.LineWeight050
        ent.DowngradeOpen()
        ed.UpdateScreen()
        oDocLock.Dispose()
    End Sub
    ''' <summary>
    ''' Returns True only when the first string orders strictly after the second; equal strings give
    ''' False. When both start with numbers, the numbers decide, then the uppercase remainder ("10B"
    ''' &gt; "10A"). When both start with text, the uppercase text decides, then the trailing
    ''' numbers by absolute value ("P10" &gt; "P9"), or the remainders as text if either is not
    ''' numeric. A numeric-led string against a text-led string compares both whole strings in
    ''' uppercase.
    ''' </summary>
    Public Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim FirstPartOfStringComapre As String = String.Empty
        Dim SecondPartOfStringComapre As String = String.Empty
        Dim FirstPartOfStringComaprewith As String = String.Empty
        Dim SecondPartOfStringComaprewith As String = String.Empty
        Dim StringGreaterOrNot As Boolean = False
        SplitToTextAndNumberPart(StringToComapre, FirstPartOfStringComapre, SecondPartOfStringComapre)
        SplitToTextAndNumberPart(StringComapreWith, FirstPartOfStringComaprewith, SecondPartOfStringComaprewith)
        If IsNumeric(FirstPartOfStringComapre) And IsNumeric(FirstPartOfStringComaprewith) Then
            If CDbl(FirstPartOfStringComapre) > CDbl(FirstPartOfStringComaprewith) Then
                StringGreaterOrNot = True
            ElseIf CDbl(FirstPartOfStringComapre) < CDbl(FirstPartOfStringComaprewith) Then
                StringGreaterOrNot = False
            ElseIf CDbl(FirstPartOfStringComapre) = CDbl(FirstPartOfStringComaprewith) Then
                If UCase(SecondPartOfStringComapre) > UCase(SecondPartOfStringComaprewith) Then
                    StringGreaterOrNot = True
                Else
                    StringGreaterOrNot = False
                End If
            Else
            End If
        ElseIf Not IsNumeric(FirstPartOfStringComapre) And Not IsNumeric(FirstPartOfStringComaprewith) Then
            If UCase(FirstPartOfStringComapre) > UCase(FirstPartOfStringComaprewith) Then
                StringGreaterOrNot = True
            ElseIf UCase(FirstPartOfStringComapre) < UCase(FirstPartOfStringComaprewith) Then
                StringGreaterOrNot = False
            ElseIf UCase(FirstPartOfStringComapre) = UCase(FirstPartOfStringComaprewith) Then
                If IsNumeric(SecondPartOfStringComapre) And IsNumeric(SecondPartOfStringComaprewith) Then
                    ' Math.Abs matters because a hyphen before the digits is split off as a minus
                    ' sign. "P-3" splits into "P" and "-3", so it compares as 3.
                    If Math.Abs(CDbl(SecondPartOfStringComapre)) > Math.Abs(CDbl(SecondPartOfStringComaprewith)) Then
                        StringGreaterOrNot = True
                    Else
                        StringGreaterOrNot = False
                    End If
                Else
                    If UCase(SecondPartOfStringComapre) > UCase(SecondPartOfStringComaprewith) Then
                        StringGreaterOrNot = True
                    Else
                        StringGreaterOrNot = False
                    End If
                End If
            Else

            End If
        Else
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                StringGreaterOrNot = True
            Else
                StringGreaterOrNot = False
            End If
        End If
        Return StringGreaterOrNot
    End Function
    ''' <summary>
    ''' Splits trimmed text into a leading part and a trailing part. A fully numeric string goes
    ''' wholly into FirstPart. A string starting with a digit keeps its longest numeric prefix in
    ''' FirstPart. A string ending with a digit keeps its longest numeric suffix in SecondPart.
    ''' Anything else goes wholly into FirstPart, and empty input yields two empty parts.
    ''' </summary>
    Public Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        Dim i As Integer
        Dim TextLength As Integer
        FirstPart = ""
        SecondPart = ""
        TextToSplit = Trim(TextToSplit)
        TextLength = Len(TextToSplit)
        If IsNumeric(TextToSplit) Then
            FirstPart = TextToSplit
        Else
            If IsNumeric(Strings.Left(TextToSplit, 1)) Then
                ' The loop does not stop at the first non-numeric prefix, so the last (longest)
                ' numeric prefix wins. "12AB" gives "1", then "12", then "12A" fails, leaving
                ' FirstPart "12" and SecondPart "AB".
                For i = 1 To TextLength
                    If IsNumeric(Strings.Left(TextToSplit, i)) Then
                        FirstPart = Strings.Left(TextToSplit, i)
                        SecondPart = Strings.Right(TextToSplit, TextLength - i)
                    Else

                    End If
                Next
            ElseIf IsNumeric(Strings.Right(TextToSplit, 1)) Then
                For i = 1 To TextLength
                    If IsNumeric(Strings.Right(TextToSplit, i)) Then
                        SecondPart = Strings.Right(TextToSplit, i)
                        FirstPart = Strings.Left(TextToSplit, TextLength - i)
                    Else

                    End If
                Next

            Else
                FirstPart = TextToSplit
            End If
        End If
    End Sub
    ''' <summary>
    ''' Zooms only when the Zoom user setting is on, a drawing is active, and the current row
    ''' carries an ObjectId Tag. Header rows added without a Tag are therefore ignored.
    ''' </summary>
    Private Sub ShowReportDatagrid_SelectionChanged(sender As Object, e As EventArgs) Handles ShowReportDatagrid.SelectionChanged
        If My.Settings.Zoom = True Then
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
                If ShowReportDatagrid.CurrentRow IsNot Nothing Then
                    If ShowReportDatagrid.CurrentRow.Tag IsNot Nothing Then
                        ZoomObjects(ShowReportDatagrid.CurrentRow.Tag)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts a transaction on the active drawing and clears any implied selection. Polylines are
    ''' framed and thickened through HighlightConnection; other entities are highlighted and left as
    ''' the implied selection. An AutoCAD exception aborts the transaction.
    ''' </summary>
    Private Sub ZoomObjects(ByVal objid As ObjectId)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If oSymbol Is Nothing Then
            oSymbol = New ZalviNex_InsertSymbol.SymbolProperty(doc)
        End If
        Dim tr As Transaction = doc.Database.TransactionManager.StartTransaction()
        Dim array As ObjectId() = Nothing
        doc.Editor.SetImpliedSelection(array)
        Try
            Dim ent As Entity = tr.GetObject(objid, OpenMode.ForRead)
            Dim ed As Editor = doc.Editor
            If TypeOf ent Is Polyline Then
                Dim view As ViewTableRecord = ed.GetCurrentView()
                Try
                    Dim dispMatrix As Matrix3d
                    ' Builds the display-to-world transform from the view direction, target and
                    ' twist; its inverse maps world extents into display coordinates.
                    dispMatrix = Matrix3d.PlaneToWorld(view.ViewDirection)
                    dispMatrix = Matrix3d.Displacement(view.Target - Point3d.Origin) * dispMatrix
                    dispMatrix = Matrix3d.Rotation(-view.ViewTwist, view.ViewDirection, view.Target) * dispMatrix

                    ' Now transform it to the DCS

                    dispMatrix = dispMatrix.Inverse()
                    ' Now we transform the entity's GeometricExtents and
                    ' see if we can fit our view to them

                    Dim ext As Extents3d = ent.GeometricExtents
                    ' And finally we transform the extents by the DCS
                    ' matrix in order to define a 2D view

                    ext.TransformBy(dispMatrix)
                    ' Adds a 5-unit margin to each dimension. DCS extents from (10,20) to (30,25)
                    ' give a width of 25, a height of 10 and a centre of (20,22.5).
                    view.Width = ext.MaxPoint.X - ext.MinPoint.X + 5

                    view.Height = ext.MaxPoint.Y - ext.MinPoint.Y + 5

                    view.CenterPoint = New Point2d(
                        (ext.MaxPoint.X + ext.MinPoint.X) / 2,
                        (ext.MaxPoint.Y + ext.MinPoint.Y) / 2
                    )

                    ' Finally updating the view
                    ed.SetCurrentView(view)
                Finally
                    view.Dispose()
                End Try
                ' All polylines are reset before this one is thickened, so only one connection is
                ' emphasised at a time and its prior lineweight is captured fresh.
                UnhighlightAllConnections()
                HighlightConnection(ent, ed)

            Else
                ' All model-space highlights are cleared before the chosen entity is highlighted
                ' and made the implied selection, so it is already picked for the next command.
                UnhighlightAllComponents()
                ent.Highlight()
                Dim impliedSelection(0) As ObjectId

                impliedSelection(0) = ent.ObjectId
                doc.Editor.SetImpliedSelection(impliedSelection)
                Dim view As ViewTableRecord = ed.GetCurrentView()

                Try
                    Dim dispMatrix As Matrix3d
                    dispMatrix = Matrix3d.PlaneToWorld(view.ViewDirection)
                    dispMatrix = Matrix3d.Displacement(view.Target - Point3d.Origin) * dispMatrix
                    dispMatrix = Matrix3d.Rotation(-view.ViewTwist, view.ViewDirection, view.Target) * dispMatrix

                    ' Now transform it to the DCS

                    dispMatrix = dispMatrix.Inverse()
                    ' Now we transform the entity's GeometricExtents and
                    ' see if we can fit our view to them

                    Dim ext As Extents3d = ent.GeometricExtents
                    ' And finally we transform the extents by the DCS
                    ' matrix in order to define a 2D view

                    ext.TransformBy(dispMatrix)
                    view.Width = ext.MaxPoint.X - ext.MinPoint.X + 5

                    view.Height = ext.MaxPoint.Y - ext.MinPoint.Y + 5

                    view.CenterPoint = New Point2d(
                        (ext.MaxPoint.X + ext.MinPoint.X) / 2,
                        (ext.MaxPoint.Y + ext.MinPoint.Y) / 2
                    )

                    ' Finally updating the view
                    ed.SetCurrentView(view)
                Finally
                    view.Dispose()
                End Try

            End If
            tr.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tr.Abort()
        Finally
            tr.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' ImageIndex 0 marks the expanded state. Collapsing sets the height to 24 scaled for DPI.
    ''' Expanding restores DGVHeight + 24, or 105 when there are no issues. At 144 DPI, for example,
    ''' the collapsed height is 36.
    ''' </summary>
    Private Sub ExpandOrCollapse()
        If lblTitle.ImageIndex = 0 Then
            lblTitle.ImageIndex = 1
            Me.Height = ChangeDimValueAccordingToDPI(24, Me)
        Else
            lblTitle.ImageIndex = 0
            If IssuesFound Then
                Me.Height = ChangeDimValueAccordingToDPI(DGVHeight + 24, Me)
            Else
                Me.Height = ChangeDimValueAccordingToDPI(105, Me)
            End If

        End If
    End Sub
    Private Sub lblTitle_Click(sender As System.Object, e As System.EventArgs) Handles lblTitle.Click
        Call ExpandOrCollapse()
    End Sub
    ''' <summary>
    ''' Scales a 96-DPI design value by the control's horizontal DPI; at 120 DPI the factor is 1.25,
    ''' so 24 becomes 30. A Nothing control returns the value unscaled.
    ''' </summary>
    Private Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentControl As UserControl) As Double
        Try
            If Not CurrentControl Is Nothing Then
                Dim gp As Graphics = CurrentControl.CreateGraphics()
                Dim ScaleFactor As Double = gp.DpiX / 96
                ChangeDimValueAccordingToDPI = Value * ScaleFactor
                gp.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

End Class
