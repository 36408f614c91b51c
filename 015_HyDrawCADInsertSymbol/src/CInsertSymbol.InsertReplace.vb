' Inserts a library symbol drawing into the current AutoCAD drawing as a block reference, then
' fills in its attributes, properties, display text, item IDs and solenoid label layers.
' InsertSymbolIntoDrawing checks the library settings and, inside one locked transaction, calls
' InsertFile to import the drawing as a block definition. It then places a reference at a picked
' or preset point and builds attribute references from the definition. AttribOldLocation and
' IsInsideDict record each attribute's starting position and whether it lies inside the block.
' InsertSymbolIntoDrawing resets both dictionaries for every new symbol, and
' AddItemIDTextForExistingSubSystem adds one more entry to each. ChangeSolinoidLayer runs in its
' own transaction and is called last, once the symbol's data is written.
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Math
Imports System.Data.OleDb
Imports System.Drawing.Color


Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput


Imports HyDrawCAD_ObjectsManager.HyDrawObjectsManager
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD2021_Utility

Imports RenneRo
Imports HyDrawCAD_DataInterface
Imports HyDrawSystem

Partial Public Class CInsertSymbol

    ' save old position of AttributeReference and Block Insertion

    Public Sub AddItemIDTextForExistingSubSystem(ByVal blkRef As BlockReference, ByVal oValue As String, TextHeight As Double, IsImperial As Boolean)
        ' Adds an item ID attribute to both the block definition and this reference, under a
        ' ProtectedAutoWrite lock so it can run outside a command.
        Using DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using tr As Transaction = oDocument.Database.TransactionManager.StartTransaction()
                Try
                    ' Offsets below are written in millimetres; for imperial drawings they are
                    ' divided by 25.4, so 3.5 becomes about 0.138 and 1.5 about 0.059.
                    Dim ratio As Double = 1
                    If IsImperial Then
                        ratio = 25.4
                    End If
                    Dim blocktblrec As BlockTableRecord = tr.GetObject(blkRef.BlockTableRecord, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                    Dim blkRefExtent As Extents3d = blkRef.GeometryExtentsBestFit()
                    Dim extentMaxPoint As Point3d = blkRefExtent.MaxPoint
                    Dim extentMinPoint As Point3d = blkRefExtent.MinPoint
                    ' The label is anchored at the bottom-right corner of the reference's world
                    ' extents (max X, min Y), with Z forced to 0.
                    Dim insPoint As New Point3d(extentMaxPoint.X, extentMinPoint.Y, 0)
                    Dim attDef As AttributeDefinition = Nothing
                    attDef = New AttributeDefinition()

                    attDef.Tag = ItemIDTag

                    attDef.Visible = True

                    attDef.TextString = oValue

                    ' newPs is the anchor pushed through the block transform a second time, so the
                    ' displacement from newPs back to insPoint cancels the reference's offset.
                    ' Example: extents max X 120 and min Y 40, reference at (100,30) with no
                    ' rotation or scale. newPs is (220,70) and the displacement is (-100,-30), so
                    ' the metric position (123.5,41.5) becomes (23.5,11.5) inside the definition
                    ' and shows at (123.5,41.5) in the drawing.
                    Dim newPs As Point3d = insPoint.TransformBy(blkRef.BlockTransform)
                    attDef.Position = New Point3d(insPoint.X + 3.5 / ratio, insPoint.Y + 1.5 / ratio, 0)
                    Dim trf As Matrix3d = Matrix3d.Displacement(newPs.GetVectorTo(insPoint))
                    attDef.TransformBy(trf)
                    Dim tmp1 As Point3d = attDef.AlignmentPoint
                    tmp1.TransformBy(trf)

                    ' Height is divided by the reference's X scale so the text displays at
                    ' TextHeight; 2.5 at a scale of 0.5 is stored as 5 in the definition.
                    attDef.Height = TextHeight / blkRef.ScaleFactors.X
                    ' Preset means AutoCAD will not prompt for this value when the block is
                    ' inserted later.
                    attDef.Preset = True
                    attDef.Justify = AttachmentPoint.BaseLeft
                    attDef.ColorIndex = 4
                    blocktblrec.AppendEntity(attDef)
                    tr.AddNewlyCreatedDBObject(attDef, True)
                    Dim attRef As New AttributeReference()
                    ' The reference takes its tag, text and placement from the definition, mapped
                    ' into world space by the block transform.
                    attRef.SetAttributeFromBlock(attDef, blkRef.BlockTransform)

                    blkRef.AttributeCollection.AppendAttribute(attRef)
                    ' The ISO_TEX_POS text style is applied only if the drawing already has it;
                    ' otherwise the reference keeps its default style.
                    Dim textstyle As TextStyleTable = tr.GetObject(oDocument.Database.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If textstyle.Has("ISO_TEX_POS") Then
                        attRef.TextStyleId = textstyle.Item("ISO_TEX_POS")
                    End If
                    ' Dictionary.Add throws if the tag is already recorded, which lands in the
                    ' Catch and rolls back the whole change.
                    If AttrefPosIn(blkRef, attRef.Position) Then
                        IsInsideDict.Add(attRef.Tag, True)
                    Else
                        IsInsideDict.Add(attRef.Tag, False)
                    End If
                    If Not AttribOldLocation.ContainsKey(attRef.Tag) Then
                        AttribOldLocation.Add(attRef.Tag, attRef.Position)
                    End If
                    ' The layer comes from GetLayer under the ISO_TEX_POS name, and the rotation
                    ' follows the block so the label turns with it.
                    attRef.LayerId = GetLayer(oDocument, tr, "ISO_TEX_POS")
                    attRef.Rotation = blkRef.Rotation
                    tr.AddNewlyCreatedDBObject(attRef, True)

                    tr.Commit()
                Catch

                    ' Any failure rolls back both the definition and reference changes, and the
                    ' error is passed on to the caller.
                    tr.Abort()
                    Throw
                End Try
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Reads the BLOCKEDITOR system variable and returns True when it reports 1, meaning the block
    ''' editor is active.
    ''' </summary>
    Private Function IsOpenINBE() As Boolean
        Dim nVal As Integer
        nVal = Core.Application.GetSystemVariable("BLOCKEDITOR")

        If nVal = "1" Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns True after the symbol is placed and committed, with SymbolID set to the new
    ''' reference. Returns False with strMsg set when a setting or file check fails, and False with
    ''' nothing kept when the user cancels the pick. ReplaceSymbolObjId is used only for its balloon
    ''' type and handle during item numbering.
    ''' </summary>
    Private Function InsertSymbolIntoDrawing(ByRef SymbolID As ObjectId, ByRef strMsg As String, ischeckReplace As Boolean, ByVal ReplaceSymbolObjId As ObjectId) As Boolean
        Dim oEditor As Editor = oDocument.Editor
        Dim Status As Boolean = False

        ' Checks run in order and stop at the first failure: library name, drawing name, folder,
        ' then whether the file exists.
        If Trim(mvarDataLibrary) = "" Then
            strMsg = oResManager.GetString("DataLibraryNameNotBeEmpty")
            Return False

        ElseIf Trim(mvarDrawingName) = "" Then
            strMsg = oResManager.GetString("DrawingNameNotBeEmpty")
            Return False

        ElseIf Trim(mvarDrawingFolderPath) = "" Then
            strMsg = oResManager.GetString("DrawingFolderNotExist")
            Return False

        Else
            ' The folder is passed through oUtility.UnqualifyPath and then joined to the drawing
            ' name with a backslash.
            mvarDrawingFolderPath = oUtility.UnqualifyPath(mvarDrawingFolderPath)

            Dim DrawingFilePath As String = mvarDrawingFolderPath & "\" & mvarDrawingName
            If Not oUtility.IsFileExist(DrawingFilePath) Then
                strMsg = oResManager.GetString("DrawingFileNotExistOrUsingDemoVersion.")
                Return False
            End If

            Dim nSettingData As Settings = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)
            ' Imperial drawings insert at scale 1. Metric drawings use 1/25.4 rounded to six
            ' places, which is 0.03937.
            ScaleFactor = 1
            If nSettingData.DrawingUnit = Settings.EnumUnitType.kMetric Then
                ScaleFactor = Round(0.03937007874015748, 6)
            End If


            Dim IsCommandCancel As Boolean = False

            Dim thisDatabase As Database = oDocument.Database
            ' The import, the reference and all attribute and property writes share this one
            ' transaction, so a cancel can roll back everything at once.
            Using DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Using tr As Transaction = thisDatabase.TransactionManager.StartTransaction()
                    ' InsertFile also sets mvarInsertedBlockName, which the preview and the rename
                    ' below depend on.
                    Dim SymbolModelSpaceBlockID As ObjectId = InsertFile(DrawingFilePath, thisDatabase, tr, ScaleFactor)
                    If IsSubSystem Then
                        Dim SymbolModelSpaceBlock As BlockTableRecord = tr.GetObject(SymbolModelSpaceBlockID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                        ' Subsystem definitions get a fresh GUID name, then are downgraded to read
                        ' since no more edits happen here.
                        SymbolModelSpaceBlock.Name = System.Guid.NewGuid.ToString
                        SymbolModelSpaceBlock.DowngradeOpen()
                    End If

                    Dim IsUserCancel As Boolean = False

                    Dim basePt As New Point3d
                    Dim angValue As Double = 0
                    Dim IsFlipVertical As Boolean = False
                    Dim IsFlipHorrizontal As Boolean = False
                    Dim IsCreateBlockRef As Boolean = False

                    ' The current space is opened for write even if erased and even on a locked
                    ' layer, because the new reference is appended to it.
                    Dim CurrentSpaceBlock As BlockTableRecord = tr.GetObject(thisDatabase.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, True, True)

                    ' insert AutoCAD Symbol into current symbol drawing
                    If AskInsertionPoint Then
                        ' The preview drag returns the pick point, angle and flip states. A False
                        ' result from DoGetPoint marks the command as cancelled.
                        Dim symPreview As SymbolPreview = New SymbolPreview(mvarInsertedBlockName, ScaleFactor, False, False, False, False)

                        IsUserCancel = symPreview.DoGetPoint(SymbolModelSpaceBlockID)
                        ' do cancelling insert symbol

                        If Not IsUserCancel Then
                            IsCommandCancel = True
                        End If
                        ' When replacing, the stored point mvarInsertPointX/Y overrides the picked
                        ' one, but the angle and flips still come from the preview.
                        If ischeckReplace Then
                            basePt = New Point3d(mvarInsertPointX, mvarInsertPointY, 0)
                        Else
                            basePt = symPreview.InSertionPoint
                        End If

                        angValue = symPreview.GetAngle

                        IsFlipVertical = symPreview.GetFlipVertical
                        ' The horizontal flip comes back as a number; any nonzero value counts as
                        ' flipped.
                        IsFlipHorrizontal = Not (symPreview.GetFlipHorrizontal = 0)

                        symPreview = Nothing
                    Else
                        ' Without a prompt the preset point is used, with angle 0 and no flips.
                        basePt = New Point3d(InsertPointX, InsertPointY, 0)
                    End If


                    ' A cancelled pick skips the reference and its data, and the transaction is
                    ' aborted below so the block definition imported by InsertFile is not kept.
                    If Not IsCommandCancel Then
                        Dim symBlockRef As BlockReference = New BlockReference(basePt, SymbolModelSpaceBlockID)
                        symBlockRef.ScaleFactors = New Scale3d(ScaleFactor)
                        Dim oSymbolBlockID As ObjectId = CurrentSpaceBlock.AppendEntity(symBlockRef)
                        tr.AddNewlyCreatedDBObject(symBlockRef, True)
                        Dim blkRefBlockTableRecordForUpdate As BlockTableRecord = tr.GetObject(symBlockRef.BlockTableRecord, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        ' The imported definition, whose name comes from the file path in
                        ' InsertFile, is renamed to the GUID stored in mvarInsertedBlockName.
                        blkRefBlockTableRecordForUpdate.Name = mvarInsertedBlockName

                        ' Both dictionaries start empty for each new symbol, so positions from an
                        ' earlier insertion are never reused.
                        AttribOldLocation = New Dictionary(Of String, Point3d)
                        IsInsideDict = New Dictionary(Of String, Boolean)

                        Dim blkRefExtent As Extents3d = symBlockRef.GeometryExtentsBestFit()

                        ' One attribute reference is made for every attribute definition. If two
                        ' definitions share a tag, both get references, but only the first one's
                        ' position and inside flag are recorded.
                        For Each attRedId As ObjectId In blkRefBlockTableRecordForUpdate
                            Dim ent As Entity = tr.GetObject(attRedId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            If TypeOf (ent) Is AttributeDefinition Then
                                Dim attDef As AttributeDefinition = ent

                                Dim attRef As AttributeReference = New AttributeReference()

                                ' Mapping through the block transform puts each attribute at its
                                ' world position, scaled and moved with the reference.
                                attRef.SetAttributeFromBlock(attDef, symBlockRef.BlockTransform)
                                If AttrefPosIn(symBlockRef, attRef.Position) Then
                                    If Not IsInsideDict.ContainsKey(attRef.Tag) Then
                                        IsInsideDict.Add(attRef.Tag, True)
                                    End If

                                Else
                                    If Not IsInsideDict.ContainsKey(attRef.Tag) Then
                                        IsInsideDict.Add(attRef.Tag, False)
                                    End If

                                End If
                                If Not AttribOldLocation.ContainsKey(attRef.Tag) Then
                                    AttribOldLocation.Add(attRef.Tag, attRef.Position)
                                End If
                                Dim attRedId2 As ObjectId = symBlockRef.AttributeCollection.AppendAttribute(attRef)

                                tr.AddNewlyCreatedDBObject(attRef, True)
                            End If
                        Next


                        oHyDrawData = New HyDrawGenData
                        oCompData = New ComponentData
                        ' Port data is created only for PORT components and is disposed with the
                        ' other data objects near the end.
                        If ComponentType.ToUpperInvariant = "PORT" Then
                            oPortData = New ExternalPortData
                        End If


                        Dim data As Properties = Nothing
                        Dim data2 As Properties = Nothing

                        Dim oSymProperty As SymbolProperty = New SymbolProperty(oDocument)
                        Dim intApplicationID As Integer = oHyDrawData.GetApplicationID(SymbolType)
                        AddProperties(strMsg, symBlockRef, data, data2, oSymProperty, intApplicationID)

                        Dim IsIDTextVisible As Boolean = False



                        ' Solenoid details and flip or rotation handling apply only to non-port
                        ' symbols; ports keep the preview angle only as far as the reference
                        ' itself.
                        If Not ComponentType.ToUpperInvariant = "PORT" Then
                            AddSolenoidInformation(symBlockRef, IsIDTextVisible, IsFlipHorrizontal, IsCreateBlockRef, angValue)

                            ' rotate annotation for rotated symbol
                            CAD2021FlipRotate(IsFlipHorrizontal, IsFlipVertical, angValue, tr, symBlockRef, oSymbolBlockID)
                        End If

                        Dim IsNeedRemoveItemIDText As Boolean = False
                        Dim textSizeValue As Double = nSettingData.DisplayTextSize
                        Dim dt As DataTable = Nothing

                        ' Ports take their display rows from ExternalPortData and mark the item ID
                        ' text for separate handling. Other components look up display rows by
                        ' component type ID.
                        If ComponentType.ToUpperInvariant = "PORT" Then
                            IsNeedRemoveItemIDText = True
                            ' This local port object shadows the shared field and is disposed as
                            ' soon as its rows are read.
                            Dim oPortData As ExternalPortData = New ExternalPortData
                            dt = oPortData.GetDisplayProperties

                            oPortData.Dispose()
                            oPortData = Nothing
                        Else
                            IsNeedRemoveItemIDText = False
                            Dim compTypeID As Integer = oCompData.GetCompTypeIDFromCompType(ComponentType, intApplicationID)

                            dt = oCompData.GetComponentDisplayProperties(compTypeID)
                        End If
                        If dt IsNot Nothing Then
                            Dim visible As Boolean
                            Dim counter As Integer = 0
                            ' Column 1 of each row is the property name. The first row added sits
                            ' 6.75 from the symbol and each later row 5, or about 0.266 and 0.197
                            ' in metric drawings.
                            For i As Integer = 0 To dt.Rows.Count - 1
                                visible = CheckVisiblity(dt.Rows(i)(1), IsNeedRemoveItemIDText)

                                Dim DefaultOffset As Double
                                If visible Then
                                    If counter = 0 Then
                                        DefaultOffset = 6.75
                                    Else
                                        DefaultOffset = 5
                                    End If
                                    If nSettingData.DrawingUnit = Settings.EnumUnitType.kMetric Then
                                        DefaultOffset = DefaultOffset * 0.03937007874015748
                                    End If

                                    oSymProperty.AddDisplayProperties(symBlockRef.ObjectId, dt.Rows(i)(1), intApplicationID, ComponentType, textSizeValue, DefaultOffset, visible, "", False, IsIDTextVisible, False)

                                    counter = counter + 1
                                Else
                                    ' A hidden property is still added, flagged not visible, but
                                    ' only if the block already carries an attribute with that
                                    ' name; it then uses up an offset slot like a visible row.
                                    If CheckIfAttributeReferenceExist(tr, symBlockRef, dt.Rows(i)(1)) Then
                                        If counter = 0 Then
                                            DefaultOffset = 6.75
                                        Else
                                            DefaultOffset = 5
                                        End If
                                        If nSettingData.DrawingUnit = Settings.EnumUnitType.kMetric Then
                                            DefaultOffset = DefaultOffset * 0.03937007874015748
                                        End If

                                        oSymProperty.AddDisplayProperties(symBlockRef.ObjectId, dt.Rows(i)(1), intApplicationID, ComponentType, textSizeValue, DefaultOffset, visible, "", False, IsIDTextVisible, False)
                                        counter = counter + 1
                                    End If
                                End If

                            Next
                            ' Display properties are saved once, after every row has been added.
                            oSymProperty.SaveDisplayProperties(symBlockRef, SymbolType, intApplicationID, ComponentType, 1)

                        End If

                        ' For ports, the item ID is written only when mvrItemID has a value, after
                        ' resizing its text to the configured item ID height.
                        If IsNeedRemoveItemIDText Then
                            If Not mvrItemID = String.Empty Then
                                Dim ItemIDTextHeight As Double
                                ItemIDTextHeight = nSettingData.ItemIDTextSize
                                oSymProperty.ChangeItemIDTextHeight(symBlockRef.ObjectId, ItemIDTextHeight)
                                oSymProperty.UpadateItemID(symBlockRef, mvrItemID)
                            End If


                        Else
                            If Not AssemblyID.Trim = "" Then
                                oSymProperty.UpadateAssemblyID(symBlockRef.ObjectId, AssemblyID)
                            End If

                            ' With manual numbering, ItemID is written, a balloon matching the
                            ' replaced symbol's type is drawn and accessories get their IDs. With
                            ' automatic numbering, AssignItemID takes the replaced symbol's handle
                            ' value instead.
                            If Not nSettingData.AutomaticNumbering Then
                                oSymProperty.UpadateItemID(symBlockRef.ObjectId, ItemID)
                                Dim balloonType As String = oSymProperty.GetBalloonType(ReplaceSymbolObjId, False, False)

                                oSymProperty.DrawBalloon(symBlockRef.ObjectId, balloonType, False)
                                AssignAccessoryItemID(tr, symBlockRef, nSettingData, oSymProperty)
                            Else

                                Call HyDrawCAD_ObjectsManager.HyDrawObjectsManager.AssignItemID(symBlockRef.ObjectId, ItemID, ReplaceSymbolObjId.Handle.Value)
                            End If
                        End If

                        ' Exactly one solenoid description layer is left on: the EU layer for
                        ' European naming, otherwise the US layer.
                        If nSettingData.SolinoidNamingStyle = Settings.EnumSolenoidNamingStyle.kEurope Then
                            ChangeSolinoidLayer("ISO_TEX_DES_EU", True)
                            ChangeSolinoidLayer("ISO_TEX_DES_US", False)
                        Else
                            ChangeSolinoidLayer("ISO_TEX_DES_EU", False)
                            ChangeSolinoidLayer("ISO_TEX_DES_US", True)
                        End If

                        SymbolID = symBlockRef.ObjectId

                        oSymProperty = Nothing
                        nSettingData = Nothing

                        If oCompData IsNot Nothing Then
                            oCompData.Dispose()
                        End If
                        If oHyDrawData IsNot Nothing Then
                            oHyDrawData.Dispose()
                        End If
                        If oPortData IsNot Nothing Then
                            oPortData.Dispose()
                        End If
                        Status = True
                    Else
                        Status = False
                    End If

                    ' Aborting on cancel also discards the block definition imported by
                    ' InsertFile.
                    If IsCommandCancel Then
                        tr.Abort()
                    Else
                        tr.Commit()
                    End If
                End Using
            End Using
            Return Status
        End If
    End Function

    ''' <summary>
    ''' Imports the drawing at DrawingFilePath into dwgdb as a new block definition and returns its
    ''' id. Throws if the file is missing.
    ''' </summary>
    Private Function InsertFile(ByVal DrawingFilePath As String, ByVal dwgdb As Database, ByVal tr As Transaction, ByVal ScaleFactor As Double) As ObjectId
        ' A side database with no default drawing and no document is used only to read the file,
        ' and is disposed when the function ends.
        Using newDb As New Database(False, True)

            Dim bt As BlockTable = tr.GetObject(dwgdb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False)
            ' A fresh GUID is stored as the block name every call, so the existing-block branch
            ' runs only if the table already holds that exact name.
            mvarInsertedBlockName = System.Guid.NewGuid.ToString
            If Not bt.Has(mvarInsertedBlockName) Then


                If System.IO.File.Exists(DrawingFilePath) Then

                    ' The file is opened for shared reading, with code page conversion allowed.
                    newDb.ReadDwgFile(DrawingFilePath, FileShare.Read, True, Nothing)

                    ' Database.Insert creates a block named after the file path from newDb's model
                    ' space and returns that record's id. Passing True leaves newDb unchanged.
                    Return dwgdb.Insert(DrawingFilePath, newDb, True)
                Else
                    Throw New System.Exception(String.Format("File {0} is not found for library item {1}", DrawingFilePath, mvarDrawingName))
                End If
            Else
                Return bt.Item(mvarInsertedBlockName)
            End If
        End Using

    End Function


    ''' <summary>
    ''' Turns the named layer on or off, creating it as a yellow 0.25 mm layer when the drawing
    ''' lacks it.
    ''' </summary>
    Private Sub ChangeSolinoidLayer(ByVal LayerName As String, ByVal IsVisible As Boolean)
        ' This transaction is separate from the caller's; any error aborts only these layer
        ' changes and is not passed on.
        Using trans As Transaction = oDocument.Database.TransactionManager.StartTransaction
            Try
                Dim oLayerTable As LayerTable
                Dim oLayerTableRecord As LayerTableRecord

                Dim IsLayerExist As Boolean = False
                oLayerTable = trans.GetObject(oDocument.Database.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                ' Layers are scanned by exact name, and the first match is upgraded to write so
                ' its on/off state can be set.
                For Each LayerID As ObjectId In oLayerTable
                    oLayerTableRecord = trans.GetObject(LayerID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    If oLayerTableRecord.Name = LayerName Then
                        IsLayerExist = True
                        oLayerTableRecord.UpgradeOpen()

                        oLayerTableRecord.IsOff = Not IsVisible


                        Exit For
                    End If
                Next
                ' The layer table is upgraded to write only when a new layer must be added, so the
                ' existing-layer path reads it only.
                If Not IsLayerExist Then
                    oLayerTable.UpgradeOpen()
                    oLayerTableRecord = New LayerTableRecord()
                    oLayerTableRecord.Name = LayerName
                    oLayerTableRecord.Color = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Yellow)
                    oLayerTableRecord.LineWeight = LineWeight.LineWeight025
                    oLayerTableRecord.IsOff = Not IsVisible
                    oLayerTable.Add(oLayerTableRecord)
                    trans.AddNewlyCreatedDBObject(oLayerTableRecord, True)

                End If

                trans.Commit()
            Catch ex As System.Exception
                trans.Abort()

            End Try
        End Using
    End Sub


End Class
