/*
 * Edits the side panel settings held in FanduinaSettings. On Load the current values are copied
 * into the controls; Apply writes every control back to the settings and raises ApplyClicked; OK
 * runs Apply and then closes, while Cancel closes without writing anything. Ratios are stored as
 * fractions but shown as whole percentages. Colours are kept as the BackColor of small label
 * swatches, each edited through one shared ColorDialog. The font list holds only the current font
 * until the combo box is first clicked.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Text;

namespace FanduinaV3CS
{
    public partial class SidePanelConfigDialog : Form
    {
        /// <summary>
        /// Converts between the stored fraction and the percent control, so 1.25 reads as 125 and
        /// back. The setter truncates through (int), so 1.257 becomes 125. The control's range of
        /// 70 to 500 means a value outside 0.7 to 5.0 makes NumericUpDown throw.
        /// </summary>
        public double ResizeRate
        {
            get { return Convert.ToDouble(this.resizeRate.Value / 100); }
            set { resizeRate.Value = Convert.ToDecimal((int)(value * 100)); }
        }

        public SidePanelConfigDialog()
        {
            //
            // Windows フォーム デザイナ サポートに必要です。
            //

            InitializeComponent();

            // Settings are read when the form loads, not in the constructor, so the controls show
            // the values current at display time.
            Load += SidePanelConfigDialog_Load;
        }

        private void SidePanelConfigDialog_Load(object sender, System.EventArgs e)
        {
            //インスツールフォントリストの作成
            fontBoxInit();

            //現在の設定を表示
            fanCount.Value = Convert.ToDecimal(FanduinaSettings.FansFanCount);
            thmCount.Value = Convert.ToDecimal(FanduinaSettings.ThmsThmCount);
            alwaysOnTop.Checked = FanduinaSettings.SidePanelAlwaysOnTop;
            startMinimized.Checked = FanduinaSettings.SidePanelStartMinimize;
            snapToEdge.Checked = FanduinaSettings.SidePanelSnapToEdge;
            mouseOverInvisible.Checked = FanduinaSettings.SidePanelMouseOverInvisible;
            mouseOverInvisibleTimer.Value = Convert.ToDecimal(FanduinaSettings.SidePanelMouseOverInvisibleTimer);
            // With the DropDownList style, setting Text selects an existing item. fontBoxInit has
            // already added the current font name as that item.
            fontBox.Text = FanduinaSettings.SidePanelFontName.ToString();
            fontSize.Value = Convert.ToDecimal(FanduinaSettings.SidePanelFontSize);

            // Fractions are scaled to percent and truncated, so 0.855 becomes 85. Opacity then has
            // to fit between the designer minimum of 10 and the NumericUpDown default maximum of
            // 100.
            resizeRate.Value = Convert.ToDecimal((int)(FanduinaSettings.SidePanelResizeRate * 100));
            opacity.Value = Convert.ToDecimal((int)(FanduinaSettings.SidePanelOpacity * 100));

            fanColorSameAsTitle.Checked = FanduinaSettings.FansSameAsTitleColor;
            fanColorSameAsThm.Checked = FanduinaSettings.FansSameAsThmColor;
            // Individual is selected when neither sharing flag is set. This way the three radio
            // buttons reflect the stored pair of flags.
            fanColorIndividual.Checked = !(FanduinaSettings.FansSameAsTitleColor | FanduinaSettings.FansSameAsThmColor);
            // Colours are stored as ARGB integers, so FromArgb also brings back the alpha channel.
            fanTitleColor.BackColor = Color.FromArgb(FanduinaSettings.FansTitleColorInt);
            fanBackColor.BackColor = Color.FromArgb(FanduinaSettings.FansBackColorInt);
            thmColorSameAsTitle.Checked = FanduinaSettings.ThmsSameAsTitleColor;
            thmColorIndividual.Checked = !FanduinaSettings.ThmsSameAsTitleColor;
            thmTitleColor.BackColor = Color.FromArgb(FanduinaSettings.ThmsTitleColorInt);
            thmBackColor.BackColor = Color.FromArgb(FanduinaSettings.ThmsBackColorInt);
        }

        //インスツールフォントリストの作成 ここから
        private void fontBoxInit()
        {
            //コンボボックスのイベントハンドラを付ける場合、初期値を入れる前に「fontBox.Items.Clear();」を
            fontBox.Items.Clear();

            //ドロップダウンリストにして編集を不可にしてしまう。
            fontBox.DropDownStyle = ComboBoxStyle.DropDownList;

            //ドロップダウンリストに表示する項目を、自分で描画するように設定する。
            fontBox.DrawMode = DrawMode.OwnerDrawFixed;

            //現在の設定フォントを加える
            fontBox.Items.Add(FanduinaSettings.SidePanelFontName);
            // Only this one entry is seeded. fontBox_Click treats a count of one or less as "full
            // list not built yet".
            fontBox.Text = FanduinaSettings.SidePanelFontName;

            //この場ではコンボボックス作成時にはリストを作らない（重いので）・・・fontBox_Clickで作る
        }

        private void fontBox_Click(object sender, EventArgs e)
        {
            // The list is built at most once for each dialog instance, when it is first clicked.
            if (fontBox.Items.Count <= 1) //インスツールフォントリストがクリアされているかどうか．
            {
                //インスツールフォントリストの作成
                InstalledFontCollection installed = new InstalledFontCollection();

                // Families without a Regular style are skipped, and so are duplicates, which
                // includes the seeded current font.
                foreach (FontFamily font in installed.Families)
                {
                    //フォントスタイル(通常:Regular, 太字:Bold, 斜体:Italic,下線付き:Underline,中央線付き:Strikeout)が通常の場合リストに加える
                    if (font.IsStyleAvailable(FontStyle.Regular) && !fontBox.Items.Contains(font.Name))
                    {
                        fontBox.Items.Add(font.Name);
                    }
                }
                // InstalledFontCollection holds native font resources, so it is disposed once the
                // names have been copied.
                installed.Dispose();
            }
        }

        /// <summary>
        /// Each item is drawn in its own typeface at the combo box's font size.
        /// </summary>
        private void fontBox_DrawItem(object sender, DrawItemEventArgs e)
        {
            e.DrawBackground();

            ComboBox combo = (ComboBox)sender;
            // Index is -1 when no item is being drawn, such as the closed edit area, so the
            // current Text is drawn instead.
            string fontName = e.Index > -1 ? combo.Items[e.Index].ToString() : combo.Text;
            Font f = new Font(fontName, combo.Font.Size);
            Brush b = new SolidBrush(e.ForeColor);

            //Y座標をドロップダウンのアイテムの高さ / 2に合わせる
            float y = (e.Bounds.Height - e.Graphics.MeasureString(fontName, f).Height) / 2;

            // The text is centred vertically: a 20-pixel row with text measuring 14 pixels gives y
            // = 3.
            e.Graphics.DrawString(fontName, f, b, e.Bounds.X, e.Bounds.Y + y);
            //GDIオブジェクトとGDI+オブジェクトを解放する
            f.Dispose();
            // A font and a brush are created for every item drawn, so both are released each time.
            b.Dispose();

            e.DrawFocusRectangle();
        }
        //←ここまで

        // キャンセルボタンが押されたとき
        private void cancel_Click(object sender, EventArgs e)
        {
            //自分自身を閉じる
            Close();
        }

        //applyイベント ここから
        public event EventHandler<EventArgs> ApplyClicked;

        // アプライボタンが押されたとき
        private void apply_Click(object sender, EventArgs e)
        {
            //作られている各パーツの数を変更
            FanduinaSettings.FansFanCount = Convert.ToInt32(fanCount.Value);
            // Counts come from controls limited to 1–16 sensors and 1–24 fans, so the settings
            // stay inside those ranges.
            FanduinaSettings.ThmsThmCount = Convert.ToInt32(thmCount.Value);

            //各オプションを設定に保存
            FanduinaSettings.SidePanelAlwaysOnTop = alwaysOnTop.Checked;
            FanduinaSettings.SidePanelStartMinimize = startMinimized.Checked;
            FanduinaSettings.SidePanelSnapToEdge = snapToEdge.Checked;
            FanduinaSettings.SidePanelMouseOverInvisible = mouseOverInvisible.Checked;
            // Seconds with one decimal place, for example the default of 0.5.
            FanduinaSettings.SidePanelMouseOverInvisibleTimer = Convert.ToDouble(mouseOverInvisibleTimer.Value);
            FanduinaSettings.SidePanelFontName = fontBox.Text.ToString();
            FanduinaSettings.SidePanelFontSize = Convert.ToInt32(fontSize.Value);

            // Percent goes back to a fraction: 125 becomes 1.25.
            FanduinaSettings.SidePanelResizeRate = Convert.ToDouble(resizeRate.Value) / 100;
            FanduinaSettings.SidePanelOpacity = Convert.ToDouble(opacity.Value) / 100;

            FanduinaSettings.FansSameAsTitleColor = fanColorSameAsTitle.Checked;
            // The swatch colour is saved as ARGB so that Load can restore it exactly.
            FanduinaSettings.FansTitleColorInt = fanTitleColor.BackColor.ToArgb();
            FanduinaSettings.FansBackColorInt = fanBackColor.BackColor.ToArgb();
            // Only the two sharing flags are saved. The Individual choice is implied when both are
            // false.
            FanduinaSettings.FansSameAsThmColor = fanColorSameAsThm.Checked;

            FanduinaSettings.ThmsSameAsTitleColor = thmColorSameAsTitle.Checked;
            FanduinaSettings.ThmsTitleColorInt = thmTitleColor.BackColor.ToArgb();
            FanduinaSettings.ThmsBackColorInt = thmBackColor.BackColor.ToArgb();

            // イベントを投げる処理
            ApplyClicked(this, e);

            // The notice appears after the event on every Apply or OK while mouse-over hiding is
            // checked.
            if (mouseOverInvisible.Checked) MessageBox.Show(
                Properties.Resources.MsgMouseOverSet + "\r\n" + Properties.Resources.MsgMouseOverSet2,
                Properties.Resources.InformationMessage,
                MessageBoxButtons.OK,
                MessageBoxIcon.Asterisk);
        }
        //applyイベント ここまで

        //OKボタンが押されたとき
        private void ok_Click(object sender, EventArgs e)
        {
            //各オプションを設定に保存  ここから
            apply_Click(sender, e);
            //各オプションを設定に保存  ここまで
            Close();
        }

        /// <summary>
        /// Cancelling the colour dialog leaves the swatch unchanged. The dialog instance is shared,
        /// so it opens on the colour picked most recently in any swatch.
        /// </summary>
        private void fanTitleColor_Click(object sender, EventArgs e)
        {
            if (colorDialog1.ShowDialog() == DialogResult.OK)
            {
                fanTitleColor.BackColor = colorDialog1.Color;
            }
        }

        /// <summary>
        /// Same pattern as above, for the sensor title swatch.
        /// </summary>
        private void thmTitleColor_Click(object sender, EventArgs e)
        {
            if (colorDialog1.ShowDialog() == DialogResult.OK)
            {
                thmTitleColor.BackColor = colorDialog1.Color;
            }
        }

        /// <summary>
        /// Same pattern as above, for the fan background swatch.
        /// </summary>
        private void fanBackColor_Click(object sender, EventArgs e)
        {
            if (colorDialog1.ShowDialog() == DialogResult.OK)
            {
                fanBackColor.BackColor = colorDialog1.Color;
            }
        }

        /// <summary>
        /// Same pattern as above, for the sensor background swatch.
        /// </summary>
        private void thmBackColor_Click(object sender, EventArgs e)
        {
            if (colorDialog1.ShowDialog() == DialogResult.OK)
            {
                thmBackColor.BackColor = colorDialog1.Color;
            }
        }
    }
}
