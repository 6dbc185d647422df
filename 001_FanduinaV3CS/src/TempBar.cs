/*
 * Draws a horizontal gauge into a bitmap shown by a child PictureBox. Thm is the fill as a percent
 * of the width, and ResizeRate is the scale; setting either one redraws at once. BarColor only
 * stores its value, and the colour appears at the next redraw. The PictureBox is added and first
 * drawn on Load.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace FanduinaV3CS
{
    /// <summary>
    /// 温度バーの処理
    /// </summary>
    public class TempBar:UserControl
    {
        /// <summary>
        /// バーを表示するためのPictureBox
        /// </summary>
        private PictureBox thmPict = new PictureBox();

        //温度
        private int thm = 100;
        //フォント
        private string fontName = "tahoma";
        private int fontSize = 9;
        /// <summary>
        /// resizeRate starts at 0. A redraw before it is set makes a 0×0 Bitmap, whose constructor
        /// throws, and the catch leaves nothing drawn.
        /// </summary>
        private double resizeRate;
        //色
        private Color thmBarColor = Color.Red;
        //サイズ
        private Size originalSize = new Size(50, 16);        

        /// <summary>
        /// 温度の値
        /// </summary>
        public int Thm
        {
            get { return thm; }
            set { 
                thm = value;
                // Every assignment redraws at once, even before Load has added the PictureBox.
                BarRefresh();
            }
        }
        /// <summary>
        /// リサイズ倍率
        /// </summary>
        public double ResizeRate
        {
            get { return resizeRate; }
            set
            {
                resizeRate = value;
                BarRefresh();
            }
        }
        /// <summary>
        /// フォント名
        /// </summary>
        public string FontName
        {
            get { return fontName; }
            set {fontName = value; }
        }
        /// <summary>
        /// フォントサイズ
        /// </summary>
        public int FontSize
        {
            get { return fontSize; }
            set { fontSize = value; }
        }
        /// <summary>
        /// 色
        /// </summary>
        public Color BarColor
        {
            get { return thmBarColor; }
            // No redraw here; the colour appears at the next Thm or ResizeRate change.
            set { thmBarColor = value; }
        }

        public TempBar()
        {
            Load += new System.EventHandler(this.TempBar_Load);
        }
        /// <summary>
        /// ロードのときの処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TempBar_Load(object sender, EventArgs e)
        {
            // The PictureBox is added and given the base size; BarRefresh then sizes it to the
            // current scale.
            this.Controls.Add(thmPict);
            thmPict.Location = new Point(0, 0);
            thmPict.Size = originalSize;
            thmPict.BackColor = Color.Transparent;

            BarRefresh();
        }

        /// <summary>
        /// 温度バーの更新
        /// </summary>
        private void BarRefresh()
        {
            try
            {
                //リサイズ率を適用
                this.Size = new Size((int)(originalSize.Width * resizeRate), (int)(originalSize.Height * resizeRate));
                thmPict.Size = this.Size;
                
                Image oldImage = thmPict.Image;
                thmPict.Image = new Bitmap(thmPict.Size.Width, thmPict.Size.Height);
                // The old bitmap is disposed only after the new one is in place, so the PictureBox
                // never holds a disposed image.
                if (oldImage != null) oldImage.Dispose();

                //描画
                Graphics g = Graphics.FromImage(thmPict.Image);

                //下地
                Rectangle backRect = new Rectangle(0, (int)(2.5 * resizeRate), (int)(originalSize.Width * resizeRate), (int)((originalSize.Height - 3.5) * resizeRate));
                // The grey track runs the full width and is inset from top and bottom. At rate 1
                // it starts at y 2 and is 12 high, because 2.5 and 12.5 are truncated.
                SolidBrush backBrush = new SolidBrush(Color.LightGray);
                g.FillRectangle(backBrush, backRect);

                //バー
                Rectangle barRect = new Rectangle(0, (int)(2.5*resizeRate), (int)(thm * originalSize.Width * resizeRate / 100d), (int)((originalSize.Height - 3.5) * resizeRate));
                // The fill width is thm percent of the scaled width, truncated: thm 50 at rate 1.5
                // gives 50 × 50 × 1.5 / 100 = 37. The gradient spans the whole bitmap, from white
                // at the top to BarColor at the bottom.
                LinearGradientBrush barBrush = new LinearGradientBrush(g.VisibleClipBounds, Color.White, thmBarColor, LinearGradientMode.Vertical);
                g.FillRectangle(barBrush, barRect);

                //後始末
                g.Dispose();
                barBrush.Dispose();
                backBrush.Dispose();
            }
            catch
            {
                //描画できないときは何もしない
            }
        }

        
    }
}
