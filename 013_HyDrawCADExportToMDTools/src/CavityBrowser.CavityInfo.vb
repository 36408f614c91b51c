' Fills the cavity browser's grids for one cavity: linked CAD files for the cavity and its
' accessories, and per-port net details such as flow, connection type and net name. For a
' footprint cavity the port grid can also list every other cavity in objManifoldHI that shares its
' FootPrintID, with AddPortInfoForFPCavityHI building those rows. The face helpers convert between
' face bit values (1, 2, 4, 8, 16, 32, with 63 meaning all) and upper-cased names read from
' resManager. Stamping lookups read EmbossTextCollHI by lower-cased cavity ID and fall back to the
' component ID.
Imports VESTManifoldObject
Imports RenneRo

Partial Public Class CavityBrowser
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Clears DGVCADFiles and adds one row per linked file: the cavity's own files first, then each
    ''' accessory's ModelData files in collection order. A Nothing cavity leaves the grid as it was.
    ''' </summary>
    Private Sub PopulateLinkedCADFiles(ByVal oCavity As Cavity)

        If Not (oCavity Is Nothing) Then

            DGVCADFiles.Rows.Clear()
            Dim objMFGShtar As New Collection
            Dim objAddcol As New Collection
            ' One two-element row buffer, reused for every row: file name in the first cell,
            ' description in the second.
            Dim ValveAry(1) As Object
            Dim linkCADFiles As Cavity.Documents

            With oCavity.ComponentProperties
                If Not .LinkedCADFiles Is Nothing Then
                    For Each linkCADFiles In oCavity.ComponentProperties.LinkedCADFiles
                        ValveAry(0) = linkCADFiles.FileName
                        ValveAry(1) = linkCADFiles.Description

                        DGVCADFiles.Rows.Add(ValveAry)
                    Next
                End If

                'Accessory
                If Not .Accessories Is Nothing Then
                    Dim accessories As Cavity.Accessory

                    For Each accessories In oCavity.ComponentProperties.Accessories
                        With accessories
                            ' Accessories without linked files add no rows, so the grid may hold
                            ' only the cavity's own files or be empty.
                            If Not .ModelData.LinkedCADFiles Is Nothing Then
                            For Each linkCADFiles In .ModelData.LinkedCADFiles
                                ValveAry(0) = linkCADFiles.FileName
                                ValveAry(1) = linkCADFiles.Description

                                DGVCADFiles.Rows.Add(ValveAry)
                            Next
                            End If
                        End With
                    Next
                End If
            End With

        End If

    End Sub

    ''' <summary>
    ''' Clears the grid and fills it one of two ways. For a footprint cavity with ShowForAllFPCavity
    ''' set, it adds rows for the cavity itself, then for every other cavity sharing its
    ''' FootPrintID. Otherwise it adds rows for this cavity only, with the layout chosen by
    ''' CavityType.
    ''' </summary>
    Private Sub PopulateNetInfoHI(ByVal oCavity As Cavity, ByVal ShowForAllFPCavity As Boolean)

        If Not (oCavity Is Nothing) Then
            dataGridNetInfoHI.Rows.Clear()

            ' The four cells are port label, flow (blank when zero), trimmed connection type
            ' (blank when Nothing) and net name.
            Dim CaviAry(3) As Object
            Dim lCtr As Integer
            Dim objC As Cavity

            If oCavity.IsFootPrint And ShowForAllFPCavity Then
                AddPortInfoForFPCavityHI(oCavity, dataGridNetInfoHI)
                ' Cavities are read by a 1-based index up to NumberOfCavities. The CavityID test
                ' skips the selected cavity, which the previous line already added.
                For lCtr = 1 To objManifoldHI.NumberOfCavities
                    objC = objManifoldHI.GetCavity(lCtr)

                    If objC.FootPrintID = oCavity.FootPrintID And objC.CavityID <> oCavity.CavityID Then
                        AddPortInfoForFPCavityHI(objC, dataGridNetInfoHI)
                    End If
                    objC = Nothing
                Next
            Else
                ' Lower-casing both sides makes the type test case-insensitive. Port and DH
                ' cavities have one row, for port 1, labelled with the number 1.
                If oCavity.CavityType.ToLowerInvariant() = "Port".ToLowerInvariant() Or oCavity.CavityType.ToLowerInvariant() = "DH".ToLowerInvariant() Then
                    CaviAry(0) = 1
                    ' IIf evaluates both branches, so GetPortFlow(1) is called even when the
                    ' result is blank.
                    CaviAry(1) = IIf(oCavity.GetPortFlow(1) = 0, "", oCavity.GetPortFlow(1))
                    CaviAry(2) = IIf(oCavity.GetPortConnectionType(1) Is Nothing, "", Trim(oCavity.GetPortConnectionType(1)))
                    CaviAry(3) = oCavity.GetPortNetName(1)
                    dataGridNetInfoHI.Rows.Add(CaviAry)
                ElseIf oCavity.CavityType.ToLowerInvariant() = "CV".ToLowerInvariant() Then
                    ' A CV whose ComponentID contains "&" gets exactly two rows, labelled with
                    ' PortApplicationName plus "-1" and "-2", whether or not those ports have
                    ' nets.
                    If oCavity.ComponentID.Contains("&") Then
                        For lCtr = 1 To 2
                            CaviAry(0) = oCavity.PortApplicationName & "-" & lCtr
                            CaviAry(1) = IIf(oCavity.GetPortFlow(lCtr) = 0, "", oCavity.GetPortFlow(lCtr))
                            CaviAry(2) = IIf(oCavity.GetPortConnectionType(lCtr) Is Nothing, "", Trim(oCavity.GetPortConnectionType(lCtr)))
                            CaviAry(3) = oCavity.GetPortNetName(lCtr)
                            dataGridNetInfoHI.Rows.Add(CaviAry)
                        Next
                    Else
                        Dim sNetName As String

                        ' Other CV cavities check ports 1 to 6 and add rows only for nonblank net
                        ' names. For example, nets on ports 2 and 5 give two rows labelled 2 and
                        ' 5. Cavity types not named here leave the grid empty.
                        For lCtr = 1 To 6
                            sNetName = oCavity.GetPortNetName(lCtr)
                            If sNetName.Trim() <> "" Then
                                CaviAry(0) = lCtr
                                CaviAry(1) = IIf(oCavity.GetPortFlow(lCtr) = 0, "", oCavity.GetPortFlow(lCtr))
                                CaviAry(2) = IIf(oCavity.GetPortConnectionType(lCtr) Is Nothing, "", Trim(oCavity.GetPortConnectionType(lCtr)))
                                CaviAry(3) = oCavity.GetPortNetName(lCtr)

                                dataGridNetInfoHI.Rows.Add(CaviAry)
                            End If
                        Next
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends rows for one cavity to targetDataGrid without clearing it, so PopulateNetInfoHI can
    ''' collect several footprint cavities in one grid. Unlike the single-cavity path, the Port/DH
    ''' row is labelled with PortApplicationName, and every CV gets two rows regardless of its
    ''' ComponentID. Other types add nothing.
    ''' </summary>
    Private Sub AddPortInfoForFPCavityHI(ByVal oCavity As Cavity, ByRef targetDataGrid As System.Windows.Forms.DataGridView)
        Dim CaviAry(3) As Object
        Dim lCtr As Integer

        If oCavity.CavityType.ToLowerInvariant() = "Port".ToLowerInvariant() Or oCavity.CavityType.ToLowerInvariant() = "DH".ToLowerInvariant() Then
            CaviAry(0) = oCavity.PortApplicationName
            CaviAry(1) = IIf(oCavity.GetPortFlow(1) = 0, "", oCavity.GetPortFlow(1))
            CaviAry(2) = IIf(oCavity.GetPortConnectionType(1) Is Nothing, "", Trim(oCavity.GetPortConnectionType(1)))
            CaviAry(3) = oCavity.GetPortNetName(1)
            targetDataGrid.Rows.Add(CaviAry)
        ElseIf oCavity.CavityType.ToLowerInvariant() = "CV".ToLowerInvariant() Then
            For lCtr = 1 To 2
                CaviAry(0) = oCavity.PortApplicationName & "-" & lCtr
                CaviAry(1) = IIf(oCavity.GetPortFlow(lCtr) = 0, "", oCavity.GetPortFlow(lCtr))
                CaviAry(2) = IIf(oCavity.GetPortConnectionType(lCtr) Is Nothing, "", Trim(oCavity.GetPortConnectionType(lCtr)))
                CaviAry(3) = oCavity.GetPortNetName(lCtr)
                targetDataGrid.Rows.Add(CaviAry)
            Next
        End If

        CaviAry = Nothing
    End Sub

    ''' <summary>
    ''' Maps a single face bit to its upper-cased resource name, for example 4 to the "Bottom"
    ''' string. Any other value, including a combination such as 3 or the all-faces value 63,
    ''' returns the "All" string.
    ''' </summary>
    Private Function PreferredFacesHI(ByVal intFaces As Integer) As String

        If intFaces = 32 Then
            Return resManager.GetString("BackMDTools").ToUpperInvariant
        ElseIf intFaces = 16 Then
            Return resManager.GetString("RightMDTools").ToUpperInvariant
        ElseIf intFaces = 8 Then
            Return resManager.GetString("LeftMDTools").ToUpperInvariant
        ElseIf intFaces = 4 Then
            Return resManager.GetString("Bottom").ToUpperInvariant
        ElseIf intFaces = 2 Then
            Return resManager.GetString("Front").ToUpperInvariant
        ElseIf intFaces = 1 Then
            Return resManager.GetString("Top").ToUpperInvariant
        Else
            Return resManager.GetString("All").ToUpperInvariant
        End If

    End Function

    ''' <summary>
    ''' Reverse of PreferredFacesHI for a single name, compared without regard to case. Unmatched
    ''' text, including the "All" string, gives 63, the sum 1+2+4+8+16+32 of all six bits. The
    ''' initial 2 is always overwritten.
    ''' </summary>
    Private Function GetPreferredFacesIndex(ByVal Faces As String) As Integer
        Dim iFaces As Integer = 2

        If Faces.ToUpperInvariant() = resManager.GetString("BackMDTools").ToUpperInvariant Then
            iFaces = 32
        ElseIf Faces.ToUpperInvariant() = resManager.GetString("RightMDTools").ToUpperInvariant Then
            iFaces = 16
        ElseIf Faces.ToUpperInvariant() = resManager.GetString("LeftMDTools").ToUpperInvariant Then
            iFaces = 8
        ElseIf Faces.ToUpperInvariant() = resManager.GetString("Bottom").ToUpperInvariant Then
            iFaces = 4
        ElseIf Faces.ToUpperInvariant() = resManager.GetString("Front").ToUpperInvariant Then
            iFaces = 2
        ElseIf Faces.ToUpperInvariant() = resManager.GetString("Top").ToUpperInvariant Then
            iFaces = 1
        Else
            iFaces = 63
        End If

        Return iFaces

    End Function

    ''' <summary>
    ''' Splits a comma-separated list and adds each face's bit. For example, "Top,Front" gives 1+2 =
    ''' 3. Entries are not trimmed, so each must match the resource text exactly apart from case.
    ''' Any entry that matches nothing adds 63.
    ''' </summary>
    Private Function GetNewPreferredFacesIndex(ByVal Faces As String) As Integer
        Dim iFaces As Integer = 0
        Dim Offsets() As String = Faces.Split(","c)

        If Offsets.Length > 0 Then
            For iCount As Integer = 0 To Offsets.Length - 1
                If Offsets(iCount).ToUpperInvariant() = resManager.GetString("BackMDTools").ToUpperInvariant Then
                    iFaces += 32
                ElseIf Offsets(iCount).ToUpperInvariant() = resManager.GetString("RightMDTools").ToUpperInvariant Then
                    iFaces += 16
                ElseIf Offsets(iCount).ToUpperInvariant() = resManager.GetString("LeftMDTools").ToUpperInvariant Then
                    iFaces += 8
                ElseIf Offsets(iCount).ToUpperInvariant() = resManager.GetString("Bottom").ToUpperInvariant Then
                    iFaces += 4
                ElseIf Offsets(iCount).ToUpperInvariant() = resManager.GetString("Front").ToUpperInvariant Then
                    iFaces += 2
                ElseIf Offsets(iCount).ToUpperInvariant() = resManager.GetString("Top").ToUpperInvariant Then
                    iFaces += 1
                Else
                    iFaces += 63
                End If
            Next
        Else
            If Faces.ToUpperInvariant() = resManager.GetString("BackMDTools").ToUpperInvariant Then
                iFaces = 32
            ElseIf Faces.ToUpperInvariant() = resManager.GetString("RightMDTools").ToUpperInvariant Then
                iFaces = 16
            ElseIf Faces.ToUpperInvariant() = resManager.GetString("LeftMDTools").ToUpperInvariant Then
                iFaces = 8
            ElseIf Faces.ToUpperInvariant() = resManager.GetString("Bottom").ToUpperInvariant Then
                iFaces = 4
            ElseIf Faces.ToUpperInvariant() = resManager.GetString("Front").ToUpperInvariant Then
                iFaces = 2
            ElseIf Faces.ToUpperInvariant() = resManager.GetString("Top").ToUpperInvariant Then
                iFaces = 1
            Else
                iFaces = 63
            End If
        End If

        Return iFaces

    End Function

    ''' <summary>
    ''' Looks up the EmbossText stored under the lower-cased CavityID. A missing key or a failed
    ''' cast is swallowed, and the function returns Nothing, so callers must test for Nothing.
    ''' </summary>
    Private Function GetAttachedStampingObjHI(ByVal oCavity As Cavity) As EmbossText

        If oCavity.IsFootPrint Then
            Dim objST As EmbossText

            Try
                objST = CType(EmbossTextCollHI(oCavity.CavityID.ToLowerInvariant()), EmbossText)
            Catch ex As Exception

            End Try

            If objST Is Nothing Then
                Try
                    objST = CType(EmbossTextCollHI(oCavity.CavityID.ToLowerInvariant()), EmbossText)
                Catch ex As Exception

                End Try
            End If

            Return objST
        Else
            Try
                Return CType(EmbossTextCollHI(oCavity.CavityID.ToLowerInvariant()), EmbossText)
            Catch ex As Exception

            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the stamping text when one is attached, otherwise the cavity's ComponentID, so
    ''' callers always get a label.
    ''' </summary>
    Private Function GetAttachedStampingAsTextHI(ByVal oCavity As Cavity) As String

        Dim objST As EmbossText = GetAttachedStampingObjHI(oCavity)

        If objST Is Nothing Then
            Return oCavity.ComponentID
        Else
            Return objST.Text
        End If

    End Function

    ''' <summary>
    ''' Outside cavity-browser mode, copies the node's image key to its selected-image key before
    ''' selection, so the selected node keeps its normal icon. Any exception is ignored, so
    ''' selection is never cancelled here.
    ''' </summary>
    Private Sub ManifoldBrowserHI_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles ManifoldBrowserHI.BeforeSelect
        Try
            If Not IsCavityBrowserHI Then
                e.Node.SelectedImageKey = e.Node.ImageKey
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
