/*
 * Carries the data passed with the program's events: fan-stop and over-temperature alarms
 * (controller, fan or sensor, reading, and whether to alert by balloon or sound), a batch of text
 * lines for a controller, and fan test-mode steps.
 */
using System;

namespace FanduinaV3CS
{
    //ファン停止アラーム
    public class AlarmFanEventArgs : EventArgs
    {
        public int FicNum;
        public int FanNum;
        public double FanDuty;
        public bool AlarmByBaloon;
        public bool AlarmBySound;
    }

    //温度超過アラーム
    public class AlarmThmEventArgs : EventArgs
    {
        public int FicNum;
        public int ThmNum;
        public int ThmAlarm;
        public double ThmValue;
        public bool AlarmByBaloon;
        public bool AlarmBySound;
    }

    //コントローラーへ送る行
    public class SendEventArgs : EventArgs
    {
        public int LineNum;
        /// <summary>
        /// Fixed at 64 slots; only the first LineNum entries are meaningful.
        /// </summary>
        public string[] SendData = new string[64];
        public bool Success;
    }

    //ファンのテストモード: TestMode 1=開始 0=実行 -1=終了
    public class TestModeEventArgs : EventArgs
    {
        public int TestMode;
        public int FanNum;
        public int Duty;
    }
}
