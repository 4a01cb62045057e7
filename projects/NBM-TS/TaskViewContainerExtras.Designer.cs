namespace Jalvanor.NBM_TS
{
    partial class TaskViewContainerExtras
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
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.timerCheckLangCB = new System.Windows.Forms.Timer(this.components);
            this.panelBG = new DevComponents.DotNetBar.PanelEx();
            this.toolbar1 = new DevComponents.DotNetBar.Bar();
            this.ribbonBarSet = new DevComponents.DotNetBar.ItemContainer();
            this.itemContainerSet1 = new DevComponents.DotNetBar.ItemContainer();
            this.labelItemSet = new DevComponents.DotNetBar.LabelItem();
            this.itemContainerSet2 = new DevComponents.DotNetBar.ItemContainer();
            this.comboBoxItemLang = new DevComponents.DotNetBar.ComboBoxItem();
            this.labelItemLang = new DevComponents.DotNetBar.LabelItem();
            this.buttonItemPreferences = new DevComponents.DotNetBar.ButtonItem();
            this.ribbonBarUpdate = new DevComponents.DotNetBar.ItemContainer();
            this.itemContainerUpdate1 = new DevComponents.DotNetBar.ItemContainer();
            this.labelItemUpdate = new DevComponents.DotNetBar.LabelItem();
            this.itemContainerUpdate2 = new DevComponents.DotNetBar.ItemContainer();
            this.buttonItemNBMInternet = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemFWUpdate = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemUnlockOptions = new DevComponents.DotNetBar.ButtonItem();
            this.ribbonBarInfo = new DevComponents.DotNetBar.ItemContainer();
            this.itemContainerInfo1 = new DevComponents.DotNetBar.ItemContainer();
            this.itemContainerInfo2 = new DevComponents.DotNetBar.ItemContainer();
            this.buttonItemInfo = new DevComponents.DotNetBar.ButtonItem();
            this.labelItemInfo = new DevComponents.DotNetBar.LabelItem();
            ((System.ComponentModel.ISupportInitialize)(this.toolbar1)).BeginInit();
            this.SuspendLayout();
            // 
            // timerCheckLangCB
            // 
            this.timerCheckLangCB.Interval = 75;
            this.timerCheckLangCB.Tick += new System.EventHandler(this.timerCheckLangCB_Tick);
            // 
            // panelBG
            // 
            this.panelBG.CanvasColor = System.Drawing.SystemColors.Control;
            this.panelBG.Location = new System.Drawing.Point(15, 18);
            this.panelBG.Name = "panelBG";
            this.panelBG.Size = new System.Drawing.Size(200, 100);
            this.panelBG.Style.Alignment = System.Drawing.StringAlignment.Center;
            this.panelBG.Style.BackColor1.Color = System.Drawing.Color.White;
            this.panelBG.Style.BackColor2.Color = System.Drawing.Color.LightGray;
            this.panelBG.Style.Border = DevComponents.DotNetBar.eBorderType.Etched;
            this.panelBG.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.panelBG.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedText;
            this.panelBG.Style.GradientAngle = 90;
            this.panelBG.TabIndex = 4;
            // 
            // toolbar1
            // 
            this.toolbar1.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.ribbonBarSet,
            this.ribbonBarUpdate,
            this.ribbonBarInfo});
            this.toolbar1.Location = new System.Drawing.Point(25, 449);
            this.toolbar1.Name = "toolbar1";
            this.toolbar1.Size = new System.Drawing.Size(492, 40);
            this.toolbar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
            this.toolbar1.TabIndex = 5;
            this.toolbar1.TabStop = false;
            this.toolbar1.Visible = false;
            // 
            // ribbonBarSet
            // 
            this.ribbonBarSet.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            this.ribbonBarSet.MinimumSize = new System.Drawing.Size(0, 0);
            this.ribbonBarSet.Name = "ribbonBarSet";
            this.ribbonBarSet.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.itemContainerSet1,
            this.itemContainerSet2});
            // 
            // itemContainerSet1
            // 
            this.itemContainerSet1.BeginGroup = true;
            this.itemContainerSet1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
            this.itemContainerSet1.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerSet1.Name = "itemContainerSet1";
            this.itemContainerSet1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.labelItemSet});
            // 
            // labelItemSet
            // 
            this.labelItemSet.BorderType = DevComponents.DotNetBar.eBorderType.None;
            this.labelItemSet.ForeColor = System.Drawing.Color.Gray;
            this.labelItemSet.Name = "labelItemSet";
            this.labelItemSet.Text = "ribbonBarSet";
            // 
            // itemContainerSet2
            // 
            this.itemContainerSet2.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerSet2.Name = "itemContainerSet2";
            this.itemContainerSet2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.comboBoxItemLang,
            this.labelItemLang,
            this.buttonItemPreferences});
            // 
            // comboBoxItemLang
            // 
            this.comboBoxItemLang.ComboWidth = 120;
            this.comboBoxItemLang.ItemHeight = 14;
            this.comboBoxItemLang.Name = "comboBoxItemLang";
            // 
            // labelItemLang
            // 
            this.labelItemLang.BorderType = DevComponents.DotNetBar.eBorderType.None;
            this.labelItemLang.Name = "labelItemLang";
            this.labelItemLang.Text = "labelItemLang";
            // 
            // buttonItemPreferences
            // 
            this.buttonItemPreferences.Name = "buttonItemPreferences";
            this.buttonItemPreferences.Text = "Pref";
            this.buttonItemPreferences.Click += new System.EventHandler(this.buttonItemPreferences_Click);
            // 
            // ribbonBarUpdate
            // 
            this.ribbonBarUpdate.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            this.ribbonBarUpdate.MinimumSize = new System.Drawing.Size(0, 0);
            this.ribbonBarUpdate.Name = "ribbonBarUpdate";
            this.ribbonBarUpdate.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.itemContainerUpdate1,
            this.itemContainerUpdate2});
            // 
            // itemContainerUpdate1
            // 
            this.itemContainerUpdate1.BeginGroup = true;
            this.itemContainerUpdate1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
            this.itemContainerUpdate1.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerUpdate1.Name = "itemContainerUpdate1";
            this.itemContainerUpdate1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.labelItemUpdate});
            // 
            // labelItemUpdate
            // 
            this.labelItemUpdate.BorderType = DevComponents.DotNetBar.eBorderType.None;
            this.labelItemUpdate.ForeColor = System.Drawing.Color.Gray;
            this.labelItemUpdate.Name = "labelItemUpdate";
            this.labelItemUpdate.Text = "ribbonBarUpdate";
            // 
            // itemContainerUpdate2
            // 
            this.itemContainerUpdate2.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerUpdate2.Name = "itemContainerUpdate2";
            this.itemContainerUpdate2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemNBMInternet,
            this.buttonItemFWUpdate,
            this.buttonItemUnlockOptions});
            // 
            // buttonItemNBMInternet
            // 
            this.buttonItemNBMInternet.Name = "buttonItemNBMInternet";
            this.buttonItemNBMInternet.Text = "Inter";
            this.buttonItemNBMInternet.Click += new System.EventHandler(this.buttonItemNBMInternet_Click);
            // 
            // buttonItemFWUpdate
            // 
            this.buttonItemFWUpdate.Name = "buttonItemFWUpdate";
            this.buttonItemFWUpdate.Text = "Update";
            this.buttonItemFWUpdate.Click += new System.EventHandler(this.buttonItemFWUpdate_Click);
            // 
            // buttonItemUnlockOptions
            // 
            this.buttonItemUnlockOptions.Name = "buttonItemUnlockOptions";
            this.buttonItemUnlockOptions.Text = "Opt";
            this.buttonItemUnlockOptions.Click += new System.EventHandler(this.buttonItemUnlockOptions_Click);
            // 
            // ribbonBarInfo
            // 
            this.ribbonBarInfo.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            this.ribbonBarInfo.MinimumSize = new System.Drawing.Size(0, 0);
            this.ribbonBarInfo.Name = "ribbonBarInfo";
            this.ribbonBarInfo.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.itemContainerInfo1,
            this.itemContainerInfo2});
            // 
            // itemContainerInfo1
            // 
            this.itemContainerInfo1.BeginGroup = true;
            this.itemContainerInfo1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
            this.itemContainerInfo1.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerInfo1.Name = "itemContainerInfo1";
            this.itemContainerInfo1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.labelItemInfo});
            // 
            // itemContainerInfo2
            // 
            this.itemContainerInfo2.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerInfo2.Name = "itemContainerInfo2";
            this.itemContainerInfo2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemInfo});
            // 
            // buttonItemInfo
            // 
            this.buttonItemInfo.Name = "buttonItemInfo";
            this.buttonItemInfo.Text = "Info";
            this.buttonItemInfo.Click += new System.EventHandler(this.buttonItemInfo_Click);
            // 
            // labelItemInfo
            // 
            this.labelItemInfo.BorderType = DevComponents.DotNetBar.eBorderType.None;
            this.labelItemInfo.ForeColor = System.Drawing.Color.Gray;
            this.labelItemInfo.Name = "labelItemInfo";
            this.labelItemInfo.Text = "ribbonBarInfo";
            // 
            // TaskViewContainerExtras
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.toolbar1);
            this.Controls.Add(this.panelBG);
            this.Name = "TaskViewContainerExtras";
            this.Load += new System.EventHandler(this.TaskViewContainerExtras_Load);
            this.Controls.SetChildIndex(this.panelBG, 0);
            this.Controls.SetChildIndex(this.toolbar1, 0);
            ((System.ComponentModel.ISupportInitialize)(this.toolbar1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Timer timerCheckLangCB;
        private DevComponents.DotNetBar.PanelEx panelBG;
        private DevComponents.DotNetBar.Bar toolbar1;
        private DevComponents.DotNetBar.ItemContainer ribbonBarSet;
        private DevComponents.DotNetBar.ItemContainer itemContainerSet1;
        private DevComponents.DotNetBar.ItemContainer itemContainerSet2;
        private DevComponents.DotNetBar.ComboBoxItem comboBoxItemLang;
        private DevComponents.DotNetBar.LabelItem labelItemSet;
        private DevComponents.DotNetBar.LabelItem labelItemLang;
        private DevComponents.DotNetBar.ButtonItem buttonItemPreferences;
        private DevComponents.DotNetBar.ItemContainer ribbonBarUpdate;
        private DevComponents.DotNetBar.ItemContainer itemContainerUpdate1;
        private DevComponents.DotNetBar.LabelItem labelItemUpdate;
        private DevComponents.DotNetBar.ItemContainer itemContainerUpdate2;
        private DevComponents.DotNetBar.ButtonItem buttonItemNBMInternet;
        private DevComponents.DotNetBar.ButtonItem buttonItemFWUpdate;
        private DevComponents.DotNetBar.ButtonItem buttonItemUnlockOptions;
        private DevComponents.DotNetBar.ItemContainer ribbonBarInfo;
        private DevComponents.DotNetBar.ItemContainer itemContainerInfo1;
        private DevComponents.DotNetBar.ItemContainer itemContainerInfo2;
        private DevComponents.DotNetBar.ButtonItem buttonItemInfo;
        private DevComponents.DotNetBar.LabelItem labelItemInfo;

    }
}
