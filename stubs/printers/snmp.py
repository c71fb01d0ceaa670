r"""Stand-in: a generic SNMP v1/v2c agent (Python 3 stdlib) for the printer stand-ins.

Table representation (oids.py and the family stand-ins build tables like this):
    table = {
        "1.3.6.1.2.1.1.2.0": Oid("1.3.6.1.4.1.11.2.3.9.1.2.84"),  # OBJECT IDENTIFIER
        "1.3.6.1.2.1.25.3.2.1.3.1": "Model",                     # str -> OCTET STRING (UTF-8)
        "1.3.6.1.4.1.11.2.3.9.4.2.1.1.2.65.1.1": b"\x89PNG",      # bytes -> OCTET STRING
        "1.3.6.1.2.1.25.3.2.1.5.1": 2,                           # int -> INTEGER
        "1.3.6.1.4.1.11.2.3.9.4.2.1.1.2.64.0": lambda: crc,      # callable -> one of the above
    }
Keys are dotted OIDs without a leading dot. The dict is used live (callers may change it).
A callable is called at each read; note GETBULK reads ahead past the subtree being walked.
SET: on_set(oid, value) is called with the decoded value (INTEGER -> int, OCTET STRING -> bytes,
OBJECT IDENTIFIER -> Oid), then the value is stored unless the entry is a callable.
Unknown OIDs: v1 noSuchName; v2c noSuchObject (GET), endOfMibView (GETNEXT/GETBULK),
notWritable (SET). GETBULK replies stop at about 8 KB. Wrong community or a bad packet: no reply.

Run as a script (python3 snmp.py [ip] [port], default 127.0.0.9 161) it serves the small table
of _demo_table() for the C# tests and prints "ready" once bound.
"""
import bisect
import socket
import sys
import threading
import traceback


class Oid(str):
    """Marks a table value as an OBJECT IDENTIFIER (dotted text)."""


def _key(oid):
    return tuple(int(n) for n in oid.split("."))


def _tlv(tag, content):
    n = len(content)
    if n < 0x80:
        length = bytes([n])
    else:
        raw = n.to_bytes((n.bit_length() + 7) // 8, "big")
        length = bytes([0x80 | len(raw)]) + raw
    return bytes([tag]) + length + content


def _int(v):
    return _tlv(2, v.to_bytes(((v if v >= 0 else ~v).bit_length() + 8) // 8, "big", signed=True))


def _oid(text):
    arcs = _key(text)
    out = b""
    for v in [arcs[0] * 40 + arcs[1]] + list(arcs[2:]):
        chunk = [v & 0x7F]
        v >>= 7
        while v:
            chunk.insert(0, 0x80 | (v & 0x7F))
            v >>= 7
        out += bytes(chunk)
    return _tlv(6, out)


def _value(v):
    if callable(v):
        v = v()
    if isinstance(v, Oid):
        return _oid(v)
    if isinstance(v, int):
        return _int(v)
    if isinstance(v, str):
        v = v.encode("utf-8")
    return _tlv(4, bytes(v))


def _read(buf, pos):
    """One TLV at pos: (tag, content, next position)."""
    tag, n = buf[pos], buf[pos + 1]
    pos += 2
    if n & 0x80:
        count = n & 0x7F
        n = int.from_bytes(buf[pos:pos + count], "big")
        pos += count
    return tag, buf[pos:pos + n], pos + n


def _items(content):
    pos, out = 0, []
    while pos < len(content):
        tag, value, pos = _read(content, pos)
        out.append((tag, value))
    return out


def _decode(tag, content):
    if tag == 2:
        return int.from_bytes(content, "big", signed=True)
    if tag == 4:
        return bytes(content)
    if tag == 6:
        values, v = [], 0
        for b in content:
            v = (v << 7) | (b & 0x7F)
            if not b & 0x80:
                values.append(v)
                v = 0
        first = min(values[0] // 40, 2)
        return Oid(".".join(map(str, [first, values[0] - 40 * first] + values[1:])))
    raise ValueError("unsupported SET type 0x%02x" % tag)


class _Agent:
    def __init__(self, table, on_set, community):
        self.table, self.on_set, self.community = table, on_set, community.encode()

    def _next(self, oid):
        i = bisect.bisect_right(self.sorted_keys, _key(oid))
        return self.keys[i] if i < len(self.keys) else None

    def handle(self, data):
        _, msg, _ = _read(data, 0)
        (_, ver), (_, community), (pdu_tag, pdu) = _items(msg)
        version = int.from_bytes(ver, "big")
        if bytes(community) != self.community or version not in (0, 1) or (pdu_tag == 0xA5 and version == 0):
            return None
        (_, rid), (_, f1), (_, f2), (_, vbs) = _items(pdu)
        self.keys = sorted(list(self.table), key=_key)
        self.sorted_keys = [_key(k) for k in self.keys]
        binds = []
        for _, vb in _items(vbs):
            (_, oid), (tag, val) = _items(vb)
            binds.append((_decode(6, oid), tag, val))
        err, index, out = 0, 0, []
        if pdu_tag == 0xA0:  # GET
            for i, (oid, _, _) in enumerate(binds):
                if oid in self.table:
                    out.append((oid, _value(self.table[oid])))
                elif version == 0:
                    err, index = err or 2, index or i + 1
                else:
                    out.append((oid, _tlv(0x80, b"")))
        elif pdu_tag == 0xA1:  # GETNEXT
            for i, (oid, _, _) in enumerate(binds):
                nxt = self._next(oid)
                if nxt is not None:
                    out.append((nxt, _value(self.table[nxt])))
                elif version == 0:
                    err, index = err or 2, index or i + 1
                else:
                    out.append((oid, _tlv(0x82, b"")))
        elif pdu_tag == 0xA5:  # GETBULK
            out = self._bulk(binds, int.from_bytes(f1, "big", signed=True), int.from_bytes(f2, "big", signed=True))
        elif pdu_tag == 0xA3:  # SET
            for i, (oid, _, _) in enumerate(binds):
                if oid not in self.table:
                    err, index = (2 if version == 0 else 17), i + 1
                    break
            else:
                for oid, tag, val in binds:
                    value = _decode(tag, val)
                    if self.on_set:
                        self.on_set(oid, value)
                    if not callable(self.table[oid]):
                        self.table[oid] = value
                    out.append((oid, _value(self.table[oid])))
        else:
            return None
        if err:
            out = [(oid, _tlv(tag, val)) for oid, tag, val in binds]
        body = b"".join(_tlv(0x30, _oid(oid) + value) for oid, value in out)
        reply = _int(int.from_bytes(rid, "big", signed=True)) + _int(err) + _int(index) + _tlv(0x30, body)
        return _tlv(0x30, _int(version) + _tlv(4, self.community) + _tlv(0xA2, reply))

    def _bulk(self, binds, non_repeaters, max_repetitions, cap=8000):
        n = min(max(non_repeaters, 0), len(binds))
        out, size = [], 0

        def add(oid):
            nonlocal size
            nxt = self._next(oid)
            item = (nxt, _value(self.table[nxt])) if nxt else (oid, _tlv(0x82, b""))
            size += len(_oid(item[0])) + len(item[1]) + 4
            if out and size > cap:
                return None
            out.append(item)
            return item

        for oid, _, _ in binds[:n]:
            if not add(oid):
                return out
        last = [oid for oid, _, _ in binds[n:]]
        for _ in range(max(max_repetitions, 0) if last else 0):
            items = []
            for j, oid in enumerate(last):
                item = add(oid)
                if not item:
                    return out
                items.append(item)
                last[j] = item[0]
            if all(value[0] == 0x82 for _, value in items):
                break
        return out


def start_snmp(ip, table, on_set=None, port=161, community="public"):
    """Serves table at ip:port/udp from a daemon thread; returns the bound socket."""
    agent = _Agent(table, on_set, community)
    sock = socket.socket(socket.AF_INET, socket.SOCK_DGRAM)
    sock.bind((ip, port))

    def serve():
        while True:
            data, peer = sock.recvfrom(65535)
            try:
                reply = agent.handle(data)
                if reply:
                    sock.sendto(reply, peer)
            except Exception:
                traceback.print_exc()

    threading.Thread(target=serve, daemon=True).start()
    return sock


def _demo_table():
    """Small table for the C# tests; the capture counter changes on its first reads, then holds."""
    reads = [0]

    def counter():
        reads[0] += 1
        return min(reads[0], 3)

    def chunk(i):
        return lambda: "%d-%d;" % (min(reads[0], 3), i)

    e = "1.3.6.1.4.1.11.2.3.9.4.2.1.1.2"
    table = {
        "1.3.6.1.2.1.1.1.0": "Demo agent",
        "1.3.6.1.2.1.1.2.0": Oid("1.3.6.1.4.1.11.2.3.9.1.2.84"),
        "1.3.6.1.2.1.25.3.2.1.5.1": 2,
        "1.3.6.1.2.1.43.5.1.1.3.1": 3,
        e + ".64.0": counter,
        e + ".66.0": 0,
    }
    for i in (1, 2, 3):
        table["1.3.6.1.2.1.25.3.2.1.1.%d" % i] = i
        table["1.3.6.1.2.1.25.3.2.1.3.%d" % i] = "Module %d" % i
        table[e + ".65.1.%d" % i] = chunk(i)
    return table


if __name__ == "__main__":
    start_snmp(sys.argv[1] if len(sys.argv) > 1 else "127.0.0.9", _demo_table(),
               port=int(sys.argv[2]) if len(sys.argv) > 2 else 161)
    print("ready", flush=True)
    threading.Event().wait()
