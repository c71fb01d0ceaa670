using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.CompilerServices;
using Xunit;

namespace Visor.Tests
{
    /// <summary>
    /// A Python stand-in from stubs/printers started for one test; it is ready once it prints
    /// "ready", and disposing it ends it.
    /// </summary>
    internal sealed class StandIn : IDisposable
    {
        private readonly Process _process;

        /// <summary>
        /// Runs python3 with the arguments in stubs/printers.
        /// </summary>
        public StandIn(string arguments)
        {
            var start = new ProcessStartInfo("python3", arguments)
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                WorkingDirectory = Path.Combine(RepositoryRoot(), "stubs", "printers")
            };
            _process = Process.Start(start);
            string line;
            do
            {
                line = _process.StandardOutput.ReadLine(); // host.py first names each device it starts
            } while (line != null && line != "ready");
            Assert.Equal("ready", line);
        }

        /// <summary>
        /// An SNMP agent at the address serving the table, a Python expression over the snmp
        /// and oids modules.
        /// </summary>
        public static StandIn SnmpAgent(string address, string table)
        {
            return new StandIn("-c \"import sys, threading, oids, snmp; snmp.start_snmp(sys.argv[1], " + table
                               + "); print('ready', flush=True); threading.Event().wait()\" " + address);
        }

        public void Dispose()
        {
            if (!_process.HasExited)
                _process.Kill();
            _process.WaitForExit();
            _process.Dispose();
        }

        private static string RepositoryRoot([CallerFilePath] string path = null)
        {
            return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(path), "..", ".."));
        }
    }
}
