<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FExcludeAccessories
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
        Me.LabelExcludeAcc = New System.Windows.Forms.Label()
        Me.ButtonYes = New System.Windows.Forms.Button()
        Me.ButtonNo = New System.Windows.Forms.Button()
        Me.CheckBoxDontAskAgain = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'LabelExcludeAcc
        '
        Me.LabelExcludeAcc.AutoSize = True
        Me.LabelExcludeAcc.Location = New System.Drawing.Point(12, 14)
        Me.LabelExcludeAcc.Name = "LabelExcludeAcc"
        Me.LabelExcludeAcc.Size = New System.Drawing.Size(248, 13)
        Me.LabelExcludeAcc.TabIndex = 0
        Me.LabelExcludeAcc.Text = "Do you want to exclude accessories from parts list?"
        '
        'ButtonYes
        '
        Me.ButtonYes.Location = New System.Drawing.Point(78, 68)
        Me.ButtonYes.Name = "ButtonYes"
        Me.ButtonYes.Size = New System.Drawing.Size(75, 25)
        Me.ButtonYes.TabIndex = 2
        Me.ButtonYes.Text = "Yes"
        Me.ButtonYes.UseVisualStyleBackColor = True
        '
        'ButtonNo
        '
        Me.ButtonNo.Location = New System.Drawing.Point(159, 68)
        Me.ButtonNo.Name = "ButtonNo"
        Me.ButtonNo.Size = New System.Drawing.Size(75, 25)
        Me.ButtonNo.TabIndex = 3
        Me.ButtonNo.Text = "No"
        Me.ButtonNo.UseVisualStyleBackColor = True
        '
        'CheckBoxDontAskAgain
        '
        Me.CheckBoxDontAskAgain.AutoSize = True
        Me.CheckBoxDontAskAgain.Location = New System.Drawing.Point(15, 40)
        Me.CheckBoxDontAskAgain.Name = "CheckBoxDontAskAgain"
        Me.CheckBoxDontAskAgain.Size = New System.Drawing.Size(111, 17)
        Me.CheckBoxDontAskAgain.TabIndex = 4
        Me.CheckBoxDontAskAgain.Text = "Don't show again."
        Me.CheckBoxDontAskAgain.UseVisualStyleBackColor = True
        '
        'LabelExcludeAcc
        '
        Me.LabelExcludeAcc.AccessibleName = "LabelExcludeAcc"
        '
        'ButtonYes
        '
        Me.ButtonYes.AccessibleName = "ButtonYes"
        '
        'ButtonNo
        '
        Me.ButtonNo.AccessibleName = "ButtonNo"
        '
        'CheckBoxDontAskAgain
        '
        Me.CheckBoxDontAskAgain.AccessibleName = "CheckBoxDontAskAgain"
        '
        'FExcludeAccessories
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(307, 105)
        Me.Controls.Add(Me.CheckBoxDontAskAgain)
        Me.Controls.Add(Me.ButtonNo)
        Me.Controls.Add(Me.ButtonYes)
        Me.Controls.Add(Me.LabelExcludeAcc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FExcludeAccessories"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exclude Accessories"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelExcludeAcc As Label
    Friend WithEvents ButtonYes As Button
    Friend WithEvents ButtonNo As Button
    Friend WithEvents CheckBoxDontAskAgain As CheckBox
End Class
