namespace Jalvanor.NBM_TS
{
    partial class TaskViewDeviceInfo
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelMain = new System.Windows.Forms.Panel();
            this.panelRight = new System.Windows.Forms.Panel();
            this.panelLeft = new System.Windows.Forms.Panel();
            this.labelDevInfoReadOut = new LabelWithBorders();
            this.panelWhiteBG.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelWhiteBG
            // 
            this.panelWhiteBG.Controls.Add(this.panelMain);
            this.panelWhiteBG.Controls.SetChildIndex(this.panelMain, 0);
            // 
            // panelMain
            // 
            this.panelMain.AutoScroll = true;
            this.panelMain.BackColor = System.Drawing.Color.White;
            this.panelMain.Controls.Add(this.panelRight);
            this.panelMain.Controls.Add(this.panelLeft);
            this.panelMain.Controls.Add(this.labelDevInfoReadOut);
            this.panelMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelMain.Location = new System.Drawing.Point(0, 23);
            this.panelMain.Name = "panelMain";
            this.panelMain.Size = new System.Drawing.Size(770, 457);
            this.panelMain.TabIndex = 1;
            // 
            // panelRight
            // 
            this.panelRight.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.panelRight.Location = new System.Drawing.Point(253, 30);
            this.panelRight.Margin = new System.Windows.Forms.Padding(0);
            this.panelRight.Name = "panelRight";
            this.panelRight.Size = new System.Drawing.Size(517, 168);
            this.panelRight.TabIndex = 2;
            // 
            // panelLeft
            // 
            this.panelLeft.Location = new System.Drawing.Point(0, 30);
            this.panelLeft.Margin = new System.Windows.Forms.Padding(0);
            this.panelLeft.Name = "panelLeft";
            this.panelLeft.Size = new System.Drawing.Size(253, 168);
            this.panelLeft.TabIndex = 1;
            // 
            // labelDevInfoReadOut
            // 
            this.labelDevInfoReadOut.BorderBottom = true;
            this.labelDevInfoReadOut.BorderBottomLineColor = System.Drawing.Color.Gray;
            this.labelDevInfoReadOut.BorderRight = false;
            this.labelDevInfoReadOut.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDevInfoReadOut.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDevInfoReadOut.Location = new System.Drawing.Point(0, 0);
            this.labelDevInfoReadOut.Margin = new System.Windows.Forms.Padding(0);
            this.labelDevInfoReadOut.Name = "labelDevInfoReadOut";
            this.labelDevInfoReadOut.Padding = new System.Windows.Forms.Padding(10, 10, 0, 0);
            this.labelDevInfoReadOut.Size = new System.Drawing.Size(770, 30);
            this.labelDevInfoReadOut.TabIndex = 0;
            this.labelDevInfoReadOut.Text = "labelDevInfoReadOut";
            // 
            // TaskViewDeviceInfo
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "TaskViewDeviceInfo";
            this.Load += new System.EventHandler(this.TaskViewDeviceInfo_Load);
            this.panelWhiteBG.ResumeLayout(false);
            this.panelWhiteBG.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panelMain;
        private LabelWithBorders labelDevInfoReadOut;
        private System.Windows.Forms.Panel panelRight;
        private System.Windows.Forms.Panel panelLeft;
    }
}
