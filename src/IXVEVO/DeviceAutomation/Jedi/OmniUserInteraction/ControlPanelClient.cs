/*
 * Wraps a WCF channel to a device control panel service so callers can type on the physical
 * keyboard, press hard keys and signal user activity. The constructor takes the binding and
 * endpoint from a ControlPanelClientMode. Each public method writes a trace line with its name and
 * arguments, then forwards the call to the channel unchanged.
 */
using System.Runtime.CompilerServices;
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    public sealed class ControlPanelClient : ClientBase<IControlPanel>
    {
        public string Address { get; }

        /// <summary>
        /// The value goes straight into the WCF user-name credentials. Set it before the first
        /// call, because WCF credentials become read-only once the channel factory has opened.
        /// </summary>
        public string AdminPassword
        {
            get { return ClientCredentials.UserName.Password; }
            set { ClientCredentials.UserName.Password = value; }
        }

        /// <summary>
        /// The mode gives the binding and the endpoint; the user name is always "admin".
        /// </summary>
        public ControlPanelClient(string address, ControlPanelClientMode mode) : base(mode.CreateDefaultBinding(), mode.BuildEndpointAddress(address))
        {
            Address = address;
            ClientCredentials.UserName.UserName = "admin";
        }

        public void TypeOnPhysicalKeyboard(string textToType, bool ensureActivity)
        {
            LogMethodCall(new object[] { textToType, ensureActivity });
            Channel.TypeOnPhysicalKeyboard(textToType, ensureActivity);
        }

        public void PressHardKey(PanelButton keyToPress)
        {
            LogMethodCall(new object[] {keyToPress});
            Channel.PressHardKey(keyToPress);
        }

        public void SignalUserActivity()
        {
            LogMethodCall();
            Channel.SignalUserActivity();
        }

        /// <summary>
        /// CallerMemberName fills methodName with the calling method's name, so callers pass only
        /// their arguments. Parameters stays null for calls that take none.
        /// </summary>
        private void LogMethodCall(object[] parameters = null, [CallerMemberName] string methodName = null)
        {
            Logger.Trace($"CPQ call to {Address}: {Logger.BuildMethodCall(methodName, parameters)}");
        }
    }
}
