// Stands in for SQL Server: splits the T-SQL batches that the project sends into statements and
// rewrites each statement for SQLite (bracketed names, N'' strings, TOP, GETDATE, CHARINDEX,
// catalogue views). Only the forms that the project's own SQL text uses are translated.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    enum K { Word, Ident, Str, Num, Var, Op }

    class Tok
    {
        public K Kind; public string Text;
        public Tok(K kind, string text) { Kind = kind; Text = text; }
        public string Up => Kind == K.Word ? Text.ToUpperInvariant() : "";
        public bool Is(string word) => Up == word;
        public bool IsOp(string op) => Kind == K.Op && Text == op;
    }

    static class TSql
    {
        static readonly HashSet<string> Starts = new HashSet<string> {
            "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "USE", "DBCC", "DECLARE",
            "SET", "IF", "ELSE", "BEGIN", "END", "TRUNCATE", "EXEC", "EXECUTE", "COMMIT", "ROLLBACK", "PRINT" };

        public static List<Tok> Tokenize(string s)
        {
            var list = new List<Tok>();
            int i = 0;
            while (i < s.Length)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && i + 1 < s.Length && s[i + 1] == '-') { while (i < s.Length && s[i] != '\n') i++; continue; }
                if (c == '/' && i + 1 < s.Length && s[i + 1] == '*') { int e = s.IndexOf("*/", i + 2); i = e < 0 ? s.Length : e + 2; continue; }
                if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < s.Length && s[i + 1] == '\''))
                {
                    if (c != '\'') i++;
                    list.Add(new Tok(K.Str, Quoted(s, ref i, '\'', '\''))); continue;
                }
                if (c == '[') { list.Add(new Tok(K.Ident, Quoted(s, ref i, '[', ']'))); continue; }
                if (c == '"') { list.Add(new Tok(K.Ident, Quoted(s, ref i, '"', '"'))); continue; }
                if (char.IsLetterOrDigit(c) || c == '_' || c == '@' || c == '#')
                {
                    int b = i;
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$'
                        || (char.IsDigit(s[b]) && s[i] == '.'))) i++;
                    string w = s.Substring(b, i - b);
                    list.Add(new Tok(char.IsDigit(c) ? K.Num : c == '@' && !w.StartsWith("@@") ? K.Var : K.Word, w));
                    continue;
                }
                string two = i + 1 < s.Length ? s.Substring(i, 2) : "";
                if (two == "<>" || two == "<=" || two == ">=" || two == "!=" || two == "||") { list.Add(new Tok(K.Op, two)); i += 2; continue; }
                list.Add(new Tok(K.Op, c.ToString())); i++;
            }
            return list;
        }

        static string Quoted(string s, ref int i, char open, char close)
        {
            var sb = new StringBuilder();
            i++;
            while (i < s.Length)
            {
                if (s[i] == close)
                {
                    if (i + 1 < s.Length && s[i + 1] == close) { sb.Append(close); i += 2; continue; }
                    i++; return sb.ToString();
                }
                sb.Append(s[i++]);
            }
            throw new SqlError(105, "Unclosed quotation mark after the character string '" + sb + "'.");
        }

        // T-SQL needs no separators between statements: a new one starts at a leading keyword
        // outside parentheses, unless that keyword belongs to the statement in hand.
        public static List<List<Tok>> Split(List<Tok> toks)
        {
            var result = new List<List<Tok>>();
            var cur = new List<Tok>();
            int depth = 0, caseDepth = 0;
            foreach (var t in toks)
            {
                if (t.IsOp("(")) depth++;
                if (t.IsOp(")")) depth--;
                if (t.Is("CASE")) caseDepth++;
                if (t.IsOp(";") && depth == 0) { if (cur.Count > 0) result.Add(cur); cur = new List<Tok>(); continue; }
                if (depth == 0 && caseDepth == 0 && cur.Count > 0 && Starts.Contains(t.Up) && !Continues(cur, t.Up))
                {
                    result.Add(cur); cur = new List<Tok>();
                }
                if (t.Is("END") && caseDepth > 0) caseDepth--;
                cur.Add(t);
            }
            if (cur.Count > 0) result.Add(cur);
            return result;
        }

        static bool Continues(List<Tok> cur, string kw)
        {
            string first = cur[0].Up, prev = cur[cur.Count - 1].Up;
            switch (kw)
            {
                case "SELECT": return first == "INSERT" || first == "CREATE" || prev == "UNION" || prev == "ALL" || prev == "EXCEPT" || prev == "INTERSECT";
                case "SET": return first == "UPDATE" || first == "ALTER";
                case "DROP": return first == "ALTER";
                case "DELETE": case "UPDATE": return prev == "ON" || prev == "FOR";
                default: return false;
            }
        }

        // SQLite text of a statement. Bracketed names become quoted names, N'..' plain strings,
        // dbo. prefixes go, and the few functions and catalogue views that differ are mapped.
        public static string Render(List<Tok> toks)
        {
            toks = MapCharIndex(MapTop(toks));
            var sb = new StringBuilder();
            bool glue = false;
            for (int i = 0; i < toks.Count; i++)
            {
                var t = toks[i];
                bool next(string op) => i + 1 < toks.Count && toks[i + 1].IsOp(op);
                string text;
                if ((t.Is("DBO") || t.Kind == K.Ident && t.Text.Equals("dbo", StringComparison.OrdinalIgnoreCase)) && next(".")) { i++; continue; }
                if (t.Is("SYS") && next(".") && i + 2 < toks.Count)
                {
                    text = "sys_" + toks[i + 2].Text.ToLowerInvariant(); i += 2;
                }
                else if (t.Is("SYSOBJECTS")) text = "sys_objects";
                else if (t.Is("GETDATE") && next("(") && i + 2 < toks.Count && toks[i + 2].IsOp(")"))
                {
                    text = "strftime('%Y-%m-%dT%H:%M:%f','now','localtime')"; i += 2;
                }
                else if (t.Is("SUBSTRING")) text = "SUBSTR";
                else if (t.Is("@@TRANCOUNT")) text = "0";   // asked by SqlBulkCopy
                else if (t.Kind == K.Ident) text = "\"" + t.Text.Replace("\"", "\"\"") + "\"";
                else if (t.Kind == K.Str) text = "'" + t.Text.Replace("'", "''") + "'";
                else if (t.Kind == K.Var) text = t.Text.ToLowerInvariant();
                else text = t.Text;
                if (sb.Length > 0 && !t.IsOp(".") && !glue) sb.Append(' ');
                sb.Append(text);
                glue = t.IsOp(".");
            }
            return sb.ToString();
        }

        // SELECT TOP n ... becomes SELECT ... LIMIT n.
        static List<Tok> MapTop(List<Tok> toks)
        {
            // Only a TOP right after the statement's first SELECT or SELECT DISTINCT is rewritten,
            // with LIMIT appended at the very end of the statement; TOP in subqueries, UPDATE or
            // DELETE is passed on as it stands.
            int p = toks.Count > 1 && toks[0].Is("SELECT") ? (toks[1].Is("DISTINCT") ? 2 : 1) : -1;
            if (p < 0 || p >= toks.Count || !toks[p].Is("TOP")) return toks;
            var list = new List<Tok>(toks);
            int n = list[p + 1].IsOp("(") ? 3 : 1;
            var limit = list[p + (n == 3 ? 2 : 1)];
            list.RemoveRange(p, n + 1);
            list.Add(new Tok(K.Word, "LIMIT")); list.Add(limit);
            return list;
        }

        // In a select list "[name] = expr" names a column: it becomes "expr AS [name]".
        public static List<Tok> Aliases(List<Tok> s, int from)
        {
            int p = s.Count > 1 && s[1].Is("DISTINCT") ? 2 : 1;
            if (p < from && s[p].Is("TOP")) p += s[p + 1].IsOp("(") ? 4 : 2;
            var list = s.Take(p).ToList();
            foreach (var item in Args(s.GetRange(p, from - p)))
            {
                if (list.Count > p) list.Add(new Tok(K.Op, ","));
                if (item.Count > 2 && item[1].IsOp("=") && item[0].Kind != K.Var)
                    list.AddRange(item.Skip(2).Append(new Tok(K.Word, "AS")).Append(item[0]));
                else list.AddRange(item);
            }
            return list.Concat(s.Skip(from)).ToList();
        }

        // CHARINDEX(find, within) becomes INSTR(within, find).
        static List<Tok> MapCharIndex(List<Tok> toks)
        {
            // A third CHARINDEX argument, the start position, is dropped, so the search starts at
            // the first character, while SQL Server honours it.
            int i = toks.FindIndex(t => t.Is("CHARINDEX"));
            if (i < 0 || i + 1 >= toks.Count || !toks[i + 1].IsOp("(")) return toks;
            int end = Close(toks, i + 1);
            var args = Args(toks.GetRange(i + 2, end - i - 2));
            var list = toks.Take(i).ToList();
            list.Add(new Tok(K.Word, "INSTR")); list.Add(new Tok(K.Op, "("));
            list.AddRange(args[1]); list.Add(new Tok(K.Op, ",")); list.AddRange(args[0]); list.Add(new Tok(K.Op, ")"));
            list.AddRange(toks.Skip(end + 1));
            return MapCharIndex(list);
        }

        public static int Close(List<Tok> toks, int open)
        {
            int d = 0;
            for (int i = open; i < toks.Count; i++)
            {
                if (toks[i].IsOp("(")) d++;
                if (toks[i].IsOp(")") && --d == 0) return i;
            }
            throw new SqlError(102, "Incorrect syntax near '('.");
        }

        // Splits at commas outside parentheses.
        public static List<List<Tok>> Args(List<Tok> toks)
        {
            var result = new List<List<Tok>> { new List<Tok>() };
            int d = 0;
            foreach (var t in toks)
            {
                if (t.IsOp("(")) d++;
                if (t.IsOp(")")) d--;
                if (t.IsOp(",") && d == 0) result.Add(new List<Tok>());
                else result[result.Count - 1].Add(t);
            }
            return result;
        }

        // A column definition "[name] type(n) ..." with a text type compares case-insensitively,
        // as SQL Server's default collation does.
        public static List<Tok> ColumnDef(List<Tok> def)
        {
            if (def.Count < 2 || new[] { "PRIMARY", "CONSTRAINT", "UNIQUE", "FOREIGN", "CHECK" }.Contains(def[0].Up)) return def;
            int after = def.Count > 2 && def[2].IsOp("(") ? Close(def, 2) + 1 : 2;
            string type = def[1].Text.ToUpperInvariant();
            if (!type.Contains("CHAR") && !type.Contains("TEXT")) return def;
            var list = new List<Tok>(def);
            list.InsertRange(after, new[] { new Tok(K.Word, "COLLATE"), new Tok(K.Word, "NOCASE") });
            return list;
        }
    }

    class SqlError : Exception
    {
        public int Number; public byte Class;
        public SqlError(int number, string message, byte cls = 16) : base(message) { Number = number; Class = cls; }
    }
}
