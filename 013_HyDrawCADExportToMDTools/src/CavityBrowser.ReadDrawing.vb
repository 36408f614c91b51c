' Builds the manifold's port, component and orifice lists from the cavities held by objManifoldHI,
' using the AutoCAD drawing of the active document as the source of face constraints. ReadDrawing
' walks each cavity once per footprint and sorts it by cavity type and component type group. Each
' kept item passes through the same steps: populate, read its block reference inside one
' transaction, add QM data, then fill default face constraints. Items left out are named in
' message boxes after the transaction ends. SetDefaultFaceConstraints writes a default derived
' from the first row of DGVCavityInfo.
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports VESTManifoldObject
Imports HyDrawCAD_ManifoldInterface
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_CommonFunction
Imports RenneRo

Partial Public Class CavityBrowser
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Rebuilds hydSysComp, hydSysPort and hydSysOrifice from scratch on every call, so earlier
    ''' results are discarded. After the loop it reports excluded items in message boxes, and it
    ''' does so even when the loop was aborted by an exception.
    ''' </summary>
    Private Sub ReadDrawing()
        Dim blkRef As BlockReference
        Dim obj As Cavity
        Dim intSRCount As Integer
        Dim intCount As Integer
        Dim intBlockCount As Integer
        Dim CollComponentIDs As New Collection
        ' acDoc is shared class state; the transaction below and GetEntityFromHandle work against
        ' this active document's database.
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim blnSRFound As Boolean = False
        Dim blnPortFound As Boolean = False
        Dim intSRId As Integer = 0
        Dim intPortId As Integer = 0
        Dim strcomponentName As String = String.Empty
        Dim strPortName As String = String.Empty
        Dim collCompNameLo As New Collection
        Dim collPortNameLo As New Collection
        Dim strPortNameAll As String
        Dim strCompNameAll As String
        Dim intIDCount As Integer = 0
        hydSysComp = New HyDrawSystem.Components
        hydSysPort = New HyDrawSystem.Ports
        hydSysOrifice = New HyDrawSystem.Components
        ' VB array bounds are inclusive, so with 4 cavities these arrays hold indices 0 to 4, one
        ' more than the cavity count. The name counters start at 0 and rise at most once per
        ' cavity, so they stay in range.
        Dim SRNames(objManifoldHI.NumberOfCavities) As String
        Dim SRNamesForPorts(objManifoldHI.NumberOfCavities) As String
        Dim FootPrintIDColl As New Collection
        Dim tr As Transaction
        ' The transaction stays open for the whole loop so every GetEntityFromHandle call can read
        ' block references through it. It is committed on success, aborted on any exception and
        ' always disposed in Finally.
        tr = acDoc.Database.TransactionManager.StartTransaction
        Try
            Dim cvtype As String
            Dim comptype As String
            ' Cavities are read 1-based from objManifoldHI.
            For intCount = 1 To objManifoldHI.NumberOfCavities
                obj = objManifoldHI.GetCavity(intCount)

                ' DH cavities get through only when they are marked as the footprint and their
                ' CavityID matches FootPrintID, ignoring case. All other cavity types always reach
                ' the footprint check.
                If obj.CavityType.ToUpperInvariant = "DH" And Not obj.IsFootPrint Then

                ElseIf obj.CavityType.ToUpperInvariant = "DH" And obj.CavityID.ToUpperInvariant <> obj.FootPrintID.ToUpperInvariant Then

                Else

                    ' Only the first cavity seen for a FootPrintID is processed. With cavities A,
                    ' B and C sharing footprint F in that order, only A is turned into a port or
                    ' component.
                    If Not FootPrintIDColl.Contains(obj.FootPrintID) Then
                        Dim noOfPorts As Integer = 0
                        If obj.CavityType.ToUpperInvariant = "DH" Then

                        End If

                        ' Named ports are populated, and their block reference is fetched by
                        ' Symbol.ShapeID so face constraints can be read from it. Defaults are
                        ' applied last, because SetDefaultFaceConstraints only writes when
                        ' FaceConstraints is still empty after AddFaceConstraints.
                        If obj.CavityType.ToUpperInvariant = "PORT" Or noOfPorts = 1 Then
                            Dim Port As New HyDrawSystem.Port
                            If obj.CavityName IsNot Nothing Or Not obj.CavityName = "" Then
                                PopulatePortDataInHydPort(obj, Port)
                                blkRef = GetEntityFromHandle(tr, Port.Symbol.ShapeID)
                                AddFaceConstraints(blkRef, Port.InternalProperties)
                                SetQMDataFromSymbol(Port)
                                SetDefaultFaceConstraints(Port.InternalProperties)
                                Port.InternalProperties.Item("NoOfPorts").Value = 1
                                hydSysPort.Add(Port)
                            Else
                                ' A port that fails the name test is not added to hydSysPort. It
                                ' is only collected for the later warning. For two such ports with
                                ' item IDs P1 and P2, strPortName becomes "P1,P2" and intSRId
                                ' becomes 2.
                                PopulatePortDataInHydPort(obj, Port)
                                SRNamesForPorts(intSRId) = Port.Symbol.ItemID.Value
                                blnPortFound = True
                                If strPortName = String.Empty Then
                                    strPortName = SRNamesForPorts(intSRId)
                                Else
                                    strPortName = strPortName & "," & SRNamesForPorts(intSRId)
                                End If
                                intSRId = intSRId + 1
                            End If
                            Port = Nothing
                        ElseIf obj.CavityType.ToUpperInvariant = "CV" Or obj.CavityType.ToUpperInvariant = "DH" Then
                            Dim free2 As String = String.Empty
                            Dim cmpData As ComponentData
                            ' Free2 is set to "" when missing, so the ToUpperInvariant comparison
                            ' below cannot fail on Nothing.
                            free2 = obj.ComponentProperties.Free2
                            If free2 Is Nothing Then
                                free2 = ""
                            End If
                            cmpData = New ComponentData
                            ' If Free2 reads "ORIFICE" (any case) and maps to no group, the lookup
                            ' is retried with "Orifice Plug".
                            comptype = cmpData.GetComponentTypeGroupInternalName(free2)
                            If comptype.Trim = "" And free2.ToUpperInvariant = "ORIFICE" Then
                                comptype = cmpData.GetComponentTypeGroupInternalName("Orifice Plug")
                            End If
                            cmpData.Dispose()
                            cmpData = Nothing
                            ' Orifice components go to hydSysOrifice instead of hydSysComp. An
                            ' orifice that fails the name test is neither added nor reported.
                            If comptype.ToUpperInvariant = "ORIFICE" Then
                                If obj.CavityName IsNot Nothing Or Not obj.CavityName = "" Then
                                    Dim Component As New HyDrawSystem.Component
                                    PopulateComponentDataInHydComponent(obj, Component)
                                    blkRef = GetEntityFromHandle(tr, Component.Symbol.ShapeID)
                                    AddFaceConstraints(blkRef, Component.InternalProperties)
                                    SetQMDataFromSymbol(Component)
                                    SetDefaultFaceConstraints(Component.InternalProperties)
                                    hydSysOrifice.Add(Component)
                                    Component = Nothing
                                End If
                            Else
                                ' Other CV and DH components follow the same populate, block, QM
                                ' data and default-constraint steps as ports. NoOfPorts is
                                ' overwritten only when more than one port is counted.
                                Dim Component As New HyDrawSystem.Component
                                If obj.CavityName IsNot Nothing Or Not obj.CavityName = "" Then
                                    PopulateComponentDataInHydComponent(obj, Component)
                                    blkRef = GetEntityFromHandle(tr, Component.Symbol.ShapeID)
                                    AddFaceConstraints(blkRef, Component.InternalProperties)
                                    SetQMDataFromSymbol(Component)
                                    SetDefaultFaceConstraints(Component.InternalProperties)
                                    If noOfPorts > 1 Then
                                        Component.InternalProperties.Item("NoOfPorts").Value = noOfPorts
                                    End If
                                    hydSysComp.Add(Component)
                                Else
                                    ' As with ports, the component is only recorded for the
                                    ' warning. Its item ID is appended to the comma-separated
                                    ' strcomponentName.
                                    PopulateComponentDataInHydComponent(obj, Component)
                                    SRNames(intSRCount) = Component.Symbol.ItemID.Value
                                    blnSRFound = True
                                    If strcomponentName = String.Empty Then
                                        strcomponentName = SRNames(intSRCount)
                                    Else
                                        strcomponentName = strcomponentName & "," & SRNames(intSRCount)
                                    End If
                                    intSRCount = intSRCount + 1
                                End If
                                Component = Nothing
                            End If
                        End If
                        ' The footprint is marked as used for every cavity that reaches this
                        ' point, even one whose type matched neither branch. Later cavities with
                        ' the same footprint are therefore skipped.
                        FootPrintIDColl.Add(obj.FootPrintID, obj.FootPrintID)
                    End If
                End If

            Next


            tr.Commit()
        Catch ex As System.Exception
            ' Items already added to the hydSys collections before the failure remain in them;
            ' only the drawing transaction is rolled back.
            tr.Abort()
            MsgBox(ex.Message, , msgboxCaption)
        Finally
            tr.Dispose()
        End Try

        ' With exactly one excluded component, its name goes into the message.
        If blnSRFound Then
            If intSRCount = 1 Then
                If strcomponentName.Trim() = String.Empty Then
                    MsgBox(resManager.GetString("ComponentsWithoutCavityFootprintPropertyWillNotBeIncludedInTheManifold"), , msgboxCaption)
                Else
                    MsgBox(resManager.GetString("Component") & " " & strcomponentName & " " & resManager.GetString("DoNotHaveCavityFootprintPropertyAndNotIncludedInTheManifold"), , msgboxCaption)
                End If
            ElseIf intSRCount > 1 Then
                ' With several excluded components, strCompNameAll is cleared right before the
                ' test, so the generic message without names is shown.
                strCompNameAll = ""
                If strCompNameAll.Trim() = String.Empty Then
                    MsgBox(resManager.GetString("ComponentsWithoutCavityFootprintPropertyWillNotBeIncludedInTheManifold"), , msgboxCaption)
                Else
                    MsgBox(resManager.GetString("Component") & " " & strCompNameAll & " " & resManager.GetString("DoNotHaveCavityFootprintPropertySoTheyAreNotIncludedInTheManifold"), , msgboxCaption)
                End If
            End If
        End If

        ' Port warnings follow the same rules as component warnings, keyed on intSRId.
        If blnPortFound Then
            If intSRId = 1 Then
                If strPortName = String.Empty Then
                    MsgBox(resManager.GetString("PortsWithoutCavityFootprintPropertyWillNotBeIncludedInTheManifold"), , msgboxCaption)
                Else
                    MsgBox(resManager.GetString("Port") & " " & strPortName & " " & resManager.GetString("DoNotHaveCavityFootprintPropertyAndNotIncludedInTheManifold"), , msgboxCaption)
                End If
            ElseIf intSRId > 1 Then
                strPortNameAll = ""
                If strPortNameAll.Trim() = String.Empty Then
                    MsgBox(resManager.GetString("PortsWithoutCavityFootprintPropertyWillNotBeIncludedInTheManifold"), , msgboxCaption)
                Else
                    MsgBox(resManager.GetString("Port") & " " & strPortNameAll & " " & resManager.GetString("DoNotHaveCavityFootprintPropertySoTheyAreNotIncludedInTheManifold"), , msgboxCaption)
                End If
            End If
        End If


        '************* Code to verify ports are connected or not
        If collPortNameLo.Count > 0 Then
            ' Collection indexing is 1-based. A single name gets the singular message.
            Dim strconnectedPorts As String = String.Empty
            If collPortNameLo.Count = 1 Then
                MsgBox(resManager.GetString("Port") & " " & collPortNameLo(1) & " " & resManager.GetString("IsNotConnectedUnconnectedPortWillNotBeIncludedInTheManifold"))
            Else
                ' Names are joined with commas and the localized "And" before the last one. For A,
                ' B and C: i=1 gives "A", i=2 gives "A, B", and i=3 gives "A, B And C".
                For intIDCount = 1 To collPortNameLo.Count
                    If intIDCount = collPortNameLo.Count Then
                        strconnectedPorts = strconnectedPorts & " " & resManager.GetString("And") & " " & collPortNameLo(intIDCount)
                    ElseIf intIDCount > 1 Then
                        strconnectedPorts = strconnectedPorts & ", " & collPortNameLo(intIDCount)
                    Else
                        strconnectedPorts = CStr(collPortNameLo(intIDCount))
                    End If
                Next
                MsgBox(resManager.GetString("Ports") & " " & strconnectedPorts & " " & resManager.GetString("AreNotConnectedUnconnectedPortsWillNotBeIncludedInTheManifold"))
            End If

        End If
        If collCompNameLo.Count > 0 Then
            ' Components use the same joining logic as the port list above.
            Dim strconnectedComponents As String = String.Empty
            If collCompNameLo.Count = 1 Then
                MsgBox(resManager.GetString("Component") & " " & collCompNameLo(1) & " " & resManager.GetString("IsNotConnectedUnconnectedPortWillNotBeIncludedInTheManifold"))
            Else
                For intIDCount = 1 To collCompNameLo.Count
                    If intIDCount = collCompNameLo.Count Then
                        strconnectedComponents = strconnectedComponents & " " & resManager.GetString("And") & " " & collCompNameLo(intIDCount)
                    ElseIf intIDCount > 1 Then
                        strconnectedComponents = strconnectedComponents & ", " & collCompNameLo(intIDCount)
                    Else
                        strconnectedComponents = CStr(collCompNameLo(intIDCount))
                    End If
                Next
                MsgBox(resManager.GetString("Component") & " " & strconnectedComponents & " " & resManager.GetString("AreNotConnectedUnconnectedComponentsWillNotBeIncludedInTheManifold"))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Fills FaceConstraints only when it is empty and the cavity grid has at least one row;
    ''' otherwise the value is left unchanged. Because the object is passed ByRef, the caller's
    ''' InternalProps is the one updated.
    ''' </summary>
    Private Function SetDefaultFaceConstraints(ByRef intProperty As HyDrawSystem.InternalProps) As Boolean
        Dim prefferedFacesIndex As Integer
        If intProperty.Item("FaceConstraints").Value = String.Empty Then
            If DGVCavityInfo.RowCount > 0 Then
                ' The preferred faces text is taken from the third cell (index 2) of the grid's
                ' first row, whichever item is being processed.
                prefferedFacesIndex = GetPreferredFacesIndex(CStr(DGVCavityInfo.Rows(0).Cells(2).Value))
                ' The value is stored as text. A preferred-faces index of 5 gives "58".
                intProperty.Item("FaceConstraints").Value = CStr(63 - prefferedFacesIndex)
            End If
        End If

    End Function

End Class
