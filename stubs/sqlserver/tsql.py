"""Part of the SQL Server stand-in (see server.py): runs the T-SQL subset that this project's
code, scripts and tests send, on one SQLite file per database.

Each database file holds a table __tsql_objects (name, type U/V/P, T-SQL text) that stands for
sysobjects/syscomments; procedures are only kept there (they are not run). Every connection gets
temporary catalog objects: sysdatabases and sysprocesses (filled from the server's state when a
statement names them), INFORMATION_SCHEMA_TABLES / _ROUTINES, sysobjects and syscomments."""
import datetime
import os
import re
import sqlite3


class SqlError(Exception):
    def __init__(self, number, msg, cls=16, state=1):
        Exception.__init__(self, msg)
        self.number, self.msg, self.cls, self.state = number, msg, cls, state


TOKEN = re.compile(r"""(?P<ws>\s+)|(?P<c>--[^\n]*|/\*.*?\*/)|(?P<str>[Nn]?'(?:[^']|'')*')
 |(?P<qid>\[(?:[^\]]|\]\])*\]|"(?:[^"]|"")*")|(?P<num>\d+(?:\.\d*)?(?:[eE][-+]?\d+)?|\.\d+)
 |(?P<var>@@?\w+)|(?P<word>[A-Za-z_#][\w$#]*)|(?P<op><>|!=|>=|<=|\|\||.)""", re.S | re.X)


class Tok(object):
    __slots__ = ('k', 't', 's', 'e')

    def __init__(self, k, t, s=0, e=0):
        self.k, self.t, self.s, self.e = k, t, s, e

    @property
    def u(self):
        return self.t.upper() if self.k == 'word' else None


def tokenize(text):
    out = []
    for m in TOKEN.finditer(text):
        if m.lastgroup not in ('ws', 'c'):
            out.append(Tok(m.lastgroup, m.group(), m.start(), m.end()))
    return out


def name_of(t):
    if t.k == 'qid':
        return t.t[1:-1].replace(t.t[-1] * 2, t.t[-1])
    if t.k in ('word', 'str'):
        return t.t.lstrip('Nn')[1:-1].replace("''", "'") if t.k == 'str' else t.t
    raise SqlError(102, "Incorrect syntax near '%s'." % t.t, 15)


def is_name(t):
    return t is not None and t.k in ('word', 'qid')


def quote(name):
    return '"' + name.replace('"', '""') + '"'


def render(toks):
    out = []
    for t in toks:
        if t.k == 'qid':
            out.append(quote(name_of(t)))
        elif t.k == 'str':
            out.append(t.t.lstrip('Nn'))
        else:
            out.append(t.t)
    return ' '.join(out)


def match_paren(toks, i):
    depth = 0
    for j in range(i, len(toks)):
        if toks[j].t == '(':
            depth += 1
        elif toks[j].t == ')':
            depth -= 1
            if depth == 0:
                return j
    raise SqlError(102, "Incorrect syntax near '('.", 15)


def split_commas(toks, i, j):
    parts, depth, start = [], 0, i
    for k in range(i, j):
        t = toks[k].t
        depth += (t == '(') - (t == ')')
        if t == ',' and depth == 0:
            parts.append(toks[start:k])
            start = k + 1
    parts.append(toks[start:j])
    return [p for p in parts if p]


NOW = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
CHAR_TYPES = {'CHAR', 'VARCHAR', 'NCHAR', 'NVARCHAR', 'TEXT', 'NTEXT', 'SYSNAME'}
STARTERS = {'SELECT', 'INSERT', 'UPDATE', 'DELETE', 'CREATE', 'DROP', 'ALTER', 'USE', 'SET', 'IF',
            'EXEC', 'EXECUTE', 'PRINT', 'KILL', 'BEGIN', 'END', 'ELSE', 'COMMIT', 'ROLLBACK'}


def normalize(toks):
    """Drops database and owner qualifiers, maps getdate(), INFORMATION_SCHEMA views, COLLATE."""
    out, i, n = [], 0, len(toks)
    while i < n:
        t = toks[i]
        nxt = toks[i + 1] if i + 1 < n else None
        if is_name(t) and nxt is not None and nxt.t == '.' and i + 2 < n:
            a, b = toks[i + 2], toks[i + 3] if i + 3 < n else None
            if a.t == '.' and is_name(b):                       # db..name
                i += 3
                continue
            if is_name(a) and name_of(a).lower() == 'dbo' and b is not None and b.t == '.':
                i += 4                                          # db.dbo.name
                continue
            if name_of(t).lower() == 'dbo' and is_name(a):      # dbo.name
                i += 2
                continue
            if name_of(t).upper() == 'INFORMATION_SCHEMA' and is_name(a):
                out.append(Tok('raw', 'INFORMATION_SCHEMA_' + name_of(a).upper()))
                i += 3
                continue
        if t.u == 'GETDATE' and nxt is not None and nxt.t == '(':
            out.append(Tok('raw', NOW))
            i = match_paren(toks, i + 1) + 1
            continue
        if t.u == 'COLLATE' and nxt is not None:
            out += [t, Tok('raw', 'NOCASE')]
            i += 2
            continue
        out.append(t)
        i += 1
    return out


def stmt_end(toks, i, n):
    """Index just past the statement that starts at toks[i] (T-SQL needs no semicolons)."""
    first = toks[i].u
    nxt = toks[i + 1].u if i + 1 < n else None
    if first == 'IF':
        j = scan(toks, i + 1, n, 'IF')
        if j >= n:
            raise SqlError(102, "Incorrect syntax near the end of the batch.", 15)
        j = stmt_end(toks, j, n)
        if j < n and toks[j].u == 'ELSE':
            j = stmt_end(toks, j + 1, n)
        return j
    if first == 'BEGIN' and nxt not in ('TRAN', 'TRANSACTION'):
        depth = 0
        for j in range(i, n):
            if toks[j].u in ('BEGIN', 'CASE'):
                depth += 1
            elif toks[j].u == 'END':
                depth -= 1
                if depth == 0:
                    return j + 1
        raise SqlError(102, "Incorrect syntax near the end of the batch.", 15)
    if first == 'CREATE' and nxt in ('VIEW', 'PROC', 'PROCEDURE', 'FUNCTION', 'TRIGGER'):
        return n
    return scan(toks, i + 1, n, first)


def scan(toks, j, n, first):
    depth = case = 0
    values = False
    while j < n:
        t = toks[j]
        if t.t == '(':
            depth += 1
        elif t.t == ')':
            depth -= 1
        elif depth == 0 and t.t == ';':
            return j
        elif depth == 0 and t.k == 'word':
            u, prev = t.u, toks[j - 1].u
            values = values or u == 'VALUES'
            if u == 'CASE':
                case += 1
            elif u == 'END' and case:
                case -= 1
            elif u in STARTERS and not (
                    (u == 'ELSE' and case) or
                    (u == 'SELECT' and (prev in ('UNION', 'ALL', 'EXCEPT', 'INTERSECT') or
                                        (first == 'INSERT' and not values))) or
                    (u == 'SET' and (first == 'UPDATE' or prev in ('DELETE', 'UPDATE'))) or
                    (u in ('DELETE', 'UPDATE') and prev == 'ON') or
                    (first == 'ALTER' and u in ('DROP', 'SET'))):
                return j
        j += 1
    return n


def conv_datetime(b):
    s = b.decode()
    for f in ('%Y-%m-%d %H:%M:%S.%f', '%Y-%m-%d %H:%M:%S', '%Y-%m-%dT%H:%M:%S', '%Y-%m-%d %H:%M',
              '%Y-%m-%d', '%Y%m%d'):
        try:
            return datetime.datetime.strptime(s, f)
        except ValueError:
            pass
    return s


for _t in ('DATETIME', 'SMALLDATETIME'):
    sqlite3.register_converter(_t, conv_datetime)
sqlite3.register_converter('BIT', lambda b: bool(int(b)) if b.strip(b'-0123456789') == b'' else b.decode())

MODEL = [("sysconstraints", "CREATE VIEW sysconstraints AS SELECT id AS constid, id, 0 AS colid, "
          "0 AS spare1, 0 AS status, 0 AS actions, 0 AS error FROM __tsql_objects WHERE type IN "
          "('PK', 'F', 'C', 'D', 'UQ')"),
         ("syssegments", "CREATE VIEW syssegments AS SELECT 0 AS segment, 'system' AS name, "
          "0 AS status UNION ALL SELECT 1, 'default', 1 UNION ALL SELECT 2, 'logsegment', 0")]


def create_database_file(path):
    """A new database holds what SQL Server 2000's model database gives it."""
    conn = sqlite3.connect(path, isolation_level=None)
    conn.execute("CREATE TABLE __tsql_objects (id INTEGER PRIMARY KEY AUTOINCREMENT, "
                 "name TEXT COLLATE NOCASE UNIQUE, type TEXT, text TEXT, crdate DATETIME, "
                 "category INTEGER DEFAULT 0)")
    for name, sql in MODEL:
        conn.execute(sql)
        conn.execute("INSERT INTO __tsql_objects (name, type, text, crdate, category) "
                     "VALUES (?, 'V', ?, %s, 2)" % NOW, (name, sql))
    conn.close()


TEMP = ["CREATE TEMP TABLE sysdatabases (name TEXT COLLATE NOCASE, dbid INTEGER, crdate DATETIME, "
        "filename TEXT)",
        "CREATE TEMP TABLE sysprocesses (spid INTEGER, dbid INTEGER, loginame TEXT COLLATE NOCASE, "
        "hostname TEXT, program_name TEXT, cmd TEXT, status TEXT)",
        "CREATE TEMP VIEW INFORMATION_SCHEMA_TABLES AS SELECT db_name() AS TABLE_CATALOG, "
        "'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'U' THEN 'BASE TABLE' "
        "ELSE 'VIEW' END AS TABLE_TYPE FROM main.__tsql_objects WHERE type IN ('U', 'V')",
        "CREATE TEMP VIEW INFORMATION_SCHEMA_ROUTINES AS SELECT db_name() AS SPECIFIC_CATALOG, "
        "'dbo' AS SPECIFIC_SCHEMA, name AS SPECIFIC_NAME, db_name() AS ROUTINE_CATALOG, "
        "'dbo' AS ROUTINE_SCHEMA, name AS ROUTINE_NAME, 'PROCEDURE' AS ROUTINE_TYPE, "
        "substr(text, 1, 4000) AS ROUTINE_DEFINITION, crdate AS CREATED "
        "FROM main.__tsql_objects WHERE type = 'P'",
        "CREATE TEMP VIEW sysobjects AS SELECT name, id, type AS xtype, type, 1 AS uid, crdate, "
        "category FROM main.__tsql_objects",
        "CREATE TEMP VIEW syscomments AS SELECT id, 1 AS colid, text FROM main.__tsql_objects "
        "WHERE text IS NOT NULL"]

ERRORS = [(r'no such table: (?:\w+\.)?(.+)', 208, "Invalid object name '%s'."),
          (r'no such column: (.+)', 207, "Invalid column name '%s'."),
          (r'(?:table|view|index) "?([^"]+?)"? already exists', 2714,
           "There is already an object named '%s' in the database."),
          (r'near "(.+)": syntax error', 102, "Incorrect syntax near '%s'."),
          (r'NOT NULL constraint failed: \w+\.(.+)', 515,
           "Cannot insert the value NULL into column '%s'; column does not allow nulls. "
           "INSERT fails."),
          (r'UNIQUE constraint failed: (.+)', 2627,
           "Violation of PRIMARY KEY or UNIQUE constraint on '%s'. Cannot insert duplicate key.")]


def sql_error(e):
    for pat, number, msg in ERRORS:
        m = re.match(pat, str(e))
        if m:
            return SqlError(number, msg % m.group(1))
    return SqlError(50000, str(e))


class Engine(object):
    """The T-SQL side of one session. `server` keeps the databases and sessions; `out` takes the
    results (out.rows(names, rows), out.done(curcmd, count), out.database(new, old))."""
    CUR = {'SELECT': 0xC1, 'INSERT': 0xC3, 'DELETE': 0xC4, 'UPDATE': 0xC5}

    def __init__(self, server, session):
        self.server, self.session = server, session
        self.conn = self.db = None

    def open(self, db):
        path = self.server.db_path(db)
        if path is None:
            return False
        self.close()
        conn = sqlite3.connect(path, isolation_level=None, detect_types=sqlite3.PARSE_DECLTYPES,
                               check_same_thread=False, timeout=15)
        conn.create_function('db_name', 0, lambda: self.db)
        conn.create_function('db_id', -1, lambda *a: self.server.db_id(a[0] if a else self.db))
        for sql in TEMP:
            conn.execute(sql)
        self.conn, self.db = conn, self.server.db_name(db)
        return True

    def close(self):
        if self.conn is not None:
            self.conn.close()
            self.conn = None

    def rollback(self):
        if self.conn is not None and self.conn.in_transaction:
            self.conn.execute('ROLLBACK')

    # ---- batches -------------------------------------------------------------------------
    def run(self, text, out, params=None):
        self.text, self.out = text, out
        self.params = dict((k.lower(), v) for k, v in (params or {}).items())
        toks = tokenize(text)
        self.block(toks, 0, len(toks))

    def block(self, toks, i, n):
        while i < n:
            if toks[i].t == ';':
                i += 1
                continue
            j = stmt_end(toks, i, n)
            self.statement(toks, i, j)
            i = j

    def statement(self, toks, i, j):
        first = toks[i].u
        nxt = toks[i + 1].u if i + 1 < j else None
        try:
            if first == 'IF':
                c = scan(toks, i + 1, j, 'IF')
                if self.condition(toks[i + 1:c]):
                    self.block(toks, c, stmt_end(toks, c, j))
                else:
                    e = stmt_end(toks, c, j)
                    if e < j and toks[e].u == 'ELSE':
                        self.block(toks, e + 1, j)
            elif first == 'BEGIN' and nxt not in ('TRAN', 'TRANSACTION'):
                self.block(toks, i + 1, j - 1)
            elif first == 'SET' or first == 'PRINT':
                self.out.done(0, None)
            elif first == 'USE':
                self.use(name_of(toks[i + 1]))
            elif first == 'KILL':
                self.server.kill(int(toks[i + 1].t), self.session)
                self.out.done(0, None)
            elif first in ('EXEC', 'EXECUTE'):
                k = i + 1
                if k + 1 < j and toks[k + 1].t == '=':
                    k += 2
                self.call(name_of(normalize(toks[k:k + 5])[0]))
            elif first == 'CREATE' and nxt == 'DATABASE':
                self.server.create_database(name_of(toks[i + 2]))
                self.out.done(0, None)
            elif first == 'DROP' and nxt == 'DATABASE':
                for part in split_commas(toks, i + 2, j):
                    self.server.drop_database(name_of(part[0]), self.session)
                self.out.done(0, None)
            elif first == 'CREATE' and nxt == 'TABLE':
                self.create_table(toks, i, j)
            elif first == 'CREATE' and nxt in ('VIEW', 'PROC', 'PROCEDURE'):
                self.create_object(toks, i, j)
            elif first == 'DROP' and nxt in ('TABLE', 'VIEW', 'PROC', 'PROCEDURE'):
                self.drop_objects(toks, i, j)
            elif first in self.CUR:
                self.query(toks, i, j)
            else:
                raise SqlError(156, "Incorrect syntax near the keyword '%s'. (The SQL Server stand-in "
                                    "does not run this statement.)" % toks[i].t, 15)
        except sqlite3.Error as e:
            raise sql_error(e)

    # ---- helpers -------------------------------------------------------------------------
    def execute(self, toks, sql):
        names = set(t.u for t in toks if t.k == 'word')
        if 'SYSDATABASES' in names or 'SYSPROCESSES' in names:
            self.server.fill_catalog(self.conn)
        binds = {}
        for t in toks:
            if t.k == 'var' and not t.t.startswith('@@'):
                if t.t[1:].lower() not in self.params:
                    raise SqlError(137, 'Must declare the scalar variable "%s".' % t.t, 15)
                binds[t.t[1:]] = self.params[t.t[1:].lower()]
        if self.server.verbose:
            print('  sqlite: %s %r' % (sql, binds), flush=True)
        return self.conn.execute(sql, binds)

    def condition(self, toks):
        toks = normalize(toks)
        return bool(self.execute(toks, 'SELECT CASE WHEN %s THEN 1 ELSE 0 END' % render(toks)).fetchone()[0])

    def use(self, db):
        old = self.db
        if not self.open(db):
            raise SqlError(911, "Database '%s' does not exist. Make sure that the name is entered "
                                "correctly." % db)
        self.out.database(self.db, old)
        self.out.done(0, None)

    def call(self, name):
        if name.lower() != 'sp_databases':
            if self.conn.execute("SELECT 1 FROM __tsql_objects WHERE type = 'P' AND name = ?",
                                 (name,)).fetchone():
                raise SqlError(50000, "The stand-in keeps procedure '%s' but does not run it." % name)
            raise SqlError(2812, "Could not find stored procedure '%s'." % name)
        rows = [(n, int(os.path.getsize(self.server.db_path(n)) // 1024), None)
                for n in self.server.databases()]
        self.out.rows(['DATABASE_NAME', 'DATABASE_SIZE', 'REMARKS'], rows)
        self.out.done(0xC1, len(rows))

    def object_name(self, toks, k):
        """Reads a one- to three-part object name at toks[k]; returns (name, next index)."""
        parts = [name_of(toks[k])]
        k += 1
        while k < len(toks) and toks[k].t == '.':
            k += 1
            if toks[k].t == '.':
                continue
            parts.append(name_of(toks[k]))
            k += 1
        return parts[-1], k

    def record(self, name, typ, i, j, toks):
        self.conn.execute("INSERT INTO __tsql_objects (name, type, text, crdate) VALUES (?, ?, ?, %s)"
                          % NOW, (name, typ, self.text[toks[i].s:toks[j - 1].e]))

    def exists(self, name):
        return self.conn.execute("SELECT type FROM __tsql_objects WHERE name = ?", (name,)).fetchone()

    # ---- DDL -----------------------------------------------------------------------------
    def create_table(self, toks, i, j):
        name, k = self.object_name(toks, i + 2)
        if self.exists(name):
            raise SqlError(2714, "There is already an object named '%s' in the database." % name)
        close = match_paren(toks, k)
        elems = split_commas(toks, k + 1, close)
        ident = None
        for e in elems:
            if e[0].u not in ('CONSTRAINT', 'PRIMARY', 'UNIQUE', 'FOREIGN', 'CHECK') and \
                    any(t.u == 'IDENTITY' for t in e):
                ident = name_of(e[0]).lower()
        cols = []
        for e in elems:
            e = [t for t in e if t.u not in ('CLUSTERED', 'NONCLUSTERED', 'ROWGUIDCOL')]
            if e[0].u in ('CONSTRAINT', 'PRIMARY', 'UNIQUE', 'FOREIGN', 'CHECK'):
                cols.append(self.table_constraint(e, ident))
            else:
                cols.append(self.column(e, ident))
        sql = 'CREATE TABLE %s (%s)' % (quote(name), ', '.join(c for c in cols if c))
        self.execute([], sql)
        self.record(name, 'U', i, j, toks)
        self.out.done(0, None)

    def column(self, e, ident):
        col, typ, k = name_of(e[0]), name_of(e[1]).upper(), 2
        type_toks = [Tok('raw', quote(typ) if ' ' in typ else typ)]
        if k < len(e) and e[k].t == '(':
            c = match_paren(e, k)
            type_toks += e[k:c + 1]
            k = c + 1
        rest, identity = [], any(t.u == 'IDENTITY' for t in e)
        while k < len(e):
            t = e[k]
            if t.u == 'IDENTITY':
                k = match_paren(e, k + 1) + 1 if k + 1 < len(e) and e[k + 1].t == '(' else k + 1
                continue
            if t.u == 'NOT' and k + 1 < len(e) and e[k + 1].u == 'FOR':
                k += 3
                continue
            if identity and t.u == 'PRIMARY':      # the identity column becomes SQLite's rowid
                if len(rest) > 1 and rest[-2].u == 'CONSTRAINT':
                    del rest[-2:]
                k += 2
                continue
            if ident and t.u == 'PRIMARY':         # another key beside the rowid: keep it unique
                rest.append(Tok('raw', 'UNIQUE'))
                k += 2
                continue
            rest.append(t)
            k += 1
        rest = normalize(rest)
        if identity:
            return '%s INTEGER PRIMARY KEY AUTOINCREMENT %s' % (quote(col), render(rest))
        if typ in CHAR_TYPES and not any(t.u == 'COLLATE' for t in rest):
            rest = [Tok('raw', 'COLLATE NOCASE')] + rest
        return '%s %s %s' % (quote(col), render(type_toks), render(rest))

    def table_constraint(self, e, ident):
        out, k = [], 0
        while k < len(e):
            t = e[k]
            if t.u == 'ON' and k + 1 < len(e) and e[k + 1].u not in ('DELETE', 'UPDATE'):
                k += 2
                continue
            if t.u == 'WITH':
                k += 4 if k + 2 < len(e) and e[k + 2].t == '=' else 2
                continue
            if t.u == 'NOT' and k + 1 < len(e) and e[k + 1].u == 'FOR':
                k += 3
                continue
            out.append(t)
            k += 1
        if ident and any(t.u == 'PRIMARY' for t in out):
            p = [x for x, t in enumerate(out) if t.t == '('][0]
            keys = [name_of(c[0]).lower() for c in split_commas(out, p + 1, match_paren(out, p))]
            if keys == [ident]:
                return ''
            x = [x for x, t in enumerate(out) if t.u == 'PRIMARY'][0]
            out[x:x + 2] = [Tok('raw', 'UNIQUE')]
        return render(normalize(out))

    def create_object(self, toks, i, j):
        typ = 'V' if toks[i + 1].u == 'VIEW' else 'P'
        name, k = self.object_name(toks, i + 2)
        if self.exists(name):
            raise SqlError(2714, "There is already an object named '%s' in the database." % name)
        if typ == 'V':
            cols = ''
            if toks[k].t == '(':
                c = match_paren(toks, k)
                cols = render(toks[k:c + 1])
                k = c + 1
            while toks[k].u != 'AS':
                k += 1
            self.execute([], 'CREATE VIEW %s %s AS %s' % (quote(name), cols,
                                                           self.select_sql(toks[k + 1:j])))
        self.record(name, typ, i, j, toks)
        self.out.done(0, None)

    def drop_objects(self, toks, i, j):
        kind = {'TABLE': 'U', 'VIEW': 'V'}.get(toks[i + 1].u, 'P')
        for part in split_commas(toks, i + 2, j):
            name, _ = self.object_name(part, 0)
            row = self.exists(name)
            if not row or row[0] != kind:
                raise SqlError(3701, "Cannot drop the %s '%s', because it does not exist or you do "
                                     "not have permission." % (toks[i + 1].t.lower(), name), 11)
            if kind != 'P':
                self.execute([], 'DROP %s %s' % ('TABLE' if kind == 'U' else 'VIEW', quote(name)))
            self.conn.execute('DELETE FROM __tsql_objects WHERE name = ?', (name,))
        self.out.done(0, None)

    # ---- DML -----------------------------------------------------------------------------
    def select_sql(self, toks):
        toks = normalize(toks)
        k = 1 if toks and toks[0].u == 'SELECT' else None
        if k is not None and k < len(toks) and toks[k].u in ('DISTINCT', 'ALL'):
            k += 1
        if k is not None and k < len(toks) and toks[k].u == 'TOP':
            e = match_paren(toks, k + 1) + 1 if toks[k + 1].t == '(' else k + 2
            limit = render(toks[k + 1:e])
            if e < len(toks) and toks[e].u == 'PERCENT':
                e += 1
            return render(toks[:k] + toks[e:]) + ' LIMIT ' + limit
        return render(toks)

    def query(self, toks, i, j):
        first = toks[i].u
        part = toks[i:j]
        if first == 'INSERT' and part[1].u != 'INTO':
            part = part[:1] + [Tok('raw', 'INTO')] + part[1:]
        if first == 'DELETE' and part[1].u != 'FROM':
            part = part[:1] + [Tok('raw', 'FROM')] + part[1:]
        cur = self.execute(part, self.select_sql(part))
        if cur.description:
            rows = cur.fetchall()
            self.out.rows([d[0] for d in cur.description], rows)
            self.out.done(0xC1, len(rows))
        else:
            self.out.done(self.CUR[first], cur.rowcount)
