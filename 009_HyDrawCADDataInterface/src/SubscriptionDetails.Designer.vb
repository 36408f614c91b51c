Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SubscriptionDetails
    Inherits System.Windows.Forms.Form

    'Form overrides Dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.butContact = New System.Windows.Forms.Button()
        Me.butClose = New System.Windows.Forms.Button()
        Me.lblStartDate = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblExpiryDate = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblhyDrawSerialNumber = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblHyDrawVersion = New System.Windows.Forms.Label()
        Me.GroupLine4 = New HyDrawControls.GroupLine()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AccessibleName = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Start Date : "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'butContact
        '
        Me.butContact.AccessibleName = "butContact"
        Me.butContact.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.butContact.Location = New System.Drawing.Point(121, 165)
        Me.butContact.Name = "butContact"
        Me.butContact.Size = New System.Drawing.Size(75, 25)
        Me.butContact.TabIndex = 1
        Me.butContact.Text = "Contact..."
        Me.butContact.UseVisualStyleBackColor = True
        '
        'butClose
        '
        Me.butClose.AccessibleName = "butClose"
        Me.butClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.butClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butClose.Location = New System.Drawing.Point(202, 165)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 25)
        Me.butClose.TabIndex = 1
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'lblStartDate
        '
        Me.lblStartDate.AccessibleName = "lblStartDate"
        Me.lblStartDate.AutoSize = True
        Me.lblStartDate.Location = New System.Drawing.Point(182, 32)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(64, 13)
        Me.lblStartDate.TabIndex = 0
        Me.lblStartDate.Text = "Start Date : "
        Me.lblStartDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AccessibleName = "Label3"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Expiry Date: "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblExpiryDate
        '
        Me.lblExpiryDate.AccessibleName = "lblExpiryDate"
        Me.lblExpiryDate.AutoSize = True
        Me.lblExpiryDate.Location = New System.Drawing.Point(182, 61)
        Me.lblExpiryDate.Name = "lblExpiryDate"
        Me.lblExpiryDate.Size = New System.Drawing.Size(70, 13)
        Me.lblExpiryDate.TabIndex = 0
        Me.lblExpiryDate.Text = "Expiry Date : "
        Me.lblExpiryDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AccessibleName = "Label5"
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 89)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "HyDraw License Key :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblhyDrawSerialNumber
        '
        Me.lblhyDrawSerialNumber.AccessibleName = "lblhyDrawSerialNumber"
        Me.lblhyDrawSerialNumber.AutoSize = True
        Me.lblhyDrawSerialNumber.Location = New System.Drawing.Point(182, 89)
        Me.lblhyDrawSerialNumber.Name = "lblhyDrawSerialNumber"
        Me.lblhyDrawSerialNumber.Size = New System.Drawing.Size(120, 13)
        Me.lblhyDrawSerialNumber.TabIndex = 0
        Me.lblhyDrawSerialNumber.Text = "LICENSE_KEY_PLACEHOLDER"
        Me.lblhyDrawSerialNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AccessibleName = "Label4"
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "HyDraw Version : "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHyDrawVersion
        '
        Me.lblHyDrawVersion.AccessibleName = "lblHyDrawVersion"
        Me.lblHyDrawVersion.AutoSize = True
        Me.lblHyDrawVersion.Location = New System.Drawing.Point(182, 120)
        Me.lblHyDrawVersion.Name = "lblHyDrawVersion"
        Me.lblHyDrawVersion.Size = New System.Drawing.Size(42, 13)
        Me.lblHyDrawVersion.TabIndex = 0
        Me.lblHyDrawVersion.Text = "Version"
        Me.lblHyDrawVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupLine4
        '
        Me.GroupLine4.AccessibleName = "GroupLine4"
        Me.GroupLine4.Caption = "Subscription information"
        Me.GroupLine4.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine4.Location = New System.Drawing.Point(9, 7)
        Me.GroupLine4.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine4.Name = "GroupLine4"
        Me.GroupLine4.Size = New System.Drawing.Size(381, 17)
        Me.GroupLine4.TabIndex = 8
        Me.GroupLine4.TabStop = False
        Me.GroupLine4.TextColor = System.Drawing.SystemColors.Highlight
        '
        'SubscriptionDetails
        '
        Me.AccessibleName = "SubscriptionDetails"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.butClose
        Me.ClientSize = New System.Drawing.Size(399, 200)
        Me.Controls.Add(Me.GroupLine4)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.butContact)
        Me.Controls.Add(Me.lblHyDrawVersion)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblhyDrawSerialNumber)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblExpiryDate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblStartDate)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SubscriptionDetails"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CydeVik.com Data Service"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents butContact As System.Windows.Forms.Button
    Friend WithEvents butClose As System.Windows.Forms.Button
    Friend WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblExpiryDate As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblhyDrawSerialNumber As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblHyDrawVersion As System.Windows.Forms.Label
    Friend WithEvents GroupLine4 As HyDrawControls.GroupLine
End Class
