using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Xunit;

namespace FanduinaV3CS.Tests
{
    // External programs as temperature sources, on their stand-ins in stubs/.
    public class ExternalProgramTests
    {
        internal static readonly string Stubs = Path.GetFullPath("../../../../../stubs");

        // Asks for the source as the program does until the tool, started by the first request
        // from its path, publishes; then stops the tool and removes the tester's input.
        internal static ExThermoEnumArgs ReadFromStartedTool(int softType, string tool)
        {
            ExThermoEnumArgs args = new ExThermoEnumArgs(9, softType);
            ExThermoClass.ExThermoEnumRequest(true, ref args);
            for (int i = 0; i < 50 && !args.Success; i++)
            {
                System.Threading.Thread.Sleep(100);
                ExThermoClass.ExThermoEnumRequest(true, ref args);
            }
            // Only this checkout's tool: its whole command line, with the full path.
            Process.Start("pkill", "-f -x \"python3 " + Stubs + "/" + tool + "\"").WaitForExit();
            File.Delete(Stubs + "/" + tool + ".input");
            return args;
        }

        [Fact]
        public void CoreTempIsStartedFromItsPathAndItsCoresAreListed()
        {
            File.WriteAllLines(Stubs + "/coretemp/CoreTemp.input", new[] { "TestCPU", "2", "2", "30 20 35 25", "100 90", "0", "1" });
            FanduinaSettings.CoreTempPath = Stubs + "/coretemp/CoreTemp";
            Harness.SetField(typeof(ExThermoClass), "CoreTempStarted", false);
            ExThermoEnumArgs args = ReadFromStartedTool(0, "coretemp/CoreTemp");
            Assert.Equal(new[] { "TestCPU Core0", "TestCPU Core1", "TestCPU CoreMean", "TestCPU CoreMax" }, args.ExThermoName.Cast<string>().Take(4));
            // Distance to TjMax: 100 - 30 and 100 - 20 on the first CPU, 90 - 35 and 90 - 25 on the second.
            Assert.Equal(new[] { 70.0, 80.0, 75.0, 80.0, 55.0, 65.0, 60.0, 80.0 }, args.ExThermoValue.Cast<double>());
        }
    

        [Fact]
        public void SpeedFanIsStartedFromItsPathAndItsTemperaturesAreListed()
        {
            File.WriteAllText(Stubs + "/speedfan/SpeedFan.input", "4550 3012");
            FanduinaSettings.SpeedfanPath = Stubs + "/speedfan/SpeedFan";
            Harness.SetField(typeof(ExThermoClass), "startedSF", false);
            ExThermoEnumArgs args = ReadFromStartedTool(1, "speedfan/SpeedFan");
            Assert.Equal(new[] { "SpeedFanTemperature(0)", "SpeedFanTemperature(1)" }, args.ExThermoName.Cast<string>());
            Assert.Equal(new[] { 45.5, 30.12 }, args.ExThermoValue.Cast<double>());
        }
    

        [Fact]
        public void WithNoPathTheProgramAsksForItAndACancelLeavesTheSourceEmpty()
        {
            // As on a fresh start: CoreTemp not yet launched and its message not yet shown.
            Harness.SetField(typeof(ExThermoClass), "CoreTempStarted", false);
            Harness.SetField(typeof(ExThermoClass), "MsgCTRunShown", false);
            FanduinaSettings.CoreTempPath = "";
            ExThermoEnumArgs args = new ExThermoEnumArgs(9, 0);
            var shown = Harness.Messages(() => ExThermoClass.ExThermoEnumRequest(true, ref args));
            Assert.Equal(Properties.Resources.MsgCoreTempRun, shown[0]);
            Assert.Equal(2, shown.Count);
            Assert.False(args.Success);
            Assert.Equal("", FanduinaSettings.CoreTempPath);
        }
    }
}
