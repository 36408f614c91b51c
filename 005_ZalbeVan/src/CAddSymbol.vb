' Runs symbol-library commands inside AutoCAD: each edit entry point first passes a license check,
' needs an active document, builds a fresh RenneRo.ResManager in oResManager and hands it to a
' dialog type before showing that dialog. The two capture routines prompt for entities and an
' insertion point. They Wblock the selection into a temporary new document with that point as base
' and explode a single accepted symbol block into loose entities. They then save the temporary
' document as a DWG and close it. EditLibraryPort depends on SelectionForUser filling the
' SelectedBlocks field, and SelectionForUser reads its prompt through oResManager, so the resource
' manager must be created before that call.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.windows.forms
Imports HyDrawGenData = HyDrawCAD_DataInterface.HyDrawGenData
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD2021_Utility
Imports HyDrawConnections
Imports HyDrawControl
Imports System.ComponentModel
Imports System.Text

Public Class CAddSymbol



    ''' <summary>
    ''' Replaced with a new instance at the start of every public entry point below;
    ''' SelectionForUser reads its prompt from it, so it has to be set before that function runs.
    ''' </summary>
    Dim oResManager As RenneRo.ResManager

    ' Import symbol
    Public Sub AddSymbol(ByVal IsAddAutocadSymbol As String, ByVal IsSubSystem As Boolean)
        ' Nothing else runs unless the license check passes; the message it fills is discarded in
        ' both branches, and a failed check leaves no prompt or dialog open.
        Dim LicChk As New RenneRen.CLicenseCheck
        Dim LicMsg As String = String.Empty

        If LicChk.CheckLicenseOnCommandRun(LicMsg) = False Then
            LicMsg = Nothing
            LicChk = Nothing
            Exit Sub
        Else
            LicMsg = Nothing
            LicChk = Nothing
            ' Without an active drawing the command returns quietly. The two arguments pass
            ' directly to the FAddSymbol constructor, and a new form is built on every call.
            If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument Is Nothing Then Exit Sub
            oResManager = New RenneRo.ResManager
            FAddSymbol.SetResourceManager(oResManager)
            Dim InstanceMain As FAddSymbol = New FAddSymbol(IsAddAutocadSymbol, IsSubSystem)
            If InstanceMain Is Nothing Then Exit Sub
            ' Modeless, so this call returns while the dialog stays open; clearing the local
            ' reference afterwards does not close the form.
            acadApp.ShowModelessDialog(InstanceMain)
            InstanceMain = Nothing
        End If
    End Sub
    ' edit symbol
    Public Sub EditSymbol(ByVal strGIFPath As String, ByVal strDWGPath As String)
        ' Same license gate as AddSymbol. Here the paths and symbol name are stored before the
        ' active-document check, so they are updated even when the method then exits.
        Dim LicChk As New RenneRen.CLicenseCheck
        Dim LicMsg As String = String.Empty

        If LicChk.CheckLicenseOnCommandRun(LicMsg) = False Then
            LicMsg = Nothing
            LicChk = Nothing
            Exit Sub
        Else
            LicMsg = Nothing
            LicChk = Nothing

            mvrrGIFPath = strGIFPath
            mvrDwgPath = strDWGPath
            Dim ioFI As New IO.FileInfo(mvrDwgPath)
            ' The symbol name is the file name minus its last four characters, which assumes a
            ' '.dwg' extension: 'C:\Lib\Valve.dwg' gives 'Valve'. A file name shorter than four
            ' characters makes Substring throw.
            strSymbolName = ioFI.Name.Substring(0, ioFI.Name.Length - 4)
            ioFI = Nothing
            If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument Is Nothing Then Exit Sub
            oResManager = New RenneRo.ResManager
            ' The resource manager is handed to the form type before the instance is fetched, and
            ' the form comes from GetInstance rather than being constructed here.
            FModifyMaster.SetResourceManager(oResManager)
            Dim InstanceMain As FModifyMaster = FModifyMaster.GetInstance()
            If InstanceMain Is Nothing Then Exit Sub
            acadApp.ShowModelessDialog(InstanceMain)
            InstanceMain = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Opens the port editor. With IsEditMode False the user must first pick PORT blocks, and the
    ''' method stops if none were collected; with it True no selection is made and whatever
    ''' SelectedBlocks already holds is passed on.
    ''' </summary>
    Public Sub EditLibraryPort(ByVal IsEditMode As Boolean)
        Dim LicChk As New RenneRen.CLicenseCheck
        Dim LicMsg As String = String.Empty

        If LicChk.CheckLicenseOnCommandRun(LicMsg) = False Then
            LicChk = Nothing
            Exit Sub
        End If
        LicChk = Nothing
        If Not (acadApp.DocumentManager.MdiActiveDocument Is Nothing) Then
            oResManager = New RenneRo.ResManager
            Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
            If IsEditMode = False Then
                ' The returned collection is ignored; the check below reads the SelectedBlocks
                ' field that SelectionForUser fills.
                SelectionForUser(doc)
                If SelectedBlocks.Count = 0 Then
                    Exit Sub
                End If
            End If
            LibraryEditPort.SetResourceManager(oResManager)
            Dim InstanceMain As LibraryEditPort = LibraryEditPort.GetInstance(IsEditMode, SelectedBlocks)
            If InstanceMain Is Nothing Then Exit Sub
            ' Modal, unlike the other dialogs in this class, so this line blocks until the port
            ' editor closes.
            acadApp.ShowModalDialog(InstanceMain)
            InstanceMain = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Shared by SelectionForUser and EditLibraryPort; this class only adds to it, so selections
    ''' made through the same CAddSymbol instance accumulate.
    ''' </summary>
    Private SelectedBlocks As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Prompts for a selection and keeps only block references whose name, upper-cased, equals
    ''' 'PORT', so 'Port' and 'port' match too. Other entity types and other block names are skipped
    ''' silently. A cancelled prompt still commits the transaction and returns the collection
    ''' unchanged.
    ''' </summary>
    Private Function SelectionForUser(acDoc As Document) As Microsoft.VisualBasic.Collection
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim PSR As PromptSelectionResult
                Dim PSO As New PromptSelectionOptions
                PSO.MessageForAdding = oResManager.GetString("SelectSymbolPortsToEdit")
                PSR = acDoc.Editor.GetSelection(PSO)

                If PSR.Status = PromptStatus.OK Then
                    Dim psId As ObjectId() = PSR.Value.GetObjectIds
                    Dim blockId As ObjectId
                    For Each blockId In psId
                        ' Objects are opened for read only; the transaction serves just to open
                        ' them and is committed without changes.
                        Dim ent As Entity = acTrans.GetObject(blockId, OpenMode.ForRead)
                        If TypeOf ent Is BlockReference Then
                            Dim blockRef As BlockReference = ent
                            If blockRef.Name.ToUpper = "PORT" Then
                                SelectedBlocks.Add(blockRef)
                            End If
                        End If
                    Next
                End If
                acTrans.Commit()

                Return SelectedBlocks
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' On an AutoCAD runtime exception the transaction is aborted and the function ends
                ' without a Return, so it yields Nothing; other exception types propagate.
                acTrans.Abort()
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Mirrors EditSymbol, storing the same three values, but opens the FModifyMasterSubSys form.
    ''' The same four-character trim applies: 'Sub1.dwg' yields 'Sub1'.
    ''' </summary>
    Public Sub EditSubSystem(ByVal strGIFPath As String, ByVal strDWGPath As String)
        Dim LicChk As New RenneRen.CLicenseCheck
        Dim LicMsg As String
        LicMsg = String.Empty
        If LicChk.CheckLicenseOnCommandRun(LicMsg) = False Then
            LicMsg = Nothing
            LicChk = Nothing
            Exit Sub
        Else
            LicMsg = Nothing
            LicChk = Nothing
            mvrrGIFPath = strGIFPath
            mvrDwgPath = strDWGPath
            Dim ioFI As New IO.FileInfo(mvrDwgPath)
            strSymbolName = ioFI.Name.Substring(0, ioFI.Name.Length - 4)
            ioFI = Nothing
            If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument Is Nothing Then Exit Sub
            oResManager = New RenneRo.ResManager
            FModifyMasterSubSys.SetResourceManager(oResManager)
            Dim InstanceMain As FModifyMasterSubSys = FModifyMasterSubSys.GetInstance()
            If InstanceMain Is Nothing Then Exit Sub
            acadApp.ShowModelessDialog(InstanceMain)
        End If
    End Sub
    ''' <summary>
    ''' Stores the library and folder ids; AddDWGSymbol later looks up its library row by
    ''' mvrLibraryID, the value set here.
    ''' </summary>
    Public Sub New(ByVal LibraryID As Integer, ByVal FolderID As Integer)
        mvrLibraryID = LibraryID
        mvrFolderID = FolderID
    End Sub
    ''' <summary>
    ''' Both ids default to zero when none are given.
    ''' </summary>
    Public Sub New()
        mvrLibraryID = 0
        mvrFolderID = 0
    End Sub

    ''' <summary>
    ''' Captures the user's selection as a separate DWG at DwgFilepath\DrawingName. DrawingName is
    ''' appended as given, so it must carry its own extension: for 'D:\Ports' and 'P1.dwg' the file
    ''' is D:\Ports\P1.dwg.
    ''' </summary>
    Public Sub AddPORTDWGSymbol(ByVal DwgFilepath As String, ByVal DrawingName As String)

        Dim mDocument As Document = acadApp.DocumentManager.MdiActiveDocument
        ' Built for the active document, but rebuilt for the temporary document before its only
        ' use, IsValidSymbol.
        Dim SymProp As New HyDrawCAD_InsertSymbol.SymbolProperty(mDocument)

        Dim resultSet As PromptSelectionResult
        Dim MinXY(), MaxXY() As Double

        oResManager = New RenneRo.ResManager
        Dim opts As New PromptSelectionOptions()
        opts.MessageForAdding = oResManager.GetString("SelectSymbolToAdd")
        ' Duplicate picks are dropped so each object id enters the Wblock set once.
        opts.AllowDuplicates = False
        resultSet = mDocument.Editor.GetSelection(opts)
        If resultSet.Status = PromptStatus.OK Then
            Dim psId As ObjectId() = resultSet.Value.GetObjectIds
            Dim blkId As ObjectId
            ' Guards an OK status that carries no objects; the user sees a message and nothing is
            ' written.
            If psId.Count = 0 Then
                MsgBox(oResManager.GetString("SelectEntityToAddIntoLibrary"), MsgBoxStyle.OkOnly, oResManager.GetString("AddDwgSymbol"))
                Exit Sub
            End If

            Dim _Editor As Editor = mDocument.Editor

            Dim _PromptForPoint As PromptPointOptions = New PromptPointOptions(vbLf & oResManager.GetString("SpecifyInsertionPoint"))
            Dim _PromptResult As PromptPointResult = _Editor.GetPoint(_PromptForPoint)
            ' Continues only on OK or Keyword; a cancel or any other status ends the command
            ' before any folder or file is created.
            If _PromptResult.Status <> PromptStatus.OK _
                And _PromptResult.Status <> PromptStatus.Keyword Then
                Exit Sub
            End If
            MiscMethods.acedPostCommandPrompt()
            ' The picked point is passed to Wblock below as the base point of the written drawing.
            Dim acPt3d As Geometry.Point3d = _PromptResult.Value
            _PromptForPoint.BasePoint = acPt3d
            _PromptForPoint.UseBasePoint = True
            ' Both two-element bounds [X, Y] start at zero, so the scan compares every extent
            ' against 0 as well: a lone entity spanning (2,3)-(8,9) leaves MinXY at (0,0) and sets
            ' MaxXY to (8,9).
            ReDim MaxXY(1)
            ReDim MinXY(1)
            Dim sc3d As Double = 1.0
            Dim acObjIdColl As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            For Each blkId In psId
                acObjIdColl.Add(blkId)
            Next
            ' The target folder is created if absent; CreateDirectory also builds any missing
            ' parent folders.
            If IO.Directory.Exists(DwgFilepath) = False Then IO.Directory.CreateDirectory(DwgFilepath)
            Dim strDwgPath As String = DwgFilepath & "\" & DrawingName
            Dim insUnit As Double = 25.4
            Dim Database1 As Database = mDocument.Database
            Using acTrans As Transaction = mDocument.Database.TransactionManager.StartTransaction()
                Try
                    ' A temporary document receives the selection; it is saved and closed on
                    ' success or discarded on an AutoCAD error.
                    Dim newDoc As Document = acDocMgr.Add("Temp")
                    ' Rebuilt so IsValidSymbol below checks block references in the temporary
                    ' document.
                    SymProp = New HyDrawCAD_InsertSymbol.SymbolProperty(newDoc)
                    Dim DB As Database = newDoc.Database
                    Dim tmpTrans As Transaction = newDoc.Database.TransactionManager.StartTransaction()
                    ' The lock is held for all writes to the new database and released in Finally
                    ' together with tmpTrans, on success and failure alike.
                    Dim docLock As DocumentLock = newDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                    Try
                        ' Copies the selected objects into the empty database with the picked
                        ' point as base; duplicate symbol-table records are ignored.
                        Database1.Wblock(DB, acObjIdColl, acPt3d, DuplicateRecordCloning.Ignore)
                        Dim acBlkTbl As BlockTable = tmpTrans.GetObject(DB.BlockTableId, OpenMode.ForRead)
                        Dim acBlkTblRec As BlockTableRecord = tmpTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                        Dim acBlkTblRecEnum As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator
                        Dim acDBObjColl As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
                        Dim IdTag As ObjectId
                        ' Only a one-object selection is unpacked: the first model-space entity is
                        ' taken, and if it is a block reference that IsValidSymbol accepts, it is
                        ' reset to scale 1, exploded and replaced by its parts. Two or more
                        ' objects are written as picked.
                        If acObjIdColl.Count = 1 Then
                            acBlkTblRecEnum.MoveNext()
                            Dim acBlkRef As BlockReference = TryCast(tmpTrans.GetObject(acBlkTblRecEnum.Current, OpenMode.ForWrite), BlockReference)
                            If acBlkRef IsNot Nothing AndAlso SymProp.IsValidSymbol(acBlkRef) = True Then
                                acBlkRef.ScaleFactors = New Geometry.Scale3d(sc3d)
                                ' Explode returns new in-memory entities; each is appended to
                                ' model space and registered with tmpTrans so it is kept in the
                                ' database.
                                acBlkRef.Explode(acDBObjColl)
                                For Each acEntObj As Entity In acDBObjColl
                                    acBlkTblRec.AppendEntity(acEntObj)
                                    tmpTrans.AddNewlyCreatedDBObject(acEntObj, True)
                                    If TypeOf acEntObj Is AttributeDefinition Then
                                        Dim acAttr As AttributeDefinition = acEntObj
                                        ' Tag comparison is exact and case-sensitive, so only
                                        ' 'ITEM#' matches.
                                        If acAttr.Tag = "ITEM#" Then IdTag = acAttr.ObjectId
                                    End If
                                Next
                                ' The original reference is erased after its parts are appended,
                                ' so the drawing holds the geometry once, as loose entities.
                                acBlkRef.Erase()
                            End If
                        End If
                        ' Continues from the enumerator's current position: after the one-object
                        ' branch advanced it once, the scan starts at the next entity; otherwise
                        ' it starts at the first.
                        While acBlkTblRecEnum.MoveNext
                            Dim acEnt As Entity = tmpTrans.GetObject(acBlkTblRecEnum.Current, OpenMode.ForWrite)
                            ' An entity without valid extents makes GeometricExtents throw, which
                            ' the Catch below turns into a discarded temporary document.
                            Dim acExt As Extents3d = acEnt.GeometricExtents
                            If acExt.MinPoint.X <= MinXY(0) Then MinXY(0) = acExt.MinPoint.X
                            If acExt.MinPoint.Y <= MinXY(1) Then MinXY(1) = acExt.MinPoint.Y
                            If acExt.MaxPoint.X >= MaxXY(0) Then MaxXY(0) = acExt.MaxPoint.X
                            If acExt.MaxPoint.Y >= MaxXY(1) Then MaxXY(1) = acExt.MaxPoint.Y
                        End While
                        ' Written to strDwgPath before the transaction commits; CloseAndSave then
                        ' writes the same path as it closes the document.
                        newDoc.Database.SaveAs(strDwgPath, DwgVersion.Current)
                        newDoc.Editor.Regen()
                        tmpTrans.Commit()
                        Autodesk.AutoCAD.ApplicationServices.DocumentExtension.CloseAndSave(newDoc, strDwgPath)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        tmpTrans.Abort()
                        Autodesk.AutoCAD.ApplicationServices.DocumentExtension.CloseAndDiscard(newDoc)
                        Throw
                    Finally
                        docLock.Dispose()
                        tmpTrans.Dispose()
                    End Try
                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                    Throw
                End Try
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Same capture as AddPORTDWGSymbol, but the target path is built from symbol-library settings,
    ''' with the library row looked up by mvrLibraryID from the constructor.
    ''' </summary>
    Public Sub AddDWGSymbol(ByVal LibraryID As Integer, ByVal FolderID As String, ByVal mvrDrawingName As String)
        Dim acDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim SymProp As New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)
        Dim CUti As New CUtility
        Dim resultSet As PromptSelectionResult
        Dim MinXY(), MaxXY() As Double

        oResManager = New RenneRo.ResManager
        Dim opts As New PromptSelectionOptions()
        opts.MessageForAdding = oResManager.GetString("SelectSymbolToAdd")
        opts.AllowDuplicates = False
        resultSet = acDoc.Editor.GetSelection(opts)
        If resultSet.Status = PromptStatus.OK Then
            Dim psId As ObjectId() = resultSet.Value.GetObjectIds
            Dim blkId As ObjectId
            If psId.Count = 0 Then
                MsgBox(oResManager.GetString("SelectEntityToAddIntoLibrary"), MsgBoxStyle.OkOnly, oResManager.GetString("AddDwgSymbol"))
                Exit Sub
            End If

            Dim _Editor As Editor = acDoc.Editor

            Dim _PromptForPoint As PromptPointOptions = New PromptPointOptions(vbLf & oResManager.GetString("SpecifyInsertionPoint"))
            Dim _PromptResult As PromptPointResult = _Editor.GetPoint(_PromptForPoint)
            If _PromptResult.Status <> PromptStatus.OK _
                And _PromptResult.Status <> PromptStatus.Keyword Then
                Exit Sub
            End If
            MiscMethods.acedPostCommandPrompt()
            Dim acPt3d As Geometry.Point3d = _PromptResult.Value
            _PromptForPoint.BasePoint = acPt3d
            _PromptForPoint.UseBasePoint = True
            ReDim MaxXY(1)
            ReDim MinXY(1)
            Dim sc3d As Double = 1.0
            Dim acObjIdColl As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            For Each blkId In psId
                acObjIdColl.Add(blkId)
            Next
            Dim strDwgPath As String
            Dim strLibraryPath As String = CUti.SymbolLibraryPath
            Dim Rs As System.Data.DataTable
            Dim gD As New HyDrawGenData
            ' Only the first row of the returned table is used; an empty table makes Rows(0) throw
            ' before any folder is created.
            Rs = gD.GetLibraryDetail(mvrLibraryID)
            gD.Dispose()
            gD = Nothing
            ' With root R from SymbolLibraryPath, a row whose SymbolLibraryPath is 'Lib1',
            ' FolderID '12' and drawing name 'Pump', the file ends up at
            ' R\Lib1\Symbols\12\12dwg\Pump.dwg.
            strLibraryPath = CUti.SymbolLibraryPath & "\" & Rs.Rows(0).Item("SymbolLibraryPath") & "\Symbols"
            Dim strDatabasePath As String = CUti.SymbolLibraryPath & "\" & Rs.Rows(0).Item("LibraryName") & "\MenuData\" & Rs.Rows(0).Item("DataBaseName")
            CUti = Nothing


            Dim strPath As String = strLibraryPath
            strPath = strLibraryPath
            ' Each folder level is created in turn; the innermost repeats FolderID with 'dwg'
            ' appended, and its trailing backslash lets the drawing name be joined directly.
            If IO.Directory.Exists(strPath) = False Then IO.Directory.CreateDirectory(strPath)
            strPath = strPath & "\" & FolderID
            If IO.Directory.Exists(strPath) = False Then IO.Directory.CreateDirectory(strPath)
            strDwgPath = strPath & "\" & FolderID & "dwg\"
            If IO.Directory.Exists(strDwgPath) = False Then IO.Directory.CreateDirectory(strDwgPath)

            ' '.dwg' is added here, whereas AddPORTDWGSymbol expects the caller to supply the full
            ' file name.
            strDwgPath = strDwgPath & mvrDrawingName & ".dwg"

            Dim insUnit As Double = 25.4
            Dim Database1 As Database = acDoc.Database
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    ' From here the steps match AddPORTDWGSymbol: Wblock into a temporary
                    ' document, optional explode of a single accepted symbol block, extent scan,
                    ' save and close, or discard and rethrow on an AutoCAD error.
                    Dim newDoc As Document = acDocMgr.Add("Temp")

                    SymProp = New HyDrawCAD_InsertSymbol.SymbolProperty(newDoc)
                    Dim DB As Database = newDoc.Database
                    Dim tmpTrans As Transaction = newDoc.Database.TransactionManager.StartTransaction()
                    Dim docLock As DocumentLock = newDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                    Try
                        Database1.Wblock(DB, acObjIdColl, acPt3d, DuplicateRecordCloning.Ignore)
                        Dim acBlkTbl As BlockTable = tmpTrans.GetObject(DB.BlockTableId, OpenMode.ForRead)
                        Dim acBlkTblRec As BlockTableRecord = tmpTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                        Dim acBlkTblRecEnum As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator
                        Dim acDBObjColl As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
                        Dim IdTag As ObjectId
                        If acObjIdColl.Count = 1 Then
                            acBlkTblRecEnum.MoveNext()
                            Dim acBlkRef As BlockReference = TryCast(tmpTrans.GetObject(acBlkTblRecEnum.Current, OpenMode.ForWrite), BlockReference)
                            If acBlkRef IsNot Nothing AndAlso SymProp.IsValidSymbol(acBlkRef) = True Then
                                acBlkRef.ScaleFactors = New Geometry.Scale3d(sc3d)
                                acBlkRef.Explode(acDBObjColl)
                                For Each acEntObj As Entity In acDBObjColl
                                    acBlkTblRec.AppendEntity(acEntObj)
                                    tmpTrans.AddNewlyCreatedDBObject(acEntObj, True)
                                    If TypeOf acEntObj Is AttributeDefinition Then
                                        Dim acAttr As AttributeDefinition = acEntObj
                                        If acAttr.Tag = "ITEM#" Then IdTag = acAttr.ObjectId
                                    End If
                                Next
                                acBlkRef.Erase()
                            End If
                        End If
                        While acBlkTblRecEnum.MoveNext
                            Dim acEnt As Entity = tmpTrans.GetObject(acBlkTblRecEnum.Current, OpenMode.ForWrite)
                            Dim acExt As Extents3d = acEnt.GeometricExtents
                            If acExt.MinPoint.X <= MinXY(0) Then MinXY(0) = acExt.MinPoint.X
                            If acExt.MinPoint.Y <= MinXY(1) Then MinXY(1) = acExt.MinPoint.Y
                            If acExt.MaxPoint.X >= MaxXY(0) Then MaxXY(0) = acExt.MaxPoint.X
                            If acExt.MaxPoint.Y >= MaxXY(1) Then MaxXY(1) = acExt.MaxPoint.Y
                        End While
                        newDoc.Database.SaveAs(strDwgPath, DwgVersion.Current)
                        newDoc.Editor.Regen()
                        tmpTrans.Commit()
                        Autodesk.AutoCAD.ApplicationServices.DocumentExtension.CloseAndSave(newDoc, strDwgPath)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        tmpTrans.Abort()
                        Autodesk.AutoCAD.ApplicationServices.DocumentExtension.CloseAndDiscard(newDoc)
                        Throw
                    Finally
                        docLock.Dispose()
                        tmpTrans.Dispose()
                    End Try
                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                    Throw
                End Try
            End Using
        End If
    End Sub
End Class
