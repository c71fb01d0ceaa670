using System;
using System.ServiceModel;
using System.ServiceModel.Security;
using IXVEVO.DeviceAutomation.Jedi.Oxpd.Test;

namespace IXVEVO.DeviceAutomation.Jedi
{
    internal sealed partial class OxpdTestService
    {
        /// <summary>
        /// Runs one call on the lazily created client and turns WCF failures into the library's
        /// device exceptions. A fault becomes DeviceInvalidOperationException, which
        /// JediSystemTest reads as "not supported". When allowRetry is true, a missing endpoint
        /// gets one EnableService call and one more try.
        /// </summary>
        private T CallService<T>(Func<OxpdTestClient, T> action, bool allowRetry)
        {
            // FaultException, both security exceptions and EndpointNotFoundException derive from
            // CommunicationException, so they must come before its handler.
            try
            {
                return action(_oxpdTest.Value);
            }
            catch (FaultException ex)
            {
                LogException(ex);
                throw new DeviceInvalidOperationException(ex.Message);
            }
            catch (MessageSecurityException ex)
            {
                LogException(ex);
                throw new DeviceSecurityException("Admin password for device at " + _address + " is not valid.", ex);
            }
            catch (SecurityNegotiationException ex)
            {
                LogException(ex);
                throw new NetworkConfigurationException("Device at " + _address + " does not have a trusted certificate.");
            }
            catch (TimeoutException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException("OXPd Test service at " + _address + " did not respond.", ex);
            }
            catch (EndpointNotFoundException ex)
            {
                LogException(ex);

                // The nested calls pass false, so a second failure is reported instead of looping.
                if (allowRetry)
                {
                    CallService(n =>
                    {
                        n.EnableService();
                        return true;
                    }, false);
                    return CallService(action, false);
                }

                throw new DeviceCommunicationException("OXPd Test service could not be found at " + _address + ".", ex);
            }
            catch (CommunicationException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException("OXPd Test service at " + _address + " could not be contacted.", ex);
            }
        }
    }
}
