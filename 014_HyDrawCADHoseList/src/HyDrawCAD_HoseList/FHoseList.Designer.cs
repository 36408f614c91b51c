using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using HyDrawControls;
using Microsoft.VisualBasic.CompilerServices;

namespace HyDrawCAD_HoseList
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class FHoseList : Form
	{
		private System.ComponentModel.IContainer components;

		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FHoseList));
			System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			GroupLine2 = new GroupLine();
			GroupLine3 = new GroupLine();
			RadActivePage = new RadioButton();
			RadSelect = new RadioButton();
			ChkGroupIdentical = new CheckBox();
			ButtNext = new Button();
			Panel1 = new Panel();
			Label2 = new Label();
			Label1 = new Label();
			ButtDown = new Button();
			ButtUp = new Button();
			ButtDelete = new Button();
			DataGridHoseList = new DataGridView();
			ButtCancel = new Button();
			ButtBack = new Button();
			ButtInsert = new Button();
			PanelTop = new Panel();
			cmbFormats = new ComboBox();
			GroupLine4 = new GroupLine();
			lblStatus = new Label();
			ButtTopCancel = new Button();
			PanelBottom = new Panel();
			ButtExporttoExcel = new Button();
			Panel2 = new Panel();
			PanelInsert = new Panel();
			lblPropmpt = new Label();
			buttCancelCreate = new Button();
			SaveFileDialog1 = new SaveFileDialog();
			ToolTip1 = new ToolTip(this.components);
			Panel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize) DataGridHoseList).BeginInit();
			PanelTop.SuspendLayout();
			PanelBottom.SuspendLayout();
			Panel2.SuspendLayout();
			PanelInsert.SuspendLayout();
			SuspendLayout();
			//
			//GroupLine2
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
			//GroupLine3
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
			//RadActivePage
			//
			RadActivePage.AccessibleName = "RadActivePage";
			RadActivePage.Appearance = System.Windows.Forms.Appearance.Button;
			RadActivePage.BackColor = System.Drawing.SystemColors.Control;
			RadActivePage.Image = (System.Drawing.Image) resources.GetObject("RadActivePage.Image");
			RadActivePage.Location = new System.Drawing.Point(15, 31);
			RadActivePage.Name = "RadActivePage";
			RadActivePage.Size = new System.Drawing.Size(27, 27);
			RadActivePage.TabIndex = 3;
			RadActivePage.UseVisualStyleBackColor = true;
			//
			//RadSelect
			//
			RadSelect.AccessibleName = "RadSelect";
			RadSelect.Appearance = System.Windows.Forms.Appearance.Button;
			RadSelect.Image = (System.Drawing.Image) resources.GetObject("RadSelect.Image");
			RadSelect.Location = new System.Drawing.Point(15, 70);
			RadSelect.Name = "RadSelect";
			RadSelect.Size = new System.Drawing.Size(27, 27);
			RadSelect.TabIndex = 3;
			RadSelect.UseVisualStyleBackColor = true;
			//
			//ChkGroupIdentical
			//
			ChkGroupIdentical.AccessibleName = "ChkGroupIdentical";
			ChkGroupIdentical.AutoSize = true;
			ChkGroupIdentical.Checked = true;
			ChkGroupIdentical.CheckState = System.Windows.Forms.CheckState.Checked;
			ChkGroupIdentical.Location = new System.Drawing.Point(17, 33);
			ChkGroupIdentical.Name = "ChkGroupIdentical";
			ChkGroupIdentical.Size = new System.Drawing.Size(124, 17);
			ChkGroupIdentical.TabIndex = 2;
			ChkGroupIdentical.Text = "Group identical items";
			ChkGroupIdentical.UseVisualStyleBackColor = true;
			//
			//ButtNext
			//
			ButtNext.AccessibleName = "ButtNext";
			ButtNext.Anchor = ((AnchorStyles) (AnchorStyles.Bottom | AnchorStyles.Left));
			ButtNext.Location = new System.Drawing.Point(81, 149);
			ButtNext.Name = "ButtNext";
			ButtNext.Size = new System.Drawing.Size(75, 25);
			ButtNext.TabIndex = 1;
			ButtNext.Text = "Next";
			ButtNext.UseVisualStyleBackColor = true;
			//
			//Panel1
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
			//Label2
			//
			Label2.AccessibleName = "Label2";
			Label2.AutoSize = true;
			Label2.Location = new System.Drawing.Point(47, 77);
			Label2.Name = "Label2";
			Label2.Size = new System.Drawing.Size(89, 13);
			Label2.TabIndex = 9;
			Label2.Text = "Selected symbols";
			//
			//Label1
			//
			Label1.AccessibleName = "Label1";
			Label1.AutoSize = true;
			Label1.Location = new System.Drawing.Point(47, 38);
			Label1.Name = "Label1";
			Label1.Size = new System.Drawing.Size(77, 13);
			Label1.TabIndex = 8;
			Label1.Text = "Active drawing";
			//
			//ButtDown
			//
			ButtDown.AccessibleName = "ButtDown";
			ButtDown.Anchor = ((AnchorStyles) (AnchorStyles.Bottom | AnchorStyles.Right));
			ButtDown.Enabled = false;
			ButtDown.Image = (System.Drawing.Image) resources.GetObject("ButtDown.Image");
			ButtDown.Location = new System.Drawing.Point(8, 136);
			ButtDown.Name = "ButtDown";
			ButtDown.Size = new System.Drawing.Size(27, 27);
			ButtDown.TabIndex = 3;
			this.ToolTip1.SetToolTip(ButtDown, "Move down");
			ButtDown.UseVisualStyleBackColor = true;
			//
			//ButtUp
			//
			ButtUp.AccessibleName = "ButtUp";
			ButtUp.Anchor = ((AnchorStyles) (AnchorStyles.Bottom | AnchorStyles.Right));
			ButtUp.Enabled = false;
			ButtUp.Image = (System.Drawing.Image) resources.GetObject("ButtUp.Image");
			ButtUp.Location = new System.Drawing.Point(8, 98);
			ButtUp.Name = "ButtUp";
			ButtUp.Size = new System.Drawing.Size(27, 27);
			ButtUp.TabIndex = 4;
			this.ToolTip1.SetToolTip(ButtUp, "Move up");
			ButtUp.UseVisualStyleBackColor = true;
			//
			//ButtDelete
			//
			ButtDelete.AccessibleName = "ButtDelete";
			ButtDelete.Anchor = ((AnchorStyles) (AnchorStyles.Bottom | AnchorStyles.Right));
			ButtDelete.Enabled = false;
			ButtDelete.Image = global::HyDrawCAD_HoseList.My.Resources.Resources.DeleteSmall;
			ButtDelete.Location = new System.Drawing.Point(8, 60);
			ButtDelete.Name = "ButtDelete";
			ButtDelete.Size = new System.Drawing.Size(27, 27);
			ButtDelete.TabIndex = 5;
			this.ToolTip1.SetToolTip(ButtDelete, "Delete");
			ButtDelete.UseVisualStyleBackColor = true;
			//
			//DataGridHoseList
			//
			DataGridHoseList.AccessibleName = "DataGridHoseList";
			DataGridHoseList.AllowUserToAddRows = false;
			DataGridHoseList.AllowUserToDeleteRows = false;
			DataGridHoseList.AllowUserToResizeRows = false;
			DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige;
			DataGridHoseList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1;
			DataGridHoseList.Anchor = ((AnchorStyles) (((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right));
			DataGridHoseList.BackgroundColor = System.Drawing.Color.White;
			DataGridHoseList.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			DataGridHoseList.Location = new System.Drawing.Point(7, 10);
			DataGridHoseList.MultiSelect = false;
			DataGridHoseList.Name = "DataGridHoseList";
			DataGridHoseList.ReadOnly = true;
			DataGridHoseList.RowHeadersVisible = false;
			DataGridHoseList.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			DataGridHoseList.Size = new System.Drawing.Size(471, 233);
			DataGridHoseList.TabIndex = 6;
			DataGridHoseList.TabStop = false;
			//
			//ButtCancel
			//
			ButtCancel.AccessibleName = "ButtCancel";
			ButtCancel.Anchor = ((AnchorStyles) (AnchorStyles.Bottom | AnchorStyles.Right));
			ButtCancel.Location = new System.Drawing.Point(403, 248);
			ButtCancel.Name = "ButtCancel";
			ButtCancel.Size = new System.Drawing.Size(75, 25);
			ButtCancel.TabIndex = 0;
			ButtCancel.Text = "Cancel";
			ButtCancel.UseVisualStyleBackColor = true;
			//
			//ButtBack
			//
			ButtBack.AccessibleName = "ButtBack";
			ButtBack.Anchor = ((AnchorStyles) (AnchorStyles.Bottom | AnchorStyles.Left));
			ButtBack.Location = new System.Drawing.Point(7, 248);
			ButtBack.Name = "ButtBack";
			ButtBack.Size = new System.Drawing.Size(75, 25);
			ButtBack.TabIndex = 2;
			ButtBack.Text = "Back";
			ButtBack.UseVisualStyleBackColor = true;
			//
			//ButtInsert
			//
			ButtInsert.AccessibleName = "ButtInsert";
			ButtInsert.Anchor = ((AnchorStyles) (AnchorStyles.Bottom | AnchorStyles.Right));
			ButtInsert.Location = new System.Drawing.Point(316, 248);
			ButtInsert.Name = "ButtInsert";
			ButtInsert.Size = new System.Drawing.Size(81, 25);
			ButtInsert.TabIndex = 1;
			ButtInsert.Text = "Insert";
			ButtInsert.UseVisualStyleBackColor = true;
			//
			//PanelTop
			//
			PanelTop.AccessibleName = "PanelTop";
			PanelTop.Controls.Add(cmbFormats);
			PanelTop.Controls.Add(GroupLine4);
			PanelTop.Controls.Add(lblStatus);
			PanelTop.Controls.Add(ButtTopCancel);
			PanelTop.Controls.Add(ChkGroupIdentical);
			PanelTop.Controls.Add(GroupLine2);
			PanelTop.Controls.Add(ButtNext);
			PanelTop.Location = new System.Drawing.Point(12, 9);
			PanelTop.Name = "PanelTop";
			PanelTop.Size = new System.Drawing.Size(251, 187);
			PanelTop.TabIndex = 3;
			//
			//cmbFormats
			//
			cmbFormats.AccessibleName = "cmbFormats";
			cmbFormats.DropDownStyle = ComboBoxStyle.DropDownList;
			cmbFormats.FormattingEnabled = true;
			cmbFormats.Location = new System.Drawing.Point(23, 86);
			cmbFormats.Name = "cmbFormats";
			cmbFormats.Size = new System.Drawing.Size(210, 21);
			cmbFormats.TabIndex = 10;
			//
			//GroupLine4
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
			//lblStatus
			//
			lblStatus.AccessibleName = "lblStatus";
			lblStatus.AutoSize = true;
			lblStatus.Location = new System.Drawing.Point(4, 121);
			lblStatus.Name = "lblStatus";
			lblStatus.Size = new System.Drawing.Size(144, 13);
			lblStatus.TabIndex = 8;
			lblStatus.Text = "Status : Preparing hose list....";
			lblStatus.Visible = false;
			//
			//ButtTopCancel
			//
			ButtTopCancel.AccessibleName = "ButtTopCancel";
			ButtTopCancel.Anchor = ((AnchorStyles) (AnchorStyles.Bottom | AnchorStyles.Left));
			ButtTopCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			ButtTopCancel.Location = new System.Drawing.Point(158, 149);
			ButtTopCancel.Name = "ButtTopCancel";
			ButtTopCancel.Size = new System.Drawing.Size(75, 25);
			ButtTopCancel.TabIndex = 0;
			ButtTopCancel.Text = "Cancel";
			ButtTopCancel.UseVisualStyleBackColor = true;
			//
			//PanelBottom
			//
			PanelBottom.AccessibleName = "PanelBottom";
			PanelBottom.Controls.Add(ButtExporttoExcel);
			PanelBottom.Controls.Add(Panel2);
			PanelBottom.Controls.Add(DataGridHoseList);
			PanelBottom.Controls.Add(ButtCancel);
			PanelBottom.Controls.Add(ButtInsert);
			PanelBottom.Controls.Add(ButtBack);
			PanelBottom.Location = new System.Drawing.Point(12, 224);
			PanelBottom.Name = "PanelBottom";
			PanelBottom.Size = new System.Drawing.Size(527, 283);
			PanelBottom.TabIndex = 3;
			//
			//ButtExporttoExcel
			//
			ButtExporttoExcel.AccessibleName = "ButtExporttoExcel";
			ButtExporttoExcel.Anchor = ((AnchorStyles) (AnchorStyles.Bottom | AnchorStyles.Left));
			ButtExporttoExcel.Location = new System.Drawing.Point(86, 248);
			ButtExporttoExcel.Name = "ButtExporttoExcel";
			ButtExporttoExcel.Size = new System.Drawing.Size(81, 25);
			ButtExporttoExcel.TabIndex = 9;
			ButtExporttoExcel.Text = "Export";
			ButtExporttoExcel.UseVisualStyleBackColor = true;
			//
			//Panel2
			//
			Panel2.AccessibleName = "Panel2";
			Panel2.Anchor = ((AnchorStyles) (AnchorStyles.Right | AnchorStyles.Top));
			Panel2.Controls.Add(ButtDown);
			Panel2.Controls.Add(ButtUp);
			Panel2.Controls.Add(ButtDelete);
			Panel2.Location = new System.Drawing.Point(479, 10);
			Panel2.Name = "Panel2";
			Panel2.Size = new System.Drawing.Size(45, 221);
			Panel2.TabIndex = 8;
			//
			//PanelInsert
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
			//lblPropmpt
			//
			lblPropmpt.AccessibleName = "lblPropmpt";
			lblPropmpt.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
			lblPropmpt.ForeColor = System.Drawing.SystemColors.ControlText;
			lblPropmpt.Location = new System.Drawing.Point(10, 8);
			lblPropmpt.Name = "lblPropmpt";
			lblPropmpt.Size = new System.Drawing.Size(260, 44);
			lblPropmpt.TabIndex = 1;
			lblPropmpt.Text = "Select area to insert hose list.";
			lblPropmpt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//buttCancelCreate
			//
			buttCancelCreate.AccessibleName = "buttCancelCreate";
			buttCancelCreate.Anchor = ((AnchorStyles) (AnchorStyles.Bottom | AnchorStyles.Right));
			buttCancelCreate.Location = new System.Drawing.Point(198, 66);
			buttCancelCreate.Name = "buttCancelCreate";
			buttCancelCreate.Size = new System.Drawing.Size(75, 25);
			buttCancelCreate.TabIndex = 0;
			buttCancelCreate.Text = "Cancel";
			buttCancelCreate.UseVisualStyleBackColor = true;
			//
			//FHoseList
			//
			AcceptButton = this.ButtNext;
			AutoScaleDimensions = new System.Drawing.SizeF(96.0f, 96.0f);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			CancelButton = this.ButtTopCancel;
			ClientSize = new System.Drawing.Size(563, 512);
			Controls.Add(PanelInsert);
			Controls.Add(PanelBottom);
			Controls.Add(Panel1);
			Controls.Add(PanelTop);
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			Location = new System.Drawing.Point(1, 58);
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "FHoseList";
			ShowIcon = false;
			ShowInTaskbar = false;
			StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			Text = "Create Hose Assembly List";
			Panel1.ResumeLayout(false);
			Panel1.PerformLayout();
			((System.ComponentModel.ISupportInitialize) DataGridHoseList).EndInit();
			PanelTop.ResumeLayout(false);
			PanelTop.PerformLayout();
			PanelBottom.ResumeLayout(false);
			Panel2.ResumeLayout(false);
			PanelInsert.ResumeLayout(false);
			ResumeLayout(false);
		}
		internal virtual GroupLine GroupLine2 { get; set; }

		internal virtual GroupLine GroupLine3 { get; set; }

		private RadioButton _RadActivePage;

		internal virtual RadioButton RadActivePage
		{
			get
			{
				return _RadActivePage;
			}
			set
			{
				if (_RadActivePage != null)
				{
					_RadActivePage.CheckedChanged -= RadActivePage_CheckedChanged;
				}
				_RadActivePage = value;
				if (_RadActivePage != null)
				{
					_RadActivePage.CheckedChanged += RadActivePage_CheckedChanged;
				}
			}
		}

		private RadioButton _RadSelect;

		internal virtual RadioButton RadSelect
		{
			get
			{
				return _RadSelect;
			}
			set
			{
				if (_RadSelect != null)
				{
					_RadSelect.CheckedChanged -= RadSelect_CheckedChanged;
				}
				_RadSelect = value;
				if (_RadSelect != null)
				{
					_RadSelect.CheckedChanged += RadSelect_CheckedChanged;
				}
			}
		}

		internal virtual CheckBox ChkGroupIdentical { get; set; }

		private Button _ButtNext;

		internal virtual Button ButtNext
		{
			get
			{
				return _ButtNext;
			}
			set
			{
				if (_ButtNext != null)
				{
					_ButtNext.Click -= ButtNext_Click;
				}
				_ButtNext = value;
				if (_ButtNext != null)
				{
					_ButtNext.Click += ButtNext_Click;
				}
			}
		}

		private Button _ButtCancel;

		internal virtual Button ButtCancel
		{
			get
			{
				return _ButtCancel;
			}
			set
			{
				if (_ButtCancel != null)
				{
					_ButtCancel.Click -= ButtCancel_Click;
				}
				_ButtCancel = value;
				if (_ButtCancel != null)
				{
					_ButtCancel.Click += ButtCancel_Click;
				}
			}
		}

		private Button _ButtBack;

		internal virtual Button ButtBack
		{
			get
			{
				return _ButtBack;
			}
			set
			{
				if (_ButtBack != null)
				{
					_ButtBack.Click -= ButtBack_Click;
				}
				_ButtBack = value;
				if (_ButtBack != null)
				{
					_ButtBack.Click += ButtBack_Click;
				}
			}
		}

		private Button _ButtInsert;

		internal virtual Button ButtInsert
		{
			get
			{
				return _ButtInsert;
			}
			set
			{
				if (_ButtInsert != null)
				{
					_ButtInsert.Click -= ButtInsert_Click;
				}
				_ButtInsert = value;
				if (_ButtInsert != null)
				{
					_ButtInsert.Click += ButtInsert_Click;
				}
			}
		}

		private DataGridView _DataGridHoseList;

		internal virtual DataGridView DataGridHoseList
		{
			get
			{
				return _DataGridHoseList;
			}
			set
			{
				if (_DataGridHoseList != null)
				{
					_DataGridHoseList.Sorted -= DataGridHoseList_SortedHandler;
					_DataGridHoseList.SelectionChanged -= DataGridHoseList_SelectionChanged;
				}
				_DataGridHoseList = value;
				if (_DataGridHoseList != null)
				{
					_DataGridHoseList.Sorted += DataGridHoseList_SortedHandler;
					_DataGridHoseList.SelectionChanged += DataGridHoseList_SelectionChanged;
				}
			}
		}

		private Button _ButtDown;

		internal virtual Button ButtDown
		{
			get
			{
				return _ButtDown;
			}
			set
			{
				if (_ButtDown != null)
				{
					_ButtDown.Click -= ButtDown_Click;
				}
				_ButtDown = value;
				if (_ButtDown != null)
				{
					_ButtDown.Click += ButtDown_Click;
				}
			}
		}

		private Button _ButtUp;

		internal virtual Button ButtUp
		{
			get
			{
				return _ButtUp;
			}
			set
			{
				if (_ButtUp != null)
				{
					_ButtUp.Click -= ButtUp_Click;
				}
				_ButtUp = value;
				if (_ButtUp != null)
				{
					_ButtUp.Click += ButtUp_Click;
				}
			}
		}

		private Button _ButtDelete;

		internal virtual Button ButtDelete
		{
			get
			{
				return _ButtDelete;
			}
			set
			{
				if (_ButtDelete != null)
				{
					_ButtDelete.Click -= ButtDelete_Click;
				}
				_ButtDelete = value;
				if (_ButtDelete != null)
				{
					_ButtDelete.Click += ButtDelete_Click;
				}
			}
		}

		internal virtual Panel PanelBottom { get; set; }

		internal virtual Panel Panel1 { get; set; }

		internal virtual Panel PanelTop { get; set; }

		internal virtual Label Label2 { get; set; }

		internal virtual Label Label1 { get; set; }

		private Button _ButtTopCancel;

		internal virtual Button ButtTopCancel
		{
			get
			{
				return _ButtTopCancel;
			}
			set
			{
				if (_ButtTopCancel != null)
				{
					_ButtTopCancel.Click -= buttCancelTop_Click;
				}
				_ButtTopCancel = value;
				if (_ButtTopCancel != null)
				{
					_ButtTopCancel.Click += buttCancelTop_Click;
				}
			}
		}

		internal virtual Panel Panel2 { get; set; }

		internal virtual Panel PanelInsert { get; set; }

		private Button _buttCancelCreate;

		internal virtual Button buttCancelCreate
		{
			get
			{
				return _buttCancelCreate;
			}
			set
			{
				if (_buttCancelCreate != null)
				{
					_buttCancelCreate.Click -= ButtCancel_Click;
				}
				_buttCancelCreate = value;
				if (_buttCancelCreate != null)
				{
					_buttCancelCreate.Click += ButtCancel_Click;
				}
			}
		}

		internal virtual Label lblPropmpt { get; set; }

		internal virtual Label lblStatus { get; set; }

		internal virtual ComboBox cmbFormats { get; set; }

		internal virtual GroupLine GroupLine4 { get; set; }

		private Button _ButtExporttoExcel;

		internal virtual Button ButtExporttoExcel
		{
			get
			{
				return _ButtExporttoExcel;
			}
			set
			{
				if (_ButtExporttoExcel != null)
				{
					_ButtExporttoExcel.Click -= ButtExporttoExcel_Click;
				}
				_ButtExporttoExcel = value;
				if (_ButtExporttoExcel != null)
				{
					_ButtExporttoExcel.Click += ButtExporttoExcel_Click;
				}
			}
		}

		internal virtual SaveFileDialog SaveFileDialog1 { get; set; }

		internal virtual ToolTip ToolTip1 { get; set; }
	}
}
