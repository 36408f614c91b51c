' Saves a group of selected drawing entities as a reusable sub-system symbol: a DWG file under the
' sub-system data folder's Symbols\dwg subfolder, and, in the two-step path, a GIF preview under
' Symbols\gif. CreateSubSystemSymbol first splits the selection into symbol/connection objects and
' plain geometry (SubFunction1). SubFunction2 then clones both sets into a temporary drawing,
' repoints balloons, ports and display texts from source handles to clone handles, rescales metric
' geometry, saves the DWG and captures the preview. CreateSubSystemSymbol1 runs a similar pipeline
' inside a single method. The shared fields oSymbolProperty and oConnProperty are rebound to
' whichever document is being walked, so the split must run before the clone step.
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD_InsertSymbol.MInsertSymbol
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections
Imports HyDrawCAD2021_Utility
Imports ZalbeVan.MModifySymbol

''' <summary>
''' All reading starts from the document that was active when the instance was created. The helper
''' objects are rebound on each call.
''' </summary>
Public Class SubSystemSymbol
    Private mvarFolderID As Integer
    Private mvarLibraryID As Integer

    Private msgcaption As String
    ''' <summary>
    ''' This is captured once, when the instance is built. Later calls keep using it as the source
    ''' document, even after other documents are opened.
    ''' </summary>
    Private acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
    ''' <summary>
    ''' This is rebound per call. SubFunction1 and CreateSubSystemSymbol1 bind it to the source
    ''' document, and SubFunction2 rebinds it to the temporary drawing, so classification always
    ''' reads the database currently being walked.
    ''' </summary>
    Private oSymbolProperty As SymbolProperty
    Private oConnProperty As ConnectionProperties
    Private oUtility As New HyDrawCAD2021_Utility.CUtility
    Private acSSPrompt As PromptSelectionResult
    ''' <summary>
    ''' Supplies the localized message texts; the constructor reads the dialog caption from it.
    ''' </summary>
    Private oResManager As New RenneRo.ResManager

    Public Sub New()
        msgcaption = oResManager.GetString("AddNewSubSystem")
    End Sub

    ''' <summary>
    ''' Returns False without writing anything when the selection is empty, because Exit Function
    ''' leaves the default Boolean. Returns False when any step throws, after aborting and closing
    ''' the temp document, and True otherwise. The plain geometry is written with Wblock, and the
    ''' symbols are cloned separately with an id map.
    ''' </summary>
    Public Function CreateSubSystemSymbol1(ByVal SymbolName As String, ByVal SeletedEntities() As ObjectId, ByVal basepoint As Point3d) As Boolean
        If SeletedEntities.Count = 0 Then
            MsgBox(oResManager.GetString("SelectSubSystemToAddToLibrary"), , msgcaption)
            Exit Function
        End If

        Dim SymbolFolderPath As String
        SymbolFolderPath = (New HyDrawCAD2021_Utility.CUtility).SubSystemDataPath & "\Symbols"
        oSymbolProperty = New SymbolProperty(acDoc)  ' get new acdDoc
        oConnProperty = New ConnectionProperties(acDoc)
        Dim DwgFilePath, GifFilePath As String

        Dim baseSymbolpath As String
        baseSymbolpath = SymbolFolderPath

        If (Not System.IO.Directory.Exists(baseSymbolpath)) Then
            System.IO.Directory.CreateDirectory(baseSymbolpath)
        End If

        GifFilePath = baseSymbolpath & "\gif\"
        DwgFilePath = baseSymbolpath & "\dwg\"

        If (Not System.IO.Directory.Exists(GifFilePath)) Then
            System.IO.Directory.CreateDirectory(GifFilePath)
        End If
        If (Not System.IO.Directory.Exists(DwgFilePath)) Then
            System.IO.Directory.CreateDirectory(DwgFilePath)
        End If

        ' With SymbolName "Pump", the files become <SubSystemDataPath>\Symbols\gif\Pump.gif and
        ' <SubSystemDataPath>\Symbols\dwg\Pump.dwg. The folders are created on demand, so a first
        ' run works on an empty data folder.
        GifFilePath = GifFilePath & SymbolName & ".gif"
        DwgFilePath = DwgFilePath & SymbolName & ".dwg"

        Dim objIdColl As New ObjectIdCollection  'for subsystem symbol
        Dim SymbolAndConn As New ObjectIdCollection

        Dim symbolExtMin(1) As Double             'will hold symbol extension Minimum
        Dim symbolExtMax(1) As Double             'will hold symbol extension Maximum
        Dim UnitScaleFactor As Double = 1
        Dim acTempDoc As Document = Nothing

        Dim acCurrentDb As Database = acDoc.Database

        'Start the transaction
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            ' The temporary document is closed and discarded in the outer Finally whether or not
            ' the save succeeded.
            acTempDoc = MModifySymbol.acDocMgr.Add("Temp")

            'Filter only symbol object
            For Each oID As ObjectId In SeletedEntities
                ' Erased ids are skipped. Symbols, connection lines and connection display texts
                ' go to SymbolAndConn so they can be cloned with an id map and relinked
                ' afterwards; everything else is plain geometry in objIdColl.
                If oID.IsErased = False Then
                    Dim ent As Entity
                    ent = CType(acTrans.GetObject(oID, OpenMode.ForRead), Entity)
                    If oSymbolProperty.IsValidSymbol(ent) Or oConnProperty.IsValidConnectionLine(ent) Or oConnProperty.IsValidConnectionDisplayText(ent) Then
                        SymbolAndConn.Add(ent.ObjectId)
                    Else
                        objIdColl.Add(oID)
                    End If
                    ent.Dispose()
                End If
            Next

            Dim os As HyDrawCAD2021_Utility.Settings
            os = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
            ' The unit setting is read from the source drawing. A metric source yields a factor of
            ' 25.4, the millimetres per inch, and the temp drawing is then stamped imperial either
            ' way.
            If os.DrawingUnit = Settings.EnumUnitType.kMetric Then
                UnitScaleFactor = 25.4
            End If
            os.DrawingUnit = Settings.EnumUnitType.kImperial
            HyDrawCAD2021_Utility.CUtility.SaveData(os, acTempDoc)

            Dim acCurDb As Database = acTempDoc.Database
            Dim acTempTrans As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()
            ' Changing another document's database requires a lock. The lock and the inner
            ' transaction are both released in the inner Finally.
            Dim adLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acTempDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try
                ' Copies the plain geometry into the temp database and passes basepoint as the
                ' base point of the written drawing.
                acCurrentDb.Wblock(acCurDb, objIdColl, basepoint, DuplicateRecordCloning.Ignore)

                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord

                acBlkTbl = acTempTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open Model space for write
                acBlkTblRec = acTempTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim bltentenum As BlockTableRecordEnumerator
                bltentenum = acBlkTblRec.GetEnumerator

                Dim ObjIDMappingTable_Symbol As IdMapping
                ObjIDMappingTable_Symbol = New IdMapping
                ' Clones the symbols and connection objects into the temp model space. The
                ' IdMapping pairs each source id (Key) with its clone (Value), and every relinking
                ' step below depends on that pairing.
                acCurDb.WblockCloneObjects(SymbolAndConn, acBlkTblRec.ObjectId, ObjIDMappingTable_Symbol, DuplicateRecordCloning.Ignore, False)

                Dim SymbolMapping As New IdMapping
                Dim ConnLineMapping As New IdMapping
                Dim ConnTextMapping As New IdMapping

                ' Sorts the clones by kind, checking symbol first, then connection line, then
                ' connection text. A clone that matches none of these is left out of all three
                ' maps.
                For Each oID As ObjectId In SymbolAndConn
                    Dim entSymbol As Entity
                    entSymbol = CType(acTempTrans.GetObject(ObjIDMappingTable_Symbol(oID).Value, OpenMode.ForRead), Entity)
                    If oSymbolProperty.IsValidSymbol(entSymbol) Then
                        SymbolMapping.Add(ObjIDMappingTable_Symbol(oID))
                    ElseIf oConnProperty.IsValidConnectionLine(entSymbol) Then
                        ConnLineMapping.Add(ObjIDMappingTable_Symbol(oID))
                    ElseIf oConnProperty.IsValidConnectionDisplayText(entSymbol) Then
                        ConnTextMapping.Add(ObjIDMappingTable_Symbol(oID))
                    End If
                    entSymbol.Dispose()
                Next

                ' Balloons are looked up by the source symbol's handle, and their xdata is
                ' rewritten to the clone's handle. This keeps them tied to the copied symbol
                ' rather than to the original.
                For Each oIdPair As IdPair In SymbolMapping
                    Dim BalloonIDs As ObjectIdCollection
                    BalloonIDs = oSymbolProperty.GetSymbolBalloonIDs(acTempTrans, oIdPair.Key.Handle)
                    For Each objID As Object In BalloonIDs
                        oSymbolProperty.ChangeXdataToBalloon(CType(objID, ObjectId), oIdPair.Value.Handle)
                    Next
                Next

                ' Pairs each cloned connection line with its cloned display text using the two
                ' maps just filled.
                oConnProperty.ChangeDisplayTextHandleOfConnectionLines(ConnLineMapping, ConnTextMapping)

                Dim acDBObjColl As New DBObjectCollection
                Dim transMatrix As Matrix3d
                Dim firstTime As Boolean
                Dim Oextents3d As Extents3d
                Dim NExtents3d As Extents3d
                ' Scaling is about basepoint, so that point stays fixed while metric geometry is
                ' multiplied by 25.4. With a factor of 1, the loop below only measures.
                transMatrix = Matrix3d.Scaling(UnitScaleFactor, basepoint)

                firstTime = True

                'get the objects from block table recod
                While bltentenum.MoveNext
                    Dim Oent As Entity
                    Oent = CType(acTempTrans.GetObject(bltentenum.Current, OpenMode.ForWrite), Entity)

                    If UnitScaleFactor.Equals(1) = False Then
                        Oent.TransformBy(transMatrix)
                    End If

                    ' Entities without extents throw here. The catch leaves Oextents3d holding the
                    ' previous entity's box, or the default box before any entity succeeds.
                    Try
                        Oextents3d = Oent.GeometricExtents
                    Catch ex As Exception
                        'no extent error hence no need to catch 
                    End Try

                    ' The default-constructed NExtents3d means no extents yet. The first real box
                    ' seeds min and max, and later boxes only widen them. Example: boxes
                    ' (0,0)-(10,5) and (-2,3)-(8,12) give min (-2,0) and max (10,12).
                    If Oextents3d <> NExtents3d Then
                        If firstTime = True Then
                            symbolExtMin(0) = Oextents3d.MinPoint.X
                            symbolExtMin(1) = Oextents3d.MinPoint.Y

                            symbolExtMax(0) = Oextents3d.MaxPoint.X
                            symbolExtMax(1) = Oextents3d.MaxPoint.Y
                            firstTime = False

                        Else
                            'for minpoint
                            If Oextents3d.MinPoint.X <= symbolExtMin(0) Then
                                symbolExtMin(0) = Oextents3d.MinPoint.X
                            End If

                            If Oextents3d.MinPoint.Y <= symbolExtMin(1) Then
                                symbolExtMin(1) = Oextents3d.MinPoint.Y
                            End If

                            'for maxPoint
                            If Oextents3d.MaxPoint.X >= symbolExtMax(0) Then
                                symbolExtMax(0) = Oextents3d.MaxPoint.X
                            End If

                            If Oextents3d.MaxPoint.Y >= symbolExtMax(1) Then
                                symbolExtMax(1) = Oextents3d.MaxPoint.Y
                            End If

                        End If

                    End If

                    Oent.Dispose()
                End While

                ' ChangeSymbolToNonColor runs after this save and nothing saves again, so its
                ' changes affect only the open temp document, not the DWG file.
                acTempDoc.Database.SaveAs(DwgFilePath, Autodesk.AutoCAD.DatabaseServices.DwgVersion.Current)
                Call MModifySymbol.ChangeSymbolToNonColor(acTempDoc)

                Dim oPt3 As Autodesk.AutoCAD.Geometry.Point2d    'for creating envelope box corner point
                Dim oPt4 As Autodesk.AutoCAD.Geometry.Point2d    'for creating envelope box corner point
                oPt3 = New Autodesk.AutoCAD.Geometry.Point2d(symbolExtMin(0), symbolExtMin(1))
                oPt4 = New Autodesk.AutoCAD.Geometry.Point2d(symbolExtMax(0), symbolExtMax(1))

                Dim owidth As UInteger
                Dim oheight As UInteger
                ' Sizes are rounded to whole units by CUInt, multiplied by 3.6 and clamped to
                ' 256..768. Example: a width of 100 gives 360, 50 gives 180 (raised to 256), and
                ' 300 gives 1080 (cut to 768). A value too large for UInteger throws and ends in
                ' the outer Catch.
                owidth = CUInt(Math.Abs(symbolExtMax(0) - symbolExtMin(0)))     'now width of a given block reference
                oheight = CUInt(Math.Abs(symbolExtMax(1) - symbolExtMin(1)))    ' now height of a given block reference

                owidth = CUInt(owidth * 3.6)
                If owidth < 256 Then owidth = 256 Else If owidth > 768 Then owidth = 768

                oheight = CUInt(oheight * 3.6)
                If oheight < 256 Then oheight = 256 Else If oheight > 768 Then oheight = 768

                acTempTrans.Commit()

            Catch ex As Exception
                ' Abort and rethrow pass the failure to the outer Catch, which aborts the source
                ' transaction and returns False.
                acTempTrans.Abort()
                Throw
            Finally
                acTempTrans.Dispose()
                adLock.Dispose()
            End Try

            'saving the gif in temp
            Dim bkpBackgroundColor As UInt32
            Try
                ' The model background preference is remembered and then forced to white; any
                ' failure while reading or setting it is ignored.
                bkpBackgroundColor = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor
                Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(ColorTranslator.ToOle(Color.White))
            Catch ex As Exception
            End Try

            'restore the original background
            Try
                Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = bkpBackgroundColor
            Catch
            End Try

            ' The source transaction only opened entities for read, so committing it leaves the
            ' source drawing unchanged.
            acTrans.Commit()
        Catch ex As Exception
            acTrans.Abort()
            Return False
        Finally
            acTrans.Dispose()
            ' This runs on success and failure alike. It closes the temp document without saving,
            ' because SaveAs has already written the DWG.
            Autodesk.AutoCAD.ApplicationServices.DocumentExtension.CloseAndDiscard(acTempDoc)
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Returns False for an empty selection, after showing a message, or when either step throws;
    ''' otherwise it returns True.
    ''' </summary>
    Public Function CreateSubSystemSymbol(ByVal SymbolName As String, ByVal SeletedEntities() As ObjectId, ByVal basepoint As Point3d) As Boolean

        Try
            If SeletedEntities.Count = 0 Then
                MsgBox(oResManager.GetString("SelectSubSystemToAddToLibrary"), , msgcaption)
                Exit Function
            End If

            Dim objIdColl As ObjectIdCollection  'for subsystem symbol
            Dim SymbolAndConn As ObjectIdCollection
            objIdColl = New ObjectIdCollection
            SymbolAndConn = New ObjectIdCollection

            ' SubFunction1 replaces both collections through ByRef, so the instances created above
            ' are discarded. It must run before SubFunction2 because it also binds the helper
            ' objects to the source document.
            SubFunction1(SeletedEntities, objIdColl, SymbolAndConn)
            Call SubFunction2(SymbolName, basepoint, objIdColl, SymbolAndConn)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Splits the selection inside a read-only transaction. Erased ids are dropped; symbols,
    ''' connection lines and connection display texts go to SymbolAndConnID, and everything else
    ''' goes to objIdColl.
    ''' </summary>
    Private Sub SubFunction1(ByVal SeletedEntities() As ObjectId, ByRef objIdColl As ObjectIdCollection, ByRef SymbolAndConnID As ObjectIdCollection)
        oSymbolProperty = New SymbolProperty(acDoc)  ' get new acdDoc
        oConnProperty = New ConnectionProperties(acDoc)

        objIdColl = New ObjectIdCollection
        SymbolAndConnID = New ObjectIdCollection
        'Start the transaction
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

            'Filter only symbol object

            For Each oID As ObjectId In SeletedEntities
                If oID.IsErased = False Then
                    Dim ent As Entity
                    ent = CType(acTrans.GetObject(oID, OpenMode.ForRead), Entity)
                    If oSymbolProperty.IsValidSymbol(ent) Or oConnProperty.IsValidConnectionLine(ent) Or oConnProperty.IsValidConnectionDisplayText(ent) Then
                        SymbolAndConnID.Add(ent.ObjectId)
                    Else
                        objIdColl.Add(oID)
                    End If

                End If
            Next
            ' Nothing was opened for write, so the commit changes nothing in the source drawing.
            acTrans.Commit()
        End Using


    End Sub
    ''' <summary>
    ''' Builds the symbol files in a new drawing opened from the metric template. It clones both
    ''' sets with separate id maps, relinks the clones, rescales and measures, and saves the DWG. It
    ''' captures the GIF only after the lock is released. Exceptions propagate to the caller, but
    ''' the temp document is closed and discarded in every case.
    ''' </summary>
    Public Function SubFunction2(ByVal SymbolName As String, ByVal basepoint As Point3d, ByVal objIdColl As ObjectIdCollection, ByVal SymbolAndConnID As ObjectIdCollection) As Boolean

        Dim DwgFilePath, GifFilePath As String
        GifFilePath = String.Empty
        DwgFilePath = String.Empty

        Call GetSymbolANDImagePath(SymbolName, GifFilePath, DwgFilePath)

        Dim oDocumentCollection As Autodesk.AutoCAD.ApplicationServices.DocumentCollection
        oDocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

        ' Open the new drawing template.
        Dim acTempDocCurrent As Document = oDocumentCollection.Add("HyDraw Metric.dwt")
        Try

        Dim UnitScaleFactor As Double = 1
        Dim os As HyDrawCAD2021_Utility.Settings
        os = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
        If os.DrawingUnit = Settings.EnumUnitType.kMetric Then
            UnitScaleFactor = 25.4
        End If
        os.DrawingUnit = Settings.EnumUnitType.kImperial
        HyDrawCAD2021_Utility.CUtility.SaveData(os, acTempDocCurrent)
        os = Nothing

        Dim OHeight, OWidth As Double

        'Open Symbol
        oSymbolProperty = New SymbolProperty(acTempDocCurrent)  ' get new acdDoc
        oConnProperty = New ConnectionProperties(acTempDocCurrent)

        Using acDocLock As DocumentLock = acTempDocCurrent.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            'Start the transaction
            Using oTrans As Transaction = acTempDocCurrent.Database.TransactionManager.StartTransaction()

                'Open the symbol table to update its color
                Dim DB As Database = acTempDocCurrent.Database

                    Dim ObjIDMappingTable As IdMapping
                    Dim ObjIDMappingTable_Symbol As IdMapping
                    Dim acBlkTbl As BlockTable
                    Dim acBlkTblRec As BlockTableRecord

                    ' Setting the insertion base to basepoint makes the picked point the insertion
                    ' point when the saved DWG is later inserted as a block.
                    DB.Insbase = basepoint

                    acBlkTbl = oTrans.GetObject(DB.BlockTableId, OpenMode.ForRead)
                    acBlkTblRec = oTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ObjIDMappingTable = New IdMapping
                    ' The two sets are cloned with separate IdMappings so UpdatefromMaping can
                    ' tell which set a clone came from. In both maps, source ids are Keys and
                    ' clones are Values.
                    DB.WblockCloneObjects(objIdColl, acBlkTblRec.ObjectId, ObjIDMappingTable, DuplicateRecordCloning.Ignore, False)

                    ObjIDMappingTable_Symbol = New IdMapping
                    DB.WblockCloneObjects(SymbolAndConnID, acBlkTblRec.ObjectId, ObjIDMappingTable_Symbol, DuplicateRecordCloning.Ignore, False)

                    'using the Idmapping get the object from orignal database and update its data 
                    Call UpdatefromMaping(oTrans, SymbolAndConnID, ObjIDMappingTable_Symbol, objIdColl, ObjIDMappingTable, acTempDocCurrent)

                    ' Scales the clones by UnitScaleFactor about basepoint before the save, so the
                    ' DWG holds converted geometry.
                    Call GetHeightWidth(oTrans, acBlkTblRec, basepoint, UnitScaleFactor, OHeight, OWidth)

                    ' The file is written before ChangeSymbolToNonColor runs, so that call's
                    ' changes do not reach the DWG.
                    acTempDocCurrent.Database.SaveAs(DwgFilePath, Autodesk.AutoCAD.DatabaseServices.DwgVersion.Current)

                    Call MModifySymbol.ChangeSymbolToNonColor(acTempDocCurrent)

                    oTrans.Commit()
            End Using
        End Using

        'restore the original background
        Call CreateImage(acTempDocCurrent, GifFilePath, OWidth, OHeight)
        Finally
        Autodesk.AutoCAD.ApplicationServices.DocumentExtension.CloseAndDiscard(acTempDocCurrent)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Forces a white model background, updates the connection settings, zooms to extents and
    ''' captures acTempDoc as a bitmap saved in GIF format. It then restores the previous
    ''' background, ignoring any failure while setting or restoring it.
    ''' </summary>
    Public Sub CreateImage(ByVal acTempDoc As Document, ByVal GifFilepath As String, ByVal owidth As Double, ByVal oheight As Double)
        Dim bkpBackgroundColor As UInt32
        Try
            'retriving background color
            bkpBackgroundColor = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor

            'setting background color to white as for symbol , for white Acad True Color is 255 255 255
            '0x00FFFFFF (White is the rgb with 255,255,255 and COLORREF value is 0x00bbggrr
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(ColorTranslator.ToOle(Color.White))
        Catch
        End Try


        'Disabling the transparency for AdjustSymbolSize on Orignal side --------Ground Loop--------
        Dim account As HyDrawCAD_Connections.ConnectionsManager
        account = New HyDrawCAD_Connections.ConnectionsManager
        account.UpdateSetting()
        account = Nothing
        'Disabling the transparency------------------------------------


        'Capture Image
        Dim acadAppZ As Autodesk.AutoCAD.Interop.AcadApplication
        acadAppZ = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        ' ZoomExtents goes through the COM application object and acts on the active document, so
        ' it frames whatever drawing is active at that moment.
        acadAppZ.ZoomExtents()

        ' The preview size is fixed at 519 by 319 pixels regardless of the symbol's extents.
        Dim b As Bitmap = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.CapturePreviewImage(acTempDoc, 519, 319)
        ' libgdiplus (under Mono) saves to the name as given, ignoring MONO_IOMAP: the path takes the system's separator.
        b.Save(GifFilepath.Replace("\", IO.Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Gif)
        'Dispose of the bitmap.
        b.Dispose()

        'restoring back ground color
        Try
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = bkpBackgroundColor
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Returns both file paths through ByRef and creates the Symbols, gif and dwg folders if they
    ''' are missing. Example: SymbolName "Valve" yields ...\Symbols\gif\Valve.gif and
    ''' ...\Symbols\dwg\Valve.dwg.
    ''' </summary>
    Private Sub GetSymbolANDImagePath(ByVal SymbolName As String, ByRef GifFilepath As String, ByRef DwgFilepath As String)
        Dim SymbolFolderPath As String
        SymbolFolderPath = (New HyDrawCAD2021_Utility.CUtility).SubSystemDataPath & "\Symbols"

        Dim baseSymbolpath As String
        baseSymbolpath = SymbolFolderPath

        If (Not System.IO.Directory.Exists(baseSymbolpath)) Then
            System.IO.Directory.CreateDirectory(baseSymbolpath)

        End If

        GifFilepath = baseSymbolpath & "\gif\"
        DwgFilepath = baseSymbolpath & "\dwg\"

        If (Not System.IO.Directory.Exists(GifFilepath)) Then
            System.IO.Directory.CreateDirectory(GifFilepath)
        End If
        If (Not System.IO.Directory.Exists(DwgFilepath)) Then
            System.IO.Directory.CreateDirectory(DwgFilepath)
        End If

        GifFilepath = GifFilepath & SymbolName & ".gif"
        DwgFilepath = DwgFilepath & SymbolName & ".dwg"
    End Sub

    ''' <summary>
    ''' Builds dictionaries from each source handle, as a decimal string, to its clone id. It then
    ''' uses them to repoint balloons, port xdata and display-text links to clone handles. Any
    ''' exception stops the remaining steps silently.
    ''' </summary>
    Private Sub UpdatefromMaping(ByVal oTrans As Transaction, ByVal SymbolAndConnID As ObjectIdCollection, ByVal acIdMap As IdMapping, ByVal OtherEntity As ObjectIdCollection, ByVal OtherEntityacIdMap As IdMapping, ByVal actempDoc As Document)
        'using the Idmapping get the object from orignal database and update its data 
        Try

            Dim THEnvelopeIDMapping As New Generic.Dictionary(Of String, ObjectId)
            Dim PortIdMapping As New Generic.Dictionary(Of String, ObjectId)

            'changes for update envelope and symbol label
            Dim ConnIDMapping As New Generic.Dictionary(Of String, ObjectId)
            Dim ConnIDMapping_DisplayText As New Generic.Dictionary(Of String, ObjectId)
            Dim EnvelopeIDMapping As New Generic.Dictionary(Of String, ObjectId)
            Dim EnvelopeIDMapping_DisplayText As New Generic.Dictionary(Of String, ObjectId)

            Dim entOther As Entity
            Dim oIdPair As IdPair
            Dim orignalID As ObjectId

            For Each objId As ObjectId In SymbolAndConnID
                oIdPair = acIdMap(objId)
                entOther = oTrans.GetObject(oIdPair.Value, OpenMode.ForRead)

                ' The order of checks matters: a clone that counts as an envelope is filed only as
                ' an envelope, even if it would also pass the port or symbol tests.
                If (oSymbolProperty.IsEnvelope(entOther)) Then
                    EnvelopeIDMapping.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
                ElseIf (oSymbolProperty.IsPortSymbol(entOther)) Then
                    PortIdMapping.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
                ElseIf (oSymbolProperty.IsValidSymbol(entOther)) Then
                    THEnvelopeIDMapping.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
                ElseIf (oConnProperty.IsValidConnectionLine(entOther)) Then
                    'connectionLine
                    ConnIDMapping.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
                End If

            Next

            For Each objId As ObjectId In OtherEntity
                oIdPair = OtherEntityacIdMap(objId)
                entOther = oTrans.GetObject(oIdPair.Value, OpenMode.ForRead)

                If (oSymbolProperty.IsValidEnvelopeDisplayText(entOther)) Then
                    EnvelopeIDMapping_DisplayText.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
                ElseIf (oConnProperty.IsValidConnectionDisplayText(entOther)) Then
                    'connectiontext
                    ConnIDMapping_DisplayText.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
                End If

            Next

            Dim objIDColl As ObjectIdCollection

            ' Keys(i) and Values(i) pair up because both walk the dictionary in the same order.
            ' Each key string is turned back into a handle, for example "4660" becomes
            ' Handle(4660), so balloons of the source symbol can be found.
            For i As Integer = 0 To THEnvelopeIDMapping.Count - 1
                orignalID = THEnvelopeIDMapping.Values(i)
                objIDColl = oSymbolProperty.GetSymbolBalloonIDs(oTrans, New Handle(Convert.ToInt64(THEnvelopeIDMapping.Keys(i))))
                If objIDColl.Count > 0 Then
                    For Each objID As Object In objIDColl
                        oSymbolProperty.ChangeXdataToBalloon(CType(objID, ObjectId), orignalID.Handle)
                    Next
                End If
            Next

            For i As Integer = 0 To EnvelopeIDMapping.Count - 1
                orignalID = EnvelopeIDMapping.Values(i)
                objIDColl = oSymbolProperty.GetSymbolBalloonIDs(oTrans, New Handle(Convert.ToInt64(EnvelopeIDMapping.Keys(i))))
                If objIDColl.Count > 0 Then
                    For Each objID As Object In objIDColl
                        oSymbolProperty.ChangeXdataToBalloon(CType(objID, ObjectId), orignalID.Handle)
                    Next
                End If
            Next

            ' Ports are relinked first, then connection-line texts, then envelope texts, each
            ' using the maps filled above.
            Call UpdatePortInformation(oTrans, EnvelopeIDMapping, PortIdMapping, actempDoc)
            ' Then, call the connection handle function
            oConnProperty.ChangeDisplayTextHandleOfConnectionLines_New(ConnIDMapping, ConnIDMapping_DisplayText)
            ' Then, call the Envelope handle function
            oSymbolProperty.ChangeDisplayTextHandleOfEnvelopes(EnvelopeIDMapping, EnvelopeIDMapping_DisplayText)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' For each cloned port, reads its EnvelopeData xdata and rewrites it to point at a cloned
    ''' envelope. When a type code repeats, the last value wins. The variables live outside the
    ''' loop, so a port without EnvelopeData reuses the previous port's values, or 0 and False for
    ''' the first port.
    ''' </summary>
    Private Sub UpdatePortInformation(ByVal oTrans As Transaction, ByVal EnvelopeIDMapping As System.Collections.Generic.Dictionary(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId), ByVal PortIdMapping As System.Collections.Generic.Dictionary(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId), ByVal acTempDoc As Document)
        Dim Posittion As String = String.Empty
        Dim oCnt As Integer = 0
        Dim PortAlignment As Boolean
        Dim oPortObjectId As ObjectId
        For i As Integer = 0 To PortIdMapping.Count - 1
            oPortObjectId = PortIdMapping.Values(i)
            Dim PortBlkref As BlockReference = oTrans.GetObject(oPortObjectId, OpenMode.ForWrite)

            Dim oRsbf As ResultBuffer
            oRsbf = PortBlkref.GetXDataForApplication("EnvelopeData")

            If oRsbf IsNot Nothing Then
                Dim enumrator As ResultBufferEnumerator
                enumrator = oRsbf.GetEnumerator
                Dim TV As TypedValue
                While enumrator.MoveNext
                    TV = enumrator.Current
                    If TV.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        Posittion = TV.Value.ToString
                    ElseIf TV.TypeCode = DxfCode.ExtendedDataReal Then
                        ' The real value is stored in an Integer, so VB rounds it: 2.0 stays 2 and
                        ' 2.6 becomes 3.
                        oCnt = TV.Value
                    ElseIf TV.TypeCode = DxfCode.ExtendedDataDist Then
                        PortAlignment = TV.Value
                    End If
                End While
            End If
            ' Every port is linked to the first entry of EnvelopeIDMapping in insertion order.
            ' oCnt is passed as the position text, and UpdateEnvInfoInPort parses it back with
            ' CDbl.
            Call UpdateEnvInfoInPort(acTempDoc, PortBlkref, EnvelopeIDMapping.Values(0), oCnt, PortAlignment)
        Next
    End Sub
    ''' <summary>
    ''' Replaces the block reference's entire XData with the app name EnvelopeData, the envelope
    ''' handle as a decimal string, the position as a real and the alignment flag. The app name is
    ''' registered first if missing, because xdata needs a registered application. Failures abort
    ''' the local transaction and are swallowed, and the temp editor is refreshed either way.
    ''' </summary>
    Private Sub UpdateEnvInfoInPort(ByVal acTempDoc As Document, ByVal SymbolBlockRef As BlockReference, ByVal oEnvelopeID As ObjectId, ByVal Positon As String, ByVal PortAlignment As Boolean)
        Dim acTran As Transaction
        acTran = acDoc.Database.TransactionManager.StartTransaction()

        Try
            Dim oAppTable As RegAppTable
            Dim objResultBuffer As ResultBuffer
            Dim oRegAppName As RegAppTableRecord
            objResultBuffer = New ResultBuffer
            objResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "EnvelopeData"))
            objResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oEnvelopeID.Handle.Value.ToString()))
            ' The position text is parsed here, so "3" becomes 3.0; text that is not numeric
            ' throws and ends in the Catch.
            objResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, CDbl(Positon)))
            objResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataDist, PortAlignment))
            oAppTable = acTempDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
            ' Entry 0 of the buffer is the application name, which is checked against the temp
            ' drawing's RegAppTable.
            If oAppTable.Has(objResultBuffer.AsArray()(0).Value) = False Then
                oRegAppName = New RegAppTableRecord
                oRegAppName.Name = objResultBuffer.AsArray()(0).Value
                oAppTable.Add(oRegAppName)
                acTran.AddNewlyCreatedDBObject(oRegAppName, True)
            End If
            SymbolBlockRef.UpgradeOpen()
            SymbolBlockRef.XData = objResultBuffer
            acTran.Commit()

        Catch ex As Exception
            acTran.Abort()
        Finally
            acTran.Dispose()
            acTempDoc.Editor.UpdateScreen()
        End Try
    End Sub

    ''' <summary>
    ''' Scales each model-space entity about basepoint when ScaleFactor is not 1 and unions their 2D
    ''' extents. It then turns width and height into 3.6 times the size, clamped to 256..768.
    ''' Example: with factor 25.4 and one entity from (0,0) to (10,4) with basepoint at the origin,
    ''' the box becomes (0,0)-(254,101.6). Width 914.4 is clamped to 768, and height 365.76 is kept.
    ''' </summary>
    Private Sub GetHeightWidth(ByVal oTrans As Transaction, ByVal btr As BlockTableRecord, ByVal basepoint As Point3d, ByVal ScaleFactor As Double, ByRef oheight As Double, ByVal owidth As Double)
        Dim symbolExtMin(1) As Double             'will hold symbol extension Minimum
        Dim symbolExtMax(1) As Double             'will hold symbol extension Maximum
        Dim Oextents3d As Extents3d
        Dim NExtents3d As Extents3d
        Dim Oent As Entity
        Dim transMatrix As Matrix3d
        Dim firstTime As Boolean
        transMatrix = Matrix3d.Scaling(ScaleFactor, basepoint)

        firstTime = True

        Dim bltentenum As BlockTableRecordEnumerator
        bltentenum = btr.GetEnumerator

        'get the objects from block table recod
        While bltentenum.MoveNext
            ' Opened for write because TransformBy modifies the entity; the transaction owns it,
            ' so it is not disposed here.
            Oent = oTrans.GetObject(bltentenum.Current, OpenMode.ForWrite)

            If ScaleFactor.Equals(1) = False Then
                Oent.TransformBy(transMatrix)
            End If

            Try
                Oextents3d = Oent.GeometricExtents
            Catch ex As Exception
                'no extent error hence no need to catch 
            End Try

            If Oextents3d <> NExtents3d Then
                If firstTime = True Then
                    symbolExtMin(0) = Oextents3d.MinPoint.X
                    symbolExtMin(1) = Oextents3d.MinPoint.Y

                    symbolExtMax(0) = Oextents3d.MaxPoint.X
                    symbolExtMax(1) = Oextents3d.MaxPoint.Y
                    firstTime = False

                Else
                    'for minpoint
                    If Oextents3d.MinPoint.X <= symbolExtMin(0) Then
                        symbolExtMin(0) = Oextents3d.MinPoint.X
                    End If

                    If Oextents3d.MinPoint.Y <= symbolExtMin(1) Then
                        symbolExtMin(1) = Oextents3d.MinPoint.Y
                    End If

                    'for maxPoint
                    If Oextents3d.MaxPoint.X >= symbolExtMax(0) Then
                        symbolExtMax(0) = Oextents3d.MaxPoint.X
                    End If

                    If Oextents3d.MaxPoint.Y >= symbolExtMax(1) Then
                        symbolExtMax(1) = Oextents3d.MaxPoint.Y
                    End If

                End If

            End If

        End While

        Dim oPt3 As Autodesk.AutoCAD.Geometry.Point2d    'for creating envelope box corner point
        Dim oPt4 As Autodesk.AutoCAD.Geometry.Point2d    'for creating envelope box corner point
        oPt3 = New Autodesk.AutoCAD.Geometry.Point2d(symbolExtMin(0), symbolExtMin(1))
        oPt4 = New Autodesk.AutoCAD.Geometry.Point2d(symbolExtMax(0), symbolExtMax(1))

        owidth = Math.Abs(symbolExtMax(0) - symbolExtMin(0))     'now width of a given block reference
        oheight = Math.Abs(symbolExtMax(1) - symbolExtMin(1))    ' now height of a given block reference

        owidth = owidth * 3.6
        If owidth < 256 Then owidth = 256 Else If owidth > 768 Then owidth = 768

        oheight = oheight * 3.6
        If oheight < 256 Then oheight = 256 Else If oheight > 768 Then oheight = 768

    End Sub

    ''' <summary>
    ''' Returns the midpoint of the database's stored extents with Z set to 0. Example: Extmin (0,0)
    ''' and Extmax (10,6) give (5,3,0).
    ''' </summary>
    Private Function GetCenterPoint(ByVal db As Database) As Point3d
        Dim ext As New Extents3d(db.Extmin, db.Extmax)
        Dim width As Double = ext.MaxPoint.X - ext.MinPoint.X
        Dim height As Double = ext.MaxPoint.Y - ext.MinPoint.Y
        Return New Point3d((ext.MaxPoint.X + ext.MinPoint.X) * 0.5, (ext.MaxPoint.Y + ext.MinPoint.Y) * 0.5, 0)
    End Function
End Class
