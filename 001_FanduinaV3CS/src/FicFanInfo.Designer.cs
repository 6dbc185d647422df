namespace FanduinaV3CS
{
    partial class FicFanInfo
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FicFanInfo));
            this.fanName = new System.Windows.Forms.Label();
            this.fanTach = new System.Windows.Forms.Label();
            this.fanDuty = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // fanName
            // 
            this.fanName.AutoEllipsis = true;
            resources.ApplyResources(this.fanName, "fanName");
            this.fanName.Name = "fanName";
            // 
            // fanTach
            // 
            this.fanTach.AutoEllipsis = true;
            resources.ApplyResources(this.fanTach, "fanTach");
            this.fanTach.Name = "fanTach";
            // 
            // fanDuty
            // 
            this.fanDuty.AutoEllipsis = true;
            resources.ApplyResources(this.fanDuty, "fanDuty");
            this.fanDuty.Name = "fanDuty";
            // 
            // FicFanInfo
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.BackColor = System.Drawing.Color.Silver;
            this.Controls.Add(this.fanDuty);
            this.Controls.Add(this.fanTach);
            this.Controls.Add(this.fanName);
            this.Name = "FicFanInfo";
            resources.ApplyResources(this, "$this");
            this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// Public so that the owner can read or restyle the name label directly.
        /// </summary>
        public System.Windows.Forms.Label fanName;
        private System.Windows.Forms.Label fanTach;
        private System.Windows.Forms.Label fanDuty;
    }
}
