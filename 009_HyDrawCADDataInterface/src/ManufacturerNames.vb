' A dialog that lists manufacturers from a data service in a checked list box, with a localized
' All entry at index 0. The boxes are pre-checked from an XML settings file, and on OK every item
' and its check state is written back to that file. ShowSettingsOption must run first: it sets the
' file path and loads the settings that the OK handler reuses. SelectAll keeps the All entry in
' step with the other entries. It is detached whenever code changes check states, so those changes
' do not re-enter it.
Imports Autodesk.AutoCAD.ApplicationServices

Public Class ManufacturerNames

    Private path As String
    Private mvarManufacturers As Manufacturer
    Private mvarVESTOnlineDataSettings As ManufacturersSettings
    Private HyDrawSerialNo As String
    Private oIsUserOnlineData As Boolean
    Private Shared resManager As RenneRo.ResManager = New RenneRo.ResManager

    Public Sub New(ByVal SerialNo As String, ByVal IsUserOnlineData As Boolean)
        InitializeComponent()
        HyDrawSerialNo = SerialNo
        oIsUserOnlineData = IsUserOnlineData
        AddHandler chkLstBxManufacturers.ItemCheck, AddressOf Me.SelectAll
        resManager.UpdateFromResourceFile(CType(Me, System.Windows.Forms.Form).Controls, Me.Text)
    End Sub

    ''' <summary>
    ''' If the service returns Nothing, the function exits before showing the form and returns the
    ''' default DialogResult.None, not the Cancel held in dlgRes.
    ''' </summary>
    Public Function ShowSettingsOption() As DialogResult

        Dim dlgRes As DialogResult = System.Windows.Forms.DialogResult.Cancel
        Dim HyDraCAD_TS As HyDrawComponentDataService = New HyDrawComponentDataService
        Dim cutlity As HyDrawCAD2021_Utility.CUtility = New HyDrawCAD2021_Utility.CUtility
        Dim NodeExist As Boolean
        path = cutlity.LocalSettingsPath + "\OnlineDataAccessSettings.xml"
        Dim Manufacturers As DataTable = New DataTable

        Me.Cursor = Cursors.WaitCursor
        ' Service errors are swallowed and Manufacturers stays an empty table. The dialog then
        ' shows only All, checked, because Summed is never cleared.
        Try
            Manufacturers = HyDraCAD_TS.GetManufacturersService(HyDrawSerialNo, oIsUserOnlineData)
        Catch ex As Exception
        End Try
        ' NodeExist is False when the saved file has no IsChecked attributes. In that case any
        ' manufacturer named in the file counts as selected, whatever its stored flag.
        NodeExist = Me.IsNodeExists(path)

        Me.Cursor = Cursors.Default

        If Manufacturers Is Nothing Then
            Exit Function
        End If

        ' A missing or unreadable settings file falls back to empty settings, so no manufacturer
        ' starts checked.
        Try
            If IO.File.Exists(path) Then
                Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(HyDrawCAD_DataInterface.ManufacturersSettings))
                Using textReader As New IO.StreamReader(path)
                    mvarVESTOnlineDataSettings = CType(xmlSerializer.Deserialize(textReader), ManufacturersSettings)
                    textReader.Close()
                End Using
            Else
                mvarVESTOnlineDataSettings = New ManufacturersSettings
            End If
        Catch ex As Exception
            mvarVESTOnlineDataSettings = New ManufacturersSettings
        End Try
        Dim Summed As Boolean
        ' Detached so that adding checked items and setting index 0 below do not fire SelectAll
        ' while the list is being built.
        RemoveHandler chkLstBxManufacturers.ItemCheck, AddressOf Me.SelectAll
        Summed = True
        ' The All entry is always added, and it sits at index 0.
        chkLstBxManufacturers.Items.Add(resManager.GetString("All"))
        Dim chk As Boolean
        For intLoop As Integer = 0 To Manufacturers.Rows.Count - 1
            ' Column 1 of each row holds the display name. It is matched against the saved names
            ' without regard to case.
            Dim Manufacturer As String = Manufacturers.Rows(intLoop)(1).ToString
            chk = False
            For i As Integer = 0 To mvarVESTOnlineDataSettings.Manufacturers.Count - 1
                If mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames(i).Name.ToUpper(resManager.GetEnCurrentCulture) = Manufacturer.ToUpper(resManager.GetEnCurrentCulture) Then
                    If NodeExist Then
                        If mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames(i).IsChecked Then
                            chk = True
                            Exit For
                        End If
                    Else
                        chk = True
                        Exit For
                    End If
                End If
            Next
            If Not chk Then
                Summed = False
            End If
            chkLstBxManufacturers.Items.Add(Manufacturer, chk)
        Next
        ' All is checked only when every manufacturer was pre-checked; with zero rows Summed stays
        ' True.
        If Summed Then
            chkLstBxManufacturers.SetItemChecked(0, True)
        Else
            chkLstBxManufacturers.SetItemChecked(0, False)
        End If
        AddHandler chkLstBxManufacturers.ItemCheck, AddressOf Me.SelectAll
        ' This blocks until the form closes, and the result is then read from the form's
        ' DialogResult.
        Application.ShowModalDialog(Me)
        dlgRes = Me.DialogResult
        Return dlgRes
    End Function
    ''' <summary>
    ''' The test is a plain substring search of the root's inner XML, so any occurrence of the text
    ''' IsChecked counts. Load errors are caught, and the function then returns the default False.
    ''' </summary>
    Public Function IsNodeExists(ByVal pathToXMLFile As String) As Boolean
        Try
            Dim intranetXMLFile As New Xml.XmlDocument
            If My.Computer.FileSystem.FileExists(pathToXMLFile) Then
                intranetXMLFile.Load(pathToXMLFile)
                Dim root As Xml.XmlElement = intranetXMLFile.DocumentElement
                If root.InnerXml.Contains("IsChecked") Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' CheckedItems includes the All entry, so checking only All is enough to pass. Setting
    ''' DialogResult to None keeps the dialog open after the message.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOK.Click
        Dim manufacturerNameCount As Int32 = 0
        Dim checkedManufacturerNameCount As Int32 = 0
        Dim manufacturerList() As Manufacturer
        Dim ManufacturerName As Manufacturer
        manufacturerNameCount = chkLstBxManufacturers.Items.Count
        checkedManufacturerNameCount = chkLstBxManufacturers.CheckedItems.Count
        If checkedManufacturerNameCount = 0 Then
            MsgBox(resManager.GetString("NoManufacturerSelected"), MsgBoxStyle.OkOnly, Text)
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ' Every slot of the resized array is overwritten, so the saved list matches the list box
        ' exactly, in order, including the All label at index 0.
        manufacturerList = mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames
        ReDim Preserve manufacturerList(manufacturerNameCount - 1)
        For count As Integer = 0 To manufacturerNameCount - 1
            ManufacturerName = New Manufacturer
            ManufacturerName.Name = chkLstBxManufacturers.Items(count).ToString
            If chkLstBxManufacturers.CheckedItems.Contains(chkLstBxManufacturers.Items(count)) Then
                ManufacturerName.IsChecked = True
            Else
                ManufacturerName.IsChecked = False
            End If

            manufacturerList(count) = ManufacturerName
        Next
        mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames = manufacturerList

        WriteManufacturerSetttings()
        Me.Close()
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the state changes, so the loop sees the old states and e.NewValue
    ''' supplies the pending one. The list box's late-bound Text is compared with the All label to
    ''' tell whether All is being toggled. Example: with three manufacturers, two checked, checking
    ''' the third gives uncheckedCount 1 and NewValue Checked, so All becomes checked. With all
    ''' three checked, unchecking one clears All.
    ''' </summary>
    Private Sub SelectAll(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        Dim checkStatus As Boolean = True
        Dim uncheckedCount As Integer = 0
        If sender.text = resManager.GetString("All") And e.NewValue = CheckState.Checked Then
            RemoveHandler chkLstBxManufacturers.ItemCheck, AddressOf Me.SelectAll
            For iCount As Integer = 0 To chkLstBxManufacturers.Items.Count - 1
                chkLstBxManufacturers.SetItemChecked(iCount, True)
            Next
            AddHandler chkLstBxManufacturers.ItemCheck, AddressOf Me.SelectAll
        ElseIf sender.text = resManager.GetString("All") And e.NewValue = CheckState.Unchecked Then
            RemoveHandler chkLstBxManufacturers.ItemCheck, AddressOf Me.SelectAll
            For iCount As Integer = 0 To chkLstBxManufacturers.Items.Count - 1
                chkLstBxManufacturers.SetItemChecked(iCount, False)
            Next
            AddHandler chkLstBxManufacturers.ItemCheck, AddressOf Me.SelectAll
        Else
            ' The loop starts at 1 to skip the All entry itself.
            For iCount As Integer = 1 To chkLstBxManufacturers.Items.Count - 1
                If chkLstBxManufacturers.GetItemChecked(iCount) Then
                    If checkStatus Then
                        checkStatus = True
                    End If
                Else
                    checkStatus = False
                    uncheckedCount = uncheckedCount + 1
                End If
            Next
            If checkStatus Then
                If e.NewValue = CheckState.Unchecked Then
                    checkStatus = False
                End If
            Else
                If uncheckedCount = 1 Then
                    If e.NewValue = CheckState.Checked Then
                        checkStatus = True
                    End If
                End If
            End If
            RemoveHandler chkLstBxManufacturers.ItemCheck, AddressOf Me.SelectAll
            chkLstBxManufacturers.SetItemChecked(0, checkStatus)
            AddHandler chkLstBxManufacturers.ItemCheck, AddressOf Me.SelectAll
        End If
    End Sub

    ''' <summary>
    ''' This overwrites the file at the path set by ShowSettingsOption, so it only works after that
    ''' method has run.
    ''' </summary>
    Private Sub WriteManufacturerSetttings()
        Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(HyDrawCAD_DataInterface.ManufacturersSettings))
        Dim textWriter As New IO.StreamWriter(path)
        xmlSerializer.Serialize(textWriter, mvarVESTOnlineDataSettings)
        textWriter.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    Private Sub ManufacturerNames_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The form is repositioned once it is shown.
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)

    End Sub
End Class
