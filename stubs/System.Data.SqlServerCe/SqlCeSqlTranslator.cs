// Replacement of SQL Server Compact (System.Data.SqlServerCe) over Mono.Data.Sqlite.
// Translates the SQL Compact / T-SQL dialect that callers, NHibernate and Entity Framework send into SQLite.
using System;
using System.Collections.Generic;
using System.Text;

namespace System.Data.SqlServerCe
{
    internal static class SqlCeSqlTranslator
    {
        private enum Kind { Space, Comment, Word, Quoted, String, Punct }

        private struct Token
        {
            public Kind Kind;
            public string Text;
            public Token(Kind kind, string text) { Kind = kind; Text = text; }
            public bool Is(string word) { return (Kind == Kind.Word || Kind == Kind.Punct) && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase); }
            public override string ToString() { return Text; }
        }

        /// <summary>
        /// This yields only TABLE_NAME, TABLE_TYPE and a null TABLE_SCHEMA. SQL Server Compact's
        /// INFORMATION_SCHEMA.TABLES view also has other columns, such as TABLE_CATALOG, which a
        /// query against this replacement cannot select.
        /// </summary>
        private const string InformationSchemaTables =
            "(SELECT name AS TABLE_NAME, 'TABLE' AS TABLE_TYPE, NULL AS TABLE_SCHEMA FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%')";

        /// <summary>
        /// DATA_TYPE is the declared type as written in CREATE TABLE, for example nvarchar(100).
        /// SQL Server Compact gives the bare name nvarchar and puts the length in
        /// CHARACTER_MAXIMUM_LENGTH, a column this replacement does not have.
        /// </summary>
        private const string InformationSchemaColumns =
            "(SELECT m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.type AS DATA_TYPE, p.cid + 1 AS ORDINAL_POSITION, " +
            "CASE p.\"notnull\" WHEN 0 THEN 'YES' ELSE 'NO' END AS IS_NULLABLE, p.dflt_value AS COLUMN_DEFAULT, NULL AS TABLE_SCHEMA " +
            "FROM sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table' AND m.name NOT LIKE 'sqlite%')";

        private const string NewGuid =
            "(SELECT lower(substr(h, 1, 8) || '-' || substr(h, 9, 4) || '-' || substr(h, 13, 4) || '-' || substr(h, 17, 4) || '-' || substr(h, 21)) FROM (SELECT hex(randomblob(16)) AS h))";

        /// <summary>Translates one command text; schemas named in <paramref name="schemas"/> (and dbo) are dropped from qualified names.</summary>
        public static string Translate(string sql, ICollection<string> schemas = null)
        {
            if (string.IsNullOrEmpty(sql))
                return sql;
            var tokens = Tokenize(sql);
            var result = new StringBuilder();
            foreach (var statement in SplitBatch(tokens))
            {
                foreach (var part in RewriteStatement(statement))
                {
                    var list = RewriteExpressions(part, schemas);
                    RewriteTop(list);
                    RewriteOffsetFetch(list);
                    var text = Join(list).Trim();
                    if (text.Length == 0)
                        continue;
                    if (result.Length > 0)
                        result.Append(";\n");
                    result.Append(text);
                }
            }
            return result.ToString();
        }

        /// <summary>
        /// "EXEC [name] a, b, ..." or "EXEC [name] @p = a, ...": the procedure's name, with its arguments (parameter name, or
        /// null where given by position; the value of the literal) added to <paramref name="arguments"/>; null for other text.
        /// </summary>
        public static string ParseExec(string sql, List<KeyValuePair<string, object>> arguments)
        {
            // SQL Server Compact has no stored procedures and does not run EXEC. Here such text is
            // only parsed into a procedure name and its literal arguments.
            if (sql == null || !sql.TrimStart().StartsWith("EXEC", StringComparison.OrdinalIgnoreCase))
                return null;
            var tokens = Tokenize(sql);
            int exec = Next(tokens, -1);
            int name = Next(tokens, exec);
            if (!(At(tokens, exec, "EXEC") || At(tokens, exec, "EXECUTE")) || name >= tokens.Count)
                return null;
            foreach (var part in Split(tokens.GetRange(name + 1, tokens.Count - name - 1), ","))
            {
                var argument = Trim(part);
                if (argument.Count == 0)
                    continue;
                int value = Next(argument, 0);
                bool named = argument[0].Text.StartsWith("@", StringComparison.Ordinal) && At(argument, value, "=");
                var literal = argument[named ? Next(argument, value) : 0];
                object v;
                if (literal.Kind == Kind.String)
                    v = literal.Text.Substring(1, literal.Text.Length - 2).Replace("''", "'");
                else if (literal.Is("NULL"))
                    v = DBNull.Value;
                else if (long.TryParse(literal.Text, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, out long n))
                    v = n;
                else
                    v = double.Parse(literal.Text, Globalization.CultureInfo.InvariantCulture);
                arguments.Add(new KeyValuePair<string, object>(named ? argument[0].Text : null, v));
            }
            return tokens[name].Text.Trim('[', ']');
        }

        #region Tokens

        private static List<Token> Tokenize(string sql)
        {
            var list = new List<Token>();
            int i = 0, n = sql.Length;
            while (i < n)
            {
                char c = sql[i];
                int start = i;
                if (char.IsWhiteSpace(c))
                {
                    while (i < n && char.IsWhiteSpace(sql[i])) i++;
                    list.Add(new Token(Kind.Space, sql.Substring(start, i - start)));
                }
                else if (c == '-' && i + 1 < n && sql[i + 1] == '-')
                {
                    while (i < n && sql[i] != '\n') i++;
                    list.Add(new Token(Kind.Comment, sql.Substring(start, i - start)));
                }
                else if (c == '/' && i + 1 < n && sql[i + 1] == '*')
                {
                    int end = sql.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    i = end < 0 ? n : end + 2;
                    list.Add(new Token(Kind.Comment, sql.Substring(start, i - start)));
                }
                else if (c == '\'' || c == '"' || c == '[')
                {
                    char close = c == '[' ? ']' : c;
                    i++;
                    while (i < n)
                    {
                        if (sql[i] == close)
                        {
                            if (i + 1 < n && sql[i + 1] == close) { i += 2; continue; }
                            i++;
                            break;
                        }
                        i++;
                    }
                    list.Add(new Token(c == '\'' ? Kind.String : Kind.Quoted, sql.Substring(start, i - start)));
                }
                else if (char.IsLetterOrDigit(c) || c == '_' || c == '@' || c == '#' || c == '$' || c == ':' && i + 1 < n && char.IsLetter(sql[i + 1]))
                {
                    i++;
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '@' || sql[i] == '#' || sql[i] == '$'
                                     || sql[i] == '.' && char.IsDigit(c) && i + 1 < n && char.IsDigit(sql[i + 1])))
                        i++;
                    list.Add(new Token(Kind.Word, sql.Substring(start, i - start)));
                }
                else
                {
                    i++;
                    list.Add(new Token(Kind.Punct, c.ToString()));
                }
            }
            return list;
        }

        private static string Join(List<Token> tokens)
        {
            var sb = new StringBuilder();
            foreach (var t in tokens) sb.Append(t.Text);
            return sb.ToString();
        }

        private static bool Significant(Token t) { return t.Kind != Kind.Space && t.Kind != Kind.Comment; }

        private static int Next(List<Token> tokens, int i)
        {
            i++;
            while (i < tokens.Count && !Significant(tokens[i])) i++;
            return i;
        }

        private static int Prev(List<Token> tokens, int i)
        {
            i--;
            while (i >= 0 && !Significant(tokens[i])) i--;
            return i;
        }

        private static bool At(List<Token> tokens, int i, string word) { return i >= 0 && i < tokens.Count && tokens[i].Is(word); }

        /// <summary>Index of the parenthesis closing the one at <paramref name="open"/>.</summary>
        private static int Close(List<Token> tokens, int open)
        {
            int depth = 0;
            for (int i = open; i < tokens.Count; i++)
            {
                if (tokens[i].Is("(")) depth++;
                else if (tokens[i].Is(")") && --depth == 0) return i;
            }
            return tokens.Count - 1;
        }

        /// <summary>Splits at separators of parenthesis depth 0.</summary>
        private static List<List<Token>> Split(List<Token> tokens, string separator)
        {
            var parts = new List<List<Token>>();
            var current = new List<Token>();
            int depth = 0;
            foreach (var t in tokens)
            {
                if (t.Is("(")) depth++;
                else if (t.Is(")")) depth--;
                if (depth == 0 && t.Is(separator))
                {
                    parts.Add(current);
                    current = new List<Token>();
                    continue;
                }
                current.Add(t);
            }
            parts.Add(current);
            return parts;
        }

        /// <summary>
        /// Statements of a batch: separated by ';', or (as T-SQL allows) just following each other, such as the
        /// "insert ... values (...) select ..." and "update ... select ..." that Entity Framework sends.
        /// </summary>
        private static List<List<Token>> SplitBatch(List<Token> tokens)
        {
            var result = new List<List<Token>>();
            foreach (var statement in Split(tokens, ";"))
            {
                var current = new List<Token>();
                int depth = 0;
                string kind = null;
                bool values = false;
                Token? previous = null;
                foreach (var t in statement)
                {
                    if (t.Is("(")) depth++;
                    else if (t.Is(")")) depth--;
                    if (depth == 0 && t.Kind == Kind.Word)
                    {
                        bool starts = t.Is("INSERT") || t.Is("UPDATE") || t.Is("DELETE") || t.Is("CREATE") || t.Is("ALTER") || t.Is("DROP")
                                      || t.Is("SELECT") && (kind == "UPDATE" || kind == "DELETE" || kind == "INSERT" && values);
                        // DDL statements (ALTER TABLE ... DROP COLUMN, ... ON DELETE CASCADE) are not split.
                        bool dml = kind == "INSERT" || kind == "UPDATE" || kind == "DELETE" || kind == "SELECT";
                        if (starts && dml && !(previous != null && previous.Value.Is("ON")))
                        {
                            result.Add(current);
                            current = new List<Token>();
                            kind = null;
                            values = false;
                        }
                        if (kind == null)
                            kind = t.Text.ToUpperInvariant();
                        if (t.Is("VALUES"))
                            values = true;
                    }
                    if (Significant(t))
                        previous = t;
                    current.Add(t);
                }
                result.Add(current);
            }
            return result;
        }

        private static List<Token> Trim(List<Token> tokens)
        {
            int s = 0, e = tokens.Count;
            while (s < e && !Significant(tokens[s])) s++;
            while (e > s && !Significant(tokens[e - 1])) e--;
            return tokens.GetRange(s, e - s);
        }

        #endregion

        #region Statements (ALTER TABLE, CREATE TABLE)

        private static IEnumerable<List<Token>> RewriteStatement(List<Token> statement)
        {
            var st = Trim(statement);
            int first = st.Count > 0 && Significant(st[0]) ? 0 : Next(st, -1);
            if (At(st, first, "ALTER") && At(st, Next(st, first), "TABLE"))
            {
                int name = Next(st, Next(st, first));
                int action = Next(st, name);
                int target = Next(st, action);
                string head = Join(st.GetRange(0, name + 1)) + " ";
                if (At(st, action, "DROP") && At(st, target, "COLUMN"))
                {
                    foreach (var column in Split(st.GetRange(target + 1, st.Count - target - 1), ","))
                        yield return Tokenize(head + "DROP COLUMN " + Join(Trim(column)));
                    yield break;
                }
                if (At(st, action, "DROP") || At(st, action, "ALTER"))
                    yield break; // DROP CONSTRAINT, ALTER COLUMN: SQLite has no equivalent, its typing is dynamic anyway
                if (At(st, action, "ADD"))
                {
                    if (At(st, target, "CONSTRAINT") || At(st, target, "PRIMARY") || At(st, target, "FOREIGN") || At(st, target, "UNIQUE") || At(st, target, "CHECK"))
                        yield break; // SQLite cannot add constraints to an existing table
                    int from = At(st, target, "COLUMN") ? target + 1 : action + 1;
                    foreach (var column in Split(st.GetRange(from, st.Count - from), ","))
                        yield return Tokenize(head + "ADD COLUMN " + Join(RewriteColumn(Trim(column), null)));
                    yield break;
                }
            }
            if (At(st, first, "CREATE") && At(st, Next(st, first), "TABLE"))
            {
                int open = Next(st, Next(st, first));
                while (open < st.Count && !st[open].Is("("))
                    open++;
                if (At(st, open, "("))
                {
                    int close = Close(st, open);
                    var defs = Split(st.GetRange(open + 1, close - open - 1), ",");
                    var identity = new List<string>();
                    var columns = new List<string>();
                    foreach (var def in defs)
                        columns.Add(Join(RewriteColumn(Trim(def), identity)));
                    if (identity.Count > 0)
                        columns.RemoveAll(c => IsPrimaryKeyOf(c, identity[0]));
                    yield return Tokenize(Join(st.GetRange(0, open + 1)) + string.Join(", ", columns) + Join(st.GetRange(close, st.Count - close)));
                    yield break;
                }
            }
            yield return st;
        }

        /// <summary>Column definition: IDENTITY becomes INTEGER PRIMARY KEY AUTOINCREMENT, uniqueidentifier compares without case, DEFAULT takes an expression in parentheses.</summary>
        private static List<Token> RewriteColumn(List<Token> def, List<string> identity)
        {
            if (def.Count == 0 || def[0].Is("CONSTRAINT") || def[0].Is("PRIMARY") || def[0].Is("FOREIGN") || def[0].Is("UNIQUE") || def[0].Is("CHECK"))
                return def;
            var result = new List<Token>();
            for (int i = 0; i < def.Count; i++)
            {
                var t = def[i];
                if (i > 0 && t.Is("IDENTITY"))
                {
                    identity?.Add(def[0].Text);
                    // The seed and increment of IDENTITY(seed, increment) are dropped, along with
                    // the declared type and every other clause of the column. SQLite's
                    // AUTOINCREMENT starts at 1 and steps by 1, so IDENTITY(100, 10) numbers rows
                    // 1, 2, 3 where SQL Server Compact gives 100, 110, 120.
                    return Tokenize(def[0].Text + " INTEGER PRIMARY KEY AUTOINCREMENT");
                }
                if (t.Is("ROWGUIDCOL"))
                    continue;
                result.Add(t);
                if (t.Is("uniqueidentifier"))
                    result.Add(new Token(Kind.Word, " COLLATE NOCASE"));
                if (t.Is("DEFAULT"))
                {
                    int v = Next(def, i);
                    if (v < def.Count && def[v].Kind == Kind.Word && At(def, Next(def, v), "("))
                    {
                        int end = Close(def, Next(def, v));
                        result.Add(new Token(Kind.Space, " "));
                        result.Add(new Token(Kind.Punct, "("));
                        result.AddRange(def.GetRange(v, end - v + 1));
                        result.Add(new Token(Kind.Punct, ")"));
                        i = end;
                    }
                }
            }
            return result;
        }

        /// <summary>True for a table constraint "[CONSTRAINT x] PRIMARY KEY (column)" on just this column.</summary>
        private static bool IsPrimaryKeyOf(string definition, string column)
        {
            var t = Tokenize(definition);
            int i = Next(t, -1);
            if (At(t, i, "CONSTRAINT")) i = Next(t, Next(t, i));
            if (!At(t, i, "PRIMARY")) return false;
            var cols = new List<string>();
            for (int k = Next(t, Next(t, i)); k < t.Count; k++)
                if ((t[k].Kind == Kind.Word && !t[k].Is("ASC") && !t[k].Is("DESC") && !t[k].Is("CLUSTERED") && !t[k].Is("NONCLUSTERED")) || t[k].Kind == Kind.Quoted) cols.Add(t[k].Text.Trim('[', ']', '"'));
            return cols.Count == 1 && cols[0].Equals(column.Trim('[', ']', '"'), StringComparison.OrdinalIgnoreCase);
        }

        #endregion

        #region Expressions

        private static List<Token> RewriteExpressions(List<Token> tokens, ICollection<string> schemas)
        {
            var result = new List<Token>();
            for (int i = 0; i < tokens.Count; i++)
            {
                var t = tokens[i];
                int next = Next(tokens, i);
                // N'text' -> 'text'
                if (t.Kind == Kind.Word && t.Text.Equals("N", StringComparison.OrdinalIgnoreCase) && i + 1 < tokens.Count && tokens[i + 1].Kind == Kind.String)
                    continue;
                // dbo.Table / Schema.Table -> Table
                if ((t.Kind == Kind.Word || t.Kind == Kind.Quoted) && At(tokens, next, ".") && !At(tokens, Prev(tokens, i), ".") && IsSchema(t.Text, schemas)
                    && next + 1 < tokens.Count && (tokens[next + 1].Kind == Kind.Word || tokens[next + 1].Kind == Kind.Quoted))
                {
                    i = next;
                    continue;
                }
                if (t.Is("INFORMATION_SCHEMA") && At(tokens, next, "."))
                {
                    int view = Next(tokens, next);
                    if (At(tokens, view, "TABLES") || At(tokens, view, "COLUMNS"))
                    {
                        result.AddRange(Tokenize(At(tokens, view, "TABLES") ? InformationSchemaTables : InformationSchemaColumns));
                        i = view;
                        continue;
                    }
                }
                if (t.Is("CLUSTERED") || t.Is("NONCLUSTERED"))
                    continue;
                // COLLATE SQL_..._CI_...: SQLite knows only its own collations; NOCASE compares without case
                if (t.Kind == Kind.Word && t.Text.StartsWith("SQL_", StringComparison.OrdinalIgnoreCase) && Prev(tokens, i) >= 0 && tokens[Prev(tokens, i)].Is("COLLATE"))
                {
                    // SQLite's NOCASE folds case only for the ASCII letters A to Z. Under it, 'É'
                    // and 'é' compare unequal, while a case-insensitive SQL Server Compact
                    // collation treats them as equal.
                    result.Add(new Token(Kind.Word, t.Text.IndexOf("_CI_", StringComparison.OrdinalIgnoreCase) >= 0 ? "NOCASE" : "BINARY"));
                    continue;
                }
                // INSERT [INTO] t, DELETE [FROM] t: T-SQL may leave the keyword out ("ON DELETE CASCADE" is no statement)
                if ((t.Is("INSERT") && !At(tokens, next, "INTO"))
                    || (t.Is("DELETE") && !At(tokens, next, "FROM") && !(Prev(tokens, i) >= 0 && tokens[Prev(tokens, i)].Is("ON"))))
                {
                    result.Add(new Token(Kind.Word, t.Text + (t.Is("INSERT") ? " INTO" : " FROM")));
                    continue;
                }
                // 'text' + x: T-SQL joins strings with +, SQLite with ||
                if (t.Is("+") && (Prev(tokens, i) >= 0 && tokens[Prev(tokens, i)].Kind == Kind.String || next < tokens.Count && tokens[next].Kind == Kind.String
                                  || next + 1 < tokens.Count && tokens[next].Is("N") && tokens[next + 1].Kind == Kind.String))
                {
                    result.Add(new Token(Kind.Punct, "||"));
                    continue;
                }
                if (t.Is("@@IDENTITY")) { result.Add(new Token(Kind.Word, "last_insert_rowid()")); continue; }
                if (t.Is("@@ROWCOUNT")) { result.Add(new Token(Kind.Word, "changes()")); continue; }
                if (t.Kind == Kind.Word && At(tokens, next, "("))
                {
                    int close = Close(tokens, next);
                    var args = new List<List<Token>>();
                    foreach (var a in Split(tokens.GetRange(next + 1, close - next - 1), ","))
                        args.Add(RewriteExpressions(a, schemas));
                    var call = RewriteFunction(t.Text.ToUpperInvariant(), args);
                    if (call != null)
                    {
                        result.AddRange(Tokenize(call));
                        i = close;
                        continue;
                    }
                }
                result.Add(t);
            }
            return result;
        }

        private static bool IsSchema(string name, ICollection<string> schemas)
        {
            name = name.Trim('[', ']', '"');
            if (name.Equals("dbo", StringComparison.OrdinalIgnoreCase))
                return true;
            if (schemas != null)
                foreach (var s in schemas)
                    if (name.Equals(s, StringComparison.OrdinalIgnoreCase))
                        return true;
            return false;
        }

        private static string RewriteFunction(string name, List<List<Token>> args)
        {
            Func<int, string> arg = k => Join(args[k]).Trim();
            bool none = args.Count == 1 && arg(0).Length == 0;
            switch (name)
            {
                case "GETDATE":
                case "SYSDATETIME":
                    // SQLite's datetime() returns text of the form yyyy-MM-dd HH:mm:ss, with whole
                    // seconds only. SQL Server Compact's GETDATE returns a datetime value that
                    // keeps fractions of a second.
                    return none ? "datetime('now', 'localtime')" : null;
                case "GETUTCDATE":
                case "SYSUTCDATETIME":
                    return none ? "datetime('now')" : null;
                case "NEWID":
                    // The result is a lowercase text string in the 8-4-4-4-12 layout, not a
                    // uniqueidentifier value as SQL Server Compact's NEWID returns.
                    return none ? NewGuid : null;
                case "SCOPE_IDENTITY":
                    return none ? "last_insert_rowid()" : null;
                case "LEN":
                    // SQLite's length counts trailing spaces, so LEN('ab  ') gives 4 here. SQL
                    // Server Compact's LEN leaves trailing blanks out and gives 2.
                    return "length(" + arg(0) + ")";
                case "DATALENGTH":
                    // The BLOB cast counts bytes in the database's text encoding. In a UTF-8
                    // database DATALENGTH('abc') gives 3, while SQL Server Compact, whose
                    // character types are all Unicode (UTF-16), gives 6.
                    return "length(CAST(" + arg(0) + " AS BLOB))";
                case "ISNULL":
                    return "ifnull(" + arg(0) + ", " + arg(1) + ")";
                case "SUBSTRING":
                    return "substr(" + arg(0) + ", " + arg(1) + ", " + arg(2) + ")";
                case "LEFT":
                    return args.Count == 2 ? "substr(" + arg(0) + ", 1, " + arg(1) + ")" : null;
                case "RIGHT":
                    return args.Count == 2 ? "substr(" + arg(0) + ", -(" + arg(1) + "))" : null;
                case "CHARINDEX":
                    return args.Count == 2 ? "instr(" + arg(1) + ", " + arg(0) + ")" : null;
                case "CONVERT":
                    return Cast(Trim(args[1]), arg(0));
                case "CAST":
                    {
                        var inner = Trim(args[0]);
                        int depth = 0, asAt = -1;
                        for (int k = 0; k < inner.Count; k++)
                        {
                            if (inner[k].Is("(")) depth++;
                            else if (inner[k].Is(")")) depth--;
                            else if (depth == 0 && inner[k].Is("AS")) asAt = k;
                        }
                        return asAt < 0 ? null : Cast(Trim(inner.GetRange(0, asAt)), Join(inner.GetRange(asAt + 1, inner.Count - asAt - 1)).Trim());
                    }
                case "DATEPART":
                    {
                        string format;
                        switch (arg(0).Trim('\'').ToLowerInvariant())
                        {
                            case "year": case "yy": case "yyyy": format = "%Y"; break;
                            case "month": case "mm": case "m": format = "%m"; break;
                            case "day": case "dd": case "d": format = "%d"; break;
                            case "hour": case "hh": format = "%H"; break;
                            case "minute": case "mi": case "n": format = "%M"; break;
                            case "second": case "ss": case "s": format = "%S"; break;
                            case "dayofyear": case "dy": case "y": format = "%j"; break;
                            default: return null;
                        }
                        return "CAST(strftime('" + format + "', " + arg(1) + ") AS INTEGER)";
                    }
                default:
                    return null;
            }
        }

        /// <summary>
        /// CAST to a date or GUID type would give SQLite's NUMERIC affinity and destroy the text these values are
        /// stored as: the value stays text, a date literal takes the stored form (yyyy-MM-dd HH:mm:ss.FFFFFFF).
        /// </summary>
        private static string Cast(List<Token> expr, string type)
        {
            string bare = type.Trim('[', ']').ToLowerInvariant();
            int paren = bare.IndexOf('(');
            if (paren > 0) bare = bare.Substring(0, paren).Trim();
            string text = Join(expr).Trim();
            switch (bare)
            {
                case "datetime":
                case "datetime2":
                case "smalldatetime":
                case "date":
                    if (expr.Count == 1 && expr[0].Kind == Kind.String
                        && DateTime.TryParse(expr[0].Text.Trim('\''), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, out var date))
                        return "'" + date.ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF", Globalization.CultureInfo.InvariantCulture) + "'";
                    return "(" + text + ")";
                case "uniqueidentifier":
                    return expr.Count == 1 && expr[0].Kind == Kind.String ? text.ToLowerInvariant() : "(" + text + ")";
                default:
                    return "CAST(" + text + " AS " + type + ")";
            }
        }

        /// <summary>SELECT [DISTINCT] TOP (n) ... -> SELECT [DISTINCT] ... LIMIT n, at the end of the same query level.</summary>
        private static void RewriteTop(List<Token> tokens)
        {
            for (int i = tokens.Count - 1; i >= 0; i--)
            {
                if (!tokens[i].Is("SELECT"))
                    continue;
                int top = Next(tokens, i);
                if (At(tokens, top, "DISTINCT") || At(tokens, top, "ALL"))
                    top = Next(tokens, top);
                if (!At(tokens, top, "TOP"))
                    continue;
                int countStart = Next(tokens, top), countEnd = countStart;
                if (At(tokens, countStart, "("))
                    countEnd = Close(tokens, countStart);
                if (countEnd >= tokens.Count)
                    continue;
                var count = Join(tokens.GetRange(countStart, countEnd - countStart + 1));
                tokens.RemoveRange(top, countEnd - top + 1);
                int depth = 0, end = top;
                for (; end < tokens.Count; end++)
                {
                    if (tokens[end].Is("(")) depth++;
                    else if (tokens[end].Is(")") && --depth < 0) break;
                    else if (depth == 0 && (tokens[end].Is("UNION") || tokens[end].Is("EXCEPT") || tokens[end].Is("INTERSECT"))) break;
                }
                tokens.Insert(end, new Token(Kind.Word, " LIMIT " + count + " "));
                // A member of UNION/EXCEPT/INTERSECT takes no LIMIT of its own in SQLite: it becomes a subquery.
                int before = Prev(tokens, i);
                if (end + 1 < tokens.Count && depth == 0 && !tokens[end + 1].Is(")")
                    || At(tokens, before, "UNION") || At(tokens, before, "ALL") || At(tokens, before, "EXCEPT") || At(tokens, before, "INTERSECT"))
                {
                    tokens.Insert(end + 1, new Token(Kind.Punct, ")"));
                    tokens.Insert(i, new Token(Kind.Word, "SELECT * FROM ("));
                }
            }
        }

        /// <summary>OFFSET n ROWS [FETCH NEXT m ROWS ONLY] -> LIMIT m OFFSET n.</summary>
        private static void RewriteOffsetFetch(List<Token> tokens)
        {
            for (int i = 0; i < tokens.Count; i++)
            {
                if (!tokens[i].Is("OFFSET"))
                    continue;
                int rows = i + 1;
                while (rows < tokens.Count && !tokens[rows].Is("ROWS") && !tokens[rows].Is("ROW")) rows++;
                if (rows >= tokens.Count)
                    continue;
                string offset = Join(tokens.GetRange(i + 1, rows - i - 1)).Trim();
                string limit = "-1";
                int last = rows;
                int fetch = Next(tokens, rows);
                if (At(tokens, fetch, "FETCH"))
                {
                    int from = Next(tokens, Next(tokens, fetch)), to = from;
                    while (to < tokens.Count && !tokens[to].Is("ROWS") && !tokens[to].Is("ROW")) to++;
                    limit = Join(tokens.GetRange(from, to - from)).Trim();
                    last = Next(tokens, to); // ONLY
                }
                tokens.RemoveRange(i, Math.Min(last, tokens.Count - 1) - i + 1);
                tokens.Insert(i, new Token(Kind.Word, "LIMIT " + limit + " OFFSET " + offset));
            }
        }

        #endregion
    }
}
