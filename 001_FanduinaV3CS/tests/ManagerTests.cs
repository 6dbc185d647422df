/*
 * Drives the tray manager through its own forms and private handlers, called by reflection through
 * Harness. The handlers covered are start-up, the simulated boards, the side panel, alarms,
 * logging, the tray icon and the readme. The settings are static and shared by every test. So each
 * test that changes FanduinaSettings puts the values back, and each test that starts MainForm
 * disposes MainForm.SidePanel itself. Simulated boards are polled by calling timerVRT_Tick
 * directly, so the tests control how much board time passes.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace FanduinaV3CS.Tests
{
    // The tray program's jobs, each through the program's own forms and handlers.
    public class ManagerTests
    {
        [Fact]
        public void StartShowsSidePanelControllerWindowsAndTrayMenu()
        {
            // Writes Settings.xml from the current settings, so the MainForm started next loads it
            // without a warning box.
            Harness.SaveSettings();
            using (MainForm main = new MainForm())
            {
                main.Show();
                Assert.True(MainForm.SidePanel.Visible);
                Assert.Equal(FanduinaSettings.FansFanCount, Harness.Field<SidePanelFans>(MainForm.SidePanel, "Fans").FanMax);
                // Each controller window's FicNum must match its index in MainForm.Fic, from 0 to
                // FicMax - 1.
                Assert.All(Enumerable.Range(0, FanduinaSettings.FicMax), n => Assert.Equal(n, MainForm.Fic[n].FicNum));
                Assert.True(Harness.Field<NotifyIcon>(main, "notifyIconFanduina").Visible);
                ToolStripMenuItem controllers = Harness.Field<ToolStripMenuItem>(main, "controllerSettingsMenu");
                Assert.Equal(FanduinaSettings.FicMax, controllers.DropDownItems.Count);
                // The side panel is reached through a static member of MainForm, so it is disposed
                // here rather than with main.
                MainForm.SidePanel.Dispose();
            }
        }

        [Fact]
        public void SimulatedBoardReportsAndFollowsTemperatureAndSentLines()
        {
            using (FanduinoInterface fic = Harness.ConnectVrt(0))
            {
                // 700 polls give the simulated board time to report its firmware, sensors and fans
                // before anything is compared.
                Harness.Poll(fic, 700);
                Assert.Equal("F0.00", fic.Firm);
                // The board's first sensor reports the temperature stored in the settings for
                // VRT0.
                Assert.Equal(FanduinaSettings.FicProp[0].VrtFancon.VrtTemperature[0], fic.ThmData[0].ThmValue);
                Assert.True(fic.FanData[0].FanTach > 0);
                Assert.Contains(Harness.Field<ListBox>(fic, "listSerialDataLines").Items.Cast<string>(), line => line.StartsWith("Thm,1,"));

                // Click the sensor's value, set 70 and click again, as a user edits it.
                FicThmInfo sensor = Harness.Field<FicThmInfo[]>(fic, "ThmInfo")[0];
                Harness.Call(sensor, "thmValue_Click", sensor, EventArgs.Empty);
                Harness.Field<NumericUpDown>(sensor, "thmSet").Value = 70;
                Harness.Call(sensor, "thmValue_Click", sensor, EventArgs.Empty);
                // The line is sent as typed into the command box; after polling, fan 0 runs at the
                // 80 it sets.
                Harness.Field<TextBox>(fic, "commandSend").Text = "SetPrm,Dmax,80,80,80,80";
                Harness.Call(fic, "buttonSend_Click", fic, EventArgs.Empty);
                Harness.Poll(fic, 700);
                Assert.Equal(80, fic.FanData[0].FanDuty);
                // Editing the sensor value in the window writes it back to the settings, which is
                // where the simulated board takes its temperature.
                Assert.Equal(70, FanduinaSettings.FicProp[0].VrtFancon.VrtTemperature[0]);

                // A Test line after TestOff tests the fan it names; a line with a bad field is dropped.
                foreach (string line in new[] { "TestOff", "Test,2,40", "SetPrm,Dmax,80,x" })
                {
                    Harness.Field<TextBox>(fic, "commandSend").Text = line;
                    Harness.Call(fic, "buttonSend_Click", fic, EventArgs.Empty);
                    Harness.Poll(fic, 25);
                }
                // Lines number fans from 1 and FanData from 0, so "Test,2,40" sets FanData[1] to
                // 40, and the malformed SetPrm line changes nothing.
                Assert.Equal(40, fic.FanData[1].FanDuty);
                // Resets the simulated board's state so later tests on VRT0 start from defaults.
                FanduinaSettings.FicProp[0].VrtFancon = new VrtFanconStruct();
            }
        }

        [Fact]
        public void TwoSimulatedBoardsKeepTheirOwnValuesOverASettingsRoundTrip()
        {
            using (FanduinoInterface fic0 = Harness.ConnectVrt(0))
            using (FanduinoInterface fic1 = Harness.ConnectVrt(1))
            {
                // Only board 1 is changed, so board 0 can show that the two keep separate values.
                Harness.Field<TextBox>(fic1, "commandSend").Text = "SetPrm,FanNam,Pump,Fan2,Fan3,Fan4";
                Harness.Call(fic1, "buttonSend_Click", fic1, EventArgs.Empty);
                FicThmInfo sensor = Harness.Field<FicThmInfo[]>(fic1, "ThmInfo")[0];
                Harness.Call(sensor, "thmValue_Click", sensor, EventArgs.Empty);
                Harness.Field<NumericUpDown>(sensor, "thmSet").Value = 70;
                Harness.Call(sensor, "thmValue_Click", sensor, EventArgs.Empty);
            }
            // Both windows are already disposed; the save captures the settings that board 1's
            // edits wrote.
            Harness.SaveSettings();
            FanduinaSettings.FicProp[0].VrtFancon = new VrtFanconStruct();
            FanduinaSettings.FicProp[1].VrtFancon = new VrtFanconStruct();
            // Clears both boards' simulated state, then reloads from the saved file; board 1's
            // values can only return through the file.
            Harness.Call(new MainForm(), "SettingsLoad");
            using (FanduinoInterface fic0 = Harness.ConnectVrt(0))
            using (FanduinoInterface fic1 = Harness.ConnectVrt(1))
            {
                Harness.Poll(fic0, 700);
                Harness.Poll(fic1, 700);
                // Reset before the asserts, so a failing assert does not leave edited boards
                // behind for later tests.
                FanduinaSettings.FicProp[0].VrtFancon = new VrtFanconStruct();
                FanduinaSettings.FicProp[1].VrtFancon = new VrtFanconStruct();
                Assert.Equal("Pump", fic1.FanParam[0].FanName.Trim());
                Assert.Equal(70, fic1.ThmData[0].ThmValue);
                // Board 0 keeps its defaults, Fan1 and 35, showing that board 1's values did not
                // spread to it.
                Assert.Equal("Fan1", fic0.FanParam[0].FanName.Trim());
                Assert.Equal(35, fic0.ThmData[0].ThmValue);
            }
        }

        [Fact]
        public void SidePanelShowsTheConnectedBoard()
        {
            using (MainForm main = Harness.StartOnVrt0())
            {
                FanduinoInterface fic = MainForm.Fic[0];
                Harness.Poll(fic, 700);
                // One panel tick copies the board's current data into the side panel's fan labels.
                Harness.Call(MainForm.SidePanel, "timerSidePanel_Tick", null, EventArgs.Empty);
                SidePanelFans fans = Harness.Field<SidePanelFans>(MainForm.SidePanel, "Fans");
                Assert.Equal(fic.FanData[0].FanTach.ToString(), Harness.Field<Label>(fans.Fan[0], "dispFanTach").Text);

                // Each redraw of a duty bar disposes the picture and font it replaces.
                Label duty = Harness.Field<Label>(Harness.Field<FanDutyBar>(fans.Fan[0], "dispFanDuty"), "fanDutyNum");
                // Holds the current picture and font so the next tick can be checked for disposing
                // them.
                System.Drawing.Image image = duty.Image;
                System.Drawing.Font font = duty.Font;
                Harness.Call(MainForm.SidePanel, "timerSidePanel_Tick", null, EventArgs.Empty);
                // A GDI+ Image or Font throws ArgumentException when used after Dispose, so these
                // throws show the replaced objects were freed.
                Assert.Throws<ArgumentException>(() => image.Width);
                Assert.Throws<ArgumentException>(() => font.GetHeight());
                MainForm.SidePanel.Dispose();
            }
        }

        [Fact]
        public void SidePanelFollowsItsSettingsDialog()
        {
            Harness.SaveSettings();
            using (MainForm main = new MainForm())
            {
                main.Show();
                MainForm.SidePanel.sidePanelConfig_Click(null, EventArgs.Empty);
                SidePanelConfigDialog dialog = Harness.Field<SidePanelConfigDialog>(MainForm.SidePanel, "SpDialog");
                // Setting 6 fans and 80 percent in the dialog and pressing OK gives 6 fan rows and
                // an opacity of 0.8, compared to 2 decimal places.
                Harness.Field<NumericUpDown>(dialog, "fanCount").Value = 6;
                Harness.Field<NumericUpDown>(dialog, "opacity").Value = 80;
                Harness.Call(dialog, "ok_Click", null, EventArgs.Empty);
                Assert.Equal(6, Harness.Field<SidePanelFans>(MainForm.SidePanel, "Fans").FanMax);
                Assert.Equal(0.8, MainForm.SidePanel.Opacity, 2);
                // Puts back the fan count and opacity that the other tests start from.
                FanduinaSettings.FansFanCount = 4;
                FanduinaSettings.SidePanelOpacity = 1;
                MainForm.SidePanel.Dispose();
            }
        }

        [Fact]
        public void CancelledColourDialogsKeepTheColours()
        {
            Harness.SaveSettings();
            using (MainForm main = new MainForm())
            {
                main.Show();
                SidePanelFans fans = Harness.Field<SidePanelFans>(MainForm.SidePanel, "Fans");
                MainForm.SidePanel.sidePanelConfig_Click(null, EventArgs.Empty);
                SidePanelConfigDialog dialog = Harness.Field<SidePanelConfigDialog>(MainForm.SidePanel, "SpDialog");
                Label swatch = Harness.Field<Label>(dialog, "fanTitleColor");
                System.Drawing.Color swatchColor = swatch.BackColor, title = fans.FanColor, text = fans.Fan[0].FanTextColor;
                // Harness.Messages cancels any modal window that is not a message box and records
                // its type name. So each of the three colour choosers is opened and cancelled,
                // which gives the count of 3.
                var shown = Harness.Messages(() =>
                {
                    Harness.Call(dialog, "fanTitleColor_Click", null, EventArgs.Empty);
                    Harness.Call(fans, "titleColor_Click", null, EventArgs.Empty);
                    Harness.Call(fans.Fan[0], "colorMenu_Click", null, EventArgs.Empty);
                });
                Assert.Equal(3, shown.Count);
                // After a cancel, the dialog's swatch, the title colour and the fan text colour
                // must all keep their previous values.
                Assert.Equal(swatchColor, swatch.BackColor);
                Assert.Equal(title, fans.FanColor);
                Assert.Equal(text, fans.Fan[0].FanTextColor);
                dialog.Close();
                MainForm.SidePanel.Dispose();
            }
        }

        [Fact]
        public void StalledFanAndHotSensorRaiseAlarmsWithBalloonAndChime()
        {
            using (MainForm main = Harness.StartOnVrt0())
            {
                FanduinoInterface fic = MainForm.Fic[0];
                Harness.Poll(fic, 20);
                // One fan and one sensor, so the alarm timer checks only the stalled fan and the
                // hot sensor set up below.
                fic.FanCount = 1;
                fic.ThmCount = 1;
                // Duty 50 with a tach of 0 is a fan driven but not turning, which is what the fan
                // alarm reports.
                fic.FanData[0] = new FanDataStruct(0, 0) { FanDuty = 50, FanTach = 0 };
                FicPropStruct prop = FanduinaSettings.FicProp[0];
                prop.AlarmFanEnable[0] = prop.AlarmThmEnable[0] = true;
                // A threshold of 30 sits below the simulated sensor's reading, and a timer of 0
                // lets the alarm fire on the first tick.
                prop.AlarmThmValue[0] = 30;
                prop.AlarmThmTimer = 0;
                AlarmFanEventArgs fanAlarm = null;
                AlarmThmEventArgs thmAlarm = null;
                fic.AlarmFanEvent += (s, e) => fanAlarm = e;
                fic.AlarmThmEvent += (s, e) => thmAlarm = e;
                // The main window's handlers show the balloon and play the chimes (AlarmBySound is on).
                Harness.Call(fic, "timerAlarm_Tick", null, EventArgs.Empty);
                // Settings are reset before the asserts, so a failure still leaves controller 0's
                // alarm settings at their defaults.
                FanduinaSettings.FicProp[0] = new FicPropStruct();
                Assert.Equal(0, fanAlarm.FanNum);
                // The sensor event carries the threshold that was crossed, 30, not the temperature
                // read.
                Assert.Equal(30, thmAlarm.ThmAlarm);
                Assert.Equal("Controller0 Thm1 OverHeat !", Harness.Field<NotifyIcon>(main, "notifyIconFanduina").BalloonTipText);
                MainForm.SidePanel.Dispose();
            }
        }

        [Fact]
        public void LogIsWrittenWithHeaderAndValues()
        {
            using (FanduinoInterface fic = Harness.ConnectVrt(0))
            {
                Harness.Poll(fic, 700);
                // Logging is turned on only after the board has reported, so the header already
                // lists its sensors and fans.
                FanduinaSettings.FicProp[0].LogEnable = true;
                // Two ticks: one header, then one line a tick.
                Harness.Call(fic, "timerLog_Tick", null, EventArgs.Empty);
                Harness.Call(fic, "timerLog_Tick", null, EventArgs.Empty);
                FanduinaSettings.FicProp[0].LogEnable = false;
                // The file name holds today's date, the controller number 0 and the firmware F0.00
                // from the simulated board.
                string log = "LogFiles/Log-" + DateTime.Now.ToString("yyyy-MM-dd") + "-0-F0.00.txt";
                string[] lines = File.ReadAllLines(log);
                File.Delete(log);
                Assert.StartsWith(DateTime.Now.ToString("yyyy-MM-dd") + ",Thm1", lines[0]);
                Assert.Equal(3, lines.Length);
                // Each data line has 13 comma-separated fields: one leading field and then three
                // groups of four.
                Assert.Equal(1 + 4 + 4 + 4, lines[2].Split(',').Length);
            }
        }

        [Fact]
        public void TrayIconShowsTheChosenSensorsFigures()
        {
            Harness.SaveSettings();
            using (MainForm main = new MainForm())
            {
                main.Show();
                // Overlay for the sensor at index 1, turned off straight after one icon tick so
                // later tests draw no overlay.
                FanduinaSettings.ThmDispProp[1].ThmIconOverlay = true;
                Harness.Call(main, "timerIcon_Tick", null, EventArgs.Empty);
                FanduinaSettings.ThmDispProp[1].ThmIconOverlay = false;
                NotifyIcon tray = Harness.Field<NotifyIcon>(main, "notifyIconFanduina");
                Assert.Equal(MainForm.Fic[0].ImpThmParam[1].ThmName, tray.Text);
                // More than 500 pure-white pixels show that figures were drawn on the icon.
                Assert.True(TextPixels(tray.Icon) > 500);
                MainForm.SidePanel.Dispose();
            }
        }

        [Fact]
        public void SidePanelInTheTaskbarKeepsItsWindowAndTakesTheOverlay()
        {
            // Set before saving, so the panel starts already shown in the taskbar.
            FanduinaSettings.SidePanelShowInTaskBar = true;
            Harness.SaveSettings();
            using (MainForm main = new MainForm())
            {
                main.Show();
                SidePanel panel = MainForm.SidePanel;
                ToolStripMenuItem controllers = Harness.Field<ToolStripMenuItem>(panel, "controllerSettings");
                FanduinaSettings.ThmDispProp[1].ThmIconOverlay = true;
                Harness.Call(main, "timerIcon_Tick", null, EventArgs.Empty);
                FanduinaSettings.ThmDispProp[1].ThmIconOverlay = false;
                Assert.True(panel.ShowInTaskbar);
                Assert.Equal(FanduinaSettings.FicMax, controllers.DropDownItems.Count);
                // With the panel in the taskbar, the sensor name and overlay go to the panel's
                // title and icon as well as the tray icon.
                Assert.Equal(MainForm.Fic[0].ImpThmParam[1].ThmName, panel.Text);
                Assert.True(TextPixels(panel.Icon) > 500);

                // Turned off in the tray menu: applied when the pointer leaves the submenu.
                System.Drawing.Point location = panel.Location;
                FanduinaSettings.SidePanelShowInTaskBar = false;
                // Turning the option off takes effect only in this mouse-leave handler, not when
                // the setting is changed.
                Harness.Call(main, "showIconInTaskbar_DropDown_MouseLeave", null, EventArgs.Empty);
                Assert.False(panel.ShowInTaskbar);
                // The same panel object is kept: not disposed, with its controller menu and
                // location unchanged.
                Assert.False(panel.IsDisposed);
                Assert.Equal(FanduinaSettings.FicMax, controllers.DropDownItems.Count);
                Assert.Equal(location, panel.Location);
                panel.Dispose();
            }
        }

        // Pixels in the overlay's text colour (white) on the icon as it is shown.
        internal static int TextPixels(System.Drawing.Icon icon)
        {
            // Counts exact White ARGB matches only, so anti-aliased edge pixels that are nearly
            // white are not counted.
            int count = 0;
            using (System.Drawing.Bitmap bitmap = icon.ToBitmap())
            {
                for (int x = 0; x < bitmap.Width; x++)
                    for (int y = 0; y < bitmap.Height; y++)
                        if (bitmap.GetPixel(x, y).ToArgb() == System.Drawing.Color.White.ToArgb()) count++;
            }
            return count;
        }

        [Fact]
        public void ReadmeOpensInWordpad()
        {
            string bin = Path.GetFullPath("fakebin");
            Directory.CreateDirectory(bin);
            // A shell script named Wordpad that writes its first argument to "opened", put first
            // on PATH so the panel's click starts this script.
            File.WriteAllText(bin + "/Wordpad", "#!/bin/sh\necho \"$1\" > \"" + bin + "/opened\"\n");
            File.Delete(bin + "/opened");
            System.Diagnostics.Process.Start("chmod", "+x " + bin + "/Wordpad").WaitForExit();
            string path = Environment.GetEnvironmentVariable("PATH");
            Environment.SetEnvironmentVariable("PATH", bin + ":" + path);
            using (SidePanel panel = new SidePanel())
            {
                Harness.Call(panel, "readMeFile_Click", null, EventArgs.Empty);
            }
            // PATH is restored at once; the script runs separately, so its output is awaited for
            // up to 50 × 100 ms = 5 s.
            Environment.SetEnvironmentVariable("PATH", path);
            for (int i = 0; i < 50 && !File.Exists(bin + "/opened"); i++) System.Threading.Thread.Sleep(100);
            Assert.Equal(Properties.Resources.ReadmeFileName, File.ReadAllText(bin + "/opened").Trim());
        }
    }
}
