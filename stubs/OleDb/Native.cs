// Stands in for the Jet/ACE OLE DB provider and ADOX/ADODB: the SQLite engine underneath (the system's
// libsqlite3, called through P/Invoke). Every .mdb/.accdb the project opens is a SQLite file here.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace OleDbStandIn
{
    internal static class Native
    {
        const string Lib = "sqlite3"; // mapped to libsqlite3.so.0 by Mono's dllmap (and by OleDbStandIn.dll.config)

        public const int SQLITE_OK = 0, SQLITE_ROW = 100, SQLITE_DONE = 101;
        public const int SQLITE_INTEGER = 1, SQLITE_FLOAT = 2, SQLITE_TEXT = 3, SQLITE_BLOB = 4, SQLITE_NULL = 5;
        public const int OPEN_READWRITE = 0x2, OPEN_CREATE = 0x4, OPEN_FULLMUTEX = 0x10000;
        public const int SQLITE_UTF8 = 1;
        public static readonly IntPtr TRANSIENT = new IntPtr(-1);

        [DllImport(Lib)] public static extern int sqlite3_open_v2(byte[] filename, out IntPtr db, int flags, IntPtr vfs);
        [DllImport(Lib)] public static extern int sqlite3_close_v2(IntPtr db);
        [DllImport(Lib)] public static extern IntPtr sqlite3_errmsg(IntPtr db);
        [DllImport(Lib)] public static extern int sqlite3_busy_timeout(IntPtr db, int ms);
        [DllImport(Lib)] public static extern int sqlite3_prepare_v2(IntPtr db, IntPtr sql, int nByte, out IntPtr stmt, out IntPtr tail);
        [DllImport(Lib)] public static extern int sqlite3_step(IntPtr stmt);
        [DllImport(Lib)] public static extern int sqlite3_finalize(IntPtr stmt);
        [DllImport(Lib)] public static extern int sqlite3_bind_parameter_count(IntPtr stmt);
        [DllImport(Lib)] public static extern int sqlite3_bind_null(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern int sqlite3_bind_int64(IntPtr stmt, int i, long v);
        [DllImport(Lib)] public static extern int sqlite3_bind_double(IntPtr stmt, int i, double v);
        [DllImport(Lib)] public static extern int sqlite3_bind_text(IntPtr stmt, int i, byte[] v, int n, IntPtr destructor);
        [DllImport(Lib)] public static extern int sqlite3_bind_blob(IntPtr stmt, int i, byte[] v, int n, IntPtr destructor);
        [DllImport(Lib)] public static extern int sqlite3_column_count(IntPtr stmt);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_name(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_decltype(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_table_name(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_origin_name(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_database_name(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern int sqlite3_column_type(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern long sqlite3_column_int64(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern double sqlite3_column_double(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_text(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_blob(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern int sqlite3_column_bytes(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern int sqlite3_changes(IntPtr db);
        [DllImport(Lib)] public static extern int sqlite3_total_changes(IntPtr db);
        [DllImport(Lib)] public static extern int sqlite3_table_column_metadata(IntPtr db, byte[] dbName, byte[] table, byte[] column,
            out IntPtr declType, out IntPtr collSeq, out int notNull, out int primaryKey, out int autoInc);

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void FuncCallback(IntPtr ctx, int argc, IntPtr argv);
        [DllImport(Lib)] public static extern int sqlite3_create_function_v2(IntPtr db, byte[] name, int nArg, int eTextRep, IntPtr app,
            FuncCallback xFunc, IntPtr xStep, IntPtr xFinal, IntPtr xDestroy);
        [DllImport(Lib)] public static extern int sqlite3_value_type(IntPtr v);
        [DllImport(Lib)] public static extern long sqlite3_value_int64(IntPtr v);
        [DllImport(Lib)] public static extern double sqlite3_value_double(IntPtr v);
        [DllImport(Lib)] public static extern IntPtr sqlite3_value_text(IntPtr v);
        [DllImport(Lib)] public static extern int sqlite3_value_bytes(IntPtr v);
        [DllImport(Lib)] public static extern IntPtr sqlite3_value_blob(IntPtr v);
        [DllImport(Lib)] public static extern void sqlite3_result_null(IntPtr ctx);
        [DllImport(Lib)] public static extern void sqlite3_result_int64(IntPtr ctx, long v);
        [DllImport(Lib)] public static extern void sqlite3_result_double(IntPtr ctx, double v);
        [DllImport(Lib)] public static extern void sqlite3_result_text(IntPtr ctx, byte[] v, int n, IntPtr destructor);
        [DllImport(Lib)] public static extern void sqlite3_result_blob(IntPtr ctx, byte[] v, int n, IntPtr destructor);
        [DllImport(Lib)] public static extern void sqlite3_result_error(IntPtr ctx, byte[] msg, int n);

        public static byte[] Utf8z(string s)
        {
            if (s == null) return null;
            var b = Encoding.UTF8.GetBytes(s);
            var r = new byte[b.Length + 1];
            Buffer.BlockCopy(b, 0, r, 0, b.Length);
            return r;
        }

        public static string Str(IntPtr p)
        {
            if (p == IntPtr.Zero) return null;
            int n = 0;
            while (Marshal.ReadByte(p, n) != 0) n++;
            var b = new byte[n];
            Marshal.Copy(p, b, 0, n);
            return Encoding.UTF8.GetString(b);
        }

        public static string Str(IntPtr p, int n)
        {
            if (p == IntPtr.Zero) return n == 0 ? "" : null;
            var b = new byte[n];
            Marshal.Copy(p, b, 0, n);
            return Encoding.UTF8.GetString(b);
        }

        public static byte[] Bytes(IntPtr p, int n)
        {
            var b = new byte[n];
            if (n > 0) Marshal.Copy(p, b, 0, n);
            return b;
        }
    }
}
