/*
 * Drives one fan-controller board over a serial COM port, a USB-HID device or an in-process
 * simulated board (VrtPort), chosen by the three-letter prefix of the selected port name. Received
 * text lines reach the UI thread through Invoke into SetText, which echoes them to the list box
 * and hands them to ReceivedData; ReceivedData splits each line on commas and fills the fan,
 * temperature, parameter and humidity arrays, the info controls and the config dialog. Outgoing
 * command lines from the config dialog, the send box and SendExThm all go through ficDialog_Send,
 * which writes to whichever transport portType selects. Timers poll HID and the simulator every 10
 * ms, reconnect when no line has arrived between two port-check ticks, raise fan and temperature
 * alarm events, and append a log line. A "Prm,Firm" line sets the fan and sensor counts that bound
 * the alarm and log loops; until one arrives those counts are 0 and both loops do nothing.
 */
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.IO;
using FanduinaV3CS.Properties;

namespace FanduinaV3CS
{
    public partial class FanduinoInterface : Form
    {
        //===================================
        //  変　数
        //===================================
        private MainForm mainForm;                  //親フォーム
        /// <summary>
        /// Holds one of the PORTTYPE_* values; PortOpen sets it, and ficDialog_Send uses it to
        /// decide which transport a command line goes to.
        /// </summary>
        private int portType;                       //ポートタイプ
        /// <summary>
        /// Target port name. The combo box's TextChanged handler and the PortName setter write it;
        /// PortConnect opens it and saves it to settings; HidPortReconnect reopens it.
        /// </summary>
        private string portName;                    //ポート名
        /// <summary>
        /// Stays null until the Config button is first clicked. ReceivedData writes fan tach values
        /// into it and asks it to refresh the humidity view.
        /// </summary>
        public FicConfigDialog FicDialog;           //コンフィグダイアログへのポインタ
       
        //---------------------
        //番号　ハードウェア情報
        //---------------------
        public int FicNum
        {
            // The board number is stored only as the FicNumber label's text and is parsed on every
            // read, so the label must hold an integer. It indexes FanduinaSettings.FicProp
            // throughout.
            get { return Convert.ToInt32(this.FicNumber.Text); }
            // Writing the number updates the label, and later reads return the new value.
            set { this.FicNumber.Text = value.ToString(); }
        }
        /// <summary>
        /// This and the counts below are filled from FicRev when a "Prm,Firm" line arrives. They
        /// stay 0 until then, so the alarm checks and log columns cover no fans or sensors.
        /// </summary>
        public int FanCount { get; set; }           //ファン最大数
        public int ThmCount { get; set; }           //温度センサー最大数
        public int ImpThmCount { get; set; }        //内部温度センサー最大数
        /// <summary>
        /// ImpThmCount and ExpThmCount split the thermistors: indices below ImpThmCount are
        /// internal, and the next ExpThmCount indices are external, which is the order LogHeader
        /// and LogLine write them in.
        /// </summary>
        public int ExpThmCount { get; set; }        //外部温度センサー最大数
        public int ThpThmCount { get; set; }        //温度湿度センサー数
        /// <summary>
        /// PwmCount can be lower than FanCount; the Prm parsing then fills the extra fans from
        /// shifted positions (see the Tmin case).
        /// </summary>
        public int PwmCount { get; set; }           //PWM出力端子数
        public string Firm { get; set; }            //ファームウェア名

        //---------------------
        //オプション設定
        //---------------------
        public bool IsCSFAvailable { get; set; }       //CFSオプションの有無
        /// <summary>
        /// The option flags are copied from FicRev on each Firm line and are not read again
        /// anywhere in this form.
        /// </summary>
        public bool IsManualAvailable { get; set; }    //手動設定の有無
        public bool IsMaxThmAvailable { get; set; }    //最大値接続の有無
        public bool IsExpThmAvailable { get; set; }    //外部センサーの有無
        public bool IsThmThpAvailable { get; set; }    //Thp機能の有無
        public bool IsFanPlsAvailable { get; set; }    //Plus機能の有無
        /// <summary>
        /// Set by "TestOn" and cleared by "TestOff" lines received from the board.
        /// </summary>
        public bool IsTestModeOn { get; set; }         //テストモードの状態


        /// <summary>
        /// Setting PortName also writes the combo box text, which raises TextChanged; the handler
        /// writes the same value back into portName.
        /// </summary>
        public string PortName
        {
            get
            {
                return (portName);
            }
            set
            {
                portName = value;
                // Writing the text this way keeps the visible selection and the stored name in
                // step without a separate refresh.
                this.comboBoxPort.Text = value;
            }
        }




        //===================================
        //  変　数
        //===================================
        // ファン情報
        public FanDataStruct[] FanData = new FanDataStruct[FicFanMax];
        /// <summary>
        /// The per-sensor arrays are sized by the constants below; the compiler resolves const
        /// values regardless of declaration order, so these initializers can use them. ThpData has
        /// a single element because all humidity values for the board go into one ThpDataStruct.
        /// </summary>
        public ThmDataStruct[] ThmData = new ThmDataStruct[FicThmMax];
        public ThpDataStruct[] ThpData = new ThpDataStruct[1];
        /// <summary>
        /// FanParam and ThmParam keep the last parameter values the board reported in "Prm" lines,
        /// indexed from 0 for fan or sensor 1.
        /// </summary>
        public FanParamStruct[] FanParam = new FanParamStruct[FicFanMax];
        public ThmParamStruct[] ThmParam = new ThmParamStruct[FicThmMax];
        /// <summary>
        /// ImpThmParam holds thermistors 0 to 3 and ExpThmParam holds thermistors 4 and 5, as the
        /// ThmNam case copies them (ThmParam index i goes to ExpThmParam[i - 4]).
        /// </summary>
        public ThmParamStruct[] ImpThmParam = new ThmParamStruct[FicImpThmMax];
        public ThmParamStruct[] ExpThmParam = new ThmParamStruct[FicExpThmMax];

        /// <summary>
        /// Fixed array sizes; the board's real counts come from FicRev and must not exceed these,
        /// or the Prm loops index past the arrays.
        /// </summary>
        private const int FicFanMax = 6;            //1台当たりのファン最大数
        private const int FicThmMax = 6;            //1台当たりの温度センサー最大数
        private const int FicThpMax = 6;            //1台当たりの湿度センサー最大数
        private const int FicImpThmMax = 4;         //1台当たりの内部温度センサー最大数
        private const int FicExpThmMax = 2;         //1台当たりの外部温度センサー最大数

        /// <summary>
        /// PortOpen maps the prefixes "HID", "COM" and "VRT" to these values; any other name gives
        /// PORTTYPE_OFF.
        /// </summary>
        private const int PORTTYPE_OFF = -1;        //通信オフ
        private const int PORTTYPE_COM = 0;         //シリアルポート
        private const int PORTTYPE_HID = 1;         //USB-HIDポート
        private const int PORTTYPE_VRT = 2;         //仮想COMポート

        //リストボックス表示サイズ
        private const int ListRowNum = 34;
        /// <summary>
        /// Window height, list box height and bottom-button top position for the normal (Nm) and
        /// expanded (Ex) layouts; Load and buttonListSize_Click switch between the two sets.
        /// </summary>
        private const int WindowHeightNm = 570;
        private const int ListBoxHeightNm = 270;
        private const int BottomBtnLocNm = 494;
        private const int WindowHeightEx = 800;
        private const int ListBoxHeightEx = 500;
        private const int BottomBtnLocEx = 724;

        //送受信データ
        private string serialReceived;
        /// <summary>
        /// Shared outgoing line: ficDialog_Send stores each line here before calling the transport
        /// send method, which reads it.
        /// </summary>
        private string serialSend;

        //リストボックス表示状態
        private bool dispSlow;
        /// <summary>
        /// dispSlow adds a 100 ms pause per list update, dispPause stops list updates, dispSend
        /// switches the list to show sent instead of received lines, dispExpand tracks the layout.
        /// </summary>
        private bool dispPause;
        private bool dispSend;
        private bool dispExpand;
        /// <summary>
        /// Number of list rows kept before the oldest is dropped. Load overwrites the initial 18
        /// with ListRowNum (34).
        /// </summary>
        private int listRowNum = 18;

        //HIDポート
        private const int HID_ModelMax = 2;
        /// <summary>
        /// The VendorID, ProductID and Type arrays are parallel tables indexed by model number (0
        /// to HID_ModelMax - 1). HidPortEnum passes them to the enumerator, and HidPortOpen looks
        /// them up again through the model index the enumerator reports.
        /// </summary>
        private const int HID_Control_Transfer = 0;
        private const int HID_Interrupt_Transfer = 1;
        private ushort[] HID_VendorID = new ushort[] { 5824, 5840 };
        private ushort[] HID_ProductID = new ushort[] { 10201, 1278 };
        private int[] HID_Type = new int[] { HID_Control_Transfer, HID_Interrupt_Transfer };
        /// <summary>
        /// hidEnum is rebuilt on each enumeration; hidPort is created only when a matching HID name
        /// is opened, so it is null before the first HID connection.
        /// </summary>
        private HidEnumClass hidEnum;
        private HidStringClass hidPort;
        /// <summary>
        /// Report length read from the opened HID device.
        /// </summary>
        private int hidReportLength;
        private byte[] hidSendBuffer = new byte[65];
        private byte[] hidRecvBuffer = new byte[65];

        //外部温度・送信イベント
        private ExThermoEnumArgs exArgs;
        /// <summary>
        /// Reused by both buttonSend_Click and SendExThm; each of them replaces it with a new
        /// instance before filling it.
        /// </summary>
        private SendEventArgs sdArgs;

        /// <summary>
        /// Display controls created in Load; ClearInfo and ReceivedData write into them, so they
        /// must exist before any port is connected.
        /// </summary>
        private FicFanInfo[] FanInfo = new FicFanInfo[FicFanMax];      //ファン情報
        private FicThmInfo[] ThmInfo = new FicThmInfo[FicThmMax];      //温度センサー情報

        /// <summary>
        /// Set to true by each non-empty line received on any transport and cleared by every
        /// timerPortCheck tick; a tick that finds it still false reconnects.
        /// </summary>
        private bool portCheck = true;

        /// <summary>
        /// Last external reading per sensor, already including the adjustment, used when
        /// ExThermoKeep asks to hold the previous value.
        /// </summary>
        private double[] exThermoLastValue = new double[FicThmMax];

        //仮想Fancon用
        private VrtPort vrtPort = new VrtPort();

        /// <summary>
        /// Decides the fan, PWM and sensor counts and the option flags from the firmware string.
        /// Load replaces this instance, and "Prm,Firm" sets its Firm.
        /// </summary>
        private FanduinoRevision FicRev = new FanduinoRevision();   //リビジョンによる機能制御

        //************************************
        //  仮想Fanconクラス
        //************************************
        private class VrtPort
        {
            /// <summary>
            /// Simulated board that answers text commands like the real one. WriteString consumes
            /// outgoing lines, and ReadString is polled every 10 ms to produce one reply line per
            /// call (often empty).
            /// </summary>
            public bool IsOpen = false;             //OPEN状態
            public int FicNum { get; set; }         //Fancon番号

            /// <summary>
            /// The constructor copies this initial value into ficRev before RestoreParam replaces
            /// it from settings.
            /// </summary>
            public string Firm = "F0.00";           //ファームウェア名
            /// <summary>
            /// Current simulated temperatures; ExtThm lines and the temperature edit controls
            /// overwrite them, and VrtFanDutyCalc reads them.
            /// </summary>
            public double[] Temperature = new double[FicThmMax];
            /// <summary>
            /// FanTach is derived from FanDuty by VrtFanTachCalc; FanDuty is derived from
            /// temperatures and parameters by VrtFanDutyCalc.
            /// </summary>
            public int[] FanTach = new int[FicFanMax];
            public double[] FanDuty = new double[FicFanMax];

            public FanDataStruct[] VrtFanData = new FanDataStruct[FicFanMax];
            public ThmDataStruct[] VrtThmData = new ThmDataStruct[FicThmMax];
            /// <summary>
            /// Simulated parameters; every SetPrm line updates them and copies them to the saved
            /// settings, so they survive restarts through RestoreParam.
            /// </summary>
            public FanParamStruct[] VrtFanParam = new FanParamStruct[FicFanMax];
            public ThmParamStruct[] VrtThmParam = new ThmParamStruct[FicThmMax];

            /// <summary>
            /// Bounds the simulator's loops (MaxFan, MaxThm) and its option checks. Its Firm is
            /// assigned only in the constructor, so it keeps the firmware string held there.
            /// </summary>
            private FanduinoRevision ficRev = new FanduinoRevision();

            /// <summary>
            /// Position in ReadString's output cycle: 0 to 300 in normal mode, 0 to 19 in test
            /// mode.
            /// </summary>
            private int lineNum = 0;
            /// <summary>
            /// vrtTestModeChanged marks that a TestOn or TestOff reply is still due; ReadString
            /// sends it once and clears the flag.
            /// </summary>
            private bool vrtTestModeON = false;             //TESTモード 状態
            private bool vrtTestModeChanged = false;        //TESTモード状態が変化
            /// <summary>
            /// Fan under test, numbered from 1; 0 means no fan is selected.
            /// </summary>
            private int vrtTestModeFan = 1;                 //TESTモード　ファンNo
            private int vrtTestModeDuty = 100;              //TESTモード　PWM Duty
            /// <summary>
            /// Counts Test lines since the tested fan was last named; more than vrtTestCountMax of
            /// them end test mode.
            /// </summary>
            private int vrtTestCount = 0;                   //TESTモードカウンター
            private const int vrtTestCountMax = 5;          //TESTモードをオフにするまでのタイマー数

            /// <summary>
            /// Tach reported at 100 % duty; duty scales it linearly.
            /// </summary>
            private const int vrtFanTach_MAX = 3000;
            /// <summary>
            /// A fixed seed gives the same tach jitter sequence on every run.
            /// </summary>
            private Random rand = new System.Random(1000);

            //************************************************
            //  VrtFan初期化
            //************************************************
            public VrtPort()
            {
                // At this point Firm still holds its initializer value "F0.00", so ficRev is set
                // from that string.
                ficRev.Firm = Firm;            //リビジョンによる機能制御
                try
                {
                    // This runs while FicNum is still 0; VrtPortOpen restores the window's own
                    // board. Missing settings are ignored here.
                    RestoreParam();
                }
                catch
                {
                }
            }

            //************************************************
            //  仮想Fanconのリストア
            //************************************************
            public void RestoreParam()
            {
                // Reads the settings entry for the current FicNum; a missing or short settings
                // entry throws to the caller. VrtPortOpen sets FicNum before calling this.
                Firm = FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFirm;
                for (int i = 0; i < FicFanMax; i++)
                {
                    VrtFanParam[i] = FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFanParam[i];
                }
                for (int i = 0; i < FicThmMax; i++)
                {
                    this.Temperature[i] = FanduinaSettings.FicProp[FicNum].VrtFancon.VrtTemperature[i];
                    VrtThmParam[i] = FanduinaSettings.FicProp[FicNum].VrtFancon.VrtThmParam[i];
                }
            }

            //************************************************
            //  仮想Fanconのデータ受信
            //************************************************
            public void WriteString(string sendData)
            {
                // Split replaces this array, so its length of 13 has no effect on later index
                // checks.
                string[] strData = new string[13];
                string strCommand = null;
                string Sprm = null;

                //受信データの分割
                try
                {
                    // Commas and newlines are both treated as separators. Example:
                    // "SetPrm,Tmin,30,30,30,30" becomes ["SetPrm","Tmin","30","30","30","30"].
                    strData = sendData.Replace(",", "\n").Split('\n');
                }
                catch
                {
                }

                // String.Split returns at least one element, so the command field is always
                // present once the split succeeds.
                if (strData.Length >= 1)
                {
                    strCommand = strData[0].Trim();

                    //=======================
                    //　コマンド　Prm
                    //=======================
                    if (strCommand == "SetPrm" && strData.Length > 2)
                    {
                        // Any parameter change ends a running test without queuing a TestOff
                        // reply.
                        vrtTestModeON = false;
                        vrtTestModeChanged = false;
                        // Second field names the parameter; values follow from index 2, one per
                        // fan numbered from 1.
                        Sprm = strData[1].Trim();

                        //***********************
                        //　ファンデータ
                        //***********************
                        int intFan = ficRev.MaxFan;
                        // Each case parses ficRev.MaxFan values and writes them to both
                        // VrtFanParam and the saved settings. A missing or non-numeric value
                        // throws partway through, leaving earlier fans updated; ficDialog_Send
                        // catches that exception.
                        switch (Sprm)
                        {
                            case "Tmin":
                                for (int i = 0; i < intFan; i++)
                                {
                                    // Fan i reads field i + 2; for example, with 4 fans,
                                    // "SetPrm,Tmin,25,30,35,40" gives Tmin 25, 30, 35, 40.
                                    this.VrtFanParam[i].Tmin = Convert.ToInt32(strData[i + 2]);
                                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFanParam[i].Tmin = VrtFanParam[i].Tmin;
                                }
                                break;

                            case "Tmax":
                                for (int i = 0; i < intFan; i++)
                                {
                                    this.VrtFanParam[i].Tmax = Convert.ToInt32(strData[i + 2]);
                                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFanParam[i].Tmax = VrtFanParam[i].Tmax;
                                }
                                break;

                            case "Tstop":
                                for (int i = 0; i < intFan; i++)
                                {
                                    this.VrtFanParam[i].Tstop = Convert.ToInt32(strData[i + 2]);
                                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFanParam[i].Tstop = VrtFanParam[i].Tstop;
                                }
                                break;

                            case "Dmin":
                                for (int i = 0; i < intFan; i++)
                                {
                                    this.VrtFanParam[i].Dmin = Convert.ToInt32(strData[i + 2]);
                                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFanParam[i].Dmin = VrtFanParam[i].Dmin;
                                }
                                break;

                            case "Dmax":
                                for (int i = 0; i < intFan; i++)
                                {
                                    this.VrtFanParam[i].Dmax = Convert.ToInt32(strData[i + 2]);
                                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFanParam[i].Dmax = VrtFanParam[i].Dmax;
                                }
                                break;

                            case "Dman":
                                for (int i = 0; i < intFan; i++)
                                {
                                    this.VrtFanParam[i].Dman = Convert.ToInt32(strData[i + 2]);
                                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFanParam[i].Dman = VrtFanParam[i].Dman;
                                }
                                break;

                            case "FanThm":
                                for (int i = 0; i < intFan; i++)
                                {
                                    this.VrtFanParam[i].FanThm = Convert.ToInt32(strData[i + 2]);
                                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFanParam[i].FanThm = VrtFanParam[i].FanThm;
                                }
                                break;

                            case "FanMan":
                                for (int i = 0; i < intFan; i++)
                                {
                                    this.VrtFanParam[i].FanMan = Convert.ToInt32(strData[i + 2]);
                                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFanParam[i].FanMan = VrtFanParam[i].FanMan;
                                }
                                break;

                            case "FanNam":
                                for (int i = 0; i < intFan; i++)
                                {
                                    string tempSt = strData[i + 2].Trim();
                                    // Names are trimmed and padded to 6 characters, e.g. "CPU"
                                    // becomes "CPU   ", so both the simulator and settings hold
                                    // fixed-width names.
                                    VrtFanParam[i].FanName = tempSt.PadRight(6, ' ');
                                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtFanParam[i].FanName = VrtFanParam[i].FanName;
                                }
                                break;

                            case "ThmNam":
                                // Thermistor names use MaxThm rather than MaxFan, so the field
                                // count follows the sensor count.
                                for (int i = 0; i < ficRev.MaxThm; i++)
                                {
                                    string tempSt = strData[i + 2].Trim();
                                    this.VrtThmParam[i].ThmName = tempSt.PadRight(6, ' ');
                                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtThmParam[i].ThmName = VrtThmParam[i].ThmName;
                                }
                                break;
                        }
                    }

                    //===========================
                    //　コマンド　ExtThm
                    //===========================
                    else if (strCommand == "ExtThm" && strData.Length > 1)
                    {
                        vrtTestModeON = false;
                        vrtTestModeChanged = false;
                        for (int i = 0; i < ficRev.MaxThm; i++)
                        {
                            // A value of 0 leaves that sensor's temperature unchanged. Example:
                            // "ExtThm,35,0,40,0" sets sensors 1 and 3 to 35 and 40 and keeps
                            // sensors 2 and 4. SendExThm sends 0 for sensors without an external
                            // source.
                            int tmp = int.Parse(strData[i + 1].Trim());
                            if (tmp != 0)
                                this.Temperature[i] = tmp;
                        }
                    }


                    //==============================
                    //　コメント　TestOn
                    //==============================
                    else if (strCommand == "TestOn" && strData.Length > 1)
                    {
                        //ファン　テスト開始
                        vrtTestModeON = true;
                        // Marks the change so the next ReadString call answers with "TestOn,n"
                        // before the periodic Fan lines start.
                        vrtTestModeChanged = true;
                        vrtTestModeFan = int.Parse(strData[1].Trim());
                    }

                    //==============================
                    //　コメント　TestOff
                    //==============================
                    else if (strCommand == "TestOff")
                    {
                        //ファン　テスト終了
                        vrtTestModeON = false;
                        // ReadString's next call answers "TestOff,0", because the fan number is
                        // cleared here first.
                        vrtTestModeChanged = true;
                        vrtTestModeFan = 0;
                        vrtTestCount = 0;
                    }

                    //==============================
                    //　コメント　Test
                    //==============================
                    else if (strCommand == "Test")
                    {
                        //ファン　テスト
                        vrtTestModeON = true;
                        vrtTestModeChanged = false;
                        // Example: tested fan 2 and six consecutive "Test,3,50" lines: the count
                        // reaches 6, which is above 5, so test mode ends; a "Test,2,80" line
                        // before that resets the count and sets duty 80.
                        vrtTestCount++;
                        // Each Test line counts up. A line naming the tested fan sets the duty and
                        // resets the count; with no fan under test (after TestOff or the timeout)
                        // the line's fan becomes the tested one. After more than vrtTestCountMax (5)
                        // lines without that fan, test mode ends and TestOff is queued.
                        if (vrtTestCount > vrtTestCountMax)
                        {
                            vrtTestModeON = false;
                            vrtTestModeChanged = true;
                            vrtTestModeFan = 0;
                            vrtTestCount = 0;
                        }
                        else
                        {
                            // Both a fan and a duty field are needed; shorter lines only count
                            // toward the timeout.
                            if (strData.Length > 2 && (vrtTestModeFan == 0 || vrtTestModeFan == int.Parse(strData[1].Trim())))
                            {
                                vrtTestModeFan = int.Parse(strData[1].Trim());
                                vrtTestModeDuty = int.Parse(strData[2].Trim());
                                vrtTestCount = 0;
                            }
                        }
                    }
                }
            }

            //************************************************
            //  仮想Fanconのデータ返信
            //************************************************
            public string ReadString()
            {
                //仮想Fancon TEST モード ...ファンをテストする
                //Fanconters で行う場合の通信
                //->TestOn,ファンNo,0(初回送信)
                //->Test,ファンNo,Duty値　<－　表示Duty確認終了
                //(100msec周期で連続送信される。5回受信に１０秒経過したら終了)
                //->TestOff

                //FanconQで 行う場合の通信
                //Fanconからの場合は開始、終了コマンドなし、Duty変更するたびに送られる
                //->Test,ファンNo,Duty値　<－　表示Duty確認終了



                if (vrtTestModeON && !vrtTestModeChanged)
                {
                    // While testing, only every 20th call produces a line: a Fan line for the
                    // tested fan with a freshly computed tach and the commanded duty.
                    lineNum++;
                    if (lineNum >= 20)
                    {
                        lineNum = 0;
                        VrtFanTachCalc();

                        //テストモード　データ戻し
                        int n = vrtTestModeFan;
                        // Fan numbers are 1-based, so n - 1 indexes the arrays; test mode reaching
                        // this branch needs vrtTestModeFan of at least 1.
                        return ("Fan," + n.ToString("0") + "," + VrtFanParam[n - 1].FanName + ","
                            + FanTach[n - 1].ToString("0") + "," + vrtTestModeDuty.ToString("0.0"));
                    }
                    return "";
                }

                //初段　TestOn　送信　　　
                else if (vrtTestModeON && vrtTestModeChanged)
                {
                    // The TestOn reply is sent once; clearing the flag moves the next calls into
                    // the periodic test branch, and lineNum restarts so the first Fan line comes
                    // 20 calls later.
                    vrtTestModeChanged = false;
                    lineNum = 0;
                    return ("TestOn," + vrtTestModeFan.ToString("0"));
                }

                //終段  TestOff 送信
                else if (!vrtTestModeON && vrtTestModeChanged)
                {
                    // Sent once, then normal cycling restarts from position 0.
                    vrtTestModeChanged = false;
                    lineNum = 0;
                    return ("TestOff," + vrtTestModeFan.ToString("0"));
                }
                else
                {
                    // Normal mode advances one position per call through 0 to 300, so one full
                    // cycle is 301 calls (about 3 s at the 10 ms VRT timer interval).
                    lineNum++;
                    if (lineNum > 300)
                        lineNum = 0;
                }

                // Position 0 recomputes duty and tach; 1 to 11 report parameters and firmware; 15
                // to 18 report four temperatures; 70, 120, 170 and 220 report four fans. Every
                // other position returns "", which VrtPortReceive drops.
                switch (lineNum)
                {
                    case 0:
                        VrtFanDutyCalc();
                        VrtFanTachCalc();
                        return ("");
                    case 1:
                        // Only fans and sensors 1 to 4 are reported, whatever the array sizes, in
                        // the same "Prm,<name>,v1,v2,v3,v4" format that ReceivedData parses.
                        return ("Prm,Tmin," + VrtFanParam[0].Tmin.ToString("0") + "," + VrtFanParam[1].Tmin.ToString("0") + ","
                            + VrtFanParam[2].Tmin.ToString("0") + "," + VrtFanParam[3].Tmin.ToString("0"));
                    case 2:
                        return ("Prm,Tmax," + VrtFanParam[0].Tmax.ToString("0") + "," + VrtFanParam[1].Tmax.ToString("0") + ","
                            + VrtFanParam[2].Tmax.ToString("0") + "," + VrtFanParam[3].Tmax.ToString("0"));
                    case 3:
                        return ("Prm,Tstop," + VrtFanParam[0].Tstop.ToString("0") + "," + VrtFanParam[1].Tstop.ToString("0") + ","
                            + VrtFanParam[2].Tstop.ToString("0") + "," + VrtFanParam[3].Tstop.ToString("0"));
                    case 4:
                        return ("Prm,Dmin," + VrtFanParam[0].Dmin.ToString("0") + "," + VrtFanParam[1].Dmin.ToString("0") + ","
                            + VrtFanParam[2].Dmin.ToString("0") + "," + VrtFanParam[3].Dmin.ToString("0"));
                    case 5:
                        return ("Prm,Dmax," + VrtFanParam[0].Dmax.ToString("0") + "," + VrtFanParam[1].Dmax.ToString("0") + ","
                            + VrtFanParam[2].Dmax.ToString("0") + "," + VrtFanParam[3].Dmax.ToString("0"));
                    case 6:
                        return ("Prm,Dman," + VrtFanParam[0].Dman.ToString("0") + "," + VrtFanParam[1].Dman.ToString("0") + ","
                            + VrtFanParam[2].Dman.ToString("0") + "," + VrtFanParam[3].Dman.ToString("0"));
                    case 7:
                        return ("Prm,FanThm," + VrtFanParam[0].FanThm.ToString("0") + "," + VrtFanParam[1].FanThm.ToString("0") + ","
                            + VrtFanParam[2].FanThm.ToString("0") + "," + VrtFanParam[3].FanThm.ToString("0"));
                    case 8:
                        return ("Prm,FanMan," + VrtFanParam[0].FanMan.ToString("0") + "," + VrtFanParam[1].FanMan.ToString("0") + ","
                            + VrtFanParam[2].FanMan.ToString("0") + "," + VrtFanParam[3].FanMan.ToString("0"));
                    case 9:
                        return ("Prm,FanNam," + VrtFanParam[0].FanName + "," + VrtFanParam[1].FanName + ","
                            + VrtFanParam[2].FanName + "," + VrtFanParam[3].FanName);
                    case 10:
                        return ("Prm,ThmNam," + VrtThmParam[0].ThmName + "," + VrtThmParam[1].ThmName + ","
                            + VrtThmParam[2].ThmName + "," + VrtThmParam[3].ThmName);
                    case 11:
                        return ("Prm,Firm," + Firm);
                    case 15:
                        return ("Thm,1," + VrtThmParam[0].ThmName + "," + Temperature[0].ToString("0.0"));
                    case 16:
                        return ("Thm,2," + VrtThmParam[1].ThmName + "," + Temperature[1].ToString("0.0"));
                    case 17:
                        return ("Thm,3," + VrtThmParam[2].ThmName + "," + Temperature[2].ToString("0.0"));
                    case 18:
                        return ("Thm,4," + VrtThmParam[3].ThmName + "," + Temperature[3].ToString("0.0"));
                    case 70:
                        return ("Fan,1," + VrtFanParam[0].FanName + "," + FanTach[0].ToString("0") + "," + FanDuty[0].ToString("0.0"));
                    case 120:
                        return ("Fan,2," + VrtFanParam[1].FanName + "," + FanTach[1].ToString("0") + "," + FanDuty[1].ToString("0.0"));
                    case 170:
                        return ("Fan,3," + VrtFanParam[2].FanName + "," + FanTach[2].ToString("0") + "," + FanDuty[2].ToString("0.0"));
                    case 220:
                        return ("Fan,4," + VrtFanParam[3].FanName + "," + FanTach[3].ToString("0") + "," + FanDuty[3].ToString("0.0"));

                    default:
                        return ("");
                }
            }

            //************************************
            //  仮想Fancon回転数設定
            //************************************
            private void VrtFanTachCalc()
            {
                // Test mode sets only the tested fan, without jitter: duty 50 gives 3000 × 50 ×
                // 0.01 = 1500.
                if (vrtTestModeON)
                    this.FanTach[vrtTestModeFan - 1] = (int)(vrtFanTach_MAX * vrtTestModeDuty * 0.01);
                else
                {
                    for (int i = 0; i < ficRev.MaxFan; i++)
                    {
                        // The factor is in [0.98, 1.02), so duty 40 gives a tach between 1176 and
                        // 1223 after the int cast truncates 3000 × 40 × 0.01 × factor.
                        double drand = (rand.NextDouble() * 0.04 + 0.98);
                        FanTach[i] = (int)(vrtFanTach_MAX * FanDuty[i] * 0.01 * drand);
                    }
                }
            }

            //*************************************
            //  仮想Fanconの回転比設定
            //*************************************
            private void VrtFanDutyCalc()
            {
                // Hottest sensor among the first MaxThm; starting from 0 means sensors all below 0
                // give 0.
                double tempMx = 0;
                for (int i = 0; i < ficRev.MaxThm; i++)
                {
                    if (Temperature[i] > tempMx) tempMx = Temperature[i];
                }

                for (int i = 0; i < ficRev.MaxFan; i++)
                {
                    // FanThm 0 selects the hottest sensor when the revision supports it; otherwise
                    // FanThm is a sensor number from 1 and is used as FanThm - 1.
                    double tempUsed;

                    //参照温度と参照温度番号
                    if (ficRev.IsMaxThmAvailable && VrtFanParam[i].FanThm == 0) tempUsed = tempMx;
                    else tempUsed = Temperature[VrtFanParam[i].FanThm - 1];

                    //────────────────
                    //手動設定
                    //────────────────
                    if (ficRev.IsManualAvailable && VrtFanParam[i].FanMan == 1)
                    {
                        // Manual mode uses Dman directly and ignores temperature.
                        FanDuty[i] = VrtFanParam[i].Dman;
                    }

                    //────────────────
                    //温度によるDuty自動設定
                    //────────────────
                    else
                    {
                        // Below Tmin with CSF there is hysteresis: at or below Tstop the fan
                        // stops; between Tstop and Tmin a running fan stays at Dmin, but a stopped
                        // fan stays stopped until the temperature reaches Tmin.
                        if (tempUsed < VrtFanParam[i].Tmin)
                        {
                            //　Tmin以下
                            if (ficRev.IsCSFAvailable)
                            {
                                //CSFありの場合
                                if (tempUsed <= VrtFanParam[i].Tstop)
                                {
                                    // Because the middle branch tests the previous FanDuty, a fan
                                    // stopped here stays at 0 on later calls until tempUsed rises
                                    // to at least Tmin.
                                    FanDuty[i] = 0;             //　Tstop以下　停止
                                }
                                else if (FanDuty[i] > 0)
                                {
                                    FanDuty[i] = VrtFanParam[i].Dmin;        //起動中     Tmin-Dmin
                                }
                                else
                                {
                                    FanDuty[i] = 0;             //　停止中   停止
                                }
                            }
                            else
                            {
                                //  CSFなし　(Type-H)
                                FanDuty[i] = VrtFanParam[i].Dmin;
                            }
                        }
                        else if (tempUsed > VrtFanParam[i].Tmax)
                        {
                            // Above Tmax the duty is clamped to Dmax.
                            FanDuty[i] = VrtFanParam[i].Dmax;          //　Tmax以上　Dmax
                        }
                        else
                        {
                            //  Tmax→Tmin  Dmax→Dmin
                            double calcWork = (double)(VrtFanParam[i].Dmax - VrtFanParam[i].Dmin) 
                                / (double)(VrtFanParam[i].Tmax - VrtFanParam[i].Tmin) 
                                * (tempUsed - VrtFanParam[i].Tmin) + VrtFanParam[i].Dmin;
                            // Linear interpolation from (Tmin, Dmin) to (Tmax, Dmax). Example:
                            // Tmin 30, Tmax 50, Dmin 20, Dmax 100 and 40 degrees give 80 / 20 × 10
                            // + 20 = 60.
                            FanDuty[i] = calcWork;
                        }
                    }
                }
            }
        }

        //************************************
        //  FicIfインスタンス初期化
        //************************************
        public FanduinoInterface()
        {
            // Must run first, because FicNum below reads the FicNumber label that
            // InitializeComponent creates.
            InitializeComponent();

            //*****************************
            //パラメータインスタンス初期化
            //*****************************
            for (int i = 0; i < FicFanMax; i++)
            {
                // Each fan gets parameter and data objects tagged with the board number and its
                // 0-based index; ReceivedData later replaces the FanData entries wholesale.
                this.FanParam[i] = new FanParamStruct(this.FicNum, i);
                this.FanData[i] = new FanDataStruct(this.FicNum, i);
            }
            for (int i = 0; i < FicThmMax; i++)
            {
                this.ThmData[i] = new ThmDataStruct(this.FicNum, i);
                this.ThmParam[i] = new ThmParamStruct(this.FicNum, i);
            }
            for (int i = 0; i < FicImpThmMax; i++)
            {
                this.ImpThmParam[i] = new ThmParamStruct(this.FicNum, i);
            }
            for (int i = 0; i < FicExpThmMax; i++)
            {
                this.ExpThmParam[i] = new ThmParamStruct(this.FicNum, i);
            }
            // One humidity object serves the whole board; its arrays are filled by "Thp" lines.
            this.ThpData[0] = new ThpDataStruct(this.FicNum);

            //テストモードOFF
            IsTestModeOn = false;

            // Load builds the info controls and makes the first connection, so nothing talks to a
            // port before the form is loaded.
            Load += new EventHandler(this.FanduinoInterface_Load);
            
        }

        /// <summary>
        /// Full reconnect sequence: close whatever is open (which also blanks the display), re-list
        /// the ports, open portName, then save it for this board. Any exception stops the sequence
        /// silently.
        /// </summary>
        public void PortConnect()
        {
            try
            {
                //ポートを閉じる
                PortClose();

                //COM、HIDポートのID
                PortEnum();

                //ポートをひらく
                PortOpen(portName);

                //ポート名の記録
                FanduinaSettings.FicProp[FicNum].PortName = portName;
            }
            catch
            {
            }
        }

        //***********************************************
        //      ポートを開く
        //***********************************************
        public void PortOpen(string port)
        {
            // A name shorter than three characters (or null) makes Substring throw; the catch then
            // leaves the port type and timers unchanged. "off" matches none of the prefixes and
            // falls into the last branch.
            try
            {
                //HIDポート　オープン
                if (port.Substring(0, 3) == "HID")
                {
                    // portCheck is set true so the first port-check tick, 5 s later, does not
                    // reconnect immediately.
                    HidPortOpen(port);
                    this.portType = PORTTYPE_HID;
                    portCheck = true;
                    timerPortCheck.Start();
                }
                
                //COMポート　オープン
                else if (port.Substring(0, 3) == "COM")
                {
                    comPortOpen(port);
                    this.portType = PORTTYPE_COM;
                    portCheck = true;
                    timerPortCheck.Start();
                }

                //仮想Fancon　オープン
                else if (port.Substring(0, 3) == "VRT")
                {
                    // The simulator is also watched by the port-check timer; its replies set
                    // portCheck like real lines do.
                    this.portType = PORTTYPE_VRT;
                    portCheck = true;
                    timerPortCheck.Start();
                    VrtPortOpen();
                }

                //通信ポート　”OFF”
                else
                {
                    // Stopping the check timer before closing means an "off" selection is never
                    // reconnected automatically.
                    this.portType = PORTTYPE_OFF;
                    timerPortCheck.Stop();
                    PortClose();
                }
            }
            catch
            {
            }
        }

        //***********************************************
        //      ポートを閉じる
        //***********************************************

        public void PortClose()
        {
            // Each transport is closed in its own try, so a failure on one still lets the others
            // close. Before the first HID open, hidPort is null and the check throws into the
            // empty catch.
            try
            {
                if (this.comPort.IsOpen)
                {
                    comPortClose();
                    timerPortCheck.Stop();
                }
            }
            catch
            {
            }

            try
            {
                if (hidPort.IsOpen)
                {
                    HidPortClose();
                    timerPortCheck.Stop();
                }
            }
            catch { }

            if (vrtPort.IsOpen)
                VrtPortClose();

            // Always runs, so the fan and temperature controls are blanked even when nothing was
            // open.
            ClearInfo();
        }
        //***********************************************
        //      ポートの列挙　COM & HID & VRT　(振動子)
        //***********************************************
        public void PortEnum()
        {
            // The list is rebuilt in this order: "off", HID devices, COM ports, and finally the
            // simulator named "VRT" plus the board number (board 2 gives "VRT2"). An exception
            // while listing HID devices also skips the COM ports, but the VRT entry is still
            // added.
            this.comboBoxPort.Items.Clear();
            this.comboBoxPort.Items.Add("off");
            //HIDポートを操作するクラスhidEnum
            try
            {
                //HIDポートを操作するクラスhidEnum
                HidPortEnum();
                if (hidEnum.NumberOfDevs > 0)
                {
                    for (int i = 0; i <= hidEnum.NumberOfDevs - 1; i++)
                    {
                        this.comboBoxPort.Items.Add(hidEnum.HidName[i]);
                    }
                }

                //COMポートを操作するクラスcomPort
                //使用できるシリアルポートの名前を取得
                foreach (string port in System.IO.Ports.SerialPort.GetPortNames())
                {
                    this.comboBoxPort.Items.Add(port);
                }
            }
            catch
            {
            }
            //仮想Fanconポート
            this.comboBoxPort.Items.Add("VRT" + FicNum.ToString("0"));          //仮想Fancon
        }


        //***********************************************
        //      ポートの自動再コネクト
        //***********************************************
        private void timerPortCheck_Tick(object sender, EventArgs e)
        {
            //ポートの反応が無い
            if (!portCheck)
            {
                // The timer ticks every 5 s. Example: a line at 1 s sets portCheck, the 5 s tick
                // clears it, and if nothing arrives the 10 s tick reconnects. PortOpen restarts
                // the timer for every port type except off.
                timerPortCheck.Stop();
                PortConnect();
            }
            portCheck = false;
        }

        //************************************
        //  コントロールボード
        //************************************
        private void FanduinoInterface_Load(object sender, EventArgs e)
        {
            //リストボックスの設置（下にスクロールされた場合）
            buttonListSize.Text = Resources.ListExpand;
            // Starts in the normal layout with 34 list rows; buttonListSize_Click's first branch
            // repeats these same steps.
            dispExpand = false;
            listRowNum = ListRowNum;
            this.Height = WindowHeightNm;
            this.listSerialDataLines.Height = ListBoxHeightNm;
            buttonListSize.Top = BottomBtnLocNm;
            buttonSlowDown.Top = BottomBtnLocNm;
            buttonPause.Top = BottomBtnLocNm;
            buttonClose.Top = BottomBtnLocNm;

          　//ファン情報　ラベルの設置
            for (int i = 0; i < FicFanMax; i++)
            {
                // Stacks the fan controls downward: each is placed at the group's current height
                // and the group then grows by that control's height + 2, with 4 more pixels at the
                // end. Example: group height 20 and control height 18 put the first at y 20 and
                // the second at y 40.
                FanInfo[i] = new FicFanInfo(FicNum, i);
                this.groupBoxFan.Controls.Add(FanInfo[i]);
                FanInfo[i].Location = new Point(5, this.groupBoxFan.Size.Height);
                this.groupBoxFan.Size = new Size(this.groupBoxFan.Size.Width, this.groupBoxFan.Size.Height + FanInfo[i].Size.Height + 2);
            }
            this.groupBoxFan.Size = new Size(this.groupBoxFan.Size.Width, this.groupBoxFan.Size.Height + 4);

            //温度情報　ラベルの設置
            for (int i = 0; i < FicThmMax; i++)
            {
                ThmInfo[i] = new FicThmInfo(FicNum, i);
                this.groupBoxThm.Controls.Add(ThmInfo[i]);
                ThmInfo[i].Location = new Point(5, this.groupBoxThm.Size.Height);
                // Thermistor controls are stacked by their visibleArea height rather than their
                // full height, so BringToFront keeps each later one drawn above the previous one
                // where they overlap.
                ThmInfo[i].BringToFront();
                this.groupBoxThm.Size = new Size(this.groupBoxThm.Size.Width,
                    this.groupBoxThm.Size.Height + ThmInfo[i].visibleArea.Size.Height + 2);
                // Lets the user edit the simulated temperatures; VrtPortOpen and VrtPortClose
                // switch that editing on and off.
                ThmInfo[i].ThmSetChanged += VrtTemperature_Change;
            }
            this.groupBoxThm.Size = new Size(this.groupBoxThm.Size.Width, this.groupBoxThm.Size.Height + 4);

            //pause　ボタン
            dispSlow = false;
            this.buttonSlowDown.Text = Resources.SpeedSlow;
            dispPause = false;
            this.buttonPause.Text = Resources.SerialDataPause;

            //フォーム表示サイズ
            dispExpand = false;
            // The owner must be a MainForm or the cast throws. The steps below also replace FicRev
            // (discarding any earlier Firm), convert the log interval from seconds to milliseconds
            // (60 gives 60000; WinForms rejects values below 1 ms), and then connect, which needs
            // the info controls created above.
            this.mainForm = (MainForm)this.Owner;

            //リビジョンによる機能制限
            FicRev = new FanduinoRevision();

            //Taskbar
            ShowInTaskbar = false;

            //log interval
            timerLog.Interval = FanduinaSettings.FicProp[FicNum].LogInterval * 1000;

            //*****************
            //　ポート接続
            //*****************
            PortConnect();
        }
        /// <summary>
        /// Hiding rather than closing keeps the form, its timers and its port running; with
        /// ControlBox off this button is the only way to dismiss the window.
        /// </summary>
        private void buttonClose_Click(object sender, EventArgs e)
        {
            this.Hide();
        }

        /// <summary>
        /// Re-listing on focus keeps the choices current when devices are plugged in or removed.
        /// </summary>
        private void comboBoxPort_Enter(object sender, EventArgs e)
        {
            //ポートの列挙　COM or HID
            PortEnum();
        }

        private void comboBoxPort_TextChanged(object sender, EventArgs e)
        {
            // Any typed or selected text becomes the target, but nothing opens until Connect is
            // pressed.
            this.portName = this.comboBoxPort.Text;
        }

        private void buttonConnect_Click(object sender, EventArgs e)
        {
            //ポートの接続
            PortConnect();
        }

        /// <summary>
        /// Only one config dialog exists at a time; a new one is created after the previous one has
        /// been disposed. The handlers below dispose it on close and route its send requests into
        /// ficDialog_Send.
        /// </summary>
        private void buttonConfig_Click(object sender, EventArgs e)
        {
            //Configダイアログがない場合にOpen
            if (this.FicDialog == null || this.FicDialog.IsDisposed)
            {
                FicDialog = new FicConfigDialog();   //ダイアログ
                FicDialog.Owner = this;
                // The dialog is given this board's number so it edits the matching settings entry.
                FicDialog.FicNum = this.FicNum;

                //チレーション表示
                FicDialog.Show();

                //クローズイベントに対応
                FicDialog.FormClosed += new
                    FormClosedEventHandler(this.ficDialog_Close);

                //送信イベントに対応する
                FicDialog.SendEvent += new EventHandler<SendEventArgs>(ficDialog_Send);
            }
        }


        //************************************
        //  ファンコンフィグダイログイベント
        //************************************
        //************************************
        //  ファンコンフィグ　クローズ
        //************************************
        private void ficDialog_Close(object sender, EventArgs e)
        {
            // Disposing here lets the next Config click create a new dialog through the IsDisposed
            // check; the explicit collection then runs immediately.
            this.FicDialog.Dispose();
            System.GC.Collect();
        }

        //************************************************
        //  ファンコン情報のクリア
        //************************************************
        private void ClearInfo()
        {
            // Blanks the names to a single space and zeroes tach and duty, pushing each entry to
            // its display control. Temperature values are not reset, only sensor names.
            for (int i = 0; i < FicFanMax; i++)
            {
                FanData[i].FanName = " ";
                FanData[i].FanTach = 0;
                FanData[i].FanDuty = 0;
                FanInfo[i].FanData = FanData[i];
            }
            for (int i = 0; i < FicThmMax; i++)
            {
                ThmData[i].ThmName = " ";
                ThmInfo[i].ThmData = ThmData[i];
            }
        }

        //************************************
        //  ファンコンフィグ　データ送信
        //************************************
        private void ficDialog_Send(object sender, SendEventArgs e)
        {
            // Counts characters written to the COM port since the last pause; once it exceeds 200,
            // the UI thread sleeps 4 s before the next line. Example: ten 30-character lines reach
            // 210 after the seventh, so the eighth waits 4 s and the count restarts at 30.
            int intCount = 0;

            // LineNum bounds the loop, so SendData must hold at least that many lines.
            for (int num = 0; num < e.LineNum; num++)
            {
                //送信データの格納
                this.serialSend = e.SendData[num];

                //**********************
                //COMポート　送信
                //**********************
                if (portType == PORTTYPE_COM)
                {
                    //送信バッファ溢れの対策
                    if (intCount > 200)
                    {
                        // Blocks the UI thread, so received lines waiting on Invoke are delayed
                        // too.
                        System.Threading.Thread.Sleep(4000);
                        intCount = 0;
                    }
                    intCount += this.serialSend.Length;
                    comPort_DataSend();
                }
                //**********************
                //HIDポート　送信
                //**********************
                else if (portType == PORTTYPE_HID)
                {
                    // HID and VRT writes have no pacing; only the COM branch counts characters.
                    HidPortSend();
                }
                //***************************************
                //仮想Fanconポート　送信（管理ソフト用）
                //***************************************
                else if (portType == PORTTYPE_VRT)
                {
                    try
                    {
                        // Simulator parse errors (missing or non-numeric fields) are swallowed
                        // here, so a bad command line simply has no effect.
                        vrtPort.WriteString(this.serialSend);
                    }
                    catch
                    {
                    }
                }

                //送信データをリストボックスに表示
                if (dispSend)
                {
                    // In send view each outgoing line is echoed to the list, whatever the port
                    // type, including off.
                    ListDataUpdate(this.serialSend);
                }
            }
            // Reported as success even when the port is off or a write failed in a swallowed
            // exception.
            e.Success = true;
        }

        //***************************************
        //　受信データをファームに戻す
        //***************************************
        private void SetText(string text)
        {
            // Runs on the UI thread through Invoke; in receive view the line is shown before it is
            // parsed.
            if (!dispSend)
            {
                ListDataUpdate(text);
            }
            ReceivedData(text);
        }

        //***************************************
        //　受信データ解析する
        //***************************************
        private void ReceivedData(string strDataReceived)
        {

            // Dispatches on the first field. Parse errors in a branch are swallowed, except in the
            // Thp type test and the "End" case, which have no catch here.
            string strSort = null;
            string strParameter = null;
            string[] strReceived = new string[20];
            FanDataStruct FanDataPack = new FanDataStruct();
            ThmDataStruct ThmDataPack = new ThmDataStruct();

            //*******************************
            //　受信データの分割
            //*******************************
            try
            {
                // Example: "Fan,2,CPU   ,1200,45.0" becomes ["Fan","2","CPU   ","1200","45.0"].
                strReceived = strDataReceived.Replace(",", "\n").Split('\n');
            }
            catch
            {
            }

            if (strReceived.Length >= 1)
            {
                // Split always yields at least one element, so the record type is always present.
                strSort = strReceived[0].Trim();

                //***********************
                //　ファン転数データ
                //***********************
                if (strSort == "Fan")
                {
                    try
                    {
                        // Fan numbers on the wire are 1-based and stored 0-based; a number outside
                        // 1 to 6 throws before anything is stored.
                        int ficNo = Convert.ToInt32(strReceived[1]);
                        string strName = strReceived[2].Trim();
                        string strTach = strReceived[3].Trim();
                        string strDuty = strReceived[4].Trim();
                        FanDataPack.FicNum = this.FicNum;
                        FanDataPack.FanNum = ficNo - 1;
                        FanDataPack.FanName = strName;
                        FanDataPack.FanTach = Convert.ToInt32(strTach);
                        FanDataPack.FanDuty = Convert.ToDouble(strDuty);

                        // Display and data arrays are updated before the dialog; with no dialog
                        // open the dialog assignments throw and are swallowed, but the first two
                        // updates have already taken effect.
                        this.FanInfo[ficNo - 1].FanData = FanDataPack;
                        this.FanData[ficNo - 1] = FanDataPack;
                        this.FicDialog.FanTach = FanDataPack.FanTach;
                        this.FicDialog.FanTachNum = FanDataPack.FanNum;
                    }
                    catch
                    {
                    }
                }

                //***********************
                //　温度データ
                //***********************
                else if (strSort == "Thm")
                {
                    try
                    {
                        // Same layout as Fan lines without tach and duty: number, name,
                        // temperature.
                        int ficNo = Convert.ToInt32(strReceived[1]);
                        string strName = strReceived[2].Trim();
                        string strTemp = strReceived[3].Trim();
                        ThmDataPack.FicNum = this.FicNum;
                        ThmDataPack.ThmNum = ficNo - 1;
                        ThmDataPack.ThmName = strName;
                        ThmDataPack.ThmValue = Convert.ToDouble(strTemp);

                        this.ThmData[ficNo - 1] = ThmDataPack;
                        this.ThmInfo[ficNo - 1].ThmData = ThmDataPack;
                    }
                    catch
                    {
                    }
                }

                //***********************
                //　パラメータ サイン
                //***********************
                else if (strSort == "Prm")
                {
                    // Counts come from FicRev, so they reflect the last Firm line; overStep is the
                    // number of fans beyond the PWM outputs.
                    int intPWMTemp = FicRev.MaxPWM;
                    int intFanTemp = FicRev.MaxFan;
                    int intTmpTemp = FicRev.MaxThm;
                    int intImpTemp = FicRev.ImpThm;
                    int intExpTemp = FicRev.ExpThm;
                    int intThpTemp = FicRev.ThpThm;
                    int overStep = intFanTemp - intPWMTemp;

                    try
                    {
                        //***********************
                        //　ファン　ON-OFFパラメータ
                        //***********************
                        strParameter = strReceived[1].Trim();
                        // Unknown parameter names fall through the switch and are ignored.
                        switch (strParameter)
                        {
                            case "Tmin":
                                // PWM-driven fans read their own field. Extra fans read fields
                                // shifted back by overStep: with 4 PWM outputs and 6 fans
                                // (overStep 2), fan index 4 reads field 4 (fan index 2's value)
                                // and fan index 5 reads field 5 (fan index 3's value). The cases
                                // below use the same mapping, except FanPls.
                                for (int i = 0; i < intPWMTemp; i++)
                                {
                                    this.FanParam[i].Tmin = Convert.ToInt32(strReceived[i + 2]);
                                }
                                if (overStep > 0)
                                {
                                    for (int i = intPWMTemp; i < intFanTemp; i++)
                                    {
                                        this.FanParam[i].Tmin = Convert.ToInt32(strReceived[i + 2 - overStep]);
                                    }
                                }
                                break;

                            case "Tmax":
                                for (int i = 0; i < intPWMTemp; i++)
                                {
                                    this.FanParam[i].Tmax = Convert.ToInt32(strReceived[i + 2]);
                                }
                                if (overStep > 0)
                                {
                                    for (int i = intPWMTemp; i < intFanTemp; i++)
                                    {
                                        this.FanParam[i].Tmax = Convert.ToInt32(strReceived[i + 2 - overStep]);
                                    }
                                }
                                break;

                            case "Tstop":
                                for (int i = 0; i < intPWMTemp; i++)
                                {
                                    this.FanParam[i].Tstop = Convert.ToInt32(strReceived[i + 2]);
                                }
                                if (overStep > 0)
                                {
                                    for (int i = intPWMTemp; i < intFanTemp; i++)
                                    {
                                        this.FanParam[i].Tstop = Convert.ToInt32(strReceived[i + 2 - overStep]);
                                    }
                                }
                                break;

                            //***********************
                            //　ファン　回転数パラメータ
                            //***********************
                            case "Dmin":
                                for (int i = 0; i < intPWMTemp; i++)
                                {
                                    this.FanParam[i].Dmin = Convert.ToInt32(strReceived[i + 2]);
                                }
                                if (overStep > 0)
                                {
                                    for (int i = intPWMTemp; i < intFanTemp; i++)
                                    {
                                        this.FanParam[i].Dmin = Convert.ToInt32(strReceived[i + 2 - overStep]);
                                    }
                                }
                                break;

                            case "Dmax":
                                for (int i = 0; i < intPWMTemp; i++)
                                {
                                    this.FanParam[i].Dmax = Convert.ToInt32(strReceived[i + 2]);
                                }
                                if (overStep > 0)
                                {
                                    for (int i = intPWMTemp; i < intFanTemp; i++)
                                    {
                                        this.FanParam[i].Dmax = Convert.ToInt32(strReceived[i + 2 - overStep]);
                                    }
                                }
                                break;

                            case "Dman":
                                for (int i = 0; i < intPWMTemp; i++)
                                {
                                    this.FanParam[i].Dman = Convert.ToInt32(strReceived[i + 2]);
                                }
                                if (overStep > 0)
                                {
                                    for (int i = intPWMTemp; i < intFanTemp; i++)
                                    {
                                        this.FanParam[i].Dman = Convert.ToInt32(strReceived[i + 2 - overStep]);
                                    }
                                }
                                break;

                            //***********************
                            //　温度許可パラメータ
                            //***********************
                            case "FanThm":
                                for (int i = 0; i < intPWMTemp; i++)
                                {
                                    this.FanParam[i].FanThm = Convert.ToInt32(strReceived[i + 2]);
                                }
                                if (overStep > 0)
                                {
                                    for (int i = intPWMTemp; i < intFanTemp; i++)
                                    {
                                        this.FanParam[i].FanThm = Convert.ToInt32(strReceived[i + 2 - overStep]);
                                    }
                                }
                                break;

                            //***********************
                            //　手動パラメータ
                            //***********************
                            case "FanMan":
                                for (int i = 0; i < intPWMTemp; i++)
                                {
                                    this.FanParam[i].FanMan = Convert.ToInt32(strReceived[i + 2]);
                                }
                                if (overStep > 0)
                                {
                                    for (int i = intPWMTemp; i < intFanTemp; i++)
                                    {
                                        this.FanParam[i].FanMan = Convert.ToInt32(strReceived[i + 2 - overStep]);
                                    }
                                }
                                break;

                            //***********************
                            //　回転数PULSEパラメータ
                            //***********************
                            case "FanPls":
                                // Pulse counts are not shifted: every fan up to MaxFan reads its
                                // own field i + 2.
                                for (int i = 0; i < intPWMTemp; i++)
                                {
                                    this.FanParam[i].FanPls = Convert.ToInt32(strReceived[i + 2]);
                                }
                                for (int i = intPWMTemp; i < intFanTemp; i++)
                                {
                                    this.FanParam[i].FanPls = Convert.ToInt32(strReceived[i + 2]);
                                }
                                break;

                            //***********************
                            //　温湿度センサーパラメータ
                            //***********************
                            case "ThmThp":
                                // Only the first MaxThm sensors are read; one flag per sensor.
                                for (int i = 0; i < intTmpTemp; i++)
                                {
                                    this.ThmParam[i].ThmThp = Convert.ToInt32(strReceived[i + 2]);
                                }
                                break;

                            //***********************
                            //　ファン　名称
                            //***********************
                            case "FanNam":
                                for (int i = 0; i < intFanTemp; i++)
                                {
                                    String tempSt = strReceived[i + 2].Trim();
                                    // Padded to 6 characters to match the fixed-width names used
                                    // in logs and by the simulator.
                                    this.FanParam[i].FanName = tempSt.PadRight(6, ' ');
                                }
                                break;

                            //***********************
                            //　温度　名称
                            //***********************
                            case "ThmNam":
                                for (int i = 0; i < intTmpTemp; i++)
                                {
                                    String tempSt = strReceived[i + 2].Trim();
                                    tempSt = tempSt.PadRight(6, ' ');
                                    ThmParam[i].ThmName = tempSt;
                                    // Indices 0 to 3 also go to ImpThmParam and the rest to
                                    // ExpThmParam; for example i = 5 writes ExpThmParam[1].
                                    if (i < FicImpThmMax)
                                    {
                                        ImpThmParam[i].ThmName = tempSt;
                                    }
                                    else
                                    {
                                        ExpThmParam[i - FicImpThmMax].ThmName = tempSt;
                                    }
                                }
                                // Each ThmNam line triggers an external-temperature push, so the
                                // board receives "ExtThm" values once per parameter cycle.
                                SendExThm();
                                break;

                            //***********************
                            //　ファームウェア　バージョン
                            //***********************
                            case "Firm":
                                // The firmware string drives all counts and option flags through
                                // FicRev; the counts are also saved to settings for this board.
                                Firm = strReceived[2].Trim();
                                labelFirm.Text = Firm;
                                FicRev.Firm = Firm;
                                FanCount = FicRev.MaxFan;
                                ThmCount = FicRev.MaxThm;
                                ImpThmCount = FicRev.ImpThm;
                                ExpThmCount = FicRev.ExpThm;
                                ThpThmCount = FicRev.ThpThm;
                                PwmCount = FicRev.MaxPWM;

                                FanduinaSettings.FicProp[FicNum].FanCount = FanCount;
                                FanduinaSettings.FicProp[FicNum].ThmCount = ThmCount;
                                FanduinaSettings.FicProp[FicNum].ImpThmCount = ImpThmCount;
                                FanduinaSettings.FicProp[FicNum].ExpThmCount = ExpThmCount;
                                FanduinaSettings.FicProp[FicNum].PwmCount = PwmCount;

                                //***********************
                                //　オプション　ON/OFF
                                //***********************
                                IsCSFAvailable = FicRev.IsCSFAvailable;
                                // Copied one by one, so these properties change only when a Firm
                                // line arrives.
                                IsManualAvailable = FicRev.IsManualAvailable;
                                IsMaxThmAvailable = FicRev.IsMaxThmAvailable;
                                IsExpThmAvailable = FicRev.IsExpThmAvailable;
                                IsThmThpAvailable = FicRev.IsThmThpAvailable;
                                IsFanPlsAvailable = FicRev.IsFanPlsAvailable;

                                // Example: ThmCount 6, ImpThmCount 4, ThpThmCount 2 mark all six
                                // sensors available, indices 4 and 5 as external, and indices 0
                                // and 1 as humidity-capable.
                                for (int i = 0; i < FicFanMax; i++)
                                {
                                    ThmParam[i].IsThmAvailable = i < this.ThmCount;
                                    ThmParam[i].IsExpThmAvailable = i >= this.ImpThmCount;
                                    ThmParam[i].IsThmThpAvailable = i < this.ThpThmCount;
                                }
                                for (int i = 0; i < FicImpThmMax; i++)
                                {
                                    // Internal sensors are never flagged external; external
                                    // sensors are available and external up to ExpThmCount.
                                    ImpThmParam[i].IsThmAvailable = i < ImpThmCount;
                                    ImpThmParam[i].IsExpThmAvailable = false;
                                }
                                for (int i = 0; i < FicExpThmMax; i++)
                                {
                                    ExpThmParam[i].IsThmAvailable = i < ExpThmCount;
                                    ExpThmParam[i].IsExpThmAvailable = i < ExpThmCount;
                                }
                                break;

                            //***********************
                            //　テンプ交点温度　パラメータ
                            //***********************
                            case "Tfnc":
                                // The bank number on the wire is reduced by 4 and then by 1 again
                                // as the index: bank 5 goes to ExpThmParam[0] and bank 6 to
                                // ExpThmParam[1]. Eight values are read from field 3 onward.
                                int intBank = Convert.ToInt32(strReceived[2].Trim()) - 4;
                                for (int i = 0; i < 8; i++)
                                {
                                    ExpThmParam[intBank - 1].Tfnc[i] = Convert.ToInt32(strReceived[i + 3]);
                                }
                                break;
                        }
                    }
                    catch
                    {
                    }
                }


                //================================================
                //　テストモードON
                //================================================
                else if (strSort == "TestOn")
                {
                    // Mirrors the board's test state for other code; nothing in this form reads
                    // the flag.
                    this.IsTestModeOn = true;
                }

                //================================================
                //　テストモードOFF
                //================================================
                else if (strSort == "TestOff")
                {
                    this.IsTestModeOn = false;
                }

                //================================================
                //　Thp
                //================================================
                else if (strSort == "Thp")
                {
                    // The second field selects the humidity record form: Single, Array or End.
                    string strThPType = strReceived[1].Trim();
                    //================================================
                    //　Thp　1つ
                    //================================================
                    if (strThPType == "Single")
                    {
                        try
                        {
                            // A single value for sensor n (1-based) goes to ThpValue[n - 1].
                            int ficNo = Convert.ToInt32(strReceived[2]);
                            float thpTempum = Convert.ToSingle(strReceived[3].Trim());
                            this.ThpData[0].ThpValue[ficNo - 1] = thpTempum;
                        }
                        catch
                        {
                        }
                    }

                    //================================================
                    //　Thp　アレイ
                    //================================================
                    else if (strThPType == "Array")
                    {
                        try
                        {
                            // ThpEnd is the value count: 0 means one value in field 5, stored at
                            // [0, 0]; otherwise ThpEnd values from field 5 onward go into row
                            // ThpNum.
                            int ThpNum = Convert.ToInt32(strReceived[2]);
                            int ThpRow = Convert.ToInt32(strReceived[3]);
                            int ThpEnd = Convert.ToInt32(strReceived[4]);

                            if (ThpEnd == 0)
                            {
                                float thpTempum = Convert.ToSingle(strReceived[5].Trim());

                                ThpData[0].ThpArray[0, 0] = thpTempum;
                            }
                            else
                            {
                                for (int n = 0; n < ThpEnd; n++)
                                {
                                    float thpTempum = Convert.ToSingle(strReceived[n + 5].Trim());
                                    this.ThpData[0].ThpArray[ThpNum, n] = thpTempum;
                                }
                            }
                        }
                        catch
                        {
                        }
                    }

                    //================================================
                    //　Thp　End →　コンフィグに表示アップデート
                    //================================================
                    else if (strThPType == "End")
                    {
                        // "End" closes a humidity batch; the dialog redraws once with everything
                        // stored so far.
                        FicDialog.UpdateThpDisplay();
                    }
                }

                //================================================
                //　ディスコネクト
                //================================================
                else if (strSort == "Disconnect")
                {
                    // After a Disconnect line the port stays as it is but is no longer reconnected
                    // automatically.
                    timerPortCheck.Stop();
                }
            }
        }

        //************************************
        //  リストボックス表示
        //************************************
        private void ListDataUpdate(string text)
        {
            //リストボックス表示　一時止める
            if (!dispPause)
            {
                // Newest line goes to the top. When the list holds more than listRowNum items, the
                // item at index listRowNum is removed first, so it settles at 35 items with 34
                // rows. While paused, lines are dropped, not buffered.
                this.listSerialDataLines.BeginUpdate();
                if (this.listSerialDataLines.Items.Count > listRowNum)
                {
                    this.listSerialDataLines.Items.RemoveAt(listRowNum);
                }
                this.listSerialDataLines.Items.Insert(0, text);
                this.listSerialDataLines.EndUpdate();
            }
            //リストボックス更新　スロー
            if (dispSlow)
            {
                // Sleeps on the UI thread before parsing runs, and the reading thread waits on
                // Invoke meanwhile, so slow mode also slows reception.
                System.Threading.Thread.Sleep(100);
            }
        }

        //****************************************
        //  ファン情報ウインドウ　データ送信
        //****************************************
        private void buttonSend_Click(object sender, EventArgs e)
        {
            // Sends the text box contents as one line through the same path as the config dialog,
            // including pacing and echo.
            this.sdArgs = new SendEventArgs();
            //送信データの格納
            this.sdArgs.LineNum = 1;
            this.sdArgs.SendData[0] = commandSend.Text;

            //送信イベント
            ficDialog_Send(this, sdArgs);

            //送信ボックスのクリア
            commandSend.Text = "";
        }

        //****************************************
        //  リストボックスサイズを変更(上下にスクロール)
        //****************************************
        private void buttonListSize_Click(object sender, EventArgs e)
        {
            // Toggles between the two layouts; both keep 34 rows, so only the visible height
            // changes.
            if (dispExpand)
            {
                buttonListSize.Text = Resources.ListExpand;
                dispExpand = false;
                listRowNum = ListRowNum;
                this.Height = WindowHeightNm;
                this.listSerialDataLines.Height = ListBoxHeightNm;
                buttonListSize.Top = BottomBtnLocNm;
                buttonSlowDown.Top = BottomBtnLocNm;
                buttonPause.Top = BottomBtnLocNm;
                buttonClose.Top = BottomBtnLocNm;
            }
            else
            {
                buttonListSize.Text = Resources.ListNormal;
                dispExpand = true;
                listRowNum = ListRowNum;
                this.Height = WindowHeightEx;
                this.listSerialDataLines.Height = ListBoxHeightEx;
                buttonListSize.Top = BottomBtnLocEx;
                buttonSlowDown.Top = BottomBtnLocEx;
                buttonPause.Top = BottomBtnLocEx;
                buttonClose.Top = BottomBtnLocEx;
            }
        }

        //****************************************
        //  リストボックス　ゆっくり表示
        //****************************************
        private void buttonSlowDown_Click(object sender, EventArgs e)
        {
            // Toggles the 100 ms delay used by ListDataUpdate; the button text names the other
            // mode.
            if (dispSlow)
            {
                this.buttonSlowDown.Text = Resources.SpeedSlow;
                dispSlow = false;
            }
            else
            {
                this.buttonSlowDown.Text = Resources.SpeedNormal;
                dispSlow = true;
            }
        }

        //****************************************
        //  リストボックス ポーズ
        //****************************************
        private void buttonPause_Click(object sender, EventArgs e)
        {
            // On resume, a separator line is inserted so the gap left by dropped lines is visible.
            if (dispPause)
            {
                this.buttonPause.Text = Resources.SerialDataPause;
                dispPause = false;
                this.listSerialDataLines.BeginUpdate();
                if (this.listSerialDataLines.Items.Count > listRowNum)
                {
                    this.listSerialDataLines.Items.RemoveAt(listRowNum);
                }
                this.listSerialDataLines.Items.Insert(0, 
                    "================================================");
                this.listSerialDataLines.EndUpdate();
            }
            else
            {
                this.buttonPause.Text = Resources.SerialDataShow;
                dispPause = true;
            }
        }

        //********************************************
        //  リストボックスの送信、受信のチェンジ
        //********************************************
        private void receiveData_CheckedChanged(object sender, EventArgs e)
        {
            // Fires on both check and uncheck of the receive button, which also covers choosing
            // the send button. The list is cleared because it holds only one direction at a time:
            // black for received, red for sent lines.
            if (this.receiveData.Checked)
            {
                dispSend = false;
                this.listSerialDataLines.Items.Clear();
                this.listSerialDataLines.ForeColor = Color.Black;
            }
            else
            {
                dispSend = true;
                this.listSerialDataLines.Items.Clear();
                this.listSerialDataLines.ForeColor = Color.Red;
            }
        }

        //****************************************
        //  COMポートのオープン
        //****************************************
        private void comPortOpen(string port)
        {
            // Fixed settings: 9600 baud, 8 data bits, no parity, 1 stop bit, with RTS and DTR
            // asserted. An exception from Open goes to the empty catch, so a failed open shows no
            // message.
            try
            {
                comPort.PortName = port;        //ポートの設定
                comPort.BaudRate = 9600;        //通信速度
                comPort.Parity = System.IO.Ports.Parity.None;           //パリティ
                comPort.DataBits = 8;           //データビット
                comPort.StopBits = System.IO.Ports.StopBits.One;        //ストップビット

                comPort.ReadBufferSize = 4096;      //受信器の設定
                comPort.WriteBufferSize = 1024;     //送信機の設定
                comPort.DiscardNull = false;        //null受信の破棄
                comPort.RtsEnable = true;           //RTS信号の使用の宣言
                // The open check below only fires when this same object is already open.
                comPort.DtrEnable = true;           //DTR信号の使用の宣言

                //すでにオープンしていた場合
                if (comPort.IsOpen)
                {
                    //ポートを開くことができないメッセージボックスを表示
                    System.Windows.Forms.MessageBox.Show(
                        comPort.PortName + Resources.ErrPortAlreadyOpened,
                        Resources.ErrorMessage,
                        System.Windows.Forms.MessageBoxButtons.OK,
                        MessageBoxIcon.Hand);
                }
                //まだオープンしていなかった場合
                else
                {
                    //ポートをオープンする
                    comPort.Open();

                    //ポートが開かれていない場合
                    if (comPort.IsOpen == false)
                    {
                        //ポートが開かれていないことを知らせるメッセージボックスを表示
                        System.Windows.Forms.MessageBox.Show(
                            comPort.PortName + " open failed.",
                            "Message"
                            , System.Windows.Forms.MessageBoxButtons.OK
                        );
                    }
                }
            }
            catch
            {}
        }

        //****************************************
        //  COMポートのクローズ
        //****************************************
        private void comPortClose()
        {
            // Closes and disposes only when open; errors are ignored.
            try
            {
                //ポートが開いているときに閉じる
                if (comPort.IsOpen)
                {
                    comPort.Close();
                    comPort.Dispose();
                }
            }
            catch (Exception)
            {}
        }

        //****************************************
        //  シリアルポートの送信
        //****************************************
        private void comPort_DataSend()
        {
            // WriteLine appends the port's NewLine after the text; the designer sets a 10 ms write
            // timeout.
            comPort.WriteLine(serialSend);
        }

        //****************************************
        //  シリアルポートの受信
        //****************************************
        void comPort_DataReceived(object sender, System.IO.Ports.SerialDataReceivedEventArgs e)
        {
            // Runs on a serial-port worker thread. Each complete line is handed to SetText through
            // Invoke, which blocks until the UI thread has processed it. The loop ends when an
            // empty line comes or ReadLine times out after 10 ms without a full line; that
            // exception lands in the catch.
            try
            {
                while ((serialReceived = comPort.ReadLine().Trim()).Length > 0)
                {
                    portCheck = true;
                    SetTextCallback d = new SetTextCallback(SetText);
                    Invoke(d, new object[] {serialReceived});
                }
            }
            catch
            {
            }
        }

        //***************
        //デリゲート
        //***************
        private delegate void SetTextCallback(string text);

        //***************
        // 受信エラー
        //***************
        void comPort_ErrorReceived(object sender, System.IO.Ports.SerialErrorReceivedEventArgs e)
        {
        }

        //******************
        // HIDポート列挙
        //******************
        public void HidPortEnum()
        {
            // Copies the model tables into a new enumerator, then enumerates; NumberOfDevs,
            // HidName, HidModel and the other per-device arrays are filled by that call.
            int k;
            hidEnum = new HidEnumClass();
            hidEnum.ModelMax = HID_ModelMax;

            for (k = 0; k < HID_ModelMax; k++)
            {
                hidEnum.VendorID[k] = HID_VendorID[k];
                hidEnum.ProductID[k] = HID_ProductID[k];
                hidEnum.HidType[k] = HID_Type[k];
            }
            hidEnum.EnumHidDevs();
        }

        //****************
        // HIDポートオープン
        //****************
        public void HidPortOpen(string port)
        {
            // Finds the device whose name matches and opens it with its model's IDs and type. If
            // Open fails, the loop stops without starting timerHID. No match leaves hidPort as it
            // was, and an exception shows an error box.
            int k = 0;
            try
            {
                for (k = 0; k < hidEnum.NumberOfDevs; k++)
                {
                    if (port == hidEnum.HidName[k])
                    {
                        hidPort = new HidStringClass();

                        if ((k >= 0) & (k < 16))        //オーバーデバイスエラー
                        {
                            hidPort.HidType = HID_Type[hidEnum.HidModel[k]];
                            hidPort.VendorID = HID_VendorID[hidEnum.HidModel[k]];
                            hidPort.ProductID = HID_ProductID[hidEnum.HidModel[k]];
                            hidPort.VersionNO = hidEnum.VersionNO[k];
                            hidPort.SerialNO = hidEnum.SerialNO[k];
                            hidPort.DevicePath = hidEnum.DevicePathName[k];

                            if (hidPort.Open() == false)            //エラーのデバイスを開こうとした
                            {
                                break;
                            }
                            
                            // The HID timer polls every 10 ms, and each tick reads one string.
                            hidReportLength = hidPort.ReportLength;
                            timerHID.Start();
                        }
                        break;
                    }
                }
            }
            catch
            {
                System.Windows.Forms.MessageBox.Show(
                    Resources.ErrPortOpen,
                    Resources.ErrorMessage,
                    System.Windows.Forms.MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
            }
        }

        //******************
        //  HIDポートクローズ
        //******************
        private void HidPortClose()
        {
            try
            {
                // If Close throws, the catch skips the timer stop, so polling continues.
                hidPort.Close();
                timerHID.Stop();
            }
            catch
            { }
        }

        //******************
        //  HIDポート再リンク
        //******************
        private void HidPortReconnect()
        {
            // Waits 300 ms between close and reopen, then looks the name up in the device list
            // from the last enumeration.
            HidPortClose();
            System.Threading.Thread.Sleep(300);
            HidPortOpen(portName);
        }

        //******************
        // HIDポート出力
        //******************
        private void HidPortSend()
        {
            // Sends the shared serialSend line.
            hidPort.WriteString(serialSend);
        }

        //******************
        // HIDポート入力
        //******************
        private void HidPortReceive()
        {
            try
            {
                // Called from the timer on the UI thread, so Invoke runs SetText directly; empty
                // reads do not count as activity for the port check.
                serialReceived = hidPort.ReadString().Trim();
                if (!(string.IsNullOrEmpty(serialReceived)))
                {
                    portCheck = true;
                    try
                    {
                        SetTextCallback d = new SetTextCallback(SetText);
                        Invoke(d, new object[] {serialReceived});
                    }
                    catch
                    { }
                }
            }
            catch
            { }
        }

        /// <summary>
        /// Runs only while timerHID is started, between a successful HidPortOpen and HidPortClose.
        /// </summary>
        private void timerHID_Tick(object sender, EventArgs e)
        {
            //HID 読み込み
            HidPortReceive();
        }





        //======================================
        //　仮想Fanconインターフェイス
        //======================================
        //******************
        // VRTポートオープン
        //******************
        private void VrtPortOpen()
        {
            // The board number must be set before RestoreParam, because it selects the settings
            // entry to load. Temperature editing is then enabled on each sensor control.
            timerVRT.Enabled = true;
            timerVRT.Start();
            this.vrtPort.FicNum = FicNum;
            this.vrtPort.RestoreParam();
            this.vrtPort.IsOpen = true;

            for (int i = 0; i < FicThmMax; i++)
            {
                ThmInfo[i].IsThmSetEnable = true;
            }
        }

        //******************
        // VRTポートクローズ
        //******************
        private void VrtPortClose()
        {
            // Clearing IsOpen first also makes any pending timerVRT tick skip reading.
            this.vrtPort.IsOpen = false;

            timerVRT.Stop();
            timerVRT.Enabled = false;

            for (int i = 0; i < FicThmMax; i++)
            {
                ThmInfo[i].IsThmSetEnable = false;
            }
        }

        //*******************************
        // VRTポート　仮想Fancon出力
        //*******************************
        private void VrtPortSend()
        {
            // Same entry point as the VRT branch of ficDialog_Send, but without its exception
            // handling.
            vrtPort.WriteString(serialSend);
        }

        //**********************************
        // VRTポート　仮想Fancon入力
        //**********************************
        private void VrtPortReceive()
        {
            // One call per 10 ms tick advances the simulator cycle by one step; empty replies are
            // dropped and do not count as activity.
            serialReceived = vrtPort.ReadString().Trim(); ;
            if (!(string.IsNullOrEmpty(serialReceived)))
            {
                portCheck = true;
                try
                {
                    SetTextCallback d = new SetTextCallback(SetText);
                    Invoke(d, new object[] {serialReceived});
                }
                catch
                { }
            }
        }

        //**********************************
        //仮想Fancon 　温度の変更
        //**********************************
        private void VrtTemperature_Change(object sender, EventArgs e)
        {
            // Finds which sensor control raised the event, copies its value into the simulator
            // using the control's own ThmNum as the index, and saves it so RestoreParam can
            // restore it.
            for (int i = 0; i < FicThmMax; i++)
            {
                if (sender == ThmInfo[i])
                {
                    int ThmNum = ThmInfo[i].ThmData.ThmNum;
                    vrtPort.Temperature[ThmNum] = ThmInfo[i].ThmData.ThmValue;
                    FanduinaSettings.FicProp[FicNum].VrtFancon.VrtTemperature[ThmNum] = vrtPort.Temperature[ThmNum];
                }
            }
        }

        /// <summary>
        /// Polling stops as soon as the simulator is marked closed, even if the timer is still
        /// running.
        /// </summary>
        private void timerVRT_Tick(object sender, EventArgs e)
        {
            if (vrtPort.IsOpen)
            {
                VrtPortReceive();
            }
        }


        //**********************************
        //  ファン・温度監視
        //**********************************
        public event EventHandler<AlarmFanEventArgs> AlarmFanEvent;
        /// <summary>
        /// Raised from timerAlarm_Tick for every fan or sensor in alarm on that tick, so handlers
        /// see repeats every 10 s while the condition lasts.
        /// </summary>
        public event EventHandler<AlarmThmEventArgs> AlarmThmEvent;


        /// <summary>
        /// The same argument objects are refilled for each raise, so handlers must copy any values
        /// they keep.
        /// </summary>
        private readonly AlarmFanEventArgs alarmFanArgs = new AlarmFanEventArgs();
        private readonly AlarmThmEventArgs alarmThmArgs = new AlarmThmEventArgs();

        private readonly bool[] fanStop = new bool[FicFanMax];
        /// <summary>
        /// Seconds each sensor has been continuously above its alarm value, advanced in steps of
        /// the alarm interval.
        /// </summary>
        private readonly int[] tempOverSec = new int[FicThmMax];
        private readonly bool[] tempOver = new bool[FicThmMax];

        /// <summary>
        /// Fires every 10 s from startup. Flags are computed first, then one event is raised per
        /// flagged fan or sensor, up to FanCount and ThmCount.
        /// </summary>
        private void timerAlarm_Tick(object sender, EventArgs e)
        {
            CheckFanData();
            for (int fanNum = 0; fanNum < FanCount; fanNum++)
            {
                if (fanStop[fanNum])
                {
                    alarmFanArgs.FicNum = FicNum;
                    alarmFanArgs.FanNum = fanNum;
                    alarmFanArgs.FanDuty = FanData[fanNum].FanDuty;
                    alarmFanArgs.AlarmByBaloon = FanduinaSettings.FicProp[FicNum].AlarmByBalloon;
                    alarmFanArgs.AlarmBySound = FanduinaSettings.FicProp[FicNum].AlarmBySound;
                    AlarmFanEvent(this, alarmFanArgs);
                }
            }
            CheckThmData();
            for (int thmNum = 0; thmNum < ThmCount; thmNum++)
            {
                if (tempOver[thmNum])
                {
                    alarmThmArgs.FicNum = FicNum;
                    alarmThmArgs.ThmNum = thmNum;
                    alarmThmArgs.ThmAlarm = FanduinaSettings.FicProp[FicNum].AlarmThmValue[thmNum];
                    alarmThmArgs.ThmValue = ThmData[thmNum].ThmValue;
                    alarmThmArgs.AlarmByBaloon = FanduinaSettings.FicProp[FicNum].AlarmByBalloon;
                    alarmThmArgs.AlarmBySound = FanduinaSettings.FicProp[FicNum].AlarmBySound;
                    AlarmThmEvent(this, alarmThmArgs);
                }
            }
        }

        /// <summary>
        /// A fan is flagged when its alarm is enabled, it reports 0 rpm and its duty is above 0;
        /// for example, duty 40 with tach 0 raises an alarm on every tick.
        /// </summary>
        private void CheckFanData()
        {
            for (int fanNum = 0; fanNum < FanCount; fanNum++)
            {
                fanStop[fanNum] = false;
                if (
                    FanduinaSettings.FicProp[FicNum].AlarmFanEnable[fanNum]
                    & FanData[fanNum].FanTach == 0
                    & FanData[fanNum].FanDuty > 0)
                {
                    fanStop[fanNum] = true;
                }
            }
        }

        /// <summary>
        /// Example: with AlarmThmTimer 30 the counter reaches 10, 20, then 30, so the alarm fires
        /// on the third tick over the limit and the counter restarts; any tick at or below the
        /// limit, or with the alarm disabled, resets it.
        /// </summary>
        private void CheckThmData()
        {
            for (int thmNum = 0; thmNum < ThmCount; thmNum++)
            {
                tempOver[thmNum] = false;
                if (FanduinaSettings.FicProp[FicNum].AlarmThmEnable[thmNum])
                {
                    if (ThmData[thmNum].ThmValue > FanduinaSettings.FicProp[FicNum].AlarmThmValue[thmNum])
                    {
                        // Integer division of the 10000 ms interval gives 10 s per tick.
                        tempOverSec[thmNum] += timerAlarm.Interval / 1000;
                        if (tempOverSec[thmNum] >= FanduinaSettings.FicProp[FicNum].AlarmThmTimer)
                        {
                            tempOverSec[thmNum] = 0;
                            tempOver[thmNum] = true;
                        }
                    }
                    else
                    {
                        tempOverSec[thmNum] = 0;
                    }
                }
                else
                {
                    tempOverSec[thmNum] = 0;
                }
            }
        }


        //**********************************
        //  ログファイル
        //**********************************
        private void timerLog_Tick(object sender, EventArgs e)
        {
            // A failed write (false or an exception) shows a message box on every tick while
            // logging stays enabled. The interval is re-read afterward, so a changed setting takes
            // effect from the next tick.
            if (FanduinaSettings.FicProp[FicNum].LogEnable)
            {
                bool logWritten = false;
                try
                {
                    logWritten = LogWrite();
                }
                catch
                {
                }
                if (!logWritten)
                {
                    MessageBox.Show(
                        Resources.ErrLogWrite,
                        Resources.ErrorMessage,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Hand);
                }
            }
            timerLog.Interval = FanduinaSettings.FicProp[FicNum].LogInterval * 1000;
        }

        /// <summary>
        /// Appends one line to a per-day, per-board file such as
        /// "Log-yyyy-MM-dd-1-&lt;firmware&gt;.txt" under a relative LogFiles folder. It returns
        /// false only when no data line could be built.
        /// </summary>
        private bool LogWrite()
        {
            string logPath = "LogFiles";
            string logDate;
            string logFileName;
            string logFilePt;
            // Files are written in Shift_JIS.
            Encoding enc = Encoding.GetEncoding("Shift_JIS");

            //ファイルの日付　YYYYMMDD
            logDate = DateTime.Now.ToString("yyyy-MM-dd");

            //ファイル名
            logFileName = "Log-" + logDate + "-" +
                                FicNum.ToString().Trim() + "-"
                                + FicRev.Firm.Trim() + ".txt";

            //LogFilesフォルダの確認
            if (!File.Exists(logPath))
            {
                //LogFilesフォルダ　なければ作る
                Directory.CreateDirectory(logPath);
            }

            //ファイルパス
            logFilePt = Path.Combine(logPath, logFileName);

            //ファイル　新規の場合
            if (!File.Exists(logFilePt))
            {
                // The header is written only when the file does not exist yet. An empty header
                // (some name missing) skips this step; the body append then creates the file
                // without a header, and the existence check skips it for the rest of the day.
                string logHeader;
                logHeader = LogHeader();
                if (logHeader.Length > 0)
                {
                    using (StreamWriter sr = new StreamWriter(logFilePt, false, enc))
                    {
                        sr.WriteLine(logHeader);
                    }
                }
            }

            //データラインの作り
            string logBody;
            // An empty body means some name was missing; that reaches the caller as false.
            logBody = LogLine();
            if (logBody.Length > 0)
            {
                //ファイルの書き足し
                using (StreamWriter sw = new StreamWriter(logFilePt, true, enc))
                {
                    sw.WriteLine(logBody);
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Columns: date, internal sensor names, external sensor names, then fan names twice (once
        /// for tach, once for duty) to match LogLine. Any empty name returns "" so no partial
        /// header is written.
        /// </summary>
        private string LogHeader()
        {
            string logWord;
            logWord = DateTime.Now.ToString("yyyy-MM-dd");
            for (int i = 0; i < ImpThmCount; i++)
            {
                if (ImpThmParam[i].ThmName.Length < 1)
                {
                    return "";
                }
                logWord = logWord + "," + ImpThmParam[i].ThmName.PadRight(6);
            }
            for (int i = 0; i < ExpThmCount; i++)
            {
                if (ExpThmParam[i].ThmName.Length < 1)
                {
                    return "";
                }
                logWord = logWord + "," + ExpThmParam[i].ThmName.PadRight(6);
            }
            for (int i = 0; i < FanCount; i++)
            {
                if (this.FanParam[i].FanName.Length < 1)
                {
                    return "";
                }
                logWord = logWord + "," + this.FanParam[i].FanName.PadRight(6);
            }
            for (int i = 0; i < FanCount; i++)
            {
                if (this.FanParam[i].FanName.Length < 1)
                {
                    return "";
                }
                logWord = logWord + "," + this.FanParam[i].FanName.PadRight(6);
            }
            return logWord;
        }

        /// <summary>
        /// Same column order as LogHeader: long time, internal temperatures, external temperatures,
        /// tach, then duty. Numbers are right-aligned to 6 characters (35.2 gives "  35.2"), and
        /// any empty name returns "".
        /// </summary>
        private string LogLine()
        {
            string logWord;
            logWord = DateTime.Now.ToString("T") + " ";
            for (int i = 0; i < ImpThmCount; i++)
            {
                if (ImpThmParam[i].ThmName.Length < 1)
                {
                    return "";
                }
                logWord = logWord + "," + this.ThmData[i].ThmValue.ToString("0.0").PadLeft(6);
            }
            for (int i = 0; i < ExpThmCount; i++)
            {
                if (ExpThmParam[i].ThmName.Length < 1)
                {
                    return "";
                }
                // External values follow the internal ones in ThmData, so external sensor i is
                // ThmData[i + ImpThmCount].
                logWord = logWord + "," + ThmData[i + ImpThmCount].ThmValue.ToString("0.0").PadLeft(6);
            }
            for (int i = 0; i < FanCount; i++)
            {
                if (FanParam[i].FanName.Length < 1)
                {
                    return "";
                }
                logWord = logWord + "," + this.FanData[i].FanTach.ToString().PadLeft(6);
            }
            for (int i = 0; i < FanCount; i++)
            {
                if (FanParam[i].FanName.Length < 1)
                {
                    return "";
                }
                logWord = logWord + "," + this.FanData[i].FanDuty.ToString("0.0").PadLeft(6);
            }
            return logWord;
        }

        /// <summary>
        /// For each sensor with an external source configured, reads the matching named value from
        /// ExThermoClass, adds the configured adjustment and remembers it. If any sensor produced a
        /// value, it sends one "ExtThm" line.
        /// </summary>
        private void SendExThm()
        {
            double[] tempValue = new double[FicThmMax];
            bool tempChanged = false;

            try
            {
                for (int j = 0; j < ThmCount; j++)
                {
                    // Source type 0 means no external source; that sensor is sent as 0, which the
                    // simulator treats as "leave unchanged".
                    int intExTsource = FanduinaSettings.FicProp[FicNum].ExThermoType[j];
                    string strExName = FanduinaSettings.FicProp[FicNum].ExThermoName[j];
                    int intExTsoft = FanduinaSettings.FicProp[FicNum].ExtSoftType[j];
                    string strExSoft = FanduinaSettings.FicProp[FicNum].ExtSoftName[j];
                    tempValue[j] = 0;
                    if (intExTsource != 0)
                    {
                        exArgs = new ExThermoEnumArgs(intExTsource, intExTsoft);
                        exArgs.FicNum = FicNum;
                        exArgs.ThmNum = j;
                        ExThermoClass.ExThermoEnumRequest(false, ref this.exArgs);
                        // A successful query whose list lacks the configured name leaves the value
                        // at 0 unless the keep option substitutes the last one.
                        if (exArgs.Success)
                        {
                            for (int i = 0; i < exArgs.ExThermoCount; i++)
                            {
                                if ((string) this.exArgs.ExThermoName[i] == strExName)
                                {
                                    // Example: a reading of 41.7 with adjustment -2 stores 39.7,
                                    // and the int cast below sends 39.
                                    tempValue[j] = (double) this.exArgs.ExThermoValue[i];
                                    tempValue[j] = tempValue[j] + FanduinaSettings.FicProp[FicNum].ExThermoAdjust[j];
                                    this.exThermoLastValue[j] = tempValue[j];
                                    tempChanged = true;
                                    break;
                                }
                            }
                            // With keep enabled, the last good value is always used; after a match
                            // it equals the value just read.
                            if (FanduinaSettings.FicProp[FicNum].ExThermoKeep[j])
                            {
                                tempValue[j] = this.exThermoLastValue[j];
                                tempChanged = true;
                            }
                        }
                        else //エラー続いた場合の最終値キープ
                        {
                            if (FanduinaSettings.FicProp[FicNum].ExThermoKeep[j])
                            {
                                tempValue[j] = this.exThermoLastValue[j];
                                tempChanged = true;
                            }
                        }
                    }
                }

                // Nothing is sent unless at least one sensor produced a value; otherwise all
                // fields would be 0.
                if (tempChanged)
                {
                    this.sdArgs = new SendEventArgs();
                    //送信データの格納
                    this.sdArgs.LineNum = 1;
                    this.sdArgs.SendData[0] = "ExtThm";

                    for (int i = 0; i < ThmCount; i++)
                    {
                        // Example with four sensors: "ExtThm,39,0,0,0". Values are truncated
                        // toward zero by the cast.
                        this.sdArgs.SendData[0] += "," + ((int) tempValue[i]);
                    }
                    // Goes through the normal send path, so transport choice, COM pacing and
                    // send-view echo all apply.
                    ficDialog_Send(this, this.sdArgs);
                }
            }
            catch
            	{}
        }
    }
}
