// Stands in for the Jet/ACE OLE DB provider: Access (Jet) data types over SQLite storage. Declared column types
// keep their Access names in the SQLite file (text(20), long, counter->INTEGER, bit, datetime, double, memo, ...);
// values are read back as the .NET types the Jet provider gives. Dates are stored as 'yyyy-MM-dd HH:mm:ss'.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace OleDbStandIn
{
    internal static class AccessTypes
    {
        internal struct Info
        {
            public Type Type;
            public int OleDbType;
            public int Size;      // character length for text, 0 for memo/other
            public bool IsLong;   // memo / OLE object
        }

        // OLE DB type numbers (DBTYPE_*) as the provider reports them in DATA_TYPE / ProviderType.
        internal const int T_SmallInt = 2, T_Integer = 3, T_Single = 4, T_Double = 5, T_Currency = 6, T_Date = 7,
            T_Boolean = 11, T_UnsignedTinyInt = 17, T_BigInt = 20, T_Guid = 72, T_Binary = 128, T_WChar = 130, T_Numeric = 131;

        static Info I(Type t, int o, int size = 0, bool isLong = false) { return new Info { Type = t, OleDbType = o, Size = size, IsLong = isLong }; }

        public static string BaseName(string decl, out int size)
        {
            size = 0;
            string d = (decl ?? "").Trim();
            int paren = d.IndexOf('(');
            string name = paren >= 0 ? d.Substring(0, paren) : d;
            if (paren >= 0)
            {
                int close = d.IndexOf(')', paren);
                string arg = close > paren ? d.Substring(paren + 1, close - paren - 1) : "";
                int comma = arg.IndexOf(',');
                if (comma >= 0) arg = arg.Substring(0, comma);
                int.TryParse(arg.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out size);
            }
            name = name.Trim();
            int sp = name.IndexOf(' ');
            if (sp >= 0) name = name.Substring(0, sp);
            return name.ToLowerInvariant();
        }

        public static Info FromDecl(string decl)
        {
            int size;
            switch (BaseName(decl, out size))
            {
                case "counter": case "autoincrement": case "identity": case "integer": case "int": case "long":
                case "int4": case "integer4": case "mediumint":
                    return I(typeof(int), T_Integer);
                case "bigint": case "int8": case "integer8":
                    return I(typeof(long), T_BigInt);
                case "byte": case "tinyint": case "integer1":
                    return I(typeof(byte), T_UnsignedTinyInt);
                case "smallint": case "short": case "integer2": case "int2":
                    return I(typeof(short), T_SmallInt);
                case "double": case "float": case "float8": case "number": case "ieeedouble":
                    return I(typeof(double), T_Double);
                case "single": case "real": case "float4": case "ieeesingle":
                    return I(typeof(float), T_Single);
                case "currency": case "money": case "smallmoney":
                    return I(typeof(decimal), T_Currency);
                case "decimal": case "numeric": case "dec":
                    return I(typeof(decimal), T_Numeric);
                case "bit": case "yesno": case "logical": case "logical1": case "boolean": case "bool":
                    return I(typeof(bool), T_Boolean);
                case "datetime": case "date": case "time": case "timestamp": case "smalldatetime": case "datetime2":
                    return I(typeof(DateTime), T_Date);
                case "text": case "char": case "varchar": case "nvarchar": case "nchar": case "string": case "alphanumeric":
                case "character": case "varying":
                    if (size <= 0 && BaseName(decl, out size) == "text" && (decl ?? "").IndexOf('(') < 0) return I(typeof(string), T_WChar, 255);
                    if (size <= 0) return I(typeof(string), T_WChar, 0, true);   // varchar(MAX)
                    return I(typeof(string), T_WChar, size);
                case "memo": case "longtext": case "longchar": case "note": case "ntext": case "clob": case "hyperlink":
                    return I(typeof(string), T_WChar, 0, true);
                case "oleobject": case "longbinary": case "general": case "image": case "blob": case "binary": case "varbinary":
                    return I(typeof(byte[]), T_Binary, 0, true);
                case "guid": case "uniqueidentifier":
                    return I(typeof(Guid), T_Guid);
            }
            return I(typeof(string), T_WChar, 0, true);
        }

        static readonly Regex CanonicalDate = new Regex(@"^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}$", RegexOptions.Compiled);

        /// <summary>Type of an expression column (no declared type), from the values it holds.</summary>
        public static Info FromValues(List<object[]> rows, int c)
        {
            bool anyLong = false, anyDouble = false, anyText = false, anyBlob = false, allDates = true, big = false, any = false;
            foreach (var r in rows)
            {
                object v = r[c];
                if (v is DBNull) continue;
                any = true;
                if (v is long l) { anyLong = true; if (l > int.MaxValue || l < int.MinValue) big = true; }
                else if (v is double) anyDouble = true;
                else if (v is string s) { anyText = true; if (!CanonicalDate.IsMatch(s)) allDates = false; }
                else if (v is byte[]) anyBlob = true;
            }
            if (!any) return I(typeof(string), T_WChar, 0, true);
            if (anyBlob) return I(typeof(byte[]), T_Binary, 0, true);
            if (anyText) return allDates && !anyLong && !anyDouble ? I(typeof(DateTime), T_Date) : I(typeof(string), T_WChar, 0, true);
            if (anyDouble) return I(typeof(double), T_Double);
            return big ? I(typeof(long), T_BigInt) : I(typeof(int), T_Integer);
        }

        public static string FormatDate(DateTime d)
        {
            // Only whole seconds are kept, so any fraction of a second in the DateTime is lost
            // when it is written and read back; Jet itself keeps a Date/Time value as a double
            // count of days, the same OLE Automation form that Convert reads with FromOADate, so a
            // fraction of a second can survive there.
            return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
        }

        static readonly string[] DateFormats =
        {
            "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF",
            "yyyy-MM-dd HH:mm", "yyyy-MM-ddTHH:mm:ss.FFFFFFFK", "yyyy-MM-dd HH:mm:ss.FFFFFFFK",
        };

        public static bool TryParseDate(string s, out DateTime d)
        {
            s = s.Trim();
            if (DateTime.TryParseExact(s, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, out d)) return true;
            // Jet reads #m/d/yyyy# (US order) in SQL text.
            if (DateTime.TryParse(s, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, out d)) return true;
            if (DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, out d)) return true;
            return false;
        }

        public static object Convert(object raw, Type t)
        {
            if (raw is DBNull || raw == null) return DBNull.Value;
            try
            {
                if (t == typeof(string))
                {
                    if (raw is string) return raw;
                    if (raw is double dd) return dd.ToString("R", CultureInfo.InvariantCulture);
                    if (raw is byte[] bb) return Encoding.UTF8.GetString(bb);
                    return System.Convert.ToString(raw, CultureInfo.InvariantCulture);
                }
                if (t == typeof(bool))
                {
                    if (raw is long l) return l != 0;
                    if (raw is double d) return d != 0;
                    if (raw is string s)
                    {
                        double n;
                        if (double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out n)) return n != 0;
                        return string.Equals(s.Trim(), "true", StringComparison.OrdinalIgnoreCase) || string.Equals(s.Trim(), "yes", StringComparison.OrdinalIgnoreCase);
                    }
                    return raw;
                }
                if (t == typeof(DateTime))
                {
                    if (raw is string s)
                    {
                        DateTime d;
                        return TryParseDate(s, out d) ? (object)d : raw;
                    }
                    if (raw is double dd) return DateTime.FromOADate(dd);
                    if (raw is long ll) return DateTime.FromOADate(ll);
                    return raw;
                }
                if (t == typeof(byte[]))
                {
                    if (raw is string s) return Encoding.UTF8.GetBytes(s);
                    return raw;
                }
                if (t == typeof(Guid))
                {
                    if (raw is string s) return new Guid(s);
                    if (raw is byte[] b && b.Length == 16) return new Guid(b);
                    return raw;
                }
                if (raw is string str)
                {
                    if (str.Trim().Length == 0) return raw;
                    return System.Convert.ChangeType(double.Parse(str, NumberStyles.Float, CultureInfo.InvariantCulture), t, CultureInfo.InvariantCulture);
                }
                if (t == typeof(int) && raw is double d2 && (d2 > int.MaxValue || d2 < int.MinValue)) return raw;
                return System.Convert.ChangeType(raw, t, CultureInfo.InvariantCulture);
            }
            catch (Exception)
            {
                return raw;
            }
        }
    }
}
