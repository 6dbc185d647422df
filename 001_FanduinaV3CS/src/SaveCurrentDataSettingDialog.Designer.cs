namespace FanduinaV3CS
{
    partial class SaveCurrentDataSettingDialog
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SaveCurrentDataSettingDialog));
            this.checkEnable = new System.Windows.Forms.CheckBox();
            this.labelInterval = new System.Windows.Forms.Label();
            this.boxInterval = new System.Windows.Forms.TextBox();
            this.labelSec = new System.Windows.Forms.Label();
            this.labelFolder = new System.Windows.Forms.Label();
            this.boxFolder = new System.Windows.Forms.TextBox();
            this.buttonFolder = new System.Windows.Forms.Button();
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // checkEnable
            // 
            resources.ApplyResources(this.checkEnable, "checkEnable");
            this.checkEnable.Name = "checkEnable";
            // 
            // labelInterval
            // 
            resources.ApplyResources(this.labelInterval, "labelInterval");
            this.labelInterval.Name = "labelInterval";
            // 
            // boxInterval
            // 
            resources.ApplyResources(this.boxInterval, "boxInterval");
            this.boxInterval.Name = "boxInterval";
            // 
            // labelSec
            // 
            resources.ApplyResources(this.labelSec, "labelSec");
            this.labelSec.Name = "labelSec";
            // 
            // labelFolder
            // 
            resources.ApplyResources(this.labelFolder, "labelFolder");
            this.labelFolder.Name = "labelFolder";
            // 
            // boxFolder
            // 
            resources.ApplyResources(this.boxFolder, "boxFolder");
            this.boxFolder.Name = "boxFolder";
            // 
            // buttonFolder
            // 
            resources.ApplyResources(this.buttonFolder, "buttonFolder");
            this.buttonFolder.Name = "buttonFolder";
            this.buttonFolder.Click += new System.EventHandler(this.buttonFolder_Click);
            // 
            // buttonOK
            // 
            resources.ApplyResources(this.buttonOK, "buttonOK");
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // SaveCurrentDataSettingDialog
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.checkEnable);
            this.Controls.Add(this.labelInterval);
            this.Controls.Add(this.boxInterval);
            this.Controls.Add(this.labelSec);
            this.Controls.Add(this.labelFolder);
            this.Controls.Add(this.boxFolder);
            this.Controls.Add(this.buttonFolder);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.buttonCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "SaveCurrentDataSettingDialog";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.CheckBox checkEnable;
        private System.Windows.Forms.Label labelInterval;
        private System.Windows.Forms.TextBox boxInterval;
        private System.Windows.Forms.Label labelSec;
        private System.Windows.Forms.Label labelFolder;
        private System.Windows.Forms.TextBox boxFolder;
        private System.Windows.Forms.Button buttonFolder;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.Button buttonCancel;
    }
}
