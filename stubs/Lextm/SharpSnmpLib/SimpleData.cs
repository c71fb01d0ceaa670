// Stand-in replacement for the SNMP library (only the members this project calls).
using System.IO;
using System.Linq;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// Base of the data types: a BER type tag and its content octets.
    /// Two values are equal when their types and content octets are equal.
    /// </summary>
    public abstract class SimpleData : ISnmpData
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="SimpleData"/> class.
        /// </summary>
        /// <param name="type">Type tag.</param>
        /// <param name="content">Content octets.</param>
        protected SimpleData(SnmpType type, byte[] content)
        {
            TypeCode = type;
            Content = content;
        }

        /// <summary>
        /// Snmp Data Type.
        /// </summary>
        public SnmpType TypeCode { get; }

        /// <summary>
        /// Content octets (no tag, no length).
        /// </summary>
        protected byte[] Content { get; }

        /// <summary>
        /// Append bytes to a <see cref="Stream"/>.
        /// </summary>
        /// <param name="stream"><see cref="Stream"/>.</param>
        public void AppendBytesTo(Stream stream)
        {
            Ber.Write(stream, TypeCode, Content);
        }

        /// <summary>
        /// Value equality.
        /// </summary>
        public override bool Equals(object obj)
        {
            return obj is SimpleData other && other.TypeCode == TypeCode && other.Content.SequenceEqual(Content);
        }

        /// <summary>
        /// Hash code of the value.
        /// </summary>
        public override int GetHashCode()
        {
            return Content.Aggregate((int)TypeCode, (hash, b) => hash * 31 + b);
        }
    }

    /// <summary>
    /// Extension methods for <see cref="ISnmpData"/>.
    /// </summary>
    public static class SnmpDataExtension
    {
        /// <summary>
        /// Encodes the data as BER (type, length, content).
        /// </summary>
        /// <param name="data">Data.</param>
        /// <returns>The encoded bytes.</returns>
        public static byte[] ToBytes(this ISnmpData data)
        {
            using (var stream = new MemoryStream())
            {
                data.AppendBytesTo(stream);
                return stream.ToArray();
            }
        }
    }
}
