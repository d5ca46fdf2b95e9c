// Stands in for SQL Server: one client connection. It reads TDS messages (pre-login without
// encryption, SQL login, SQL batches, RPC calls such as sp_executesql, attention) and writes the
// answers as TDS tokens: result sets with column metadata (and browse-mode key and base-table
// information for SqlCommandBuilder), row counts, and errors as SQL errors.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Numerics;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    partial class Session
    {
        static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        readonly TcpClient client;
        readonly Stream net;
        readonly int spid;
        MemoryStream o = new MemoryStream();
        string loginDb = "master", db, bulkTable;
        SqliteConnection conn;
        bool fmtOnly, browse, noCount, inProc;
        Dictionary<string, object> vars = new Dictionary<string, object>();

        public Session(TcpClient c, int spid) { client = c; net = c.GetStream(); this.spid = spid; }

        public void Run()
        {
            try
            {
                while (true)
                {
                    byte[] data = Read(out byte type, out byte status);
                    if (data == null) return;
                    o = new MemoryStream();
                    try
                    {
                        // A pooled connection taken up again starts over in its login database.
                        if ((status & 0x18) != 0 && db != null) { UseDb(loginDb, false); fmtOnly = browse = noCount = false; }
                        switch (type)
                        {
                            case 0x12: PreLogin(); break;
                            case 0x10: Login(data); break;
                            case 0x01: Batch(Encoding.Unicode.GetString(data, Hdr(data), data.Length - Hdr(data)), null); break;
                            case 0x03: Rpc(data); break;
                            case 0x06: Done(0x20, 0, 0); break;
                            case 0x07: BulkLoad(data); break;
                            case 0x0E: TransactionRequest(data); break;
                            default: throw new SqlError(50000, "Unsupported TDS request type " + type + ".");
                        }
                    }
                    catch (Exception e) when (!(e is IOException))
                    {
                        o = new MemoryStream();
                        Error(Map(e));
                        if (inProc) { W1(0xFE); W2(2); W2(0); W8(0); inProc = false; }
                        else Done(2, 0, 0);
                    }
                    Send();
                }
            }
            catch (Exception e) when (e is IOException || e is SocketException || e is ObjectDisposedException) { }
            finally { conn?.Dispose(); client.Close(); }
        }

        // ---- packets and token writing ----

        byte[] Read(out byte type, out byte status)
        {
            var body = new MemoryStream();
            type = status = 0;
            for (bool first = true; ; first = false)
            {
                var h = new byte[8];
                if (!Fill(h)) return null;
                if (first) { type = h[0]; status = h[1]; }
                var p = new byte[(h[2] << 8 | h[3]) - 8];
                if (!Fill(p)) return null;
                body.Write(p, 0, p.Length);
                if ((h[1] & 1) != 0) return body.ToArray();
            }
        }

        bool Fill(byte[] b)
        {
            for (int n = 0, r; n < b.Length; n += r)
                if ((r = net.Read(b, n, b.Length - n)) <= 0) return false;
            return true;
        }

        void Send()
        {
            var all = o.ToArray();
            int pos = 0;
            byte id = 1;
            do
            {
                int n = Math.Min(4096 - 8, all.Length - pos);
                // Replies are cut into packets of at most 4096 bytes whatever packet size the
                // client asked for, and the login sends no packet-size change, while SQL Server
                // uses the size agreed at login.
                var h = new byte[] { 4, (byte)(pos + n >= all.Length ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), (byte)(spid >> 8), (byte)spid, id++, 0 };
                net.Write(h, 0, 8);
                net.Write(all, pos, n);
                pos += n;
            } while (pos < all.Length);
        }

        static int Hdr(byte[] d) => BitConverter.ToInt32(d, 0);
        static int U16(byte[] d, int p) => d[p] | d[p + 1] << 8;
        void W1(int v) => o.WriteByte((byte)v);
        void W2(int v) { W1(v); W1(v >> 8); }
        void W4(int v) => o.Write(BitConverter.GetBytes(v), 0, 4);
        void W8(long v) => o.Write(BitConverter.GetBytes(v), 0, 8);
        void WB(byte[] b) => o.Write(b, 0, b.Length);
        void BVar(string s) { W1(s.Length); WB(Encoding.Unicode.GetBytes(s)); }
        void UsVar(string s) { W2(s.Length); WB(Encoding.Unicode.GetBytes(s)); }

        // A token whose body is preceded by its two-byte length.
        void Tok(int token, Action body)
        {
            W1(token);
            long at = o.Position;
            W2(0);
            body();
            long end = o.Position;
            o.Position = at;
            W2((int)(end - at - 2));
            o.Position = end;
        }

        void Env(int type, string now, string old) => Tok(0xE3, () => { W1(type); BVar(now); BVar(old); });

        void Done(int status, int cmd, long count) { W1(inProc ? 0xFF : 0xFD); W2(status); W2(cmd); W8(count); }

        void Error(SqlError e) => Tok(0xAA, () => { W4(e.Number); W1(1); W1(e.Class); UsVar(e.Message); BVar("127.0.0.1"); BVar(""); W4(1); });

        // ---- pre-login and login ----

        void PreLogin()
        {
            // VERSION 11.0.2100, ENCRYPTION not supported, INSTOPT, THREADID, MARS off.
            byte[][] opts = { new byte[] { 11, 0, 8, 52, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            int off = opts.Length * 5 + 1;
            for (int i = 0; i < opts.Length; i++)
            {
                W1(i); W1(off >> 8); W1(off); W1(0); W1(opts[i].Length);
                off += opts[i].Length;
            }
            W1(0xFF);
            foreach (var b in opts) WB(b);
        }

        void Login(byte[] d)
        {
            string S(int p) => Encoding.Unicode.GetString(d, U16(d, p), U16(d, p + 2) * 2);
            var pw = new byte[U16(d, 46) * 2];
            for (int i = 0; i < pw.Length; i++)
            {
                int b = d[U16(d, 44) + i] ^ 0xA5;
                pw[i] = (byte)(b << 4 | b >> 4);
            }
            string user = S(40), password = Encoding.Unicode.GetString(pw), dbName = S(68);
            try
            {
                // An empty user name, as sent for integrated Windows authentication, is always
                // refused here, while SQL Server set up for Windows logins accepts it.
                if (user == "") throw new SqlError(18452, "Login failed. The login is from an untrusted domain and cannot be used with Windows authentication.", 14);
                // With no login given on the command line, any user name and password pass here,
                // while SQL Server rejects a login it does not know, or a wrong password, with
                // error 18456.
                if (Program.Login != null && (!user.Equals(Program.Login, StringComparison.OrdinalIgnoreCase) || password != Program.Password))
                    throw new SqlError(18456, "Login failed for user '" + user + "'.", 14);
                loginDb = dbName == "" ? "master" : dbName;
                if (Databases.Find(loginDb) == null)
                    throw new SqlError(4060, "Cannot open database \"" + loginDb + "\" requested by the login. The login failed.", 11);
                UseDb(loginDb, true);
                Tok(0xE3, () => { W1(7); W1(5); WB(Collation); W1(0); });
                Env(2, "us_english", "");
                Tok(0xAD, () => { W1(1); WB(new byte[] { 0x74, 0, 0, 4 }); BVar("Microsoft SQL Server"); WB(new byte[] { 11, 0, 8, 52 }); });
                Done(0, 0, 0);
            }
            catch (SqlError e) { Error(e); Done(2, 0, 0); }
        }

        void UseDb(string name, bool env = true)
        {
            string found = Databases.Find(name) ?? throw new SqlError(911, "Database '" + name + "' does not exist. Make sure that the name is entered correctly.");
            conn?.Dispose();
            conn = Databases.Open(found);
            conn.Open();
            // Text compares without regard to case, beyond ASCII too, as in SQL Server's default collation.
            conn.CreateCollation("NOCASE", (a, b) => StringComparer.OrdinalIgnoreCase.Compare(a, b));
            // The catalogue views that the project reads: sys.tables, sysobjects, sys.databases.
            new SqliteCommand("PRAGMA busy_timeout=30000;" +
                "CREATE TEMP VIEW sys_tables AS SELECT name COLLATE NOCASE AS name, rowid AS object_id, 'U' AS type, 'USER_TABLE' AS type_desc FROM main.sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%';" +
                "CREATE TEMP VIEW sys_objects AS SELECT name COLLATE NOCASE AS name, rowid AS id, 'U' AS xtype, 'U' AS type FROM main.sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%';" +
                "CREATE TEMP TABLE sys_databases (name nvarchar(128) COLLATE NOCASE, database_id int, create_date datetime)", conn).ExecuteNonQuery();
            if (env) Env(1, found, db ?? "master");
            db = found;
        }

        // ---- RPC: sp_executesql with its parameters ----

        void Rpc(byte[] d)
        {
            int p = Hdr(d), nameLen = U16(d, p);
            p += 2;
            string proc;
            if (nameLen == 0xFFFF) { proc = U16(d, p) == 10 ? "sp_executesql" : "procedure id " + U16(d, p); p += 2; }
            else { proc = Encoding.Unicode.GetString(d, p, nameLen * 2); p += nameLen * 2; }
            p += 2;
            var args = new List<KeyValuePair<string, object>>();
            while (p < d.Length && d[p] != 0x80 && d[p] != 0xFF)
            {
                string name = Encoding.Unicode.GetString(d, p + 1, d[p] * 2).ToLowerInvariant();
                p += 1 + d[p] * 2 + 1;
                args.Add(new KeyValuePair<string, object>(name, Value(d, ref p)));
            }
            inProc = true;
            try
            {
                // Only sp_executesql runs, and its second argument, the parameter declarations, is
                // skipped, so parameter types come only from the values sent; SQL Server also runs
                // other system and user procedures, which here end with error 2812.
                if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) && args.Count > 0)
                    Batch(args[0].Value as string ?? "", args.Skip(2).ToDictionary(a => a.Key, a => a.Value));
                else { Error(new SqlError(2812, "Could not find stored procedure '" + proc + "'.")); W1(0xFE); W2(2); W2(0); W8(0); }
            }
            finally { inProc = false; }
        }

        // TYPE_INFO, then a value. Only the types that SqlClient sends for the parameters' .NET
        // values, and for bulk copies into the column types that this stand-in reports, are read.
        static object Value(byte[] d, ref int p) => Value(d, ref p, TypeInfo(d, ref p));

        static int[] TypeInfo(byte[] d, ref int p)
        {
            int t = d[p++];
            switch (t)
            {
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24: return new[] { t, d[p++] };
                case 0x6A: case 0x6C: p += 3; return new[] { t, d[p - 1] };
                case 0xE7: case 0xEF: case 0xA7: case 0xAF: p += 7; return new[] { t, U16(d, p - 7) };
                case 0xA5: case 0xAD: p += 2; return new[] { t, U16(d, p - 2) };
                case 0x63: case 0x23: p += 9; return new[] { t };
                case 0x22: p += 4; return new[] { t };
                default: throw new SqlError(8016, "The stand-in does not read values of TDS type 0x" + t.ToString("X2") + ".");
            }
        }

        static object Value(byte[] d, ref int p, int[] ti)
        {
            int t = ti[0], len;
            byte[] raw;
            switch (t)
            {
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24:
                    len = d[p++];
                    p += len;
                    return len == 0 ? null : Fixed(t, d, p - len, len);
                case 0x6A: case 0x6C:
                    len = d[p++];
                    p += len;
                    if (len == 0) return null;
                    var mag = new BigInteger(d.Skip(p - len + 1).Take(len - 1).ToArray(), true);
                    // Decimal and numeric values become a double, so digits beyond its precision
                    // are lost, unlike SQL Server's exact decimal values.
                    return (double)mag / Math.Pow(10, ti[1]) * (d[p - len] == 1 ? 1 : -1);
                case 0x63: case 0x23: case 0x22:
                    len = BitConverter.ToInt32(d, p);
                    p += 4;
                    if (len < 0) return null;
                    raw = d.Skip(p).Take(len).ToArray();
                    p += len;
                    break;
                default:
                    if (ti[1] == 0xFFFF)
                    {
                        long total = BitConverter.ToInt64(d, p);
                        p += 8;
                        if (total == -1) return null;
                        var ms = new MemoryStream();
                        for (int n; (n = BitConverter.ToInt32(d, p)) > 0; p += n) { p += 4; ms.Write(d, p, n); }
                        p += 4;
                        raw = ms.ToArray();
                    }
                    else
                    {
                        len = U16(d, p);
                        p += 2;
                        if (len == 0xFFFF) return null;
                        raw = d.Skip(p).Take(len).ToArray();
                        p += len;
                    }
                    break;
            }
            return t == 0xE7 || t == 0xEF || t == 0x63 ? Encoding.Unicode.GetString(raw) : t == 0xA7 || t == 0xAF || t == 0x23 ? Encoding.Latin1.GetString(raw) : (object)raw;
        }

        static object Fixed(int t, byte[] d, int p, int len)
        {
            switch (t)
            {
                case 0x26: return len == 1 ? d[p] : len == 2 ? BitConverter.ToInt16(d, p) : len == 4 ? BitConverter.ToInt32(d, p) : BitConverter.ToInt64(d, p);
                case 0x68: return d[p] != 0;
                case 0x6D: return len == 4 ? BitConverter.ToSingle(d, p) : BitConverter.ToDouble(d, p);
                // Money values likewise become a double here rather than an exact fixed-point
                // value as in SQL Server.
                case 0x6E: return len == 4 ? BitConverter.ToInt32(d, p) / 10000.0 : ((long)BitConverter.ToInt32(d, p) << 32 | BitConverter.ToUInt32(d, p + 4)) / 10000.0;
                case 0x6F:
                    return len == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, p)).AddMinutes(BitConverter.ToUInt16(d, p + 2))
                        : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, p)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, p + 4) / 0.3));
                default: return new Guid(d.Skip(p).Take(16).ToArray()).ToString();
            }
        }
    }
}
