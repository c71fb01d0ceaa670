namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The status of a printer, with the values of hrPrinterStatus (HOST-RESOURCES-MIB).
    /// A value the device does not define reads as <see cref="None"/>.
    /// </summary>
    public enum PrinterStatus
    {
        /// <summary>
        /// No status was read.
        /// </summary>
        None = 0,

        /// <summary>
        /// Another status.
        /// </summary>
        Other = 1,

        /// <summary>
        /// The status is unknown.
        /// </summary>
        Unknown = 2,

        /// <summary>
        /// The printer is idle.
        /// </summary>
        Idle = 3,

        /// <summary>
        /// The printer is printing.
        /// </summary>
        Printing = 4,

        /// <summary>
        /// The printer is warming up.
        /// </summary>
        Warmup = 5
    }
}
