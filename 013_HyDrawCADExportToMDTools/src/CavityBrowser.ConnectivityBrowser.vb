' Builds and drives the connectivity view of a manifold cavity browser, a user control hosted in
' AutoCAD. It fills the ManifoldBrowserHI tree from objManifoldHI, grouping cavities under the
' nets their ports connect to, and gives each net node a generated icon in BrowserImageList. The
' tab-change handler chooses between this tree and the cavity browser and flips the LWDISPLAY
' system variable to match. The export handler validates the design, copies form values and fixed
' cost settings onto objManifoldHI, and then writes the XML file. A few small helpers handle
' culture-independent upper-casing, XML entity restoring, ampersand escaping and saving design
' defaults to My.Settings.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Imports VESTManifoldObject
Imports HyDrawCAD_CommonFunction
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Threading
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Text
Partial Public Class CavityBrowser
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Rebuilds the whole connectivity tree from objManifoldHI. Each net is a root node whose key
    ''' is "NetName=" plus its name. Cavities hang under every net that one of their six ports uses.
    ''' Footprint members sit under a component node that stands for their footprint. Root nodes
    ''' that end up with no children are removed, and the tree is then sorted. The control is
    ''' disabled for the whole build so the user cannot click a half-built tree.
    ''' </summary>
    Private Sub PopulateConnectivityBrowserHI()
        Me.Enabled = False
        Dim SubPortCompNode As TreeNode
        Dim RootPortCompNode As TreeNode
        Dim ParentPortCompNode As TreeNode
        Dim CurrentPortCompNode As TreeNode
        ' Suspends repainting until the Finally block calls EndUpdate, so the many node additions
        ' below do not redraw the tree one by one.
        ManifoldBrowserHI.BeginUpdate()
        Try
            ManifoldBrowserHI.Nodes.Clear()
            ManifoldBrowserHI.ShowRootLines = True
            ClearCavityInfoGroupHI()
            For intNetNumber As Integer = 1 To objManifoldHI.NumberOfNets ' This loop is used to create nodes for each existing net number
                Dim ObjNet As Net = objManifoldHI.GetNet(CShort(intNetNumber))
                ' Nodes.Add(String) only sets the text, so the With block also sets Name. Name
                ' acts as the collection key that the port loops below use to find this node
                ' again.
                RootPortCompNode = ManifoldBrowserHI.Nodes.Add(ObjNet.NetName)
                Dim strNetImageIndex As String = AddNetIconHI(ObjNet.NetName)
                With RootPortCompNode
                    .Text = ObjNet.NetName
                    .Name = "NetName=" & .Text
                    .EnsureVisible()
                    .ImageKey = strNetImageIndex
                    .SelectedImageKey = strNetImageIndex
                End With
            Next
            ' Every cavity is visited once. Footprint members are not handled on their own turn;
            ' they are placed when the loop reaches the cavity that owns their footprint.
            For intCavityNumber As Short = 1 To objManifoldHI.NumberOfCavities
                ' Update asks the control to repaint any region already marked invalid. It does
                ' not end the BeginUpdate suspension.
                ManifoldBrowserHI.Update()
                Dim ObjCavity As Cavity = objManifoldHI.GetCavity(intCavityNumber)
                ' A footprint cavity goes through the nested branch. A non-footprint cavity goes
                ' through the Else branch. A footprint cavity whose CavityID differs from its
                ' FootPrintID matches neither inner condition, so nothing is added for it here.
                If ObjCavity.IsFootPrint = True Then
                    ' The IDs are compared after Trim and UCaseN. For example, CavityID "FP1" and
                    ' FootPrintID "fp1 " both become "FP1", so this cavity is treated as the owner
                    ' of footprint FP1.
                    If UCaseN(ObjCavity.CavityID.Trim) = UCaseN(ObjCavity.FootPrintID.Trim) Then
                        ' Scans all cavities for those whose FootPrintID names the owner. The
                        ' owner matches its own ID, so it is included along with its members.
                        For Intcav As Short = 1 To objManifoldHI.NumberOfCavities
                            Dim objFCavity As Cavity
                            objFCavity = objManifoldHI.GetCavity(Intcav)
                            If UCaseN(objFCavity.FootPrintID.Trim) = UCaseN(ObjCavity.CavityID.Trim) Then
                                ' Ports are numbered 1 to 6. Each port that has a net adds the
                                ' cavity under that net, so one cavity can appear under several
                                ' nets.
                                For intPortNumber As Integer = 1 To 6
                                    Dim strNodeName As String = UCaseN(objFCavity.GetPortNetName(CShort(intPortNumber)))
                                    ' A blank or whitespace net name means the port is
                                    ' unconnected. The GoTo jumps straight to the Next of the port
                                    ' loop.
                                    If Trim(strNodeName) = "" Then
                                        GoTo CheckNextPortCC
                                    End If
                                    strNodeName = "NetName=" & strNodeName
                                    Try
                                        Try
                                            ' The string indexer looks the node up by key, without
                                            ' regard to case, and returns Nothing when the key is
                                            ' absent. The upper-cased port net "P" therefore finds
                                            ' a root node that was created from "p" in the first
                                            ' loop.
                                            RootPortCompNode = ManifoldBrowserHI.Nodes(strNodeName)
                                            If RootPortCompNode Is Nothing Then
                                                RootPortCompNode = ManifoldBrowserHI.Nodes.Add(strNodeName)
                                                With RootPortCompNode
                                                    .Text = UCaseN(objFCavity.GetPortNetName(CShort(intPortNumber)))
                                                    .Name = "NetName=" & .Text
                                                    .EnsureVisible()
                                                    Dim strNetImageIndex As String = AddNetIconHI(.Text)
                                                    .ImageKey = strNetImageIndex
                                                    .SelectedImageKey = strNetImageIndex
                                                End With
                                            End If
                                        Catch ex As Exception
                                            ' If the key lookup throws, a root node for the net is
                                            ' created here, exactly as in the Nothing case above.
                                            RootPortCompNode = ManifoldBrowserHI.Nodes.Add(strNodeName)
                                            With RootPortCompNode
                                                .Text = UCaseN(objFCavity.GetPortNetName(CShort(intPortNumber)))
                                                .Name = "NetName=" & .Text
                                                .EnsureVisible()
                                                Dim strNetImageIndex As String = AddNetIconHI(.Text)
                                                .ImageKey = strNetImageIndex
                                                .SelectedImageKey = strNetImageIndex
                                            End With
                                        End Try
                                        Try
                                            ParentPortCompNode = Nothing
                                            ' Find returns an array, and when there is no match it
                                            ' is empty. Indexing (0) then throws, and the Catch
                                            ' creates the component node. The search covers only
                                            ' direct children of the net node.
                                            ParentPortCompNode = RootPortCompNode.Nodes.Find(ObjCavity.ComponentID, False)(0)
                                            If ParentPortCompNode Is Nothing Then
                                                ParentPortCompNode = RootPortCompNode.Nodes.Add(ObjCavity.ComponentID)
                                            End If
                                        Catch ex As Exception
                                            ParentPortCompNode = RootPortCompNode.Nodes.Add(ObjCavity.ComponentID)
                                        End Try
                                        ' The component node is set up again every time it is
                                        ' reached. It shows the owner's ComponentID, and its Tag
                                        ' holds the owner cavity's index in objManifoldHI, not the
                                        ' member's index.
                                        ParentPortCompNode.ImageKey = "Footprint"
                                        ParentPortCompNode.SelectedImageKey = "Footprint"
                                        ParentPortCompNode.Text = ObjCavity.ComponentID
                                        ParentPortCompNode.Name = ObjCavity.ComponentID
                                        ParentPortCompNode.Tag = intCavityNumber
                                        ' Under a footprint, cavity nodes are labelled with the
                                        ' member's PortApplicationName. In the non-footprint
                                        ' branch they are labelled with ComponentID.
                                        Dim strSubNodeName As String = objFCavity.PortApplicationName
                                        ' Every case except BH finds or adds a cavity node named
                                        ' by CavityID, with the member's index in Tag. Only CV
                                        ' also adds a port child.
                                        Select Case UCaseN(objFCavity.CavityType.Trim)
                                            Case "CV"
                                                Try
                                                    CurrentPortCompNode = Nothing
                                                    ' Searches the whole subtree under the component
                                                    ' node for the member's CavityID. An empty result
                                                    ' throws on (0), and the Catch adds the node.
                                                    CurrentPortCompNode = ParentPortCompNode.Nodes.Find(objFCavity.CavityID, True)(0)
                                                    If CurrentPortCompNode Is Nothing Then
                                                        CurrentPortCompNode = ParentPortCompNode.Nodes.Add(strSubNodeName)
                                                        CurrentPortCompNode.ImageKey = "Cavity"
                                                        CurrentPortCompNode.SelectedImageKey = "Cavity"
                                                        CurrentPortCompNode.Text = strSubNodeName
                                                        CurrentPortCompNode.Name = objFCavity.CavityID
                                                        CurrentPortCompNode.Tag = Intcav
                                                    End If
                                                Catch ex As Exception
                                                    CurrentPortCompNode = ParentPortCompNode.Nodes.Add(strSubNodeName)
                                                    CurrentPortCompNode.ImageKey = "Cavity"
                                                    CurrentPortCompNode.SelectedImageKey = "Cavity"
                                                    CurrentPortCompNode.Text = strSubNodeName
                                                    CurrentPortCompNode.Name = objFCavity.CavityID
                                                    CurrentPortCompNode.Tag = Intcav
                                                End Try
                                                ' A "Port n" child is added for each connected port
                                                ' of a CV cavity. For example, a CV cavity with
                                                ' ports 1 and 3 on the same net ends up with two
                                                ' port children under one cavity node.
                                                SubPortCompNode = CurrentPortCompNode.Nodes.Add("Port " & intPortNumber)
                                                SubPortCompNode.Text = "Port " & intPortNumber
                                                SubPortCompNode.ImageKey = "Port"
                                            Case "PORT"
                                                Try
                                                    CurrentPortCompNode = Nothing
                                                    CurrentPortCompNode = ParentPortCompNode.Nodes.Find(objFCavity.CavityID, True)(0)
                                                    If CurrentPortCompNode Is Nothing Then
                                                        CurrentPortCompNode = ParentPortCompNode.Nodes.Add(strSubNodeName)
                                                        CurrentPortCompNode.ImageKey = "Cavity"
                                                        CurrentPortCompNode.SelectedImageKey = "Cavity"
                                                        CurrentPortCompNode.Text = strSubNodeName
                                                        CurrentPortCompNode.Name = objFCavity.CavityID
                                                        CurrentPortCompNode.Tag = Intcav
                                                    End If
                                                Catch ex As Exception
                                                    CurrentPortCompNode = ParentPortCompNode.Nodes.Add(strSubNodeName)
                                                    CurrentPortCompNode.ImageKey = "Cavity"
                                                    CurrentPortCompNode.SelectedImageKey = "Cavity"
                                                    CurrentPortCompNode.Text = strSubNodeName
                                                    CurrentPortCompNode.Name = objFCavity.CavityID
                                                    CurrentPortCompNode.Tag = Intcav
                                                End Try
                                            ' BH cavities add no cavity node, but the component
                                            ' node above has already been created under the net.
                                            Case "BH"

                                            Case "DH"
                                                Try
                                                    CurrentPortCompNode = Nothing
                                                    CurrentPortCompNode = ParentPortCompNode.Nodes.Find(objFCavity.CavityID, True)(0)
                                                    If CurrentPortCompNode Is Nothing Then
                                                        CurrentPortCompNode = ParentPortCompNode.Nodes.Add(strSubNodeName)
                                                        CurrentPortCompNode.ImageKey = "Cavity"
                                                        CurrentPortCompNode.SelectedImageKey = "Cavity"
                                                        CurrentPortCompNode.Text = strSubNodeName
                                                        CurrentPortCompNode.Name = objFCavity.CavityID
                                                        CurrentPortCompNode.Tag = Intcav
                                                    End If
                                                Catch ex As Exception
                                                    CurrentPortCompNode = ParentPortCompNode.Nodes.Add(strSubNodeName)
                                                    CurrentPortCompNode.ImageKey = "Cavity"
                                                    CurrentPortCompNode.SelectedImageKey = "Cavity"
                                                    CurrentPortCompNode.Text = strSubNodeName
                                                    CurrentPortCompNode.Name = objFCavity.CavityID
                                                    CurrentPortCompNode.Tag = Intcav
                                                End Try
                                            Case Else
                                                Try
                                                    CurrentPortCompNode = Nothing
                                                    CurrentPortCompNode = ParentPortCompNode.Nodes.Find(objFCavity.CavityID, True)(0)
                                                    If CurrentPortCompNode Is Nothing Then
                                                        CurrentPortCompNode = ParentPortCompNode.Nodes.Add(strSubNodeName)
                                                        CurrentPortCompNode.ImageKey = "Cavity"
                                                        CurrentPortCompNode.SelectedImageKey = "Cavity"
                                                        CurrentPortCompNode.Text = strSubNodeName
                                                        CurrentPortCompNode.Name = objFCavity.CavityID
                                                        CurrentPortCompNode.Tag = Intcav
                                                    End If
                                                Catch ex As Exception
                                                    CurrentPortCompNode = ParentPortCompNode.Nodes.Add(strSubNodeName)
                                                    CurrentPortCompNode.ImageKey = "Cavity"
                                                    CurrentPortCompNode.SelectedImageKey = "Cavity"
                                                    CurrentPortCompNode.Text = strSubNodeName
                                                    CurrentPortCompNode.Name = objFCavity.CavityID
                                                    CurrentPortCompNode.Tag = Intcav
                                                End Try
                                        End Select
                                    Catch ex As Exception
                                    End Try
' The jump target for unconnected ports. The per-port Try above also swallows any error for that
' port, so one bad port does not stop the rest of the build.
CheckNextPortCC:
                                Next
                            End If
                        Next
                    End If
                Else
                    ' Non-footprint cavity: its node goes directly under each net root, with no
                    ' component level in between.
                    Dim objFCavity As Cavity
                    objFCavity = objManifoldHI.GetCavity(intCavityNumber)
                    For intPortNumber As Integer = 1 To 6
                        ManifoldBrowserHI.Update()
                        Dim strNodeName As String = UCaseN(objFCavity.GetPortNetName(CShort(intPortNumber)))
                        If Trim(strNodeName) = "" Then
                            GoTo CheckNextPortCC1
                        End If
                        strNodeName = "NetName=" & strNodeName
                        Try
                            ' Cleared so that a failed lookup cannot leave the previous port's net
                            ' node in place.
                            RootPortCompNode = Nothing
                            Try
                                RootPortCompNode = ManifoldBrowserHI.Nodes(strNodeName)
                                If RootPortCompNode Is Nothing Then
                                    RootPortCompNode = ManifoldBrowserHI.Nodes.Add(strNodeName)
                                    With RootPortCompNode
                                        .Text = UCaseN(objFCavity.GetPortNetName(CShort(intPortNumber)))
                                        .Name = "NetName=" & .Text
                                        .EnsureVisible()
                                        Dim strNetImageIndex As String = AddNetIconHI(.Text)
                                        .ImageKey = strNetImageIndex
                                        .SelectedImageKey = strNetImageIndex
                                    End With
                                End If
                            Catch ex As Exception
                                RootPortCompNode = ManifoldBrowserHI.Nodes.Add(strNodeName)
                                With RootPortCompNode
                                    .Text = UCaseN(objFCavity.GetPortNetName(CShort(intPortNumber)))
                                    .Name = "NetName=" & .Text
                                    .EnsureVisible()
                                    Dim strNetImageIndex As String = AddNetIconHI(.Text)
                                    .ImageKey = strNetImageIndex
                                    .SelectedImageKey = strNetImageIndex
                                End With
                            End Try
                            ' Cavity nodes here show ComponentID, use CavityID as their key, and
                            ' keep this cavity's index in Tag.
                            Dim strSubNodeName As String = objFCavity.ComponentID
                            Select Case UCaseN(objFCavity.CavityType.Trim)
                                Case "CV"
                                    Try
                                        CurrentPortCompNode = Nothing
                                        ' An empty Find result throws on (0), and the Catch below
                                        ' adds the cavity node, so each CavityID appears at most
                                        ' once under a given net.
                                        CurrentPortCompNode = RootPortCompNode.Nodes.Find(objFCavity.CavityID, True)(0)
                                        If CurrentPortCompNode Is Nothing Then
                                            CurrentPortCompNode = RootPortCompNode.Nodes.Add(strSubNodeName)
                                            CurrentPortCompNode.ImageKey = "Cavity"
                                            CurrentPortCompNode.SelectedImageKey = "Cavity"
                                            CurrentPortCompNode.Text = strSubNodeName
                                            CurrentPortCompNode.Name = objFCavity.CavityID
                                            CurrentPortCompNode.Tag = intCavityNumber
                                        End If
                                    Catch ex As Exception
                                        CurrentPortCompNode = RootPortCompNode.Nodes.Add(strSubNodeName)
                                        CurrentPortCompNode.ImageKey = "Cavity"
                                        CurrentPortCompNode.SelectedImageKey = "Cavity"
                                        CurrentPortCompNode.Text = strSubNodeName
                                        CurrentPortCompNode.Name = objFCavity.CavityID
                                        CurrentPortCompNode.Tag = intCavityNumber
                                    End Try
                                    ' One "Port n" child is added per connected port of a CV
                                    ' cavity. This branch also sets the selected-state image.
                                    SubPortCompNode = CurrentPortCompNode.Nodes.Add("Port " & intPortNumber)
                                    SubPortCompNode.Text = "Port " & intPortNumber
                                    SubPortCompNode.ImageKey = "Port"
                                    SubPortCompNode.SelectedImageKey = "Port"
                                Case "PORT"
                                    Try
                                        CurrentPortCompNode = Nothing
                                        CurrentPortCompNode = RootPortCompNode.Nodes.Find(objFCavity.CavityID, True)(0)
                                        If CurrentPortCompNode Is Nothing Then
                                            CurrentPortCompNode = RootPortCompNode.Nodes.Add(strSubNodeName)
                                            CurrentPortCompNode.ImageKey = "Cavity"
                                            CurrentPortCompNode.SelectedImageKey = "Cavity"
                                            CurrentPortCompNode.Text = strSubNodeName
                                            CurrentPortCompNode.Name = objFCavity.CavityID
                                            CurrentPortCompNode.Tag = intCavityNumber
                                        End If
                                    Catch ex As Exception
                                        CurrentPortCompNode = RootPortCompNode.Nodes.Add(strSubNodeName)
                                        CurrentPortCompNode.ImageKey = "Cavity"
                                        CurrentPortCompNode.SelectedImageKey = "Cavity"
                                        CurrentPortCompNode.Text = strSubNodeName
                                        CurrentPortCompNode.Name = objFCavity.CavityID
                                        CurrentPortCompNode.Tag = intCavityNumber
                                    End Try
                                ' BH cavities add no node in this branch. A net used only by BH
                                ' cavities stays empty and is pruned below.
                                Case "BH"

                                Case "DH"
                                    Try
                                        CurrentPortCompNode = Nothing
                                        CurrentPortCompNode = RootPortCompNode.Nodes.Find(objFCavity.CavityID, True)(0)
                                        If CurrentPortCompNode Is Nothing Then
                                            CurrentPortCompNode = RootPortCompNode.Nodes.Add(strSubNodeName)
                                            CurrentPortCompNode.ImageKey = "Cavity"
                                            CurrentPortCompNode.SelectedImageKey = "Cavity"
                                            CurrentPortCompNode.Text = strSubNodeName
                                            CurrentPortCompNode.Name = objFCavity.CavityID
                                            CurrentPortCompNode.Tag = intCavityNumber
                                        End If
                                    Catch ex As Exception
                                        CurrentPortCompNode = RootPortCompNode.Nodes.Add(strSubNodeName)
                                        CurrentPortCompNode.ImageKey = "Cavity"
                                        CurrentPortCompNode.SelectedImageKey = "Cavity"
                                        CurrentPortCompNode.Text = strSubNodeName
                                        CurrentPortCompNode.Name = objFCavity.CavityID
                                        CurrentPortCompNode.Tag = intCavityNumber
                                    End Try
                                Case Else
                                    Try
                                        CurrentPortCompNode = Nothing
                                        CurrentPortCompNode = RootPortCompNode.Nodes.Find(objFCavity.CavityID, True)(0)
                                        If CurrentPortCompNode Is Nothing Then
                                            CurrentPortCompNode = RootPortCompNode.Nodes.Add(strSubNodeName)
                                            CurrentPortCompNode.ImageKey = "Cavity"
                                            CurrentPortCompNode.SelectedImageKey = "Cavity"
                                            CurrentPortCompNode.Text = strSubNodeName
                                            CurrentPortCompNode.Name = objFCavity.CavityID
                                            CurrentPortCompNode.Tag = intCavityNumber
                                        End If
                                    Catch ex As Exception
                                        CurrentPortCompNode = RootPortCompNode.Nodes.Add(strSubNodeName)
                                        CurrentPortCompNode.ImageKey = "Cavity"
                                        CurrentPortCompNode.SelectedImageKey = "Cavity"
                                        CurrentPortCompNode.Text = strSubNodeName
                                        CurrentPortCompNode.Name = objFCavity.CavityID
                                        CurrentPortCompNode.Tag = intCavityNumber
                                    End Try
                            End Select
                        Catch ex As Exception
                        End Try
' The jump target for unconnected ports in the non-footprint branch. Any error in the Try above is
' swallowed the same way.
CheckNextPortCC1:
                    Next
                End If
            Next
            ' Walks the roots from the last to the first, so removing a node does not shift any
            ' index still to be visited. Nets with no cavity beneath them are dropped; this
            ' includes nets created in the first loop that no port references.
            For intNodeIndex As Integer = ManifoldBrowserHI.Nodes.Count - 1 To 0 Step -1
                Dim TNode As System.Windows.Forms.TreeNode = ManifoldBrowserHI.Nodes(intNodeIndex)
                If Not TNode Is Nothing Then
                    If TNode.Nodes.Count = 0 Then
                        TNode.Remove()
                    End If
                End If
            Next
            ' Runs after pruning, so only the remaining nets are ordered.
            RenameNetsSeriallyAscending()
        Catch ex As Exception
            ' Any error not caught per port ends the build here. The message is shown and the
            ' Finally block still runs.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
        Finally
            ' Runs even when the build throws, so every BeginUpdate is paired with an EndUpdate
            ' and the panel is re-enabled. A failure leaves a partial tree and shows its message.
            ManifoldBrowserHI.EndUpdate()
            ManifoldBrowserHI.Refresh()
            IsCavityBrowserHI = False
            Me.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Assigns a new NodeSorter as the tree's comparer and re-sorts all nodes. No node text is
    ''' changed by this method.
    ''' </summary>
    Private Sub RenameNetsSeriallyAscending()
        ManifoldBrowserHI.TreeViewNodeSorter = New NodeSorter
        ManifoldBrowserHI.Sort()
    End Sub
    ''' <summary>
    ''' Makes a 16×16 bitmap from the "net" resource icon and stores it in BrowserImageList under
    ''' "ConnectionHI" plus the net name. It returns that key for use as the node's ImageKey and
    ''' SelectedImageKey. For example, net "P" gives key "ConnectionHIP".
    ''' </summary>
    Private Function AddNetIconHI(ByVal strNet As String) As String
        Try
            ' "Net Not Defined" is compared case-insensitively and becomes an empty suffix, so its
            ' icon key is just "ConnectionHI".
            If UCaseN(strNet) = UCaseN("Net Not Defined") Then
                strNet = ""
            End If
            Dim nEtcOLOR As Color = Drawing.Color.Red
            Dim Width As Integer = 16
            Dim Height As Integer = 16
            ' The resource icon is drawn at the origin. Every net therefore gets the same picture,
            ' stored under its own key.
            Dim bmp As New Bitmap(Width, Height)
            Dim g As Graphics = Graphics.FromImage(bmp)
            Using netBmp As Bitmap = My.Resources.net.ToBitmap
                g.DrawImage(netBmp, 0, 0)
            End Using
            g.Dispose()
            nEtcOLOR = Nothing
            Try
                ' Removes an image that already uses this key before adding the new one, so
                ' rebuilding the tree keeps one entry per key instead of failing on a duplicate.
                If BrowserImageList.Images.ContainsKey("ConnectionHI" & strNet) = True Then
                    BrowserImageList.Images.RemoveByKey("ConnectionHI" & strNet)
                End If
            Catch ex As Exception
            End Try
            BrowserImageList.Images.Add("ConnectionHI" & strNet, bmp)
            g = Nothing
            bmp = Nothing
            Return "ConnectionHI" & strNet
        Catch ex As Exception
            ' If anything above throws, the node uses the "Connection" key instead.
            Return "Connection"
        End Try
    End Function
    ''' <summary>
    ''' Shows the net info box and hides the cavity tabs. It is the opposite of
    ''' showCavityInfoControlHI.
    ''' </summary>
    Private Sub ShowNetInfoControlHI()
        TabControl3.Visible = False
        CollBoxNetInfoHW.Visible = True
    End Sub
    Private Sub showCavityInfoControlHI()
        TabControl3.Visible = True
        CollBoxNetInfoHW.Visible = False
    End Sub
    ''' <summary>
    ''' Resets the stored browser data: clears the cavity info group, rebuilds the parent nodes, and
    ''' empties the component and external port lists. Any error during the reset is swallowed.
    ''' </summary>
    Public Sub InitilizeStoredDataHI()
        Try
            ClearCavityInfoGroupHI()
            PopulateParentNodesHI()
            ComponentsNodeHI.Nodes.Clear()
            ExternalPortsNodeHI.Nodes.Clear()
        Catch ex As Exception
        End Try
        Try
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Upper-cases using a culture built from identifier 1, so the result does not depend on the
    ''' thread's current culture. A Nothing input throws a NullReferenceException, which the build
    ''' loops absorb in their per-port Try blocks.
    ''' </summary>
    Public Function UCaseN(ByVal Input As String) As String
        Return Input.ToUpper(New CultureInfo(1))
    End Function

    ''' <summary>
    ''' Expanding the group lets it fill the remaining space. Collapsing it docks it to the top so
    ''' the controls below can use the space it frees.
    ''' </summary>
    Private Sub cGroupCompPortHI_ExpandedOrCollapsed(ByVal sender As Object, ByVal Expanded As Boolean) Handles cGroupCompPortHI.ExpandedOrCollapsed
        If Expanded = True Then
            Me.cGroupCompPortHI.Dock = DockStyle.Fill
        Else
            Me.cGroupCompPortHI.Dock = DockStyle.Top
        End If
    End Sub
    ''' <summary>
    ''' Reverses the five predefined XML entity escapes. For example, "a &amp;lt;b&amp;gt;" becomes
    ''' "a &lt;b&gt;". Numeric character references are left as they are.
    ''' </summary>
    Private Function RestoreSpecialCharatersInXmlString(ByVal s As String) As String
        ' "&amp;" is replaced last. Text escaped twice, e.g. "&amp;lt;", therefore comes out as
        ' "&lt;" rather than "<".
        s = s.Replace("&lt;", "<")
        s = s.Replace("&gt;", ">")
        s = s.Replace("&quot;", """")
        s = s.Replace("&apos;", "'")
        s = s.Replace("&amp;", "&")
        Return s
    End Function

    ''' <summary>
    ''' Doubles every ampersand so that WinForms text, where a single &amp; marks a mnemonic, shows
    ''' it literally. For example, "A&amp;B" becomes "A&amp;&amp;B".
    ''' </summary>
    Private Function ShowAmpersAndinString(ByVal s As String) As String
        s = s.Replace("&", "&&")
        Return s
    End Function
    ''' <summary>
    ''' Tab 0 is the cavity view; any other index is the connectivity view. Each branch sets
    ''' LWDISPLAY, rebuilds its tree and swaps the info panel.
    ''' </summary>
    Private Sub TabControlCavityNetHS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles TabControlCavityNetHS.SelectedIndexChanged
        If TabControlCavityNetHS.SelectedIndex = 0 Then
            Try
                ' LWDISPLAY 0 turns off lineweight display in AutoCAD. A failure to set it is
                ' ignored so the view switch still happens.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LWDISPLAY", 0)
            Catch ex As Exception
            End Try
            PopulateCavityBrowserAndFormHI(True)
            showCavityInfoControlHI()
            UnHighLightAllNet()
        Else
            Try
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LWDISPLAY", 1)
            Catch ex As Exception
            End Try
            ' The tree is rebuilt first, so UpdateBrowserforInsertedCavityHI works on the fresh
            ' nodes.
            PopulateConnectivityBrowserHI()
            UpdateBrowserforInsertedCavityHI()
            ShowNetInfoControlHI()
        End If
    End Sub

    ''' <summary>
    ''' Validates the design and shows all collected errors at once. Only if there are none does it
    ''' copy form values and fixed export settings onto objManifoldHI and write the XML file.
    ''' </summary>
    Private Sub Export_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Export.Click
        ' The thread cultures are switched to de-DE only long enough to read its decimal separator
        ' (","), which goes to DecimalSeparatorForOutPut. Both cultures are then restored before
        ' anything else runs.
        Dim cultInfo = New CultureInfo("de-DE")
        Dim oldCi As System.Globalization.CultureInfo = Nothing
        Dim oldCiu As System.Globalization.CultureInfo = Nothing
        oldCi = System.Threading.Thread.CurrentThread.CurrentCulture
        oldCiu = System.Threading.Thread.CurrentThread.CurrentUICulture

        System.Threading.Thread.CurrentThread.CurrentCulture = cultInfo
        System.Threading.Thread.CurrentThread.CurrentUICulture = cultInfo

        objManifoldHI.DecimalSeparatorForOutPut = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator

        System.Threading.Thread.CurrentThread.CurrentCulture = oldCi
        System.Threading.Thread.CurrentThread.CurrentUICulture = oldCiu

        Dim Exportmsg As String
        Dim strMessage As String
        Me.Enabled = False
        Dim objHYDrawCmdHW As New CCommand
        objHYDrawCmdHW.ShowStatusMessage(resManager.GetString("ValidatingInput"))
        ' Both checks always run, so the user sees every problem together.
        Exportmsg = ChkForSameItemID()
        strMessage = ChkNetList()
        ' Joins the messages with a newline. For example, "A" and "B" become "A", a newline, then
        ' "B". If only the second check reports, the text is just "B".
        If Exportmsg <> String.Empty Then
            If strMessage <> String.Empty Then
                Exportmsg = Exportmsg & Environment.NewLine & strMessage
            End If
        Else
            If strMessage <> String.Empty Then
                Exportmsg = strMessage
            End If
        End If
        ' On any validation error, the control is re-enabled and the status message hidden before
        ' returning, and nothing is exported.
        If Exportmsg <> String.Empty Then
            MsgBox(resManager.GetString("FixTheFollowingErrorAndResubmit") & Environment.NewLine & Environment.NewLine & Exportmsg, MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            objHYDrawCmdHW.HideStausMessage()
            Exit Sub
        End If
        objManifoldHI.BlockMaterial = BlankSizeComb.Text
        PopulatePageSheet()
        SaveQMDataToComponentPortAndOrificesymbol()
        SaveDesignDefaultSettings()
        addcavityToMountingHole()
        ' Clears every emboss text on the manifold object before AddStampingText is called, so
        ' each export starts that step from none.
        objManifoldHI.RemoveAllEmbossTexts()
        AddStampingText()
        objManifoldHI.MaterialXSectionListName = BlankSizeComb.Text
        ' These export values are fixed here and overwrite whatever objManifoldHI held before.
        objManifoldHI.CostFactorBlockSize = 100
        objManifoldHI.CostFactorDrillLength = 10
        objManifoldHI.NumberOfAxis = 3
        objHYDrawCmdHW.UpdateStausMessage(resManager.GetString("ExportingInputAsAFile"))
        ' Runs only after all the setup calls above, so the file reflects the values just
        ' assigned.
        ExportFileAsXML()
        objHYDrawCmdHW.HideStausMessage()
        Me.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Copies the current design choices into My.Settings as defaults. Any failure is swallowed, so
    ''' the export continues either way.
    ''' </summary>
    Private Sub SaveDesignDefaultSettings()
        Try
            My.Settings.TitleCheckedBy = objManifoldHI.TitleCheckedBy
            My.Settings.TitleApprovedBy = objManifoldHI.TitleApprovedBy
            My.Settings.TitleDrawnBy = objManifoldHI.TitleDrawnBy
            My.Settings.MountingFace = objManifoldHI.MountingFace
            ' "Third Angle" maps to 0 and "First Angle" to 1. Any other value leaves IsFirstAngle
            ' unchanged.
            If objManifoldHI.ProjectionType = "Third Angle" Then
                My.Settings.IsFirstAngle = 0
            ElseIf objManifoldHI.ProjectionType = "First Angle" Then
                My.Settings.IsFirstAngle = 1
            End If
            My.Settings.XDrillLibraryName = objManifoldHI.XDrillLibraryName
            My.Settings.MaterialXSectionListName = objManifoldHI.MaterialXSectionListName
            ' Only "Inch" writes the inch settings. Every other unit writes the metric pair, so
            ' the two sets keep separate defaults.
            If objManifoldHI.LengthUnit = "Inch" Then
                My.Settings.WallThicknessInch = objManifoldHI.MCAllwInnerBlockThick
                My.Settings.ComponentClearanceInch = objManifoldHI.MCAllwSurfaceThick
            Else
                My.Settings.WallThicknessMetric = objManifoldHI.MCAllwInnerBlockThick
                My.Settings.ComponentClearanceMetric = objManifoldHI.MCAllwSurfaceThick
            End If
            My.Settings.SlendernessRatio = objManifoldHI.SlendernessRatio
        Catch ex As Exception
        End Try
    End Sub
End Class
