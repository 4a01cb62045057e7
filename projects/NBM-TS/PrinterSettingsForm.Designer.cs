namespace Jalvanor.NBM_TS {
    partial class PrinterSettingsForm {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.buttonOK = new DevComponents.DotNetBar.ButtonX();
            this.buttonPrinterProperties = new DevComponents.DotNetBar.ButtonX();
            this.groupBoxPrinter = new System.Windows.Forms.GroupBox();
            this.labelPrinterStatusVal = new System.Windows.Forms.Label();
            this.labelPrinterStatus = new System.Windows.Forms.Label();
            this.comboboxPrinters = new Combobox();
            this.labelPrinterName = new System.Windows.Forms.Label();
            this.buttonCancel = new DevComponents.DotNetBar.ButtonX();
            this.panel1 = new System.Windows.Forms.Panel();
            this.groupBoxPrinter.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonOK
            // 
            this.buttonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            // 
            // 
            // 
            this.buttonOK.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOK.Location = new System.Drawing.Point(249, 128);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(75, 23);
            this.buttonOK.TabIndex = 0;
            this.buttonOK.Text = "buttonOK";
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // buttonPrinterProperties
            // 
            this.buttonPrinterProperties.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonPrinterProperties.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            // 
            // 
            // 
            this.buttonPrinterProperties.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonPrinterProperties.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonPrinterProperties.Location = new System.Drawing.Point(283, 19);
            this.buttonPrinterProperties.Name = "buttonPrinterProperties";
            this.buttonPrinterProperties.Size = new System.Drawing.Size(108, 23);
            this.buttonPrinterProperties.TabIndex = 3;
            this.buttonPrinterProperties.Text = "buttonPrinterProperties";
            this.buttonPrinterProperties.Click += new System.EventHandler(this.buttonPrinterProperties_Click);
            // 
            // groupBoxPrinter
            // 
            this.groupBoxPrinter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxPrinter.Controls.Add(this.labelPrinterStatusVal);
            this.groupBoxPrinter.Controls.Add(this.labelPrinterStatus);
            this.groupBoxPrinter.Controls.Add(this.comboboxPrinters);
            this.groupBoxPrinter.Controls.Add(this.buttonPrinterProperties);
            this.groupBoxPrinter.Controls.Add(this.labelPrinterName);
            this.groupBoxPrinter.Location = new System.Drawing.Point(12, 12);
            this.groupBoxPrinter.Name = "groupBoxPrinter";
            this.groupBoxPrinter.Size = new System.Drawing.Size(402, 100);
            this.groupBoxPrinter.TabIndex = 4;
            this.groupBoxPrinter.TabStop = false;
            this.groupBoxPrinter.Text = "groupBoxPrinter";
            // 
            // labelPrinterStatusVal
            // 
            this.labelPrinterStatusVal.AutoSize = true;
            this.labelPrinterStatusVal.Location = new System.Drawing.Point(75, 59);
            this.labelPrinterStatusVal.Name = "labelPrinterStatusVal";
            this.labelPrinterStatusVal.Size = new System.Drawing.Size(104, 13);
            this.labelPrinterStatusVal.TabIndex = 6;
            this.labelPrinterStatusVal.Text = "labelPrinterStatusVal";
            // 
            // labelPrinterStatus
            // 
            this.labelPrinterStatus.AutoSize = true;
            this.labelPrinterStatus.Location = new System.Drawing.Point(12, 59);
            this.labelPrinterStatus.Name = "labelPrinterStatus";
            this.labelPrinterStatus.Size = new System.Drawing.Size(40, 13);
            this.labelPrinterStatus.TabIndex = 5;
            this.labelPrinterStatus.Text = "Status:";
            // 
            // comboboxPrinters
            // 
            this.comboboxPrinters.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.comboboxPrinters.BackColor = System.Drawing.Color.Gainsboro;
            this.comboboxPrinters.BorderBottom = false;
            this.comboboxPrinters.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxPrinters.Location = new System.Drawing.Point(75, 20);
            this.comboboxPrinters.Name = "comboboxPrinters";
            this.comboboxPrinters.SelectedValue = null;
            this.comboboxPrinters.Size = new System.Drawing.Size(202, 21);
            this.comboboxPrinters.TabIndex = 0;
            this.comboboxPrinters.SelectedComboboxItemChanged += new SelectedComboboxItemChangedDelegate(this.comboboxPrinters_SelectedComboboxItemChanged);
            // 
            // labelPrinterName
            // 
            this.labelPrinterName.AutoSize = true;
            this.labelPrinterName.Location = new System.Drawing.Point(9, 23);
            this.labelPrinterName.Name = "labelPrinterName";
            this.labelPrinterName.Size = new System.Drawing.Size(87, 13);
            this.labelPrinterName.TabIndex = 4;
            this.labelPrinterName.Text = "labelPrinterName";
            // 
            // buttonCancel
            // 
            this.buttonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            // 
            // 
            // 
            this.buttonCancel.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(339, 128);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 5;
            this.buttonCancel.Text = "buttonCancel";
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.groupBoxPrinter);
            this.panel1.Controls.Add(this.buttonOK);
            this.panel1.Controls.Add(this.buttonCancel);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(427, 163);
            this.panel1.TabIndex = 6;
            // 
            // PrinterSettingsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(427, 163);
            this.Controls.Add(this.panel1);
            this.ForeColor = System.Drawing.Color.Black;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PrinterSettingsForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "PrinterSettingsForm";
            this.Load += new System.EventHandler(this.PrinterSettingsForm_Load);
            this.groupBoxPrinter.ResumeLayout(false);
            this.groupBoxPrinter.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private DevComponents.DotNetBar.ButtonX buttonOK;
        private DevComponents.DotNetBar.ButtonX buttonPrinterProperties;
        private Combobox comboboxPrinters;
        private System.Windows.Forms.GroupBox groupBoxPrinter;
        private System.Windows.Forms.Label labelPrinterName;
        private DevComponents.DotNetBar.ButtonX buttonCancel;
        private System.Windows.Forms.Label labelPrinterStatusVal;
        private System.Windows.Forms.Label labelPrinterStatus;
        private System.Windows.Forms.Panel panel1;


    }
}
