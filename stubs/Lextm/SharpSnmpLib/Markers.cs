// Stand-in replacement for the SNMP library (only the members this project calls).
namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// NULL (the value sent in requests).
    /// </summary>
    public sealed class Null : SimpleData
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Null"/> class.
        /// </summary>
        public Null() : base(SnmpType.Null, new byte[0]) { }

        /// <summary>
        /// Returns "Null".
        /// </summary>
        public override string ToString() => "Null";
    }

    /// <summary>
    /// v2c exception value noSuchObject.
    /// </summary>
    public sealed class NoSuchObject : SimpleData
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="NoSuchObject"/> class.
        /// </summary>
        public NoSuchObject() : base(SnmpType.NoSuchObject, new byte[0]) { }

        /// <summary>
        /// Returns "NoSuchObject".
        /// </summary>
        public override string ToString() => "NoSuchObject";
    }

    /// <summary>
    /// v2c exception value noSuchInstance.
    /// </summary>
    public sealed class NoSuchInstance : SimpleData
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="NoSuchInstance"/> class.
        /// </summary>
        public NoSuchInstance() : base(SnmpType.NoSuchInstance, new byte[0]) { }

        /// <summary>
        /// Returns "NoSuchInstance".
        /// </summary>
        public override string ToString() => "NoSuchInstance";
    }

    /// <summary>
    /// v2c exception value endOfMibView.
    /// </summary>
    public sealed class EndOfMibView : SimpleData
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="EndOfMibView"/> class.
        /// </summary>
        public EndOfMibView() : base(SnmpType.EndOfMibView, new byte[0]) { }

        /// <summary>
        /// Returns "EndOfMibView".
        /// </summary>
        public override string ToString() => "EndOfMibView";
    }
}
