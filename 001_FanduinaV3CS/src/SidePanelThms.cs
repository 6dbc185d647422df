/*
 * Builds the temperature panel: a title strip of labels ("Thm", unit, and the 20 and 70 marks)
 * with a stack of SidePanelThmParts rows below it. Create must run first; it makes ThmMax rows and
 * sizes the panel at scale 1. RefreshDisp then rescales the title labels, passes font, scale,
 * display index and colour mode to each row, restacks the rows and regrows the panel. Title and
 * background colours are read from FanduinaSettings on Load and written back when changed through
 * the title's context menu.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace FanduinaV3CS
{
    public partial class SidePanelThms : UserControl
    {
        /// <summary>
        /// 最大のセンサ数
        /// </summary>
        public int ThmMax;

        /// <summary>
        /// フォント名（Thmsクラスが代入、Thmクラスにも代入）
        /// </summary>
        private string thmFontName = "tahoma";
        /// <summary>
        /// フォントサイズ（Thmsクラスが代入、Thmクラスにも代入）
        /// </summary>
        private int thmFontSize = 9;
        /// <summary>
        /// リサイズ倍率
        /// </summary>
        private double rate;
        /// <summary>
        /// 文字色
        /// </summary>
        private Color thmColor;
        /// <summary>
        /// 文字色をタイトルと同じにするフラグ（Thmsクラスの外から変更）
        /// </summary>
        private bool thmColorSameAsTitle;

        /// <summary>
        /// デフォルトのパネルサイズ
        /// </summary>
        Size originalPanelSize = new Size(156, 16);

        /// <summary>
        /// デフォルトの「Thm」ラベルのサイズ
        /// </summary>
        Size labelThmSize = new Size(50, 16);
        /// <summary>
        /// Title label positions at scale 1.0. The 20 and 70 marks at x 98 and 132 sit over the
        /// left and right ends of each row's gauge, which spans x 100 to 150.
        /// </summary>
        Point labelThmLoc = new Point(0, 0);
        /// <summary>
        /// 「Thm」ラベルのフォント名
        /// </summary>
        private string labelThmFontName = "tahoma";
        /// <summary>
        /// 「Thm」ラベルのフォントサイズ
        /// </summary>
        private int labelThmFontSize = 9;

        /// <summary>
        /// デフォルトの「℃」ラベルのサイズ
        /// </summary>
        Size labelUnitSize = new Size(29, 15);
        Point labelUnitLoc = new Point(74, 1);
        /// <summary>
        /// 「℃」ラベルのフォント名
        /// </summary>
        private string labelUnitFontName = "tahoma";
        /// <summary>
        /// 「℃」ラベルのフォントサイズ
        /// </summary>
        private int labelUnitFontSize = 8;

        /// <summary>
        /// デフォルトの「20℃ 」ラベルのサイズ
        /// </summary>
        Size labelDeg20Size = new Size(24, 15);
        Point labelDeg20Loc = new Point(98, 1);
        /// <summary>
        /// 「20℃ 」ラベルのフォント名
        /// </summary>
        private string labelDeg20FontName = "tahoma";
        /// <summary>
        /// 「20℃ 」ラベルのフォントサイズ
        /// </summary>
        private int labelDeg20FontSize = 8;

        /// <summary>
        /// デフォルトの「70℃ 」ラベルのサイズ
        /// </summary>
        Size labelDeg70Size = new Size(24, 15);
        Point labelDeg70Loc = new Point(132, 1);
        /// <summary>
        /// 「70℃ 」ラベルのフォント名
        /// </summary>
        private string labelDeg70FontName = "tahoma";
        /// <summary>
        /// 「70℃ 」ラベルのフォントサイズ
        /// </summary>
        private int labelDeg70FontSize = 8;

        //パネルの下側のマージン
        int bottomMargin = 8;

        /// <summary>
        /// フォント名
        /// （Thmsクラスで変更可能なのでget、set文を定義）
        /// </summary>
        public string FontName
        {
            // Font values are only stored here. RefreshDisp passes them to every row and uses
            // FontSize divided by 9 to scale the title fonts.
            get { return thmFontName; }
            set { thmFontName = value; }
        }

        /// <summary>
        /// フォントサイズ
        /// （Thmsクラスで変更可能なのでget、set文を定義）
        /// </summary>
        public int FontSize
        {
            get { return thmFontSize; }
            set { thmFontSize = value; }
        }

        /// <summary>
        /// リサイズ倍率
        /// （Thmsクラスで変更可能なのでget、set文を定義）
        /// </summary>
        public double ResizeRate
        {
            // rate starts at 0 and must be positive before RefreshDisp, since a font size of 0
            // makes the Font constructor throw.
            get { return rate; }

            set
            {
                rate = value;
            }
        }

        /// <summary>
        /// 温度を表示するパネルの文字色
        /// （Thmsクラスで変更可能なのでget、set文を定義）
        /// </summary>
        public Color ThmColor
        {
            get
            {
                return thmColor;
            }

            set
            {
                // Colours only the title labels. Rows take this colour at the next RefreshDisp,
                // and only while ThmColorSameAsTitle is true.
                thmColor = value;
                labelThm.ForeColor = value;
                labelUnit.ForeColor = value;
                labelDeg20.ForeColor = value;
                labelDeg70.ForeColor = value;
            }
        }

        /// <summary>
        /// 文字色をタイトルと同じにするフラグを外へ出す
        /// </summary>
        public bool ThmColorSameAsTitle
        {
            // Stored only; it chooses each row's colour mode at the next RefreshDisp.
            get { return thmColorSameAsTitle; }
            set { thmColorSameAsTitle = value; }
        }

        /// <summary>
        /// SidePanelThmPartsクラスの配列
        /// （Thmsクラスの外から値を変更できるようにする）
        /// </summary>
        public SidePanelThmParts[] Thm = new SidePanelThmParts[16];

        //コンストラクタ
        public SidePanelThms()
        {
            InitializeComponent();

            //ロードイベントの追加
            this.Load += new EventHandler(this.Thms_Load);
        }

        /// <summary>
        /// 温度センサ行を加える処理
        /// </summary>
        public void Create(int thmNum)
        {
            // Must run before RefreshDisp, which loops over ThmMax rows. thmNum may not exceed 16,
            // the length of Thm.
            ThmMax = thmNum;

            // The panel starts at title height. Each new row is placed at the current bottom, then
            // the panel grows by that row's height, and a margin is added after the last row.
            this.Size = originalPanelSize;

            for (int i = 0; i < thmNum; i++)
            {
                // ResizeRate 1.0 is only stored here; the row keeps its designer size until its
                // RefreshDisp.
                Thm[i] = new SidePanelThmParts();

                //温度センサ行をパネルへ加える
                this.Controls.Add(Thm[i]);

                //位置を決める
                Thm[i].Location = new Point(0, this.Size.Height);

                //大きさを決める
                Thm[i].ResizeRate = 1.0;

                //表示番号のセット
                Thm[i].DispNum=i;

                //パネルが下に伸びる
                this.Size = new Size(this.Size.Width, this.Size.Height + Thm[i].Height);
            }

            //パネルを下に伸ばす
            this.Size = new Size(this.Size.Width, this.Size.Height + bottomMargin);
        }

        /// <summary>
        /// 表示の更新
        /// </summary>
        public void RefreshDisp()
        {
            //温度タイトル表記の「Thm」の表示位置調整
            labelThm.Size = new Size((int)(labelThmSize.Width * rate), (int)(labelThmSize.Height * rate));
            labelThm.Location = new Point((int)(labelThmLoc.X * rate), (int)(labelThmLoc.Y * rate));
            // Title fonts scale by rate and by FontSize relative to 9, while each label keeps its
            // own face. Base 9, rate 1.5 and FontSize 12 give 9 × 1.5 × 12 / 9 = 18 pt bold. The
            // float cast keeps fractions; the rows truncate theirs.
            labelThm.Font = new Font(labelThmFontName, (float)(labelThmFontSize * rate * thmFontSize / 9.0), FontStyle.Bold);

            //「℃」の表示の調整
            labelUnit.Size = new Size((int)(labelUnitSize.Width * rate), (int)(labelUnitSize.Height * rate));
            labelUnit.Location = new Point((int)(labelUnitLoc.X * rate), (int)(labelUnitLoc.Y * rate));
            // With the same settings the 8 pt labels become 8 × 1.5 × 12 / 9 = 16 pt.
            labelUnit.Font = new Font(labelUnitFontName, (float)(labelUnitFontSize * rate * thmFontSize / 9.0));

            //「20℃ 」表示の調整
            labelDeg20.Size = new Size((int)(labelDeg20Size.Width * rate), (int)(labelDeg20Size.Height * rate));
            labelDeg20.Location = new Point((int)(labelDeg20Loc.X * rate), (int)(labelDeg20Loc.Y * rate));
            labelDeg20.Font = new Font(labelDeg20FontName, (float)(labelDeg20FontSize * rate * thmFontSize / 9.0));

            //「70℃ 」の表示の調整
            labelDeg70.Size = new Size((int)(labelDeg70Size.Width * rate), (int)(labelDeg70Size.Height * rate));
            labelDeg70.Location = new Point((int)(labelDeg70Loc.X * rate), (int)(labelDeg70Loc.Y * rate));
            labelDeg70.Font = new Font(labelDeg70FontName, (float)(labelDeg70FontSize * rate * thmFontSize / 9.0));

            //設定されたリサイズ倍率で切り替える
            this.Size = new Size((int)(originalPanelSize.Width * rate), (int)(originalPanelSize.Height * rate));

            // The panel is reset to the scaled title height and rebuilt downward. At rate 1.5 with
            // three rows, the title is 24 high, the rows sit at y 24, 48 and 72, each 24 high, and
            // the final height is 24 + 72 + 12 = 108.
            for (int i = 0; i < ThmMax; i++)
            {
                //フォント切り替えの調整
                Thm[i].FontName = thmFontName;
                // Font and scale are set before the row's RefreshDisp, which reads them. When the
                // colour is shared, the row gets thmColor and then the flag, whose setter repaints
                // name, value and bar. Otherwise the row goes back to its own text and bar
                // colours.
                Thm[i].FontSize = thmFontSize;

                //リサイズ倍率を計算して設定
                Thm[i].ResizeRate = rate;

                //位置を決める
                Thm[i].Location = new Point(0, this.Size.Height);

                //表示番号のセット
                Thm[i].DispNum=i;
                    
                //色の設定
                if(thmColorSameAsTitle)
                {
                    //表示変更中の色を、Thmsクラスで設定された色に設定
                    Thm[i].ThmColor = thmColor;

                    //温度センサ個別色フラグをOFFに
                    Thm[i].ThmColorCommon = true;
                }
                else
                { 
                    //温度センサ個別色フラグをONに
                    Thm[i].ThmColorCommon = false;
                }

                //表示を更新
                Thm[i].RefreshDisp();

                //パネルが下に伸びる
                this.Size = new Size(this.Size.Width, this.Size.Height + Thm[i].Size.Height);
            }

            //パネルを下に伸ばす
            this.Size = new Size(this.Size.Width, this.Size.Height + (int)(bottomMargin * rate));
        }

        /// <summary>
        /// ロード時の動作
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void Thms_Load(object sender, EventArgs e)
        {
            //色の反映
            ThmColor = Color.FromArgb(FanduinaSettings.ThmsTitleColorInt);

            //パネルの背景色を反映
            this.BackColor = Color.FromArgb(FanduinaSettings.ThmsBackColorInt);
        }
        /// <summary>
        /// 色変更操作（温度のタイトル）
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void titleColor_Click(object sender, EventArgs e)
        {
            //色の変更
            if (colorDialogThms.ShowDialog() != DialogResult.OK)
            {
                // A cancelled dialog leaves settings and colours untouched. A new title colour is
                // saved and applied to the title labels; rows follow at the next RefreshDisp.
                return;
            }
       
            //Int32に変換して保存
            FanduinaSettings.ThmsTitleColorInt = colorDialogThms.Color.ToArgb();

            //Thmsクラス外から色へアクセス
            ThmColor = colorDialogThms.Color;
        }

        /// <summary>
        /// 色変更操作（背景色）
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void backColor_Click(object sender, EventArgs e)
        {
            //色の変更
            if (colorDialogThms.ShowDialog() != DialogResult.OK)
            {
                // Only the panel background changes. SidePanelThmParts and its labels use a
                // transparent background, so the colour shows through them.
                return;
            }

            //Int32に変換して保存
            FanduinaSettings.ThmsBackColorInt = colorDialogThms.Color.ToArgb();

            //背景色の反映
            this.BackColor = colorDialogThms.Color;
        }

        /// <summary>
        /// ポップアップメニューの呼び出し
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void labelThm_Click(object sender, EventArgs e)
        {
            // Opens the colour menu at the cursor, in this control's coordinates.
            titleMenu.Show(this, this.PointToClient(Cursor.Position));
        }
    }
}
