#!/usr/bin/env python3
"""A stand-in for Microsoft SQL Server, for running this project's code where there is none.

It speaks TDS 7.4 (the protocol of System.Data.SqlClient, also Mono's) on 127.0.0.1 and keeps
each database in its own SQLite file; it runs the T-SQL subset that the project's code, scripts
and tests send (see tsql.py). It also answers SQL Server Browser (SSRP) requests on UDP with its
server name, so server lists find it.

Logins: SQL logins (User ID/Password) are accepted as given. Integrated Security=SSPI sends an
NTLM exchange (raw or wrapped in SPNEGO); the stand-in answers with a challenge and takes the
final token without checking it. Mono's SqlClient gets that NTLM token from GSSAPI, so the client
side needs Debian's gss-ntlmssp and the environment variable NTLM_USER_FILE naming a user file,
stubs/sqlserver/ntlm_users (lines DOMAIN:user:password; the client signs in as its first user).

Settings (command-line flag, else environment variable, else default):
  --port N          SQLSTUB_PORT          TCP port, default 1433 (where Data Source=(local) goes)
  --data DIR        SQLSTUB_DATA          folder of the database files (NAME.sqlite), default
                                          ./data beside this file; master is created there
  --name NAME       SQLSTUB_NAME          server name that SSRP reports, default (local): under
                                          Mono a client given this machine's host name connects to
                                          its network address, where the stand-in does not listen
  --browser-port N  SQLSTUB_BROWSER_PORT  UDP port of SSRP, default 1434 (0: off)
  --verbose         SQLSTUB_VERBOSE=1     print each request

Start: python3 stubs/sqlserver/server.py [flags]   (prints "ready" once it listens)
"""
import argparse
import datetime
import os
import socket
import struct
import sys
import threading
import time
import uuid

sys.path.insert(0, os.path.dirname(os.path.abspath(__file__)))
from tsql import Engine, SqlError, create_database_file  # noqa: E402

COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])  # SQL_Latin1_General_CP1_CI_AS
VERSION = (8, 0, 2039)
EXT = '.sqlite'


def us(s):        # US_VARCHAR
    b = s.encode('utf-16-le')
    return struct.pack('<H', len(s)) + b


def bv(s):        # B_VARCHAR
    return bytes([len(s)]) + s.encode('utf-16-le')


# ---- server state -------------------------------------------------------------------------
class Server(object):
    def __init__(self, data, name, port, verbose):
        self.data, self.name, self.port, self.verbose = data, name, port, verbose
        self.lock = threading.RLock()
        self.sessions = {}
        self.ids = {'master': 1}
        self.next_spid = 51
        os.makedirs(data, exist_ok=True)
        if self.db_path('master') is None:
            create_database_file(os.path.join(data, 'master' + EXT))

    def databases(self):
        names = sorted(f[:-len(EXT)] for f in os.listdir(self.data) if f.endswith(EXT))
        return names

    def db_name(self, name):
        for n in self.databases():
            if n.lower() == name.lower():
                return n
        return None

    def db_path(self, name):
        n = self.db_name(name) if name else None
        return os.path.join(self.data, n + EXT) if n else None

    def db_id(self, name):
        with self.lock:
            n = self.db_name(name or '')
            if n is None:
                return None
            return self.ids.setdefault(n.lower(), max(4, max(self.ids.values())) + 1)

    def create_database(self, name):
        with self.lock:
            if self.db_name(name):
                raise SqlError(1801, "Database '%s' already exists. Choose a different database "
                                     "name." % name)
            if not name or any(c in name for c in '/\\:\0') or name.startswith('.'):
                raise SqlError(102, "Incorrect syntax near '%s'." % name, 15)
            create_database_file(os.path.join(self.data, name + EXT))

    def drop_database(self, name, session):
        real = self.db_name(name)
        if real is None or real.lower() == 'master':
            raise SqlError(3701, "Cannot drop the database '%s', because it does not exist or you "
                                 "do not have permission." % name, 11)
        for _ in range(60):      # a client that just closed its connection may not be gone yet
            with self.lock:
                if not any(s.engine.db == real for s in self.sessions.values()):
                    for suffix in (EXT, EXT + '-journal'):
                        if os.path.exists(os.path.join(self.data, real + suffix)):
                            os.remove(os.path.join(self.data, real + suffix))
                    self.ids.pop(real.lower(), None)
                    return
            time.sleep(0.05)
        raise SqlError(3702, 'Cannot drop database "%s" because it is currently in use.' % real)

    def kill(self, spid, session):
        with self.lock:
            s = self.sessions.get(spid)
        if s is None:
            raise SqlError(6106, "Process ID %d is not an active process ID." % spid)
        if s is session:
            raise SqlError(6104, "Cannot use KILL to kill your own process.")
        s.kill()

    def fill_catalog(self, conn):
        with self.lock:
            dbs = [(n, self.db_id(n), datetime.datetime.fromtimestamp(
                os.path.getctime(self.db_path(n))).strftime('%Y-%m-%d %H:%M:%S'), self.db_path(n))
                   for n in self.databases()]
            procs = [(s.spid, self.db_id(s.engine.db) if s.engine.db else 0, s.login, s.host,
                      s.app, 'AWAITING COMMAND', 'sleeping') for s in self.sessions.values()]
        conn.execute('DELETE FROM temp.sysdatabases')
        conn.executemany('INSERT INTO temp.sysdatabases VALUES (?, ?, ?, ?)', dbs)
        conn.execute('DELETE FROM temp.sysprocesses')
        conn.executemany('INSERT INTO temp.sysprocesses VALUES (?, ?, ?, ?, ?, ?, ?)', procs)


# ---- result encoding ----------------------------------------------------------------------
def column_type(values):
    vals = [v for v in values if v is not None]
    if vals and all(isinstance(v, bool) for v in vals):
        return 'bit'
    if vals and all(isinstance(v, int) and not isinstance(v, bool) for v in vals):
        return 'int' if all(-2 ** 31 <= v < 2 ** 31 for v in vals) else 'bigint'
    if vals and all(isinstance(v, (int, float)) and not isinstance(v, bool) for v in vals):
        return 'float'
    if vals and all(isinstance(v, datetime.datetime) for v in vals):
        return 'datetime'
    if vals and all(isinstance(v, bytes) for v in vals):
        return 'binary'
    return 'nvarchar(max)' if any(len(str(v)) > 4000 for v in vals) else 'nvarchar'


TYPE_INFO = {'bit': b'\x68\x01', 'int': b'\x26\x04', 'bigint': b'\x26\x08', 'float': b'\x6d\x08',
             'datetime': b'\x6f\x08', 'binary': b'\xa5\x40\x1f', 'nvarchar': b'\xe7\x40\x1f' + COLLATION,
             'nvarchar(max)': b'\xe7\xff\xff' + COLLATION}
EPOCH = datetime.datetime(1900, 1, 1)


def encode_value(typ, v):
    if v is None:
        return {'nvarchar': b'\xff\xff', 'binary': b'\xff\xff',
                'nvarchar(max)': b'\xff' * 8}.get(typ, b'\x00')
    if typ == 'bit':
        return b'\x01' + bytes([1 if v else 0])
    if typ in ('int', 'bigint'):
        return struct.pack('<Bi', 4, v) if typ == 'int' else struct.pack('<Bq', 8, v)
    if typ == 'float':
        return struct.pack('<Bd', 8, float(v))
    if typ == 'datetime':
        d = v - EPOCH
        ticks = int(round((d.seconds + d.microseconds / 1e6) * 300))
        return struct.pack('<BiI', 8, d.days, ticks)
    if typ == 'binary':
        return struct.pack('<H', len(v)) + v
    b = str(v).encode('utf-16-le')
    if typ == 'nvarchar':
        return struct.pack('<H', len(b)) + b
    return struct.pack('<QI', len(b), len(b)) + b + (b'\0\0\0\0' if b else b'')


class Reply(object):
    """Collects the tokens of one response; `proc` marks an RPC (statements end in DONEINPROC)."""

    def __init__(self, proc=False):
        self.buf, self.proc, self.error, self.last = bytearray(), proc, False, -1

    def token(self, tok, body):
        self.buf += bytes([tok]) + struct.pack('<H', len(body)) + body

    def env(self, typ, new, old):
        self.token(0xE3, bytes([typ]) + new + old)

    def database(self, new, old):
        self.env(1, bv(new), bv(old or ''))

    def rows(self, names, rows):
        types = [column_type([r[c] for r in rows]) for c in range(len(names))]
        self.buf += b'\x81' + struct.pack('<H', len(names))
        for n, t in zip(names, types):
            self.buf += struct.pack('<IH', 0, 1) + TYPE_INFO[t] + bv((n or '')[:128])
        for r in rows:
            self.buf += b'\xd1' + b''.join(encode_value(t, v) for t, v in zip(types, r))

    def done(self, curcmd, count, status=0, tok=None):
        if count is not None and count >= 0:
            status |= 0x10
        self.last = len(self.buf)
        self.buf += bytes([tok or (0xFF if self.proc else 0xFD)]) + struct.pack(
            '<HHQ', status | 0x01, curcmd, max(count or 0, 0))

    def err(self, e, server):
        self.token(0xAA, struct.pack('<iBB', e.number, e.state, e.cls) + us(e.msg) + bv(server) +
                   bv('') + struct.pack('<i', 1))
        self.error = True

    def finish(self):
        """Turns the last DONE into the final one (no DONE_MORE); adds one when there is none."""
        if self.proc:
            self.buf += b'\x79' + struct.pack('<i', 1 if self.error else 0)
            self.done(0, None, tok=0xFE)
        elif self.last != len(self.buf) - 13 or self.error:
            self.done(0, None)
        self.buf[self.last + 1] &= 0xFE
        if self.error:
            self.buf[self.last + 1] |= 0x02


# ---- one client connection ----------------------------------------------------------------
class Session(object):
    def __init__(self, server, sock):
        self.server, self.sock = server, sock
        self.engine = Engine(server, self)
        self.login = self.host = self.app = ''
        self.packet_size, self.packet_id, self.tran = 4096, 1, 0
        with server.lock:
            self.spid = server.next_spid
            server.next_spid += 1

    def kill(self):
        try:
            self.sock.shutdown(socket.SHUT_RDWR)
        except OSError:
            pass

    def recv(self, n):
        data = b''
        while len(data) < n:
            chunk = self.sock.recv(n - len(data))
            if not chunk:
                raise EOFError
            data += chunk
        return data

    def read_message(self):
        data, typ, status = b'', None, 0
        while True:
            typ, st, length = struct.unpack('>BBH', self.recv(8)[:4])
            status |= st
            data += self.recv(length - 8)
            if st & 1:
                return typ, status, data

    def send(self, payload, typ=4):
        size = self.packet_size - 8
        chunks = [payload[i:i + size] for i in range(0, len(payload), size)] or [b'']
        for i, c in enumerate(chunks):
            last = i == len(chunks) - 1
            self.sock.sendall(struct.pack('>BBHHBB', typ, 1 if last else 0, len(c) + 8, self.spid,
                                          self.packet_id % 256, 0) + c)
            self.packet_id += 1

    def serve(self):
        try:
            if not self.handshake():
                return
            with self.server.lock:
                self.server.sessions[self.spid] = self
            while True:
                typ, status, data = self.read_message()
                if typ == 6:             # attention
                    r = Reply()
                    r.done(0, None, 0x20)
                    self.send(bytes(r.buf))
                    continue
                if status & 0x08:        # pooled connection reused: reset the session
                    self.engine.rollback()
                    if self.engine.db != self.initial_db:
                        self.engine.open(self.initial_db)
                body = data[struct.unpack('<I', data[:4])[0]:] if typ in (1, 3, 14) else data
                reply = Reply(proc=typ == 3)
                try:
                    if typ == 1:
                        self.log('batch', body.decode('utf-16-le'))
                        self.engine.run(body.decode('utf-16-le'), reply)
                    elif typ == 3:
                        self.rpc(body, reply)
                    elif typ == 14:
                        self.transaction(body, reply)
                    else:
                        raise SqlError(50000, 'Unsupported TDS message type %d.' % typ)
                except SqlError as e:
                    reply.err(e, self.server.name)
                except Exception as e:   # report anything unexpected as an error to the client
                    reply.err(SqlError(50000, '%s: %s' % (type(e).__name__, e)), self.server.name)
                reply.finish()
                self.send(bytes(reply.buf))
        except (EOFError, OSError):
            pass
        finally:
            with self.server.lock:
                self.server.sessions.pop(self.spid, None)
            self.engine.rollback()
            self.engine.close()
            self.sock.close()

    def log(self, what, text):
        if self.server.verbose:
            print('[%d] %s: %s' % (self.spid, what, text), flush=True)

    # ---- login ---------------------------------------------------------------------------
    def handshake(self):
        typ, _, data = self.read_message()
        if typ != 0x12:
            return False
        opts = [(0, bytes(VERSION[:2]) + struct.pack('>H', VERSION[2]) + b'\0\0'), (1, b'\x02'),
                (2, b'\x00'), (3, b''), (4, b'\x00')]
        head, body, off = b'', b'', 5 * len(opts) + 1
        for tok, v in opts:
            head += struct.pack('>BHH', tok, off + len(body), len(v))
            body += v
        self.send(head + b'\xff' + body)
        typ, _, d = self.read_message()
        if typ != 0x10:
            return False

        def field(pos):
            o, n = struct.unpack('<HH', d[pos:pos + 4])
            return d[o:o + 2 * n].decode('utf-16-le')
        self.packet_size = max(512, min(32767, struct.unpack('<I', d[8:12])[0] or 4096))
        self.host, user, self.app, db = field(36), field(40), field(48), field(68)
        self.login = user or 'sa'
        if d[25] & 0x80:                 # integrated security: NTLM through SSPI tokens
            o, n = struct.unpack('<HH', d[78:82])
            if n == 0xFFFF:
                n = struct.unpack('<I', d[90:94])[0]
            token = d[o:o + n]
            reply = Reply()
            reply.token(0xED, challenge(token))
            self.send(bytes(reply.buf))
            typ, _, auth = self.read_message()
            self.login = ntlm_user(auth) or 'NTLM user'
        self.initial_db = db or 'master'
        reply = Reply()
        if not self.engine.open(self.initial_db):
            reply.err(SqlError(4060, 'Cannot open database "%s" requested by the login. The login '
                                     'failed.' % self.initial_db, 11), self.server.name)
            reply.err(SqlError(18456, "Login failed for user '%s'." % self.login, 14),
                      self.server.name)
            reply.finish()
            self.send(bytes(reply.buf))
            return False
        self.initial_db = self.engine.db
        reply.database(self.engine.db, 'master')
        reply.env(7, b'\x05' + COLLATION, b'\x00')
        reply.env(2, bv('us_english'), bv(''))
        prog = 'Microsoft SQL Server'
        reply.token(0xAD, b'\x01' + bytes([0x74, 0, 0, 4]) + bv(prog) +
                    bytes(VERSION[:2]) + struct.pack('>H', VERSION[2]))
        reply.env(4, bv(str(self.packet_size)), bv('4096'))
        reply.done(0, None)
        reply.finish()
        self.send(bytes(reply.buf))
        return True

    # ---- RPC and transactions ------------------------------------------------------------
    def rpc(self, d, reply):
        n, = struct.unpack('<H', d[:2])
        if n == 0xFFFF:
            pid, = struct.unpack('<H', d[2:4])
            name, pos = {10: 'sp_executesql'}.get(pid, 'proc %d' % pid), 4
        else:
            name, pos = d[2:2 + 2 * n].decode('utf-16-le'), 2 + 2 * n
        pos += 2                         # option flags
        params = []
        while pos < len(d) and d[pos] not in (0x80, 0xFF, 0xFE):
            ln = d[pos]
            pname = d[pos + 1:pos + 1 + 2 * ln].decode('utf-16-le')
            pos += 2 + 2 * ln            # name and status flags
            value, pos = read_param(d, pos)
            params.append((pname, value))
        self.log('rpc', '%s %r' % (name, params))
        if name.lower().split('.')[-1] == 'sp_executesql':
            named = dict((k.lstrip('@'), v) for k, v in params[2:])
            self.engine.run(params[0][1], reply, named)
        else:
            self.engine.out = reply
            self.engine.call(name.split('.')[-1].strip('[]'))

    def transaction(self, d, reply):
        req, = struct.unpack('<H', d[:2])
        conn = self.engine.conn
        if req == 5:                     # begin
            if not conn.in_transaction:
                conn.execute('BEGIN')
            self.tran += 1
            reply.env(8, b'\x08' + struct.pack('<Q', self.spid << 32 | self.tran), b'\x00')
        elif req in (7, 8):              # commit, rollback
            if conn.in_transaction:
                conn.execute('COMMIT' if req == 7 else 'ROLLBACK')
            reply.env(9 if req == 7 else 10, b'\x00',
                      b'\x08' + struct.pack('<Q', self.spid << 32 | self.tran))
        else:
            raise SqlError(50000, 'Unsupported transaction request %d.' % req)
        reply.done(0, None)


def read_param(d, pos):
    """Reads TYPE_INFO and value of one RPC parameter; returns (python value, next position)."""
    t = d[pos]
    pos += 1
    fixed = {0x30: ('<B', 1), 0x34: ('<h', 2), 0x38: ('<i', 4), 0x7F: ('<q', 8), 0x3E: ('<d', 8),
             0x3B: ('<f', 4), 0x32: ('<B', 1)}
    if t in fixed:
        f, n = fixed[t]
        v = struct.unpack(f, d[pos:pos + n])[0]
        return (bool(v) if t == 0x32 else v), pos + n
    if t == 0x1F:
        return None, pos
    if t in (0x26, 0x68, 0x6D, 0x6F, 0x6E, 0x24):           # n-types with a 1-byte length
        pos += 1
        n = d[pos]
        raw, pos = d[pos + 1:pos + 1 + n], pos + 1 + n
        if n == 0:
            return None, pos
        if t == 0x26:
            return int.from_bytes(raw, 'little', signed=True), pos
        if t == 0x68:
            return bool(raw[0]), pos
        if t == 0x6D:
            return struct.unpack('<d' if n == 8 else '<f', raw)[0], pos
        if t == 0x6F:
            days, ticks = struct.unpack('<iI' if n == 8 else '<HH', raw)
            dt = EPOCH + datetime.timedelta(days=days, seconds=ticks / 300.0 if n == 8 else ticks * 60)
            return dt.strftime('%Y-%m-%d %H:%M:%S.%f')[:23], pos
        if t == 0x6E:
            v = struct.unpack('<iI', raw) if n == 8 else (0, struct.unpack('<i', raw)[0])
            return ((v[0] << 32) + v[1]) / 10000.0, pos
        return str(uuid.UUID(bytes_le=raw)), pos
    if t in (0x6A, 0x6C):                                    # decimal, numeric
        scale = d[pos + 2]
        pos += 3
        n = d[pos]
        raw, pos = d[pos + 1:pos + 1 + n], pos + 1 + n
        if n == 0:
            return None, pos
        v = int.from_bytes(raw[1:], 'little') / 10.0 ** scale
        return (v if raw[0] else -v), pos
    if t in (0xA7, 0xAF, 0xE7, 0xEF, 0xA5, 0xAD):            # USHORT length types
        maxlen, = struct.unpack('<H', d[pos:pos + 2])
        pos += 2 + (5 if t in (0xA7, 0xAF, 0xE7, 0xEF) else 0)
        if maxlen == 0xFFFF:                                 # PLP
            total, = struct.unpack('<Q', d[pos:pos + 8])
            pos += 8
            if total == 0xFFFFFFFFFFFFFFFF:
                return None, pos
            raw = b''
            while True:
                n, = struct.unpack('<I', d[pos:pos + 4])
                pos += 4
                if n == 0:
                    break
                raw, pos = raw + d[pos:pos + n], pos + n
        else:
            n, = struct.unpack('<H', d[pos:pos + 2])
            if n == 0xFFFF:
                return None, pos + 2
            raw, pos = d[pos + 2:pos + 2 + n], pos + 2 + n
        if t in (0xE7, 0xEF):
            return raw.decode('utf-16-le'), pos
        return (raw.decode('cp1252') if t in (0xA7, 0xAF) else raw), pos
    if t in (0x63, 0x23, 0x22):                              # ntext, text, image
        pos += 4 + (5 if t != 0x22 else 0)
        n, = struct.unpack('<i', d[pos:pos + 4])
        if n < 0:
            return None, pos + 4
        raw, pos = d[pos + 4:pos + 4 + n], pos + 4 + n
        return (raw.decode('utf-16-le') if t == 0x63 else raw.decode('cp1252') if t == 0x23 else raw), pos
    raise SqlError(50000, 'Unsupported parameter type 0x%02X.' % t)


# ---- NTLM (integrated security) -----------------------------------------------------------
NTLM_OID = bytes.fromhex('060a2b06010401823702020a')


def der(tag, body):
    n = len(body)
    ln = bytes([n]) if n < 128 else (bytes([0x81, n]) if n < 256 else bytes([0x82]) + struct.pack('>H', n))
    return bytes([tag]) + ln + body


def challenge(token):
    """Answers an NTLM NEGOTIATE (raw or in SPNEGO) with a CHALLENGE, wrapped the same way."""
    i = token.find(b'NTLMSSP\0')
    flags = struct.unpack('<I', token[i + 12:i + 16])[0] if i >= 0 else 0xE2088297
    flags = (flags & 0xE2088235) | 0x00810000                # + target info, domain target
    host = socket.gethostname().split('.')[0].upper()[:15]
    ft = int((time.time() + 11644473600) * 10000000)

    def av(i, s):
        b = s.encode('utf-16-le')
        return struct.pack('<HH', i, len(b)) + b
    info = av(2, 'WORKGROUP') + av(1, host) + av(4, host.lower()) + av(3, host.lower()) + \
        struct.pack('<HHQ', 7, 8, ft) + struct.pack('<HH', 0, 0)
    target = 'WORKGROUP'.encode('utf-16-le')
    off = 56
    msg = b'NTLMSSP\0' + struct.pack('<IHHIIQQHHI', 2, len(target), len(target), off, flags,
                                     int.from_bytes(os.urandom(8), 'little'), 0, len(info),
                                     len(info), off + len(target)) + bytes([6, 1, 0xB1, 0x1D, 0, 0, 0, 15])
    msg += target + info
    if token.startswith(b'NTLMSSP'):
        return msg
    return der(0xA1, der(0x30, der(0xA0, b'\x0a\x01\x01') + der(0xA1, NTLM_OID) +
                         der(0xA2, der(0x04, msg))))


def ntlm_user(token):
    i = token.find(b'NTLMSSP\0')
    if i < 0:
        return None
    m = token[i:]

    def f(pos):
        n, _, o = struct.unpack('<HHI', m[pos:pos + 8])
        return m[o:o + n].decode('utf-16-le', 'replace')
    dom, user = f(28), f(36)
    return (dom + '\\' if dom else '') + user


# ---- SQL Server Browser (SSRP) ------------------------------------------------------------
def browser(server, port):
    s = socket.socket(socket.AF_INET, socket.SOCK_DGRAM)
    s.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
    s.bind(('127.0.0.1', port))
    while True:
        data, addr = s.recvfrom(1024)
        if data[:1] in (b'\x02', b'\x03') or (data[:1] == b'\x04' and
                                              data[1:].rstrip(b'\0').upper() == b'MSSQLSERVER'):
            text = 'ServerName;%s;InstanceName;MSSQLSERVER;IsClustered;No;Version;%d.%02d.%d;' \
                   'tcp;%d;;' % ((server.name,) + VERSION + (server.port,))
            s.sendto(b'\x05' + struct.pack('<H', len(text)) + text.encode('ascii', 'replace'), addr)


def main():
    env = os.environ.get
    p = argparse.ArgumentParser(description='SQL Server stand-in (TDS 7.4 on SQLite)')
    p.add_argument('--port', type=int, default=int(env('SQLSTUB_PORT', 1433)))
    p.add_argument('--data', default=env('SQLSTUB_DATA', os.path.join(os.path.dirname(
        os.path.abspath(__file__)), 'data')))
    p.add_argument('--name', default=env('SQLSTUB_NAME', '(local)'))
    p.add_argument('--browser-port', type=int, default=int(env('SQLSTUB_BROWSER_PORT', 1434)))
    p.add_argument('--verbose', action='store_true', default=env('SQLSTUB_VERBOSE') == '1')
    a = p.parse_args()
    server = Server(os.path.abspath(a.data), a.name, a.port, a.verbose)
    if a.browser_port:
        threading.Thread(target=browser, args=(server, a.browser_port), daemon=True).start()
    ls = socket.socket()
    ls.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
    ls.bind(('127.0.0.1', a.port))
    ls.listen(20)
    print('ready: SQL Server stand-in %s on 127.0.0.1:%d, data in %s' % (a.name, a.port, server.data),
          flush=True)
    while True:
        sock, _ = ls.accept()
        sock.setsockopt(socket.IPPROTO_TCP, socket.TCP_NODELAY, 1)
        threading.Thread(target=Session(server, sock).serve, daemon=True).start()


if __name__ == '__main__':
    main()
