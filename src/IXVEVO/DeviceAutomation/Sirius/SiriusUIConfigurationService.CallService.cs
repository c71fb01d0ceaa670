using System;
using IXVEVO.DeviceAutomation.Sirius.Rest;

namespace IXVEVO.DeviceAutomation.Sirius
{
    internal sealed partial class SiriusUIConfigurationService
    {
        /// <summary>
        /// Calls the UI configuration service and translates transport failures into the library's
        /// exceptions.
        /// </summary>
        /// <param name="action">The call to make.</param>
        /// <returns>The result of the call.</returns>
        private T CallService<T>(Func<UIConfigurationClient, T> action)
        {
            try
            {
                return action(_uiConfigClient.Value);
            }
            catch (Exception ex) when (LedmFailure.IsTransportFailure(ex))
            {
                LogException(ex);
                throw LedmFailure.Translate(ex, "Sirius UI Config", _address);
            }
        }
    }
}
