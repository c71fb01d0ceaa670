using System;
using System.Globalization;
using System.Xml;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Wrapper for OpenXPD Test service.
    /// </summary>
    public sealed class JediSystemTest : IDisposable
    {
        #region Fields

        private readonly string _address;
        private readonly OxpdTestService _testService;
        private bool _disposed;

        #endregion

        #region Constructors

        /// <summary>
        /// Initialize an instance of the <see cref="JediSystemTest"/> class.
        /// </summary>
        /// <param name="address">The network address of the device.</param>
        /// <param name="adminPassword">The device's admin password, or null to use the default password.</param>
        internal JediSystemTest(string address, string adminPassword)
            : this(new DeviceNetworkAddress(address), adminPassword)
        {
        }

        /// <summary>
        /// Initialize an instance of the <see cref="JediSystemTest"/> class.
        /// </summary>
        /// <param name="address">The network address of the device.</param>
        /// <param name="adminPassword">The device's admin password, or null to use the default password.</param>
        internal JediSystemTest(DeviceNetworkAddress address, string adminPassword)
        {
            // The string form of the address is kept only for log messages; the service itself
            // gets the full address object.
            _address = address?.StringAddress ?? throw new ArgumentNullException(nameof(address));
            _testService = new OxpdTestService(address, adminPassword);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Releases all resources used by the <see cref="JediSystemTest"/> instance.
        /// </summary>
        public void Dispose()
        {
            // Repeated calls are harmless; only the first one disposes the test service.
            if (!_disposed)
            {
                _disposed = true;
                _testService.Dispose();
            }
        }

        /// <summary>
        /// Gets a value indicating whether Jedi System Test is enabled on the device.
        /// </summary>
        /// <returns><c>true</c> if Jedi System Test is enabled; otherwise, <c>false</c>.</returns>
        public bool IsEnabled()
        {
            try
            {
                Logger.Debug($"Checking whether SystemTest is enabled on device at {_address}.");
                // Each check fetches the configuration from the device afresh, so the result
                // reflects the current device state.
                var config = new JediTestConfiguration(_testService.GetTestConfiguration());

                return config.SystemTestEnabled;
            }
            catch (DeviceInvalidOperationException)
            {
                // A device that refuses the request is reported as not enabled instead of
                // throwing; other exceptions still propagate.
                return false;
            }
        }

        /// <summary>
        /// Gets a value indicating whether Jedi System Test is supported on the device.
        /// </summary>
        /// <returns><c>true</c> if Jedi System Test is supported; otherwise, <c>false</c>.</returns>
        public bool IsSupported()
        {
            try
            {
                Logger.Debug($"Checking whether SystemTest is supported on device at {_address}.");
                var config = new JediTestConfiguration(_testService.GetTestConfiguration());

                return config.SystemTestSupported;
            }
            catch (DeviceInvalidOperationException)
            {
                // As with the enabled check, a refusal from the device reads as not supported.
                return false;
            }
        }

        /// <summary>
        /// Enables Jedi System Test on the device.
        /// </summary>
        /// <returns><c>true</c> if successful; otherwise, <c>false</c>.</returns>
        public bool Enable()
        {
            try
            {
                var xTestConfig = _testService.GetTestConfiguration();
                var config = new JediTestConfiguration(xTestConfig);

                // Returning early on an already enabled device avoids writing the configuration
                // back needlessly.
                if (config.SystemTestEnabled)
                {
                    return true;
                }

                // Enabling is only attempted on a supported device; otherwise the method falls
                // through and reports false.
                if (config.SystemTestSupported)
                {
                    Logger.Debug($"Enabling SystemTest on device at {_address}.");
                    config.EnableTestMode();
                    // The device carries the test configuration as XML text inside the first child
                    // node, so the edited element is serialized back into that node before sending
                    // the original envelope.
                    xTestConfig.ChildNodes[0].InnerText = config.Configuration.ToString();
                    _testService.SetTestConfiguration(xTestConfig);

                    return true;
                }
            }
            catch (DeviceInvalidOperationException)
            {
                return false;
            }

            return false;
        }

        #endregion

        #region Helper Classes

        /// <summary>
        /// Parses the text-encoded test configuration and exposes the version, execution mode and
        /// test mode that decide support and enablement.
        /// </summary>
        private sealed class JediTestConfiguration
        {
            #region Constants

            /// <summary>
            /// Support requires the device to report this execution mode.
            /// </summary>
            private const int _productionMode = 3;

            /// <summary>
            /// Builds the decimal 1.1 (11 with scale 1); configurations below this version are not
            /// supported.
            /// </summary>
            private static readonly decimal _minVersion = new decimal(11, 0, 0, false, 1);

            #endregion

            #region Fields

            private readonly decimal _version;
            private readonly int _executionMode;
            private int _testMode;

            #endregion

            #region Constructors

            /// <summary>
            /// Initializes an instance of <see cref="JediTestConfiguration"/>.
            /// </summary>
            /// <param name="configuration">The XML configuration to wrap.</param>
            public JediTestConfiguration(XmlElement configuration)
            {
                // The first child node's text is itself an XML document; malformed text makes
                // Parse throw.
                Configuration = XElement.Parse(configuration.ChildNodes[0].InnerText);
                var xns = Configuration.GetDefaultNamespace();
                var xVersion = Configuration.Attribute("version");
                if (!decimal.TryParse(xVersion?.Value, NumberStyles.Number, CultureInfo.InvariantCulture, out _version))
                {
                    // A missing or unparsable version falls back to 1.0, which is below the
                    // minimum, so such devices read as unsupported.
                    _version = new decimal(10, 0, 0, false, 1);
                }

                var xExecutionMode = Configuration.Element(xns + "ExecutionMode");
                // Missing or non-numeric values become 0, which is never the required execution
                // mode.
                if (!int.TryParse(xExecutionMode?.Value, out _executionMode))
                {
                    _executionMode = 0;
                }

                var xTestMode = Configuration.Element(xns + "TestMode");
                // A missing test mode reads as 0, meaning not enabled.
                if (!int.TryParse(xTestMode?.Value, out _testMode))
                {
                    _testMode = 0;
                }
            }

            #endregion

            #region Properties

            /// <summary>
            /// Gets the wrapped XML configuration.
            /// </summary>
            public XElement Configuration { get; }

            /// <summary>
            /// Gets a value indicating whether the Jedi System Test is supported at all on the device.
            /// </summary>
            public bool SystemTestSupported
            {
                get
                {
                    // Example: version 1.1 with execution mode 3 is supported; version 1.0 or mode
                    // 2 is not.
                    var isSupported = _version >= _minVersion && _executionMode == _productionMode;
                    return isSupported;
                }
            }

            /// <summary>
            /// Gets a value indicating whether the Jedi System Test is enabled on the device.
            /// </summary>
            public bool SystemTestEnabled
            {
                get
                {
                    var isEnabled = _testMode == 1;
                    return isEnabled;
                }
            }

            #endregion

            #region Public Methods

            /// <summary>
            /// Sets test mode to 1 in both the cached field and the XML, creating the element in
            /// the default namespace if the device omitted it.
            /// </summary>
            public void EnableTestMode()
            {
                _testMode = 1;

                var xNamespace = Configuration.GetDefaultNamespace();
                var xTestMode = Configuration.Element(xNamespace + "TestMode");

                if (xTestMode == null)
                {
                    xTestMode = new XElement(xNamespace + "TestMode");
                    Configuration.Add(xTestMode);
                }

                // The XML value is what reaches the device; the field alone only affects the
                // enabled check.
                xTestMode.Value = _testMode.ToString();
            }

            #endregion
        }

        #endregion
    }
}
