// Stand-in for CoreTemp's GetCoreTempInfoNET library. CoreTemp publishes its readings in shared
// memory; here the stand-in CoreTemp program (stubs/coretemp/CoreTemp) publishes them as the text
// file CoreTempMappingObject in the temp folder, one item a line:
// CPU name / CPU count / core count / temperatures (all cores, CPU after CPU) / TjMax per CPU /
// Fahrenheit 0|1 / distance to TjMax 0|1. GetData reads it; false when CoreTemp is not running.
using System;
using System.Globalization;
using System.IO;
using System.Linq;

namespace GetCoreTempInfoNET
{
    public class CoreTempInfo
    {
        public static readonly string DataFile = Path.Combine(Path.GetTempPath(), "CoreTempMappingObject");

        public string GetCPUName { get; private set; }
        public uint GetCPUCount { get; private set; }
        public uint GetCoreCount { get; private set; }
        public float[] GetTemp { get; private set; }
        public uint[] GetTjMax { get; private set; }
        public bool IsFahrenheit { get; private set; }
        public bool IsDistanceToTjMax { get; private set; }

        public bool GetData()
        {
            try
            {
                string[] lines = File.ReadAllLines(DataFile);
                GetCPUName = lines[0].Trim();
                GetCPUCount = uint.Parse(lines[1].Trim());
                GetCoreCount = uint.Parse(lines[2].Trim());
                GetTemp = Numbers(lines[3]).Select(s => float.Parse(s, CultureInfo.InvariantCulture)).ToArray();
                GetTjMax = Numbers(lines[4]).Select(s => uint.Parse(s)).ToArray();
                IsFahrenheit = lines[5].Trim() == "1";
                IsDistanceToTjMax = lines[6].Trim() == "1";
                return GetTemp.Length >= GetCPUCount * GetCoreCount && GetTjMax.Length >= GetCPUCount;
            }
            catch (Exception)
            {
                return false;
            }
        }

        private static string[] Numbers(string line)
        {
            return line.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries);
        }
    }
}
