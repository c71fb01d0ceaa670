/*
 * Drives the Dune device jobs through DeviceFactory and RemoteControllerFactory against two
 * servers on fixed loopback addresses, one with a dial panel and one with a workflow panel. Each
 * test connects through Connect, which first clears that server's log, then performs one action
 * and reads the log back from port 8099. The last log entry is the request the device job sent, so
 * the tests check the operation, selector, key or coordinates that reached the server.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Net;
using IXVEVO.DeviceAutomation;
using IXVEVO.DeviceAutomation.Dune;
using IXVEVO.DeviceAutomation.Visor;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Visor.Tests
{
    /// <summary>
    /// The Dune jobs through the device factory and the viewer's controllers. Needs the stand-ins
    /// running: python3 stubs/printers/host.py dune
    /// </summary>
    public class DuneTests
    {
        /// <summary>
        /// The panel kind is picked from what each device reports, not from the address itself.
        /// </summary>
        private const string Dial = "127.0.0.51";
        private const string Workflow = "127.0.0.52";

        [Theory]
        [InlineData(Dial, typeof(ProSelectDialControlPanel), typeof(RemoteControllerDuneDial))]
        [InlineData(Workflow, typeof(WorkflowControlPanel), typeof(RemoteControllerDuneWorkflow))]
        public void DeviceFactory_PicksThePanelFromTheExperience(string address, Type panel, Type controller)
        {
            // DeviceFactory returns a base type, so the cast is needed to reach ControlPanel, and
            // the using block disposes the device.
            using (var dune = (DuneDevice)DeviceFactory.Create(address, "admin"))
            {
                Assert.IsType(panel, dune.ControlPanel);
                Assert.IsType(controller, RemoteControllerFactory.Create(dune));
            }
        }

        [Fact]
        public void GetScreenCapture_DecodesTheTestServersScreenshot()
        {
            using (Image image = Connect(Dial).GetScreenCapture())
            {
                Assert.Equal(new System.Drawing.Size(480, 272), image.Size);
            }
        }

        [Fact]
        public void GetDeviceProperties_TakesFirmwareFromCdm()
        {
            Dictionary<string, string> properties = Connect(Workflow).GetDeviceProperties();

            Assert.Equal("Dune Workflow stand-in", properties["Model Name"]);
            Assert.Equal("DN.5.6.0", properties["Firmware Revision"]);
            Assert.Equal("20240301", properties["Firmware Datecode"]);
        }

        [Fact]
        public void PressScreen_Dial_ClicksTheDial()
        {
            // On the dial panel, the click logged for this coordinate names a selector and the
            // middle button instead of a position.
            Connect(Dial).PressScreen(new Coordinate(30, 40));

            JToken click = Log(Dial).Last();
            Assert.Equal("Click", (string)click["operation"]);
            Assert.Equal("#CurrentAppText", (string)click["selector"]);
            Assert.Equal("middle", (string)click["button"]);
        }

        [Fact]
        public void PressScreen_Workflow_ClicksAtTheCoordinate()
        {
            // On the workflow panel, the coordinate reaches the server unchanged.
            Connect(Workflow).PressScreen(new Coordinate(30, 40));

            JToken click = Log(Workflow).Last();
            Assert.Equal("Click", (string)click["operation"]);
            Assert.Equal("30,40", click["x"] + "," + click["y"]);
        }

        [Fact]
        public void SwipeScreen_TurnsTheDial_OrScrolls()
        {
            Connect(Dial).SwipeScreen(new Coordinate(200, 10), new Coordinate(50, 20));
            Connect(Workflow).SwipeScreen(new Coordinate(10, 300), new Coordinate(20, 100));

            JToken turn = Log(Dial).Last();
            Assert.Equal("Wheel", (string)turn["operation"]);
            // The dial swipe from x 200 to x 50 becomes a horizontal wheel turn, and the test pins
            // its amount at 180.
            Assert.Equal(180, (int)turn["wheelX"]);
            JToken scroll = Log(Workflow).Last();
            Assert.Equal("Wheel", (string)scroll["operation"]);
            // Swiping upward from y 300 to y 100 becomes a vertical scroll with positive wheelY.
            Assert.True((int)scroll["wheelY"] > 0);
        }

        [Fact]
        public void Type_Workflow_TypesIntoTheFocusedField()
        {
            // Quotes and backslashes must reach the field unchanged, so any escaping on the way
            // has to be undone.
            Connect(Workflow).Type("a \"b\" c:\\d\\");

            JToken keys = Log(Workflow).Last();
            Assert.Equal("SpiceTextField[activeFocus=true]", (string)keys["selector"]);
            Assert.Equal("a \"b\" c:\\d\\", (string)keys["text"]);
        }

        [Fact]
        public void Press_Dial_SendsKeypadKeys()
        {
            RemoteController controller = Connect(Dial);

            Assert.True(controller.IsSupported(SpecialKey.Enter));
            controller.Press(SpecialKey.Enter);

            Assert.Equal("ENTER", (string)Log(Dial).Last()["key"]);
        }

        [Fact]
        public void Press_Workflow_SendsHardKeys_ButNeverOffersHelp()
        {
            RemoteController controller = Connect(Workflow);

            // Help is reported as unsupported on the workflow panel, while Back is sent as a hard
            // key.
            Assert.False(controller.IsSupported(SpecialKey.Help));
            controller.Press(SpecialKey.Back);

            Assert.Equal("BACK", (string)Log(Workflow).Last()["key"]);
        }

        [Fact]
        public void RebootDevice_ShutsDownTheMainApp()
        {
            // A reboot is logged as the main app's shutdown with argument "1".
            Connect(Workflow).RebootDevice();

            JToken shutdown = Log(Workflow).Last();
            Assert.Equal("shutdown", (string)shutdown["op"]);
            Assert.Equal("1", (string)shutdown["arg"]);
        }

        [Theory]
        [InlineData(Dial)]
        [InlineData(Workflow)]
        public void WakeDevice_SetsTheSleepModeOverSnmp(string address)
        {
            Connect(address).WakeDevice();

            Assert.Equal("wake", (string)Log(address).Last()["op"]);
        }

        /// <summary>
        /// Clearing first makes the last log entry the one this test caused, since tests against
        /// the same address share one server log.
        /// </summary>
        private static RemoteController Connect(string address)
        {
            Clear(address);
            return RemoteControllerFactory.Create(DeviceFactory.Create(address, "admin"));
        }

        /// <summary>
        /// The server returns JSON whose "log" array holds the entries in the order they were sent.
        /// </summary>
        private static JToken[] Log(string address)
        {
            using (var client = new WebClient())
            {
                return JObject.Parse(client.DownloadString("http://" + address + ":8099/log"))["log"].ToArray();
            }
        }

        private static void Clear(string address)
        {
            using (var client = new WebClient())
            {
                client.UploadString("http://" + address + ":8099/log/clear", "");
            }
        }
    }
}
