/*
 * Checks top-level device detection across all families, the consistency of the key maps between
 * SpecialKey and each family's keys, and that MainForm recovers from a failed connect. The
 * detection tests rely either on the family stubs at fixed loopback addresses or on a one-off SNMP
 * agent started through StandIn.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using IXVEVO.DeviceAutomation;
using IXVEVO.DeviceAutomation.Dune;
using IXVEVO.DeviceAutomation.Jedi;
using IXVEVO.DeviceAutomation.Oz;
using IXVEVO.DeviceAutomation.Phoenix;
using IXVEVO.DeviceAutomation.Sirius;
using IXVEVO.DeviceAutomation.Tooling;
using IXVEVO.DeviceAutomation.Visor;
using Xunit;

namespace Visor.Tests
{
    /// <summary>
    /// The viewer's device detection, key maps and form. The family tests need the printer
    /// stand-ins running (stubs/printers/host.py).
    /// </summary>
    public class ViewerTests
    {
        // Loopback address where nothing listens.
        private const string Silent = "127.0.0.99";

        /// <summary>
        /// One address per family, each served by that family's stub; the controller is only
        /// checked for being non-null.
        /// </summary>
        [Theory]
        [InlineData("127.0.0.12", typeof(JediWindjammerDevice))]
        [InlineData("127.0.0.22", typeof(SiriusUIv3Device))]
        [InlineData("127.0.0.31", typeof(OzWindjammerDevice))]
        [InlineData("127.0.0.41", typeof(PhoenixNovaDevice))]
        [InlineData("127.0.0.52", typeof(DuneDevice))]
        public void DeviceFactory_ChoosesTheFamilyOfTheDevice(string address, Type expected)
        {
            IDevice device = DeviceFactory.Create(address, "admin");

            Assert.IsType(expected, device);
            Assert.NotNull(RemoteControllerFactory.Create(device));
            (device as IDisposable)?.Dispose();
        }

        [Fact]
        public void DeviceFactory_NothingAnswers_ThrowsDeviceCommunicationException()
        {
            var watch = Stopwatch.StartNew();

            Assert.Throws<DeviceCommunicationException>(() => DeviceFactory.Create(Silent, "admin"));
            // Detection has to give up at an address where nothing listens, and the whole attempt
            // must fail within 30 seconds.
            Assert.True(watch.Elapsed < TimeSpan.FromSeconds(30), watch.Elapsed.ToString());
        }

        [Fact]
        public void DeviceFactory_DeviceOfNoFamily_ThrowsUnknownDeviceTypeException()
        {
            // An SNMP agent with an id no family claims, and no other service.
            using (StandIn.SnmpAgent("127.0.0.98", "{'1.3.6.1.2.1.1.2.0': snmp.Oid('1.3.6.1.4.1.11.2.3.9.1.2.999')}"))
            {
                // The agent does answer, so the failure has to come from an id that no family
                // claims, not from a communication error.
                Assert.Throws<UnknownDeviceTypeException>(() => DeviceFactory.Create("127.0.0.98", "admin"));
            }
        }

        [Fact]
        public void KeyMaps_UnmappedKeysReadNull_AndEveryFamilyKeyIsReachable()
        {
            foreach (SpecialKey key in Enum.GetValues(typeof(SpecialKey)))
            {
                // For every SpecialKey, IsMapped has to agree with whether the indexer returns a
                // value, so unmapped keys read as null instead of throwing.
                Assert.Equal(KeyMaps.JediHardKeys.IsMapped(key), KeyMaps.JediHardKeys[key].HasValue);
                Assert.Equal(KeyMaps.SpecialCharacters.IsMapped(key), KeyMaps.SpecialCharacters[key].HasValue);
                Assert.Equal(KeyMaps.OzHardKeys.IsMapped(key), KeyMaps.OzHardKeys[key].HasValue);
                Assert.Equal(KeyMaps.PhoenixSoftKeys.IsMapped(key), KeyMaps.PhoenixSoftKeys[key].HasValue);
                Assert.Equal(KeyMaps.SiriusSoftKeys.IsMapped(key), KeyMaps.SiriusSoftKeys[key].HasValue);
            }
            Assert.Null(KeyMaps.JediHardKeys[SpecialKey.None]);
            Assert.Null(KeyMaps.OzHardKeys[SpecialKey.Help]);

            var keys = Enum.GetValues(typeof(SpecialKey)).Cast<SpecialKey>().ToList();
            // Every special character, Phoenix soft key and Sirius soft key has to be the mapped
            // value of at least one SpecialKey; the two hard key maps are not checked this way.
            Assert.All(Enum.GetValues(typeof(SpecialCharacter)).Cast<SpecialCharacter>(), c => Assert.Contains(keys, k => KeyMaps.SpecialCharacters[k] == c));
            Assert.All(Enum.GetValues(typeof(PhoenixSoftKey)).Cast<PhoenixSoftKey>(), s => Assert.Contains(keys, k => KeyMaps.PhoenixSoftKeys[k] == s));
            Assert.All(Enum.GetValues(typeof(SiriusSoftKey)).Cast<SiriusSoftKey>(), s => Assert.Contains(keys, k => KeyMaps.SiriusSoftKeys[k] == s));
        }

        [Fact]
        public void MainForm_ConnectWhereNothingAnswers_ShowsErrorAndStaysUsable()
        {
            // The form is given an address where nothing listens; the test never clicks Connect
            // and waits for the attempt the form makes on its own.
            using (var form = new MainForm(Silent, "admin"))
            {
                form.Show();
                var status = form.Controls.OfType<StatusStrip>().Single();
                // The Connect button sits inside a FlowLayoutPanel on the form; First throws if no
                // button carries that text.
                Button connect = form.Controls.OfType<FlowLayoutPanel>().SelectMany(p => p.Controls.OfType<Button>()).First(b => b.Text == "Connect");

                var watch = Stopwatch.StartNew();
                // DoEvents pumps the message queue so the form's thread can process updates while
                // the test waits for Connect to be enabled again and item 1 to show the error
                // icon, giving up after 60 seconds.
                while (!(connect.Enabled && Equals(status.Items[1].Tag, StatusIcon.Error)) && watch.Elapsed < TimeSpan.FromSeconds(60))
                {
                    Application.DoEvents();
                }

                // Item 0 shows the connection state as text, and item 1 carries the status icon in
                // its Tag.
                Assert.Equal(ConnectionState.Disconnected.ToString(), status.Items[0].Text);
                Assert.Equal(StatusIcon.Error, status.Items[1].Tag);
            }
        }
    }
}
