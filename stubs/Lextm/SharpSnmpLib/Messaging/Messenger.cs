// Stand-in replacement for the SNMP library (only the members this project calls).
using System;
using System.Collections.Generic;
using System.Net;
using System.Threading;

namespace Lextm.SharpSnmpLib.Messaging
{
    /// <summary>
    /// Where a walk stops.
    /// </summary>
    public enum WalkMode
    {
        /// <summary>
        /// Walk to the end of the agent's MIB view.
        /// </summary>
        Default,

        /// <summary>
        /// Stop at the first OID outside the subtree of the walked OID.
        /// </summary>
        WithinSubtree
    }

    /// <summary>
    /// SNMP v1/v2c operations over UDP.
    /// </summary>
    public static class Messenger
    {
        private static int _requestId = new Random().Next(1, 0x10000);

        /// <summary>
        /// Gets a fresh request id.
        /// </summary>
        public static int NextRequestId => Interlocked.Increment(ref _requestId);

        /// <summary>
        /// GET.
        /// </summary>
        /// <exception cref="ErrorException">The agent returned a non-zero error status.</exception>
        /// <exception cref="TimeoutException">No response came in time.</exception>
        public static IList<Variable> Get(VersionCode version, IPEndPoint endpoint, OctetString community, IList<Variable> variables, int timeout)
        {
            return Request(SnmpType.GetRequestPdu, version, endpoint, community, variables, timeout);
        }

        /// <summary>
        /// SET.
        /// </summary>
        /// <exception cref="ErrorException">The agent returned a non-zero error status.</exception>
        /// <exception cref="TimeoutException">No response came in time.</exception>
        public static IList<Variable> Set(VersionCode version, IPEndPoint endpoint, OctetString community, IList<Variable> variables, int timeout)
        {
            return Request(SnmpType.SetRequestPdu, version, endpoint, community, variables, timeout);
        }

        /// <summary>
        /// Walks with GETNEXT from <paramref name="table"/>, adding each row to <paramref name="list"/>.
        /// A v1 noSuchName error ends the walk (end of the MIB view).
        /// </summary>
        /// <returns>The number of rows added.</returns>
        public static int Walk(VersionCode version, IPEndPoint endpoint, OctetString community, ObjectIdentifier table, IList<Variable> list, int timeout, WalkMode mode)
        {
            var count = 0;
            var seed = table;
            while (true)
            {
                var response = new GetNextRequestMessage(NextRequestId, version, community, Seed(seed)).GetResponse(timeout, endpoint);
                var pdu = response.Pdu();
                if (version == VersionCode.V1 && pdu.ErrorStatus.ToInt32() == (int)ErrorCode.NoSuchName)
                    return count;
                if (pdu.ErrorStatus.ToInt32() != 0)
                    throw ErrorException.Create("error in response", endpoint.Address, response);

                var next = pdu.Variables[0];
                if (!Accept(next, table, mode))
                    return count;
                list.Add(next);
                count++;
                seed = next.Id;
            }
        }

        /// <summary>
        /// Walks with GETBULK (v2c) from <paramref name="table"/>, adding each row to <paramref name="list"/>.
        /// The last two parameters are for SNMP v3 and must be null.
        /// </summary>
        /// <returns>The number of rows added.</returns>
        public static int BulkWalk(VersionCode version, IPEndPoint endpoint, OctetString community, ObjectIdentifier table, IList<Variable> list, int timeout, int maxRepetitions, WalkMode mode, object privacy, object report)
        {
            var count = 0;
            var seed = table;
            while (true)
            {
                var response = new GetBulkRequestMessage(NextRequestId, version, community, 0, maxRepetitions, Seed(seed)).GetResponse(timeout, endpoint);
                var pdu = response.Pdu();
                if (pdu.ErrorStatus.ToInt32() != 0)
                    throw ErrorException.Create("error in response", endpoint.Address, response);
                if (pdu.Variables.Count == 0)
                    return count;

                foreach (var next in pdu.Variables)
                {
                    if (!Accept(next, table, mode))
                        return count;
                    list.Add(next);
                    count++;
                    seed = next.Id;
                }
            }
        }

        private static IList<Variable> Request(SnmpType type, VersionCode version, IPEndPoint endpoint, OctetString community, IList<Variable> variables, int timeout)
        {
            var request = new SnmpMessage(version, community, new ProtocolDataUnit(type, NextRequestId, 0, 0, variables));
            var response = request.GetResponse(timeout, endpoint);
            if (response.Pdu().ErrorStatus.ToInt32() != 0)
                throw ErrorException.Create("error in response", endpoint.Address, response);

            return response.Pdu().Variables;
        }

        private static List<Variable> Seed(ObjectIdentifier id)
        {
            return new List<Variable> { new Variable(id, new Null()) };
        }

        private static bool Accept(Variable next, ObjectIdentifier table, WalkMode mode)
        {
            return next.Data.TypeCode != SnmpType.EndOfMibView && (mode != WalkMode.WithinSubtree || next.Id.IsBelow(table));
        }
    }
}
