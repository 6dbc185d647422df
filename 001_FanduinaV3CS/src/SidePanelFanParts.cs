/*
 * Draws one fan row for a side panel, plus the duty bar inside it. A row holds a name label, a
 * tach label and a FanDutyBar, and takes new readings through FanData. Clicking the name opens a
 * menu that sets the controller and fan numbers stored in FicNum and FanNum and picks the row's
 * color. Callers set ResizeRate, FontName and FontSize, then call RefreshDisp, which scales every
 * child from fixed base sizes and passes the rate on to the bar. The bar repaints itself into a
 * bitmap whenever its duty or rate is set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace FanduinaV3CS
{
    public class SidePanelFanParts : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Controller number is kept as shown in the menu, while fanNum is kept zero-based and
        /// shown one-based in the menu and tooltip.
        /// </summary>
        private int ficNum = 0;
        private int fanNum = 0;
        private string dispFanNameText = "AAAAAA";
        private int dispFanTachVal = 19999;
        private int dispFanDutyVal = 100;
        private string dispFanFontName = "tahoma";
        private int dispFanFontSize = 9;
        /// <summary>
        /// Scale factor for RefreshDisp. It stays 0 until ResizeRate is set, and at 0 the scaled
        /// font size truncates to 0, which the Font constructor rejects.
        /// </summary>
        private double rate;
        /// <summary>
        /// fanColor colors both labels and the bar while fanColorCommon is true; otherwise
        /// fanTextColor colors the labels and fanBarColor the bar.
        /// </summary>
        private Color fanColor, fanTextColor, fanBarColor;
        private bool fanColorCommon;

        private System.ComponentModel.IContainer components;
        private Label dispFanTach;
        private Label dispFanName;
        private ContextMenuStrip fanDispMenu;
        private ToolStripMenuItem controllerNumMenu;
        private ToolStripMenuItem fanNumMenu;
        private ToolStripMenuItem colorMenu;
        private ColorDialog colorDialogFan;
        private ToolTip toolTipFicFanNum;
        private FanDutyBar dispFanDuty;

        // デフォルトサイズ記録用
        private Size dispSize = new Size(156, 16);
        /// <summary>
        /// Base layout at rate 1; RefreshDisp multiplies each of these by rate and truncates to
        /// whole pixels.
        /// </summary>
        private Size dispFanNameSize = new System.Drawing.Size(66, 16);
        private Point dispFanNameLoc = new System.Drawing.Point(0, 0);
        private Size dispFanTachSize = new System.Drawing.Size(45, 16);
        private Point dispFanTachLoc = new System.Drawing.Point(57, 0);
        private Size dispFanDutySize = new System.Drawing.Size(50, 16);
        private Point dispFanDutyLoc = new System.Drawing.Point(100, 0);


        public int FicNum
        {
            get
            {
                return ficNum;
            }
            set
            {
                ficNum = value;
                // Checks only the item whose text parses to value and unchecks the rest. Items are
                // added in Load, so before Load this loop has nothing to mark.
                foreach (var item in controllerNumMenu.DropDownItems)
                {
                    if (Convert.ToInt32(item.ToString()) == value)
                    { (item as ToolStripMenuItem).Checked = true; }
                    else
                    { (item as ToolStripMenuItem).Checked = false; }
                }
            }
        }
        public int FanNum
        {
            get
            {
                return fanNum;
            }
            set
            {
                fanNum = value;
                foreach (var item in fanNumMenu.DropDownItems)
                {
                    // Menu items read 1 to FicFanMax, so a fanNum of 0 checks the item labelled 1.
                    if (Convert.ToInt32(item.ToString()) == value + 1)
                    { (item as ToolStripMenuItem).Checked = true; }
                    else
                    { (item as ToolStripMenuItem).Checked = false; }
                }
            }
        }
        public FanDataStruct FanData
        {
            set
            {
                dispFanNameText = value.FanName;
                dispFanName.Text = value.FanName;
                dispFanTachVal = value.FanTach;
                dispFanTach.Text = Convert.ToString(value.FanTach);
                // Rounds the duty half up for the bar, e.g. 42.5 becomes 43 and 42.4 becomes 42;
                // the bar's setter repaints it at once.
                dispFanDutyVal = (int)(value.FanDuty + 0.5);
                dispFanDuty.FanDuty = dispFanDutyVal;
            }
        }
        public double ResizeRate
        {
            get
            {
                return rate;
            }
            set
            {
                rate = value;
            }
        }
        public String FontName
        {
            get
            {
               return dispFanFontName;
            }
            set
            {
                dispFanFontName = value;
            }
        }
        public int FontSize
        {
            get
            {
               return dispFanFontSize;
            }
            set
            {
                dispFanFontSize = value;
            }
        }

        public Color FanColor
        {
            get
            {
                return fanColor;
            }
            set
            {
                fanColor = value;
                // The shared color shows only while common mode is on; otherwise it is just stored
                // and appears when FanColorCommon is next set to true.
                if (fanColorCommon)
                {
                    dispFanName.ForeColor = value;
                    dispFanTach.ForeColor = value;
                    dispFanDuty.FanDutyBarColor = value;
                }
            }
        }
        public Color FanTextColor
        {
            get
            {
                return fanTextColor;
            }
            set
            {
                fanTextColor = value;
                // The text color shows only while common mode is off; in common mode it is stored
                // for when FanColorCommon is set to false.
                if (fanColorCommon == false)
                {
                    dispFanName.ForeColor = value;
                    dispFanTach.ForeColor = value;
                }
            }
        }
        public Color FanBarColor
        {
            get
            {
                return fanBarColor;
            }
            set
            {
                fanBarColor = value;
                if (fanColorCommon == false)
                {
                    dispFanDuty.FanDutyBarColor = value;
                }
            }
        }
        public bool FanColorCommon
        {
            set
            {
                fanColorCommon = value;
                // Switching modes re-applies the stored colors, so colors that were set while the
                // other mode was active appear now.
                if (value == true)
                {
                    dispFanName.ForeColor = fanColor;
                    dispFanTach.ForeColor = fanColor;
                    dispFanDuty.FanDutyBarColor = fanColor;
                }
                else
                {
                    dispFanName.ForeColor = fanTextColor;
                    dispFanTach.ForeColor = fanTextColor;
                    dispFanDuty.FanDutyBarColor = fanBarColor;
                }
            }
            get
            {
                return fanColorCommon;
            }
        }

        public SidePanelFanParts()
        {
            InitializeComponent();
            // The menus are filled in the Load handler, after InitializeComponent has created
            // them.
            this.Load += new System.EventHandler(this.SidePanelFanParts_Load);
        }

        //描画　リサイズ
        public void RefreshDisp()
        {//ディスプレイの表示
            // Each size and position is the base value times rate, truncated; e.g. at rate 1.5 the
            // row becomes 234 by 24 and the tach label moves to x 85.
            this.Size = new System.Drawing.Size((int)(dispSize.Width * rate), (int)(dispSize.Height * rate));
            dispFanName.Size = new System.Drawing.Size((int)(dispFanNameSize.Width * rate), (int)(dispFanNameSize.Height * rate));
            dispFanName.Location = new Point((int)(dispFanNameLoc.X * rate), (int)(dispFanNameLoc.Y * rate));
            // The font size is truncated after adding 0.1, so size 9 at rate 1.5 gives 13.6, which
            // becomes 13.
            dispFanName.Font = new System.Drawing.Font(dispFanFontName, (int)(dispFanFontSize * rate + 0.1));

            dispFanTach.Size = new System.Drawing.Size((int)(dispFanTachSize.Width * rate), (int)(dispFanTachSize.Height * rate));
            dispFanTach.Location = new Point((int)(dispFanTachLoc.X * rate), (int)(dispFanTachLoc.Y * rate));
            dispFanTach.Font = new System.Drawing.Font(dispFanFontName, (int)(dispFanFontSize * rate + 0.1));

            // Setting ResizeRate makes the bar resize and repaint. FontSize is only stored, and
            // the bar uses it at its next repaint.
            dispFanDuty.ResizeRate = rate;
            dispFanDuty.Location = new Point((int)(dispFanDutyLoc.X * rate), (int)(dispFanDutyLoc.Y * rate));
            dispFanDuty.FontSize = dispFanFontSize;
        }

        private void SidePanelFanParts_Load(object sender, EventArgs e)
        {
            ToolStripMenuItem FicfanChildMenu = new ToolStripMenuItem();
            // Controller items are labelled 0 to FicMax-1 and fan items 1 to FicFanMax; the click
            // handlers and the FicNum and FanNum setters parse these texts back to numbers.
            for (int i = 0; i < FanduinaSettings.FicMax; i++)
            {
                FicfanChildMenu = new ToolStripMenuItem(i.ToString());
                controllerNumMenu.DropDownItems.Add(FicfanChildMenu);
            }
            for (int i = 0; i < FanduinaSettings.FicFanMax; i++)//Ficのファン数
            {
                FicfanChildMenu = new ToolStripMenuItem((i + 1).ToString());
                fanNumMenu.DropDownItems.Add(FicfanChildMenu);
            }

        }

        private void controllerNumMenu_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            int itemInt = Convert.ToInt32(e.ClickedItem.Text);
            FicNum = itemInt;
        }

        private void fanNumMenu_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            int itemInt = Convert.ToInt32(e.ClickedItem.Text);
            // Converts the one-based menu text back to the zero-based fanNum.
            FanNum = itemInt - 1;
        }

        private void colorMenu_Click(object sender, EventArgs e)
        {
            // A cancelled dialog leaves the colors unchanged. The chosen color goes to both text
            // and bar, and it shows only while FanColorCommon is false.
            if (colorDialogFan.ShowDialog() != DialogResult.OK) return;
            FanTextColor = colorDialogFan.Color;
            FanBarColor = colorDialogFan.Color;
        }

        private void dispFanName_MouseHover(object sender, EventArgs e)
        {
            // The tooltip is rebuilt on each hover so it shows the current numbers, with the fan
            // number one-based.
            toolTipFicFanNum.SetToolTip(dispFanName, " Cont:" + ficNum.ToString() + " Fan:" + (fanNum + 1).ToString() + " ");
        }

        private void dispFanName_Click(object sender, EventArgs e)
        {
            // Cursor.Position is in screen coordinates, and PointToClient converts it so the menu
            // opens under the pointer.
            fanDispMenu.Show(this, this.PointToClient(Cursor.Position));

        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SidePanelFanParts));
            this.dispFanTach = new System.Windows.Forms.Label();
            this.dispFanName = new System.Windows.Forms.Label();
            this.fanDispMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.controllerNumMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.fanNumMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.colorMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.colorDialogFan = new System.Windows.Forms.ColorDialog();
            this.toolTipFicFanNum = new System.Windows.Forms.ToolTip(this.components);
            this.dispFanDuty = new FanDutyBar();
            this.fanDispMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // dispFanTach
            // 
            this.dispFanTach.BackColor = System.Drawing.Color.Transparent;
            this.dispFanTach.Cursor = System.Windows.Forms.Cursors.Default;
            resources.ApplyResources(this.dispFanTach, "dispFanTach");
            this.dispFanTach.Name = "dispFanTach";
            this.dispFanTach.UseMnemonic = false;
            // 
            // dispFanName
            // 
            this.dispFanName.BackColor = System.Drawing.Color.Transparent;
            this.dispFanName.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.dispFanName, "dispFanName");
            this.dispFanName.Name = "dispFanName";
            this.dispFanName.Click += new System.EventHandler(this.dispFanName_Click);
            this.dispFanName.MouseHover += new System.EventHandler(this.dispFanName_MouseHover);
            // 
            // fanDispMenu
            // 
            resources.ApplyResources(this.fanDispMenu, "fanDispMenu");
            this.fanDispMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.controllerNumMenu,
            this.fanNumMenu,
            this.colorMenu});
            this.fanDispMenu.Name = "fanDispMenu";
            this.fanDispMenu.ShowImageMargin = false;
            this.fanDispMenu.ShowItemToolTips = false;
            // 
            // controllerNumMenu
            // 
            this.controllerNumMenu.Name = "controllerNumMenu";
            resources.ApplyResources(this.controllerNumMenu, "controllerNumMenu");
            this.controllerNumMenu.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.controllerNumMenu_DropDownItemClicked);
            // 
            // fanNumMenu
            // 
            this.fanNumMenu.Name = "fanNumMenu";
            resources.ApplyResources(this.fanNumMenu, "fanNumMenu");
            this.fanNumMenu.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.fanNumMenu_DropDownItemClicked);
            // 
            // colorMenu
            // 
            this.colorMenu.Name = "colorMenu";
            resources.ApplyResources(this.colorMenu, "colorMenu");
            this.colorMenu.Click += new System.EventHandler(this.colorMenu_Click);
            // 
            // toolTipFicFanNum
            // 
            this.toolTipFicFanNum.AutoPopDelay = 5000;
            this.toolTipFicFanNum.InitialDelay = 100;
            this.toolTipFicFanNum.ReshowDelay = 100;
            this.toolTipFicFanNum.ShowAlways = true;
            // 
            // dispFanDuty
            // 
            this.dispFanDuty.FanDuty = 100;
            this.dispFanDuty.FanDutyBarColor = System.Drawing.Color.Blue;
            this.dispFanDuty.FontName = "tahoma";
            this.dispFanDuty.FontSize = 9;
            resources.ApplyResources(this.dispFanDuty, "dispFanDuty");
            this.dispFanDuty.Name = "dispFanDuty";
            this.dispFanDuty.ResizeRate = 1D;
            // 
            // SidePanelFanParts
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.Transparent;
            this.Controls.Add(this.dispFanDuty);
            this.Controls.Add(this.dispFanTach);
            this.Controls.Add(this.dispFanName);
            this.Name = "SidePanelFanParts";
            this.fanDispMenu.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }

    /// <summary>
    /// Shows a duty value as a number over a horizontal bar. The bar is painted into the label's
    /// Image, and the label's right-aligned text draws on top of it.
    /// </summary>
    public class FanDutyBar : System.Windows.Forms.UserControl
    {
        private Size originalSize = new Size(50, 16);
        /// <summary>
        /// The label joins Controls only in Load, but BarRefresh can size and paint it earlier,
        /// e.g. when the designer code sets FanDuty and ResizeRate.
        /// </summary>
        Label fanDutyNum = new Label();
        private int fanDuty = 100;
        private double resizeRate = 1.0;
        private string fontName = "tahoma";
        private int fontSize = 9;
        /// <summary>
        /// The number is always drawn in this color; only the bar takes the assignable color.
        /// </summary>
        private Color fanDutyNumColor = Color.Black;
        private Color fanDutyBarColor = Color.Blue;

        public int FanDuty
        {
            set
            {
                fanDuty = value;
                BarRefresh();
            }
            get
            {
                return fanDuty;
            }
        }
        public double ResizeRate
        {
            set
            {
                resizeRate = value;
                BarRefresh();
            }
            get
            {
                return resizeRate;
            }
        }
        public String FontName
        {
            get
            {
                return fontName;
            }
            set
            {
                fontName = value;
            }
        }
        public Int32 FontSize
        {
            get
            {
                return fontSize;
            }
            set
            {
                fontSize = value;
            }
        }
        /// <summary>
        /// The color is only stored here and appears at the next BarRefresh, which runs when
        /// FanDuty or ResizeRate is set.
        /// </summary>
        public Color FanDutyBarColor
        {
            set
            {
                fanDutyBarColor = value;
            }
            get
            {
                return fanDutyBarColor;
            }
        }

        public FanDutyBar()
        {
            Load += FanDutyBar_Load;
         }

        /// <summary>
        /// Adds and styles the number label, then paints once so the bar matches the current duty
        /// and rate.
        /// </summary>
        private void FanDutyBar_Load(object sender, EventArgs e)
        {
            this.Controls.Add(fanDutyNum);
            fanDutyNum.Size = originalSize;
            fanDutyNum.Location = new Point(0, 0);
            fanDutyNum.BackColor = Color.Transparent;
            fanDutyNum.ForeColor = fanDutyNumColor;
            fanDutyNum.TextAlign = ContentAlignment.MiddleRight;
            fanDutyNum.Font = new Font(fontName, (float)fontSize);
            BarRefresh();
        }

        private void BarRefresh()
        {
            // Any exception raised in this block is caught and discarded by the empty catch below.
            try
            {
                // The control and the label share one scaled size, e.g. 75 by 24 at rate 1.5.
                this.Size = new Size((int)(originalSize.Width * resizeRate), (int)(originalSize.Height * resizeRate));
                fanDutyNum.Size = this.Size;
                // The image is rebuilt to the new size on every refresh, so the drawing always
                // matches the control size; the one it replaces is disposed.
                Image oldImage = fanDutyNum.Image;
                fanDutyNum.Image = new Bitmap(fanDutyNum.Size.Width, fanDutyNum.Size.Height);
                if (oldImage != null) oldImage.Dispose();
                Graphics gra = Graphics.FromImage(fanDutyNum.Image);
                // The gray track spans the full width. It starts 2.5 base pixels down and is 12.5
                // base pixels tall, leaving a margin above and below; at rate 1 that is y 2 and
                // height 12.
                Rectangle defRec = new Rectangle(0, (int)(2.5 * resizeRate), (int)(originalSize.Width * resizeRate), (int)((originalSize.Height - 3.5) * resizeRate));
                SolidBrush defBrush = new SolidBrush(Color.LightGray);
                gra.FillRectangle(defBrush, defRec);

                // The filled width is the duty's percentage of the full width: duty 60 at rate 1
                // gives (int)(0.6 * 50) = 30 pixels.
                Rectangle dutyRec = new Rectangle(0, (int)(2.5 * resizeRate), (int)(fanDuty / 100.0 * originalSize.Width * resizeRate), (int)((originalSize.Height - 3.5) * resizeRate));
                // The gradient runs vertically over the whole image, from white at the top to the
                // bar color at the bottom.
                LinearGradientBrush dutBrush = new LinearGradientBrush(gra.VisibleClipBounds, Color.White, fanDutyBarColor, LinearGradientMode.Vertical);
                gra.FillRectangle(dutBrush, dutyRec);

                gra.Dispose();
                dutBrush.Dispose();
                defBrush.Dispose();
                fanDutyNum.Text = FanDuty.ToString();
                Font oldFont = fanDutyNum.Font;
                fanDutyNum.Font = new Font(fontName, (float)(fontSize * resizeRate));
                // The replaced font is disposed unless it is the shared Control.DefaultFont.
                if (oldFont != Control.DefaultFont) oldFont.Dispose();
                fanDutyNum.ForeColor = fanDutyNumColor;
            }
            catch
            {

            }

        }

    }
}
