// Stands in for the Jet/ACE OLE DB provider: the Jet expression functions Access SQL uses (IIf is SQLite's own),
// registered on each SQLite connection; and the ODBC pull Jet makes for `FROM t IN '' [ODBC;...]`.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;

namespace OleDbStandIn
{
    /// <summary>
    /// Supplies Jet's VBA expression functions as SQLite scalar functions. Each wrapper turns the
    /// SQLite values into long, double, string, byte[] or null, calls a lambda, and returns the
    /// result with True as -1 and dates as text. A thrown exception becomes a SQLite error that
    /// starts with the function name. Odbc copies a whole remote SQL Server table into a temporary
    /// SQLite table once, rather than reading the remote source on each query.
    /// </summary>
    internal static class JetFunctions
    {
        static object Arg(IntPtr argv, int i)
        {
            IntPtr v = Marshal.ReadIntPtr(argv, i * IntPtr.Size);
            switch (Native.sqlite3_value_type(v))
            {
                case Native.SQLITE_INTEGER: return Native.sqlite3_value_int64(v);
                case Native.SQLITE_FLOAT: return Native.sqlite3_value_double(v);
                case Native.SQLITE_TEXT: return Native.Str(Native.sqlite3_value_text(v), Native.sqlite3_value_bytes(v));
                case Native.SQLITE_BLOB: return Native.Bytes(Native.sqlite3_value_blob(v), Native.sqlite3_value_bytes(v));
                default: return null;
            }
        }

        static void Result(IntPtr ctx, object r)
        {
            if (r == null || r is DBNull) { Native.sqlite3_result_null(ctx); return; }
            if (r is bool b) { Native.sqlite3_result_int64(ctx, b ? -1 : 0); return; }
            if (r is int || r is long || r is short || r is byte) { Native.sqlite3_result_int64(ctx, Convert.ToInt64(r)); return; }
            if (r is double || r is float || r is decimal) { Native.sqlite3_result_double(ctx, Convert.ToDouble(r)); return; }
            if (r is DateTime d) r = AccessTypes.FormatDate(d);
            if (r is byte[] bl) { Native.sqlite3_result_blob(ctx, bl, bl.Length, Native.TRANSIENT); return; }
            var bytes = Encoding.UTF8.GetBytes(Convert.ToString(r, CultureInfo.InvariantCulture));
            Native.sqlite3_result_text(ctx, bytes, bytes.Length, Native.TRANSIENT);
        }

        static void Def(Engine e, string name, Func<object[], object> f) { Def(e, name, -1, f); }

        static void Def(Engine e, string name, int nArg, Func<object[], object> f)
        {
            e.CreateFunction(name, nArg, (ctx, argc, argv) =>
            {
                try
                {
                    var a = new object[argc];
                    for (int i = 0; i < argc; i++) a[i] = Arg(argv, i);
                    Result(ctx, f(a));
                }
                catch (Exception ex)
                {
                    var m = Encoding.UTF8.GetBytes(name + ": " + ex.Message);
                    Native.sqlite3_result_error(ctx, m, m.Length);
                }
            });
        }

        static bool Null(object o) { return o == null; }
        static string S(object o)
        {
            if (o == null) return null;
            if (o is double d) return d.ToString("R", CultureInfo.InvariantCulture);
            return Convert.ToString(o, CultureInfo.InvariantCulture);
        }
        static double D(object o)
        {
            if (o is long l) return l;
            if (o is double d) return d;
            if (o is string s)
            {
                double r;
                if (double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out r)) return r;
                DateTime dt;
                if (AccessTypes.TryParseDate(s, out dt)) return dt.ToOADate();
                throw new InvalidCastException("Data type mismatch in criteria expression.");
            }
            throw new InvalidCastException("Data type mismatch in criteria expression.");
        }
        static DateTime Dt(object o)
        {
            if (o is string s)
            {
                DateTime d;
                if (AccessTypes.TryParseDate(s, out d)) return d;
                throw new InvalidCastException("Data type mismatch in criteria expression.");
            }
            return DateTime.FromOADate(D(o));
        }
        static bool IsNum(object o)
        {
            if (o == null) return false;
            if (o is long || o is double) return true;
            double r;
            return o is string s && double.TryParse(s.Trim(), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out r) && s.Trim().Length > 0;
        }
        static long Round(object o)
        {
            return (long)Math.Round(D(o), MidpointRounding.ToEven);
        }

        static string Interval(object o) { return (S(o) ?? "").ToLowerInvariant(); }

        static readonly Dictionary<string, System.Text.RegularExpressions.Regex> likeCache = new Dictionary<string, System.Text.RegularExpressions.Regex>();

        /// <summary>Jet LIKE: * or % any run, ? or _ one character, # one digit, [abc] [a-z] [!abc] classes; no case.</summary>
        internal static bool Like(string value, string pattern, string escape = null)
        {
            if (!string.IsNullOrEmpty(escape))
            {
                // ESCAPE: the escaped character stands for itself (as a one-character class).
                var sbe = new StringBuilder();
                for (int i = 0; i < pattern.Length; i++)
                {
                    if (pattern[i] == escape[0] && i + 1 < pattern.Length) { sbe.Append('[').Append(pattern[i + 1]).Append(']'); i++; }
                    else sbe.Append(pattern[i]);
                }
                pattern = sbe.ToString();
            }
            System.Text.RegularExpressions.Regex re;
            lock (likeCache)
            {
                if (!likeCache.TryGetValue(pattern, out re))
                {
                    var sb = new StringBuilder("^");
                    for (int i = 0; i < pattern.Length; i++)
                    {
                        char c = pattern[i];
                        if (c == '*' || c == '%') sb.Append(".*");
                        else if (c == '?' || c == '_') sb.Append('.');
                        else if (c == '#') sb.Append("[0-9]");
                        else if (c == '[')
                        {
                            int close = pattern.IndexOf(']', i + 1);
                            if (close < 0) { sb.Append("\\["); continue; }
                            string cls = pattern.Substring(i + 1, close - i - 1);
                            if (cls.Length == 0) { sb.Append("\\[\\]"); i = close; continue; }
                            bool neg = cls[0] == '!';
                            if (neg) cls = cls.Substring(1);
                            var cb = new StringBuilder(neg ? "[^" : "[");
                            foreach (char ch in cls) cb.Append(ch == '-' ? "-" : System.Text.RegularExpressions.Regex.Escape(ch.ToString()).Replace("]", "\\]"));
                            sb.Append(cb).Append(']');
                            i = close;
                        }
                        else sb.Append(System.Text.RegularExpressions.Regex.Escape(c.ToString()));
                    }
                    sb.Append('$');
                    re = new System.Text.RegularExpressions.Regex(sb.ToString(), System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.Singleline | System.Text.RegularExpressions.RegexOptions.CultureInvariant);
                    if (likeCache.Count < 500) likeCache[pattern] = re;
                }
            }
            return re.IsMatch(value);
        }

        public static void Register(Engine e)
        {
            // X LIKE Y calls like(Y, X); Jet's wildcards (and ANSI ones) apply.
            Def(e, "like", 2, a => Null(a[0]) || Null(a[1]) ? null : (object)Like(S(a[1]), S(a[0])));
            Def(e, "like", 3, a => Null(a[0]) || Null(a[1]) ? null : (object)Like(S(a[1]), S(a[0]), S(a[2])));
            Def(e, "now", a => DateTime.Now);
            Def(e, "jet_date", a => DateTime.Today);
            Def(e, "jet_time", a => AccessTypes.FormatDate(new DateTime(1899, 12, 30) + DateTime.Now.TimeOfDay));
            Def(e, "nz", a => Null(a[0]) ? (a.Length > 1 ? a[1] : "") : a[0]);
            Def(e, "jet_isnull", a => a.Length > 1 ? (Null(a[0]) ? a[1] : a[0]) : (object)Null(a[0]));   // IsNull(x); ISNULL(x, y) as T-SQL
            Def(e, "isnumeric", a => IsNum(a[0]));
            Def(e, "isdate", a => { DateTime d; return a[0] is string s && AccessTypes.TryParseDate(s, out d); });
            // clng, cint and cbyte all round half to even into a long with no range check. VBA
            // raises Overflow outside the range of Long, Integer (-32,768 to 32,767) or Byte (0 to
            // 255).
            Def(e, "clng", a => Null(a[0]) ? null : (object)Round(a[0]));
            Def(e, "cint", a => Null(a[0]) ? null : (object)Round(a[0]));
            Def(e, "cbyte", a => Null(a[0]) ? null : (object)Round(a[0]));
            Def(e, "cdbl", a => Null(a[0]) ? null : (object)D(a[0]));
            // csng returns the full double without narrowing it to Single, unlike VBA's CSng.
            Def(e, "csng", a => Null(a[0]) ? null : (object)D(a[0]));
            Def(e, "ccur", a => Null(a[0]) ? null : (object)Math.Round(D(a[0]), 4));
            Def(e, "cdec", a => Null(a[0]) ? null : (object)D(a[0]));
            Def(e, "cbool", a => Null(a[0]) ? null : (object)(D(a[0]) != 0));
            Def(e, "cstr", a => S(a[0]));
            Def(e, "cdate", a => Null(a[0]) ? null : (object)Dt(a[0]));
            Def(e, "cvdate", a => Null(a[0]) ? null : (object)Dt(a[0]));
            Def(e, "datevalue", a => Null(a[0]) ? null : (object)Dt(a[0]).Date);
            Def(e, "val", a =>
            {
                string s = (S(a[0]) ?? "").Replace(" ", "");
                int i = 0;
                while (i < s.Length && (char.IsDigit(s[i]) || s[i] == '.' || (i == 0 && (s[i] == '-' || s[i] == '+')))) i++;
                double r;
                return double.TryParse(s.Substring(0, i), NumberStyles.Float, CultureInfo.InvariantCulture, out r) ? r : 0.0;
            });
            Def(e, "len", a => Null(a[0]) ? null : (object)(long)S(a[0]).Length);
            Def(e, "mid", a =>
            {
                if (Null(a[0])) return null;
                string s = S(a[0]);
                int start = (int)D(a[1]) - 1;
                if (start >= s.Length) return "";
                int len = a.Length > 2 ? (int)D(a[2]) : s.Length - start;
                return s.Substring(start, Math.Min(len, s.Length - start));
            });
            Def(e, "jet_left", a => Null(a[0]) ? null : S(a[0]).Substring(0, Math.Min((int)D(a[1]), S(a[0]).Length)));
            Def(e, "jet_right", a =>
            {
                if (Null(a[0])) return null;
                string s = S(a[0]);
                int n = Math.Min((int)D(a[1]), s.Length);
                return s.Substring(s.Length - n);
            });
            Def(e, "ucase", a => S(a[0])?.ToUpperInvariant());
            Def(e, "lcase", a => S(a[0])?.ToLowerInvariant());
            Def(e, "jet_trim", a => S(a[0])?.Trim(' '));
            Def(e, "jet_ltrim", a => S(a[0])?.TrimStart(' '));
            Def(e, "jet_rtrim", a => S(a[0])?.TrimEnd(' '));
            Def(e, "space", a => new string(' ', (int)D(a[0])));
            Def(e, "jet_string", a => new string((S(a[1]) ?? " ")[0], (int)D(a[0])));
            Def(e, "chr", a => ((char)(int)D(a[0])).ToString());
            Def(e, "asc", a => (long)(S(a[0]) ?? "\0")[0]);
            Def(e, "jet_str", a => Null(a[0]) ? null : (D(a[0]) >= 0 ? " " : "") + S(a[0]));
            Def(e, "jet_instr", a =>
            {
                int start = 1; object s1 = a[0], s2 = a.Length > 1 ? a[1] : null;
                if (a.Length >= 3) { start = (int)D(a[0]); s1 = a[1]; s2 = a[2]; }
                if (Null(s1) || Null(s2)) return null;
                // Only the start and the two strings are read. A compare argument is ignored, so
                // the search is always case-insensitive.
                int i = S(s1).IndexOf(S(s2), start - 1, StringComparison.OrdinalIgnoreCase);
                return (long)(i + 1);
            });
            Def(e, "jet_replace", a =>
            {
                if (Null(a[0])) return null;
                // Only the first three arguments are read. VBA's optional start, count and compare
                // arguments of Replace are ignored, and the search is ordinal, so it is
                // case-sensitive.
                string s = S(a[0]), find = S(a[1]) ?? "", with = S(a[2]) ?? "";
                if (find.Length == 0) return s;
                var sb = new StringBuilder();
                int i = 0;
                while (true)
                {
                    int j = s.IndexOf(find, i, StringComparison.Ordinal);
                    if (j < 0) { sb.Append(s, i, s.Length - i); break; }
                    sb.Append(s, i, j - i).Append(with);
                    i = j + find.Length;
                }
                return sb.ToString();
            });
            Def(e, "strcomp", a => (long)Math.Sign(string.Compare(S(a[0]), S(a[1]), a.Length > 2 && D(a[2]) == 0 ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase)));
            Def(e, "jet_int", a => Null(a[0]) ? null : (object)Math.Floor(D(a[0])));
            Def(e, "fix", a => Null(a[0]) ? null : (object)Math.Truncate(D(a[0])));
            Def(e, "sgn", a => (long)Math.Sign(D(a[0])));
            Def(e, "sqr", a => Math.Sqrt(D(a[0])));
            Def(e, "jet_round", a => Null(a[0]) ? null : (object)Math.Round(D(a[0]), a.Length > 1 ? (int)D(a[1]) : 0, MidpointRounding.ToEven));
            Def(e, "year", a => Null(a[0]) ? null : (object)(long)Dt(a[0]).Year);
            Def(e, "month", a => Null(a[0]) ? null : (object)(long)Dt(a[0]).Month);
            Def(e, "day", a => Null(a[0]) ? null : (object)(long)Dt(a[0]).Day);
            Def(e, "hour", a => Null(a[0]) ? null : (object)(long)Dt(a[0]).Hour);
            Def(e, "minute", a => Null(a[0]) ? null : (object)(long)Dt(a[0]).Minute);
            Def(e, "second", a => Null(a[0]) ? null : (object)(long)Dt(a[0]).Second);
            // Only the date is read. A firstdayofweek argument is ignored, so Sunday always gives
            // 1, as with VBA's default.
            Def(e, "weekday", a => Null(a[0]) ? null : (object)(long)((int)Dt(a[0]).DayOfWeek + 1));
            Def(e, "dateserial", a => new DateTime((int)D(a[0]), 1, 1).AddMonths((int)D(a[1]) - 1).AddDays((int)D(a[2]) - 1));
            Def(e, "dateadd", a =>
            {
                if (Null(a[2])) return null;
                DateTime d = Dt(a[2]); double n = D(a[1]);
                switch (Interval(a[0]))
                {
                    case "yyyy": return d.AddYears((int)n);
                    case "q": return d.AddMonths((int)n * 3);
                    case "m": return d.AddMonths((int)n);
                    case "ww": return d.AddDays(7 * n);
                    case "h": return d.AddHours(n);
                    case "n": return d.AddMinutes(n);
                    case "s": return d.AddSeconds(n);
                    default: return d.AddDays(n); // d, y, w
                }
            });
            Def(e, "datediff", a =>
            {
                if (Null(a[1]) || Null(a[2])) return null;
                DateTime d1 = Dt(a[1]), d2 = Dt(a[2]);
                switch (Interval(a[0]))
                {
                    case "yyyy": return (long)(d2.Year - d1.Year);
                    case "q": return (long)((d2.Year - d1.Year) * 4 + (d2.Month - 1) / 3 - (d1.Month - 1) / 3);
                    case "m": return (long)((d2.Year - d1.Year) * 12 + d2.Month - d1.Month);
                    case "ww": return (long)Math.Floor((d2.Date - d1.Date).TotalDays / 7);
                    case "h": return (long)Math.Floor((new DateTime(d2.Year, d2.Month, d2.Day, d2.Hour, 0, 0) - new DateTime(d1.Year, d1.Month, d1.Day, d1.Hour, 0, 0)).TotalHours);
                    case "n": return (long)Math.Floor((d2.AddSeconds(-d2.Second) - d1.AddSeconds(-d1.Second)).TotalMinutes);
                    case "s": return (long)(d2 - d1).TotalSeconds;
                    // "w" falls through to this branch and counts days. VBA's DateDiff counts
                    // weeks for "w".
                    default: return (long)(d2.Date - d1.Date).TotalDays;
                }
            });
            Def(e, "jet_format", a =>
            {
                if (Null(a[0])) return null;
                string fmt = a.Length > 1 ? S(a[1]) : "";
                object v = a[0];
                DateTime d;
                if (v is string s && !IsNum(v) && AccessTypes.TryParseDate(s, out d)) v = d;
                else if (IsNum(v)) v = D(v);
                return Microsoft.VisualBasic.Strings.Format(v, fmt);
            });
        }
    }

    /// <summary>Jet's ODBC link for `FROM t IN '' [ODBC;Driver={SQL Server};Server=...;Database=...;...]`:
    /// the remote table is read through SqlClient into a temporary table of the same name.</summary>
    internal static class Odbc
    {
        public static void Fetch(Engine engine, AccessSql.OdbcSource src)
        {
            var b = new DbConnectionStringBuilder { ConnectionString = src.ConnectString };
            var sb = new System.Data.SqlClient.SqlConnectionStringBuilder();
            object v;
            // Only Server, Database, UID, PWD and Trusted_Connection are read. Driver and all
            // other keys are ignored, and SqlClient is always used, so only SQL Server sources can
            // be reached, unlike Jet, which uses whatever ODBC driver is named.
            if (b.TryGetValue("Server", out v)) sb.DataSource = v.ToString();
            if (b.TryGetValue("Database", out v)) sb.InitialCatalog = v.ToString();
            if (b.TryGetValue("UID", out v)) sb.UserID = v.ToString();
            if (b.TryGetValue("PWD", out v)) sb.Password = v.ToString();
            if (b.TryGetValue("Trusted_Connection", out v) && (string.Equals(v.ToString(), "yes", StringComparison.OrdinalIgnoreCase) || string.Equals(v.ToString(), "true", StringComparison.OrdinalIgnoreCase)))
                sb.IntegratedSecurity = true;
            sb.ConnectTimeout = 15;
            var table = new DataTable();
            try
            {
                using (var cn = new System.Data.SqlClient.SqlConnection(sb.ConnectionString))
                using (var cmd = new System.Data.SqlClient.SqlCommand("SELECT * FROM [" + src.RemoteTable.Replace("]", "]]") + "]", cn))
                {
                    cn.Open();
                    using (var r = cmd.ExecuteReader()) table.Load(r);
                }
            }
            catch (Exception ex) when (ex is System.Data.SqlClient.SqlException || ex is InvalidOperationException || ex is ArgumentException || ex is PlatformNotSupportedException || ex is NotImplementedException)
            {
                throw new SqliteException("ODBC--connection to '" + src.ConnectString + "' failed. (" + ex.Message + ")");
            }
            engine.Execute("DROP TABLE IF EXISTS temp." + Engine.Q(src.Table), null, false);
            var defs = table.Columns.Cast<DataColumn>().Select(c => Engine.Q(c.ColumnName) + " " + AccessSql.DeclFor(c.DataType));
            engine.Execute("CREATE TEMP TABLE " + Engine.Q(src.Table) + " (" + string.Join(", ", defs) + ")", null, false);
            string ins = "INSERT INTO temp." + Engine.Q(src.Table) + " VALUES (" + string.Join(", ", table.Columns.Cast<DataColumn>().Select(c => "?")) + ")";
            foreach (DataRow row in table.Rows) engine.Execute(ins, row.ItemArray, false);
        }
    }
}
