<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectionLineSize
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.RadReturnLine = New System.Windows.Forms.RadioButton()
        Me.RadPressureLine = New System.Windows.Forms.RadioButton()
        Me.lblPressure = New System.Windows.Forms.Label()
        Me.TxtPressure = New System.Windows.Forms.TextBox()
        Me.lblFlow = New System.Windows.Forms.Label()
        Me.TxtFlow = New System.Windows.Forms.TextBox()
        Me.cmbLineType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbMateral = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblvelocity = New System.Windows.Forms.Label()
        Me.TxtVelocity = New System.Windows.Forms.TextBox()
        Me.DGVSearchResults = New System.Windows.Forms.DataGridView()
        Me.lblResultStatus = New System.Windows.Forms.Label()
        Me.GroupLine2 = New HyDrawControls.GroupLine()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.lblID = New System.Windows.Forms.Label()
        Me.GroupLine1 = New HyDrawControls.GroupLine()
        Me.GroupLine3 = New HyDrawControls.GroupLine()
        CType(Me.DGVSearchResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.AccessibleName = "OK_Button"
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(522, 468)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 25)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AccessibleName = "Cancel_Button"
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(603, 468)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 25)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'RadReturnLine
        '
        Me.RadReturnLine.AccessibleName = "RadReturnLine"
        Me.RadReturnLine.AutoSize = True
        Me.RadReturnLine.Location = New System.Drawing.Point(231, 16)
        Me.RadReturnLine.Name = "RadReturnLine"
        Me.RadReturnLine.Size = New System.Drawing.Size(76, 17)
        Me.RadReturnLine.TabIndex = 8
        Me.RadReturnLine.Text = "Return line"
        Me.RadReturnLine.UseVisualStyleBackColor = True
        '
        'RadPressureLine
        '
        Me.RadPressureLine.AccessibleName = "RadPressureLine"
        Me.RadPressureLine.AutoSize = True
        Me.RadPressureLine.Checked = True
        Me.RadPressureLine.Location = New System.Drawing.Point(11, 16)
        Me.RadPressureLine.Name = "RadPressureLine"
        Me.RadPressureLine.Size = New System.Drawing.Size(85, 17)
        Me.RadPressureLine.TabIndex = 7
        Me.RadPressureLine.TabStop = True
        Me.RadPressureLine.Text = "Pressure line"
        Me.RadPressureLine.UseVisualStyleBackColor = True
        '
        'lblPressure
        '
        Me.lblPressure.AccessibleName = "lblPressure"
        Me.lblPressure.AutoSize = True
        Me.lblPressure.Location = New System.Drawing.Point(23, 74)
        Me.lblPressure.Name = "lblPressure"
        Me.lblPressure.Size = New System.Drawing.Size(48, 13)
        Me.lblPressure.TabIndex = 9
        Me.lblPressure.Text = "Pressure"
        '
        'TxtPressure
        '
        Me.TxtPressure.AccessibleName = "TxtPressure"
        Me.TxtPressure.Location = New System.Drawing.Point(23, 91)
        Me.TxtPressure.Name = "TxtPressure"
        Me.TxtPressure.Size = New System.Drawing.Size(96, 20)
        Me.TxtPressure.TabIndex = 2
        '
        'lblFlow
        '
        Me.lblFlow.AccessibleName = "lblFlow"
        Me.lblFlow.AutoSize = True
        Me.lblFlow.Location = New System.Drawing.Point(123, 74)
        Me.lblFlow.Name = "lblFlow"
        Me.lblFlow.Size = New System.Drawing.Size(29, 13)
        Me.lblFlow.TabIndex = 10
        Me.lblFlow.Text = "Flow"
        '
        'TxtFlow
        '
        Me.TxtFlow.AccessibleName = "TxtFlow"
        Me.TxtFlow.Location = New System.Drawing.Point(125, 91)
        Me.TxtFlow.Name = "TxtFlow"
        Me.TxtFlow.Size = New System.Drawing.Size(96, 20)
        Me.TxtFlow.TabIndex = 3
        '
        'cmbLineType
        '
        Me.cmbLineType.AccessibleName = "cmbLineType"
        Me.cmbLineType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineType.FormattingEnabled = True
        Me.cmbLineType.Items.AddRange(New Object() {"Tube", "Pipe", "Hose"})
        Me.cmbLineType.Location = New System.Drawing.Point(460, 49)
        Me.cmbLineType.Name = "cmbLineType"
        Me.cmbLineType.Size = New System.Drawing.Size(215, 21)
        Me.cmbLineType.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AccessibleName = "Label3"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(457, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Type"
        '
        'cmbMateral
        '
        Me.cmbMateral.AccessibleName = "cmbMateral"
        Me.cmbMateral.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMateral.FormattingEnabled = True
        Me.cmbMateral.Location = New System.Drawing.Point(460, 93)
        Me.cmbMateral.Name = "cmbMateral"
        Me.cmbMateral.Size = New System.Drawing.Size(215, 21)
        Me.cmbMateral.Sorted = True
        Me.cmbMateral.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AccessibleName = "Label4"
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(457, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Material"
        '
        'lblvelocity
        '
        Me.lblvelocity.AccessibleName = "lblvelocity"
        Me.lblvelocity.AutoSize = True
        Me.lblvelocity.Location = New System.Drawing.Point(228, 74)
        Me.lblvelocity.Name = "lblvelocity"
        Me.lblvelocity.Size = New System.Drawing.Size(44, 13)
        Me.lblvelocity.TabIndex = 14
        Me.lblvelocity.Text = "Velocity"
        '
        'TxtVelocity
        '
        Me.TxtVelocity.AccessibleName = "TxtVelocity"
        Me.TxtVelocity.Location = New System.Drawing.Point(229, 91)
        Me.TxtVelocity.Name = "TxtVelocity"
        Me.TxtVelocity.Size = New System.Drawing.Size(96, 20)
        Me.TxtVelocity.TabIndex = 4
        '
        'DGVSearchResults
        '
        Me.DGVSearchResults.AccessibleName = "DGVSearchResults"
        Me.DGVSearchResults.AllowUserToAddRows = False
        Me.DGVSearchResults.AllowUserToDeleteRows = False
        Me.DGVSearchResults.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Beige
        Me.DGVSearchResults.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DGVSearchResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGVSearchResults.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DGVSearchResults.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DGVSearchResults.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVSearchResults.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DGVSearchResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVSearchResults.DefaultCellStyle = DataGridViewCellStyle6
        Me.DGVSearchResults.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGVSearchResults.Location = New System.Drawing.Point(9, 143)
        Me.DGVSearchResults.MultiSelect = False
        Me.DGVSearchResults.Name = "DGVSearchResults"
        Me.DGVSearchResults.ReadOnly = True
        Me.DGVSearchResults.RowHeadersVisible = False
        Me.DGVSearchResults.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGVSearchResults.RowTemplate.Height = 25
        Me.DGVSearchResults.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVSearchResults.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGVSearchResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVSearchResults.ShowCellErrors = False
        Me.DGVSearchResults.ShowEditingIcon = False
        Me.DGVSearchResults.ShowRowErrors = False
        Me.DGVSearchResults.Size = New System.Drawing.Size(669, 310)
        Me.DGVSearchResults.TabIndex = 129
        '
        'lblResultStatus
        '
        Me.lblResultStatus.AccessibleName = "lblResultStatus"
        Me.lblResultStatus.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblResultStatus.BackColor = System.Drawing.SystemColors.Window
        Me.lblResultStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResultStatus.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblResultStatus.Location = New System.Drawing.Point(206, 264)
        Me.lblResultStatus.Name = "lblResultStatus"
        Me.lblResultStatus.Size = New System.Drawing.Size(263, 110)
        Me.lblResultStatus.TabIndex = 130
        Me.lblResultStatus.Text = "There is no pipe/tube/hose to display."
        Me.lblResultStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblResultStatus.Visible = False
        '
        'GroupLine2
        '
        Me.GroupLine2.AccessibleName = "GroupLine2"
        Me.GroupLine2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupLine2.Caption = "Available pipes / tubes / hoses"
        Me.GroupLine2.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine2.Location = New System.Drawing.Point(9, 119)
        Me.GroupLine2.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine2.Name = "GroupLine2"
        Me.GroupLine2.Size = New System.Drawing.Size(669, 21)
        Me.GroupLine2.TabIndex = 132
        Me.GroupLine2.TabStop = False
        Me.GroupLine2.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'txtID
        '
        Me.txtID.AccessibleName = "txtID"
        Me.txtID.Location = New System.Drawing.Point(331, 91)
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(96, 20)
        Me.txtID.TabIndex = 15
        Me.txtID.TabStop = False
        '
        'lblID
        '
        Me.lblID.AccessibleName = "lblID"
        Me.lblID.AutoSize = True
        Me.lblID.Location = New System.Drawing.Point(331, 74)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(74, 13)
        Me.lblID.TabIndex = 14
        Me.lblID.Text = "Inner diameter"
        '
        'GroupLine1
        '
        Me.GroupLine1.AccessibleName = "GroupLine1"
        Me.GroupLine1.Caption = "Design requirements "
        Me.GroupLine1.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine1.Location = New System.Drawing.Point(6, 49)
        Me.GroupLine1.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine1.Name = "GroupLine1"
        Me.GroupLine1.Size = New System.Drawing.Size(421, 19)
        Me.GroupLine1.TabIndex = 132
        Me.GroupLine1.TabStop = False
        Me.GroupLine1.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'GroupLine3
        '
        Me.GroupLine3.AccessibleName = "GroupLine3"
        Me.GroupLine3.Caption = "Connector"
        Me.GroupLine3.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine3.Location = New System.Drawing.Point(447, 7)
        Me.GroupLine3.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine3.Name = "GroupLine3"
        Me.GroupLine3.Size = New System.Drawing.Size(228, 19)
        Me.GroupLine3.TabIndex = 132
        Me.GroupLine3.TabStop = False
        Me.GroupLine3.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'ConnectionLineSize
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(691, 505)
        Me.Controls.Add(Me.lblResultStatus)
        Me.Controls.Add(Me.GroupLine3)
        Me.Controls.Add(Me.GroupLine1)
        Me.Controls.Add(Me.GroupLine2)
        Me.Controls.Add(Me.DGVSearchResults)
        Me.Controls.Add(Me.txtID)
        Me.Controls.Add(Me.TxtVelocity)
        Me.Controls.Add(Me.lblID)
        Me.Controls.Add(Me.lblvelocity)
        Me.Controls.Add(Me.cmbMateral)
        Me.Controls.Add(Me.cmbLineType)
        Me.Controls.Add(Me.TxtFlow)
        Me.Controls.Add(Me.TxtPressure)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblFlow)
        Me.Controls.Add(Me.lblPressure)
        Me.Controls.Add(Me.RadReturnLine)
        Me.Controls.Add(Me.RadPressureLine)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConnectionLineSize"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Fetch Pipe/Tube/Hose from Library"
        CType(Me.DGVSearchResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents RadReturnLine As System.Windows.Forms.RadioButton
    Friend WithEvents RadPressureLine As System.Windows.Forms.RadioButton
    Friend WithEvents lblPressure As System.Windows.Forms.Label
    Friend WithEvents TxtPressure As System.Windows.Forms.TextBox
    Friend WithEvents lblFlow As System.Windows.Forms.Label
    Friend WithEvents TxtFlow As System.Windows.Forms.TextBox
    Friend WithEvents cmbLineType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbMateral As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblvelocity As System.Windows.Forms.Label
    Friend WithEvents TxtVelocity As System.Windows.Forms.TextBox
    Friend WithEvents DGVSearchResults As System.Windows.Forms.DataGridView
    Friend WithEvents lblResultStatus As System.Windows.Forms.Label
    Friend WithEvents GroupLine2 As HyDrawControls.GroupLine
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents GroupLine1 As HyDrawControls.GroupLine
    Friend WithEvents GroupLine3 As HyDrawControls.GroupLine

End Class
