namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// This interface represents an MIB construct.
    /// </summary>
    public interface IConstruct
    {
        /// <summary>
        /// Name of the construct.
        /// </summary>
        string Name { get; set; }

        /// <summary>
        /// Line number in the .mib file.
        /// </summary>
        /// <remarks>For internal use only.</remarks>
        int Line { get; set; }

        /// <summary>
        /// Char position in line in the .mib file.
        /// </summary>
        /// <remarks>For internal use only.</remarks>
        int CharPositionInLine { get; set; }

        /// <summary>
        /// Module that contains the construct.
        /// </summary>
        string Module { get; set; }
    }
}
