' Defines a WinForms user control whose layout shows two property grids on tabs, "Selected Item"
' and "System", above a bottom panel with a bold name label and a help label. The fields hold
' AutoCAD state: a window, symbol and connection property objects, a selection filter, the
' transaction manager and the document collection. Shared members such as the position and
' polyline dictionaries, PortText and CommandInProgress keep one value across all instances of the
' control.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports HyDrawCAD_InsertSymbol
Imports RenneRo
Imports HyDrawControls

Imports HyDrawCAD_Connections
Imports HyDrawSystem

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even when disposing the component list
        ' throws.
        Try
            ' components stays Nothing when the designer adds no non-visual components. When
            ' disposing is False, only the base cleanup runs and managed members are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs on both paths, so the control's window handle and child controls are
            ' released even when components is Nothing.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblHelp = New System.Windows.Forms.Label
        Me.LblPropName = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabSelection = New System.Windows.Forms.TabPage
        Me.HyDrawPropertyGrid = New HyDrawSystem.HyDrawPropertyGrid
        Me.TabSystem = New System.Windows.Forms.TabPage
        Me.HyDrawPropertyGridSystem = New HyDrawSystem.HyDrawPropertyGrid
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabSelection.SuspendLayout()
        Me.TabSystem.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 301)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(288, 43)
        Me.Panel1.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleName = "GroupBox1"
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblHelp)
        Me.GroupBox1.Controls.Add(Me.LblPropName)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(279, 35)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'lblHelp
        '
        Me.lblHelp.AccessibleName = "lblHelp"
        Me.lblHelp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblHelp.Location = New System.Drawing.Point(5, 16)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(270, 15)
        Me.lblHelp.TabIndex = 1
        '
        'LblPropName
        '
        Me.LblPropName.AccessibleName = "LblPropName"
        Me.LblPropName.AutoSize = True
        Me.LblPropName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPropName.Location = New System.Drawing.Point(5, 10)
        Me.LblPropName.Name = "LblPropName"
        Me.LblPropName.Size = New System.Drawing.Size(0, 13)
        Me.LblPropName.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.AccessibleName = "TabControl1"
        Me.TabControl1.Controls.Add(Me.TabSelection)
        Me.TabControl1.Controls.Add(Me.TabSystem)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(288, 301)
        Me.TabControl1.TabIndex = 0
        '
        'TabSelection
        '
        Me.TabSelection.AccessibleName = "TabSelection"
        Me.TabSelection.BackColor = System.Drawing.Color.Transparent
        Me.TabSelection.Controls.Add(Me.HyDrawPropertyGrid)
        Me.TabSelection.Location = New System.Drawing.Point(4, 22)
        Me.TabSelection.Margin = New System.Windows.Forms.Padding(0)
        Me.TabSelection.Name = "TabSelection"
        Me.TabSelection.Size = New System.Drawing.Size(280, 275)
        Me.TabSelection.TabIndex = 2
        Me.TabSelection.Text = "Selected Item"
        Me.TabSelection.UseVisualStyleBackColor = True
        '
        'HyDrawPropertyGrid
        '
        Me.HyDrawPropertyGrid.AccessibleName = "HyDrawPropertyGrid"
        Me.HyDrawPropertyGrid.AcessoryGridVisible = True
        Me.HyDrawPropertyGrid.AutoScroll = True
        Me.HyDrawPropertyGrid.BackColor = System.Drawing.SystemColors.Control
        Me.HyDrawPropertyGrid.CompleteCartrigeInfoVisible = False
        Me.HyDrawPropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HyDrawPropertyGrid.EnvelopeGridVisible = True
        Me.HyDrawPropertyGrid.IncludeinPartListVisible = True
        Me.HyDrawPropertyGrid.Location = New System.Drawing.Point(0, 0)
        Me.HyDrawPropertyGrid.ModelFetchButtonVisible = True
        Me.HyDrawPropertyGrid.ModelSaveButtonEnabled = False
        Me.HyDrawPropertyGrid.ModelSaveButtonVisible = True
        Me.HyDrawPropertyGrid.Name = "HyDrawPropertyGrid"
        Me.HyDrawPropertyGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HyDrawPropertyGrid.SelectedObject = Nothing
        Me.HyDrawPropertyGrid.SelectedObjects = Nothing
        Me.HyDrawPropertyGrid.Size = New System.Drawing.Size(280, 275)
        Me.HyDrawPropertyGrid.TabIndex = 0
        '
        'TabSystem
        '
        Me.TabSystem.AccessibleName = "TabSystem"
        Me.TabSystem.BackColor = System.Drawing.Color.Transparent
        Me.TabSystem.Controls.Add(Me.HyDrawPropertyGridSystem)
        Me.TabSystem.Location = New System.Drawing.Point(4, 22)
        Me.TabSystem.Name = "TabSystem"
        Me.TabSystem.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSystem.Size = New System.Drawing.Size(280, 275)
        Me.TabSystem.TabIndex = 1
        Me.TabSystem.Text = "System"
        Me.TabSystem.UseVisualStyleBackColor = True
        '
        'HyDrawPropertyGridSystem
        '
        Me.HyDrawPropertyGridSystem.AccessibleName = "HyDrawPropertyGridSystem"
        Me.HyDrawPropertyGridSystem.AcessoryGridVisible = False
        Me.HyDrawPropertyGridSystem.AutoScroll = True
        Me.HyDrawPropertyGridSystem.BackColor = System.Drawing.SystemColors.Control
        Me.HyDrawPropertyGridSystem.CompleteCartrigeInfoVisible = False
        Me.HyDrawPropertyGridSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HyDrawPropertyGridSystem.EnvelopeGridVisible = True
        Me.HyDrawPropertyGridSystem.IncludeinPartListVisible = True
        Me.HyDrawPropertyGridSystem.Location = New System.Drawing.Point(3, 3)
        Me.HyDrawPropertyGridSystem.MinimumSize = New System.Drawing.Size(150, 0)
        Me.HyDrawPropertyGridSystem.ModelFetchButtonVisible = True
        Me.HyDrawPropertyGridSystem.ModelSaveButtonEnabled = False
        Me.HyDrawPropertyGridSystem.ModelSaveButtonVisible = False
        Me.HyDrawPropertyGridSystem.Name = "HyDrawPropertyGridSystem"
        Me.HyDrawPropertyGridSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HyDrawPropertyGridSystem.SelectedObject = Nothing
        Me.HyDrawPropertyGridSystem.SelectedObjects = Nothing
        Me.HyDrawPropertyGridSystem.Size = New System.Drawing.Size(274, 269)
        Me.HyDrawPropertyGridSystem.TabIndex = 0
        '
        'PropertyManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "PropertyManager"
        Me.Size = New System.Drawing.Size(288, 344)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabSelection.ResumeLayout(False)
        Me.TabSystem.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses.
    ''' InitializeComponent creates and assigns each of them.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    ''' <summary>
    ''' With AutoSize set and a width of 0 at start, the label grows only once text is assigned.
    ''' </summary>
    Friend WithEvents LblPropName As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabSelection As System.Windows.Forms.TabPage
    ''' <summary>
    ''' This grid shows the accessory grid and the model save button. The System grid hides both.
    ''' </summary>
    Friend WithEvents HyDrawPropertyGrid As HyDrawSystem.HyDrawPropertyGrid
    Friend WithEvents TabSystem As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Its MinimumSize keeps it at least 150 pixels wide inside the System tab's 3-pixel padding.
    ''' </summary>
    Friend WithEvents HyDrawPropertyGridSystem As HyDrawSystem.HyDrawPropertyGrid

#Region "Private Variables"

    Private oWindows As Autodesk.AutoCAD.Windows.Window

    Private oSymbolProperty As SymbolProperty
    Private oConnectionProperty As ConnectionProperties
    Private acSelFtr As SelectionFilter
    Private HyDrawLicenceSerialNo As String
    Private oInitialAccessories As Microsoft.VisualBasic.Collection  'collection of HyDrawAccessory
    Private oAccessoriesItem As Microsoft.VisualBasic.Collection
    Private HyDrawVersionNo As String
    Private oTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager
    Private oDocsManager As DocumentCollection

    ''' <summary>
    ''' Command names are separated by "|". Keep the separator when adding a name here or to the
    ''' list below.
    ''' </summary>
    Private Const CommandstoHandle As String = "ERASE|COPY|PASTECLIP|EATTEDIT|GRIP_STRETCH|OFFSET|MIRROR|"

    ''' <summary>
    ''' This list is separate from the one above: COPY, PASTECLIP, EATTEDIT and OFFSET appear in
    ''' both, while ERASE, GRIP_STRETCH and MIRROR appear only above.
    ''' </summary>
    Private Const CommandsForPopulating As String = "COPY|PASTECLIP|EATTEDIT|OFFSET|ASSIGNITEMID|PURGEPROPS|PURGEPRICE|UPDATEPROPS|REFRESHPROPS|EDITPORTNAME|MATCHCONNPROP"

#End Region

    ''' <summary>
    ''' Being Shared, this one string is seen by every instance and starts empty.
    ''' </summary>
    Private Shared PortText As String = String.Empty

#Region "Private Members"

    ''' <summary>
    ''' These dictionaries are Shared, so every PropertyManager instance reads and writes the same
    ''' two. Keys are matched by Point3d and ObjectId equality.
    ''' </summary>
    Private Shared portsPositionDict As New Dictionary(Of Point3d, String)
    Private Shared polyLineList As New Dictionary(Of ObjectId, String)

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Get and set the Components Instance
    ''' </summary>
    ''' <remarks></remarks>
    Public WithEvents mvarComponent As HyDrawSystem.Component

    ''' <summary>
    ''' This is Shared and public, so it holds one value across all instances and starts empty.
    ''' </summary>
    Public Shared CommandInProgress As String = String.Empty

#End Region

#Region "Private Properties"
    Private ModifiedObjects As ObjectIdCollection
    Private Caption As String
    Private CurrentSymbolID As ObjectId
    Private LastPopultedTime As System.TimeSpan
    Private DrgSetting As HyDrawCAD2021_Utility.Settings

    ''' <summary>
    ''' Localization 
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared resManager As RenneRo.ResManager
#End Region

#Region "User Defined Class"

    ''' <summary>
    ''' Being Shared, this one extents value is common to every instance, and its value before any
    ''' assignment is the structure's default.
    ''' </summary>
    Private Shared oldPosition As Extents3d

#End Region

End Class
