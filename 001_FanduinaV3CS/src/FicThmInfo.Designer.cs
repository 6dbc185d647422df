namespace FanduinaV3CS
{
    partial class FicThmInfo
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FicThmInfo));
            this.thmValue = new System.Windows.Forms.Label();
            this.thmName = new System.Windows.Forms.Label();
            this.visibleArea = new System.Windows.Forms.Label();
            this.thmSet = new System.Windows.Forms.NumericUpDown();
            ((System.ComponentModel.ISupportInitialize)(this.thmSet)).BeginInit();
            this.SuspendLayout();
            // 
            // thmValue
            // 
            this.thmValue.AutoEllipsis = true;
            this.thmValue.BackColor = System.Drawing.Color.Silver;
            resources.ApplyResources(this.thmValue, "thmValue");
            this.thmValue.Name = "thmValue";
            this.thmValue.Click += new System.EventHandler(this.thmValue_Click);
            // 
            // thmName
            // 
            this.thmName.AutoEllipsis = true;
            this.thmName.BackColor = System.Drawing.Color.Silver;
            resources.ApplyResources(this.thmName, "thmName");
            this.thmName.Name = "thmName";
            // 
            // visibleArea
            // 
            this.visibleArea.BackColor = System.Drawing.Color.Silver;
            resources.ApplyResources(this.visibleArea, "visibleArea");
            this.visibleArea.Name = "visibleArea";
            // 
            // thmSet
            // 
            this.thmSet.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.thmSet, "thmSet");
            this.thmSet.Maximum = new decimal(new int[] { 99, 0, 0, 0 });
            this.thmSet.Name = "thmSet";
            this.thmSet.Value = new decimal(new int[] { 40, 0, 0, 0 });
            // 
            // FicThmInfo
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.BackColor = System.Drawing.Color.Transparent;
            this.Controls.Add(this.thmSet);
            this.Controls.Add(this.thmValue);
            this.Controls.Add(this.thmName);
            this.Controls.Add(this.visibleArea);
            this.Name = "FicThmInfo";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.thmSet)).EndInit();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Label thmValue;
        private System.Windows.Forms.Label thmName;
        public System.Windows.Forms.Label visibleArea;
        private System.Windows.Forms.NumericUpDown thmSet;
    }
}
