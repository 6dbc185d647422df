/*
 * Holds the program's settings as static fields so every part of the program reads and writes one
 * shared copy, grouped by controller, side panel, fan and sensor display, data saving, external
 * tools and culture. Saving goes through an instance of this class: WriteXml writes each public
 * static field as an element named after it, and ReadXml matches elements back to fields by that
 * name. Per-controller settings are FicPropStruct objects, each holding a VrtFanconStruct, and the
 * side panel's rows are FanDispPropStruct and ThmDispPropStruct entries.
 */
using System.Drawing;
using System.Reflection;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace FanduinaV3CS
{
    //ファンドライブの設定。どのファイルも静的メンバーとして読み書きする。
    //XmlSerializer は静的メンバーを書かないので、MainForm が保存・読み込みするインスタンスは
    //IXmlSerializable で静的フィールドを一つずつ要素として運ぶ。
    public class FanduinaSettings : IXmlSerializable
    {
        //コントローラー
        public static int FicMax = 2;
        /// <summary>
        /// Copied from MainForm when the type initializes; being public static, these are also
        /// written to and read back from the settings file like every other field here.
        /// </summary>
        public static int FicFanMax = MainForm.FicFanMax;
        public static int FicThmMax = MainForm.FicThmMax;
        /// <summary>
        /// Four controller slots, each already an object, indexed by controller number as in
        /// FicProp[FicNum].
        /// </summary>
        public static FicPropStruct[] FicProp = NewArray<FicPropStruct>(4);

        //サイドパネル
        public static Point SidePanelLocation = new Point(0, 0);
        public static string SidePanelFontName = "Arial";
        public static int SidePanelFontSize = 9;
        public static double SidePanelOpacity = 1.0;
        public static double SidePanelResizeRate = 1.0;
        public static bool SidePanelShowInTaskBar = false;
        public static bool SidePanelStartMinimize = false;
        public static bool SidePanelAlwaysOnTop = false;
        public static bool SidePanelSnapToEdge = true;
        public static bool SidePanelMouseOverInvisible = false;
        public static double SidePanelMouseOverInvisibleTimer = 3;

        //サイドパネル　ファン
        public static int FansFanCount = 4;
        /// <summary>
        /// Colors are kept as Color.ToArgb integers, which XmlSerializer writes as plain numbers;
        /// Color.FromArgb turns them back.
        /// </summary>
        public static int FansBackColorInt = Color.Black.ToArgb();
        public static int FansTitleColorInt = Color.White.ToArgb();
        public static bool FansSameAsTitleColor = false;
        public static bool FansSameAsThmColor = false;
        public static FanDispPropStruct[] FanDispProp = NewArray<FanDispPropStruct>(24);

        //サイドパネル　温度
        public static int ThmsThmCount = 4;
        public static int ThmsBackColorInt = Color.Black.ToArgb();
        public static int ThmsTitleColorInt = Color.White.ToArgb();
        public static bool ThmsSameAsTitleColor = false;
        public static ThmDispPropStruct[] ThmDispProp = NewArray<ThmDispPropStruct>(16);
        public static int ThmIconOverlayInterval = 3000;

        //現在値の保存
        public static bool SaveCurrentDataEnable = false;
        public static int SaveCurrentDataInterval = 10;
        public static string SaveCurrentDataFolder = ".";

        //外部ツール
        public static string CoreTempPath = "";
        public static string SpeedfanPath = "";
        public static string OpenHardwareMonitorPath = "";
        public static string LibreHardwareMonitorPath = "";

        //UIカルチャ
        public static string Culture = "en-US";

        /// <summary>
        /// Runs after all field initializers, so FicFanMax, FicThmMax and both arrays exist. Each
        /// row's FanNum or ThmNum is its index modulo the per-controller maximum: with a maximum of
        /// 6, rows 0 to 5 get 0 to 5 and row 6 starts again at 0.
        /// </summary>
        static FanduinaSettings()
        {
            for (int i = 0; i < FanDispProp.Length; i++)
            {
                FanDispProp[i].FanNum = i % FicFanMax;
            }
            for (int i = 0; i < ThmDispProp.Length; i++)
            {
                ThmDispProp[i].ThmNum = i % FicThmMax;
            }
        }

        /// <summary>
        /// A new array of a class type holds only nulls, so each slot gets its own default object
        /// and callers can set fields such as FanDispProp[i].FanNum directly.
        /// </summary>
        private static T[] NewArray<T>(int length) where T : new()
        {
            T[] array = new T[length];
            for (int i = 0; i < length; i++)
            {
                array[i] = new T();
            }
            return array;
        }

        public XmlSchema GetSchema()
        {
            return null;
        }

        public void ReadXml(XmlReader reader)
        {
            // Read before ReadStartElement because an empty wrapper element has no end tag to
            // consume; returning early leaves every field at its current value.
            bool isEmpty = reader.IsEmptyElement;
            reader.ReadStartElement();
            if (isEmpty)
            {
                return;
            }
            while (reader.MoveToContent() == XmlNodeType.Element)
            {
                // An element with no matching public static field is skipped, so files with
                // unknown entries still load, and fields absent from the file keep their current
                // values.
                FieldInfo field = typeof(FanduinaSettings).GetField(reader.LocalName, BindingFlags.Public | BindingFlags.Static);
                if (field == null)
                {
                    reader.Skip();
                    continue;
                }
                // A serializer rooted at the field's name reads the whole element and leaves the
                // reader at the next sibling, keeping the loop moving; the result replaces the
                // field, so arrays such as FicProp take the file's length.
                field.SetValue(null, new XmlSerializer(field.FieldType, new XmlRootAttribute(field.Name)).Deserialize(reader));
            }
            // Consumes the wrapper's end tag, as IXmlSerializable requires, so the caller's reader
            // continues after this element.
            reader.ReadEndElement();
        }

        public void WriteXml(XmlWriter writer)
        {
            XmlSerializerNamespaces noNamespaces = new XmlSerializerNamespaces();
            noNamespaces.Add("", "");
            // Each public static field is written in the order reflection returns them; ReadXml
            // finds fields by name, so that order does not matter when reading.
            foreach (FieldInfo field in typeof(FanduinaSettings).GetFields(BindingFlags.Public | BindingFlags.Static))
            {
                new XmlSerializer(field.FieldType, new XmlRootAttribute(field.Name)).Serialize(writer, field.GetValue(null), noNamespaces);
            }
        }
    }

    //コントローラーごとの設定
    public class FicPropStruct
    {
        public string PortName = "off";
        public int FanCount = 4;
        public int ThmCount = 4;
        public int ImpThmCount = 4;
        public int ExpThmCount = 0;
        public int PwmCount = 4;

        //ログ
        public bool LogEnable = false;
        public int LogInterval = 60;

        //アラーム
        public bool AlarmByBalloon = true;
        public bool AlarmBySound = true;
        public bool[] AlarmFanEnable = new bool[MainForm.FicFanMax];
        public bool[] AlarmThmEnable = new bool[MainForm.FicThmMax];
        public int[] AlarmThmValue = { 60, 60, 60, 60, 60, 60 };
        public int AlarmThmTimer = 10;

        //外部温度
        public int[] ExThermoType = new int[MainForm.FicThmMax];
        public string[] ExThermoName = { "", "", "", "", "", "" };
        public int[] ExtSoftType = new int[MainForm.FicThmMax];
        public string[] ExtSoftName = { "", "", "", "", "", "" };
        public int[] ExThermoAdjust = new int[MainForm.FicThmMax];
        public bool[] ExThermoKeep = new bool[MainForm.FicThmMax];

        //仮想Fancon
        public VrtFanconStruct VrtFancon = new VrtFanconStruct();
    }

    //仮想Fanconの保存値
    public class VrtFanconStruct
    {
        public string VrtFirm = "F0.00";
        public FanParamStruct[] VrtFanParam = new FanParamStruct[MainForm.FicFanMax];
        public ThmParamStruct[] VrtThmParam = new ThmParamStruct[MainForm.FicThmMax];
        public double[] VrtTemperature = { 35, 40, 45, 30, 30, 30 };

        /// <summary>
        /// A new struct array holds zeroed entries with null names and no Tfnc array, so each slot
        /// gets the struct constructor's defaults; slot i gets number i and controller 0.
        /// </summary>
        public VrtFanconStruct()
        {
            for (int i = 0; i < VrtFanParam.Length; i++)
            {
                VrtFanParam[i] = new FanParamStruct(0, i);
            }
            for (int i = 0; i < VrtThmParam.Length; i++)
            {
                VrtThmParam[i] = new ThmParamStruct(0, i);
            }
        }
    }

    //サイドパネルのファン表示
    public class FanDispPropStruct
    {
        public int FicNum;
        public int FanNum;
        public int FanTextColorInt = Color.White.ToArgb();
        public int FanBarColorInt = Color.LimeGreen.ToArgb();
    }

    //サイドパネルの温度表示
    public class ThmDispPropStruct
    {
        public int FicNum;
        public int ThmNum;
        public int ThmTextColorInt = Color.White.ToArgb();
        public int ThmBarColorInt = Color.OrangeRed.ToArgb();
        public bool ThmIconOverlay = false;
    }
}
