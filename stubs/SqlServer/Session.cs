// Stand-in for SQL Server on PostgreSQL: one client connection (login, SQL batches, RPC, transactions) run on PostgreSQL through Npgsql.
using System.Collections.Concurrent;
using System.Data;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using Npgsql;
using NpgsqlTypes;

namespace SqlServerStandIn;

/// <summary>A parameter of an RPC request (sp_executesql's or a procedure's), with its SQL Server type.</summary>
sealed class Param
{
    public string Name;
    public SqlType Type;
    public object Value;
    public bool Output;
    public int Ordinal;
}

/// <summary>An argument of a procedure call: its name (null when positional), its PostgreSQL expression, and the
/// parameter that receives its output value.</summary>
sealed record Arg(string Name, string Expr, Param Target);

/// <summary>The rows of one PostgreSQL statement, read before anything goes back to the client.</summary>
sealed class ResultSet
{
    public List<(string Name, string PgType, uint Table, short Column)> Columns = [];
    public List<object[]> Rows = [];
    public int Affected;
}

sealed partial class Session(TcpClient client, Settings settings, ushort spid)
{
    const byte Done = 0xFD, DoneProc = 0xFE, DoneInProc = 0xFF;
    readonly TdsChannel io = new(client.GetStream()) { Spid = spid };
    string login;
    NpgsqlConnection pg;
    NpgsqlTransaction tx;
    int tranCount;
    bool txFailed;
    long txId, rowCount;
    static long lastTxId = DateTime.UtcNow.Ticks;
    static readonly ConcurrentDictionary<uint, Dictionary<short, string>> Domains = new();

    public void Run()
    {
        try
        {
            while (true)
            {
                var msg = io.Read(out byte type);
                if (msg == null) return;
                if (io.ResetRequested)
                {
                    io.ResetRequested = false;
                    if (tx != null) EndTransaction(false);
                }
                if (pg != null && pg.State != ConnectionState.Open && tx == null) // PostgreSQL went away (restart, dropped database)
                {
                    pg.Close();
                    pg.Open();
                }
                var w = new TdsWriter();
                switch (type)
                {
                    case 0x12: io.Send(4, PreLoginResponse()); continue;
                    case 0x10: Login(msg, w); break;
                    case 0x01 when login != null: Batch(msg, w); break;
                    case 0x03 when login != null: Rpc(msg, w); break;
                    case 0x0E when login != null: TransactionRequest(msg, w); break;
                    case 0x06: w.Done(Done, TdsWriter.DoneAttn, 0, 0); break;
                    default: throw new IOException($"unexpected TDS packet type {type}");
                }
                io.Send(4, w.ToArray());
                if (type == 0x10)
                {
                    if (login == null) return;
                    io.PacketSize = BitConverter.ToInt32(msg, 8);
                }
            }
        }
        catch (Exception e) when (e is IOException or SocketException or ObjectDisposedException) { }
        catch (Exception e) { Log.Write(spid, "session ended: " + e); }
        finally
        {
            pg?.Dispose();
            client.Dispose();
        }
    }

    // PRELOGIN answer: version 11.0.2100, encryption not supported, no instance, no MARS.
    static byte[] PreLoginResponse()
    {
        (byte Token, byte[] Data)[] options = [(0, [11, 0, 0x08, 0x34, 0, 0]), (1, [2]), (2, [0]), (3, []), (4, [0])];
        var body = new List<byte>();
        int offset = options.Length * 5 + 1;
        foreach (var (token, data) in options)
        {
            body.AddRange([token, (byte)(offset >> 8), (byte)offset, 0, (byte)data.Length]);
            offset += data.Length;
        }
        body.Add(0xFF);
        foreach (var (_, data) in options) body.AddRange(data);
        return [.. body];
    }

    void Login(byte[] m, TdsWriter w)
    {
        string Field(int at) => Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2);
        string user = Field(40), database = Field(68);
        var pw = new byte[BitConverter.ToUInt16(m, 46) * 2];
        for (int i = 0; i < pw.Length; i++)
        {
            int b = m[BitConverter.ToUInt16(m, 44) + i] ^ 0xA5;
            pw[i] = (byte)((b << 4 | b >> 4) & 0xFF);
        }
        if (database == "") database = settings.Database;
        if (!settings.Logins.TryGetValue(user, out var password) || password != Encoding.Unicode.GetString(pw))
        {
            w.Message(true, 18456, 1, 14, $"Login failed for user '{user}'.");
            w.Done(Done, TdsWriter.DoneError, 0, 0);
            Log.Write(spid, $"login refused: {user}");
            return;
        }
        var cs = new NpgsqlConnectionStringBuilder(settings.Postgres)
        {
            Database = database,
            IncludeErrorDetail = true,
            Options = $"-c search_path=dbo,pg_catalog,public -c DateStyle=ISO,DMY -c syvoza.login={user}",
        };
        try
        {
            pg = new NpgsqlConnection(cs.ConnectionString);
            pg.Open();
        }
        catch (PostgresException e) when (e.SqlState == "3D000")
        {
            w.Message(true, 4060, 1, 11, $"Cannot open database \"{database}\" requested by the login. The login failed.");
            w.Message(true, 18456, 1, 14, $"Login failed for user '{user}'.");
            w.Done(Done, TdsWriter.DoneError, 0, 0);
            return;
        }
        login = user;
        Log.Write(spid, $"login {user} on {database}");
        w.EnvChange(1, database, "master");
        w.Message(false, 5701, 2, 0, $"Changed database context to '{database}'.");
        w.EnvChange(7, TdsWriter.Collation, []);
        // The language is always set to Français, whatever language the login asks for, where SQL
        // Server uses the requested language or the login's default.
        w.EnvChange(2, "Français", "");
        w.Message(false, 5703, 1, 0, "Changed language setting to Français.");
        w.LoginAck();
        w.EnvChange(4, BitConverter.ToInt32(m, 8).ToString(), "4096");
        w.Done(Done, 0, 0, 0);
    }

    void Batch(byte[] m, TdsWriter w)
    {
        var r = new TdsReader(m);
        r.SkipAllHeaders();
        string sql = r.Rest();
        if (Log.Debug) Log.Write(spid, "batch: " + sql);
        if (RunText(sql, [], w, false)) w.Done(Done, TxFlag, 0, 0);
    }

    void Rpc(byte[] m, TdsWriter w)
    {
        var r = new TdsReader(m);
        r.SkipAllHeaders();
        while (!r.End)
        {
            int nameLength = r.U16();
            string proc = nameLength == 0xFFFF ? (int)r.U16() switch { 10 => "sp_executesql", int id => $"system procedure {id}" } : r.Ucs2(nameLength);
            r.U16();
            var ps = new List<Param>();
            try
            {
                while (!r.End && m[r.Pos] is not (0x80 or 0xFE or 0xFF))
                {
                    var p = new Param { Name = r.BVarChar(), Output = (r.U8() & 1) != 0, Ordinal = ps.Count };
                    var wire = TdsTypes.ReadTypeInfo(r);
                    p.Type = wire.Type;
                    p.Value = TdsTypes.ReadValue(r, wire);
                    ps.Add(p);
                }
            }
            catch (NotSupportedException e)
            {
                Error(w, e);
                w.Done(DoneProc, TdsWriter.DoneError | TxFlag, 0, 0);
                return;
            }
            bool more = !r.End;
            if (more) r.U8();
            if (Log.Debug) Log.Write(spid, $"rpc {proc}: " + string.Join(", ", ps.Select(p => $"{p.Name}={p.Value}{(p.Output ? " OUT" : "")}")));
            int status = 0;
            bool ok;
            if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
                ok = RunText(ps.Count > 0 ? ps[0].Value as string ?? "" : "", ps.Skip(2).ToList(), w, true);
            else
            {
                try
                {
                    status = CallProc(proc, ps.Select(p => new Arg(p.Name == "" ? null : p.Name, null, p)).ToList(), [], w);
                    ok = true;
                }
                catch (Exception e) { Error(w, e); ok = false; }
            }
            if (ok)
            {
                w.U8(0x79);
                w.I32(status);
                foreach (var p in ps.Where(p => p.Output)) w.ReturnValue(p.Ordinal, p.Name, p.Type, p.Value);
            }
            w.Done(DoneProc, (ok ? 0 : TdsWriter.DoneError) | (more ? TdsWriter.DoneMore : 0) | TxFlag, 0, 0);
        }
    }

    int TxFlag => tx != null ? 4 : 0;

    /// <summary>Runs each statement of a batch or of sp_executesql; on the first error, sends it and stops.</summary>
    bool RunText(string sql, List<Param> ps, TdsWriter w, bool inProc)
    {
        foreach (var st in TSql.Split(TSql.Lex(sql)))
        {
            try { Statement(st, ps, w, inProc ? DoneInProc : Done); }
            catch (Exception e)
            {
                // The rest of the batch is dropped after any error. In SQL Server, a
                // statement-level error such as a constraint violation lets the following
                // statements run.
                Error(w, e);
                if (!inProc) w.Done(Done, TdsWriter.DoneError | TxFlag, 0, 0);
                return false;
            }
        }
        return true;
    }

    void Statement(List<Tok> st, List<Param> ps, TdsWriter w, byte done)
    {
        int i = TSql.Next(st, 0, st.Count);
        string head = st[i].Kind == TokKind.Word ? st[i].Text.ToUpperInvariant() : "";
        int j = TSql.Next(st, i + 1, st.Count);
        string second = j < st.Count ? st[j].Text.ToUpperInvariant() : "";
        string name = TSql.Next(st, j + 1, st.Count) is int k && k < st.Count ? st[k].Text : "";
        switch (head)
        {
            // SET options other than assigning a variable, and USE, are accepted and ignored here,
            // so they change nothing. SQL Server applies the option or switches the database
            // context.
            case "SET" when j < st.Count && st[j].Kind != TokKind.Var:
            case "USE":
                break;
            case "BEGIN" when second is "TRAN" or "TRANSACTION":
                BeginTransaction(w);
                break;
            case "COMMIT":
                if (tx == null) throw new SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                if (--tranCount == 0) EndTransaction(true, w);
                break;
            // A named ROLLBACK rolls back to that savepoint through Npgsql, even when the name is
            // the one given to BEGIN TRAN. With no transaction open it does nothing, whereas SQL
            // Server raises error 3903.
            case "ROLLBACK" when second is "TRAN" or "TRANSACTION" && name != "":
                tx?.Rollback(name);
                break;
            case "ROLLBACK":
                if (tx == null) throw new SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                EndTransaction(false, w);
                break;
            case "SAVE":
                (tx ?? throw new SqlError(628, "Cannot issue SAVE TRANSACTION when there is no active transaction.")).Save(name);
                break;
            case "EXEC" or "EXECUTE":
                Exec(st, j, ps, w);
                w.Done(done, TdsWriter.DoneMore | TxFlag, TdsWriter.CmdExecute, 0);
                return;
            // These statements are refused with error 156, where SQL Server would run them.
            case "SET" or "DECLARE" or "IF" or "WHILE" or "PRINT" or "RAISERROR":
                throw new SqlError(156, $"The stand-in does not support T-SQL {head} statements.", 15);
            default:
                {
                    var tr = new Translator(st, n => ps.Find(p => p.Name.Equals(n, StringComparison.OrdinalIgnoreCase)), Global);
                    var rs = Execute(tr.Run(0, st.Count), tr.Used);
                    if (rs.Columns.Count > 0) Send(rs, w, tr.Spellings);
                    int cmd = head switch { "INSERT" => TdsWriter.CmdInsert, "UPDATE" => TdsWriter.CmdUpdate, "DELETE" => TdsWriter.CmdDelete, _ => TdsWriter.CmdSelect };
                    rowCount = cmd == TdsWriter.CmdSelect ? rs.Rows.Count : rs.Affected;
                    w.Done(done, TdsWriter.DoneMore | TdsWriter.DoneCount | TxFlag, cmd, rowCount);
                    return;
                }
        }
        w.Done(done, TdsWriter.DoneMore | TxFlag, 0, 0);
    }

    string Global(string name) => name switch
    {
        "@@IDENTITY" => "lastval()",
        "@@ROWCOUNT" => rowCount.ToString(),
        "@@TRANCOUNT" => tranCount.ToString(),
        "@@DATEFIRST" => "1",
        "@@SPID" => spid.ToString(),
        "@@ERROR" => "0",
        "@@SERVERNAME" => "'SYVOZA'",
        "@@LANGUAGE" => "'Français'",
        "@@VERSION" => "'Microsoft SQL Server 2012 - 11.0.2100 (SQL Server stand-in on PostgreSQL)'",
        _ => null,
    };

    /// <summary>EXEC [@status =] procedure [[@name =] value [OUTPUT], ...] inside a batch or sp_executesql.</summary>
    void Exec(List<Tok> st, int i, List<Param> ps, TdsWriter w)
    {
        Param Find(string n) => ps.Find(p => p.Name.Equals(n, StringComparison.OrdinalIgnoreCase));
        var tr = new Translator(st, Find, Global);
        Param status = null;
        int eq = TSql.Next(st, i + 1, st.Count);
        if (st[i].Kind == TokKind.Var && eq < st.Count && st[eq].Text == "=")
        {
            status = Find(st[i].Text) ?? throw new SqlError(137, $"Must declare the scalar variable \"{st[i].Text}\".", 15);
            i = TSql.Next(st, eq + 1, st.Count);
        }
        var name = new StringBuilder();
        for (; i < st.Count && st[i].Kind is TokKind.Word or TokKind.Ident or TokKind.Dot; i++)
            name.Append(st[i].Kind == TokKind.Ident ? $"[{st[i].Text}]" : st[i].Text);
        var args = new List<Arg>();
        if (TSql.Next(st, i, st.Count) < st.Count)
        {
            foreach (var (a0, b0) in TSql.Items(st, i, st.Count))
            {
                int a = TSql.Next(st, a0, b0), b = b0;
                while (b > a && st[b - 1].Kind == TokKind.Space) b--;
                bool output = b > a && (st[b - 1].Is("OUTPUT") || st[b - 1].Is("OUT"));
                if (output) while (--b > a && st[b - 1].Kind == TokKind.Space) { }
                string argName = null;
                int e = TSql.Next(st, a + 1, b);
                if (st[a].Kind == TokKind.Var && e < b && st[e].Text == "=")
                {
                    argName = st[a].Text;
                    a = TSql.Next(st, e + 1, b);
                }
                if (b - a == 1 && st[a].Is("DEFAULT")) continue;
                var target = output && b - a == 1 && st[a].Kind == TokKind.Var ? Find(st[a].Text) : null;
                args.Add(new Arg(argName, tr.Run(a, b), target));
            }
        }
        int result = CallProc(name.ToString(), args, tr.Used, w);
        if (status != null) status.Value = result;
    }

    [GeneratedRegex(@"^(?:\[?(\w+)\]?\.)?(?:\[?(\w+)\]?\.)?\[?([^\]]+)\]?$")]
    private static partial Regex ProcName();

    /// <summary>Calls procedure NAME as the PostgreSQL function of that name in its schema (dbo by default).
    /// The function's IN and INOUT parameters take the arguments by name (positional ones in order), each cast to the
    /// parameter's type; its OUT and INOUT parameters give the output parameters by name, and an OUT parameter named
    /// return_value gives the return status. A function that returns a scalar integer gives the return status; one that
    /// returns a set (RETURNS TABLE / SETOF) or another scalar sends its rows as a result set.</summary>
    int CallProc(string name, List<Arg> args, List<Param> used, TdsWriter w)
    {
        var match = ProcName().Match(name);
        string schema = match.Groups[2].Success ? match.Groups[2].Value : match.Groups[1].Success ? match.Groups[1].Value : "dbo";
        string proc = match.Groups[3].Value;
        var info = Execute("""
            SELECT p.proname, coalesce(p.proargnames, '{}'), coalesce(p.proargmodes::text[], '{}'),
                   array(SELECT format_type(a.t, NULL) FROM unnest(coalesce(p.proallargtypes, p.proargtypes::oid[])) WITH ORDINALITY a(t, n) ORDER BY a.n),
                   p.proretset, format_type(p.prorettype, NULL)
            FROM pg_proc p JOIN pg_namespace s ON s.oid = p.pronamespace
            WHERE lower(s.nspname) = lower($1) AND lower(p.proname) = lower($2) AND p.prokind = 'f'
            ORDER BY p.pronargs DESC
            """, [new Param { Type = new(SqlKind.NVarChar, -1), Value = schema }, new Param { Type = new(SqlKind.NVarChar, -1), Value = proc }]).Rows;
        if (info.Count == 0) throw new SqlError(2812, $"Could not find stored procedure '{name}'.");
        var row = info[0];
        var argNames = (string[])row[1];
        var types = (string[])row[3];
        var modes = ((string[])row[2]).Length > 0 ? (string[])row[2] : types.Select(_ => "i").ToArray();
        var inputs = Enumerable.Range(0, modes.Length).Where(x => modes[x] is "i" or "b" or "v").ToList();
        var call = new List<string>();
        var outputs = new Dictionary<string, Param>(StringComparer.OrdinalIgnoreCase);
        int position = 0;
        foreach (var arg in args)
        {
            int x;
            if (arg.Name == null)
                x = position < inputs.Count ? inputs[position++] : throw new SqlError(8144, $"Procedure or function {proc} has too many arguments specified.");
            else
            {
                x = Array.FindIndex(argNames, n => n.Equals(arg.Name.TrimStart('@'), StringComparison.OrdinalIgnoreCase));
                if (x < 0) throw new SqlError(8145, $"{arg.Name} is not a parameter for procedure {proc}.");
            }
            if (arg.Target != null) outputs[argNames[x]] = arg.Target;
            if (modes[x] == "o") continue;
            string expr = arg.Expr;
            if (expr == null)
            {
                if (!used.Contains(arg.Target)) used.Add(arg.Target);
                expr = "$" + (used.IndexOf(arg.Target) + 1);
            }
            call.Add($"\"{argNames[x]}\" => CAST({expr} AS {types[x]})");
        }
        var rs = Execute($"SELECT * FROM \"{schema.ToLowerInvariant()}\".\"{row[0]}\"({string.Join(", ", call)})", used);
        string returns = (string)row[5];
        // A procedure sends at most one result set here, taken from the function's rows, while a
        // SQL Server procedure can send several.
        if ((bool)row[4] || (!modes.Any(m => m is "o" or "b") && returns is not ("integer" or "smallint" or "bigint" or "void")))
        {
            Send(rs, w, new(StringComparer.OrdinalIgnoreCase));
            w.Done(DoneInProc, TdsWriter.DoneMore | TdsWriter.DoneCount | TxFlag, TdsWriter.CmdSelect, rs.Rows.Count);
            return 0;
        }
        int status = 0;
        if (rs.Rows.Count == 0) return 0;
        for (int c = 0; c < rs.Columns.Count; c++)
        {
            object v = rs.Rows[0][c];
            string col = rs.Columns[c].Name;
            if (col.Equals("return_value", StringComparison.OrdinalIgnoreCase) || (!modes.Any(m => m is "o" or "b") && returns != "void"))
                status = v == null ? 0 : Convert.ToInt32(v);
            else if (outputs.TryGetValue(col, out var target))
                target.Value = v;
        }
        return status;
    }

    /// <summary>Runs one PostgreSQL statement with its parameters ($1, $2... in list order) and reads all its rows.</summary>
    ResultSet Execute(string sql, List<Param> ps)
    {
        if (Log.Debug) Log.Write(spid, "pg: " + sql);
        var rs = new ResultSet();
        try
        {
            using (var cmd = new NpgsqlCommand(sql, pg, tx) { CommandTimeout = 0 })
            {
                foreach (var p in ps) cmd.Parameters.Add(ToPostgres(p));
                using var rd = cmd.ExecuteReader();
                if (rd.FieldCount > 0)
                {
                    var schema = rd.GetColumnSchema();
                    for (int i = 0; i < rd.FieldCount; i++)
                        rs.Columns.Add((rd.GetName(i), rd.GetDataTypeName(i), schema[i].TableOID, (short)(schema[i].ColumnAttributeNumber ?? 0)));
                    while (rd.Read())
                    {
                        var values = new object[rd.FieldCount];
                        for (int i = 0; i < values.Length; i++) values[i] = rd.IsDBNull(i) ? null : ReadValue(rd, i);
                        rs.Rows.Add(values);
                    }
                }
                rd.Close();
                rs.Affected = rd.RecordsAffected;
            }
            foreach (var table in rs.Columns.Select(c => c.Table).Where(t => t != 0 && !Domains.ContainsKey(t)).Distinct().ToList())
            {
                using var cmd = new NpgsqlCommand("SELECT a.attnum, t.typname FROM pg_attribute a JOIN pg_type t ON t.oid = a.atttypid WHERE a.attrelid = $1 AND t.typtype = 'd'", pg, tx);
                cmd.Parameters.Add(new NpgsqlParameter { Value = table, NpgsqlDbType = NpgsqlDbType.Oid });
                using var rd = cmd.ExecuteReader();
                var map = new Dictionary<short, string>();
                while (rd.Read()) map[rd.GetInt16(0)] = rd.GetString(1);
                Domains[table] = map;
            }
        }
        catch (PostgresException) when (tx != null)
        {
            txFailed = true;
            throw;
        }
        return rs;
    }

    static object ReadValue(NpgsqlDataReader rd, int i)
    {
        try { return rd.GetValue(i); }
        catch (Exception e) when (e is InvalidCastException or NotSupportedException or OverflowException) { return rd.GetFieldValue<string>(i); }
    }

    static NpgsqlParameter ToPostgres(Param p)
    {
        var v = p.Value ?? DBNull.Value;
        var type = p.Type.Kind switch
        {
            SqlKind.TinyInt or SqlKind.SmallInt => NpgsqlDbType.Smallint,
            SqlKind.Int => NpgsqlDbType.Integer,
            SqlKind.BigInt => NpgsqlDbType.Bigint,
            SqlKind.Bit => NpgsqlDbType.Boolean,
            SqlKind.Decimal or SqlKind.Money or SqlKind.SmallMoney => NpgsqlDbType.Numeric,
            SqlKind.Float => NpgsqlDbType.Double,
            SqlKind.Real => NpgsqlDbType.Real,
            SqlKind.DateTime or SqlKind.SmallDateTime or SqlKind.DateTime2 => NpgsqlDbType.Timestamp,
            SqlKind.Date => NpgsqlDbType.Date,
            SqlKind.Time => NpgsqlDbType.Time,
            SqlKind.DateTimeOffset => NpgsqlDbType.TimestampTz,
            SqlKind.VarBinary => NpgsqlDbType.Bytea,
            SqlKind.Guid => NpgsqlDbType.Uuid,
            SqlKind.VarChar => NpgsqlDbType.Varchar,
            _ => NpgsqlDbType.Text,
        };
        if (v is byte b) v = (short)b;
        if (v is DateTimeOffset o) v = o.UtcDateTime;
        if (p.Value != null && type is NpgsqlDbType.Text or NpgsqlDbType.Varchar) v = TdsWriter.Text(v);
        return new NpgsqlParameter { Value = v, NpgsqlDbType = type };
    }

    [GeneratedRegex(@"\((\d+)(?:,\s*(\d+))?\)")]
    private static partial Regex TypeModifier();

    /// <summary>The SQL Server type of a result column: the declared type of a table column (the emulation's domains
    /// tinyint, money, smallmoney, datetime, smalldatetime included), else the type of the PostgreSQL expression.</summary>
    static SqlType ChooseType(ResultSet rs, int c)
    {
        var (_, pgType, table, column) = rs.Columns[c];
        string domain = table != 0 && Domains.TryGetValue(table, out var map) && map.TryGetValue(column, out var d) ? d : null;
        switch (domain)
        {
            case "tinyint": return new(SqlKind.TinyInt);
            case "money": return new(SqlKind.Money);
            case "smallmoney": return new(SqlKind.SmallMoney);
            case "datetime": return new(SqlKind.DateTime);
            case "smalldatetime": return new(SqlKind.SmallDateTime);
        }
        var mod = TypeModifier().Match(pgType);
        string baseType = TypeModifier().Replace(pgType, "");
        int size = mod.Success ? int.Parse(mod.Groups[1].Value) : -1;
        var values = rs.Rows.Select(r => r[c]).Where(v => v != null);
        switch (baseType)
        {
            case "smallint": return new(SqlKind.SmallInt);
            case "integer": return new(SqlKind.Int);
            case "bigint": return new(SqlKind.BigInt);
            case "boolean": return new(SqlKind.Bit);
            case "double precision": return new(SqlKind.Float);
            case "real": return new(SqlKind.Real);
            case "money": return new(SqlKind.Money);
            case "date": return new(SqlKind.Date);
            case "time without time zone": return new(SqlKind.Time, 0, 0, 7);
            case "uuid": return new(SqlKind.Guid);
            case "bytea": return new(SqlKind.VarBinary, -1);
            // PostgreSQL character types always go out as nvarchar, so a varchar or char column
            // reaches the client with nvarchar metadata. SQL Server would send varchar or char.
            case "character varying" or "character": return new(SqlKind.NVarChar, size);
            case "numeric" when mod.Success: return new(SqlKind.Decimal, 0, (byte)size, byte.Parse(mod.Groups[2].Success ? mod.Groups[2].Value : "0"));
            case "numeric":
                {
                    // With no declared precision, the column is described as decimal(38, s), where
                    // s is the largest scale among the rows read. The metadata therefore depends
                    // on the data, unlike SQL Server, where it follows the declared type. For
                    // example, values 1.5 and 2.125 give decimal(38,3).
                    int scale = values.OfType<decimal>().Select(v => (decimal.GetBits(v)[3] >> 16) & 0xFF).DefaultIfEmpty(0).Max();
                    return new(SqlKind.Decimal, 0, 38, (byte)scale);
                }
            case "timestamp without time zone" or "timestamp with time zone":
                // Timestamps are sent as datetime unless some row holds a year before 1753, and
                // then as datetime2(7). The same query can therefore change type with its data,
                // which SQL Server's fixed column types never do.
                bool outOfRange = values.OfType<DateTime>().Any(v => v.Year < 1753);
                return outOfRange ? new(SqlKind.DateTime2, 0, 0, 7) : new(SqlKind.DateTime);
            default: return new(SqlKind.NVarChar, -1);
        }
    }

    // Writes the result set aside first, so that a value that cannot be sent leaves no half-written row.
    void Send(ResultSet rs, TdsWriter w, Dictionary<string, string> spellings)
    {
        var types = Enumerable.Range(0, rs.Columns.Count).Select(c => ChooseType(rs, c)).ToList();
        var part = new TdsWriter();
        part.ColMetadata(rs.Columns.Select((col, c) =>
            (col.Name == "?column?" ? "" : spellings.GetValueOrDefault(col.Name, col.Name), types[c])).ToList());
        foreach (var row in rs.Rows) part.Row(types, row);
        w.Bytes(part.ToArray());
    }

    // TDS transaction manager request: begin, commit, rollback, save; distributed ones are refused.
    void TransactionRequest(byte[] m, TdsWriter w)
    {
        var r = new TdsReader(m);
        r.SkipAllHeaders();
        try
        {
            int request = r.U16();
            if (Log.Debug) Log.Write(spid, $"transaction request {request}");
            switch (request)
            {
                case 5:
                    r.U8(); r.BVarChar();
                    BeginTransaction(w);
                    break;
                case 7 or 8:
                    {
                        string name = r.BVarChar();
                        bool begin = !r.End && (r.U8() & 1) != 0;
                        if (request == 8 && name != "" && tx != null) tx.Rollback(name);
                        else if (tx == null) throw new SqlError(3902, "The transaction request has no corresponding BEGIN TRANSACTION.");
                        else EndTransaction(request == 7, w);
                        if (begin) BeginTransaction(w);
                        break;
                    }
                case 9:
                    (tx ?? throw new SqlError(628, "Cannot save a transaction when there is no active transaction.")).Save(r.BVarChar());
                    break;
                default:
                    // Every other request type, distributed transactions included, gets error
                    // 8501, where SQL Server can enlist the session in a distributed transaction.
                    throw new SqlError(8501, "Distributed transactions are not supported by the SQL Server stand-in.");
            }
            w.Done(Done, TxFlag, 0, 0);
        }
        catch (Exception e)
        {
            Error(w, e);
            w.Done(Done, TdsWriter.DoneError | TxFlag, 0, 0);
        }
    }

    void BeginTransaction(TdsWriter w)
    {
        if (tranCount++ > 0) return;
        tx = pg.BeginTransaction(IsolationLevel.ReadCommitted);
        txFailed = false;
        txId = Interlocked.Increment(ref lastTxId);
        w.EnvChange(8, BitConverter.GetBytes(txId), []);
    }

    void EndTransaction(bool commit, TdsWriter w = null)
    {
        // Once any PostgreSQL statement has failed in the transaction, COMMIT rolls everything
        // back and raises 3930. In SQL Server, without XACT_ABORT, most statement errors leave the
        // transaction committable.
        bool failed = txFailed && commit;
        try
        {
            if (commit && !failed) tx.Commit();
            else tx.Rollback();
        }
        finally
        {
            tx.Dispose();
            tx = null;
            tranCount = 0;
            w?.EnvChange(commit && !failed ? (byte)9 : (byte)10, [], BitConverter.GetBytes(txId));
        }
        if (failed) throw new SqlError(3930, "The current transaction cannot be committed: a statement in it failed, so it was rolled back.");
    }

    static readonly Dictionary<string, int> ErrorNumbers = new()
    {
        ["42P01"] = 208, ["42703"] = 207, ["42883"] = 195, ["42601"] = 102, ["23505"] = 2627, ["23503"] = 547, ["23502"] = 515,
        ["23514"] = 547, ["22012"] = 8134, ["40P01"] = 1205, ["22P02"] = 245, ["22003"] = 8115, ["22007"] = 241, ["22008"] = 242,
        ["25P02"] = 3930, ["P0001"] = 50000, ["42804"] = 206, ["42725"] = 8144,
    };

    void Error(TdsWriter w, Exception e)
    {
        var (number, severity, text) = e switch
        {
            SqlError s => (s.Number, s.Severity, s.Message),
            PostgresException p => (ErrorNumbers.GetValueOrDefault(p.SqlState, 50000), (byte)16, p.MessageText + (p.Detail != null ? " " + p.Detail : "")),
            _ => (50000, (byte)16, e.Message),
        };
        Log.Write(spid, $"error {number}: {text}");
        w.Message(true, number, 1, severity, text);
    }
}
