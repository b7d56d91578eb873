/*
 * Each request's T-SQL is rewritten with regular expressions and run by SQLite, whereas SQL Server
 * parses T-SQL itself. Execute handles only the database, backup, restore, attach, detach and
 * cursor statements it matches. Everything else goes to SQLite as translated, so T-SQL that SQLite
 * lacks fails with a SQLite error.
 */
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

// One result: a row set (Cols set) or a statement's DONE (Count -1 when no count).
class Res
{
    public List<Col> Cols;
    public List<object[]> Rows;
    public long Count = -1;
    public ushort Cmd;
}

// Kind: i int, l bigint, b bit, f float, d datetime, s nvarchar, x varbinary(max).
class Col
{
    public string Name;
    public char Kind;
    public bool Plp;
}

class Cursor
{
    public string Cols, Table, Rest;
    public Dictionary<string, object> Args;
    public List<long> Ids;
    public int Pos;
}

// A connection's state: its database, its SQLite connection while a transaction is open, its cursors.
class Session
{
    public string Db = "master";
    public bool InTx;
    SqliteConnection conn;
    readonly Dictionary<string, Cursor> cursors = new(StringComparer.OrdinalIgnoreCase);
    const RegexOptions RO = RegexOptions.IgnoreCase | RegexOptions.Singleline;
    const string Tok = @"'(?:[^']|'')*'|\[[^\]]*\]|[^\s,=;]+";

    public SqliteConnection C()
    {
        if (conn != null) return conn;
        var db = Catalog.Find(Db) ?? throw new SqlErr(911, "Database '" + Db + "' does not exist. Make sure that the name is entered correctly.");
        conn = Catalog.Open(db.File);
        // SQL Server resolves master.dbo.sysdatabases from any database. Here Translate drops the
        // dbo. part, and the master file is attached under the schema name master, so
        // master.sysdatabases resolves inside SQLite.
        if (!string.Equals(db.Name, "master", StringComparison.OrdinalIgnoreCase))
            Catalog.Exec(conn, "ATTACH DATABASE @0 AS master", Catalog.MasterFile);
        return conn;
    }

    // The SQLite connection lives for one request, or for the whole transaction.
    public void Release()
    {
        if (InTx || conn == null) return;
        conn.Dispose();
        conn = null;
    }

    public void Reset()
    {
        cursors.Clear();
        if (InTx) Tran("ROLLBACK");
    }

    public void Tran(string sql)
    {
        if (sql == "BEGIN") { Catalog.Exec(C(), sql); InTx = true; return; }
        InTx = false;
        try { if (conn != null) Catalog.Exec(conn, sql); }
        finally { Release(); }
    }

    // T-SQL to SQLite, outside string literals and comments: N'..' loses its N, dbo. goes,
    // (max) becomes (-1), comments go, and DELETE T gets FROM.
    static string Translate(string sql)
    {
        var sb = new StringBuilder();
        foreach (Match m in Regex.Matches(sql, @"'(?:[^']|'')*'|--[^\n]*|/\*.*?\*/|[^'/-]+|.", RegexOptions.Singleline))
        {
            var t = m.Value;
            if (t.StartsWith("--") || t.StartsWith("/*")) t = " ";
            else if (t[0] != '\'')
            {
                if (m.Index + t.Length < sql.Length && sql[m.Index + t.Length] == '\'') t = Regex.Replace(t, @"(?<![\w@#$])[Nn]$", "");
                t = Regex.Replace(t, @"(?<![\w@#$])(dbo|\[dbo\])\.", "", RegexOptions.IgnoreCase);
                t = Regex.Replace(t, @"\(\s*max\s*\)", "(-1)", RegexOptions.IgnoreCase);
            }
            sb.Append(t);
        }
        sql = Regex.Replace(sb.ToString(), @"(^|;)(\s*)DELETE\s+(?!FROM\b)", "$1$2DELETE FROM ", RegexOptions.IgnoreCase);
        return sql.Trim().TrimEnd(';').Trim();
    }

    static string Arg(string tok, Dictionary<string, object> p)
    {
        if (tok.StartsWith("@"))
            return p.TryGetValue(tok, out var v) ? Convert.ToString(v, CultureInfo.InvariantCulture)
                : throw new SqlErr(137, "Must declare the scalar variable \"" + tok + "\".");
        if (tok.StartsWith("'")) return tok[1..^1].Replace("''", "'");
        if (tok.StartsWith("[")) return tok[1..^1];
        return tok;
    }

    static List<Res> Done(long count = -1) => new() { new Res { Count = count } };

    public List<Res> Execute(string text, Dictionary<string, object> p)
    {
        var sql = Translate(text);
        Match m;
        bool Is(string re) => (m = Regex.Match(sql, re, RO)).Success;
        string A(int g) => Arg(m.Groups[g].Value, p);

        if (Is(@"^CREATE\s+DATABASE\s+(" + Tok + ")$")) { CreateDb(A(1)); return Done(); }
        if (Is(@"^DROP\s+DATABASE\s+(" + Tok + ")$")) { DropDb(A(1)); return Done(); }
        // A backup here is a plain copy of the database's SQLite file, not SQL Server's backup
        // format. RESTORE below accepts any existing file and either copies it over the database
        // or registers it as a new one.
        if (Is(@"^BACKUP\s+DATABASE\s+(" + Tok + @")\s+TO\s+DISK\s*=\s*(" + Tok + ")"))
        {
            var db = Find(A(1));
            var dst = Catalog.MapPath(A(2));
            Directory.CreateDirectory(Path.GetDirectoryName(dst));
            File.Copy(db.File, dst, true);
            return Done();
        }
        if (Is(@"^RESTORE\s+DATABASE\s+(" + Tok + @")\s+FROM\s+DISK\s*=\s*(" + Tok + ")"))
        {
            string name = A(1), src = Catalog.MapPath(A(2));
            if (!File.Exists(src))
                throw new SqlErr(3201, "Cannot open backup device '" + A(2) + "'. Operating system error 2(The system cannot find the file specified.).");
            var db = Catalog.Find(name);
            var dst = db?.File ?? Path.Combine(Program.Data, name + ".mdf");
            File.Copy(src, dst, true);
            if (db == null) Catalog.Add(name, dst);
            return Done();
        }
        if (Is(@"^EXEC(?:UTE)?\s+(?:\w+\.)*(\w+)\s*(.*)$")) return Exec(m.Groups[1].Value, m.Groups[2].Value, p);
        if (Is(@"^DECLARE\s+(\w+)\s+(?:\w+\s+)*?CURSOR\s+(?:\w+\s+)*?FOR\s+(.*)$")) { Declare(m.Groups[1].Value, m.Groups[2].Value, p); return Done(); }
        if (Is(@"^OPEN\s+(\w+)$")) { Open(Cur(m.Groups[1].Value)); return Done(); }
        if (Is(@"^CLOSE\s+(\w+)$")) { var c = Cur(m.Groups[1].Value); c.Ids = null; c.Pos = 0; return Done(); }
        if (Is(@"^DEALLOCATE\s+(\w+)$")) { Cur(m.Groups[1].Value); cursors.Remove(m.Groups[1].Value); return Done(); }
        if (Is(@"^FETCH\s+(NEXT|PRIOR|FIRST|LAST|ABSOLUTE\s+([-+]?\d+)|RELATIVE\s+([-+]?\d+))\s+FROM\s+(\w+)$"))
            return Fetch(Cur(m.Groups[4].Value), m.Groups[1].Value.Split(' ')[0].ToUpperInvariant(),
                m.Groups[2].Success ? int.Parse(m.Groups[2].Value) : m.Groups[3].Success ? int.Parse(m.Groups[3].Value) : 0);
        if (Is(@"^(.*)\s+WHERE\s+CURRENT\s+OF\s+(\w+)$"))
        {
            var c = Cur(m.Groups[2].Value);
            if (c.Ids == null || c.Pos < 1 || c.Pos > c.Ids.Count)
                throw new SqlErr(16930, "The requested row is not in the fetch buffer.");
            var q = new Dictionary<string, object>(p) { ["@__rid"] = c.Ids[c.Pos - 1] };
            return Run(m.Groups[1].Value + " WHERE rowid = @__rid", q);
        }
        return Run(sql, p);
    }

    (string Name, string File) Find(string name) =>
        Catalog.Find(name) ?? throw new SqlErr(911, "Database '" + name + "' does not exist. Make sure that the name is entered correctly.");

    void CreateDb(string name)
    {
        if (Catalog.Find(name) != null) throw new SqlErr(1801, "Database '" + name + "' already exists. Choose a different database name.");
        var file = Path.Combine(Program.Data, name + ".mdf");
        File.Delete(file);
        Catalog.Open(file, true).Dispose();
        Catalog.Add(name, file);
    }

    void DropDb(string name)
    {
        var db = Catalog.Find(name) ?? throw new SqlErr(3701, "Cannot drop the database '" + name + "', because it does not exist or you do not have permission.");
        Catalog.Remove(db.Name);
        foreach (var f in new[] { db.File, db.File + "-journal" })
            if (File.Exists(f)) File.Delete(f);
    }

    List<Res> Exec(string proc, string args, Dictionary<string, object> p)
    {
        var pos = new List<string>();
        var named = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        foreach (Match a in Regex.Matches(args, @"\s*(?:(@\w+)\s*=\s*)?(" + Tok + @")\s*,?", RO))
            if (a.Groups[1].Success) named[a.Groups[1].Value] = Arg(a.Groups[2].Value, p);
            else pos.Add(Arg(a.Groups[2].Value, p));
        string Get(string n, int i) => named.TryGetValue(n, out var v) ? v : i < pos.Count ? pos[i] : null;
        var name = Get("@dbname", 0);
        switch (proc.ToLowerInvariant())
        {
            case "sp_detach_db":
                var db = Catalog.Find(name) ?? throw new SqlErr(15010, "The database '" + name + "' does not exist. Supply a valid database name. To see available databases, use sys.databases.");
                Catalog.Remove(db.Name);
                return Done();
            case "sp_attach_db":
            case "sp_attach_single_file_db":
                // Only the first file is used here, while SQL Server's sp_attach_db takes several
                // file arguments (@filename1 onward).
                var given = proc.ToLowerInvariant() == "sp_attach_db" ? Get("@filename1", 1) : Get("@physname", 1);
                var file = Catalog.MapPath(given ?? "");
                if (!File.Exists(file))
                    throw new SqlErr(5120, "Unable to open the physical file \"" + given + "\". Operating system error 2: \"2(The system cannot find the file specified.)\".");
                if (Catalog.Find(name) != null) throw new SqlErr(1801, "Database '" + name + "' already exists. Choose a different database name.");
                Catalog.Add(name, file);
                return Done();
        }
        // Any other stored procedure gives error 2812 here, where SQL Server would run it.
        throw new SqlErr(2812, "Could not find stored procedure '" + proc + "'.");
    }

    Cursor Cur(string name) =>
        cursors.TryGetValue(name, out var c) ? c : throw new SqlErr(16916, "A cursor with the name '" + name + "' does not exist.");

    void Declare(string name, string select, Dictionary<string, object> p)
    {
        if (cursors.ContainsKey(name)) throw new SqlErr(16915, "A cursor with the name '" + name + "' already exists.");
        var m = Regex.Match(select, @"^\s*SELECT\s+(.*?)\s+FROM\s+(\S+)(.*)$", RO);
        // SQL Server accepts any SELECT for a cursor. Here it must be SELECT ... FROM one table,
        // because rows are tracked by that table's rowid.
        if (!m.Success) throw new SqlErr(16954, "The cursor's statement must be a SELECT from one table.");
        cursors[name] = new Cursor { Cols = m.Groups[1].Value, Table = m.Groups[2].Value, Rest = m.Groups[3].Value, Args = new(p) };
    }

    // The cursor's rows are keyed by rowid at OPEN; each fetch rereads its row.
    void Open(Cursor c)
    {
        using var cmd = Command("SELECT " + c.Table + ".rowid FROM " + c.Table + c.Rest, c.Args);
        using var r = cmd.ExecuteReader();
        c.Ids = new List<long>();
        while (r.Read()) c.Ids.Add(r.GetInt64(0));
        c.Pos = 0;
    }

    // Positions: 0 before the first row, 1..n on a row, n+1 after the last.
    List<Res> Fetch(Cursor c, string how, int k)
    {
        if (c.Ids == null) throw new SqlErr(16917, "Cursor is not open.");
        int n = c.Ids.Count, p = how switch
        {
            "NEXT" => c.Pos + 1,
            "PRIOR" => c.Pos - 1,
            "FIRST" => 1,
            "LAST" => n,
            "ABSOLUTE" => k >= 0 ? k : n + 1 + k,
            _ => c.Pos == 0 && k <= 0 ? 0 : c.Pos + k
        };
        c.Pos = Math.Clamp(p, 0, n + 1);
        object rid = c.Pos >= 1 && c.Pos <= n ? c.Ids[c.Pos - 1] : DBNull.Value;
        var q = new Dictionary<string, object>(c.Args) { ["@__rid"] = rid };
        return Run("SELECT " + c.Cols + " FROM " + c.Table + " WHERE " + c.Table + ".rowid = @__rid", q);
    }

    SqliteCommand Command(string sql, Dictionary<string, object> p)
    {
        var cmd = C().CreateCommand();
        cmd.CommandText = sql;
        foreach (var kv in p) cmd.Parameters.AddWithValue(kv.Key, ToSqlite(kv.Value));
        return cmd;
    }

    static object ToSqlite(object v) => v switch
    {
        null => DBNull.Value,
        bool b => b ? 1L : 0L,
        DateTime d => d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture),
        float f => (double)f,
        _ => v
    };

    List<Res> Run(string sql, Dictionary<string, object> p)
    {
        var list = new List<Res>();
        using var cmd = Command(sql, p);
        using var r = cmd.ExecuteReader();
        do
        {
            if (r.FieldCount == 0) continue;
            var rows = new List<object[]>();
            var decl = new string[r.FieldCount];
            while (r.Read())
            {
                var row = new object[r.FieldCount];
                r.GetValues(row);
                rows.Add(row);
            }
            for (int i = 0; i < decl.Length; i++)
                try { decl[i] = r.GetDataTypeName(i); } catch { }
            list.Add(Shape(r, decl, rows));
        } while (r.NextResult());
        // Row counts are sent only for statements that begin with INSERT, DELETE or UPDATE. A WITH
        // ... UPDATE, for example, reports none, where SQL Server would count its rows.
        var kw = Regex.Match(sql, @"^\s*(\w+)").Groups[1].Value.ToUpperInvariant();
        ushort code = kw switch { "INSERT" => 0xC3, "DELETE" => 0xC4, "UPDATE" => 0xC5, _ => 0 };
        if (code != 0) list.Add(new Res { Count = r.RecordsAffected, Cmd = code });
        if (list.Count == 0) list.Add(new Res());
        return list;
    }

    // Column types from the declared types, falling back to the values.
    static Res Shape(SqliteDataReader r, string[] decl, List<object[]> rows)
    {
        var cols = new List<Col>();
        for (int i = 0; i < decl.Length; i++)
        {
            var d = (decl[i] ?? "").ToLowerInvariant();
            if (d is "integer" or "real" or "text" or "blob") d = "";
            // Columns are reported only as these seven kinds. Decimal, numeric and money columns
            // come back as float, and date or time types as datetime, where SQL Server keeps each
            // declared type.
            char k = d.Contains("bigint") ? 'l' : d == "bit" ? 'b' : d.Contains("int") ? 'i'
                : Regex.IsMatch(d, "float|real|doub|dec|num|money") ? 'f' : Regex.IsMatch(d, "date|time") ? 'd'
                : Regex.IsMatch(d, "image|binary|blob") ? 'x' : Regex.IsMatch(d, "char|text|clob") ? 's' : '?';
            var vals = rows.Select(x => x[i]).Where(v => v is not DBNull).ToList();
            bool ok = k switch
            {
                'i' => vals.All(v => v is long l && l >= int.MinValue && l <= int.MaxValue),
                'l' or 'b' => vals.All(v => v is long),
                'f' => vals.All(v => v is long or double),
                'd' => vals.All(v => v is string s && DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out _)),
                'x' => vals.All(v => v is byte[]),
                's' => true,
                _ => false
            };
            if (!ok)
                k = vals.Count == 0 ? 'i' : vals.All(v => v is long l && l >= int.MinValue && l <= int.MaxValue) ? 'i'
                    : vals.All(v => v is long) ? 'l' : vals.All(v => v is long or double) ? 'f'
                    : vals.All(v => v is byte[]) ? 'x' : 's';
            foreach (var row in rows)
                row[i] = row[i] is DBNull ? null : k switch
                {
                    'i' => (object)Convert.ToInt32(row[i]),
                    'l' => Convert.ToInt64(row[i]),
                    'b' => Convert.ToInt64(row[i]) != 0,
                    'f' => Convert.ToDouble(row[i], CultureInfo.InvariantCulture),
                    'd' => DateTime.Parse((string)row[i], CultureInfo.InvariantCulture),
                    'x' => row[i],
                    _ => row[i] is byte[] b ? Encoding.UTF8.GetString(b) : Convert.ToString(row[i], CultureInfo.InvariantCulture)
                };
            cols.Add(new Col
            {
                Name = r.GetName(i),
                Kind = k,
                Plp = k == 'x' || k == 's' && rows.Any(x => x[i] is string s && s.Length > 4000)
            });
        }
        return new Res { Cols = cols, Rows = rows, Count = rows.Count, Cmd = 0xC1 };
    }
}
