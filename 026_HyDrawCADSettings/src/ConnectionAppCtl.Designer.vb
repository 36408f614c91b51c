<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectionAppCtl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle75 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle76 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle77 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle78 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle79 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle80 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle81 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle77 = New System.Windows.Forms.DataGridViewCellStyle
        Me.BtnReset = New System.Windows.Forms.Button
        Me.ToolTipSettings = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelConnection = New System.Windows.Forms.Panel
        Me.DGVConnections = New System.Windows.Forms.DataGridView
        Me.GroupLine13 = New HyDrawControls.GroupLine
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ConnectionName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Type = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.ConnectionScale = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ConnectionLayer = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.ConnectionLineWeight = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.InternalName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PanelConnection.SuspendLayout()
        CType(Me.DGVConnections, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnReset
        '
        Me.BtnReset.AccessibleName = "BtnReset"
        Me.BtnReset.Location = New System.Drawing.Point(440, 423)
        Me.BtnReset.Name = "BtnReset"
        Me.BtnReset.Size = New System.Drawing.Size(177, 25)
        Me.BtnReset.TabIndex = 163
        Me.BtnReset.Text = "Reset Connection Properties"
        Me.ToolTipSettings.SetToolTip(Me.BtnReset, "Reset to the connection properties defined in the Library Manager")
        Me.BtnReset.UseVisualStyleBackColor = True
        '
        'PanelConnection
        '
        Me.PanelConnection.AccessibleName = "PanelConnection"
        Me.PanelConnection.Controls.Add(Me.DGVConnections)
        Me.PanelConnection.Location = New System.Drawing.Point(11, 30)
        Me.PanelConnection.Name = "PanelConnection"
        Me.PanelConnection.Size = New System.Drawing.Size(605, 387)
        Me.PanelConnection.TabIndex = 248
        '
        'DGVConnections
        '
        Me.DGVConnections.AccessibleName = "DGVConnections"
        Me.DGVConnections.AllowUserToAddRows = False
        Me.DGVConnections.AllowUserToDeleteRows = False
        Me.DGVConnections.AllowUserToResizeRows = False
        DataGridViewCellStyle75.BackColor = System.Drawing.Color.Beige
        DataGridViewCellStyle75.SelectionForeColor = System.Drawing.Color.Black
        Me.DGVConnections.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle75
        Me.DGVConnections.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle76.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle76.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle76.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle76.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle76.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle76.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle76.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVConnections.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle76
        Me.DGVConnections.ColumnHeadersHeight = 35
        Me.DGVConnections.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGVConnections.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ConnectionName, Me.Type, Me.ConnectionScale, Me.ConnectionLayer, Me.ConnectionLineWeight, Me.InternalName})
        Me.DGVConnections.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle77.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle77.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle77.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle77.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle77.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle77.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle77.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVConnections.DefaultCellStyle = DataGridViewCellStyle77
        Me.DGVConnections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVConnections.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DGVConnections.Location = New System.Drawing.Point(0, 0)
        Me.DGVConnections.MultiSelect = False
        Me.DGVConnections.Name = "DGVConnections"
        DataGridViewCellStyle78.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle78.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle78.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle78.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle78.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle78.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle78.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVConnections.RowHeadersDefaultCellStyle = DataGridViewCellStyle78
        Me.DGVConnections.RowHeadersVisible = False
        Me.DGVConnections.RowHeadersWidth = 20
        DataGridViewCellStyle79.SelectionForeColor = System.Drawing.Color.Black
        Me.DGVConnections.RowsDefaultCellStyle = DataGridViewCellStyle79
        Me.DGVConnections.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGVConnections.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DGVConnections.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVConnections.ShowCellErrors = False
        Me.DGVConnections.ShowRowErrors = False
        Me.DGVConnections.Size = New System.Drawing.Size(605, 387)
        Me.DGVConnections.TabIndex = 246
        Me.DGVConnections.TabStop = False
        '
        'GroupLine13
        '
        Me.GroupLine13.AccessibleName = "GroupLine13"
        Me.GroupLine13.Caption = "Connection properties"
        Me.GroupLine13.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine13.Location = New System.Drawing.Point(8, 8)
        Me.GroupLine13.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine13.Name = "GroupLine13"
        Me.GroupLine13.Size = New System.Drawing.Size(609, 18)
        Me.GroupLine13.TabIndex = 249
        Me.GroupLine13.TabStop = False
        Me.GroupLine13.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle80.BackColor = System.Drawing.SystemColors.Control
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle80
        Me.DataGridViewTextBoxColumn1.FillWeight = 99.49239!
        Me.DataGridViewTextBoxColumn1.HeaderText = "Type"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 75
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn2.FillWeight = 101.5228!
        Me.DataGridViewTextBoxColumn2.HeaderText = "Scale"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 60
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 60
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.HeaderText = "Internal Name"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        '
        'ConnectionName
        '
        Me.ConnectionName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle81.BackColor = System.Drawing.SystemColors.Control
        Me.ConnectionName.DefaultCellStyle = DataGridViewCellStyle81
        Me.ConnectionName.FillWeight = 99.49239!
        Me.ConnectionName.HeaderText = "Name"
        Me.ConnectionName.MinimumWidth = 100
        Me.ConnectionName.Name = "ConnectionName"
        Me.ConnectionName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ConnectionName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Type
        '
        Me.Type.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Type.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Type.HeaderText = "Type"
        Me.Type.Items.AddRange(New Object() {"Pressure", "Tank", "Pilot", "Drain", "Suction"})
        Me.Type.MinimumWidth = 100
        Me.Type.Name = "Type"
        '
        'ConnectionScale
        '
        Me.ConnectionScale.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.ConnectionScale.FillWeight = 101.5228!
        Me.ConnectionScale.HeaderText = "Scale"
        Me.ConnectionScale.MinimumWidth = 50
        Me.ConnectionScale.Name = "ConnectionScale"
        Me.ConnectionScale.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ConnectionScale.Width = 50
        '
        'ConnectionLayer
        '
        Me.ConnectionLayer.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ConnectionLayer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ConnectionLayer.HeaderText = "Layer"
        Me.ConnectionLayer.MinimumWidth = 85
        Me.ConnectionLayer.Name = "ConnectionLayer"
        '
        'ConnectionLineWeight
        '
        Me.ConnectionLineWeight.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ConnectionLineWeight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ConnectionLineWeight.HeaderText = "Weight"
        Me.ConnectionLineWeight.MaxDropDownItems = 100
        Me.ConnectionLineWeight.MinimumWidth = 65
        Me.ConnectionLineWeight.Name = "ConnectionLineWeight"
        Me.ConnectionLineWeight.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'InternalName
        '
        Me.InternalName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.InternalName.HeaderText = "Internal Name"
        Me.InternalName.Name = "InternalName"
        Me.InternalName.ReadOnly = True
        Me.InternalName.Visible = False
        Me.InternalName.Width = 50
        '
        'ConnectionAppCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.GroupLine13)
        Me.Controls.Add(Me.PanelConnection)
        Me.Controls.Add(Me.BtnReset)
        Me.Name = "ConnectionAppCtl"
        Me.Size = New System.Drawing.Size(625, 454)
        Me.PanelConnection.ResumeLayout(False)
        CType(Me.DGVConnections, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnReset As System.Windows.Forms.Button
    Friend WithEvents ToolTipSettings As System.Windows.Forms.ToolTip
    Friend WithEvents PanelConnection As System.Windows.Forms.Panel
    Friend WithEvents DGVConnections As System.Windows.Forms.DataGridView
    Friend WithEvents GroupLine13 As HyDrawControls.GroupLine
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ConnectionName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Type As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ConnectionScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ConnectionLayer As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ConnectionLineWeight As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents InternalName As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
