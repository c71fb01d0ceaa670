/*
 * Chooses which PhoenixDevice subtype to build by asking the device's control panel service about
 * its display: a two-line non-touch display, a touch display with a physical "LEFT ARROW" button,
 * or another touch display. Anything else falls back to the base PhoenixDevice. The temporary
 * service is disposed before returning, and communication failures are rethrown with the device
 * address.
 */
using System;
using System.Linq;
using IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    internal sealed class PhoenixDeviceFactory : IDeviceFactory
    {
        public IDevice Create(DeviceConstructionParameterCollection parameters)
        {
            if( parameters == null ) throw new ArgumentNullException("parameters");

            PhoenixDevice device = null;
            var address = parameters.GetAddress();

            try
            {
                using( var service = new PhoenixControlPanelService(address) )
                {
                    var displayInfo = service.GetDisplayInfo();
                    // Example: NumberOfLines 2 with TouchEnabled false gives the two-line device;
                    // 2 lines with touch goes to the touch branch instead.
                    var isTwoLineDisplay = ((displayInfo.NumberOfLines == 2) && !displayInfo.TouchEnabled);

                    if( isTwoLineDisplay )
                    {
                        device = new PhoenixTwoLineDevice(parameters);
                    }
                    else if( displayInfo.TouchEnabled )
                    {
                        var physicalButtons = service.GetPhysicalButtons();

                        // Button names are compared case-insensitively, so "left arrow" also
                        // matches.
                        var isMagicframe = physicalButtons.Contains("LEFT ARROW", StringComparer.OrdinalIgnoreCase);

                        if( isMagicframe ) device = new PhoenixMagicFrameDevice(parameters);
                        else device = new PhoenixNovaDevice(parameters);
                    }
                }
            }
            catch( DeviceCommunicationException ex )
            {
                // Only DeviceCommunicationException is wrapped; other exceptions from the service,
                // such as PhoenixInvalidOperationException, propagate as they are.
                throw new DeviceCommunicationException(String.Format("Device at {0} could not be contacted.", address), ex);
            }


            // Reached with device still null for a non-touch display whose line count is not 2.
            var result = device ?? new PhoenixDevice(parameters);
            return result;
        }
    }
}
