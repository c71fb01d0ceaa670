using System;

using IXVEVO.DeviceAutomation.Sirius.Rest;

namespace IXVEVO.DeviceAutomation.Sirius
{
	internal sealed partial class SiriusControlPanelService
	{
		/// <summary>
		/// Presses the specified soft key.
		/// </summary>
		/// <param name="key">The key to press.</param>
		public void PressKey(SiriusSoftKey key)
		{
			var keyPayload = SiriusPayloadAttribute.GetPayloadString(key);
			CallService(n => n.KeyPress(keyPayload));
		}

		/// <summary>
		/// Presses the specified screen coordinate.
		/// </summary>
		/// <param name="coordinate">The X and Y screen pixel.</param>
		public void PressScreen(Coordinate coordinate)
		{
			this.ScreenPress(coordinate);
		}

		/// <summary>
		/// Calls the test service and translates transport failures into the library's exceptions.
		/// </summary>
		/// <param name="action">The call to make.</param>
		/// <param name="allowRetry">
		/// True to enable a disabled test service and repeat the call once when the device refuses it.
		/// </param>
		/// <returns>The result of the call.</returns>
		private T CallService<T>(Func<SiriusTestClient, T> action, bool allowRetry)
		{
			try
			{
				return action(_testClient.Value);
			}
			catch (Exception ex) when (LedmFailure.IsTransportFailure(ex))
			{
				// A refused call may mean the test service is off. It is switched on and the call
				// repeated once; the nested calls pass false, so they never retry again, and log
				// their own failure. Only a call that fails for good is logged.
				if (allowRetry && LedmFailure.IsRefusal(ex) && !CallService(n => n.GetConfigState(), false))
				{
					CallService(n => { n.SetConfigState(true); return true; }, false);
					return CallService(action, false);
				}

				LogException(ex);
				throw LedmFailure.Translate(ex, "Sirius Test UI", _address);
			}
		}
	}
}
