' Keeps one marker point in model space that stands for the drawing's insertion point. A point
' counts as the marker only if it carries extended data under the "InsertionPoint" application
' name. The same search creates the marker on demand and moves it when the user picks a new
' location. The drawing commands make a named layer current, and for some a linetype too, run the
' built-in LINE, RECTANG or TEXT command, and then put the previous settings back. The
' connection-line helpers parse XML from extended data to match display texts to their polyline by
' handle, then decide which end of the line a visible text sits nearer.
Imports System
Imports System.Text
Imports System.Math

Imports System.Xml.Linq
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports ValnoNex.Note
Imports HyDrawCAD_ObjectsManager
Imports GartaLix
Imports HyDrawCAD2021_Utility
Imports PropertyProcessing
Imports HyDrawSystem
Imports RenneRo

Partial Public Class CCommand
#Region "   Variables Declaration   "
#End Region

#Region "   Another Function   "

    '---------------------------------
    'Method: RegenerateConnectionLine
    'Return: None
    'Desc  : Regenerate connect line
    '---------------------------------
    Private Shared Sub RegenerateConnectionLine(ByVal acTrans As Transaction, ByVal AllConnectedConnectionLines As ObjectIdCollection)
        ' Each polyline is opened in the caller's transaction; erased ids are skipped so that no
        ' erased object is opened.
        For Each curConnObjID As ObjectId In AllConnectedConnectionLines
            If curConnObjID.IsErased = False Then 'If this line already been deleted , don,t need to regen this line
                Dim connPoly As Polyline = CType(acTrans.GetObject(curConnObjID, OpenMode.ForRead), Polyline)
                ' RecordGraphicsModified needs write access, so the polyline is upgraded only for
                ' that call and then downgraded. The call marks its graphics as changed so it is
                ' redrawn, without touching its geometry.
                connPoly.UpgradeOpen()
                connPoly.RecordGraphicsModified(True)
                connPoly.DowngradeOpen()
                connPoly.Dispose()
            End If
        Next
    End Sub

    '--------------------------------------------
    '   Param : ByRef NearToStartPt As Boolean
    '           Ture is mean this display-text near to start-point
    Private Shared Sub GetDistanceFromDispProps(ByVal acDoc As Document, ByVal acTrans As Transaction, _
    ByRef NearToStartPt As Boolean, ByVal Conn As Polyline)
        ' NearToStartPt is written only when a matching visible display text is found; otherwise,
        ' including when any step throws into the empty Catch, the caller's value stays as it was.
        Try
            Dim ColDispTextHandle As Microsoft.VisualBasic.Collection = GetDisplayTextHandles(Conn)
            'Compare each Display Text Value and Line Handle of Display Text with the Line Handle of Connection Line
            For Each strDispValue As String In ColDispTextHandle
                ' Each stored value is parsed with CLng as a decimal handle number, the same form
                ' as Handle.Value.ToString used below. A value that fails to parse throws and ends
                ' the whole search.
                Dim dbtempObjID As ObjectId = acDoc.Database.GetObjectId(False, New Handle(CLng(strDispValue)), 0)
                ' Handles that no longer resolve to a live object are skipped.
                If dbtempObjID.IsNull = False And dbtempObjID.IsErased = False Then
                    Dim dbTextObj As DBText = CType(acTrans.GetObject(dbtempObjID, OpenMode.ForRead), DBText)
                    'Get Line Handle of Display Text
                    Dim strLineHandle As String = GetLineHandleOfDisplayText(dbTextObj)
                    ' A text belongs to this polyline only when the line handle in its XML equals
                    ' this polyline's handle, both as decimal text.
                    If strLineHandle = Conn.Handle.Value.ToString() Then
                        'If Text is Space then, It is not a Display Text created by HyDraw
                        If (dbTextObj.TextString <> " ") And dbTextObj.Visible = True Then
                            ' If the display-text near to start Pt of Line then true , else false
                            Dim StartPtDistance As Double = DistanceFromPoint(Conn.StartPoint, dbTextObj.Position)
                            Dim EndPtDistance As Double = DistanceFromPoint(Conn.EndPoint, dbTextObj.Position)
                            If StartPtDistance > EndPtDistance Then
                                NearToStartPt = False
                            Else
                                NearToStartPt = True
                            End If
                            ' The first matching visible text decides the result; later handles
                            ' are not examined.
                            Exit Sub
                        End If
                    End If
                    dbTextObj.Dispose()
                End If
            Next
        Catch

        End Try
    End Sub
    '---------------------------------------------------
    Private Shared Function GetLineHandleOfDisplayText(ByVal acEnt As DBText) As String
        ' Parses the XML held in the text's "HyDrawConText" extended data and returns the
        ' LineHandle attribute of the first element named by strDisplayText. Missing xdata, a
        ' missing element or attribute, or a parse error all give an empty string.
        Try
            Dim objResBuf As ResultBuffer = acEnt.GetXDataForApplication("HyDrawConText")
            If (objResBuf Is Nothing) = False Then
                Dim strXML As String = GetStrFromBuffer(objResBuf)
                Dim xmlDoc As XDocument = XDocument.Parse(strXML)
                ' VB's index on a query result returns the element at that position, or Nothing
                ' when there is none, which the check below relies on.
                Dim elmType As XElement = xmlDoc.Descendants(strDisplayText)(0)
                If elmType Is Nothing Then Return String.Empty
                Dim attHandle As XAttribute = elmType.Attributes("LineHandle")(0)
                If attHandle Is Nothing = False Then
                    Return attHandle.Value
                End If
            End If
        Catch
        End Try
        'Return Empty string
        Return String.Empty
    End Function
    '------------------------------------------------------------------
    Private Shared Function GetDisplayTextHandles(ByVal acEnt As Polyline) As Microsoft.VisualBasic.Collection
        ' Gathers the value of every attribute on the first strDisplayText element of the
        ' polyline's "VESTHyDraw" XML, in document order. The caller treats each value as a text
        ' handle. Missing xdata, a missing element or a parse error leave the collection empty.
        Dim colDispTextHandles As New Microsoft.VisualBasic.Collection
        Try
            Dim objResBuf As ResultBuffer = acEnt.GetXDataForApplication("VESTHyDraw")
            If (objResBuf Is Nothing) = False Then
                Dim strXML As String = GetStrFromBuffer(objResBuf)
                Dim xmlDoc As XDocument = XDocument.Parse(strXML)
                Dim ElmType As XElement = xmlDoc.Descendants(strDisplayText)(0)
                If ElmType Is Nothing Then Return colDispTextHandles
                For Each attTextHandle As XAttribute In ElmType.Attributes()
                    colDispTextHandles.Add(attTextHandle.Value)
                Next
            End If
        Catch

        End Try
        Return colDispTextHandles
    End Function
    '------------------------------------------------------------------
    Public Shared Sub InsertPointerAtInsertionPoint(ByVal IsLibraryEdit As Boolean, ByVal LibraryType As String)

        ' Creates the marker only if the drawing has none, so repeated calls still leave a single
        ' point.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim strDwgSet As Settings = CUtility.ReadData(acDoc)
        Dim acDb As Database = acDoc.Database
        ' Scale becomes the point display size: 1 normally, 1/25.4 (about 0.0394) when DrawingUnit
        ' is 1.
        Dim Scale As Double = 1
        Dim InsPointPos As Point3d = New Point3d(0, 0, 0)
        If IsLibraryEdit Then
            ' While a library is being edited the marker starts at INSBASE; otherwise it starts at
            ' the origin.
            InsPointPos = acDb.Insbase
            If strDwgSet.DrawingUnit = 1 Then
                Scale /= 25.4
                ' The comparison ignores case. For libraries other than subsystems the base point
                ' is also divided by 25.4, so INSBASE (254,127,0) becomes (10,5,0); a subsystem
                ' keeps its base point as stored.
                If LibraryType.ToUpperInvariant <> "SUBSYSTEM" Then
                    InsPointPos /= 25.4
                End If
            End If
        Else
            If strDwgSet.DrawingUnit = 1 Then
                Scale /= 25.4
            End If
        End If

        ' The lock stays held for the whole transaction; the nested Using blocks release the
        ' transaction first and then the lock.
        Using acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                             Nothing, Nothing, False)
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    Dim acId As ObjectId = CheckLibraryInsertionPointPresent(acDoc, acTrans)

                    If acId.IsNull Then
                        Dim symTable As BlockTable = CType(acTrans.GetObject(acDb.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim model As BlockTableRecord = CType(acTrans.GetObject(symTable(BlockTableRecord.ModelSpace),
                                                                                OpenMode.ForWrite), BlockTableRecord)
                        Dim acPoint As New DBPoint(InsPointPos)
                        acPoint.SetDatabaseDefaults()
                        model.AppendEntity(acPoint)
                        acTrans.AddNewlyCreatedDBObject(acPoint, True)
                        ' The xdata is written before PDMODE and PDSIZE are set below, so it holds
                        ' the display settings that were in effect before this call.
                        InsertXDataInInsertionPoint(acDoc, acTrans, acPoint)
                        ' PDMODE and PDSIZE belong to the whole database, so every point in the
                        ' drawing takes this look; a positive PDSIZE is an absolute size in
                        ' drawing units.
                        acDb.Pdmode = 98
                        acDb.Pdsize = Scale
                    End If

                    acTrans.Commit()
                Catch
                    ' Any failure aborts the transaction, so no half-made point is kept, and the
                    ' exception is not reported.
                    acTrans.Abort()
                End Try
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' The point must already be in the database inside acTrans. The application name is registered
    ''' first, because xdata under an unregistered name is refused. The point is left open for read
    ''' on return.
    ''' </summary>
    Private Shared Sub InsertXDataInInsertionPoint(ByVal acDoc As Document, ByVal acTrans As Transaction, acPoint As DBPoint)
        Dim acRegAppTbl As RegAppTable
        ' ObjectId.GetObject opens the table in the top transaction, which here is the caller's
        ' acTrans.
        acRegAppTbl = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForRead)

        If acRegAppTbl.Has("InsertionPoint") = False Then
            acRegAppTbl.UpgradeOpen()
            Dim acRegAppTblRec As New RegAppTableRecord
            acRegAppTblRec.Name = "InsertionPoint"
            acRegAppTbl.Add(acRegAppTblRec)
            acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
        End If

        Dim acResBuf As New ResultBuffer()
        acResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "InsertionPoint"))
        ' PDMODE is an integer but is stored as an extended-data real.
        acResBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, acDoc.Database.Pdmode))
        acResBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, acDoc.Database.Pdsize))
        If acPoint.IsWriteEnabled = False Then
            acPoint.UpgradeOpen()
        End If
        acPoint.XData = acResBuf
        acPoint.DowngradeOpen()
    End Sub

    Public Shared Sub ChangeInsertionPoint()


        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acDb As Database = acDoc.Database
        Dim InsPointPos As Point3d = New Point3d(0, 0, 0)
        Dim result As PromptPointResult = acDoc.Editor.GetPoint(New ResManager().GetString("SelectInsertionPoint"))
        If result.Status <> PromptStatus.OK Then Return
        ' GetPoint returns UCS coordinates; transforming by the current UCS matrix gives the world
        ' coordinates that DBPoint.Position expects.
        InsPointPos = result.Value.TransformBy(acDoc.Editor.CurrentUserCoordinateSystem)
        Using acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                             Nothing, Nothing, False)
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    Dim acId As ObjectId = CheckLibraryInsertionPointPresent(acDoc, acTrans)

                    ' With no marker yet, one is created just as in InsertPointerAtInsertionPoint,
                    ' but at the picked point.
                    If acId.IsNull Then
                        Dim Scale As Double = 1
                        Dim strDwgSet As Settings = CUtility.ReadData(acDoc)
                        If strDwgSet.DrawingUnit = 1 Then Scale /= 25.4
                        Dim acBlkTbl As BlockTable
                        acBlkTbl = acTrans.GetObject(acDb.BlockTableId,
                                                  OpenMode.ForRead)

                        Dim acBlkTblRec As BlockTableRecord
                        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                        OpenMode.ForWrite)
                        Dim acPoint As New DBPoint(InsPointPos)
                        acPoint.SetDatabaseDefaults()
                        acBlkTblRec.AppendEntity(acPoint)
                        acTrans.AddNewlyCreatedDBObject(acPoint, True)
                        InsertXDataInInsertionPoint(acDoc, acTrans, acPoint)
                        acDb.Pdmode = 98
                        acDb.Pdsize = Scale
                    Else
                        ' An existing marker is only moved; its xdata and the PDMODE and PDSIZE
                        ' settings are left unchanged.
                        Dim acPoint As DBPoint = DirectCast(acTrans.GetObject(acId, OpenMode.ForWrite), DBPoint)
                        acPoint.Position = InsPointPos
                    End If

                    acTrans.Commit()
                Catch
                    acTrans.Abort()
                End Try
            End Using
        End Using
    End Sub
    '----------------------------------------------------------------------
    Public Shared Function ReadDocumentXData(ByVal XRecordName As String) As ResultBuffer
        ' Looks the key up in the extension dictionary of the named objects dictionary, not in
        ' that dictionary itself. Returns Nothing when there is no active document or no extension
        ' dictionary, and also when any step of the lookup fails.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        ReadDocumentXData = Nothing


        If Not acDoc Is Nothing Then
            Using acTrans As OpenCloseTransaction = acDoc.Database.TransactionManager.StartOpenCloseTransaction()
                Try
                    Dim acNOD As DBDictionary = acTrans.GetObject(acDoc.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
                    Dim namedObjDict As ObjectId = acNOD.ExtensionDictionary
                    If namedObjDict.IsNull = False Then
                        Dim dictProject As DBDictionary = acTrans.GetObject(namedObjDict, OpenMode.ForRead)
                        Dim acXrecord As Xrecord = CType(acTrans.GetObject(dictProject.GetAt(XRecordName), OpenMode.ForRead), Xrecord)
                        ReadDocumentXData = acXrecord.Data
                    End If
                    acTrans.Commit()
                Catch
                    acTrans.Abort()
                End Try
            End Using
        End If
    End Function
    '--------------------------------------------------------------------------------
    Private Shared Function CheckLibraryInsertionPointPresent(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal acTrans As Transaction) As ObjectId
        ' Scans model space in order and returns the first DBPoint carrying "InsertionPoint"
        ' xdata. A null ObjectId means none was found, and callers test for it with IsNull. Only
        ' AutoCAD runtime exceptions are caught; they also give the null id.
        Dim acId As ObjectId = New ObjectId
        Try
            Dim Blktbl As BlockTable = CType(acTrans.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim model As BlockTableRecord = CType(acTrans.GetObject(Blktbl(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In model
                Dim acEnt As DBObject = acTrans.GetObject(id, OpenMode.ForRead)
                If TypeOf acEnt Is DBPoint Then
                    Dim resbuf As ResultBuffer = acEnt.GetXDataForApplication("InsertionPoint")
                    If Not resbuf Is Nothing Then
                        acId = acEnt.ObjectId
                        Exit For
                    End If
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return acId
    End Function

    Public Shared Sub DrawFluidLine(ByVal isDashed As Boolean)


        ' Makes ISO_LIN_FLU current, and for the dashed variant makes DASHED the current linetype,
        ' runs LINE, then restores the previous layer and linetype.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Using acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                            Nothing, Nothing, False)
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Dim curObjID As ObjectId = New ObjectId
                Dim strOldCeltype As String = ""
                Dim strLineType As String = "FLUIDLINELINE"
                Try
                    Dim acLayerTbl As LayerTable
                    acLayerTbl = acTrans.GetObject(acDoc.Database.LayerTableId,
                                                    OpenMode.ForRead)
                    ' The lookup by name throws if ISO_LIN_FLU is missing, which aborts before any
                    ' setting is changed.
                    Dim acLayerRec As LayerTableRecord = CType(acTrans.GetObject(acLayerTbl.Item("ISO_LIN_FLU"), OpenMode.ForRead), LayerTableRecord)
                    curObjID = acDoc.Database.Clayer
                    If isDashed Then
                        strLineType = "DASHEDFLUIDLINELINE"
                        strOldCeltype = CStr(Core.Application.GetSystemVariable("CELTYPE"))
                        Core.Application.SetSystemVariable("CELTYPE", "DASHED")
                    End If
                    acDoc.Database.Clayer = acLayerTbl.Item("ISO_LIN_FLU")
                    ' Editor.Command runs LINE synchronously, so the user finishes drawing before
                    ' the next lines run, and the new lines take the layer and linetype that were
                    ' current during the command.
                    acDoc.Editor.Command("_.LINE")
                    ' CELTYPE is restored only in the dashed case, the only case that changed it.
                    If isDashed Then Core.Application.SetSystemVariable("CELTYPE", strOldCeltype)
                    acDoc.Database.Clayer = curObjID

                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                End Try
            End Using
        End Using
    End Sub
    '------------------------------------------------------------------------------
    Public Shared Sub DrawUniversalLine()

        ' Runs LINE with ISO_LIN_UNI as the current layer; the current linetype is left alone.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Using acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                            Nothing, Nothing, False)
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Dim curObjID As ObjectId = New ObjectId

                Try
                    Dim acLayerTbl As LayerTable
                    acLayerTbl = acTrans.GetObject(acDoc.Database.LayerTableId,
                                                    OpenMode.ForRead)
                    curObjID = acDoc.Database.Clayer
                    acDoc.Database.Clayer = acLayerTbl.Item("ISO_LIN_UNI")

                    acDoc.Editor.Command("_.LINE")

                    acDoc.Database.Clayer = curObjID

                    acTrans.Commit()
                Catch exp As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                End Try
            End Using
        End Using

    End Sub
    '------------------------------------------------------------------------------
    Public Shared Sub DrawEnvelopeLine()

        ' Runs RECTANG on ISO_LIN_ASS with DASHDOT as the current linetype, restoring both
        ' settings afterwards.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Using acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                            Nothing, Nothing, False)
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Dim curObjID As ObjectId = New ObjectId
                Dim strOldCeltype As String = ""

                Try
                    Dim acLayerTbl As LayerTable
                    acLayerTbl = acTrans.GetObject(acDoc.Database.LayerTableId,
                                                    OpenMode.ForRead)
                    curObjID = acDoc.Database.Clayer
                    ' CELTYPE is saved before it is changed so both the success path and the Catch
                    ' can restore it. An empty saved value means it was never read, so the Catch
                    ' then restores nothing.
                    strOldCeltype = CStr(Core.Application.GetSystemVariable("CELTYPE"))
                    Core.Application.SetSystemVariable("CELTYPE", "DASHDOT")

                    acDoc.Database.Clayer = acLayerTbl.Item("ISO_LIN_ASS")
                    acDoc.Editor.Command("_.RECTANG")
                    Core.Application.SetSystemVariable("CELTYPE", strOldCeltype)
                    acDoc.Database.Clayer = curObjID

                    acTrans.Commit()
                Catch exp As Autodesk.AutoCAD.Runtime.Exception
                    If strOldCeltype <> "" Then Core.Application.SetSystemVariable("CELTYPE", strOldCeltype)
                    acTrans.Abort()
                End Try
            End Using
        End Using

    End Sub
    '-------------------------------------------------------------------------------
    Public Shared Sub DrawText()

        ' Runs TEXT with ISO_TEX_DES as the current layer and puts the previous layer back
        ' afterwards.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Using acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                            Nothing, Nothing, False)
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Dim curObjID As ObjectId = New ObjectId

                Try
                    Dim acLayerTbl As LayerTable
                    acLayerTbl = acTrans.GetObject(acDoc.Database.LayerTableId,
                                                    OpenMode.ForRead)
                    curObjID = acDoc.Database.Clayer
                    acDoc.Database.Clayer = acLayerTbl.Item("ISO_TEX_DES")
                    acDoc.Editor.Command("_.TEXT")
                    acDoc.Database.Clayer = curObjID

                    acTrans.Commit()
                Catch exp As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                End Try
            End Using
        End Using

    End Sub
    Private Shared Function DistanceFromPoint(Pt1 As Point3d, Pt2 As Point3d) As Double
        ' The distance is planar: Z is ignored, so (0,0,0) to (3,4,100) gives 5. Abs does not
        ' change the result, which Sqrt already returns as non-negative.
        Return Abs(Sqrt((Pt1.X - Pt2.X) * (Pt1.X - Pt2.X) + (Pt1.Y - Pt2.Y) * (Pt1.Y - Pt2.Y)))
    End Function


#End Region


End Class


'********************************************EOF********************************************
