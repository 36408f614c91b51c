<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ERPSettingsCtl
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
        Me.GroupLine19 = New HyDrawControls.GroupLine()
        Me.RadPartNo = New System.Windows.Forms.RadioButton()
        Me.RadModelCode = New System.Windows.Forms.RadioButton()
        Me.BtnBrowse = New System.Windows.Forms.Button()
        Me.TxtERPPath = New System.Windows.Forms.TextBox()
        Me.TxtLocalERPPath = New System.Windows.Forms.TextBox()
        Me.LblServiceURL = New System.Windows.Forms.Label()
        Me.RadERP = New System.Windows.Forms.RadioButton()
        Me.RadMyLocal = New System.Windows.Forms.RadioButton()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.GroupLine1 = New HyDrawControls.GroupLine()
        Me.SuspendLayout()
        '
        'GroupLine19
        '
        Me.GroupLine19.AccessibleName = "GroupLine19"
        Me.GroupLine19.Caption = "Search using"
        Me.GroupLine19.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine19.Location = New System.Drawing.Point(8, 86)
        Me.GroupLine19.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine19.Name = "GroupLine19"
        Me.GroupLine19.Size = New System.Drawing.Size(256, 19)
        Me.GroupLine19.TabIndex = 43
        Me.GroupLine19.TabStop = False
        Me.GroupLine19.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'RadPartNo
        '
        Me.RadPartNo.AccessibleName = "RadPartNo"
        Me.RadPartNo.AutoSize = True
        Me.RadPartNo.Location = New System.Drawing.Point(180, 108)
        Me.RadPartNo.Name = "RadPartNo"
        Me.RadPartNo.Size = New System.Drawing.Size(84, 17)
        Me.RadPartNo.TabIndex = 8
        Me.RadPartNo.Text = "Part Number"
        Me.RadPartNo.UseVisualStyleBackColor = True
        '
        'RadModelCode
        '
        Me.RadModelCode.AccessibleName = "RadModelCode"
        Me.RadModelCode.AutoSize = True
        Me.RadModelCode.Checked = True
        Me.RadModelCode.Location = New System.Drawing.Point(11, 108)
        Me.RadModelCode.Name = "RadModelCode"
        Me.RadModelCode.Size = New System.Drawing.Size(82, 17)
        Me.RadModelCode.TabIndex = 8
        Me.RadModelCode.TabStop = True
        Me.RadModelCode.Text = "Model Code"
        Me.RadModelCode.UseVisualStyleBackColor = True
        '
        'BtnBrowse
        '
        Me.BtnBrowse.AccessibleName = "BtnBrowse"
        Me.BtnBrowse.Location = New System.Drawing.Point(506, 37)
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.Size = New System.Drawing.Size(75, 25)
        Me.BtnBrowse.TabIndex = 42
        Me.BtnBrowse.Text = "Browse ..."
        Me.BtnBrowse.UseVisualStyleBackColor = True
        '
        'TxtERPPath
        '
        Me.TxtERPPath.AccessibleName = "TxtERPPath"
        Me.TxtERPPath.Enabled = False
        Me.TxtERPPath.Location = New System.Drawing.Point(25, 298)
        Me.TxtERPPath.Name = "TxtERPPath"
        Me.TxtERPPath.Size = New System.Drawing.Size(551, 20)
        Me.TxtERPPath.TabIndex = 40
        Me.TxtERPPath.Visible = False
        '
        'TxtLocalERPPath
        '
        Me.TxtLocalERPPath.AccessibleName = "TxtLocalERPPath"
        Me.TxtLocalERPPath.BackColor = System.Drawing.SystemColors.Window
        Me.TxtLocalERPPath.Location = New System.Drawing.Point(11, 39)
        Me.TxtLocalERPPath.Name = "TxtLocalERPPath"
        Me.TxtLocalERPPath.ReadOnly = True
        Me.TxtLocalERPPath.Size = New System.Drawing.Size(487, 20)
        Me.TxtLocalERPPath.TabIndex = 41
        '
        'LblServiceURL
        '
        Me.LblServiceURL.AccessibleName = "LblServiceURL"
        Me.LblServiceURL.AutoSize = True
        Me.LblServiceURL.Location = New System.Drawing.Point(22, 282)
        Me.LblServiceURL.Name = "LblServiceURL"
        Me.LblServiceURL.Size = New System.Drawing.Size(68, 13)
        Me.LblServiceURL.TabIndex = 39
        Me.LblServiceURL.Text = "Service URL"
        Me.LblServiceURL.Visible = False
        '
        'RadERP
        '
        Me.RadERP.AccessibleName = "RadERP"
        Me.RadERP.AutoSize = True
        Me.RadERP.Location = New System.Drawing.Point(8, 262)
        Me.RadERP.Name = "RadERP"
        Me.RadERP.Size = New System.Drawing.Size(108, 17)
        Me.RadERP.TabIndex = 37
        Me.RadERP.TabStop = True
        Me.RadERP.Text = "Online Excel data"
        Me.RadERP.UseVisualStyleBackColor = True
        Me.RadERP.Visible = False
        '
        'RadMyLocal
        '
        Me.RadMyLocal.AccessibleName = "RadMyLocal"
        Me.RadMyLocal.AutoSize = True
        Me.RadMyLocal.Checked = True
        Me.RadMyLocal.Location = New System.Drawing.Point(8, 239)
        Me.RadMyLocal.Name = "RadMyLocal"
        Me.RadMyLocal.Size = New System.Drawing.Size(117, 17)
        Me.RadMyLocal.TabIndex = 36
        Me.RadMyLocal.TabStop = True
        Me.RadMyLocal.Text = "My local Excel data"
        Me.RadMyLocal.UseVisualStyleBackColor = True
        Me.RadMyLocal.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'GroupLine1
        '
        Me.GroupLine1.AccessibleName = "GroupLine19"
        Me.GroupLine1.Caption = "Excel Path"
        Me.GroupLine1.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine1.Location = New System.Drawing.Point(8, 15)
        Me.GroupLine1.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine1.Name = "GroupLine1"
        Me.GroupLine1.Size = New System.Drawing.Size(609, 19)
        Me.GroupLine1.TabIndex = 45
        Me.GroupLine1.TabStop = False
        Me.GroupLine1.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'ERPSettingsCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.RadModelCode)
        Me.Controls.Add(Me.RadPartNo)
        Me.Controls.Add(Me.GroupLine1)
        Me.Controls.Add(Me.GroupLine19)
        Me.Controls.Add(Me.BtnBrowse)
        Me.Controls.Add(Me.TxtERPPath)
        Me.Controls.Add(Me.TxtLocalERPPath)
        Me.Controls.Add(Me.LblServiceURL)
        Me.Controls.Add(Me.RadERP)
        Me.Controls.Add(Me.RadMyLocal)
        Me.Name = "ERPSettingsCtl"
        Me.Size = New System.Drawing.Size(625, 397)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupLine19 As HyDrawControls.GroupLine
    Friend WithEvents RadPartNo As System.Windows.Forms.RadioButton
    Friend WithEvents RadModelCode As System.Windows.Forms.RadioButton
    Friend WithEvents BtnBrowse As System.Windows.Forms.Button
    Friend WithEvents TxtERPPath As System.Windows.Forms.TextBox
    Friend WithEvents TxtLocalERPPath As System.Windows.Forms.TextBox
    Friend WithEvents LblServiceURL As System.Windows.Forms.Label
    Friend WithEvents RadERP As System.Windows.Forms.RadioButton
    Friend WithEvents RadMyLocal As System.Windows.Forms.RadioButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupLine1 As HyDrawControls.GroupLine

End Class
