// A stand-in for SQL Server, written for this project only: it speaks TDS 7.4 to the project's own
// System.Data.SqlClient on loopback and keeps each database in its own SQLite file (Microsoft.Data.Sqlite).
// This file holds the network side: packets, PRELOGIN, LOGIN7, SQL batches, RPC (sp_executesql) and the
// token stream of the answers. Sql.cs runs the T-SQL that the project sends.
using System.Net;
using System.Net.Sockets;
using System.Text;

static class Program
{
    static int Main(string[] a)
    {
        string data = null, user = null, pw = null; int port = 1433;
        for (int i = 0; i + 1 < a.Length; i += 2)
            switch (a[i])
            {
                case "--data": data = a[i + 1]; break;
                case "--user": user = a[i + 1]; break;
                case "--password": pw = a[i + 1]; break;
                case "--port": port = int.Parse(a[i + 1]); break;
            }
        if (data == null || user == null || pw == null)
        {
            Console.Error.WriteLine("usage: SqlServerStub --data DIR --user NAME --password PW [--port 1433]");
            return 2;
        }
        var store = new Store(data);
        // Only the loopback address is bound, so no other machine can connect, unlike SQL Server,
        // which can listen on every interface.
        var l = new TcpListener(IPAddress.Loopback, port);
        l.Start();
        Console.WriteLine($"listening on 127.0.0.1:{port}, data in {Path.GetFullPath(data)}");
        while (true)
        {
            var c = l.AcceptTcpClient();
            new Thread(() => new Session(c, store, user, pw).Run()) { IsBackground = true }.Start();
        }
    }
}

/// <summary>Token stream writer (little-endian, UTF-16 strings).</summary>
class W
{
    public static readonly byte[] Coll = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    public readonly MemoryStream M = new();
    public void B(int b) => M.WriteByte((byte)b);
    public void U16(int v) { B(v); B(v >> 8); }
    public void I32(int v) { U16(v); U16(v >> 16); }
    public void I64(long v) { I32((int)v); I32((int)(v >> 32)); }
    public void Raw(byte[] b) => M.Write(b);
    public void BStr(string s) { B(s.Length); Raw(Encoding.Unicode.GetBytes(s)); }
    public void UsStr(string s) { U16(s.Length); Raw(Encoding.Unicode.GetBytes(s)); }
    void Tok(int tok, W body) { B(tok); U16((int)body.M.Length); Raw(body.M.ToArray()); }
    public void Done(int tok, int status, int cmd, long count) { B(tok); U16(status); U16(cmd); I64(count); }
    public void Env(int type, string nv, string ov) { var b = new W(); b.B(type); b.BStr(nv); b.BStr(ov); Tok(0xE3, b); }
    public void Msg(int tok, int num, int cls, string text, string proc = "", int line = 1)
    {
        var b = new W(); b.I32(num); b.B(1); b.B(cls); b.UsStr(text); b.BStr(Environment.MachineName); b.BStr(proc); b.I32(line);
        Tok(tok, b);
    }
    public void LoginAck()
    {
        var b = new W(); b.B(1); b.Raw(new byte[] { 0x74, 0, 0, 4 }); b.BStr("SQLite TDS stand-in"); b.Raw(new byte[] { 15, 0, 0x07, 0xD0 });
        Tok(0xAD, b);
    }
    public void Collation() { var b = new W(); b.B(7); b.B(5); b.Raw(Coll); b.B(0); Tok(0xE3, b); }
    public void ResetAck() { var b = new W(); b.B(18); b.B(0); b.B(0); Tok(0xE3, b); }

    public enum CT { Int, BigInt, Float, Bit, DateTime, Time, NVar, NVarMax }

    public void Result(string[] names, CT[] types, List<object[]> rows)
    {
        B(0x81); U16(names.Length);
        for (int i = 0; i < names.Length; i++)
        {
            I32(0); U16(0x0009);
            switch (types[i])
            {
                case CT.Int: B(0x26); B(4); break;
                case CT.BigInt: B(0x26); B(8); break;
                case CT.Float: B(0x6D); B(8); break;
                case CT.Bit: B(0x68); B(1); break;
                case CT.DateTime: B(0x6F); B(8); break;
                case CT.Time: B(0x29); B(7); break;
                case CT.NVar: B(0xE7); U16(8000); Raw(Coll); break;
                case CT.NVarMax: B(0xE7); U16(0xFFFF); Raw(Coll); break;
            }
            BStr(names[i] ?? "");
        }
        foreach (var r in rows)
        {
            B(0xD1);
            for (int i = 0; i < r.Length; i++) Value(types[i], Conv.Out(r[i], types[i]));
        }
    }

    void Value(CT t, object v)
    {
        if (v == null)
        {
            if (t == CT.NVar) U16(0xFFFF); else if (t == CT.NVarMax) I64(-1); else B(0);
            return;
        }
        switch (t)
        {
            case CT.Int: B(4); I32((int)(long)v); break;
            case CT.BigInt: B(8); I64((long)v); break;
            case CT.Float: B(8); I64(BitConverter.DoubleToInt64Bits((double)v)); break;
            case CT.Bit: B(1); B((long)v != 0 ? 1 : 0); break;
            case CT.DateTime:
                {
                    var d = (DateTime)v; var z = new DateTime(1900, 1, 1);
                    long ticks = (long)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3);
                    B(8); I32((d.Date - z).Days); I32((int)Math.Min(ticks, 25919999)); break;
                }
            case CT.Time: { long x = ((TimeSpan)v).Ticks; B(5); for (int i = 0; i < 5; i++) B((int)(x >> (8 * i))); break; }
            case CT.NVar: { var b = Encoding.Unicode.GetBytes((string)v); U16(b.Length); Raw(b); break; }
            case CT.NVarMax:
                {
                    var b = Encoding.Unicode.GetBytes((string)v); I64(b.Length);
                    if (b.Length > 0) { I32(b.Length); Raw(b); }
                    I32(0); break;
                }
        }
    }
}

/// <summary>One client connection: reads TDS messages and answers them.</summary>
class Session
{
    readonly TcpClient client; readonly Stream s; readonly Store store; readonly string user, pw;
    int packet = 4096;
    Engine eng;

    public Session(TcpClient c, Store st, string u, string p) { client = c; s = c.GetStream(); store = st; user = u; pw = p; }

    public void Run()
    {
        try
        {
            while (true)
            {
                var (type, status, d) = Read();
                if (d == null) break;
                var w = new W();
                switch (type)
                {
                    case 0x12: Prelogin(w); break;
                    case 0x10:
                        if (!Login(d, w)) { Send(w); return; }
                        break;
                    case 0x01:
                    case 0x03:
                        // All batches and RPCs from every connection run one at a time under the
                        // store's single lock, whereas SQL Server runs sessions concurrently.
                        lock (store.L)
                        {
                            eng.W = w;
                            // On a reset-connection flag, only the current database goes back to
                            // the login database here, while SQL Server also resets the rest of
                            // the session state, such as SET options and temporary tables.
                            if ((status & 0x18) != 0)
                            {
                                w.ResetAck();
                                if (!string.Equals(eng.Db, eng.LoginDb, StringComparison.OrdinalIgnoreCase)) w.Env(1, eng.LoginDb, eng.Db);
                                eng.Db = eng.LoginDb;
                            }
                            if (type == 1) Batch(d, w); else Rpc(d, w);
                        }
                        break;
                    case 0x06: w.Done(0xFD, 0x20, 0, 0); break;
                    default:
                        // Message types without a case get an error here. That includes the
                        // transaction manager requests SqlClient sends for BeginTransaction, which
                        // SQL Server handles.
                        w.Msg(0xAA, 40000, 16, "This request type is not supported by this server.");
                        w.Done(0xFD, 2, 0, 0); break;
                }
                Send(w);
            }
        }
        catch (IOException) { }
        catch (Exception ex) { Console.Error.WriteLine(ex); }
        finally { client.Close(); }
    }

    (int, int, byte[]) Read()
    {
        var ms = new MemoryStream(); int type = 0, status = -1;
        while (true)
        {
            var h = ReadN(8); if (h == null) return (0, 0, null);
            type = h[0]; if (status < 0) status = h[1];
            var body = ReadN(((h[2] << 8) | h[3]) - 8); if (body == null) return (0, 0, null);
            ms.Write(body);
            if ((h[1] & 1) != 0) return (type, status, ms.ToArray());
        }
    }

    byte[] ReadN(int n)
    {
        var b = new byte[n]; int o = 0;
        while (o < n) { int k = s.Read(b, o, n - o); if (k <= 0) return null; o += k; }
        return b;
    }

    void Send(W w)
    {
        var buf = w.M.ToArray(); int off = 0, id = 1, max = packet - 8;
        do
        {
            int n = Math.Min(max, buf.Length - off); bool last = off + n >= buf.Length;
            // Header bytes 4 and 5, the session id, are always zero, whereas SQL Server puts the
            // session's SPID there.
            s.Write(new byte[] { 4, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, (byte)id++, 0 });
            s.Write(buf, off, n); off += n;
        } while (off < buf.Length);
        s.Flush();
    }

    static void Prelogin(W w)
    {
        // VERSION, ENCRYPTION (not supported: no TLS), INSTOPT, THREADID (empty), MARS (off)
        byte[][] opts = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
        int off = opts.Length * 5 + 1;
        for (int i = 0; i < opts.Length; i++) { w.B(i); w.B(off >> 8); w.B(off); w.B(0); w.B(opts[i].Length); off += opts[i].Length; }
        w.B(0xFF);
        foreach (var o in opts) w.Raw(o);
    }

    bool Login(byte[] d, W w)
    {
        string Str(int at, bool pass = false)
        {
            int off = BitConverter.ToUInt16(d, at), len = BitConverter.ToUInt16(d, at + 2) * 2;
            var b = new byte[len]; Array.Copy(d, off, b, 0, len);
            if (pass) for (int i = 0; i < b.Length; i++) { int x = b[i] ^ 0xA5; b[i] = (byte)(((x << 4) | (x >> 4)) & 0xFF); }
            return Encoding.Unicode.GetString(b);
        }
        int size = BitConverter.ToInt32(d, 8);
        string u = Str(40), p = Str(44, true), db = Str(68);
        // Only the single user and password given on the command line can log in. The name is
        // matched without regard to case and the password exactly.
        if (!string.Equals(u, user, StringComparison.OrdinalIgnoreCase) || p != pw)
        {
            w.Msg(0xAA, 18456, 14, $"Login failed for user '{u}'.");
            w.Done(0xFD, 2, 0, 0);
            return false;
        }
        string found;
        lock (store.L) found = store.Find(db == "" ? "master" : db);
        if (found == null)
        {
            w.Msg(0xAA, 4060, 11, $"Cannot open database \"{db}\" requested by the login. The login failed.");
            w.Msg(0xAA, 18456, 14, $"Login failed for user '{u}'.");
            w.Done(0xFD, 2, 0, 0);
            return false;
        }
        eng = new Engine { St = store, Db = found, LoginDb = found };
        int old = packet;
        if (size >= 512 && size <= 32767) packet = size;
        w.Env(1, found, "master");
        w.Collation();
        w.Env(2, "us_english", "");
        w.LoginAck();
        w.Env(4, packet.ToString(), old.ToString());
        w.Done(0xFD, 0, 0, 0);
        return true;
    }

    void Batch(byte[] d, W w)
    {
        int h = d.Length >= 4 ? BitConverter.ToInt32(d, 0) : 0;
        if (h < 4 || h > d.Length) h = 0;
        eng.Depth = 0;
        bool ok = eng.Batch(Encoding.Unicode.GetString(d, h, d.Length - h), new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase));
        w.Done(0xFD, ok ? 0 : 2, 0, 0);
    }

    void Rpc(byte[] d, W w)
    {
        int pos = BitConverter.ToInt32(d, 0), nl = BitConverter.ToUInt16(d, pos); string proc;
        if (nl == 0xFFFF) { proc = BitConverter.ToUInt16(d, pos + 2) == 10 ? "sp_executesql" : "?"; pos += 4; }
        else { proc = Encoding.Unicode.GetString(d, pos + 2, nl * 2); pos += 2 + nl * 2; }
        pos += 2;
        var ps = new List<(string, object)>();
        try
        {
            while (pos < d.Length && d[pos] < 0x80)
            {
                int n = d[pos++]; string name = Encoding.Unicode.GetString(d, pos, n * 2); pos += n * 2 + 1;
                ps.Add((name, ReadValue(d, ref pos)));
            }
        }
        catch (InvalidDataException ex) { w.Msg(0xAA, 8016, 16, ex.Message); w.Done(0xFE, 2, 0, 0); return; }
        eng.Depth = 1;
        bool ok;
        if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) && ps.Count > 0)
        {
            var vars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            // The first parameter is the statement and the second its declaration. The declaration
            // is skipped without being checked against the values, which SQL Server validates.
            foreach (var (k, v) in ps.Skip(2)) vars[k] = v;
            ok = eng.Batch(ps[0].Item2 as string ?? "", vars);
        }
        else ok = eng.Call(proc, ps);
        w.B(0x79); w.I32(ok ? 0 : -6);
        w.Done(0xFE, ok ? 0 : 2, 0, 0);
    }

    /// <summary>Reads TYPE_INFO and the value of one RPC parameter, as SqlClient sends them.</summary>
    static object ReadValue(byte[] d, ref int p)
    {
        int t = d[p++];
        switch (t)
        {
            case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24:
                {
                    p++; int len = d[p++]; if (len == 0) return null;
                    int at = p; p += len;
                    return t switch
                    {
                        0x26 => len == 1 ? d[at] : len == 2 ? BitConverter.ToInt16(d, at) : len == 4 ? BitConverter.ToInt32(d, at) : BitConverter.ToInt64(d, at),
                        0x68 => d[at] != 0,
                        0x6D => len == 4 ? BitConverter.ToSingle(d, at) : BitConverter.ToDouble(d, at),
                        0x6E => len == 4 ? BitConverter.ToInt32(d, at) / 10000m : ((long)BitConverter.ToInt32(d, at) << 32 | BitConverter.ToUInt32(d, at + 4)) / 10000m,
                        0x24 => new Guid(d.AsSpan(at, 16)),
                        _ => len == 4
                            ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, at)).AddMinutes(BitConverter.ToUInt16(d, at + 2))
                            : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, at + 4) / 0.3)),
                    };
                }
            case 0x6A: case 0x6C:
                {
                    p += 2; int scale = d[p++], len = d[p++]; if (len == 0) return null;
                    var mag = new System.Numerics.BigInteger(d.AsSpan(p + 1, len - 1), true); bool neg = d[p] == 0; p += len;
                    var v = (decimal)mag / (decimal)Math.Pow(10, scale);
                    return neg ? -v : v;
                }
            case 0x28: case 0x29: case 0x2A: case 0x2B:
                {
                    int scale = t == 0x28 ? 0 : d[p++], len = d[p++]; if (len == 0) return null;
                    int tl = t == 0x28 ? 0 : len - (t == 0x29 ? 0 : t == 0x2A ? 3 : 5);
                    long tt = 0; for (int i = tl - 1; i >= 0; i--) tt = (tt << 8) | d[p + i];
                    var time = TimeSpan.FromTicks(tt * (long)Math.Pow(10, 7 - scale));
                    int days = t == 0x29 ? 0 : d[p + tl] | d[p + tl + 1] << 8 | d[p + tl + 2] << 16;
                    p += len;
                    return t == 0x29 ? time : new DateTime(1, 1, 1).AddDays(days).Add(time);
                }
            case 0xE7: case 0xA7: case 0xEF: case 0xAF: case 0xA5: case 0xAD:
                {
                    int max = BitConverter.ToUInt16(d, p); p += 2;
                    bool text = t != 0xA5 && t != 0xAD; if (text) p += 5;
                    byte[] b;
                    if (max == 0xFFFF)
                    {
                        ulong total = BitConverter.ToUInt64(d, p); p += 8;
                        if (total == ulong.MaxValue) return null;
                        var ms = new MemoryStream();
                        while (true) { int c = BitConverter.ToInt32(d, p); p += 4; if (c == 0) break; ms.Write(d, p, c); p += c; }
                        b = ms.ToArray();
                    }
                    else
                    {
                        int len = BitConverter.ToUInt16(d, p); p += 2;
                        if (len == 0xFFFF) return null;
                        b = d.AsSpan(p, len).ToArray(); p += len;
                    }
                    if (!text) return b;
                    return t == 0xE7 || t == 0xEF ? Encoding.Unicode.GetString(b) : Encoding.Latin1.GetString(b);
                }
        }
        // Other parameter types, such as xml, sql_variant or table-valued parameters, end the call
        // with an error, though SQL Server accepts them.
        throw new InvalidDataException($"parameter type 0x{t:X2} is not supported");
    }
}
