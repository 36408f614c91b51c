' Declares the layout of a user control with two sets of list-setting controls, one for pipe/tube
' lists and one for hose connector lists. Each set has a column grid, a choice between header and
' property units, an uppercase checkbox, a text-size spinner and buttons to add, delete and
' reorder columns. The hose connector set also has ascending and descending radio buttons. A Win32
' SendMessage declaration and tree-view message constants let the class send a TVITEM to a window
' handle.
Imports System.Drawing.Drawing2D
Imports HyDrawCAD.Hose_Tube
Imports HyDrawCAD.Common
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD2021


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Partial Class ListsCtl
    Inherits System.Windows.Forms.UserControl

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields, so renaming a field means renaming it
    ''' in every Handles clause that uses it.
    ''' </summary>
    Friend WithEvents rBtnPipe_TubePropertyUnit As System.Windows.Forms.RadioButton
    Friend WithEvents rBtnPipe_TubeHeaderUnit As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Grid whose four text columns are declared below it.
    ''' </summary>
    Friend WithEvents Pipe_TubeDataGridColumnView As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GrpLinePipe_TubeHeading As HyDrawControls.GroupLine
    Friend WithEvents Pipe_TubeChkUpperCase As System.Windows.Forms.CheckBox
    Friend WithEvents GrpLinePipe_TubeText As HyDrawControls.GroupLine
    Friend WithEvents Pipe_TubeTextSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents GrpLinePipe_TubeUnit As HyDrawControls.GroupLine
    Friend WithEvents Pipe_TubePanel As System.Windows.Forms.Panel
    Friend WithEvents Pipe_TubeMoveUpBtn As System.Windows.Forms.Button
    Friend WithEvents Pipe_TubeMoveDownBtn As System.Windows.Forms.Button
    Friend WithEvents Pipe_TubeAddNewBtn As System.Windows.Forms.Button
    Friend WithEvents Pipe_TubeDeleteColumnBtn As System.Windows.Forms.Button
    ''' <summary>
    ''' Hose connector controls follow the pipe/tube layout field for field, plus the sort-direction
    ''' radio buttons.
    ''' </summary>
    Friend WithEvents HoseConnectorListGroup As System.Windows.Forms.GroupBox
    Friend WithEvents HeadingCtlHoseConnector As HeadingControl
    Friend WithEvents HoseConnectorPanel1 As System.Windows.Forms.Panel
    Friend WithEvents rBtnHoseConnectorAscending As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnHoseConnectorDescending As System.Windows.Forms.RadioButton
    Friend WithEvents GrpLineHoseConnectorDirection As HyDrawControls.GroupLine
    Friend WithEvents rBtnHoseConnectorPropertyUnit As System.Windows.Forms.RadioButton
    Friend WithEvents rBtnHoseConnectorHeaderUnit As System.Windows.Forms.RadioButton
    Friend WithEvents HoseConnectorDataGridColumnView As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GrpLineHoseConnectorHeading As HyDrawControls.GroupLine
    Friend WithEvents HoseConnectorChkUpperCase As System.Windows.Forms.CheckBox
    Friend WithEvents GrpLineHoseConnectorText As HyDrawControls.GroupLine
    Friend WithEvents HoseConnectorTextSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents GrpLineHoseConnectorUnits As HyDrawControls.GroupLine
    Friend WithEvents HoseConnectorPanel As System.Windows.Forms.Panel
    Friend WithEvents HoseConnectorMoveUpBtn As System.Windows.Forms.Button
    Friend WithEvents HoseConnectorMoveDownBtn As System.Windows.Forms.Button
    Friend WithEvents HoseConnectorAddNewBtn As System.Windows.Forms.Button
    Friend WithEvents HoseConnectorDeleteColumnBtn As System.Windows.Forms.Button

    'Variables 
    Dim oUtility As HyDrawCAD2021_Utility.CUtility
    ''' <summary>
    ''' Class-level Dim fields are Private in Visual Basic, so these can be reached only from the
    ''' parts of ListsCtl.
    ''' </summary>
    Dim ListSettings As HyDrawCAD2021_Utility.ListSettings
    Dim oMetric As Boolean
    Dim msgCaption As String

#Region " Constants "

    ''' <summary>
    ''' Tells TVM_SETITEM that the state and stateMask members of the item are valid.
    ''' </summary>
    Private Const TVIF_STATE As Int32 = 8
    ''' <summary>
    ''' Covers bits 12 to 15 of the item state, which hold the state image index, so index n is
    ''' stored as n shifted left 12. For example, 2 becomes 8192 (0x2000).
    ''' </summary>
    Private Const TVIS_STATEIMAGEMASK As Int32 = 61440 '61440 = 0xF000
    Private Const TV_FIRST As Int32 = 4352 ' 4352 = 0x1100
    ''' <summary>
    ''' 4352 + 63 = 4415 (0x113F), the wide-character form of the tree-view set-item message.
    ''' </summary>
    Private Const TVM_SETITEM As Int32 = TV_FIRST + 63

#End Region

#Region " Methods "
    ''' <summary>
    ''' With SetLastError, Marshal.GetLastWin32Error can read the failure code after a call. lParam
    ''' is ByRef so that a pointer to the structure is passed, which is what TVM_SETITEM expects.
    ''' The return value is nonzero on success.
    ''' </summary>
    <System.Runtime.InteropServices.DllImportAttribute("User32.dll", EntryPoint:="SendMessage", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SendMessage( _
                                         ByVal hwnd As IntPtr, _
                                         ByVal msg As Int32, _
                                         ByVal wParam As IntPtr, _
                                         ByRef lParam As TVITEM) As Int32
    End Function


#End Region

End Class
