<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FUpdateMessage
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
        Me.LblMessage = New System.Windows.Forms.Label()
        Me.LblWarningTitle = New System.Windows.Forms.Label()
        Me.LblWarning = New System.Windows.Forms.Label()
        Me.BtnYes = New System.Windows.Forms.Button()
        Me.BtnNo = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblMessage
        '
        Me.LblMessage.AccessibleName = "LblMessage"
        Me.LblMessage.AutoSize = True
        Me.LblMessage.Location = New System.Drawing.Point(12, 9)
        Me.LblMessage.Name = "LblMessage"
        Me.LblMessage.Size = New System.Drawing.Size(369, 26)
        Me.LblMessage.TabIndex = 0
        Me.LblMessage.Text = "The drawing you have opened was created in a previous version of HyDraw." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Do you want to Update th" & _
    "e Drawing?"
        '
        'LblWarningTitle
        '
        Me.LblWarningTitle.AutoSize = True
        Me.LblWarningTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblWarningTitle.ForeColor = System.Drawing.Color.Red
        Me.LblWarningTitle.Location = New System.Drawing.Point(178, 43)
        Me.LblWarningTitle.Name = "LblWarningTitle"
        Me.LblWarningTitle.Size = New System.Drawing.Size(58, 13)
        Me.LblWarningTitle.TabIndex = 1
        Me.LblWarningTitle.Text = "Warning!"
        '
        'LblWarning
        '
        Me.LblWarning.AccessibleName = "LblWarning"
        Me.LblWarning.AutoSize = True
        Me.LblWarning.Location = New System.Drawing.Point(12, 63)
        Me.LblWarning.Name = "LblWarning"
        Me.LblWarning.Size = New System.Drawing.Size(377, 26)
        Me.LblWarning.TabIndex = 2
        Me.LblWarning.Text = "Once the drawing is updated and the changes are saved it cannot be undone." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If requ" & _
    "ired make a copy of the drawing before updating."
        '
        'BtnYes
        '
        Me.BtnYes.AccessibleName = "BtnYes"
        Me.BtnYes.Location = New System.Drawing.Point(321, 102)
        Me.BtnYes.Name = "BtnYes"
        Me.BtnYes.Size = New System.Drawing.Size(75, 23)
        Me.BtnYes.TabIndex = 3
        Me.BtnYes.Text = "Yes"
        Me.BtnYes.UseVisualStyleBackColor = True
        '
        'BtnNo
        '
        Me.BtnNo.AccessibleName = "BtnNo"
        Me.BtnNo.Location = New System.Drawing.Point(402, 102)
        Me.BtnNo.Name = "BtnNo"
        Me.BtnNo.Size = New System.Drawing.Size(75, 23)
        Me.BtnNo.TabIndex = 4
        Me.BtnNo.Text = "No"
        Me.BtnNo.UseVisualStyleBackColor = True
        '
        'FUpdateMessage
        '
        Me.AccessibleName = "FUpdateMessage"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(481, 132)
        Me.Controls.Add(Me.BtnNo)
        Me.Controls.Add(Me.BtnYes)
        Me.Controls.Add(Me.LblWarning)
        Me.Controls.Add(Me.LblWarningTitle)
        Me.Controls.Add(Me.LblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FUpdateMessage"
        Me.ShowIcon = False
        Me.Text = "Update Drawing"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblMessage As System.Windows.Forms.Label
    Friend WithEvents LblWarningTitle As System.Windows.Forms.Label
    Friend WithEvents LblWarning As System.Windows.Forms.Label
    Friend WithEvents BtnYes As System.Windows.Forms.Button
    Friend WithEvents BtnNo As System.Windows.Forms.Button
End Class
