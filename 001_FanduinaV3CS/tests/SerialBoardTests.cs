/*
 * Runs the form against a board emulated by a Python script on COM9. Each test starts the script
 * with a firmware string and a temperature, connects a shown FanduinoInterface and waits for
 * readings to reach its FanData and ThmData arrays. It then drives the form through private
 * handlers called by name and checks the readings the board sends back. Waiting polls with the
 * message loop pumped, because the tests run on the thread that created the form. Each test kills
 * its board process in a finally block, so a failed assertion does not leave the script running.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Xunit;

namespace FanduinaV3CS.Tests
{
    // A board on a serial line: the stand-in stubs/serialboard/serialboard.py on a pty linked as COM9.
    public class SerialBoardTests
    {
        /// <summary>
        /// Resolved against the current directory once, when the class is first used: five levels
        /// up, then into the stubs folder.
        /// </summary>
        private static readonly string Board = Path.GetFullPath("../../../../../stubs/serialboard/serialboard.py");

        private static Process StartBoard(string temperature, string firm = "F1.00")
        {
            // The script gets the port name, the firmware string and the temperature as arguments.
            // Stdin is redirected so a test can send commands such as stall, and stdout so the
            // next line can wait on it.
            Process board = Process.Start(new ProcessStartInfo("python3", Board + " COM9 " + firm + " " + temperature) { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true });
            // Blocks until the script writes its first line of output, so the form connects only
            // after the board process is up; the line itself is discarded.
            board.StandardOutput.ReadLine();
            return board;
        }

        /// <summary>
        /// Returns quietly on timeout, so the assertion that follows is what reports a condition
        /// never met. Application.DoEvents runs whatever the form has queued on its message loop,
        /// and the condition is checked again every 20 ms.
        /// </summary>
        private static void Wait(Func<bool> done, int seconds)
        {
            Stopwatch clock = Stopwatch.StartNew();
            while (!done() && clock.Elapsed.TotalSeconds < seconds)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
        }

        private static FanduinoInterface ConnectCom9()
        {
            FanduinoInterface fic = new FanduinoInterface();
            fic.Show();
            fic.PortName = "COM9";
            fic.PortConnect();
            return fic;
        }

        [Fact]
        public void BoardLinesArriveAndASentLineChangesThem()
        {
            Process board = StartBoard("45");
            try
            {
                using (FanduinoInterface fic = ConnectCom9())
                {
                    // Any nonzero duty on fan 0 marks the first data line as received; the asserts
                    // then check the values the board sent for temperature 45.
                    Wait(() => fic.FanData[0].FanDuty > 0, 10);
                    Assert.Equal("F1.00", fic.Firm);
                    Assert.Equal(45, fic.ThmData[0].ThmValue);
                    Assert.Equal(82.5, fic.FanData[0].FanDuty);
                    // Types a command into the send box and clicks Send through its private
                    // handler; the wait ends when fan 0 reports 52.5 instead of 82.5.
                    Harness.Field<TextBox>(fic, "commandSend").Text = "SetPrm,Dmax,60,60,60,60";
                    Harness.Call(fic, "buttonSend_Click", null, EventArgs.Empty);
                    Wait(() => fic.FanData[0].FanDuty == 52.5, 10);
                    Assert.Equal(52.5, fic.FanData[0].FanDuty);
                    fic.PortClose();
                }
            }
            finally
            {
                board.Kill();
            }
        }

        [Fact]
        public void F200BoardTakesPulsesAndThpFromTheConfigDialogAndShowsThemAgain()
        {
            Process board = StartBoard("45", "F2.00");
            try
            {
                using (FanduinoInterface fic = ConnectCom9())
                {
                    // Waits for both the sixth fan's duty and the first Thp reading, so fan and
                    // Thp data have both arrived before the counts are checked.
                    Wait(() => fic.FanData[5].FanDuty > 0 && fic.ThpData[0].ThpValue[0] > 0, 10);
                    Assert.Equal(6, fic.FanCount);
                    Assert.Equal(6, fic.ThmCount);
                    Assert.Equal(fic.FanData[2].FanDuty, fic.FanData[4].FanDuty);
                    Harness.Call(fic, "buttonConfig_Click", null, EventArgs.Empty);
                    FicConfigDialog dialog = fic.FicDialog;
                    // Sets the pulse count in the fifth fan row (index 4) of the config dialog to
                    // 4.
                    Harness.Field<NumericUpDown>(ConfigDialogTests.Rows<FicConfigDialogFanParam>(dialog, "fanParam")[4], "boxFanPls").Value = 4;
                    // Thp1 dragged from the list onto sensor 1's Thp box.
                    FicConfigDialogThmThp thp = ConfigDialogTests.Rows<FicConfigDialogThmThp>(dialog, "thmThp")[0];
                    // The drop carries an int under the format name System.Int32; the value 1
                    // names Thp1.
                    DataObject dragged = new DataObject(typeof(int).FullName, 1);
                    Harness.Call(thp, "FicConfigDialogThmThp_DragDrop", thp, new DragEventArgs(dragged, 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move));
                    Harness.Call(dialog, "buttonOK_Click", null, EventArgs.Empty);
                    // Once OK applies the settings, FanParam[4] comes back with 4 pulses and, with
                    // Thp1 assigned, sensor 1 reads 24 rather than 45.
                    Wait(() => fic.FanParam[4].FanPls == 4 && fic.ThmData[0].ThmValue == 24, 10);
                    Assert.Equal(1, fic.ThmParam[0].ThmThp);
                    Assert.Equal(24, fic.ThmData[0].ThmValue);

                    // Reopening the dialog checks that its rows load from the form's current
                    // parameters rather than from the closed dialog.
                    Harness.Call(fic, "buttonConfig_Click", null, EventArgs.Empty);
                    dialog = fic.FicDialog;
                    Assert.Equal(4, Harness.Field<NumericUpDown>(ConfigDialogTests.Rows<FicConfigDialogFanParam>(dialog, "fanParam")[4], "boxFanPls").Value);
                    Assert.Equal(1, ConfigDialogTests.Rows<FicConfigDialogThmThp>(dialog, "thmThp")[0].Index);
                    dialog.Close();
                    fic.PortClose();
                }
            }
            finally
            {
                board.Kill();
            }
        }

        [Fact]
        public void AStalledFanRaisesTheFanStopAlarm()
        {
            Process board = StartBoard("45");
            try
            {
                using (FanduinoInterface fic = ConnectCom9())
                {
                    // FanduinaSettings.FicProp is static, so this alarm enable for FanData[1] is
                    // shared with other tests; it is reset to a new FicPropStruct before the
                    // asserts, so a failed assert there does not leave it set.
                    FanduinaSettings.FicProp[0].AlarmFanEnable[1] = true;
                    AlarmFanEventArgs alarm = null;
                    fic.AlarmFanEvent += (s, e) => alarm = e;
                    Wait(() => fic.FanData[1].FanTach > 0, 10);
                    // The alarm timer's handler is called directly instead of waiting for the
                    // timer; with the fan still turning, no alarm is raised.
                    Harness.Call(fic, "timerAlarm_Tick", null, EventArgs.Empty);
                    Assert.Null(alarm);
                    // The script numbers fans from 1: stall 2 stops the fan read into FanData[1],
                    // which the alarm reports as FanNum 1.
                    board.StandardInput.WriteLine("stall 2");
                    board.StandardInput.Flush();
                    Wait(() => fic.FanData[1].FanTach == 0, 10);
                    Harness.Call(fic, "timerAlarm_Tick", null, EventArgs.Empty);
                    FanduinaSettings.FicProp[0] = new FicPropStruct();
                    Assert.Equal(1, alarm.FanNum);
                    // The alarm still carries a nonzero duty, so the fan is being driven and has
                    // stopped, not been set to zero.
                    Assert.True(alarm.FanDuty > 0);
                    fic.PortClose();
                }
            }
            finally
            {
                board.Kill();
            }
        }

        [Fact]
        public void PortCheckReconnectsToARestartedBoardAndAMissingPortLeavesTheWindowUsable()
        {
            Process board = StartBoard("40");
            try
            {
                using (FanduinoInterface fic = new FanduinoInterface())
                {
                    fic.Show();
                    // No board answers on COM7; the connect attempt fails, but the form must stay
                    // visible and accept the next connect.
                    fic.PortName = "COM7";
                    fic.PortConnect();
                    Assert.True(fic.Visible);
                    fic.PortName = "COM9";
                    fic.PortConnect();
                    Wait(() => fic.ThmData[0].ThmValue == 40, 10);
                    // The board is killed and awaited before a new board reading 50 starts. The
                    // form must reconnect on its own, hence the 30-second wait.
                    board.Kill();
                    board.WaitForExit();
                    // Reassigning board makes the finally block kill the second process, not the
                    // one already ended.
                    board = StartBoard("50");
                    Wait(() => fic.ThmData[0].ThmValue == 50, 30);
                    Assert.Equal(50, fic.ThmData[0].ThmValue);
                    fic.PortClose();
                }
            }
            finally
            {
                board.Kill();
            }
        }
    }
}
