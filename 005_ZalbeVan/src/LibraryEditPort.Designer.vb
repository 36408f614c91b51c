<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LibraryEditPort
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.DGVPorts = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NewName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OtherName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ApplicationType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ConnectionType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.PortType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Delete = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.GroupLine5 = New SelneRio.GroupLine()
        Me.chkName = New System.Windows.Forms.CheckBox()
        Me.ChkOtherName = New System.Windows.Forms.CheckBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        CType(Me.DGVPorts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGVPorts
        '
        Me.DGVPorts.AccessibleName = "DataGridViewPorts"
        Me.DGVPorts.AllowUserToAddRows = False
        Me.DGVPorts.AllowUserToDeleteRows = False
        Me.DGVPorts.BackgroundColor = System.Drawing.Color.White
        Me.DGVPorts.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVPorts.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGVPorts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVPorts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.NewName, Me.OtherName, Me.ApplicationType, Me.ConnectionType, Me.PortType, Me.Delete})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVPorts.DefaultCellStyle = DataGridViewCellStyle4
        Me.DGVPorts.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DGVPorts.Location = New System.Drawing.Point(9, 13)
        Me.DGVPorts.Name = "DGVPorts"
        Me.DGVPorts.RowHeadersVisible = False
        Me.DGVPorts.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGVPorts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVPorts.Size = New System.Drawing.Size(249, 138)
        Me.DGVPorts.TabIndex = 26
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ID.Visible = False
        Me.ID.Width = 15
        '
        'NewName
        '
        Me.NewName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NewName.FillWeight = 64.84334!
        Me.NewName.HeaderText = "Name"
        Me.NewName.Name = "NewName"
        Me.NewName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NewName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'OtherName
        '
        Me.OtherName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.OtherName.FillWeight = 70.0!
        Me.OtherName.HeaderText = "Other Name"
        Me.OtherName.Name = "OtherName"
        Me.OtherName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'ApplicationType
        '
        Me.ApplicationType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ApplicationType.DefaultCellStyle = DataGridViewCellStyle5
        Me.ApplicationType.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.ApplicationType.FillWeight = 64.84334!
        Me.ApplicationType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ApplicationType.HeaderText = "Application type"
        Me.ApplicationType.Name = "ApplicationType"
        Me.ApplicationType.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ApplicationType.Visible = False
        '
        'ConnectionType
        '
        Me.ConnectionType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ConnectionType.DefaultCellStyle = DataGridViewCellStyle2
        Me.ConnectionType.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.ConnectionType.FillWeight = 64.84334!
        Me.ConnectionType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ConnectionType.HeaderText = "Connection type"
        Me.ConnectionType.Name = "ConnectionType"
        Me.ConnectionType.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ConnectionType.Visible = False
        '
        'PortType
        '
        Me.PortType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.PortType.DefaultCellStyle = DataGridViewCellStyle3
        Me.PortType.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.PortType.FillWeight = 64.84334!
        Me.PortType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PortType.HeaderText = "Port type"
        Me.PortType.Name = "PortType"
        Me.PortType.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PortType.Visible = False
        '
        'Delete
        '
        Me.Delete.HeaderText = ""
        Me.Delete.Name = "Delete"
        Me.Delete.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Delete.Width = 30
        '
        'GroupLine5
        '
        Me.GroupLine5.AccessibleName = "GroupLine5"
        Me.GroupLine5.Caption = "Display"
        Me.GroupLine5.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine5.Location = New System.Drawing.Point(9, 162)
        Me.GroupLine5.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine5.Name = "GroupLine5"
        Me.GroupLine5.Size = New System.Drawing.Size(249, 17)
        Me.GroupLine5.TabIndex = 27
        Me.GroupLine5.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'chkName
        '
        Me.chkName.AccessibleName = "chkName"
        Me.chkName.AutoSize = True
        Me.chkName.Checked = True
        Me.chkName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkName.Location = New System.Drawing.Point(12, 186)
        Me.chkName.Name = "chkName"
        Me.chkName.Size = New System.Drawing.Size(54, 17)
        Me.chkName.TabIndex = 29
        Me.chkName.Text = "Name"
        Me.chkName.UseVisualStyleBackColor = True
        '
        'ChkOtherName
        '
        Me.ChkOtherName.AccessibleName = "ChkOtherName"
        Me.ChkOtherName.AutoSize = True
        Me.ChkOtherName.Location = New System.Drawing.Point(139, 186)
        Me.ChkOtherName.Name = "ChkOtherName"
        Me.ChkOtherName.Size = New System.Drawing.Size(83, 17)
        Me.ChkOtherName.TabIndex = 30
        Me.ChkOtherName.Text = "Other Name"
        Me.ChkOtherName.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.AccessibleName = "cmdSave"
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(101, 212)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(75, 24)
        Me.cmdSave.TabIndex = 31
        Me.cmdSave.Text = "OK"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.AccessibleName = "cmdCancel"
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(183, 212)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(75, 24)
        Me.cmdCancel.TabIndex = 32
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'LibraryEditPort
        '
        Me.AccessibleName = "LibraryEditPort"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(271, 248)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.DGVPorts)
        Me.Controls.Add(Me.GroupLine5)
        Me.Controls.Add(Me.chkName)
        Me.Controls.Add(Me.ChkOtherName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LibraryEditPort"
        Me.Text = "Edit Symbol Port"
        CType(Me.DGVPorts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DGVPorts As System.Windows.Forms.DataGridView
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NewName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OtherName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ApplicationType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ConnectionType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents PortType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Delete As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents GroupLine5 As SelneRio.GroupLine
    Friend WithEvents chkName As System.Windows.Forms.CheckBox
    Friend WithEvents ChkOtherName As System.Windows.Forms.CheckBox
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button

End Class
