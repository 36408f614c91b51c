' A dialog for picking a CAD file from a library. Load fills the category list from GeometryData,
' and each change of category or file-name filter refills the results grid through
' PopulateGeometryData. Entering a grid row shows a thumbnail, read through Inventor Apprentice
' for ".ipt"/".iam" paths and through the Windows shell thumbnail for other files. OK turns the
' selected row into a LinkedDocument, which SelectedCADFile exposes, and closes with
' DialogResult.OK. SetResourceManager has to run before the form is constructed, because both New
' and Load read the shared resource manager.
Option Strict Off
Option Explicit On
Imports HyDrawSystem
Imports RenneRo
Imports HyDrawCAD_DataInterface
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports SD = System.Drawing

Public Class fLinkCADFile
    ''' <summary>
    ''' Created in Load and disposed in the Disposed handler. Category lookups, grid queries and the
    ''' web-folder check in OK all go through it, so none of them can run before Load.
    ''' </summary>
    Private dataGeometry As GeometryData
    Dim oSymbolType As String
    Dim imageLeftPos As Double
    Dim imageTopPos As Double
    Dim imageWidthLen As Double
    Dim imageHeightLen As Double
    Private DIALOGBOXCAPTION As String

    ''' <summary>
    ''' Shared by every instance of the form. New calls UpdateFromResourceFile on it, so it must be
    ''' set before any instance is created.
    ''' </summary>
    Dim Shared resManager As ResManager
    ''' <summary>
    ''' Stays Nothing unless OK is pressed with a row selected, so callers get Nothing from
    ''' SelectedCADFile after Cancel.
    ''' </summary>
    Private SelectedLnkdDoc As LinkedDocument

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Public ReadOnly Property SelectedCADFile() As LinkedDocument
        Get
            Return SelectedLnkdDoc
        End Get
    End Property
 
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles butOK.Click
        Dim blnIsWebFolder As Boolean
        Dim strFolderPath As String
        Dim strSubFolderName As String

        ' With no selected row, the message is shown and the form stays open with no result set.
        If DGVSearchResults.SelectedRows.Count = 0 Then
            MsgBox(resManager.GetString("SelectFile"), , Me.Text)
        Else
            SelectedLnkdDoc = New LinkedDocument
            SelectedLnkdDoc.FileName = DGVSearchResults.SelectedRows.Item(0).Cells("FileName").Value
            ' The category name of the row becomes the document's description.
            SelectedLnkdDoc.Description = DGVSearchResults.SelectedRows.Item(0).Cells("CategoryName").Value

            strSubFolderName = DGVSearchResults.SelectedRows.Item(0).Cells("FolderName").Value
            strFolderPath = DGVSearchResults.SelectedRows.Item(0).Cells("FolderPath").Value
            SelectedLnkdDoc.FolderPath = strFolderPath & "\" & strSubFolderName

            ' The separator depends on the folder type: web folders get "/" and other folders get
            ' "\". No separator is added when the subfolder already starts with one. For example,
            ' "C:\Lib" with "Parts" gives "C:\Lib\Parts", and "C:\Lib" with "\Parts" gives the
            ' same path.
            blnIsWebFolder = dataGeometry.isWebFolder(strFolderPath)

            If Not blnIsWebFolder Then
                If Not (strSubFolderName.StartsWith("\")) Then
                    SelectedLnkdDoc.FolderPath = strFolderPath & "\" & strSubFolderName
                Else
                    SelectedLnkdDoc.FolderPath = strFolderPath & strSubFolderName
                End If
            Else
                If Not (strSubFolderName.StartsWith("/")) Then
                    SelectedLnkdDoc.FolderPath = strFolderPath & "/" & strSubFolderName
                Else
                    SelectedLnkdDoc.FolderPath = strFolderPath & strSubFolderName
                End If
            End If

            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub fLinkCADFile_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        If Not dataGeometry Is Nothing Then
            dataGeometry.Dispose()
            dataGeometry = Nothing
        End If

    End Sub

    Private Sub FInsertGeometry_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = resManager.GetString("SelectCADFile") '"Select CAD File from Library"

        dataGeometry = New GeometryData
        ' Index 0 is the "all categories" entry. PopulateGeometryData treats index 0 as no
        ' category filter.
        Me.cmbCategory.Items.Add(resManager.GetString("AllCategories")) '"Show all categories")

        Dim oTable As DataTable
        oTable = dataGeometry.GetCategories

        Dim iRow As Integer
        For iRow = 0 To oTable.Rows.Count - 1
            Me.cmbCategory.Items.Add(oTable.Rows(iRow)("CategoryName"))
        Next
        ' Moving the selection from -1 to 0 raises SelectedIndexChanged, which fills the grid for
        ' the first time.
        Me.cmbCategory.SelectedIndex = 0
    End Sub

    Private Sub populateCategories()
        Dim oTable As DataTable
        oTable = dataGeometry.GetCategories

        Dim iRow As Integer
        Dim strCurrentText As String = cmbCategory.Text
        ' Rebuilds the list from a fresh query and keeps the "all categories" entry at index 0.
        cmbCategory.Items.Clear()
        cmbCategory.Items.Add(resManager.GetString("AllCategories"))
        For iRow = 0 To oTable.Rows.Count - 1
            cmbCategory.Items.Add(oTable.Rows(iRow).Item(0))
        Next

        ' Tries to restore the previous choice. Any exception is swallowed, so the list is left as
        ' rebuilt.
        If strCurrentText <> String.Empty Then
            Try
                cmbCategory.Text = strCurrentText
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub PopulateGeometryData()
        Dim strCategory As String = String.Empty
        ' An empty category string means no category filter.
        If cmbCategory.SelectedIndex > 0 Then strCategory = cmbCategory.Text

        Dim iRow As Integer, iDataGridRow As Integer
        DGVSearchResults.Rows.Clear()
        ' Each grid cell is found by the name of the DataTable column. The grid therefore needs
        ' columns named like the query's columns, including FileName, FolderName, FolderPath and
        ' CategoryName, which other handlers read.
        Dim dt As DataTable = dataGeometry.GetGeometry(strCategory, TxtfilterFileName.Text)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Dim iCol As Integer
                Dim iQutout As Integer
                For iRow = 0 To dt.Rows.Count - 1
                    iDataGridRow = DGVSearchResults.Rows.Add
                    For iCol = 0 To dt.Columns.Count - 1
                        DGVSearchResults.Rows(iDataGridRow).Cells(dt.Columns(iCol).ColumnName).Value = dt.Rows(iRow).Item(iCol).ToString
                    Next

                    ' Rows with an odd index get a beige background. For example, row 3 has
                    ' remainder 1 and is shaded, while row 4 has remainder 0 and is not.
                    Math.DivRem(iDataGridRow, 2, iQutout)
                    If iQutout > 0 Then
                        DGVSearchResults.Rows(iRow).DefaultCellStyle.BackColor = Color.Beige
                    End If

                Next
                lblResultStatus.Visible = False
            Else
                ' The "no results" label appears only when the query returns an empty table. When
                ' the table is Nothing, the label keeps its previous state.
                lblResultStatus.Visible = True
            End If
            dt = Nothing
        End If

        ' Clears the default selection of the first row, so OK needs an explicit choice.
        If DGVSearchResults.RowCount > 0 Then DGVSearchResults.Rows(0).Selected = False
        DGVSearchResults.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
    End Sub
    Private Sub DGVSearchResults_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DGVSearchResults.RowEnter
        Dim strFileName As String = DGVSearchResults.Rows.Item(e.RowIndex).Cells("FileName").Value
        Dim strSubFolderName As String = DGVSearchResults.Rows.Item(e.RowIndex).Cells("FolderName").Value
        Dim strFolderPath As String = DGVSearchResults.Rows.Item(e.RowIndex).Cells("FolderPath").Value

        ' Disposes the previous background bitmap so that each row change releases the old
        ' preview.
        Image1.Image = Nothing
        Dim oldBackground As Image = Image1.BackgroundImage
        Image1.BackgroundImage = Nothing
        If Not oldBackground Is Nothing Then oldBackground.Dispose()

        If Not strFileName = String.Empty Then
            ' Always joins the path parts with "\", for example "C:\Lib" + "Parts" + "bolt.ipt"
            ' gives "C:\Lib\Parts\bolt.ipt". The preview appears only if File.Exists finds that
            ' path.
            strFileName = strFolderPath & "\" & strSubFolderName & "\" & strFileName
            If System.IO.File.Exists(strFileName) = True Then
                ' The match uses Contains, so ".ipt" or ".iam" anywhere in the full path selects
                ' the Inventor preview.
                If (strFileName.Contains(".ipt") Or strFileName.Contains(".iam")) Then
                    Call ShowPreviewWinAPI_IPT(strFileName, Image1)
                Else
                    Call ShowPreviewWinAPI(strFileName, Image1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the file with the Apprentice server, reads the Thumbnail property from the "Inventor
    ''' Summary Information" set, and converts it to an Image scaled to the picture box. Any
    ''' exception is ignored, which leaves the box empty.
    ''' </summary>
    Private Sub ShowPreviewWinAPI_IPT(strFileName As String, ByRef oPictureBox As PictureBox)
        Try
            Dim appInvSAComp As New Inventor.ApprenticeServerComponent
            Dim AppinvSADoc As Inventor.ApprenticeServerDocument = appInvSAComp.Open(strFileName)

            Dim oPropSet As Inventor.PropertySet = AppinvSADoc.PropertySets("Inventor Summary Information")
            Dim oProp As Inventor.Property = oPropSet.Item("Thumbnail")

            Dim oPictureDispatch As Inventor.IPictureDisp = oProp.Value
            Dim img As Image = Compatibility.VB6.IPictureDispToImage(oPictureDispatch)

            oPictureBox.BackgroundImage = img.GetThumbnailImage(oPictureBox.Width, oPictureBox.Height, Nothing, System.IntPtr.Zero)

            oPictureBox.BackgroundImageLayout = ImageLayout.Zoom
            oPictureBox.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Uses the shell's extra-large thumbnail. Unlike the Inventor path, a failure here is reported
    ''' in a message box.
    ''' </summary>
    Private Sub ShowPreviewWinAPI(strFileName As String, ByRef oPictureBox As PictureBox)
        Try
            ' an instance of a ShellFile object representing an image file (JPG, PNG, GIF, etc).
            Dim sfImageFile As Microsoft.WindowsAPICodePack.Shell.ShellFile = Microsoft.WindowsAPICodePack.Shell.ShellFile.FromFilePath(strFileName)

            ' copy an thumbnail extra large version of this image file to 
            ' a bitmap, which can be used in the picture boxes.
            Dim logo As Bitmap = sfImageFile.Thumbnail.ExtraLargeBitmap

            ' Make the white background transparent.
            logo.MakeTransparent(logo.GetPixel(2, 2))

            ' set the corresponding background image to this scaled version
            oPictureBox.BackgroundImage = logo
            ' Zoom layout keeps the aspect ratio of the thumbnail inside the box.
            oPictureBox.BackgroundImageLayout = ImageLayout.Zoom

            oPictureBox.Refresh()
            logo = Nothing
            ' Releases the shell object once its bitmap has been handed to the picture box.
            sfImageFile.Dispose()
            sfImageFile = Nothing

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sorting moves rows, so the stripes are recomputed for every row. Even rows are reset to the
    ''' window color so that stale beige is removed.
    ''' </summary>
    Private Sub DGVComponentDataSearchResults_Sorted(sender As Object, e As EventArgs) Handles DGVSearchResults.Sorted
        Dim iRow As Integer, iQutout As Integer
        For iRow = 0 To sender.Rows.Count - 1
            Math.DivRem(iRow, 2, iQutout)
            If iQutout > 0 Then
                sender.Rows(iRow).DefaultCellStyle.BackColor = Color.Beige
            Else
                sender.Rows(iRow).DefaultCellStyle.BackColor = SystemColors.Window
            End If
        Next
    End Sub

    Private Sub cmbCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCategory.SelectedIndexChanged
        PopulateGeometryData()
    End Sub

    ''' <summary>
    ''' Each keystroke in the filter reruns the query and rebuilds the grid.
    ''' </summary>
    Private Sub TxtfilterFileName_TextChanged(sender As Object, e As EventArgs) Handles TxtfilterFileName.TextChanged
        PopulateGeometryData()
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Applies localized strings to the controls and the caption. It fails if
        ' SetResourceManager has not run.
        resManager.UpdateFromResourceFile(Controls, Text)

    End Sub

    Private Sub fLinkCADFile_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Positions the form relative to the screen once it is visible.
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    Private Sub lblResultStatus_Click(sender As Object, e As EventArgs) Handles lblResultStatus.Click

    End Sub
End Class
