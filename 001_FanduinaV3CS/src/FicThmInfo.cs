/*
 * A user control that shows one thermometer's name and its reading to one decimal. When
 * IsThmSetEnable is true, a first click on the value shows a hidden NumericUpDown seeded with the
 * rounded reading. A second click hides it, stores the chosen whole number as the new reading,
 * updates the label and raises ThmSetChanged. The constructor records the controller and
 * thermometer indices in the held data.
 */
using System;
using System.Windows.Forms;

namespace FanduinaV3CS
{
    //FanドライブコントローラーのThermometerコラム表示コントロール。
    public partial class FicThmInfo : UserControl
    {
        private ThmDataStruct thmData;
        public ThmDataStruct ThmData
        {
            get { return thmData; }
            // Assigning replaces the whole held value, including the FicNum and ThmNum the
            // constructor stored, with the caller's.
            set
            {
                thmData = value;
                thmName.Text = value.ThmName;
                // The "0.0" format keeps one decimal, so 41.26 is shown as "41.3" in the current
                // culture.
                thmValue.Text = value.ThmValue.ToString("0.0");
            }
        }
        //外部から温度変更可能にするか否か
        public bool IsThmSetEnable { get; set; }
        public FicThmInfo(Int32 FicNum, Int32 ThmNum)
        {
            InitializeComponent();
            IsThmSetEnable = false;
            thmData.FicNum = FicNum;
            thmData.ThmNum = ThmNum;
            thmSet.Visible = false;
        }
        public event EventHandler<EventArgs> ThmSetChanged;


        private void thmValue_Click(object sender, EventArgs e)
        {
            //温度表示にイベントを設定した場合、上記メンバーが混同されない様FrmFiCSetで上記private変数を使用する処置を行う
            if (IsThmSetEnable)
            {
                if (thmSet.Visible == false)
                {
                    //NumUpDownを表示する都度colTemp値を代入
                    thmSet.Value = (int)(double.Parse(thmValue.Text) + 0.5);
                    thmSet.Visible = true;
                    thmSet.BringToFront();
                }
                else
                {
                    thmSet.SendToBack();
                    thmSet.Visible = false;
                    //colTemp値を本来管理すべきクラスに反映
                    thmData.ThmValue = double.Parse(thmSet.Value.ToString());
                    thmValue.Text = thmSet.Value.ToString("0.0");
                    //FrmFiCSetへNUMの値を代入
                    ThmSetChanged.Invoke(this, e);
                }
            }
        }
    }
}
