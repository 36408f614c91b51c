' Sets up the lists control and hides checkboxes on top-level tree nodes and the two list group
' nodes. On each node draw, the state image is cleared through a native tree view message before
' default drawing runs.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports HyDrawCAD_DataInterface
Imports RenneRo

Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl

    Public WithEvents LblPipe_TubeSize As System.Windows.Forms.Label
    Public WithEvents LblPipe_TubeUnit As System.Windows.Forms.Label
    Public WithEvents LblHoseConnectorSize As System.Windows.Forms.Label
    Public WithEvents LblHoseConnectorUnit As System.Windows.Forms.Label

    ''' <summary>
    ''' Shared, so it affects every instance; set it before constructing so New keeps it instead of
    ''' creating a default manager.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Private Sub TreeView1_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles TreeViewListsNode.DrawNode
        If e.Node.Parent Is Nothing Or e.Node.Name = "PipeAndTubeList" Or e.Node.Name = "HoseConnectorList" Then
            HideRootCheckBox(e.Node)
        End If
        e.DrawDefault = True
    End Sub

    Public Sub New()
        oUtility = New HyDrawCAD2021_Utility.CUtility
        ' This call is required by the designer.
        InitializeComponent()
        If resManager Is Nothing Then
            resManager = New RenneRo.ResManager
        End If
        ' Add any initialization after the InitializeComponent() call.
        Me.PartListGroup.Location = New Point(4, 4)
        Me.PartListGroup.Dock = DockStyle.Fill
        ' Reads the caption from whichever resource manager is set at construction time.
        msgCaption = resManager.GetString("HyDrawOptions")
    End Sub

    Private Sub HideRootCheckBox(node As TreeNode)
        Dim item As New TVITEM()
        item.hItem = node.Handle
        item.mask = TVIF_STATE
        item.stateMask = TVIS_STATEIMAGEMASK
        ' Zero state under the state-image mask removes the checkbox image, so the node shows
        ' none.
        item.state = 0
        SendMessage(Me.TreeViewListsNode.Handle, TVM_SETITEM, IntPtr.Zero, item)
    End Sub

End Class
