/*
 * A WinForms control that edits one fan's settings: its name, the temperature and duty range, the
 * sensor number, the stop temperature, the manual duty and flag, and the pulse count. Assigning
 * FanParams writes the struct into the enabled fields; reading FanParams first copies the fields
 * back into the struct, using fixed values for any disabled group. The availability properties
 * enable, disable and recolor groups of inputs, and each text box is checked when it loses focus
 * or when Enter is pressed. Pressing or focusing the manual duty slider starts a test mode:
 * TestModeEvent is raised once on entry, on every timer tick, and once on exit.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

namespace FanduinaV3CS
{
    // FanduinaV3dllFicのUserControlクラス
    public class FicConfigDialogFanParam : UserControl
    {
        #region フィールド変数の管理

        // フィールド変数
        private FanParamStruct fanParams;

        // 下位プロパティによって設定される変数
        private int thmCount = 6;  // 温度センサー数
        /// <summary>
        /// Fan, PWM, CSF and manual groups start available and the other flags start off; only the
        /// property setters update the controls, so writing these fields directly leaves the UI
        /// unchanged.
        /// </summary>
        private bool isFanAvailable = true;
        private bool isPWMAvailable = true;
        private bool isCSFAvaiable = true;
        private bool isManualAvailable = true;
        /// <summary>
        /// When set, the sensor selector may go down to 0 instead of 1.
        /// </summary>
        private bool isMaxThmAvailable;
        private bool isTestModeOn;
        private bool isFanPlsAvailable;

        // テストモードの種別
        private const int TESTMODE_ENTER = 1;
        /// <summary>
        /// These values match the TestMode numbers sent by EnterTestMode (1), ExecTestMode (0) and
        /// ExitTestMode (-1).
        /// </summary>
        private const int TESTMODE_EXIT = -1;
        private const int TESTMODE_EXEC = 0;

        // フィールド変数の初期化
        private Color foreColor = System.Drawing.Color.Black;
        private Color nameColor = System.Drawing.Color.White;
        /// <summary>
        /// The group colors match the designer's initial colors, so an Enable method restores the
        /// look the control started with.
        /// </summary>
        private Color tempColor = System.Drawing.Color.FromArgb(255, 192, 192);
        private Color dutyColor = System.Drawing.Color.FromArgb(255, 255, 192);
        private Color thmColor = System.Drawing.Color.FromArgb(192, 255, 192);
        private Color stopColor = System.Drawing.Color.FromArgb(192, 255, 255);
        private Color manualColor = System.Drawing.Color.FromArgb(255, 224, 192);
        private Color autoColor = System.Drawing.Color.DarkGray;
        private Color fanplsColor = System.Drawing.Color.Khaki;
        private Color disableColor = System.Drawing.Color.Gray;

        #endregion
        #region プロパティの登録

        // ficnum
        public int FicNum { get { return this.fanParams.FicNum; } set { this.fanParams.FicNum = value; } }

        // fannum
        public int FanNum { get { return this.fanParams.FanNum; } set { this.fanParams.FanNum = value; } }

        // fanname
        public string FanName
        {
            get
            {
                // Reads the text box on every get, even when the fan group is disabled, and pads
                // it to six characters, e.g. "CPU" becomes "CPU" plus three spaces.
                fanParams.FanName = boxFanName.Text.PadRight(6, ' ');
                return fanParams.FanName;
            }
            set { this.fanParams.FanName = value; }
        }

        // fantach
        public int FanTach { set { fanTach.Text = value.ToString(); } }

        // fanparams
        public FanParamStruct FanParams
        {
            // The getter syncs the UI into the struct before returning it, so callers see unsaved
            // edits; the setter stores first, then pushes the values to the controls.
            get { this.FanParamsGet(); return this.fanParams; }
            set { this.fanParams = value; this.FanParamsSet(); }
        }

        // 温度センサー数
        public int ThmCount
        {
            get { return this.thmCount; }
            // This changes only the selector's upper bound; FanParamsSet sets it again from this
            // field each time it runs.
            set { thmCount = value; boxFanThm.Maximum = thmCount; }
        }

        // ファン制御の有無
        public bool IsFanAvailable
        {
            get { return this.isFanAvailable; }
            set { isFanAvailable = value; if (value) { EnableFan(); } else { DisableFan(); } }
        }

        // 温度連動モード
        public bool IsPWMAvailable
        {
            get { return this.isPWMAvailable; }
            set { isPWMAvailable = value; if (value) { EnablePWM(); } else { DisablePWM(); } }
        }

        // 連続モード
        public bool IsCSFAvailable
        {
            get { return this.isCSFAvaiable; }
            set { isCSFAvaiable = value; if (value) { EnableCSF(); } else { DisableCSF(); } }
        }

        // 手動モード
        public bool IsManualAvailable
        {
            get { return this.isManualAvailable; }
            // EnableManual enables the manual checkbox only if PWM is already available, and
            // DisablePWM turns it off, so IsPWMAvailable should be set before IsManualAvailable.
            set { isManualAvailable = value; if (value) { EnableManual(); } else { DisableManual(); } }
        }

        public bool IsMaxThmAvailable
        {
            get { return this.isMaxThmAvailable; }
            // Raising the minimum to 1 also raises a selector value of 0 to 1, because
            // NumericUpDown keeps Value within its bounds.
            set { isMaxThmAvailable = value; if (value) { boxFanThm.Minimum = 0; } else { boxFanThm.Minimum = 1; } }
        }

        public bool IsTestModeOn
        {
            get { return this.isTestModeOn; }
            // Only the slider color changes here; the timer and the events are handled by
            // EnterTestMode and ExitTestMode.
            set { isTestModeOn = value; if (value) { barDman.BackColor = manualColor; } else { barDman.BackColor = autoColor; } }
        }

        public bool IsFanPlsAvailable
        {
            get { return this.isFanPlsAvailable; }
            set { isFanPlsAvailable = value; if (value) { EnableFanPls(); } else { DisableFanPls(); } }
        }

        #endregion
        #region コンストラクタおよびイベントハンドラ

        public FicConfigDialogFanParam()
        {
            this.InitializeComponent();
            this.Load += new EventHandler(this.FicConfigDialogFanParam_Load);
        }

        private void FicConfigDialogFanParam_Load(object sender, EventArgs e)
        {
            // Runs on the control's first load and pushes a fresh struct into every enabled field,
            // so anything assigned through FanParams before that point is replaced.
            this.FanParams = new FanParamStruct(0, 0);
        }

        #endregion
        #region メソッドの登録

        // ファンパラメータフィールドの値を反映
        private void FanParamsGet()
        {    
            // Each group takes its value from the UI when available and a fixed value otherwise;
            // Convert.ToInt32 throws on non-integer text, so the validators must have left
            // integers in the boxes.
            if (isFanAvailable) { fanParams.FanName = boxFanName.Text.PadRight(6, ' '); }
            else { fanParams.FanName = "      "; }

            if (isPWMAvailable)
            {
                fanParams.Tmin = Convert.ToInt32(boxTmin.Text);
                fanParams.Tmax = Convert.ToInt32(boxTmax.Text);
                fanParams.Dmin = Convert.ToInt32(boxDmin.Text);
                fanParams.Dmax = Convert.ToInt32(boxDmax.Text);
                fanParams.FanThm = Convert.ToInt32(boxFanThm.Value);
                // FanPls is set again at the end of this method from its own flag, and that later
                // value is the one kept.
                fanParams.FanPls = Convert.ToInt32(boxFanPls.Value);

            }
            else
            {
                // With PWM off, the fixed range is 0 to 99 degrees with both duties at 100, sensor
                // 1 and pulse count 2.
                fanParams.Tmin = 0;
                fanParams.Tmax = 99;
                fanParams.Dmin = 100;
                fanParams.Dmax = 100;
                fanParams.FanThm = 1;
                fanParams.FanPls = 2;
            }

            if (isCSFAvaiable) { fanParams.Tstop = Convert.ToInt32(boxTstop.Text); }
            else { fanParams.Tstop = 0; }

            if (isManualAvailable)
            {
                // FanMan is stored as 1 when the checkbox is ticked and 0 otherwise.
                fanParams.Dman = Convert.ToInt32(boxDman.Text);
                fanParams.FanMan = 0;
                if (boxFanMan.Checked) { fanParams.FanMan = 1; }
            }
            else
            {
                fanParams.Dman = 100;
                fanParams.FanMan = 0;
            }

            if (isFanPlsAvailable) { fanParams.FanPls = Convert.ToInt32(boxFanPls.Value); }
            else { fanParams.FanPls = 2; }
        }

        // ファンパラメータフィールドの値をUIに反映
        private void FanParamsSet()
        {
            // Only enabled groups are written, so a disabled field keeps whatever text it held
            // before.
            if (isFanAvailable) { boxFanName.Text = fanParams.FanName; }

            if (isPWMAvailable)
            {
                boxTmin.Text = fanParams.Tmin.ToString();
                boxTmax.Text = fanParams.Tmax.ToString();
                boxDmin.Text = fanParams.Dmin.ToString();
                boxDmax.Text = fanParams.Dmax.ToString(); 

                // The check uses the bounds already on the selector, which are reapplied only
                // further down; e.g. with a maximum of 6 and FanThm 9, an error is shown and the
                // selector becomes 6.
                int thm = fanParams.FanThm;
                if (thm < Convert.ToInt32(boxFanThm.Minimum))
                {
                    MessageBox.Show(Properties.Resources.ErrFanThm, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    boxFanThm.Value = boxFanThm.Minimum;
                }
                else if (thm > Convert.ToInt32(boxFanThm.Maximum))
                {
                    MessageBox.Show(Properties.Resources.ErrFanThm, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    boxFanThm.Value = boxFanThm.Maximum;
                }
                else { boxFanThm.Value = Convert.ToDecimal(thm); }
            }

            if (isCSFAvaiable) { boxTstop.Text = fanParams.Tstop.ToString(); }

            if (isManualAvailable)
            {
                boxDman.Text = fanParams.Dman.ToString();
                // TrackBar throws when Value falls outside its 0 to 100 range, so Dman must lie in
                // that range.
                barDman.Value = fanParams.Dman;
                boxFanMan.Checked = false; if (fanParams.FanMan != 0) { boxFanMan.Checked = true; }
            }

            // The bounds are reset from the flags after the value was placed, and NumericUpDown
            // pulls the value inside them if needed.
            if (isMaxThmAvailable) { boxFanThm.Minimum = 0; }
            else { boxFanThm.Minimum = 1; }
            boxFanThm.Maximum = thmCount;

            // boxFanPls accepts 0 to 8, so a FanPls outside that range makes this assignment
            // throw.
            if (isFanPlsAvailable) { boxFanPls.Value = fanParams.FanPls; }
            else { boxFanPls.Value = 2; }
        }


        // ファンパラメータ入力欄の使用可否設定
        private void EnableFan()
        {
            boxFanName.BackColor = nameColor;
            boxFanName.Enabled = true; 
        }

        private void DisableFan()
        {
            boxFanName.BackColor = disableColor;
            boxFanName.Enabled = false;
        }

        /// <summary>
        /// The manual checkbox is not re-enabled here; EnableManual decides it, while DisablePWM
        /// below does turn it off.
        /// </summary>
        private void EnablePWM()
        {
            boxTmin.BackColor = tempColor;
            boxDmin.BackColor = dutyColor;
            boxTmax.BackColor = tempColor;
            boxDmax.BackColor = dutyColor;
            boxFanThm.ForeColor = foreColor;
            boxFanThm.BackColor = thmColor;
            boxTmin.Enabled = true;
            boxDmin.Enabled = true;
            boxTmax.Enabled = true;
            boxDmax.Enabled = true;
            boxFanThm.Enabled = true;
        }

        private void DisablePWM()
        {
            boxTmin.BackColor = disableColor;
            boxDmin.BackColor = disableColor;
            boxTmax.BackColor = disableColor;
            boxDmax.BackColor = disableColor;
            boxFanThm.ForeColor = disableColor;
            boxFanThm.BackColor = disableColor;
            boxTmin.Enabled = false;
            boxDmin.Enabled = false;
            boxTmax.Enabled = false;
            boxDmax.Enabled = false;
            boxFanThm.Enabled = false;
            boxFanMan.Enabled = false;
        }

        private void EnableCSF()
        {
            boxTstop.BackColor = stopColor;
            boxTstop.Enabled = true;
        }

        private void DisableCSF()
        {
            boxTstop.BackColor = disableColor;
            boxTstop.Enabled = false;
        }

        private void EnableManual()
        {
            boxDman.BackColor = manualColor;
            boxDman.Enabled = true;
            barDman.Enabled = true;
            // The manual checkbox needs the PWM group, so it stays off whenever PWM is
            // unavailable.
            if (isPWMAvailable) { boxFanMan.Enabled = true; }
            else { boxFanMan.Enabled = false; }
        }

        private void DisableManual()
        {
            boxDman.BackColor = disableColor;
            boxDman.Enabled = false;
            boxFanMan.Enabled = false;
            barDman.Enabled = false;
        }

        private void EnableFanPls()
        {
            boxFanPls.BackColor = fanplsColor;
            boxFanPls.Enabled = true;
        }

        private void DisableFanPls()
        {
            boxFanPls.BackColor = disableColor;
            boxFanPls.Enabled = false;
        }

        #endregion
        #region UIイベントと入力テキスト正当性確認

        // 数字の入力確認
        private bool NumCheck(string text)
        {
            // Accepts integers from 0 to 100 inclusive: "101" gives a range message and "abc" or
            // an empty box gives a numeric message, and both return false.
            try
            {
                int i;

                i = Convert.ToInt32(text);

                if ((i < 0) | (i > 100))
                {
                    MessageBox.Show(Properties.Resources.ErrInputValue, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return false;
                }
                else
                {
                    return true;
                }
            }
            catch
            {
                MessageBox.Show(Properties.Resources.ErrInputNumeric, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
        }

        // ファン名称について文字数の入力チェック
        private void boxFanName_Validating(object sender, CancelEventArgs e)
        {
            // Trimming comes first, so "  FAN1234 " becomes "FAN1234" (7 characters), shows the
            // message, and is cut to "FAN123".
            boxFanName.Text = boxFanName.Text.Trim();

            int i = boxFanName.TextLength;
            // A length outside 1..6 shows a message and a longer name is cut to six characters;
            // e.Cancel is not set, so focus can still leave the box.
            if ((i < 1) | (i > 6))
            {
                MessageBox.Show(Properties.Resources.ErrFanName, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
                if (i > 6) { boxFanName.Text = boxFanName.Text.Substring(0, 6); }
            }
        }

        // エンターキーが押された場合に入力チェック
        private void boxFanName_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                // The Enter-key path passes null for the event args, which works only because the
                // validating handlers never touch e.
                boxFanName_Validating(this, null);
            }
        }

        // 低温温度について入力テキストの正当性監査
        private void boxTmin_Validating(object sender, CancelEventArgs e)
        {
            if (!(NumCheck(boxTmin.Text)))
            {
                // Each reset value (Tmin 0, Dmin 100, Tmax 99, Dmax 100) equals the value
                // FanParamsGet uses when the PWM group is disabled.
                boxTmin.Text = "0";
            }
        }

        // エンターキーが押された場合に入力チェック
        private void boxTmin_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                boxTmin_Validating(this, null);
            }
        }

        // 低温回転数について入力テキストの正当性監査
        private void boxDmin_Validating(object sender, CancelEventArgs e)
        {
            if (!(NumCheck(boxDmin.Text)))
            {
                boxDmin.Text = "100";
            }
        }

        // エンターキーが押された場合に入力チェック
        private void boxDmin_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                boxDmin_Validating(this, null);
            }
        }

        // 高温温度について入力テキストの正当性監査
        private void boxTmax_Validating(object sender, CancelEventArgs e)
        {
            if (!(NumCheck(boxTmax.Text)))
            {
                boxTmax.Text = "99";
            }
        }

        // エンターキーが押された場合に入力チェック
        private void boxTmax_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                boxTmax_Validating(this, null);
            }
        }

        // 高温回転数について入力テキストの正当性監査
        private void boxDmax_Validating(object sender, CancelEventArgs e)
        {
            if (!(NumCheck(boxDmax.Text)))
            {
                boxDmax.Text = "100";
            }
        }

        // エンターキーが押された場合に入力チェック
        private void boxDmax_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                boxDmax_Validating(this, null);
            }
        }

        // 停止温度について入力テキストの正当性監査
        private void boxTstop_Validating(object sender, CancelEventArgs e)
        {
            // The allowed range is -250 to 99; an out-of-range number shows a message but keeps
            // its text, while non-numeric text is reset to 0.
            try
            {
                int i = Convert.ToInt32(boxTstop.Text);

                if ((i < -250) | (i > 99))
                {
                    MessageBox.Show(Properties.Resources.ErrTstopValue, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            catch
            {
                MessageBox.Show(Properties.Resources.ErrInputNumeric, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
                boxTstop.Text = "0";
            }
        }

        // エンターキーが押された場合に入力チェック
        private void boxTstop_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                boxTstop_Validating(this, null);
            }
        }

        // 手動回転数について入力テキストの正当性監査
        private void boxDman_Validating(object sender, CancelEventArgs e)
        {
            if (!(NumCheck(boxDman.Text)))
            {
                boxDman.Text = "100";
            }

            // スライダーの値を変更
            barDman.Value = Convert.ToInt32(boxDman.Text);
        }

        // エンターキーが押された場合に入力チェック
        private void boxDman_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                boxDman_Validating(this, null);
            }
        }

        #endregion
        #region 手動回転数のテストモード

        /// <summary>
        /// Subscribers receive TestMode 1 on entry, 0 on each timer tick and -1 on exit, always
        /// with this FanNum and the slider's current duty.
        /// </summary>
        public event EventHandler<TestModeEventArgs> TestModeEvent;

        //テストモードに突入
        private void barDman_Enter(object sender, System.EventArgs e)
        {
            // Focus and a mouse press both start test mode; EnterTestMode ignores repeats while it
            // is already on.
            EnterTestMode();
        }

        //テストモード終了
        private void barDman_MouseLeave(object sender, System.EventArgs e)
        {
            // Test mode ends when the mouse leaves the slider, even if the slider keeps the focus,
            // and when the focus leaves it; a later click on it starts test mode again.
            ExitTestMode();
        }

        //テストモードに突入
        private void barDman_MouseDown(object sender, MouseEventArgs e)
        {
            EnterTestMode();
        }

        // タイマー:テストモードの実行
        private void timer1_Tick(object sender, EventArgs e)
        {
            // The text box follows the slider on each tick (WinForms Timer default interval 100
            // ms) before the exec event is sent.
            boxDman.Text = barDman.Value.ToString();
            ExecTestMode();
        }

        //テストモードに突入
        private void EnterTestMode()
        {
            // The guard gives one entry event per session; the flag is set and the timer started
            // before subscribers are told.
            if (!IsTestModeOn)
            {
                IsTestModeOn = true;
                timer1.Start();

                TestModeEventArgs testevent = new TestModeEventArgs();
                testevent.TestMode = 1;
                testevent.FanNum = this.FanNum;
                testevent.Duty = barDman.Value;

                TestModeEvent(this, testevent);
            }
        }

        //テストモードの実行
        private void ExecTestMode()
        {
            // Ticks that arrive after exit raise nothing because the flag is already cleared.
            if (IsTestModeOn)
            {
                TestModeEventArgs testevent = new TestModeEventArgs();
                testevent.TestMode = 0;
                testevent.FanNum = this.FanNum;
                testevent.Duty = barDman.Value;

                TestModeEvent(this, testevent);
            }
        }

        //テストモード終了
        private void ExitTestMode()
        {
            // Stopping the timer here ends the exec events, and the exit event reports the
            // slider's last duty.
            if (IsTestModeOn)
            {
                IsTestModeOn = false;
                timer1.Stop();

                TestModeEventArgs testevent = new TestModeEventArgs();
                testevent.TestMode = -1;
                testevent.FanNum = this.FanNum;
                testevent.Duty = barDman.Value;

                TestModeEvent(this, testevent);
            }
        }


        #endregion
        #region コンポーネント デザイナーで生成されたコード

        /// <summary>
        /// timer1 is created in this container, so disposing it also disposes the timer.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label fanTach;
        private System.Windows.Forms.TrackBar barDman;
        private System.Windows.Forms.CheckBox boxFanMan;
        private System.Windows.Forms.TextBox boxDman;
        private System.Windows.Forms.NumericUpDown boxFanThm;
        private System.Windows.Forms.TextBox boxTstop;
        private System.Windows.Forms.TextBox boxDmax;
        private System.Windows.Forms.TextBox boxTmax;
        private System.Windows.Forms.TextBox boxDmin;
        private System.Windows.Forms.TextBox boxTmin;
        private System.Windows.Forms.TextBox boxFanName;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.NumericUpDown boxFanPls;

        // 使用中のリソースをすべてクリーンアップ
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The designer sets the slider to 0..100 starting at 100, the sensor selector to 1..4
        /// (replaced later by ThmCount), and pulses to a maximum of 8 starting at 2; the slider's
        /// Leave and MouseLeave share one handler.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FicConfigDialogFanParam));
            this.fanTach = new System.Windows.Forms.Label();
            this.barDman = new System.Windows.Forms.TrackBar();
            this.boxFanMan = new System.Windows.Forms.CheckBox();
            this.boxDman = new System.Windows.Forms.TextBox();
            this.boxFanThm = new System.Windows.Forms.NumericUpDown();
            this.boxTstop = new System.Windows.Forms.TextBox();
            this.boxDmax = new System.Windows.Forms.TextBox();
            this.boxTmax = new System.Windows.Forms.TextBox();
            this.boxDmin = new System.Windows.Forms.TextBox();
            this.boxTmin = new System.Windows.Forms.TextBox();
            this.boxFanName = new System.Windows.Forms.TextBox();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.boxFanPls = new System.Windows.Forms.NumericUpDown();
            ((System.ComponentModel.ISupportInitialize)(this.barDman)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxFanThm)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxFanPls)).BeginInit();
            this.SuspendLayout();
            // 
            // fanTach
            // 
            resources.ApplyResources(this.fanTach, "fanTach");
            this.fanTach.BackColor = System.Drawing.Color.LightGray;
            this.fanTach.Name = "fanTach";
            // 
            // barDman
            // 
            resources.ApplyResources(this.barDman, "barDman");
            this.barDman.BackColor = System.Drawing.Color.DarkGray;
            this.barDman.Maximum = 100;
            this.barDman.Name = "barDman";
            this.barDman.TickFrequency = 10;
            this.barDman.Value = 100;
            this.barDman.Enter += new System.EventHandler(this.barDman_Enter);
            this.barDman.MouseDown += new System.Windows.Forms.MouseEventHandler(this.barDman_MouseDown);
            this.barDman.MouseLeave += new System.EventHandler(this.barDman_MouseLeave);
            this.barDman.Leave += new System.EventHandler(this.barDman_MouseLeave);
            // 
            // boxFanMan
            // 
            resources.ApplyResources(this.boxFanMan, "boxFanMan");
            this.boxFanMan.Name = "boxFanMan";
            this.boxFanMan.UseVisualStyleBackColor = true;
            // 
            // boxDman
            // 
            resources.ApplyResources(this.boxDman, "boxDman");
            this.boxDman.BackColor = System.Drawing.Color.FromArgb(255, 224, 192);
            this.boxDman.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.boxDman.Name = "boxDman";
            this.boxDman.KeyDown += new System.Windows.Forms.KeyEventHandler(this.boxDman_KeyDown);
            this.boxDman.Validating += new System.ComponentModel.CancelEventHandler(this.boxDman_Validating);
            // 
            // boxFanThm
            // 
            resources.ApplyResources(this.boxFanThm, "boxFanThm");
            this.boxFanThm.BackColor = System.Drawing.Color.FromArgb(192, 255, 192);
            this.boxFanThm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.boxFanThm.Maximum = new decimal(new int[] { 4, 0, 0, 0 });
            this.boxFanThm.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.boxFanThm.Name = "boxFanThm";
            this.boxFanThm.Value = new decimal(new int[] { 1, 0, 0, 0 });
            // 
            // boxTstop
            // 
            resources.ApplyResources(this.boxTstop, "boxTstop");
            this.boxTstop.BackColor = System.Drawing.Color.FromArgb(192, 255, 255);
            this.boxTstop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.boxTstop.Name = "boxTstop";
            this.boxTstop.KeyDown += new System.Windows.Forms.KeyEventHandler(this.boxTstop_KeyDown);
            this.boxTstop.Validating += new System.ComponentModel.CancelEventHandler(this.boxTstop_Validating);
            // 
            // boxDmax
            // 
            resources.ApplyResources(this.boxDmax, "boxDmax");
            this.boxDmax.BackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.boxDmax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.boxDmax.Name = "boxDmax";
            this.boxDmax.KeyDown += new System.Windows.Forms.KeyEventHandler(this.boxDmax_KeyDown);
            this.boxDmax.Validating += new System.ComponentModel.CancelEventHandler(this.boxDmax_Validating);
            // 
            // boxTmax
            // 
            resources.ApplyResources(this.boxTmax, "boxTmax");
            this.boxTmax.BackColor = System.Drawing.Color.FromArgb(255, 192, 192);
            this.boxTmax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.boxTmax.Name = "boxTmax";
            this.boxTmax.KeyDown += new System.Windows.Forms.KeyEventHandler(this.boxTmax_KeyDown);
            this.boxTmax.Validating += new System.ComponentModel.CancelEventHandler(this.boxTmax_Validating);
            // 
            // boxDmin
            // 
            resources.ApplyResources(this.boxDmin, "boxDmin");
            this.boxDmin.BackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.boxDmin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.boxDmin.Name = "boxDmin";
            this.boxDmin.KeyDown += new System.Windows.Forms.KeyEventHandler(this.boxDmin_KeyDown);
            this.boxDmin.Validating += new System.ComponentModel.CancelEventHandler(this.boxDmin_Validating);
            // 
            // boxTmin
            // 
            resources.ApplyResources(this.boxTmin, "boxTmin");
            this.boxTmin.BackColor = System.Drawing.Color.FromArgb(255, 192, 192);
            this.boxTmin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.boxTmin.Name = "boxTmin";
            this.boxTmin.KeyDown += new System.Windows.Forms.KeyEventHandler(this.boxTmin_KeyDown);
            this.boxTmin.Validating += new System.ComponentModel.CancelEventHandler(this.boxTmin_Validating);
            // 
            // boxFanName
            // 
            resources.ApplyResources(this.boxFanName, "boxFanName");
            this.boxFanName.BackColor = System.Drawing.Color.White;
            this.boxFanName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.boxFanName.Name = "boxFanName";
            this.boxFanName.KeyDown += new System.Windows.Forms.KeyEventHandler(this.boxFanName_KeyDown);
            this.boxFanName.Validating += new System.ComponentModel.CancelEventHandler(this.boxFanName_Validating);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // boxFanPls
            // 
            resources.ApplyResources(this.boxFanPls, "boxFanPls");
            this.boxFanPls.BackColor = System.Drawing.Color.Khaki;
            this.boxFanPls.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.boxFanPls.Maximum = new decimal(new int[] { 8, 0, 0, 0 });
            this.boxFanPls.Name = "boxFanPls";
            this.boxFanPls.Value = new decimal(new int[] { 2, 0, 0, 0 });
            // 
            // FicConfigDialogFanParam
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.DarkGray;
            this.Controls.Add(this.boxFanPls);
            this.Controls.Add(this.fanTach);
            this.Controls.Add(this.barDman);
            this.Controls.Add(this.boxFanMan);
            this.Controls.Add(this.boxDman);
            this.Controls.Add(this.boxFanThm);
            this.Controls.Add(this.boxTstop);
            this.Controls.Add(this.boxDmax);
            this.Controls.Add(this.boxTmax);
            this.Controls.Add(this.boxDmin);
            this.Controls.Add(this.boxTmin);
            this.Controls.Add(this.boxFanName);
            this.Name = "FicConfigDialogFanParam";
            ((System.ComponentModel.ISupportInitialize)(this.barDman)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxFanThm)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxFanPls)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
