namespace FanduinaV3CS
{
    //USB-HID コントローラーボードの列挙
    public class HidEnumClass
    {
        public int ModelMax;
        public ushort[] VendorID = new ushort[16];
        public ushort[] ProductID = new ushort[16];
        public int[] HidType = new int[16];
        public int NumberOfDevs;
        public string[] HidName = new string[16];
        public int[] HidModel = new int[16];
        public ushort[] VersionNO = new ushort[16];
        public string[] SerialNO = new string[16];
        public string[] DevicePathName = new string[16];

        public void EnumHidDevs()
        {
        }
    }

    //USB-HID コントローラーボードとの行の送受信
    public class HidStringClass
    {
        public int HidType;
        public ushort VendorID;
        public ushort ProductID;
        public ushort VersionNO;
        public string SerialNO;
        public string DevicePath;
        public int ReportLength;
        public bool IsOpen;

        public bool Open()
        {
            return false;
        }

        public void Close()
        {
        }

        public void WriteString(string line)
        {
        }

        public string ReadString()
        {
            return "";
        }
    }
}
