Partial Class FPartsList
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FPartsList))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RadActivePage = New System.Windows.Forms.RadioButton()
        Me.RadSelect = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkComponents = New System.Windows.Forms.CheckBox()
        Me.ChkHoses = New System.Windows.Forms.CheckBox()
        Me.chkSystemAccessories = New System.Windows.Forms.CheckBox()
        Me.chkCompAccessories = New System.Windows.Forms.CheckBox()
        Me.ButtNext = New System.Windows.Forms.Button()
        Me.GroupLine3 = New HyDrawControls.GroupLine()
        Me.GroupLine1 = New HyDrawControls.GroupLine()
        Me.DataGridPartsList = New System.Windows.Forms.DataGridView()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ButtUp = New System.Windows.Forms.Button()
        Me.ButtDown = New System.Windows.Forms.Button()
        Me.ButtDelete = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.LblMsg = New System.Windows.Forms.Label()
        Me.ButtBack = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.BtnUpdate = New System.Windows.Forms.Button()
        Me.ButtExporttoExcel = New System.Windows.Forms.Button()
        Me.ButtInsert = New System.Windows.Forms.Button()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.ChkSubsystem = New System.Windows.Forms.CheckBox()
        Me.GroupLine5 = New HyDrawControls.GroupLine()
        Me.cmbFormats = New System.Windows.Forms.ComboBox()
        Me.ButtTopCancel = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.GroupLine4 = New HyDrawControls.GroupLine()
        Me.ChkGroupIdentical = New System.Windows.Forms.CheckBox()
        Me.GroupLine2 = New HyDrawControls.GroupLine()
        Me.PanelInsert = New System.Windows.Forms.Panel()
        Me.lblPropmpt = New System.Windows.Forms.Label()
        Me.buttCancelCreate = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.DataGridPartsList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBottom.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.PanelInsert.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.AccessibleName = "Panel3"
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.RadActivePage)
        Me.Panel3.Controls.Add(Me.RadSelect)
        Me.Panel3.Location = New System.Drawing.Point(439, 513)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(197, 72)
        Me.Panel3.TabIndex = 1
        Me.Panel3.Visible = False
        '
        'Label2
        '
        Me.Label2.AccessibleName = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(43, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Selected symbols"
        '
        'Label1
        '
        Me.Label1.AccessibleName = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(43, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Active drawing"
        '
        'RadActivePage
        '
        Me.RadActivePage.AccessibleName = "RadActivePage"
        Me.RadActivePage.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadActivePage.Image = CType(resources.GetObject("RadActivePage.Image"), System.Drawing.Image)
        Me.RadActivePage.Location = New System.Drawing.Point(10, 5)
        Me.RadActivePage.Name = "RadActivePage"
        Me.RadActivePage.Size = New System.Drawing.Size(27, 27)
        Me.RadActivePage.TabIndex = 0
        Me.RadActivePage.UseVisualStyleBackColor = True
        '
        'RadSelect
        '
        Me.RadSelect.AccessibleName = "RadSelect"
        Me.RadSelect.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadSelect.Image = CType(resources.GetObject("RadSelect.Image"), System.Drawing.Image)
        Me.RadSelect.Location = New System.Drawing.Point(10, 36)
        Me.RadSelect.Name = "RadSelect"
        Me.RadSelect.Size = New System.Drawing.Size(27, 27)
        Me.RadSelect.TabIndex = 2
        Me.RadSelect.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.AccessibleName = "Panel1"
        Me.Panel1.Controls.Add(Me.chkComponents)
        Me.Panel1.Controls.Add(Me.ChkHoses)
        Me.Panel1.Controls.Add(Me.chkSystemAccessories)
        Me.Panel1.Controls.Add(Me.chkCompAccessories)
        Me.Panel1.Location = New System.Drawing.Point(7, 27)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(197, 124)
        Me.Panel1.TabIndex = 2
        '
        'chkComponents
        '
        Me.chkComponents.AccessibleName = "chkComponents"
        Me.chkComponents.AutoSize = True
        Me.chkComponents.Checked = True
        Me.chkComponents.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkComponents.Location = New System.Drawing.Point(16, 9)
        Me.chkComponents.Name = "chkComponents"
        Me.chkComponents.Size = New System.Drawing.Size(155, 17)
        Me.chkComponents.TabIndex = 0
        Me.chkComponents.Text = "Sub systems && components"
        Me.chkComponents.UseVisualStyleBackColor = True
        '
        'ChkHoses
        '
        Me.ChkHoses.AccessibleName = "ChkHoses"
        Me.ChkHoses.AutoSize = True
        Me.ChkHoses.Location = New System.Drawing.Point(16, 82)
        Me.ChkHoses.Name = "ChkHoses"
        Me.ChkHoses.Size = New System.Drawing.Size(56, 17)
        Me.ChkHoses.TabIndex = 2
        Me.ChkHoses.Text = "Hoses"
        Me.ChkHoses.UseVisualStyleBackColor = True
        '
        'chkSystemAccessories
        '
        Me.chkSystemAccessories.AccessibleName = "chkSystemAccessories"
        Me.chkSystemAccessories.AutoSize = True
        Me.chkSystemAccessories.Location = New System.Drawing.Point(16, 59)
        Me.chkSystemAccessories.Name = "chkSystemAccessories"
        Me.chkSystemAccessories.Size = New System.Drawing.Size(119, 17)
        Me.chkSystemAccessories.TabIndex = 2
        Me.chkSystemAccessories.Text = "System accessories"
        Me.chkSystemAccessories.UseVisualStyleBackColor = True
        '
        'chkCompAccessories
        '
        Me.chkCompAccessories.AccessibleName = "chkCompAccessories"
        Me.chkCompAccessories.AutoSize = True
        Me.chkCompAccessories.Checked = True
        Me.chkCompAccessories.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCompAccessories.Location = New System.Drawing.Point(16, 33)
        Me.chkCompAccessories.Name = "chkCompAccessories"
        Me.chkCompAccessories.Size = New System.Drawing.Size(83, 17)
        Me.chkCompAccessories.TabIndex = 1
        Me.chkCompAccessories.Text = "Accessories"
        Me.chkCompAccessories.UseVisualStyleBackColor = True
        '
        'ButtNext
        '
        Me.ButtNext.AccessibleName = "ButtNext"
        Me.ButtNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtNext.Location = New System.Drawing.Point(236, 162)
        Me.ButtNext.Name = "ButtNext"
        Me.ButtNext.Size = New System.Drawing.Size(75, 25)
        Me.ButtNext.TabIndex = 0
        Me.ButtNext.Text = "Next"
        Me.ButtNext.UseVisualStyleBackColor = True
        '
        'GroupLine3
        '
        Me.GroupLine3.AccessibleName = "GroupLine3"
        Me.GroupLine3.Caption = "Selection"
        Me.GroupLine3.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine3.Location = New System.Drawing.Point(439, 495)
        Me.GroupLine3.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine3.Name = "GroupLine3"
        Me.GroupLine3.Size = New System.Drawing.Size(197, 19)
        Me.GroupLine3.TabIndex = 1
        Me.GroupLine3.TabStop = False
        Me.GroupLine3.TextColor = System.Drawing.SystemColors.ActiveCaption
        Me.GroupLine3.Visible = False
        '
        'GroupLine1
        '
        Me.GroupLine1.AccessibleName = "GroupLine1"
        Me.GroupLine1.Caption = "Items included"
        Me.GroupLine1.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine1.Location = New System.Drawing.Point(8, 9)
        Me.GroupLine1.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine1.Name = "GroupLine1"
        Me.GroupLine1.Size = New System.Drawing.Size(196, 19)
        Me.GroupLine1.TabIndex = 1
        Me.GroupLine1.TabStop = False
        Me.GroupLine1.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'DataGridPartsList
        '
        Me.DataGridPartsList.AccessibleName = "DataGridPartsList"
        Me.DataGridPartsList.AllowUserToAddRows = False
        Me.DataGridPartsList.AllowUserToDeleteRows = False
        Me.DataGridPartsList.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.DataGridPartsList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridPartsList.BackgroundColor = System.Drawing.Color.White
        Me.DataGridPartsList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridPartsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridPartsList.Location = New System.Drawing.Point(0, 0)
        Me.DataGridPartsList.MultiSelect = False
        Me.DataGridPartsList.Name = "DataGridPartsList"
        Me.DataGridPartsList.RowHeadersVisible = False
        Me.DataGridPartsList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridPartsList.Size = New System.Drawing.Size(532, 320)
        Me.DataGridPartsList.TabIndex = 7
        Me.DataGridPartsList.TabStop = False
        '
        'PanelBottom
        '
        Me.PanelBottom.AccessibleName = "PanelBottom"
        Me.PanelBottom.Controls.Add(Me.Panel4)
        Me.PanelBottom.Controls.Add(Me.Panel5)
        Me.PanelBottom.Location = New System.Drawing.Point(12, 7)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(578, 370)
        Me.PanelBottom.TabIndex = 1
        Me.PanelBottom.Visible = False
        '
        'Panel4
        '
        Me.Panel4.AccessibleName = "Panel4"
        Me.Panel4.Controls.Add(Me.DataGridPartsList)
        Me.Panel4.Controls.Add(Me.Panel2)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(578, 320)
        Me.Panel4.TabIndex = 9
        '
        'Panel2
        '
        Me.Panel2.AccessibleName = "Panel2"
        Me.Panel2.Controls.Add(Me.ButtUp)
        Me.Panel2.Controls.Add(Me.ButtDown)
        Me.Panel2.Controls.Add(Me.ButtDelete)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(532, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(46, 320)
        Me.Panel2.TabIndex = 5
        '
        'ButtUp
        '
        Me.ButtUp.AccessibleName = "ButtUp"
        Me.ButtUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtUp.Enabled = False
        Me.ButtUp.Image = My.Resources.Resources.Move_Up_copy
        Me.ButtUp.Location = New System.Drawing.Point(8, 151)
        Me.ButtUp.Name = "ButtUp"
        Me.ButtUp.Size = New System.Drawing.Size(27, 27)
        Me.ButtUp.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.ButtUp, "Move Up")
        Me.ButtUp.UseVisualStyleBackColor = True
        '
        'ButtDown
        '
        Me.ButtDown.AccessibleName = "ButtDown"
        Me.ButtDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtDown.Enabled = False
        Me.ButtDown.Image = My.Resources.Resources.Move_down_copy
        Me.ButtDown.Location = New System.Drawing.Point(8, 189)
        Me.ButtDown.Name = "ButtDown"
        Me.ButtDown.Size = New System.Drawing.Size(27, 27)
        Me.ButtDown.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.ButtDown, "Move down")
        Me.ButtDown.UseVisualStyleBackColor = True
        '
        'ButtDelete
        '
        Me.ButtDelete.AccessibleName = "ButtDelete"
        Me.ButtDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtDelete.Enabled = False
        Me.ButtDelete.Image = My.Resources.Resources.DeleteSmall
        Me.ButtDelete.Location = New System.Drawing.Point(8, 113)
        Me.ButtDelete.Name = "ButtDelete"
        Me.ButtDelete.Size = New System.Drawing.Size(27, 27)
        Me.ButtDelete.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.ButtDelete, "Delete")
        Me.ButtDelete.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.AccessibleName = "Panel5"
        Me.Panel5.Controls.Add(Me.LblMsg)
        Me.Panel5.Controls.Add(Me.ButtBack)
        Me.Panel5.Controls.Add(Me.butCancel)
        Me.Panel5.Controls.Add(Me.BtnUpdate)
        Me.Panel5.Controls.Add(Me.ButtExporttoExcel)
        Me.Panel5.Controls.Add(Me.ButtInsert)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 320)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(578, 50)
        Me.Panel5.TabIndex = 10
        '
        'LblMsg
        '
        Me.LblMsg.AccessibleName = "LblMsg"
        Me.LblMsg.AutoSize = True
        Me.LblMsg.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblMsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblMsg.Location = New System.Drawing.Point(0, 0)
        Me.LblMsg.Name = "LblMsg"
        Me.LblMsg.Size = New System.Drawing.Size(178, 13)
        Me.LblMsg.TabIndex = 14
        Me.LblMsg.Text = "** Double click the blank cell to edit."
        Me.LblMsg.Visible = False
        '
        'ButtBack
        '
        Me.ButtBack.AccessibleName = "ButtBack"
        Me.ButtBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtBack.Location = New System.Drawing.Point(8, 22)
        Me.ButtBack.Name = "ButtBack"
        Me.ButtBack.Size = New System.Drawing.Size(75, 25)
        Me.ButtBack.TabIndex = 13
        Me.ButtBack.Text = "Back"
        Me.ButtBack.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.AccessibleName = "butCancel"
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.Location = New System.Drawing.Point(456, 22)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 25)
        Me.butCancel.TabIndex = 9
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'BtnUpdate
        '
        Me.BtnUpdate.AccessibleName = "BtnUpdate"
        Me.BtnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnUpdate.Location = New System.Drawing.Point(168, 22)
        Me.BtnUpdate.Name = "BtnUpdate"
        Me.BtnUpdate.Size = New System.Drawing.Size(76, 25)
        Me.BtnUpdate.TabIndex = 11
        Me.BtnUpdate.Text = "Update"
        Me.ToolTip1.SetToolTip(Me.BtnUpdate, "Update the properties values in to the symbol")
        Me.BtnUpdate.UseVisualStyleBackColor = True
        '
        'ButtExporttoExcel
        '
        Me.ButtExporttoExcel.AccessibleName = "ButtExporttoExcel"
        Me.ButtExporttoExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtExporttoExcel.Location = New System.Drawing.Point(86, 22)
        Me.ButtExporttoExcel.Name = "ButtExporttoExcel"
        Me.ButtExporttoExcel.Size = New System.Drawing.Size(76, 25)
        Me.ButtExporttoExcel.TabIndex = 12
        Me.ButtExporttoExcel.Text = "Export"
        Me.ButtExporttoExcel.UseVisualStyleBackColor = True
        '
        'ButtInsert
        '
        Me.ButtInsert.AccessibleName = "ButtInsert"
        Me.ButtInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtInsert.Location = New System.Drawing.Point(375, 22)
        Me.ButtInsert.Name = "ButtInsert"
        Me.ButtInsert.Size = New System.Drawing.Size(75, 25)
        Me.ButtInsert.TabIndex = 10
        Me.ButtInsert.Text = "Insert"
        Me.ButtInsert.UseVisualStyleBackColor = True
        '
        'PanelTop
        '
        Me.PanelTop.AccessibleName = "PanelTop"
        Me.PanelTop.Controls.Add(Me.ChkSubsystem)
        Me.PanelTop.Controls.Add(Me.GroupLine5)
        Me.PanelTop.Controls.Add(Me.cmbFormats)
        Me.PanelTop.Controls.Add(Me.ButtTopCancel)
        Me.PanelTop.Controls.Add(Me.lblStatus)
        Me.PanelTop.Controls.Add(Me.ButtNext)
        Me.PanelTop.Controls.Add(Me.Panel1)
        Me.PanelTop.Controls.Add(Me.GroupLine4)
        Me.PanelTop.Controls.Add(Me.GroupLine1)
        Me.PanelTop.Controls.Add(Me.ChkGroupIdentical)
        Me.PanelTop.Controls.Add(Me.GroupLine2)
        Me.PanelTop.Location = New System.Drawing.Point(12, 383)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(408, 202)
        Me.PanelTop.TabIndex = 0
        '
        'ChkSubsystem
        '
        Me.ChkSubsystem.AccessibleName = "ChkSubsystem"
        Me.ChkSubsystem.AutoSize = True
        Me.ChkSubsystem.Checked = True
        Me.ChkSubsystem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkSubsystem.Location = New System.Drawing.Point(223, 85)
        Me.ChkSubsystem.Name = "ChkSubsystem"
        Me.ChkSubsystem.Size = New System.Drawing.Size(113, 17)
        Me.ChkSubsystem.TabIndex = 10
        Me.ChkSubsystem.Text = "Include child items"
        Me.ChkSubsystem.UseVisualStyleBackColor = True
        '
        'GroupLine5
        '
        Me.GroupLine5.AccessibleName = "GroupLine5"
        Me.GroupLine5.Caption = "Sub system"
        Me.GroupLine5.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine5.Location = New System.Drawing.Point(214, 60)
        Me.GroupLine5.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine5.Name = "GroupLine5"
        Me.GroupLine5.Size = New System.Drawing.Size(174, 19)
        Me.GroupLine5.TabIndex = 9
        Me.GroupLine5.TabStop = False
        Me.GroupLine5.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'cmbFormats
        '
        Me.cmbFormats.AccessibleName = "cmbFormats"
        Me.cmbFormats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFormats.FormattingEnabled = True
        Me.cmbFormats.Location = New System.Drawing.Point(223, 130)
        Me.cmbFormats.Name = "cmbFormats"
        Me.cmbFormats.Size = New System.Drawing.Size(165, 21)
        Me.cmbFormats.TabIndex = 8
        '
        'ButtTopCancel
        '
        Me.ButtTopCancel.AccessibleName = "ButtTopCancel"
        Me.ButtTopCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtTopCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtTopCancel.Location = New System.Drawing.Point(315, 162)
        Me.ButtTopCancel.Name = "ButtTopCancel"
        Me.ButtTopCancel.Size = New System.Drawing.Size(75, 25)
        Me.ButtTopCancel.TabIndex = 1
        Me.ButtTopCancel.Text = "Cancel"
        Me.ButtTopCancel.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AccessibleName = "lblStatus"
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(5, 166)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(46, 13)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.Text = "Status : "
        Me.lblStatus.Visible = False
        '
        'GroupLine4
        '
        Me.GroupLine4.AccessibleName = "GroupLine4"
        Me.GroupLine4.Caption = "Format"
        Me.GroupLine4.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine4.Location = New System.Drawing.Point(214, 105)
        Me.GroupLine4.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine4.Name = "GroupLine4"
        Me.GroupLine4.Size = New System.Drawing.Size(174, 19)
        Me.GroupLine4.TabIndex = 1
        Me.GroupLine4.TabStop = False
        Me.GroupLine4.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'ChkGroupIdentical
        '
        Me.ChkGroupIdentical.AccessibleName = "ChkGroupIdentical"
        Me.ChkGroupIdentical.AutoSize = True
        Me.ChkGroupIdentical.Checked = True
        Me.ChkGroupIdentical.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGroupIdentical.Location = New System.Drawing.Point(223, 40)
        Me.ChkGroupIdentical.Name = "ChkGroupIdentical"
        Me.ChkGroupIdentical.Size = New System.Drawing.Size(124, 17)
        Me.ChkGroupIdentical.TabIndex = 3
        Me.ChkGroupIdentical.Text = "Group identical items"
        Me.ChkGroupIdentical.UseVisualStyleBackColor = True
        '
        'GroupLine2
        '
        Me.GroupLine2.AccessibleName = "GroupLine2"
        Me.GroupLine2.Caption = "Grouping"
        Me.GroupLine2.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine2.Location = New System.Drawing.Point(214, 9)
        Me.GroupLine2.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine2.Name = "GroupLine2"
        Me.GroupLine2.Size = New System.Drawing.Size(174, 19)
        Me.GroupLine2.TabIndex = 1
        Me.GroupLine2.TabStop = False
        Me.GroupLine2.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'PanelInsert
        '
        Me.PanelInsert.AccessibleName = "PanelInsert"
        Me.PanelInsert.Controls.Add(Me.lblPropmpt)
        Me.PanelInsert.Controls.Add(Me.buttCancelCreate)
        Me.PanelInsert.Location = New System.Drawing.Point(426, 392)
        Me.PanelInsert.Name = "PanelInsert"
        Me.PanelInsert.Size = New System.Drawing.Size(312, 100)
        Me.PanelInsert.TabIndex = 5
        Me.PanelInsert.Visible = False
        '
        'lblPropmpt
        '
        Me.lblPropmpt.AccessibleName = "lblPropmpt"
        Me.lblPropmpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPropmpt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPropmpt.Location = New System.Drawing.Point(10, 8)
        Me.lblPropmpt.Name = "lblPropmpt"
        Me.lblPropmpt.Size = New System.Drawing.Size(293, 44)
        Me.lblPropmpt.TabIndex = 1
        Me.lblPropmpt.Text = "Select area to insert parts list."
        Me.lblPropmpt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'buttCancelCreate
        '
        Me.buttCancelCreate.AccessibleName = "buttCancelCreate"
        Me.buttCancelCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttCancelCreate.Location = New System.Drawing.Point(224, 64)
        Me.buttCancelCreate.Name = "buttCancelCreate"
        Me.buttCancelCreate.Size = New System.Drawing.Size(75, 25)
        Me.buttCancelCreate.TabIndex = 0
        Me.buttCancelCreate.Text = "Cancel"
        Me.buttCancelCreate.UseVisualStyleBackColor = True
        '
        'FPartsList
        '
        Me.AcceptButton = Me.ButtNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtTopCancel
        Me.ClientSize = New System.Drawing.Size(746, 593)
        Me.Controls.Add(Me.PanelInsert)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.GroupLine3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(1, 58)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FPartsList"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " Create Parts List"
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.DataGridPartsList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.PanelInsert.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents RadSelect As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadActivePage As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtNext As System.Windows.Forms.Button
    Friend WithEvents GroupLine3 As HyDrawControls.GroupLine
    Friend WithEvents GroupLine1 As HyDrawControls.GroupLine
    Friend WithEvents DataGridPartsList As System.Windows.Forms.DataGridView
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ButtUp As System.Windows.Forms.Button
    Friend WithEvents ButtDown As System.Windows.Forms.Button
    Friend WithEvents ButtDelete As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents LblMsg As Label
    Friend WithEvents ButtBack As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents BtnUpdate As System.Windows.Forms.Button
    Friend WithEvents ButtExporttoExcel As System.Windows.Forms.Button
    Friend WithEvents ButtInsert As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents ChkSubsystem As System.Windows.Forms.CheckBox
    Friend WithEvents GroupLine5 As HyDrawControls.GroupLine
    Friend WithEvents cmbFormats As System.Windows.Forms.ComboBox
    Friend WithEvents ButtTopCancel As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents GroupLine4 As HyDrawControls.GroupLine
    Friend WithEvents ChkGroupIdentical As System.Windows.Forms.CheckBox
    Friend WithEvents GroupLine2 As HyDrawControls.GroupLine
    Friend WithEvents PanelInsert As Panel
    Friend WithEvents buttCancelCreate As Button
    Friend WithEvents lblPropmpt As Label
End Class
