' Mirrors an orifice block reference in place, then mirrors its text a second time so the labels
' keep a sensible layout after the flip. NewOrificeFlip first records where the ITEM# attribute
' sits, using ItemIDBefPos. It then applies the caller's flip matrix to the whole reference and
' mirrors each of its attributes across a centre line of the flipped block's extents. It repeats
' that for attributes of block references nested in the definition, and finally moves the balloons
' by the distance the ITEM# attribute travelled. All of this runs inside the caller's open
' transaction, which the caller must later commit or abort.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Colors
Imports CadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports ACSMComponents.ACSMCOMPONENTS
Imports System.Math
Imports System
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports CadAcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Data.OleDb
Imports System.Windows.Forms

Imports HyDrawSystem
Imports HyDrawCAD.CADCommonTools

Imports AcadDb = Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_Connections
Imports GartaLix
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_CommonFunction.Utils
Imports HyDrawCAD_InsertSymbol
Imports HyDraw.UnitConverter.General
Imports HyDraw.UnitConverter

Partial Public Class CCommand

    ''' <summary>
    ''' Flipmtx moves the whole reference. FH only chooses the axis for the second, text-correcting
    ''' mirror: True uses a vertical axis (left-right), False uses a horizontal axis (up-down).
    ''' </summary>
    Private Sub NewOrificeFlip(ByVal acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal oRfBlk As BlockReference, ByVal Flipmtx As Matrix3d, ByVal FH As Boolean)
        Dim ItemID As Point3d
        Dim ItemIDBefore As Point3d
        ' AutoCAD runtime exceptions are passed on to the caller, whose transaction should then be
        ' aborted, because anything already transformed stays changed in it.
        Try
            ' TransformBy needs the reference open for write; it is set back to read mode once the
            ' work is done.
            If Not oRfBlk.IsWriteEnabled Then oRfBlk.UpgradeOpen()
            If (Not (oRfBlk Is Nothing)) Then
                'Save the ItemID Location before Move
                ItemIDBefore = ItemIDBefPos(oRfBlk, acTrans)
                'Transform the main block to the mirror position
                oRfBlk.TransformBy(Flipmtx)
                Dim attColl As AttributeCollection = oRfBlk.AttributeCollection
                Dim attributeTable As New Dictionary(Of String, Point3d)
                Dim acEnt As Entity
                Dim ObjID As ObjectId
                'Loop through the block reference's attributes
                For Each ObjID In attColl
                    'Open each attribute for reading
                    acEnt = acTrans.GetObject(ObjID, OpenMode.ForRead)
                    'Check to see if it is an attribute
                    If TypeOf acEnt Is AttributeReference Then
                        Dim oAttRef As AttributeReference
                        oAttRef = acEnt
                        If Not oAttRef.IsWriteEnabled Then oAttRef.UpgradeOpen()
                        Dim attExtent As New Extents3d
                        Try
                            attExtent = oAttRef.GeometricExtents
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        End Try

                        ' The axis is taken from the best-fit extents after the flip, so it
                        ' follows the block's new place. These extents are read again for each
                        ' attribute.
                        Dim MainMaxPt As Point3d = oRfBlk.GeometryExtentsBestFit.MaxPoint
                        Dim MainMinPt As Point3d = oRfBlk.GeometryExtentsBestFit.MinPoint

                        'then move the attributes of the main block to the new mirror position
                        Dim vecAtt As Matrix3d

                        Dim plinemid, plinemid_mirror As Point3d
                        Dim plineMirr As Line3d
                        Dim BlkRefPos, BlkRefMirrPos As Point3d
                        ' Example: extents from (10,20) to (30,60). With FH the axis is the
                        ' vertical line x = 20, so a point at x = 12 lands at x = 28. Otherwise
                        ' the axis is y = 40, so a point at y = 25 lands at y = 55.
                        If FH Then
                            plinemid = New Point3d(MainMinPt.X + (MainMaxPt.X - MainMinPt.X) / 2, MainMaxPt.Y, 0)
                            plinemid_mirror = New Point3d(MainMinPt.X + (MainMaxPt.X - MainMinPt.X) / 2, MainMinPt.Y, 0)
                            plineMirr = New Line3d(plinemid, plinemid_mirror)
                            vecAtt = Matrix3d.Mirroring(New Line3d(plinemid, plinemid_mirror))
                        Else
                            BlkRefPos = New Point3d(MainMinPt.X, MainMinPt.Y + (MainMaxPt.Y - MainMinPt.Y) / 2, 0)
                            BlkRefMirrPos = New Point3d(MainMaxPt.X, MainMinPt.Y + (MainMaxPt.Y - MainMinPt.Y) / 2, 0)
                            vecAtt = Matrix3d.Mirroring(New Line3d(BlkRefPos, BlkRefMirrPos))
                        End If
                        ' The attribute was already moved by the flip and is now mirrored a second
                        ' time across the axis computed above.
                        oAttRef.TransformBy(vecAtt)
                        ' The ITEM# position is read after both transforms, so the balloon offset
                        ' measures its net move. If no attribute has this exact tag, ItemID stays
                        ' at its default, the origin.
                        If oAttRef.Tag = "ITEM#" Then
                            ItemID = oAttRef.Position
                        End If
                        ' Each attribute goes back to read mode once it has been mirrored.
                        oAttRef.DowngradeOpen()
                    End If
                Next

                ' Entities in the definition are shared by every reference to this block, so
                ' changes made here show in all its inserts.
                Dim DefBlkTrRc As BlockTableRecord = acTrans.GetObject(oRfBlk.BlockTableRecord, OpenMode.ForRead)
                For Each bId As ObjectId In DefBlkTrRc
                    ' Each definition entity is opened for write, but only nested block references
                    ' are processed; other entity types are passed over.
                    Dim DefBlkEnt As Entity = acTrans.GetObject(bId, OpenMode.ForWrite)
                    Dim HasUCase As Boolean = False
                    If TypeOf DefBlkEnt Is BlockReference Then
                        Dim DefBlkRef As BlockReference = DefBlkEnt
                        ' Names starting with *U mark anonymous blocks. For these, blank
                        ' attributes are mirrored as well.
                        If DefBlkRef.Name.ToUpperInvariant.StartsWith("*U") Then
                            HasUCase = True
                        End If
                        Dim DefBlkExtent As New Extents3d
                        ' If the extents cannot be computed, the exception is swallowed and the
                        ' default Extents3d is used, so the axis is built from its default points.
                        Try
                            DefBlkExtent = DefBlkEnt.GeometricExtents
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception

                        End Try
                        Dim DefBlkPlinemid, DefBlkPlinemid_mirror As Point3d
                        Dim DeffBlkPlineMirr As Line3d
                        Dim DefBlkBlkRefPos, DefBlkBlkRefMirrPos As Point3d
                        Dim DefBlkvecAtt As Matrix3d
                        ' This uses the same axis rule as the main block, applied to the nested
                        ' reference's own extents. For example, extents (0,0) to (4,2) give the
                        ' line x = 2 with FH, or y = 1 without it.
                        If FH Then
                            DefBlkPlinemid = New Point3d(DefBlkExtent.MinPoint.X + (DefBlkExtent.MaxPoint.X - DefBlkExtent.MinPoint.X) / 2, DefBlkExtent.MinPoint.Y, 0)
                            DefBlkPlinemid_mirror = New Point3d(DefBlkExtent.MinPoint.X + (DefBlkExtent.MaxPoint.X - DefBlkExtent.MinPoint.X) / 2, DefBlkExtent.MaxPoint.Y, 0)
                            DeffBlkPlineMirr = New Line3d(DefBlkPlinemid, DefBlkPlinemid_mirror)
                            DefBlkvecAtt = Matrix3d.Mirroring(DeffBlkPlineMirr)
                        Else
                            DefBlkBlkRefPos = New Point3d(DefBlkExtent.MinPoint.X, DefBlkExtent.MinPoint.Y + (DefBlkExtent.MaxPoint.Y - DefBlkExtent.MinPoint.Y) / 2, 0)
                            DefBlkBlkRefMirrPos = New Point3d(DefBlkExtent.MaxPoint.X, DefBlkExtent.MinPoint.Y + (DefBlkExtent.MaxPoint.Y - DefBlkExtent.MinPoint.Y) / 2, 0)
                            DefBlkvecAtt = Matrix3d.Mirroring(New Line3d(DefBlkBlkRefPos, DefBlkBlkRefMirrPos))
                        End If
                        Dim DefBlkAttColl As New Collection
                        If HasUCase Then
                            For Each oId As ObjectId In DefBlkRef.AttributeCollection
                                Dim oAttRef As AttributeReference = acTrans.GetObject(oId, OpenMode.ForWrite)
                                ' The axis is rebuilt from the same nested extents for every
                                ' attribute, so each one gets an identical mirror matrix.
                                If FH Then
                                    DefBlkPlinemid = New Point3d(DefBlkExtent.MinPoint.X + (DefBlkExtent.MaxPoint.X - DefBlkExtent.MinPoint.X) / 2, DefBlkExtent.MinPoint.Y, 0)
                                    DefBlkPlinemid_mirror = New Point3d(DefBlkExtent.MinPoint.X + (DefBlkExtent.MaxPoint.X - DefBlkExtent.MinPoint.X) / 2, DefBlkExtent.MaxPoint.Y, 0)
                                    DeffBlkPlineMirr = New Line3d(DefBlkPlinemid, DefBlkPlinemid_mirror)
                                    DefBlkvecAtt = Matrix3d.Mirroring(DeffBlkPlineMirr)
                                Else
                                    DefBlkBlkRefPos = New Point3d(DefBlkExtent.MinPoint.X, DefBlkExtent.MinPoint.Y + (DefBlkExtent.MaxPoint.Y - DefBlkExtent.MinPoint.Y) / 2, 0)
                                    DefBlkBlkRefMirrPos = New Point3d(DefBlkExtent.MaxPoint.X, DefBlkExtent.MinPoint.Y + (DefBlkExtent.MaxPoint.Y - DefBlkExtent.MinPoint.Y) / 2, 0)
                                    DefBlkvecAtt = Matrix3d.Mirroring(New Line3d(DefBlkBlkRefPos, DefBlkBlkRefMirrPos))
                                End If
                                ' A blank attribute temporarily gets the text 1 so it has a size
                                ' to measure before and after mirroring. The text is then cleared
                                ' again, so the value the user sees is unchanged.
                                If oAttRef.TextString.Trim = "" Then
                                    oAttRef.TextString = 1
                                    Dim OldExtent As Extents3d = oAttRef.GeometricExtents
                                    oAttRef.TransformBy(DefBlkvecAtt)
                                    ' GetLocationAfterReset gets the current alignment point and
                                    ' the extents before and after the mirror, and its result
                                    ' becomes the new alignment point.
                                    oAttRef.AlignmentPoint = GetLocationAfterReset(oAttRef.AlignmentPoint, OldExtent, oAttRef.GeometricExtents)
                                    oAttRef.TextString = ""
                                Else
                                    Dim OldExtent As Extents3d = oAttRef.GeometricExtents
                                    oAttRef.TransformBy(DefBlkvecAtt)
                                    oAttRef.AlignmentPoint = GetLocationAfterReset(oAttRef.AlignmentPoint, OldExtent, oAttRef.GeometricExtents)

                                End If
                            Next
                        Else
                            For Each oId As ObjectId In DefBlkRef.AttributeCollection
                                Dim oAttRef As AttributeReference = acTrans.GetObject(oId, OpenMode.ForWrite)
                                ' For nested blocks that are not anonymous, attributes with blank
                                ' or whitespace-only text are skipped entirely.
                                If oAttRef.TextString.Trim <> String.Empty Then
                                    If FH Then
                                        DefBlkPlinemid = New Point3d(DefBlkExtent.MinPoint.X + (DefBlkExtent.MaxPoint.X - DefBlkExtent.MinPoint.X) / 2, DefBlkExtent.MinPoint.Y, 0)
                                        DefBlkPlinemid_mirror = New Point3d(DefBlkExtent.MinPoint.X + (DefBlkExtent.MaxPoint.X - DefBlkExtent.MinPoint.X) / 2, DefBlkExtent.MaxPoint.Y, 0)
                                        DeffBlkPlineMirr = New Line3d(DefBlkPlinemid, DefBlkPlinemid_mirror)
                                        DefBlkvecAtt = Matrix3d.Mirroring(DeffBlkPlineMirr)
                                    Else
                                        DefBlkBlkRefPos = New Point3d(DefBlkExtent.MinPoint.X, DefBlkExtent.MinPoint.Y + (DefBlkExtent.MaxPoint.Y - DefBlkExtent.MinPoint.Y) / 2, 0)
                                        DefBlkBlkRefMirrPos = New Point3d(DefBlkExtent.MaxPoint.X, DefBlkExtent.MinPoint.Y + (DefBlkExtent.MaxPoint.Y - DefBlkExtent.MinPoint.Y) / 2, 0)
                                        DefBlkvecAtt = Matrix3d.Mirroring(New Line3d(DefBlkBlkRefPos, DefBlkBlkRefMirrPos))
                                    End If
                                    Dim OldExtent As Extents3d = oAttRef.GeometricExtents
                                    oAttRef.TransformBy(DefBlkvecAtt)
                                    oAttRef.AlignmentPoint = GetLocationAfterReset(oAttRef.AlignmentPoint, OldExtent, oAttRef.GeometricExtents)
                                End If
                            Next
                        End If

                    End If
                Next

                ' The displacement runs from the ITEM# position before the flip to its position
                ' after. For example, (10,5) to (14,5) gives a move of 4 along X.
                Dim Offset As Matrix3d = Matrix3d.Displacement(ItemIDBefore.GetVectorTo(ItemID))
                Dim SymProp As New SymbolProperty(acDoc)
                ' The balloons belonging to the flipped block are passed this displacement within
                ' the same transaction, with False as the final argument.
                SymProp.RelocateBalloons(oRfBlk, Offset, acTrans, False)
                SymProp = Nothing
            End If
            ' The reference is returned to read mode only on success; on an exception it is left
            ' as it was when the error occurred.
            oRfBlk.DowngradeOpen()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' AutoCAD exceptions are re-raised unchanged, so the caller decides whether to abort
            ' the transaction holding the partial changes.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Position of the first attribute whose tag is exactly ITEM#, compared
    ''' case-sensitively. If none matches, the function ends without a Return and yields the default
    ''' Point3d, the origin. NewOrificeFlip must call it before transforming the block so that the
    ''' value reflects the unflipped position.
    ''' </summary>
    Private Function ItemIDBefPos(ByVal BlkRef As BlockReference, ByVal Tr As Transaction) As Point3d
        Dim attColl As AttributeCollection = BlkRef.AttributeCollection
        Dim acEnt As Entity
        Dim ObjID As ObjectId
        Dim ItemIDPos As Point3d
        Dim attributeTable As New Dictionary(Of String, Point3d)

        'Loop through the block reference's attributes
        For Each ObjID In attColl

            'Open each attribute for reading
            acEnt = Tr.GetObject(ObjID, OpenMode.ForRead)

            'Check to see if it is an attribute
            If TypeOf acEnt Is AttributeReference Then
                Dim oAttRef As AttributeReference
                oAttRef = acEnt
                Dim attExtent As New Extents3d
                Try
                    attExtent = oAttRef.GeometricExtents
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
                oAttRef.UpgradeOpen()
                If oAttRef.Tag = "ITEM#" Then
                    ItemIDPos = oAttRef.Position
                    Return ItemIDPos
                End If
            End If
        Next
    End Function

End Class
