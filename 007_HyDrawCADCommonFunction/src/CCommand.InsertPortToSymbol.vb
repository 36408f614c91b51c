' Adds a port marker block to a symbol already placed in the active AutoCAD drawing.
' InsertPortToSymbol asks for a port name, an optional second name and a point. It loads the
' "Port" block from the symbol library drawing when the drawing lacks it, and appends a reference
' to it inside the symbol's own block definition. If other references share that definition, it
' first gives this symbol a private copy. The port's name attribute gets its text, a height copied
' from a port already in the symbol through GetExistingPortHeight, and XData, before the point
' goes on to subsystem or plain-symbol handling such as PortPositionSymbol. All edits run in one
' transaction under a document lock and are rolled back on an AutoCAD exception.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_InsertSymbol.SymbolModify
Imports Autodesk.AutoCAD.Geometry

Partial Public Class CCommand

    ''' <summary>
    ''' Returns the "SymbolType" internal property of the component that AddComponent returns for
    ''' the entity. On an AutoCAD exception the transaction is aborted and the function falls
    ''' through without Return, so the caller gets Nothing.
    ''' </summary>
    Private Function GetApplication(ByVal SymObjId As ObjectId) As String

        Dim CurrentTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try

            Dim acBlkRef As Entity = CType(CurrentTrans.GetObject(SymObjId, OpenMode.ForRead), Entity)


            Dim returnComponent As HyDrawSystem.Component = Me.AddComponent(acBlkRef)
            Dim sType As String = returnComponent.InternalProperties.Item("SymbolType").Value
            CurrentTrans.Commit()
            Return sType
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            CurrentTrans.Abort()
        Finally
            CurrentTrans.Dispose()
        End Try



    End Function

#Region "InsertPortToSymbol"
    Private Sub InsertPortToSymbol(ByVal SymbolObjID As ObjectId)
        ' A null id makes the whole command a no-op, with no prompt and no message.
        If (Not SymbolObjID.IsNull) Then
            Dim PortName As String = "Port"
            Dim utility As New HyDrawCAD2021_Utility.CUtility
            ' The port geometry and its attribute definitions come from Port.dwg in the library's
            ' Miscellaneous Symbols folder; when that file is absent the user only sees a message
            ' and nothing is prompted or changed.
            Dim PortDwgPath As String = utility.SymbolLibraryPath & "\Miscellaneous Symbols\dwg" & "\" & PortName & ".dwg"
            If Not File.Exists(PortDwgPath) Then
                MsgBox(GetResManagerObject.GetString("PortSymbolNotExistInLibrary"), , GetResManagerObject.GetString("InsertPort"))
                Exit Sub
            End If
            Dim PortOtherName As String = String.Empty
            Dim IsOtherName As Boolean = False
            Dim sName As String = String.Empty
            Dim PromptStrOpt As New PromptStringOptions(GetResManagerObject.GetString("PortName"))
            Dim PortNameResult As PromptResult = acDoc.Editor.GetString(PromptStrOpt)
            If PortNameResult.Status = PromptStatus.OK Then
                sName = PortNameResult.StringResult
                ' The second name is asked for only when the first is not blank; a blank first
                ' name skips that prompt and leaves PortOtherName empty, yet the port is still
                ' placed. Cancelling either prompt ends the command before any change.
                If sName.Trim <> String.Empty Then
                    PromptStrOpt = New PromptStringOptions(GetResManagerObject.GetString("OtherName"))
                    PortNameResult = acDoc.Editor.GetString(PromptStrOpt)
                    If PortNameResult.Status = PromptStatus.OK Then
                        PortOtherName = PortNameResult.StringResult
                    Else
                        Exit Sub
                    End If
                End If
            Else
                Exit Sub
            End If

            Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

            Dim PromptPoint As PromptPointResult = acDoc.Editor.GetPoint(New PromptPointOptions(GetResManagerObject.GetString("SpecifyPortInsertionPoint")))
            If PromptPoint.Status = PromptStatus.OK Then
                Dim PortInsPoint As Point3d = PromptPoint.Value
                Dim acTrans As Transaction
                acTrans = acDoc.Database.TransactionManager.StartTransaction()
                ' The lock and the transaction are both released in Finally, whether the edit
                ' commits or aborts.
                Dim docLock As DocumentLock = acDoc.LockDocument()

                Try
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    'Insert a block table record into the passed in data base
                    Dim sourceId As ObjectId
                    Dim symBlkdef As BlockTableRecord

                    ' A Port definition already in the drawing is reused; otherwise Port.dwg is
                    ' read into a side database, inserted as a new block definition and renamed
                    ' "Port" so later insertions and GetExistingPortHeight find it by name.
                    If acBlkTbl.Has(PortName) Then
                        symBlkdef = acTrans.GetObject(acBlkTbl(PortName), OpenMode.ForRead)
                        sourceId = symBlkdef.Id
                    Else
                        Using sourceDb As New Database(False, True)
                            ' Create a database to load the drawing file
                            sourceDb.ReadDwgFile(PortDwgPath, System.IO.FileShare.Read, True, "")
                            sourceId = acDoc.Database.Insert(String.Empty, sourceDb, True)
                        End Using

                        symBlkdef = acTrans.GetObject(sourceId, OpenMode.ForWrite)
                        symBlkdef.Name = PortName
                    End If

                    Dim SymBlockRef As BlockReference = acTrans.GetObject(SymbolObjID, OpenMode.ForRead)

                    Dim SymBlockTableRecord As BlockTableRecord = acTrans.GetObject(SymBlockRef.BlockTableRecord, OpenMode.ForRead)

                    Dim angle As Double = SymBlockRef.Rotation
                    Dim isSymbolInBlockEditor As Boolean = False
                    'get number of block references to the current block.
                    Dim bIds As ObjectIdCollection = SymBlockTableRecord.GetBlockReferenceIds(True, False)
                    ' Only direct references are counted. With more than one, editing the shared
                    ' definition would add the port to every instance, so the definition is
                    ' Wblocked, inserted again, given a GUID name so it cannot clash, and assigned
                    ' to this reference alone.
                    Dim ndbrefs As Integer = bIds.Count

                    If ndbrefs > 1 Then
                        Dim mblockdb As Database = acDoc.Database.Wblock(SymBlockTableRecord.ObjectId)
                        Dim mId As ObjectId = acDoc.Database.Insert(String.Empty, mblockdb, True)
                        SymBlockRef.UpgradeOpen()
                        SymBlockRef.BlockTableRecord = mId
                        SymBlockTableRecord = acTrans.GetObject(mId, OpenMode.ForWrite)
                        SymBlockTableRecord.Name = Guid.NewGuid().ToString
                        mblockdb.Dispose()
                    End If

                    If Not SymBlockTableRecord.IsWriteEnabled Then SymBlockTableRecord.UpgradeOpen()
                    Dim SymTransform As Matrix3d = SymBlockRef.BlockTransform
                    ' The picked point is in world coordinates, but the port lives inside the
                    ' symbol's definition, so it is mapped through the inverse of the reference's
                    ' transform. Example: a symbol inserted at (100,50) with no rotation or scale
                    ' turns a pick at (110,55) into (10,5) in block space.
                    PortInsPoint = PortInsPoint.TransformBy(SymTransform.Inverse)
                    Dim PortBlockRef As New BlockReference(PortInsPoint, sourceId)

                    SymBlockTableRecord.AppendEntity(PortBlockRef)
                    acTrans.AddNewlyCreatedDBObject(PortBlockRef, True)
                    Dim PortNameAttrib As AttributeReference = Nothing
                    ' Read after the new port is appended but before it gets attributes, so the
                    ' new port's empty attribute collection never matches; the height comes from a
                    ' port already in the symbol, or is 0 when there is none, in which case the
                    ' definition's height is kept.
                    Dim existingPortHeight As Double = GetExistingPortHeight(SymBlockTableRecord, acTrans)

                    Dim acEnt As Entity
                    ' Every attribute definition of the Port block gets its own AttributeReference
                    ' on the new port; only the one whose upper-cased tag equals SymbolPortNameTag
                    ' is filled in and tagged.
                    For Each Id As ObjectId In symBlkdef
                        acEnt = acTrans.GetObject(Id, OpenMode.ForWrite)
                        If TypeOf acEnt Is AttributeDefinition Then
                            Dim attDef As AttributeDefinition = CType(acEnt, AttributeDefinition)
                            Dim attRef As New AttributeReference
                            attRef.SetAttributeFromBlock(attDef, PortBlockRef.BlockTransform)
                            Dim attributeID As ObjectId = PortBlockRef.AttributeCollection.AppendAttribute(attRef)
                            acTrans.AddNewlyCreatedDBObject(attRef, True)

                            Dim attType As Double = 0

                            If attRef.Tag.ToUpperInvariant() = SymbolPortNameTag Then
                                If (PortOtherName.Trim() <> String.Empty) Then
                                    attRef.TextString = sName & "(" & PortOtherName & ")"
                                    ' attType is 2 when an other name was given and 0 otherwise;
                                    ' it is stored as the last XData value after both names.
                                    attType = 2
                                Else
                                    attRef.TextString = sName
                                End If
                                If existingPortHeight > 0 Then
                                    attRef.Height = existingPortHeight
                                End If
                                ' The attribute sits inside the symbol, which is drawn turned by
                                ' the symbol's rotation; subtracting that rotation cancels it so
                                ' the text keeps its own orientation in the drawing. Example: with
                                ' the symbol at π/2 and the attribute at 0, the attribute becomes
                                ' -π/2 and shows level.
                                attRef.Rotation = attRef.Rotation - angle

                                PortNameAttrib = attRef

                                Dim objResBuf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                                objResBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName), "DualPortName"))
                                objResBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString), sName))
                                objResBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString), PortOtherName))
                                objResBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataReal), attType))

                                ' An application name must be registered in the drawing before
                                ' XData naming it can be assigned, so RegisterXData runs before
                                ' the XData property is set.
                                RegisterXData(acTrans, objResBuf)
                                attRef.XData = objResBuf
                            End If
                        End If
                    Next

                    ' Tags the port reference itself with an XData entry under SymbolPortBlockName
                    ' that carries an empty string.
                    Dim acXDTPort As ResultBuffer = New ResultBuffer
                    acXDTPort.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, SymbolPortBlockName))
                    acXDTPort.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, ""))
                    RegisterXData(acTrans, acXDTPort)
                    PortBlockRef.UpgradeOpen()
                    PortBlockRef.XData = acXDTPort
                    SymBlockTableRecord.DowngradeOpen()
                    ' Maps the point back to world coordinates, since PortPositionSymbol compares
                    ' it with lines transformed into world space.
                    PortInsPoint = PortInsPoint.TransformBy(SymBlockRef.BlockTransform)

                    ' isSymbolInBlockEditor is always False at this point.
                    If oSymbolProperty.IsValidSubSystem(SymBlockRef) Then
                        PortPosSubSystem(SymBlockRef, PortInsPoint, PortNameAttrib, acTrans, isSymbolInBlockEditor)
                    Else
                        PortPositionSymbol(SymBlockRef, PortInsPoint, PortNameAttrib, acTrans, isSymbolInBlockEditor)
                    End If

                    SymBlockRef.UpgradeOpen()
                    ' Marks the reference's graphics as changed so the edited definition is
                    ' redrawn on the symbol.
                    SymBlockRef.RecordGraphicsModified(True)
                    SymBlockRef.DowngradeOpen()

                    acTrans.Commit()
                Catch acEx As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                    MsgBox(acEx.Message, , GetResManagerObject.GetString("InsertPort"))
                Finally
                    docLock.Dispose()
                    acTrans.Dispose()
                End Try

            End If
        End If
    End Sub
#End Region
#Region "GetExistingPortHeight"
    ''' <summary>
    ''' Scans a block definition for a nested reference to the "Port" block and returns the height
    ''' of the first of its attributes with non-blank text, whatever the tag. Dynamic references are
    ''' named from their dynamic block definition, so anonymous variants of Port still match. With
    ''' no match, or on an AutoCAD exception, the function ends without Return and yields 0.
    ''' </summary>
    Public Function GetExistingPortHeight(ByVal symBlkdef As BlockTableRecord, ByVal acTrans As Transaction) As Double

        Try
            Dim acEnt As Entity
            For Each Id As ObjectId In symBlkdef
                acEnt = acTrans.GetObject(Id, OpenMode.ForRead)
                Dim blkRef As BlockReference

                If (TypeOf (acEnt) Is BlockReference) Then
                    blkRef = CType(acEnt, BlockReference)
                    Dim blkName As String = ""
                    If (blkRef.IsDynamicBlock) Then
                        Dim btr As BlockTableRecord = TryCast(acTrans.GetObject(blkRef.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        blkName = btr.Name
                    Else
                        blkName = blkRef.Name
                    End If
                    If blkName.Equals("Port") Then
                        Dim attCol As AttributeCollection = blkRef.AttributeCollection

                        For Each attRefId As ObjectId In attCol
                            Dim attRef As AttributeReference = TryCast(acTrans.GetObject(attRefId, OpenMode.ForRead), AttributeReference)
                            If (attRef.TextString.Trim() <> String.Empty) Then
                                Return attRef.Height
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function
    ''' <summary>
    ''' Same search over model space, but only an attribute whose upper-cased tag equals
    ''' SymbolPortNameTag counts. Returns 0 when none matches; on an AutoCAD exception it falls
    ''' through, which also yields 0.
    ''' </summary>
    Public Function GetExistingPortHeight(ByVal acTrans As Transaction) As Double
        Try
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            For Each objID As ObjectId In acBlkTblRec

                Dim acEnt As DBObject = acTrans.GetObject(objID, OpenMode.ForRead)
                Dim blkRef As BlockReference
                If TypeOf acEnt Is BlockReference Then
                    blkRef = CType(acEnt, BlockReference)
                    Dim blkName As String = ""
                    If blkRef.IsDynamicBlock Then

                        Dim btr As BlockTableRecord = TryCast(acTrans.GetObject(blkRef.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)

                        blkName = btr.Name

                    Else
                        blkName = blkRef.Name

                    End If
                    If blkName.Equals("Port") Then
                        Dim attCol As AttributeCollection = blkRef.AttributeCollection

                        For Each attRefId As ObjectId In attCol

                            Dim attRef As AttributeReference = TryCast(acTrans.GetObject(attRefId, OpenMode.ForRead), AttributeReference)

                            If attRef.Tag.ToUpperInvariant().Equals(SymbolPortNameTag) Then

                                If attRef.TextString.Trim() <> String.Empty Then

                                    Return attRef.Height

                                End If


                            End If
                        Next
                    End If
                End If
            Next
            Return 0
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Collects lines in the symbol's definition that are vertical or horizontal in world space and
    ''' pass through the port point: within 0.01 across the line, with the point's along-line
    ''' coordinate, rounded to two decimals, between the rounded endpoints. Collected lines are
    ''' moved into world coordinates, handed to PortPosExplodedSymbol with all lines, then moved
    ''' back.
    ''' </summary>
    Private Sub PortPositionSymbol(ByVal SymbolblkRef As BlockReference, ByVal PortInsPoint As Point3d, ByVal PortNameAttrib As AttributeReference, ByVal acTrans As Transaction, ByVal IsOpenInEdit As Boolean)
        Dim acSymBlockTableRecord As BlockTableRecord = acTrans.GetObject(SymbolblkRef.BlockTableRecord, OpenMode.ForRead)
        Dim BlockTableEnumerator As BlockTableRecordEnumerator = acSymBlockTableRecord.GetEnumerator
        ' ConnectorIds receives every Line in the definition, whether or not it passes through the
        ' point.
        Dim ConnectorIds As ObjectIdCollection = New ObjectIdCollection
        Dim LineIds As ObjectIdCollection = New ObjectIdCollection
        While BlockTableEnumerator.MoveNext
            'check SymbolBlockTableEnumerator.Current is line
            Dim acEnt As Entity = acTrans.GetObject(BlockTableEnumerator.Current, OpenMode.ForWrite)

            If TypeOf acEnt Is Line Then
                Dim LineEnt As Line = acEnt
                Dim lineStartPt As Point3d = LineEnt.StartPoint.TransformBy(SymbolblkRef.BlockTransform)
                Dim lineEndPt As Point3d = LineEnt.EndPoint.TransformBy(SymbolblkRef.BlockTransform)
                ConnectorIds.Add(LineEnt.ObjectId)

                ' Example: a world line from (5,10) to (5,0) and a port at (5.004,3.2); X differs
                ' by under 0.01 and 3.2 lies between 10 and 0, so the ElseIf branch for endpoints
                ' in descending order collects it.
                If Math.Abs(lineStartPt.X - lineEndPt.X) < 0.01 Then
                    If Math.Abs(lineStartPt.X - PortInsPoint.X) < 0.01 Then
                        If Math.Round(PortInsPoint.Y, 2) >= Math.Round(lineStartPt.Y, 2) And Math.Round(PortInsPoint.Y, 2) <= Math.Round(lineEndPt.Y, 2) Then
                            LineIds.Add(LineEnt.ObjectId)
                            ' The line inside the definition is moved into world coordinates in
                            ' place; the loop after PortPosExplodedSymbol undoes this, otherwise
                            ' the symbol would show the line transformed twice.
                            LineEnt.TransformBy(SymbolblkRef.BlockTransform)
                        ElseIf Math.Round(PortInsPoint.Y, 2) <= Math.Round(lineStartPt.Y, 2) And Math.Round(PortInsPoint.Y, 2) >= Math.Round(lineEndPt.Y, 2) Then
                            LineIds.Add(LineEnt.ObjectId)
                            LineEnt.TransformBy(SymbolblkRef.BlockTransform)
                        End If
                    End If
                ElseIf Math.Abs(lineStartPt.Y - lineEndPt.Y) < 0.01 Then
                    If Math.Abs(lineStartPt.Y - PortInsPoint.Y) < 0.01 Then
                        If Math.Round(PortInsPoint.X, 2) >= Math.Round(lineStartPt.X, 2) And Math.Round(PortInsPoint.X, 2) <= Math.Round(lineEndPt.X, 2) Then
                            LineIds.Add(LineEnt.ObjectId)
                            LineEnt.TransformBy(SymbolblkRef.BlockTransform)
                        ElseIf Math.Round(PortInsPoint.X, 2) <= Math.Round(lineStartPt.X, 2) And Math.Round(PortInsPoint.X, 2) >= Math.Round(lineEndPt.X, 2) Then
                            LineIds.Add(LineEnt.ObjectId)
                            LineEnt.TransformBy(SymbolblkRef.BlockTransform)
                        End If
                    End If
                End If
            End If
        End While
        PortPosExplodedSymbol(LineIds, PortInsPoint, PortNameAttrib, acTrans, IsOpenInEdit, ConnectorIds, SymbolblkRef)
        ' Restores each collected line to block coordinates with the inverse of the same transform
        ' applied when it was collected.
        For Each objId As ObjectId In LineIds
            Dim acLine As Line = acTrans.GetObject(objId, OpenMode.ForWrite)
            acLine.TransformBy(SymbolblkRef.BlockTransform.Inverse)
            acLine.DowngradeOpen()
        Next
    End Sub
End Class
