namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// SNMP v3 segment.
    /// </summary>
    public interface ISegment
    {
        /// <summary>
        /// Gets data.
        /// </summary>
        /// <param name="version">Snmp version.</param>
        /// <returns>Data</returns>
        /// <exception cref="System.ArgumentOutOfRangeException">If length is invalid.</exception>
        ISnmpData GetData(VersionCode version);

        /// <summary>
        /// Converts the instance to <see cref="Sequence"/>.
        /// </summary>
        Sequence ToSequence();
    }
}
