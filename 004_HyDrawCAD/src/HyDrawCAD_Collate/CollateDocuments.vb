Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD_InsertSymbol

Namespace Global.HyDrawCAD_Collate

    ''' <summary>
    ''' Collates the files that the library links to the models of the selected symbols into one
    ''' folder: their documents (CollateDocs) or their CAD files (CollateCADFiles), as the insert keeps
    ''' them with each symbol (its linked data: each file's name and folder).
    ''' </summary>
    Public Class CollateDocuments

        Private oResManager As New RenneRo.ResManager

        Public Sub CollateDocuments()
            Collate(False)
        End Sub

        Public Sub CollateCADFiles()
            Collate(True)
        End Sub

        Private Sub Collate(ByVal CADFiles As Boolean)
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            If acDoc Is Nothing Then Exit Sub
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim SymbolIDs As ObjectIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, True, False, False, False)
            If SymbolIDs Is Nothing OrElse SymbolIDs.Count = 0 Then Exit Sub
            Dim oOptions As New PromptStringOptions(vbLf & oResManager.GetString("SelectFolderToSaveFiles"))
            oOptions.AllowSpaces = True
            Dim oResult As PromptResult = acDoc.Editor.GetString(oOptions)
            If oResult.Status <> PromptStatus.OK OrElse oResult.StringResult.Trim = "" Then Exit Sub
            CollateFiles(acDoc, SymbolIDs, CADFiles, oResult.StringResult.Trim)
        End Sub

        ''' <summary>
        ''' Copies each linked file of the symbols once into the folder, and names the files that are
        ''' not where the symbol says. Returns the files copied.
        ''' </summary>
        Public Function CollateFiles(ByVal acDoc As Document, ByVal SymbolIDs As ObjectIdCollection, ByVal CADFiles As Boolean, ByVal Folder As String) As List(Of String)
            Dim Copied As New List(Of String)
            Dim Missing As New List(Of String)
            Dim oSymbolProperty As New SymbolProperty(acDoc)
            IO.Directory.CreateDirectory(Folder)
            Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                For Each SymbolID As ObjectId In SymbolIDs
                    Dim oLinkedData As HyDrawSystem.LinkedData = oSymbolProperty.ReadLinkedData(acTrans.GetObject(SymbolID, OpenMode.ForRead))
                    For Each oLinkedDoc As HyDrawSystem.LinkedDocument In If(CADFiles, oLinkedData.LinkedGeometries, oLinkedData.LinkedDocuments)
                        Dim LinkedFile As String = oLinkedDoc.FolderPath & "\" & oLinkedDoc.FileName
                        If Copied.Contains(oLinkedDoc.FileName, StringComparer.OrdinalIgnoreCase) Then Continue For
                        If IO.File.Exists(LinkedFile) Then
                            IO.File.Copy(LinkedFile, Folder & "\" & oLinkedDoc.FileName, True)
                            Copied.Add(oLinkedDoc.FileName)
                        ElseIf Not Missing.Contains(LinkedFile) Then
                            Missing.Add(LinkedFile)
                        End If
                    Next
                Next
                acTrans.Commit()
            End Using
            If Missing.Count > 0 Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("FollowingFilesDoesnotExistInTheSelectedPath") & vbLf & String.Join(vbLf, Missing))
            End If
            acDoc.Editor.WriteMessage(vbLf & oResManager.GetString(If(CADFiles, "CollateCADFiles", "CollateDocuments")) & ": " & Copied.Count & vbLf)
            Return Copied
        End Function

    End Class

End Namespace
