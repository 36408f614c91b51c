' Shows two checked lists of properties, model properties in CheckedListBox1 and design properties
' in chkListDesignProps, and pre-ticks every row whose internal name matches a column passed to
' the constructor. The list name given to the constructor picks the data source at Load:
' "PortList" reads from an ExternalPortData object, while "PipeAndTubeList" and
' "HoseConnectorList" read from oHydrawGenData for the matching connection types. Load then sets
' the row height of both lists through a Win32 message. Check and selection events keep OK enabled
' while either list has a tick, and OK or Cancel closes the form with the matching DialogResult.
Imports System.Windows.Forms
Imports HyDrawCAD2021_Utility

Public Class DSelectPortColumns

    ''' <summary>
    ''' Win32 SendMessage, used here only to send the list box item-height message to both checked
    ''' lists.
    ''' </summary>
    Private Declare Function SendMessageByNum Lib "user32" _
        Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As UInteger, _
        ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    Private Const lB_SETITEMHEIGHT As Integer = &H1A0
    Dim selectedCollection As Collection
    ''' <summary>
    ''' Columns already chosen, stored by the constructor and matched by InternalName to pre-tick
    ''' rows; if it is Nothing, reading Length throws and the loader's Catch shows the message.
    ''' </summary>
    Private selColumns As Columns()

    ''' <summary>
    ''' Only "PortList", "PipeAndTubeList" and "HoseConnectorList" load data at Load; any other
    ''' value leaves both lists empty.
    ''' </summary>
    Private ListName As String = String.Empty

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FChooseColumns_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The lists are filled before the row height is set, so the message below applies to lists
        ' that already hold their rows.
        If ListName = "PortList" Then
            LoadPortModel_DesignProperties()
        ElseIf ListName = "PipeAndTubeList" Or ListName = "HoseConnectorList" Then
            LoadPipe_TubeModel_DesignProperties(ListName)
        End If
        Dim ItemHt As Integer
        ' Row height is the form font height plus 4 pixels of padding, e.g. a 13-pixel font gives
        ' 17-pixel rows.
        ItemHt = Me.Font.Height + 4
        ' wParam 0 is the item index and lParam the height in pixels.
        SendMessageByNum(CheckedListBox1.Handle, lB_SETITEMHEIGHT, CType(0, IntPtr), CType(ItemHt, IntPtr))
        SendMessageByNum(chkListDesignProps.Handle, lB_SETITEMHEIGHT, CType(0, IntPtr), CType(ItemHt, IntPtr))
    End Sub

    ''' <summary>
    ''' Fills both lists for pipe, tube or hose connection types, using the shared general-data
    ''' object that is opened here and released in Finally.
    ''' </summary>
    Private Sub LoadPipe_TubeModel_DesignProperties(ByVal Listname As String)
        Dim PropertyList As String = String.Empty
        If Listname = "PipeAndTubeList" Then
            ' The value is Pipe','Tube, two type names joined by a quote-comma-quote separator and
            ' passed as one string to both queries below.
            PropertyList = "Pipe','" & "Tube"
        ElseIf Listname = "HoseConnectorList" Then
            PropertyList = "Hose"
        End If
        Try
            Dim oProperties As System.Data.DataTable
            Dim oModelProperties As System.Data.DataTable
            Dim i As Integer, ii As Integer, j As Integer, jj As Integer
            ' Must run before oHydrawGenData is used. It pairs with DisposeHyDrawGenData, which is
            ' called in the Finally block.
            Call CommonFunc.GetHyDrawGenData()
            oModelProperties = oHydrawGenData.GetLinkedModelPropertiesToConnectionType(PropertyList)
            If Not (oModelProperties Is Nothing) Then
                If oModelProperties.Rows.Count > 0 Then
                    ' Both columns are needed because the list binds its display and value members
                    ' to them; without them the model list stays empty.
                    If oModelProperties.Columns.Contains("DisplayName") And oModelProperties.Columns.Contains("InternalName") Then
                        CheckedListBox1.DataSource = oModelProperties
                        CheckedListBox1.DisplayMember = "DisplayName"
                        CheckedListBox1.ValueMember = "InternalName"

                        ' Each bound item is a row of the table, and Item(1) is its second column,
                        ' which is compared to InternalName. Blank selected names are skipped so
                        ' they never match, and Exit For stops at the first match. For example, a
                        ' selected column with InternalName "Bore" ticks the row whose second
                        ' column is "Bore".
                        For i = 0 To CheckedListBox1.Items.Count - 1
                            For j = 0 To selColumns.Length - 1
                                If selColumns(j).InternalName <> String.Empty Then
                                    If CheckedListBox1.Items(i).Item(1).ToString = selColumns(j).InternalName Then
                                        ' SetItemChecked raises ItemCheck, so a pre-ticked list
                                        ' opens with OK enabled.
                                        CheckedListBox1.SetItemChecked(i, True)
                                        Exit For
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            End If

            ' Unlike the model table, this result is bound without checking for Nothing or for its
            ' columns. Any exception lands in the Catch, which reports it; the lists may stay partly filled.
            oProperties = oHydrawGenData.GetLinkedDesignPropertiesToConnectionType(PropertyList)
            chkListDesignProps.DataSource = oProperties
            chkListDesignProps.DisplayMember = "DisplayName"
            chkListDesignProps.ValueMember = "InternalName"

            For ii = 0 To chkListDesignProps.Items.Count - 1
                ' Debug.Print runs only in debug builds.
                Debug.Print(chkListDesignProps.Items(ii).Item(1).ToString)
                For jj = 0 To selColumns.Length - 1
                    If selColumns(jj).InternalName <> String.Empty Then
                        If chkListDesignProps.Items(ii).Item(1).ToString = selColumns(jj).InternalName Then
                            chkListDesignProps.SetItemChecked(ii, True)
                            Exit For
                        End If
                    End If
                Next
            Next

        Catch ex As Exception
            ' Errors are shown as a message box, and the dialog still opens with whatever was
            ' loaded before the failure.
            MessageBox.Show(ex.Message)
        Finally
            Call CommonFunc.DisposeHyDrawGenData()
        End Try
    End Sub


    ''' <summary>
    ''' Port variant of the loader above: it uses its own ExternalPortData object and the same
    ''' matching rules.
    ''' </summary>
    Private Sub LoadPortModel_DesignProperties()
        Dim oPortData As HyDrawCAD_DataInterface.ExternalPortData = Nothing
        Try
            ' Created inside Try so that Finally sees Nothing, and skips Dispose, if the
            ' constructor throws.
            oPortData = New HyDrawCAD_DataInterface.ExternalPortData

            Dim oProperties As System.Data.DataTable
            Dim oModelProperties As System.Data.DataTable
            oModelProperties = oPortData.GetProperties()
            Dim i As Integer, ii As Integer, j As Integer, jj As Integer

            If Not (oModelProperties Is Nothing) Then
                If oModelProperties.Rows.Count > 0 Then
                    If oModelProperties.Columns.Contains("DisplayName") And oModelProperties.Columns.Contains("InternalName") Then
                        CheckedListBox1.DataSource = oModelProperties
                        CheckedListBox1.DisplayMember = "DisplayName"
                        CheckedListBox1.ValueMember = "InternalName"

                        For i = 0 To CheckedListBox1.Items.Count - 1
                            For j = 0 To selColumns.Length - 1
                                If selColumns(j).InternalName <> String.Empty Then
                                    If CheckedListBox1.Items(i).Item(1).ToString = selColumns(j).InternalName Then
                                        CheckedListBox1.SetItemChecked(i, True)
                                        Exit For
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            End If

            oProperties = oPortData.GetPortDesignProperties()
            chkListDesignProps.DataSource = oProperties
            chkListDesignProps.DisplayMember = "DisplayName"
            chkListDesignProps.ValueMember = "InternalName"

            For ii = 0 To chkListDesignProps.Items.Count - 1
                Debug.Print(chkListDesignProps.Items(ii).Item(1).ToString)
                For jj = 0 To selColumns.Length - 1
                    If selColumns(jj).InternalName <> String.Empty Then
                        If chkListDesignProps.Items(ii).Item(1).ToString = selColumns(jj).InternalName Then
                            chkListDesignProps.SetItemChecked(ii, True)
                            Exit For
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Dispose runs whether or not a step above throws.
            If oPortData IsNot Nothing Then
                oPortData.Dispose()
                oPortData = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The fields are set after InitializeComponent and before Load runs, which reads them;
    ''' resManager then receives the controls and the form title.
    ''' </summary>
    Public Sub New(ByVal oColumn As Columns(), ByVal listname As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        selColumns = oColumn
        ListName = listname
        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

#Region "TextBoxes"



#End Region

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so OK is enabled even when a tick is being
    ''' removed; the SelectedIndexChanged handlers recount the ticks.
    ''' </summary>
    Private Sub CheckedListBox1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        Me.OK_Button.Enabled = True
    End Sub

    ''' <summary>
    ''' Ticks in either list are counted, so OK stays enabled while the other list has
    ''' ticks.
    ''' </summary>
    Private Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        If CheckedListBox1.CheckedItems.Count > 0 Or chkListDesignProps.CheckedItems.Count > 0 Then
            Me.OK_Button.Enabled = True
        Else
            Me.OK_Button.Enabled = False
        End If
    End Sub

    Private Sub DSelectPortColumns_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Runs on Shown, after the form has its final size, so the helper positions the form as it
        ' is actually displayed.
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    Private Sub chkListDesignProps_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles chkListDesignProps.SelectedIndexChanged
        ' Same rule as the other list's handler, so whichever list changes, OK reflects the ticks
        ' in both.
        If chkListDesignProps.CheckedItems.Count > 0 Or CheckedListBox1.CheckedItems.Count > 0 Then
            Me.OK_Button.Enabled = True
        Else
            Me.OK_Button.Enabled = False
        End If
    End Sub

    Private Sub chkListDesignProps_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles chkListDesignProps.ItemCheck
        Me.OK_Button.Enabled = True
    End Sub
End Class
