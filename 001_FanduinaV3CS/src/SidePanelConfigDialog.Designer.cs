namespace FanduinaV3CS
{
    partial class SidePanelConfigDialog
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SidePanelConfigDialog));
            this.alwaysOnTop = new System.Windows.Forms.CheckBox();
            this.startMinimized = new System.Windows.Forms.CheckBox();
            this.snapToEdge = new System.Windows.Forms.CheckBox();
            this.mouseOverInvisible = new System.Windows.Forms.CheckBox();
            this.label_VisibleAfter = new System.Windows.Forms.Label();
            this.label_sec = new System.Windows.Forms.Label();
            this.label_Opacity = new System.Windows.Forms.Label();
            this.label_ResizeRate = new System.Windows.Forms.Label();
            this.label_percent = new System.Windows.Forms.Label();
            this.label_percent2 = new System.Windows.Forms.Label();
            this.fontBox = new System.Windows.Forms.ComboBox();
            this.label_Font = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label_FontSize = new System.Windows.Forms.Label();
            this.label_pt = new System.Windows.Forms.Label();
            this.cancel = new System.Windows.Forms.Button();
            this.apply = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.thmCount = new System.Windows.Forms.NumericUpDown();
            this.fanCount = new System.Windows.Forms.NumericUpDown();
            this.fontSize = new System.Windows.Forms.NumericUpDown();
            this.mouseOverInvisibleTimer = new System.Windows.Forms.NumericUpDown();
            this.opacity = new System.Windows.Forms.NumericUpDown();
            this.resizeRate = new System.Windows.Forms.NumericUpDown();
            this.ok = new System.Windows.Forms.Button();
            this.fanColoBox = new System.Windows.Forms.GroupBox();
            this.fanBackColor = new System.Windows.Forms.Label();
            this.fanTitleColor = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.fanColorIndividual = new System.Windows.Forms.RadioButton();
            this.fanColorSameAsThm = new System.Windows.Forms.RadioButton();
            this.fanColorSameAsTitle = new System.Windows.Forms.RadioButton();
            this.thmColor = new System.Windows.Forms.GroupBox();
            this.thmBackColor = new System.Windows.Forms.Label();
            this.thmTitleColor = new System.Windows.Forms.Label();
            this.thmColorIndividual = new System.Windows.Forms.RadioButton();
            this.thmColorSameAsTitle = new System.Windows.Forms.RadioButton();
            this.label_Back2 = new System.Windows.Forms.Label();
            this.label_Title2 = new System.Windows.Forms.Label();
            this.fonts = new System.Windows.Forms.GroupBox();
            this.panel = new System.Windows.Forms.GroupBox();
            this.colorDialog1 = new System.Windows.Forms.ColorDialog();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.thmCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.fanCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.fontSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.mouseOverInvisibleTimer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.opacity)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.resizeRate)).BeginInit();
            this.fanColoBox.SuspendLayout();
            this.thmColor.SuspendLayout();
            this.fonts.SuspendLayout();
            this.panel.SuspendLayout();
            this.SuspendLayout();
            // 
            // alwaysOnTop
            // 
            resources.ApplyResources(this.alwaysOnTop, "alwaysOnTop");
            this.alwaysOnTop.Name = "alwaysOnTop";
            this.alwaysOnTop.UseVisualStyleBackColor = true;
            // 
            // startMinimized
            // 
            resources.ApplyResources(this.startMinimized, "startMinimized");
            this.startMinimized.Name = "startMinimized";
            this.startMinimized.UseVisualStyleBackColor = true;
            // 
            // snapToEdge
            // 
            resources.ApplyResources(this.snapToEdge, "snapToEdge");
            this.snapToEdge.Name = "snapToEdge";
            this.snapToEdge.UseVisualStyleBackColor = true;
            // 
            // mouseOverInvisible
            // 
            resources.ApplyResources(this.mouseOverInvisible, "mouseOverInvisible");
            this.mouseOverInvisible.Name = "mouseOverInvisible";
            this.mouseOverInvisible.UseVisualStyleBackColor = true;
            // 
            // label_VisibleAfter
            // 
            resources.ApplyResources(this.label_VisibleAfter, "label_VisibleAfter");
            this.label_VisibleAfter.Name = "label_VisibleAfter";
            // 
            // label_sec
            // 
            resources.ApplyResources(this.label_sec, "label_sec");
            this.label_sec.Name = "label_sec";
            // 
            // label_Opacity
            // 
            resources.ApplyResources(this.label_Opacity, "label_Opacity");
            this.label_Opacity.Name = "label_Opacity";
            // 
            // label_ResizeRate
            // 
            resources.ApplyResources(this.label_ResizeRate, "label_ResizeRate");
            this.label_ResizeRate.Name = "label_ResizeRate";
            // 
            // label_percent
            // 
            resources.ApplyResources(this.label_percent, "label_percent");
            this.label_percent.Name = "label_percent";
            // 
            // label_percent2
            // 
            resources.ApplyResources(this.label_percent2, "label_percent2");
            this.label_percent2.Name = "label_percent2";
            // 
            // fontBox
            // 
            resources.ApplyResources(this.fontBox, "fontBox");
            this.fontBox.FormattingEnabled = true;
            this.fontBox.Name = "fontBox";
            this.fontBox.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.fontBox_DrawItem);
            this.fontBox.Click += new System.EventHandler(this.fontBox_Click);
            // 
            // label_Font
            // 
            resources.ApplyResources(this.label_Font, "label_Font");
            this.label_Font.Name = "label_Font";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label_FontSize
            // 
            resources.ApplyResources(this.label_FontSize, "label_FontSize");
            this.label_FontSize.Name = "label_FontSize";
            // 
            // label_pt
            // 
            resources.ApplyResources(this.label_pt, "label_pt");
            this.label_pt.Name = "label_pt";
            // 
            // cancel
            // 
            resources.ApplyResources(this.cancel, "cancel");
            this.cancel.Name = "cancel";
            this.cancel.UseVisualStyleBackColor = true;
            this.cancel.Click += new System.EventHandler(this.cancel_Click);
            // 
            // apply
            // 
            resources.ApplyResources(this.apply, "apply");
            this.apply.Name = "apply";
            this.apply.UseVisualStyleBackColor = true;
            this.apply.Click += new System.EventHandler(this.apply_Click);
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.thmCount);
            this.groupBox1.Controls.Add(this.fanCount);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // thmCount
            // 
            resources.ApplyResources(this.thmCount, "thmCount");
            this.thmCount.Maximum = new decimal(new int[] { 16, 0, 0, 0 });
            this.thmCount.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.thmCount.Name = "thmCount";
            this.thmCount.Value = new decimal(new int[] { 4, 0, 0, 0 });
            // 
            // fanCount
            // 
            resources.ApplyResources(this.fanCount, "fanCount");
            this.fanCount.Maximum = new decimal(new int[] { 24, 0, 0, 0 });
            this.fanCount.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.fanCount.Name = "fanCount";
            this.fanCount.Value = new decimal(new int[] { 6, 0, 0, 0 });
            // 
            // fontSize
            // 
            resources.ApplyResources(this.fontSize, "fontSize");
            this.fontSize.Maximum = new decimal(new int[] { 14, 0, 0, 0 });
            this.fontSize.Minimum = new decimal(new int[] { 6, 0, 0, 0 });
            this.fontSize.Name = "fontSize";
            this.fontSize.Value = new decimal(new int[] { 9, 0, 0, 0 });
            // 
            // mouseOverInvisibleTimer
            // 
            resources.ApplyResources(this.mouseOverInvisibleTimer, "mouseOverInvisibleTimer");
            this.mouseOverInvisibleTimer.DecimalPlaces = 1;
            this.mouseOverInvisibleTimer.Increment = new decimal(new int[] { 1, 0, 0, 65536 });
            this.mouseOverInvisibleTimer.Name = "mouseOverInvisibleTimer";
            this.mouseOverInvisibleTimer.Value = new decimal(new int[] { 5, 0, 0, 65536 });
            // 
            // opacity
            // 
            resources.ApplyResources(this.opacity, "opacity");
            this.opacity.Increment = new decimal(new int[] { 5, 0, 0, 0 });
            this.opacity.Minimum = new decimal(new int[] { 10, 0, 0, 0 });
            this.opacity.Name = "opacity";
            this.opacity.Value = new decimal(new int[] { 100, 0, 0, 0 });
            // 
            // resizeRate
            // 
            resources.ApplyResources(this.resizeRate, "resizeRate");
            this.resizeRate.Maximum = new decimal(new int[] { 500, 0, 0, 0 });
            this.resizeRate.Minimum = new decimal(new int[] { 70, 0, 0, 0 });
            this.resizeRate.Name = "resizeRate";
            this.resizeRate.Value = new decimal(new int[] { 100, 0, 0, 0 });
            // 
            // ok
            // 
            resources.ApplyResources(this.ok, "ok");
            this.ok.Name = "ok";
            this.ok.UseVisualStyleBackColor = true;
            this.ok.Click += new System.EventHandler(this.ok_Click);
            // 
            // fanColoBox
            // 
            resources.ApplyResources(this.fanColoBox, "fanColoBox");
            this.fanColoBox.Controls.Add(this.fanBackColor);
            this.fanColoBox.Controls.Add(this.fanTitleColor);
            this.fanColoBox.Controls.Add(this.label3);
            this.fanColoBox.Controls.Add(this.label4);
            this.fanColoBox.Controls.Add(this.fanColorIndividual);
            this.fanColoBox.Controls.Add(this.fanColorSameAsThm);
            this.fanColoBox.Controls.Add(this.fanColorSameAsTitle);
            this.fanColoBox.Name = "fanColoBox";
            this.fanColoBox.TabStop = false;
            // 
            // fanBackColor
            // 
            resources.ApplyResources(this.fanBackColor, "fanBackColor");
            this.fanBackColor.BackColor = System.Drawing.Color.White;
            this.fanBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.fanBackColor.Name = "fanBackColor";
            this.fanBackColor.Click += new System.EventHandler(this.fanBackColor_Click);
            // 
            // fanTitleColor
            // 
            resources.ApplyResources(this.fanTitleColor, "fanTitleColor");
            this.fanTitleColor.BackColor = System.Drawing.Color.Black;
            this.fanTitleColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.fanTitleColor.Name = "fanTitleColor";
            this.fanTitleColor.Click += new System.EventHandler(this.fanTitleColor_Click);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // fanColorIndividual
            // 
            resources.ApplyResources(this.fanColorIndividual, "fanColorIndividual");
            this.fanColorIndividual.Name = "fanColorIndividual";
            this.fanColorIndividual.UseVisualStyleBackColor = true;
            // 
            // fanColorSameAsThm
            // 
            resources.ApplyResources(this.fanColorSameAsThm, "fanColorSameAsThm");
            this.fanColorSameAsThm.Name = "fanColorSameAsThm";
            this.fanColorSameAsThm.UseVisualStyleBackColor = true;
            // 
            // fanColorSameAsTitle
            // 
            resources.ApplyResources(this.fanColorSameAsTitle, "fanColorSameAsTitle");
            this.fanColorSameAsTitle.Checked = true;
            this.fanColorSameAsTitle.Name = "fanColorSameAsTitle";
            this.fanColorSameAsTitle.TabStop = true;
            this.fanColorSameAsTitle.UseVisualStyleBackColor = true;
            // 
            // thmColor
            // 
            resources.ApplyResources(this.thmColor, "thmColor");
            this.thmColor.Controls.Add(this.thmBackColor);
            this.thmColor.Controls.Add(this.thmTitleColor);
            this.thmColor.Controls.Add(this.thmColorIndividual);
            this.thmColor.Controls.Add(this.thmColorSameAsTitle);
            this.thmColor.Controls.Add(this.label_Back2);
            this.thmColor.Controls.Add(this.label_Title2);
            this.thmColor.Name = "thmColor";
            this.thmColor.TabStop = false;
            // 
            // thmBackColor
            // 
            resources.ApplyResources(this.thmBackColor, "thmBackColor");
            this.thmBackColor.BackColor = System.Drawing.Color.White;
            this.thmBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.thmBackColor.Name = "thmBackColor";
            this.thmBackColor.Click += new System.EventHandler(this.thmBackColor_Click);
            // 
            // thmTitleColor
            // 
            resources.ApplyResources(this.thmTitleColor, "thmTitleColor");
            this.thmTitleColor.BackColor = System.Drawing.Color.Black;
            this.thmTitleColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.thmTitleColor.Name = "thmTitleColor";
            this.thmTitleColor.Click += new System.EventHandler(this.thmTitleColor_Click);
            // 
            // thmColorIndividual
            // 
            resources.ApplyResources(this.thmColorIndividual, "thmColorIndividual");
            this.thmColorIndividual.Name = "thmColorIndividual";
            this.thmColorIndividual.UseVisualStyleBackColor = true;
            // 
            // thmColorSameAsTitle
            // 
            resources.ApplyResources(this.thmColorSameAsTitle, "thmColorSameAsTitle");
            this.thmColorSameAsTitle.Checked = true;
            this.thmColorSameAsTitle.Name = "thmColorSameAsTitle";
            this.thmColorSameAsTitle.TabStop = true;
            this.thmColorSameAsTitle.UseVisualStyleBackColor = true;
            // 
            // label_Back2
            // 
            resources.ApplyResources(this.label_Back2, "label_Back2");
            this.label_Back2.Name = "label_Back2";
            // 
            // label_Title2
            // 
            resources.ApplyResources(this.label_Title2, "label_Title2");
            this.label_Title2.Name = "label_Title2";
            // 
            // fonts
            // 
            resources.ApplyResources(this.fonts, "fonts");
            this.fonts.Controls.Add(this.fontSize);
            this.fonts.Controls.Add(this.fontBox);
            this.fonts.Controls.Add(this.label_Font);
            this.fonts.Controls.Add(this.label_FontSize);
            this.fonts.Controls.Add(this.label_pt);
            this.fonts.Name = "fonts";
            this.fonts.TabStop = false;
            // 
            // panel
            // 
            resources.ApplyResources(this.panel, "panel");
            this.panel.Controls.Add(this.mouseOverInvisibleTimer);
            this.panel.Controls.Add(this.alwaysOnTop);
            this.panel.Controls.Add(this.snapToEdge);
            this.panel.Controls.Add(this.startMinimized);
            this.panel.Controls.Add(this.mouseOverInvisible);
            this.panel.Controls.Add(this.resizeRate);
            this.panel.Controls.Add(this.opacity);
            this.panel.Controls.Add(this.label_VisibleAfter);
            this.panel.Controls.Add(this.label_sec);
            this.panel.Controls.Add(this.label_Opacity);
            this.panel.Controls.Add(this.label_percent2);
            this.panel.Controls.Add(this.label_percent);
            this.panel.Controls.Add(this.label_ResizeRate);
            this.panel.Name = "panel";
            this.panel.TabStop = false;
            // 
            // SidePanelConfigDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ControlBox = false;
            this.Controls.Add(this.panel);
            this.Controls.Add(this.fonts);
            this.Controls.Add(this.thmColor);
            this.Controls.Add(this.fanColoBox);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.ok);
            this.Controls.Add(this.apply);
            this.Controls.Add(this.cancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SidePanelConfigDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.thmCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.fanCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.fontSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.mouseOverInvisibleTimer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.opacity)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.resizeRate)).EndInit();
            this.fanColoBox.ResumeLayout(false);
            this.fanColoBox.PerformLayout();
            this.thmColor.ResumeLayout(false);
            this.thmColor.PerformLayout();
            this.fonts.ResumeLayout(false);
            this.fonts.PerformLayout();
            this.panel.ResumeLayout(false);
            this.panel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.CheckBox alwaysOnTop;
        private System.Windows.Forms.CheckBox startMinimized;
        private System.Windows.Forms.CheckBox snapToEdge;
        private System.Windows.Forms.CheckBox mouseOverInvisible;
        private System.Windows.Forms.Label label_VisibleAfter;
        private System.Windows.Forms.Label label_sec;
        private System.Windows.Forms.Label label_Opacity;
        private System.Windows.Forms.Label label_ResizeRate;
        private System.Windows.Forms.Label label_percent;
        private System.Windows.Forms.Label label_percent2;
        private System.Windows.Forms.ComboBox fontBox;
        private System.Windows.Forms.Label label_Font;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label_FontSize;
        private System.Windows.Forms.Label label_pt;
        private System.Windows.Forms.Button cancel;
        private System.Windows.Forms.Button apply;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.NumericUpDown thmCount;
        private System.Windows.Forms.NumericUpDown fanCount;
        private System.Windows.Forms.NumericUpDown fontSize;
        private System.Windows.Forms.NumericUpDown mouseOverInvisibleTimer;
        private System.Windows.Forms.NumericUpDown opacity;
        private System.Windows.Forms.NumericUpDown resizeRate;
        private System.Windows.Forms.Button ok;
        private System.Windows.Forms.GroupBox fanColoBox;
        private System.Windows.Forms.RadioButton fanColorIndividual;
        private System.Windows.Forms.RadioButton fanColorSameAsThm;
        private System.Windows.Forms.RadioButton fanColorSameAsTitle;
        private System.Windows.Forms.GroupBox thmColor;
        private System.Windows.Forms.RadioButton thmColorIndividual;
        private System.Windows.Forms.RadioButton thmColorSameAsTitle;
        private System.Windows.Forms.Label fanTitleColor;
        private System.Windows.Forms.Label thmTitleColor;
        private System.Windows.Forms.GroupBox fonts;
        private System.Windows.Forms.GroupBox panel;
        private System.Windows.Forms.ColorDialog colorDialog1;
        private System.Windows.Forms.Label fanBackColor;
        private System.Windows.Forms.Label thmBackColor;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label_Back2;
        private System.Windows.Forms.Label label_Title2;
    }
}
