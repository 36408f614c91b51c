' Inserts a symbol from an external drawing file into model space and sets it up as a tagged
' component. InsertOrificeIntoDrawing checks the library, drawing name and folder, copies the file
' into the current database as a block definition, and reads the angle and flip from a preview. It
' then creates the block reference and its attributes, attaches properties, solenoid data and
' display properties, and can assign item IDs and balloons through AssignItemID. Class fields
' carry state between these helpers: the document, resource manager, ScaleFactor, the attribute
' position dictionaries and the data interface objects, which are created and disposed within one
' call. AssignItemID reads the component type stored on the reference, so it runs only after
' AddProperties has attached the properties.
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD
Partial Public Class CInsertSymbol

    ''' <summary>
    ''' 20160926: Assign new ItemID for newly added symbol
    ''' </summary>
    ''' <param name="oEntity"></param>
    ''' <param name="SymbProp"></param>
    ''' <remarks></remarks>
    Private Sub AssignItemID(ByVal oEntity As BlockReference, ByVal SymbProp As SymbolProperty, ByVal DrgSetting As HyDrawCAD2021_Utility.Settings)
        ' IsHose records the hose check once, so that the later branches pick the hose counter,
        ' the hose prefix and the hose balloon type.
        Dim IsHose As Boolean = False
        Dim strNewItemID As String
        Dim oSetting As HyDrawCAD2021_Utility.Settings
        'Check if this is a HOSE - change item id nubering style for hose
        Dim strPrefix As String = String.Empty

        ' The numbering options come from the settings read here, while text size and balloon
        ' types come from the DrgSetting argument.
        oSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)

        ' A hose uses its own counter and HoseItemIDPrefix unless HoseItemIDSameAsComponent is
        ' set, in which case it shares the component counter.
        If SymbProp.IsHose(oEntity) Then
            IsHose = True

            If oSetting.HoseItemIDSameAsComponent = False Then
                strNewItemID = HyDrawCAD2021_Utility.CUtility.GetNewHoseID(oDocument)
                strPrefix = oSetting.HoseItemIDPrefix
            Else
                strNewItemID = HyDrawCAD2021_Utility.CUtility.GetNewItemID(oDocument)
                ' A value of "1" from the counter means nothing has been numbered yet, so the
                ' configured start value replaces it; with a start value of "100", the first
                ' component becomes "100".
                If strNewItemID = "1" Then strNewItemID = oSetting.CompItemIDStartWith
            End If
        Else
            strNewItemID = HyDrawCAD2021_Utility.CUtility.GetNewItemID(oDocument)
            If strNewItemID = "1" Then strNewItemID = oSetting.CompItemIDStartWith
        End If

        ' Any exception while saving IDs, resizing text or drawing balloons is caught and ignored,
        ' and insertion continues without it.
        Try
            ' The component type is upper-cased with the resource manager's culture; a type of
            ' "NONE" gets an empty ItemID and no counter value is saved for it.
            If SymbProp.GetComponentType(oEntity).ToUpper(oResManager.GetEnCurrentCulture) = "NONE" Then
                SymbProp.UpadateItemID(oEntity, String.Empty)
            Else
                'Save Item ID into global dictionary
                If IsHose Then
                    If oSetting.HoseItemIDSameAsComponent = False Then
                        'For hose with own set of prefix and id, mvrItemID is just holding the prefix of the hose item ID, 
                        'the actual item id for hose will be stored in strNewItemID which was retrieved just now before.
                        If mvrItemID.Trim <> String.Empty Then
                            ' The new hose number is stored against the entity's ObjectId in the
                            ' document, so the next GetNewHoseID continues from it.
                            HyDrawCAD2021_Utility.CUtility.SaveLastHoseIDUsed(oEntity.Id, strNewItemID, oDocument)
                        Else
                            HyDrawCAD2021_Utility.CUtility.SaveLastHoseIDUsed(oEntity.Id, strNewItemID, oDocument)
                        End If
                    Else
                        'For hose uses same range of ID as normal components, then the ID has been increase and been save in database above, so just store the current ID to Global Dictionary
                        If mvrItemID.Trim <> String.Empty Then
                            HyDrawCAD2021_Utility.CUtility.SaveLastItemIDUsed(oEntity.Id, strNewItemID, oDocument)
                        Else
                            HyDrawCAD2021_Utility.CUtility.SaveLastItemIDUsed(oEntity.Id, strNewItemID, oDocument)
                        End If
                    End If

                    ' strPrefix stays empty unless the hose has its own numbering, so a hose on
                    ' the shared range shows the bare number.
                    SymbProp.UpadateItemID(oEntity, strPrefix & strNewItemID)
                ElseIf SymbProp.GetComponentType(oEntity).ToUpper(oResManager.GetEnCurrentCulture) = "Port".ToUpper(oResManager.GetEnCurrentCulture) Then
                    'This is port connector symbol
                    If mvrItemID.Trim <> String.Empty Then
                        ' For a port, a non-blank mvrItemID is recorded in place of the freshly
                        ' generated number.
                        HyDrawCAD2021_Utility.CUtility.SaveLastItemIDUsed(oEntity.Id, mvrItemID, oDocument)
                    Else
                        HyDrawCAD2021_Utility.CUtility.SaveLastItemIDUsed(oEntity.Id, strNewItemID, oDocument)
                    End If
                Else
                    If mvrItemID.Trim <> String.Empty Then
                        ' Other component types take mvrItemID only when it is non-blank;
                        ' otherwise their ItemID is left unchanged here.
                        SymbProp.UpadateItemID(oEntity, mvrItemID)
                    Else
                        'Do Nothing
                    End If
                End If

            End If

            'Cater change if the Item ID has changed size to bigger/smaller
            SymbProp.ChangeItemIDTextHeight(oEntity.Id, DrgSetting.ItemIDTextSize)

            ' Balloon style is checked in this order: valid subsystem, hose, envelope, then the
            ' default, so a hose that is also a valid subsystem gets the subsystem balloon type.
            If SymbProp.IsValidSubSystem(oEntity.Id) Then
                'Draw any assoicated balloon
                SymbProp.DrawBalloon(oEntity.Id, DrgSetting.SubSystemBalloonType, False)
            ElseIf IsHose Then
                SymbProp.DrawBalloon(oEntity.Id, DrgSetting.HoseBalloonType, False)
            ElseIf SymbProp.IsEnvelope(oEntity.Id) Then
                SymbProp.DrawEnvelopeBalloon(oEntity.Id, DrgSetting.BalloonType)
            Else
                SymbProp.DrawBalloon(oEntity.Id, DrgSetting.BalloonType, False)
            End If

        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the reference already has an attribute whose tag matches PropInternalName,
    ''' ignoring case, unless that tag is the ItemID tag. It returns False for a reference with no
    ''' attributes.
    ''' </summary>
    Private Function CheckIfAttributeReferenceExist(acTrans As Transaction, oInsertedBlkRef As BlockReference, ByVal PropInternalName As String) As Boolean
        CheckIfAttributeReferenceExist = False

        ' Loop through the entities in the attribute collection 
        For Each attID As ObjectId In oInsertedBlkRef.AttributeCollection
            Dim acAttRef As AttributeReference

            acAttRef = acTrans.GetObject(attID, OpenMode.ForRead)
            If acAttRef.Tag.ToUpperInvariant = PropInternalName.ToUpperInvariant And acAttRef.Tag.ToUpperInvariant <> ItemIDTag.ToUpperInvariant Then
                'Exit sub, no need to take any further action since the attribute refernece already existing from the previous import in this drawing file
                Return True
            End If
        Next
    End Function

    Private Sub UpdateBalloonForChild(ByVal trans As Transaction, oInsertedBlkRef As BlockReference, ByVal EntitiesIDColl As ObjectIdCollection)
        Dim SymbolID As String
        Dim TagString As String
        Dim oRecord As BlockTableRecord

        Dim tmpEntity As Entity
        ' Opens the inserted reference's block definition, so the scans below walk the symbol's
        ' own entities rather than model space.
        oRecord = trans.GetObject(oInsertedBlkRef.BlockTableRecord, OpenMode.ForWrite)

        ' Nested block references are skipped in this pass, and only other entities are checked
        ' for HyDrawBalloon extended data.
        For Each oID As ObjectId In oRecord
            tmpEntity = trans.GetObject(oID, OpenMode.ForRead)

            'Get the balloon that associated with the sub-component 
            If TypeOf tmpEntity Is BlockReference Then
                Dim oChildBR As BlockReference = tmpEntity

            Else
                Dim oResult As ResultBuffer = tmpEntity.GetXDataForApplication("HyDrawBalloon")
                If Not oResult Is Nothing Then
                    For Each item As TypedValue In oResult
                        Try
                            If item.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                                ' Each binary chunk holds XML text. A missing SymbolID or Tag
                                ' element makes ElementAtOrDefault return Nothing and .Value
                                ' throw, and that exception is caught for that item only.
                                Dim input As String = ByteArrayToStr(item.Value)
                                Dim xdoc As XDocument = XDocument.Parse(input)
                                SymbolID = xdoc.Descendants("SymbolID").ElementAtOrDefault(0).Value
                                TagString = xdoc.Descendants("Tag").ElementAtOrDefault(0).Value

                            End If
                        Catch ex As System.Exception
                        End Try
                    Next
                End If
            End If

        Next

        ' This second pass reads the HyDrawBalloon data from every entity in the definition,
        ' including nested block references.
        For Each oID As ObjectId In oRecord
            Dim oBrefForTag As Entity = trans.GetObject(oID, OpenMode.ForRead)
            Dim oResult As ResultBuffer = oBrefForTag.GetXDataForApplication("HyDrawBalloon")
            If Not oResult Is Nothing Then

                For Each item As TypedValue In oResult
                    Try
                        If item.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                            Dim xdoc As XDocument = XDocument.Parse(ByteArrayToStr(item.Value))
                            SymbolID = xdoc.Descendants("SymbolID").ElementAtOrDefault(0).Value
                            TagString = xdoc.Descendants("Tag").ElementAtOrDefault(0).Value

                        End If
                    Catch ex As System.Exception
                    End Try
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when the transaction is committed. When a check fails, strMsg gets the
    ''' resource text and the function exits with the default False. SymbolID receives the new
    ''' reference's ObjectId.
    ''' </summary>
    Public Function InsertOrificeIntoDrawing(ByRef SymbolID As ObjectId, ByRef strMsg As String) As Boolean
        Dim ed As Editor = oDocument.Editor
        Dim acObjidRefBlock As ObjectId
        Dim strNewDwgFileName As String
        Dim oSetting As HyDrawCAD2021_Utility.Settings

        ' The three checks run in order, and the first blank value sets the message and stops.
        If Trim(mvarDataLibrary) = "" Then
            strMsg = oResManager.GetString("DataLibraryNameNotBeEmpty")
            Exit Function
        End If

        If Trim(mvarDrawingName) = "" Then
            strMsg = oResManager.GetString("DrawingNameNotBeEmpty")
            Exit Function
        End If

        If Trim(mvarDrawingFolderPath) = "" Then
            strMsg = oResManager.GetString("DrawingFolderNotExist")
            Exit Function
        End If

        ' The path is normalised with UnqualifyPath before the backslash and file name are
        ' appended.
        mvarDrawingFolderPath = oUtility.UnqualifyPath(mvarDrawingFolderPath)
        strNewDwgFileName = mvarDrawingFolderPath & "\" & mvarDrawingName

        If oUtility.IsFileExist(strNewDwgFileName) = False Then
            strMsg = oResManager.GetString("DrawingFileNotExistOrUsingDemoVersion")
            Exit Function
        End If

        oSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)

        ' Metric drawings scale the symbol by 1/25.4 rounded to six places (0.03937); other
        ' drawings use 1.0.
        If oSetting.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
            ScaleFactor = System.Math.Round(1 / 25.4, 6)
        Else
            ScaleFactor = 1.0
        End If

        Dim currentDb As Database = oDocument.Database
        ' The document lock wraps the whole transaction, so the database stays locked until the
        ' commit or abort finishes.
        Using acDocLock As DocumentLock = oDocument.LockDocument()
            Using acTrans As Transaction = currentDb.TransactionManager.StartTransaction()
                ' Reference the Block table for the active database 
                mvarInsertedBlockName = Guid.NewGuid.ToString()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(currentDb.BlockTableId, OpenMode.ForRead)

                ' The side database is built without default objects and without a document.
                ' Insert copies its model space into the current database as a new block
                ' definition and returns that definition's id.
                Using acNewTmpDb As New Database(False, True)
                    acNewTmpDb.ReadDwgFile(strNewDwgFileName, IO.FileShare.Read, True, Nothing)
                    acObjidRefBlock = currentDb.Insert(String.Empty, acNewTmpDb, True)
                End Using

                Dim oBtr As BlockTableRecord
                ' Model space is opened for write, and the extra arguments allow an erased object
                ' or one on a locked layer to be opened.
                oBtr = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite, True, True)
                Dim bAbortedSymbolInsertion As Boolean = False
                Dim pt As Point3d = Nothing
                Dim ang As Double = 0
                Dim isFlippedVertical As Boolean = False
                Dim isFlippedHourizontal As Boolean = False

                'Create the preview object
                Dim NewPreview As SymbolPreview = New SymbolPreview(mvarInsertedBlockName, ScaleFactor, True, False, False, False)
                Dim IsInsertingPort As Boolean
                IsInsertingPort = False
                If ComponentType.ToUpperInvariant = "PORT" Then
                    NewPreview.IsPortSymnol = True
                End If

                ' DoGetPoint returning False means the preview was cancelled; the flag later
                ' aborts the transaction.
                If NewPreview.DoGetPoint(acObjidRefBlock) = False Then
                    bAbortedSymbolInsertion = True
                End If

                pt = NewPreview.InSertionPoint
                ang = NewPreview.GetAngle
                isFlippedVertical = NewPreview.GetFlipVertical
                ' The horizontal flip comes back as a number, and any nonzero value counts as
                ' flipped.
                isFlippedHourizontal = Not (NewPreview.GetFlipHorrizontal = 0)
                NewPreview = Nothing

                '2018:InsertionPoint input from HyDrawCADComponentManagement.AutoInsertSymbol
                pt = New Point3d(InsertPointX, InsertPointY, 0)

                If bAbortedSymbolInsertion = False Then
                    ' Insert the block into the current space
                    Dim acBlkRef As BlockReference
                    Dim acBlkRefId As ObjectId

                    acBlkRef = New BlockReference(pt, acObjidRefBlock)
                    acBlkRefId = oBtr.AppendEntity(acBlkRef)
                    ' The new reference must be registered with the transaction, or it would not
                    ' be committed with it.
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    ' Scale is set before the attributes are created, so BlockTransform already
                    ' includes it and the attribute positions come out scaled.
                    acBlkRef.ScaleFactors = New Scale3d(ScaleFactor)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForWrite)

                    ' Renames the definition created by Insert to the GUID generated above.
                    acBlkTblRec.Name = mvarInsertedBlockName

                    ' Both dictionaries are rebuilt for every insertion and keyed by attribute
                    ' tag, holding each attribute's original position and whether it lay inside
                    ' the reference.
                    AttribOldLocation = New Dictionary(Of String, Point3d)
                    IsInsideDict = New Dictionary(Of String, Boolean)
                    AttDefAdded = False
                    ' Add all attribute definition into the block reference object
                    For Each id As ObjectId In acBlkTblRec
                        Dim acEnt As Entity = acTrans.GetObject(id, OpenMode.ForRead)
                        ' If it is an attribute definition
                        If TypeOf acEnt Is AttributeDefinition Then
                            AttDefAdded = True

                            Dim acAttDef As AttributeDefinition = CType(acEnt, AttributeDefinition)

                            'Create a new attribute reference
                            Dim acAttRef As AttributeReference = New AttributeReference()

                            ' SetAttributeFromBlock copies the tag, text and transformed position
                            ' from the definition, so Tag and Position are valid for the checks
                            ' below.
                            acAttRef.SetAttributeFromBlock(acAttDef, acBlkRef.BlockTransform)

                            ' AttrefPosIn tests the transformed attribute position against the
                            ' reference, and the result is stored per tag.
                            If AttrefPosIn(acBlkRef, acAttRef.Position) Then
                                IsInsideDict.Add(acAttRef.Tag, True)
                            Else
                                IsInsideDict.Add(acAttRef.Tag, False)
                            End If

                            AttribOldLocation.Add(acAttRef.Tag, acAttRef.Position)

                            ' Add the attribute reference
                            Dim iId As ObjectId = acBlkRef.AttributeCollection.AppendAttribute(acAttRef)
                            acTrans.AddNewlyCreatedDBObject(acAttRef, True)
                        End If
                    Next

                    ' When the definition had no attribute definitions, a "?" ItemID text at the
                    ' configured ItemID size is added, but only if model space itself holds no
                    ' attribute definitions.
                    If Not AttDefAdded Then
                        'Check if the component not contain any attribute definition, so just add Item ID text in 
                        If oBtr.HasAttributeDefinitions = False Then
                            Dim dblTextHeight As Double
                            dblTextHeight = oSetting.ItemIDTextSize
                            AddItemIDTextForExistingSubSystem(acBlkRef, "?", dblTextHeight, False)
                        End If
                    End If

                    acBlkRef.ScaleFactors = New Scale3d(ScaleFactor)

                    ' These data interface objects are created fresh for each insertion and
                    ' disposed before the commit.
                    oHyDrawData = New HyDrawCAD_DataInterface.HyDrawGenData
                    oCompData = New HyDrawCAD_DataInterface.ComponentData

                    If ComponentType.ToUpperInvariant = "PORT" Then
                        oPortData = New HyDrawCAD_DataInterface.ExternalPortData
                    End If

                    Dim oProp As HyDrawSystem.Properties = Nothing
                    Dim oOldProp As HyDrawSystem.Properties = Nothing

                    Dim oSymbProperty As SymbolProperty
                    oSymbProperty = New SymbolProperty(oDocument)

                    Dim lAppID As Integer
                    ' The application ID derived from SymbolType selects both the properties
                    ' attached and the component type ID looked up below.
                    lAppID = oHyDrawData.GetApplicationID(SymbolType)
                    AddProperties(strMsg, acBlkRef, oProp, oOldProp, oSymbProperty, lAppID)

                    Dim isSolenoidInserted As Boolean = False
                    ' Only non-port symbols receive solenoid information and the flip and rotation
                    ' from the preview; ports keep their inserted orientation.
                    If ComponentType.ToUpperInvariant <> "PORT" Then
                        AddSolenoidInformation(acBlkRef, isSolenoidInserted, isFlippedHourizontal, IsInsertingPort, ang)
                        CAD2021FlipRotate(isFlippedHourizontal, isFlippedVertical, ang, acTrans, acBlkRef, acBlkRefId)
                    End If

                    Dim isGeneralType As Boolean = False
                    Dim dblTextSize As Double
                    dblTextSize = oSetting.DisplayTextSize
                    Dim dblItemIDDistance As Double
                    dblItemIDDistance = (dblTextSize * 1.5) + dblTextSize

                    Dim oDisplayPropertyTable As DataTable
                    oDisplayPropertyTable = Nothing

                    If ComponentType.ToUpperInvariant = "PORT" Then
                        isGeneralType = True
                        oDisplayPropertyTable = oPortData.GetDisplayProperties
                    Else
                        isGeneralType = False

                        Dim TypeID As Integer

                        TypeID = oCompData.GetCompTypeIDFromCompType(ComponentType, lAppID)

                        oDisplayPropertyTable = oCompData.GetComponentDisplayProperties(TypeID)
                    End If

                    ' Imperial drawings place display text 5 units away; metric ones use 5/25.4,
                    ' about 0.197, to match the metric scale factor.
                    Dim dblTextDistance As Double = 5
                    If oSetting.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
                        dblTextDistance = (1 / 25.4) * 5
                    End If

                    If Not oDisplayPropertyTable Is Nothing Then
                        Dim bVisible As Boolean
                        ' Column 1 of each row holds the property name, which drives both the
                        ' visibility check and the property added to the reference.
                        For i As Integer = 0 To oDisplayPropertyTable.Rows.Count - 1
                            bVisible = CheckVisiblity(oDisplayPropertyTable.Rows(i)(1), isGeneralType)
                            oSymbProperty.AddDisplayProperties(acBlkRef.ObjectId, oDisplayPropertyTable.Rows(i)(1), lAppID, ComponentType, dblTextSize, dblTextDistance, bVisible, "", False, isSolenoidInserted, False)
                        Next
                        ' The display properties added in the loop are saved once, after all rows
                        ' are processed.
                        oSymbProperty.SaveDisplayProperties(acBlkRef, SymbolType, lAppID, ComponentType, 1)
                    End If

                    'Assign ItemID automatically to component
                    If oSetting.AutomaticNumbering = False Then
                        ' Item IDs, and the accessory IDs of any sub-components, are assigned here
                        ' only when the AutomaticNumbering setting is False.
                        AssignItemID(acBlkRef, oSymbProperty, oSetting)
                        '20170106: If this is a assembly with sub-component - auto assign item id for the balloon
                        'of the sub-component start from item id "1A"
                        AssignAccessoryItemID(acTrans, acBlkRef, oSetting, oSymbProperty)
                    End If


                    'Support Inserting Valid subsystem into drawing
                    If IsSubSystem Then oSymbProperty.UpadateSubSystemChildAssemblyID(acBlkRef.ObjectId)

                    ' European naming shows the EU solenoid text layer and hides the US one; any
                    ' other style does the reverse.
                    If oSetting.SolinoidNamingStyle = HyDrawCAD2021_Utility.Settings.EnumSolenoidNamingStyle.kEurope Then

                        ChangeSolinoidLayer("ISO_TEX_DES_EU", True)
                        ChangeSolinoidLayer("ISO_TEX_DES_US", False)

                    Else
                        ChangeSolinoidLayer("ISO_TEX_DES_EU", False)
                        ChangeSolinoidLayer("ISO_TEX_DES_US", True)
                    End If

                    ' The ByRef SymbolID is set before cleanup, so the caller gets the new
                    ' reference's id whenever insertion was not aborted.
                    SymbolID = acBlkRef.ObjectId

                    oSetting = Nothing
                    If Not oCompData Is Nothing Then
                        oCompData.Dispose()
                    End If
                    If Not oHyDrawData Is Nothing Then
                        'Need to dispose here since doing insertion of symbol in external drawing using VBA
                        'when exit app, not disposing this connection will cause delay in terminating the winword.exe which 
                        'in turn making the UI of application appear to be freeze when user try to activate the drawing instance
                        'which is terminating.
                        oHyDrawData.Dispose()
                    End If

                    ' The port data object exists only for port symbols, so it is disposed and
                    ' cleared only when it was created.
                    If Not oPortData Is Nothing Then
                        oPortData.Dispose()
                        oPortData = Nothing
                    End If
                End If

                ' A cancelled preview aborts the transaction and leaves the function returning
                ' False.
                If bAbortedSymbolInsertion = False Then
                    ' Commit the transaction
                    acTrans.Commit()

                    InsertOrificeIntoDrawing = True
                Else
                    acTrans.Abort()
                End If
            End Using
        End Using

    End Function

    'You can use this function to add information to a log file when the program runs. 
    'It appends to an existing file at the given path string, or it creates 
    'the file if it does not exist.
    Shared Sub Log(ByVal str As String)
        ' Appends a timestamped line to a fixed log file, creating it if needed. Any write failure
        ' is caught and ignored.
        Try
            Dim pathString As String = "C:\Fabrikam\MappedHandle.txt"
            Using w As IO.StreamWriter = New IO.StreamWriter(pathString, True)
                ' WriteLine adds its own line break after the CrLf, so each entry is followed by a
                ' blank line.
                w.WriteLine(Now & ":Handle " & str & ControlChars.CrLf)
                w.Close()
            End Using

        Catch ex As System.Exception

        End Try
    End Sub


    ''' <summary>
    ''' Outside the block editor this returns True at once. Inside it, it scans model space for an
    ''' attribute definition whose upper-cased tag equals ItemIDTag.
    ''' </summary>
    Private Function IsItemAlreadyExists(ByVal doc As Document) As Boolean

        'Moving into Block Editor checking the existance of tag ItemID
        'Add this statement to guard when this code is not running under block editor
        If Not Autodesk.AutoCAD.Internal.AcAeUtilities.IsInBlockEditor() Then Return True

        IsItemAlreadyExists = False
        ' Reference the Block table for the active database 
        Dim acTrans As Transaction = doc.TransactionManager.StartTransaction

        ' The transaction is aborted on an exception and always disposed in Finally, so the result
        ' stays False unless a match was found first.
        Try
            Dim acBlkTbl As BlockTable = acTrans.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            For Each id As ObjectId In acBlkTblRec
                Dim acEnt As Entity = acTrans.GetObject(id, OpenMode.ForRead)
                ' If it is an attribute definition
                If TypeOf acEnt Is AttributeDefinition Then

                    Dim acAttDef As AttributeDefinition = CType(acEnt, AttributeDefinition)

                    If acAttDef.Tag.ToUpperInvariant = ItemIDTag Then
                        'already having the definition of item id for this blockreference
                        IsItemAlreadyExists = True
                        Exit For
                    End If
                End If
            Next
            acTrans.Commit()

        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try

    End Function

End Class
