/*
 * Finds the USB-HID controller boards whose vendor and product IDs appear in a model table, and
 * exchanges newline-terminated ASCII lines with one of them. HidEnumClass fills parallel arrays
 * indexed by device slot, with one slot per matching device. Before calling HidStringClass.Open,
 * its VendorID, ProductID, DevicePath and HidType must be set. Open sets ReportLength, which
 * WriteString and ReadString use to size every report. ReadString keeps partial text in a buffer
 * between calls until a whole line has arrived.
 */
using System;
using System.Linq;
using System.Text;
using HidSharp;

namespace FanduinaV3CS
{
    //USB-HID コントローラーボードの列挙（モデル表の VendorID/ProductID に合うもの）
    public class HidEnumClass
    {
        /// <summary>
        /// Capacity of every per-device array; enumeration stops after 16 matches.
        /// </summary>
        private const int DevMax = 16;

        /// <summary>
        /// Entries 0 to ModelMax-1 of VendorID and ProductID form the model table and must be
        /// filled before EnumHidDevs.
        /// </summary>
        public int ModelMax;
        /// <summary>
        /// VendorID and ProductID are indexed by model number, not by device slot.
        /// </summary>
        public ushort[] VendorID = new ushort[DevMax];
        public ushort[] ProductID = new ushort[DevMax];
        public int[] HidType = new int[DevMax];
        /// <summary>
        /// Only slots 0 to NumberOfDevs-1 of the per-device arrays hold results from the last
        /// enumeration.
        /// </summary>
        public int NumberOfDevs;
        public string[] HidName = new string[DevMax];
        public int[] HidModel = new int[DevMax];
        public ushort[] VersionNO = new ushort[DevMax];
        public string[] SerialNO = new string[DevMax];
        public string[] DevicePathName = new string[DevMax];

        //ポート名は "HID<番号>:<製品名>"（PortOpen は先頭の "HID" で判断する）
        public void EnumHidDevs()
        {
            // Reset so each call enumerates again from slot 0, overwriting earlier results.
            NumberOfDevs = 0;
            HidDevice[] devices;
            try
            {
                devices = DeviceList.Local.GetHidDevices().ToArray();
            }
            catch (Exception)
            {
                // No HID support on this machine: no boards.
                return;
            }
            foreach (HidDevice device in devices)
            {
                // The loop condition also stops matching once DevMax devices are recorded, so any
                // later devices are skipped.
                for (int model = 0; model < ModelMax && NumberOfDevs < DevMax; model++)
                {
                    if (device.VendorID == VendorID[model] && device.ProductID == ProductID[model])
                    {
                        // Post-increment: the third match gets slot n = 2 and leaves NumberOfDevs
                        // at 3.
                        int n = NumberOfDevs++;
                        HidModel[n] = model;
                        VersionNO[n] = (ushort)device.ReleaseNumberBcd;
                        SerialNO[n] = Describe(device.GetSerialNumber);
                        DevicePathName[n] = device.DevicePath;
                        // For example, the second match is named "HID1:" followed by its product
                        // name, or just "HID1:" if the name cannot be read.
                        HidName[n] = "HID" + n + ":" + Describe(device.GetProductName);
                        // A device that matches several models is recorded once, under the first
                        // of them.
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Turns any exception from the string getter into an empty string, so a device that
        /// refuses string requests is still listed.
        /// </summary>
        private static string Describe(Func<string> read)
        {
            try
            {
                return read();
            }
            catch (Exception)
            {
                return "";
            }
        }
    }

    //USB-HID コントローラーボードとの行の送受信
    //1レポート（ReportLength バイト、先頭はレポートID 0）に行の文字を入れ、残りは 0 で埋める。
    //HidType 0 はコントロール転送（Feature レポート）、1 はインタラプト転送。
    public class HidStringClass
    {
        public int HidType;
        public ushort VendorID;
        public ushort ProductID;
        public ushort VersionNO;
        public string SerialNO;
        public string DevicePath;
        /// <summary>
        /// Set by Open and includes the leading report ID byte.
        /// </summary>
        public int ReportLength;
        public bool IsOpen;

        private HidStream stream;
        /// <summary>
        /// Holds received text across ReadString calls until a newline arrives.
        /// </summary>
        private readonly StringBuilder received = new StringBuilder();

        public bool Open()
        {
            HidDevice device = null;
            // Several boards can share vendor and product IDs, so the device path picks out the
            // exact one.
            foreach (HidDevice candidate in DeviceList.Local.GetHidDevices(VendorID, ProductID))
            {
                if (candidate.DevicePath == DevicePath)
                {
                    device = candidate;
                    break;
                }
            }
            // Returns false and leaves IsOpen unchanged if the device is gone or cannot be opened.
            if (device == null || !device.TryOpen(out stream))
            {
                return false;
            }
            ReportLength = HidType == 0 ? device.GetMaxFeatureReportLength() : device.GetMaxOutputReportLength();
            // A 1 ms timeout keeps ReadString from blocking; the timeout is caught there.
            stream.ReadTimeout = 1;
            IsOpen = true;
            return true;
        }

        public void Close()
        {
            // Only valid after a successful Open, since stream is set there.
            stream.Dispose();
            IsOpen = false;
        }

        public void WriteString(string line)
        {
            // The appended newline is the terminator ReadString looks for; ASCII encoding turns
            // non-ASCII characters into '?'.
            byte[] text = Encoding.ASCII.GetBytes(line + "\n");
            // Each report carries ReportLength-1 text bytes. With ReportLength 9, "ABCDEFGHIJ"
            // plus newline is 11 bytes, sent as 8 bytes and then 3 bytes padded with zeros.
            for (int start = 0; start < text.Length; start += ReportLength - 1)
            {
                // A fresh zeroed array, so byte 0 stays report ID 0 and unused bytes stay 0.
                byte[] report = new byte[ReportLength];
                Array.Copy(text, start, report, 1, Math.Min(ReportLength - 1, text.Length - start));
                if (HidType == 0)
                {
                    stream.SetFeature(report);
                }
                else
                {
                    stream.Write(report);
                }
            }
        }

        //1行そろったらその行、まだなら空文字列
        public string ReadString()
        {
            byte[] report = new byte[ReportLength];
            try
            {
                if (HidType == 0)
                {
                    stream.GetFeature(report);
                }
                else
                {
                    stream.Read(report, 0, report.Length);
                }
                // Skips the report ID byte and strips the zero padding.
                received.Append(Encoding.ASCII.GetString(report, 1, report.Length - 1).TrimEnd('\0'));
            }
            catch (TimeoutException)
            {
            }
            string text = received.ToString();
            // Only the first newline is used; any further complete lines stay buffered for later
            // calls.
            int end = text.IndexOf('\n');
            if (end < 0)
            {
                return "";
            }
            received.Remove(0, end + 1);
            return text.Substring(0, end);
        }
    }
}
