/*
 * Runs the Sirius UIv2 and UIv3 sub-families through DeviceFactory and RemoteControllerFactory and
 * checks what each controller action sends against the JSON log of the stub at that address. Most
 * tests count matching log entries before and after the action, since nothing here clears the log.
 * Two tests start their own processes through StandIn: an SNMP-only agent to force detection from
 * the SNMP id, and a fresh UIv2 device whose test service starts disabled.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Net;
using IXVEVO.DeviceAutomation;
using IXVEVO.DeviceAutomation.Sirius;
using IXVEVO.DeviceAutomation.Visor;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Visor.Tests
{
    /// <summary>
    /// The Sirius sub-families through the viewer's path (DeviceFactory, then
    /// RemoteControllerFactory) against stubs/printers/sirius.py, whose GET :8099/log shows what
    /// reached each stand-in.
    /// Needs the stand-ins running: python3 stubs/printers/host.py sirius
    /// </summary>
    public sealed class SiriusTests
    {
        private const string UIv2 = "127.0.0.21";
        private const string UIv3 = "127.0.0.22";

        [Theory]
        [InlineData(UIv2, typeof(SiriusUIv2Device), typeof(RemoteControllerSiriusUIv2))]
        [InlineData(UIv3, typeof(SiriusUIv3Device), typeof(RemoteControllerSiriusUIv3))]
        public void DeviceFactory_TellsTheSubFamilyFromTheUIAttributes(string address, Type device, Type controller)
        {
            IDevice created = DeviceFactory.Create(address, "admin");

            Assert.IsType(device, created);
            Assert.IsType(controller, RemoteControllerFactory.Create(created));
            ((IDisposable)created).Dispose();
        }

        [Fact]
        public void DeviceFactory_NoRestService_FallsBackToTheSnmpDeviceId()
        {
            // An SNMP agent with a UIv3 id and nothing on port 443.
            using (StandIn.SnmpAgent("127.0.0.23", "{'1.3.6.1.2.1.1.2.0': snmp.Oid('1.3.6.1.4.1.11.2.3.9.1.2.124')}"))
            {
                // The assertion runs inside the using, while the agent still answers; disposing
                // the StandIn kills its process afterwards.
                Assert.IsType<SiriusUIv3Device>(DeviceFactory.Create("127.0.0.23", "admin"));
            }
        }

        [Fact]
        public void DeviceFactory_WrongPassword_ThrowsDeviceSecurityException()
        {
            Assert.Throws<DeviceSecurityException>(() => DeviceFactory.Create(UIv2, "wrong"));
        }

        [Fact]
        public void GetScreenCapture_ReturnsThePanelImage()
        {
            using (Image image = Connect(UIv2).GetScreenCapture())
            {
                Assert.Equal(new[] { 480, 272 }, new[] { image.Width, image.Height });
            }
        }

        [Fact]
        public void GetDeviceProperties_ReadsTheDeviceOverSnmpV1()
        {
            var properties = Connect(UIv3).GetDeviceProperties();

            // Both values are read over SNMP version 1 from the table of the UIv3 stub.
            Assert.Equal("Sirius UIv3 MFP", properties["Model Name"]);
            Assert.Equal("SIR22", properties["Serial Number"]);
        }

        [Fact]
        public void PressScreen_PostsTheCoordinate()
        {
            Connect(UIv2).PressScreen(new Coordinate(211, 73));

            // Matches on both coordinates, so an older press at another point does not satisfy the
            // check.
            Assert.Contains(Log(UIv2), e => (string)e["op"] == "PressScreen" && (int)e["x"] == 211 && (int)e["y"] == 73);
        }

        [Fact]
        public void Press_SendsTheSoftKeyPayload()
        {
            int before = Count(UIv3, "PressKey", "key", "cancel");

            Connect(UIv3).Press(SpecialKey.Cancel);

            // Cancel has to produce exactly one new soft-key entry named "cancel".
            Assert.Equal(before + 1, Count(UIv3, "PressKey", "key", "cancel"));
        }

        [Fact]
        public void WakeDevice_ReadsTheScreenInfoVersionTheManifestNames()
        {
            // Only UIv3's manifest names ScreenInfoV2.
            int before = Count(UIv3, "ScreenInfo", "version", "V2");

            // The wake reads the screen info at the version the device manifest names, here V2.
            Connect(UIv3).WakeDevice();

            Assert.Equal(before + 1, Count(UIv3, "ScreenInfo", "version", "V2"));
        }

        [Fact]
        public void TestServiceOff_TheFirstRefusedCallSwitchesItOn_AndLogsNoError()
        {
            // A fresh UIv2 stand-in starts with its test service disabled.
            const string fresh = "127.0.0.121";
            var errors = new List<string>();
            // Collects the message of each error logged while the test runs; Logger.OnError is
            // reached through the type, so the handler also sees errors from other tests until it
            // is removed.
            EventHandler<LogEventArgs> onError = (s, e) => errors.Add(e.Message.ToString());
            Logger.OnError += onError;
            try
            {
                // Starts a separate host on its own address for this test alone, so its test
                // service is still off regardless of how the shared stubs were used before.
                using (new StandIn("host.py sirius:UIV2=" + fresh))
                {
                    // With the service off the device refuses a call during the wake; the
                    // controller has to enable the service and carry on.
                    Connect(fresh).WakeDevice();

                    Assert.Contains(Log(fresh), e => (string)e["op"] == "TestServiceConfig" && (string)e["state"] == "enabled");
                }
            }
            finally
            {
                // Removed in finally so that a failed assertion does not leave the handler
                // attached.
                Logger.OnError -= onError;
            }
            // Checked after the handler is removed, and only messages naming this address count,
            // so errors that other tests log meanwhile do not fail it.
            Assert.DoesNotContain(errors, m => m.Contains(fresh));
        }

        [Fact]
        public void RebootDevice_PutsThePowerCycle()
        {
            int before = Log(UIv2).Count(e => (string)e["op"] == "Reboot");

            Connect(UIv2).RebootDevice();

            Assert.Equal(before + 1, Log(UIv2).Count(e => (string)e["op"] == "Reboot"));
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

        private static int Count(string address, string op, string field, string value)
        {
            // A missing field reads as null and never equals a non-null value.
            return Log(address).Count(e => (string)e["op"] == op && (string)e[field] == value);
        }
    }
}
