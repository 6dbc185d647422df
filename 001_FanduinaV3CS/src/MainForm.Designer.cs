namespace FanduinaV3CS
{
    partial class MainForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.notifyIconFanduina = new System.Windows.Forms.NotifyIcon(this.components);
            this.contextMenuNotiFyIcon = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.showSidePanelMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.controllerSettingsMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.sidePanelConfigMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.tempIconOverlayMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.showIconInTaskbar = new System.Windows.Forms.ToolStripMenuItem();
            this.showIconInTaskbarON = new System.Windows.Forms.ToolStripMenuItem();
            this.showIconInTaskbarOFF = new System.Windows.Forms.ToolStripMenuItem();
            this.exitMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.buttonExit = new System.Windows.Forms.Button();
            this.timerEnumTemps = new System.Windows.Forms.Timer(this.components);
            this.label1 = new System.Windows.Forms.Label();
            this.timerIcon = new System.Windows.Forms.Timer(this.components);
            this.contextMenuNotiFyIcon.SuspendLayout();
            this.SuspendLayout();
            // 
            // notifyIconFanduina
            // 
            this.notifyIconFanduina.ContextMenuStrip = this.contextMenuNotiFyIcon;
            resources.ApplyResources(this.notifyIconFanduina, "notifyIconFanduina");
            this.notifyIconFanduina.DoubleClick += new System.EventHandler(this.notifyIconFanduina_DoubleClick);
            // 
            // contextMenuNotiFyIcon
            // 
            this.contextMenuNotiFyIcon.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.showSidePanelMenu,
            this.controllerSettingsMenu,
            this.sidePanelConfigMenu,
            this.tempIconOverlayMenu,
            this.showIconInTaskbar,
            this.exitMenu});
            this.contextMenuNotiFyIcon.Name = "contextMenuNotiFyIcon";
            this.contextMenuNotiFyIcon.ShowImageMargin = false;
            resources.ApplyResources(this.contextMenuNotiFyIcon, "contextMenuNotiFyIcon");
            this.contextMenuNotiFyIcon.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuNotiFyIcon_Opening);
            // 
            // showSidePanelMenu
            // 
            this.showSidePanelMenu.Name = "showSidePanelMenu";
            resources.ApplyResources(this.showSidePanelMenu, "showSidePanelMenu");
            this.showSidePanelMenu.Click += new System.EventHandler(this.showSidePanel_Click);
            // 
            // controllerSettingsMenu
            // 
            this.controllerSettingsMenu.Name = "controllerSettingsMenu";
            resources.ApplyResources(this.controllerSettingsMenu, "controllerSettingsMenu");
            this.controllerSettingsMenu.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.controllerSettingMenu_DropDownItemClicked);
            // 
            // sidePanelConfigMenu
            // 
            this.sidePanelConfigMenu.Name = "sidePanelConfigMenu";
            resources.ApplyResources(this.sidePanelConfigMenu, "sidePanelConfigMenu");
            this.sidePanelConfigMenu.Click += new System.EventHandler(this.sidePanelConfig_Click);
            // 
            // tempIconOverlayMenu
            // 
            this.tempIconOverlayMenu.CheckOnClick = true;
            this.tempIconOverlayMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem1});
            this.tempIconOverlayMenu.Name = "tempIconOverlayMenu";
            resources.ApplyResources(this.tempIconOverlayMenu, "tempIconOverlayMenu");
            this.tempIconOverlayMenu.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.tempIconOverlayMenu_DropDownItemClicked);
            this.tempIconOverlayMenu.Click += new System.EventHandler(this.tempIconOverlayMenu_Click);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.CheckOnClick = true;
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            resources.ApplyResources(this.toolStripMenuItem1, "toolStripMenuItem1");
            // 
            // showIconInTaskbar
            // 
            this.showIconInTaskbar.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.showIconInTaskbarON,
            this.showIconInTaskbarOFF});
            this.showIconInTaskbar.Name = "showIconInTaskbar";
            resources.ApplyResources(this.showIconInTaskbar, "showIconInTaskbar");
            this.showIconInTaskbar.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.showIconInTaskbar_DropDownItemClicked);
            this.showIconInTaskbar.Click += new System.EventHandler(this.showIconInTaskbar_Click);
            // 
            // showIconInTaskbarON
            // 
            this.showIconInTaskbarON.CheckOnClick = true;
            this.showIconInTaskbarON.Name = "showIconInTaskbarON";
            resources.ApplyResources(this.showIconInTaskbarON, "showIconInTaskbarON");
            // 
            // showIconInTaskbarOFF
            // 
            this.showIconInTaskbarOFF.CheckOnClick = true;
            this.showIconInTaskbarOFF.Name = "showIconInTaskbarOFF";
            resources.ApplyResources(this.showIconInTaskbarOFF, "showIconInTaskbarOFF");
            // 
            // exitMenu
            // 
            this.exitMenu.Name = "exitMenu";
            resources.ApplyResources(this.exitMenu, "exitMenu");
            this.exitMenu.Click += new System.EventHandler(this.exitFanduinaV3_Click);
            // 
            // buttonExit
            // 
            resources.ApplyResources(this.buttonExit, "buttonExit");
            this.buttonExit.Name = "buttonExit";
            this.buttonExit.UseVisualStyleBackColor = true;
            this.buttonExit.Click += new System.EventHandler(this.buttonExit_Click);
            // 
            // timerEnumTemps
            // 
            this.timerEnumTemps.Enabled = true;
            this.timerEnumTemps.Interval = 10000;
            this.timerEnumTemps.Tick += new System.EventHandler(this.timerEnumThms_Tick);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // timerIcon
            // 
            this.timerIcon.Enabled = true;
            this.timerIcon.Interval = 3000;
            this.timerIcon.Tick += new System.EventHandler(this.timerIcon_Tick);
            // 
            // MainForm
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.label1);
            this.Controls.Add(this.buttonExit);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Name = "MainForm";
            this.contextMenuNotiFyIcon.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.NotifyIcon notifyIconFanduina;
        private System.Windows.Forms.Button buttonExit;
        private System.Windows.Forms.ContextMenuStrip contextMenuNotiFyIcon;
        private System.Windows.Forms.ToolStripMenuItem showSidePanelMenu;
        private System.Windows.Forms.ToolStripMenuItem controllerSettingsMenu;
        private System.Windows.Forms.ToolStripMenuItem sidePanelConfigMenu;
        private System.Windows.Forms.ToolStripMenuItem exitMenu;
        private System.Windows.Forms.Timer timerEnumTemps;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Timer timerIcon;
        private System.Windows.Forms.ToolStripMenuItem tempIconOverlayMenu;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem showIconInTaskbar;
        private System.Windows.Forms.ToolStripMenuItem showIconInTaskbarON;
        private System.Windows.Forms.ToolStripMenuItem showIconInTaskbarOFF;
    }
}
