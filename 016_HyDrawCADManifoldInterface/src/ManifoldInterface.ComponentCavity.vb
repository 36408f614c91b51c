' Builds the manifold cavity model from the hydraulic system's components. addComponentCavity
' walks hydSysComp and turns each component's model data, drawing symbol, accessories and linked
' documents into a Cavity with a ValveProperty, then registers it on ObjManifold. For each
' component it records the symbol's ObjectId in ManifoldLists and the cavity's final ComponentID
' in ManifoldComponentIDs at the same index. ReadStackLinkedCADData depends on that pairing, so it
' must run after addComponentCavity. ReadOrificeDisc and AddAccesories fill the accessory list,
' and an orifice disc linked through XData both becomes an accessory and extends the ComponentID.
Imports VESTManifoldObject
Imports Vesta_Localization
Imports HyDrawSystem

Imports HyDrawCAD2021_Utility
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_CommonFunction
Imports Autodesk.AutoCAD.EditorInput


Partial Public Class ManifoldInterface

    ' Final ComponentID of each cavity, in the same order as ManifoldLists.
    Private ManifoldComponentIDs As New System.Collections.Generic.List(Of String)

    ''' <summary>
    ''' Converts each drawing-side accessory into a Cavity.Accessory and appends it to
    ''' valveproperty, which is ByRef so the caller's property receives the accessories. Each field
    ''' copy has its own guard, so a failing model-data read leaves only that field at its default
    ''' and the remaining fields are still read.
    ''' </summary>
    Private Sub AddAccesories(ByVal oAccessories As HyDrawSystem.Accessories, ByRef valveproperty As VESTManifoldObject.Cavity.ValveProperty)
        Dim newAccessory As HyDrawSystem.Accessory

        For Each newAccessory In oAccessories

            Dim accessory As VESTManifoldObject.Cavity.Accessory

            accessory.AccessoryID = newAccessory.ItemID.Value
            Dim modeldata As New VESTManifoldObject.Cavity.ModelData
            Try
                modeldata.ModelCode = newAccessory.ModelData.Item("ModelCode").Value
            Catch ex As System.NullReferenceException

            End Try
            Try
                modeldata.PartNumber = newAccessory.ModelData.Item("PartNumber").Value
            Catch ex As System.NullReferenceException

            End Try
            Try
                modeldata.Manufacturer = newAccessory.ModelData.Item("Manufacturer").Value

            Catch ex As System.NullReferenceException

            End Try
            Try
                modeldata.Description = newAccessory.ModelData.Item("Description").Value
            Catch ex As System.NullReferenceException

            End Try
            Try
                modeldata.Free1 = newAccessory.ModelData.Item("BaseModel").Value
            Catch ex As System.NullReferenceException

            End Try
            Try
                ' Free2 holds the accessory's ComponentType, whereas the valve's Free2 in
                ' addComponentCavity holds the symbol's component type group.
                modeldata.Free2 = newAccessory.ComponentType
            Catch ex As System.NullReferenceException

            End Try

            Try
                ' RatedFlow is in GPM, as for components; the LPM field holds it converted.
                modeldata.MaximumFlowGPM = newAccessory.ModelData.Item("RatedFlow").Value
            Catch ex As System.NullReferenceException

            End Try
            ' This catches any exception, not only NullReferenceException, so a RatedFlow that
            ' cannot be multiplied also leaves LPM at its default. For example, 10 GPM gives 10 ×
            ' 3.785411784 = 37.85 LPM.
            Try
                modeldata.MaximumFlowLPM = newAccessory.ModelData.Item("RatedFlow").Value * 3.785411784
            Catch ex As System.Exception

            End Try

            ' As with LPM, any failure is swallowed. For example, 3000 PSI / 14.5037738 gives
            ' about 206.8 BAR.
            Try
                ' RatedPressure is in PSI, as for components; the BAR field holds it converted.
                modeldata.MaximumPressureBAR = newAccessory.ModelData.Item("RatedPressure").Value / 14.5037738
            Catch ex As System.Exception

            End Try
            Try
                modeldata.MaximumPressurePSI = newAccessory.ModelData.Item("RatedPressure").Value
            Catch ex As System.NullReferenceException

            End Try

            Try
                modeldata.Price = newAccessory.ModelData.Item("Price").Value
            Catch ex As System.NullReferenceException

            End Try
            Try
                modeldata.SealKit = newAccessory.ModelData.Item("SealKit").Value
            Catch ex As System.NullReferenceException

            End Try
            Try
                modeldata.TighteningTorqueSteel = newAccessory.ModelData.Item("InstallationTorqueSteel").Value
            Catch ex As System.NullReferenceException

            End Try
            Try
                modeldata.TighteningTorqueAluminum = newAccessory.ModelData.Item("InstallationTorqueAluminum").Value
            Catch ex As System.NullReferenceException

            End Try
            ' CoilTorque catches every exception type, so a value that is present but cannot be
            ' assigned is also ignored.
            Try
                modeldata.CoilTorque = newAccessory.ModelData.Item("CoilTorque").Value
            Catch ex As System.Exception

            End Try
            Try
                modeldata.Label = newAccessory.ModelData.Item("Label").Value
            Catch ex As System.NullReferenceException

            End Try
            ' The class's ReadLinkedData splits linked documents and CAD files into two
            ' collections, which are attached to the accessory's model data.
            Dim linkeddata As HyDrawSystem.LinkedData = newAccessory.LinkedData

            Dim LinkedDocss As New Collection
            Dim LinkedCADFiless As New Collection

            Me.ReadLinkedData(linkeddata, LinkedDocss, LinkedCADFiless)
            modeldata.LinkedDocs = LinkedDocss
            modeldata.LinkedCADFiles = LinkedCADFiless

            ' Model data is attached only after every field is set, and then the accessory is
            ' added to the valve property.
            accessory.ModelData = modeldata
            valveproperty.AddAccessory(accessory)
        Next
    End Sub

    ''' <summary>
    ''' Builds one cavity per entry of hydSysComp inside a single transaction and returns True once
    ''' all are added and the transaction commits. An AutoCAD runtime exception aborts the
    ''' transaction and the function returns False. Other exceptions are not caught here; they leave
    ''' the method after Finally disposes the uncommitted transaction.
    ''' </summary>
    Private Function addComponentCavity() As Boolean
        Dim acTrans As Transaction = acDoc.TransactionManager.StartTransaction
        Dim acObjId As ObjectId
        Dim acEnt As Entity
        Dim shapeID As String
        Dim componenTypeGroup As String

        Try


            ' Both lists are replaced rather than cleared and are filled in step, so index i in
            ' ManifoldLists and in ManifoldComponentIDs refers to the same component.
            ManifoldLists = New ObjectIdCollection
            ManifoldComponentIDs = New System.Collections.Generic.List(Of String)
            For index As Integer = 0 To hydSysComp.Count - 1
                Dim cavity As New VESTManifoldObject.Cavity
                ' Solenoid valves are marked not sinkable; other components keep the Cavity
                ' default.
                If IsSolenoidValve(hydSysComp(index).ComponentType) Then
                    cavity.IsSinkable = False
                End If
                ' When assembly IDs are shown and the component has a non-blank one, ComponentID
                ' is AssemblyID, separator, ItemID. For example, assembly A1 and item V3 give
                ' A1-V3 with the dash setting and A1.V3 otherwise; the result is plain V3 when the
                ' assembly ID is blank or hidden.
                If drgSettig.DisplayAssemblyID Then
                    If (hydSysComp(index).Symbol.AssemblyID.Value.Trim <> "") Then
                        If drgSettig.ItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then
                            cavity.ComponentID = hydSysComp(index).Symbol.AssemblyID.Value & "-" & hydSysComp(index).Symbol.ItemID.Value
                        Else
                            cavity.ComponentID = hydSysComp(index).Symbol.AssemblyID.Value & "." & hydSysComp(index).Symbol.ItemID.Value
                        End If
                    Else
                        cavity.ComponentID = hydSysComp(index).Symbol.ItemID.Value
                    End If
                Else
                    cavity.ComponentID = hydSysComp(index).Symbol.ItemID.Value
                End If

                ' These reads have no Try of their own, so an exception from them ends the method
                ' rather than skipping one field.
                cavity.CavityName = hydSysComp(index).ModelData.Item("CavityName").Value
                ' A new GUID identifies the cavity, and setting FootPrintID to the same value
                ' marks it as its own footprint. ReadStackLinkedCADData treats a footprint cavity
                ' whose FootPrintID differs from its CavityID as belonging to another cavity.
                cavity.CavityID = System.Guid.NewGuid.ToString()
                cavity.FootPrintID = cavity.CavityID
                cavity.IsFootPrint = hydSysComp(index).InternalProperties.Item("IsFootPrint").Value
                cavity.IsOrifice = hydSysComp(index).InternalProperties.Item("IsOrifice").Value
                Dim valveproperty As New VESTManifoldObject.Cavity.ValveProperty

                Try
                    valveproperty.ModelCode = hydSysComp(index).ModelData.Item("ModelCode").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.PartNumber = hydSysComp(index).ModelData.Item("PartNumber").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.Description = hydSysComp(index).ModelData.Item("Description").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.Manufacturer = hydSysComp(index).ModelData.Item("Manufacturer").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.Price = hydSysComp(index).ModelData.Item("Price").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.MaximumFlowGPM = hydSysComp(index).ModelData.Item("RatedFlow").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.MaximumPressurePSI = hydSysComp(index).ModelData.Item("RatedPressure").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.Free1 = hydSysComp(index).ModelData.Item("BaseModel").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.SealKit = hydSysComp(index).ModelData.Item("SealKit").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.TighteningTorqueSteel = hydSysComp(index).ModelData.Item("InstallationTorqueSteel").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.TighteningTorqueAluminum = hydSysComp(index).ModelData.Item("InstallationTorqueAluminum").Value
                Catch ex As System.NullReferenceException

                End Try
                Try
                    valveproperty.CoilTorque = hydSysComp(index).ModelData.Item("CoilTorque").Value
                Catch ex As System.Exception

                End Try
                ' A failing Label read falls back to the symbol's ItemID instead of staying empty.
                Try
                    valveproperty.Label = hydSysComp(index).ModelData.Item("Label").Value
                Catch ex As System.NullReferenceException
                    valveproperty.Label = hydSysComp(index).Symbol.ItemID.Value
                End Try
                ' ShapeID is the symbol's handle text. It is stored in Free15 and converted with
                ' CType to a Long to locate the entity in the drawing database.
                shapeID = hydSysComp(index).Symbol.ShapeID
                Try
                    valveproperty.Free15 = shapeID
                Catch ex As System.NullReferenceException

                End Try
                acObjId = acDoc.Database.GetObjectId(False, New Handle(CType(shapeID, Long)), 0)
                acEnt = acTrans.GetObject(acObjId, OpenMode.ForRead)
                ' Free2 receives the type group read from the symbol entity, not the raw component
                ' type.
                componenTypeGroup = HyDrawInsertSymb.GetComponentTypeGroup(acEnt)
                Try
                    valveproperty.Free2 = componenTypeGroup
                Catch ex As System.NullReferenceException

                End Try
                ' Accessories stored on the symbol are read first, and ReadOrificeDisc may append
                ' an orifice disc to the same collection so AddAccesories converts it with them.
                ' acEnt is passed where a BlockReference is expected, so the shape handle must
                ' refer to a block reference.
                Dim oAccessory As HyDrawSystem.Accessories = HyDrawInsertSymb.ReadAccessory(acEnt)

                Dim strItemID As String = ReadOrificeDisc(acTrans, acEnt, oAccessory)
                ' A disc's ItemID is appended with an ampersand, so V3 with disc D1 becomes V3&D1.
                ' ManifoldComponentIDs records this combined value, and later lookups by
                ' ComponentID use it.
                If (strItemID.Trim <> "") Then
                    cavity.ComponentID = cavity.ComponentID & "&" & strItemID
                End If

                AddAccesories(oAccessory, valveproperty)

                ' The symbol's own linked documents and CAD files go to the valve property, but
                ' ReadStackLinkedCADData later replaces LinkedCADFiles with the symbol's linked
                ' geometries.
                Dim linkeddata As HyDrawSystem.LinkedData = HyDrawInsertSymb.ReadLinkedData(acEnt)

                Dim LinkedDocss As New Collection
                Dim LinkedCADFiless As New Collection

                Me.ReadLinkedData(linkeddata, LinkedDocss, LinkedCADFiless)
                valveproperty.LinkedDocs = LinkedDocss
                valveproperty.LinkedCADFiles = LinkedCADFiless

                cavity.ComponentProperties = valveproperty
                ManifoldComponentIDs.Add(cavity.ComponentID)
                ' A footprint cavity gets its child cavities added before it is registered, and
                ' its type DH is assigned after AddCavity. Any other cavity gets type CV, a net
                ' name and a port application name before being registered.
                If cavity.IsFootPrint Then
                    Me.addChildCavities(acEnt, hydSysComp(index).InternalProperties, cavity)
                    ObjManifold.AddCavity(cavity)
                    cavity.CavityType = "DH"
                Else
                    cavity.CavityType = "CV"
                    SetNetName(acEnt, hydSysComp(index).InternalProperties, cavity)
                    cavity.PortApplicationName = "CV"
                    ObjManifold.AddCavity(cavity)
                    cavity = Nothing
                End If

                ' The ObjectId is added last so it lines up with the ComponentID added above.
                ManifoldLists.Add(acObjId)

            Next
            acTrans.Commit()
            Return True

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Returns the ItemID of the orifice disc linked to oBlkRef through XData registered as
    ''' OrificeDisk, after appending that disc as an accessory to oAccessories. Only the first
    ''' ASCII-string XData value is used: it is parsed as a handle with CLng, the referenced block
    ''' is read into a temporary Component, and the method returns at once while Using still
    ''' disposes the buffer.
    ''' </summary>
    Private Function ReadOrificeDisc(ByVal acTrans As Transaction, ByVal oBlkRef As BlockReference, ByRef oAccessories As HyDrawSystem.Accessories) As String
        Try
            Using acResultBuf As ResultBuffer = oBlkRef.GetXDataForApplication("OrificeDisk")

            If Not acResultBuf Is Nothing Then
                Dim acResultBufEnum As ResultBufferEnumerator = acResultBuf.GetEnumerator

                Do While acResultBufEnum.MoveNext
                    Dim acTypVal As TypedValue = acResultBufEnum.Current

                    If acTypVal.TypeCode = DxfCode.ExtendedDataAsciiString Then

                        Dim objBlkRefID As ObjectId = acDoc.Database.GetObjectId(False, New Handle(CLng(acTypVal.Value.ToString)), 0)

                        Dim acBlkRef As BlockReference = acTrans.GetObject(objBlkRefID, OpenMode.ForRead)
                        Dim veccompt As New HyDrawSystem.Component
                        Call HyDrawInsertSymb.ReadData(acBlkRef, veccompt)

                        ' Only model data, component type, application and linked data are copied
                        ' from the temporary component to the accessory.
                        Dim oAccessory As New HyDrawSystem.Accessory
                        oAccessory.ModelData = veccompt.ModelData
                        oAccessory.ComponentType = veccompt.ComponentType
                        oAccessory.Application = veccompt.Application
                        oAccessory.LinkedData = veccompt.LinkedData
                        oAccessories.Add(oAccessory, False)

                        Return veccompt.Symbol.ItemID.Value

                    End If
                Loop
            End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        ' Reached when the XData is absent, holds no ASCII string, or an AutoCAD runtime exception
        ' was caught.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Replaces each cavity's LinkedCADFiles with the linked geometries stored on its symbol. It
    ''' walks ManifoldLists and pairs each entry with ManifoldComponentIDs by index, so
    ''' addComponentCavity must have run first. All reads share one transaction, which is committed
    ''' at the end and aborted on an AutoCAD runtime exception.
    ''' </summary>
    Private Sub ReadStackLinkedCADData()
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction

        Dim vecompt As HyDrawSystem.Component

        Dim acBlkRef As BlockReference
        Dim cmdManifoldExtent As Extents3d

        Dim startcenter(1) As Double
        Dim endcenter(1) As Double
        Try
            ' CheckedSymbol is emptied at the start of each run and keyed by the ObjectId text, so
            ' each symbol is passed to CheckStackSymbol at most once per run.
            CheckedSymbol.Clear()


            For index As Integer = 0 To ManifoldLists.Count - 1

                vecompt = New HyDrawSystem.Component
                acBlkRef = acTrans.GetObject(ManifoldLists.Item(index), OpenMode.ForRead)

                Call HyDrawInsertSymb.ReadData(acBlkRef, vecompt)
                Dim collDoc As New Collection
                ' Each linked geometry becomes a Documents entry with file name, folder and
                ' description. With no linked geometries the collection starts empty.
                If Not vecompt.LinkedData.LinkedGeometries Is Nothing Then
                    If vecompt.LinkedData.LinkedGeometries.Count > 0 Then
                        For Each ln As Object In vecompt.LinkedData.LinkedGeometries
                            Dim linkeddoc As New VESTManifoldObject.Cavity.Documents
                            linkeddoc.FileName = ln.FileName
                            linkeddoc.FolderPath = ln.FolderPath
                            linkeddoc.Description = ln.Description
                            collDoc.Add(linkeddoc)
                        Next
                    End If
                End If

                ' The best-fit extents give the symbol's corners: startcenter holds the maximum X
                ' and Y and endcenter the minimum. For example, extents from (0,0) to (40,20) give
                ' startcenter (40,20) and endcenter (0,0). Both arrays are reused and overwritten
                ' for every symbol.
                cmdManifoldExtent = acBlkRef.GeometryExtentsBestFit
                startcenter(0) = cmdManifoldExtent.MaxPoint.X
                startcenter(1) = cmdManifoldExtent.MaxPoint.Y
                endcenter(0) = cmdManifoldExtent.MinPoint.X
                endcenter(1) = cmdManifoldExtent.MinPoint.Y
                ' CheckStackSymbol runs only for a symbol not yet recorded. It receives the same
                ' collDoc that is attached to the cavity below, with the minimum corner passed
                ' before the maximum.
                If Not Me.CheckedSymbol.Contains(acBlkRef.ObjectId.ToString) Then
                    CheckedSymbol.Add(acBlkRef, acBlkRef.ObjectId.ToString)
                    CheckStackSymbol(acTrans, collDoc, endcenter, startcenter)
                End If

                ' Relies on the index pairing with ManifoldLists built in addComponentCavity,
                ' including any ampersand-suffixed orifice disc ID.
                Dim stackName As String = ManifoldComponentIDs(index)

                Dim cavity As VESTManifoldObject.Cavity = ObjManifold.GetCavityByComponentID(stackName)
                Dim valveProperty As New VESTManifoldObject.Cavity.ValveProperty
                ' A cavity that cannot be found by ComponentID is left unchanged.
                If Not cavity Is Nothing Then
                    ' A footprint cavity whose FootPrintID points to another cavity has the CAD
                    ' files set on that cavity instead of on itself.
                    If cavity.IsFootPrint And cavity.CavityID <> cavity.FootPrintID Then
                        cavity = ObjManifold.GetCavityByCavityID(cavity.FootPrintID)
                        valveProperty = cavity.ComponentProperties
                        valveProperty.LinkedCADFiles = collDoc

                        ' The updated property is assigned back through a fresh lookup so that the
                        ' stored cavity receives it.
                        ObjManifold.GetCavityByCavityID(cavity.FootPrintID).ComponentProperties = valveProperty
                    Else
                        valveProperty = cavity.ComponentProperties
                        valveProperty.LinkedCADFiles = collDoc

                        ObjManifold.GetCavityByComponentID(stackName).ComponentProperties = valveProperty
                    End If

                End If

            Next
            acTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()

        End Try

    End Sub
End Class
