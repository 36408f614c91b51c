<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Log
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
        Me.RTBLog = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'RTBLog
        '
        Me.RTBLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTBLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!)
        Me.RTBLog.Location = New System.Drawing.Point(0, 0)
        Me.RTBLog.Name = "RTBLog"
        Me.RTBLog.ReadOnly = True
        Me.RTBLog.Size = New System.Drawing.Size(409, 290)
        Me.RTBLog.TabIndex = 1
        Me.RTBLog.Text = ""
        '
        'Log
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(409, 290)
        Me.Controls.Add(Me.RTBLog)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "Log"
        Me.ShowIcon = False
        Me.Text = "Log"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RTBLog As System.Windows.Forms.RichTextBox
End Class
