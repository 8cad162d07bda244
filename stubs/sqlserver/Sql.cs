// A stand-in for SQL Server (see Tds.cs): the T-SQL side. Each database is one SQLite file in the data
// folder; master keeps the list of databases and the dump devices. Statements are read with a small
// tokenizer and run one by one: control statements (USE, IF, DECLARE, SET, EXEC, CREATE PROCEDURE, BACKUP,
// sp_addumpdevice, sp_dropdevice) here, the rest rewritten into SQLite SQL with @variables as parameters.
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using CT = W.CT;

class SqlErr : Exception
{
    public int Num, Cls; public SqlErr Then;
    public SqlErr(int n, string m, int c = 16) : base(m) { Num = n; Cls = c; }
}

/// <summary>The data folder: one SQLite connection per database, shared by all sessions under one lock.</summary>
class Store
{
    public readonly object L = new();
    readonly string dir;
    readonly Dictionary<string, SqliteConnection> conns = new(StringComparer.OrdinalIgnoreCase);

    public Store(string d)
    {
        dir = Path.GetFullPath(d); Directory.CreateDirectory(dir);
        Run("master", "CREATE TABLE IF NOT EXISTS __dbs(name TEXT COLLATE NOCASE PRIMARY KEY, dbid INTEGER, guid TEXT, crdate TEXT)");
        Run("master", "CREATE TABLE IF NOT EXISTS __devs(name TEXT COLLATE NOCASE PRIMARY KEY, phyname TEXT)");
        foreach (var n in new[] { "master", "tempdb", "model", "msdb" }) if (Find(n) == null) CreateDb(n);
    }

    public SqliteConnection Conn(string db)
    {
        if (conns.TryGetValue(db, out var c)) return c;
        c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = Path.Combine(dir, db + ".sqlite") }.ToString());
        c.Open();
        c.CreateFunction<object, string, object>("TCONV", (v, t) =>
        {
            try { return Conv.To(v, t) ?? DBNull.Value; } catch (SqlErr e) { Conv.Pending = e; throw; }
        });
        conns[db] = c;
        Run(db, "CREATE TABLE IF NOT EXISTS __procs(name TEXT COLLATE NOCASE PRIMARY KEY, params TEXT, body TEXT)");
        return c;
    }

    static SqliteCommand Cmd(SqliteConnection c, string sql, object[] ps)
    {
        var k = c.CreateCommand(); k.CommandText = sql;
        for (int i = 0; i < ps.Length; i++) k.Parameters.AddWithValue("@p" + i, ps[i] ?? DBNull.Value);
        return k;
    }
    public int Run(string db, string sql, params object[] ps) { using var k = Cmd(Conn(db), sql, ps); return k.ExecuteNonQuery(); }
    public List<object[]> Rows(string db, string sql, params object[] ps)
    {
        using var k = Cmd(Conn(db), sql, ps); using var r = k.ExecuteReader();
        var l = new List<object[]>();
        while (r.Read()) { var row = new object[r.FieldCount]; r.GetValues(row); l.Add(row); }
        return l;
    }

    public string Find(string name) => Rows("master", "SELECT name FROM __dbs WHERE name=@p0", name).Select(r => (string)r[0]).FirstOrDefault();

    public void CreateDb(string n)
    {
        if (Find(n) != null) throw new SqlErr(1801, $"Database '{n}' already exists. Choose a different database name.");
        if (n == "" || n.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || n.Contains('\\'))
            throw new SqlErr(102, $"Incorrect syntax near '{n}'.", 15);
        long id = (long)Rows("master", "SELECT IFNULL(MAX(dbid),0)+1 FROM __dbs")[0][0];
        Run("master", "INSERT INTO __dbs VALUES(@p0,@p1,@p2,@p3)", n, id, Guid.NewGuid().ToString(), Conv.Now());
        Conn(n);
    }

    public void Backup(string db, string path)
    {
        try
        {
            // The old file is deleted and VACUUM INTO writes a plain SQLite copy, so the file
            // holds one backup only. SQL Server's BACKUP DATABASE appends a new backup set to
            // existing media by default and writes its own format.
            if (File.Exists(path)) File.Delete(path);
            Run(db, "VACUUM INTO @p0", path);
        }
        catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is SqliteException)
        {
            throw new SqlErr(3201, $"Cannot open backup device '{path}'. Operating system error ({e.Message}).")
            { Then = new SqlErr(3013, "BACKUP DATABASE is terminating abnormally.") };
        }
    }
}

/// <summary>Conversions between the values SqlClient sends (mostly text) and the declared column types.</summary>
static class Conv
{
    [ThreadStatic] public static SqlErr Pending;
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    static readonly Regex DtRx = new(@"^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d(\.\d+)?$");

    public static string Now() => DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv);
    public static string Str(object v) => v is string s ? s : v is DateTime d ? d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
        : v is bool b ? (b ? "1" : "0") : Convert.ToString(v, Inv);
    public static int Len(string t) { var m = Regex.Match(t, @"\((\d+)\)"); return m.Success ? int.Parse(m.Groups[1].Value) : 0; }
    static bool Has(string t, params string[] k) => k.Any(t.Contains);

    /// <summary>Value for SQLite: dates as sortable text, booleans as 0/1.</summary>
    public static object Db(object v) => v switch
    {
        null => DBNull.Value,
        DateTime or TimeSpan or Guid => Str(v),
        bool b => b ? 1L : 0L,
        decimal m => (double)m,
        _ => v
    };

    /// <summary>Converts a value written into a column of type t, failing as the server does.</summary>
    public static object To(object v, string t)
    {
        if (v == null || v is DBNull) return null;
        t = t.ToUpperInvariant();
        string s = v is string x ? x.Trim() : null;
        if (Has(t, "INT", "BIT"))
        {
            long n;
            if (v is long l) n = l;
            else if (v is double dd) n = (long)Math.Truncate(dd);
            else if (s == "") n = 0;
            else if (!long.TryParse(s, NumberStyles.Integer, Inv, out n))
            {
                if (t.StartsWith("BIT") && bool.TryParse(s, out var bb)) n = bb ? 1 : 0;
                else throw new SqlErr(245, $"Conversion failed when converting the {(v is string ? "varchar" : "")} value '{v}' to data type {t.ToLowerInvariant()}.".Replace("  ", " "));
            }
            if (t.StartsWith("BIT")) return n != 0 ? 1L : 0L;
            // Only the int range is checked for every integer type but BIGINT, so SMALLINT and
            // TINYINT take any int value here; SQL Server raises an arithmetic overflow, for
            // example for 40000 into a smallint.
            if (!t.StartsWith("BIG") && (n > int.MaxValue || n < int.MinValue))
                throw new SqlErr(248, $"The conversion of the varchar value '{v}' overflowed an int column.");
            return n;
        }
        if (Has(t, "DATE"))
        {
            DateTime d;
            if (s == "") d = new DateTime(1900, 1, 1);
            else if (s != null && DateTime.TryParse(s, Inv, DateTimeStyles.None, out d)) { }
            else if (v is long days) d = new DateTime(1900, 1, 1).AddDays(days);
            else throw new SqlErr(241, "Conversion failed when converting date and/or time from character string.");
            // Milliseconds are kept as given, so 12:00:00.001 stays .001; SQL Server datetime
            // rounds to steps of 1/300 second and stores .000.
            return d.ToString(t == "DATE" ? "yyyy-MM-dd" : "yyyy-MM-dd HH:mm:ss.fff", Inv);
        }
        if (t.StartsWith("TIME"))
        {
            TimeSpan ts;
            if (s == "") ts = TimeSpan.Zero;
            else if (s != null && TimeSpan.TryParse(s, Inv, out ts) && ts.Ticks >= 0 && ts.Days == 0) { }
            else if (s != null && DateTime.TryParse(s, Inv, DateTimeStyles.None, out var d)) ts = d.TimeOfDay;
            else throw new SqlErr(241, "Conversion failed when converting date and/or time from character string.");
            return ts.ToString(ts.Ticks % TimeSpan.TicksPerSecond == 0 ? @"hh\:mm\:ss" : @"hh\:mm\:ss\.fffffff", Inv);
        }
        if (Has(t, "FLOA", "REAL", "DEC", "NUM", "MONEY"))
        {
            // DECIMAL, NUMERIC and MONEY become doubles with no scale applied, so 1.239 written to
            // DECIMAL(10,2) stays 1.239 here, where SQL Server stores the exact value 1.24.
            if (v is long or double) return Convert.ToDouble(v);
            if (s == "") return 0.0;
            if (double.TryParse(s, NumberStyles.Float, Inv, out var f)) return f;
            throw new SqlErr(8114, "Error converting data type varchar to numeric.");
        }
        if (Has(t, "CHAR", "TEXT"))
        {
            var r = Str(v); int n = Len(t);
            if (n > 0 && r.Length > n) throw new SqlErr(8152, "String or binary data would be truncated.");
            return r;
        }
        return v;
    }

    /// <summary>Result column type from the declared type, else from the values.</summary>
    public static CT TypeOf(string decl, List<object[]> rows, int j)
    {
        string d = (decl ?? "").ToUpperInvariant();
        var vals = rows.Select(r => r[j]).Where(v => v != null && v is not DBNull).ToList();
        bool big = vals.Any(v => v is long l && (l > int.MaxValue || l < int.MinValue));
        // DATE columns are reported as datetime and DECIMAL or MONEY as float, unlike SQL Server,
        // which sends date, decimal and money as their own types.
        if (d.Contains("INT")) return big ? CT.BigInt : CT.Int;
        if (d.Contains("DATE")) return CT.DateTime;
        if (d.StartsWith("TIME")) return CT.Time;
        if (d.StartsWith("BIT")) return CT.Bit;
        if (Has(d, "FLOA", "REAL", "DOUB", "DEC", "NUM", "MONEY")) return CT.Float;
        if (!Has(d, "CHAR", "CLOB") && vals.Count > 0)
        {
            if (vals.All(v => v is long)) return big ? CT.BigInt : CT.Int;
            if (vals.All(v => v is long or double)) return CT.Float;
            if (!d.Contains("TEXT") || d == "TEXT")
                if (vals.All(v => v is string s && DtRx.IsMatch(s))) return CT.DateTime;
        }
        // Every character column is reported as nvarchar, even a char or varchar one, where SQL
        // Server keeps the declared type.
        return d.Contains("2147483647") || vals.Any(v => v is string s && s.Length > 4000) ? CT.NVarMax : CT.NVar;
    }

    /// <summary>Stored value to the .NET value that W writes for that column type (null when it does not fit).</summary>
    public static object Out(object v, CT t)
    {
        if (v == null || v is DBNull) return null;
        switch (t)
        {
            case CT.Int: case CT.BigInt: case CT.Bit:
                return v is long ? v : v is double d ? (long)d : long.TryParse(Str(v), NumberStyles.Integer, Inv, out var n) ? n : null;
            case CT.Float: return v is long or double ? Convert.ToDouble(v) : double.TryParse(Str(v), NumberStyles.Float, Inv, out var f) ? f : null;
            case CT.DateTime:
                return DateTime.TryParse(Str(v), Inv, DateTimeStyles.None, out var dt) && dt.Year >= 1753 ? dt : null;
            case CT.Time:
                return TimeSpan.TryParse(Str(v), Inv, out var ts) && ts.Ticks >= 0 && ts.Days == 0 ? ts
                    : DateTime.TryParse(Str(v), Inv, DateTimeStyles.None, out var d2) ? d2.TimeOfDay : null;
            // Blobs come back as hex text; SQL Server returns varbinary data.
            default: return v is byte[] b ? Convert.ToHexString(b) : Str(v);
        }
    }
}

/// <summary>State of one session: the current database and where the answer tokens go.</summary>
class Engine
{
    public Store St; public string Db, LoginDb; public W W; public int Depth;

    public void Use(string n)
    {
        var f = St.Find(n) ?? throw new SqlErr(911, $"Database '{n}' does not exist. Make sure that the name is entered correctly.");
        if (f != Db) { W.Env(1, f, Db); Db = f; }
    }

    /// <summary>DONE for one statement (DONEINPROC inside RPC calls and procedures).</summary>
    public void Done(int cmd, long count, bool counted) => W.Done(Depth > 0 ? 0xFF : 0xFD, counted ? 0x11 : 0x01, cmd, count);

    public bool Batch(string sql, Dictionary<string, object> vars) => Guard(() => new Exec(this, sql, vars, null).All());
    public bool Call(string proc, List<(string, object)> args) => Guard(() => new Exec(this, "", new(StringComparer.OrdinalIgnoreCase), null).Call(proc, args));

    bool failed;
    bool Guard(Action a)
    {
        Conv.Pending = null; failed = false;
        try { a(); }
        catch (Exception ex) { Report(Err(ex)); }
        return !failed;
    }

    public SqlErr Err(Exception ex)
    {
        var e = ex as SqlErr ?? (ex is SqliteException q ? Conv.Pending ?? Map(q) : new SqlErr(50000, ex.Message));
        Conv.Pending = null;
        return e;
    }

    public void Report(SqlErr e) { failed = true; for (; e != null; e = e.Then) W.Msg(0xAA, e.Num, e.Cls, e.Message); }

    static SqlErr Map(SqliteException ex)
    {
        var m = Regex.Match(ex.Message, @"SQLite Error \d+: '(.*)'\.?$", RegexOptions.Singleline);
        string s = m.Success ? m.Groups[1].Value : ex.Message;
        Match g(string p) => Regex.Match(s, p);
        if (g("^no such table: (?:\\w+\\.)?(.*)$") is { Success: true } a) return new SqlErr(208, $"Invalid object name '{a.Groups[1].Value}'.");
        if (g("^no such column: (?:\\w+\\.)?(.*)$") is { Success: true } b) return new SqlErr(207, $"Invalid column name '{b.Groups[1].Value}'.");
        // Any UNIQUE failure, a UNIQUE column included, is reported as a PRIMARY KEY violation on
        // a constraint named PK_ plus the table; SQL Server names the real constraint and words
        // UNIQUE KEY violations as such.
        if (g("^UNIQUE constraint failed: (\\w+)\\.") is { Success: true } c)
            return new SqlErr(2627, $"Violation of PRIMARY KEY constraint 'PK_{c.Groups[1].Value}'. Cannot insert duplicate key in object 'dbo.{c.Groups[1].Value}'.", 14);
        if (g("^NOT NULL constraint failed: (\\w+)\\.(\\w+)") is { Success: true } d)
            return new SqlErr(515, $"Cannot insert the value NULL into column '{d.Groups[2].Value}', table '{d.Groups[1].Value}'; column does not allow nulls. INSERT fails.");
        if (g("^table \"?(\\w+)\"? already exists") is { Success: true } e) return new SqlErr(2714, $"There is already an object named '{e.Groups[1].Value}' in the database.");
        if (g("^duplicate column name: (\\w+)") is { Success: true } f)
            return new SqlErr(2705, $"Column names in each table must be unique. Column name '{f.Groups[1].Value}' is specified more than once.");
        if (g("^no such function: (\\w+)") is { Success: true } k) return new SqlErr(195, $"'{k.Groups[1].Value}' is not a recognized built-in function name.", 15);
        if (g("^near \"(.*)\": syntax error") is { Success: true } h) return new SqlErr(102, $"Incorrect syntax near '{h.Groups[1].Value}'.", 15);
        return new SqlErr(50000, s);
    }
}

/// <summary>Runs one batch or procedure body, statement by statement, straight from its tokens.</summary>
class Exec
{
    class Tok { public char K; public string S; public int P; }   // K: i ident, q [quoted], v @var, s string, n number, o operator

    static readonly HashSet<string> Starts = new() { "SELECT", "INSERT", "UPDATE", "DELETE", "MERGE", "USE", "IF", "ELSE", "BEGIN", "END", "DECLARE",
        "SET", "EXEC", "EXECUTE", "CREATE", "ALTER", "DROP", "BACKUP", "WHILE", "TRUNCATE" };
    const string NowSql = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')";

    readonly Engine E; readonly string src; readonly List<Tok> t; int p;
    readonly Dictionary<string, object> vars; readonly Dictionary<string, string> vtypes;
    readonly Dictionary<string, string> used = new(StringComparer.OrdinalIgnoreCase);

    public Exec(Engine e, string sql, Dictionary<string, object> v, Dictionary<string, string> types)
    {
        E = e; src = sql; vars = v; vtypes = types ?? new(StringComparer.OrdinalIgnoreCase); t = Lex(sql);
    }

    public void All() { while (p < t.Count) Stmt(true); }

    static List<Tok> Lex(string s)
    {
        var l = new List<Tok>(); int i = 0, n = s.Length;
        while (i < n)
        {
            char c = s[i]; int st = i;
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; continue; }
            if (c == '/' && i + 1 < n && s[i + 1] == '*') { int e = s.IndexOf("*/", i + 2); i = e < 0 ? n : e + 2; continue; }
            char k; string v;
            if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\''))
            {
                if (c != '\'') i++;
                var sb = new StringBuilder(); i++;
                while (true)
                {
                    if (i >= n) throw new SqlErr(105, $"Unclosed quotation mark after the character string '{sb}'.", 15);
                    if (s[i] == '\'') { if (i + 1 < n && s[i + 1] == '\'') { sb.Append('\''); i += 2; continue; } i++; break; }
                    sb.Append(s[i++]);
                }
                k = 's'; v = sb.ToString();
            }
            else if (c == '[' || c == '"')
            {
                char close = c == '[' ? ']' : '"'; var sb = new StringBuilder(); i++;
                while (i < n && !(s[i] == close && !(i + 1 < n && s[i + 1] == close))) { if (s[i] == close) i++; sb.Append(s[i++]); }
                i++; k = 'q'; v = sb.ToString();
            }
            else if (c == '@' || char.IsLetter(c) || c == '_' || c == '#')
            {
                i++; while (i < n && (char.IsLetterOrDigit(s[i]) || "_@#$".Contains(s[i]))) i++;
                k = c == '@' ? 'v' : 'i'; v = s[st..i];
            }
            else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
            {
                while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                if (i < n && (s[i] == 'e' || s[i] == 'E')) { i++; if (i < n && (s[i] == '+' || s[i] == '-')) i++; while (i < n && char.IsDigit(s[i])) i++; }
                k = 'n'; v = s[st..i];
            }
            else
            {
                i++; if (i < n && (s[st..(i + 1)] is "<>" or "!=" or ">=" or "<=")) i++;
                k = 'o'; v = s[st..i];
            }
            l.Add(new Tok { K = k, S = v, P = st });
        }
        return l;
    }

    // ---- token helpers ----
    string K(int i) => i >= 0 && i < t.Count && t[i].K == 'i' ? t[i].S.ToUpperInvariant() : null;
    bool Op(int i, string o) => i >= 0 && i < t.Count && t[i].K == 'o' && t[i].S == o;
    SqlErr Syntax(int i) => new(102, $"Incorrect syntax near '{(i < t.Count ? t[i].S : i > 0 ? t[i - 1].S : "")}'.", 15);
    void Expect(int i, string kw) { if (K(i) != kw && !Op(i, kw)) throw Syntax(i); }
    static string Q(string n) => "\"" + n.Replace("\"", "\"\"") + "\"";
    static string Lit(object v) => v switch
    {
        null or DBNull => "NULL",
        string s => "'" + s.Replace("'", "''") + "'",
        double d => d.ToString("R", CultureInfo.InvariantCulture),
        _ => Convert.ToString(v, CultureInfo.InvariantCulture)
    };

    int Close(int i)
    {
        for (int d = 0; i < t.Count; i++) { if (Op(i, "(")) d++; else if (Op(i, ")") && --d == 0) return i; }
        throw Syntax(i);
    }

    /// <summary>Where the statement (or expression, with comma) that goes on at i ends.</summary>
    int End(int i, string kind, bool comma = false, params string[] stop)
    {
        int d = 0, cs = 0; bool set = kind == "UPDATE", sel = kind == "INSERT";
        for (; i < t.Count; i++)
        {
            if (Op(i, "(")) d++; else if (Op(i, ")")) { if (--d < 0) return i; continue; }
            if (d > 0) continue;
            if (Op(i, ";") || (comma && Op(i, ","))) return i;
            string k = K(i); if (k == null || Op(i - 1, ".")) continue;
            if (stop.Contains(k)) return i;
            if (k == "CASE") cs++;
            else if (k == "END" && cs > 0) cs--;
            else if (k == "ELSE" && cs > 0) { }
            else if (k == "SET" && set) set = false;
            else if (k == "SELECT" && (sel || K(i - 1) is "UNION" or "ALL" or "EXCEPT" or "INTERSECT")) sel = false;
            else if (k == "VALUES") sel = false;
            else if (Starts.Contains(k)) return i;
        }
        return i;
    }

    /// <summary>A dotted name (db.schema.object, [x].[y]); returns its last part.</summary>
    (string, int) Name(int i)
    {
        if (i >= t.Count || (t[i].K != 'i' && t[i].K != 'q')) throw Syntax(i);
        string last = t[i].S; i++;
        while (Op(i, ".")) { i++; if (i < t.Count && (t[i].K == 'i' || t[i].K == 'q')) { last = t[i].S; i++; } }
        return (last, i);
    }

    string TypeAt(ref int j)
    {
        if (K(j) == null) throw Syntax(j);
        string ty = t[j++].S.ToUpperInvariant();
        if (Op(j, "(")) { int c = Close(j); ty += "(" + string.Concat(t.Skip(j + 1).Take(c - j - 1).Select(x => x.S)).ToUpperInvariant() + ")"; j = c + 1; }
        return ty.Replace("(MAX)", "(2147483647)");
    }

    List<(int, int)> Split(int a, int b)
    {
        var l = new List<(int, int)>();
        for (int i = a, d = 0, s = a; i <= b; i++)
        {
            if (i == b || (d == 0 && Op(i, ","))) { if (i > s) l.Add((s, i)); s = i + 1; continue; }
            if (Op(i, "(")) d++; else if (Op(i, ")")) d--;
        }
        return l;
    }

    // ---- statements ----
    void Stmt(bool run)
    {
        if (Op(p, ";")) { p++; return; }
        string k = K(p);
        switch (k)
        {
            case "BEGIN":
                p++;
                while (K(p) != "END") { if (p >= t.Count) throw Syntax(p); Stmt(run); }
                p++; return;
            case "IF":
                {
                    int e = End(p + 1, k);
                    if (e == p + 1) throw Syntax(e);
                    bool c = run && Scalar("SELECT CASE WHEN " + Tr(p + 1, e) + " THEN 1 ELSE 0 END") is long x && x == 1;
                    p = e; Stmt(run && c);
                    if (K(p) == "ELSE") { p++; Stmt(run && !c); }
                    return;
                }
            case "SELECT": { int e = End(p + 1, k); if (run) Select(p + 1, e); p = e; return; }
            case "INSERT": case "UPDATE": case "DELETE": { int e = End(p + 1, k); if (run) Soft(() => Dml(k, p + 1, e)); p = e; return; }
            case "MERGE": { int e = End(p + 1, k); while (e < t.Count && !Op(e, ";")) e = End(e + 1, k); if (run) Soft(() => Merge(p + 1, e)); p = e; return; }
            case "USE": { var (n, e) = Name(p + 1); p = e; if (run) E.Use(n); return; }
            case "DECLARE": Declare(run); return;
            case "SET":
                {
                    if (p + 1 < t.Count && t[p + 1].K == 'v')
                    {
                        string n = t[p + 1].S; Expect(p + 2, "="); int e = End(p + 3, k);
                        if (run) { Var(n); vars[n] = Coerce(Scalar("SELECT " + Tr(p + 3, e)), vtypes.GetValueOrDefault(n)); }
                        p = e;
                    }
                    else p = End(p + 1, k);   // SET NOCOUNT ON and the like: session options that change nothing here
                    return;
                }
            case "EXEC": case "EXECUTE": ExecStmt(run); return;
            case "CREATE": case "ALTER": Create(run, k == "ALTER"); return;
            case "DROP": Drop(run); return;
            case "BACKUP": Backup(run); return;
        }
        throw Syntax(p);
    }

    /// <summary>Constraint and truncation errors end the statement only; the batch goes on.</summary>
    void Soft(Action a)
    {
        try { a(); }
        catch (Exception ex) when (ex is SqlErr or SqliteException)
        {
            var e = E.Err(ex);
            if (e.Num is 2627 or 515 or 8152 or 547) E.Report(e); else throw e;
        }
    }

    void Declare(bool run)
    {
        p++;
        while (true)
        {
            if (p >= t.Count || t[p].K != 'v') throw Syntax(p);
            string n = t[p++].S;
            if (K(p) == "AS") p++;
            string ty = TypeAt(ref p);
            vtypes[n] = ty; if (!vars.ContainsKey(n)) vars[n] = null;
            if (Op(p, "=")) { int e = End(p + 1, "SET", true); if (run) vars[n] = Coerce(Scalar("SELECT " + Tr(p + 1, e)), ty); p = e; }
            if (!Op(p, ",")) return;
            p++;
        }
    }

    static object Coerce(object v, string ty)
    {
        if (v is DBNull) return null;
        if (ty == null || v == null) return v;
        if (ty.Contains("CHAR") || ty.Contains("TEXT")) { var s = Conv.Str(v); int n = Conv.Len(ty); return n > 0 && s.Length > n ? s[..n] : s; }
        return Conv.To(v, ty);
    }

    void Var(string n) { if (!vars.ContainsKey(n)) throw new SqlErr(137, $"Must declare the scalar variable \"{n}\".", 15); }

    // ---- running SQLite ----
    SqliteCommand Cmd(string sql)
    {
        var c = E.St.Conn(E.Db).CreateCommand(); c.CommandText = sql;
        foreach (var (n, pn) in used) c.Parameters.AddWithValue(pn, Conv.Db(vars[n]));
        used.Clear();
        return c;
    }
    object Scalar(string sql) { using var c = Cmd(sql); return c.ExecuteScalar(); }
    long NonQuery(string sql) { using var c = Cmd(sql); return c.ExecuteNonQuery(); }

    void Select(int a, int e)
    {
        using var c = Cmd("SELECT " + Tr(a, e));
        using var r = c.ExecuteReader();
        int n = r.FieldCount; var rows = new List<object[]>(); var decl = new string[n]; var names = new string[n];
        while (r.Read())
        {
            var row = new object[n]; r.GetValues(row);
            if (rows.Count == 0) for (int j = 0; j < n; j++) decl[j] = r.GetDataTypeName(j);
            rows.Add(row);
        }
        for (int j = 0; j < n; j++) { names[j] = r.GetName(j); if (rows.Count == 0) try { decl[j] = r.GetDataTypeName(j); } catch { } }
        E.W.Result(names, Enumerable.Range(0, n).Select(j => Conv.TypeOf(decl[j], rows, j)).ToArray(), rows);
        E.Done(0xC1, rows.Count, false);
    }

    /// <summary>Column name to declared type, in table order; the identity column is left out of "ins".</summary>
    (Dictionary<string, string> all, List<string> ins) Cols(string table)
    {
        var rows = E.St.Rows(E.Db, "SELECT name, type, pk FROM pragma_table_info(@p0)", table);
        if (rows.Count == 0 || table.StartsWith("__")) throw new SqlErr(208, $"Invalid object name '{table}'.");
        var all = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        foreach (var r in rows) all[(string)r[0]] = (string)r[1];
        return (all, rows.Where(r => !((string)r[1] == "INTEGER" && (long)r[2] == 1)).Select(r => (string)r[0]).ToList());
    }

    string Wrap(Dictionary<string, string> cols, string col, string expr) =>
        cols.TryGetValue(col, out var ty) ? $"TCONV({expr},'{ty}')" : throw new SqlErr(207, $"Invalid column name '{col}'.");

    /// <summary>SET a = x, b = y up to FROM/WHERE (or end); each value converted to its column type.</summary>
    string Assigns(string table, ref int j, int e)
    {
        var (cols, _) = Cols(table); var l = new List<string>();
        while (true)
        {
            var (col, k) = Name(j); Expect(k, "=");
            int x = Math.Min(End(k + 1, "SET", true, "FROM", "WHERE", "WHEN", "OUTPUT"), e);
            l.Add($"{Q(col)} = {Wrap(cols, col, Tr(k + 1, x))}");
            j = x; if (!Op(j, ",")) break; j++;
        }
        return string.Join(", ", l);
    }

    /// <summary>(cols) VALUES (..), (..) for table, values converted; j is just past INSERT [INTO] name.</summary>
    string InsertTail(string table, ref int j, int e, string from = null)
    {
        var (cols, ins) = Cols(table);
        var names = ins;
        if (Op(j, "(")) { int c = Close(j); names = Split(j + 1, c).Select(r => Name(r.Item1).Item1).ToList(); j = c + 1; }
        string cl = "(" + string.Join(", ", names.Select(Q)) + ")";
        if (K(j) == "DEFAULT") { j = e; return " DEFAULT VALUES"; }
        if (K(j) != "VALUES") { var rest = cl + " " + Tr(j, e); j = e; return rest; }
        j++;
        var groups = new List<string>();
        while (Op(j, "("))
        {
            int c = Close(j); var items = Split(j + 1, c);
            if (items.Count != names.Count) throw new SqlErr(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.", 15);
            groups.Add(string.Join(", ", items.Select((r, i) => Wrap(cols, names[i], Tr(r.Item1, r.Item2)))));
            j = c + 1; if (!Op(j, ",") || from != null) break; j++;
        }
        return from == null ? cl + " VALUES (" + string.Join("), (", groups) + ")" : $"{cl} SELECT {groups[0]} {from}";
    }

    void Dml(string k, int a, int e)
    {
        string sql; int cmd;
        if (k == "INSERT")
        {
            if (K(a) == "INTO") a++;
            var (tn, j) = Name(a); sql = $"INSERT INTO {Q(tn)} " + InsertTail(tn, ref j, e); cmd = 0xC3;
        }
        else if (k == "UPDATE")
        {
            var (tn, j) = Name(a); Expect(j, "SET"); j++;
            sql = $"UPDATE {Q(tn)} SET {Assigns(tn, ref j, e)} " + Tr(j, e); cmd = 0xC5;
        }
        else
        {
            if (K(a) == "FROM") a++;
            var (tn, j) = Name(a); Cols(tn); sql = $"DELETE FROM {Q(tn)} " + Tr(j, e); cmd = 0xC4;
        }
        E.Done(cmd, NonQuery(sql), true);
    }

    /// <summary>MERGE T [AS] A USING (SELECT ...) AS B ON ... WHEN MATCHED THEN UPDATE SET ... WHEN NOT MATCHED THEN INSERT ...</summary>
    void Merge(int a, int e)
    {
        if (K(a) == "INTO") a++;
        var (tn, j) = Name(a); string alias = tn;
        if (K(j) == "AS") j++;
        if (K(j) != "USING") { alias = t[j].S; j++; }
        Expect(j, "USING"); j++;
        string source;
        if (Op(j, "(")) { int c = Close(j); source = "(" + Tr(j + 1, c) + ")"; j = c + 1; }
        else { var (sn, k) = Name(j); source = Q(sn); j = k; }
        if (K(j) == "AS") j++;
        string sa = t[j++].S; Expect(j, "ON"); j++;
        int on = End(j, "", false, "WHEN"); string cond = Tr(j, on); j = on;
        string tgt = Q(tn) + (alias.Equals(tn, StringComparison.OrdinalIgnoreCase) ? "" : " AS " + Q(alias)), from = $"FROM {source} AS {Q(sa)}";
        string upd = null, ins = null, del = null;
        while (K(j) == "WHEN")
        {
            bool not = K(j + 1) == "NOT"; j += not ? 2 : 1; Expect(j, "MATCHED"); j++;
            bool bySource = false;
            // BY TARGET counts as plain NOT MATCHED. BY SOURCE is parsed, but every action after
            // it fails below as a syntax error, while SQL Server allows UPDATE or DELETE there.
            if (K(j) == "BY") { bySource = K(j + 1) == "SOURCE"; j += 2; }
            Expect(j, "THEN"); j++;
            int ce = End(j + 1, "UPDATE", false, "WHEN"); if (ce > e) ce = e;
            if (!not && K(j) == "UPDATE") { j++; Expect(j, "SET"); j++; upd = $"UPDATE {tgt} SET {Assigns(tn, ref j, ce)} {from} WHERE {cond}"; }
            else if (!not && K(j) == "DELETE") del = $"DELETE FROM {Q(tn)} WHERE rowid IN (SELECT {Q(alias)}.rowid FROM {tgt}, {source} AS {Q(sa)} WHERE {cond})";
            else if (not && !bySource && K(j) == "INSERT") { j++; ins = $"INSERT INTO {Q(tn)} " + InsertTail(tn, ref j, ce, $"{from} WHERE NOT EXISTS (SELECT 1 FROM {tgt} WHERE {cond})"); }
            else throw Syntax(j);
            j = ce;
        }
        if (j < e) throw Syntax(j);
        var saved = new Dictionary<string, string>(used, StringComparer.OrdinalIgnoreCase);
        long n = 0;
        // DELETE, UPDATE and INSERT run as separate statements in that order, and their counts are
        // summed. Unlike SQL Server's single MERGE, a target row matched by several source rows is
        // updated from one of them instead of failing, and earlier parts stay done if a later one
        // fails.
        foreach (var sql in new[] { del, upd, ins }.Where(x => x != null))
        {
            foreach (var kv in saved) used[kv.Key] = kv.Value;
            n += NonQuery(sql);
        }
        E.Done(0x117, n, true);
    }

    void Create(bool run, bool alter)
    {
        p++; string k = K(p);
        if (k == "DATABASE" && !alter)
        {
            var (n, e) = Name(p + 1); p = End(e, "");
            if (run) E.St.CreateDb(n);
        }
        else if (k == "TABLE")
        {
            var (n, j) = Name(p + 1);
            if (alter)
            {
                Expect(j, "ADD"); int e = End(j + 1, "");
                var defs = Split(j + 1, e); p = e;
                if (run) { Cols(n); foreach (var (x, y) in defs) NonQuery($"ALTER TABLE {Q(n)} ADD COLUMN {ColDef(x, y)}"); }
                return;
            }
            Expect(j, "("); int c = Close(j); p = End(c + 1, "");
            if (run)
            {
                if (n.StartsWith("__")) throw new SqlErr(102, $"Incorrect syntax near '{n}'.", 15);
                NonQuery($"CREATE TABLE {Q(n)} (" + string.Join(", ", Split(j + 1, c).Select(r => ColDef(r.Item1, r.Item2))) + ")");
            }
        }
        else if (k is "PROC" or "PROCEDURE" && !alter) CreateProc(run);
        else throw Syntax(p);
    }

    /// <summary>One column of CREATE TABLE / ALTER TABLE ADD in SQLite terms; text compares case-insensitively.</summary>
    string ColDef(int i, int e)
    {
        if (K(i) is "CONSTRAINT" or "PRIMARY" or "UNIQUE" or "FOREIGN" or "CHECK")
            return Tr(i, e).Replace(" NONCLUSTERED ", " ").Replace(" CLUSTERED ", " ");
        string name = t[i].S; int j = i + 1; string ty = TypeAt(ref j);
        bool ident = false, pk = false, nn = false; string def = "", extra = "";
        while (j < e)
        {
            switch (K(j))
            {
                // Seed and increment are skipped, and the column becomes an AUTOINCREMENT key
                // counting 1, 2, 3 whatever its declared type; SQL Server gives 100, 110, 120 for
                // IDENTITY(100,10).
                case "IDENTITY": ident = true; j++; if (Op(j, "(")) j = Close(j) + 1; break;
                case "PRIMARY": pk = true; j += 2; if (K(j) is "CLUSTERED" or "NONCLUSTERED") j++; break;
                case "NOT": Expect(j + 1, "NULL"); nn = true; j += 2; break;
                case "NULL": j++; break;
                // A COLLATE clause is skipped with its name. Text columns get NOCASE below
                // regardless, which folds ASCII letters only, where SQL Server applies the named
                // collation.
                case "CONSTRAINT": case "COLLATE": j += 2; break;
                case "UNIQUE": extra += " UNIQUE"; j++; break;
                case "DEFAULT":
                    j++;
                    if (Op(j, "(")) { int c = Close(j); def = " DEFAULT (" + Tr(j + 1, c) + ")"; j = c + 1; }
                    else { def = " DEFAULT " + Tr(j, j + 1); j++; }
                    break;
                default: throw Syntax(j);
            }
        }
        if (ident) return $"{Q(name)} INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL";
        return Q(name) + " " + ty + (ty.Contains("CHAR") || ty.Contains("TEXT") ? " COLLATE NOCASE" : "") + (pk ? " PRIMARY KEY" : "") + (nn ? " NOT NULL" : "") + def + extra;
    }

    void CreateProc(bool run)
    {
        var (n, j) = Name(p + 1);
        var ps = new List<string>();
        bool par = Op(j, "("); if (par) j++;
        while (j < t.Count && t[j].K == 'v')
        {
            string pn = t[j++].S; if (K(j) == "AS") j++;
            string ty = TypeAt(ref j), def = "";
            if (Op(j, "=")) { def = Tr(j + 1, j + 2); j += 2; }
            if (K(j) is "OUTPUT" or "OUT") j++;
            ps.Add($"{pn}\t{ty}\t{def}");
            if (!Op(j, ",")) break; j++;
        }
        if (par) { Expect(j, ")"); j++; }
        // Options after WITH are skipped and have no effect, unlike SQL Server, which applies
        // options such as RECOMPILE or EXECUTE AS.
        if (K(j) == "WITH") while (j < t.Count && K(j) != "AS") j++;
        Expect(j, "AS"); j++;
        string body = j < t.Count ? src[t[j].P..] : "";
        p = t.Count;
        if (!run) return;
        if (E.St.Rows(E.Db, "SELECT 1 FROM __procs WHERE name=@p0", n).Count > 0) throw new SqlErr(2714, $"There is already an object named '{n}' in the database.");
        E.St.Run(E.Db, "INSERT INTO __procs VALUES(@p0,@p1,@p2)", n, string.Join("\n", ps), body);
    }

    void Drop(bool run)
    {
        // When run, only PROC and PROCEDURE can be dropped; DROP TABLE and other kinds end in a
        // syntax error, while SQL Server drops them.
        string k = K(++p); p++;
        bool ifx = K(p) == "IF" && K(p + 1) == "EXISTS"; if (ifx) p += 2;
        var (n, e) = Name(p); p = e;
        if (!run) return;
        if (k is "PROC" or "PROCEDURE")
        {
            if (E.St.Run(E.Db, "DELETE FROM __procs WHERE name=@p0", n) == 0 && !ifx)
                throw new SqlErr(3701, $"Cannot drop the procedure '{n}', because it does not exist or you do not have permission.", 11);
        }
        else throw Syntax(p - 1);
    }

    object Value(ref int i)
    {
        var x = i < t.Count ? t[i++] : throw Syntax(i);
        if (x.K == 'v') { Var(x.S); return vars[x.S]; }
        return x.S;
    }

    void Backup(bool run)
    {
        p++; Expect(p, "DATABASE"); p++;
        string db = Conv.Str(Value(ref p)); Expect(p, "TO"); p++;
        string path = null, dev = null;
        if (K(p) == "DISK") { p++; Expect(p, "="); p++; path = Conv.Str(Value(ref p)); }
        else dev = Conv.Str(Value(ref p));
        p = End(p, "");
        if (!run) return;
        var found = E.St.Find(db ?? "") ?? throw new SqlErr(911, $"Database '{db}' does not exist. Make sure that the name is entered correctly.")
        { Then = new SqlErr(3013, "BACKUP DATABASE is terminating abnormally.") };
        if (dev != null)
            path = E.St.Rows("master", "SELECT phyname FROM __devs WHERE name=@p0", dev).Select(r => (string)r[0]).FirstOrDefault()
                ?? throw new SqlErr(3206, $"Backup device '{dev}' does not exist. To view existing backup devices, use the sys.backup_devices catalog view. To create a new backup device use either sp_addumpdevice or sys.sp_addumpdevice.")
                { Then = new SqlErr(3013, "BACKUP DATABASE is terminating abnormally.") };
        E.St.Backup(found, path);
    }

    void ExecStmt(bool run)
    {
        p++;
        if (p + 1 < t.Count && t[p].K == 'v' && Op(p + 1, "=")) p += 2;   // EXEC @ret = proc: the status is not kept
        var (n, j) = Name(p); int e = End(j, "EXEC"); p = e;
        if (!run) return;
        var args = new List<(string, object)>();
        foreach (var (a, b) in Split(j, e))
        {
            bool named = t[a].K == 'v' && Op(a + 1, "=");
            int x = named ? a + 2 : a, y = K(b - 1) is "OUTPUT" or "OUT" ? b - 1 : b;
            // OUTPUT is stripped and no value goes back to the caller's variable, unlike SQL
            // Server.
            args.Add((named ? t[a].S : null, y == x + 1 && t[x].K == 'i' ? t[x].S : Scalar("SELECT " + Tr(x, y))));
        }
        Call(n, args);
    }

    /// <summary>Runs a stored procedure (or one of the dump-device procedures) with its arguments.</summary>
    public void Call(string n, List<(string, object)> args)
    {
        string Arg(int i, string pn) => Conv.Str(args.FirstOrDefault(a => pn.Equals(a.Item1, StringComparison.OrdinalIgnoreCase)).Item2
            ?? (i < args.Count && args[i].Item1 == null ? args[i].Item2 : null));
        if (n.Equals("sp_addumpdevice", StringComparison.OrdinalIgnoreCase))
        {
            string ty = Arg(0, "@devtype"), dn = Arg(1, "@logicalname"), ph = Arg(2, "@physicalname");
            // Only disk devices are accepted; 'tape' and 'virtual_device', which SQL Server takes
            // as the message itself says, fail here with 15044.
            if (!"disk".Equals(ty, StringComparison.OrdinalIgnoreCase)) throw new SqlErr(15044, $"'{ty}' is an unknown device type. Use 'disk', 'tape', or 'virtual_device'.");
            if (dn == null || ph == null) throw new SqlErr(201, "Procedure or function 'sp_addumpdevice' expects parameter '@physicalname', which was not supplied.");
            if (E.St.Rows("master", "SELECT 1 FROM __devs WHERE name=@p0", dn).Count > 0) throw new SqlErr(15026, $"Logical device '{dn}' already exists.");
            E.St.Run("master", "INSERT INTO __devs VALUES(@p0,@p1)", dn, ph);
            return;
        }
        if (n.Equals("sp_dropdevice", StringComparison.OrdinalIgnoreCase))
        {
            string dn = Arg(0, "@logicalname");
            if (E.St.Run("master", "DELETE FROM __devs WHERE name=@p0", dn) == 0)
                throw new SqlErr(15012, $"Device '{dn}' does not exist. Use sp_helpdevice to show available devices.");
            return;
        }
        var row = E.St.Rows(E.Db, "SELECT params, body FROM __procs WHERE name=@p0", n).FirstOrDefault();
        if (row == null && n.StartsWith("sp_", StringComparison.OrdinalIgnoreCase)) row = E.St.Rows("master", "SELECT params, body FROM __procs WHERE name=@p0", n).FirstOrDefault();
        if (row == null) throw new SqlErr(2812, $"Could not find stored procedure '{n}'.");
        var ps = ((string)row[0]).Split('\n', StringSplitOptions.RemoveEmptyEntries).Select(l => l.Split('\t')).ToList();
        var v = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase); var ty2 = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        for (int i = 0; i < args.Count; i++)
        {
            var pr = args[i].Item1 == null ? (i < ps.Count ? ps[i] : throw new SqlErr(8144, $"Procedure or function {n} has too many arguments specified."))
                : ps.FirstOrDefault(x => x[0].Equals(args[i].Item1, StringComparison.OrdinalIgnoreCase)) ?? throw new SqlErr(8145, $"{args[i].Item1} is not a parameter for procedure {n}.");
            v[pr[0]] = Coerce(args[i].Item2, pr[1]);
        }
        foreach (var pr in ps)
        {
            ty2[pr[0]] = pr[1];
            if (v.ContainsKey(pr[0])) continue;
            if (pr[2] == "") throw new SqlErr(201, $"Procedure or function '{n}' expects parameter '{pr[0]}', which was not supplied.");
            v[pr[0]] = Coerce(E.St.Rows(E.Db, "SELECT " + pr[2])[0][0], pr[1]);
        }
        E.Depth++;
        try { new Exec(E, (string)row[1], v, ty2).All(); }
        finally { E.Depth--; }
    }

    // ---- expression translation to SQLite ----
    string Tr(int a, int b)
    {
        var sb = new StringBuilder(); int coll = -1;
        for (int i = a; i < b; i++)
        {
            var x = t[i];
            // SQLite NOCASE keeps trailing spaces, so 'a' = 'a ' is false here, while SQL Server
            // pads the shorter string and finds them equal.
            if (x.K == 'o' && x.S is "=" or "<>" or "!=" or "<" or ">" or "<=" or ">=" && i + 1 < b)
            {   // text compares case-insensitively, whatever the operands: mark the end of the right operand
                int k = i + 1;
                if (Op(k, "(")) k = Close(k);
                else if (t[k].K == 'i' && Op(k + 1, "(")) k = Close(k + 1);
                else if (t[k].K == 'o' || K(k) == "CASE") k = -1;
                else while (k + 2 < b && Op(k + 1, ".")) k += 2;
                if (k < b) coll = k;
            }
            switch (x.K)
            {
                case 's': sb.Append(Lit(x.S)); break;
                case 'n': sb.Append(x.S); break;
                case 'v':
                    Var(x.S);
                    if (!used.TryGetValue(x.S, out var pn)) used[x.S] = pn = "@v" + used.Count;
                    sb.Append(pn); break;
                // Two text columns joined with + go to SQLite as numeric addition, so 'ab' + 'cd'
                // taken from columns gives 0, where SQL Server concatenates.
                case 'o': sb.Append(x.S == "+" && (IsStr(i - 1) || IsStr(i + 1)) ? "||" : x.S); break;
                default: i = Ident(i, b, sb); break;
            }
            sb.Append(' ');
            if (coll >= 0 && i >= coll) { sb.Append("COLLATE NOCASE "); coll = -1; }
        }
        return sb.ToString();
    }

    bool IsStr(int i) => i >= 0 && i < t.Count && (t[i].K == 's' || (t[i].K == 'v' && vars.TryGetValue(t[i].S, out var v) && v is string));

    int Ident(int i, int b, StringBuilder sb)
    {
        string up = K(i);
        if (up != null && Op(i + 1, "("))
        {
            int c = Close(i + 1);
            var str = t.Skip(i + 2).Take(c - i - 2).Where(x => x.K == 's').Select(x => x.S).ToList();
            switch (up)
            {
                case "GETDATE": sb.Append(NowSql); return c;
                case "SERVERPROPERTY":
                    sb.Append(Lit(str.FirstOrDefault()?.ToUpperInvariant() switch
                    {
                        "MACHINENAME" or "SERVERNAME" => Environment.MachineName,
                        "PRODUCTVERSION" => "15.0.2000.5",
                        "COLLATION" => "SQL_Latin1_General_CP1_CI_AS",
                        _ => null
                    })); return c;
                case "OBJECT_ID":
                    {
                        string nm = str.FirstOrDefault() ?? ""; nm = nm[(nm.LastIndexOf('.') + 1)..].Trim('[', ']');
                        string ty = str.Count > 1 ? str[1].Trim().ToUpperInvariant() : null;
                        // Ids come from Objects, which numbers tables, then procedures, from 1000
                        // in name order. An object's id therefore changes when another is created
                        // before it, unlike SQL Server's fixed object ids.
                        var o = Objects().FirstOrDefault(r => nm.Equals((string)r[0], StringComparison.OrdinalIgnoreCase) && (ty == null || ty == (string)r[3]));
                        sb.Append(o == null ? "NULL" : Lit(o[1])); return c;
                    }
                case "ISNULL": sb.Append("IFNULL"); return i;
            }
            sb.Append(t[i].S); return i;
        }
        var parts = new List<Tok> { t[i] }; int j = i;
        while (j + 2 < b && Op(j + 1, "."))
            if (Op(j + 2, ".")) { parts.Add(null); j++; } else { parts.Add(t[j + 2]); j += 2; }
        string last = parts[^1]?.S.ToUpperInvariant(), prev = parts.Count > 1 ? parts[^2]?.S.ToUpperInvariant() : null;
        string sys = SysView(last, prev);
        if (sys != null) { sb.Append(sys); return j; }
        if (parts.Count >= 2 && (prev == "DBO" || prev == null)) { sb.Append(QI(parts[^1])); return j; }
        sb.Append(string.Join(".", parts.Select(QI)));
        return j;
    }

    static string QI(Tok x) => x == null ? "" : x.K == 'q' ? Q(x.S) : x.S;

    // ---- system views, built from the catalog as inline subqueries (names compare case-insensitively) ----
    static string Inline(string cols, List<object[]> rows)
    {
        var cs = cols.Split(',');
        var body = rows.Count == 0
            ? "SELECT " + string.Join(", ", cs.Select((_, i) => $"NULL AS column{i + 1}")) + " WHERE 0"
            : "VALUES " + string.Join(", ", rows.Select(r => "(" + string.Join(", ", r.Select(Lit)) + ")"));
        return "(SELECT " + string.Join(", ", cs.Select((c, i) => $"column{i + 1}" + (c.EndsWith('*') ? " COLLATE NOCASE AS " + c[..^1] : " AS " + c))) + $" FROM ({body}))";
    }

    /// <summary>User tables and procedures of the current database: name, id, xtype, type, type_desc.</summary>
    List<object[]> Objects()
    {
        var l = E.St.Rows(E.Db, "SELECT name, 'U', 'USER_TABLE' FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%' AND name NOT LIKE '\\_\\_%' ESCAPE '\\' ORDER BY name");
        l.AddRange(E.St.Rows(E.Db, "SELECT name, 'P', 'SQL_STORED_PROCEDURE' FROM __procs ORDER BY name"));
        return l.Select((r, i) => new object[] { r[0], (long)(1000 + i), r[1], r[1], r[2] }).ToList();
    }

    string SysView(string last, string prev)
    {
        if (last == "SYSDATABASES" || (prev == "SYS" && last == "DATABASES"))
            return Inline("name*,dbid,database_id,crdate,create_date,service_broker_guid*,state,state_desc,collation_name,filename",
                E.St.Rows("master", "SELECT name, dbid, dbid, crdate, crdate, upper(guid), 0, 'ONLINE', 'SQL_Latin1_General_CP1_CI_AS', name || '.sqlite' FROM __dbs ORDER BY dbid"));
        if (last == "SYSDEVICES" || (prev == "SYS" && last == "BACKUP_DEVICES"))
            return Inline("name*,phyname,physical_name,cntrltype,type,type_desc,status",
                E.St.Rows("master", "SELECT name, phyname, phyname, 2, 2, 'DISK', 16 FROM __devs ORDER BY name"));
        if (last == "SYSOBJECTS" || (prev == "SYS" && last == "OBJECTS"))
            return Inline("name*,id,xtype*,type*,type_desc,object_id", Objects().Select(r => new[] { r[0], r[1], r[2], r[3], r[4], r[1] }).ToList());
        if (prev == "INFORMATION_SCHEMA" && last == "COLUMNS")
        {
            var tabs = Objects().Where(r => (string)r[2] == "U").Select(r => (string)r[0]).ToList();
            var rows = new List<object[]>();
            foreach (var tb in tabs)
                foreach (var c in E.St.Rows(E.Db, "SELECT name, type, \"notnull\", dflt_value, cid FROM pragma_table_info(@p0)", tb))
                {
                    string ty = (string)c[1]; int par = ty.IndexOf('(');
                    string bare = (par < 0 ? ty : ty[..par]).ToLowerInvariant(); int len = Conv.Len(ty);
                    rows.Add(new object[] { E.Db, "dbo", tb, c[0], (long)c[4] + 1, c[3], (long)c[2] == 1 ? "NO" : "YES", bare == "integer" ? "int" : bare,
                        ty.Contains("(2147483647)") ? -1L : len > 0 && bare.Contains("char") ? len : null });
                }
            return Inline("TABLE_CATALOG*,TABLE_SCHEMA*,TABLE_NAME*,COLUMN_NAME*,ORDINAL_POSITION,COLUMN_DEFAULT,IS_NULLABLE,DATA_TYPE*,CHARACTER_MAXIMUM_LENGTH", rows);
        }
        return null;
    }
}
