<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FConnectorList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.GroupLine2 = New HyDrawControls.GroupLine()
        Me.ButtNext = New System.Windows.Forms.Button()
        Me.DataGridConnectorList = New System.Windows.Forms.DataGridView()
        Me.ButtCancel = New System.Windows.Forms.Button()
        Me.ButtBack = New System.Windows.Forms.Button()
        Me.ButtInsert = New System.Windows.Forms.Button()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.RbtnHose = New System.Windows.Forms.RadioButton()
        Me.RbtnPipeTube = New System.Windows.Forms.RadioButton()
        Me.cmbFormats = New System.Windows.Forms.ComboBox()
        Me.GroupLine4 = New HyDrawControls.GroupLine()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.ButtTopCancel = New System.Windows.Forms.Button()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.PanelControls = New System.Windows.Forms.Panel()
        Me.ButtReverse = New System.Windows.Forms.Button()
        Me.ButtDown = New System.Windows.Forms.Button()
        Me.ButtUp = New System.Windows.Forms.Button()
        Me.ButtDelete = New System.Windows.Forms.Button()
        Me.LblMsg = New System.Windows.Forms.Label()
        Me.BtnUpdate = New System.Windows.Forms.Button()
        Me.ButtExporttoExcel = New System.Windows.Forms.Button()
        Me.PanelInsert = New System.Windows.Forms.Panel()
        Me.lblPropmpt = New System.Windows.Forms.Label()
        Me.buttCancelCreate = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        CType(Me.DataGridConnectorList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTop.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.PanelControls.SuspendLayout()
        Me.PanelInsert.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupLine2
        '
        Me.GroupLine2.AccessibleName = "GroupLine2"
        Me.GroupLine2.Caption = "Connector Type"
        Me.GroupLine2.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine2.Location = New System.Drawing.Point(7, 8)
        Me.GroupLine2.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine2.Name = "GroupLine2"
        Me.GroupLine2.Size = New System.Drawing.Size(180, 19)
        Me.GroupLine2.TabIndex = 0
        Me.GroupLine2.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'ButtNext
        '
        Me.ButtNext.AccessibleName = "ButtNext"
        Me.ButtNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtNext.Location = New System.Drawing.Point(253, 127)
        Me.ButtNext.Name = "ButtNext"
        Me.ButtNext.Size = New System.Drawing.Size(75, 25)
        Me.ButtNext.TabIndex = 1
        Me.ButtNext.Text = "Next"
        Me.ButtNext.UseVisualStyleBackColor = True
        '
        'DataGridConnectorList
        '
        Me.DataGridConnectorList.AccessibleName = "DataGridConnectorList"
        Me.DataGridConnectorList.AllowUserToAddRows = False
        Me.DataGridConnectorList.AllowUserToDeleteRows = False
        Me.DataGridConnectorList.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.DataGridConnectorList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridConnectorList.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridConnectorList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridConnectorList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridConnectorList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridConnectorList.Location = New System.Drawing.Point(3, 0)
        Me.DataGridConnectorList.Name = "DataGridConnectorList"
        Me.DataGridConnectorList.RowHeadersVisible = False
        Me.DataGridConnectorList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridConnectorList.Size = New System.Drawing.Size(478, 241)
        Me.DataGridConnectorList.TabIndex = 6
        Me.DataGridConnectorList.TabStop = False
        '
        'ButtCancel
        '
        Me.ButtCancel.AccessibleName = "ButtCancel"
        Me.ButtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtCancel.Location = New System.Drawing.Point(405, 26)
        Me.ButtCancel.Name = "ButtCancel"
        Me.ButtCancel.Size = New System.Drawing.Size(75, 25)
        Me.ButtCancel.TabIndex = 0
        Me.ButtCancel.Text = "Cancel"
        Me.ButtCancel.UseVisualStyleBackColor = True
        '
        'ButtBack
        '
        Me.ButtBack.AccessibleName = "ButtBack"
        Me.ButtBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtBack.Location = New System.Drawing.Point(3, 26)
        Me.ButtBack.Name = "ButtBack"
        Me.ButtBack.Size = New System.Drawing.Size(75, 25)
        Me.ButtBack.TabIndex = 2
        Me.ButtBack.Text = "Back"
        Me.ButtBack.UseVisualStyleBackColor = True
        '
        'ButtInsert
        '
        Me.ButtInsert.AccessibleName = "ButtInsert"
        Me.ButtInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtInsert.Location = New System.Drawing.Point(318, 26)
        Me.ButtInsert.Name = "ButtInsert"
        Me.ButtInsert.Size = New System.Drawing.Size(81, 25)
        Me.ButtInsert.TabIndex = 1
        Me.ButtInsert.Text = "Insert"
        Me.ButtInsert.UseVisualStyleBackColor = True
        '
        'PanelTop
        '
        Me.PanelTop.AccessibleName = "PanelTop"
        Me.PanelTop.Controls.Add(Me.RbtnHose)
        Me.PanelTop.Controls.Add(Me.RbtnPipeTube)
        Me.PanelTop.Controls.Add(Me.cmbFormats)
        Me.PanelTop.Controls.Add(Me.GroupLine4)
        Me.PanelTop.Controls.Add(Me.lblStatus)
        Me.PanelTop.Controls.Add(Me.ButtTopCancel)
        Me.PanelTop.Controls.Add(Me.GroupLine2)
        Me.PanelTop.Controls.Add(Me.ButtNext)
        Me.PanelTop.Location = New System.Drawing.Point(12, 9)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(421, 171)
        Me.PanelTop.TabIndex = 3
        '
        'RbtnHose
        '
        Me.RbtnHose.AccessibleName = "RbtnHose"
        Me.RbtnHose.AutoSize = True
        Me.RbtnHose.Location = New System.Drawing.Point(12, 55)
        Me.RbtnHose.Name = "RbtnHose"
        Me.RbtnHose.Size = New System.Drawing.Size(50, 17)
        Me.RbtnHose.TabIndex = 12
        Me.RbtnHose.Text = "Hose"
        Me.RbtnHose.UseVisualStyleBackColor = True
        '
        'RbtnPipeTube
        '
        Me.RbtnPipeTube.AccessibleName = "RbtnPipeTube"
        Me.RbtnPipeTube.AutoSize = True
        Me.RbtnPipeTube.Checked = True
        Me.RbtnPipeTube.Location = New System.Drawing.Point(12, 32)
        Me.RbtnPipeTube.Name = "RbtnPipeTube"
        Me.RbtnPipeTube.Size = New System.Drawing.Size(83, 17)
        Me.RbtnPipeTube.TabIndex = 11
        Me.RbtnPipeTube.TabStop = True
        Me.RbtnPipeTube.Text = "Pipe && Tube"
        Me.RbtnPipeTube.UseVisualStyleBackColor = True
        '
        'cmbFormats
        '
        Me.cmbFormats.AccessibleName = "cmbFormats"
        Me.cmbFormats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFormats.FormattingEnabled = True
        Me.cmbFormats.Location = New System.Drawing.Point(210, 32)
        Me.cmbFormats.Name = "cmbFormats"
        Me.cmbFormats.Size = New System.Drawing.Size(189, 21)
        Me.cmbFormats.TabIndex = 10
        '
        'GroupLine4
        '
        Me.GroupLine4.AccessibleName = "GroupLine4"
        Me.GroupLine4.Caption = "Format"
        Me.GroupLine4.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine4.Location = New System.Drawing.Point(205, 8)
        Me.GroupLine4.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine4.Name = "GroupLine4"
        Me.GroupLine4.Size = New System.Drawing.Size(194, 19)
        Me.GroupLine4.TabIndex = 9
        Me.GroupLine4.TabStop = False
        Me.GroupLine4.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'lblStatus
        '
        Me.lblStatus.AccessibleName = "lblStatus"
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(202, 66)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(174, 13)
        Me.lblStatus.TabIndex = 8
        Me.lblStatus.Text = "Status : Preparing connectors list...."
        Me.lblStatus.Visible = False
        '
        'ButtTopCancel
        '
        Me.ButtTopCancel.AccessibleName = "ButtTopCancel"
        Me.ButtTopCancel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ButtTopCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtTopCancel.Location = New System.Drawing.Point(334, 127)
        Me.ButtTopCancel.Name = "ButtTopCancel"
        Me.ButtTopCancel.Size = New System.Drawing.Size(75, 25)
        Me.ButtTopCancel.TabIndex = 0
        Me.ButtTopCancel.Text = "Cancel"
        Me.ButtTopCancel.UseVisualStyleBackColor = True
        '
        'PanelBottom
        '
        Me.PanelBottom.AccessibleName = "PanelBottom"
        Me.PanelBottom.Controls.Add(Me.DataGridConnectorList)
        Me.PanelBottom.Controls.Add(Me.PanelControls)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBottom.Location = New System.Drawing.Point(0, 0)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelBottom.Size = New System.Drawing.Size(526, 241)
        Me.PanelBottom.TabIndex = 3
        '
        'PanelControls
        '
        Me.PanelControls.AccessibleName = "PanelControls"
        Me.PanelControls.Controls.Add(Me.ButtReverse)
        Me.PanelControls.Controls.Add(Me.ButtDown)
        Me.PanelControls.Controls.Add(Me.ButtUp)
        Me.PanelControls.Controls.Add(Me.ButtDelete)
        Me.PanelControls.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelControls.Location = New System.Drawing.Point(481, 0)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(45, 241)
        Me.PanelControls.TabIndex = 8
        '
        'ButtReverse
        '
        Me.ButtReverse.AccessibleName = "ButtReverse"
        Me.ButtReverse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtReverse.AutoSize = True
        Me.ButtReverse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtReverse.Enabled = False
        Me.ButtReverse.Image = Global.HyDrawCAD_ConnectorsList.My.Resources.Resources.Capture
        Me.ButtReverse.Location = New System.Drawing.Point(7, 47)
        Me.ButtReverse.Name = "ButtReverse"
        Me.ButtReverse.Size = New System.Drawing.Size(28, 27)
        Me.ButtReverse.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.ButtReverse, "Reverse")
        Me.ButtReverse.UseVisualStyleBackColor = True
        '
        'ButtDown
        '
        Me.ButtDown.AccessibleName = "ButtDown"
        Me.ButtDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtDown.AutoSize = True
        Me.ButtDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtDown.Enabled = False
        Me.ButtDown.Image = Global.HyDrawCAD_ConnectorsList.My.Resources.Resources.Move_down_copy
        Me.ButtDown.Location = New System.Drawing.Point(8, 156)
        Me.ButtDown.Name = "ButtDown"
        Me.ButtDown.Size = New System.Drawing.Size(27, 27)
        Me.ButtDown.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.ButtDown, "Move down")
        Me.ButtDown.UseVisualStyleBackColor = True
        '
        'ButtUp
        '
        Me.ButtUp.AccessibleName = "ButtUp"
        Me.ButtUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtUp.AutoSize = True
        Me.ButtUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtUp.Enabled = False
        Me.ButtUp.Image = Global.HyDrawCAD_ConnectorsList.My.Resources.Resources.Move_Up_copy
        Me.ButtUp.Location = New System.Drawing.Point(8, 118)
        Me.ButtUp.Name = "ButtUp"
        Me.ButtUp.Size = New System.Drawing.Size(27, 27)
        Me.ButtUp.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.ButtUp, "Move up")
        Me.ButtUp.UseVisualStyleBackColor = True
        '
        'ButtDelete
        '
        Me.ButtDelete.AccessibleName = "ButtDelete"
        Me.ButtDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtDelete.AutoSize = True
        Me.ButtDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtDelete.Enabled = False
        Me.ButtDelete.Image = Global.HyDrawCAD_ConnectorsList.My.Resources.Resources.DeleteSmall
        Me.ButtDelete.Location = New System.Drawing.Point(8, 80)
        Me.ButtDelete.Name = "ButtDelete"
        Me.ButtDelete.Size = New System.Drawing.Size(27, 27)
        Me.ButtDelete.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.ButtDelete, "Delete")
        Me.ButtDelete.UseVisualStyleBackColor = True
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
        Me.LblMsg.TabIndex = 15
        Me.LblMsg.Text = "** Double click the blank cell to edit."
        Me.LblMsg.Visible = False
        '
        'BtnUpdate
        '
        Me.BtnUpdate.AccessibleName = "BtnUpdate"
        Me.BtnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnUpdate.Enabled = False
        Me.BtnUpdate.Location = New System.Drawing.Point(169, 26)
        Me.BtnUpdate.Name = "BtnUpdate"
        Me.BtnUpdate.Size = New System.Drawing.Size(76, 25)
        Me.BtnUpdate.TabIndex = 12
        Me.BtnUpdate.Text = "Update"
        Me.ToolTip1.SetToolTip(Me.BtnUpdate, "Update the properties values in to the symbol")
        Me.BtnUpdate.UseVisualStyleBackColor = True
        '
        'ButtExporttoExcel
        '
        Me.ButtExporttoExcel.AccessibleName = "ButtExporttoExcel"
        Me.ButtExporttoExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtExporttoExcel.Location = New System.Drawing.Point(82, 26)
        Me.ButtExporttoExcel.Name = "ButtExporttoExcel"
        Me.ButtExporttoExcel.Size = New System.Drawing.Size(81, 25)
        Me.ButtExporttoExcel.TabIndex = 9
        Me.ButtExporttoExcel.Text = "Export"
        Me.ButtExporttoExcel.UseVisualStyleBackColor = True
        '
        'PanelInsert
        '
        Me.PanelInsert.AccessibleName = "PanelInsert"
        Me.PanelInsert.Controls.Add(Me.lblPropmpt)
        Me.PanelInsert.Controls.Add(Me.buttCancelCreate)
        Me.PanelInsert.Location = New System.Drawing.Point(12, 128)
        Me.PanelInsert.Name = "PanelInsert"
        Me.PanelInsert.Size = New System.Drawing.Size(281, 100)
        Me.PanelInsert.TabIndex = 4
        Me.PanelInsert.Visible = False
        '
        'lblPropmpt
        '
        Me.lblPropmpt.AccessibleName = "lblPropmpt"
        Me.lblPropmpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPropmpt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPropmpt.Location = New System.Drawing.Point(10, 8)
        Me.lblPropmpt.Name = "lblPropmpt"
        Me.lblPropmpt.Size = New System.Drawing.Size(260, 44)
        Me.lblPropmpt.TabIndex = 1
        Me.lblPropmpt.Text = "Select area to insert connectors list."
        Me.lblPropmpt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'buttCancelCreate
        '
        Me.buttCancelCreate.AccessibleName = "buttCancelCreate"
        Me.buttCancelCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttCancelCreate.Location = New System.Drawing.Point(198, 66)
        Me.buttCancelCreate.Name = "buttCancelCreate"
        Me.buttCancelCreate.Size = New System.Drawing.Size(75, 25)
        Me.buttCancelCreate.TabIndex = 0
        Me.buttCancelCreate.Text = "Cancel"
        Me.buttCancelCreate.UseVisualStyleBackColor = True
        '
        'PanelMain
        '
        Me.PanelMain.AccessibleName = "PanelMain"
        Me.PanelMain.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PanelMain.Controls.Add(Me.PanelBottom)
        Me.PanelMain.Controls.Add(Me.PanelButtons)
        Me.PanelMain.Location = New System.Drawing.Point(12, 234)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(526, 301)
        Me.PanelMain.TabIndex = 5
        '
        'PanelButtons
        '
        Me.PanelButtons.AccessibleName = "PanelButtons"
        Me.PanelButtons.Controls.Add(Me.LblMsg)
        Me.PanelButtons.Controls.Add(Me.ButtBack)
        Me.PanelButtons.Controls.Add(Me.BtnUpdate)
        Me.PanelButtons.Controls.Add(Me.ButtInsert)
        Me.PanelButtons.Controls.Add(Me.ButtExporttoExcel)
        Me.PanelButtons.Controls.Add(Me.ButtCancel)
        Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelButtons.Location = New System.Drawing.Point(0, 241)
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(526, 60)
        Me.PanelButtons.TabIndex = 4
        '
        'FConnectorList
        '
        Me.AcceptButton = Me.ButtNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtTopCancel
        Me.ClientSize = New System.Drawing.Size(1099, 539)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PanelInsert)
        Me.Controls.Add(Me.PanelTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(1, 58)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FConnectorList"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Create Connector List"
        CType(Me.DataGridConnectorList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.PanelInsert.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelButtons.ResumeLayout(False)
        Me.PanelButtons.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupLine2 As HyDrawControls.GroupLine
    Friend WithEvents ButtNext As System.Windows.Forms.Button
    Friend WithEvents ButtCancel As System.Windows.Forms.Button
    Friend WithEvents ButtBack As System.Windows.Forms.Button
    Friend WithEvents ButtInsert As System.Windows.Forms.Button
    Friend WithEvents DataGridConnectorList As System.Windows.Forms.DataGridView
    Friend WithEvents ButtDown As System.Windows.Forms.Button
    Friend WithEvents ButtUp As System.Windows.Forms.Button
    Friend WithEvents ButtDelete As System.Windows.Forms.Button
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents ButtTopCancel As System.Windows.Forms.Button
    Friend WithEvents PanelControls As System.Windows.Forms.Panel
    Friend WithEvents PanelInsert As System.Windows.Forms.Panel
    Friend WithEvents buttCancelCreate As System.Windows.Forms.Button
    Friend WithEvents lblPropmpt As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmbFormats As System.Windows.Forms.ComboBox
    Friend WithEvents GroupLine4 As HyDrawControls.GroupLine
    Friend WithEvents ButtExporttoExcel As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ButtReverse As System.Windows.Forms.Button
    Friend WithEvents RbtnHose As System.Windows.Forms.RadioButton
    Friend WithEvents RbtnPipeTube As System.Windows.Forms.RadioButton
    Friend WithEvents BtnUpdate As System.Windows.Forms.Button
    Friend WithEvents LblMsg As Label
    Friend WithEvents PanelMain As Panel
    Friend WithEvents PanelButtons As Panel
End Class
