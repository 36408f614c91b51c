Partial Class FGenerateItem
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FGenerateItem))
        Me.CommandGenerateItem = New System.Windows.Forms.Button()
        Me.CommandCancel = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtCircuit = New System.Windows.Forms.TextBox()
        Me.TxtInstallation = New System.Windows.Forms.TextBox()
        Me.PanelISO = New System.Windows.Forms.Panel()
        Me.ChkIncludeChildISO = New System.Windows.Forms.CheckBox()
        Me.CmbMediumCode = New System.Windows.Forms.ComboBox()
        Me.GroupLine5 = New HyDrawControls.GroupLine()
        Me.LabelMediumCode = New System.Windows.Forms.Label()
        Me.PanelGen = New System.Windows.Forms.Panel()
        Me.ChkIncludeChild = New System.Windows.Forms.CheckBox()
        Me.ChkAssmblyID = New System.Windows.Forms.CheckBox()
        Me.GrpLineItemIDOp = New HyDrawControls.GroupLine()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtAssemblyID = New System.Windows.Forms.TextBox()
        Me.txtStartWith = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ChkHoses = New System.Windows.Forms.CheckBox()
        Me.chkComponents = New System.Windows.Forms.CheckBox()
        Me.GrpLineItemIncluded = New HyDrawControls.GroupLine()
        Me.chkSystemAccessories = New System.Windows.Forms.CheckBox()
        Me.chkCompAccessories = New System.Windows.Forms.CheckBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SplitContainerItemID = New System.Windows.Forms.SplitContainer()
        Me.SplitContainerItemIDOptions = New System.Windows.Forms.SplitContainer()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CompBalloonCtrl = New HeadingControl()
        Me.AccessoryBalloonCtrl = New HeadingControl()
        Me.SubSystemBalloonCtrl = New HeadingControl()
        Me.HoseBalloonControl = New HeadingControl()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GrpLineCompBalloon = New HyDrawControls.GroupLine()
        Me.ChkUseCurntBalloonType = New System.Windows.Forms.CheckBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelISO.SuspendLayout
        Me.PanelGen.SuspendLayout
        Me.Panel1.SuspendLayout
        Me.Panel3.SuspendLayout
        CType(Me.SplitContainerItemID,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SplitContainerItemID.Panel1.SuspendLayout
        Me.SplitContainerItemID.Panel2.SuspendLayout
        Me.SplitContainerItemID.SuspendLayout
        CType(Me.SplitContainerItemIDOptions,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SplitContainerItemIDOptions.Panel1.SuspendLayout
        Me.SplitContainerItemIDOptions.Panel2.SuspendLayout
        Me.SplitContainerItemIDOptions.SuspendLayout
        Me.SuspendLayout
        '
        'CommandGenerateItem
        '
        Me.CommandGenerateItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.CommandGenerateItem.BackColor = System.Drawing.SystemColors.Control
        Me.CommandGenerateItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandGenerateItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.CommandGenerateItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandGenerateItem.Location = New System.Drawing.Point(335, 8)
        Me.CommandGenerateItem.Name = "CommandGenerateItem"
        Me.CommandGenerateItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandGenerateItem.Size = New System.Drawing.Size(75, 25)
        Me.CommandGenerateItem.TabIndex = 1
        Me.CommandGenerateItem.Text = "OK"
        Me.CommandGenerateItem.UseVisualStyleBackColor = true
        '
        'CommandCancel
        '
        Me.CommandCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.CommandCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CommandCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.CommandCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCancel.Location = New System.Drawing.Point(415, 8)
        Me.CommandCancel.Name = "CommandCancel"
        Me.CommandCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCancel.Size = New System.Drawing.Size(75, 25)
        Me.CommandCancel.TabIndex = 2
        Me.CommandCancel.Text = "Cancel"
        Me.CommandCancel.UseVisualStyleBackColor = true
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 65)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Circuit number"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Installation code"
        '
        'TxtCircuit
        '
        Me.TxtCircuit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.TxtCircuit.Location = New System.Drawing.Point(8, 83)
        Me.TxtCircuit.Name = "TxtCircuit"
        Me.TxtCircuit.Size = New System.Drawing.Size(123, 20)
        Me.TxtCircuit.TabIndex = 9
        Me.TxtCircuit.Text = "1"
        '
        'TxtInstallation
        '
        Me.TxtInstallation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.TxtInstallation.Location = New System.Drawing.Point(8, 42)
        Me.TxtInstallation.Name = "TxtInstallation"
        Me.TxtInstallation.Size = New System.Drawing.Size(123, 20)
        Me.TxtInstallation.TabIndex = 9
        '
        'PanelISO
        '
        Me.PanelISO.Controls.Add(Me.ChkIncludeChildISO)
        Me.PanelISO.Controls.Add(Me.CmbMediumCode)
        Me.PanelISO.Controls.Add(Me.GroupLine5)
        Me.PanelISO.Controls.Add(Me.LabelMediumCode)
        Me.PanelISO.Controls.Add(Me.Label4)
        Me.PanelISO.Controls.Add(Me.Label3)
        Me.PanelISO.Controls.Add(Me.TxtCircuit)
        Me.PanelISO.Controls.Add(Me.TxtInstallation)
        Me.PanelISO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelISO.Location = New System.Drawing.Point(0, 0)
        Me.PanelISO.Name = "PanelISO"
        Me.PanelISO.Size = New System.Drawing.Size(211, 109)
        Me.PanelISO.TabIndex = 14
        '
        'ChkIncludeChildISO
        '
        Me.ChkIncludeChildISO.Checked = true
        Me.ChkIncludeChildISO.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkIncludeChildISO.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ChkIncludeChildISO.Location = New System.Drawing.Point(8, 151)
        Me.ChkIncludeChildISO.Name = "ChkIncludeChildISO"
        Me.ChkIncludeChildISO.Size = New System.Drawing.Size(155, 20)
        Me.ChkIncludeChildISO.TabIndex = 172
        Me.ChkIncludeChildISO.Text = "Include child items"
        Me.ChkIncludeChildISO.UseVisualStyleBackColor = true
        '
        'CmbMediumCode
        '
        Me.CmbMediumCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMediumCode.FormattingEnabled = true
        Me.CmbMediumCode.Location = New System.Drawing.Point(8, 124)
        Me.CmbMediumCode.Name = "CmbMediumCode"
        Me.CmbMediumCode.Size = New System.Drawing.Size(188, 21)
        Me.CmbMediumCode.TabIndex = 18
        '
        'GroupLine5
        '
        Me.GroupLine5.Caption = "Item ID options"
        Me.GroupLine5.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine5.Location = New System.Drawing.Point(8, 3)
        Me.GroupLine5.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine5.Name = "GroupLine5"
        Me.GroupLine5.Size = New System.Drawing.Size(192, 19)
        Me.GroupLine5.TabIndex = 19
        Me.GroupLine5.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'LabelMediumCode
        '
        Me.LabelMediumCode.AutoSize = true
        Me.LabelMediumCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelMediumCode.Location = New System.Drawing.Point(8, 108)
        Me.LabelMediumCode.Name = "LabelMediumCode"
        Me.LabelMediumCode.Size = New System.Drawing.Size(71, 13)
        Me.LabelMediumCode.TabIndex = 16
        Me.LabelMediumCode.Text = "Medium code"
        '
        'PanelGen
        '
        Me.PanelGen.Controls.Add(Me.ChkIncludeChild)
        Me.PanelGen.Controls.Add(Me.ChkAssmblyID)
        Me.PanelGen.Controls.Add(Me.GrpLineItemIDOp)
        Me.PanelGen.Controls.Add(Me.Label8)
        Me.PanelGen.Controls.Add(Me.Label7)
        Me.PanelGen.Controls.Add(Me.txtAssemblyID)
        Me.PanelGen.Controls.Add(Me.txtStartWith)
        Me.PanelGen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelGen.Location = New System.Drawing.Point(0, 0)
        Me.PanelGen.Name = "PanelGen"
        Me.PanelGen.Size = New System.Drawing.Size(211, 183)
        Me.PanelGen.TabIndex = 17
        '
        'ChkIncludeChild
        '
        Me.ChkIncludeChild.Checked = true
        Me.ChkIncludeChild.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkIncludeChild.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ChkIncludeChild.Location = New System.Drawing.Point(16, 153)
        Me.ChkIncludeChild.Name = "ChkIncludeChild"
        Me.ChkIncludeChild.Size = New System.Drawing.Size(155, 20)
        Me.ChkIncludeChild.TabIndex = 171
        Me.ChkIncludeChild.Text = "Include child items"
        Me.ChkIncludeChild.UseVisualStyleBackColor = true
        '
        'ChkAssmblyID
        '
        Me.ChkAssmblyID.AutoSize = true
        Me.ChkAssmblyID.Location = New System.Drawing.Point(16, 131)
        Me.ChkAssmblyID.Name = "ChkAssmblyID"
        Me.ChkAssmblyID.Size = New System.Drawing.Size(153, 17)
        Me.ChkAssmblyID.TabIndex = 19
        Me.ChkAssmblyID.Text = "Reassign only Assembly ID"
        Me.ChkAssmblyID.UseVisualStyleBackColor = true
        '
        'GrpLineItemIDOp
        '
        Me.GrpLineItemIDOp.Caption = "Item ID options"
        Me.GrpLineItemIDOp.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLineItemIDOp.Location = New System.Drawing.Point(7, 6)
        Me.GrpLineItemIDOp.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLineItemIDOp.Name = "GrpLineItemIDOp"
        Me.GrpLineItemIDOp.Size = New System.Drawing.Size(193, 19)
        Me.GrpLineItemIDOp.TabIndex = 17
        Me.GrpLineItemIDOp.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'Label8
        '
        Me.Label8.AutoSize = true
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 77)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label8.Size = New System.Drawing.Size(65, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Assembly ID"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 28)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label7.Size = New System.Drawing.Size(86, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Item ID start with"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAssemblyID
        '
        Me.txtAssemblyID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txtAssemblyID.Location = New System.Drawing.Point(16, 99)
        Me.txtAssemblyID.Name = "txtAssemblyID"
        Me.txtAssemblyID.Size = New System.Drawing.Size(112, 20)
        Me.txtAssemblyID.TabIndex = 9
        '
        'txtStartWith
        '
        Me.txtStartWith.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txtStartWith.Location = New System.Drawing.Point(16, 49)
        Me.txtStartWith.Name = "txtStartWith"
        Me.txtStartWith.Size = New System.Drawing.Size(112, 20)
        Me.txtStartWith.TabIndex = 9
        Me.txtStartWith.Text = "1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ChkHoses)
        Me.Panel1.Controls.Add(Me.chkComponents)
        Me.Panel1.Controls.Add(Me.GrpLineItemIncluded)
        Me.Panel1.Controls.Add(Me.chkSystemAccessories)
        Me.Panel1.Controls.Add(Me.chkCompAccessories)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 183)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(211, 129)
        Me.Panel1.TabIndex = 19
        '
        'ChkHoses
        '
        Me.ChkHoses.AutoSize = true
        Me.ChkHoses.Checked = true
        Me.ChkHoses.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkHoses.Location = New System.Drawing.Point(16, 108)
        Me.ChkHoses.Name = "ChkHoses"
        Me.ChkHoses.Size = New System.Drawing.Size(56, 17)
        Me.ChkHoses.TabIndex = 3
        Me.ChkHoses.Text = "Hoses"
        Me.ChkHoses.UseVisualStyleBackColor = true
        '
        'chkComponents
        '
        Me.chkComponents.AutoSize = true
        Me.chkComponents.Checked = true
        Me.chkComponents.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkComponents.Location = New System.Drawing.Point(16, 38)
        Me.chkComponents.Name = "chkComponents"
        Me.chkComponents.Size = New System.Drawing.Size(155, 17)
        Me.chkComponents.TabIndex = 0
        Me.chkComponents.Text = "Sub systems && components"
        Me.chkComponents.UseVisualStyleBackColor = true
        '
        'GrpLineItemIncluded
        '
        Me.GrpLineItemIncluded.Caption = "Items included"
        Me.GrpLineItemIncluded.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLineItemIncluded.Location = New System.Drawing.Point(7, 7)
        Me.GrpLineItemIncluded.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLineItemIncluded.Name = "GrpLineItemIncluded"
        Me.GrpLineItemIncluded.Size = New System.Drawing.Size(193, 19)
        Me.GrpLineItemIncluded.TabIndex = 18
        Me.GrpLineItemIncluded.TabStop = false
        Me.GrpLineItemIncluded.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'chkSystemAccessories
        '
        Me.chkSystemAccessories.AutoSize = true
        Me.chkSystemAccessories.Location = New System.Drawing.Point(16, 84)
        Me.chkSystemAccessories.Name = "chkSystemAccessories"
        Me.chkSystemAccessories.Size = New System.Drawing.Size(119, 17)
        Me.chkSystemAccessories.TabIndex = 2
        Me.chkSystemAccessories.Text = "System accessories"
        Me.chkSystemAccessories.UseVisualStyleBackColor = true
        '
        'chkCompAccessories
        '
        Me.chkCompAccessories.AutoSize = true
        Me.chkCompAccessories.Location = New System.Drawing.Point(16, 60)
        Me.chkCompAccessories.Name = "chkCompAccessories"
        Me.chkCompAccessories.Size = New System.Drawing.Size(83, 17)
        Me.chkCompAccessories.TabIndex = 1
        Me.chkCompAccessories.Text = "Accessories"
        Me.chkCompAccessories.UseVisualStyleBackColor = true
        Me.chkCompAccessories.Checked = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblStatus)
        Me.Panel3.Controls.Add(Me.CommandCancel)
        Me.Panel3.Controls.Add(Me.CommandGenerateItem)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 306)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(499, 44)
        Me.Panel3.TabIndex = 15
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = true
        Me.lblStatus.Location = New System.Drawing.Point(7, 14)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 13)
        Me.lblStatus.TabIndex = 4
        '
        'SplitContainerItemID
        '
        Me.SplitContainerItemID.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerItemID.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerItemID.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerItemID.Name = "SplitContainerItemID"
        '
        'SplitContainerItemID.Panel1
        '
        Me.SplitContainerItemID.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainerItemID.Panel1.Controls.Add(Me.SplitContainerItemIDOptions)
        Me.SplitContainerItemID.Panel1MinSize = 20
        '
        'SplitContainerItemID.Panel2
        '
        Me.SplitContainerItemID.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainerItemID.Panel2.Controls.Add(Me.Label6)
        Me.SplitContainerItemID.Panel2.Controls.Add(Me.CompBalloonCtrl)
        Me.SplitContainerItemID.Panel2.Controls.Add(Me.AccessoryBalloonCtrl)
        Me.SplitContainerItemID.Panel2.Controls.Add(Me.SubSystemBalloonCtrl)
        Me.SplitContainerItemID.Panel2.Controls.Add(Me.HoseBalloonControl)
        Me.SplitContainerItemID.Panel2.Controls.Add(Me.Label5)
        Me.SplitContainerItemID.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainerItemID.Panel2.Controls.Add(Me.GrpLineCompBalloon)
        Me.SplitContainerItemID.Panel2.Controls.Add(Me.ChkUseCurntBalloonType)
        Me.SplitContainerItemID.Size = New System.Drawing.Size(499, 306)
        Me.SplitContainerItemID.SplitterDistance = 211
        Me.SplitContainerItemID.TabIndex = 18
        '
        'SplitContainerItemIDOptions
        '
        Me.SplitContainerItemIDOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitContainerItemIDOptions.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerItemIDOptions.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerItemIDOptions.Name = "SplitContainerItemIDOptions"
        Me.SplitContainerItemIDOptions.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerItemIDOptions.Panel1
        '
        Me.SplitContainerItemIDOptions.Panel1.Controls.Add(Me.PanelISO)
        Me.SplitContainerItemIDOptions.Panel1Collapsed = true
        '
        'SplitContainerItemIDOptions.Panel2
        '
        Me.SplitContainerItemIDOptions.Panel2.Controls.Add(Me.PanelGen)
        Me.SplitContainerItemIDOptions.Size = New System.Drawing.Size(211, 183)
        Me.SplitContainerItemIDOptions.SplitterDistance = 109
        Me.SplitContainerItemIDOptions.SplitterWidth = 1
        Me.SplitContainerItemIDOptions.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(145, 150)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 13)
        Me.Label1.TabIndex = 183
        Me.Label1.Text = "Hose"
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Location = New System.Drawing.Point(12, 151)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 183
        Me.Label6.Text = "Sub system"
        '
        'CompBalloonCtrl
        '
        Me.CompBalloonCtrl.AutoSize = true
        Me.CompBalloonCtrl.BackColor = System.Drawing.Color.Transparent
        Me.CompBalloonCtrl.Location = New System.Drawing.Point(12, 65)
        Me.CompBalloonCtrl.MaximumSize = New System.Drawing.Size(150, 125)
        Me.CompBalloonCtrl.MinimumSize = New System.Drawing.Size(50, 45)
        Me.CompBalloonCtrl.Name = "CompBalloonCtrl"
        Me.CompBalloonCtrl.Size = New System.Drawing.Size(50, 45)
        Me.CompBalloonCtrl.TabIndex = 20
        '
        'AccessoryBalloonCtrl
        '
        Me.AccessoryBalloonCtrl.AutoSize = true
        Me.AccessoryBalloonCtrl.BackColor = System.Drawing.Color.Transparent
        Me.AccessoryBalloonCtrl.Location = New System.Drawing.Point(145, 65)
        Me.AccessoryBalloonCtrl.MaximumSize = New System.Drawing.Size(150, 125)
        Me.AccessoryBalloonCtrl.MinimumSize = New System.Drawing.Size(50, 45)
        Me.AccessoryBalloonCtrl.Name = "AccessoryBalloonCtrl"
        Me.AccessoryBalloonCtrl.Size = New System.Drawing.Size(50, 45)
        Me.AccessoryBalloonCtrl.TabIndex = 22
        '
        'SubSystemBalloonCtrl
        '
        Me.SubSystemBalloonCtrl.AutoSize = true
        Me.SubSystemBalloonCtrl.BackColor = System.Drawing.Color.Transparent
        Me.SubSystemBalloonCtrl.Location = New System.Drawing.Point(12, 174)
        Me.SubSystemBalloonCtrl.MaximumSize = New System.Drawing.Size(150, 125)
        Me.SubSystemBalloonCtrl.MinimumSize = New System.Drawing.Size(50, 45)
        Me.SubSystemBalloonCtrl.Name = "SubSystemBalloonCtrl"
        Me.SubSystemBalloonCtrl.Size = New System.Drawing.Size(50, 45)
        Me.SubSystemBalloonCtrl.TabIndex = 21
        '
        'HoseBalloonControl
        '
        Me.HoseBalloonControl.AutoSize = true
        Me.HoseBalloonControl.BackColor = System.Drawing.Color.Transparent
        Me.HoseBalloonControl.Location = New System.Drawing.Point(145, 174)
        Me.HoseBalloonControl.MaximumSize = New System.Drawing.Size(150, 125)
        Me.HoseBalloonControl.MinimumSize = New System.Drawing.Size(50, 45)
        Me.HoseBalloonControl.Name = "HoseBalloonControl"
        Me.HoseBalloonControl.Size = New System.Drawing.Size(50, 45)
        Me.HoseBalloonControl.TabIndex = 21
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(145, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.TabIndex = 182
        Me.Label5.Text = "Accessory"
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(12, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 181
        Me.Label2.Text = "Component"
        '
        'GrpLineCompBalloon
        '
        Me.GrpLineCompBalloon.Caption = "Balloon type"
        Me.GrpLineCompBalloon.LineColor = System.Drawing.Color.DarkGray
        Me.GrpLineCompBalloon.Location = New System.Drawing.Point(12, 6)
        Me.GrpLineCompBalloon.Margin = New System.Windows.Forms.Padding(0)
        Me.GrpLineCompBalloon.Name = "GrpLineCompBalloon"
        Me.GrpLineCompBalloon.Size = New System.Drawing.Size(211, 19)
        Me.GrpLineCompBalloon.TabIndex = 39
        Me.GrpLineCompBalloon.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'ChkUseCurntBalloonType
        '
        Me.ChkUseCurntBalloonType.Checked = true
        Me.ChkUseCurntBalloonType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkUseCurntBalloonType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ChkUseCurntBalloonType.Location = New System.Drawing.Point(12, 270)
        Me.ChkUseCurntBalloonType.Name = "ChkUseCurntBalloonType"
        Me.ChkUseCurntBalloonType.Size = New System.Drawing.Size(211, 20)
        Me.ChkUseCurntBalloonType.TabIndex = 26
        Me.ChkUseCurntBalloonType.Text = "Use current balloon type"
        Me.ChkUseCurntBalloonType.UseVisualStyleBackColor = true
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "up.ico")
        Me.ImageList1.Images.SetKeyName(1, "down.ico")
        Me.ImageList1.Images.SetKeyName(2, "collapse.ico")
        Me.ImageList1.Images.SetKeyName(3, "expand.ico")
        Me.ImageList1.Images.SetKeyName(4, "CloseButton.png")
        '
        'CommandGenerateItem
        '
        Me.CommandGenerateItem.AccessibleName = "CommandGenerateItem"
        '
        'CommandCancel
        '
        Me.CommandCancel.AccessibleName = "CommandCancel"
        '
        'Label4
        '
        Me.Label4.AccessibleName = "Label4"
        '
        'Label3
        '
        Me.Label3.AccessibleName = "Label3"
        '
        'TxtCircuit
        '
        Me.TxtCircuit.AccessibleName = "TxtCircuit"
        '
        'TxtInstallation
        '
        Me.TxtInstallation.AccessibleName = "TxtInstallation"
        '
        'PanelISO
        '
        Me.PanelISO.AccessibleName = "PanelISO"
        '
        'ChkIncludeChildISO
        '
        Me.ChkIncludeChildISO.AccessibleName = "ChkIncludeChildISO"
        '
        'CmbMediumCode
        '
        Me.CmbMediumCode.AccessibleName = "CmbMediumCode"
        '
        'GroupLine5
        '
        Me.GroupLine5.AccessibleName = "GroupLine5"
        '
        'LabelMediumCode
        '
        Me.LabelMediumCode.AccessibleName = "LabelMediumCode"
        '
        'PanelGen
        '
        Me.PanelGen.AccessibleName = "PanelGen"
        '
        'ChkIncludeChild
        '
        Me.ChkIncludeChild.AccessibleName = "ChkIncludeChild"
        '
        'ChkAssmblyID
        '
        Me.ChkAssmblyID.AccessibleName = "ChkAssmblyID"
        '
        'GrpLineItemIDOp
        '
        Me.GrpLineItemIDOp.AccessibleName = "GrpLineItemIDOp"
        '
        'Label8
        '
        Me.Label8.AccessibleName = "Label8"
        '
        'Label7
        '
        Me.Label7.AccessibleName = "Label7"
        '
        'txtAssemblyID
        '
        Me.txtAssemblyID.AccessibleName = "txtAssemblyID"
        '
        'txtStartWith
        '
        Me.txtStartWith.AccessibleName = "txtStartWith"
        '
        'Panel1
        '
        Me.Panel1.AccessibleName = "Panel1"
        '
        'ChkHoses
        '
        Me.ChkHoses.AccessibleName = "ChkHoses"
        '
        'chkComponents
        '
        Me.chkComponents.AccessibleName = "chkComponents"
        '
        'GrpLineItemIncluded
        '
        Me.GrpLineItemIncluded.AccessibleName = "GrpLineItemIncluded"
        '
        'chkSystemAccessories
        '
        Me.chkSystemAccessories.AccessibleName = "chkSystemAccessories"
        '
        'chkCompAccessories
        '
        Me.chkCompAccessories.AccessibleName = "chkCompAccessories"
        '
        'Panel3
        '
        Me.Panel3.AccessibleName = "Panel3"
        '
        'lblStatus
        '
        Me.lblStatus.AccessibleName = "lblStatus"
        '
        'SplitContainerItemID
        '
        Me.SplitContainerItemID.AccessibleName = "SplitContainerItemID"
        '
        'SplitContainerItemIDOptions
        '
        Me.SplitContainerItemIDOptions.AccessibleName = "SplitContainerItemIDOptions"
        '
        'Label1
        '
        Me.Label1.AccessibleName = "Label1"
        '
        'Label6
        '
        Me.Label6.AccessibleName = "Label6"
        '
        'CompBalloonCtrl
        '
        Me.CompBalloonCtrl.AccessibleName = "CompBalloonCtrl"
        '
        'AccessoryBalloonCtrl
        '
        Me.AccessoryBalloonCtrl.AccessibleName = "AccessoryBalloonCtrl"
        '
        'SubSystemBalloonCtrl
        '
        Me.SubSystemBalloonCtrl.AccessibleName = "SubSystemBalloonCtrl"
        '
        'HoseBalloonControl
        '
        Me.HoseBalloonControl.AccessibleName = "HoseBalloonControl"
        '
        'Label5
        '
        Me.Label5.AccessibleName = "Label5"
        '
        'Label2
        '
        Me.Label2.AccessibleName = "Label2"
        '
        'GrpLineCompBalloon
        '
        Me.GrpLineCompBalloon.AccessibleName = "GrpLineCompBalloon"
        '
        'ChkUseCurntBalloonType
        '
        Me.ChkUseCurntBalloonType.AccessibleName = "ChkUseCurntBalloonType"
        '
        'FGenerateItem
        '
        Me.AcceptButton = Me.CommandGenerateItem
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CommandCancel
        Me.ClientSize = New System.Drawing.Size(499, 350)
        Me.Controls.Add(Me.SplitContainerItemID)
        Me.Controls.Add(Me.Panel3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(1, 58)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "FGenerateItem"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Reassign Item ID"
        Me.PanelISO.ResumeLayout(false)
        Me.PanelISO.PerformLayout
        Me.PanelGen.ResumeLayout(false)
        Me.PanelGen.PerformLayout
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        Me.Panel3.ResumeLayout(false)
        Me.Panel3.PerformLayout
        Me.SplitContainerItemID.Panel1.ResumeLayout(false)
        Me.SplitContainerItemID.Panel2.ResumeLayout(false)
        Me.SplitContainerItemID.Panel2.PerformLayout
        CType(Me.SplitContainerItemID,System.ComponentModel.ISupportInitialize).EndInit
        Me.SplitContainerItemID.ResumeLayout(false)
        Me.SplitContainerItemIDOptions.Panel1.ResumeLayout(false)
        Me.SplitContainerItemIDOptions.Panel2.ResumeLayout(false)
        CType(Me.SplitContainerItemIDOptions,System.ComponentModel.ISupportInitialize).EndInit
        Me.SplitContainerItemIDOptions.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
End Class
