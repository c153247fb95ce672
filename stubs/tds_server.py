#!/usr/bin/env python3
# A stand-in for SQL Server, for local runs and tests. It speaks enough of the
# TDS protocol (MS-TDS, 7.2 and later) for Mono's System.Data.SqlClient and
# hands the SQL to SQLite.
#
#   python3 stubs/tds_server.py --schema PATH --db PATH [--port 1433]
#
# Listens on 127.0.0.1 only. If the db file does not exist it is created from
# the schema file (T-SQL; "int identity(1,1) primary key" becomes
# "integer primary key", lines holding only GO end a statement).
import argparse
import itertools
import os
import re
import socketserver
import sqlite3
import struct
import sys

COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])  # Latin1_General CI_AS, LCID 0x0409
PLP_NULL = 0xFFFFFFFFFFFFFFFF
SERVER_NAME = 'tds-stand-in'
DONE_MORE, DONE_ERROR, DONE_COUNT, DONE_ATTN = 0x01, 0x02, 0x10, 0x20
CURCMD = {'select': 0xC1, 'insert': 0xC3, 'delete': 0xC4, 'update': 0xC5}
SPIDS = itertools.count(51)


# ---- schema and SQL translation -------------------------------------------

def translate_schema(text):
    text = re.sub(r'\bint\s+identity\s*\(\s*1\s*,\s*1\s*\)\s+primary\s+key\b',
                  'integer primary key', text, flags=re.I)
    return re.sub(r'^\s*go\s*$', ';', text, flags=re.I | re.M)


def create_db(schema_path, db_path):
    with open(schema_path, encoding='utf-8-sig') as f:
        script = translate_schema(f.read())
    conn = sqlite3.connect(db_path)
    try:
        conn.executescript(script)
    except sqlite3.Error:
        conn.close()
        os.remove(db_path)
        raise
    conn.close()


TOP = re.compile(r'^\s*select\s+top\s+\(?\s*(\d+)\s*\)?\s+', re.I)


def translate(sql):
    # T-SQL has no TRUE/FALSE literals (SQLite has): SQL Server takes them for column names.
    bare = re.search(r'\b(true|false)\b', re.sub(r"'[^']*'", '', sql), re.I)
    if bare:
        raise sqlite3.OperationalError("Invalid column name '%s'." % bare.group(1))
    m = TOP.match(sql)
    if m:
        sql = 'select ' + sql[m.end():].rstrip().rstrip(';') + ' limit ' + m.group(1)
    return sql


# ---- token building -------------------------------------------------------

def b_varchar(s):
    return bytes([len(s)]) + s.encode('utf-16-le')


def us_varchar(s):
    return struct.pack('<H', len(s)) + s.encode('utf-16-le')


def done(status, curcmd, count, token=0xFD):
    return struct.pack('<BHHQ', token, status, curcmd, count)


def error_token(msg, number=50000):
    body = (struct.pack('<iBB', number, 1, 16) + us_varchar(msg[:4000]) +
            b_varchar(SERVER_NAME) + b_varchar('') + struct.pack('<i', 1))
    return b'\xAA' + struct.pack('<H', len(body)) + body


def envchange(kind, new, old):
    body = bytes([kind]) + new + old
    return b'\xE3' + struct.pack('<H', len(body)) + body


def prelogin_response():
    options = [(0x00, bytes([11, 0, 0x08, 0x34, 0, 0])),  # VERSION 11.0.2100.0
               (0x01, b'\x02'),                          # ENCRYPTION: ENCRYPT_NOT_SUP
               (0x02, b'\x00'),                          # INSTOPT
               (0x03, b''),                              # THREADID
               (0x04, b'\x00')]                          # MARS off
    offset = 5 * len(options) + 1
    head, data = b'', b''
    for token, value in options:
        head += struct.pack('>BHH', token, offset + len(data), len(value))
        data += value
    return head + b'\xFF' + data


def column_kind(values):
    vals = [v for v in values if v is not None]
    if vals and all(isinstance(v, int) for v in vals):
        return 'int8' if any(not -2**31 <= v < 2**31 for v in vals) else 'int4'
    if vals and all(isinstance(v, (int, float)) for v in vals):
        return 'float'
    return 'text'


def result_set(description, rows):
    kinds = [column_kind([r[i] for r in rows]) for i in range(len(description))]
    out = [b'\x81', struct.pack('<H', len(kinds))]
    for d, kind in zip(description, kinds):
        out.append(struct.pack('<IH', 0, 0x0001))  # user type, flags: nullable
        out.append({'int4': b'\x26\x04', 'int8': b'\x26\x08', 'float': b'\x6D\x08',
                    'text': b'\xE7\xFF\xFF' + COLLATION}[kind])  # text: nvarchar(max)
        out.append(b_varchar(d[0] or ''))
    for row in rows:
        out.append(b'\xD1')
        for v, kind in zip(row, kinds):
            if kind == 'text':
                if v is None:
                    out.append(struct.pack('<Q', PLP_NULL))
                else:
                    data = str(v).encode('utf-16-le')
                    out.append(struct.pack('<Q', len(data)))
                    if data:
                        out.append(struct.pack('<I', len(data)) + data)
                    out.append(b'\x00\x00\x00\x00')
            elif v is None:
                out.append(b'\x00')
            elif kind == 'float':
                out.append(b'\x08' + struct.pack('<d', v))
            else:
                size = 4 if kind == 'int4' else 8
                out.append(bytes([size]) + v.to_bytes(size, 'little', signed=True))
    return b''.join(out)


# ---- RPC parameter parsing ------------------------------------------------

class Reader:
    def __init__(self, data, pos=0):
        self.data, self.pos = data, pos

    def take(self, n):
        if self.pos + n > len(self.data):
            raise ValueError('truncated RPC request')
        chunk = self.data[self.pos:self.pos + n]
        self.pos += n
        return chunk

    def unpack(self, fmt):
        return struct.unpack(fmt, self.take(struct.calcsize(fmt)))[0]

    def value(self):
        """One parameter value, after its TYPE_INFO."""
        t = self.unpack('<B')
        if t == 0x26:                                   # INTN
            self.take(1)
            n = self.unpack('<B')
            return int.from_bytes(self.take(n), 'little', signed=True) if n else None
        if t == 0xE7:                                   # NVARCHAR
            maxlen = self.unpack('<H')
            self.take(5)
            if maxlen != 0xFFFF:
                n = self.unpack('<H')
                return None if n == 0xFFFF else self.take(n).decode('utf-16-le')
            if self.unpack('<Q') == PLP_NULL:           # nvarchar(max): PLP chunks
                return None
            parts = []
            while True:
                n = self.unpack('<I')
                if n == 0:
                    return b''.join(parts).decode('utf-16-le')
                parts.append(self.take(n))
        if t == 0x63:                                   # NTEXT
            self.take(4 + 5)
            n = self.unpack('<I')
            return None if n == 0xFFFFFFFF else self.take(n).decode('utf-16-le')
        raise ValueError('unsupported parameter type 0x%02X' % t)


# ---- connection handling --------------------------------------------------

class Handler(socketserver.BaseRequestHandler):
    def recv_exact(self, n):
        buf = b''
        while len(buf) < n:
            chunk = self.request.recv(n - len(buf))
            if not chunk:
                return None
            buf += chunk
        return buf

    def read_message(self):
        payload = b''
        while True:
            head = self.recv_exact(8)
            if head is None:
                return None, None
            kind, status, length = struct.unpack('>BBH', head[:4])
            body = self.recv_exact(length - 8) if length > 8 else b''
            if body is None:
                return None, None
            payload += body
            if status & 0x01:  # EOM; the RESETCONNECTION bits are ignored
                return kind, payload

    def send(self, payload):
        size = self.packet_size - 8
        chunks = [payload[i:i + size] for i in range(0, len(payload), size)] or [b'']
        packets = []
        for i, chunk in enumerate(chunks):
            status = 0x01 if i == len(chunks) - 1 else 0x00
            packets.append(struct.pack('>BBHHBB', 0x04, status, len(chunk) + 8,
                                       self.spid, (i + 1) % 256, 0) + chunk)
        self.request.sendall(b''.join(packets))

    def handle(self):
        self.spid = next(SPIDS)
        self.packet_size = 4096
        self.db = sqlite3.connect(self.server.db_path, timeout=30, isolation_level=None)
        try:
            while True:
                kind, data = self.read_message()
                if kind is None:
                    return
                if kind == 0x12:
                    self.send(prelogin_response())
                elif kind == 0x10:
                    self.login(data)
                elif kind == 0x01:
                    self.send(self.run(self.skip_headers(data).decode('utf-16-le'), {}))
                elif kind == 0x03:
                    self.send(self.rpc(self.skip_headers(data)))
                elif kind == 0x06:
                    self.send(done(DONE_ATTN, 0, 0))
                else:
                    return
        except (ConnectionError, OSError):
            pass
        finally:
            self.db.close()

    def login(self, data):
        version, size = struct.unpack_from('<II', data, 4)
        off, n = struct.unpack_from('<HH', data, 68)
        database = data[off:off + 2 * n].decode('utf-16-le') or 'master'
        size = size if 512 <= size <= 32767 else 4096
        ack = b'\x01' + struct.pack('>I', version) + b_varchar('SQLite stand-in') + \
            bytes([11, 0, 0x08, 0x34])
        tokens = (envchange(1, b_varchar(database), b_varchar('master')) +
                  envchange(7, bytes([5]) + COLLATION, b'\x00') +
                  envchange(4, b_varchar(str(size)), b_varchar('4096')) +
                  b'\xAD' + struct.pack('<H', len(ack)) + ack +
                  done(0, 0, 0))
        self.send(tokens)
        self.packet_size = size

    @staticmethod
    def skip_headers(data):
        return data[struct.unpack_from('<I', data, 0)[0]:]  # ALL_HEADERS

    def rpc(self, data):
        try:
            r = Reader(data)
            n = r.unpack('<H')
            if n == 0xFFFF:
                proc = r.unpack('<H')
                ok = proc == 10
            else:
                proc = r.take(2 * n).decode('utf-16-le')
                ok = proc.lower().endswith('sp_executesql')
            if not ok:
                raise ValueError('unsupported procedure %s' % proc)
            r.take(2)  # option flags
            params = []
            while r.pos < len(r.data):
                name = r.take(2 * r.unpack('<B')).decode('utf-16-le')
                r.take(1)  # status flags
                params.append((name, r.value()))
        except (ValueError, UnicodeDecodeError, struct.error) as e:
            return error_token(str(e)) + done(DONE_ERROR, 0, 0)
        if not params:
            return error_token('sp_executesql without a statement') + done(DONE_ERROR, 0, 0)
        named = {name.lstrip('@'): value for name, value in params[2:]}
        return self.run(params[0][1], named)

    def run(self, sql, params):
        try:
            cur = self.db.execute(translate(sql), params)
            if cur.description is not None:
                rows = cur.fetchall()
                return result_set(cur.description, rows) + \
                    done(DONE_COUNT, CURCMD['select'], len(rows))
            first = sql.split(None, 1)[0].lower() if sql.strip() else ''
            count = cur.rowcount
            return done(DONE_COUNT if count >= 0 else 0, CURCMD.get(first, 0), max(count, 0))
        except Exception as e:  # sqlite3.Error, sqlite3.Warning, bad binding values
            return error_token(str(e)) + done(DONE_ERROR, 0, 0)


class Server(socketserver.ThreadingTCPServer):
    daemon_threads = True
    allow_reuse_address = True
    request_queue_size = 64


def main():
    ap = argparse.ArgumentParser(description='SQL Server stand-in on SQLite (127.0.0.1 only)')
    ap.add_argument('--schema', required=True, help='T-SQL schema, run when the db is new')
    ap.add_argument('--db', required=True, help='SQLite database file')
    ap.add_argument('--port', type=int, default=1433)
    args = ap.parse_args()
    if not os.path.exists(args.db):
        create_db(args.schema, args.db)
    server = Server(('127.0.0.1', args.port), Handler)
    server.db_path = args.db
    print('tds_server: listening on 127.0.0.1:%d, db %s' % (args.port, args.db), flush=True)
    try:
        server.serve_forever()
    except KeyboardInterrupt:
        pass
    finally:
        server.server_close()
    return 0


if __name__ == '__main__':
    sys.exit(main())
