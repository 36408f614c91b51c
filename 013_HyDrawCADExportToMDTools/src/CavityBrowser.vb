' Holds the designer-managed part of a Windows Forms user control: its disposal logic, the
' WithEvents menu items, button, image list and tooltip it wires up, and the private state that
' the other parts of this partial class share. Disposal runs UserControl_Terminate before the
' designer component container is released, so that teardown code still sees live components. The
' fields group tree nodes, selection state, net and cavity collections, grid placement values and
' library paths. Because these are instance fields, every method of the partial class reads and
' writes the same copies, except for the shared resManager.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.Linq

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.PlottingServices

Imports HyDrawCAD_Interface
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_Geom
Imports RenneRo
Imports HyDrawSystem
Imports HyDrawCAD_ManifoldInterface
Imports VESTManifoldObject
Imports SelsaRen
Imports VESTDatabaseutility
Imports HyDrawCAD_DataInterface
Imports Common20XX.Windows.Utility

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CavityBrowser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Teardown runs only on an explicit dispose, when Disposing is True. A finalizer call
        ' skips straight to the base class, so managed objects that may already have been
        ' collected are not touched.
        If Disposing Then
            ' This runs before components.Dispose, so its cleanup works while the container's
            ' components are still undisposed. Moving it after that call would hand it
            ' already-disposed objects.
            UserControl_Terminate()
            ' The container stays Nothing when the designer created no container-owned components,
            ' so this guard prevents a null reference on dispose.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base dispose is reached on both paths, whether Disposing is True or False, so the
        ' control's own window resources are always released.
        MyBase.Dispose(Disposing)
    End Sub


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    ''' <summary>
    ''' This is declared without WithEvents, so no Handles clause can attach to the dialog. It is
    ''' only shown and read directly.
    ''' </summary>
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Friend WithEvents BrowserImageList As System.Windows.Forms.ImageList
    Friend WithEvents mnu_CavityExplorer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ConnectivityExplorer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Explorer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ShowSelectedCavity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_restorecolor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SepE As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_EditNetName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_EditCavity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_StretchCavity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_MoveCavity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SepM As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_DeleteCavity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SuppressCavity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_rotatefootprint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_popup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ShowonlythisNet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ShowAllNets As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_HideAllNets As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_EditFlow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ChangePressure As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_ChangeNetColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifyNet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ShowthisNet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_HidethisNet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Sep2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnu_CreateEditBlock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SuppressAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_FlushAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_GroupCavityByFace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ShowEngraved As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PreferaedFace As System.Windows.Forms.DataGridViewComboBoxColumn

    Private CavitiesDetailsTable As DataTable 'total cavities detail is here
    Private hydSysComp As Components
    Private hydSysPort As Ports
    Private hydSysOrifice As Components
    ''' <summary>
    ''' These two constants hold identical text. Changing one caption leaves the other unchanged, so
    ''' keep them in step if both should match.
    ''' </summary>
    Private Const CavityLimitMsgTitle = "HyDraw"
    Const DIALOGBOXCAPTION = "HyDraw"


#Region "ManifoldProperty"
    Private Const QMUserDataAppName As String = "QuickManifoldsProperties"
    Private Const QMsymbolDataAppName As String = "QMProperties"
#End Region

#Region "Global Declarations"
    Private oManifoldNode As TreeNode
    Private oFootprintNode As TreeNode


    Private oParentCavityNode As TreeNode
    Private oConnectionNode As TreeNode
    Private oPortNode As TreeNode
    Private IsHWLockPresent As Boolean
    Private IsMsgShown As Boolean
    Private AccessCode As String
    Private IsCavityBrowser As Boolean
    Private oSelectedNodes As Collection
    Private oScreenGraphics As Graphics
    Private MountingHoleCavityName As String
    Private BrowserGroupByFace As Boolean


    ''' <summary>
    ''' The array is Nothing until it is assigned or ReDim'd. Any code that reads its length or
    ''' elements must check for Nothing first.
    ''' </summary>
    Private SelectedCavityColl() As VESTManifoldObject.Cavity

    'Library cavity related
    Private CavityLibraryNameColl As Collection
    Friend Const SearchMessage As String = "Enter Name to Search..." 'Item1 Cavity name Item 2 Brief description 

    Public strLibraryPath As String
    Public strDesignUnit As String
    ''' <summary>
    ''' Boolean fields start as False, so this flag is False until some code sets it.
    ''' </summary>
    Private FirstTimeLoad As Boolean
    Private SelectedCavityFeature As Object
    Private StrFaceSelect As String
    ''' <summary>
    ''' These row and column indexes start at 0, which is also a valid grid index. Zero therefore
    ''' cannot serve as a "nothing selected" marker.
    ''' </summary>
    Private oselectedRowIndex As Integer
    Private oSelectedColumnIndex As Integer
#End Region

#Region "Global Declarations Highpoint"

    'Highpoint Browser variable
    Private objManifoldHI As Manifold
    ''' <summary>
    ''' The name is fully qualified to the SelsaRen type, so the field type stays fixed even if
    ''' another imported namespace also defines NetLists.
    ''' </summary>
    Private NetLists As SelsaRen.NetLists
    Private cavityCollHI() As String

    ' Highpoint Library related variable
    Private EmbossTextCollHI As Collection
    ' Highpoint Manifold
    'to track Event if it is Coming from Cavity Browser or from New Cavity Creation 
    Private CavitiesCollection As Collection
#End Region
#Region "Virtual Design"
    'to determine the Row index of Selected XDrillPlug
    Private XDrillIndex As Integer
    'Virtual Design
    Public VirtualDesign As Boolean
    'Virtual Design related variable
    'X,Y Coordinate of New Cavity to be placed
    Private LocOffsetX As Integer
    Private LocOffsetY As Integer
    Private ColumnNumber As Integer               'Actual ColumnNumber is Stamp Left Padding
    Private RowNumber As Integer                      'Actual RowNumber is Stamp Top Padding
    ''' <summary>
    ''' This holds whichever DataGridView was last chosen, so that later steps act on that grid. It
    ''' is Nothing until a grid is assigned.
    ''' </summary>
    Private SelectedDatagrid As DataGridView
#End Region
#Region "Net Info Highpoint"
    'Used to determine the colloection of nets used in the Manifold
    Private UsedNetsColl As Collection

    ''' <summary>
    ''' This collection and the next two start as Nothing. Each must be created with New before
    ''' items are added.
    ''' </summary>
    Private CavityNetInfoColl As Collection
    Private ModelCavNetInfoColl As Collection
    Private NetTypeCollectionHI As Collection
#End Region
#Region "TreeView"
    'Used to Store the Selected Node Tag
    Private SelectedNode As TreeNode
    ''' <summary>
    ''' As a Shared field, one ResManager is shared by every CavityBrowser instance. A value
    ''' assigned through one control is seen by all the others.
    ''' </summary>
    Private Shared resManager As ResManager

#End Region

#Region "MD Tools Global variable "

    Private MDToolsLibraryPath As String
    ''' <summary>
    ''' This starts as Nothing and must be assigned before any manifold data call goes through it.
    ''' </summary>
    Private oManifoldDataInterface As HyDrawCAD_ManifoldInterface.ManifoldInterface
    Private oDocsManager As DocumentCollection

    Private enc As UTF8Encoding
    ''' <summary>
    ''' The decryption transform is Nothing until it is created. Any path that decrypts must build
    ''' it first, and it pairs with the UTF8Encoding above for turning bytes into text.
    ''' </summary>
    Private decryptor As System.Security.Cryptography.ICryptoTransform

    ''' <summary>
    ''' This declares the Win32 SetParent function, which makes hWndNewParent the parent window of
    ''' hWndChild. It returns the previous parent's handle, or zero on failure.
    ''' </summary>
    Private Declare Function SetParent Lib "user32" Alias "SetParent" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer

#End Region
End Class
