/*
 * xUnit tests of the controller's config dialog, run against a simulated board from
 * Harness.ConnectVrt(0). Each test opens the dialog through the interface's click handler and
 * edits controls read by name with Harness.Field. It then invokes handlers with Harness.Call and
 * polls the interface so the exchange with the board completes. Tests that change shared static
 * FanduinaSettings reset those values before finishing, so the next test's simulated board starts
 * from defaults.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace FanduinaV3CS.Tests
{
    // The controller's Config dialog, opened by its Config button on the simulated board.
    public class ConfigDialogTests
    {
        /// <summary>
        /// Polls before clicking so the dialog opens with values already read from the board. It
        /// returns the dialog that the click handler stores in FicDialog.
        /// </summary>
        internal static FicConfigDialog OpenDialog(FanduinoInterface fic)
        {
            Harness.Poll(fic, 700);
            Harness.Call(fic, "buttonConfig_Click", null, EventArgs.Empty);
            return fic.FicDialog;
        }

        /// <summary>
        /// Reads a private array field of the dialog by name, such as the "fanParam" rows.
        /// </summary>
        internal static T[] Rows<T>(FicConfigDialog dialog, string name)
        {
            return Harness.Field<T[]>(dialog, name);
        }

        [Fact]
        public void DialogOpensFilledFromTheBoard()
        {
            using (FanduinoInterface fic = Harness.ConnectVrt(0))
            {
                FicConfigDialog dialog = OpenDialog(fic);
                FicConfigDialogFanParam[] fans = Rows<FicConfigDialogFanParam>(dialog, "fanParam");
                // The dialog has four fan rows, each copying the board's parameters; sensor 3's
                // name on the simulated board is "Thm3".
                Assert.Equal(4, fans.Length);
                Assert.Equal(fic.FanParam[2].Tmax, fans[2].FanParams.Tmax);
                Assert.Equal("Thm3", Rows<TextBox>(dialog, "thmName")[2].Text);
                dialog.Close();
            }
        }

        [Fact]
        public void AppliedFanParametersReachTheBoard()
        {
            using (FanduinoInterface fic = Harness.ConnectVrt(0))
            {
                FicConfigDialog dialog = OpenDialog(fic);
                FicConfigDialogFanParam row = Rows<FicConfigDialogFanParam>(dialog, "fanParam")[0];
                // After Apply and polling, the new Dmax and name must show up in the interface's
                // data read back from the board.
                Harness.Field<TextBox>(row, "boxDmax").Text = "70";
                Harness.Field<TextBox>(row, "boxFanName").Text = "CPU";
                Harness.Call(dialog, "buttonApply_Click", null, EventArgs.Empty);
                Harness.Poll(fic, 700);
                Assert.Equal(70, fic.FanParam[0].Dmax);
                Assert.Equal("CPU", fic.FanData[0].FanName);
                Assert.Equal(40, fic.FanData[0].FanDuty);
                dialog.Close();
                // Clears the simulated board's state so later tests start from defaults.
                FanduinaSettings.FicProp[0].VrtFancon = new VrtFanconStruct();
            }
        }

        [Fact]
        public void TestModeSendsTestLinesAndShowsTheTach()
        {
            using (FanduinoInterface fic = Harness.ConnectVrt(0))
            {
                FicConfigDialog dialog = OpenDialog(fic);
                FicConfigDialogFanParam row = Rows<FicConfigDialogFanParam>(dialog, "fanParam")[1];
                // Sets the manual duty slider, then enters test mode and executes it, polling
                // between steps so the test lines reach the board. The tach label shows the
                // simulated board's reading.
                Harness.Field<TrackBar>(row, "barDman").Value = 80;
                Harness.Call(row, "EnterTestMode");
                Harness.Poll(fic, 2);
                Harness.Call(row, "ExecTestMode");
                Harness.Poll(fic, 25);
                Assert.True(fic.IsTestModeOn);
                Assert.Equal("2400", Harness.Field<Label>(row, "fanTach").Text);
                Harness.Call(row, "ExitTestMode");
                Harness.Poll(fic, 2);
                Assert.False(fic.IsTestModeOn);

                // Tabbing onto the slider and away again ends test mode too.
                TrackBar slider = Harness.Field<TrackBar>(row, "barDman");
                // Calls the slider's focus handlers directly to simulate tabbing onto it and away.
                Harness.Call(slider, "OnEnter", EventArgs.Empty);
                Harness.Call(slider, "OnLeave", EventArgs.Empty);
                Harness.Poll(fic, 2);
                Assert.False(row.IsTestModeOn);
                Assert.False(fic.IsTestModeOn);
                dialog.Close();
            }
        }

        [Fact]
        public void SensorNamesAreSent()
        {
            using (FanduinoInterface fic = Harness.ConnectVrt(0))
            {
                FicConfigDialog dialog = OpenDialog(fic);
                Rows<TextBox>(dialog, "thmName")[1].Text = "GPU";
                Harness.Call(dialog, "buttonApply_Click", null, EventArgs.Empty);
                Harness.Poll(fic, 700);
                Assert.Equal("GPU", fic.ThmData[1].ThmName);
                dialog.Close();
                FanduinaSettings.FicProp[0].VrtFancon = new VrtFanconStruct();
            }
        }

        [Fact]
        public void ExternalSourceAlarmAndLogSettingsTakeEffect()
        {
            using (FanduinoInterface fic = Harness.ConnectVrt(0))
            {
                // Registers this interface as controller 0, with one controller, so the external
                // source named "Controller0:Temp1" can be found.
                MainForm.Fic[0] = fic;
                FanduinaSettings.FicMax = 1;
                FicConfigDialog dialog = OpenDialog(fic);
                FicConfigDialogExThermo source = Rows<FicConfigDialogExThermo>(dialog, "exThermo")[3];
                source.ExThermoType = 1;
                source.ExThermoName = "Controller0:Temp1";
                source.ExThermoAdjust = 10;
                FicConfigDialogThmAlarm alarm = Rows<FicConfigDialogThmAlarm>(dialog, "thmAlarm")[0];
                alarm.IsAlarmEnable = true;
                alarm.AlarmThm = 33;
                Harness.Field<CheckBox>(dialog, "checkLog").Checked = true;
                Harness.Call(dialog, "buttonOK_Click", null, EventArgs.Empty);
                Harness.Poll(fic, 700);
                // The settings are copied and then restored before the asserts, so a failing
                // assert cannot leave shared state changed.
                FicPropStruct prop = FanduinaSettings.FicProp[0];
                FanduinaSettings.FicProp[0] = new FicPropStruct();
                FanduinaSettings.FicMax = 2;
                Assert.Equal(45, fic.ThmData[3].ThmValue);
                Assert.True(prop.AlarmThmEnable[0] && prop.LogEnable);
                Assert.Equal(33, prop.AlarmThmValue[0]);
            }
        }

        [Fact]
        public void ClosedDialogIsDisposedAndTheNextClickOpensAFreshOne()
        {
            using (FanduinoInterface fic = Harness.ConnectVrt(0))
            {
                FicConfigDialog first = OpenDialog(fic);
                first.Close();
                // Closing disposes the dialog, so the next click must create a new instance.
                Assert.True(first.IsDisposed);
                Harness.Call(fic, "buttonConfig_Click", null, EventArgs.Empty);
                Assert.NotSame(first, fic.FicDialog);
                fic.FicDialog.Close();
            }
        }

        [Fact]
        public void FanRowChecksRejectBadInputWithTheirMessages()
        {
            using (FanduinoInterface fic = Harness.ConnectVrt(0))
            {
                FicConfigDialog dialog = OpenDialog(fic);
                FicConfigDialogFanParam row = Rows<FicConfigDialogFanParam>(dialog, "fanParam")[0];
                // Row 0 gets a non-numeric Tmin, an out-of-range Dmax and a blank name, and row 1
                // gets an eight-character name. Harness.Messages collects the message boxes shown
                // during the action.
                Harness.Field<TextBox>(row, "boxTmin").Text = "abc";
                Harness.Field<TextBox>(row, "boxDmax").Text = "150";
                Harness.Field<TextBox>(row, "boxFanName").Text = " ";
                TextBox name = Harness.Field<TextBox>(Rows<FicConfigDialogFanParam>(dialog, "fanParam")[1], "boxFanName");
                name.Text = "CPUFAN12";
                // References are taken here because the dialog is closed inside the action.
                TextBox tmin = Harness.Field<TextBox>(row, "boxTmin"), dmax = Harness.Field<TextBox>(row, "boxDmax");
                var messages = Harness.Messages(() =>
                {
                    Harness.Call(dialog, "buttonApply_Click", null, EventArgs.Empty);
                    dialog.Close();
                });
                FanduinaSettings.FicProp[0].VrtFancon = new VrtFanconStruct();
                Assert.Contains(Properties.Resources.ErrInputNumeric, messages);
                Assert.Contains(Properties.Resources.ErrInputValue, messages);
                Assert.Contains(Properties.Resources.ErrFanName, messages);
                // Rejected values are replaced with 0 and 100, and the long name is cut to six
                // characters.
                Assert.Equal("0", tmin.Text);
                Assert.Equal("100", dmax.Text);
                Assert.Equal("CPUFAN", name.Text);
            }
        }
    }
}
