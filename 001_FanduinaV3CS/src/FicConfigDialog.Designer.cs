namespace FanduinaV3CS
{
    partial class FicConfigDialog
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FicConfigDialog));
            this.groupBoxFan = new System.Windows.Forms.GroupBox();
            this.labelFanName = new System.Windows.Forms.Label();
            this.labelTmin = new System.Windows.Forms.Label();
            this.labelTmax = new System.Windows.Forms.Label();
            this.labelTstop = new System.Windows.Forms.Label();
            this.labelDmin = new System.Windows.Forms.Label();
            this.labelDmax = new System.Windows.Forms.Label();
            this.labelFanThm = new System.Windows.Forms.Label();
            this.labelFanMan = new System.Windows.Forms.Label();
            this.labelDman = new System.Windows.Forms.Label();
            this.labelTest = new System.Windows.Forms.Label();
            this.labelTach = new System.Windows.Forms.Label();
            this.labelFanPls = new System.Windows.Forms.Label();
            this.labelFanAlarm = new System.Windows.Forms.Label();
            this.groupBoxThm = new System.Windows.Forms.GroupBox();
            this.labelThmName = new System.Windows.Forms.Label();
            this.labelThmAlarm = new System.Windows.Forms.Label();
            this.labelThmThp = new System.Windows.Forms.Label();
            this.labelExThermo = new System.Windows.Forms.Label();
            this.panelBottom = new System.Windows.Forms.Panel();
            this.labelThp = new System.Windows.Forms.Label();
            this.listThp = new System.Windows.Forms.ListBox();
            this.checkBalloon = new System.Windows.Forms.CheckBox();
            this.checkSound = new System.Windows.Forms.CheckBox();
            this.labelAlarmTimer = new System.Windows.Forms.Label();
            this.boxAlarmTimer = new System.Windows.Forms.NumericUpDown();
            this.labelAlarmSec = new System.Windows.Forms.Label();
            this.checkLog = new System.Windows.Forms.CheckBox();
            this.boxLogInterval = new System.Windows.Forms.NumericUpDown();
            this.labelLogSec = new System.Windows.Forms.Label();
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonApply = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.groupBoxFan.SuspendLayout();
            this.groupBoxThm.SuspendLayout();
            this.panelBottom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.boxAlarmTimer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxLogInterval)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBoxFan
            // 
            this.groupBoxFan.Controls.Add(this.labelFanName);
            this.groupBoxFan.Controls.Add(this.labelTmin);
            this.groupBoxFan.Controls.Add(this.labelTmax);
            this.groupBoxFan.Controls.Add(this.labelTstop);
            this.groupBoxFan.Controls.Add(this.labelDmin);
            this.groupBoxFan.Controls.Add(this.labelDmax);
            this.groupBoxFan.Controls.Add(this.labelFanThm);
            this.groupBoxFan.Controls.Add(this.labelFanMan);
            this.groupBoxFan.Controls.Add(this.labelDman);
            this.groupBoxFan.Controls.Add(this.labelTest);
            this.groupBoxFan.Controls.Add(this.labelTach);
            this.groupBoxFan.Controls.Add(this.labelFanPls);
            this.groupBoxFan.Controls.Add(this.labelFanAlarm);
            resources.ApplyResources(this.groupBoxFan, "groupBoxFan");
            this.groupBoxFan.Name = "groupBoxFan";
            // 
            // labelFanName
            // 
            resources.ApplyResources(this.labelFanName, "labelFanName");
            this.labelFanName.Name = "labelFanName";
            // 
            // labelTmin
            // 
            resources.ApplyResources(this.labelTmin, "labelTmin");
            this.labelTmin.Name = "labelTmin";
            // 
            // labelTmax
            // 
            resources.ApplyResources(this.labelTmax, "labelTmax");
            this.labelTmax.Name = "labelTmax";
            // 
            // labelTstop
            // 
            resources.ApplyResources(this.labelTstop, "labelTstop");
            this.labelTstop.Name = "labelTstop";
            // 
            // labelDmin
            // 
            resources.ApplyResources(this.labelDmin, "labelDmin");
            this.labelDmin.Name = "labelDmin";
            // 
            // labelDmax
            // 
            resources.ApplyResources(this.labelDmax, "labelDmax");
            this.labelDmax.Name = "labelDmax";
            // 
            // labelFanThm
            // 
            resources.ApplyResources(this.labelFanThm, "labelFanThm");
            this.labelFanThm.Name = "labelFanThm";
            // 
            // labelFanMan
            // 
            resources.ApplyResources(this.labelFanMan, "labelFanMan");
            this.labelFanMan.Name = "labelFanMan";
            // 
            // labelDman
            // 
            resources.ApplyResources(this.labelDman, "labelDman");
            this.labelDman.Name = "labelDman";
            // 
            // labelTest
            // 
            resources.ApplyResources(this.labelTest, "labelTest");
            this.labelTest.Name = "labelTest";
            // 
            // labelTach
            // 
            resources.ApplyResources(this.labelTach, "labelTach");
            this.labelTach.Name = "labelTach";
            // 
            // labelFanPls
            // 
            resources.ApplyResources(this.labelFanPls, "labelFanPls");
            this.labelFanPls.Name = "labelFanPls";
            // 
            // labelFanAlarm
            // 
            resources.ApplyResources(this.labelFanAlarm, "labelFanAlarm");
            this.labelFanAlarm.Name = "labelFanAlarm";
            // 
            // groupBoxThm
            // 
            this.groupBoxThm.Controls.Add(this.labelThmName);
            this.groupBoxThm.Controls.Add(this.labelThmAlarm);
            this.groupBoxThm.Controls.Add(this.labelThmThp);
            this.groupBoxThm.Controls.Add(this.labelExThermo);
            resources.ApplyResources(this.groupBoxThm, "groupBoxThm");
            this.groupBoxThm.Name = "groupBoxThm";
            // 
            // labelThmName
            // 
            resources.ApplyResources(this.labelThmName, "labelThmName");
            this.labelThmName.Name = "labelThmName";
            // 
            // labelThmAlarm
            // 
            resources.ApplyResources(this.labelThmAlarm, "labelThmAlarm");
            this.labelThmAlarm.Name = "labelThmAlarm";
            // 
            // labelThmThp
            // 
            resources.ApplyResources(this.labelThmThp, "labelThmThp");
            this.labelThmThp.Name = "labelThmThp";
            // 
            // labelExThermo
            // 
            resources.ApplyResources(this.labelExThermo, "labelExThermo");
            this.labelExThermo.Name = "labelExThermo";
            // 
            // panelBottom
            // 
            this.panelBottom.Controls.Add(this.labelThp);
            this.panelBottom.Controls.Add(this.listThp);
            this.panelBottom.Controls.Add(this.checkBalloon);
            this.panelBottom.Controls.Add(this.checkSound);
            this.panelBottom.Controls.Add(this.labelAlarmTimer);
            this.panelBottom.Controls.Add(this.boxAlarmTimer);
            this.panelBottom.Controls.Add(this.labelAlarmSec);
            this.panelBottom.Controls.Add(this.checkLog);
            this.panelBottom.Controls.Add(this.boxLogInterval);
            this.panelBottom.Controls.Add(this.labelLogSec);
            this.panelBottom.Controls.Add(this.buttonOK);
            this.panelBottom.Controls.Add(this.buttonApply);
            this.panelBottom.Controls.Add(this.buttonCancel);
            resources.ApplyResources(this.panelBottom, "panelBottom");
            this.panelBottom.Name = "panelBottom";
            // 
            // labelThp
            // 
            resources.ApplyResources(this.labelThp, "labelThp");
            this.labelThp.Name = "labelThp";
            // 
            // listThp
            // 
            resources.ApplyResources(this.listThp, "listThp");
            this.listThp.Name = "listThp";
            this.listThp.MouseDown += new System.Windows.Forms.MouseEventHandler(this.listThp_MouseDown);
            // 
            // checkBalloon
            // 
            resources.ApplyResources(this.checkBalloon, "checkBalloon");
            this.checkBalloon.Name = "checkBalloon";
            // 
            // checkSound
            // 
            resources.ApplyResources(this.checkSound, "checkSound");
            this.checkSound.Name = "checkSound";
            // 
            // labelAlarmTimer
            // 
            resources.ApplyResources(this.labelAlarmTimer, "labelAlarmTimer");
            this.labelAlarmTimer.Name = "labelAlarmTimer";
            // 
            // boxAlarmTimer
            // 
            resources.ApplyResources(this.boxAlarmTimer, "boxAlarmTimer");
            this.boxAlarmTimer.Name = "boxAlarmTimer";
            this.boxAlarmTimer.Maximum = new decimal(new int[] { 3600, 0, 0, 0 });
            // 
            // labelAlarmSec
            // 
            resources.ApplyResources(this.labelAlarmSec, "labelAlarmSec");
            this.labelAlarmSec.Name = "labelAlarmSec";
            // 
            // checkLog
            // 
            resources.ApplyResources(this.checkLog, "checkLog");
            this.checkLog.Name = "checkLog";
            // 
            // boxLogInterval
            // 
            resources.ApplyResources(this.boxLogInterval, "boxLogInterval");
            this.boxLogInterval.Name = "boxLogInterval";
            this.boxLogInterval.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.boxLogInterval.Maximum = new decimal(new int[] { 86400, 0, 0, 0 });
            // 
            // labelLogSec
            // 
            resources.ApplyResources(this.labelLogSec, "labelLogSec");
            this.labelLogSec.Name = "labelLogSec";
            // 
            // buttonOK
            // 
            resources.ApplyResources(this.buttonOK, "buttonOK");
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // buttonApply
            // 
            resources.ApplyResources(this.buttonApply, "buttonApply");
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // FicConfigDialog
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.groupBoxFan);
            this.Controls.Add(this.groupBoxThm);
            this.Controls.Add(this.panelBottom);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "FicConfigDialog";
            ((System.ComponentModel.ISupportInitialize)(this.boxAlarmTimer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxLogInterval)).EndInit();
            this.groupBoxFan.ResumeLayout(false);
            this.groupBoxThm.ResumeLayout(false);
            this.panelBottom.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.GroupBox groupBoxFan;
        private System.Windows.Forms.Label labelFanName;
        private System.Windows.Forms.Label labelTmin;
        private System.Windows.Forms.Label labelTmax;
        private System.Windows.Forms.Label labelTstop;
        private System.Windows.Forms.Label labelDmin;
        private System.Windows.Forms.Label labelDmax;
        private System.Windows.Forms.Label labelFanThm;
        private System.Windows.Forms.Label labelFanMan;
        private System.Windows.Forms.Label labelDman;
        private System.Windows.Forms.Label labelTest;
        private System.Windows.Forms.Label labelTach;
        private System.Windows.Forms.Label labelFanPls;
        private System.Windows.Forms.Label labelFanAlarm;
        private System.Windows.Forms.GroupBox groupBoxThm;
        private System.Windows.Forms.Label labelThmName;
        private System.Windows.Forms.Label labelThmAlarm;
        private System.Windows.Forms.Label labelThmThp;
        private System.Windows.Forms.Label labelExThermo;
        private System.Windows.Forms.Panel panelBottom;
        private System.Windows.Forms.Label labelThp;
        private System.Windows.Forms.ListBox listThp;
        private System.Windows.Forms.CheckBox checkBalloon;
        private System.Windows.Forms.CheckBox checkSound;
        private System.Windows.Forms.Label labelAlarmTimer;
        private System.Windows.Forms.NumericUpDown boxAlarmTimer;
        private System.Windows.Forms.Label labelAlarmSec;
        private System.Windows.Forms.CheckBox checkLog;
        private System.Windows.Forms.NumericUpDown boxLogInterval;
        private System.Windows.Forms.Label labelLogSec;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.Button buttonApply;
        private System.Windows.Forms.Button buttonCancel;
    }
}

