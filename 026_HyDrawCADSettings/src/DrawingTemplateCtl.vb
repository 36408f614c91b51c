' Edits title-block template settings. LoadTitleBlock fills the name, border and folder boxes from
' CommonFunc.oConfig, with fixed defaults and a folder under the local application data path
' chosen by culture. Setting TxtPath.Text, by loading or browsing, fires TxtPath_TextChanged. That
' handler rebuilds a five-row size grid, lists the folder's .dwt files as choices, and restores
' saved selections from the unit's "size@file;size@file" string. GetSttringFromDatagrid turns the
' grid back into that format. The bool field links populating the grid with restoring it.
Imports System.Windows.Forms
Imports HyDrawCAD2021_Utility
Imports System.Windows
Imports System.IO

Public Class DrawingTemplateCtl
    ''' <summary>
    ''' Set to True only by PopulateDataGrid when the folder holds at least one .dwt file.
    ''' GetValueFromString reads it to decide whether an unmatched saved file ends the restore or
    ''' falls back to the first listed file.
    ''' </summary>
    Dim bool As Boolean
#Region "Property Display"
#End Region

    ''' <summary>
    ''' Call this before the grid is used, because assigning TxtPath.Text here is what triggers the
    ''' grid rebuild and the restore of saved selections.
    ''' </summary>
    Public Sub LoadTitleBlock()
        Dim Path As String
        Dim PathIta As String
        If CommonFunc.oConfig.TitleBlockName IsNot Nothing Then
            TxtTitleName.Text = CommonFunc.oConfig.TitleBlockName
        Else
            TxtTitleName.Text = "HyDraw Title Block"
        End If
        If CommonFunc.oConfig.TitleBoderName IsNot Nothing Then
            TxtBoderName.Text = CommonFunc.oConfig.TitleBoderName
        Else
            TxtBoderName.Text = "HyDraw Border"
        End If
        Path = "\Northwind\HyDraw CAD 2021\R2021\enu\Template"
        Dim enuInfo As Globalization.CultureInfo
        enuInfo = CommonFunc.resManager.GetCurrentCulture
        ' Only an exact "it-IT" culture switches to the ita folder; every other culture uses enu.
        If enuInfo.Name = "it-IT" Then
            Path = "\Northwind\HyDraw CAD 2021\R2021\ita\Template"
        End If
        enuInfo = Nothing
        ' A missing path and a blank or whitespace-only path both fall back to the default folder.
        If CommonFunc.oConfig.TitleBlockPath Is Nothing Then
            'set default value
            PathIta = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + Path
            TxtPath.Text = PathIta
        Else
            If CommonFunc.oConfig.TitleBlockPath.Trim = "" Then
                'set default value
                PathIta = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + Path
                TxtPath.Text = PathIta
            Else
                TxtPath.Text = CommonFunc.oConfig.TitleBlockPath
            End If
        End If

    End Sub

    Public Function GetSttringFromDatagrid() As String
        Dim str As String = String.Empty
        For i As Integer = 0 To DGVTitleSize.Rows.Count - 1
            If DGVTitleSize.Rows(i).Cells(1).Value IsNot Nothing Then
                If DGVTitleSize.Rows(i).Cells(1).Value.ToString IsNot String.Empty Then
                    ' An empty result marks the first kept pair, which gets no leading ";".
                    If str.Trim = "" Then
                        str = DGVTitleSize.Rows(i).Cells(0).Value.ToString
                        str = str + "@" & DGVTitleSize.Rows(i).Cells(1).Value.ToString
                    Else
                        str = str + ";" & DGVTitleSize.Rows(i).Cells(0).Value.ToString
                        str = str + "@" & DGVTitleSize.Rows(i).Cells(1).Value.ToString
                    End If
                End If
            End If
        Next
        Return str
    End Function

    Private Sub TitleBlockBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TitleBlockBrowse.Click
        FolderBrowserDialog1.Description = CommonFunc.resManager.GetString("SelectTitleBlockFolderPath")
        If TxtPath.Text <> String.Empty Then
            FolderBrowserDialog1.SelectedPath = TxtPath.Text
        End If
        FolderBrowserDialog1.ShowNewFolderButton = False
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Return

        ' Clearing first makes the second assignment a real text change, so TextChanged rebuilds
        ' the grid even when the same folder is chosen again.
        TxtPath.Text = String.Empty
        TxtPath.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    ''' <summary>
    ''' The five rows are created only once. Their size labels are rewritten on every call: A0–A4
    ''' for metric, A–E otherwise. If the folder does not exist, the file choices and chosen cells
    ''' keep their previous contents.
    ''' </summary>
    Private Sub PopulateDataGrid()
        If DGVTitleSize.Rows.Count = 0 Then
            DGVTitleSize.Rows.Add()
            DGVTitleSize.Rows.Add()
            DGVTitleSize.Rows.Add()
            DGVTitleSize.Rows.Add()
            DGVTitleSize.Rows.Add()
        End If
        If CommonFunc.oConfig.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
            DGVTitleSize.Rows(0).Cells(0).Value = "A0"
            DGVTitleSize.Rows(1).Cells(0).Value = "A1"
            DGVTitleSize.Rows(2).Cells(0).Value = "A2"
            DGVTitleSize.Rows(3).Cells(0).Value = "A3"
            DGVTitleSize.Rows(4).Cells(0).Value = "A4"
        Else
            DGVTitleSize.Rows(0).Cells(0).Value = "A"
            DGVTitleSize.Rows(1).Cells(0).Value = "B"
            DGVTitleSize.Rows(2).Cells(0).Value = "C"
            DGVTitleSize.Rows(3).Cells(0).Value = "D"
            DGVTitleSize.Rows(4).Cells(0).Value = "E"
        End If
        If Not Directory.Exists(TxtPath.Text.Trim) Then
        Else
            If TxtPath.Text.Trim <> "" Then
                ' Clears the choices so they list only the current folder's templates.
                ColumnFileName.Items.Clear()
                Dim di As DirectoryInfo = New DirectoryInfo(TxtPath.Text)
                If di Is Nothing = False Then
                    Dim list As FileInfo() = di.GetFiles("*.dwt")
                    If list.Length > 0 Then
                        bool = True
                        For i As Integer = 0 To list.Length - 1
                            ColumnFileName.Items.Add(list(i).Name)
                        Next
                    End If
                Else
                    Exit Sub
                End If
            End If

            If CommonFunc.oConfig.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
                ' Clears old selections so only values that GetValueFromString restores remain.
                DGVTitleSize.Rows(0).Cells(1).Value = ""
                DGVTitleSize.Rows(1).Cells(1).Value = ""
                DGVTitleSize.Rows(2).Cells(1).Value = ""
                DGVTitleSize.Rows(3).Cells(1).Value = ""
                DGVTitleSize.Rows(4).Cells(1).Value = ""
            Else
                DGVTitleSize.Rows(0).Cells(1).Value = ""
                DGVTitleSize.Rows(1).Cells(1).Value = ""
                DGVTitleSize.Rows(2).Cells(1).Value = ""
                DGVTitleSize.Rows(3).Cells(1).Value = ""
                DGVTitleSize.Rows(4).Cells(1).Value = ""
            End If
        End If
    End Sub


    ''' <summary>
    ''' PopulateDataGrid must run first so that the row labels and file choices exist before saved
    ''' values are matched against them. Imperial reads TitleInchSize, and every other unit reads
    ''' TitleMMSize.
    ''' </summary>
    Private Sub TxtPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtPath.TextChanged
        PopulateDataGrid()
        If CommonFunc.oConfig.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
            GetValueFromString(CommonFunc.oConfig.TitleInchSize)
        Else
            GetValueFromString(CommonFunc.oConfig.TitleMMSize)
        End If
    End Sub

    ''' <summary>
    ''' The i-th pair can only fill row i, and only when that row's label equals the pair's size.
    ''' Each pair needs an "@", and there can be no more pairs than rows, because Values(1) and
    ''' Rows(i) are indexed directly.
    ''' </summary>
    Private Sub GetValueFromString(ByVal str As String)
        If str Is Nothing = False Then
            Dim resultString As String() = Nothing
            If str.Length > 0 Then
                resultString = str.Split(";".ToCharArray())
                If resultString.Length > 0 Then
                    Dim Values As String()
                    For i As Integer = 0 To resultString.Length - 1
                        Values = resultString(i).Split("@".ToCharArray())
                        If Values(1) <> "" Then
                            If DGVTitleSize.Rows(i).Cells(0).Value = Values(0) Then
                                If ColumnFileName.Items.Contains(Values(1)) Then
                                    DGVTitleSize.Rows(i).Cells(1).Value = Values(1)
                                Else
                                    If bool = True Then
                                        Exit For
                                    Else
                                        If ColumnFileName.Items.Count > 0 Then
                                            DGVTitleSize.Rows(i).Cells(1).Value = ColumnFileName.Items(0)
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub
End Class
