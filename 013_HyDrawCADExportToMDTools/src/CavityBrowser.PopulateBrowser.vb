' Loads a manifold XML file chosen by the user, rebuilds the tree browser of components and
' external ports from its cavities, and fills the cavity, net and emboss-text details for the
' AutoCAD drawing. The browse handler creates a new Manifold, reads the file and then calls the
' populate routine followed by the highlight pass. The populate routine must rebuild both parent
' nodes after clearing the tree, because the ComponentsNodeHI and ExternalPortsNodeHI fields are
' shared with the other routines. Each cavity node's Tag holds its 1-based cavity index, which the
' selection handler passes back to GetCavity.
#Region "Imports"

Imports VESTManifoldObject
Imports Autodesk.AutoCAD.Windows
Imports HyDrawSystem
Imports Autodesk.AutoCAD.Geometry
Imports VESTDatabaseutility
Imports System.Runtime.InteropServices
Imports AcApplication = Autodesk.AutoCAD.ApplicationServices.Core.Application
#End Region

Partial Public Class CavityBrowser
    Inherits System.Windows.Forms.UserControl

#Region "Public Methods"

    ''' <summary>
    ''' Gives the shared MountingHole a placeholder "BH" cavity (empty GUID id, diameter and depth
    ''' 1, angle 59) only when it has holes, then makes it the manifold's only mounting-hole set.
    ''' </summary>
    Private Sub addcavityToMountingHole()
        Dim cavity1 As Cavity
        If MountingHole.NoOfHoles > 0 Then
            cavity1 = New Cavity
            cavity1.CavityID = Guid.Empty.ToString
            cavity1.CavityName = "BH"
            cavity1.Circle0Dia = 1
            cavity1.Circle0Depth = 1
            cavity1.Circle0Angle = 59
            cavity1.CavityType = "BH"
            MountingHole.CCavity = cavity1
            cavity1 = Nothing
        End If

        ' Both branches add MountingHole; existing holes are removed first only when there are
        ' some, so the manifold never ends up with two sets.
        If objManifoldHI.NoOfMountingHoles >= 1 Then
            objManifoldHI.RemoveAllMountingHoles()
            objManifoldHI.AddMountingHoles(MountingHole)
        Else
            objManifoldHI.AddMountingHoles(MountingHole)
        End If
    End Sub
    ''' <summary>
    ''' Fills the material combo from the MD Tools material library when it is available, and
    ''' otherwise falls back to a fixed list.
    ''' </summary>
    Private Sub PopulateMaterial()

        BlankSizeComb.Items.Clear()
        If IsMDToolsLibAvail Then
            Dim MatLib As MaterialLibrary = Nothing

            Try
                ' A one-element array is passed to GetMaterialList; each element it holds
                ' afterwards becomes one combo item.
                Dim sMaterials(0) As String
                MatLib = New MaterialLibrary(MDToolsLibraryPath, _
                                             objManifoldHI.LengthUnit, _
                                             UseMDToolsSQLDB, _
                                             UseSQlParam)

                MatLib.GetMaterialList(sMaterials)
                For i As Integer = 0 To sMaterials.Length - 1
                    BlankSizeComb.Items.Add(sMaterials(i))
                Next

            Catch ex As Exception
            Finally
                ' The connection is closed in Finally so it is released whether or not reading the
                ' list failed.
                If Not MatLib Is Nothing Then
                    MatLib.CloseConn()
                    MatLib = Nothing
                End If
            End Try
        End If
        If BlankSizeComb.Items.Count = 0 Then
            BlankSizeComb.Items.Add("{None}")
            BlankSizeComb.Items.Add("Aluminum")
            BlankSizeComb.Items.Add("Ductile iron")
            BlankSizeComb.Items.Add("Steel")
            BlankSizeComb.Text = "{None}"
        End If


        ' Selects the first item in every case: the first library material, or "{None}" for the
        ' fallback list.
        BlankSizeComb.Text = BlankSizeComb.Items(0)

    End Sub

    ''' <summary>
    ''' Reads the chosen manifold file and, on success, shows the tab controls and rebuilds the
    ''' browser; a failed read only shows a message.
    ''' </summary>
    Private Sub btnBrowseHI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseHI.Click
        If strLibraryPath = "" Or strDesignUnit = "" Then
        End If

        ' Everything below runs only when the dialog returns OK; a cancelled dialog leaves the
        ' current manifold loaded.
        If FileBrowser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Try
                objManifoldHI = Nothing
                btnBrowseHI.Enabled = False
                Me.UseWaitCursor = True
                Me.Focus()
                Cursor.Current = Cursors.WaitCursor
                btnBrowseHI.Enabled = False

                txtSchematicNameHI.Text = FileBrowser.FileName


                ' Creates or rebinds the two parent nodes before the file is read, so the tree has
                ' its roots even if the read fails.
                PopulateParentNodesHI()

                lblCavityBrowserHI.Text = "Cavity Browser"
                panelMenuControl2.Width = lblCavityBrowserHI.Width + Picture2.Width * 2

                objManifoldHI = New Manifold()
                ' ReadFromXML returns False for a file it cannot read; the new Manifold object
                ' stays assigned in that case.
                If objManifoldHI.ReadFromXML(FileBrowser.FileName) Then

                    ShowHideHyDrawSTabControls(True)
                    showCavityInfoControlHI()
                    PopulateCavityBrowserAndFormHI()
                    ' Must follow the populate call, since it colours the nodes that call has just
                    ' created.
                    UpdateBrowserforInsertedCavityHI()

                Else
                    MsgBox("Invalid File.", _
                           MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, _
                           "HyDraw")
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, _
                       "HyDraw")
            Finally
                ' Re-enables the control here as well, because the populate routine disables it
                ' and an exception could leave it disabled.
                Me.Enabled = True
                btnBrowseHI.Enabled = True
                Me.UseWaitCursor = False
                Cursor.Current = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub UserControl_Terminate()
    End Sub

    ''' <summary>
    ''' Returns byte Num (1 = lowest) of a 24-bit colour value. Example: RGBVal &amp;H123456, Num 2
    ''' gives 1193046 \ 256 = &amp;H1234, And 255 = &amp;H34 (52).
    ''' </summary>
    Private Function GetRGB(ByRef RGBVal As Integer, ByRef Num As Short) As Integer
        If Num > 0 And Num < 4 And RGBVal > -1 And RGBVal < &H1000000 Then
            Return CInt((RGBVal \ (256 ^ (Num - 1))) And 255)
        Else
            ' Values at or above &H1000000 have &H1000000 subtracted repeatedly until they fall in
            ' range.
            Return GetRGB(RGBVal - &H1000000, Num)

        End If
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Shows or hides the manifold, component/port and mounting-hole groups and their panels
    ''' together.
    ''' </summary>
    Private Sub ShowHideHyDrawSTabControls(ByVal Value As Boolean)
        cGroupManifoldHI.Visible = Value
        cGroupCompPortHI.Visible = Value
        Panel5.Visible = Value
        Panel6.Visible = Value
        Panel4.Visible = Value
        cGroupMHHI.Visible = Value
    End Sub

    ''' <summary>
    ''' Makes ComponentsNodeHI and ExternalPortsNodeHI point at nodes in the current tree, creating
    ''' each root node by key if the tree lacks it; it is called again after every Nodes.Clear.
    ''' </summary>
    Private Sub PopulateParentNodesHI()
        If ManifoldBrowserHI.Nodes("nodeComponents") Is Nothing Then
            ' The node text is the localised resource string padded with spaces, and it uses the
            ' bold label's font.
            ComponentsNodeHI = ManifoldBrowserHI.Nodes.Add("nodeComponents", _
                                                          resManager.GetString("Components") + _
                                                          "           ", _
                                                          "Tree", _
                                                          "Tree")
            ComponentsNodeHI.NodeFont = lblBold.Font
            ComponentsNodeHI.EnsureVisible()
        Else
            ComponentsNodeHI = ManifoldBrowserHI.Nodes("nodeComponents")
        End If

        If ManifoldBrowserHI.Nodes("nodeExternalPorts") Is Nothing Then
            ExternalPortsNodeHI = ManifoldBrowserHI.Nodes.Add("nodeExternalPorts", _
                                                              resManager.GetString("Ports") + _
                                                              "           ", _
                                                              "Tree", _
                                                              "Tree")
            ExternalPortsNodeHI.NodeFont = lblBold.Font
            ExternalPortsNodeHI.EnsureVisible()
        Else
            ExternalPortsNodeHI = ManifoldBrowserHI.Nodes("nodeExternalPorts")
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the browser tree and the emboss-text collection from objManifoldHI, and refreshes
    ''' each cavity's face preference. With UpdateBrowserOnly True, the unit box and mounting-hole
    ''' controls are left untouched.
    ''' </summary>
    Private Sub PopulateCavityBrowserAndFormHI(Optional ByVal UpdateBrowserOnly As Boolean = False)
        Try
            Dim objCavity As Cavity
            Dim objTopFootPrintCavity As Cavity
            Dim objFootPrintNode, CavityNode As TreeNode
            Dim cavityNumber As Integer
            Dim chamfer As Double

            If objManifoldHI Is Nothing Then
                Return
            End If

            ' Disabled while rebuilding; the Finally block always re-enables the control and marks
            ' the browser as populated, even after an error.
            Me.Enabled = False

            If Not UpdateBrowserOnly Then
                ' Any unit other than INCH, in any case, is shown as MM.
                If objManifoldHI.LengthUnit.ToUpperInvariant = "INCH" Then
                    txtUnitHI.Text = objManifoldHI.LengthUnit
                Else
                    txtUnitHI.Text = "MM"
                End If
                lblManifoldUnitHI.Enabled = IIf(txtUnitHI.Text.Trim = String.Empty, False, True)
            End If
            ' BeginUpdate suppresses redrawing until EndUpdate in Finally; clearing the nodes
            ' discards the old roots, so PopulateParentNodesHI must rebind the fields.
            ManifoldBrowserHI.BeginUpdate()
            ManifoldBrowserHI.Nodes.Clear()
            ManifoldBrowserHI.ShowRootLines = False

            PopulateParentNodesHI()
            ComponentsNodeHI.Nodes.Clear()
            ExternalPortsNodeHI.Nodes.Clear()
            ' Cavities are indexed from 1, and each node's Tag stores that index for the selection
            ' handler.
            For cavityNumber = 1 To objManifoldHI.NumberOfCavities
                Dim noOfConnectionPort As Short
                noOfConnectionPort = 0
                objCavity = objManifoldHI.GetCavity(cavityNumber)

                If objCavity.CavityType = "DH" AndAlso Not objCavity.IsFootPrint Then
                    noOfConnectionPort += 1 ' increment counter for getting the number of connect ports for global connection port
                End If
                If objCavity.IsFootPrint Then

                    ' Only the footprint head, whose CavityID equals its FootPrintID, creates a
                    ' node; the other footprint members are skipped here and are added under the
                    ' head by the inner loop.
                    If objCavity.CavityID = objCavity.FootPrintID Then
                        ' Check to see if this is footprint, we create component node
                        objFootPrintNode = ComponentsNodeHI.Nodes.Add(objCavity.ComponentID)

                        With objFootPrintNode
                            .Text = objCavity.ComponentID
                            .Name = objCavity.CavityID
                            .EnsureVisible()
                            .ImageKey = "Footprint"
                            .SelectedImageKey = "Footprint"
                            .Tag = cavityNumber
                        End With
                        ' Find all the child cavities which is components and add them to the tree
                        For i As Integer = 1 To objManifoldHI.NumberOfCavities
                            objTopFootPrintCavity = objManifoldHI.GetCavity(i)

                            ' The head itself matches too, because its FootPrintID equals its own
                            ' CavityID, so it also appears as a child cavity node.
                            If objTopFootPrintCavity.FootPrintID = objCavity.CavityID Then
                                CavityNode = objFootPrintNode.Nodes.Add(objTopFootPrintCavity.PortApplicationName)


                                If objTopFootPrintCavity.CavityType = "DH" Then
                                    noOfConnectionPort += 1 ' increment counter for getting the number of connect ports for global connection port
                                End If


                                With CavityNode
                                    .Text = objTopFootPrintCavity.PortApplicationName
                                    .Name = objTopFootPrintCavity.CavityID
                                    .ImageKey = "Cavity"
                                    .SelectedImageKey = "Cavity"
                                    .ForeColor = objFootPrintNode.ForeColor
                                    .Collapse()
                                    .Tag = i
                                    .EnsureVisible()
                                End With
                            End If
                        Next
                        ' now we have added all the child cavities, in the tree we need to check whether the 
                        ' component has only 1 connection port ( global connection port) 
                        ' if it has then move this node to the external ports 
                        If objCavity.CavityType <> "CV" Then
                            If noOfConnectionPort = 1 Then
                                ComponentsNodeHI.Nodes.Remove(objFootPrintNode)
                                ExternalPortsNodeHI.Nodes.Add(objFootPrintNode)
                            End If
                        End If

                        ' Collapse child cavities of the component

                        objFootPrintNode.Collapse()
                    End If
                Else
                    ' add cavities which are not associated with footprint 
                    If objCavity.CavityType.ToLowerInvariant = "Port".ToLowerInvariant _
                     Or objCavity.CavityType.ToLowerInvariant = "DH".ToLowerInvariant Then

                        objFootPrintNode = ExternalPortsNodeHI.Nodes.Add(objCavity.ComponentID)
                    Else
                        objFootPrintNode = ComponentsNodeHI.Nodes.Add(objCavity.ComponentID)
                    End If

                    With objFootPrintNode
                        .Text = objCavity.ComponentID
                        .Name = objCavity.CavityID
                        .EnsureVisible()
                        .ImageKey = "Cavity"
                        .SelectedImageKey = "Cavity"
                        .EnsureVisible()
                        .Tag = cavityNumber
                    End With
                End If
            Next
            ClearCavityInfoGroupHI()
            cGroupCompPortHI.Enabled = True

            If Not EmbossTextCollHI Is Nothing Then
                EmbossTextCollHI.Clear()
                EmbossTextCollHI = Nothing
            End If
            ' The collection is rebuilt on every populate and is keyed by the lowercased attached
            ' cavity id.
            EmbossTextCollHI = New Collection
            ' Default emboss text height: 5 for MM, 0.2 for INCH.
            chamfer = 5
            If txtUnitHI.Text.ToUpperInvariant = "INCH" Then
                chamfer = 0.2
            End If
            ' With no stored emboss text, one text is generated per cavity; otherwise the
            ' manifold's own texts are copied.
            If objManifoldHI.NumberOfEmbossText = 0 Then
                For iCount As Integer = 1 To objManifoldHI.NumberOfCavities
                    Dim objCav As VESTManifoldObject.Cavity = objManifoldHI.GetCavity(iCount)
                    If Not objCav Is Nothing Then
                        If Not EmbossTextCollHI.Contains(objCav.ComponentID) Then
                            Dim objEmbossText As New VESTManifoldObject.EmbossText
                            objEmbossText.Text = GetStampingText(objCav)
                            objEmbossText.AttachedCavityID = objCav.CavityID
                            objEmbossText.Font = "Arial"
                            objEmbossText.Rotation = 0
                            objEmbossText.TextHeight = chamfer

                            If objCav.IsFootPrint Then
                                ' Footprint members attach to the footprint head id, so all
                                ' members of one footprint share a single key.
                                objEmbossText.AttachedCavityID = objCav.FootPrintID
                            End If

                            Try
                                ' Adding an existing key throws; the error is swallowed, so the
                                ' first text for each key is kept and later ones are dropped.
                                EmbossTextCollHI.Add(objEmbossText, objEmbossText.AttachedCavityID.ToLowerInvariant)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Next iCount
            Else
                For iCount As Integer = 1 To objManifoldHI.NumberOfEmbossText
                    Dim objEmbossText As VESTManifoldObject.EmbossText = objManifoldHI.GetEmbossText(iCount)
                    Try
                        EmbossTextCollHI.Add(objEmbossText, objEmbossText.AttachedCavityID.ToLowerInvariant)
                    Catch ex As Exception
                    End Try
                    objEmbossText = Nothing
                Next iCount
            End If

            For i As Integer = 1 To objManifoldHI.NumberOfCavities
                Dim faceCavity As VESTManifoldObject.Cavity
                faceCavity = objManifoldHI.GetCavity(i)
                If Not faceCavity Is Nothing Then
                    ' Overwrites each cavity's FacePreference; the lookup returns the current
                    ' value when no schematic item gives a constraint.
                    faceCavity.FacePreference = GetFacePreferancefromQM(faceCavity)
                End If
            Next

            If Not UpdateBrowserOnly Then
                ' The ElseIf branch is empty; only the zero-hole case changes the radio buttons.
                If objManifoldHI.NoOfMountingHoles = 0 Then
                    NoneRdioBtn.Checked = True
                ElseIf objManifoldHI.NoOfMountingHoles >= 1 Then
                End If
                cGroupMHHI.Enabled = True
                cGroupMHHI.Visible = True

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HyDraw")
        Finally
            ManifoldBrowserHI.EndUpdate()
            ' Sorting happens after EndUpdate, so moved footprint nodes end up in alphabetical
            ' order among the ports.
            ManifoldBrowserHI.Sort()
            ComponentsNodeHI.Expand()
            ExternalPortsNodeHI.Expand()
            ManifoldBrowserHI.Refresh()
            Me.Enabled = True
            IsCavityBrowserHI = True
        End Try
    End Sub

    ''' <summary>
    ''' Finds the StampingText of the schematic item matching the cavity, searching components, then
    ''' ports, then orifices; the first match wins, and the ComponentID is returned if none matches.
    ''' </summary>
    Private Function GetStampingText(ByVal oCav As Cavity) As String
        For i As Integer = 0 To hydSysComp.Count - 1
            ' Footprint cavities match components by symbol ItemID against ComponentID; all other
            ' matches use the item's CavityGUID model data.
            If oCav.IsFootPrint Then
                If oCav.ComponentID = hydSysComp.Item(i).Symbol.ItemID.Value Then
                    Return hydSysComp.Item(i).InternalProperties.Item("StampingText").Value
                End If
            Else
                If oCav.CavityID = hydSysComp.Item(i).ModelData.Item("CavityGUID").Value Then
                    Return hydSysComp.Item(i).InternalProperties.Item("StampingText").Value
                End If
            End If
        Next
        For i As Integer = 0 To hydSysPort.Count - 1
            If oCav.CavityID = hydSysPort.Item(i).ModelData.Item("CavityGUID").Value Then
                Return hydSysPort.Item(i).InternalProperties.Item("StampingText").Value
            End If
        Next
        For i As Integer = 0 To hydSysOrifice.Count - 1
            If oCav.CavityID = hydSysOrifice.Item(i).ModelData.Item("CavityGUID").Value Then
                Return hydSysOrifice.Item(i).InternalProperties.Item("StampingText").Value
            End If
        Next
        Return oCav.ComponentID
    End Function

    ''' <summary>
    ''' Looks up the FaceConstraints of the item whose CavityGUID equals the cavity id, in the same
    ''' list order as GetStampingText; the value is converted to the Integer return type.
    ''' </summary>
    Private Function GetFacePreferancefromQM(ByVal oCav As Cavity) As Integer
        For i As Integer = 0 To hydSysComp.Count - 1
            If oCav.CavityID = hydSysComp.Item(i).ModelData.Item("CavityGUID").Value Then
                ' A match with a blank constraint does not end the search; later items and lists
                ' are still checked.
                If hydSysComp.Item(i).InternalProperties.Item("FaceConstraints").Value.Trim <> "" Then
                    Return hydSysComp.Item(i).InternalProperties.Item("FaceConstraints").Value
                End If
            End If
        Next
        For i As Integer = 0 To hydSysPort.Count - 1
            If oCav.CavityID = hydSysPort.Item(i).ModelData.Item("CavityGUID").Value Then
                If hydSysPort.Item(i).InternalProperties.Item("FaceConstraints").Value.Trim <> "" Then
                    Return hydSysPort.Item(i).InternalProperties.Item("FaceConstraints").Value
                End If
            End If
        Next
        For i As Integer = 0 To hydSysOrifice.Count - 1
            If oCav.CavityID = hydSysOrifice.Item(i).ModelData.Item("CavityGUID").Value Then
                If hydSysOrifice.Item(i).InternalProperties.Item("FaceConstraints").Value.Trim <> "" Then
                    Return hydSysOrifice.Item(i).InternalProperties.Item("FaceConstraints").Value
                End If
            End If
        Next
        ' With no non-blank constraint, the cavity keeps its current preference.
        Return oCav.FacePreference
    End Function

    ''' <summary>
    ''' Shades in light grey the nodes whose text appears in cavityCollHI and resets the others,
    ''' walking up to three levels: roots, their children and grandchildren.
    ''' </summary>
    Private Sub UpdateBrowserforInsertedCavityHI()

        For Each dd As TreeNode In ManifoldBrowserHI.Nodes
            ' The root nodes use the "Tree" image, so this test never matches them.
            If dd.ImageKey = "Cavity" Or dd.ImageKey = "Footprint" Then
                If IsCavityExistsHI(dd.Text, cavityCollHI) Then
                    dd.BackColor = Color.LightGray
                Else
                    dd.BackColor = ComponentsNodeHI.BackColor
                End If
            End If

            If dd.Nodes.Count > 0 Then

                For Each child As TreeNode In dd.Nodes
                    ' VB And binds tighter than Or, so this reads (cavity not under a footprint)
                    ' Or footprint; member cavities under a footprint are never shaded.
                    If child.ImageKey = "Cavity" And child.Parent.ImageKey <> "Footprint" Or child.ImageKey = "Footprint" Then
                        If IsCavityExistsHI(child.Text, cavityCollHI) Then
                            child.BackColor = Color.LightGray
                        Else
                            child.BackColor = ComponentsNodeHI.BackColor
                        End If
                    End If

                    If child.Nodes.Count > 0 Then
                        For Each child2 As TreeNode In child.Nodes
                            If child2.ImageKey = "Cavity" And child2.Parent.ImageKey <> "Footprint" Or child2.ImageKey = "Footprint" Then
                                If IsCavityExistsHI(child2.Text, cavityCollHI) Then
                                    child2.BackColor = Color.LightGray
                                Else
                                    child2.BackColor = ComponentsNodeHI.BackColor
                                End If
                            End If
                        Next
                    End If

                Next
            End If
        Next
        ManifoldBrowserHI.Refresh()


    End Sub

    ''' <summary>
    ''' Returns True when any non-Nothing entry equals cavName after trimming and UCaseN on both
    ''' sides; a Nothing array returns False.
    ''' </summary>
    Private Function IsCavityExistsHI(ByVal cavName As String, ByVal coll As String()) As Boolean
        Dim bValue As Boolean = False
        If Not coll Is Nothing Then

            For i As Integer = LBound(coll) To UBound(coll)
                If Not coll(i) Is Nothing Then
                    If UCaseN(cavName.Trim) = UCaseN(coll(i).Trim) Then
                        bValue = True
                        Exit For
                    End If
                End If
            Next i

        End If
        Return bValue
    End Function
    ''' <summary>
    ''' Empties both info grids and the group caption before new details are shown.
    ''' </summary>
    Private Sub ClearCavityInfoGroupHI()
        DGVCavityInfo.Rows.Clear()
        GroupCavInfoHI.Text = ""
        dataGridNetInfoHI.Rows.Clear()
    End Sub


    ''' <summary>
    ''' Fills the detail panels for the selected node; the node's ImageKey chooses between
    ''' footprint, cavity, connection net or nothing.
    ''' </summary>
    Private Sub ManifoldBrowserHI_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles ManifoldBrowserHI.AfterSelect
        Try
            Dim selectedNode As TreeNode
            Dim resolvedCavity As Cavity
            Dim curCavity As Cavity = Nothing

            ' acDoc is refreshed on each selection; HighLightUnhighlightNet uses it to redraw the
            ' editor.
            acDoc = AcApplication.DocumentManager.MdiActiveDocument

            selectedNode = CType(e, TreeViewEventArgs).Node

            If selectedNode Is Nothing = False Then

                If UpdateReuiredforNewCavityHI Then
                    UpdateReuiredforNewCavityHI = False
                End If
                ClearCavityInfoGroupHI()

                If selectedNode.ImageKey.ToLowerInvariant = "Footprint".ToLowerInvariant Then

                    GroupCavInfoHI.Enabled = True
                    showCavityInfoControlHI()
                    ' The Tag holds the 1-based cavity index set when the tree was built.
                    curCavity = objManifoldHI.GetCavity(selectedNode.Tag)
                    resolvedCavity = objManifoldHI.GetCavityByCavityID(curCavity.FootPrintID)

                ElseIf selectedNode.ImageKey.ToLowerInvariant = "Cavity".ToLowerInvariant Then

                    GroupCavInfoHI.Enabled = True
                    showCavityInfoControlHI()
                    curCavity = objManifoldHI.GetCavity(selectedNode.Tag)
                    ' A footprint member resolves to its footprint head; a standalone cavity
                    ' resolves to itself.
                    If curCavity.IsFootPrint Then
                        resolvedCavity = objManifoldHI.GetCavityByCavityID(curCavity.FootPrintID)
                    Else
                        resolvedCavity = curCavity
                    End If
                ElseIf selectedNode.ImageKey.StartsWith("Connection") Then
                    ShowNetInfoControlHI()
                    PopulateNetInfoFromHS(selectedNode.Text.Trim)
                    PopulateConnectionType(selectedNode.Text.Trim)
                    HighLightUnhighlightNet(selectedNode.Text.Trim)
                Else
                    ' Any other node, such as a root, disables the cavity group and leaves at
                    ' once.
                    GroupCavInfoHI.Enabled = False
                    curCavity = Nothing
                    resolvedCavity = Nothing
                    Return
                End If

                If curCavity Is Nothing = False Then
                    ' A footprint member cavity is titled ComponentID-PortApplicationName;
                    ' footprints and standalone cavities show only ComponentID.
                    If (selectedNode.ImageKey.ToLowerInvariant = "Cavity".ToLowerInvariant) And (curCavity.IsFootPrint) Then
                        GroupCavInfoHI.Text = ShowAmpersAndinString(curCavity.ComponentID + "-" + curCavity.PortApplicationName)
                    Else
                        GroupCavInfoHI.Text = ShowAmpersAndinString(curCavity.ComponentID)
                    End If

                    PopulateCavityInfo(curCavity, selectedNode.Tag)

                    If selectedNode.ImageKey.ToLowerInvariant = "Footprint".ToLowerInvariant Then
                        ' The Boolean tells PopulateNetInfoHI whether the selection is a whole
                        ' footprint (True) or a single cavity (False).
                        PopulateNetInfoHI(curCavity, True)

                    ElseIf selectedNode.ImageKey.ToLowerInvariant = "Cavity".ToLowerInvariant Then
                        PopulateNetInfoHI(curCavity, False)
                    End If
                    PopulateLinkedCADFiles(curCavity)
                End If

                curCavity = Nothing
                selectedNode = Nothing
                ' The net-type collection is replaced after every selection so that entries do not
                ' carry over to the next node.
                NetTypeCollectionHI = New Collection
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HyDraw")
        End Try

    End Sub

    ''' <summary>
    ''' Clears every net highlight before highlighting the named net, so at most one net stays
    ''' highlighted, then redraws the AutoCAD editor.
    ''' </summary>
    Private Sub HighLightUnhighlightNet(ByVal StrNetName As String)

        UnHighLightAllNet()
        HighLightNet(StrNetName)
        acDoc.Editor.UpdateScreen()

    End Sub
#End Region


End Class
