// Stand-in replacement for the SNMP library (only the members this project calls).
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace Lextm.SharpSnmpLib.Messaging
{
    /// <summary>
    /// A v1/v2c message: version, community and PDU.
    /// </summary>
    public interface ISnmpMessage
    {
        /// <summary>
        /// SNMP version.
        /// </summary>
        VersionCode Version { get; }

        /// <summary>
        /// Community name.
        /// </summary>
        OctetString Community { get; }

        /// <summary>
        /// Encodes the message.
        /// </summary>
        byte[] ToBytes();
    }

    /// <summary>
    /// Extension methods for <see cref="ISnmpMessage"/>.
    /// </summary>
    public static class SnmpMessageExtension
    {
        /// <summary>
        /// Gets the PDU of the message.
        /// </summary>
        /// <param name="message">Message.</param>
        /// <returns>The PDU.</returns>
        public static ISnmpPdu Pdu(this ISnmpMessage message)
        {
            return ((SnmpMessage)message).Content;
        }
    }

    /// <summary>
    /// A v1/v2c message sent or received over UDP.
    /// </summary>
    public class SnmpMessage : ISnmpMessage
    {
        internal SnmpMessage(VersionCode version, OctetString community, ISnmpPdu content)
        {
            Version = version;
            Community = community;
            Content = content;
        }

        /// <summary>
        /// SNMP version.
        /// </summary>
        public VersionCode Version { get; }

        /// <summary>
        /// Community name.
        /// </summary>
        public OctetString Community { get; }

        internal ISnmpPdu Content { get; }

        /// <summary>
        /// Encodes the message.
        /// </summary>
        public byte[] ToBytes()
        {
            return Ber.Sequence(SnmpType.Sequence, new ISnmpData[] { new Integer32((int)Version), Community, Content });
        }

        /// <summary>
        /// Sends the message and waits for the response with the same request id.
        /// </summary>
        /// <param name="timeout">Timeout in milliseconds.</param>
        /// <param name="receiver">Agent.</param>
        /// <returns>The response.</returns>
        /// <exception cref="TimeoutException">No response came in time.</exception>
        public ISnmpMessage GetResponse(int timeout, IPEndPoint receiver)
        {
            using (var socket = new Socket(receiver.AddressFamily, SocketType.Dgram, ProtocolType.Udp))
            {
                socket.SendTo(ToBytes(), receiver);
                var buffer = new byte[65536];
                var watch = Stopwatch.StartNew();
                while (true)
                {
                    var left = timeout - watch.ElapsedMilliseconds;
                    if (left <= 0)
                        throw new TimeoutException($"No response from {receiver} within {timeout} ms.");

                    // Poll may return early with nothing to read; only the clock decides the timeout.
                    if (!socket.Poll((int)left * 1000, SelectMode.SelectRead))
                        continue;

                    EndPoint sender = new IPEndPoint(IPAddress.Any, 0);
                    var count = socket.ReceiveFrom(buffer, ref sender);
                    var response = Decode(buffer, count);
                    if (response.Content.TypeCode == SnmpType.ResponsePdu
                        && response.Content.RequestId.ToInt32() == Content.RequestId.ToInt32())
                        return response;
                }
            }
        }

        private static SnmpMessage Decode(byte[] buffer, int count)
        {
            var offset = 0;
            var message = Ber.Read(buffer, ref offset, out _);
            if (offset > count)
                throw new InvalidDataException("Truncated SNMP message.");

            offset = 0;
            var version = (VersionCode)((Integer32)Ber.Decode(message, ref offset)).ToInt32();
            var community = (OctetString)Ber.Decode(message, ref offset);
            return new SnmpMessage(version, community, ProtocolDataUnit.Decode(message, ref offset));
        }
    }

    /// <summary>
    /// GetNext request.
    /// </summary>
    public sealed class GetNextRequestMessage : SnmpMessage
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="GetNextRequestMessage"/> class.
        /// </summary>
        public GetNextRequestMessage(int requestId, VersionCode version, OctetString community, IList<Variable> variables)
            : base(version, community, new ProtocolDataUnit(SnmpType.GetNextRequestPdu, requestId, 0, 0, variables)) { }
    }

    /// <summary>
    /// GetBulk request (v2c).
    /// </summary>
    public sealed class GetBulkRequestMessage : SnmpMessage
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="GetBulkRequestMessage"/> class.
        /// </summary>
        public GetBulkRequestMessage(int requestId, VersionCode version, OctetString community, int nonRepeaters, int maxRepetitions, IList<Variable> variables)
            : base(version, community, new ProtocolDataUnit(SnmpType.GetBulkRequestPdu, requestId, nonRepeaters, maxRepetitions, variables)) { }
    }
}
