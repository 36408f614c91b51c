' Adds model-data handling to the property panel: it saves an edited component's or port's model
' data to the library, builds accessory lists with their linked documents from table rows, and
' finds the pump and motor blocks whose drawn extents touch an adaptor block. The save handler
' checks required fields with one validator per object kind, and it writes only after the user
' confirms. AddAccessory calls GetDataLinkedToModel once for each accessory it creates, so each
' accessory carries the documents and geometries linked to its model code. CheckPumpANDMotor reads
' model space under a document lock, then reads pump mount, frame size and shaft lengths from the
' two blocks it found. Data-interface objects are created and disposed inside each method rather
' than kept between calls.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Runtime

Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Returns True only when a touching pump and a touching motor are both found and both carry
    ''' their required ModelData property. On True, PumpMount and Framesize hold those values and
    ''' the shaft lengths may be overwritten. On False, the outputs can be partly set, depending on
    ''' which step stopped.
    ''' </summary>
    Private Function CheckPumpANDMotor(oAdaptor As BlockReference,
                                        ByRef PumpMount As String,
                                        ByRef Framesize As String,
                                        ByRef oMotorShaftLength As Double,
                                        ByRef oPumpShaftLength As Double) As Boolean


        ' The adaptor outline is the rectangle of its best-fit extents in the XY plane, with Z
        ' dropped. It is not flagged closed, but vertex 4 repeats vertex 0, so its segments still
        ' run all the way round.
        Dim oMaxpt As Point3d = oAdaptor.GeometryExtentsBestFit.MaxPoint
        Dim oMinPt As Point3d = oAdaptor.GeometryExtentsBestFit.MinPoint
        Dim AdaptorBoundary As New Polyline()
        AdaptorBoundary.AddVertexAt(0, New Point2d(oMinPt.X, oMinPt.Y), 0, 0, 0)
        AdaptorBoundary.AddVertexAt(1, New Point2d(oMaxpt.X, oMinPt.Y), 0, 0, 0)
        AdaptorBoundary.AddVertexAt(2, New Point2d(oMaxpt.X, oMaxpt.Y), 0, 0, 0)
        AdaptorBoundary.AddVertexAt(3, New Point2d(oMinPt.X, oMaxpt.Y), 0, 0, 0)
        AdaptorBoundary.AddVertexAt(4, New Point2d(oMinPt.X, oMinPt.Y), 0, 0, 0)

        Dim InPts As New Point3dCollection
        ' These zero pointers go in as the graphics-system marker arguments of IntersectWith, so
        ' whole entities are intersected.
        Dim peE As IntPtr = Nothing
        Dim peM As IntPtr = Nothing

        Dim oPump As Entity = Nothing
        Dim oMotor As Entity = Nothing


        ' A palette control runs outside a command, so the document must be locked before a
        ' transaction can be used on its database.
        Using oDLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                              "ChekmotorPump",
                                              "ChekmotorPump",
                                              False)
            Using oTransaction As Transaction = oDocument.Database.TransactionManager.StartTransaction
                Try
                    'Get Block Table for Read
                    Dim oBlockTable As BlockTable = DirectCast(oTransaction.GetObject(oDocument.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                    'Get Block Table record for Read
                    Dim oBlockTableRecord As BlockTableRecord = DirectCast(oTransaction.GetObject(oBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)

                    Dim oEnt As Entity
                    Dim oEnum As BlockTableRecordEnumerator = oBlockTableRecord.GetEnumerator
                    While oEnum.MoveNext
                        oEnt = DirectCast(oTransaction.GetObject(oEnum.Current, OpenMode.ForRead), Entity)
                        ' This skips the adaptor itself by handle. Plain And evaluates both sides,
                        ' which is harmless here.
                        If TypeOf oEnt Is BlockReference And oEnt.Handle <> oAdaptor.Handle Then

                            Dim ConponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(oEnt)

                            ' Matching is case-insensitive and by substring. A group containing
                            ' both words is treated as a pump, because the PUMP test below comes
                            ' first.
                            If ConponentTypeGroup.ToUpperInvariant.Contains("PUMP") Or ConponentTypeGroup.ToUpperInvariant.Contains("MOTOR") Then
                                Dim oSymbol As BlockReference = DirectCast(oEnt, BlockReference)
                                ' The point collection is reset for each candidate symbol.
                                ' IntersectWith appends to it, so points from an earlier symbol
                                ' must not count for this one.
                                InPts = New Point3dCollection
                                If oSymbolProperty.IsValidSymbol(oEnt) Then
                                    Dim oSymbolMaxpt As Point3d = oSymbol.GeometryExtentsBestFit.MaxPoint
                                    Dim oSymbolMinpt As Point3d = oSymbol.GeometryExtentsBestFit.MinPoint
                                    Dim Boundary As New Polyline()
                                    Boundary.AddVertexAt(0, New Point2d(oSymbolMinpt.X, oSymbolMinpt.Y), 0, 0, 0)
                                    Boundary.AddVertexAt(1, New Point2d(oSymbolMaxpt.X, oSymbolMinpt.Y), 0, 0, 0)
                                    Boundary.AddVertexAt(2, New Point2d(oSymbolMaxpt.X, oSymbolMaxpt.Y), 0, 0, 0)
                                    Boundary.AddVertexAt(3, New Point2d(oSymbolMinpt.X, oSymbolMaxpt.Y), 0, 0, 0)
                                    Boundary.AddVertexAt(4, New Point2d(oSymbolMinpt.X, oSymbolMinpt.Y), 0, 0, 0)
                                    Boundary.Closed = True
                                    Dim oSymbolExtentLine As New Line
                                    ' Each pass makes one edge of the symbol rectangle. With 5
                                    ' vertices, the passes give edges 0→1, 1→2, 2→3 and 3→4, then
                                    ' 4→0, which has zero length because vertex 4 equals vertex 0.
                                    For index = 0 To Boundary.NumberOfVertices - 1
                                        If Boundary.NumberOfVertices > index + 1 Then
                                            oSymbolExtentLine = New Line(Boundary.GetPoint3dAt(index), Boundary.GetPoint3dAt(index + 1))
                                        Else
                                            oSymbolExtentLine = New Line(Boundary.GetPoint3dAt(index), Boundary.GetPoint3dAt(0))
                                        End If

                                        ' OnBothOperands keeps only points lying on both this edge
                                        ' segment and the adaptor outline. A symbol whose
                                        ' rectangle sits wholly inside or wholly outside the
                                        ' adaptor rectangle, with no edge crossing or touching it,
                                        ' yields no points and is not picked.
                                        oSymbolExtentLine.IntersectWith(AdaptorBoundary, Intersect.OnBothOperands, InPts, peM, peE)
                                        ' The first edge that meets the adaptor settles this
                                        ' symbol. Exit For skips its remaining edges.
                                        If InPts.Count > 0 Then
                                            If ConponentTypeGroup.ToUpperInvariant.Contains("PUMP") Then
                                                ' A later touching pump in model-space order
                                                ' replaces an earlier one, so the last one found is
                                                ' used. The same holds for motors.
                                                oPump = oSymbol
                                                Exit For
                                            ElseIf ConponentTypeGroup.ToUpperInvariant.Contains("MOTOR") Then
                                                oMotor = oSymbol
                                                Exit For
                                            End If
                                        End If
                                    Next


                                End If

                            End If
                        End If
                    End While
                    ' The transaction only read objects, so committing changes nothing in the
                    ' drawing.
                    oTransaction.Commit()
                Catch ex As Exception
                    ' After a failure the walk stops, but any pump or motor already found is still
                    ' used by the checks below.
                    oTransaction.Abort()
                End Try
            End Using
        End Using


        ' If either block is missing, both texts are cleared and the shaft lengths keep their
        ' incoming values.
        If oPump Is Nothing Or oMotor Is Nothing Then
            PumpMount = String.Empty
            Framesize = String.Empty
            Return False
        End If

        ' Properties are looked up by internal name within the ModelData category.
        If oSymbolProperty.IsPropertyExistFromInternalName(oPump, "PumpMount", "ModelData") Then
            PumpMount = oSymbolProperty.GetPropertyValueFromInternalName(oPump, "PumpMount", "ModelData")
        Else
            ' When the property is absent, PumpMount is left as the caller passed it.
            MsgBox(resManager.GetString("PumpMountPropertyIsNotAvailableInPump"), vbInformation, Caption)
            Return False
        End If

        ' PumpMount is already assigned here, so a missing frame size returns False with PumpMount
        ' filled in.
        If oSymbolProperty.IsPropertyExistFromInternalName(oMotor, "FrameSize", "ModelData") Then
            Framesize = oSymbolProperty.GetPropertyValueFromInternalName(oMotor, "FrameSize", "ModelData")
        Else
            MsgBox(resManager.GetString("FrameSizePropertyIsNotAvailableInMotor"), vbInformation, Caption)
            Return False
        End If

        ' Shaft lengths are read without an existence test, unlike pump mount and frame size.
        Dim oPumpShaftLengthValue As String = oSymbolProperty.GetPropertyValueFromInternalName(oPump, "ShaftLength", "ModelData")
        Dim oMotorShaftLengthValue As String = oSymbolProperty.GetPropertyValueFromInternalName(oMotor, "ShaftLength", "ModelData")

        ' A blank shaft length leaves the caller's value unchanged. Other text is read in the
        ' current culture, as the adaptor dialog reads its boxes, and text that is no number gives 0.
        If Not oPumpShaftLengthValue.Trim = String.Empty Then
            Double.TryParse(oPumpShaftLengthValue, oPumpShaftLength)
        End If
        If Not oMotorShaftLengthValue.Trim = String.Empty Then
            Double.TryParse(oMotorShaftLengthValue, oMotorShaftLength)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Column 0 of each row is the model key for GetModelProperties, column 4 is the component type
    ''' ID and column 5 is the quantity. Each row produces that many accessories, and they are
    ''' returned in row order.
    ''' </summary>
    Private Function AddAccessory(temptable As DataTable) As HyDrawSystem.Accessories
        Dim CompData As New HyDrawCAD_DataInterface.ComponentData
        Dim oModelData As HyDrawSystem.ModelData
        ' The index runs across all rows, not per row, so every accessory gets a distinct NameID.
        Dim AccessoryIndex = 0

        Dim oAccessories As New HyDrawSystem.Accessories
        Dim oAccessory As HyDrawSystem.Accessory
        For AccesoryIterator = 0 To temptable.Rows.Count - 1
            ' Properties are fetched once per row and reused for each copy of that row.
            Dim oAccData = CompData.GetModelProperties(temptable.Rows(AccesoryIterator).Item(0), DrgSetting.DrawingUnit)
            ' The quantity minus one is computed before CInt. A quantity of 3 gives passes 0 to 2,
            ' which is three accessories. A quantity of 0 gives 0 to -1, which is none.
            For AccesoryCountIterator = 0 To CInt(temptable.Rows(AccesoryIterator).Item(5) - 1)
                ' Each copy gets its own ModelData collection, filled from the same fetched
                ' property list.
                oModelData = New HyDrawSystem.ModelData
                For cnt = 0 To oAccData.Count - 1
                    Dim prop = oAccData.Item(cnt)
                    oModelData.AddProperty(prop)
                Next
                'Create Accessory
                oAccessory = New HyDrawSystem.Accessory
                oAccessory.ModelData = oModelData
                ' Linked data is looked up again for every copy, including copies from the same
                ' row.
                oAccessory.LinkedData = GetDataLinkedToModel(oModelData("ModelCode").Value)
                oAccessory.ComponentType = CompData.GetCompTypeFromCompTypeID(temptable.Rows(AccesoryIterator).Item(4))
                ' For example, a first row with quantity 2 and a second with quantity 1 give
                ' AccessoryID0, AccessoryID1 and AccessoryID2.
                oAccessory.NameID = "AccessoryID" & AccessoryIndex
                oAccessory.ComponentCode = CompData.GetComponentCodeFromComponentType(oAccessory.ComponentType)

                oAccessories.Add(oAccessory, False)

                AccessoryIndex += 1
            Next
        Next

        ' CompData is disposed only after the loops, because every pass calls it.
        If Not CompData Is Nothing Then
            CompData.Dispose()
            CompData = Nothing
        End If

        Return oAccessories
    End Function

    ''' <summary>
    ''' Collects two kinds of links for a model code: documents from the component data source and
    ''' geometries from the geometry data source. Both tables share one column layout.
    ''' </summary>
    Private Function GetDataLinkedToModel(ModelCode As String) As HyDrawSystem.LinkedData

        Dim CompData As New HyDrawCAD_DataInterface.ComponentData
        ' The same model code ID is used for both lookups below.
        Dim modelCodeID = CompData.getModelCodeIDbyModelCode(ModelCode)
        Dim DTLinkData = CompData.GetLinkDocs(modelCodeID)

        ' Only the returned table is used after this point, so the data object can be released
        ' first.
        If Not CompData Is Nothing Then
            CompData.Dispose()
            CompData = Nothing
        End If

        Dim oLinkedData As New HyDrawSystem.LinkedData
        Dim oLinkedDataArray As HyDrawSystem.LinkedDocument
        Dim oLinkedDataArraysys As HyDrawSystem.LinkedDocuments

        ' A null or empty table leaves LinkedDocuments unset on the result.
        If Not DTLinkData Is Nothing Then
            If DTLinkData.Rows.Count > 0 Then
                oLinkedDataArraysys = New HyDrawSystem.LinkedDocuments
                For index = 0 To DTLinkData.Rows.Count - 1
                    oLinkedDataArray = New HyDrawSystem.LinkedDocument
                    ' Column 1 is the file name, 2 the description, 3 the folder name and 4 the
                    ' root folder.
                    oLinkedDataArray.FileName = DTLinkData.Rows(index).Item(1)
                    oLinkedDataArray.Description = DTLinkData.Rows(index).Item(2)
                    Dim foldername As String = DTLinkData.Rows(index).Item(3)
                    Dim rootFolderPath As String = DTLinkData.Rows(index).Item(4)
                    ' A root of Root and a folder of Sub give the path Root\Sub.
                    oLinkedDataArray.FolderPath = rootFolderPath + "\" + foldername
                    oLinkedDataArraysys.Add(oLinkedDataArray)
                    ' The same collection is assigned on every pass, so after the loop the
                    ' property holds all rows.
                    oLinkedData.LinkedDocuments = oLinkedDataArraysys
                Next
            End If
        End If

        Dim oGeoData As New HyDrawCAD_DataInterface.GeometryData

        ' DTLinkData is reused for the geometry table, which has the same column positions.
        DTLinkData = oGeoData.GetLinkDataByModelCodeID(modelCodeID)

        If Not oGeoData Is Nothing Then
            oGeoData.Dispose()
            oGeoData = Nothing
        End If

        ' A null or empty geometry table leaves LinkedGeometries unset.
        If Not DTLinkData Is Nothing Then
            If DTLinkData.Rows.Count > 0 Then
                oLinkedDataArraysys = New HyDrawSystem.LinkedDocuments
                For index = 0 To DTLinkData.Rows.Count - 1
                    oLinkedDataArray = New HyDrawSystem.LinkedDocument
                    oLinkedDataArray.FileName = DTLinkData.Rows(index).Item(1)
                    oLinkedDataArray.Description = DTLinkData.Rows(index).Item(2)
                    Dim foldername As String = DTLinkData.Rows(index).Item(3)
                    Dim rootFolderPath As String = DTLinkData.Rows(index).Item(4)
                    oLinkedDataArray.FolderPath = rootFolderPath + "\" + foldername
                    oLinkedDataArraysys.Add(oLinkedDataArray)
                    oLinkedData.LinkedGeometries = oLinkedDataArraysys
                Next
            End If
        End If

        ' A LinkedData object is always returned, even when neither list was set.
        Return oLinkedData

    End Function

    ''' <summary>
    ''' Saves the panel's selected component or port back to the library. Nothing happens without
    ''' write permission, without a selection, or when the selection is neither kind.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_ModelDataSaveButtonClick(sender As Object, e As EventArgs) Handles HyDrawPropertyGrid.ModelDataSaveButtonClick

        Dim oCUtility As New HyDrawCAD2021_Utility.CUtility
        ' SelectedObject is typed Object, so members such as ModelData and InternalProperties are
        ' reached through late binding.
        Dim SelectedObject = HyDrawPropertyGrid.SelectedObject
        If oCUtility.CheckDataWritePermission(False) Then
            If Not SelectedObject Is Nothing Then
                ' Drawing settings are re-read from the current document so the saved data uses
                ' that document's drawing unit.
                DrgSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)

                If TypeOf SelectedObject Is HyDrawSystem.Component Then

                    Dim missingdata As String = String.Empty

                    ' Validation runs before the confirmation prompt, so the user is never asked
                    ' to confirm an incomplete save.
                    If Not ValidateForRequiredData(SelectedObject.ModelData, missingdata) Then
                        ' The prompt reads as the Enter text, the joined field names, then a full
                        ' stop.
                        MsgBox(resManager.GetString("Enter") & " " & missingdata & ".", MsgBoxStyle.OkOnly, Caption)
                        Exit Sub
                    End If

                    ' These internal properties identify which library entry is written.
                    Dim CompType As String = SelectedObject.InternalProperties.Item("ComponentType").Value
                    Dim SymbolName As String = SelectedObject.InternalProperties.Item("SymbolName").Value
                    Dim CompTypeID As String = SelectedObject.InternalProperties.Item("SymbolType").Value
                    Dim LibraryName As String = SelectedObject.InternalProperties.Item("LibraryName").Value
                    ' Cancel leaves the library untouched.
                    If MsgBox(resManager.GetString("DataWillBeSavedToTheHyDrawLibraryClickOKToContinue"), MsgBoxStyle.OkCancel, Caption) = MsgBoxResult.Ok Then
                        Dim oCompData As New HyDrawCAD_DataInterface.ComponentData
                        oCompData.SaveCompData(SymbolName, SelectedObject.modeldata, CompType,
                                                LibraryName, CompTypeID, DrgSetting.DrawingUnit)

                        If Not oCompData Is Nothing Then
                            oCompData.Dispose()
                            oCompData = Nothing
                        End If
                    End If

                ElseIf TypeOf SelectedObject Is HyDrawSystem.Port Then
                    ' Ports use their own required-field list.
                    Dim missingdata As String = String.Empty

                    If Not ValidateForRequiredPortData(SelectedObject.ModelData, missingdata) Then
                        MsgBox(resManager.GetString("Enter") & " " & missingdata & ".", MsgBoxStyle.OkOnly, Caption)
                        Exit Sub
                    End If
                    If MsgBox(resManager.GetString("DataWillBeSavedToTheHyDrawLibraryClickOKToContinue"), MsgBoxStyle.OkCancel, Caption) = MsgBoxResult.Ok Then
                        Dim oPortData As New HyDrawCAD_DataInterface.ExternalPortData
                        ' Port data is saved with the current drawing unit, as component data is.
                        oPortData.SavePortDataToLibrary(SelectedObject.ModelData, DrgSetting.DrawingUnit)
                        If Not oPortData Is Nothing Then
                            oPortData.Dispose()
                            oPortData = Nothing
                        End If

                    End If
                End If

            End If
        End If
        oCUtility = Nothing
    End Sub

    ''' <summary>
    ''' Checks the port fields in a fixed order. A field counts as missing only when the property
    ''' exists and its value is empty, so absent properties are never required. The ByRef string
    ''' returns the missing names ready for a message.
    ''' </summary>
    Private Function ValidateForRequiredPortData(oCompData As HyDrawSystem.ModelData, ByRef MissingDataNames As String) As Boolean

        MissingDataNames = String.Empty
        ' Two strings are built in parallel. MissingDataNames appends each new name through a
        ' Comma resource, while DatanamesForMsg is the previous list plus a space and an And
        ' resource for the newest name. For example, with PortType and Description missing, the
        ' message is PortType, a space, then the AndDescription text.
        Dim DatanamesForMsg As String = String.Empty

        If oCompData.PropertyExists("PortType") Then
            If oCompData.Item("PortType").Value = String.Empty Then
                MissingDataNames = resManager.GetString("PortType")
                DatanamesForMsg = MissingDataNames
            End If
        End If
        If oCompData.PropertyExists("PortSize") Then
            If oCompData.Item("PortSize").Value = String.Empty Then
                If MissingDataNames = String.Empty Then
                    MissingDataNames = resManager.GetString("PortSize")
                    DatanamesForMsg = MissingDataNames
                Else
                    ' With a third name, the message becomes the comma-joined first two followed
                    ' by And and the third, so only the last name is joined with And.
                    DatanamesForMsg = MissingDataNames & " " & resManager.GetString("AndPortSize")
                    MissingDataNames = MissingDataNames & resManager.GetString("CommaPortSize")
                End If
            End If
        End If
        If oCompData.PropertyExists("Description") Then
            If oCompData.Item("Description").Value = String.Empty Then
                If MissingDataNames = String.Empty Then
                    MissingDataNames = resManager.GetString("Description")
                    DatanamesForMsg = MissingDataNames
                Else
                    DatanamesForMsg = MissingDataNames & " " & resManager.GetString("AndDescription")
                    MissingDataNames = MissingDataNames & resManager.GetString("CommaDescription")
                End If
            End If
        End If

        If oCompData.PropertyExists("CavityName") Then
            If oCompData.Item("CavityName").Value = String.Empty Then
                If MissingDataNames = String.Empty Then
                    MissingDataNames = resManager.GetString("CavityName")
                    DatanamesForMsg = MissingDataNames
                Else
                    DatanamesForMsg = MissingDataNames & " " & resManager.GetString("AndCavityName")
                    MissingDataNames = MissingDataNames & resManager.GetString("CommaCavityname")
                End If
            End If
        End If

        If oCompData.PropertyExists("RatedPressure") Then
            If oCompData.Item("RatedPressure").Value = String.Empty Then
                If MissingDataNames = String.Empty Then
                    MissingDataNames = resManager.GetString("RatedPressure")
                    DatanamesForMsg = MissingDataNames
                Else
                    DatanamesForMsg = MissingDataNames & " " & resManager.GetString("AndRatedPressure")
                    MissingDataNames = MissingDataNames & resManager.GetString("CommaRatedPressure")
                End If
            End If
        End If

        If oCompData.PropertyExists("PressureLineMaxFlow") Then
            If oCompData.Item("PressureLineMaxFlow").Value = String.Empty Then
                If MissingDataNames = String.Empty Then
                    MissingDataNames = resManager.GetString("PressureLineMaxFlow")
                    DatanamesForMsg = MissingDataNames
                Else
                    DatanamesForMsg = MissingDataNames & " " & resManager.GetString("AndPressureLineMaxFlow")
                    MissingDataNames = MissingDataNames & resManager.GetString("CommaPressureLineMaxFlow")
                End If
            End If
        End If

        If oCompData.PropertyExists("ReturnLineMaxFlow") Then
            If oCompData.Item("ReturnLineMaxFlow").Value = String.Empty Then
                If MissingDataNames = String.Empty Then
                    MissingDataNames = resManager.GetString("ReturnLineMaxFlow")
                    DatanamesForMsg = MissingDataNames
                Else
                    DatanamesForMsg = MissingDataNames & " and " & resManager.GetString("ReturnLineMaxFlow")
                    MissingDataNames = MissingDataNames & "," & resManager.GetString("ReturnLineMaxFlow")
                End If
            End If
        End If

        ' The And-form list replaces the comma-only list before returning.
        MissingDataNames = DatanamesForMsg

        ' True only when no field was found missing.
        If MissingDataNames = String.Empty Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Applies the same joining scheme as the port check to component fields. These four are read
    ''' with no existence test, so the ModelData must contain all of them.
    ''' </summary>
    Private Function ValidateForRequiredData(oCompData As HyDrawSystem.ModelData, ByRef MissingDataNames As String) As Boolean

        MissingDataNames = String.Empty
        Dim DatanamesForMsg As String = String.Empty

        If oCompData.Item("ModelCode").Value = String.Empty Then
            MissingDataNames = resManager.GetString("ModelCode")
            DatanamesForMsg = MissingDataNames
        End If
        If oCompData.Item("BaseModel").Value = String.Empty Then
            If MissingDataNames = String.Empty Then
                ' An empty BaseModel is reported under the ModelFamily name.
                MissingDataNames = resManager.GetString("ModelFamily")
                DatanamesForMsg = MissingDataNames
            Else
                DatanamesForMsg = MissingDataNames & " " & resManager.GetString("AndModelFamily")
                MissingDataNames = MissingDataNames & resManager.GetString("CModelFamily")
            End If
        End If
        If oCompData.Item("Description").Value = String.Empty Then
            If MissingDataNames = String.Empty Then
                MissingDataNames = resManager.GetString("Description")
                DatanamesForMsg = MissingDataNames
            Else
                DatanamesForMsg = MissingDataNames & " " & resManager.GetString("AndDescription")
                MissingDataNames = MissingDataNames & resManager.GetString("CommaDescription")
            End If
        End If
        If oCompData.Item("Manufacturer").Value = String.Empty Then
            If MissingDataNames = String.Empty Then
                ' Manufacturer uses its own message resource rather than a plain name resource.
                MissingDataNames = resManager.GetString("ManufacturerMsg")
                DatanamesForMsg = MissingDataNames
            Else
                DatanamesForMsg = MissingDataNames & " " & resManager.GetString("AndManufacturer")
                MissingDataNames = MissingDataNames & resManager.GetString("CManufacturer")
            End If
        End If
        ' The And-form list is what the caller shows after the Enter text.
        MissingDataNames = DatanamesForMsg

        If MissingDataNames = String.Empty Then
            Return True
        Else
            Return False
        End If


    End Function

End Class
