Partial Class ListsCtl
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Parts List")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Hose Assembly List")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ports List")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Actuation Chart")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Net List")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Design Note")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Pipe & Tube")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Hose")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Connector List", New System.Windows.Forms.TreeNode() {TreeNode7, TreeNode8})
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PanelLeft = New System.Windows.Forms.Panel()
        Me.TreeViewListsNode = New System.Windows.Forms.TreeView()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.lblFormattext = New System.Windows.Forms.Label()
        Me.TxtFormat = New System.Windows.Forms.TextBox()
        Me.ButtAddFormat = New System.Windows.Forms.Button()
        Me.ButtModifyFormat = New System.Windows.Forms.Button()
        Me.BtnDeleteFormat = New System.Windows.Forms.Button()
        Me.HoseConnectorListGroup = New System.Windows.Forms.GroupBox()
        Me.HeadingCtlHoseConnector = New HyDrawCAD_Settings.HeadingControl()
        Me.HoseConnectorPanel1 = New System.Windows.Forms.Panel()
        Me.rBtnHoseConnectorAscending = New System.Windows.Forms.RadioButton()
        Me.rbtnHoseConnectorDescending = New System.Windows.Forms.RadioButton()
        Me.GrpLineHoseConnectorDirection = New HyDrawControls.GroupLine()
        Me.rBtnHoseConnectorPropertyUnit = New System.Windows.Forms.RadioButton()
        Me.rBtnHoseConnectorHeaderUnit = New System.Windows.Forms.RadioButton()
        Me.HoseConnectorDataGridColumnView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GrpLineHoseConnectorHeading = New HyDrawControls.GroupLine()
        Me.HoseConnectorChkUpperCase = New System.Windows.Forms.CheckBox()
        Me.GrpLineHoseConnectorText = New HyDrawControls.GroupLine()
        Me.HoseConnectorTextSize = New System.Windows.Forms.NumericUpDown()
        Me.LblHoseConnectorSize = New System.Windows.Forms.Label()
        Me.LblHoseConnectorUnit = New System.Windows.Forms.Label()
        Me.GrpLineHoseConnectorUnits = New HyDrawControls.GroupLine()
        Me.HoseConnectorPanel = New System.Windows.Forms.Panel()
        Me.HoseConnectorMoveUpBtn = New System.Windows.Forms.Button()
        Me.HoseConnectorMoveDownBtn = New System.Windows.Forms.Button()
        Me.HoseConnectorAddNewBtn = New System.Windows.Forms.Button()
        Me.HoseConnectorDeleteColumnBtn = New System.Windows.Forms.Button()
        Me.Pipe_TubeListGroup = New System.Windows.Forms.GroupBox()
        Me.HeadingCtlPipe_Tube = New HyDrawCAD_Settings.HeadingControl()
        Me.Pipe_TubePanel1 = New System.Windows.Forms.Panel()
        Me.rBtnPipe_TubeAscending = New System.Windows.Forms.RadioButton()
        Me.rbtnPipe_TubeDescending = New System.Windows.Forms.RadioButton()
        Me.GrpLinePipe_TubeDirection = New HyDrawControls.GroupLine()
        Me.rBtnPipe_TubePropertyUnit = New System.Windows.Forms.RadioButton()
        Me.rBtnPipe_TubeHeaderUnit = New System.Windows.Forms.RadioButton()
        Me.Pipe_TubeDataGridColumnView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GrpLinePipe_TubeHeading = New HyDrawControls.GroupLine()
        Me.Pipe_TubeChkUpperCase = New System.Windows.Forms.CheckBox()
        Me.GrpLinePipe_TubeText = New HyDrawControls.GroupLine()
        Me.Pipe_TubeTextSize = New System.Windows.Forms.NumericUpDown()
        Me.LblPipe_TubeSize = New System.Windows.Forms.Label()
        Me.LblPipe_TubeUnit = New System.Windows.Forms.Label()
        Me.GrpLinePipe_TubeUnit = New HyDrawControls.GroupLine()
        Me.Pipe_TubePanel = New System.Windows.Forms.Panel()
        Me.Pipe_TubeMoveUpBtn = New System.Windows.Forms.Button()
        Me.Pipe_TubeMoveDownBtn = New System.Windows.Forms.Button()
        Me.Pipe_TubeAddNewBtn = New System.Windows.Forms.Button()
        Me.Pipe_TubeDeleteColumnBtn = New System.Windows.Forms.Button()
        Me.PartListGroup = New System.Windows.Forms.GroupBox()
        Me.BtnDeletePath = New System.Windows.Forms.Button()
        Me.HeadingCtlPart = New HyDrawCAD_Settings.HeadingControl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rBtnPartListAscending = New System.Windows.Forms.RadioButton()
        Me.rbtnPartListDescending = New System.Windows.Forms.RadioButton()
        Me.GroupLine18 = New HyDrawControls.GroupLine()
        Me.rBtnPartListPropertyUnit = New System.Windows.Forms.RadioButton()
        Me.rBtnPartListHeaderUnit = New System.Windows.Forms.RadioButton()
        Me.PartListDataGridColumnView = New System.Windows.Forms.DataGridView()
        Me.PropertyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DisplayName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Alignment = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.oWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupLine16 = New HyDrawControls.GroupLine()
        Me.PartListChkUpperCase = New System.Windows.Forms.CheckBox()
        Me.GroupLine15 = New HyDrawControls.GroupLine()
        Me.PartListTextSize = New System.Windows.Forms.NumericUpDown()
        Me.LblMiscListItems = New System.Windows.Forms.Label()
        Me.LblUnit1 = New System.Windows.Forms.Label()
        Me.GroupLine13 = New HyDrawControls.GroupLine()
        Me.PartListStartColTxt = New System.Windows.Forms.TextBox()
        Me.PartListStartRowTxt = New System.Windows.Forms.TextBox()
        Me.PartListExcelPathTxt = New System.Windows.Forms.TextBox()
        Me.GroupLine11 = New HyDrawControls.GroupLine()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PartListBrowseBtn = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PartListMoveUpBtn = New System.Windows.Forms.Button()
        Me.PartListMoveDownBtn = New System.Windows.Forms.Button()
        Me.PartListAddNewBtn = New System.Windows.Forms.Button()
        Me.PartListDeleteColumnBtn = New System.Windows.Forms.Button()
        Me.ActuationListGroup = New System.Windows.Forms.GroupBox()
        Me.HeadingCtlActuation = New HyDrawCAD_Settings.HeadingControl()
        Me.ActuationDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.rBtnActuationListAscending = New System.Windows.Forms.RadioButton()
        Me.rBtnActuationListDescending = New System.Windows.Forms.RadioButton()
        Me.GroupLine3 = New HyDrawControls.GroupLine()
        Me.GroupLine5 = New HyDrawControls.GroupLine()
        Me.ActuationListChkUpperCase = New System.Windows.Forms.CheckBox()
        Me.GroupLine6 = New HyDrawControls.GroupLine()
        Me.ActuationListTextSize = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblUnit5 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ActuationListMoveUpBtn = New System.Windows.Forms.Button()
        Me.ActuationListMoveDownBtn = New System.Windows.Forms.Button()
        Me.PortListGroup = New System.Windows.Forms.GroupBox()
        Me.HeadingCtlPort = New HyDrawCAD_Settings.HeadingControl()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.rBtnPortListAscending = New System.Windows.Forms.RadioButton()
        Me.rBtnPortListDescending = New System.Windows.Forms.RadioButton()
        Me.GroupLine1 = New HyDrawControls.GroupLine()
        Me.rBtnPortListPropertyUnit = New System.Windows.Forms.RadioButton()
        Me.rBtnPortListHeaderUnit = New System.Windows.Forms.RadioButton()
        Me.GroupLine23 = New HyDrawControls.GroupLine()
        Me.PortListChkUpperCase = New System.Windows.Forms.CheckBox()
        Me.GroupLine24 = New HyDrawControls.GroupLine()
        Me.PortListTextSize = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LblUnit4 = New System.Windows.Forms.Label()
        Me.GroupLine25 = New HyDrawControls.GroupLine()
        Me.PortListDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PortListMoveUpBtn = New System.Windows.Forms.Button()
        Me.PortListMoveDownBtn = New System.Windows.Forms.Button()
        Me.PortListAddNewBtn = New System.Windows.Forms.Button()
        Me.PortListDeleteColumnBtn = New System.Windows.Forms.Button()
        Me.DesignListGroup = New System.Windows.Forms.GroupBox()
        Me.HeadingCtlDesign = New HyDrawCAD_Settings.HeadingControl()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.rBtnDesignNoteAscending = New System.Windows.Forms.RadioButton()
        Me.rBtnDesignNoteDescending = New System.Windows.Forms.RadioButton()
        Me.GroupLine36 = New HyDrawControls.GroupLine()
        Me.GroupLine37 = New HyDrawControls.GroupLine()
        Me.DesignNoteChkUpperCase = New System.Windows.Forms.CheckBox()
        Me.GroupLine38 = New HyDrawControls.GroupLine()
        Me.DesignNoteTextSize = New System.Windows.Forms.NumericUpDown()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.LblUnit2 = New System.Windows.Forms.Label()
        Me.DesignListDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.DesignNoteMoveUpBtn = New System.Windows.Forms.Button()
        Me.DesignNoteMoveDownBtn = New System.Windows.Forms.Button()
        Me.HoseAssemblyListGroup = New System.Windows.Forms.GroupBox()
        Me.HeadingCtlHose = New HyDrawCAD_Settings.HeadingControl()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.rBtnHoseAssemblyListAscending = New System.Windows.Forms.RadioButton()
        Me.rBtnHoseAssemblyListDescending = New System.Windows.Forms.RadioButton()
        Me.GroupLine4 = New HyDrawControls.GroupLine()
        Me.rBtnHoseAssemblyListPropertyUnit = New System.Windows.Forms.RadioButton()
        Me.rBtnHoseAssemblyListHeaderUnit = New System.Windows.Forms.RadioButton()
        Me.GroupLine28 = New HyDrawControls.GroupLine()
        Me.HoseAssemblyListChkUpperCase = New System.Windows.Forms.CheckBox()
        Me.GroupLine29 = New HyDrawControls.GroupLine()
        Me.HoseAssemblyListTextSize = New System.Windows.Forms.NumericUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LblUnit3 = New System.Windows.Forms.Label()
        Me.GroupLine30 = New HyDrawControls.GroupLine()
        Me.HoseAssemblyListDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.HoseAssemblyListMoveUpBtn = New System.Windows.Forms.Button()
        Me.HoseAssemblyListMoveDownBtn = New System.Windows.Forms.Button()
        Me.HoseAssemblyListAddNewBtn = New System.Windows.Forms.Button()
        Me.HoseAssemblyListDeleteColumnBtn = New System.Windows.Forms.Button()
        Me.NetListGroup = New System.Windows.Forms.GroupBox()
        Me.HeadingCtlNet = New HyDrawCAD_Settings.HeadingControl()
        Me.rBtnNetListAscending = New System.Windows.Forms.RadioButton()
        Me.rBtnNetListDescending = New System.Windows.Forms.RadioButton()
        Me.GroupLine32 = New HyDrawControls.GroupLine()
        Me.GroupLine33 = New HyDrawControls.GroupLine()
        Me.NetListChkUpperCase = New System.Windows.Forms.CheckBox()
        Me.GroupLine34 = New HyDrawControls.GroupLine()
        Me.NetListTextSize = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LblUnit6 = New System.Windows.Forms.Label()
        Me.NetListDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.NetListMoveUpBtn = New System.Windows.Forms.Button()
        Me.NetListMoveDownBtn = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTipSettings = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenuFolder = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmAddNewFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRenameFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDeleteFolder = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelLeft.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.HoseConnectorListGroup.SuspendLayout()
        Me.HoseConnectorPanel1.SuspendLayout()
        CType(Me.HoseConnectorDataGridColumnView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HoseConnectorTextSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HoseConnectorPanel.SuspendLayout()
        Me.Pipe_TubeListGroup.SuspendLayout()
        Me.Pipe_TubePanel1.SuspendLayout()
        CType(Me.Pipe_TubeDataGridColumnView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pipe_TubeTextSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pipe_TubePanel.SuspendLayout()
        Me.PartListGroup.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PartListDataGridColumnView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PartListTextSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.ActuationListGroup.SuspendLayout()
        CType(Me.ActuationDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ActuationListTextSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.PortListGroup.SuspendLayout()
        Me.Panel8.SuspendLayout()
        CType(Me.PortListTextSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PortListDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.DesignListGroup.SuspendLayout()
        Me.Panel10.SuspendLayout()
        CType(Me.DesignNoteTextSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DesignListDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        Me.HoseAssemblyListGroup.SuspendLayout()
        Me.Panel9.SuspendLayout()
        CType(Me.HoseAssemblyListTextSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HoseAssemblyListDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.NetListGroup.SuspendLayout()
        CType(Me.NetListTextSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NetListDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        Me.ContextMenuFolder.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.AccessibleName = "SplitContainer1"
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelLeft)
        Me.SplitContainer1.Panel1MinSize = 156
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.HoseConnectorListGroup)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Pipe_TubeListGroup)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PartListGroup)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ActuationListGroup)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PortListGroup)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DesignListGroup)
        Me.SplitContainer1.Panel2.Controls.Add(Me.HoseAssemblyListGroup)
        Me.SplitContainer1.Panel2.Controls.Add(Me.NetListGroup)
        Me.SplitContainer1.Size = New System.Drawing.Size(1298, 903)
        Me.SplitContainer1.SplitterDistance = 160
        Me.SplitContainer1.TabIndex = 152
        '
        'PanelLeft
        '
        Me.PanelLeft.AccessibleName = "PanelLeft"
        Me.PanelLeft.Controls.Add(Me.TreeViewListsNode)
        Me.PanelLeft.Controls.Add(Me.PanelBottom)
        Me.PanelLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelLeft.Location = New System.Drawing.Point(0, 0)
        Me.PanelLeft.Name = "PanelLeft"
        Me.PanelLeft.Size = New System.Drawing.Size(160, 903)
        Me.PanelLeft.TabIndex = 141
        '
        'TreeViewListsNode
        '
        Me.TreeViewListsNode.AccessibleName = "TreeViewListsNode"
        Me.TreeViewListsNode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeViewListsNode.CheckBoxes = True
        Me.TreeViewListsNode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewListsNode.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.TreeViewListsNode.FullRowSelect = True
        Me.TreeViewListsNode.HideSelection = False
        Me.TreeViewListsNode.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewListsNode.Name = "TreeViewListsNode"
        TreeNode1.Checked = True
        TreeNode1.ForeColor = System.Drawing.Color.Black
        TreeNode1.Name = "PartsList"
        TreeNode1.NodeFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNode1.Text = "Parts List"
        TreeNode2.Name = "HoseAssemblyList"
        TreeNode2.Text = "Hose Assembly List"
        TreeNode3.Name = "PortsList"
        TreeNode3.Text = "Ports List"
        TreeNode4.Name = "ActuationList"
        TreeNode4.Text = "Actuation Chart"
        TreeNode5.Name = "NetsList"
        TreeNode5.Text = "Net List"
        TreeNode6.Name = "DesignNote"
        TreeNode6.Text = "Design Note"
        TreeNode7.Checked = True
        TreeNode7.Name = "PipeAndTubeList"
        TreeNode7.Text = "Pipe & Tube"
        TreeNode8.Checked = True
        TreeNode8.Name = "HoseConnectorList"
        TreeNode8.Text = "Hose"
        TreeNode9.Checked = True
        TreeNode9.Name = "ConnectorList"
        TreeNode9.Text = "Connector List"
        Me.TreeViewListsNode.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4, TreeNode5, TreeNode6, TreeNode9})
        Me.TreeViewListsNode.Size = New System.Drawing.Size(160, 848)
        Me.TreeViewListsNode.TabIndex = 0
        '
        'PanelBottom
        '
        Me.PanelBottom.AccessibleName = "PanelBottom"
        Me.PanelBottom.Controls.Add(Me.lblFormattext)
        Me.PanelBottom.Controls.Add(Me.TxtFormat)
        Me.PanelBottom.Controls.Add(Me.ButtAddFormat)
        Me.PanelBottom.Controls.Add(Me.ButtModifyFormat)
        Me.PanelBottom.Controls.Add(Me.BtnDeleteFormat)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 848)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(160, 55)
        Me.PanelBottom.TabIndex = 1
        '
        'lblFormattext
        '
        Me.lblFormattext.AccessibleName = "lblFormattext"
        Me.lblFormattext.AutoSize = True
        Me.lblFormattext.Location = New System.Drawing.Point(2, 42)
        Me.lblFormattext.Name = "lblFormattext"
        Me.lblFormattext.Size = New System.Drawing.Size(0, 13)
        Me.lblFormattext.TabIndex = 8
        Me.lblFormattext.Visible = False
        '
        'TxtFormat
        '
        Me.TxtFormat.AccessibleName = "TxtFormat"
        Me.TxtFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtFormat.Enabled = False
        Me.TxtFormat.Location = New System.Drawing.Point(1, 3)
        Me.TxtFormat.Name = "TxtFormat"
        Me.TxtFormat.Size = New System.Drawing.Size(159, 20)
        Me.TxtFormat.TabIndex = 4
        '
        'ButtAddFormat
        '
        Me.ButtAddFormat.AccessibleName = "ButtAddFormat"
        Me.ButtAddFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtAddFormat.Enabled = False
        Me.ButtAddFormat.Image = My.Resources.Resources.New_copy
        Me.ButtAddFormat.Location = New System.Drawing.Point(131, 26)
        Me.ButtAddFormat.Name = "ButtAddFormat"
        Me.ButtAddFormat.Size = New System.Drawing.Size(29, 27)
        Me.ButtAddFormat.TabIndex = 7
        Me.ButtAddFormat.UseVisualStyleBackColor = True
        '
        'ButtModifyFormat
        '
        Me.ButtModifyFormat.AccessibleName = "ButtModifyFormat"
        Me.ButtModifyFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtModifyFormat.Image = My.Resources.Resources.Update_copy
        Me.ButtModifyFormat.Location = New System.Drawing.Point(96, 27)
        Me.ButtModifyFormat.Name = "ButtModifyFormat"
        Me.ButtModifyFormat.Size = New System.Drawing.Size(29, 27)
        Me.ButtModifyFormat.TabIndex = 6
        Me.ButtModifyFormat.UseVisualStyleBackColor = True
        '
        'BtnDeleteFormat
        '
        Me.BtnDeleteFormat.AccessibleName = "BtnDeleteFormat"
        Me.BtnDeleteFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDeleteFormat.Enabled = False
        Me.BtnDeleteFormat.Image = My.Resources.Resources.DeleteSmall
        Me.BtnDeleteFormat.Location = New System.Drawing.Point(61, 27)
        Me.BtnDeleteFormat.Name = "BtnDeleteFormat"
        Me.BtnDeleteFormat.Size = New System.Drawing.Size(29, 27)
        Me.BtnDeleteFormat.TabIndex = 5
        Me.BtnDeleteFormat.UseVisualStyleBackColor = True
        '
        'HoseConnectorListGroup
        '
        Me.HoseConnectorListGroup.AccessibleName = "HoseConnectorListGroup"
        Me.HoseConnectorListGroup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HoseConnectorListGroup.Controls.Add(Me.HeadingCtlHoseConnector)
        Me.HoseConnectorListGroup.Controls.Add(Me.HoseConnectorPanel1)
        Me.HoseConnectorListGroup.Controls.Add(Me.rBtnHoseConnectorPropertyUnit)
        Me.HoseConnectorListGroup.Controls.Add(Me.rBtnHoseConnectorHeaderUnit)
        Me.HoseConnectorListGroup.Controls.Add(Me.HoseConnectorDataGridColumnView)
        Me.HoseConnectorListGroup.Controls.Add(Me.GrpLineHoseConnectorHeading)
        Me.HoseConnectorListGroup.Controls.Add(Me.HoseConnectorChkUpperCase)
        Me.HoseConnectorListGroup.Controls.Add(Me.GrpLineHoseConnectorText)
        Me.HoseConnectorListGroup.Controls.Add(Me.HoseConnectorTextSize)
        Me.HoseConnectorListGroup.Controls.Add(Me.LblHoseConnectorSize)
        Me.HoseConnectorListGroup.Controls.Add(Me.LblHoseConnectorUnit)
        Me.HoseConnectorListGroup.Controls.Add(Me.GrpLineHoseConnectorUnits)
        Me.HoseConnectorListGroup.Controls.Add(Me.HoseConnectorPanel)
        Me.HoseConnectorListGroup.Location = New System.Drawing.Point(28, 11)
        Me.HoseConnectorListGroup.Name = "HoseConnectorListGroup"
        Me.HoseConnectorListGroup.Size = New System.Drawing.Size(474, 440)
        Me.HoseConnectorListGroup.TabIndex = 153
        Me.HoseConnectorListGroup.TabStop = False
        Me.HoseConnectorListGroup.Text = "Hose List"
        '
        'HeadingCtlHoseConnector
        '
        Me.HeadingCtlHoseConnector.AccessibleName = "HeadingCtlHoseConnector"
        Me.HeadingCtlHoseConnector.AutoSize = True
        Me.HeadingCtlHoseConnector.BackColor = System.Drawing.Color.Transparent
        Me.HeadingCtlHoseConnector.Location = New System.Drawing.Point(325, 225)
        Me.HeadingCtlHoseConnector.Margin = New System.Windows.Forms.Padding(4)
        Me.HeadingCtlHoseConnector.MaximumSize = New System.Drawing.Size(54, 183)
        Me.HeadingCtlHoseConnector.MinimumSize = New System.Drawing.Size(54, 48)
        Me.HeadingCtlHoseConnector.Name = "HeadingCtlHoseConnector"
        Me.HeadingCtlHoseConnector.Size = New System.Drawing.Size(54, 48)
        Me.HeadingCtlHoseConnector.TabIndex = 142
        '
        'HoseConnectorPanel1
        '
        Me.HoseConnectorPanel1.AccessibleName = "HoseConnectorPanel1"
        Me.HoseConnectorPanel1.Controls.Add(Me.rBtnHoseConnectorAscending)
        Me.HoseConnectorPanel1.Controls.Add(Me.rbtnHoseConnectorDescending)
        Me.HoseConnectorPanel1.Controls.Add(Me.GrpLineHoseConnectorDirection)
        Me.HoseConnectorPanel1.Location = New System.Drawing.Point(277, 275)
        Me.HoseConnectorPanel1.Name = "HoseConnectorPanel1"
        Me.HoseConnectorPanel1.Size = New System.Drawing.Size(185, 71)
        Me.HoseConnectorPanel1.TabIndex = 141
        '
        'rBtnHoseConnectorAscending
        '
        Me.rBtnHoseConnectorAscending.AccessibleName = "rBtnHoseConnectorAscending"
        Me.rBtnHoseConnectorAscending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnHoseConnectorAscending.Image = My.Resources.Resources.Direction1
        Me.rBtnHoseConnectorAscending.Location = New System.Drawing.Point(48, 19)
        Me.rBtnHoseConnectorAscending.Name = "rBtnHoseConnectorAscending"
        Me.rBtnHoseConnectorAscending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnHoseConnectorAscending.TabIndex = 145
        Me.rBtnHoseConnectorAscending.UseVisualStyleBackColor = True
        '
        'rbtnHoseConnectorDescending
        '
        Me.rbtnHoseConnectorDescending.AccessibleName = "rbtnHoseConnectorDescending"
        Me.rbtnHoseConnectorDescending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnHoseConnectorDescending.Image = My.Resources.Resources.Direction2
        Me.rbtnHoseConnectorDescending.Location = New System.Drawing.Point(94, 19)
        Me.rbtnHoseConnectorDescending.Name = "rbtnHoseConnectorDescending"
        Me.rbtnHoseConnectorDescending.Size = New System.Drawing.Size(32, 32)
        Me.rbtnHoseConnectorDescending.TabIndex = 144
        Me.rbtnHoseConnectorDescending.UseVisualStyleBackColor = True
        '
        'GrpLineHoseConnectorDirection
        '
        Me.GrpLineHoseConnectorDirection.AccessibleName = "GrpLineHoseConnectorDirection"
        Me.GrpLineHoseConnectorDirection.Caption = "Direction"
        Me.GrpLineHoseConnectorDirection.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLineHoseConnectorDirection.Location = New System.Drawing.Point(4, 0)
        Me.GrpLineHoseConnectorDirection.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLineHoseConnectorDirection.Name = "GrpLineHoseConnectorDirection"
        Me.GrpLineHoseConnectorDirection.Size = New System.Drawing.Size(174, 19)
        Me.GrpLineHoseConnectorDirection.TabIndex = 143
        Me.GrpLineHoseConnectorDirection.TabStop = False
        Me.GrpLineHoseConnectorDirection.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'rBtnHoseConnectorPropertyUnit
        '
        Me.rBtnHoseConnectorPropertyUnit.AccessibleName = "rBtnHoseConnectorPropertyUnit"
        Me.rBtnHoseConnectorPropertyUnit.AutoSize = True
        Me.rBtnHoseConnectorPropertyUnit.Location = New System.Drawing.Point(20, 256)
        Me.rBtnHoseConnectorPropertyUnit.Name = "rBtnHoseConnectorPropertyUnit"
        Me.rBtnHoseConnectorPropertyUnit.Size = New System.Drawing.Size(151, 17)
        Me.rBtnHoseConnectorPropertyUnit.TabIndex = 140
        Me.rBtnHoseConnectorPropertyUnit.Text = "Display with property value"
        Me.rBtnHoseConnectorPropertyUnit.UseVisualStyleBackColor = True
        '
        'rBtnHoseConnectorHeaderUnit
        '
        Me.rBtnHoseConnectorHeaderUnit.AccessibleName = "rBtnHoseConnectorHeaderUnit"
        Me.rBtnHoseConnectorHeaderUnit.AutoSize = True
        Me.rBtnHoseConnectorHeaderUnit.Location = New System.Drawing.Point(20, 233)
        Me.rBtnHoseConnectorHeaderUnit.Name = "rBtnHoseConnectorHeaderUnit"
        Me.rBtnHoseConnectorHeaderUnit.Size = New System.Drawing.Size(154, 17)
        Me.rBtnHoseConnectorHeaderUnit.TabIndex = 139
        Me.rBtnHoseConnectorHeaderUnit.Text = "Display with column header"
        Me.rBtnHoseConnectorHeaderUnit.UseVisualStyleBackColor = True
        '
        'HoseConnectorDataGridColumnView
        '
        Me.HoseConnectorDataGridColumnView.AccessibleName = "HoseConnectorDataGridColumnView"
        Me.HoseConnectorDataGridColumnView.AllowUserToAddRows = False
        Me.HoseConnectorDataGridColumnView.AllowUserToDeleteRows = False
        Me.HoseConnectorDataGridColumnView.AllowUserToResizeRows = False
        Me.HoseConnectorDataGridColumnView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.HoseConnectorDataGridColumnView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.HoseConnectorDataGridColumnView.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle35.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle35.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle35.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle35.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle35.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.HoseConnectorDataGridColumnView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle35
        Me.HoseConnectorDataGridColumnView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.HoseConnectorDataGridColumnView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28})
        Me.HoseConnectorDataGridColumnView.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle42.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle42.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle42.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle42.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle42.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle42.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.HoseConnectorDataGridColumnView.DefaultCellStyle = DataGridViewCellStyle42
        Me.HoseConnectorDataGridColumnView.Location = New System.Drawing.Point(5, 20)
        Me.HoseConnectorDataGridColumnView.Name = "HoseConnectorDataGridColumnView"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.HoseConnectorDataGridColumnView.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.HoseConnectorDataGridColumnView.RowHeadersVisible = False
        Me.HoseConnectorDataGridColumnView.RowHeadersWidth = 20
        Me.HoseConnectorDataGridColumnView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HoseConnectorDataGridColumnView.Size = New System.Drawing.Size(417, 178)
        Me.HoseConnectorDataGridColumnView.TabIndex = 138
        Me.HoseConnectorDataGridColumnView.TabStop = False
        '
        'DataGridViewTextBoxColumn25
        '
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridViewTextBoxColumn25.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTextBoxColumn25.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn25.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn25.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn25.Visible = False
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn26.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn26.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn27.HeaderText = "Alignment"
        Me.DataGridViewTextBoxColumn27.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn27.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.FillWeight = 101.5228!
        Me.DataGridViewTextBoxColumn28.HeaderText = "Width"
        Me.DataGridViewTextBoxColumn28.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GrpLineHoseConnectorHeading
        '
        Me.GrpLineHoseConnectorHeading.AccessibleName = "GrpLineHoseConnectorHeading"
        Me.GrpLineHoseConnectorHeading.Caption = "Heading"
        Me.GrpLineHoseConnectorHeading.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLineHoseConnectorHeading.Location = New System.Drawing.Point(280, 207)
        Me.GrpLineHoseConnectorHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLineHoseConnectorHeading.Name = "GrpLineHoseConnectorHeading"
        Me.GrpLineHoseConnectorHeading.Size = New System.Drawing.Size(174, 19)
        Me.GrpLineHoseConnectorHeading.TabIndex = 135
        Me.GrpLineHoseConnectorHeading.TabStop = False
        Me.GrpLineHoseConnectorHeading.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'HoseConnectorChkUpperCase
        '
        Me.HoseConnectorChkUpperCase.AccessibleName = "HoseConnectorChkUpperCase"
        Me.HoseConnectorChkUpperCase.AutoSize = True
        Me.HoseConnectorChkUpperCase.Location = New System.Drawing.Point(20, 297)
        Me.HoseConnectorChkUpperCase.Name = "HoseConnectorChkUpperCase"
        Me.HoseConnectorChkUpperCase.Size = New System.Drawing.Size(130, 17)
        Me.HoseConnectorChkUpperCase.TabIndex = 128
        Me.HoseConnectorChkUpperCase.Text = "Display in Upper Case"
        Me.HoseConnectorChkUpperCase.UseVisualStyleBackColor = True
        '
        'GrpLineHoseConnectorText
        '
        Me.GrpLineHoseConnectorText.AccessibleName = "GrpLineHoseConnectorText"
        Me.GrpLineHoseConnectorText.Caption = "Text"
        Me.GrpLineHoseConnectorText.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLineHoseConnectorText.Location = New System.Drawing.Point(4, 275)
        Me.GrpLineHoseConnectorText.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLineHoseConnectorText.Name = "GrpLineHoseConnectorText"
        Me.GrpLineHoseConnectorText.Size = New System.Drawing.Size(187, 19)
        Me.GrpLineHoseConnectorText.TabIndex = 127
        Me.GrpLineHoseConnectorText.TabStop = False
        Me.GrpLineHoseConnectorText.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'HoseConnectorTextSize
        '
        Me.HoseConnectorTextSize.AccessibleName = "HoseConnectorTextSize"
        Me.HoseConnectorTextSize.DecimalPlaces = 2
        Me.HoseConnectorTextSize.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.HoseConnectorTextSize.InterceptArrowKeys = False
        Me.HoseConnectorTextSize.Location = New System.Drawing.Point(91, 319)
        Me.HoseConnectorTextSize.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HoseConnectorTextSize.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.HoseConnectorTextSize.Name = "HoseConnectorTextSize"
        Me.HoseConnectorTextSize.Size = New System.Drawing.Size(64, 20)
        Me.HoseConnectorTextSize.TabIndex = 124
        Me.HoseConnectorTextSize.Value = New Decimal(New Integer() {13, 0, 0, 131072})
        '
        'LblHoseConnectorSize
        '
        Me.LblHoseConnectorSize.AccessibleName = "LblHoseConnectorSize"
        Me.LblHoseConnectorSize.AutoSize = True
        Me.LblHoseConnectorSize.BackColor = System.Drawing.Color.Transparent
        Me.LblHoseConnectorSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblHoseConnectorSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHoseConnectorSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblHoseConnectorSize.Location = New System.Drawing.Point(19, 322)
        Me.LblHoseConnectorSize.Name = "LblHoseConnectorSize"
        Me.LblHoseConnectorSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblHoseConnectorSize.Size = New System.Drawing.Size(27, 13)
        Me.LblHoseConnectorSize.TabIndex = 125
        Me.LblHoseConnectorSize.Text = "Size"
        Me.LblHoseConnectorSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblHoseConnectorUnit
        '
        Me.LblHoseConnectorUnit.AccessibleName = "LblHoseConnectorInch"
        Me.LblHoseConnectorUnit.AutoSize = True
        Me.LblHoseConnectorUnit.BackColor = System.Drawing.Color.Transparent
        Me.LblHoseConnectorUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblHoseConnectorUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHoseConnectorUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblHoseConnectorUnit.Location = New System.Drawing.Point(161, 322)
        Me.LblHoseConnectorUnit.Name = "LblHoseConnectorUnit"
        Me.LblHoseConnectorUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblHoseConnectorUnit.Size = New System.Drawing.Size(27, 13)
        Me.LblHoseConnectorUnit.TabIndex = 126
        Me.LblHoseConnectorUnit.Text = "inch"
        '
        'GrpLineHoseConnectorUnits
        '
        Me.GrpLineHoseConnectorUnits.AccessibleName = "GrpLineHoseConnectorUnits"
        Me.GrpLineHoseConnectorUnits.Caption = "Unit"
        Me.GrpLineHoseConnectorUnits.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLineHoseConnectorUnits.Location = New System.Drawing.Point(4, 207)
        Me.GrpLineHoseConnectorUnits.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLineHoseConnectorUnits.Name = "GrpLineHoseConnectorUnits"
        Me.GrpLineHoseConnectorUnits.Size = New System.Drawing.Size(191, 19)
        Me.GrpLineHoseConnectorUnits.TabIndex = 45
        Me.GrpLineHoseConnectorUnits.TabStop = False
        Me.GrpLineHoseConnectorUnits.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'HoseConnectorPanel
        '
        Me.HoseConnectorPanel.AccessibleName = "HoseConnectorPanel"
        Me.HoseConnectorPanel.Controls.Add(Me.HoseConnectorMoveUpBtn)
        Me.HoseConnectorPanel.Controls.Add(Me.HoseConnectorMoveDownBtn)
        Me.HoseConnectorPanel.Controls.Add(Me.HoseConnectorAddNewBtn)
        Me.HoseConnectorPanel.Controls.Add(Me.HoseConnectorDeleteColumnBtn)
        Me.HoseConnectorPanel.Location = New System.Drawing.Point(429, 20)
        Me.HoseConnectorPanel.Name = "HoseConnectorPanel"
        Me.HoseConnectorPanel.Size = New System.Drawing.Size(32, 177)
        Me.HoseConnectorPanel.TabIndex = 24
        '
        'HoseConnectorMoveUpBtn
        '
        Me.HoseConnectorMoveUpBtn.AccessibleName = "HoseConnectorMoveUpBtn"
        Me.HoseConnectorMoveUpBtn.Image = My.Resources.Resources.Move_Up_copy
        Me.HoseConnectorMoveUpBtn.Location = New System.Drawing.Point(0, 105)
        Me.HoseConnectorMoveUpBtn.Name = "HoseConnectorMoveUpBtn"
        Me.HoseConnectorMoveUpBtn.Size = New System.Drawing.Size(29, 27)
        Me.HoseConnectorMoveUpBtn.TabIndex = 1
        Me.HoseConnectorMoveUpBtn.UseVisualStyleBackColor = True
        '
        'HoseConnectorMoveDownBtn
        '
        Me.HoseConnectorMoveDownBtn.AccessibleName = "HoseConnectorMoveDownBtn"
        Me.HoseConnectorMoveDownBtn.Image = My.Resources.Resources.Move_down_copy
        Me.HoseConnectorMoveDownBtn.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.HoseConnectorMoveDownBtn.Location = New System.Drawing.Point(0, 140)
        Me.HoseConnectorMoveDownBtn.Name = "HoseConnectorMoveDownBtn"
        Me.HoseConnectorMoveDownBtn.Size = New System.Drawing.Size(29, 27)
        Me.HoseConnectorMoveDownBtn.TabIndex = 2
        Me.HoseConnectorMoveDownBtn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.HoseConnectorMoveDownBtn.UseVisualStyleBackColor = True
        '
        'HoseConnectorAddNewBtn
        '
        Me.HoseConnectorAddNewBtn.AccessibleName = "HoseConnectorAddNewBtn"
        Me.HoseConnectorAddNewBtn.BackColor = System.Drawing.Color.Transparent
        Me.HoseConnectorAddNewBtn.Image = My.Resources.Resources.New_copy
        Me.HoseConnectorAddNewBtn.Location = New System.Drawing.Point(0, 35)
        Me.HoseConnectorAddNewBtn.Name = "HoseConnectorAddNewBtn"
        Me.HoseConnectorAddNewBtn.Size = New System.Drawing.Size(29, 27)
        Me.HoseConnectorAddNewBtn.TabIndex = 0
        Me.HoseConnectorAddNewBtn.UseVisualStyleBackColor = False
        '
        'HoseConnectorDeleteColumnBtn
        '
        Me.HoseConnectorDeleteColumnBtn.AccessibleName = "HoseConnectorDeleteColumnBtn"
        Me.HoseConnectorDeleteColumnBtn.BackColor = System.Drawing.Color.Transparent
        Me.HoseConnectorDeleteColumnBtn.Image = My.Resources.Resources.DeleteSmall
        Me.HoseConnectorDeleteColumnBtn.Location = New System.Drawing.Point(0, 70)
        Me.HoseConnectorDeleteColumnBtn.Name = "HoseConnectorDeleteColumnBtn"
        Me.HoseConnectorDeleteColumnBtn.Size = New System.Drawing.Size(29, 27)
        Me.HoseConnectorDeleteColumnBtn.TabIndex = 0
        Me.HoseConnectorDeleteColumnBtn.UseVisualStyleBackColor = False
        '
        'Pipe_TubeListGroup
        '
        Me.Pipe_TubeListGroup.AccessibleName = "Pipe_TubeListGroup"
        Me.Pipe_TubeListGroup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pipe_TubeListGroup.Controls.Add(Me.HeadingCtlPipe_Tube)
        Me.Pipe_TubeListGroup.Controls.Add(Me.Pipe_TubePanel1)
        Me.Pipe_TubeListGroup.Controls.Add(Me.rBtnPipe_TubePropertyUnit)
        Me.Pipe_TubeListGroup.Controls.Add(Me.rBtnPipe_TubeHeaderUnit)
        Me.Pipe_TubeListGroup.Controls.Add(Me.Pipe_TubeDataGridColumnView)
        Me.Pipe_TubeListGroup.Controls.Add(Me.GrpLinePipe_TubeHeading)
        Me.Pipe_TubeListGroup.Controls.Add(Me.Pipe_TubeChkUpperCase)
        Me.Pipe_TubeListGroup.Controls.Add(Me.GrpLinePipe_TubeText)
        Me.Pipe_TubeListGroup.Controls.Add(Me.Pipe_TubeTextSize)
        Me.Pipe_TubeListGroup.Controls.Add(Me.LblPipe_TubeSize)
        Me.Pipe_TubeListGroup.Controls.Add(Me.LblPipe_TubeUnit)
        Me.Pipe_TubeListGroup.Controls.Add(Me.GrpLinePipe_TubeUnit)
        Me.Pipe_TubeListGroup.Controls.Add(Me.Pipe_TubePanel)
        Me.Pipe_TubeListGroup.Location = New System.Drawing.Point(624, 5)
        Me.Pipe_TubeListGroup.Name = "Pipe_TubeListGroup"
        Me.Pipe_TubeListGroup.Size = New System.Drawing.Size(474, 440)
        Me.Pipe_TubeListGroup.TabIndex = 153
        Me.Pipe_TubeListGroup.TabStop = False
        Me.Pipe_TubeListGroup.Text = "Pipe && Tube"
        '
        'HeadingCtlPipe_Tube
        '
        Me.HeadingCtlPipe_Tube.AccessibleName = "HeadingCtlPipe_Tube"
        Me.HeadingCtlPipe_Tube.AutoSize = True
        Me.HeadingCtlPipe_Tube.BackColor = System.Drawing.Color.Transparent
        Me.HeadingCtlPipe_Tube.Location = New System.Drawing.Point(325, 225)
        Me.HeadingCtlPipe_Tube.Margin = New System.Windows.Forms.Padding(4)
        Me.HeadingCtlPipe_Tube.MaximumSize = New System.Drawing.Size(54, 183)
        Me.HeadingCtlPipe_Tube.MinimumSize = New System.Drawing.Size(54, 48)
        Me.HeadingCtlPipe_Tube.Name = "HeadingCtlPipe_Tube"
        Me.HeadingCtlPipe_Tube.Size = New System.Drawing.Size(54, 48)
        Me.HeadingCtlPipe_Tube.TabIndex = 142
        '
        'Pipe_TubePanel1
        '
        Me.Pipe_TubePanel1.AccessibleName = "Pipe_TubePanel1"
        Me.Pipe_TubePanel1.Controls.Add(Me.rBtnPipe_TubeAscending)
        Me.Pipe_TubePanel1.Controls.Add(Me.rbtnPipe_TubeDescending)
        Me.Pipe_TubePanel1.Controls.Add(Me.GrpLinePipe_TubeDirection)
        Me.Pipe_TubePanel1.Location = New System.Drawing.Point(277, 275)
        Me.Pipe_TubePanel1.Name = "Pipe_TubePanel1"
        Me.Pipe_TubePanel1.Size = New System.Drawing.Size(185, 71)
        Me.Pipe_TubePanel1.TabIndex = 141
        '
        'rBtnPipe_TubeAscending
        '
        Me.rBtnPipe_TubeAscending.AccessibleName = "rBtnPipe_TubeAscending"
        Me.rBtnPipe_TubeAscending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnPipe_TubeAscending.Image = My.Resources.Resources.Direction1
        Me.rBtnPipe_TubeAscending.Location = New System.Drawing.Point(48, 19)
        Me.rBtnPipe_TubeAscending.Name = "rBtnPipe_TubeAscending"
        Me.rBtnPipe_TubeAscending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnPipe_TubeAscending.TabIndex = 145
        Me.rBtnPipe_TubeAscending.UseVisualStyleBackColor = True
        '
        'rbtnPipe_TubeDescending
        '
        Me.rbtnPipe_TubeDescending.AccessibleName = "rbtnPipe_TubeDescending"
        Me.rbtnPipe_TubeDescending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnPipe_TubeDescending.Image = My.Resources.Resources.Direction2
        Me.rbtnPipe_TubeDescending.Location = New System.Drawing.Point(94, 19)
        Me.rbtnPipe_TubeDescending.Name = "rbtnPipe_TubeDescending"
        Me.rbtnPipe_TubeDescending.Size = New System.Drawing.Size(32, 32)
        Me.rbtnPipe_TubeDescending.TabIndex = 144
        Me.rbtnPipe_TubeDescending.UseVisualStyleBackColor = True
        '
        'GrpLinePipe_TubeDirection
        '
        Me.GrpLinePipe_TubeDirection.AccessibleName = "GrpLinePipe_TubeDirection"
        Me.GrpLinePipe_TubeDirection.Caption = "Direction"
        Me.GrpLinePipe_TubeDirection.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLinePipe_TubeDirection.Location = New System.Drawing.Point(4, 0)
        Me.GrpLinePipe_TubeDirection.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLinePipe_TubeDirection.Name = "GrpLinePipe_TubeDirection"
        Me.GrpLinePipe_TubeDirection.Size = New System.Drawing.Size(174, 19)
        Me.GrpLinePipe_TubeDirection.TabIndex = 143
        Me.GrpLinePipe_TubeDirection.TabStop = False
        Me.GrpLinePipe_TubeDirection.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'rBtnPipe_TubePropertyUnit
        '
        Me.rBtnPipe_TubePropertyUnit.AccessibleName = "rBtnPipe_TubePropertyUnit"
        Me.rBtnPipe_TubePropertyUnit.AutoSize = True
        Me.rBtnPipe_TubePropertyUnit.Location = New System.Drawing.Point(20, 256)
        Me.rBtnPipe_TubePropertyUnit.Name = "rBtnPipe_TubePropertyUnit"
        Me.rBtnPipe_TubePropertyUnit.Size = New System.Drawing.Size(151, 17)
        Me.rBtnPipe_TubePropertyUnit.TabIndex = 140
        Me.rBtnPipe_TubePropertyUnit.Text = "Display with property value"
        Me.rBtnPipe_TubePropertyUnit.UseVisualStyleBackColor = True
        '
        'rBtnPipe_TubeHeaderUnit
        '
        Me.rBtnPipe_TubeHeaderUnit.AccessibleName = "rBtnPipe_TubeHeaderUnit"
        Me.rBtnPipe_TubeHeaderUnit.AutoSize = True
        Me.rBtnPipe_TubeHeaderUnit.Location = New System.Drawing.Point(20, 233)
        Me.rBtnPipe_TubeHeaderUnit.Name = "rBtnPipe_TubeHeaderUnit"
        Me.rBtnPipe_TubeHeaderUnit.Size = New System.Drawing.Size(154, 17)
        Me.rBtnPipe_TubeHeaderUnit.TabIndex = 139
        Me.rBtnPipe_TubeHeaderUnit.Text = "Display with column header"
        Me.rBtnPipe_TubeHeaderUnit.UseVisualStyleBackColor = True
        '
        'Pipe_TubeDataGridColumnView
        '
        Me.Pipe_TubeDataGridColumnView.AccessibleName = "Pipe_TubeDataGridColumnView"
        Me.Pipe_TubeDataGridColumnView.AllowUserToAddRows = False
        Me.Pipe_TubeDataGridColumnView.AllowUserToDeleteRows = False
        Me.Pipe_TubeDataGridColumnView.AllowUserToResizeRows = False
        Me.Pipe_TubeDataGridColumnView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.Pipe_TubeDataGridColumnView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.Pipe_TubeDataGridColumnView.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle37.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle37.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle37.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle37.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Pipe_TubeDataGridColumnView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle37
        Me.Pipe_TubeDataGridColumnView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Pipe_TubeDataGridColumnView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9})
        Me.Pipe_TubeDataGridColumnView.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Pipe_TubeDataGridColumnView.DefaultCellStyle = DataGridViewCellStyle15
        Me.Pipe_TubeDataGridColumnView.Location = New System.Drawing.Point(5, 20)
        Me.Pipe_TubeDataGridColumnView.Name = "Pipe_TubeDataGridColumnView"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Pipe_TubeDataGridColumnView.RowHeadersDefaultCellStyle = DataGridViewCellStyle17
        Me.Pipe_TubeDataGridColumnView.RowHeadersVisible = False
        Me.Pipe_TubeDataGridColumnView.RowHeadersWidth = 20
        Me.Pipe_TubeDataGridColumnView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Pipe_TubeDataGridColumnView.Size = New System.Drawing.Size(417, 178)
        Me.Pipe_TubeDataGridColumnView.TabIndex = 138
        Me.Pipe_TubeDataGridColumnView.TabStop = False
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn3.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn3.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Visible = False
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn7.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn8.HeaderText = "Alignment"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.FillWeight = 101.5228!
        Me.DataGridViewTextBoxColumn9.HeaderText = "Width"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GrpLinePipe_TubeHeading
        '
        Me.GrpLinePipe_TubeHeading.AccessibleName = "GrpLinePipe_TubeHeading"
        Me.GrpLinePipe_TubeHeading.Caption = "Heading"
        Me.GrpLinePipe_TubeHeading.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLinePipe_TubeHeading.Location = New System.Drawing.Point(280, 207)
        Me.GrpLinePipe_TubeHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLinePipe_TubeHeading.Name = "GrpLinePipe_TubeHeading"
        Me.GrpLinePipe_TubeHeading.Size = New System.Drawing.Size(174, 19)
        Me.GrpLinePipe_TubeHeading.TabIndex = 135
        Me.GrpLinePipe_TubeHeading.TabStop = False
        Me.GrpLinePipe_TubeHeading.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'Pipe_TubeChkUpperCase
        '
        Me.Pipe_TubeChkUpperCase.AccessibleName = "Pipe_TubeChkUpperCase"
        Me.Pipe_TubeChkUpperCase.AutoSize = True
        Me.Pipe_TubeChkUpperCase.Location = New System.Drawing.Point(20, 297)
        Me.Pipe_TubeChkUpperCase.Name = "Pipe_TubeChkUpperCase"
        Me.Pipe_TubeChkUpperCase.Size = New System.Drawing.Size(130, 17)
        Me.Pipe_TubeChkUpperCase.TabIndex = 128
        Me.Pipe_TubeChkUpperCase.Text = "Display in Upper Case"
        Me.Pipe_TubeChkUpperCase.UseVisualStyleBackColor = True
        '
        'GrpLinePipe_TubeText
        '
        Me.GrpLinePipe_TubeText.AccessibleName = "GrpLinePipe_TubeText"
        Me.GrpLinePipe_TubeText.Caption = "Text"
        Me.GrpLinePipe_TubeText.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLinePipe_TubeText.Location = New System.Drawing.Point(4, 275)
        Me.GrpLinePipe_TubeText.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLinePipe_TubeText.Name = "GrpLinePipe_TubeText"
        Me.GrpLinePipe_TubeText.Size = New System.Drawing.Size(187, 19)
        Me.GrpLinePipe_TubeText.TabIndex = 127
        Me.GrpLinePipe_TubeText.TabStop = False
        Me.GrpLinePipe_TubeText.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'Pipe_TubeTextSize
        '
        Me.Pipe_TubeTextSize.AccessibleName = "Pipe_TubeTextSize"
        Me.Pipe_TubeTextSize.DecimalPlaces = 2
        Me.Pipe_TubeTextSize.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Pipe_TubeTextSize.InterceptArrowKeys = False
        Me.Pipe_TubeTextSize.Location = New System.Drawing.Point(91, 319)
        Me.Pipe_TubeTextSize.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Pipe_TubeTextSize.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Pipe_TubeTextSize.Name = "Pipe_TubeTextSize"
        Me.Pipe_TubeTextSize.Size = New System.Drawing.Size(64, 20)
        Me.Pipe_TubeTextSize.TabIndex = 124
        Me.Pipe_TubeTextSize.Value = New Decimal(New Integer() {13, 0, 0, 131072})
        '
        'LblPipe_TubeSize
        '
        Me.LblPipe_TubeSize.AccessibleName = "LblPipe_TubeSize"
        Me.LblPipe_TubeSize.AutoSize = True
        Me.LblPipe_TubeSize.BackColor = System.Drawing.Color.Transparent
        Me.LblPipe_TubeSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblPipe_TubeSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPipe_TubeSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblPipe_TubeSize.Location = New System.Drawing.Point(19, 322)
        Me.LblPipe_TubeSize.Name = "LblPipe_TubeSize"
        Me.LblPipe_TubeSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblPipe_TubeSize.Size = New System.Drawing.Size(27, 13)
        Me.LblPipe_TubeSize.TabIndex = 125
        Me.LblPipe_TubeSize.Text = "Size"
        Me.LblPipe_TubeSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblPipe_TubeUnit
        '
        Me.LblPipe_TubeUnit.AccessibleName = "LblPipe_TubeUnit"
        Me.LblPipe_TubeUnit.AutoSize = True
        Me.LblPipe_TubeUnit.BackColor = System.Drawing.Color.Transparent
        Me.LblPipe_TubeUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblPipe_TubeUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPipe_TubeUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblPipe_TubeUnit.Location = New System.Drawing.Point(161, 322)
        Me.LblPipe_TubeUnit.Name = "LblPipe_TubeUnit"
        Me.LblPipe_TubeUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblPipe_TubeUnit.Size = New System.Drawing.Size(27, 13)
        Me.LblPipe_TubeUnit.TabIndex = 126
        Me.LblPipe_TubeUnit.Text = "inch"
        '
        'GrpLinePipe_TubeUnit
        '
        Me.GrpLinePipe_TubeUnit.AccessibleName = "GrpLinePipe_TubeUnit"
        Me.GrpLinePipe_TubeUnit.Caption = "Unit"
        Me.GrpLinePipe_TubeUnit.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLinePipe_TubeUnit.Location = New System.Drawing.Point(4, 207)
        Me.GrpLinePipe_TubeUnit.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLinePipe_TubeUnit.Name = "GrpLinePipe_TubeUnit"
        Me.GrpLinePipe_TubeUnit.Size = New System.Drawing.Size(191, 19)
        Me.GrpLinePipe_TubeUnit.TabIndex = 45
        Me.GrpLinePipe_TubeUnit.TabStop = False
        Me.GrpLinePipe_TubeUnit.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'Pipe_TubePanel
        '
        Me.Pipe_TubePanel.AccessibleName = "Pipe_TubePanel"
        Me.Pipe_TubePanel.Controls.Add(Me.Pipe_TubeMoveUpBtn)
        Me.Pipe_TubePanel.Controls.Add(Me.Pipe_TubeMoveDownBtn)
        Me.Pipe_TubePanel.Controls.Add(Me.Pipe_TubeAddNewBtn)
        Me.Pipe_TubePanel.Controls.Add(Me.Pipe_TubeDeleteColumnBtn)
        Me.Pipe_TubePanel.Location = New System.Drawing.Point(429, 20)
        Me.Pipe_TubePanel.Name = "Pipe_TubePanel"
        Me.Pipe_TubePanel.Size = New System.Drawing.Size(32, 177)
        Me.Pipe_TubePanel.TabIndex = 24
        '
        'Pipe_TubeMoveUpBtn
        '
        Me.Pipe_TubeMoveUpBtn.AccessibleName = "Pipe_TubeMoveUpBtn"
        Me.Pipe_TubeMoveUpBtn.Image = My.Resources.Resources.Move_Up_copy
        Me.Pipe_TubeMoveUpBtn.Location = New System.Drawing.Point(0, 105)
        Me.Pipe_TubeMoveUpBtn.Name = "Pipe_TubeMoveUpBtn"
        Me.Pipe_TubeMoveUpBtn.Size = New System.Drawing.Size(29, 27)
        Me.Pipe_TubeMoveUpBtn.TabIndex = 1
        Me.Pipe_TubeMoveUpBtn.UseVisualStyleBackColor = True
        '
        'Pipe_TubeMoveDownBtn
        '
        Me.Pipe_TubeMoveDownBtn.AccessibleName = "Pipe_TubeMoveDownBtn"
        Me.Pipe_TubeMoveDownBtn.Image = My.Resources.Resources.Move_down_copy
        Me.Pipe_TubeMoveDownBtn.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Pipe_TubeMoveDownBtn.Location = New System.Drawing.Point(0, 140)
        Me.Pipe_TubeMoveDownBtn.Name = "Pipe_TubeMoveDownBtn"
        Me.Pipe_TubeMoveDownBtn.Size = New System.Drawing.Size(29, 27)
        Me.Pipe_TubeMoveDownBtn.TabIndex = 2
        Me.Pipe_TubeMoveDownBtn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Pipe_TubeMoveDownBtn.UseVisualStyleBackColor = True
        '
        'Pipe_TubeAddNewBtn
        '
        Me.Pipe_TubeAddNewBtn.AccessibleName = "Pipe_TubeAddNewBtn"
        Me.Pipe_TubeAddNewBtn.BackColor = System.Drawing.Color.Transparent
        Me.Pipe_TubeAddNewBtn.Image = My.Resources.Resources.New_copy
        Me.Pipe_TubeAddNewBtn.Location = New System.Drawing.Point(0, 35)
        Me.Pipe_TubeAddNewBtn.Name = "Pipe_TubeAddNewBtn"
        Me.Pipe_TubeAddNewBtn.Size = New System.Drawing.Size(29, 27)
        Me.Pipe_TubeAddNewBtn.TabIndex = 0
        Me.Pipe_TubeAddNewBtn.UseVisualStyleBackColor = False
        '
        'Pipe_TubeDeleteColumnBtn
        '
        Me.Pipe_TubeDeleteColumnBtn.AccessibleName = "Pipe_TubeDeleteColumnBtn"
        Me.Pipe_TubeDeleteColumnBtn.BackColor = System.Drawing.Color.Transparent
        Me.Pipe_TubeDeleteColumnBtn.Image = My.Resources.Resources.DeleteSmall
        Me.Pipe_TubeDeleteColumnBtn.Location = New System.Drawing.Point(0, 70)
        Me.Pipe_TubeDeleteColumnBtn.Name = "Pipe_TubeDeleteColumnBtn"
        Me.Pipe_TubeDeleteColumnBtn.Size = New System.Drawing.Size(29, 27)
        Me.Pipe_TubeDeleteColumnBtn.TabIndex = 0
        Me.Pipe_TubeDeleteColumnBtn.UseVisualStyleBackColor = False
        '
        'PartListGroup
        '
        Me.PartListGroup.AccessibleName = "PartListGroup"
        Me.PartListGroup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PartListGroup.Controls.Add(Me.BtnDeletePath)
        Me.PartListGroup.Controls.Add(Me.HeadingCtlPart)
        Me.PartListGroup.Controls.Add(Me.Panel1)
        Me.PartListGroup.Controls.Add(Me.rBtnPartListPropertyUnit)
        Me.PartListGroup.Controls.Add(Me.rBtnPartListHeaderUnit)
        Me.PartListGroup.Controls.Add(Me.PartListDataGridColumnView)
        Me.PartListGroup.Controls.Add(Me.GroupLine16)
        Me.PartListGroup.Controls.Add(Me.PartListChkUpperCase)
        Me.PartListGroup.Controls.Add(Me.GroupLine15)
        Me.PartListGroup.Controls.Add(Me.PartListTextSize)
        Me.PartListGroup.Controls.Add(Me.LblMiscListItems)
        Me.PartListGroup.Controls.Add(Me.LblUnit1)
        Me.PartListGroup.Controls.Add(Me.GroupLine13)
        Me.PartListGroup.Controls.Add(Me.PartListStartColTxt)
        Me.PartListGroup.Controls.Add(Me.PartListStartRowTxt)
        Me.PartListGroup.Controls.Add(Me.PartListExcelPathTxt)
        Me.PartListGroup.Controls.Add(Me.GroupLine11)
        Me.PartListGroup.Controls.Add(Me.Label12)
        Me.PartListGroup.Controls.Add(Me.Label13)
        Me.PartListGroup.Controls.Add(Me.PartListBrowseBtn)
        Me.PartListGroup.Controls.Add(Me.Panel3)
        Me.PartListGroup.Location = New System.Drawing.Point(28, 17)
        Me.PartListGroup.Name = "PartListGroup"
        Me.PartListGroup.Size = New System.Drawing.Size(474, 440)
        Me.PartListGroup.TabIndex = 152
        Me.PartListGroup.TabStop = False
        Me.PartListGroup.Text = "Parts List"
        '
        'BtnDeletePath
        '
        Me.BtnDeletePath.AccessibleName = "BtnDeletePath"
        Me.BtnDeletePath.Enabled = False
        Me.BtnDeletePath.Image = My.Resources.Resources.DeleteSmall
        Me.BtnDeletePath.Location = New System.Drawing.Point(427, 376)
        Me.BtnDeletePath.Name = "BtnDeletePath"
        Me.BtnDeletePath.Size = New System.Drawing.Size(34, 25)
        Me.BtnDeletePath.TabIndex = 10
        Me.ToolTipSettings.SetToolTip(Me.BtnDeletePath, "Clear template path.")
        Me.BtnDeletePath.UseVisualStyleBackColor = True
        '
        'HeadingCtlPart
        '
        Me.HeadingCtlPart.AccessibleName = "HeadingCtlPart"
        Me.HeadingCtlPart.AutoSize = True
        Me.HeadingCtlPart.BackColor = System.Drawing.Color.Transparent
        Me.HeadingCtlPart.Location = New System.Drawing.Point(325, 225)
        Me.HeadingCtlPart.Margin = New System.Windows.Forms.Padding(4)
        Me.HeadingCtlPart.MaximumSize = New System.Drawing.Size(54, 183)
        Me.HeadingCtlPart.MinimumSize = New System.Drawing.Size(54, 48)
        Me.HeadingCtlPart.Name = "HeadingCtlPart"
        Me.HeadingCtlPart.Size = New System.Drawing.Size(54, 48)
        Me.HeadingCtlPart.TabIndex = 142
        '
        'Panel1
        '
        Me.Panel1.AccessibleName = "Panel1"
        Me.Panel1.Controls.Add(Me.rBtnPartListAscending)
        Me.Panel1.Controls.Add(Me.rbtnPartListDescending)
        Me.Panel1.Controls.Add(Me.GroupLine18)
        Me.Panel1.Location = New System.Drawing.Point(277, 275)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(185, 71)
        Me.Panel1.TabIndex = 141
        '
        'rBtnPartListAscending
        '
        Me.rBtnPartListAscending.AccessibleName = "rBtnPartListAscending"
        Me.rBtnPartListAscending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnPartListAscending.Image = My.Resources.Resources.Direction1
        Me.rBtnPartListAscending.Location = New System.Drawing.Point(48, 19)
        Me.rBtnPartListAscending.Name = "rBtnPartListAscending"
        Me.rBtnPartListAscending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnPartListAscending.TabIndex = 145
        Me.rBtnPartListAscending.UseVisualStyleBackColor = True
        '
        'rbtnPartListDescending
        '
        Me.rbtnPartListDescending.AccessibleName = "rbtnPartListDescending"
        Me.rbtnPartListDescending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnPartListDescending.Image = My.Resources.Resources.Direction2
        Me.rbtnPartListDescending.Location = New System.Drawing.Point(94, 19)
        Me.rbtnPartListDescending.Name = "rbtnPartListDescending"
        Me.rbtnPartListDescending.Size = New System.Drawing.Size(32, 32)
        Me.rbtnPartListDescending.TabIndex = 144
        Me.rbtnPartListDescending.UseVisualStyleBackColor = True
        '
        'GroupLine18
        '
        Me.GroupLine18.AccessibleName = "GroupLine18"
        Me.GroupLine18.Caption = "Direction"
        Me.GroupLine18.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine18.Location = New System.Drawing.Point(4, 0)
        Me.GroupLine18.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine18.Name = "GroupLine18"
        Me.GroupLine18.Size = New System.Drawing.Size(174, 19)
        Me.GroupLine18.TabIndex = 143
        Me.GroupLine18.TabStop = False
        Me.GroupLine18.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'rBtnPartListPropertyUnit
        '
        Me.rBtnPartListPropertyUnit.AccessibleName = "rBtnPartListPropertyUnit"
        Me.rBtnPartListPropertyUnit.AutoSize = True
        Me.rBtnPartListPropertyUnit.Location = New System.Drawing.Point(20, 256)
        Me.rBtnPartListPropertyUnit.Name = "rBtnPartListPropertyUnit"
        Me.rBtnPartListPropertyUnit.Size = New System.Drawing.Size(151, 17)
        Me.rBtnPartListPropertyUnit.TabIndex = 140
        Me.rBtnPartListPropertyUnit.Text = "Display with property value"
        Me.rBtnPartListPropertyUnit.UseVisualStyleBackColor = True
        '
        'rBtnPartListHeaderUnit
        '
        Me.rBtnPartListHeaderUnit.AccessibleName = "rBtnPartListHeaderUnit"
        Me.rBtnPartListHeaderUnit.AutoSize = True
        Me.rBtnPartListHeaderUnit.Location = New System.Drawing.Point(20, 233)
        Me.rBtnPartListHeaderUnit.Name = "rBtnPartListHeaderUnit"
        Me.rBtnPartListHeaderUnit.Size = New System.Drawing.Size(154, 17)
        Me.rBtnPartListHeaderUnit.TabIndex = 139
        Me.rBtnPartListHeaderUnit.Text = "Display with column header"
        Me.rBtnPartListHeaderUnit.UseVisualStyleBackColor = True
        '
        'PartListDataGridColumnView
        '
        Me.PartListDataGridColumnView.AccessibleName = "PartListDataGridColumnView"
        Me.PartListDataGridColumnView.AllowUserToAddRows = False
        Me.PartListDataGridColumnView.AllowUserToDeleteRows = False
        Me.PartListDataGridColumnView.AllowUserToResizeRows = False
        Me.PartListDataGridColumnView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PartListDataGridColumnView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.PartListDataGridColumnView.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PartListDataGridColumnView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.PartListDataGridColumnView.ColumnHeadersHeight = 30
        Me.PartListDataGridColumnView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.PartListDataGridColumnView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PropertyName, Me.DisplayName, Me.Alignment, Me.oWidth})
        Me.PartListDataGridColumnView.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PartListDataGridColumnView.DefaultCellStyle = DataGridViewCellStyle2
        Me.PartListDataGridColumnView.Location = New System.Drawing.Point(5, 20)
        Me.PartListDataGridColumnView.Name = "PartListDataGridColumnView"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PartListDataGridColumnView.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PartListDataGridColumnView.RowHeadersVisible = False
        Me.PartListDataGridColumnView.RowHeadersWidth = 20
        Me.PartListDataGridColumnView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PartListDataGridColumnView.Size = New System.Drawing.Size(417, 178)
        Me.PartListDataGridColumnView.TabIndex = 138
        Me.PartListDataGridColumnView.TabStop = False
        '
        'PropertyName
        '
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PropertyName.DefaultCellStyle = DataGridViewCellStyle4
        Me.PropertyName.FillWeight = 99.49239!
        Me.PropertyName.HeaderText = "Property Name"
        Me.PropertyName.MinimumWidth = 85
        Me.PropertyName.Name = "PropertyName"
        Me.PropertyName.ReadOnly = True
        Me.PropertyName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PropertyName.Visible = False
        '
        'DisplayName
        '
        Me.DisplayName.FillWeight = 99.49239!
        Me.DisplayName.HeaderText = "Property Name"
        Me.DisplayName.MinimumWidth = 85
        Me.DisplayName.Name = "DisplayName"
        Me.DisplayName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Alignment
        '
        Me.Alignment.FillWeight = 99.49239!
        Me.Alignment.HeaderText = "Alignment"
        Me.Alignment.MinimumWidth = 40
        Me.Alignment.Name = "Alignment"
        Me.Alignment.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Alignment.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'oWidth
        '
        Me.oWidth.FillWeight = 101.5228!
        Me.oWidth.HeaderText = "Width"
        Me.oWidth.MinimumWidth = 40
        Me.oWidth.Name = "oWidth"
        Me.oWidth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GroupLine16
        '
        Me.GroupLine16.AccessibleName = "GroupLine16"
        Me.GroupLine16.Caption = "Heading"
        Me.GroupLine16.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine16.Location = New System.Drawing.Point(280, 207)
        Me.GroupLine16.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine16.Name = "GroupLine16"
        Me.GroupLine16.Size = New System.Drawing.Size(174, 19)
        Me.GroupLine16.TabIndex = 135
        Me.GroupLine16.TabStop = False
        Me.GroupLine16.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'PartListChkUpperCase
        '
        Me.PartListChkUpperCase.AccessibleName = "PartListChkUpperCase"
        Me.PartListChkUpperCase.AutoSize = True
        Me.PartListChkUpperCase.Location = New System.Drawing.Point(20, 297)
        Me.PartListChkUpperCase.Name = "PartListChkUpperCase"
        Me.PartListChkUpperCase.Size = New System.Drawing.Size(130, 17)
        Me.PartListChkUpperCase.TabIndex = 128
        Me.PartListChkUpperCase.Text = "Display in Upper Case"
        Me.PartListChkUpperCase.UseVisualStyleBackColor = True
        '
        'GroupLine15
        '
        Me.GroupLine15.AccessibleName = "GroupLine15"
        Me.GroupLine15.Caption = "Text"
        Me.GroupLine15.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine15.Location = New System.Drawing.Point(4, 275)
        Me.GroupLine15.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine15.Name = "GroupLine15"
        Me.GroupLine15.Size = New System.Drawing.Size(187, 19)
        Me.GroupLine15.TabIndex = 127
        Me.GroupLine15.TabStop = False
        Me.GroupLine15.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'PartListTextSize
        '
        Me.PartListTextSize.AccessibleName = "PartListTextSize"
        Me.PartListTextSize.DecimalPlaces = 2
        Me.PartListTextSize.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.PartListTextSize.InterceptArrowKeys = False
        Me.PartListTextSize.Location = New System.Drawing.Point(91, 319)
        Me.PartListTextSize.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PartListTextSize.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.PartListTextSize.Name = "PartListTextSize"
        Me.PartListTextSize.Size = New System.Drawing.Size(64, 20)
        Me.PartListTextSize.TabIndex = 124
        Me.PartListTextSize.Value = New Decimal(New Integer() {13, 0, 0, 131072})
        '
        'LblMiscListItems
        '
        Me.LblMiscListItems.AccessibleName = "LblMiscListItems"
        Me.LblMiscListItems.AutoSize = True
        Me.LblMiscListItems.BackColor = System.Drawing.Color.Transparent
        Me.LblMiscListItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblMiscListItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMiscListItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblMiscListItems.Location = New System.Drawing.Point(19, 322)
        Me.LblMiscListItems.Name = "LblMiscListItems"
        Me.LblMiscListItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblMiscListItems.Size = New System.Drawing.Size(27, 13)
        Me.LblMiscListItems.TabIndex = 125
        Me.LblMiscListItems.Text = "Size"
        Me.LblMiscListItems.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblUnit1
        '
        Me.LblUnit1.AccessibleName = "LblUnit1"
        Me.LblUnit1.AutoSize = True
        Me.LblUnit1.BackColor = System.Drawing.Color.Transparent
        Me.LblUnit1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblUnit1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUnit1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblUnit1.Location = New System.Drawing.Point(161, 322)
        Me.LblUnit1.Name = "LblUnit1"
        Me.LblUnit1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblUnit1.Size = New System.Drawing.Size(27, 13)
        Me.LblUnit1.TabIndex = 126
        Me.LblUnit1.Text = "inch"
        '
        'GroupLine13
        '
        Me.GroupLine13.AccessibleName = "GroupLine13"
        Me.GroupLine13.Caption = "Unit"
        Me.GroupLine13.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine13.Location = New System.Drawing.Point(4, 207)
        Me.GroupLine13.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine13.Name = "GroupLine13"
        Me.GroupLine13.Size = New System.Drawing.Size(191, 19)
        Me.GroupLine13.TabIndex = 45
        Me.GroupLine13.TabStop = False
        Me.GroupLine13.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'PartListStartColTxt
        '
        Me.PartListStartColTxt.AccessibleName = "PartListStartColTxt"
        Me.PartListStartColTxt.Location = New System.Drawing.Point(121, 408)
        Me.PartListStartColTxt.Name = "PartListStartColTxt"
        Me.PartListStartColTxt.Size = New System.Drawing.Size(53, 20)
        Me.PartListStartColTxt.TabIndex = 41
        '
        'PartListStartRowTxt
        '
        Me.PartListStartRowTxt.AccessibleName = "PartListStartRowTxt"
        Me.PartListStartRowTxt.Location = New System.Drawing.Point(269, 409)
        Me.PartListStartRowTxt.Name = "PartListStartRowTxt"
        Me.PartListStartRowTxt.Size = New System.Drawing.Size(53, 20)
        Me.PartListStartRowTxt.TabIndex = 42
        '
        'PartListExcelPathTxt
        '
        Me.PartListExcelPathTxt.AccessibleName = "PartListExcelPathTxt"
        Me.PartListExcelPathTxt.BackColor = System.Drawing.SystemColors.HighlightText
        Me.PartListExcelPathTxt.Location = New System.Drawing.Point(4, 378)
        Me.PartListExcelPathTxt.Name = "PartListExcelPathTxt"
        Me.PartListExcelPathTxt.ReadOnly = True
        Me.PartListExcelPathTxt.Size = New System.Drawing.Size(378, 20)
        Me.PartListExcelPathTxt.TabIndex = 39
        '
        'GroupLine11
        '
        Me.GroupLine11.AccessibleName = "GroupLine11"
        Me.GroupLine11.Caption = "Excel template"
        Me.GroupLine11.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine11.Location = New System.Drawing.Point(4, 357)
        Me.GroupLine11.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine11.Name = "GroupLine11"
        Me.GroupLine11.Size = New System.Drawing.Size(458, 18)
        Me.GroupLine11.TabIndex = 38
        Me.GroupLine11.TabStop = False
        Me.GroupLine11.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'Label12
        '
        Me.Label12.AccessibleName = "Label12"
        Me.Label12.Location = New System.Drawing.Point(184, 407)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(79, 23)
        Me.Label12.TabIndex = 44
        Me.Label12.Text = "Start Row"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.AccessibleName = "Label13"
        Me.Label13.Location = New System.Drawing.Point(5, 405)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(110, 23)
        Me.Label13.TabIndex = 43
        Me.Label13.Text = "Start Column"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PartListBrowseBtn
        '
        Me.PartListBrowseBtn.AccessibleName = "PartListBrowseBtn"
        Me.PartListBrowseBtn.Location = New System.Drawing.Point(388, 376)
        Me.PartListBrowseBtn.Name = "PartListBrowseBtn"
        Me.PartListBrowseBtn.Size = New System.Drawing.Size(34, 25)
        Me.PartListBrowseBtn.TabIndex = 40
        Me.PartListBrowseBtn.Text = "..."
        Me.PartListBrowseBtn.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.AccessibleName = "Panel3"
        Me.Panel3.Controls.Add(Me.PartListMoveUpBtn)
        Me.Panel3.Controls.Add(Me.PartListMoveDownBtn)
        Me.Panel3.Controls.Add(Me.PartListAddNewBtn)
        Me.Panel3.Controls.Add(Me.PartListDeleteColumnBtn)
        Me.Panel3.Location = New System.Drawing.Point(429, 20)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(32, 177)
        Me.Panel3.TabIndex = 24
        '
        'PartListMoveUpBtn
        '
        Me.PartListMoveUpBtn.AccessibleName = "PartListMoveUpBtn"
        Me.PartListMoveUpBtn.Image = My.Resources.Resources.Move_Up_copy
        Me.PartListMoveUpBtn.Location = New System.Drawing.Point(0, 105)
        Me.PartListMoveUpBtn.Name = "PartListMoveUpBtn"
        Me.PartListMoveUpBtn.Size = New System.Drawing.Size(29, 27)
        Me.PartListMoveUpBtn.TabIndex = 1
        Me.PartListMoveUpBtn.UseVisualStyleBackColor = True
        '
        'PartListMoveDownBtn
        '
        Me.PartListMoveDownBtn.AccessibleName = "PartListMoveDownBtn"
        Me.PartListMoveDownBtn.Image = My.Resources.Resources.Move_down_copy
        Me.PartListMoveDownBtn.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.PartListMoveDownBtn.Location = New System.Drawing.Point(0, 140)
        Me.PartListMoveDownBtn.Name = "PartListMoveDownBtn"
        Me.PartListMoveDownBtn.Size = New System.Drawing.Size(29, 27)
        Me.PartListMoveDownBtn.TabIndex = 2
        Me.PartListMoveDownBtn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.PartListMoveDownBtn.UseVisualStyleBackColor = True
        '
        'PartListAddNewBtn
        '
        Me.PartListAddNewBtn.AccessibleName = "PartListAddNewBtn"
        Me.PartListAddNewBtn.BackColor = System.Drawing.Color.Transparent
        Me.PartListAddNewBtn.Image = My.Resources.Resources.New_copy
        Me.PartListAddNewBtn.Location = New System.Drawing.Point(0, 35)
        Me.PartListAddNewBtn.Name = "PartListAddNewBtn"
        Me.PartListAddNewBtn.Size = New System.Drawing.Size(29, 27)
        Me.PartListAddNewBtn.TabIndex = 0
        Me.PartListAddNewBtn.UseVisualStyleBackColor = False
        '
        'PartListDeleteColumnBtn
        '
        Me.PartListDeleteColumnBtn.AccessibleName = "PartListDeleteColumnBtn"
        Me.PartListDeleteColumnBtn.BackColor = System.Drawing.Color.Transparent
        Me.PartListDeleteColumnBtn.Image = My.Resources.Resources.DeleteSmall
        Me.PartListDeleteColumnBtn.Location = New System.Drawing.Point(0, 70)
        Me.PartListDeleteColumnBtn.Name = "PartListDeleteColumnBtn"
        Me.PartListDeleteColumnBtn.Size = New System.Drawing.Size(29, 27)
        Me.PartListDeleteColumnBtn.TabIndex = 0
        Me.PartListDeleteColumnBtn.UseVisualStyleBackColor = False
        '
        'ActuationListGroup
        '
        Me.ActuationListGroup.AccessibleName = "ActuationListGroup"
        Me.ActuationListGroup.Controls.Add(Me.HeadingCtlActuation)
        Me.ActuationListGroup.Controls.Add(Me.ActuationDataGridView)
        Me.ActuationListGroup.Controls.Add(Me.rBtnActuationListAscending)
        Me.ActuationListGroup.Controls.Add(Me.rBtnActuationListDescending)
        Me.ActuationListGroup.Controls.Add(Me.GroupLine3)
        Me.ActuationListGroup.Controls.Add(Me.GroupLine5)
        Me.ActuationListGroup.Controls.Add(Me.ActuationListChkUpperCase)
        Me.ActuationListGroup.Controls.Add(Me.GroupLine6)
        Me.ActuationListGroup.Controls.Add(Me.ActuationListTextSize)
        Me.ActuationListGroup.Controls.Add(Me.Label1)
        Me.ActuationListGroup.Controls.Add(Me.LblUnit5)
        Me.ActuationListGroup.Controls.Add(Me.Panel2)
        Me.ActuationListGroup.Location = New System.Drawing.Point(3, 23)
        Me.ActuationListGroup.Name = "ActuationListGroup"
        Me.ActuationListGroup.Size = New System.Drawing.Size(470, 440)
        Me.ActuationListGroup.TabIndex = 154
        Me.ActuationListGroup.TabStop = False
        Me.ActuationListGroup.Text = "Actuation Chart"
        Me.ActuationListGroup.Visible = False
        '
        'HeadingCtlActuation
        '
        Me.HeadingCtlActuation.AccessibleName = "HeadingCtlActuation"
        Me.HeadingCtlActuation.AutoSize = True
        Me.HeadingCtlActuation.BackColor = System.Drawing.Color.Transparent
        Me.HeadingCtlActuation.Location = New System.Drawing.Point(324, 225)
        Me.HeadingCtlActuation.Margin = New System.Windows.Forms.Padding(4)
        Me.HeadingCtlActuation.MaximumSize = New System.Drawing.Size(54, 183)
        Me.HeadingCtlActuation.MinimumSize = New System.Drawing.Size(54, 48)
        Me.HeadingCtlActuation.Name = "HeadingCtlActuation"
        Me.HeadingCtlActuation.Size = New System.Drawing.Size(54, 48)
        Me.HeadingCtlActuation.TabIndex = 151
        '
        'ActuationDataGridView
        '
        Me.ActuationDataGridView.AccessibleName = "ActuationDataGridView"
        Me.ActuationDataGridView.AllowUserToAddRows = False
        Me.ActuationDataGridView.AllowUserToDeleteRows = False
        Me.ActuationDataGridView.AllowUserToResizeRows = False
        Me.ActuationDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ActuationDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.ActuationDataGridView.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ActuationDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.ActuationDataGridView.ColumnHeadersHeight = 30
        Me.ActuationDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.ActuationDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5})
        Me.ActuationDataGridView.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ActuationDataGridView.DefaultCellStyle = DataGridViewCellStyle16
        Me.ActuationDataGridView.Location = New System.Drawing.Point(5, 20)
        Me.ActuationDataGridView.Name = "ActuationDataGridView"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ActuationDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.ActuationDataGridView.RowHeadersVisible = False
        Me.ActuationDataGridView.RowHeadersWidth = 20
        Me.ActuationDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ActuationDataGridView.Size = New System.Drawing.Size(415, 178)
        Me.ActuationDataGridView.TabIndex = 25
        Me.ActuationDataGridView.TabStop = False
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewTextBoxColumn1.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn1.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn2.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Alignment"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.FillWeight = 101.5228!
        Me.DataGridViewTextBoxColumn5.HeaderText = "Width"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'rBtnActuationListAscending
        '
        Me.rBtnActuationListAscending.AccessibleName = "rBtnActuationListAscending"
        Me.rBtnActuationListAscending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnActuationListAscending.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.rBtnActuationListAscending.Image = My.Resources.Resources.Direction1
        Me.rBtnActuationListAscending.Location = New System.Drawing.Point(324, 297)
        Me.rBtnActuationListAscending.Name = "rBtnActuationListAscending"
        Me.rBtnActuationListAscending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnActuationListAscending.TabIndex = 133
        Me.rBtnActuationListAscending.UseVisualStyleBackColor = True
        '
        'rBtnActuationListDescending
        '
        Me.rBtnActuationListDescending.AccessibleName = "rBtnActuationListDescending"
        Me.rBtnActuationListDescending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnActuationListDescending.Image = My.Resources.Resources.Direction2
        Me.rBtnActuationListDescending.Location = New System.Drawing.Point(370, 297)
        Me.rBtnActuationListDescending.Name = "rBtnActuationListDescending"
        Me.rBtnActuationListDescending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnActuationListDescending.TabIndex = 133
        Me.rBtnActuationListDescending.UseVisualStyleBackColor = True
        '
        'GroupLine3
        '
        Me.GroupLine3.AccessibleName = "GroupLine3"
        Me.GroupLine3.Caption = "Direction"
        Me.GroupLine3.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine3.Location = New System.Drawing.Point(280, 278)
        Me.GroupLine3.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine3.Name = "GroupLine3"
        Me.GroupLine3.Size = New System.Drawing.Size(176, 19)
        Me.GroupLine3.TabIndex = 130
        Me.GroupLine3.TabStop = False
        Me.GroupLine3.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'GroupLine5
        '
        Me.GroupLine5.AccessibleName = "GroupLine5"
        Me.GroupLine5.Caption = "Heading"
        Me.GroupLine5.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine5.Location = New System.Drawing.Point(279, 207)
        Me.GroupLine5.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine5.Name = "GroupLine5"
        Me.GroupLine5.Size = New System.Drawing.Size(177, 19)
        Me.GroupLine5.TabIndex = 129
        Me.GroupLine5.TabStop = False
        Me.GroupLine5.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'ActuationListChkUpperCase
        '
        Me.ActuationListChkUpperCase.AccessibleName = "ActuationListChkUpperCase"
        Me.ActuationListChkUpperCase.AutoSize = True
        Me.ActuationListChkUpperCase.Location = New System.Drawing.Point(20, 231)
        Me.ActuationListChkUpperCase.Name = "ActuationListChkUpperCase"
        Me.ActuationListChkUpperCase.Size = New System.Drawing.Size(130, 17)
        Me.ActuationListChkUpperCase.TabIndex = 128
        Me.ActuationListChkUpperCase.Text = "Display in Upper Case"
        Me.ActuationListChkUpperCase.UseVisualStyleBackColor = True
        '
        'GroupLine6
        '
        Me.GroupLine6.AccessibleName = "GroupLine6"
        Me.GroupLine6.Caption = "Text"
        Me.GroupLine6.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine6.Location = New System.Drawing.Point(4, 207)
        Me.GroupLine6.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine6.Name = "GroupLine6"
        Me.GroupLine6.Size = New System.Drawing.Size(191, 19)
        Me.GroupLine6.TabIndex = 127
        Me.GroupLine6.TabStop = False
        Me.GroupLine6.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'ActuationListTextSize
        '
        Me.ActuationListTextSize.AccessibleName = "ActuationListTextSize"
        Me.ActuationListTextSize.DecimalPlaces = 2
        Me.ActuationListTextSize.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.ActuationListTextSize.InterceptArrowKeys = False
        Me.ActuationListTextSize.Location = New System.Drawing.Point(91, 254)
        Me.ActuationListTextSize.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.ActuationListTextSize.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.ActuationListTextSize.Name = "ActuationListTextSize"
        Me.ActuationListTextSize.Size = New System.Drawing.Size(64, 20)
        Me.ActuationListTextSize.TabIndex = 124
        Me.ActuationListTextSize.Value = New Decimal(New Integer() {13, 0, 0, 131072})
        '
        'Label1
        '
        Me.Label1.AccessibleName = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(17, 255)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(27, 13)
        Me.Label1.TabIndex = 125
        Me.Label1.Text = "Size"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblUnit5
        '
        Me.LblUnit5.AccessibleName = "LblUnit5"
        Me.LblUnit5.AutoSize = True
        Me.LblUnit5.BackColor = System.Drawing.Color.Transparent
        Me.LblUnit5.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblUnit5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUnit5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblUnit5.Location = New System.Drawing.Point(161, 257)
        Me.LblUnit5.Name = "LblUnit5"
        Me.LblUnit5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblUnit5.Size = New System.Drawing.Size(27, 13)
        Me.LblUnit5.TabIndex = 126
        Me.LblUnit5.Text = "inch"
        '
        'Panel2
        '
        Me.Panel2.AccessibleName = "Panel2"
        Me.Panel2.Controls.Add(Me.ActuationListMoveUpBtn)
        Me.Panel2.Controls.Add(Me.ActuationListMoveDownBtn)
        Me.Panel2.Location = New System.Drawing.Point(426, 20)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(32, 178)
        Me.Panel2.TabIndex = 24
        '
        'ActuationListMoveUpBtn
        '
        Me.ActuationListMoveUpBtn.AccessibleName = "ActuationListMoveUpBtn"
        Me.ActuationListMoveUpBtn.Image = My.Resources.Resources.Move_Up_copy
        Me.ActuationListMoveUpBtn.Location = New System.Drawing.Point(0, 70)
        Me.ActuationListMoveUpBtn.Name = "ActuationListMoveUpBtn"
        Me.ActuationListMoveUpBtn.Size = New System.Drawing.Size(29, 27)
        Me.ActuationListMoveUpBtn.TabIndex = 1
        Me.ActuationListMoveUpBtn.UseVisualStyleBackColor = True
        '
        'ActuationListMoveDownBtn
        '
        Me.ActuationListMoveDownBtn.AccessibleName = "ActuationListMoveDownBtn"
        Me.ActuationListMoveDownBtn.Image = My.Resources.Resources.Move_down_copy
        Me.ActuationListMoveDownBtn.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ActuationListMoveDownBtn.Location = New System.Drawing.Point(0, 105)
        Me.ActuationListMoveDownBtn.Name = "ActuationListMoveDownBtn"
        Me.ActuationListMoveDownBtn.Size = New System.Drawing.Size(29, 27)
        Me.ActuationListMoveDownBtn.TabIndex = 2
        Me.ActuationListMoveDownBtn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ActuationListMoveDownBtn.UseVisualStyleBackColor = True
        '
        'PortListGroup
        '
        Me.PortListGroup.AccessibleName = "PortListGroup"
        Me.PortListGroup.Controls.Add(Me.HeadingCtlPort)
        Me.PortListGroup.Controls.Add(Me.Panel8)
        Me.PortListGroup.Controls.Add(Me.rBtnPortListPropertyUnit)
        Me.PortListGroup.Controls.Add(Me.rBtnPortListHeaderUnit)
        Me.PortListGroup.Controls.Add(Me.GroupLine23)
        Me.PortListGroup.Controls.Add(Me.PortListChkUpperCase)
        Me.PortListGroup.Controls.Add(Me.GroupLine24)
        Me.PortListGroup.Controls.Add(Me.PortListTextSize)
        Me.PortListGroup.Controls.Add(Me.Label11)
        Me.PortListGroup.Controls.Add(Me.LblUnit4)
        Me.PortListGroup.Controls.Add(Me.GroupLine25)
        Me.PortListGroup.Controls.Add(Me.PortListDataGridView)
        Me.PortListGroup.Controls.Add(Me.Panel4)
        Me.PortListGroup.Location = New System.Drawing.Point(528, 17)
        Me.PortListGroup.Name = "PortListGroup"
        Me.PortListGroup.Size = New System.Drawing.Size(470, 440)
        Me.PortListGroup.TabIndex = 153
        Me.PortListGroup.TabStop = False
        Me.PortListGroup.Text = "Ports List"
        Me.PortListGroup.Visible = False
        '
        'HeadingCtlPort
        '
        Me.HeadingCtlPort.AccessibleName = "HeadingCtlPort"
        Me.HeadingCtlPort.AutoSize = True
        Me.HeadingCtlPort.BackColor = System.Drawing.Color.Transparent
        Me.HeadingCtlPort.Location = New System.Drawing.Point(323, 230)
        Me.HeadingCtlPort.Margin = New System.Windows.Forms.Padding(4)
        Me.HeadingCtlPort.MaximumSize = New System.Drawing.Size(54, 183)
        Me.HeadingCtlPort.MinimumSize = New System.Drawing.Size(54, 48)
        Me.HeadingCtlPort.Name = "HeadingCtlPort"
        Me.HeadingCtlPort.Size = New System.Drawing.Size(54, 48)
        Me.HeadingCtlPort.TabIndex = 151
        '
        'Panel8
        '
        Me.Panel8.AccessibleName = "Panel8"
        Me.Panel8.Controls.Add(Me.rBtnPortListAscending)
        Me.Panel8.Controls.Add(Me.rBtnPortListDescending)
        Me.Panel8.Controls.Add(Me.GroupLine1)
        Me.Panel8.Location = New System.Drawing.Point(274, 280)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(185, 71)
        Me.Panel8.TabIndex = 144
        '
        'rBtnPortListAscending
        '
        Me.rBtnPortListAscending.AccessibleName = "rBtnPortListAscending"
        Me.rBtnPortListAscending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnPortListAscending.Image = My.Resources.Resources.Direction1
        Me.rBtnPortListAscending.Location = New System.Drawing.Point(48, 19)
        Me.rBtnPortListAscending.Name = "rBtnPortListAscending"
        Me.rBtnPortListAscending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnPortListAscending.TabIndex = 147
        Me.rBtnPortListAscending.UseVisualStyleBackColor = True
        '
        'rBtnPortListDescending
        '
        Me.rBtnPortListDescending.AccessibleName = "rBtnPortListDescending"
        Me.rBtnPortListDescending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnPortListDescending.Image = My.Resources.Resources.Direction2
        Me.rBtnPortListDescending.Location = New System.Drawing.Point(94, 19)
        Me.rBtnPortListDescending.Name = "rBtnPortListDescending"
        Me.rBtnPortListDescending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnPortListDescending.TabIndex = 146
        Me.rBtnPortListDescending.UseVisualStyleBackColor = True
        '
        'GroupLine1
        '
        Me.GroupLine1.AccessibleName = "GroupLine1"
        Me.GroupLine1.Caption = "Direction"
        Me.GroupLine1.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine1.Location = New System.Drawing.Point(4, 0)
        Me.GroupLine1.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine1.Name = "GroupLine1"
        Me.GroupLine1.Size = New System.Drawing.Size(174, 19)
        Me.GroupLine1.TabIndex = 143
        Me.GroupLine1.TabStop = False
        Me.GroupLine1.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'rBtnPortListPropertyUnit
        '
        Me.rBtnPortListPropertyUnit.AccessibleName = "rBtnPortListPropertyUnit"
        Me.rBtnPortListPropertyUnit.AutoSize = True
        Me.rBtnPortListPropertyUnit.Location = New System.Drawing.Point(20, 256)
        Me.rBtnPortListPropertyUnit.Name = "rBtnPortListPropertyUnit"
        Me.rBtnPortListPropertyUnit.Size = New System.Drawing.Size(151, 17)
        Me.rBtnPortListPropertyUnit.TabIndex = 143
        Me.rBtnPortListPropertyUnit.Text = "Display with property value"
        Me.rBtnPortListPropertyUnit.UseVisualStyleBackColor = True
        '
        'rBtnPortListHeaderUnit
        '
        Me.rBtnPortListHeaderUnit.AccessibleName = "rBtnPortListHeaderUnit"
        Me.rBtnPortListHeaderUnit.AutoSize = True
        Me.rBtnPortListHeaderUnit.Location = New System.Drawing.Point(20, 233)
        Me.rBtnPortListHeaderUnit.Name = "rBtnPortListHeaderUnit"
        Me.rBtnPortListHeaderUnit.Size = New System.Drawing.Size(154, 17)
        Me.rBtnPortListHeaderUnit.TabIndex = 142
        Me.rBtnPortListHeaderUnit.Text = "Display with column header"
        Me.rBtnPortListHeaderUnit.UseVisualStyleBackColor = True
        '
        'GroupLine23
        '
        Me.GroupLine23.AccessibleName = "GroupLine23"
        Me.GroupLine23.Caption = "Heading"
        Me.GroupLine23.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine23.Location = New System.Drawing.Point(276, 212)
        Me.GroupLine23.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine23.Name = "GroupLine23"
        Me.GroupLine23.Size = New System.Drawing.Size(175, 19)
        Me.GroupLine23.TabIndex = 129
        Me.GroupLine23.TabStop = False
        Me.GroupLine23.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'PortListChkUpperCase
        '
        Me.PortListChkUpperCase.AccessibleName = "PortListChkUpperCase"
        Me.PortListChkUpperCase.AutoSize = True
        Me.PortListChkUpperCase.Location = New System.Drawing.Point(20, 297)
        Me.PortListChkUpperCase.Name = "PortListChkUpperCase"
        Me.PortListChkUpperCase.Size = New System.Drawing.Size(130, 17)
        Me.PortListChkUpperCase.TabIndex = 128
        Me.PortListChkUpperCase.Text = "Display in Upper Case"
        Me.PortListChkUpperCase.UseVisualStyleBackColor = True
        '
        'GroupLine24
        '
        Me.GroupLine24.AccessibleName = "GroupLine24"
        Me.GroupLine24.Caption = "Text"
        Me.GroupLine24.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine24.Location = New System.Drawing.Point(4, 275)
        Me.GroupLine24.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine24.Name = "GroupLine24"
        Me.GroupLine24.Size = New System.Drawing.Size(215, 19)
        Me.GroupLine24.TabIndex = 127
        Me.GroupLine24.TabStop = False
        Me.GroupLine24.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'PortListTextSize
        '
        Me.PortListTextSize.AccessibleName = "PortListTextSize"
        Me.PortListTextSize.DecimalPlaces = 2
        Me.PortListTextSize.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.PortListTextSize.InterceptArrowKeys = False
        Me.PortListTextSize.Location = New System.Drawing.Point(91, 319)
        Me.PortListTextSize.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.PortListTextSize.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.PortListTextSize.Name = "PortListTextSize"
        Me.PortListTextSize.Size = New System.Drawing.Size(64, 20)
        Me.PortListTextSize.TabIndex = 124
        Me.PortListTextSize.Value = New Decimal(New Integer() {13, 0, 0, 131072})
        '
        'Label11
        '
        Me.Label11.AccessibleName = "Label11"
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(19, 321)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(27, 13)
        Me.Label11.TabIndex = 125
        Me.Label11.Text = "Size"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblUnit4
        '
        Me.LblUnit4.AccessibleName = "LblUnit4"
        Me.LblUnit4.AutoSize = True
        Me.LblUnit4.BackColor = System.Drawing.Color.Transparent
        Me.LblUnit4.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblUnit4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUnit4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblUnit4.Location = New System.Drawing.Point(161, 322)
        Me.LblUnit4.Name = "LblUnit4"
        Me.LblUnit4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblUnit4.Size = New System.Drawing.Size(27, 13)
        Me.LblUnit4.TabIndex = 126
        Me.LblUnit4.Text = "inch"
        '
        'GroupLine25
        '
        Me.GroupLine25.AccessibleName = "GroupLine25"
        Me.GroupLine25.Caption = "Unit"
        Me.GroupLine25.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine25.Location = New System.Drawing.Point(4, 207)
        Me.GroupLine25.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine25.Name = "GroupLine25"
        Me.GroupLine25.Size = New System.Drawing.Size(215, 19)
        Me.GroupLine25.TabIndex = 45
        Me.GroupLine25.TabStop = False
        Me.GroupLine25.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'PortListDataGridView
        '
        Me.PortListDataGridView.AccessibleName = "PortListDataGridView"
        Me.PortListDataGridView.AllowUserToAddRows = False
        Me.PortListDataGridView.AllowUserToDeleteRows = False
        Me.PortListDataGridView.AllowUserToResizeRows = False
        Me.PortListDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PortListDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.PortListDataGridView.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PortListDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.PortListDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PortListDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13})
        Me.PortListDataGridView.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle24.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle24.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle24.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle24.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle24.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PortListDataGridView.DefaultCellStyle = DataGridViewCellStyle24
        Me.PortListDataGridView.Location = New System.Drawing.Point(5, 20)
        Me.PortListDataGridView.Name = "PortListDataGridView"
        DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle40.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle40.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle40.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle40.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle40.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PortListDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle40
        Me.PortListDataGridView.RowHeadersVisible = False
        Me.PortListDataGridView.RowHeadersWidth = 20
        Me.PortListDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PortListDataGridView.Size = New System.Drawing.Size(410, 178)
        Me.PortListDataGridView.TabIndex = 25
        Me.PortListDataGridView.TabStop = False
        '
        'DataGridViewTextBoxColumn10
        '
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridViewTextBoxColumn10.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewTextBoxColumn10.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn10.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn10.Visible = False
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn11.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Alignment"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.FillWeight = 101.5228!
        Me.DataGridViewTextBoxColumn13.HeaderText = "Width"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel4
        '
        Me.Panel4.AccessibleName = "Panel4"
        Me.Panel4.Controls.Add(Me.PortListMoveUpBtn)
        Me.Panel4.Controls.Add(Me.PortListMoveDownBtn)
        Me.Panel4.Controls.Add(Me.PortListAddNewBtn)
        Me.Panel4.Controls.Add(Me.PortListDeleteColumnBtn)
        Me.Panel4.Location = New System.Drawing.Point(421, 20)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(32, 178)
        Me.Panel4.TabIndex = 24
        '
        'PortListMoveUpBtn
        '
        Me.PortListMoveUpBtn.AccessibleName = "PortListMoveUpBtn"
        Me.PortListMoveUpBtn.Image = My.Resources.Resources.Move_Up_copy
        Me.PortListMoveUpBtn.Location = New System.Drawing.Point(0, 105)
        Me.PortListMoveUpBtn.Name = "PortListMoveUpBtn"
        Me.PortListMoveUpBtn.Size = New System.Drawing.Size(29, 27)
        Me.PortListMoveUpBtn.TabIndex = 1
        Me.PortListMoveUpBtn.UseVisualStyleBackColor = True
        '
        'PortListMoveDownBtn
        '
        Me.PortListMoveDownBtn.AccessibleName = "PortListMoveDownBtn"
        Me.PortListMoveDownBtn.Image = My.Resources.Resources.Move_down_copy
        Me.PortListMoveDownBtn.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.PortListMoveDownBtn.Location = New System.Drawing.Point(0, 140)
        Me.PortListMoveDownBtn.Name = "PortListMoveDownBtn"
        Me.PortListMoveDownBtn.Size = New System.Drawing.Size(29, 27)
        Me.PortListMoveDownBtn.TabIndex = 2
        Me.PortListMoveDownBtn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.PortListMoveDownBtn.UseVisualStyleBackColor = True
        '
        'PortListAddNewBtn
        '
        Me.PortListAddNewBtn.AccessibleName = "PortListAddNewBtn"
        Me.PortListAddNewBtn.BackColor = System.Drawing.Color.Transparent
        Me.PortListAddNewBtn.Image = My.Resources.Resources.New_copy
        Me.PortListAddNewBtn.Location = New System.Drawing.Point(0, 35)
        Me.PortListAddNewBtn.Name = "PortListAddNewBtn"
        Me.PortListAddNewBtn.Size = New System.Drawing.Size(29, 27)
        Me.PortListAddNewBtn.TabIndex = 0
        Me.PortListAddNewBtn.UseVisualStyleBackColor = False
        '
        'PortListDeleteColumnBtn
        '
        Me.PortListDeleteColumnBtn.AccessibleName = "PortListDeleteColumnBtn"
        Me.PortListDeleteColumnBtn.BackColor = System.Drawing.Color.Transparent
        Me.PortListDeleteColumnBtn.Image = My.Resources.Resources.DeleteSmall
        Me.PortListDeleteColumnBtn.Location = New System.Drawing.Point(0, 70)
        Me.PortListDeleteColumnBtn.Name = "PortListDeleteColumnBtn"
        Me.PortListDeleteColumnBtn.Size = New System.Drawing.Size(29, 27)
        Me.PortListDeleteColumnBtn.TabIndex = 0
        Me.PortListDeleteColumnBtn.UseVisualStyleBackColor = False
        '
        'DesignListGroup
        '
        Me.DesignListGroup.AccessibleName = "DesignListGroup"
        Me.DesignListGroup.Controls.Add(Me.HeadingCtlDesign)
        Me.DesignListGroup.Controls.Add(Me.Panel10)
        Me.DesignListGroup.Controls.Add(Me.GroupLine37)
        Me.DesignListGroup.Controls.Add(Me.DesignNoteChkUpperCase)
        Me.DesignListGroup.Controls.Add(Me.GroupLine38)
        Me.DesignListGroup.Controls.Add(Me.DesignNoteTextSize)
        Me.DesignListGroup.Controls.Add(Me.Label18)
        Me.DesignListGroup.Controls.Add(Me.LblUnit2)
        Me.DesignListGroup.Controls.Add(Me.DesignListDataGridView)
        Me.DesignListGroup.Controls.Add(Me.Panel7)
        Me.DesignListGroup.Location = New System.Drawing.Point(632, 3)
        Me.DesignListGroup.Name = "DesignListGroup"
        Me.DesignListGroup.Size = New System.Drawing.Size(470, 440)
        Me.DesignListGroup.TabIndex = 156
        Me.DesignListGroup.TabStop = False
        Me.DesignListGroup.Text = "Design Note"
        Me.DesignListGroup.Visible = False
        '
        'HeadingCtlDesign
        '
        Me.HeadingCtlDesign.AccessibleName = "HeadingCtlDesign"
        Me.HeadingCtlDesign.AutoSize = True
        Me.HeadingCtlDesign.BackColor = System.Drawing.Color.Transparent
        Me.HeadingCtlDesign.Location = New System.Drawing.Point(325, 225)
        Me.HeadingCtlDesign.Margin = New System.Windows.Forms.Padding(4)
        Me.HeadingCtlDesign.MaximumSize = New System.Drawing.Size(54, 183)
        Me.HeadingCtlDesign.MinimumSize = New System.Drawing.Size(54, 48)
        Me.HeadingCtlDesign.Name = "HeadingCtlDesign"
        Me.HeadingCtlDesign.Size = New System.Drawing.Size(54, 48)
        Me.HeadingCtlDesign.TabIndex = 150
        '
        'Panel10
        '
        Me.Panel10.AccessibleName = "Panel10"
        Me.Panel10.Controls.Add(Me.rBtnDesignNoteAscending)
        Me.Panel10.Controls.Add(Me.rBtnDesignNoteDescending)
        Me.Panel10.Controls.Add(Me.GroupLine36)
        Me.Panel10.Location = New System.Drawing.Point(277, 278)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(185, 71)
        Me.Panel10.TabIndex = 145
        '
        'rBtnDesignNoteAscending
        '
        Me.rBtnDesignNoteAscending.AccessibleName = "rBtnDesignNoteAscending"
        Me.rBtnDesignNoteAscending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnDesignNoteAscending.Image = My.Resources.Resources.Direction1
        Me.rBtnDesignNoteAscending.Location = New System.Drawing.Point(48, 19)
        Me.rBtnDesignNoteAscending.Name = "rBtnDesignNoteAscending"
        Me.rBtnDesignNoteAscending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnDesignNoteAscending.TabIndex = 135
        Me.rBtnDesignNoteAscending.UseVisualStyleBackColor = True
        '
        'rBtnDesignNoteDescending
        '
        Me.rBtnDesignNoteDescending.AccessibleName = "rBtnDesignNoteDescending"
        Me.rBtnDesignNoteDescending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnDesignNoteDescending.Image = My.Resources.Resources.Direction2
        Me.rBtnDesignNoteDescending.Location = New System.Drawing.Point(94, 19)
        Me.rBtnDesignNoteDescending.Name = "rBtnDesignNoteDescending"
        Me.rBtnDesignNoteDescending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnDesignNoteDescending.TabIndex = 136
        Me.rBtnDesignNoteDescending.UseVisualStyleBackColor = True
        '
        'GroupLine36
        '
        Me.GroupLine36.AccessibleName = "GroupLine36"
        Me.GroupLine36.Caption = "Direction"
        Me.GroupLine36.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine36.Location = New System.Drawing.Point(4, 0)
        Me.GroupLine36.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine36.Name = "GroupLine36"
        Me.GroupLine36.Size = New System.Drawing.Size(176, 19)
        Me.GroupLine36.TabIndex = 134
        Me.GroupLine36.TabStop = False
        Me.GroupLine36.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'GroupLine37
        '
        Me.GroupLine37.AccessibleName = "GroupLine37"
        Me.GroupLine37.Caption = "Heading"
        Me.GroupLine37.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine37.Location = New System.Drawing.Point(280, 207)
        Me.GroupLine37.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine37.Name = "GroupLine37"
        Me.GroupLine37.Size = New System.Drawing.Size(177, 19)
        Me.GroupLine37.TabIndex = 129
        Me.GroupLine37.TabStop = False
        Me.GroupLine37.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'DesignNoteChkUpperCase
        '
        Me.DesignNoteChkUpperCase.AccessibleName = "DesignNoteChkUpperCase"
        Me.DesignNoteChkUpperCase.AutoSize = True
        Me.DesignNoteChkUpperCase.Location = New System.Drawing.Point(20, 231)
        Me.DesignNoteChkUpperCase.Name = "DesignNoteChkUpperCase"
        Me.DesignNoteChkUpperCase.Size = New System.Drawing.Size(130, 17)
        Me.DesignNoteChkUpperCase.TabIndex = 128
        Me.DesignNoteChkUpperCase.Text = "Display in Upper Case"
        Me.DesignNoteChkUpperCase.UseVisualStyleBackColor = True
        '
        'GroupLine38
        '
        Me.GroupLine38.AccessibleName = "GroupLine38"
        Me.GroupLine38.Caption = "Text"
        Me.GroupLine38.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine38.Location = New System.Drawing.Point(4, 207)
        Me.GroupLine38.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine38.Name = "GroupLine38"
        Me.GroupLine38.Size = New System.Drawing.Size(191, 19)
        Me.GroupLine38.TabIndex = 127
        Me.GroupLine38.TabStop = False
        Me.GroupLine38.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'DesignNoteTextSize
        '
        Me.DesignNoteTextSize.AccessibleName = "DesignNoteTextSize"
        Me.DesignNoteTextSize.DecimalPlaces = 2
        Me.DesignNoteTextSize.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.DesignNoteTextSize.InterceptArrowKeys = False
        Me.DesignNoteTextSize.Location = New System.Drawing.Point(91, 253)
        Me.DesignNoteTextSize.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.DesignNoteTextSize.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.DesignNoteTextSize.Name = "DesignNoteTextSize"
        Me.DesignNoteTextSize.Size = New System.Drawing.Size(64, 20)
        Me.DesignNoteTextSize.TabIndex = 124
        Me.DesignNoteTextSize.Value = New Decimal(New Integer() {13, 0, 0, 131072})
        '
        'Label18
        '
        Me.Label18.AccessibleName = "Label18"
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(17, 255)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(27, 13)
        Me.Label18.TabIndex = 125
        Me.Label18.Text = "Size"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblUnit2
        '
        Me.LblUnit2.AccessibleName = "LblUnit2"
        Me.LblUnit2.AutoSize = True
        Me.LblUnit2.BackColor = System.Drawing.Color.Transparent
        Me.LblUnit2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblUnit2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUnit2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblUnit2.Location = New System.Drawing.Point(161, 256)
        Me.LblUnit2.Name = "LblUnit2"
        Me.LblUnit2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblUnit2.Size = New System.Drawing.Size(27, 13)
        Me.LblUnit2.TabIndex = 126
        Me.LblUnit2.Text = "inch"
        '
        'DesignListDataGridView
        '
        Me.DesignListDataGridView.AccessibleName = "DesignListDataGridView"
        Me.DesignListDataGridView.AllowUserToAddRows = False
        Me.DesignListDataGridView.AllowUserToDeleteRows = False
        Me.DesignListDataGridView.AllowUserToResizeRows = False
        Me.DesignListDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DesignListDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DesignListDataGridView.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle28.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle28.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle28.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle28.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle28.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DesignListDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle28
        Me.DesignListDataGridView.ColumnHeadersHeight = 30
        Me.DesignListDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DesignListDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24})
        Me.DesignListDataGridView.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DesignListDataGridView.DefaultCellStyle = DataGridViewCellStyle9
        Me.DesignListDataGridView.Location = New System.Drawing.Point(5, 20)
        Me.DesignListDataGridView.Name = "DesignListDataGridView"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DesignListDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.DesignListDataGridView.RowHeadersVisible = False
        Me.DesignListDataGridView.RowHeadersWidth = 20
        Me.DesignListDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DesignListDataGridView.Size = New System.Drawing.Size(416, 178)
        Me.DesignListDataGridView.TabIndex = 25
        Me.DesignListDataGridView.TabStop = False
        '
        'DataGridViewTextBoxColumn21
        '
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridViewTextBoxColumn21.DefaultCellStyle = DataGridViewCellStyle19
        Me.DataGridViewTextBoxColumn21.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn21.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn21.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn21.Visible = False
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn22.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn22.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Alignment"
        Me.DataGridViewTextBoxColumn23.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.FillWeight = 101.5228!
        Me.DataGridViewTextBoxColumn24.HeaderText = "Width"
        Me.DataGridViewTextBoxColumn24.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel7
        '
        Me.Panel7.AccessibleName = "Panel7"
        Me.Panel7.Controls.Add(Me.DesignNoteMoveUpBtn)
        Me.Panel7.Controls.Add(Me.DesignNoteMoveDownBtn)
        Me.Panel7.Location = New System.Drawing.Point(427, 20)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(32, 178)
        Me.Panel7.TabIndex = 24
        '
        'DesignNoteMoveUpBtn
        '
        Me.DesignNoteMoveUpBtn.AccessibleName = "DesignNoteMoveUpBtn"
        Me.DesignNoteMoveUpBtn.Image = My.Resources.Resources.Move_Up_copy
        Me.DesignNoteMoveUpBtn.Location = New System.Drawing.Point(0, 70)
        Me.DesignNoteMoveUpBtn.Name = "DesignNoteMoveUpBtn"
        Me.DesignNoteMoveUpBtn.Size = New System.Drawing.Size(29, 27)
        Me.DesignNoteMoveUpBtn.TabIndex = 1
        Me.DesignNoteMoveUpBtn.UseVisualStyleBackColor = True
        '
        'DesignNoteMoveDownBtn
        '
        Me.DesignNoteMoveDownBtn.AccessibleName = "DesignNoteMoveDownBtn"
        Me.DesignNoteMoveDownBtn.Image = My.Resources.Resources.Move_down_copy
        Me.DesignNoteMoveDownBtn.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DesignNoteMoveDownBtn.Location = New System.Drawing.Point(0, 105)
        Me.DesignNoteMoveDownBtn.Name = "DesignNoteMoveDownBtn"
        Me.DesignNoteMoveDownBtn.Size = New System.Drawing.Size(29, 27)
        Me.DesignNoteMoveDownBtn.TabIndex = 2
        Me.DesignNoteMoveDownBtn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DesignNoteMoveDownBtn.UseVisualStyleBackColor = True
        '
        'HoseAssemblyListGroup
        '
        Me.HoseAssemblyListGroup.AccessibleName = "HoseAssemblyListGroup"
        Me.HoseAssemblyListGroup.Controls.Add(Me.HeadingCtlHose)
        Me.HoseAssemblyListGroup.Controls.Add(Me.Panel9)
        Me.HoseAssemblyListGroup.Controls.Add(Me.rBtnHoseAssemblyListPropertyUnit)
        Me.HoseAssemblyListGroup.Controls.Add(Me.rBtnHoseAssemblyListHeaderUnit)
        Me.HoseAssemblyListGroup.Controls.Add(Me.GroupLine28)
        Me.HoseAssemblyListGroup.Controls.Add(Me.HoseAssemblyListChkUpperCase)
        Me.HoseAssemblyListGroup.Controls.Add(Me.GroupLine29)
        Me.HoseAssemblyListGroup.Controls.Add(Me.HoseAssemblyListTextSize)
        Me.HoseAssemblyListGroup.Controls.Add(Me.Label16)
        Me.HoseAssemblyListGroup.Controls.Add(Me.LblUnit3)
        Me.HoseAssemblyListGroup.Controls.Add(Me.GroupLine30)
        Me.HoseAssemblyListGroup.Controls.Add(Me.HoseAssemblyListDataGridView)
        Me.HoseAssemblyListGroup.Controls.Add(Me.Panel5)
        Me.HoseAssemblyListGroup.Location = New System.Drawing.Point(575, 282)
        Me.HoseAssemblyListGroup.Name = "HoseAssemblyListGroup"
        Me.HoseAssemblyListGroup.Size = New System.Drawing.Size(470, 440)
        Me.HoseAssemblyListGroup.TabIndex = 143
        Me.HoseAssemblyListGroup.TabStop = False
        Me.HoseAssemblyListGroup.Text = "Hose Assembly List"
        Me.HoseAssemblyListGroup.Visible = False
        '
        'HeadingCtlHose
        '
        Me.HeadingCtlHose.AccessibleName = "HeadingCtlHose"
        Me.HeadingCtlHose.AutoSize = True
        Me.HeadingCtlHose.BackColor = System.Drawing.Color.Transparent
        Me.HeadingCtlHose.Location = New System.Drawing.Point(328, 225)
        Me.HeadingCtlHose.Margin = New System.Windows.Forms.Padding(4)
        Me.HeadingCtlHose.MaximumSize = New System.Drawing.Size(54, 183)
        Me.HeadingCtlHose.MinimumSize = New System.Drawing.Size(54, 48)
        Me.HeadingCtlHose.Name = "HeadingCtlHose"
        Me.HeadingCtlHose.Size = New System.Drawing.Size(54, 48)
        Me.HeadingCtlHose.TabIndex = 148
        '
        'Panel9
        '
        Me.Panel9.AccessibleName = "Panel9"
        Me.Panel9.Controls.Add(Me.rBtnHoseAssemblyListAscending)
        Me.Panel9.Controls.Add(Me.rBtnHoseAssemblyListDescending)
        Me.Panel9.Controls.Add(Me.GroupLine4)
        Me.Panel9.Location = New System.Drawing.Point(280, 275)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(185, 71)
        Me.Panel9.TabIndex = 147
        '
        'rBtnHoseAssemblyListAscending
        '
        Me.rBtnHoseAssemblyListAscending.AccessibleName = "rBtnHoseAssemblyListAscending"
        Me.rBtnHoseAssemblyListAscending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnHoseAssemblyListAscending.Image = My.Resources.Resources.Direction1
        Me.rBtnHoseAssemblyListAscending.Location = New System.Drawing.Point(48, 19)
        Me.rBtnHoseAssemblyListAscending.Name = "rBtnHoseAssemblyListAscending"
        Me.rBtnHoseAssemblyListAscending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnHoseAssemblyListAscending.TabIndex = 149
        Me.rBtnHoseAssemblyListAscending.UseVisualStyleBackColor = True
        '
        'rBtnHoseAssemblyListDescending
        '
        Me.rBtnHoseAssemblyListDescending.AccessibleName = "rBtnHoseAssemblyListDescending"
        Me.rBtnHoseAssemblyListDescending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnHoseAssemblyListDescending.Image = My.Resources.Resources.Direction2
        Me.rBtnHoseAssemblyListDescending.Location = New System.Drawing.Point(94, 19)
        Me.rBtnHoseAssemblyListDescending.Name = "rBtnHoseAssemblyListDescending"
        Me.rBtnHoseAssemblyListDescending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnHoseAssemblyListDescending.TabIndex = 148
        Me.rBtnHoseAssemblyListDescending.UseVisualStyleBackColor = True
        '
        'GroupLine4
        '
        Me.GroupLine4.AccessibleName = "GroupLine4"
        Me.GroupLine4.Caption = "Direction"
        Me.GroupLine4.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine4.Location = New System.Drawing.Point(4, 0)
        Me.GroupLine4.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine4.Name = "GroupLine4"
        Me.GroupLine4.Size = New System.Drawing.Size(177, 19)
        Me.GroupLine4.TabIndex = 143
        Me.GroupLine4.TabStop = False
        Me.GroupLine4.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'rBtnHoseAssemblyListPropertyUnit
        '
        Me.rBtnHoseAssemblyListPropertyUnit.AccessibleName = "rBtnHoseAssemblyListPropertyUnit"
        Me.rBtnHoseAssemblyListPropertyUnit.AutoSize = True
        Me.rBtnHoseAssemblyListPropertyUnit.Location = New System.Drawing.Point(20, 256)
        Me.rBtnHoseAssemblyListPropertyUnit.Name = "rBtnHoseAssemblyListPropertyUnit"
        Me.rBtnHoseAssemblyListPropertyUnit.Size = New System.Drawing.Size(151, 17)
        Me.rBtnHoseAssemblyListPropertyUnit.TabIndex = 146
        Me.rBtnHoseAssemblyListPropertyUnit.Text = "Display with property value"
        Me.rBtnHoseAssemblyListPropertyUnit.UseVisualStyleBackColor = True
        '
        'rBtnHoseAssemblyListHeaderUnit
        '
        Me.rBtnHoseAssemblyListHeaderUnit.AccessibleName = "rBtnHoseAssemblyListHeaderUnit"
        Me.rBtnHoseAssemblyListHeaderUnit.AutoSize = True
        Me.rBtnHoseAssemblyListHeaderUnit.Location = New System.Drawing.Point(20, 233)
        Me.rBtnHoseAssemblyListHeaderUnit.Name = "rBtnHoseAssemblyListHeaderUnit"
        Me.rBtnHoseAssemblyListHeaderUnit.Size = New System.Drawing.Size(154, 17)
        Me.rBtnHoseAssemblyListHeaderUnit.TabIndex = 145
        Me.rBtnHoseAssemblyListHeaderUnit.Text = "Display with column header"
        Me.rBtnHoseAssemblyListHeaderUnit.UseVisualStyleBackColor = True
        '
        'GroupLine28
        '
        Me.GroupLine28.AccessibleName = "GroupLine28"
        Me.GroupLine28.Caption = "Heading"
        Me.GroupLine28.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine28.Location = New System.Drawing.Point(283, 207)
        Me.GroupLine28.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine28.Name = "GroupLine28"
        Me.GroupLine28.Size = New System.Drawing.Size(178, 19)
        Me.GroupLine28.TabIndex = 129
        Me.GroupLine28.TabStop = False
        Me.GroupLine28.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'HoseAssemblyListChkUpperCase
        '
        Me.HoseAssemblyListChkUpperCase.AccessibleName = "HoseAssemblyListChkUpperCase"
        Me.HoseAssemblyListChkUpperCase.AutoSize = True
        Me.HoseAssemblyListChkUpperCase.Location = New System.Drawing.Point(20, 297)
        Me.HoseAssemblyListChkUpperCase.Name = "HoseAssemblyListChkUpperCase"
        Me.HoseAssemblyListChkUpperCase.Size = New System.Drawing.Size(130, 17)
        Me.HoseAssemblyListChkUpperCase.TabIndex = 128
        Me.HoseAssemblyListChkUpperCase.Text = "Display in Upper Case"
        Me.HoseAssemblyListChkUpperCase.UseVisualStyleBackColor = True
        '
        'GroupLine29
        '
        Me.GroupLine29.AccessibleName = "GroupLine29"
        Me.GroupLine29.Caption = "Text"
        Me.GroupLine29.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine29.Location = New System.Drawing.Point(6, 275)
        Me.GroupLine29.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine29.Name = "GroupLine29"
        Me.GroupLine29.Size = New System.Drawing.Size(205, 19)
        Me.GroupLine29.TabIndex = 127
        Me.GroupLine29.TabStop = False
        Me.GroupLine29.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'HoseAssemblyListTextSize
        '
        Me.HoseAssemblyListTextSize.AccessibleName = "HoseAssemblyListTextSize"
        Me.HoseAssemblyListTextSize.DecimalPlaces = 2
        Me.HoseAssemblyListTextSize.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.HoseAssemblyListTextSize.InterceptArrowKeys = False
        Me.HoseAssemblyListTextSize.Location = New System.Drawing.Point(86, 319)
        Me.HoseAssemblyListTextSize.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.HoseAssemblyListTextSize.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.HoseAssemblyListTextSize.Name = "HoseAssemblyListTextSize"
        Me.HoseAssemblyListTextSize.Size = New System.Drawing.Size(64, 20)
        Me.HoseAssemblyListTextSize.TabIndex = 124
        Me.HoseAssemblyListTextSize.Value = New Decimal(New Integer() {13, 0, 0, 131072})
        '
        'Label16
        '
        Me.Label16.AccessibleName = "Label16"
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(19, 322)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(27, 13)
        Me.Label16.TabIndex = 125
        Me.Label16.Text = "Size"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblUnit3
        '
        Me.LblUnit3.AccessibleName = "LblUnit3"
        Me.LblUnit3.AutoSize = True
        Me.LblUnit3.BackColor = System.Drawing.Color.Transparent
        Me.LblUnit3.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblUnit3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUnit3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblUnit3.Location = New System.Drawing.Point(156, 322)
        Me.LblUnit3.Name = "LblUnit3"
        Me.LblUnit3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblUnit3.Size = New System.Drawing.Size(27, 13)
        Me.LblUnit3.TabIndex = 126
        Me.LblUnit3.Text = "inch"
        '
        'GroupLine30
        '
        Me.GroupLine30.AccessibleName = "GroupLine30"
        Me.GroupLine30.Caption = "Unit"
        Me.GroupLine30.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine30.Location = New System.Drawing.Point(4, 207)
        Me.GroupLine30.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine30.Name = "GroupLine30"
        Me.GroupLine30.Size = New System.Drawing.Size(205, 19)
        Me.GroupLine30.TabIndex = 45
        Me.GroupLine30.TabStop = False
        Me.GroupLine30.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'HoseAssemblyListDataGridView
        '
        Me.HoseAssemblyListDataGridView.AccessibleName = "HoseAssemblyListDataGridView"
        Me.HoseAssemblyListDataGridView.AllowUserToAddRows = False
        Me.HoseAssemblyListDataGridView.AllowUserToDeleteRows = False
        Me.HoseAssemblyListDataGridView.AllowUserToResizeRows = False
        Me.HoseAssemblyListDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.HoseAssemblyListDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.HoseAssemblyListDataGridView.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.HoseAssemblyListDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.HoseAssemblyListDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.HoseAssemblyListDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17})
        Me.HoseAssemblyListDataGridView.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.HoseAssemblyListDataGridView.DefaultCellStyle = DataGridViewCellStyle20
        Me.HoseAssemblyListDataGridView.Location = New System.Drawing.Point(5, 20)
        Me.HoseAssemblyListDataGridView.Name = "HoseAssemblyListDataGridView"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.HoseAssemblyListDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle21
        Me.HoseAssemblyListDataGridView.RowHeadersVisible = False
        Me.HoseAssemblyListDataGridView.RowHeadersWidth = 20
        Me.HoseAssemblyListDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HoseAssemblyListDataGridView.Size = New System.Drawing.Size(418, 178)
        Me.HoseAssemblyListDataGridView.TabIndex = 25
        Me.HoseAssemblyListDataGridView.TabStop = False
        '
        'DataGridViewTextBoxColumn14
        '
        DataGridViewCellStyle22.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridViewTextBoxColumn14.DefaultCellStyle = DataGridViewCellStyle22
        Me.DataGridViewTextBoxColumn14.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn14.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn14.Visible = False
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn15.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Alignment"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.FillWeight = 101.5228!
        Me.DataGridViewTextBoxColumn17.HeaderText = "Width"
        Me.DataGridViewTextBoxColumn17.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel5
        '
        Me.Panel5.AccessibleName = "Panel5"
        Me.Panel5.Controls.Add(Me.HoseAssemblyListMoveUpBtn)
        Me.Panel5.Controls.Add(Me.HoseAssemblyListMoveDownBtn)
        Me.Panel5.Controls.Add(Me.HoseAssemblyListAddNewBtn)
        Me.Panel5.Controls.Add(Me.HoseAssemblyListDeleteColumnBtn)
        Me.Panel5.Location = New System.Drawing.Point(429, 20)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(32, 178)
        Me.Panel5.TabIndex = 24
        '
        'HoseAssemblyListMoveUpBtn
        '
        Me.HoseAssemblyListMoveUpBtn.AccessibleName = "HoseAssemblyListMoveUpBtn"
        Me.HoseAssemblyListMoveUpBtn.Image = My.Resources.Resources.Move_Up_copy
        Me.HoseAssemblyListMoveUpBtn.Location = New System.Drawing.Point(0, 105)
        Me.HoseAssemblyListMoveUpBtn.Name = "HoseAssemblyListMoveUpBtn"
        Me.HoseAssemblyListMoveUpBtn.Size = New System.Drawing.Size(29, 27)
        Me.HoseAssemblyListMoveUpBtn.TabIndex = 1
        Me.HoseAssemblyListMoveUpBtn.UseVisualStyleBackColor = True
        '
        'HoseAssemblyListMoveDownBtn
        '
        Me.HoseAssemblyListMoveDownBtn.AccessibleName = "HoseAssemblyListMoveDownBtn"
        Me.HoseAssemblyListMoveDownBtn.Image = My.Resources.Resources.Move_down_copy
        Me.HoseAssemblyListMoveDownBtn.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.HoseAssemblyListMoveDownBtn.Location = New System.Drawing.Point(0, 140)
        Me.HoseAssemblyListMoveDownBtn.Name = "HoseAssemblyListMoveDownBtn"
        Me.HoseAssemblyListMoveDownBtn.Size = New System.Drawing.Size(29, 27)
        Me.HoseAssemblyListMoveDownBtn.TabIndex = 2
        Me.HoseAssemblyListMoveDownBtn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.HoseAssemblyListMoveDownBtn.UseVisualStyleBackColor = True
        '
        'HoseAssemblyListAddNewBtn
        '
        Me.HoseAssemblyListAddNewBtn.AccessibleName = "HoseAssemblyListAddNewBtn"
        Me.HoseAssemblyListAddNewBtn.BackColor = System.Drawing.Color.Transparent
        Me.HoseAssemblyListAddNewBtn.Image = My.Resources.Resources.New_copy
        Me.HoseAssemblyListAddNewBtn.Location = New System.Drawing.Point(0, 35)
        Me.HoseAssemblyListAddNewBtn.Name = "HoseAssemblyListAddNewBtn"
        Me.HoseAssemblyListAddNewBtn.Size = New System.Drawing.Size(29, 27)
        Me.HoseAssemblyListAddNewBtn.TabIndex = 0
        Me.HoseAssemblyListAddNewBtn.UseVisualStyleBackColor = False
        '
        'HoseAssemblyListDeleteColumnBtn
        '
        Me.HoseAssemblyListDeleteColumnBtn.AccessibleName = "HoseAssemblyListDeleteColumnBtn"
        Me.HoseAssemblyListDeleteColumnBtn.BackColor = System.Drawing.Color.Transparent
        Me.HoseAssemblyListDeleteColumnBtn.Image = My.Resources.Resources.DeleteSmall
        Me.HoseAssemblyListDeleteColumnBtn.Location = New System.Drawing.Point(0, 70)
        Me.HoseAssemblyListDeleteColumnBtn.Name = "HoseAssemblyListDeleteColumnBtn"
        Me.HoseAssemblyListDeleteColumnBtn.Size = New System.Drawing.Size(29, 27)
        Me.HoseAssemblyListDeleteColumnBtn.TabIndex = 0
        Me.HoseAssemblyListDeleteColumnBtn.UseVisualStyleBackColor = False
        '
        'NetListGroup
        '
        Me.NetListGroup.AccessibleName = "NetListGroup"
        Me.NetListGroup.Controls.Add(Me.HeadingCtlNet)
        Me.NetListGroup.Controls.Add(Me.rBtnNetListAscending)
        Me.NetListGroup.Controls.Add(Me.rBtnNetListDescending)
        Me.NetListGroup.Controls.Add(Me.GroupLine32)
        Me.NetListGroup.Controls.Add(Me.GroupLine33)
        Me.NetListGroup.Controls.Add(Me.NetListChkUpperCase)
        Me.NetListGroup.Controls.Add(Me.GroupLine34)
        Me.NetListGroup.Controls.Add(Me.NetListTextSize)
        Me.NetListGroup.Controls.Add(Me.Label3)
        Me.NetListGroup.Controls.Add(Me.LblUnit6)
        Me.NetListGroup.Controls.Add(Me.NetListDataGridView)
        Me.NetListGroup.Controls.Add(Me.Panel6)
        Me.NetListGroup.Location = New System.Drawing.Point(8, 468)
        Me.NetListGroup.Name = "NetListGroup"
        Me.NetListGroup.Size = New System.Drawing.Size(470, 440)
        Me.NetListGroup.TabIndex = 155
        Me.NetListGroup.TabStop = False
        Me.NetListGroup.Text = "Net List"
        Me.NetListGroup.Visible = False
        '
        'HeadingCtlNet
        '
        Me.HeadingCtlNet.AccessibleName = "HeadingCtlNet"
        Me.HeadingCtlNet.AutoSize = True
        Me.HeadingCtlNet.BackColor = System.Drawing.Color.Transparent
        Me.HeadingCtlNet.Location = New System.Drawing.Point(326, 225)
        Me.HeadingCtlNet.Margin = New System.Windows.Forms.Padding(4)
        Me.HeadingCtlNet.MaximumSize = New System.Drawing.Size(54, 183)
        Me.HeadingCtlNet.MinimumSize = New System.Drawing.Size(54, 48)
        Me.HeadingCtlNet.Name = "HeadingCtlNet"
        Me.HeadingCtlNet.Size = New System.Drawing.Size(54, 48)
        Me.HeadingCtlNet.TabIndex = 149
        '
        'rBtnNetListAscending
        '
        Me.rBtnNetListAscending.AccessibleName = "rBtnNetListAscending"
        Me.rBtnNetListAscending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnNetListAscending.Image = My.Resources.Resources.Direction1
        Me.rBtnNetListAscending.Location = New System.Drawing.Point(326, 297)
        Me.rBtnNetListAscending.Name = "rBtnNetListAscending"
        Me.rBtnNetListAscending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnNetListAscending.TabIndex = 133
        Me.rBtnNetListAscending.UseVisualStyleBackColor = True
        '
        'rBtnNetListDescending
        '
        Me.rBtnNetListDescending.AccessibleName = "rBtnNetListDescending"
        Me.rBtnNetListDescending.Appearance = System.Windows.Forms.Appearance.Button
        Me.rBtnNetListDescending.Image = My.Resources.Resources.Direction2
        Me.rBtnNetListDescending.Location = New System.Drawing.Point(372, 297)
        Me.rBtnNetListDescending.Name = "rBtnNetListDescending"
        Me.rBtnNetListDescending.Size = New System.Drawing.Size(32, 32)
        Me.rBtnNetListDescending.TabIndex = 133
        Me.rBtnNetListDescending.UseVisualStyleBackColor = True
        '
        'GroupLine32
        '
        Me.GroupLine32.AccessibleName = "GroupLine32"
        Me.GroupLine32.Caption = "Direction"
        Me.GroupLine32.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine32.Location = New System.Drawing.Point(282, 278)
        Me.GroupLine32.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine32.Name = "GroupLine32"
        Me.GroupLine32.Size = New System.Drawing.Size(176, 19)
        Me.GroupLine32.TabIndex = 130
        Me.GroupLine32.TabStop = False
        Me.GroupLine32.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'GroupLine33
        '
        Me.GroupLine33.AccessibleName = "GroupLine33"
        Me.GroupLine33.Caption = "Heading"
        Me.GroupLine33.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine33.Location = New System.Drawing.Point(281, 207)
        Me.GroupLine33.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine33.Name = "GroupLine33"
        Me.GroupLine33.Size = New System.Drawing.Size(177, 19)
        Me.GroupLine33.TabIndex = 129
        Me.GroupLine33.TabStop = False
        Me.GroupLine33.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'NetListChkUpperCase
        '
        Me.NetListChkUpperCase.AccessibleName = "NetListChkUpperCase"
        Me.NetListChkUpperCase.AutoSize = True
        Me.NetListChkUpperCase.Location = New System.Drawing.Point(20, 231)
        Me.NetListChkUpperCase.Name = "NetListChkUpperCase"
        Me.NetListChkUpperCase.Size = New System.Drawing.Size(130, 17)
        Me.NetListChkUpperCase.TabIndex = 128
        Me.NetListChkUpperCase.Text = "Display in Upper Case"
        Me.NetListChkUpperCase.UseVisualStyleBackColor = True
        '
        'GroupLine34
        '
        Me.GroupLine34.AccessibleName = "GroupLine34"
        Me.GroupLine34.Caption = "Text"
        Me.GroupLine34.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine34.Location = New System.Drawing.Point(4, 207)
        Me.GroupLine34.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine34.Name = "GroupLine34"
        Me.GroupLine34.Size = New System.Drawing.Size(191, 19)
        Me.GroupLine34.TabIndex = 127
        Me.GroupLine34.TabStop = False
        Me.GroupLine34.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'NetListTextSize
        '
        Me.NetListTextSize.AccessibleName = "NetListTextSize"
        Me.NetListTextSize.DecimalPlaces = 2
        Me.NetListTextSize.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NetListTextSize.InterceptArrowKeys = False
        Me.NetListTextSize.Location = New System.Drawing.Point(86, 255)
        Me.NetListTextSize.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NetListTextSize.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NetListTextSize.Name = "NetListTextSize"
        Me.NetListTextSize.Size = New System.Drawing.Size(64, 20)
        Me.NetListTextSize.TabIndex = 124
        Me.NetListTextSize.Value = New Decimal(New Integer() {13, 0, 0, 131072})
        '
        'Label3
        '
        Me.Label3.AccessibleName = "Label3"
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(17, 256)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(27, 13)
        Me.Label3.TabIndex = 125
        Me.Label3.Text = "Size"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblUnit6
        '
        Me.LblUnit6.AccessibleName = "LblUnit6"
        Me.LblUnit6.AutoSize = True
        Me.LblUnit6.BackColor = System.Drawing.Color.Transparent
        Me.LblUnit6.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblUnit6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUnit6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblUnit6.Location = New System.Drawing.Point(159, 256)
        Me.LblUnit6.Name = "LblUnit6"
        Me.LblUnit6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblUnit6.Size = New System.Drawing.Size(27, 13)
        Me.LblUnit6.TabIndex = 126
        Me.LblUnit6.Text = "inch"
        '
        'NetListDataGridView
        '
        Me.NetListDataGridView.AccessibleName = "NetListDataGridView"
        Me.NetListDataGridView.AllowUserToAddRows = False
        Me.NetListDataGridView.AllowUserToDeleteRows = False
        Me.NetListDataGridView.AllowUserToResizeRows = False
        Me.NetListDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.NetListDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.NetListDataGridView.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle23.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle23.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle23.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle23.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle23.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NetListDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle23
        Me.NetListDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.NetListDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20})
        Me.NetListDataGridView.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle39.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle39.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle39.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle39.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle39.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NetListDataGridView.DefaultCellStyle = DataGridViewCellStyle39
        Me.NetListDataGridView.Location = New System.Drawing.Point(5, 20)
        Me.NetListDataGridView.Name = "NetListDataGridView"
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle33.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle33.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle33.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle33.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle33.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NetListDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle33
        Me.NetListDataGridView.RowHeadersVisible = False
        Me.NetListDataGridView.RowHeadersWidth = 20
        Me.NetListDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.NetListDataGridView.Size = New System.Drawing.Size(417, 178)
        Me.NetListDataGridView.TabIndex = 25
        Me.NetListDataGridView.TabStop = False
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewCellStyle25.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle25
        Me.DataGridViewTextBoxColumn6.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn6.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.Visible = False
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn18.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 85
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Alignment"
        Me.DataGridViewTextBoxColumn19.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.FillWeight = 101.5228!
        Me.DataGridViewTextBoxColumn20.HeaderText = "Width"
        Me.DataGridViewTextBoxColumn20.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel6
        '
        Me.Panel6.AccessibleName = "Panel6"
        Me.Panel6.Controls.Add(Me.NetListMoveUpBtn)
        Me.Panel6.Controls.Add(Me.NetListMoveDownBtn)
        Me.Panel6.Location = New System.Drawing.Point(428, 21)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(32, 178)
        Me.Panel6.TabIndex = 24
        '
        'NetListMoveUpBtn
        '
        Me.NetListMoveUpBtn.AccessibleName = "NetListMoveUpBtn"
        Me.NetListMoveUpBtn.Image = My.Resources.Resources.Move_Up_copy
        Me.NetListMoveUpBtn.Location = New System.Drawing.Point(0, 70)
        Me.NetListMoveUpBtn.Name = "NetListMoveUpBtn"
        Me.NetListMoveUpBtn.Size = New System.Drawing.Size(29, 27)
        Me.NetListMoveUpBtn.TabIndex = 1
        Me.NetListMoveUpBtn.UseVisualStyleBackColor = True
        '
        'NetListMoveDownBtn
        '
        Me.NetListMoveDownBtn.AccessibleName = "NetListMoveDownBtn"
        Me.NetListMoveDownBtn.Image = My.Resources.Resources.Move_down_copy
        Me.NetListMoveDownBtn.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.NetListMoveDownBtn.Location = New System.Drawing.Point(0, 105)
        Me.NetListMoveDownBtn.Name = "NetListMoveDownBtn"
        Me.NetListMoveDownBtn.Size = New System.Drawing.Size(29, 27)
        Me.NetListMoveDownBtn.TabIndex = 2
        Me.NetListMoveDownBtn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.NetListMoveDownBtn.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ContextMenuFolder
        '
        Me.ContextMenuFolder.AccessibleName = "ContextMenuFolder"
        Me.ContextMenuFolder.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuFolder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmAddNewFolder, Me.tsmRenameFolder, Me.tsmDeleteFolder})
        Me.ContextMenuFolder.Name = "ContextMenuFolder"
        Me.ContextMenuFolder.Size = New System.Drawing.Size(124, 70)
        '
        'tsmAddNewFolder
        '
        Me.tsmAddNewFolder.AccessibleName = "tsmAddNewFolder"
        Me.tsmAddNewFolder.Name = "tsmAddNewFolder"
        Me.tsmAddNewFolder.Size = New System.Drawing.Size(123, 22)
        Me.tsmAddNewFolder.Text = "Add New"
        '
        'tsmRenameFolder
        '
        Me.tsmRenameFolder.AccessibleName = "tsmRenameFolder"
        Me.tsmRenameFolder.Name = "tsmRenameFolder"
        Me.tsmRenameFolder.Size = New System.Drawing.Size(123, 22)
        Me.tsmRenameFolder.Text = "Rename"
        '
        'tsmDeleteFolder
        '
        Me.tsmDeleteFolder.AccessibleName = "tsmDeleteFolder"
        Me.tsmDeleteFolder.Name = "tsmDeleteFolder"
        Me.tsmDeleteFolder.Size = New System.Drawing.Size(123, 22)
        Me.tsmDeleteFolder.Text = "Delete"
        '
        'ListsCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ListsCtl"
        Me.Size = New System.Drawing.Size(1298, 903)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.PanelLeft.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.HoseConnectorListGroup.ResumeLayout(False)
        Me.HoseConnectorListGroup.PerformLayout()
        Me.HoseConnectorPanel1.ResumeLayout(False)
        CType(Me.HoseConnectorDataGridColumnView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HoseConnectorTextSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HoseConnectorPanel.ResumeLayout(False)
        Me.Pipe_TubeListGroup.ResumeLayout(False)
        Me.Pipe_TubeListGroup.PerformLayout()
        Me.Pipe_TubePanel1.ResumeLayout(False)
        CType(Me.Pipe_TubeDataGridColumnView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pipe_TubeTextSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pipe_TubePanel.ResumeLayout(False)
        Me.PartListGroup.ResumeLayout(False)
        Me.PartListGroup.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.PartListDataGridColumnView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PartListTextSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.ActuationListGroup.ResumeLayout(False)
        Me.ActuationListGroup.PerformLayout()
        CType(Me.ActuationDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ActuationListTextSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.PortListGroup.ResumeLayout(False)
        Me.PortListGroup.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        CType(Me.PortListTextSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PortListDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.DesignListGroup.ResumeLayout(False)
        Me.DesignListGroup.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        CType(Me.DesignNoteTextSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DesignListDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        Me.HoseAssemblyListGroup.ResumeLayout(False)
        Me.HoseAssemblyListGroup.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        CType(Me.HoseAssemblyListTextSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HoseAssemblyListDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.NetListGroup.ResumeLayout(False)
        Me.NetListGroup.PerformLayout()
        CType(Me.NetListTextSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NetListDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.ContextMenuFolder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
