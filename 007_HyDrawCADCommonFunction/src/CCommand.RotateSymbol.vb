' Rotates symbol block references and shows or hides their port-name attributes, and redraws the
' balloons of a subsystem and the symbols inside it. ShowHidePortName and RotateSymbol both edit
' the block definition rather than the reference, so each first gives the reference its own copy
' of the definition when other references share it. RotateSymbol rotates the definition's contents
' about its base point, turns text back so it keeps its earlier angle, and then moves the
' insertion point so the symbol's centre stays where it was. RotateBalloonsForSubSystem sends the
' subsystem and each nested block or polyline through ModifySingleSymbolsBalloons, which reads
' accessories through ReadSymbolAccessories.
Imports System.Collections.ObjectModel
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Colors
Imports System.Xml.XPath
Imports HyDrawCAD_DataInterface
Imports HydrawCAD_ObjectsManager
Imports HydrawCAD_Connections
Imports GartaLix
Imports HyDrawSystem
Imports HyDrawCAD_InsertSymbol
Imports ValnoNex
Imports HyDrwawCAD2021_Utility
Imports HydrawCAD_Drawing


Partial Public Class CCommand


#Region "Symbol Position and Rotation"
    'show or hide ports name inside symbol.
    'this function is called from Toolbar Radio button click event
    Public Sub ShowHidePortName(ByVal SymbolsObjID As ObjectIdCollection, ByVal ShowPortName As Boolean)
        ' The document is locked because the call comes from a toolbar event rather than from a
        ' command; the Finally block releases both the lock and the transaction on every path.
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim DocLock As DocumentLock = acDoc.LockDocument()
        Try
            For Each symbolId As ObjectId In SymbolsObjID
                Dim br As BlockReference = CType(acTrans.GetObject(symbolId, OpenMode.ForRead), BlockReference)
                Dim btr As BlockTableRecord = CType(acTrans.GetObject(br.BlockTableRecord, OpenMode.ForWrite), BlockTableRecord)
                ' Only direct references are counted. When two inserts share one definition, this
                ' one gets a private copy, so hiding its port names leaves the other symbol
                ' unchanged.
                If btr.GetBlockReferenceIds(True, False).Count > 1 Then
                    Dim newBlock As Database = acDoc.Database.Wblock(btr.ObjectId)
                    ' Inserting with a blank name creates a new definition from the written-out
                    ' copy. Its name is then replaced with a GUID string so it cannot clash with
                    ' an existing definition.
                    Dim newBtrId As ObjectId = acDoc.Database.Insert("", newBlock, True)
                    br.UpgradeOpen()
                    br.BlockTableRecord = newBtrId
                    btr = acTrans.GetObject(newBtrId, OpenMode.ForWrite)
                    btr.Name = Guid.NewGuid.ToString
                    newBlock.Dispose()
                End If
                ' A nested dynamic block is matched by its dynamic base definition's name, because
                ' the name of its own anonymous definition would not match the port block name.
                Dim blkname As String = ""
                For Each objId As ObjectId In btr
                    Dim dbo As DBObject = acTrans.GetObject(objId, OpenMode.ForRead)
                    If TypeOf dbo Is BlockReference Then
                        Dim oBlkRef As BlockReference = CType(dbo, BlockReference)
                        If oBlkRef.IsDynamicBlock Then
                            Dim oBlkTableRecord As BlockTableRecord = CType(acTrans.GetObject(oBlkRef.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            blkname = oBlkTableRecord.Name
                        Else
                            blkname = oBlkRef.Name
                        End If
                        ' The name is upper-cased before comparing, so SymbolPortBlockName must be
                        ' upper case to match; the same holds for SymbolPortNameTag below.
                        If blkname.ToUpperInvariant = SymbolPortBlockName Then
                            Dim PortNameTag As New Collection
                            Dim attcol As AttributeCollection = oBlkRef.AttributeCollection
                            For Each attId As ObjectId In attcol
                                Dim attRef As AttributeReference = CType(acTrans.GetObject(attId, OpenMode.ForRead), AttributeReference)
                                If attRef.Tag.ToUpperInvariant = SymbolPortNameTag Then
                                    attRef.UpgradeOpen()
                                    ' The port name is hidden when ShowPortName is False and shown
                                    ' when it is True.
                                    attRef.Invisible = Not (ShowPortName)
                                End If
                            Next
                        End If
                    End If
                Next
                ' The reference is already open for write if it was switched to a copied
                ' definition above, so it is only upgraded when it is not.
                If br.IsWriteEnabled = False Then br.UpgradeOpen()

                ' Only the definition changed, so the reference is flagged as graphically modified
                ' to make the display refresh.
                br.RecordGraphicsModified(True)
                br.DowngradeOpen()
            Next
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' An AutoCAD error on any one symbol aborts the whole transaction, so none of the
            ' selected symbols change. Other exception types go to the caller after the Finally
            ' block runs.
            acTrans.Abort()
        Finally
            DocLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' True only when the point lies strictly inside the XY range of the best-fit extents, and Z is
    ''' ignored. Example: with extents (0,0)-(10,5), the point (10,2) lies on the edge and returns
    ''' False.
    ''' </summary>
    Private Function AttRefPosIn(ByVal bref As BlockReference, ByVal attpos As Point3d) As Boolean
        Dim extpnt As Extents3d = bref.GeometryExtentsBestFit
        If extpnt.MinPoint.X < attpos.X And attpos.X < extpnt.MaxPoint.X And _
        extpnt.MinPoint.Y < attpos.Y And attpos.Y < extpnt.MaxPoint.Y Then
            AttRefPosIn = True
        Else
            AttRefPosIn = False
        End If
    End Function

    ''' <summary>
    ''' RotationAngle is in degrees. The caller supplies the transaction and must already have
    ''' blkRef open for write, because its definition and position are assigned here without
    ''' upgrading it.
    ''' </summary>
    Public Shared Sub RotateSymbol(ByVal acTrans As Transaction, ByVal blkRef As BlockReference, ByVal RotationAngle As Double)
        Dim sCursExt As Extents3d = blkRef.GeometryExtentsBestFit
        Dim oDocument As Document = Application.DocumentManager.MdiActiveDocument

        Dim oBlockTableRecord As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        Dim CurS_MaxPnt As Point3d = blkRef.GeometryExtentsBestFit.MaxPoint
        Dim CurS_MinPnt As Point3d = blkRef.GeometryExtentsBestFit.MinPoint
        ' The centre of the best-fit extents, with Z forced to 0. Example: min (2,4) and max
        ' (10,8) give (6,6,0). It is the pivot for the solenoid attributes and the point the
        ' symbol is moved back to at the end.
        Dim Cur_s_CtrPnt As Point3d = New Point3d(CurS_MinPnt.X + ((CurS_MaxPnt.X - CurS_MinPnt.X) / 2), CurS_MinPnt.Y + ((CurS_MaxPnt.Y - CurS_MinPnt.Y) / 2), 0.0)

        ' A shared definition is copied so that only this reference rotates, as in
        ' ShowHidePortName.
        If oBlockTableRecord.GetBlockReferenceIds(True, False).Count > 1 Then
            Dim newBlock As Database = oDocument.Database.Wblock(oBlockTableRecord.ObjectId)
            Dim newBtrId As ObjectId = oDocument.Database.Insert("", newBlock, True)
            blkRef.BlockTableRecord = newBtrId
            oBlockTableRecord = acTrans.GetObject(newBtrId, OpenMode.ForWrite)
            oBlockTableRecord.Name = System.Guid.NewGuid.ToString
            newBlock.Dispose()
        End If
        ' A copied definition is already open for write, so only an unshared original is upgraded
        ' here.
        If oBlockTableRecord.IsWriteEnabled = False Then oBlockTableRecord.UpgradeOpen()

        ' Degrees are converted to radians, for example 90 becomes PI/2 (about 1.5708).
        RotationAngle = (PI / 180) * RotationAngle
        ' The rotation is about Z through the definition's origin, which turns the symbol about
        ' its insertion point.
        Dim oMatrix3d As Matrix3d = Matrix3d.Rotation(RotationAngle, New Vector3d(0.0, 0.0, 1.0), New Point3d(0, 0, 0))
        For Each ObjID As ObjectId In oBlockTableRecord
            Dim ent As Entity = acTrans.GetObject(ObjID, OpenMode.ForWrite)
            ' AttributeReference entities go to the Else branch, where any tagged ITEM# are left
            ' untouched.
            If Not TypeOf ent Is AttributeReference Then
                'TextString rotate about itself
                'so, Block Text rotate on their position
                'So, we need to re-position the text
                ent.TransformBy(oMatrix3d)
                ' The nested block's attributes turned with it. Subtracting the angle restores
                ' their earlier text angle: a 90 degree turn takes the text to PI/2, and PI/2 -
                ' PI/2 gives 0 again. GetLocationAfterReset is given the old position and the
                ' extents before and after the change, and its result becomes the new position.
                If TypeOf ent Is BlockReference Then
                    Dim oBlockRef As BlockReference = CType(ent, BlockReference)
                    Dim oAttCol As New Collection
                    Dim AttCollection As AttributeCollection = oBlockRef.AttributeCollection
                    For Each oAttId As ObjectId In AttCollection
                        Dim oAttRef As AttributeReference = CType(acTrans.GetObject(oAttId, OpenMode.ForWrite), AttributeReference)
                        ' Blank attribute values are skipped and keep the rotation they got from
                        ' the transform.
                        If oAttRef.TextString.Trim <> "" Then
                            Dim oText_sCursExt As Extents3d = oAttRef.GeometricExtents
                            oAttRef.Rotation = oAttRef.Rotation - RotationAngle
                            oAttRef.Position = GetLocationAfterReset(oAttRef.Position, oText_sCursExt, oAttRef.GeometricExtents)
                        End If
                    Next
                ElseIf TypeOf ent Is MText Then
                    Dim oMText As MText = CType(ent, MText)
                    If oMText.Text.Trim <> "" Then
                        Try
                            ' AutoCAD errors on a single MText are swallowed, so that text stays
                            ' as transformed and the loop goes on to the next entity.
                            Dim oText_sCursExt As Extents3d = GetMTextExtents(oMText)
                            oMText.Rotation = oMText.Rotation - RotationAngle
                            oMText.Location = GetLocationAfterReset(oMText.Location, oText_sCursExt, GetMTextExtents(oMText))
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception

                        End Try
                    End If
                ElseIf TypeOf ent Is DBText Then
                    Dim oDBText As DBText = CType(ent, DBText)
                    If oDBText.TextString.Trim <> "" Then
                        Try
                            Dim oText_sCursExt As Extents3d = oDBText.GeometricExtents
                            oDBText.Rotation = oDBText.Rotation - RotationAngle
                            oDBText.Position = GetLocationAfterReset(oDBText.Position, oText_sCursExt, oDBText.GeometricExtents)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception

                        End Try

                    End If
                End If

            Else
                Dim AttRef As AttributeReference = CType(ent, AttributeReference)
                ' The ITEM# comparison is on the upper-cased tag, so any casing of that tag is
                ' neither rotated nor moved.
                If AttRef.Tag.ToUpperInvariant <> "ITEM#" Then
                    AttRef.TransformBy(oMatrix3d)
                    If AttRef.TextString.Trim <> "" Then
                        Dim oText_sCursExt As Extents3d = AttRef.GeometricExtents
                        AttRef.Rotation = AttRef.Rotation - RotationAngle
                        AttRef.Position = GetLocationAfterReset(AttRef.Position, oText_sCursExt, AttRef.GeometricExtents)
                    End If
                End If


            End If
        Next

        'Finding coordinate system
        Dim dCS As CoordinateSystem3d = oDocument.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d
        ' Only the reference's own attributes whose tag contains "Solenoid" together with
        ' "Function" or "ID" (case-sensitive) are handled. They orbit the original centre about
        ' the current UCS Z axis, then get their earlier rotation back, so they move around the
        ' symbol without turning. Erased attributes are skipped.
        Dim attCol As AttributeCollection = blkRef.AttributeCollection
        For Each objId As ObjectId In attCol
            If Not (objId.IsErased) Then
                Dim oAttRef As AttributeReference = acTrans.GetObject(objId, OpenMode.ForWrite)
                If (oAttRef.Tag.Trim.Contains("Solenoid") And ((oAttRef.Tag.Trim.Contains("Function") = True) Or (oAttRef.Tag.Trim.Contains("ID") = True))) Then
                    If Not oAttRef.TextString = "" Then
                        Dim dRotation As Double = oAttRef.Rotation
                        oAttRef.TransformBy(Matrix3d.Rotation(RotationAngle, dCS.Zaxis, Cur_s_CtrPnt))
                        Dim oText_sCursExt As Extents3d = oAttRef.GeometricExtents
                        oAttRef.Rotation = dRotation
                        oAttRef.Position = GetLocationAfterReset(oAttRef.Position, oText_sCursExt, oAttRef.GeometricExtents)
                    End If
                End If
            End If
        Next

        blkRef.BlockTableRecord = oBlockTableRecord.ObjectId
        oBlockTableRecord.Dispose()

        ' The centre is measured again after rotating. Example: an old centre (6,6) and a new
        ' centre (5,7) give a shift of (1,-1), which brings the centre back to (6,6).
        CurS_MaxPnt = blkRef.GeometryExtentsBestFit.MaxPoint
        CurS_MinPnt = blkRef.GeometryExtentsBestFit.MinPoint
        Dim Cur_s_CtrPntNow As Point3d = New Point3d(CurS_MinPnt.X + ((CurS_MaxPnt.X - CurS_MinPnt.X) / 2), CurS_MinPnt.Y + ((CurS_MaxPnt.Y - CurS_MinPnt.Y) / 2), 0.0)
        blkRef.Position = blkRef.Position.TransformBy(Matrix3d.Displacement(Cur_s_CtrPntNow.GetVectorTo(Cur_s_CtrPnt)))
        UpdateFlipXData(blkRef, acTrans, False, False, True)
    End Sub
    ''' <summary>
    ''' The bounding points are converted into the current UCS, and the extents are built from the
    ''' second and third of them. If anything throws, the plain geometric extents are returned
    ''' instead.
    ''' </summary>
    Private Shared Function GetMTextExtents(ByVal oText As MText) As Extents3d
        Try
            Dim oExtents As Extents3d = New Extents3d()
            Dim oPointCol As Point3dCollection = oText.GetBoundingPoints
            oPointCol = TransformPointWCStoUCS(oPointCol)
            oExtents = New Extents3d(oPointCol(1), oPointCol(2))
            Return oExtents
        Catch
            Return oText.GeometricExtents
        End Try
    End Function
    ''' <summary>
    ''' Applies the inverse of the active document's current UCS matrix to each point and returns a
    ''' new collection, leaving the input untouched.
    ''' </summary>
    Private Shared Function TransformPointWCStoUCS(ByVal opointcol As Point3dCollection) As Point3dCollection
        Dim oPointCollection As Point3dCollection = New Point3dCollection

        Dim oEditor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim oMatrix As Matrix3d = oEditor.CurrentUserCoordinateSystem.Inverse
        For Each oPoint As Point3d In opointcol
            oPointCollection.Add(oPoint.TransformBy(oMatrix))
        Next
        Return oPointCollection
    End Function
    ''' <summary>
    ''' Uses the same strict XY test as AttRefPosIn, but with extents the caller supplies, so it
    ''' needs no block reference.
    ''' </summary>
    Public Shared Function AttrefPoscheck(ByVal bExtents As Extents3d, ByVal attPos As Point3d) As Boolean
        Dim extpnt As Extents3d = bExtents

        If extpnt.MinPoint.X < attPos.X And attPos.X < extpnt.MaxPoint.X And extpnt.MinPoint.Y < attPos.Y And attPos.Y < extpnt.MaxPoint.Y Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

   

#Region "Accessories Handling"

    ''' <summary>
    ''' This function reads the Accessories from Accessory Master and return a list of Accessories.
    ''' </summary>
    ''' <param name="oSymbolProperty">Symbol property helper</param>
    ''' <param name="SymbolId">objectId of the Symbol</param>
    ''' <param name="acDoc">Active Document</param>
    ''' <returns>List of Accessories. It may be empty or null</returns>
    ''' <remarks>Any changes done to this function please notify immediately to other members.</remarks>
    Friend Function ReadSymbolAccessories(ByVal oSymbolProperty As SymbolProperty, ByVal SymbolId As ObjectId, ByVal acDoc As Document) As HyDrawSystem.Accessories
        ' The transaction is used only for reading. On an AutoCAD error it is aborted and Nothing
        ' is returned.
        Dim AcTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim oAccessories As Accessories = Nothing
        Try
            Dim oEntity As Entity = AcTrans.GetObject(SymbolId, OpenMode.ForRead)
            oAccessories = oSymbolProperty.ReadAccessory(oEntity)
            AcTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            AcTrans.Abort()
        Finally
            AcTrans.Dispose()
        End Try
        Return oAccessories
    End Function

    ''' <summary>
    ''' oSubSysBlkRef must be open, and not for write, because it is upgraded here. The subsystem's
    ''' own balloon is drawn through the top-level path, and then each nested block reference and
    ''' polyline is drawn as a subsystem child, all through the oSymbolProperty member rather than a
    ''' parameter.
    ''' </summary>
    Public Sub RotateBalloonsForSubSystem(ByVal acDoc As Document, ByVal oSubSysBlkRef As BlockReference)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Try
            oSubSysBlkRef.UpgradeOpen()
            ModifySingleSymbolsBalloons(acDoc, oSubSysBlkRef, oSymbolProperty, False)
            Dim oBlockTable As BlockTableRecord = acTrans.GetObject(oSubSysBlkRef.BlockTableRecord, OpenMode.ForRead)

            For Each oObjId As ObjectId In oBlockTable
                Dim oEntDBObj As DBObject = acTrans.GetObject(oObjId, OpenMode.ForRead)
                If TypeOf oEntDBObj Is BlockReference Then
                    Dim oBlkRef As BlockReference = CType(oEntDBObj, BlockReference)
                    ModifySingleSymbolsBalloons(acDoc, oBlkRef, oSymbolProperty, True)
                ElseIf TypeOf oEntDBObj Is Polyline Then
                    Dim oPolyEnt As Polyline = CType(oEntDBObj, Polyline)
                    ModifySingleSymbolsBalloons(acDoc, oPolyEnt, oSymbolProperty, True)
                End If
            Next
            oBlockTable.Dispose()
            ' The drawing is regenerated before the commit so the redrawn balloons show.
            acDoc.Editor.Regen()
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Sub

   
   
    ''' <summary>
    ''' The validity check gates only the main balloon, and accessories are processed either way. At
    ''' the top level an envelope gets no main balloon, because its balloon is drawn only when
    ''' IsSubsystem is True. AutoCAD errors are swallowed, so a failure skips the rest of this
    ''' entity's balloons without affecting the caller's loop.
    ''' </summary>
    Private Sub ModifySingleSymbolsBalloons(ByVal acDoc As Document, ByVal oEntity As Entity, ByVal SymbolProperty As SymbolProperty,
                                            ByVal IsSubsystem As Boolean)
        Try
            If SymbolProperty.IsValidSymbol(oEntity) Then
                If SymbolProperty.IsEnvelope(oEntity) Then
                    If IsSubsystem Then SymbolProperty.DrawRotatedEnvelopeBalloonForChild(oEntity.ObjectId) 'not required in HyDraw
                Else
                    If IsSubsystem Then
                        SymbolProperty.DrawRotatedBalloonForSubsystemChild(oEntity.ObjectId)
                    Else
                        SymbolProperty.DrawBalloon(oEntity.ObjectId, IsSubsystem)
                    End If
                End If
            End If
            Dim oAccessories As New Accessories
            ' Nothing here means the read failed, and then no accessory balloons are drawn.
            oAccessories = ReadSymbolAccessories(SymbolProperty, oEntity.ObjectId, acDoc)
            If Not oAccessories Is Nothing Then
                ' Balloon names are built from the index, so three accessories give AccessoryID0,
                ' AccessoryID1 and AccessoryID2.
                For iCount As Integer = 0 To oAccessories.Count - 1
                    If TypeOf oEntity Is BlockReference Then
                        ' When the ID is visible, subsystem children use the subsystem overload
                        ' and top-level symbols pass False. Otherwise the overload taking True
                        ' first and IsSubsystem last is used in both cases.
                        If SymbolProperty.IsAccessoryIDVisible(oEntity.ObjectId) Then
                            If IsSubsystem Then SymbolProperty.DrawAccssryBalloonForSubsystemChild(oEntity.ObjectId, "AccessoryID" & iCount) Else SymbolProperty.DrawAccssryBalloon(oEntity.ObjectId, "AccessoryID" & iCount, False)
                        Else
                            SymbolProperty.DrawAccssryBalloon(oEntity.ObjectId, True, "AccessoryID" & iCount, IsSubsystem)
                        End If
                    ElseIf TypeOf oEntity Is Polyline And SymbolProperty.IsEnvelope(oEntity) Then
                        ' Visibility is checked on AccessoryID0 for every index, so all of an
                        ' envelope's accessory balloons follow the first one.
                        If SymbolProperty.IsEnvelopeAccessoryVisible(oEntity.ObjectId, "AccessoryID0") Then
                            SymbolProperty.DrawAccssryBalloon(oEntity.ObjectId, True, "AccessoryID" & iCount, IsSubsystem)
                        End If
                    End If
                Next
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

#End Region

End Class
