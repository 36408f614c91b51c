<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FLinkedAccessories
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LVComp = New System.Windows.Forms.DataGridView()
        Me.ModelCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Manufacturer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Discription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Size = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RatedFlow = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IsAdded = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.BtnAddNew = New System.Windows.Forms.Button()
        Me.ButCancel = New System.Windows.Forms.Button()
        Me.ButSave = New System.Windows.Forms.Button()
        CType(Me.LVComp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Linked Accessories"
        '
        'LVComp
        '
        Me.LVComp.AllowUserToAddRows = False
        Me.LVComp.AllowUserToDeleteRows = False
        Me.LVComp.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.LVComp.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.LVComp.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LVComp.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.LVComp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LVComp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ModelCode, Me.Manufacturer, Me.Discription, Me.Size, Me.RatedFlow, Me.Quantity, Me.IsAdded})
        Me.LVComp.Location = New System.Drawing.Point(6, 28)
        Me.LVComp.Name = "LVComp"
        Me.LVComp.RowHeadersVisible = False
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LVComp.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.LVComp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.LVComp.Size = New System.Drawing.Size(523, 235)
        Me.LVComp.TabIndex = 12
        '
        'ModelCode
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ModelCode.DefaultCellStyle = DataGridViewCellStyle3
        Me.ModelCode.Frozen = True
        Me.ModelCode.HeaderText = "Model Code"
        Me.ModelCode.Name = "ModelCode"
        Me.ModelCode.ReadOnly = True
        '
        'Manufacturer
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Manufacturer.DefaultCellStyle = DataGridViewCellStyle4
        Me.Manufacturer.Frozen = True
        Me.Manufacturer.HeaderText = "Manufacturer"
        Me.Manufacturer.Name = "Manufacturer"
        Me.Manufacturer.ReadOnly = True
        '
        'Discription
        '
        Me.Discription.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Discription.DefaultCellStyle = DataGridViewCellStyle5
        Me.Discription.Frozen = True
        Me.Discription.HeaderText = "Discription"
        Me.Discription.Name = "Discription"
        Me.Discription.ReadOnly = True
        Me.Discription.Width = 180
        '
        'Size
        '
        Me.Size.Frozen = True
        Me.Size.HeaderText = "Size"
        Me.Size.Name = "Size"
        '
        'RatedFlow
        '
        Me.RatedFlow.Frozen = True
        Me.RatedFlow.HeaderText = "Rated Flow"
        Me.RatedFlow.Name = "RatedFlow"
        '
        'Quantity
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Quantity.DefaultCellStyle = DataGridViewCellStyle6
        Me.Quantity.Frozen = True
        Me.Quantity.HeaderText = "Quantity"
        Me.Quantity.Name = "Quantity"
        Me.Quantity.ReadOnly = True
        Me.Quantity.Width = 60
        '
        'IsAdded
        '
        Me.IsAdded.HeaderText = "Included"
        Me.IsAdded.Name = "IsAdded"
        Me.IsAdded.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.IsAdded.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.IsAdded.Width = 50
        '
        'BtnAddNew
        '
        Me.BtnAddNew.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnAddNew.Location = New System.Drawing.Point(6, 270)
        Me.BtnAddNew.Name = "BtnAddNew"
        Me.BtnAddNew.Size = New System.Drawing.Size(75, 25)
        Me.BtnAddNew.TabIndex = 15
        Me.BtnAddNew.Text = "More"
        Me.BtnAddNew.UseVisualStyleBackColor = True
        '
        'ButCancel
        '
        Me.ButCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButCancel.Location = New System.Drawing.Point(454, 270)
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.Size = New System.Drawing.Size(75, 25)
        Me.ButCancel.TabIndex = 13
        Me.ButCancel.Text = "Cancel"
        Me.ButCancel.UseVisualStyleBackColor = True
        '
        'ButSave
        '
        Me.ButSave.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButSave.Location = New System.Drawing.Point(371, 270)
        Me.ButSave.Name = "ButSave"
        Me.ButSave.Size = New System.Drawing.Size(75, 25)
        Me.ButSave.TabIndex = 14
        Me.ButSave.Text = "OK"
        Me.ButSave.UseVisualStyleBackColor = True
        '
        'Accessible names
        '
        Me.Label1.AccessibleName = "Label1"
        Me.LVComp.AccessibleName = "LVComp"
        Me.BtnAddNew.AccessibleName = "BtnAddNew"
        Me.ButCancel.AccessibleName = "ButCancel"
        Me.ButSave.AccessibleName = "ButSave"
        '
        'FLinkedAccessories
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(534, 302)
        Me.Controls.Add(Me.BtnAddNew)
        Me.Controls.Add(Me.ButCancel)
        Me.Controls.Add(Me.ButSave)
        Me.Controls.Add(Me.LVComp)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FLinkedAccessories"
        Me.ShowIcon = False
        Me.Text = "Select from Linked Accessories"
        CType(Me.LVComp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LVComp As System.Windows.Forms.DataGridView
    Friend WithEvents ModelCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Manufacturer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Discription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Size As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RatedFlow As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Quantity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IsAdded As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents BtnAddNew As Button
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Friend WithEvents ButSave As System.Windows.Forms.Button
End Class
