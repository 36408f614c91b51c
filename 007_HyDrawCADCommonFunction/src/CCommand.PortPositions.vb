' Inserts a port symbol at a picked point and moves its name attribute beside the symbol geometry
' the port lands on. The Port command runs InsertPortInEdit, which prompts for a name, an optional
' second name and a point. It then reuses or imports the "Port" block definition, scales the new
' reference, fills its name attribute and xdata, and passes the entities crossing the point to
' PortNamePos. PortNamePos sends each subsystem or symbol block reference to its own handler and
' otherwise passes plain lines to PortPosExplodedSymbol. All of this runs in the one transaction
' InsertPortInEdit opens, which is committed only after positioning finishes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility
Imports HyDrawSystem.Utilities
Imports System.IO

Partial Public Class CCommand

    '-----------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------
    Private Sub PortPosSubSystem(ByVal SymbolblkRef As BlockReference, _
                                 ByVal PortInsPoint As Point3d, _
                                 ByVal PortNameAttrib As AttributeReference, _
                                 ByVal acTrans As Transaction, _
                                 ByVal IsOpenForEdit As Boolean)

        ' Looks for the first polyline in the block definition that carries envelope xdata and
        ' splits it into temporary Line segments inside that definition. It keeps the segments
        ' that are horizontal or vertical in world coordinates and pass through the port point.
        ' The definition is opened for write because the temporary segments are appended to it.
        Dim blkTb As BlockTableRecord
        blkTb = acTrans.GetObject(SymbolblkRef.BlockTableRecord, OpenMode.ForWrite)

        Dim btEnum As BlockTableRecordEnumerator
        btEnum = blkTb.GetEnumerator
        ' objIdCollection receives only the segments the port sits on; objIdCollection1 receives
        ' every temporary segment so the Finally block can erase them all.
        Dim objIdCollection As New ObjectIdCollection
        Dim objIdCollection1 As New ObjectIdCollection
        Dim blkEntStPt As New Point3d
        Dim blkEntEndPt As New Point3d
        Dim acLine As Line

        Try
            While btEnum.MoveNext

                Dim ent As Entity = acTrans.GetObject(btEnum.Current, OpenMode.ForWrite)


                If TypeOf ent Is Polyline Then
                    Dim pLine As Polyline = ent

                    Dim oResBuf As ResultBuffer
                    oResBuf = pLine.GetXDataForApplication(EnvelopeXdataAppName)

                    If Not oResBuf Is Nothing Then
                        Dim i As Integer

                        For i = 0 To pLine.NumberOfVertices - 1

                            ' When i is the last vertex, the segment runs back to vertex 0, so a
                            ' 4-vertex polyline always yields 4 segments (0-1, 1-2, 2-3, 3-0),
                            ' whether or not the polyline is flagged closed.
                            If pLine.NumberOfVertices > i + 1 Then
                                acLine = New Line(pLine.GetPoint3dAt(i), pLine.GetPoint3dAt(i + 1))
                                blkTb.AppendEntity(acLine)
                                acTrans.AddNewlyCreatedDBObject(acLine, True)
                                objIdCollection1.Add(acLine.ObjectId)
                                acLine.UpgradeOpen()
                            Else
                                acLine = New Line(pLine.GetPoint3dAt(i), pLine.GetPoint3dAt(0))
                                blkTb.AppendEntity(acLine)
                                acTrans.AddNewlyCreatedDBObject(acLine, True)
                                objIdCollection1.Add(acLine.ObjectId)
                                acLine.UpgradeOpen()
                            End If


                            ' The segment endpoints are moved from block coordinates into world
                            ' coordinates so they can be compared with PortInsPoint, which is a
                            ' world point.
                            blkEntStPt = acLine.StartPoint
                            blkEntStPt = blkEntStPt.TransformBy(SymbolblkRef.BlockTransform)

                            blkEntEndPt = acLine.EndPoint
                            blkEntEndPt = blkEntEndPt.TransformBy(SymbolblkRef.BlockTransform)
                            ' Vertical case: the segment's X ends must agree within 0.01 and the
                            ' port's X must match within 0.01. Y is then range-checked in both
                            ' orders because the segment may run up or down. Example: segment
                            ' (5,0)-(5,10), port (5.004,3): 0.004 < 0.01 and 3 lies in 0..10, so
                            ' the segment is kept.
                            If Math.Abs(blkEntStPt.X - blkEntEndPt.X) < 0.01 Then
                                If Math.Abs(blkEntStPt.X - PortInsPoint.X) < 0.01 Then
                                    If Math.Round(PortInsPoint.Y, 2) >= Math.Round(blkEntStPt.Y, 2) And _
                                       Math.Round(PortInsPoint.Y, 2) <= Math.Round(blkEntEndPt.Y, 2) Then
                                        objIdCollection.Add(acLine.ObjectId)
                                        ' A matching segment is itself moved into world
                                        ' coordinates, so the collection passed on holds
                                        ' world-positioned lines; non-matching segments stay in
                                        ' block coordinates.
                                        acLine.TransformBy(SymbolblkRef.BlockTransform)
                                    ElseIf Math.Round(PortInsPoint.Y, 2) <= Math.Round(blkEntStPt.Y, 2) And _
                                           Math.Round(PortInsPoint.Y, 2) >= Math.Round(blkEntEndPt.Y, 2) Then
                                        objIdCollection.Add(acLine.ObjectId)
                                        acLine.TransformBy(SymbolblkRef.BlockTransform)
                                    End If
                                End If
                            ElseIf Math.Abs(blkEntStPt.Y - blkEntEndPt.Y) < 0.01 Then
                                If Math.Abs(blkEntStPt.Y - PortInsPoint.Y) < 0.01 Then
                                    If Math.Round(PortInsPoint.X, 2) >= Math.Round(blkEntStPt.X, 2) And _
                                       Math.Round(PortInsPoint.X, 2) <= Math.Round(blkEntEndPt.X, 2) Then
                                        objIdCollection.Add(acLine.ObjectId)
                                        acLine.TransformBy(SymbolblkRef.BlockTransform)
                                    ElseIf Math.Round(PortInsPoint.X, 2) <= Math.Round(blkEntStPt.X, 2) And _
                                           Math.Round(PortInsPoint.X, 2) >= Math.Round(blkEntEndPt.X, 2) Then
                                        objIdCollection.Add(acLine.ObjectId)
                                        acLine.TransformBy(SymbolblkRef.BlockTransform)
                                    End If
                                End If
                            End If
                        Next
                        ' Only the first polyline carrying envelope xdata is examined; the
                        ' remaining entities of the definition are skipped.
                        Exit While
                    End If
                End If

            End While

            ' The matched segments, all temporary segment ids and the block reference are handed
            ' on together.
            PortPosExplodedSymbol(objIdCollection, PortInsPoint, _
                                    PortNameAttrib, _
                                    acTrans, IsOpenForEdit, objIdCollection1, SymbolblkRef)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' The exception is rethrown unchanged so the caller decides on aborting, and the
            ' Finally block still runs first.
            Throw
        Finally
            ' Erasing the temporary segments here leaves the block definition with its original
            ' entities, whether or not the call above succeeded.
            For Each lineId As ObjectId In objIdCollection1
                Dim tmpLine As Line = acTrans.GetObject(lineId, OpenMode.ForWrite)
                tmpLine.Erase()
            Next
        End Try

    End Sub

    '-----------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------
    Private Sub PortPosSymbol(ByVal SymbolblkRef As BlockReference, _
                              ByVal PortInsPoint As Point3d, _
                              ByVal PortNameAttrib As AttributeReference, _
                              ByVal acTrans As Transaction)

        ' Finds the first Line in the symbol definition that has an endpoint within 0.1 of the
        ' port point in world coordinates. It moves that line into world coordinates for the
        ' placement math, positions the name attribute according to the line's direction, then
        ' moves the line back.
        Dim blkTb As BlockTableRecord
        blkTb = acTrans.GetObject(SymbolblkRef.BlockTableRecord, OpenMode.ForRead)

        Dim btEnum As BlockTableRecordEnumerator
        btEnum = blkTb.GetEnumerator

        Dim acLine As Line = Nothing
        While btEnum.MoveNext
            ' Entities are opened for write because the matched definition line is transformed in
            ' place below.
            Dim ent As Entity = acTrans.GetObject(btEnum.Current, OpenMode.ForWrite)


            If TypeOf ent Is Line Then
                Dim entLine As Line = ent
                If PortInsPoint.DistanceTo(entLine.StartPoint.TransformBy(SymbolblkRef.BlockTransform)) < 0.1 Or _
                    PortInsPoint.DistanceTo(entLine.EndPoint.TransformBy(SymbolblkRef.BlockTransform)) < 0.1 Then
                    acLine = entLine
                    Exit While
                End If
            End If

        End While

        If Not acLine Is Nothing Then
            ' Transforms the definition's own line, not a copy; the inverse at the end of the
            ' method restores it, so both steps must stay paired.
            acLine.TransformBy(SymbolblkRef.BlockTransform)
        End If

        If Not PortNameAttrib Is Nothing Then

            ' Refreshing alignment first makes GeometricExtents reflect the attribute's current
            ' position before it is measured.
            PortNameAttrib.AdjustAlignment(acDoc.Database)
            Dim PortNameExtents As Extents3d = PortNameAttrib.GeometricExtents
            Dim PortNamePos As Double = 0.75

            ' Default target for the text's lower-left corner: 0.75 right of and above the port.
            ' Example: port (10,20) gives (10.75,20.75).
            Dim PortNamePosPt As New Point3d(PortInsPoint.X + PortNamePos, PortInsPoint.Y + PortNamePos, 0.0)

            If Not acLine Is Nothing Then

                Dim IsStart As Boolean = False
                ' If the port is within 0.01 of neither end, IsStart stays False and the port is
                ' handled as if it sat at the end point.
                If PortInsPoint.DistanceTo(acLine.StartPoint) < 0.01 Then
                    IsStart = True
                ElseIf PortInsPoint.DistanceTo(acLine.EndPoint) < 0.01 Then
                    IsStart = False
                End If

                ' Horizontal line: IsX is True when the line extends from the port toward +X,
                ' which keeps the text up and to the right. Otherwise the text is shifted left by
                ' the offset plus its own width.
                If Math.Abs(acLine.EndPoint.Y - acLine.StartPoint.Y) < 0.01 Then

                    Dim IsX As Boolean = True

                    If IsStart = True Then
                        If acLine.EndPoint.X > acLine.StartPoint.X Then
                            IsX = True
                        Else
                            IsX = False
                        End If
                    Else
                        If acLine.StartPoint.X > acLine.EndPoint.X Then
                            IsX = True
                        Else
                            IsX = False
                        End If
                    End If
                    If IsX = True Then
                        ' The displacement is the vector from the text's current lower-left extent
                        ' to the target, so the alignment point moves by exactly the amount needed
                        ' to put the text's corner on the target.
                        PortNameAttrib.AlignmentPoint = PortNameAttrib.AlignmentPoint.TransformBy(Matrix3d.Displacement(PortNameExtents.MinPoint.GetVectorTo(PortNamePosPt)))
                    Else
                        ' Example: port (10,20), text width 3 gives lower-left (10-0.75-3, 20.75)
                        ' = (6.25,20.75).
                        PortNamePosPt = New Point3d(PortInsPoint.X - PortNamePos - (PortNameExtents.MaxPoint.X - PortNameExtents.MinPoint.X), _
                                                    PortInsPoint.Y + PortNamePos, 0.0)
                        PortNameAttrib.AlignmentPoint = PortNameAttrib.AlignmentPoint.TransformBy(Matrix3d.Displacement(PortNameExtents.MinPoint.GetVectorTo(PortNamePosPt)))
                    End If
                Else

                    ' Any line that is not horizontal is treated as vertical. IsY is True when the
                    ' line extends downward from the port, whether the port is at its start or its
                    ' end.
                    Dim IsY As Boolean = True

                    If IsStart = True Then
                        If acLine.StartPoint.Y > acLine.EndPoint.Y Then
                            IsY = True
                        Else
                            IsY = False
                        End If
                    Else
                        If acLine.EndPoint.Y > acLine.StartPoint.Y Then
                            IsY = True
                        Else
                            IsY = False
                        End If
                    End If
                    If IsY = True Then
                        ' Line goes down: the text is placed left of and below the port. Example:
                        ' port (10,20), width 3, height 1 gives lower-left (6.25,18.25).
                        PortNamePosPt = New Point3d(PortInsPoint.X - PortNamePos - (PortNameExtents.MaxPoint.X - PortNameExtents.MinPoint.X), _
                                              PortInsPoint.Y - PortNamePos - (PortNameExtents.MaxPoint.Y - PortNameExtents.MinPoint.Y), 0.0)
                        PortNameAttrib.AlignmentPoint = PortNameAttrib.AlignmentPoint.TransformBy(Matrix3d.Displacement(PortNameExtents.MinPoint.GetVectorTo(PortNamePosPt)))
                    Else
                        ' Line goes up: the text is placed left of and above the port, at the same
                        ' X as the downward case.
                        PortNamePosPt = New Point3d(PortInsPoint.X - PortNamePos - (PortNameExtents.MaxPoint.X - PortNameExtents.MinPoint.X), _
                       PortInsPoint.Y + PortNamePos, 0.0)
                        PortNameAttrib.AlignmentPoint = PortNameAttrib.AlignmentPoint.TransformBy(Matrix3d.Displacement(PortNameExtents.MinPoint.GetVectorTo(PortNamePosPt)))
                    End If
                End If
            End If
        End If

        If Not acLine Is Nothing Then
            ' Undoes the earlier transform so the definition line returns to block coordinates.
            acLine.TransformBy(SymbolblkRef.BlockTransform.Inverse)
        End If

    End Sub

    ''' <summary>
    ''' The AutoCAD command "Port" only calls InsertPortInEdit, so the insertion can also be started
    ''' from code.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("Port")> _
    Public Sub PortCommand()
        InsertPortInEdit()
    End Sub

    '-----------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------
    Public Sub InsertPortInEdit()
        Dim SymbolblkRef As BlockReference
        Dim PortName As String = String.Empty
        Dim UnitType As EnumUnitType
        Dim blkName As String = "Port"
        Dim PortPathNFile As String

        Dim oUtility As New HyDrawCAD2021_Utility.CUtility

        ' The port drawing must exist in the symbol library; without it the command stops before
        ' any prompt or database change.
        PortPathNFile = oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\dwg\" & "Port.dwg"
        If Not File.Exists(PortPathNFile) Then
            MsgBox(GetResManagerObject().GetString("PortSymbolNotExistInLibrary"), MsgBoxStyle.OkOnly, GetResManagerObject().GetString("InsertPort"))
            Exit Sub
        End If

        ' The drawing settings supply the unit type, which decides the scale, and a fallback text
        ' height.
        Dim oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)


        With oSettings
            UnitType = .DrawingUnit
        End With


        Dim PortNameOriginal As String = String.Empty
        Dim PromptPortname As New PromptStringOptions(GetResManagerObject().GetString("PortName"))

        Dim PromptNameRes As PromptResult
        PromptNameRes = acDoc.Editor.GetString(PromptPortname)

        If PromptNameRes.Status <> PromptStatus.OK Then
            Exit Sub
        Else
            PortNameOriginal = PromptNameRes.StringResult

            ' An empty first name ends the command silently. The second prompt disallows spaces,
            ' so pressing space ends input, and an empty second name is accepted.
            If PortNameOriginal <> String.Empty Then

                PromptPortname = New PromptStringOptions(GetResManagerObject().GetString("OtherName"))
                PromptPortname.AllowSpaces = False
                PromptNameRes = acDoc.Editor.GetString(PromptPortname)
                If PromptNameRes.Status <> PromptStatus.OK Then
                    'code for invalid input. 
                    Exit Sub
                Else
                    PortName = PromptNameRes.StringResult
                End If
            Else
                Exit Sub
            End If

        End If

        Dim IsFlip As Boolean = False

        ' Focus is moved to the drawing view before the point prompt.
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
        Dim PromptPoint As New PromptPointOptions(GetResManagerObject().GetString("SpecifyPortInsertionPoint"))
        Dim PromtPointRes As PromptPointResult = acDoc.Editor.GetPoint(PromptPoint)

        If PromtPointRes.Status <> PromptStatus.OK Then Exit Sub

        Dim InputPos As Point3d
        InputPos = PromtPointRes.Value

        Autodesk.AutoCAD.Internal.Utils.PostCommandPrompt()
        ' The transaction is started before the exclusive document lock; the Finally block
        ' disposes the lock and then the transaction.
        Dim AcTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim acDocLock As DocumentLock
        acDocLock = acDoc.LockDocument(DocumentLockMode.ExclusiveWrite, Nothing, Nothing, False)
        Try

            Dim blkTb As BlockTable
            blkTb = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim modelSpace As BlockTableRecord
            modelSpace = acTrans.GetObject(blkTb(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim PortBlock As BlockTableRecord
            Dim PortId As ObjectId

            ' An existing "Port" definition is reused. Otherwise the library drawing is read into
            ' a side database, inserted as a new block definition and renamed "Port", so later
            ' runs take the reuse branch. The side database is disposed even if the read fails.
            If blkTb.Has(blkName) Then
                PortBlock = acTrans.GetObject(blkTb(blkName), OpenMode.ForRead)
                PortId = PortBlock.Id
            Else
                Dim objectBlockDb As New Database(False, True)
                Try
                    objectBlockDb.ReadDwgFile(PortPathNFile, FileShare.Read, True, "")
                    PortId = acDoc.Database.Insert("", objectBlockDb, True)
                Finally
                    objectBlockDb.Dispose()
                End Try
                PortBlock = acTrans.GetObject(PortId, OpenMode.ForWrite)
                PortBlock.Name = blkName
            End If


            ' A height from existing ports keeps new port names the same size; zero is treated as
            ' none found and replaced by the settings text size.
            Dim PortNameHeight As Double = GetExistingPortHeight(acTrans)

            If PortNameHeight = 0 Then
                PortNameHeight = oSettings.DisplayTextSize
            End If

            SymbolblkRef = New BlockReference(InputPos, PortId)

            ' Metric drawings get a uniform scale of 1/25.4, so a symbol 10 units wide becomes
            ' about 0.39 units wide; other unit types stay at 1.
            Dim scale As Double = 1
            If UnitType = EnumUnitType.Metric Then
                scale = 0.03937007874015748
            End If
            SymbolblkRef.ScaleFactors = New Scale3d(scale)
            modelSpace.AppendEntity(SymbolblkRef)

            acTrans.AddNewlyCreatedDBObject(SymbolblkRef, True)

            Dim PortNameAttrib As AttributeReference = Nothing
            Dim ent1 As Entity

            Dim PortBlkEnum As BlockTableRecordEnumerator
            PortBlkEnum = PortBlock.GetEnumerator

            Dim acLine As Line = Nothing
            While PortBlkEnum.MoveNext

                ' Each attribute definition gets a matching AttributeReference built with the
                ' reference's transform. Only the one whose tag matches SymbolPortNameTag is
                ' filled in.
                ent1 = acTrans.GetObject(PortBlkEnum.Current, OpenMode.ForWrite)

                If TypeOf ent1 Is AttributeDefinition Then

                    Dim pAttdef As AttributeDefinition = ent1
                    Dim pAttref As New AttributeReference
                    pAttref.SetAttributeFromBlock(pAttdef, SymbolblkRef.BlockTransform)

                    Dim attadded As ObjectId
                    attadded = SymbolblkRef.AttributeCollection.AppendAttribute(pAttref)

                    acTrans.AddNewlyCreatedDBObject(pAttref, True)

                    ' The tag is upper-cased before comparing, so SymbolPortNameTag must be stored
                    ' in upper case to match.
                    If pAttref.Tag.ToUpperInvariant() = SymbolPortNameTag Then

                        PortNameAttrib = pAttref
                        pAttdef.UpgradeOpen()

                        Dim PortNameCode As Double = 0
                        ' Example: name "P1" and other name "A" give "P1(A)" with code 2; with no
                        ' other name the text is "P1" and the code stays 0.
                        If PortName.Trim <> String.Empty Then

                            pAttref.TextString = PortNameOriginal & "(" & PortName & ")"
                            PortNameCode = 2
                        Else
                            pAttref.TextString = PortNameOriginal

                        End If
                        pAttref.Height = PortNameHeight

                        ' The DualPortName xdata keeps both names and the code separately, so they
                        ' can be read back without parsing the displayed text.
                        Dim oResbuffer As New ResultBuffer
                        oResbuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DualPortName"))
                        oResbuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, PortNameOriginal))
                        oResbuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, PortName))
                        oResbuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, PortNameCode))

                        ' The application name must be registered in the drawing before xdata
                        ' using it is assigned; AutoCAD rejects xdata with an unregistered name.
                        RegisterXData(acTrans, oResbuffer)
                        pAttref.XData = oResbuffer

                    End If
                End If
            End While

            ' Marks the new block reference with the SymbolPortBlockName application and an empty
            ' string.
            Dim oResBuffer1 As New ResultBuffer
            oResBuffer1.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, SymbolPortBlockName))
            oResBuffer1.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, ""))
            RegisterXData(acTrans, oResBuffer1)

            SymbolblkRef.UpgradeOpen()
            SymbolblkRef.XData = oResBuffer1

            Dim objIdCollection1 As ObjectIdCollection
            ' Entities crossing the insertion point decide where the name attribute is moved.
            objIdCollection1 = SelectPolygonCrossing(InputPos)

            PortNamePos(acTrans, objIdCollection1, InputPos, PortNameAttrib)

            ' The commit comes after positioning, so the insertion and the attribute move are
            ' saved together or not at all.
            AcTrans.Commit()
            acDoc.Editor.Regen()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions abort the transaction and show a message. Other
            ' exceptions propagate after the Finally block disposes the lock and the transaction.
            AcTrans.Abort()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, GetResManagerObject().GetString("InsertPort"))
        Finally
            acDocLock.Dispose()
            AcTrans.Dispose()

        End Try


    End Sub

    ''' <summary>
    ''' Registers the application name taken from the first TypedValue of the buffer if the drawing
    ''' does not have it yet, so callers must put the DxfCode.ExtendedDataRegAppName value first.
    ''' The table is opened through ObjectId.GetObject, which uses the top transaction.
    ''' </summary>
    Private Sub RegisterXData(ByVal acTrans As Transaction, ByVal oResbuffer As ResultBuffer)
        Dim regTable As RegAppTable
        regTable = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
        With regTable
            If (.Has(oResbuffer.AsArray()(0).Value) = False) Then

                Dim pRegAppRecDefaultXDataToAdd As RegAppTableRecord
                pRegAppRecDefaultXDataToAdd = New RegAppTableRecord()
                pRegAppRecDefaultXDataToAdd.Name = oResbuffer.AsArray()(0).Value
                .Add(pRegAppRecDefaultXDataToAdd)
                acTrans.AddNewlyCreatedDBObject(pRegAppRecDefaultXDataToAdd, True)

            End If
        End With
    End Sub

    ''' <summary>
    ''' Sends each block reference at the port point to the subsystem handler or the symbol handler,
    ''' testing subsystem first. Lines are collected and used only when no such block was found. In
    ''' that case PortPosExplodedSymbol receives Nothing for the temporary segment ids and the block
    ''' reference.
    ''' </summary>
    Private Sub PortNamePos(ByVal acTrans As Transaction, ByVal objIdCol As ObjectIdCollection, ByVal PortInsPoint As Point3d, ByVal Attrib As AttributeReference)

        Dim objIdCol1 As New ObjectIdCollection
        Dim FoundSubSystL_SystL As Boolean = False

        For Each acObjId As ObjectId In objIdCol
            Dim acEnt As Entity = acTrans.GetObject(acObjId, OpenMode.ForRead)
            If TypeOf acEnt Is BlockReference Then
                If oSymbolProperty.IsValidSubSystem(acEnt) Then
                    Dim blkEnt As BlockReference = acEnt
                    PortPosSubSystem(blkEnt, PortInsPoint, _
                                     Attrib, _
                                     acTrans, True)
                    FoundSubSystL_SystL = True
                ElseIf oSymbolProperty.IsValidSymbol(acEnt) Then
                    Dim blkEnt As BlockReference = acEnt
                    PortPositionSymbol(blkEnt, PortInsPoint, _
                                       Attrib, _
                                       acTrans, True)
                    FoundSubSystL_SystL = True
                End If
            ElseIf TypeOf acEnt Is Line Then
                objIdCol1.Add(acObjId)
            End If
        Next
        If FoundSubSystL_SystL = False Then
            PortPosExplodedSymbol(objIdCol1, PortInsPoint, Attrib, acTrans, True, Nothing, Nothing)
        End If


    End Sub

End Class
