using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS {
    public partial class IndexBase {
        /// <summary>
        /// Disposes resources used by this control.
        /// </summary>
        protected override void Dispose( bool disposing ) {
            if( disposing && components != null ) {
                components.Dispose();
            }
            base.Dispose( disposing );
        }


        #region Form Designer generated code

		/// <summary>
		/// Designer supported method - the contents of this method
		/// may NOT be modified by the code editor
		/// </summary>
		private void InitializeComponent() {
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
			this.panelInfo1 = new System.Windows.Forms.Panel();
			this.panelInfo3 = new System.Windows.Forms.Panel();
			this.panelInfo4 = new System.Windows.Forms.Panel();
			this.labelIndexInfoB5 = new Jalvanor.NBM_TS.LabelWithBorders();
			this.buttonB5 = new DevComponents.DotNetBar.ButtonX();
			this.labelIndexInfoB4 = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelIndexInfoB3 = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelIndexInfoB2 = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelIndexInfoB1 = new Jalvanor.NBM_TS.LabelWithBorders();
			this.panelInfo2 = new System.Windows.Forms.Panel();
			this.buttonIndexStop = new DevComponents.DotNetBar.ButtonX();
			this.buttonIndexPlay = new DevComponents.DotNetBar.ButtonX();
			this.labelIndexInfoA5 = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelIndexInfoA4 = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelIndexInfoA3 = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelIndexInfoA2 = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelIndexInfoA1 = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelIndexToggle = new System.Windows.Forms.Label();
			this.labelIndexSelectAll = new System.Windows.Forms.Label();
			this.panelButtons = new DevComponents.DotNetBar.PanelEx();
			this.buttonSelectAll = new DevComponents.DotNetBar.ButtonX();
			this.buttonToggle = new DevComponents.DotNetBar.ButtonX();
			this.dataGridViewIndex = new Jalvanor.NBM_TS.DataGridView01();
			this.ColumnIndexSel = new System.Windows.Forms.DataGridViewCheckBoxColumn();
			this.ColumnIndexIndex = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnIndexSub = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnIndexInfo = new System.Windows.Forms.DataGridViewImageColumn();
			this.ColumnIndexMode = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnIndexDateTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnIndexSN = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnIndexComment = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.panelInfo1.SuspendLayout();
			this.panelInfo3.SuspendLayout();
			this.panelInfo4.SuspendLayout();
			this.panelInfo2.SuspendLayout();
			this.panelButtons.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewIndex)).BeginInit();
			this.SuspendLayout();
			// 
			// panelInfo1
			// 
			this.panelInfo1.Controls.Add(this.panelInfo3);
			this.panelInfo1.Controls.Add(this.panelInfo2);
			this.panelInfo1.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelInfo1.Location = new System.Drawing.Point(0, 0);
			this.panelInfo1.Margin = new System.Windows.Forms.Padding(0);
			this.panelInfo1.Name = "panelInfo1";
			this.panelInfo1.Size = new System.Drawing.Size(450, 195);
			this.panelInfo1.TabIndex = 7;
			// 
			// panelInfo3
			// 
			this.panelInfo3.Controls.Add(this.panelInfo4);
			this.panelInfo3.Controls.Add(this.labelIndexInfoB4);
			this.panelInfo3.Controls.Add(this.labelIndexInfoB3);
			this.panelInfo3.Controls.Add(this.labelIndexInfoB2);
			this.panelInfo3.Controls.Add(this.labelIndexInfoB1);
			this.panelInfo3.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelInfo3.Location = new System.Drawing.Point(158, 0);
			this.panelInfo3.Margin = new System.Windows.Forms.Padding(0);
			this.panelInfo3.Name = "panelInfo3";
			this.panelInfo3.Size = new System.Drawing.Size(292, 195);
			this.panelInfo3.TabIndex = 8;
			// 
			// panelInfo4
			// 
			this.panelInfo4.Controls.Add(this.labelIndexInfoB5);
			this.panelInfo4.Controls.Add(this.buttonB5);
			this.panelInfo4.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelInfo4.Location = new System.Drawing.Point(0, 124);
			this.panelInfo4.Margin = new System.Windows.Forms.Padding(0);
			this.panelInfo4.Name = "panelInfo4";
			this.panelInfo4.Size = new System.Drawing.Size(292, 31);
			this.panelInfo4.TabIndex = 6;
			// 
			// labelIndexInfoB5
			// 
			this.labelIndexInfoB5.AutoEllipsis = true;
			this.labelIndexInfoB5.BackColor = System.Drawing.Color.LightGray;
			this.labelIndexInfoB5.BorderBottom = false;
			this.labelIndexInfoB5.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelIndexInfoB5.BorderRight = false;
			this.labelIndexInfoB5.BorderRightLineColor = System.Drawing.Color.White;
			this.labelIndexInfoB5.Dock = System.Windows.Forms.DockStyle.Fill;
			this.labelIndexInfoB5.Location = new System.Drawing.Point(0, 0);
			this.labelIndexInfoB5.Margin = new System.Windows.Forms.Padding(0);
			this.labelIndexInfoB5.Name = "labelIndexInfoB5";
			this.labelIndexInfoB5.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.labelIndexInfoB5.Size = new System.Drawing.Size(262, 31);
			this.labelIndexInfoB5.TabIndex = 5;
			this.labelIndexInfoB5.Text = "labelIndexInfoB5";
			// 
			// buttonB5
			// 
			this.buttonB5.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonB5.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonB5.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
			this.buttonB5.Dock = System.Windows.Forms.DockStyle.Right;
			this.buttonB5.Location = new System.Drawing.Point(262, 0);
			this.buttonB5.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.buttonB5.Name = "buttonB5";
			this.buttonB5.Size = new System.Drawing.Size(30, 31);
			this.buttonB5.TabIndex = 0;
			this.buttonB5.Text = "...";
			this.buttonB5.Click += new System.EventHandler(this.buttonB5_Click);
			// 
			// labelIndexInfoB4
			// 
			this.labelIndexInfoB4.AutoEllipsis = true;
			this.labelIndexInfoB4.BackColor = System.Drawing.Color.LightGray;
			this.labelIndexInfoB4.BorderBottom = true;
			this.labelIndexInfoB4.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelIndexInfoB4.BorderRight = false;
			this.labelIndexInfoB4.BorderRightLineColor = System.Drawing.Color.White;
			this.labelIndexInfoB4.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelIndexInfoB4.Location = new System.Drawing.Point(0, 93);
			this.labelIndexInfoB4.Margin = new System.Windows.Forms.Padding(0);
			this.labelIndexInfoB4.Name = "labelIndexInfoB4";
			this.labelIndexInfoB4.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.labelIndexInfoB4.Size = new System.Drawing.Size(292, 31);
			this.labelIndexInfoB4.TabIndex = 5;
			this.labelIndexInfoB4.Text = "labelIndexInfoB4";
			// 
			// labelIndexInfoB3
			// 
			this.labelIndexInfoB3.AutoEllipsis = true;
			this.labelIndexInfoB3.BackColor = System.Drawing.Color.LightGray;
			this.labelIndexInfoB3.BorderBottom = true;
			this.labelIndexInfoB3.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelIndexInfoB3.BorderRight = false;
			this.labelIndexInfoB3.BorderRightLineColor = System.Drawing.Color.White;
			this.labelIndexInfoB3.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelIndexInfoB3.Location = new System.Drawing.Point(0, 62);
			this.labelIndexInfoB3.Margin = new System.Windows.Forms.Padding(0);
			this.labelIndexInfoB3.Name = "labelIndexInfoB3";
			this.labelIndexInfoB3.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.labelIndexInfoB3.Size = new System.Drawing.Size(292, 31);
			this.labelIndexInfoB3.TabIndex = 4;
			this.labelIndexInfoB3.Text = "labelIndexInfoB3";
			// 
			// labelIndexInfoB2
			// 
			this.labelIndexInfoB2.AutoEllipsis = true;
			this.labelIndexInfoB2.BackColor = System.Drawing.Color.LightGray;
			this.labelIndexInfoB2.BorderBottom = true;
			this.labelIndexInfoB2.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelIndexInfoB2.BorderRight = false;
			this.labelIndexInfoB2.BorderRightLineColor = System.Drawing.Color.White;
			this.labelIndexInfoB2.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelIndexInfoB2.Location = new System.Drawing.Point(0, 31);
			this.labelIndexInfoB2.Margin = new System.Windows.Forms.Padding(0);
			this.labelIndexInfoB2.Name = "labelIndexInfoB2";
			this.labelIndexInfoB2.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.labelIndexInfoB2.Size = new System.Drawing.Size(292, 31);
			this.labelIndexInfoB2.TabIndex = 3;
			this.labelIndexInfoB2.Text = "labelIndexInfoB2";
			// 
			// labelIndexInfoB1
			// 
			this.labelIndexInfoB1.AutoEllipsis = true;
			this.labelIndexInfoB1.BackColor = System.Drawing.Color.LightGray;
			this.labelIndexInfoB1.BorderBottom = true;
			this.labelIndexInfoB1.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelIndexInfoB1.BorderRight = false;
			this.labelIndexInfoB1.BorderRightLineColor = System.Drawing.Color.White;
			this.labelIndexInfoB1.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelIndexInfoB1.Location = new System.Drawing.Point(0, 0);
			this.labelIndexInfoB1.Margin = new System.Windows.Forms.Padding(0);
			this.labelIndexInfoB1.Name = "labelIndexInfoB1";
			this.labelIndexInfoB1.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.labelIndexInfoB1.Size = new System.Drawing.Size(292, 31);
			this.labelIndexInfoB1.TabIndex = 1;
			this.labelIndexInfoB1.Text = "labelIndexInfoB1";
			// 
			// panelInfo2
			// 
			this.panelInfo2.Controls.Add(this.buttonIndexStop);
			this.panelInfo2.Controls.Add(this.buttonIndexPlay);
			this.panelInfo2.Controls.Add(this.labelIndexInfoA5);
			this.panelInfo2.Controls.Add(this.labelIndexInfoA4);
			this.panelInfo2.Controls.Add(this.labelIndexInfoA3);
			this.panelInfo2.Controls.Add(this.labelIndexInfoA2);
			this.panelInfo2.Controls.Add(this.labelIndexInfoA1);
			this.panelInfo2.Dock = System.Windows.Forms.DockStyle.Left;
			this.panelInfo2.Location = new System.Drawing.Point(0, 0);
			this.panelInfo2.Margin = new System.Windows.Forms.Padding(0);
			this.panelInfo2.Name = "panelInfo2";
			this.panelInfo2.Size = new System.Drawing.Size(158, 195);
			this.panelInfo2.TabIndex = 9;
			// 
			// buttonIndexStop
			// 
			this.buttonIndexStop.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonIndexStop.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonIndexStop.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
			this.buttonIndexStop.Enabled = false;
			this.buttonIndexStop.Location = new System.Drawing.Point(50, 158);
			this.buttonIndexStop.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.buttonIndexStop.Name = "buttonIndexStop";
			this.buttonIndexStop.Size = new System.Drawing.Size(33, 34);
			this.buttonIndexStop.TabIndex = 8;
			this.buttonIndexStop.Text = "Stop";
			this.buttonIndexStop.Click += new System.EventHandler(this.StopInfoButton_Click);
			// 
			// buttonIndexPlay
			// 
			this.buttonIndexPlay.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonIndexPlay.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonIndexPlay.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
			this.buttonIndexPlay.Enabled = false;
			this.buttonIndexPlay.Location = new System.Drawing.Point(6, 158);
			this.buttonIndexPlay.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.buttonIndexPlay.Name = "buttonIndexPlay";
			this.buttonIndexPlay.Size = new System.Drawing.Size(33, 34);
			this.buttonIndexPlay.TabIndex = 7;
			this.buttonIndexPlay.Text = "Play";
			this.buttonIndexPlay.Click += new System.EventHandler(this.PlayInfoButton_Click);
			// 
			// labelIndexInfoA5
			// 
			this.labelIndexInfoA5.AutoEllipsis = true;
			this.labelIndexInfoA5.BackColor = System.Drawing.Color.White;
			this.labelIndexInfoA5.BorderBottom = false;
			this.labelIndexInfoA5.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelIndexInfoA5.BorderRight = false;
			this.labelIndexInfoA5.BorderRightLineColor = System.Drawing.Color.White;
			this.labelIndexInfoA5.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelIndexInfoA5.Location = new System.Drawing.Point(0, 124);
			this.labelIndexInfoA5.Margin = new System.Windows.Forms.Padding(0);
			this.labelIndexInfoA5.Name = "labelIndexInfoA5";
			this.labelIndexInfoA5.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.labelIndexInfoA5.Size = new System.Drawing.Size(158, 31);
			this.labelIndexInfoA5.TabIndex = 6;
			this.labelIndexInfoA5.Text = "labelIndexInfoA5";
			// 
			// labelIndexInfoA4
			// 
			this.labelIndexInfoA4.AutoEllipsis = true;
			this.labelIndexInfoA4.BackColor = System.Drawing.Color.White;
			this.labelIndexInfoA4.BorderBottom = true;
			this.labelIndexInfoA4.BorderBottomLineColor = System.Drawing.Color.LightGray;
			this.labelIndexInfoA4.BorderRight = false;
			this.labelIndexInfoA4.BorderRightLineColor = System.Drawing.Color.White;
			this.labelIndexInfoA4.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelIndexInfoA4.Location = new System.Drawing.Point(0, 93);
			this.labelIndexInfoA4.Margin = new System.Windows.Forms.Padding(0);
			this.labelIndexInfoA4.Name = "labelIndexInfoA4";
			this.labelIndexInfoA4.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.labelIndexInfoA4.Size = new System.Drawing.Size(158, 31);
			this.labelIndexInfoA4.TabIndex = 6;
			this.labelIndexInfoA4.Text = "labelIndexInfoA4";
			// 
			// labelIndexInfoA3
			// 
			this.labelIndexInfoA3.AutoEllipsis = true;
			this.labelIndexInfoA3.BackColor = System.Drawing.Color.White;
			this.labelIndexInfoA3.BorderBottom = true;
			this.labelIndexInfoA3.BorderBottomLineColor = System.Drawing.Color.LightGray;
			this.labelIndexInfoA3.BorderRight = false;
			this.labelIndexInfoA3.BorderRightLineColor = System.Drawing.Color.White;
			this.labelIndexInfoA3.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelIndexInfoA3.Location = new System.Drawing.Point(0, 62);
			this.labelIndexInfoA3.Margin = new System.Windows.Forms.Padding(0);
			this.labelIndexInfoA3.Name = "labelIndexInfoA3";
			this.labelIndexInfoA3.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.labelIndexInfoA3.Size = new System.Drawing.Size(158, 31);
			this.labelIndexInfoA3.TabIndex = 5;
			this.labelIndexInfoA3.Text = "labelIndexInfoA3";
			// 
			// labelIndexInfoA2
			// 
			this.labelIndexInfoA2.AutoEllipsis = true;
			this.labelIndexInfoA2.BackColor = System.Drawing.Color.White;
			this.labelIndexInfoA2.BorderBottom = true;
			this.labelIndexInfoA2.BorderBottomLineColor = System.Drawing.Color.LightGray;
			this.labelIndexInfoA2.BorderRight = false;
			this.labelIndexInfoA2.BorderRightLineColor = System.Drawing.Color.White;
			this.labelIndexInfoA2.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelIndexInfoA2.Location = new System.Drawing.Point(0, 31);
			this.labelIndexInfoA2.Margin = new System.Windows.Forms.Padding(0);
			this.labelIndexInfoA2.Name = "labelIndexInfoA2";
			this.labelIndexInfoA2.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.labelIndexInfoA2.Size = new System.Drawing.Size(158, 31);
			this.labelIndexInfoA2.TabIndex = 2;
			this.labelIndexInfoA2.Text = "labelIndexInfoA2";
			// 
			// labelIndexInfoA1
			// 
			this.labelIndexInfoA1.AutoEllipsis = true;
			this.labelIndexInfoA1.BackColor = System.Drawing.Color.White;
			this.labelIndexInfoA1.BorderBottom = true;
			this.labelIndexInfoA1.BorderBottomLineColor = System.Drawing.Color.LightGray;
			this.labelIndexInfoA1.BorderRight = false;
			this.labelIndexInfoA1.BorderRightLineColor = System.Drawing.Color.White;
			this.labelIndexInfoA1.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelIndexInfoA1.Location = new System.Drawing.Point(0, 0);
			this.labelIndexInfoA1.Margin = new System.Windows.Forms.Padding(0);
			this.labelIndexInfoA1.Name = "labelIndexInfoA1";
			this.labelIndexInfoA1.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.labelIndexInfoA1.Size = new System.Drawing.Size(158, 31);
			this.labelIndexInfoA1.TabIndex = 0;
			this.labelIndexInfoA1.Text = "labelIndexInfoA1";
			// 
			// labelIndexToggle
			// 
			this.labelIndexToggle.AutoSize = true;
			this.labelIndexToggle.Location = new System.Drawing.Point(76, 98);
			this.labelIndexToggle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.labelIndexToggle.Name = "labelIndexToggle";
			this.labelIndexToggle.Size = new System.Drawing.Size(129, 20);
			this.labelIndexToggle.TabIndex = 3;
			this.labelIndexToggle.Text = "labelIndexToggle";
			// 
			// labelIndexSelectAll
			// 
			this.labelIndexSelectAll.AutoSize = true;
			this.labelIndexSelectAll.Location = new System.Drawing.Point(76, 26);
			this.labelIndexSelectAll.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.labelIndexSelectAll.Name = "labelIndexSelectAll";
			this.labelIndexSelectAll.Size = new System.Drawing.Size(143, 20);
			this.labelIndexSelectAll.TabIndex = 1;
			this.labelIndexSelectAll.Text = "labelIndexSelectAll";
			// 
			// panelButtons
			// 
			this.panelButtons.CanvasColor = System.Drawing.SystemColors.Control;
			this.panelButtons.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.panelButtons.ColorScheme.ItemDesignTimeBorder = System.Drawing.Color.Black;
			this.panelButtons.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.panelButtons.Controls.Add(this.labelIndexToggle);
			this.panelButtons.Controls.Add(this.buttonSelectAll);
			this.panelButtons.Controls.Add(this.buttonToggle);
			this.panelButtons.Controls.Add(this.labelIndexSelectAll);
			this.panelButtons.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelButtons.Location = new System.Drawing.Point(0, 519);
			this.panelButtons.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.panelButtons.Name = "panelButtons";
			this.panelButtons.Size = new System.Drawing.Size(450, 146);
			this.panelButtons.Style.Alignment = System.Drawing.StringAlignment.Center;
			this.panelButtons.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground;
			this.panelButtons.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2;
			this.panelButtons.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
			this.panelButtons.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder;
			this.panelButtons.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
			this.panelButtons.Style.GradientAngle = 90;
			this.panelButtons.TabIndex = 9;
			// 
			// buttonSelectAll
			// 
			this.buttonSelectAll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonSelectAll.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonSelectAll.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
			this.buttonSelectAll.Location = new System.Drawing.Point(4, 5);
			this.buttonSelectAll.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.buttonSelectAll.Name = "buttonSelectAll";
			this.buttonSelectAll.Size = new System.Drawing.Size(62, 63);
			this.buttonSelectAll.TabIndex = 0;
			this.buttonSelectAll.Text = "All";
			this.buttonSelectAll.Click += new System.EventHandler(this.ButtonSelectAll_Click);
			// 
			// buttonToggle
			// 
			this.buttonToggle.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonToggle.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonToggle.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
			this.buttonToggle.Location = new System.Drawing.Point(4, 77);
			this.buttonToggle.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.buttonToggle.Name = "buttonToggle";
			this.buttonToggle.Size = new System.Drawing.Size(62, 63);
			this.buttonToggle.TabIndex = 2;
			this.buttonToggle.Text = "Toggle";
			this.buttonToggle.Click += new System.EventHandler(this.ButtonToggle_Click);
			// 
			// dataGridViewIndex
			// 
			this.dataGridViewIndex.AllowUserToAddRows = false;
			this.dataGridViewIndex.AllowUserToDeleteRows = false;
			this.dataGridViewIndex.AllowUserToOrderColumns = true;
			this.dataGridViewIndex.AllowUserToResizeRows = false;
			this.dataGridViewIndex.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
			this.dataGridViewIndex.BackgroundColor = System.Drawing.Color.White;
			this.dataGridViewIndex.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.dataGridViewIndex.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable;
			dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.dataGridViewIndex.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
			this.dataGridViewIndex.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridViewIndex.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColumnIndexSel,
            this.ColumnIndexIndex,
            this.ColumnIndexSub,
            this.ColumnIndexInfo,
            this.ColumnIndexMode,
            this.ColumnIndexDateTime,
            this.ColumnIndexSN,
            this.ColumnIndexComment});
			dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle2.BackColor = System.Drawing.Color.White;
			dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dataGridViewIndex.DefaultCellStyle = dataGridViewCellStyle2;
			this.dataGridViewIndex.Dock = System.Windows.Forms.DockStyle.Fill;
			this.dataGridViewIndex.EnableHeadersVisualStyles = false;
			this.dataGridViewIndex.GridColor = System.Drawing.Color.DarkGray;
			this.dataGridViewIndex.Location = new System.Drawing.Point(0, 195);
			this.dataGridViewIndex.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.dataGridViewIndex.Name = "dataGridViewIndex";
			this.dataGridViewIndex.ReadOnly = true;
			this.dataGridViewIndex.RowHeadersVisible = false;
			this.dataGridViewIndex.RowTemplate.Height = 18;
			this.dataGridViewIndex.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dataGridViewIndex.ShowCellErrors = false;
			this.dataGridViewIndex.ShowEditingIcon = false;
			this.dataGridViewIndex.ShowRowErrors = false;
			this.dataGridViewIndex.Size = new System.Drawing.Size(450, 324);
			this.dataGridViewIndex.TabIndex = 2;
			this.dataGridViewIndex.ColumnHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridViewIndex_ColumnHeaderMouseClick);
			this.dataGridViewIndex.SizeChanged += new System.EventHandler(this.dataGridViewIndex_SizeChanged);
			this.dataGridViewIndex.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dataGridViewIndex_CellFormatting);
			this.dataGridViewIndex.SelectionChanged += new System.EventHandler(this.dataGridViewIndex_SelectionChanged);
			// 
			// ColumnIndexSel
			// 
			this.ColumnIndexSel.DataPropertyName = "Selected";
			this.ColumnIndexSel.HeaderText = "ColumnIndexSel";
			this.ColumnIndexSel.Name = "ColumnIndexSel";
			this.ColumnIndexSel.ReadOnly = true;
			this.ColumnIndexSel.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.ColumnIndexSel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
			// 
			// ColumnIndexIndex
			// 
			this.ColumnIndexIndex.DataPropertyName = "Index";
			this.ColumnIndexIndex.HeaderText = "ColumnIndexIndex";
			this.ColumnIndexIndex.Name = "ColumnIndexIndex";
			this.ColumnIndexIndex.ReadOnly = true;
			this.ColumnIndexIndex.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
			// 
			// ColumnIndexSub
			// 
			this.ColumnIndexSub.DataPropertyName = "Sub";
			this.ColumnIndexSub.HeaderText = "ColumnIndexSub";
			this.ColumnIndexSub.Name = "ColumnIndexSub";
			this.ColumnIndexSub.ReadOnly = true;
			this.ColumnIndexSub.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
			// 
			// ColumnIndexInfo
			// 
			this.ColumnIndexInfo.DataPropertyName = "Info";
			this.ColumnIndexInfo.HeaderText = "ColumnIndexInfo";
			this.ColumnIndexInfo.Name = "ColumnIndexInfo";
			this.ColumnIndexInfo.ReadOnly = true;
			this.ColumnIndexInfo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
			// 
			// ColumnIndexMode
			// 
			this.ColumnIndexMode.DataPropertyName = "Mode";
			this.ColumnIndexMode.HeaderText = "ColumnIndexMode";
			this.ColumnIndexMode.Name = "ColumnIndexMode";
			this.ColumnIndexMode.ReadOnly = true;
			this.ColumnIndexMode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
			// 
			// ColumnIndexDateTime
			// 
			this.ColumnIndexDateTime.DataPropertyName = "DateTime";
			this.ColumnIndexDateTime.HeaderText = "ColumnIndexDateTime";
			this.ColumnIndexDateTime.Name = "ColumnIndexDateTime";
			this.ColumnIndexDateTime.ReadOnly = true;
			this.ColumnIndexDateTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
			// 
			// ColumnIndexSN
			// 
			this.ColumnIndexSN.DataPropertyName = "SerialNumber";
			this.ColumnIndexSN.HeaderText = "ColumnIndexSN";
			this.ColumnIndexSN.Name = "ColumnIndexSN";
			this.ColumnIndexSN.ReadOnly = true;
			this.ColumnIndexSN.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
			// 
			// ColumnIndexComment
			// 
			this.ColumnIndexComment.DataPropertyName = "Comment";
			this.ColumnIndexComment.HeaderText = "ColumnIndexComment";
			this.ColumnIndexComment.Name = "ColumnIndexComment";
			this.ColumnIndexComment.ReadOnly = true;
			this.ColumnIndexComment.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
			// 
			// IndexBase
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(9F, 20F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.Transparent;
			this.Controls.Add(this.dataGridViewIndex);
			this.Controls.Add(this.panelInfo1);
			this.Controls.Add(this.panelButtons);
			this.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.Name = "IndexBase";
			this.Size = new System.Drawing.Size(450, 665);
			this.panelInfo1.ResumeLayout(false);
			this.panelInfo3.ResumeLayout(false);
			this.panelInfo4.ResumeLayout(false);
			this.panelInfo2.ResumeLayout(false);
			this.panelButtons.ResumeLayout(false);
			this.panelButtons.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewIndex)).EndInit();
			this.ResumeLayout(false);

		}

		#endregion Designer supported stuff

		#region Controls


		private System.ComponentModel.IContainer components = null;

		// Top rows with labels and info/control buttons
		private LabelWithBorders labelIndexInfoB1;
		private LabelWithBorders labelIndexInfoB2;
		private LabelWithBorders labelIndexInfoB3;
		private LabelWithBorders labelIndexInfoB4;
		private LabelWithBorders labelIndexInfoB5;

		private Panel panelInfo1;
		private Panel panelInfo3;
		private Panel panelInfo2;

		// Grid
		private DataGridView01 dataGridViewIndex;

		// Buttons and labels below grid
		private DevComponents.DotNetBar.ButtonX buttonSelectAll;
		private System.Windows.Forms.Label labelIndexSelectAll;
		private System.Windows.Forms.Label labelIndexToggle;
		private DevComponents.DotNetBar.ButtonX buttonToggle;

		// Left labels and right buttons
		private LabelWithBorders labelIndexInfoA3;
		private LabelWithBorders labelIndexInfoA1;
		private LabelWithBorders labelIndexInfoA2;
		private LabelWithBorders labelIndexInfoA4;
		private LabelWithBorders labelIndexInfoA5;
		private DevComponents.DotNetBar.ButtonX buttonB5;
		private Panel panelInfo4;

        // Audio info
		private DevComponents.DotNetBar.ButtonX buttonIndexPlay;
		private DevComponents.DotNetBar.ButtonX buttonIndexStop;

		private DevComponents.DotNetBar.PanelEx panelButtons;

		// Index columns
		private DataGridViewCheckBoxColumn ColumnIndexSel;
		private DataGridViewTextBoxColumn ColumnIndexIndex;
		private DataGridViewTextBoxColumn ColumnIndexSub;
		private DataGridViewImageColumn ColumnIndexInfo;
		private DataGridViewTextBoxColumn ColumnIndexMode;
		private DataGridViewTextBoxColumn ColumnIndexDateTime;
		private DataGridViewTextBoxColumn ColumnIndexSN;
		private DataGridViewTextBoxColumn ColumnIndexComment;

		#endregion Controls


    }
}
