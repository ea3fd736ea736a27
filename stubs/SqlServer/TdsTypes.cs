// SQL Server stand-in: TDS data types. TdsValues reads the typed parameter values of an RPC request;
// TdsColumn picks the TDS type of a MariaDB result column and writes its metadata and values.
using System;
using System.Collections.Generic;
using System.Data.SqlTypes;
using System.Globalization;
using System.IO;
using System.Text;
using MySqlConnector;

namespace SqlServerStandIn
{
    internal static class TdsValues
    {
        private static readonly DateTime BaseDate = new DateTime(1900, 1, 1);
        private static Encoding ansi;

        /// <summary>Reads TYPE_INFO and the value that follows it; returns DBNull for NULL.</summary>
        public static object Read(byte[] m, ref int pos)
        {
            byte type = m[pos++];
            switch (type)
            {
                // fixed-length types
                case 0x1F: return DBNull.Value;
                case 0x30: return m[pos++];
                case 0x32: return m[pos++] != 0;
                case 0x34: pos += 2; return BitConverter.ToInt16(m, pos - 2);
                case 0x38: pos += 4; return BitConverter.ToInt32(m, pos - 4);
                case 0x7F: pos += 8; return BitConverter.ToInt64(m, pos - 8);
                case 0x3B: pos += 4; return BitConverter.ToSingle(m, pos - 4);
                case 0x3E: pos += 8; return BitConverter.ToDouble(m, pos - 8);
                case 0x3C: return Fixed(m, ref pos, 0x6E, 8);
                case 0x7A: return Fixed(m, ref pos, 0x6E, 4);
                case 0x3D: return Fixed(m, ref pos, 0x6F, 8);
                case 0x3A: return Fixed(m, ref pos, 0x6F, 4);
                // one-byte length types
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24:
                {
                    pos++; // max length
                    int length = m[pos++];
                    if (length == 0) return DBNull.Value;
                    return Fixed(m, ref pos, type, length);
                }
                case 0x6A: case 0x6C: // decimal / numeric: max length, precision, scale
                {
                    pos++;
                    byte precision = m[pos++], scale = m[pos++];
                    int length = m[pos++];
                    if (length == 0) return DBNull.Value;
                    bool positive = m[pos] == 1;
                    var data = new int[4];
                    for (int i = 0; i < (length - 1) / 4; i++) data[i] = BitConverter.ToInt32(m, pos + 1 + i * 4);
                    pos += length;
                    return new SqlDecimal(precision, scale, positive, data).Value;
                }
                case 0x28: // date
                {
                    int length = m[pos++];
                    if (length == 0) return DBNull.Value;
                    int days = m[pos] | (m[pos + 1] << 8) | (m[pos + 2] << 16);
                    pos += 3;
                    return new DateTime(1, 1, 1).AddDays(days);
                }
                case 0x29: case 0x2A: case 0x2B: // time, datetime2, datetimeoffset: scale
                {
                    int scale = m[pos++];
                    int length = m[pos++];
                    if (length == 0) return DBNull.Value;
                    int timeLength = scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                    long units = 0;
                    for (int i = timeLength - 1; i >= 0; i--) units = (units << 8) | m[pos + i];
                    for (int i = scale; i < 7; i++) units *= 10;
                    var time = new TimeSpan(units);
                    pos += timeLength;
                    if (type == 0x29) return time;
                    int days = m[pos] | (m[pos + 1] << 8) | (m[pos + 2] << 16);
                    pos += 3;
                    DateTime value = new DateTime(1, 1, 1).AddDays(days).Add(time);
                    if (type == 0x2A) return value;
                    short offset = BitConverter.ToInt16(m, pos);
                    pos += 2;
                    return value.AddMinutes(offset); // local time of the offset
                }
                case 0xE7: case 0xEF: case 0xA7: case 0xAF: // nvarchar, nchar, varchar, char
                {
                    int max = BitConverter.ToUInt16(m, pos);
                    pos += 2 + 5; // collation
                    byte[] bytes = max == 0xFFFF ? ReadPlp(m, ref pos) : ReadShortLength(m, ref pos);
                    if (bytes == null) return DBNull.Value;
                    return type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(bytes) : Ansi.GetString(bytes);
                }
                case 0xA5: case 0xAD: // varbinary, binary
                {
                    int max = BitConverter.ToUInt16(m, pos);
                    pos += 2;
                    byte[] bytes = max == 0xFFFF ? ReadPlp(m, ref pos) : ReadShortLength(m, ref pos);
                    return (object)bytes ?? DBNull.Value;
                }
                case 0x63: case 0x23: case 0x22: // ntext, text, image: long length (+ collation for text)
                {
                    pos += 4;
                    if (type != 0x22) pos += 5;
                    uint length = BitConverter.ToUInt32(m, pos);
                    pos += 4;
                    if (length == 0xFFFFFFFF) return DBNull.Value;
                    var bytes = new byte[length];
                    Buffer.BlockCopy(m, pos, bytes, 0, (int)length);
                    pos += (int)length;
                    if (type == 0x22) return bytes;
                    return type == 0x63 ? Encoding.Unicode.GetString(bytes) : Ansi.GetString(bytes);
                }
                case 0xF1: // xml: schema flag (+ database, owner, collection names), then UTF-16 text as PLP
                {
                    if (m[pos++] != 0)
                    {
                        pos += 1 + 2 * m[pos];
                        pos += 1 + 2 * m[pos];
                        pos += 2 + 2 * BitConverter.ToUInt16(m, pos);
                    }
                    byte[] bytes = ReadPlp(m, ref pos);
                    if (bytes == null) return DBNull.Value;
                    return Encoding.Unicode.GetString(bytes).TrimStart('\uFEFF');
                }
                default:
                    throw new NotSupportedException("TDS parameter type 0x" + type.ToString("X2") + " is not supported by the stand-in.");
            }
        }

        private static object Fixed(byte[] m, ref int pos, byte type, int length)
        {
            int at = pos;
            pos += length;
            switch (type)
            {
                case 0x26:
                    return length == 1 ? m[at] : length == 2 ? BitConverter.ToInt16(m, at) : length == 4 ? BitConverter.ToInt32(m, at) : (object)BitConverter.ToInt64(m, at);
                case 0x68: return m[at] != 0;
                case 0x6D: return length == 4 ? (object)BitConverter.ToSingle(m, at) : BitConverter.ToDouble(m, at);
                case 0x6E:
                    long money = length == 4 ? BitConverter.ToInt32(m, at) : ((long)BitConverter.ToInt32(m, at) << 32) | BitConverter.ToUInt32(m, at + 4);
                    return money / 10000m;
                case 0x6F:
                    if (length == 4) return BaseDate.AddDays(BitConverter.ToUInt16(m, at)).AddMinutes(BitConverter.ToUInt16(m, at + 2));
                    return BaseDate.AddDays(BitConverter.ToInt32(m, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(m, at + 4) * 10 / 3.0));
                case 0x24:
                    var bytes = new byte[16];
                    Buffer.BlockCopy(m, at, bytes, 0, 16);
                    return new Guid(bytes);
            }
            throw new NotSupportedException();
        }

        private static byte[] ReadShortLength(byte[] m, ref int pos)
        {
            int length = BitConverter.ToUInt16(m, pos);
            pos += 2;
            if (length == 0xFFFF) return null;
            var bytes = new byte[length];
            Buffer.BlockCopy(m, pos, bytes, 0, length);
            pos += length;
            return bytes;
        }

        private static byte[] ReadPlp(byte[] m, ref int pos)
        {
            ulong total = BitConverter.ToUInt64(m, pos);
            pos += 8;
            if (total == ulong.MaxValue) return null;
            var bytes = new MemoryStream();
            while (true)
            {
                int chunk = BitConverter.ToInt32(m, pos);
                pos += 4;
                if (chunk == 0) return bytes.ToArray();
                bytes.Write(m, pos, chunk);
                pos += chunk;
            }
        }

        private static Encoding Ansi
        {
            get
            {
                if (ansi == null)
                {
                    try { ansi = Encoding.GetEncoding(1252); }
                    catch (Exception) { ansi = Encoding.GetEncoding(28591); }
                }
                return ansi;
            }
        }
    }

    /// <summary>The TDS type a MariaDB result column is sent as.</summary>
    internal sealed class TdsColumn
    {
        private enum Kind { Bit, TinyInt, SmallInt, Int, BigInt, Real, Float, Decimal, DateTime, Guid, NVarChar, VarBinary }

        private static readonly DateTime BaseDate = new DateTime(1900, 1, 1);
        private Kind kind;
        private int maxLength; // bytes for NVarChar/VarBinary; -1 for MAX (PLP)
        private byte precision, scale;

        public static TdsColumn For(MySqlDbColumn column, List<object[]> rows, int index)
        {
            var c = new TdsColumn();
            Type type = column.DataType;
            bool expression = string.IsNullOrEmpty(column.BaseTableName);
            if (type == typeof(bool) || (column.ProviderType == MySqlDbType.Bit && column.ColumnSize == 1)) c.kind = Kind.Bit;
            else if (type == typeof(byte)) c.kind = Kind.TinyInt;
            else if (type == typeof(sbyte) || type == typeof(short)) c.kind = Kind.SmallInt;
            else if (type == typeof(int) || type == typeof(ushort)) c.kind = Kind.Int;
            else if (type == typeof(long) || type == typeof(uint) || type == typeof(ulong)) c.kind = Kind.BigInt;
            else if (type == typeof(float)) c.kind = Kind.Real;
            else if (type == typeof(double)) c.kind = Kind.Float;
            else if (type == typeof(decimal))
            {
                c.kind = Kind.Decimal;
                c.precision = (byte)Math.Min(38, Math.Max(1, column.NumericPrecision ?? 38));
                c.scale = (byte)Math.Min(c.precision, column.NumericScale ?? 0);
            }
            else if (type == typeof(DateTime)) c.kind = Kind.DateTime;
            else if (type == typeof(Guid)) c.kind = Kind.Guid;
            else if (type == typeof(byte[])) c.kind = Kind.VarBinary;
            else if (column.ProviderType == MySqlDbType.Null) c.kind = Kind.Int;
            else c.kind = Kind.NVarChar;

            // SQL Server gives COUNT(*) and SUM over int columns as int, MariaDB as BIGINT/DECIMAL(p,0).
            if (expression && (c.kind == Kind.BigInt || (c.kind == Kind.Decimal && c.scale == 0 && c.precision <= 32))
                && rows.TrueForAll(r => r[index] is DBNull || FitsInt(r[index])))
                c.kind = Kind.Int;

            if (c.kind == Kind.NVarChar || c.kind == Kind.VarBinary)
            {
                int longest = 0;
                foreach (object[] row in rows)
                {
                    object v = row[index];
                    if (v is DBNull) continue;
                    longest = Math.Max(longest, c.kind == Kind.VarBinary ? ((byte[])v).Length : 2 * Text(v).Length);
                }
                int declared = column.ColumnSize ?? 0;
                if (declared > 0 && c.kind == Kind.NVarChar) declared *= 2;
                int size = Math.Max(Math.Max(declared, longest), 2);
                c.maxLength = size > 8000 ? -1 : size;
            }
            return c;
        }

        private static bool FitsInt(object value)
        {
            decimal d = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
            return d >= int.MinValue && d <= int.MaxValue;
        }

        private static string Text(object value)
        {
            return value is string s ? s : Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        public void WriteTypeInfo(BinaryWriter w)
        {
            switch (kind)
            {
                case Kind.Bit: w.Write((byte)0x68); w.Write((byte)1); break;
                case Kind.TinyInt: w.Write((byte)0x26); w.Write((byte)1); break;
                case Kind.SmallInt: w.Write((byte)0x26); w.Write((byte)2); break;
                case Kind.Int: w.Write((byte)0x26); w.Write((byte)4); break;
                case Kind.BigInt: w.Write((byte)0x26); w.Write((byte)8); break;
                case Kind.Real: w.Write((byte)0x6D); w.Write((byte)4); break;
                case Kind.Float: w.Write((byte)0x6D); w.Write((byte)8); break;
                case Kind.Decimal: w.Write((byte)0x6A); w.Write((byte)17); w.Write(precision); w.Write(scale); break;
                case Kind.DateTime: w.Write((byte)0x6F); w.Write((byte)8); break;
                case Kind.Guid: w.Write((byte)0x24); w.Write((byte)16); break;
                case Kind.NVarChar:
                    w.Write((byte)0xE7);
                    w.Write((ushort)(maxLength < 0 ? 0xFFFF : maxLength));
                    w.Write(TdsSession.Collation);
                    break;
                case Kind.VarBinary:
                    w.Write((byte)0xA5);
                    w.Write((ushort)(maxLength < 0 ? 0xFFFF : maxLength));
                    break;
            }
        }

        public void WriteValue(BinaryWriter w, object value)
        {
            bool isNull = value == null || value is DBNull;
            switch (kind)
            {
                case Kind.NVarChar:
                case Kind.VarBinary:
                    byte[] bytes = isNull ? null : kind == Kind.VarBinary ? (byte[])value : Encoding.Unicode.GetBytes(Text(value));
                    if (maxLength >= 0)
                    {
                        w.Write((ushort)(isNull ? 0xFFFF : bytes.Length));
                        if (!isNull) w.Write(bytes);
                    }
                    else if (isNull) w.Write(ulong.MaxValue);
                    else
                    {
                        w.Write((ulong)bytes.Length);
                        if (bytes.Length > 0)
                        {
                            w.Write(bytes.Length);
                            w.Write(bytes);
                        }
                        w.Write(0);
                    }
                    return;
            }
            if (isNull)
            {
                w.Write((byte)0);
                return;
            }
            switch (kind)
            {
                case Kind.Bit: w.Write((byte)1); w.Write((byte)(Convert.ToUInt64(value) != 0 ? 1 : 0)); break;
                case Kind.TinyInt: w.Write((byte)1); w.Write(Convert.ToByte(value)); break;
                case Kind.SmallInt: w.Write((byte)2); w.Write(Convert.ToInt16(value)); break;
                case Kind.Int: w.Write((byte)4); w.Write(Convert.ToInt32(value)); break;
                case Kind.BigInt: w.Write((byte)8); w.Write(Convert.ToInt64(value)); break;
                case Kind.Real: w.Write((byte)4); w.Write(Convert.ToSingle(value)); break;
                case Kind.Float: w.Write((byte)8); w.Write(Convert.ToDouble(value)); break;
                case Kind.Decimal:
                    SqlDecimal d = SqlDecimal.ConvertToPrecScale(new SqlDecimal(Convert.ToDecimal(value)), precision, scale);
                    w.Write((byte)17);
                    w.Write((byte)(d.IsPositive ? 1 : 0));
                    foreach (int part in d.Data) w.Write(part);
                    break;
                case Kind.DateTime:
                    DateTime t = (DateTime)value;
                    int days = (t.Date - BaseDate).Days;
                    long ticks = (long)Math.Round(t.TimeOfDay.Ticks / (double)TimeSpan.TicksPerMillisecond * 0.3);
                    if (ticks >= 25920000) { days++; ticks = 0; }
                    w.Write((byte)8);
                    w.Write(days);
                    w.Write((uint)ticks);
                    break;
                case Kind.Guid: w.Write((byte)16); w.Write(((Guid)value).ToByteArray()); break;
            }
        }
    }
}
