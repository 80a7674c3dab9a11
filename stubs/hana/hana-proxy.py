#!/usr/bin/env python3
"""Stand-in for SAP HANA's SQL port: a PostgreSQL wire-protocol proxy.

The product's HANA clients (psqlODBC registered as HDBODBC, and stubs/Sap.Data.Hana over it) talk
to this proxy, which hands everything on to the machine's PostgreSQL and rewrites only the SQL text
of Query and Parse messages from HANA's dialect into PostgreSQL's. Besides that it logs users in
case-insensitively (HANA user names are upper case), always opens the stand-in's database, and
gives result columns HANA's upper-case names.

Names: every object is kept in lower case in PostgreSQL. Unquoted names fold to lower case there
by themselves; a quoted name without lower-case letters ("FENBENEX"."WSHISTUPDATER") is lowered
here; quoted mixed-case names ("CompnyName") stay as they are. The SYS views (seed.sql) show the
names in upper case again.

Usage: hana-proxy.py LISTEN_HOST:PORT UPSTREAM_HOST:PORT DATABASE
"""
import re
import socket
import struct
import sys
import threading

TOKEN = re.compile(r"""
    (?P<ws>\s+)
  | (?P<com>--[^\n]*|/\*.*?\*/)
  | (?P<str>[Nn]?'(?:[^']|'')*')
  | (?P<qid>"(?:[^"]|"")*")
  | (?P<word>[A-Za-z_][A-Za-z0-9_$\#]*)
  | (?P<num>\d+(?:\.\d*)?(?:[eE][+-]?\d+)?)
  | (?P<other>.)
""", re.S | re.X)

# HANA column types that PostgreSQL lacks, and HANA's local-time CURRENT_TIME/TIMESTAMP;
# CS_* column-store hints are dropped.
WORDS = {'NVARCHAR': 'VARCHAR', 'ALPHANUM': 'VARCHAR', 'SHORTTEXT': 'VARCHAR', 'TINYINT': 'SMALLINT',
         'SECONDDATE': 'TIMESTAMP', 'BLOB': 'BYTEA', 'VARBINARY': 'BYTEA', 'CLOB': 'TEXT',
         'NCLOB': 'TEXT', 'CURRENT_TIME': 'LOCALTIME', 'CURRENT_TIMESTAMP': 'LOCALTIMESTAMP'}
CS_HINTS = {'CS_INT', 'CS_FIXED', 'CS_FLOAT', 'CS_DOUBLE', 'CS_STRING', 'CS_FIXEDSTRING', 'CS_TEXT',
            'CS_RAW', 'CS_DAYDATE', 'CS_SECONDDATE', 'CS_LONGDATE', 'CS_SECONDTIME', 'CS_ALPHANUM',
            'CS_DECIMAL_FLOAT', 'CS_SDFLOAT'}
TABLE_PRIVS = {'SELECT', 'INSERT', 'UPDATE', 'DELETE', 'REFERENCES', 'TRIGGER'}


class Tok:
    __slots__ = ('kind', 'text')

    def __init__(self, kind, text):
        self.kind, self.text = kind, text

    @property
    def up(self):
        return self.text.upper() if self.kind == 'word' else self.text


def tokenize(sql):
    return [Tok(m.lastgroup, m.group()) for m in TOKEN.finditer(sql)]


def pg_name(tok):
    """A HANA identifier token as PostgreSQL sees the same object."""
    if tok.kind == 'qid':
        inner = tok.text[1:-1]
        if inner == inner.upper() and inner != inner.lower():
            return '"' + inner.lower() + '"'
        return tok.text
    return tok.text


def literal(tok):
    """A HANA password (quoted either way, or bare) as a PostgreSQL string literal."""
    text = tok.text[1:-1].replace('""', '"') if tok.kind == 'qid' else \
        tok.text[1:-1].replace("''", "'") if tok.kind == 'str' else tok.text
    return "'" + text.replace("'", "''") + "'"


def text(toks):
    return ''.join(t.text for t in toks)


def rewrite(sql):
    """Rewrites one Query/Parse text, statement by statement."""
    toks = tokenize(sql)
    out, stmt = [], []
    for t in toks + [None]:
        if t is None or (t.kind == 'other' and t.text == ';'):
            out.append(rewrite_statement(stmt))
            if t is not None:
                out.append(';')
            stmt = []
        else:
            stmt.append(t)
    return ''.join(out)


def rewrite_statement(toks):
    sig = [t for t in toks if t.kind not in ('ws', 'com')]
    words = [t.up for t in sig]

    def at(i, *expect):
        return words[i:i + len(expect)] == list(expect)

    if not sig:
        return text(toks)
    # SET SCHEMA x: the default schema, with SYS behind it for DUMMY and the catalog views.
    if at(0, 'SET', 'SCHEMA') and len(sig) == 3:
        return 'SET search_path TO %s, sys' % pg_name(sig[2])
    # CREATE USER u PASSWORD p [NO FORCE_FIRST_PASSWORD_CHANGE]: a login with its own schema.
    if at(0, 'CREATE', 'USER') and len(sig) >= 5 and words[3] == 'PASSWORD':
        user = pg_name(sig[2])
        return ('DO $hana$ BEGIN CREATE ROLE %s LOGIN PASSWORD %s; '
                'CREATE SCHEMA IF NOT EXISTS %s AUTHORIZATION %s; END $hana$'
                % (user, literal(sig[4]), user, user))
    if at(0, 'ALTER', 'USER') and len(sig) >= 4:
        if words[3:] == ['DISABLE', 'PASSWORD', 'LIFETIME']:
            return "ALTER ROLE %s VALID UNTIL 'infinity'" % pg_name(sig[2])
        if words[3] == 'PASSWORD' and len(sig) >= 5:
            return 'ALTER ROLE %s PASSWORD %s' % (pg_name(sig[2]), literal(sig[4]))
    # GRANT privileges ON SCHEMA s TO u: the schema itself, and the tables and procedures in it.
    if words[0] == 'GRANT' and 'ON' in words and words[words.index('ON') + 1:words.index('ON') + 2] == ['SCHEMA']:
        on = words.index('ON')
        privs = [p.strip() for p in ' '.join(words[1:on]).split(',')]
        schema, grantee = pg_name(sig[on + 2]), pg_name(sig[on + 4])
        stmts = ['GRANT USAGE%s ON SCHEMA %s TO %s' % (', CREATE' if 'CREATE ANY' in privs else '', schema, grantee)]
        table = [p for p in privs if p in TABLE_PRIVS] or (['ALL'] if 'ALL PRIVILEGES' in privs else [])
        if table:
            stmts.append('GRANT %s ON ALL TABLES IN SCHEMA %s TO %s' % (', '.join(table), schema, grantee))
            stmts.append('ALTER DEFAULT PRIVILEGES IN SCHEMA %s GRANT %s ON TABLES TO %s'
                         % (schema, ', '.join(table), grantee))
        if 'EXECUTE' in privs:
            stmts.append('GRANT EXECUTE ON ALL FUNCTIONS IN SCHEMA %s TO %s' % (schema, grantee))
        return 'DO $hana$ BEGIN %s; END $hana$' % '; '.join(stmts)
    if at(0, 'ALTER', 'TABLE'):
        table_end = 3 if len(sig) > 3 and sig[3].text != '.' else 5
        table = ''.join(pg_name(t) for t in sig[2:table_end])
        action = words[table_end:]
        if action == ['DROP', 'PRIMARY', 'KEY']:
            return ("DO $hana$ BEGIN EXECUTE format('ALTER TABLE %%s DROP CONSTRAINT %%I', %s, "
                    "(SELECT conname FROM pg_constraint WHERE conrelid = %s::regclass AND contype = 'p')); END $hana$"
                    % (literal(Tok('word', table)), literal(Tok('word', table))))
        # ALTER TABLE t ADD (c type, ...) / DROP (c, ...) / ALTER (c type, ...)
        if len(action) > 2 and action[0] in ('ADD', 'DROP', 'ALTER') and action[1] == '(' and words[-1] == ')':
            start = toks.index(sig[table_end + 1]) + 1
            end = len(toks) - 1 - [t.text for t in reversed(toks)].index(')')
            parts, depth, cur = [], 0, []
            for t in toks[start:end]:
                depth += (t.text == '(') - (t.text == ')') if t.kind == 'other' else 0
                if depth == 0 and t.kind == 'other' and t.text == ',':
                    parts.append(cur)
                    cur = []
                else:
                    cur.append(t)
            parts.append(cur)
            clauses = []
            for part in parts:
                col = rewrite_tokens(part).strip()
                if action[0] == 'ALTER':
                    name, _, typ = col.partition(' ')
                    col = '%s TYPE %s' % (name, typ)
                clauses.append('%s COLUMN %s' % (action[0], col))
            return 'ALTER TABLE %s %s' % (table, ', '.join(clauses))
    return rewrite_tokens(toks)


def rewrite_tokens(toks):
    toks = list(toks)
    sig = [i for i, t in enumerate(toks) if t.kind not in ('ws', 'com')]
    drop, inserts = set(), {}

    def word(k):
        return toks[sig[k]].up if 0 <= k < len(sig) else ''

    is_create_table = False
    for k, i in enumerate(sig):
        t, w = toks[i], toks[i].up
        if t.kind == 'qid':
            t.text = pg_name(t)
        elif t.kind != 'word':
            continue
        # CREATE [COLUMN|ROW] TABLE ... [UNLOAD PRIORITY n] [[NO] AUTO MERGE]
        if w in ('COLUMN', 'ROW') and word(k + 1) == 'TABLE' and word(k - 1) in ('CREATE', 'TEMPORARY'):
            drop.add(i)
            is_create_table = True
        elif is_create_table and w == 'UNLOAD' and word(k + 1) == 'PRIORITY':
            drop.update(sig[k:k + 3])
        elif is_create_table and w == 'AUTO' and word(k + 1) == 'MERGE':
            drop.update(sig[k:k + 2])
            if word(k - 1) == 'NO':
                drop.add(sig[k - 1])
        elif w in WORDS:
            t.text = WORDS[w]
            if w == 'VARBINARY' and word(k + 1) == '(':
                drop.update(sig[k + 1:k + 4])
        elif w == 'DOUBLE' and word(k + 1) != 'PRECISION':
            t.text = 'DOUBLE PRECISION'
        elif w in CS_HINTS:
            drop.add(i)
        elif w == 'IFNULL' and word(k + 1) == '(':
            t.text = 'COALESCE'
        # SELECT [DISTINCT] TOP n ...: LIMIT n at the end of the same query level.
        elif w == 'TOP' and word(k - 1) in ('SELECT', 'DISTINCT', 'ALL') and k + 1 < len(sig) \
                and toks[sig[k + 1]].kind == 'num':
            drop.update(sig[k:k + 2])
            depth, end = 0, len(toks)
            for j in range(sig[k + 1] + 1, len(toks)):
                if toks[j].kind == 'other' and toks[j].text in '()':
                    depth += 1 if toks[j].text == '(' else -1
                    if depth < 0:
                        end = j
                        break
            inserts[end] = inserts.get(end, '') + ' LIMIT ' + toks[sig[k + 1]].text
    out = []
    for i, t in enumerate(toks):
        out.append(inserts.get(i, ''))
        if i not in drop:
            out.append(t.text)
    out.append(inserts.get(len(toks), ''))
    return ''.join(out)


# ---- wire protocol ---------------------------------------------------------------------------

def cstr(data, pos):
    end = data.index(b'\0', pos)
    return data[pos:end], end + 1


class Session:
    def __init__(self, client, upstream, database):
        self.client, self.upstream, self.database = client, upstream, database
        self.keep_case = set()      # quoted lower-case names the client used: result names stay

    def recv_exact(self, n):
        buf = b''
        while len(buf) < n:
            chunk = self.client.recv(n - len(buf))
            if not chunk:
                raise EOFError
            buf += chunk
        return buf

    def run(self):
        try:
            while True:
                head = self.recv_exact(8)
                length, code = struct.unpack('!ii', head)
                body = self.recv_exact(length - 8)
                if code in (80877103, 80877104):        # SSL / GSS encryption: not offered
                    self.client.sendall(b'N')
                    continue
                server = socket.create_connection(self.upstream)
                if code == 80877102:                    # cancel request: passed on as it is
                    server.sendall(head + body)
                    server.close()
                    return
                break
            params, pos = [], 0
            while body[pos:pos + 1] != b'\0':
                key, pos = cstr(body, pos)
                value, pos = cstr(body, pos)
                if key == b'user':
                    value = value.lower()
                if key != b'database':
                    params.append(key + b'\0' + value + b'\0')
            params.append(b'database\0' + self.database.encode() + b'\0')
            startup = struct.pack('!i', code) + b''.join(params) + b'\0'
            server.sendall(struct.pack('!i', len(startup) + 4) + startup)
            threading.Thread(target=self.pump, args=(server, self.client, self.from_server), daemon=True).start()
            self.pump(self.client, server, self.from_client)
        except (EOFError, OSError):
            pass
        finally:
            self.client.close()

    @staticmethod
    def pump(src, dst, convert):
        buf = b''
        try:
            while True:
                chunk = src.recv(65536)
                if not chunk:
                    break
                buf += chunk
                out, pos = [], 0
                while len(buf) - pos >= 5:
                    length = struct.unpack('!i', buf[pos + 1:pos + 5])[0]
                    if len(buf) - pos < length + 1:
                        break
                    out.append(convert(buf[pos:pos + 1], buf[pos + 5:pos + 1 + length]))
                    pos += length + 1
                buf = buf[pos:]
                dst.sendall(b''.join(out))
        except OSError:
            pass
        finally:
            for s in (src, dst):
                try:
                    s.shutdown(socket.SHUT_RDWR)
                except OSError:
                    pass

    def sql(self, raw):
        sql = raw.decode('utf-8', 'replace')
        try:
            new = rewrite(sql)
        except Exception as ex:                         # an unforeseen form goes on unchanged
            print('rewrite failed (%s): %s' % (ex, sql), file=sys.stderr, flush=True)
            new = sql
        for t in tokenize(sql):
            if t.kind == 'qid' and t.text != t.text.upper() and len(self.keep_case) < 10000:
                self.keep_case.add(t.text[1:-1])
        if new != sql:
            print('%s\n  -> %s' % (sql, new), file=sys.stderr, flush=True)
        return new.encode('utf-8')

    def from_client(self, kind, body):
        if kind == b'Q':
            body = self.sql(body[:-1]) + b'\0'
        elif kind == b'P':
            name, pos = cstr(body, 0)
            query, pos = cstr(body, pos)
            body = name + b'\0' + self.sql(query) + b'\0' + body[pos:]
        return kind + struct.pack('!i', len(body) + 4) + body

    def from_server(self, kind, body):
        if kind == b'T':                                # RowDescription: HANA's upper-case names
            count = struct.unpack('!h', body[:2])[0]
            fields, pos = [body[:2]], 2
            for _ in range(count):
                name, pos = cstr(body, pos)
                text = name.decode('utf-8', 'replace')
                if text == text.lower() and text not in self.keep_case and re.match(r'^[a-z_][a-z0-9_$#]*$', text):
                    name = text.upper().encode('utf-8')
                fields.append(name + b'\0' + body[pos:pos + 18])
                pos += 18
            body = b''.join(fields)
        return kind + struct.pack('!i', len(body) + 4) + body


def main():
    listen_host, listen_port = sys.argv[1].rsplit(':', 1)
    up_host, up_port = sys.argv[2].rsplit(':', 1)
    database = sys.argv[3]
    server = socket.socket(socket.AF_INET, socket.SOCK_STREAM)
    server.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
    server.bind((listen_host, int(listen_port)))
    server.listen(64)
    print('HANA stand-in proxy on %s -> %s, database %s' % (sys.argv[1], sys.argv[2], database), flush=True)
    while True:
        client, _ = server.accept()
        client.setsockopt(socket.IPPROTO_TCP, socket.TCP_NODELAY, 1)
        session = Session(client, (up_host, int(up_port)), database)
        threading.Thread(target=session.run, daemon=True).start()


if __name__ == '__main__':
    main()
