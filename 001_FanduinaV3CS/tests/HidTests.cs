/*
 * Connects a controller window to simulated board VRT0, re-enumerates the ports, and checks that
 * the port box starts with "off", ends with VRT0 and holds no HID entry.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace FanduinaV3CS.Tests
{
    // USB HID boards: this machine has none attached.
    public class HidTests
    {
        [Fact]
        public void WithNoBoardAttachedThePortBoxListsNoHidEntries()
        {
            using (FanduinoInterface fic = Harness.ConnectVrt(0))
            {
                fic.PortEnum();
                string[] ports = Harness.Field<ComboBox>(fic, "comboBoxPort").Items.Cast<string>().ToArray();
                Assert.Equal("off", ports.First());
                Assert.Equal("VRT0", ports.Last());
                Assert.DoesNotContain(ports, p => p.StartsWith("HID"));
            }
        }
    }
}
