' Shows a dialog where the user picks which part property columns and design properties to
' include, starting from a given array of already selected columns. The shared resource manager
' must be set through SetResourceManager before any instance is built, because the constructor
' uses it to localise the controls. On load, two checked lists are bound to property tables.
' Entries whose internal name matches a selected column are pre-checked, and the special
' "Quantity" column drives a separate checkbox. The check and selection handlers keep the OK
' button's enabled state in step with the user's choices.
Imports System.Reflection
Imports System.Windows.Forms

Imports RenneRo
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_Settings.CommonFunc
Imports HyDrawCAD2021_Utility
Imports System.Runtime.InteropServices

Public Class DSelectPartColumns

#Region "Private Data Member"

    Private selectedCollection As Collection
    Private selColumns() As Columns
    ''' <summary>
    ''' Shared by every instance, so one SetResourceManager call serves all later dialogs; if it is
    ''' Nothing, the constructor throws.
    ''' </summary>
    Private Shared resManager As ResManager

    <DllImport("user32", EntryPoint:="SendMessageA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function SendMessageByNum(ByVal hwnd As IntPtr, ByVal wMsg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Win32 list box message that sets item height; wParam 0 targets the first item, which in a
    ''' fixed-height list sets the height of all items.
    ''' </summary>
    Private Const LB_SETITEMHEIGHT As Integer = &H1A0
#End Region

#Region "Public"
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

#End Region


#Region "Event Handlers"

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Callers using ShowDialog read this result after Close to tell OK from Cancel.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FChooseColumns_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oDataTable As DataTable
        ChkQuantity.Checked = False
        oDataTable = GetComponentDataObject.GetProperties()
        Me.CheckedListBox1.DataSource = oDataTable

        Me.CheckedListBox1.DisplayMember = "DisplayName"
        Me.CheckedListBox1.ValueMember = "InternalName"


        ' Column 1 of each bound row must be InternalName. "Quantity" has no list entry and drives
        ' ChkQuantity instead.
        For Count As Integer = 0 To selColumns.Length - 1
            If (selColumns(Count).InternalName = "Quantity") Then
                ChkQuantity.Checked = True
            End If
        Next
        ' Each bound row is matched against every selected column. Exit For stops at the first
        ' match, and empty internal names are skipped. For example, if the selection holds
        ' "Quantity" and "Weight", the checkbox and the "Weight" row both end up checked.
        For index As Integer = 0 To CheckedListBox1.Items.Count - 1 Step 1

            For Count As Integer = 0 To selColumns.Length - 1
                If (selColumns(Count).InternalName <> String.Empty) Then
                    If (selColumns(Count).InternalName = "Quantity") Then
                        ChkQuantity.Checked = True
                    ElseIf (CheckedListBox1.Items.Item(index).Item(1).ToString = selColumns(Count).InternalName) Then
                        Me.CheckedListBox1.SetItemChecked(index, True)
                        Exit For
                    End If

                End If

            Next
        Next index
        oDataTable = GetComponentDataObject.GetDesignProperties()

        chkListDesignProps.DataSource = oDataTable
        chkListDesignProps.DisplayMember = "DisplayName"
        chkListDesignProps.ValueMember = "InternalName"

        ' Same matching as the part list, but without the Quantity case, so a "Quantity" selection
        ' checks nothing here.
        Dim iCount2 As Int32 = chkListDesignProps.Items.Count - 1
        For index As Integer = 0 To iCount2 Step 1
            Debug.Print(chkListDesignProps.Items.Item(index).Item(1).ToString)
            For Count As Integer = 0 To selColumns.Length - 1
                If (selColumns(Count).InternalName <> String.Empty) Then
                    If (chkListDesignProps.Items.Item(index).Item(1).ToString = selColumns(Count).InternalName) Then
                        chkListDesignProps.SetItemChecked(index, True)
                        Exit For
                    End If
                End If
            Next
        Next index
        ' With a 13-pixel font the rows become 17 pixels high, giving the check glyphs some
        ' padding.
        Dim ItemHeight As Int32 = Me.Font.Height + 4
        SendMessageByNum(Me.CheckedListBox1.Handle, LB_SETITEMHEIGHT, 0, ItemHeight)
        SendMessageByNum(chkListDesignProps.Handle, LB_SETITEMHEIGHT, 0, ItemHeight)
    End Sub

#End Region

    ''' <summary>
    ''' The array is kept by reference and read only at load time; Nothing would make the load loops
    ''' throw on Length.
    ''' </summary>
    Public Sub New(ByVal oColumn() As Columns)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        selColumns = oColumn

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Private Sub CheckedListBox1_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        ' ItemCheck fires before the check state changes, so this handler only enables OK rather
        ' than counting checked items.
        Me.OK_Button.Enabled = True
    End Sub

    Private Sub chkListDesignProps_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkListDesignProps.ItemCheck
        Me.OK_Button.Enabled = True
    End Sub

    ''' <summary>
    ''' This handler serves both lists: OK stays enabled while either list has a checked item and is
    ''' disabled only when both are empty.
    ''' </summary>
    Private Sub CheckedListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkListDesignProps.SelectedIndexChanged, CheckedListBox1.SelectedIndexChanged
        If (CheckedListBox1.CheckedItems.Count > 0) Then
            Me.OK_Button.Enabled = True
        ElseIf (Me.chkListDesignProps.CheckedItems.Count > 0) Then
            Me.OK_Button.Enabled = True
        Else
            Me.OK_Button.Enabled = False
        End If
    End Sub

    Private Sub DSelectColumns_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    Private Sub ChkQuantity_CheckedChanged(sender As Object, e As EventArgs) Handles ChkQuantity.CheckedChanged
        ' Any change to Quantity, including unchecking it, enables OK.
        Me.OK_Button.Enabled = True
    End Sub
End Class
