' Interactive selection helpers for AutoCAD drawings: each one prompts the user, reads the picked
' entities in a transaction opened for read, and filters them through SymbolProperty checks into
' an ObjectIdCollection or a single ObjectId. Block references count only when IsValidSymbol
' accepts them, and are then split into port and component symbols. Polylines pass as connectors
' or envelopes, and arcs pass as connection lines with no further check. The collection-returning
' methods return Nothing when the user cancels and an empty collection when nothing matched, so
' callers must test for both. User messages come from ResManager string keys.
Imports System
Imports System.Text
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports System.Runtime.InteropServices
Imports System.Linq
Imports HyDrawCAD_InsertSymbol

Partial Public Class CCommand

    ''' <summary>
    ''' Returns the symbols, ports, connector polylines, envelopes and arcs that are already
    ''' selected or that the user picks. When multiSelect is False the prompt accepts a single pick
    ''' only. The Include flags decide which kinds are kept.
    ''' </summary>
    Public Shared Function SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc As Document, multiSelect As Boolean, Optional IncludeComponent As Boolean = True, Optional IncludePorts As Boolean = True, Optional IncludeHyDrawConnection As Boolean = True, Optional IncludeEnvelope As Boolean = True, Optional Prompt As String = "") As ObjectIdCollection

        Dim pickedSymbol As ObjectId() = Nothing
        Dim ResMgr As New RenneRo.ResManager

        'Pick SymbolComp
        Dim symbol As New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)
        ' The preselection is gathered first with the same flags, and the prompt runs only when
        ' that yields nothing. The arguments are passed in the order ports, connections,
        ' component, envelope, which differs from this method's own parameter order.
        Dim ObjIdCollection As ObjectIdCollection = getActiveSelection(IncludePorts, IncludeHyDrawConnection, IncludeComponent, IncludeEnvelope, acDoc, symbol)
        If ObjIdCollection.Count = 0 Then
            Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

            Dim promptSelectOption As New PromptSelectionOptions
            ' With no caller prompt, the wording depends on whether connections can be picked.
            If Prompt = "" Then
                If IncludeHyDrawConnection Then
                    promptSelectOption.MessageForAdding = ResMgr.GetString("SelectSymbolsAndConnections")
                Else
                    promptSelectOption.MessageForAdding = ResMgr.GetString("SelectSymbols")
                End If
            Else
                promptSelectOption.MessageForAdding = Prompt
            End If

            If multiSelect = False Then
                promptSelectOption.SingleOnly = True
                promptSelectOption.SinglePickInSpace = True
            End If
            Dim oPSR As PromptSelectionResult = acDoc.Editor.GetSelection(promptSelectOption)

            ' A Cancel status returns Nothing. Any other non-OK status skips filtering and returns
            ' the still empty collection.
            If oPSR.Status = PromptStatus.OK Then
                Dim ss As SelectionSet = oPSR.Value
                Dim ids As ObjectId() = ss.GetObjectIds()

                Using tmpTran As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Try
                        For Each oID As ObjectId In ids
                            Dim ent As Entity = tmpTran.GetObject(oID, OpenMode.ForRead)

                            ' A valid symbol block goes to exactly one bucket: ports when
                            ' IsPortSymbol is true, components otherwise. Blocks that
                            ' IsValidSymbol rejects are dropped whatever the flags are.
                            If TypeOf ent Is BlockReference Then
                                If symbol.IsValidSymbol(ent) Then
                                    If symbol.IsPortSymbol(ent) Then
                                        If IncludePorts Then
                                            ObjIdCollection.Add(ent.ObjectId)
                                        End If
                                    Else
                                        If IncludeComponent Then
                                            ObjIdCollection.Add(ent.ObjectId)
                                        End If
                                    End If
                                End If
                            ElseIf TypeOf ent Is Polyline Then

                                ' The connector and envelope tests run independently, so one
                                ' polyline is tested against both when both flags are set.
                                If IncludeHyDrawConnection Then
                                    If symbol.IsHyDrawConnector(ent) Then
                                        ObjIdCollection.Add(ent.ObjectId)
                                    End If
                                End If

                                If IncludeEnvelope Then
                                    If symbol.IsEnvelope(ent) Then
                                        ObjIdCollection.Add(ent.ObjectId)
                                    End If
                                End If

                            ElseIf TypeOf ent Is Arc Then
                                ' Arcs are taken as connection lines on the flag alone, with no
                                ' SymbolProperty check.
                                If IncludeHyDrawConnection Then
                                    ObjIdCollection.Add(ent.ObjectId)
                                End If
                            End If

                        Next

                        tmpTran.Commit()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' If reading an entity throws an AutoCAD exception, the loop stops. Ids
                        ' added before the failure stay in the collection.
                        tmpTran.Abort()
                    End Try
                End Using
                If ObjIdCollection.Count = 0 Then
                    acDoc.Editor.WriteMessage(ResMgr.GetString("InvalidSelection") & vbCrLf)
                End If
            ElseIf oPSR.Status = PromptStatus.Cancel Then
                Return Nothing
            End If

            acDoc.Editor.SetImpliedSelection(pickedSymbol)

            Autodesk.AutoCAD.Internal.Utils.PostCommandPrompt()
        End If
        symbol = Nothing
        ResMgr = Nothing

        Return ObjIdCollection

    End Function
    ''' <summary>
    ''' Same filtering as the active-selection variant, but it always prompts, allows multiple picks
    ''' and ignores any preselection.
    ''' </summary>
    Public Shared Function SelectSymbolsPortConnectionLines(acDoc As Document, Optional IncludeComponent As Boolean = True, Optional IncludePorts As Boolean = True, Optional IncludeHyDrawConnection As Boolean = True, Optional IncludeEnvelope As Boolean = True, Optional Prompt As String = "") As ObjectIdCollection


        Dim ObjIdCollection As New ObjectIdCollection
        ' The transaction is opened before the prompt, so the whole pick and filter happens inside
        ' it.
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim ResMgr As New RenneRo.ResManager
        Using acTrans
            Try
                Dim symbol As New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)
                'Pick SymbolComp
                Dim promptSelectOption As New PromptSelectionOptions
                If Prompt = "" Then
                    ' The default prompt here always mentions connections, even when
                    ' IncludeHyDrawConnection is False.
                    promptSelectOption.MessageForAdding = ResMgr.GetString("SelectSymbolsAndConnections")
                Else
                    promptSelectOption.MessageForAdding = Prompt
                End If

                Dim oPSR As PromptSelectionResult = acDoc.Editor.GetSelection(promptSelectOption)

                If oPSR.Status = PromptStatus.OK Then
                    Dim ss As SelectionSet = oPSR.Value
                    Dim ids As ObjectId() = ss.GetObjectIds()

                    For Each oID As ObjectId In ids
                        Dim ent As Entity = acTrans.GetObject(oID, OpenMode.ForRead)

                        If TypeOf ent Is BlockReference Then
                            If symbol.IsValidSymbol(ent) Then
                                If symbol.IsPortSymbol(ent) Then
                                    If IncludePorts Then
                                        ObjIdCollection.Add(ent.ObjectId)
                                    End If
                                Else
                                    If IncludeComponent Then
                                        ObjIdCollection.Add(ent.ObjectId)
                                    End If
                                End If
                            End If
                        ElseIf TypeOf ent Is Polyline Then
                            If IncludeHyDrawConnection Then
                                If symbol.IsHyDrawConnector(ent) Then
                                    ObjIdCollection.Add(ent.ObjectId)
                                End If
                            End If

                            If IncludeEnvelope Then
                                If symbol.IsEnvelope(ent) Then
                                    ObjIdCollection.Add(ent.ObjectId)
                                End If
                            End If

                        ElseIf TypeOf ent Is Arc Then
                            If IncludeHyDrawConnection Then
                                ObjIdCollection.Add(ent.ObjectId)
                            End If
                        End If
                    Next
                    If ObjIdCollection.Count = 0 Then
                        acDoc.Editor.WriteMessage(ResMgr.GetString("InvalidSelection") & vbCrLf)
                    End If
                ElseIf oPSR.Status = PromptStatus.Cancel Then
                    ' Returning inside the Using block disposes the transaction without committing
                    ' it. The caller receives Nothing, not an empty collection.
                    Return Nothing
                End If
                symbol = Nothing
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            End Try

        End Using

        ResMgr = Nothing
        Return ObjIdCollection

    End Function
    ''' <summary>
    ''' The user picks envelope polylines. Each envelope's extents then drive a crossing-window
    ''' selection, and the symbols, ports, connectors and arcs found inside are collected with the
    ''' same rules as the other selectors.
    ''' </summary>
    Public Shared Function SelectSymbolsPortConnectionLinesFromEnvelope(oDoc As Document, Optional IncludeComponent As Boolean = True, Optional IncludePorts As Boolean = True, Optional IncludeHyDrawConnection As Boolean = True, Optional Prompt As String = "") As ObjectIdCollection

        Dim ObjIdCollection As New ObjectIdCollection
        Dim acTrans As Transaction = oDoc.Database.TransactionManager.StartTransaction()
        Dim ResMgr As New RenneRo.ResManager
        Using acTrans
            Try
                Dim symbol As New HyDrawCAD_InsertSymbol.SymbolProperty(oDoc)
                'Pick SymbolComp
                Dim promptSelectOption As New PromptSelectionOptions
                If Prompt = "" Then
                    promptSelectOption.MessageForAdding = ResMgr.GetString("SelectManifold")
                Else
                    promptSelectOption.MessageForAdding = Prompt
                End If
                Dim oPSR As PromptSelectionResult = oDoc.Editor.GetSelection(promptSelectOption)

                If oPSR.Status = PromptStatus.OK Then
                    Dim ss As SelectionSet = oPSR.Value
                    Dim ids As ObjectId() = Nothing
                    ids = ss.GetObjectIds()

                    For Each oID As ObjectId In ids
                        Dim ent As Entity = acTrans.GetObject(oID, OpenMode.ForRead)

                        ' Picked entities that are not polylines are skipped without any message.
                        ' Only polylines that fail IsEnvelope report an error.
                        If TypeOf ent Is Polyline Then
                            If symbol.IsEnvelope(ent) Then
                                ' Extents of min (0,0) and max (10,5) give AA = (0,5), the
                                ' upper-left corner, and CC = (10,0), the lower-right corner. Both
                                ' take Z = 0.
                                Dim minPt As Point3d = ent.GeometricExtents.MinPoint
                                Dim maxPt As Point3d = ent.GeometricExtents.MaxPoint
                                Dim AA As Point3d = New Point3d(minPt.X, maxPt.Y, 0)
                                Dim CC As Point3d = New Point3d(maxPt.X, minPt.Y, 0)

                                ' Both corners go through TransformPointWCStoUCS, because
                                ' SelectCrossingWindow takes its corner points in the current UCS.
                                AA = TransformPointWCStoUCS(AA)
                                CC = TransformPointWCStoUCS(CC)

                                'find object in envelope
                                Dim acSSPrompt As PromptSelectionResult
                                ' A crossing window keeps every entity inside the rectangle or
                                ' touching its edge, so the envelope itself is returned too.
                                acSSPrompt = oDoc.Editor.SelectCrossingWindow(AA, CC)

                                If acSSPrompt.Status = PromptStatus.OK Then
                                    Dim acSSet As SelectionSet = acSSPrompt.Value
                                    Dim acObjectId() As ObjectId = acSSet.GetObjectIds()

                                    For Each i As ObjectId In acObjectId
                                        Dim entEnv As Entity = acTrans.GetObject(i, OpenMode.ForRead)
                                        If TypeOf entEnv Is BlockReference Then
                                            If symbol.IsValidSymbol(entEnv) Then
                                                If symbol.IsPortSymbol(entEnv) Then
                                                    If IncludePorts Then
                                                        ObjIdCollection.Add(entEnv.ObjectId)
                                                    End If
                                                Else
                                                    If IncludeComponent Then
                                                        ObjIdCollection.Add(entEnv.ObjectId)
                                                    End If
                                                End If
                                            End If
                                        ElseIf TypeOf entEnv Is Polyline Then
                                            If IncludeHyDrawConnection Then
                                                If symbol.IsHyDrawConnector(entEnv) Then
                                                    ObjIdCollection.Add(entEnv.ObjectId)
                                                End If
                                            End If

                                        ElseIf TypeOf entEnv Is Arc Then
                                            If IncludeHyDrawConnection Then
                                                ObjIdCollection.Add(entEnv.ObjectId)
                                            End If
                                        End If
                                    Next
                                ElseIf acSSPrompt.Status = PromptStatus.Cancel Then
                                    ' A Cancel from the crossing selection aborts the whole call
                                    ' with Nothing, even if earlier envelopes already added ids.
                                    Return Nothing
                                End If
                            Else
                                ' The non-envelope is reported, and the loop continues with the
                                ' remaining picks.
                                oDoc.Editor.WriteMessage(ResMgr.GetString("EntityisnotManifold") + vbCrLf)
                            End If
                        End If
                    Next
                    If ObjIdCollection.Count = 0 Then
                        oDoc.Editor.WriteMessage(ResMgr.GetString("InvalidSelection") & vbCrLf)
                    End If
                ElseIf oPSR.Status = PromptStatus.Cancel Then
                    Return Nothing
                End If
                symbol = Nothing
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            End Try

        End Using
        ResMgr = Nothing
        Return ObjIdCollection
    End Function
    ''' <summary>
    ''' Builds a closed four-vertex rectangle from two opposite corners and ignores their Z values.
    ''' The polyline is not added to any database, so the caller must append it. The function has no
    ''' declared return type, so callers receive it as Object.
    ''' </summary>
    Public Shared Function CreatePolyline(minpt As Point3d, maxpt As Point3d)
        Dim pI1, pI2 As Point3d
        pI1 = New Point3d(maxpt.X, minpt.Y, 0)
        pI2 = New Point3d(minpt.X, maxpt.Y, 0)
        Dim pLinePoly As New Polyline
        pLinePoly.SetDatabaseDefaults()
        ' For minpt (0,0) and maxpt (4,2), the vertices are (0,0), (4,0), (4,2), (0,2), all with
        ' zero bulge and zero width.
        pLinePoly.AddVertexAt(0, New Point2d(minpt.X, minpt.Y), 0, 0, 0)
        pLinePoly.AddVertexAt(1, New Point2d(pI1.X, pI1.Y), 0, 0, 0)
        pLinePoly.AddVertexAt(2, New Point2d(maxpt.X, maxpt.Y), 0, 0, 0)
        pLinePoly.AddVertexAt(3, New Point2d(pI2.X, pI2.Y), 0, 0, 0)
        pLinePoly.Closed = True
        Return pLinePoly
    End Function
    ''' <summary>
    ''' Selects symbols with envelopes allowed. Only when that selection succeeds does it pass
    ''' UseItemID by reference to GetItemIDIncluded.
    ''' </summary>
    Public Shared Function SelectSymbolsAndUseItemID(acDoc As Document, ByRef ObjIdCollection As ObjectIdCollection, ByRef UseItemID As Boolean, Optional IncludePorts As Boolean = True) As Boolean
        Dim ResMgr As New RenneRo.ResManager

        Dim Prompt As String
        Prompt = ResMgr.GetString("SelectSymbols")

        ' Despite the variable name, True means at least one symbol was selected, and False means
        ' cancel or no match.
        Dim Cancel As Boolean = SelectSymbols(acDoc, ObjIdCollection, Prompt, IncludePorts, True)

        If Cancel Then
            GetItemIDIncluded(acDoc, UseItemID)
        End If

        ResMgr = Nothing

        Return Cancel
    End Function

    ''' <summary>
    ''' Convenience overload that supplies the default SelectSymbols prompt and keeps the envelope
    ''' default.
    ''' </summary>
    Public Shared Function SelectSymbols(acDoc As Document, ByRef ObjIdCollection As ObjectIdCollection, Optional IncludePorts As Boolean = True) As Boolean
        Dim ResMgr As New RenneRo.ResManager

        Dim Prompt As String
        Prompt = ResMgr.GetString("SelectSymbols")
        ResMgr = Nothing

        Return SelectSymbols(acDoc, ObjIdCollection, Prompt, IncludePorts)

    End Function
    ''' <summary>
    ''' Replaces the caller's collection, then fills it with valid symbols and envelope polylines
    ''' from one multi-pick prompt. Returns True only when at least one id was kept.
    ''' </summary>
    Public Shared Function SelectSymbols(acDoc As Document, ByRef ObjIdCollection As ObjectIdCollection, Prompt As String, Optional IncludePorts As Boolean = True, Optional IncludeEnvelope As Boolean = True) As Boolean


        ' The ByRef collection is always replaced, so anything the caller passed in is discarded,
        ' even on cancel.
        ObjIdCollection = New ObjectIdCollection
        Dim ResMgr As New RenneRo.ResManager
        Dim acTypValAr(1) As TypedValue

        acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 0)
        acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, EnvelopeXdataAppName), 1)

        Dim ThePrompt As String = Prompt

        Dim promptSelectOption As New PromptSelectionOptions
        promptSelectOption.MessageForAdding = ThePrompt
        ' AllowDuplicates = False keeps an entity picked twice from appearing twice in the
        ' selection set.
        promptSelectOption.AllowDuplicates = False
        Dim pipeSelectRes As PromptSelectionResult = acDoc.Editor.GetSelection(promptSelectOption)

        If pipeSelectRes.Status = PromptStatus.OK Then
            Dim pickedSymbol As ObjectId() = pipeSelectRes.Value.GetObjectIds()
            Dim oSymProperty As New SymbolProperty(acDoc)

            Dim tmpTran As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                For Each oID As ObjectId In pickedSymbol
                    Dim ent As Entity = tmpTran.GetObject(oID, OpenMode.ForRead)
                    If TypeOf ent Is BlockReference Then

                        If oSymProperty.IsValidSymbol(ent) Then
                            ' Ports are kept only when IncludePorts is set, while non-port symbols
                            ' are always kept. Or does not short-circuit, so IsPortSymbol runs
                            ' even when IncludePorts is True.
                            If IncludePorts Or Not oSymProperty.IsPortSymbol(ent) Then
                                ObjIdCollection.Add(oID)
                            End If
                        End If
                    ElseIf TypeOf ent Is Polyline Then
                        ' Any polyline that IsEnvelope accepts is kept. Connectors and arcs are
                        ' never collected here.
                        If oSymProperty.IsEnvelope(ent) Then
                            ObjIdCollection.Add(oID)
                        End If
                    End If
                Next
                oSymProperty = Nothing
                tmpTran.Commit()
                ' An empty result prints the invalid-selection message and returns False, the same
                ' value as a cancel.
                If ObjIdCollection.Count > 0 Then

                    Return True
                Else
                    acDoc.Editor.WriteMessage(ResMgr.GetString("InvalidSelection") & vbCrLf)
                    Return False
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception 'Then pressed cancel. It is ok to be empty
                ' After an exception the result is False, but ids collected before the failure
                ' remain in the ByRef collection.
                tmpTran.Abort()
                Return False
            Finally

                ' Finally runs after each Return in the Try, so the command prompt is posted and
                ' the transaction disposed on every path that reached the loop.
                MiscMethods.acedPostCommandPrompt()
                tmpTran.Dispose()
                ResMgr = Nothing
            End Try

        End If
        ' Reached only when the selection status was not OK. The prompt is posted here because the
        ' Finally above never ran.
        MiscMethods.acedPostCommandPrompt()
        Return False
    End Function
    ''' <summary>
    ''' Selects one symbol with ports and envelopes allowed. If an AutoCAD exception escapes, the
    ''' function ends without a Return and yields False.
    ''' </summary>
    Public Shared Function SelectASymbol(acDoc As Document, ByRef SymbolObjID As ObjectId) As Boolean
        Dim ResMgr As New RenneRo.ResManager
        Try

            Return SelectAValidSymbol(acDoc, SymbolObjID, ResMgr.GetString("SelectASymbol"), True, True)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        ResMgr = Nothing
    End Function

    ''' <summary>
    ''' Passes straight through to SelectAValidSymbol with the caller's prompt and flags.
    ''' </summary>
    Public Shared Function SelectASymbol(acDoc As Document, ByRef SymbolObjID As ObjectId, propmpt As String, IncludeExternalPort As Boolean, IncludeEnvelope As Boolean) As Boolean

        Return SelectAValidSymbol(acDoc, SymbolObjID, propmpt, IncludeExternalPort, IncludeEnvelope)

    End Function
    ''' <summary>
    ''' Passes straight through to the private insert-port validator below.
    ''' </summary>
    Public Shared Function SelectASymbolForInsertSymPort(acDoc As Document, ByRef SymbolObjID As ObjectId, propmpt As String, IncludeExternalPort As Boolean, IncludeEnvelope As Boolean) As Boolean

        Return SelectAValidSymbolForInsertSymPort(acDoc, SymbolObjID, propmpt, IncludeExternalPort, IncludeEnvelope)

    End Function
    ''' <summary>
    ''' Re-prompts for one entity until a valid symbol block is picked or the user leaves the
    ''' prompt. Returns True only for a valid pick, whose id is then in SymbolObjID.
    ''' </summary>
    Private Shared Function SelectAValidSymbolForInsertSymPort(acDoc As Document, ByRef SymbolObjID As ObjectId, propmpt As String, IncludeExternalPort As Boolean, IncludeEnvelope As Boolean) As Boolean
        Dim Cancel As Boolean = False
        Dim ValidSymbol As Boolean = False
        Dim ResMgr As New RenneRo.ResManager

        ' Each pass starts with ValidSymbol False, because the loop only continues while it is
        ' False.
        While Cancel = False And ValidSymbol = False
            Dim promtRes As PromptEntityResult

            Dim acTypValAr(1) As TypedValue
            acTypValAr.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
            acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 1)
            Dim ss As New SelectionFilter(acTypValAr)

            Dim promptSelectOption As New PromptEntityOptions(vbCrLf + propmpt)
            promptSelectOption.SetRejectMessage(ResMgr.GetString("InvalidSelection"))
            ' Both classes pass the editor's type check, but only block references can end up
            ' valid below. A picked polyline is reported as invalid and prompts again.
            promptSelectOption.AddAllowedClass(GetType(BlockReference), True)
            promptSelectOption.AddAllowedClass(GetType(Polyline), True)

            promtRes = acDoc.Editor.GetEntity(promptSelectOption)

            If promtRes.Status = PromptStatus.OK Then

                Dim tmpTran As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    ' SymbolObjID is set before validation, so after a cancel it still holds the
                    ' last rejected pick, or the caller's value if nothing was picked.
                    SymbolObjID = promtRes.ObjectId
                    Dim ent As Entity = tmpTran.GetObject(SymbolObjID, OpenMode.ForRead)
                    Dim oSymProperty As New SymbolProperty(acDoc)

                    ' The checks run in order: being a block sets valid, a connector clears it,
                    ' and a port clears it when external ports are excluded. Any one failure
                    ' rejects the pick.
                    If TypeOf ent Is BlockReference Then
                        ValidSymbol = True

                    End If
                    If oSymProperty.IsHyDrawConnector(ent) Then
                        ValidSymbol = False
                    End If
                    If IncludeExternalPort = False Then
                        If oSymProperty.IsPortSymbol(ent) Then
                            ValidSymbol = False

                        End If
                    End If

                    oSymProperty = Nothing
                    tmpTran.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    tmpTran.Abort()
                Finally
                    tmpTran.Dispose()
                End Try
            Else
                Cancel = True
            End If
            ' A cancel also leaves ValidSymbol False, so the invalid-selection message prints once
            ' more before the loop exits.
            If ValidSymbol = False Then
                acDoc.Editor.WriteMessage(ResMgr.GetString("InvalidSelection") & vbCrLf)

            Else
                acDoc.Editor.WriteMessage(vbCrLf)

            End If
        End While
        MiscMethods.acedPostCommandPrompt()

        ' False here means the user cancelled or pressed Enter, because the loop exits only then
        ' or on a valid pick.
        Return ValidSymbol
    End Function
End Class
