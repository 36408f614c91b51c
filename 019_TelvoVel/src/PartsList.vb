' Registers three AutoCAD commands. HyDrawPartsList and HyDrawInsertSymbolPartsList first pass a
' license check and need an active drawing. Each then gives the shared resource manager to a
' dialog class, asks that class for an instance and shows the dialog modelessly; the parts list
' dialog also gets the symbols the user selected. IUU inserts UpdateTable.dwg from the add-in's
' folder as a block reference at the model space origin, and imports its definition only the first
' time.
Imports RenneRen
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility.Units_and_Standards

Public Class PartsList
    ''' <summary>
    ''' Supplies the message strings used here and, through SetResourceManager, the strings for both
    ''' dialogs.
    ''' </summary>
    Dim oResManager As New RenneRo.ResManager

    <CommandMethod("HyDrawPartsList")> Public Sub CreatePartList()

        Dim oLicence As CLicenseCheck = New CLicenseCheck
        Dim strModule As String = String.Empty

        ' A failed license check ends the command without showing a message here.
        If oLicence.CheckLicenseOnCommandRun(strModule) = False Then
            oLicence = Nothing
            Exit Sub
        Else
            oLicence = Nothing
        End If

        If Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Exit Sub
        End If

        Dim OCollectionofSymbol As ObjectIdCollection = Nothing
        ' The selection is only examined when SelectSymbols returns True; an empty selection shows
        ' NoSymbolSelected and stops.
        If HyDrawCAD_CommonFunction.CCommand.SelectSymbols(Application.DocumentManager.MdiActiveDocument, OCollectionofSymbol, True) = True Then
            If OCollectionofSymbol.Count = 0 Then
                MsgBox(Me.oResManager.GetString("NoSymbolSelected"), MsgBoxStyle.OkOnly, Me.oResManager.GetString("CreatePartsList"))
                Exit Sub
            End If
            ' The resource manager is set on the form class before GetInstance is called; if
            ' GetInstance returns Nothing, no dialog is shown.
            FPartsList.SetResourceManager(Me.oResManager)
            Dim FPartList As FPartsList = FPartsList.GetInstance(OCollectionofSymbol)
            If FPartList Is Nothing Then
                Exit Sub
            End If
            ' Because the dialog is modeless, the command ends while the dialog stays open, and
            ' clearing the local variable does not close it.
            Application.ShowModelessDialog(FPartList)
            FPartList = Nothing
        End If

    End Sub

    <CommandMethod("HyDrawInsertSymbolPartsList")> Public Sub InsertFromPartList()

        Dim oLicence As New CLicenseCheck
        Dim strModule As String = String.Empty
        If oLicence.CheckLicenseOnCommandRun(strModule) = False Then
            oLicence = Nothing
            Exit Sub
        Else
            oLicence = Nothing
        End If

        If Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Exit Sub
        End If


        fInsertfromBOM.SetResourceManager(Me.oResManager)
        Dim fInsertFromList As fInsertfromBOM = fInsertfromBOM.GetInstance
        If fInsertFromList Is Nothing Then
            Exit Sub
        End If
        Application.ShowModelessDialog(fInsertFromList)
        fInsertFromList = Nothing
    End Sub

    <CommandMethod("IUU")> Public Sub InsertTermininator()
        Dim oDocument As Document = Application.DocumentManager.MdiActiveDocument
        Dim m_TransactionId As DocumentLock

        Dim strSymbolName As String = "UpdateTable"
        Dim strSymbolPath As String = My.Application.Info.DirectoryPath
        strSymbolPath += "\UpdateTable.dwg"
        ' A missing drawing is reported before any transaction or lock is taken, so nothing needs
        ' cleaning up.
        If System.IO.File.Exists(strSymbolPath) = False Then

            MsgBox("Terminator symbol doesn't exist in the library.", 0, "Insert Terminator")
            Exit Sub
        End If

        Dim trans As Transaction = oDocument.Database.TransactionManager.StartTransaction()


        ' The Finally block releases this lock and disposes the transaction on every path.
        m_TransactionId = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try



            Dim btVal As BlockTable
            btVal = trans.GetObject(oDocument.Database.BlockTableId, OpenMode.ForRead)
            Dim btrVal As BlockTableRecord = trans.GetObject(btVal.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim oSymbolId As ObjectId
            ' Reusing an existing UpdateTable definition avoids importing the drawing again on
            ' later runs.
            If btVal.Has(strSymbolName) = True Then
                ' The block has been inserted already, just create a new reference
                Dim blkVal As BlockTableRecord = trans.GetObject(btVal.Item(strSymbolName), OpenMode.ForRead)
                oSymbolId = blkVal.Id
            Else
                ' The side database is opened without a document of its own. Renaming the imported
                ' definition to UpdateTable is what lets the Has check find it on the next run.
                Using blockDB As New Database(False, True)
                    blockDB.ReadDwgFile(strSymbolPath, IO.FileShare.Read, True, "")
                    ' Then insert the graphics from the DWG into the main drawing as a block
                    oSymbolId = oDocument.Database.Insert(String.Empty, blockDB, True)
                    ' The side database is disposed once its contents are copied in, or when
                    ' reading or inserting it throws.
                End Using

                Dim br As BlockTableRecord = trans.GetObject(oSymbolId, OpenMode.ForWrite)
                br.Name = strSymbolName
                br.Dispose()
            End If

            ' Create a BlockReference of the block and add it to the current space.
            Dim ptIns As Point3d = New Point3d(0, 0, 0)

            ' The reference is placed at the origin, appended to model space and registered with
            ' the transaction before Commit.
            Dim br2 As New BlockReference(ptIns, oSymbolId)
            btrVal.AppendEntity(br2)
            trans.AddNewlyCreatedDBObject(br2, True)
            trans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message)
            trans.Abort()

        Finally
            m_TransactionId.Dispose()
            trans.Dispose()
        End Try

    End Sub

End Class
