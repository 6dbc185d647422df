namespace FanduinaV3CS
{
    partial class SidePanelThms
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
            // The components container holds the context menu.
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SidePanelThms));
            this.labelDeg20 = new System.Windows.Forms.Label();
            this.labelUnit = new System.Windows.Forms.Label();
            this.labelThm = new System.Windows.Forms.Label();
            this.titleMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.titleColor = new System.Windows.Forms.ToolStripMenuItem();
            this.backColor = new System.Windows.Forms.ToolStripMenuItem();
            this.labelDeg70 = new System.Windows.Forms.Label();
            this.colorDialogThms = new System.Windows.Forms.ColorDialog();
            this.titleMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelDeg20
            // 
            resources.ApplyResources(this.labelDeg20, "labelDeg20");
            this.labelDeg20.BackColor = System.Drawing.Color.Transparent;
            this.labelDeg20.Name = "labelDeg20";
            // 
            // labelUnit
            // 
            resources.ApplyResources(this.labelUnit, "labelUnit");
            this.labelUnit.BackColor = System.Drawing.Color.Transparent;
            this.labelUnit.Name = "labelUnit";
            // 
            // labelThm
            // 
            resources.ApplyResources(this.labelThm, "labelThm");
            this.labelThm.BackColor = System.Drawing.Color.Transparent;
            this.labelThm.Cursor = System.Windows.Forms.Cursors.Hand;
            this.labelThm.Name = "labelThm";
            this.labelThm.Click += new System.EventHandler(this.labelThm_Click);
            // 
            // titleMenu
            // 
            this.titleMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.titleColor,
            this.backColor});
            this.titleMenu.Name = "titleMenu";
            this.titleMenu.ShowImageMargin = false;
            resources.ApplyResources(this.titleMenu, "titleMenu");
            // 
            // titleColor
            // 
            this.titleColor.Name = "titleColor";
            resources.ApplyResources(this.titleColor, "titleColor");
            this.titleColor.Click += new System.EventHandler(this.titleColor_Click);
            // 
            // backColor
            // 
            this.backColor.Name = "backColor";
            resources.ApplyResources(this.backColor, "backColor");
            this.backColor.Click += new System.EventHandler(this.backColor_Click);
            // 
            // labelDeg70
            // 
            resources.ApplyResources(this.labelDeg70, "labelDeg70");
            this.labelDeg70.BackColor = System.Drawing.Color.Transparent;
            this.labelDeg70.Name = "labelDeg70";
            // 
            // SidePanelThms
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.White;
            this.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.Controls.Add(this.labelDeg70);
            this.Controls.Add(this.labelDeg20);
            this.Controls.Add(this.labelUnit);
            this.Controls.Add(this.labelThm);
            this.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.Name = "SidePanelThms";
            this.titleMenu.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label labelUnit;
        private System.Windows.Forms.Label labelThm;
        private System.Windows.Forms.Label labelDeg20;
        private System.Windows.Forms.Label labelDeg70;
        private System.Windows.Forms.ContextMenuStrip titleMenu;
        private System.Windows.Forms.ColorDialog colorDialogThms;
        private System.Windows.Forms.ToolStripMenuItem titleColor;
        private System.Windows.Forms.ToolStripMenuItem backColor;
    }
}
