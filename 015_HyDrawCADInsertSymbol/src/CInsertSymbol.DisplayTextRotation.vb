' Rotates the attributes of a placed block, then turns upside-down text upright, and separately
' sorts attribute texts into inside and outside text. RelocateItemIDandAttrbRefSubSys applies the
' rotation, resets the angle and moves each text back to the box center it had just after
' rotating. The two display checks keep each entity's rotation in degrees as XData under an
' application named after the entity's handle value. They create and register that XData on first
' use through updatedisplayPropertyXdata and RegisterXData. All reads and writes go through the
' caller's transaction and the module-level oDocument.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports RenneRo.Localization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application 'interface to AutoCAD application
Imports System.Windows.Forms
Imports System.ComponentModel
Imports HyDraw.UnitConverter
Imports System.Web
Imports System.Security.Cryptography
Imports HyDraw.IO
Imports HyDrawCAD_CommonFunction
Imports ValnoNex
Imports HyDrawCAD_Connections
Imports HyDrawCAD_Settings
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_ObjectManager
Imports HyDrawCAD2021_Utility
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD

Partial Public Class CInsertSymbol


    'implement relocation after rotation, make it make sense
    Public Sub RelocateItemIDandAttrbRefSubSys(ByVal RotationMatrix As Matrix3d, ByVal blkref As BlockReference, ByVal actrans As Transaction)
        Dim oAttColl As Autodesk.AutoCAD.DatabaseServices.AttributeCollection = blkref.AttributeCollection

        For Each objID As ObjectId In oAttColl
            Dim IDObj As ObjectId = objID
            If IDObj.IsErased = False Then
                Dim attref As AttributeReference = actrans.GetObject(IDObj, OpenMode.ForWrite)
                If attref.TextString.Trim<> String.Empty Then
                    attref.TransformBy(RotationMatrix)
                    Dim ExtentsBefore As Extents3d
                    ' Any exception while reading extents or resetting the angle leaves this
                    ' attribute as it stands after the rotation, and the loop goes on to the next
                    ' attribute.
                    Try
                        ' Extents are read after the rotation but before the angle reset. The
                        ' recentering below therefore restores the rotated position of the text
                        ' box, not its position before rotating.
                        ExtentsBefore = attref.GeometricExtents
                        ' Tags equal to ItemIDTag after upper-casing, or containing AccessoryID,
                        ' are set level and are not recentered.
                        If (attref.Tag.ToUpperInvariant = ItemIDTag) Or (attref.Tag.Contains("AccessoryID")) Then
                            attref.Rotation = 0
                        Else
                            ' The angle is compared to 10 decimal places. 180 degrees becomes 0 and
                            ' 270 becomes 90, while any other angle is left as rotated.
                            If Math.Round(attref.Rotation, 10) = Math.Round(Math.PI, 10) Then
                                attref.Rotation = 0
                            ElseIf Math.Round(attref.Rotation, 10) = Math.Round(3 * Math.PI / 2, 10) Then
                                attref.Rotation = Math.PI / 2
                            End If
                            ' Multiline attributes rebuild their MText and realign against the
                            ' database first, so that the extents read for recentering reflect the
                            ' new angle.
                            If attref.IsMTextAttribute Then
                                attref.UpdateMTextAttribute()
                                attref.AdjustAlignment(oDocument.Database)
                            End If
                            AfterChangingRotationDegreeRelocateAttToOriginalPosition(attref.AlignmentPoint, ExtentsBefore, attref.GeometricExtents(), attref)
                        End If
                    Catch ex As System.Exception

                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves attref in XY by the vector from the center of ExtentsAfter to the center of
    ''' ExtentsBefore; both centers have Z 0. Example: before (0,0)-(4,2) has center (2,1) and after
    ''' (1,1)-(3,5) has center (2,3), so the text shifts by (0,-2).
    ''' </summary>
    Public Function AfterChangingRotationDegreeRelocateAttToOriginalPosition(ByVal LocationPoint As Point3d, ByVal ExtentsBefore As Extents3d, ExtentsAfter As Extents3d, ByVal attref As AttributeReference) As Point3d
        Dim CenterPtBefore As Point3d = New Point3d((ExtentsBefore.MinPoint.X + (ExtentsBefore.MaxPoint.X - ExtentsBefore.MinPoint.X) / 2), (ExtentsBefore.MinPoint.Y + (ExtentsBefore.MaxPoint.Y - ExtentsBefore.MinPoint.Y) / 2), 0)
        Dim CenterPTafter As Point3d = New Point3d((ExtentsAfter.MinPoint.X + (ExtentsAfter.MaxPoint.X - ExtentsAfter.MinPoint.X) / 2), (ExtentsAfter.MinPoint.Y + (ExtentsAfter.MaxPoint.Y - ExtentsAfter.MinPoint.Y) / 2), 0)
        attref.TransformBy(Matrix3d.Displacement(CenterPTafter.GetVectorTo(CenterPtBefore)))
    End Function

    ''' <summary>
    ''' Returns True when the definition's alignment point lies strictly inside the Gminp-Gmaxp box,
    ''' or when its stored angle is not zero. Missing XData is first created from the current
    ''' rotation, so a definition at π/2 stores 90 and then counts as True.
    ''' </summary>
    Private Function DisplayTextRotationOfAD(ByVal attdef As AttributeDefinition, ByVal acTrans As Transaction, ByVal Gmaxp As Point3d, ByVal Gminp As Point3d) As Boolean
        Dim AttDefResBuff As ResultBuffer = attdef.GetXDataForApplication(attdef.Handle.Value)
        If AttDefResBuff Is Nothing Then
            updatedisplayPropertyXdata(attdef.Rotation * (180 / Math.PI), acTrans, attdef, attdef.Handle.Value)
            AttDefResBuff = attdef.GetXDataForApplication(attdef.Handle.Value)
        End If
        ' Index 0 is the application name and index 1 the angle in degrees, the layout that
        ' updatedisplayPropertyXdata writes.
        Dim DisplayText As Object = AttDefResBuff.AsArray(1).Value

        If AttDefInorOut(Gmaxp, Gminp, attdef.AlignmentPoint) Or DisplayText <> 0.0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' For each attribute with nonblank text, records True if any of these holds: its alignment
    ''' point is strictly inside the block's best-fit extents, its tag contains Function, its tag
    ''' contains both Solenoid and ID, or its stored angle is nonzero. Otherwise it records False.
    ''' Dictionary.Add throws on a key already present, so InsideText must not already hold these
    ''' ids.
    ''' </summary>
    Private Sub DisplayTextRotation(ByVal blkref As BlockReference, ByVal acTrans As Transaction, ByRef InsideText As Dictionary(Of ObjectId, Boolean))

        Dim oAttColl As Autodesk.AutoCAD.DatabaseServices.AttributeCollection = blkref.AttributeCollection
        Dim NeedToRotate As Boolean = False

        For Each objID As ObjectId In oAttColl
            Dim IDObj As ObjectId = objID
            Dim attref As AttributeReference = acTrans.GetObject(IDObj, OpenMode.ForWrite)
            If attref.TextString.Trim<> String.Empty Then
                Dim AttDefResBuff As ResultBuffer = attref.GetXDataForApplication(attref.Handle.Value)
                If AttDefResBuff Is Nothing Then
                    updatedisplayPropertyXdata(attref.Rotation * (180 / Math.PI), acTrans, attref, attref.Handle.Value)
                    AttDefResBuff = attref.GetXDataForApplication(attref.Handle.Value)
                End If
                Dim DisplayText As Object = AttDefResBuff.AsArray(1).Value

                If AttRefInorOut(blkref, attref.AlignmentPoint) Or (attref.Tag.Contains("Function")) _
                    Or (attref.Tag.Contains("Solenoid") And attref.Tag.Contains("ID")) Or DisplayText <> 0.0 Then

                    InsideText.Add(IDObj, True)
                Else
                    InsideText.Add(IDObj, False)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Assigns XData holding only the application name and the angle, which replaces what the
    ''' entity holds under that application. The name is registered first because AutoCAD rejects
    ''' XData whose application is not in the RegApp table.
    ''' </summary>
    Private Sub updatedisplayPropertyXdata(ByVal RotationAngleINDegree As Double, ByVal actrans As Transaction, ByVal Attref As Entity, ByVal PropertyName As String)
        Dim rbXData As ResultBuffer = New ResultBuffer()
        rbXData.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, PropertyName))
        rbXData.Add(New TypedValue(DxfCode.ExtendedDataReal, RotationAngleINDegree))
        RegisterXData(actrans, rbXData)
        Attref.XData = rbXData
    End Sub
    ''' <summary>
    ''' Adds a RegApp record named by the buffer's first value when the table lacks it, committing
    ''' it through acTrans. An existing name leaves the table unchanged.
    ''' </summary>
    Private Sub RegisterXData(ByVal acTrans As Transaction, ByVal oResbuffer As ResultBuffer)
        ' Get reference to the reg app table
        Dim oregAppTbl As RegAppTable = oDocument.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
        ' Is our application already registered
        If oregAppTbl.Has(oResbuffer.AsArray()(0).Value) = False Then
            ' Create a new RegAppTableRecord
            Dim oRegAppTblRec As RegAppTableRecord = New RegAppTableRecord()
            oRegAppTblRec.Name = CStr(oResbuffer.AsArray()(0).Value)
            oregAppTbl.Add(oRegAppTblRec)
            acTrans.AddNewlyCreatedDBObject(oRegAppTblRec, True)
        End If
    End Sub
    ''' <summary>
    ''' Compares X and Y only, with strict tests. With Gminp (0,0) and Gmaxp (10,5), a point at
    ''' (10,2) on the edge returns False, as does every point when the box has zero width or height.
    ''' </summary>
    Private Function AttDefInorOut(ByVal Gmaxp As Point3d, ByVal Gminp As Point3d, ByVal CenterPT As Point3d) As Boolean
        If CenterPT.X > Gminp.X And CenterPT.X < Gmaxp.X And CenterPT.Y > Gminp.Y And CenterPT.Y < Gmaxp.Y Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function AttRefInorOut(ByVal bref As BlockReference, ByVal CenterPT As Point3d) As Boolean
        ' The reference's best-fit extents form the box, tested with the same strict XY rule as
        ' AttDefInorOut.
        Dim blockExtents As Extents3d = bref.GeometryExtentsBestFit()
        If CenterPT.X > blockExtents.MinPoint.X And CenterPT.X < blockExtents.MaxPoint.X And CenterPT.Y > blockExtents.MinPoint.Y And CenterPT.Y < blockExtents.MaxPoint.Y Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
