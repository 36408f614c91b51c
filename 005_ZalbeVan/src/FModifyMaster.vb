' Declares the controls and working state of a Windows Forms dialog that runs inside AutoCAD and
' holds a document, a block reference, connection points and custom property values. Dispose
' releases the designer's component container before the base form. The constructor builds the
' controls first, then deletes a log file from the local settings folder, then applies localized
' text and tooltips through the shared resource manager.
Imports System.Runtime.InteropServices.Marshal
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_CommonFunction.CommonFunction
Imports HyDrawCAD_DataInterface.DataInterface
Imports HyDrawCAD_LibraryExplorer.LibraryExplorer

Imports AcadApp=Autodesk.AutoCAD.ApplicationServices.Application
Imports HyDrawCAD_Connections

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FModifyMaster
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on an explicit Dispose, not during finalization, because
        ' other managed objects may already be gone at that point.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both cases, so the form and its child controls are released
        ' whether or not the component container existed.
        MyBase.Dispose(Disposing)
    End Sub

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
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NewName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OtherName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ApplicationType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ConnectionType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents PortType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Delete As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents GroupLine6 As HyDrawControls.GroupLine
    Friend WithEvents butDeleteSol As System.Windows.Forms.Button

    ''' <summary>
    ''' WithEvents lets this class handle the held document's events through Handles clauses;
    ''' assigning a new document moves those handlers to it.
    ''' </summary>
    Friend WithEvents acDoc As Autodesk.AutoCAD.ApplicationServices.Document

    Dim DrawWindowCaption As String
    Dim DrawGrpWindowCaption As String

    ''' <summary>
    ''' VB array bounds are inclusive, so this gives 8 rows of 2 values each, the same row count as
    ''' the 8 entries of ConnectionPtsTag.
    ''' </summary>
    Dim ConnectionPts(7, 1) As Double
    Dim ConnectionPtsTag(7) As String

    Dim NoOfConnPts As Short

    Dim CustPropVal() As String

    Dim NoOfCustProp As Short

    Dim oWindow As Autodesk.AutoCAD.Windows.Window

    Dim IsControlText As Boolean
    Dim ClosedFrmGUI As Boolean

    Dim NeedToCreateGIF As Boolean
    Dim AddConnToMouse As Boolean
    Dim SelectedPortRow As Short

    Dim SaveAndClose As Boolean
    Dim saveAndCancel As Boolean

    Dim isWindowVisible As Boolean
    Dim CpointSwitchedon As Boolean = False


    Dim strDrawingName As String
    Dim LTop As Boolean
    Dim LBottom As Boolean
    Dim LRight As Boolean
    Dim LLeft As Boolean

    Dim PageLoad As Boolean = False

    Dim AddedDisplayShape() As String

    Dim oHydSettings As Settings

    Dim mvarCompType As String

    Dim acDocMgr As Autodesk.AutoCAD.ApplicationServices.DocumentCollection

    Dim oSymbol As Autodesk.AutoCAD.DatabaseServices.BlockReference

    ''' <summary>
    ''' Each bound array has upper index 1, so it holds exactly two values.
    ''' </summary>
    Dim minBoundryExt(1) As Double
    Dim maxBoundryExt(1) As Double

    ''' <summary>
    ''' Shared, so every instance uses the same manager; the constructor calls it, so it must be
    ''' assigned before the first form is created, or New throws a NullReferenceException.
    ''' </summary>
    Shared resManager As RenneRo.ResManager

    Private PressedESC As Boolean = False
    Private PressedESCANDCancel As Boolean = False
#If Not BricsCAD_V19 Then
    ''' <summary>
    ''' Exists only when BricsCAD_V19 is not defined; any code that reads it must sit under the same
    ''' conditional.
    ''' </summary>
    Friend Shared myInstance As FModifyMaster
#End If

    Private msgboxCap As String = String.Empty

    Dim Application As String = String.Empty

    ''' <summary>
    ''' Created along with the form, so the field is never Nothing even before any grid cell is
    ''' edited.
    ''' </summary>
    Private WithEvents TxtChange As New System.Windows.Forms.DataGridViewTextBoxEditingControl

    Dim oDisplayPropTable As System.Data.DataTable = Nothing

    ''' <summary>
    ''' InitializeComponent must run first because the resource calls below walk Me.Controls and
    ''' ToolTip1, which exist only after it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The Catch is empty, so a missing settings folder, a locked file or any other failure is
        ' ignored and the form still opens; File.Delete itself does not throw when the file is
        ' absent.
        Try
            Dim oCUtility As New CUtility
            ' The path is built by appending a backslash and the file name to LocalSettingsPath,
            ' so that value is expected to have no trailing separator.
            IO.File.Delete(oCUtility.LocalSettingsPath & "\VESTEditSymbolLog.txt")
            oCUtility = Nothing
        Catch ex As Exception

        End Try

        ' Texts are updated before tooltips, and both use the controls created above, so adding a
        ' control in the designer brings it into localization without changes here.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

    End Sub
End Class
