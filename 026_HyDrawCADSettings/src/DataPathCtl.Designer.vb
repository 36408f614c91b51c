<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DataPathCtl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        components = New ComponentModel.Container()
        RBtnCorporateLibrary = New RadioButton()
        RBtnLocalLibrary = New RadioButton()
        LblCorpSymbol = New Label()
        LblCorpData = New Label()
        LblCorpSubSystem = New Label()
        TextCorporateDataPath = New TextBox()
        BtnCorporateData = New Button()
        TextCorporateSymLibPath = New TextBox()
        BtnCorporateSymbolLibrary = New Button()
        TextCorporateSubSysPath = New TextBox()
        BtnCorporateSubSystem = New Button()
        ChkIsCorporateDataAccess = New CheckBox()
        ChkIsLocalDataAccess = New CheckBox()
        LblLocSymbol = New Label()
        LblLocalData = New Label()
        LblLocSubSystem = New Label()
        TextCompDataPath = New TextBox()
        CommandCompDataPathBrowse = New Button()
        TextLibraryDataPath = New TextBox()
        CommandLibraryDataPathBrowse = New Button()
        TextStackDataPath = New TextBox()
        CommandStackDataPathBrowse = New Button()
        FolderBrowserDialog1 = New FolderBrowserDialog()
        ColorDialog1 = New ColorDialog()
        OpenFileDialog1 = New OpenFileDialog()
        ToolTipSettings = New ToolTip(components)
        SuspendLayout()
        ' 
        ' RBtnCorporateLibrary
        ' 
        RBtnCorporateLibrary.AccessibleName = "RBtnCorporateLibrary"
        RBtnCorporateLibrary.AutoSize = True
        RBtnCorporateLibrary.Location = New Point(8, 204)
        RBtnCorporateLibrary.Name = "RBtnCorporateLibrary"
        RBtnCorporateLibrary.Size = New Size(105, 17)
        RBtnCorporateLibrary.TabIndex = 114
        RBtnCorporateLibrary.Text = "Corporate Library"
        RBtnCorporateLibrary.UseVisualStyleBackColor = True
        ' 
        ' RBtnLocalLibrary
        ' 
        RBtnLocalLibrary.AccessibleName = "RBtnLocalLibrary"
        RBtnLocalLibrary.AutoSize = True
        RBtnLocalLibrary.Checked = True
        RBtnLocalLibrary.Location = New Point(8, 8)
        RBtnLocalLibrary.Name = "RBtnLocalLibrary"
        RBtnLocalLibrary.Size = New Size(85, 17)
        RBtnLocalLibrary.TabIndex = 113
        RBtnLocalLibrary.TabStop = True
        RBtnLocalLibrary.Text = "Local Library"
        RBtnLocalLibrary.UseVisualStyleBackColor = True
        ' 
        ' LblCorpSymbol
        ' 
        LblCorpSymbol.AccessibleName = "LblCorpSymbol"
        LblCorpSymbol.AutoSize = True
        LblCorpSymbol.Location = New Point(24, 294)
        LblCorpSymbol.Name = "LblCorpSymbol"
        LblCorpSymbol.Size = New Size(46, 13)
        LblCorpSymbol.TabIndex = 132
        LblCorpSymbol.Text = "Symbols"
        ' 
        ' LblCorpData
        ' 
        LblCorpData.AccessibleName = "LblCorpData"
        LblCorpData.AutoSize = True
        LblCorpData.Location = New Point(24, 251)
        LblCorpData.Name = "LblCorpData"
        LblCorpData.Size = New Size(30, 13)
        LblCorpData.TabIndex = 133
        LblCorpData.Text = "Data"
        ' 
        ' LblCorpSubSystem
        ' 
        LblCorpSubSystem.AccessibleName = "LblCorpSubSystem"
        LblCorpSubSystem.AutoSize = True
        LblCorpSubSystem.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblCorpSubSystem.Location = New Point(24, 339)
        LblCorpSubSystem.Name = "LblCorpSubSystem"
        LblCorpSubSystem.Size = New Size(66, 13)
        LblCorpSubSystem.TabIndex = 134
        LblCorpSubSystem.Text = "Sub-systems"
        ' 
        ' TextCorporateDataPath
        ' 
        TextCorporateDataPath.AcceptsReturn = True
        TextCorporateDataPath.AccessibleName = "TextCorporateDataPath"
        TextCorporateDataPath.BackColor = SystemColors.Window
        TextCorporateDataPath.Cursor = Cursors.IBeam
        TextCorporateDataPath.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TextCorporateDataPath.ForeColor = SystemColors.WindowText
        TextCorporateDataPath.Location = New Point(26, 268)
        TextCorporateDataPath.MaxLength = 0
        TextCorporateDataPath.Name = "TextCorporateDataPath"
        TextCorporateDataPath.RightToLeft = RightToLeft.No
        TextCorporateDataPath.Size = New Size(510, 20)
        TextCorporateDataPath.TabIndex = 104
        ' 
        ' BtnCorporateData
        ' 
        BtnCorporateData.AccessibleName = "BtnCorporateData"
        BtnCorporateData.BackColor = SystemColors.Control
        BtnCorporateData.Cursor = Cursors.Default
        BtnCorporateData.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtnCorporateData.ForeColor = SystemColors.ControlText
        BtnCorporateData.Location = New Point(542, 265)
        BtnCorporateData.Name = "BtnCorporateData"
        BtnCorporateData.RightToLeft = RightToLeft.No
        BtnCorporateData.Size = New Size(75, 25)
        BtnCorporateData.TabIndex = 105
        BtnCorporateData.Text = "Browse..."
        ToolTipSettings.SetToolTip(BtnCorporateData, "…\HyDraw Library\Data")
        BtnCorporateData.UseVisualStyleBackColor = True
        ' 
        ' TextCorporateSymLibPath
        ' 
        TextCorporateSymLibPath.AcceptsReturn = True
        TextCorporateSymLibPath.AccessibleName = "TextCorporateSymLibPath"
        TextCorporateSymLibPath.BackColor = SystemColors.Window
        TextCorporateSymLibPath.Cursor = Cursors.IBeam
        TextCorporateSymLibPath.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TextCorporateSymLibPath.ForeColor = SystemColors.WindowText
        TextCorporateSymLibPath.Location = New Point(26, 311)
        TextCorporateSymLibPath.MaxLength = 0
        TextCorporateSymLibPath.Name = "TextCorporateSymLibPath"
        TextCorporateSymLibPath.RightToLeft = RightToLeft.No
        TextCorporateSymLibPath.Size = New Size(510, 20)
        TextCorporateSymLibPath.TabIndex = 106
        ' 
        ' BtnCorporateSymbolLibrary
        ' 
        BtnCorporateSymbolLibrary.AccessibleName = "BtnCorporateSymbolLibrary"
        BtnCorporateSymbolLibrary.BackColor = SystemColors.Control
        BtnCorporateSymbolLibrary.Cursor = Cursors.Default
        BtnCorporateSymbolLibrary.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtnCorporateSymbolLibrary.ForeColor = SystemColors.ControlText
        BtnCorporateSymbolLibrary.Location = New Point(542, 308)
        BtnCorporateSymbolLibrary.Name = "BtnCorporateSymbolLibrary"
        BtnCorporateSymbolLibrary.RightToLeft = RightToLeft.No
        BtnCorporateSymbolLibrary.Size = New Size(75, 25)
        BtnCorporateSymbolLibrary.TabIndex = 107
        BtnCorporateSymbolLibrary.Text = "Browse..."
        ToolTipSettings.SetToolTip(BtnCorporateSymbolLibrary, "…\HyDraw Library\Symbol Library")
        BtnCorporateSymbolLibrary.UseVisualStyleBackColor = True
        ' 
        ' TextCorporateSubSysPath
        ' 
        TextCorporateSubSysPath.AcceptsReturn = True
        TextCorporateSubSysPath.AccessibleName = "TextCorporateSubSysPath"
        TextCorporateSubSysPath.BackColor = SystemColors.Window
        TextCorporateSubSysPath.Cursor = Cursors.IBeam
        TextCorporateSubSysPath.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TextCorporateSubSysPath.ForeColor = SystemColors.WindowText
        TextCorporateSubSysPath.Location = New Point(26, 357)
        TextCorporateSubSysPath.MaxLength = 0
        TextCorporateSubSysPath.Name = "TextCorporateSubSysPath"
        TextCorporateSubSysPath.RightToLeft = RightToLeft.No
        TextCorporateSubSysPath.Size = New Size(510, 20)
        TextCorporateSubSysPath.TabIndex = 108
        ' 
        ' BtnCorporateSubSystem
        ' 
        BtnCorporateSubSystem.AccessibleName = "BtnCorporateSubSystem"
        BtnCorporateSubSystem.BackColor = SystemColors.Control
        BtnCorporateSubSystem.Cursor = Cursors.Default
        BtnCorporateSubSystem.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtnCorporateSubSystem.ForeColor = SystemColors.ControlText
        BtnCorporateSubSystem.Location = New Point(542, 354)
        BtnCorporateSubSystem.Name = "BtnCorporateSubSystem"
        BtnCorporateSubSystem.RightToLeft = RightToLeft.No
        BtnCorporateSubSystem.Size = New Size(75, 25)
        BtnCorporateSubSystem.TabIndex = 109
        BtnCorporateSubSystem.Text = "Browse..."
        ToolTipSettings.SetToolTip(BtnCorporateSubSystem, "…\HyDraw Library\Sub-system")
        BtnCorporateSubSystem.UseVisualStyleBackColor = True
        ' 
        ' ChkIsCorporateDataAccess
        ' 
        ChkIsCorporateDataAccess.AccessibleName = "ChkIsCorporateDataAccess"
        ChkIsCorporateDataAccess.AutoSize = True
        ChkIsCorporateDataAccess.BackColor = Color.Transparent
        ChkIsCorporateDataAccess.Cursor = Cursors.Default
        ChkIsCorporateDataAccess.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkIsCorporateDataAccess.ForeColor = SystemColors.ControlText
        ChkIsCorporateDataAccess.Location = New Point(26, 228)
        ChkIsCorporateDataAccess.Name = "ChkIsCorporateDataAccess"
        ChkIsCorporateDataAccess.RightToLeft = RightToLeft.No
        ChkIsCorporateDataAccess.Size = New Size(118, 17)
        ChkIsCorporateDataAccess.TabIndex = 101
        ChkIsCorporateDataAccess.Text = "Enable modification"
        ChkIsCorporateDataAccess.UseVisualStyleBackColor = False
        ' 
        ' ChkIsLocalDataAccess
        ' 
        ChkIsLocalDataAccess.AccessibleName = "ChkIsLocalDataAccess"
        ChkIsLocalDataAccess.AutoSize = True
        ChkIsLocalDataAccess.BackColor = Color.Transparent
        ChkIsLocalDataAccess.Cursor = Cursors.Default
        ChkIsLocalDataAccess.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkIsLocalDataAccess.ForeColor = SystemColors.ControlText
        ChkIsLocalDataAccess.Location = New Point(26, 32)
        ChkIsLocalDataAccess.Name = "ChkIsLocalDataAccess"
        ChkIsLocalDataAccess.RightToLeft = RightToLeft.No
        ChkIsLocalDataAccess.Size = New Size(118, 17)
        ChkIsLocalDataAccess.TabIndex = 101
        ChkIsLocalDataAccess.Text = "Enable modification"
        ChkIsLocalDataAccess.UseVisualStyleBackColor = False
        ' 
        ' LblLocSymbol
        ' 
        LblLocSymbol.AccessibleName = "LblLocSymbol"
        LblLocSymbol.AutoSize = True
        LblLocSymbol.Location = New Point(24, 98)
        LblLocSymbol.Name = "LblLocSymbol"
        LblLocSymbol.Size = New Size(46, 13)
        LblLocSymbol.TabIndex = 122
        LblLocSymbol.Text = "Symbols"
        ' 
        ' LblLocalData
        ' 
        LblLocalData.AccessibleName = "LblLocalData"
        LblLocalData.AutoSize = True
        LblLocalData.Location = New Point(24, 55)
        LblLocalData.Name = "LblLocalData"
        LblLocalData.Size = New Size(30, 13)
        LblLocalData.TabIndex = 121
        LblLocalData.Text = "Data"
        ' 
        ' LblLocSubSystem
        ' 
        LblLocSubSystem.AccessibleName = "LblLocSubSystem"
        LblLocSubSystem.AutoSize = True
        LblLocSubSystem.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblLocSubSystem.Location = New Point(24, 145)
        LblLocSubSystem.Name = "LblLocSubSystem"
        LblLocSubSystem.Size = New Size(66, 13)
        LblLocSubSystem.TabIndex = 123
        LblLocSubSystem.Text = "Sub-systems"
        ' 
        ' TextCompDataPath
        ' 
        TextCompDataPath.AcceptsReturn = True
        TextCompDataPath.AccessibleName = "TextCompDataPath"
        TextCompDataPath.BackColor = SystemColors.Window
        TextCompDataPath.Cursor = Cursors.IBeam
        TextCompDataPath.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TextCompDataPath.ForeColor = SystemColors.WindowText
        TextCompDataPath.Location = New Point(26, 73)
        TextCompDataPath.MaxLength = 0
        TextCompDataPath.Name = "TextCompDataPath"
        TextCompDataPath.RightToLeft = RightToLeft.No
        TextCompDataPath.Size = New Size(510, 20)
        TextCompDataPath.TabIndex = 0
        ' 
        ' CommandCompDataPathBrowse
        ' 
        CommandCompDataPathBrowse.AccessibleName = "CommandCompDataPathBrowse"
        CommandCompDataPathBrowse.BackColor = SystemColors.Control
        CommandCompDataPathBrowse.Cursor = Cursors.Default
        CommandCompDataPathBrowse.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CommandCompDataPathBrowse.ForeColor = SystemColors.ControlText
        CommandCompDataPathBrowse.Location = New Point(542, 70)
        CommandCompDataPathBrowse.Name = "CommandCompDataPathBrowse"
        CommandCompDataPathBrowse.RightToLeft = RightToLeft.No
        CommandCompDataPathBrowse.Size = New Size(75, 25)
        CommandCompDataPathBrowse.TabIndex = 1
        CommandCompDataPathBrowse.Text = "Browse..."
        ToolTipSettings.SetToolTip(CommandCompDataPathBrowse, "…\HyDraw Library\Data")
        CommandCompDataPathBrowse.UseVisualStyleBackColor = True
        ' 
        ' TextLibraryDataPath
        ' 
        TextLibraryDataPath.AcceptsReturn = True
        TextLibraryDataPath.AccessibleName = "TextLibraryDataPath"
        TextLibraryDataPath.BackColor = SystemColors.Window
        TextLibraryDataPath.Cursor = Cursors.IBeam
        TextLibraryDataPath.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TextLibraryDataPath.ForeColor = SystemColors.WindowText
        TextLibraryDataPath.Location = New Point(26, 117)
        TextLibraryDataPath.MaxLength = 0
        TextLibraryDataPath.Name = "TextLibraryDataPath"
        TextLibraryDataPath.RightToLeft = RightToLeft.No
        TextLibraryDataPath.Size = New Size(510, 20)
        TextLibraryDataPath.TabIndex = 2
        ' 
        ' CommandLibraryDataPathBrowse
        ' 
        CommandLibraryDataPathBrowse.AccessibleName = "CommandLibraryDataPathBrowse"
        CommandLibraryDataPathBrowse.BackColor = SystemColors.Control
        CommandLibraryDataPathBrowse.Cursor = Cursors.Default
        CommandLibraryDataPathBrowse.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CommandLibraryDataPathBrowse.ForeColor = SystemColors.ControlText
        CommandLibraryDataPathBrowse.Location = New Point(542, 114)
        CommandLibraryDataPathBrowse.Name = "CommandLibraryDataPathBrowse"
        CommandLibraryDataPathBrowse.RightToLeft = RightToLeft.No
        CommandLibraryDataPathBrowse.Size = New Size(75, 25)
        CommandLibraryDataPathBrowse.TabIndex = 3
        CommandLibraryDataPathBrowse.Text = "Browse..."
        ToolTipSettings.SetToolTip(CommandLibraryDataPathBrowse, "…\HyDraw Library\Symbol Library")
        CommandLibraryDataPathBrowse.UseVisualStyleBackColor = True
        ' 
        ' TextStackDataPath
        ' 
        TextStackDataPath.AcceptsReturn = True
        TextStackDataPath.AccessibleName = "TextStackDataPath"
        TextStackDataPath.BackColor = SystemColors.Window
        TextStackDataPath.Cursor = Cursors.IBeam
        TextStackDataPath.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TextStackDataPath.ForeColor = SystemColors.WindowText
        TextStackDataPath.Location = New Point(26, 162)
        TextStackDataPath.MaxLength = 0
        TextStackDataPath.Name = "TextStackDataPath"
        TextStackDataPath.RightToLeft = RightToLeft.No
        TextStackDataPath.Size = New Size(510, 20)
        TextStackDataPath.TabIndex = 4
        ' 
        ' CommandStackDataPathBrowse
        ' 
        CommandStackDataPathBrowse.AccessibleName = "CommandStackDataPathBrowse"
        CommandStackDataPathBrowse.BackColor = SystemColors.Control
        CommandStackDataPathBrowse.Cursor = Cursors.Default
        CommandStackDataPathBrowse.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CommandStackDataPathBrowse.ForeColor = SystemColors.ControlText
        CommandStackDataPathBrowse.Location = New Point(542, 159)
        CommandStackDataPathBrowse.Name = "CommandStackDataPathBrowse"
        CommandStackDataPathBrowse.RightToLeft = RightToLeft.No
        CommandStackDataPathBrowse.Size = New Size(75, 25)
        CommandStackDataPathBrowse.TabIndex = 5
        CommandStackDataPathBrowse.Text = "Browse..."
        ToolTipSettings.SetToolTip(CommandStackDataPathBrowse, "…\HyDraw Library\Sub-system")
        CommandStackDataPathBrowse.UseVisualStyleBackColor = True
        ' 
        ' OpenFileDialog1
        ' 
        OpenFileDialog1.FileName = "OpenFileDialog1"
        ' 
        ' DataPathCtl
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.Transparent
        Controls.Add(RBtnCorporateLibrary)
        Controls.Add(RBtnLocalLibrary)
        Controls.Add(LblCorpSymbol)
        Controls.Add(LblCorpData)
        Controls.Add(LblCorpSubSystem)
        Controls.Add(TextCorporateDataPath)
        Controls.Add(BtnCorporateData)
        Controls.Add(TextCorporateSymLibPath)
        Controls.Add(BtnCorporateSymbolLibrary)
        Controls.Add(TextCorporateSubSysPath)
        Controls.Add(BtnCorporateSubSystem)
        Controls.Add(ChkIsCorporateDataAccess)
        Controls.Add(ChkIsLocalDataAccess)
        Controls.Add(LblLocSymbol)
        Controls.Add(LblLocalData)
        Controls.Add(LblLocSubSystem)
        Controls.Add(TextCompDataPath)
        Controls.Add(CommandCompDataPathBrowse)
        Controls.Add(TextLibraryDataPath)
        Controls.Add(CommandLibraryDataPathBrowse)
        Controls.Add(TextStackDataPath)
        Controls.Add(CommandStackDataPathBrowse)
        Name = "DataPathCtl"
        Size = New Size(625, 404)
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents RBtnCorporateLibrary As RadioButton
    Friend WithEvents RBtnLocalLibrary As RadioButton
    Friend WithEvents LblCorpSymbol As Label
    Friend WithEvents LblCorpData As Label
    Friend WithEvents LblCorpSubSystem As Label
    Public WithEvents TextCorporateDataPath As TextBox
    Public WithEvents BtnCorporateData As Button
    Public WithEvents TextCorporateSymLibPath As TextBox
    Public WithEvents BtnCorporateSymbolLibrary As Button
    Public WithEvents TextCorporateSubSysPath As TextBox
    Public WithEvents BtnCorporateSubSystem As Button
    Public WithEvents ChkIsCorporateDataAccess As CheckBox
    Public WithEvents ChkIsLocalDataAccess As CheckBox
    Friend WithEvents LblLocSymbol As Label
    Friend WithEvents LblLocalData As Label
    Friend WithEvents LblLocSubSystem As Label
    Public WithEvents TextCompDataPath As TextBox
    Public WithEvents CommandCompDataPathBrowse As Button
    Public WithEvents TextLibraryDataPath As TextBox
    Public WithEvents CommandLibraryDataPathBrowse As Button
    Public WithEvents TextStackDataPath As TextBox
    Public WithEvents CommandStackDataPathBrowse As Button

    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents ToolTipSettings As ToolTip

End Class
