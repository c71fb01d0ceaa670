/*
 * Checks the Phoenix Nova and MagicFrame devices and their controllers against stub devices whose
 * log endpoint returns an object holding a "log" array and a "typed" string. Unlike the other
 * family tests, Connect clears that log first. Each test therefore sees only the entries its own
 * calls produced and can assert exact sequences and the last entry.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Net;
using IXVEVO.DeviceAutomation;
using IXVEVO.DeviceAutomation.Phoenix;
using IXVEVO.DeviceAutomation.Visor;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Visor.Tests
{
    /// <summary>
    /// The Phoenix jobs through the device factory and the viewer's controllers. Needs the
    /// stand-ins running: python3 stubs/printers/host.py phoenix
    /// </summary>
    public class PhoenixTests
    {
        private const string Nova = "127.0.0.41";
        private const string MagicFrame = "127.0.0.42";

        [Theory]
        [InlineData(Nova, typeof(PhoenixNovaDevice), typeof(RemoteControllerPhoenixNova))]
        [InlineData(MagicFrame, typeof(PhoenixMagicFrameDevice), typeof(RemoteControllerPhoenixMagicFrame))]
        public void DeviceFactory_TellsNovaFromMagicFrame(string address, Type device, Type controller)
        {
            // The cast throws if the factory returns a device of another type, and the using
            // disposes the device even when an assertion fails.
            using (var phoenix = (PhoenixDevice)DeviceFactory.Create(address, "admin"))
            {
                Assert.IsType(device, phoenix);
                Assert.IsType(controller, RemoteControllerFactory.Create(phoenix));
            }
        }

        [Fact]
        public void GetScreenCapture_HasThePanelsSize()
        {
            using (Image image = Connect(MagicFrame).GetScreenCapture())
            {
                Assert.Equal(new System.Drawing.Size(480, 272), image.Size);
            }
        }

        [Fact]
        public void GetDeviceProperties_ReadsSnmp_WithoutFirmwareRevision()
        {
            Dictionary<string, string> properties = Connect(Nova).GetDeviceProperties();

            Assert.Equal("Phoenix Nova stand-in", properties["Model Name"]);
            Assert.Equal("20240115", properties["Firmware Datecode"]);
            // For the Nova the key has to be absent altogether, while the datecode is still
            // present.
            Assert.False(properties.ContainsKey("Firmware Revision"));
        }

        [Fact]
        public void PressScreen_And_WakeDevice_TouchTheScreen()
        {
            RemoteController controller = Connect(Nova);

            controller.PressScreen(new Coordinate(12, 34));
            controller.WakeDevice();

            JToken[] touches = Log(Nova).Where(e => (string)e["op"] == "touch").ToArray();
            // The press logs its own coordinate and the wake logs a touch at -1,-1, so the two
            // appear in call order.
            Assert.Equal(new[] { "12,34", "-1,-1" }, touches.Select(e => e["x"] + "," + e["y"]));
        }

        [Fact]
        public void SwipeScreen_Nova_MovesAlongTheLargerAxis()
        {
            Connect(Nova).SwipeScreen(new Coordinate(10, 10), new Coordinate(110, 40));

            JToken move = Log(Nova).Last();
            Assert.Equal("move", (string)move["op"]);
            // The swipe spans 100 along x and 30 along y; only the larger axis is kept, and the
            // stub logs it as -100, opposite in sign to end minus start.
            Assert.Equal(-100, (int)move["dx"]);
            Assert.Equal(0, (int)move["dy"]);
        }

        [Fact]
        public void Type_Nova_TwoPanelKeyboard_UsesShiftAndFooter()
        {
            // Typed returns the stub's whole typed buffer, so the shift and panel switches must
            // leave exactly "A1b" and nothing else.
            Connect(Nova).Type("A1b");

            Assert.Equal("A1b", Typed(Nova));
        }

        [Fact]
        public void Type_MagicFrame_SwitchesThreePanelLayouts()
        {
            // Lower case, upper case, a digit, a symbol and a space together reach all three
            // layouts; the buffer holds only this text because Connect cleared it.
            Connect(MagicFrame).Type("aB3@ z");

            Assert.Equal("aB3@ z", Typed(MagicFrame));
        }

        [Fact]
        public void Press_SendsTheSoftKeyName()
        {
            RemoteController controller = Connect(MagicFrame);

            // Enter has no MagicFrame soft key, so IsSupported reports false; Left does have one,
            // and the last logged entry carries its button name and the action URN.
            Assert.False(controller.IsSupported(SpecialKey.Enter));
            controller.Press(SpecialKey.Left);

            JToken press = Log(MagicFrame).Last();
            Assert.Equal("LEFT ARROW", (string)press["button"]);
            Assert.Equal("urn:automation/cpDevicePressButton", (string)press["action"]);
        }

        private static RemoteController Connect(string address)
        {
            // Clearing happens before connecting, so the connection's own requests are still
            // logged; only entries from earlier tests are dropped.
            Clear(address);
            return RemoteControllerFactory.Create(DeviceFactory.Create(address, "admin"));
        }

        private static JToken[] Log(string address)
        {
            using (var client = new WebClient())
            {
                return JObject.Parse(client.DownloadString("http://" + address + ":8099/log"))["log"].ToArray();
            }
        }

        private static string Typed(string address)
        {
            using (var client = new WebClient())
            {
                return (string)JObject.Parse(client.DownloadString("http://" + address + ":8099/log"))["typed"];
            }
        }

        private static void Clear(string address)
        {
            using (var client = new WebClient())
            {
                // UploadString sends a POST with an empty body, and the response is ignored.
                client.UploadString("http://" + address + ":8099/log/clear", "");
            }
        }
    }
}
