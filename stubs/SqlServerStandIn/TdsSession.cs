// Part of the SQL Server stand-in (see Program.cs).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using Npgsql;
using NpgsqlTypes;

namespace SqlServerStandIn
{
    /// <summary>
    /// One client connection: pre-login (no encryption), login (the user and password log in to
    /// PostgreSQL), SQL batches, RPC requests (sp_executesql and stored procedure calls), attention
    /// and transaction requests, each answered from its own PostgreSQL session.
    /// </summary>
    public class TdsSession
    {
        const byte SqlBatch = 1, Rpc = 3, Attention = 6, TransactionManager = 14, Login7 = 16, PreLogin = 18, Reply = 4;
        const ushort DoneMore = 0x1, DoneError = 0x2, DoneCount = 0x10, DoneAttention = 0x20;
        const byte Done = 0xFD, DoneProc = 0xFE, DoneInProc = 0xFF;

        class Parameter
        {
            public string Name, Written;
            public bool Output;
            public object Value;
            public NpgsqlDbType Type;
        }

        class Result
        {
            public List<TdsColumn> Columns = new List<TdsColumn>();
            public List<object[]> Rows = new List<object[]>();
            public int Affected = -1;
        }

        static long _lastTransaction;
        readonly TcpClient _client;
        readonly NetworkStream _stream;
        readonly string _postgres;
        NpgsqlConnection _pg;
        int _packetSize = 4096;
        long _transaction;

        public TdsSession(TcpClient Client, string PostgresConnectionString)
        {
            _client = Client;
            _stream = Client.GetStream();
            _postgres = PostgresConnectionString;
        }

        public void Run()
        {
            try
            {
                for (var message = ReadMessage(out var type, out var status); message != null; message = ReadMessage(out type, out status))
                {
                    var w = new BinaryWriter(new MemoryStream(), Encoding.Unicode);
                    // A reset only rolls back an open transaction, so the PostgreSQL session keeps
                    // its settings and temporary tables. SQL Server's reset, by contrast, also
                    // restores SET options and drops temporary tables.
                    if ((status & 0x08) != 0) ResetConnection(w);
                    switch (type)
                    {
                        case PreLogin: WritePreLogin(w); break;
                        case Login7: if (!Login(new TdsReader(message), w)) { Send(w); return; } break;
                        case SqlBatch: Batch(new TdsReader(message), w); break;
                        case Rpc: Call(new TdsReader(message), w); break;
                        case TransactionManager: Transaction(new TdsReader(message), w); break;
                        // Messages are handled one at a time, so an attention is read only after
                        // the request it targets has finished, and it just gets a DONE with the
                        // attention bit. SQL Server cancels the running request instead.
                        case Attention: WriteDone(w, Done, DoneAttention, 0); break;
                        default: throw new NotSupportedException($"TDS message type {type}");
                    }
                    Send(w);
                }
            }
            catch (IOException) { }
            catch (Exception ex) { Console.Error.WriteLine(ex); }
            finally
            {
                _pg?.Dispose();
                _client.Close();
            }
        }

        byte[] ReadMessage(out byte type, out byte status)
        {
            var message = new MemoryStream();
            var header = new byte[8];
            type = status = 0;
            for (var first = true; ; first = false)
            {
                if (!ReadFully(header)) return null;
                if (first) { type = header[0]; status = header[1]; }
                var body = new byte[(header[2] << 8 | header[3]) - 8];
                if (!ReadFully(body)) return null;
                message.Write(body, 0, body.Length);
                if ((header[1] & 0x01) != 0) return message.ToArray();
            }
        }

        bool ReadFully(byte[] buffer)
        {
            for (int read = 0, n; read < buffer.Length; read += n)
            {
                if ((n = _stream.Read(buffer, read, buffer.Length - read)) == 0) return false;
            }
            return true;
        }

        void Send(BinaryWriter w)
        {
            var data = ((MemoryStream)w.BaseStream).ToArray();
            byte packet = 1;
            var offset = 0;
            do
            {
                var length = Math.Min(_packetSize - 8, data.Length - offset);
                var last = offset + length == data.Length;
                var header = new byte[] { Reply, (byte)(last ? 1 : 0), (byte)((length + 8) >> 8), (byte)(length + 8), 0, 0, packet++, 0 };
                _stream.Write(header, 0, 8);
                _stream.Write(data, offset, length);
                offset += length;
            } while (offset < data.Length);
        }

        // Pre-login: version 13.0, encryption not supported, no instance, no MARS.
        static void WritePreLogin(BinaryWriter w)
        {
            byte[][] options = { new byte[] { 13, 0, 0, 0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            var offset = options.Length * 5 + 1;
            for (var i = 0; i < options.Length; i++)
            {
                w.Write((byte)i);
                w.Write((byte)(offset >> 8)); w.Write((byte)offset);
                w.Write((byte)0); w.Write((byte)options[i].Length);
                offset += options[i].Length;
            }
            w.Write((byte)0xFF);
            foreach (var option in options) w.Write(option);
        }

        bool Login(TdsReader r, BinaryWriter w)
        {
            r.Position = 8;
            _packetSize = (int)r.UInt();
            string Field(int at, bool password = false)
            {
                r.Position = at;
                int offset = r.UShort(), length = r.UShort();
                r.Position = offset;
                var bytes = r.Bytes(length * 2);
                if (password) bytes = bytes.Select(b => (byte)(((b ^ 0xA5) << 4 | (b ^ 0xA5) >> 4) & 0xFF)).ToArray();
                return Encoding.Unicode.GetString(bytes);
            }
            var user = Field(40);
            var database = Field(68);
            try
            {
                _pg = new NpgsqlConnection(new NpgsqlConnectionStringBuilder(_postgres) { Username = user, Password = Field(44, true) }.ConnectionString);
                _pg.Open();
            }
            catch (Exception ex)
            {
                WriteError(w, 18456, 14, $"Login failed for user '{user}'. {ex.Message}");
                WriteDone(w, Done, DoneError, 0);
                return false;
            }
            // The requested database is only echoed back, and the connection string's PostgreSQL
            // database is used. Unlike SQL Server, login never fails because the named database
            // cannot be opened.
            WriteEnvChange(w, 1, BVarChar(database), BVarChar("master"));
            WriteEnvChange(w, 7, BVarByte(TdsColumn.Collation), BVarByte());
            WriteEnvChange(w, 2, BVarChar("us_english"), BVarChar(""));
            var ack = new BinaryWriter(new MemoryStream(), Encoding.Unicode);
            ack.Write((byte)1);
            ack.Write(new byte[] { 0x74, 0, 0, 4 });
            ack.Write(BVarChar("Microsoft SQL Server"));
            ack.Write(new byte[] { 13, 0, 0x0F, 0xA1 });
            var body = ((MemoryStream)ack.BaseStream).ToArray();
            w.Write((byte)0xAD);
            w.Write((ushort)body.Length);
            w.Write(body);
            WriteEnvChange(w, 4, BVarChar(_packetSize.ToString()), BVarChar("4096"));
            WriteDone(w, Done, 0, 0);
            return true;
        }

        void ResetConnection(BinaryWriter w)
        {
            if (_transaction != 0) Execute("ROLLBACK");
            _transaction = 0;
            WriteEnvChange(w, 18, BVarByte(), BVarByte());
        }

        void Batch(TdsReader r, BinaryWriter w)
        {
            r.SkipAllHeaders();
            Statements(r.Unicode(r.Remaining / 2), new List<Parameter>(), w, Done);
        }

        /// <summary>
        /// An RPC request: sp_executesql runs its statement with its parameters; any other name is a
        /// procedure, called as the PostgreSQL function of that name with its input parameters by
        /// name, whose output parameters take the first row's values of the columns of their names.
        /// </summary>
        void Call(TdsReader r, BinaryWriter w)
        {
            r.SkipAllHeaders();
            var nameLength = r.UShort();
            var name = nameLength == 0xFFFF ? (r.UShort() == 10 ? "sp_executesql" : "?") : r.Unicode(nameLength);
            r.UShort(); // option flags
            var parameters = new List<Parameter>();
            while (!r.AtEnd)
            {
                var written = r.BVarChar();
                var parameter = new Parameter { Written = written, Name = written.TrimStart('@').ToLowerInvariant(), Output = (r.Byte() & 0x01) != 0 };
                parameter.Value = r.TypedValue(out parameter.Type);
                parameters.Add(parameter);
            }

            Result result = null;
            if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                if (!Statements((string)parameters[0].Value, parameters.Skip(2).ToList(), w, DoneInProc)) return;
            }
            else
            {
                var function = string.Join(".", name.Split('.').Select(p => "\"" + p.Trim('[', ']').ToLowerInvariant() + "\""));
                var arguments = parameters.Where(p => !p.Output).Select(p => $"\"{p.Name}\" => @{p.Name}");
                try
                {
                    result = Query($"select * from {function}({string.Join(", ", arguments)})", parameters, new Dictionary<string, string>());
                }
                catch (PostgresException ex)
                {
                    // Every PostgreSQL error is reported as number 50000 with severity 16, whereas
                    // SQL Server sends each error's own number, state and severity.
                    WriteError(w, 50000, 16, ex.MessageText);
                    WriteDone(w, DoneProc, DoneError, 0);
                    return;
                }
                if (!result.Columns.All(c => parameters.Any(p => p.Output && p.Name.Equals(c.Name, StringComparison.OrdinalIgnoreCase))))
                {
                    WriteRows(w, result);
                    WriteDone(w, DoneInProc, DoneMore | DoneCount, result.Rows.Count);
                }
            }
            // The return status is always 0, whereas SQL Server returns the procedure's RETURN
            // value.
            w.Write((byte)0x79); // RETURNSTATUS
            w.Write(0);
            for (var i = 0; i < parameters.Count; i++)
            {
                if (!parameters[i].Output) continue;
                var index = result?.Columns.FindIndex(c => c.Name.Equals(parameters[i].Name, StringComparison.OrdinalIgnoreCase)) ?? -1;
                // An output parameter with no column of its name comes back as a null nvarchar,
                // not in its declared type as SQL Server sends it.
                var column = index >= 0 ? result.Columns[index] : new TdsColumn(parameters[i].Name, typeof(string), "", new object[0]);
                w.Write((byte)0xAC); // RETURNVALUE
                w.Write((ushort)i);
                w.Write(BVarChar(parameters[i].Written));
                w.Write((byte)1);
                w.Write(0);
                w.Write((ushort)1);
                column.WriteTypeInfo(w);
                column.WriteValue(w, index >= 0 && result.Rows.Count > 0 ? result.Rows[0][index] : null);
            }
            WriteDone(w, DoneProc, result == null ? (ushort)0 : DoneCount, result?.Rows.Count ?? 0);
        }

        /// <summary>
        /// Runs a T-SQL batch's statements one by one, each answered with its rows (if any) and a
        /// done token; stops at the first error. False after an error.
        /// </summary>
        bool Statements(string batch, List<Parameter> parameters, BinaryWriter w, byte done)
        {
            var names = new Dictionary<string, string>();
            var statements = TSql.Translate(batch, names);
            for (var i = 0; i < statements.Count; i++)
            {
                var more = i < statements.Count - 1 || done == DoneInProc ? DoneMore : (ushort)0;
                Result result;
                int rows;
                try
                {
                    result = Query(statements[i], parameters, names);
                    rows = result.Columns.Count > 0 ? result.Rows.Count : result.Affected;
                    if (statements.Skip(i + 1).Any(s => s.Contains("sys.rowcount()")))
                        Execute("select set_config('tds.rowcount', @count, false)", new NpgsqlParameter("count", Math.Max(rows, 0).ToString()));
                }
                catch (PostgresException ex)
                {
                    // The batch stops at the first error, whereas SQL Server by default goes on to
                    // the next statement after most statement-level errors.
                    WriteError(w, 50000, 16, ex.MessageText);
                    WriteDone(w, done == DoneInProc ? DoneProc : Done, DoneError, 0);
                    return false;
                }
                if (result.Columns.Count > 0) WriteRows(w, result);
                WriteDone(w, done, (ushort)(more | (rows >= 0 ? DoneCount : 0)), Math.Max(rows, 0));
            }
            if (statements.Count == 0 && done == Done) WriteDone(w, Done, 0, 0);
            return true;
        }

        Result Query(string sql, List<Parameter> parameters, Dictionary<string, string> names)
        {
            var result = new Result();
            using (var command = new NpgsqlCommand(sql, _pg))
            {
                foreach (var p in parameters) command.Parameters.Add(new NpgsqlParameter(p.Name, p.Type) { Value = p.Value ?? DBNull.Value });
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var row = new object[reader.FieldCount];
                        reader.GetValues(row);
                        result.Rows.Add(row);
                    }
                    for (var i = 0; i < reader.FieldCount; i++)
                    {
                        var name = reader.GetName(i);
                        name = name == "?column?" ? "" : names.TryGetValue(name, out var written) ? written : name;
                        result.Columns.Add(new TdsColumn(name, reader.GetFieldType(i), reader.GetDataTypeName(i), result.Rows.Select(row => row[i])));
                    }
                    result.Affected = reader.RecordsAffected;
                }
            }
            return result;
        }

        void Execute(string sql, params NpgsqlParameter[] parameters)
        {
            using (var command = new NpgsqlCommand(sql, _pg))
            {
                command.Parameters.AddRange(parameters);
                command.ExecuteNonQuery();
            }
        }

        /// <summary>Begin, commit and roll back requests, as PostgreSQL transactions.</summary>
        void Transaction(TdsReader r, BinaryWriter w)
        {
            r.SkipAllHeaders();
            var request = r.UShort();
            var descriptor = BitConverter.GetBytes(_transaction);
            switch (request)
            {
                case 5: // begin
                    // The isolation level and name in the begin request are ignored, so the
                    // transaction gets PostgreSQL's default isolation rather than the one the
                    // client asked for.
                    Execute("BEGIN");
                    _transaction = System.Threading.Interlocked.Increment(ref _lastTransaction);
                    WriteEnvChange(w, 8, BVarByte(BitConverter.GetBytes(_transaction)), BVarByte());
                    break;
                case 7: // commit
                case 8: // rollback
                    Execute(request == 7 ? "COMMIT" : "ROLLBACK");
                    _transaction = 0;
                    WriteEnvChange(w, (byte)(request == 7 ? 9 : 10), BVarByte(), BVarByte(descriptor));
                    break;
                default:
                    // Any other request, such as a save point, throws and ends the session, while
                    // SQL Server carries such requests out.
                    throw new NotSupportedException($"transaction request {request}");
            }
            WriteDone(w, Done, 0, 0);
        }

        static void WriteRows(BinaryWriter w, Result result)
        {
            w.Write((byte)0x81); // COLMETADATA
            w.Write((ushort)result.Columns.Count);
            foreach (var column in result.Columns)
            {
                w.Write(0);
                // Every column is marked nullable, whereas SQL Server reports each column's own
                // nullability.
                w.Write((ushort)1); // nullable
                column.WriteTypeInfo(w);
                w.Write(BVarChar(column.Name));
            }
            foreach (var row in result.Rows)
            {
                w.Write((byte)0xD1); // ROW
                for (var i = 0; i < row.Length; i++) result.Columns[i].WriteValue(w, row[i]);
            }
        }

        static void WriteDone(BinaryWriter w, byte token, ushort status, long count)
        {
            w.Write(token);
            w.Write(status);
            w.Write((ushort)0);
            w.Write(count);
        }

        static void WriteError(BinaryWriter w, int number, byte severity, string message)
        {
            var body = new BinaryWriter(new MemoryStream(), Encoding.Unicode);
            body.Write(number);
            body.Write((byte)1);
            body.Write(severity);
            body.Write((ushort)message.Length);
            body.Write(Encoding.Unicode.GetBytes(message));
            body.Write(BVarChar("SqlServerStandIn"));
            body.Write(BVarChar(""));
            body.Write(1);
            var bytes = ((MemoryStream)body.BaseStream).ToArray();
            w.Write((byte)0xAA);
            w.Write((ushort)bytes.Length);
            w.Write(bytes);
        }

        static void WriteEnvChange(BinaryWriter w, byte type, byte[] newValue, byte[] oldValue)
        {
            w.Write((byte)0xE3);
            w.Write((ushort)(1 + newValue.Length + oldValue.Length));
            w.Write(type);
            w.Write(newValue);
            w.Write(oldValue);
        }

        static byte[] BVarChar(string text) => new[] { (byte)text.Length }.Concat(Encoding.Unicode.GetBytes(text)).ToArray();

        static byte[] BVarByte(byte[] bytes = null) => new[] { (byte)(bytes?.Length ?? 0) }.Concat(bytes ?? new byte[0]).ToArray();
    }
}
