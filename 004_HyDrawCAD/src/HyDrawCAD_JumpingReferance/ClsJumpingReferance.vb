Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol

Namespace Global.HyDrawCAD_JumpingReferance

    ''' <summary>
    ''' Jumping references: a connection line that leaves the drawing at a free end continues at the
    ''' other reference of the same name (on this sheet or the destination sheet). A reference is the
    ''' library's JumpingReference symbol placed with its port on the line's free end, a symbol of
    ''' component type "JumpingReference"; its "JumpingReference" XData holds, in 007's order, the
    ''' reference name, destination sheet, grid square, circuit (connection) type, block name, the
    ''' line's handle and the alignment. Its REFERENCE, SHEET and GRID attributes show them. At most two
    ''' references share a name.
    ''' </summary>
    Public Class ClsJumpingReferance
        Public Const AppName As String = "JumpingReference"
        Public Const ComponentType As String = "JumpingReference"
        Private acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Private oResManager As New RenneRo.ResManager

        ''' <summary>
        ''' Asks for a connection line and puts a jumping reference on its free end.
        ''' </summary>
        Public Sub ClsInsertJumpingReferance()
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim oLines As ObjectIdCollection = Nothing
            If HyDrawCAD_CommonFunction.CCommand.SelectConnectionLines(acDoc, oLines, oResManager.GetString("SelectConnectionLine")) AndAlso oLines.Count > 0 Then
                CheckFreeEndPoint(oLines(0), True)
            End If
        End Sub

        ''' <summary>
        ''' Asks for the reference's name, destination sheet and (when the drawing uses grid squares)
        ''' grid square, and puts the reference on the line's free end. FromCommand tells the command
        ''' from the line's right-click menu; both ask the same.
        ''' </summary>
        Public Sub CheckFreeEndPoint(ByVal LineID As ObjectId, ByVal FromCommand As Boolean)
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim FreeEnd As Point3d
            If Not GetFreeEnd(LineID, FreeEnd) Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("NoConnectionFree") & vbLf)
                Exit Sub
            End If
            Dim ReferenceName As String = String.Empty
            Dim DestinationSheet As String = String.Empty
            Dim GridSquare As String = String.Empty
            If Not AskDetails(ReferenceName, DestinationSheet, GridSquare, String.Empty, String.Empty, String.Empty) Then Exit Sub
            Dim ReferenceID As ObjectId = InsertJumpingReference(LineID, ReferenceName, DestinationSheet, GridSquare)
            If ReferenceID.IsNull Then acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("APairOfJumpingReferenceWithSameNameIsAlreadyExisiting") & vbLf)
        End Sub

        ''' <summary>
        ''' Places the reference on the free end of the line; Null when the line has no free end, the
        ''' library has no reference symbol or two references of the name are already there.
        ''' </summary>
        Public Function InsertJumpingReference(ByVal LineID As ObjectId, ByVal ReferenceName As String, ByVal DestinationSheet As String, ByVal GridSquare As String) As ObjectId
            Dim FreeEnd As Point3d
            Dim Alignment As String = String.Empty
            If Not GetFreeEnd(LineID, FreeEnd, Alignment) Then Return ObjectId.Null
            Dim DrawingPath As String = New HyDrawCAD2021_Utility.CUtility().SymbolLibraryPath & "\Miscellaneous Symbols\dwg\" & ComponentType & ".dwg"
            If Not IO.File.Exists(DrawingPath) Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("JumpingReferenceNotExistInLibrary") & vbLf)
                Return ObjectId.Null
            End If
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    If GetReferences(acTrans, ReferenceName).Count >= 2 Then Return ObjectId.Null
                    Dim oLine As Polyline = acTrans.GetObject(LineID, OpenMode.ForRead)
                    Dim oReference As BlockReference = InsertLibrarySymbol(acDoc, acTrans, DrawingPath, FreeEnd)
                    Dim oSummary As String = "<SymbolProperties><Property InternalName=""ComponentType"" DisplayName=""Component Type"" Value=""" & ComponentType & """></Property></SymbolProperties>"
                    SymbolProperty.AddXDataToEntity(acDoc, acTrans, oReference, SymbolProperty.GetBufferFromString(oSummary, SymbolProperty.XDataAppName), SymbolProperty.XDataAppName)
                    Dim CircuitType As String = New HyDrawCAD_Connections.ConnectionProperties(acDoc).GetPropValue(acTrans, oLine, "Connection", "InternalProperties")
                    Dim BlockName As String = CType(acTrans.GetObject(oReference.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Name
                    Dim oCommand As New HyDrawCAD_CommonFunction.CCommand(acDoc)
                    oCommand.AttachXDataToJumpingReference(acTrans, oReference, ReferenceName, CircuitType, DestinationSheet, GridSquare, Alignment, oLine.Handle.Value.ToString(), BlockName)
                    ShowDetails(acTrans, oReference, ReferenceName, DestinationSheet, GridSquare)
                    acTrans.Commit()
                    Return oReference.ObjectId
                End Using
            End Using
        End Function

        Public Function CheckValidJumpingReference(ByVal SymbolID As ObjectId) As Boolean
            If SymbolID.IsNull Then Return False
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Dim oEntity As Entity = TryCast(acTrans.GetObject(SymbolID, OpenMode.ForRead), Entity)
                CheckValidJumpingReference = oEntity IsNot Nothing AndAlso oEntity.GetXDataForApplication(AppName) IsNot Nothing
                acTrans.Commit()
            End Using
        End Function

        ''' <summary>
        ''' Asks for a reference when SymbolID is Null, then for its new name, destination sheet and grid
        ''' square, each with its present value as the default.
        ''' </summary>
        Public Sub ClsEditJumpingReferance(ByVal SymbolID As ObjectId)
            If Not CheckLicense(acDoc) Then Exit Sub
            If SymbolID.IsNull AndAlso Not SelectReference(SymbolID) Then Exit Sub
            Dim Details() As String = ReadDetails(SymbolID)
            Dim ReferenceName As String = String.Empty
            Dim DestinationSheet As String = String.Empty
            Dim GridSquare As String = String.Empty
            If Not AskDetails(ReferenceName, DestinationSheet, GridSquare, Details(0), Details(1), Details(2)) Then Exit Sub
            If Not RenameJumpingReference(SymbolID, ReferenceName, DestinationSheet, GridSquare) Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("APairOfJumpingReferenceWithSameNameIsAlreadyExisiting") & vbLf)
            End If
        End Sub

        ''' <summary>
        ''' The right-click menu's edit of the reference.
        ''' </summary>
        Public Sub EditJumpingReference(ByVal SymbolID As ObjectId)
            ClsEditJumpingReferance(SymbolID)
        End Sub

        ''' <summary>
        ''' Gives the reference its new details; its partner (the other reference of the old name) takes
        ''' the new name too. False, and nothing changed, when another pair has the new name.
        ''' </summary>
        Public Function RenameJumpingReference(ByVal SymbolID As ObjectId, ByVal ReferenceName As String, ByVal DestinationSheet As String, ByVal GridSquare As String) As Boolean
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Dim oReference As BlockReference = acTrans.GetObject(SymbolID, OpenMode.ForWrite)
                    Dim OldName As String = ReadDetails(oReference)(0)
                    Dim oPair As List(Of ObjectId) = GetReferences(acTrans, OldName)
                    If ReferenceName <> OldName AndAlso GetReferences(acTrans, ReferenceName).Count > 0 Then Return False
                    Dim oCommand As New HyDrawCAD_CommonFunction.CCommand(acDoc)
                    For Each oId As ObjectId In oPair
                        Dim oEntity As BlockReference = acTrans.GetObject(oId, OpenMode.ForWrite)
                        Dim Details() As String = ReadDetails(oEntity)
                        Dim Sheet As String = If(oId = SymbolID, DestinationSheet, Details(1))
                        Dim Grid As String = If(oId = SymbolID, GridSquare, Details(2))
                        oCommand.AttachXDataToJumpingReference(acTrans, oEntity, ReferenceName, Details(3), Sheet, Grid, Details(6), Details(5), Details(4))
                        ShowDetails(acTrans, oEntity, ReferenceName, Sheet, Grid)
                    Next
                    acTrans.Commit()
                End Using
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Asks for a reference when SymbolID is Null and makes its partner the pickfirst selection.
        ''' </summary>
        Public Sub ClsFindJumpingReferance(ByVal SymbolID As ObjectId)
            If Not CheckLicense(acDoc) Then Exit Sub
            If SymbolID.IsNull AndAlso Not SelectReference(SymbolID) Then Exit Sub
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                If Not FindMatchingForJumpingReferance(acTrans, SymbolID, String.Empty, ReadDetails(SymbolID)(0), False, False) Then
                    acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("MatchingPairIsnotAvailable") & vbLf)
                End If
                acTrans.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' Whether another reference than SourceID has the name (and, when DestinationSheet is given,
        ''' that destination sheet). A find (neither IsEdit nor IsInsert) makes it the pickfirst
        ''' selection and tells where it lies.
        ''' </summary>
        Public Function FindMatchingForJumpingReferance(ByVal acTrans As Transaction, ByVal SourceID As ObjectId, ByVal DestinationSheet As String, ByVal ReferenceName As String,
                                                        ByVal IsEdit As Boolean, ByVal IsInsert As Boolean) As Boolean
            For Each oId As ObjectId In GetReferences(acTrans, ReferenceName)
                If oId = SourceID Then Continue For
                Dim oMatch As BlockReference = acTrans.GetObject(oId, OpenMode.ForRead)
                If DestinationSheet <> String.Empty AndAlso ReadDetails(oMatch)(1) <> DestinationSheet Then Continue For
                If Not (IsEdit Or IsInsert) Then
                    acDoc.Editor.SetImpliedSelection(New ObjectId() {oId})
                    acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("JumpingReference") & " " & ReferenceName & ": " & oMatch.Handle.ToString() & " (" & oMatch.Position.X.ToString() & "," & oMatch.Position.Y.ToString() & ")" & vbLf)
                End If
                Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' The line's end that meets no symbol and no other line (its end first), and the side the line
        ''' comes from ("Left" when it runs to the left at that end, else "Right").
        ''' </summary>
        Private Function GetFreeEnd(ByVal LineID As ObjectId, ByRef FreeEnd As Point3d, Optional ByRef Alignment As String = "") As Boolean
            Dim oConnections As New HyDrawCAD_Connections.Connections(acDoc)
            oConnections.ReadConnections()
            Dim oConnection As HyDrawCAD_Connections.Connection = oConnections(LineID)
            If oConnection Is Nothing Then Return False
            Dim Other As Point3d
            If Not (oConnection.isEndContsToSymbol Or oConnection.isEndContsToConnection) Then
                FreeEnd = oConnection.EndPoint
                Other = oConnection.StartPoint
            ElseIf Not (oConnection.isStartContsToSymbol Or oConnection.isStartContsToConnection) Then
                FreeEnd = oConnection.StartPoint
                Other = oConnection.EndPoint
            Else
                Return False
            End If
            Alignment = If(FreeEnd.X < Other.X, "Left", "Right")
            Return True
        End Function

        Private Function AskDetails(ByRef ReferenceName As String, ByRef DestinationSheet As String, ByRef GridSquare As String,
                                    ByVal OldName As String, ByVal OldSheet As String, ByVal OldGrid As String) As Boolean
            If Not AskText("EnterReferenceName", OldName, ReferenceName) OrElse ReferenceName = String.Empty Then Return False
            If Not AskText("EnterDestinationSheetNumber", OldSheet, DestinationSheet) Then Return False
            If HyDrawCAD2021_Utility.CUtility.ReadData(acDoc).GridSquare AndAlso Not AskText("EnterGridSquareName", OldGrid, GridSquare) Then Return False
            Return True
        End Function

        Private Function AskText(ByVal PromptName As String, ByVal OldValue As String, ByRef Value As String) As Boolean
            Dim oOptions As New PromptStringOptions(vbLf & oResManager.GetString(PromptName) & If(OldValue = String.Empty, "", " <" & OldValue & ">") & ": ") With {.AllowSpaces = True}
            Dim oResult As PromptResult = acDoc.Editor.GetString(oOptions)
            If oResult.Status <> PromptStatus.OK Then Return False
            Value = If(oResult.StringResult.Trim = String.Empty, OldValue, oResult.StringResult.Trim)
            Return True
        End Function

        Private Function SelectReference(ByRef SymbolID As ObjectId) As Boolean
            Dim oOptions As New PromptEntityOptions(vbLf & oResManager.GetString("SelectJumpingReference") & ": ")
            Dim oResult As PromptEntityResult = acDoc.Editor.GetEntity(oOptions)
            If oResult.Status <> PromptStatus.OK Then Return False
            If Not CheckValidJumpingReference(oResult.ObjectId) Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("InvalidSelection") & vbLf)
                Return False
            End If
            SymbolID = oResult.ObjectId
            Return True
        End Function

        ''' <summary>
        ''' The references of the drawing's model space with this name.
        ''' </summary>
        Private Function GetReferences(ByVal acTrans As Transaction, ByVal ReferenceName As String) As List(Of ObjectId)
            Dim oResult As New List(Of ObjectId)
            Dim oBlockTable As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            For Each oId As ObjectId In CType(acTrans.GetObject(oBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Dim oEntity As Entity = acTrans.GetObject(oId, OpenMode.ForRead)
                If oEntity.GetXDataForApplication(AppName) IsNot Nothing AndAlso ReadDetails(oEntity)(0) = ReferenceName Then oResult.Add(oId)
            Next
            Return oResult
        End Function

        Private Function ReadDetails(ByVal SymbolID As ObjectId) As String()
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                ReadDetails = ReadDetails(CType(acTrans.GetObject(SymbolID, OpenMode.ForRead), Entity))
                acTrans.Commit()
            End Using
        End Function

        ''' <summary>
        ''' Name, destination sheet, grid square, circuit type, block name, line handle, alignment.
        ''' </summary>
        Private Shared Function ReadDetails(ByVal oEntity As Entity) As String()
            Dim Details(6) As String
            Dim oBuffer As ResultBuffer = oEntity.GetXDataForApplication(AppName)
            Dim Values() As TypedValue = If(oBuffer Is Nothing, New TypedValue() {}, oBuffer.AsArray)
            For i As Integer = 0 To 6
                Details(i) = If(i + 1 < Values.Length, CStr(Values(i + 1).Value), String.Empty)
            Next
            Return Details
        End Function

        Private Sub ShowDetails(ByVal acTrans As Transaction, ByVal oReference As BlockReference, ByVal ReferenceName As String, ByVal DestinationSheet As String, ByVal GridSquare As String)
            For Each oId As ObjectId In oReference.AttributeCollection
                Dim oAttribute As AttributeReference = acTrans.GetObject(oId, OpenMode.ForWrite)
                Select Case oAttribute.Tag.ToUpperInvariant
                    Case "REFERENCE"
                        oAttribute.TextString = ReferenceName
                    Case "SHEET"
                        oAttribute.TextString = DestinationSheet
                    Case "GRID"
                        oAttribute.TextString = GridSquare
                End Select
            Next
        End Sub

    End Class

End Namespace
