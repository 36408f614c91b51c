Imports HyDrawCAD2021_Utility

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FModifyMasterSubSys
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdInsert As System.Windows.Forms.Button
    Public WithEvents TxtPortName As System.Windows.Forms.TextBox
    Public WithEvents LabelName As System.Windows.Forms.Label
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents DataGridViewPorts As System.Windows.Forms.DataGridView
    Friend WithEvents GroupLine3 As HyDrawControls.GroupLine
    Friend WithEvents GroupLine2 As HyDrawControls.GroupLine
    Friend WithEvents TxtOtherName As System.Windows.Forms.TextBox
    Friend WithEvents LabelOtherName As System.Windows.Forms.Label
    Friend WithEvents chkName As System.Windows.Forms.CheckBox
    Friend WithEvents GroupLine5 As HyDrawControls.GroupLine
    Friend WithEvents ChkOtherName As System.Windows.Forms.CheckBox
    Friend WithEvents BtnOpenDrawingWindow As System.Windows.Forms.Button
    Friend WithEvents BtnBluildingBlocks As System.Windows.Forms.Button
    Friend WithEvents butMax As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents listProps As System.Windows.Forms.ListBox
    Friend WithEvents BtnAddProp As System.Windows.Forms.Button
    Friend WithEvents BtnRotateRight As System.Windows.Forms.Button
    Friend WithEvents butDeleteProp As System.Windows.Forms.Button
    Friend WithEvents BtnRotateLeft As System.Windows.Forms.Button
    Friend WithEvents GroupLine1 As HyDrawControls.GroupLine
    Friend WithEvents GroupLine4 As HyDrawControls.GroupLine
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DataGridViewSolenoid As System.Windows.Forms.DataGridView
    Friend WithEvents Sol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SolId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents BtnAddSol As System.Windows.Forms.Button
    Friend WithEvents butAddUpdateSolInfo As System.Windows.Forms.Button
    Friend WithEvents butDeleteSol As System.Windows.Forms.Button
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NewName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OtherName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ApplicationType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ConnectionType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents PortType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Delete As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents GroupLine6 As HyDrawControls.GroupLine

    'Variables to hold Drawing Window name and Drawing Group window name
    Dim DrawWindowCaption As String
    Dim DrawGrpWindowCaption As String

    ''' <summary>
    ''' Upper bounds, not sizes: 8 rows (0 to 7) with two values each (0 to 1).
    ''' </summary>
    Dim ConnectionPts(7, 1) As Double
    ''' <summary>
    ''' Has the same 8 slots (0 to 7) as the rows of ConnectionPts.
    ''' </summary>
    Dim ConnectionPtsTag(7) As String
    Dim NoOfConnPts As Short

    Dim CustPropVal() As String
    Dim NoOfCustProp As Short

    Dim oWindow As Autodesk.AutoCAD.Windows.Window
    'Variable to indicate the text entry as change or default value
    'If the value change then the bit is set as True
    Dim IsControlText As Boolean

    'To check the close event of the form occures by clicking the X button on the top-right of the form
    'instead of 'cancel' or 'save' button. If the value is set to False then from DesignView form
    'is closed by clicking the X button at the top-right of the form else any of the two buttons is clicked.
    Dim ClosedFrmGUI As Boolean
    'To indicate symbol dwg is to be changed again and GIF is to be modified.
    Dim NeedToCreateGIF As Boolean
    'Variable to set the eange input of Insert Connection
    Dim AddConnToMouse As Boolean
    'Variable to hold the selected row in Port information 
    Dim SelectedPortRow As Short
    'Flag which resembles 'Save and Close' 
    Dim SaveAndClose As Boolean
    'Flag which resembles 'Save and then Cancel' 
    Dim saveAndCancel As Boolean
    'To track whether the form is visible or invisible
    Dim isWindowVisible As Boolean
    Dim CpointSwitchedon As Boolean = False
    Dim strDrawingName As String

    'Indicates IF Symbol change has been done
    Dim LTop As Boolean
    Dim LBottom As Boolean
    Dim LRight As Boolean
    Dim LLeft As Boolean

    Dim PageLoad As Boolean = False
    Dim AddedDisplayShape() As String
    Dim oHydSettings As HyDrawCAD2021_Utility.Settings
    Dim mvarCompType As String
    Dim acDocMgr As Autodesk.AutoCAD.ApplicationServices.DocumentCollection
    Dim oSymbol As Autodesk.AutoCAD.DatabaseServices.BlockReference
    ''' <summary>
    ''' Two elements each, indices 0 and 1.
    ''' </summary>
    Dim minBoundryExt(1) As Double
    Dim maxBoundryExt(1) As Double

    Dim PressedESC As Boolean = False
    Dim PressedESCANDCancel As Boolean = False

    Friend Shared myInstance As FModifyMasterSubSys

    Dim msgboxCap As String = "Edit Symbol"

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim oc As CUtility
        Try
            oc = New CUtility
            ' The previous session's edit log is removed on every open. File.Delete raises no
            ' error for a missing file, and any other failure (missing folder, locked file) is
            ' swallowed so the form still opens.
            System.IO.File.Delete(oc.LocalSettingsPath & "\VESTEditSymbolLog.txt")
            oc = Nothing
        Catch ex As Exception

        End Try

        'Add any initialization after the InitializeComponent() call
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ' resManager is Shared and is not assigned in this class, so it must be set before any
        ' instance is constructed; this call sits outside the Try.
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, never from the finalizer
        ' path.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' Inside this class, an unqualified Application names this string, not
    ''' System.Windows.Forms.Application.
    ''' </summary>
    Dim Application As String = String.Empty

    ''' <summary>
    ''' With WithEvents, Handles clauses follow the field: assigning another editing control to
    ''' TxtChange moves the handlers to that control.
    ''' </summary>
    Dim WithEvents TxtChange As New DataGridViewTextBoxEditingControl

    Dim oDisplayPropTable As DataTable = Nothing
End Class
