namespace FanduinaV3CS
{
    partial class FanduinoInterface
    {
        private System.ComponentModel.IContainer components;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FanduinoInterface));
            this.comboBoxPort = new System.Windows.Forms.ComboBox();
            this.labelPort = new System.Windows.Forms.Label();
            this.buttonConnect = new System.Windows.Forms.Button();
            this.buttonConfig = new System.Windows.Forms.Button();
            this.buttonSlowDown = new System.Windows.Forms.Button();
            this.buttonPause = new System.Windows.Forms.Button();
            this.buttonClose = new System.Windows.Forms.Button();
            this.labelController = new System.Windows.Forms.Label();
            this.FicNumber = new System.Windows.Forms.Label();
            this.labelFirm = new System.Windows.Forms.Label();
            this.groupBoxFan = new System.Windows.Forms.GroupBox();
            this.Duty = new System.Windows.Forms.Label();
            this.Tach = new System.Windows.Forms.Label();
            this.FanName = new System.Windows.Forms.Label();
            this.groupBoxThm = new System.Windows.Forms.GroupBox();
            this.Temp = new System.Windows.Forms.Label();
            this.TempName = new System.Windows.Forms.Label();
            this.panelFanconNum = new System.Windows.Forms.Panel();
            this.listSerialDataLines = new System.Windows.Forms.ListBox();
            this.timerHID = new System.Windows.Forms.Timer(this.components);
            this.timerAlarm = new System.Windows.Forms.Timer(this.components);
            this.timerLog = new System.Windows.Forms.Timer(this.components);
            this.receiveData = new System.Windows.Forms.RadioButton();
            this.sendData = new System.Windows.Forms.RadioButton();
            this.timerPortCheck = new System.Windows.Forms.Timer(this.components);
            this.timerVRT = new System.Windows.Forms.Timer(this.components);
            this.buttonListSize = new System.Windows.Forms.Button();
            this.commandSend = new System.Windows.Forms.TextBox();
            this.buttonSend = new System.Windows.Forms.Button();
            this.comPort = new SafeSerialPort();
            this.groupBoxFan.SuspendLayout();
            this.groupBoxThm.SuspendLayout();
            this.panelFanconNum.SuspendLayout();
            this.SuspendLayout();
            // 
            // comboBoxPort
            // 
            resources.ApplyResources(this.comboBoxPort, "comboBoxPort");
            this.comboBoxPort.FormattingEnabled = true;
            this.comboBoxPort.Name = "comboBoxPort";
            this.comboBoxPort.TextChanged += new System.EventHandler(this.comboBoxPort_TextChanged);
            this.comboBoxPort.Enter += new System.EventHandler(this.comboBoxPort_Enter);
            // 
            // labelPort
            // 
            resources.ApplyResources(this.labelPort, "labelPort");
            this.labelPort.Name = "labelPort";
            // 
            // buttonConnect
            // 
            resources.ApplyResources(this.buttonConnect, "buttonConnect");
            this.buttonConnect.Name = "buttonConnect";
            this.buttonConnect.UseVisualStyleBackColor = true;
            this.buttonConnect.Click += new System.EventHandler(this.buttonConnect_Click);
            // 
            // buttonConfig
            // 
            resources.ApplyResources(this.buttonConfig, "buttonConfig");
            this.buttonConfig.ForeColor = System.Drawing.Color.Red;
            this.buttonConfig.Name = "buttonConfig";
            this.buttonConfig.UseVisualStyleBackColor = true;
            this.buttonConfig.Click += new System.EventHandler(this.buttonConfig_Click);
            // 
            // buttonSlowDown
            // 
            resources.ApplyResources(this.buttonSlowDown, "buttonSlowDown");
            this.buttonSlowDown.Name = "buttonSlowDown";
            this.buttonSlowDown.UseVisualStyleBackColor = true;
            this.buttonSlowDown.Click += new System.EventHandler(this.buttonSlowDown_Click);
            // 
            // buttonPause
            // 
            resources.ApplyResources(this.buttonPause, "buttonPause");
            this.buttonPause.Name = "buttonPause";
            this.buttonPause.UseVisualStyleBackColor = true;
            this.buttonPause.Click += new System.EventHandler(this.buttonPause_Click);
            // 
            // buttonClose
            // 
            resources.ApplyResources(this.buttonClose, "buttonClose");
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // labelController
            // 
            resources.ApplyResources(this.labelController, "labelController");
            this.labelController.Name = "labelController";
            // 
            // FicNumber
            // 
            resources.ApplyResources(this.FicNumber, "FicNumber");
            this.FicNumber.Name = "FicNumber";
            // 
            // labelFirm
            // 
            resources.ApplyResources(this.labelFirm, "labelFirm");
            this.labelFirm.Name = "labelFirm";
            // 
            // groupBoxFan
            // 
            this.groupBoxFan.Controls.Add(this.Duty);
            this.groupBoxFan.Controls.Add(this.Tach);
            this.groupBoxFan.Controls.Add(this.FanName);
            resources.ApplyResources(this.groupBoxFan, "groupBoxFan");
            this.groupBoxFan.Name = "groupBoxFan";
            this.groupBoxFan.TabStop = false;
            // 
            // Duty
            // 
            resources.ApplyResources(this.Duty, "Duty");
            this.Duty.Name = "Duty";
            // 
            // Tach
            // 
            resources.ApplyResources(this.Tach, "Tach");
            this.Tach.Name = "Tach";
            // 
            // FanName
            // 
            resources.ApplyResources(this.FanName, "FanName");
            this.FanName.Name = "FanName";
            // 
            // groupBoxThm
            // 
            this.groupBoxThm.Controls.Add(this.Temp);
            this.groupBoxThm.Controls.Add(this.TempName);
            resources.ApplyResources(this.groupBoxThm, "groupBoxThm");
            this.groupBoxThm.Name = "groupBoxThm";
            this.groupBoxThm.TabStop = false;
            // 
            // Temp
            // 
            resources.ApplyResources(this.Temp, "Temp");
            this.Temp.Name = "Temp";
            // 
            // TempName
            // 
            resources.ApplyResources(this.TempName, "TempName");
            this.TempName.Name = "TempName";
            // 
            // panelFanconNum
            // 
            resources.ApplyResources(this.panelFanconNum, "panelFanconNum");
            this.panelFanconNum.BackColor = System.Drawing.Color.FromArgb(255, 192, 192);
            this.panelFanconNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelFanconNum.Controls.Add(this.labelController);
            this.panelFanconNum.Controls.Add(this.FicNumber);
            this.panelFanconNum.Name = "panelFanconNum";
            // 
            // listSerialDataLines
            // 
            this.listSerialDataLines.BackColor = System.Drawing.Color.White;
            this.listSerialDataLines.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.listSerialDataLines, "listSerialDataLines");
            this.listSerialDataLines.Name = "listSerialDataLines";
            this.listSerialDataLines.SelectionMode = System.Windows.Forms.SelectionMode.None;
            this.listSerialDataLines.UseTabStops = false;
            // 
            // timerHID
            // 
            this.timerHID.Interval = 10;
            this.timerHID.Tick += new System.EventHandler(this.timerHID_Tick);
            // 
            // timerAlarm
            // 
            this.timerAlarm.Enabled = true;
            this.timerAlarm.Interval = 10000;
            this.timerAlarm.Tick += new System.EventHandler(this.timerAlarm_Tick);
            // 
            // timerLog
            // 
            this.timerLog.Enabled = true;
            this.timerLog.Interval = 60000;
            this.timerLog.Tick += new System.EventHandler(this.timerLog_Tick);
            // 
            // receiveData
            // 
            this.receiveData.Checked = true;
            resources.ApplyResources(this.receiveData, "receiveData");
            this.receiveData.Name = "receiveData";
            this.receiveData.TabStop = true;
            this.receiveData.UseVisualStyleBackColor = true;
            this.receiveData.CheckedChanged += new System.EventHandler(this.receiveData_CheckedChanged);
            // 
            // sendData
            // 
            resources.ApplyResources(this.sendData, "sendData");
            this.sendData.Name = "sendData";
            this.sendData.UseVisualStyleBackColor = true;
            // 
            // timerPortCheck
            // 
            this.timerPortCheck.Interval = 5000;
            this.timerPortCheck.Tick += new System.EventHandler(this.timerPortCheck_Tick);
            // 
            // timerVRT
            // 
            this.timerVRT.Interval = 10;
            this.timerVRT.Tick += new System.EventHandler(this.timerVRT_Tick);
            // 
            // buttonListSize
            // 
            resources.ApplyResources(this.buttonListSize, "buttonListSize");
            this.buttonListSize.Name = "buttonListSize";
            this.buttonListSize.UseVisualStyleBackColor = true;
            this.buttonListSize.Click += new System.EventHandler(this.buttonListSize_Click);
            // 
            // commandSend
            // 
            this.commandSend.AllowDrop = true;
            resources.ApplyResources(this.commandSend, "commandSend");
            this.commandSend.Name = "commandSend";
            // 
            // buttonSend
            // 
            resources.ApplyResources(this.buttonSend, "buttonSend");
            this.buttonSend.Name = "buttonSend";
            this.buttonSend.UseVisualStyleBackColor = true;
            this.buttonSend.Click += new System.EventHandler(this.buttonSend_Click);
            // 
            // comPort
            // 
            this.comPort.DtrEnable = true;
            this.comPort.PortName = "COM3";
            this.comPort.ReadTimeout = 10;
            this.comPort.WriteTimeout = 10;
            this.comPort.DataReceived += new System.IO.Ports.SerialDataReceivedEventHandler(this.comPort_DataReceived);
            // 
            // FanduinoInterface
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.Silver;
            this.ControlBox = false;
            this.Controls.Add(this.buttonSend);
            this.Controls.Add(this.commandSend);
            this.Controls.Add(this.buttonListSize);
            this.Controls.Add(this.buttonSlowDown);
            this.Controls.Add(this.buttonPause);
            this.Controls.Add(this.buttonClose);
            this.Controls.Add(this.listSerialDataLines);
            this.Controls.Add(this.labelFirm);
            this.Controls.Add(this.receiveData);
            this.Controls.Add(this.sendData);
            this.Controls.Add(this.comboBoxPort);
            this.Controls.Add(this.panelFanconNum);
            this.Controls.Add(this.groupBoxThm);
            this.Controls.Add(this.groupBoxFan);
            this.Controls.Add(this.buttonConfig);
            this.Controls.Add(this.buttonConnect);
            this.Controls.Add(this.labelPort);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FanduinoInterface";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.groupBoxFan.ResumeLayout(false);
            this.groupBoxFan.PerformLayout();
            this.groupBoxThm.ResumeLayout(false);
            this.groupBoxThm.PerformLayout();
            this.panelFanconNum.ResumeLayout(false);
            this.panelFanconNum.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.ComboBox comboBoxPort;
        private System.Windows.Forms.Label labelPort;
        private System.Windows.Forms.Button buttonConnect;
        private System.Windows.Forms.Button buttonConfig;
        private System.Windows.Forms.Button buttonSlowDown;
        private System.Windows.Forms.Button buttonPause;
        private System.Windows.Forms.Button buttonClose;
        private System.Windows.Forms.Label labelController;
        private System.Windows.Forms.Label labelFirm;
        private System.Windows.Forms.GroupBox groupBoxFan;
        private System.Windows.Forms.GroupBox groupBoxThm;
        private System.Windows.Forms.Label Duty;
        private System.Windows.Forms.Label Tach;
        private System.Windows.Forms.Label FanName;
        private System.Windows.Forms.Label Temp;
        private System.Windows.Forms.Label TempName;
        private System.Windows.Forms.Panel panelFanconNum;
        private System.Windows.Forms.ListBox listSerialDataLines;
        public System.Windows.Forms.Label FicNumber;
        private System.Windows.Forms.Timer timerHID;
        private SafeSerialPort comPort;
        private System.Windows.Forms.Timer timerAlarm;
        private System.Windows.Forms.RadioButton receiveData;
        private System.Windows.Forms.RadioButton sendData;
        private System.Windows.Forms.Timer timerPortCheck;
        private System.Windows.Forms.Timer timerVRT;
        private System.Windows.Forms.Button buttonListSize;
        public System.Windows.Forms.Timer timerLog;
        private System.Windows.Forms.TextBox commandSend;
        private System.Windows.Forms.Button buttonSend;
    }
}
