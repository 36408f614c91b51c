' Adds a user-selected group of drawing objects to the symbol library as a custom port symbol, and
' opens the port editing dialog for an existing library symbol after a license check.
' CreatExternalPort drives the main path. It prompts for objects, an insertion point and a port
' type, then uses CheckConnectionPoint to require a PORT block carrying a PORT_NAME attribute. It
' wblocks the selection into a temporary document, normalises its scale, ensures an ITEM#
' attribute definition exists (through InsertItemID), saves the drawing under a generated name and
' discards the temporary document. The active document captured at construction is shared by every
' transaction helper, and oSymbolProperty is rebound from that document to the temporary one
' during creation.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Colors
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports ZalviNex_InsertSymbol
Imports ZalviNex_CommonFunction
Imports ZalviNex_Connections
Imports JalnoVikControls
Imports RenneRo

Public Class ExternalPort
    ''' <summary>
    ''' Caption used for every message box; it is loaded from resources once in the constructor.
    ''' </summary>
    Private msgcaption As String
    ''' <summary>
    ''' Captured when the instance is created, not per call. HidePortText and CheckConnectionPoint
    ''' always open their transactions and locks against this document, and CreatExternalPort makes
    ''' it current again after working in the temporary document.
    ''' </summary>
    Private acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
    ''' <summary>
    ''' Created lazily by CheckConnectionPoint for acDoc. CreatExternalPort later replaces it with
    ''' one bound to the temporary document, so after creation it no longer refers to acDoc.
    ''' </summary>
    Private oSymbolProperty As SymbolProperty
    Private oUtility As New ZalviNex2021_Utility.CUtility
    ''' <summary>
    ''' Holds the result of the most recent object selection made by CreatExternalPort.
    ''' </summary>
    Private acSSPrompt As PromptSelectionResult
    Private oResManager As New RenneRo.ResManager

    Public Sub New()
        msgcaption = oResManager.GetString("AddPort")
    End Sub
    ''' <summary>
    ''' Runs only if the license check passes. It stores both paths and takes the symbol name as the
    ''' DWG file name minus its last four characters, e.g. "Custom_AB_Open1.dwg" gives
    ''' "Custom_AB_Open1". It then shows the edit dialog, but only when a document is active.
    ''' </summary>
    Public Sub EditPortSymbol(ByVal strGIFPath As String, ByVal strDWGPath As String)
        Dim strMessage As String = String.Empty
        Dim oCheckLicense As New RenneRen.CLicenseCheck
        If oCheckLicense.CheckLicenseOnCommandRun(strMessage) = False Then
            oCheckLicense = Nothing
            Exit Sub
        End If
        oCheckLicense = Nothing

        mvrrGIFPath = strGIFPath
        mvrDwgPath = strDWGPath
        Dim oDWGFile As FileInfo = New FileInfo(mvrDwgPath)
        strSymbolName = oDWGFile.Name.Substring(0, oDWGFile.Name.Length - 4)
        oDWGFile = Nothing

        'Get active document
        If (Not Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing) Then
            oResManager = New RenneRo.ResManager
            ' The resource manager is handed to the dialog type before the dialog is constructed,
            ' so the new form can use it.
            FModifyPort.SetResourceManager(oResManager)
            Dim frmDialog = New FModifyPort()
            If frmDialog Is Nothing Then Exit Sub

            ' Modeless, so this call returns at once while the dialog stays open. Dropping the
            ' local reference does not close the form.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(frmDialog)
            frmDialog = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Hide text on the existing port symbol
    ''' </summary>
    ''' <param name="oSymObjectID">Existing port symbol object id</param>
    ''' <remarks></remarks>
    Public Sub HidePortText(ByVal oSymObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId)
        ' Blanks the PORT_NAME text of each block reference named PORT nested one level inside the
        ' given reference's definition. The attribute itself is kept. Any exception aborts the
        ' transaction silently, and an id that is not a block reference commits with no change.
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        ' A write lock is needed because attributes are opened for write. In Finally the lock is
        ' released before the transaction is disposed.
        Dim oDocumentLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim oEntity As Entity = acTrans.GetObject(oSymObjectID, OpenMode.ForRead)
            If TypeOf oEntity Is BlockReference Then
                Dim acBlkRef As BlockReference = oEntity
                Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)
                For Each lyoutObjID In acBlkTblRec
                    'Open the block/symbols
                    Dim objtemp As DBObject = acTrans.GetObject(lyoutObjID, OpenMode.ForRead)
                    If TypeOf (objtemp) Is BlockReference Then
                        Dim acBlkElm As BlockReference = objtemp
                        ' The name is compared upper-cased, so "Port" or "port" also match.
                        If acBlkElm.Name.ToUpper() = "PORT" Then
                            Dim oObjIDCollection As New Collection

                            Dim objColec As AttributeCollection = acBlkElm.AttributeCollection
                            For Each oAttObjID As ObjectId In objColec
                                Dim objAttRef = CType(acTrans.GetObject(oAttObjID, OpenMode.ForWrite), AttributeReference)
                                If objAttRef.Tag.ToUpper() = "PORT_NAME" Then
                                    objAttRef.TextString = ""
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            oDocumentLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Returns True as soon as it finds a PORT_NAME attribute, and False if none is found or any
    ''' exception occurs. Returning from inside the Try still runs Finally, which disposes the
    ''' uncommitted read-only transaction and the lock.
    ''' </summary>
    Public Function CheckConnectionPoint(ByVal SymbolsObjID As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection) As Boolean
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim oDocumentLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            ' Created once per instance and reused by later calls.
            If oSymbolProperty Is Nothing Then
                oSymbolProperty = New SymbolProperty(acDoc)
            End If
            For Each oSymbObjID As ObjectId In SymbolsObjID
                Dim oEntity As Entity = acTrans.GetObject(oSymbObjID, OpenMode.ForRead)
                If TypeOf oEntity Is BlockReference Then
                    Dim acBlkRef As BlockReference = oEntity
                    'Check if the selected symbol is Port
                    If acBlkRef.Name.ToUpper() = "PORT" And oSymbolProperty.IsValidSymbol(oEntity) = False Then
                        Dim oObjIDCollection As New Collection

                        Dim objColec As AttributeCollection = acBlkRef.AttributeCollection
                        ' A top-level PORT reference counts as soon as one of its own attributes
                        ' has the tag PORT_NAME, compared case-insensitively.
                        For Each oAttObjID As ObjectId In objColec
                            Dim objAttRef = CType(acTrans.GetObject(oAttObjID, OpenMode.ForRead), AttributeReference)
                            If objAttRef.Tag.ToUpper() = "PORT_NAME" Then
                                Return True
                            End If
                        Next
                    Else
                        ' Covers every other block reference: its definition is searched one level
                        ' deep for a nested PORT reference with a PORT_NAME attribute. Deeper
                        ' nesting is not examined.
                        Dim acBlkTblBlkDefLay As BlockTableRecord = acTrans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)
                        For Each lyoutObjID In acBlkTblBlkDefLay
                            'Open the block/symbols
                            Dim objtemp As DBObject = acTrans.GetObject(lyoutObjID, OpenMode.ForRead)
                            If TypeOf (objtemp) Is BlockReference Then
                                Dim acBlkElm As BlockReference = objtemp
                                If acBlkElm.Name.ToUpper() = "PORT" Then
                                    'Getting the attribute attached to the symbol
                                    Dim oObjIDCollection As New Collection

                                    Dim objColec As AttributeCollection = acBlkElm.AttributeCollection
                                    For Each oAttObjID As ObjectId In objColec
                                        Dim objAttRef = CType(acTrans.GetObject(oAttObjID, OpenMode.ForRead), AttributeReference)
                                        If objAttRef.Tag.ToUpper() = "PORT_NAME" Then
                                            Return True
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            oDocumentLock.Dispose()
            acTrans.Dispose()
        End Try
        Return False

    End Function
    ''' <summary>
    ''' Returns True only when a new port drawing was saved and the temporary transaction committed.
    ''' A failed or cancelled selection falls off the end of the function, which returns the default
    ''' False.
    ''' </summary>
    Public Function CreatExternalPort() As Boolean
        Dim oObjIDs1() As Autodesk.AutoCAD.DatabaseServices.ObjectId = Nothing
        Dim iCount As UInteger
        ' The implied selection is reset before prompting, so the user is asked for the objects
        ' explicitly.
        acDoc.Editor.SetImpliedSelection(oObjIDs1)
        Dim flagReturn As Boolean = False
        Dim ItemIDattrID As ObjectId

        Dim oSellOptions As PromptSelectionOptions = New PromptSelectionOptions()
        oSellOptions.MessageForAdding = oResManager.GetString("SelectExternalPortToAdd")
        ' Duplicates are rejected and several objects may be picked in one prompt.
        oSellOptions.AllowDuplicates = False
        oSellOptions.SingleOnly = False
        acSSPrompt = acDoc.Editor.GetSelection(oSellOptions)

        If acSSPrompt.Status = PromptStatus.OK Then
            Dim oObjects As Autodesk.AutoCAD.DatabaseServices.ObjectId() = acSSPrompt.Value.GetObjectIds()
            If oObjects.Count = 0 Then
                MsgBox(oResManager.GetString("SelectPortToAddIntoLibrary"), MsgBoxStyle.OkOnly, msgcaption)
                Return False
            End If
            Dim Ed As Editor = acDoc.Editor

            Dim Option1 As New _
                PromptPointOptions(vbLf & oResManager.GetString("SpecifyInsertionPoint"))
            Dim Opt1Res As PromptPointResult = Ed.GetPoint(Option1)
            ' No keywords are defined on this point prompt, so in practice only a picked point
            ' continues. Escape returns False before any file work.
            If Opt1Res.Status <> PromptStatus.OK And Opt1Res.Status <> PromptStatus.Keyword Then
                Return False
            End If
            Dim srtPoint As Point3d = Opt1Res.Value
            Option1.BasePoint = srtPoint
            Option1.UseBasePoint = True

            Dim istrue As Boolean = False
            ' Only the keyword Plugged sets istrue. Pressing Enter takes the default Open, and a
            ' cancelled prompt also leaves istrue False, so both produce an open port.
            Dim strPortType As PromptKeywordOptions = New PromptKeywordOptions(oResManager.GetString("PortType"))
            strPortType.Keywords.Add("Plugged")
            strPortType.Keywords.Add("Open")
            strPortType.Keywords.Default = "Open"
            Dim kRes As PromptResult = acDoc.Editor.GetKeywords(strPortType)

            If kRes.Status = PromptStatus.OK Then
                Dim strresult = kRes.StringResult
                If (strresult.Equals("Plugged")) Then
                    istrue = True
                End If
            End If
            ZalviNex_CommonFunction.MiscMethods.acedPostCommandPrompt()

            Dim xyWidth(1) As Double
            Dim xyHeight(1) As Double
            Dim acOIDColl As New ObjectIdCollection

            ' The ids are copied into an ObjectIdCollection, the type that both
            ' CheckConnectionPoint and Wblock take.
            For Each oItem As ObjectId In oObjects
                acOIDColl.Add(oItem)
            Next

            ' Stops before any folder or file is created if no port connection point is present in
            ' the selection.
            Dim isok As Boolean = CheckConnectionPoint(acOIDColl)
            If (isok = False) Then

                MsgBox(oResManager.GetString("SymbolsDoNotHaveAConnectionPointAddAConnectionPoint"), MsgBoxStyle.OkOnly, msgcaption)

                Return False
            End If

            'Get the symbol properties like type, Id and index
            Dim stype As String = "PORT"
            Dim sID As String = "PORT"
            ' New ports go into the custom subfolder of the library, whose gif and dwg folders are
            ' created on demand below.
            Dim SymbolLibraryPath As String = oUtility.SymbolLibraryPath + "\Miscellaneous Symbols\custom"
            oUtility = Nothing

            Dim oDirInfo As String = SymbolLibraryPath

            'Check if the Customer/Viewer Folder Exists, if not create it
            If Not Directory.Exists(oDirInfo) Then
                Directory.CreateDirectory(oDirInfo)
            End If

            Dim strGIFPath As String = oDirInfo + "\gif\"
            Dim strDWGPath As String = oDirInfo + "\dwg\"
            'Check if the Customer/Viewer GIF Symbol Directory Exists, if not create it
            If Not Directory.Exists(strGIFPath) Then
                Directory.CreateDirectory(strGIFPath)
            End If
            'Check if the Customer/Viewer DWG Symbol Directory Exists, if not create it
            If Not Directory.Exists(strDWGPath) Then
                Directory.CreateDirectory(strDWGPath)
            End If

            Dim SymbolFileNames As String() = System.IO.Directory.GetFiles(strDWGPath)

            ' Each counter starts at 1 and increments whenever a file name in the dwg folder
            ' contains the current counter value. For example, files ending _Open1.dwg and
            ' _Open2.dwg, listed in that order, leave Openportindex at 3.
            Dim Openportindex As Integer = 1
            Dim Pluggedportindex As Integer = 1
            For Each sFileName As String In SymbolFileNames
                If sFileName.Contains("Open" & Openportindex) Then
                    Openportindex = Openportindex + 1
                End If
                If sFileName.Contains("Plugged" & Pluggedportindex) Then
                    Pluggedportindex = Pluggedportindex + 1
                End If
            Next sFileName
            Dim sname As String
            ' The file name is Custom_, an upper-cased GUID, an underscore, then Plugged or Open
            ' with its counter, e.g. Custom_<GUID>_Open3. The GUID keeps the name unique even when
            ' counters repeat.
            If (istrue = True) Then
                sname = "Custom_" & Guid.NewGuid().ToString().ToUpper(oResManager.GetEnCurrentCulture()) & "_" & "Plugged" & Pluggedportindex
            Else
                sname = "Custom_" & Guid.NewGuid().ToString().ToUpper(oResManager.GetEnCurrentCulture()) & "_" & "Open" & Openportindex
            End If
            Dim checkbasepoint As Boolean = False
            strGIFPath = strGIFPath & sname & ".gif"
            strDWGPath = strDWGPath & sname & ".dwg"

            ' Starts at 1, so a valid symbol's scale is reset to 1 before exploding. It is then
            ' overwritten by the X scale of the first PORT reference found.
            Dim iScalefactor As Double = 1
            Try
                Dim acttDB As Autodesk.AutoCAD.DatabaseServices.Database

                Dim acDocF As Document = acDocMgr.Add("Temp")
                ' From here on oSymbolProperty works on the temporary document, which is the one
                ' whose model space is inspected.
                oSymbolProperty = New SymbolProperty(acDocF)

                acttDB = acDocF.Database

                Dim acTransF As Transaction
                acTransF = acDocF.Database.TransactionManager.StartTransaction()

                Dim oDocumentLock As DocumentLock = acDocF.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try
                    'Wblock the current selected device in cureent document database 
                    acDoc.Database.Wblock(acttDB, acOIDColl, srtPoint, DuplicateRecordCloning.Ignore)

                    Dim acBlkTblDB As BlockTable
                    acBlkTblDB = acTransF.GetObject(acttDB.BlockTableId, OpenMode.ForRead)

                    Dim acBlkTblRecSB As BlockTableRecord
                    acBlkTblRecSB = acTransF.GetObject(acBlkTblDB(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' The Exit For at the end of the body means only the first model-space entity
                    ' is processed. A valid symbol there loses its attribute definitions, is set
                    ' to scale 1, and is exploded into model space and erased.
                    For Each ItemIDOBJID In acBlkTblRecSB
                        Dim LayoutEnt As Entity = acTransF.GetObject(ItemIDOBJID, OpenMode.ForWrite)
                        If TypeOf (LayoutEnt) Is BlockReference Then
                            Dim LayoutBLKref As BlockReference = LayoutEnt
                            If oSymbolProperty.IsValidSymbol(LayoutBLKref) Then
                                DeleteDisplayText(acTransF, LayoutBLKref)
                                LayoutBLKref.ScaleFactors = New Scale3d(iScalefactor)
                                LayoutBLKref.ExplodeToOwnerSpace()
                                LayoutBLKref.Erase()
                            End If
                        End If
                        ' Called for that first entity whether or not it was a block reference, to
                        ' blank the PORT_NAME text of a nested PORT reference.
                        HidePortText(LayoutEnt.ObjectId)

                        LayoutEnt.DowngradeOpen()
                        Exit For
                    Next

                    ' The X scale of the first PORT reference found in model space decides the
                    ' correction applied next.
                    For Each ItemIDOBJID In acBlkTblRecSB
                        Dim LayoutEnt As Entity = acTransF.GetObject(ItemIDOBJID, OpenMode.ForRead)
                        If TypeOf (LayoutEnt) Is BlockReference Then
                            Dim LayoutBLKref As BlockReference = LayoutEnt
                            If LayoutBLKref.Name.ToUpper() = "PORT" Then
                                iScalefactor = LayoutBLKref.ScaleFactors.X
                                Exit For
                            End If
                        End If
                    Next
                    ' For example, a PORT reference at X scale 2 gives a factor of 0.5, so every
                    ' model-space entity is halved about the picked point.
                    If iScalefactor.Equals(1) = False Then
                        ' The drawing is scaled by the inverse, so the port ends at full
                        ' size. Scaling is about the point the user picked.
                        Dim trans = Matrix3d.Scaling(1 / iScalefactor, srtPoint)
                        For Each ItemIDOBJID In acBlkTblRecSB
                            Dim LayoutEnt As Entity = acTransF.GetObject(ItemIDOBJID, OpenMode.ForWrite)
                            LayoutEnt.TransformBy(trans)
                            LayoutEnt.DowngradeOpen()
                        Next
                    End If
                    ' Records the ITEM# attribute definition and builds the bounding box of the
                    ' visible entities other than attribute definitions. xyHeight collects the
                    ' minimum X and Y, and xyWidth collects the maximum X and Y. The first entity
                    ' seeds both arrays through flag.
                    Dim flag As Boolean = True
                    For Each ItemIDOBJID In acBlkTblRecSB
                        Dim LayoutEnt As Entity = acTransF.GetObject(ItemIDOBJID, OpenMode.ForRead)
                        If TypeOf (LayoutEnt) Is AttributeDefinition Then
                            Dim Lyoutatt As AttributeDefinition = LayoutEnt
                            If Lyoutatt.Tag = "ITEM#" Then
                                ItemIDattrID = Lyoutatt.ObjectId

                            End If
                        ElseIf LayoutEnt.Visible Then
                            Dim lyoutext As Extents3d = LayoutEnt.GeometricExtents
                            If flag Then
                                xyHeight(0) = lyoutext.MinPoint.X
                                xyHeight(1) = lyoutext.MinPoint.Y
                                xyWidth(0) = lyoutext.MaxPoint.X
                                xyWidth(1) = lyoutext.MaxPoint.Y
                                flag = False
                            Else
                                If lyoutext.MinPoint.X <= xyHeight(0) Then
                                    xyHeight(0) = lyoutext.MinPoint.X
                                End If
                                If lyoutext.MinPoint.Y <= xyHeight(1) Then
                                    xyHeight(1) = lyoutext.MinPoint.Y
                                End If
                                If lyoutext.MaxPoint.X >= xyWidth(0) Then
                                    xyWidth(0) = lyoutext.MaxPoint.X
                                End If
                                If lyoutext.MaxPoint.Y >= xyWidth(1) Then
                                    xyWidth(1) = lyoutext.MaxPoint.Y
                                End If
                            End If
                        End If
                    Next
                    If ItemIDattrID.IsNull Then
                        ' The ItemID drawing is inserted at the bottom-right corner of the box,
                        ' that is at maximum X and minimum Y.
                        Dim inspoint As Point3d = New Point3d(xyWidth(0), xyHeight(1), 0.0)
                        Dim i As Boolean = InsertItemID(acTransF, acDocF, inspoint)

                        If i Then
                            For Each ItemIDOBJID In acBlkTblRecSB
                                Dim LayoutEnt As Entity = acTransF.GetObject(ItemIDOBJID, OpenMode.ForRead)
                                If TypeOf (LayoutEnt) Is AttributeDefinition Then
                                    Dim Lyoutatt As AttributeDefinition = LayoutEnt
                                    If Lyoutatt.Tag = "ITEM#" Then
                                        ItemIDattrID = Lyoutatt.ObjectId
                                        Lyoutatt.UpgradeOpen()
                                        ' Moves the definition so its extents' lower-left corner
                                        ' sits one text height right of and above that corner. For
                                        ' example, with max X 50, min Y 10 and height 2.5 it lands
                                        ' at (52.5, 12.5).
                                        Lyoutatt.TransformBy(Matrix3d.Displacement(Lyoutatt.GeometricExtents.MinPoint.GetVectorTo(New Point3d(xyWidth(0) + Lyoutatt.Height, xyHeight(1) + Lyoutatt.Height, 0.0))))
                                        Lyoutatt.DowngradeOpen()
                                        Exit For
                                    End If
                                End If

                            Next
                        End If

                    End If

                    ' Nothing is saved when no ITEM# definition was found or inserted. The
                    ' return value becomes True only when the drawing was saved and the
                    ' temporary transaction commits.
                    If Not ItemIDattrID.IsNull Then
                        ' The saved file keeps the ITEM# definition. Its erasure below happens
                        ' only in the temporary document, which is discarded.
                        acDocF.Database.SaveAs(strDWGPath, DwgVersion.Current)

                        If checkbasepoint = False Then

                            Dim oSymbolEnt As Entity = acTransF.GetObject(ItemIDattrID, OpenMode.ForWrite)

                            oSymbolEnt.Erase()

                            Dim xpoint As System.UInt32
                            Try

                                ' The model background colour is read and set to white here, then
                                ' restored after the regeneration. A failure just leaves it
                                ' unchanged.
                                xpoint = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor
                                Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(ColorTranslator.ToOle(System.Drawing.Color.White))
                            Catch ex As System.Exception

                            End Try
                            Try
                                ChangeSymbolToNonColor(acDocF)
                                acDocF.Editor.Regen()

                                ' Sizes come from the bounding box times 3.9, rounded by CUInt.
                                ' For example, a 100 by 20 box gives 390 and 78. Because 390
                                ' exceeds 256, the height becomes 78*390/256, about 118.8, which
                                ' rounds to 119, and the width becomes 256.
                                iCount = CUInt(Math.Abs(xyWidth(0) - xyHeight(0)))
                                Dim yCount As UInteger = CUInt(Math.Abs(xyWidth(1) - xyHeight(1)))
                                iCount = CUInt(iCount * 3.9)
                                yCount = CUInt(yCount * 3.9)
                                If iCount > 256 Then
                                    yCount = CUInt(yCount * iCount / 256)
                                    iCount = 256
                                Else
                                    ' Narrow symbols get a floor of 116 for the width, and every
                                    ' symbol gets a floor of 40 for the height.
                                    If iCount < 116 Then
                                        iCount = 116
                                    End If
                                End If
                                If yCount < 40 Then
                                    yCount = 40
                                End If
                                ' HQGEOM and LINESMOOTHING are read, changed and then set back to
                                ' their read values before this block ends.
                                Dim prvHQGEOM As Object = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("HQGEOM")
                                If prvHQGEOM = 1 Then
                                    Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("HQGEOM", 0)
                                End If
                                Dim prvLINESMOOTHING As Object = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("LINESMOOTHING")
                                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("LINESMOOTHING", 0)
                                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("LINESMOOTHING", prvLINESMOOTHING)
                                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("HQGEOM", prvHQGEOM)
                            Catch ex As System.Exception

                            End Try
                            Try
                                ' Restores the original document's window, background colour and
                                ' current-document status before the temporary document is closed.
                                acDoc.Window.WindowState = Autodesk.AutoCAD.Windows.Window.State.Maximized
                                Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = xpoint
                                acDocMgr.CurrentDocument = acDoc
                            Catch ex As System.Exception

                            End Try
                        End If

                    End If

                    acTransF.Commit()

                    ' True only when an ITEM# definition existed or was inserted, which is exactly
                    ' when the drawing was saved. An exception before this line leaves it False.
                    flagReturn = Not ItemIDattrID.IsNull
                Catch ex As System.Exception
                    acTransF.Abort()

                Finally
                    oDocumentLock.Dispose()
                    acTransF.Dispose()
                End Try
                ' Closing without saving drops the erasure and other temporary edits. The DWG
                ' already written by SaveAs stays on disk. An exception here is swallowed by the
                ' outer Catch.
                acDocF.CloseAndDiscard()
            Catch ex As System.Exception

            End Try
            Return flagReturn
        End If


    End Function

    ''' <summary>
    ''' Reads ItemID.dwg from the library into a side database and inserts it as a block definition
    ''' renamed "ItemID". It places a reference at Point, then explodes it into model space and
    ''' erases it, so only the drawing's contents, including any ITEM# definition, remain. Returns
    ''' False when the file is missing or any step throws.
    ''' </summary>
    Private Function InsertItemID(ByVal acTrans As Transaction, ByVal acDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                                     ByVal Point As Autodesk.AutoCAD.Geometry.Point3d) As Boolean
        Dim oUtility As New ZalviNex2021_Utility.CUtility
        Dim sFilePath As String = oUtility.SymbolLibraryPath + "\" + "Miscellaneous Symbols\dwg\ItemID.dwg"
        If (File.Exists(sFilePath) = False) Then
            MsgBox(oResManager.GetString("ItemIDNotExistInLibrary"), MsgBoxStyle.OkOnly, msgcaption)
            Return False
        End If
        Dim acBTR As BlockTableRecord
        Dim acBref As BlockReference
        Try

            Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            acBTR = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim oObjID As New ObjectId
            ' The side database is built without a default drawing and without a document. It is
            ' disposed at End Using, after Insert has copied its contents.
            Using tmpDb As Database = New Database(False, True)
                'Read the DWG into the side database
                tmpDb.ReadDwgFile(sFilePath, System.IO.FileShare.Read, True, "")
                'Insert the DWG into the current database
                'Add the new block to the block table
                oObjID = acDoc.Database.Insert(String.Empty, tmpDb, True)
                Dim acBlkTblRec2 As BlockTableRecord
                acBlkTblRec2 = acTrans.GetObject(oObjID, OpenMode.ForWrite)
                ' The renamed definition is only disposed here, not committed. Its changes stay
                ' part of the caller's transaction.
                acBlkTblRec2.Name = "ItemID"
                acBlkTblRec2.Dispose()
            End Using
            acBref = New BlockReference(Point, oObjID)
            acBTR.AppendEntity(acBref)
            acTrans.AddNewlyCreatedDBObject(acBref, True)
            ' Exploding adds the block's contents to the owner space, which is model space here.
            ' Erasing the reference then leaves only those contents.
            acBref.ExplodeToOwnerSpace()
            acBref.Erase()
            acBTR.DowngradeOpen()
            Return True
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Switches the model background to white, zooms to extents and captures a fixed 519 by 319
    ''' preview of the given document. It saves that as a GIF, then restores the background colour.
    ''' Colour failures are ignored, but a failure to capture or save propagates to the caller.
    ''' </summary>
    Public Sub CreateImage(ByVal acTempDoc As Document, ByVal GifFilepath As String, ByVal owidth As Double, _
                           ByVal oheight As Double)
        Dim asd As Autodesk.AutoCAD.Interop.AcadApplication
        Dim xpoint As System.UInt32
        Try

            xpoint = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(ColorTranslator.ToOle(System.Drawing.Color.White))
        Catch ex As System.Exception

        End Try
        asd = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        asd.ZoomExtents()
        Dim bmp As Bitmap = acTempDoc.CapturePreviewImage(519, 319)
        ' libgdiplus (under Mono) saves to the name as given, ignoring MONO_IOMAP: the path takes the system's separator.
        bmp.Save(GifFilepath.Replace("\", IO.Path.DirectorySeparatorChar), ImageFormat.Gif)
        bmp.Dispose()
        Try
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = xpoint
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the GIF and DWG paths under the Symbols folder of the subsystem data path, creating
    ''' the folders as needed. For example, SymbolName "P1" gives ...\Symbols\gif\P1.gif and
    ''' ...\Symbols\dwg\P1.dwg.
    ''' </summary>
    Private Sub GetSymbolANDImagePath(ByVal SymbolName As String, ByRef GifFilepath As String, ByRef DwgFilepath As String)
        Dim oUtility As New ZalviNex2021_Utility.CUtility
        Dim SymbolLibraryPath As String = oUtility.SubSystemDataPath + "\Symbols"
        oUtility = Nothing

        Dim oDirInfo As String = SymbolLibraryPath

        'Check if the Customer/Viewer Folder Exists, if not create it
        If Not Directory.Exists(oDirInfo) Then
            Directory.CreateDirectory(oDirInfo)
        End If

        GifFilepath = oDirInfo + "\gif\"
        DwgFilepath = oDirInfo + "\dwg\"
        'Check if the Customer/Viewer GIF Symbol Directory Exists, if not create it
        If Not Directory.Exists(GifFilepath) Then
            Directory.CreateDirectory(GifFilepath)
        End If
        'Check if the Customer/Viewer DWG Symbol Directory Exists, if not create it
        If Not Directory.Exists(DwgFilepath) Then
            Directory.CreateDirectory(DwgFilepath)
        End If
        GifFilepath = GifFilepath & SymbolName & ".gif"
        DwgFilepath = DwgFilepath & SymbolName & ".dwg"
    End Sub
    ''' <summary>
    ''' Scales every entity of btr about basepoint when ScaleFactor is not 1, accumulating their
    ''' bounding box as it goes. It converts the box size by a factor of 3.6 and clamps the result
    ''' to 256..768. For example, a 50 unit height gives 180, which becomes 256, and a 300 unit
    ''' height gives 1080, which becomes 768.
    ''' </summary>
    Private Sub GetHeightWidth(ByVal oTrans As Transaction, ByVal btr As BlockTableRecord, ByVal _
                                        basepoint As Point3d, ByVal ScaleFactor As Double, ByRef oheight As Double, ByVal owidth As Double)
        Dim xyHeight(1) As Double
        Dim xyWidth(1) As Double
        Dim xywidth2 As Point2d
        Dim extOflyOutObject3d As Extents3d
        Dim trans As Matrix3d = Autodesk.AutoCAD.Geometry.Matrix3d.Scaling(ScaleFactor, basepoint)
        Dim flag As Boolean = True
        For Each objID In btr
            Dim ent As Entity = oTrans.GetObject(objID, OpenMode.ForWrite)
            If Not ScaleFactor.Equals(1) Then
                ent.TransformBy(trans)
            End If
            Try
                ' Entities whose extents cannot be computed are skipped silently, and the previous
                ' extents value is kept for the check below.
                extOflyOutObject3d = ent.GeometricExtents

            Catch ex As System.Exception

            End Try
            ' The default Extents3d, before any extents were read, is treated as having no
            ' extents, so it does not seed the box.
            If extOflyOutObject3d <> Nothing Then
                If flag Then
                    xyHeight(0) = extOflyOutObject3d.MinPoint.X
                    xyHeight(1) = extOflyOutObject3d.MinPoint.Y
                    xyWidth(0) = extOflyOutObject3d.MaxPoint.X
                    xyWidth(1) = extOflyOutObject3d.MaxPoint.Y
                    flag = False
                Else
                    If extOflyOutObject3d.MinPoint.X <= xyHeight(0) Then
                        xyHeight(0) = extOflyOutObject3d.MinPoint.X
                    End If
                    If extOflyOutObject3d.MinPoint.Y <= xyHeight(1) Then
                        xyHeight(1) = extOflyOutObject3d.MinPoint.Y
                    End If
                    If extOflyOutObject3d.MaxPoint.X >= xyWidth(0) Then
                        xyWidth(0) = extOflyOutObject3d.MaxPoint.X
                    End If
                    If extOflyOutObject3d.MaxPoint.Y >= xyWidth(1) Then
                        xyWidth(1) = extOflyOutObject3d.MaxPoint.Y
                    End If
                End If

            End If

        Next
        xywidth2 = New Point2d(xyHeight(0), xyHeight(1))
        Dim xyheight2 = New Point2d(xyWidth(0), xyWidth(1))
        owidth = Math.Abs(xyWidth(0) - xyHeight(0))
        oheight = Math.Abs(xyWidth(1) - xyHeight(1))

        owidth = owidth * 3.6
        If owidth < 256 Then
            owidth = 256
        ElseIf owidth > 768 Then
            owidth = 768
        End If
        oheight = oheight * 3.6
        If oheight < 256 Then
            oheight = 256
        ElseIf oheight > 768 Then
            oheight = 768
        End If
    End Sub
    ''' <summary>
    ''' Get the center point from Current database Extent
    ''' </summary>
    ''' <param name="db">Current active database</param>
    ''' <returns>Center point of database</returns>
    ''' <remarks></remarks>
    Private Function GetCenterPoint(ByVal db As Database) As Autodesk.AutoCAD.Geometry.Point3d
        ' Returns the midpoint of the database's Extmin and Extmax with Z set to 0. For example,
        ' Extmin (0,0) and Extmax (10,4) give (5,2,0).
        Dim dbExtent As Extents3d = New Extents3d(db.Extmin, db.Extmax)
        Dim dbWidth As Double = dbExtent.MaxPoint.X - dbExtent.MinPoint.X
        Dim dbHeight As Double = dbExtent.MaxPoint.Y - dbExtent.MinPoint.Y
        Return New Point3d((dbExtent.MaxPoint.X + dbExtent.MinPoint.X) * 0.5, (dbExtent.MaxPoint.Y + dbExtent.MinPoint.Y) * 0.5, 0)
    End Function
    ''' <summary>
    ''' Erases every attribute definition in the referenced block's definition, not just the one
    ''' reference, so all references to that definition in the database are affected.
    ''' CreatExternalPort calls it before the reference is exploded.
    ''' </summary>
    Private Sub DeleteDisplayText(ByVal acTrans As Transaction, ByRef BlkRef As BlockReference)

        Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(BlkRef.BlockTableRecord, OpenMode.ForWrite)

        For Each oObjID In acBlkTblRec
            Dim oAttDef As DBObject = acTrans.GetObject(oObjID, OpenMode.ForWrite)
            If TypeOf (oAttDef) Is AttributeDefinition Then
                oAttDef.Erase()
            End If

        Next
    End Sub
End Class
