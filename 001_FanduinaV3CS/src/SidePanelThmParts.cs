/*
 * Draws one temperature-sensor row: a name label, a value label and a TempBar gauge. ThmData
 * pushes a reading into the labels and converts it to a 0–100 gauge fill. RefreshDisp rescales
 * every child from fixed base sizes by ResizeRate, so the scale and font values must be set before
 * it runs. The Load handler fills the controller and sensor submenus; clicking an item sets FicNum
 * or ThmNum, and those setters move the check mark. ThmColorCommon decides whether the row is
 * coloured by one shared colour or by separate text and bar colours.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace FanduinaV3CS
{
    public partial class SidePanelThmParts : UserControl
    {
        //属性の変数
        private int ficNum;
        /// <summary>
        /// Zero-based sensor index; the sensor submenu and the tooltip show it plus one.
        /// </summary>
        private int thmNum;
        /// <summary>
        /// thmColor is the shared colour, used while thmColorCommon is true; thmTextColor and
        /// thmBarColor are used while it is false. All three are kept in either mode, so switching
        /// modes can repaint from them.
        /// </summary>
        private Color thmColor;
        private Color thmTextColor;
        private Color thmBarColor;
        private bool thmColorCommon;
        /// <summary>
        /// Scale factor for every size, position and font in RefreshDisp; it is 0 until ResizeRate
        /// is set.
        /// </summary>
        private double rate;
        private bool thmIconOverlay;

        /// <summary>
        /// フォント名（Thmsクラスから離れた要素）
        /// </summary>
        private string dispThmFontName = "tahoma";
        /// <summary>
        /// フォントサイズ（Thmsクラスから離れた要素）
        /// </summary>
        private int dispThmFontSize = 9;

        /// <summary>
        /// デフォルトのサイズ
        /// </summary>
        Size dispSize = new Size(156, 16);

        //サイズ、位置情報
        Size dispThmNameSize = new Size(66, 16);
        /// <summary>
        /// Layout at scale 1.0 inside the 156×16 row. RefreshDisp multiplies each number by rate
        /// and truncates, so at rate 1.5 the value label moves from x 60 to 90 and widens from 42
        /// to 63.
        /// </summary>
        Point dispThmNameLoc = new Point(0, 0);
        Size dispThmValueSize = new Size(42, 16);
        Point dispThmValueLoc = new Point(60, 0);
        Size dispThmBarSize = new Size(50, 16);
        Point dispThmBarLoc = new Point(100, 0);

        private string dispThmNameText = "AAAAAA";
        /// <summary>
        /// Last reading, kept so ThmBarRefresh can recompute the gauge without new data. The
        /// starting 99.9 is above 70, so the gauge is full until ThmData is first set.
        /// </summary>
        private double dispThmValueVal = 99.9;

        /// <summary>
        /// コントローラの番号
        /// </summary>
        public int FicNum
        {
            get { return ficNum; }
            set { 
                ficNum = value;
                //コントローラメニューのチェック表示も更新
                foreach (ToolStripMenuItem item in controllerNumMenu.DropDownItems)
                {
                    // Controller items are labelled 0 to FicMax-1, so an item's label equals the
                    // controller number; the matching item is checked and the rest are cleared.
                    // Before Load has filled the submenu there are no items, so only the field
                    // changes.
                    if (Convert.ToInt32(item.Text) == value)
                    {
                        item.Checked=true;
                    }
                    else
                    {
                        item.Checked=false;
                    }
                }
            }
        }
        /// <summary>
        /// コントローラの温度番号
        /// </summary>
        public int ThmNum
        {
            get { return thmNum; }
            set { 
                thmNum= value;
                //温度センサメニューのチェック表示も更新
                foreach (ToolStripMenuItem item in thmNumMenu.DropDownItems)
                {
                    // Sensor items are labelled from 1, so ThmNum 2 checks the item labelled 3.
                    if (Convert.ToInt32(item.Text) == value+1)
                    {
                        item.Checked = true;
                    }
                    else
                    {
                        item.Checked = false;
                    }
                }
            }
        }
        /// <summary>
        /// 表示番号
        /// </summary>
        public int DispNum
        { get; set; }

        /// <summary>
        /// データの代入を操作
        /// </summary>
        public ThmDataStruct ThmData
        {
            // Write-only. It updates the name label and keeps the value for the gauge. It prints
            // the value with one decimal (45.26 shows as 45.3) and redraws the bar.
            set
            {
                dispThmName.Text = value.ThmName;
                dispThmValueVal = value.ThmValue;
                dispThmValue.Text = (value.ThmValue).ToString("0.0");
                ThmBarRefresh();
            }
        }
        /// <summary>
        /// フォント名（Thmsクラスが更新）
        /// </summary>
        public string FontName
        {
            // Stored only; the font reaches the labels at the next RefreshDisp, as the scale does.
            get { return dispThmFontName; }
            set { dispThmFontName = value; }
        }
        /// <summary>
        /// フォントサイズ（Thmsクラスが更新）
        /// </summary>
        public int FontSize
        {
            get { return dispThmFontSize; }
            set { dispThmFontSize = value; }
        }
        /// <summary>
        /// リサイズ倍率（Thmクラスが更新）
        /// </summary>
        public double ResizeRate
        {
            get { return rate; }
            set { rate = value; }
        }
        /// <summary>
        /// 文字色（Thmsクラスが更新）
        /// </summary>
        public Color ThmColor
        {
            get { return thmColor; }
            set
            {
                // Stored even while individual colours are in use, so turning ThmColorCommon on
                // later paints with it.
                thmColor = value;
                //温度センサ個別色フラグがOFFのとき
                if (thmColorCommon)
                {
                    dispThmName.ForeColor = value;
                    dispThmValue.ForeColor = value;
                    // TempBar.BarColor only stores the colour; the gauge shows it at its next
                    // redraw, which a new reading or RefreshDisp triggers.
                    dispThmBar.BarColor = value;
                }
            }
        }
        /// <summary>
        /// 温度センサ表示の文字色
        /// </summary>
        public Color ThmTextColor
        {
            get { return thmTextColor; }
            set
            {
                // Stored in either mode; painted now only when the row uses its own colours.
                thmTextColor = value;
                //温度センサ個別色フラグがONのとき
                if (!thmColorCommon)
                {
                    dispThmName.ForeColor = value;
                    dispThmValue.ForeColor = value;
                }
            }

        }
        /// <summary>
        /// 温度センサ表示のゲージ色
        /// </summary>
        public Color ThmBarColor
        {
            get { return thmBarColor; }
            set
            {
                thmBarColor = value;
                //温度センサ個別色フラグがONのとき
                if (!thmColorCommon)
                {
                    dispThmBar.BarColor = value;
                }
            }

        }
        /// <summary>
        /// 温度センサ個別色フラグ（タイトルと同じ色）
        /// </summary>
        public bool ThmColorCommon
        {
            get { return thmColorCommon; }
            set
            {
                // Repaints from the stored colours the flag selects, so colours and flag can be
                // set in any order with the same final look.
                thmColorCommon = value;
                if (value)
                {
                    dispThmName.ForeColor = thmColor;
                    dispThmValue.ForeColor = thmColor;
                    dispThmBar.BarColor = thmColor;
                }
                else
                {
                    dispThmName.ForeColor = thmTextColor;
                    dispThmValue.ForeColor = thmTextColor;
                    dispThmBar.BarColor = thmBarColor;
                }
            }
        }
        /// <summary>
        /// 温度センサ表示アイコンを合成するか
        /// </summary>
        public bool ThmIconOverlay
        {
            get { return thmIconOverlay; }
            set { thmIconOverlay = value; }
        }



        //コンストラクタ
        public SidePanelThmParts()
        {
            InitializeComponent();

            //ロードイベントの追加
            this.Load += new EventHandler(this.SidePanelThmParts_Load);
        }

        /// <summary>
        /// 表示更新
        /// </summary>
        public void RefreshDisp()
        {
            //本体サイズ
            this.Size = new Size((int)(dispSize.Width * rate), (int)(dispSize.Height * rate));

            //温度センサ番号表示
            dispThmName.Size = new Size((int)(dispThmNameSize.Width * rate), (int)(dispThmNameSize.Height * rate));
            dispThmName.Location = new Point((int)(dispThmNameLoc.X * rate), (int)(dispThmNameLoc.Y * rate));
            // The point size is truncated to a whole number. The added 0.1 pushes products ending
            // in .9 or above up, so rate 1.1 gives 9.9 + 0.1 = 10 pt rather than 9. A rate of 0
            // yields size 0, which the Font constructor rejects.
            dispThmName.Font = new Font(dispThmFontName, (int)(dispThmFontSize * rate + 0.1));

            //温度表示
            dispThmValue.Size = new Size((int)(dispThmValueSize.Width * rate), (int)(dispThmValueSize.Height * rate));
            dispThmValue.Location = new Point((int)(dispThmValueLoc.X * rate), (int)(dispThmValueLoc.Y * rate));
            dispThmValue.Font = new Font(dispThmFontName, (int)(dispThmFontSize * rate + 0.1));


            //温度表示バー
            dispThmBar.ResizeRate = rate;
            // Setting TempBar.ResizeRate resizes and redraws the gauge from its own 50×16 base, so
            // only its position is scaled here.
            dispThmBar.Location = new Point((int)(dispThmBarLoc.X * rate), (int)(dispThmBarLoc.Y * rate));

            //温度表示バーの更新
            ThmBarRefresh();
        }

        /// <summary>
        /// ロード時の動作
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SidePanelThmParts_Load(object sender, EventArgs e)
        {
            //温度バー
            dispThmBar.Size = dispThmBarSize;

            //コントローラメニュー登録
            ToolStripMenuItem menuItem;
            // Controller numbers start at 0 and sensor numbers at 1; the sensor labels are read
            // back and reduced by one when clicked.
            for (int i = 0; i < FanduinaSettings.FicMax; i++)
            {
                menuItem = new System.Windows.Forms.ToolStripMenuItem(i.ToString());
                controllerNumMenu.DropDownItems.Add(menuItem);
            }

            //温度センサメニュー登録
            for (int i = 0; i < FanduinaSettings.FicThmMax; i++)
            {
                 menuItem = new System.Windows.Forms.ToolStripMenuItem((i + 1).ToString());
                thmNumMenu.DropDownItems.Add(menuItem);
            }
        }

        /// <summary>
        /// 温度表示バーの更新
        /// </summary>
        private void ThmBarRefresh()
        {
            // Maps 20–70 °C linearly onto a 0–100 % fill and clamps values outside that range, so
            // 45 gives 25 × 100 / 50 = 50. Convert.ToInt32 rounds halves to even: 20.25 gives 0.5
            // → 0, and 20.75 gives 1.5 → 2.
            if (dispThmValueVal < 20)
            {
                dispThmBar.Thm = 0;
            }
            else if(dispThmValueVal > 70)
            {
                dispThmBar.Thm = 100;
            }
            else
            {
                dispThmBar.Thm = Convert.ToInt32((dispThmValueVal - 20) * 100.0 / (70.0 - 20.0));
            }
        }


        /// <summary>
        /// コントローラメニュー選択時の処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void controllerNumMenu_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            //選択項目を代入
            int controllerNo = Convert.ToInt32(e.ClickedItem.Text);
            // Goes through the property so the submenu check mark follows the choice.
            FicNum = controllerNo;
        }

        /// <summary>
        /// 温度センサメニュー選択時の処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void thmNumMenu_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            //選択項目を代入
            int ThmNo = Convert.ToInt32(e.ClickedItem.Text);
            // Item labels are one-based; ThmNum is stored zero-based.
            ThmNum = ThmNo - 1;
        }
        /// <summary>
        /// 色変更メニュー選択時の処理
        /// （温度表示、バーの色が変わる。文字色と同じになるようにしている・・・アルゴリズムちょっと変）
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void colorMenu_Click(object sender, EventArgs e)
        {
            // A cancelled dialog changes nothing. The picked colour becomes both the text and the
            // bar colour, and it shows only while ThmColorCommon is false.
            if (colorDialogThm.ShowDialog() == DialogResult.OK)
            {
                //色の変更
                ThmTextColor = colorDialogThm.Color;
                // Only the text colour is saved, under DispNum, so DispNum must index a valid
                // entry of ThmDispProp.
                ThmBarColor = colorDialogThm.Color;
                
                //Int32に変換して保存
                FanduinaSettings.ThmDispProp[DispNum].ThmTextColorInt = ThmTextColor.ToArgb();
            }
        }

        /// <summary>
        /// コントローラ番号と温度センサ番号を表示（マウスカーソルを合わせたとき）
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dispThmName_MouseHover(object sender, EventArgs e)
        {
            // The text is rebuilt on every hover from the current fields; ficNum 0 and thmNum 2
            // give " Cont:0 Thm:3 ".
            toolTipFicThmNum.SetToolTip(dispThmName, " Cont:" + ficNum.ToString() + " Thm:" + (thmNum + 1) + " ");
        }

        /// <summary>
        /// 温度センサ表示メニュー表示
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dispThmName_Click(object sender, EventArgs e)
        {
            // Opens the menu at the cursor, converted to this control's coordinates.
            thmDispMenu.Show(this, this.PointToClient(Cursor.Position));
        }
    }
}
