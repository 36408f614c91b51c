<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MDToolsLibraryCtl
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelSQLMDTools = New System.Windows.Forms.Panel()
        Me.LblCavityCommon = New System.Windows.Forms.Label()
        Me.TextMDMM = New System.Windows.Forms.TextBox()
        Me.LblCavityMM = New System.Windows.Forms.Label()
        Me.LblCavityInch = New System.Windows.Forms.Label()
        Me.TextMDCommon = New System.Windows.Forms.TextBox()
        Me.TextMDInch = New System.Windows.Forms.TextBox()
        Me.LblMDLib = New System.Windows.Forms.Label()
        Me.TextMDToolPath = New System.Windows.Forms.TextBox()
        Me.MDToolPathBrowse = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.PanelSQLMDTools.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelSQLMDTools
        '
        Me.PanelSQLMDTools.AccessibleName = "PanelSQLMDTools"
        Me.PanelSQLMDTools.Controls.Add(Me.LblCavityCommon)
        Me.PanelSQLMDTools.Controls.Add(Me.TextMDMM)
        Me.PanelSQLMDTools.Controls.Add(Me.LblCavityMM)
        Me.PanelSQLMDTools.Controls.Add(Me.LblCavityInch)
        Me.PanelSQLMDTools.Controls.Add(Me.TextMDCommon)
        Me.PanelSQLMDTools.Controls.Add(Me.TextMDInch)
        Me.PanelSQLMDTools.Location = New System.Drawing.Point(0, 59)
        Me.PanelSQLMDTools.Name = "PanelSQLMDTools"
        Me.PanelSQLMDTools.Size = New System.Drawing.Size(312, 149)
        Me.PanelSQLMDTools.TabIndex = 147
        '
        'LblCavityCommon
        '
        Me.LblCavityCommon.AccessibleName = "LblCavityCommon"
        Me.LblCavityCommon.AutoSize = True
        Me.LblCavityCommon.Location = New System.Drawing.Point(8, 95)
        Me.LblCavityCommon.Name = "LblCavityCommon"
        Me.LblCavityCommon.Size = New System.Drawing.Size(108, 13)
        Me.LblCavityCommon.TabIndex = 144
        Me.LblCavityCommon.Text = "Miscellaneous Library"
        '
        'TextMDMM
        '
        Me.TextMDMM.AcceptsReturn = True
        Me.TextMDMM.AccessibleName = "TextMDMM"
        Me.TextMDMM.BackColor = System.Drawing.SystemColors.Window
        Me.TextMDMM.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextMDMM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextMDMM.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextMDMM.Location = New System.Drawing.Point(11, 24)
        Me.TextMDMM.MaxLength = 0
        Me.TextMDMM.Name = "TextMDMM"
        Me.TextMDMM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextMDMM.Size = New System.Drawing.Size(198, 20)
        Me.TextMDMM.TabIndex = 137
        '
        'LblCavityMM
        '
        Me.LblCavityMM.AccessibleName = "LblCavityMM"
        Me.LblCavityMM.AutoSize = True
        Me.LblCavityMM.Location = New System.Drawing.Point(8, 8)
        Me.LblCavityMM.Name = "LblCavityMM"
        Me.LblCavityMM.Size = New System.Drawing.Size(108, 13)
        Me.LblCavityMM.TabIndex = 146
        Me.LblCavityMM.Text = "Cavity Library (Metric)"
        '
        'LblCavityInch
        '
        Me.LblCavityInch.AccessibleName = "LblCavityInch"
        Me.LblCavityInch.AutoSize = True
        Me.LblCavityInch.Location = New System.Drawing.Point(8, 51)
        Me.LblCavityInch.Name = "LblCavityInch"
        Me.LblCavityInch.Size = New System.Drawing.Size(100, 13)
        Me.LblCavityInch.TabIndex = 145
        Me.LblCavityInch.Text = "Cavity Library (Inch)"
        '
        'TextMDCommon
        '
        Me.TextMDCommon.AcceptsReturn = True
        Me.TextMDCommon.AccessibleName = "TextMDCommon"
        Me.TextMDCommon.BackColor = System.Drawing.SystemColors.Window
        Me.TextMDCommon.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextMDCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextMDCommon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextMDCommon.Location = New System.Drawing.Point(11, 112)
        Me.TextMDCommon.MaxLength = 0
        Me.TextMDCommon.Name = "TextMDCommon"
        Me.TextMDCommon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextMDCommon.Size = New System.Drawing.Size(198, 20)
        Me.TextMDCommon.TabIndex = 141
        '
        'TextMDInch
        '
        Me.TextMDInch.AcceptsReturn = True
        Me.TextMDInch.AccessibleName = "TextMDInch"
        Me.TextMDInch.BackColor = System.Drawing.SystemColors.Window
        Me.TextMDInch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextMDInch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextMDInch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextMDInch.Location = New System.Drawing.Point(11, 68)
        Me.TextMDInch.MaxLength = 0
        Me.TextMDInch.Name = "TextMDInch"
        Me.TextMDInch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextMDInch.Size = New System.Drawing.Size(198, 20)
        Me.TextMDInch.TabIndex = 139
        '
        'LblMDLib
        '
        Me.LblMDLib.AccessibleName = "LblMDLib"
        Me.LblMDLib.AutoSize = True
        Me.LblMDLib.Location = New System.Drawing.Point(8, 8)
        Me.LblMDLib.Name = "LblMDLib"
        Me.LblMDLib.Size = New System.Drawing.Size(63, 13)
        Me.LblMDLib.TabIndex = 146
        Me.LblMDLib.Text = "Library Path"
        '
        'TextMDToolPath
        '
        Me.TextMDToolPath.AcceptsReturn = True
        Me.TextMDToolPath.AccessibleName = "TextMDToolPath"
        Me.TextMDToolPath.BackColor = System.Drawing.SystemColors.Window
        Me.TextMDToolPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextMDToolPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextMDToolPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextMDToolPath.Location = New System.Drawing.Point(11, 26)
        Me.TextMDToolPath.MaxLength = 0
        Me.TextMDToolPath.Name = "TextMDToolPath"
        Me.TextMDToolPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextMDToolPath.Size = New System.Drawing.Size(525, 20)
        Me.TextMDToolPath.TabIndex = 144
        '
        'MDToolPathBrowse
        '
        Me.MDToolPathBrowse.AccessibleName = "MDToolPathBrowse"
        Me.MDToolPathBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.MDToolPathBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.MDToolPathBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MDToolPathBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MDToolPathBrowse.Location = New System.Drawing.Point(542, 23)
        Me.MDToolPathBrowse.Name = "MDToolPathBrowse"
        Me.MDToolPathBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MDToolPathBrowse.Size = New System.Drawing.Size(75, 25)
        Me.MDToolPathBrowse.TabIndex = 145
        Me.MDToolPathBrowse.Text = "Browse..."
        Me.MDToolPathBrowse.UseVisualStyleBackColor = True
        '
        'MDToolsLibraryCtl
        '
        Me.AccessibleName = "MDToolsLibraryCtl"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Controls.Add(Me.PanelSQLMDTools)
        Me.Controls.Add(Me.LblMDLib)
        Me.Controls.Add(Me.TextMDToolPath)
        Me.Controls.Add(Me.MDToolPathBrowse)
        Me.Name = "MDToolsLibraryCtl"
        Me.Size = New System.Drawing.Size(625, 449)
        Me.PanelSQLMDTools.ResumeLayout(False)
        Me.PanelSQLMDTools.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelSQLMDTools As System.Windows.Forms.Panel
    Friend WithEvents LblCavityCommon As System.Windows.Forms.Label
    Public WithEvents TextMDMM As System.Windows.Forms.TextBox
    Friend WithEvents LblCavityMM As System.Windows.Forms.Label
    Friend WithEvents LblCavityInch As System.Windows.Forms.Label
    Public WithEvents TextMDCommon As System.Windows.Forms.TextBox
    Public WithEvents TextMDInch As System.Windows.Forms.TextBox
    Friend WithEvents LblMDLib As System.Windows.Forms.Label
    Public WithEvents TextMDToolPath As System.Windows.Forms.TextBox
    Public WithEvents MDToolPathBrowse As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog

End Class
