// Part of the SQL Server stand-in (see Program.cs).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using NpgsqlTypes;

namespace SqlServerStandIn
{
    /// <summary>Reads the little-endian values of a TDS message.</summary>
    public class TdsReader
    {
        static readonly Encoding Latin1 = Encoding.GetEncoding(28591);
        readonly byte[] _data;
        public int Position;

        public TdsReader(byte[] data, int position = 0)
        {
            _data = data;
            Position = position;
        }

        public bool AtEnd => Position >= _data.Length;
        public int Remaining => _data.Length - Position;
        public byte Byte() => _data[Position++];
        public ushort UShort() => (ushort)(Byte() | Byte() << 8);
        public uint UInt() => (uint)(UShort() | UShort() << 16);
        public ulong ULong() => UInt() | (ulong)UInt() << 32;
        public byte[] Bytes(int count)
        {
            var bytes = new byte[count];
            Array.Copy(_data, Position, bytes, 0, count);
            Position += count;
            return bytes;
        }
        public string Unicode(int chars) => Encoding.Unicode.GetString(Bytes(chars * 2));
        public string BVarChar() => Unicode(Byte());

        /// <summary>The ALL_HEADERS at the start of a batch, RPC or transaction request: skipped.</summary>
        public void SkipAllHeaders() => Position += (int)UInt();

        /// <summary>A partially length-prefixed value (a max type): null, or its chunks joined.</summary>
        byte[] Plp()
        {
            if (ULong() == ulong.MaxValue) return null;
            var bytes = new MemoryStream();
            for (var chunk = UInt(); chunk != 0; chunk = UInt()) bytes.Write(Bytes((int)chunk), 0, (int)chunk);
            return bytes.ToArray();
        }

        /// <summary>
        /// A TYPE_INFO and the value that follows it, as for an RPC parameter; Type is the
        /// PostgreSQL type to send it as.
        /// </summary>
        public object TypedValue(out NpgsqlDbType Type)
        {
            var code = Byte();
            int length;
            switch (code)
            {
                case 0x30: case 0x34: case 0x38: case 0x7F: // INT1, INT2, INT4, INT8
                    length = code == 0x30 ? 1 : code == 0x34 ? 2 : code == 0x38 ? 4 : 8;
                    code = 0x26;
                    break;
                case 0x32: length = 1; code = 0x68; break; // BIT
                case 0x3B: case 0x3E: length = code == 0x3B ? 4 : 8; code = 0x6D; break; // FLT4, FLT8
                case 0x3A: case 0x3D: length = code == 0x3A ? 4 : 8; code = 0x6F; break; // DATETIM4, DATETIME
                case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x24: // INTN, BITN, FLTN, DATETIMN, GUID
                    Byte();
                    length = Byte();
                    break;
                case 0x6A: case 0x6C: // DECIMALN, NUMERICN
                {
                    Byte();
                    Byte();
                    var scale = Byte();
                    length = Byte();
                    Type = NpgsqlDbType.Numeric;
                    if (length == 0) return null;
                    var positive = Byte() == 1;
                    var magnitude = Bytes(length - 1).Concat(new byte[16]).ToArray();
                    return new decimal(BitConverter.ToInt32(magnitude, 0), BitConverter.ToInt32(magnitude, 4), BitConverter.ToInt32(magnitude, 8), !positive, scale);
                }
                case 0x28: // DATEN
                    Type = NpgsqlDbType.Date;
                    return Byte() == 0 ? null : (object)new DateTime(0).AddDays(Bytes(3).Select((b, i) => b << (8 * i)).Sum());
                case 0x2A: // DATETIME2N
                {
                    var scale = Byte();
                    length = Byte();
                    Type = NpgsqlDbType.Timestamp;
                    if (length == 0) return null;
                    var bytes = Bytes(length);
                    long time = 0;
                    for (var i = length - 4; i >= 0; i--) time = time << 8 | bytes[i];
                    var days = bytes[length - 3] | bytes[length - 2] << 8 | bytes[length - 1] << 16;
                    return new DateTime(days * TimeSpan.TicksPerDay + time * (long)Math.Pow(10, 7 - scale));
                }
                case 0xE7: case 0xEF: case 0xA7: case 0xAF: // NVARCHAR, NCHAR, BIGVARCHAR, BIGCHAR
                case 0xA5: case 0xAD: // BIGVARBINARY, BIGBINARY
                {
                    var max = UShort();
                    var text = code != 0xA5 && code != 0xAD;
                    // The collation is skipped, so varchar and char values are always decoded as
                    // Latin-1, whereas SQL Server uses the code page of the collation sent with
                    // them.
                    if (text) Position += 5; // collation
                    byte[] bytes;
                    if (max == 0xFFFF) bytes = Plp();
                    else
                    {
                        var count = UShort();
                        bytes = count == 0xFFFF ? null : Bytes(count);
                    }
                    Type = text ? NpgsqlDbType.Text : NpgsqlDbType.Bytea;
                    if (bytes == null || !text) return bytes;
                    return (code == 0xE7 || code == 0xEF ? Encoding.Unicode : Latin1).GetString(bytes);
                }
                default:
                    // Any other parameter type throws here and ends the session, though SQL Server
                    // accepts such types. Examples are time, datetimeoffset, money and
                    // table-valued parameters.
                    throw new NotSupportedException($"TDS type 0x{code:X2}");
            }
            var r = new TdsReader(Bytes(length));
            switch (code)
            {
                case 0x26:
                    Type = length <= 2 ? NpgsqlDbType.Smallint : length == 4 ? NpgsqlDbType.Integer : NpgsqlDbType.Bigint;
                    if (length == 0) return null;
                    return length == 1 ? r.Byte() : length == 2 ? (short)r.UShort() : length == 4 ? (int)r.UInt() : (object)(long)r.ULong();
                case 0x68:
                    Type = NpgsqlDbType.Boolean;
                    return length == 0 ? null : (object)(r.Byte() != 0);
                case 0x6D:
                    Type = NpgsqlDbType.Double;
                    return length == 0 ? null : length == 4 ? BitConverter.ToSingle(r.Bytes(4), 0) : (object)BitConverter.ToDouble(r.Bytes(8), 0);
                case 0x24:
                    Type = NpgsqlDbType.Uuid;
                    return length == 0 ? null : (object)new Guid(r.Bytes(16));
                default: // 0x6F
                    Type = NpgsqlDbType.Timestamp;
                    if (length == 0) return null;
                    return length == 4
                        ? new DateTime(1900, 1, 1).AddDays(r.UShort()).AddMinutes(r.UShort())
                        : (object)new DateTime(1900, 1, 1).AddDays((int)r.UInt()).AddMilliseconds(r.UInt() * 10 / 3.0);
            }
        }
    }

    /// <summary>
    /// A column of a result (or an output parameter) as TDS sends it: its type chosen from the
    /// PostgreSQL column's .NET type (and, for decimals and strings, from the values).
    /// </summary>
    public class TdsColumn
    {
        /// <summary>
        /// Every string column is sent with this one collation, whereas SQL Server sends each
        /// column's own.
        /// </summary>
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // SQL_Latin1_General_CP1_CI_AS
        public string Name;
        char _kind; // i integer, b bit, f float, d decimal, g guid, D date, t datetime2, x varbinary, s nvarchar
        int _size;
        byte _scale;

        public TdsColumn(string Name, Type Type, string PostgresType, IEnumerable<object> Values)
        {
            this.Name = Name;
            var values = Values.Where(v => v != null && !(v is DBNull)).ToList();
            if (Type == typeof(bool)) _kind = 'b';
            else if (Type == typeof(short) || Type == typeof(int) || Type == typeof(long) || Type == typeof(byte))
            {
                _kind = 'i';
                _size = Type == typeof(byte) ? 1 : Type == typeof(short) ? 2 : Type == typeof(int) ? 4 : 8;
            }
            else if (Type == typeof(float) || Type == typeof(double))
            {
                _kind = 'f';
                _size = Type == typeof(float) ? 4 : 8;
            }
            else if (Type == typeof(decimal))
            {
                _kind = 'd';
                // The scale is the largest scale among the non-null values (0 when there are
                // none), and the precision is always 38, whereas SQL Server reports the column's
                // declared precision and scale.
                _scale = (byte)values.Select(v => (decimal.GetBits((decimal)v)[3] >> 16) & 0xFF).DefaultIfEmpty(0).Max();
            }
            else if (Type == typeof(Guid)) _kind = 'g';
            else if (Type == typeof(DateTime)) _kind = PostgresType == "date" ? 'D' : 't';
            else if (Type == typeof(byte[]))
            {
                _kind = 'x';
                _size = values.Any(v => ((byte[])v).Length > 8000) ? 0xFFFF : 8000;
            }
            else
            {
                // Any other .NET type is sent as the value's text in nvarchar(4000), or
                // nvarchar(max) when a value is longer, whereas SQL Server reports the column's
                // declared type and length.
                _kind = 's';
                _size = values.Any(v => v.ToString().Length > 4000) ? 0xFFFF : 8000;
            }
        }

        public void WriteTypeInfo(BinaryWriter w)
        {
            switch (_kind)
            {
                case 'i': w.Write((byte)0x26); w.Write((byte)_size); break;
                case 'b': w.Write((byte)0x68); w.Write((byte)1); break;
                case 'f': w.Write((byte)0x6D); w.Write((byte)_size); break;
                case 'd': w.Write((byte)0x6A); w.Write((byte)17); w.Write((byte)38); w.Write(_scale); break;
                case 'g': w.Write((byte)0x24); w.Write((byte)16); break;
                case 'D': w.Write((byte)0x28); break;
                // Timestamps are always sent as datetime2(7), even for a column that the T-SQL
                // declared as datetime, which SQL Server would send as datetime.
                case 't': w.Write((byte)0x2A); w.Write((byte)7); break;
                case 'x': w.Write((byte)0xA5); w.Write((ushort)_size); break;
                default: w.Write((byte)0xE7); w.Write((ushort)_size); w.Write(Collation); break;
            }
        }

        public void WriteValue(BinaryWriter w, object value)
        {
            var isNull = value == null || value is DBNull;
            switch (_kind)
            {
                case 's':
                case 'x':
                    var bytes = isNull ? null : _kind == 'x' ? (byte[])value : Encoding.Unicode.GetBytes(value.ToString());
                    if (_size != 0xFFFF) w.Write((ushort)(bytes?.Length ?? 0xFFFF));
                    else if (bytes == null) w.Write(ulong.MaxValue);
                    else
                    {
                        w.Write((ulong)bytes.Length);
                        if (bytes.Length > 0) w.Write(bytes.Length);
                    }
                    if (bytes != null) w.Write(bytes);
                    if (bytes != null && _size == 0xFFFF) w.Write(0);
                    return;
            }
            if (isNull)
            {
                w.Write((byte)0);
                return;
            }
            switch (_kind)
            {
                case 'i':
                    w.Write((byte)_size);
                    var number = Convert.ToInt64(value);
                    for (var i = 0; i < _size; i++) w.Write((byte)(number >> (8 * i)));
                    break;
                case 'b': w.Write((byte)1); w.Write((bool)value); break;
                case 'f':
                    w.Write((byte)_size);
                    if (_size == 4) w.Write(Convert.ToSingle(value)); else w.Write(Convert.ToDouble(value));
                    break;
                case 'd':
                    var bits = decimal.GetBits((decimal)value + new decimal(0, 0, 0, false, _scale));
                    w.Write((byte)17);
                    w.Write((byte)(bits[3] < 0 ? 0 : 1));
                    w.Write(bits[0]); w.Write(bits[1]); w.Write(bits[2]); w.Write(0);
                    break;
                case 'g': w.Write((byte)16); w.Write(((Guid)value).ToByteArray()); break;
                case 'D':
                case 't':
                    var ticks = ((DateTime)value).Ticks;
                    var days = ticks / TimeSpan.TicksPerDay;
                    w.Write((byte)(_kind == 'D' ? 3 : 8));
                    if (_kind == 't') for (var i = 0; i < 5; i++) w.Write((byte)((ticks % TimeSpan.TicksPerDay) >> (8 * i)));
                    for (var i = 0; i < 3; i++) w.Write((byte)(days >> (8 * i)));
                    break;
            }
        }
    }
}
