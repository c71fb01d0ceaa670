namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The administrator password of the device to construct.
    /// </summary>
    public class AdminPasswordParameter : DeviceConstructionParameter
    {
        internal string Password { get; }

        /// <summary>
        /// Gets the parameter name.
        /// </summary>
        public override string Name => "AdminPassword";

        /// <summary>
        /// Gets the parameter value.
        /// </summary>
        public override object Value => Password;

        /// <summary>
        /// Initializes a new instance of the <see cref="AdminPasswordParameter" /> class.
        /// </summary>
        /// <param name="password">The administrator password; may be <c>null</c>.</param>
        public AdminPasswordParameter(string password)
        {
            Password = password;
        }
    }
}
