/*
 * Value types for one controller's readings and settings: fan speed and duty, sensor temperature,
 * Thp values, and the fan and sensor parameters exchanged with the board. The constructors fill in
 * names and defaults, because default(...) or a new array of these structs leaves names and arrays
 * null and every number zero.
 */
namespace FanduinaV3CS
{
    //ファンの回転データ（Fan行）
    public struct FanDataStruct
    {
        public int FicNum;
        public int FanNum;
        public string FanName;
        public int FanTach;
        public double FanDuty;

        public FanDataStruct(int ficNum, int fanNum)
        {
            FicNum = ficNum;
            FanNum = fanNum;
            FanName = " ";
            FanTach = 0;
            FanDuty = 0;
        }
    }

    //温度データ（Thm行）
    public struct ThmDataStruct
    {
        public int FicNum;
        public int ThmNum;
        public string ThmName;
        public double ThmValue;

        public ThmDataStruct(int ficNum, int thmNum)
        {
            FicNum = ficNum;
            ThmNum = thmNum;
            ThmName = " ";
            ThmValue = 0;
        }
    }

    //温湿度データ（Thp行）: Single の値と Array の行
    public struct ThpDataStruct
    {
        public int FicNum;
        /// <summary>
        /// Arrays are references, so copying this struct copies the references and every copy
        /// shares the same values.
        /// </summary>
        public float[] ThpValue;
        public float[,] ThpArray;

        public ThpDataStruct(int ficNum)
        {
            FicNum = ficNum;
            ThpValue = new float[MainForm.FicThpMax];
            // 64 columns per Thp input; the config dialog lists row 0's columns as Thp3-0 onward.
            ThpArray = new float[MainForm.FicThpMax, 64];
        }
    }

    //ファンのパラメータ（Prm行、SetPrm行）
    public struct FanParamStruct
    {
        public int FicNum;
        public int FanNum;
        public string FanName;
        public int Tmin;
        public int Tmax;
        public int Tstop;
        public int Dmin;
        public int Dmax;
        public int Dman;
        public int FanThm;
        public int FanMan;
        public int FanPls;

        //新しいファンの初期値: 30℃～50℃で 30%～100%、25℃以下で停止、センサー1に連動
        public FanParamStruct(int ficNum, int fanNum)
        {
            FicNum = ficNum;
            FanNum = fanNum;
            // Padded to six characters, the width the dialog's name boxes allow: fan 0 gets "Fan1"
            // plus two spaces and fan 9 gets "Fan10" plus one; the dialog trims before sending.
            FanName = ("Fan" + (fanNum + 1)).PadRight(6, ' ');
            Tmin = 30;
            Tmax = 50;
            Tstop = 25;
            Dmin = 30;
            Dmax = 100;
            Dman = 50;
            FanThm = 1;
            FanMan = 0;
            FanPls = 2;
        }
    }

    //温度センサーのパラメータ
    public struct ThmParamStruct
    {
        public int FicNum;
        public int ThmNum;
        public string ThmName;
        public int ThmThp;
        public int[] Tfnc;
        public bool IsThmAvailable;
        public bool IsExpThmAvailable;
        public bool IsThmThpAvailable;

        public ThmParamStruct(int ficNum, int thmNum)
        {
            FicNum = ficNum;
            ThmNum = thmNum;
            ThmName = ("Thm" + (thmNum + 1)).PadRight(6, ' ');
            ThmThp = 0;
            // Eight values per sensor, shown and edited comma-separated in the config dialog.
            Tfnc = new int[8];
            IsThmAvailable = false;
            IsExpThmAvailable = false;
            IsThmThpAvailable = false;
        }
    }
}
