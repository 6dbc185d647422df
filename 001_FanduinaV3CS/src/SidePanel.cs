/*
 * Shows fan and thermistor readings from the controllers in MainForm.Fic on a borderless,
 * see-through panel that refreshes every 3 seconds. On Load it keys the frame and logo images on
 * their top-left pixel color, fills the controller menu, builds the Fans and Thms child panels
 * from FanduinaSettings and then applies fonts, colors, scale and the save timer. Dragging inside
 * the panel moves it. Dragging near a corner shows a snapshot overlay that scales with the mouse,
 * and the real panel is rescaled only on mouse up. The settings dialogs call back into
 * SidePanelRefresh, which rebuilds the children when the fan or thermistor counts change.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using System.ComponentModel;
using FanduinaV3CS.Properties;

namespace FanduinaV3CS
{
	public class SidePanel: Form
	{
		// 変数部

		private IContainer components;
		private PictureBox Logo_FanduinaV3;
		private Timer timerMouseOver;
		private ColorDialog colorDialog1;
		public Timer timerSidePanel;
		private ContextMenuStrip sidePanelMenu;
		private ToolStripMenuItem controllerSettings;
		private ToolStripMenuItem sidePanelConfig;
		private ToolStripMenuItem minimize;
		private ToolStripMenuItem readMeFile;
		private ToolStripMenuItem exitFanduinaV3;
		private PictureBox sidePanelFrame;
		private ToolStripMenuItem saveCurrentData;
		private Timer timerSave;

		/// <summary>
		/// Form size right after CreateFanAndThms lays the children out at scale 1.
		/// </summary>
		private Size originalSize;

        private SidePanelConfigDialog SpDialog = new SidePanelConfigDialog();
		private SaveCurrentDataSettingDialog ScdConfig = new SaveCurrentDataSettingDialog();
		/// <summary>
		/// DisposeFanAndThms replaces these instances, so a reference held elsewhere points at a
		/// disposed panel after a rebuild.
		/// </summary>
		public SidePanelFans Fans = new SidePanelFans();
		public SidePanelThms Thms = new SidePanelThms();

		/// <summary>
		/// Working scale. During a corner drag it holds the candidate scale, and it is written to
		/// FanduinaSettings only in Mouse_Up.
		/// </summary>
		private double resizeRate = FanduinaSettings.SidePanelResizeRate;
		private SidePanelAlias SpAlias = new SidePanelAlias();
		/// <summary>
		/// Snapshot of the form taken when a corner drag starts and used as the overlay background.
		/// It is disposed on the next mouse down or mouse up.
		/// </summary>
		private Bitmap spAliasBmp;

		/// <summary>
		/// Margins are in unscaled pixels, and SidePanelResize multiplies each one by the scale.
		/// </summary>
		private float marginTop = 24;
		const float marginBottom = 10;
		const float marginLeft = 10;
		const float marginRight = 10;
		const float marginMid = 8;

		/// <summary>
		/// Holds 0–3 for a grabbed corner (an index into cornerPoint) or 4 (cursorElse) for a move.
		/// </summary>
		private int mousePosition = cursorElse;
		private Point mousePoint;
		/// <summary>
		/// Order is left-top, right-top, left-bottom, right-bottom, so index 3-i is the diagonally
		/// opposite corner.
		/// </summary>
		private Point[] cornerPoint = new Point[4];
		/// <summary>
		/// Multipliers of width and height that give the top-left point from the opposite corner.
		/// Dragging corner 0 anchors corner 3 at (R,B), so Location = (R-W, B-H). Dragging corner 3
		/// anchors corner 0, so Location = (L, T).
		/// </summary>
		private int[] cornerToLocationX = new int[]{-1, 0, -1, 0};
		private int[] cornerToLocationY = new int[]{-1, -1, 0, 0};

        // minimize box style flag
        const int WS_MINIMIZEBOX = 0x00020000;



		const int cursorLeftTop = 0;
		const int cursorRightTop = 1;
		const int cursorLeftBottom = 2;
		const int cursorRightBottom = 3;
		const int cursorElse = 4;

		// マウスカーソルの検知幅
		const int cursorCorner = 8;


		// コンストラクタ部
		public SidePanel()
		{
			InitializeComponent();

			//初期化時
			Load += SidePanel_Load;
		}

		//*** 初期化時 ***//
		private void SidePanel_Load(object sender, System.EventArgs e)
		{
			Image image;

			// 背景フレームの読み込み設定
			image = Image.FromStream(File.OpenRead(@"Settings\Back.gif"), false, false);

			Bitmap imageBmp;
			imageBmp = (Bitmap)image;
			// The top-left pixel is taken as the background color. The bitmap, the form's
			// BackColor and its TransparencyKey all use it, so those areas show the desktop.
			Color bgColor = imageBmp.GetPixel(0,0);
			imageBmp.MakeTransparent(bgColor);

			sidePanelFrame.Image = imageBmp;
			sidePanelFrame.BackColor = Color.Transparent;
			this.BackColor = bgColor;
			this.TransparencyKey = bgColor;
		
			// ロゴの読み込み設定
			Bitmap logoBmp; 
			logoBmp = new Bitmap(Path.Combine("Settings", "Logo.bmp"));
			Color logoBgColor = logoBmp.GetPixel(0,0);
			logoBmp.MakeTransparent(logoBgColor);

			Logo_FanduinaV3.Image = logoBmp;
			// Parenting the logo to the frame makes its transparent areas show the frame image and
			// not the form.
			Logo_FanduinaV3.Parent = sidePanelFrame;
			Logo_FanduinaV3.BackColor = Color.Transparent;

			this.Location = FanduinaSettings.SidePanelLocation;

			// コントローラー選択メニューの生成

			ToolStripMenuItem toolStripMenuItem = new ToolStripMenuItem();

			// One item per controller number from 0 to FicMax-1. Its text is the bare number,
			// which controllerSettings_DropDownItemClicked parses back.
			for(int ficNum = 0 ; ficNum < FanduinaSettings.FicMax ; ficNum++)
			{
				toolStripMenuItem = new ToolStripMenuItem(ficNum.ToString());
				this.controllerSettings.DropDownItems.Add(toolStripMenuItem);
			}

			 // ファンとサーモの初期表示生成

			CreateFanAndThms();

			// 表示更新処理の呼び出し
			SidePanelRefresh();
			
			// ScdConfig の適用
			ScdConfigTimerApply();
			// Mono raises Load again when the window is recreated (ShowInTaskbar): run this once.
			Load -= SidePanel_Load;
		}


		// フォーム形状設定
		private void SidePanelResize(double resizeRate)
		{
				// Fans sits at the scaled top-left margins, and Thms sits below it after a scaled
				// gap. At scale 1.5 with Fans 100 px tall: Fans is at (15,36) and Thms at (15,
				// 48+100=148).
				Fans.Location = new Point((int)(marginLeft * resizeRate),
													(int)(marginTop * resizeRate));
				Fans.ResizeRate = resizeRate;
				Fans.RefreshDisp();

				Thms.Location = new Point((int)(marginLeft * resizeRate),
													(int)(marginTop * resizeRate + marginMid * resizeRate) + Fans.Size.Height);
				Thms.ResizeRate = resizeRate;
				Thms.RefreshDisp();

				// The width adds a scaled margin to Thms' right edge, so the form's width follows
				// Thms alone.
				this.Size = new Size((int)(marginLeft * resizeRate) + Thms.Location.X + Thms.Width,
														(int)(marginBottom * resizeRate) + Thms.Location.Y + Thms.Height);
                // The frame covers the whole form, so its mouse handlers receive events
                // everywhere.
                sidePanelFrame.Size = Size;

                Logo_FanduinaV3.Size = new Size((int)(120 * resizeRate), (int)(20 * resizeRate));
				Logo_FanduinaV3.Location = new Point((int)(30 * resizeRate),
																	(int)(4 * resizeRate));
		}

		/// <summary>
		/// Copies each slot's controller number, fan number and colors (as ARGB ints) back into
		/// FanDispProp. It is called before exit.
		/// </summary>
		private void FanDispPropSave()
		{
			for(int i=0 ; i<FanduinaSettings.FansFanCount ; i++)
			{
				FanduinaSettings.FanDispProp[i].FicNum = Fans.Fan[i].FicNum;
				FanduinaSettings.FanDispProp[i].FanNum = Fans.Fan[i].FanNum;
				FanduinaSettings.FanDispProp[i].FanTextColorInt = Fans.Fan[i].FanTextColor.ToArgb();
				FanduinaSettings.FanDispProp[i].FanBarColorInt = Fans.Fan[i].FanBarColor.ToArgb();
			}
		}

		private void ThmDispPropSave()
		{
			for(int i=0 ; i<FanduinaSettings.ThmsThmCount ; i++)
			{
				FanduinaSettings.ThmDispProp[i].FicNum = Thms.Thm[i].FicNum;
				FanduinaSettings.ThmDispProp[i].ThmNum = Thms.Thm[i].ThmNum;
				FanduinaSettings.ThmDispProp[i].ThmTextColorInt = Thms.Thm[i].ThmTextColor.ToArgb();
				FanduinaSettings.ThmDispProp[i].ThmBarColorInt = Thms.Thm[i].ThmBarColor.ToArgb();
			}
		}

		// Fan、Thmsの生成
		private void CreateFanAndThms()
		{
			// Adding to Controls and then setting Parent moves the panel onto the frame. The
			// hard-coded positions equal the margins at scale 1.
			Controls.Add(Fans);
			Fans.Location = new Point(10,24);
			Fans.Parent = sidePanelFrame;
			Fans.Create(FanduinaSettings.FansFanCount);

			for (int i=0 ; i<FanduinaSettings.FansFanCount ; i++)
			{
				Fans.Fan[i].FicNum = FanduinaSettings.FanDispProp[i].FicNum;
				Fans.Fan[i].FanNum = FanduinaSettings.FanDispProp[i].FanNum;
				// Every fan starts with the title color. DisplayFanconData may replace it when
				// FansSameAsThmColor is set.
				Fans.Fan[i].FanColor = Color.FromArgb(FanduinaSettings.FansTitleColorInt);
				Fans.Fan[i].FanTextColor = Color.FromArgb(FanduinaSettings.FanDispProp[i].FanTextColorInt);
				Fans.Fan[i].FanBarColor = Color.FromArgb(FanduinaSettings.FanDispProp[i].FanBarColorInt);
			}

			Controls.Add(Thms);
			Thms.Location = new Point(10,24 + Fans.Size.Height + 8 );
			Thms.Parent = sidePanelFrame;
			Thms.Create(FanduinaSettings.ThmsThmCount);

			for (int i=0 ; i<FanduinaSettings.ThmsThmCount ; i++)
			{
				Thms.Thm[i].FicNum = FanduinaSettings.ThmDispProp[i].FicNum;
				Thms.Thm[i].ThmNum = FanduinaSettings.ThmDispProp[i].ThmNum;
				Thms.Thm[i].ThmColor = Color.FromArgb(FanduinaSettings.ThmsTitleColorInt);
				Thms.Thm[i].ThmTextColor = Color.FromArgb(FanduinaSettings.ThmDispProp[i].ThmTextColorInt);
				Thms.Thm[i].ThmBarColor = Color.FromArgb(FanduinaSettings.ThmDispProp[i].ThmBarColorInt);
			}

			// Lays out at scale 1. SidePanelRefresh then applies the stored scale.
			SidePanelResize(1);

			originalSize = Size;

			// Polling starts only once the slots exist. DisposeFanAndThms stops it before the
			// slots go away.
			timerSidePanel.Start();
		}

		// Fan、Thmsの廃棄
		private void DisposeFanAndThms()
		{

			// FanThmのタイマーの処理を停止する。
			timerSidePanel.Stop();

			// Fan、Thmsの廃棄
			Fans.Dispose();
			Thms.Dispose();
			// Fresh empty panels are needed because CreateFanAndThms adds and fills these fields.
			Fans = new SidePanelFans();
			Thms = new SidePanelThms();
		}

		// 表示更新
		private void SidePanelRefresh()
		{
			// 表示できるファンとサーモの設定が変更になった場合は
			// FanとThmの消去と生成を行う。
			if (
				FanduinaSettings.FansFanCount != Fans.FanMax || 
				FanduinaSettings.ThmsThmCount != Thms.ThmMax )
			{
				// A rebuild reloads every slot from FanDispProp, so slot changes not yet saved
				// into settings are dropped.
				DisposeFanAndThms();
				CreateFanAndThms();
			}

			Fans.FontName = FanduinaSettings.SidePanelFontName;
			Fans.FontSize = FanduinaSettings.SidePanelFontSize;
			Fans.FanColor = Color.FromArgb(FanduinaSettings.FansTitleColorInt);
			Fans.BackColor = Color.FromArgb(FanduinaSettings.FansBackColorInt);
			Fans.FanColorSameAsTitle = FanduinaSettings.FansSameAsTitleColor;
			Fans.FanColorSameAsThm = FanduinaSettings.FansSameAsThmColor;

			Thms.FontName = FanduinaSettings.SidePanelFontName;
			Thms.FontSize = FanduinaSettings.SidePanelFontSize;
			Thms.ThmColor = Color.FromArgb(FanduinaSettings.ThmsTitleColorInt);
			Thms.BackColor = Color.FromArgb(FanduinaSettings.ThmsBackColorInt);
			Thms.ThmColorSameAsTitle = FanduinaSettings.ThmsSameAsTitleColor;

		
			Opacity = FanduinaSettings.SidePanelOpacity;
			TopMost = FanduinaSettings.SidePanelAlwaysOnTop;
			
			// Reloading from settings discards any scale left from a drag that was never
			// committed.
			resizeRate = FanduinaSettings.SidePanelResizeRate;

			SidePanelResize(resizeRate);
		}

		// TimerSidePanel 処理
		private void timerSidePanel_Tick(object sender, System.EventArgs e)
		{
			// Fires every 3000 ms, as set in InitializeComponent.
			DisplayFanconData();
		}

		// Fanconデータを表示する
		private void DisplayFanconData()
		{
			// Each slot copies its data from MainForm.Fic using its (controller, channel) pair.
			// Any exception, such as a bad index, ends the pass silently, and later slots keep
			// their old values until the next tick.
			try
			{
				for (int i=0 ; i<FanduinaSettings.FansFanCount ; i++)
				{
					int ficNum = Fans.Fan[i].FicNum;
					int fanNum = Fans.Fan[i].FanNum;

					Fans.Fan[i].FanData = MainForm.Fic[ficNum].FanData[fanNum];

					if (FanduinaSettings.FansSameAsThmColor)
					{
						// FanThm counts from 1, and the -1 turns it into the ThmNum index. For
						// example, FanThm 2 on controller 0 matches a Thm slot with FicNum 0 and
						// ThmNum 1.
						int thmNum = MainForm.Fic[ficNum].FanParam[fanNum].FanThm - 1;

						// テキストの色はThmテキスト色に合わせる
						Fans.Fan[i].FanColor = Fans.Fan[i].FanTextColor;

						// Fallback order: first the fan's own text color; the title color if that
						// equals the panel background; and finally the text color of the first Thm
						// slot showing the controlling thermistor.
						if (Fans.Fan[i].FanColor == Fans.BackColor)
						{
							// Fanのテキスト色がThmのテキスト色に合わせていて
							// Fanの背景色と同じ場合はFanのタイトル色に合わせる。
							Fans.Fan[i].FanColor = Fans.FanColor;
						}

						Fans.Fan[i].FanColorCommon = true;

						for (int j=0 ; j<Thms.ThmMax ; j++)
						{
							// Fanの制御に使われているThmのテキスト色に合わせる
							int ficNum2 = Thms.Thm[j].FicNum;
							int thmNum2 = Thms.Thm[j].ThmNum;

							if (ficNum == ficNum2 & thmNum == thmNum2)
							{
								Fans.Fan[i].FanColor = Thms.Thm[j].ThmTextColor;
								break;
							}
						}
					}
				}

				for (int i=0 ; i<FanduinaSettings.ThmsThmCount ; i++)
				{
					int ficNum = Thms.Thm[i].FicNum;
					int thmNum = Thms.Thm[i].ThmNum;

					// Thermistor values are copied the same way, with no color logic.
					Thms.Thm[i].ThmData = MainForm.Fic[ficNum].ThmData[thmNum];
				}
			}
			catch{}
		}

        // allow minimizing the borderless form
        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams createParams = base.CreateParams;
                // Adding the minimize-box style lets WindowState.Minimized work although
                // FormBorderStyle is None.
                createParams.Style = createParams.Style | WS_MINIMIZEBOX;
                return createParams;
            }
        }

		private void timerSave_Tick(object sender, EventArgs e)
		{
			SaveCurrentData();
		}


		/// <summary>
		/// Overwrites FanduinaV3.txt in the configured folder on each save tick. It writes the code
		/// name, a timestamp, a fan section and a thermistor section. A fan named CPU at 1234 rpm
		/// and 45.5 % duty becomes "  CPU    ,  1234 rpm ,  45.5 %". Failures are swallowed.
		/// </summary>
		private void SaveCurrentData()
		{
			try
			{
				if (FanduinaSettings.SaveCurrentDataEnable)
				{
					StreamWriter sw;

					sw = new StreamWriter(FanduinaSettings.SaveCurrentDataFolder + "\\FanduinaV3.txt", false);

					sw.WriteLine(MainForm.CodeName);
					sw.WriteLine(System.DateTime.Now.ToString());
					sw.WriteLine("");
					sw.WriteLine(" Fan");

					for (int i=0 ; i<FanduinaSettings.FansFanCount ; i++)
					{
						int ficNum = Fans.Fan[i].FicNum;
						int fanNum = Fans.Fan[i].FanNum;

						// This also refreshes the slot's displayed data as a side effect.
						Fans.Fan[i].FanData = MainForm.Fic[ficNum].FanData[fanNum];

						string stringFanData = "  " + MainForm.Fic[ficNum].FanData[fanNum].FanName.PadRight(6) + " , ";
						stringFanData = stringFanData + MainForm.Fic[ficNum].FanData[fanNum].FanTach.ToString("####0").PadLeft(5) + " rpm , ";
						stringFanData = stringFanData + MainForm.Fic[ficNum].FanData[fanNum].FanDuty.ToString("##0.0").PadLeft(5) + " %";

						sw.WriteLine(stringFanData);
					}
					sw.WriteLine("");
					sw.WriteLine(" Thm");

					for (int i=0 ; i<FanduinaSettings.ThmsThmCount ; i++)
					{
						int ficNum = Thms.Thm[i].FicNum;
						int thmNum = Thms.Thm[i].ThmNum;

						Thms.Thm[i].ThmData = MainForm.Fic[ficNum].ThmData[thmNum];

						string stringThmData = "  " + MainForm.Fic[ficNum].ThmData[thmNum].ThmName.PadRight(6) + " ,  ";
						stringThmData = stringThmData + MainForm.Fic[ficNum].ThmData[thmNum].ThmValue.ToString("##0.0").PadLeft(4) + " deg";

						sw.WriteLine(stringThmData);
					}


					sw.Close();
				}
			}
			catch{}
		}

		private void GetCornerPoint()
		{
			// These are screen coordinates, comparable with Control.MousePosition.
			cornerPoint[0] = new Point(Left, Top);
			cornerPoint[1] = new Point(Right, Top);
			cornerPoint[2] = new Point(Left, Bottom);
			cornerPoint[3] = new Point(Right, Bottom);
		}

		/// <summary>
		/// Returns the first corner whose ±7 px zone holds the cursor, otherwise cursorElse. With a
		/// form at (100,100)-(300,200) and the cursor at (295,196), it returns 3.
		/// </summary>
		private int GetMousePosition()
		{
			GetCornerPoint();

			Point pos = new Point(Control.MousePosition.X, Control.MousePosition.Y);

			for (int i=0 ; i<4 ; i++)
			{
				if (pos.X - cornerPoint[i].X < cursorCorner & cornerPoint[i].X - pos.X < cursorCorner &
					pos.Y - cornerPoint[i].Y < cursorCorner & cornerPoint[i].Y - pos.Y < cursorCorner)
				{
					// 見つかった場合は選択したコーナーの番号を戻す
					return i;
                }
			}

			// 見つからなかった場合は No Posistion
			return cursorElse;
		}

		//*** マウスイベント ***//

		// MouseHover時
		private void SidePanel_MouseHover(object sender, System.EventArgs e)
		{
			Mouse_Hover(sender, e);
		}

		private void Mouse_Hover(object sender, System.EventArgs e)
		{
			// The cursor shape is updated only while no resize overlay is showing.
			if (this.spAliasBmp==null | this.SpAlias.IsDisposed | this.SpAlias==null)
			{
				//** エイリアスの背景表示がされていない時のみ **//
						
				mousePosition = GetMousePosition();

				// Corners 0 and 3 share the NW-SE diagonal, and corners 1 and 2 share NE-SW.
				// Anywhere else means a move.
				if (mousePosition == 0 | mousePosition == 3)
				{
					this.Cursor = System.Windows.Forms.Cursors.SizeNWSE;
				}
				else
				{
					if (mousePosition == 1 | mousePosition == 2)
					{
						this.Cursor = System.Windows.Forms.Cursors.SizeNESW;
					}
					else
					{
						this.Cursor = System.Windows.Forms.Cursors.SizeAll;
					}
				}
            }
		}

		// MouseDown時
		void SidePanel_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Mouse_Down(sender, e);
		}
		void Logo_FanduinaV3_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Mouse_Down(sender, e);
		}

		private void Mouse_Down(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// Before the first corner drag spAliasBmp is null, so the catch absorbs that cleanup
			// attempt.
			if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
			{
				try
				{
					// 表示中の画面が有ったら消す

					this.SpAlias.Dispose();
					this.spAliasBmp.Dispose();
				}
				catch
				{}


				// Grab point in the client coordinates of the control that was pressed. Mouse_Move
				// measures move offsets against it.
				this.mousePoint = new Point(e.X, e.Y);
				mousePosition = GetMousePosition();

				// For a corner grab, the form is drawn into a bitmap and shown as a topmost
				// overlay at the same bounds, and the real form is faded to half its opacity.
				// Mouse_Move resizes only the overlay.
				if (mousePosition != 4)
				{
					// サイズ調整時

					// 背景エイリアス表示用の画面定義、呼び出し
					this.SpAlias = new SidePanelAlias();

					// Form背景のBitmap化
					spAliasBmp = new Bitmap(this.Width, this.Height);						
					this.DrawToBitmap(spAliasBmp, new Rectangle(0, 0, this.Width, this.Height));

					// Form背景 To 背景エイリアスの設定
					Color bgPixel = this.spAliasBmp.GetPixel(0, 0);
					this.spAliasBmp.MakeTransparent(bgPixel);
					this.SpAlias.BackgroundImage = this.spAliasBmp;
					this.SpAlias.BackColor = bgPixel;
					this.SpAlias.TransparencyKey = bgPixel;

					// 背景エイリアス設定の反映
					this.SpAlias.Size = this.Size;
					this.SpAlias.Location = this.Location;
					this.SpAlias.TopMost = true;

					// 背景エイリアスの表示
					this.SpAlias.Show();

					// Formの透過度を半分にする
					this.Opacity = this.Opacity * 0.5;
				}
			}
		}


		// MouseUp時
		void SidePanel_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Mouse_Up(sender,e);
		}
		void Logo_FanduinaV3_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Mouse_Up(sender,e);
		}
		private void Mouse_Up(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// The opposite corner is read from cornerPoint as captured at mouse down, so it stays
			// fixed. With the anchor at (300,200) and a new size of 150×75, corner 0 gives
			// Location (150,125).
			if (mousePosition != 4)
			{
				// サイズ調整時

				try
				{
					SidePanelResize(resizeRate);

					this.Location = new Point(cornerPoint[3-mousePosition].X + this.Size.Width * cornerToLocationX[mousePosition],
											  cornerPoint[3-mousePosition].Y + this.Size.Height * cornerToLocationY[mousePosition]);

					SpDialog.ResizeRate = resizeRate;
					// Restores the opacity that Mouse_Down halved.
					this.Opacity = FanduinaSettings.SidePanelOpacity;

					// ResizeRate と Location の記憶
                    FanduinaSettings.SidePanelResizeRate = resizeRate;

					FanduinaSettings.SidePanelLocation = Location;
				}
				catch
				{}
			}
			else
			{
                // Snap を適用する場合は適用する
				if (FanduinaSettings.SidePanelSnapToEdge)
				{
					// Each edge snaps within 10 px, left before right and top before bottom. On a
					// 1920-wide screen, Left=7 becomes 0, and Right=1915 becomes Left=1920-Width.
					Rectangle screenBounds = System.Windows.Forms.Screen.GetBounds(this);

					if (this.Left <= screenBounds.Left + 10)
					{
						this.Left = screenBounds.Left;
					}
					else if (this.Right >= screenBounds.Right - 10)
					{
						this.Left = screenBounds.Right - this.Size.Width;
					}

					if (this.Top <= screenBounds.Top + 10)
					{
						this.Top = screenBounds.Top;
					}
					else if (this.Bottom >= screenBounds.Bottom - 10)
					{
						this.Top = screenBounds.Bottom - this.Size.Height;
					}
				}

				FanduinaSettings.SidePanelLocation = Location;
			}


			// The overlay is torn down after every release, whether or not one was created.
			try
			{
				//表示中の画面が有ったら消す
				this.SpAlias.Dispose();
				this.spAliasBmp.Dispose();
			}
			catch
			{}
		}

		// MouseMove時
		void SidePanel_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Mouse_Move(sender, e);
		}
		void Logo_FanduinaV3_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Mouse_Move(sender, e);
		}
		/// <summary>
		/// Resize scale is the cursor's distance from the anchor divided by the current size,
		/// taking the smaller axis to keep the aspect ratio. For 200×100 and a cursor offset of
		/// (240,70): X=1.2 and Y=0.7, so the factor is 0.7.
		/// </summary>
		private void Mouse_Move(object sender, MouseEventArgs e)
		{
			if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
			{
				//Formの移動

				if (mousePosition != 4)
				{
					//Form サイズ変更

					if (e.X != mousePoint.X | e.Y != mousePoint.Y)
					{
						//リサイズ処理

						double resizeX = System.Math.Abs((double)(Control.MousePosition.X - cornerPoint[3-mousePosition].X) / this.Size.Width);
						double resizeY = System.Math.Abs((double)(Control.MousePosition.Y - cornerPoint[3-mousePosition].Y) / this.Size.Height);

						double resize = resizeX;
						if (resizeY < resize)
						{
							resize = resizeY;
						}
						
						// The factor is relative to the stored scale. The absolute scale is
						// clamped at 0.7, and the factor is recomputed to match the clamp.
						resizeRate = resize * FanduinaSettings.SidePanelResizeRate;

						if (resizeRate < 0.7)
						{
							resizeRate = 0.7;
							resize = resizeRate / FanduinaSettings.SidePanelResizeRate;
						}

						//背景エイリアスのリサイズ
						this.SpAlias.Size = new Size((int)(this.Size.Width * resize), (int)(this.Size.Height * resize));
						this.SpAlias.Location = new Point(cornerPoint[3-mousePosition].X + this.SpAlias.Size.Width * cornerToLocationX[mousePosition],
														  cornerPoint[3-mousePosition].Y + this.SpAlias.Size.Height * cornerToLocationY[mousePosition]);
					}
				}
				else
				{
					//Formの移動
					this.Left = this.Left + (e.X - mousePoint.X);
					this.Top = this.Top + (e.Y - mousePoint.Y);
				}
			}
			else
			{
				// マウスボタンが押されていない時
				System.EventArgs ev = null;
				// With no button held, movement only updates the cursor shape, and Mouse_Hover
				// ignores the null args.
				Mouse_Hover(sender,ev);
			}
		}

		// MouseEnterイベントのハンドラ
		// マウスが入った時の処理
		private void SidePanel_MouseEnter(object sender, System.EventArgs e)
		{
			// マウスオーバー時の非表示処理がONになっていて、
			// 且つ CTRLキーを押していない場合は
			if (FanduinaSettings.SidePanelMouseOverInvisible & (Control.ModifierKeys & Keys.Control) != Keys.Control)
			{
				// 非表示処理
				this.Visible = false;
				// Holding Ctrl while entering keeps the panel visible.
				this.timerMouseOver.Stop();
				this.timerMouseOver.Enabled = false;
			}
		}


		// MouseLeaveイベントのハンドラ
		// マウスカーソルがForm外に出た～時の処理
		private void SidePanel_MouseLeave(object sender, System.EventArgs e)
		{

			if (FanduinaSettings.SidePanelMouseOverInvisible == true)
			{
				// マウスオーバー再表示の為の処理

				//ミリ秒に直し、インターバルに設定する
				this.timerMouseOver.Interval = (int)(FanduinaSettings.SidePanelMouseOverInvisibleTimer * 1000);

				// The setting is in seconds, so 2.5 becomes 2500 ms.
				this.timerMouseOver.Enabled = true;
				this.timerMouseOver.Start();
			}
		}

		// Tick イベントのハンドラ
		// 指定時間後の処理
		private void timerMouseOver_Tick(object sender, System.EventArgs e)
		{
			// 現在のマウスカーソルの位置を取得する。
			Point pos = new Point(Control.MousePosition.X, Control.MousePosition.Y);


			// マウス差分距離
			int distance = 50;

			// マウス位置が枠の外 + 差分距離外ならば
			if (pos.X < this.Left - distance | 
				pos.X > this.Right + distance |
				pos.Y < this.Top - distance |
				pos.Y > this.Bottom + distance)
			{
				// 再表示処理
				this.timerMouseOver.Stop();
				this.timerMouseOver.Enabled = false;
				this.Visible = true;
				// The panel reappears only once the cursor is more than 50 px outside its bounds,
				// and readings refresh at once without waiting for the 3-second tick.
				DisplayFanconData();
			}
		}


		// 設定ウインドウ表示
		public void sidePanelConfig_Click(object sender, System.EventArgs e)
		{
			// Each click opens a new modeless dialog. Apply triggers SidePanelRefresh, and closing
			// disposes the dialog.
			SpDialog = new SidePanelConfigDialog();
			SpDialog.Show();
			SpDialog.FormClosed += SpDialog_Close;
			SpDialog.ApplyClicked += SpDialog_Apply;
		}

		// 最小化Menu選択時　最小化表示を行う
		private void minimizeMenu_Click(object sender, System.EventArgs e)
		{
			WindowState = System.Windows.Forms.FormWindowState.Minimized;

			if (!FanduinaSettings.SidePanelShowInTaskBar)
			{
				// When taskbar display is off, the panel is hidden as well as minimized.
				Hide();
			}
		}

		// メニューからREADMEファイルを表示させるイベント
		private void readMeFile_Click(object sender, EventArgs e)
		{
			try
			{
				// WORDPAD で起動させる。

				Process.Start(@"Wordpad", Resources.ReadmeFileName);
			}
			catch
			{
				// WORDPAD で起動出来なかった時

				MessageBox.Show(Resources.ErrWordPadStart, Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop);
			}
		}

		// FanduinaV3終了Menu選択時
		private void exitFanduinaV3_Click(object sender, EventArgs e)
		{
			// Form.Closeが呼び出されると終了処理が実行される。
			FanDispPropSave();
			ThmDispPropSave();

			// Both save calls run before Close, so FanduinaSettings holds the current slot numbers
			// and colors by the time the form closes.
			Close();
		}


		// コントローラー設定を選択した時
		private void controllerSettings_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
		{
			// 選ばれた項目を数字に変換
			int ficNum = Convert.ToInt32(e.ClickedItem.Text);

			// 表示させる
			MainForm.Fic[ficNum].Show();
		}

		private void SpDialog_Apply(object sender, EventArgs e)
		{
			SidePanelRefresh();
		}

		private void SpDialog_Close(object sender, EventArgs e)
		{
			SpDialog.Dispose();
			System.GC.Collect();
		}

		private void saveCurrentData_Click(object sender, EventArgs e)
		{
			// Closing this dialog re-applies the save timer from the updated settings.
			ScdConfig = new SaveCurrentDataSettingDialog();
			ScdConfig.Show();
			ScdConfig.FormClosed += ScdConfig_Close;
		}

		private void ScdConfig_Close(object sender, EventArgs e)
		{
			ScdConfigTimerApply();
		}

		/// <summary>
		/// Also runs from Load, where ScdConfig is still the instance created with the field and
		/// was never shown. The interval is in seconds, so 30 becomes 30000 ms.
		/// </summary>
		private void ScdConfigTimerApply()
		{
			if (FanduinaSettings.SaveCurrentDataEnable)
			{
				this.timerSave.Enabled = true;
				this.timerSave.Interval = FanduinaSettings.SaveCurrentDataInterval * 1000;
				this.timerSave.Start();
			}
			else
			{
				this.timerSave.Enabled = false;
				this.timerSave.Stop();
			}

			ScdConfig.Dispose();
			System.GC.Collect();
		}

		/// <summary>
		/// components owns the three timers and the context menu.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// The form and the frame share all six mouse handlers. The logo only forwards down, move
		/// and up, so hovering over the logo changes no cursor and leaves the panel visible.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new Container();
			ComponentResourceManager resources = new ComponentResourceManager(typeof(SidePanel));
			this.Logo_FanduinaV3 = new PictureBox();
			this.timerMouseOver = new Timer(this.components);
			this.colorDialog1 = new ColorDialog();
			this.timerSidePanel = new Timer(this.components);
			this.sidePanelMenu = new ContextMenuStrip(this.components);
			this.controllerSettings = new ToolStripMenuItem();
			this.sidePanelConfig = new ToolStripMenuItem();
			this.saveCurrentData = new ToolStripMenuItem();
			this.minimize = new ToolStripMenuItem();
			this.readMeFile = new ToolStripMenuItem();
			this.exitFanduinaV3 = new ToolStripMenuItem();
			this.sidePanelFrame = new PictureBox();
			this.timerSave = new Timer(this.components);
			((ISupportInitialize)this.Logo_FanduinaV3).BeginInit();
			this.sidePanelMenu.SuspendLayout();
			((ISupportInitialize)this.sidePanelFrame).BeginInit();
			this.SuspendLayout();

			// Logo_FanduinaV3
			resources.ApplyResources(this.Logo_FanduinaV3, "Logo_FanduinaV3");
			this.Logo_FanduinaV3.Name = "Logo_FanduinaV3";
			this.Logo_FanduinaV3.TabStop = false;
			this.Logo_FanduinaV3.MouseDown += new MouseEventHandler(this.Logo_FanduinaV3_MouseDown);
			this.Logo_FanduinaV3.MouseMove += new MouseEventHandler(this.Logo_FanduinaV3_MouseMove);
			this.Logo_FanduinaV3.MouseUp += new MouseEventHandler(this.Logo_FanduinaV3_MouseUp);

			// timerMouseOver
			this.timerMouseOver.Tick += new EventHandler(this.timerMouseOver_Tick);

			// timerSidePanel
			this.timerSidePanel.Interval = 3000;
			this.timerSidePanel.Tick += new EventHandler(this.timerSidePanel_Tick);

			// sidePanelMenu
			resources.ApplyResources(this.sidePanelMenu, "sidePanelMenu");
			this.sidePanelMenu.Items.AddRange(new ToolStripItem[] {
				this.controllerSettings,
				this.sidePanelConfig,
				this.saveCurrentData,
				this.minimize,
				this.readMeFile,
				this.exitFanduinaV3});
			this.sidePanelMenu.Name = "sidePanelMenu";
			this.sidePanelMenu.ShowImageMargin = false;
			this.sidePanelMenu.ShowItemToolTips = false;

			// controllerSettings
			this.controllerSettings.DisplayStyle = ToolStripItemDisplayStyle.Text;
			this.controllerSettings.Name = "controllerSettings";
			resources.ApplyResources(this.controllerSettings, "controllerSettings");
			this.controllerSettings.DropDownItemClicked += new ToolStripItemClickedEventHandler(this.controllerSettings_DropDownItemClicked);

			// sidePanelConfig
			this.sidePanelConfig.DisplayStyle = ToolStripItemDisplayStyle.Text;
			this.sidePanelConfig.Name = "sidePanelConfig";
			resources.ApplyResources(this.sidePanelConfig, "sidePanelConfig");
			this.sidePanelConfig.Click += new EventHandler(this.sidePanelConfig_Click);

			// saveCurrentData
			this.saveCurrentData.DisplayStyle = ToolStripItemDisplayStyle.Text;
			this.saveCurrentData.Name = "saveCurrentData";
			resources.ApplyResources(this.saveCurrentData, "saveCurrentData");
			this.saveCurrentData.Click += new EventHandler(this.saveCurrentData_Click);

			// minimize
			this.minimize.DisplayStyle = ToolStripItemDisplayStyle.Text;
			this.minimize.Name = "minimize";
			resources.ApplyResources(this.minimize, "minimize");
			this.minimize.Click += new EventHandler(this.minimizeMenu_Click);

			// readMeFile
			this.readMeFile.DisplayStyle = ToolStripItemDisplayStyle.Text;
			this.readMeFile.Name = "readMeFile";
			resources.ApplyResources(this.readMeFile, "readMeFile");
			this.readMeFile.Click += new EventHandler(this.readMeFile_Click);

			// exitFanduinaV3
			this.exitFanduinaV3.DisplayStyle = ToolStripItemDisplayStyle.Text;
			this.exitFanduinaV3.Name = "exitFanduinaV3";
			resources.ApplyResources(this.exitFanduinaV3, "exitFanduinaV3");
			this.exitFanduinaV3.Click += new EventHandler(this.exitFanduinaV3_Click);

			// sidePanelFrame
			this.sidePanelFrame.BackColor = Color.Black;
			resources.ApplyResources(this.sidePanelFrame, "sidePanelFrame");
			this.sidePanelFrame.Name = "sidePanelFrame";
			this.sidePanelFrame.TabStop = false;
			this.sidePanelFrame.MouseDown += new MouseEventHandler(this.SidePanel_MouseDown);
			this.sidePanelFrame.MouseEnter += new EventHandler(this.SidePanel_MouseEnter);
			this.sidePanelFrame.MouseLeave += new EventHandler(this.SidePanel_MouseLeave);
			this.sidePanelFrame.MouseHover += new EventHandler(this.SidePanel_MouseHover);
			this.sidePanelFrame.MouseMove += new MouseEventHandler(this.SidePanel_MouseMove);
			this.sidePanelFrame.MouseUp += new MouseEventHandler(this.SidePanel_MouseUp);

			// timerSave
			this.timerSave.Interval = 30000;
			this.timerSave.Tick += new EventHandler(this.timerSave_Tick);

			// SidePanel
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.AutoValidate = AutoValidate.EnableAllowFocusChange;
			this.BackColor = Color.FromArgb(64, 0, 0);
			this.ContextMenuStrip = this.sidePanelMenu;
			this.ControlBox = false;
			this.Controls.Add(this.Logo_FanduinaV3);
			this.Controls.Add(this.sidePanelFrame);
			this.Cursor = Cursors.SizeAll;
			this.FormBorderStyle = FormBorderStyle.None;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SidePanel";
			this.ShowInTaskbar = false;
			this.TransparencyKey = Color.FromArgb(64, 0, 0);
			this.MouseDown += new MouseEventHandler(this.SidePanel_MouseDown);
			this.MouseEnter += new EventHandler(this.SidePanel_MouseEnter);
			this.MouseLeave += new EventHandler(this.SidePanel_MouseLeave);
			this.MouseHover += new EventHandler(this.SidePanel_MouseHover);
			this.MouseMove += new MouseEventHandler(this.SidePanel_MouseMove);
			this.MouseUp += new MouseEventHandler(this.SidePanel_MouseUp);
			((ISupportInitialize)this.Logo_FanduinaV3).EndInit();
			this.sidePanelMenu.ResumeLayout(false);
			((ISupportInitialize)this.sidePanelFrame).EndInit();
			this.ResumeLayout(false);
		}
	}
}
