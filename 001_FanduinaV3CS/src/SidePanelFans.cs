/*
 * Builds the fans section of a side panel: a header of three caption labels with one
 * SidePanelFanParts row per fan stacked beneath it. Create adds the rows at base size and must run
 * before RefreshDisp. RefreshDisp rescales the captions, then for each row passes down the font,
 * rate and color mode, refreshes the row and grows the panel to fit. Title and background colors
 * are read from FanduinaSettings on Load and written back when changed through the header's menu.
 * A borderless black form, SidePanelAlias, is also declared here.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace FanduinaV3CS
{
    public class SidePanelFans : System.Windows.Forms.UserControl
    {
        private string fanFontName = "tahoma";
        private int fanFontSize = 9;
        public string FontName
        {
            get
            {
                return fanFontName;
            }
            set
            {
                fanFontName = value;
            }
        }
        public int FontSize
        {
            get
            {
                return fanFontSize;
            }
            set
            {
                fanFontSize = value;
            }
        }
        private double rate;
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
        private Color fanColor;
        public Color FanColor
        {
            set
            {
                fanColor = value;
                labelFan.ForeColor = value;
                labelRpm.ForeColor = value;
                labelDuty.ForeColor = value;
            }
            get
            {
                return fanColor;
            }
        }
        bool fanColorSameAsTitle = false;
        public bool FanColorSameAsTitle
        {
            set
            {
               fanColorSameAsTitle = value;
            }
            get
            {
                return fanColorSameAsTitle;
            }
        }
        bool fanColorSameAsThm = false ;
        public bool FanColorSameAsThm
        {
            set
            {
                fanColorSameAsThm = value;
            }
            get
            {
                return fanColorSameAsThm;
            }
        }

        private System.ComponentModel.IContainer components;
        internal Label labelDuty;
        internal Label labelRpm;
        internal Label labelFan;
        private ContextMenuStrip titleMenu;
        private ToolStripMenuItem titleColor;
        private ToolStripMenuItem backColor;
        private ColorDialog colorDialogFans;

        /// <summary>
        /// Room for 24 rows; Create fills indexes 0 to fanNum-1, so fanNum must not exceed 24.
        /// </summary>
        public SidePanelFanParts[] Fan = new SidePanelFanParts[24];

        /// <summary>
        /// Count of filled entries in Fan; RefreshDisp loops over exactly this many.
        /// </summary>
        public int FanMax;

        private Size originalPanelSize = new Size(156, 16);
        private Size labelFanSize = new Size(50, 16);
        private Point labelFanLoc = new System.Drawing.Point(0, 0);
        private string labelFanFontName = "tahoma";
        private int labelFanFontSize = 9;//いじんない！
        private Size labelRpmSize = new Size(29, 15);
        private Point labelRpmLoc = new System.Drawing.Point(74, 1);
        private string labelRpmFontName = "tahoma";
        private int labelRpmFontSize = 8;
        private Size labelDutySize = new Size(21, 15);
        private Point labelDutyLoc = new System.Drawing.Point(134, 1);
        private string labelDutyFontName = "tahoma";
        private int labelDutyFontSize = 8;
        /// <summary>
        /// Extra height below the last row, in base pixels; RefreshDisp scales it by rate.
        /// </summary>
        int bottomMargin = 8;

        public SidePanelFans()
        {
            InitializeComponent();
            this.Load += new System.EventHandler(Fans_Load);
        }

        public void Create(int fanNum)
        {
            FanMax = fanNum;
            this.Size = originalPanelSize;
            //ファンをパネル上に作成する。
            for (int i = 0; i < fanNum; i++)
            {
                Fan[i] = new SidePanelFanParts();
                this.Controls.Add(Fan[i]);
                // Each row goes directly under the panel's current bottom, and the panel then
                // grows by that row's height, so rows stack in index order.
                Fan[i].Location = new Point(0, this.Size.Height);
                // Rows start at rate 1; their real layout comes from the next RefreshDisp.
                Fan[i].ResizeRate = 1;
                this.Size = new Size(this.Size.Width, this.Size.Height + Fan[i].Size.Height);
            }
            this.Size = new Size(this.Size.Width, this.Size.Height + bottomMargin);

        }
        public void RefreshDisp()
        {
            labelFan.Size = new Size((int)(labelFanSize.Width*rate),(int)(labelFanSize.Height*rate));
            labelFan.Location = new Point((int)(labelFanLoc.X * rate), (int)(labelFanLoc.Y * rate));
            // Caption fonts scale by rate and by FontSize relative to 9: with FontSize 12 at rate
            // 1, this caption is 12 point and the two base-8 captions are about 10.7.
            labelFan.Font = new System.Drawing.Font(labelFanFontName, (float)(labelFanFontSize * rate * fanFontSize / 9.0D), System.Drawing.FontStyle.Bold);

            labelRpm.Size = new Size((int)(labelRpmSize.Width * rate), (int)(labelRpmSize.Height * rate));
            labelRpm.Location = new Point((int)(labelRpmLoc.X *rate),(int)(labelRpmLoc.Y * rate));
            labelRpm.Font = new System.Drawing.Font(labelRpmFontName, (float)(labelRpmFontSize * rate * fanFontSize / 9.0D));

            labelDuty.Size = new Size((int)(labelDutySize.Width * rate), (int)(labelDutySize.Height * rate));
            labelDuty.Location = new Point((int)(labelDutyLoc.X * rate), (int)(labelDutyLoc.Y * rate));
            labelDuty.Font = new System.Drawing.Font(labelDutyFontName, (float)(labelDutyFontSize * rate * fanFontSize / 9.0D));


            // The height restarts from the header height, so repeated calls lay out the rows again
            // instead of adding to the old height. Three rows at rate 1 give 16 + 3 * 16 + 8 = 72.
            this.Size = new Size((int)(originalPanelSize.Width * rate), (int)(originalPanelSize.Height * rate));
            for (int i = 0; i < FanMax; i++)
            {
                Fan[i].FontName = fanFontName;
                Fan[i].FontSize = fanFontSize;
                Fan[i].ResizeRate = rate;
                Fan[i].Location = new Point(0, this.Size.Height);
                // With either flag set, the row shows this panel's FanColor on its labels and bar;
                // otherwise it uses its own text and bar colors.
                if (fanColorSameAsTitle)
                {
                    Fan[i].FanColor = fanColor;
                    Fan[i].FanColorCommon = true;
                }
                else if(fanColorSameAsThm)
                {
                    Fan[i].FanColor = fanColor;
                    Fan[i].FanColorCommon = true;
                }
                else
                {
                    Fan[i].FanColorCommon = false;
                }
                // The row must refresh before its height is read, because its size is only scaled
                // in its own RefreshDisp.
                Fan[i].RefreshDisp();
                this.Size = new Size(this.Size.Width, this.Size.Height + Fan[i].Size.Height);
            }

            this.Size = new Size(this.Size.Width, this.Size.Height + (int)(bottomMargin * rate));
        }

        private void Fans_Load(object sender, EventArgs e)
        {
            // Colors are stored in the settings as ARGB integers and converted back here.
            FanColor = Color.FromArgb(FanduinaSettings.FansTitleColorInt);
            this.BackColor = Color.FromArgb(FanduinaSettings.FansBackColorInt);
        }

        private void titleColor_Click(object sender, EventArgs e)
        {
            if (colorDialogFans.ShowDialog() != DialogResult.OK) return;
            // The choice is saved to the settings first, then applied to the header labels. Rows
            // take it only at the next RefreshDisp, and only when a color flag is set.
            FanduinaSettings.FansTitleColorInt = colorDialogFans.Color.ToArgb();
            FanColor = colorDialogFans.Color;
        }
        private void backColor_Click(object sender, EventArgs e)
        {
            if (colorDialogFans.ShowDialog() != DialogResult.OK) return;
            // The background choice is saved as ARGB, then applied to this panel, which the
            // transparent rows show through.
            FanduinaSettings.FansBackColorInt = colorDialogFans.Color.ToArgb();
            this.BackColor = colorDialogFans.Color;
        }

        private void labelFan_Click(object sender, EventArgs e)
        {
            titleMenu.Show(this, this.PointToClient(Cursor.Position));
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SidePanelFans));
            this.labelDuty = new System.Windows.Forms.Label();
            this.labelRpm = new System.Windows.Forms.Label();
            this.labelFan = new System.Windows.Forms.Label();
            this.titleMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.titleColor = new System.Windows.Forms.ToolStripMenuItem();
            this.backColor = new System.Windows.Forms.ToolStripMenuItem();
            this.colorDialogFans = new System.Windows.Forms.ColorDialog();
            this.titleMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelDuty
            // 
            resources.ApplyResources(this.labelDuty, "labelDuty");
            this.labelDuty.BackColor = System.Drawing.Color.Transparent;
            this.labelDuty.Name = "labelDuty";
            // 
            // labelRpm
            // 
            resources.ApplyResources(this.labelRpm, "labelRpm");
            this.labelRpm.BackColor = System.Drawing.Color.Transparent;
            this.labelRpm.Name = "labelRpm";
            // 
            // labelFan
            // 
            resources.ApplyResources(this.labelFan, "labelFan");
            this.labelFan.BackColor = System.Drawing.Color.Transparent;
            this.labelFan.Cursor = System.Windows.Forms.Cursors.Hand;
            this.labelFan.Name = "labelFan";
            this.labelFan.Click += new System.EventHandler(this.labelFan_Click);
            // 
            // titleMenu
            // 
            this.titleMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.titleColor,
            this.backColor});
            this.titleMenu.Name = "titleMenu";
            this.titleMenu.ShowImageMargin = false;
            resources.ApplyResources(this.titleMenu, "titleMenu");
            // 
            // titleColor
            // 
            this.titleColor.Name = "titleColor";
            resources.ApplyResources(this.titleColor, "titleColor");
            this.titleColor.Click += new System.EventHandler(this.titleColor_Click);
            // 
            // backColor
            // 
            this.backColor.Name = "backColor";
            resources.ApplyResources(this.backColor, "backColor");
            this.backColor.Click += new System.EventHandler(this.backColor_Click);
            // 
            // SidePanelFans
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.White;
            this.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.Controls.Add(this.labelDuty);
            this.Controls.Add(this.labelRpm);
            this.Controls.Add(this.labelFan);
            this.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.Name = "SidePanelFans";
            this.titleMenu.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }

    /// <summary>
    /// A borderless black form, 180 by 600, with no control box or sizing grip, placed by its
    /// caller because its start position is manual.
    /// </summary>
    public class SidePanelAlias : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        public SidePanelAlias()
        {
            InitializeComponent();
            this.Load += new System.EventHandler(SidePanelAlias_Load);
        }

        private void SidePanelAlias_Load(object sender, EventArgs e)
        {
        }

        private void SidePanelAlias_SizeChanged(object sender, EventArgs e)
        {
           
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
            this.SuspendLayout();
            // 
            // SidePanelAlias
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.BackColor = System.Drawing.Color.Black;
            this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.ClientSize = new System.Drawing.Size(180, 600);
            this.ControlBox = false;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SidePanelAlias";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "SidePanelAlias";
            this.SizeChanged += new System.EventHandler(this.SidePanelAlias_SizeChanged);
            this.ResumeLayout(false);
        }
     }
    }
