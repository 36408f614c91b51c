Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.CodeDom
Imports Microsoft.VisualBasic
Imports System.Text
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class CInsertSymbol

    ''' <summary>
    ''' Attribute tags are upper-cased before comparison, so this constant must stay upper case.
    ''' </summary>
    Private Const ItemIDTag As String = "ITEM#"


    '27.06.2021_15: OPEN FUNCTION: WHEN EXPLODE THE SYMBOL/SUBSYSTEM ITEM# XATTRIBUTE IN SOLENOID FUNCTION TEXT 
    'MUST NOT BE COPIED TO DRAWING, ONLY TRUE SOLENOID NAME MUST COPIED
    Private Function InsertExplodedSymbolIntoDrawing(ByRef SymbolID As ObjectId, ByRef strMsg As String, ByVal IsSymbol As Boolean) As Boolean
        ' Returns True once the symbol file is found and processed. Returns False with
        ' IsInsertCancelled set when the user cancels the point pick, and with strMsg set when a
        ' name, the folder or the file is missing.
        Dim ed As EditorInput.Editor = MInsertSymbol.oDocument.Editor
        Dim oSymbolDocFullPath As String
        Dim ExplodedCompObjidCol As ObjectIdCollection
        Dim ScalOb As ObjectId
        Dim InsertionPoint As Geometry.Point3d
        Dim oSettings As HyDrawCAD2021_Utility.Settings
        Dim eScal_Unit As HyDrawCAD2021_Utility.Settings.EnumUnitType
        Dim bIsExisted As Boolean
        Dim oNewDb As Database

        ' Checks run in order and only the first failure is reported in strMsg.
        If Trim(mvarDataLibrary) = "" Then
            strMsg = oResManager.GetString("DataLibraryNameNotBeEmpty")
        ElseIf Trim(mvarDrawingName) = "" Then
            strMsg = oResManager.GetString("DrawingNameNotBeEmpty")
        ElseIf Trim(mvarDrawingFolderPath) = "" Then
            strMsg = oResManager.GetString("DrawingFolderNotExist")
        Else


            mvarDrawingFolderPath = oUtility.UnqualifyPath(mvarDrawingFolderPath)
            oSymbolDocFullPath = mvarDrawingFolderPath & "\" & mvarDrawingName
            If oUtility.IsFileExist(oSymbolDocFullPath) = False Then
                strMsg = oResManager.GetString("DrawingFileNotExistOrUsingDemoVersion")
            Else
                oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(MInsertSymbol.oDocument)
                ' Reset on every call so a scale from an earlier insert is never reused. For a
                ' plain symbol the file unit is not read here: an inch drawing always gets
                ' 1/25.4, otherwise 1.
                ScaleFactor = 1
                If Me.IsSubSystem = False Then
                    'Kiem tra current Unit cua Drawing ma ta insert symbol/subsystem vao
                    'Neu current Unit la Inch, ta tim Scale factor de convert milimetters --> Inch
                    If oSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
                        ' Rounded to 6 places: 1/25.4 = 0.03937007... becomes 0.03937.
                        ScaleFactor = Math.Round((1 / 25.4), 6)
                    End If
                End If


                eScal_Unit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric
                Dim oCurrentDB As Database = MInsertSymbol.oDocument.Database
                bIsExisted = False

                ' Checked before the model space scan, because the scan drops ITEM# attribute
                ' definitions only when the item is already in the drawing.
                If IsItemAlreadyExists(MInsertSymbol.oDocument) Then
                    bIsExisted = True
                End If
                Dim oIDMap As New IdMapping
                'Clones the specified Oject identities into the drawing in the same database
                'from the specified source database to a specified destination database
                ExplodedCompObjidCol = New ObjectIdCollection

                ' No default objects and no document, so the symbol file is read into an empty
                ' side database.
                oNewDb = New Database(False, True)
                Using (oNewDb)
                    ' FileShare.Read lets other users keep the library file open while it is
                    ' read.
                    oNewDb.ReadDwgFile(oSymbolDocFullPath, FileShare.Read, True, "")

                    ' Builds an anonymous block definition from the symbol file. It is used
                    ' only for the preview and is erased again below.
                    ScalOb = MInsertSymbol.oDocument.Database.Insert(String.Empty, oNewDb, True)

                    'Read the drawing unit of the symbol file
                    eScal_Unit = ReadSymbolDrawingUnit(oNewDb)
                    ' Subsystems take the file's own unit. An inch drawing with a millimetre
                    ' file gives 0.03937; a millimetre drawing with an inch file gives 25.4;
                    ' matching units keep 1.
                    If IsSubSystem = True Then
                        'kiem tra neu day la subsystem file, thi ta se lay scalfactor trong subsystem file do
                        'Neu Current Drawing thi unit la Inch ma subsystem la unit la milimetters thi scalefactor can thay doi -->1/25.4

                        'Neu Current Drawing thi unit la milimetters ma subsystem la unit la Inch thi scalefactor can thay doi -->25.4/1
                        If oSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
                            If eScal_Unit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
                                'if inserted subsystem file have Unit is milimetters, thi scale factor must be changed to 1/25.4
                                ScaleFactor = Math.Round((1 / 25.4), 6)
                            End If
                        Else
                            If eScal_Unit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
                                'if inserted subsystem file have Unit is Inch, thi scale factor must be changed to 25.4/1
                                ScaleFactor = 25.4
                            End If
                        End If
                    End If

                    Using oTrans As Transaction = oNewDb.TransactionManager.StartTransaction()
                        Dim oBlkTbl As BlockTable = oTrans.GetObject(oNewDb.BlockTableId, DatabaseServices.OpenMode.ForRead)
                        Dim acSymBlkTblRec As BlockTableRecord = oTrans.GetObject(oBlkTbl(BlockTableRecord.ModelSpace), DatabaseServices.OpenMode.ForRead)
                        Dim ent_id As BlockTableRecordEnumerator = acSymBlkTblRec.GetEnumerator
                        Dim entobj As Entity = Nothing
                        'tim den cai attribute la attribute co TAG la 'ITEM#"
                        Dim oBRTIt As BlockTableRecordEnumerator = acSymBlkTblRec.GetEnumerator
                        ' Collects every model space entity of the symbol file; the ids stay
                        ' valid only while oNewDb is open, so the clone below must stay inside
                        ' this Using block.
                        Do While ent_id.MoveNext
                            'Begin 20-12-2021
                            Dim DontAddItem As Boolean = False
                            entobj = oTrans.GetObject(ent_id.Current, DatabaseServices.OpenMode.ForRead)
                            If TypeOf (entobj) Is AttributeDefinition Then
                                Dim oAttDef As AttributeDefinition = entobj
                                If oAttDef.Tag.ToUpperInvariant = ItemIDTag Then
                                    If bIsExisted = True Then
                                        DontAddItem = True
                                    End If
                                End If
                            End If
                            If DontAddItem = False Then
                                ExplodedCompObjidCol.Add(entobj.ObjectId)
                            End If
                            'End 20-12-2021
                        Loop

                        oTrans.Commit()

                        '12.07.2021_83: OPEN FUNCTION: USE ONLY ONE OBJECTID COLLECTION TO UPDATE NEW HANDLE, CAUSE: FUNCTION 
                        'WILL HAVE SOME SPECIAL CHAR IN SOLENOID FUNCTION NUMBER
                        'If only draw the exploded component in model space only
                        InsertionPoint = oNewDb.Insbase
                        Dim bUserCancel As Boolean = False
                        Dim tempPoint As Autodesk.AutoCAD.Geometry.Point3d = Nothing
                        ' A false DoGetPoint marks a cancel. tempPoint is still read but only
                        ' used when not cancelled.
                        If AskInsertionPoint = True Then
                            Dim tmpSymbolPreview As SymbolPreview = Nothing
                            tmpSymbolPreview = New SymbolPreview(mvarInsertedBlockName, Me.ScaleFactor, False, True, False, False)
                            If tmpSymbolPreview.DoGetPoint(ScalOb) = False Then
                                bUserCancel = True
                            End If
                            tempPoint = tmpSymbolPreview.InSertionPoint
                            tmpSymbolPreview = Nothing
                        Else '// Pick up the insertion point coordinates from the UI
                            ' Z is always 0 for coordinates typed into the UI.
                            tempPoint = New Autodesk.AutoCAD.Geometry.Point3d(InsertPointX, InsertPointY, 0)
                        End If
                        IsInsertCancelled = bUserCancel


                        ' The document database is written below, so the document must be
                        ' locked for the whole transaction.
                        Using doclock As DocumentLock = MInsertSymbol.oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                            'Updates the ObjectID of each cloned object in the drawing, replacing it with the ObjectID from the module drawing.
                            Using newTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = MInsertSymbol.oDocument.Database.TransactionManager.StartTransaction
                                Dim acBlkTbl As BlockTable = newTrans.GetObject(MInsertSymbol.oDocument.Database.BlockTableId, DatabaseServices.OpenMode.ForRead)
                                Dim acBlkTblRec As BlockTableRecord = newTrans.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), DatabaseServices.OpenMode.ForWrite)

                                Dim insertedBlockref As BlockTableRecord = newTrans.GetObject(ScalOb, DatabaseServices.OpenMode.ForWrite)
                                ' Erased whether or not the user cancelled, so a cancelled
                                ' insert leaves no block definition behind.
                                insertedBlockref.Erase()
                                insertedBlockref.DowngradeOpen()
                                insertedBlockref = Nothing

                                If bUserCancel = False Then
                                    'Add the cloned objects to the document model space, update Object References to cloned objects and update accordingly

                                    'Begin 20-12-2020
                                    'Bat dau tu AutoCAD 2021, khi clone symbolcomponent (text, dbcircle, nguyen component) vao drawing, ta se copy?? and audit
                                    'ca xdata cua symbolcomponent.
                                    'Voi cu phap wblockcloneobjects (copy both xdata??) thi ta da copy duoc ca xdata cua symbolcomponent vao model space
                                    'Khac voi autoCAD 2012-2020, chi copy objects, con viec copy symbolcomponent xdata xuong drawing duoc thuc hien o depcat
                                    oCurrentDB.WblockCloneObjects(ExplodedCompObjidCol, acBlkTblRec.ObjectId, oIDMap, DuplicateRecordCloning.Ignore, False)


                                    Dim ResIDCol As New ObjectIdCollection
                                    ' Only ids present in the mapping are kept, in the order
                                    ' of ExplodedCompObjidCol.
                                    For Each SourceObjID As ObjectId In ExplodedCompObjidCol
                                        If oIDMap.Contains(SourceObjID) Then
                                            ResIDCol.Add(oIDMap(SourceObjID).Value)
                                        End If
                                    Next

                                    'XU LY VAN DE UPDATE SOLENOID NAME TRONG FUNCTION??
                                    'DO FUNCTION TEXT DUOC CLONE VAO DRAWING VOI IDENTICAL SOLENOID NAME CUA SYMBOL ENTITY
                                    'NEU SOLENOID NAME TRONG FUNCTION TEXT KHONG IDENTICAL VOI SOLENOID NAME TU FUNCTION XDATA THI 
                                    'SOLENIOD SERIAL QUANTITY CUA SOLENOID NAME SE BI DEM LAM TRONG SUBSYSTEM FILE.
                                    'DO DO TA CAN CHANGE SOLENOID NAME VAP DRAWING BANG VOI SOLENOID NAME CUA FUNCTION XDATA
                                    UpdateExplodedChildEntitiesNewHAndle(ResIDCol)
                                    ' InsertionPoint is the symbol file's INSBASE; tempPoint
                                    ' is the picked or typed point.
                                    UpdateEntityMaping(newTrans, ExplodedCompObjidCol, oIDMap, InsertionPoint, tempPoint)
                                    ' Solenoid renaming and text height matching run only for
                                    ' symbols, never for subsystems.
                                    If IsSymbol = True Then
                                        ChangeSolenoidNameAndFunction(ResIDCol, MInsertSymbol.oDocument)
                                        ChangeSolenoidTextHeightAccToExistingSolenoid(acBlkTblRec, ResIDCol, newTrans)
                                    End If
                                End If

                                newTrans.Commit()
                            End Using
                        End Using
                    End Using
                End Using

                InsertExplodedSymbolIntoDrawing = Not IsInsertCancelled
            End If
        End If


    End Function


    Private Sub ChangeSolenoidNameAndFunction(ByVal ObjidCol As ObjectIdCollection, ByVal oDoc As Autodesk.AutoCAD.ApplicationServices.Document)
        ' Opened while the caller's transaction is still open, so it is nested. Its commit
        ' only lasts if the outer transaction commits too.
        Dim acTran As Autodesk.AutoCAD.DatabaseServices.Transaction = oDoc.TransactionManager.StartTransaction
        Try
            Dim SolColl As New ObjectIdCollection   'chua cac dbtext ma xdata la "SOLENOID Name", chu khong phai la "Solenoid function"
            Dim SolFuncColl As New ObjectIdCollection   'chua cac dbtext ma xdata la "SOLENOID function"
            For Each objID As ObjectId In ObjidCol
                Dim acEnt As Entity = acTran.GetObject(objID, DatabaseServices.OpenMode.ForRead)
                If TypeOf (acEnt) Is DBText Then
                    Dim dbTx As DBText = acEnt
                    Try
                        Dim acResBuff As ResultBuffer = dbTx.XData

                        If acResBuff Is Nothing = False Then
                            ' For AutoCAD xdata the first value is the registered application
                            ' name, so texts are sorted by that name alone.
                            Dim strXDataValue As String = acResBuff.AsArray(0).Value.ToString
                            If strXDataValue.ToUpperInvariant.Contains("SOLENOID") Then
                                If strXDataValue.ToUpperInvariant.Contains("FUNCTION") = True Then
                                    SolFuncColl.Add(dbTx.ObjectId)
                                Else
                                    SolColl.Add(dbTx.ObjectId)
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next

            For Each objID As ObjectId In SolColl
                Dim acDBText As DBText = acTran.GetObject(objID, DatabaseServices.OpenMode.ForRead)
                Dim acResBuff As ResultBuffer = acDBText.XData
                Dim strSolNameValue As String = acResBuff.AsArray(0).Value.ToString
                Dim acDBTextPos As Autodesk.AutoCAD.Geometry.Point3d = acDBText.Position
                ' Only digits are kept from both strings. Example: displayed text "Y15" with
                ' xdata name "SOL3" gives strDBText "15" and strSolName "3".
                Dim arrSolName() As Char = acDBText.TextString.ToCharArray
                Dim arrXDataSolName() As Char = strSolNameValue.ToCharArray
                Dim strDBText As String = ""
                Dim strSolName As String = ""
                For Each [cChar] As Char In arrSolName
                    If Char.IsDigit([cChar]) = True Then
                        strDBText = strDBText & [cChar]
                    End If
                Next

                For Each [cChar] As Char In arrXDataSolName
                    If Char.IsDigit([cChar]) = True Then
                        strSolName = strSolName & [cChar]
                    End If
                Next

                ' The first function text containing those digits is moved to the name's X and
                ' renamed, e.g. "S15Function". Its Y is kept and Z is set to 0. If the xdata
                ' name has no digits, strSolName is empty and the first function text always
                ' matches.
                For Each FuncObjID As ObjectId In SolFuncColl
                    Dim acFuncDBText As DBText = acTran.GetObject(FuncObjID, DatabaseServices.OpenMode.ForRead)
                    If acFuncDBText.TextString.Contains(strSolName) = True Then
                        If acFuncDBText.IsWriteEnabled = False Then acFuncDBText.UpgradeOpen()
                        acFuncDBText.Position = New Geometry.Point3d(acDBTextPos.X, acFuncDBText.Position.Y, 0)
                        acFuncDBText.TextString = "S" & strDBText & "Function"
                        Exit For
                    End If
                Next


            Next
            acTran.Commit()
        Catch ex As Exception
            ' Any error drops every rename made in this call.
            acTran.Abort()
        Finally
            acTran.Dispose()
        End Try

    End Sub

    'Begin 26-07-2021_100: ENHANCE: INSERTED SOLENOID NAME SHOULD HAVE SAME TEXT HEIGHT WITH EXISTING SOLENOID NAME
    Public Sub ChangeSolenoidTextHeightAccToExistingSolenoid(ByVal BlkTblRec As BlockTableRecord, ByVal NewEntities As ObjectIdCollection, ByVal acTrans As Transaction)

        Try
            Dim TextHeightSaving As Double = 0.00
            'find a solenoid name in the module with existing solenoid name

            Dim acBlkTblRecEnum As BlockTableRecordEnumerator = BlkTblRec.GetEnumerator
            While (acBlkTblRecEnum.MoveNext())
                If Not NewEntities.Contains(acBlkTblRecEnum.Current) Then
                    Dim acEnt As Entity = acTrans.GetObject(acBlkTblRecEnum.Current, DatabaseServices.OpenMode.ForRead)
                    If TypeOf (acEnt) Is DBText Then
                        Dim acDBTx As DBText = acEnt
                        'look for SOLENOID NAME in the XData
                        Dim acResBuff As ResultBuffer = acDBTx.XData
                        If Not acResBuff Is Nothing Then
                            Dim acResBuffEnum As ResultBufferEnumerator = acResBuff.GetEnumerator()
                            While acResBuffEnum.MoveNext()
                                Dim acTV As TypedValue = acResBuffEnum.Current
                                If acTV.Value.ToString.ToUpperInvariant.Contains("SOLENOID") Then
                                    TextHeightSaving = acDBTx.Height
                                    ' Leaves both loops at the first match; a later text with
                                    ' another height is not considered.
                                    GoTo ReadyToUpdate
                                End If
                            End While
                        End If
                    End If
                End If
            End While
ReadyToUpdate:
            'update the text height for all new solenoid names
            For Each acObjID As ObjectId In NewEntities
                Dim acEnt As Entity = acTrans.GetObject(acObjID, DatabaseServices.OpenMode.ForRead)
                If TypeOf (acEnt) Is DBText Then
                    Dim acDBTx As DBText = acEnt
                    'look for SOLENOID NAME in the XData
                    Dim acResBuff As ResultBuffer = acDBTx.XData
                    If Not acResBuff Is Nothing Then
                        Dim acResBuffEnum As ResultBufferEnumerator = acResBuff.GetEnumerator()
                        While acResBuffEnum.MoveNext()
                            Dim acTV As TypedValue = acResBuffEnum.Current
                            If acTV.Value.ToString.ToUpperInvariant.Contains("SOLENOID") Then
                                ' Height 0 means no existing solenoid text was found, and the
                                ' new texts keep their own height.
                                If TextHeightSaving <> 0.00 Then
                                    ' The texts are opened for read, and a text can match more
                                    ' than one xdata value, so each is upgraded only once.
                                    If acDBTx.IsWriteEnabled = False Then acDBTx.UpgradeOpen()
                                    acDBTx.Height = TextHeightSaving
                                End If
                            End If
                        End While
                    End If
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores the entity's handle from the source drawing as XData so the entity can be traced
    ''' after cloning. oEnt must already be open for write, as assigning XData needs it. Errors
    ''' are swallowed and the entity stays unchanged.
    ''' </summary>
    Public Sub TempXDataToExplodedComp(ByVal oEnt As Entity, ByVal acTrans As Transaction, ByVal onewDB As Database)

        Try
            Dim acRegAppTbl As RegAppTable = acTrans.GetObject(onewDB.RegAppTableId, DatabaseServices.OpenMode.ForWrite)
            Dim ObjHanOldDwg As Handle
            ' XData can only be attached under a registered application name, so the name is
            ' added to onewDB first.
            If acRegAppTbl.Has("TempXData") = False Then
                Dim acRegAppTblRec As New RegAppTableRecord
                acRegAppTblRec.Name = "TempXData"
                acRegAppTbl.Add(acRegAppTblRec)

                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
            End If

            Dim XDataWriteXDoc As New XDocument
            ' The handle value is written as a decimal number inside one XML element, which is
            ' short enough for a single binary chunk.
            Dim XDataWriteXElement As New XElement("DwgReadHandle", oEnt.Handle.Value)
            XDataWriteXDoc.Add(XDataWriteXElement)
            Dim strXDataWrite As String = XDataWriteXDoc.ToString

            Dim acResBuffer As New ResultBuffer()
            acResBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "TempXData"))
            Dim xEncoder As New UTF8Encoding()
            acResBuffer.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, xEncoder.GetBytes(strXDataWrite)))
            ' Replaces only the TempXData part of the entity's xdata; entries of other
            ' applications stay.
            oEnt.XData = acResBuffer

        Catch ex As Exception

        End Try

    End Sub

End Class
