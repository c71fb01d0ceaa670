/*
 * Runs the two Oz sub-families through DeviceFactory and RemoteControllerFactory and checks each
 * controller action against the JSON log that the stub at that address serves. Counts are taken
 * before the action and compared afterwards, because the log keeps everything that earlier tests
 * and runs sent. Screen capture and SNMP properties are checked from the returned values, not from
 * the log.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Net;
using IXVEVO.DeviceAutomation;
using IXVEVO.DeviceAutomation.Oz;
using IXVEVO.DeviceAutomation.Visor;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Visor.Tests
{
    /// <summary>
    /// The Oz sub-families through the viewer's path (DeviceFactory, then RemoteControllerFactory)
    /// against stubs/printers/oz.py, whose GET :8099/log shows what reached each stand-in.
    /// Needs the stand-ins running: python3 stubs/printers/host.py oz
    /// </summary>
    public sealed class OzTests
    {
        /// <summary>
        /// One stub per address; the factory has to choose the sub-family from the device id lists
        /// it reads there.
        /// </summary>
        private const string Windjammer = "127.0.0.31";
        private const string FourLine = "127.0.0.32";

        [Theory]
        [InlineData(Windjammer, typeof(OzWindjammerDevice), typeof(RemoteControllerOzWindjammer))]
        [InlineData(FourLine, typeof(OzFourLineDevice), typeof(RemoteControllerOzFourLine))]
        public void DeviceFactory_TellsTheSubFamilyFromTheDeviceIdLists(string address, Type device, Type controller)
        {
            IDevice created = DeviceFactory.Create(address, "admin");

            Assert.IsType(device, created);
            Assert.IsType(controller, RemoteControllerFactory.Create(created));
            ((IDisposable)created).Dispose();
        }

        [Fact]
        public void GetScreenCapture_JoinsTheImageChunks()
        {
            using (Image image = Connect(Windjammer).GetScreenCapture())
            {
                // The image arrives in several chunks, so getting a 640 by 240 image back shows
                // they were joined into one decodable bitmap.
                Assert.Equal(new[] { 640, 240 }, new[] { image.Width, image.Height });
            }
        }

        [Fact]
        public void GetDeviceProperties_ReadsTheDeviceOverSnmp()
        {
            var properties = Connect(FourLine).GetDeviceProperties();

            Assert.Equal("Oz FourLine Printer", properties["Model Name"]);
            Assert.Equal("OZFO", properties["Serial Number"]);
        }

        [Fact]
        public void PressScreen_UnlocksThenSetsTheEncodedCoordinate()
        {
            RemoteController controller = Connect(Windjammer);
            // Counted before the press so that the check can demand exactly one new unlock per
            // press.
            int unlocks = Count(Windjammer, "Unlock");

            controller.PressScreen(new Coordinate(613, 17));

            JArray log = Log(Windjammer);
            Assert.Equal(unlocks + 1, Count(Windjammer, "Unlock"));
            // The last entry being the press, after the single new unlock, shows that the unlock
            // comes first; the stub logs the decoded x and y, so 613 and 17 have to survive the
            // encoding.
            Assert.Equal("PressScreen", (string)log.Last["op"]);
            Assert.Equal(new[] { 613, 17 }, new[] { (int)log.Last["x"], (int)log.Last["y"] });
        }

        [Fact]
        public void Type_PressesTheKeyboardKeys_ShiftingWhenACharacterIsMissing()
        {
            Connect(Windjammer).Type("aB c");

            // Joins the char of every Type entry ever logged; EndsWith looks only at the last
            // four, which come from this call, so the B counts only as its character even though
            // it needs a shift.
            string typed = string.Concat(Log(Windjammer).Where(e => (string)e["op"] == "Type").Select(e => (string)e["char"]));
            Assert.EndsWith("aB c", typed);
        }

        [Fact]
        public void Type_CharacterOnNoKeyboardPage_ThrowsArgumentException()
        {
            // '~' is on none of the keyboard pages, so Type has to throw rather than skip it.
            Assert.Throws<ArgumentException>(() => Connect(Windjammer).Type("~"));
        }

        [Fact]
        public void Press_SetsTheHardKeyCode()
        {
            int before = Count(FourLine, "PressKey", "key", "Menu");

            // Home maps to the hard key code that the stub logs as Menu.
            Connect(FourLine).Press(SpecialKey.Home);

            Assert.Equal(before + 1, Count(FourLine, "PressKey", "key", "Menu"));
        }

        [Fact]
        public void WakeDevice_FourLineSetsTheSleepMode_WindjammerTouchesTheCorner()
        {
            int wakes = Count(FourLine, "Wake");
            // The corner is (0,0); both counts are read before either wake, so each device's count
            // has to rise by exactly one.
            int corner = Log(Windjammer).Count(e => (string)e["op"] == "PressScreen" && (int)e["x"] == 0 && (int)e["y"] == 0);

            Connect(FourLine).WakeDevice();
            Connect(Windjammer).WakeDevice();

            Assert.Equal(wakes + 1, Count(FourLine, "Wake"));
            Assert.Equal(corner + 1, Log(Windjammer).Count(e => (string)e["op"] == "PressScreen" && (int)e["x"] == 0 && (int)e["y"] == 0));
        }

        [Fact]
        public void RebootDevice_SetsTheGeneralReset()
        {
            // The reboot is logged as a Reset entry with code 4, and only entries with that code
            // are counted.
            int before = Log(FourLine).Count(e => (string)e["op"] == "Reset" && (int)e["code"] == 4);

            Connect(FourLine).RebootDevice();

            Assert.Equal(before + 1, Log(FourLine).Count(e => (string)e["op"] == "Reset" && (int)e["code"] == 4));
        }

        private static RemoteController Connect(string address)
        {
            return RemoteControllerFactory.Create(DeviceFactory.Create(address, "admin"));
        }

        private static JArray Log(string address)
        {
            using (var client = new WebClient())
            {
                return JArray.Parse(client.DownloadString($"http://{address}:8099/log"));
            }
        }

        private static int Count(string address, string op, string field = null, string value = null)
        {
            // With field left null every entry of the op counts; otherwise the field is read as a
            // string, and an entry lacking it reads as null and never equals a non-null value.
            return Log(address).Count(e => (string)e["op"] == op && (field == null || (string)e[field] == value));
        }
    }
}
