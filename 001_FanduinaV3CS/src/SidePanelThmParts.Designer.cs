namespace FanduinaV3CS
{
    partial class SidePanelThmParts
    {
        /// <summary> 
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region コンポーネント デザイナで生成されたコード

        /// <summary> 
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を 
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SidePanelThmParts));
            this.dispThmName = new System.Windows.Forms.Label();
            this.thmDispMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.controllerNumMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.thmNumMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.colorMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.dispThmValue = new System.Windows.Forms.Label();
            this.colorDialogThm = new System.Windows.Forms.ColorDialog();
            this.toolTipFicThmNum = new System.Windows.Forms.ToolTip(this.components);
            this.dispThmBar = new FanduinaV3CS.TempBar();
            this.thmDispMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // dispThmName
            // 
            this.dispThmName.BackColor = System.Drawing.Color.Transparent;
            this.dispThmName.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.dispThmName, "dispThmName");
            this.dispThmName.Name = "dispThmName";
            this.dispThmName.Click += new System.EventHandler(this.dispThmName_Click);
            this.dispThmName.MouseHover += new System.EventHandler(this.dispThmName_MouseHover);
            // 
            // thmDispMenu
            // 
            resources.ApplyResources(this.thmDispMenu, "thmDispMenu");
            this.thmDispMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.controllerNumMenu,
            this.thmNumMenu,
            this.colorMenu});
            this.thmDispMenu.Name = "tempDispMenu";
            this.thmDispMenu.ShowImageMargin = false;
            this.thmDispMenu.ShowItemToolTips = false;
            // 
            // controllerNumMenu
            // 
            this.controllerNumMenu.Name = "controllerNumMenu";
            resources.ApplyResources(this.controllerNumMenu, "controllerNumMenu");
            this.controllerNumMenu.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.controllerNumMenu_DropDownItemClicked);
            // 
            // thmNumMenu
            // 
            this.thmNumMenu.Name = "thmNumMenu";
            resources.ApplyResources(this.thmNumMenu, "thmNumMenu");
            this.thmNumMenu.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.thmNumMenu_DropDownItemClicked);
            // 
            // colorMenu
            // 
            this.colorMenu.Name = "colorMenu";
            resources.ApplyResources(this.colorMenu, "colorMenu");
            this.colorMenu.Click += new System.EventHandler(this.colorMenu_Click);
            // 
            // dispThmValue
            // 
            this.dispThmValue.BackColor = System.Drawing.Color.Transparent;
            this.dispThmValue.Cursor = System.Windows.Forms.Cursors.Default;
            resources.ApplyResources(this.dispThmValue, "dispThmValue");
            this.dispThmValue.Name = "dispThmValue";
            // 
            // toolTipFicThmNum
            // 
            this.toolTipFicThmNum.AutoPopDelay = 5000;
            this.toolTipFicThmNum.InitialDelay = 100;
            this.toolTipFicThmNum.ReshowDelay = 100;
            this.toolTipFicThmNum.ShowAlways = true;
            // 
            // dispThmBar
            // 
            this.dispThmBar.BarColor = System.Drawing.Color.Red;
            this.dispThmBar.FontName = "tahoma";
            this.dispThmBar.FontSize = 9;
            resources.ApplyResources(this.dispThmBar, "dispThmBar");
            this.dispThmBar.Name = "dispThmBar";
            this.dispThmBar.ResizeRate = 1D;
            // 
            // SidePanelThmParts
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.Transparent;
            this.Controls.Add(this.dispThmBar);
            this.Controls.Add(this.dispThmValue);
            this.Controls.Add(this.dispThmName);
            this.Name = "SidePanelThmParts";
            this.thmDispMenu.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Label dispThmName;
        private System.Windows.Forms.Label dispThmValue;
        private TempBar dispThmBar;
        private System.Windows.Forms.ContextMenuStrip thmDispMenu;
        private System.Windows.Forms.ToolStripMenuItem controllerNumMenu;
        private System.Windows.Forms.ToolStripMenuItem thmNumMenu;
        private System.Windows.Forms.ToolStripMenuItem colorMenu;
        private System.Windows.Forms.ColorDialog colorDialogThm;
        private System.Windows.Forms.ToolTip toolTipFicThmNum;
    }
}
