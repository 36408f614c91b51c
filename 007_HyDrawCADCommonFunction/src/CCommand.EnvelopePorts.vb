' Inserts port symbols onto envelopes, records which envelope each port belongs to, marks paired
' ports as exterior or interior, lays out port attribute text, and rebuilds connection labels for
' new connection polylines. InsertPortOnEnvelope creates the port through a late-bound
' CInsertSymbol object, refreshes its ModelData and DesignData display text, and moves it onto the
' requested point inside its own locked transaction. AddEnvInfoInPort then stamps "EnvelopeData"
' XData on a port in a separate transaction. AssignPortTypesToEnvelopePorts and ChangePortType
' work on an already open caller transaction and write the PORT_TYPE attribute. All methods share
' the class-level acDoc, and most failures are caught and swallowed rather than reported.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Imports HyDrawCAD_Connections.ConnectionProperties
Imports VB = Microsoft.VisualBasic
Imports HyDrawCAD2021_Utility
Imports HyDrawSystem
Imports PM = GartaLix.CPropertyManagerForExcelSync
Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDrawCAD_DataInterface.Environment
Imports HyDrawCAD_DataInterface
Imports ValnoNex
Imports HyDrawCAD_Connections
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections.ConduitProperties
Imports Unit = HyDraw_UnitConverter

Partial Public Class CCommand

#Region "Envelope Functions - Insert Port"

    ''' <summary>
    ''' Scans blkRef's block definition for nested port blocks, using the base definition name for
    ''' dynamic blocks. The uppercased name is compared with SymbolPortBlockName, so a match needs
    ''' that constant to be upper case. The first match is kept as the first port; every later match
    ''' overwrites the second, so with three ports the last one found is paired with the first.
    ''' </summary>
    Private Sub AssignPortTypesToEnvelopePorts(ByVal acTrans As Transaction, ByRef blkRef As BlockReference, Position As String)

        Dim oFirstPortSymbol As BlockReference
        Dim oSecondPortSymbol As BlockReference

        Dim acBlockTableRecord As BlockTableRecord
        acBlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        For Each objID As ObjectId In acBlockTableRecord
            Dim dbObj As DBObject = acTrans.GetObject(objID, OpenMode.ForRead)
            If TypeOf dbObj Is BlockReference Then
                Dim blkPort As BlockReference = acTrans.GetObject(dbObj.ObjectId, OpenMode.ForRead)
                Dim strSymbolName As String = ""
                If blkPort.IsDynamicBlock Then
                    Dim dynBtr As BlockTableRecord = acTrans.GetObject(blkPort.DynamicBlockTableRecord, OpenMode.ForRead)
                    strSymbolName = dynBtr.Name
                Else
                    strSymbolName = blkPort.Name
                End If
                If strSymbolName.ToUpperInvariant = SymbolPortBlockName Then
                    If oFirstPortSymbol Is Nothing Then
                        oFirstPortSymbol = blkPort
                    Else
                        oSecondPortSymbol = blkPort
                    End If
                End If
            End If
        Next

        ' With only one port found, that port is set to INT. Otherwise the port lying farther
        ' toward the named side gets EXT and the other INT. Position is compared
        ' case-insensitively, and an unrecognised value changes nothing.
        If Not oSecondPortSymbol Is Nothing Then
            If Position.ToUpperInvariant = "TOP" Then
                ' Coordinates are rounded to 5 decimals so near-equal positions count as equal,
                ' and a tie falls to the Else branch. For example, with "TOP", Y values 10.000001
                ' and 10.000004 both round to 10.0, so the second port becomes EXT and the first
                ' INT.
                If (Math.Round(oFirstPortSymbol.Position.Y, 5) > Math.Round(oSecondPortSymbol.Position.Y, 5)) Then
                    ChangePortType(acTrans, oFirstPortSymbol, "EXT")
                    ChangePortType(acTrans, oSecondPortSymbol, "INT")
                Else
                    ChangePortType(acTrans, oSecondPortSymbol, "EXT")
                    ChangePortType(acTrans, oFirstPortSymbol, "INT")
                End If
            ElseIf Position.ToUpperInvariant = "BOTTOM" Then
                If (Math.Round(oFirstPortSymbol.Position.Y, 5) > Math.Round(oSecondPortSymbol.Position.Y, 5)) Then
                    ChangePortType(acTrans, oFirstPortSymbol, "INT")
                    ChangePortType(acTrans, oSecondPortSymbol, "EXT")
                Else
                    ChangePortType(acTrans, oSecondPortSymbol, "INT")
                    ChangePortType(acTrans, oFirstPortSymbol, "EXT")
                End If
            ElseIf Position.ToUpperInvariant = "RIGHT" Then
                If (Math.Round(oFirstPortSymbol.Position.X, 5) > Math.Round(oSecondPortSymbol.Position.X, 5)) Then
                    ChangePortType(acTrans, oFirstPortSymbol, "EXT")
                    ChangePortType(acTrans, oSecondPortSymbol, "INT")
                Else
                    ChangePortType(acTrans, oFirstPortSymbol, "INT")
                    ChangePortType(acTrans, oSecondPortSymbol, "EXT")
                End If
            ElseIf Position.ToUpperInvariant = "LEFT" Then
                If (Math.Round(oFirstPortSymbol.Position.X, 5) > Math.Round(oSecondPortSymbol.Position.X, 5)) Then
                    ChangePortType(acTrans, oFirstPortSymbol, "INT")
                    ChangePortType(acTrans, oSecondPortSymbol, "EXT")
                Else
                    ChangePortType(acTrans, oFirstPortSymbol, "EXT")
                    ChangePortType(acTrans, oSecondPortSymbol, "INT")
                End If
            End If
        Else
            ChangePortType(acTrans, oFirstPortSymbol, "INT")
        End If
    End Sub

    ''' <summary>
    ''' Sets every attribute tagged PORT_TYPE (case-insensitive) to portType. Each attribute is
    ''' opened for read, and only a matching one is upgraded to write and then downgraded again.
    ''' acTrans must be active and must be able to reach oPort's attributes.
    ''' </summary>
    Private Sub ChangePortType(ByVal acTrans As Transaction, ByVal oPort As BlockReference, ByVal portType As String)
        ' Loop through the entire attribute collection
        For Each ObjID As ObjectId In oPort.AttributeCollection
            Dim oAttRef2 As AttributeReference
            oAttRef2 = acTrans.GetObject(ObjID, OpenMode.ForRead)
            If oAttRef2.Tag.ToUpperInvariant = "PORT_TYPE" Then
                oAttRef2.UpgradeOpen()
                oAttRef2.TextString() = portType
                oAttRef2.DowngradeOpen()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the new port's ObjectId only after a successful commit. On any exception the
    ''' transaction is aborted and the function returns a default (null) ObjectId, because the
    ''' return value is never assigned on that path.
    ''' </summary>
    Private Function InsertPortOnEnvelope(ByVal PortInsPoint As Point3d) As ObjectId
        Dim oPortID As ObjectId = New ObjectId
        Dim blkRefPort As BlockReference

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        ' The exclusive write lock is held for the whole insertion and released in Finally before
        ' the transaction is disposed.
        Dim oDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ExclusiveWrite, "HyDrawInsertPort", "HyDrawInsertPort", False)

        Try

            Dim blnInsert As Boolean = True

            Dim oCUtility As CUtility = New CUtility
            Dim PortLocation As Point3d
            'SET DEFAULT PORT DISTANCE FROM EDGE
            Dim PortDist As Double = 0.025 * 100
            Dim oSetting As Settings = CUtility.ReadData(acDoc)

            If oSetting.DrawingUnit = Settings.EnumUnitType.kMetric Then PortDist = 0.2 * 100

            ' The port drawing is the configured default port shape plus ".dwg", taken from the
            ' Miscellaneous Symbols\dwg folder of the symbol library.
            Dim PortName As String = String.Concat(oSetting.DefaultPortShapeName, ".dwg")
            Dim oProps As Properties
            Dim ReturnValue As Boolean = False
            Dim bIsSkey As Boolean = False
            Dim oCInsertSymbol As Object
            ' Created by its assembly-qualified type name with throwOnError True, so a missing
            ' assembly raises here and ends in the Catch. Every member used on the object below is
            ' bound at run time.
            oCInsertSymbol = Activator.CreateInstance(Type.GetType("HyDrawCAD_InsertSymbol.CInsertSymbol, HyDrawCADInsertSymbol", True))
            Dim Msg As String = String.Empty
            Dim DwgPath As String = String.Concat(oCUtility.SymbolLibraryPath, "\Miscellaneous Symbols\dwg\", PortName)
            ' Only X and Y of PortInsPoint are handed over, and AskInsertionPoint False keeps the
            ' user from being prompted.
            oCInsertSymbol.InsertPointX = PortInsPoint.X
            oCInsertSymbol.InsertPointY = PortInsPoint.Y
            oCInsertSymbol.AskInsertionPoint = False
            oCInsertSymbol.DataLibrary = "Generic"
            oCInsertSymbol.SymbolType = "Hydraulics"
            oCInsertSymbol.ComponentType = "Port"
            oCInsertSymbol.DrawingName = oCUtility.GetFileName(DwgPath)
            oCInsertSymbol.DrawingFolderPath = oCUtility.GetFolderPath(DwgPath)
            oCInsertSymbol.ItemID = "?"
            ' A failed insertion only shows Msg. Execution carries on and reads whatever id
            ' oPortID then holds.
            If Not oCInsertSymbol.InsertSymbol(oPortID, Msg) Then
                MsgBox(Msg, MsgBoxStyle.OkOnly, GetResManagerObject.GetString("InsertSymbol"))
            End If
            oCInsertSymbol = Nothing
            blkRefPort = acTrans.GetObject(oPortID, OpenMode.ForRead)
            ' ModelData properties are saved back before their display text is refreshed.
            ' DesignData display text is refreshed first and then saved. In both groups only
            ' Displayable properties get on-drawing text.
            oProps = oSymbolProperty.ReadSymbolProperties(blkRefPort, "ModelData")

            oSymbolProperty.SaveSymbolProperties(blkRefPort, oProps, "ModelData")
            For j As Integer = 0 To oProps.PropertyCount - 1
                If oProps.Item(j).Displayable Then
                    oSymbolProperty.UpdateEntityDisplayText(acTrans, blkRefPort, oProps.Item(j).Name, oProps.Item(j).InternalName, oProps.Item(j).Value)
                End If
            Next
            oProps = oSymbolProperty.ReadSymbolProperties(blkRefPort, "DesignData")
            For j As Integer = 0 To oProps.PropertyCount - 1
                If oProps.Item(j).Displayable Then
                    oSymbolProperty.UpdateEntityDisplayText(acTrans, blkRefPort, oProps.Item(j).Name, oProps.Item(j).InternalName, oProps.Item(j).Value)
                End If
            Next
            oSymbolProperty.SaveSymbolProperties(blkRefPort, oProps, "DesignData")
            blkRefPort.UpgradeOpen()
            ' With PortAlignment on, the port is moved so the centre of its best-fit extents lands
            ' on PortInsPoint. For example, extents (0,0)-(4,2) give centre (2,1), and an
            ' insertion point of (10,10) moves the port by (8,9). Otherwise the block's insertion
            ' base point is moved onto PortInsPoint.
            If oSetting.PortAlignment Then
                Dim v3dCenter As Point3d = Point3d.Origin
                Dim Max As Point3d = blkRefPort.GeometryExtentsBestFit().MaxPoint
                Dim Min As Point3d = blkRefPort.GeometryExtentsBestFit().MinPoint
                Dim PortCenterLine As Point3d = New Point3d(Min.X + ((Max.X - Min.X) / 2), Min.Y + ((Max.Y - Min.Y) / 2), 0)
                blkRefPort.TransformBy(Matrix3d.Displacement(PortCenterLine.GetVectorTo(PortInsPoint)))
            Else
                blkRefPort.Position = blkRefPort.Position.TransformBy(Matrix3d.Displacement(blkRefPort.Position.GetVectorTo(PortInsPoint)))
            End If
            blkRefPort.DowngradeOpen()

            oProps = Nothing
            acTrans.Commit()
            InsertPortOnEnvelope = blkRefPort.ObjectId
        Catch ex As Exception
            acTrans.Abort()
        Finally
            ' Runs on success and failure alike, so the lock is always released and the screen
            ' redrawn.
            oDocLock.Dispose()
            acTrans.Dispose()
            acDoc.Editor.UpdateScreen()
        End Try
    End Function

    ''' <summary>
    ''' Moves each visible attribute of PortSymbol beside the port's best-fit extents, chosen by
    ''' Alignment. Code 0 stacks attributes above the port and 1 stacks them below. Code 2 puts the
    ''' attribute's right edge half a text height left of the port's minimum X, and code 4 puts its
    ''' left edge half a height right of the maximum X. Any other code leaves the attributes where
    ''' they are.
    ''' </summary>
    Private Shared Sub SetAttibuteAlignment(ByVal acTrans As Transaction, ByVal PortSymbol As BlockReference, ByVal Alignment As Integer)
        Dim vMax As Point3d = PortSymbol.GeometryExtentsBestFit().MaxPoint
        Dim vMin As Point3d = PortSymbol.GeometryExtentsBestFit().MinPoint

        Dim coll As New Collection

        Dim atrColl As AttributeCollection = PortSymbol.AttributeCollection
        Dim vAttPt As Point3d = Nothing
        Dim UpFlag As Double = 0
        Dim LeftFlag As Double = 0
        For Each atrId As ObjectId In atrColl
            Dim atr As AttributeReference = acTrans.GetObject(atrId, OpenMode.ForWrite)
            Try
                If Not atr.Invisible Then
                    Dim v3dRight As Point3d
                    Dim v3dLeft As Point3d
                    Dim v3dTop As Point3d
                    Dim v3dBottom As Point3d
                    Dim dist As Double
                    Dim exts As Extents3d
                    If atr.TextString.Trim() <> String.Empty Then
                        exts = atr.GeometricExtents
                    Else
                        Dim DBTextStartPoint As Point3d = atr.Position
                        Dim DBTextEndPoint As New Point3d(atr.Position.X + (atr.Height * 6), atr.Position.Y + atr.Height, 0)
                        exts = New Extents3d(DBTextStartPoint, DBTextEndPoint)
                    End If
                    Dim v3dMid As Double = atr.Height / 2
                    ' The attribute's lower-left corner is placed half a height above the port top
                    ' plus UpFlag. UpFlag then grows by 1.5 heights so the next attribute stacks
                    ' above it. For example, with height 2 and port top Y 10, the first attribute
                    ' sits at Y 11 and the next at Y 14.
                    If Alignment = 0 Then 'Top
                        v3dLeft = exts.MinPoint
                        vAttPt = New Point3d(v3dLeft.X, vMax.Y + v3dMid + UpFlag, 0.0)
                        ' AlignmentPoint is tried first. If setting it throws, Position is moved
                        ' by the same vector instead.
                        Try
                            atr.AlignmentPoint = atr.AlignmentPoint.TransformBy(Matrix3d.Displacement(v3dLeft.GetVectorTo( _
                                vAttPt)))
                        Catch
                            atr.Position = atr.Position.TransformBy(Matrix3d.Displacement(v3dLeft.GetVectorTo( _
                                vAttPt)))
                        End Try

                        UpFlag = UpFlag + atr.Height + v3dMid
                    ElseIf Alignment = 1 Then 'Bottom
                        ' For bottom placement the attribute's upper-right corner is the reference
                        ' point. It goes below the port minimum Y, and UpFlag stacks later
                        ' attributes further down.
                        v3dLeft = exts.MaxPoint
                        vAttPt = New Point3d(v3dLeft.X, vMin.Y - v3dMid - UpFlag, 0.0)
                        Try
                            atr.AlignmentPoint = atr.AlignmentPoint.TransformBy(Matrix3d.Displacement(v3dLeft.GetVectorTo( _
                                vAttPt)))
                        Catch
                            atr.Position = atr.Position.TransformBy(Matrix3d.Displacement(v3dLeft.GetVectorTo( _
                                vAttPt)))
                        End Try

                        UpFlag = UpFlag + atr.Height + v3dMid

                    ElseIf Alignment = 2 Then 'Right
                        Dim yPos As Double = 0
                        If atr.TextString.Trim() = String.Empty Then
                            yPos = atr.Height * 2
                        End If
                        v3dRight = New Point3d(exts.MaxPoint.X + yPos, exts.MaxPoint.Y, 0)
                        vAttPt = New Point3d(vMin.X - v3dMid, v3dRight.Y, 0.0)
                        Try
                            atr.AlignmentPoint = atr.AlignmentPoint.TransformBy(Matrix3d.Displacement(v3dRight.GetVectorTo( _
                                vAttPt)))
                        Catch
                            atr.Position = atr.Position.TransformBy(Matrix3d.Displacement(v3dRight.GetVectorTo( _
                                vAttPt)))
                        End Try
                    ElseIf Alignment = 4 Then 'Left
                        v3dRight = exts.MinPoint
                        vAttPt = New Point3d(vMax.X + v3dMid, v3dRight.Y, 0.0)
                        Try
                            atr.AlignmentPoint = atr.AlignmentPoint.TransformBy(Matrix3d.Displacement(v3dRight.GetVectorTo( _
                                vAttPt)))
                        Catch
                            atr.Position = atr.Position.TransformBy(Matrix3d.Displacement(v3dRight.GetVectorTo( _
                                vAttPt)))
                        End Try
                    End If
                End If
            Catch
            End Try
            atr.DowngradeOpen()
        Next
    End Sub

    ''' <summary>
    ''' Attaches "EnvelopeData" XData to the port. It holds the envelope handle's numeric value as
    ''' text, the position code as a real, the PortAlignment flag, and a rotation derived from the
    ''' code: 2 gives 90, 4 gives -90, 1 gives 180, and anything else gives 0. Positon must be
    ''' numeric text, because CDbl is applied to it.
    ''' </summary>
    Private Sub AddEnvInfoInPort(ByVal SymbolBlockRef As BlockReference, ByVal oEnvelopeID As ObjectId, ByVal Positon As String, ByVal PortAlignment As Boolean)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try
            Const EnvName As String = "EnvelopeData"
            Dim rot As Double = 0

            Dim oRb As ResultBuffer = New ResultBuffer
            oRb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, EnvName))
            oRb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oEnvelopeID.Handle.Value.ToString()))
            oRb.Add(New TypedValue(DxfCode.ExtendedDataReal, CDbl(Positon)))
            oRb.Add(New TypedValue(DxfCode.ExtendedDataDist, PortAlignment))

            If CDbl(Positon) = 2 Then 'Top
                rot = 90
            ElseIf CDbl(Positon) = 4 Then 'Right
                rot = -90
            ElseIf CDbl(Positon) = 1 Then 'Bottom
                rot = 180
            End If

            oRb.Add(New TypedValue(DxfCode.ExtendedDataScale, rot)) ' rotation

            Dim oTable As SymbolTable
            Dim regId As ObjectId = acDoc.Database.RegAppTableId
            ' ObjectId.GetObject opens the table through the database's top transaction, here
            ' acTrans. The application name must be registered before XData under it can be
            ' attached, and the Has check keeps it from being added twice.
            Dim oRegTable As RegAppTable = regId.GetObject(OpenMode.ForWrite)
            ' If the RegApp table doesn't contain the application name, then create it
            If oRegTable.Has(oRb.AsArray()(0).Value) = False Then
                Dim oRegAppTblRec As RegAppTableRecord = New RegAppTableRecord
                oRegAppTblRec.Name = oRb.AsArray()(0).Value
                oRegTable.Add(oRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(oRegAppTblRec, True)
            End If

            ' Assigning XData replaces the EnvelopeData group on the port. SymbolBlockRef must
            ' already be open in a live transaction so that UpgradeOpen can succeed.
            SymbolBlockRef.UpgradeOpen()
            SymbolBlockRef.XData = oRb
            acTrans.Commit()
        Catch Ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            acDoc.Editor.UpdateScreen()
        End Try
    End Sub

#End Region

#Region "Copy Old Connection to New Connection"
    ''' <summary>
    ''' Fallback for a line with no current display-text handle: display text is refreshed only when
    ''' old-style label handles are found on it. AutoCAD runtime errors are ignored.
    ''' </summary>
    Private Sub CopyOldConnectionDisplayText(ByVal Conline As Autodesk.AutoCAD.DatabaseServices.Polyline, ByVal acTrans As Transaction, ByVal oconProp As ConnectionProperties)
        Try

            Dim Labelhands As Collection
            'the following will be used to get labelhands from display text
            Labelhands = oconProp.GetDisplayTextHandlesOld(Conline)
            If Labelhands.Count > 0 Then oconProp.RefreshDisplayText(Conline.ObjectId)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' For each new connection polyline, checks whether its label actually belongs to it by reading
    ''' the line handle stored on the label. When that handle points at another line, the new line
    ''' gets a label of its own, built from the ItemID of the line that owns the existing label. The
    ''' existing label's "HyDrawConTextVisible" XData is carried over, and the owning line's label
    ''' position is recomputed.
    ''' </summary>
    Private Sub CopyDispText(ByVal NewLineCol As ObjectIdCollection, ByVal acTrans As Transaction)
        Try
            Dim oconProp As New HyDrawCAD_Connections.ConnectionProperties(acDoc)
            For Each conlineid As ObjectId In NewLineCol
                Dim Conline As Autodesk.AutoCAD.DatabaseServices.Polyline
                Conline = acTrans.GetObject(conlineid, OpenMode.ForRead)
                Dim Labelhandstr As String
                Labelhandstr = oconProp.GetHandleOfDisplayText(Conline)
                If Labelhandstr = "" Then
                    CopyOldConnectionDisplayText(Conline, acTrans, oconProp)
                    Continue For
                End If
                Dim LabelID As ObjectId = oconProp.ConvertHandleToObjectID(Labelhandstr)
                Dim linehand As ObjectId = oconProp.ConvertHandleToObjectID(oconProp.GetLineHandleOfDispText(LabelID, acTrans))
                If linehand <> conlineid Then
                    Dim Displine As Autodesk.AutoCAD.DatabaseServices.Polyline
                    Displine = acTrans.GetObject(linehand, OpenMode.ForRead)
                    Dim labeltext As MText
                    oconProp.RemoveAllDisplayTextHandlesFromLine(Conline)
                    Dim itemid As String = oconProp.GetPropValue(acTrans, Displine, "ItemID", "InternalProperties")
                    oconProp.ShowLabelValue(Conline.ObjectId, itemid)
                    labeltext = acTrans.GetObject(oconProp.ConvertHandleToObjectID(Labelhandstr), OpenMode.ForRead)
                    ' The visibility XData is read from the existing label before Labelhandstr is
                    ' reassigned to the new label's handle on the next line.
                    Dim Rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = labeltext.GetXDataForApplication("HyDrawConTextVisible")
                    Labelhandstr = oconProp.GetHandleOfDisplayText(Conline)
                    labeltext = acTrans.GetObject(oconProp.ConvertHandleToObjectID(Labelhandstr), OpenMode.ForWrite)
                    labeltext.XData = Rb
                    oconProp.RefreshDisplayText(Conline.ObjectId)
                    Conline.Dispose()
                    ' The identity matrix leaves the owning line's label where it is while its
                    ' placement is recomputed.
                    oconProp.UpdateLocationDisplayText(Displine, acTrans, Matrix3d.Identity, True, True, Nothing)
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub
#End Region
End Class
