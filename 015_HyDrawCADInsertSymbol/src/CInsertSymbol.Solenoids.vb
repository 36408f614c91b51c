' Solenoid labels on an inserted symbol block are turned into block attributes, and entities
' cloned in from another drawing are placed and re-linked. AddSolenoidInformation walks the block
' definition for DBText entities whose XData carries a registered application name containing "ID"
' or "Function", hands each one to AddOrUpdateSolenoidID or AddOrUpdateSolenoidFunction with a
' running per-kind index, then erases the text. AddOrUpdateSolenoidFunction opens its own
' transaction while the caller's is still open, so its work only persists if the outer transaction
' commits. ReadEntity lists model-space ids of a source database, and UpdateEntityMaping uses a
' clone IdMapping to move, scale, classify and re-link the copies.
Imports AcCoreMgd = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcMgd = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD2021_Utility
Imports DataInterface = HyDrawCAD_DataInterface
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_CommonFunctions
Imports HyDrawCAD_Connections
Imports HyDrawCAD.DesignNote
Imports RenneRo

Partial Public Class CInsertSymbol

    ''' <summary>
    ''' Ensures the reference has an empty, visible attribute tagged
    ''' "Solenoid&lt;SolIndex&gt;Function". If the reference already has one, its text is cleared
    ''' and its height reset. Otherwise a new attribute definition is appended to the shared block
    ''' definition, and a matching attribute reference carrying XData is added to this reference.
    ''' </summary>
    Private Sub AddOrUpdateSolenoidFunction(ByVal oInsertedBlkRef As BlockReference, ByVal SolIndex As Integer, ByVal TextAlignmentPosition As String,
                                         ByVal oPosition As Point3d,
                                         Optional ByVal IsFlipUsed As Boolean = False,
                                         Optional ByVal fliphorizontal As Boolean = False,
                                         Optional ByVal isRotated As Boolean = False, Optional ByVal RotAngle As Double = 0.0)
        If TextAlignmentPosition Is Nothing Then TextAlignmentPosition = String.Empty
        Dim oBlockSymbolProperty As Settings = CUtility.ReadData(oDocument)
        Dim TextSize As Double = oBlockSymbolProperty.DisplaySolenoidTextSize
        ' Worked example: with TextSize 2.5 and SolIndex 2 this gives 2.5*1.5*2 + 2.5 = 10, so
        ' each further index steps down by one and a half text heights.
        Dim OffsetY As Double = (TextSize * 1.5) * SolIndex + TextSize
        ' The tag is also the XData application name written below, for example
        ' "Solenoid1Function"; IsSolenoidTextEntity recognises this pattern for indices 1 and 2.
        Dim TagName As String = "Solenoid" & SolIndex & "Function"
        Dim AttributeTag As String = TagName
        Dim AttributeTextPosX As Double
        Dim AttributeTextPosY As Double
        Call GetTextLocationForSol(oInsertedBlkRef, SolIndex, TextAlignmentPosition, AttributeTextPosX, AttributeTextPosY)
        AttributeTextPosY = AttributeTextPosY - OffsetY

        Dim AttrIndex As Integer = 1
        Dim AttributeFound As Boolean = False
        Dim AttributeValue As String = String.Empty
        ' Lock the document before any processing
        Using acDocLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using oTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction()
                Try
                    ' The block reference is reopened inside this transaction so its attribute
                    ' collection can be appended to; the passed object is used only for its id and
                    ' transform.
                    Dim oBlkRef As BlockReference = oTrans.GetObject(oInsertedBlkRef.ObjectId, OpenMode.ForWrite)
                    Dim oBlkTblRecord As BlockTableRecord = oTrans.GetObject(oBlkRef.BlockTableRecord, OpenMode.ForWrite)
                    Dim ItemIDPosition As Point3d = New Point3d()
                    Dim oAttDefinition As AttributeDefinition = Nothing
                    Dim AttributeExistedInBlock As Boolean = False
                    Dim oAttColl As AttributeCollection = oBlkRef.AttributeCollection
                    Dim attId As ObjectId
                    ' Tags are compared case-insensitively. Exit For stops at the first match, so
                    ' an ITEM# attribute that follows the solenoid attribute is not visited.
                    For Each attId In oAttColl
                        Dim AttributeReference As AttributeReference = oTrans.GetObject(attId, OpenMode.ForWrite)
                        If AttributeReference.Tag.ToUpperInvariant = AttributeTag.ToUpperInvariant Then
                            AttributeReference.TextString = AttributeValue
                            AttributeReference.Height = TextSize
                            AttributeReference.Invisible = False
                            AttributeExistedInBlock = True
                            Exit For
                        ElseIf AttributeReference.Tag.ToUpperInvariant = ItemIDTag.ToUpperInvariant Then
                            'GET ITEM#
                            ItemIDPosition = CType(AttributeReference, DBText).Position
                        End If
                    Next attId
                    'If not present then add empty definition
                    If Not AttributeExistedInBlock Then
                        ' If no ITEM# definition is found, a template definition is appended so
                        ' the copy below has a source, and it is erased once copied.
                        Dim TemplateAppended As Boolean = False
                        ' AtrbDefinitionExist is given oAttDefinition as its first argument; when
                        ' it reports False, a fresh definition is built here instead, so the
                        ' CopyFrom below always has a source.
                        If AtrbDefinitionExist(oAttDefinition, ItemIDTag, oBlkTblRecord, oTrans) = False Then
                            oAttDefinition = New AttributeDefinition()
                            oAttDefinition.Tag = AttributeTag
                            CType(oAttDefinition, Entity).Visible = True
                            oAttDefinition.TextString = AttributeValue
                            oAttDefinition.Position = New Point3d()
                            ' Dividing by the absolute X scale keeps the displayed height equal to
                            ' TextSize: with TextSize 2.5 and a reference scaled by 0.5, the
                            ' definition height is 5. A zero X scale would divide by zero.
                            oAttDefinition.Height = TextSize / Math.Abs(oBlkRef.ScaleFactors.X)
                            oAttDefinition.Preset = False
                            oBlkTblRecord.AppendEntity(oAttDefinition)
                            oTrans.AddNewlyCreatedDBObject(oAttDefinition, True)
                            TemplateAppended = True
                        End If
                        Dim AttributeDefinition As AttributeDefinition = New AttributeDefinition()
                        ' Copying takes the template's remaining text properties before the
                        ' explicit overrides that follow.
                        AttributeDefinition.CopyFrom(oAttDefinition)
                        ' The template only served as a copy source, so it is erased; a definition
                        ' found in the block is kept.
                        If TemplateAppended Then oAttDefinition.Erase()
                        AttributeDefinition.TextString = AttributeValue
                        AttributeDefinition.Height = TextSize / Math.Abs(oBlkRef.ScaleFactors.X)
                        AttributeDefinition.Invisible = False
                        AttributeDefinition.LockPositionInBlock = False
                        AttributeDefinition.Justify = AttachmentPoint.BaseLeft
                        Dim ptTxtLocation As Point3d = oPosition.TransformBy(oInsertedBlkRef.BlockTransform)
                        ' The position is used as given, in block coordinates, since the
                        ' definition lives inside the block table record.
                        AttributeDefinition.Position = oPosition
                        AttributeDefinition.Tag = AttributeTag
                        AttributeDefinition.LayerId = GetLayer(oDocument, oTrans, "ISO_TEX_DES")
                        ' Appending to the block table record changes the definition shared by
                        ' every reference of this block, not only oBlkRef.
                        oBlkTblRecord.AppendEntity(AttributeDefinition)
                        oTrans.AddNewlyCreatedDBObject(AttributeDefinition, True)
                        Dim AttributeReferanace As AttributeReference = New AttributeReference()
                        ' SetAttributeFromBlock applies the reference's BlockTransform, so the new
                        ' attribute lands in world coordinates matching the definition's position
                        ' inside the block.
                        AttributeReferanace.SetAttributeFromBlock(AttributeDefinition, oBlkRef.BlockTransform)
                        oBlkRef.AttributeCollection.AppendAttribute(AttributeReferanace)
                        'Adding xData to Attribute of BlockRef
                        Dim rb As ResultBuffer = New ResultBuffer
                        ' XData needs a registered application name first; the tag is used as that
                        ' name and the current text value follows as an ASCII string.
                        rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, TagName))
                        rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, AttributeValue))
                        SymbolProperty.AddXDataToEntity(oDocument, oTrans, AttributeReferanace, rb, TagName)
                        ' The reference is registered with the transaction only after it is in the
                        ' collection and has XData.
                        oTrans.AddNewlyCreatedDBObject(AttributeReferanace, True)
                    End If

                    ' Any exception aborts every change made here. It is then rethrown.
                    oTrans.Commit()
                Catch ex As System.Exception
                    ' After Abort the exception is rethrown, so AddSolenoidInformation's catch
                    ' receives it and aborts its own transaction too.
                    oTrans.Abort()
                    Throw
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Converts solenoid texts inside the block definition into attributes. Each DBText with a
    ''' matching XData name is processed once and then erased, so a second run finds none. Any
    ''' exception is swallowed after the abort, so callers get no signal of failure.
    ''' </summary>
    Private Sub AddSolenoidInformation(ByVal oBlockReferance As BlockReference,
                                           Optional ByVal IsFlipUsed As Boolean = False,
                                           Optional ByVal fliphorizontal As Boolean = False, Optional ByVal IsRotated As Boolean = False, Optional ByVal RotAngle As Double = 0.0)
        ' The transaction is managed by hand rather than with Using, and the Finally disposes it
        ' on both paths.
        Dim oTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction()
        Dim oBlkTblRecord As BlockTableRecord = oTrans.GetObject(oBlockReferance.BlockTableRecord, OpenMode.ForWrite)
        Dim acBlkTblRecEnumerator As BlockTableRecordEnumerator = oBlkTblRecord.GetEnumerator()
        Try
            Dim bStartWalking As Boolean = True
            Dim oEntity As Entity
            Dim oDBText As DBText
            Dim runLoop As Boolean = False
            ' The ID and Function indices count separately in block enumeration order: the first
            ' "ID" text gets index 1, the next index 2, and so on.
            Dim Sol1CounterID As Integer = 0
            Dim Sol1CounterFunction As Integer = 0

            While (acBlkTblRecEnumerator.MoveNext())
                oEntity = oTrans.GetObject(acBlkTblRecEnumerator.Current, OpenMode.ForRead)

                If TypeOf oEntity Is DBText Then
                    ' runLoop is reset per text, so only texts that matched an ID or Function name
                    ' are erased.
                    runLoop = False
                    oDBText = CType(oEntity, DBText)
                    If Not oEntity.XData Is Nothing Then
                        Dim sd As ResultBuffer = oEntity.XData
                        For Each oTV As TypedValue In sd
                            If oTV.TypeCode = DxfCode.ExtendedDataRegAppName Then
                                Dim sAppName As String = CType(oTV.Value, String)
                                ' "ID" is tested before "Function", so a name containing both
                                ' follows the ID path.
                                If sAppName.Contains("ID") Then
                                    Dim IncludeME As Boolean = False
                                    Dim TxtMode As String = String.Empty
                                    Dim BoxType As String = String.Empty
                                    Dim Counter As Integer = 0
                                    Dim pXData As ResultBufferEnumerator
                                    Dim oTVData As TypedValue
                                    ' The whole XData buffer is scanned again from its start, not
                                    ' just the entries after this application name. The last Int32
                                    ' becomes IncludeME, where any non-zero value is True. The
                                    ' first two ASCII strings become BoxType and then TxtMode, and
                                    ' later strings are ignored.
                                    pXData = sd.GetEnumerator()
                                    While (pXData.MoveNext())
                                        oTVData = pXData.Current
                                        If oTVData.TypeCode = DxfCode.ExtendedDataInteger32 Then
                                            IncludeME = CBool(oTVData.Value)
                                        End If
                                        If oTVData.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                            If Counter = 0 Then
                                                BoxType = CStr(oTVData.Value)
                                                Counter += 1
                                            ElseIf Counter = 1 Then
                                                TxtMode = CStr(oTVData.Value)
                                                Counter += 1
                                            End If
                                        End If
                                    End While
                                    Sol1CounterID = Sol1CounterID + 1

                                    ' The text's own string and position are passed on, so the
                                    ' attribute takes over the content and location of the text
                                    ' being erased.
                                    AddOrUpdateSolenoidID(oBlockReferance, Sol1CounterID, oDBText.TextString, IncludeME, String.Empty, BoxType, TxtMode,
                                                          oDBText.Position, IsFlipUsed, fliphorizontal, IsRotated, RotAngle)
                                    runLoop = True
                                ElseIf sAppName.Contains("Function") Then
                                    Sol1CounterFunction = Sol1CounterFunction + 1
                                    ' No alignment is passed, and the text's position becomes the
                                    ' new attribute definition's position.
                                    AddOrUpdateSolenoidFunction(oBlockReferance, Sol1CounterFunction, String.Empty, oDBText.Position, IsFlipUsed, fliphorizontal, IsRotated, RotAngle)
                                    runLoop = True
                                End If
                            End If
                        Next
                        'Address deletion
                        If runLoop Then
                            ' The entity was opened ForRead; UpgradeOpen is required before Erase.
                            oEntity.UpgradeOpen()
                            oEntity.Erase()
                        End If
                    End If
                End If
            End While
            oTrans.Commit()
        Catch ex As System.Exception
            ' Aborting the outer transaction also rolls back what the nested transactions in the
            ' helper methods committed.
            oTrans.Abort()
        Finally
            oTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' True when any of the four fixed application names Solenoid1ID, Solenoid2ID,
    ''' Solenoid1Function or Solenoid2Function has XData on the text. Unlike
    ''' AddSolenoidInformation's substring test, names for index 3 or higher are not recognised.
    ''' </summary>
    Private Function IsSolenoidTextEntity(ByVal blkEntity As DBText) As Boolean
        Dim rb As ResultBuffer = blkEntity.GetXDataForApplication("Solenoid1ID")
        If Not rb Is Nothing Then
            Return True
        Else
            rb = blkEntity.GetXDataForApplication("Solenoid2ID")
            If Not rb Is Nothing Then
                Return True
            Else
                rb = blkEntity.GetXDataForApplication("Solenoid1Function")
                If Not rb Is Nothing Then
                    Return True
                Else
                    rb = blkEntity.GetXDataForApplication("Solenoid2Function")
                    If Not rb Is Nothing Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the ids of every model-space entity in NewDb, in enumeration order; an empty model
    ''' space gives an empty collection. The transaction only reads, so its commit changes nothing.
    ''' </summary>
    Private Function ReadEntity(ByVal NewDb As Database) As ObjectIdCollection

        Dim lstToReturn As ObjectIdCollection = New ObjectIdCollection
        Using trans As Transaction = NewDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = trans.GetObject(NewDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim acBlkTblRecEnumerator As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()
            Dim oEntity As Entity
            While acBlkTblRecEnumerator.MoveNext()
                oEntity = trans.GetObject(acBlkTblRecEnumerator.Current, OpenMode.ForRead)
                lstToReturn.Add(oEntity.ObjectId)
            End While

            ' Commit the changes and dispose of the transaction
            trans.Commit()
        End Using
        Return lstToReturn

    End Function

    ''' <summary>
    ''' Post-processes entities cloned into the current drawing. EntitiesIDColl holds the source
    ''' ids, and acIdMap maps each one to its clone in oDocTrans. Each clone is moved, scaled,
    ''' sorted by kind, and then has its balloons, item IDs, port data and display-text links
    ''' refreshed.
    ''' </summary>
    Private Sub UpdateEntityMaping(ByVal oDocTrans As Transaction, ByVal EntitiesIDColl As ObjectIdCollection, ByVal acIdMap As IdMapping, ByVal DrawingBasePoint As Point3d, ByVal ptInsert As Point3d)
        Dim SymbolPropertyObj As SymbolProperty = New SymbolProperty(oDocument)
        Dim oConnectionProperty As ConnectionProperties = New ConnectionProperties(oDocument)
        Dim NewSymbols As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)
        Dim NewConnectionLine As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)
        Dim NewConnectionDisplayTextLine As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)
        Dim NewEnvelopeDisplayTextLine As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)
        Dim ObjPortLine As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)
        Dim NewEnvelopeLine As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)

        ' Translation by the vector from DrawingBasePoint to ptInsert moves the source base point
        ' onto the insertion point.
        Dim mt As Matrix3d = Matrix3d.Displacement(DrawingBasePoint.GetVectorTo(ptInsert))
        ' Scaling happens about ptInsert, so after the move the base point stays fixed. Example:
        ' base (0,0), insert (10,5), ScaleFactor 2 takes point (1,1) to (11,6) and then to (12,7).
        Dim matScale As Matrix3d = Matrix3d.Scaling(ScaleFactor, ptInsert)

        Dim colConnectionLineId As ObjectIdCollection = New ObjectIdCollection
        For Each objID As ObjectId In EntitiesIDColl
            Dim oIdPair As IdPair = acIdMap(objID)
            Dim Entity As Entity = oDocTrans.GetObject(oIdPair.Value, OpenMode.ForWrite)

            ' The checks are in priority order and the first match wins: envelope, port, symbol,
            ' connection line, envelope display text, connection display text. Entities matching
            ' none are still transformed.
            If SymbolPropertyObj.IsEnvelope(Entity) Then
                ' Each dictionary maps the source entity's handle, as a decimal string of
                ' Handle.Value, to the clone's id. A source id appearing twice in EntitiesIDColl
                ' would make Add throw.
                NewEnvelopeLine.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
            ElseIf SymbolPropertyObj.IsPortSymbol(Entity) Then
                ObjPortLine.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
                ' Ports and connection lines are also collected for the single system update at
                ' the end.
                colConnectionLineId.Add(oIdPair.Value)
            ElseIf SymbolPropertyObj.IsValidSymbol(Entity) Then
                NewSymbols.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
            ElseIf oConnectionProperty.IsValidConnectionLine(Entity) Then
                NewConnectionLine.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
                colConnectionLineId.Add(oIdPair.Value)
            ElseIf SymbolPropertyObj.IsValidEnvelopeDisplayText(Entity) Then
                NewEnvelopeDisplayTextLine.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
            ElseIf oConnectionProperty.IsValidConnectionDisplayText(Entity) Then
                NewConnectionDisplayTextLine.Add(oIdPair.Key.Handle.Value.ToString, oIdPair.Value)
            End If

            ' The move must come before the scaling, because scaling is about ptInsert and assumes
            ' the geometry already sits there.
            Entity.TransformBy(mt)
            Entity.TransformBy(matScale)
            Entity.DowngradeOpen()
            Entity.Dispose()
        Next
        For i As Integer = 0 To NewSymbols.Count - 1
            Dim objID As ObjectId = NewSymbols.Values(i)
            ' Balloons found for the cloned symbol's handle are passed back with that same handle
            ' to ChangeXdataToBalloon.
            Dim ObjecttobeAdded As ObjectIdCollection = SymbolPropertyObj.GetSymbolBalloonIDs(oDocTrans, objID.Handle)
            If ObjecttobeAdded.Count > 0 Then
                For Each balloonID In ObjecttobeAdded
                    SymbolPropertyObj.ChangeXdataToBalloon(balloonID, objID.Handle)
                Next
            End If
            ' Item IDs and the active system are set only after every clone has been moved and
            ' scaled.
            Call HyDrawObjectsManager.AssignItemID(objID, "", "")
            Call HyDrawObjectsManager.UpdateActiveHyDrawSystem(objID)
        Next i

        SymbolPropertyObj.DeleteAllUnUsedBalloons()
        SymbolPropertyObj.DeletemultipleItemIDBallonOfEnvelopeForExplodedSubsystem()
        ' Port information is given the envelope and port dictionaries, both keyed by source
        ' handles.
        UpdatePortInformation(oDocTrans, MInsertSymbol.oDocument, NewEnvelopeLine, ObjPortLine)

        oConnectionProperty.ChangeDisplayTextHandleOfConnectionLines_New(NewConnectionLine, NewConnectionDisplayTextLine)
        SymbolPropertyObj.ChangeDisplayTextHandleOfEnvelopes(NewEnvelopeLine, NewEnvelopeDisplayTextLine)
        ' Each envelope clone is opened as a Polyline; the CType throws if an envelope is any
        ' other entity type.
        For iCount As Integer = 0 To NewEnvelopeLine.Count - 1
            Dim LineOBJ As Polyline = CType(oDocTrans.GetObject(NewEnvelopeLine.Values(iCount), OpenMode.ForWrite), Polyline)
            SymbolPropertyObj.ReDrawEnvelopeBalloons(oDocTrans, LineOBJ, False)
            LineOBJ.Dispose()
            HyDrawObjectsManager.AssignItemID(NewEnvelopeLine.Values(iCount), "", "")
            HyDrawObjectsManager.UpdateActiveHyDrawSystem(NewEnvelopeLine.Values(iCount))
        Next
        ' Ports and connection lines go through one batched update, and it is skipped when there
        ' are none.
        If colConnectionLineId.Count > 0 Then HyDrawObjectsManager.UpdateActiveHyDrawSystem(colConnectionLineId, False)

    End Sub

End Class
