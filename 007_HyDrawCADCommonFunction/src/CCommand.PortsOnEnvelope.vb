' Selects the envelope polylines tagged with extended data, turns an external port block to face
' along a line and links it to an envelope through xdata, rotates a block's content while keeping
' its text readable and the symbol centred, and reads stack xdata to find the symbols stacked with
' a given one. The port path runs GetPortEnvelopeIntersectionPt, then
' RotateExternalPortMoveToEnvelope, then RotateSymbol, and only after that writes the xdata that
' records the chosen angle. GetPortEnvelopeIntersectionPt and the stack queries open and commit
' their own transactions. RotateExternalPortMoveToEnvelope and RotateSymbolforPort work inside the
' transaction they are given. The stack queries always use the active document's database, and
' they read handles that are stored as decimal text.
Option Explicit On


Imports System.Data.OleDb
Imports System.Security.Cryptography

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry

Imports HyDrawSystem.Command
Imports ValnoNex.CCommand
Imports HyDrawCAD_DataInterface.CCommand
Imports GartaLix.CCommand
Imports HyDrawCAD_ObjectsManager.CCommand

Imports HyDraw.CCommand
Imports RenneRo.clsResourceManager

Imports MxDrawXLib
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_Connections.CCommand
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports HyDrawCAD_InsertSymbol.CCommand
Partial Public Class CCommand

    ''' <summary>
    ''' Returns the ids of every entity carrying xdata under EnvelopeXdataAppName; when the
    ''' selection fails or matches nothing the function returns Nothing, so callers must test for
    ''' Nothing before iterating.
    ''' </summary>
    Public Shared Function SelectAllHyDrawEnvelope(ByVal acDocument As Document) As ObjectId()
        Dim aEnvFilter(0) As TypedValue
        ' The filter matches on the xdata application name (DXF 1001) alone, so the entity type,
        ' layer and xdata contents play no part in the match.
        aEnvFilter.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, EnvelopeXdataAppName), 0)

        Dim oEnvFilter As New SelectionFilter(aEnvFilter)
        Dim oEnvSelRes As PromptSelectionResult = acDocument.Editor.SelectAll(oEnvFilter)
        Dim aSelEnvColl As SelectionSet = oEnvSelRes.Value

        If oEnvSelRes.Status = PromptStatus.OK Then
            aSelEnvColl = oEnvSelRes.Value

            If Not aSelEnvColl Is Nothing Then
                SelectAllHyDrawEnvelope = aSelEnvColl.GetObjectIds()
            End If
        End If
    End Function
    ''' <summary>
    ''' Only the count of oPointColl matters: with at least one point it registers "EnvelopeData",
    ''' turns the port and stamps the xdata, then returns True; with an empty collection nothing
    ''' changes and it returns False.
    ''' </summary>
    Private Shared Function GetPortEnvelopeIntersectionPt(ByVal acDoc As Document,
                                                   ByVal oEnvelope As Polyline,
                                                   ByVal acLine As Line,
                                                   ByVal blkRef As BlockReference,
                                                   ByVal EnvObjID As ObjectId,
                                                   ByVal oPointColl As Point3dCollection,
                                                   ByVal oPosition As Integer) As Boolean

        GetPortEnvelopeIntersectionPt = False

        Dim strEnvAppName As String = "EnvelopeData"

        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                'Open the Registered application's (EnvelopeData) table for read
                Dim oRegAppTable As RegAppTable = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForRead)

                If oPointColl.Count > 0 Then

                    ' Xdata can be attached only under an application name already in the
                    ' RegAppTable, so the table is upgraded to write only when the record is
                    ' missing, and the new record is handed to the transaction so that commit or
                    ' abort covers it.
                    If oRegAppTable.Has(strEnvAppName) = False Then
                        Dim oRegAppTblRcd As New RegAppTableRecord

                        With oRegAppTblRcd
                            .Name = strEnvAppName
                        End With

                        oRegAppTable.UpgradeOpen()

                        oRegAppTable.Add(oRegAppTblRcd)

                        acTrans.AddNewlyCreatedDBObject(oRegAppTblRcd, True)

                    End If

                    ' Open the block reference for write
                    blkRef.UpgradeOpen()
                    ' The port is turned before the xdata is built because the angle this call
                    ' returns is the value stored in the last xdata entry.
                    Dim oRotationAngle As Double = RotateExternalPortMoveToEnvelope(acTrans, acLine, blkRef)

                    'Add EnvelopeData, Envelope Handle, Postion XData to block reference
                    Dim oResBuf As New ResultBuffer
                    ' Fixed record order: app name, envelope handle as decimal text, position,
                    ' flag, then the rotation angle in whole degrees as an integer (1070), where
                    ' RemoveXdataFromPort reads it; readers that take the last real as the position
                    ' pass it by.
                    With oResBuf
                        .Add(New TypedValue(DxfCode.ExtendedDataRegAppName, strEnvAppName))
                        ' The handle is written in decimal, so a handle shown as 1F is stored as
                        ' "31", and any reader must parse it as a decimal Long.
                        .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, EnvObjID.Handle.Value.ToString))
                        ' oPosition is an integer but is stored as a real, so readers get a Double
                        ' back.
                        .Add(New TypedValue(DxfCode.ExtendedDataReal, oPosition))
                        .Add(New TypedValue(DxfCode.ExtendedDataDist, True))
                        ' The angle is always 0, 90, 180 or -90, so CShort stores it exactly.
                        .Add(New TypedValue(DxfCode.ExtendedDataInteger16, CShort(oRotationAngle)))
                    End With
                    blkRef.XData = oResBuf

                    GetPortEnvelopeIntersectionPt = True
                End If

                acTrans.Commit()

            Catch ex As System.Exception
                ' Any exception aborts the transaction, which rolls back everything done through
                ' acTrans, including the new regapp record and the xdata; the exception is not
                ' rethrown.
                acTrans.Abort()
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Picks a facing angle from the line's direction using a 0.1 tolerance. For example,
    ''' (0,0)→(0,5) gives 90, (5,0)→(0,0) gives 180, and (0,0)→(5,0) gives 0. A slanted line such as
    ''' (0,0)→(3,4) fits neither test and also stays at 0.
    ''' </summary>
    Private Shared Function RotateExternalPortMoveToEnvelope(ByVal oTrans As Transaction, ByVal acLine As Line, ByVal oPortBlk As BlockReference) As Double
        Dim oRotationAngle As Integer

        ' The horizontal test runs first, so a line within 0.1 on both axes is treated as
        ' horizontal.
        If Math.Abs(acLine.StartPoint.Y - acLine.EndPoint.Y) <= 0.1 Then
            ' The empty branch leaves the default 0 for lines drawn left to right.
            If acLine.StartPoint.X < acLine.EndPoint.X Then
            ElseIf acLine.StartPoint.X > acLine.EndPoint.X Then
                oRotationAngle = 180
            End If
        ElseIf Math.Abs(acLine.StartPoint.X - acLine.EndPoint.X) <= 0.1 Then
            If acLine.StartPoint.Y < acLine.EndPoint.Y Then
                oRotationAngle = 90
            ElseIf acLine.StartPoint.Y > acLine.EndPoint.Y Then
                oRotationAngle = -90
            End If
        End If
        Call RotateSymbol(oTrans, oPortBlk, oRotationAngle)
        Return oRotationAngle
    End Function

    ''' <summary>
    ''' Rotates the entities inside the block definition about its base point rather than setting
    ''' the reference's Rotation, then turns the text back so it stays readable and moves the
    ''' reference so its visual centre does not shift. blkRef must already be open for write in
    ''' acTrans because its BlockTableRecord and Position are assigned here.
    ''' </summary>
    Private Shared Sub RotateSymbolforPort(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal blkRef As BlockReference, ByVal RotationAngle As Double)
        Dim acBlkTblRec As BlockTableRecord
        acBlkTblRec = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)

        Dim oMaxPt As Point3d = blkRef.GeometryExtentsBestFit.MaxPoint()
        Dim oMinPt As Point3d = blkRef.GeometryExtentsBestFit.MinPoint()
        Dim squiggleCenter As Point3d
        ' This centre of the best-fit extents is taken before any rotation. It is used as the
        ' pivot for the solenoid attributes and as the target when the block is re-centred at the
        ' end.
        squiggleCenter = New Point3d(((oMaxPt.X - oMinPt.X) / 2) + oMinPt.X, ((oMaxPt.Y - oMinPt.Y) / 2) + oMinPt.Y, 0)

        ' When other references share this definition, editing it would turn them as well, so its
        ' content is copied into a new anonymous definition and only blkRef is pointed at the
        ' copy; a definition used by this reference alone is edited in place.
        If acBlkTblRec.GetBlockReferenceIds(True, False).Count > 1 Then
            Dim acDocDb As Database = acDoc.Database

            ' Collect all the objects in a block definition into
            ' a drawing (Database object).

            Dim tempDb As Database = acDocDb.Wblock(acBlkTblRec.ObjectId)

            ' Insert a block as an anonymous block, adding it to the 
            ' block table of the drawing.

            Dim blockDefId As ObjectId = acDocDb.Insert("", tempDb, True)
            blkRef.BlockTableRecord = blockDefId
            acBlkTblRec = acTrans.GetObject(blockDefId, OpenMode.ForWrite)
            ' A GUID name keeps each copy's name distinct from every other copy.
            acBlkTblRec.Name = (Guid.NewGuid).ToString
            tempDb.Dispose()
        End If

        If Not acBlkTblRec.IsWriteEnabled Then acBlkTblRec.UpgradeOpen()

        Dim acBlkTblRecEnum As BlockTableRecordEnumerator
        Dim acEntity As Entity

        Dim acVec3d As Vector3d
        Dim acPnt3d As Point3d
        Dim acMat3d As Matrix3d

        ' The angle is converted to radians for Matrix3d.Rotation, so 90 becomes about 1.5708;
        ' RotationAngle is reused, and every later use of it is therefore in radians.
        RotationAngle = (Math.PI / 180) * RotationAngle
        acVec3d = New Vector3d(0.0, 0.0, 1.0)
        acPnt3d = New Point3d(0.0, 0.0, 0.0)
        acMat3d = Matrix3d.Rotation(RotationAngle, acVec3d, acPnt3d)

        acBlkTblRecEnum = acBlkTblRec.GetEnumerator()
        While acBlkTblRecEnum.MoveNext

            acEntity = acTrans.GetObject(acBlkTblRecEnum.Current, OpenMode.ForWrite)

            ' Every entity except an attribute reference is turned with the matrix; text inside is
            ' then turned back by the same angle.
            If (TypeOf acEntity Is AttributeReference) = False Then

                acEntity.TransformBy(acMat3d)

                If (TypeOf acEntity Is BlockReference) Then
                    Dim acBlkRef As BlockReference = acEntity

                    Dim BlkAttColl As New Collection

                    'code to reset the complete attribute to normal 0Degree stage
                    Dim acAttColl As AttributeCollection = acBlkRef.AttributeCollection
                    For Each oAttrID As ObjectId In acAttColl
                        Dim oAttRef As AttributeReference

                        oAttRef = acTrans.GetObject(oAttrID, OpenMode.ForWrite)
                        ' Blank text is left as the transform placed it.
                        If Not oAttRef.TextString.Trim() = String.Empty Then
                            Dim textExtent As Extents3d = oAttRef.GeometricExtents()

                            ' Subtracting the angle cancels the turn just applied, so a label at 0
                            ' rad still reads at 0 after a 90-degree rotation.
                            ' GetLocationAfterReset receives the position together with the
                            ' extents taken before and after the reset.
                            oAttRef.Rotation = oAttRef.Rotation - RotationAngle

                            oAttRef.Position = GetLocationAfterReset(oAttRef.Position, textExtent, oAttRef.GeometricExtents())
                        End If
                    Next
                ElseIf TypeOf acEntity Is MText Then
                    Dim mtext As MText = acEntity
                    If Not mtext.Text.Trim() = String.Empty Then

                        ' Failures while measuring or resetting MText are swallowed, so that text
                        ' stays turned with the body and the loop continues.
                        Try
                            Dim textExtent As Extents3d = GetMTextExtents(mtext)

                            mtext.Rotation = mtext.Rotation - RotationAngle

                            mtext.Location = GetLocationAfterReset(mtext.Location, textExtent, GetMTextExtents(mtext))

                        Catch ex As Exception

                        End Try
                    End If
                ElseIf TypeOf acEntity Is DBText Then
                    Dim text As DBText = acEntity
                    If Not text.TextString.Trim() = String.Empty Then
                        Try
                            Dim textExtent As Extents3d = text.GeometricExtents()

                            text.Rotation = text.Rotation - RotationAngle

                            text.Position = GetLocationAfterReset(text.Position, textExtent, text.GeometricExtents())

                        Catch ex As Exception

                        End Try
                    End If

                End If
            Else
                Dim attRef As AttributeReference = acEntity
                ' An attribute whose tag is ITEM#, in any letter case, is neither rotated nor
                ' reset.
                If attRef.Tag.ToUpperInvariant <> "ITEM#" Then
                    attRef.TransformBy(acMat3d)

                    'code to reset the complete attribute to normal 0Degree stage

                    If Not attRef.TextString.Trim() = String.Empty Then
                        Dim textExtent As Extents3d = attRef.GeometricExtents()

                        attRef.Rotation = attRef.Rotation - RotationAngle

                        attRef.Position = GetLocationAfterReset(attRef.Position, textExtent, attRef.GeometricExtents())
                    End If


                End If
            End If

        End While


        'This is a workarround to fix the solenoind description text going outside the valve body
        Dim ucs As Matrix3d = acDoc.Editor.CurrentUserCoordinateSystem
        Dim ucsEarlier As CoordinateSystem3d = ucs.CoordinateSystem3d
        Dim attColl2 As AttributeCollection = blkRef.AttributeCollection
        For Each oAttrID As ObjectId In attColl2
            If oAttrID.IsErased = False Then
                Dim oAttRef2 As AttributeReference = acTrans.GetObject(oAttrID, OpenMode.ForWrite)
                ' Only the outer reference's own attributes whose tag contains "Solenoid" together
                ' with "Function" or "ID" get this step; the match is case-sensitive and erased
                ' ids are skipped.
                If (oAttRef2.Tag.Trim.Contains("Solenoid")) And (oAttRef2.Tag.Trim.Contains("Function") Or oAttRef2.Tag.Trim.Contains("ID")) Then
                    If oAttRef2.TextString = "" Then
                    Else
                        Dim ang1 As Double = oAttRef2.Rotation
                        ' The attribute is swung about the pre-rotation centre by the same angle,
                        ' and its saved rotation is then restored, so the text follows the valve
                        ' body while staying level.
                        oAttRef2.TransformBy(Matrix3d.Rotation(RotationAngle, ucsEarlier.Zaxis, squiggleCenter))
                        Dim textExtent As Extents3d = oAttRef2.GeometricExtents()
                        oAttRef2.Rotation = ang1
                        oAttRef2.Position = GetLocationAfterReset(oAttRef2.Position, textExtent, oAttRef2.GeometricExtents())
                    End If
                End If
            End If
        Next
        ' Close the local block table
        blkRef.BlockTableRecord = acBlkTblRec.ObjectId
        acBlkTblRec.Dispose()

        oMaxPt = blkRef.GeometryExtentsBestFit().MaxPoint
        oMinPt = blkRef.GeometryExtentsBestFit().MinPoint
        Dim newCenter As Point3d = New Point3d(oMinPt.X + ((oMaxPt.X - oMinPt.X) / 2), oMinPt.Y + ((oMaxPt.Y - oMinPt.Y) / 2), 0)
        ' Shifts the reference so the new extents centre lands on the old one. For example, with
        ' an old centre of (10,10) and a new centre of (12,9), Position moves by (-2,1), so the
        ' symbol looks turned about its own centre.
        blkRef.Position = blkRef.Position.TransformBy(Matrix3d.Displacement(newCenter.GetVectorTo(squiggleCenter)))

        ' The flip xdata is updated only after the definition and position are final.
        UpdateFlipXData(blkRef, acTrans, False, False, True)


    End Sub

    ''' <summary>
    ''' Returns True when the entity has any xdata under StackXData, whatever its contents; an
    ''' unreadable id aborts the transaction and returns False.
    ''' </summary>
    Public Shared Function IsStacked(ByVal SymbolID As ObjectId) As Boolean
        Dim StackedFlag As Boolean = False
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                Dim ent As Entity = acTrans.GetObject(SymbolID, OpenMode.ForRead)
                Dim rb As ResultBuffer = ent.GetXDataForApplication(StackXData)
                If Not rb Is Nothing Then StackedFlag = True

                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
                Return False
            End Try
        End Using
        Return StackedFlag
    End Function

    ''' <summary>
    ''' For block references, each 1000 entry under StackXData is read as a decimal handle and
    ''' resolved without creating objects. The result is True whenever that xdata exists, even with
    ''' no 1000 entries; any other entity type returns False with an empty collection.
    ''' </summary>
    Public Shared Function IsStackedSymbols(ByVal SymbolID As ObjectId, ByRef SymbolIDCol As ObjectIdCollection) As Boolean
        Dim StackedFlag As Boolean = False
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                ' The collection is cleared first so it holds only this call's ids. If a handle
                ' fails to parse or resolve, the call returns False and the collection keeps the
                ' ids added before that failure.
                SymbolIDCol.Clear()
                Dim ent As Entity = acTrans.GetObject(SymbolID, OpenMode.ForRead)
                If TypeOf ent Is BlockReference Then
                    Dim blkref As BlockReference = ent
                    Dim rb As ResultBuffer = blkref.GetXDataForApplication(StackXData)
                    Dim k As Integer = 0
                    If Not rb Is Nothing Then
                        For Each tv As TypedValue In rb
                            ' 1000 is the code for ExtendedDataAsciiString; the type code is
                            ' compared as text.
                            If tv.TypeCode.ToString.Equals("1000") Then ' Xrecord handle

                                SymbolIDCol.Add(acDoc.Database.GetObjectId(False, New Handle(CType(tv.Value, Long)), 0))

                            End If
                        Next

                        StackedFlag = True
                    End If
                End If
                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
                Return False
            End Try
        End Using
        Return StackedFlag
    End Function

    ''' <summary>
    ''' Works like the two-argument overload but accepts any entity type and also reads the stack
    ''' option. It then sorts the ids and computes their extents in the same transaction before
    ''' committing.
    ''' </summary>
    Public Shared Function IsStackedSymbols(ByVal SymbolID As ObjectId, ByRef SymbolIDs As ObjectIdCollection, ByRef StackedOption As Integer) As Boolean
        Dim StackedFlag As Boolean = False
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                SymbolIDs.Clear()
                Dim ent As Entity = acTrans.GetObject(SymbolID, OpenMode.ForRead)
                Dim rb As ResultBuffer = ent.GetXDataForApplication(StackXData)
                Dim k As Integer = 0
                If Not rb Is Nothing Then
                    For Each tv As TypedValue In rb
                        If tv.TypeCode.ToString.Equals("1000") Then ' Xrecord handle
                            SymbolIDs.Add(acDoc.Database.GetObjectId(False, New Handle(CType(tv.Value, Long)), 0))

                        End If

                        ' Only the first 1070 value is taken because k stops later reads; when
                        ' there is none, StackedOption keeps the value the caller passed in.
                        If k = 0 Then
                            If tv.TypeCode.ToString.Equals("1070") Then ' Int Option
                                ' StackedOption The Options are 
                                '   1= Sort by clockwise
                                '   2=sort by anti-clockwise
                                StackedOption = CType(tv.Value, Integer)
                                k = k + 1
                            End If
                        End If
                    Next
                    'Sort the Stacked Sym as per the Option
                    SortStackedSymAccToPos(acTrans, SymbolIDs, StackedOption)
                    'Get the Stcaked Sym Extents
                    GetStackSymbolEXtents(acTrans, SymbolIDs)

                    StackedFlag = True
                End If
                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
                Return False
            End Try
        End Using
        Return StackedFlag
    End Function

 
End Class
