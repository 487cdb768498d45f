// Stand-in for SQL Server, a server that can't be had here: a small TDS server on the loopback
// address that answers System.Data.SqlClient (PRELOGIN without encryption, LOGIN7, SQL batches and
// sp_executesql RPC calls) and hands each statement to an in-memory SQLite database.
// Usage: SqlServer <port> [script.sql ...]   The scripts (schema, then rows) run at start.
using System.Globalization;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

var db = new SqliteConnection("Data Source=:memory:");
db.Open();
foreach (var script in args.Skip(1))
{
    using var command = db.CreateCommand();
    command.CommandText = File.ReadAllText(script);
    command.ExecuteNonQuery();
}
var listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
listener.Start();
Console.WriteLine($"SQL Server stand-in listening on port {args[0]}");
while (true)
{
    var client = listener.AcceptTcpClient();
    new Thread(() => Tds.Serve(client, db)) { IsBackground = true }.Start();
}

static class Tds
{
    const byte Batch = 0x01, Rpc = 0x03, Attention = 0x06, Login = 0x10, PreLogin = 0x12;
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

    public static void Serve(TcpClient client, SqliteConnection db)
    {
        using var stream = client.GetStream();
        try
        {
            while (true)
            {
                var (type, request) = Receive(stream);
                var reply = new Reply();
                // The LOGIN7 message is not read, so any user name and password are accepted,
                // unlike SQL Server, which checks them. An attention signal only gets a DONE
                // acknowledgement and cancels nothing.
                if (type == PreLogin)
                    reply.PreLoginResponse();
                else if (type == Login)
                    reply.LoginAck();
                else if (type == Attention)
                    reply.Done(0xFD, 0x20, 0);
                else
                    lock (db) Execute(db, reply, type, new Request(request));
                reply.Send(stream);
            }
        }
        catch (EndOfStreamException) { }
        catch (IOException) { }
    }

    static (byte, byte[]) Receive(Stream stream)
    {
        var message = new MemoryStream();
        byte type, status;
        do
        {
            var header = ReadExactly(stream, 8);
            type = header[0];
            status = header[1];
            message.Write(ReadExactly(stream, (header[2] << 8 | header[3]) - 8));
        } while ((status & 1) == 0);
        return (type, message.ToArray());
    }

    static byte[] ReadExactly(Stream stream, int count)
    {
        var buffer = new byte[count];
        stream.ReadExactly(buffer);
        return buffer;
    }

    static void Execute(SqliteConnection db, Reply reply, byte type, Request request)
    {
        request.Skip(request.Int32() - 4); // ALL_HEADERS
        using var command = db.CreateCommand();
        var done = (byte)0xFD;
        try
        {
            if (type == Batch)
                command.CommandText = request.String(request.Remaining / 2);
            else if (type == Rpc)
            {
                done = 0xFE;
                var nameLength = request.UInt16();
                var procedure = nameLength == 0xFFFF ? request.UInt16().ToString() : request.String(nameLength);
                // Any procedure other than sp_executesql is refused with an error, whereas SQL
                // Server would run it.
                if (procedure != "10" && !procedure.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
                    throw new NotSupportedException($"Procedure {procedure} is not supported.");
                request.UInt16(); // option flags
                command.CommandText = (string)request.Parameter().Item2;
                if (request.Remaining > 0) request.Parameter(); // the declarations
                while (request.Remaining > 0)
                {
                    var (name, value) = request.Parameter();
                    command.Parameters.AddWithValue(name, value);
                }
            }
            else
                throw new NotSupportedException($"TDS message type {type} is not supported.");
            // Statements run in SQLite's dialect rather than T-SQL. Only a lone SELECT TOP n is
            // rewritten to LIMIT n, so other T-SQL-only syntax fails here but would work on SQL
            // Server.
            command.CommandText = Regex.Replace(command.CommandText, @"^\s*select\s+top\s*\(?\s*(\d+)\s*\)?\s+(.*?);?\s*$",
                "SELECT $2 LIMIT $1", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            using var reader = command.ExecuteReader();
            do
            {
                if (reader.FieldCount > 0) reply.ResultSet(reader);
            } while (reader.NextResult());
            // The return status is always 0, whatever the statement did.
            if (type == Rpc) reply.ReturnStatus();
            reply.Done(done, (ushort)(reader.RecordsAffected >= 0 ? 0x10 : 0), Math.Max(reader.RecordsAffected, 0));
        }
        catch (Exception e)
        {
            // Every failure is reported as error 50000, state 1, class 16, with SQLite's message,
            // not the number and severity SQL Server would give for that failure.
            reply.Error(e.Message);
            reply.Done(done, 0x02, 0);
        }
    }

    class Request(byte[] data)
    {
        int position;
        public int Remaining => data.Length - position;
        public void Skip(int count) => position += count;
        public byte Byte() => data[position++];
        public ushort UInt16() { position += 2; return BitConverter.ToUInt16(data, position - 2); }
        public int Int32() { position += 4; return BitConverter.ToInt32(data, position - 4); }
        public byte[] Bytes(int count) { position += count; return data[(position - count)..position]; }
        public string String(int chars) => Encoding.Unicode.GetString(Bytes(chars * 2));

        /// <summary>One RPC parameter: name, status, TYPE_INFO and value.</summary>
        public (string, object) Parameter()
        {
            var name = String(Byte());
            Byte(); // status
            var type = Byte();
            switch (type)
            {
                case 0x26: case 0x6D: case 0x68: case 0x6F: // INTN, FLTN, BITN, DATETIMN
                    Byte();
                    return (name, FixedValue(type, Bytes(Byte())));
                case 0x6A: case 0x6C: // DECIMALN, NUMERICN
                    Byte(); Byte();
                    var scale = Byte();
                    var value = Bytes(Byte());
                    if (value.Length == 0) return (name, DBNull.Value);
                    Array.Resize(ref value, 17);
                    return (name, new decimal(BitConverter.ToInt32(value, 1), BitConverter.ToInt32(value, 5),
                        BitConverter.ToInt32(value, 9), value[0] == 0, scale));
                case 0xE7: case 0xEF: // NVARCHAR, NCHAR
                    var maxLength = UInt16();
                    Skip(Collation.Length);
                    if (maxLength == 0xFFFF) return (name, PartiallyLengthPrefixed());
                    var length = UInt16();
                    return (name, length == 0xFFFF ? DBNull.Value : Encoding.Unicode.GetString(Bytes(length)));
                case 0x63: // NTEXT
                    Int32();
                    Skip(Collation.Length);
                    var textLength = Int32();
                    return (name, textLength < 0 ? DBNull.Value : Encoding.Unicode.GetString(Bytes(textLength)));
                default:
                    throw new NotSupportedException($"Parameter type 0x{type:X2} is not supported.");
            }
        }

        object PartiallyLengthPrefixed()
        {
            if (BitConverter.ToUInt64(Bytes(8)) == ulong.MaxValue) return DBNull.Value;
            var text = new MemoryStream();
            for (var chunk = Int32(); chunk > 0; chunk = Int32())
                text.Write(Bytes(chunk));
            return Encoding.Unicode.GetString(text.ToArray());
        }

        static object FixedValue(byte type, byte[] value) => (type, value.Length) switch
        {
            (_, 0) => DBNull.Value,
            (0x26, 1) => value[0],
            (0x26, 2) => BitConverter.ToInt16(value),
            (0x26, 4) => BitConverter.ToInt32(value),
            (0x26, _) => BitConverter.ToInt64(value),
            (0x6D, 4) => BitConverter.ToSingle(value),
            (0x6D, _) => BitConverter.ToDouble(value),
            (0x68, _) => value[0] != 0,
            _ => new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(value)).AddMilliseconds(BitConverter.ToUInt32(value, 4) / 0.3),
        };
    }

    class Reply
    {
        readonly MemoryStream tokens = new();
        readonly BinaryWriter writer;
        public Reply() => writer = new BinaryWriter(tokens, Encoding.Unicode);

        public void PreLoginResponse()
        {
            // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off), then the terminator.
            byte[][] options = { new byte[] { 11, 0, 0, 0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, Array.Empty<byte>(), new byte[] { 0 } };
            var offset = options.Length * 5 + 1;
            for (var token = 0; token < options.Length; token++)
            {
                writer.Write((byte)token);
                writer.Write(BigEndian(offset));
                writer.Write(BigEndian(options[token].Length));
                offset += options[token].Length;
            }
            writer.Write((byte)0xFF);
            foreach (var option in options) writer.Write(option);
        }

        public void LoginAck()
        {
            const string program = "SQL Server stand-in";
            writer.Write((byte)0xAD);
            writer.Write((ushort)(1 + 4 + 1 + program.Length * 2 + 4));
            writer.Write(new byte[] { 1, 0x74, 0x00, 0x00, 0x04 }); // T-SQL, TDS 7.4
            BVarChar(program);
            writer.Write(new byte[] { 11, 0, 0, 0 });
            // The login always reports this same database and collation, whichever database the
            // client asked for, whereas SQL Server switches to the requested one.
            EnvChange(1, () => { BVarChar("StrataFrameSample"); BVarChar(""); });
            EnvChange(7, () => { writer.Write((byte)Collation.Length); writer.Write(Collation); writer.Write((byte)0); });
            Done(0xFD, 0, 0);
        }

        void EnvChange(byte type, Action values)
        {
            var body = Token(() => { writer.Write(type); values(); });
            writer.Write((byte)0xE3);
            writer.Write((ushort)body.Length);
            writer.Write(body);
        }

        byte[] Token(Action write)
        {
            var start = tokens.Position;
            write();
            var body = tokens.ToArray()[(int)start..];
            tokens.SetLength(start);
            return body;
        }

        /// <summary>COLMETADATA, one ROW per row, DONE; a column's TDS type follows its declared SQL type.</summary>
        public void ResultSet(SqliteDataReader reader)
        {
            var rows = new List<object[]>();
            while (reader.Read())
            {
                var row = new object[reader.FieldCount];
                reader.GetValues(row);
                rows.Add(row);
            }
            // Column types are guessed from SQLite's declared type and the first non-null value.
            // They are limited to int, float, money, datetime and nvarchar(8000), so the metadata
            // can differ from what SQL Server sends for the same table.
            var kinds = Enumerable.Range(0, reader.FieldCount).Select(i => Kind(reader.GetDataTypeName(i), rows.Select(r => r[i]).FirstOrDefault(v => v != DBNull.Value))).ToArray();
            writer.Write((byte)0x81);
            writer.Write((ushort)kinds.Length);
            for (var i = 0; i < kinds.Length; i++)
            {
                writer.Write(0);                // user type
                writer.Write((ushort)0x0009);   // nullable, updatable
                writer.Write(kinds[i]);
                if (kinds[i] == 0xE7)
                {
                    writer.Write((ushort)8000);
                    writer.Write(Collation);
                }
                else
                    writer.Write((byte)(kinds[i] == 0x26 ? 4 : 8));
                BVarChar(reader.GetName(i));
            }
            foreach (var row in rows)
            {
                writer.Write((byte)0xD1);
                for (var i = 0; i < kinds.Length; i++) Value(kinds[i], row[i]);
            }
            Done(0xFD, 0x11, rows.Count);
        }

        static byte Kind(string declared, object sample)
        {
            declared = declared.ToLowerInvariant();
            if (declared.Contains("int") || (declared == "blob" && sample is long)) return 0x26;
            if (declared.Contains("money") || declared.Contains("dec") || declared.Contains("numeric")) return 0x6E;
            if (declared.Contains("float") || declared.Contains("real") || declared.Contains("double") || sample is double) return 0x6D;
            if (declared.Contains("date")) return 0x6F;
            return 0xE7;
        }

        void Value(byte kind, object value)
        {
            if (value == DBNull.Value)
            {
                writer.Write(kind == 0xE7 ? (ushort)0xFFFF : (byte)0);
                return;
            }
            switch (kind)
            {
                case 0xE7:
                    var text = Convert.ToString(value, CultureInfo.InvariantCulture);
                    writer.Write((ushort)(text.Length * 2));
                    writer.Write(Encoding.Unicode.GetBytes(text));
                    return;
                case 0x26:
                    writer.Write((byte)4);
                    writer.Write(Convert.ToInt32(value));
                    return;
                case 0x6D:
                    writer.Write((byte)8);
                    writer.Write(Convert.ToDouble(value));
                    return;
                case 0x6E:
                    var money = (long)Math.Round(Convert.ToDecimal(value) * 10000);
                    writer.Write((byte)8);
                    writer.Write((int)(money >> 32));
                    writer.Write((uint)money);
                    return;
                default:
                    var date = value is string s ? DateTime.Parse(s, CultureInfo.InvariantCulture) : Convert.ToDateTime(value);
                    writer.Write((byte)8);
                    writer.Write((date.Date - new DateTime(1900, 1, 1)).Days);
                    writer.Write((uint)Math.Round(date.TimeOfDay.TotalMilliseconds * 0.3));
                    return;
            }
        }

        public void ReturnStatus()
        {
            writer.Write((byte)0x79);
            writer.Write(0);
        }

        public void Error(string message)
        {
            var body = Token(() =>
            {
                writer.Write(50000);            // number
                writer.Write((byte)1);          // state
                writer.Write((byte)16);         // class
                writer.Write((ushort)message.Length);
                writer.Write(Encoding.Unicode.GetBytes(message));
                BVarChar("");                   // server
                BVarChar("");                   // procedure
                writer.Write(1);                // line
            });
            writer.Write((byte)0xAA);
            writer.Write((ushort)body.Length);
            writer.Write(body);
        }

        public void Done(byte token, ushort status, long count)
        {
            writer.Write(token);
            writer.Write(status);
            writer.Write((ushort)0xC1);
            writer.Write(count);
        }

        void BVarChar(string text)
        {
            writer.Write((byte)text.Length);
            writer.Write(Encoding.Unicode.GetBytes(text));
        }

        static byte[] BigEndian(int value) => new[] { (byte)(value >> 8), (byte)value };

        /// <summary>Sends the tokens as tabular-result packets of at most 4096 bytes.</summary>
        public void Send(Stream stream)
        {
            var payload = tokens.ToArray();
            var packet = 1;
            for (var offset = 0; offset < payload.Length || offset == 0; offset += 4088)
            {
                var size = Math.Min(4088, payload.Length - offset);
                var last = offset + size >= payload.Length;
                stream.Write(new byte[] { 0x04, (byte)(last ? 1 : 0), (byte)((size + 8) >> 8), (byte)(size + 8), 0, 0, (byte)packet++, 0 });
                stream.Write(payload, offset, size);
                if (last) break;
            }
        }
    }
}
