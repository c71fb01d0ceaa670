/*
 * Creates S900Device instances behind the IDeviceFactory interface, rejecting a null parameter
 * collection before construction.
 */
using System;

namespace IXVEVO.DeviceAutomation.S900
{
    internal sealed class S900DeviceFactory : IDeviceFactory
    {
        public IDevice Create(DeviceConstructionParameterCollection parameters)
        {
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }

            // Returned as IDevice; callers cast to S900Device for S900-only members.
            IDevice device = new S900Device(parameters);
            return device;
        }
    }
}
