// SQL Server stand-in: one client connection. Reads TDS requests (PRELOGIN, LOGIN7, SQL batch,
// RPC sp_executesql, transaction manager, attention), runs the statements on MariaDB and writes
// the TDS token stream back (LOGINACK, ENVCHANGE, COLMETADATA, ROW, DONE, ERROR). With MARS the
// packets after login travel in SMP frames, one session id per active command of the client.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using MySqlConnector;

namespace SqlServerStandIn
{
    internal sealed class TdsSession
    {
        private const byte SqlBatchPacket = 1, RpcPacket = 3, ReplyPacket = 4, AttentionPacket = 6,
            TransactionPacket = 14, Login7Packet = 16, PreloginPacket = 18;
        private const byte DoneToken = 0xFD, DoneProcToken = 0xFE, DoneInProcToken = 0xFF;
        private const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;
        // SQL_Latin1_General_CP1_CI_AS
        internal static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

        private static int lastSpid = 50;
        private static long lastTransaction;

        private readonly TcpClient client;
        private readonly Stream net;
        private readonly string connectionString;
        private readonly int spid = Interlocked.Increment(ref lastSpid);
        private MySqlConnection db;
        private int packetSize = 4096;
        private long transaction;
        private bool noCount, formatOnly;
        private readonly MemoryStream reply = new MemoryStream();
        private readonly BinaryWriter w;
        private long lastDoneStatus = -1;
        // MARS (SMP): on after login when the client asked for it in PRELOGIN.
        private bool marsRequested, mars;
        private ushort replySession;
        private readonly Dictionary<ushort, SmpSession> sessions = new Dictionary<ushort, SmpSession>();

        private sealed class SmpSession
        {
            public uint Sent;        // sequence number of our last DATA frame
            public uint Highwater;   // the client may send DATA frames numbered below this
            public MemoryStream Message = new MemoryStream();
            public byte Type, Status;
            public bool Started;
        }

        public TdsSession(TcpClient client, string connectionString)
        {
            this.client = client;
            this.connectionString = connectionString;
            client.NoDelay = true;
            net = client.GetStream();
            w = new BinaryWriter(reply, Encoding.Unicode);
        }

        public void Run()
        {
            try
            {
                while (true)
                {
                    byte[] message = ReadMessage(out byte type, out byte status);
                    if (message == null) break;
                    // RESETCONNECTION (and RESETCONNECTIONSKIPTRAN, which keeps the transaction):
                    // a pooled connection is handed out again.
                    if ((status & 0x18) != 0) ResetSession((status & 0x08) != 0);
                    switch (type)
                    {
                        case PreloginPacket: Prelogin(message); break;
                        case Login7Packet: Login(message); break;
                        case SqlBatchPacket: Execute(Encoding.Unicode.GetString(message, HeadersLength(message), message.Length - HeadersLength(message)), null, false); break;
                        case RpcPacket: Rpc(message); break;
                        case TransactionPacket: TransactionRequest(message); break;
                        case AttentionPacket: Done(DoneToken, DoneAttention, 0, 0); break;
                        default:
                            Error(0, 20, "Unsupported TDS packet type " + type + ".");
                            Done(DoneToken, DoneError, 0, 0);
                            break;
                    }
                    SendReply();
                    if (type == Login7Packet && marsRequested) mars = true;
                }
            }
            catch (Exception e) when (e is IOException || e is ObjectDisposedException || e is SocketException)
            {
            }
            catch (Exception e)
            {
                Program.Log("session " + spid + " ended: " + e);
            }
            finally
            {
                db?.Dispose();
                client.Close();
            }
        }

        // ---- packets ----

        private byte[] ReadMessage(out byte type, out byte status)
        {
            if (mars) return ReadSmpMessage(out type, out status);
            type = 0;
            status = 0;
            var body = new MemoryStream();
            var header = new byte[8];
            bool first = true;
            while (true)
            {
                if (!ReadFully(header, 8)) return null;
                if (first)
                {
                    type = header[0];
                    status = header[1];
                    first = false;
                }
                int length = (header[2] << 8) | header[3];
                var data = new byte[length - 8];
                if (!ReadFully(data, data.Length)) return null;
                body.Write(data, 0, data.Length);
                if ((header[1] & 0x01) != 0) return body.ToArray();
            }
        }

        /// <summary>Reads SMP frames until one session holds a whole TDS message; replies go to that session.</summary>
        private byte[] ReadSmpMessage(out byte type, out byte status)
        {
            var header = new byte[16];
            while (true)
            {
                if (!ReadFully(header, 16)) { type = status = 0; return null; }
                byte flags = header[1];
                ushort id = BitConverter.ToUInt16(header, 2);
                int length = BitConverter.ToInt32(header, 4) - 16;
                uint sequence = BitConverter.ToUInt32(header, 8);
                if (!sessions.TryGetValue(id, out SmpSession session)) sessions[id] = session = new SmpSession { Highwater = 4 };
                if (flags == 0x04) { sessions.Remove(id); continue; } // FIN
                if (flags != 0x08) continue;                          // SYN, ACK
                var data = new byte[length];
                if (!ReadFully(data, length)) { type = status = 0; return null; }
                session.Highwater = sequence + 4;
                // the payload is one TDS packet
                if (!session.Started)
                {
                    session.Type = data[0];
                    session.Status = data[1];
                    session.Started = true;
                }
                session.Message.Write(data, 8, length - 8);
                if ((data[1] & 0x01) == 0)
                {
                    SendSmp(0x02, id, session, null, 0, 0); // ACK: more room for the rest of the message
                    continue;
                }
                type = session.Type;
                status = session.Status;
                byte[] message = session.Message.ToArray();
                session.Message = new MemoryStream();
                session.Started = false;
                replySession = id;
                return message;
            }
        }

        private void SendSmp(byte flags, ushort id, SmpSession session, byte[] data, int offset, int count)
        {
            var frame = new byte[16 + count];
            frame[0] = 0x53;
            frame[1] = flags;
            BitConverter.GetBytes(id).CopyTo(frame, 2);
            BitConverter.GetBytes(16 + count).CopyTo(frame, 4);
            if (flags == 0x08) session.Sent++;
            BitConverter.GetBytes(session.Sent).CopyTo(frame, 8);
            BitConverter.GetBytes(session.Highwater).CopyTo(frame, 12);
            if (count > 0) Buffer.BlockCopy(data, offset, frame, 16, count);
            net.Write(frame, 0, frame.Length);
        }

        private bool ReadFully(byte[] buffer, int count)
        {
            int done = 0;
            while (done < count)
            {
                int n = net.Read(buffer, done, count - done);
                if (n <= 0) return false;
                done += n;
            }
            return true;
        }

        private void SendReply()
        {
            w.Flush();
            byte[] data = reply.ToArray();
            // The last DONE of a reply closes it: clear its DONE_MORE bit.
            if (lastDoneStatus >= 0) data[lastDoneStatus] &= unchecked((byte)~DoneMore);
            int max = packetSize - 8, offset = 0;
            byte packetId = 1;
            do
            {
                int n = Math.Min(max, data.Length - offset);
                bool last = offset + n == data.Length;
                var packet = new byte[n + 8];
                packet[0] = ReplyPacket;
                packet[1] = (byte)(last ? 1 : 0);
                packet[2] = (byte)((n + 8) >> 8);
                packet[3] = (byte)(n + 8);
                packet[4] = (byte)(spid >> 8);
                packet[5] = (byte)spid;
                packet[6] = packetId++;
                Buffer.BlockCopy(data, offset, packet, 8, n);
                if (mars) SendSmp(0x08, replySession, sessions[replySession], packet, 0, packet.Length);
                else net.Write(packet, 0, packet.Length);
                offset += n;
            } while (offset < data.Length);
            net.Flush();
            reply.SetLength(0);
            lastDoneStatus = -1;
        }

        private static int HeadersLength(byte[] message)
        {
            // ALL_HEADERS: total length (including itself) first.
            return message.Length >= 4 ? BitConverter.ToInt32(message, 0) : 0;
        }

        // ---- login ----

        private void Prelogin(byte[] m)
        {
            // the client's options: token, offset and length (big-endian) up to 0xFF
            for (int at = 0; at + 5 <= m.Length && m[at] != 0xFF; at += 5)
            {
                if (m[at] == 4) marsRequested = m[(m[at + 1] << 8) | m[at + 2]] == 1;
            }
            // VERSION 15.0.2000, ENCRYPTION NOT_SUP (no TLS at all), INSTOPT ok, THREADID, MARS as asked.
            var options = new (byte token, byte[] data)[]
            {
                (0, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }),
                (1, new byte[] { 2 }),
                (2, new byte[] { 0 }),
                (3, BitConverter.GetBytes(spid)),
                (4, new byte[] { (byte)(marsRequested ? 1 : 0) }),
            };
            int offset = options.Length * 5 + 1;
            foreach (var option in options)
            {
                w.Write(option.token);
                w.Write((byte)(offset >> 8));
                w.Write((byte)offset);
                w.Write((byte)(option.data.Length >> 8));
                w.Write((byte)option.data.Length);
                offset += option.data.Length;
            }
            w.Write((byte)0xFF);
            foreach (var option in options) w.Write(option.data);
        }

        private void Login(byte[] m)
        {
            uint tdsVersion = BitConverter.ToUInt32(m, 4);
            int requested = BitConverter.ToInt32(m, 8);
            if (requested >= 512 && requested <= 32767) packetSize = requested;
            string database = LoginString(m, 68);
            if (database.Length == 0) database = "dbo";
            try
            {
                db = new MySqlConnection(connectionString);
                db.Open();
                // innodb_strict_mode off: a wide table (many short nvarchar columns) may be created, as on SQL Server
                using (var cmd = new MySqlCommand("SET SESSION sql_mode = 'MSSQL', innodb_strict_mode = OFF", db)) cmd.ExecuteNonQuery();
            }
            catch (Exception e)
            {
                Error(18456, 14, "Login failed: the stand-in cannot reach MariaDB (" + e.Message + ").");
                Done(DoneToken, DoneError, 0, 0);
                return;
            }
            EnvChange(1, database, "master");
            EnvChange(7, Collation, new byte[0]);
            EnvChange(4, packetSize.ToString(), "4096");
            // LOGINACK: interface T-SQL, the client's TDS version, program name and version 15.0.2000.
            const string program = "SQL Server stand-in";
            w.Write((byte)0xAD);
            w.Write((ushort)(1 + 4 + 1 + program.Length * 2 + 4));
            w.Write((byte)1);
            w.Write(new[] { (byte)(tdsVersion >> 24), (byte)(tdsVersion >> 16), (byte)(tdsVersion >> 8), (byte)tdsVersion });
            BVarChar(program);
            w.Write(new byte[] { 15, 0, 0x07, 0xD0 });
            Done(DoneToken, 0, 0, 0);
        }

        private static string LoginString(byte[] m, int at)
        {
            int offset = BitConverter.ToUInt16(m, at), length = BitConverter.ToUInt16(m, at + 2);
            return Encoding.Unicode.GetString(m, offset, length * 2);
        }

        private void ResetSession(bool endTransaction)
        {
            if (endTransaction && transaction != 0)
            {
                RunText("ROLLBACK");
                transaction = 0;
                savepoints.Clear();
            }
            noCount = false;
            formatOnly = false;
        }

        // ---- requests ----

        private void Rpc(byte[] m)
        {
            int pos = HeadersLength(m);
            int nameLength = BitConverter.ToUInt16(m, pos);
            pos += 2;
            string procedure;
            if (nameLength == 0xFFFF)
            {
                int procId = BitConverter.ToUInt16(m, pos);
                pos += 2;
                procedure = procId == 10 ? "sp_executesql" : "#" + procId;
            }
            else
            {
                procedure = Encoding.Unicode.GetString(m, pos, nameLength * 2);
                pos += nameLength * 2;
            }
            pos += 2; // option flags
            var values = new List<(string name, object value)>();
            while (pos < m.Length && m[pos] != 0x80 && m[pos] != 0xFF)
            {
                string name = Encoding.Unicode.GetString(m, pos + 1, m[pos] * 2);
                pos += 1 + m[pos] * 2;
                pos++; // status flags
                values.Add((name, TdsValues.Read(m, ref pos)));
            }
            if (!procedure.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) && values.All(v => v.name.StartsWith("@")))
            {
                // a stored procedure of the database, called by name
                var arguments = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                foreach (var p in values) arguments[p.name] = p.value;
                Execute("EXEC " + procedure + string.Join(",", values.Select(v => " " + v.name + " = " + v.name)), arguments, true);
                return;
            }
            if (!procedure.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) || values.Count == 0)
            {
                Error(2812, 16, "Could not find stored procedure '" + procedure + "'.");
                Done(DoneProcToken, DoneError, 0, 0);
                return;
            }
            var parameters = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (var p in values.Skip(2)) parameters[p.name] = p.value;
            Execute(Convert.ToString(values[0].value), parameters, true);
        }

        private void TransactionRequest(byte[] m)
        {
            int pos = HeadersLength(m);
            int request = BitConverter.ToUInt16(m, pos);
            pos += 2;
            try
            {
                switch (request)
                {
                    case 5: // TM_BEGIN_XACT: isolation level, name
                        Begin(m[pos]);
                        break;
                    case 7: // TM_COMMIT_XACT: name, fBeginXact [isolation, name]
                    case 8: // TM_ROLLBACK_XACT
                        string name = Encoding.Unicode.GetString(m, pos + 1, m[pos] * 2);
                        pos += 1 + m[pos] * 2;
                        bool beginAgain = pos < m.Length && (m[pos++] & 1) != 0;
                        if (request == 8 && name.Length > 0 && transaction != 0 && savepoints.Contains(name))
                        {
                            RunText("ROLLBACK TO SAVEPOINT `" + name + "`");
                            break;
                        }
                        RunText(request == 7 ? "COMMIT" : "ROLLBACK");
                        savepoints.Clear();
                        EnvChange((byte)(request == 7 ? 9 : 10), new byte[0], BitConverter.GetBytes(transaction));
                        transaction = 0;
                        if (beginAgain) Begin(m[pos]);
                        break;
                    case 9: // TM_SAVE_XACT: name
                        string savepoint = Encoding.Unicode.GetString(m, pos + 1, m[pos] * 2);
                        RunText("SAVEPOINT `" + savepoint + "`");
                        savepoints.Add(savepoint);
                        break;
                    default:
                        Error(0, 16, "Transaction manager request " + request + " is not supported by the stand-in.");
                        Done(DoneToken, DoneError, 0, 0);
                        return;
                }
            }
            catch (MySqlException e)
            {
                Error(MapError(e.Number), 16, e.Message);
                Done(DoneToken, DoneError, 0, 0);
                return;
            }
            Done(DoneToken, 0, 0, 0);
        }

        private readonly HashSet<string> savepoints = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        private void Begin(byte isolation)
        {
            string[] levels = { null, "READ UNCOMMITTED", "READ COMMITTED", "REPEATABLE READ", "SERIALIZABLE" };
            if (isolation > 0 && isolation < levels.Length) RunText("SET TRANSACTION ISOLATION LEVEL " + levels[isolation]);
            RunText("START TRANSACTION");
            transaction = Interlocked.Increment(ref lastTransaction);
            EnvChange(8, BitConverter.GetBytes(transaction), new byte[0]);
        }

        private void RunText(string sql)
        {
            if (Program.LogAll) Program.Log("[" + spid + "] " + sql);
            using (var cmd = new MySqlCommand(sql, db)) cmd.ExecuteNonQuery();
        }

        /// <summary>Runs a batch (or the text of sp_executesql with its parameters) statement by statement.</summary>
        private void Execute(string sql, IDictionary<string, object> parameters, bool inProcedure)
        {
            byte done = inProcedure ? DoneInProcToken : DoneToken;
            bool failed = false;
            List<Statement> statements;
            try
            {
                statements = TSqlRewriter.Translate(sql, parameters, Schema.Get(db));
            }
            catch (Exception e)
            {
                Program.Log("[" + spid + "] cannot translate: " + sql + "\n    " + e.Message);
                Error(102, 15, e.Message);
                Done(done, DoneError, 0, 0);
                statements = new List<Statement>();
                failed = true;
            }
            foreach (Statement statement in statements)
            {
                if (statement.Sql == null)
                {
                    if (statement.Directive == "NOCOUNT ON") noCount = true;
                    else if (statement.Directive == "NOCOUNT OFF") noCount = false;
                    else if (statement.Directive == "FMTONLY ON") formatOnly = true;
                    else if (statement.Directive == "FMTONLY OFF") formatOnly = false;
                    Done(done, 0, 0, 0);
                    continue;
                }
                if (Program.LogAll) Program.Log("[" + spid + "] " + statement.Sql + (statement.Values.Count > 0 ? "  <- " + string.Join(", ", statement.Values.Select(LogValue)) : ""));
                if (formatOnly && statement.CurCmd != 0xC1)
                {
                    Done(done, 0, 0, 0);
                    continue;
                }
                w.Flush();
                long mark = reply.Position, markDone = lastDoneStatus;
                try
                {
                    Run(statement, done);
                    if (statement.Ddl) Schema.Changed();
                }
                catch (Exception e) when (e is MySqlException || e is FormatException || e is InvalidCastException || e is OverflowException)
                {
                    // drop what this statement had written, then report it as SQL Server would
                    w.Flush();
                    reply.SetLength(mark);
                    lastDoneStatus = markDone;
                    int number = e is MySqlException m ? MapError(m.Number) : 50000;
                    Program.Log("[" + spid + "] error " + number + ": " + e.Message + "\n    T-SQL:   " + sql + "\n    MariaDB: " + statement.Sql);
                    Error(number, 16, e.Message);
                    Done(done, DoneError, statement.CurCmd, 0);
                    failed = true;
                    break;
                }
            }
            if (inProcedure)
            {
                w.Write((byte)0x79); // RETURNSTATUS
                w.Write(failed ? -6 : 0);
                Done(DoneProcToken, (ushort)(failed ? DoneError : 0), 0, 0);
            }
            else if (statements.Count == 0 && !failed)
            {
                Done(DoneToken, 0, 0, 0);
            }
        }

        private static string LogValue(object value)
        {
            string text = value is byte[] bytes ? "0x(" + bytes.Length + " bytes)" : Convert.ToString(value);
            if (text.Length > 60) text = text.Substring(0, 60) + "...";
            return value is string ? "'" + text + "'" : text;
        }

        private void Run(Statement statement, byte done)
        {
            // SQL Server refuses a string or binary value longer than its column (8152) where
            // MariaDB's lenient mode cuts it: INSERT and UPDATE run strict first, and a refusal
            // only strict mode makes (e.g. '' for an int, which SQL Server reads as 0) runs again
            // as written. The refused statement has changed nothing.
            if (statement.CurCmd == 0xC3 || statement.CurCmd == 0xC5)
            {
                try
                {
                    Run(statement, done, "SET STATEMENT sql_mode = 'MSSQL,STRICT_ALL_TABLES' FOR ");
                    return;
                }
                catch (MySqlException e) when (e.Number != 1406)
                {
                }
            }
            Run(statement, done, "");
        }

        private void Run(Statement statement, byte done, string prefix)
        {
            using (var cmd = new MySqlCommand(prefix + statement.Sql, db))
            {
                cmd.CommandTimeout = 0;
                foreach (object value in statement.Values) cmd.Parameters.Add(new MySqlParameter { Value = value ?? DBNull.Value });
                using (MySqlDataReader reader = cmd.ExecuteReader())
                {
                    do
                    {
                        if (statement.Discard)
                        {
                            while (reader.Read()) { }
                            Done(done, 0, 0, 0);
                        }
                        else if (reader.FieldCount > 0)
                        {
                            WriteResult(reader, done);
                        }
                        else
                        {
                            bool counts = !noCount && statement.CurCmd >= 0xC3;
                            Done(done, (ushort)(counts ? DoneCount : 0), statement.CurCmd, counts ? reader.RecordsAffected : 0);
                        }
                    } while (reader.NextResult());
                }
            }
        }

        private void WriteResult(MySqlDataReader reader, byte done)
        {
            var columns = reader.GetColumnSchema();
            int count = reader.FieldCount;
            var rows = new List<object[]>();
            while (reader.Read())
            {
                var values = new object[count];
                reader.GetValues(values);
                rows.Add(values);
            }
            if (formatOnly) rows.Clear();
            var types = new TdsColumn[count];
            w.Write((byte)0x81); // COLMETADATA
            w.Write((ushort)count);
            for (int i = 0; i < count; i++)
            {
                types[i] = TdsColumn.For((MySqlDbColumn)columns[i], rows, i);
                w.Write(0); // user type
                w.Write((ushort)(0x0001 | (columns[i].IsAutoIncrement == true ? 0x0010 : 0x0008)));
                types[i].WriteTypeInfo(w);
                BVarChar(columns[i].ColumnName ?? "");
            }
            foreach (object[] row in rows)
            {
                w.Write((byte)0xD1); // ROW
                for (int i = 0; i < count; i++) types[i].WriteValue(w, row[i]);
            }
            Done(done, (ushort)(noCount ? 0 : DoneCount), 0xC1, rows.Count);
        }

        // ---- tokens ----

        private void Done(byte token, ushort status, ushort command, long rows)
        {
            w.Write(token);
            w.Flush();
            lastDoneStatus = reply.Position;
            w.Write((ushort)(status | DoneMore));
            w.Write(command);
            w.Write(rows);
        }

        private void Error(int number, byte severity, string message)
        {
            if (message.Length > 4000) message = message.Substring(0, 4000);
            const string server = "STANDIN";
            w.Write((byte)0xAA);
            w.Write((ushort)(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4));
            w.Write(number);
            w.Write((byte)1);
            w.Write(severity);
            w.Write((ushort)message.Length);
            w.Write(Encoding.Unicode.GetBytes(message));
            BVarChar(server);
            BVarChar("");
            w.Write(1);
        }

        private void EnvChange(byte type, string newValue, string oldValue)
        {
            w.Write((byte)0xE3);
            w.Write((ushort)(1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2));
            w.Write(type);
            BVarChar(newValue);
            BVarChar(oldValue);
        }

        private void EnvChange(byte type, byte[] newValue, byte[] oldValue)
        {
            w.Write((byte)0xE3);
            w.Write((ushort)(1 + 1 + newValue.Length + 1 + oldValue.Length));
            w.Write(type);
            w.Write((byte)newValue.Length);
            w.Write(newValue);
            w.Write((byte)oldValue.Length);
            w.Write(oldValue);
        }

        private void BVarChar(string text)
        {
            w.Write((byte)text.Length);
            w.Write(Encoding.Unicode.GetBytes(text));
        }

        /// <summary>SQL Server error numbers for the MariaDB errors the programs may meet.</summary>
        private static int MapError(int mariaDbError)
        {
            switch (mariaDbError)
            {
                case 1062: return 2627;  // duplicate key
                case 1146: return 208;   // invalid object name
                case 1054: return 207;   // invalid column name
                case 1064: return 102;   // incorrect syntax
                case 1048: case 1364: return 515; // cannot insert NULL
                case 1451: case 1452: return 547; // foreign key conflict
                case 1406: return 8152;  // string or binary data would be truncated
                case 1213: return 1205;  // deadlock victim
                case 1205: return 1222;  // lock request time out
                case 1050: return 2714;  // object already exists
                case 1060: return 2705;  // column names must be unique
                default: return 50000;
            }
        }
    }
}
