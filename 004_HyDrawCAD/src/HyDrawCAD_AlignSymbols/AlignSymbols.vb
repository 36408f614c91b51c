Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_AutoStack
Imports HyDrawCAD_InsertSymbol

Namespace Global.HyDrawCAD_AlignSymbols

    ''' <summary>
    ''' Lining symbols up: the selected symbols moved so that an edge or centre line of their shape
    ''' matches the chosen symbol's; a symbol moved across so that the port picked on it lines up
    ''' with the port picked on another (so that the line between them runs straight); and the names
    ''' of external ports set upright and centred above their port.
    ''' </summary>
    Public Class AlignSymbols
        Private acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Private oResManager As New RenneRo.ResManager

        ''' <summary>
        ''' Asks for the symbols (the pickfirst ones when there are), the symbol to align with and
        ''' what to align on.
        ''' </summary>
        Public Sub AlignSymbol()
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim oSymbols As ObjectIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, True, True, False, False, oResManager.GetString("SelectSymbols"))
            If oSymbols Is Nothing OrElse oSymbols.Count = 0 Then Exit Sub
            Dim ReferenceID As ObjectId
            If Not HyDrawCAD_CommonFunction.CCommand.SelectASymbol(acDoc, ReferenceID, oResManager.GetString("SelectSymbolToAlignWith"), True, False) OrElse ReferenceID.IsNull Then Exit Sub
            Dim oOptions As New PromptKeywordOptions(vbLf & oResManager.GetString("AlignOn"))
            For Each Keyword As String In {"Top", "Bottom", "Left", "Right", "Horizontal", "Vertical"}
                oOptions.Keywords.Add(Keyword)
            Next
            oOptions.Keywords.Default = "Horizontal"
            Dim oResult As PromptResult = acDoc.Editor.GetKeywords(oOptions)
            If oResult.Status <> PromptStatus.OK Then Exit Sub
            AlignSymbols(oSymbols, ReferenceID, oResult.StringResult)
        End Sub

        ''' <summary>
        ''' Top, Bottom, Left and Right align that edge; Horizontal the horizontal centre line (the
        ''' symbols' centres at one height), Vertical the vertical one.
        ''' </summary>
        Public Sub AlignSymbols(ByVal SymbolIDs As ObjectIdCollection, ByVal ReferenceID As ObjectId, ByVal AlignOn As String)
            Dim oSymbolProperty As New SymbolProperty(acDoc)
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Dim oWith As Extents3d = AutoStack.SymbolExtents(acTrans, acTrans.GetObject(ReferenceID, OpenMode.ForRead))
                    For Each oId As ObjectId In SymbolIDs
                        If oId = ReferenceID Then Continue For
                        Dim oSymbol As BlockReference = acTrans.GetObject(oId, OpenMode.ForWrite)
                        Dim oExtents As Extents3d = AutoStack.SymbolExtents(acTrans, oSymbol)
                        Dim oMove As Vector3d
                        Select Case AlignOn
                            Case "Top"
                                oMove = New Vector3d(0, oWith.MaxPoint.Y - oExtents.MaxPoint.Y, 0)
                            Case "Bottom"
                                oMove = New Vector3d(0, oWith.MinPoint.Y - oExtents.MinPoint.Y, 0)
                            Case "Left"
                                oMove = New Vector3d(oWith.MinPoint.X - oExtents.MinPoint.X, 0, 0)
                            Case "Right"
                                oMove = New Vector3d(oWith.MaxPoint.X - oExtents.MaxPoint.X, 0, 0)
                            Case "Vertical"
                                oMove = New Vector3d(AutoStack.Center(oWith).X - AutoStack.Center(oExtents).X, 0, 0)
                            Case Else
                                oMove = New Vector3d(0, AutoStack.Center(oWith).Y - AutoStack.Center(oExtents).Y, 0)
                        End Select
                        oSymbol.TransformBy(Matrix3d.Displacement(oMove))
                        oSymbolProperty.RelocateBalloons(oSymbol, Matrix3d.Displacement(oMove), acTrans)
                    Next
                    acTrans.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Asks for the port to align with and the port to move, each picked on its symbol.
        ''' </summary>
        Public Sub AlignSymbolPorts()
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim oWith As PromptEntityResult = acDoc.Editor.GetEntity(New PromptEntityOptions(vbLf & oResManager.GetString("SelectSymbolPortToAlignWith") & ": "))
            If oWith.Status <> PromptStatus.OK Then Exit Sub
            Dim oMove As PromptEntityResult = acDoc.Editor.GetEntity(New PromptEntityOptions(vbLf & oResManager.GetString("SelectSymbolPortToMove") & ": "))
            If oMove.Status <> PromptStatus.OK Then Exit Sub
            If Not AlignPorts(oWith.ObjectId, oWith.PickedPoint, oMove.ObjectId, oMove.PickedPoint) Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("InvalidSelection") & vbLf)
            End If
        End Sub

        ''' <summary>
        ''' The port of SymbolID nearest its pick is brought in line with the port of ReferenceID nearest
        ''' that pick: the symbol moves across the shorter way, so that the two ports share their X (a
        ''' vertical line between them) or their Y (a horizontal one). False when either is no symbol
        ''' with ports, or both are the same symbol.
        ''' </summary>
        Public Function AlignPorts(ByVal ReferenceID As ObjectId, ByVal ReferencePick As Point3d, ByVal SymbolID As ObjectId, ByVal SymbolPick As Point3d) As Boolean
            If ReferenceID = SymbolID Then Return False
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Dim oReference As BlockReference = TryCast(acTrans.GetObject(ReferenceID, OpenMode.ForRead), BlockReference)
                    Dim oSymbol As BlockReference = TryCast(acTrans.GetObject(SymbolID, OpenMode.ForWrite), BlockReference)
                    If oReference Is Nothing OrElse oSymbol Is Nothing Then Return False
                    Dim oWithPorts As Dictionary(Of String, Point3d) = PortPositions(acTrans, oReference)
                    Dim oPorts As Dictionary(Of String, Point3d) = PortPositions(acTrans, oSymbol)
                    If oWithPorts.Count = 0 OrElse oPorts.Count = 0 Then Return False
                    Dim oWithPort As Point3d = oWithPorts.Values.OrderBy(Function(p) p.DistanceTo(ReferencePick)).First()
                    Dim oPort As Point3d = oPorts.Values.OrderBy(Function(p) p.DistanceTo(SymbolPick)).First()
                    Dim oOffset As Vector3d = oPort.GetVectorTo(oWithPort)
                    Dim oMove As Vector3d = If(Math.Abs(oOffset.X) <= Math.Abs(oOffset.Y), New Vector3d(oOffset.X, 0, 0), New Vector3d(0, oOffset.Y, 0))
                    oSymbol.TransformBy(Matrix3d.Displacement(oMove))
                    Call New SymbolProperty(acDoc).RelocateBalloons(oSymbol, Matrix3d.Displacement(oMove), acTrans)
                    acTrans.Commit()
                End Using
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Asks for the external ports (the pickfirst ones when there are).
        ''' </summary>
        Public Sub AlignSystemPortNames()
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim oPorts As ObjectIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, False, True, False, False, oResManager.GetString("SelectSystemPorts"))
            If oPorts Is Nothing OrElse oPorts.Count = 0 Then Exit Sub
            If AlignPortNames(oPorts) > 0 Then acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("SystemPortNamesAlignedSuccessfully") & vbLf)
        End Sub

        ''' <summary>
        ''' Each text (attribute) of the external ports is set upright and placed centred above its
        ''' port's shape, the next above the one before; the count of texts set.
        ''' </summary>
        Public Function AlignPortNames(ByVal PortIDs As ObjectIdCollection) As Integer
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    For Each oId As ObjectId In PortIDs
                        Dim oPort As BlockReference = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), BlockReference)
                        If oPort Is Nothing Then Continue For
                        Dim oShape As Extents3d = AutoStack.SymbolExtents(acTrans, oPort)
                        Dim Y As Double = oShape.MaxPoint.Y
                        For Each oAttId As ObjectId In oPort.AttributeCollection
                            Dim oName As AttributeReference = acTrans.GetObject(oAttId, OpenMode.ForWrite)
                            If oName.Invisible OrElse oName.TextString = String.Empty Then Continue For
                            Y += oName.Height / 2
                            oName.Rotation = 0
                            oName.HorizontalMode = TextHorizontalMode.TextCenter
                            oName.VerticalMode = TextVerticalMode.TextBottom
                            oName.AlignmentPoint = New Point3d(AutoStack.Center(oShape).X, Y, 0)
                            Y += oName.Height
                            AlignPortNames += 1
                        Next
                    Next
                    acTrans.Commit()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Where each port (a nested PORT block) of the symbol lies in the drawing, by its name.
        ''' </summary>
        Public Shared Function PortPositions(ByVal acTrans As Transaction, ByVal oSymbol As BlockReference) As Dictionary(Of String, Point3d)
            Dim oResult As New Dictionary(Of String, Point3d)
            For Each oId As ObjectId In CType(acTrans.GetObject(oSymbol.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim oPort As BlockReference = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), BlockReference)
                If oPort Is Nothing OrElse oPort.Name.ToUpperInvariant <> "PORT" Then Continue For
                Dim Name As String = oResult.Count.ToString()
                For Each oAttId As ObjectId In oPort.AttributeCollection
                    Dim oAtt As AttributeReference = acTrans.GetObject(oAttId, OpenMode.ForRead)
                    If oAtt.Tag.ToUpperInvariant = "PORT_NAME" AndAlso oAtt.TextString <> String.Empty Then Name = oAtt.TextString
                Next
                oResult(Name) = oPort.Position.TransformBy(oSymbol.BlockTransform)
            Next
            Return oResult
        End Function

    End Class

End Namespace
