using System;
using IXVEVO.DeviceAutomation.Sirius.Rest;

namespace IXVEVO.DeviceAutomation.Sirius
{
    public sealed partial class SiriusPowerManager
    {
        /// <summary>
        /// Calls the product actions service and translates transport failures into the library's
        /// exceptions.
        /// </summary>
        /// <param name="action">The call to make.</param>
        private void CallService(Action<ProductActionsClient> action)
        {
            try
            {
                action(_productActionsClient.Value);
            }
            catch (Exception ex) when (LedmFailure.IsTransportFailure(ex))
            {
                LogException(ex);
                throw LedmFailure.Translate(ex, "Sirius Product Actions", _address);
            }
        }
    }
}
