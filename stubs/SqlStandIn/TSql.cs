// Stand-in for SQL Server's parser: rewrites the T-SQL the pages send into PostgreSQL, token by token, outside literals.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Npgsql;

namespace SqlStandIn
{
    public static class TSql
    {
        static readonly Regex Lexer = new Regex(@"'(?:[^']|'')*'?|\[[^\]]*\]?|""[^""]*""?|\s+|[\p{L}_@#$][\p{L}\p{N}_@#$]*|\d+(?:\.\d+)?|.", RegexOptions.Singleline);
        static readonly Regex Ident = new Regex(@"^[\p{L}_][\p{L}\p{N}_]*$");
        static readonly Regex Ddl = new Regex(@"^\s*(?:CREATE\s+(?:VIEW|TABLE|FUNCTION|PROCEDURE)\s+|ALTER\s+TABLE\s+(?=\S+\s+WITH\s+CHECK\s))(?:\[?dbo\]?\.)?\[?([\w]+)", RegexOptions.IgnoreCase);
        static readonly Regex Pivot = new Regex(@"^\(\s*(\w+)\s*\(\s*([\w.""]+)\s*\)\s*FOR\s+([\w.""]+)\s+IN\s*\((.*)\)\s*\)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);

        static List<string> Lex(string s) => Lexer.Matches(s).Cast<Match>().Select(m => m.Value).ToList();
        static string At(List<string> t, int i) => i >= 0 && i < t.Count ? t[i] : "";
        static bool Is(List<string> t, int i, string word) => string.Equals(At(t, i), word, StringComparison.OrdinalIgnoreCase);
        static bool Blank(string s) => s.Length == 0 || char.IsWhiteSpace(s[0]);
        static int Next(List<string> t, int i) { do i++; while (i < t.Count && Blank(t[i])); return i; }
        static int Prev(List<string> t, int i) { do i--; while (i >= 0 && Blank(t[i])); return i; }

        // For each token, the index of the parenthesis that encloses it (-1 at the top), and for each '(' its ')'.
        static (int[] inside, int[] close) Nest(List<string> t)
        {
            var inside = new int[t.Count]; var close = Enumerable.Repeat(t.Count, t.Count).ToArray(); var open = new Stack<int>();
            for (int i = 0; i < t.Count; i++)
            {
                if (t[i] == ")" && open.Count > 0) close[open.Pop()] = i;
                inside[i] = open.Count > 0 ? open.Peek() : -1;
                if (t[i] == "(") open.Push(i);
            }
            return (inside, close);
        }
        static int End(int[] close, int scope, int count) => scope < 0 ? count : close[scope];

        // Statement-level T-SQL DDL for an object the database already has (CREATE VIEW/TABLE/FUNCTION, ALTER TABLE WITH CHECK).
        public static bool IsHarmless(string sql, NpgsqlConnection connection)
        {
            var m = Ddl.Match(sql);
            if (!m.Success) return false;
            using (var c = new NpgsqlCommand("SELECT to_regclass(@n) IS NOT NULL OR EXISTS (SELECT 1 FROM pg_proc WHERE proname = @n)", connection))
            {
                c.Parameters.AddWithValue("n", m.Groups[1].Value.ToLowerInvariant());
                return (bool)c.ExecuteScalar();
            }
        }

        public static string Rewrite(string sql)
        {
            var t = Lex(sql);
            int parameter = 0;
            for (int i = 0; i < t.Count; i++)
            {
                var s = t[i];
                if (s == "?") t[i] = "@p" + ++parameter;
                else if (s.StartsWith("[")) t[i] = Quote(s.Trim('[', ']'));
                else if ((Is(t, i, "DateDiff") || Is(t, i, "DatePart")) && At(t, Next(t, i)) == "(" && Ident.IsMatch(At(t, Next(t, Next(t, i)))))
                    t[Next(t, Next(t, i))] = "'" + t[Next(t, Next(t, i))] + "'";
                else if (Is(t, i, "As") && Is(t, Next(t, i), "Char") && At(t, Next(t, Next(t, i))) == ")") t[Next(t, i)] = "varchar";
            }
            t = Lex(Pivots(t));
            SetTargets(t);
            InsertTargets(t);
            UnionOrder(t);
            NullsOrder(t);
            t = Lex(string.Concat(t));
            Tops(t);
            return string.Concat(t);
        }

        // INSERT INTO T (T.Col, ...): PostgreSQL takes the target columns unqualified.
        static void InsertTargets(List<string> t)
        {
            int i = Next(t, -1);
            if (!Is(t, i, "INSERT")) return;
            while (i < t.Count && t[i] != "(" && !Is(t, i, "SELECT") && !Is(t, i, "VALUES")) i++;
            if (At(t, i) != "(") return;
            var (_, close) = Nest(t);
            for (int j = i + 1; j < close[i] && j < t.Count; j++) if (t[j] == ".") { t[j - 1] = ""; t[j] = ""; }
        }

        // A UNION without ORDER BY: SQL Server's duplicate removal sorts, so rows come back ordered (blank first rows first).
        static void UnionOrder(List<string> t)
        {
            var (inside, _) = Nest(t);
            bool Top(string word) => Enumerable.Range(0, t.Count).Any(k => inside[k] < 0 && Is(t, k, word) && (word != "UNION" || !Is(t, Next(t, k), "ALL")));
            if (Top("UNION") && !Top("ORDER")) t.AddRange(new[] { " ", "ORDER", " ", "BY", " ", "1" });
        }

        static string Quote(string name) => Ident.IsMatch(name) ? name : "\"" + name.Replace("\"", "\"\"") + "\"";

        // UPDATE T SET T.Col = ...: PostgreSQL takes the target column unqualified.
        static void SetTargets(List<string> t)
        {
            var (inside, _) = Nest(t);
            int i = Next(t, -1);
            if (!Is(t, i, "UPDATE")) return;
            while (i < t.Count && !(Is(t, i, "SET") && inside[i] < 0)) i++;
            for (; i < t.Count && !((Is(t, i, "WHERE") || Is(t, i, "FROM")) && inside[i] < 0); i++)
            {
                if (!(Is(t, i, "SET") || t[i] == ",") || inside[i] >= 0) continue;
                int a = Next(t, i);
                if (Ident.IsMatch(At(t, a)) && At(t, a + 1) == "." && Ident.IsMatch(At(t, a + 2)) && At(t, Next(t, a + 2)) == "=")
                    t[a] = t[a + 1] = "";
            }
        }

        // SQL Server sorts NULL lowest: NULLS FIRST ascending, NULLS LAST descending.
        static void NullsOrder(List<string> t)
        {
            var (inside, close) = Nest(t);
            for (int i = 0; i < t.Count; i++)
            {
                if (!Is(t, i, "ORDER") || !Is(t, Next(t, i), "BY")) continue;
                int scope = inside[i], end = End(close, scope, t.Count), last = -1;
                bool nulls = false;
                for (int j = Next(t, Next(t, i)); j <= end; j++)
                {
                    bool stop = j == end || inside[j] == scope && (t[j] == ";" || Is(t, j, "LIMIT") || Is(t, j, "OFFSET") || Is(t, j, "FOR"));
                    if (stop || inside[j] == scope && t[j] == ",")
                    {
                        if (last >= 0 && !nulls) t[last] += Is(t, last, "DESC") ? " NULLS LAST" : " NULLS FIRST";
                        last = -1; nulls = false;
                        if (stop) break;
                    }
                    else if (!Blank(t[j])) { last = j; nulls |= Is(t, j, "NULLS"); }
                }
            }
        }

        // TOP n: dropped in a UNION branch (the constant first row), else LIMIT n at the end of its query or subquery.
        static void Tops(List<string> t)
        {
            var (inside, close) = Nest(t);
            for (int i = 0; i < t.Count; i++)
            {
                int top = Next(t, i), n = Next(t, top);
                if (!Is(t, i, "SELECT") || !Is(t, top, "TOP") || n >= t.Count) continue;
                int scope = inside[i], end = End(close, scope, t.Count);
                string count = t[n];
                t[top] = t[n] = "";
                if (Enumerable.Range(scope + 1, end - scope - 1).Any(j => inside[j] == scope && Is(t, j, "UNION"))) continue;
                int last = Prev(t, end);
                while (t[last] == ";") last = Prev(t, last);
                t[last] += " LIMIT " + count;
            }
        }

        // FROM (inner) As H PIVOT (Agg(Value) FOR Column In ([1],...)) As P  ->  conditional aggregation grouped by H's other columns.
        static string Pivots(List<string> t)
        {
            var (inside, close) = Nest(t);
            for (int i = t.Count - 1; i >= 0; i--)
            {
                int po = Next(t, i);
                if (!Is(t, i, "PIVOT") || At(t, po) != "(") continue;
                int alias = Prev(t, i), shut = Is(t, Prev(t, alias), "AS") ? Prev(t, Prev(t, alias)) : Prev(t, alias);
                var m = Pivot.Match(string.Concat(t.GetRange(po, close[po] - po + 1)));
                if (At(t, shut) != ")" || !m.Success) continue;
                int open = Array.IndexOf(close, shut);
                var others = Columns(t, inside, open, close[open]).Where(c => !Same(c, m.Groups[2].Value) && !Same(c, m.Groups[3].Value)).ToList();
                var cells = m.Groups[4].Value.Split(',').Select(v => v.Trim().Trim('"', '[', ']'))
                    .Select(v => $"{m.Groups[1].Value}({m.Groups[2].Value}) FILTER (WHERE {m.Groups[3].Value} = {v}) AS \"{v}\"");
                var text = $"(SELECT {string.Join(", ", others.Concat(cells))} FROM {string.Concat(t.GetRange(open, shut - open + 1))} AS {t[alias]} GROUP BY {string.Join(", ", others)})";
                t.RemoveRange(open, close[po] - open + 1);
                t.Insert(open, text);
                return Pivots(Lex(string.Concat(t)));
            }
            return string.Concat(t);
        }

        static bool Same(string a, string b) => string.Equals(a.Trim('"'), b.Split('.').Last().Trim('"'), StringComparison.OrdinalIgnoreCase);

        // The names of a subquery's select list: the alias after AS, else the column name.
        static IEnumerable<string> Columns(List<string> t, int[] inside, int open, int end)
        {
            int from = Enumerable.Range(open + 1, end - open - 1).FirstOrDefault(j => inside[j] == open && Is(t, j, "FROM"));
            int last = -1;
            for (int j = Next(t, open) + 1; j <= from; j++)
            {
                if (inside[j] == open && (t[j] == "," || j == from)) { if (last >= 0) yield return t[last]; last = -1; }
                else if (inside[j] == open && !Blank(t[j]) && t[j] != ")" && t[j] != ".") last = j;
            }
        }

        // Where PostgreSQL refuses a conversion SQL Server makes by itself, mend the text at the position it reports:
        // '' against a number (SQL Server reads 0); a text branch of CASE/UNION beside a number (SQL Server converts it);
        // a number branch of a UNION whose first branches came out as text (typeless NULLs) goes as text; a number written
        // into a bit (boolean) column is stored as its truth, as SQL Server stores -1 as 1.
        public static bool Mend(ref string sql, PostgresException e)
        {
            int at = e.Position - 1;
            if (at < 0) return false;
            foreach (Match p in Regex.Matches(sql, @"@p\d+")) if (p.Index < at) at++;
            if (e.SqlState == "42804" && Regex.IsMatch(e.MessageText, "is of type boolean but expression is of type (integer|numeric)"))
                return Wrap(ref sql, at, "(", " <> 0)");
            var number = Regex.Match(e.MessageText, @"types? (integer|bigint|numeric|smallint|double precision|real)(?: and (?:text|character varying) cannot|: """"$)|types (?:text|character varying) and (?:integer|bigint|numeric|smallint|double precision|real) (cannot)");
            if (!number.Success || e.SqlState != "22P02" && e.SqlState != "42804") return false;
            if (e.SqlState == "22P02" && at + 2 <= sql.Length && sql.Substring(at, 2) == "''")
                sql = sql.Remove(at, 2).Insert(at, "0");
            else if (e.SqlState == "42804") return Wrap(ref sql, at, "Cast(", " As " + (number.Groups[2].Success ? "varchar" : number.Groups[1].Value) + ")");
            else return false;
            return true;
        }

        // Puts the expression that starts at character position at between before and after.
        static bool Wrap(ref string sql, int at, string before, string after)
        {
            var t = Lex(sql);
            var (_, close) = Nest(t);
            int i = 0;
            for (int length = 0; length < at && i < t.Count; i++) length += t[i].Length;
            int sign = i; while (At(t, sign) == "-") sign++;
            int last = sign < t.Count ? Extent(t, close, sign) : t.Count;
            if (last >= t.Count) return false;
            t[i] = before + t[i];
            t[last] += after;
            sql = string.Concat(t);
            return true;
        }

        // The last token of the expression starting at token i: (...), Case ... End, f(...), or a (qualified) name.
        static int Extent(List<string> t, int[] close, int i)
        {
            if (t[i] == "(") return close[i];
            if (Is(t, i, "CASE"))
                for (int j = i + 1, depth = 1; j < t.Count; j++)
                    if (Is(t, j, "CASE")) depth++;
                    else if (Is(t, j, "END") && --depth == 0) return j;
            if (At(t, Next(t, i)) == "(") return close[Next(t, i)];
            while (At(t, i + 1) == "." && i + 2 < t.Count) i += 2;
            return i;
        }

        // The spelling a result column has in the SQL text (PostgreSQL gives unquoted names in lower case): as an alias, else as written.
        public static string Spelling(string name, string sql)
        {
            if (name.Any(c => c >= 'A' && c <= 'Z')) return name;
            var t = Lex(sql);
            var hits = Enumerable.Range(0, t.Count).Where(i => string.Equals(t[i].Trim('[', ']'), name, StringComparison.OrdinalIgnoreCase)).ToList();
            int best = hits.Where(i => Is(t, Prev(t, i), "AS")).Concat(hits.Where(i => At(t, Prev(t, i)) == ".")).Concat(hits).DefaultIfEmpty(-1).First();
            return best < 0 ? name : t[best].Trim('[', ']');
        }
    }
}
