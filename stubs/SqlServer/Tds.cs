/*
 * Handles only enough of TDS for batches, sp_executesql calls, transaction requests and attention,
 * one request at a time per connection. Other message types are read and given no reply.
 */
using System.Buffers.Binary;
using System.Net.Sockets;
using System.Text;
using Microsoft.Data.Sqlite;

// Little-endian token writer.
class W : MemoryStream
{
    public W B(int v) { WriteByte((byte)v); return this; }
    public W U16(int v) { Write(BitConverter.GetBytes((ushort)v)); return this; }
    public W I32(int v) { Write(BitConverter.GetBytes(v)); return this; }
    public W I64(long v) { Write(BitConverter.GetBytes(v)); return this; }
    public W Bytes(byte[] b) { Write(b); return this; }
    public W BVar(string s) { B(s.Length); return Bytes(Encoding.Unicode.GetBytes(s)); }
    public W UsVar(string s) { U16(s.Length); return Bytes(Encoding.Unicode.GetBytes(s)); }
    // A token with a 2-byte length before its body.
    public W Token(int type, Action<W> body) { var b = new W(); body(b); B(type).U16((int)b.Length); return Bytes(b.ToArray()); }
}

// One client connection: TDS messages in, tokens out.
class Tds
{
    readonly TcpClient client;
    readonly NetworkStream net;
    readonly Session s = new();
    int packetSize = 4096;
    long txId;
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

    public Tds(TcpClient c) { client = c; net = c.GetStream(); }

    public void Run()
    {
        try
        {
            while (Read(out var type, out var status, out var data))
            {
                if ((status & 0x18) != 0) s.Reset();
                switch (type)
                {
                    case 18: PreLogin(); break;
                    case 16: if (!Login(data)) return; break;
                    case 1: Respond(() => s.Execute(Encoding.Unicode.GetString(data, Headers(data), data.Length - Headers(data)), new())); break;
                    case 3: Rpc(data); break;
                    case 14: Tm(data); break;
                    // Each request runs to completion before the next message is read, so an
                    // attention only gets its acknowledgement here. Nothing is cancelled, unlike
                    // in SQL Server.
                    case 6: var a = new W(); Done(a, 0x20, 0, 0); Send(a); break;
                }
            }
        }
        catch (IOException) { }
        catch (SocketException) { }
        finally
        {
            s.InTx = false;
            s.Release();
            client.Close();
        }
    }

    bool Read(out byte type, out byte status, out byte[] data)
    {
        var ms = new MemoryStream();
        var h = new byte[8];
        type = status = 0;
        data = null;
        bool first = true;
        while (true)
        {
            if (!Fill(h)) return false;
            if (first) { type = h[0]; status = h[1]; first = false; }
            var body = new byte[BinaryPrimitives.ReadUInt16BigEndian(h.AsSpan(2)) - 8];
            if (!Fill(body)) return false;
            ms.Write(body);
            if ((h[1] & 1) != 0) break;
        }
        data = ms.ToArray();
        return true;
    }

    bool Fill(byte[] b)
    {
        for (int n = 0, k; n < b.Length; n += k)
            if ((k = net.Read(b, n, b.Length - n)) == 0) return false;
        return true;
    }

    void Send(W w, byte type = 4)
    {
        var data = w.ToArray();
        int max = packetSize - 8, id = 1, off = 0;
        do
        {
            int n = Math.Min(max, data.Length - off);
            var p = new byte[n + 8];
            p[0] = type;
            p[1] = (byte)(off + n >= data.Length ? 1 : 0);
            BinaryPrimitives.WriteUInt16BigEndian(p.AsSpan(2), (ushort)(n + 8));
            p[6] = (byte)id++;
            Array.Copy(data, off, p, 8, n);
            net.Write(p);
            off += n;
        } while (off < data.Length);
    }

    // Encryption is not supported (ENCRYPT_NOT_SUP).
    void PreLogin()
    {
        byte[][] opts = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
        var w = new W();
        int off = opts.Length * 5 + 1;
        for (int i = 0; i < opts.Length; i++)
        {
            w.B(i).B(off >> 8).B(off).B(0).B(opts[i].Length);
            off += opts[i].Length;
        }
        w.B(0xFF);
        foreach (var o in opts) w.Bytes(o);
        Send(w);
    }

    static string Str(byte[] d, int at) =>
        Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, at), BitConverter.ToUInt16(d, at + 2) * 2);

    // The SSPI token is taken as it comes: it stands in for the Windows sign-in.
    bool Login(byte[] d)
    {
        packetSize = Math.Clamp(BitConverter.ToInt32(d, 8), 512, 32767);
        // Only the packet size and the database name are read from the login. Any user name and
        // password are accepted, where SQL Server would check them.
        var want = Str(d, 68);
        if (want == "") want = "master";
        var db = Catalog.Find(want);
        var w = new W();
        if (db == null)
        {
            Error(w, 4060, "Cannot open database \"" + want + "\" requested by the login. The login failed.", 11);
            Done(w, 2, 0, 0);
            Send(w);
            return false;
        }
        s.Db = db.Value.Name;
        Env(w, 1, s.Db, "master");
        Env(w, 2, "us_english", "");
        w.Token(0xE3, b => b.B(7).B(5).Bytes(Collation).B(0));
        Env(w, 4, packetSize.ToString(), packetSize.ToString());
        w.Token(0xAD, b => b.B(1).B(0x74).B(0).B(0).B(4).BVar("Microsoft SQL Server").B(15).B(0).B(0x07).B(0xD0));
        Done(w, 0, 0, 0);
        Send(w);
        return true;
    }

    static void Env(W w, int type, string nv, string ov) => w.Token(0xE3, b => b.B(type).BVar(nv).BVar(ov));

    static void Done(W w, int status, int cmd, long count) => w.B(0xFD).U16(status).U16(cmd).I64(count);

    static void Error(W w, int number, string msg, int cls = 16) =>
        w.Token(0xAA, b => b.I32(number).B(1).B(cls).UsVar(msg).BVar("localhost").BVar("").I32(1));

    static int Headers(byte[] d) => d.Length >= 4 ? BitConverter.ToInt32(d, 0) : 0;

    void Respond(Func<List<Res>> run)
    {
        var w = new W();
        try
        {
            var list = run();
            for (int i = 0; i < list.Count; i++) Result(w, list[i], i < list.Count - 1);
        }
        catch (Exception e)
        {
            // SQLite errors are reported as number 50000 with SQLite's own message, not with the
            // error numbers SQL Server would give.
            var msg = e is SqliteException se ? System.Text.RegularExpressions.Regex.Replace(se.Message, @"^SQLite Error \d+: '(.*)'\.$", "$1", System.Text.RegularExpressions.RegexOptions.Singleline) : e.Message;
            Error(w, e is SqlErr q ? q.Number : 50000, msg);
            Done(w, 2, 0, 0);
        }
        finally { s.Release(); }
        Send(w);
    }

    static void Result(W w, Res r, bool more)
    {
        int m = more ? 1 : 0;
        if (r.Cols == null) { Done(w, (r.Count >= 0 ? 0x10 : 0) | m, r.Cmd, Math.Max(r.Count, 0)); return; }
        w.B(0x81).U16(r.Cols.Count);
        foreach (var c in r.Cols)
        {
            w.I32(0).U16(1);
            switch (c.Kind)
            {
                case 'i': w.B(0x26).B(4); break;
                case 'l': w.B(0x26).B(8); break;
                case 'b': w.B(0x68).B(1); break;
                case 'f': w.B(0x6D).B(8); break;
                case 'd': w.B(0x6F).B(8); break;
                case 'x': w.B(0xA5).U16(0xFFFF); break;
                default: w.B(0xE7).U16(c.Plp ? 0xFFFF : 8000).Bytes(Collation); break;
            }
            w.BVar(c.Name);
        }
        foreach (var row in r.Rows)
        {
            w.B(0xD1);
            for (int i = 0; i < row.Length; i++)
            {
                var v = row[i];
                var c = r.Cols[i];
                if (c.Plp)
                {
                    if (v == null) { w.I64(-1); continue; }
                    var b = v as byte[] ?? Encoding.Unicode.GetBytes((string)v);
                    w.I64(b.Length);
                    if (b.Length > 0) w.I32(b.Length).Bytes(b);
                    w.I32(0);
                    continue;
                }
                if (v == null) { if (c.Kind == 's') w.U16(0xFFFF); else w.B(0); continue; }
                switch (c.Kind)
                {
                    case 'i': w.B(4).I32((int)v); break;
                    case 'l': w.B(8).I64((long)v); break;
                    case 'b': w.B(1).B((bool)v ? 1 : 0); break;
                    case 'f': w.B(8).I64(BitConverter.DoubleToInt64Bits((double)v)); break;
                    case 'd':
                        var t = (DateTime)v;
                        w.B(8).I32((t.Date - new DateTime(1900, 1, 1)).Days).I32((int)Math.Round(t.TimeOfDay.TotalMilliseconds * 0.3));
                        break;
                    default:
                        var sb = Encoding.Unicode.GetBytes((string)v);
                        w.U16(sb.Length).Bytes(sb);
                        break;
                }
            }
        }
        Done(w, 0x10 | m, r.Cmd, r.Rows.Count);
    }

    // RPC: sp_executesql (proc id 10) with @stmt, @params and the named values.
    void Rpc(byte[] d)
    {
        Respond(() =>
        {
            int p = Headers(d);
            int len = BitConverter.ToUInt16(d, p);
            p += 2;
            string proc;
            if (len == 0xFFFF) { proc = BitConverter.ToUInt16(d, p) == 10 ? "sp_executesql" : "#" + BitConverter.ToUInt16(d, p); p += 2; }
            else { proc = Encoding.Unicode.GetString(d, p, len * 2); p += len * 2; }
            p += 2;
            var prms = new List<(string, object)>();
            while (p < d.Length && d[p] != 0x80 && d[p] != 0xFF)
            {
                var name = Encoding.Unicode.GetString(d, p + 1, d[p] * 2);
                p += 1 + d[p] * 2 + 1;
                prms.Add((name, Value(d, ref p)));
            }
            // Only sp_executesql is served over RPC, and other procedures give error 2812 here.
            // The first parameter is the statement; the second, the parameter declarations, is
            // skipped without being checked.
            if (!proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) || prms.Count == 0)
                throw new SqlErr(2812, "Could not find stored procedure '" + proc + "'.");
            var args = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (var (n, v) in prms.Skip(2)) args[n] = v;
            return s.Execute((string)prms[0].Item2, args);
        });
    }

    // A parameter's TYPE_INFO and value: the types the callers send (ints, bit, float, datetime,
    // char/nchar/binary in all lengths, text/ntext/image).
    static object Value(byte[] d, ref int p)
    {
        byte t = d[p++];
        int len;
        switch (t)
        {
            case 0x1F: return null;
            case 0x30: case 0x32: len = 1; break;
            case 0x34: len = 2; break;
            case 0x38: case 0x3B: len = 4; break;
            case 0x3D: case 0x3E: case 0x7F: len = 8; break;
            case 0x26: case 0x68: case 0x6D: case 0x6F:
                p++;
                len = d[p++];
                if (len == 0) return null;
                break;
            case 0xA5: case 0xA7: case 0xAD: case 0xAF: case 0xE7: case 0xEF:
                int max = BitConverter.ToUInt16(d, p);
                p += 2;
                if (t != 0xA5 && t != 0xAD) p += 5;
                if (max == 0xFFFF) return Text(t, Plp(d, ref p));
                len = BitConverter.ToUInt16(d, p);
                p += 2;
                if (len == 0xFFFF) return null;
                break;
            case 0x22: case 0x23: case 0x63:
                p += t == 0x22 ? 4 : 9;
                len = BitConverter.ToInt32(d, p);
                p += 4;
                if (len < 0) return null;
                break;
            // Types outside this list, such as decimal, numeric or money, give error 8016 here,
            // while SQL Server accepts them.
            default: throw new SqlErr(8016, "The parameter type 0x" + t.ToString("X2") + " is not supported.");
        }
        var b = d.AsSpan(p, len).ToArray();
        p += len;
        switch (t)
        {
            case 0x30: return (int)b[0];
            case 0x32: case 0x68: return b[0] != 0;
            case 0x34: return (int)BitConverter.ToInt16(b);
            case 0x38: return BitConverter.ToInt32(b);
            case 0x7F: return BitConverter.ToInt64(b);
            case 0x26: return len == 1 ? b[0] : len == 2 ? BitConverter.ToInt16(b) : len == 4 ? BitConverter.ToInt32(b) : BitConverter.ToInt64(b);
            case 0x3B: return (double)BitConverter.ToSingle(b);
            case 0x3E: return BitConverter.ToDouble(b);
            case 0x6D: return len == 4 ? BitConverter.ToSingle(b) : BitConverter.ToDouble(b);
            case 0x3D: case 0x6F:
                return len == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b)).AddMinutes(BitConverter.ToUInt16(b, 2))
                    : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3));
        }
        return Text(t, b);
    }

    static object Text(byte t, byte[] b) => b == null ? null
        : t is 0xE7 or 0xEF or 0x63 ? Encoding.Unicode.GetString(b)
        : t is 0xA7 or 0xAF or 0x23 ? Encoding.Latin1.GetString(b) : b;

    static byte[] Plp(byte[] d, ref int p)
    {
        long total = BitConverter.ToInt64(d, p);
        p += 8;
        if (total == -1) return null;
        var ms = new MemoryStream();
        for (int n; (n = BitConverter.ToInt32(d, p)) != 0; p += n) { p += 4; ms.Write(d, p, n); }
        p += 4;
        return ms.ToArray();
    }

    // Transaction manager: 5 begin, 7 commit, 8 rollback.
    void Tm(byte[] d)
    {
        int kind = BitConverter.ToUInt16(d, Headers(d));
        var w = new W();
        try
        {
            var id = BitConverter.GetBytes(kind == 5 ? ++txId : txId);
            // Kinds other than 5 and 7, such as a save point request, are treated as a rollback
            // here.
            s.Tran(kind == 5 ? "BEGIN" : kind == 7 ? "COMMIT" : "ROLLBACK");
            if (kind == 5) w.Token(0xE3, b => b.B(8).B(8).Bytes(id).B(0));
            else w.Token(0xE3, b => b.B(kind == 7 ? 9 : 10).B(0).B(8).Bytes(id));
            Done(w, 0, 0, 0);
        }
        catch (Exception e)
        {
            Error(w, e is SqlErr q ? q.Number : 50000, e.Message);
            Done(w, 2, 0, 0);
        }
        Send(w);
    }
}
