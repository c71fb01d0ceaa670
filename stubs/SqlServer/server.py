#!/usr/bin/env python3
"""SQL Server stand-in for the price viewer (a plain stand-in, not SQL Server).

Speaks enough TDS 7.4 for SqlClient: PRELOGIN (answered without encryption), LOGIN7
checked against one login (a wrong one is refused with error 18456, as SQL Server does),
SQL batches and sp_executesql RPCs. Every statement runs for real on SQLite, with
GETDATE() added; the accounting database starts from schema.sql beside this file.
Results come back as int, smallint, bigint, float (DECIMAL columns too), datetime or nvarchar
(VARCHAR columns too).

    python3 stubs/SqlServer/server.py [--port 1433] [--db FILE] [--catalog VISOR]
                                      [--user sa] [--password Visor2026]

Without --db the database lives in memory and starts anew with every run; a --db file
that does not exist yet is made from schema.sql and kept.
"""
import argparse
import datetime
import os
import re
import socket
import socketserver
import sqlite3
import struct
import threading

COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])  # SQL_Latin1_General_CP1_CI_AS
TYPEINFO = {'int': b'\x26\x04', 'smallint': b'\x26\x02', 'bigint': b'\x26\x08',
            'float': b'\x6d\x08', 'datetime': b'\x6f\x08',
            'nvarchar': b'\xe7\x40\x1f' + COLLATION}
INT_SIZE = {'int': 4, 'smallint': 2, 'bigint': 8}
# Declared column types SQLite hands back tagged (see open_db), so a result keeps them.
DECLARED = {'smallint': 'smallint', 'int': 'int', 'integer': 'int', 'bigint': 'bigint',
            'float': 'float', 'real': 'float', 'decimal': 'float', 'numeric': 'float',
            'datetime': 'datetime', 'nvarchar': 'nvarchar',
            'varchar': 'nvarchar', 'nchar': 'nvarchar', 'char': 'nvarchar', 'text': 'nvarchar'}
# SQLite's own date-time text, as GETDATE() below returns it.
DATETIME_TEXT = re.compile(r'\d{4}-\d\d-\d\d \d\d:\d\d:\d\d(\.\d+)?')
DONE_ERROR, DONE_COUNT, DONE_ATTN = 0x02, 0x10, 0x20
SERVER = socket.gethostname()


def bvar(text):
    """B_VARCHAR: a char count byte, then UTF-16."""
    return bytes([len(text)]) + text.encode('utf-16-le')


def token(kind, body):
    return bytes([kind]) + struct.pack('<H', len(body)) + body


def done(status=0, count=0, cmd=0, kind=0xFD):
    return struct.pack('<BHHQ', kind, status, cmd, count)


def error(number, text, klass=16, state=1):
    return token(0xAA, struct.pack('<iBB', number, state, klass)
                 + struct.pack('<H', len(text)) + text.encode('utf-16-le')
                 + bvar(SERVER) + bvar('') + struct.pack('<i', 1))


def envchange(kind, new, old):
    return token(0xE3, bytes([kind]) + new + old)


def prelogin_reply():
    """VERSION, ENCRYPTION = NOT_SUP, INSTOPT, THREADID, MARS off."""
    options = [(0, bytes([15, 0, 0x07, 0xD0, 0, 0])), (1, b'\x02'), (2, b'\x00'), (3, b''), (4, b'\x00')]
    head, data, offset = b'', b'', 5 * len(options) + 1
    for kind, value in options:
        head += struct.pack('>BHH', kind, offset + len(data), len(value))
        data += value
    return head + b'\xff' + data


def login_field(p, at):
    start, chars = struct.unpack_from('<HH', p, at)
    return p[start:start + 2 * chars]


def login(p, args):
    """Answers a LOGIN7 message; returns (reply, accepted, packet size)."""
    user = login_field(p, 40).decode('utf-16-le')
    password = bytes((((b ^ 0xA5) << 4) & 0xF0) | ((b ^ 0xA5) >> 4)
                     for b in login_field(p, 44)).decode('utf-16-le')
    catalog = login_field(p, 68).decode('utf-16-le')
    size = struct.unpack_from('<I', p, 8)[0] or 4096
    failed = error(18456, "Login failed for user '%s'." % user, klass=14)
    if user.lower() != args.user.lower() or password != args.password:
        return failed + done(DONE_ERROR), False, size
    if catalog and catalog.lower() != args.catalog.lower():
        return (error(4060, 'Cannot open database "%s" requested by the login. The login failed.'
                      % catalog, klass=11) + failed + done(DONE_ERROR), False, size)
    ack = token(0xAD, b'\x01' + bytes([0x74, 0, 0, 4]) + bvar('Microsoft SQL Server') + bytes([15, 0, 0x07, 0xD0]))
    return (envchange(1, bvar(args.catalog), bvar('master'))
            + envchange(2, bvar('us_english'), bvar(''))
            + envchange(7, b'\x05' + COLLATION, b'\x00')
            + ack
            + envchange(4, bvar(str(size)), bvar('4096'))
            + done()), True, size


def column_type(rows, i):
    for row in rows:
        value = row[i]
        if isinstance(value, tuple):
            return value[0]
        if isinstance(value, int):
            return 'int' if -2 ** 31 <= value < 2 ** 31 else 'bigint'
        if isinstance(value, float):
            return 'float'
        if isinstance(value, str):
            return 'datetime' if DATETIME_TEXT.fullmatch(value) else 'nvarchar'
    return 'nvarchar'


def encode(kind, value):
    """One ROW value of the given column type (declared values come as (type, raw bytes))."""
    if isinstance(value, tuple):
        value = value[1]
    if value is None:
        return b'\xff\xff' if kind == 'nvarchar' else b'\x00'
    if isinstance(value, bytes):
        value = value.decode('utf-8')
    if kind in INT_SIZE:
        return bytes([INT_SIZE[kind]]) + int(value).to_bytes(INT_SIZE[kind], 'little', signed=True)
    if kind == 'float':
        return b'\x08' + struct.pack('<d', float(value))
    if kind == 'datetime':
        moment = datetime.datetime.fromisoformat(str(value))
        seconds = moment.hour * 3600 + moment.minute * 60 + moment.second + moment.microsecond / 1e6
        return b'\x08' + struct.pack('<iI', (moment.date() - datetime.date(1900, 1, 1)).days, round(seconds * 300))
    text = str(value).encode('utf-16-le')
    return struct.pack('<H', len(text)) + text


def execute(db, lock, sql, params, in_proc):
    """Runs one statement; returns its result tokens and DONE (DONEINPROC inside an RPC)."""
    kind = 0xFF if in_proc else 0xFD
    with lock:
        try:
            cursor = db.execute(sql, params)
            rows = cursor.fetchall() if cursor.description else None
        except sqlite3.Error as e:
            return error(50000, str(e)) + done(DONE_ERROR, kind=kind)
    if rows is None:
        count = max(cursor.rowcount, 0)
        return done(DONE_COUNT if cursor.rowcount >= 0 else 0, count, 0xC5, kind)
    names = [d[0] for d in cursor.description]
    kinds = [column_type(rows, i) for i in range(len(names))]
    out = b'\x81' + struct.pack('<H', len(names))
    for name, k in zip(names, kinds):
        out += struct.pack('<IH', 0, 1) + TYPEINFO[k] + bvar(name)
    for row in rows:
        out += b'\xd1' + b''.join(encode(k, v) for k, v in zip(kinds, row))
    return out + done(DONE_COUNT, len(rows), 0xC1, kind)


def rpc_value(p, pos):
    """Reads one RPC parameter value of the types SqlClient sends for ints, floats and strings."""
    kind = p[pos]
    if kind in (0x26, 0x6D, 0x68):  # INTN, FLTN, BITN
        size = p[pos + 2]
        raw, pos = p[pos + 3:pos + 3 + size], pos + 3 + size
        if not size:
            return None, pos
        if kind == 0x6D:
            return struct.unpack('<d' if size == 8 else '<f', raw)[0], pos
        return int.from_bytes(raw, 'little', signed=True), pos
    if kind in (0xE7, 0xA7):  # NVARCHAR, VARCHAR
        size = struct.unpack_from('<H', p, pos + 8)[0]
        if size == 0xFFFF:
            return None, pos + 10
        raw = p[pos + 10:pos + 10 + size]
        return raw.decode('utf-16-le' if kind == 0xE7 else 'cp1252'), pos + 10 + size
    raise ValueError('parameter type 0x%02X not supported' % kind)


def rpc(db, lock, p):
    """sp_executesql: statement, declarations, then the named values."""
    name_len = struct.unpack_from('<H', p, 0)[0]
    if name_len == 0xFFFF:
        proc, pos = struct.unpack_from('<H', p, 2)[0], 4
    else:
        proc, pos = p[2:2 + 2 * name_len].decode('utf-16-le'), 2 + 2 * name_len
    pos += 2
    values = []
    try:
        while pos < len(p):
            name = p[pos + 1:pos + 1 + 2 * p[pos]].decode('utf-16-le')
            value, pos = rpc_value(p, pos + 2 + 2 * p[pos])
            values.append((name, value))
    except ValueError as e:
        return error(50000, str(e)) + done(DONE_ERROR, kind=0xFE)
    if proc not in (10, 'sp_executesql') or not values:
        return error(2812, "Could not find stored procedure '%s'." % proc) + done(DONE_ERROR, kind=0xFE)
    params = {name.lstrip('@'): value for name, value in values[2:]}
    return execute(db, lock, values[0][1], params, True) + b'\x79' + struct.pack('<i', 0) + done(kind=0xFE)


def open_db(path):
    for name, kind in DECLARED.items():
        sqlite3.register_converter(name, lambda raw, kind=kind: (kind, raw))
    fresh = path == ':memory:' or not os.path.exists(path)
    db = sqlite3.connect(path, check_same_thread=False, isolation_level=None,
                         detect_types=sqlite3.PARSE_DECLTYPES)
    db.create_function('GETDATE', 0, lambda: datetime.datetime.now().isoformat(' ', 'milliseconds'))
    if fresh:
        with open(os.path.join(os.path.dirname(os.path.abspath(__file__)), 'schema.sql'), encoding='utf-8') as f:
            db.executescript(f.read())
    return db


class Handler(socketserver.StreamRequestHandler):
    def receive(self):
        """One whole TDS message: (packet type, payload), or (None, None) at end of stream."""
        kind, payload = None, b''
        while True:
            head = self.rfile.read(8)
            if len(head) < 8:
                return None, None
            kind, status, length = head[0], head[1], struct.unpack('>H', head[2:4])[0]
            payload += self.rfile.read(length - 8)
            if status & 1:
                return kind, payload

    def send(self, payload, size):
        chunks = [payload[i:i + size - 8] for i in range(0, len(payload), size - 8)] or [b'']
        for n, chunk in enumerate(chunks):
            last = n == len(chunks) - 1
            self.wfile.write(struct.pack('>BBHHBB', 4, 1 if last else 0, len(chunk) + 8, 0, (n + 1) % 256, 0) + chunk)
        self.wfile.flush()

    def handle(self):
        server, size = self.server, 4096
        while True:
            kind, p = self.receive()
            if kind is None:
                return
            if kind == 0x12:
                self.send(prelogin_reply(), size)
            elif kind == 0x10:
                reply, accepted, new_size = login(p, server.args)
                self.send(reply, size)
                if not accepted:
                    return
                size = new_size
            elif kind == 0x01:
                sql = p[struct.unpack_from('<I', p)[0]:].decode('utf-16-le')
                self.send(execute(server.db, server.lock, sql, {}, False), size)
            elif kind == 0x03:
                self.send(rpc(server.db, server.lock, p[struct.unpack_from('<I', p)[0]:]), size)
            elif kind == 0x06:
                self.send(done(DONE_ATTN), size)


def main():
    parser = argparse.ArgumentParser(description='SQL Server stand-in over SQLite')
    parser.add_argument('--host', default='127.0.0.1')
    parser.add_argument('--port', type=int, default=1433)
    parser.add_argument('--db', default=':memory:', help='SQLite file (made from schema.sql when missing)')
    parser.add_argument('--catalog', default='VISOR', help='database name the login may ask for')
    parser.add_argument('--user', default='sa')
    parser.add_argument('--password', default='Visor2026')
    args = parser.parse_args()
    socketserver.ThreadingTCPServer.allow_reuse_address = True
    socketserver.ThreadingTCPServer.daemon_threads = True
    server = socketserver.ThreadingTCPServer((args.host, args.port), Handler)
    server.args, server.db, server.lock = args, open_db(args.db), threading.Lock()
    print('SQL Server stand-in on %s:%d, database %s' % (args.host, args.port, args.catalog), flush=True)
    server.serve_forever()


if __name__ == '__main__':
    main()
