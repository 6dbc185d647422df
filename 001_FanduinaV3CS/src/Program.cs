/*
 * Enables visual styles, turns off compatible GDI+ text rendering before any window exists, then
 * runs a MainForm until it closes.
 */
using System;
using System.Windows.Forms;

namespace FanduinaV3CS
{
    static class Program
    {
        /// <summary>
        /// アプリケーションのメイン エントリ ポイントです。
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new MainForm());
        }
    }
}
