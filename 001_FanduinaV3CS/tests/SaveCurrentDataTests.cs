/*
 * Tests "Save current data" through the side panel's settings dialog. Open clicks the panel's menu
 * handler and returns the dialog from its ScdConfig field. Set fills the dialog's enable check
 * box, interval box and folder box. One test enables saving every 2 seconds, writes the file once,
 * then disables it and checks that the folder survives a save and reload of the settings. The
 * other checks that a non-numeric interval shows one error and changes nothing.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Xunit;

namespace FanduinaV3CS.Tests
{
    // "Save current data" from the side panel's menu.
    public class SaveCurrentDataTests
    {
        private static SaveCurrentDataSettingDialog Open(SidePanel panel)
        {
            Harness.Call(panel, "saveCurrentData_Click", null, EventArgs.Empty);
            return Harness.Field<SaveCurrentDataSettingDialog>(panel, "ScdConfig");
        }

        private static void Set(SaveCurrentDataSettingDialog dialog, bool enable, string interval, string folder)
        {
            Harness.Field<CheckBox>(dialog, "checkEnable").Checked = enable;
            Harness.Field<TextBox>(dialog, "boxInterval").Text = interval;
            Harness.Field<TextBox>(dialog, "boxFolder").Text = folder;
        }

        [Fact]
        public void EnabledSavingWritesTheFileAtTheIntervalAndDisablingStopsIt()
        {
            Harness.SaveSettings();
            using (MainForm main = new MainForm())
            {
                main.Show();
                string folder = Directory.CreateDirectory(Path.GetFullPath("saved")).FullName;
                SaveCurrentDataSettingDialog dialog = Open(MainForm.SidePanel);
                Set(dialog, true, "2", folder);
                Harness.Call(dialog, "buttonOK_Click", null, EventArgs.Empty);
                Timer timerSave = Harness.Field<Timer>(MainForm.SidePanel, "timerSave");
                Assert.True(timerSave.Enabled);
                // An interval of "2" is in seconds and becomes a timer interval of 2000 ms.
                Assert.Equal(2000, timerSave.Interval);
                Harness.Call(MainForm.SidePanel, "timerSave_Tick", null, EventArgs.Empty);
                Assert.Contains(" Thm", File.ReadAllLines(folder + "/FanduinaV3.txt"));

                dialog = Open(MainForm.SidePanel);
                Set(dialog, false, "2", folder);
                Harness.Call(dialog, "buttonOK_Click", null, EventArgs.Empty);
                Assert.False(timerSave.Enabled);
                // Saves, overwrites the folder with ".", then reloads; the chosen folder can only
                // return from the saved file.
                Harness.Call(main, "SettingsSave");
                FanduinaSettings.SaveCurrentDataFolder = ".";
                Harness.Call(main, "SettingsLoad");
                Assert.Equal(folder, FanduinaSettings.SaveCurrentDataFolder);
                MainForm.SidePanel.Dispose();
            }
        }

        [Fact]
        public void BadIntervalIsRefusedAndTheOldValueStays()
        {
            FanduinaSettings.SaveCurrentDataInterval = 10;
            FanduinaSettings.SaveCurrentDataEnable = false;
            using (SaveCurrentDataSettingDialog dialog = new SaveCurrentDataSettingDialog())
            {
                dialog.Show();
                Set(dialog, true, "ten", ".");
                // "ten" is not a number, so OK shows exactly one ErrInputNumeric message and
                // leaves both the interval of 10 and the disabled state unchanged.
                var messages = Harness.Messages(() => Harness.Call(dialog, "buttonOK_Click", null, EventArgs.Empty));
                Assert.Equal(new[] { Properties.Resources.ErrInputNumeric }, messages);
                Assert.Equal(10, FanduinaSettings.SaveCurrentDataInterval);
                Assert.False(FanduinaSettings.SaveCurrentDataEnable);
            }
        }
    }
}
