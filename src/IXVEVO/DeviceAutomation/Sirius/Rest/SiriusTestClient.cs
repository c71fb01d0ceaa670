/*
 * Drives the device's LEDM test service: enabling it, reading its manifest and capabilities, and
 * controlling the UI. UI control covers screen capture, screen presses, key presses and widget
 * actions. Every payload is built in the test-service namespace. Reads use GET, config changes and
 * widget actions use PUT, and presses use POST.
 */
using System;
using System.IO;
using System.Net;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Sirius.Rest
{
    public sealed class SiriusTestClient : LedmClientBase
    {
        private readonly XNamespace _testNamespace = (XNamespace)"http://www.hp.com/schemas/imaging/con/ledm/testservice/2011/11/28";

        public SiriusTestClient(string address, string adminPassword) : base(address, adminPassword)
        { }

        public SiriusTestClient(IPAddress address, string adminPassword) : base(address?.ToString(), adminPassword)
        { }

        public bool GetConfigState()
        {
            var document = XElement.Parse(LedmGet("TestService/Config"));
            var state = (string)document.Element(_testNamespace + "State");
            // Only a State of enabled, in any letter case, returns true; a missing State element
            // gives false.
            var result = state?.Equals("enabled", StringComparison.OrdinalIgnoreCase) ?? false;
            return result;
        }

        public void SetConfigState(bool enable)
        {
            // Wraps State in TestServiceConfig, so enable false sends State with the text
            // disabled.
            var payload = new XElement(
                _testNamespace + "TestServiceConfig",
                new XElement(
                    _testNamespace + "State",
                    enable ? "enabled" : "disabled"));

            LedmPut("TestService/Config", payload);
        }

        public XElement GetManifest()
        {
            var xml = LedmGet("TestService/TestServiceManifest.xml");
            var manifest = XElement.Parse(xml);
            return manifest;
        }

        public XElement GetCapabilities()
        {
            var xml = LedmGet("TestService/TestServiceCap.xml");
            var capabilities = XElement.Parse(xml);
            return capabilities;
        }

        public Stream ScreenCapture()
        {
            // The returned stream is a memory copy of the capture, and the caller disposes it.
            var result = LedmGetStream("TestService/UI/ScreenCapture");
            return result;
        }

        public void ScreenPress(int xCoordinate, int yCoordinate)
        {
            // Coordinates go as element text, so (120, 45) becomes X-Coordinate 120 and
            // Y-Coordinate 45.
            var payload = new XElement(
                _testNamespace + "ScreenPress",
                new XElement(
                    _testNamespace + "X-Coordinate",
                    xCoordinate),
                new XElement(
                    _testNamespace + "Y-Coordinate",
                    yCoordinate));

            LedmPost("TestService/UI/ScreenPress", payload);
        }

        public void KeyPress(string key)
        {
            // The key string is sent unchanged as the Key element's text.
            var payload = new XElement(_testNamespace + "Key", key);
            LedmPost("TestService/UI/KeyPress", payload);
        }

        public string GetScreenInfo()
        {
            var result = LedmGet("TestService/UI/ScreenInfo");
            return result;
        }

        /// <summary>
        /// Same as GetScreenInfo but from the V2 path; both return the raw response text unparsed.
        /// </summary>
        public string GetScreenInfoV2()
        {
            var result = LedmGet("TestService/UI/ScreenInfo/V2");
            return result;
        }

        public void PerformAction(string widgetId, string action)
        {
            // Delegates with a null value, so no Value element is sent.
            PerformAction(widgetId, action, null);
        }

        public void PerformAction(string widgetId, string action, string value)
        {
            // The XElement constructor ignores a null child, so Value appears inside Action only
            // when a value is given.
            var payload = new XElement(
                _testNamespace + "Widget",
                new XElement(_testNamespace + "Id", widgetId),
                new XElement(
                    _testNamespace + "Action",
                    new XElement(_testNamespace + "Type", action),
                    value != null ? new XElement(_testNamespace + "Value", value) : null));

            LedmPut("TestService/UI/ScreenInfo", payload);
        }
    }
}
