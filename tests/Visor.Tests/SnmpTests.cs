using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using IXVEVO.DeviceAutomation;
using Xunit;

namespace Visor.Tests
{
    /// <summary>
    /// The SNMP wrapper (Snmp over the SNMP library stand-in) against the demo table of
    /// stubs/printers/snmp.py, started fresh for each test on its own loopback address.
    /// </summary>
    public sealed class SnmpTests : IDisposable
    {
        private const string Address = "127.0.0.9";

        // Loopback address where nothing listens.
        private const string Silent = "127.0.0.8";

        // Oz control panel branch: display contents at E.65.1, their counter at E.64.
        private const string E = "1.3.6.1.4.1.11.2.3.9.4.2.1.1.2";

        private readonly StandIn _agent = new StandIn("snmp.py " + Address);

        public void Dispose()
        {
            _agent.Dispose();
        }

        [Fact]
        public void Get_ReadsIntegerTextAndObjectIdentifier()
        {
            var snmp = new Snmp(Address);

            Assert.Equal(2, snmp.Get<int>("1.3.6.1.2.1.25.3.2.1.5.1"));
            Assert.Equal("Demo agent", snmp.Get("1.3.6.1.2.1.1.1.0"));
            Assert.Equal("1.3.6.1.4.1.11.2.3.9.1.2.84", snmp.Get("1.3.6.1.2.1.1.2.0"));
        }

        [Fact]
        public void Set_StoresTheValueOnTheAgent()
        {
            var snmp = new Snmp(Address);

            snmp.Set("1.3.6.1.2.1.43.5.1.1.3.1", 4);

            Assert.Equal(4, snmp.Get<int>("1.3.6.1.2.1.43.5.1.1.3.1"));
        }

        [Theory]
        [InlineData(false)]
        [InlineData(true)]
        public void Walk_ReturnsTheRowsOfTheSubtreeOnly(bool forceSnmpV1)
        {
            var rows = new Snmp(Address, forceSnmpV1).Walk("1.3.6.1.2.1.25.3.2.1.1").ToList();

            Assert.Equal(new[] { 1, 2, 3 }, rows.Select(n => n.ToType<int>()));
            Assert.Equal("1.3.6.1.2.1.25.3.2.1.1.3", rows.Last().Oid);
        }

        [Fact]
        public void Stream_JoinsTheChunksReadWhileTheCounterHolds()
        {
            // The demo counter changes on its first two reads (1, 2, 3, 3...), so the chunks of
            // the first pass are stale and the walk is repeated.
            using (var stream = (MemoryStream)new Snmp(Address).Stream(E + ".65.1", E + ".64"))
            {
                Assert.Equal("3-1;3-2;3-3;", Encoding.UTF8.GetString(stream.ToArray()));
            }
        }

        [Fact]
        public void Get_UnknownOidOverV1_ThrowsSnmpExceptionNameNotFound()
        {
            var error = Assert.Throws<SnmpException>(() => new Snmp(Address, true).Get<int>("1.3.6.1.2.1.1.99.0"));

            Assert.True(error.SnmpNameNotFound);
        }

        [Fact]
        public void Get_NothingAnswers_ThrowsDeviceCommunicationExceptionAfterEveryTry()
        {
            var snmp = new Snmp(Silent) { Timeout = TimeSpan.FromMilliseconds(200), Retries = 2 };
            var watch = Stopwatch.StartNew();

            Assert.Throws<DeviceCommunicationException>(() => snmp.Get<int>("1.3.6.1.2.1.1.1.0"));
            Assert.True(watch.ElapsedMilliseconds >= 600, watch.ElapsedMilliseconds.ToString());
        }
    }
}
