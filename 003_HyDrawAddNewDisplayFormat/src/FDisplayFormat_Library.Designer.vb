<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FDisplayFormat_Library
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.DisplayFormatList = New System.Windows.Forms.ListBox()
        Me.GroupLine1 = New HyDrawControls.GroupLine()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.AddDisplay = New System.Windows.Forms.Button()
        Me.PanelDisplay = New System.Windows.Forms.Panel()
        Me.PanelDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'DisplayFormatList
        '
        Me.DisplayFormatList.AccessibleName = "DisplayFormatList"
        Me.DisplayFormatList.FormattingEnabled = True
        Me.DisplayFormatList.ItemHeight = 24
        Me.DisplayFormatList.Location = New System.Drawing.Point(14, 38)
        Me.DisplayFormatList.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.DisplayFormatList.Name = "DisplayFormatList"
        Me.DisplayFormatList.Size = New System.Drawing.Size(590, 196)
        Me.DisplayFormatList.TabIndex = 4
        '
        'GroupLine1
        '
        Me.GroupLine1.AccessibleName = "GroupLine1"
        Me.GroupLine1.Caption = "Display formats"
        Me.GroupLine1.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine1.Location = New System.Drawing.Point(8, 5)
        Me.GroupLine1.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine1.Name = "GroupLine1"
        Me.GroupLine1.Size = New System.Drawing.Size(596, 29)
        Me.GroupLine1.TabIndex = 18
        Me.GroupLine1.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'Cancel
        '
        Me.Cancel.AccessibleName = "Cancel"
        Me.Cancel.Location = New System.Drawing.Point(482, 255)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(122, 42)
        Me.Cancel.TabIndex = 34
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'AddDisplay
        '
        Me.AddDisplay.AccessibleName = "AddDisplay"
        Me.AddDisplay.Enabled = False
        Me.AddDisplay.Location = New System.Drawing.Point(349, 255)
        Me.AddDisplay.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.AddDisplay.Name = "AddDisplay"
        Me.AddDisplay.Size = New System.Drawing.Size(122, 42)
        Me.AddDisplay.TabIndex = 33
        Me.AddDisplay.Text = "Add"
        Me.AddDisplay.UseVisualStyleBackColor = True
        '
        'PanelDisplay
        '
        Me.PanelDisplay.AccessibleName = "PanelDisplay"
        Me.PanelDisplay.Controls.Add(Me.GroupLine1)
        Me.PanelDisplay.Controls.Add(Me.DisplayFormatList)
        Me.PanelDisplay.Controls.Add(Me.Cancel)
        Me.PanelDisplay.Controls.Add(Me.AddDisplay)
        Me.PanelDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDisplay.Location = New System.Drawing.Point(0, 0)
        Me.PanelDisplay.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.PanelDisplay.Name = "PanelDisplay"
        Me.PanelDisplay.Size = New System.Drawing.Size(625, 316)
        Me.PanelDisplay.TabIndex = 41
        '
        'FDisplayFormat_Library
        '
        Me.AccessibleName = "FDisplayFormat_Library"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(168.0!, 168.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(625, 316)
        Me.Controls.Add(Me.PanelDisplay)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FDisplayFormat_Library"
        Me.ShowIcon = False
        Me.Text = "Add Display Format"
        Me.PanelDisplay.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DisplayFormatList As ListBox
    Friend WithEvents GroupLine1 As HyDrawControls.GroupLine
    Friend WithEvents Cancel As Button
    Friend WithEvents AddDisplay As Button
    Friend WithEvents PanelDisplay As Panel
End Class
