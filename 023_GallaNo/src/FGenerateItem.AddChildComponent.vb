' Collects the symbols inside a subsystem block's definition into the form's shared component and
' accessory arrays, recording each with a pin point mapped through the subsystem reference's
' transform. Envelope symbols are recorded at the midpoint of their extents. Other symbols are
' recorded at their insertion point, unless their type is NONE or they are ports or connectors.
' Accessories read from each symbol are appended to a second array that carries the owner's object
' id and pin. The counters totalSymbol and CompAccryCount are only increased here and never reset,
' so entries from repeated calls keep accumulating.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports ZalviNex_InsertSymbol
Imports JalnoVikSystem

Partial Public Class FGenerateItem
    Inherits System.Windows.Forms.Form

    Private Sub AddChildComponent(ByVal acTrans As Transaction, ByVal oSubSystem As BlockReference)
        ' Any exception ends the walk and is rethrown to the caller's collection, which aborts.
        Try
            ' The subsystem reference only points at its definition, so the definition record is
            ' opened read-only to reach the entities it contains.
            Dim oBtr As BlockTableRecord = acTrans.GetObject(oSubSystem.BlockTableRecord, OpenMode.ForRead)
            Dim oBtrEnumerate As BlockTableRecordEnumerator = oBtr.GetEnumerator
            Dim oBlkRef As BlockReference, oJalnoVikEntity As Entity
            Dim adrEnvelop As Polyline
            Dim CompName As String
            Dim IsEnvelope As Boolean = False, point3DStart As Point3d, point3DEnd As Point3d, Pt3d As Point3d
            Dim subModel As Accessories
            Dim subCompAccesory As Accessories

            ' Only the direct entities of the definition are visited, and nothing here descends
            ' into nested block references.
            While oBtrEnumerate.MoveNext
                oJalnoVikEntity = acTrans.GetObject(oBtrEnumerate.Current, OpenMode.ForRead)

                ' Entities that oSymbolProperty does not accept as symbols are passed over without
                ' leaving any trace in either array.
                If oSymbolProperty.IsValidSymbol(oJalnoVikEntity) = True Then
                    If oSymbolProperty.IsEnvelope(oJalnoVikEntity) = True Then
                        IsEnvelope = True
                        adrEnvelop = oJalnoVikEntity
                        ' Xác định Model Component
                        ' transfrom data in adrEnvelop and root(model package) to arrComponent array
                        ' Read type component here
                        totalSymbol = totalSymbol + 1
                        ' The array grows by one before each write, so its upper bound always
                        ' equals totalSymbol and earlier entries are kept.
                        ReDim Preserve ArrComponents(totalSymbol)
                        ArrComponents(totalSymbol).ModelCode = oSymbolProperty.GetPropertyStoredInXRecord(adrEnvelop, "ModelCode")
                        ' A missing ModelCode is stored as an empty string, so later reads of
                        ' ModelCode never meet Nothing.
                        If ArrComponents(totalSymbol).ModelCode Is Nothing Then ArrComponents(totalSymbol).ModelCode = String.Empty
                        ' The names are swapped: point3DStart holds the maximum corner of the
                        ' extents and point3DEnd holds the minimum corner.
                        point3DStart = adrEnvelop.GeometricExtents.MaxPoint
                        point3DEnd = adrEnvelop.GeometricExtents.MinPoint
                        ' Pin is the midpoint of the extents, with Z forced to 0, then mapped by
                        ' BlockTransform: min (10,20) and max (30,60) give (20,40,0) before mapping.
                        Pt3d = New Point3d(point3DEnd.X + ((point3DStart.X - point3DEnd.X) / 2), point3DEnd.Y + ((point3DStart.Y - point3DEnd.Y) / 2), 0.0).TransformBy(oSubSystem.BlockTransform)
                        ' Envelope entries store the polyline's own object id, together with a pin
                        ' taken from its extents.
                        ArrComponents(totalSymbol).SymbolObjID = adrEnvelop.ObjectId
                        ArrComponents(totalSymbol).PinX = Pt3d.X
                        ArrComponents(totalSymbol).PinY = Pt3d.Y
                        ArrComponents(totalSymbol).ComponentType = oSymbolProperty.GetComponentType(oJalnoVikEntity)
                        ArrComponents(totalSymbol).ComponentTypeGroup = "Envelope"
                        ArrComponents(totalSymbol).IsEnvelope = True
                        ArrComponents(totalSymbol).IsSubSystem = True
                        subCompAccesory = New Accessories
                        subCompAccesory = oSymbolProperty.ReadAccessory(adrEnvelop)
                        ' Each accessory reuses the envelope's object id and pin and is grouped as
                        ' Envelope, which ties it back to the component entry above.
                        If subCompAccesory.Count > 0 Then
                            For i = 0 To subCompAccesory.Count - 1
                                CompAccryCount = CompAccryCount + 1
                                ReDim Preserve ArrComponentAccessories(CompAccryCount)
                                ' The accessory's model code is read from the ModelCode item of
                                ' its ModelData.
                                ArrComponentAccessories(CompAccryCount).ModelCode = subCompAccesory(i).ModelData("ModelCode").Value
                                ArrComponentAccessories(CompAccryCount).SymbolObjID = adrEnvelop.ObjectId
                                ArrComponentAccessories(CompAccryCount).PinX = Pt3d.X
                                ArrComponentAccessories(CompAccryCount).PinY = Pt3d.Y
                                ArrComponentAccessories(CompAccryCount).AccessoryID = subCompAccesory(i).NameID
                                ArrComponentAccessories(CompAccryCount).ComponentType = subCompAccesory(i).ComponentType
                                ArrComponentAccessories(CompAccryCount).ComponentTypeGroup = "Envelope"
                                ArrComponentAccessories(CompAccryCount).IsEnvelope = True
                                ArrComponentAccessories(CompAccryCount).IsSubSystem = True
                            Next
                        End If
                        subCompAccesory = Nothing
                    Else
                        ' This branch treats every non-envelope symbol as a BlockReference, and
                        ' the implicit conversion throws for any other entity type.
                        oBlkRef = oJalnoVikEntity
                        CompName = oSymbolProperty.GetComponentType(oBlkRef)
                        IsEnvelope = False
                        ' The type is trimmed and upper-cased before the comparison, so values
                        ' like " none" are also skipped.
                        If CompName.ToUpperInvariant.Trim <> "NONE" Then
                            ' Because And does not short-circuit, both the port check and the
                            ' connector check run on every symbol.
                            If oSymbolProperty.IsPortSymbol(oJalnoVikEntity) = False And oSymbolProperty.IsHyDrawConnector(oJalnoVikEntity) = False Then
                                totalSymbol = totalSymbol + 1
                                ReDim Preserve ArrComponents(totalSymbol)
                                ArrComponents(totalSymbol).ModelCode = oSymbolProperty.GetPropertyStoredInXRecord(oBlkRef, "ModelCode")
                                If ArrComponents(totalSymbol).ModelCode Is Nothing Then ArrComponents(totalSymbol).ModelCode = String.Empty

                                ArrComponents(totalSymbol).SymbolObjID = oBlkRef.ObjectId
                                ' The insertion point is given in definition space, and
                                ' BlockTransform maps it into the space that holds the subsystem
                                ' reference.
                                ArrComponents(totalSymbol).PinX = (oBlkRef.Position.TransformBy(oSubSystem.BlockTransform)).X
                                ArrComponents(totalSymbol).PinY = (oBlkRef.Position.TransformBy(oSubSystem.BlockTransform)).Y
                                ArrComponents(totalSymbol).ComponentType = CompName
                                ArrComponents(totalSymbol).ComponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(oBlkRef)
                                ArrComponents(totalSymbol).IsEnvelope = False
                                ArrComponents(totalSymbol).IsSubSystem = True
                            End If
                        End If
                        ' Xác định các phụ kiện của Model component
                        If IsEnvelope = False Then
                            subModel = New Accessories
                            subModel = oSymbolProperty.ReadAccessory(oBlkRef)
                            If subModel.Count > 0 Then
                                For j = 0 To subModel.Count - 1
                                    CompAccryCount = CompAccryCount + 1
                                    ReDim Preserve ArrComponentAccessories(CompAccryCount)
                                    ArrComponentAccessories(CompAccryCount).ModelCode = subModel(j).ModelData("ModelCode").Value
                                    ' These accessories share the owning block's object id,
                                    ' transformed insertion point and type group.
                                    ArrComponentAccessories(CompAccryCount).SymbolObjID = oBlkRef.ObjectId
                                    ArrComponentAccessories(CompAccryCount).PinX = (oBlkRef.Position.TransformBy(oSubSystem.BlockTransform)).X
                                    ArrComponentAccessories(CompAccryCount).PinY = (oBlkRef.Position.TransformBy(oSubSystem.BlockTransform)).Y
                                    ArrComponentAccessories(CompAccryCount).AccessoryID = subModel(j).NameID
                                    ArrComponentAccessories(CompAccryCount).ComponentType = subModel(j).ComponentType
                                    ArrComponentAccessories(CompAccryCount).ComponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(oBlkRef)
                                    ArrComponentAccessories(CompAccryCount).IsEnvelope = False
                                    ArrComponentAccessories(CompAccryCount).IsSubSystem = True
                                Next
                            End If
                            subModel = Nothing
                        End If
                    End If
                End If
            End While
        Catch ex As System.Exception
            ' A bare Throw rethrows the original exception with its stack trace intact, whereas
            ' Throw ex would reset the trace.
            Throw
        End Try
    End Sub
End Class
