/*
 * Tests the core value types, the HTTP messenger and the SNMP device readings the device jobs rely
 * on. Most tests build a value and assert on it directly. The HTTP test runs an HttpListener on a
 * port found by FreePort, serves each request on a worker task and answers through Reply. The SNMP
 * test starts a Python agent through StandIn.SnmpAgent and disposes it when the test ends.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using System.Xml.Linq;
using IXVEVO.DeviceAutomation;
using IXVEVO.DeviceAutomation.Dune;
using IXVEVO.DeviceAutomation.Jedi;
using Xunit;

namespace Visor.Tests
{
    /// <summary>
    /// Rules of the core types the device jobs rest on.
    /// </summary>
    public class CoreTests
    {
        /// <summary>
        /// The host-name case keeps its text while IPAddress stays null, so the null-conditional
        /// ToString yields the null expected here.
        /// </summary>
        [Theory]
        [InlineData("127.0.0.11", "127.0.0.11")]
        [InlineData("printer.example", null)]
        public void DeviceNetworkAddress_KeepsTheTextAndParsesOnlyIPAddresses(string address, string expectedIP)
        {
            var parsed = new DeviceNetworkAddress(address);

            Assert.Equal(address, parsed.StringAddress);
            Assert.Equal(expectedIP, parsed.IPAddress?.ToString());
        }

        [Fact]
        public void DeviceNetworkAddress_MalformedIPAddress_ThrowsFormatException()
        {
            // The text has the shape of a dotted quad but its last part exceeds 255, so it is
            // rejected instead of being kept as a host name.
            Assert.Throws<FormatException>(() => new DeviceNetworkAddress("10.0.0.300"));
        }

        [Fact]
        public void ParameterCollection_GivesAddressAndPassword_BesideFamilyParameters()
        {
            // The collection initializer adds a family-specific parameter after the constructor
            // has taken the address and password, and the asserts show that all three can still be
            // read.
            var parameters = new DeviceConstructionParameterCollection("127.0.0.11", null)
            {
                new JediDebugAddressParameter("127.0.0.99")
            };

            Assert.Equal("127.0.0.11", parameters.GetAddress().StringAddress);
            Assert.Null(parameters.GetAdminPassword());
            Assert.Equal("127.0.0.99", parameters.OfType<JediDebugAddressParameter>().Single().Value.ToString());
            // The IPAddress overload also stores the password, which is returned unchanged.
            Assert.Equal("admin", new DeviceConstructionParameterCollection(IPAddress.Loopback, "admin").GetAdminPassword());
        }

        [Fact]
        public void GetByDescription_MatchesTheDescription_CaseOnlyWhenAsked()
        {
            Assert.Equal(DuneEngineManager.EngineWorkingMode.Mechless, "mechless".GetByDescription<DuneEngineManager.EngineWorkingMode>(true));
            Assert.Equal("MECHLESS", DuneEngineManager.EngineWorkingMode.Mechless.GetDescription());
            // With false, the lowercase text does not match the "MECHLESS" description, and the
            // lookup throws instead of returning a default value.
            Assert.Throws<ArgumentException>(() => "mechless".GetByDescription<DuneEngineManager.EngineWorkingMode>(false));
        }

        [Fact]
        public void StringMatcher_MatchTypesCaseAndWhiteSpace()
        {
            Assert.True(StringMatcher.IsMatch("Tray 1", "Tray1 Letter", StringMatch.StartsWith, false, true));
            Assert.False(StringMatcher.IsMatch("tray", "Tray1", StringMatch.StartsWith, false));
            Assert.True(StringMatcher.IsMatch("^Tr.y\\d$", "tray1", StringMatch.Regex, true));
            Assert.False(StringMatcher.IsMatch(null, "Tray", StringMatch.Contains, true));
            // "A4" is contained in both "A4 Long" and "A4", yet the exact entry is chosen although
            // it is listed second.
            Assert.Equal("A4", StringMatcher.FindBestMatch("A4", new[] { "A4 Long", "A4", "Letter" }, StringMatch.Contains, false));
            // When no candidate matches, the result is null rather than an exception.
            Assert.Null(StringMatcher.FindBestMatch("A3", new[] { "A4" }, StringMatch.Exact, true));
        }

        [Fact]
        public void Coordinate_EqualByPosition_NegativesIncluded()
        {
            Assert.True(new Coordinate(-1, -1) == new Coordinate(-1, -1));
            Assert.True(new Coordinate(-1, -1) != new Coordinate(0, 0));
            Assert.Equal(new BoundingBox(new Coordinate(2, 3), new Size(4, 5)), new BoundingBox(new Coordinate(2, 3), new Size(4, 5)));
        }

        [Fact]
        public async Task HttpMessenger_SendsPayloadWithBasicCredential_AndLetsAnErrorStatusThrowWebException()
        {
            var port = FreePort();
            using (var listener = new HttpListener())
            {
                listener.Prefixes.Add($"http://127.0.0.1:{port}/");
                listener.AuthenticationSchemes = AuthenticationSchemes.Basic;
                listener.Start();
                var messenger = new HttpMessenger
                {
                    ContentType = "text/xml",
                    Credential = new NetworkCredential("admin", "secret"),
                    Expect100Continue = false
                };

                // GetContext blocks until a request arrives, so the server side runs on a worker
                // task while this thread sends the request synchronously; it packs the method,
                // credentials and body into one string for a single assertion.
                var served = Task.Run(() =>
                {
                    var context = listener.GetContext();
                    var identity = (HttpListenerBasicIdentity)context.User.Identity;
                    var body = new StreamReader(context.Request.InputStream).ReadToEnd();
                    Reply(context, 200, "ok");
                    return $"{context.Request.HttpMethod} {identity.Name}:{identity.Password} {body}";
                });
                var response = HttpMessenger.ExecuteRequest(
                    messenger.BuildRequest(new Uri($"http://127.0.0.1:{port}/a"), HttpVerb.Post, new XElement("Key", "home")));

                Assert.Equal("ok", response.Body);
                // Awaiting after the response also rethrows any failure on the server side.
                Assert.Equal("POST admin:secret <Key>home</Key>", await served);

                // A 500 reply makes ExecuteRequest throw a WebException, whose Response still
                // carries the status code.
                var failing = Task.Run(() => Reply(listener.GetContext(), 500, "fault"));
                var error = Assert.Throws<WebException>(() =>
                    HttpMessenger.ExecuteRequest(messenger.BuildRequest(new Uri($"http://127.0.0.1:{port}/b"), HttpVerb.Get)));
                // The server task is awaited before the listener is disposed at the end of the
                // using block.
                await failing;
                Assert.Equal(HttpStatusCode.InternalServerError, ((HttpWebResponse)error.Response).StatusCode);
            }
        }

        [Fact]
        public void DeviceSnmp_ReadsTheDeviceTableOfTheStandIns()
        {
            const string address = "127.0.0.7";
            using (StandIn.SnmpAgent(address, "oids.device_table('.1.3.6.1.4.1.11.2.3.9.1.2.84', 'Model', 'X1', 'SN1', 'R1', '20240101')"))
            {
                // The second argument is the same flag SnmpTests passes as forceSnmpV1.
                var snmp = new Snmp(address, true);

                Assert.Equal(".1.3.6.1.4.1.11.2.3.9.1.2.84", DeviceSnmp.GetDeviceId(snmp));
                Assert.Equal("X1", DeviceSnmp.GetModelNumber(snmp));
                Assert.Equal(DeviceStatus.Running, DeviceSnmp.GetDeviceStatus(snmp));
                Assert.Equal(PowerState.Awake, DeviceSnmp.GetPowerState(snmp));
            }
        }

        /// <summary>
        /// Closing the response sends it; without this the client would keep waiting for the reply.
        /// </summary>
        private static void Reply(HttpListenerContext context, int status, string body)
        {
            var bytes = Encoding.UTF8.GetBytes(body);
            context.Response.StatusCode = status;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        /// <summary>
        /// Port 0 lets the system choose a free port, and the probe is stopped at once so the
        /// HttpListener can bind to that port.
        /// </summary>
        private static int FreePort()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }
    }
}
