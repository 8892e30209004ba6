// Stands in for SQL Server: one client connection speaking TDS 7.2 (prelogin without TLS, SQL login,
// SQL batches, RPC sp_executesql, transaction-manager requests) as Mono's SqlClient sends them.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn
{
    public sealed class TdsSession
    {
        const byte PktBatch = 0x01, PktRpc = 0x03, PktReply = 0x04, PktAttention = 0x06, PktTm = 0x0E,
                   PktLogin7 = 0x10, PktPrelogin = 0x12;
        const ushort DoneMore = 0x1, DoneError = 0x2, DoneCount = 0x10, DoneAttn = 0x20;
        internal static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

        readonly TcpClient client;
        readonly NetworkStream stream;
        readonly Settings settings;
        int packetSize = 4096;
        Engine engine;
        string database = "master";
        long transactionId;

        public TdsSession(TcpClient client, Settings settings)
        {
            this.client = client;
            this.stream = client.GetStream();
            this.settings = settings;
        }

        void Log(string s) { if (settings.Verbose) Console.WriteLine(s); }

        public void Run()
        {
            try
            {
                byte type; byte status;
                while (ReadMessage(out type, out status, out byte[] body))
                {
                    if ((status & 0x08) != 0 || (status & 0x10) != 0)
                    {
                        // RESETCONNECTION (a pooled connection reused)
                        if (engine != null) engine.Reset();
                        transactionId = 0;
                    }
                    switch (type)
                    {
                        case PktPrelogin: Prelogin(); break;
                        case PktLogin7: if (!Login(body)) return; break;
                        case PktBatch: Batch(body); break;
                        case PktRpc: Rpc(body); break;
                        case PktTm: TransactionManager(body); break;
                        // This reply only acknowledges the attention. Messages are handled one at
                        // a time, so the request it was meant to cancel has already been answered
                        // in full, and nothing is interrupted.
                        case PktAttention: var w = new TokenWriter(); w.Done(DoneAttn, 0, 0); Send(w); break;
                        default: Log("unknown packet type " + type); return;
                    }
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
            catch (Exception ex) { Console.Error.WriteLine("session: " + ex); }
            finally
            {
                if (engine != null) engine.Dispose();
                client.Close();
            }
        }

        bool ReadMessage(out byte type, out byte status, out byte[] body)
        {
            var ms = new MemoryStream();
            type = 0; status = 0; body = null;
            byte[] header = new byte[8];
            bool first = true;
            while (true)
            {
                if (!ReadFully(header, 8)) return false;
                if (first) { type = header[0]; status = header[1]; first = false; }
                int len = (header[2] << 8) | header[3];
                byte[] data = new byte[len - 8];
                if (!ReadFully(data, data.Length)) return false;
                ms.Write(data, 0, data.Length);
                if ((header[1] & 0x01) != 0) break;
            }
            body = ms.ToArray();
            return true;
        }

        bool ReadFully(byte[] buf, int count)
        {
            int off = 0;
            while (off < count)
            {
                int n = stream.Read(buf, off, count - off);
                if (n <= 0) return false;
                off += n;
            }
            return true;
        }

        void Send(TokenWriter w) { SendRaw(PktReply, w.ToArray()); }

        void SendRaw(byte type, byte[] data)
        {
            if (settings.Verbose) Log("send " + BitConverter.ToString(data));
            int max = packetSize - 8;
            int off = 0; byte id = 1;
            do
            {
                int n = Math.Min(max, data.Length - off);
                bool last = off + n >= data.Length;
                byte[] pkt = new byte[n + 8];
                pkt[0] = type; pkt[1] = (byte)(last ? 1 : 0);
                pkt[2] = (byte)((n + 8) >> 8); pkt[3] = (byte)(n + 8);
                pkt[6] = id++;
                Buffer.BlockCopy(data, off, pkt, 8, n);
                stream.Write(pkt, 0, pkt.Length);
                off += n;
            } while (off < data.Length);
            stream.Flush();
        }

        void Prelogin()
        {
            // options: VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off)
            var opts = new List<KeyValuePair<byte, byte[]>>
            {
                new KeyValuePair<byte, byte[]>(0, new byte[] { 9, 0, 0x13, 0x88, 0, 0 }),
                new KeyValuePair<byte, byte[]>(1, new byte[] { 2 }),
                new KeyValuePair<byte, byte[]>(2, new byte[] { 0 }),
                new KeyValuePair<byte, byte[]>(3, new byte[] { 0, 0, 0, 0 }),
                new KeyValuePair<byte, byte[]>(4, new byte[] { 0 }),
            };
            var ms = new MemoryStream();
            int offset = opts.Count * 5 + 1;
            foreach (var o in opts)
            {
                ms.WriteByte(o.Key);
                ms.WriteByte((byte)(offset >> 8)); ms.WriteByte((byte)offset);
                ms.WriteByte((byte)(o.Value.Length >> 8)); ms.WriteByte((byte)o.Value.Length);
                offset += o.Value.Length;
            }
            ms.WriteByte(0xFF);
            foreach (var o in opts) ms.Write(o.Value, 0, o.Value.Length);
            SendRaw(PktReply, ms.ToArray());
        }

        static string LoginString(byte[] b, int pos)
        {
            int off = BitConverter.ToUInt16(b, pos), len = BitConverter.ToUInt16(b, pos + 2);
            return Encoding.Unicode.GetString(b, off, len * 2);
        }

        bool Login(byte[] b)
        {
            int requested = BitConverter.ToInt32(b, 8);
            string user = LoginString(b, 40);
            int poff = BitConverter.ToUInt16(b, 44), plen = BitConverter.ToUInt16(b, 46);
            byte[] pw = new byte[plen * 2];
            for (int i = 0; i < pw.Length; i++)
            {
                byte x = (byte)(b[poff + i] ^ 0xA5);
                pw[i] = (byte)((x >> 4) | (x << 4));
            }
            string password = Encoding.Unicode.GetString(pw);
            string db = LoginString(b, 68);
            var w = new TokenWriter();
            string expected;
            if (!settings.Logins.TryGetValue(user, out expected) || expected != password)
            {
                w.Error(18456, 1, 14, "Login failed for user '" + user + "'.");
                w.Done(DoneError, 0, 0);
                Send(w);
                return false;
            }
            if (string.IsNullOrEmpty(db)) db = "master";
            try { engine = Engine.Open(settings, db); }
            catch (Exception ex)
            {
                w.Error(4060, 1, 11, "Cannot open database \"" + db + "\" requested by the login. " + ex.Message);
                w.Done(DoneError, 0, 0);
                Send(w);
                return false;
            }
            database = db;
            if (requested >= 512 && requested <= 32767) packetSize = requested;
            w.EnvChange(1, db, "master");
            w.EnvChangeBytes(7, Collation, new byte[0]);
            w.EnvChange(2, "us_english", "");
            w.EnvChange(4, packetSize.ToString(), "4096");
            // LOGINACK: interface, TDS 7.2, program name, version 9.0.5000
            var ack = new TokenWriter();
            ack.Byte(1);
            ack.Bytes(new byte[] { 0x72, 0x09, 0x00, 0x02 });
            ack.BVarChar("SQL Server stand-in");
            ack.Bytes(new byte[] { 9, 0, 0x13, 0x88 });
            byte[] a = ack.ToArray();
            w.Byte(0xAD); w.UShort(a.Length); w.Bytes(a);
            w.Done(0, 0, 0);
            Send(w);
            Log("login " + user + " db " + db);
            return true;
        }

        static int SkipAllHeaders(byte[] b)
        {
            if (b.Length >= 4)
            {
                int total = BitConverter.ToInt32(b, 0);
                if (total >= 4 && total <= b.Length) return total;
            }
            return 0;
        }

        void Batch(byte[] b)
        {
            int off = SkipAllHeaders(b);
            string sql = Encoding.Unicode.GetString(b, off, b.Length - off);
            Log("batch: " + sql);
            var w = new TokenWriter();
            engine.ExecuteBatch(sql, null, w, false);
            Send(w);
        }

        void Rpc(byte[] b)
        {
            var r = new TdsReader(b, SkipAllHeaders(b));
            int nameLen = r.UShort();
            string proc;
            if (nameLen == 0xFFFF) proc = "#" + r.UShort();
            else proc = r.Chars(nameLen);
            r.UShort(); // option flags
            var prms = new List<KeyValuePair<string, object>>();
            while (!r.End && r.Peek() != 0xFF && r.Peek() != 0x80)
            {
                string name = r.Chars(r.Byte());
                r.Byte(); // status
                object v = r.TypedValue();
                prms.Add(new KeyValuePair<string, object>(name, v));
            }
            var w = new TokenWriter();
            // Only sp_executesql is run, whether it is called by name or by its id 10. Any other
            // procedure, including ones SQL Server provides such as sp_prepare or sp_execute, gets
            // error 2812.
            if ((proc == "#10" || proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase)) && prms.Count > 0)
            {
                string sql = Convert.ToString(prms[0].Value);
                var named = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                // The second argument, the parameter declaration list, is skipped. Values
                // therefore keep the type they arrived with instead of being converted to the
                // declared types, as SQL Server does.
                for (int i = 2; i < prms.Count; i++) named[prms[i].Key.TrimStart('@')] = prms[i].Value;
                Log("rpc: " + sql + " | " + string.Join(", ", named.Keys));
                engine.ExecuteBatch(sql, named, w, true);
            }
            else
            {
                w.Error(2812, 62, 16, "Could not find stored procedure '" + proc + "'.");
                w.Done(DoneError, 0, 0);
            }
            Send(w);
        }

        void TransactionManager(byte[] b)
        {
            int off = SkipAllHeaders(b);
            int req = BitConverter.ToUInt16(b, off);
            var w = new TokenWriter();
            byte[] desc = BitConverter.GetBytes(transactionId);
            try
            {
                switch (req)
                {
                    case 5: // begin
                        engine.Begin();
                        transactionId = DateTime.UtcNow.Ticks;
                        w.EnvChangeBytes(8, BitConverter.GetBytes(transactionId), new byte[0]);
                        break;
                    case 7: // commit
                        engine.Commit();
                        w.EnvChangeBytes(9, new byte[0], desc);
                        transactionId = 0;
                        break;
                    case 8: // rollback
                        engine.Rollback();
                        w.EnvChangeBytes(10, new byte[0], desc);
                        transactionId = 0;
                        break;
                    // Any other request, including a save point, gets a plain success reply with
                    // no effect on the engine's transaction.
                    default: // distributed-transaction requests: nothing to do
                        break;
                }
                w.Done(0, 0, 0);
            }
            catch (Exception ex)
            {
                w.Error(3902, 1, 16, ex.Message);
                w.Done(DoneError, 0, 0);
            }
            Send(w);
        }
    }

    /// <summary>Reads RPC parameters.</summary>
    sealed class TdsReader
    {
        readonly byte[] b; int p;
        public TdsReader(byte[] b, int p) { this.b = b; this.p = p; }
        public bool End { get { return p >= b.Length; } }
        public byte Peek() { return b[p]; }
        public byte Byte() { return b[p++]; }
        public int UShort() { int v = BitConverter.ToUInt16(b, p); p += 2; return v; }
        public int Int() { int v = BitConverter.ToInt32(b, p); p += 4; return v; }
        public long Long() { long v = BitConverter.ToInt64(b, p); p += 8; return v; }
        public byte[] Take(int n) { var r = new byte[n]; Buffer.BlockCopy(b, p, r, 0, n); p += n; return r; }
        public string Chars(int n) { string s = Encoding.Unicode.GetString(b, p, n * 2); p += n * 2; return s; }

        byte[] Plp()
        {
            ulong total = BitConverter.ToUInt64(b, p); p += 8;
            if (total == ulong.MaxValue) return null;
            var ms = new MemoryStream();
            while (true)
            {
                int n = Int();
                if (n == 0) break;
                ms.Write(b, p, n); p += n;
            }
            return ms.ToArray();
        }

        public object TypedValue()
        {
            byte t = Byte();
            switch (t)
            {
                case 0x1F: return null;
                case 0x30: return (long)Byte();
                case 0x34: { long v = BitConverter.ToInt16(b, p); p += 2; return v; }
                case 0x38: return (long)Int();
                case 0x7F: return Long();
                case 0x32: return (long)(Byte() != 0 ? 1 : 0);
                case 0x3B: { double v = BitConverter.ToSingle(b, p); p += 4; return v; }
                case 0x3E: { double v = BitConverter.ToDouble(b, p); p += 8; return v; }
                case 0x3D: return DateTimeValue(8);
                case 0x3A: return DateTimeValue(4);
                case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x6E: case 0x24:
                    {
                        Byte(); // max length
                        int n = Byte();
                        if (n == 0) return null;
                        switch (t)
                        {
                            case 0x26: { long v = n == 1 ? b[p] : n == 2 ? BitConverter.ToInt16(b, p) : n == 4 ? BitConverter.ToInt32(b, p) : BitConverter.ToInt64(b, p); p += n; return v; }
                            case 0x68: return (long)(Byte() != 0 ? 1 : 0);
                            case 0x6D: { double v = n == 4 ? BitConverter.ToSingle(b, p) : BitConverter.ToDouble(b, p); p += n; return v; }
                            case 0x6F: return DateTimeValue(n);
                            case 0x6E:
                                {
                                    long m = n == 4 ? BitConverter.ToInt32(b, p) : ((long)BitConverter.ToInt32(b, p) << 32) | BitConverter.ToUInt32(b, p + 4);
                                    // Money arrives as a count of ten-thousandths, and here it
                                    // becomes a double. For example, 123450000 gives 12345.0. SQL
                                    // Server keeps it as an exact money value.
                                    p += n; return m / 10000.0;
                                }
                            default: return new Guid(Take(16)).ToString();
                        }
                    }
                case 0x6A: case 0x6C:
                    {
                        Byte(); Byte(); int scale = Byte();
                        int n = Byte();
                        if (n == 0) return null;
                        int sign = Byte();
                        var mag = new System.Numerics.BigInteger(Take(n - 1).Concat(new byte[] { 0 }).ToArray());
                        decimal d = (decimal)mag;
                        for (int i = 0; i < scale; i++) d /= 10;
                        // Decimal and numeric values are returned as double, so digits beyond
                        // double precision are lost. SQL Server keeps the exact value at its
                        // declared precision and scale.
                        return (double)(sign == 1 ? d : -d);
                    }
                case 0x28: { int n = Byte(); if (n == 0) return null; var x = Take(3); int days = x[0] | (x[1] << 8) | (x[2] << 16); return Engine.FormatDate(new DateTime(1, 1, 1).AddDays(days)); }
                case 0x2A:
                    {
                        int scale = Byte(); int n = Byte(); if (n == 0) return null;
                        var x = Take(n);
                        long time = 0; for (int i = n - 4; i >= 0; i--) time = (time << 8) | x[i];
                        for (int i = scale; i < 7; i++) time *= 10;
                        int days = x[n - 3] | (x[n - 2] << 8) | (x[n - 1] << 16);
                        return Engine.FormatDate(new DateTime(1, 1, 1).AddDays(days).AddTicks(time));
                    }
                case 0xA7: case 0xAF: case 0xE7: case 0xEF: case 0xA5: case 0xAD:
                    {
                        int max = UShort();
                        bool chars = t != 0xA5 && t != 0xAD;
                        if (chars) Take(5);
                        byte[] data;
                        if (max == 0xFFFF) data = Plp();
                        else { int n = UShort(); data = n == 0xFFFF ? null : Take(n); }
                        if (data == null) return null;
                        if (!chars) return data;
                        return t == 0xE7 || t == 0xEF ? Encoding.Unicode.GetString(data) : Encoding.GetEncoding(1252).GetString(data);
                    }
                case 0x22: case 0x23: case 0x63:
                    {
                        Int(); // max length
                        if (t != 0x22) Take(5);
                        int n = Int();
                        if (n == -1) return null;
                        byte[] data = Take(n);
                        if (t == 0x22) return data;
                        return t == 0x63 ? Encoding.Unicode.GetString(data) : Encoding.GetEncoding(1252).GetString(data);
                    }
                default:
                    throw new NotSupportedException("parameter type 0x" + t.ToString("X2"));
            }
        }

        object DateTimeValue(int n)
        {
            DateTime d;
            if (n == 4)
            {
                int days = BitConverter.ToUInt16(b, p), mins = BitConverter.ToUInt16(b, p + 2);
                d = new DateTime(1900, 1, 1).AddDays(days).AddMinutes(mins);
            }
            else
            {
                int days = BitConverter.ToInt32(b, p); uint ticks = BitConverter.ToUInt32(b, p + 4);
                d = new DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks * 10 / 3.0));
            }
            p += n;
            return Engine.FormatDate(d);
        }
    }

    /// <summary>Builds a reply message out of TDS tokens.</summary>
    public sealed class TokenWriter
    {
        readonly MemoryStream ms = new MemoryStream();
        public byte[] ToArray() { return ms.ToArray(); }
        public void Byte(int v) { ms.WriteByte((byte)v); }
        public void Bytes(byte[] v) { ms.Write(v, 0, v.Length); }
        public void UShort(int v) { Byte(v); Byte(v >> 8); }
        public void Int(int v) { Bytes(BitConverter.GetBytes(v)); }
        public void Long(long v) { Bytes(BitConverter.GetBytes(v)); }
        public void BVarChar(string s) { Byte(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public void UsVarChar(string s) { UShort(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

        public void EnvChange(int type, string newValue, string oldValue)
        {
            byte[] nv = Encoding.Unicode.GetBytes(newValue), ov = Encoding.Unicode.GetBytes(oldValue);
            Byte(0xE3); UShort(3 + nv.Length + ov.Length); Byte(type);
            Byte(newValue.Length); Bytes(nv); Byte(oldValue.Length); Bytes(ov);
        }

        public void EnvChangeBytes(int type, byte[] nv, byte[] ov)
        {
            Byte(0xE3); UShort(3 + nv.Length + ov.Length); Byte(type);
            Byte(nv.Length); Bytes(nv); Byte(ov.Length); Bytes(ov);
        }

        public void Done(ushort status, ushort curCmd, long rows) { Done(0xFD, status, curCmd, rows); }
        public void Done(int token, ushort status, ushort curCmd, long rows)
        {
            Byte(token); UShort(status); UShort(curCmd); Long(rows);
        }

        public void Error(int number, int state, int cls, string message)
        {
            var t = new TokenWriter();
            t.Int(number); t.Byte(state); t.Byte(cls); t.UsVarChar(message);
            t.BVarChar("127.0.0.1"); t.BVarChar(""); t.Int(1);
            byte[] a = t.ToArray();
            Byte(0xAA); UShort(a.Length); Bytes(a);
        }

        public void Plp(byte[] data)
        {
            Long(data.Length);
            if (data.Length > 0) { Int(data.Length); Bytes(data); }
            Int(0);
        }
    }
}
