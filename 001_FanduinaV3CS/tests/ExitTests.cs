/*
 * Makes the exit test run after all other test collections, then checks that the exit handler
 * saves settings which a fresh start restores. ExitLast sorts collections by whether their display
 * name contains ExitTests. The test changes three settings, exits, overwrites them and reloads
 * through SettingsLoad. The static settings are then reset for whatever runs after.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Xunit;
using Xunit.Abstractions;

[assembly: TestCollectionOrderer("FanduinaV3CS.Tests.ExitLast", "FanduinaV3CS.Tests")]

namespace FanduinaV3CS.Tests
{
    // Application.Exit ends every later message loop in this process, so these run last.
    public class ExitLast : ITestCollectionOrderer
    {
        public IEnumerable<ITestCollection> OrderTestCollections(IEnumerable<ITestCollection> collections)
        {
            // OrderBy on a bool key puts false before true and keeps ties in their order, so other
            // collections stay as they were and ExitTests goes last.
            return collections.OrderBy(c => c.DisplayName.Contains(nameof(ExitTests)));
        }
    }

    public class ExitTests
    {
        [Fact]
        public void ExitSavesSettingsAndTheNextStartRestoresThem()
        {
            Harness.SaveSettings();
            MainForm main = new MainForm();
            main.Show();
            FanduinaSettings.SidePanelOpacity = 0.7;
            FanduinaSettings.FicProp[1].PortName = "VRT1";
            FanduinaSettings.FicProp[0].VrtFancon.VrtFanParam[2].Tmax = 44;
            Harness.Call(main, "exitFanduinaV3_Click", null, EventArgs.Empty);
            // Overwritten so the asserts can pass only if SettingsLoad reads back what the exit
            // saved.
            FanduinaSettings.SidePanelOpacity = 1;
            FanduinaSettings.FicProp[1].PortName = "off";
            FanduinaSettings.FicProp[0].VrtFancon.VrtFanParam[2].Tmax = 50;

            Harness.Call(new MainForm(), "SettingsLoad");
            Assert.Equal(0.7, FanduinaSettings.SidePanelOpacity);
            Assert.Equal("VRT1", FanduinaSettings.FicProp[1].PortName);
            Assert.Equal(44, FanduinaSettings.FicProp[0].VrtFancon.VrtFanParam[2].Tmax);
            FanduinaSettings.SidePanelOpacity = 1;
            FanduinaSettings.FicProp[1].PortName = "off";
            FanduinaSettings.FicProp[0].VrtFancon = new VrtFanconStruct();
        }

    }
}
