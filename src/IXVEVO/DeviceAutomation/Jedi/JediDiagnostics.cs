/*
 * Gathers diagnostic data from a Jedi device: memory counters, ring-buffer dumps and crash dumps.
 * Service calls use one DiagnosticsClient that is created on first use and then reused. Every such
 * call passes through CallService, which logs WCF failures and rethrows them as device exceptions.
 * Memory counters also read an HTTP endpoint directly, outside that translation. Dispose closes
 * the client only if one was ever created.
 */
using System;
using System.IO;
using System.Net;
using System.ServiceModel;
using System.ServiceModel.Security;
using System.Xml.Linq;
using IXVEVO.DeviceAutomation.Jedi.Diagnostics;


namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Provides methods for collecting diagnostic information from a Jedi device.
    /// </summary>
    public sealed class JediDiagnostics : IDisposable
    {
        /// <summary>
        /// Host string used for the client, for the HTTP URL and for error messages.
        /// </summary>
        private readonly string _address;
        private readonly string _adminPassword;
        /// <summary>
        /// Lazy&lt;T&gt; built from a factory delegate is thread-safe by default, so concurrent
        /// first calls still create a single client.
        /// </summary>
        private readonly Lazy<DiagnosticsClient> _diagnostics;


        internal JediDiagnostics(DeviceNetworkAddress address, string adminPassword)
        {
            // Throws ArgumentNullException when address is null or when its StringAddress is null,
            // because ?? throws in both cases.
            _address = address?.StringAddress ?? throw new ArgumentNullException(nameof(address));
            _adminPassword = adminPassword;
            _diagnostics = new Lazy<DiagnosticsClient>(CreateDiagnosticsClient);

            // Runs in the constructor so it comes before the first HTTPS call made by the lazily
            // created client.
            NetworkConfiguration.ConfigureCertificateAcceptance();
        }


        private DiagnosticsClient CreateDiagnosticsClient()
        {
            DiagnosticsClient client = new DiagnosticsClient(_address)
            {
                AdminPassword = _adminPassword,
            };

            return client;
        }


        /// <summary>
        /// Gets the memory counters from the device.
        /// </summary>
        /// <returns>
        /// Memory counters for the device.
        /// </returns>
        public XDocument GetMemoryCounters()
        {
            // The snapshot comes back as XML text; XDocument.Parse throws XmlException if that
            // text is not well-formed.
            string mem = CallService(n => n.RunTask("Diagnostics", "GetSnapshot", "MemoryLeakMode", "true"));
            XDocument ret = XDocument.Parse(mem);

            // Uses plain HTTP on port 9222 rather than the diagnostics client, so failures here
            // surface as WebException and CallService does not translate them.
            WebRequest request = WebRequest.Create(new Uri("http://" + _address + ":9222/diagnostics/memory?format=xml"));
            WebResponse response = request.GetResponse();
            using (StreamReader reader = new StreamReader(response.GetResponseStream()))
            {
                string temp = reader.ReadToEnd();
                // The memory XML is added as a child of the snapshot's root, so the result is one
                // document holding both parts.
                ret.Root.Add(XElement.Parse(temp));
            }

            return ret;
        }

        /// <summary>
        /// Dumps the ring buffers to the eventlog visible directory.
        /// </summary>
        public void DumpRingBuffers()
        {
            CallService(n => n.DumpRingBuffers());
        }

        /// <summary>
        /// Creates a crash dump.
        /// </summary>
        /// <returns>
        /// URL of the crash dump file.
        /// </returns>
        public string CreateCrashDump()
        {
            string ret = CallService(n => n.CreateCrashDump());
            return ret;
        }


        /// <summary>
        /// Adapts a void call to the generic overload by returning a dummy true, so both overloads
        /// share one set of handlers.
        /// </summary>
        private void CallService(Action<DiagnosticsClient> action)
        {
            CallService(client =>
            {
                action.Invoke(client);
                return true;
            });
        }

        private T CallService<T>(Func<DiagnosticsClient, T> action)
        {
            // FaultException and the security and endpoint exceptions derive from
            // CommunicationException, so the general CommunicationException handler must stay
            // last.
            try
            {
                // Reading Value creates the client on the first call, so an exception raised while
                // creating it also passes through these handlers.
                return action.Invoke(_diagnostics.Value);
            }
            catch (FaultException ex)
            {
                LogException(ex);
                throw new DeviceInvalidOperationException(ex.Message);
            }
            catch (MessageSecurityException ex)
            {
                LogException(ex);
                throw new DeviceSecurityException("Admin password for device at " 
                    + _address + " is not valid.", ex);
            }
            catch (SecurityNegotiationException ex)
            {
                LogException(ex);
                throw new NetworkConfigurationException("Device at " 
                    + _address + " does not have a trusted certificate.");
            }
            catch (TimeoutException ex)
            {
                // TimeoutException is not a CommunicationException, so it needs its own handler.
                LogException(ex);
                throw new DeviceCommunicationException(
                    "Diagnostics service at " + _address + " did not respond.", ex);
            }
            catch (EndpointNotFoundException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException(
                    "Diagnostics service could not be found at " + _address + ".", ex);
            }
            catch (CommunicationException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException(
                    "Diagnostics service at " + _address + " could not be contacted.", ex);
            }
        }

        private void LogException(Exception ex)
        {
            Logger.Error("Call to Diagnostics service at " + _address + " threw " + ex.GetType().Name
                + ": " + ex.Message, ex);
        }

        void IDisposable.Dispose()
        {
            // Checking IsValueCreated keeps Dispose from creating a client only to close it.
            if (_diagnostics.IsValueCreated)
            {
                _diagnostics.Value.CloseOrAbort();
            }
        }
    }
}
