// Stands in for Microsoft SQL Server, for the project's programs and tests: a TDS server on
// 127.0.0.1 (port 1433) that keeps each database in one SQLite file and runs the statements there.
// master.mdf in the data folder holds sysdatabases (name, dbid, filename, crdate).
//   dotnet SqlServer.dll --data DIR [--port N]      serve
//   dotnet SqlServer.dll --data DIR --run DB FILE   run FILE's batches (split on GO lines) in DB
//   dotnet SqlServer.dll --data DIR --exists DB     exit code 0 when DB is registered
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

class SqlErr : Exception
{
    public int Number;
    public SqlErr(int number, string msg) : base(msg) { Number = number; }
}

static class Program
{
    public static string Data = "data";

    static int Main(string[] args)
    {
        int port = 1433;
        string run = null, file = null, exists = null;
        for (int i = 0; i < args.Length; i++)
            switch (args[i])
            {
                case "--data": Data = args[++i]; break;
                case "--port": port = int.Parse(args[++i]); break;
                case "--run": run = args[++i]; file = args[++i]; break;
                case "--exists": exists = args[++i]; break;
            }
        Data = Path.GetFullPath(Data);
        Directory.CreateDirectory(Data);
        Catalog.Init();
        if (exists != null) return Catalog.Find(exists) != null ? 0 : 1;
        if (run != null) return RunFile(run, file);
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine("listening on 127.0.0.1:" + port);
        while (true)
        {
            var client = listener.AcceptTcpClient();
            new Thread(() => new Tds(client).Run()) { IsBackground = true }.Start();
        }
    }

    // Like sqlcmd -d DB -i FILE: batches end at lines holding only GO.
    static int RunFile(string db, string file)
    {
        var s = new Session();
        var found = Catalog.Find(db);
        if (found == null) { Console.Error.WriteLine("Cannot open database \"" + db + "\"."); return 1; }
        s.Db = found.Value.Name;
        int rc = 0;
        foreach (var batch in Regex.Split(File.ReadAllText(file), @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
        {
            if (batch.Trim().Length == 0) continue;
            try
            {
                foreach (var r in s.Execute(batch, new Dictionary<string, object>()))
                    if (r.Count >= 0) Console.WriteLine("(" + r.Count + " rows affected)");
            }
            catch (Exception e) { Console.Error.WriteLine(e.Message); rc = 1; }
            finally { s.Release(); }
        }
        return rc;
    }
}

// The list of databases, kept in master's sysdatabases.
static class Catalog
{
    public static string MasterFile => Path.Combine(Program.Data, "master.mdf");

    public static SqliteConnection Open(string file, bool create = false)
    {
        var c = new SqliteConnection(new SqliteConnectionStringBuilder
        {
            DataSource = file,
            Pooling = false,
            Mode = create ? SqliteOpenMode.ReadWriteCreate : SqliteOpenMode.ReadWrite
        }.ToString());
        c.Open();
        return c;
    }

    public static int Exec(SqliteConnection c, string sql, params object[] args)
    {
        using var cmd = c.CreateCommand();
        cmd.CommandText = sql;
        for (int i = 0; i < args.Length; i++) cmd.Parameters.AddWithValue("@" + i, args[i] ?? DBNull.Value);
        return cmd.ExecuteNonQuery();
    }

    public static void Init()
    {
        using var c = Open(MasterFile, true);
        Exec(c, "CREATE TABLE IF NOT EXISTS sysdatabases (name varchar(128) COLLATE NOCASE PRIMARY KEY, dbid int, filename varchar(260), crdate datetime)");
        Exec(c, "INSERT OR IGNORE INTO sysdatabases VALUES ('master', 1, @0, datetime('now','localtime'))", MasterFile);
    }

    public static (string Name, string File)? Find(string name)
    {
        using var c = Open(MasterFile);
        using var cmd = c.CreateCommand();
        cmd.CommandText = "SELECT name, filename FROM sysdatabases WHERE name = @n";
        cmd.Parameters.AddWithValue("@n", name);
        using var r = cmd.ExecuteReader();
        return r.Read() ? (r.GetString(0), r.GetString(1)) : null;
    }

    public static void Add(string name, string file)
    {
        using var c = Open(MasterFile);
        Exec(c, "INSERT INTO sysdatabases SELECT @0, coalesce(max(dbid), 4) + 1, @1, datetime('now','localtime') FROM sysdatabases", name, file);
    }

    public static void Remove(string name)
    {
        using var c = Open(MasterFile);
        Exec(c, "DELETE FROM sysdatabases WHERE name = @0", name);
    }

    // A Windows path from the caller as a path here: '\' becomes '/', and a drive letter path
    // C:\x\y goes under <data>/C/x/y. A part that is not there is matched without regard to case.
    public static string MapPath(string p)
    {
        p = p.Trim().Replace('\\', '/');
        var m = Regex.Match(p, "^([A-Za-z]):/*(.*)$");
        if (m.Success) p = Path.Combine(Program.Data, m.Groups[1].Value.ToUpperInvariant(), m.Groups[2].Value);
        else if (!p.StartsWith("/")) p = Path.Combine(Program.Data, p);
        string cur = "/";
        foreach (var part in p.Split('/', StringSplitOptions.RemoveEmptyEntries))
        {
            var next = Path.Combine(cur, part);
            if (!Path.Exists(next) && Directory.Exists(cur))
                next = Directory.GetFileSystemEntries(cur).FirstOrDefault(e => string.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase)) ?? next;
            cur = next;
        }
        return cur;
    }
}
