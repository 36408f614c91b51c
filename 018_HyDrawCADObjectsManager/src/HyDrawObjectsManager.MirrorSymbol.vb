Imports RenneRo
Imports HyDrawCAD_Connections
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Internal
Imports HyDrawCAD_Utility.HelperClass
Imports HyDrawCADUtility.CustomXDataValue
Imports HyDrawCAD_InsertSymbol

Partial Public Class HyDrawObjectsManager
    Implements IExtensionApplication

#Region "Class level variables"
#End Region

#Region "Mirror current Schematics"
    ''' <summary>
    ''' Mirrors one symbol. Block references other than terminators get their attributes, port names
    ''' and definition texts flipped. Envelope and connector polylines get their own display texts
    ''' flipped.
    ''' </summary>
    Private Sub MirrorSingleSymbol(oEntity As Entity, acTrans As Transaction, oMiirrorText As Boolean, IsChildSymbol As Boolean, oRotation As Double, IsErased As Boolean, oSymbolProperty As SymbolProperty, oConnectionProperty As ConnectionProperties, oCollecion As ObjectIdCollection)
        Dim IsFlipY As Boolean
        If TypeOf oEntity Is BlockReference Then
            If Not oSymbolProperty.IsHyDrawTerminator(oEntity) Then
                Dim oBlkRef As BlockReference = oEntity
                Dim BlkTmpRecord As BlockTableRecord = acTrans.GetObject(oBlkRef.BlockTableRecord, OpenMode.ForWrite)

                If IsChildSymbol Then
                    'Sample scenario
                    'Left click on cabinet, then Square 38 at zone 4, flipbar will not work on the schematics.
                    'This way we clone all child blocks, before mirroring the symbol, because by inserting these cloned blocks to the current drawing, AutoCAD will not update and recalculates its connection assosiated objetcs.
                    'When updating connections AutoCAD gets the insertion point from the container objects (rectangle or text object). But when a symbol is inside a cabinet, those containers are not BlockReferences.
                    'This is why it will not update their connections. But the child blocks inside would update their internal connections (AutoCAD BlockReference conectivity) but it will not trigger an update for their employer blocks.
                    'When we clone these blocks, AutoCAD treates these new blocks as new ones, so they will trigger their container update as well (connected wires assosiated to the symbol).
                    'So when cloning inside symbols, AutoCAD updates them and triggers other connected items (like wires assosiated to the symbol) to be updated as well.
                    If BlkTmpRecord.GetBlockReferenceIds(True, False).Count > 0 Then
                        ' Wblock copies the shared definition into a separate database. Inserting
                        ' it back creates a new definition, so this reference can change without
                        ' touching others. For child symbols any reference triggers the clone, as
                        ' the comment above explains.
                        Dim BlkClone As Database = ActiveDWGDocument.Database.Wblock(BlkTmpRecord.ObjectId)
                        ' Port definitions are never re-pointed; their cloned database is still
                        ' disposed.
                        If BlkTmpRecord.Name <> "Port" Then
                            Dim AutoCADid As ObjectId = ActiveDWGDocument.Database.Insert(String.Empty, BlkClone, True)
                            oBlkRef.UpgradeOpen()
                            oBlkRef.BlockTableRecord = AutoCADid
                            BlkTmpRecord = acTrans.GetObject(AutoCADid, OpenMode.ForWrite)
                            ' A fresh GUID name keeps the inserted definition from clashing with
                            ' existing block names.
                            BlkTmpRecord.Name = Guid.NewGuid.ToString()
                        End If
                        BlkClone.Dispose()
                    End If
                Else
                    'Cloning Blocks causes duplicate external references in drawing
                    'when changing user ID (fixing user ID twice and changing back
                    ' to original user ID will cause more than 1 external reference
                    'in drawing even after purgeing them
                    If IsErased And oMiirrorText = True Then

                    ElseIf BlkTmpRecord.GetBlockReferenceIds(True, False).Count > 1 Then
                        ' Outside child symbols, a definition is cloned only when more than one
                        ' reference uses it, since the loop below edits the definition's own MText
                        ' and DBText, which every reference shows. When the symbol is erased and
                        ' text mirroring is on, no clone is made.
                        Dim BlkClone As Database = ActiveDWGDocument.Database.Wblock(BlkTmpRecord.ObjectId)
                        If BlkTmpRecord.Name <> "Port" Then
                            Dim AutoCADid As ObjectId = ActiveDWGDocument.Database.Insert(String.Empty, BlkClone, True)
                            oBlkRef.UpgradeOpen()
                            oBlkRef.BlockTableRecord = AutoCADid
                            BlkTmpRecord = acTrans.GetObject(AutoCADid, OpenMode.ForWrite)
                            BlkTmpRecord.Name = Guid.NewGuid.ToString()
                        End If
                        BlkClone.Dispose()
                    End If
                End If
                ' Must run before SaveRotationInXData, because it compares the current rotation
                ' with the value stored on the previous run.
                GetFlipAxis(oRotation, IsFlipY, oBlkRef)

                'This part keeps the rotation info of symbol and saves in XData of BlockReference 
                'Lines one by one command bar creates child blocks around a 
                'symbol if you concatenate it. Also there is an incompatiblity with other developers in projects, that 
                'when a symbol is named, when ever the symbol is moved, AutoCAD reports it as moved only while child blocks are reported as erased and inserted.
                If oRotation.ToString = Math.PI.ToString Or oRotation.ToString = "0" Then
                    ' Rotations are compared as strings, so only exactly 0 or the Math.PI string
                    ' is stored; any other angle leaves the previous XData in place.
                    SaveRotationInXData(oBlkRef, oRotation.ToString) 'Save new rotation in XData
                End If

                Dim AttCollection As AttributeCollection
                Dim Component As Collection = New Collection()
                Dim _PointMin As Point3d
                Dim _PointMax As Point3d
                Dim InsPoint As Point3d
                ' Attributes belong to this reference, so they change only when text mirroring is
                ' asked for or for child symbols; the definition contents below are mirrored in
                ' every case.
                If oMiirrorText Or IsChildSymbol Then
                    AttCollection = oBlkRef.AttributeCollection
                    For Each AttId As ObjectId In AttCollection
                        Dim AttributeRef As AttributeReference = acTrans.GetObject(AttId, OpenMode.ForWrite)
                        If AttributeRef.TextString <> "" Then
                            Dim ext As Extents3d = AttributeRef.GeometricExtents
                            _PointMin = ext.MinPoint
                            _PointMax = ext.MaxPoint
                            If IsFlipY Then
                                ' The axis spans the text's own extents, so the text flips in
                                ' place. Example: extents (2,1)-(12,5) give axis (2,3)-(12,3) when
                                ' flipping in Y, and (7,1)-(7,5) otherwise.
                                InsPoint = New Point3d(ext.MinPoint.X, ext.MinPoint.Y + (ext.MaxPoint.Y - ext.MinPoint.Y) / 2, 0)
                                _PointMax = New Point3d(ext.MaxPoint.X, InsPoint.Y, 0)
                            Else
                                InsPoint = New Point3d(ext.MinPoint.X + (ext.MaxPoint.X - ext.MinPoint.X) / 2, ext.MinPoint.Y, 0)
                                _PointMax = New Point3d(InsPoint.X, ext.MaxPoint.Y, 0)
                            End If

                            Dim axis As Line3d = New Line3d(InsPoint, _PointMax)
                            Dim mirmat As Matrix3d = Matrix3d.Mirroring(axis)
                            AttributeRef.TransformBy(mirmat)
                        End If
                    Next
                End If
                ' This walks the definition, not the reference, so every reference of this
                ' definition sees these edits; hence the cloning above.
                Dim BlkIter As BlockTableRecordEnumerator = BlkTmpRecord.GetEnumerator()
                Do While BlkIter.MoveNext = True
                    Dim ent As Entity = acTrans.GetObject(BlkIter.Current, OpenMode.ForWrite)
                    If TypeOf ent Is BlockReference Then
                        Dim BlkRef As BlockReference = ent
                        Dim BlkName As String = ""
                        ' Dynamic block references point to anonymous definitions, so the name for
                        ' the port test is taken from the dynamic definition.
                        If BlkRef.IsDynamicBlock Then
                            Dim dynamicBlockRec As BlockTableRecord = acTrans.GetObject(BlkRef.DynamicBlockTableRecord, OpenMode.ForRead)
                            BlkName = dynamicBlockRec.Name
                        Else
                            BlkName = BlkRef.Name
                        End If
                        If BlkName.ToUpperInvariant = "PORT" Then
                            Component = New Collection()
                            AttCollection = BlkRef.AttributeCollection
                            For Each AttId As ObjectId In AttCollection
                                Dim AttribRef As AttributeReference = acTrans.GetObject(AttId, OpenMode.ForWrite)
                                ' Only the PORT_NAME attribute of a port is flipped; other port
                                ' attributes stay as they are.
                                If AttribRef.Tag.ToUpperInvariant = "PORT_NAME" Then
                                    If AttribRef.TextString <> "" Then
                                        Dim ext As Extents3d = AttribRef.GeometricExtents
                                        _PointMax = ext.MaxPoint
                                        _PointMin = ext.MinPoint

                                        If IsFlipY Then
                                            InsPoint = New Point3d(_PointMin.X, _PointMin.Y + (_PointMax.Y - _PointMin.Y) / 2, 0)
                                            _PointMax = New Point3d(_PointMax.X, InsPoint.Y, 0)
                                        Else
                                            InsPoint = New Point3d(_PointMin.X + (_PointMax.X - _PointMin.X) / 2, _PointMin.Y, 0)
                                            _PointMax = New Point3d(InsPoint.X, _PointMax.Y, 0)
                                        End If

                                        Dim axis As Line3d = New Line3d(InsPoint, _PointMax)
                                        Dim mirmat As Matrix3d = Matrix3d.Mirroring(axis)
                                        AttribRef.TransformBy(mirmat)
                                    End If
                                End If
                            Next
                        End If
                    ElseIf TypeOf ent Is MText Then
                        Dim oMText As MText = ent
                        Dim ext As Extents3d = oMText.GeometricExtents
                        _PointMax = ext.MaxPoint
                        _PointMin = ext.MinPoint
                        If IsFlipY Then
                            InsPoint = New Point3d(_PointMin.X, _PointMin.Y + (_PointMax.Y - _PointMin.Y) / 2, 0)
                            _PointMax = New Point3d(_PointMax.X, InsPoint.Y, 0)
                        Else
                            InsPoint = New Point3d(_PointMin.X + (_PointMax.X - _PointMin.X) / 2, _PointMin.Y, 0)
                            _PointMax = New Point3d(InsPoint.X, _PointMax.Y, 0)
                        End If
                        Dim axis As Line3d = New Line3d(InsPoint, _PointMax)
                        Dim mirmat As Matrix3d = Matrix3d.Mirroring(axis)
                        oMText.TransformBy(mirmat)
                    ElseIf TypeOf ent Is DBText Then
                        Dim oText As DBText = ent
                        If IsFlipY Then
                            ' DBText is flipped through its mirror flag, so its position stays
                            ' put; the flag is set, not toggled.
                            oText.IsMirroredInY = True
                        Else
                            oText.IsMirroredInX = True
                        End If
                    End If
                Loop
            End If
        ElseIf TypeOf oEntity Is Polyline Then
            Dim Components As Collection = New Collection()
            If oSymbolProperty.IsEnvelope(oEntity) Then
                Components = oSymbolProperty.GetEnvDisplayTextHandles(oEntity)
            ElseIf oSymbolProperty.IsHyDrawConnector(oEntity) Then
                Components = oConnectionProperty.GetConnectionDisplayTextHandles(oEntity)
            End If
            If oMiirrorText Or IsChildSymbol Then
                For Each ComponetHandle As String In Components
                    Dim HandleName As String = String.Empty
                    Dim InternalName As String = String.Empty
                    Dim DisplayID As ObjectId = ObjectId.Null
                    Try
                        ' Display text handles are held as decimal strings. A handle not found in
                        ' the drawing leaves DisplayID null, and that text is skipped.
                        DisplayID = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Handle(CLng(ComponetHandle)), 0)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                    If Not DisplayID.IsNull Then
                        Dim DisplayText As Entity = acTrans.GetObject(DisplayID, OpenMode.ForWrite)
                        If TypeOf DisplayText Is DBText Then
                            Dim oText As DBText = DisplayText
                            HandleName = oSymbolProperty.GetEnvHandleOfDisplayText(oText)
                            InternalName = GetInternalNameofDBText(oText)
                        ElseIf TypeOf DisplayText Is MText Then
                            Dim oMText As MText = DisplayText
                            HandleName = oConnectionProperty.GetLineHandleOfDispText(oMText)
                        End If
                        Dim IsDiplayTextInsideSymbol As Boolean = False
                        ' For erased symbols, the caller's collection decides ownership. Otherwise
                        ' a text belongs to this polyline when its stored owner handle equals this
                        ' handle in decimal form, and ITEMID and ACCESSORYID texts are excluded.
                        ' MText gets no internal name here, so only the handle test applies to it.
                        If IsErased Then
                            If oCollecion.Contains(DisplayID) Then
                                IsDiplayTextInsideSymbol = True
                            Else
                                IsDiplayTextInsideSymbol = False
                            End If
                        Else
                            If InternalName.ToUpperInvariant <> "ITEMID" And Not InternalName.ToUpperInvariant.StartsWith("ACCESSORYID") And HandleName = oEntity.Handle.Value.ToString Then
                                IsDiplayTextInsideSymbol = True
                            Else
                                IsDiplayTextInsideSymbol = False
                            End If
                        End If
                        If IsDiplayTextInsideSymbol Then
                            ' On the polyline path the axis depends only on the sign of the
                            ' rotation; GetFlipAxis is not used here.
                            If oRotation > 0 Then
                                IsFlipY = True
                            Else
                                IsFlipY = False
                            End If

                            Dim ext As Extents3d = DisplayText.GeometricExtents
                            Dim _PointMin As Point3d = ext.MinPoint
                            Dim _PointMax As Point3d = ext.MaxPoint
                            Dim InsPoint As Point3d
                            If IsFlipY Then
                                InsPoint = New Point3d(_PointMin.X, _PointMin.Y + (_PointMax.Y - _PointMin.Y) / 2, 0)
                                _PointMax = New Point3d(_PointMax.X, InsPoint.Y, 0)
                            Else
                                InsPoint = New Point3d(_PointMin.X + (_PointMax.X - _PointMin.X) / 2, _PointMin.Y, 0)
                                _PointMax = New Point3d(InsPoint.X, _PointMax.Y, 0)
                            End If
                            Dim axis As Line3d = New Line3d(InsPoint, _PointMax)
                            Dim mirmat As Matrix3d = Matrix3d.Mirroring(axis)
                            DisplayText.TransformBy(mirmat)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub GetFlipAxis(oRotation As Double, ByRef IsFlipY As Boolean, oBlkRef As BlockReference)
        'This part keeps the rotation info of symbol and saves in XData of BlockReference 
        'Lines one by one command bar creates child blocks around a 
        'symbol if you concatenate it. Also there is an incompatiblity with other developers in projects, that 
        'when a symbol is named, when ever the symbol is moved, AutoCAD reports it as moved only while child blocks are reported as erased and inserted.
        Dim isChangedAngle As String = ReadRotationFromXData(oBlkRef)
        ' Rotation above zero flips across the horizontal axis unless the stored rotation equals
        ' the current one. Rotation zero flips across the horizontal axis only if PI was stored. A
        ' zero X scale or a negative rotation always gives a vertical-axis flip.
        If oBlkRef.ScaleFactors.X <> 0 And oRotation > 0 Then
            If isChangedAngle = oRotation.ToString Then
                IsFlipY = False
            Else
                IsFlipY = True
            End If
        Else
            If oBlkRef.ScaleFactors.X <> 0 And oRotation = 0 Then
                If isChangedAngle = Math.PI.ToString Then
                    IsFlipY = True
                Else
                    IsFlipY = False
                End If
            Else
                IsFlipY = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the stored text as is. Callers compare it with Double.ToString, so both sides must
    ''' be formatted the same way.
    ''' </summary>
    Private Function ReadRotationFromXData(oEntity As BlockReference) As String
        Dim Appname As String = "HyDrawRotation"
        Dim oBuffer As ResultBuffer = oEntity.GetXDataForApplication(Appname)
        Return GetStrFromBuffer(oBuffer)
    End Function

    Private Sub SaveRotationInXData(oSymbol As BlockReference, oRotation As String)
        Dim AppName As String = "HyDrawRotation"
        ' This is a separate transaction on the active document. Any failure aborts it, and the
        ' rotation is not saved, with no error raised.
        Using acTrans As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction()
            Try
                'Registered applications table record
                Dim acRegAppTbl As RegAppTable
                acRegAppTbl = acTrans.GetObject(ActiveDWGDocument.Database.RegAppTableId, OpenMode.ForWrite)

                'Check to see whether application name is already loaded
                If Not acRegAppTbl.Has(AppName) Then
                    Dim acRegAppTblRec As RegAppTableRecord
                    acRegAppTblRec = New RegAppTableRecord

                    'Add new app name
                    acRegAppTblRec.Name = AppName
                    acRegAppTbl.Add(acRegAppTblRec)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                End If

                'Create xdata for the object
                Dim AppValueCol As New ResultBuffer()
                AppValueCol.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))

                Dim oEncode As System.Text.UTF8Encoding
                oEncode = New System.Text.UTF8Encoding()

                ' The rotation text is stored as a UTF-8 binary chunk; ReadRotationFromXData reads
                ' it back under the same application name.
                AppValueCol.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, oEncode.GetBytes(oRotation)))

                Dim WasWriteEnabled As Boolean = oSymbol.IsWriteEnabled
                If Not WasWriteEnabled Then oSymbol.UpgradeOpen()
                oSymbol.XData = AppValueCol
                If Not WasWriteEnabled Then oSymbol.DowngradeOpen()

                'Commit Change
                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the internal name (IntName) from HyDrawEnvText extended data
    ''' </summary>
    ''' <param name="propText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetInternalNameofDBText(propText As DBText) As String
        Try
            ' Missing XData or a missing IntName element yields an empty string.
            Dim EnvTextXData As ResultBuffer = propText.GetXDataForApplication("HyDrawEnvText")
            If Not EnvTextXData Is Nothing Then
                Dim test As String = GetStrFromBuffer(EnvTextXData)
                Dim Doc As XDocument = XDocument.Parse(test)
                Dim IntName As XElement = Doc.Descendants("IntName").ElementAtOrDefault(0)
                If IntName Is Nothing Then Return String.Empty
                Return IntName.Value.ToString
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return String.Empty

    End Function


    ''' <summary>
    ''' Mirrors current Schematics
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MirrorSchematics()
        ' Only one collection is handled per call. New symbols win, and modified objects are
        ' mirrored only when there are no new symbols.
        If NewSymbols.Count > 0 Then
            MirrorSelectesSymbols(NewSymbols, False)
        ElseIf ModifiedObjects.Count > 0 Then
            MirrorSelectesSymbols(ModifiedObjects, True)
        End If
        ' Redraw and regenerate so the changed text shows at once.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.UpdateScreen()
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Regen()
    End Sub
#End Region

End Class
