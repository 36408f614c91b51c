<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapComponentType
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
        Me.LblInfo = New System.Windows.Forms.Label()
        Me.LblSym = New System.Windows.Forms.Label()
        Me.LblFPT = New System.Windows.Forms.Label()
        Me.TxtCompType = New System.Windows.Forms.TextBox()
        Me.CombCompType = New System.Windows.Forms.ComboBox()
        Me.BtnMap = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblInfo
        '
        Me.LblInfo.AccessibleName = "LblInfo"
        Me.LblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblInfo.Location = New System.Drawing.Point(12, 9)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(327, 39)
        Me.LblInfo.TabIndex = 0
        Me.LblInfo.Text = "Symbol's Component Type is not found in FluidpowerTools database. Please select t" & _
            "he FPT Component Type to map."
        '
        'LblSym
        '
        Me.LblSym.AccessibleName = "LblSym"
        Me.LblSym.AutoSize = True
        Me.LblSym.Location = New System.Drawing.Point(15, 53)
        Me.LblSym.Name = "LblSym"
        Me.LblSym.Size = New System.Drawing.Size(125, 13)
        Me.LblSym.TabIndex = 1
        Me.LblSym.Text = "Symbol Component Type"
        '
        'LblFPT
        '
        Me.LblFPT.AccessibleName = "LblFPT"
        Me.LblFPT.AutoSize = True
        Me.LblFPT.Location = New System.Drawing.Point(19, 97)
        Me.LblFPT.Name = "LblFPT"
        Me.LblFPT.Size = New System.Drawing.Size(116, 13)
        Me.LblFPT.TabIndex = 2
        Me.LblFPT.Text = "FPT Component Types"
        '
        'TxtCompType
        '
        Me.TxtCompType.AccessibleName = "TxtCompType"
        Me.TxtCompType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtCompType.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TxtCompType.HideSelection = False
        Me.TxtCompType.Location = New System.Drawing.Point(22, 70)
        Me.TxtCompType.Name = "TxtCompType"
        Me.TxtCompType.ReadOnly = True
        Me.TxtCompType.Size = New System.Drawing.Size(311, 20)
        Me.TxtCompType.TabIndex = 3
        '
        'CombCompType
        '
        Me.CombCompType.AccessibleName = "CombCompType"
        Me.CombCompType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CombCompType.BackColor = System.Drawing.SystemColors.HighlightText
        Me.CombCompType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CombCompType.FormattingEnabled = True
        Me.CombCompType.Location = New System.Drawing.Point(22, 114)
        Me.CombCompType.Name = "CombCompType"
        Me.CombCompType.Size = New System.Drawing.Size(311, 21)
        Me.CombCompType.TabIndex = 4
        '
        'BtnMap
        '
        Me.BtnMap.AccessibleName = "BtnMap"
        Me.BtnMap.Location = New System.Drawing.Point(177, 143)
        Me.BtnMap.Name = "BtnMap"
        Me.BtnMap.Size = New System.Drawing.Size(75, 23)
        Me.BtnMap.TabIndex = 5
        Me.BtnMap.Text = "Map"
        Me.BtnMap.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.AccessibleName = "BtnCancel"
        Me.BtnCancel.Location = New System.Drawing.Point(258, 143)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 6
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'MapComponentType
        '
        Me.AccessibleName = "MapComponentType"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(345, 172)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnMap)
        Me.Controls.Add(Me.CombCompType)
        Me.Controls.Add(Me.TxtCompType)
        Me.Controls.Add(Me.LblFPT)
        Me.Controls.Add(Me.LblSym)
        Me.Controls.Add(Me.LblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MapComponentType"
        Me.ShowInTaskbar = False
        Me.Text = "Map FPT Component Type"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents LblSym As System.Windows.Forms.Label
    Friend WithEvents LblFPT As System.Windows.Forms.Label
    Friend WithEvents TxtCompType As System.Windows.Forms.TextBox
    Friend WithEvents CombCompType As System.Windows.Forms.ComboBox
    Friend WithEvents BtnMap As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
End Class
