Imports HyDrawCAD_DataInterface
Imports RenneRo

Public Class FLinkDocument
    ''' <summary>
    ''' Created in the Load handler and disposed in FormClosed; both populate methods query
    ''' documents and categories through it, so they only work between those two events.
    ''' </summary>
    Private CompDataObject As ComponentData
    Private strFileName As String
    ''' <summary>
    ''' Shared by every instance and must be set through SetResourceManager before the constructor
    ''' runs, because New already calls UpdateFromResourceFile on it.
    ''' </summary>
    Shared resManager As ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    Public ReadOnly Property SelectedFileName() As String
        Get
            Return strFileName
        End Get
    End Property
    ''' <summary>
    ''' Clearing the reference after Dispose keeps a repeated close from disposing the same object
    ''' twice.
    ''' </summary>
    Private Sub FLinkDocument_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not (CompDataObject Is Nothing) Then
            CompDataObject.Dispose()
            CompDataObject = Nothing
        End If
    End Sub
    Private Sub FManageDocs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = resManager.GetString("SelectDocuments")
        CompDataObject = New ComponentData
        Dim dtDocs As DataTable = CompDataObject.GetDocumentDescriptions()
        Dim iCount As Integer
        ' The "all categories" entry is inserted first so it always sits at index 0, which
        ' populateDocsList treats as "no category filter".
        Me.cmbSearchCategory.Items.Add(resManager.GetString("AllCategories"))
        For iCount = 0 To dtDocs.Rows.Count - 1
            Me.cmbSearchCategory.Items.Add(dtDocs.Rows(iCount).Item(0))
        Next
        If Me.cmbSearchCategory.Items.Count > 0 Then
            ' Setting SelectedIndex raises SelectedIndexChanged, which runs populateDocsList, so
            ' the grid is filled here with the unfiltered list.
            Me.cmbSearchCategory.SelectedIndex = 0
        End If
        ' Drops the grid's automatic first-row selection so that OK only succeeds after the user
        ' picks a row.
        If Me.DGVSearchResults.SelectedRows.Count > 0 Then
            Me.DGVSearchResults.SelectedRows(0).Selected = False
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the category list while keeping the current choice; if the old text can no longer
    ''' be assigned, the exception is swallowed and the combo keeps whatever selection it has after
    ''' the rebuild.
    ''' </summary>
    Private Sub populateCategories()
        Dim dtDocs As DataTable = CompDataObject.GetDocumentDescriptions()
        Dim strCategory As String
        Dim iCount As Integer
        strCategory = Me.cmbSearchCategory.Text
        Me.cmbSearchCategory.Items.Clear()
        Me.cmbSearchCategory.Items.Add(resManager.GetString("AllCategories"))
        For iCount = 0 To dtDocs.Rows.Count - 1
            Me.cmbSearchCategory.Items.Add(dtDocs.Rows(iCount).Item(0))
        Next
        If strCategory <> String.Empty Then
            Try
                Me.cmbSearchCategory.Text = strCategory
            Catch ex As Exception

            End Try
        End If
    End Sub
    Private Sub populateDocsList()
        Me.DGVSearchResults.Rows.Clear()
        Dim dtSearchResults As DataTable
        Dim iCount As Integer
        Dim iIndex As Integer
        Dim iDocCount As Integer
        ' Index 0 is the "all categories" entry, sent as an empty category; any other entry sends
        ' its text.
        If Me.cmbSearchCategory.SelectedIndex = 0 Then
            dtSearchResults = CompDataObject.GetDocuments(String.Empty, Me.txtSearchFileName.Text)
        Else
            dtSearchResults = CompDataObject.GetDocuments(Me.cmbSearchCategory.Text, Me.txtSearchFileName.Text)
        End If
        If Not dtSearchResults Is Nothing Then
            If dtSearchResults.Rows.Count > 0 Then
                For iCount = 0 To dtSearchResults.Rows.Count - 1
                    iIndex = Me.DGVSearchResults.Rows.Add()
                    ' Every result column except the last is copied into the grid cell whose
                    ' column has the same name, so the grid must define matching column names. For
                    ' example, a four-column result fills the cells named after columns 0 to 2.
                    For iDocCount = 0 To dtSearchResults.Columns.Count - 2
                        Me.DGVSearchResults.Rows(iIndex).Cells(dtSearchResults.Columns(iDocCount).ColumnName).Value = dtSearchResults.Rows(iCount).Item(iDocCount).ToString()
                    Next
                Next
                Me.lblResultStatus.Visible = False
            Else
                ' The status label is shown only when the query returns a table with no rows; a
                ' Nothing result leaves the grid empty and the label as it was.
                Me.lblResultStatus.Visible = True
            End If
            dtSearchResults = Nothing
        End If
        Me.DGVSearchResults.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the tree recursively, depth first: each child node is keyed by the folder's full path
    ''' and shows its short name. DoEvents lets the form repaint during deep scans.
    ''' </summary>
    Private Sub ScanFolderForSubFolder(ByRef Folder As System.IO.DirectoryInfo, ByVal Node As System.Windows.Forms.TreeNode)
        Dim arrFolders As IO.DirectoryInfo()
        Dim fileFolder As IO.DirectoryInfo
        Dim subNode As System.Windows.Forms.TreeNode
        arrFolders = Folder.GetDirectories()
        Node.ImageIndex = 0
        If arrFolders.Length > 0 Then
            For Each fileFolder In arrFolders
                System.Windows.Forms.Application.DoEvents()
                subNode = Node.Nodes.Add(fileFolder.FullName, fileFolder.Name)
                ScanFolderForSubFolder(fileFolder, subNode)
            Next
        End If
        arrFolders = Nothing
    End Sub
    Private Sub cmbSearchCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSearchCategory.SelectedIndexChanged
        Me.populateDocsList()
    End Sub

    ''' <summary>
    ''' Each keystroke re-runs the document query with the current category.
    ''' </summary>
    Private Sub txtSearchFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearchFileName.TextChanged
        Me.populateDocsList()
    End Sub

    Private Sub ButOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOK.Click
        If Me.DGVSearchResults.SelectedRows.Count = 0 Then
            MsgBox(resManager.GetString("SelectDocument_Msg"), MsgBoxStyle.OkOnly, Me.Text)
        Else
            ' Takes the value from the "FileName" cell of the first selected row; callers read it
            ' through SelectedFileName after the dialog returns OK.
            strFileName = Me.DGVSearchResults.SelectedRows(0).Cells("FileName").Value
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub
    Public Sub New()
        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        Me.Text = resManager.GetString("SelectDocuments")
    End Sub

    Private Sub FLinkDocument_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        ' Repositions the form once it is visible, through the shared utility routine.
        Call HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

End Class
