// Stand-in for SQL Server on PostgreSQL: TDS 7.4 packets, tokens and SQL Server data types on the wire.
using System.Buffers.Binary;
using System.Globalization;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn;

/// <summary>
/// Speaks the SQL Server wire protocol. TdsChannel joins incoming packets into one message and
/// splits outgoing messages into packets of PacketSize. TdsReader walks a received message, and
/// TdsTypes decodes RPC parameter types and values from it. TdsWriter builds a reply from tokens
/// (login ack, environment changes, messages, column metadata, rows, return values, DONE) before
/// the channel sends it. SqlType carries a column's or parameter's type in both directions, with
/// Size -1 meaning (max).
/// </summary>
enum SqlKind { TinyInt, SmallInt, Int, BigInt, Bit, Decimal, Money, SmallMoney, Float, Real, DateTime, SmallDateTime, Date, Time, DateTime2, DateTimeOffset, NVarChar, VarChar, VarBinary, Guid }

/// <summary>A SQL Server type; Size counts characters (bytes for VarBinary), -1 for (max).</summary>
sealed record SqlType(SqlKind Kind, int Size = 0, byte Precision = 0, byte Scale = 0);

/// <summary>Reads and writes TDS packets: a message is one or more packets, the last one marked end-of-message.</summary>
sealed class TdsChannel(Stream stream)
{
    public int PacketSize = 4096;
    public ushort Spid;
    public bool ResetRequested;
    byte packetId;

    public byte[] Read(out byte type)
    {
        var body = new MemoryStream();
        var header = new byte[8];
        type = 0;
        while (true)
        {
            try { stream.ReadExactly(header); }
            catch (EndOfStreamException) { return null; }
            type = header[0];
            // Both reset bits, 0x08 (reset connection) and 0x10 (reset but keep the transaction),
            // set the same flag, so the two are not told apart as SQL Server tells them apart.
            if ((header[1] & 0x18) != 0) ResetRequested = true;
            var data = new byte[BinaryPrimitives.ReadUInt16BigEndian(header.AsSpan(2)) - 8];
            stream.ReadExactly(data);
            body.Write(data);
            if ((header[1] & 1) != 0) return body.ToArray();
        }
    }

    public void Send(byte type, byte[] data)
    {
        int chunk = PacketSize - 8, pos = 0;
        do
        {
            int n = Math.Min(chunk, data.Length - pos);
            var packet = new byte[n + 8];
            packet[0] = type;
            packet[1] = (byte)(pos + n >= data.Length ? 1 : 0);
            BinaryPrimitives.WriteUInt16BigEndian(packet.AsSpan(2), (ushort)(n + 8));
            BinaryPrimitives.WriteUInt16BigEndian(packet.AsSpan(4), Spid);
            packet[6] = ++packetId;
            Array.Copy(data, pos, packet, 8, n);
            stream.Write(packet);
            pos += n;
        } while (pos < data.Length);
        stream.Flush();
    }
}

/// <summary>Little-endian reader over a received message.</summary>
sealed class TdsReader(byte[] data, int pos = 0)
{
    public int Pos = pos;
    public bool End => Pos >= data.Length;
    public byte U8() => data[Pos++];
    public ushort U16() { var v = BinaryPrimitives.ReadUInt16LittleEndian(data.AsSpan(Pos)); Pos += 2; return v; }
    public int I32() { var v = BinaryPrimitives.ReadInt32LittleEndian(data.AsSpan(Pos)); Pos += 4; return v; }
    public uint U32() => (uint)I32();
    public ulong U64() { var v = BinaryPrimitives.ReadUInt64LittleEndian(data.AsSpan(Pos)); Pos += 8; return v; }
    public byte[] Bytes(int n) { var v = data.AsSpan(Pos, n).ToArray(); Pos += n; return v; }
    public string Ucs2(int chars) => Encoding.Unicode.GetString(Bytes(chars * 2));
    public string BVarChar() => Ucs2(U8());
    public string UsVarChar() => Ucs2(U16());
    public string Rest() => Encoding.Unicode.GetString(data, Pos, data.Length - Pos);

    /// <summary>Skips ALL_HEADERS (transaction descriptor and the like) at the start of a request.</summary>
    public void SkipAllHeaders() => Pos += I32();
}

/// <summary>Builds a response message: tokens and values, little-endian.</summary>
sealed class TdsWriter
{
    readonly MemoryStream ms = new();
    public static readonly byte[] Collation = [0x0C, 0x04, 0xD0, 0x00, 0x00]; // French_CI_AS, code page 1252
    public static readonly Encoding Ansi;

    static TdsWriter()
    {
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
        Ansi = Encoding.GetEncoding(1252);
    }

    public byte[] ToArray() => ms.ToArray();
    public int Length => (int)ms.Length;
    public void U8(byte v) => ms.WriteByte(v);
    public void U16(int v) { Span<byte> b = stackalloc byte[2]; BinaryPrimitives.WriteUInt16LittleEndian(b, (ushort)v); ms.Write(b); }
    public void I32(int v) { Span<byte> b = stackalloc byte[4]; BinaryPrimitives.WriteInt32LittleEndian(b, v); ms.Write(b); }
    public void I64(long v) { Span<byte> b = stackalloc byte[8]; BinaryPrimitives.WriteInt64LittleEndian(b, v); ms.Write(b); }
    public void Bytes(byte[] v) => ms.Write(v);
    public void BVarChar(string s) { U8((byte)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    public void UsVarChar(string s) { U16(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

    // Writes a token whose body starts with a USHORT length.
    void Sized(byte token, Action<TdsWriter> body)
    {
        var inner = new TdsWriter();
        body(inner);
        U8(token);
        U16(inner.Length);
        Bytes(inner.ToArray());
    }

    public void EnvChange(byte type, string newValue, string oldValue) =>
        Sized(0xE3, w => { w.U8(type); w.BVarChar(newValue); w.BVarChar(oldValue); });

    public void EnvChange(byte type, byte[] newValue, byte[] oldValue) =>
        Sized(0xE3, w => { w.U8(type); w.U8((byte)newValue.Length); w.Bytes(newValue); w.U8((byte)oldValue.Length); w.Bytes(oldValue); });

    public void Message(bool error, int number, byte state, byte severity, string text, string proc = "") =>
        Sized(error ? (byte)0xAA : (byte)0xAB, w =>
        {
            w.I32(number); w.U8(state); w.U8(severity);
            w.UsVarChar(text.Length > 4000 ? text[..4000] : text);
            // The server name is a fixed string and the line number is always 1, whereas SQL
            // Server reports the line of the batch where the message arose.
            w.BVarChar("SYVOZA"); w.BVarChar(proc); w.I32(1);
        });

    public void LoginAck() => Sized(0xAD, w =>
    {
        w.U8(1);
        w.Bytes([0x74, 0x00, 0x00, 0x04]); // TDS 7.4
        w.BVarChar("Microsoft SQL Server");
        w.Bytes([11, 0, 0x08, 0x34]); // 11.0.2100
    });

    public const int DoneMore = 1, DoneError = 2, DoneCount = 0x10, DoneAttn = 0x20;
    public const int CmdSelect = 0xC1, CmdInsert = 0xC3, CmdDelete = 0xC4, CmdUpdate = 0xC5, CmdExecute = 0xE0;

    /// <summary>DONE (0xFD), DONEPROC (0xFE) or DONEINPROC (0xFF).</summary>
    public void Done(byte token, int status, int curCmd, long count)
    {
        U8(token); U16(status); U16(curCmd); I64(count);
    }

    public void ColMetadata(IReadOnlyList<(string Name, SqlType Type)> cols)
    {
        U8(0x81);
        U16(cols.Count);
        foreach (var (name, type) in cols)
        {
            // User type is always 0, and every column is flagged only as nullable, with no
            // identity, updatable or key flags, whatever the source column is; SQL Server sets
            // these from the column.
            I32(0);
            U16(1); // nullable
            TypeInfo(type);
            BVarChar(name.Length > 128 ? name[..128] : name);
        }
    }

    public void Row(IReadOnlyList<SqlType> types, object[] values)
    {
        U8(0xD1);
        for (int i = 0; i < types.Count; i++) Value(types[i], values[i]);
    }

    public void ReturnValue(int ordinal, string name, SqlType type, object value)
    {
        U8(0xAC); U16(ordinal); BVarChar(name); U8(1); I32(0); U16(1);
        TypeInfo(type);
        Value(type, value);
    }

    public void TypeInfo(SqlType t)
    {
        switch (t.Kind)
        {
            case SqlKind.TinyInt: U8(0x26); U8(1); break;
            case SqlKind.SmallInt: U8(0x26); U8(2); break;
            case SqlKind.Int: U8(0x26); U8(4); break;
            case SqlKind.BigInt: U8(0x26); U8(8); break;
            case SqlKind.Bit: U8(0x68); U8(1); break;
            // Decimal always goes out with length 17, the 38-digit size, whereas SQL Server picks
            // 5, 9, 13 or 17 bytes from the precision; Value writes 17 to match.
            case SqlKind.Decimal: U8(0x6A); U8(17); U8(t.Precision); U8(t.Scale); break;
            case SqlKind.Money: U8(0x6E); U8(8); break;
            case SqlKind.SmallMoney: U8(0x6E); U8(4); break;
            case SqlKind.Float: U8(0x6D); U8(8); break;
            case SqlKind.Real: U8(0x6D); U8(4); break;
            case SqlKind.DateTime: U8(0x6F); U8(8); break;
            case SqlKind.SmallDateTime: U8(0x6F); U8(4); break;
            case SqlKind.Date: U8(0x28); break;
            case SqlKind.Time: U8(0x29); U8(t.Scale); break;
            case SqlKind.DateTime2: U8(0x2A); U8(t.Scale); break;
            case SqlKind.DateTimeOffset: U8(0x2B); U8(t.Scale); break;
            // Every string column carries the same Collation, whereas SQL Server sends each
            // column's own.
            case SqlKind.NVarChar: U8(0xE7); U16(t.Size < 0 || t.Size > 4000 ? 0xFFFF : t.Size * 2); Bytes(Collation); break;
            case SqlKind.VarChar: U8(0xA7); U16(t.Size < 0 || t.Size > 8000 ? 0xFFFF : t.Size); Bytes(Collation); break;
            case SqlKind.VarBinary: U8(0xA5); U16(t.Size < 0 || t.Size > 8000 ? 0xFFFF : t.Size); break;
            case SqlKind.Guid: U8(0x24); U8(16); break;
        }
    }

    static readonly DateTime Epoch1900 = new(1900, 1, 1);
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    public void Value(SqlType t, object v)
    {
        bool isNull = v == null || v is DBNull;
        switch (t.Kind)
        {
            case SqlKind.NVarChar or SqlKind.VarChar or SqlKind.VarBinary:
                byte[] bytes = isNull ? null
                    : t.Kind == SqlKind.VarBinary ? (byte[])v
                    : (t.Kind == SqlKind.NVarChar ? Encoding.Unicode : Ansi).GetBytes(Text(v));
                bool max = t.Size < 0 || t.Size > (t.Kind == SqlKind.NVarChar ? 4000 : 8000);
                if (!max) { U16(isNull ? 0xFFFF : bytes.Length); if (!isNull) Bytes(bytes); }
                else if (isNull) I64(-1);
                else
                {
                    I64(bytes.Length);
                    if (bytes.Length > 0) { I32(bytes.Length); Bytes(bytes); }
                    I32(0);
                }
                return;
            case SqlKind.Date when !isNull:
                U8(3); Date3(ToDateTime(v)); return;
        }
        if (isNull) { U8(0); return; }
        switch (t.Kind)
        {
            case SqlKind.TinyInt: U8(1); U8(Convert.ToByte(v, Inv)); break;
            case SqlKind.SmallInt: U8(2); U16(Convert.ToInt16(v, Inv)); break;
            case SqlKind.Int: U8(4); I32(Convert.ToInt32(v, Inv)); break;
            case SqlKind.BigInt: U8(8); I64(Convert.ToInt64(v, Inv)); break;
            case SqlKind.Bit: U8(1); U8(Convert.ToBoolean(v, Inv) ? (byte)1 : (byte)0); break;
            case SqlKind.Decimal:
                {
                    var d = Math.Round(Convert.ToDecimal(v, Inv), t.Scale, MidpointRounding.AwayFromZero);
                    var bits = decimal.GetBits(d);
                    var mag = new BigInteger((uint)bits[0]) | new BigInteger((uint)bits[1]) << 32 | new BigInteger((uint)bits[2]) << 64;
                    mag *= BigInteger.Pow(10, t.Scale - ((bits[3] >> 16) & 0xFF));
                    var buf = new byte[16];
                    mag.TryWriteBytes(buf, out _, isUnsigned: true);
                    U8(17); U8(d < 0 ? (byte)0 : (byte)1); Bytes(buf);
                    break;
                }
            case SqlKind.Money:
                {
                    long m = (long)Math.Round(Convert.ToDecimal(v, Inv) * 10000m, MidpointRounding.AwayFromZero);
                    U8(8); I32((int)(m >> 32)); I32((int)m);
                    break;
                }
            case SqlKind.SmallMoney: U8(4); I32((int)Math.Round(Convert.ToDecimal(v, Inv) * 10000m)); break;
            case SqlKind.Float: U8(8); I64(BitConverter.DoubleToInt64Bits(Convert.ToDouble(v, Inv))); break;
            case SqlKind.Real: U8(4); I32(BitConverter.SingleToInt32Bits(Convert.ToSingle(v, Inv))); break;
            case SqlKind.DateTime:
                {
                    var dt = ToDateTime(v);
                    int days = (dt.Date - Epoch1900).Days;
                    long ticks = (long)(dt.TimeOfDay.TotalMilliseconds * 0.3 + 0.5);
                    if (ticks >= 300L * 86400) { days++; ticks -= 300L * 86400; }
                    U8(8); I32(days); I32((int)ticks);
                    break;
                }
            case SqlKind.SmallDateTime:
                {
                    var dt = ToDateTime(v);
                    int days = (dt.Date - Epoch1900).Days, minutes = (int)(dt.TimeOfDay.TotalMinutes + 0.5);
                    if (minutes >= 1440) { days++; minutes -= 1440; }
                    U8(4); U16(days); U16(minutes);
                    break;
                }
            case SqlKind.Time:
                U8(TimeLength(t.Scale)); Time(v switch { TimeSpan ts => ts, TimeOnly to => to.ToTimeSpan(), _ => ToDateTime(v).TimeOfDay }, t.Scale); break;
            case SqlKind.DateTime2:
                {
                    var dt = ToDateTime(v);
                    U8((byte)(TimeLength(t.Scale) + 3)); Time(dt.TimeOfDay, t.Scale); Date3(dt);
                    break;
                }
            case SqlKind.DateTimeOffset:
                {
                    var dto = v is DateTimeOffset o ? o : new DateTimeOffset(ToDateTime(v));
                    var utc = dto.UtcDateTime;
                    U8((byte)(TimeLength(t.Scale) + 5)); Time(utc.TimeOfDay, t.Scale); Date3(utc); U16((int)dto.Offset.TotalMinutes);
                    break;
                }
            case SqlKind.Guid: U8(16); Bytes(v is Guid g ? g.ToByteArray() : Guid.Parse(Text(v)).ToByteArray()); break;
        }
    }

    static byte TimeLength(int scale) => scale <= 2 ? (byte)3 : scale <= 4 ? (byte)4 : (byte)5;

    void Time(TimeSpan ts, int scale)
    {
        long units = ts.Ticks / (long)Math.Pow(10, 7 - scale);
        var b = BitConverter.GetBytes(units);
        ms.Write(b, 0, TimeLength(scale));
    }

    void Date3(DateTime dt)
    {
        int days = (dt.Date - DateTime.MinValue).Days;
        U8((byte)days); U8((byte)(days >> 8)); U8((byte)(days >> 16));
    }

    static DateTime ToDateTime(object v) => v switch
    {
        DateTime d => d.Kind == DateTimeKind.Utc ? d.ToLocalTime() : d,
        DateTimeOffset o => o.LocalDateTime,
        DateOnly d => d.ToDateTime(TimeOnly.MinValue),
        _ => Convert.ToDateTime(v, Inv),
    };

    public static string Text(object v) => v switch
    {
        string s => s,
        IFormattable f => f.ToString(null, Inv),
        _ => v.ToString(),
    };
}

/// <summary>Reads the TYPE_INFO and value of an RPC parameter.</summary>
static class TdsTypes
{
    public sealed record WireType(byte Code, int Length, SqlType Type);

    public static WireType ReadTypeInfo(TdsReader r)
    {
        byte code = r.U8();
        switch (code)
        {
            case 0x30: return new(code, 1, new(SqlKind.TinyInt));
            case 0x32: return new(code, 1, new(SqlKind.Bit));
            case 0x34: return new(code, 2, new(SqlKind.SmallInt));
            case 0x38: return new(code, 4, new(SqlKind.Int));
            case 0x7F: return new(code, 8, new(SqlKind.BigInt));
            case 0x3A: return new(code, 4, new(SqlKind.SmallDateTime));
            case 0x3B: return new(code, 4, new(SqlKind.Real));
            case 0x3C: return new(code, 8, new(SqlKind.Money));
            case 0x3D: return new(code, 8, new(SqlKind.DateTime));
            case 0x3E: return new(code, 8, new(SqlKind.Float));
            case 0x7A: return new(code, 4, new(SqlKind.SmallMoney));
            case 0x26:
                {
                    int len = r.U8();
                    return new(code, len, new(len switch { 1 => SqlKind.TinyInt, 2 => SqlKind.SmallInt, 4 => SqlKind.Int, _ => SqlKind.BigInt }));
                }
            case 0x68: return new(code, r.U8(), new(SqlKind.Bit));
            case 0x6D: { int len = r.U8(); return new(code, len, new(len == 4 ? SqlKind.Real : SqlKind.Float)); }
            case 0x6E: { int len = r.U8(); return new(code, len, new(len == 4 ? SqlKind.SmallMoney : SqlKind.Money)); }
            case 0x6F: { int len = r.U8(); return new(code, len, new(len == 4 ? SqlKind.SmallDateTime : SqlKind.DateTime)); }
            case 0x6A or 0x6C: { int len = r.U8(); byte p = r.U8(), s = r.U8(); return new(code, len, new(SqlKind.Decimal, 0, p, s)); }
            case 0x28: return new(code, 0, new(SqlKind.Date));
            case 0x29: return new(code, 0, new(SqlKind.Time, 0, 0, r.U8()));
            case 0x2A: return new(code, 0, new(SqlKind.DateTime2, 0, 0, r.U8()));
            case 0x2B: return new(code, 0, new(SqlKind.DateTimeOffset, 0, 0, r.U8()));
            case 0x24: return new(code, r.U8(), new(SqlKind.Guid));
            // The collation sent with a string parameter is skipped. Varchar and text values are
            // always decoded as code page 1252, whatever code page that collation names in SQL
            // Server.
            case 0xA7 or 0xAF: { int len = r.U16(); r.Bytes(5); return new(code, len, new(SqlKind.VarChar, len == 0xFFFF ? -1 : len)); }
            case 0xE7 or 0xEF: { int len = r.U16(); r.Bytes(5); return new(code, len, new(SqlKind.NVarChar, len == 0xFFFF ? -1 : len / 2)); }
            case 0xA5 or 0xAD: { int len = r.U16(); return new(code, len, new(SqlKind.VarBinary, len == 0xFFFF ? -1 : len)); }
            case 0x23 or 0x63 or 0x22: // text, ntext, image: 4-byte lengths
                {
                    r.I32();
                    if (code != 0x22) r.Bytes(5);
                    return new(code, 0, new(code == 0x23 ? SqlKind.VarChar : code == 0x63 ? SqlKind.NVarChar : SqlKind.VarBinary, -1));
                }
            // Types outside this switch, such as xml, sql_variant or table-valued parameters, are
            // refused, whereas SQL Server accepts them.
            default: throw new NotSupportedException($"TDS type 0x{code:X2} is not supported by the stand-in.");
        }
    }

    static readonly DateTime Epoch1900 = new(1900, 1, 1);

    public static object ReadValue(TdsReader r, WireType w)
    {
        var t = w.Type;
        byte[] raw;
        if (w.Code is 0x23 or 0x63 or 0x22)
        {
            int n = r.I32();
            if (n == -1) return null;
            raw = r.Bytes(n);
            return t.Kind switch { SqlKind.NVarChar => Encoding.Unicode.GetString(raw), SqlKind.VarChar => TdsWriter.Ansi.GetString(raw), _ => raw };
        }
        if (w.Code is 0xA7 or 0xAF or 0xE7 or 0xEF or 0xA5 or 0xAD)
        {
            if (w.Length == 0xFFFF)
            {
                ulong total = r.U64();
                if (total == ulong.MaxValue) return null;
                var ms = new MemoryStream();
                for (uint n; (n = r.U32()) != 0;) ms.Write(r.Bytes((int)n));
                raw = ms.ToArray();
            }
            else
            {
                int n = r.U16();
                if (n == 0xFFFF) return null;
                raw = r.Bytes(n);
            }
            return t.Kind switch
            {
                SqlKind.NVarChar => Encoding.Unicode.GetString(raw),
                SqlKind.VarChar => TdsWriter.Ansi.GetString(raw),
                _ => raw,
            };
        }
        bool isFixed = w.Code is 0x30 or 0x32 or 0x34 or 0x38 or 0x7F or 0x3A or 0x3B or 0x3C or 0x3D or 0x3E or 0x7A;
        int len = isFixed ? w.Length : r.U8();
        if (len == 0) return null;
        var v = new TdsReader(r.Bytes(len));
        switch (t.Kind)
        {
            case SqlKind.TinyInt: return v.U8();
            case SqlKind.SmallInt: return (short)v.U16();
            case SqlKind.Int: return v.I32();
            case SqlKind.BigInt: return (long)v.U64();
            case SqlKind.Bit: return v.U8() != 0;
            case SqlKind.Float: return BitConverter.Int64BitsToDouble((long)v.U64());
            case SqlKind.Real: return BitConverter.Int32BitsToSingle(v.I32());
            case SqlKind.Money: { long hi = v.I32(); long lo = v.U32(); return ((hi << 32) | lo) / 10000m; }
            case SqlKind.SmallMoney: return v.I32() / 10000m;
            case SqlKind.DateTime: { int days = v.I32(); uint ticks = v.U32(); return Epoch1900.AddDays(days).AddMilliseconds((int)(ticks / 0.3 + 0.5)); }
            case SqlKind.SmallDateTime: { int days = v.U16(); return Epoch1900.AddDays(days).AddMinutes(v.U16()); }
            case SqlKind.Guid: return new Guid(v.Bytes(16));
            case SqlKind.Decimal:
                {
                    bool positive = v.U8() == 1;
                    var mag = new BigInteger(v.Bytes(len - 1), isUnsigned: true);
                    decimal d = mag < BigInteger.One << 96
                        ? new decimal((int)(uint)(mag & uint.MaxValue), (int)(uint)(mag >> 32 & uint.MaxValue), (int)(uint)(mag >> 64), false, t.Scale)
                        : (decimal)(mag / BigInteger.Pow(10, t.Scale));
                    return positive ? d : -d;
                }
            case SqlKind.Date: return Date3(v);
            case SqlKind.Time: return Time(v, len, t.Scale);
            case SqlKind.DateTime2: { var tm = Time(v, len - 3, t.Scale); return Date3(v).Add(tm); }
            case SqlKind.DateTimeOffset:
                {
                    var tm = Time(v, len - 5, t.Scale);
                    var utc = Date3(v).Add(tm);
                    var offset = TimeSpan.FromMinutes((short)v.U16());
                    return new DateTimeOffset(utc.Add(offset).Ticks, offset);
                }
        }
        throw new NotSupportedException(t.Kind.ToString());
    }

    static DateTime Date3(TdsReader v) => DateTime.MinValue.AddDays(v.U8() | v.U8() << 8 | v.U8() << 16);

    static TimeSpan Time(TdsReader v, int len, int scale)
    {
        long units = 0;
        for (int i = 0; i < len; i++) units |= (long)v.U8() << (8 * i);
        return TimeSpan.FromTicks(units * (long)Math.Pow(10, 7 - scale));
    }
}
