/*
 * Checks that DeviceFactory picks the right Jedi device type for each stub address, and that the
 * controller RemoteControllerFactory builds from it sends each action to the service the stub
 * logs. Every test connects with a new device, acts once, then reads the stub's JSON log back over
 * HTTP. The tests never clear that log, so most of them count matching entries before and after
 * the action instead of expecting an exact log.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Net;
using IXVEVO.DeviceAutomation;
using IXVEVO.DeviceAutomation.Jedi;
using IXVEVO.DeviceAutomation.Visor;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Visor.Tests
{
    /// <summary>
    /// The Jedi sub-families through the viewer's path (DeviceFactory, then
    /// RemoteControllerFactory) against stubs/printers/jedi.py, whose GET :8099/log shows what
    /// reached each stand-in.
    /// Needs the stand-ins running: python3 stubs/printers/host.py jedi
    /// </summary>
    public sealed class JediTests
    {
        /// <summary>
        /// Each loopback address hosts one sub-family, and the factory has to tell them apart from
        /// what that device reports.
        /// </summary>
        private const string Omni = "127.0.0.11";
        private const string Windjammer = "127.0.0.12";
        private const string FourLine = "127.0.0.13";

        // stubs/printers/oids.py
        private const string SleepMode = "1.3.6.1.4.1.32473.1.1.0";
        private const string GeneralReset = "1.3.6.1.2.1.43.5.1.1.3.1";

        [Theory]
        [InlineData(Omni, typeof(JediOmniDevice), typeof(RemoteControllerJediOmni))]
        [InlineData(Windjammer, typeof(JediWindjammerDevice), typeof(RemoteControllerJediWindjammer))]
        [InlineData(FourLine, typeof(JediFourLineDevice), typeof(RemoteControllerJediFourLine))]
        public void DeviceFactory_TellsTheSubFamilyFromTheLookAndFeel(string address, Type device, Type controller)
        {
            IDevice created = DeviceFactory.Create(address, "admin");

            Assert.IsType(device, created);
            Assert.IsType(controller, RemoteControllerFactory.Create(created));
            ((IDisposable)created).Dispose();
        }

        [Fact]
        public void JediDeviceFactory_NoUIConfigurationService_ThrowsDeviceCommunicationException()
        {
            // The top-level factory then tries the next family.
            Assert.Throws<DeviceCommunicationException>(() => new JediDeviceFactory().Create(new DeviceConstructionParameterCollection("127.0.0.99", "admin")));
        }

        [Fact]
        public void DeviceFactory_WrongPassword_ThrowsDeviceSecurityException()
        {
            var ex = Assert.Throws<DeviceSecurityException>(() => DeviceFactory.Create(Omni, "wrong"));

            // The message has to embed the address given to Create, character for character.
            Assert.Equal("Admin password for device at " + Omni + " is not valid.", ex.Message);
        }

        [Fact]
        public void GetScreenCapture_ReturnsThePanelImage()
        {
            using (Image image = Connect(Omni).GetScreenCapture())
            {
                // Compares width and height as one array so a failure shows both numbers at once.
                Assert.Equal(new[] { 800, 480 }, new[] { image.Width, image.Height });
            }
        }

        [Fact]
        public void GetDeviceProperties_ReadsTheDeviceOverSnmp()
        {
            var properties = Connect(Windjammer).GetDeviceProperties();

            // Both values come from the SNMP table of the stub at this address and are read back
            // under these property names.
            Assert.Equal("Jedi Windjammer MFP", properties["Model Name"]);
            Assert.Equal("JEDI-12", properties["Serial Number"]);
        }

        [Fact]
        public void Omni_Type_ReachesTheControlPanelService()
        {
            // The GUID makes the text unique, so Contains cannot match an entry that an earlier
            // run left in the log.
            string text = "omni " + Guid.NewGuid();

            Connect(Omni).Type(text);

            Assert.Contains(Log(Omni), e => (string)e["op"] == "Type" && (string)e["text"] == text);
        }

        [Fact]
        public void Omni_Swipe_ReachesTheTouchServer()
        {
            Connect(Omni).SwipeScreen(new Coordinate(700, 101), new Coordinate(100, 101));

            // The call passes no duration, so the 250 the stub logs has to be supplied on the
            // controller's side; the start x of 700 and end x of 100 must also keep their order.
            Assert.Contains(Log(Omni), e => (string)e["op"] == "Swipe" && (int)e["start"][0] == 700 && (int)e["end"][0] == 100 && (int)e["duration"] == 250);
        }

        [Fact]
        public void Windjammer_Type_ReachesTheRemoteUserInterface()
        {
            string text = "windjammer " + Guid.NewGuid();

            Connect(Windjammer).Type(text);

            Assert.Contains(Log(Windjammer), e => (string)e["op"] == "Type" && (string)e["text"] == text);
        }

        [Fact]
        public void Windjammer_Wake_PressesTheScreenCorner()
        {
            // The wake shows up as a screen press with x equal to 0; counting first keeps older
            // presses in the log from satisfying the check.
            int before = Count(Windjammer, "PressScreen", "x", 0);

            Connect(Windjammer).WakeDevice();

            Assert.True(Count(Windjammer, "PressScreen", "x", 0) > before);
        }

        [Fact]
        public void FourLine_Cancel_PressesTheStopKey()
        {
            int before = Count(FourLine, "PressKey", "key", "StopKey");

            Connect(FourLine).Press(SpecialKey.Cancel);

            // Greater-than rather than exactly one more, so extra presses made during the call
            // still pass.
            Assert.True(Count(FourLine, "PressKey", "key", "StopKey") > before);
        }

        [Fact]
        public void FourLine_Wake_SetsTheSleepModeOverSnmp()
        {
            int before = Count(FourLine, "SnmpSet", "oid", SleepMode);

            Connect(FourLine).WakeDevice();

            // On the FourLine the wake is an SNMP set on the sleep-mode OID, whereas the
            // Windjammer presses the screen.
            Assert.True(Count(FourLine, "SnmpSet", "oid", SleepMode) > before);
        }

        [Fact]
        public void Reboot_ResetsTheDeviceOverSnmp()
        {
            int before = Count(Omni, "SnmpSet", "oid", GeneralReset);

            // Omni serves as the example here; the reboot goes out as an SNMP set, not through a
            // panel service.
            Connect(Omni).RebootDevice();

            Assert.True(Count(Omni, "SnmpSet", "oid", GeneralReset) > before);
        }

        private static RemoteController Connect(string address)
        {
            // Each call builds a new device and controller, so tests share no connection state.
            return RemoteControllerFactory.Create(DeviceFactory.Create(address, "admin"));
        }

        private static JArray Log(string address)
        {
            using (var client = new WebClient())
            {
                // Downloads the whole log on every call, so each Count makes its own HTTP request
                // and sees entries from all earlier tests and runs.
                return JArray.Parse(client.DownloadString($"http://{address}:8099/log"));
            }
        }

        private static int Count(string address, string op, string key, JToken value)
        {
            // An entry without the key reads as null, which DeepEquals never equates with a
            // non-null value, so such entries are not counted.
            return Log(address).Count(e => (string)e["op"] == op && JToken.DeepEquals(e[key], value));
        }
    }
}
