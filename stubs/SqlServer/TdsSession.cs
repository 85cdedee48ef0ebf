// Stand-in for Microsoft SQL Server's network side: one client connection speaking TDS 7.4 (PRELOGIN without
// encryption, LOGIN7, SQL batch, RPC, transaction manager requests, attention), answering with the tokens
// SqlClient reads (LOGINACK, ENVCHANGE, COLMETADATA, ROW, RETURNSTATUS, RETURNVALUE, ERROR, DONE*).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net.Sockets;
using System.Text;
using Mono.Data.Sqlite;

namespace SqlServer
{
    /// <summary>
    /// Plays the server end of one TDS connection on top of a SQLite file. Run reads each client
    /// message and hands it to Prelogin, Login, SqlBatch, Rpc or TransactionRequest, which add
    /// tokens to the shared _reply buffer; Flush then sends that buffer in packets of the agreed
    /// size. SQL text and procedure calls go to SqlEngine along with an Outcome, and that Outcome
    /// is turned into tokens even when the engine throws. Local transactions are SQLite
    /// transactions numbered from _nextTransactionId. Each request records _transactionId before it
    /// runs, so WriteTransactionChange can report any change afterwards, using the _transactionEnd
    /// value set by a commit or rollback.
    /// </summary>
    internal sealed class TdsSession : ISqlSession, IDisposable
    {
        #region Protocol constants

        private const byte PacketSqlBatch = 0x01, PacketRpc = 0x03, PacketReply = 0x04, PacketAttention = 0x06,
            PacketTransaction = 0x0E, PacketLogin7 = 0x10, PacketPrelogin = 0x12;
        private const byte StatusEndOfMessage = 0x01, StatusResetConnection = 0x08;
        private const byte TokenColMetadata = 0x81, TokenRow = 0xD1, TokenReturnStatus = 0x79, TokenReturnValue = 0xAC,
            TokenError = 0xAA, TokenLoginAck = 0xAD, TokenEnvChange = 0xE3, TokenDone = 0xFD, TokenDoneProc = 0xFE, TokenDoneInProc = 0xFF;
        private const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;
        /// <summary>The CurCmd of a DONE token: SqlClient takes no row count from a SELECT's.</summary>
        private const ushort CommandSelect = 0xC1, CommandOther = 0xC3;
        private const byte EnvDatabase = 1, EnvPacketSize = 4, EnvCollation = 7, EnvBeginTransaction = 8, EnvCommitTransaction = 9, EnvRollbackTransaction = 10;

        /// <summary>Latin1_General, case-insensitive, sort id 52 (code page 1252): the collation of every char value.</summary>
        private static readonly byte[] _collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        private static readonly DateTime _sqlEpoch = new DateTime(1900, 1, 1);
        private static readonly Encoding _ansi = GetAnsiEncoding();

        #endregion

        private readonly TcpClient _client;
        private readonly Stream _stream;
        private readonly SqlEngine _engine;
        private readonly SqliteConnection _connection;
        private readonly MemoryStream _reply = new MemoryStream();
        private int _packetSize = 4096;
        private long _transactionId;
        private long _nextTransactionId;
        private byte _transactionEnd;

        public TdsSession(TcpClient client, SqlEngine engine, string databaseFile)
        {
            _client = client;
            _stream = client.GetStream();
            _engine = engine;
            _connection = OpenDatabase(databaseFile);
        }

        public SqliteConnection Connection
        {
            get { return _connection; }
        }

        /// <summary>Opens the SQLite file with a wait on locks held by other connections.</summary>
        public static SqliteConnection OpenDatabase(string databaseFile)
        {
            var connection = new SqliteConnection("Data Source=" + databaseFile + ";Version=3;Journal Mode=Wal;");
            connection.Open();
            using (SqliteCommand command = connection.CreateCommand())
            {
                command.CommandText = "PRAGMA busy_timeout = 10000; PRAGMA journal_mode = WAL;";
                command.ExecuteNonQuery();
            }
            return connection;
        }

        #region Transactions

        public void BeginTransaction()
        {
            // A second BEGIN fails here, whereas SQL Server nests transactions and counts them in
            // @@TRANCOUNT.
            if (_transactionId != 0) throw new SqlError(3902, "A transaction is already open on this connection.");
            Exec("BEGIN IMMEDIATE");
            _transactionId = ++_nextTransactionId;
        }

        public void CommitTransaction()
        {
            if (_transactionId == 0) throw new SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            Exec("COMMIT");
            _transactionId = 0;
            _transactionEnd = EnvCommitTransaction;
        }

        public void RollbackTransaction()
        {
            if (_transactionId == 0) throw new SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            Exec("ROLLBACK");
            _transactionId = 0;
            _transactionEnd = EnvRollbackTransaction;
        }

        private void Exec(string sql)
        {
            using (SqliteCommand command = _connection.CreateCommand())
            {
                command.CommandText = sql;
                command.ExecuteNonQuery();
            }
        }

        /// <summary>Tells the client of a transaction begun, committed or rolled back since the request began.</summary>
        private void WriteTransactionChange(long before)
        {
            if (before == _transactionId) return;
            if (before != 0)
                WriteEnvChange(_transactionEnd, new byte[0], BitConverter.GetBytes(before));
            if (_transactionId != 0)
                WriteEnvChange(EnvBeginTransaction, BitConverter.GetBytes(_transactionId), new byte[0]);
        }

        #endregion

        #region Requests

        /// <summary>Serves requests until the client closes the connection.</summary>
        public void Run()
        {
            byte type, status;
            byte[] message;
            while (ReadMessage(out type, out status, out message))
            {
                // On a reset, only an open transaction is rolled back; SQL Server also resets the
                // rest of the session state, such as SET options and temporary tables.
                if ((status & StatusResetConnection) != 0 && _transactionId != 0)
                    RollbackTransaction();
                var reader = new BinaryReader(new MemoryStream(message), Encoding.Unicode);
                switch (type)
                {
                    case PacketPrelogin: Prelogin(); break;
                    case PacketLogin7: Login(message); break;
                    case PacketSqlBatch: SqlBatch(reader); break;
                    case PacketRpc: Rpc(reader); break;
                    case PacketTransaction: TransactionRequest(reader); break;
                    // Attention is read only between messages, so it never cancels a running
                    // request; SQL Server stops the running request first and then sends a DONE
                    // with the attention bit.
                    case PacketAttention: WriteDone(TokenDone, DoneAttention, 0); break;
                    default: throw new InvalidDataException("Unknown TDS packet type " + type);
                }
                Flush();
            }
        }

        /// <summary>PRELOGIN answer: version, ENCRYPT_NOT_SUP, no instance, no thread id, no MARS.</summary>
        private void Prelogin()
        {
            byte[][] options = { new byte[] { 12, 0, 0, 0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            int offset = options.Length * 5 + 1;
            for (int i = 0; i < options.Length; i++)
            {
                _reply.WriteByte((byte)i);
                WriteBigEndian((ushort)offset);
                WriteBigEndian((ushort)options[i].Length);
                offset += options[i].Length;
            }
            _reply.WriteByte(0xFF);
            foreach (byte[] option in options) _reply.Write(option, 0, option.Length);
        }

        /// <summary>LOGIN7: accepts any login; the database and packet size asked for are taken.</summary>
        private void Login(byte[] message)
        {
            _packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(message, 8)));
            int databaseOffset = BitConverter.ToUInt16(message, 68), databaseLength = BitConverter.ToUInt16(message, 70);
            // The database name is taken without any check, whereas SQL Server refuses a login to
            // a database that does not exist.
            string database = databaseLength > 0 ? Encoding.Unicode.GetString(message, databaseOffset, databaseLength * 2) : "master";

            WriteEnvChange(EnvDatabase, Encoding.Unicode.GetBytes(database), Encoding.Unicode.GetBytes("master"), true);
            WriteEnvChange(EnvCollation, _collation, new byte[0]);
            var ack = new MemoryStream();
            ack.WriteByte(1);
            ack.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 }, 0, 4);
            WriteBVarChar(ack, "SqlServer stand-in");
            ack.Write(new byte[] { 12, 0, 0, 0 }, 0, 4);
            _reply.WriteByte(TokenLoginAck);
            WriteUInt16((ushort)ack.Length);
            ack.WriteTo(_reply);
            WriteEnvChange(EnvPacketSize, Encoding.Unicode.GetBytes(_packetSize.ToString(CultureInfo.InvariantCulture)), Encoding.Unicode.GetBytes("4096"), true);
            WriteDone(TokenDone, 0, 0);
        }

        private void SqlBatch(BinaryReader reader)
        {
            SkipAllHeaders(reader);
            string sql = Encoding.Unicode.GetString(reader.ReadBytes((int)(reader.BaseStream.Length - reader.BaseStream.Position)));
            long transaction = _transactionId;
            var outcome = new Outcome();
            try
            {
                _engine.ExecuteBatch(this, sql, outcome);
                WriteItems(outcome, TokenDone);
                WriteTransactionChange(transaction);
                WriteDone(TokenDone, 0, 0);
            }
            catch (Exception ex)
            {
                WriteItems(outcome, TokenDone);
                WriteTransactionChange(transaction);
                WriteError(ex, "");
                WriteDone(TokenDone, DoneError, 0);
            }
        }

        private void Rpc(BinaryReader reader)
        {
            long transaction = _transactionId;
            var outcome = new Outcome();
            string name = "";
            try
            {
                SkipAllHeaders(reader);
                ushort nameLength = reader.ReadUInt16();
                name = nameLength == 0xFFFF ? ProcedureById(reader.ReadUInt16()) : new string(reader.ReadChars(nameLength));
                reader.ReadUInt16();
                var parameters = new List<RpcParameter>();
                while (reader.BaseStream.Position < reader.BaseStream.Length)
                {
                    byte b = reader.ReadByte();
                    // SQL Server accepts several RPCs in one message, separated by these bytes;
                    // here they end the request with an error.
                    if (b == 0x80 || b == 0xFF) throw new SqlError(8009, "Batched RPC requests are not supported.");
                    string parameterName = new string(reader.ReadChars(b));
                    byte flags = reader.ReadByte();
                    parameters.Add(new RpcParameter { Name = parameterName, IsOutput = (flags & 0x01) != 0, UseDefault = (flags & 0x02) != 0, Value = ReadValue(reader) });
                }

                _engine.ExecuteProcedure(this, name, parameters, outcome);
                WriteItems(outcome, TokenDoneInProc);
                WriteTransactionChange(transaction);
                _reply.WriteByte(TokenReturnStatus);
                WriteInt32(outcome.ReturnStatus);
                foreach (OutputValue output in outcome.Outputs) WriteReturnValue(output);
                WriteDone(TokenDoneProc, 0, 0);
            }
            catch (Exception ex)
            {
                WriteItems(outcome, TokenDoneInProc);
                WriteTransactionChange(transaction);
                WriteError(ex, name);
                WriteDone(TokenDoneProc, DoneError, 0);
            }
        }

        private static string ProcedureById(ushort id)
        {
            // Only this id is known here; SQL Server also resolves its other well-known procedure
            // ids, such as those of sp_prepare and sp_execute.
            if (id == 10) return "sp_executesql";
            throw new SqlError(2812, "Could not find stored procedure with id " + id + ".");
        }

        /// <summary>Transaction manager request: begin (5), commit (7) and rollback (8) of a local transaction.</summary>
        private void TransactionRequest(BinaryReader reader)
        {
            SkipAllHeaders(reader);
            ushort request = reader.ReadUInt16();
            long transaction = _transactionId;
            try
            {
                // The isolation level, transaction names and other fields after the request type
                // are ignored, and savepoint or distributed requests are refused; SQL Server
                // handles all of these.
                if (request == 5) BeginTransaction();
                else if (request == 7) CommitTransaction();
                else if (request == 8) RollbackTransaction();
                else throw new SqlError(40527, "Transaction manager request " + request + " is not supported.");
                WriteTransactionChange(transaction);
                WriteDone(TokenDone, 0, 0);
            }
            catch (Exception ex)
            {
                WriteError(ex, "");
                WriteDone(TokenDone, DoneError, 0);
            }
        }

        private static void SkipAllHeaders(BinaryReader reader)
        {
            int length = reader.ReadInt32();
            reader.BaseStream.Position += length - 4;
        }

        #endregion

        #region Reading values

        /// <summary>Reads the TYPE_INFO and the value of an RPC parameter.</summary>
        private static object ReadValue(BinaryReader reader)
        {
            byte type = reader.ReadByte();
            switch (type)
            {
                case 0x1F: return null;
                case 0x30: return (int)reader.ReadByte();
                case 0x34: return (int)reader.ReadInt16();
                case 0x38: return reader.ReadInt32();
                case 0x7F: return reader.ReadInt64();
                case 0x32: return reader.ReadByte() != 0;
                case 0x3B: return (double)reader.ReadSingle();
                case 0x3E: return reader.ReadDouble();
                case 0x3A: return ReadDateTime(reader, 4);
                case 0x3D: return ReadDateTime(reader, 8);
                case 0x7A: return ReadMoney(reader, 4);
                case 0x3C: return ReadMoney(reader, 8);
            }
            if (type == 0x26 || type == 0x68 || type == 0x6D || type == 0x6E || type == 0x6F || type == 0x24 || type == 0x6A || type == 0x6C)
            {
                reader.ReadByte();
                byte scale = 0;
                if (type == 0x6A || type == 0x6C)
                {
                    reader.ReadByte();
                    scale = reader.ReadByte();
                }
                int length = reader.ReadByte();
                if (length == 0) return null;
                switch (type)
                {
                    case 0x26: return length == 1 ? reader.ReadByte() : length == 2 ? reader.ReadInt16() : length == 4 ? (object)reader.ReadInt32() : reader.ReadInt64();
                    case 0x68: return reader.ReadByte() != 0;
                    case 0x6D: return length == 4 ? reader.ReadSingle() : reader.ReadDouble();
                    case 0x6E: return ReadMoney(reader, length);
                    case 0x6F: return ReadDateTime(reader, length);
                    case 0x24: return new Guid(reader.ReadBytes(16));
                    default:
                        bool positive = reader.ReadByte() == 1;
                        byte[] magnitude = reader.ReadBytes(length - 1);
                        Array.Resize(ref magnitude, 16);
                        var value = new decimal(BitConverter.ToInt32(magnitude, 0), BitConverter.ToInt32(magnitude, 4), BitConverter.ToInt32(magnitude, 8), !positive, scale);
                        return value;
                }
            }
            // Only the character, binary and text types below are read, and any other type, such
            // as date, time, datetime2, datetimeoffset, xml or a table-valued parameter, is
            // refused, though SQL Server accepts them.
            bool isChar = type == 0xA7 || type == 0xAF || type == 0x23, isUnicode = type == 0xE7 || type == 0xEF || type == 0x63;
            byte[] bytes;
            if (type == 0x23 || type == 0x63 || type == 0x22)
            {
                reader.ReadInt32();
                if (type != 0x22) reader.ReadBytes(5);
                int length = reader.ReadInt32();
                bytes = length < 0 ? null : reader.ReadBytes(length);
            }
            else if (isChar || isUnicode || type == 0xA5 || type == 0xAD)
            {
                ushort maxLength = reader.ReadUInt16();
                if (isChar || isUnicode) reader.ReadBytes(5);
                if (maxLength == 0xFFFF)
                    bytes = ReadPlp(reader);
                else
                {
                    ushort length = reader.ReadUInt16();
                    bytes = length == 0xFFFF ? null : reader.ReadBytes(length);
                }
            }
            else
                throw new SqlError(8016, string.Format("Parameter type 0x{0:X2} is not supported.", type));
            if (bytes == null) return null;
            if (isUnicode) return Encoding.Unicode.GetString(bytes);
            if (isChar) return _ansi.GetString(bytes);
            return bytes;
        }

        private static byte[] ReadPlp(BinaryReader reader)
        {
            if (reader.ReadUInt64() == ulong.MaxValue) return null;
            var data = new MemoryStream();
            for (int chunk = reader.ReadInt32(); chunk > 0; chunk = reader.ReadInt32())
                data.Write(reader.ReadBytes(chunk), 0, chunk);
            return data.ToArray();
        }

        private static DateTime ReadDateTime(BinaryReader reader, int length)
        {
            if (length == 4) return _sqlEpoch.AddDays(reader.ReadUInt16()).AddMinutes(reader.ReadUInt16());
            return _sqlEpoch.AddDays(reader.ReadInt32()).AddTicks(reader.ReadUInt32() * 100000L / 3);
        }

        private static decimal ReadMoney(BinaryReader reader, int length)
        {
            if (length == 4) return reader.ReadInt32() / 10000m;
            long high = reader.ReadInt32();
            return ((high << 32) | reader.ReadUInt32()) / 10000m;
        }

        #endregion

        #region Writing tokens

        /// <summary>Writes each result set and row count with its DONE (or DONEINPROC) token.</summary>
        private void WriteItems(Outcome outcome, byte doneToken)
        {
            bool afterResult = false;
            foreach (object item in outcome.Items)
            {
                var result = item as ResultSet;
                if (result == null)
                {
                    int count = (int)item;
                    WriteDone(doneToken, (ushort)(DoneMore | (count >= 0 ? DoneCount : 0)), Math.Max(count, 0), afterResult ? CommandSelect : CommandOther);
                    afterResult = false;
                    continue;
                }
                afterResult = true;
                _reply.WriteByte(TokenColMetadata);
                WriteUInt16((ushort)result.Columns.Length);
                foreach (Column column in result.Columns)
                {
                    WriteInt32(0);
                    // Every column is marked nullable here, whatever the table declares, unlike
                    // SQL Server, which reports each column's own nullability.
                    WriteUInt16(0x0001);
                    WriteTypeInfo(column);
                    WriteBVarChar(_reply, column.Name);
                }
                foreach (object[] row in result.Rows)
                {
                    _reply.WriteByte(TokenRow);
                    for (int i = 0; i < row.Length; i++) WriteValue(result.Columns[i], row[i]);
                }
            }
        }

        private void WriteReturnValue(OutputValue output)
        {
            // Output parameters always come back as max types in this stub, whereas SQL Server
            // returns the type the parameter was declared with.
            output.Type.IsMax = true;
            _reply.WriteByte(TokenReturnValue);
            WriteUInt16((ushort)output.Ordinal);
            WriteBVarChar(_reply, output.Name);
            _reply.WriteByte(0x01);
            WriteInt32(0);
            WriteUInt16(0x0001);
            WriteTypeInfo(output.Type);
            WriteValue(output.Type, SqlEngine.Coerce(output.Value, output.Type));
        }

        private void WriteTypeInfo(Column column)
        {
            switch (column.Kind)
            {
                case ColumnKind.Int: _reply.WriteByte(0x26); _reply.WriteByte(4); break;
                case ColumnKind.BigInt: _reply.WriteByte(0x26); _reply.WriteByte(8); break;
                case ColumnKind.Bit: _reply.WriteByte(0x68); _reply.WriteByte(1); break;
                case ColumnKind.Float: _reply.WriteByte(0x6D); _reply.WriteByte(8); break;
                case ColumnKind.DateTime: _reply.WriteByte(0x6F); _reply.WriteByte(8); break;
                case ColumnKind.Guid: _reply.WriteByte(0x24); _reply.WriteByte(16); break;
                case ColumnKind.Decimal: _reply.Write(new byte[] { 0x6A, 17, 38, column.Scale }, 0, 4); break;
                case ColumnKind.VarBinary: _reply.WriteByte(0xA5); WriteUInt16(column.IsMax ? (ushort)0xFFFF : (ushort)8000); break;
                default:
                    // Any kind not listed above is sent as nvarchar with this single collation,
                    // where SQL Server reports the column's own type and collation.
                    _reply.WriteByte(0xE7);
                    WriteUInt16(column.IsMax ? (ushort)0xFFFF : (ushort)8000);
                    _reply.Write(_collation, 0, _collation.Length);
                    break;
            }
        }

        private void WriteValue(Column column, object value)
        {
            if (column.Kind == ColumnKind.NVarChar || column.Kind == ColumnKind.VarBinary)
            {
                byte[] bytes = value == null ? null : column.Kind == ColumnKind.NVarChar ? Encoding.Unicode.GetBytes((string)value) : (byte[])value;
                if (!column.IsMax)
                {
                    WriteUInt16(bytes == null ? (ushort)0xFFFF : (ushort)bytes.Length);
                }
                else
                {
                    WriteInt64(bytes == null ? -1 : bytes.Length);
                    if (bytes == null) return;
                    if (bytes.Length > 0) WriteInt32(bytes.Length);
                    _reply.Write(bytes, 0, bytes.Length);
                    WriteInt32(0);
                    return;
                }
                if (bytes != null) _reply.Write(bytes, 0, bytes.Length);
                return;
            }
            if (value == null)
            {
                _reply.WriteByte(0);
                return;
            }
            switch (column.Kind)
            {
                case ColumnKind.Int: _reply.WriteByte(4); WriteInt32((int)value); break;
                case ColumnKind.BigInt: _reply.WriteByte(8); WriteInt64((long)value); break;
                case ColumnKind.Bit: _reply.WriteByte(1); _reply.WriteByte((bool)value ? (byte)1 : (byte)0); break;
                case ColumnKind.Float: _reply.WriteByte(8); _reply.Write(BitConverter.GetBytes((double)value), 0, 8); break;
                case ColumnKind.Guid: _reply.WriteByte(16); _reply.Write(((Guid)value).ToByteArray(), 0, 16); break;
                case ColumnKind.DateTime:
                    DateTime date = (DateTime)value;
                    long ticks = (long)Math.Round(date.TimeOfDay.Ticks * 3 / 100000.0);
                    int days = (date.Date - _sqlEpoch).Days;
                    if (ticks >= 25920000) { days++; ticks = 0; }
                    _reply.WriteByte(8);
                    WriteInt32(days);
                    WriteInt32((int)ticks);
                    break;
                case ColumnKind.Decimal:
                    decimal number = (decimal)value;
                    for (int i = 0; i < column.Scale; i++) number *= 10;
                    int[] bits = decimal.GetBits(decimal.Truncate(Math.Abs(number)));
                    _reply.WriteByte(17);
                    _reply.WriteByte(number < 0 ? (byte)0 : (byte)1);
                    for (int i = 0; i < 3; i++) WriteInt32(bits[i]);
                    WriteInt32(0);
                    break;
            }
        }

        private void WriteError(Exception ex, string procedure)
        {
            var error = ex as SqlError;
            var sqlite = ex as SqliteException;
            int number = error != null ? error.Number : 50000;
            if (sqlite != null)
                number = ex.Message.IndexOf("UNIQUE", StringComparison.OrdinalIgnoreCase) >= 0 ? 2627 : ex.Message.IndexOf("NOT NULL", StringComparison.OrdinalIgnoreCase) >= 0 ? 515 : 50000;
            else if (error == null)
                Console.Error.WriteLine(ex);
            var token = new MemoryStream();
            token.Write(BitConverter.GetBytes(number), 0, 4);
            token.WriteByte(1);
            token.WriteByte(error != null ? error.Class : (byte)16);
            string message = ex.Message;
            if (sqlite != null && message.Contains("\n")) message = message.Substring(message.IndexOf('\n') + 1);
            message = message.Replace("\r", "").Replace("\n", " ");
            token.Write(BitConverter.GetBytes((ushort)message.Length), 0, 2);
            token.Write(Encoding.Unicode.GetBytes(message), 0, message.Length * 2);
            // The server name and the line number are fixed, the state is always 1, and errors
            // that are not SqlError get class 16; SQL Server fills these fields from the actual
            // server and the failing statement.
            WriteBVarChar(token, "127.0.0.1");
            WriteBVarChar(token, procedure);
            token.Write(BitConverter.GetBytes(1), 0, 4);
            _reply.WriteByte(TokenError);
            WriteUInt16((ushort)token.Length);
            token.WriteTo(_reply);
        }

        /// <summary>ENVCHANGE with B_VARCHAR values (text) or B_VARBYTE values.</summary>
        private void WriteEnvChange(byte type, byte[] newValue, byte[] oldValue, bool text = false)
        {
            int divisor = text ? 2 : 1;
            _reply.WriteByte(TokenEnvChange);
            WriteUInt16((ushort)(3 + newValue.Length + oldValue.Length));
            _reply.WriteByte(type);
            _reply.WriteByte((byte)(newValue.Length / divisor));
            _reply.Write(newValue, 0, newValue.Length);
            _reply.WriteByte((byte)(oldValue.Length / divisor));
            _reply.Write(oldValue, 0, oldValue.Length);
        }

        private void WriteDone(byte token, ushort status, long count, ushort command = CommandOther)
        {
            _reply.WriteByte(token);
            WriteUInt16(status);
            WriteUInt16(command);
            WriteInt64(count);
        }

        private static void WriteBVarChar(Stream stream, string text)
        {
            text = text ?? "";
            stream.WriteByte((byte)text.Length);
            byte[] bytes = Encoding.Unicode.GetBytes(text);
            stream.Write(bytes, 0, bytes.Length);
        }

        private void WriteUInt16(ushort value) { _reply.Write(BitConverter.GetBytes(value), 0, 2); }
        private void WriteInt32(int value) { _reply.Write(BitConverter.GetBytes(value), 0, 4); }
        private void WriteInt64(long value) { _reply.Write(BitConverter.GetBytes(value), 0, 8); }
        private void WriteBigEndian(ushort value) { _reply.WriteByte((byte)(value >> 8)); _reply.WriteByte((byte)value); }

        #endregion

        #region Packets

        /// <summary>Reads packets up to the end of a message; false when the client has closed the connection.</summary>
        private bool ReadMessage(out byte type, out byte status, out byte[] message)
        {
            var data = new MemoryStream();
            type = status = 0;
            var header = new byte[8];
            bool first = true;
            while (true)
            {
                if (!ReadExactly(header, 8))
                {
                    message = null;
                    return false;
                }
                if (first) { type = header[0]; status = header[1]; first = false; }
                var payload = new byte[((header[2] << 8) | header[3]) - 8];
                if (!ReadExactly(payload, payload.Length)) throw new EndOfStreamException();
                data.Write(payload, 0, payload.Length);
                if ((header[1] & StatusEndOfMessage) != 0) break;
            }
            message = data.ToArray();
            return true;
        }

        private bool ReadExactly(byte[] buffer, int count)
        {
            int read = 0;
            while (read < count)
            {
                int n = _stream.Read(buffer, read, count - read);
                if (n <= 0) return false;
                read += n;
            }
            return true;
        }

        /// <summary>Sends the reply as packets of the agreed size.</summary>
        private void Flush()
        {
            byte[] data = _reply.ToArray();
            _reply.SetLength(0);
            int chunk = _packetSize - 8, offset = 0;
            byte packetId = 1;
            do
            {
                int length = Math.Min(chunk, data.Length - offset);
                bool last = offset + length >= data.Length;
                var packet = new byte[length + 8];
                packet[0] = PacketReply;
                packet[1] = last ? StatusEndOfMessage : (byte)0;
                packet[2] = (byte)(packet.Length >> 8);
                packet[3] = (byte)packet.Length;
                // Every reply packet carries this same session id, where SQL Server gives each
                // connection its own.
                packet[5] = 51;
                packet[6] = packetId++;
                Buffer.BlockCopy(data, offset, packet, 8, length);
                _stream.Write(packet, 0, packet.Length);
                offset += length;
            } while (offset < data.Length);
            _stream.Flush();
        }

        #endregion

        private static Encoding GetAnsiEncoding()
        {
            try { return Encoding.GetEncoding(1252); }
            catch (Exception) { return Encoding.GetEncoding(28591); }
        }

        public void Dispose()
        {
            if (_transactionId != 0) RollbackTransaction();
            _connection.Dispose();
            _client.Close();
        }
    }
}
