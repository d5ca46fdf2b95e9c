// Stands in for SQL Server: runs a batch's statements on SQLite. Databases, USE, variables,
// IF/ELSE, SET options, SELECT ... INTO and ALTER TABLE are handled here; the rest goes to SQLite
// as TSql.Render writes it. Statements with no meaning here (DBCC, ALTER DATABASE, transactions)
// are accepted and do nothing.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    partial class Session
    {
        // A result column: its name, base table and column (none for expressions), declared type,
        // key flag, and the TDS type and size it is sent as.
        class Col { public string Name, Table, Column, Decl; public bool Key; public int Type, Size; }

        void Batch(string sql, Dictionary<string, object> args)
        {
            vars = args ?? new Dictionary<string, object>();
            if (Program.Trace) Console.WriteLine(spid + "> " + sql);
            int status = 0;
            try
            {
                var list = TSql.Split(TSql.Tokenize(sql));
                for (int i = 0; i < list.Count;) Unit(list, ref i, true);
            }
            catch (Exception e) when (!(e is System.IO.IOException)) { Error(Map(e)); status = 2; }
            if (inProc) { W1(0x79); W4(0); W1(0xFE); W2(status); W2(0); W8(0); }
            else Done(status, 0, 0);
        }

        // One statement, or an IF with its branches, or a BEGIN ... END block.
        void Unit(List<List<Tok>> list, ref int i, bool run)
        {
            var s = list[i++];
            if (s[0].Is("IF"))
            {
                bool c = run && Convert.ToInt64(Scalar("SELECT CASE WHEN " + TSql.Render(s.Skip(1).ToList()) + " THEN 1 ELSE 0 END")) == 1;
                if (i < list.Count) Unit(list, ref i, c);
                if (i < list.Count && list[i][0].Is("ELSE")) { i++; if (i < list.Count) Unit(list, ref i, run && !c); }
            }
            else if (s[0].Is("BEGIN") && s.Count == 1)
            {
                while (i < list.Count && !list[i][0].Is("END")) Unit(list, ref i, run);
                i++;
            }
            else if (run) Statement(s);
        }

        void Statement(List<Tok> s)
        {
            string k = s[0].Up, k1 = s.Count > 1 ? s[1].Up : "";
            if (fmtOnly && k != "SET" && k != "SELECT") return;
            long count = -1;
            int cmd = 0;
            switch (k)
            {
                case "USE": UseDb(s[1].Text); break;
                case "CREATE" when k1 == "DATABASE": Databases.Create(s[2].Text); break;
                case "DROP" when k1 == "DATABASE":
                    foreach (var a in TSql.Args(s.Skip(2).ToList())) Databases.Drop(a[0].Text);
                    break;
                // PRINT sends nothing to the client here, unlike SQL Server, which returns the
                // printed text as an informational message.
                case "ALTER" when k1 == "DATABASE": case "DBCC": case "PRINT": case "BEGIN": case "COMMIT": case "ROLLBACK": case "END": case "ELSE": break;
                case "DECLARE":
                    foreach (var a in TSql.Args(s.Skip(1).ToList()))
                    {
                        int eq = a.FindIndex(t => t.IsOp("="));
                        vars[a[0].Text.ToLowerInvariant()] = eq < 0 ? null : Scalar("SELECT " + TSql.Render(a.Skip(eq + 1).ToList()));
                    }
                    break;
                // A SET option other than FMTONLY, NO_BROWSETABLE and NOCOUNT is accepted and
                // ignored here, while SQL Server applies it to the session.
                case "SET":
                    if (s[1].Kind == K.Var) vars[s[1].Text.ToLowerInvariant()] = Scalar("SELECT " + TSql.Render(s.Skip(3).ToList()));
                    else if (k1 == "FMTONLY") fmtOnly = s.Last().Is("ON");
                    else if (k1 == "NO_BROWSETABLE") browse = s.Last().Is("ON");
                    else if (k1 == "NOCOUNT") noCount = s.Last().Is("ON");
                    break;
                case "SELECT": Select(s); return;
                case "CREATE" when k1 == "TABLE":
                    int open = s.FindIndex(t => t.IsOp("(")), close = TSql.Close(s, open);
                    var defs = TSql.Args(s.GetRange(open + 1, close - open - 1)).Select(TSql.ColumnDef);
                    NonQuery("CREATE TABLE " + TSql.Render(s.GetRange(2, open - 2)) + " (" + string.Join(", ", defs.Select(TSql.Render)) + ")");
                    break;
                case "ALTER" when k1 == "TABLE":
                    string table = TSql.Render(s.GetRange(2, 1));
                    bool add = s[3].Is("ADD");
                    foreach (var a in TSql.Args(s.Skip(add || !s[4].Is("COLUMN") ? 4 : 5).ToList()))
                        NonQuery("ALTER TABLE " + table + (add ? " ADD COLUMN " + TSql.Render(TSql.ColumnDef(a)) : " DROP COLUMN " + TSql.Render(a)));
                    break;
                case "INSERT" when k1 == "BULK": bulkTable = TSql.Render(s.GetRange(2, 1)); break;
                case "EXEC": case "EXECUTE":
                    // SqlBulkCopy asks for the target's collations before it sends rows.
                    var arg = s.FirstOrDefault(t => t.Kind == K.Str);
                    // Only sp_tablecollations_100 is recognised; any other procedure gives error
                    // 2812 here, where SQL Server runs any stored procedure that exists.
                    if (arg == null || !s.Any(t => t.Is("SP_TABLECOLLATIONS_100")))
                        throw new SqlError(2812, "Could not find stored procedure '" + string.Join("", s.Skip(1).Select(t => t.Text)) + "'.");
                    string name = TSql.Tokenize(arg.Text).Last(t => t.Kind == K.Ident || t.Kind == K.Word).Text.Replace("'", "''");
                    // Every column, character or not, is reported with the same fixed collation
                    // here, while SQL Server reports each column's own collation.
                    Query("SELECT cid + 1 AS colid, name, x'0904D00034' AS tds_collation, 'SQL_Latin1_General_CP1_CI_AS' AS collation_name FROM pragma_table_info('" + name + "')");
                    return;
                // TRUNCATE is run as a DELETE and reports the deleted rows as a row count, where
                // SQL Server reports no row count for TRUNCATE TABLE.
                case "TRUNCATE": count = NonQuery("DELETE FROM " + TSql.Render(s.Skip(2).ToList())); cmd = 0xC4; break;
                default:
                    count = NonQuery(TSql.Render(s));
                    cmd = k == "INSERT" ? 0xC3 : k == "DELETE" ? 0xC4 : k == "UPDATE" ? 0xC5 : 0;
                    if (cmd == 0) count = -1;
                    break;
            }
            Done(count >= 0 && !noCount ? 0x11 : 0x01, cmd, Math.Max(count, 0));
        }

        void Select(List<Tok> s)
        {
            if (s.Count < 3 || s[1].Kind != K.Var) s = TSql.Aliases(s, Depth0(s, "FROM"));
            int from = Depth0(s, "FROM"), into = Depth0(s.Take(from).ToList(), "INTO");
            if (into < from)
            {
                // SELECT ... INTO t FROM ...: t gets the declared column types of the query.
                string query = TSql.Render(s.Take(into).Concat(s.Skip(into + 2)).ToList()), target = TSql.Render(s.GetRange(into + 1, 1));
                var cols = Columns(query, out _);
                NonQuery("CREATE TABLE " + target + " (" + string.Join(", ", cols.Select(c =>
                    TSql.Render(TSql.ColumnDef(TSql.Tokenize("[" + c.Name.Replace("]", "]]") + "] " + (c.Decl ?? "")))))) + ")");
                long n = NonQuery("INSERT INTO " + target + " " + query);
                Done(noCount ? 1 : 0x11, 0xC3, n);
                return;
            }
            if (s.Count > 2 && s[1].Kind == K.Var && s[2].IsOp("="))
            {
                // SELECT @v = expr, ... FROM ...: each row assigns; no rows leave the variables as they were.
                var items = TSql.Args(s.GetRange(1, from - 1));
                string sql = "SELECT " + string.Join(", ", items.Select(a => TSql.Render(a.Skip(2).ToList()))) + " " + TSql.Render(s.Skip(from).ToList());
                using (var r = Command(sql).ExecuteReader())
                    while (r.Read())
                        for (int j = 0; j < items.Count; j++) vars[items[j][0].Text.ToLowerInvariant()] = r.IsDBNull(j) ? null : r.GetValue(j);
                Done(1, 0xC1, 0);
                return;
            }
            Query(TSql.Render(s));
        }

        // Rows of a bulk copy: COLMETADATA, then one ROW token a row, inserted into the table that
        // the preceding INSERT BULK named.
        void BulkLoad(byte[] d)
        {
            var names = new List<string>();
            var types = new List<int[]>();
            long n = 0;
            int status = 0x10;
            try
            {
                NonQueryRaw("SAVEPOINT bulk");
                for (int p = 0; p < d.Length;)
                {
                    int tok = d[p++];
                    if (tok == 0x81)
                    {
                        int cnt = U16(d, p);
                        p += 2;
                        for (int i = 0; i < cnt; i++)
                        {
                            p += 6;
                            types.Add(TypeInfo(d, ref p));
                            names.Add("\"" + Encoding.Unicode.GetString(d, p + 1, d[p] * 2).Replace("\"", "\"\"") + "\"");
                            p += 1 + d[p] * 2;
                        }
                    }
                    else if (tok == 0xD1)
                    {
                        vars = new Dictionary<string, object>();
                        for (int i = 0; i < types.Count; i++) vars["@b" + i] = Value(d, ref p, types[i]);
                        n += NonQuery("INSERT INTO " + bulkTable + " (" + string.Join(", ", names) + ") VALUES (" + string.Join(", ", names.Select((_, i) => "@b" + i)) + ")");
                    }
                    else break;
                }
                NonQueryRaw("RELEASE bulk");
            }
            catch (Exception e) when (!(e is System.IO.IOException))
            {
                NonQueryRaw("ROLLBACK TO bulk; RELEASE bulk");
                Error(Map(e));
                status = 2;
                n = 0;
            }
            Done(status, 0xC3, n);
        }

        // Transaction manager requests (SqlConnection.BeginTransaction, SqlBulkCopy's internal
        // transaction): begin, commit and roll back a SQLite transaction.
        void TransactionRequest(byte[] d)
        {
            int type = U16(d, Hdr(d));
            // Every transaction gets this same descriptor here, where SQL Server hands each
            // transaction its own descriptor.
            var id = new byte[] { 1, 0, 0, 0, 0, 0, 0, 0 };
            try
            {
                // Request types other than begin, commit and roll back do nothing here and still
                // end with a successful DONE, unlike SQL Server, which acts on them.
                if (type == 5) { NonQueryRaw("BEGIN"); Tok(0xE3, () => { W1(8); W1(8); WB(id); W1(0); }); }
                else if (type == 7 || type == 8) { NonQueryRaw(type == 7 ? "COMMIT" : "ROLLBACK"); Tok(0xE3, () => { W1(type == 7 ? 10 : 9); W1(0); W1(8); WB(id); }); }
                Done(0, 0, 0);
            }
            catch (Exception e) when (!(e is System.IO.IOException)) { Error(Map(e)); Done(2, 0, 0); }
        }

        static int Depth0(List<Tok> s, string word)
        {
            int d = 0;
            for (int i = 0; i < s.Count; i++)
            {
                if (s[i].IsOp("(")) d++;
                if (s[i].IsOp(")")) d--;
                if (d == 0 && s[i].Is(word)) return i;
            }
            return s.Count;
        }

        SqliteCommand Command(string sql)
        {
            if (sql.Contains("sys_databases"))
            {
                NonQueryRaw("DELETE FROM temp.sys_databases");
                // Database ids are assigned afresh in creation order on each query, so dropping a
                // database renumbers the ones created after it, unlike SQL Server, whose
                // database_id stays fixed.
                int id = 1;
                foreach (var d in Databases.All())
                {
                    var c = new SqliteCommand("INSERT INTO temp.sys_databases VALUES (@n, @i, @d)", conn);
                    c.Parameters.AddWithValue("@n", d.Key); c.Parameters.AddWithValue("@i", id++); c.Parameters.AddWithValue("@d", d.Value.ToString("yyyy-MM-ddTHH:mm:ss.fff"));
                    c.ExecuteNonQuery();
                }
            }
            if (Program.Trace) Console.WriteLine(spid + ": " + sql);
            foreach (Match m in Regex.Matches(sql, "(?<![\\w@'])@\\w+"))
                if (!vars.ContainsKey(m.Value)) throw new SqlError(137, "Must declare the scalar variable \"" + m.Value + "\".", 15);
            var cmd = new SqliteCommand(sql, conn);
            foreach (var v in vars)
                cmd.Parameters.AddWithValue(v.Key, v.Value == null ? DBNull.Value
                    : v.Value is DateTime dt ? dt.ToString("yyyy-MM-ddTHH:mm:ss.fff")
                    : v.Value is bool b ? (b ? 1 : 0) : v.Value is byte[] || v.Value is string ? v.Value
                    : v.Value is double || v.Value is float ? Convert.ToDouble(v.Value) : Convert.ToInt64(v.Value));
            return cmd;
        }

        long NonQuery(string sql) { using (var c = Command(sql)) return c.ExecuteNonQuery(); }
        void NonQueryRaw(string sql) { using (var c = new SqliteCommand(sql, conn)) c.ExecuteNonQuery(); }

        object Scalar(string sql)
        {
            using (var c = Command(sql))
            {
                var v = c.ExecuteScalar();
                return v is DBNull ? null : v;
            }
        }

        static SqlError Map(Exception e)
        {
            if (e is SqlError se) return se;
            string m = e.Message;
            Match x;
            if ((x = Regex.Match(m, "no such table: (?:main\\.)?([^']+)")).Success) return new SqlError(208, "Invalid object name '" + x.Groups[1].Value + "'.");
            if ((x = Regex.Match(m, "no such column: ([^']+)")).Success) return new SqlError(207, "Invalid column name '" + x.Groups[1].Value + "'.");
            if ((x = Regex.Match(m, "table (\"?[^ ]+\"?) already exists")).Success) return new SqlError(2714, "There is already an object named '" + x.Groups[1].Value.Trim('"') + "' in the database.");
            if ((x = Regex.Match(m, "near \"([^\"]*)\": syntax error")).Success) return new SqlError(102, "Incorrect syntax near '" + x.Groups[1].Value + "'.", 15);
            return new SqlError(50000, m);
        }

        // ---- result sets ----

        // Each column's name, base table and column, key flag and TDS type. Direct table columns
        // take their type from the declared type; expressions from their values.
        List<Col> Columns(string sql, out List<object[]> rows, bool read = false)
        {
            rows = new List<object[]>();
            var cols = new List<Col>();
            using (var r = Command(sql).ExecuteReader())
            {
                var schema = r.GetSchemaTable();
                if (read)
                    while (r.Read()) { var row = new object[r.FieldCount]; r.GetValues(row); rows.Add(row); }
                for (int i = 0; i < r.FieldCount; i++)
                {
                    var sr = schema.Rows[i];
                    var c = new Col { Name = r.GetName(i), Table = sr["BaseTableName"] as string, Column = sr["BaseColumnName"] as string, Key = sr["IsKey"] is true };
                    if (c.Table != null && c.Column != null)
                        using (var info = new SqliteCommand("SELECT type FROM pragma_table_info(@t) WHERE name=@c", conn))
                        {
                            info.Parameters.AddWithValue("@t", c.Table); info.Parameters.AddWithValue("@c", c.Column);
                            c.Decl = info.ExecuteScalar() as string;
                        }
                    if (c.Decl == null) c.Table = c.Column = null;
                    SetType(c, c.Decl ?? "", rows.Select(x => x[i]).FirstOrDefault(v => !(v is DBNull)));
                    cols.Add(c);
                }
            }
            return cols;
        }

        static void SetType(Col c, string decl, object sample)
        {
            string d = decl.ToLowerInvariant();
            var size = Regex.Match(d, "\\(\\s*(\\d+)");
            c.Size = size.Success ? int.Parse(size.Groups[1].Value) : -1;
            if (d.Contains("char") || d.Contains("text") || d.Contains("clob")) c.Type = 0xE7;
            else if (d.Contains("bigint")) { c.Type = 0x26; c.Size = 8; }
            else if (d.Contains("int")) { c.Type = 0x26; c.Size = 4; }
            else if (d == "bit") c.Type = 0x68;
            else if (Regex.IsMatch(d, "float|real|doub|dec|num|money")) c.Type = 0x6D;
            else if (d.Contains("date") || d.Contains("time")) c.Type = 0x6F;
            else if (d.Contains("binary") || d.Contains("blob") || d.Contains("image")) c.Type = 0xA5;
            else if (sample is long l) { c.Type = 0x26; c.Size = l >= int.MinValue && l <= int.MaxValue ? 4 : 8; }
            else if (sample is double) c.Type = 0x6D;
            else if (sample is byte[]) c.Type = 0xA5;
            else if (sample is string x && Regex.IsMatch(x, "^\\d{4}-\\d\\d-\\d\\dT\\d\\d:\\d\\d:\\d\\d")) c.Type = 0x6F;   // MAX(date column)
            else { c.Type = 0xE7; c.Size = -1; }
            if (c.Type == 0xE7 && c.Size > 4000) c.Size = -1;
        }

        void Query(string sql)
        {
            var cols = Columns(sql, out var rows, !fmtOnly);
            W1(0x81); W2(cols.Count);
            foreach (var c in cols)
            {
                W4(0);
                // Every column is sent as nullable whatever its definition, while SQL Server sends
                // each column's actual nullability.
                W2(c.Table != null ? 0x09 : 0x01);   // nullable; updatable when it is a table column
                W1(c.Type);
                if (c.Type == 0xE7) { W2(c.Size < 0 ? 0xFFFF : c.Size * 2); WB(Collation); }
                else if (c.Type == 0xA5) W2(0xFFFF);
                else W1(c.Type == 0x26 ? c.Size : c.Type == 0x68 ? 1 : 8);
                BVar(c.Name);
            }
            if (browse)
            {
                // Browse mode (SET NO_BROWSETABLE ON, sent for CommandBehavior.KeyInfo): the base
                // table of each column and its key flag, which SqlCommandBuilder reads.
                var tables = cols.Where(c => c.Table != null).Select(c => c.Table).Distinct().ToList();
                Tok(0xA4, () => { foreach (var t in tables) { W1(1); UsVar(t); } });
                Tok(0xA5, () =>
                {
                    for (int i = 0; i < cols.Count; i++)
                    {
                        var c = cols[i];
                        bool renamed = c.Column != null && c.Column != c.Name;
                        W1(i + 1); W1(tables.IndexOf(c.Table) + 1);
                        W1((c.Table == null ? 0x04 : 0) | (c.Key ? 0x08 : 0) | (renamed ? 0x20 : 0));
                        if (renamed) BVar(c.Column);
                    }
                });
            }
            foreach (var row in rows)
            {
                W1(0xD1);
                for (int i = 0; i < cols.Count; i++) Cell(cols[i], row[i]);
            }
            Done(noCount ? 1 : 0x11, 0xC1, rows.Count);
        }

        void Cell(Col c, object v)
        {
            v = Coerce(c, v);
            switch (c.Type)
            {
                case 0x26:
                    if (v == null) W1(0);
                    else if (c.Size == 4) { W1(4); W4((int)(long)v); }
                    else { W1(8); W8((long)v); }
                    break;
                case 0x68: if (v == null) W1(0); else { W1(1); W1((bool)v ? 1 : 0); } break;
                case 0x6D: if (v == null) W1(0); else { W1(8); WB(BitConverter.GetBytes((double)v)); } break;
                case 0x6F:
                    if (v == null) { W1(0); break; }
                    var dt = (DateTime)v;
                    long ticks = (long)Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3);
                    W1(8); W4((dt.Date - new DateTime(1900, 1, 1)).Days + (int)(ticks / 25920000)); W4((int)(ticks % 25920000));
                    break;
                default:
                    byte[] b = v == null ? null : v as byte[] ?? Encoding.Unicode.GetBytes((string)v);
                    if (c.Size >= 0) { if (b == null) W2(0xFFFF); else { W2(b.Length); WB(b); } }
                    else if (b == null) W8(-1);
                    else { W8(b.Length); if (b.Length > 0) { W4(b.Length); WB(b); } W4(0); }
                    break;
            }
        }

        // SQLite keeps any value in any column; a value that does not fit the column's type is NULL.
        static object Coerce(Col c, object v)
        {
            if (v == null || v is DBNull) return null;
            var inv = CultureInfo.InvariantCulture;
            try
            {
                switch (c.Type)
                {
                    case 0x26: return v is string s ? long.Parse(s.Trim(), inv) : Convert.ToInt64(v, inv);
                    case 0x68: return v is string b ? b == "1" || b.Equals("true", StringComparison.OrdinalIgnoreCase) : Convert.ToDouble(v, inv) != 0;
                    case 0x6D: return Convert.ToDouble(v, inv);
                    case 0x6F: return v is string d ? DateTime.Parse(d, inv) : (object)null;
                    case 0xA5: return v as byte[] ?? Encoding.UTF8.GetBytes(Convert.ToString(v, inv));
                    default: return v is byte[] bytes ? BitConverter.ToString(bytes) : v is double x ? x.ToString("R", inv) : Convert.ToString(v, inv);
                }
            }
            catch (FormatException) { return null; }
            catch (OverflowException) { return null; }
        }
    }
}
