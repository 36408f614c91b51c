Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol

Namespace Global.HyDrawCAD_AutoStack

    ''' <summary>
    ''' Stacks of symbols, as valves are stacked on one another: the selected symbols are put in a
    ''' row that touches, one above the other from the lowest (or side by side from the leftmost),
    ''' each centred on the one before; the first stays where it is. Each keeps its stack in
    ''' "StacKData" XData: the stack's ID, its place in the stack and the direction. Unstacking
    ''' clears that XData from every symbol of the stack; the symbols stay where they are.
    ''' </summary>
    Public Class AutoStack
        Public Const StackAppName As String = "StacKData"
        Private acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Private oResManager As New RenneRo.ResManager

        ''' <summary>
        ''' Asks for the symbols (the pickfirst ones when there are) and the direction.
        ''' </summary>
        Public Sub StackSymbols()
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim oSymbols As ObjectIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, True, False, False, False, oResManager.GetString("SelectSymbolsToStack"))
            If oSymbols Is Nothing OrElse oSymbols.Count < 2 Then Exit Sub
            Dim oOptions As New PromptKeywordOptions(vbLf & oResManager.GetString("StackDirection"))
            oOptions.Keywords.Add("Vertical")
            oOptions.Keywords.Add("Horizontal")
            oOptions.Keywords.Default = "Vertical"
            Dim oResult As PromptResult = acDoc.Editor.GetKeywords(oOptions)
            If oResult.Status <> PromptStatus.OK Then Exit Sub
            StackSymbols(oSymbols, oResult.StringResult = "Vertical")
        End Sub

        Public Sub StackSymbols(ByVal SymbolIDs As ObjectIdCollection, ByVal Vertical As Boolean)
            Dim StackID As String = Guid.NewGuid.ToString
            Dim oSymbolProperty As New SymbolProperty(acDoc)
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Dim oSymbols As List(Of BlockReference) = SymbolIDs.Cast(Of ObjectId).Select(Function(id) CType(acTrans.GetObject(id, OpenMode.ForWrite), BlockReference)).
                        OrderBy(Function(b) If(Vertical, SymbolExtents(acTrans, b).MinPoint.Y, SymbolExtents(acTrans, b).MinPoint.X)).ToList()
                    For i As Integer = 0 To oSymbols.Count - 1
                        If i > 0 Then
                            Dim oBelow As Extents3d = SymbolExtents(acTrans, oSymbols(i - 1))
                            Dim oExtents As Extents3d = SymbolExtents(acTrans, oSymbols(i))
                            Dim oMove As Vector3d
                            If Vertical Then
                                oMove = New Vector3d(Center(oBelow).X - Center(oExtents).X, oBelow.MaxPoint.Y - oExtents.MinPoint.Y, 0)
                            Else
                                oMove = New Vector3d(oBelow.MaxPoint.X - oExtents.MinPoint.X, Center(oBelow).Y - Center(oExtents).Y, 0)
                            End If
                            oSymbols(i).TransformBy(Matrix3d.Displacement(oMove))
                            oSymbolProperty.RelocateBalloons(oSymbols(i), Matrix3d.Displacement(oMove), acTrans)
                        End If
                        SymbolProperty.AddXDataToEntity(acDoc, acTrans, oSymbols(i), New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, StackAppName),
                            New TypedValue(DxfCode.ExtendedDataAsciiString, StackID), New TypedValue(DxfCode.ExtendedDataInteger16, CShort(i)),
                            New TypedValue(DxfCode.ExtendedDataAsciiString, If(Vertical, "Vertical", "Horizontal"))), StackAppName)
                    Next
                    acTrans.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Unstacks the stack that the symbol is in.
        ''' </summary>
        Public Sub UnStack(ByVal SymbolID As ObjectId)
            If Not CheckLicense(acDoc) Then Exit Sub
            ClearStack(SymbolID)
        End Sub

        ''' <summary>
        ''' The symbols of the symbol's stack lose their "StacKData"; their count (0 when the symbol is
        ''' in no stack).
        ''' </summary>
        Public Function ClearStack(ByVal SymbolID As ObjectId) As Integer
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Dim StackID As String = GetStackID(CType(acTrans.GetObject(SymbolID, OpenMode.ForRead), Entity))
                    If StackID = String.Empty Then Return 0
                    Dim oSpace As BlockTableRecord = acTrans.GetObject(acDoc.Database.CurrentSpaceId, OpenMode.ForRead)
                    For Each oId As ObjectId In oSpace
                        Dim oEntity As Entity = acTrans.GetObject(oId, OpenMode.ForRead)
                        If GetStackID(oEntity) <> StackID Then Continue For
                        oEntity.UpgradeOpen()
                        oEntity.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, StackAppName))
                        ClearStack += 1
                    Next
                    acTrans.Commit()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' The ID of the stack that the entity is in, or empty.
        ''' </summary>
        Public Shared Function GetStackID(ByVal oEntity As Entity) As String
            Dim oBuffer As ResultBuffer = oEntity.GetXDataForApplication(StackAppName)
            If oBuffer Is Nothing Then Return String.Empty
            Dim Values() As TypedValue = oBuffer.AsArray
            Return If(Values.Length > 1, CStr(Values(1).Value), String.Empty)
        End Function

        ''' <summary>
        ''' The extents of what the symbol's block draws, its attributes (texts) left out.
        ''' </summary>
        Public Shared Function SymbolExtents(ByVal acTrans As Transaction, ByVal oSymbol As BlockReference) As Extents3d
            Dim oExtents As New Extents3d(oSymbol.Position, oSymbol.Position)
            Dim First As Boolean = True
            For Each oId As ObjectId In CType(acTrans.GetObject(oSymbol.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim oEntity As Entity = acTrans.GetObject(oId, OpenMode.ForRead)
                If TypeOf oEntity Is AttributeDefinition OrElse oEntity.Bounds Is Nothing Then Continue For
                Dim oPart As Extents3d = oEntity.Bounds.Value
                oPart.TransformBy(oSymbol.BlockTransform)
                If First Then oExtents = oPart Else oExtents.AddExtents(oPart)
                First = False
            Next
            Return oExtents
        End Function

        Public Shared Function Center(ByVal oExtents As Extents3d) As Point3d
            Return New Point3d((oExtents.MinPoint.X + oExtents.MaxPoint.X) / 2, (oExtents.MinPoint.Y + oExtents.MaxPoint.Y) / 2, 0)
        End Function

    End Class

End Namespace
