' Provides two rubber-band jigs for the AutoCAD editor, both driven by Editor.Drag, which calls
' Sampler to read the cursor and WorldDraw to draw each frame. CEnvelopeJig, nested in CCommand,
' lets the user drag from a fixed first corner to the opposite corner of an axis-aligned
' rectangle. It rebuilds four vertices on each sample, previews them as a temporary closed
' polyline, and copies them into a kept polyline once the drag is accepted. SymbolPreview drags a
' line from a base point and previews sets of polylines and block references shifted by the same
' offset.
Imports HyDrawCAD_CommonFunction
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Global.HyDrawCAD_CommonFunction
Partial Public Class CCommand

    Private Class CEnvelopeJig
        Inherits Autodesk.AutoCAD.EditorInput.DrawJig
        ''' <summary>
        ''' The first corner given to the constructor; Sampler compares against it but never changes
        ''' it, so every rectangle stays anchored at this point.
        ''' </summary>
        Dim nextPoint As Autodesk.AutoCAD.Geometry.Point3d
        Private Envelopeline As Autodesk.AutoCAD.DatabaseServices.Polyline
        ''' <summary>
        ''' Rebuilt by each Sampler call and read by GetPolylineToDraw and Run; it stays empty until
        ''' the first sample.
        ''' </summary>
        Private vertices As Autodesk.AutoCAD.Geometry.Point3dCollection
        Protected Overrides Function Sampler(prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As Autodesk.AutoCAD.EditorInput.SamplerStatus
            Dim jigOpts As Autodesk.AutoCAD.EditorInput.JigPromptPointOptions = New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions()
            Dim vRes As RenneRo.ResManager = New RenneRo.ResManager
            ' Ortho mode limits the cursor, and accepting a null response lets Enter end the drag
            ' with status None, which Run turns into Cancel.
            jigOpts.UserInputControls = (Autodesk.AutoCAD.EditorInput.UserInputControls.GovernedByOrthoMode Or Autodesk.AutoCAD.EditorInput.UserInputControls.NullResponseAccepted)
            jigOpts.Message = vbLf & vRes.GetString("SelectNextCorner")
            Dim promptPointres As PromptPointResult = prompts.AcquirePoint(jigOpts)
            vRes = Nothing
            Dim _TmpPoint = promptPointres.Value

            'Two point are same
            If nextPoint = _TmpPoint Then
                Return (SamplerStatus.NoChange)
            End If
            Dim p1X As Double
            Dim p1Y As Double
            Dim p2X As Double
            Dim p2Y As Double
            ' The two points are sorted per axis so p1 holds the minimum and p2 the maximum,
            ' whatever direction the user drags.
            If nextPoint.X < _TmpPoint.X Then
                p1X = nextPoint.X
                p2X = _TmpPoint.X
            Else
                p1X = _TmpPoint.X
                p2X = nextPoint.X
            End If

            If nextPoint.Y < _TmpPoint.Y Then
                p1Y = nextPoint.Y
                p2Y = _TmpPoint.Y
            Else
                p1Y = _TmpPoint.Y
                p2Y = nextPoint.Y
            End If

            ' Vertices go top-left, top-right, bottom-right, bottom-left with Z forced to 0; for
            ' anchor (5,2) and cursor (1,8) they are (1,8), (5,8), (5,2), (1,2).
            vertices = New Point3dCollection
            vertices.Add(New Point3d(p1X, p2Y, 0))
            vertices.Add(New Point3d(p2X, p2Y, 0))
            vertices.Add(New Point3d(p2X, p1Y, 0))
            vertices.Add(New Point3d(p1X, p1Y, 0))


            ' The vertices are already updated here, so a cancelled sample still leaves the last
            ' rectangle in the collection.
            If promptPointres.Status = PromptStatus.OK Then
                Return (SamplerStatus.OK)
            End If
            Return (SamplerStatus.Cancel)
        End Function
        Private Function Atan(ByVal y As Double, ByVal x As Double) As Double
            Dim rAngInRad As Double = 0.0
            If x > 0.0 Then rAngInRad = Math.Atan(y / x)
            If x < 0.0 Then
                rAngInRad = Math.Atan(y / x) - System.Math.PI
                GoTo NormalizeAngle
            End If
            If y > 0.0 Then
                rAngInRad = Math.PI
            ElseIf y < 0.0 Then
                rAngInRad = -Math.PI
            End If

NormalizeAngle:
            Return rAngInRad
        End Function
        Private Function computeAngle(ByVal startPoint As Point3d, ByVal endPoint As Point3d, ByVal xdir As Vector3d) As Double
            Dim ydir As Vector3d
            ydir = New Vector3d((endPoint.X - startPoint.X) / 2, (endPoint.Y - startPoint.Y) / 2, (endPoint.Z - startPoint.Z) / 2)
            Dim xd As Double = ydir.DotProduct(xdir)
            Dim yd As Double = ydir.DotProduct(Vector3d.ZAxis.CrossProduct(xdir))
            Return Atan(yd, xd)
        End Function
        Public Sub New(ByVal startPoint As Point3d)
            Envelopeline = New Polyline
            Envelopeline.SetDatabaseDefaults()
            nextPoint = startPoint
            vertices = New Point3dCollection
        End Sub

        ''' <summary>
        ''' Holds the rectangle's vertices only after Run has seen an accepted drag; before that it
        ''' is an empty polyline.
        ''' </summary>
        Public ReadOnly Property Envelope() As Object
            Get
                Return Envelopeline
            End Get
        End Property

        Protected Overrides Function WorldDraw(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
            Dim polyLine As Polyline = GetPolylineToDraw()
            ' The preview polyline is never added to a database, so it is disposed right after
            ' each frame is drawn.
            Dim drawn As Boolean = draw.Geometry.Draw(polyLine)
            polyLine.Dispose()
            Return drawn
        End Function

        Function GetPolylineToDraw() As Polyline
            Dim polyLine As New Polyline

            polyLine.SetDatabaseDefaults()
            polyLine.ColorIndex = 1
            polyLine.Color = acEnvColor
            polyLine.LinetypeScale = 1

            ' Before the first sample the collection is empty, so an empty polyline is drawn and
            ' nothing shows.
            If vertices.Count > 3 Then
                polyLine.AddVertexAt(0, New Point2d(vertices(0).X, vertices(0).Y), 0, 0, 0)
                polyLine.AddVertexAt(1, New Point2d(vertices(1).X, vertices(1).Y), 0, 0, 0)
                polyLine.AddVertexAt(2, New Point2d(vertices(2).X, vertices(2).Y), 0, 0, 0)
                polyLine.AddVertexAt(3, New Point2d(vertices(3).X, vertices(3).Y), 0, 0, 0)
                ' The fifth vertex repeats the first and is removed once Closed is set, leaving
                ' four vertices with the closing edge supplied by Closed.
                polyLine.AddVertexAt(4, New Point2d(vertices(0).X, vertices(0).Y), 0, 0, 0)
                polyLine.Closed = True
                polyLine.RemoveVertexAt(4)
            End If
            Return polyLine
        End Function

        Public Function Run() As Autodesk.AutoCAD.EditorInput.PromptStatus
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim dres As PromptResult = Nothing


            dres = ed.Drag(Me)
            ' On an accepted drag the same four-vertex closed shape is copied into the kept
            ' polyline, which the caller reads through Envelope.
            If dres.Status = PromptStatus.OK And vertices.Count <> 0 Then
                Envelopeline.AddVertexAt(0, New Point2d(vertices(0).X, vertices(0).Y), 0, 0, 0)
                Envelopeline.AddVertexAt(1, New Point2d(vertices(1).X, vertices(1).Y), 0, 0, 0)
                Envelopeline.AddVertexAt(2, New Point2d(vertices(2).X, vertices(2).Y), 0, 0, 0)
                Envelopeline.AddVertexAt(3, New Point2d(vertices(3).X, vertices(3).Y), 0, 0, 0)
                Envelopeline.AddVertexAt(4, New Point2d(vertices(0).X, vertices(0).Y), 0, 0, 0)
                Envelopeline.Closed = True
                Envelopeline.RemoveVertexAt(4)
                Envelopeline.SetDatabaseDefaults()

            ElseIf dres.Status = PromptStatus.None Or vertices.Count = 0 Then
                Return PromptStatus.Cancel
            End If

            Return dres.Status
        End Function

    End Class
End Class

Public Class SymbolPreview
    Inherits DrawJig

    Private InsertPoint As Point3d
    Private oEntity As Entity
    Private blkRefBasePoint As Point3d
    Private promptMessage As String
    Private BasePoint As Point3d
    Private SymbolObjID As ObjectId
    Private Balloons As Collection
    Private oIsEnvelope As Boolean
    Private oPolyLine As Polyline
    Private oBlkRef As BlockReference


    ''' <summary>
    ''' Optional third set of block references moved with the others; Nothing when the caller passes
    ''' no stacked symbols.
    ''' </summary>
    Private AllSelectedSymbols As Dictionary(Of BlockReference, Point3d)
    Private envcoll As Collection
    Private Symcoll As Collection
    ''' <summary>
    ''' Each entity maps to the point it must sit at between frames: a polyline's start point or a
    ''' block reference's position.
    ''' </summary>
    Private envDictt As Dictionary(Of Polyline, Point3d)
    Private symDictt As Dictionary(Of BlockReference, Point3d)


    Public ReadOnly Property InSertionPoint() As Point3d
        Get
            Return InsertPoint
        End Get
    End Property
    Public Sub New(ByVal BPoint As Point3d, ByVal promptmsg As String,
                   ByVal envDict As Dictionary(Of Polyline, Point3d),
                   ByVal symDict As Dictionary(Of BlockReference, Point3d),
                   Optional ByVal Stacked As Dictionary(Of BlockReference, Point3d) = Nothing)
        promptMessage = promptmsg
        BasePoint = BPoint
        Balloons = New Collection
        envDictt = envDict
        symDictt = symDict
        AllSelectedSymbols = Stacked
    End Sub

    ''' <summary>
    ''' Returns True only for an accepted point; Enter (None) or any other status ends the loop with
    ''' False.
    ''' </summary>
    Public Function DoGetPoint() As Boolean
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim res As PromptResult = Nothing
        Do
            res = ed.Drag(Me)
            If res.Status = PromptStatus.OK Then
                Return True
            ElseIf res.Status = PromptStatus.None Then
                Exit Do
            End If
        Loop While res.Status = PromptStatus.OK
        Return False
    End Function

    Protected Overrides Function Sampler(ByVal prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As Autodesk.AutoCAD.EditorInput.SamplerStatus
        Try
            Dim ppOptAngle As JigPromptPointOptions = New JigPromptPointOptions()
            ppOptAngle.UserInputControls = (UserInputControls.NullResponseAccepted Or UserInputControls.Accept3dCoordinates)
            ppOptAngle.Message = promptMessage
            ' With a base point set, the editor draws its own rubber band from BasePoint to the
            ' cursor.
            ppOptAngle.UseBasePoint = True
            ppOptAngle.BasePoint = BasePoint
            Dim pprPoint As PromptPointResult = prompts.AcquirePoint(ppOptAngle)
            Dim _InsertPoint As Point3d = pprPoint.Value
            ' InsertPoint is only updated when the cursor moves, so WorldDraw always uses the most
            ' recent distinct point.
            If _InsertPoint = InsertPoint Then
                Return SamplerStatus.NoChange
            End If
            InsertPoint = _InsertPoint
            If pprPoint.Status = PromptStatus.OK Then
                Return SamplerStatus.OK
            End If
            Return SamplerStatus.Cancel
        Catch ex As Exception

        End Try
    End Function

    Protected Overrides Function WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
        Try
            Dim pnts As New Point3dCollection
            pnts.Add(BasePoint)
            pnts.Add(InsertPoint)
            ' Color index 7 is used for the line from the base point to the cursor.
            draw.SubEntityTraits.Color = 7

            draw.Geometry.Polyline(pnts, Vector3d.ZAxis, New IntPtr(-1))

            Dim oDis As Matrix3d
            Dim TraM As Matrix3d

            ' One displacement from base point to cursor is shared by every previewed entity in
            ' this frame.
            oDis = Matrix3d.Displacement(BasePoint.GetVectorTo(InsertPoint))

            For Each kvp As KeyValuePair(Of Polyline, Point3d) In envDictt
                Dim EnvPoint As Polyline = kvp.Key
                Dim Point As Point3d = kvp.Value
                EnvPoint.TransformBy(oDis)
                draw.Geometry.Draw(EnvPoint)
                ' After drawing, each polyline is moved so its start point returns to its stored
                ' point; this keeps the offset from building up over successive frames.
                TraM = Matrix3d.Displacement((EnvPoint.StartPoint.GetVectorTo(Point)))
                EnvPoint.TransformBy(TraM)
            Next

            For Each kvp As KeyValuePair(Of BlockReference, Point3d) In symDictt
                Dim SymPoint As BlockReference = kvp.Key
                Dim Point As Point3d = kvp.Value

                SymPoint.TransformBy(oDis)
                draw.Geometry.Draw(SymPoint)
                ' Same round trip for block references, using Position as the reference point.
                TraM = Matrix3d.Displacement(((SymPoint.Position).GetVectorTo(Point)))
                SymPoint.TransformBy(TraM)
            Next
            ' The stacked set gets the same shift, draw and return steps, but only when one was
            ' supplied.
            If AllSelectedSymbols IsNot Nothing Then
                For Each kvp As KeyValuePair(Of BlockReference, Point3d) In AllSelectedSymbols
                    Dim SymPoint As BlockReference = kvp.Key
                    Dim Point As Point3d = kvp.Value

                    SymPoint.TransformBy(oDis)
                    draw.Geometry.Draw(SymPoint)
                    TraM = Matrix3d.Displacement(((SymPoint.Position).GetVectorTo(Point)))
                    SymPoint.TransformBy(TraM)
                Next
            End If

            Return True
        Catch ex As System.Exception
            ' Any exception while transforming or drawing ends the frame with False instead of
            ' propagating into the drag.
            Return False
        End Try
    End Function
End Class

End Namespace
