/*
 * A combo box of replacement choices that also acts as a drag-and-drop target. Dropping an int
 * selects that index. A panel 3 pixels larger on each side sits behind the combo, and its colour
 * shows the highlight. The list has 68 entries: "No Replace", Thp1, Thp2, Thp3-0 to Thp3-63, and
 * "No Replace" again, so valid indexes run from -1 to 67.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace FanduinaV3CS
{
	public class FicConfigDialogThmThp : System.Windows.Forms.UserControl
	{
		private int index;
		private bool isFocused;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ComboBox thmThp;
		private System.Windows.Forms.Panel panelThmThp;
		/// <summary>
		/// Index取得
		/// </summary>
		public int Index
		{
			get
			{
				// Rereads the combo on every get. It returns -1 when nothing is selected.
				this.index = thmThp.SelectedIndex;
				return index;
			}
			set
			{
				this.index = value;
				thmThp.SelectedIndex = this.index;
			}
		}
		/// <summary>
		/// フォーカス取得
		/// true -> 青、false -> 灰
		/// </summary>
		public bool IsFocused
		{
			get { return this.isFocused; }
			// Only the panel changes colour. It shows as a border because it is placed behind the
			// combo with a 3-pixel margin.
			set
			{
				this.isFocused = value;
				if(this.isFocused)
					this.panelThmThp.BackColor = System.Drawing.Color.LightSkyBlue;
				else
					this.panelThmThp.BackColor = System.Drawing.Color.DarkGray;
			}
		}
		
		private bool isDropEnabled;
		/// <summary>
		/// 受入状態取得
		/// </summary>
		public bool IsDropEnabled
		{
			get
			{
				this.isDropEnabled = thmThp.AllowDrop;
				return isDropEnabled;
			}
			set
			{
				this.isDropEnabled = value;
				thmThp.AllowDrop = this.isDropEnabled;
			}
		}


		public FicConfigDialogThmThp()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();

			// Sizes the panel from the combo's actual size. For example, 90x20 gives 96x26.
			thmThp.Location = new System.Drawing.Point(3, 3);
			panelThmThp.Location = new System.Drawing.Point(0, 0);
			panelThmThp.Size = new System.Drawing.Size(thmThp.Size.Width + 6, thmThp.Size.Height + 6);
			this.index = 0;
			this.isFocused = false;
			// thmThp.AllowDrop stays true from InitializeComponent. The IsDropEnabled getter
			// therefore reports true until its setter runs, while the DragEnter check reads this
			// false field.
			this.isDropEnabled = false;
		}

		/// <summary>
		/// WinForms raises DragDrop only when DragEnter set a non-None effect. A drop is therefore
		/// accepted only while drop is enabled and the data is an int.
		/// </summary>
		private void FicConfigDialogThmThp_DragDrop(object sender, DragEventArgs e)
		{
			if (e.Data.GetDataPresent(typeof(int))) {
				int val = (int)(e.Data.GetData(typeof(int)));
				this.Index = val;
			}
			this.IsFocused = false;
		}

		private void FicConfigDialogThmThp_DragEnter(object sender, DragEventArgs e)
		{
			// The highlight turns on even for non-int data, but then the effect stays None and no
			// drop happens.
			if (this.isDropEnabled) {
				this.IsFocused = true;
				if (e.Data.GetDataPresent(typeof(int))) {
					e.Effect = DragDropEffects.Move;
				}
			}
		}

		private void FicConfigDialogThmThp_DragLeave(object sender, EventArgs e)
		{
			if (this.isDropEnabled) {
				this.IsFocused = false;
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
			this.thmThp = new System.Windows.Forms.ComboBox();
			this.panelThmThp = new System.Windows.Forms.Panel();
			this.SuspendLayout();
			// 
			// thmThp
			// 
			this.thmThp.AllowDrop = true;
			this.thmThp.BackColor = System.Drawing.SystemColors.Window;
			this.thmThp.DropDownWidth = 70;
			this.thmThp.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.thmThp.IntegralHeight = false;
			this.thmThp.Items.AddRange(new object[] {
				"No Replace",
				"Thp1",
				"Thp2",
				"Thp3-0",
				"Thp3-1",
				"Thp3-2",
				"Thp3-3",
				"Thp3-4",
				"Thp3-5",
				"Thp3-6",
				"Thp3-7",
				"Thp3-8",
				"Thp3-9",
				"Thp3-10",
				"Thp3-11",
				"Thp3-12",
				"Thp3-13",
				"Thp3-14",
				"Thp3-15",
				"Thp3-16",
				"Thp3-17",
				"Thp3-18",
				"Thp3-19",
				"Thp3-20",
				"Thp3-21",
				"Thp3-22",
				"Thp3-23",
				"Thp3-24",
				"Thp3-25",
				"Thp3-26",
				"Thp3-27",
				"Thp3-28",
				"Thp3-29",
				"Thp3-30",
				"Thp3-31",
				"Thp3-32",
				"Thp3-33",
				"Thp3-34",
				"Thp3-35",
				"Thp3-36",
				"Thp3-37",
				"Thp3-38",
				"Thp3-39",
				"Thp3-40",
				"Thp3-41",
				"Thp3-42",
				"Thp3-43",
				"Thp3-44",
				"Thp3-45",
				"Thp3-46",
				"Thp3-47",
				"Thp3-48",
				"Thp3-49",
				"Thp3-50",
				"Thp3-51",
				"Thp3-52",
				"Thp3-53",
				"Thp3-54",
				"Thp3-55",
				"Thp3-56",
				"Thp3-57",
				"Thp3-58",
				"Thp3-59",
				"Thp3-60",
				"Thp3-61",
				"Thp3-62",
				"Thp3-63",
				"No Replace"});
			this.thmThp.Location = new System.Drawing.Point(3, 3);
			this.thmThp.Margin = new System.Windows.Forms.Padding(0);
			this.thmThp.Name = "thmThp";
			this.thmThp.Size = new System.Drawing.Size(90, 20);
			this.thmThp.TabIndex = 1;
			this.thmThp.DragDrop += new System.Windows.Forms.DragEventHandler(this.FicConfigDialogThmThp_DragDrop);
			this.thmThp.DragEnter += new System.Windows.Forms.DragEventHandler(this.FicConfigDialogThmThp_DragEnter);
			this.thmThp.DragLeave += new System.EventHandler(this.FicConfigDialogThmThp_DragLeave);
			// 
			// panelThmThp
			// 
			this.panelThmThp.AllowDrop = true;
			this.panelThmThp.Location = new System.Drawing.Point(0, 0);
			this.panelThmThp.Margin = new System.Windows.Forms.Padding(0);
			this.panelThmThp.Name = "panelThmThp";
			this.panelThmThp.Size = new System.Drawing.Size(96, 26);
			this.panelThmThp.TabIndex = 19;
			this.panelThmThp.DragDrop += new System.Windows.Forms.DragEventHandler(this.FicConfigDialogThmThp_DragDrop);
			this.panelThmThp.DragEnter += new System.Windows.Forms.DragEventHandler(this.FicConfigDialogThmThp_DragEnter);
			this.panelThmThp.DragLeave += new System.EventHandler(this.FicConfigDialogThmThp_DragLeave);
			// 
			// FicConfigDialogThmThp
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.DarkGray;
			this.Controls.Add(this.thmThp);
			this.Controls.Add(this.panelThmThp);
			this.Name = "FicConfigDialogThmThp";
			this.Size = new System.Drawing.Size(121, 34);
			this.ResumeLayout(false);
		}
	}
}
