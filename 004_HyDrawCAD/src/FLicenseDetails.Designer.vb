<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FLicenseDetails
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FLicenseDetails))
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.BtnLicenseAgreement = New System.Windows.Forms.Button
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.DGVBorrowedLicense = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label6 = New System.Windows.Forms.Label
        Me.DateTimePickerBorrow = New System.Windows.Forms.DateTimePicker
        Me.BtnBorrow = New System.Windows.Forms.Button
        Me.TxtHostName = New System.Windows.Forms.TextBox
        Me.LblSerName = New System.Windows.Forms.Label
        Me.GroupLine2 = New HyDrawControls.GroupLine
        Me.GroupLine5 = New HyDrawControls.GroupLine
        Me.TxtLicenseKey = New System.Windows.Forms.TextBox
        Me.TxtExpireDate = New System.Windows.Forms.TextBox
        Me.TxtProductVersion = New System.Windows.Forms.TextBox
        Me.TxtProductName = New System.Windows.Forms.TextBox
        Me.TxtLineType = New System.Windows.Forms.TextBox
        Me.TxtLicenseStatus = New System.Windows.Forms.TextBox
        Me.LblLicenseLey = New System.Windows.Forms.Label
        Me.LblExpirationDate = New System.Windows.Forms.Label
        Me.LblProductVersion = New System.Windows.Forms.Label
        Me.LblProductName = New System.Windows.Forms.Label
        Me.LblLicenseType = New System.Windows.Forms.Label
        Me.LblLicenseStatus = New System.Windows.Forms.Label
        Me.PanelLicenseDetails = New System.Windows.Forms.Panel
        Me.LabelAllRightsReseerved = New System.Windows.Forms.Label
        Me.BtnRenew = New System.Windows.Forms.Button
        Me.BtnActivate = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.LblCopyrightDt = New System.Windows.Forms.Label
        Me.PanelBorrow = New System.Windows.Forms.Panel
        Me.PanelBottom.SuspendLayout()
        CType(Me.DGVBorrowedLicense, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelLicenseDetails.SuspendLayout()
        Me.PanelBorrow.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBottom
        '
        Me.PanelBottom.AccessibleName = "PanelBottom"
        Me.PanelBottom.Controls.Add(Me.BtnLicenseAgreement)
        Me.PanelBottom.Controls.Add(Me.ButtonOk)
        Me.PanelBottom.Controls.Add(Me.ButtonCancel)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 337)
        Me.PanelBottom.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(621, 45)
        Me.PanelBottom.TabIndex = 6
        '
        'BtnLicenseAgreement
        '
        Me.BtnLicenseAgreement.AccessibleName = "BtnLicenseAgreement"
        Me.BtnLicenseAgreement.Location = New System.Drawing.Point(3, 10)
        Me.BtnLicenseAgreement.Name = "BtnLicenseAgreement"
        Me.BtnLicenseAgreement.Size = New System.Drawing.Size(158, 25)
        Me.BtnLicenseAgreement.TabIndex = 77
        Me.BtnLicenseAgreement.Text = "License Agreement"
        Me.BtnLicenseAgreement.UseVisualStyleBackColor = False
        '
        'ButtonOk
        '
        Me.ButtonOk.AccessibleName = "ButtonOk"
        Me.ButtonOk.Location = New System.Drawing.Point(235, 9)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(72, 25)
        Me.ButtonOk.TabIndex = 1
        Me.ButtonOk.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleName = "ButtonCancel"
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(313, 9)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(72, 25)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        '
        'DGVBorrowedLicense
        '
        Me.DGVBorrowedLicense.AccessibleName = "DGVBorrowedLicense"
        Me.DGVBorrowedLicense.AllowUserToAddRows = False
        Me.DGVBorrowedLicense.AllowUserToDeleteRows = False
        Me.DGVBorrowedLicense.AllowUserToResizeColumns = False
        Me.DGVBorrowedLicense.AllowUserToResizeRows = False
        Me.DGVBorrowedLicense.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DGVBorrowedLicense.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVBorrowedLicense.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.DGVBorrowedLicense.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGVBorrowedLicense.Location = New System.Drawing.Point(6, 33)
        Me.DGVBorrowedLicense.Margin = New System.Windows.Forms.Padding(2)
        Me.DGVBorrowedLicense.Name = "DGVBorrowedLicense"
        Me.DGVBorrowedLicense.RowHeadersVisible = False
        Me.DGVBorrowedLicense.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DGVBorrowedLicense.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVBorrowedLicense.Size = New System.Drawing.Size(397, 60)
        Me.DGVBorrowedLicense.TabIndex = 71
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "Product"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn2.HeaderText = "Expiration Date"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(-33, -28)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label6.Size = New System.Drawing.Size(62, 13)
        Me.Label6.TabIndex = 69
        Me.Label6.Text = "Borrow until"
        '
        'DateTimePickerBorrow
        '
        Me.DateTimePickerBorrow.AccessibleName = "DateTimePickerBorrow"
        Me.DateTimePickerBorrow.CustomFormat = "DD-MMM-YYYY"
        Me.DateTimePickerBorrow.Location = New System.Drawing.Point(5, 5)
        Me.DateTimePickerBorrow.Margin = New System.Windows.Forms.Padding(2)
        Me.DateTimePickerBorrow.MinDate = New Date(2013, 2, 25, 0, 0, 0, 0)
        Me.DateTimePickerBorrow.Name = "DateTimePickerBorrow"
        Me.DateTimePickerBorrow.Size = New System.Drawing.Size(234, 20)
        Me.DateTimePickerBorrow.TabIndex = 68
        Me.DateTimePickerBorrow.Value = New Date(2020, 12, 29, 12, 40, 39, 0)
        '
        'BtnBorrow
        '
        Me.BtnBorrow.AccessibleName = "BtnBorrow"
        Me.BtnBorrow.BackColor = System.Drawing.SystemColors.Control
        Me.BtnBorrow.Location = New System.Drawing.Point(300, 2)
        Me.BtnBorrow.Margin = New System.Windows.Forms.Padding(2)
        Me.BtnBorrow.Name = "BtnBorrow"
        Me.BtnBorrow.Size = New System.Drawing.Size(103, 23)
        Me.BtnBorrow.TabIndex = 67
        Me.BtnBorrow.Text = "Borrow"
        Me.BtnBorrow.UseVisualStyleBackColor = False
        '
        'TxtHostName
        '
        Me.TxtHostName.AccessibleDescription = ""
        Me.TxtHostName.AccessibleName = "TxtHostName"
        Me.TxtHostName.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TxtHostName.Enabled = False
        Me.TxtHostName.Location = New System.Drawing.Point(218, 182)
        Me.TxtHostName.Name = "TxtHostName"
        Me.TxtHostName.ReadOnly = True
        Me.TxtHostName.Size = New System.Drawing.Size(195, 20)
        Me.TxtHostName.TabIndex = 66
        '
        'LblSerName
        '
        Me.LblSerName.AccessibleName = "LblSerName"
        Me.LblSerName.AutoSize = True
        Me.LblSerName.BackColor = System.Drawing.SystemColors.Window
        Me.LblSerName.Location = New System.Drawing.Point(215, 165)
        Me.LblSerName.Name = "LblSerName"
        Me.LblSerName.Size = New System.Drawing.Size(67, 13)
        Me.LblSerName.TabIndex = 65
        Me.LblSerName.Text = "Server name"
        Me.LblSerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupLine2
        '
        Me.GroupLine2.AccessibleName = "GroupLine2"
        Me.GroupLine2.Caption = "License Borrow"
        Me.GroupLine2.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine2.Location = New System.Drawing.Point(213, 211)
        Me.GroupLine2.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine2.Name = "GroupLine2"
        Me.GroupLine2.Size = New System.Drawing.Size(403, 16)
        Me.GroupLine2.TabIndex = 63
        Me.GroupLine2.TextColor = System.Drawing.Color.Blue
        '
        'GroupLine5
        '
        Me.GroupLine5.AccessibleName = "GroupLine5"
        Me.GroupLine5.Caption = "License Information"
        Me.GroupLine5.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine5.Location = New System.Drawing.Point(216, 13)
        Me.GroupLine5.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine5.Name = "GroupLine5"
        Me.GroupLine5.Size = New System.Drawing.Size(400, 16)
        Me.GroupLine5.TabIndex = 64
        Me.GroupLine5.TextColor = System.Drawing.Color.Blue
        '
        'TxtLicenseKey
        '
        Me.TxtLicenseKey.AccessibleName = "TxtLicenseKey"
        Me.TxtLicenseKey.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TxtLicenseKey.Enabled = False
        Me.TxtLicenseKey.Location = New System.Drawing.Point(423, 100)
        Me.TxtLicenseKey.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtLicenseKey.Name = "TxtLicenseKey"
        Me.TxtLicenseKey.ReadOnly = True
        Me.TxtLicenseKey.Size = New System.Drawing.Size(193, 20)
        Me.TxtLicenseKey.TabIndex = 60
        '
        'TxtExpireDate
        '
        Me.TxtExpireDate.AccessibleName = "TxtExpireDate"
        Me.TxtExpireDate.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TxtExpireDate.Enabled = False
        Me.TxtExpireDate.Location = New System.Drawing.Point(423, 141)
        Me.TxtExpireDate.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtExpireDate.Name = "TxtExpireDate"
        Me.TxtExpireDate.ReadOnly = True
        Me.TxtExpireDate.Size = New System.Drawing.Size(193, 20)
        Me.TxtExpireDate.TabIndex = 62
        '
        'TxtProductVersion
        '
        Me.TxtProductVersion.AccessibleName = "TxtProductVersion"
        Me.TxtProductVersion.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TxtProductVersion.Enabled = False
        Me.TxtProductVersion.Location = New System.Drawing.Point(423, 57)
        Me.TxtProductVersion.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtProductVersion.Name = "TxtProductVersion"
        Me.TxtProductVersion.ReadOnly = True
        Me.TxtProductVersion.Size = New System.Drawing.Size(193, 20)
        Me.TxtProductVersion.TabIndex = 61
        '
        'TxtProductName
        '
        Me.TxtProductName.AccessibleDescription = ""
        Me.TxtProductName.AccessibleName = "TxtProductName"
        Me.TxtProductName.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TxtProductName.Enabled = False
        Me.TxtProductName.Location = New System.Drawing.Point(218, 57)
        Me.TxtProductName.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtProductName.Name = "TxtProductName"
        Me.TxtProductName.ReadOnly = True
        Me.TxtProductName.Size = New System.Drawing.Size(193, 20)
        Me.TxtProductName.TabIndex = 59
        '
        'TxtLineType
        '
        Me.TxtLineType.AccessibleName = "TxtLineType"
        Me.TxtLineType.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TxtLineType.Enabled = False
        Me.TxtLineType.Location = New System.Drawing.Point(218, 100)
        Me.TxtLineType.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtLineType.Name = "TxtLineType"
        Me.TxtLineType.ReadOnly = True
        Me.TxtLineType.Size = New System.Drawing.Size(193, 20)
        Me.TxtLineType.TabIndex = 54
        '
        'TxtLicenseStatus
        '
        Me.TxtLicenseStatus.AccessibleName = "TxtLicenseStatus"
        Me.TxtLicenseStatus.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TxtLicenseStatus.Enabled = False
        Me.TxtLicenseStatus.Location = New System.Drawing.Point(218, 141)
        Me.TxtLicenseStatus.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtLicenseStatus.Name = "TxtLicenseStatus"
        Me.TxtLicenseStatus.ReadOnly = True
        Me.TxtLicenseStatus.Size = New System.Drawing.Size(193, 20)
        Me.TxtLicenseStatus.TabIndex = 52
        '
        'LblLicenseLey
        '
        Me.LblLicenseLey.AccessibleName = "LblLicenseLey"
        Me.LblLicenseLey.AutoSize = True
        Me.LblLicenseLey.BackColor = System.Drawing.SystemColors.Window
        Me.LblLicenseLey.Location = New System.Drawing.Point(421, 83)
        Me.LblLicenseLey.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LblLicenseLey.Name = "LblLicenseLey"
        Me.LblLicenseLey.Size = New System.Drawing.Size(67, 13)
        Me.LblLicenseLey.TabIndex = 58
        Me.LblLicenseLey.Text = "License key "
        Me.LblLicenseLey.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblExpirationDate
        '
        Me.LblExpirationDate.AccessibleName = "LblExpirationDate"
        Me.LblExpirationDate.AutoSize = True
        Me.LblExpirationDate.BackColor = System.Drawing.SystemColors.Window
        Me.LblExpirationDate.Location = New System.Drawing.Point(420, 124)
        Me.LblExpirationDate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LblExpirationDate.Name = "LblExpirationDate"
        Me.LblExpirationDate.Size = New System.Drawing.Size(80, 13)
        Me.LblExpirationDate.TabIndex = 57
        Me.LblExpirationDate.Text = "Expiration date "
        Me.LblExpirationDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblProductVersion
        '
        Me.LblProductVersion.AccessibleName = "LblProductVersion"
        Me.LblProductVersion.AutoSize = True
        Me.LblProductVersion.BackColor = System.Drawing.SystemColors.Window
        Me.LblProductVersion.Location = New System.Drawing.Point(420, 40)
        Me.LblProductVersion.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LblProductVersion.Name = "LblProductVersion"
        Me.LblProductVersion.Size = New System.Drawing.Size(70, 13)
        Me.LblProductVersion.TabIndex = 56
        Me.LblProductVersion.Text = "Build Number"
        Me.LblProductVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblProductName
        '
        Me.LblProductName.AccessibleName = "LblProductName"
        Me.LblProductName.AutoSize = True
        Me.LblProductName.BackColor = System.Drawing.SystemColors.Window
        Me.LblProductName.Location = New System.Drawing.Point(215, 40)
        Me.LblProductName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LblProductName.Name = "LblProductName"
        Me.LblProductName.Size = New System.Drawing.Size(76, 13)
        Me.LblProductName.TabIndex = 55
        Me.LblProductName.Text = "Product name "
        Me.LblProductName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblLicenseType
        '
        Me.LblLicenseType.AccessibleName = "LblLicenseType"
        Me.LblLicenseType.AutoSize = True
        Me.LblLicenseType.BackColor = System.Drawing.SystemColors.Window
        Me.LblLicenseType.Location = New System.Drawing.Point(216, 83)
        Me.LblLicenseType.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LblLicenseType.Name = "LblLicenseType"
        Me.LblLicenseType.Size = New System.Drawing.Size(70, 13)
        Me.LblLicenseType.TabIndex = 53
        Me.LblLicenseType.Text = "License type "
        Me.LblLicenseType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblLicenseStatus
        '
        Me.LblLicenseStatus.AccessibleName = "LblLicenseStatus"
        Me.LblLicenseStatus.AutoSize = True
        Me.LblLicenseStatus.BackColor = System.Drawing.SystemColors.Window
        Me.LblLicenseStatus.Location = New System.Drawing.Point(215, 124)
        Me.LblLicenseStatus.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LblLicenseStatus.Name = "LblLicenseStatus"
        Me.LblLicenseStatus.Size = New System.Drawing.Size(78, 13)
        Me.LblLicenseStatus.TabIndex = 51
        Me.LblLicenseStatus.Text = "License status "
        Me.LblLicenseStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelLicenseDetails
        '
        Me.PanelLicenseDetails.AccessibleName = "PanelLicenseDetails"
        Me.PanelLicenseDetails.BackgroundImage = CType(resources.GetObject("PanelLicenseDetails.BackgroundImage"), System.Drawing.Image)
        Me.PanelLicenseDetails.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PanelLicenseDetails.Controls.Add(Me.LabelAllRightsReseerved)
        Me.PanelLicenseDetails.Controls.Add(Me.BtnRenew)
        Me.PanelLicenseDetails.Controls.Add(Me.BtnActivate)
        Me.PanelLicenseDetails.Controls.Add(Me.Label2)
        Me.PanelLicenseDetails.Controls.Add(Me.LblCopyrightDt)
        Me.PanelLicenseDetails.Controls.Add(Me.PanelBorrow)
        Me.PanelLicenseDetails.Controls.Add(Me.GroupLine5)
        Me.PanelLicenseDetails.Controls.Add(Me.LblLicenseStatus)
        Me.PanelLicenseDetails.Controls.Add(Me.LblLicenseType)
        Me.PanelLicenseDetails.Controls.Add(Me.LblProductName)
        Me.PanelLicenseDetails.Controls.Add(Me.LblProductVersion)
        Me.PanelLicenseDetails.Controls.Add(Me.TxtHostName)
        Me.PanelLicenseDetails.Controls.Add(Me.LblExpirationDate)
        Me.PanelLicenseDetails.Controls.Add(Me.LblSerName)
        Me.PanelLicenseDetails.Controls.Add(Me.LblLicenseLey)
        Me.PanelLicenseDetails.Controls.Add(Me.GroupLine2)
        Me.PanelLicenseDetails.Controls.Add(Me.TxtLicenseStatus)
        Me.PanelLicenseDetails.Controls.Add(Me.TxtLineType)
        Me.PanelLicenseDetails.Controls.Add(Me.TxtLicenseKey)
        Me.PanelLicenseDetails.Controls.Add(Me.TxtProductName)
        Me.PanelLicenseDetails.Controls.Add(Me.TxtExpireDate)
        Me.PanelLicenseDetails.Controls.Add(Me.TxtProductVersion)
        Me.PanelLicenseDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelLicenseDetails.Location = New System.Drawing.Point(0, 0)
        Me.PanelLicenseDetails.Name = "PanelLicenseDetails"
        Me.PanelLicenseDetails.Size = New System.Drawing.Size(621, 337)
        Me.PanelLicenseDetails.TabIndex = 72
        '
        'LabelAllRightsReseerved
        '
        Me.LabelAllRightsReseerved.AccessibleName = "LabelAllRightsReseerved"
        Me.LabelAllRightsReseerved.AutoSize = True
        Me.LabelAllRightsReseerved.Location = New System.Drawing.Point(107, 124)
        Me.LabelAllRightsReseerved.Name = "LabelAllRightsReseerved"
        Me.LabelAllRightsReseerved.Size = New System.Drawing.Size(96, 13)
        Me.LabelAllRightsReseerved.TabIndex = 76
        Me.LabelAllRightsReseerved.Text = " All rights reserved."
        '
        'BtnRenew
        '
        Me.BtnRenew.AccessibleName = "BtnActivate"
        Me.BtnRenew.Enabled = False
        Me.BtnRenew.Location = New System.Drawing.Point(424, 179)
        Me.BtnRenew.Margin = New System.Windows.Forms.Padding(2)
        Me.BtnRenew.Name = "BtnRenew"
        Me.BtnRenew.Size = New System.Drawing.Size(72, 23)
        Me.BtnRenew.TabIndex = 73
        Me.BtnRenew.Text = "Renew"
        Me.BtnRenew.UseVisualStyleBackColor = True
        '
        'BtnActivate
        '
        Me.BtnActivate.AccessibleName = "BtnActivate"
        Me.BtnActivate.Enabled = False
        Me.BtnActivate.Location = New System.Drawing.Point(544, 179)
        Me.BtnActivate.Margin = New System.Windows.Forms.Padding(2)
        Me.BtnActivate.Name = "BtnActivate"
        Me.BtnActivate.Size = New System.Drawing.Size(72, 23)
        Me.BtnActivate.TabIndex = 73
        Me.BtnActivate.Text = "Transfer"
        Me.BtnActivate.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AccessibleName = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Location = New System.Drawing.Point(23, 124)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 74
        Me.Label2.Text = "2021 Example Corp." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'LblCopyrightDt
        '
        Me.LblCopyrightDt.AutoSize = True
        Me.LblCopyrightDt.BackColor = System.Drawing.SystemColors.Window
        Me.LblCopyrightDt.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCopyrightDt.Location = New System.Drawing.Point(8, 122)
        Me.LblCopyrightDt.Name = "LblCopyrightDt"
        Me.LblCopyrightDt.Size = New System.Drawing.Size(19, 16)
        Me.LblCopyrightDt.TabIndex = 75
        Me.LblCopyrightDt.Text = " ©"
        '
        'PanelBorrow
        '
        Me.PanelBorrow.AccessibleName = "PanelBorrow"
        Me.PanelBorrow.Controls.Add(Me.DGVBorrowedLicense)
        Me.PanelBorrow.Controls.Add(Me.BtnBorrow)
        Me.PanelBorrow.Controls.Add(Me.DateTimePickerBorrow)
        Me.PanelBorrow.Controls.Add(Me.Label6)
        Me.PanelBorrow.Location = New System.Drawing.Point(213, 236)
        Me.PanelBorrow.Name = "PanelBorrow"
        Me.PanelBorrow.Size = New System.Drawing.Size(405, 95)
        Me.PanelBorrow.TabIndex = 73
        '
        'FLicenseDetails
        '
        Me.AccessibleName = "FLicenseDetails"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(621, 382)
        Me.Controls.Add(Me.PanelLicenseDetails)
        Me.Controls.Add(Me.PanelBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FLicenseDetails"
        Me.Text = "HyDraw CAD 2021 License Details"
        Me.PanelBottom.ResumeLayout(False)
        CType(Me.DGVBorrowedLicense, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelLicenseDetails.ResumeLayout(False)
        Me.PanelLicenseDetails.PerformLayout()
        Me.PanelBorrow.ResumeLayout(False)
        Me.PanelBorrow.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents DGVBorrowedLicense As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DateTimePickerBorrow As System.Windows.Forms.DateTimePicker
    Friend WithEvents BtnBorrow As System.Windows.Forms.Button
    Friend WithEvents TxtHostName As System.Windows.Forms.TextBox
    Friend WithEvents LblSerName As System.Windows.Forms.Label
    Friend WithEvents GroupLine2 As HyDrawControls.GroupLine
    Friend WithEvents GroupLine5 As HyDrawControls.GroupLine
    Friend WithEvents TxtLicenseKey As System.Windows.Forms.TextBox
    Friend WithEvents TxtExpireDate As System.Windows.Forms.TextBox
    Friend WithEvents TxtProductVersion As System.Windows.Forms.TextBox
    Friend WithEvents TxtProductName As System.Windows.Forms.TextBox
    Friend WithEvents TxtLineType As System.Windows.Forms.TextBox
    Friend WithEvents TxtLicenseStatus As System.Windows.Forms.TextBox
    Friend WithEvents LblLicenseLey As System.Windows.Forms.Label
    Friend WithEvents LblExpirationDate As System.Windows.Forms.Label
    Friend WithEvents LblProductVersion As System.Windows.Forms.Label
    Friend WithEvents LblProductName As System.Windows.Forms.Label
    Friend WithEvents LblLicenseType As System.Windows.Forms.Label
    Friend WithEvents LblLicenseStatus As System.Windows.Forms.Label
    Friend WithEvents PanelLicenseDetails As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LblCopyrightDt As System.Windows.Forms.Label
    Friend WithEvents PanelBorrow As System.Windows.Forms.Panel
    Friend WithEvents BtnActivate As System.Windows.Forms.Button
    Friend WithEvents LabelAllRightsReseerved As System.Windows.Forms.Label
    Friend WithEvents BtnLicenseAgreement As System.Windows.Forms.Button
    Friend WithEvents BtnRenew As System.Windows.Forms.Button
End Class
