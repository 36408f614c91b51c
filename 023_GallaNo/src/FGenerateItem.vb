' Declares one partial piece of a Windows Forms dialog class: the control fields, the fields
' holding per-dialog state, the constructor and the disposal override. The controls are text
' boxes, check boxes, a combo box, panels, split containers, labels, an image list, and
' `GroupLine` and `HeadingControl` instances. The constructor builds these controls through
' `InitializeComponent`. `Dispose` releases the component container before handing control to the
' base form.
#Region " Imports "

Imports System.Collections.ObjectModel
Imports RenneRo
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD.[Function]
Imports HyDrawCAD.Objects
Imports System.Windows.Forms

Imports System.Drawing
Imports System.Drawing.Color
Imports HyDrawCAD.[Interface]
#End Region
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FGenerateItem
    Inherits System.Windows.Forms.Form

#Region "  Variables Declaration  "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' `WithEvents` lets any method with a `Handles` clause naming one of these fields receive that
    ''' control's events, and the handler follows whichever control is currently assigned to the
    ''' field. `Friend` exposes each control to other code in the same assembly.
    ''' </summary>
    Friend WithEvents TxtInstallation As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtCircuit As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PanelISO As System.Windows.Forms.Panel
    Friend WithEvents PanelGen As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtStartWith As System.Windows.Forms.TextBox
    Friend WithEvents GrpLineItemIDOp As HyDrawControls.GroupLine
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtAssemblyID As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainerItemID As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainerItemIDOptions As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupLine5 As HyDrawControls.GroupLine
    Friend WithEvents chkComponents As System.Windows.Forms.CheckBox
    Friend WithEvents chkSystemAccessories As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompAccessories As System.Windows.Forms.CheckBox
    Friend WithEvents GrpLineItemIncluded As HyDrawControls.GroupLine
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents LabelMediumCode As System.Windows.Forms.Label
    Friend WithEvents CmbMediumCode As System.Windows.Forms.ComboBox
    Friend WithEvents ChkHoses As System.Windows.Forms.CheckBox
    Friend WithEvents ChkAssmblyID As System.Windows.Forms.CheckBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ChkIncludeChild As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUseCurntBalloonType As System.Windows.Forms.CheckBox
    Friend WithEvents GrpLineCompBalloon As HyDrawControls.GroupLine
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AccessoryBalloonCtrl As HeadingControl
    Friend WithEvents SubSystemBalloonCtrl As HeadingControl
    Friend WithEvents CompBalloonCtrl As HeadingControl
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HoseBalloonControl As HeadingControl
    Friend WithEvents ChkIncludeChildISO As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Fields declared with `Dim` at class level are private, just like those declared `Private`.
    ''' </summary>
    Private BlockFound As Boolean
    Dim ArrComponents() As ModelInfo
    Dim ArrComponentAccessories() As ModelInfo
    ''' <summary>
    ''' These counters are `Short`, so they hold values only from -32768 to 32767.
    ''' </summary>
    Dim CompAccryCount As Short
    Dim SystemAccryCount As Short
    Dim totalSymbol As Short
    Dim tempArrayshape As ModelInfo
    Dim installationNumber As String
    Dim circuitNumber As String
    Dim MediumCode As String
    Dim ItemIdSeparator As String
    Private IsAccerySubIDNumeric As Boolean
    ''' <summary>
    ''' This field is `Shared`, so every instance of the form reads and writes the same single slot.
    ''' </summary>
    Private Shared myInstance As FGenerateItem
    Private OnamingStyle As HyDrawCAD2021_Utility.Settings.EnumNamingStyle
    Private BalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    Private SubsystemBalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    Private HoseBalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    Private AccessoryBalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    Private NumberStartAt As Integer
    Private SymbolObjIds As ObjectIdCollection
    Private acDoc As Document
    Private oHyDwSetting As HyDrawCAD2021_Utility.Settings

    Private oSymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty
    Private ISOItemCodeIndexColl As Collection
    ''' <summary>
    ''' As a `Shared` field, this resource manager is one reference used by all instances of the
    ''' form rather than one per form.
    ''' </summary>
    Private Shared resManager As ResManager
    ''' <summary>
    ''' These initializers run as part of construction, before the body of `New`, so every new form
    ''' starts with these values.
    ''' </summary>
    Dim IsSubsystem As Boolean = False
    Private ItemIdStartAt As String = String.Empty
    Private SubsystemWithNoChildSelected As Boolean = False
    Private SubSystemObjIDs As ObjectIdCollection
#End Region

#Region " Methods "

    ''' <summary>
    ''' `DebuggerNonUserCode` makes the debugger step over this constructor. `InitializeComponent`
    ''' must run here before any control field is touched, because until then those fields are
    ''' `Nothing`.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' `Disposing` is `True` only on an explicit `Dispose` call and not on finalization.
        ' Managed components are released only in that case, since during finalization they may
        ' already have been collected.
        If Disposing Then
            ' `components` stays `Nothing` when no container was ever created, so it is checked
            ' before use to avoid a `NullReferenceException`.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both paths so the form still releases its own handle and child
        ' controls whether or not `components` was disposed.
        MyBase.Dispose(Disposing)
    End Sub

#End Region
#Region " Control Event Hanlders "


#End Region


End Class
