<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FAccessory
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LVComp = New System.Windows.Forms.ListView()
        Me.ModelCode = New System.Windows.Forms.ColumnHeader()
        Me.Manufacturer = New System.Windows.Forms.ColumnHeader()
        Me.Description = New System.Windows.Forms.ColumnHeader()
        Me.LVSelComp = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.Quantity = New System.Windows.Forms.ColumnHeader()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButSave = New System.Windows.Forms.Button()
        Me.ButRemove = New System.Windows.Forms.Button()
        Me.ButCancel = New System.Windows.Forms.Button()
        Me.ButAdd = New System.Windows.Forms.Button()
        Me.ComboCompType = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ButtSearch = New System.Windows.Forms.Button()
        Me.GroupLine3 = New HyDrawControls.GroupLine()
        Me.Panelcriteria = New System.Windows.Forms.Panel()
        Me.PanelTextBoxRight = New System.Windows.Forms.Panel()
        Me.TextParameter3 = New System.Windows.Forms.ComboBox()
        Me.TextParameter2 = New System.Windows.Forms.ComboBox()
        Me.TextParameter1 = New System.Windows.Forms.ComboBox()
        Me.PanelCondition = New System.Windows.Forms.Panel()
        Me.combDesignProp3Cond = New System.Windows.Forms.ComboBox()
        Me.combDesignProp2Cond = New System.Windows.Forms.ComboBox()
        Me.combDesignProp1Cond = New System.Windows.Forms.ComboBox()
        Me.PanelButtonRight = New System.Windows.Forms.Panel()
        Me.ButtonParameter1 = New System.Windows.Forms.Button()
        Me.ButtonParameter3 = New System.Windows.Forms.Button()
        Me.ButtonParameter2 = New System.Windows.Forms.Button()
        Me.PanelLblLeft = New System.Windows.Forms.Panel()
        Me.LblParameter1 = New System.Windows.Forms.Label()
        Me.LblParameter3 = New System.Windows.Forms.Label()
        Me.LblParameter2 = New System.Windows.Forms.Label()
        Me.lblManufacturer = New System.Windows.Forms.Label()
        Me.CombManufacturer = New System.Windows.Forms.ComboBox()
        Me.txtModelCode = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RbtnAccessories = New System.Windows.Forms.RadioButton()
        Me.RBtnComponents = New System.Windows.Forms.RadioButton()
        Me.Panelcriteria.SuspendLayout()
        Me.PanelTextBoxRight.SuspendLayout()
        Me.PanelCondition.SuspendLayout()
        Me.PanelButtonRight.SuspendLayout()
        Me.PanelLblLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'LVComp
        '
        Me.LVComp.AccessibleName = "LVComp"
        Me.LVComp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LVComp.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ModelCode, Me.Manufacturer, Me.Description})
        Me.LVComp.FullRowSelect = True
        Me.LVComp.GridLines = True
        Me.LVComp.Location = New System.Drawing.Point(10, 272)
        Me.LVComp.Name = "LVComp"
        Me.LVComp.Size = New System.Drawing.Size(467, 160)
        Me.LVComp.TabIndex = 1
        Me.LVComp.UseCompatibleStateImageBehavior = False
        Me.LVComp.View = System.Windows.Forms.View.Details
        '
        'ModelCode
        '
        Me.ModelCode.Text = "Model Code"
        Me.ModelCode.Width = 134
        '
        'Manufacturer
        '
        Me.Manufacturer.Text = "Manufacturer"
        Me.Manufacturer.Width = 139
        '
        'Description
        '
        Me.Description.Text = "Description"
        Me.Description.Width = 200
        '
        'LVSelComp
        '
        Me.LVSelComp.AccessibleName = "LVSelComp"
        Me.LVSelComp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LVSelComp.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.Quantity})
        Me.LVSelComp.FullRowSelect = True
        Me.LVSelComp.GridLines = True
        Me.LVSelComp.Location = New System.Drawing.Point(10, 470)
        Me.LVSelComp.Name = "LVSelComp"
        Me.LVSelComp.Size = New System.Drawing.Size(467, 111)
        Me.LVSelComp.TabIndex = 1
        Me.LVSelComp.UseCompatibleStateImageBehavior = False
        Me.LVSelComp.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Model Code"
        Me.ColumnHeader4.Width = 123
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Manufacturer"
        Me.ColumnHeader5.Width = 116
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Description"
        Me.ColumnHeader6.Width = 150
        '
        'Quantity
        '
        Me.Quantity.Text = "Quantity"
        Me.Quantity.Width = 70
        '
        'Label1
        '
        Me.Label1.AccessibleName = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Component type "
        '
        'Label2
        '
        Me.Label2.AccessibleName = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 256)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Available accessories"
        '
        'ButSave
        '
        Me.ButSave.AccessibleName = "ButSave"
        Me.ButSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButSave.Enabled = False
        Me.ButSave.Location = New System.Drawing.Point(177, 605)
        Me.ButSave.Name = "ButSave"
        Me.ButSave.Size = New System.Drawing.Size(75, 25)
        Me.ButSave.TabIndex = 1
        Me.ButSave.Text = "OK"
        Me.ButSave.UseVisualStyleBackColor = True
        '
        'ButRemove
        '
        Me.ButRemove.AccessibleName = "ButRemove"
        Me.ButRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButRemove.Enabled = False
        Me.ButRemove.Location = New System.Drawing.Point(404, 586)
        Me.ButRemove.Name = "ButRemove"
        Me.ButRemove.Size = New System.Drawing.Size(75, 25)
        Me.ButRemove.TabIndex = 4
        Me.ButRemove.Text = "Remove"
        Me.ButRemove.UseVisualStyleBackColor = True
        '
        'ButCancel
        '
        Me.ButCancel.AccessibleName = "ButCancel"
        Me.ButCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButCancel.Location = New System.Drawing.Point(258, 605)
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.Size = New System.Drawing.Size(75, 25)
        Me.ButCancel.TabIndex = 0
        Me.ButCancel.Text = "Cancel"
        Me.ButCancel.UseVisualStyleBackColor = True
        '
        'ButAdd
        '
        Me.ButAdd.AccessibleName = "ButAdd"
        Me.ButAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButAdd.Enabled = False
        Me.ButAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButAdd.Location = New System.Drawing.Point(402, 435)
        Me.ButAdd.Name = "ButAdd"
        Me.ButAdd.Size = New System.Drawing.Size(75, 25)
        Me.ButAdd.TabIndex = 3
        Me.ButAdd.Text = "Add"
        Me.ButAdd.UseVisualStyleBackColor = True
        '
        'ComboCompType
        '
        Me.ComboCompType.AccessibleName = "ComboCompType"
        Me.ComboCompType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCompType.FormattingEnabled = True
        Me.ComboCompType.Location = New System.Drawing.Point(10, 54)
        Me.ComboCompType.Name = "ComboCompType"
        Me.ComboCompType.Size = New System.Drawing.Size(467, 21)
        Me.ComboCompType.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AccessibleName = "Label4"
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 453)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Selected accessories"
        '
        'ButtSearch
        '
        Me.ButtSearch.AccessibleName = "ButtSearch"
        Me.ButtSearch.Location = New System.Drawing.Point(403, 234)
        Me.ButtSearch.Name = "ButtSearch"
        Me.ButtSearch.Size = New System.Drawing.Size(75, 25)
        Me.ButtSearch.TabIndex = 17
        Me.ButtSearch.Text = "Search"
        Me.ButtSearch.UseVisualStyleBackColor = True
        '
        'GroupLine3
        '
        Me.GroupLine3.AccessibleName = "GroupLine3"
        Me.GroupLine3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupLine3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupLine3.Caption = "Define more criteria"
        Me.GroupLine3.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine3.Location = New System.Drawing.Point(10, 126)
        Me.GroupLine3.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine3.Name = "GroupLine3"
        Me.GroupLine3.Size = New System.Drawing.Size(469, 17)
        Me.GroupLine3.TabIndex = 137
        Me.GroupLine3.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'Panelcriteria
        '
        Me.Panelcriteria.AccessibleName = "Panelcriteria"
        Me.Panelcriteria.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panelcriteria.Controls.Add(Me.PanelTextBoxRight)
        Me.Panelcriteria.Controls.Add(Me.PanelCondition)
        Me.Panelcriteria.Controls.Add(Me.PanelButtonRight)
        Me.Panelcriteria.Controls.Add(Me.PanelLblLeft)
        Me.Panelcriteria.Location = New System.Drawing.Point(12, 149)
        Me.Panelcriteria.Name = "Panelcriteria"
        Me.Panelcriteria.Size = New System.Drawing.Size(465, 83)
        Me.Panelcriteria.TabIndex = 138
        '
        'PanelTextBoxRight
        '
        Me.PanelTextBoxRight.AccessibleName = "PanelTextBoxRight"
        Me.PanelTextBoxRight.Controls.Add(Me.TextParameter3)
        Me.PanelTextBoxRight.Controls.Add(Me.TextParameter2)
        Me.PanelTextBoxRight.Controls.Add(Me.TextParameter1)
        Me.PanelTextBoxRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTextBoxRight.Location = New System.Drawing.Point(251, 0)
        Me.PanelTextBoxRight.Name = "PanelTextBoxRight"
        Me.PanelTextBoxRight.Size = New System.Drawing.Size(214, 83)
        Me.PanelTextBoxRight.TabIndex = 2
        '
        'TextParameter3
        '
        Me.TextParameter3.AccessibleName = "TextParameter3"
        Me.TextParameter3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.TextParameter3.Location = New System.Drawing.Point(4, 54)
        Me.TextParameter3.Name = "TextParameter3"
        Me.TextParameter3.Size = New System.Drawing.Size(206, 22)
        Me.TextParameter3.TabIndex = 2
        '
        'TextParameter2
        '
        Me.TextParameter2.AccessibleName = "TextParameter2"
        Me.TextParameter2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.TextParameter2.Location = New System.Drawing.Point(4, 28)
        Me.TextParameter2.Name = "TextParameter2"
        Me.TextParameter2.Size = New System.Drawing.Size(206, 22)
        Me.TextParameter2.TabIndex = 1
        '
        'TextParameter1
        '
        Me.TextParameter1.AccessibleName = "TextParameter1"
        Me.TextParameter1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.TextParameter1.Location = New System.Drawing.Point(4, 2)
        Me.TextParameter1.Name = "TextParameter1"
        Me.TextParameter1.Size = New System.Drawing.Size(206, 22)
        Me.TextParameter1.TabIndex = 0
        '
        'PanelCondition
        '
        Me.PanelCondition.AccessibleName = "PanelCondition"
        Me.PanelCondition.Controls.Add(Me.combDesignProp3Cond)
        Me.PanelCondition.Controls.Add(Me.combDesignProp2Cond)
        Me.PanelCondition.Controls.Add(Me.combDesignProp1Cond)
        Me.PanelCondition.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelCondition.Location = New System.Drawing.Point(199, 0)
        Me.PanelCondition.Name = "PanelCondition"
        Me.PanelCondition.Size = New System.Drawing.Size(52, 83)
        Me.PanelCondition.TabIndex = 3
        '
        'combDesignProp3Cond
        '
        Me.combDesignProp3Cond.AccessibleName = "combDesignProp3Cond"
        Me.combDesignProp3Cond.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combDesignProp3Cond.FormattingEnabled = True
        Me.combDesignProp3Cond.Items.AddRange(New Object() {"  =", " >=", " <="})
        Me.combDesignProp3Cond.Location = New System.Drawing.Point(4, 52)
        Me.combDesignProp3Cond.Name = "combDesignProp3Cond"
        Me.combDesignProp3Cond.Size = New System.Drawing.Size(43, 21)
        Me.combDesignProp3Cond.TabIndex = 14
        '
        'combDesignProp2Cond
        '
        Me.combDesignProp2Cond.AccessibleName = "combDesignProp2Cond"
        Me.combDesignProp2Cond.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combDesignProp2Cond.FormattingEnabled = True
        Me.combDesignProp2Cond.Items.AddRange(New Object() {"  =", " >=", " <="})
        Me.combDesignProp2Cond.Location = New System.Drawing.Point(4, 28)
        Me.combDesignProp2Cond.Name = "combDesignProp2Cond"
        Me.combDesignProp2Cond.Size = New System.Drawing.Size(43, 21)
        Me.combDesignProp2Cond.TabIndex = 13
        '
        'combDesignProp1Cond
        '
        Me.combDesignProp1Cond.AccessibleName = "combDesignProp1Cond"
        Me.combDesignProp1Cond.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combDesignProp1Cond.FormattingEnabled = True
        Me.combDesignProp1Cond.Items.AddRange(New Object() {"  =", " >=", " <="})
        Me.combDesignProp1Cond.Location = New System.Drawing.Point(4, 5)
        Me.combDesignProp1Cond.Name = "combDesignProp1Cond"
        Me.combDesignProp1Cond.Size = New System.Drawing.Size(43, 21)
        Me.combDesignProp1Cond.TabIndex = 12
        '
        'PanelButtonRight
        '
        Me.PanelButtonRight.AccessibleName = "PanelButtonRight"
        Me.PanelButtonRight.Controls.Add(Me.ButtonParameter1)
        Me.PanelButtonRight.Controls.Add(Me.ButtonParameter3)
        Me.PanelButtonRight.Controls.Add(Me.ButtonParameter2)
        Me.PanelButtonRight.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelButtonRight.Location = New System.Drawing.Point(165, 0)
        Me.PanelButtonRight.Name = "PanelButtonRight"
        Me.PanelButtonRight.Size = New System.Drawing.Size(34, 83)
        Me.PanelButtonRight.TabIndex = 1
        '
        'ButtonParameter1
        '
        Me.ButtonParameter1.AccessibleName = "ButtonParameter1"
        Me.ButtonParameter1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonParameter1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonParameter1.Location = New System.Drawing.Point(4, 5)
        Me.ButtonParameter1.Name = "ButtonParameter1"
        Me.ButtonParameter1.Size = New System.Drawing.Size(27, 20)
        Me.ButtonParameter1.TabIndex = 14
        Me.ButtonParameter1.Text = "..."
        Me.ButtonParameter1.UseVisualStyleBackColor = True
        '
        'ButtonParameter3
        '
        Me.ButtonParameter3.AccessibleName = "ButtonParameter3"
        Me.ButtonParameter3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonParameter3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonParameter3.Location = New System.Drawing.Point(4, 52)
        Me.ButtonParameter3.Name = "ButtonParameter3"
        Me.ButtonParameter3.Size = New System.Drawing.Size(27, 20)
        Me.ButtonParameter3.TabIndex = 14
        Me.ButtonParameter3.Text = "..."
        Me.ButtonParameter3.UseVisualStyleBackColor = True
        '
        'ButtonParameter2
        '
        Me.ButtonParameter2.AccessibleName = "ButtonParameter2"
        Me.ButtonParameter2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonParameter2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonParameter2.Location = New System.Drawing.Point(4, 28)
        Me.ButtonParameter2.Name = "ButtonParameter2"
        Me.ButtonParameter2.Size = New System.Drawing.Size(27, 20)
        Me.ButtonParameter2.TabIndex = 14
        Me.ButtonParameter2.Text = "..."
        Me.ButtonParameter2.UseVisualStyleBackColor = True
        '
        'PanelLblLeft
        '
        Me.PanelLblLeft.AccessibleName = "PanelLblLeft"
        Me.PanelLblLeft.AutoSize = True
        Me.PanelLblLeft.Controls.Add(Me.LblParameter1)
        Me.PanelLblLeft.Controls.Add(Me.LblParameter3)
        Me.PanelLblLeft.Controls.Add(Me.LblParameter2)
        Me.PanelLblLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelLblLeft.Location = New System.Drawing.Point(0, 0)
        Me.PanelLblLeft.MinimumSize = New System.Drawing.Size(165, 0)
        Me.PanelLblLeft.Name = "PanelLblLeft"
        Me.PanelLblLeft.Size = New System.Drawing.Size(165, 83)
        Me.PanelLblLeft.TabIndex = 0
        '
        'LblParameter1
        '
        Me.LblParameter1.AccessibleName = "LblParameter1"
        Me.LblParameter1.AutoEllipsis = True
        Me.LblParameter1.BackColor = System.Drawing.SystemColors.Control
        Me.LblParameter1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblParameter1.Location = New System.Drawing.Point(10, 6)
        Me.LblParameter1.Name = "LblParameter1"
        Me.LblParameter1.Size = New System.Drawing.Size(150, 13)
        Me.LblParameter1.TabIndex = 13
        Me.LblParameter1.Text = "None"
        '
        'LblParameter3
        '
        Me.LblParameter3.AccessibleName = "LblParameter3"
        Me.LblParameter3.AutoEllipsis = True
        Me.LblParameter3.BackColor = System.Drawing.SystemColors.Control
        Me.LblParameter3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblParameter3.Location = New System.Drawing.Point(10, 56)
        Me.LblParameter3.Name = "LblParameter3"
        Me.LblParameter3.Size = New System.Drawing.Size(150, 13)
        Me.LblParameter3.TabIndex = 13
        Me.LblParameter3.Text = "None"
        '
        'LblParameter2
        '
        Me.LblParameter2.AccessibleName = "LblParameter2"
        Me.LblParameter2.AutoEllipsis = True
        Me.LblParameter2.BackColor = System.Drawing.SystemColors.Control
        Me.LblParameter2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblParameter2.Location = New System.Drawing.Point(10, 31)
        Me.LblParameter2.Name = "LblParameter2"
        Me.LblParameter2.Size = New System.Drawing.Size(150, 13)
        Me.LblParameter2.TabIndex = 13
        Me.LblParameter2.Text = "None"
        '
        'lblManufacturer
        '
        Me.lblManufacturer.AccessibleName = "lblManufacturer"
        Me.lblManufacturer.AutoSize = True
        Me.lblManufacturer.BackColor = System.Drawing.SystemColors.Control
        Me.lblManufacturer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblManufacturer.Location = New System.Drawing.Point(227, 83)
        Me.lblManufacturer.Name = "lblManufacturer"
        Me.lblManufacturer.Size = New System.Drawing.Size(70, 13)
        Me.lblManufacturer.TabIndex = 144
        Me.lblManufacturer.Text = "Manufacturer"
        '
        'CombManufacturer
        '
        Me.CombManufacturer.AccessibleName = "CombManufacturer"
        Me.CombManufacturer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CombManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CombManufacturer.FormattingEnabled = True
        Me.CombManufacturer.Location = New System.Drawing.Point(227, 101)
        Me.CombManufacturer.Name = "CombManufacturer"
        Me.CombManufacturer.Size = New System.Drawing.Size(250, 21)
        Me.CombManufacturer.TabIndex = 143
        '
        'txtModelCode
        '
        Me.txtModelCode.AccessibleName = "txtModelCode"
        Me.txtModelCode.Location = New System.Drawing.Point(10, 102)
        Me.txtModelCode.Name = "txtModelCode"
        Me.txtModelCode.Size = New System.Drawing.Size(185, 20)
        Me.txtModelCode.TabIndex = 142
        '
        'Label3
        '
        Me.Label3.AccessibleName = "Label3"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 141
        Me.Label3.Text = "Model code"
        '
        'RbtnAccessories
        '
        Me.RbtnAccessories.AccessibleName = "RbtnAccessories"
        Me.RbtnAccessories.AutoSize = True
        Me.RbtnAccessories.Location = New System.Drawing.Point(10, 11)
        Me.RbtnAccessories.Name = "RbtnAccessories"
        Me.RbtnAccessories.Size = New System.Drawing.Size(82, 17)
        Me.RbtnAccessories.TabIndex = 145
        Me.RbtnAccessories.TabStop = True
        Me.RbtnAccessories.Text = "Accessories"
        Me.RbtnAccessories.UseVisualStyleBackColor = True
        '
        'RBtnComponents
        '
        Me.RBtnComponents.AccessibleName = "RBtnComponents"
        Me.RBtnComponents.AutoSize = True
        Me.RBtnComponents.Location = New System.Drawing.Point(227, 11)
        Me.RBtnComponents.Name = "RBtnComponents"
        Me.RBtnComponents.Size = New System.Drawing.Size(84, 17)
        Me.RBtnComponents.TabIndex = 146
        Me.RBtnComponents.TabStop = True
        Me.RBtnComponents.Text = "Components"
        Me.RBtnComponents.UseVisualStyleBackColor = True
        '
        'FAccessory
        '
        Me.AcceptButton = Me.ButSave
        Me.AccessibleName = "FAccessory"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButCancel
        Me.ClientSize = New System.Drawing.Size(484, 637)
        Me.Controls.Add(Me.RBtnComponents)
        Me.Controls.Add(Me.RbtnAccessories)
        Me.Controls.Add(Me.lblManufacturer)
        Me.Controls.Add(Me.CombManufacturer)
        Me.Controls.Add(Me.txtModelCode)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Panelcriteria)
        Me.Controls.Add(Me.GroupLine3)
        Me.Controls.Add(Me.ButtSearch)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LVComp)
        Me.Controls.Add(Me.ButCancel)
        Me.Controls.Add(Me.ButRemove)
        Me.Controls.Add(Me.ButSave)
        Me.Controls.Add(Me.ComboCompType)
        Me.Controls.Add(Me.ButAdd)
        Me.Controls.Add(Me.LVSelComp)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FAccessory"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Select Accessories from Library"
        Me.Panelcriteria.ResumeLayout(False)
        Me.Panelcriteria.PerformLayout()
        Me.PanelTextBoxRight.ResumeLayout(False)
        Me.PanelCondition.ResumeLayout(False)
        Me.PanelButtonRight.ResumeLayout(False)
        Me.PanelLblLeft.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LVComp As System.Windows.Forms.ListView
    Friend WithEvents LVSelComp As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButSave As System.Windows.Forms.Button
    Friend WithEvents ButRemove As System.Windows.Forms.Button
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Friend WithEvents ButAdd As System.Windows.Forms.Button
    Friend WithEvents ModelCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents Manufacturer As System.Windows.Forms.ColumnHeader
    Friend WithEvents Description As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ComboCompType As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Quantity As System.Windows.Forms.ColumnHeader
    Friend WithEvents ButtSearch As System.Windows.Forms.Button
    Friend WithEvents GroupLine3 As HyDrawControls.GroupLine
    Friend WithEvents Panelcriteria As System.Windows.Forms.Panel
    Friend WithEvents PanelTextBoxRight As System.Windows.Forms.Panel
    Friend WithEvents TextParameter3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextParameter2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextParameter1 As System.Windows.Forms.ComboBox
    Friend WithEvents PanelButtonRight As System.Windows.Forms.Panel
    Friend WithEvents ButtonParameter1 As System.Windows.Forms.Button
    Friend WithEvents ButtonParameter3 As System.Windows.Forms.Button
    Friend WithEvents ButtonParameter2 As System.Windows.Forms.Button
    Friend WithEvents PanelLblLeft As System.Windows.Forms.Panel
    Friend WithEvents LblParameter1 As System.Windows.Forms.Label
    Friend WithEvents LblParameter3 As System.Windows.Forms.Label
    Friend WithEvents LblParameter2 As System.Windows.Forms.Label
    Friend WithEvents PanelCondition As System.Windows.Forms.Panel
    Friend WithEvents combDesignProp3Cond As System.Windows.Forms.ComboBox
    Friend WithEvents combDesignProp2Cond As System.Windows.Forms.ComboBox
    Friend WithEvents combDesignProp1Cond As System.Windows.Forms.ComboBox
    Friend WithEvents lblManufacturer As System.Windows.Forms.Label
    Friend WithEvents CombManufacturer As System.Windows.Forms.ComboBox
    Friend WithEvents txtModelCode As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RbtnAccessories As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnComponents As System.Windows.Forms.RadioButton
End Class
