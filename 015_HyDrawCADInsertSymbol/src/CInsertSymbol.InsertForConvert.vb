Option Explicit On

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports acadgraphics = Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports HyDrawSystem
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_SettingsUI
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsSystem
Imports HyDrawCAD2021_Utility
Imports Autodesk.AutoCAD.ApplicationServices


Partial Public Class CInsertSymbol

#Region "For OffPage Connector Cases"
#End Region

#Region "Arguments"
#End Region

#Region "509021 - Flip and Rotation."
    ''' <summary>
    ''' Rebuilds the FlipAndRotate extended data on blkRef from its previous record and the
    ''' requested operation. The record is the app name, three reals read back as horizontal flip,
    ''' vertical flip and rotation flags, and a 16-bit rotation counter. The RegAppTable is opened
    ''' through the ObjectId rather than oTrans, so a transaction must already be active, and blkRef
    ''' must be open for write for the XData assignment.
    ''' </summary>
    Private Sub UpdateFlipXData(ByRef blkRef As BlockReference, _
                        ByVal oTrans As Transaction, _
                        ByVal IsFHorizontal As Boolean, _
                        ByVal IsFvertical As Boolean, _
                        ByVal IsRotation As Boolean)
        ' A Boolean set to Nothing is False, so a missing previous record reads as no flips and no
        ' rotation.
        Dim bHrozData As Boolean = Nothing
        Dim bVertData As Boolean = Nothing
        Dim bRotData As Boolean = Nothing
        Dim intRotData As Integer = 0
        Dim bIsFXdataExist As Boolean = False
        Dim regAppTable As RegAppTable
        'Read back previous value
        Dim oResultBuffer As ResultBuffer = blkRef.GetXDataForApplication("FlipAndRotate")
        ' The rotation counter is kept only when a StacKData record also exists on the reference;
        ' otherwise it restarts at zero below.
        Dim StacKData As ResultBuffer = blkRef.GetXDataForApplication("StacKData")
        If Not StacKData Is Nothing Then
            bIsFXdataExist = True 'dont delete the old value
        End If
        If Not oResultBuffer Is Nothing Then
            'Read the flip status
            Dim intF_HorzPrevious As Integer = 0
            ' Reals are assigned by position: the first, second and third become the horizontal,
            ' vertical and rotation flags, each converted to Boolean on assignment, and any later
            ' reals are ignored. The last 16-bit integer found becomes the counter.
            For Each dataVal As TypedValue In oResultBuffer
                If dataVal.TypeCode = DxfCode.ExtendedDataReal Then
                    If intF_HorzPrevious = 0 Then
                        bHrozData = dataVal.Value
                    ElseIf intF_HorzPrevious = 1 Then
                        bVertData = dataVal.Value
                    ElseIf intF_HorzPrevious = 2 Then
                        bRotData = dataVal.Value
                    End If
                    intF_HorzPrevious += 1
                End If
                If dataVal.TypeCode = DxfCode.ExtendedDataInteger16 Then
                    intRotData = dataVal.Value
                End If
            Next
            If bIsFXdataExist = False Then
                intRotData = 0
            End If
            ' A fresh buffer replaces the old record entirely, so each branch below writes the
            ' three flags and the counter again.
            oResultBuffer = New ResultBuffer
            oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataRegAppName, "FlipAndRotate")))
            If IsFHorizontal = True Then
                ' A flag that was already set is cleared only when it was the only set flag.
                ' Example: previous horizontal True with vertical and rotation False gives False;
                ' previous horizontal True with vertical True stays True; previous horizontal
                ' False gives True.
                If bHrozData = True Then
                    If bVertData = True Or bRotData = True Then
                        oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, True)))
                    Else
                        oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, False)))
                    End If
                Else
                    oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, True)))
                End If
                oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, bVertData)))
                oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, bRotData)))
                oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataInteger16, intRotData)))
            End If
            ' Same rule as the horizontal branch, applied to the vertical flag; the other two
            ' flags and the counter are copied unchanged.
            If IsFvertical = True Then
                oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, bHrozData)))
                If bVertData = True Then
                    If bHrozData = True Or bRotData = True Then
                        oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, True)))
                    Else
                        oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, False)))
                    End If
                Else
                    oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, True)))
                End If
                oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, bRotData)))
                oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataInteger16, intRotData)))
            End If
            ' The rotation flag follows the same rule, and the counter advances by one whatever
            ' the flags are. Example: a stored counter of 2 with StacKData present becomes 3;
            ' without StacKData it was reset to 0, so 1 is written.
            If IsRotation = True Then
                oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, bHrozData)))
                oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, bVertData)))
                '1040 bRotData
                If bRotData = True Then
                    If bHrozData = True Or bVertData = True Then
                        oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, True)))
                        oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataInteger16, intRotData + 1)))
                    Else
                        oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, False)))
                        oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataInteger16, intRotData + 1)))
                    End If
                Else
                    oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, True)))
                    oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataInteger16, intRotData + 1)))
                End If
            End If
        Else
            ' With no previous record, the flags are stored as passed, and the counter is 1 for a
            ' rotation only when StacKData exists, otherwise 0.
            oResultBuffer = New ResultBuffer
            oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataRegAppName, "FlipAndRotate")))
            oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, IsFHorizontal)))
            oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, IsFvertical)))
            oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataReal, IsRotation)))
            If IsRotation = True Then
                intRotData = 1
            Else
                intRotData = 0
            End If
            If bIsFXdataExist = False Then
                intRotData = 0
            End If
            oResultBuffer.Add((New TypedValue(DxfCode.ExtendedDataInteger16, intRotData)))
        End If
        ' The application name must be registered in the drawing's RegAppTable before XData using
        ' it can be set on an entity; the name is taken from the buffer's first value.
        Dim oDBObjectId As ObjectId = oDocument.Database.RegAppTableId
        regAppTable = oDBObjectId.GetObject(OpenMode.ForWrite)
        'Dont check if regapp file
        If regAppTable.Has(oResultBuffer.AsArray()(0).Value) = False Then
            Dim oRegAppTableRecord As RegAppTableRecord
            oRegAppTableRecord = New RegAppTableRecord
            oRegAppTableRecord.Name = oResultBuffer.AsArray()(0).Value
            regAppTable.Add(oRegAppTableRecord)
            oTrans.AddNewlyCreatedDBObject(oRegAppTableRecord, True)
        End If

        ' Assigning XData replaces only the FlipAndRotate group on the entity, so the StacKData
        ' group read above remains.
        blkRef.XData = oResultBuffer
    End Sub
    ''' <summary>
    ''' Tests whether attPos lies strictly inside the X and Y range of the reference's best-fit
    ''' extents; points on an edge return False and Z is not compared.
    ''' </summary>
    Private Function AttrefPosIn(blkref As BlockReference, attPos As Point3d) As Boolean
        Dim blkExtents As Extents3d = blkref.GeometryExtentsBestFit()  'Get blockr3ference extents
        If blkExtents.MinPoint.X < attPos.X And attPos.X < blkExtents.MaxPoint.X And blkExtents.MinPoint.Y < attPos.Y And attPos.Y < blkExtents.MaxPoint.Y Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Mirrors the inserted reference across the horizontal line through its insertion point, which
    ''' reflects it in Y, and commits in its own transaction. The second point is offset along X by
    ''' the extents width; only its direction matters to the mirror. It also gives
    ''' mvarInsertedBlockName a new GUID value.
    ''' </summary>
    Private Sub Flip(ByVal oInsertedBlkRefID As ObjectId)
        Using oTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction
            mvarInsertedBlockName = Guid.NewGuid.ToString
            Dim blkRef As BlockReference = oTrans.GetObject(oInsertedBlkRefID, OpenMode.ForWrite)
            Dim max As Point3d = blkRef.GeometricExtents.MaxPoint
            Dim min As Point3d = blkRef.GeometricExtents.MinPoint

            Dim p As New Point3d(blkRef.Position.X + (max.X - min.X), blkRef.Position.Y, 0)
            Dim l As New Line3d(blkRef.Position, p)
            blkRef.TransformBy(Matrix3d.Mirroring(l))
            oTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Inserts a reference to the block definition oid into model space and sets up its attributes,
    ''' properties and item IDs. On success it returns True with the new reference's id in SymbolID.
    ''' strMsg is passed on to AddProperties. Everything runs under a document lock and one
    ''' transaction, so all additions are committed together.
    ''' </summary>
    Private Function InsertSymbolIntoDrawingforConvert(ByRef SymbolID As ObjectId, ByRef strMsg As String, ByVal oid As ObjectId) As Boolean
        Dim Ed As Editor = oDocument.Editor

        Dim oSetting As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)
        ' The reference is created at unit scale here, and the same ScaleFactor is passed to
        ' SymbolPreview.
        ScaleFactor = 1.0
        Dim oDB As Database = oDocument.Database
        Dim objId As ObjectId
        Using DocumentLock As DocumentLock = oDocument.LockDocument
            Using oTrans As Transaction = oDB.TransactionManager.StartTransaction
                ' This GUID becomes the block definition's name below, so each converted insertion
                ' gets a unique definition name.
                mvarInsertedBlockName = Guid.NewGuid.ToString
                Dim blkTbl As BlockTable = oTrans.GetObject(oDB.BlockTableId, OpenMode.ForRead)
                Dim blockTblRec As BlockTableRecord
                Using oTmpDB As New Database(False, True)
                    objId = oid
                End Using
                blockTblRec = oTrans.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite, True, True)
                Dim boolEsc As Boolean = False
                Dim ptOri As New Point3d
                ' If the point pick is cancelled, nothing is added. The transaction is aborted
                ' and the function returns False with IsInsertCancelled set, with SymbolID left
                ' as passed in.
                If AskInsertionPoint = True Then
                    ' With the preview, the angle and flip choices are stored in the angleR,
                    ' flipVert and flipHorz fields for CAD2021FlipRotate later on; the macro path
                    ' leaves those fields as they were.
                    Dim SPreview As New SymbolPreview(mvarInsertedBlockName, ScaleFactor, False, False, False, IsInsertAfterBuildSymbol)
                    If Not SPreview.DoGetPoint(objId) Then boolEsc = True
                    ptOri = SPreview.InSertionPoint
                    angleR = SPreview.GetAngle
                    flipVert = SPreview.GetFlipVertical
                    flipHorz = CBool(SPreview.GetFlipHorrizontal)
                    SPreview = Nothing
                Else 'Use the insertion point from macro.
                    ' Macro insertions are placed at Z = 0 from the InsertPointX and InsertPointY
                    ' fields.
                    ptOri = New Point3d(InsertPointX, InsertPointY, 0.0)
                End If
                If boolEsc = False Then
                    Dim OrgblkRef As New BlockReference(ptOri, objId)
                    Dim InsertedBlockReference As BlockReference
                    blockTblRec.AppendEntity(OrgblkRef)
                    oTrans.AddNewlyCreatedDBObject(OrgblkRef, True)
                    InsertedBlockReference = OrgblkRef
                    InsertedBlockReference.ScaleFactors = New Scale3d(ScaleFactor)
                    ' Renaming the definition renames it for every reference to it in the drawing,
                    ' not just this one.
                    Dim btrInsertedBlk As BlockTableRecord = oTrans.GetObject(InsertedBlockReference.BlockTableRecord, OpenMode.ForWrite)
                    btrInsertedBlk.Name = mvarInsertedBlockName
                    ' Does the block have attributes defined?
                    Dim bFirst As Boolean = False
                    ' Add both the attribute and reference
                    For Each idAtt As ObjectId In btrInsertedBlk
                        Dim att As Entity = oTrans.GetObject(idAtt, OpenMode.ForRead)
                        If TypeOf att Is AttributeDefinition Then
                            Dim attDef As AttributeDefinition = att
                            ' Only the first definition tagged ItemIDTag gets a reference, sized
                            ' by ItemIDTextSize. Later definitions with that tag are skipped, and
                            ' every other tag gets DisplayTextSize. Each reference copies position
                            ' and text from its definition through the block transform before its
                            ' height is overridden.
                            If attDef.Tag = ItemIDTag And bFirst = False Then
                                Dim attRef As AttributeReference = New AttributeReference
                                bFirst = True
                                attRef.SetAttributeFromBlock(attDef, InsertedBlockReference.BlockTransform)
                                attRef.Height = oSetting.ItemIDTextSize
                                Dim attObjectID As ObjectId = InsertedBlockReference.AttributeCollection.AppendAttribute(attRef)
                                oTrans.AddNewlyCreatedDBObject(attRef, True)
                            ElseIf Not (attDef.Tag = ItemIDTag) Then
                                Dim attRef As AttributeReference = New AttributeReference
                                attRef.SetAttributeFromBlock(attDef, InsertedBlockReference.BlockTransform)
                                attRef.Height = oSetting.DisplayTextSize
                                Dim attObjectID As ObjectId = InsertedBlockReference.AttributeCollection.AppendAttribute(attRef)
                                oTrans.AddNewlyCreatedDBObject(attRef, True)
                            End If
                        End If
                    Next
                    oHyDrawData = New HyDrawGenData
                    oCompData = New ComponentData
                    If ComponentType.ToUpperInvariant = "PORT" Then
                        oPortData = New ExternalPortData
                    End If
                    Dim oProperty As Properties = Nothing
                    Dim oCommon As Properties = Nothing
                    Dim oSymProperty As New SymbolProperty(oDocument)
                    ' oParaValue, the display text size, becomes the text height for the display
                    ' properties and the port item ID below.
                    Dim oParaValue As Double = oSetting.DisplayTextSize
                    Dim oParaGap As Double = (oParaValue * 1.5) + oParaValue
                    Dim appid As Integer
                    ' The application id derived from SymbolType is used for AddProperties, the
                    ' component type lookup and every display property call.
                    appid = oHyDrawData.GetApplicationID(SymbolType)
                    AddProperties(strMsg, InsertedBlockReference, oProperty, oCommon, oSymProperty, appid)
                    If Not ComponentType.ToUpperInvariant = "PORT" Then
                        AddSolenoidInformation(InsertedBlockReference, False, False, False, 0.0)
                    End If
                    'note: this will be done in background. The code is transferred from command;
                    Dim bisPort As Boolean = False
                    Dim odTable As DataTable = Nothing
                    ' Ports read their display property list from ExternalPortData; other
                    ' components first look up their type id from ComponentType and appid. Column
                    ' 1 of each row is what CheckVisiblity and AddDisplayProperties receive.
                    If ComponentType.ToUpperInvariant = "PORT" Then
                        odTable = oPortData.GetDisplayProperties()
                        bisPort = True
                    Else
                        bisPort = False
                        Dim oCompTypeID As Integer
                        oCompTypeID = oCompData.GetCompTypeIDFromCompType(ComponentType, appid)
                        odTable = oCompData.GetComponentDisplayProperties(oCompTypeID)
                    End If
                    If Not odTable Is Nothing Then
                        Dim IsDisplay As Boolean
                        Dim i As Integer
                        Dim j As Integer = 0
                        ' j counts the properties actually added, so the first one added gets
                        ' width 6.75 and later ones 5.0. Invisible rows are added only when the
                        ' reference already has a matching attribute; other invisible rows are
                        ' skipped without advancing j.
                        For i = 0 To odTable.Rows.Count - 1
                            IsDisplay = CheckVisiblity(odTable.Rows(i).Item(1), bisPort)
                            If IsDisplay = True Then
                                Dim oTexWidth As Double
                                If j = 0 Then
                                    oTexWidth = 6.75
                                Else
                                    oTexWidth = 5.0
                                End If
                                If oSetting.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
                                    ' For metric drawings the visible widths are scaled, e.g. 6.75
                                    ' becomes about 0.2657 and 5.0 about 0.1969.
                                    oTexWidth = oTexWidth * 0.03937007874015748
                                End If
                                oSymProperty.AddDisplayProperties(InsertedBlockReference.ObjectId, odTable.Rows(i).Item(1), appid, ComponentType, oParaValue, oTexWidth, IsDisplay, "", False, False, False)
                                j += 1
                            Else 'Invisible
                                Dim bIsExist As Boolean = CheckIfAttributeReferenceExist(oTrans, InsertedBlockReference, odTable.Rows(i).Item(1))
                                If bIsExist = True Then
                                    Dim oTexWidth As Double
                                    If j = 0 Then
                                        oTexWidth = 6.75
                                    Else
                                        oTexWidth = 5.0
                                    End If
                                    oSymProperty.AddDisplayProperties(InsertedBlockReference.ObjectId, odTable.Rows(i).Item(1), appid, ComponentType, oParaValue, oTexWidth, IsDisplay, "", False, False, False)
                                    j += 1
                                End If
                            End If
                        Next
                        ' The collected display properties are written to the reference in one
                        ' call after the loop.
                        oSymProperty.SaveDisplayProperties(InsertedBlockReference, SymbolType, appid, ComponentType, 1)
                    End If

                    ' Ports only refresh their item ID text height and value, and only when
                    ' mvrItemID is not empty.
                    If bisPort = True Then
                        If Not mvrItemID = String.Empty Then
                            oSymProperty.ChangeItemIDTextHeight(InsertedBlockReference.ObjectId, oParaValue)
                            oSymProperty.UpadateItemID(InsertedBlockReference, mvrItemID)
                        End If
                    Else
                        ' The flip and rotation from the preview are applied only for inserts made
                        ' right after building a symbol.
                        If IsInsertAfterBuildSymbol = True Then
                            CAD2021FlipRotate(flipHorz, flipVert, angleR, oTrans, InsertedBlockReference, InsertedBlockReference.ObjectId)
                        End If
                        ' When AutomaticNumbering is False, item IDs for the component and any
                        ' accessories are assigned here from the current settings; otherwise the
                        ' objects manager assigns the item ID with empty arguments.
                        If oSetting.AutomaticNumbering = False Then 'Perform auto numbering from component
                            AssignItemID(InsertedBlockReference, oSymProperty, oSetting)
                            AssignAccessoryItemID(oTrans, InsertedBlockReference, oSetting, oSymProperty) 'Assign Accessory Item ID IF THERE IS ANY
                        Else
                            HyDrawObjectsManager.AssignItemID(InsertedBlockReference.ObjectId, "", "")
                        End If
                    End If
                    ' Naming style 1 passes True for the EU layer and False for the US one; any
                    ' other value passes the reverse.
                    If oSetting.SolinoidNamingStyle = 1 Then
                        ChangeSolinoidLayer("ISO_TEX_DES_EU", True)
                        ChangeSolinoidLayer("ISO_TEX_DES_US", False)
                    Else
                        ChangeSolinoidLayer("ISO_TEX_DES_EU", False)
                        ChangeSolinoidLayer("ISO_TEX_DES_US", True)
                    End If
                    SymbolID = InsertedBlockReference.ObjectId
                    oSetting = Nothing
                    If Not oCompData Is Nothing Then
                        oCompData.Dispose()
                    End If
                    If Not oHyDrawData Is Nothing Then
                        oHyDrawData.Dispose()
                    End If
                    ' oPortData is also set to Nothing so that a later non-port call does not
                    ' dispose it again.
                    If Not oPortData Is Nothing Then
                        oPortData.Dispose()
                        oPortData = Nothing
                    End If
                End If

                If boolEsc Then
                    oTrans.Abort()
                Else
                    oTrans.Commit()
                End If
                ' IsInsertCancelled is always the inverse of the return value, so callers can
                ' check either.
                IsInsertCancelled = boolEsc
                Return Not boolEsc
            End Using
        End Using

    End Function
    ''' <summary>
    ''' Adds an ItemIDTag attribute definition holding oValue to blkRef's block definition, so it
    ''' appears in every reference to that definition, and adds a matching visible attribute
    ''' reference on blkRef itself. blkRef must already be open for write because its attribute
    ''' collection is appended to. Any exception aborts the transaction and is swallowed, so nothing
    ''' is added and the caller is not told.
    ''' </summary>
    Sub AddItemIDText(ByVal blkRef As BlockReference, ByVal oValue As String, ByVal TextHeight As Double)
        Using DocumentLock As DocumentLock = oDocument.LockDocument
            ' The transaction is started without Using, so the Finally block disposes it on both
            ' success and failure.
            Dim oTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction
            Try
                Dim blkTblRec As BlockTableRecord
                blkTblRec = oTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForWrite)

                'Calculate the text position
                Dim minPt, maxPt As Point3d
                maxPt = blkRef.GeometryExtentsBestFit.MaxPoint
                minPt = blkRef.GeometryExtentsBestFit.MinPoint
                ' The text is anchored at the lower right corner of the reference's extents and
                ' then shifted 0.5 in X and Y; e.g. max X 10 and min Y 2 give a position of (10.5,
                ' 2.5).
                Dim textPos As Point3d = New Point3d(maxPt.X, minPt.Y, 0.0)
                Dim oAttDef As AttributeDefinition = Nothing
                oAttDef = New AttributeDefinition
                oAttDef.Tag = ItemIDTag
                oAttDef.Visible = True
                oAttDef.TextString = oValue
                oAttDef.Position = New Point3d((textPos.X + 0.5), (textPos.Y + 0.5), 0.0)
                ' Dividing by the X scale keeps the definition's height in block units, so a
                ' TextHeight of 2.5 on a reference scaled by 2 is stored as 1.25.
                oAttDef.Height = TextHeight / blkRef.ScaleFactors.X
                ' Preset means later insertions do not prompt for a value, and the definition's
                ' default text is oValue.
                oAttDef.Preset = True
                oAttDef.Justify = AttachmentPoint.MiddleLeft
                blkTblRec.AppendEntity(oAttDef)
                oTrans.AddNewlyCreatedDBObject(oAttDef, True)

                'Create If then created before block save the attribute referance.
                Dim oAttRef As New AttributeReference()
                ' The reference is first copied from the new definition through the block
                ' transform. Its text, height, justification, position, tag, style, layer and
                ' rotation are then set directly, so they do not depend on the definition's
                ' values.
                oAttRef.SetAttributeFromBlock(oAttDef, blkRef.BlockTransform)
                blkRef.AttributeCollection.AppendAttribute(oAttRef)
                oAttRef.TextString = oValue
                oAttRef.Height = TextHeight
                oAttRef.Invisible = False
                oAttRef.Justify = AttachmentPoint.BaseLeft
                oAttRef.Position = New Point3d((textPos.X + 0.5), (textPos.Y + 0.5), 0.0)
                oAttRef.Tag = ItemIDTag

                Dim objTexStTable As TextStyleTable = oTrans.GetObject(oDocument.Database.TextStyleTableId, OpenMode.ForRead)
                ' The ISO_TEX_POS text style is applied only if the drawing has it; otherwise the
                ' reference keeps the style copied from the definition.
                If objTexStTable.Has("ISO_TEX_POS") = True Then
                    oAttRef.TextStyleId = objTexStTable("ISO_TEX_POS")
                End If

                oAttRef.LayerId = GetLayer(oDocument, oTrans, "ISO_TEX_POS")
                oAttRef.Rotation = blkRef.Rotation
                oTrans.AddNewlyCreatedDBObject(oAttRef, True)
                oTrans.Commit()
            Catch
                oTrans.Abort()
            Finally
                oTrans.Dispose()
            End Try
        End Using
    End Sub
#End Region
End Class
