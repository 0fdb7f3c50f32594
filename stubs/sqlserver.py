#!/usr/bin/env python3
# Stand-in for Microsoft SQL Server (the practice database): a small TDS listener on 127.0.0.1 that
# runs the statements it receives on one SQLite file, whatever database the login names.
#   python3 stubs/sqlserver.py PORT DBFILE [SCHEMA.sql]
# SCHEMA.sql (T-SQL, batches split by GO lines) is loaded when DBFILE is new. Plain TDS 7.4: no
# encryption, any login accepted; SQL batches, sp_executesql calls, transaction requests. Only the
# T-SQL the project's statements use is turned into SQLite: [name] quoting, dbo. prefixes, N'..'
# literals, + beside a string literal, IDENTITY(1,1) keys, SCOPE_IDENTITY()/@@IDENTITY, SELECT TOP n,
# GETDATE(), CONVERT(type, x), (max) sizes. Values are stored so that text comparison works: GUIDs as
# lowercase text, datetimes as 'yyyy-MM-dd HH:mm:ss.fff', bits as 0/1.
import datetime
import os
import re
import socketserver
import sqlite3
import struct
import sys
import uuid

COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])
EPOCH = datetime.datetime(1900, 1, 1)
TOKEN = re.compile(r"(?:\bN)?'(?:[^']|'')*'|\[[^\]]*\]|\"[^\"]*\"|--[^\n]*|/\*[\s\S]*?\*/", re.I)
DATETIME = re.compile(r"\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$")
SPLIT = re.compile(TOKEN.pattern + "|;", re.I)
CAST_TYPES = {"uniqueidentifier": "TEXT", "datetime": "TEXT", "date": "TEXT", "bit": "INTEGER"}


# ---- T-SQL to SQLite ------------------------------------------------------------------------

def split_statements(batch):
    parts, start = [], 0
    for m in SPLIT.finditer(batch):
        if m.group(0) == ";":
            parts.append(batch[start:m.start()])
            start = m.end()
    parts.append(batch[start:])
    return parts


def convert_calls(s):
    # CONVERT(type, expr[, style]) -> CAST(expr AS type)
    while True:
        m = re.search(r"\bCONVERT\s*\(", s, re.I)
        if not m:
            return s
        depth, args, begin = 1, [], m.end()
        for i in range(m.end(), len(s)):
            c = s[i]
            if c == "(":
                depth += 1
            elif c == ")":
                depth -= 1
            if (c == "," and depth == 1) or depth == 0:
                args.append(s[begin:i].strip())
                begin = i + 1
            if depth == 0:
                break
        s = s[:m.start()] + "CAST(%s AS %s)" % (args[1], args[0]) + s[i + 1:]


def translate(stmt):
    lits = []

    def keep(m):
        t = m.group(0)
        if t.startswith(("--", "/*")):
            return " "
        if t.startswith(("[", '"')):  # identifiers; SQLite would take an unknown "name" for a string
            return "`" + t[1:-1] + "`"
        lits.append(t[1:] if t[0] in "Nn" else t)
        return "\x01%d\x02" % (len(lits) - 1)

    s = TOKEN.sub(keep, stmt)
    s = re.sub(r'(?<![\w`])(`dbo`|dbo)\s*\.\s*', "", s, flags=re.I)
    s = re.sub(r"\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b", "last_insert_rowid()", s, flags=re.I)
    s = re.sub(r"\bGETDATE\s*\(\s*\)", "strftime('%Y-%m-%d %H:%M:%f','now','localtime')", s, flags=re.I)
    s = re.sub(r"\(\s*max\s*\)", "", s, flags=re.I)
    s = convert_calls(s)
    s = re.sub(r"\bAS\s+(uniqueidentifier|datetime|date|bit)\b(?=\s*\))",
               lambda m: "AS " + CAST_TYPES[m.group(1).lower()], s, flags=re.I)
    s = re.sub(r"(?<=\x02)\s*\+", " ||", s)
    s = re.sub(r"\+\s*(?=\x01)", "|| ", s)
    m = re.match(r"\s*SELECT\s+TOP\s*\(?\s*(\d+)\s*\)?", s, re.I)
    if m:
        s = "SELECT " + s[m.end():] + " LIMIT " + m.group(1)
    m = re.search(r'(`?\w+`?)\s+(?:big|small|tiny)?int\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)'
                  r'(\s+NOT\s+NULL)?(\s+PRIMARY\s+KEY)?', s, re.I)
    if m:
        if not m.group(3):
            s = re.sub(r",\s*PRIMARY\s+KEY\s*\(\s*%s\s*\)" % re.escape(m.group(1)), "", s, flags=re.I)
        s = s.replace(m.group(0), m.group(1) + " INTEGER PRIMARY KEY AUTOINCREMENT")
    s = re.sub(r"@(\w+)", lambda m: "@" + m.group(1).lower(), s)
    return re.sub(r"\x01(\d+)\x02", lambda m: lits[int(m.group(1))], s)


def load_schema(db, path):
    with open(path, encoding="utf-8-sig") as f:
        text = f.read()
    for batch in re.split(r"(?im)^\s*GO\s*$", text):
        for stmt in split_statements(batch):
            sql = translate(stmt)
            if sql.strip():
                db.execute(sql)


# ---- values ---------------------------------------------------------------------------------

def sql_value(v):
    # A parameter value as stored in SQLite.
    if isinstance(v, bool):
        return int(v)
    if isinstance(v, uuid.UUID):
        return str(v)
    if isinstance(v, datetime.datetime):
        return v.strftime("%Y-%m-%d %H:%M:%S.") + "%03d" % (v.microsecond // 1000)
    if isinstance(v, datetime.date):
        return v.strftime("%Y-%m-%d 00:00:00.000")
    if isinstance(v, datetime.time):
        return v.strftime("%H:%M:%S.") + "%03d" % (v.microsecond // 1000)
    return v


def column_kind(decl):
    d = re.split(r"[\s(]", (decl or "").lower().strip() + " ")[0]
    if d == "uniqueidentifier":
        return "guid"
    if d in ("datetime", "datetime2", "date", "smalldatetime"):
        return "datetime"
    if d == "bit":
        return "bit"
    if d in ("int", "integer", "bigint", "smallint", "tinyint"):
        return {"bigint": "int8", "smallint": "int2", "tinyint": "int1"}.get(d, "int4")
    if d in ("float", "real", "money", "smallmoney", "decimal", "numeric"):
        return "float"
    if d in ("nvarchar", "varchar", "nchar", "char", "text", "ntext"):
        return "text"
    if d in ("varbinary", "binary", "image", "blob"):
        return "binary"
    return None


def infer_kind(values):
    vals = [v for v in values if v is not None]
    if not vals:
        return "text"
    if all(isinstance(v, int) for v in vals):
        return "int4" if all(-2 ** 31 <= v < 2 ** 31 for v in vals) else "int8"
    if all(isinstance(v, (int, float)) for v in vals):
        return "float"
    if all(isinstance(v, bytes) for v in vals):
        return "binary"
    if all(isinstance(v, str) and DATETIME.match(v) for v in vals):
        return "datetime"
    return "text"


def to_kind(kind, v):
    # Raises when v does not fit the kind; the column is then typed from its values instead.
    if kind == "guid":
        return uuid.UUID(bytes_le=v) if isinstance(v, bytes) else uuid.UUID(str(v))
    if kind == "datetime":
        return datetime.datetime.fromisoformat(str(v))
    if kind == "bit":
        return bool(int(v))
    if kind.startswith("int"):
        i = int(v)
        if i != float(v):
            raise ValueError(v)
        bits = 8 * int(kind[3])
        lo = 0 if kind == "int1" else -2 ** (bits - 1)
        if not lo <= i < lo + 2 ** bits:
            raise ValueError(v)
        return i
    if kind == "float":
        return float(v)
    if kind == "text":
        if isinstance(v, bytes):
            raise ValueError(v)
        return str(v)
    if not isinstance(v, bytes):
        raise ValueError(v)
    return v


def us_varchar(s, size=1):
    b = s.encode("utf-16-le")
    return struct.pack("<B" if size == 1 else "<H", len(b) // 2) + b


def type_info(kind):
    if kind.startswith("int"):
        return bytes([0x26, int(kind[3])])
    return {"guid": b"\x24\x10", "datetime": b"\x6f\x08", "bit": b"\x68\x01", "float": b"\x6d\x08",
            "text": b"\xe7\xff\xff" + COLLATION, "binary": b"\xa5\xff\xff"}[kind]


def encode(kind, v):
    if kind in ("text", "binary"):
        if v is None:
            return b"\xff" * 8
        data = v.encode("utf-16-le") if kind == "text" else v
        out = struct.pack("<Q", len(data))
        if data:
            out += struct.pack("<I", len(data)) + data
        return out + b"\0\0\0\0"
    if v is None:
        return b"\0"
    if kind == "guid":
        return b"\x10" + v.bytes_le
    if kind == "datetime":
        d = v - EPOCH
        ticks = round((d.seconds + d.microseconds / 1e6) * 300)
        return b"\x08" + struct.pack("<iI", d.days, ticks)
    if kind == "bit":
        return b"\x01" + bytes([v])
    if kind == "float":
        return b"\x08" + struct.pack("<d", v)
    n = int(kind[3])
    return bytes([n]) + v.to_bytes(n, "little", signed=kind != "int1")


# ---- TDS reading ----------------------------------------------------------------------------

class Reader:
    def __init__(self, data, pos=0):
        self.data, self.pos = data, pos

    def take(self, n):
        b = self.data[self.pos:self.pos + n]
        self.pos += n
        return b

    def u(self, fmt):
        return struct.unpack("<" + fmt, self.take(struct.calcsize("<" + fmt)))[0]

    def plp(self):
        if self.u("Q") == 0xFFFFFFFFFFFFFFFF:
            return None
        out = b""
        while True:
            n = self.u("I")
            if n == 0:
                return out
            out += self.take(n)

    def param_value(self):
        # TYPE_INFO followed by the value, for the types SqlClient sends as parameters.
        t = self.u("B")
        fixed = {0x30: "B", 0x34: "h", 0x38: "i", 0x7F: "q", 0x32: "B", 0x3B: "f", 0x3E: "d"}
        if t in fixed:
            return self.u(fixed[t])
        if t in (0x28,):  # DATEN
            n = self.u("B")
            return None if n == 0 else datetime.date(1, 1, 1) + datetime.timedelta(
                days=int.from_bytes(self.take(3), "little"))
        if t in (0x29, 0x2A, 0x2B):  # TIMEN, DATETIME2N, DATETIMEOFFSETN
            scale = self.u("B")
            n = self.u("B")
            if n == 0:
                return None
            raw = self.take(n)
            tlen = 3 if scale <= 2 else 4 if scale <= 4 else 5
            t_ = datetime.timedelta(microseconds=int.from_bytes(raw[:tlen], "little") * 10 ** 6 // 10 ** scale)
            if t == 0x29:
                return (datetime.datetime.min + t_).time()
            day = datetime.datetime(1, 1, 1) + datetime.timedelta(days=int.from_bytes(raw[tlen:tlen + 3], "little"))
            return day + t_
        if t in (0xE7, 0xA7, 0xEF, 0xAF, 0xA5, 0xAD):  # (n)(var)char, (var)binary
            maxlen = self.u("H")
            if t in (0xE7, 0xA7, 0xEF, 0xAF):
                self.take(5)
            if maxlen == 0xFFFF:
                raw = self.plp()
            else:
                n = self.u("H")
                raw = None if n == 0xFFFF else self.take(n)
            if raw is None or t in (0xA5, 0xAD):
                return raw
            return raw.decode("utf-16-le" if t in (0xE7, 0xEF) else "latin-1")
        if t in (0x6A, 0x6C):  # DECIMALN, NUMERICN
            self.take(2)
            scale = self.u("B")
            n = self.u("B")
            if n == 0:
                return None
            raw = self.take(n)
            v = int.from_bytes(raw[1:], "little") * (1 if raw[0] else -1)
            return v if scale == 0 else v / 10 ** scale
        self.u("B")  # max length of the nullable fixed types
        n = self.u("B")
        if n == 0:
            return None
        raw = self.take(n)
        if t == 0x26:
            return int.from_bytes(raw, "little", signed=n > 1)
        if t == 0x68:
            return bool(raw[0])
        if t == 0x6D:
            return struct.unpack("<f" if n == 4 else "<d", raw)[0]
        if t == 0x6E:  # MONEYN
            v = struct.unpack("<i", raw)[0] if n == 4 else (struct.unpack("<i", raw[:4])[0] << 32) | struct.unpack("<I", raw[4:])[0]
            return v / 10000
        if t == 0x6F:  # DATETIMN
            if n == 4:
                days, minutes = struct.unpack("<HH", raw)
                return EPOCH + datetime.timedelta(days=days, minutes=minutes)
            days, ticks = struct.unpack("<iI", raw)
            return EPOCH + datetime.timedelta(days=days, milliseconds=round(ticks * 10 / 3))
        if t == 0x24:
            return uuid.UUID(bytes_le=raw)
        raise ValueError("unsupported parameter type 0x%02x" % t)


# ---- the server -----------------------------------------------------------------------------

class Session(socketserver.BaseRequestHandler):
    def setup(self):
        self.db = sqlite3.connect(self.server.dbfile, timeout=30, isolation_level=None)
        self.db.execute("PRAGMA journal_mode=WAL")
        self.txn = 0

    def finish(self):
        self.db.close()

    def recv_exact(self, n):
        buf = b""
        while len(buf) < n:
            chunk = self.request.recv(n - len(buf))
            if not chunk:
                raise EOFError
            buf += chunk
        return buf

    def read_message(self):
        data, first_status = b"", None
        while True:
            ptype, status, length = struct.unpack(">BBH", self.recv_exact(4))
            self.recv_exact(4)
            data += self.recv_exact(length - 8)
            if first_status is None:
                first_status = status
            if status & 1:
                return ptype, first_status, data

    def send(self, payload, ptype=4):
        size = 4096 - 8
        chunks = [payload[i:i + size] for i in range(0, len(payload), size)] or [b""]
        for i, c in enumerate(chunks):
            last = i == len(chunks) - 1
            self.request.sendall(struct.pack(">BBHHBB", ptype, 1 if last else 0, len(c) + 8, 51, (i + 1) % 256, 0) + c)

    def handle(self):
        try:
            while True:
                ptype, status, data = self.read_message()
                try:
                    reply = self.reply(ptype, status, data)
                except (EOFError, ConnectionError):
                    raise
                except Exception as exc:
                    reply = self.error(exc) + self.done(0x02, 0, 0)
                if reply:
                    self.send(reply)
        except (EOFError, ConnectionError):
            pass

    def reply(self, ptype, status, data):
        if status & 0x08 and self.db.in_transaction:  # reset of a pooled connection
            self.db.execute("ROLLBACK")
        if ptype == 0x12:
            return self.prelogin()
        if ptype == 0x10:
            return self.login(data)
        if ptype == 0x01:
            r = Reader(data)
            r.take(r.u("I") - 4)
            return self.run(r.data[r.pos:].decode("utf-16-le"), {}, False)
        if ptype == 0x03:
            return self.rpc(data)
        if ptype == 0x0E:
            return self.transaction(data)
        if ptype == 0x06:  # attention: the answer was already sent in full
            return self.done(0x20, 0, 0)

    def prelogin(self):
        opts = [(0, bytes([14, 0, 0x0C, 0x40, 0, 0])), (1, b"\x02"), (2, b"\x00"), (3, b"\0\0\0\0"), (4, b"\x00")]
        head, body, offset = b"", b"", 5 * len(opts) + 1
        for tok, val in opts:
            head += struct.pack(">BHH", tok, offset + len(body), len(val))
            body += val
        return head + b"\xff" + body

    @staticmethod
    def envchange(kind, new, old):
        body = bytes([kind]) + new + old
        return b"\xe3" + struct.pack("<H", len(body)) + body

    def login(self, data):
        r = Reader(data, 68)
        db_off, db_len = r.u("H"), r.u("H")
        dbname = data[db_off:db_off + 2 * db_len].decode("utf-16-le") or "master"
        ack = b"\x01" + struct.pack(">I", 0x74000004) + us_varchar("SQL Server stand-in") + bytes([14, 0, 0x0C, 0x40])
        return (self.envchange(1, us_varchar(dbname), us_varchar("master"))
                + self.envchange(7, b"\x05" + COLLATION, b"\x00")
                + self.envchange(2, us_varchar("us_english"), b"\x00")
                + b"\xad" + struct.pack("<H", len(ack)) + ack
                + self.envchange(4, us_varchar("4096"), us_varchar("4096"))
                + self.done(0, 0, 0))

    @staticmethod
    def done(status, cmd, count, token=0xFD):
        return struct.pack("<BHHQ", token, status, cmd, count)

    @staticmethod
    def error(exc):
        text = str(exc)
        number = 208 if "no such table" in text else 207 if "no such column" in text else \
            2627 if "UNIQUE constraint" in text else 50000
        body = struct.pack("<iBB", number, 1, 16) + us_varchar(text, 2) + us_varchar("stand-in") + us_varchar("") + struct.pack("<i", 1)
        return b"\xaa" + struct.pack("<H", len(body)) + body

    def run(self, batch, params, in_proc):
        # Runs each statement of the batch; returns the tokens of their results.
        out, token = [], 0xFF if in_proc else 0xFD
        for stmt in split_statements(batch):
            try:
                sql = translate(stmt)
                if not sql.strip():
                    continue
                cur = self.db.execute(sql, params)
                if cur.description:
                    rows = cur.fetchall()
                    out.append(self.result(sql, cur.description, rows) + self.done(0x10, 0xC1, len(rows), token))
                elif re.match(r"\s*(INSERT|UPDATE|DELETE)\b", sql, re.I):
                    out.append(self.done(0x10, 0xC3, max(cur.rowcount, 0), token))
                else:
                    out.append(self.done(0, 0, 0, token))
            except Exception as exc:
                out.append(self.error(exc) + self.done(0x02, 0, 0, token))
                break
        if not out:
            out.append(self.done(0, 0, 0, token))
        tail = b"\x79\0\0\0\0" + self.done(0, 0, 0, 0xFE) if in_proc else out.pop()
        return b"".join(o[:-12] + struct.pack("<H", struct.unpack("<H", o[-12:-10])[0] | 1) + o[-10:] for o in out) + tail

    def declared_types(self, sql):
        types = {}
        for name in re.findall(r'\b(?:FROM|JOIN)\s+`?(\w+)`?', sql, re.I):
            for col in self.db.execute('PRAGMA table_xinfo("%s")' % name):
                types.setdefault(col[1].lower(), col[2])
        return types

    def result(self, sql, description, rows):
        declared = self.declared_types(sql)
        kinds, cols = [], list(zip(*rows)) if rows else [()] * len(description)
        for i, d in enumerate(description):
            kind = column_kind(declared.get(d[0].lower()))
            try:
                [to_kind(kind, v) for v in cols[i] if v is not None]
            except (ValueError, TypeError, AttributeError):
                kind = None
            kinds.append(kind or infer_kind(cols[i]))
        meta = b"\x81" + struct.pack("<H", len(description))
        for d, kind in zip(description, kinds):
            meta += struct.pack("<IH", 0, 0x0009) + type_info(kind) + us_varchar(d[0])
        body = b"".join(b"\xd1" + b"".join(encode(k, None if v is None else to_kind(k, v)) for k, v in zip(kinds, row))
                        for row in rows)
        return meta + body

    def rpc(self, data):
        r = Reader(data)
        r.take(r.u("I") - 4)
        n = r.u("H")
        proc = r.u("H") if n == 0xFFFF else r.take(2 * n).decode("utf-16-le")
        r.take(2)
        values = []
        while r.pos < len(data):
            name = r.take(2 * r.u("B")).decode("utf-16-le")
            r.take(1)
            values.append((name, r.param_value()))
        if proc not in (10, "sp_executesql"):
            raise ValueError("procedure not supported: %s" % proc)
        params = {name[1:].lower(): sql_value(v) for name, v in values[2:]}
        return self.run(values[0][1], params, True)

    def transaction(self, data):
        r = Reader(data)
        r.take(r.u("I") - 4)
        request = r.u("H")
        if request == 5:
            self.db.execute("BEGIN IMMEDIATE")
            self.txn += 1
            env = self.envchange(8, b"\x08" + struct.pack("<Q", self.txn), b"\x00")
        elif request in (7, 8):
            if self.db.in_transaction:
                self.db.execute("COMMIT" if request == 7 else "ROLLBACK")
            env = self.envchange(9 if request == 7 else 10, b"\x00", b"\x08" + struct.pack("<Q", self.txn))
        else:
            raise ValueError("transaction request not supported: %d" % request)
        return env + self.done(0, 0, 0)


class Server(socketserver.ThreadingTCPServer):
    allow_reuse_address = True
    daemon_threads = True


def main():
    port, dbfile = int(sys.argv[1]), sys.argv[2]
    if len(sys.argv) > 3 and not os.path.exists(dbfile):
        if os.path.exists(dbfile + ".new"):
            os.remove(dbfile + ".new")
        db = sqlite3.connect(dbfile + ".new", isolation_level=None)
        load_schema(db, sys.argv[3])
        db.close()
        os.replace(dbfile + ".new", dbfile)
    server = Server(("127.0.0.1", port), Session)
    server.dbfile = dbfile
    server.serve_forever()


if __name__ == "__main__":
    main()
