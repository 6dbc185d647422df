/*
 * A user control that picks one outside temperature source for a thermal input and shows its
 * current reading. The radio buttons choose the source kind, boxExtSoft chooses a sub-option, and
 * exThermoAdjust holds a whole-degree offset. Clicking the name combo asks
 * ExThermoClass.ExThermoEnumRequest for the sensor list and fills the dropdown. Committing a
 * choice stores the bare sensor name and collapses the list to that one entry. On each timer tick
 * the same request is made, and the reading of the sensor whose name matches, plus the offset, is
 * shown in exThermoDisp.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace FanduinaV3CS
{
	public class FicConfigDialogExThermo : UserControl
	{
		
		public int FicNum { get; set; }

		private int thmNum;

		public int ThmNum {
			get { return thmNum; }
			set {
				thmNum = value;
				boxThm.Text = "Thm" + (value + 1);
			}
		}

		/// <summary>
		/// Maps the radio buttons to codes: OTH 1, GPU 2, HDD 3, EXT 9, and OWN (or nothing
		/// checked) 0. The setter clears all five buttons, then checks one. An unknown code such as
		/// 5 checks OWN, so reading it back gives 0.
		/// </summary>
		public int ExThermoType {
			get {
				if (this.buttonOTH.Checked)
					return 1;
				else if (this.buttonGPU.Checked)
					return 2;
				else if (this.buttonHDD.Checked)
					return 3;
				else if (this.buttonEXT.Checked)
					return 9;
				else
					return 0;
			}
			set {
				this.buttonOTH.Checked = false;
				this.buttonGPU.Checked = false;
				this.buttonHDD.Checked = false;
				this.buttonEXT.Checked = false;
				this.buttonOWN.Checked = false;
				switch (value) {
					case 1:
						this.buttonOTH.Checked = true;
						break;
					case 2:
						this.buttonGPU.Checked = true;
						break;
					case 3:
						this.buttonHDD.Checked = true;
						break;
					case 9:
						this.buttonEXT.Checked = true;
						break;
					default:
						this.buttonOWN.Checked = true;
						break;
				}
			}
		}

		/// <summary>
		/// The NumericUpDown limits this to -50..50. Setting a value outside that range makes
		/// NumericUpDown throw ArgumentOutOfRangeException.
		/// </summary>
		public int ExThermoAdjust {
			get { return Convert.ToInt32(exThermoAdjust.Value); }
			set { exThermoAdjust.Value = Convert.ToDecimal(value); }
		}

		/// <summary>
		/// The getter parses the label text back with the current culture. The setter rounds to one
		/// decimal, e.g. 45.67 shows as "45.7".
		/// </summary>
		public double ExThermoDisp {
			get { return Convert.ToDouble(exThermoDisp.Text); }
			set { exThermoDisp.Text = value.ToString("0.0"); }
		}

		private string exThermoNameString;

		/// <summary>
		/// The field holds the bare sensor name that timerTempGet_Tick matches against. The combo
		/// text is only its display.
		/// </summary>
		public string ExThermoName {
			get { return exThermoNameString; }
			set { exThermoNameString = value; exThermoName.Text = this.exThermoNameString; }
		}

		private int extSoftType;

		/// <summary>
		/// The value must be 0..3, one index per boxExtSoft item. Setting SelectedIndex also fires
		/// boxExtSoft_SelectedIndexChanged, which refreshes extSoftNameString.
		/// </summary>
		public int ExtSoftType {
			get { return extSoftType; }
			set { extSoftType = value; boxExtSoft.SelectedIndex = this.extSoftType; boxExtSoft.Text = this.boxExtSoft.SelectedItem.ToString(); }
		}

		private string extSoftNameString;

		public string ExtSoftName {
			get { return extSoftNameString; }
			set { extSoftNameString = value; }
		}

		public bool TimerEnable {
			get { return this.timerTempGet.Enabled; }
			set { this.timerTempGet.Enabled = value; }
		}

		public bool ExThermoKeep {
			get { return keepIfFailed.Checked; }
			set { keepIfFailed.Checked = value; }
		}


		/// <summary>
		/// Holds the bare names that line up by index with the dropdown items. The items themselves
		/// carry the "name :value°C" text. There are 50 slots.
		/// </summary>
		private string[] exThermoNames = new string[50];
		private ExThermoEnumArgs args;

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.GroupBox boxThm;
		private System.Windows.Forms.Label labelUnit;
		private System.Windows.Forms.Label exThermoDisp;
		private System.Windows.Forms.RadioButton buttonOTH;
		private System.Windows.Forms.RadioButton buttonHDD;
		private System.Windows.Forms.RadioButton buttonGPU;
		private System.Windows.Forms.RadioButton buttonOWN;
		private System.Windows.Forms.RadioButton buttonEXT;
		private System.Windows.Forms.ComboBox exThermoName;
		private System.Windows.Forms.NumericUpDown exThermoAdjust;
		private System.Windows.Forms.Label labelAdjustUnit;
		private System.Windows.Forms.Label labelAfterAdjust;
		private System.Windows.Forms.Label labelAdjust;
		private System.Windows.Forms.Timer timerTempGet;
		private System.Windows.Forms.CheckBox keepIfFailed;
		private System.Windows.Forms.ComboBox boxExtSoft;

		public FicConfigDialogExThermo()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
			Load += new System.EventHandler(FicConfigDialogExThermo_Load);
		}

		/// <summary>
		/// Load runs when the control is first shown. Any name or soft type stored in these fields
		/// earlier through ExThermoName or ExtSoftType is replaced here.
		/// </summary>
		private void FicConfigDialogExThermo_Load(object sender, EventArgs e)
		{
			this.exThermoNameString = Properties.Resources.ExThermoNoSubs;
			this.exThermoName.Text = this.exThermoNameString;
			this.extSoftType = 0;
			this.extSoftNameString = "CoreTemp";
		}

		#region コード

		/// <summary>
		/// Unlike the other kinds, this reacts to Click rather than CheckedChanged. Setting
		/// ExThermoType to 0 in code therefore leaves the combo text unchanged.
		/// </summary>
		private void buttonOWN_Click(object sender, EventArgs e)
		{
			if (this.buttonOWN.Checked == true)
				this.exThermoName.Text = Properties.Resources.ExThermoNoSubs;
		}

		/// <summary>
		/// The button being unchecked also raises CheckedChanged. The Checked test means only the
		/// newly selected kind writes the prompt.
		/// </summary>
		private void buttonOTH_CheckedChanged(object sender, EventArgs e)
		{
			if (this.buttonOTH.Checked == true)
				this.exThermoName.Text = Properties.Resources.ExThermoPleaseSelect;

		}

		private void buttonGPU_CheckedChanged(object sender, EventArgs e)
		{
			if (this.buttonGPU.Checked == true)
				this.exThermoName.Text = Properties.Resources.ExThermoPleaseSelect;
		}

		private void buttonHDD_CheckedChanged(object sender, EventArgs e)
		{
			if (this.buttonHDD.Checked == true)
				this.exThermoName.Text = Properties.Resources.ExThermoPleaseSelect;
		}

		private void buttonEXT_CheckedChanged(object sender, EventArgs e)
		{
			if (this.buttonEXT.Checked == true)
				this.exThermoName.Text = Properties.Resources.ExThermoPleaseSelect;
		}

		/// <summary>
		/// The list is cleared first, so with kind 0 the dropdown stays empty. Each sensor becomes
		/// an item such as "CPU :45.3°C", and its bare name goes into the same slot of
		/// exThermoNames. Any exception is swallowed, which leaves the items added so far.
		/// </summary>
		private void exTempName_Click(object sender, EventArgs e)
		{
			try {
				exThermoName.Items.Clear();

				if (this.ExThermoType != 0) {
					this.args = new ExThermoEnumArgs(this.ExThermoType, this.ExtSoftType);
					this.args.FicNum = this.FicNum;
					this.args.ThmNum = this.ThmNum;
					ExThermoClass.ExThermoEnumRequest(true, ref this.args);
					if (this.args.Success == true) {
						for (int i = 0; i < this.args.ExThermoCount; i++) {
							this.exThermoNames[i] = (string)args.ExThermoName[i];
							string str = this.args.ExThermoName[i] + " :" + ((double)this.args.ExThermoValue[i]).ToString("0.0") + "°C";
							exThermoName.Items.Add(str);
						}
					}
				}
			} catch { }

		}

		/// <summary>
		/// The selected index looks up the bare name in exThermoNames. The list is then collapsed
		/// through exThermoName_Leave.
		/// </summary>
		private void exThermoName_SelectionChangeCommitted(object sender, EventArgs e)
		{
			if (exThermoName.SelectedIndex >= 0) {
				this.exThermoNameString = this.exThermoNames[exThermoName.SelectedIndex];
				this.exThermoName_Leave(sender, e);
			}
		}

		/// <summary>
		/// Also runs when focus leaves with no selection. It rebuilds the list as a single item so
		/// the combo shows the stored name without a value suffix, replacing anything typed.
		/// </summary>
		private void exThermoName_Leave(object sender, EventArgs e)
		{
			this.exThermoName.Items.Clear();
			this.exThermoName.Items.Add(this.exThermoNameString);
			this.exThermoName.SelectedIndex = 0;
			this.exThermoName.SelectedItem = this.exThermoNameString;
			this.exThermoName.Text = this.exThermoNameString;
		}

		/// <summary>
		/// The request is made with false here, and true when the combo is clicked. Matching uses
		/// exact equality with ExThermoName. For example, a reading of 45.3 with an offset of -2
		/// shows 43.3. If no name matches, the display keeps its previous value. A failed request
		/// or kind 0 shows 0.0.
		/// </summary>
		private void timerTempGet_Tick(object sender, EventArgs e)
		{
			try {
				if (this.ExThermoType != 0) {
					this.args = new ExThermoEnumArgs(this.ExThermoType, this.ExtSoftType);
					this.args.FicNum = this.FicNum;
					this.args.ThmNum = this.ThmNum;
					ExThermoClass.ExThermoEnumRequest(false, ref this.args);
					if (this.args.Success == true) {
						for (int i = 0; i < this.args.ExThermoCount; i++) {
							if (((string)this.args.ExThermoName[i] == this.ExThermoName)) {
								ExThermoDisp = (double)this.args.ExThermoValue[i] + ExThermoAdjust;
								break;
							}
						}
					} else {
						ExThermoDisp = 0;
					}
				} else {
					ExThermoDisp = 0;
				}
			} catch { }

		}
		#endregion

		/// <summary>
		/// SelectedIndexChanged also fires when the index is set in code, such as through
		/// ExtSoftType.
		/// </summary>
		private void boxExtSoft_SelectedIndexChanged(object sender, EventArgs e)
		{
			this.extSoftType = boxExtSoft.SelectedIndex;
			this.extSoftNameString = this.boxExtSoft.SelectedItem.ToString();
		}
		private void boxExtSoft_SelectionChangeCommitted(object sender, EventArgs e)
		{
			this.extSoftType = boxExtSoft.SelectedIndex;
			this.extSoftNameString = this.boxExtSoft.SelectedItem.ToString();
		}

		/// <summary>
		/// The timer was created in components, so disposing here stops its ticks.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FicConfigDialogExThermo));
			this.boxThm = new System.Windows.Forms.GroupBox();
			this.boxExtSoft = new System.Windows.Forms.ComboBox();
			this.keepIfFailed = new System.Windows.Forms.CheckBox();
			this.exThermoAdjust = new System.Windows.Forms.NumericUpDown();
			this.buttonOTH = new System.Windows.Forms.RadioButton();
			this.buttonHDD = new System.Windows.Forms.RadioButton();
			this.buttonGPU = new System.Windows.Forms.RadioButton();
			this.buttonOWN = new System.Windows.Forms.RadioButton();
			this.buttonEXT = new System.Windows.Forms.RadioButton();
			this.exThermoName = new System.Windows.Forms.ComboBox();
			this.labelAdjustUnit = new System.Windows.Forms.Label();
			this.labelUnit = new System.Windows.Forms.Label();
			this.labelAfterAdjust = new System.Windows.Forms.Label();
			this.labelAdjust = new System.Windows.Forms.Label();
			this.exThermoDisp = new System.Windows.Forms.Label();
			this.timerTempGet = new System.Windows.Forms.Timer(this.components);
			this.boxThm.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.exThermoAdjust)).BeginInit();
			this.SuspendLayout();
			// 
			// boxThm
			// 
			resources.ApplyResources(this.boxThm, "boxThm");
			this.boxThm.Controls.Add(this.boxExtSoft);
			this.boxThm.Controls.Add(this.keepIfFailed);
			this.boxThm.Controls.Add(this.exThermoAdjust);
			this.boxThm.Controls.Add(this.buttonOTH);
			this.boxThm.Controls.Add(this.buttonHDD);
			this.boxThm.Controls.Add(this.buttonGPU);
			this.boxThm.Controls.Add(this.buttonOWN);
			this.boxThm.Controls.Add(this.buttonEXT);
			this.boxThm.Controls.Add(this.exThermoName);
			this.boxThm.Controls.Add(this.labelAdjustUnit);
			this.boxThm.Controls.Add(this.labelUnit);
			this.boxThm.Controls.Add(this.labelAfterAdjust);
			this.boxThm.Controls.Add(this.labelAdjust);
			this.boxThm.Controls.Add(this.exThermoDisp);
			this.boxThm.Name = "boxThm";
			this.boxThm.TabStop = false;
			// 
			// boxExtSoft
			// 
			resources.ApplyResources(this.boxExtSoft, "boxExtSoft");
			this.boxExtSoft.DropDownWidth = 150;
			this.boxExtSoft.FormattingEnabled = true;
			this.boxExtSoft.Items.AddRange(new object[] {
				resources.GetString("boxExtSoft.Items"),
				resources.GetString("boxExtSoft.Items1"),
				resources.GetString("boxExtSoft.Items2"),
				resources.GetString("boxExtSoft.Items3")});
			this.boxExtSoft.Name = "boxExtSoft";
			this.boxExtSoft.SelectedIndexChanged += new System.EventHandler(this.boxExtSoft_SelectedIndexChanged);
			this.boxExtSoft.SelectionChangeCommitted += new System.EventHandler(this.boxExtSoft_SelectionChangeCommitted);
			// 
			// keepIfFailed
			// 
			resources.ApplyResources(this.keepIfFailed, "keepIfFailed");
			this.keepIfFailed.Name = "keepIfFailed";
			this.keepIfFailed.UseVisualStyleBackColor = true;
			// 
			// exThermoAdjust
			// 
			resources.ApplyResources(this.exThermoAdjust, "exThermoAdjust");
			this.exThermoAdjust.Maximum = new decimal(new int[] { 50, 0, 0, 0 });
			this.exThermoAdjust.Minimum = new decimal(new int[] { 50, 0, 0, -2147483648 });
			this.exThermoAdjust.Name = "exThermoAdjust";
			// 
			// buttonOTH
			// 
			resources.ApplyResources(this.buttonOTH, "buttonOTH");
			this.buttonOTH.Name = "buttonOTH";
			this.buttonOTH.UseVisualStyleBackColor = true;
			this.buttonOTH.CheckedChanged += new System.EventHandler(this.buttonOTH_CheckedChanged);
			// 
			// buttonHDD
			// 
			resources.ApplyResources(this.buttonHDD, "buttonHDD");
			this.buttonHDD.Name = "buttonHDD";
			this.buttonHDD.UseVisualStyleBackColor = true;
			this.buttonHDD.CheckedChanged += new System.EventHandler(this.buttonHDD_CheckedChanged);
			// 
			// buttonGPU
			// 
			resources.ApplyResources(this.buttonGPU, "buttonGPU");
			this.buttonGPU.Name = "buttonGPU";
			this.buttonGPU.UseVisualStyleBackColor = true;
			this.buttonGPU.CheckedChanged += new System.EventHandler(this.buttonGPU_CheckedChanged);
			// 
			// buttonOWN
			// 
			resources.ApplyResources(this.buttonOWN, "buttonOWN");
			this.buttonOWN.Checked = true;
			this.buttonOWN.Name = "buttonOWN";
			this.buttonOWN.TabStop = true;
			this.buttonOWN.UseVisualStyleBackColor = true;
			this.buttonOWN.Click += new System.EventHandler(this.buttonOWN_Click);
			// 
			// buttonEXT
			// 
			resources.ApplyResources(this.buttonEXT, "buttonEXT");
			this.buttonEXT.Name = "buttonEXT";
			this.buttonEXT.UseVisualStyleBackColor = true;
			this.buttonEXT.CheckedChanged += new System.EventHandler(this.buttonEXT_CheckedChanged);
			// 
			// exThermoName
			// 
			resources.ApplyResources(this.exThermoName, "exThermoName");
			this.exThermoName.DropDownHeight = 200;
			this.exThermoName.DropDownWidth = 450;
			this.exThermoName.FormattingEnabled = true;
			this.exThermoName.Name = "exThermoName";
			this.exThermoName.SelectionChangeCommitted += new System.EventHandler(this.exThermoName_SelectionChangeCommitted);
			this.exThermoName.Click += new System.EventHandler(this.exTempName_Click);
			this.exThermoName.Leave += new System.EventHandler(this.exThermoName_Leave);
			// 
			// labelAdjustUnit
			// 
			resources.ApplyResources(this.labelAdjustUnit, "labelAdjustUnit");
			this.labelAdjustUnit.Name = "labelAdjustUnit";
			// 
			// labelUnit
			// 
			resources.ApplyResources(this.labelUnit, "labelUnit");
			this.labelUnit.Name = "labelUnit";
			// 
			// labelAfterAdjust
			// 
			resources.ApplyResources(this.labelAfterAdjust, "labelAfterAdjust");
			this.labelAfterAdjust.Name = "labelAfterAdjust";
			// 
			// labelAdjust
			// 
			resources.ApplyResources(this.labelAdjust, "labelAdjust");
			this.labelAdjust.Name = "labelAdjust";
			// 
			// exThermoDisp
			// 
			resources.ApplyResources(this.exThermoDisp, "exThermoDisp");
			this.exThermoDisp.Name = "exThermoDisp";
			// 
			// timerTempGet
			// 
			this.timerTempGet.Enabled = true;
			this.timerTempGet.Interval = 10000;
			this.timerTempGet.Tick += new System.EventHandler(this.timerTempGet_Tick);
			// 
			// FicConfigDialogExThermo
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.Controls.Add(this.boxThm);
			this.Name = "FicConfigDialogExThermo";
			this.boxThm.ResumeLayout(false);
			this.boxThm.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.exThermoAdjust)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
