/*
 * Tests the external temperature sources that ExThermoClass reads. WMI classes are described as
 * text files under the temp folder's WMI directory, which the System.Management stub reads back,
 * and hardware monitor programs are started from stub scripts given an input file. The GPU test
 * goes through the config dialog and checks the value that reaches a thermometer. The drive and
 * monitor tests call ExThermoClass.ExThermoEnumRequest directly and check the names and values it
 * collects. Static settings and started flags are set by name through Harness, so each case starts
 * from a known state.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace FanduinaV3CS.Tests
{
    // Sources read through WMI and the GPU libraries, on the stand-ins stubs/wmi, stubs/gpu and
    // stubs/hardwaremonitor.
    public class WmiSourceTests
    {
        /// <summary>
        /// Shares the stub folder with ExternalProgramTests, so both classes resolve the same tool
        /// scripts.
        /// </summary>
        private static readonly string Stubs = ExternalProgramTests.Stubs;
        /// <summary>
        /// Same folder as ManagementObjectSearcher.DataFolder in the WMI stub, where namespace and
        /// class files are looked up.
        /// </summary>
        private static readonly string Wmi = Path.Combine(Path.GetTempPath(), "WMI");

        // Describes the objects of a WMI class to the WMI stand-in.
        private static void Describe(string namespaceAndClass, params string[] objects)
        {
            // The namespace part of the path becomes nested folders and the class becomes the file
            // name; objects are joined with a blank line, the separator the searcher splits on.
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Wmi, namespaceAndClass)));
            File.WriteAllText(Path.Combine(Wmi, namespaceAndClass), string.Join("\n\n", objects));
        }

        [Fact]
        public void GpuCardsAreListedAndTheChosenOnesTemperatureReachesTheBoard()
        {
            // The Intel card has no reading, so the cards after it must keep their own entries.
            Describe("root/cimv2/Win32_VideoController",
                "Name=\"Intel UHD 630\"\nAdapterCompatibility=\"Intel Corporation\"\nVideoProcessor=\"Intel UHD\"",
                "Name=\"NVIDIA GeForce GTX 1060\"\nAdapterCompatibility=\"NVIDIA\"\nVideoProcessor=\"GeForce GTX 1060\"\nTemperature=61",
                "Name=\"AMD Radeon RX 580\"\nAdapterCompatibility=\"Advanced Micro Devices, Inc.\"\nVideoProcessor=\"AMD Radeon\"\nTemperature=55");
            try
            {
                using (FanduinoInterface fic = Harness.ConnectVrt(0))
                {
                    FicConfigDialogExThermo source = ConfigDialogTests.Rows<FicConfigDialogExThermo>(ConfigDialogTests.OpenDialog(fic), "exThermo")[3];
                    // The fourth source row is set to type 2 before its name list is clicked, and
                    // the click fills the list from the video controllers described above; the
                    // items are copied before a selection is made.
                    source.ExThermoType = 2;
                    ComboBox list = Harness.Field<ComboBox>(source, "exThermoName");
                    Harness.Call(source, "exTempName_Click", null, EventArgs.Empty);
                    string[] items = list.Items.Cast<string>().ToArray();
                    // Index 2 is the AMD card, reading 55.
                    list.SelectedIndex = 2;
                    Harness.Call(source, "exThermoName_SelectionChangeCommitted", null, EventArgs.Empty);
                    Harness.Call(fic.FicDialog, "buttonOK_Click", null, EventArgs.Empty);
                    Harness.Poll(fic, 700);
                    // Reset before the asserts, so a failure does not leave this source configured
                    // in the static settings.
                    FanduinaSettings.FicProp[0] = new FicPropStruct();
                    Assert.Equal(new[] { "Intel UHD 630 :0.0°C", "NVIDIA GeForce GTX 1060 :61.0°C", "AMD Radeon RX 580 :55.0°C" }, items);
                    // The chosen card's 55 lands on thermometer 3, the row configured above.
                    Assert.Equal(55, fic.ThmData[3].ThmValue);
                }
            }
            finally
            {
                // Removing the whole namespace folder keeps these controllers out of later tests.
                Directory.Delete(Path.Combine(Wmi, "root/cimv2"), true);
            }
        }

        [Fact]
        public void OnlyDrivesWithSmartAttributeC2AreListedWithTheirTemperature()
        {
            // Only the first drive is expected back, named by the Prod_ part of its InstanceName;
            // the second, whose data lacks attribute C2, is left out.
            Describe("root/wmi/MSStorageDriver_FailurePredictData",
                "InstanceName=\"SCSI\\Disk&Ven_&Prod_ST500DM002\\4&2f1a&0&000000_0\"\nVendorSpecific={16,0,1,15,0,100,100,0,0,0,0,0,0,0,194,34,0,62,50,38,0,0,0,0,0,0}",
                "InstanceName=\"SCSI\\Disk&Ven_&Prod_NOTEMP01\\4&2f1a&0&000100_0\"\nVendorSpecific={16,0,1,15,0,100,100,0,0,0,0,0,0,0}");
            ExThermoEnumArgs args = new ExThermoEnumArgs(3);
            try
            {
                ExThermoClass.ExThermoEnumRequest(true, ref args);
            }
            finally
            {
                // Deleted before the asserts run, and even when the enumeration throws.
                Directory.Delete(Path.Combine(Wmi, "root/wmi"), true);
            }
            Assert.Equal(new[] { "ST500DM002" }, args.ExThermoName.Cast<string>());
            Assert.Equal(new[] { 38.0 }, args.ExThermoValue.Cast<double>());
        }

        [Theory]
        [InlineData("OpenHardwareMonitor", 2, "OHM")]
        [InlineData("LibreHardwareMonitor", 3, "LHM")]
        public void HardwareMonitorIsStartedFromItsPathAndItsSensorsAreListed(string tool, int softType, string flag)
        {
            // Each indented line is a sensor of the hardware line above it, given as type, value
            // and name; the Load sensor is expected to be dropped.
            File.WriteAllLines(Stubs + "/hardwaremonitor/" + tool + ".input", new[] { "CPU /intelcpu/0 Intel Core i5", "  Temperature 40 CPU Core #1",
                "  Load 12 CPU Total", "  Temperature 50 CPU Core #2", "HDD /hdd/0 Disk 1", "  Temperature 38 Temperature" });
            Harness.SetField(typeof(FanduinaSettings), tool + "Path", Stubs + "/hardwaremonitor/" + tool);
            // Clearing the started flag makes the enumeration start the tool again from the path
            // just set.
            Harness.SetField(typeof(ExThermoClass), flag + "Started", false);
            ExThermoEnumArgs args = ExternalProgramTests.ReadFromStartedTool(softType, "hardwaremonitor/" + tool);
            // For the CPU, two entries follow its cores: Core Mean (40 + 50) / 2 = 45 and Core Max
            // 50; the disk's sensor named Temperature gives Disk 1 Temperature at 38.
            Assert.Equal(new[] { "Intel Core i5 CPU Core #1", "Intel Core i5 CPU Core #2", "Intel Core i5 Core Mean", "Intel Core i5 Core Max", "Disk 1 Temperature" },
                args.ExThermoName.Cast<string>());
            Assert.Equal(new[] { 40.0, 50.0, 45.0, 50.0, 38.0 }, args.ExThermoValue.Cast<double>());
        }

        [Theory]
        [InlineData("OpenHardwareMonitor", 2, "OHM")]
        [InlineData("LibreHardwareMonitor", 3, "LHM")]
        public void WithNoPathAndNoDataTheHardwareMonitorAsksForItsPath(string tool, int softType, string flag)
        {
            // The tool path is emptied and the started flag cleared; clearing the shown flag lets
            // the message asking for the path appear again.
            Harness.SetField(typeof(FanduinaSettings), tool + "Path", "");
            Harness.SetField(typeof(ExThermoClass), flag + "Started", false);
            Harness.SetField(typeof(ExThermoClass), "Msg" + flag + "RunShown", false);
            ExThermoEnumArgs args = new ExThermoEnumArgs(9, softType);
            // Harness.Messages collects the texts of message boxes shown during the call; the
            // first must be the resource text for this tool, and two appear in all.
            var shown = Harness.Messages(() => ExThermoClass.ExThermoEnumRequest(true, ref args));
            Assert.Equal(Properties.Resources.ResourceManager.GetString("Msg" + flag + "Run"), shown[0]);
            Assert.Equal(2, shown.Count);
            Assert.False(args.Success);
        }
    }
}
