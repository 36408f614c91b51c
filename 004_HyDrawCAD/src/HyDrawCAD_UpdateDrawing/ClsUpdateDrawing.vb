' Redefines the drawing's Port block from the library file and then gives every port reference
' inside each symbol definition the attribute definitions it lacks. The parameterless
' UpdateDrawingPorts finds the active document and checks the license before it hands off to the
' overload that does the work. That overload needs an existing Port block, redefines it from a
' side database, and then walks all symbols in one transaction. It records each affected symbol in
' UpdatedSymbols, which callers read afterward through GetSymbolCollection.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_UpdateDrawing

    ''' <summary>
    ''' Updates a drawing made with an earlier release of HyDraw: the ports of its symbols (the PORT
    ''' blocks inside them) take the library's current port, Miscellaneous Symbols\dwg\Port.dwg. The
    ''' drawing's port block is defined again from it, and each port of a symbol gets the attributes of
    ''' that definition that it lacks (the values it has are kept). GetSymbolCollection gives the
    ''' symbols whose ports changed, for the system to read them again.
    ''' </summary>
    Public Class ClsUpdateDrawing

        Private Const PortBlockName As String = "Port"
        ''' <summary>
        ''' Only the worker overload adds to this and nothing here clears it, so repeated runs on
        ''' one instance append to the same collection.
        ''' </summary>
        Private UpdatedSymbols As New ObjectIdCollection

        Public Function GetSymbolCollection() As ObjectIdCollection
            Return UpdatedSymbols
        End Function

        Public Sub UpdateDrawingPorts()
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            If acDoc Is Nothing Then Exit Sub
            ' When the license check fails, the method stops here. The overload that takes a
            ' document does not repeat this check.
            If Not CheckLicense(acDoc) Then Exit Sub
            UpdateDrawingPorts(acDoc)
        End Sub

        Public Sub UpdateDrawingPorts(ByVal acDoc As Document)
            Dim oResManager As New RenneRo.ResManager
            Dim PortFile As String = New HyDrawCAD2021_Utility.CUtility().SymbolLibraryPath & "\Miscellaneous Symbols\dwg\" & PortBlockName & ".dwg"
            If Not IO.File.Exists(PortFile) Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("PortSymbolNotExistInLibrary") & ": " & PortFile)
                Exit Sub
            End If
            Dim PortBlockID As ObjectId
            Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                Dim oBlockTable As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                ' A drawing without a Port block has no ports to update, so the method returns
                ' before the library file is read and without any message.
                If Not oBlockTable.Has(PortBlockName) Then Exit Sub
            End Using
            Using oPort As New Database(False, True)
                oPort.ReadDwgFile(PortFile, IO.FileShare.Read, True, "")
                ' With preserveSourceDatabase False, inserting under the existing name replaces
                ' the Port definition's contents. The returned id is the definition that port
                ' references point to, which is why it identifies ports below.
                PortBlockID = acDoc.Database.Insert(PortBlockName, oPort, False)
            End Using
            Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                Dim AttDefs As New List(Of AttributeDefinition)
                ' The new definition's attribute definitions are gathered once, so every port is
                ' checked against the same list.
                For Each EntityID As ObjectId In CType(acTrans.GetObject(PortBlockID, OpenMode.ForRead), BlockTableRecord)
                    Dim oAttDef As AttributeDefinition = TryCast(acTrans.GetObject(EntityID, OpenMode.ForRead), AttributeDefinition)
                    If oAttDef IsNot Nothing Then AttDefs.Add(oAttDef)
                Next
                ' Symbols of one definition share its ports: each definition is updated once.
                Dim ChangedDefinitions As New Dictionary(Of ObjectId, Boolean)
                For Each SymbolID As ObjectId In HyDrawCAD_CommonFunction.CCommand.SelectAllSymbols(acDoc, True, True, False, False)
                    Dim oSymbol As BlockReference = acTrans.GetObject(SymbolID, OpenMode.ForRead)
                    ' Example: three references share one definition. The first walks it and
                    ' records whether attributes were added, and the other two only add their ids
                    ' when that entry is True.
                    If ChangedDefinitions.ContainsKey(oSymbol.BlockTableRecord) Then
                        If ChangedDefinitions(oSymbol.BlockTableRecord) Then UpdatedSymbols.Add(SymbolID)
                        Continue For
                    End If
                    Dim Changed As Boolean = False
                    For Each EntityID As ObjectId In CType(acTrans.GetObject(oSymbol.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        Dim oPortRef As BlockReference = TryCast(acTrans.GetObject(EntityID, OpenMode.ForRead), BlockReference)
                        ' Only Port references placed directly in the symbol's definition are
                        ' handled, and deeper nesting is not visited.
                        If oPortRef Is Nothing OrElse oPortRef.BlockTableRecord <> PortBlockID Then Continue For
                        Dim Tags As New List(Of String)
                        For Each AttributeID As ObjectId In oPortRef.AttributeCollection
                            ' Tags are held in upper case, so an existing tag that differs only in
                            ' case counts as present and is not added twice.
                            Tags.Add(CType(acTrans.GetObject(AttributeID, OpenMode.ForRead), AttributeReference).Tag.ToUpperInvariant)
                        Next
                        For Each oAttDef As AttributeDefinition In AttDefs
                            If Tags.Contains(oAttDef.Tag.ToUpperInvariant) Then Continue For
                            Dim oAttribute As New AttributeReference
                            ' The port's transform places the new attribute where the definition
                            ' puts it relative to this port, with the definition's default value.
                            oAttribute.SetAttributeFromBlock(oAttDef, oPortRef.BlockTransform)
                            ' The port was opened for read and is switched to write only when an
                            ' attribute is actually missing.
                            oPortRef.UpgradeOpen()
                            oPortRef.AttributeCollection.AppendAttribute(oAttribute)
                            acTrans.AddNewlyCreatedDBObject(oAttribute, True)
                            Changed = True
                        Next
                    Next
                    ChangedDefinitions(oSymbol.BlockTableRecord) = Changed
                    If Changed Then UpdatedSymbols.Add(SymbolID)
                Next
                ' All appended attributes land in this one commit, while the Port redefinition
                ' done by Insert above stays even if this transaction is never committed.
                acTrans.Commit()
            End Using
            ' This message is printed even when no symbol needed changes.
            acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("TheSchematicHasBeenUpdatedSuccessfully") & vbLf)
        End Sub

    End Class

End Namespace
