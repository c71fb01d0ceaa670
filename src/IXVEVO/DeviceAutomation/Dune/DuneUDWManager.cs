namespace IXVEVO.DeviceAutomation.Dune
{
    using IXVEVO.DeviceAutomation.Dune.UDW;

    /// <summary>
    /// Class of UDW manager.
    /// </summary>
    public sealed class DuneUDWManager
    {
        private dynamic _udw;

        /// <summary>
        /// Construct UDWmanager.
        /// </summary>
        /// <param name="udw">The udw.</param>
        internal DuneUDWManager(DuneUnderware udw)
        {
            _udw = udw ?? throw new System.ArgumentNullException("udw");
        }

        /// <summary>
        /// Skips the OOBE setup prompt.
        /// </summary>
        public void ByPassOOBEPrompt()
        {
            // Only the setup-completed override is set; nothing here checks that the device
            // accepted it.
            _udw.mainApp.DeviceSetupManager.overrideCompletedPersistent(true);
        }
    }
}
