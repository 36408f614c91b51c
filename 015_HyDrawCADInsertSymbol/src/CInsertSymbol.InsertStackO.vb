' Copies everything in the model space of a drawing file into the active drawing's model space,
' moved so the source drawing's base point lands on a picked or preset point and scaled down for
' metric drawings, then re-links the copied symbols' balloons and connection-line display texts to
' the new copies. The constructor binds the instance to the active document, its transaction
' manager and a ResManager, and InsertStack_O depends on all three. The remaining helpers do four
' jobs: they read display visibility flags from an XML settings file, rewrite EnvelopeData xdata
' on port block references, assign accessory item IDs with numeric or letter suffixes, and clear
' or fill a temporary drawing folder beside the application.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class CInsertSymbol
    Private mvarAskInsertionPoint As Boolean = True
    Private mvarInsertAfterBuildSymbol As Boolean = False
    Private mvarIsSubSystem As Boolean = False
    Private mvrItemID As String = String.Empty
    Private mvrAssemblyID As String = String.Empty

    Private CommandStatus As Boolean = False
    Private oUtility As New HyDrawCAD2021_Utility.CUtility
    Private AttDefAdded As Boolean = False
    Public angleR As Double = 0
    Public flipVert As Boolean = False
    Public flipHorz As Boolean = False

    ''' <summary>
    ''' Resets the insertion point to the origin, the symbol size to zero, every scale axis to 1 and
    ''' bounding-box calculation to off. The constructor runs this before it captures the document.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarInsertPointX = 0
        mvarInsertPointY = 0
        mvarInsertPointZ = 0
        mvarSymbolWidth = 0
        mvarSymbolHeight = 0
        mvarScaleX = 1
        mvarScaleY = 1
        mvarScaleZ = 1
        mvarCalculateBoundingBox = False
    End Sub
    ''' <summary>
    ''' Needs an active MDI document. The document and its transaction manager are captured once
    ''' here, so the instance keeps working on that document even if the user later switches to
    ''' another one.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
        oDocument = Application.DocumentManager.MdiActiveDocument
        oTransactionManager = oDocument.Database.TransactionManager
        oResManager = New RenneRo.ResManager
    End Sub
#Region "InsertStack_O"
    Public Function InsertStack_O(ByVal drawingPath As String) As Boolean
        Dim oLock As DocumentLock = Nothing
        Dim oEditor As Editor = oDocument.Editor
        Dim oUtil As New HyDrawCAD2021_Utility.CUtility
        ' A missing file returns the function's default of False, and the drawing is left
        ' untouched.
        If File.Exists(drawingPath) = False Then
            Dim strMessage As String = oResManager.GetString("DrawingFileNotExistOrUsingAHyDrawEvalVersion.")
            Exit Function
        End If
        Dim oSettings As HyDrawCAD2021_Utility.Settings
        oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)
        ' Metric drawings use 1/25.4 rounded to six places, which is 0.03937, so a 100-unit line
        ' in the source becomes 3.937 units long. Other unit settings keep a factor of 1.
        If oSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
            ScaleFactor = Math.Round(0.03937007874015748, 6)
        Else
            ScaleFactor = 1
        End If
        ' The database is created empty and with no document attached, which ReadDwgFile needs
        ' before it can load the file.
        Dim oSourceDb As New Database(False, True)
        Dim oCADDatabase As Database = oDocument.Database
        Dim oTrans As Transaction = oCADDatabase.TransactionManager.StartTransaction()
        Try


            ' ProtectedAutoWrite locks the document for writing even when the call comes from
            ' outside a command. The lock is released in the outer Finally.
            oLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Dim oBT As BlockTable = DirectCast(oTrans.GetObject(oCADDatabase.BlockTableId,
                                                         OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord = DirectCast(oTrans.GetObject(oBT(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' A fresh GUID gives the preview a block name that cannot clash with an existing one.
            mvarInsertedBlockName = Guid.NewGuid.ToString
            oSourceDb.ReadDwgFile(drawingPath, FileShare.Read, True, "")
            ' The source drawing's base point is saved here; the displacement below moves this
            ' point onto the insertion point.
            Dim ObjInsertPoint As Point3d = oSourceDb.Insbase
            ' Builds a block definition in the active drawing from the source model space. It
            ' exists only to drive the preview and is erased further down whether or not a point
            ' is picked.
            Dim oInsertedBlockID As ObjectId = oCADDatabase.Insert(String.Empty, oSourceDb, True)
            Dim ObjectIDColl As New ObjectIdCollection

            ' A separate transaction on the source database reads the IDs of every model space
            ' entity, whatever its type; these source IDs are what gets cloned.
            Dim mTrans As Transaction = oSourceDb.TransactionManager.StartTransaction
            Dim mBt As BlockTable = mTrans.GetObject(oSourceDb.BlockTableId, OpenMode.ForRead)
            Dim mBtr As BlockTableRecord = mTrans.GetObject(mBt(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            Dim msBtrEntEnum As BlockTableRecordEnumerator = mBtr.GetEnumerator
            Try
                Dim oEnty As Entity
                Dim lSymbolProp As New SymbolProperty(oDocument)
                Dim lConnProp As New HyDrawCAD_Connections.ConnectionProperties(oDocument)
                While (msBtrEntEnum.MoveNext())
                    oEnty = mTrans.GetObject(msBtrEntEnum.Current, OpenMode.ForRead)
                    ObjectIDColl.Add(oEnty.ObjectId)
                End While

                ' Set to True when DoGetPoint returns False. Then nothing is cloned, but the
                ' preview block is still erased and both transactions commit, so the function
                ' still returns True.
                Dim IsInsertionPointPick As Boolean = False
                Dim oInsPt As New Point3d
                If AskInsertionPoint Then
                    Dim oSymbolPreview As New SymbolPreview(mvarInsertedBlockName, ScaleFactor, False, False, False, False)
                    If oSymbolPreview.DoGetPoint(oInsertedBlockID) = False Then
                        IsInsertionPointPick = True
                    End If
                    oInsPt = oSymbolPreview.InSertionPoint
                    oSymbolPreview = Nothing
                Else
                    ' Without a prompt, the preset X and Y are used and Z is always 0.
                    oInsPt = New Point3d(InsertPointX, InsertPointY, 0)
                End If

                ' The preview definition is erased inside the outer transaction, so an abort later
                ' restores it.
                Dim mBlkRec As BlockTableRecord = DirectCast(oTrans.GetObject(oInsertedBlockID, OpenMode.ForWrite), BlockTableRecord)
                mBlkRec.Erase()
                mBlkRec.DowngradeOpen()
                mBlkRec = Nothing
                If IsInsertionPointPick = False Then
                    Dim IDMap As New IdMapping
                    ' Clones the source entities into the active model space. IDMap pairs each
                    ' source ID (Key) with its copy (Value). Ignore keeps any existing symbol
                    ' table record with the same name instead of overwriting it.
                    oCADDatabase.WblockCloneObjects(ObjectIDColl, acBlkTblRec.ObjectId, IDMap, DuplicateRecordCloning.Ignore, False)
                    Dim oSymbolMapping As New IdMapping
                    Dim oConnLineMapping As New IdMapping
                    Dim oConnLineTextMapping As New IdMapping
                    ' Translation runs first, then scaling about the insertion point. Example:
                    ' base (0,0,0), pick (10,5,0), metric: a source point (100,0) moves to (110,5)
                    ' and then scales to (13.937,5).
                    Dim mTranslationMatrix As Matrix3d = Matrix3d.Displacement(ObjInsertPoint.GetVectorTo(oInsPt))
                    Dim mScalingMatrix As Matrix3d = Matrix3d.Scaling(ScaleFactor, oInsPt)
                    For Each stckID As ObjectId In ObjectIDColl
                        Dim nID As ObjectId = IDMap(stckID).Value
                        Dim oEnt As Entity = oTrans.GetObject(nID, OpenMode.ForWrite)
                        ' The first test that matches wins, so an entity goes into at most one
                        ' mapping. Entities that match no test are still transformed.
                        If lSymbolProp.IsValidSymbol(oEnt) Then
                            oSymbolMapping.Add(IDMap(stckID))
                        ElseIf lConnProp.IsValidConnectionLine(oEnt) Then
                            oConnLineMapping.Add(IDMap(stckID))
                        ElseIf lConnProp.IsValidConnectionDisplayText(oEnt) Then
                            oConnLineTextMapping.Add(IDMap(stckID))
                        End If
                        oEnt.TransformBy(mTranslationMatrix)
                        oEnt.TransformBy(mScalingMatrix)
                        oEnt.DowngradeOpen()
                        oEnt.Dispose()
                    Next
                    ' Balloons are found by the symbol's source handle, and their xdata is pointed
                    ' at the copy's handle, so they follow the new symbol.
                    For Each oComp As IdPair In oSymbolMapping
                        Dim SymbolBalloonIds As ObjectIdCollection = lSymbolProp.GetSymbolBalloonIDs(oTrans, oComp.Key.Handle)
                        For Each oTmpID As ObjectId In SymbolBalloonIds
                            lSymbolProp.ChangeXdataToBalloon(oTmpID, oComp.Value.Handle)
                        Next
                    Next
                    ' Both mappings are passed together so each copied connection line can be
                    ' matched to the copy of its display text.
                    lConnProp.ChangeDisplayTextHandleOfConnectionLines(oConnLineMapping, oConnLineTextMapping)
                    oSettings = Nothing
                End If
                mTrans.Commit()
            Catch ex As System.Exception
                mTrans.Abort()
                Throw
            Finally
                mTrans.Dispose()
            End Try
            oTrans.Commit()
            ' True means the copy steps and the outer transaction completed. An exception in the
            ' copy steps is passed on to the outer block, which returns False.
            InsertStack_O = True
        Catch ex As System.Exception
            ' Aborting the outer transaction removes the cloned entities and restores the preview
            ' block, so a failure leaves the drawing as it was.
            oTrans.Abort()
            InsertStack_O = False
        Finally
            ' The lock is released first, then the outer transaction is disposed, and the source
            ' database is disposed last.
            If oLock IsNot Nothing Then oLock.Dispose()
            oTrans.Dispose()
            oSourceDb.Dispose()
        End Try
    End Function
#End Region
#Region "CheckVisiblity"
    ''' <summary>
    ''' Reads the display settings XML on every call. When type is True it searches Properties(1),
    ''' otherwise Properties(0), and returns the CheckStatus of the first entry whose InternalName
    ''' matches. It returns False when the file is missing or unreadable, when the list is absent,
    ''' or when nothing matches.
    ''' </summary>
    Private Function CheckVisiblity(ByVal intrnlName As String, ByVal type As Boolean) As Boolean
        Dim mDispSetting As New HyDrawCAD_Settings.DisplaySettings
        Try
            Dim mXMLSerializer As New Xml.Serialization.XmlSerializer(GetType(HyDrawCAD_Settings.DisplaySettings))
            Dim FileName As String = oUtility.DispSettingsFile
            Dim xmlStRW As System.IO.StreamReader = Nothing
            xmlStRW = New StreamReader(FileName)
            Try
                mDispSetting = mXMLSerializer.Deserialize(xmlStRW)
            Finally
                xmlStRW.Close()
            End Try
            If IsNothing(mDispSetting.Properties) = False Then
                Dim oBlkParameter() As HyDrawCAD_Settings.oProperty
                Dim oAttParameter() As HyDrawCAD_Settings.oProperty
                ' If Properties has only one entry, reading index 1 throws and the error is
                ' swallowed: oBlkParameter is already set but oAttParameter stays Nothing, so a
                ' lookup with type True returns False.
                Try
                    oBlkParameter = mDispSetting.Properties(0).DisplayProperty
                    oAttParameter = mDispSetting.Properties(1).DisplayProperty
                Catch ex As Exception
                End Try
                If type Then
                    If IsNothing(oAttParameter) = False Then
                        For i As Integer = 0 To oAttParameter.Length - 1
                            If oAttParameter(i).InternalName = intrnlName Then
                                CheckVisiblity = oAttParameter(i).CheckStatus
                                Exit Function
                            End If
                        Next
                    End If
                Else
                    If IsNothing(oBlkParameter) = False Then
                        For i As Integer = 0 To oBlkParameter.Length - 1
                            If oBlkParameter(i).InternalName = intrnlName Then
                                CheckVisiblity = oBlkParameter(i).CheckStatus
                                Exit Function
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function
#End Region
    ''' <summary>
    ''' For each port, reads its EnvelopeData xdata and rewrites it through UpdateEnvInfoInPort.
    ''' When the xdata holds several values of one type, the last one wins. The envelope ID is used
    ''' as a key into EnvelopeIDMapping, so the keys must be in the same string form that
    ''' UpdateEnvInfoInPort writes.
    ''' </summary>
    Private Sub UpdatePortInformation(ByVal oTrans As Transaction,
                                      ByVal acDoc As Document,
                                       ByVal EnvelopeIDMapping As Dictionary(Of String, ObjectId),
                                        ByVal PortIdMapping As Dictionary(Of String, ObjectId))
        ' These values are declared outside the loop and reset for each port, so a port without
        ' EnvelopeData xdata gets the default values.
        Dim EnvelopeId As String = String.Empty
        Dim EnvelopePosition As Integer = 0
        Dim PortAlignment As Boolean
        For i As Integer = 0 To PortIdMapping.Count - 1
            EnvelopeId = String.Empty
            EnvelopePosition = 0
            PortAlignment = False
            Dim oPortID As ObjectId = PortIdMapping.Values(i)
            Dim oPort As BlockReference = oTrans.GetObject(oPortID, OpenMode.ForRead)
            Dim outBuffer As ResultBuffer = oPort.GetXDataForApplication("EnvelopeData")
            If (Not outBuffer Is Nothing) Then
                Dim buff As TypedValue
                For Each buff In outBuffer
                    If (buff.TypeCode = DxfCode.ExtendedDataAsciiString) Then
                        EnvelopeId = buff.Value.ToString
                    End If
                    If (buff.TypeCode = DxfCode.ExtendedDataReal) Then
                        ' The real value is converted to Integer with VB rounding to even, so 2.5
                        ' becomes 2 and 3.5 becomes 4.
                        EnvelopePosition = buff.Value
                    End If
                    If (buff.TypeCode = DxfCode.ExtendedDataDist) Then
                        ' The distance value converts to Boolean, so any nonzero value gives True.
                        PortAlignment = buff.Value
                    End If
                Next
            End If
            ' Each port is linked to the envelope named in its xdata, or to the first envelope in
            ' the mapping when that one is not found; an empty mapping fails here.
            Dim oEnvID As ObjectId = EnvelopeIDMapping.Values(0)
            If EnvelopeIDMapping.ContainsKey(EnvelopeId) Then oEnvID = EnvelopeIDMapping(EnvelopeId)
            ' The Integer position is passed into a String parameter, and the callee converts it
            ' back to Double.
            UpdateEnvInfoInPort(acDoc, oPort, oEnvID,
                        EnvelopePosition, PortAlignment)
        Next
    End Sub
    ''' <summary>
    ''' Replaces the port's EnvelopeData xdata with the envelope handle, the position and the
    ''' alignment. It runs in its own transaction on the document's database; failures are aborted
    ''' without being reported, and the screen is refreshed either way.
    ''' </summary>
    Private Sub UpdateEnvInfoInPort(ByVal acDoc As Document, ByVal SymbolBlockRef As BlockReference, ByVal oEnvelopeID As ObjectId, ByVal Positon As String, ByVal PortAlignment As Boolean)
        Dim mDB As Database
        Dim mTrans As Transaction
        Dim regTable As RegAppTable
        Dim tmpResBuff As ResultBuffer
        Dim regAppTabRec As RegAppTableRecord
        mDB = acDoc.Database
        mTrans = mDB.TransactionManager.StartTransaction
        Try

            tmpResBuff = New ResultBuffer()
            tmpResBuff.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "EnvelopeData"))
            ' Handle.Value is the handle's 64-bit number, so the text is decimal: a handle shown
            ' as 1A is stored as "26".
            tmpResBuff.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oEnvelopeID.Handle.Value.ToString))
            tmpResBuff.Add(New TypedValue(DxfCode.ExtendedDataReal, Convert.ToDouble(Positon)))
            tmpResBuff.Add(New TypedValue(DxfCode.ExtendedDataDist, PortAlignment))
            ' The application name must be registered before xdata under it can be assigned, so it
            ' is added here if missing.
            regTable = mDB.RegAppTableId.GetObject(OpenMode.ForWrite)
            If regTable.Has(tmpResBuff.AsArray()(0).Value) = False Then
                regAppTabRec = New RegAppTableRecord()
                regAppTabRec.Name = tmpResBuff.AsArray()(0).Value
                regTable.Add(regAppTabRec)
                mTrans.AddNewlyCreatedDBObject(regAppTabRec, True)
            End If
            SymbolBlockRef.UpgradeOpen()
            ' Assigning XData replaces only the EnvelopeData group on the port; the UpgradeOpen
            ' above makes the write possible on a reference opened for read.
            SymbolBlockRef.XData = tmpResBuff
            mTrans.Commit()
        Catch ex As System.Exception
            mTrans.Abort()
        Finally
            mTrans.Dispose()
            acDoc.Editor.UpdateScreen()
        End Try
    End Sub
    ''' <summary>
    ''' Gives every accessory of a symbol an item ID in one of three ways: a component-code ID, the
    ''' next global ID, or the symbol's own ID plus a suffix. Item ID text and balloons are drawn
    ''' only when DisplayAccessoryItemID is set.
    ''' </summary>
    Private Sub AssignAccessoryItemID(ByVal acTrans As Transaction, ByVal oEntity As Entity, ByVal drgSetting As HyDrawCAD2021_Utility.Settings, ByVal oSymbolProp As SymbolProperty)
        Dim mAccessories As HyDrawSystem.Accessories
        Try
            mAccessories = oSymbolProp.ReadAccessory(oEntity)
            If mAccessories.Count > 0 Then
                If drgSetting.DisplayAccessoryItemIDAsPerComponent = False Then
                    For i As Integer = 0 To mAccessories.Count - 1
                        If drgSetting.GroupByComponentCode Then
                            Dim ComponentCode As String = mAccessories(i).ComponentCode
                            ' The ID is the component code followed by the next sub-code for that
                            ' type and code. The last used sub-code is recorded only when the ID
                            ' is displayed.
                            Dim SubItemCode As String = HyDrawCAD2021_Utility.CUtility.GetNewItemIDComponentCode(oDocument, mAccessories(i).ComponentType, ComponentCode)
                            mAccessories(i).ItemID.Value = String.Concat(ComponentCode, SubItemCode)
                            If drgSetting.DisplayAccessoryItemID Then
                                oSymbolProp.AddAccessoryItemIDText(oEntity.Id, i, ComponentCode & SubItemCode, drgSetting.ItemIDTextSize, True)
                                oSymbolProp.DrawAccssryBalloon(acTrans, oEntity, mAccessories(i).NameID, drgSetting.AccessoryBalloonType)
                                HyDrawCAD2021_Utility.CUtility.SaveLastComponentCodeItemIDUsed(oDocument, mAccessories(i).ComponentType, ComponentCode, SubItemCode)
                            End If
                        Else
                            ' Each accessory takes the next drawing-wide item ID. As above, it is
                            ' saved as the last used ID only when displayed.
                            Dim ItemID As String = HyDrawCAD2021_Utility.CUtility.GetNewItemID(oDocument)
                            mAccessories(i).ItemID.Value = ItemID
                            If drgSetting.DisplayAccessoryItemID Then
                                oSymbolProp.AddAccessoryItemIDText(oEntity.Id, i, ItemID, drgSetting.ItemIDTextSize, True)
                                oSymbolProp.DrawAccssryBalloon(acTrans, oEntity, mAccessories(i).NameID, drgSetting.AccessoryBalloonType)
                                HyDrawCAD2021_Utility.CUtility.SaveLastItemIDUsed(ItemID, oDocument)
                            End If
                        End If
                    Next
                Else
                    ' Example for a symbol ID "P12": numeric with a dash gives "P12-1", "P12-2";
                    ' alphabetic with a dot gives "P12.A"; alphabetic with neither separator gives
                    ' "P12A"; kNone gives "P12" to every accessory.
                    Dim symbolItemID As String = oSymbolProp.GetItemID(oEntity.Id)
                    For i As Integer = 0 To mAccessories.Count - 1
                        Dim acceItemID As String = String.Empty
                        If drgSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
                            If drgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                                acceItemID = symbolItemID & "-" & (i + 1)
                            ElseIf drgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                                acceItemID = symbolItemID & "." & (i + 1)
                            End If
                        ElseIf drgSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kAlphabetic Then
                            If drgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                                acceItemID = symbolItemID & "-" & GetSuffixChar(i + 1)
                            ElseIf drgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                                acceItemID = symbolItemID & "." & GetSuffixChar(i + 1)
                            Else
                                acceItemID = symbolItemID & GetSuffixChar(i + 1)
                            End If
                        ElseIf drgSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNone Then
                            acceItemID = symbolItemID
                        End If
                        mAccessories(i).ItemID.Value = acceItemID.Trim()
                        If drgSetting.DisplayAccessoryItemID Then
                            oSymbolProp.AddAccessoryItemIDText(oEntity.Id, i, acceItemID.Trim(), drgSetting.ItemIDTextSize, True)
                            oSymbolProp.DrawAccssryBalloon(acTrans, oEntity, mAccessories(i).NameID, drgSetting.AccessoryBalloonType)
                        End If
                    Next
                End If
                ' Accessories are saved only if the whole loop finishes; any exception is
                ' passed to the caller and nothing is stored.
                oSymbolProp.SaveAccessories(oEntity, mAccessories)
            End If
        Catch ex As Exception
            Throw
        End Try
        oSymbolProp = Nothing
        drgSetting = Nothing
    End Sub
    ''' <summary>
    ''' Maps 1 to 26 onto the letters A to Z. Larger values put an "A" in front and recurse, so 27
    ''' gives "AA", 52 gives "AZ" and 53 gives "AAA". The only caller passes i + 1, which is at
    ''' least 1.
    ''' </summary>
    Private Function GetSuffixChar(ByVal Index As Integer) As String
        If Index <= 26 Then
            Return Chr(64 + Index).ToString()
        Else
            Return "A" & GetSuffixChar(Index - 26)
        End If
    End Function
    ''' <summary>
    ''' Deletes DrawingTempFolder under the application folder, with its contents, and creates it
    ''' again empty. It returns True whenever it finishes; any IO failure is thrown to the caller.
    ''' </summary>
    Private Function ClearDrawingTempDir() As Boolean
        Dim SystemFolder As String = My.Application.Info.DirectoryPath
        SystemFolder = oUtility.UnqualifyPath(SystemFolder)
        Dim TempDrawingDir As String = SystemFolder & "\DrawingTempFolder"
        If System.IO.Directory.Exists(TempDrawingDir) Then
            System.IO.Directory.Delete(TempDrawingDir, True)
        End If
        System.IO.Directory.CreateDirectory(TempDrawingDir)
        Return True
    End Function
    ''' <summary>
    ''' Copies the drawing into DrawingTempFolder as DrawingName.dwg, overwriting any file of that
    ''' name. TempDrawingFilePath is set before the copy, so it holds the target path even if the
    ''' copy throws. The folder must already exist, for example after ClearDrawingTempDir.
    ''' </summary>
    Private Function CopyDrawingToTempDir(ByVal DrawingFilePath As String, ByVal DrawingName As String, ByRef TempDrawingFilePath As String) As Boolean
        Dim SystemFolder As String = My.Application.Info.DirectoryPath
        SystemFolder = oUtility.UnqualifyPath(SystemFolder)
        Dim TempDrawingDir As String = SystemFolder & "\DrawingTempFolder"
        TempDrawingFilePath = TempDrawingDir & "\" & DrawingName & ".dwg"
        System.IO.File.Copy(DrawingFilePath, TempDrawingFilePath, True)
        Return True
    End Function
End Class
