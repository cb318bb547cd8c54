// Stand-in for Microsoft SQL Server: the TDS 7.4 wire protocol (packets, tokens and data types) as
// Mono's System.Data.SqlClient speaks it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace SqlServerStandIn
{
    public enum SqlType { Int, BigInt, SmallInt, TinyInt, Bit, Float, Real, Decimal, Money, DateTime, Guid, NVarChar, VarBinary }

    public sealed class Column
    {
        public string Name;
        public SqlType Type;
        public int Length;          // NVarChar: characters, -1 = max; VarBinary: bytes, -1 = max
        public byte Precision = 18, Scale;
        public bool Identity;
        public string BaseTable, BaseColumn;
        public bool Key;
        public Column(string name, SqlType type, int length = 0) { Name = name; Type = type; Length = length; }
    }

    /// <summary>Builds the payload of one TDS message (tokens) and sends it in packets.</summary>
    public sealed class TdsWriter
    {
        readonly MemoryStream _buf = new MemoryStream();
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };   // SQL_Latin1_General_CP1_CI_AS

        public void Byte(byte b) => _buf.WriteByte(b);
        public void Bytes(byte[] b) => _buf.Write(b, 0, b.Length);
        public void UShort(int v) { Byte((byte)v); Byte((byte)(v >> 8)); }
        public void Int(int v) => Bytes(BitConverter.GetBytes(v));
        public void UInt(uint v) => Bytes(BitConverter.GetBytes(v));
        public void Long(long v) => Bytes(BitConverter.GetBytes(v));
        public void BVarChar(string s) { s ??= ""; Byte((byte)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public void UsVarChar(string s) { s ??= ""; UShort(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public int Length => (int)_buf.Length;

        public void EnvChange(byte type, string newValue, string oldValue)
        {
            var body = new TdsWriter();
            body.Byte(type); body.BVarChar(newValue); body.BVarChar(oldValue);
            Byte(0xE3); UShort(body.Length); Bytes(body.ToArray());
        }

        public void EnvChangeBytes(byte type, byte[] newValue, byte[] oldValue)
        {
            Byte(0xE3); UShort(1 + 1 + newValue.Length + 1 + oldValue.Length);
            Byte(type); Byte((byte)newValue.Length); Bytes(newValue); Byte((byte)oldValue.Length); Bytes(oldValue);
        }

        public void Message(bool error, int number, byte state, byte cls, string text, string server, string proc, int line)
        {
            var body = new TdsWriter();
            body.Int(number); body.Byte(state); body.Byte(cls); body.UsVarChar(text);
            body.BVarChar(server); body.BVarChar(proc ?? ""); body.Int(line);
            Byte(error ? (byte)0xAA : (byte)0xAB); UShort(body.Length); Bytes(body.ToArray());
        }

        public void LoginAck(string progName)
        {
            var body = new TdsWriter();
            body.Byte(1);
            // The acknowledged protocol version is always 7.4, whatever the client asked for in
            // its login, whereas SQL Server answers with the lower of its own version and the
            // client's.
            body.Byte(0x74); body.Byte(0x00); body.Byte(0x00); body.Byte(0x04);   // TDS 7.4, big-endian
            body.BVarChar(progName);
            body.Byte(11); body.Byte(0); body.Byte(0x0B); body.Byte(0xB8);        // 11.0.3000
            Byte(0xAD); UShort(body.Length); Bytes(body.ToArray());
        }

        public void Done(byte token, ushort status, ushort curCmd, long rowCount)
        {
            Byte(token); UShort(status); UShort(curCmd); Long(rowCount);
        }

        public void ReturnStatus(int value) { Byte(0x79); Int(value); }

        public void TypeInfo(Column c)
        {
            switch (c.Type)
            {
                case SqlType.Int: Byte(0x26); Byte(4); break;
                case SqlType.BigInt: Byte(0x26); Byte(8); break;
                case SqlType.SmallInt: Byte(0x26); Byte(2); break;
                case SqlType.TinyInt: Byte(0x26); Byte(1); break;
                case SqlType.Bit: Byte(0x68); Byte(1); break;
                case SqlType.Float: Byte(0x6D); Byte(8); break;
                case SqlType.Real: Byte(0x6D); Byte(4); break;
                // The maximum length is always 17 bytes here, whatever the precision, while SQL
                // Server sends 5, 9, 13 or 17 according to the column's precision.
                case SqlType.Decimal: Byte(0x6A); Byte(17); Byte(c.Precision); Byte(c.Scale); break;
                case SqlType.Money: Byte(0x6E); Byte(8); break;
                case SqlType.DateTime: Byte(0x6F); Byte(8); break;
                case SqlType.Guid: Byte(0x24); Byte(16); break;
                case SqlType.NVarChar: Byte(0xE7); UShort(c.Length < 0 || c.Length > 4000 ? 0xFFFF : Math.Max(2, c.Length * 2)); Bytes(Collation); break;
                case SqlType.VarBinary: Byte(0xA5); UShort(c.Length < 0 || c.Length > 8000 ? 0xFFFF : Math.Max(1, c.Length)); break;
            }
        }

        public void ColMetadata(IList<Column> cols)
        {
            Byte(0x81); UShort(cols.Count);
            foreach (var c in cols)
            {
                UInt(0);
                // These flags are the same for every column, so key and identity columns are also
                // reported as nullable and updateable, where SQL Server reports each column's own
                // nullability and updatability.
                int flags = 0x0001 | 0x0008;            // nullable, updateable
                if (c.Identity) flags |= 0x0010;
                if (c.Key) flags |= 0x4000;             // part of the key (browse mode)
                UShort(flags);
                TypeInfo(c);
                BVarChar(c.Name);
            }
        }

        public void Value(Column c, object v)
        {
            bool isNull = v == null || v is DBNull;
            switch (c.Type)
            {
                case SqlType.Int: if (isNull) Byte(0); else { Byte(4); Int(Convert.ToInt32(v)); } break;
                case SqlType.BigInt: if (isNull) Byte(0); else { Byte(8); Long(Convert.ToInt64(v)); } break;
                case SqlType.SmallInt: if (isNull) Byte(0); else { Byte(2); UShort(Convert.ToInt16(v)); } break;
                case SqlType.TinyInt: if (isNull) Byte(0); else { Byte(1); Byte(Convert.ToByte(v)); } break;
                case SqlType.Bit: if (isNull) Byte(0); else { Byte(1); Byte(Convert.ToBoolean(v) ? (byte)1 : (byte)0); } break;
                case SqlType.Float: if (isNull) Byte(0); else { Byte(8); Bytes(BitConverter.GetBytes(Convert.ToDouble(v))); } break;
                case SqlType.Real: if (isNull) Byte(0); else { Byte(4); Bytes(BitConverter.GetBytes(Convert.ToSingle(v))); } break;
                case SqlType.Money:
                    if (isNull) Byte(0);
                    else
                    {
                        long m = (long)Math.Round(Convert.ToDecimal(v) * 10000m);
                        Byte(8); Int((int)(m >> 32)); UInt((uint)(m & 0xFFFFFFFF));
                    }
                    break;
                case SqlType.Decimal:
                    if (isNull) Byte(0);
                    else
                    {
                        decimal d = Math.Round(Convert.ToDecimal(v), c.Scale);
                        var sd = new System.Data.SqlTypes.SqlDecimal(d);
                        sd = System.Data.SqlTypes.SqlDecimal.ConvertToPrecScale(sd, c.Precision, c.Scale);
                        int[] data = sd.Data;
                        Byte(17); Byte(sd.IsPositive ? (byte)1 : (byte)0);
                        foreach (int part in data) Int(part);
                    }
                    break;
                case SqlType.DateTime:
                    if (isNull) Byte(0);
                    else
                    {
                        DateTime dt = (DateTime)v;
                        var baseDate = new DateTime(1900, 1, 1);
                        int days = (int)Math.Floor((dt - baseDate).TotalDays);
                        var time = dt - baseDate.AddDays(days);
                        uint ticks = (uint)Math.Round(time.TotalMilliseconds * 0.3);
                        if (ticks >= 25920000) { days++; ticks = 0; }
                        Byte(8); Int(days); UInt(ticks);
                    }
                    break;
                case SqlType.Guid: if (isNull) Byte(0); else { Byte(16); Bytes(((Guid)v).ToByteArray()); } break;
                case SqlType.NVarChar:
                    {
                        byte[] b = isNull ? null : Encoding.Unicode.GetBytes(Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture));
                        if (c.Length < 0 || c.Length > 4000) Plp(b);
                        else if (b == null) UShort(0xFFFF);
                        else { UShort(b.Length); Bytes(b); }
                    }
                    break;
                case SqlType.VarBinary:
                    {
                        byte[] b = isNull ? null : (byte[])v;
                        if (c.Length < 0 || c.Length > 8000) Plp(b);
                        else if (b == null) UShort(0xFFFF);
                        else { UShort(b.Length); Bytes(b); }
                    }
                    break;
            }
        }

        void Plp(byte[] b)
        {
            if (b == null) { Long(-1); return; }
            Long(b.Length);
            if (b.Length > 0) { Int(b.Length); Bytes(b); }
            Int(0);
        }

        public byte[] ToArray() => _buf.ToArray();
        public void Reset() => _buf.SetLength(0);

        /// <summary>Sends the buffered message as packets of the given type.</summary>
        public void Send(Stream s, byte packetType, int packetSize)
        {
            byte[] data = ToArray();
            int max = packetSize - 8;
            int off = 0; byte id = 1;
            do
            {
                int n = Math.Min(max, data.Length - off);
                bool last = off + n >= data.Length;
                var header = new byte[8];
                header[0] = packetType; header[1] = (byte)(last ? 1 : 0);
                header[2] = (byte)((n + 8) >> 8); header[3] = (byte)(n + 8);
                // Every packet carries the same server process id in this field, where SQL Server
                // puts the id of the session the packet belongs to.
                header[4] = 0; header[5] = 0x33; header[6] = id++; header[7] = 0;
                s.Write(header, 0, 8);
                s.Write(data, off, n);
                off += n;
            } while (off < data.Length);
            s.Flush();
            Reset();
        }
    }

    /// <summary>Reads values out of a received message.</summary>
    public sealed class TdsReader
    {
        readonly byte[] _b; public int Pos;
        public TdsReader(byte[] b, int pos = 0) { _b = b; Pos = pos; }
        public bool More => Pos < _b.Length;
        public byte Byte() => _b[Pos++];
        public byte[] Bytes(int n) { var r = new byte[n]; Array.Copy(_b, Pos, r, 0, n); Pos += n; return r; }
        public ushort UShort() { ushort v = BitConverter.ToUInt16(_b, Pos); Pos += 2; return v; }
        public int Int() { int v = BitConverter.ToInt32(_b, Pos); Pos += 4; return v; }
        public uint UInt() { uint v = BitConverter.ToUInt32(_b, Pos); Pos += 4; return v; }
        public long Long() { long v = BitConverter.ToInt64(_b, Pos); Pos += 8; return v; }
        public string Unicode(int chars) { string s = Encoding.Unicode.GetString(_b, Pos, chars * 2); Pos += chars * 2; return s; }
        public string BVarChar() => Unicode(Byte());
        public string UsVarChar() => Unicode(UShort());

        static readonly DateTime Base1900 = new DateTime(1900, 1, 1);
        static readonly DateTime Base0001 = new DateTime(1, 1, 1);

        /// <summary>Reads a TYPE_INFO and the value that follows it (RPC parameters).</summary>
        public object TypedValue(out string typeName)
        {
            byte t = Byte();
            switch (t)
            {
                case 0x30: typeName = "tinyint"; return Byte();
                case 0x34: typeName = "smallint"; return (short)UShort();
                case 0x38: typeName = "int"; return Int();
                case 0x7F: typeName = "bigint"; return Long();
                case 0x32: typeName = "bit"; return Byte() != 0;
                case 0x3E: typeName = "float"; { double d = BitConverter.ToDouble(_b, Pos); Pos += 8; return d; }
                case 0x3B: typeName = "real"; { float f = BitConverter.ToSingle(_b, Pos); Pos += 4; return (double)f; }
                case 0x26:
                    {
                        Byte(); int n = Byte();
                        typeName = n == 1 ? "tinyint" : n == 2 ? "smallint" : n == 4 ? "int" : "bigint";
                        if (n == 0) return null;
                        if (n == 1) return (int)Byte();
                        if (n == 2) return (int)(short)UShort();
                        if (n == 4) return Int();
                        return Long();
                    }
                case 0x68: { Byte(); int n = Byte(); typeName = "bit"; return n == 0 ? null : (object)(Byte() != 0); }
                case 0x6D:
                    {
                        Byte(); int n = Byte(); typeName = "float";
                        if (n == 0) return null;
                        if (n == 4) { float f = BitConverter.ToSingle(_b, Pos); Pos += 4; typeName = "real"; return (double)f; }
                        double d = BitConverter.ToDouble(_b, Pos); Pos += 8; return d;
                    }
                case 0x6A:
                case 0x6C:
                    {
                        Byte(); byte prec = Byte(); byte scale = Byte(); int n = Byte();
                        typeName = $"decimal({prec},{scale})";
                        if (n == 0) return null;
                        bool pos = Byte() == 1;
                        var parts = new int[4];
                        for (int i = 0; i < (n - 1) / 4; i++) parts[i] = Int();
                        var sd = new System.Data.SqlTypes.SqlDecimal(prec, scale, pos, parts);
                        return sd.Value;
                    }
                case 0x6E:
                    {
                        Byte(); int n = Byte(); typeName = "money";
                        if (n == 0) return null;
                        if (n == 4) return Int() / 10000m;
                        long hi = Int(); long lo = UInt();
                        return ((hi << 32) | lo) / 10000m;
                    }
                case 0x6F:
                    {
                        Byte(); int n = Byte(); typeName = "datetime";
                        if (n == 0) return null;
                        if (n == 4) { int d = UShort(); int m = UShort(); return Base1900.AddDays(d).AddMinutes(m); }
                        int days = Int(); uint ticks = UInt();
                        return Base1900.AddDays(days).AddMilliseconds(Math.Round(ticks / 0.3));
                    }
                case 0x24: { Byte(); int n = Byte(); typeName = "uniqueidentifier"; return n == 0 ? null : (object)new Guid(Bytes(16)); }
                case 0x28: { int n = Byte(); typeName = "date"; return n == 0 ? null : (object)Base0001.AddDays(Int3()); }
                case 0x2A:
                case 0x2B:
                    {
                        // Both datetime2 and datetimeoffset parameters get the type name datetime
                        // here, where SQL Server keeps them as their own types.
                        byte scale = Byte(); int n = Byte(); typeName = "datetime";
                        if (n == 0) return null;
                        int tlen = scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                        long tv = 0; for (int i = 0; i < tlen; i++) tv |= (long)Byte() << (8 * i);
                        for (int i = scale; i < 7; i++) tv *= 10;
                        var dt = Base0001.AddDays(Int3()).AddTicks(tv);
                        // The offset is added into the value and then dropped, so the result
                        // carries no offset at all, unlike SQL Server, which keeps a
                        // datetimeoffset parameter's offset.
                        if (t == 0x2B) { short off = (short)UShort(); dt = dt.AddMinutes(off); }
                        return dt;
                    }
                case 0xE7: case 0xEF: case 0xA7: case 0xAF:
                    {
                        int max = UShort(); byte[] coll = Bytes(5);
                        bool unicode = t == 0xE7 || t == 0xEF;
                        typeName = unicode ? "nvarchar" : "varchar";
                        byte[] data = max == 0xFFFF ? Plp() : ShortLenBytes();
                        if (data == null) return null;
                        return unicode ? Encoding.Unicode.GetString(data) : CodePage(coll).GetString(data);
                    }
                case 0xA5: case 0xAD:
                    {
                        int max = UShort(); typeName = "varbinary";
                        return max == 0xFFFF ? Plp() : ShortLenBytes();
                    }
                case 0x23: case 0x63: case 0x22:
                    {
                        Int(); byte[] coll = t != 0x22 ? Bytes(5) : null;
                        typeName = t == 0x22 ? "image" : t == 0x63 ? "ntext" : "text";
                        int n = Int();
                        if (n == -1) return null;
                        byte[] data = Bytes(n);
                        if (t == 0x22) return data;
                        return t == 0x63 ? Encoding.Unicode.GetString(data) : CodePage(coll).GetString(data);
                    }
                case 0xF1:
                    {
                        typeName = "xml"; byte schema = Byte();
                        if (schema != 0) { BVarChar(); BVarChar(); UsVarChar(); }
                        byte[] data = Plp();
                        return data == null ? null : Encoding.Unicode.GetString(data);
                    }
                default:
                    // Any type not listed above, such as time or sql_variant, throws in this stub,
                    // where SQL Server accepts such parameters.
                    throw new NotSupportedException($"Parameter data type 0x{t:X2} is not supported by the stand-in.");
            }
        }

        int Int3() { int v = _b[Pos] | (_b[Pos + 1] << 8) | (_b[Pos + 2] << 16); Pos += 3; return v; }

        byte[] ShortLenBytes()
        {
            int n = UShort();
            return n == 0xFFFF ? null : Bytes(n);
        }

        byte[] Plp()
        {
            long total = Long();
            if (total == -1) return null;
            var ms = new MemoryStream();
            while (true)
            {
                int n = Int();
                if (n == 0) break;
                ms.Write(_b, Pos, n); Pos += n;
            }
            return ms.ToArray();
        }

        static Encoding CodePage(byte[] collation)
        {
            int lcid = collation[0] | (collation[1] << 8) | ((collation[2] & 0x0F) << 16);
            try
            {
                var ci = new System.Globalization.CultureInfo(lcid);
                return Encoding.GetEncoding(ci.TextInfo.ANSICodePage);
            }
            catch { return Encoding.GetEncoding(1252); }
        }
    }
}
