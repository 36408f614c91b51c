using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;

namespace HyDrawCAD_PortList
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class FPortList : System.Windows.Forms.Form
    {
        // Form overrides dispose to clean up the component list.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components is object)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        // Required by the Windows Form Designer

        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(FPortList));
            var DataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            GroupLine2 = new HyDrawControls.GroupLine();
            GroupLine3 = new HyDrawControls.GroupLine();
            RadActivePage = new System.Windows.Forms.RadioButton();
            RadSelect = new System.Windows.Forms.RadioButton();
            ChkQuantity = new System.Windows.Forms.CheckBox();
            ButtNext = new System.Windows.Forms.Button();
            Panel1 = new System.Windows.Forms.Panel();
            Label2 = new System.Windows.Forms.Label();
            Label1 = new System.Windows.Forms.Label();
            ButtDown = new System.Windows.Forms.Button();
            ButtUp = new System.Windows.Forms.Button();
            ButtDelete = new System.Windows.Forms.Button();
            DataGridPortList = new System.Windows.Forms.DataGridView();
            ButtCancel = new System.Windows.Forms.Button();
            ButtBack = new System.Windows.Forms.Button();
            ButtInsert = new System.Windows.Forms.Button();
            PanelTop = new System.Windows.Forms.Panel();
            cmbFormats = new System.Windows.Forms.ComboBox();
            GroupLine4 = new HyDrawControls.GroupLine();
            lblStatus = new System.Windows.Forms.Label();
            ButtTopCancel = new System.Windows.Forms.Button();
            PanelBottom = new System.Windows.Forms.Panel();
            ButtExporttoExcel = new System.Windows.Forms.Button();
            Panel2 = new System.Windows.Forms.Panel();
            PanelInsert = new System.Windows.Forms.Panel();
            lblPropmpt = new System.Windows.Forms.Label();
            buttCancelCreate = new System.Windows.Forms.Button();
            SaveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            ToolTip1 = new System.Windows.Forms.ToolTip(components);
            Panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)DataGridPortList).BeginInit();
            PanelTop.SuspendLayout();
            PanelBottom.SuspendLayout();
            Panel2.SuspendLayout();
            PanelInsert.SuspendLayout();
            SuspendLayout();
            // 
            // GroupLine2
            // 
            GroupLine2.AccessibleName = "GroupLine2";
            GroupLine2.Caption = "Grouping";
            GroupLine2.LineColor = System.Drawing.Color.DarkGray;
            GroupLine2.Location = new System.Drawing.Point(7, 8);
            GroupLine2.Margin = new System.Windows.Forms.Padding(0);
            GroupLine2.Name = "GroupLine2";
            GroupLine2.Size = new System.Drawing.Size(226, 19);
            GroupLine2.TabIndex = 0;
            GroupLine2.TextColor = System.Drawing.SystemColors.ActiveCaption;
            // 
            // GroupLine3
            // 
            GroupLine3.AccessibleName = "GroupLine3";
            GroupLine3.Caption = "Selection";
            GroupLine3.LineColor = System.Drawing.Color.DarkGray;
            GroupLine3.Location = new System.Drawing.Point(4, 7);
            GroupLine3.Margin = new System.Windows.Forms.Padding(0);
            GroupLine3.Name = "GroupLine3";
            GroupLine3.Size = new System.Drawing.Size(220, 19);
            GroupLine3.TabIndex = 0;
            GroupLine3.TextColor = System.Drawing.SystemColors.ActiveCaption;
            // 
            // RadActivePage
            // 
            RadActivePage.AccessibleName = "RadActivePage";
            RadActivePage.Appearance = System.Windows.Forms.Appearance.Button;
            RadActivePage.BackColor = System.Drawing.SystemColors.Control;
            RadActivePage.Image = (System.Drawing.Image)resources.GetObject("RadActivePage.Image");
            RadActivePage.Location = new System.Drawing.Point(15, 31);
            RadActivePage.Name = "RadActivePage";
            RadActivePage.Size = new System.Drawing.Size(27, 27);
            RadActivePage.TabIndex = 3;
            RadActivePage.UseVisualStyleBackColor = true;
            // 
            // RadSelect
            // 
            RadSelect.AccessibleName = "RadSelect";
            RadSelect.Appearance = System.Windows.Forms.Appearance.Button;
            RadSelect.Image = (System.Drawing.Image)resources.GetObject("RadSelect.Image");
            RadSelect.Location = new System.Drawing.Point(15, 70);
            RadSelect.Name = "RadSelect";
            RadSelect.Size = new System.Drawing.Size(27, 27);
            RadSelect.TabIndex = 3;
            RadSelect.UseVisualStyleBackColor = true;
            // 
            // ChkQuantity
            // 
            ChkQuantity.AccessibleName = "ChkQuantity";
            ChkQuantity.AutoSize = true;
            ChkQuantity.Checked = true;
            ChkQuantity.CheckState = System.Windows.Forms.CheckState.Checked;
            ChkQuantity.Location = new System.Drawing.Point(17, 33);
            ChkQuantity.Name = "ChkQuantity";
            ChkQuantity.Size = new System.Drawing.Size(124, 17);
            ChkQuantity.TabIndex = 2;
            ChkQuantity.Text = "Group identical items";
            ChkQuantity.UseVisualStyleBackColor = true;
            // 
            // ButtNext
            // 
            ButtNext.AccessibleName = "ButtNext";
            ButtNext.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            ButtNext.Location = new System.Drawing.Point(81, 147);
            ButtNext.Name = "ButtNext";
            ButtNext.Size = new System.Drawing.Size(75, 25);
            ButtNext.TabIndex = 1;
            ButtNext.Text = "Next";
            ButtNext.UseVisualStyleBackColor = true;
            // 
            // Panel1
            // 
            Panel1.AccessibleName = "Panel1";
            Panel1.Controls.Add(Label2);
            Panel1.Controls.Add(Label1);
            Panel1.Controls.Add(GroupLine3);
            Panel1.Controls.Add(RadSelect);
            Panel1.Controls.Add(RadActivePage);
            Panel1.Location = new System.Drawing.Point(269, 112);
            Panel1.Name = "Panel1";
            Panel1.Size = new System.Drawing.Size(260, 106);
            Panel1.TabIndex = 1;
            Panel1.Visible = false;
            // 
            // Label2
            // 
            Label2.AccessibleName = "Label2";
            Label2.AutoSize = true;
            Label2.Location = new System.Drawing.Point(47, 77);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(89, 13);
            Label2.TabIndex = 9;
            Label2.Text = "Selected symbols";
            // 
            // Label1
            // 
            Label1.AccessibleName = "Label1";
            Label1.AutoSize = true;
            Label1.Location = new System.Drawing.Point(47, 38);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(77, 13);
            Label1.TabIndex = 8;
            Label1.Text = "Active drawing";
            // 
            // ButtDown
            // 
            ButtDown.AccessibleName = "ButtDown";
            ButtDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            ButtDown.Enabled = false;
            ButtDown.Image = (System.Drawing.Image)resources.GetObject("ButtDown.Image");
            ButtDown.Location = new System.Drawing.Point(8, 146);
            ButtDown.Name = "ButtDown";
            ButtDown.Size = new System.Drawing.Size(27, 27);
            ButtDown.TabIndex = 3;
            ToolTip1.SetToolTip(ButtDown, "Move down");
            ButtDown.UseVisualStyleBackColor = true;
            // 
            // ButtUp
            // 
            ButtUp.AccessibleName = "ButtUp";
            ButtUp.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            ButtUp.Enabled = false;
            ButtUp.Image = (System.Drawing.Image)resources.GetObject("ButtUp.Image");
            ButtUp.Location = new System.Drawing.Point(8, 108);
            ButtUp.Name = "ButtUp";
            ButtUp.Size = new System.Drawing.Size(27, 27);
            ButtUp.TabIndex = 4;
            ToolTip1.SetToolTip(ButtUp, "Move up");
            ButtUp.UseVisualStyleBackColor = true;
            // 
            // ButtDelete
            // 
            ButtDelete.AccessibleName = "ButtDelete";
            ButtDelete.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            ButtDelete.Enabled = false;
            ButtDelete.Image = My.Resources.Resources.DeleteSmall;
            ButtDelete.Location = new System.Drawing.Point(8, 70);
            ButtDelete.Name = "ButtDelete";
            ButtDelete.Size = new System.Drawing.Size(27, 27);
            ButtDelete.TabIndex = 5;
            ToolTip1.SetToolTip(ButtDelete, "Delete");
            ButtDelete.UseVisualStyleBackColor = true;
            // 
            // DataGridPortList
            // 
            DataGridPortList.AccessibleName = "DataGridPortList";
            DataGridPortList.AllowUserToAddRows = false;
            DataGridPortList.AllowUserToDeleteRows = false;
            DataGridPortList.AllowUserToResizeRows = false;
            DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige;
            DataGridPortList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1;
            DataGridPortList.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
            DataGridPortList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            DataGridPortList.BackgroundColor = System.Drawing.Color.White;
            DataGridPortList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            DataGridPortList.Location = new System.Drawing.Point(7, 10);
            DataGridPortList.Name = "DataGridPortList";
            DataGridPortList.ReadOnly = true;
            DataGridPortList.RowHeadersVisible = false;
            DataGridPortList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            DataGridPortList.Size = new System.Drawing.Size(474, 232);
            DataGridPortList.TabIndex = 6;
            DataGridPortList.TabStop = false;
            // 
            // ButtCancel
            // 
            ButtCancel.AccessibleName = "ButtCancel";
            ButtCancel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            ButtCancel.Location = new System.Drawing.Point(406, 247);
            ButtCancel.Name = "ButtCancel";
            ButtCancel.Size = new System.Drawing.Size(75, 25);
            ButtCancel.TabIndex = 0;
            ButtCancel.Text = "Cancel";
            ButtCancel.UseVisualStyleBackColor = true;
            // 
            // ButtBack
            // 
            ButtBack.AccessibleName = "ButtBack";
            ButtBack.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            ButtBack.Location = new System.Drawing.Point(7, 247);
            ButtBack.Name = "ButtBack";
            ButtBack.Size = new System.Drawing.Size(75, 25);
            ButtBack.TabIndex = 2;
            ButtBack.Text = "Back";
            ButtBack.UseVisualStyleBackColor = true;
            // 
            // ButtInsert
            // 
            ButtInsert.AccessibleName = "ButtInsert";
            ButtInsert.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            ButtInsert.Location = new System.Drawing.Point(319, 247);
            ButtInsert.Name = "ButtInsert";
            ButtInsert.Size = new System.Drawing.Size(81, 25);
            ButtInsert.TabIndex = 1;
            ButtInsert.Text = "Insert";
            ButtInsert.UseVisualStyleBackColor = true;
            // 
            // PanelTop
            // 
            PanelTop.AccessibleName = "PanelTop";
            PanelTop.Controls.Add(cmbFormats);
            PanelTop.Controls.Add(GroupLine4);
            PanelTop.Controls.Add(lblStatus);
            PanelTop.Controls.Add(ButtTopCancel);
            PanelTop.Controls.Add(ChkQuantity);
            PanelTop.Controls.Add(GroupLine2);
            PanelTop.Controls.Add(ButtNext);
            PanelTop.Location = new System.Drawing.Point(12, 9);
            PanelTop.Name = "PanelTop";
            PanelTop.Size = new System.Drawing.Size(251, 187);
            PanelTop.TabIndex = 3;
            // 
            // cmbFormats
            // 
            cmbFormats.AccessibleName = "cmbFormats";
            cmbFormats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbFormats.FormattingEnabled = true;
            cmbFormats.Location = new System.Drawing.Point(23, 86);
            cmbFormats.Name = "cmbFormats";
            cmbFormats.Size = new System.Drawing.Size(210, 21);
            cmbFormats.TabIndex = 10;
            // 
            // GroupLine4
            // 
            GroupLine4.AccessibleName = "GroupLine4";
            GroupLine4.Caption = "Format";
            GroupLine4.LineColor = System.Drawing.Color.DarkGray;
            GroupLine4.Location = new System.Drawing.Point(7, 63);
            GroupLine4.Margin = new System.Windows.Forms.Padding(0);
            GroupLine4.Name = "GroupLine4";
            GroupLine4.Size = new System.Drawing.Size(226, 19);
            GroupLine4.TabIndex = 9;
            GroupLine4.TabStop = false;
            GroupLine4.TextColor = System.Drawing.SystemColors.ActiveCaption;
            // 
            // lblStatus
            // 
            lblStatus.AccessibleName = "lblStatus";
            lblStatus.AutoSize = true;
            lblStatus.Location = new System.Drawing.Point(4, 121);
            lblStatus.Name = "lblStatus";
            lblStatus.Size = new System.Drawing.Size(144, 13);
            lblStatus.TabIndex = 8;
            lblStatus.Text = "Status : Preparing ports list....";
            lblStatus.Visible = false;
            // 
            // ButtTopCancel
            // 
            ButtTopCancel.AccessibleName = "ButtTopCancel";
            ButtTopCancel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            ButtTopCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            ButtTopCancel.Location = new System.Drawing.Point(158, 147);
            ButtTopCancel.Name = "ButtTopCancel";
            ButtTopCancel.Size = new System.Drawing.Size(75, 25);
            ButtTopCancel.TabIndex = 0;
            ButtTopCancel.Text = "Cancel";
            ButtTopCancel.UseVisualStyleBackColor = true;
            // 
            // PanelBottom
            // 
            PanelBottom.AccessibleName = "PanelBottom";
            PanelBottom.Controls.Add(ButtExporttoExcel);
            PanelBottom.Controls.Add(Panel2);
            PanelBottom.Controls.Add(DataGridPortList);
            PanelBottom.Controls.Add(ButtCancel);
            PanelBottom.Controls.Add(ButtInsert);
            PanelBottom.Controls.Add(ButtBack);
            PanelBottom.Location = new System.Drawing.Point(12, 224);
            PanelBottom.Name = "PanelBottom";
            PanelBottom.Size = new System.Drawing.Size(530, 281);
            PanelBottom.TabIndex = 3;
            // 
            // ButtExporttoExcel
            // 
            ButtExporttoExcel.AccessibleName = "ButtExporttoExcel";
            ButtExporttoExcel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            ButtExporttoExcel.Location = new System.Drawing.Point(86, 247);
            ButtExporttoExcel.Name = "ButtExporttoExcel";
            ButtExporttoExcel.Size = new System.Drawing.Size(81, 25);
            ButtExporttoExcel.TabIndex = 9;
            ButtExporttoExcel.Text = "Export";
            ButtExporttoExcel.UseVisualStyleBackColor = true;
            // 
            // Panel2
            // 
            Panel2.AccessibleName = "Panel2";
            Panel2.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            Panel2.Controls.Add(ButtDown);
            Panel2.Controls.Add(ButtUp);
            Panel2.Controls.Add(ButtDelete);
            Panel2.Location = new System.Drawing.Point(482, 10);
            Panel2.Name = "Panel2";
            Panel2.Size = new System.Drawing.Size(45, 221);
            Panel2.TabIndex = 8;
            // 
            // PanelInsert
            // 
            PanelInsert.AccessibleName = "PanelInsert";
            PanelInsert.Controls.Add(lblPropmpt);
            PanelInsert.Controls.Add(buttCancelCreate);
            PanelInsert.Location = new System.Drawing.Point(269, 6);
            PanelInsert.Name = "PanelInsert";
            PanelInsert.Size = new System.Drawing.Size(281, 100);
            PanelInsert.TabIndex = 4;
            PanelInsert.Visible = false;
            // 
            // lblPropmpt
            // 
            lblPropmpt.AccessibleName = "lblPropmpt";
            lblPropmpt.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            lblPropmpt.ForeColor = System.Drawing.SystemColors.ControlText;
            lblPropmpt.Location = new System.Drawing.Point(10, 8);
            lblPropmpt.Name = "lblPropmpt";
            lblPropmpt.Size = new System.Drawing.Size(260, 44);
            lblPropmpt.TabIndex = 1;
            lblPropmpt.Text = "Select area to insert ports list.";
            lblPropmpt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // buttCancelCreate
            // 
            buttCancelCreate.AccessibleName = "buttCancelCreate";
            buttCancelCreate.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            buttCancelCreate.Location = new System.Drawing.Point(198, 66);
            buttCancelCreate.Name = "buttCancelCreate";
            buttCancelCreate.Size = new System.Drawing.Size(75, 25);
            buttCancelCreate.TabIndex = 0;
            buttCancelCreate.Text = "Cancel";
            buttCancelCreate.UseVisualStyleBackColor = true;
            // 
            // FPortList
            // 
            AcceptButton = ButtNext;
            AutoScaleDimensions = new System.Drawing.SizeF(96f, 96f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            CancelButton = ButtTopCancel;
            ClientSize = new System.Drawing.Size(563, 512);
            Controls.Add(PanelInsert);
            Controls.Add(PanelBottom);
            Controls.Add(Panel1);
            Controls.Add(PanelTop);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            Location = new System.Drawing.Point(1, 58);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "FPortList";
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            Text = "Create Ports List";
            Panel1.ResumeLayout(false);
            Panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)DataGridPortList).EndInit();
            PanelTop.ResumeLayout(false);
            PanelTop.PerformLayout();
            PanelBottom.ResumeLayout(false);
            Panel2.ResumeLayout(false);
            PanelInsert.ResumeLayout(false);
            ResumeLayout(false);
        }

        internal virtual HyDrawControls.GroupLine GroupLine2
        {
            get
            {
                return _GroupLine2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _GroupLine2 = value;
            }
        }

        private HyDrawControls.GroupLine _GroupLine2;
        internal virtual HyDrawControls.GroupLine GroupLine3
        {
            get
            {
                return _GroupLine3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _GroupLine3 = value;
            }
        }

        private HyDrawControls.GroupLine _GroupLine3;
        internal virtual System.Windows.Forms.RadioButton RadActivePage
        {
            get
            {
                return _RadActivePage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _RadActivePage_CheckedChanged = new System.EventHandler(RadActivePage_CheckedChanged);
                if (_RadActivePage is object)
                {
                    _RadActivePage.CheckedChanged -= _RadActivePage_CheckedChanged;
                }

                _RadActivePage = value;
                if (_RadActivePage is object)
                {
                    _RadActivePage.CheckedChanged += _RadActivePage_CheckedChanged;
                }
            }
        }

        private System.Windows.Forms.RadioButton _RadActivePage;
        internal virtual System.Windows.Forms.RadioButton RadSelect
        {
            get
            {
                return _RadSelect;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _RadSelect_CheckedChanged = new System.EventHandler(RadSelect_CheckedChanged);
                if (_RadSelect is object)
                {
                    _RadSelect.CheckedChanged -= _RadSelect_CheckedChanged;
                }

                _RadSelect = value;
                if (_RadSelect is object)
                {
                    _RadSelect.CheckedChanged += _RadSelect_CheckedChanged;
                }
            }
        }

        private System.Windows.Forms.RadioButton _RadSelect;
        internal virtual System.Windows.Forms.CheckBox ChkQuantity
        {
            get
            {
                return _ChkQuantity;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ChkQuantity = value;
            }
        }

        private System.Windows.Forms.CheckBox _ChkQuantity;
        internal virtual System.Windows.Forms.Button ButtNext
        {
            get
            {
                return _ButtNext;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _ButtNext_Click = new System.EventHandler(ButtNext_Click);
                if (_ButtNext is object)
                {
                    _ButtNext.Click -= _ButtNext_Click;
                }

                _ButtNext = value;
                if (_ButtNext is object)
                {
                    _ButtNext.Click += _ButtNext_Click;
                }
            }
        }

        private System.Windows.Forms.Button _ButtNext;
        internal virtual System.Windows.Forms.Button ButtCancel
        {
            get
            {
                return _ButtCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _ButtCancel_Click = new System.EventHandler(ButtCancel_Click);
                if (_ButtCancel is object)
                {
                    _ButtCancel.Click -= _ButtCancel_Click;
                }

                _ButtCancel = value;
                if (_ButtCancel is object)
                {
                    _ButtCancel.Click += _ButtCancel_Click;
                }
            }
        }

        private System.Windows.Forms.Button _ButtCancel;
        internal virtual System.Windows.Forms.Button ButtBack
        {
            get
            {
                return _ButtBack;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _ButtBack_Click = new System.EventHandler(ButtBack_Click);
                if (_ButtBack is object)
                {
                    _ButtBack.Click -= _ButtBack_Click;
                }

                _ButtBack = value;
                if (_ButtBack is object)
                {
                    _ButtBack.Click += _ButtBack_Click;
                }
            }
        }

        private System.Windows.Forms.Button _ButtBack;
        internal virtual System.Windows.Forms.Button ButtInsert
        {
            get
            {
                return _ButtInsert;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _ButtInsert_Click = new System.EventHandler(ButtInsert_Click);
                if (_ButtInsert is object)
                {
                    _ButtInsert.Click -= _ButtInsert_Click;
                }

                _ButtInsert = value;
                if (_ButtInsert is object)
                {
                    _ButtInsert.Click += _ButtInsert_Click;
                }
            }
        }

        private System.Windows.Forms.Button _ButtInsert;
        internal virtual System.Windows.Forms.DataGridView DataGridPortList
        {
            get
            {
                return _DataGridPortList;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _DataGridPortList_SelectionChanged = new System.EventHandler(DataGridPortList_SelectionChanged);
                if (_DataGridPortList is object)
                {
                    _DataGridPortList.SelectionChanged -= _DataGridPortList_SelectionChanged;
                }

                _DataGridPortList = value;
                if (_DataGridPortList is object)
                {
                    _DataGridPortList.SelectionChanged += _DataGridPortList_SelectionChanged;
                }
            }
        }

        private System.Windows.Forms.DataGridView _DataGridPortList;
        internal virtual System.Windows.Forms.Button ButtDown
        {
            get
            {
                return _ButtDown;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _ButtDown_Click = new System.EventHandler(ButtDown_Click);
                if (_ButtDown is object)
                {
                    _ButtDown.Click -= _ButtDown_Click;
                }

                _ButtDown = value;
                if (_ButtDown is object)
                {
                    _ButtDown.Click += _ButtDown_Click;
                }
            }
        }

        private System.Windows.Forms.Button _ButtDown;
        internal virtual System.Windows.Forms.Button ButtUp
        {
            get
            {
                return _ButtUp;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _ButtUp_Click = new System.EventHandler(ButtUp_Click);
                if (_ButtUp is object)
                {
                    _ButtUp.Click -= _ButtUp_Click;
                }

                _ButtUp = value;
                if (_ButtUp is object)
                {
                    _ButtUp.Click += _ButtUp_Click;
                }
            }
        }

        private System.Windows.Forms.Button _ButtUp;
        internal virtual System.Windows.Forms.Button ButtDelete
        {
            get
            {
                return _ButtDelete;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _ButtDelete_Click = new System.EventHandler(ButtDelete_Click);
                if (_ButtDelete is object)
                {
                    _ButtDelete.Click -= _ButtDelete_Click;
                }

                _ButtDelete = value;
                if (_ButtDelete is object)
                {
                    _ButtDelete.Click += _ButtDelete_Click;
                }
            }
        }

        private System.Windows.Forms.Button _ButtDelete;
        internal virtual System.Windows.Forms.Panel PanelBottom
        {
            get
            {
                return _PanelBottom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PanelBottom = value;
            }
        }

        private System.Windows.Forms.Panel _PanelBottom;
        internal virtual System.Windows.Forms.Panel Panel1
        {
            get
            {
                return _Panel1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Panel1 = value;
            }
        }

        private System.Windows.Forms.Panel _Panel1;
        internal virtual System.Windows.Forms.Panel PanelTop
        {
            get
            {
                return _PanelTop;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PanelTop = value;
            }
        }

        private System.Windows.Forms.Panel _PanelTop;
        internal virtual System.Windows.Forms.Label Label2
        {
            get
            {
                return _Label2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label2 = value;
            }
        }

        private System.Windows.Forms.Label _Label2;
        internal virtual System.Windows.Forms.Label Label1
        {
            get
            {
                return _Label1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label1 = value;
            }
        }

        private System.Windows.Forms.Label _Label1;
        internal virtual System.Windows.Forms.Button ButtTopCancel
        {
            get
            {
                return _ButtTopCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _ButtTopCancel_Click = new System.EventHandler(buttCancelTop_Click);
                if (_ButtTopCancel is object)
                {
                    _ButtTopCancel.Click -= _ButtTopCancel_Click;
                }

                _ButtTopCancel = value;
                if (_ButtTopCancel is object)
                {
                    _ButtTopCancel.Click += _ButtTopCancel_Click;
                }
            }
        }

        private System.Windows.Forms.Button _ButtTopCancel;
        internal virtual System.Windows.Forms.Panel Panel2
        {
            get
            {
                return _Panel2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Panel2 = value;
            }
        }

        private System.Windows.Forms.Panel _Panel2;
        internal virtual System.Windows.Forms.Panel PanelInsert
        {
            get
            {
                return _PanelInsert;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PanelInsert = value;
            }
        }

        private System.Windows.Forms.Panel _PanelInsert;
        internal virtual System.Windows.Forms.Button buttCancelCreate
        {
            get
            {
                return _buttCancelCreate;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _buttCancelCreate_Click = new System.EventHandler(ButtCancel_Click);
                if (_buttCancelCreate is object)
                {
                    _buttCancelCreate.Click -= _buttCancelCreate_Click;
                }

                _buttCancelCreate = value;
                if (_buttCancelCreate is object)
                {
                    _buttCancelCreate.Click += _buttCancelCreate_Click;
                }
            }
        }

        private System.Windows.Forms.Button _buttCancelCreate;
        internal virtual System.Windows.Forms.Label lblPropmpt
        {
            get
            {
                return _lblPropmpt;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPropmpt = value;
            }
        }

        private System.Windows.Forms.Label _lblPropmpt;
        internal virtual System.Windows.Forms.Label lblStatus
        {
            get
            {
                return _lblStatus;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblStatus = value;
            }
        }

        private System.Windows.Forms.Label _lblStatus;
        internal virtual System.Windows.Forms.ComboBox cmbFormats
        {
            get
            {
                return _cmbFormats;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _cmbFormats = value;
            }
        }

        private System.Windows.Forms.ComboBox _cmbFormats;
        internal virtual HyDrawControls.GroupLine GroupLine4
        {
            get
            {
                return _GroupLine4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _GroupLine4 = value;
            }
        }

        private HyDrawControls.GroupLine _GroupLine4;
        internal virtual System.Windows.Forms.Button ButtExporttoExcel
        {
            get
            {
                return _ButtExporttoExcel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var _ButtExporttoExcel_Click = new System.EventHandler(ButtExporttoExcel_Click);
                if (_ButtExporttoExcel is object)
                {
                    _ButtExporttoExcel.Click -= _ButtExporttoExcel_Click;
                }

                _ButtExporttoExcel = value;
                if (_ButtExporttoExcel is object)
                {
                    _ButtExporttoExcel.Click += _ButtExporttoExcel_Click;
                }
            }
        }

        private System.Windows.Forms.Button _ButtExporttoExcel;
        internal virtual System.Windows.Forms.SaveFileDialog SaveFileDialog1
        {
            get
            {
                return _SaveFileDialog1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _SaveFileDialog1 = value;
            }
        }

        private System.Windows.Forms.SaveFileDialog _SaveFileDialog1;
        internal virtual System.Windows.Forms.ToolTip ToolTip1
        {
            get
            {
                return _ToolTip1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolTip1 = value;
            }
        }

        private System.Windows.Forms.ToolTip _ToolTip1;
    }
}
