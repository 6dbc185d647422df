/*
 * Runs as a hidden host form. On load it reads the XML settings, sets the UI culture and creates
 * one FanduinoInterface form per configured controller, each connected to its port and kept
 * hidden. It then builds the side panel and the tray menu. Two timers drive it: one every 10 s
 * triggers the external thermometer enumeration, and the other rotates through the thermometers
 * marked for overlay, drawing the rounded temperature onto the tray icon and the side panel's
 * icon. Controller alarms become balloon tips and sounds. The exit button, the tray Exit item and
 * closing the side panel all save the settings and end the process.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using System.Xml;
using System.IO;
using System.Threading;
using System.Media;
using System.Text;
using System.Globalization;


namespace FanduinaV3CS
{
    public partial class MainForm : Form
    {
        //コードネーム
        public static string CodeName = "FanduinaV3.3";

        //ファンドライブ 設定
        public static FanduinaSettings fanduinaSettings = new FanduinaSettings();
        //ファンドライブ コントローラー
        public static FanduinoInterface[] Fic = new FanduinoInterface[4];
        //スピードコントローラー最大値
        public const int FicFanMax = 6;
        //サーモメーター最大値(内臓4＋外部2　合計6)
        public const int FicThmMax = 6;
        public const int FicThpMax = 6;
        /// <summary>
        /// Thermometer indices 0 to 3 are internal and 4 to 5 external; an external index is
        /// rebased by subtracting 4, so thmNum 5 reads ExpThmParam[1].
        /// </summary>
        public const int FicImpThmMax = 4;
        public const int FicExpThmMax = 2;

        //サイドパネル
        public static SidePanel SidePanel;

        /// <summary>
        /// The icons load at type initialization from paths relative to the working directory.
        /// OrgIcon is the plain icon and the base for the taskbar overlay; LightIcon is the base
        /// for the tray overlay.
        /// </summary>
        private static Icon OrgIcon = new Icon("Ram_Drive.ico", 128, 128);
        private static Icon LightIcon = new Icon("Ram_Drive_tray.ico", 128, 128);

        /// <summary>
        /// Index of the overlay entry last shown; it persists between ticks so each tick resumes
        /// the rotation after it.
        /// </summary>
        private Int32 currentThmNum;

        //フォーム実行時処理
        public MainForm()
        {
            InitializeComponent();
            //フォーム描画直前処理
            this.Load += MainForm_Load;
        }
        //フォーム表示の直前の処理
        private void MainForm_Load(object sender, EventArgs e)
        {
            Application.DoEvents();
            //最初はタスクバーに表示せず、サイドウインドウのみ
            this.ShowInTaskbar = false;
            this.WindowState = FormWindowState.Minimized;
            this.Hide();
            //機器設定ファイルの読み込み
            SettingsLoad();

            //UIカルチャを設定に合わせる
            Thread.CurrentThread.CurrentUICulture = new CultureInfo(FanduinaSettings.Culture);

            //ファンドライブ機器ステータス準備。
            FicCreate();

            //サイドパネル準備
            SidePanelCreate();
            // Closing the side panel ends the whole program, not just the panel.
            SidePanel.Closed += MainFormClose;
            
            //Tasktrayアイコンメニューにコントローラーボタンを準備
            ToolStripMenuItem ficMenu = new ToolStripMenuItem();
            // Each item's text is the controller index, which
            // controllerSettingMenu_DropDownItemClicked parses back to find the form.
            for (int cnt = 0; cnt < FanduinaSettings.FicMax; cnt++)
            {
                ficMenu = new ToolStripMenuItem(cnt.ToString());
                controllerSettingsMenu.DropDownItems.Add(ficMenu);
            }
            //サイドパネル表示メニューを初期設定
            SidePanel.ShowInTaskbar = FanduinaSettings.SidePanelShowInTaskBar;

            //サイドパネルの表示メニュー処理初期化
            if (FanduinaSettings.SidePanelStartMinimize == true)
            {
                SidePanel.WindowState = FormWindowState.Minimized;
            }
            else
            {
                SidePanel.WindowState = FormWindowState.Normal;
            }
            // One enumeration runs immediately instead of waiting for the first 10 s tick.
            ExThermoClass.ExThermoEnumEventTimerAction(this, null);

            //トレイメニューのサブメニュー初期化
            tempIconOverlayMenu.DropDown.MouseLeave += tempIconOverlayMenu_DropDown_MouseLeave;
            // These handlers restore AutoClose, which the submenu click handlers switch off.
            showIconInTaskbar.DropDown.MouseLeave += showIconInTaskbar_DropDown_MouseLeave;
        }

        //SidepanelのCreate処理
        private void SidePanelCreate()
        {
            // The panel is shown once so its window exists, then hidden when it should start
            // minimized; MainForm_Load later also sets its WindowState.
            SidePanel = new SidePanel();
            // Set before the window exists: changing it later makes Mono recreate the window.
            SidePanel.ShowInTaskbar = FanduinaSettings.SidePanelShowInTaskBar;
            //一旦のサイドパネルの作成
            SidePanel.Show();
            if (FanduinaSettings.SidePanelStartMinimize == true)
            {
                SidePanel.Hide();
            }
        }

        //FicのCreate処理
        private void FicCreate()
        {
            // Fic has four slots, so FicMax must not exceed 4 and each FicProp entry must exist up
            // to FicMax.
            for (int cnt = 0; cnt < FanduinaSettings.FicMax; cnt++)
            {
                Fic[cnt] = new FanduinoInterface();
                Fic[cnt].Owner = this;
                Fic[cnt].FicNum = cnt;
                Fic[cnt].PortName = FanduinaSettings.FicProp[cnt].PortName;
                Fic[cnt].PortConnect();
                // Showing the form fully transparent and hiding it at once creates its window
                // without it appearing; opacity is then restored so a later Show is visible.
                Fic[cnt].Opacity = 0;        //透明化
                Fic[cnt].Show();
                Fic[cnt].Hide();              //非表示化
                Fic[cnt].Opacity = 1.0;      //もとに戻す。
                // Both alarm events from every controller go to the balloon and sound handlers
                // below.
                Fic[cnt].AlarmFanEvent += FicFan_Alarm;
                Fic[cnt].AlarmThmEvent += FicThm_Alarm;
            }
        }

        //Settigsファイルへの書き出し
        private void SettingsSave()
        {
            try
            {
                //Settingsフォルダ中のSettings.xmlファイルにアクセス
                string settingsFile = "Settings\\Settings.xml";

                // The fanduinaSettings instance is written to Settings\Settings.xml, relative to
                // the working directory, as indented UTF-8. Any failure, such as a missing folder,
                // only shows a warning, and the exit continues.
                XmlSerializer serializer = new XmlSerializer(typeof(FanduinaSettings));
                //書き込むxmlファイルの環境設定。
                XmlWriterSettings settings = new XmlWriterSettings();
                settings.Encoding = Encoding.UTF8;     //文字コード指定。
                settings.Indent = true;                //改行するかどうか。
                settings.IndentChars = "    ";         //インデント使用時の文字列。
                XmlWriter writer = XmlWriter.Create(settingsFile, settings);
                serializer.Serialize(writer, fanduinaSettings);
                writer.Close();
            }
            catch
            {
                MessageBox.Show(Properties.Resources.ErrSettingsSave, Properties.Resources.WarningMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        //Settigsファイルからの読み込み
        private void SettingsLoad()
        {
            try
            {
                //Settingsフォルダ中のSettings.xmlファイルにアクセス
                string settingsFile = "Settings\\Settings.xml";

                // If the file is missing or cannot be deserialized, a warning is shown and
                // fanduinaSettings keeps the instance it held before.
                XmlSerializer serializer = new XmlSerializer(typeof(FanduinaSettings));
                using (FileStream fs = new FileStream(settingsFile, FileMode.Open))
                {
                    fanduinaSettings = (FanduinaSettings)serializer.Deserialize(fs);
                }
            }
            catch
            {
                MessageBox.Show(Properties.Resources.ErrSettingsLoad, Properties.Resources.WarningMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        //サイドパネル(メインフォーム)の終了時処理
        private void MainFormClose(object sender, EventArgs e)
        {
            FanduinaV3Exit();
        }

        //メインフォームの閉じるボタン処理
        private void buttonExit_Click(object sender, EventArgs e)
        {
            FanduinaV3Exit();
        }

        //プログラムの終了処理
        private void FanduinaV3Exit()
        {
            //ファンドライブの終了処理
            SettingsSave();
            // Mono's NotifyIcon does not join the form's components: left to its finalizer, it
            // waits for the tray at shutdown and the process never ends.
            notifyIconFanduina.Dispose();
            Dispose();
            Application.Exit();
        }


        //タスクトレイアイコンのメニューボタンの有効無効化、チェックマーク処理
        private void contextMenuNotiFyIcon_Opening(object sender, CancelEventArgs e)
        {
            // The submenus are rebuilt each time the tray menu opens so their check marks follow
            // the current settings; any exception is swallowed and the menu still opens.
            try
            {
                //オーバーレイメニュー表示再設定
                tempIconOverlayMenuSet();
                showIconInTaskbarCheckSet();
            }
            catch
            {
                return;
            }

        }

        //タスクトレイ＞サイドパネル/ボタンクリック
        private void showSidePanel_Click(object sender, EventArgs e)
        {
            //サイドパネルがもし画面外に表示させていれば、画面内に位置させる
            SidePanel.Show();
            SidePanel.WindowState = FormWindowState.Normal;
            SidePanel.BringToFront();
            // The bounds are those of the screen holding MainForm. Only one edge per axis is
            // corrected: with a width of 1920, a panel width of 200 and Right at 2000, Left
            // becomes 1720.
            int height = Screen.GetBounds(this).Height;
            int width = Screen.GetBounds(this).Width;
            if (SidePanel.Left <= 0)
            {
                SidePanel.Left = 0;
            }
            else if (SidePanel.Right >= width)
            {
                SidePanel.Left = width - SidePanel.Size.Width;
            }
            if (SidePanel.Top <= 0)
            {
                SidePanel.Top = 0;
            }
            else if (SidePanel.Bottom >= height)
            {
                SidePanel.Top = height - SidePanel.Size.Height;
            }
        }

        //サイドパネルの設定
        private void sidePanelConfig_Click(object sender, EventArgs e)
        {
            // This delegates to the side panel's own public handler.
            SidePanel.sidePanelConfig_Click(sender, e);
        }

        //タスクトレイ＞コントローラー設定/ボタンクリック
        private void controllerSettingMenu_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            try
            {
                // The text is the index written when the menu was built. A non-numeric text, an
                // index beyond the array or any other exception is swallowed, and an empty slot
                // opens nothing.
                int ficNum = Convert.ToInt32(e.ClickedItem.Text);
                if (Fic[ficNum] != null)
                {
                    Fic[ficNum].Show();
                }
            }
            catch
            {
                return;
            }

        }

        //タスクトレイ＞Exit!/ボタンクリック
        private void exitFanduinaV3_Click(object sender, EventArgs e)
        {
            FanduinaV3Exit();
        }
        #region TemperatureIconOverlay
        //タスクトレイ＞温度オーバーレイ表示/ボタンクリック
        private void tempIconOverlayMenu_Click(object sender, EventArgs e)
        {
            //オーバーレイメニュー表示再設定
            tempIconOverlayMenuSet();
        }

        //タスクトレイ/温度オーバーレイ表示メニューアイテムをクリック
        private void tempIconOverlayMenu_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            try
            {
                // Turning AutoClose off keeps the menu open across several toggles until the
                // pointer leaves the submenu.
                tempIconOverlayMenu.DropDown.AutoClose = false;
                contextMenuNotiFyIcon.AutoClose = false;
                ToolStripMenuItem menuItem = new ToolStripMenuItem();
                // The item's position equals its ThmDispProp index, because tempIconOverlayMenuSet
                // adds items in that order.
                int itemIndex = tempIconOverlayMenu.DropDownItems.IndexOf(e.ClickedItem);
                menuItem = (ToolStripMenuItem)tempIconOverlayMenu.DropDownItems[itemIndex];
                // The flag is set from the item's Checked state at the time of the event; the
                // rebuild after it makes the check marks match the stored flags.
                FanduinaSettings.ThmDispProp[itemIndex].ThmIconOverlay = !menuItem.Checked;
                //オーバーレイメニュー表示再設定
                tempIconOverlayMenuSet();
            }
            catch
            {
                return;
            }

        }

        //タスクトレイ/温度オーバーレイ表示メニュー＞ドロップダウン外の周辺でマウスシャドウ処理後
        private void tempIconOverlayMenu_DropDown_MouseLeave(object sender, EventArgs e)
        {
            try
            {
                tempIconOverlayMenu.DropDown.AutoClose = true;
                contextMenuNotiFyIcon.AutoClose = true;
            }
            catch
            {
                return;
            }
        }

        //タスクトレイ/温度オーバーレイ表示メニュー更新処理
        //MainFormからのLoad時、およびToolstripメニューがDrop.Downする時に呼ばれる
        private void tempIconOverlayMenuSet()
        {
            try
            {
                ToolStripMenuItem item = new ToolStripMenuItem();
                // The items are rebuilt from scratch, one per ThmDispProp entry, with text such as
                // "2:" followed by that thermometer's name. An exception stops the loop and leaves
                // only the items added so far.
                tempIconOverlayMenu.DropDownItems.Clear();
                for (int cnt = 0; cnt < FanduinaSettings.ThmsThmCount; cnt++)
                {
                    int ficNum = FanduinaSettings.ThmDispProp[cnt].FicNum;
                    int thmNum = FanduinaSettings.ThmDispProp[cnt].ThmNum;
                    item = new ToolStripMenuItem(cnt.ToString() + ":" + Fic[ficNum].ThmData[thmNum].ThmName);
                    item.Checked = FanduinaSettings.ThmDispProp[cnt].ThmIconOverlay;
                    item.CheckOnClick = true;
                    tempIconOverlayMenu.DropDownItems.Add(item);
                }
                tempIconOverlayMenu.Available = true;
            }
            catch
            {
                return;
            }
        }

        //タスクトレイアイコンをクリックした時。
        private void showIconInTaskbar_Click(object sender, EventArgs e)
        {
            showIconInTaskbarCheckSet();
        }

        //タスクトレイ/タスクバーにアイコン表示メニューアイテムをクリック
        private void showIconInTaskbar_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            try
            {
                showIconInTaskbar.DropDown.AutoClose = false;
                contextMenuNotiFyIcon.AutoClose = false;

                // Position 0 is "ON" and any other position is "OFF", matching the order
                // showIconInTaskbarCheckSet adds them in.
                if (showIconInTaskbar.DropDownItems.IndexOf(e.ClickedItem) == 0)
                {
                    //ON！をクリック
                    FanduinaSettings.SidePanelShowInTaskBar = true;
                }
                else
                {
                    //OFF！をクリック
                    FanduinaSettings.SidePanelShowInTaskBar = false;
                }
                //オーバーレイメニュー表示再設定
                showIconInTaskbarCheckSet();
            }
            catch
            {
                return;
            }
        }

        //タスクトレイ/タスクバーにアイコン表示メニュー＞ドロップダウン外の周辺でマウスシャドウ処理後
        private void showIconInTaskbar_DropDown_MouseLeave(object sender, EventArgs e)
        {
            try
            {
                showIconInTaskbar.DropDown.AutoClose = true;
                contextMenuNotiFyIcon.AutoClose = true;
                // The taskbar setting is applied to the side panel only when the pointer leaves
                // the submenu, not on each click.
                // Mono recreates a shown form's window on a change and would leave the old windows
                // of nested controls behind, so the panel's controls are detached meanwhile.
                if (SidePanel.ShowInTaskbar != FanduinaSettings.SidePanelShowInTaskBar)
                {
                    // The controls are copied into an array before Clear, so the same instances
                    // are added back in their original order.
                    Control[] parts = new Control[SidePanel.Controls.Count];
                    SidePanel.Controls.CopyTo(parts, 0);
                    SidePanel.Controls.Clear();
                    SidePanel.ShowInTaskbar = FanduinaSettings.SidePanelShowInTaskBar;
                    SidePanel.Controls.AddRange(parts);
                }
            }
            catch
            {
                return;
            }
        }

        //タスクトレイ/タスクバーにアイコン表示メニュー更新処理
        //MainFormからのLoad時、およびToolstripメニューがDrop.Downする時に呼ばれる
        private void showIconInTaskbarCheckSet()
        {
            try
            {
                ToolStripMenuItem item = new ToolStripMenuItem();
                // Exactly one of the two items ends up checked, according to
                // SidePanelShowInTaskBar.
                showIconInTaskbar.DropDownItems.Clear();
                item = new ToolStripMenuItem("ON");
                if (FanduinaSettings.SidePanelShowInTaskBar == true)
                {
                    item.Checked = true;
                }
                else
                {
                    item.Checked = false;
                }
                item.CheckOnClick = true;
                showIconInTaskbar.DropDownItems.Add(item);
                item = new ToolStripMenuItem("OFF");
                if (FanduinaSettings.SidePanelShowInTaskBar == false)
                {
                    item.Checked = true;
                }
                else
                {
                    item.Checked = false;
                }
                item.CheckOnClick = true;
                showIconInTaskbar.DropDownItems.Add(item);
                showIconInTaskbar.Available = true;
            }
            catch
            {
                return;
            }
        }

        //タスクトレイアイコンをダブルクリックした時。
        private void notifyIconFanduina_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                // A double click toggles the panel: a minimized panel is restored and moved on
                // screen; otherwise it is minimized, and also hidden when it has no taskbar
                // button.
                if (SidePanel.WindowState == FormWindowState.Minimized)
                {
                    showSidePanel_Click(sender, e);
                }
                else
                {
                    SidePanel.WindowState = FormWindowState.Minimized;
                    if (FanduinaSettings.SidePanelShowInTaskBar == false)
                    {
                        SidePanel.Hide();
                    }
                }
            }
            catch
            {
                return;
            }
        }
        #endregion

        //アイコンへのオーバーレイ表示処理　その１、通知カーソル
        //ビットマップイメージを作成して上書きし、さらにアイコンにして置換する。


        [System.Runtime.InteropServices.DllImport("user32")]
        extern static bool DestroyIcon(IntPtr hIcon);        //Iconを捨てる準備

        private void ShowThmOnTasktrayIcon(int dispThmNum)
        {
            try
            {
                // Any out-of-range index, including -1, restores the plain icon and text;
                // timerIcon_Tick passes -1 to mean no overlay.
                if (dispThmNum < 0 || dispThmNum >= FanduinaSettings.ThmsThmCount)
                {
                    notifyIconFanduina.Icon = OrgIcon;
                    notifyIconFanduina.Text = "FanduinaV3";
                }
                else
                {
                    int ficNum = FanduinaSettings.ThmDispProp[dispThmNum].FicNum;
                    int thmNum = FanduinaSettings.ThmDispProp[dispThmNum].ThmNum;
                    int textColor = FanduinaSettings.ThmDispProp[dispThmNum].ThmTextColorInt;

                    // Adding 0.5 and truncating rounds half up for positive readings: 41.6 gives
                    // 42, 41.4 gives 41.
                    Int32 showTemp = (Int32)(Fic[ficNum].ThmData[thmNum].ThmValue + 0.5);
                    Int32 shiftX;
                    string thmName;

                    if (thmNum < FicImpThmMax)
                    {
                        thmName = Fic[ficNum].ImpThmParam[thmNum].ThmName;
                    }
                    else
                    {
                        thmName = Fic[ficNum].ExpThmParam[thmNum - FicImpThmMax].ThmName;
                    }

                    string shwTmp = showTemp.ToString("0");
                    // Readings of two or more digits are drawn at x = -8 and single digits at x =
                    // 50, both at y = 10; 7 uses 50 and 42 uses -8.
                    if (shwTmp.Length > 1)
                    {
                        shiftX = -8;
                    }
                    else
                    {
                        shiftX = 50;
                    }

                    try
                    {
                        //背景イメージを読み込む

                        SolidBrush textColorBrush = new SolidBrush(Color.FromArgb(textColor));
                        // The font, brush, bitmap and graphics created here are disposed once the
                        // icon is installed.
                        Font f = new Font("MS UI Gothic", 80, FontStyle.Bold);
                        Bitmap orgIcon = LightIcon.ToBitmap();
                        Graphics drawMap = Graphics.FromImage(orgIcon);
                        drawMap.DrawString(shwTmp, f, textColorBrush, shiftX, 10);
                        // GetHicon creates a native handle. NotifyIcon takes a copy that owns its
                        // own handle, so this one is destroyed below.
                        Icon icn = Icon.FromHandle(orgIcon.GetHicon());
                        notifyIconFanduina.Icon = (Icon)icn.Clone();
                        notifyIconFanduina.Text = thmName;
                        orgIcon.Dispose();
                        f.Dispose();
                        drawMap.Dispose();
                        textColorBrush.Dispose();
                        DestroyIcon(icn.Handle);           //Iconを捨てる。
                    }
                    catch
                    {
                        return;
                    }

                }
            }
            catch
            {
                return;
            }

        }


        //アイコンへのオーバーレイ表示処理　その2　TaskBar
        private void ShowThmOnTaskbarIcon(int dispThmNum)
        {
            try
            {
                if (dispThmNum < 0 || dispThmNum >= FanduinaSettings.ThmsThmCount)
                {
                    // The taskbar variant draws on OrgIcon and sets the side panel's title and
                    // icon instead of the tray icon.
                    SidePanel.Icon = OrgIcon;
                }
                else
                {
                    Int32 ficNum = FanduinaSettings.ThmDispProp[dispThmNum].FicNum;
                    Int32 thmNum = FanduinaSettings.ThmDispProp[dispThmNum].ThmNum;
                    int textColor = FanduinaSettings.ThmDispProp[dispThmNum].ThmTextColorInt;

                    Int32 showTemp = (Int32)(Fic[ficNum].ThmData[thmNum].ThmValue + 0.5);
                    Int32 shiftX;
                    string thmName;

                    if (thmNum < FicImpThmMax)
                    {
                        thmName = Fic[ficNum].ImpThmParam[thmNum].ThmName;
                    }
                    else
                    {
                        thmName = Fic[ficNum].ExpThmParam[thmNum - FicImpThmMax].ThmName;
                    }

                    string shwTmp = showTemp.ToString("0");
                    if (shwTmp.Length > 1)
                    {
                        shiftX = -8;
                    }
                    else
                    {
                        shiftX = 50;
                    }

                    try
                    {
                        SolidBrush textColorBrush = new SolidBrush(Color.FromArgb(textColor));
                        Font f = new Font("MS UI Gothic", 80, FontStyle.Bold);
                        //Bitmapイメージを作成
                        Bitmap newIcon = OrgIcon.ToBitmap();
                        Graphics drawMap = Graphics.FromImage(newIcon);
                        drawMap.DrawString(shwTmp, f, textColorBrush, shiftX, 10);
                        Icon icn = Icon.FromHandle(newIcon.GetHicon());
                        Icon mirroredIcon = (Icon)icn.Clone();
                        //タスクバーのアイコンを置換
                        SidePanel.Text = thmName;
                        SidePanel.Icon = mirroredIcon;
                        newIcon.Dispose();
                        f.Dispose();
                        drawMap.Dispose();
                        textColorBrush.Dispose();
                        DestroyIcon(icn.Handle);           //Iconを捨てる。
                    }
                    catch
                    {
                        return;
                    }

                }
            }
            catch
            {
                return;
            }

        }

        private void timerIcon_Tick(object sender, EventArgs e)
        {
            try
            {
                // The interval is re-read on each tick, so a changed setting takes effect from the
                // next tick.
                timerIcon.Interval = FanduinaSettings.ThmIconOverlayInterval;
                // At most ThmsThmCount steps are made, so each entry is checked once per tick.
                // With three entries, overlays on 0 and 2, and currentThmNum 0, the tick skips 1
                // and shows 2, and the next tick wraps round and shows 0.
                for (int cnt = 0; cnt < FanduinaSettings.ThmsThmCount; cnt++)
                {
                    currentThmNum++;
                    if (currentThmNum >= FanduinaSettings.ThmsThmCount)
                    {
                        currentThmNum = 0;
                    }
                    if (FanduinaSettings.ThmDispProp[currentThmNum].ThmIconOverlay == true)
                    {
                        //タスクトレイアイコンにオーバーレイをかける処理
                        ShowThmOnTasktrayIcon(currentThmNum);
                        //タスクバー（サイドパネル）表示
                        if (FanduinaSettings.SidePanelShowInTaskBar == true)
                        {
                            //タスクバーにオーバーレイをかける処理
                            ShowThmOnTaskbarIcon(currentThmNum);
                        }
                        else
                        {
                            // While the panel is not in the taskbar, its icon is reset to the
                            // plain one.
                            ShowThmOnTaskbarIcon(-1);
                        }
                        // Only the first enabled entry found is drawn on each tick.
                        return;
                    }
                }
                //ここまで来ても未設定ならオーバーレイ無しのOriginal画像を表示
                ShowThmOnTasktrayIcon(-1);
                //タスクバーにオーバーレイをかける処理
                ShowThmOnTaskbarIcon(-1);
            }
            catch
            {
                return;
            }
        }

        private void FicFan_Alarm(object sender, AlarmFanEventArgs e)
        {
            // The fan number is shown 1-based and the controller number as is: FicNum 0 and FanNum
            // 2 give "Controller0 Fan3 Stopeed !". The icon is passed with the ShowBalloonTip
            // call, so resetting it afterwards affects only later balloons.
            if (e.AlarmByBaloon == true)
            {
                //BarroonTipの設定
                string dispStr = "Controller" + e.FicNum.ToString() + " Fan" + (e.FanNum + 1).ToString() + " Stopeed !";
                notifyIconFanduina.BalloonTipTitle = Properties.Resources.MsgFanStop;
                notifyIconFanduina.BalloonTipIcon = ToolTipIcon.Warning;
                notifyIconFanduina.BalloonTipText = dispStr;
                notifyIconFanduina.ShowBalloonTip(10000);
                notifyIconFanduina.BalloonTipIcon = ToolTipIcon.None;
            }
            if (e.AlarmBySound == true)
            {
                //音を鳴らす
                System.Media.SoundPlayer player = new System.Media.SoundPlayer(Path.Combine("Settings", "chime02.wav"));
                player.Play();
                player.Dispose();
            }
        }

        private void FicThm_Alarm(object sender, AlarmThmEventArgs e)
        {
            if (e.AlarmByBaloon == true)
            {
                //BarroonTipの設定
                string dispStr = "Controller" + e.FicNum.ToString() + " Thm" + (e.ThmNum + 1).ToString() + " OverHeat !";
                notifyIconFanduina.BalloonTipTitle = Properties.Resources.MsgOverThm;
                notifyIconFanduina.BalloonTipIcon = ToolTipIcon.Warning;
                notifyIconFanduina.BalloonTipText = dispStr;
                notifyIconFanduina.ShowBalloonTip(10000);
                notifyIconFanduina.BalloonTipIcon = ToolTipIcon.None;
            }
            if (e.AlarmBySound == true)
            {
                //音を鳴らす
                System.Media.SoundPlayer player = new System.Media.SoundPlayer(Path.Combine("Settings", "chime01.wav"));
                player.Play();
                player.Dispose();
            }
        }

        //サーモメータと外部サーモメーターの読み込み
        private void timerEnumThms_Tick(object sender, EventArgs e)
        {
            // Runs on each 10 s tick of timerEnumTemps, repeating the enumeration started at load.
            ExThermoClass.ExThermoEnumEventTimerAction(this, null);
        }
    }
}
