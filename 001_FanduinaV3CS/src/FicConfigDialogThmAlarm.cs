/*
 * A small control for one thermal alarm: a checkbox to enable it, a label holding the thermal
 * name, and a text box for the threshold. The threshold is checked on Validating, and also when
 * Enter is pressed. Text that is not an integer from 0 to 100 shows an error box and is reset to
 * "100".
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace FanduinaV3CS
{
	public class FicConfigDialogThmAlarm : UserControl
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.CheckBox checkAlarm;
		private System.Windows.Forms.Label tempName;
		private System.Windows.Forms.TextBox boxAlarmThm;

		public bool IsAlarmEnable
		{
			get { return this.checkAlarm.Checked; }
			set { checkAlarm.Checked = value; }
		}

		public string ThmName
		{
			get { return tempName.Text; }
			set { tempName.Text = value; }
		}

		public int AlarmThm
		{
			// Convert.ToInt32 throws FormatException if the text is not a number.
			get { return Convert.ToInt32(boxAlarmThm.Text); }
			set { boxAlarmThm.Text = value.ToString(); }
		}

		public FicConfigDialogThmAlarm()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}


		private void boxAlarmThm_Validating(object sender, CancelEventArgs e)
		{
			if (NumCheck(boxAlarmThm.Text) == false)
				boxAlarmThm.Text = "100";
		}

		private void boxAlarmThm_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return) {
				// The null event args are fine because the handler never reads e.
				this.boxAlarmThm_Validating(this, null);
			}
		}

		/// <summary>
		/// "150" gets the ErrInputValue message and "abc" gets ErrInputNumeric. Both return false.
		/// </summary>
		private bool NumCheck(string text)
		{
			try {
				int val;
				val = Convert.ToInt32(text);
				if (val >= 0 && val <= 100) {
					return true;
				} else {
					MessageBox.Show(Properties.Resources.ErrInputValue, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
					return false;
				}
			} catch {
				MessageBox.Show(Properties.Resources.ErrInputNumeric, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FicConfigDialogThmAlarm));
			this.checkAlarm = new System.Windows.Forms.CheckBox();
			this.tempName = new System.Windows.Forms.Label();
			this.boxAlarmThm = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// checkAlarm
			// 
			resources.ApplyResources(this.checkAlarm, "checkAlarm");
			this.checkAlarm.Name = "checkAlarm";
			this.checkAlarm.UseVisualStyleBackColor = true;
			// 
			// tempName
			// 
			this.tempName.AutoEllipsis = true;
			resources.ApplyResources(this.tempName, "tempName");
			this.tempName.Name = "tempName";
			// 
			// boxAlarmThm
			// 
			resources.ApplyResources(this.boxAlarmThm, "boxAlarmThm");
			this.boxAlarmThm.Name = "boxAlarmThm";
			this.boxAlarmThm.KeyDown += new System.Windows.Forms.KeyEventHandler(this.boxAlarmThm_KeyDown);
			this.boxAlarmThm.Validating += new System.ComponentModel.CancelEventHandler(this.boxAlarmThm_Validating);
			// 
			// FicConfigDialogThmAlarm
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.Controls.Add(this.boxAlarmThm);
			this.Controls.Add(this.tempName);
			this.Controls.Add(this.checkAlarm);
			this.Name = "FicConfigDialogThmAlarm";
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
