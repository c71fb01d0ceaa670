namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// How <see cref="StringMatcher"/> compares a value with an input.
    /// </summary>
    public enum StringMatch
    {
        /// <summary>
        /// The input equals the value.
        /// </summary>
        Exact,

        /// <summary>
        /// The input contains the value.
        /// </summary>
        Contains,

        /// <summary>
        /// The input starts with the value.
        /// </summary>
        StartsWith,

        /// <summary>
        /// The input ends with the value.
        /// </summary>
        EndsWith,

        /// <summary>
        /// The value is a regular expression that matches the input.
        /// </summary>
        Regex
    }
}
