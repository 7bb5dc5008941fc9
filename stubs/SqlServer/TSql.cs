// Stand-in for SQL Server on PostgreSQL: splits the T-SQL its callers send into statements and translates them to PostgreSQL.
using System.Text;

namespace SqlServerStandIn;

enum TokKind { Space, Word, Ident, Str, Var, Num, Op, Open, Close, Comma, Semi, Dot }

/// <summary>A T-SQL token; Ident holds the name without brackets or quotes, Str the literal without its N prefix.</summary>
sealed record Tok(TokKind Kind, string Text)
{
    public bool Is(string word) => Kind == TokKind.Word && Text.Equals(word, StringComparison.OrdinalIgnoreCase);
    public string Name => Kind is TokKind.Word or TokKind.Ident ? Text : null;
}

/// <summary>An error to send back with a SQL Server error number.</summary>
sealed class SqlError(int number, string message, byte severity = 16) : Exception(message)
{
    public int Number = number;
    public byte Severity = severity;
}

static class TSql
{
    public static List<Tok> Lex(string s)
    {
        var toks = new List<Tok>();
        int i = 0;
        while (i < s.Length)
        {
            char c = s[i];
            int start = i;
            if (char.IsWhiteSpace(c))
            {
                while (i < s.Length && char.IsWhiteSpace(s[i])) i++;
                toks.Add(new(TokKind.Space, s[start..i]));
            }
            else if (c == '-' && At(s, i + 1) == '-')
            {
                while (i < s.Length && s[i] != '\n') i++;
                toks.Add(new(TokKind.Space, " "));
            }
            else if (c == '/' && At(s, i + 1) == '*')
            {
                int depth = 0;
                do
                {
                    if (s[i] == '/' && At(s, i + 1) == '*') { depth++; i += 2; }
                    else if (s[i] == '*' && At(s, i + 1) == '/') { depth--; i += 2; }
                    else i++;
                } while (depth > 0 && i < s.Length);
                toks.Add(new(TokKind.Space, " "));
            }
            else if (c == '\'' || (c is 'N' or 'n' && At(s, i + 1) == '\''))
            {
                if (c != '\'') start = ++i;
                i++;
                while (i < s.Length && !(s[i] == '\'' && At(s, i + 1) != '\'')) i += s[i] == '\'' ? 2 : 1;
                i++;
                toks.Add(new(TokKind.Str, s[start..Math.Min(i, s.Length)]));
            }
            else if (c is '[' or '"')
            {
                char close = c == '[' ? ']' : '"';
                var sb = new StringBuilder();
                for (i++; i < s.Length; i++)
                {
                    if (s[i] == close && At(s, i + 1) == close) { sb.Append(close); i++; }
                    else if (s[i] == close) break;
                    else sb.Append(s[i]);
                }
                i++;
                toks.Add(new(TokKind.Ident, sb.ToString()));
            }
            else if (c == '@')
            {
                i++;
                if (At(s, i) == '@') i++;
                while (i < s.Length && IsWordChar(s[i])) i++;
                toks.Add(new(TokKind.Var, s[start..i]));
            }
            else if (char.IsDigit(c) || (c == '.' && char.IsDigit(At(s, i + 1))))
            {
                while (i < s.Length && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                if (At(s, i) is 'e' or 'E' && (char.IsDigit(At(s, i + 1)) || At(s, i + 1) is '+' or '-')) { i += 2; while (i < s.Length && char.IsDigit(s[i])) i++; }
                toks.Add(new(TokKind.Num, s[start..i]));
            }
            else if (IsWordChar(c))
            {
                while (i < s.Length && IsWordChar(s[i])) i++;
                toks.Add(new(TokKind.Word, s[start..i]));
            }
            else
            {
                i++;
                var kind = c switch { '(' => TokKind.Open, ')' => TokKind.Close, ',' => TokKind.Comma, ';' => TokKind.Semi, '.' => TokKind.Dot, _ => TokKind.Op };
                if (kind == TokKind.Op && "<>!".Contains(c) && At(s, i) is '=' or '>' or '<') i++;
                toks.Add(new(kind, s[start..i]));
            }
        }
        return toks;
    }

    static char At(string s, int i) => i < s.Length ? s[i] : '\0';
    static bool IsWordChar(char c) => char.IsLetterOrDigit(c) || c is '_' or '#' or '$';

    static readonly HashSet<string> Starters = new(StringComparer.OrdinalIgnoreCase)
        { "SELECT", "INSERT", "UPDATE", "DELETE", "EXEC", "EXECUTE", "SET", "DECLARE", "BEGIN", "COMMIT", "ROLLBACK", "SAVE", "USE", "TRUNCATE" };

    /// <summary>Splits a batch into statements: at semicolons, and where a statement keyword starts a new one at the top level
    /// (T-SQL needs no separator: LINQ to SQL sends an INSERT and the SELECT of the new identity on two lines).</summary>
    public static List<List<Tok>> Split(List<Tok> toks)
    {
        var stmts = new List<List<Tok>>();
        var cur = new List<Tok>();
        int depth = 0;
        string first = null, prev = null;
        bool sawValues = false, sawSet = false;
        foreach (var t in toks)
        {
            if (t.Kind == TokKind.Open) depth++;
            else if (t.Kind == TokKind.Close) depth--;
            bool split = false;
            if (depth == 0 && t.Kind == TokKind.Semi) { split = true; }
            else if (depth == 0 && t.Kind == TokKind.Word && first != null && Starters.Contains(t.Text))
            {
                string w = t.Text.ToUpperInvariant();
                // SQL Server parses the whole batch, but here the split is guessed from keywords.
                // A SELECT inside an INSERT before VALUES stays in that INSERT, as INSERT ...
                // SELECT. Only the first top-level SET stays with its UPDATE.
                split = w switch
                {
                    "SELECT" => prev is not ("UNION" or "ALL" or "EXCEPT" or "INTERSECT") && (first != "INSERT" || sawValues),
                    "SET" => !(first == "UPDATE" && !sawSet),
                    "BEGIN" or "COMMIT" or "ROLLBACK" or "SAVE" => first is not ("BEGIN" or "COMMIT" or "ROLLBACK" or "SAVE"),
                    _ => true,
                };
            }
            if (split)
            {
                if (first != null) stmts.Add(cur);
                cur = [];
                first = null; prev = null; sawValues = sawSet = false;
                if (t.Kind == TokKind.Semi) continue;
            }
            cur.Add(t);
            if (t.Kind == TokKind.Space) continue;
            if (t.Kind == TokKind.Word)
            {
                string w = t.Text.ToUpperInvariant();
                first ??= w;
                if (depth == 0 && w == "VALUES") sawValues = true;
                if (depth == 0 && w == "SET") sawSet = true;
                prev = w;
            }
            else
            {
                first ??= t.Kind.ToString();
                prev = null;
            }
        }
        if (first != null) stmts.Add(cur);
        return stmts;
    }

    /// <summary>Index of the next token that is not white space, or end.</summary>
    public static int Next(List<Tok> t, int i, int end)
    {
        while (i < end && t[i].Kind == TokKind.Space) i++;
        return i;
    }

    /// <summary>Index of the parenthesis that closes the one at <paramref name="open"/>.</summary>
    public static int Match(List<Tok> t, int open)
    {
        int depth = 0;
        for (int i = open; i < t.Count; i++)
        {
            if (t[i].Kind == TokKind.Open) depth++;
            else if (t[i].Kind == TokKind.Close && --depth == 0) return i;
        }
        throw new SqlError(102, "Incorrect syntax: missing ')'.");
    }

    /// <summary>Ranges of the comma-separated items in [a, b) at the top level.</summary>
    public static List<(int A, int B)> Items(List<Tok> t, int a, int b)
    {
        var list = new List<(int, int)>();
        int depth = 0, start = a;
        for (int i = a; i < b; i++)
        {
            if (t[i].Kind == TokKind.Open) depth++;
            else if (t[i].Kind == TokKind.Close) depth--;
            else if (t[i].Kind == TokKind.Comma && depth == 0) { list.Add((start, i)); start = i + 1; }
        }
        list.Add((start, b));
        return list;
    }

    /// <summary>PostgreSQL type for a T-SQL type name in CAST, CONVERT or a declaration.</summary>
    public static string MapType(List<Tok> t, int a, int b)
    {
        a = Next(t, a, b);
        string name = t[a].Name?.ToLowerInvariant() ?? "";
        int open = Next(t, a + 1, b);
        string args = open < b && t[open].Kind == TokKind.Open ? string.Concat(t.GetRange(open + 1, Match(t, open) - open - 1).Select(x => x.Text)).Trim() : null;
        bool max = args != null && args.Equals("max", StringComparison.OrdinalIgnoreCase);
        // Here char and varchar without a length become char(30) and text everywhere. SQL Server
        // gives them length 30 only in CAST and CONVERT, and length 1 in declarations. Also,
        // tinyint widens to smallint with no 0 to 255 check, and an unknown name passes through
        // lower-cased.
        return name switch
        {
            "int" or "integer" => "integer",
            "tinyint" or "smallint" => "smallint",
            "bigint" => "bigint",
            "bit" => "boolean",
            "decimal" or "numeric" or "dec" => args == null ? "numeric(18,0)" : $"numeric({args})",
            "money" or "smallmoney" => "numeric(19,4)",
            "float" => "double precision",
            "real" => "real",
            "datetime" or "smalldatetime" or "datetime2" => "timestamp",
            "date" => "date",
            "time" => "time",
            "datetimeoffset" => "timestamptz",
            "char" or "nchar" => args == null ? "char(30)" : $"char({args})",
            "varchar" or "nvarchar" => args == null || max ? "text" : $"varchar({args})",
            "text" or "ntext" or "sysname" or "sql_variant" => "text",
            "uniqueidentifier" => "uuid",
            "binary" or "varbinary" or "image" or "timestamp" or "rowversion" => "bytea",
            _ => name,
        };
    }
}

/// <summary>Translates one statement to PostgreSQL: bracketed names lower-cased, N'' literals, TOP, CONVERT, CAST, ISNULL,
/// DATEPART/DATEADD/DATEDIFF (emulated in dbo), LIKE (case-insensitive as SQL Server's default collation), @@ variables,
/// @parameters as $1, $2... Functions such as GETDATE, LEN, SCOPE_IDENTITY come from the emulation SQL in schema dbo.</summary>
sealed class Translator(List<Tok> t, Func<string, Param> lookup, Func<string, string> global)
{
    public readonly List<Param> Used = [];
    public readonly Dictionary<string, string> Spellings = new(StringComparer.OrdinalIgnoreCase);

    public string Run(int a, int b) => Tr(a, b);

    string Tr(int a, int b)
    {
        var sb = new StringBuilder();
        string limit = null;
        for (int i = a; i < b; i++)
        {
            var k = t[i];
            switch (k.Kind)
            {
                case TokKind.Ident:
                    Spellings.TryAdd(k.Text, k.Text);
                    sb.Append('"').Append(k.Text.ToLowerInvariant().Replace("\"", "\"\"")).Append('"');
                    break;
                case TokKind.Var:
                    sb.Append(Var(k.Text));
                    break;
                case TokKind.Open:
                    {
                        int c = TSql.Match(t, i);
                        sb.Append('(').Append(Tr(i + 1, c)).Append(')');
                        i = c;
                        break;
                    }
                case TokKind.Word:
                    i = Word(i, b, sb, ref limit);
                    break;
                default:
                    sb.Append(k.Text);
                    break;
            }
        }
        // LIMIT lands at the end of the range being translated. So a TOP in a SELECT joined by
        // UNION limits the combined result, whereas SQL Server's TOP limits only its own SELECT.
        if (limit != null) sb.Append(" LIMIT ").Append(limit);
        return sb.ToString();
    }

    int Word(int i, int b, StringBuilder sb, ref string limit)
    {
        var k = t[i];
        string u = k.Text.ToUpperInvariant();
        int n = TSql.Next(t, i + 1, b);
        bool call = n < b && t[n].Kind == TokKind.Open;
        if (u == "TOP")
        {
            // TOP (n) or TOP n: becomes LIMIT at the end of this SELECT
            if (call) { int c = TSql.Match(t, n); limit = Tr(n + 1, c); return c; }
            limit = Tr(n, n + 1);
            int p = TSql.Next(t, n + 1, b);
            return p < b && t[p].Is("PERCENT") ? throw new SqlError(102, "TOP ... PERCENT is not supported by the stand-in.") : n;
        }
        if (call)
        {
            int c = TSql.Match(t, n);
            switch (u)
            {
                case "ISNULL":
                    // Here coalesce takes its type from all its arguments and accepts any number
                    // of them. SQL Server's ISNULL takes exactly two and returns the type of the
                    // first.
                    sb.Append("coalesce");
                    return i;
                case "COUNT_BIG":
                    sb.Append("pg_catalog.count");
                    return i;
                case "DATEPART" or "DATEADD" or "DATEDIFF":
                    {
                        var items = TSql.Items(t, n + 1, c);
                        string part = t[TSql.Next(t, items[0].A, items[0].B)].Text.ToLowerInvariant();
                        sb.Append("dbo.").Append(u.ToLowerInvariant()).Append("('").Append(part).Append('\'');
                        foreach (var (a, e) in items.Skip(1)) sb.Append(", ").Append(Tr(a, e));
                        sb.Append(')');
                        return c;
                    }
                case "CONVERT":
                    {
                        var items = TSql.Items(t, n + 1, c);
                        string type = TSql.MapType(t, items[0].A, items[0].B);
                        string expr = Tr(items[1].A, items[1].B);
                        string style = items.Count > 2 ? Tr(items[2].A, items[2].B).Trim() : null;
                        sb.Append(Convert(type, expr, style));
                        return c;
                    }
                case "CAST":
                    {
                        int asAt = -1, depth = 0;
                        for (int j = n + 1; j < c; j++)
                        {
                            if (t[j].Kind == TokKind.Open) depth++;
                            else if (t[j].Kind == TokKind.Close) depth--;
                            else if (depth == 0 && t[j].Is("AS")) asAt = j;
                        }
                        if (asAt < 0) throw new SqlError(102, "Incorrect syntax near 'CAST'.");
                        sb.Append("CAST(").Append(Tr(n + 1, asAt)).Append(" AS ").Append(TSql.MapType(t, asAt + 1, c)).Append(')');
                        return c;
                    }
            }
        }
        // LIKE is always case-insensitive here, whatever the collation, whereas in SQL Server that
        // depends on the column or database collation.
        if (u == "LIKE") { sb.Append("ILIKE"); return i; }
        Spellings.TryAdd(k.Text, k.Text);
        sb.Append(k.Text);
        return i;
    }

    static readonly Dictionary<string, string> DateStyles = new()
    {
        ["101"] = "MM/DD/YYYY", ["103"] = "DD/MM/YYYY", ["104"] = "DD.MM.YYYY", ["105"] = "DD-MM-YYYY", ["108"] = "HH24:MI:SS",
        ["110"] = "MM-DD-YYYY", ["112"] = "YYYYMMDD", ["120"] = "YYYY-MM-DD HH24:MI:SS", ["121"] = "YYYY-MM-DD HH24:MI:SS.MS",
        ["126"] = "YYYY-MM-DD\"T\"HH24:MI:SS.MS",
    };

    /// <summary>CONVERT(type, expr, style): day-first text styles parse as they are (the session's DateStyle is DMY),
    /// month-first ones through to_timestamp; a date converted to text with a style goes through to_char.</summary>
    static string Convert(string type, string expr, string style)
    {
        // A style missing from DateStyles, such as a two-digit-year style or a number style, is
        // dropped, and the value is cast plainly.
        if (style == null || !DateStyles.TryGetValue(style, out var fmt)) return $"CAST({expr} AS {type})";
        if (type is "timestamp" or "date" or "time")
            return style is "101" or "110" ? $"CAST(to_timestamp({expr}, '{fmt}') AS {type})" : $"CAST({expr} AS {type})";
        if (type == "text" || type.StartsWith("varchar") || type.StartsWith("char"))
            return $"CAST(to_char({expr}, '{fmt}') AS {type})";
        return $"CAST({expr} AS {type})";
    }

    string Var(string name)
    {
        if (name.StartsWith("@@")) return global(name.ToUpperInvariant()) ?? throw new SqlError(137, $"{name} is not supported by the stand-in.");
        var p = lookup(name) ?? throw new SqlError(137, $"Must declare the scalar variable \"{name}\".", 15);
        int idx = Used.IndexOf(p);
        if (idx < 0) { Used.Add(p); idx = Used.Count - 1; }
        return "$" + (idx + 1);
    }
}
