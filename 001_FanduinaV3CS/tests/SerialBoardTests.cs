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
        private static readonly string Board = Path.GetFullPath("../../../../../stubs/serialboard/serialboard.py");

        private static Process StartBoard(string temperature)
        {
            Process board = Process.Start(new ProcessStartInfo("python3", Board + " COM9 F1.00 " + temperature) { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true });
            board.StandardOutput.ReadLine();
            return board;
        }

        private static void Wait(Func<bool> done, int seconds)
        {
            Stopwatch clock = Stopwatch.StartNew();
            while (!done() && clock.Elapsed.TotalSeconds < seconds)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
        }

        [Fact]
        public void BoardLinesArriveAndASentLineChangesThem()
        {
            Process board = StartBoard("45");
            using (FanduinoInterface fic = new FanduinoInterface())
            {
                fic.Show();
                fic.PortName = "COM9";
                fic.PortConnect();
                Wait(() => fic.FanData[0].FanDuty > 0, 10);
                Assert.Equal("F1.00", fic.Firm);
                Assert.Equal(45, fic.ThmData[0].ThmValue);
                Assert.Equal(82.5, fic.FanData[0].FanDuty);
                Harness.Field<TextBox>(fic, "commandSend").Text = "SetPrm,Dmax,60,60,60,60";
                Harness.Call(fic, "buttonSend_Click", null, EventArgs.Empty);
                Wait(() => fic.FanData[0].FanDuty == 52.5, 10);
                Assert.Equal(52.5, fic.FanData[0].FanDuty);
                fic.PortClose();
            }
            board.Kill();
        }

        [Fact]
        public void PortCheckReconnectsToARestartedBoardAndAMissingPortLeavesTheWindowUsable()
        {
            Process board = StartBoard("40");
            using (FanduinoInterface fic = new FanduinoInterface())
            {
                fic.Show();
                fic.PortName = "COM7";
                fic.PortConnect();
                Assert.True(fic.Visible);
                fic.PortName = "COM9";
                fic.PortConnect();
                Wait(() => fic.ThmData[0].ThmValue == 40, 10);
                board.Kill();
                board.WaitForExit();
                board = StartBoard("50");
                Wait(() => fic.ThmData[0].ThmValue == 50, 30);
                Assert.Equal(50, fic.ThmData[0].ThmValue);
                fic.PortClose();
            }
            board.Kill();
        }
    }
}
