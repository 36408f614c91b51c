' Supports replacing one symbol block reference with another while keeping its data and its
' connection lines. GetReplaceSymbolInfo reads the old reference in its own transaction and fills
' shared state: oldPosition, a caller-supplied map of attribute locations, polyLineList from
' CCommand.GetConnectedLines, and portsPositionDict mapping each nested PORT block's world
' position to its port name. CopyPropToNewSymbol moves ModelData, DesignData, linked data and
' accessories onto the new reference. ConnectionReCreation then walks a symbol's ports and uses
' that shared state, so it must run after GetReplaceSymbolInfo, handing each matching connection
' to ReDrawConnections. FetchModel is a separate command that passes one selected symbol or
' connection to ModelDataFetch.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports HyDrawSystem
Imports System.Linq
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Math
Imports HyDrawCAD_CommonFunction

Imports HyDrawCAD2021_Utility
Imports HyDraw_UnitConverter

Imports HyDrawCAD_ObjectsManager
Imports System.Xml.XPath
Imports System.Xml.Linq
Imports Microsoft.VisualBasic.ApplicationServices
Imports ns = GartaLix

Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl

#Region "ChangeSymbol"
    ''' <summary>
    ''' Returns the ITEM# attribute text, or an empty string when there is no such attribute or the
    ''' reference is Nothing. Each attribute tag is added to the caller's dictionary with Add, so a
    ''' tag already present throws; that exception is caught below, and the function returns
    ''' whatever it had set so far.
    ''' </summary>
    Private Function GetReplaceSymbolInfo(oReplaceSymbol As BlockReference, ByRef ReplacedSymbolDisplayPropLocationDict As Dictionary(Of String, Point3d)) As String
        If Not oReplaceSymbol Is Nothing Then
            GetReplaceSymbolInfo = String.Empty
            Dim oDwg = oDocument
            'Obtain database and start a transaction
            Dim oDb As Database = oDwg.Database

            Using OTrans As Transaction = oDb.TransactionManager.StartTransaction
                Try
                    oldPosition = oReplaceSymbol.GeometricExtents
                    Dim maxPosition = oldPosition.MaxPoint
                    Dim minPosition = oldPosition.MinPoint
                    Dim orgPosition As Point3d = New Point3d((minPosition.X + maxPosition.X) / 2, (minPosition.Y + maxPosition.Y) / 2, 0)
                    If Not oReplaceSymbol Is Nothing Then
                        Dim arrRefIDCol As AttributeCollection
                        arrRefIDCol = oReplaceSymbol.AttributeCollection

                        For Each oid As ObjectId In arrRefIDCol
                            Dim attDef As AttributeReference
                            attDef = OTrans.GetObject(oid, OpenMode.ForRead)
                            If (attDef.Tag.ToUpperInvariant = "ITEM#") Then
                                GetReplaceSymbolInfo = DirectCast(attDef, DBText).TextString
                                ' For ITEM#, a non-default alignment keeps the text anchored at
                                ' AlignmentPoint, and Position is derived from it. That makes
                                ' AlignmentPoint the stable location to store. Other tags store
                                ' Position.
                                ReplacedSymbolDisplayPropLocationDict.Add(attDef.Tag.ToString, If(attDef.IsDefaultAlignment, DirectCast(attDef, DBText).Position, DirectCast(attDef, DBText).AlignmentPoint))
                            Else
                                ReplacedSymbolDisplayPropLocationDict.Add(attDef.Tag.ToString, DirectCast(attDef, DBText).Position)
                            End If
                        Next

                        ' Each value in polyLineList is read later as "end@portname". For example,
                        ' "StartPoint@P1" means the polyline's first vertex attaches to port P1.
                        polyLineList = CCommand.GetConnectedLines(oDwg, oReplaceSymbol.ObjectId)

                        Dim otblRecord As BlockTableRecord = DirectCast(OTrans.GetObject(oReplaceSymbol.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        Dim oObj As DBObject = Nothing
                        Dim oSubBlkRef As BlockReference = Nothing
                        For Each oId As ObjectId In otblRecord
                            oObj = OTrans.GetObject(oId, OpenMode.ForRead)
                            If TypeOf oObj Is BlockReference Then
                                oSubBlkRef = DirectCast(oObj, BlockReference)
                                Dim oBound = oSubBlkRef.GeometricExtents
                                Dim subwidth As Double = (oBound.MaxPoint.X - oBound.MinPoint.X) * oReplaceSymbol.ScaleFactors.Coordinate(0)
                                Dim blockName As String

                                blockName = ""
                                ' A dynamic block reference can point at an anonymous block
                                ' definition, so the name is taken from the dynamic definition to
                                ' recognise PORT blocks.
                                If oSubBlkRef.IsDynamicBlock Then
                                    Dim ActualtblRecord As BlockTableRecord
                                    ActualtblRecord = OTrans.GetObject(oSubBlkRef.DynamicBlockTableRecord, OpenMode.ForRead)
                                    blockName = ActualtblRecord.Name
                                Else
                                    blockName = oSubBlkRef.Name
                                End If

                                If blockName.ToUpperInvariant = "PORT" Then
                                    ' The nested port position is in block-definition coordinates,
                                    ' and BlockTransform turns it into drawing coordinates. A port
                                    ' at (1,0) inside a symbol inserted at (100,50) with scale 1
                                    ' and no rotation becomes (101,50).
                                    Dim CurPosition As Point3d = oSubBlkRef.Position.TransformBy(oReplaceSymbol.BlockTransform)
                                    Dim arrRefIDCol123 As AttributeCollection
                                    arrRefIDCol123 = oSubBlkRef.AttributeCollection
                                    For Each oAttId As ObjectId In arrRefIDCol123
                                        Dim attDef As AttributeReference
                                        attDef = OTrans.GetObject(oAttId, OpenMode.ForRead)
                                        If attDef.Tag.ToUpperInvariant = "PORT_NAME" Then

                                            ' Only the first name seen at a given position is
                                            ' kept, which also keeps Add from throwing on a
                                            ' repeated point.
                                            If (Not portsPositionDict.ContainsKey(CurPosition)) Then
                                                portsPositionDict.Add(CurPosition, DirectCast(attDef, DBText).TextString.ToUpperInvariant())
                                            End If
                                            Dim NewPortCenter As Point3d = New Point3d(CurPosition.X, CurPosition.Y, CurPosition.Z)

                                            ' PortText takes a port name only while it is blank,
                                            ' so it holds the first one found.
                                            ' ConnectionReCreation later overwrites it.
                                            If PortText.Trim = String.Empty Then
                                                Dim EndPoint As String = String.Empty
                                                PortText = DirectCast(attDef, DBText).TextString.ToUpperInvariant()
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                        Next

                    End If

                    OTrans.Commit()
                Catch ex As System.Exception
                    ' Any failure discards the transaction without rethrowing, so callers get a
                    ' partial result and partly filled shared fields.
                    OTrans.Abort()
                End Try
            End Using

        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' ModelData is saved before the display text is refreshed, so the new symbol holds the values
    ''' that its labels show.
    ''' </summary>
    Private Sub CopyPropToNewSymbol(actrans As Transaction, ReplacedSymbol As BlockReference, NewSymbol As BlockReference)
        Dim header As Properties = oSymbolProperty.ReadSymbolProperties(ReplacedSymbol, "ModelData")
        oSymbolProperty.SaveSymbolProperties(NewSymbol, header, "ModelData")

        For i As Integer = 0 To header.PropertyCount - 1
            If header(i).Displayable Then
                ' A displayable property that the new symbol has no text for makes the update
                ' return False. It is then added as a new display property.
                Dim Status As Boolean = oSymbolProperty.UpdateEntityDisplayText(actrans, NewSymbol, header(i).Name, header(i).InternalName, header(i).Value)
                If Not Status Then
                    oSymbolProperty.AddDisplayProperty(NewSymbol, header(i).Value, header(i).InternalName, True)
                End If
            End If
        Next

        header = oSymbolProperty.ReadSymbolProperties(ReplacedSymbol, "DesignData")
        oSymbolProperty.SaveSymbolProperties(NewSymbol, header, "DesignData")

        Dim linkedData As LinkedData = oSymbolProperty.ReadLinkedData(ReplacedSymbol)
        oSymbolProperty.SavelinkedData(NewSymbol, linkedData)

        ' Balloons are removed from the old symbol before the accessories and balloon are redrawn
        ' on the new one.
        oSymbolProperty.DeleteAllBalloons(actrans, ReplacedSymbol)
        Dim Accessories = oSymbolProperty.ReadAccessory(ReplacedSymbol)
        Dim nCount As Integer = 0
        Dim m_DwgUnits As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(oDocument)
        Dim dTextSize As Double = m_DwgUnits.DisplayTextSize
        For Each item As Accessory In Accessories
            ' nCount gives each accessory's ID text its index, 0, 1, 2 and so on, in the order
            ' ReadAccessory returned them.
            oSymbolProperty.AddAccessoryItemIDText(NewSymbol.ObjectId, nCount, item.ItemID.Value, dTextSize, item.ShowItemID)
            oSymbolProperty.DrawAccssryBalloon(NewSymbol.ObjectId, item.NameID, True)
            nCount = nCount + 1
        Next
        oSymbolProperty.SaveAccessories(NewSymbol, Accessories)
        oSymbolProperty.DrawBalloon(actrans, NewSymbol, m_DwgUnits.BalloonType)
    End Sub

    ''' <summary>
    ''' Matches ports by name rather than by position, so a connection follows its port to the
    ''' port's location in this symbol.
    ''' </summary>
    Private Sub ConnectionReCreation(otrans As Transaction, oReplaceSymbol As BlockReference)
        Dim otblRecord As BlockTableRecord = DirectCast(otrans.GetObject(oReplaceSymbol.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
        Dim oObj As DBObject = Nothing
        Dim oSubBlkRef As BlockReference = Nothing
        For Each oId As ObjectId In otblRecord
            oObj = otrans.GetObject(oId, OpenMode.ForRead)
            If TypeOf oObj Is BlockReference Then
                oSubBlkRef = DirectCast(oObj, BlockReference)

                Dim blockName As String
                blockName = ""
                If oSubBlkRef.IsDynamicBlock Then
                    Dim ActualtblRecord As BlockTableRecord
                    ActualtblRecord = otrans.GetObject(oSubBlkRef.DynamicBlockTableRecord, OpenMode.ForRead)
                    blockName = ActualtblRecord.Name
                Else
                    blockName = oSubBlkRef.Name
                End If

                If blockName.ToUpperInvariant = "PORT" Then
                    Dim CurPosition As Point3d = oSubBlkRef.Position.TransformBy(oReplaceSymbol.BlockTransform)
                    Dim arrRefIDCol123 As AttributeCollection
                    arrRefIDCol123 = oSubBlkRef.AttributeCollection
                    For Each oAttId As ObjectId In arrRefIDCol123
                        Dim attDef As AttributeReference
                        attDef = otrans.GetObject(oAttId, OpenMode.ForRead)
                        ' Unlike GetReplaceSymbolInfo, this tag comparison is case-sensitive, so
                        ' only an exact "PORT_NAME" tag is matched.
                        If attDef.Tag = "PORT_NAME" Then
                            ' Only ports whose names were recorded from the replaced symbol are
                            ' reconnected.
                            Dim IsAlreadyAvailable As Boolean = portsPositionDict.ContainsValue(DirectCast(attDef, DBText).TextString.ToUpperInvariant())
                            If IsAlreadyAvailable Then
                                For Each strVal As String In polyLineList.Values
                                    Dim values() As String = strVal.Split("@"c)
                                    ' Splitting "EndPoint@P2" gives "EndPoint" and "P2". The
                                    ' second part is compared with this port's name without regard
                                    ' to case.
                                    PortText = values(1)
                                    Dim Found As Boolean = PortText.ToUpperInvariant = DirectCast(attDef, DBText).TextString.ToUpperInvariant()
                                    If Found Then
                                        ' ReDrawConnections removes the entry from polyLineList.
                                        ' Leaving this loop at once matters, because continuing to
                                        ' enumerate a Dictionary after it changes throws.
                                        ReDrawConnections(otrans, polyLineList, strVal, CurPosition)
                                        Exit For
                                    End If
                                Next
                            End If

                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves the first polyline whose entry equals strVal. "StartPoint" moves vertex 0, and any
    ''' other end name moves the last vertex. For a four-vertex polyline and "EndPoint@P2", vertex 3
    ''' goes to the port's X and Y, and Z is dropped.
    ''' </summary>
    Private Sub ReDrawConnections(otrans As Transaction, ListColl As Dictionary(Of ObjectId, String), strVal As String, position As Point3d)
        For Each Item As ObjectId In ListColl.Keys
            If ListColl.Item(Item) = strVal Then
                Dim values() As String = strVal.Split("@"c)
                Dim poly As Polyline = DirectCast(otrans.GetObject(Item, OpenMode.ForRead), Polyline)
                If values(0) = "StartPoint" Then
                    ' The polyline was opened for read, so it must be upgraded before a vertex can
                    ' change.
                    poly.UpgradeOpen()
                    poly.SetPointAt(0, New Point2d(position.X, position.Y))
                Else
                    poly.UpgradeOpen()
                    poly.SetPointAt(poly.NumberOfVertices - 1, New Point2d(position.X, position.Y))
                End If
                ' The entry is removed so the same connection cannot be moved a second time. Exit
                ' For below is needed because the key collection has just changed.
                polyLineList.Remove(Item)
                CCommand.ChangeToRightAngleConnections(oDocument, poly)

                poly.RecordGraphicsModified(True)
                poly.Dispose()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' UsePickSet lets objects selected before the command runs be used as the selection.
    ''' </summary>
    <CommandMethod("EDITCONPROP", CommandFlags.UsePickSet)>
    Public Sub FetchModel()
        oDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(oDocument)

        Dim oIdCol As ObjectIdCollection = CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(oDocument, False, True, True, True, False, "Select Symbol or connection")

        ' Nothing happens unless exactly one symbol or connection was selected.
        If oIdCol.Count = 1 Then
            Dim HDSystem As Object = New Object
            ' Uses oHydrwSystem when it is set; otherwise it uses the system registered for this
            ' document window's handle. The item is found by the selected object's handle value as
            ' a string.
            HDSystem = If(oHydrwSystem, HyDrawObjectsManager.HyDSystemCol.Item(oDocument.Window.Handle)).GetItembyID(CStr(oIdCol(0).Handle.Value))
            ModelDataFetch(HDSystem)
        End If
    End Sub
#End Region

End Class
