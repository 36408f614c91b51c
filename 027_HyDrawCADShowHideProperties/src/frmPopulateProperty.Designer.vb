<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopulateProperty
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.GroupLineComp = New HyDrawControls.GroupLine()
        Me.CompDataGridView = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.GroupLinePort = New HyDrawControls.GroupLine()
        Me.PortDataGridView = New System.Windows.Forms.DataGridView()
        Me.GroupLineConn = New HyDrawControls.GroupLine()
        Me.ConnDataGridView = New System.Windows.Forms.DataGridView()
        Me.PoprName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PropShow = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewCheckBoxColumn2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.CompDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PortDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConnDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupLineComp
        '
        Me.GroupLineComp.Caption = "Components"
        Me.GroupLineComp.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLineComp.Location = New System.Drawing.Point(7, 3)
        Me.GroupLineComp.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLineComp.Name = "GroupLineComp"
        Me.GroupLineComp.Size = New System.Drawing.Size(209, 16)
        Me.GroupLineComp.TabIndex = 8
        Me.GroupLineComp.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'CompDataGridView
        '
        Me.CompDataGridView.AllowUserToAddRows = False
        Me.CompDataGridView.AllowUserToDeleteRows = False
        Me.CompDataGridView.AllowUserToResizeColumns = False
        Me.CompDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.CompDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.CompDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.CompDataGridView.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.CompDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.CompDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PoprName, Me.PropShow})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CompDataGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.CompDataGridView.Location = New System.Drawing.Point(8, 23)
        Me.CompDataGridView.Name = "CompDataGridView"
        Me.CompDataGridView.RowHeadersVisible = False
        Me.CompDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CompDataGridView.Size = New System.Drawing.Size(208, 263)
        Me.CompDataGridView.TabIndex = 9
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BtnOK)
        Me.Panel1.Controls.Add(Me.BtnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 290)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(440, 43)
        Me.Panel1.TabIndex = 10
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(281, 9)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 25)
        Me.BtnOK.TabIndex = 1
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(358, 9)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 25)
        Me.BtnCancel.TabIndex = 0
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'GroupLinePort
        '
        Me.GroupLinePort.Caption = "External Ports"
        Me.GroupLinePort.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLinePort.Location = New System.Drawing.Point(225, 4)
        Me.GroupLinePort.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLinePort.Name = "GroupLinePort"
        Me.GroupLinePort.Size = New System.Drawing.Size(208, 15)
        Me.GroupLinePort.TabIndex = 8
        Me.GroupLinePort.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'PortDataGridView
        '
        Me.PortDataGridView.AllowUserToAddRows = False
        Me.PortDataGridView.AllowUserToDeleteRows = False
        Me.PortDataGridView.AllowUserToResizeColumns = False
        Me.PortDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Beige
        Me.PortDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.PortDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.PortDataGridView.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.PortDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.PortDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewCheckBoxColumn1})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PortDataGridView.DefaultCellStyle = DataGridViewCellStyle4
        Me.PortDataGridView.Location = New System.Drawing.Point(225, 23)
        Me.PortDataGridView.Name = "PortDataGridView"
        Me.PortDataGridView.RowHeadersVisible = False
        Me.PortDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.PortDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PortDataGridView.Size = New System.Drawing.Size(208, 122)
        Me.PortDataGridView.TabIndex = 9
        '
        'GroupLineConn
        '
        Me.GroupLineConn.Caption = "Connections"
        Me.GroupLineConn.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLineConn.Location = New System.Drawing.Point(225, 148)
        Me.GroupLineConn.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLineConn.Name = "GroupLineConn"
        Me.GroupLineConn.Size = New System.Drawing.Size(208, 15)
        Me.GroupLineConn.TabIndex = 8
        Me.GroupLineConn.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'ConnDataGridView
        '
        Me.ConnDataGridView.AllowUserToAddRows = False
        Me.ConnDataGridView.AllowUserToDeleteRows = False
        Me.ConnDataGridView.AllowUserToOrderColumns = True
        Me.ConnDataGridView.AllowUserToResizeColumns = False
        Me.ConnDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Beige
        Me.ConnDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.ConnDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.ConnDataGridView.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.ConnDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.ConnDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewCheckBoxColumn2})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ConnDataGridView.DefaultCellStyle = DataGridViewCellStyle6
        Me.ConnDataGridView.Location = New System.Drawing.Point(225, 166)
        Me.ConnDataGridView.Name = "ConnDataGridView"
        Me.ConnDataGridView.RowHeadersVisible = False
        Me.ConnDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ConnDataGridView.Size = New System.Drawing.Size(208, 120)
        Me.ConnDataGridView.TabIndex = 9
        '
        'PoprName
        '
        Me.PoprName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PoprName.HeaderText = "Property Name"
        Me.PoprName.MinimumWidth = 150
        Me.PoprName.Name = "PoprName"
        Me.PoprName.ReadOnly = True
        Me.PoprName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PropShow
        '
        Me.PropShow.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.PropShow.HeaderText = "Show"
        Me.PropShow.MinimumWidth = 50
        Me.PropShow.Name = "PropShow"
        Me.PropShow.ThreeState = True
        Me.PropShow.Width = 50
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 100
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Show"
        Me.DataGridViewCheckBoxColumn1.MinimumWidth = 20
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.ThreeState = True
        Me.DataGridViewCheckBoxColumn1.Width = 50
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.HeaderText = "Property Name"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 100
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewCheckBoxColumn2
        '
        Me.DataGridViewCheckBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewCheckBoxColumn2.HeaderText = "Show"
        Me.DataGridViewCheckBoxColumn2.MinimumWidth = 20
        Me.DataGridViewCheckBoxColumn2.Name = "DataGridViewCheckBoxColumn2"
        Me.DataGridViewCheckBoxColumn2.ThreeState = True
        Me.DataGridViewCheckBoxColumn2.Width = 50
        '
        'GroupLineComp
        '
        Me.GroupLineComp.AccessibleName = "GroupLineComp"
        '
        'CompDataGridView
        '
        Me.CompDataGridView.AccessibleName = "CompDataGridView"
        '
        'Panel1
        '
        Me.Panel1.AccessibleName = "Panel1"
        '
        'BtnOK
        '
        Me.BtnOK.AccessibleName = "BtnOK"
        '
        'BtnCancel
        '
        Me.BtnCancel.AccessibleName = "BtnCancel"
        '
        'GroupLinePort
        '
        Me.GroupLinePort.AccessibleName = "GroupLinePort"
        '
        'PortDataGridView
        '
        Me.PortDataGridView.AccessibleName = "PortDataGridView"
        '
        'GroupLineConn
        '
        Me.GroupLineConn.AccessibleName = "GroupLineConn"
        '
        'ConnDataGridView
        '
        Me.ConnDataGridView.AccessibleName = "ConnDataGridView"
        '
        'frmPopulateProperty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(440, 333)
        Me.Controls.Add(Me.PortDataGridView)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ConnDataGridView)
        Me.Controls.Add(Me.GroupLineConn)
        Me.Controls.Add(Me.GroupLinePort)
        Me.Controls.Add(Me.CompDataGridView)
        Me.Controls.Add(Me.GroupLineComp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(1, 58)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopulateProperty"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Show/Hide Properties"
        CType(Me.CompDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.PortDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConnDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupLineComp As HyDrawControls.GroupLine
    Friend WithEvents CompDataGridView As DataGridView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents BtnOK As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents GroupLinePort As HyDrawControls.GroupLine
    Friend WithEvents PortDataGridView As DataGridView
    Friend WithEvents GroupLineConn As HyDrawControls.GroupLine
    Friend WithEvents ConnDataGridView As DataGridView
    Friend WithEvents PoprName As DataGridViewTextBoxColumn
    Friend WithEvents PropShow As DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn1 As DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn2 As DataGridViewCheckBoxColumn
End Class
