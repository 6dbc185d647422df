/*
 * Shows and edits one fan controller's parameters plus its alarm, log and external-sensor
 * settings. Load builds one row of child controls per fan and per sensor from the owning
 * FanduinoInterface's counts and sizes the form; Shown then fills the rows from the controller's
 * current parameters and from FanduinaSettings.FicProp[FicNum]. Owner and FicNum must be set
 * before the dialog is shown, and a SendEvent handler attached before anything is sent. Apply and
 * OK turn the rows into SetPrm lines, raise SendEvent with them, then copy the alarm and
 * external-source choices back into FicProp.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using FanduinaV3CS.Properties;

namespace FanduinaV3CS
{
    //ファンドライブコントローラーの設定ダイアログ
    //ファン・温度センサーの行は開いたときのコントローラー(Owner)のファームウェアに合わせて作る
    public partial class FicConfigDialog : Form
    {
        private FanduinoInterface fic;                      //設定するコントローラー
        private FicConfigDialogFanParam[] fanParam;         //ファンのパラメータ
        private CheckBox[] fanAlarm;                        //ファン停止アラーム
        private TextBox[] thmName;                          //温度センサー名
        /// <summary>
        /// Slots stay null for sensors without a Tfnc box, as do thmThp slots without a Thp box;
        /// later loops check for null.
        /// </summary>
        private TextBox[] thmTfnc;                          //外部センサーの Tfnc（8個）
        private FicConfigDialogThmAlarm[] thmAlarm;         //温度超過アラーム
        private FicConfigDialogThmThp[] thmThp;             //Thp の割り当て
        private FicConfigDialogExThermo[] exThermo;         //外部温度ソース
        /// <summary>
        /// Last value given through FanTach, held until FanTachNum says which fan it belongs to.
        /// </summary>
        private int fanTach;

        private const int FanRowHeight = 32;
        private const int ThmRowHeight = 76;

        public int FicNum { get; set; }

        //回転数: FanTach の後に FanTachNum が来たとき、そのファンの行に表示する
        public int FanTach { set { fanTach = value; } }
        /// <summary>
        /// Needs the rows built in Load; FanTach = 1200 then FanTachNum = 2 shows 1200 on the third
        /// fan's row.
        /// </summary>
        public int FanTachNum { set { fanParam[value].FanTach = fanTach; } }

        //コントローラーへ送る行
        public event EventHandler<SendEventArgs> SendEvent;

        public FicConfigDialog()
        {
            InitializeComponent();
            Load += FicConfigDialog_Load;
            // The hosted controls reset themselves in their own Load, so the values go in once
            // the whole dialog is shown.
            Shown += FicConfigDialog_Shown;
        }

        //行の作成
        private void FicConfigDialog_Load(object sender, EventArgs e)
        {
            // The cast throws unless the owner is a FanduinoInterface.
            fic = (FanduinoInterface)Owner;
            Text = Text + " " + FicNum;

            fanParam = new FicConfigDialogFanParam[fic.FanCount];
            fanAlarm = new CheckBox[fic.FanCount];
            for (int i = 0; i < fic.FanCount; i++)
            {
                // Rows stack 32 pixels apart under the header labels: fan 2 starts at
                // labelFanName.Bottom + 68, and its alarm box sits 4 pixels lower to line up with
                // the row.
                int top = labelFanName.Bottom + 4 + i * FanRowHeight;
                fanParam[i] = new FicConfigDialogFanParam();
                fanParam[i].Location = new Point(labelFanName.Left, top);
                fanParam[i].TestModeEvent += fanParam_TestModeEvent;
                fanAlarm[i] = new CheckBox();
                fanAlarm[i].Location = new Point(labelFanAlarm.Left + 10, top + 4);
                fanAlarm[i].Size = new Size(20, 20);
                groupBoxFan.Controls.Add(fanParam[i]);
                groupBoxFan.Controls.Add(fanAlarm[i]);
            }
            // Header plus one row per fan plus margin; the sensor group and bottom panel are moved
            // below it further down, so the form grows with the fan count.
            groupBoxFan.Height = labelFanName.Bottom + 8 + fic.FanCount * FanRowHeight;

            thmName = new TextBox[fic.ThmCount];
            thmTfnc = new TextBox[fic.ThmCount];
            thmAlarm = new FicConfigDialogThmAlarm[fic.ThmCount];
            thmThp = new FicConfigDialogThmThp[fic.ThmCount];
            exThermo = new FicConfigDialogExThermo[fic.ThmCount];
            for (int i = 0; i < fic.ThmCount; i++)
            {
                int top = labelThmName.Bottom + 4 + i * ThmRowHeight;
                thmName[i] = new TextBox();
                thmName[i].Location = new Point(labelThmName.Left, top);
                thmName[i].Size = new Size(60, 20);
                thmName[i].MaxLength = 6;
                thmAlarm[i] = new FicConfigDialogThmAlarm();
                thmAlarm[i].Location = new Point(labelThmAlarm.Left, top);
                exThermo[i] = new FicConfigDialogExThermo();
                exThermo[i].Location = new Point(labelExThermo.Left, top);
                groupBoxThm.Controls.AddRange(new Control[] { thmName[i], thmAlarm[i], exThermo[i] });
                // Thp boxes only for the first ThpThmCount sensors, and only when the firmware
                // supports Thp.
                if (fic.IsThmThpAvailable && i < fic.ThpThmCount)
                {
                    thmThp[i] = new FicConfigDialogThmThp();
                    thmThp[i].Location = new Point(labelThmThp.Left, top);
                    groupBoxThm.Controls.Add(thmThp[i]);
                }
                if (fic.IsExpThmAvailable && i >= fic.ImpThmCount)
                {
                    thmTfnc[i] = new TextBox();
                    thmTfnc[i].Location = new Point(labelThmName.Left, top + 30);
                    thmTfnc[i].Size = new Size(labelThmThp.Left - labelThmName.Left - 5, 20);
                    groupBoxThm.Controls.Add(thmTfnc[i]);
                }
            }
            labelThmThp.Visible = fic.IsThmThpAvailable;
            labelThp.Visible = listThp.Visible = fic.IsThmThpAvailable;
            groupBoxThm.Top = groupBoxFan.Bottom + 8;
            groupBoxThm.Height = labelThmName.Bottom + 8 + fic.ThmCount * ThmRowHeight;
            panelBottom.Top = groupBoxThm.Bottom + 8;
            ClientSize = new Size(ClientSize.Width, panelBottom.Bottom + 8);
            // Focus on a fan's slider would start its test mode as soon as the dialog opens.
            ActiveControl = buttonApply;
        }

        //コントローラーの現在の状態と設定を表示
        private void FicConfigDialog_Shown(object sender, EventArgs e)
        {
            FicPropStruct prop = FanduinaSettings.FicProp[FicNum];
            for (int i = 0; i < fanParam.Length; i++)
            {
                // Fans past the PWM outputs follow another fan and take only a name.
                bool pwm = i < fic.PwmCount;
                // With 4 PWM outputs and 6 fans, rows 4 and 5 get IsPWMAvailable, IsCSFAvailable
                // and IsManualAvailable false, while the thermal and pulse flags follow the
                // firmware on every row.
                fanParam[i].ThmCount = fic.ThmCount;
                fanParam[i].IsFanAvailable = true;
                fanParam[i].IsPWMAvailable = pwm;
                fanParam[i].IsCSFAvailable = pwm && fic.IsCSFAvailable;
                fanParam[i].IsManualAvailable = pwm && fic.IsManualAvailable;
                fanParam[i].IsMaxThmAvailable = fic.IsMaxThmAvailable;
                fanParam[i].IsFanPlsAvailable = fic.IsFanPlsAvailable;
                fanParam[i].FanParams = fic.FanParam[i];
                fanParam[i].FicNum = FicNum;
                fanParam[i].FanNum = i;
                fanParam[i].FanTach = fic.FanData[i].FanTach;
                // The saved arrays are indexed by fan number, so they need at least FanCount
                // entries.
                fanAlarm[i].Checked = prop.AlarmFanEnable[i];
            }
            for (int i = 0; i < thmName.Length; i++)
            {
                thmName[i].Text = fic.ThmParam[i].ThmName.Trim();
                thmAlarm[i].ThmName = thmName[i].Text;
                thmAlarm[i].IsAlarmEnable = prop.AlarmThmEnable[i];
                thmAlarm[i].AlarmThm = prop.AlarmThmValue[i];
                if (thmThp[i] != null)
                {
                    thmThp[i].Index = fic.ThmParam[i].ThmThp;
                    thmThp[i].IsDropEnabled = true;
                }
                if (thmTfnc[i] != null)
                {
                    // ExpThmParam counts external sensors from 0: with 4 internal sensors, sensor
                    // index 4 reads ExpThmParam[0], and its eight values show joined by commas.
                    thmTfnc[i].Text = string.Join(",", fic.ExpThmParam[i - fic.ImpThmCount].Tfnc);
                }
                exThermo[i].FicNum = FicNum;
                exThermo[i].ThmNum = i;
                exThermo[i].ExThermoType = prop.ExThermoType[i];
                exThermo[i].ExtSoftType = prop.ExtSoftType[i];
                exThermo[i].ExThermoName = prop.ExThermoName[i];
                exThermo[i].ExThermoAdjust = prop.ExThermoAdjust[i];
                exThermo[i].ExThermoKeep = prop.ExThermoKeep[i];
                exThermo[i].TimerEnable = true;
            }
            checkBalloon.Checked = prop.AlarmByBalloon;
            checkSound.Checked = prop.AlarmBySound;
            // NumericUpDown.Value throws if the saved number is outside the box's range (at most
            // 3600 here, 1 to 86400 for the log interval).
            boxAlarmTimer.Value = prop.AlarmThmTimer;
            checkLog.Checked = prop.LogEnable;
            boxLogInterval.Value = prop.LogInterval;
            UpdateThpDisplay();
        }

        //Thp の値の一覧（ここからセンサーの Thp 欄へドラッグする）
        public void UpdateThpDisplay()
        {
            // Only the first Thp record and row 0 of its array are listed.
            ThpDataStruct thp = fic.ThpData[0];
            listThp.BeginUpdate();
            listThp.Items.Clear();
            // List order fixes the drag numbers: Thp1 is item 0, Thp2 item 1 and Thp3-k item k +
            // 2.
            listThp.Items.Add("Thp1 : " + thp.ThpValue[0].ToString("0.0"));
            listThp.Items.Add("Thp2 : " + thp.ThpValue[1].ToString("0.0"));
            for (int k = 0; k < thp.ThpArray.GetLength(1); k++)
            {
                listThp.Items.Add("Thp3-" + k + " : " + thp.ThpArray[0, k].ToString("0.0"));
            }
            listThp.EndUpdate();
        }

        //ドラッグの値は Thp 欄の番号（0 は No Replace なので一覧の位置＋1）
        private void listThp_MouseDown(object sender, MouseEventArgs e)
        {
            int index = listThp.IndexFromPoint(e.Location);
            if (index >= 0)
            {
                // Dragging Thp2 (item 1) carries 2 and Thp3-0 (item 2) carries 3; a press below
                // the last item gives -1 and starts no drag.
                listThp.DoDragDrop(index + 1, DragDropEffects.Move);
            }
        }

        //テストモード: TestOn,ファンNo,0 → Test,ファンNo,Duty(繰り返し) → TestOff
        private void fanParam_TestModeEvent(object sender, TestModeEventArgs e)
        {
            // Fans count from 1 on the wire: for fan index 2 a start sends "TestOn,3,0", each step
            // "Test,3,<Duty>", and any other mode sends "TestOff".
            int fanNo = e.FanNum + 1;
            string line = "TestOff";
            if (e.TestMode == 1)
            {
                line = "TestOn," + fanNo + ",0";
            }
            else if (e.TestMode == 0)
            {
                line = "Test," + fanNo + "," + e.Duty;
            }
            SendLines(new[] { line });
        }

        private void SendLines(string[] lines)
        {
            SendEventArgs args = new SendEventArgs();
            args.LineNum = lines.Length;
            // More than 64 lines makes CopyTo throw, since SendData has 64 slots; LineNum tells
            // the handler how many are filled.
            lines.CopyTo(args.SendData, 0);
            SendEvent(this, args);
        }

        //パラメータの送信と設定の保存
        private bool ApplySettings()
        {
            // Runs every control's own input check first, as leaving each box would.
            ValidateChildren();
            string[] lines;
            try
            {
                // Built before anything is sent or saved, so a bad Tfnc entry leaves both the
                // controller and the settings untouched.
                lines = ParameterLines();
            }
            catch (FormatException)
            {
                MessageBox.Show(Resources.ErrInputNumeric, Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Returning false keeps the dialog open when OK was pressed.
                return false;
            }
            // Parameters go to the controller first; the choices below only change the stored
            // settings.
            SendLines(lines);

            // FicPropStruct is a class, so these writes land directly in FanduinaSettings.FicProp.
            FicPropStruct prop = FanduinaSettings.FicProp[FicNum];
            for (int i = 0; i < fanAlarm.Length; i++)
            {
                prop.AlarmFanEnable[i] = fanAlarm[i].Checked;
            }
            for (int i = 0; i < thmAlarm.Length; i++)
            {
                prop.AlarmThmEnable[i] = thmAlarm[i].IsAlarmEnable;
                prop.AlarmThmValue[i] = thmAlarm[i].AlarmThm;
                prop.ExThermoType[i] = exThermo[i].ExThermoType;
                prop.ExThermoName[i] = exThermo[i].ExThermoName;
                prop.ExtSoftType[i] = exThermo[i].ExtSoftType;
                prop.ExtSoftName[i] = exThermo[i].ExtSoftName;
                prop.ExThermoAdjust[i] = exThermo[i].ExThermoAdjust;
                prop.ExThermoKeep[i] = exThermo[i].ExThermoKeep;
            }
            prop.AlarmByBalloon = checkBalloon.Checked;
            prop.AlarmBySound = checkSound.Checked;
            prop.AlarmThmTimer = (int)boxAlarmTimer.Value;
            prop.LogEnable = checkLog.Checked;
            prop.LogInterval = (int)boxLogInterval.Value;
            return true;
        }

        //SetPrm,<名前>,<ファンごと／センサーごとの値>...
        private string[] ParameterLines()
        {
            // Each line names one parameter and then lists its value for every fan in order; four
            // default fans give "SetPrm,Tmin,30,30,30,30".
            string fanNam = "SetPrm,FanNam";
            string tmin = "SetPrm,Tmin";
            string tmax = "SetPrm,Tmax";
            string tstop = "SetPrm,Tstop";
            string dmin = "SetPrm,Dmin";
            string dmax = "SetPrm,Dmax";
            string dman = "SetPrm,Dman";
            string fanThm = "SetPrm,FanThm";
            string fanMan = "SetPrm,FanMan";
            string fanPls = "SetPrm,FanPls";
            for (int i = 0; i < fanParam.Length; i++)
            {
                FanParamStruct fan = fanParam[i].FanParams;
                // Padded names such as "Fan1  " go out trimmed as "Fan1".
                fanNam += "," + fan.FanName.Trim();
                tmin += "," + fan.Tmin;
                tmax += "," + fan.Tmax;
                tstop += "," + fan.Tstop;
                dmin += "," + fan.Dmin;
                dmax += "," + fan.Dmax;
                dman += "," + fan.Dman;
                fanThm += "," + fan.FanThm;
                fanMan += "," + fan.FanMan;
                fanPls += "," + fan.FanPls;
            }
            string thmNam = "SetPrm,ThmNam";
            string thmThpLine = "SetPrm,ThmThp";
            for (int i = 0; i < thmName.Length; i++)
            {
                thmNam += "," + thmName[i].Text.Trim();
                // Sensors without a Thp box send 0, the No Replace value.
                thmThpLine += "," + (thmThp[i] == null ? 0 : thmThp[i].Index);
            }

            string[] lines = new string[64];
            int count = 0;
            lines[count++] = fanNam;
            lines[count++] = tmin;
            lines[count++] = tmax;
            lines[count++] = tstop;
            lines[count++] = dmin;
            lines[count++] = dmax;
            lines[count++] = dman;
            lines[count++] = fanThm;
            lines[count++] = fanMan;
            // Lines for missing features are left out rather than sent empty: without pulse, Thp
            // or external-sensor support the batch is the nine fan lines plus ThmNam, 10 in all;
            // with all three and two external sensors it is 14.
            if (fic.IsFanPlsAvailable)
            {
                lines[count++] = fanPls;
            }
            lines[count++] = thmNam;
            if (fic.IsThmThpAvailable)
            {
                lines[count++] = thmThpLine;
            }
            for (int i = 0; i < thmTfnc.Length; i++)
            {
                if (thmTfnc[i] != null)
                {
                    // The bank number is the sensor's number counted from 1, as the board reports it.
                    string tfnc = "SetPrm,Tfnc," + (i + 1);
                    // Entries are trimmed and must be integers: " 1, 2 ,3" adds ",1,2,3", while an
                    // empty entry or a trailing comma makes Convert.ToInt32 throw FormatException,
                    // which ApplySettings catches.
                    string[] values = thmTfnc[i].Text.Split(',');
                    for (int k = 0; k < values.Length; k++)
                    {
                        tfnc += "," + Convert.ToInt32(values[k].Trim());
                    }
                    lines[count++] = tfnc;
                }
            }
            // Cut to the filled entries so LineNum in SendLines matches the lines actually built.
            string[] result = new string[count];
            Array.Copy(lines, result, count);
            return result;
        }

        private void buttonApply_Click(object sender, EventArgs e)
        {
            // Apply leaves the dialog open whether or not the input was accepted.
            ApplySettings();
        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            if (ApplySettings())
            {
                Close();
            }
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            // Closes without sending; anything already sent with Apply stays in effect.
            Close();
        }
    }
}
