namespace Jalvanor.NBM_TS
{
  partial class TaskViewContainerCommBase
  {
    private System.ComponentModel.IContainer components = null;
    private DevComponents.DotNetBar.Bar toolbar;
    protected DevComponents.DotNetBar.ItemContainer ribbonBarCommunication;
    private DevComponents.DotNetBar.ItemContainer itemContainerCommunication1;
    private DevComponents.DotNetBar.LabelItem labelItemCommunication;
    private DevComponents.DotNetBar.ItemContainer itemContainerCommunication2;
    private DevComponents.DotNetBar.ButtonItem buttonItemConnect;
    private DevComponents.DotNetBar.ComboBoxItem comboBoxItemCOMPorts;

    private void InitializeComponent()
    {
      this.toolbar = new DevComponents.DotNetBar.Bar();
      this.ribbonBarCommunication = new DevComponents.DotNetBar.ItemContainer();
      this.itemContainerCommunication1 = new DevComponents.DotNetBar.ItemContainer();
      this.labelItemCommunication = new DevComponents.DotNetBar.LabelItem();
      this.itemContainerCommunication2 = new DevComponents.DotNetBar.ItemContainer();
      this.buttonItemConnect = new DevComponents.DotNetBar.ButtonItem();
      this.comboBoxItemCOMPorts = new DevComponents.DotNetBar.ComboBoxItem();
      ((System.ComponentModel.ISupportInitialize)(this.toolbar)).BeginInit();
      this.SuspendLayout();
      // 
      // toolbar
      // 
      this.toolbar.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.ribbonBarCommunication});
      this.toolbar.Location = new System.Drawing.Point(540, 370);
      this.toolbar.Name = "toolbar";
      this.toolbar.Size = new System.Drawing.Size(227, 40);
      this.toolbar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
      this.toolbar.TabIndex = 2;
      this.toolbar.TabStop = false;
      this.toolbar.Visible = false;
      // 
      // ribbonBarCommunication
      // 
      this.ribbonBarCommunication.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Horizontal;
      this.ribbonBarCommunication.MinimumSize = new System.Drawing.Size(0, 0);
      this.ribbonBarCommunication.Name = "ribbonBarCommunication";
      this.ribbonBarCommunication.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.itemContainerCommunication1,
            this.itemContainerCommunication2});
      // 
      // itemContainerCommunication1
      // 
      this.itemContainerCommunication1.BeginGroup = true;
      this.itemContainerCommunication1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
      this.itemContainerCommunication1.MinimumSize = new System.Drawing.Size(0, 0);
      this.itemContainerCommunication1.Name = "itemContainerCommunication1";
      this.itemContainerCommunication1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.labelItemCommunication});
      // 
      // labelItemCommunication
      // 
      this.labelItemCommunication.BorderType = DevComponents.DotNetBar.eBorderType.None;
      this.labelItemCommunication.ForeColor = System.Drawing.Color.Gray;
      this.labelItemCommunication.Name = "labelItemCommunication";
      this.labelItemCommunication.Text = "ribbonBarCommmunication";
      // 
      // itemContainerCommunication2
      // 
      this.itemContainerCommunication2.MinimumSize = new System.Drawing.Size(0, 0);
      this.itemContainerCommunication2.Name = "itemContainerCommunication2";
      this.itemContainerCommunication2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemConnect,
            this.comboBoxItemCOMPorts});
      // 
      // buttonItemConnect
      // 
      this.buttonItemConnect.Name = "buttonItemConnect";
      this.buttonItemConnect.Text = "Conn";
      this.buttonItemConnect.Click += new System.EventHandler(this.buttonItemConnect_Click);
      // 
      // comboBoxItemCOMPorts
      // 
      this.comboBoxItemCOMPorts.ComboWidth = 90;
      this.comboBoxItemCOMPorts.ItemHeight = 14;
      this.comboBoxItemCOMPorts.Name = "comboBoxItemCOMPorts";
      this.comboBoxItemCOMPorts.Text = "comboBoxItem1";
      // 
      // TaskViewContainerCommBase
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.Controls.Add(this.toolbar);
      this.Name = "TaskViewContainerCommBase";
      this.Controls.SetChildIndex(this.toolbar, 0);
      ((System.ComponentModel.ISupportInitialize)(this.toolbar)).EndInit();
      this.ResumeLayout(false);

    }
  }
}
